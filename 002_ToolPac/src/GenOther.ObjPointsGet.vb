' Turns one drawing entity, opened read-only in the caller's transaction, into an ordered
' collection of 3D points that traces its shape or marks its insertion point. The branch is chosen
' by the exact runtime type name, so any type without a matching case gives back an empty
' collection. For arcs, circles, ellipses and splines, TarSeg picks the mode: negative returns
' only a center or the fit points, zero uses a built-in step, and positive is the step as a
' distance along the curve. Closed outlines get their first point added again at the end.
Option Strict Off
Option Explicit On


Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Utility
 
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Teigha.BoundaryRepresentation
  

Imports Bricscad.Windows
Imports Teigha.Windows

Imports Bricscad.EditorInput
Imports Teigha.EditorInput

Imports Bricscad.ApplicationServices
Imports Teigha.ApplicationServices
 
Partial Public Module GenOther

    Public Function ObjPointsGetX(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal ObjOid As ObjectId, Optional TarSeg As Double = 0) As Point3dCollection
        ObjPointsGetX = New Point3dCollection
        ' The last argument opens the entity even on a locked layer; the cast throws if the object
        ' is not an Entity.
        Dim EntObj As Entity = CType(TrnAct.GetObject(ObjOid, OpenMode.ForRead, False, True), Entity)

        ' Matching is on the type name alone, so derived classes with other names fall through to
        ' no case.
        Select Case EntObj.GetType().Name

            Case "Arc"
                Dim Arc As Arc = CType(EntObj, Arc)
                Dim ChdGrdTop As Double
                Dim AngSegMax As Double
                Dim AngStp As Double
                If TarSeg < 0 Then
                    ObjPointsGetX.Add(Arc.Center)
                Else
                    ' ChdGrdTop is the arc length; AngSegMax scales with length over radius, e.g.
                    ' radius 10 and length 15.708 give 15.708*0.05/10*0.05 = 0.003927, so the
                    ' ArcCosine argument is 0.9996.
                    ChdGrdTop = Arc.GetDistanceAtParameter(Arc.EndParam)
                    AngSegMax = ChdGrdTop * 0.05 / Arc.Radius * 0.05
                    AngStp = Arc.Radius * 2 * ArcCosine((Arc.Radius - AngSegMax) / Arc.Radius)
                    ' A positive TarSeg replaces the computed step and is measured in drawing
                    ' units along the arc.
                    If TarSeg > 0 Then
                        AngStp = TarSeg
                    End If
                    ' Start and end are added outside the loop so both ends are present even when
                    ' the step does not divide the length.
                    ObjPointsGetX.Add(Arc.StartPoint)
                    For ChdGrd As Double = AngStp To ChdGrdTop Step AngStp
                        ObjPointsGetX.Add(Arc.GetPointAtDist(ChdGrd))
                    Next
                    ObjPointsGetX.Add(Arc.EndPoint)
                End If

            Case "BlockReference"
                Dim Blk As BlockReference = CType(EntObj, BlockReference)
                ObjPointsGetX.Add(Blk.Position)

            Case "Circle"
                Dim Cir As Circle = CType(EntObj, Circle)
                Dim ChdGrdTop As Double
                Dim AngSegMax As Double
                Dim AngStp As Double
                If TarSeg < 0 Then
                    ObjPointsGetX.Add(Cir.Center)
                Else
                    ChdGrdTop = Cir.GetDistanceAtParameter(Cir.EndParam)
                    AngSegMax = ChdGrdTop * 0.05 / Cir.Radius * 0.05
                    AngStp = Cir.Radius * 2 * ArcCosine((Cir.Radius - AngSegMax) / Cir.Radius)
                    If TarSeg > 0 Then
                        AngStp = TarSeg
                    End If
                    ' The loop starts at distance zero, so the first point is the circle's start
                    ' point, which is repeated below to close the ring.
                    For ChdGrd As Double = 0 To ChdGrdTop Step AngStp
                        ObjPointsGetX.Add(Cir.GetPointAtDist(ChdGrd))
                    Next
                    ObjPointsGetX.Add(ObjPointsGetX(0))
                End If

            Case "Ellipse"
                Dim Ell As Ellipse = CType(EntObj, Ellipse)
                Dim ChdGrdTop As Double
                Dim AngStp As Double
                If TarSeg < 0 Then
                    ObjPointsGetX.Add(Ell.Center)
                Else
                    ChdGrdTop = Ell.GetDistanceAtParameter(Ell.EndParam)
                    ' Without TarSeg the ellipse length is split into 50 equal steps.
                    AngStp = ChdGrdTop / 50
                    If TarSeg > 0 Then
                        AngStp = TarSeg
                    End If
                    For ChdGrd As Double = 0 To ChdGrdTop Step AngStp
                        ObjPointsGetX.Add(Ell.GetPointAtDist(ChdGrd))
                    Next
                End If

            Case "Face"
                Dim Fac As Teigha.DatabaseServices.Face = CType(EntObj, Teigha.DatabaseServices.Face)
                ' All four stored corners are taken, and the first is repeated to close the face.
                For SupX As Integer = 0 To 3
                    ObjPointsGetX.Add(Fac.GetVertexAt(CShort(SupX)))
                Next
                ObjPointsGetX.Add(ObjPointsGetX(0))

            Case "Mline"
                Dim Mln As Mline = CType(EntObj, Mline)
                ' Mline vertices are added in stored order with no closing point.
                For VerCnt As Integer = 0 To Mln.NumberOfVertices - 1
                    ObjPointsGetX.Add(Mln.VertexAt(VerCnt))
                Next

            Case "MText"
                Dim MTx As MText = CType(EntObj, MText)
                ObjPointsGetX.Add(MTx.Location)

            Case "Line"
                Dim Lin As Line = CType(EntObj, Line)
                ObjPointsGetX.Add(Lin.StartPoint)
                ObjPointsGetX.Add(Lin.EndPoint)

            Case "DBPoint"
                Dim Pnt As DBPoint = CType(EntObj, DBPoint)
                ObjPointsGetX.Add(Pnt.Position)

            Case "Polyline"
                Dim Pls As Polyline = CType(EntObj, Polyline)
                For Vertex As Integer = 0 To Pls.NumberOfVertices - 1
                    ObjPointsGetX.Add(Pls.GetPoint3dAt(Vertex))
                    ' Extra points are inserted only on bulged segments when TarSeg is positive;
                    ' the last vertex is skipped because it has no following vertex to measure to.
                    If Pls.GetBulgeAt(Vertex) <> 0 AndAlso TarSeg > 0 AndAlso Vertex < Pls.NumberOfVertices - 1 Then
                        Dim Dst1 As Double = Pls.GetDistAtPoint(Pls.GetPoint3dAt(Vertex))
                        Dim Dst2 As Double = Pls.GetDistAtPoint(Pls.GetPoint3dAt(Vertex + 1))
                        ' Example: vertex distances 10 and 14 with TarSeg 1 insert points at 11,
                        ' 12 and 13, so none fall on the vertices themselves.
                        For ChdGrd As Double = Dst1 + TarSeg To Dst2 - TarSeg Step TarSeg
                            ObjPointsGetX.Add(Pls.GetPointAtDist(ChdGrd))
                        Next
                    End If
                Next
                If Pls.Closed = True Then
                    ObjPointsGetX.Add(ObjPointsGetX(0))
                End If

            Case "Polyline2d"
                Dim Pl2 As Polyline2d = CType(EntObj, Polyline2d)
                ' Enumerating the polyline yields vertex ObjectIds, and each one is opened in the
                ' same transaction.
                For Each ObjCid As ObjectId In Pl2
                    Dim Vrt As Vertex2d = CType(TrnAct.GetObject(ObjCid, OpenMode.ForRead), Vertex2d)
                    ObjPointsGetX.Add(New Point3d(Vrt.Position.X, Vrt.Position.Y, Vrt.Position.Z))
                Next
                If Pl2.Closed = True Then
                    ObjPointsGetX.Add(ObjPointsGetX(0))
                End If

            Case "Polyline3d"
                Dim Pl3 As Polyline3d = CType(EntObj, Polyline3d)
                For Each ObjCid As ObjectId In Pl3
                    Dim Vrt As PolylineVertex3d = CType(TrnAct.GetObject(ObjCid, OpenMode.ForRead), PolylineVertex3d)
                    ObjPointsGetX.Add(New Point3d(Vrt.Position.X, Vrt.Position.Y, Vrt.Position.Z))
                Next
                If Pl3.Closed = True Then
                    ObjPointsGetX.Add(ObjPointsGetX(0))
                End If

            Case "RasterImage"
                Dim Ras As RasterImage = CType(EntObj, RasterImage)
                Dim RasVrt As Point3dCollection = Ras.GetVertices
                ' Only the first four boundary vertices returned by the image are used.
                For RasCnt As Integer = 0 To 3
                    ObjPointsGetX.Add(RasVrt.Item(RasCnt))
                Next

            Case "Solid"
                Dim Sld As Solid = CType(EntObj, Solid)
                ' The order 0, 1, 3, 2 walks the solid's corners around its perimeter instead of
                ' in stored order, and corner 0 closes the loop.
                ObjPointsGetX.Add(Sld.GetPointAt(0))
                ObjPointsGetX.Add(Sld.GetPointAt(1))
                ObjPointsGetX.Add(Sld.GetPointAt(3))
                ObjPointsGetX.Add(Sld.GetPointAt(2))
                ObjPointsGetX.Add(Sld.GetPointAt(0))

            Case "Spline"
                Dim Spl As Spline = CType(EntObj, Spline)
                Dim ChdGrdTop As Double
                Dim AngStp As Double
                If TarSeg < 0 Then
                    ' A negative TarSeg on a spline without fit data leaves the collection empty.
                    If Spl.HasFitData = True Then
                        For ChdCnt As Integer = 0 To Spl.NumFitPoints - 1
                            ObjPointsGetX.Add(Spl.GetFitPointAt(ChdCnt))
                        Next
                    End If
                Else
                    ChdGrdTop = Spl.GetDistanceAtParameter(Spl.EndParam)
                    ' Without TarSeg the spline length is split into 100 equal steps.
                    AngStp = ChdGrdTop / 100
                    If TarSeg > 0 Then
                        AngStp = TarSeg
                    End If
                    For ChdGrd As Double = 0 To ChdGrdTop Step AngStp
                        Dim PktPnt As Point3d = Spl.GetPointAtDist(ChdGrd)
                        ObjPointsGetX.Add(New Point3d(PktPnt.X, PktPnt.Y, PktPnt.Z))
                    Next
                End If
                ' The count check keeps the index 0 lookup from failing when no points were added.
                If Spl.Closed = True AndAlso ObjPointsGetX.Count > 0 Then
                    ObjPointsGetX.Add(ObjPointsGetX(0))
                End If

            Case "DBText"
                Dim TxD As DBText = CType(EntObj, DBText)
                ' Text gives only its position.
                ObjPointsGetX.Add(TxD.Position)
        End Select

    End Function

End Module
