' Helper routines for AutoCAD lightweight polylines: reading vertices and bulges, finding the
' vertex or curve parameter nearest a point, closing a polyline whose ends meet, and dropping
' collinear or closely spaced vertices. They also reorder the start vertex, reverse, and convert a
' 3D polyline to a flat one. The routines that remove or rewrite vertices need the polyline open
' for write; only Audit and SetOrigin request write access themselves. Reverse calls SetOrigin,
' which uses IndexOf to find the vertex nearest the old start. Point and angle math is handed to
' the SupGenMath, SupExtPoint3d and SupGenDouble helpers.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' Orders points by X, then by Y for equal X. Z is ignored, and coordinates are compared exactly
''' with no tolerance. Example: (1,5) against (1,3) fails both earlier tests and returns 1, so (1,3)
''' sorts first.
''' </summary>
Public Class Compare3dByXY
    Implements System.Collections.Generic.IComparer(Of Point3d)
    Public Function Compare(ByVal PntOne As Geometry.Point3d, ByVal PntTwo As Geometry.Point3d) As Integer Implements System.Collections.Generic.IComparer(Of Geometry.Point3d).Compare
        If PntOne.X.Equals(PntTwo.X) Then
            If PntOne.Y.Equals(PntTwo.Y) Then
                Return 0
            End If
        End If
        If PntOne.X.Equals(PntTwo.X) AndAlso PntOne.Y < PntTwo.Y Then
            Return -1
        End If
        If PntOne.X < PntTwo.X Then
            Return -1
        End If
        Return 1
    End Function
End Class
Public Module SupExtPolyline
    ''' <summary>
    ''' Turns an open polyline whose last vertex lies on its first (within 1e-8) into a closed one
    ''' by dropping the duplicate end vertex. A polyline that is already closed is left alone.
    ''' Vertex 0 is read, so the polyline must have at least one vertex.
    ''' </summary>
    Public Sub Audit(ByRef PlnObj As Polyline)
        If PlnObj.Closed = True Then Exit Sub
        Dim PntOne As Geometry.Point3d = PlnObj.GetPoint3dAt(0)
        Dim PntTwo As Geometry.Point3d = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
        If SupGenDouble.FuzzEqual(SupExtPoint3d.DistanceTo(PntOne, PntTwo, False), 0, 0.00000001) = True Then
            ' The polyline may arrive open for read, so write access is requested before the
            ' vertex is removed.
            PlnObj.UpgradeOpen()
            PlnObj.RemoveVertexAt(PlnObj.NumberOfVertices - 1)
            PlnObj.Closed = True
        End If
    End Sub
    ''' <summary>
    ''' Only vertex positions are passed on, so bulges have no effect on the winding result.
    ''' </summary>
    Public Function Clockwise(ByVal PlnObj As Polyline) As Boolean
        Dim PntLst As New List(Of Geometry.Point3d)
        For N As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3dAt(N))
        Next N
        Clockwise = SupExtPoint3d.Clockwise(PntLst)
    End Function
    ''' <summary>
    ''' Returns every vertex in order, not only the first and last.
    ''' </summary>
    Public Function EndPoints(ByVal PlnObj As Polyline) As List(Of Point3d)
        Dim PntLst As New List(Of Point3d)
        For N As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3dAt(N))
        Next N
        EndPoints = PntLst
    End Function
    ''' <summary>
    ''' Both output lists are replaced with new ones. Entry N of BulLst is the bulge stored at
    ''' vertex N, which describes the segment starting there, so the two lists stay index-aligned.
    ''' </summary>
    Public Sub GetData(ByVal PlnObj As Polyline, ByRef PntLst As List(Of Geometry.Point3d), ByRef BulLst As List(Of Double))
        PntLst = New List(Of Geometry.Point3d)
        BulLst = New List(Of Double)
        For N As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3dAt(N))
            BulLst.Add(PlnObj.GetBulgeAt(N))
        Next N
    End Sub
    ''' <summary>
    ''' Finds the vertex nearest ChkPnt, measured in the XY plane, and accepts only vertices within
    ''' TolVal. Returns -1 when none qualifies or the polyline has no vertices. With the default
    ''' tolerance the nearest vertex always wins.
    ''' </summary>
    Public Function IndexOf(ByVal PlnObj As Polyline, ByVal ChkPnt As Geometry.Point3d, Optional ByVal TolVal As Double = Double.MaxValue) As Integer
        IndexOf = -1
        Dim ChkPnt2D As Geometry.Point2d = SupExtPoint3d.To2D(ChkPnt)
        Dim MinDis As Double = Double.MaxValue
        Dim VerPnt As Geometry.Point2d
        Dim Distan As Double
        For N As Integer = 0 To PlnObj.NumberOfVertices - 1
            VerPnt = PlnObj.GetPoint2dAt(N)
            Distan = ChkPnt2D.GetDistanceTo(VerPnt)
            If (Distan <= TolVal) Then
                ' The strict comparison keeps the first of equally distant vertices. For distances
                ' 2, 1, 1 the result is index 1.
                If (Distan < MinDis) Then
                    IndexOf = N
                    MinDis = Distan
                End If
            End If
        Next N
    End Function
    ''' <summary>
    ''' Removes vertices whose angle between neighbours is within 0.01 of 180, so they lie on a
    ''' straight run; a polyline with any arc segment is skipped. Vertices 1 to count-2 are always
    ''' tested. Vertex 0 and the last vertex are tested only when the polyline is closed, using the
    ''' wrap-around neighbour. No write upgrade is made here.
    ''' </summary>
    Public Sub RemoveInline(ByVal PlnObj As Polyline)
        If PlnObj.HasBulges = True Then Exit Sub
        Dim PtPst As Geometry.Point3d
        Dim PtCur As Geometry.Point3d
        Dim PtNxt As Geometry.Point3d
        Dim DefPst As Double
        Dim DefCur As Double
        Dim DefNxt As Double
        Dim VerInd As New List(Of Integer)
        ' Here the apex passed to Angle3P is vertex 0, lying between the last vertex and vertex 1.
        If PlnObj.Closed = True Then
            PtCur = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
            PtPst = PlnObj.GetPoint3dAt(0)
            PtNxt = PlnObj.GetPoint3dAt(1)
            DefCur = SupGenMath.Angle3P(PtPst, PtCur, PtNxt, True)
            If SupGenDouble.FuzzEqual(DefCur, 180, 0.01) = True Then VerInd.Add(0)
        End If
        For VerCnt As Integer = 1 To PlnObj.NumberOfVertices - 2
            PtPst = PlnObj.GetPoint3dAt(VerCnt - 1)
            PtCur = PlnObj.GetPoint3dAt(VerCnt - 0)
            PtNxt = PlnObj.GetPoint3dAt(VerCnt + 1)
            DefCur = SupGenMath.Angle3P(PtCur, PtPst, PtNxt, True)
            If SupGenDouble.FuzzEqual(DefCur, 180, 0.01) = True Then VerInd.Add(VerCnt)
        Next VerCnt
        If PlnObj.Closed = True Then
            PtPst = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 2)
            PtCur = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
            PtNxt = PlnObj.GetPoint3dAt(0)
            DefCur = SupGenMath.Angle3P(PtCur, PtPst, PtNxt, True)
            If SupGenDouble.FuzzEqual(DefCur, 180, 0.01) = True Then VerInd.Add(PlnObj.NumberOfVertices - 1)
        End If
        ' Indices were collected in ascending order. Each removal shifts every later vertex down
        ' by one, so removing from the highest index down keeps the remaining indices valid.
        VerInd.Reverse()
        For Each SupVal As Integer In VerInd
            PlnObj.RemoveVertexAt(SupVal)
        Next SupVal
    End Sub
    ''' <summary>
    ''' The caller's reference is replaced by a reversed clone, and the original object is not
    ''' changed. For a closed polyline the old start point is then restored as vertex 0. Example:
    ''' A,B,C,D reverses to D,C,B,A, and resetting the origin to A gives A,D,C,B.
    ''' </summary>
    Public Sub Reverse(ByRef PlnObj As Polyline)
        ' The start point is captured before reversal, because ReverseCurve makes the old end the
        ' new start.
        Dim PntOrg As Geometry.Point3d = PlnObj.StartPoint
        ' From here on, the caller's variable refers to the clone. This method does not add the
        ' clone to a database.
        PlnObj = PlnObj.Clone
        PlnObj.ReverseCurve()
        ' An open polyline keeps the reversed order, since its start must be the old end.
        If PlnObj.Closed Then SetOrigin(PlnObj, PntOrg)
    End Sub
    ''' <summary>
    ''' Returns the parameter at the point on the polyline closest to ChkPnt when that point lies
    ''' within TolVal, otherwise -1. For a lightweight polyline the integer part names the segment
    ''' and the fraction the position along it, so 2.5 is midway from vertex 2 to vertex 3.
    ''' </summary>
    Public Function Segment(ByVal PlnObj As Polyline, ByVal ChkPnt As Geometry.Point3d, Optional ByVal TolVal As Double = 0.001) As Double
        Segment = -1
        Dim Boundary As Geometry.Extents3d = PlnObj.GeometricExtents
        ' Both corners of the extents are pushed out by 1.1 in X, Y and Z, giving a cheap
        ' rejection test before the closest-point search.
        Dim ExpVec As New Geometry.Vector3d(1.1, 1.1, 1.1)
        Boundary.ExpandBy(ExpVec)
        Boundary.ExpandBy(ExpVec.Negate())
        If SupExtExtents3d.Encloses(Boundary, ChkPnt, False) = False Then Exit Function
        Dim CurCrv As Curve = PlnObj
        Dim ClsPnt As Geometry.Point3d = CurCrv.GetClosestPointTo(ChkPnt, False)
        If SupExtPoint3d.DistanceTo(ClsPnt, ChkPnt, False) <= TolVal Then
            Segment = CurCrv.GetParameterAtPoint(ClsPnt)
        End If
    End Function
    ''' <summary>
    ''' Rotates the vertex order so the vertex nearest NewOrg becomes vertex 0, carrying its bulge
    ''' and both widths along. Example: with vertices A,B,C,D and C nearest, the new order is
    ''' C,D,A,B.
    ''' </summary>
    Public Sub SetOrigin(ByRef PlnObj As Polyline, ByVal NewOrg As Geometry.Point3d)
        Dim IndNew As Integer = IndexOf(PlnObj, NewOrg, Double.MaxValue)
        Dim OldPnt As New List(Of Geometry.Point2d)(PlnObj.NumberOfVertices)
        Dim OldBul As New List(Of Double)(PlnObj.NumberOfVertices)
        Dim StrLst As New List(Of Double)(PlnObj.NumberOfVertices)
        Dim EndLst As New List(Of Double)(PlnObj.NumberOfVertices)
        ' All data is copied out before any write, because writing in place would overwrite
        ' vertices not yet read.
        For N As Integer = IndNew To PlnObj.NumberOfVertices - 1
            OldPnt.Add(PlnObj.GetPoint2dAt(N))
            OldBul.Add(PlnObj.GetBulgeAt(N))
            StrLst.Add(PlnObj.GetStartWidthAt(N))
            EndLst.Add(PlnObj.GetEndWidthAt(N))
        Next N
        For N As Integer = 0 To IndNew - 1
            OldPnt.Add(PlnObj.GetPoint2dAt(N))
            OldBul.Add(PlnObj.GetBulgeAt(N))
            StrLst.Add(PlnObj.GetStartWidthAt(N))
            EndLst.Add(PlnObj.GetEndWidthAt(N))
        Next N
        If PlnObj.IsWriteEnabled = False Then PlnObj.UpgradeOpen()
        For N As Integer = 0 To PlnObj.NumberOfVertices - 1
            PlnObj.SetPointAt(N, OldPnt(N))
            PlnObj.SetBulgeAt(N, OldBul(N))
            PlnObj.SetStartWidthAt(N, StrLst(N))
            PlnObj.SetEndWidthAt(N, EndLst(N))
        Next N
    End Sub
    ''' <summary>
    ''' Thins a polyline vertex by vertex. Each outgoing segment is compared with the direction of
    ''' the last kept segment, starting from azimuth 0. A vertex is kept when its segment turns by
    ''' at least DefAng and is at least MinDis long, or turns less but is at least MaxDis long. All
    ''' other vertices are removed, highest index first.
    ''' </summary>
    Public Sub Weed(ByRef PlnObj As Polyline, ByVal DefAng As Double, ByVal MinDis As Double, ByVal MaxDis As Double)
        Dim RefAzm As Double = 0
        Dim KeepLst As New List(Of Integer)
        Dim NxtInd As Integer
        Dim CurPnt As Geometry.Point3d
        Dim NxtPnt As Geometry.Point3d
        Dim RefAng As Double
        Dim RefDis As Double
        For N As Integer = 0 To PlnObj.NumberOfVertices - 2
            NxtInd = CInt(IIf(N < PlnObj.NumberOfVertices, N + 1, 0))
            CurPnt = PlnObj.GetPoint3dAt(N)
            NxtPnt = PlnObj.GetPoint3dAt(NxtInd)
            RefAng = SupGenMath.Azimuth(CurPnt, NxtPnt)
            RefDis = SupGenMath.Distance(CurPnt, NxtPnt, False)
            ' The difference is folded into a 0 to 180 deviation. References 350 and 10 give 340,
            ' and Math.Min(340, 20) is 20.
            Dim DifAng As Double = Math.Abs(RefAng - RefAzm) Mod 360
            ' Example with DefAng 5, MinDis 1 and MaxDis 10: a 30-degree turn on a 2-unit segment
            ' is kept, and a 2-degree turn on a 4-unit segment is dropped.
            If Math.Min(DifAng, 360 - DifAng) >= DefAng Then
                If RefDis >= MinDis Then
                    KeepLst.Add(N)
                    RefAzm = RefAng
                End If
            Else
                If RefDis >= MaxDis Then
                    KeepLst.Add(N)
                    RefAzm = RefAng
                End If
            End If
        Next N
        ' The loop looks only at vertices that have an outgoing segment. An open polyline's final
        ' vertex is therefore added here explicitly; a closed polyline's final vertex is not.
        If PlnObj.Closed = False Then KeepLst.Add(PlnObj.NumberOfVertices - 1)
        Dim WedLst As New List(Of Integer)
        For N As Integer = 0 To PlnObj.NumberOfVertices - 1
            If KeepLst.Contains(N) = False Then WedLst.Add(N)
        Next N
        WedLst.Reverse()
        For Each VerInd As Integer In WedLst
            PlnObj.RemoveVertexAt(VerInd)
        Next VerInd
    End Sub
    ''' <summary>
    ''' Counts vertices by walking the vertex ObjectIds and opening each one for read.
    ''' ObjectId.GetObject needs an active transaction.
    ''' </summary>
    Public Function NumberOfVertices(ByVal PlnObj As Polyline3d) As Integer
        NumberOfVertices = 0
        Dim PlnVer As PolylineVertex3d
        Dim VerObj As ObjectId
        For Each VerObj In PlnObj
            PlnVer = VerObj.GetObject(OpenMode.ForRead)
            NumberOfVertices += 1
        Next VerObj
    End Function
    ''' <summary>
    ''' Builds a new lightweight polyline that is not in any database and carries the source's
    ''' entity properties. Each vertex is flattened to XY, all bulges and widths are set to 0, and
    ''' the closed flag is copied.
    ''' </summary>
    Public Function ToPolyline(ByVal PlnObj As Polyline3d) As Polyline
        ToPolyline = New Polyline
        ToPolyline.SetPropertiesFrom(PlnObj)
        If PlnObj.Database IsNot Nothing Then
            Dim CurInd As Integer = 0
            Dim CurVer As PolylineVertex3d
            Dim VerObj As ObjectId
            ' A database-resident 3D polyline exposes its vertices as ObjectIds, which are opened
            ' one by one.
            For Each VerObj In PlnObj
                CurVer = VerObj.GetObject(OpenMode.ForRead)
                ToPolyline.AddVertexAt(CurInd, SupExtPoint3d.To2D(CurVer.Position), 0, 0, 0)
                CurInd += 1
            Next VerObj
            ToPolyline.Closed = PlnObj.Closed
        Else
            ' Without a database the vertices cannot be opened. Instead, points are sampled at
            ' whole parameters 0, 1, 2 up to EndParam and passed through SupExtPoint3d.Closed with
            ' a 1e-8 tolerance before they are added.
            Dim PntLst As New List(Of Geometry.Point3d)
            For LngVal As Double = 0 To PlnObj.EndParam
                PntLst.Add(PlnObj.GetPointAtParameter(LngVal))
            Next LngVal
            PntLst = SupExtPoint3d.Closed(PntLst, False, 0.00000001)
            For N As Integer = 0 To (PntLst.Count - 1)
                ToPolyline.AddVertexAt(N, SupExtPoint3d.To2D(PntLst.Item(N)), 0, 0, 0)
            Next N
            ToPolyline.Closed = PlnObj.Closed
        End If
    End Function
    ''' <summary>
    ''' Returns the point where a line through the first point, perpendicular to the first segment,
    ''' meets a line through the last point, perpendicular to the last segment. With two or fewer
    ''' points, or when no ray pair intersects, the default Point3d is returned. PrcDat itself is
    ''' not changed here.
    ''' </summary>
    Public Function PolyBldgClose(ByRef PrcDat As List(Of Geometry.Point3d)) As Geometry.Point3d
        PolyBldgClose = Nothing
        Dim RsdPnt As New Geometry.Point3d
        If PrcDat.Count <= 2 Then Return RsdPnt
        Dim FirBas As Geometry.Point3d = PrcDat.Item(0)
        Dim SecBas As Geometry.Point3d = PrcDat.Item(1)
        Dim FirTop As Geometry.Point3d = PrcDat.Item(PrcDat.Count - 1)
        Dim SecTop As Geometry.Point3d = PrcDat.Item(PrcDat.Count - 2)
        Dim RefAzmBas As Double = SupGenMath.Azimuth(FirBas, SecBas)
        Dim RefAzmTop As Double = SupGenMath.Azimuth(FirTop, SecTop)
        Dim RefDisft As Double = SupGenMath.Distance(FirBas, FirTop, False) * 100
        ' Perpendicular rays are built on both sides of each end. Each is 100 times the gap
        ' between the first and last points, far longer than the span they must cross.
        Dim EndBasO As Geometry.Point3d = SupGenMath.PntPolar(FirBas, RefAzmBas + 90, RefDisft, Double.MinValue)
        Dim EndBasI As Geometry.Point3d = SupGenMath.PntPolar(FirBas, RefAzmBas + 270, RefDisft, Double.MinValue)
        Dim EndTopO As Geometry.Point3d = SupGenMath.PntPolar(FirTop, RefAzmTop + 90, RefDisft, Double.MinValue)
        Dim EndTopI As Geometry.Point3d = SupGenMath.PntPolar(FirTop, RefAzmTop + 270, RefDisft, Double.MinValue)
        ' Four side pairings are tried in order: base +90 with top +90, base +270 with top +90,
        ' base +90 with top +270, then both +270. The first call returning 1 leaves its
        ' intersection in RsdPnt.
        If SupGenMath.PntIntDirDir(FirBas, EndBasO, FirTop, EndTopO, RsdPnt) <> 1 Then
            If SupGenMath.PntIntDirDir(FirBas, EndBasI, FirTop, EndTopO, RsdPnt) <> 1 Then
                If SupGenMath.PntIntDirDir(FirBas, EndBasO, FirTop, EndTopI, RsdPnt) <> 1 Then
                    If SupGenMath.PntIntDirDir(FirBas, EndBasI, FirTop, EndTopI, RsdPnt) <> 1 Then
                        Exit Function
                    End If
                End If
            End If
        End If
        Dim RefAng As Double = SupGenMath.Azimuth(FirTop, FirBas)
        Dim RefDis As Double = SupGenMath.Distance(FirTop, FirBas, False)
        Dim PrsAng As Double = SupGenMath.Azimuth(FirTop, RsdPnt)
        Dim PrsDis As Double = SupGenMath.Distance(FirTop, RsdPnt, False)
        ' CInt rounds the absolute azimuth difference, so 1.4 becomes 1 and is ignored, while 1.6
        ' becomes 2. Only in that case, and only for flat input, is the result's elevation set
        ' from the first point's Z.
        Dim DelAng As Integer = CInt(Math.Abs(RefAng - PrsAng))
        If DelAng > 1 Then
            If SupExtPoint3d.IsFlat(PrcDat, -1) Then
                SupExtPoint3d.SetElevAbsolute(RsdPnt, PrcDat.Item(0).Z)
            End If
        End If
        Return RsdPnt
    End Function
End Module
