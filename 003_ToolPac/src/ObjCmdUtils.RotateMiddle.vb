Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Partial Public Module ObjCmdUtils

	'''<summary>Rotate selected objects about middle. </summary>
	Public Sub RotateMiddle()
		SetCommandHelp(ActEdt, "")
		ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")
		Dim lstCurFlt As New List(Of TypedValue), tdvCurFil As TypedValue
		' This uses the same type filter as the dual offset command, so only the six listed curve
		' types can be selected.
		tdvCurFil = New TypedValue(DxfCode.Start, "ARC,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE") : lstCurFlt.Add(tdvCurFil)
		Dim sofCurFlt As New SelectionFilter(lstCurFlt.ToArray)
		Dim ssoSltSet As PromptSelectionResult = ActEdt.GetSelection(sofCurFlt)
		If ssoSltSet.Status = PromptStatus.OK Then
			Dim pdoRotAng As New PromptDoubleOptions(vbNewLine & "DS> Rotation Angle:")
			' The value entered is treated as degrees and converted by ToRadians before the
			' rotation matrix is built.
			Dim pdrRotAng As PromptDoubleResult = ActEdt.GetDouble(pdoRotAng)
			If pdrRotAng.Status = PromptStatus.OK Then
				' Only an exact zero is rejected, so a tiny non-zero angle still rotates the
				' objects.
				If pdrRotAng.Value.Equals(0.0) = False Then
					Using tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction()
						Dim cenSptObj As Point3d
						Dim enpEntObj As Entity
						For Each oidObjTrg As ObjectId In ssoSltSet.Value.GetObjectIds
							enpEntObj = oidObjTrg.GetObject(OpenMode.ForWrite)
							' The pivot is taken from each object's own bounding box, so every
							' object turns about its own middle and not about a shared point.
							cenSptObj = Center(enpEntObj.GeometricExtents)
							' The rotation is about the Z axis through that centre, so a line from
							' (0,0) to (10,0) with centre (5,0) turned 90 degrees becomes (5,-5)
							' to (5,5).
							enpEntObj.TransformBy(Matrix3d.Rotation(ToRadians(pdrRotAng.Value), New Vector3d(0, 0, 1), cenSptObj))
						Next
						tatTrnCur.Commit()
					End Using
				Else
					EchoString(ActEdt, "DS> Nothing To Do, Zero Rotation Angle !!!", True)
				End If
			End If
		End If
	End Sub

End Module
