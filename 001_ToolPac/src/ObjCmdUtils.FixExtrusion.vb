' Normalises the extrusion direction of selected planar objects to world Z (0,0,1). Each entity
' whose normal is not exactly world Z is reset in place when IsInverted reports its normal.
' Otherwise, arcs, circles, lines and polylines are rebuilt from their world points. A point list
' filled in the type branches drives a shared replacement step: a flat list becomes a lightweight
' polyline, any other becomes a 3D polyline. Each replacement swaps IDs with the original and the
' original is erased, all inside one transaction.
Option Compare Text
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.LayerManager
Imports Teigha.GraphicsInterface

Imports System.Runtime.InteropServices.Marshal

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput


Partial Public Module ObjCmdUtils

    Public Sub FixExtrusion()
        ' tol counts only 3D polyline replacements, while obj_num counts every entity whose normal
        ' was not world Z, whether or not it ended up changed.
        Dim tol As Integer
        SetCommandHelp(ActEdt, "")
        EchoString(ActEdt, "DS> Warning: Converts Non-Ortho Objects to 3dPolylines !!!", True)
        Dim fltr As SelectionFilter
        Dim tvs As New List(Of TypedValue)
        With tvs
            ' POLYLINE selects old-style polylines, but only the Polyline2d branch handles them;
            ' any other kind passes through the loop untouched.
            .Add(New TypedValue(DxfCode.Start, "ARC,CIRCLE,INSERT,LINE,LWPOLYLINE,POINT,POLYLINE,SOLID,TEXT"))
        End With
        fltr = New SelectionFilter(tvs.ToArray)
        Dim obj_num As Integer
        Dim pso As PromptSelectionResult = ActEdt.GetSelection(fltr)
        If pso.Status = PromptStatus.OK Then
            ' One transaction covers every entity, so no edit is kept unless the loop finishes and
            ' Commit runs.
            Using trx As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ids() As ObjectId = pso.Value.GetObjectIds
                For Each id As ObjectId In ids
                    Dim ent As Entity = trx.GetObject(id, OpenMode.ForRead, False)
                    Dim isClosed As Boolean = False
                    ' va collects bulges only in the Polyline2d branch; a non-empty pts list is
                    ' what triggers replacement after the branches.
                    Dim va As New List(Of Double)
                    Dim pts As New List(Of Point3d)
                    If TypeOf ent Is Arc Then
                        Dim obj1 As Arc = ent
                        ' The comparison is exact, so a normal such as (0,0,0.9999999) also counts
                        ' as off-axis and is processed.
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            obj1.UpgradeOpen()
                            ' The angles are recomputed from the points captured before the normal
                            ' changed, with start and end swapped. Seen from the opposite normal,
                            ' the counterclockwise sweep runs from the old end point to the old
                            ' start point.
                            If IsInverted(obj1.Normal) Then
                                Dim pc As Point3d = obj1.Center
                                Dim ps As Point3d = obj1.StartPoint
                                Dim pe As Point3d = obj1.EndPoint
                                obj1.Normal = New Vector3d(0, 0, 1)
                                obj1.StartAngle = pc.To2D.GetVectorTo(pe.To2D).Angle
                                obj1.EndAngle = pc.To2D.GetVectorTo(ps.To2D).Angle
                            Else
                                ' Any other tilted arc cannot keep its shape in the XY plane, so
                                ' it is sampled into world points and replaced.
                                Dim crs As New CircularArc3d(obj1.StartPoint, obj1.MidPoint, obj1.EndPoint)
                                ' The Points call gets one thousandth of the radius, e.g. 0.05 for
                                ' radius 50; the exact end points are then added at both ends of
                                ' the list.
                                pts = crs.Points(obj1.Radius * 0.001)
                                pts.Insert(0, obj1.StartPoint)
                                pts.Add(obj1.EndPoint)
                            End If
                            obj_num += 1
                        End If
                    ElseIf TypeOf ent Is BlockReference Then
                        Dim obj1 As BlockReference = ent
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            obj1.UpgradeOpen()
                            If IsInverted(obj1.Normal) Then
                                Dim pt As Point3d = obj1.Position
                                Dim rt As Double = obj1.Rotation
                                Dim sf As Scale3d = obj1.ScaleFactors
                                obj1.Normal = New Vector3d(0, 0, 1)
                                obj1.Position = pt
                                ' Negating Y and Z scale together with rotation π − rt keeps the
                                ' block's world appearance; e.g. a rotation of π/6 becomes 5π/6.
                                obj1.ScaleFactors = New Scale3d(sf.X, -sf.Y, -sf.Z)
                                obj1.Rotation = Math.PI - rt
                            End If
                            obj_num += 1
                        End If
                    ElseIf TypeOf ent Is Circle Then
                        Dim obj1 As Circle = ent
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            obj1.UpgradeOpen()
                            ' A non-inverted circle is sampled for replacement. The normal is
                            ' still set to Z below, because the original is erased later anyway.
                            If IsInverted(obj1.Normal) = False Then
                                Dim crs As New CircularArc3d(obj1.Center, obj1.Normal, obj1.Radius)
                                pts = crs.Points(obj1.Radius * 0.001)
                            End If
                            obj1.Normal = New Vector3d(0, 0, 1)
                            obj_num += 1
                        End If
                    ElseIf TypeOf ent Is Line Then
                        Dim obj1 As Line = ent
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            obj1.UpgradeOpen()
                            ' For an inverted line, reassigning the captured end points after the
                            ' normal change keeps them at their world positions; otherwise the
                            ' line becomes a two-point replacement.
                            If IsInverted(obj1.Normal) Then
                                Dim ps As Point3d = obj1.StartPoint
                                Dim pe As Point3d = obj1.EndPoint
                                obj1.Normal = New Vector3d(0, 0, 1)
                                obj1.StartPoint = ps
                                obj1.EndPoint = pe
                            Else
                                pts.Insert(0, obj1.StartPoint)
                                pts.Add(obj1.EndPoint)
                            End If
                            obj1.Normal = New Vector3d(0, 0, 1)
                            obj_num += 1
                        End If
                    ElseIf TypeOf ent Is DBPoint Then
                        Dim obj1 As DBPoint = ent
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            obj1.UpgradeOpen()
                            If IsInverted(obj1.Normal) Then
                                Dim pt As Point3d = obj1.Position
                                obj1.Normal = New Vector3d(0, 0, 1)
                                obj1.Position = pt
                            End If
                            obj_num += 1
                        End If
                    ElseIf TypeOf ent Is Polyline Then
                        Dim obj1 As Polyline = ent
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            obj1.UpgradeOpen()
                            ' World vertices and bulges are captured before the normal changes,
                            ' because afterwards GetPoint3dAt would report positions in the new
                            ' plane.
                            Dim vs As New List(Of Vertex3d)
                            For i As Integer = 0 To obj1.NumberOfVertices - 1
                                vs.Add(New Vertex3d(obj1.GetPoint3dAt(i), obj1.GetBulgeAt(i)))
                            Next
                            Dim bpts As List(Of Point3d) = Nothing
                            ' Points(-1) is also taken before the normal change, so the arc
                            ' segments are sampled at their original world placement.
                            If obj1.HasBulges Then bpts = obj1.Points(-1)
                            obj1.Normal = New Vector3d(0, 0, 1)
                            For i As Integer = 0 To obj1.NumberOfVertices - 1
                                ' With a Z normal, the X and Y of each captured world point can be
                                ' written directly as the 2D vertex.
                                obj1.SetPointAt(i, vs(i).Point.To2D)
                                obj1.SetBulgeAt(i, vs(i).Bulge)
                            Next
                            ' If every vertex passes IsFlat with argument 2, the polyline stays
                            ' and only its elevation is set, rounded to two places. Otherwise it
                            ' is replaced, using the bulge-sampled points when arcs exist.
                            If SupExtPoint3d.IsFlat(Vertex3dList.Points(vs), 2) Then
                                obj1.Elevation = RoundTo(vs(0).Point.Z, 2)
                            Else
                                If obj1.HasBulges Then
                                    pts = bpts
                                Else
                                    pts = Vertex3dList.Points(vs)
                                End If
                                isClosed = obj1.Closed
                            End If
                            obj_num += 1
                        End If
                    ElseIf TypeOf ent Is Polyline2d Then
                        Dim obj1 As Polyline2d = ent
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            ' This branch never opens the entity for write; it only reads
                            ' erased-checked vertices, whose bulges and positions feed the
                            ' replacement.
                            For Each vx As ObjectId In obj1
                                If Not vx.IsErased Then
                                    Dim v1 As Vertex2d = vx.GetObject(OpenMode.ForRead)
                                    va.Add(v1.Bulge)
                                    pts.Add(v1.Position)
                                End If
                            Next
                            isClosed = obj1.Closed
                            obj_num += 1
                        End If
                    ElseIf TypeOf ent Is Solid Then
                        Dim obj1 As Solid = ent
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            obj1.UpgradeOpen()
                            If IsInverted(obj1.Normal) Then
                                Dim pts1 As New List(Of Point3d)
                                ' A solid's four corners are captured and rewritten after the
                                ' normal flips, keeping their world positions.
                                For i As Integer = 0 To 3
                                    pts1.Add(obj1.GetPointAt(CShort(i)))
                                Next
                                obj1.Normal = New Vector3d(0, 0, 1)
                                For i As Integer = 0 To 3
                                    obj1.SetPointAt(CShort(i), pts1(i))
                                Next
                            End If
                            obj_num += 1
                        End If

                    ElseIf TypeOf ent Is DBText Then
                        Dim obj1 As DBText = ent
                        If Not obj1.Normal.Equals(New Vector3d(0, 0, 1)) Then
                            obj1.UpgradeOpen()
                            If IsInverted(obj1.Normal) Then
                                ' Both insertion and alignment points are reassigned so justified
                                ' text keeps its world location.
                                Dim pt As Point3d = obj1.Position
                                Dim pa As Point3d = obj1.AlignmentPoint
                                obj1.Normal = New Vector3d(0, 0, 1)
                                obj1.Position = pt
                                obj1.AlignmentPoint = pa
                            End If
                            obj_num += 1
                        End If
                    End If

                    If pts.Count > 0 Then
                        Dim idb As ObjectId = ent.BlockId
                        ' The replacement goes into the same block table record that owns the
                        ' original, opened for write.
                        Dim btr As BlockTableRecord = idb.GetObject(OpenMode.ForWrite)
                        If SupExtPoint3d.IsFlat(pts, 2) Then
                            ' Flattening to the first point's Z, rounded to two places, gives the
                            ' lightweight polyline one common elevation.
                            SupExtPoint3d.Flatten(pts, RoundTo(pts(0).Z, 2))
                            Dim pl As Polyline = AddLwPolyline(btr, pts, va)
                            pl.SetPropertiesFrom(ent)
                            pl.Closed = isClosed
                            ' SwapIdWith gives the new polyline the original's ObjectId, so
                            ' references to the old ID keep pointing at the visible object; the
                            ' old entity is erased below.
                            pl.SwapIdWith(ent.ObjectId, True, True)
                        Else
                            ' Non-flat points become a simple 3D polyline, which must be appended
                            ' and registered with the transaction before its ID can be swapped.
                            Dim p3 As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(pts), isClosed)
                            p3.SetPropertiesFrom(ent)
                            btr.AppendEntity(p3)
                            trx.AddNewlyCreatedDBObject(p3, True)
                            p3.SwapIdWith(ent.ObjectId, True, True)
                            tol += 1
                        End If
                        ' The Polyline2d branch opened its entity only for read, so erasing it
                        ' requires upgrading it here first.
                        If Not ent.IsWriteEnabled Then ent.UpgradeOpen()
                        ent.Erase()
                    End If
                Next
                trx.Commit()
            End Using
            ' The totals are echoed only when a selection was made; a cancelled selection skips
            ' all processing silently.
            EchoString(ActEdt, "DS> Total of (" & obj_num & ") Objects Processed, (" & tol & ") Objects Converted to 3dPolylines.", True)
        End If
    End Sub

End Module
