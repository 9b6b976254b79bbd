' Lets a user browse and edit the objects of the active drawing and purge unused ones. On load,
' the form opens one transaction on the active document's database and builds a tree of object
' categories. The other handlers in this file read and write objects through that shared
' transaction. The grid shows either a read-only table of the objects under a category node or an
' editable list of one object's properties. Properties are read and written by reflection, and
' edits are turned back into typed values by CallByName. Purge All selects each category in turn,
' loads its children through the tree's expand handler and calls that category's purge handler;
' AppIdPurge and DictionaryPurge return the ids they could not remove.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.LayerManager
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports GsDrw = Teigha.GraphicsSystem
Imports BrxDbg = Bricscad.DatabaseServices
Imports BrxGrm = Bricscad.GraphicsInterface
Imports BrxLmg = Bricscad.LayerManager
Imports System.Reflection
Imports ToolPac.GenVar
Imports ToolPac.GenOther
Imports ToolPac.SupExtRegistry

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Restores the saved purge level and splitter position, opens the shared transaction, and adds
    ''' one tree node per object category under TopNod.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '   Retrieve user settings
        PurLvl.SelectedIndex = RegGetValue("ToolPac", ObjKey, "PurLvl", 0)
        ' When no splitter value has been stored, the current width of the first panel is used, so
        ' the layout is unchanged on first run.
        SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        ' The database and transaction are kept in form fields. They must be set before any grid
        ' or purge handler runs, because every GetObject call in this file goes through TrnAct.
        DatBas = Application.DocumentManager.MdiActiveDocument.Database
        TrnAct = DatBas.TransactionManager.StartTransaction
        '   Build the category nodes
        With TreVue.Nodes("TopNod")
            AppTop = .Nodes.Add("AppTop", "AppIds", "AppCol", "AppCol")
            ' The single "." child gives each category node an expand sign before its real
            ' contents are loaded. The same pattern repeats for every category below.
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
        ' The list is filled here, once the category nodes exist; Purge All walks it.
        AllTop = New List(Of TreeNode) From {AppTop, BlkTop, DimTop, GrpTop, ImgTop, LayTop, LyoTop,
                                             LtpTop, MatTop, StyTop, TblTop, UcsTop, VueTop, XrfTop, DicTop}
        IsInit = False
    End Sub

    ''' <summary>
    ''' Writes an edited Value cell back to the object of the selected tree node. It opens the
    ''' object for write and finds the property named in the row's Field cell. It then converts the
    ''' cell text according to the type of the property's current value.
    ''' </summary>
    Private Sub PrcGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        Dim PrcObj As Object = TrnAct.GetObject(TreVue.SelectedNode.Tag, OpenMode.ForWrite)
        Dim FldVal As String = PrcGrd.Item("FldCol", e.RowIndex).Value
        Dim CelVal As String = PrcGrd.Item("ValCol", e.RowIndex).Value
        Dim PrpNfo() As System.Reflection.PropertyInfo = PrcObj.GetType.GetProperties()
        Dim PrcPrp As PropertyInfo
        For Each PrcPrp In PrpNfo
            If PrcPrp.Name = FldVal Then
                Dim PrpVal As Object = PrcPrp.GetValue(PrcObj, Nothing)
                Select Case PrpVal.GetType.Name
                    ' "Any" maps to BlockScaling.Any, and any other text maps to Uniform.
                    Case "BlockScaling" : Dim NewScl As BlockScaling = IIf(CelVal = "Any", BlockScaling.Any, BlockScaling.Uniform) : CallByName(PrcObj, FldVal, CallType.Set, NewScl)
                    ' WgtDic maps the displayed weight name to the value that is assigned.
                    Case "LineWeight" : CallByName(PrcObj, FldVal, CallType.Set, WgtDic(CelVal))
                    ' The cell holds comma-separated coordinates, so "1.5,2" becomes the point
                    ' (1.5, 2).
                    ' Text with too few parts or a part that is not a number keeps the point, and
                    ' the grid shows it again.
                    Case "Point2d" : Try : Dim VecAry As New List(Of String)(CelVal.Split(",")) : Dim SngPnt As New Point2d(VecAry(0), VecAry(1)) : CallByName(PrcObj, FldVal, CallType.Set, SngPnt) : Catch ex As Exception : PrcGrd.Item("ValCol", e.RowIndex).Value = PrpVal.ToString.Replace("(", "").Replace(")", "") : End Try
                    ' Point3d and Vector3d cells are both parsed as a Point3d, so "1,2,3" becomes
                    ' (1,2,3). Parts after the third are ignored. A Vector3d property receives the
                    ' point converted with GetAsVector. If parsing fails, the old value is shown
                    ' again without its parentheses.
                    Case "Point3d", "Vector3d" : Try : Dim VecAry As New List(Of String)(CelVal.Split(",")) : Dim SngVec As New Point3d(VecAry(0), VecAry(1), VecAry(2)) : If TypeOf PrpVal Is Vector3d Then CallByName(PrcObj, FldVal, CallType.Set, SngVec.GetAsVector()) Else CallByName(PrcObj, FldVal, CallType.Set, SngVec)
                        Catch ex As Exception : PrcGrd.Item("ValCol", e.RowIndex).Value = PrpVal.ToString.Replace("(", "").Replace(")", "") : End Try
                    ' A string is assigned as typed. When the field is PathName, the selected xref
                    ' is reloaded at once so the new path is used.
                    Case "String" : CallByName(PrcObj, FldVal, CallType.Set, CelVal)
                        If FldVal = "PathName" Then
                            Dim ObjAry As New ObjectIdCollection
                            ObjAry.Add(TreVue.SelectedNode.Tag)
                            DatBas.ReloadXrefs(ObjAry)
                        End If
                    ' The position of the chosen text in UniLst is cast to UnitsValue, so the
                    ' order of UniLst must match the enumeration's values.
                    Case "UnitsValue" : Dim NewUni As UnitsValue = UniLst.IndexOf(CelVal) : CallByName(PrcObj, FldVal, CallType.Set, NewUni)
                    ' Other types get the raw string. If the conversion fails, the property keeps
                    ' its value and the grid shows that value again.
                    Case Else : Try : CallByName(PrcObj, FldVal, CallType.Set, CelVal) : Catch ex As Exception : PrcGrd.Item("ValCol", e.RowIndex).Value = PrpVal.ToString : End Try
                End Select
                ' A rename also changes the tree node's text and re-sorts the tree, keeping the
                ' tree in step with the object.
                If FldVal = "Name" Then
                    TreVue.SelectedNode.Text = CelVal
                    TreVue.Sort()
                End If
            End If
        Next
    End Sub

    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        ' Commits each change as soon as the cell becomes dirty, so a pick from a combo box cell
        ' reaches the cell value without the user having to leave the cell.
        If PrcGrd.IsCurrentCellDirty Then PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>
    ''' Shows one object as Field/Value rows, one row for each name in FldLst, in FldLst order. A
    ''' name the object has no property for gets no row, and a Nothing object leaves the grid empty.
    ''' Enumerated types get combo box cells; Color, Transparency, String and every other type stay
    ''' as plain text cells.
    ''' </summary>
    Private Sub PrcGrd_ShowRecord(ByVal PrcObj As DBObject, ByVal FldLst As List(Of String))
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        If PrcObj Is Nothing Then Exit Sub
        PrcGrd.SuspendLayout()
        PrcGrd.Columns.Add("FldCol", "Field")
        PrcGrd.Columns("FldCol").DefaultCellStyle.BackColor = BackColor
        PrcGrd.Columns("FldCol").ReadOnly = True
        PrcGrd.Columns.Add("ValCol", "Value")
        PrcGrd.Columns("ValCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Dim PrpNfo() As System.Reflection.PropertyInfo = PrcObj.GetType.GetProperties()
        For Each FldVal As String In FldLst
            For Each PrcPrp As PropertyInfo In PrpNfo
                If PrcPrp.Name = FldVal Then
                    Dim RowInd As Integer = PrcGrd.Rows.Add(FldVal, "")
                    Dim PrpVal As Object = PrcPrp.GetValue(PrcObj, Nothing)
                    Dim CelVal As String = PrpVal.ToString
                    Select Case PrpVal.GetType.Name
                        Case "Boolean"
                            Dim TfbCel As New DataGridViewComboBoxCell
                            TfbCel.Items.Add("True")
                            TfbCel.Items.Add("False")
                            PrcGrd.Item("ValCol", RowInd) = TfbCel
                        Case "BlockScaling"
                            Dim TfbCel As New DataGridViewComboBoxCell
                            TfbCel.Items.Add("Any")
                            TfbCel.Items.Add("Uniform")
                            PrcGrd.Item("ValCol", RowInd) = TfbCel
                        Case "Color"
                        Case "LineWeight"
                            Dim LwtCel As New DataGridViewComboBoxCell
                            For Each WgtKvp As KeyValuePair(Of String, Integer) In WgtDic
                                LwtCel.Items.Add(WgtKvp.Key)
                            Next
                            ' For nodes shown with the layer item image, ByBlock and ByLayer are
                            ' left out of the weight list.
                            If TreVue.SelectedNode.SelectedImageKey = "LayItm" Then
                                LwtCel.Items.Remove("ByBlock")
                                LwtCel.Items.Remove("ByLayer")
                            End If
                            PrcGrd.Item("ValCol", RowInd) = LwtCel
                        Case "Point2d", "Point3d", "Vector3d"
                            ' "(1,2,3)" is shown as "1,2,3", the comma form that
                            ' PrcGrd_CellEndEdit parses back.
                            CelVal = CelVal.Replace("(", "").Replace(")", "")
                        Case "Transparency"
                        Case "UnitsValue"
                            Dim UniCel As New DataGridViewComboBoxCell
                            UniCel.Items.AddRange(UniLst.ToArray)
                            PrcGrd.Item("ValCol", RowInd) = UniCel
                        Case "String"
                    End Select
                    PrcGrd.Item("ValCol", RowInd).Value = CelVal
                    Dim RowEdt As Boolean = PrcPrp.CanWrite
                    ' A Name row is locked when the node is drawn in DisCol, even if the property
                    ' has a setter.
                    If FldVal = "Name" And TreVue.SelectedNode.ForeColor = DisCol Then RowEdt = False
                    If Not RowEdt Then
                        PrcGrd.Rows(RowInd).ReadOnly = True
                        PrcGrd.Item("ValCol", RowInd).Style.BackColor = BackColor
                    End If
                End If
            Next
        Next
        ' In this view cells open for editing on a keystroke or F2, while PrcGrd_ShowTable uses
        ' EditProgrammatically.
        PrcGrd.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        PrcGrd.CurrentCell = Nothing
        PrcGrd.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Shows the children of a category node as a table, one row per child and one read-only column
    ''' per name in FldLst. FldLst must contain "Name", because each row's Name cell is filled from
    ''' the node text. A child whose Tag gives an invalid ObjectId, such as the "." placeholder,
    ''' gets a row holding only its name.
    ''' </summary>
    Private Sub PrcGrd_ShowTable(ByVal PrcNod As TreeNode, ByVal FldLst As List(Of String))
        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()
        If PrcNod.Nodes.Count <= 0 Then Exit Sub
        PrcGrd.SuspendLayout()
        Dim ColNam As String
        For Each ColNam In FldLst
            PrcGrd.Columns.Add(ColNam, ColNam)
            PrcGrd.Columns(ColNam).ReadOnly = True
        Next
        Dim ObjNod As TreeNode
        For Each ObjNod In PrcNod.Nodes
            Dim CurObj As ObjectId = ObjNod.Tag
            Dim RowInd As Integer = PrcGrd.Rows.Add()
            PrcGrd.Item("Name", RowInd).Value = ObjNod.Text
            If CurObj.IsValid Then
                Dim PrcObj As DBObject = TrnAct.GetObject(CurObj, OpenMode.ForRead)
                Dim PrpNfo() As System.Reflection.PropertyInfo = PrcObj.GetType.GetProperties()
                Dim PrcPrp As PropertyInfo
                For Each PrcPrp In PrpNfo
                    ' Only properties that have a matching column are read, so the object's other
                    ' properties are skipped.
                    If PrcGrd.Columns.Contains(PrcPrp.Name) Then
                        Dim PrpVal As Object = PrcPrp.GetValue(PrcObj, Nothing)
                        Dim CelVal As String = PrpVal.ToString
                        ' Only values wrapped in parentheses are stripped, so "(1,2,0)" becomes
                        ' "1,2,0", while other text, including text that merely contains
                        ' parentheses, stays as it is.
                        If CelVal.StartsWith("(") And CelVal.EndsWith(")") Then
                            CelVal = CelVal.Replace("(", "").Replace(")", "")
                        End If
                        PrcGrd.Item(PrcPrp.Name, RowInd).Value = CelVal
                    End If
                Next
            End If
        Next
        ' Rows are sorted by the first column, and EditProgrammatically keeps the user from
        ' editing the table.
        PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
        PrcGrd.CurrentCell = Nothing
        PrcGrd.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Runs a purge of every category. Level index 0 runs at once, while any higher level first
    ''' asks for confirmation, and No cancels the whole run.
    ''' </summary>
    Private Sub PurAll_Click(sender As Object, e As EventArgs) Handles PurAll.Click
        Dim DoPurge As Boolean = True
        If PurLvl.SelectedIndex > 0 Then
            Dim TxtMsg, TxtSrc As String
            TxtMsg = "Are you sure you want to do " & PurLvl.Text.ToLower & " purging?" & vbCrLf
            TxtMsg &= vbCrLf
            TxtMsg &= "This option should be used with extreme caution" & vbCrLf
            TxtMsg &= "and only when backup copies of drawings exist."
            TxtSrc = Me.Text
            Dim MsgRpl As Microsoft.VisualBasic.MsgBoxResult = MsgBox(TxtMsg, MsgBoxStyle.YesNo, TxtSrc)
            If MsgRpl = MsgBoxResult.No Then DoPurge = False
        End If
        If DoPurge Then
            ' Categories are processed in AllTop order, so dictionaries come last. Each node is
            ' selected and its children are loaded through TreVue_AfterExpand before the handler
            ' runs, because the handlers work on the selected node. Images, layers and xrefs have
            ' their own handlers, and every other category uses ComDea_Click.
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

    ''' <summary>
    ''' Purges the application ids in OidCol and returns a copy of OidCol minus the ids that were
    ''' erased. When UseLev is above 1, the names are collected first. When UseLev is above 2, each
    ''' app's extended data is also cleared from every entity in every block, so more ids become
    ''' unreferenced before the purge.
    ''' </summary>
    Private Function AppIdPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        AppIdPurge = OidCollectionCloneX(OidCol)
        Dim AppNamLst As New List(Of String)
        If UseLev > 1 Then
            Dim RgtAppTblRec As RegAppTableRecord
            For Each ItmOid As ObjectId In OidCol
                RgtAppTblRec = TrnAct.GetObject(ItmOid, OpenMode.ForRead)
                AppNamLst.Add(RgtAppTblRec.Name)
            Next
            ' When "RAK" is among the ids, every layer's XData is set to a buffer holding only
            ' that app name, which removes that app's data from the layers. The name is then
            ' dropped from the list, so the entity pass does not handle it again.
            If AppNamLst.Contains("RAK") Then
                Dim ObjRsb As New ResultBuffer
                ObjRsb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "RAK"))
                Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
                For Each ItmOid In LayTab
                    Dim LayTblRec As LayerTableRecord = TrnAct.GetObject(ItmOid, OpenMode.ForWrite)
                    LayTblRec.XData = ObjRsb
                Next
                AppNamLst.Remove("RAK")
            End If
        End If
        If UseLev > 2 Then
            Dim BlkTab As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead)
            For Each BlkOid As ObjectId In BlkTab
                ' The fourth argument forces objects to open even on locked layers, so entities on
                ' those layers are cleared as well.
                Dim BlkTblRec As BlockTableRecord = TrnAct.GetObject(BlkOid, OpenMode.ForRead, False, True)
                For Each EntOid As ObjectId In BlkTblRec
                    Dim EntObj As Entity = TrnAct.GetObject(EntOid, OpenMode.ForWrite, False, True)
                    ' For an entity that has any extended data, a buffer holding only one app name
                    ' is assigned for each remaining name, clearing that app's data on the entity.
                    If EntObj.XData IsNot Nothing Then
                        For Each AppNam As String In AppNamLst
                            Dim NewRsb As New ResultBuffer
                            NewRsb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                            EntObj.XData = NewRsb
                        Next
                    End If
                Next
            Next
        End If
        ' Database.Purge removes from OidCol the ids that are still referenced. Every id left is
        ' erased and dropped from the result. For example, with 5 ids in and 2 still referenced, 3
        ' are erased and the 2 referenced ids are returned.
        DatBas.Purge(OidCol)
        For Each ItmOid As ObjectId In OidCol
            Dim RgtAppTblRec As RegAppTableRecord = TrnAct.GetObject(ItmOid, OpenMode.ForRead)
            RgtAppTblRec.UpgradeOpen()
            RgtAppTblRec.Erase()
            AppIdPurge.Remove(ItmOid)
        Next
    End Function

    ''' <summary>
    ''' Removes each dictionary id from the named objects dictionary and erases it, but only when
    ''' UseLev is above 1; at lower levels every id is returned unchanged. If removing or erasing an
    ''' id throws, that id is skipped and stays in the returned copy.
    ''' </summary>
    Private Function DictionaryPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        DictionaryPurge = OidCollectionCloneX(OidCol)
        If UseLev > 1 Then
            Dim NamObjDic As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForWrite)
            For Each ItmOid As ObjectId In OidCol
                Try
                    NamObjDic.Remove(ItmOid)
                    TrnAct.GetObject(ItmOid, OpenMode.ForWrite).Erase()
                    DictionaryPurge.Remove(ItmOid)
                Catch ex As Exception
                End Try
            Next
        End If
    End Function

End Class
