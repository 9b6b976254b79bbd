Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Partial Public Module ObjCmdUtils

	'''<summary>Scale selected objects about middle. </summary>
	Public Sub ScaleMiddle()
		SetCommandHelp(ActEdt, "")
		ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
		Dim lstCurFlt As New List(Of TypedValue), tdvCurFil As TypedValue
		' Only arcs, lines, multilines, polylines, lightweight polylines and splines can be
		' selected.
		tdvCurFil = New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE") : lstCurFlt.Add(tdvCurFil)
		Dim sofCurFlt As New SelectionFilter(lstCurFlt.ToArray)
		Dim ssoSltSet As PromptSelectionResult = ActEdt.GetSelection(sofCurFlt)
		If ssoSltSet.Status = PromptStatus.OK Then
			Dim pdoSclFac As New PromptDoubleOptions(vbNewLine & "DS> Scale Factor:")
			' A factor of zero is refused at the prompt.
			pdoSclFac.AllowZero = False
			Dim pdrSclFac As PromptDoubleResult = ActEdt.GetDouble(pdoSclFac)
			If pdrSclFac.Status = PromptStatus.OK Then
				' This is an exact floating-point test, so only a factor of exactly 1 is skipped,
				' and the message is shown instead.
				If pdrSclFac.Value.Equals(1.0) = False Then
					Using tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
						Dim cenSptObj As Point3d
						Dim enpEntObj As Entity
						For Each oidObjTrg As ObjectId In ssoSltSet.Value.GetObjectIds
							enpEntObj = oidObjTrg.GetObject(OpenMode.ForWrite)
							' Each object is scaled about its own point rather than a shared one.
							' For example, if Center gives (5,0,0) for a line from (0,0,0) to
							' (10,0,0) and the factor is 2, the ends move to (-5,0,0) and
							' (15,0,0).
							cenSptObj = Center(enpEntObj.GeometricExtents)
							enpEntObj.TransformBy(Matrix3d.Scaling(pdrSclFac.Value, cenSptObj))
						Next
						tatTrnCur.Commit()
					End Using
				Else
					EchoString(ActEdt, "DS> Nothing To Do, Scale Factor One !!!", True)
				End If
			End If
		End If
	End Sub

End Module
