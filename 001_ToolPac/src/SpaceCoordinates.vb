' Helpers for BricsCAD polylines: a point comparer that orders by X and then Y, and a module that
' reads, reorders, simplifies and converts lightweight and 3D polylines. Most methods read
' vertices by index and either pass the positions to SupExtPoint3d or SupGenMath routines or edit
' the polyline in place. RemoveInline and Weed first collect the indices to delete and then remove
' them from the highest down, and both need the polyline already open for write. Reverse depends
' on SetOrigin, which uses IndexOf to choose the new first vertex. Calls that open objects through
' ObjectId.GetObject need an active transaction.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
''' <summary>
''' Orders points by X, then by Y, using exact equality with no tolerance and ignoring Z, so (1,2,5)
''' and (1,2,9) compare equal, (1,2) sorts before (1,3), and (1,9) sorts before (2,0).
''' </summary>
Public Class Compare3dByXY
    Implements IComparer(Of Point3d)
    Public Function Compare(ByVal PntOne As Point3d, ByVal PntTwo As Point3d) As Integer _
        Implements IComparer(Of Point3d).Compare

        If PntOne.X.Equals(PntTwo.X) Then
            If PntOne.Y.Equals(PntTwo.Y) Then
                Return 0
            End If
        End If

        If PntOne.X.Equals(PntTwo.X) AndAlso PntOne.Y < (PntTwo.Y) Then
            Return -1
        End If

        If PntOne.X < PntTwo.X Then
            Return -1
        End If

        ' Reached when X is larger, or when X is equal and Y is larger.
        Return 1
    End Function
End Class

Public Module SupExtPolyline

    ''' <summary>
    ''' An open polyline whose last vertex lies on its first, within 1e-8, loses that duplicate
    ''' vertex and is marked closed instead, so the outline keeps its shape without a zero-length
    ''' closing segment.
    ''' </summary>
    Public Sub Audit(ByRef PlnObj As Polyline)
        Dim P1, P2 As Point3d
        If Not PlnObj.Closed Then
            P1 = PlnObj.GetPoint3dAt(0)
            P2 = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
            If SupGenDouble.FuzzEqual(SupExtPoint3d.DistanceTo(P1, P2, False), 0, 0.00000001) Then
                PlnObj.UpgradeOpen()
                PlnObj.RemoveVertexAt(PlnObj.NumberOfVertices - 1)
                PlnObj.Closed = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only vertex positions are passed on and bulges are ignored, so arc segments are judged by
    ''' their chords.
    ''' </summary>
    Public Function Clockwise(ByVal PlnObj As Polyline) As Boolean
        Dim PntCol As New List(Of Point3d)
        For I As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntCol.Add(PlnObj.GetPoint3dAt(I))
        Next
        Return SupExtPoint3d.Clockwise(PntCol)
    End Function

    Public Function EndPoints(ByVal PlnObj As Polyline) As List(Of Point3d)
        Dim PntLst As New List(Of Point3d)
        For I As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3dAt(I))
        Next
        Return PntLst
    End Function

    ''' <summary>
    ''' Both lists are replaced with new ones, and bulge i belongs to the segment that starts at
    ''' vertex i.
    ''' </summary>
    Public Sub GetData(ByVal PlnObj As Polyline, ByRef PntLst As List(Of Point3d), ByRef BulLst As List(Of Double))
        PntLst = New List(Of Point3d)
        BulLst = New List(Of Double)
        For I As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3dAt(I))
            BulLst.Add(PlnObj.GetBulgeAt(I))
        Next
    End Sub

    ''' <summary>
    ''' Returns the vertex nearest ChkPnt in XY, or -1 if none is within TolVal. The default
    ''' tolerance accepts any vertex, and on a tie the lower index wins because of the strict
    ''' comparison. For example, with vertices (0,0), (10,0), (10,10) and ChkPnt (9,1), the
    ''' distances are about 9.06, 1.41 and 9.06, so the result is 1; with TolVal 1 it is -1.
    ''' </summary>
    Public Function IndexOf(ByVal PlnObj As Polyline, ByVal ChkPnt As Point3d, Optional ByVal TolVal As Double = Double.MaxValue) As Integer
        Dim IdxVal As Integer
        Dim Pnt1 As Point2d
        Dim Pnt2 As Point2d
        Dim Dis As Double
        Dim DisMin As Double

        IdxVal = -1
        Pnt1 = SupExtPoint3d.To2D(ChkPnt)
        DisMin = Double.MaxValue
        For I As Integer = 0 To PlnObj.NumberOfVertices - 1
            Pnt2 = PlnObj.GetPoint2dAt(I)
            Dis = Pnt1.GetDistanceTo(Pnt2)
            If Dis <= TolVal Then
                If Dis < DisMin Then
                    IdxVal = I
                    DisMin = Dis
                End If
            End If
        Next
        Return IdxVal
    End Function

    ''' <summary>
    ''' Drops vertices where the path runs straight on, meaning the angle Angle3P gives at the
    ''' vertex is within 0.01 of 180. Polylines with any bulge are left as they are.
    ''' </summary>
    Public Sub RemoveInline(ByVal PlnObj As Polyline)
        Dim SegLst As List(Of Integer)
        Dim P1, P2 As Point3d
        Dim Ang As Double
        Dim P0 As Point3d
        If Not PlnObj.HasBulges Then

            SegLst = New List(Of Integer)
            ' On a closed polyline the first vertex has the last vertex as its neighbour, so it is
            ' tested separately from the inner loop.
            If PlnObj.Closed Then
                P1 = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
                P0 = PlnObj.GetPoint3dAt(0)
                P2 = PlnObj.GetPoint3dAt(1)
                Ang = SupGenMath.Angle3P(P0, P1, P2, True)
                If SupGenDouble.FuzzEqual(Ang, 180, 0.01) Then
                    SegLst.Add(0)
                End If
            End If

            For IVal As Integer = 1 To PlnObj.NumberOfVertices - 2
                P1 = PlnObj.GetPoint3dAt(IVal - 1)
                P0 = PlnObj.GetPoint3dAt(IVal)
                P2 = PlnObj.GetPoint3dAt(IVal + 1)
                Ang = SupGenMath.Angle3P(P0, P1, P2, True)
                If SupGenDouble.FuzzEqual(Ang, 180, 0.01) Then
                    SegLst.Add(IVal)
                End If
            Next

            ' Likewise the last vertex of a closed polyline wraps round to vertex 0.
            If PlnObj.Closed Then
                P1 = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 2)
                P0 = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
                P2 = PlnObj.GetPoint3dAt(0)
                Ang = SupGenMath.Angle3P(P0, P1, P2, True)
                If SupGenDouble.FuzzEqual(Ang, 180, 0.01) Then
                    SegLst.Add(PlnObj.NumberOfVertices - 1)
                End If
            End If

            ' All angles are measured before anything is removed, and removal then runs from the
            ' highest index down so lower indices stay valid. For example, [0,2,4] is removed as
            ' 4, 2, 0. No UpgradeOpen is done here.
            SegLst.Reverse()
            For Each SegNum As Integer In SegLst
                PlnObj.RemoveVertexAt(SegNum)
            Next

        End If
    End Sub

    ''' <summary>
    ''' The caller's variable is replaced by a reversed clone, and the passed object is left as it
    ''' was. A closed clone is then rotated so it starts at the vertex nearest the old start point.
    ''' </summary>
    Public Sub Reverse(ByRef PlnObj As Polyline)
        Dim CrnSta As Point3d

        ' Taken before the clone is reversed, because after ReverseCurve the start point is the
        ' old end point.
        CrnSta = PlnObj.StartPoint
        PlnObj = PlnObj.Clone
        PlnObj.ReverseCurve()
        If PlnObj.Closed Then SetOrigin(PlnObj, CrnSta)
    End Sub

    ''' <summary>
    ''' Returns the curve parameter of the point on the polyline nearest ChkPnt, or -1 when it is
    ''' farther than TolVal. On a polyline the integer part is the segment index, so (10,4) on
    ''' (0,0)-(10,0)-(10,10) gives 1.4.
    ''' </summary>
    Public Function Segment(ByVal PlnObj As Polyline, ByVal ChkPnt As Point3d,
                                   Optional ByVal TolVal As Double = 0.001) As Double
        Dim Ext As Extents3d
        Dim CrvObj As Curve
        Dim CrnPnt As Point3d
        Dim RtnVal As Double
        Dim CrnExp As Vector3d

        RtnVal = -1
        Ext = PlnObj.GeometricExtents
        ' The extents grow by 1.1 on every side before the cheap box test. Points beyond that
        ' margin return -1 even when TolVal is larger.
        CrnExp = New Vector3d(1.1, 1.1, 1.1)
        Ext.ExpandBy(CrnExp)
        Ext.ExpandBy(CrnExp.Negate())

        If SupExtExtents3d.Encloses(Ext, ChkPnt, False) Then
            CrvObj = PlnObj
            CrnPnt = CrvObj.GetClosestPointTo(ChkPnt, False)
            If SupExtPoint3d.DistanceTo(CrnPnt, ChkPnt, False) <= TolVal Then
                RtnVal = CrvObj.GetParameterAtPoint(CrnPnt)
            End If
        End If
        Return RtnVal
    End Function

    ''' <summary>
    ''' Rotates the vertex order so that the vertex nearest NewOrg becomes vertex 0. With 5 vertices
    ''' and that vertex at index 2, the new order is 2,3,4,0,1. Each bulge and width moves with its
    ''' vertex, so every segment keeps its shape, but the outline as a whole is kept only when the
    ''' polyline is closed.
    ''' </summary>
    Public Sub SetOrigin(ByRef PlnObj As Polyline, ByVal NewOrg As Point3d)
        Dim NwSta As Integer
        Dim PntCol As List(Of Point2d)
        Dim BulCol As List(Of Double)
        Dim StrWid As List(Of Double)
        Dim EndWid As List(Of Double)

        NwSta = IndexOf(PlnObj, NewOrg)
        PntCol = New List(Of Point2d)(PlnObj.NumberOfVertices)
        BulCol = New List(Of Double)(PlnObj.NumberOfVertices)
        StrWid = New List(Of Double)(PlnObj.NumberOfVertices)
        EndWid = New List(Of Double)(PlnObj.NumberOfVertices)

        ' Everything is copied out before any write, because writing in place would overwrite
        ' values that have not been read yet.
        For I As Integer = NwSta To PlnObj.NumberOfVertices - 1
            PntCol.Add(PlnObj.GetPoint2dAt(I))
            BulCol.Add(PlnObj.GetBulgeAt(I))
            StrWid.Add(PlnObj.GetStartWidthAt(I))
            EndWid.Add(PlnObj.GetEndWidthAt(I))
        Next

        For I As Integer = 0 To NwSta - 1
            PntCol.Add(PlnObj.GetPoint2dAt(I))
            BulCol.Add(PlnObj.GetBulgeAt(I))
            StrWid.Add(PlnObj.GetStartWidthAt(I))
            EndWid.Add(PlnObj.GetEndWidthAt(I))
        Next

        If Not PlnObj.IsWriteEnabled Then PlnObj.UpgradeOpen()
        For I As Integer = 0 To PlnObj.NumberOfVertices - 1
            PlnObj.SetPointAt(I, PntCol(I))
            PlnObj.SetBulgeAt(I, BulCol(I))
            PlnObj.SetStartWidthAt(I, StrWid(I))
            PlnObj.SetEndWidthAt(I, EndWid(I))
        Next
    End Sub

    Public Sub Weed(ByRef PlnObj As Polyline, ByVal DefAng As Double, ByVal MinDis As Double, ByVal MaxDis As Double)
        Dim VrtIdx As List(Of Integer)
        Dim VrtPrv As List(Of Integer)
        Dim AngPrv As Double
        Dim IdxPnt As Integer
        Dim P0, P1 As Point3d
        Dim AngVal As Double
        Dim DisVal As Double

        AngPrv = 0
        VrtPrv = New List(Of Integer)
        For I As Integer = 0 To PlnObj.NumberOfVertices - 2
            IdxPnt = CInt(IIf(I < PlnObj.NumberOfVertices, I + 1, 0))
            P0 = PlnObj.GetPoint3dAt(I)
            P1 = PlnObj.GetPoint3dAt(IdxPnt)
            AngVal = SupGenMath.Azimuth(P0, P1)
            DisVal = SupGenMath.Distance(P0, P1, False)
            If Math.Min(Math.Abs(AngVal - AngPrv), 360 - Math.Abs(AngVal - AngPrv)) >= DefAng Then
                If DisVal >= MinDis Then
                    VrtPrv.Add(I)
                    AngPrv = AngVal
                End If
            Else
                If DisVal >= MaxDis Then
                    VrtPrv.Add(I)
                    AngPrv = AngVal
                End If
            End If
        Next
        ' The last vertex is always kept. Removal then runs from the highest index down, and no
        ' UpgradeOpen is done here.
        VrtPrv.Add(PlnObj.NumberOfVertices - 1)
        VrtIdx = New List(Of Integer)
        For I As Integer = 0 To PlnObj.NumberOfVertices - 1
            If Not VrtPrv.Contains(I) Then
                VrtIdx.Add(I)
            End If
        Next

        VrtIdx.Reverse()
        For Each VrtNum As Integer In VrtIdx
            PlnObj.RemoveVertexAt(VrtNum)
        Next
    End Sub

    ''' <summary>
    ''' Counts vertices by opening each one for read, so the 3D polyline must be in a database and a
    ''' transaction must be active.
    ''' </summary>
    Public Function NumberOfVertices(ByVal PlnObj As Polyline3d) As Integer
        Dim VprObj As PolylineVertex3d
        Dim VrtObj As ObjectId
        Dim IsnVal As Integer

        IsnVal = 0
        For Each VrtObj In PlnObj
            VprObj = VrtObj.GetObject(OpenMode.ForRead)
            IsnVal += 1
        Next
        Return IsnVal
    End Function

    ''' <summary>
    ''' Builds an unsaved lightweight polyline with straight segments and zero widths, copying
    ''' entity properties such as layer and colour. Elevation and normal are not taken from the
    ''' source.
    ''' </summary>
    Public Function ToPolyline(ByVal PlnObj As Polyline3d) As Polyline
        Dim RtnVal As Polyline
        Dim IdxVal As Integer
        Dim VprObj As PolylineVertex3d
        Dim VrtObj As ObjectId
        Dim PntLst As List(Of Point3d)

        RtnVal = New Polyline
        RtnVal.SetPropertiesFrom(PlnObj)

        ' A polyline in a database is read vertex by vertex. One that is not in a database is
        ' sampled at whole parameters 0 to EndParam, and on a closed one the last sample returns
        ' to the start before the list goes through SupExtPoint3d.Closed.
        If Not PlnObj.Database Is Nothing Then
            IdxVal = 0
            For Each VrtObj In PlnObj
                VprObj = VrtObj.GetObject(OpenMode.ForRead)
                RtnVal.AddVertexAt(IdxVal, SupExtPoint3d.To2D(VprObj.Position), 0, 0, 0)
                IdxVal += 1
            Next
            RtnVal.Closed = PlnObj.Closed
        Else
            PntLst = New List(Of Point3d)
            For dblIdx As Double = 0 To PlnObj.EndParam
                PntLst.Add(PlnObj.GetPointAtParameter(dblIdx))
            Next
            PntLst = SupExtPoint3d.Closed(PntLst, False, 0.00000001)
            For I As Integer = 0 To PntLst.Count - 1
                RtnVal.AddVertexAt(I, SupExtPoint3d.To2D(PntLst(I)), 0, 0, 0)
            Next
            RtnVal.Closed = PlnObj.Closed
        End If

        Return RtnVal
    End Function

    ''' <summary>
    ''' Finds the corner that closes a squared outline. The perpendicular to the first edge through
    ''' the first point is crossed with the perpendicular to the last edge through the last point.
    ''' For (0,0),(10,0),(10,5) these lines are x=0 and y=5, which meet at (0,5). The origin is
    ''' returned for fewer than 3 points or when no pairing intersects.
    ''' </summary>
    Public Function PolyBldgClose(ByRef PrcDat As List(Of Point3d)) As Point3d
        Dim BasPnt, CrnPnt, PntTwo, PntThr, PntFor, PntFiv, PntSix, PntSev As Point3d
        Dim AziCrn, AziFrv As Double
        Dim Dis As Double
        Dim AziPnt As Double
        Dim DisPnt As Double
        Dim AziFrm As Double
        Dim DisFrm As Double
        Dim RtnVal As Point3d

        RtnVal = New Point3d()
        If PrcDat.Count > 2 Then
            CrnPnt = PrcDat(0)
            PntTwo = PrcDat(1)
            BasPnt = PrcDat(PrcDat.Count - 1)
            PntThr = PrcDat(PrcDat.Count - 2)
            AziCrn = SupGenMath.Azimuth(CrnPnt, PntTwo)
            AziFrv = SupGenMath.Azimuth(BasPnt, PntThr)
            ' Each perpendicular is given by points placed 100 times the first-to-last gap away,
            ' on both sides (+90 and +270).
            Dis = SupGenMath.Distance(CrnPnt, BasPnt, False) * 100
            PntFor = SupGenMath.PntPolar(CrnPnt, AziCrn + 90, Dis, Double.MinValue)
            PntFiv = SupGenMath.PntPolar(CrnPnt, AziCrn + 270, Dis, Double.MinValue)
            PntSix = SupGenMath.PntPolar(BasPnt, AziFrv + 90, Dis, Double.MinValue)
            PntSev = SupGenMath.PntPolar(BasPnt, AziFrv + 270, Dis, Double.MinValue)
            ' The four pairings are tried in order, and the first one for which PntIntDirDir
            ' returns 1 leaves its point in RtnVal.
            If (SupGenMath.PntIntDirDir(CrnPnt, PntFor, BasPnt, PntSix, RtnVal) = 1) OrElse
               (SupGenMath.PntIntDirDir(CrnPnt, PntFiv, BasPnt, PntSix, RtnVal) = 1) OrElse
               (SupGenMath.PntIntDirDir(CrnPnt, PntFor, BasPnt, PntSev, RtnVal) = 1) OrElse
               (SupGenMath.PntIntDirDir(CrnPnt, PntFiv, BasPnt, PntSev, RtnVal) = 1) Then
                AziPnt = SupGenMath.Azimuth(BasPnt, CrnPnt)
                DisPnt = SupGenMath.Distance(BasPnt, CrnPnt, False)
                AziFrm = SupGenMath.Azimuth(BasPnt, RtnVal)
                DisFrm = SupGenMath.Distance(BasPnt, RtnVal, False)
                ' Z is replaced by the first point's Z only when the corner lies more than about 1
                ' off the bearing from the last point to the first, and only if IsFlat accepts the
                ' list.
                If CInt(Math.Abs(AziPnt - AziFrm)) > 1.0 Then
                    If SupExtPoint3d.IsFlat(PrcDat, -1) Then
                        SupExtPoint3d.SetElevAbsolute(RtnVal, PrcDat(0).Z)
                    End If
                End If
            Else
                Exit Function
            End If
        End If
        Return RtnVal
    End Function

End Module
