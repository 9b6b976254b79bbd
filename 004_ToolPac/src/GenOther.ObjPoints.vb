' Turns one drawing entity into an ordered list of 3D points, looked up by ObjectId inside the
' caller's open transaction. A branch is chosen by the exact runtime type name of the entity, and
' any other type gives back an empty collection. For curved shapes, TarSeg sets the spacing along
' the length. A negative TarSeg asks for a single representative point (the center) or, for
' splines, the fit points. Zero picks a default spacing worked out from the entity's own size.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module GenOther

    '''<summary>Στα σημεία της πολυγωνικής γραμμής δίνει σημεία κατά μήκος, μία τιμή ορίζει ότι κάθε τόσα μέτρα τοποθετείται σημείο </summary>
    '''<param name="TarSeg">Τα μέτρα</param>
    Public Function ObjPointsGetX(DatBas As Database, TrnAct As Transaction, ObjOid As ObjectId, Optional TarSeg As Double = 0) As Point3dCollection
        Dim RetPoi As New Point3dCollection
        ' Opens read-only, skips erased objects and still opens entities on locked layers.
        ' Matching is on GetType().Name, so a subclass with a different name is not matched.
        Dim ObjEnt As Entity = DirectCast(TrnAct.GetObject(ObjOid, OpenMode.ForRead, False, True), Entity)

        Select Case ObjEnt.GetType().Name
            Case "Arc"
                Dim ArcAct As Arc = ObjEnt
                If TarSeg < 0 Then
                    RetPoi.Add(ArcAct.Center)
                    Exit Select
                End If

                ' The length comes from the distance at EndParam. The step below is then used as a
                ' distance along the arc, not as an angle.
                Dim ArlLen As Double = ArcAct.GetDistanceAtParameter(ArcAct.EndParam)
                ' Works out to length × 0.0025 / radius. For example, radius 10 and length 10 give
                ' 0.0025, so the cosine argument below is (10 − 0.0025) / 10 = 0.99975.
                Dim ErrRaa As Double = ArlLen * 0.05 / ArcAct.Radius * 0.05

                Dim AngDeg As Double = ArcAct.Radius * 2 * SupGenMath.ArcCosine(((ArcAct.Radius - ErrRaa) / ArcAct.Radius))

                If TarSeg > 0 Then AngDeg = TarSeg

                RetPoi.Add(ArcAct.StartPoint)
                ' Walking starts one step past the start, because StartPoint is already added.
                ' EndPoint is added after the loop because the last step rarely lands on the end.
                For AlpEmf = AngDeg To ArlLen Step AngDeg
                    RetPoi.Add(ArcAct.GetPointAtDist(AlpEmf))
                Next AlpEmf
                RetPoi.Add(ArcAct.EndPoint)
            Case "BlockReference"
                Dim ObjBrf As BlockReference = ObjEnt
                RetPoi.Add(ObjBrf.Position)
            Case "Circle"
                Dim ObjCrc As Circle = ObjEnt

                If TarSeg < 0 Then
                    RetPoi.Add(ObjCrc.Center)
                    Exit Select
                End If

                ' On a circle EndParam spans the full turn, so this is the circumference. The walk
                ' starts at distance 0, which is why no separate start point is added.
                Dim ArlLen As Double = ObjCrc.GetDistanceAtParameter(ObjCrc.EndParam)
                Dim ErrRaa As Double = ArlLen * 0.05 / ObjCrc.Radius * 0.05
                Dim AngDeg As Double = ObjCrc.Radius * 2 * SupGenMath.ArcCosine(((ObjCrc.Radius - ErrRaa) / ObjCrc.Radius))

                If TarSeg > 0 Then AngDeg = TarSeg

                For AlpEmf As Double = 0 To ArlLen Step AngDeg
                    RetPoi.Add(ObjCrc.GetPointAtDist(AlpEmf))
                Next AlpEmf
                ' Repeats the first point so the ring is closed.
                RetPoi.Add(RetPoi(0))
            Case "Ellipse"
                Dim ObjElp As Ellipse = ObjEnt

                If TarSeg < 0 Then
                    RetPoi.Add(ObjElp.Center)
                    Exit Select
                End If

                Dim ArlLen As Double = ObjElp.GetDistanceAtParameter(ObjElp.EndParam)
                ' The default gives about 51 points. For example, a length of 100 gives a step of
                ' 2, so distances run 0, 2, … 100. No closing point is appended for ellipses.
                Dim AngDeg As Double = ArlLen / 50

                If TarSeg > 0 Then AngDeg = TarSeg

                For AlpEmf As Double = 0 To ArlLen Step AngDeg
                    RetPoi.Add(ObjElp.GetPointAtDist(AlpEmf))
                Next AlpEmf
            Case "Face"
                Dim ObjFac As Face = ObjEnt
                For Syn = 0 To 3
                    RetPoi.Add(ObjFac.GetVertexAt(Syn))
                Next Syn
                ' Repeats the first corner so the four-sided face forms a closed loop.
                RetPoi.Add(RetPoi(0))

            Case "Mline"
                Dim ObjMln As Mline = ObjEnt

                ' Only the stored vertices are returned, with no closing point.
                For Syn = 0 To ObjMln.NumberOfVertices - 1
                    RetPoi.Add(ObjMln.VertexAt(Syn))
                Next Syn
            Case "MText"
                Dim ObjMtx As MText = ObjEnt
                RetPoi.Add(ObjMtx.Location)
            Case "Line"
                Dim LinAct As Line = ObjEnt
                RetPoi.Add(LinAct.StartPoint)
                RetPoi.Add(LinAct.EndPoint)
            Case "DBPoint"
                Dim ObjPnt As DBPoint = ObjEnt
                RetPoi.Add(ObjPnt.Position)
            Case "Polyline"
                Dim PlnAct As Polyline = ObjEnt

                For Syn = 0 To PlnAct.NumberOfVertices - 1
                    RetPoi.Add(PlnAct.GetPoint3dAt(Syn))

                    ' Only arc segments (nonzero bulge) get extra points, and only when a positive
                    ' spacing is given. The last vertex is excluded because it has no following
                    ' segment here.
                    If PlnAct.GetBulgeAt(Syn) <> 0 AndAlso TarSeg > 0 AndAlso Syn < PlnAct.NumberOfVertices - 1 Then

                        Dim LenStr As Double = PlnAct.GetDistAtPoint(PlnAct.GetPoint3dAt(Syn))
                        Dim LenEnd As Double = PlnAct.GetDistAtPoint(PlnAct.GetPoint3dAt(Syn + 1))
                        Dim ActLen As Double
                        ' Stays TarSeg clear of both ends of the segment. For example, start 0,
                        ' end 10 and TarSeg 3 add points at 3 and 6, while 9 passes 7 and is
                        ' skipped.
                        For ActLen = LenStr + TarSeg To LenEnd - TarSeg Step TarSeg

                            RetPoi.Add(PlnAct.GetPointAtDist(ActLen))
                        Next ActLen
                    End If
                Next Syn
                If PlnAct.Closed Then RetPoi.Add(RetPoi(0))

            Case "Polyline2d"
                Dim PlnAct As Polyline2d = ObjEnt
                For Each PlnVe As ObjectId In PlnAct
                    ' Each vertex is a separate object that has to be opened through the same
                    ' transaction.
                    Dim VerAct As Vertex2d = TrnAct.GetObject(PlnVe, OpenMode.ForRead)
                    RetPoi.Add(New Point3d(VerAct.Position.X, VerAct.Position.Y, VerAct.Position.Z))
                Next
                If PlnAct.Closed Then RetPoi.Add(RetPoi(0))

            Case "Polyline3d"
                Dim PlnAct As Polyline3d = ObjEnt
                For Each PlnVe As ObjectId In PlnAct
                    Dim VerAct As PolylineVertex3d = TrnAct.GetObject(PlnVe, OpenMode.ForRead)
                    RetPoi.Add(New Point3d(VerAct.Position.X, VerAct.Position.Y, VerAct.Position.Z))
                Next
                If PlnAct.Closed Then RetPoi.Add(RetPoi(0))

            Case "RasterImage"
                Dim ObjRst As RasterImage = ObjEnt
                Dim ColVtx As Point3dCollection = ObjRst.GetVertices()

                For Syn = 0 To 3
                    RetPoi.Add(ColVtx(Syn))
                Next Syn

            Case "Solid"
                Dim ObjSol As Solid = ObjEnt
                ' The visiting order is 0, 1, 3, 2, 0. Solid stores its third and fourth corners
                ' crosswise, so swapping them traces the outline as a closed loop.
                RetPoi.Add(ObjSol.GetPointAt(0))
                RetPoi.Add(ObjSol.GetPointAt(1))
                RetPoi.Add(ObjSol.GetPointAt(3))
                RetPoi.Add(ObjSol.GetPointAt(2))
                RetPoi.Add(ObjSol.GetPointAt(0))
            Case "Spline"
                Dim ObjSpl As Spline = ObjEnt

                If TarSeg < 0 Then
                    ' A spline without fit data returns no points on this path.
                    If ObjSpl.HasFitData Then
                        For Syn = 0 To ObjSpl.NumFitPoints - 1
                            RetPoi.Add(ObjSpl.GetFitPointAt(Syn))
                        Next Syn
                    End If
                Else
                    Dim ArlLen As Double = ObjSpl.GetDistanceAtParameter(ObjSpl.EndParam)
                    ' The default step is length / 100, so about 101 sampled points.
                    Dim AngDeg As Double = ArlLen / 100

                    If TarSeg > 0 Then AngDeg = TarSeg

                    For AlpEmf As Double = 0 To ArlLen Step AngDeg
                        Dim CurPnt As Point3d = ObjSpl.GetPointAtDist(AlpEmf)
                        RetPoi.Add(New Point3d(CurPnt.X, CurPnt.Y, CurPnt.Z))
                    Next AlpEmf
                End If

                ' The Count check guards the case where the fit-point path added nothing.
                If ObjSpl.Closed AndAlso RetPoi.Count > 0 Then RetPoi.Add(RetPoi(0))

            Case "DBText"
                Dim ObjTxt As DBText = ObjEnt
                ' Only the insertion position is returned, not an alignment point.
                RetPoi.Add(ObjTxt.Position)
        End Select
        Return RetPoi
    End Function

End Module
