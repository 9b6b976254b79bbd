' Runs the command buttons of the object-manager form against the node selected in TreVue: making
' a style current, deleting one item, purging a whole collection, and unloading or reloading
' raster image definitions. Each handler branches on the node's ImageKey, where keys ending in
' "Col" mark collection nodes and keys ending in "Itm" mark item nodes, and reads the ObjectId
' stored in the node's Tag. Purges go to helper routines with the purge level PurLvl.SelectedIndex
' + 1. The tree is then pruned to the ids each helper returns as still present, and the property
' grid is redrawn through PrcGrd_ShowRecord. All database access shares the form-level transaction
' TrnAct, which is disposed only when the form closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ' Form level variables
    Private DatBas As Database
    ''' <summary>
    ''' Single transaction shared by every handler, so each GetObject and purge call joins it, and
    ''' objects opened for write remain open until FormClosing disposes it.
    ''' </summary>
    Private TrnAct As Transaction
    ''' <summary>
    ''' Top-level tree nodes, one per object collection; TreeObjectIds reads the child ids from
    ''' these nodes, and TreeDeleteAllBut prunes their children.
    ''' </summary>
    Private AppTop, BlkTop, DicTop, DimTop, GrpTop, ImgTop, LayTop, LtpTop, LyoTop, MatTop, StyTop, TblTop, UcsTop, VueTop As TreeNode

    ''' <summary>
    ''' Styles and linetypes become current by assigning the Tag ObjectId to the matching database
    ''' property; for UCS and view items only the node text is stored in NewUcs or NewVue, and
    ''' nothing is written to the database here. Any other ImageKey does nothing.
    ''' </summary>
    Private Sub ComCur_Click(sender As Object, e As EventArgs) Handles ComCur.Click
        Select Case TreVue.SelectedNode.ImageKey
            Case "DimItm"
                DatBas.Dimstyle = CType(TreVue.SelectedNode.Tag, ObjectId)
            Case "LtpItm"
                DatBas.Celtype = CType(TreVue.SelectedNode.Tag, ObjectId)
            Case "StyItm"
                DatBas.Textstyle = CType(TreVue.SelectedNode.Tag, ObjectId)
            Case "TblItm"
                DatBas.Tablestyle = CType(TreVue.SelectedNode.Tag, ObjectId)
            Case "UcsItm"
                NewUcs = TreVue.SelectedNode.Text
            Case "VueItm"
                NewVue = TreVue.SelectedNode.Text
        End Select
    End Sub

    ''' <summary>
    ''' Deletes everything deletable under the selected collection node; each helper gets every
    ''' child id and returns those it could not remove, and TreeDeleteAllBut keeps only the nodes
    ''' for those ids.
    ''' </summary>
    Private Sub ComDea_Click(sender As Object, e As EventArgs) Handles ComDea.Click
        Select Case TreVue.SelectedNode.ImageKey
            Case "AppCol"
                Dim AppIds As ObjectIdCollection = TreeObjectIds(AppTop)
                Dim AppRem As ObjectIdCollection = AppIdPurge(DatBas, TrnAct, AppIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(AppTop, AppRem)
                PrcGrd_ShowRecord(Nothing, Nothing)
            ' An empty block collection skips the loop, but the grid is still refreshed.
            Case "BlkCol"
                Dim BlkIds As ObjectIdCollection = TreeObjectIds(BlkTop)
                If BlkIds.Count > 0 Then
                    Dim Done As Boolean = False
                    Dim LstCnt As Integer = BlkIds.Count
                    ' Purges run again on the survivors, because removing some blocks can let a
                    ' later pass remove more. The loop stops when none remain or a pass removes
                    ' nothing; for example, 10 ids whose first pass leaves 4 and second pass
                    ' leaves 4 stop after the second pass.
                    Do
                        Dim BlkRem As ObjectIdCollection = GenOther.BlockPurgeX(DatBas, TrnAct, BlkIds, PurLvl.SelectedIndex + 1)
                        TreeDeleteAllBut(BlkTop, BlkRem)
                        If BlkRem.Count = 0 Then
                            LstCnt = 0
                            Done = True
                        ElseIf BlkRem.Count = LstCnt Then
                            LstCnt = BlkRem.Count
                            Done = True
                        Else
                            LstCnt = BlkRem.Count
                            BlkIds = BlkRem
                        End If
                    Loop Until Done
                End If
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "DicCol"
                Dim DicIds As ObjectIdCollection = TreeObjectIds(DicTop)
                Dim DicRem As ObjectIdCollection = DictionaryPurge(DatBas, TrnAct, DicIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(DicTop, DicRem)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "DimCol"
                Dim DimIds As ObjectIdCollection = TreeObjectIds(DimTop)
                Dim DimRem As ObjectIdCollection = DimStylePurgeX(DatBas, TrnAct, DimIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(DimTop, DimRem)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "GrpCol"
                Dim GrpIds As ObjectIdCollection = TreeObjectIds(GrpTop)
                Dim GrpRem As ObjectIdCollection = GroupPurge(DatBas, TrnAct, GrpIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(GrpTop, GrpRem)
                PrcGrd_ShowRecord(Nothing, Nothing)
            ' Layouts are deleted by name through LayoutManager rather than by id, skipping nodes
            ' drawn in DisCol.
            Case "LyoCol"
                ' Nodes are gathered first and removed after the loop, because removing from
                ' LyoTop.Nodes while enumerating it would break the For Each.
                Dim DelNod As New List(Of TreeNode)
                For Each LyoNod As TreeNode In LyoTop.Nodes
                    If LyoNod.ForeColor <> DisCol Then
                        Dim LyoNam As String = LyoNod.Text
                        LayoutManager.Current.DeleteLayout(LyoNam)
                        DelNod.Add(LyoNod)
                    End If
                Next
                For Each RemNod As TreeNode In DelNod
                    TreVue.Nodes.Remove(RemNod)
                Next
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "LtpCol"
                Dim LtpIds As ObjectIdCollection = TreeObjectIds(LtpTop)
                Dim LtpRem As ObjectIdCollection = LinetypePurge(DatBas, TrnAct, LtpIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(LtpTop, LtpRem)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "MatCol"
                Dim MatIds As ObjectIdCollection = TreeObjectIds(MatTop)
                Dim MatRem As ObjectIdCollection = MaterialPurge(DatBas, TrnAct, MatIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(MatTop, MatRem)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "StyCol"
                Dim StyIds As ObjectIdCollection = TreeObjectIds(StyTop)
                Dim StyRem As ObjectIdCollection = StylePurge(DatBas, TrnAct, StyIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(StyTop, StyRem)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "TblCol"
                Dim TblIds As ObjectIdCollection = TreeObjectIds(TblTop)
                Dim TblRem As ObjectIdCollection = TableStylePurgeX(DatBas, TrnAct, TblIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(TblTop, TblRem)
                PrcGrd_ShowRecord(Nothing, Nothing)
            ' UCS records are erased directly with no purge helper, so the purge level has no
            ' effect and every listed UCS is erased. TreeDeleteNodes then removes exactly those
            ' ids from the tree.
            Case "UcsCol"
                Dim UcsIds As ObjectIdCollection = TreeObjectIds(UcsTop)
                For Each UcsId As ObjectId In UcsIds
                    Dim UcsRec As UcsTableRecord = CType(TrnAct.GetObject(UcsId, OpenMode.ForWrite), UcsTableRecord)
                    UcsRec.Erase()
                Next
                TreeDeleteNodes(UcsTop, UcsIds)
                PrcGrd_ShowRecord(Nothing, Nothing)
            ' Views follow the same direct-erase path as UCS records.
            Case "VueCol"
                Dim VueIds As ObjectIdCollection = TreeObjectIds(VueTop)
                For Each VueId As ObjectId In VueIds
                    Dim VueRec As ViewTableRecord = CType(TrnAct.GetObject(VueId, OpenMode.ForWrite), ViewTableRecord)
                    VueRec.Erase()
                Next
                TreeDeleteNodes(VueTop, VueIds)
                PrcGrd_ShowRecord(Nothing, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Deletes only the selected item by wrapping its id in a one-element collection for the same
    ''' purge helper used for whole collections; the item is gone exactly when the helper's returned
    ''' remainder does not contain it.
    ''' </summary>
    Private Sub ComDei_Click(sender As Object, e As EventArgs) Handles ComDei.Click
        Select Case TreVue.SelectedNode.ImageKey
            Case "AppItm"
                Dim AppId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim AppIds As New ObjectIdCollection(New ObjectId() {AppId})
                Dim AppRem As ObjectIdCollection = AppIdPurge(DatBas, TrnAct, AppIds, PurLvl.SelectedIndex + 1)
                ' Deleted ids are absent from the remainder, so the node is removed; otherwise the
                ' node is kept and the user is warned.
                If Not AppRem.Contains(AppId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete AppId", MsgBoxStyle.Exclamation, Text)
                End If
            Case "BlkItm"
                Dim BlkId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim BlkIds As New ObjectIdCollection(New ObjectId() {BlkId})
                Dim BlkRem As ObjectIdCollection = GenOther.BlockPurgeX(DatBas, TrnAct, BlkIds, PurLvl.SelectedIndex + 1)
                If Not BlkRem.Contains(BlkId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Block", MsgBoxStyle.Exclamation, Text)
                End If
            ' Dictionaries drawn in DisCol are refused before purging. If the purge keeps an
            ' enabled dictionary, the node stays and no message is shown.
            Case "DicItm"
                If TreVue.SelectedNode.ForeColor <> DisCol Then
                    Dim DicId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                    Dim DicIds As New ObjectIdCollection(New ObjectId() {DicId})
                    Dim DicRem As ObjectIdCollection = DictionaryPurge(DatBas, TrnAct, DicIds, PurLvl.SelectedIndex + 1)
                    If Not DicRem.Contains(DicId) Then
                        TreVue.Nodes.Remove(TreVue.SelectedNode)
                        PrcGrd_ShowRecord(Nothing, Nothing)
                    End If
                Else
                    MsgBox("Can't Delete Dictionary", MsgBoxStyle.Exclamation, Text)
                End If
            Case "DimItm"
                Dim DimId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim DimIds As New ObjectIdCollection(New ObjectId() {DimId})
                Dim DimRem As ObjectIdCollection = DimStylePurgeX(DatBas, TrnAct, DimIds, PurLvl.SelectedIndex + 1)
                If Not DimRem.Contains(DimId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete DimStyle", MsgBoxStyle.Exclamation, Text)
                End If
            Case "GrpItm"
                Dim GrpId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim GrpIds As New ObjectIdCollection(New ObjectId() {GrpId})
                Dim GrpRem As ObjectIdCollection = GroupPurge(DatBas, TrnAct, GrpIds, PurLvl.SelectedIndex + 1)
                If Not GrpRem.Contains(GrpId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Group", MsgBoxStyle.Exclamation, Text)
                End If
            ' Disabled layouts are skipped silently, and the grid is refreshed on both paths.
            Case "LyoItm"
                If TreVue.SelectedNode.ForeColor <> DisCol Then
                    Dim LyoNam As String = TreVue.SelectedNode.Text
                    LayoutManager.Current.DeleteLayout(LyoNam)
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                End If
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "LtpItm"
                Dim LtpId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim LtpIds As New ObjectIdCollection(New ObjectId() {LtpId})
                Dim LtpRem As ObjectIdCollection = LinetypePurge(DatBas, TrnAct, LtpIds, PurLvl.SelectedIndex + 1)
                If Not LtpRem.Contains(LtpId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete Linetype", MsgBoxStyle.Exclamation, Text)
                End If
            Case "StyItm"
                Dim StyId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim StyIds As New ObjectIdCollection(New ObjectId() {StyId})
                Dim StyRem As ObjectIdCollection = StylePurge(DatBas, TrnAct, StyIds, PurLvl.SelectedIndex + 1)
                If Not StyRem.Contains(StyId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete TextStyle", MsgBoxStyle.Exclamation, Text)
                End If
            Case "TblItm"
                Dim TblId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim TblIds As New ObjectIdCollection(New ObjectId() {TblId})
                Dim TblRem As ObjectIdCollection = TableStylePurgeX(DatBas, TrnAct, TblIds, PurLvl.SelectedIndex + 1)
                If Not TblRem.Contains(TblId) Then
                    TreVue.Nodes.Remove(TreVue.SelectedNode)
                    PrcGrd_ShowRecord(Nothing, Nothing)
                Else
                    MsgBox("Can't Delete TableStyle", MsgBoxStyle.Exclamation, Text)
                End If
            ' UCS and view items are erased unconditionally, without a purge check or a message.
            Case "UcsItm"
                Dim UcsId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim UcsRec As UcsTableRecord = CType(TrnAct.GetObject(UcsId, OpenMode.ForWrite), UcsTableRecord)
                UcsRec.Erase()
                TreVue.Nodes.Remove(TreVue.SelectedNode)
                PrcGrd_ShowRecord(Nothing, Nothing)
            Case "VueItm"
                Dim VueId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                Dim VueRec As ViewTableRecord = CType(TrnAct.GetObject(VueId, OpenMode.ForWrite), ViewTableRecord)
                VueRec.Erase()
                TreVue.Nodes.Remove(TreVue.SelectedNode)
                PrcGrd_ShowRecord(Nothing, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Purges all raster image definitions in a single pass with no repeat loop, unlike blocks and
    ''' layers.
    ''' </summary>
    Private Sub ImgDea_Click(sender As Object, e As EventArgs) Handles ImgDea.Click
        Dim ImgIds As ObjectIdCollection = TreeObjectIds(ImgTop)
        Dim ImgRem As ObjectIdCollection = RasterPurge(DatBas, TrnAct, ImgIds, PurLvl.SelectedIndex + 1)
        TreeDeleteAllBut(ImgTop, ImgRem)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Same single-item pattern as ComDei, applied to a raster image definition.
    ''' </summary>
    Private Sub ImgDei_Click(sender As Object, e As EventArgs) Handles ImgDei.Click
        Dim ImgRem, ImgIds As ObjectIdCollection
        Dim ImgId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
        ImgIds = New ObjectIdCollection(New ObjectId() {ImgId})
        ImgRem = RasterPurge(DatBas, TrnAct, ImgIds, PurLvl.SelectedIndex + 1)
        If Not ImgRem.Contains(ImgId) Then
            TreVue.Nodes.Remove(TreVue.SelectedNode)
            PrcGrd_ShowRecord(Nothing, Nothing)
        Else
            MsgBox("Can't Delete Image", MsgBoxStyle.Exclamation, Text)
        End If
        ' Runs whether or not the image was deleted, so a successful delete refreshes the grid
        ' twice.
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Reloads every image definition under ImgTop.
    ''' </summary>
    Private Sub ImgRea_Click(sender As Object, e As EventArgs) Handles ImgRea.Click
        Dim ImgIds As ObjectIdCollection = TreeObjectIds(ImgTop)
        For Each ImgId As ObjectId In ImgIds
            Dim ImgDef As RasterImageDef = CType(TrnAct.GetObject(ImgId, OpenMode.ForWrite), RasterImageDef)
            ' Unload before Load forces the image file to be read again, and UpdateEntities then
            ' redraws the images that reference the definition.
            ImgDef.Unload(False)
            ImgDef.Load()
            ImgDef.UpdateEntities()
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Reloads only the selected definition, using the same unload, load and update order.
    ''' </summary>
    Private Sub ImgRei_Click(sender As Object, e As EventArgs) Handles ImgRei.Click
        Dim ImgId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
        Dim ImgDef As RasterImageDef = CType(TrnAct.GetObject(ImgId, OpenMode.ForWrite), RasterImageDef)
        ImgDef.Unload(False)
        ImgDef.Load()
        ImgDef.UpdateEntities()
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Unloads every image definition under ImgTop; UpdateEntities is not called here, unlike the
    ''' reload path.
    ''' </summary>
    Private Sub ImgUna_Click(sender As Object, e As EventArgs) Handles ImgUna.Click
        Dim ImgIds As ObjectIdCollection = TreeObjectIds(ImgTop)
        For Each ImgId As ObjectId In ImgIds
            Dim ImgDef As RasterImageDef = CType(TrnAct.GetObject(ImgId, OpenMode.ForWrite), RasterImageDef)
            ImgDef.Unload(False)
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Unloads only the definition whose id is in the selected node's Tag.
    ''' </summary>
    Private Sub ImgUni_Click(sender As Object, e As EventArgs) Handles ImgUni.Click
        Dim ImgId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
        Dim ImgDef As RasterImageDef = CType(TrnAct.GetObject(ImgId, OpenMode.ForWrite), RasterImageDef)
        ImgDef.Unload(False)
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Purges all layers with the same repeat-until-no-progress loop as blocks. For example, 8
    ''' layers leaving 3 and then 3 stop after the second pass, while 8, 3 and then 0 stop at once
    ''' on the empty result.
    ''' </summary>
    Private Sub LayDea_Click(sender As Object, e As EventArgs) Handles LayDea.Click
        Dim LayIds As ObjectIdCollection = TreeObjectIds(LayTop)
        ' With no layer ids the loop is skipped, but the grid is still refreshed.
        If LayIds.Count > 0 Then
            Dim Done As Boolean = False
            Dim LstCnt As Integer = LayIds.Count
            Do
                Dim LayRem As ObjectIdCollection = LayerPurge(DatBas, TrnAct, LayIds, PurLvl.SelectedIndex + 1)
                TreeDeleteAllBut(LayTop, LayRem)
                ' TreeDeleteAllBut has already pruned the tree to LayRem, so each pass leaves the
                ' tree matching what remains.
                If LayRem.Count = 0 Then
                    LstCnt = 0
                    Done = True
                ElseIf LayRem.Count = LstCnt Then
                    LstCnt = LayRem.Count
                    Done = True
                Else
                    LstCnt = LayRem.Count
                    ' The next pass only retries the layers that survived.
                    LayIds = LayRem
                End If
            Loop Until Done
        End If
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Deletes the selected layer through the same LayerPurge helper. The one-element collection is
    ''' built by Add rather than from an array, which has the same effect.
    ''' </summary>
    Private Sub LayDei_Click(sender As Object, e As EventArgs) Handles LayDei.Click
        Dim LayIds As New ObjectIdCollection
        Dim LayId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
        Dim LayRem As ObjectIdCollection
        LayIds.Add(LayId)
        LayRem = LayerPurge(DatBas, TrnAct, LayIds, PurLvl.SelectedIndex + 1)
        ' The node is removed only if the purge really removed the layer; otherwise the user is
        ' warned and the tree is left unchanged.
        If Not LayRem.Contains(LayId) Then
            TreVue.Nodes.Remove(TreVue.SelectedNode)
            PrcGrd_ShowRecord(Nothing, Nothing)
        Else
            MsgBox("Can't Delete Layer", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    ''' <summary>
    ''' Settings are saved only when the dialog closed with OK.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The transaction is disposed; the database is the open drawing's own and stays open.
        TrnAct.Dispose()
        ' Clearing the field drops the form's reference, so any handler that runs after closing
        ' would meet Nothing.
        DatBas = Nothing
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' The stored purge level is the zero-based list index; the handlers add one to it when
            ' calling the purge helpers.
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PurLvl", PurLvl.SelectedIndex)
            ' The splitter position is kept as the pixel width of the first panel.
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        End If
    End Sub

End Class 'ObjManager
