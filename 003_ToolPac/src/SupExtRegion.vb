' Explodes a region into polylines, using a plane through the first exploded curve's start point
' and the region's normal as the 2D frame. Each pass of the main loop moves closed curves into the
' result unchanged, chains open curves end to start into one polyline, and explodes nested regions
' recursively. RegionBulge turns each arc's sweep into the bulge of the vertex that starts it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry


Public Module SupExtRegion

    ''' <summary>
    ''' Explode a region to polylines and return them.
    ''' </summary>
    ''' <param name="RegObj">Region object reference</param>
    ''' <returns>DBObjectCollection</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToPolylines(ByVal RegObj As Region) As DBObjectCollection
        Dim ExpLst As New DBObjectCollection
        Dim RegLst As New DBObjectCollection

        RegObj.Explode(RegLst)

        ' The plane through the start point of the first exploded Curve holds the 2D polyline
        ' vertices. When only nested regions are present, no vertex is placed on this plane.
        Dim SupCrv As Curve = Nothing
        For Each SupObj As DBObject In RegLst
            SupCrv = TryCast(SupObj, Curve)
            If SupCrv IsNot Nothing Then Exit For
        Next
        Dim SupOrg As Point3d = If(SupCrv Is Nothing, Point3d.Origin, SupCrv.StartPoint)
        Using SupPln As New Plane(SupOrg, RegObj.Normal)

            Dim FlgFin As Boolean = False
            Dim CurCrvCnt As Integer = 0
            Dim OpnCrvCnt As Integer
            Dim IfxOpnCrv As Integer
            Dim I As Integer
            ' Each pass builds at most one polyline, so a region with several open-curve loops
            ' needs several passes.
            While Not FlgFin
                CurCrvCnt = 0
                OpnCrvCnt = 0
                IfxOpnCrv = -1

                ' Items that are not curves are counted in OpnCrvCnt. They cannot join a chain, so
                ' later loops use that count as the point where nothing left can be chained.
                For I = 0 To RegLst.Count - 1
                    If I >= RegLst.Count Then Exit For
                    Dim CrvObj = TryCast(RegLst(I), Curve)
                    If CrvObj Is Nothing Then
                        OpnCrvCnt += 1
                    Else
                        If CrvObj.Closed Then           'If ignore closed curve
                            ExpLst.Add(CrvObj)
                            RegLst.Remove(CrvObj)
                            ' Stepping back keeps the item that moved into the removed slot from
                            ' being skipped.
                            I -= 1
                            If RegLst.Count = 0 Then Exit For
                        Else
                            CurCrvCnt += 1
                            If IfxOpnCrv = -1 Then IfxOpnCrv = I
                        End If
                    End If
                Next

                If IfxOpnCrv >= 0 Then
                    Dim CrvLoc = CType(RegLst(IfxOpnCrv), Curve)
                    Dim PlyObj As New Polyline
                    PlyObj.SetPropertiesFrom(RegObj)
                    ' The first curve runs from its start to its end, so its bulge uses the
                    ' forward direction. The bulge on a vertex shapes the segment that leaves that
                    ' vertex.
                    PlyObj.AddVertexAt(PlyObj.NumberOfVertices, CrvLoc.StartPoint.Convert2d(SupPln), RegionBulge(CrvLoc, False), 0, 0)
                    PlyObj.AddVertexAt(PlyObj.NumberOfVertices, CrvLoc.EndPoint.Convert2d(SupPln), 0, 0, 0)
                    RegLst.Remove(CrvLoc)
                    Dim CurPnt As Point3d = CrvLoc.EndPoint

                    '''Free dispose.
                    CrvLoc.Dispose()
                    ' S holds the count before each pass. If a pass removes nothing because no
                    ' curve touches CurPnt, the loop stops instead of spinning forever.
                    Dim S As Integer = RegLst.Count + 1
                    While RegLst.Count > OpnCrvCnt AndAlso RegLst.Count < S
                        S = RegLst.Count
                        For Each CurObj As DBObject In RegLst
                            Dim CrvCur = TryCast(CurObj, Curve)
                            If CrvCur IsNot Nothing Then
                                If CrvCur.StartPoint = CurPnt OrElse CrvCur.EndPoint = CurPnt Then
                                    ' A curve that meets CurPnt at its end point is walked in
                                    ' reverse, which flips the sign of its bulge. The bulge goes
                                    ' on the current last vertex, before the far end is added as a
                                    ' new vertex.
                                    Dim CurBlg As Double = RegionBulge(CrvCur, CrvCur.EndPoint = CurPnt)
                                    If CurBlg <> 0 Then PlyObj.SetBulgeAt(PlyObj.NumberOfVertices - 1, CurBlg)
                                    If CrvCur.StartPoint = CurPnt Then
                                        CurPnt = CrvCur.EndPoint
                                    Else
                                        CurPnt = CrvCur.StartPoint
                                    End If
                                    PlyObj.AddVertexAt(PlyObj.NumberOfVertices, CurPnt.Convert2d(SupPln), 0, 0, 0)
                                    RegLst.Remove(CrvCur)
                                    CrvCur.Dispose()
                                    Exit For
                                End If
                            End If
                        Next
                    End While
                    ' The vertices were stored as 2D coordinates in SupPln, so this maps the
                    ' polyline from the plane back into world space.
                    PlyObj.TransformBy(Matrix3d.PlaneToWorld(SupPln))
                    ExpLst.Add(PlyObj)
                    ' The pass ends once only non-curve items remain.
                    If RegLst.Count = OpnCrvCnt Then FlgFin = True
                End If

                ' Nested regions are converted by calling this function recursively, and their
                ' polylines are appended to this result.
                If OpnCrvCnt > 0 AndAlso RegLst.Count > 0 Then '''Inner region. 
                    For Each ChkObj As DBObject In RegLst
                        Dim RegInr = TryCast(ChkObj, Region)
                        If RegInr IsNot Nothing Then
                            Dim ExpLocLst = RegInr.ToPolylines
                            For Each LocOcj As DBObject In ExpLocLst
                                ExpLst.Add(LocOcj)
                            Next
                            RegLst.Remove(RegInr)
                            RegInr.Dispose()
                        End If
                    Next
                End If
                If RegLst.Count = 0 Then
                    FlgFin = True
                End If
            End While

        End Using
        Return ExpLst
    End Function

    ''' <summary>
    ''' <para>Calculate the bulge for an arc depending on direction.</para>
    ''' </summary>
    ''' <param name="CrvObj">Arc object reference</param>
    ''' <param name="ClkWis">Clockwise (True) or counter clockwise (False) direction</param>
    ''' <returns>Double</returns>
    ''' <remarks></remarks>
    Private Function RegionBulge(ByVal CrvObj As Curve, ByVal ClkWis As Boolean) As Double
        ' Anything that is not an Arc, such as a line, gets bulge 0, which means a straight
        ' segment.
        RegionBulge = 0
        Dim ArcObj = TryCast(CrvObj, Arc)
        If ArcObj IsNot Nothing Then
            Dim AngS As Double
            ' 8 * Atan(1) equals 2π. Subtracting it when the arc crosses angle 0 keeps the sweep
            ' positive. Example: with start 3π/2 and end π/2, AngS becomes -π/2 and the sweep is
            ' π, which gives a bulge of tan(π/4) = 1, a semicircle.
            If ArcObj.StartAngle > ArcObj.EndAngle Then
                AngS = ArcObj.StartAngle - 8 * Math.Atan(1.0)
            Else
                AngS = ArcObj.StartAngle
            End If

            RegionBulge = Math.Tan((ArcObj.EndAngle - AngS) / 4)
            If ClkWis Then RegionBulge = -RegionBulge
        End If
    End Function


End Module
