' Lets the user browse the active drawing's named objects in a tree, show the selected object's
' properties in a grid, edit them, and purge, delete, reload or unload images and layers.
' MainForm_Load opens one transaction on the active document's database and stores it in TrnAct;
' every handler here reads and writes objects through it, and FormClosing disposes it. The grid
' works in two modes: PrcGrd_ShowRecord lists one object as editable Field/Value rows, and
' PrcGrd_ShowTable lists a node's children as read-only columns. Edits in record mode return
' through PrcGrd_CellEndEdit, which writes them to the object by reflection. The purge level
' passed to the purge helpers is the PurLvl combo index plus one.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.ApplicationServices
Partial Public Class ObjManager
    Inherits Form
    ' Delete All Images
    Private Sub ImgDea_Click(sender As Object, e As EventArgs) Handles ImgDea.Click
        ' Get All Image Ids
        Dim ImgIds As ObjectIdCollection = TreeObjectIds(ImgTop)
        ' Purge Unused Images
        Dim UseIds As ObjectIdCollection = RasterPurge(DatBas, TrnAct, ImgIds, PurLvl.SelectedIndex + 1)
        ' Delete Unused Images
        TreeDeleteAllBut(ImgTop, UseIds)
        ' Passing Nothing makes ShowRecord clear the grid and return, so no properties of a
        ' removed image stay on screen.
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub
    ' Delete Image
    Private Sub ImgDei_Click(sender As Object, e As EventArgs) Handles ImgDei.Click
        ' Get Image Id
        Dim ImgId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
        ' RasterPurge takes and returns collections, so the single id is wrapped; the result lists
        ' whichever of the given ids are still in use.
        Dim OrgIds As New ObjectIdCollection({ImgId})
        ' Check If Image Can Be Deleted
        Dim UseIds As ObjectIdCollection = RasterPurge(DatBas, trnact, OrgIds, PurLvl.SelectedIndex + 1)
        ' If the id is absent from the returned set, the purge found the image unused, and its
        ' tree node is removed.
        If Not (UseIds.Contains(ImgId)) Then
            ' Can Delete Image, Delete Image
            TreVue.Nodes.Remove(TreVue.SelectedNode)
            PrcGrd_ShowRecord(Nothing, Nothing)
        Else
            MsgBox("Can't Delete Image", MsgBoxStyle.Exclamation, Me.Text) ' Can't Delete Image
        End If
        ' This runs on both branches, so the grid is also empty after the failure message.
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub
    ' Reload All Image Definitions
    Private Sub ImgRea_Click(sender As Object, e As EventArgs) Handles ImgRea.Click
        Dim ImgIds As ObjectIdCollection = TreeObjectIds(ImgTop) ' Get All Image Nodes
        For Each ImgId As ObjectId In ImgIds 'Process Each Image Node
            ' Reload Image File
            With CType(TrnAct.GetObject(ImgId, OpenMode.ForWrite), RasterImageDef)
                ' Unloading and then loading makes the definition read its file again.
                ' UpdateEntities then refreshes the images that use it. Each definition is opened
                ' for write in the shared transaction.
                .Unload(False)
                .Load()
                .UpdateEntities()
            End With
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub
    ' Reload Image Definition
    Private Sub ImgRei_Click(sender As Object, e As EventArgs) Handles ImgRei.Click
        ' Get Image Definition Id
        Dim ImgId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
        ' Reload Image File
        With CType(TrnAct.GetObject(ImgId, OpenMode.ForWrite), RasterImageDef)
            .Unload(False)
            .Load()
            .UpdateEntities()
        End With
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub
    ' Unload All Image Definitions
    Private Sub ImgUna_Click(sender As Object, e As EventArgs) Handles ImgUna.Click
        Dim ImgIds As ObjectIdCollection = TreeObjectIds(ImgTop) ' Get All Image Nodes
        For Each ImgId As ObjectId In ImgIds 'Process Each Image Node
            ' Unload Image File
            With CType(TrnAct.GetObject(ImgId, OpenMode.ForWrite), RasterImageDef)
                ' Only the file is unloaded; the definition itself stays in the drawing and in the
                ' tree.
                .Unload(False)
            End With
        Next
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub
    ' Unload Image definition
    Private Sub ImgUni_Click(sender As Object, e As EventArgs) Handles ImgUni.Click
        ' Get Image Definition Id
        Dim ImgId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
        ' Unload Image File
        With CType(TrnAct.GetObject(ImgId, OpenMode.ForWrite), RasterImageDef)
            .Unload(False)
        End With
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub
    ' Delete All Layers
    Private Sub LayDea_Click(sender As Object, e As EventArgs) Handles LayDea.Click
        ' Get All Layer Ids
        Dim OrgIds As ObjectIdCollection = TreeObjectIds(LayTop)
        ' The purge repeats on the layers that survive until a pass removes nothing or none
        ' remain. For example, 10 layers leaving 6 in use, then 6 again, stops after the second
        ' pass.
        If OrgIds.Count > 0 Then
            Dim TotChk As Boolean = False
            Dim OrgCnt As Integer = OrgIds.Count
            Do
                ' Purge Unused Layers
                Dim UseIds As ObjectIdCollection = LayerPurge(DatBas, TrnAct, OrgIds, PurLvl.SelectedIndex + 1)
                ' Delete Unused Layers
                TreeDeleteAllBut(LayTop, UseIds)
                ' Nothing left in use: every layer was purged, so the loop ends.
                If UseIds.Count = 0 Then
                    OrgCnt = 0
                    TotChk = True
                ElseIf UseIds.Count = OrgCnt Then
                    OrgCnt = UseIds.Count
                    TotChk = True
                Else
                    ' Some layers were removed, so the next pass tests only the survivors against
                    ' the new count.
                    OrgCnt = UseIds.Count
                    OrgIds = UseIds
                End If
            Loop Until TotChk
        End If
        PrcGrd_ShowRecord(Nothing, Nothing)
    End Sub
    ' Delete Layer
    Private Sub LayDei_Click(sender As Object, e As EventArgs) Handles LayDei.Click
        ' Get Layer Id
        Dim LayIds As New ObjectIdCollection
        ' The selected node's Tag holds the layer's ObjectId; it is the one id given to
        ' LayerPurge.
        Dim LayId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
        LayIds.Add(LayId)
        ' Check If Layer Can Be Deleted
        Dim UseIds As ObjectIdCollection = LayerPurge(DatBas, TrnAct, LayIds, PurLvl.SelectedIndex + 1)
        If Not (UseIds.Contains(LayId)) Then
            ' Can Delete Layer, Delete Layer
            TreVue.Nodes.Remove(TreVue.SelectedNode)
            PrcGrd_ShowRecord(Nothing, Nothing)
            ' Returning here means the warning below is shown only when the layer is still in use.
            Exit Sub
        End If
        MsgBox("Can't Delete Layer", MsgBoxStyle.Exclamation, Me.Text) ' Can't Delete Layer
    End Sub
    ' Dispose Of Transaction
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The transaction is disposed however the form closes; settings are saved only when
        ' DialogResult is OK.
        TrnAct.Dispose()
        ' Preserve Settings
        If DialogResult = DialogResult.OK Then
            RegPutValue("ToolPac", ObjKey, "PurLvl", PurLvl.SelectedIndex)
            RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        End If
    End Sub
    ' Initialize Tree And DataGrid Views
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Restores the saved purge level (default index 0) and splitter position (default: the
        ' current left panel width).
        PurLvl.SelectedIndex = CType(RegGetValue("ToolPac", ObjKey, "PurLvl", 0), Integer)
        SplCon.SplitterDistance = CType(RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width), Integer)
        DatBas = Core.Application.DocumentManager.MdiActiveDocument.Database
        ' This transaction stays open for the form's whole life, and every GetObject call in this
        ' file uses it.
        TrnAct = DatBas.TransactionManager.StartTransaction
        ' Add Root Nodes To Tree
        With TreVue.Nodes("TopNod")
            AppTop = .Nodes.Add("AppTop", "AppIds", "AppCol", "AppCol")
            ' Each category gets a "." placeholder child so the tree shows an expand button before
            ' the real entries are added.
            AppTop.Nodes.Add(".")
            BlkTop = .Nodes.Add("BlkTop", "Blocks", "BlkCol", "BlkCol")
            BlkTop.Nodes.Add(".")
            DicTop = .Nodes.Add("DicTop", "Dictionaries", "DicCol", "DicCol")
            DicTop.Nodes.Add(".")
            DimTop = .Nodes.Add("DimTop", "DimStyles", "DimCol", "DimCol")
            DimTop.Nodes.Add(".")
            GrpTop = .Nodes.Add("GrpTop", "Groups", "GrpCol", "GrpCol")
            GrpTop.Nodes.Add(".")
            ImgTop = .Nodes.Add("ImgTop", "Images", "ImgCol", "ImgCol")
            ImgTop.Nodes.Add(".")
            LayTop = .Nodes.Add("LayTop", "Layers", "LayCol", "LayCol")
            LayTop.Nodes.Add(".")
            LyoTop = .Nodes.Add("LyoTop", "Layouts", "LyoCol", "LyoCol")
            LyoTop.Nodes.Add(".")
            LtpTop = .Nodes.Add("LtpTop", "Linetypes", "LtpCol", "LtpCol")
            LtpTop.Nodes.Add(".")
            MatTop = .Nodes.Add("MatTop", "Materials", "MatCol", "MatCol")
            MatTop.Nodes.Add(".")
            TblTop = .Nodes.Add("TblTop", "TableStyles", "TblCol", "TblCol")
            TblTop.Nodes.Add(".")
            StyTop = .Nodes.Add("StyTop", "TextStyles", "StyCol", "StyCol")
            StyTop.Nodes.Add(".")
            UcsTop = .Nodes.Add("UcsTop", "UCSs", "UcsCol", "UcsCol")
            UcsTop.Nodes.Add(".")
            VueTop = .Nodes.Add("VueTop", "Views", "VueCol", "VueCol")
            VueTop.Nodes.Add(".")
            XrfTop = .Nodes.Add("XrfTop", "Xrefs", "XrfCol", "XrfCol")
            XrfTop.Nodes.Add(".")
            .Expand()
        End With
        IsInit = False
    End Sub
    ' Process Cell Value Change
    Private Sub PrcGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        ' The selected node's object is opened for write. The edited row's field name and new text
        ' are read from the grid.
        Dim ObjBas As DBObject = TrnAct.GetObject(CType(TreVue.SelectedNode.Tag, ObjectId), OpenMode.ForWrite)
        Dim FldNme As String = CType(PrcGrd("FldCol", e.RowIndex).Value, String)
        Dim FldVal As String = CType(PrcGrd("ValCol", e.RowIndex).Value, String)
        Dim ObjPis As System.Reflection.PropertyInfo() = ObjBas.GetType().GetProperties()
        For Each ObjPin In ObjPis
            If ObjPin.Name = FldNme Then
                ' The property is chosen by matching its name, and the conversion is chosen by the
                ' runtime type name of its current value.
                Select Case ObjPin.GetValue(ObjBas, Nothing).GetType.Name
                    Case "BlockScaling"
                        ' Only the exact text "Any" gives BlockScaling.Any; any other text gives
                        ' Uniform.
                        Dim BlkScl As BlockScaling = CType(IIf(FldVal = "Any", BlockScaling.Any, BlockScaling.Uniform), BlockScaling)
                        CallByName(ObjBas, FldNme, CallType.Set, BlkScl)
                    Case "LineWeight"
                        ' WgtDic maps display text to the integer lineweight; its keys are the
                        ' same items ShowRecord puts in the combo box.
                        Dim FldVln As Integer = WgtDic(FldVal)
                        CallByName(ObjBas, FldNme, CallType.Set, FldVln)
                    Case "Point2d"
                        ' The text is split on commas, so "1,2" gives Point2d(1, 2). This matches
                        ' ShowRecord, which strips the parentheses from the displayed value.
                        Dim StrLst As New List(Of String)(FldVal.Split(CType(",", Char)))
                        Dim PntBas As New Point2d(CDbl(StrLst(0)), CDbl(StrLst(1)))
                        CallByName(ObjBas, FldNme, CallType.Set, PntBas)
                    Case "Point3d"
                        Dim StrLst As New List(Of String)(FldVal.Split(CType(",", Char)))
                        Dim PntBas As New Point3d(CDbl(StrLst(0)), CDbl(StrLst(1)), CDbl(StrLst(2)))
                        CallByName(ObjBas, FldNme, CallType.Set, PntBas)
                    Case "Vector3d"
                        Dim StrLst As New List(Of String)(FldVal.Split(CType(",", Char)))
                        Dim VecBas As New Vector3d(CDbl(StrLst(0)), CDbl(StrLst(1)), CDbl(StrLst(2)))
                        CallByName(ObjBas, FldNme, CallType.Set, VecBas)
                    Case "String"
                        CallByName(ObjBas, FldNme, CallType.Set, FldVal)
                        ' After a PathName change, the selected object's id is passed to
                        ' ReloadXrefs so the new path is loaded.
                        If FldNme = "PathName" Then
                            Dim OrgIds As New ObjectIdCollection
                            Dim UrfId As ObjectId = CType(TreVue.SelectedNode.Tag, ObjectId)
                            OrgIds.Add(UrfId)
                            DatBas.ReloadXrefs(OrgIds)
                        End If
                    Case "UnitsValue"
                        ' The text's position in UniLst is cast to UnitsValue, so UniLst must list
                        ' the names in enum-value order. Unknown text gives -1.
                        Dim UniVal As UnitsValue = CType(UniLst.IndexOf(FldVal), UnitsValue)
                        CallByName(ObjBas, FldNme, CallType.Set, UniVal)
                    Case Else
                        ' Other types rely on CallByName's late-bound conversion from text. A
                        ' failed conversion is reported and the cell shows the old value again.
                        Try
                            CallByName(ObjBas, FldNme, CallType.Set, FldVal)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
                            PrcGrd("ValCol", e.RowIndex).Value = ObjPin.GetValue(ObjBas, Nothing).ToString
                        End Try
                End Select
                ' A renamed object's tree node takes the new text, and the tree is re-sorted so it
                ' appears in order.
                If FldNme = "Name" Then
                    TreVue.SelectedNode.Text = FldVal
                    TreVue.Sort()
                End If
            End If
        Next
    End Sub
    ' Process Combo Box In Edit Mode
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        ' Commits the cell as soon as it becomes dirty, so a combo box choice is stored at once
        ' rather than when the user leaves the cell.
        If PrcGrd.IsCurrentCellDirty Then
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    ''' <summary>
    ''' Builds a Field/Value grid for one object: a row for each name in FldLst that matches a
    ''' public property of the object, in FldLst order. A Nothing object leaves the grid empty with
    ''' no columns.
    ''' </summary>
    Private Sub PrcGrd_ShowRecord(PrcObj As DBObject, FldLst As List(Of String))
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        If PrcObj Is Nothing Then Exit Sub
        PrcGrd.SuspendLayout()
        PrcGrd.Columns.Add("FldCol", "Field")
        PrcGrd.Columns("FldCol").DefaultCellStyle.BackColor = Me.BackColor
        PrcGrd.Columns("FldCol").ReadOnly = True
        PrcGrd.Columns.Add("ValCol", "Value")
        PrcGrd.Columns("ValCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Dim ObjPis As System.Reflection.PropertyInfo() = PrcObj.GetType().GetProperties()
        ' Looping over FldLst on the outside keeps the caller's order; names with no matching
        ' property produce no row.
        For Each Str In FldLst
            For Each ObjPin In ObjPis
                If ObjPin.Name = Str Then
                    Dim PrcIdx As Integer = PrcGrd.Rows.Add(Str, "")
                    Dim FldVal As Object = ObjPin.GetValue(PrcObj, Nothing)
                    Dim RecVal As String = FldVal.ToString
                    Dim AllChk As Boolean
                    Select Case FldVal.GetType.Name
                        Case "Boolean"
                            Dim CboCel As New DataGridViewComboBoxCell
                            CboCel.Items.Add("True")
                            CboCel.Items.Add("False")
                            PrcGrd("ValCol", PrcIdx) = CboCel
                        Case "BlockScaling"
                            Dim CboCel As New DataGridViewComboBoxCell
                            CboCel.Items.Add("Any")
                            CboCel.Items.Add("Uniform")
                            PrcGrd("ValCol", PrcIdx) = CboCel
                        ' Color, Transparency and String values stay in a plain text cell showing
                        ' their ToString text.
                        Case "Color", "Transparency"
                        Case "LineWeight"
                            Dim CboCel As New DataGridViewComboBoxCell
                            For Each KvpVal As KeyValuePair(Of String, Integer) In WgtDic
                                CboCel.Items.Add(KvpVal.Key)
                            Next
                            ' Layer items (image key LayItm) are not offered the ByBlock or
                            ' ByLayer lineweights.
                            If TreVue.SelectedNode.SelectedImageKey = "LayItm" Then
                                CboCel.Items.Remove("ByBlock")
                                CboCel.Items.Remove("ByLayer")
                            End If
                            PrcGrd("ValCol", PrcIdx) = CboCel
                        Case "Point2d", "Point3d", "Vector3d"
                            ' "(1,2,3)" is shown as "1,2,3", which is the form CellEndEdit splits
                            ' back into numbers.
                            RecVal = RecVal.Replace("(", "").Replace(")", "")
                        Case "String"
                        Case "UnitsValue"
                            Dim CboCel As New DataGridViewComboBoxCell
                            CboCel.Items.AddRange(UniLst.ToArray)
                            PrcGrd("ValCol", PrcIdx) = CboCel
                        Case Else
                    End Select
                    ' The value is set after any combo cell replaces the text cell. Boolean and
                    ' enum ToString text matches the combo items added above.
                    PrcGrd("ValCol", PrcIdx).Value = RecVal
                    AllChk = ObjPin.CanWrite
                    ' A row is read-only when the property has no setter, and Name is also locked
                    ' for nodes drawn in DisCol.
                    If Str = "Name" And TreVue.SelectedNode.ForeColor = DisCol Then AllChk = False
                    If AllChk = False Then
                        PrcGrd.Rows(PrcIdx).ReadOnly = True
                        PrcGrd("ValCol", PrcIdx).Style.BackColor = Me.BackColor
                    End If
                End If
            Next
        Next
        ' Record mode allows editing by keystroke or F2. Clearing the current cell leaves no row
        ' selected at first.
        PrcGrd.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        PrcGrd.CurrentCell = Nothing
        PrcGrd.ResumeLayout()
    End Sub
    ' Show Properties In Tabular Format
    Private Sub PrcGrd_ShowTable(PrcNod As TreeNode, FldLst As List(Of String))
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        ' A node with no children leaves the grid empty with no columns.
        If PrcNod.Nodes.Count = 0 Then Exit Sub
        PrcGrd.SuspendLayout()
        For Each Str In FldLst
            PrcGrd.Columns.Add(Str, Str)
            PrcGrd.Columns(Str).ReadOnly = True
        Next
        For Each ChdNod As TreeNode In PrcNod.Nodes
            Dim ObjId As ObjectId = CType(ChdNod.Tag, ObjectId)
            Dim PrcIdx As Integer = PrcGrd.Rows.Add()
            PrcGrd("Name", PrcIdx).Value = ChdNod.Text
            ' Children whose Tag id is not valid keep only their name; their other cells stay
            ' blank.
            If ObjId.IsValid Then
                Dim ObjBas As DBObject = TrnAct.GetObject(ObjId, OpenMode.ForRead)
                Dim ObjPis As System.Reflection.PropertyInfo() = ObjBas.GetType().GetProperties()
                For Each ObjPin In ObjPis
                    If PrcGrd.Columns.Contains(ObjPin.Name) Then
                        Dim RecVal As String = ObjPin.GetValue(ObjBas, Nothing).ToString()
                        ' Only values wrapped in parentheses, such as points, lose them, so
                        ' "(0,0,0)" shows as "0,0,0".
                        If RecVal.StartsWith("(") And RecVal.EndsWith(")") Then
                            RecVal = RecVal.Replace("(", "").Replace(")", "")
                        End If
                        PrcGrd(ObjPin.Name, PrcIdx).Value = RecVal
                    End If
                Next
            End If
        Next
        ' Rows are sorted ascending on the first column, and editing is switched to
        ' programmatic-only, since this view is read-only.
        PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
        PrcGrd.CurrentCell = Nothing
        PrcGrd.ResumeLayout()
    End Sub
    ' Purge All
    Private Sub PurAll_Click(sender As Object, e As EventArgs) Handles PurAll.Click
        ' This local Boolean hides the PurLvl combo, so the combo is reached through Me.PurLvl.
        ' Level index 0 purges without asking; any higher level needs Yes to the confirmation.
        Dim PurLvl As Boolean = True
        If Me.PurLvl.SelectedIndex > 0 AndAlso MsgBox("Are you sure you want to do " & Me.PurLvl.Text.ToLower & " purging?" &
                vbCrLf & vbCrLf &
                "This option should be used with extreme caution" & vbCrLf &
                "and only when backup copies of drawings exist.",
                 MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.No Then
            PurLvl = False
        End If
        If PurLvl Then
            ' Each top node in AllTop is selected and TreVue_AfterExpand is run before its
            ' delete-all handler. Images, layers and xrefs have their own handlers; every other
            ' category uses ComDea_Click.
            For Each TopNod As TreeNode In AllTop
                TreVue.SelectedNode = TopNod
                TreVue_AfterExpand(Nothing, Nothing)
                If TopNod.Name = ImgTop.Name Then
                    ImgDea_Click(Nothing, Nothing)
                ElseIf TopNod.Name = LayTop.Name Then
                    LayDea_Click(Nothing, Nothing)
                ElseIf TopNod.Name = XrfTop.Name Then
                    XrfDea_Click(Nothing, Nothing)
                Else
                    ComDea_Click(Nothing, Nothing)
                End If
            Next
        End If
    End Sub
End Class
