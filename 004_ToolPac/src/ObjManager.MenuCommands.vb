' Manages a drawing's named objects from a form whose tree lists application ids, blocks,
' dictionaries, styles, layers, layouts, images, UCSs, views and xrefs. It lets the user delete,
' unload or reload them from context menus. MainForm_Load opens one transaction on the active
' document's database and stores it in TrnAct, and the handlers here read, purge and erase objects
' through it until FormClosing disposes it. Each item node carries its ObjectId in Tag and its
' kind in ImageKey. A node leaves the tree only when its id is absent from the collection a purge
' helper hands back. After each change PrcGrd_ShowRecord is called with empty arguments.
Option Explicit On
Option Infer Off
Option Strict On

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The width of SplCon's left panel is saved on an OK close and restored as the splitter
    ''' distance on the next load.
    ''' </summary>
    Friend WithEvents SplCon As SplitContainer
    Friend WithEvents LayCol As ContextMenuStrip
    Friend WithEvents XrfCol As ContextMenuStrip
    Friend WithEvents ImgCol As ContextMenuStrip

#Disable Warning IDE0044 ' Add readonly modifier

    ''' <summary>
    ''' These are branch nodes built in MainForm_Load; the whole-branch image and layer commands
    ''' gather the ids held beneath ImgTop and LayTop.
    ''' </summary>
    Private ImgTop As TreeNode
    Private LayTop As TreeNode
    Private XrfTop As TreeNode

    Private IsInit As Boolean
    ''' <summary>
    ''' ObjKey is passed with "ToolPac" to the registry helper on both load and close, so the saved
    ''' PurLvl and SplCon values are found under the same key.
    ''' </summary>
    Private ObjKey As String
#Enable Warning IDE0044 ' Add readonly modifier

    ''' <summary>
    ''' Requires a selected node and dispatches on its ImageKey. Branch nodes use "...Col" keys, so
    ''' they match no case and nothing happens. Most cases wrap the id in a one-item collection,
    ''' purge it, and treat the id still being in the result as a refusal.
    ''' </summary>
    Private Sub ComDei_Click(sender As Object, e As EventArgs)

        Select Case TreVue.SelectedNode.ImageKey
            Case "AppItm"
                Dim AppIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                Dim IdsToCheck As New ObjectIdCollection({AppIdI})
                ' PurLvl is zero-based but the helpers receive it plus one; for example, the first
                ' entry (index 0) is passed as level 1.
                Dim IdsChecked As ObjectIdCollection = AppIdPurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                If Not IdsChecked.Contains(AppIdI) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete AppId", MsgBoxStyle.Exclamation, Text)
                End If

            Case "BlkItm"
                Dim BlkIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                Dim IdsToCheck As New ObjectIdCollection({BlkIdI})
                Dim IdsChecked As ObjectIdCollection = GenOther.BlockPurgeX(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                If Not IdsChecked.Contains(BlkIdI) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Block", MsgBoxStyle.Exclamation, Text)
                End If

            Case "DicItm"
                ' A dictionary drawn in DisCol is refused before any purge is tried. If the helper
                ' keeps one that passed this check, the node simply stays and no message appears.
                If TreVue.SelectedNode.ForeColor = DisCol Then
                    MsgBox("Can't Delete Dictionary", MsgBoxStyle.Exclamation, Text)
                    Exit Sub
                End If
                Dim DicIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                Dim IdsToCheck As New ObjectIdCollection({DicIdI})
                Dim IdsChecked As ObjectIdCollection = DictionaryPurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                If Not IdsChecked.Contains(DicIdI) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                End If

            Case "DimItm"
                Dim DimIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                Dim IdsToCheck As New ObjectIdCollection({DimIdI})
                Dim IdsChecked As ObjectIdCollection = DimStylePurgeX(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                If Not IdsChecked.Contains(DimIdI) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete DimStyle", MsgBoxStyle.Exclamation, Text)
                End If

            Case "GrpItm"
                Dim GrpIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                Dim IdsToCheck As New ObjectIdCollection({GrpIdI})
                Dim IdsChecked As ObjectIdCollection = GroupPurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                If Not IdsChecked.Contains(GrpIdI) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Group", MsgBoxStyle.Exclamation, Text)
                End If

            Case "LyoItm"
                ' A layout shown in DisCol is neither queued nor removed, yet the record display
                ' is still refreshed.
                If TreVue.SelectedNode.ForeColor <> DisCol Then
                    Dim LyoNam As String = TreVue.SelectedNode.Text
                    ' The layout is deleted on Accept by its name as shown in the tree, not by the
                    ' id in the Tag.
                    LyoDel.Add(LyoNam)
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                End If
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "LtpItm"
                Dim LtpIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                Dim IdsToCheck As New ObjectIdCollection({LtpIdI})
                Dim IdsChecked As ObjectIdCollection = LinetypePurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                If Not IdsChecked.Contains(LtpIdI) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Linetype", MsgBoxStyle.Exclamation, Text)
                End If

            Case "StyItm"
                Dim StyIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                Dim IdsToCheck As New ObjectIdCollection({StyIdI})
                Dim IdsChecked As ObjectIdCollection = StylePurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                If Not IdsChecked.Contains(StyIdI) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete TextStyle", MsgBoxStyle.Exclamation, Text)
                End If

            Case "TblItm"
                Dim TblIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                Dim IdsToCheck As New ObjectIdCollection({TblIdI})
                Dim IdsChecked As ObjectIdCollection = TableStylePurgeX(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                If Not IdsChecked.Contains(TblIdI) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete TableStyle", MsgBoxStyle.Exclamation, Text)
                End If

            Case "UcsItm"
                Dim UcsId As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                ' UCS records are erased directly in TrnAct with no purge check, so the node is
                ' removed whenever Erase itself succeeds.
                Dim TabRcd As UcsTableRecord = DirectCast(TrnAct.GetObject(UcsId, OpenMode.ForWrite), UcsTableRecord)
                TabRcd.Erase()
                TreVue.Nodes.Remove(TreVue.SelectedNode)
                PrcGrd_ShowRecord(Nothing, Nothing)

            Case "VueItm"
                Dim VueId As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
                ' View records follow the same direct-erase path as UCS records.
                Dim TabRcd As ViewTableRecord = DirectCast(TrnAct.GetObject(VueId, OpenMode.ForWrite), ViewTableRecord)
                TabRcd.Erase()
                TreVue.Nodes.Remove(TreVue.SelectedNode)
                PrcGrd_ShowRecord(Nothing, Nothing)

        End Select

    End Sub

    ''' <summary>
    ''' Purges every image beneath ImgTop in one call; the branch is then updated against the ids
    ''' the helper passes back, which it keeps as still present.
    ''' </summary>
    Private Sub ImgDea_Click(sender As Object, e As EventArgs)

        Dim IdsToCheck As ObjectIdCollection = TreeObjectIds(ImgTop)
        Dim IdsChecked As ObjectIdCollection = RasterPurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
        TreeDeleteAllBut(ImgTop, IdsChecked)
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Single-image delete using the selected node's id, following the same keep-or-remove rule as
    ''' ComDei_Click.
    ''' </summary>
    Private Sub ImgDei_Click(sender As Object, e As EventArgs)

        Dim ImgIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
        Dim IdsToCheck As New ObjectIdCollection({ImgIdI})
        Dim IdsChecked As ObjectIdCollection = RasterPurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
        If Not IdsChecked.Contains(ImgIdI) Then
            TreVue.Nodes.Remove(TreVue.SelectedNode)
            PrcGrd_ShowRecord(Nothing, Nothing)
        Else
            MsgBox("Can't Delete Image", MsgBoxStyle.Exclamation, Text)
        End If
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' For each image definition under the branch, Unload followed by Load rereads the image, and
    ''' UpdateEntities pushes the change to the image entities that use that definition. The object
    ''' is opened ForWrite because all three calls change it.
    ''' </summary>
    Private Sub ImgRea_Click(sender As Object, e As EventArgs) Handles ImgRea.Click

        For Each ImgIdT As ObjectId In TreeObjectIds(ImgTop)
            Dim RasDef As RasterImageDef = DirectCast(TrnAct.GetObject(ImgIdT, OpenMode.ForWrite), RasterImageDef)
            RasDef.Unload(False)
            RasDef.Load()
            RasDef.UpdateEntities()
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Reloads only the selected image definition, with the same unload, load, update order.
    ''' </summary>
    Private Sub ImgRei_Click(sender As Object, e As EventArgs) Handles ImgRei.Click

        Dim ImgIdS As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
        Dim RasDef As RasterImageDef = DirectCast(TrnAct.GetObject(ImgIdS, OpenMode.ForWrite), RasterImageDef)
        RasDef.Unload(False)
        RasDef.Load()
        RasDef.UpdateEntities()
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Unloads every definition under the branch without reloading; UpdateEntities is not called
    ''' here.
    ''' </summary>
    Private Sub ImgUna_Click(sender As Object, e As EventArgs) Handles ImgUna.Click

        For Each ImgIdT As ObjectId In TreeObjectIds(ImgTop)
            Dim RasDef As RasterImageDef = DirectCast(TrnAct.GetObject(ImgIdT, OpenMode.ForWrite), RasterImageDef)
            RasDef.Unload(False)
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Unloads only the selected definition.
    ''' </summary>
    Private Sub ImgUni_Click(sender As Object, e As EventArgs) Handles ImgUni.Click

        Dim ImgIdS As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
        Dim RasDef As RasterImageDef = DirectCast(TrnAct.GetObject(ImgIdS, OpenMode.ForWrite), RasterImageDef)
        RasDef.Unload(False)
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' The layer purge is repeated, feeding each pass's returned ids into the next, until a pass
    ''' returns none or returns as many as the pass before. For example, 10 layers giving back 4
    ''' runs again with those 4; if that pass gives back 4, the loop stops with 4 nodes left.
    ''' </summary>
    Private Sub LayDea_Click(sender As Object, e As EventArgs)

        Dim IdsToCheck As ObjectIdCollection = TreeObjectIds(LayTop)
        If IdsToCheck.Count > 0 Then
            Dim LoopDon As Boolean = False
            Dim IdsChkCnt As Integer = IdsToCheck.Count
            Do
                Dim IdsChecked As ObjectIdCollection = LayerPurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(LayTop, IdsChecked)
                ' The two exits are the only ways out: nothing left, or a pass that changed the
                ' count no further.
                If IdsChecked.Count = 0 Then
                    IdsChkCnt = 0
                    LoopDon = True
                ElseIf IdsChecked.Count = IdsChkCnt Then
                    IdsChkCnt = IdsChecked.Count
                    LoopDon = True
                Else
                    IdsChkCnt = IdsChecked.Count
                    IdsToCheck = IdsChecked
                End If
            Loop Until LoopDon
        End If
        PrcGrd_ShowRecord(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Single-layer delete; the layer node stays and a message is shown when its id comes back from
    ''' LayerPurge.
    ''' </summary>
    Private Sub LayDei_Click(sender As Object, e As EventArgs)

        Dim IdsToCheck As New ObjectIdCollection
        Dim LayIdI As ObjectId = DirectCast(TreVue.SelectedNode.Tag, ObjectId)
        IdsToCheck.Add(LayIdI)
        Dim IdsChecked As ObjectIdCollection = LayerPurge(DatBas, TrnAct, IdsToCheck, PurLvl.SelectedIndex + 1)
        If Not IdsChecked.Contains(LayIdI) Then
            TreVue.Nodes.Remove(TreVue.SelectedNode)
            PrcGrd_ShowRecord(Nothing, Nothing)
        Else
            MsgBox("Can't Delete Layer", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    ''' <summary>
    ''' Runs on every close, so the transaction is released whether the dialog was accepted or
    ''' cancelled.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Disposing ends the transaction started in MainForm_Load; by AutoCAD's rules any of its
        ' changes not committed before this point are rolled back.
        Call CType(TrnAct, IDisposable).Dispose()
        DatBas = Nothing
        ' Settings are stored only on an OK result, so a cancelled dialog leaves the previous
        ' purge level and splitter width in place.
        If DialogResult = DialogResult.OK Then
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PurLvl", PurLvl.SelectedIndex)
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The defaults are 0 for the purge level and the designer's current panel width, so a
        ' first run keeps the form's built-in layout.
        PurLvl.SelectedIndex = CInt(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PurLvl", 0))
        SplCon.SplitterDistance = CInt(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width))

        ' The form is bound to whichever document is active at load time and keeps using that
        ' database until it closes.
        DatBas = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' This single transaction is shared by every handler, so all deletions and image changes
        ' made while the form is open belong to it.
        TrnAct = DatBas.TransactionManager.StartTransaction()
        Dim TopNod As TreeNode = TreVue.Nodes.Item("TopNod")

        ' Each branch gets a key, a caption and "...Col" as both its normal and selected image
        ' key; ComDei_Click tells item nodes apart by their "...Itm" keys.
        AppTop = TopNod.Nodes.Add("AppTop", "AppIds", "AppCol", "AppCol")
        ' The "." child gives the branch a node, so TreeView draws an expand box while the branch
        ' holds no real entries.
        AppTop.Nodes.Add(".")
        BlkTop = TopNod.Nodes.Add("BlkTop", "Blocks", "BlkCol", "BlkCol")
        BlkTop.Nodes.Add(".")
        DicTop = TopNod.Nodes.Add("DicTop", "Dictionaries", "DicCol", "DicCol")
        DicTop.Nodes.Add(".")
        DimTop = TopNod.Nodes.Add("DimTop", "DimStyles", "DimCol", "DimCol")
        DimTop.Nodes.Add(".")
        GrpTop = TopNod.Nodes.Add("GrpTop", "Groups", "GrpCol", "GrpCol")
        GrpTop.Nodes.Add(".")
        ImgTop = TopNod.Nodes.Add("ImgTop", "Images", "ImgCol", "ImgCol")
        ImgTop.Nodes.Add(".")
        LayTop = TopNod.Nodes.Add("LayTop", "Layers", "LayCol", "LayCol")
        LayTop.Nodes.Add(".")
        LyoTop = TopNod.Nodes.Add("LyoTop", "Layouts", "LyoCol", "LyoCol")
        LyoTop.Nodes.Add(".")
        LtpTop = TopNod.Nodes.Add("LtpTop", "Linetypes", "LtpCol", "LtpCol")
        LtpTop.Nodes.Add(".")
        MatTop = TopNod.Nodes.Add("MatTop", "Materials", "MatCol", "MatCol")
        MatTop.Nodes.Add(".")
        TblTop = TopNod.Nodes.Add("TblTop", "TableStyles", "TblCol", "TblCol")
        TblTop.Nodes.Add(".")
        StyTop = TopNod.Nodes.Add("StyTop", "TextStyles", "StyCol", "StyCol")
        StyTop.Nodes.Add(".")
        UcsTop = TopNod.Nodes.Add("UcsTop", "UCSs", "UcsCol", "UcsCol")
        UcsTop.Nodes.Add(".")
        VueTop = TopNod.Nodes.Add("VueTop", "Views", "VueCol", "VueCol")
        VueTop.Nodes.Add(".")
        XrfTop = TopNod.Nodes.Add("XrfTop", "Xrefs", "XrfCol", "XrfCol")
        XrfTop.Nodes.Add(".")

        ' Only the root is expanded, so the branch captions are visible while their contents stay
        ' collapsed.
        TopNod.Expand()
        IsInit = False

    End Sub

End Class
