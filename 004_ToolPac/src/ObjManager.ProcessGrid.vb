' Shows and edits the properties of AutoCAD database objects in a grid for the selected tree node,
' and purges named objects. PrcGrd_ShowRecord builds a Field/Value grid by reflection over the
' listed properties, using combo cells for enumerated types. PrcGrd_CellEndEdit parses the edited
' text back into the property's type and sets it with CallByName. PrcGrd_ShowTable lists a node's
' children one per row. These methods share the form's TrnAct, DatBas, TreVue, WgtDic and UniLst,
' which must already be filled; AppIdPurge and DictionaryPurge return the ids they did not erase.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Reflection
Imports Exp = System.Linq.Expressions
Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Top-level tree nodes that PurAll_Click walks in order.
    ''' </summary>
    Private AllTop As List(Of TreeNode)

    ''' <summary>
    ''' Maps line weight display text to the integer written back; its keys fill the LineWeight
    ''' combo, so any choice made there is found again on edit.
    ''' </summary>
    Private WgtDic As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Unit display names whose list position is stored as the UnitsValue, so their order must
    ''' follow the enum's numeric values.
    ''' </summary>
    Private UniLst As List(Of String)

    Friend WithEvents PrcGrd As DataGridView
    Friend WithEvents LayItm As ContextMenuStrip

    ''' <summary>
    ''' Opens the selected node's object for write in TrnAct, finds the property named in the row's
    ''' Field cell and converts the Value text. Relies on the FldCol/ValCol layout that
    ''' PrcGrd_ShowRecord builds.
    ''' </summary>
    Private Sub PrcGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)

        Dim PrcObj As Object = TrnAct.GetObject(TreVue.SelectedNode.Tag, OpenMode.ForWrite)
        Dim FldStr As String = PrcGrd.Item("FldCol", e.RowIndex).Value
        Dim ValStr As String = PrcGrd.Item("ValCol", e.RowIndex).Value

        Dim PrcInf() As PropertyInfo = PrcObj.GetType.GetProperties
        For Each FldInf As PropertyInfo In PrcInf
            If FldInf.Name = FldStr Then
                ' The conversion is chosen by the runtime type of the current value, not by the
                ' declared property type.
                Select Case FldInf.GetValue(PrcObj).GetType.Name
                    Case "BlockScaling"
                        ' Any text other than "Any" gives Uniform.
                        Dim NewVal As BlockScaling = IIf(ValStr = "Any",
                            Autodesk.AutoCAD.DatabaseServices.BlockScaling.Any,
                            Autodesk.AutoCAD.DatabaseServices.BlockScaling.Uniform)
                        CallByName(PrcObj, FldStr, CallType.Set, NewVal)
                    Case "LineWeight"
                        ' The text comes from the combo filled from WgtDic's keys.
                        Dim NewVal As Integer = WgtDic(ValStr)
                        CallByName(PrcObj, FldStr, CallType.Set, NewVal)
                    Case "Point2d"
                        ' Text is in the comma form ShowRecord writes, e.g. "1,2" becomes
                        ' Point2d(1, 2); each piece is converted to Double implicitly.
                        Dim StrLst As New List(Of String)(ValStr.Split(","))
                        Dim NewVal As New Point2d(StrLst(0), StrLst(1))
                        CallByName(PrcObj, FldStr, CallType.Set, NewVal)
                    Case "Point3d", "Vector3d"
                        Dim StrLst As New List(Of String)(ValStr.Split(","))
                        Dim NewVal As Object = New Point3d(StrLst(0), StrLst(1), StrLst(2))
                        ' Point3d and Vector3d share parsing; the declared property type decides
                        ' which one is built.
                        If FldInf.PropertyType.Name = "Vector3d" Then NewVal = New Vector3d(StrLst(0), StrLst(1), StrLst(2))
                        CallByName(PrcObj, FldStr, CallType.Set, NewVal)
                    Case "String"
                        CallByName(PrcObj, FldStr, CallType.Set, ValStr)
                        ' After a new PathName is set, the xref is reloaded through the node's
                        ' ObjectId.
                        If FldStr = "PathName" Then
                            Dim IdsXrf As New ObjectIdCollection
                            IdsXrf.Add(TreVue.SelectedNode.Tag)
                            DatBas.ReloadXrefs(IdsXrf)
                        End If
                    Case "UnitsValue"
                        ' The list position becomes the enum value, e.g. the third entry gives 2.
                        Dim NewVal As UnitsValue = UniLst.IndexOf(ValStr)
                        CallByName(PrcObj, FldStr, CallType.Set, NewVal)
                    Case Else
                        ' Other types, Booleans included, get the raw text and rely on
                        ' CallByName's conversion; a failed set is ignored and the old value
                        ' stays.
                        Try
                            CallByName(PrcObj, FldStr, CallType.Set, ValStr)
                        Catch ex As Exception

                        End Try
                End Select
                ' Keeps the tree label in step with a renamed object and re-sorts the tree.
                If FldStr = "Name" Then
                    TreVue.SelectedNode.Text = ValStr
                    TreVue.Sort()
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Commits a pending value, such as a combo choice, as soon as it changes instead of waiting
    ''' for the cell to be left.
    ''' </summary>
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs)
        If PrcGrd.IsCurrentCellDirty Then PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>
    ''' Rows follow FldLst order; names with no matching public property are skipped. A Nothing
    ''' object leaves the grid empty.
    ''' </summary>
    Private Sub PrcGrd_ShowRecord(PrcObj As DBObject, FldLst As List(Of String))

        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()

        If Not PrcObj Is Nothing Then

            PrcGrd.SuspendLayout()

            ' The Field column takes the form's back colour and is read-only, so only values can
            ' be edited.
            PrcGrd.Columns.Add("FldCol", "Field")
            PrcGrd.Columns("FldCol").DefaultCellStyle.BackColor = BackColor
            PrcGrd.Columns("FldCol").ReadOnly = True
            PrcGrd.Columns.Add("ValCol", "Value")
            PrcGrd.Columns("ValCol").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            Dim PrcInf() As PropertyInfo = PrcObj.GetType.GetProperties

            For Each FldStr As String In FldLst
                For Each FldInf As PropertyInfo In PrcInf
                    If FldInf.Name = FldStr Then
                        Dim Ndx As Integer = PrcGrd.Rows.Add(FldStr, "")
                        Dim TstVal As Object = FldInf.GetValue(PrcObj)
                        ' The shown text is the value's ToString.
                        Dim TstStr As String = TstVal.ToString
                        Dim IsWrt As Boolean
                        Select Case TstVal.GetType.Name
                            Case "Boolean"
                                Dim TstCel As New DataGridViewComboBoxCell
                                TstCel.Items.Add("True")
                                TstCel.Items.Add("False")
                                PrcGrd.Item("ValCol", Ndx) = TstCel
                            Case "BlockScaling"
                                Dim TstCel As New DataGridViewComboBoxCell
                                TstCel.Items.Add("Any")
                                TstCel.Items.Add("Uniform")
                                PrcGrd.Item("ValCol", Ndx) = TstCel
                            Case "Color"
                            Case "LineWeight"
                                Dim TstCel As New DataGridViewComboBoxCell
                                For Each KvpItm As KeyValuePair(Of String, Integer) In WgtDic
                                    TstCel.Items.Add(KvpItm.Key)
                                Next
                                ' For nodes whose selected image key is LayItm, ByBlock and
                                ' ByLayer are not offered.
                                If TreVue.SelectedNode.SelectedImageKey = "LayItm" Then
                                    TstCel.Items.Remove("ByBlock")
                                    TstCel.Items.Remove("ByLayer")
                                End If
                                PrcGrd.Item("ValCol", Ndx) = TstCel
                            Case "Point2d", "Point3d", "Vector3d"
                                ' A point's ToString such as "(1,2,3)" is shown as "1,2,3", the
                                ' form CellEndEdit splits.
                                TstStr = TstStr.Replace("(", "").Replace(")", "")
                            Case "Transparency"
                            Case "UnitsValue"
                                Dim TstCel As New DataGridViewComboBoxCell
                                TstCel.Items.AddRange(UniLst.ToArray)
                                PrcGrd.Item("ValCol", Ndx) = TstCel
                            Case "String"
                            Case Else
                        End Select
                        ' Set after the combo cell is installed, so for combos the text must match
                        ' one of its items.
                        PrcGrd.Item("ValCol", Ndx).Value = TstStr
                        IsWrt = FldInf.CanWrite
                        ' Name is locked on nodes drawn in DisCol.
                        If (FldStr = "Name" And TreVue.SelectedNode.ForeColor = DisCol) Then IsWrt = False
                        If Not IsWrt Then
                            PrcGrd.Rows(Ndx).ReadOnly = True
                            PrcGrd.Item("ValCol", Ndx).Style.BackColor = BackColor
                        End If

                    End If
                Next
            Next

            ' Editing starts on a keystroke or F2; clearing CurrentCell leaves no cell selected at
            ' first.
            PrcGrd.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            PrcGrd.CurrentCell = Nothing

            PrcGrd.ResumeLayout()

        End If

    End Sub

    ''' <summary>
    ''' One row per child node, with read-only columns from FldLst. FldLst must hold "Name", because
    ''' each node's text goes into that column; a child with an invalid id shows only its name.
    ''' </summary>
    Private Sub PrcGrd_ShowTable(PrcNod As TreeNode, FldLst As List(Of String))

        PrcGrd.Rows.Clear()
        PrcGrd.Columns.Clear()

        If PrcNod.Nodes.Count > 0 Then

            PrcGrd.SuspendLayout()

            For Each ColNam As String In FldLst
                PrcGrd.Columns.Add(ColNam, ColNam)
                PrcGrd.Columns(ColNam).ReadOnly = True
            Next

            For Each ItmNod As TreeNode In PrcNod.Nodes
                Dim ItmOid As ObjectId = ItmNod.Tag
                Dim NewNdx As Integer = PrcGrd.Rows.Add
                PrcGrd.Item("Name", NewNdx).Value = ItmNod.Text
                If ItmOid.IsValid Then
                    Dim ItmObj As DBObject = TrnAct.GetObject(ItmOid, OpenMode.ForRead)
                    Dim ObjInf() As PropertyInfo = ItmObj.GetType.GetProperties
                    For Each ObjPrp As PropertyInfo In ObjInf
                        ' Columns are matched by property name; properties with no column are
                        ' ignored.
                        If PrcGrd.Columns.Contains(ObjPrp.Name) Then
                            Dim StrVal As String = ObjPrp.GetValue(ItmObj).ToString
                            ' Bracketed values such as "(0,0,0)" are shown as "0,0,0", as in the
                            ' record view.
                            If StrVal.StartsWith("(") And StrVal.EndsWith(")") Then StrVal = StrVal.Replace("(", "").Replace(")", "")
                            PrcGrd.Item(ObjPrp.Name, NewNdx).Value = StrVal
                        End If
                    Next
                End If
            Next

            ' Rows are sorted ascending by the first column.
            PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

            ' The table view cannot be edited by the user.
            PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
            PrcGrd.CurrentCell = Nothing

            PrcGrd.ResumeLayout()

        End If

    End Sub

    ''' <summary>
    ''' A level index above 0 asks for confirmation and answering No cancels; index 0 runs without
    ''' asking.
    ''' </summary>
    Private Sub PurAll_Click(sender As Object, e As EventArgs)

        Dim NotSur As Boolean = True
        If PurLvl.SelectedIndex > 0 Then
            Dim FrmMag As String = "Are you sure you want to do " & PurLvl.Text.ToLower & " purging?"
            FrmMag += vbNewLine & vbNewLine
            FrmMag += "This option should be used with extreme caution"
            FrmMag += vbNewLine
            FrmMag += "and only when backup copies of drawings exist."
            Select Case MsgBox(FrmMag, MsgBoxStyle.YesNo, Text)
                Case MsgBoxResult.No
                    NotSur = False
            End Select
        End If

        If NotSur Then
            ' Each top node is selected and expanded so its children are loaded, then its handler
            ' runs; images, layers and xrefs have their own, all others use ComDea_Click.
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

    Private Overloads Function AppIdPurge(DatBas As Database, TrnAct As Transaction, OidCol As ObjectIdCollection,
                                          UseLev As Integer) As ObjectIdCollection

        ' Working on a clone keeps OidCol intact for the loops and for Purge.
        Dim CloCol As ObjectIdCollection = GenOther.OidCollectionCloneX(OidCol)
        Dim RegLst As New List(Of String)

        If UseLev > 1 Then

            For Each CurOid As ObjectId In OidCol
                Dim CurReg As RegAppTableRecord =
                    TrnAct.GetObject(CurOid, OpenMode.ForRead)
                RegLst.Add(CurReg.Name)
            Next
            ' Writing a buffer holding only the "RAK" application name removes that application's
            ' xdata from each layer; the name is then dropped so the entity pass below does not
            ' repeat it.
            If RegLst.Contains("RAK") Then
                Dim DelOut As New ResultBuffer
                DelOut.Add(New TypedValue(1001, "RAK"))
                Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
                For Each CurLay As ObjectId In LayTab
                    Dim CurObj As DBObject = TrnAct.GetObject(CurLay,
                        OpenMode.ForWrite)
                    CurObj.XData = DelOut
                Next
                RegLst.Remove("RAK")
            End If

        End If

        ' Every entity of every block record is opened for write, also on locked layers, and the
        ' xdata of each remaining application name is stripped.
        If UseLev > 2 Then

            Dim BlcTab As BlockTable =
                TrnAct.GetObject(DatBas.BlockTableId,
                OpenMode.ForRead, False)
            For Each BlcOid As ObjectId In BlcTab
                Dim BlcRcd As BlockTableRecord =
                    TrnAct.GetObject(BlcOid,
                    OpenMode.ForRead, False, True)
                For Each EntOid As ObjectId In BlcRcd
                    Dim EntEnt As Entity =
                        TrnAct.GetObject(EntOid,
                        OpenMode.ForWrite, False, True)
                    If Not EntEnt.XData Is Nothing Then
                        For Each RegStr As String In RegLst
                            Dim DelOut As New ResultBuffer
                            DelOut.Add(New TypedValue(1001, RegStr))
                            EntEnt.XData = DelOut
                        Next
                    End If
                Next
            Next

        End If

        ' Purge reduces OidCol to the ids with no references; only those are erased and dropped
        ' from the clone. E.g. 5 ids with 3 unreferenced return the 2 still in use.
        DatBas.Purge(OidCol)
        For Each PrgOid As ObjectId In OidCol
            Dim RegPrg As RegAppTableRecord =
                TrnAct.GetObject(PrgOid, OpenMode.ForRead)
            RegPrg.UpgradeOpen()
            RegPrg.Erase()
            CloCol.Remove(PrgOid)
        Next

        Return CloCol

    End Function

    ''' <summary>
    ''' At level 1 or lower all ids come back unchanged; above that each is removed from the named
    ''' objects dictionary and erased, and any id that throws stays in the result.
    ''' </summary>
    Private Overloads Function DictionaryPurge(DatBas As Database, TrnAct As Transaction, OidCol As ObjectIdCollection,
                                               UseLev As Integer) As ObjectIdCollection

        Dim CloCol As ObjectIdCollection = GenOther.OidCollectionCloneX(OidCol)

        If UseLev > 1 Then
            Dim ObjDic As DBDictionary =
                TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForWrite)
            For Each PrgOid As ObjectId In OidCol
                Try
                    ObjDic.Remove(PrgOid)
                    TrnAct.GetObject(PrgOid, OpenMode.ForWrite).Erase()
                    CloCol.Remove(PrgOid)
                Catch ex As Exception

                End Try
            Next
        End If

        Return CloCol

    End Function

End Class
