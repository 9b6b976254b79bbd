Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports System.Reflection

Public Module SupExtEntity

    ''' <summary>
    ''' Comma-separated DXF type names of annotation objects, in the form a type-name (group code 0)
    ''' selection filter accepts as one value.
    ''' </summary>
    Public Const AnnFltStr As String = "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"


    ''' <summary>
    ''' Returns -1 for any type other than Hatch, Region, Polyline and Spline, so callers can tell
    ''' "no area" from a real zero. Hatch is checked first and read through an evaluated field; the
    ''' other three read their own Area property.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Area2D(ByVal ChkEnt As Entity) As Double
        Area2D = -1
        If (TypeOf ChkEnt Is Hatch) Then
            Using DatMte As MText = New MText
                Dim _HanOfs As String, _SpaOwn As ObjectId, _SpaBtr As BlockTableRecord
                ' The helper MText goes into the current space, opened for write, because the
                ' field is only evaluated for a text that belongs to the database; this needs the
                ' transaction in SupExtEditor.ActTrn to be active.
                _SpaOwn = ActDbs.CurrentSpaceId
                _SpaBtr = _SpaOwn.GetObject(OpenMode.ForWrite)
                ' ObjectId.ToString gives the id inside parentheses, for example "(1234)";
                ' stripping them leaves the bare number that the _ObjId field code expects.
                _HanOfs = ChkEnt.ObjectId.ToString.Replace("(", "").Replace(")", "")
                DatMte.Contents = "%<\AcObjProp Object(%<\_ObjId " & _HanOfs & ">%).Area>%"
                _SpaBtr.AppendEntity(DatMte)
                Call SupExtEditor.ActTrn.AddNewlyCreatedDBObject(DatMte, True)
                ' The field dictionary is reached by name: the code relies on the MText's
                ' extension dictionary holding an ACAD_FIELD dictionary whose TEXT entry is the
                ' field built from the Contents set above.
                Dim extDict As ObjectId = DatMte.ExtensionDictionary
                Dim extFieldDict As ObjectId = CType(extDict.GetObject(OpenMode.ForRead), DBDictionary).GetAt("ACAD_FIELD")
                Dim fieldID As ObjectId = CType(extFieldDict.GetObject(OpenMode.ForRead), DBDictionary).GetAt("TEXT")
                Dim oField As Field = CType(fieldID.GetObject(OpenMode.ForWrite), Field)

                oField.Evaluate()
                ' Evaluate rewrites Contents with the field's result; anything that does not parse
                ' as a number leaves the result at -1.
                If IsNumeric(DatMte.Contents) Then Area2D = CDbl(DatMte.Contents)
                ' Erasing after the value is read keeps the helper text out of the drawing; the
                ' Using block then disposes the managed wrapper.
                DatMte.Erase()
            End Using
        ElseIf TypeOf ChkEnt Is Region Then
            Area2D = CType(ChkEnt, Region).Area
        ElseIf TypeOf ChkEnt Is Polyline Then
            Area2D = CType(ChkEnt, Polyline).Area
        ElseIf TypeOf ChkEnt Is Spline Then
            Area2D = CType(ChkEnt, Spline).Area
        End If
    End Function

    ''' <summary>
    ''' Splits a curve at the given points and returns the ids of the new pieces, which are appended
    ''' to the same block table record that owns the original. An empty point list, a non-curve
    ''' entity (the cast below throws) or any other exception yields an empty or partial list,
    ''' because the Catch swallows errors after any pieces already added. The original is erased
    ''' only when DelOrg is True and the split produced at least one piece.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Break(ByVal ChkEnt As Entity, ByVal PntLst As List(Of Point3d), Optional ByVal DelOrg As Boolean = False) As List(Of ObjectId)
        Break = New List(Of ObjectId)
        If PntLst.Count > 0 Then
            ' A top transaction must exist; it is used both to open the owner and to register
            ' every new piece.
            Dim myTrn = ActDbs.TransactionManager.TopTransaction
            ' Locking the active document allows these writes when the call comes from outside a
            ' command context.
            Using Application.DocumentManager.MdiActiveDocument.LockDocument
                ' The trailing arguments skip erased owners and force the open even when the owner
                ' is on a locked layer.
                Dim _SpaBtr As BlockTableRecord = myTrn.GetObject(ChkEnt.BlockId, OpenMode.ForWrite, False, True)
                Try
                    ' The split works on a clone so the original entity is left untouched while
                    ' the pieces are computed.
                    Dim ObjEnt As Curve = CType(ChkEnt, Curve).Clone
                    Dim BrkPnt As New Point3dCollection
                    For Each TmpPnt As Point3d In PntLst
                        ' With extend set to False each requested point is moved onto the curve
                        ' itself, so points off the curve still split at their nearest spot on it.
                        BrkPnt.Add(ObjEnt.GetClosestPointTo(TmpPnt, False))
                    Next
                    Dim SptCrv As DBObjectCollection = ObjEnt.GetSplitCurves(BrkPnt)
                    If SptCrv.Count > 0 Then
                        For Each Cur As Entity In SptCrv
                            ' Xdata is copied only when the original has some, then
                            ' SetPropertiesFrom copies layer, color, linetype and similar display
                            ' properties so every piece looks like the source.
                            If ChkEnt.XData IsNot Nothing Then Cur.XData = ChkEnt.XData
                            Cur.SetPropertiesFrom(ChkEnt)
                            _SpaBtr.AppendEntity(Cur)
                            myTrn.AddNewlyCreatedDBObject(Cur, True)
                            Break.Add(Cur.ObjectId)
                        Next
                        ' The clone was never added to the database, so it is disposed here once
                        ' its pieces have been taken.
                        ObjEnt.Dispose()
                        If DelOrg Then
                            ' The original may be open for read only, so it is upgraded before
                            ' Erase.
                            ChkEnt.UpgradeOpen()
                            ChkEnt.Erase()
                        End If
                    End If
                Catch ex As Exception
                End Try
            End Using
        End If
    End Function

    ''' <summary>
    ''' Makes a full copy of the entity in the same owner block and returns the copy's id, or
    ''' ObjectId.Null if nothing was assigned. DeepCloneObjects fills IdCrs with source-to-clone
    ''' pairs, and the clone is looked up by the source's own id.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Copy(ByVal ChkEnt As Entity, ByVal OfsVec As Vector3d) As ObjectId
        Copy = ObjectId.Null
        Using IdsClc As ObjectIdCollection = New ObjectIdCollection
            Using IdCrs As IdMapping = New IdMapping
                IdsClc.Add(ChkEnt.ObjectId)
                ChkEnt.Database.DeepCloneObjects(IdsClc, ChkEnt.BlockId, IdCrs, False)
                Dim CopEnt As ObjectId = IdCrs.Item(ChkEnt.ObjectId).Value
                ' A zero vector (the default Vector3d) leaves the copy on top of the original; any
                ' other vector moves it by that displacement.
                If Not OfsVec.Equals(New Vector3d) Then
                    ' Opening the clone for write through GetObject needs a running top
                    ' transaction.
                    Dim TmpOnj As Object = CopEnt.GetObject(OpenMode.ForWrite)
                    CType(TmpOnj, Entity).TransformBy(Matrix3d.Displacement(OfsVec))
                End If
                Copy = CopEnt
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Matches on the exact short class name, so types not listed (Circle, Ellipse, Line and
    ''' others) always return False. A Face counts as closed by definition; the others report their
    ''' own closed flag, which is IsClosed on Mline and Closed on the polyline types and Spline.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsClosed(ByVal ChkEnt As Entity) As Boolean
        IsClosed = False
        Select Case ChkEnt.GetType.Name
            Case "Face"
                IsClosed = True
            Case "Mline"
                IsClosed = CType(ChkEnt, Mline).IsClosed
            Case "Polyline"
                IsClosed = CType(ChkEnt, Polyline).Closed
            Case "Polyline2d"
                IsClosed = CType(ChkEnt, Polyline2d).Closed
            Case "Polyline3d"
                IsClosed = CType(ChkEnt, Polyline3d).Closed
            Case "Spline"
                IsClosed = CType(ChkEnt, Spline).Closed
        End Select
    End Function

    ''' <summary>
    ''' Tests the exact, case-sensitive short class name against the comma-separated names in
    ''' CurveTypes.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsCurve(ByVal ChkEnt As Entity) As Boolean
        Dim ObjLst As New List(Of String)(CurveTypes.Split(CChar(",")))
        Return ObjLst.Contains(ChkEnt.GetType.Name)
    End Function

    ''' <summary>
    ''' Exact short-name test against a fixed list; Face counts as linear here while Arc and Circle
    ''' do not.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsLinear(ByVal ChkEnt As Entity) As Boolean
        Dim LinLst As New List(Of String)({"Face", "Line", "Mline", "Polyline", "Polyline2d", "Polyline3d", "Spline"})
        Return LinLst.Contains(ChkEnt.GetType.Name)
    End Function

    ''' <summary>
    ''' Returns the points where two curves meet, with both taken down to the XY plane first, and an
    ''' empty list when either entity is not a Curve. IntersectWith uses OnBothOperands, so only
    ''' crossings inside both curves count: two lines forming an X give one point, while parallel
    ''' lines or lines that would meet only if extended give none.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IntersectPoints(ByVal PriEnt As Entity, ByVal SecEnt As Entity) As List(Of Point3d)
        IntersectPoints = New List(Of Point3d)
        Dim linNorVec As New Vector3d(0, 0, 1)
        Dim linOrgPnt As New Point3d(0, 0, 0)
        Dim linPlnInt As New Plane(linOrgPnt, linNorVec)
        ' Lightweight polylines are flattened in place by setting their elevation to 0, which
        ' changes the entities themselves and needs them opened in a transaction that allows
        ' UpgradeOpen.
        If TypeOf PriEnt Is Polyline Then
            Dim PolObj As Polyline = CType(PriEnt, Polyline)
            PolObj.UpgradeOpen()
            PolObj.Elevation = 0
        End If
        If TypeOf SecEnt Is Polyline Then
            Dim PolObj As Polyline = CType(SecEnt, Polyline)
            PolObj.UpgradeOpen()
            PolObj.Elevation = 0
        End If
        Dim PriCrv As Curve = TryCast(PriEnt, Curve)
        Dim SecCrv As Curve
        If PriCrv IsNot Nothing Then
            ' A non-planar curve is replaced by its projection along Z onto the plane through the
            ' origin; a planar curve that is not a Polyline keeps its own position.
            If PriEnt.IsPlanar = False Then PriCrv = PriCrv.GetProjectedCurve(linPlnInt, linNorVec)
            SecCrv = TryCast(SecEnt, Curve)
            If SecCrv IsNot Nothing Then
                If SecEnt.IsPlanar = False Then SecCrv = SecCrv.GetProjectedCurve(linPlnInt, linNorVec)
                Dim ReaInt As New Point3dCollection
                PriCrv.IntersectWith(SecCrv, Intersect.OnBothOperands, ReaInt, IntPtr.Zero, IntPtr.Zero)
                IntersectPoints = ReaInt.ToList3D
                PriCrv.Dispose()
                SecCrv.Dispose()
            End If
        End If
    End Function

    ''' <summary>
    ''' Gives the linetype name the entity actually displays. A case-insensitive "BYLAYER" is
    ''' resolved through the entity's layer to that layer's linetype record name; any other value,
    ''' including ByBlock, is returned as stored. The initial "Continuous" is overwritten on both
    ''' paths.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function LtypeShown(ByVal ChkEnt As Entity) As String
        Dim RtnSts As String = "Continuous"
        If UCase(ChkEnt.Linetype) = "BYLAYER" Then
            Dim ObjLay As LayerTableRecord
            Dim ObjLtp As LinetypeTableRecord
            ObjLay = CType(ChkEnt.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            ObjLtp = CType(ObjLay.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)
            RtnSts = ObjLtp.Name
        Else
            RtnSts = ChkEnt.Linetype
        End If
        Return RtnSts
    End Function

    ''' <summary>
    ''' True only for the listed short class names; matching by name lets FeatureLine be named
    ''' without referencing its type, and Polyline2d is not included.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function MultiPoint(ByVal ChkEnt As Entity) As Boolean
        MultiPoint = False
        Select Case ChkEnt.GetType.Name
            Case "Mline", "Polyline", "Polyline3d", "Spline", "FeatureLine"
                MultiPoint = True
        End Select
    End Function

    ''' <summary>
    ''' Returns points along or on the entity. TarSeg picks the mode: 0 gives the defining points, a
    ''' positive value gives samples about TarSeg apart, and a negative value gives each type's own
    ''' dense form. Spacing is rounded so a length divides into a whole number of equal pieces:
    ''' NewSeg = Length / CInt(Length / TarSeg). Closed shapes repeat their first point at the end.
    ''' Types not listed return an empty list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Points(ByVal ChkEnt As Entity, Optional ByVal TarSeg As Double = 0) As List(Of Point3d)
        Dim TmpPnt As Point3d
        Points = New List(Of Point3d)
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim ObjArc As Arc = CType(ChkEnt, Arc)
                If TarSeg = 0 Then
                    Points.Add(ObjArc.StartPoint)
                    Points.Add(ObjArc.EndPoint)
                ElseIf TarSeg > 0 Then
                    Points.Add(ObjArc.StartPoint)
                    ' Example: length 10 and TarSeg 3 give CInt(3.33) = 3, so NewSeg is 10/3 ≈
                    ' 3.333. If TarSeg is more than twice the length, CInt gives 0, NewSeg becomes
                    ' infinite and the loop adds nothing, leaving just the two ends.
                    Dim NewSeg As Double = ObjArc.Length / CInt(ObjArc.Length / TarSeg)
                    For DegDst As Double = NewSeg To ObjArc.Length Step NewSeg
                        TmpPnt = ObjArc.GetPointAtDist(DegDst)
                        Points.Add(TmpPnt)
                    Next
                    Points.Add(ObjArc.EndPoint)
                Else
                    ' The sweep wraps past angle 0 when EndAngle is smaller: start 350° and end
                    ' 10° give 360 − 350 + 10 = 20°.
                    Dim SegAng As Double = 0
                    If ObjArc.EndAngle > ObjArc.StartAngle Then
                        SegAng = ObjArc.EndAngle - ObjArc.StartAngle
                    Else
                        SegAng = (2 * Math.PI) - ObjArc.StartAngle + ObjArc.EndAngle
                    End If
                    ' A bulge is the tangent of a quarter of the included angle, so a 90° arc
                    ' gives tan(22.5°) ≈ 0.414. This two-vertex polyline reproduces the arc so the
                    ' polyline branch can sample it.
                    Dim PolBulSeg As Double = Math.Tan(SegAng / 4)
                    Dim NewPol As New Polyline(2)
                    NewPol.AddVertexAt(0, ObjArc.StartPoint.To2D, PolBulSeg, 0, 0)
                    NewPol.AddVertexAt(1, ObjArc.EndPoint.To2D, 0, 0, 0)
                    NewPol.Elevation = ObjArc.Center.Z
                    ' The recursion passes the same negative TarSeg, so the polyline branch takes
                    ' its DeCurved path when TarSeg is -1 or less.
                    Points = NewPol.Points(TarSeg)
                    NewPol.Dispose()
                End If
            Case "BlockReference"
                Dim ObjBlk As BlockReference = CType(ChkEnt, BlockReference)
                Points.Add(ObjBlk.Position)
            Case "Circle"
                Dim ObjCir As Circle = CType(ChkEnt, Circle)
                If TarSeg = 0 Then
                    Points.Add(ObjCir.Center)
                Else
                    ' Any nonzero TarSeg, even a negative one, gives the 31 angle values 0, 12, …,
                    ' 360 passed to PntPolar at the circle's radius; the first and last values
                    ' describe the same direction, which closes the ring.
                    For Deg As Double = 0 To 360 Step 12
                        TmpPnt = PntPolar(ObjCir.Center, Deg, ObjCir.Radius, Double.MinValue)
                        Points.Add(TmpPnt)
                    Next
                End If
            Case "Ellipse"
                Dim ObjElp As Ellipse = CType(ChkEnt, Ellipse)
                ' TarSeg 0 gives an empty list for an ellipse. Otherwise the default step is one
                ' fiftieth of the full length, and a positive TarSeg replaces it; the loop starts
                ' at distance 0, so the start point is included.
                If TarSeg <> 0 Then
                    Dim OrgEndDst As Double = ObjElp.GetDistanceAtParameter(ObjElp.EndParam)
                    Dim NewSeg As Double = OrgEndDst / 50
                    If TarSeg > 0 Then NewSeg = TarSeg
                    For DegDst As Double = 0 To OrgEndDst Step NewSeg
                        TmpPnt = ObjElp.GetPointAtDist(DegDst)
                        Points.Add(TmpPnt)
                    Next
                End If
            Case "Face"
                Dim ObjFac As Face = CType(ChkEnt, Face)
                For Vtx As Integer = 0 To 3
                    Dim TmpVtx As Point3d = ObjFac.GetVertexAt(CType(Vtx, Short))
                    Points.Add(TmpVtx)
                Next
                ' Four corners plus the first repeated give five points that close the face
                ' outline.
                Points.Add(Points.Item(0))
            Case "Mline"
                Dim ObjMli As Mline = CType(ChkEnt, Mline)
                ' The Mline is rebuilt as a temporary polyline with its vertices and closed flag,
                ' so it is sampled by the Polyline branch. To2D keeps only X and Y.
                Using TmpPol As New Polyline(ObjMli.NumberOfVertices)
                    For Vtx As Integer = 0 To ObjMli.NumberOfVertices - 1
                        TmpPol.AddVertexAt(Vtx, ObjMli.VertexAt(Vtx).To2D, 0, 0, 0)
                    Next
                    TmpPol.Closed = ObjMli.IsClosed
                    Points = TmpPol.Points(TarSeg)
                End Using
            Case "MText"
                Dim ObjTxt As MText = CType(ChkEnt, MText)
                Points.Add(ObjTxt.Location)
            Case "Line"
                Dim ObjLin As Line = CType(ChkEnt, Line)
                Points.Add(ObjLin.StartPoint)
                If TarSeg > 0 Then
                    Dim NewSeg As Double = ObjLin.Length / CInt(ObjLin.Length / TarSeg)
                    ' Stopping half a step short of the end keeps the loop from adding a point on
                    ' the end, which is appended after it. Example: length 10 and TarSeg 4 give
                    ' CInt(2.5) = 2 (VB rounds halves to even), so NewSeg is 5 and the points fall
                    ' at 0, 5 and 10.
                    For TrgDst As Double = NewSeg To ObjLin.Length - NewSeg / 2 Step NewSeg
                        TmpPnt = ObjLin.GetPointAtDist(TrgDst)
                        Points.Add(TmpPnt)
                    Next
                End If
                Points.Add(ObjLin.EndPoint)
            Case "DBPoint"
                Dim ObjPnt As DBPoint = CType(ChkEnt, DBPoint)
                Points.Add(ObjPnt.Position)
            Case "PolyFaceMesh"
                Dim ObjPfm As PolyFaceMesh = CType(ChkEnt, PolyFaceMesh)
                For Each ObjPid As ObjectId In ObjPfm
                    Dim ObjEnt As Entity = CType(ObjPid.GetObject(OpenMode.ForRead), Entity)
                    If TypeOf ObjEnt Is PolyFaceMeshVertex Then
                        Dim TmpVtx As PolyFaceMeshVertex = CType(ObjEnt, PolyFaceMeshVertex)
                        Points.Add(TmpVtx.Position)
                    End If
                Next
            Case "Polyline"
                Dim ObjPol As Polyline = CType(ChkEnt, Polyline)
                ' Any TarSeg above -1 takes the vertex path, so values between -1 and 0 return the
                ' plain vertices just as 0 does; only -1 or less goes to DeCurved.
                If TarSeg > -1 Then
                    For Vtx As Integer = 0 To ObjPol.NumberOfVertices - 1
                        Points.Add(ObjPol.GetPoint3dAt(Vtx))
                        If TarSeg > 0 Then
                            ' The gap between a vertex parameter and the next one, or EndParam
                            ' after the last vertex, is one segment's length along the curve,
                            ' bulges included; for a closed polyline the last gap is the closing
                            ' segment.
                            Dim PrvDst As Double = ObjPol.GetDistanceAtParameter(Vtx.ToDouble)
                            Dim NxtDst As Double = 0
                            If Vtx < ObjPol.NumberOfVertices - 1 Then
                                NxtDst = ObjPol.GetDistanceAtParameter(CDbl(Vtx + 1))
                            Else
                                NxtDst = ObjPol.GetDistanceAtParameter(ObjPol.EndParam)
                            End If
                            Dim GrbDst As Double = NxtDst - PrvDst
                            Dim NewSeg As Double = GrbDst / CInt(GrbDst / TarSeg)
                            For TrgDst As Double = PrvDst + NewSeg To PrvDst + GrbDst - NewSeg / 2 Step NewSeg
                                TmpPnt = ObjPol.GetPointAtDist(TrgDst)
                                Points.Add(TmpPnt)
                            Next
                        End If
                    Next
                    If ObjPol.Closed Then
                        Points.Add(Points.Item(0))
                    End If
                Else
                    Points = DeCurved(ObjPol, 0.1)
                End If
            Case "Polyline2d"
                Dim ObjPol As Polyline2d = CType(ChkEnt, Polyline2d)
                Dim IdcObj As ObjectId = ObjPol.ObjectId
                ' An id that reports resident is walked as vertex ids, with erased vertices
                ' skipped; otherwise each enumerated item is taken as a Vertex2d object. TarSeg is
                ' not used here, and the first point is not repeated for a closed shape.
                If IdcObj.IsResident Then
                    For Each PlyIdc As ObjectId In ObjPol
                        If Not PlyIdc.IsErased Then
                            Dim PlyVtx As Vertex2d = CType(PlyIdc.GetObject(OpenMode.ForRead), Vertex2d)
                            Points.Add(PlyVtx.Position)
                        End If
                    Next
                Else
                    For Each PlyVtx As Vertex2d In ObjPol
                        Points.Add(PlyVtx.Position)
                    Next
                End If
            Case "Polyline3d"
                Dim ObjPoL As Polyline3d
                ObjPoL = CType(ChkEnt, Polyline3d)
                For Each PlyIdc As ObjectId In ObjPoL
                    Dim PlyVtx As PolylineVertex3d = CType(PlyIdc.GetObject(OpenMode.ForRead), PolylineVertex3d)
                    Points.Add(New Point3d(PlyVtx.Position.X, PlyVtx.Position.Y, PlyVtx.Position.Z))

                Next

                If ObjPoL.Closed Then
                    Points.Add(Points.Item(0))
                End If
                ' For sampling, each point is keyed by its distance along the polyline in a
                ' SortedDictionary, so the final list comes out ordered by distance and any point
                ' whose distance is already a key is dropped.
                If TarSeg > 0 Then
                    Points.PurgeDups(True)
                    Dim SrtDic As New SortedDictionary(Of Double, Point3d)
                    For Each PrvPnt As Point3d In Points
                        Dim PrvDst As Double = ObjPoL.GetDistAtPoint(PrvPnt)
                        If Not SrtDic.ContainsKey(PrvDst) Then
                            SrtDic.Add(PrvDst, PrvPnt)
                        End If
                    Next
                    For Pnt As Integer = 0 To Points.Count - 2
                        Dim SegBeg As Point3d = Points.Item(Pnt + 0)
                        Dim SegEnd As Point3d = Points.Item(Pnt + 1)
                        Dim SegDst As Double = ObjPoL.GetDistAtPoint(SegBeg)
                        Dim GrbDst As Double = SegBeg.DistanceTo(SegEnd)
                        Dim NewSeg As Double = GrbDst / CInt(GrbDst / TarSeg)
                        ' New samples start one step past each segment's start distance; keys are
                        ' compared by exact Double equality, so only samples landing on exactly
                        ' the same distance collapse.
                        For TrgDst As Double = SegDst + NewSeg To SegDst + GrbDst Step NewSeg
                            If Not SrtDic.ContainsKey(TrgDst) Then
                                SrtDic.Add(TrgDst, CType(ChkEnt, Curve).GetPointAtDist(TrgDst))
                            End If
                        Next
                    Next
                    ' The list is rebuilt from the dictionary in ascending distance, which mixes
                    ' the original vertices and the new samples into one walk along the polyline.
                    Points.Clear()
                    For Each KvpVal As KeyValuePair(Of Double, Point3d) In SrtDic
                        Points.Add(KvpVal.Value)
                    Next
                End If
            Case "RasterImage"
                ' The corners come back as a list, and the first one is repeated to close the
                ' outline.
                Points = CType(ChkEnt, RasterImage).Corners
                Points.Add(Points.Item(0))
            ' A Solid stores its third and fourth corners crossed relative to its outline, so the
            ' order 0, 1, 3, 2, 0 walks the edge without crossing itself.
            Case "Solid"
                Dim ObjSol As Solid = CType(ChkEnt, Solid)
                Points.Add(ObjSol.GetPointAt(CType(0, Int16)))
                Points.Add(ObjSol.GetPointAt(CType(1, Int16)))
                Points.Add(ObjSol.GetPointAt(CType(3, Int16)))
                Points.Add(ObjSol.GetPointAt(CType(2, Int16)))
                Points.Add(ObjSol.GetPointAt(CType(0, Int16)))
            Case "Spline"
                Dim ObjSpl As Spline = CType(ChkEnt, Spline)
                ' With TarSeg 0 only fit points are returned, so a spline defined by control
                ' points alone gives an empty list. Otherwise the default step is one hundredth of
                ' the length, and a positive TarSeg replaces it, between the added start and end
                ' points.
                If TarSeg = 0 Then
                    If ObjSpl.HasFitData Then
                        For Pnt As Integer = 0 To ObjSpl.NumFitPoints - 1
                            Points.Add(ObjSpl.GetFitPointAt(Pnt))
                        Next
                    End If
                Else
                    If TarSeg <> 0 Then
                        Dim BndDst As Double = ObjSpl.GetDistanceAtParameter(ObjSpl.EndParam)
                        Dim NewSeg As Double = BndDst / 100
                        If TarSeg > 0 Then NewSeg = TarSeg
                        Points.Add(ObjSpl.StartPoint)
                        For DegDst As Double = NewSeg To BndDst - NewSeg Step NewSeg
                            Dim TmpPnt2 As Point3d = ObjSpl.GetPointAtDist(DegDst)
                            Points.Add(New Point3d(TmpPnt2.X, TmpPnt2.Y, TmpPnt2.Z))
                        Next
                        Points.Add(ObjSpl.EndPoint)
                    End If
                End If
                ' The Count check prevents indexing an empty list when a closed spline has no fit
                ' data.
                If ObjSpl.Closed AndAlso Points.Count > 0 Then Points.Add(Points.Item(0))
            Case "DBText"
                Dim ObjTxt As DBText = CType(ChkEnt, DBText)
                Points.Add(ObjTxt.Position)
        End Select
    End Function

    ''' <summary>
    ''' Reads every public property of the entity's runtime type by reflection into name/value
    ''' strings. Any property whose read or ToString throws is skipped by the empty Catch, which
    ''' covers Nothing values, indexed properties and properties the object refuses to return. If
    ''' two properties share a name, the second Add throws and only the first is kept. Names are
    ''' sorted in the SortedDictionary first, and the pairs are copied in that order.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Properties(ByVal ChkEnt As Entity) As Dictionary(Of String, String)
        Dim SysDic As New SortedDictionary(Of String, String)
        Dim SysPrp As PropertyInfo()
        SysPrp = ChkEnt.GetType.GetProperties()
        For Each InfPrp In SysPrp
            Try
                SysDic.Add(InfPrp.Name, InfPrp.GetValue(ChkEnt, Nothing).ToString)
            Catch ex As Exception
            End Try
        Next
        Properties = New Dictionary(Of String, String)
        For Each KvpTmp In SysDic
            Properties.Add(KvpTmp.Key, KvpTmp.Value)
        Next
    End Function

    ''' <summary>
    ''' Returns the runtime type's public properties, minus those whose names appear in ExcLst,
    ''' compared case-sensitively. Matching indices are gathered first and then removed in reverse,
    ''' so each removal leaves the earlier indices valid: with matches at 2 and 5, index 5 is
    ''' removed before 2.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PropertyList(ByVal ChkEnt As Entity, Optional ExcLst As List(Of String) = Nothing) As List(Of PropertyInfo)
        PropertyList = New List(Of PropertyInfo)(ChkEnt.GetType.GetProperties())
        If ExcLst IsNot Nothing Then
            Dim Itr As Integer = 0
            Dim LstDel As New List(Of Integer)
            For Each InfPrp In PropertyList
                If ExcLst.Contains(InfPrp.Name) Then
                    LstDel.Add(Itr)
                End If
                Itr += 1
            Next
            LstDel.Reverse()
            For Each IdxDel As Integer In LstDel
                PropertyList.RemoveAt(IdxDel)
            Next
        End If
    End Function

    ''' <summary>
    ''' Gives the ACI number the entity shows. A ByLayer color is resolved through the layer: an ACI
    ''' layer color returns its index, and a true color returns the nearest ACI from LookUpAci on
    ''' its red, green and blue values. Any other entity color returns the entity's own ColorIndex.
    ''' The starting 256 is overwritten on every path.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ColorShown(ByVal ChkEnt As Entity) As Integer
        Dim RtnCol As Integer = 256
        If ChkEnt.Color.ColorIndex = ColorByLayer Then
            Dim ObjLay As LayerTableRecord = CType(ChkEnt.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            If ObjLay.Color.ColorMethod = ColorMethod.ByAci Then
                RtnCol = ObjLay.Color.ColorIndex
            Else
                RtnCol = EntityColor.LookUpAci(ObjLay.Color.Red, ObjLay.Color.Green, ObjLay.Color.Blue)
            End If
        Else
            RtnCol = ChkEnt.ColorIndex
        End If
        Return RtnCol
    End Function

    ''' <summary>
    ''' Builds a System.Drawing.Color from the layer's color when the entity is ByLayer, otherwise
    ''' from the entity's own color. Alpha comes from the entity's explicit transparency first, and
    ''' from the layer's only when the entity's transparency is ByLayer; with neither, the alpha of
    ''' ColorValue is kept. In the non-ByLayer branch a ByLayer transparency is not looked up on the
    ''' layer.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function TrueColor(ByVal ChkEnt As Entity) As System.Drawing.Color
        If ChkEnt.ColorIndex = ColorByLayer Then
            Dim ObjLay As LayerTableRecord = CType(ChkEnt.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            TrueColor = ObjLay.Color.ColorValue
            If ChkEnt.Transparency.IsByAlpha Then
                TrueColor = System.Drawing.Color.FromArgb(ChkEnt.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)
            ElseIf ChkEnt.Transparency.IsByLayer AndAlso ObjLay.Transparency.IsByAlpha Then
                TrueColor = System.Drawing.Color.FromArgb(ObjLay.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)
            End If
        Else
            TrueColor = ChkEnt.Color.ColorValue
            If ChkEnt.Transparency.IsByAlpha Then TrueColor = System.Drawing.Color.FromArgb(ChkEnt.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)
        End If
    End Function

    ''' <summary>
    ''' Hatch and Polyline report their Elevation property. Any other entity gives the Z of its
    ''' extents' center only when the Depth of those extents is 0, and otherwise returns 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetElevation(ByVal PrcEnt As Entity) As Double
        GetElevation = 0
        If TypeOf PrcEnt Is Hatch Then
            GetElevation = CType(PrcEnt, Hatch).Elevation
        ElseIf TypeOf PrcEnt Is Polyline Then
            GetElevation = CType(PrcEnt, Polyline).Elevation
        Else
            If PrcEnt.GeometricExtents.Depth = 0 Then GetElevation = PrcEnt.GeometricExtents.Center.Z
        End If
    End Function

    ''' <summary>
    ''' Mirrors GetElevation: Hatch and Polyline get their Elevation set, and any other flat entity
    ''' is moved along Z by the difference. Example: an extents center at Z 5 with NewElv 2 moves
    ''' the entity by (0, 0, -3). An entity whose extents have depth is left unchanged.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetElevation(ByVal PrcEnt As Entity, ByVal NewElv As Double)
        If TypeOf PrcEnt Is Hatch Then
            CType(PrcEnt, Hatch).Elevation = CDbl(NewElv)
        ElseIf TypeOf PrcEnt Is Polyline Then
            CType(PrcEnt, Polyline).Elevation = CDbl(NewElv)
        ElseIf PrcEnt.GeometricExtents.Depth = 0 Then
            Dim OrgElv As Double = PrcEnt.GeometricExtents.Center.Z
            Dim TmpVec As Vector3d = New Vector3d(0, 0, NewElv - OrgElv)
            PrcEnt.TransformBy(Matrix3d.Displacement(TmpVec))
        End If

    End Sub

    ''' <summary>
    ''' Breaks a Line or a lightweight Polyline into Segment records; other types return an empty
    ''' list. A Line gives one segment with no bulge set.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Segments(ByVal ChkEnt As Entity) As List(Of Segment)
        Segments = New List(Of Segment)
        If TypeOf ChkEnt Is Line Then
            Dim ObjLin As Line = CType(ChkEnt, Line)
            Dim UsrSeg As New Segment With {
                .BegPnt = ObjLin.StartPoint,
                .EndPnt = ObjLin.EndPoint
            }
            Segments.Add(UsrSeg)
        ElseIf TypeOf ChkEnt Is Polyline Then
            Dim ObjPol As Polyline = CType(ChkEnt, Polyline)
            ' An open polyline with n vertices has n − 1 segments (0 to n − 2); a closed one has
            ' n, the last from vertex n − 1 back to 0. Example: 4 closed vertices give 0-1, 1-2,
            ' 2-3 and 3-0. Fewer than two vertices on an open polyline give no segments.
            For Seg As Integer = 0 To CInt(IIf(ObjPol.Closed, ObjPol.NumberOfVertices - 1, ObjPol.NumberOfVertices - 2))
                Dim TmpBeg As Integer, TmpEnd As Integer
                If Seg < ObjPol.NumberOfVertices - 1 Then
                    TmpBeg = Seg : TmpEnd = Seg + 1
                Else
                    TmpBeg = ObjPol.NumberOfVertices - 1 : TmpEnd = 0
                End If
                Dim UsrSeg As New Segment With {
                    .BegPnt = ObjPol.GetPoint3dAt(TmpBeg),
                    .EndPnt = ObjPol.GetPoint3dAt(TmpEnd),
                    .BulFac = ObjPol.GetBulgeAt(TmpBeg)
                }
                Segments.Add(UsrSeg)
            Next
        End If
    End Function

    ''' <summary>
    ''' Restricts an entity prompt to dimensions, leaders, multileaders, MText and single-line text,
    ''' each registered with exactMatch True. AddAllowedClass needs SetRejectMessage to have been
    ''' called on the options first.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddAllowed(ByRef SelOpt As PromptEntityOptions)
        SelOpt.AddAllowedClass(GetType(Dimension), True)
        SelOpt.AddAllowedClass(GetType(Leader), True)
        SelOpt.AddAllowedClass(GetType(MLeader), True)
        SelOpt.AddAllowedClass(GetType(MText), True)
        SelOpt.AddAllowedClass(GetType(DBText), True)
    End Sub

    ''' <summary>
    ''' True for the same seven types that GetText and SetText handle, so it can gate those calls.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function HasText(ByVal AnnEnt As Entity) As Boolean
        If TypeOf AnnEnt Is AttributeReference Then
            Return True
        ElseIf TypeOf AnnEnt Is Dimension Then
            Return True
        ElseIf TypeOf AnnEnt Is Leader Then
            Return True
        ElseIf TypeOf AnnEnt Is MText Then
            Return True
        ElseIf TypeOf AnnEnt Is DBText Then
            Return True
        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            Return True
        ElseIf TypeOf AnnEnt Is MLeader Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the text of an annotation, or "" for any other type. With IncCod True, MText-based
    ''' text comes back as Contents with its formatting codes; with False it comes back as the plain
    ''' Text. AttributeReference is tested before DBText because it derives from DBText and would
    ''' otherwise take that branch. For a Dimension the result is DimensionText, the override
    ''' string, not the measured value.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetText(ByVal AnnEnt As Entity, Optional IncCod As Boolean = True) As String
        GetText = ""
        If TypeOf AnnEnt Is AttributeReference Then
            Dim AttRef As AttributeReference = CType(AnnEnt, AttributeReference)
            If AttRef.IsMTextAttribute Then
                Dim ObjMte As MText = AttRef.MTextAttribute
                GetText = CStr(IIf(IncCod, ObjMte.Contents, ObjMte.Text))
            Else
                GetText = CStr(CType(AttRef, DBText).TextString)
            End If
        ElseIf TypeOf AnnEnt Is Dimension Then
            GetText = CType(AnnEnt, Dimension).DimensionText
        ElseIf TypeOf AnnEnt Is Leader Then
            Dim AnnLea As Leader = CType(AnnEnt, Leader)
            ' A leader's text is read only when its annotation id is valid; a leader without an
            ' attached MText gives "".
            If AnnLea.Annotation.IsValid Then
                Dim OrgTxt As MText = CType(AnnLea.Annotation.GetObject(OpenMode.ForRead), MText)
                GetText = CStr(IIf(IncCod, OrgTxt.Contents, OrgTxt.Text))
            End If
        ElseIf TypeOf AnnEnt Is MText Then
            Dim OrgTxt As MText = CType(AnnEnt, MText)
            GetText = CStr(IIf(IncCod, OrgTxt.Contents, OrgTxt.Text))
        ElseIf TypeOf AnnEnt Is DBText Then
            GetText = CType(AnnEnt, DBText).TextString
        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            GetText = CType(AnnEnt, FeatureControlFrame).Text
        ElseIf TypeOf AnnEnt Is MLeader Then
            Dim AnnMld As MLeader = CType(AnnEnt, MLeader)
            GetText = CStr(IIf(IncCod, AnnMld.MText.Contents, AnnMld.MText.Text))
        End If
    End Function

    ''' <summary>
    ''' Writes new text into the same seven annotation types GetText reads; any other type is left
    ''' as it is. Plain strings go to TextString, DimensionText or Text, and MText-based ones to
    ''' Contents. The entity must be open for write, and a leader's annotation is opened for write
    ''' through GetObject, which needs a transaction.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetText(ByRef AnnEnt As Entity, ByVal TxtStr As String)
        If TypeOf AnnEnt Is AttributeReference Then
            Dim AttRef As AttributeReference = CType(AnnEnt, AttributeReference)
            If AttRef.IsMTextAttribute Then
                Dim ObjMte As MText = AttRef.MTextAttribute
                ObjMte.Contents = TxtStr
                ' The edited MText is assigned back through the attribute's property and
                ' UpdateMTextAttribute is then called, so the attribute is updated from its new
                ' multiline text.
                AttRef.MTextAttribute = ObjMte
                AttRef.UpdateMTextAttribute()
            Else
                CType(AttRef, DBText).TextString = CStr(TxtStr)
            End If
        ElseIf TypeOf AnnEnt Is Dimension Then
            CType(AnnEnt, Dimension).DimensionText = CStr(TxtStr)
        ElseIf TypeOf AnnEnt Is Leader Then
            Dim AnnLea As Leader = CType(AnnEnt, Leader)
            If AnnLea.Annotation.IsValid Then
                Dim OrgTxt As MText = CType(AnnLea.Annotation.GetObject(OpenMode.ForWrite), MText)
                OrgTxt.Contents = CStr(TxtStr)
            End If
        ElseIf TypeOf AnnEnt Is MText Then
            Dim OrgTxt As MText = CType(AnnEnt, MText)
            OrgTxt.Contents = CStr(TxtStr)
        ElseIf TypeOf AnnEnt Is DBText Then
            CType(AnnEnt, DBText).TextString = CStr(TxtStr)
        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            CType(AnnEnt, FeatureControlFrame).Text = CStr(TxtStr)
        ElseIf TypeOf AnnEnt Is MLeader Then
            Dim LsrLea As MLeader = CType(AnnEnt, MLeader)
            Dim UsrMte As MText = LsrLea.MText
            UsrMte.Contents = TxtStr
            ' As with attributes, the edited MText is assigned back through the MLeader's MText
            ' property after its contents change.
            LsrLea.MText = UsrMte
        End If
    End Sub

    ''' <summary>
    ''' Returns each type's editable defining points in a fixed order that SetPoints reads back. Arc
    ''' gives center, start and end; Circle gives the center and a point on the circle at 45 passed
    ''' to PntPolar; DBText gives position, alignment point and a point one text height from the
    ''' position at angle 0. Ellipse gives an empty list. Among dimensions only RotatedDimension is
    ''' handled, giving its two extension line points and text position; any non-dimension type not
    ''' listed is reported through EchoString and returns an empty list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPoints(ByVal ChkEnt As Entity) As List(Of Point3d)
        GetPoints = New List(Of Point3d)
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim ObjArc As Arc = CType(ChkEnt, Arc)

                GetPoints.Add(ObjArc.Center)
                GetPoints.Add(ObjArc.StartPoint)
                GetPoints.Add(ObjArc.EndPoint)
            Case "BlockReference"
                Dim ObjBlk As BlockReference = CType(ChkEnt, BlockReference)
                GetPoints.Add(ObjBlk.Position)
            Case "Circle"
                Dim ObjCir As Circle = CType(ChkEnt, Circle)
                GetPoints.Add(ObjCir.Center)
                GetPoints.Add(PntPolar(ObjCir.Center, 45, ObjCir.Radius, Double.MinValue))
            Case "Ellipse"
            Case "Face"
                Dim ObjFac As Face = CType(ChkEnt, Face)
                For Vtx As Integer = 0 To 3
                    Dim TmpPnt As Point3d = ObjFac.GetVertexAt(CType(Vtx, Short))
                    GetPoints.Add(TmpPnt)
                Next
            Case "GeoPositionMarker"
                Dim AnnMrk As GeoPositionMarker = CType(ChkEnt, GeoPositionMarker)
                GetPoints.Add(AnnMrk.GeoPosition)
            Case "Mline"
                Dim ObjMli As Mline = CType(ChkEnt, Mline)
                For Vtx As Integer = 0 To ObjMli.NumberOfVertices - 1
                    Dim TmpVtx As Point3d = ObjMli.VertexAt(Vtx)
                    GetPoints.Add(TmpVtx)
                Next
            Case "MText"
                Dim ObjTxt As MText = CType(ChkEnt, MText)
                GetPoints.Add(ObjTxt.Location)
            Case "Line"
                Dim ObjLin As Line = CType(ChkEnt, Line)
                GetPoints.Add(ObjLin.StartPoint)
                GetPoints.Add(ObjLin.EndPoint)
            Case "PdfReference"
                Dim Pdf As PdfReference = CType(ChkEnt, PdfReference)
                GetPoints.Add(Pdf.Position)
            Case "DBPoint"
                Dim ObjPnt As DBPoint = CType(ChkEnt, DBPoint)
                GetPoints.Add(ObjPnt.Position)
            Case "PolyFaceMesh"
                Dim ObjPfm As PolyFaceMesh = CType(ChkEnt, PolyFaceMesh)
                For Each ObjPid As ObjectId In ObjPfm
                    Dim ObjEnt As DBObject = ObjPid.GetObject(OpenMode.ForRead)
                    If TypeOf ObjEnt Is PolyFaceMeshVertex Then
                        Dim TmpVtx As PolyFaceMeshVertex = CType(ObjEnt, PolyFaceMeshVertex)
                        GetPoints.Add(TmpVtx.Position)
                    End If
                Next
            Case "Polyline"
                Dim ObjPol As Polyline = CType(ChkEnt, Polyline)
                For Vtx As Integer = 0 To ObjPol.NumberOfVertices - 1
                    Dim TmpVtx As Point3d = ObjPol.GetPoint3dAt(Vtx)
                    GetPoints.Add(TmpVtx)
                Next
            Case "Polyline2d"
                Dim ObjPoL As Polyline2d = CType(ChkEnt, Polyline2d)
                ' Erased vertex ids are skipped for both polyline kinds, so the list holds only
                ' live vertices in order.
                For Each PlyIdc As ObjectId In ObjPoL
                    If Not PlyIdc.IsErased Then
                        Dim PlyVtx As Vertex2d = CType(PlyIdc.GetObject(OpenMode.ForRead), Vertex2d)
                        GetPoints.Add(PlyVtx.Position)
                    End If
                Next
            Case "Polyline3d"
                Dim ObjPoL As Polyline3d = CType(ChkEnt, Polyline3d)
                For Each PlyIdc As ObjectId In ObjPoL
                    If Not PlyIdc.IsErased Then
                        Dim PlyVtx As PolylineVertex3d = CType(PlyIdc.GetObject(OpenMode.ForRead), PolylineVertex3d)
                        GetPoints.Add(PlyVtx.Position)
                    End If
                Next
            Case "RasterImage"
                ' Unlike Points, the corner list is returned without the first corner repeated.
                GetPoints = CType(ChkEnt, RasterImage).Corners
            Case "Solid"
                Dim ObjSol As Solid = CType(ChkEnt, Solid)
                ' Corners come in storage order 0 to 3 here, not the outline order used by Points,
                ' which matches what SetPoints writes back.
                For Vtx As Integer = 0 To 3
                    Dim TmpVtx As Point3d = ObjSol.GetPointAt(CType(Vtx, Short))
                    GetPoints.Add(TmpVtx)
                Next
            Case "Spline"
                Dim ObjSpl As Spline = CType(ChkEnt, Spline)
                For Pnt As Integer = 0 To ObjSpl.NumFitPoints - 1
                    GetPoints.Add(ObjSpl.GetFitPointAt(Pnt))
                Next
            Case "DBText"
                Dim ObjTxt As DBText = CType(ChkEnt, DBText)
                GetPoints.Add(ObjTxt.Position)
                GetPoints.Add(ObjTxt.AlignmentPoint)
                GetPoints.Add(PntPolar(GetPoints.Item(0), 0, ObjTxt.Height, Double.MinValue))
            Case Else
                If ChkEnt.GetType.Name.EndsWith("Dimension") Then
                    If TypeOf ChkEnt Is RotatedDimension Then
                        Dim AnnRot As RotatedDimension = CType(ChkEnt, RotatedDimension)
                        GetPoints.Add(AnnRot.XLine1Point)
                        GetPoints.Add(AnnRot.XLine2Point)
                        GetPoints.Add(AnnRot.TextPosition)
                    End If
                Else
                    EchoString(ActEdt, vbCrLf & "DS> Unsupported Object: " & ChkEnt.GetType.Name, True)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Writes a point list laid out as GetPoints returns it back into the entity, which must be
    ''' open for write, and returns True when the type was handled. AvgScl scales block references,
    ''' geo markers, MText and PDF references about their new or current base point, and scales
    ''' polyline constant widths. The list must be at least as long as the points the branch reads,
    ''' or the index throws. Ellipse, dimensions other than RotatedDimension and unlisted types
    ''' return False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SetPoints(ByVal ChkEnt As Entity, ByVal PntLst As List(Of Point3d), Optional ByVal AvgScl As Double = 1.0) As Boolean
        SetPoints = False
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim ObjArc As Arc = CType(ChkEnt, Arc)
                ObjArc.Center = PntLst(0)
                ObjArc.StartPoint = PntLst(1)
                ObjArc.EndPoint = PntLst(2)
                ' The radius is the average of the center's distances to the two end points:
                ' distances 4 and 6 give radius 5.
                ObjArc.Radius = (Distance(PntLst(0), PntLst(1), False) + Distance(PntLst(0), PntLst(2), False)) / 2
                SetPoints = True
            Case "BlockReference"
                Dim ObjBlk As BlockReference = CType(ChkEnt, BlockReference)
                ' The move uses only the X and Y difference, so the target point's Z is ignored;
                ' scaling then happens about the new insertion point.
                Dim TmpVec As Vector3d = New Vector3d((PntLst(0)).X - (ObjBlk.Position).X, (PntLst(0)).Y - (ObjBlk.Position).Y, 0)
                ObjBlk.TransformBy(Matrix3d.Displacement(TmpVec))
                ObjBlk.TransformBy(Matrix3d.Scaling(AvgScl, PntLst(0)))
                SetPoints = True
            Case "Circle"
                Dim ObjCir As Circle = CType(ChkEnt, Circle)
                ObjCir.Center = PntLst(0)
                ' The radius becomes the distance from the new center to the second point, the
                ' inverse of the point on the circle that GetPoints returns.
                ObjCir.Radius = Distance((ObjCir.Center), PntLst(1), False)
                SetPoints = True
            Case "Ellipse"
            Case "Face"
                Dim ObjFac As Face = CType(ChkEnt, Face)
                For Vtx As Integer = 0 To 3
                    ObjFac.SetVertexAt(CType(Vtx, Int16), PntLst(Vtx))
                Next
                SetPoints = True
            Case "GeoPositionMarker"
                Dim AnnMrk As GeoPositionMarker = CType(ChkEnt, GeoPositionMarker)
                Dim TmpVec As Vector3d = New Vector3d((PntLst(0)).X - (AnnMrk.GeoPosition).X, (PntLst(0)).Y - (AnnMrk.GeoPosition).Y, 0)
                AnnMrk.TransformBy(Matrix3d.Displacement(TmpVec))
                AnnMrk.TransformBy(Matrix3d.Scaling(AvgScl, AnnMrk.GeoPosition))
                SetPoints = True
            Case "Mline"
                Dim ObjMli As Mline = CType(ChkEnt, Mline)
                For Vtx As Integer = 0 To ObjMli.NumberOfVertices - 1
                    ObjMli.MoveVertexAt(Vtx, PntLst(Vtx))
                Next
                SetPoints = True
            Case "MText"
                Dim ObjTxt As MText = CType(ChkEnt, MText)
                ' Scaling happens about the old location first, then Location moves the text to
                ' the new point; PDF references below follow the same order.
                ObjTxt.TransformBy(Matrix3d.Scaling(AvgScl, ObjTxt.Location))
                ObjTxt.Location = PntLst(0)
                SetPoints = True
            Case "Line"
                Dim ObjLin As Line = CType(ChkEnt, Line)
                ObjLin.StartPoint = PntLst(0)
                ObjLin.EndPoint = PntLst(1)
                SetPoints = True
            Case "PdfReference"
                Dim Pdf As PdfReference = CType(ChkEnt, PdfReference)
                Pdf.TransformBy(Matrix3d.Scaling(AvgScl, Pdf.Position))
                Pdf.Position = PntLst(0)
                SetPoints = True
            Case "DBPoint"
                Dim ObjPnt As DBPoint = CType(ChkEnt, DBPoint)
                ObjPnt.Position = PntLst(0)
                SetPoints = True
            Case "PolyFaceMesh"
                Dim ObjPfm As PolyFaceMesh = CType(ChkEnt, PolyFaceMesh)
                Dim VtxLen As Integer = 0
                ' The counter advances only on vertex records, so face records inside the mesh do
                ' not use up points and the list lines up with GetPoints.
                For Each ObjPid As ObjectId In ObjPfm
                    Dim ObjEnt As DBObject = ObjPid.GetObject(OpenMode.ForWrite)
                    If TypeOf ObjEnt Is PolyFaceMeshVertex Then
                        Dim TmpVtx As PolyFaceMeshVertex = CType(ObjEnt, PolyFaceMeshVertex)
                        TmpVtx.Position = PntLst(VtxLen)
                        VtxLen += 1
                    End If
                Next
                SetPoints = True
            Case "Polyline"
                Dim ObjPol As Polyline = CType(ChkEnt, Polyline)
                For Vtx As Integer = 0 To PntLst.Count - 1
                    ' Only X and Y are written per vertex, for as many vertices as the list holds;
                    ' the first point's Z becomes the elevation of the whole polyline.
                    ObjPol.SetPointAt(Vtx, New Point2d((((PntLst(Vtx)).X)), (((PntLst(Vtx)).Y))))
                Next
                ObjPol.Elevation = PntLst(0).Z
                ' Only a positive constant width is scaled, so polylines with zero width or
                ' per-vertex widths keep their widths.
                If ObjPol.ConstantWidth > 0.0 Then ObjPol.ConstantWidth *= AvgScl
                SetPoints = True
            Case "Polyline2d"
                Dim ObjPoL As Polyline2d = CType(ChkEnt, Polyline2d)
                Dim VtxLen As Integer = 0
                For Each PlyIdc As ObjectId In ObjPoL
                    If Not PlyIdc.IsErased Then
                        Using PlyVtx As Vertex2d = CType(PlyIdc.GetObject(OpenMode.ForWrite), Vertex2d)
                            PlyVtx.Position = PntLst(VtxLen)
                        End Using
                        ' The counter skips erased vertices, as GetPoints does, so PntLst
                        ' positions match its list.
                        VtxLen += 1
                    End If
                Next
                ObjPoL.ConstantWidth *= AvgScl
                SetPoints = True
            Case "Polyline3d"
                Dim ObjPoL As Polyline3d = CType(ChkEnt, Polyline3d)
                Dim VtxLen As Integer = 0
                For Each PlyIdc As ObjectId In ObjPoL
                    If Not PlyIdc.IsErased Then
                        Using PlyVtx As PolylineVertex3d = CType(PlyIdc.GetObject(OpenMode.ForWrite), PolylineVertex3d)
                            PlyVtx.Position = PntLst(VtxLen)
                        End Using
                    End If
                    VtxLen += 1
                Next
                SetPoints = True
            Case "RasterImage"
                Dim ObjRas As RasterImage = CType(ChkEnt, RasterImage)
                ' The list is read as corners: point 0 is the origin, 0→3 sets the width direction
                ' and length, and 0→1 sets the height. U is the width vector turned by the
                ' rotation and V the height vector turned the same way, so at 90° U = (0, w, 0)
                ' and V = (−h, 0, 0); rotation 0 writes the unturned vectors directly.
                ObjRas.Rotation = AngleMath(PntLst(0), PntLst(3))
                Dim NewWid As Double = Distance(PntLst(0), PntLst(3), False)
                Dim NewHgt As Double = Distance(PntLst(0), PntLst(1), False)
                Dim NewU As Vector3d, NewV As Vector3d, OrgPnt As Point3d = PntLst(0)
                If ObjRas.Rotation = 0 Then
                    NewU = New Vector3d(NewWid, 0, 0)
                    NewV = New Vector3d(0, NewHgt, 0)
                Else
                    NewU = New Vector3d((Math.Cos(ObjRas.Rotation) * (NewWid)) - (Math.Sin(ObjRas.Rotation) * (0)), (Math.Sin(ObjRas.Rotation) * (NewWid)) + (Math.Cos(ObjRas.Rotation) * (0)), 0)
                    NewV = New Vector3d((Math.Cos(ObjRas.Rotation) * (0)) - (Math.Sin(ObjRas.Rotation) * (NewHgt)), (Math.Sin(ObjRas.Rotation) * (0)) + (Math.Cos(ObjRas.Rotation) * (NewHgt)), 0)
                End If
                ObjRas.Orientation = New CoordinateSystem3d(OrgPnt, NewU, NewV)
                SetPoints = True
            Case "Solid"
                Dim ObjSol As Solid = CType(ChkEnt, Solid)
                For Vtx As Integer = 0 To 3
                    ' Points are written in index order 0 to 3, matching the storage order
                    ' GetPoints reads.
                    ObjSol.SetPointAt(CType(Vtx, Int16), PntLst(Vtx))
                Next
                SetPoints = True
            Case "Spline"
                Dim ObjSpl As Spline = CType(ChkEnt, Spline)
                ' Only fit points are written, and a spline with no fit points still returns True
                ' after changing nothing.
                For Pnt As Integer = 0 To ObjSpl.NumFitPoints - 1
                    ObjSpl.SetFitPointAt(Pnt, PntLst(Pnt))
                Next
                SetPoints = True
            Case "DBText"
                Dim ObjTxt As DBText = CType(ChkEnt, DBText)
                ObjTxt.Position = PntLst(0)
                ObjTxt.AlignmentPoint = PntLst(1)
                ' The text height is taken back from the distance between the first and third
                ' points, the inverse of the height point GetPoints adds.
                ObjTxt.Height = Distance(PntLst(0), PntLst(2), False)
                SetPoints = True
            Case Else
                If ChkEnt.GetType.Name.EndsWith("Dimension") Then
                    If TypeOf ChkEnt Is RotatedDimension Then
                        Dim AnnRot As RotatedDimension = CType(ChkEnt, RotatedDimension)
                        AnnRot.XLine1Point = PntLst(0)
                        AnnRot.XLine2Point = PntLst(1)
                        AnnRot.TextPosition = PntLst(2)
                        SetPoints = True
                    End If
                End If
        End Select
    End Function

    ''' <summary>
    ''' Applies a zero displacement, which changes no geometry but runs a TransformBy on the entity;
    ''' the entity must be open for write.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Update(ByVal ChkEnt As Entity)
        Dim TmpVct As New Vector3d(0, 0, 0)
        ChkEnt.TransformBy(Matrix3d.Displacement(TmpVct))
    End Sub

    ''' <summary>
    ''' Assigning a buffer that holds only the 1001 application name removes that application's
    ''' xdata and leaves other applications' xdata in place. The entity is upgraded to write first
    ''' if needed.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub XdataDelete(ByRef PrcEnt As Entity, ByVal AppNam As String)
        If Not PrcEnt.IsWriteEnabled Then PrcEnt.UpgradeOpen()
        PrcEnt.XData = New ResultBuffer(New TypedValue(1001, AppNam))
    End Sub

    ''' <summary>
    ''' Copies the xdata of one application into parallel ByRef arrays of type codes and values;
    ''' entry 0 is the 1001 application name itself. It returns False and leaves both arrays
    ''' untouched when the name is absent or the data is empty. The name is checked through
    ''' XdataNames before GetXDataForApplication is called.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function XdataGet(ByVal PrcEnt As Entity, ByVal AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean
        XdataGet = False
        If XdataNames(PrcEnt).Contains(AppNam) Then
            Dim XDatRes As Array = PrcEnt.GetXDataForApplication(AppNam).AsArray
            If XDatRes.Length > 0 Then
                Dim RetObj As Integer = 0
                Dim TmpTyp(0 To XDatRes.Length - 1) As Int16, TmpDat(0 To XDatRes.Length - 1) As Object
                For Each TypVal As TypedValue In XDatRes
                    TmpTyp(RetObj) = TypVal.TypeCode
                    TmpDat(RetObj) = TypVal.Value
                    RetObj += 1
                Next
                RetTyp = TmpTyp
                RetDat = TmpDat
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Collects the value of every 1001 group code in the entity's xdata, which gives the
    ''' registered application names in the order they appear; no xdata gives an empty list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function XdataNames(ByRef PrcEnt As Entity) As List(Of String)
        XdataNames = New List(Of String)
        If PrcEnt.XData IsNot Nothing Then
            For Each PrcTyp As TypedValue In PrcEnt.XData
                If PrcTyp.TypeCode = 1001 Then XdataNames.Add(PrcTyp.Value.ToString)
            Next
        End If
    End Function

    ''' <summary>
    ''' Writes xdata built from parallel arrays, where AddDat(0) is the application name; that name
    ''' is added to the RegAppTable first when missing, since xdata must use a registered
    ''' application. Types and values are paired by index up to UBound(AddTyp), so AddDat must be at
    ''' least as long. Needs a top transaction and a write-open entity; any exception returns False,
    ''' possibly after the application name was already registered.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function XdataSet(ByRef PrcEnt As Entity, ByVal AddTyp As Array, ByVal AddDat As Array) As Boolean
        XdataSet = False
        Dim myTrn As Transaction = ActDbs.TransactionManager.TopTransaction
        Try
            Dim AppTbl As RegAppTable = CType(myTrn.GetObject(ActDbs.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            If AppTbl.Has(AddDat(0)) = False Then
                Dim NewReg As RegAppTableRecord = New RegAppTableRecord
                NewReg.Name = CStr(AddDat(0))
                AppTbl.Add(NewReg)
                myTrn.AddNewlyCreatedDBObject(NewReg, True)
            End If

            Dim myRbf As ResultBuffer = New ResultBuffer
            For Ite As Integer = 0 To UBound(AddTyp)
                myRbf.Add(New TypedValue(CInt(AddTyp(Ite)), AddDat(Ite)))
            Next

            PrcEnt.XData = myRbf
            XdataSet = True
        Catch ex As Exception
            XdataSet = False
        End Try
    End Function

    ''' <summary>
    ''' Reads the xdata stored by SetExtended back into a dictionary. Each value is split at its
    ''' first "¦", so "Layer¦Walls" gives key Layer and value Walls, and later "¦" stay in the
    ''' value. Values without the delimiter or with it in position 0 are skipped, which also drops
    ''' the 1001 name entry. Keys compare case-insensitively and the first occurrence wins. An
    ''' absent application gives an empty dictionary.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetExtended(ByVal PrcEnt As Entity, Optional ByVal AppNam As String = "DSMW_XDATA") As Dictionary(Of String, String)
        Dim RetTyp() As Int16 = Nothing, RetDat() As Object = Nothing
        Dim DatDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If PrcEnt.XdataGet(AppNam, RetTyp, RetDat) Then
            For Rec As Integer = LBound(RetDat) To UBound(RetDat)
                Dim StrRec As String = CStr(RetDat(Rec))
                Dim DelPos As Integer = StrRec.IndexOf("¦")
                If DelPos > 0 Then
                    Dim DatKey As String = StrRec.Substring(0, DelPos)
                    Dim DatVal As String = StrRec.Substring(DelPos + 1)
                    If Not DatDic.ContainsKey(DatKey) Then DatDic.Add(DatKey, DatVal)
                End If
            Next
        End If
        GetExtended = DatDic
    End Function

    ''' <summary>
    ''' Encodes a dictionary as xdata under AppNam and writes it through XdataSet; an empty
    ''' dictionary writes nothing and returns False. The arrays are one longer than the dictionary:
    ''' slot 0 holds code 1001 and the application name, then each pair becomes a 1000 string
    ''' "key¦value". Example: {A: 1, B: 2} gives codes 1001, 1000, 1000 and data AppNam, "A¦1",
    ''' "B¦2". A key containing "¦" comes back split at that point by GetExtended.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SetExtended(ByRef PrcEnt As Entity, ByVal SetDic As Dictionary(Of String, String), Optional ByVal AppNam As String = "DSMW_XDATA") As Boolean
        SetExtended = False
        If SetDic.Count > 0 Then
            Dim Cnt As Integer = 1
            Dim DatTyp(0 To SetDic.Count) As Integer, DatDat(0 To SetDic.Count) As Object
            DatTyp(0) = 1001 : DatDat(0) = AppNam
            For Each Kvp As KeyValuePair(Of String, String) In SetDic
                DatTyp(Cnt) = 1000 : DatDat(Cnt) = Kvp.Key & "¦" & Kvp.Value : Cnt += 1
            Next
            SetExtended = PrcEnt.XdataSet(DatTyp, DatDat)
        End If
    End Function

    ' XRecord Functions

    <System.Runtime.CompilerServices.Extension()>
    Public Function XRecordGet(ByRef PrcEnt As Entity, ByVal DicKey As String) As ResultBuffer
        ' Returns the data of the Xrecord stored under DicKey in the entity's extension
        ' dictionary, or Nothing when the entity has no extension dictionary or the key is
        ' missing.
        XRecordGet = Nothing
        Dim EntDic As ObjectId = PrcEnt.ExtensionDictionary
        If EntDic.IsValid Then
            Dim RecDic As DBDictionary = CType(EntDic.GetObject(OpenMode.ForRead), DBDictionary)
            If RecDic.Contains(DicKey) Then
                Dim EntXrc As ObjectId = CType(RecDic.Item(DicKey), ObjectId)
                XRecordGet = CType(EntXrc.GetObject(OpenMode.ForRead), Xrecord).Data
            End If
        End If
    End Function

    ''' <summary>
    ''' Stores ResBuf in a new Xrecord under DicKey in the entity's extension dictionary, creating
    ''' that dictionary when the entity has none (so the entity must be open for write). An existing
    ''' entry under the same key is not replaced, yet the call still returns True; False comes back
    ''' only when DicKey fails IsValid. The new Xrecord is registered with the transaction manager
    ''' of the dictionary's database.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function XRecordSet(ByRef PrcEnt As Entity, ByVal DicKey As String, ByVal ResBuf As ResultBuffer) As Boolean
        XRecordSet = False
        If DicKey.IsValid Then
            Dim EntDic As ObjectId = PrcEnt.ExtensionDictionary
            If EntDic.IsNull() = True Then
                PrcEnt.CreateExtensionDictionary()
                EntDic = PrcEnt.ExtensionDictionary
            End If
            Dim RecDic As DBDictionary = CType(EntDic.GetObject(OpenMode.ForWrite), DBDictionary)
            If Not RecDic.Contains(DicKey) Then
                Dim SglXrc As Xrecord = New Xrecord With {.Data = ResBuf}
                RecDic.SetAt(DicKey, SglXrc)
                EntDic.Database.TransactionManager.AddNewlyCreatedDBObject(SglXrc, True)
            End If
            XRecordSet = True
        End If
    End Function


    ''' <summary>
    ''' Returns one box around every entity in the list; an empty list returns the
    ''' default-constructed Extents3d.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Extents(ByVal ChkLst As List(Of Entity)) As Extents3d
        Extents = New Extents3d
        Dim HasExt As Boolean = False
        For Each TmpEnt As Entity In ChkLst
            ' The first entity's extents start the box and each later one enlarges it, so the
            ' result covers every entity in the list.
            If HasExt Then
                Extents.AddExtents(TmpEnt.GeometricExtents)
            Else
                Extents = TmpEnt.GeometricExtents
                HasExt = True
            End If
        Next
    End Function

End Module
