' Selection and bulk-edit handlers for a form that lists the drawing's layers in the grid PrcGrd,
' where each row's Tag holds that layer's ObjectId. Handlers either change which rows are
' selected, or walk PrcGrd.SelectedRows, open each LayerTableRecord through the form's shared
' transaction TrnAct, change it, and then refresh the row with RowUpdate or by writing the cell
' directly. Merge is the one routine that also walks every block table record in DatBas to move
' entities between layers. Option Compare Text makes VB's own string comparisons case-insensitive,
' including the Select Case tests on Sender.Name, but not .NET methods such as String.Replace,
' String.Contains or List.Contains.
Option Compare Text
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports System.ComponentModel
Imports Teigha.DatabaseServices
Partial Public Class LayManager
    Inherits Form

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        PrcGrd.SelectAll()
    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        PrcGrd.ClearSelection()
    End Sub

    ''' <summary>
    ''' Lets the user pick objects in the drawing and selects the grid rows of the layers those
    ''' objects sit on.
    ''' </summary>
    Private Sub SelDwg_Click(sender As Object, e As EventArgs) Handles SelDwg.Click
        Dim Edt As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Edt.WriteMessage(vbLf & "DS> Pick an object on each layer to select ..." & vbCr)
        Dim SelRes As PromptSelectionResult = Edt.GetSelection()
        If SelRes.Status <> PromptStatus.OK Then Exit Sub

        'Collect the layers of the picked objects
        Dim LayIds As New ObjectIdCollection
        Dim Ids As ObjectId() = SelRes.Value.GetObjectIds()
        ' LayIds holds each layer only once, however many objects are picked on it.
        For Each EntId As ObjectId In Ids
            Using Ent As Entity = DirectCast(TrnAct.GetObject(EntId, OpenMode.ForRead, False), Entity)
                If LayIds.Contains(Ent.LayerId) = False Then LayIds.Add(Ent.LayerId)
            End Using
        Next

        ' Only visible rows are changed: a visible row is selected if its layer was picked and
        ' deselected otherwise, and hidden rows keep their current state.
        For Each Row As DataGridViewRow In PrcGrd.Rows
            If Row.Visible Then
                Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                Row.Selected = LayIds.Contains(Id)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shared by both buttons, with the sender's name choosing the rule. SelVis selects layers that
    ''' are neither frozen nor off, and SelInv selects layers that are frozen or off, so across the
    ''' visible rows the two results are exact complements.
    ''' </summary>
    Private Sub SelVis_Event(Sender As Object, e As EventArgs) Handles SelVis.Click, SelInv.Click
        For Each Row As DataGridViewRow In PrcGrd.Rows
            If Row.Visible Then
                Dim Sel As Boolean = False
                Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
                Select Case Sender.Name
                    Case "SelVis"
                        If Not Lay.IsFrozen AndAlso Not Lay.IsOff Then Sel = True
                    Case "SelInv"
                        If Lay.IsFrozen OrElse Lay.IsOff Then Sel = True
                End Select
                Row.Selected = Sel
                ' The row is refreshed from the record, so the grid shows the same state that the
                ' selection test just read.
                RowUpdate(Row.Index, Lay)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves every entity on the selected layers onto one target layer. The source layers stay in
    ''' the drawing.
    ''' </summary>
    Private Sub MrgLay_Click(sender As Object, e As EventArgs) Handles MrgLay.Click

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        'take a snapshot of the current layers
        Dim lst As List(Of String) = CurrentLayers()
        'Create list of layer ObjectID values from our layer table to be merged
        Dim RmvIds As New ObjectIdCollection
        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            RmvIds.Add(Id)
            ' Each selected name is taken out of the snapshot, so the chooser only offers layers
            ' outside the selection as targets.
            lst.Remove(Lay.Name.ToUpper)
        Next

        Dim LaySel As String = GenSelectMod.SelectItem("Select Layer", lst.ToDictionary(""), False)
        If LaySel.IsValid = False Then Exit Sub

        Dim LayTbl As LayerTable = DirectCast(DatBas.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
        Dim LayTblRec As LayerTableRecord = DirectCast(LayTbl.Item(LaySel).GetObject(OpenMode.ForRead, False), LayerTableRecord)
        Dim BlkTbl As BlockTable = DirectCast(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)

        ' This also guards against the target being one of the sources. After this line
        ' RmvIds.Count is the number of layers actually merged, and the final message reports that
        ' count.
        RmvIds.Remove(LayTblRec.ObjectId)
        ' This visits every block table record, which covers the layouts as well as block
        ' definitions, so entities inside blocks are moved too.
        For Each BtrId As ObjectId In BlkTbl
            Dim BlkRec As BlockTableRecord = DirectCast(TrnAct.GetObject(BtrId, OpenMode.ForRead, False, True), BlockTableRecord)
            For Each EntId As ObjectId In BlkRec
                ' The fourth argument also opens erased entities. Each entity is opened for read
                ' and only upgraded when its layer is one being merged. For example, with A and B
                ' selected and C chosen, everything on A or B moves to C and the message reports
                ' 2.
                Using Ent As Entity = DirectCast(TrnAct.GetObject(EntId, OpenMode.ForRead, False, True), Entity)
                    If RmvIds.Contains(Ent.LayerId) Then
                        Ent.UpgradeOpen()
                        Ent.LayerId = LayTblRec.ObjectId
                    End If
                End Using
            Next
        Next

        ' Recomputes each layer's in-use status, so the rows refreshed below show that the merged
        ' layers are now empty.
        LayTbl.GenerateUsageData()

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForRead), LayerTableRecord)
            RowUpdate(Row.Index, Lay, True)
        Next

        MsgBox("Total of (" & RmvIds.Count.ToString & ") layers merged, consider" & vbCrLf &
               "using the delete function to remove" & vbCrLf & "the layers from the drawing.", MsgBoxStyle.Information, Text)


    End Sub

    ''' <summary>
    ''' Renames the selected layers by replacing a substring.
    ''' </summary>
    Private Sub NamRep_Click(sender As Object, e As EventArgs) Handles NamRep.Click

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        ' Called before the prompts so the loop below only sees the rows still selected
        ' afterwards.
        DeSelectZeroOrXref()

        Dim FindVal As String = InputWindow("Find Value:", Text, "")
        If FindVal.IsValid = False Then Exit Sub

        Dim ReplVal As String = InputWindow("Replacement Value:", Text, "")
        If ReplVal.IsValid = False Then Exit Sub

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            ' String.Replace is ordinal and case-sensitive regardless of Option Compare Text, and
            ' it replaces every occurrence. For example, "Wall-Old" with find "Old" and replace
            ' "New" becomes "Wall-New", while find "old" leaves it unchanged.
            Dim newName As String = Lay.Name.Replace(FindVal, ReplVal)
            ' The check upper-cases the new name because List.Contains compares ordinally, so a
            ' rename that differs only in case is reported as existing.
            If CurrentLayers.Contains(newName.ToUpper) = False Then

                Try
                    ' Throws on a name the CAD engine won't accept. The Catch then reports it, and
                    ' the cell is only rewritten after the rename succeeds.
                    SymbolUtilityServices.ValidateSymbolName(newName, False)
                    Lay.Name = newName
                    PrcGrd("LayNam", Row.Index).Value = Lay.Name
                Catch ex As Exception
                    EchoString(ActEdt(), "Invalid Name: " & newName, True)
                End Try

            Else
                EchoString(ActEdt(), "Already Exists: " & newName, True)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Renames the selected layers from a template in which &lt;LayNam&gt; stands for the current
    ''' name.
    ''' </summary>
    Private Sub PreSuf_Click(sender As Object, e As EventArgs) Handles PreSuf.Click

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        DeSelectZeroOrXref()

        Dim GetForm As String = InputWindow("Modify the string template for the new layer names.  You must use <LayNam> as a field for the layer name.", Text, "Prefix <LayNam> Suffix")
        If GetForm.IsValid = False Then Exit Sub
        ' Contains is case-sensitive, so a template with "<laynam>" quits here without any
        ' message.
        If GetForm.Contains("<LayNam>") = False Then Exit Sub

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            ' Every occurrence of the field is filled in. For example, "X-<LayNam>-01" applied to
            ' layer WALL gives "X-WALL-01".
            Dim newName As String = GetForm.Replace("<LayNam>", Lay.Name)
            If CurrentLayers.Contains(newName.ToUpper) = False Then

                Try
                    SymbolUtilityServices.ValidateSymbolName(newName, False)
                    Lay.Name = newName
                    PrcGrd("LayNam", Row.Index).Value = Lay.Name
                Catch ex As Exception
                    EchoString(ActEdt(), "Invalid Name: " & newName, True)
                End Try

            Else
                EchoString(ActEdt(), "Already Exists: " & newName, True)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets the description of each selected layer. Unlike the rename handlers, this keeps every
    ''' selected row, and the template doesn't need the field.
    ''' </summary>
    Private Sub SetDes_Click(sender As Object, e As EventArgs) Handles SetDes.Click

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        Dim GetForm As String = InputWindow("Enter description string for the layer(s).  You can use <LayNam> as a field for the layer name.", Text, "")
        If GetForm.IsValid = False Then Exit Sub

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            ' Any <LayNam> in the text becomes that layer's name, so one entry can give each layer
            ' a different description.
            Lay.Description = GetForm.Replace("<LayNam>", Lay.Name)
            PrcGrd("LayDes", Row.Index).Value = Lay.Description
        Next

    End Sub

    Private Sub SetLwt_Click(sender As Object, e As EventArgs) Handles SetLwt.Click
        ' Only writes a notice to the command line; no layer is changed.
        EchoString(ActEdt(), "Function currently unsupported on this CAD engine !!!", True)
    End Sub

    ''' <summary>
    ''' Assigns the linetype chosen in the CAD linetype dialog to every selected layer.
    ''' </summary>
    Private Sub SetLtp_Click(sender As Object, e As EventArgs) Handles SetLtp.Click

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        Dim LtpDia As New Bricscad.Windows.LinetypeDialog
        LtpDia.Linetype = LtpDia.Linetype
        If LtpDia.ShowDialog <> DialogResult.OK Then Exit Sub

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            ' The dialog returns the linetype's ObjectId, which is stored directly on the layer.
            Lay.LinetypeObjectId = LtpDia.Linetype
            RowUpdate(Row.Index, Lay)
        Next

    End Sub

    Private Sub SetPst_Click(sender As Object, e As EventArgs) Handles SetPst.Click
        ' Only writes a notice to the command line; no layer is changed.
        EchoString(ActEdt(), "Function currently unsupported on this CAD engine !!!", True)
    End Sub

    Private Sub SetCol_Click(sender As Object, e As EventArgs) Handles SetCol.Click

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        ' The dialog offers only the index-colour and true-colour tabs, and the chosen colour is
        ' applied as is to every selected layer.
        Dim ColDia As New Bricscad.Windows.ColorDialog
        ColDia.SetDialogTabs(Bricscad.Windows.ColorDialog.ColorTabs.ACITab Or Bricscad.Windows.ColorDialog.ColorTabs.TrueColorTab)
        If ColDia.ShowDialog <> DialogResult.OK Then Exit Sub

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            Lay.Color = ColDia.Color
            RowUpdate(Row.Index, Lay)
        Next

    End Sub

    ''' <summary>
    ''' Flips one flag on each selected layer, with the sender's name choosing which flag. Each
    ''' layer is flipped from its own current state, so a mixed selection stays mixed.
    ''' </summary>
    Private Sub InvFld_Value(Sender As Object, e As EventArgs) Handles InvOff.Click, InvFrz.Click, InvLok.Click, InvNvf.Click, InvPlt.Click

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            Select Case Sender.Name
                ' The current layer is skipped for freezing, so it is never frozen by this toggle.
                Case "InvFrz" : If Lay.ObjectId <> DatBas.Clayer Then Lay.IsFrozen = Not Lay.IsFrozen
                Case "InvLok" : Lay.IsLocked = Not Lay.IsLocked
                Case "InvNvf" : Lay.ViewportVisibilityDefault = Not Lay.ViewportVisibilityDefault
                Case "InvOff" : Lay.IsOff = Not Lay.IsOff
                ' DEFPOINTS keeps its plot setting whatever is clicked.
                Case "InvPlt" : If Lay.Name.ToUpper <> "DEFPOINTS" Then Lay.IsPlottable = Not Lay.IsPlottable
            End Select
            RowUpdate(Row.Index, Lay)
        Next

    End Sub

    ''' <summary>
    ''' Sets one flag to a fixed value on every selected layer, with the pair of button names
    ''' choosing the flag and the "Tru" button choosing True. SetCol also routes here, and because
    ''' its name matches no case, for that button the loop only refreshes each row.
    ''' </summary>
    Private Sub SetFld_Value(Sender As Object, e As EventArgs) Handles SetCol.Click, OffTru.Click, OffFal.Click, LokTru.Click, LokFal.Click, FrzTru.Click, FrzFal.Click, PltTru.Click, PltFal.Click, NvfTru.Click, NvfFal.Click

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            Select Case Sender.Name
                ' IIf returns Object, and the late-bound assignment converts it to Boolean. As
                ' with the toggle, the current layer is never frozen.
                Case "FrzTru", "FrzFal" : If Lay.ObjectId <> DatBas.Clayer Then Lay.IsFrozen = IIf(Sender.Name = "FrzTru", True, False)
                Case "LokTru", "LokFal" : Lay.IsLocked = IIf(Sender.Name = "LokTru", True, False)
                Case "NvfTru", "NvfFal" : Lay.ViewportVisibilityDefault = IIf(Sender.Name = "NvfTru", True, False)
                Case "OffTru", "OffFal" : Lay.IsOff = IIf(Sender.Name = "OffTru", True, False)
                Case "PltTru", "PltFal" : If Lay.Name.ToUpper <> "DEFPOINTS" Then Lay.IsPlottable = IIf(Sender.Name = "PltTru", True, False)
            End Select
            RowUpdate(Row.Index, Lay)
        Next

    End Sub

    ''' <summary>
    ''' Removes the "RAK" extended data from each selected layer.
    ''' </summary>
    Private Sub PurLmn_Click(sender As Object, e As EventArgs) Handles PurLmn.Click

        'Make sure that the application ID has already been registered
        If DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable).Has("RAK") = False Then MsgBox("Lman State AppId Not Found", MsgBoxStyle.Information, Text) : Exit Sub

        Dim NewBuf As New ResultBuffer
        ' A buffer that holds only the 1001 application-name group removes that application's
        ' xdata from the record when assigned, and leaves data from other applications in place.
        NewBuf.Add(New TypedValue(1001, "RAK"))

        'There must be at least one selected layer
        If PrcGrd.SelectedRows.Count <= 0 Then SelectionError() : Exit Sub

        For Each Row As DataGridViewRow In PrcGrd.SelectedRows
            Dim Id As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
            Dim Lay As LayerTableRecord = DirectCast(TrnAct.GetObject(Id, OpenMode.ForWrite), LayerTableRecord)
            ' The same buffer is assigned to every selected layer.
            Lay.XData = NewBuf
        Next
    End Sub

End Class
