' Helpers for Teigha database curves that measure, sample, flatten, offset and rebuild them. Most
' functions walk a curve by parameter: whole steps give vertices and half steps give segment
' middles. This fits curves whose vertex i sits at parameter i, such as polylines. Sloped or
' non-planar curves are first projected onto the WCS XY plane through Flattened or
' GetProjectedCurve, and each function disposes the temporary curve it made. Offsets is the only
' member that appends entities to the database, and its Polyline branch needs an open top
' transaction.
Imports Teigha.DatabaseServices
Imports Teigha.ApplicationServices
Imports Teigha.GraphicsInterface
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.Runtime


Public Module SupExtCurve
    ''' <summary>
    ''' Comma-separated curve class names; CurveSelect differs only in listing LwPolyline where this
    ''' list has Polyline.
    ''' </summary>
    Public CurveTypes As String = "Arc,Circle,Ellipse,FeatureLine," &
        "Line,Mline,Polyline,Polyline2d," &
        "Polyline3d,Ray,Spline,Xline"

    Public CurveSelect As String = "Arc,Circle,Ellipse,FeatureLine," &
       "Line,Mline,LwPolyline,Polyline2d," &
       "Polyline3d,Ray,Spline,Xline"

    ''' <summary>
    ''' Plan area of a curve. The native Area is used only when the curve is planar and its extents
    ''' have equal minimum and maximum Z, meaning it lies flat at one elevation.
    ''' </summary>
    Public Function Area2D(ByVal CrvObj As Curve) As Double
        Area2D = 0.0

        If CrvObj.IsPlanar = True AndAlso CrvObj.GeometricExtents.MinPoint.Z = CrvObj.GeometricExtents.MaxPoint.Z Then
            Return (CrvObj.Area)
        Else
            ' A non-planar or sloped curve is projected onto the WCS XY plane along Z, and the area
            ' of that projection is returned.
            Dim Nrm As New Vector3d(0.0, 0.0, 1.0)
            Dim Org As New Point3d(0.0, 0.0, 0.0)
            Dim Pln As New Plane(Org, Nrm)

            ' The projected curve is a new object outside the database, so Using disposes it once
            ' its area has been read.
            Using AreCrv As Curve = CrvObj.GetProjectedCurve(Pln, Nrm)
                Return AreCrv.Area
            End Using

        End If

    End Function

    ''' <summary>
    ''' Distance along the curve between two points. Each point is turned into a parameter and then
    ''' into a distance from the start. The absolute difference makes argument order irrelevant; for
    ''' example, 12.5 and 4.0 give 8.5. Both points are expected to lie on the curve.
    ''' </summary>
    Public Function Between(ByVal CrvObj As Curve,
                            ByVal BegPnt As Point3d,
                            ByVal EndPnt As Point3d) As Double
        Dim BegPar As Double = CrvObj.GetParameterAtPoint(BegPnt)
        Dim EndPar As Double = CrvObj.GetParameterAtPoint(EndPnt)
        Dim BegLen As Double = CrvObj.GetDistanceAtParameter(BegPar)
        Dim EndLen As Double = CrvObj.GetDistanceAtParameter(EndPar)

        Between = Math.Abs(SupGenDouble.Subtract(EndLen, BegLen))

    End Function


    Public Function DeCurved(ByVal CrvObj As Curve, Optional ByVal MidOrd As Double = 0.1) As List(Of Point3d)
        DeCurved = New List(Of Point3d)

        ' Any class whose name ends in "Arc" takes this branch. The arc is rebuilt through start,
        ' mid-parameter and end points, which fixes the same circle, and it is then sampled by
        ' SupExtCircularArc.Points using MidOrd.
        If CrvObj.GetType.ToString.EndsWith("Arc") Then
            DeCurved.Add(CrvObj.StartPoint)
            Dim MidPnt As Point3d = CrvObj.GetPointAtParameter((CrvObj.StartParam + CrvObj.EndParam) * 0.5)

            Using CirArc As New CircularArc3d(CrvObj.StartPoint, MidPnt, CrvObj.EndPoint)
                DeCurved.AddRange(SupExtCircularArc.Points(CirArc, MidOrd).ToArray)
            End Using

            DeCurved.Add(CrvObj.EndPoint)

        Else
            ' Bulged polylines are walked in half-parameter steps. A half step records MidPnt, the
            ' middle of the segment. A whole step reaches a vertex and closes the segment from
            ' PrvPnt through MidPnt to EndPnt.
            If TypeOf CrvObj Is Polyline AndAlso CType(CrvObj, Polyline).HasBulges = True Then
                'not an arc by contains BULGES
                DeCurved.Add(CrvObj.StartPoint)
                Dim PlyObj As Polyline = CType(CrvObj, Polyline)
                Dim PrvPnt As Point3d = CrvObj.StartPoint
                Dim MidPnt As Point3d
                Dim EndPnt As Point3d

                ' Example: an open polyline with three vertices has EndParam 2, so BegPar takes
                ' 0.5, 1.0, 1.5 and 2.0. The values 0.5 and 1.5 set midpoints, and 1.0 and 2.0
                ' emit vertices.
                For BegPar As Double = CrvObj.StartParam + 0.5 To CrvObj.EndParam Step 0.5

                    If SupGenDouble.Remainder(BegPar, 1.0) = 0.0 Then
                        EndPnt = CrvObj.GetPointAtParameter(BegPar)

                        ' A vertex equal to the last stored point marks a zero-length segment and
                        ' is skipped. Below, a segment whose midpoint makes a 180 degree angle,
                        ' within 0.0001, with its ends is straight and gets no arc points.
                        If DeCurved.Item(DeCurved.Count - 1).IsEqualTo(EndPnt) = False Then
                            'ensure that midpoint is not on the straight line between

                            If SupGenDouble.FuzzEqual(SupGenMath.Angle3P(MidPnt, PrvPnt, EndPnt, True), 180.0, 0.0001) = False Then
                                Using CirArc As New CircularArc3d(PrvPnt, MidPnt, EndPnt)
                                    ' Arcs for which SupExtCircularArc.BulgeFactor returns 1
                                    ' within 1e-8 add no intermediate points here; only the end
                                    ' vertex below is stored.
                                    If SupGenDouble.FuzzEqual(SupExtCircularArc.BulgeFactor(CirArc), 1.0, 0.00000001) = False Then
                                        DeCurved.AddRange(SupExtCircularArc.Points(CirArc, MidOrd).ToArray)
                                    End If
                                End Using
                            End If

                            ' Each vertex is stored after its segment's points, and PrvPnt moves
                            ' on so the next segment starts there.
                            DeCurved.Add(EndPnt)
                            PrvPnt = EndPnt
                        End If

                    Else
                        'check for a zero bulge factor at current vertex
                        If PlyObj.GetBulgeAt(CInt(Fix(BegPar))).Equals(0.0) = True Then
                            ' On a straight segment, BegPar + 0.5 is the next vertex, and MidPnt
                            ' is the chord's halfway point. That keeps the 180 degree test above
                            ' true for this segment.
                            EndPnt = CrvObj.GetPointAtParameter(BegPar + 0.5)
                            MidPnt = SupExtPoint3d.HalfWayTo(PrvPnt, EndPnt)
                        Else
                            ' On a bulged segment, the half-parameter point lies on the arc and
                            ' serves as the third point defining it.
                            MidPnt = CrvObj.GetPointAtParameter(BegPar)
                        End If


                    End If

                Next

            Else
                'not a polyline with bulges
                For ParVal As Double = CrvObj.StartParam To CrvObj.EndParam
                    ' Only whole-parameter steps are sampled, so a fractional EndParam is never
                    ' reached here. The end point is therefore appended below.
                    DeCurved.Add(CrvObj.GetPointAtParameter(ParVal))
                Next

            End If

            ' The end point is added only when the list does not already hold it, which avoids a
            ' duplicate when EndParam is whole.
            If DeCurved.Contains(CrvObj.EndPoint) = False Then DeCurved.Add(CrvObj.EndPoint)

            Return DeCurved
        End If

    End Function

    ''' <summary>
    ''' Points of the original curve, ordered by 3D distance along it, with extra points inserted so
    ''' that gaps measured on the flattened curve come near TarDis. SelDic keys the flattened
    ''' vertices by flattened distance. PntDic keys the original vertices by 3D distance, and the
    ''' insert points are merged into it at the end.
    ''' </summary>
    Public Function Densified(ByVal CrvObj As Curve, ByVal TarDis As Double) As List(Of Point3d)
        Dim SelPnt As KeyValuePair(Of Double, Point3d)
        Dim KyVal As Double
        Dim SegCnt As Integer
        Dim KyPre As Double
        Densified = New List(Of Point3d)

        Dim FlaObj As Curve = Flattened(CrvObj)
        Dim PntDic As New SortedDictionary(Of Double, Point3d)
        Dim SelDic As New SortedDictionary(Of Double, Point3d)

        For ParVal As Double = FlaObj.StartParam To FlaObj.EndParam
            Dim KeyDis As Double = FlaObj.GetDistanceAtParameter(ParVal) 'control key value
            ' The same parameter is used on both curves. This relies on flattening keeping vertex
            ' i at parameter i.
            Dim KeyLen As Double = CrvObj.GetDistanceAtParameter(ParVal)

            ' Equal distances from zero-length segments keep only the first point, because the
            ' dictionary keys must be unique.
            If SelDic.ContainsKey(KeyDis) = False Then SelDic.Add(KeyDis, FlaObj.GetPointAtParameter(ParVal))
            If PntDic.ContainsKey(KeyLen) = False Then PntDic.Add(KeyLen, CrvObj.GetPointAtParameter(ParVal))
        Next

        Dim InsDic As New Dictionary(Of Double, Point3d)
        Dim KeyPar As Double = 0.0
        ' -1 marks that there is no previous key yet; real distances are never negative.
        KyPre = -1.0

        'determine insert points if any, fill into control
        For Each SelPar As KeyValuePair(Of Double, Point3d) In SelDic
            If KyPre > -1.0 Then 'after First value
                KyVal = SelPar.Key 'current Key
                ' Example: a gap of 25 with TarDis 10 gives CInt(2.5) = 2 under banker's rounding,
                ' so StpVal is 12.5. The loop then runs from KyPre + 12.5 to KyVal - 0.01, adding
                ' one point in the middle. The 0.01 margin keeps the closing vertex from being
                ' added again.
                SegCnt = CInt((KyVal - KyPre) / TarDis) 'number of ins pnts

                If SegCnt > 0 Then
                    Dim StpVal As Double = (KyVal - KyPre) / SegCnt
                    For SegVal As Double = KyPre + StpVal To KyVal - 0.01 Step StpVal
                        ' Insert distances at or beyond the plan length are dropped, because
                        ' GetParameterAtDistance needs a distance on the curve.
                        If SegVal < (Length2D(FlaObj)) Then
                            KeyPar = FlaObj.GetParameterAtDistance(SegVal)
                            ' The insert is located on the flattened curve and then taken at the
                            ' same parameter on the original curve, so it keeps the original
                            ' elevation.
                            If InsDic.ContainsKey(SegVal) = False Then InsDic.Add(SegVal, CrvObj.GetPointAtParameter(KeyPar))
                        End If
                    Next

                End If
            End If

            KyPre = SelPar.Key 'set to current

        Next

        For Each InsPar As KeyValuePair(Of Double, Point3d) In InsDic
            ' Inserts are re-keyed by 3D distance, so the sorted dictionary places them in order
            ' among the original vertices.
            Dim InsLen As Double = CrvObj.GetDistAtPoint(InsPar.Value)
            If PntDic.ContainsKey(InsLen) = False Then PntDic.Add(InsLen, InsPar.Value)
        Next

        For Each SelPnt In PntDic
            Densified.Add(SelPnt.Value)
        Next

        FlaObj.Dispose()

    End Function

    ''' <summary>
    ''' Azimuth, computed by SupGenMath.Azimuth, of the curve at the point closest to ChkPnt. A
    ''' second point is sampled SegFac in parameter ahead, or behind at the end. Non-planar curves
    ''' are flattened first, so the direction is measured in plan.
    ''' </summary>
    Public Function DirectionAtPoint(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d, Optional ByVal SegFac As Double = 0.01) As Double
        DirectionAtPoint = Double.NaN

        Dim FlaObj As Curve = Nothing
        If CrvObj.IsPlanar = False Then
            FlaObj = SupExtCurve.Flattened(CrvObj)
            CrvObj = FlaObj
        End If
        Dim OfsPnt As Point3d = CrvObj.GetClosestPointTo(ChkPnt, False)
        Dim OfsPar As Double = CrvObj.GetParameterAtPoint(OfsPnt)
        Dim DirPnt As Point3d

        If SupGenDouble.FuzzEqual(OfsPar, 0.0, 0.00000001) = True Then
            Dim NxtPar As Double = OfsPar + SegFac
            DirPnt = CrvObj.GetPointAtParameter(NxtPar)
            DirectionAtPoint = SupGenMath.Azimuth(OfsPnt, DirPnt)

        ElseIf SupGenDouble.FuzzEqual(OfsPar, CrvObj.EndParam, 0.00000001) = True Then
            ' Stepping forward at the end parameter would leave the curve, so a point behind is
            ' used. The azimuth still runs from the earlier point to the later one; for example,
            ' with EndParam 3 the sample is at 2.99.
            Dim PrvPar As Double = OfsPar - SegFac
            DirPnt = CrvObj.GetPointAtParameter(PrvPar)
            DirectionAtPoint = SupGenMath.Azimuth(DirPnt, OfsPnt)

        Else
            Dim NxtPar As Double = OfsPar + SegFac
            DirPnt = CrvObj.GetPointAtParameter(NxtPar)
            DirectionAtPoint = SupGenMath.Azimuth(OfsPnt, DirPnt)

        End If

        If FlaObj IsNot Nothing Then FlaObj.Dispose()

    End Function

    ''' <summary>
    ''' True when every vertex of SecObj passes SupExtPoint3d.Encloses against the vertex list of
    ''' PriObj. Only vertices at whole parameters are compared, so curved edges of either curve
    ''' count as chords.
    ''' </summary>
    Public Function Encloses(ByVal PriObj As Curve,
                             ByVal SecObj As Curve) As Boolean

        Dim BndLst As New List(Of Boolean)
        Dim PriPnt As List(Of Point3d) = Points(PriObj)
        Dim SecPnt As List(Of Point3d) = Points(SecObj)

        For Each ChkPnt As Point3d In SecPnt
            BndLst.Add(SupExtPoint3d.Encloses(PriPnt, ChkPnt))

        Next

        Encloses = SupExtBoolean.AllTrue(BndLst)

    End Function

    ''' <summary>
    ''' Z of the curve point nearest ChkPnt. The nearest-point search is in 3D, so ChkPnt's own Z
    ''' can change which point is chosen.
    ''' </summary>
    Public Function ElevationAtPoint(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d) As Double

        Dim OfsPnt As Point3d
        Dim OfsPar As Double
        OfsPnt = CrvObj.GetClosestPointTo(ChkPnt, False)
        OfsPar = CrvObj.GetParameterAtPoint(OfsPnt)

        Dim DirPnt As Point3d = CrvObj.GetPointAtParameter(OfsPar)
        ElevationAtPoint = DirPnt.Z

    End Function

    ''' <summary>
    ''' Returns a new curve lying flat, and the caller must dispose it. A Polyline3d is rebuilt as a
    ''' simple Polyline2d from its vertices set to elevation 0. Other curves are cloned or
    ''' projected.
    ''' </summary>
    Public Function Flattened(ByVal CrvObj As Curve) As Curve
        'returns a flattened version of the curveobject
        Flattened = Nothing

        Select Case CrvObj.GetType.Name
            Case "Polyline3d"
                Dim FloPts As List(Of Point3d) = SupExtPoint3d.Flattened(Points(CrvObj), 0.0)
                Flattened = New Polyline2d(Poly2dType.SimplePoly, SupExtPntCollection.ToCollection(FloPts), 0.0, CrvObj.Closed, 0.0, 0.0, Nothing)

            Case Else
                ' With zero depth the curve is already horizontal. The clone is lowered by its
                ' minimum Z, so a curve at Z 12.3 moves by -12.3 to rest at 0.
                If SupExtExtents3d.Depth(CrvObj.GeometricExtents).Equals(0.0) = True Then
                    'no thickness
                    Flattened = CType(CrvObj.Clone, Curve)

                    Dim FromPnt As Point3d = Flattened.StartPoint

                    If FromPnt.Z <> 0.0 Then
                        Dim ToVec As New Vector3d(0.0, 0.0, -CrvObj.GeometricExtents.MinPoint.Z)
                        Flattened.TransformBy(Matrix3d.Displacement(ToVec))
                    End If

                Else
                    'must be a face with thickness
                    Dim NrmVec As New Vector3d(0.0, 0.0, 1.0)
                    Dim BasPnt As New Point3d(0.0, 0.0, 0.0) 'WCS
                    Dim CrvPln As New Plane(BasPnt, NrmVec) 'XY

                    ' A lightweight polyline is converted to a Polyline2d before projecting, and
                    ' Using disposes that intermediate object.
                    If TypeOf CrvObj Is Polyline Then
                        Dim PlyObj As Polyline = CType(CrvObj, Polyline)
                        Using Ply2D As Polyline2d = PlyObj.ConvertTo(False)
                            Flattened = Ply2D.GetProjectedCurve(CrvPln, NrmVec)
                        End Using

                    Else
                        Flattened = CrvObj.GetOrthoProjectedCurve(CrvPln)

                    End If

                End If

        End Select

    End Function

    ''' <summary>
    ''' Plan length of a curve. A planar curve at one elevation is measured directly; any other
    ''' curve is measured on its projection, as in Area2D.
    ''' </summary>
    Public Function Length2D(ByVal CrvObj As Curve) As Double
        Length2D = 0.0

        If CrvObj.IsPlanar = True AndAlso CrvObj.GeometricExtents.MinPoint.Z = CrvObj.GeometricExtents.MaxPoint.Z Then
            Length2D = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)

        Else
            ' As in Area2D, a non-planar or sloped curve is measured by its projection onto the
            ' WCS XY plane.
            Dim Nrm As New Vector3d(0.0, 0.0, 1.0)
            Dim Org As New Point3d(0.0, 0.0, 0.0)
            Dim Pln As New Plane(Org, Nrm)

            Using LenCrv As Curve = CrvObj.GetProjectedCurve(Pln, Nrm)
                Length2D = LenCrv.GetDistanceAtParameter(LenCrv.EndParam)
            End Using

        End If

    End Function

    ''' <summary>
    ''' Only the three polyline classes are measured; every other curve type returns 0.
    ''' </summary>
    Public Function Length3D(ByVal CrvObj As Curve) As Double
        Length3D = 0.0

        If TypeOf (CrvObj) Is Polyline Then
            Dim PlyObj As Polyline = TryCast(CrvObj, Polyline)
            Length3D = PlyObj.Length

        ElseIf TypeOf (CrvObj) Is Polyline2d Then
            Dim PlyObj As Polyline2d = TryCast(CrvObj, Polyline2d)
            Length3D = PlyObj.Length

        ElseIf TypeOf (CrvObj) Is Polyline3d Then
            Dim PlyObj As Polyline3d = TryCast(CrvObj, Polyline3d)
            Length3D = PlyObj.Length

        End If

    End Function

    Public Function MidPoints(ByVal CrvObj As Curve) As List(Of Point3d)
        MidPoints = New List(Of Point3d)

        ' Half-parameter points 0.5, 1.5, and so on are the middles of segments in parameter
        ' terms, which on a bulged segment is the arc midpoint. With EndParam 3 this gives three
        ' points.
        For ParVal As Double = 0.5 To CrvObj.EndParam
            MidPoints.Add(CrvObj.GetPointAtParameter(ParVal))
        Next

    End Function

    ''' <summary>
    ''' Extension that creates horizontal offsets of a curve in its owning block, raised by OfsVer,
    ''' and returns their ids. A FloDir starting with "R" negates OfsHor. FeatureLine and unlisted
    ''' types return an empty list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function Offsets(ByVal CrvObj As Curve,
                            ByVal FloDir As String,
                            ByVal OfsHor As Double,
                            ByVal OfsVer As Double) As List(Of ObjectId)
        Offsets = New List(Of ObjectId)

        'create the offset curve at elevation of 0.0
        Dim ActDoc As Database = CrvObj.Database
        ' The Polyline branch writes through the caller's top transaction, so one must already be
        ' open.
        Dim DocTra As Transaction = ActDoc.TransactionManager.TopTransaction
        Dim HorDis As Double = CDbl(IIf(FloDir.StartsWith("R") = True, SupGenDouble.Inverted(OfsHor), OfsHor))  'change to opposite value
        Dim CrvTyp As String = SupExtStrings.SplitLast(CrvObj.GetType.Name, "")

        Select Case CrvTyp
            Case "FeatureLine"

            Case "Polyline"
                Dim OfsObj As DBObjectCollection = CrvObj.GetOffsetCurves(HorDis)
                Dim BloRec As BlockTableRecord
                Dim SelEnt As Entity
                Dim SelObj As DBObject

                ' The owning block is opened for write so the offset curves can be appended to it.
                BloRec = CrvObj.BlockId.GetObject(OpenMode.ForWrite)

                For Each SelObj In OfsObj
                    BloRec.AppendEntity(SelObj)
                    DocTra.AddNewlyCreatedDBObject(SelObj, True)
                    SelEnt = SelObj.ObjectId.GetObject(OpenMode.ForWrite)

                    ' The vertical shift is applied only when OfsVer is nonzero.
                    If OfsVer.Equals(0.0) = False Then
                        Dim VerVec As New Vector3d(0.0, 0.0, OfsVer)
                        SelEnt.TransformBy(Matrix3d.Displacement(VerVec))
                    End If

                    Offsets.Add(SelObj.ObjectId)
                Next

            ' A Polyline3d cannot be offset directly. Its vertices are copied into a temporary
            ' lightweight polyline, which is offset in plan, and each offset vertex then gets its
            ' elevation from the source vertices.
            Case "Polyline3d"
                Dim OfsObj2D As DBObjectCollection = New DBObjectCollection
                Dim StrLst As List(Of Point3d) = Points(CrvObj)

                Using PlyObj2D As New Polyline(StrLst.Count)
                    For IdxVal As Integer = 0 To StrLst.Count - 1
                        PlyObj2D.AddVertexAt(IdxVal, SupExtPoint3d.To2D(StrLst(IdxVal)), 0.0, 0.0, 0.0)
                    Next

                    PlyObj2D.Closed = CrvObj.Closed
                    OfsObj2D = PlyObj2D.GetOffsetCurves(HorDis)
                End Using

                If OfsObj2D.Count > 0 Then
                    ' This branch opens and commits its own transaction for the new entities.
                    Using SupTrx As Transaction = ActDoc.TransactionManager.StartTransaction
                        Dim BloRec As BlockTableRecord = SupTrx.GetObject(CrvObj.BlockId, OpenMode.ForWrite)
                        For Each ObjDat As DBObject In OfsObj2D
                            Dim PlyObj As Polyline = CType(ObjDat, Polyline)
                            'make into points, check nearest plp3D and modify elevation
                            Dim StrPnt As Point3d = Nothing
                            Dim SegLst As New List(Of Point3d)
                            For SegVal As Integer = 0 To PlyObj.NumberOfVertices - 1
                                StrPnt = PlyObj.GetPoint3dAt(SegVal)
                                Dim DisDif As Double
                                Dim DisVal As Double
                                Dim DisSel As Double = Double.MaxValue
                                For IdxVal As Integer = 0 To StrLst.Count - 1
                                    DisVal = SupGenMath.Distance(StrPnt, StrLst(IdxVal), False)
                                    ' The source vertex whose plan distance is nearest OfsHor
                                    ' supplies the Z, plus OfsVer. Example: with OfsHor 5 and
                                    ' distances 5.02 and 9.8, the differences are 0.02 and 4.8, so
                                    ' the first vertex is used.
                                    DisDif = Math.Abs(DisVal - OfsHor)

                                    If DisDif < DisSel Then
                                        SupExtPoint3d.SetElevAbsolute(StrPnt, StrLst(IdxVal).Z + OfsVer)
                                        DisSel = DisDif
                                    End If
                                Next

                                SegLst.Add(StrPnt)
                            Next

                            Using PlyObj3D As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(SegLst), CrvObj.Closed)
                                PlyObj3D.SetDatabaseDefaults()
                                ' Display properties are copied from the source curve so the
                                ' offset matches it.
                                PlyObj3D.SetPropertiesFrom(CrvObj)
                                BloRec.AppendEntity(PlyObj3D)
                                SupTrx.AddNewlyCreatedDBObject(PlyObj3D, True)
                                Offsets.Add(PlyObj3D.ObjectId)
                            End Using

                            ' The 2D offset curves were never added to the database, so each one
                            ' is disposed here.
                            ObjDat.Dispose()
                        Next

                        SupTrx.Commit()

                    End Using

                End If

        End Select

    End Function

    ''' <summary>
    ''' Point at a distance along the curve. When Use3D is False and the curve is not planar, the
    ''' distance is measured on the flattened curve. Distances within 0.005 of either end snap to
    ''' that end point, so 0.004 past the end still returns EndPoint. A failure leaves the NaN
    ''' point.
    ''' </summary>
    Public Function PointAtDist(ByVal CrvObj As Curve, ByVal DisVal As Double, Optional ByVal Use3D As Boolean = True) As Point3d
        PointAtDist = New Point3d(Double.NaN, Double.NaN, Double.NaN)

        Dim FlaObj As Curve = Nothing
        If Use3D = False And CrvObj.IsPlanar = False Then
            FlaObj = Flattened(CrvObj)
            CrvObj = FlaObj
        End If

        Try
            Dim CurLen As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)

            If SupGenDouble.FuzzEqual(DisVal, 0.0, 0.005) = True Then
                PointAtDist = CrvObj.StartPoint

            ElseIf SupGenDouble.FuzzEqual(DisVal, CurLen, 0.005) = True Then
                PointAtDist = CrvObj.EndPoint

            Else
                PointAtDist = CrvObj.GetPointAtDist(DisVal)

            End If

        Catch ex As Exception
            'leave as nothing

        End Try

        If FlaObj IsNot Nothing Then FlaObj.Dispose()

    End Function

    Public Function PointsAtDist(ByVal CrvObj As Curve, ByVal DisLst As List(Of Double)) As List(Of Point3d)
        PointsAtDist = New List(Of Point3d)

        For Each DisVal As Double In DisLst
            PointsAtDist.Add(CrvObj.GetPointAtDist(DisVal))
        Next

    End Function

    ''' <summary>
    ''' Same pattern as PointAtDist. Values within 0.001 of 0 or 100 return the end points; any
    ''' other value gives the distance CurLen * PerVal, so 0.25 on a length of 200 gives 50. A
    ''' failure leaves the NaN point.
    ''' </summary>
    Public Function PointAtPerc(ByVal CrvObj As Curve, ByVal PerVal As Double, Optional ByVal Use3D As Boolean = True) As Point3d
        PointAtPerc = New Point3d(Double.NaN, Double.NaN, Double.NaN)

        Dim FlaObj As Curve = Nothing
        If Use3D = False And CrvObj.IsPlanar = False Then
            FlaObj = Flattened(CrvObj)
            CrvObj = FlaObj
        End If

        Try
            Dim CurLen As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)

            If SupGenDouble.FuzzEqual(PerVal, 0.0, 0.001) = True Then
                PointAtPerc = CrvObj.StartPoint

            ElseIf SupGenDouble.FuzzEqual(PerVal, 100.0, 0.001) = True Then
                PointAtPerc = CrvObj.EndPoint

            Else
                Dim DisVal As Double = CurLen * PerVal
                PointAtPerc = CrvObj.GetPointAtDist(DisVal)

            End If

        Catch ex As Exception
            'leave as nothing

        End Try

        If FlaObj IsNot Nothing Then FlaObj.Dispose()

    End Function

    ''' <summary>
    ''' Computes distance along and signed offset for OfsPnt. The search uses the flattened curve
    ''' and a copy of OfsPnt set to elevation 0, so heights do not change the nearest point. DisRes
    ''' is the plan distance to that point. OfsRes is the distance to it, with its sign set by which
    ''' side OfsPnt lies on.
    ''' </summary>
    Public Function PointDistOffset(ByVal CrvObj As Curve,
                                    ByVal OfsPnt As Point3d,
                                    ByRef DisRes As Double,
                                    ByRef OfsRes As Double) As Boolean
        PointDistOffset = False

        Using FlaObj As Curve = Flattened(CrvObj)
            Dim WrkPnt As Point3d = FlaObj.GetClosestPointTo(SupExtPoint3d.Flattened(OfsPnt, 0.0), False)
            Dim OfsPar As Double = FlaObj.GetParameterAtPoint(WrkPnt)
            DisRes = FlaObj.GetDistanceAtParameter(OfsPar)
            OfsRes = SupGenMath.Distance(WrkPnt, OfsPnt, False)

            ' Away from the start, the side is tested against a point 0.1 behind. Near the start
            ' there is no room to step back, so a point ahead is used and the sign test is
            ' reversed, keeping both branches consistent.
            If OfsPar > 0.1 Then
                Dim PrvPnt As Point3d = FlaObj.GetPointAtParameter(OfsPar - 0.1)

                If SupExtPoint3d.WhichSide(OfsPnt, WrkPnt, PrvPnt) > 0 Then
                    OfsRes = -OfsRes
                End If

            Else
                Dim NxtPnt As Point3d = FlaObj.GetPointAtParameter(OfsPar + 0.1)

                If SupExtPoint3d.WhichSide(OfsPnt, WrkPnt, NxtPnt) < 0 Then
                    OfsRes = -OfsRes
                End If

            End If


            PointDistOffset = True

        End Using

    End Function

    ''' <summary>
    ''' Vertices at each whole parameter from StartParam, ending at the last whole step not beyond
    ''' EndParam.
    ''' </summary>
    Public Function Points(ByVal CrvObj As Curve) As List(Of Point3d)
        Points = New List(Of Point3d)

        For ParVal As Double = CrvObj.StartParam To CrvObj.EndParam
            Points.Add(CrvObj.GetPointAtParameter(ParVal))
        Next

    End Function

    ''' <summary>
    ''' Returns the parameter of the curve point nearest ChkPnt as a Double, for example 2.37.
    ''' SegmentKeys takes its floor and ceiling.
    ''' </summary>
    Public Function Segment(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d) As Double
        'set Segment number of curveobject for a given input point; ROUNDING DOWN

        Dim MinElv As Double = CrvObj.GeometricExtents.MinPoint.Z
        Dim ClnObj As Curve = Nothing

        ' A curve with varying Z is projected to XY first. It is cloned because the projection is
        ' disposed when the Using block ends, while the curve is still needed after it.
        If MinElv.Equals(CrvObj.GeometricExtents.MaxPoint.Z) = False Then
            Dim NrmVec As New Vector3d(0.0, 0.0, 1.0)
            Dim BasPnt As New Point3d(0.0, 0.0, 0.0) 'WCS

            Using CrvPln As New Plane(BasPnt, NrmVec) 'XY
                Using FlaObj As Curve = CrvObj.GetProjectedCurve(CrvPln, NrmVec)
                    ClnObj = CType(FlaObj.Clone, Curve)
                    CrvObj = ClnObj
                End Using
            End Using

        End If

        Dim OfsPnt As Point3d = CrvObj.GetClosestPointTo(ChkPnt, False)
        Dim OfsPar As Double = CrvObj.GetParameterAtPoint(OfsPnt)
        Segment = OfsPar
        If ClnObj IsNot Nothing Then ClnObj.Dispose()

    End Function

    ''' <summary>
    ''' Returns the segment indices {previous, floor, ceiling, next} around the point. On open
    ''' curves -1 marks a missing neighbour, and closed curves wrap around. EndSeg is EndParam for
    ''' open curves and EndParam - 1 for closed ones.
    ''' </summary>
    Public Function SegmentKeys(ByVal CrvObj As Curve, ByVal ChkPnt As Point3d) As List(Of Integer)
        SegmentKeys = New List(Of Integer)

        Dim SegOfs As Double = Segment(CrvObj, ChkPnt)
        Dim EndSeg As Integer = 0
        Dim SegFlo As Integer
        Dim SegCei As Integer
        Dim SegPre As Integer
        Dim SegSuc As Integer

        If SupExtEntity.IsClosed(CrvObj) = False Then
            EndSeg = SupGenDouble.ToInteger(CrvObj.EndParam)
        Else
            EndSeg = SupGenDouble.ToInteger(SupGenDouble.Subtract(CrvObj.EndParam, 1.0))
        End If

        SegFlo = CType(Math.Floor(SegOfs), Integer)
        SegCei = CType(Math.Ceiling(SegOfs), Integer)

        ' Example: a closed four-vertex polyline has EndParam 4, so EndSeg is 3. A point at 3.6
        ' gives floor 3 and ceiling 4, which wraps to 0, so the result is {2, 3, 0, 1}.
        If SegCei > EndSeg Then SegCei = 0

        If SegFlo = 0 And CrvObj.Closed = False Then
            SegPre = -1
        ElseIf SegFlo = 0 And CrvObj.Closed = True Then
            SegPre = EndSeg
        Else
            SegPre = SegFlo - 1
        End If

        If SegCei = EndSeg And SupExtEntity.IsClosed(CrvObj) = False Then
            SegSuc = -1
        ElseIf SegCei = EndSeg And SupExtEntity.IsClosed(CrvObj) = True Then
            SegSuc = 0
        Else
            SegSuc = SegCei + 1
        End If

        SegmentKeys = New List(Of Integer)({SegPre, SegFlo, SegCei, SegSuc})

    End Function

    ''' <summary>
    ''' Rebuilds any curve as a lightweight Polyline. Vertices are the whole-parameter points from
    ''' 0. Each segment's bulge is derived from how far its half-parameter point sits off the chord
    ''' midpoint.
    ''' </summary>
    Public Function ToPolyline(ByVal CrvObj As Curve) As Polyline
        Dim CrvPnt As New List(Of Point3d)
        Dim BulVal As New List(Of Double)

        For ParVal As Double = 0.0 To CrvObj.EndParam
            CrvPnt.Add(CrvObj.GetPointAtParameter(ParVal))
        Next

        For BegPar As Double = 0.5 To CrvObj.EndParam
            Dim BulFac As Double = 0.0
            ' Fix picks the segment's bounding vertices, so BegPar 2.5 uses points 2 and 3.
            Dim BegPnt As Point3d = CrvPnt(CType(Fix(BegPar) + 0.0, Integer))
            Dim EndPnt As Point3d = CrvPnt(CType(Fix(BegPar) + 1.0, Integer))
            Dim MidPnt As Point3d = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
            Dim TstPnt As Point3d = CrvObj.GetPointAtParameter(BegPar)

            If SupGenMath.PntEqual(MidPnt, TstPnt, False, 0.00000001) = False Then
                Dim OfsHor As Double = SupGenMath.Distance(BegPnt, EndPnt, False)
                Dim OfsVer As Double = SupGenMath.Distance(MidPnt, TstPnt, False)
                ' Bulge equals sagitta divided by half the chord. A semicircle with chord 10 and
                ' sagitta 5 gives 1, and a straight segment keeps 0.
                BulFac = OfsVer / (OfsHor * 0.5)

                ' A negative WhichSide result means the curve bows to the other side of the chord,
                ' so the bulge sign is flipped.
                If SupExtPoint3d.WhichSide(TstPnt, BegPnt, EndPnt) < 0 Then
                    BulFac = SupGenDouble.Inverted(BulFac)
                End If

            End If

            BulVal.Add(BulFac)


        Next

        ' A trailing 0 gives the last vertex a bulge, so the point and bulge counts match.
        BulVal.Add(0.0)

        ' On a closed curve the last point repeats the first. Dropping it and the trailing 0
        ' leaves the bulge of the closing segment on the new last vertex.
        If CrvObj.Closed = True Then
            CrvPnt.RemoveAt(CrvPnt.Count - 1)
            BulVal.RemoveAt(BulVal.Count - 1)
        End If

        ToPolyline = New Polyline(CrvPnt.Count)
        ToPolyline.SetPropertiesFrom(CrvObj)

        For IdxVal As Integer = 0 To CrvPnt.Count - 1
            ToPolyline.AddVertexAt(IdxVal, SupExtPoint3d.To2D(CrvPnt(IdxVal)), BulVal(IdxVal), 0.0, 0.0)
        Next

        ToPolyline.Closed = CrvObj.Closed


    End Function

End Module
