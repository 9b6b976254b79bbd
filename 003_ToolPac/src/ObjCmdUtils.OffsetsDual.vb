Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Module ObjCmdUtils

	'''<summary>Offset selected curves to both sides. </summary>
	Public Sub OffsetsDual()
		SetCommandHelp(ActEdt, "")
		ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
		' The filter is built as a list and then converted to an array because SelectionFilter
		' takes an array.
		Dim lstCurFlt As New List(Of TypedValue), tdvCurFil As TypedValue
		' DxfCode.Start matches the entity type name, and the comma list accepts any of the six
		' curve types, so other objects are left out of the selection.
		tdvCurFil = New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE") : lstCurFlt.Add(tdvCurFil)
		Dim sofCurFlt As New SelectionFilter(lstCurFlt.ToArray)
		Dim ssoSltSet As PromptSelectionResult = ActEdt.GetSelection(sofCurFlt)
		If ssoSltSet.Status = PromptStatus.OK Then
			Dim pdoOstDst As PromptDistanceOptions = New PromptDistanceOptions(vbNewLine & "DS> Offset Distance:")
			' The last used distance is read from the ToolPac/ObjOfsTwo/OffDis registry value,
			' with 10.0 passed as the fallback.
			pdoOstDst.DefaultValue = CDbl(RegGetValue("ToolPac", "ObjOfsTwo", "OffDis", 10.0))
			Dim pdrOstDst As PromptDoubleResult : pdrOstDst = ActEdt.GetDistance(pdoOstDst)
			If pdrOstDst.Status = PromptStatus.OK Then
				Dim kopOstLay As PromptKeywordOptions : kopOstLay = New PromptKeywordOptions(vbNewLine & "DS> Offset Layer:")
				kopOstLay.Keywords.Add("Current") : kopOstLay.Keywords.Add("Object")
				' The stored layer choice becomes the default keyword, with "Object" passed as the
				' fallback, so it needs to match one of the two keywords.
				kopOstLay.Keywords.Default = RegGetValue("ToolPac", "ObjOfsTwo", "OffLay", "Object")
				Dim kstOstLay As PromptResult = ActEdt.GetKeywords(kopOstLay)
				If kstOstLay.Status = PromptStatus.OK Then
					Dim lstOffset As New List(Of ObjectId), oidCrvObj As ObjectId, crvCrvTrg As Curve
					' The choices are saved only after all three prompts succeed, so cancelling
					' leaves the stored defaults unchanged.
					RegPutValue("ToolPac", "ObjOfsTwo", "OffDis", pdrOstDst.Value)
					RegPutValue("ToolPac", "ObjOfsTwo", "OffLay", kstOstLay.StringResult)
					Using tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
						For Each oidCrvObj In ssoSltSet.Value.GetObjectIds
							crvCrvTrg = oidCrvObj.GetObject(OpenMode.ForRead)
							' Each curve goes to Offsets twice, with "N" and then "R", using the
							' same distance and 0.0, and every returned id is collected, so three
							' selected curves make six calls.
							lstOffset.AddRange(Offsets(crvCrvTrg, "N", pdrOstDst.Value, 0.0))
							lstOffset.AddRange(Offsets(crvCrvTrg, "R", pdrOstDst.Value, 0.0))
						Next
						' Only "Current" moves the results to the current layer, and with "Object"
						' they keep whatever layer Offsets gave them.
						If kstOstLay.StringResult = "Current" Then
							Dim enpEntOst As Entity
							For Each oidObjVal As ObjectId In lstOffset
								enpEntOst = oidObjVal.GetObject(OpenMode.ForWrite)
								enpEntOst.LayerId = ActDbs.Clayer
							Next
						End If
						' The layer changes made in this transaction are kept only when it is
						' committed.
						tatTrnCur.Commit()
					End Using
				End If
			End If
		End If
	End Sub

End Module
