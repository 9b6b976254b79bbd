' Handles the buttons and menu items of a layer-manager form that act on the layer rows of the
' PrcGrd grid, where each row's Tag holds a layer record's ObjectId. Most handlers walk
' PrcGrd.SelectedRows, open each layer through the shared transaction TrnAct, change a property, a
' name or the xdata, and then refresh the row with RowUpdate or by writing one grid cell. Merging
' instead moves entities in every block table record onto a chosen layer. The selection handlers
' only change which rows are selected, based on drawing picks or on layer visibility. Option
' Compare Text makes the = and <> operators and Select Case on strings ignore case, so the
' Sender.Name matches are case-insensitive.
Option Compare Text

Imports System.Windows.Forms
Imports System.Collections.Generic

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Freezes only the selected layers that are already off. The current layer (DatBas.Clayer) is
    ''' skipped because AutoCAD does not allow freezing it. Every selected row is refreshed, even
    ''' when its layer was not changed.
    ''' </summary>
    Private Sub FrzOff_Click(Sender As System.Object, e As System.EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                If RecLay.IsOff = True AndAlso RecLay.ObjectId <> DatBas.Clayer Then RecLay.IsFrozen = True
                RowUpdate(Row.Index, RecLay, False)
            Next
        Else
            SelectionError()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves several controls, and Sender.Name (late bound) picks which flag to flip
    ''' on every selected layer. Freezing skips the current layer and plotting skips DEFPOINTS. A
    ''' name that matches no case leaves the layer as it is, but its row is still refreshed.
    ''' </summary>
    Private Sub InvFld_Value(Sender As Object, e As System.EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                Select Case Sender.Name
                    Case "InvFrz" : If RecLay.ObjectId <> DatBas.Clayer Then RecLay.IsFrozen = Not RecLay.IsFrozen
                    Case "InvLok" : RecLay.IsLocked = Not RecLay.IsLocked
                    Case "InvNvf" : RecLay.ViewportVisibilityDefault = Not RecLay.ViewportVisibilityDefault
                    Case "InvOff" : RecLay.IsOff = Not RecLay.IsOff
                    Case "InvPlt" : If RecLay.Name.ToUpper <> "DEFPOINTS" Then RecLay.IsPlottable = Not RecLay.IsPlottable
                End Select
                RowUpdate(Row.Index, RecLay, False)
            Next
        Else
            SelectionError()
        End If
    End Sub

    Private Sub MrgLay_Click(Sender As System.Object, e As System.EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            ' Removing each selected name (upper-cased) from this list keeps the selected layers
            ' from being offered as the merge target.
            Dim StrLay As List(Of String) = CurrentLayers()
            Dim IdsLay As New ObjectIdCollection
            For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                IdsLay.Add(RecId)                                   ' Layers for this selection
                StrLay.Remove(RecLay.Name.ToUpper)                  ' Not a valid option for the merge layer
            Next

            Dim DlgRes As String = GenSelectMod.SelectItem("Select Layer", StrLay.ToDictionary(""), False)
            If SupExtStrings.IsValid(DlgRes) Then
                Dim IdsTbl As ObjectId = DatBas.LayerTableId
                Dim RecTbl As LayerTable = IdsTbl.GetObject(OpenMode.ForRead)
                ' The LayerTable indexer looks up the record id by the name returned from the
                ' dialog.
                Dim IdsMrg As ObjectId = RecTbl(DlgRes)                                 ' Merge Layer

                Dim RecMrg As LayerTableRecord = IdsMrg.GetObject(OpenMode.ForRead, False)
                Dim RecBlk As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)   ' Table of blocks.  
                ' Guards the count and the loop below, so entities already on the target are not
                ' counted or reassigned.
                IdsLay.Remove(RecMrg.ObjectId)

                ' Covers every block table record (model space, paper spaces and block
                ' definitions), so entities nested inside blocks are moved too.
                For Each ScbTbr As ObjectId In RecBlk     ' Enumerate through the block table
                    Dim RecBtr As BlockTableRecord = TrnAct.GetObject(ScbTbr, OpenMode.ForRead, False, True)
                    For Each IdBtr As ObjectId In RecBtr      ' Enumerate through the bt records
                        ' The final True opens entities even on locked layers. UpgradeOpen then
                        ' switches only the matching entities to write.
                        Using EntBtr As Entity = TrnAct.GetObject(IdBtr, OpenMode.ForRead, False, True)        ' Now enumerate each entity in the block
                            If IdsLay.Contains(EntBtr.LayerId) Then
                                EntBtr.UpgradeOpen()
                                EntBtr.LayerId = RecMrg.ObjectId
                            End If
                        End Using
                    Next
                Next

                ' Refreshes the IsUsed flags after entities have moved, so the rows passed True to
                ' RowUpdate can show usage that is current.
                RecTbl.GenerateUsageData()
                For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                    Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                    Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForRead)
                    RowUpdate(row.Index, RecLay, True)
                Next
                ' IdsLay.Count no longer includes the target. For example, selecting 3 layers and
                ' merging them into a fourth reports 3. The source layers stay in the drawing.
                MsgBox("Total of (" & IdsLay.Count.ToString & ") layers merged, consider" & vbCrLf & _
                    "using the delete function to remove" & vbCrLf & "the layers from the drawing.", MsgBoxStyle.Information, Text)
            End If
        Else
            SelectionError()
        End If
    End Sub

    Private Sub NamRep_Click(Sender As System.Object, e As System.EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            ' Runs before the prompts, so the loop below sees the selection it leaves.
            DeSelectZeroOrXref()
            Dim StrFnd As String = GenInputMod.InputWindow("Find Value:", Text, "")
            If SupExtStrings.IsValid(StrFnd) Then
                Dim StrRep As String = GenInputMod.InputWindow("Replacement Value:", Text, "")
                If SupExtStrings.IsValid(StrRep) Then
                    For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                        Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                        Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                        ' String.Replace is ordinal and case-sensitive and replaces every
                        ' occurrence. For example, find "OLD" and replace "NEW" turns
                        ' "A-OLD-WALL-OLD" into "A-NEW-WALL-NEW".
                        Dim NewNam As String = RecLay.Name.Replace(StrFnd, StrRep)
                        ' CurrentLayers is called again for each row rather than cached. A clash
                        ' skips only that row and is echoed, and the loop goes on.
                        If Not CurrentLayers.Contains(NewNam.ToUpper) Then
                            Try
                                ' Throws for a name AutoCAD would reject. The catch echoes the
                                ' name and leaves the layer unrenamed.
                                SymbolUtilityServices.ValidateSymbolName(NewNam, False)
                                RecLay.Name = NewNam
                                PrcGrd("LayNam", Row.Index).Value = RecLay.Name
                            Catch ex As System.Exception
                                EchoString(ActEdt, "Invalid Name: " & NewNam, True)
                            End Try
                        Else
                            EchoString(ActEdt, "Already Exists: " & NewNam, True)
                        End If
                    Next
                End If
            End If
        Else
            SelectionError()
        End If
    End Sub

    Private Sub PreSuf_Click(Sender As System.Object, e As System.EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            DeSelectZeroOrXref()
            Dim StrPre As String = GenInputMod.InputWindow("Modify the string template for the new layer names.  You must use <LayNam> as a field for the layer name.", Text, "Prefix <LayNam> Suffix")
            If SupExtStrings.IsValid(StrPre) Then
                ' String.Contains ignores Option Compare Text, so the field must be typed exactly
                ' as "<LayNam>". Otherwise nothing happens and no message is shown.
                If StrPre.Contains("<LayNam>") Then
                    For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                        Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                        Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                        ' For example, the template "X-<LayNam>-OLD" on layer WALL gives
                        ' "X-WALL-OLD".
                        Dim NewNam As String = StrPre.Replace("<LayNam>", RecLay.Name)
                        If Not CurrentLayers.Contains(NewNam.ToUpper) Then
                            Try
                                SymbolUtilityServices.ValidateSymbolName(NewNam, False)
                                RecLay.Name = NewNam
                                PrcGrd("LayNam", Row.Index).Value = RecLay.Name
                            Catch ex As System.Exception
                                EchoString(ActEdt, "Invalid Name: " & NewNam, True)
                            End Try
                        Else
                            EchoString(ActEdt, "Already Exists: " & NewNam, True)
                        End If
                    Next
                End If
            End If
        Else
            SelectionError()
        End If
    End Sub

    ''' <summary>
    ''' Works only when the RAK application is registered. Assigning a buffer that holds only the
    ''' 1001 app-name group removes that application's xdata from each selected layer. The same
    ''' buffer is reused for every record.
    ''' </summary>
    Private Sub PurLmn_Click(Sender As System.Object, e As System.EventArgs) Handles PurLmn.Click
        Dim RegTbl As RegAppTable = DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable)
        If RegTbl.Has("RAK") = True Then
            Dim RbfLst As New ResultBuffer
            RbfLst.Add(New TypedValue(1001, "RAK"))     ' Manager App Name
            If PrcGrd.SelectedRows.Count > 0 Then
                For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                    Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                    Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                    RecLay.XData = RbfLst
                Next
            Else
                SelectionError()
                Exit Sub
            End If
        Else
            MsgBox("Lman State AppId Not Found", MsgBoxStyle.Information, Me.Text)
        End If
    End Sub

    Private Sub SelAll_Click(Sender As System.Object, e As System.EventArgs)
        PrcGrd.SelectAll()
    End Sub

    ''' <summary>
    ''' Layers are chosen by picking entities in the drawing. A cancelled or failed prompt leaves
    ''' the grid selection unchanged.
    ''' </summary>
    Private Sub SelDwg_Click(Sender As System.Object, e As System.EventArgs)

        Dim EdiAct As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim Prm As PromptSelectionResult

        EdiAct.WriteMessage(vbLf & "DS> Pick an object on each layer to select ..." & vbCr)
        Prm = EdiAct.GetSelection()

        If Prm.Status = PromptStatus.OK Then
            Dim LayIds As New ObjectIdCollection
            Dim ObjIds() As ObjectId = Prm.Value.GetObjectIds

            For Each ObjId As ObjectId In ObjIds
                Using EntLay As Entity = TrnAct.GetObject(ObjId, OpenMode.ForRead, False)
                    ' Collects distinct layer ids, so picking several objects on one layer adds it
                    ' once.
                    If Not LayIds.Contains(EntLay.LayerId) Then LayIds.Add(EntLay.LayerId)
                End Using
            Next

            For Each Row As DataGridViewRow In PrcGrd.Rows
                If Row.Visible = True Then
                    ' Each visible row is set to selected or cleared to match the picks. Hidden
                    ' rows keep their current selection state.
                    Row.Selected = LayIds.Contains(DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId))
                End If
            Next
        End If

    End Sub

    Private Sub SelNon_Click(Sender As System.Object, e As System.EventArgs)
        PrcGrd.ClearSelection()
    End Sub

    ''' <summary>
    ''' Shared by the SelVis and SelInv controls. SelVis selects layers that are neither frozen nor
    ''' off, and SelInv selects those that are frozen or off. Every other visible row is deselected,
    ''' and hidden rows are not touched.
    ''' </summary>
    Private Sub SelVis_Event(Sender As Object, e As System.EventArgs)
        For Each Row As DataGridViewRow In PrcGrd.Rows
            If Row.Visible = True Then
                Dim SelLay As Boolean = False
                Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                Select Case Sender.Name
                    Case "SelVis" : If (RecLay.IsFrozen = False) AndAlso (RecLay.IsOff = False) Then SelLay = True
                    Case "SelInv" : If (RecLay.IsFrozen = True) OrElse (RecLay.IsOff = True) Then SelLay = True
                End Select
                Row.Selected = SelLay
                RowUpdate(Row.Index, RecLay, False)
            End If
        Next
    End Sub

    Private Sub SetCol_Click(Sender As System.Object, e As System.EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim DlgCol As New Autodesk.AutoCAD.Windows.ColorDialog
            ' Limits the dialog to the index-color and true-color tabs. Cancelling changes
            ' nothing, and OK gives one color to all selected layers.
            DlgCol.SetDialogTabs(Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.ACITab Or Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.TrueColorTab)
            If DlgCol.ShowDialog() = DialogResult.OK Then
                For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                    Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                    Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                    RecLay.Color = DlgCol.Color
                    RowUpdate(Row.Index, RecLay, False)
                Next
            End If
        Else
            SelectionError()
        End If
    End Sub

    Private Sub SetDes_Click(Sender As System.Object, e As System.EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim StrDes As String = GenInputMod.InputWindow("Enter description string for the layer(s).  You can use <LayNam> as a field for the layer name.", Text, "")
            If SupExtStrings.IsValid(StrDes) Then
                For Each Row As DataGridViewRow In PrcGrd.SelectedRows
                    Dim RecId As ObjectId = DirectCast(PrcGrd.Rows(Row.Index).Tag, ObjectId)
                    Dim RecLay As LayerTableRecord = TrnAct.GetObject(RecId, OpenMode.ForWrite)
                    ' "<LayNam>" is filled in per layer. For example, "Walls for <LayNam>" on
                    ' A-WALL gives "Walls for A-WALL". Only the description cell is rewritten, not
                    ' the whole row.
                    RecLay.Description = StrDes.Replace("<LayNam>", RecLay.Name)
                    PrcGrd("LayDes", Row.Index).Value = RecLay.Description
                Next
            End If
        Else
            SelectionError()
        End If
    End Sub

End Class
