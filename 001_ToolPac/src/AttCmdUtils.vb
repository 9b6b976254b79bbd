' Provides three editing commands for attributes on block references in the active drawing.
' Acquire copies nearby TEXT or MTEXT content into one chosen attribute tag and can erase the text
' it uses, depending on DELOBJ. Elevate sets the Z of every attribute on the selected inserts,
' either to a typed number or to the insert's own Z, and remembers the answer in the registry.
' Move drags a temporary text copy and applies the resulting displacement to the picked attribute.
' Each command makes its changes inside a transaction committed at the end, and a cancelled prompt
' ends it with no changes.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports BrxApp = Bricscad.ApplicationServices.Application

Public Module AttCmdUtils

#Region "DS_ATTRACQ"

	Public Sub AttrAcquire()

		SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

		Dim AtrTxtVal As New List(Of TypedValue)
		AtrTxtVal.Add(New TypedValue(DxfCode.Start, "MTEXT,TEXT"))
		Dim AtrSltFlt As New Bricscad.EditorInput.SelectionFilter(AtrTxtVal.ToArray)
		' SelectAll scans the whole drawing rather than a user pick; any status other than OK,
		' including a drawing with no text, falls to the message in Case Else.
		Dim AtrSltRes As Bricscad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(AtrSltFlt)
		Select Case AtrSltRes.Status
			Case Bricscad.EditorInput.PromptStatus.OK

				Dim AtrObjOut As New List(Of ObjectId)
				Dim AtrObjIdc As New List(Of ObjectId)(AtrSltRes.Value.GetObjectIds)

				' A DELOBJ value greater than zero means every text object copied into an
				' attribute is erased at the end.
				Dim DelObj As Boolean = BrxApp.GetSystemVariable("DELOBJ") > 0
				If DelObj Then
					SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> NOTICE: Acquired Annotation Will Be Deleted !!!", True)
				End If

				' The search radius defaults to the current TEXTSIZE.
				Dim AtrDisOpt As New Bricscad.EditorInput.PromptDistanceOptions($"{vbCrLf}DS> Search Radius:") With {
					.DefaultValue = CDbl(BrxApp.GetSystemVariable("TEXTSIZE"))
				}
				Dim AtrDisRes As Bricscad.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(AtrDisOpt)

				If AtrDisRes.Status = Bricscad.EditorInput.PromptStatus.OK Then

					Dim AtrRfsIdt As New List(Of TypedValue)
					AtrRfsIdt.Add(New TypedValue(DxfCode.Start, "INSERT"))
					' HasSubentities = 1 restricts the pick to inserts that carry attributes.
					AtrRfsIdt.Add(New TypedValue(DxfCode.HasSubentities, 1))

					SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Inserts ...")
					Dim AtrSltFl2 As New Bricscad.EditorInput.SelectionFilter(AtrRfsIdt.ToArray)
					Dim AtrSltRf2 As Bricscad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(AtrSltFl2)

					If (AtrSltRf2.Status = Bricscad.EditorInput.PromptStatus.OK) Then

						Dim AtrTagOut As New List(Of String)
						Dim AtrIstIdc As New List(Of ObjectId)(AtrSltRf2.Value.GetObjectIds)

						' First pass only reads the inserts, collecting tag names from all of them
						' through CheckAdd so that the user can choose one.
						Using AtrTrnSct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

							For Each AtrIstIde As ObjectId In AtrIstIdc

								Dim AtrIstObj As BlockReference = CType(AtrIstIde.GetObject(OpenMode.ForRead),
																		BlockReference)
								Dim AtrColRef As Dictionary(Of String, String) = AtrIstObj.GetAttributes()
								For Each AtrItm As KeyValuePair(Of String, String) In AtrColRef
									SupExtStrings.CheckAdd(AtrTagOut, AtrItm.Key)
								Next
							Next

							AtrTrnSct.Commit()

						End Using
						Dim AtrNamSel As String = ""

						' A single tag is used without asking; otherwise the picker decides, and
						' the second pass runs only if the choice is a valid string.
						If (AtrTagOut.Count() = 1) Then
							AtrNamSel = AtrTagOut(0)
						Else
							AtrNamSel = GenSelectMod.SelectItem("Select Atttribute Tag", SupExtStrings.ToDictionary(AtrTagOut, ""), False)
						End If

						If SupExtStrings.IsValid(AtrNamSel) Then

							Using AtrTrnSct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

								For Each AtrIstIde As ObjectId In AtrIstIdc

									Dim AtrIstObj As BlockReference = CType(AtrIstIde.GetObject(OpenMode.ForRead),
																		BlockReference)
									Dim AtrColRef As Dictionary(Of String, String) = AtrIstObj.GetAttributes()
									If AtrColRef.ContainsKey(AtrNamSel) Then

										Dim TxtObjOne As ObjectId = ObjectId.Null
										Dim TxtDisOne As Double = Double.MaxValue
										Dim AtrTxtVa2 As String = ""
										Dim TxtValOne As String = ""
										' For each insert holding the tag, scans every text not
										' yet used and keeps the closest one inside the radius.
										' Because the test is a strict less-than, ties go to the
										' text found first. Example: with radius 2.5, texts at
										' distances 1.0 and 2.0 give 1.0, and a lone text at 3.0
										' is ignored.
										For Each AtrObjIde As ObjectId In AtrObjIdc

											' Used text is skipped, so one text never fills two
											' inserts; the order of the selected inserts decides
											' which one gets a contested text.
											If AtrObjOut.Contains(AtrObjIde) Then Continue For
											Dim AtrObjOne As Entity = CType(AtrObjIde.GetObject(OpenMode.ForRead), Entity)
											Dim AtrObjPnt As Point3d = New Point3d

											If TypeOf AtrObjOne Is DBText Then
												Dim TxtObjAtr As DBText = CType(AtrObjOne, DBText)
												AtrObjPnt = TxtObjAtr.Position
												AtrTxtVa2 = TxtObjAtr.TextString
											ElseIf TypeOf AtrObjOne Is MText Then
												Dim TxtMtxObj As MText = CType(AtrObjOne, MText)
												AtrObjPnt = TxtMtxObj.Location
												AtrTxtVa2 = TxtMtxObj.Text
											End If
											' Distance is measured from the insertion point, not
											' from the attribute's own position.
											Dim AtrObjDis As Double = SupExtPoint3d.DistanceTo(AtrIstObj.Position, AtrObjPnt, False)
											If AtrObjDis <= AtrDisRes.Value AndAlso
											   AtrObjDis < TxtDisOne Then
												TxtObjOne = AtrObjIde
												TxtDisOne = AtrObjDis
												TxtValOne = AtrTxtVa2
											End If
										Next
										' TxtObjOne stays Null when no text lies within the
										' radius, and that insert is left unchanged.
										If TxtObjOne.IsValid Then
											AtrColRef(AtrNamSel) = TxtValOne
											AtrIstObj.SetAttributes(AtrColRef)
											AtrObjOut.Add(TxtObjOne)
										End If

									End If

								Next

								' The erase runs inside the same transaction, so it is committed
								' together with the attribute edits.
								If DelObj Then
									SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, AtrObjOut)
								End If
								AtrTrnSct.Commit()

							End Using

						End If

					End If

				End If

			Case Else
				SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Drawing Contains No Text/Mtext !!!", True)

		End Select '(AtrSltRes.Status = PromptStatus.OK)

	End Sub 'AttrAcquire

#End Region 'DS_ATTRACQ

#Region "DS_ATTRELV"

	Public Sub AttrElevate()

		SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

		Dim AtrStrRegKey As String = "AttSetElv"
		Dim AtrSltIst As New List(Of TypedValue)
		AtrSltIst.Add(New TypedValue(DxfCode.Start, "INSERT"))
		AtrSltIst.Add(New TypedValue(DxfCode.HasSubentities, 1))
		SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Inserts w/Attributes ...")
		Dim AtrSltFlt As New Bricscad.EditorInput.SelectionFilter(AtrSltIst.ToArray)
		Dim AtrSltRes As Bricscad.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(AtrSltFlt)

		' A cancelled or empty selection ends the command before the elevation prompt.
		If (AtrSltRes.Status = Bricscad.EditorInput.PromptStatus.OK) Then

			Dim AtrStrOpt As New Bricscad.EditorInput.PromptStringOptions(vbCrLf &
																		  "DS> New Elevation (Enter Block for Insert Elev):") With {
				.DefaultValue = SupExtRegistry.RegGetValue(AppKey, AtrStrRegKey, "DefVal", "Block")
			}
			Dim AtrStrRes As Bricscad.EditorInput.PromptResult = SupExtEditor.ActEdt.GetString(AtrStrOpt)
			If (AtrStrRes.Status = Bricscad.EditorInput.PromptStatus.OK) Then
				' The answer is saved under the same key as AppKey, so the next run offers it as
				' the default.
				SupExtRegistry.RegPutValue("ToolPac", AtrStrRegKey, "DefVal", AtrStrRes.StringResult)
				Using AtrTrnSct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

					For Each AtrObjIde As ObjectId In AtrSltRes.Value.GetObjectIds
						Dim AtrObjRef As BlockReference = CType(AtrObjIde.GetObject(OpenMode.ForRead), BlockReference)
						' Inserts without attribute references are skipped.
						If AtrObjRef.AttributeCollection.Count > 0 Then
							For Each AtrRefIde As ObjectId In AtrObjRef.AttributeCollection
								Dim AtrObjOut As AttributeReference = CType(AtrRefIde.GetObject(OpenMode.ForWrite), AttributeReference)
								' A numeric answer becomes the Z of every attribute, while any
								' other text, including the default Block, copies the insert's Z;
								' X and Y are kept. Example: entering 12.5 moves an attribute at
								' (3,4,0) to (3,4,12.5).
								If IsNumeric(AtrStrRes.StringResult) Then
									AtrObjOut.Position =
										New Point3d(AtrObjOut.Position.X,
													AtrObjOut.Position.Y,
													SupExtStrings.ToDouble(AtrStrRes.StringResult))
								Else
									AtrObjOut.Position =
										New Point3d(AtrObjOut.Position.X,
													AtrObjOut.Position.Y,
													AtrObjRef.Position.Z)
								End If
							Next
						End If
					Next
					AtrTrnSct.Commit()

				End Using
			End If
		End If

	End Sub 'AttrElevate

#End Region 'DS_ATTRELV

#Region "DS_ATTRMOV"

	Public Sub AttrMove()

		SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

		Dim AtrNstPsr As New Bricscad.EditorInput.PromptNestedEntityOptions(vbCrLf & "DS> Select Attribute:")
		Dim AtrNstRes As Bricscad.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetNestedEntity(
			AtrNstPsr
		)

		If AtrNstRes.Status = Bricscad.EditorInput.PromptStatus.OK Then

			Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

				' A picked nested entity that is not an attribute ends the command with no changes.
				Dim AtrRenObj As AttributeReference = TryCast(AtrNstRes.ObjectId.GetObject(OpenMode.ForWrite), AttributeReference)
				If AtrRenObj Is Nothing Then Return
				' The temporary DBText copies the attribute's layer properties, position, height,
				' string and style, so the user drags a look-alike; the casts work because
				' AttributeReference derives from DBText.
				Dim AtrTxtOut As New DBText
				AtrTxtOut.SetPropertiesFrom(AtrRenObj)
				AtrTxtOut.Position = CType(AtrRenObj, DBText).Position
				AtrTxtOut.Height = CType(AtrRenObj, DBText).Height
				AtrTxtOut.TextString = CType(AtrRenObj, DBText).TextString
				AtrTxtOut.TextStyleId = CType(AtrRenObj, DBText).TextStyleId
				SupExtEditor.ActSpc.AppendEntity(AtrTxtOut)
				Trn.AddNewlyCreatedDBObject(AtrTxtOut, True)
				Dim AtrRenSlt As Bricscad.EditorInput.SelectionSet = Bricscad.EditorInput.SelectionSet.FromObjectIds(SupExtObjectId.ToArray(AtrTxtOut.ObjectId))
				Dim DstVct As New Point3d()

				' If the drag finishes, the vector from the attribute's old position to the copy's
				' new position is applied to the attribute. Example: an attribute at (10,5) with
				' the copy dropped at (14,8) moves by (4,3).
				If SupExtEditor.DragMove(SupExtEditor.ActEdt, AtrRenSlt, AtrNstRes.PickedPoint) Then
					Dim AtrMovVct As Vector3d = CType(AtrRenObj, DBText).Position.GetVectorTo(AtrTxtOut.Position)
					AtrRenObj.TransformBy(Matrix3d.Displacement(AtrMovVct))

				End If

				' The temporary copy is erased whether the drag succeeded or not, so only the
				' attribute change is committed.
				AtrTxtOut.Erase()

				Trn.Commit()

			End Using

		End If

	End Sub 'AttrMove

#End Region 'DS_ATTRMOV

End Module 'AttCmdUtils
