''' <summary>
''' Keeps a polyline as four parallel lists (vertices, horizontal bulges, start widths and end
''' widths) indexed by vertex, plus drawing properties such as colour, layer, linetype and closure.
''' Instances are built from an existing drawing entity by handle, from a point list, or by chaining
''' the Line entities in a handle list end to end. AddToDrawingX and UpdateDrawingX write the state
''' back through a DsPolylineX record. The geometry methods find bisector azimuths, interpolate
''' elevations, find intersections segment by segment, join polylines whose ends touch, and reverse
''' or re-origin the vertex order. On a closed polyline the last vertex connects back to the first,
''' so code that needs that closing edge appends the first vertex to a copy of the lists.
''' </summary>
Public Class DsPolylineClass
    Private _Closed As Boolean
    Private _Color As Long = 256
    Private _Layer As String = "0"
    Private _Linetype As String = "Continuous"
    Private _Lineweight As Single = 0 'Millimeters

    Private _LtypeGen As Boolean

    ''' <summary>
    ''' Set by the handle constructor and by a successful AddToDrawingX; UpdateDrawingX writes to
    ''' the entity with this handle.
    ''' </summary>
    Private _Handle As Long 'Acad Handle as returned from dlls
    Private _Thickness As Double

    ''' <summary>
    ''' The point-list constructor sets 0 when every vertex has the same Z and 3 otherwise, and the
    ''' ElevationX setter sets 0; otherwise the value is copied to and from the drawing record.
    ''' </summary>
    Private _Type As Byte

    ''' <summary>
    ''' Cleared by the methods that change vertices, bulges or elevation.
    ''' </summary>
    Private _BndVal As Boolean
    Private _BndMin As PointXYZ
    Private _BndMax As PointXYZ

    ''' <summary>
    ''' The four lists run in parallel: entry i of each belongs to vertex i, and the bulge and
    ''' widths at i describe the segment from vertex i to vertex i + 1 (or back to vertex 0 on a
    ''' closed polyline), so any insert or removal must touch all four lists.
    ''' </summary>
    Private _VtxPts As List(Of PointXYZ)
    Private _HorBul As List(Of Double)
    Private _WidBeg As List(Of Double)
    Private _WidEnd As List(Of Double)
    Private _Width As Double
    Private _XdaLst As List(Of String)

    ''' <summary>
    ''' Writes the polyline as a new entity in the named space, with zero vertical bulges. The handle
    ''' is kept only when the returned handle is positive.
    ''' </summary>
    Public Function AddToDrawingX(Optional DrwSpc As String = "Model") As Boolean
        Dim PolyNew As DsPolylineX
        Dim RetHnd As Long
        PolyNew = New DsPolylineX
        With PolyNew
            'NOTE ALL YSCALE ARE ASSUMED TO BE +1 !!!!
            .VtxPts = _VtxPts.ToArray
            .HorBul = _HorBul.ToArray
            ' New Double(n - 1) {} makes n zero entries, one for each horizontal bulge.
            .VerBul = New Double(_HorBul.Count - 1) {}
            .WidBeg = _WidBeg.ToArray
            .WidEnd = _WidEnd.ToArray
            .Color = _Color
            .Layer = _Layer
            .Linetype = _Linetype
            .Thickness = _Thickness
            .Closed = _Closed
            .Type = _Type
        End With
        RetHnd = PolyAddX(DrwSpc, PolyNew)
        If RetHnd > 0 Then
            _Handle = RetHnd
            AddToDrawingX = True
        Else
            AddToDrawingX = False
        End If
    End Function

    ''' <summary>
    ''' Returns the azimuth of the bisector at vertex VtxInd, found by taking the azimuth toward the
    ''' next point and adding or subtracting half the corner angle; RetLft picks the direction and
    ''' is also passed on to Angle3P.
    ''' </summary>
    Public Function AzBisectX(VtxInd As Integer,
                              Optional RetLft As Boolean = False) As Double
        Dim P1 As PointXYZ
        Dim BasAz As Double
        Dim BasPt As PointXYZ
        Dim P3 As PointXYZ
        Dim BisVal As Double
        Dim RetBisec As Double = 0

        ' An open end has no neighbour on one side, so a point one unit away along the
        ' continuation of the end segment is made up, which puts the three points on one straight
        ' line; a closed polyline uses the wrap-around neighbour instead.
        Select Case VtxInd
            Case 0
                BasPt = _VtxPts(0)
                P3 = _VtxPts(1)
                If _Closed Then
                    P1 = _VtxPts(_VtxPts.Count - 1)
                Else
                    P1 = PntPolarX(BasPt, AzimuthX(P3, BasPt), 1)
                End If
            Case _VtxPts.Count - 1
                BasPt = _VtxPts(_VtxPts.Count - 1)
                P1 = _VtxPts(_VtxPts.Count - 2)
                If _Closed Then
                    P3 = _VtxPts(0)
                Else
                    P3 = PntPolarX(BasPt, AzimuthX(P1, BasPt), 1)
                End If
            Case Else
                P1 = _VtxPts(VtxInd - 1)
                BasPt = _VtxPts(VtxInd)
                P3 = _VtxPts(VtxInd + 1)
        End Select
        BasAz = AzimuthX(BasPt, P3)
        BisVal = Angle3P(XYZ2P3D(BasPt), XYZ2P3D(P1), XYZ2P3D(P3), RetLft) * 0.5
        ' Example: BasAz 350 and BisVal 30 give 380 on the right side, which wraps to 20; BasAz 10
        ' and BisVal 30 on the left side give -20, which is returned as 340.
        RetBisec = IIf(Not RetLft, BasAz + BisVal, BasAz - BisVal)
        If RetBisec > 360 Then
            AzBisectX = RetBisec - 360
        ElseIf RetBisec < 0 Then
            AzBisectX = 360 - Math.Abs(RetBisec)
        Else
            AzBisectX = RetBisec
        End If
    End Function

    Public Property BulgesX As List(Of Double)
        Get
            BulgesX = _HorBul
        End Get
        Set(value As List(Of Double))
            _HorBul = value
        End Set
    End Property

    Public Property ClosedX As Boolean
        Get
            ClosedX = _Closed
        End Get
        Set(value As Boolean)
            _Closed = value
        End Set
    End Property

    Public Property ColorX As Long
        Get
            ColorX = _Color
        End Get
        Set(value As Long)
            _Color = value
        End Set
    End Property

    Public ReadOnly Property CountX As Integer
        Get
            CountX = _VtxPts.Count
        End Get
    End Property

    ''' <summary>
    ''' Reading returns the shared Z only when every vertex has the same Z, and NaN otherwise.
    ''' Writing flattens every vertex to the given Z and sets the type to 0, the value the
    ''' point-list constructor uses for flat polylines.
    ''' </summary>
    Public Property ElevationX As Double
        Get
            If IsFlatX Then
                Return _VtxPts(0).Z
            Else
                Return Double.NaN
            End If
        End Get
        Set(value As Double)
            For I = 0 To _VtxPts.Count - 1
                ' Each point is read out of its slot, given the new Z and written back into the
                ' same slot.
                Dim TmpPnt = _VtxPts(I)
                TmpPnt.Z = value
                _VtxPts(I) = TmpPnt
            Next
            _Type = 0
            _BndVal = False
        End Set
    End Property

    ''' <summary>
    ''' Returns the Z at ChkPnt. A flat polyline gives vertex 0's Z. A point within 1e-8 of a vertex
    ''' gives that vertex's Z. A point lying on a straight segment gets a linear interpolation
    ''' between the segment's end Zs. When nothing matches, the result is 0.
    ''' </summary>
    Public Function ElevationAtX(ChkPnt As PointXYZ) As Double
        Dim CurPnt As Short
        Dim P1 As PointXYZ
        Dim P2 As PointXYZ
        Dim ObjAz As Double
        Dim ObjLen As Double
        Dim PntDist As Double
        Dim PntAz As Double
        ElevationAtX = 0
        If IsFlatX Then
            ElevationAtX = _VtxPts(0).Z
        Else
            ' The loop never exits early, so when ChkPnt matches more than one segment the last
            ' match wins; segments with a nonzero bulge are not interpolated.
            For CurPnt = 0 To _VtxPts.Count - 2
                P1 = _VtxPts(CurPnt)
                P2 = _VtxPts(CurPnt + 1)
                If PntEqualX(P1, ChkPnt, False, 0.00000001) Then
                    ElevationAtX = P1.Z
                ElseIf PntEqualX(P2, ChkPnt, False, 0.00000001) Then
                    ElevationAtX = P2.Z
                Else
                    If _HorBul(CurPnt) = 0 Then
                        ObjAz = AzimuthX(P1, P2)
                        ObjLen = DistanceX(P1, P2, False)
                        PntAz = AzimuthX(P1, ChkPnt)
                        PntDist = DistanceX(P1, ChkPnt, False)
                        ' The point counts as on the segment when its azimuth from P1 matches the
                        ' segment's azimuth within 0.0001 and it lies no farther from P1 than P2
                        ' does. Example: P1.Z 10, P2.Z 20, length 50 and a point 20 along give 10
                        ' + 0.4 × 10 = 14.
                        If FuzzEqual(ObjAz, PntAz, 0.0001) AndAlso PntDist <= ObjLen Then 'We just ignore points past the "corners" of our line (ie beyond the end)
                            ElevationAtX = P1.Z + (PntDist / ObjLen) * (P2.Z - P1.Z)
                        End If
                    End If
                End If
            Next
        End If
    End Function

    Public ReadOnly Property EndPoint As PointXYZ
        Get
            Return _VtxPts(_VtxPts.Count - 1)
        End Get
    End Property

    Public ReadOnly Property HandleX As Long
        Get
            Return _Handle
        End Get
    End Property

    ''' <summary>
    ''' Default property, so obj(i) reads or writes the bulge of the segment that starts at vertex
    ''' i.
    ''' </summary>
    Default Public Property HorBulX(VtxInd As Integer) As Double
        Get
            Return _HorBul(VtxInd)
        End Get
        Set(ByVal value As Double)
            _HorBul(VtxInd) = value
            _BndVal = False
        End Set
    End Property

    ''' <summary>
    ''' Returns the index of the first vertex within 1e-8 of ChkPnt, or -1 when no vertex matches.
    ''' </summary>
    Public Function IndexOfX(ChkPnt As PointXYZ) As Integer
        IndexOfX = -1
        For I = 0 To _VtxPts.Count - 1
            If PntEqualX(ChkPnt, _VtxPts(I), False, 0.00000001) Then
                IndexOfX = I
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Collects the points where the line crosses any segment of this polyline, calling
    ''' ObjIsectTwoX once per segment with the line passed as a segment with bulge 0. ValInt is
    ''' passed to ObjIsectTwoX unchanged and defaults to a list holding only 1.
    ''' </summary>
    Public Function IntersectWithX(LinObj As DsLineClass, Optional ValInt As List(Of Integer) = Nothing) As List(Of PointXYZ)
        Dim PlnPts As List(Of PointXYZ)
        Dim PlnBuls As List(Of Double)
        Dim IsecPts As List(Of PointXYZ)
        IntersectWithX = New List(Of PointXYZ)
        PlnBuls = New List(Of Double)(_HorBul)
        PlnPts = New List(Of PointXYZ)(_VtxPts)
        ' On a closed polyline the first vertex is appended so the loop also tests the closing
        ' segment from the last vertex back to the first. The extra bulge only keeps the lists the
        ' same length, since the closing segment uses the last vertex's own bulge.
        If _Closed Then
            PlnBuls.Add(_HorBul(0))
            PlnPts.Add(_VtxPts(0))
        End If
        If ValInt Is Nothing Then ValInt = New List(Of Integer)({1})
        For CurSeg = 0 To PlnPts.Count - 2
            IsecPts = ObjIsectTwoX(PlnPts(CurSeg), PlnPts(CurSeg + 1), PlnBuls(CurSeg), LinObj.StartPoint, LinObj.EndPoint, 0, ValInt)
            For Each cPnt In IsecPts
                ' A point that was already collected, such as one found at a vertex shared by two
                ' adjoining segments, is added only once when List.Contains finds it equal.
                If Not IntersectWithX.Contains(cPnt) Then IntersectWithX.Add(cPnt)
            Next
        Next
    End Function

    ''' <summary>
    ''' Tests every segment of this polyline against every segment of PlnObj, so a 5-segment
    ''' polyline and a 4-segment polyline make 20 ObjIsectTwoX calls. Both point lists are copies,
    ''' so adding the closing segments changes neither polyline.
    ''' </summary>
    Public Function IntersectWithX(PlnObj As DsPolylineClass) As List(Of PointXYZ)
        Dim PlnPts As List(Of PointXYZ)
        Dim PlnBuls As List(Of Double)
        Dim IsecPts As List(Of PointXYZ)
        Dim PlnPts2 As List(Of PointXYZ)
        Dim PlnBuls2 As List(Of Double)
        Dim ValInt As List(Of Integer)
        IntersectWithX = New List(Of PointXYZ)
        PlnBuls = New List(Of Double)(_HorBul)
        PlnPts = New List(Of PointXYZ)(_VtxPts)
        If _Closed Then
            PlnBuls.Add(PlnBuls(0))
            PlnPts.Add(PlnPts(0))
        End If
        PlnBuls2 = New List(Of Double)(PlnObj.BulgesX)
        PlnPts2 = New List(Of PointXYZ)(PlnObj.PointsX)
        If PlnObj.ClosedX Then
            PlnBuls2.Add(PlnBuls2(0))
            PlnPts2.Add(PlnPts2(0))
        End If
        ValInt = New List(Of Integer)({1})
        For CurSeg = 0 To PlnPts.Count - 2
            For CurSeg2 = 0 To PlnPts2.Count - 2
                IsecPts = ObjIsectTwoX(PlnPts(CurSeg), PlnPts(CurSeg + 1), PlnBuls(CurSeg), PlnPts2(CurSeg2), PlnPts2(CurSeg2 + 1), PlnBuls2(CurSeg2), ValInt)
                For Each cPnt In IsecPts
                    If Not IntersectWithX.Contains(cPnt) Then IntersectWithX.Add(cPnt)
                Next
            Next
        Next
    End Function

    ''' <summary>
    ''' True for zero or one vertex; otherwise every Z must equal vertex 0's Z exactly, with no
    ''' tolerance.
    ''' </summary>
    Public ReadOnly Property IsFlatX As Boolean
        Get
            IsFlatX = True
            If _VtxPts.Count > 1 Then
                Dim ChkElev As Double
                ChkElev = _VtxPts(0).Z
                For I = 0 To _VtxPts.Count - 1
                    If Math.Abs(_VtxPts(I).Z - ChkElev) > 0.0# Then
                        IsFlatX = False
                        Exit For
                    End If
                Next
            End If
        End Get

    End Property

    ''' <summary>
    ''' Joins AddPln to this polyline when it is open and an end of each lies within 1e-8 of an end
    ''' of the other, checking the cases in the order below, and returns True; the shared vertex is
    ''' kept once. A closed polyline, or one whose ends don't touch AddPln's ends, is left unchanged
    ''' and returns False.
    ''' </summary>
    Public Function JoinPolyX(AddPln As DsPolylineClass) As Boolean
        Dim Ending As Integer
        JoinPolyX = False
        Ending = CountX
        If Not ClosedX Then
            ' End to start: when A-B-C is joined with C-D-E, vertex C takes AddPln's first bulge
            ' for its new segment, then D and E are appended with their bulges and widths, giving
            ' A-B-C-D-E.
            If PntEqualX(EndPoint, AddPln.StartPoint, False, 0.00000001) Then
                _HorBul(Ending - 1) = AddPln.HorBulX(0)
                For I = 1 To AddPln.CountX - 1
                    _VtxPts.Add(AddPln.PointX(I))
                    ' Adding a placeholder and then writing index Ending + I - 1 fills the slot
                    ' just added, because _HorBul held Ending entries before the loop.
                    _HorBul.Add(0)
                    _HorBul(Ending + I - 1) = AddPln.HorBulX(I)
                    _WidBeg.Add(AddPln.WidBegX(I))
                    _WidEnd.Add(AddPln.WidEndX(I))
                Next
                JoinPolyX = True
            ElseIf PntEqualX(StartPoint, AddPln.EndPoint, False, 0.00000001) Then
                For I = AddPln.CountX - 2 To 0 Step -1
                    _VtxPts.Insert(0, AddPln.PointX(I))
                    _HorBul.Insert(0, AddPln.HorBulX(I))
                    _WidBeg.Insert(0, AddPln.WidBegX(I))
                    _WidEnd.Insert(0, AddPln.WidEndX(I))
                Next
                JoinPolyX = True
            ElseIf PntEqualX(EndPoint, AddPln.EndPoint, False, 0.00000001) Then
                ' ReverseX changes the caller's AddPln in place, so it stays reversed after this
                ' call returns.
                AddPln.ReverseX()
                _HorBul(Ending - 1) = AddPln.HorBulX(0)
                For I = 1 To AddPln.CountX - 1
                    _VtxPts.Add(AddPln.PointX(I))
                    _HorBul.Add(0)
                    _HorBul(Ending + I - 1) = AddPln.HorBulX(I)
                    _WidBeg.Add(AddPln.WidBegX(I))
                    _WidEnd.Add(AddPln.WidEndX(I))
                Next
                JoinPolyX = True
            ElseIf PntEqualX(StartPoint, AddPln.StartPoint, False, 0.00000001) Then
                AddPln.ReverseX()
                For I = AddPln.CountX - 2 To 0 Step -1
                    _VtxPts.Insert(0, AddPln.PointX(I))
                    _HorBul.Insert(0, AddPln.HorBulX(I))
                    _WidBeg.Insert(0, AddPln.WidBegX(I))
                    _WidEnd.Insert(0, AddPln.WidEndX(I))
                Next
                JoinPolyX = True
            End If
        End If
        _BndVal = False
    End Function

    Public Property LayerX As String
        Get
            LayerX = _Layer
        End Get
        Set(value As String)
            _Layer = value
        End Set
    End Property

    ''' <summary>
    ''' Reads an existing drawing entity through PolyGetX and copies its vertex arrays into the four
    ''' lists. The extended data list is taken from the record itself, replacing the empty list made
    ''' above, and the handle is kept for UpdateDrawingX.
    ''' </summary>
    Public Sub New(ByVal AcdHnd As Long)
        'NOTE ALL YSCALE ARE ASSUMED TO BE +1 !!!!
        _VtxPts = New List(Of PointXYZ)
        _HorBul = New List(Of Double)
        _WidBeg = New List(Of Double)
        _WidEnd = New List(Of Double)
        _XdaLst = New List(Of String)
        Dim TmpPol As DsPolylineX
        TmpPol = New DsPolylineX
        PolyGetX(AcdHnd, TmpPol)
        For I = 0 To TmpPol.VtxPts.Length - 1
            _VtxPts.Add(TmpPol.VtxPts(I))
            _HorBul.Add(TmpPol.HorBul(I))
            _WidBeg.Add(TmpPol.WidBeg(I))
            _WidEnd.Add(TmpPol.WidEnd(I))
        Next
        _Handle = AcdHnd
        _Color = TmpPol.Color
        _Closed = TmpPol.Closed
        _Layer = TmpPol.Layer
        _Linetype = TmpPol.Linetype
        _LtypeGen = TmpPol.LtypeGen
        _Thickness = TmpPol.Thickness
        _Type = TmpPol.Type
        _Width = TmpPol.Width
        _XdaLst = TmpPol.XdaLst
        _BndVal = False
    End Sub

    ''' <summary>
    ''' Builds an open polyline over the given points with zero bulges and widths; the list itself
    ''' is stored rather than copied, so later changes to PntLst also change this polyline.
    ''' </summary>
    Public Sub New(ByVal PntLst As List(Of PointXYZ))
        'NOTE ALL YSCALE ARE ASSUMED TO BE +1 !!!!
        _VtxPts = New List(Of PointXYZ)
        _HorBul = New List(Of Double)
        _WidBeg = New List(Of Double)
        _WidEnd = New List(Of Double)
        _XdaLst = New List(Of String)
        _VtxPts = PntLst
        _HorBul = New List(Of Double)
        _WidBeg = New List(Of Double)
        _WidEnd = New List(Of Double)
        For I = 0 To PntLst.Count - 1
            _HorBul.Add(0)
            _WidBeg.Add(0)
            _WidEnd.Add(0)
        Next
        _Type = CByte(IIf(IsFlatX, 0, 3))
        _Color = -256
        _Linetype = "Continuous"
        _BndVal = False
    End Sub

    ''' <summary>
    ''' Chains the Line entities among the handles into one polyline by matching endpoints within
    ''' 1e-8; handles of other types are skipped. The chain starts from the first line and grows at
    ''' either end until no unused line touches one of its ends.
    ''' </summary>
    Public Sub New(ByVal HndCol As List(Of Long))
        'NOTE ALL YSCALE ARE ASSUMED TO BE +1 !!!!
        _VtxPts = New List(Of PointXYZ)
        _HorBul = New List(Of Double)
        _WidBeg = New List(Of Double)
        _WidEnd = New List(Of Double)
        _XdaLst = New List(Of String)
        Dim LoopFlg As Boolean
        Dim EndPt As Long
        Dim CurSeg As Integer
        Dim LinObj As DsLineX
        LinObj = New DsLineX
        Dim CurType As String
        Dim TotObjs As Integer
        Dim NumSegs As Integer = -1
        Dim CurHnd As Long
        Dim CurInd As Integer
        Dim ScanPnt As PointXYZ
        Dim PntFound As Boolean
        Dim MatchPnt As PointXYZ
        Dim ArcAry As List(Of DsArcX) 'We look for line objects that match arcs
        Dim ArcObj As DsArcX
        ArcObj = New DsArcX
        ArcAry = New List(Of DsArcX)
        TotObjs = HndCol.Count
        ' These arrays are sized for every handle, but only Line entities fill entries; NumSegs
        ' ends as the index of the last line stored.
        Dim LinPts(TotObjs - 1) As PointXYZ
        Dim LinPts2(TotObjs - 1) As PointXYZ
        Dim LinBul(TotObjs - 1) As Double
        For Each CurHnd In HndCol
            CurType = ObjTypeX(CurHnd)
            Select Case CurType
                Case "Line"
                    LineGetX(CurHnd, LinObj)
                    NumSegs += 1
                    LinPts(NumSegs) = LinObj.BegPnt
                    LinPts2(NumSegs) = LinObj.EndPnt
                    LinBul(NumSegs) = 0.0#
            End Select
        Next
        Dim LinUsed(NumSegs) As Boolean
        ' Makes room for one vertex more than the number of lines, which is the count when every
        ' line joins the chain; unused slots are trimmed at the end.
        ResizeX(NumSegs + 2)
        'Now that we have our lists of line points
        _VtxPts(0) = LinPts(0)
        _VtxPts(1) = LinPts2(0)
        _HorBul(0) = LinBul(0)
        LinUsed(0) = True
        EndPt = 1
        Do
            PntFound = False
            For CurInd = 1 To NumSegs
                If Not LinUsed(CurInd) Then
                    If PntEqualX(LinPts(CurInd), _VtxPts(EndPt), True, 0.00000001) Then
                        'the next point matches
                        EndPt += 1
                        _VtxPts(EndPt) = LinPts2(CurInd)
                        _HorBul(EndPt - 1) = LinBul(CurInd)
                        LinUsed(CurInd) = True
                        PntFound = True
                        Exit For
                    ElseIf PntEqualX(LinPts2(CurInd), _VtxPts(0), True, 0.00000001) Then
                        'New Starting point
                        EndPt += 1
                        ' Shifts every vertex and bulge up one slot to free index 0 for the new
                        ' starting point; EndPt is raised first so the last vertex has a slot to
                        ' move into.
                        For I = EndPt To 1 Step -1
                            _VtxPts(I) = _VtxPts(I - 1)
                            _HorBul(I) = _HorBul(I - 1)
                        Next
                        _VtxPts(0) = LinPts(CurInd)
                        _HorBul(0) = LinBul(CurInd)
                        LinUsed(CurInd) = True
                        PntFound = True
                        Exit For
                    ElseIf PntEqualX(LinPts2(CurInd), _VtxPts(EndPt), True, 0.00000001) Then
                        'It is reversed!!
                        EndPt += 1
                        _VtxPts(EndPt) = LinPts(CurInd)
                        _HorBul(EndPt - 1) = LinBul(CurInd)
                        LinUsed(CurInd) = True
                        PntFound = True
                        Exit For
                    ElseIf PntEqualX(LinPts(CurInd), _VtxPts(0), True, 0.00000001) Then
                        'New Starting point (reversed)
                        EndPt += 1
                        For I = EndPt To 1 Step -1
                            _VtxPts(I) = _VtxPts(I - 1)
                            _HorBul(I) = _HorBul(I - 1)
                        Next
                        _VtxPts(0) = LinPts2(CurInd)
                        _HorBul(0) = LinBul(CurInd)
                        LinUsed(CurInd) = True
                        PntFound = True
                        Exit For
                    End If
                End If
            Next
            If Not PntFound Then
                LoopFlg = True
            End If
        Loop Until LoopFlg
        If EndPt > 1 Then
            'We look for arcs that should be curved
            For CurSeg = 0 To CInt(EndPt - 1)
                If _HorBul(CurSeg) <> 0.0# Then
                    ScanPnt = _VtxPts(CurSeg)
                    MatchPnt = _VtxPts(CurSeg + 1)
                    For Each ArcObj In ArcAry
                        If PntEqualX(ArcObj.BegPnt, MatchPnt, False, 0.00000001) AndAlso
                                PntEqualX(ArcObj.EndPnt, ScanPnt, False, 0.00000001) Then
                            _HorBul(CurSeg) = -_HorBul(CurSeg)
                        End If
                    Next
                End If
            Next
            ' When the chain returns to its first point, the polyline is marked closed and the
            ' repeated last vertex is dropped; for example, four lines forming a square give five
            ' chain points, which are trimmed to four.
            If PntEqualX(_VtxPts(EndPt), _VtxPts(0), False, 0.00000001) Then
                'we have been closed!!
                _Closed = True
                EndPt -= 1
            End If
            ' Trims the lists to EndPt + 1 vertices, dropping the slots left for lines that never
            ' joined the chain.
            ResizeX(CInt(EndPt) + 1)
        End If
        _Color = -256
        _Linetype = "Continuous"
        _BndVal = False
    End Sub

    ''' <summary>
    ''' Reading returns vertex 0. Setting does nothing on an open polyline. On a closed polyline,
    ''' the vertex nearest the value in X and Y becomes vertex 0, ignoring Z and keeping the first
    ''' vertex on ties. The other vertices follow in the same cyclic order, together with their
    ''' bulges and widths.
    ''' </summary>
    Public Property OriginX As PointXYZ
        Get
            Return _VtxPts(0)
        End Get
        Set(value As PointXYZ)
            If _Closed Then
                'We store our points prior to the new vertex number
                Dim OldPnts As Integer = _VtxPts.Count
                Dim VtxIndex As Integer
                Dim TmpVertPts(OldPnts - 1) As PointXYZ
                Dim TmpBulges(OldPnts - 1) As Double
                Dim TmpWidBeg(OldPnts - 1) As Double
                Dim TmpWidEnd(OldPnts - 1) As Double
                Dim ModInd As Integer = 0
                Dim CurDist As Double = Double.MaxValue
                Dim PntDist As Double
                For I = 0 To OldPnts - 1
                    Dim VertDisX As Double = Math.Abs(value.X - _VtxPts(I).X)
                    Dim VertDisY As Double = Math.Abs(value.Y - _VtxPts(I).Y)
                    PntDist = Math.Sqrt(VertDisX * VertDisX + VertDisY * VertDisY)
                    If PntDist < CurDist Then
                        ModInd = I
                        CurDist = PntDist
                    End If
                Next

                VtxIndex = 0
                ' Copies from the chosen vertex to the end, then from vertex 0 up to it: with 5
                ' vertices and the nearest at index 2, the new order is 2, 3, 4, 0, 1.
                For I = ModInd To OldPnts - 1
                    TmpVertPts(VtxIndex) = _VtxPts(I)
                    TmpBulges(VtxIndex) = _HorBul(I)
                    TmpWidBeg(VtxIndex) = _WidBeg(I)
                    TmpWidEnd(VtxIndex) = _WidEnd(I)
                    VtxIndex += 1
                Next
                For I = 0 To ModInd - 1
                    TmpVertPts(VtxIndex) = _VtxPts(I)
                    TmpBulges(VtxIndex) = _HorBul(I)
                    TmpWidBeg(VtxIndex) = _WidBeg(I)
                    TmpWidEnd(VtxIndex) = _WidEnd(I)
                    VtxIndex += 1
                Next
                'Finally the new arrays should now be populated
                _VtxPts = New List(Of PointXYZ)(TmpVertPts)
                _HorBul = New List(Of Double)(TmpBulges)
                _WidBeg = New List(Of Double)(TmpWidBeg)
                _WidEnd = New List(Of Double)(TmpWidEnd)
            End If
        End Set
    End Property
    Public Property PointX(VtxInd As Integer) As PointXYZ
        Get
            Return _VtxPts(VtxInd)
        End Get
        Set(ByVal NewVal As PointXYZ)
            _VtxPts(VtxInd) = NewVal
            _BndVal = False
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live list, so changes made through it skip the flag reset in the
    ''' setter. Setting a list of a different length replaces the bulges and widths with zeros of
    ''' the new length, while a list of the same length keeps them; the list is stored rather than
    ''' copied.
    ''' </summary>
    Public Property PointsX As List(Of PointXYZ)
        Get
            PointsX = _VtxPts
        End Get
        Set(value As List(Of PointXYZ))
            If value.Count <> _VtxPts.Count Then
                'We need to resize our Variant Array
                Dim TmpDblAry(value.Count - 1) As Double
                _HorBul = New List(Of Double)(TmpDblAry)
                _WidBeg = New List(Of Double)(TmpDblAry)
                _WidEnd = New List(Of Double)(TmpDblAry)
            End If
            _VtxPts = value
            _BndVal = False
        End Set
    End Property

    ''' <summary>
    ''' Grows the four lists together by appending default points and zero bulges and widths, or
    ''' shrinks them by removing entries from the end; from 5 vertices, ResizeX(3) removes indices 3
    ''' and 4.
    ''' </summary>
    Public Sub ResizeX(NumPts As Integer)
        Dim OldCnt As Integer
        Dim AddNum As Integer
        Dim DelNum As Integer
        OldCnt = _VtxPts.Count

        AddNum = NumPts - OldCnt
        If AddNum > 0 Then
            'We add elements to the array
            For I = 1 To AddNum
                _VtxPts.Add(Nothing)
                _HorBul.Add(0.0#)
                _WidBeg.Add(0.0#)
                _WidEnd.Add(0.0#)
            Next
        ElseIf AddNum < 0 Then
            'We remove some elements
            DelNum = Math.Abs(AddNum)
            _VtxPts.RemoveRange(OldCnt - DelNum, DelNum)
            _HorBul.RemoveRange(OldCnt - DelNum, DelNum)
            _WidBeg.RemoveRange(OldCnt - DelNum, DelNum)
            _WidEnd.RemoveRange(OldCnt - DelNum, DelNum)
        End If
        _BndVal = False
    End Sub

    Public Sub ReverseX()
        Dim OldPnt As PointXYZ
        Dim OldCnt As Integer
        Dim TmpAryPts() As PointXYZ
        Dim TmpDblBul() As Double
        Dim TmpDblWidBeg() As Double
        Dim TmpDblWidEnd() As Double
        OldPnt = _VtxPts(0)
        OldCnt = _VtxPts.Count
        ReDim TmpAryPts(OldCnt - 1)
        ReDim TmpDblBul(OldCnt - 1)
        ReDim TmpDblWidBeg(OldCnt - 1)
        ReDim TmpDblWidEnd(OldCnt - 1)
        For I = 0 To OldCnt - 1
            TmpAryPts(I) = _VtxPts(OldCnt - I - 1)
            If I < OldCnt - 1 Then
                TmpDblBul(I) = SupGenDouble.Inverted(_HorBul(OldCnt - I - 2)) 'Our old X value
            Else
                TmpDblBul(I) = SupGenDouble.Inverted(_HorBul(OldCnt - 1)) 'We set bulge of
            End If

            If I < OldCnt - 1 Then
                TmpDblWidBeg(I) = _WidEnd(OldCnt - I - 2)
                TmpDblWidEnd(I) = _WidBeg(OldCnt - I - 2)
            Else
                TmpDblWidBeg(I) = _WidEnd(OldCnt - 1)
                TmpDblWidEnd(I) = _WidBeg(OldCnt - 1)
            End If

        Next I
        _VtxPts = New List(Of PointXYZ)(TmpAryPts)
        _HorBul = New List(Of Double)(TmpDblBul)
        _WidBeg = New List(Of Double)(TmpDblWidBeg)
        _WidEnd = New List(Of Double)(TmpDblWidEnd)
        ' On a closed polyline this rotates the old first vertex back to index 0, so A-B-C-D
        ' becomes A-D-C-B; an open polyline stays D-C-B-A because the OriginX setter ignores open
        ' polylines.
        OriginX = OldPnt
    End Sub

    Public ReadOnly Property StartPoint As PointXYZ
        Get
            Return _VtxPts(0)
        End Get
    End Property

    Public Property TypeX As Byte
        Get
            TypeX = _Type
        End Get
        Set(value As Byte)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' Sends the current state to the entity with handle _Handle through PolyUpdateX and returns
    ''' its result. Unlike AddToDrawingX, it also sends LtypeGen and Width.
    ''' </summary>
    Public Function UpdateDrawingX() As Boolean
        'Will update the drawing object to these new values
        Dim NewPoly As DsPolylineX
        NewPoly = New DsPolylineX
        ' The arrays sized by PolylineResizeX are then replaced by ToArray copies of the lists.
        PolylineResizeX(NewPoly, _VtxPts.Count, False)
        With NewPoly
            .VtxPts = _VtxPts.ToArray
            .HorBul = _HorBul.ToArray
            .WidBeg = _WidBeg.ToArray
            .WidEnd = _WidEnd.ToArray
            .Closed = _Closed
            .Color = _Color
            .Layer = _Layer
            .Linetype = _Linetype
            .LtypeGen = _LtypeGen
            .Thickness = _Thickness
            .Type = _Type
            .Width = _Width
        End With
        Return PolyUpdateX(_Handle, NewPoly)
    End Function

    ''' <summary>
    ''' The width setters change only the stored value; unlike the bulge and point setters, they
    ''' leave _BndVal as it was.
    ''' </summary>
    Public Property WidBegX(VtxInd As Integer) As Double
        Get
            Return _WidBeg(VtxInd)
        End Get
        Set(NewVal As Double)
            _WidBeg(VtxInd) = NewVal
        End Set
    End Property

    Public Property WidEndX(VtxInd As Integer) As Double
        Get
            Return _WidEnd(VtxInd)
        End Get
        Set(NewVal As Double)
            _WidEnd(VtxInd) = NewVal
        End Set
    End Property

End Class
