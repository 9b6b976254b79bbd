Imports ToolPac.GenMath
Imports ToolPac.GenTypeDef

Public Class DsPolylineClass
    Private _Closed As Boolean
    Private _Color As Long = 256                    'default color
    Private _Layer As String = "0"                  'default layer
    Private _Linetype As String = "Continuous"      'default continuous line
    Private _Lineweight As Single = Nothing         'default not set.
    Private _LtypeGen As Boolean                    'linetype gen
    Private _Handle As Long
    Private _Thickness As Double
    Private _Type As Byte                           'type of polyline (2D or 3D)
    Private _BndVal As Boolean                      'are bounds valid ?
    Private _BndMin As PointXYZ                     'minimum bound on x-y-z axis
    Private _BndMax As PointXYZ                     'maximum bound on x-y-z axis
    Private _VtxPts As List(Of PointXYZ)            'list of vertex points of polyline
    Private _HorBul As List(Of Double)              'list of horizontal bulges at points of polyline (including existing points)
    Private _WidBeg As List(Of Double)              'list of starting widths at points of polyline
    Private _WidEnd As List(Of Double)              'list of ending widths at points of polyline
    Private _Width As Double                        'width of polyline
    Private _XdaLst As List(Of String)

    ''' <summary>
    ''' Writes this polyline as a new entity in the named space. ToArray copies the lists, so later
    ''' edits here do not reach NwObj.
    ''' </summary>
    Function AddToDrawingX(Optional DrwSpc As String = "Model") As Boolean
        Dim NwObj As New DsPolylineX
        NwObj.VtxPts = _VtxPts.ToArray
        NwObj.HorBul = _HorBul.ToArray
        NwObj.VerBul = New Double(_HorBul.Count - 1) {}
        NwObj.WidBeg = _WidBeg.ToArray
        NwObj.WidEnd = _WidEnd.ToArray
        NwObj.Color = _Color
        NwObj.Layer = _Layer
        NwObj.Linetype = _Linetype
        NwObj.Thickness = _Thickness
        NwObj.Closed = _Closed
        NwObj.Type = _Type

        Dim PlnHnd As Long = PolyAddX(DrwSpc, NwObj)

        ' Only a positive handle counts as success. On failure, _Handle keeps its old value.
        If PlnHnd > 0 Then
            _Handle = PlnHnd
            Return True
        Else
            Return False
        End If
    End Function
    Function AzBisectX(VtxInd As Integer, Optional RetLft As Boolean = False) As Double
        '==================================================================================================
        'Returns the direction of the bisector of the angle of a polyline vertex indicated by VtxInd on the 
        'object. If RetLft is false, the angle returned is on the right side of the vertex and if RetLft is 
        'True, the angle returned is on the left side of the vertex.
        '
        'Note: The object must have at least 2 vertices.
        '
        '<VtxInd = Vertex point whose angles we seek. Zero = the first point. The number of points minus one
        '          = the last point of the polyline.>
        '<RetLft = Passing false (default) will return the direction of the angle's bisector on the right 
        '          side of the point. Passing true will return the angle's bisector on the left.>
        'Return: The angle of the bisector. 0 is East, 90 is North, etc.
        '
        'Calls: PntPolarX, Angle3P, AZimuthX, XYZ2P3D
        '
        'Called by: DimArc, DimDiaX, DimRadX
        '
        '                Revision 19.0
        '
        '==================================================================================================
        Dim BsctAzm As Double = 0.0#
        Dim VtxPt As PointXYZ
        Dim PntBef As PointXYZ
        Dim PntAft As PointXYZ
        Dim AzmImg As Double
        Dim AzmCrd As Double

        Select Case VtxInd
            Case 0
                VtxPt = _VtxPts(0)
                PntAft = _VtxPts(1)
                ' At an open end, a point 1 unit past the vertex along the neighbouring segment is
                ' made up. The angle is then 180, so the bisector is square to the segment. A
                ' closed polyline wraps to the vertex at the other end instead.
                If _Closed Then
                    PntBef = _VtxPts(_VtxPts.Count - 1)
                Else
                    PntBef = PntPolarX(VtxPt, AzimuthX(PntAft, VtxPt), 1)
                End If
            Case _VtxPts.Count - 1
                VtxPt = _VtxPts(_VtxPts.Count - 1)
                PntBef = _VtxPts(_VtxPts.Count - 2)
                If _Closed Then
                    PntAft = _VtxPts(0)
                Else
                    PntAft = PntPolarX(VtxPt, AzimuthX(PntBef, VtxPt), 1)
                End If
            Case Else
                PntBef = _VtxPts(VtxInd - 1)
                VtxPt = _VtxPts(VtxInd)
                PntAft = _VtxPts(VtxInd + 1)
        End Select

        AzmCrd = AzimuthX(VtxPt, PntAft)   'Get forward azimuth
        AzmImg = Angle3P(XYZ2P3D(VtxPt), XYZ2P3D(PntBef), XYZ2P3D(PntAft), RetLft) * 0.5

        ' The result is brought into 0 to 360. AzmCrd 350 plus a half angle of 30 gives 380, which
        ' is returned as 20. Exactly 360 is returned as is.
        BsctAzm = IIf(Not RetLft, AzmCrd + AzmImg, AzmCrd - AzmImg)
        If BsctAzm > 360.0# Then
            Return BsctAzm - 360.0#
        ElseIf BsctAzm < 0.0# Then
            Return 360.0# - System.Math.Abs(BsctAzm)
        Else
            Return BsctAzm
        End If

    End Function
    ''' <summary>
    ''' Returns and stores the list itself, not a copy. A list set here must have CountX entries to
    ''' keep the lists parallel.
    ''' </summary>
    Property BulgesX As List(Of Double)
        Get
            Return _HorBul
        End Get
        Set(value As List(Of Double))
            _HorBul = value
        End Set
    End Property
    Property ClosedX() As Boolean
        Get
            Return _Closed
        End Get
        Set(ByVal Value As Boolean)
            _Closed = Value
        End Set
    End Property
    Property ColorX As Long
        Get
            Return _Color
        End Get
        Set(value As Long)
            _Color = value
        End Set
    End Property
    ReadOnly Property CountX As Integer
        Get
            Return _VtxPts.Count
        End Get
    End Property
    Public Property ElevationX As Double
        Get
            ' NaN is returned when the vertices differ in Z.
            If IsFlatX = True Then
                Return _VtxPts(0).Z
            Else
                Return Double.NaN
            End If
        End Get
        Set(Elev As Double)
            Dim PointZ As PointXYZ
            For I = 0 To _VtxPts.Count - 1
                PointZ = _VtxPts(I)
                PointZ.Z = Elev
                _VtxPts(I) = PointZ
            Next
            ' All Z values are now equal, so the type is set to 0, the flat kind the PntLst
            ' constructor also uses.
            _Type = 0
            _BndVal = False
        End Set
    End Property
    Function ElevationAtX(ChkPnt As PointXYZ) As Double
        '========================================================================================================
        'Returns the calculated elevation of the polyline at a given XY point using a linear calculation. If the
        'polyline is not flat, the ChkPnt must be a point on the line between the vertices of the polyline.
        '
        '<ChkPnt = A point in 3D space to be used to calculate the elevation of the polylne at, or in the case
        '          of non-flat polylines, the XY coordinates of the point the for which the elevation is desired.>
        'Return: The elevation of the polyline at the indicated XY coordinates
        '
        'Calls: IsFlatX, AzimuthX, DistanceX
        '
        'Called by: None
        '
        '                Revision 19.0
        '
        '========================================================================================================
        Dim Elev As Double = 0.0#
        Dim VtxPntA As PointXYZ
        Dim VtxPntB As PointXYZ

        ' A flat polyline returns its Z for any point. Otherwise each straight segment is tested
        ' and the last match wins. Arc segments are skipped, and a point on no segment returns 0.
        If IsFlatX = True Then
            Elev = _VtxPts(0).Z
        Else
            ' The Int16 counter overflows when there are more than 32,769 vertices.
            For I As Int16 = 0 To _VtxPts.Count - 2
                VtxPntA = _VtxPts(I)
                VtxPntB = _VtxPts(I + 1)
                If PntEqualX(VtxPntA, ChkPnt, False, 0.00000001) Then
                    Elev = VtxPntA.Z
                ElseIf PntEqualX(VtxPntB, ChkPnt, False, 0.00000001) Then
                    Elev = VtxPntB.Z
                ElseIf _HorBul(I) = 0.0# Then
                    Dim LineAz As Double = GenMath.AzimuthX(VtxPntA, VtxPntB)
                    Dim LineDst As Double = GenMath.DistanceX(VtxPntA, VtxPntB, False)
                    Dim PntAz As Double = GenMath.AzimuthX(VtxPntA, ChkPnt)
                    Dim PntDst As Double = GenMath.DistanceX(VtxPntA, ChkPnt, False)
                    ' A point counts as on the segment when its direction from A matches the
                    ' segment direction within 0.0001 and it is no farther from A than B is. For A
                    ' at Z 10, B at Z 20, LineDst 100 and PntDst 25, the result is 10 + 0.25 * 10
                    ' = 12.5.
                    If SupGenDouble.FuzzEqual(LineAz, PntAz, 0.0001) Then
                        If PntDst <= LineDst Then
                            Elev = VtxPntA.Z + ((PntDst / LineDst) * (VtxPntB.Z - VtxPntA.Z))
                        End If
                    End If
                End If
            Next
        End If
        Return Elev
    End Function
    ReadOnly Property EndPoint As PointXYZ
        Get
            Return _VtxPts(_VtxPts.Count - 1)
        End Get
    End Property
    ReadOnly Property HandleX As Long
        Get
            Return _Handle
        End Get
    End Property
    ''' <summary>
    ''' Default property: obj(I) reads or sets the bulge of the segment starting at vertex I.
    ''' </summary>
    Default Property HorBulX(VtxInd As Integer) As Double
        Get
            Return _HorBul(VtxInd)
        End Get
        Set(value As Double)
            _HorBul(VtxInd) = value
            _BndVal = False
        End Set
    End Property
    Function IndexOfX(ChkPnt As PointXYZ) As Integer
        Dim Result As Integer = -1
        ' Returns the first vertex within 0.00000001 of ChkPnt, or -1 when there is none.
        For I = 0 To _VtxPts.Count - 1
            If PntEqualX(ChkPnt, _VtxPts(I), False, 0.00000001) Then
                Result = I
                Exit For
            End If
        Next
        Return Result
    End Function
    Function IntersectWithX(LinObj As DsLineClass, Optional ValInt As List(Of Integer) = Nothing) As List(Of PointXYZ)
        '=======================================================================================================
        'Returns any intersection point with the given line object or an empty list if there is no intersects
        'with the line object. If ValInt contains a 1 then the function the beginning and ending point of the 
        'line object are considered valid if the polyline intersects them. If the polyline contains a 2 then the 
        'beginning and ending point of the polyline are considered valid intersection points. If ValInt contains
        'a 3 then both the line object and the polyline are considered to have infinite length for intersection
        '*purposes*. Having both a 1 and 2 in ValInt and returning the points are the same as having a 3 in the
        'list.
        '
        '<LinObj = THe line object whose intersection with this polyline object is sought.>
        '<ValInt = An optional parameter for passing a list of integers to determine what kind of intersections 
        '          are valid. Having a 1 in ValInt will treat the end points of the line as valid intersections
        '          and having 2 will cause the end points of the polyline as valid intersection points.
        '          Having a 3 will treat both the line and polyline as infinitely long for *intersection* 
        '          purposes. Having both a 1 and 2 and returning the results is the same as having 3.>
        'Return: A list of intersection points. Empty if there is no intersection.
        '
        'Calls: ObjIsectTwoX
        '
        'Called by: TrimObjectsX
        '
        '                Revision 19.0
        '
        '=======================================================================================================
        Dim IsctLst As New List(Of PointXYZ)
        Dim BlgCol As List(Of Double) = _HorBul
        Dim PntCol As List(Of PointXYZ) = _VtxPts
        ' For a closed polyline, copies get vertex 0 appended so the closing segment is tested
        ' too. Copying leaves the stored lists unchanged.
        If _Closed Then
            BlgCol = New List(Of Double)(_HorBul)
            PntCol = New List(Of PointXYZ)(_VtxPts)
            BlgCol.Add(_HorBul(0))
            PntCol.Add(_VtxPts(0))
        End If
        ' Without ValInt, only option 1 applies: the line's end points count as intersections.
        If ValInt Is Nothing Then ValInt = New List(Of Integer)({1})
        For I As Int32 = 0 To PntCol.Count - 2
            ' The line is passed with bulge 0, so it is always treated as straight.
            Dim NewIsctLst As List(Of PointXYZ) = ObjIsectTwoX(PntCol(I), PntCol(I + 1), BlgCol(I), LinObj.StartPoint, LinObj.EndPoint, 0.0#, ValInt)
            For Each IsctPt As PointXYZ In NewIsctLst
                ' A point already found on an earlier segment, such as a shared vertex, is added
                ' once, as judged by List.Contains.
                If Not IsctLst.Contains(IsctPt) Then IsctLst.Add(IsctPt)
            Next
        Next
        Return IsctLst
    End Function
    Function IntersectWithX(PlnObj As DsPolylineClass) As List(Of PointXYZ)
        '=======================================================================================================
        'Returns any intersection point with the given polyline object or an empty list if there is no intersects
        'with the polyline object.
        '
        '<PlnObj = THe polyline object whose intersection with this polyline object is sought.>
        'Return: A list of intersection points. Empty if there is no intersection.
        '
        'Calls: ObjIsectTwoX
        '
        'Called by: TrimObjectsX
        '
        '                Revision 19.0
        '
        '=======================================================================================================
        Dim IsctLst As New List(Of PointXYZ)
        Dim BlgSrcCol As List(Of Double) = _HorBul
        Dim PntSrcCol As List(Of PointXYZ) = _VtxPts
        If _Closed Then
            BlgSrcCol = New List(Of Double)(_HorBul)
            PntSrcCol = New List(Of PointXYZ)(_VtxPts)
            BlgSrcCol.Add(BlgSrcCol(0))
            PntSrcCol.Add(PntSrcCol(0))
        End If

        Dim BlgDstCol As List(Of Double) = PlnObj.BulgesX
        Dim PntDstCol As List(Of PointXYZ) = PlnObj.PointsX
        If PlnObj.ClosedX Then
            BlgDstCol = New List(Of Double)(PlnObj.BulgesX)
            PntDstCol = New List(Of PointXYZ)(PlnObj.PointsX)
            BlgDstCol.Add(BlgDstCol(0))
            PntDstCol.Add(PntDstCol(0))
        End If

        Dim ValInt As New List(Of Integer)({1})
        For I As Int32 = 0 To PntSrcCol.Count - 2
            ' Every segment pair is tested, so the cost grows with the product of the two segment
            ' counts.
            For J As Int32 = 0 To PntDstCol.Count - 2
                Dim NewIsctLst As List(Of PointXYZ) = ObjIsectTwoX(PntSrcCol(I), PntSrcCol(I + 1), BlgSrcCol(I), PntDstCol(J), PntDstCol(J + 1), BlgDstCol(J), ValInt)
                For Each IsctPt As PointXYZ In NewIsctLst
                    If Not IsctLst.Contains(IsctPt) Then IsctLst.Add(IsctPt)
                Next
            Next
        Next
        Return IsctLst
    End Function
    ReadOnly Property IsFlatX() As Boolean
        Get
            Dim Result As Boolean = True
            ' Zero or one vertex counts as flat. Z values are compared exactly, so any difference,
            ' however small, makes the polyline not flat.
            If _VtxPts.Count > 1 Then
                Dim Elev As Double = _VtxPts(0).Z
                For I = 0 To _VtxPts.Count - 1
                    If Math.Abs(_VtxPts(I).Z - Elev) > 0.0# Then
                        Result = False
                        Exit For
                    End If
                Next
            End If
            Return Result
        End Get
    End Property

    Function JoinPolyX(AddPln As DsPolylineClass) As Boolean
        '=============================================================================================================
        'Joins the polyline in AddPln to this polyline if this polyline is open and one of its end points is equal to
        'one of the end points of AddPln. AddPln is reversed when necessary so that the direction of this polyline is
        'kept.
        '
        '<AddPln = The polyline whose vertices, bulges and widths are to be added to this polyline.>
        '<Returns: True if the join was performed>
        '
        '                Revision 18.1
        '
        '=============================================================================================================
        Dim Result As Boolean = False
        ' AddPln(I) below reads a bulge through the default property HorBulX.
        Dim PrvVtxCnt As Integer = Me.CountX
        ' A closed polyline is never joined, and False is returned.
        If ClosedX = False Then
            ' End to start: the shared vertex is not repeated. This polyline's last bulge, unused
            ' while open, takes the bulge of AddPln's first segment. The shared vertex keeps this
            ' polyline's widths.
            If PntEqualX(EndPoint, AddPln.StartPoint, False, 0.00000001) Then
                _HorBul(PrvVtxCnt - 1) = CType(AddPln(0), Double)
                For I As Integer = 1 To AddPln.CountX - 1
                    _VtxPts.Add(AddPln.PointX(I))
                    _HorBul.Add(0.0#)
                    ' After the Add, index PrvVtxCnt + I - 1 is the new last slot, so the 0
                    ' placeholder is replaced at once by AddPln's bulge.
                    _HorBul(PrvVtxCnt + I - 1) = CType(AddPln(I), Double)
                    _WidBeg.Add(AddPln.WidBegX(I))
                    _WidEnd.Add(AddPln.WidEndX(I))
                Next
                Result = True
            ElseIf PntEqualX(Me.StartPoint, AddPln.EndPoint, False, 0.00000001) Then
                For I As Integer = AddPln.CountX - 2 To 0 Step -1
                    _VtxPts.Insert(0, AddPln.PointX(I))
                    _HorBul.Insert(0, CType(AddPln(I), Double))
                    _WidBeg.Insert(0, AddPln.WidBegX(I))
                    _WidEnd.Insert(0, AddPln.WidEndX(I))
                Next
                Result = True
            ElseIf PntEqualX(Me.EndPoint, AddPln.EndPoint, False, 0.00000001) Then
                ' ReverseX changes AddPln itself, so the caller's object is left reversed after
                ' this join.
                AddPln.ReverseX()
                _HorBul(PrvVtxCnt - 1) = CType(AddPln(0), Double)
                For I As Integer = 1 To AddPln.CountX - 1
                    _VtxPts.Add(AddPln.PointX(I))
                    _HorBul.Add(0.0#)
                    _HorBul(PrvVtxCnt + I - 1) = CType(AddPln(I), Double)
                    _WidBeg.Add(AddPln.WidBegX(I))
                    _WidEnd.Add(AddPln.WidEndX(I))
                Next
                Result = True
            ElseIf PntEqualX(Me.StartPoint, AddPln.StartPoint, False, 0.00000001) Then
                AddPln.ReverseX()
                For I As Integer = AddPln.CountX - 2 To 0 Step -1
                    _VtxPts.Insert(0, AddPln.PointX(I))
                    _HorBul.Insert(0, CType(AddPln(I), Double))
                    _WidBeg.Insert(0, AddPln.WidBegX(I))
                    _WidEnd.Insert(0, AddPln.WidEndX(I))
                Next
                Result = True
            End If
        End If
        _BndVal = False
        Return Result
    End Function
    Property LayerX() As String
        Get
            Return _Layer
        End Get
        Set(value As String)
            _Layer = value
        End Set
    End Property

    Sub New(AcdHnd As Long)
        _VtxPts = New List(Of PointXYZ)
        _HorBul = New List(Of Double)
        _WidBeg = New List(Of Double)
        _WidEnd = New List(Of Double)
        _XdaLst = New List(Of String)
        Dim Pln As New DsPolylineX
        PolyGetX(AcdHnd, Pln)
        ' The bulge and width arrays are read with the vertex index, so they must be at least as
        ' long as VtxPts.
        For I = 0 To Pln.VtxPts.Length - 1
            _VtxPts.Add(Pln.VtxPts(I))
            _HorBul.Add(Pln.HorBul(I))
            _WidBeg.Add(Pln.WidBeg(I))
            _WidEnd.Add(Pln.WidEnd(I))
        Next
        ' Keeping the handle lets UpdateDrawingX write the edits back to the same entity.
        _Handle = AcdHnd
        _Color = Pln.Color
        _Closed = Pln.Closed
        _Layer = Pln.Layer
        _Linetype = Pln.Linetype
        _LtypeGen = Pln.LtypeGen
        _Thickness = Pln.Thickness
        _Type = Pln.Type
        _Width = Pln.Width
        _XdaLst = Pln.XdaLst
        _BndVal = False
    End Sub
    Sub New(PntLst As List(Of PointXYZ))
        '=================================================================================================================
        'Creates a new polyline object with all the points (bulge=0) in the order and as such as they appear in PntLst.
        'If every point in PntLst is the same elevation (Z ordinate) then a flat polyline is created. If not all the 
        'points in PntLst are the same elevation then a special 3D polyline is created. This object can be added to a 
        'TypeDrawingX object and have an entire complex of lines and arcs treated as a single entity independent of the 
        'TypeDrawing object for edits. For example, interval points could easily be inserted into the polyline class 
        'object and then inserted into a complex of lines and arcs already made in the drawing instruction set without
        'the need to know which arc or line the new point breaks.
        '
        '<PntLst = A list of vertex points to be contained in the new polyline. Can not be zero length.>
        '
        '                Revision 19.0
        '
        '=================================================================================================================
        _VtxPts = New List(Of PointXYZ)
        _HorBul = New List(Of Double)
        _WidBeg = New List(Of Double)
        _WidEnd = New List(Of Double)
        _XdaLst = New List(Of String)
        ' PntLst itself is kept, not copied, so later changes to it by the caller change this
        ' polyline. _Handle stays 0 until AddToDrawingX stores one.
        _VtxPts = PntLst
        _HorBul = New List(Of Double)
        _WidBeg = New List(Of Double)
        _WidEnd = New List(Of Double)
        For I = 0 To PntLst.Count - 1
            _HorBul.Add(0)
            _WidBeg.Add(0)
            _WidEnd.Add(0)
        Next
        ' _Type is 0 when every Z matches and 3 otherwise.
        _Type = IIf(IsFlatX, 0, 3)
        _Color = -256
        _Linetype = "Continuous"
        _BndVal = False
    End Sub
    Sub New(HndCol As List(Of Long))
        '======================================================================================================================
        'Creates a new polyline object with all the points (bulge=0) of the elements of the lines and arcs in the 
        'drawing indicated by the column of handles passed in HndCol. If all the lines and arcs in HndCol are flat and
        'all the points are the same elevation then a flat polyline is created. If not all the lines and arcs in the 
        'column of handles are the same elevation then a special 3D polyline is created. This object can be added to 
        'a TypeDrawingX object and have an entire complex of lines and arces treated as a single entity independent of
        'the TypeDrawing object for edits. For example, interval points could easily be inserted into the polyline class
        'object and then inserted into a TypeDrawination object without the need to know which arc or line the new 
        'point breaks.
        '
        '<HndCol = A list of handles to different lines and arcs in the drawing the points of which are to be 
        '          retained after creating the polyline. This class is not a way to have a multi-loop object. The 
        '          way the class works is that the handles are gathered by the user and then are arranged in no 
        '          particular order. THe points of those lines and arces are added in any order to the column of 
        '          the polyline without regard to which line or arc they belonged to. As soon as the line or arc is
        '          closed, it is considered to have been created and the class is Closed (..ClosedX will be set to 
        '          True). The class will then *ignore* any other handles it finds and not incorporate their data into
        '          the class object. The data is kept in the order that one would go about generate the points of 
        '          perimeter of the line and arc starting with the first point. So, when stepping through the polyline
        '          vertex points one generates (forward) the entire perimeter of the polyline complex without regard 
        '         to line or arc defination.
        '
        '                Revision 19.0
        '
        '======================================================================================================================
        _VtxPts = New List(Of PointXYZ)
        _HorBul = New List(Of Double)
        _WidBeg = New List(Of Double)
        _WidEnd = New List(Of Double)
        _XdaLst = New List(Of String)
        Dim Arc As New DsArcX
        Dim Lin As New DsLineX
        Dim PtdCnt As Int32 = -1
        Dim ArcLst As New List(Of DsArcX)
        Dim TmpDim As Int32 = HndCol.Count
        Dim BegPnt(0 To TmpDim - 1) As PointXYZ
        Dim EndPnt(0 To TmpDim - 1) As PointXYZ
        Dim Bulg(0 To TmpDim - 1) As Double
        For Each Ent As Long In HndCol
            Dim EntTyp As String = ObjTypeX(Ent)
            ' Only handles whose type is "Line" are collected; every other handle is skipped.
            ' PtdCnt ends as the index of the last collected line, or -1 when there is none.
            Select Case EntTyp
                Case "Line"
                    LineGetX(Ent, Lin)
                    PtdCnt += 1
                    BegPnt(PtdCnt) = Lin.BegPnt
                    EndPnt(PtdCnt) = Lin.EndPnt
                    Bulg(PtdCnt) = 0
            End Select
        Next
        Dim Used(0 To PtdCnt) As Boolean
        ' N chained lines give at most N + 1 vertices. For example, 3 lines give PtdCnt = 2 and 4
        ' slots.
        ResizeX(PtdCnt + 2)
        ' The first collected line seeds the chain, so HndCol must hold at least one line handle
        ' or BegPnt(0) fails.
        _VtxPts(0) = BegPnt(0)
        _VtxPts(1) = EndPnt(0)
        _HorBul(0) = Bulg(0)
        Used(0) = True
        Dim CurCnt As Long = 1
        Dim Done As Boolean
        Dim NewPt As Boolean
        ' Each pass attaches the first unused line that touches either end of the chain, flipping
        ' it when its end point is the one that touches. Passes repeat until one adds nothing, so
        ' lines that never connect are left out.
        Do
            NewPt = False
            For Ptd = 1 To PtdCnt
                If Used(Ptd) = False Then
                    If PntEqualX(BegPnt(Ptd), _VtxPts(CurCnt), True, 0.00000001) Then
                        CurCnt += 1
                        _VtxPts(CurCnt) = EndPnt(Ptd)
                        _HorBul(CurCnt - 1) = Bulg(Ptd)
                        Used(Ptd) = True
                        NewPt = True
                        Exit For
                    ElseIf PntEqualX(EndPnt(Ptd), _VtxPts(0), True, 0.00000001) Then
                        CurCnt += 1
                        For I As Integer = CurCnt To 1 Step -1
                            _VtxPts(I) = _VtxPts(I - 1)
                            _HorBul(I) = _HorBul(I - 1)
                        Next
                        _VtxPts(0) = BegPnt(Ptd)
                        _HorBul(0) = Bulg(Ptd)
                        Used(Ptd) = True
                        NewPt = True
                        Exit For
                    ElseIf PntEqualX(EndPnt(Ptd), _VtxPts(CurCnt), True, 0.00000001) Then
                        CurCnt += 1
                        _VtxPts(CurCnt) = BegPnt(Ptd)
                        _HorBul(CurCnt - 1) = Bulg(Ptd)
                        Used(Ptd) = True
                        NewPt = True
                        Exit For
                    ElseIf PntEqualX(BegPnt(Ptd), _VtxPts(0), True, 0.00000001) Then
                        CurCnt += 1
                        For I As Integer = CurCnt To 1 Step -1
                            _VtxPts(I) = _VtxPts(I - 1)
                            _HorBul(I) = _HorBul(I - 1)
                        Next
                        _VtxPts(0) = EndPnt(Ptd)
                        _HorBul(0) = Bulg(Ptd)
                        Used(Ptd) = True
                        NewPt = True
                        Exit For
                    End If
                End If
            Next Ptd
            If NewPt = False Then Done = True
        Loop Until Done = True
        If CurCnt > 1 Then
            For I As Int32 = 0 To CurCnt - 1
                If _HorBul(I) <> 0.0# Then
                    Dim BegVtx As PointXYZ = _VtxPts(I)
                    Dim EndVtx As PointXYZ = _VtxPts(I + 1)
                    For Each AddArc As DsArcX In ArcLst
                        If PntEqualX(AddArc.BegPnt, EndVtx, False, 0.00000001) AndAlso PntEqualX(AddArc.EndPnt, BegVtx, False, 0.00000001) Then
                            _HorBul(I) = 0.0# - _HorBul(I)
                        End If
                    Next
                End If
            Next
            ' A chain that returns to its first point is closed. Lowering CurCnt makes the resize
            ' below one slot shorter, dropping the last slot. For example, four lines forming a
            ' square give five vertices, then four.
            If PntEqualX(_VtxPts(CurCnt), _VtxPts(0), False, 0.00000001) Then
                _Closed = True
                CurCnt -= 1
            End If
            ResizeX(CInt(CurCnt) + 1)
        End If
        _Color = -256
        _Linetype = "Continuous"
        _BndVal = False
    End Sub
    Property OriginX() As PointXYZ
        '===================================================================================
        'This property sets or gets the 3D Cartesian coordinate location of Zero degrees 
        'which is the origin of a polyline in 3D as well as 2D. It is stored as the 
        'first point in the polyline. When set on a closed polyline, the numerical order
        'is maintined. The vertex nearest to the given point in the XY plane becomes the
        'first point and the points before it are shifted toward the end of the list.
        '
        'Note: In the case of a setting the property, the geometry of the polyline is
        '      technically not changed. However, the order of the point numbers is
        '      changed.
        'Calls: System.Math.Sqrt
        '
        '                Revision 19.0
        '
        '===================================================================================
        Get
            Return _VtxPts(0)
        End Get
        Set(OrgPnt As PointXYZ)
            ' Only closed polylines are changed; on an open one the set does nothing. The vertex
            ' nearest OrgPnt in the XY plane wins, with the lowest index winning ties because the
            ' test is strictly less than.
            If _Closed Then
                Dim TotPts As Integer = _VtxPts.Count
                Dim NewPnts(0 To TotPts - 1) As PointXYZ
                Dim NewHor(0 To TotPts - 1) As Double
                Dim NewBgW(0 To TotPts - 1) As Double
                Dim NewEdW(0 To TotPts - 1) As Double
                Dim FndInd As Integer = 0
                Dim MinDiv As Double = Double.MaxValue
                For I As Integer = 0 To TotPts - 1
                    Dim DifX As Double = System.Math.Abs(OrgPnt.X - _VtxPts(I).X)
                    Dim DifY As Double = System.Math.Abs(OrgPnt.Y - _VtxPts(I).Y)
                    Dim Dist As Double = System.Math.Sqrt((DifX * DifX) + (DifY * DifY))
                    If Dist < MinDiv Then
                        FndInd = I
                        MinDiv = Dist
                    End If
                Next

                ' The rotation keeps each bulge and width with its vertex. With 5 vertices and
                ' FndInd = 2 the new order is 2, 3, 4, 0, 1.
                Dim NwPntInd As Integer = 0
                For I = FndInd To TotPts - 1
                    NewPnts(NwPntInd) = _VtxPts(I)
                    NewHor(NwPntInd) = _HorBul(I)
                    NewBgW(NwPntInd) = _WidBeg(I)
                    NewEdW(NwPntInd) = _WidEnd(I)
                    NwPntInd += 1
                Next
                For I = 0 To FndInd - 1
                    NewPnts(NwPntInd) = _VtxPts(I)
                    NewHor(NwPntInd) = _HorBul(I)
                    NewBgW(NwPntInd) = _WidBeg(I)
                    NewEdW(NwPntInd) = _WidEnd(I)
                    NwPntInd += 1
                Next
                ' New lists are created, so lists obtained earlier from PointsX or BulgesX no
                ' longer follow this object.
                _VtxPts = New List(Of PointXYZ)(NewPnts)
                _HorBul = New List(Of Double)(NewHor)
                _WidBeg = New List(Of Double)(NewBgW)
                _WidEnd = New List(Of Double)(NewEdW)
            End If
        End Set
    End Property
    Property PointX(VtxInd As Integer) As PointXYZ
        Get
            Return _VtxPts(VtxInd)
        End Get
        Set(NewVal As PointXYZ)
            _VtxPts(VtxInd) = NewVal
            _BndVal = False
        End Set
    End Property
    Property PointsX As List(Of PointXYZ)
        '==========================================================================================
        'This property retrieves or assigns the vertex points of the polyline. When a list with a
        'different number of points is assigned, the bulges and widths are reset to zero.
        '
        '                Revision 19.0
        '
        '==========================================================================================
        Get
            Return _VtxPts
        End Get
        Set(Value As List(Of PointXYZ))
            ' When the count changes, bulges and widths are reset to zero. With the same count,
            ' the old values stay and apply to the new points. Value is kept, not copied.
            If Value.Count <> _VtxPts.Count Then
                Dim AllDub(0 To Value.Count - 1) As Double
                _HorBul = New List(Of Double)(AllDub)
                _WidBeg = New List(Of Double)(AllDub)
                _WidEnd = New List(Of Double)(AllDub)
            End If
            _VtxPts = Value
            _BndVal = False
        End Set
    End Property
    ''' <summary>
    ''' Grows by appending default points and zero bulges and widths, or shrinks by cutting entries
    ''' from the end. Existing entries keep their index.
    ''' </summary>
    Sub ResizeX(NumPts As Integer)
        Dim PrvCnt As Integer = _VtxPts.Count
        Dim Diff As Integer = NumPts - PrvCnt
        If Diff > 0 Then
            For I = 1 To Diff
                _VtxPts.Add(Nothing)
                _HorBul.Add(Nothing)
                _WidBeg.Add(Nothing)
                _WidEnd.Add(Nothing)
            Next
        ElseIf Diff < 0 Then
            Dim NegDim As Integer = Math.Abs(Diff)
            _VtxPts.RemoveRange(PrvCnt - NegDim, NegDim)
            _HorBul.RemoveRange(PrvCnt - NegDim, NegDim)
            _WidBeg.RemoveRange(PrvCnt - NegDim, NegDim)
            _WidEnd.RemoveRange(PrvCnt - NegDim, NegDim)
        End If
        _BndVal = False
    End Sub
    ''' <summary>
    ''' Reverses the vertex order. Each segment is now walked the other way, so it takes the bulge
    ''' of the old segment that ended at that vertex, passed through SupGenDouble.Inverted, with its
    ''' start and end widths swapped. For A, B, C with bulges b0, b1, b2 the result is C, B, A with
    ''' Inverted(b1), Inverted(b0), Inverted(b2).
    ''' </summary>
    Sub ReverseX()
        Dim OrgOrg As PointXYZ = _VtxPts(0)
        Dim TotPts As Integer = _VtxPts.Count
        Dim NewPnts(0 To TotPts - 1) As PointXYZ
        Dim NewHor(0 To TotPts - 1) As Double
        Dim NewBgW(0 To TotPts - 1) As Double
        Dim NewEdW(0 To TotPts - 1) As Double
        For I As Integer = 0 To TotPts - 1
            NewPnts(I) = _VtxPts(TotPts - I - 1)
            ' The last entry keeps the old last entry. For a closed polyline that is the closing
            ' segment C to A, now walked A to C.
            If I < TotPts - 1 Then
                NewHor(I) = SupGenDouble.Inverted(_HorBul(TotPts - I - 2))
            Else
                NewHor(I) = SupGenDouble.Inverted(_HorBul(TotPts - 1))
            End If

            If I < TotPts - 1 Then
                NewBgW(I) = _WidEnd(TotPts - I - 2)
                NewEdW(I) = _WidBeg(TotPts - I - 2)
            Else
                NewBgW(I) = _WidEnd(TotPts - 1)
                NewEdW(I) = _WidBeg(TotPts - 1)
            End If

        Next
        _VtxPts = New List(Of PointXYZ)(NewPnts)
        _HorBul = New List(Of Double)(NewHor)
        _WidBeg = New List(Of Double)(NewBgW)
        _WidEnd = New List(Of Double)(NewEdW)
        ' Setting OriginX only acts on closed polylines. It rotates the old first vertex back to
        ' the front, giving A, C, B. An open polyline ends up starting at its old end point.
        OriginX = OrgOrg
    End Sub
    ReadOnly Property StartPoint As PointXYZ
        Get
            Return _VtxPts(0)
        End Get
    End Property
    Property TypeX As Byte
        Get
            Return _Type
        End Get
        Set(value As Byte)
            _Type = value
        End Set
    End Property
    ''' <summary>
    ''' Writes the current data to the entity at _Handle. The object must therefore come from a
    ''' drawing handle or a successful AddToDrawingX.
    ''' </summary>
    Function UpdateDrawingX() As Boolean
        Dim NwObj As New DsPolylineX
        PolylineResizeX(NwObj, _VtxPts.Count, False)
        NwObj.VtxPts = _VtxPts.ToArray
        NwObj.HorBul = _HorBul.ToArray
        NwObj.WidBeg = _WidBeg.ToArray
        NwObj.WidEnd = _WidEnd.ToArray
        NwObj.Closed = _Closed
        NwObj.Color = _Color
        NwObj.Layer = _Layer
        NwObj.Linetype = _Linetype
        NwObj.LtypeGen = _LtypeGen
        NwObj.Thickness = _Thickness
        NwObj.Type = _Type
        NwObj.Width = _Width
        Return PolyUpdateX(_Handle, NwObj)

    End Function
    Property WidBegX(VtxInd As Integer) As Double
        Get
            Return _WidBeg(VtxInd)
        End Get
        Set(value As Double)
            _WidBeg(VtxInd) = value
        End Set
    End Property
    Property WidEndX(VtxInd As Integer) As Double
        Get
            Return _WidEnd(VtxInd)
        End Get
        Set(value As Double)
            _WidEnd(VtxInd) = value
        End Set
    End Property
End Class
