' Partial class of a layer-manager form whose button handlers act on the layers behind the
' selected rows of PrcGrd. Each row's Tag holds a layer ObjectId. A handler opens that
' LayerTableRecord through the shared TrnAct transaction, changes it, then refreshes the row
' through RowUpdate or by writing the grid cell directly. Nothing is committed here, so every edit
' lives in TrnAct until other code ends it. Option Compare Text makes the = comparisons and Select
' Case tests on names and strings here case-insensitive. It does not affect String.Replace,
' String.Contains or List.Contains.
Option Compare Text
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput

Partial Public Class LayManager
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Merges the selected layers into one chosen layer by moving their entities. The selected
	''' layers stay in the drawing.
	''' </summary>
	Private Sub MrgLay_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles MrgLay.Click
		If (PrcGrd.SelectedRows.Count > 0) Then
			' Each selected layer's upper-cased name is removed from this list, so the picker
			' offers only layers outside the selection.
			Dim ComLst As List(Of String) = CurrentLayers()
			Dim DelIdx As New ObjectIdCollection
			Dim LaySel As String : Dim DbjId As ObjectId : Dim LayTbl As LayerTableRecord
			For Each Rwx As DataGridViewRow In PrcGrd.SelectedRows
				DbjId = PrcGrd.Rows(Rwx.Index).Tag : LayTbl = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
				DelIdx.Add(DbjId) : ComLst.Remove(LayTbl.Name.ToUpper)
			Next
			LaySel = SelectItem("Select Layer", ToDictionary(ComLst, ""), False)
			If (IsValid(LaySel)) Then
				Dim LayId As ObjectId = DatBas.LayerTableId
				Dim LayTab As LayerTable = LayId.GetObject(OpenMode.ForRead)
				' Looks up the chosen layer by name in the layer table.
				LayId = LayTab(LaySel)
				Dim LayTbl_ As LayerTableRecord = LayId.GetObject(OpenMode.ForRead, False)
				Dim BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
				' Keeps the target out of DelIdx, so its own entities are not touched and it is
				' not counted as merged.
				DelIdx.Remove(LayTbl_.ObjectId)
				' Walks every block table record, which covers the layouts and block definitions.
				' Entities on locked layers are still opened, because forceOpenOnLockedLayer is
				' True.
				For Each ComI As ObjectId In BlkTbl
					Dim BlkTbr As BlockTableRecord = TrnAct.GetObject(ComI, OpenMode.ForRead, False, True)
					For Each EntId As ObjectId In BlkTbr
						Using ComE As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)
							If DelIdx.Contains(ComE.LayerId) Then
								' The entity is opened for read first and upgraded only when its
								' layer is one being merged.
								ComE.UpgradeOpen() : ComE.LayerId = LayTbl_.ObjectId
							End If
						End Using
					Next
				Next : Call LayTab.GenerateUsageData()
				For Each RwxI As DataGridViewRow In PrcGrd.SelectedRows
					DbjId = PrcGrd.Rows(RwxI.Index).Tag : LayTbl = TrnAct.GetObject(DbjId, OpenMode.ForRead)
					Call RowUpdate(RwxI.Index, LayTbl, True)
				Next
				' The count is the selected layers minus the target if it was among them. For
				' example, selecting 3 layers and picking a fourth layer reports 3.
				MsgBox("Total of (" + DelIdx.Count.ToString + ") layers merged, consider" + vbCrLf + "using the delete function to remove" + vbCrLf _
				   + "the layers from the drawing.", MsgBoxStyle.Information, Text)
			End If
		Else
			Call SelectionError()
		End If
	End Sub

	Private Sub NamRep_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles NamRep.Click
		If (PrcGrd.SelectedRows.Count > 0) Then
			' Runs before the loop, so only the rows still selected afterwards are renamed.
			Call DeSelectZeroOrXref()
			Dim FndStr As String = InputWindow("Find Value:", Text, "")
			If (IsValid(FndStr)) Then
				Dim RepStr As String = InputWindow("Replacement Value:", Text, "")
				If (IsValid(RepStr)) Then
					For Each Rwx As DataGridViewRow In PrcGrd.SelectedRows
						Dim DbjId As ObjectId : Dim LayTbl As LayerTableRecord
						DbjId = PrcGrd.Rows(Rwx.Index).Tag : LayTbl = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
						' Plain String.Replace is case-sensitive. For example, A-WALL with find
						' WALL and replace DOOR becomes A-DOOR, but find wall would change
						' nothing.
						Dim NamStr As String = LayTbl.Name.Replace(FndStr, RepStr)
						' CurrentLayers is read again for each row, so a name produced earlier in
						' this loop counts as existing.
						If Not (CurrentLayers.Contains(NamStr.ToUpper)) Then
							Try
								' Throws on an invalid symbol name. The catch reports it and
								' leaves the layer name unchanged.
								Call SymbolUtilityServices.ValidateSymbolName(NamStr, False)
								LayTbl.Name = NamStr : PrcGrd("LayNam", Rwx.Index).Value = LayTbl.Name
							Catch ex As Exception
								Call EchoString(ActEdt, "Invalid Name: " + NamStr, True)
							End Try
						Else
							Call EchoString(ActEdt, "Already Exists: " + NamStr, True)
						End If
					Next
				End If
			End If
		Else
			Call SelectionError()
		End If
	End Sub

	Private Sub PreSuf_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles PreSuf.Click
		If (PrcGrd.SelectedRows.Count > 0) Then
			Call DeSelectZeroOrXref()
			Dim PrRStr As String = InputWindow("Modify the string template for the new layer names.  You must use" _
			 + " <LayNam> as a field for the layer name.", Text, "Prefix <LayNam> Suffix")
			If (IsValid(PrRStr)) Then
				' A template without the exact <LayNam> field does nothing and shows no message.
				If PrRStr.Contains("<LayNam>") Then
					For Each Rwx As DataGridViewRow In PrcGrd.SelectedRows
						Dim DbjId As ObjectId : Dim LayTbl As LayerTableRecord
						DbjId = PrcGrd.Rows(Rwx.Index).Tag : LayTbl = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
						' For example, the template X-<LayNam>-OLD turns layer WALL into
						' X-WALL-OLD.
						Dim NamStr As String = PrRStr.Replace("<LayNam>", LayTbl.Name)
						If Not (CurrentLayers.Contains(NamStr.ToUpper)) Then
							Try
								Call SymbolUtilityServices.ValidateSymbolName(NamStr, False)
								LayTbl.Name = NamStr : PrcGrd("LayNam", Rwx.Index).Value = LayTbl.Name
							Catch ex As Exception
								Call EchoString(ActEdt, "Invalid Name: " + NamStr, True)
							End Try
						Else
							Call EchoString(ActEdt, "Already Exists: " + NamStr, True)
						End If
					Next
				End If
			End If
		Else
			Call SelectionError()
		End If
	End Sub

	Private Sub PurLmn_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles PurLmn.Click
		' Requires the RAK application to be registered before any layer is touched, so this check
		' comes before the selection check.
		If (DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable).Has("RAK")) Then
			' A buffer holding only the 1001 application name. Assigning it replaces the layer's
			' RAK xdata with just that name, clearing the values stored under it.
			Dim XBfr As New ResultBuffer(New TypedValue(1001, "RAK"))
			If (PrcGrd.SelectedRows.Count > 0) Then
				For Each Rwx As DataGridViewRow In PrcGrd.SelectedRows
					Dim DbjId As ObjectId : Dim LayTbl As LayerTableRecord
					DbjId = PrcGrd.Rows(Rwx.Index).Tag : LayTbl = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
					LayTbl.XData = XBfr
				Next
			Else
				Call SelectionError()
			End If
		Else
			MsgBox("Lman State AppId Not Found", MsgBoxStyle.Information, Text)
		End If
	End Sub

	Private Sub SelAll_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles SelAll.Click
		PrcGrd.SelectAll()
	End Sub

	Private Sub SelDwg_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles SelDwg.Click
		Dim CurEdt As Editor = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
		' Uses the active document's editor directly for the pick prompt.
		CurEdt.WriteMessage(vbLf + "DS> Pick an object on each layer to select ..." + vbCr)
		Dim SelRes As PromptSelectionResult = CurEdt.GetSelection()
		If (SelRes.Status = PromptStatus.OK) Then
			Dim LayIds As New ObjectIdCollection
			' Gathers the distinct layers of the picked entities.
			For Each EntId As ObjectId In SelRes.Value.GetObjectIds()
				Using ComE As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False)
					If Not LayIds.Contains(ComE.LayerId) Then
						LayIds.Add(ComE.LayerId)
					End If
				End Using
			Next
			' Only visible rows change: each becomes selected exactly when its layer was picked,
			' and the rest are deselected. Hidden rows keep their state.
			For Each Rwx As DataGridViewRow In PrcGrd.Rows
				If (Rwx.Visible) Then
					Dim DbjId As ObjectId = PrcGrd.Rows(Rwx.Index).Tag
					Rwx.Selected = LayIds.Contains(DbjId)
				End If
			Next
		End If
	End Sub

	Private Sub SelNon_Click(ByVal Sender As Object, ByVal e As EventArgs) Handles SelNon.Click
		PrcGrd.ClearSelection()
	End Sub

	''' <summary>
	''' Serves both SelVis and SelInv and branches on the sender's Name.
	''' </summary>
	Private Sub SelVis_Event(ByVal Sender As Object, ByVal e As EventArgs) Handles SelVis.Click, SelInv.Click
		For Each Rwx As DataGridViewRow In PrcGrd.Rows
			If (Rwx.Visible) Then
				Dim SelFlg As Boolean = False : Dim DbjId As ObjectId : Dim LayTbl As LayerTableRecord
				DbjId = PrcGrd.Rows(Rwx.Index).Tag : LayTbl = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
				Select Case Sender.Name
					Case "SelVis"
						' A layer counts as visible only when it is neither frozen nor off. SelInv
						' selects the exact complement.
						If Not LayTbl.IsFrozen AndAlso Not LayTbl.IsOff Then
							SelFlg = True
						End If
					Case "SelInv"
						If LayTbl.IsFrozen OrElse LayTbl.IsOff Then
							SelFlg = True
						End If
				End Select : Rwx.Selected = SelFlg : Call RowUpdate(Rwx.Index, LayTbl, False)
			End If
		Next
	End Sub

	Private Sub SetCol_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles SetCol.Click
		If (PrcGrd.SelectedRows.Count > 0) Then
			' The dialog offers only the index-color and true-color tabs.
			Dim ColTab As New IntelliCAD.Windows.ColorDialog : Call ColTab.SetDialogTabs(IntelliCAD.Windows.ColorDialog.ColorTabs.ACITab Or IntelliCAD.Windows.ColorDialog.ColorTabs.TrueColorTab)
			If (ColTab.ShowDialog = DialogResult.OK) Then
				For Each Rwx As DataGridViewRow In PrcGrd.SelectedRows
					Dim DbjId As ObjectId = PrcGrd.Rows(Rwx.Index).Tag
					Dim LayTbl As LayerTableRecord = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
					LayTbl.Color = ColTab.Color
					Call RowUpdate(Rwx.Index, LayTbl, False)
				Next
			End If
		Else
			Call SelectionError()
		End If
	End Sub

	Private Sub SetDes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetDes.Click
		If (PrcGrd.SelectedRows.Count > 0) Then
			' The field is optional here, unlike in PreSuf_Click.
			Dim Result As String = InputWindow("Enter description string for the layer(s).  You can use <LayNam> as a field" _
			 + " for the layer name.", Text, "")
			If (IsValid(Result)) Then
				For Each Rwx As DataGridViewRow In PrcGrd.SelectedRows
					Dim DbjId As ObjectId = PrcGrd.Rows(Rwx.Index).Tag
					Dim LayTbl As LayerTableRecord = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
					' Substitution happens per layer. For example, Walls of <LayNam> on layer WALL
					' becomes Walls of WALL.
					LayTbl.Description = Result.Replace("<LayNam>", LayTbl.Name)
					PrcGrd("LayDes", Rwx.Index).Value = LayTbl.Description
				Next
			End If
		Else
			Call SelectionError()
		End If
	End Sub

	''' <summary>
	''' SetCol.Click is wired here as well. Its name matches no case below, so for that button this
	''' only refreshes each selected row.
	''' </summary>
	Private Sub SetFld_Value(ByVal Sender As Object, ByVal e As System.EventArgs) Handles PltTru.Click, PltFal.Click, OffFal.Click, OffTru.Click, FrzTru.Click, FrzFal.Click, LokTru.Click, LokFal.Click, NvfTru.Click, NvfFal.Click, SetCol.Click
		If (PrcGrd.SelectedRows.Count > 0) Then
			For Each Rwx As DataGridViewRow In PrcGrd.SelectedRows
				Dim DbjId As ObjectId = PrcGrd.Rows(Rwx.Index).Tag
				Dim LayTbl As LayerTableRecord = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
				Select Case Sender.Name
					Case "FrzTru", "FrzFal"
						' the current layer cannot be frozen
						If LayTbl.ObjectId <> DatBas.Clayer Then
							' freeze (frozen true)
							LayTbl.IsFrozen = IIf(Sender.Name = "FrzTru", True, False)
						End If
					Case "LokTru", "LokFal"
						' lock is locked true
						LayTbl.IsLocked = IIf(Sender.Name = "LokTru", True, False)
					Case "NvfTru", "NvfFal"
						' IIf returns Object, which is converted to Boolean on assignment. The
						' same holds for the cases beside this one.
						LayTbl.ViewportVisibilityDefault = IIf(Sender.Name = "NvfTru", True, False)
					Case "OffTru", "OffFal"
						LayTbl.IsOff = IIf(Sender.Name = "OffTru", True, False)
					Case "PltTru", "PltFal"
						' ensure defpoints not set; invisible layer
						If (LayTbl.Name.ToUpper <> "DEFPOINTS") Then
							' plot is plottable true
							LayTbl.IsPlottable = IIf(Sender.Name = "PltTru", True, False)
						End If
				End Select
				Call RowUpdate(Rwx.Index, LayTbl, False)
			Next
		Else
			Call SelectionError()
		End If
	End Sub

	Private Sub SetLtp_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles SetLtp.Click
		If (PrcGrd.SelectedRows.Count > 0) Then
			Dim LinTyp As New IntelliCAD.Windows.LinetypeDialog : LinTyp.Linetype = LinTyp.Linetype
			' Each selected layer gets the linetype id chosen in the dialog.
			If (LinTyp.ShowDialog = DialogResult.OK) Then
				For Each Rwx As DataGridViewRow In PrcGrd.SelectedRows
					Dim DbjId As ObjectId = PrcGrd.Rows(Rwx.Index).Tag
					Dim LayTbl As LayerTableRecord = TrnAct.GetObject(DbjId, OpenMode.ForWrite)
					LayTbl.LinetypeObjectId = LinTyp.Linetype
					Call RowUpdate(Rwx.Index, LayTbl, False)
				Next
			End If
		Else
			Call SelectionError()
		End If
	End Sub

	Private Sub SetLwt_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles SetLwt.Click
		' Only prints a message. No layer is changed.
		Call EchoString(ActEdt, "Function currently unsupported on this CAD engine !!!", True)
	End Sub

	Private Sub SetPst_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles SetPst.Click
		' Same message as SetLwt_Click, with no layer change.
		Call EchoString(ActEdt, "Function currently unsupported on this CAD engine !!!", True)
	End Sub

End Class
