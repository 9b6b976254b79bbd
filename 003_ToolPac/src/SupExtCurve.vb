#Region "Imports"

#End Region

#Region "Option"
Option Explicit On
#End Region

#Region "Namespaces"
Imports Geometry = Autodesk.AutoCAD.Geometry
#End Region

Public Module SupExtCurve
#Region "Lists"
    ''' <summary>
    ''' Comma-separated with no spaces. CurveSelect differs from CurveTypes only in listing
    ''' LwPolyline where CurveTypes lists Polyline.
    ''' </summary>
    Public CurveTypes As String = "Arc,Circle,Ellipse,FeatureLine,Line,Mline,Polyline,Polyline2d,Polyline3d,Ray,Spline,Xline"
    Public CurveSelect As String = "Arc,Circle,Ellipse,FeatureLine,Line,Mline,LwPolyline,Polyline2d,Polyline3d,Ray,Spline,Xline"
#End Region

#Region "Functions"
    ''' <summary>
    ''' Calculates the area of a curve ignoring any 3D data
    ''' </summary>
    ''' <param name="CrvObj"></param>
    ''' <returns></returns>
    ''' <remarks>The method Curve.Area only works reliably on planar curves</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Area2D(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve) As Double
        Area2D = 0
        If CrvObj.IsPlanar AndAlso CrvObj.GeometricExtents.MinPoint.Z = CrvObj.GeometricExtents.MaxPoint.Z Then
            Area2D = CrvObj.Area
        Else
            Dim ExtDir As Geometry.Vector3d = New Geometry.Vector3d(0, 0, 1)
            Dim ExtPnt As Geometry.Point3d = New Geometry.Point3d(0, 0, 0)
            Dim In2D As Geometry.Plane = New Geometry.Plane(ExtPnt, ExtDir)
            Using FlatCrv As Autodesk.AutoCAD.DatabaseServices.Curve = CrvObj.GetProjectedCurve(In2D, ExtDir)
                Area2D = FlatCrv.Area
            End Using
        End If
    End Function
    ''' <summary>
    ''' Returns the distance between two points on a curve
    ''' </summary>
    '''<param name="CrvObj">The Curve object</param>
    ''' <param name="BegPnt">The start point</param>
    ''' <param name="EndPnt">The end point</param>
    '''<remarks >The points used are normally on the curve as there is no check made.
    ''' If not the point exactly on the curve closest to the supplied point is used 
    ''' </remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Between(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
                              BegPnt As Geometry.Point3d, EndPnt As Geometry.Point3d) As Double

        Dim StaDst, EndDst As Double
        Dim StaPar As Double = CrvObj.GetParameterAtPoint(BegPnt)
        Dim EndPar As Double = CrvObj.GetParameterAtPoint(EndPnt)

        StaDst = CrvObj.GetDistanceAtParameter(StaPar)
        EndDst = CrvObj.GetDistanceAtParameter(EndPar)

        Between = Math.Abs(SupGenDouble.Subtract(EndDst, StaDst))

    End Function
    ''' <summary>
    '''Extension method which creates a list which replaces all curves
    '''with a list of closely spaced points whilst keeping straight sides unchanged
    '''   </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function DeCurved(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
                             Optional MidOrd As Double = 0.1) As List(Of Geometry.Point3d)
       
        DeCurved = New List(Of Geometry.Point3d)
    
        Dim StaPnt, EndPnt, MidPnt As Geometry.Point3d
 
        ' Any type whose full name ends in "Arc" takes this branch. The point at the mean
        ' parameter is the arc's midpoint, so start, middle and end define the arc exactly. For
        ' example, parameters 0 to π give the middle at π/2.
        If CrvObj.GetType().ToString.EndsWith("Arc") Then
            DeCurved.Add(CrvObj.StartPoint)
            EndPnt = CrvObj.GetPointAtParameter((CrvObj.StartParam + CrvObj.EndParam) * 0.5)
            Using tmpArc As Geometry.CircularArc3d = New Geometry.CircularArc3d(CrvObj.StartPoint, EndPnt, CrvObj.EndPoint)
                DeCurved.AddRange(SupExtCircularArc.Points(tmpArc, MidOrd).ToArray)
            End Using
            DeCurved.Add(CrvObj.EndPoint)
        Else
       
        'Try for start, mid and end points of each segment
            If TypeOf CrvObj Is Autodesk.AutoCAD.DatabaseServices.Polyline AndAlso _
           DirectCast(CrvObj, Autodesk.AutoCAD.DatabaseServices.Polyline).HasBulges Then
                DeCurved.Add(CrvObj.StartPoint)
                Dim Pl2d As Autodesk.AutoCAD.DatabaseServices.Polyline = DirectCast(CrvObj, Autodesk.AutoCAD.DatabaseServices.Polyline)
                StaPnt = CrvObj.StartPoint
                ' Steps in halves. Whole values are vertices and .5 values are segment midpoints,
                ' so parameters 0 to 3 give 0.5, 1, 1.5, 2, 2.5, 3. A .5 step always comes before
                ' its vertex, so EndPnt is set before the vertex step uses it.
                For j As Double = CrvObj.StartParam + 0.5 To CrvObj.EndParam Step 0.5
                    If SupGenDouble.Remainder(j, 1) = 0 Then

                    'Vertex
                        MidPnt = CrvObj.GetPointAtParameter(j)
                        ' A vertex equal to the last point added, such as from a zero-length
                        ' segment, adds nothing.
                        If Not DeCurved.Item(DeCurved.Count - 1).IsEqualTo(MidPnt) Then
                            'Arc Handling
                            If Not SupGenMath.Angle3P(EndPnt, StaPnt, MidPnt, True).FuzzEqual(180, 0.0001) Then
                                Using tmpArc As Geometry.CircularArc3d = New Geometry.CircularArc3d(StaPnt, EndPnt, MidPnt)
                                    ' Arc points are added only when the bulge factor is not 1
                                    ' within 1e-8. Otherwise only the vertex is kept.
                                    If Not tmpArc.BulgeFactor.FuzzEqual(1, 0.00000001) Then
                                        DeCurved.AddRange(SupExtCircularArc.Points(tmpArc, MidOrd).ToArray)
                                    End If
                                End Using
                            End If
                            DeCurved.Add(MidPnt)
                            StaPnt = MidPnt
                        End If
                    Else
                        'Segment
                        If Pl2d.GetBulgeAt(Fix(j)).Equals(0) Then
                            'Straight 
                            MidPnt = CrvObj.GetPointAtParameter(j + 0.5)
                            ' On a straight segment EndPnt lies halfway along the chord, so the
                            ' three points are collinear. The angle test then finds 180 and no arc
                            ' points are added.
                            EndPnt = SupExtPoint3d.HalfWayTo(StaPnt, MidPnt)
                        Else
                            'Curved
                            EndPnt = CrvObj.GetPointAtParameter(j)
                        End If
                    End If
                   
                Next
            Else
                ' Whole steps only, so only vertex points are collected. If EndParam is not whole,
                ' the end point is added below.
                For j As Double = CrvObj.StartParam To CrvObj.EndParam
                    DeCurved.Add(CrvObj.GetPointAtParameter(j))
                Next
            End If
            ' Contains compares points exactly, so an end point that differs in the last digit is
            ' added again.
            If Not DeCurved.Contains(CrvObj.EndPoint) Then DeCurved.Add(CrvObj.EndPoint)
      
        End If
        Return DeCurved
    End Function

    ''' <summary>
    '''Returns a list of points which replaces all curves
    ''' with closely spaced segments whilst keeping straight sides unchanged.
    ''' Most useful for regions containing a mix of curves an no-curves. 
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function Densified(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve, TarDis As Double) As List(Of Geometry.Point3d)
        Densified = New List(Of Geometry.Point3d)
        ' Flattened returns a new curve, which is disposed at the end of this method.
        Dim FltCrv As Autodesk.AutoCAD.DatabaseServices.Curve = Flattened(CrvObj)
        'Create a sorted dictionary (DSR) of z=0 data to be worked on
        Dim ZerRes As New SortedDictionary(Of Double, Geometry.Point3d)
        Dim ZerDsr As New SortedDictionary(Of Double, Geometry.Point3d)
        Dim StaPar, ZerDst As Double
        'Isolate the flattened data replacing way-point parameters with distances
        For i As Double = FltCrv.StartParam To FltCrv.EndParam
            StaPar = FltCrv.GetDistanceAtParameter(i)
            ZerDst = CrvObj.GetDistanceAtParameter(i)
            ' Keys are distances at whole parameters, and a repeated distance keeps only its first
            ' point. ZerDsr holds plan distances and ZerRes holds distances on the original curve.
            If Not ZerDsr.ContainsKey(StaPar) Then ZerDsr.Add(StaPar, FltCrv.GetPointAtParameter(i))
            If Not ZerRes.ContainsKey(ZerDst) Then ZerRes.Add(ZerDst, CrvObj.GetPointAtParameter(i))
        Next

        'Densify
        Dim EndPar As Double
        Dim EndDst As Double = 0
        ' -1 marks that no earlier distance exists yet. Real distances are never negative, so the
        ' first entry only sets StaDst.
        Dim StaDst As Double = -1
        Dim FndDic As New Dictionary(Of Double, Geometry.Point3d)
        For Each TmpPar As KeyValuePair(Of Double, Geometry.Point3d) In ZerDsr
            If StaDst > -1 Then
                EndDst = TmpPar.Key
                ' TarDis must be greater than zero. CType rounds to nearest, ties to even. A gap
                ' of 10 with TarDis 3 gives 3 pieces of 3.333, adding points at 3.33 and 6.67. A
                ' gap shorter than half of TarDis gives 0 and adds nothing.
                Dim NumRes = CType((EndDst - StaDst) / TarDis, Integer)
                If NumRes > 0 Then
                    Dim ParInc As Double = (EndDst - StaDst) / (NumRes)
                    ' Ending 0.01 short stops the loop before the next way-point, which is already
                    ' in the data.
                    For i As Double = StaDst + ParInc To EndDst - 0.01 Step ParInc
                        ' Only distances below the flattened length are turned into parameters.
                        If (i < Length2D(FltCrv)) Then
                            EndPar = FltCrv.GetParameterAtDistance(i)
                            If Not FndDic.ContainsKey(i) Then FndDic.Add(i, CrvObj.GetPointAtParameter(EndPar))
                        End If
                    Next
                End If
            End If
            StaDst = TmpPar.Key
        Next

        'Combine the results 
        For Each MrePar In FndDic
            Dim MreDst As Double = CrvObj.GetDistanceAtParameter(FltCrv.GetParameterAtDistance(MrePar.Key))
            ' Existing way-points take priority over inserted points with the same key.
            If Not ZerRes.ContainsKey(MreDst) Then _
                    ZerRes.Add(MreDst, MrePar.Value)
        Next
        'Create result
        For Each SrtPar In ZerRes
            Densified.Add(SrtPar.Value)
        Next
        'Dispose the FltCrv created by the method Flattened 
        FltCrv.Dispose()

    End Function
    ''' <summary>
    ''' Returns the direction of the curve at a point on the curve  
    ''' </summary>
    ''' <param name="CrvObj">The Curve object</param>
    ''' <param name="ChkPnt">The point at which the direction is found</param>
    ''' <param name="SegFac">A factor of the geometric length of the curve 
    ''' specifying the separation between the points used to derive the direction.</param>
    '''<remarks >The point used on the curve is the one closest to the supplied point
    '''if the supplied point is not on the curve. The default SegFac is 0.01
    ''' so a shorter curve than normal will work unless the full length is to be represented </remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function DirectionAtPoint(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
                           ChkPnt As Geometry.Point3d, Optional SegFac As Double = 0.01) As Double
        Dim StaDir As Double = Double.NaN
        ' A non-planar curve is replaced by its flattened copy, so the direction is found in plan.
        Dim IsFlt As Boolean = Not CrvObj.IsPlanar
        If IsFlt Then CrvObj = Flattened(CrvObj)
        Dim StaPnt As Geometry.Point3d = CrvObj.GetClosestPointTo(ChkPnt, False)
        Dim StaPar As Double = CrvObj.GetParameterAtPoint(StaPnt)
        ' SegFac is added to the parameter, so the spacing is in parameter units, not length. At
        ' the end parameter the second point is taken behind, so it stays on the curve.
        If StaPar.FuzzEqual(0, 0.00000001) Then
            Dim EndPnt As Geometry.Point3d
            Dim EndPar As Double = StaPar + SegFac
            EndPnt = CrvObj.GetPointAtParameter(EndPar)
            StaDir = SupGenMath.Azimuth(StaPnt, EndPnt)
        ElseIf StaPar.FuzzEqual(CrvObj.EndParam, 0.00000001) Then
            Dim Begpnt As Geometry.Point3d
            Dim EndPar As Double = StaPar + -SegFac
            Begpnt = CrvObj.GetPointAtParameter(EndPar)
            StaDir = SupGenMath.Azimuth(Begpnt, StaPnt)
        Else
            Dim EndPnt As Geometry.Point3d
            Dim EndPar As Double = StaPar + SegFac
            EndPnt = CrvObj.GetPointAtParameter(EndPar)
            StaDir = SupGenMath.Azimuth(StaPnt, EndPnt)
        End If
        If IsFlt Then CrvObj.Dispose()
        Return StaDir
    End Function
    ''' <summary>
    ''' Determines whether curve PriObj encloses curve SecObj
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function Encloses(PriObj As Autodesk.AutoCAD.DatabaseServices.Curve,
                             SecObj As Autodesk.AutoCAD.DatabaseServices.Curve) As Boolean
        Encloses = False
        Dim tmpVal As New List(Of Boolean)
        Dim PriCol = Points(PriObj)
        Dim SecCol = Points(SecObj)
        ' Only SecObj's vertex points are tested against PriObj's vertex points, and every one
        ' must be enclosed.
        For Each PriPnt In SecCol
            tmpVal.Add(SupExtPoint3d.Encloses(PriCol, PriPnt))
        Next
        Return SupExtBoolean.AllTrue(tmpVal)
    End Function
    ''' <summary>
    ''' Returns the elevation at a point on the curve  
    ''' </summary>
    ''' <param name="CrvObj">The Curve object</param>
    ''' <param name="ChkPnt">The point at which the elevation is found</param>
    '''<remarks >The point used on the curve is should be the one closest to the supplied point
    '''if the supplied point is not on the curve </remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function ElevationAtPoint(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
                           ChkPnt As Geometry.Point3d) As Double

        ' False means no extension beyond the ends, so points past an end use the end point.
        Dim StaPnt As Geometry.Point3d = CrvObj.GetClosestPointTo(ChkPnt, False)
        Dim StaPar As Double = CrvObj.GetParameterAtPoint(StaPnt)
        Dim TmpPnt As Geometry.Point3d = CrvObj.GetPointAtParameter(StaPar)
        Return TmpPnt.Z
    End Function
    ''' <summary>
    ''' Provides a planar version of a Curve based on the 
    ''' supplied one in which the supplied Z value is ignored
    ''' </summary>
    ''' <param name="CrvObj">Any version af a Curve object</param>
    ''' <returns></returns>
    ''' <remarks>CrvObj.GetOrthoProjectedCurve(PlnObj) is used except for polylines.
    ''' Elevations (including any inherited from the overall elevation) are set to zero
    ''' so that any elevations are ignored.
    ''' For lightweight polylines this is done by means of the ConvertTo 
    ''' method of Polyline and the resulting curve is a Polyline2D.
    '''</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Flattened(
     ByVal CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve) As Autodesk.AutoCAD.DatabaseServices.Curve
        Flattened = Nothing
        ' Every branch returns a new object, which the caller must dispose.
        Select Case CrvObj.GetType.Name
            Case "Polyline3d"
                ' The 3D polyline is rebuilt from its vertex points at Z 0 as a simple Polyline2d,
                ' so only straight segments are kept.
                Dim FltLst As List(Of Geometry.Point3d) = SupExtPoint3d.Flattened(Points(CrvObj), 0)
                Flattened = New Autodesk.AutoCAD.DatabaseServices.Polyline2d _
                    (Autodesk.AutoCAD.DatabaseServices.Poly2dType.SimplePoly, FltLst.ToCollection, 0, CrvObj.Closed, 0, 0, Nothing)
            Case Else
                ' Zero depth means the curve lies in one horizontal plane, so a clone moved down
                ' by the lowest Z is enough. A flat curve at Z 12.5 moves by -12.5.
                If CrvObj.GeometricExtents.Depth.Equals(0) Then
                    'The real depth is 0
                    Flattened = CrvObj.Clone
                    Dim TmpPnt As Geometry.Point3d = Flattened.StartPoint
                    If TmpPnt.Z <> 0 Then
                        Dim MvePnt As New Geometry.Vector3d(0, 0, -CrvObj.GeometricExtents.MinPoint.Z)
                        'Make the depth 0
                        Flattened.TransformBy(Geometry.Matrix3d.Displacement(MvePnt))
                    End If
                Else
                    Dim OrgVec As Geometry.Vector3d = New Geometry.Vector3d(0, 0, 1)
                    Dim OrgPnt As Geometry.Point3d = New Geometry.Point3d(0, 0, 0)
                    Dim In2D As Geometry.Plane = New Geometry.Plane(OrgPnt, OrgVec)
                    If TypeOf CrvObj Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                        Dim PlyObj As Autodesk.AutoCAD.DatabaseServices.Polyline = CrvObj
                        ' The converted Polyline2d is only an intermediate. The projected curve is
                        ' a separate result, and the intermediate is disposed.
                        Using PlyObjCnv As Autodesk.AutoCAD.DatabaseServices.Polyline2d = PlyObj.ConvertTo(False)
                            Flattened = PlyObjCnv.GetProjectedCurve(In2D, OrgVec)
                        End Using
                    Else
                        'Generally compliant
                        Flattened = CrvObj.GetOrthoProjectedCurve(In2D)
                    End If
                End If
        End Select
        Return Flattened
    End Function
    ''' <summary>
    ''' Calculates the length of a curve ignoring any 3D data
    ''' </summary>
    ''' <param name="CrvObj">The curve</param>
    ''' <returns></returns>
    ''' <remarks>The method Curve.GetDistanceAtParameter 
    ''' only returns the correct result for planar curves.</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Length2D(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve) As Double
        Length2D = 0
        If CrvObj.IsPlanar AndAlso CrvObj.GeometricExtents.MinPoint.Z = CrvObj.GeometricExtents.MaxPoint.Z Then
            Length2D = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
        Else
            Dim ExtDir As Geometry.Vector3d = New Geometry.Vector3d(0, 0, 1)
            Dim ExtPnt As Geometry.Point3d = New Geometry.Point3d(0, 0, 0)
            Dim In2D As Geometry.Plane = New Geometry.Plane(ExtPnt, ExtDir)
            Using FlatCrv As Autodesk.AutoCAD.DatabaseServices.Curve = CrvObj.GetProjectedCurve(In2D, ExtDir)
                Length2D = FlatCrv.GetDistanceAtParameter(FlatCrv.EndParam)
            End Using
        End If
    End Function
    ''' <summary>
    ''' Returns the Length without distorting a polyline
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function Length3D(
    ByVal CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve) As Double
        Length3D = 0
        ' Only the three polyline types are measured. Every other curve type returns 0.
        If TypeOf CrvObj Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
            Return DirectCast(CrvObj, Autodesk.AutoCAD.DatabaseServices.Polyline).Length
        ElseIf TypeOf CrvObj Is Autodesk.AutoCAD.DatabaseServices.Polyline2d Then
            Return DirectCast(CrvObj, Autodesk.AutoCAD.DatabaseServices.Polyline2d).Length
        ElseIf TypeOf CrvObj Is Autodesk.AutoCAD.DatabaseServices.Polyline3d Then
            Return DirectCast(CrvObj, Autodesk.AutoCAD.DatabaseServices.Polyline3d).Length
        End If
    End Function
    ''' <summary>
    ''' Returns a list of midpoint in a curve fromthe position of one EndParam
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function MidPoints(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve) As List(Of Geometry.Point3d)
        MidPoints = New List(Of Geometry.Point3d)
        ' Starting at 0.5 with whole steps gives each segment's mid-parameter: 0.5, 1.5, 2.5 for
        ' EndParam 3.
        For j As Double = 0.5 To CrvObj.EndParam
            MidPoints.Add(CrvObj.GetPointAtParameter(j))
        Next
    End Function
    ''' <summary>
    ''' Creates offset curves
    ''' </summary>
    ''' <param name="CrvObj">Polyline and Polyline3d objects are handled</param>
    ''' <param name="FloDir">Surface flow direction. When it starts with R the horizontal offset is inverted</param>
    ''' <param name="OfsHor">The horizontal offset. This is interpreted according to FloDir</param>
    ''' <param name="OfsVer">A vertical offset added to the elevations created.</param>
    ''' <returns>The ObjectIds of the newly created curves</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function Offsets(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
                                     FloDir As String,
                                     OfsHor As Double,
                                     OfsVer As Double) As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)

        Offsets = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Dim CurDat As Autodesk.AutoCAD.DatabaseServices.Database = CrvObj.Database
        Dim CurTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = _
            CurDat.TransactionManager.TopTransaction
        ' A FloDir starting with "R" flips the side of the horizontal offset. An offset of 2
        ' becomes -2.
        Dim CurDir As Double = IIf(FloDir.StartsWith("R"), SupGenDouble.Inverted(OfsHor), OfsHor)
        Dim CurTyp As String = CrvObj.GetType.Name.SplitLast("")
        Select Case CurTyp
            ' FeatureLine, like any type not listed, creates nothing and returns an empty list.
            Case "FeatureLine"
            Case "Polyline"
                ' Each offset curve is new and not yet in the database, so it is appended to the
                ' source curve's owner before it gets an ObjectId.
                Dim OfsObjLst As Autodesk.AutoCAD.DatabaseServices.DBObjectCollection = CrvObj.GetOffsetCurves(CurDir)
                Dim AspBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                AspBlkTbl = CrvObj.BlockId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                For Each OfsCrv As Autodesk.AutoCAD.DatabaseServices.DBObject In OfsObjLst
                    AspBlkTbl.AppendEntity(OfsCrv)
                    CurTrn.AddNewlyCreatedDBObject(OfsCrv, True)
                    Dim TmpEnt As Autodesk.AutoCAD.DatabaseServices.Entity = OfsCrv.ObjectId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    ' The vertical shift is applied after the curve is added, and only when OfsVer
                    ' is not zero.
                    If Not OfsVer.Equals(0) Then
                        Dim Move As Geometry.Vector3d = New Geometry.Vector3d(0, 0, OfsVer)
                        TmpEnt.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(Move))
                    End If
                    Offsets.Add(OfsCrv.ObjectId)
                Next
            Case "Polyline3d"
                'Not possible to access the elevations of the vertices.  So calculated instead
                Dim OfsObjLst As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
                Dim PlyPnt3D As List(Of Geometry.Point3d) = Points(CrvObj)
                ' Vertices are copied without Z and without bulges, so the offset is done in plan.
                Dim PlyObjTmp As New Autodesk.AutoCAD.DatabaseServices.Polyline(PlyPnt3D.Count)
                Try
                    For i As Integer = 0 To PlyPnt3D.Count - 1
                        'Create a 2D Polyline
                        PlyObjTmp.AddVertexAt(i, PlyPnt3D(i).To2D, 0, 0, 0)
                    Next
                    PlyObjTmp.Closed = CrvObj.Closed
                    OfsObjLst = PlyObjTmp.GetOffsetCurves(CurDir)
                Finally
                    ' The temporary polyline is disposed even if the offset fails. The offset
                    ' curves are separate objects.
                    PlyObjTmp.Dispose()
                End Try
                If OfsObjLst.Count > 0 Then
                    Dim ThsTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = CurDat.TransactionManager.StartTransaction
                    Try
                        Dim AspBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                        AspBlkTbl = ThsTrn.GetObject(CrvObj.BlockId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        'Loop through each curve
                        For Each OfsCrv As Autodesk.AutoCAD.DatabaseServices.DBObject In OfsObjLst
                            Dim OfsCrv2d As Autodesk.AutoCAD.DatabaseServices.Polyline = OfsCrv
                            Dim TmpVer As New Geometry.Point3d
                            Dim VerLst As New List(Of Geometry.Point3d)
                            For i As Integer = 0 To OfsCrv2d.NumberOfVertices - 1
                                TmpVer = OfsCrv2d.GetPoint3dAt(i)
                                Dim CurDif As Double = Double.MaxValue
                                For j As Integer = 0 To PlyPnt3D.Count - 1
                                    ' Each offset vertex takes its Z from the source vertex whose
                                    ' plan distance is nearest OfsHor, plus OfsVer. With OfsHor 2,
                                    ' a source vertex 2.01 away wins over one 5 away. OfsHor is
                                    ' compared as given, whatever the FloDir sign.
                                    Dim tmpDst As Double = SupGenMath.Distance(TmpVer, PlyPnt3D(j), False)
                                    Dim LftDif As Double = Math.Abs(tmpDst - OfsHor)
                                    If LftDif < CurDif Then
                                        TmpVer.SetElevAbsolute(PlyPnt3D(j).Z + OfsVer)
                                        CurDif = LftDif
                                    End If
                                Next
                                VerLst.Add(TmpVer)
                            Next

                            'Create 3d polyline and add to drawing
                            Using OfsPly3dObj As New Autodesk.AutoCAD.DatabaseServices.Polyline3d _
                                (Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, VerLst.ToCollection, CrvObj.Closed)
                                OfsPly3dObj.SetDatabaseDefaults()
                                OfsPly3dObj.SetPropertiesFrom(CrvObj)
                                AspBlkTbl.AppendEntity(OfsPly3dObj)
                                CurTrn.AddNewlyCreatedDBObject(OfsPly3dObj, True)
                                Offsets.Add(OfsPly3dObj.ObjectId)
                            End Using
                            ' The plan offset curve is never added to the database, so it is
                            ' disposed once its vertices are used.
                            OfsCrv.Dispose()
                        Next
                        ThsTrn.Commit()
                    Finally
                        If ThsTrn IsNot Nothing Then ThsTrn.Dispose()
                    End Try
                End If
           
        End Select
    End Function
    ''' <summary>
    ''' Returns a point at a distance along a curve
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function PointAtDist(
    ByVal CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
    DisVal As Double,
    Optional Use3D As Boolean = True) As Geometry.Point3d
        'This is closest to what is required.
        PointAtDist = New Geometry.Point3d(Double.NaN, Double.NaN, Double.NaN)
        ' With Use3D False a non-planar curve is measured in plan.
        Dim IsFlt As Boolean = Use3D = False And Not CrvObj.IsPlanar
        If IsFlt Then
            CrvObj = Flattened(CrvObj)
        End If
        ' If anything fails, the result stays the NaN point, so callers can test for NaN.
        Try
            Dim EndDst As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
            ' Within 0.005 of either end, the exact end point is returned instead of calling
            ' GetPointAtDist.
            If DisVal.FuzzEqual(0, 0.005) Then
                PointAtDist = CrvObj.StartPoint
            ElseIf DisVal.FuzzEqual(EndDst, 0.005) Then
                PointAtDist = CrvObj.EndPoint
            Else
                PointAtDist = CrvObj.GetPointAtDist(DisVal)
            End If
        Catch ex As Exception
        End Try
        If IsFlt Then CrvObj.Dispose()
    End Function
    ''' <summary>
    ''' Returns a list of point atthe supplied list on distances along a curve
    ''' </summary>
    ''' <param name="CrvObj">The curve object</param>
    ''' <param name="DisLst">A list of distances</param>
    ''' <returns>A list of point3d</returns>
    ''' <remarks>GetPointAtDist does not work at the end of a polyline with a bulge</remarks>

    <Runtime.CompilerServices.Extension()>
    Public Function PointsAtDist(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
                                           DisLst As List(Of Double)) As List(Of Geometry.Point3d)
        PointsAtDist = New List(Of Geometry.Point3d)
        For Each DisVal In DisLst
            ' Every distance goes straight to GetPointAtDist with no end handling, and a failure
            ' is not caught.
            PointsAtDist.Add(CrvObj.GetPointAtDist(DisVal))
        Next
    End Function
    ''' <summary>
    ''' Returns a point at a given percentage distance along a curve.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function PointAtPerc(
    ByVal CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
    PerVal As Double,
    Optional Use3D As Boolean = True) As Geometry.Point3d
        'This is closest to what is required.
        PointAtPerc = New Geometry.Point3d(Double.NaN, Double.NaN, Double.NaN)
        Dim IsFlt As Boolean = Use3D = False And Not CrvObj.IsPlanar
        If IsFlt Then
            CrvObj = Flattened(CrvObj)
        End If
        Try
            Dim EndDst As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
            ' The tolerances are in percent, 0.001 at each end.
            If PerVal.FuzzEqual(0, 0.001) Then
                PointAtPerc = CrvObj.StartPoint
            ElseIf PerVal.FuzzEqual(100, 0.001) Then
                PointAtPerc = CrvObj.EndPoint
            Else
                ' A length of 250 at 40 percent gives 100.
                Dim VerDst As Double = EndDst * PerVal / 100
                PointAtPerc = CrvObj.GetPointAtDist(VerDst)
            End If
        Catch ex As Exception
        End Try
        If IsFlt Then CrvObj.Dispose()


    End Function
    ''' <summary>
    ''' Finds the nearest point on a curve the horizontal offset and the 
    ''' offset of  the supplied point in reference to that on the curve.  
    ''' </summary>
    ''' <param name="OfsPnt">The supplied point</param>
    ''' <param name="DisRes">The horizontal distance to the resulting point on the curve.</param>
    ''' <param name="OfsRes">The horizontal offset to the supplied point. Negative if to the left of
    ''' the resulting point on the curve when looked at in the direction of the curve. </param>
    ''' <returns></returns>
    ''' <remarks>Finds the point if the curve which is closestHor to the supplied point</remarks>
    <Runtime.CompilerServices.Extension()>
     Public Function PointDistOffset(
     ByVal CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
    ByVal OfsPnt As Geometry.Point3d,
    ByRef DisRes As Double,
    ByRef OfsRes As Double
  ) As Boolean

        PointDistOffset = False
        Using TmpCrv As Autodesk.AutoCAD.DatabaseServices.Curve = Flattened(CrvObj)
            ' The closest point is found in plan, with the supplied point's Z set to 0.
            Dim StaPnt As Geometry.Point3d = TmpCrv.GetClosestPointTo(SupExtPoint3d.Flattened(OfsPnt, 0), False)
            Dim StaPar As Double = TmpCrv.GetParameterAtPoint(StaPnt)
            DisRes = TmpCrv.GetDistanceAtParameter(StaPar)
            OfsRes = SupGenMath.Distance(StaPnt, OfsPnt, False)
            ' The side test looks 0.1 parameter behind the closest point. Near the start it looks
            ' ahead and reverses the test, so left stays negative either way.
            If StaPar > 0.1 Then
                Dim TmpPnt As Geometry.Point3d = TmpCrv.GetPointAtParameter(StaPar - 0.1)
                If OfsPnt.WhichSide(StaPnt, TmpPnt) > 0 Then OfsRes = -OfsRes
            Else
                Dim TmpPnt As Geometry.Point3d = TmpCrv.GetPointAtParameter(StaPar + 0.1)
                If OfsPnt.WhichSide(StaPnt, TmpPnt) < 0 Then OfsRes = -OfsRes
            End If
            ' Exceptions are not caught, so once this line is reached the result is always True.
            PointDistOffset = True
        End Using
    End Function
    ''' <summary>
    ''' Returns a list of points forming a curve
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function Points(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve) As List(Of Geometry.Point3d)
        Points = New List(Of Geometry.Point3d)
        ' Whole parameter steps give vertex points only, so arcs reduce to their chords. A closed
        ' polyline's point at EndParam repeats its start.
        For j As Double = CrvObj.StartParam To CrvObj.EndParam
            Points.Add(CrvObj.GetPointAtParameter(j))
        Next
    End Function
    ''' <summary>
    ''' Returns the segment of a curve based closest to a point on the curve  
    ''' </summary>
    ''' <param name="CrvObj">The curve object</param>
    ''' <param name="ChkPnt">The point on the curve</param>
    ''' <returns>The double value of the segment</returns>
    ''' <remarks>The result here is exactly what is provided by 
    '''the autodesk method Curve.GetParameterAtPoint</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function Segment(
    ByVal CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
    ByVal ChkPnt As Geometry.Point3d
  ) As Double
        ' A curve with equal lowest and highest Z is used as is. Other curves are replaced by a
        ' plan projection.
        Dim CrvCln As Autodesk.AutoCAD.DatabaseServices.Curve = Nothing
        If CrvObj.GeometricExtents.MinPoint.Z.Equals(CrvObj.GeometricExtents.MaxPoint.Z) Then

        Else
            'Why should GetParameterAtPoint fail if Z is different
            'The point might differ even though it is on the line.
            Dim In2D As New Geometry.Vector3d(0, 0, 1)
            Dim In2DPnt As New Geometry.Point3d(0, 0, 0)
            Using In2DPln As New Geometry.Plane(In2DPnt, In2D)
                Using CrvObj2D As Autodesk.AutoCAD.DatabaseServices.Curve = CrvObj.GetProjectedCurve(In2DPln, In2D)
                    CrvCln = CrvObj2D.Clone
                    CrvObj = CrvCln
                End Using
            End Using
        End If
        Dim StaPnt As Geometry.Point3d = CrvObj.GetClosestPointTo(ChkPnt, False)
        ' The whole part is the segment index and the fraction is the position along it. 2.25
        ' means a quarter of the way along segment 2.
        Segment = CrvObj.GetParameterAtPoint(StaPnt)
        If CrvCln IsNot Nothing Then CrvCln.Dispose()
    End Function
    ''' <summary>
    ''' Returns the list of the key values to a curve. 
    ''' </summary>
    ''' <param name="CrvObj">The curve object</param>
    ''' <param name="ChkPnt">The point on the curve</param>
    ''' <returns>The list of segment keys</returns>
    ''' <remarks>The order of the result is: lower full, lower part, upper part, upper full<br></br>
    '''For non-closed curves un-available keys are set to -1.</remarks>
    <Runtime.CompilerServices.Extension()>
    Public Function SegmentKeys(
    ByVal CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve,
    ByVal ChkPnt As Geometry.Point3d
  ) As List(Of Integer)
        SegmentKeys = New List(Of Integer)
        Dim SegVal As Double = Segment(CrvObj, ChkPnt)
        Dim EndPar As Integer = 0
        If Not SupExtEntity.IsClosed(CrvObj) Then
            ' EndPar is the highest segment index. An open polyline of 4 vertices has EndParam 3.
            ' A closed one has EndParam 4, so its EndPar is 3.
            EndPar = CrvObj.EndParam.ToInteger
        Else
            EndPar = SupGenDouble.Subtract(CrvObj.EndParam, 1).ToInteger
        End If

        Dim LowCnt As Integer = Math.Floor(SegVal)
        Dim UprCnt As Integer = Math.Ceiling(SegVal)

        ' On a closed curve, going past the last segment wraps round to segment 0.
        If UprCnt > EndPar Then UprCnt = 0
        Dim LowExt, UprExt As Integer
        Select Case LowCnt
            Case 0
                If Not CrvObj.Closed Then
                    LowExt = -1
                Else
                    LowExt = EndPar
                End If
            Case Else
                LowExt = LowCnt - 1
        End Select
        Select Case UprCnt
            Case EndPar
                If Not SupExtEntity.IsClosed(CrvObj) Then
                    UprExt = -1
                Else
                    UprExt = 0
                End If
            Case Else
                UprExt = UprCnt + 1
        End Select

        ' For an open polyline with EndParam 3, SegVal 1.4 gives {0, 1, 2, 3}. For a closed
        ' 4-vertex polyline, SegVal 3.6 gives {2, 3, 0, 1}. A whole SegVal such as 2 gives {1, 2,
        ' 2, 3}.
        Return New List(Of Integer)(New Integer() {LowExt, LowCnt, UprCnt, UprExt})
    End Function
    ''' <summary>
    '''Turns a Curve in to a Polyline including the 
    '''bulges of curved segments
    ''' </summary>
    ''' <param name="CrvObj"></param>
    ''' <returns>A new Polyline</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ToPolyline(CrvObj As Autodesk.AutoCAD.DatabaseServices.Curve) As Autodesk.AutoCAD.DatabaseServices.Polyline
        Dim FinCrd As New List(Of Geometry.Point3d)
        Dim FinBlg As New List(Of Double)
        ' Whole steps from 0 collect the vertex points.
        For i As Double = 0 To CrvObj.EndParam
            FinCrd.Add(CrvObj.GetPointAtParameter(i))
        Next
        For j As Double = 0.5 To CrvObj.EndParam
            Dim SegBlg As Double = 0
            'Coordinates to find the bulge
            Dim StaPnt As Geometry.Point3d = FinCrd(Fix(j) + 0)
            Dim EndPnt As Geometry.Point3d = FinCrd(Fix(j) + 1)
            ' On a straight segment the chord midpoint equals the curve point at the
            ' mid-parameter, and the bulge stays 0.
            Dim MidPntPrv As Geometry.Point3d = StaPnt.HalfWayTo(EndPnt)
            Dim MidPntCur As Geometry.Point3d = CrvObj.GetPointAtParameter(j)
            'Determine if it is a straight line
            If Not SupGenMath.PntEqual(MidPntPrv, MidPntCur, False, 0.00000001) Then
                Dim MidGth As Double = SupGenMath.Distance(StaPnt, EndPnt, False)
                Dim MidOfs As Double = SupGenMath.Distance(MidPntPrv, MidPntCur, False)
                ' Bulge is the mid-offset over half the chord. A semicircle with chord 10 and
                ' offset 5 gives 5 / 5 = 1.
                SegBlg = MidOfs / (MidGth * 0.5)
                ' A midpoint on the negative side makes the bulge negative.
                If MidPntCur.WhichSide(StaPnt, EndPnt) < 0 Then SegBlg = SupGenDouble.Inverted(SegBlg)
            End If
            FinBlg.Add(SegBlg)
        Next
        ' The trailing 0 gives the last vertex a bulge, so both lists have one entry per vertex.
        FinBlg.Add(0)
        If CrvObj.Closed AndAlso FinCrd(FinCrd.Count - 1).IsEqualTo(FinCrd(0)) Then FinCrd.RemoveAt(FinCrd.Count - 1)
        Dim TmpPly As New Autodesk.AutoCAD.DatabaseServices.Polyline(FinCrd.Count)
        TmpPly.SetPropertiesFrom(CrvObj)
        For k As Integer = 0 To FinCrd.Count - 1
            TmpPly.AddVertexAt(k, FinCrd(k).To2D, FinBlg(k), 0, 0)
        Next
        TmpPly.Closed = CrvObj.Closed
        ' The new polyline is not in the database and the caller owns it.
        Return TmpPly
    End Function

#End Region
End Module
