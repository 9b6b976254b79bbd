' Extension routines for AutoCAD polylines: reading vertices and bulges, finding the nearest
' vertex or the curve parameter under a point, closing, reversing, re-starting and thinning vertex
' lists, and converting 3D polylines to flat lightweight ones. Routines that delete vertices
' collect the indices first and then delete from the highest index down, so earlier deletions
' never shift indices still pending. Reverse and SetOrigin work as a pair: Reverse reverses a
' clone, then SetOrigin rotates the vertex order back to the old start. RemoveInline and Weed
' expect a polyline they can already write to, while Audit and SetOrigin upgrade it themselves.
Option Strict Off

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Reflection

Public Module SupExtPolyline
    ''' <summary>
    ''' An open polyline whose last vertex lies within 1e-8 of its first becomes a closed one: the
    ''' duplicate end vertex is dropped and the closing segment takes its place. Closed polylines
    ''' are left unchanged.
    ''' </summary>
    Public Sub Audit(ByRef PlnObj As Polyline)
        If PlnObj.Closed Then

        Else
            Dim StrPnt As Point3d = PlnObj.GetPoint3DAt(0)
            Dim EndPnt As Point3d = PlnObj.GetPoint3DAt(PlnObj.NumberOfVertices - 1)
            If FuzzEqual(SupExtPoint3d.DistanceTo(StrPnt, EndPnt, False), 0, 0.00000001) Then
                PlnObj.UpgradeOpen()
                PlnObj.RemoveVertexAt(PlnObj.NumberOfVertices - 1)
                PlnObj.Closed = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only vertex positions are passed on, so arc bulges have no effect on the winding result.
    ''' </summary>
    Public Function Clockwise(ByVal PlnObj As Polyline) As Boolean
        Dim PntLst As List(Of Point3d) = New List(Of Point3d)

        For Idx As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3DAt(Idx))
        Next

        Return SupExtPoint3d.Clockwise(PntLst)

    End Function
    ''' <summary>
    ''' Returns every vertex position in order, not just the two ends.
    ''' </summary>
    Public Function EndPoints(ByVal PlnObj As Polyline) As List(Of Point3d)
        Dim RetVal As List(Of Point3d) = New List(Of Point3d)

        For Idx As Integer = 0 To PlnObj.NumberOfVertices - 1
            RetVal.Add(PlnObj.GetPoint3DAt(Idx))
        Next

        Return RetVal

    End Function

    ''' <summary>
    ''' Both lists are replaced with new instances and stay parallel by index. The bulge at index i
    ''' belongs to the segment that starts at vertex i.
    ''' </summary>
    Public Sub GetData(ByVal PlnObj As Polyline, ByRef PntLst As List(Of Point3d), ByRef BulLst As List(Of Double))

        PntLst = New List(Of Point3d)
        BulLst = New List(Of Double)

        For Idx As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3dAt(Idx))
            BulLst.Add(PlnObj.GetBulgeAt(Idx))
        Next

    End Sub

    ''' <summary>
    ''' Returns the index of the vertex nearest to ChkPnt, measured in XY only, or -1 if no vertex
    ''' lies within TolVal. Example: vertices (0,0) and (10,0), ChkPnt (9,1), TolVal 2: vertex 1 is
    ''' about 1.41 away, so 1 is returned.
    ''' </summary>
    Public Function IndexOf(ByVal PlnObj As Polyline, ByVal ChkPnt As Point3d, Optional TolVal As Double = Double.MaxValue) As Integer
        IndexOf = -1
        Dim CrrPnt As Point2d = SupExtPoint3d.To2D(ChkPnt)
        Dim CrrDis As Double = Double.MaxValue
        For Idx As Integer = 0 To PlnObj.NumberOfVertices - 1
            Dim ChkDis As Double = CrrPnt.GetDistanceTo(PlnObj.GetPoint2dAt(Idx))
            If ChkDis <= TolVal Then
                ' The strict comparison keeps the first of several equally near vertices.
                If ChkDis < CrrDis Then
                    IndexOf = Idx
                    CrrDis = ChkDis
                End If
            End If
        Next

    End Function
    ''' <summary>
    ''' Removes vertices where the line runs straight through, meaning the angle at the vertex
    ''' between its neighbours is within 0.01 of 180. Polylines with any arc segment are skipped.
    ''' Each test uses the original neighbours, so a run of collinear vertices is removed in one
    ''' call.
    ''' </summary>
    Public Sub RemoveInline(ByVal PlnObj As Polyline)
        If PlnObj.HasBulges Then

        Else

            Dim RmvLst As List(Of Integer) = New List(Of Integer)
            Dim ChkPt1 As Point3d
            Dim ChkPt2 As Point3d
            Dim ChkPt3 As Point3d

            ' On a closed polyline, vertex 0 and the last vertex have neighbours across the
            ' closing segment, so they are tested outside the loop.
            If PlnObj.Closed Then
                ChkPt1 = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
                ChkPt2 = PlnObj.GetPoint3dAt(0)
                ChkPt3 = PlnObj.GetPoint3dAt(1)
                If FuzzEqual(SupGenMath.Angle3P(ChkPt2, ChkPt1, ChkPt3, True), 180, 0.01) Then
                    RmvLst.Add(0)
                End If
            End If

            For Idx As Integer = 1 To PlnObj.NumberOfVertices - 2
                ChkPt1 = PlnObj.GetPoint3DAt(Idx - 1)
                ChkPt2 = PlnObj.GetPoint3DAt(Idx - 0)
                ChkPt3 = PlnObj.GetPoint3DAt(Idx + 1)
                If FuzzEqual(SupGenMath.Angle3P(ChkPt2, ChkPt1, ChkPt3, True), 180, 0.01) Then
                    RmvLst.Add(Idx)
                End If
            Next

            If PlnObj.Closed Then
                ChkPt1 = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 2)
                ChkPt2 = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
                ChkPt3 = PlnObj.GetPoint3dAt(0)
                If FuzzEqual(SupGenMath.Angle3P(ChkPt2, ChkPt1, ChkPt3, True), 180, 0.01) Then
                    RmvLst.Add(PlnObj.NumberOfVertices - 1)
                End If
            End If

            ' Indices were collected in ascending order, so reversing the list makes the deletions
            ' run from the highest index down.
            RmvLst.Reverse()
            For Each VtxNum As Integer In RmvLst
                PlnObj.RemoveVertexAt(VtxNum)
            Next

        End If

    End Sub

    ''' <summary>
    ''' The caller's reference is replaced by a clone, which is not in the database. The reversed
    ''' copy of a closed polyline is then rotated so it starts at the original start point again.
    ''' </summary>
    Public Sub Reverse(ByRef PlnObj As Polyline)
        ' Captured before the reversal, because afterwards StartPoint is the former end point.
        Dim StrPnt As Point3d = PlnObj.StartPoint
        PlnObj = DirectCast(PlnObj.Clone, Polyline)
        PlnObj.ReverseCurve()
        If PlnObj.Closed Then SetOrigin(PlnObj, StrPnt)
    End Sub

    ''' <summary>
    ''' Returns the curve parameter of the closest point on the polyline when that point is within
    ''' TolVal, and -1 otherwise. The integer part is the segment index, so 2.5 means halfway from
    ''' vertex 2 to vertex 3.
    ''' </summary>
    Public Function Segment(ByVal PlnObj As Polyline, ByVal ChkPnt As Point3d, Optional TolVal As Double = 0.001) As Double
        Segment = -1
        Dim SrchExt As Extents3d = PlnObj.GeometricExtents
        ' The enlarged extents give a quick rejection test before the closest-point search.
        SrchExt.ExpandBy(New Vector3d(1.1, 1.1, 1.1))
        If SupExtExtents3d.Encloses(SrchExt, ChkPnt, False) Then
            Dim AcvCur As Curve = PlnObj
            Dim CrsPnt As Point3d = AcvCur.GetClosestPointTo(ChkPnt, False)
            If SupExtPoint3d.DistanceTo(CrsPnt, ChkPnt, False) <= TolVal Then
                Segment = AcvCur.GetParameterAtPoint(CrsPnt)
                Return Segment
            End If
        End If
    End Function

    ''' <summary>
    ''' Rotates the vertex sequence so the vertex nearest NewOrg becomes vertex 0, carrying bulges
    ''' and both widths along, and rewrites the vertices in place. Example: with four vertices and
    ''' the nearest at index 2, the new order is 2, 3, 0, 1. The shape is kept only when the
    ''' polyline is closed.
    ''' </summary>
    Public Sub SetOrigin(ByRef PlnObj As Polyline, ByVal NewOrg As Point3d)
        Dim CrnNdx As Integer = IndexOf(PlnObj, NewOrg)

        Dim PntLst As List(Of Point2d) = New List(Of Point2d)(PlnObj.NumberOfVertices)
        Dim BulLst As List(Of Double) = New List(Of Double)(PlnObj.NumberOfVertices)
        Dim WidStrLst As List(Of Double) = New List(Of Double)(PlnObj.NumberOfVertices)
        Dim WidEndLst As List(Of Double) = New List(Of Double)(PlnObj.NumberOfVertices)
        ' Points are read and written as 2D, so the polyline's elevation is not touched.
        For Idx = CrnNdx To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint2DAt(Idx))
            BulLst.Add(PlnObj.GetBulgeAt(Idx))
            WidStrLst.Add(PlnObj.GetStartWidthAt(Idx))
            WidEndLst.Add(PlnObj.GetEndWidthAt(Idx))
        Next

        For Idx = 0 To CrnNdx - 1
            PntLst.Add(PlnObj.GetPoint2dAt(Idx))
            BulLst.Add(PlnObj.GetBulgeAt(Idx))
            WidStrLst.Add(PlnObj.GetStartWidthAt(Idx))
            WidEndLst.Add(PlnObj.GetEndWidthAt(Idx))
        Next

        If PlnObj.IsWriteEnabled Then

        Else
            PlnObj.UpgradeOpen()
        End If

        For Idx = 0 To PlnObj.NumberOfVertices - 1
            PlnObj.SetPointAt(Idx, PntLst.Item(Idx))
            PlnObj.SetBulgeAt(Idx, BulLst.Item(Idx))
            PlnObj.SetStartWidthAt(Idx, WidStrLst.Item(Idx))
            PlnObj.SetEndWidthAt(Idx, WidEndLst.Item(Idx))
        Next

    End Sub

    ''' <summary>
    ''' Thins the vertices by keeping the start vertex of a segment only when the segment turns
    ''' enough from the last kept segment, or is long enough. A turn of at least DefAng needs a
    ''' length of at least MinDis, and a straighter segment needs at least MaxDis. The last vertex
    ''' is always kept. The comparison azimuth starts at 0, and azimuths are treated as degrees.
    ''' </summary>
    Public Sub Weed(ByRef PlnObj As Polyline, ByVal DefAng As Double, ByVal MinDis As Double, ByVal MaxDis As Double)
        Dim AziOne As Double = 0
        Dim KepVexLst As List(Of Integer) = New List(Of Integer)
        Dim NxtIdx As Integer

        For Idx As Integer = 0 To PlnObj.NumberOfVertices - 2

            ' Idx never goes past NumberOfVertices - 2, so NxtIdx is always Idx + 1 and the
            ' closing segment is never examined.
            NxtIdx = IIf(Idx < PlnObj.NumberOfVertices, Idx + 1, 0)

            Dim PntOne As Point3d = PlnObj.GetPoint3dAt(Idx)
            Dim PntTwo As Point3d = PlnObj.GetPoint3dAt(NxtIdx)
            Dim AziTwo As Double = SupGenMath.Azimuth(PntOne, PntTwo)
            ' Lengths are measured between original neighbours, not from the last kept vertex.
            Dim SegLen As Double = SupGenMath.Distance(PntOne, PntTwo, False)

            ' Folding into 0 to 180 treats differences of 350 and 10 alike. Example: previous kept
            ' azimuth 90, current 95, DefAng 10, MaxDis 50, length 5: the turn of 5 and the length
            ' of 5 are both too small, so the vertex is dropped.
            Dim TrnAng As Double = Math.Abs(AziTwo - AziOne) Mod 360
            If Math.Min(TrnAng, 360 - TrnAng) >= DefAng Then
                If SegLen >= MinDis Then
                    KepVexLst.Add(Idx)
                    AziOne = AziTwo
                End If
            Else
                If SegLen >= MaxDis Then
                    KepVexLst.Add(Idx)
                    AziOne = AziTwo
                End If
            End If

        Next
        KepVexLst.Add(PlnObj.NumberOfVertices - 1)

        Dim DlVexLst As List(Of Integer) = New List(Of Integer)
        For Idx As Integer = 0 To PlnObj.NumberOfVertices - 1
            If KepVexLst.Contains(Idx) Then

            Else
                DlVexLst.Add(Idx)
            End If
        Next

        DlVexLst.Reverse()
        For Each VtxNdx As Integer In DlVexLst
            PlnObj.RemoveVertexAt(VtxNdx)
        Next

    End Sub

    ''' <summary>
    ''' Counts vertices by walking the vertex ObjectIds and opening each one for read, so a
    ''' transaction must be active.
    ''' </summary>
    Public Function NumberOfVertices(ByVal PlnObj As Polyline3d) As Integer
        Dim RetVal As Integer = 0
        For Each ObjID As ObjectId In PlnObj
            Dim VexObj As PolylineVertex3d = ObjID.GetObject(OpenMode.ForRead)
            RetVal += 1
        Next
        Return RetVal
    End Function
    ''' <summary>
    ''' Builds a new lightweight polyline with the same properties and closed flag, with vertex
    ''' positions projected to XY and no bulges or widths.
    ''' </summary>
    Public Function ToPolyline(ByVal PlnObj As Polyline3d) As Polyline
        ToPolyline = New Polyline()
        ToPolyline.SetPropertiesFrom(PlnObj)
        ' When the source is not in a database, positions are sampled at each whole parameter up
        ' to EndParam. For a closed source the last sample repeats the start, and the list then
        ' passes through SupExtPoint3d.Closed.
        If PlnObj.Database Is Nothing Then

            Dim PntLst As List(Of Point3d) = New List(Of Point3d)
            For Param As Double = 0 To PlnObj.EndParam
                PntLst.Add(PlnObj.GetPointAtParameter(Param))
            Next

            PntLst = SupExtPoint3d.Closed(PntLst, False, 0.00000001)
            For Param As Integer = 0 To PntLst.Count - 1
                ToPolyline.AddVertexAt(Param, SupExtPoint3d.To2D(PntLst(Param)), 0, 0, 0)
            Next

            ToPolyline.Closed = PlnObj.Closed


        Else

            Dim VtxNum = 0
            For Each ObjId As ObjectId In PlnObj
                Dim Vex As PolylineVertex3d = ObjId.GetObject(OpenMode.ForRead)
                ToPolyline.AddVertexAt(VtxNum, SupExtPoint3d.To2D(Vex.Position), 0, 0, 0)
                VtxNum += 1
            Next

            ToPolyline.Closed = PlnObj.Closed

        End If

    End Function

    ''' <summary>
    ''' Finds the point where lines through the first and last points, perpendicular to the first
    ''' and last segments, meet. This gives a right-angle corner for closing an outline. The default
    ''' origin point is returned when there are fewer than three points or no pairing meets.
    ''' </summary>
    Public Function PolyBldgClose(ByRef PrcDat As List(Of Point3d)) As Point3d
        PolyBldgClose = New Point3d
        Dim Result As Point3d = New Point3d
        If PrcDat.Count > 2 Then
            Dim StrPnt As Point3d = PrcDat(0)
            Dim StrSpn As Point3d = PrcDat(1)
            Dim EndPnt As Point3d = PrcDat(PrcDat.Count - 1)
            Dim EndSpn As Point3d = PrcDat(PrcDat.Count - 2)
            Dim StrAzi As Double = SupGenMath.Azimuth(StrPnt, StrSpn)
            Dim EndAzi As Double = SupGenMath.Azimuth(EndPnt, EndSpn)
            ' Each perpendicular reaches 100 times the end gap on both sides of its point, so a
            ' gap of 5 gives arms of 500.
            Dim Lng As Double = SupGenMath.Distance(StrPnt, EndPnt, False) * 100
            Dim StrPn1 As Point3d = SupGenMath.PntPolar(StrPnt, StrAzi + 90, Lng, Double.MinValue)
            Dim StrPn2 As Point3d = SupGenMath.PntPolar(StrPnt, StrAzi + 270, Lng, Double.MinValue)
            Dim EndPn1 As Point3d = SupGenMath.PntPolar(EndPnt, EndAzi + 90, Lng, Double.MinValue)
            Dim EndPn2 As Point3d = SupGenMath.PntPolar(EndPnt, EndAzi + 270, Lng, Double.MinValue)

            ' The leading False lets each alternative sit on its own line. Evaluation stops at the
            ' first pairing that PntIntDirDir reports as 1, leaving that intersection in Result.
            If False _
            OrElse SupGenMath.PntIntDirDir(StrPnt, StrPn1, EndPnt, EndPn1, Result) = 1 _
            OrElse SupGenMath.PntIntDirDir(StrPnt, StrPn2, EndPnt, EndPn1, Result) = 1 _
            OrElse SupGenMath.PntIntDirDir(StrPnt, StrPn1, EndPnt, EndPn2, Result) = 1 _
            OrElse SupGenMath.PntIntDirDir(StrPnt, StrPn2, EndPnt, EndPn2, Result) = 1 _
            Then
                Dim ChkAzi As Double = SupGenMath.Azimuth(EndPnt, StrPnt)
                Dim ChkDis As Double = SupGenMath.Distance(EndPnt, StrPnt, False)
                Dim RstAzi As Double = SupGenMath.Azimuth(EndPnt, Result)
                Dim RstDis As Double = SupGenMath.Distance(EndPnt, Result, False)
                ' Rounding the azimuth difference with CInt treats differences below 1.5 as the
                ' same direction. Only an off-direction Result on a flat point list gets the first
                ' point's Z applied.
                If CInt(Math.Abs(ChkAzi - RstAzi)) > 1 Then
                    If SupExtPoint3d.IsFlat(PrcDat, -1) Then
                        SupExtPoint3d.SetElevAbsolute(Result, PrcDat(0).Z)
                    Else

                    End If
                End If
            Else
                Exit Function
            End If

        End If
        PolyBldgClose = Result
    End Function

End Module
