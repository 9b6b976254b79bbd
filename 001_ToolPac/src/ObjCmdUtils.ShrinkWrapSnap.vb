' Five editor commands act on the active drawing. DS_SelectNon pre-selects entities whose Normal
' vector fails IsNormal, and DS_SetCurrent stamps the drawing's current colour, layer, linetype,
' linetype scale and lineweight onto selected objects. DS_ShrinkWrap draws a temporary rectangle
' around selected model space objects, runs BOUNDARY inside it and keeps only the traced outline.
' DS_SnapEndsToPoint moves the nearer end of open curves to a picked point, and DS_XDataStrip
' removes every application's xdata. Each command reads and writes through the module's ActEdt and
' ActDbs inside one transaction and commits at the end.
Imports System.Reflection

Imports Bricscad.ApplicationServices
Imports Bricscad.DatabaseServices
Imports Bricscad.EditorInput
Imports Bricscad.Runtime

Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.ApplicationServices
Imports Teigha.Runtime

Partial Public Module ObjCmdUtils

	'∫∫
	<CommandMethod("DS_SelectNon")>
	Public Sub SelectNon()

		Call SetCommandHelp(ActEdt, "")

		' Collects the ids that end up as the implied selection.
		Dim EntColl As New List(Of ObjectId)

		Using LckTrans As Transaction = ActDbs.TransactionManager.StartTransaction

			'→∂
			For Each ObjId As ObjectId In ActSpc

				Dim DbsObj As Entity = CType(ObjId.GetObject(OpenMode.ForRead), Entity)

				' Reflection lets any entity type that exposes a Normal property qualify without a
				' cast per type. Entities with no such property are never collected.
				Dim PrpArry As PropertyInfo() = DbsObj.GetType().GetProperties()

				'→∂∂
				For Each Pinfo As PropertyInfo In PrpArry

					'→∂∂→
					If Pinfo.Name = "Normal" Then

						Dim ObjNorm As Vector3d = CType(Pinfo.GetValue(DbsObj, Nothing), Vector3d)

						'→∂∂→→
						If IsNormal(ObjNorm) Then

							' Entities whose normal passes IsNormal are left out. Both exits stop
							' the property scan at the first property named Normal.
							Exit For
						End If

						EntColl.Add(ObjId)

						Exit For

					End If
					'√∂∂→

				Next
				'√∂∂

			Next
			'√∂

			LckTrans.Commit()

		End Using

		'→ε
		If EntColl.Count > 0 Then

			' The ids become the pickfirst set, so the next command can act on them without a new
			' prompt.
			ActEdt.SetImpliedSelection(EntColl.ToArray)
			Call EchoString(ActEdt, "DS> Total of (" & EntColl.Count & ") Objects Selected", True)
		Else

			Call EchoString(ActEdt, "DS> No Qualifying Objects Found !!!", True)
		End If
		'√ε

	End Sub

	'∫∫
	<CommandMethod("DS_SetCurrent")>
	Public Sub SetCurrent()

		Call SetCommandHelp(ActEdt, "")

		Dim Pr0 As PromptSelectionResult = ActEdt.GetSelection

		'→∂
		If Pr0.Status = PromptStatus.OK Then

			Dim LockCnt As Integer = 0

			Dim ObjColl As New List(Of ObjectId)(Pr0.Value.GetObjectIds)

			Using LckTrans As Transaction = ActDbs.TransactionManager.StartTransaction

				'→∂∂
				For Each ObjId As ObjectId In ObjColl

					' The third argument forces objects on locked layers open, so the layer test
					' below can count them instead of failing on open.
					Dim DbsObj As Entity = CType(ObjId.GetObject(OpenMode.ForWrite, False, True), Entity)

					Dim Layr As LayerTableRecord = CType(DbsObj.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)

					'→∂∂→
					If Not Layr.IsLocked Then

						' Values come from the database's current settings (CECOLOR, CLAYER,
						' CELTYPE, CELTSCALE, CELWEIGHT).
						With DbsObj
							.Color = ActDbs.Cecolor
							.LayerId = ActDbs.Clayer
							.LinetypeId = ActDbs.Celtype
							.LinetypeScale = ActDbs.Celtscale
							.LineWeight = ActDbs.Celweight
						End With

					Else
						' Locked objects keep their properties and are only counted for the
						' message below.
						LockCnt += 1
					End If
					'√∂∂→

				Next
				'√∂∂

				LckTrans.Commit()

			End Using

			'→∂∂
			If LockCnt > 0 Then

				Call EchoString(ActEdt, "DS> Total of (" & LockCnt & ") Locked Objects Ignored !!!", True)
			End If
			'√∂∂

		End If
		'√∂

	End Sub

	'∫∫
	<CommandMethod("DS_ShrinkWrap")>
	Public Sub ShrinkWrap()

		Call SetCommandHelp(ActEdt, "")

		Call ActEdt.WriteMessage(vbLf & "DS> Select Model Space Objects ...")

		Dim Pr0 As PromptSelectionResult = ActEdt.GetSelection

		'→∂
		If Pr0.Status = PromptStatus.OK Then

			Dim BndExts As Extents3d = Nothing
			Dim HasExts As Boolean = False
			Dim BndObjId As ObjectId = Nothing
			Dim InsPntU, InsPntL As Point3d

			Using LckTrans As Transaction = ActDbs.TransactionManager.StartTransaction

				' Model space is opened for write because the temporary rectangle is appended to
				' it.
				Dim OrigBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

				'→¿
				For Each ObjId As ObjectId In Pr0.Value.GetObjectIds

					Dim DbsObj As Entity = CType(ObjId.GetObject(OpenMode.ForRead), Entity)

					'→¿¿
					If DbsObj.OwnerId = OrigBtr.ObjectId Then

						' The first object owned by model space seeds the extents, and each later
						' one is merged in. Objects owned by other blocks or layouts add nothing.
						If HasExts Then
							BndExts.AddExtents(DbsObj.GeometricExtents)
						Else
							BndExts = DbsObj.GeometricExtents
							HasExts = True
						End If
					End If
					'√¿¿

				Next
				'√¿

				BndExts = BndExts.ExpandBy(1.1)

				Dim BndPnts As List(Of Point3d) = BndExts.Points2D

				' The closed rectangle around the widened extents is the outer edge that BOUNDARY
				' traces against.
				Dim BndLWP As Polyline = OrigBtr.AddLwPolyline(BndPnts, Nothing)
				BndLWP.Closed = True
				BndObjId = BndLWP.ObjectId

				' The rectangle is committed here so that it exists in the database when BOUNDARY
				' runs in the next transaction.
				LckTrans.Commit()

			End Using

			Call DoEvents()

			InsPntL = BndExts.LowerLeft

			Dim Vect As New Vector3d(1, 1, 0)

			' The seed point sits one unit right and up from the widened lower-left corner. For
			' example, lower-left (10,20,0) gives (11,21,0).
			InsPntU = InsPntL.Add(Vect)

			Using DbsTrans As Transaction = ActDbs.TransactionManager.StartTransaction

				'→¿
				If Not CurrExtents(ActEdt).Encloses(BndExts, True) Then

					' The view is zoomed only when it does not already show the whole widened
					' extents, with a small margin.
					Call ZoomWindow(ActEdt, BndExts.MinPoint, BndExts.MaxPoint, 0.05)
				End If
				'√¿

				Dim LastId As ObjectId = LastObjectId(ActDbs)

				'^ run boundary over bounding limits
				' CMDECHO is put back to the user's value afterwards, even when the command fails.
				Dim OldEcho As Object = Application.GetSystemVariable("CMDECHO")
				Call Application.SetSystemVariable("CMDECHO", 0)

				Try
					Using ResBuf As New ResultBuffer

						' 5005 and 5009 are the string and 3D point result codes. The empty string
						' answers the next prompt with Enter, which ends the command.
						ResBuf.Add(New TypedValue(5005, "_-BOUNDARY"))
						ResBuf.Add(New TypedValue(5009, InsPntU))
						ResBuf.Add(New TypedValue(5005, ""))

						Call RunCommand(ResBuf)
					End Using
				Finally
					Call Application.SetSystemVariable("CMDECHO", OldEcho)
				End Try

				Dim ObjList As List(Of ObjectId) = NewObjectIds(ActDbs, LastId, Nothing)

				' The rectangle is reopened by id because the transaction that created it has
				' already been committed.
				Dim BndLwPoly As Polyline = CType(BndObjId.GetObject(OpenMode.ForWrite), Polyline)

				'→¿
				For Each ObjId As ObjectId In ObjList

					Dim DbsObj As Entity = CType(ObjId.GetObject(OpenMode.ForWrite), Entity)

					'→¿¿
					If TypeOf DbsObj Is Polyline Then

						Dim LWP As Polyline = CType(DbsObj, Polyline)

						'→¿¿¿
						If FuzzEqual(LWP.Area, BndLwPoly.Area, 0.00000001) Then

							' A traced loop whose area matches the rectangle's, within 1e-8, is
							' the rectangle's own copy and is removed. Other loops, including the
							' outline of the selected objects, stay.
							LWP.Erase()
						End If
						'√¿¿¿

					End If
					'√¿¿

				Next
				'√¿

				BndLwPoly.Erase()

				DbsTrans.Commit()

			End Using

		End If
		'√∂

	End Sub

	'∫∫
	<CommandMethod("DS_SnapEndsToPoint")>
	Public Sub SnapEndsToPoint()

		Call SetCommandHelp(ActEdt, "")

		' The DXF name POLYLINE covers both 2D and 3D heavy polylines, which show up below as
		' Polyline2d and Polyline3d.
		Dim Fltr() As TypedValue = New TypedValue(0) {}
		Dim FltrStr As String = "LINE,LWPOLYLINE,MLINE,POLYLINE,SPLINE"

		Fltr.SetValue(New TypedValue(DxfCode.Start, FltrStr), 0)

		Dim SelFltr As New SelectionFilter(Fltr)

		Dim Pr0 As PromptSelectionResult = ActEdt.GetSelection(SelFltr)

		'→∂
		If Pr0.Status = PromptStatus.OK Then

			Dim PrPntOpts As New PromptPointOptions(vbCrLf & "DS> Pick Point:")

			Dim Pr1 As PromptPointResult = ActEdt.GetPoint(PrPntOpts)

			'→∂∂
			If Pr1.Status = PromptStatus.OK Then

				Dim ObjIds() As ObjectId = Pr0.Value.GetObjectIds
				' The point is picked in the current UCS; the ends are written in world coordinates.
				Dim PckPnt As Point3d = Pr1.Value.TransformBy(ActEdt.CurrentUserCoordinateSystem)
				Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

				'→∂∂∂
				Using LckTrans As Transaction = ActDbs.TransactionManager.StartTransaction

					Call ProgressInit(ActEdt, "Evaluating: ", ObjIds.Length)

					'→∂∂∂∂
					For Each ObjId As ObjectId In ObjIds

						Dim DbsObj As Entity = CType(LckTrans.GetObject(ObjId, OpenMode.ForWrite, False), Entity)

						' The branch is chosen by .NET class name. Closed objects in every branch
						' are left unchanged.
						Select Case DbsObj.GetType.Name

							'∫∫
							Case "Line"

								Dim LnObj As Line = CType(DbsObj, Line)

								' The comparison is strict, so when both ends are equally far from
								' the point, the end point is the one moved.
								If DistanceTo(PckPnt, LnObj.StartPoint, False) < _
										DistanceTo(PckPnt, LnObj.EndPoint, False) Then

									LnObj.StartPoint = PckPnt

								Else
									LnObj.EndPoint = PckPnt

								End If

							'∫∫
							Case "Mline"

								Dim MLn As Mline = CType(DbsObj, Mline)

								'→∂∂∂∂→
								If MLn.IsClosed = False Then

									' The first vertex is index 0 and the last is NumberOfVertices
									' - 1.
									If DistanceTo(PckPnt, MLn.VertexAt(0), False) < _
											DistanceTo(PckPnt, MLn.VertexAt(MLn.NumberOfVertices - 1), False) Then

										MLn.MoveVertexAt(0, PckPnt)

									Else
										MLn.MoveVertexAt(MLn.NumberOfVertices - 1, PckPnt)

									End If
									MLn.Visible = False : MLn.Visible = True

								End If
								'√∂∂∂∂→

							'∫∫
							Case "Polyline"

								Dim LWP As Polyline = CType(DbsObj, Polyline)

								'→∂∂∂∂→
								If LWP.Closed = False Then

									If DistanceTo(PckPnt, LWP.StartPoint, False) < _
											DistanceTo(PckPnt, LWP.EndPoint, False) Then

										' Only X and Y of the point are written, because
										' lightweight polyline vertices are 2D.
										LWP.SetPointAt(0, New Point2d(PckPnt.X, PckPnt.Y))

									Else
										LWP.SetPointAt(LWP.NumberOfVertices - 1, New Point2d(PckPnt.X, PckPnt.Y))

									End If

								End If
								'√∂∂∂∂→

							'∫∫
							Case "Polyline2d"

								Dim Pline2d As Polyline2d = CType(DbsObj, Polyline2d)

								Dim AddStart As Boolean = False

								'→∂∂∂∂→
								If Pline2d.Closed = False Then

									If DistanceTo(PckPnt, Pline2d.StartPoint, False) < _
											DistanceTo(PckPnt, Pline2d.EndPoint, False) Then

										AddStart = True

									Else
										AddStart = False

									End If

									' The first pass only counts vertices, so the last one can be
									' recognised in the second pass. With 5 vertices, Idx is 5 and
									' the last vertex is reached at CtrCnt 4.
									Dim Idx As Integer = 0
									Dim VrtId As ObjectId

									'→∂∂∂∂→→
									For Each VrtId In Pline2d
										Idx += 1
									Next
									'√∂∂∂∂→→

									Dim CtrCnt As Integer = 0
									Dim Vrt2d As Vertex2d

									'→∂∂∂∂→→
									For Each VrtId In Pline2d

										' Only the vertex that is moved needs write access. The
										' loop exits right after it.
										Vrt2d = CType(LckTrans.GetObject(VrtId, OpenMode.ForWrite), Vertex2d)

										'→∂∂∂∂→→→
										If AddStart And CtrCnt = 0 Then
											Vrt2d.Position = PckPnt
											Exit For
										End If
										'√∂∂∂∂→→→

										'→∂∂∂∂→→→
										If Not AddStart And CtrCnt = Idx - 1 Then
											Vrt2d.Position = PckPnt
											Exit For
										End If
										'√∂∂∂∂→→→

										CtrCnt += 1

									Next
									'√∂∂∂∂→→

								End If
								'√∂∂∂∂→

							'∫∫
							Case "Polyline3d"

								Dim Pline3d As Polyline3d = CType(DbsObj, Polyline3d)

								Dim AddStart As Boolean = False

								'→∂∂∂∂→
								If Pline3d.Closed = False Then

									If DistanceTo(PckPnt, Pline3d.StartPoint, False) < _
											DistanceTo(PckPnt, Pline3d.EndPoint, False) Then

										AddStart = True

									Else
										AddStart = False

									End If

									' Same two-pass count as the 2D case, applied to 3D vertices.
									Dim Idx As Integer = 0
									Dim VrtId As ObjectId

									'→∂∂∂∂→→
									For Each VrtId In Pline3d
										Idx += 1
									Next
									'√∂∂∂∂→→

									Dim CtrCnt As Integer = 0
									Dim Vrt3d As PolylineVertex3d

									'→∂∂∂∂→→
									For Each VrtId In Pline3d

										' The first vertex is moved when AddStart is set.
										' Otherwise the vertex where CtrCnt reaches Idx - 1 is
										' moved.
										Vrt3d = CType(LckTrans.GetObject(VrtId, OpenMode.ForWrite), PolylineVertex3d)

										'→∂∂∂∂→→→
										If AddStart And CtrCnt = 0 Then
											Vrt3d.Position = PckPnt
											Exit For
										End If
										'√∂∂∂∂→→→

										'→∂∂∂∂→→→
										If Not AddStart And CtrCnt = Idx - 1 Then
											Vrt3d.Position = PckPnt
											Exit For
										End If
										'√∂∂∂∂→→→

										CtrCnt += 1

									Next
									'√∂∂∂∂→→

								End If
								'√∂∂∂∂→

							'∫∫
							Case "Spline"

								Dim Splne As Spline = CType(DbsObj, Spline)

								'→∂∂∂∂→
								If Splne.Closed = False Then

									If DistanceTo(PckPnt, Splne.StartPoint, False) < _
											DistanceTo(PckPnt, Splne.EndPoint, False) Then

										' The first or last fit point is moved, or the control
										' point when the spline has no fit points.
										If Splne.NumFitPoints > 0 Then
											Splne.SetFitPointAt(0, PckPnt)
										Else
											Splne.SetControlPointAt(0, PckPnt)
										End If

									Else

										' Same rule for the far end: the last fit point, or the
										' last control point when there are no fit points.
										If Splne.NumFitPoints > 0 Then
											Splne.SetFitPointAt(Splne.NumFitPoints - 1, PckPnt)
										Else
											Splne.SetControlPointAt(Splne.NumControlPoints - 1, PckPnt)
										End If
									End If

								End If
								'√∂∂∂∂→

							Case Else

						End Select

						' The progress counter advances for every selected object, including ones
						' that were skipped.
						Call ProgressBump(ActEdt)

					Next
					'√∂∂∂∂

					Call ProgressStop(ActEdt)

					LckTrans.Commit()

				End Using
				'√∂∂∂

			End If
			'√∂∂

		End If
		'√∂

	End Sub

	'~~
	<CommandMethod("DS_XDataStrip")>
	Public Sub XDataStrip()

		Call SetCommandHelp(ActEdt, "")

		Call EchoString(ActEdt, "DS Select Objects to Remove Xdata ...", True)

		Dim Pr0 As PromptSelectionResult = ActEdt.GetSelection

		'→ε
		If Pr0.Status = PromptStatus.OK Then

			Using TmpTrans As Transaction = ActDbs.TransactionManager.StartTransaction

				'→ε∂
				For Each ObjId As ObjectId In Pr0.Value.GetObjectIds

					' Erased objects are not opened (second argument False).
					Dim DbsObj As Entity = CType(TmpTrans.GetObject(ObjId, OpenMode.ForWrite, False), Entity)

					'→ε∂∂
					If Not DbsObj.XData Is Nothing Then

						' Registered application names are gathered first, so the xdata is not
						' replaced while it is being enumerated.
						Dim AppList As New List(Of String)

						'→ε∂∂∂
						For Each TypVal As TypedValue In DbsObj.XData

							'→ε∂∂∂∂
							If TypVal.TypeCode = DxfCode.ExtendedDataRegAppName Then

								' Only the group code 1001 entries, which name each registered
								' application, are kept. Their data values are not.
								Call AppList.Add(TypVal.Value.ToString)

							End If
							'√ε∂∂∂∂

						Next
						'√ε∂∂∂

						'→ε∂∂∂
						For Each RegStr As String In AppList

							With DbsObj
								' Assigning a buffer that holds only an application name removes
								' that application's xdata from the entity. One assignment is made
								' per name, so all of them are cleared.
								.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, RegStr))
							End With

						Next
						'√ε∂∂∂

					End If
					'√ε∂∂

				Next
				'√ε∂

				TmpTrans.Commit()

			End Using

		End If
		'√ε

	End Sub

End Module
