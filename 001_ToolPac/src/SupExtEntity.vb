' Collects helpers that work on any drawing entity by branching on its runtime type, often by the
' exact name from GetType.Name, so name-based branches match only that class and subclasses fall
' through to the default. One group handles geometry: Points samples an entity into a point list,
' while GetPoints and SetPoints form a pair that return and accept the same editable points in the
' same order per type. Other groups read or change annotation text, work out the colour and
' linetype an entity inherits from its layer, and store key/value text in XData or Xrecords.
' Several members open objects through GetObject or the top transaction, so they must run inside
' an active transaction, and setters need the entity open for write.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports System.Drawing
Imports System.Reflection

Public Module SupExtEntity

    ''' <summary>
    ''' Comma-separated DXF type names of annotation entities, in the form a selection filter's
    ''' entity-type entry accepts.
    ''' </summary>
    Public Const AnnFltStr As String = "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"

    ''' <summary>
    ''' Returns the area of a hatch, region, polyline or spline, or -1 for any other type. Regions,
    ''' polylines and splines read their Area property. A hatch gets its area through a field
    ''' instead, so that path needs the ActDbs current space, the ActTrn transaction and write
    ''' access to that space.
    ''' </summary>
    Public Function Area2D(ChkEnt As Entity) As Double
        Area2D = -1
        If TypeOf ChkEnt Is Hatch Then
            ' A temporary MText is created to host a field expression that reads the hatch's Area
            ' property. Using disposes it after it has been erased again below.
            Using NewMt As New MText
                Dim CurBlk As BlockTableRecord = CType(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)
                ' ObjectId.ToString wraps the id in parentheses. Stripping them leaves the bare id
                ' text that is embedded in the field code.
                Dim EntStr As String = ChkEnt.ObjectId.ToString.Replace("(", "").Replace(")", "")
                NewMt.Contents = "%<\AcObjProp Object(%<\_ObjId " & EntStr & ">%).Area>%"
                ' The MText must be in the database before its field dictionary can be read and
                ' evaluated, so it is appended to the current space and registered with the
                ' transaction first.
                CurBlk.AppendEntity(NewMt)
                ActTrn.AddNewlyCreatedDBObject(NewMt, True)
                ' The field sits under the MText's extension dictionary, in the ACAD_FIELD
                ' dictionary under the key TEXT. It is opened for write because Evaluate changes
                ' it.
                Dim FldDic As DBDictionary = CType(NewMt.ExtensionDictionary.GetObject(OpenMode.ForRead), DBDictionary)
                Dim ColDic As DBDictionary = CType(FldDic.GetAt("ACAD_FIELD").GetObject(OpenMode.ForRead), DBDictionary)
                Dim NewFld As Field = CType(ColDic.GetAt("TEXT").GetObject(OpenMode.ForWrite), Field)
                NewFld.Evaluate()
                ' After evaluation the contents hold the field's result. If that text is not
                ' numeric, the result stays -1. The MText is then erased, so nothing is left in
                ' the drawing.
                If IsNumeric(NewMt.Contents) Then Area2D = CDbl(NewMt.Contents)
                NewMt.Erase()
            End Using
        ElseIf TypeOf ChkEnt Is Teigha.DatabaseServices.Region Then
            Dim RgnLoc As Teigha.DatabaseServices.Region = CType(ChkEnt, Teigha.DatabaseServices.Region)
            Area2D = RgnLoc.Area
        ElseIf TypeOf ChkEnt Is Polyline Then
            Dim PolLoc As Polyline = CType(ChkEnt, Polyline)
            Area2D = PolLoc.Area
        ElseIf TypeOf ChkEnt Is Spline Then
            Dim SplLoc As Spline = CType(ChkEnt, Spline)
            Area2D = SplLoc.Area
        End If
    End Function

    ''' <summary>
    ''' Splits a curve at the given points and adds the pieces to the block that owns the original,
    ''' returning their ids. It uses the top transaction and locks the active document while it
    ''' works. Each point is first moved to the nearest point on the curve, so points off the curve
    ''' still split it. An empty point list, a split that yields nothing, or an exception inside the
    ''' Try returns an empty or partial list. The original is erased only when DelOrg is True and
    ''' pieces were made.
    ''' </summary>
    Public Function Break(ChkEnt As Entity, PntLst As List(Of Point3d), Optional DelOrg As Boolean = False) As List(Of ObjectId)
        Dim SpcObjLst As New List(Of ObjectId)
        If PntLst.Count > 0 Then
            Dim MyTrn As Transaction = ActDbs.TransactionManager.TopTransaction
            Using Application.DocumentManager.MdiActiveDocument.LockDocument
                ' The owner block is opened for write with the forceOpenOnLockedLayer flag set, so
                ' pieces can be appended even when the original sits on a locked layer.
                Dim CurSpc As BlockTableRecord = CType(MyTrn.GetObject(ChkEnt.BlockId, OpenMode.ForWrite, False, True), BlockTableRecord)
                Try
                    ' The split works on a clone, so the original curve is untouched. A non-curve
                    ' entity makes this cast throw, and the Catch turns that into an empty result.
                    Dim PrcCrv As Curve = CType(CType(ChkEnt, Curve).Clone, Curve)
                    Dim PntCol As New Point3dCollection
                    For Each ActPnt In PntLst
                        ' False means no extension, so each point is projected onto the curve
                        ' itself. Example: a line from (0,0) to (10,0) and the point (4,3) give
                        ' the split point (4,0).
                        PntCol.Add(PrcCrv.GetClosestPointTo(ActPnt, False))
                    Next
                    Dim NewCvs As DBObjectCollection = PrcCrv.GetSplitCurves(PntCol)
                    If NewCvs.Count > 0 Then
                        For Each NewCrv As Entity In NewCvs
                            ' Each piece takes the original's XData and, through
                            ' SetPropertiesFrom, its layer, colour, linetype and other common
                            ' properties before it is added.
                            If ChkEnt.XData IsNot Nothing Then NewCrv.XData = ChkEnt.XData
                            NewCrv.SetPropertiesFrom(ChkEnt)
                            CurSpc.AppendEntity(NewCrv)
                            MyTrn.AddNewlyCreatedDBObject(NewCrv, True)
                            SpcObjLst.Add(NewCrv.ObjectId)
                        Next
                        PrcCrv.Dispose()
                        ' In a single-line If, every colon-separated statement belongs to the
                        ' condition, so UpgradeOpen and Erase both run only when DelOrg is True.
                        If DelOrg Then ChkEnt.UpgradeOpen() : ChkEnt.Erase()
                    End If
                Catch ex As Exception
                    'Do Nothing
                End Try
            End Using
        End If
        Return SpcObjLst
    End Function

    ''' <summary>
    ''' Duplicates an entity into the same owner block with DeepCloneObjects and returns the copy's
    ''' id, moved by OfsVec. The IdMapping records original-to-copy pairs, so the copy's id is
    ''' looked up under the original's id. A zero vector skips the move. Otherwise the copy is
    ''' opened for write, which needs an active transaction.
    ''' </summary>
    Public Function Copy(ChkEnt As Entity, OfsVec As Vector3d) As ObjectId
        Copy = ObjectId.Null
        Using DupIdLst As New ObjectIdCollection
            Using IdMap As New IdMapping
                DupIdLst.Add(ChkEnt.ObjectId)
                ' False for deferTranslation means ids inside the clone are translated now, so the
                ' mapped id can be used at once.
                ChkEnt.Database.DeepCloneObjects(DupIdLst, ChkEnt.BlockId, IdMap, False)
                Dim CopId As ObjectId = IdMap(ChkEnt.ObjectId).Value
                ' New Vector3d is the zero vector, so Equals tests for no offset.
                If Not OfsVec.Equals(New Vector3d) Then
                    Dim CopEnt As Entity = CType(CopId.GetObject(OpenMode.ForWrite), Entity)
                    CopEnt.TransformBy(Matrix3d.Displacement(OfsVec))
                End If
                Copy = CopId
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reports the closed flag of polylines, multilines and splines, matched by exact type name. A
    ''' Face always counts as closed. Every other type, including Line, Arc and Circle, returns
    ''' False.
    ''' </summary>
    Public Function IsClosed(ChkEnt As Entity) As Boolean
        IsClosed = False
        Select Case ChkEnt.GetType.Name
            Case "Face"
                IsClosed = True
            Case "Mline"
                Dim PrcMln As Mline = CType(ChkEnt, Mline)
                IsClosed = PrcMln.IsClosed
            Case "Polyline"
                Dim PrcPly As Polyline = CType(ChkEnt, Polyline)
                IsClosed = PrcPly.Closed
            Case "Polyline2d"
                Dim PrcPly As Polyline2d = CType(ChkEnt, Polyline2d)
                IsClosed = PrcPly.Closed
            Case "Polyline3d"
                Dim PrcPly As Polyline3d = CType(ChkEnt, Polyline3d)
                IsClosed = PrcPly.Closed
            Case "Spline"
                Dim PrcSpl As Spline = CType(ChkEnt, Spline)
                IsClosed = PrcSpl.Closed
        End Select
    End Function

    Public Function IsCurve(ChkEnt As Entity) As Boolean
        ' Tests whether the exact type name appears in the comma-separated CurveTypes list. The
        ' list is split again on every call, and the comparison is case-sensitive.
        Dim CrvLst As New List(Of String)(CurveTypes.Split(CChar(",")))
        Return CrvLst.Contains(ChkEnt.GetType.Name)
    End Function

    Public Function IsLinear(ChkEnt As Entity) As Boolean
        Dim SegTyp As String = ChkEnt.GetType.Name
        ' A fixed set of exact type names. Matching is case-sensitive, and derived classes are not
        ' matched.
        Dim LinLst As New List(Of String)({"Face", "Line", "Mline", "Polyline", "Polyline2d", "Polyline3d", "Spline"})
        Return LinLst.Contains(SegTyp)
    End Function

    ''' <summary>
    ''' Returns the points where two curves cross in plan, or an empty list when either entity is
    ''' not a Curve. Lightweight polylines are flattened by setting their elevation to 0, which
    ''' opens them for write and changes them in the database. Other non-planar curves are projected
    ''' onto the XY plane along Z into temporary curves. Only points on both operands are kept, so
    ''' extensions of the curves do not count.
    ''' </summary>
    Public Function IntersectPoints(PriEnt As Entity, SecEnt As Entity) As List(Of Point3d)
        IntersectPoints = New List(Of Point3d)
        Dim Nrm As New Vector3d(0, 0, 1)
        Dim NrmPnt As New Point3d(0, 0, 0)
        ' The world XY plane through the origin is the projection target, and Nrm also serves as
        ' the projection direction.
        Dim PrjFlg As New Plane(NrmPnt, Nrm)
        If TypeOf PriEnt Is Polyline Then
            Dim PriPly As Polyline = CType(PriEnt, Polyline)
            PriPly.UpgradeOpen()
            PriPly.Elevation = 0
        End If
        If TypeOf SecEnt Is Polyline Then
            Dim SecPly As Polyline = CType(SecEnt, Polyline)
            SecPly.UpgradeOpen()
            SecPly.Elevation = 0
        End If
        Dim CurCrv As Curve = TryCast(PriEnt, Curve)
        If CurCrv IsNot Nothing Then
            ' GetProjectedCurve returns a new curve, so CurCrv may no longer be the entity passed
            ' in. Planar curves are used as they are, even when they lie at a height other than
            ' zero.
            If Not CurCrv.IsPlanar Then CurCrv = CurCrv.GetProjectedCurve(PrjFlg, Nrm)
            Dim ObjCrv As Curve = TryCast(SecEnt, Curve)
            If ObjCrv IsNot Nothing Then
                If Not ObjCrv.IsPlanar Then ObjCrv = ObjCrv.GetProjectedCurve(PrjFlg, Nrm)
                Dim IntPnts As New Point3dCollection()
                CurCrv.IntersectWith(ObjCrv, Intersect.OnBothOperands, IntPnts, IntPtr.Zero, IntPtr.Zero)
                IntersectPoints = ToList3D(IntPnts)
                ' Only the temporary projected curves are disposed. The reference comparisons
                ' leave the caller's entities alone.
                If CurCrv IsNot PriEnt Then CurCrv.Dispose()
                If ObjCrv IsNot SecEnt Then ObjCrv.Dispose()
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the name of the linetype the entity displays. For BYLAYER, matched ignoring case,
    ''' the name of the layer's linetype record is read through GetObject, which needs an active
    ''' transaction. Any other value, BYBLOCK included, is returned unchanged. The Continuous
    ''' default is always overwritten by one of the two branches.
    ''' </summary>
    Public Function LtypeShown(ChkEnt As Entity) As String
        'Bylayer = Layer Linetype
        LtypeShown = "Continuous"
        If String.Equals(ChkEnt.Linetype, "BYLAYER", StringComparison.OrdinalIgnoreCase) Then
            Dim LayTblRcd As LayerTableRecord = CType(ChkEnt.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            Dim LinTblRcd As LinetypeTableRecord = CType(LayTblRcd.LinetypeObjectId.GetObject(OpenMode.ForRead), LinetypeTableRecord)
            ' For BYLAYER the layer's linetype name is returned.
            LtypeShown = LinTblRcd.Name
        Else
            LtypeShown = ChkEnt.Linetype
        End If
    End Function

    Public Function MultiPoint(ChkEnt As Entity) As Boolean
        MultiPoint = False
        ' True only for the listed exact type names. Polyline2d is not among them, so it returns
        ' False.
        Select Case ChkEnt.GetType.Name
            Case "Mline", "Polyline", "Polyline3d", "Spline", "FeatureLine"
                MultiPoint = True
        End Select
    End Function

    ''' <summary>
    ''' Samples an entity into an ordered point list whose density depends on TarSeg: 0 gives the
    ''' defining points, a positive value subdivides lengths, and for some types a negative value
    ''' selects another mode. Arcs and multilines are turned into temporary lightweight polylines
    ''' and handled by a recursive call, because inside the function its name followed by arguments
    ''' calls the function rather than indexing the result list. Closed shapes repeat their first
    ''' point at the end. Types with no case return an empty list.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function Points(ChkEnt As Entity, Optional TarSeg As Double = 0) As List(Of Point3d)
        'TarSeg(Not Supported On: ArcAlign,Dimension,DbText,FeatureLine,Leader,Mline,MLeader,MText,PdfReference,
        'Point,Polyline,Polyline2d,Solid,Spline,TextBox,Xline)
        'TarSeg > 0 = Each New Point Every Target Distance From The Start
        'TarSeg = 0 = Start And End Points (long Line = Start,End / Arc = Start,End / Circle = 4 Points At: 0,90,180,270)
        Points = New List(Of Point3d)
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim PrcArc As Arc = CType(ChkEnt, Arc)
                If TarSeg = 0 Then
                    Points.Add(PrcArc.StartPoint)
                    Points.Add(PrcArc.EndPoint)
                ElseIf TarSeg > 0 Then
                    Points.Add(PrcArc.StartPoint)
                    ' The step is the length divided by the rounded segment count, so the points
                    ' are spaced evenly rather than exactly TarSeg apart. Example: length 10 and
                    ' TarSeg 3 give CInt(3.33) = 3 segments and a step of 3.33. CInt rounds halves
                    ' to even, so a ratio of 2.5 becomes 2.
                    Dim ChkDst = PrcArc.Length / CInt(PrcArc.Length / TarSeg)
                    For PosNum As Double = ChkDst To PrcArc.Length Step ChkDst
                        Points.Add(PrcArc.GetPointAtDist(PosNum))
                    Next
                    Points.Add(PrcArc.EndPoint)
                Else
                    Dim ChkDst As Double = 0
                    Dim TotAng As Double = 0
                    ' The included angle wraps through zero when the end angle is the smaller one.
                    ' Example: a start of 350 degrees and an end of 10 degrees give 2π − 6.109 +
                    ' 0.175 ≈ 0.349 rad, which is 20 degrees.
                    If PrcArc.EndAngle > PrcArc.StartAngle Then
                        TotAng = PrcArc.EndAngle - PrcArc.StartAngle
                    Else
                        TotAng = (2 * Math.PI) - PrcArc.StartAngle + PrcArc.EndAngle
                    End If
                    ' A polyline bulge is the tangent of a quarter of the included angle, so the
                    ' 20-degree example gives tan(5°) ≈ 0.087 on the first vertex.
                    ChkDst = Math.Tan(TotAng / 4)
                    Dim TmpPwl As New Polyline(2)
                    TmpPwl.AddVertexAt(0, SupExtPoint3d.To2D(PrcArc.StartPoint), ChkDst, 0, 0)
                    TmpPwl.AddVertexAt(1, SupExtPoint3d.To2D(PrcArc.EndPoint), 0, 0, 0)
                    TmpPwl.Elevation = PrcArc.Center.Z
                    ' The negative TarSeg is passed on. In the Polyline case, a value of -1 or
                    ' below hands the polyline to DeCurved with 0.1, while a value between -1 and
                    ' 0 yields only the two vertices.
                    Points = Points(TmpPwl, TarSeg)
                    TmpPwl.Dispose()
                End If
            Case "BlockReference"
                Dim PrcBlk As BlockReference = CType(ChkEnt, BlockReference)
                Points.Add(PrcBlk.Position)
            Case "Circle"
                Dim PrcCrc As Circle = CType(ChkEnt, Circle)
                ' With TarSeg 0 only the centre is returned. Otherwise PntPolar is called for the
                ' angles 0, 12, … 360, which gives 31 points whatever the TarSeg value.
                If TarSeg = 0 Then
                    Points.Add(PrcCrc.Center)
                Else
                    Dim Ang1 As Double = 0
                    While Ang1 <= 360
                        Dim Pnt1 As Point3d = PntPolar(PrcCrc.Center, Ang1, PrcCrc.Radius, Double.MinValue)
                        Points.Add(Pnt1)
                        Ang1 += 12
                    End While
                End If
            Case "Ellipse"
                Dim PrcElp As Ellipse = CType(ChkEnt, Ellipse)
                ' TarSeg 0 returns no points for an ellipse. A negative value samples the length
                ' in steps of one fiftieth. A positive value uses TarSeg itself as the step,
                ' starting at distance 0.
                If TarSeg <> 0 Then
                    Dim TotDst As Double = PrcElp.GetDistanceAtParameter(PrcElp.EndParam)
                    Dim ChkDst As Double = TotDst / 50
                    If TarSeg > 0 Then ChkDst = TarSeg
                    For PosNum As Double = 0 To TotDst Step ChkDst
                        Points.Add(PrcElp.GetPointAtDist(PosNum))
                    Next
                End If
            Case "Face"
                Dim PrcFce As Face = CType(ChkEnt, Face)
                For k As Integer = 0 To 3
                    Points.Add(PrcFce.GetVertexAt(CType(k, Short)))
                Next
                ' The first corner is appended again, so the four corners form a closed outline of
                ' five points.
                Points.Add(Points.Item(0))
            Case "Mline"
                Dim PrcMln As Mline = CType(ChkEnt, Mline)
                ' The temporary polyline is never added to the database. It only lets the Polyline
                ' case sample the multiline's vertices, and the Finally disposes it even if
                ' sampling throws.
                Dim NewPly As New Polyline(PrcMln.NumberOfVertices)
                Try
                    For i As Integer = 0 To PrcMln.NumberOfVertices - 1
                        NewPly.AddVertexAt(i, SupExtPoint3d.To2D(PrcMln.VertexAt(i)), 0, 0, 0)
                    Next
                    NewPly.Closed = PrcMln.IsClosed
                    Points = Points(NewPly, TarSeg)
                Finally
                    If NewPly IsNot Nothing Then NewPly.Dispose()
                End Try
            Case "MText"
                Dim PrcTxt As MText = CType(ChkEnt, MText)
                Points.Add(PrcTxt.Location)
            Case "Line"
                Dim PrcLin As Line = CType(ChkEnt, Line)
                Points.Add(PrcLin.StartPoint)
                If TarSeg > 0 Then
                    Dim ChkDst = PrcLin.Length / CInt(PrcLin.Length / TarSeg)
                    ' The loop stops half a step short of the length, so the last subdivision
                    ' point cannot coincide with the end point added after it. Example: length 10
                    ' and TarSeg 4 give CInt(2.5) = 2 segments, a step of 5, and points at 0, 5
                    ' and 10.
                    For PosNum As Double = ChkDst To PrcLin.Length - ChkDst / 2 Step ChkDst
                        Points.Add(PrcLin.GetPointAtDist(PosNum))
                    Next
                End If
                Points.Add(PrcLin.EndPoint)
            Case "DBPoint"
                Dim PrcPnt As DBPoint = CType(ChkEnt, DBPoint)
                Points.Add(PrcPnt.Position)
            Case "PolyFaceMesh"
                Dim New3dPly As PolyFaceMesh = CType(ChkEnt, PolyFaceMesh)
                ' Enumerating a PolyFaceMesh yields both vertex and face records, and only the
                ' vertices contribute positions.
                For Each VtxId As ObjectId In New3dPly
                    Dim VtxTmp As Entity = CType(VtxId.GetObject(OpenMode.ForRead), Entity)
                    If TypeOf VtxTmp Is PolyFaceMeshVertex Then
                        Dim MshVtx As PolyFaceMeshVertex = CType(VtxTmp, PolyFaceMeshVertex)
                        Points.Add(MshVtx.Position)
                    End If
                Next
            Case "Polyline"
                Dim PrcPly As Polyline = CType(ChkEnt, Polyline)
                ' Values above -1 walk the vertices. With TarSeg > 0, each segment is measured
                ' between consecutive vertex parameters and filled with evenly spaced points,
                ' using the same rounded-count rule as lines.
                If TarSeg > -1 Then
                    For i As Integer = 0 To PrcPly.NumberOfVertices - 1
                        Points.Add(PrcPly.GetPoint3dAt(i))
                        If TarSeg > 0 Then
                            Dim StrDst, NxtDst, TotDst, ChkVtx As Double
                            StrDst = PrcPly.GetDistanceAtParameter(SupExtInteger.ToDouble(i))
                            NxtDst = 0
                            If i < PrcPly.NumberOfVertices - 1 Then
                                NxtDst = PrcPly.GetDistanceAtParameter(CDbl(i + 1))
                            Else
                                ' For the last vertex the segment ends at EndParam, which on a
                                ' closed polyline covers the closing segment back to the first
                                ' vertex.
                                NxtDst = PrcPly.GetDistanceAtParameter(PrcPly.EndParam)
                            End If
                            TotDst = NxtDst - StrDst
                            ChkVtx = TotDst / CInt(TotDst / TarSeg)
                            ' The half-step bound keeps the subdivision from repeating the next
                            ' vertex, which the following iteration adds itself.
                            For ActDst As Double = StrDst + ChkVtx To StrDst + TotDst - ChkVtx / 2 Step ChkVtx
                                Points.Add(PrcPly.GetPointAtDist(ActDst))
                            Next
                        End If
                    Next
                    If PrcPly.Closed Then Points.Add(Points.Item(0))
                Else
                    Points = DeCurved(PrcPly, 0.1)
                End If
            Case "Polyline2d"
                Dim NewPly As Polyline2d = CType(ChkEnt, Polyline2d)
                ' A polyline in the database is iterated by vertex id, skipping erased vertices.
                ' One that is not in the database is enumerated as vertex objects directly.
                If NewPly.ObjectId.IsResident Then
                    For Each VtxId As ObjectId In NewPly
                        If Not VtxId.IsErased Then
                            Dim NewVtx As Vertex2d = CType(VtxId.GetObject(OpenMode.ForRead), Vertex2d)
                            Points.Add(NewVtx.Position)
                        End If
                    Next
                Else
                    For Each NewVtx As Vertex2d In NewPly
                        Points.Add(NewVtx.Position)
                    Next
                End If
            Case "Polyline3d"
                Dim New3dPly As Polyline3d = CType(ChkEnt, Polyline3d)
                For Each VtxId As ObjectId In New3dPly
                    Dim NewVtx As PolylineVertex3d = CType(VtxId.GetObject(OpenMode.ForRead), PolylineVertex3d)
                    Points.Add(New Point3d(NewVtx.Position.X, NewVtx.Position.Y, NewVtx.Position.Z))
                Next
                ' Before subdividing, the vertex list goes through SupExtPoint3d.PurgeDups, and
                ' then the closing point is added for closed polylines.
                If TarSeg > 0 Then SupExtPoint3d.PurgeDups(Points, True)
                If New3dPly.Closed Then Points.Add(Points.Item(0))
                If TarSeg > 0 Then
                    ' Points are keyed by their distance along the polyline. The sorted dictionary
                    ' therefore returns them in path order, and a point whose distance is already
                    ' present is not added twice.
                    Dim PntDct As New SortedDictionary(Of Double, Point3d)
                    For Each ActPnt In Points
                        Dim ActDst As Double = New3dPly.GetDistAtPoint(ActPnt)
                        If Not PntDct.ContainsKey(ActDst) Then PntDct.Add(ActDst, ActPnt)
                    Next
                    For ActInd As Integer = 0 To Points.Count - 2
                        Dim ChkPnt As Point3d = Points.Item(ActInd + 0)
                        Dim NxtPnt As Point3d = Points.Item(ActInd + 1)
                        Dim ChkDst As Double = New3dPly.GetDistAtPoint(ChkPnt)
                        Dim ChkLen As Double = ChkPnt.DistanceTo(NxtPnt)
                        ' Each stretch between consecutive listed points is measured as a straight
                        ' chord and divided by the rounded count. New points are then placed at
                        ' that spacing from the start point's distance.
                        Dim ChkVtx As Double = ChkLen / CInt(ChkLen / TarSeg)
                        For ActDst As Double = ChkDst + ChkVtx To ChkDst + ChkLen Step ChkVtx
                            If Not PntDct.ContainsKey(ActDst) Then PntDct.Add(ActDst, New3dPly.GetPointAtDist(ActDst))
                        Next
                    Next
                    ' The list is rebuilt from the dictionary, so the result is ordered by
                    ' distance along the polyline rather than by vertex.
                    Points.Clear()
                    For Each ActKvp As KeyValuePair(Of Double, Point3d) In PntDct
                        Points.Add(ActKvp.Value)
                    Next
                End If
            Case "RasterImage"
                Dim PrcRst As RasterImage = CType(ChkEnt, RasterImage)
                Points = SupExtRasterRef.Corners(PrcRst)
                Points.Add(Points.Item(0))
            ' A Solid's corners are taken in the order 0, 1, 3, 2 because its third and fourth
            ' points are stored crosswise. This order traces the outline, which is then closed by
            ' repeating point 0.
            Case "Solid"
                Dim PrcSld As Solid = CType(ChkEnt, Solid)
                Points.Add(PrcSld.GetPointAt(0))
                Points.Add(PrcSld.GetPointAt(1))
                Points.Add(PrcSld.GetPointAt(3))
                Points.Add(PrcSld.GetPointAt(2))
                Points.Add(PrcSld.GetPointAt(0))
            Case "Spline"
                Dim PrcSpl As Spline = CType(ChkEnt, Spline)
                ' With TarSeg 0 only fit points are returned, so a spline defined by control
                ' points alone gives an empty list, and the closing step below is skipped.
                If TarSeg = 0 Then
                    If PrcSpl.HasFitData Then
                        For i As Integer = 0 To PrcSpl.NumFitPoints - 1
                            Points.Add(PrcSpl.GetFitPointAt(i))
                        Next
                    End If
                ElseIf TarSeg <> 0 Then
                    Dim ActInc, TotDst As Double
                    TotDst = PrcSpl.GetDistanceAtParameter(PrcSpl.EndParam)
                    ' By default the length is cut into 100 steps, and a positive TarSeg replaces
                    ' that step. The start and end points are added outside the loop, which runs
                    ' from one step in to one step short.
                    ActInc = TotDst / 100
                    If TarSeg > 0 Then ActInc = TarSeg
                    Points.Add(PrcSpl.StartPoint)
                    For ActPos As Double = ActInc To TotDst - ActInc Step ActInc
                        Dim NewPnt As Point3d = PrcSpl.GetPointAtDist(ActPos)
                        Points.Add(New Point3d(NewPnt.X, NewPnt.Y, NewPnt.Z))
                    Next
                    Points.Add(PrcSpl.EndPoint)
                End If
                If PrcSpl.Closed AndAlso Points.Count > 0 Then Points.Add(Points.Item(0))
            Case "DBText"
                Dim PrcTxt As DBText = CType(ChkEnt, DBText)
                Points.Add(PrcTxt.Position)
        End Select
    End Function

    ''' <summary>
    ''' Reads every public property of the entity through reflection and returns its name with the
    ''' ToString text of its value. A property whose getter throws, or whose value is Nothing so
    ''' that ToString fails, is silently left out. The values are first gathered in a
    ''' SortedDictionary so that they are copied into the result in name order.
    ''' </summary>
    Public Function Properties(ChkEnt As Entity) As Dictionary(Of String, String)
        Dim TmpDic As New SortedDictionary(Of String, String)
        For Each ActNfo As PropertyInfo In ChkEnt.GetType.GetProperties()
            Try
                TmpDic.Add(ActNfo.Name, ActNfo.GetValue(ChkEnt, Nothing).ToString)
            Catch ex As Exception
            End Try
        Next
        Dim RetDic As New Dictionary(Of String, String)
        For Each Kvp As KeyValuePair(Of String, String) In TmpDic
            RetDic.Add(Kvp.Key, Kvp.Value)
        Next
        Return RetDic
    End Function

    <System.Runtime.CompilerServices.Extension> Public Function PropertyList(ChkEnt As Entity, Optional ExcLst As List(Of String) = Nothing) As List(Of PropertyInfo)
        ' Returns the entity type's public properties, minus any whose names appear in ExcLst,
        ' compared case-sensitively. Nothing for ExcLst keeps them all.
        PropertyList = New List(Of PropertyInfo)(ChkEnt.GetType.GetProperties())
        If ExcLst IsNot Nothing Then
            Dim Indx As Integer = 0
            Dim GdgLst As New List(Of Integer)
            For Each Nfo As PropertyInfo In PropertyList
                If ExcLst.Contains(Nfo.Name) Then GdgLst.Add(Indx)
                Indx += 1
            Next
            ' Indices are removed from the highest down, so each RemoveAt leaves the positions
            ' still to be removed unchanged. Example: removing index 1 first would shift the old
            ' item 3 to position 2 before index 3 is removed.
            GdgLst.Reverse()
            For Each Indx In GdgLst
                PropertyList.RemoveAt(Indx)
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the ACI colour index the entity shows. When its index equals ColorByLayer, the layer
    ''' record is opened, which needs an active transaction. An ACI layer colour is returned as it
    ''' is, and any other colour method is mapped from its red, green and blue to the nearest index
    ''' with LookUpAci. Otherwise the entity's own index is returned.
    ''' </summary>
    Public Function ColorShown(ChkEnt As Entity) As Integer
        ColorShown = ColorByLayer
        If ChkEnt.Color.ColorIndex = ColorByLayer Then
            Dim LayTblRcd As LayerTableRecord = CType(ChkEnt.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            If LayTblRcd.Color.ColorMethod = Teigha.Colors.ColorMethod.ByAci Then
                ColorShown = LayTblRcd.Color.ColorIndex
            Else
                ColorShown = Teigha.Colors.EntityColor.LookUpAci(LayTblRcd.Color.Red, LayTblRcd.Color.Green, LayTblRcd.Color.Blue)
            End If
        Else
            ColorShown = ChkEnt.Color.ColorIndex
        End If
    End Function

    ''' <summary>
    ''' Returns the displayed colour as a System.Drawing.Color with alpha. A by-layer entity takes
    ''' the layer's colour value, and any other entity takes its own. When no alpha is applied, the
    ''' colour keeps the alpha that ColorValue carries.
    ''' </summary>
    Public Function TrueColor(ChkEnt As Entity) As Color
        Dim NewCol As Color
        If ChkEnt.ColorIndex = ColorByLayer Then
            Dim LayTblRcd As LayerTableRecord = CType(ChkEnt.LayerId.GetObject(OpenMode.ForRead), LayerTableRecord)
            NewCol = LayTblRcd.Color.ColorValue
            ' The entity's own alpha is applied, or the layer's when the entity takes it by layer.
            If ChkEnt.Transparency.IsByAlpha Then
                NewCol = Color.FromArgb(ChkEnt.Transparency.Alpha, NewCol.R, NewCol.G, NewCol.B)
            ElseIf ChkEnt.Transparency.IsByLayer AndAlso LayTblRcd.Transparency.IsByAlpha Then
                NewCol = Color.FromArgb(LayTblRcd.Transparency.Alpha, NewCol.R, NewCol.G, NewCol.B)
            End If
        Else
            NewCol = ChkEnt.Color.ColorValue
            If ChkEnt.Transparency.IsByAlpha Then
                NewCol = Color.FromArgb(ChkEnt.Transparency.Alpha, NewCol.R, NewCol.G, NewCol.B)
            End If
        End If
        TrueColor = NewCol
    End Function

    ''' <summary>
    ''' Hatches and lightweight polylines report their Elevation property. Any other entity whose
    ''' extents have a Depth of zero, that is a flat box, reports the Z of the box centre.
    ''' Everything else returns 0, so a result of 0 does not prove the entity lies at Z 0.
    ''' </summary>
    Public Function GetElevation(PrcEnt As Entity) As Double
        GetElevation = 0
        If TypeOf PrcEnt Is Hatch Then
            Dim PrcHtc As Hatch = CType(PrcEnt, Hatch)
            GetElevation = PrcHtc.Elevation
        ElseIf TypeOf PrcEnt Is Polyline Then
            Dim PrcPly As Polyline = CType(PrcEnt, Polyline)
            GetElevation = PrcPly.Elevation
        ElseIf Depth(PrcEnt.GeometricExtents) = 0 Then
            GetElevation = SupExtExtents3d.Center(PrcEnt.GeometricExtents).Z
        End If
    End Function

    ''' <summary>
    ''' Mirrors GetElevation. Hatches and lightweight polylines get the new Elevation directly,
    ''' other flat entities are moved along Z by the difference, and entities with non-zero depth
    ''' are left unchanged. The entity must be open for write. Example: a flat entity at Z 5 with
    ''' NewElv 2 is moved by (0, 0, -3).
    ''' </summary>
    Public Sub SetElevation(PrcEnt As Entity, NewElv As Double)
        If TypeOf PrcEnt Is Hatch Then
            Dim PrcHtc As Hatch = CType(PrcEnt, Hatch)
            PrcHtc.Elevation = NewElv
        ElseIf TypeOf PrcEnt Is Polyline Then
            Dim PrcPly As Polyline = CType(PrcEnt, Polyline)
            PrcPly.Elevation = NewElv
        ElseIf Depth(PrcEnt.GeometricExtents) = 0 Then
            Dim OldElv As Double = SupExtExtents3d.Center(PrcEnt.GeometricExtents).Z
            Dim OfsVec As Vector3d = New Vector3d(0, 0, NewElv - OldElv)
            PrcEnt.TransformBy(Matrix3d.Displacement(OfsVec))
        End If
    End Sub

    ''' <summary>
    ''' Breaks a line or lightweight polyline into Segment records holding a begin point, an end
    ''' point and, for polylines, the bulge of the segment's start vertex. Other types give an empty
    ''' list.
    ''' </summary>
    Public Function Segments(ChkEnt As Entity) As List(Of Segment)
        Segments = New List(Of Segment)
        If TypeOf ChkEnt Is Line Then
            Dim LinOrg As Line = CType(ChkEnt, Line)
            Dim LinTmp As New Segment With {.BegPnt = LinOrg.StartPoint, .EndPnt = LinOrg.EndPoint}
            Segments.Add(LinTmp)
        ElseIf TypeOf ChkEnt Is Polyline Then
            Dim PlyTmp As Polyline = CType(ChkEnt, Polyline)
            Dim md, nd As Integer
            ' The loop's upper bound is the last segment index: for n vertices it is n - 1 when
            ' closed (n segments, including the closing one) and n - 2 when open. VB fixes a For
            ' bound when the loop starts, so reassigning md inside the loop changes only the
            ' end-vertex index, not the number of passes.
            md = CType(IIf(PlyTmp.Closed, PlyTmp.NumberOfVertices - 1, PlyTmp.NumberOfVertices - 2), Integer)
            For Sgn As Integer = 0 To md
                If Sgn < PlyTmp.NumberOfVertices - 1 Then
                    nd = Sgn + 0
                    md = Sgn + 1
                Else
                    nd = PlyTmp.NumberOfVertices - 1
                    md = 0
                End If
                Dim NewSgm As New Segment With {.BegPnt = PlyTmp.GetPoint3dAt(nd), .EndPnt = PlyTmp.GetPoint3dAt(md), .BulFac = PlyTmp.GetBulgeAt(nd)}
                Segments.Add(NewSgm)
            Next
        End If
    End Function

    Public Sub AddAllowed(ByRef SelOpt As PromptEntityOptions)
        ' Adds five annotation classes to the allowed list with exact matching switched on, so the
        ' caller's options receive the restriction.
        SelOpt.AddAllowedClass(GetType(Dimension), True)
        SelOpt.AddAllowedClass(GetType(Leader), True)
        SelOpt.AddAllowedClass(GetType(MLeader), True)
        SelOpt.AddAllowedClass(GetType(MText), True)
        SelOpt.AddAllowedClass(GetType(DBText), True)
    End Sub

    Public Function HasText(AnnEnt As Entity) As Boolean
        ' True for the seven annotation types that GetText and SetText handle. It matches with
        ' TypeOf, so derived classes count as well, and every other entity returns False.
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
        End If
        Return False
    End Function

    '    Tag attribute
    'String expression of the multiline attribute's value
    'Dimension
    'String expression of the dimension's value
    'Leader
    'String expression of the attached annotation object's value
    'MLeader
    'String expression of the annotation object's value
    'MText
    'String value
    'Text
    'String value
    'Tolerance
    'String value

    Public Function GetText(AnnEnt As Entity, Optional IncCod As Boolean = True) As String
        ' Returns the text of an annotation. For multiline attributes, leader annotations, MText
        ' and multileaders, IncCod picks the raw Contents with formatting codes (True) or the
        ' plain Text (False). IIf evaluates both arguments, so both properties are read either
        ' way. Other handled types return their single text property, and unhandled types return
        ' an empty string.
        Dim AnnTag As String = ""
        If TypeOf AnnEnt Is AttributeReference Then
            Dim AttLoc As AttributeReference = CType(AnnEnt, AttributeReference)
            If AttLoc.IsMTextAttribute Then
                Dim ChkTxt As MText = AttLoc.MTextAttribute
                AnnTag = CStr(IIf(IncCod, ChkTxt.Contents, ChkTxt.Text))
            Else
                AnnTag = AttLoc.TextString
            End If
        ElseIf TypeOf AnnEnt Is Dimension Then
            Dim NewDim As Dimension = CType(AnnEnt, Dimension)
            AnnTag = NewDim.DimensionText
        ElseIf TypeOf AnnEnt Is Leader Then
            Dim ChkLdr As Leader = CType(AnnEnt, Leader)
            If ChkLdr.Annotation.IsValid Then
                ' The annotation is cast to MText, so the leader's annotation must be an MText. An
                ' invalid annotation id leaves the result empty.
                Dim NewMlt As MText = CType(ChkLdr.Annotation.GetObject(OpenMode.ForRead), MText)
                AnnTag = CStr(IIf(IncCod, NewMlt.Contents, NewMlt.Text))
            End If
        ElseIf TypeOf AnnEnt Is MText Then
            Dim NewMlt As MText = CType(AnnEnt, MText)
            AnnTag = CStr(IIf(IncCod, NewMlt.Contents, NewMlt.Text))
        ElseIf TypeOf AnnEnt Is DBText Then
            Dim NewDbt As DBText = CType(AnnEnt, DBText)
            AnnTag = NewDbt.TextString
        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            Dim NewFcf As FeatureControlFrame = CType(AnnEnt, FeatureControlFrame)
            AnnTag = NewFcf.Text
        ElseIf TypeOf AnnEnt Is MLeader Then
            Dim ChkLdr As MLeader = CType(AnnEnt, MLeader)
            AnnTag = CStr(IIf(IncCod, ChkLdr.MText.Contents, ChkLdr.MText.Text))
        End If
        Return AnnTag
    End Function

    <System.Runtime.CompilerServices.Extension> Public Sub SetText(ByRef AnnEnt As Entity, TxtStr As String)
        ' Writes TxtStr into the same text property that GetText reads for that type when IncCod
        ' is True. The entity must already be open for write; only a leader's annotation MText is
        ' opened for write here.
        If TypeOf AnnEnt Is AttributeReference Then
            Dim AttLoc As AttributeReference = CType(AnnEnt, AttributeReference)
            If AttLoc.IsMTextAttribute Then
                Dim ChkTxt As MText = AttLoc.MTextAttribute
                ChkTxt.Contents = TxtStr
                ' The MText is taken from the attribute, changed and assigned back before
                ' UpdateMTextAttribute refreshes the attribute from it.
                AttLoc.MTextAttribute = ChkTxt
                AttLoc.UpdateMTextAttribute()
            Else
                AttLoc.TextString = TxtStr
            End If
        ElseIf TypeOf AnnEnt Is Dimension Then
            Dim NewDim As Dimension = CType(AnnEnt, Dimension)
            NewDim.DimensionText = TxtStr
        ElseIf TypeOf AnnEnt Is Leader Then
            Dim ChkLdr As Leader = CType(AnnEnt, Leader)
            ' As in GetText, a leader without an annotation is left as it is.
            If ChkLdr.Annotation.IsValid Then
                Dim LdrMlt As MText = CType(ChkLdr.Annotation.GetObject(OpenMode.ForWrite), MText)
                LdrMlt.Contents = TxtStr
            End If
        ElseIf TypeOf AnnEnt Is MText Then
            Dim NewMlt As MText = CType(AnnEnt, MText)
            NewMlt.Contents = TxtStr
        ElseIf TypeOf AnnEnt Is DBText Then
            Dim NewDbt As DBText = CType(AnnEnt, DBText)
            NewDbt.TextString = TxtStr
        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            Dim NewFcf As FeatureControlFrame = CType(AnnEnt, FeatureControlFrame)
            NewFcf.Text = TxtStr
        ElseIf TypeOf AnnEnt Is MLeader Then
            Dim ChkLdr As MLeader = CType(AnnEnt, MLeader)
            Dim LdrMlt As MText = ChkLdr.MText
            LdrMlt.Contents = TxtStr
            ' The changed MText is assigned back to the multileader so the new contents reach it.
            ChkLdr.MText = LdrMlt
        End If
    End Sub

    ''' <summary>
    ''' Returns the editable points of an entity in the order SetPoints reads them for the same
    ''' type, so a caller can transform the list and write it back. Where a size matters, an extra
    ''' point encodes it: a circle adds a point from PntPolar at angle 45 and radius distance, and
    ''' text adds one Height away at angle 0, which SetPoints measures back into radius and height.
    ''' Unknown non-dimension types print a message through EchoString and return an empty list.
    ''' Dimensions other than RotatedDimension return an empty list silently.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function GetPoints(ChkEnt As Entity) As List(Of Point3d)
        GetPoints = New List(Of Point3d)
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim PrcArc As Arc = CType(ChkEnt, Arc)
                GetPoints.Add(PrcArc.Center)
                GetPoints.Add(PrcArc.StartPoint)
                GetPoints.Add(PrcArc.EndPoint)
            Case "BlockReference"
                Dim PrcBlk As BlockReference = CType(ChkEnt, BlockReference)
                GetPoints.Add(PrcBlk.Position)
            Case "Circle"
                Dim PrcCrc As Circle = CType(ChkEnt, Circle)
                GetPoints.Add(PrcCrc.Center)
                GetPoints.Add(PntPolar(PrcCrc.Center, 45, PrcCrc.Radius, Double.MinValue))
            ' Ellipse has an empty case, so it returns no points and is not reported as
            ' unsupported.
            Case "Ellipse"
            Case "Face"
                Dim PrcFce As Face = CType(ChkEnt, Face)
                For i As Integer = 0 To 3
                    GetPoints.Add(PrcFce.GetVertexAt(CType(i, Short)))
                Next
            Case "Mline"
                Dim PrcMln As Mline = CType(ChkEnt, Mline)
                For Indx As Integer = 0 To PrcMln.NumberOfVertices - 1
                    GetPoints.Add(PrcMln.VertexAt(Indx))
                Next
            Case "MText"
                Dim PrcTxt As MText = CType(ChkEnt, MText)
                GetPoints.Add(PrcTxt.Location)
            Case "Line"
                Dim PrcLin As Line = CType(ChkEnt, Line)
                GetPoints.Add(PrcLin.StartPoint)
                GetPoints.Add(PrcLin.EndPoint)
            Case "PdfReference"
                Dim PrcRef As PdfReference = CType(ChkEnt, PdfReference)
                GetPoints.Add(PrcRef.Position)
            Case "DBPoint"
                Dim PrcPnt As DBPoint = CType(ChkEnt, DBPoint)
                GetPoints.Add(PrcPnt.Position)
            Case "PolyFaceMesh"
                Dim New3dPly As PolyFaceMesh = CType(ChkEnt, PolyFaceMesh)
                For Each VtxId As ObjectId In New3dPly
                    Dim VtxTmp As DBObject = VtxId.GetObject(OpenMode.ForRead)
                    If TypeOf VtxTmp Is PolyFaceMeshVertex Then
                        Dim MshVtx As PolyFaceMeshVertex = CType(VtxTmp, PolyFaceMeshVertex)
                        GetPoints.Add(MshVtx.Position)
                    End If
                Next
            Case "Polyline"
                Dim PrcPly As Polyline = CType(ChkEnt, Polyline)
                For i As Integer = 0 To PrcPly.NumberOfVertices - 1
                    GetPoints.Add(PrcPly.GetPoint3dAt(i))
                Next
            Case "Polyline2d"
                Dim NewPly As Polyline2d = CType(ChkEnt, Polyline2d)
                For Each VtxId As ObjectId In NewPly
                    If Not VtxId.IsErased Then
                        Dim NewVtx As Vertex2d = CType(VtxId.GetObject(OpenMode.ForRead), Vertex2d)
                        GetPoints.Add(NewVtx.Position)
                    End If
                Next
            Case "Polyline3d"
                Dim New3dPly As Polyline3d = CType(ChkEnt, Polyline3d)
                For Each VtxId As ObjectId In New3dPly
                    If Not VtxId.IsErased Then
                        Dim NewVtx As PolylineVertex3d = CType(VtxId.GetObject(OpenMode.ForRead), PolylineVertex3d)
                        GetPoints.Add(NewVtx.Position)
                    End If
                Next
            Case "RasterImage"
                Dim PrcImg As RasterImage = CType(ChkEnt, RasterImage)
                ' The corner list from SupExtRasterRef.Corners replaces the result. Unlike in
                ' Points, no closing point is added.
                GetPoints = SupExtRasterRef.Corners(PrcImg)
            Case "Solid"
                Dim PrcSld As Solid = CType(ChkEnt, Solid)
                For i As Integer = 0 To 3
                    GetPoints.Add(PrcSld.GetPointAt(CType(i, Short)))
                Next
            Case "Spline"
                Dim PrcSpl As Spline = CType(ChkEnt, Spline)
                ' Only fit points are returned, so a spline without fit data yields an empty list.
                For i As Integer = 0 To PrcSpl.NumFitPoints - 1
                    GetPoints.Add(PrcSpl.GetFitPointAt(i))
                Next
            Case "DBText"
                Dim PrcTxt As DBText = CType(ChkEnt, DBText)
                GetPoints.Add(PrcTxt.Position)
                GetPoints.Add(PrcTxt.AlignmentPoint)
                GetPoints.Add(PntPolar(GetPoints.Item(0), 0, PrcTxt.Height, Double.MinValue))
            Case Else
                If ChkEnt.GetType.Name.EndsWith("Dimension") Then
                    If TypeOf ChkEnt Is RotatedDimension Then
                        Dim PrcDim As RotatedDimension = CType(ChkEnt, RotatedDimension)
                        GetPoints.Add(PrcDim.XLine1Point)
                        GetPoints.Add(PrcDim.XLine2Point)
                        GetPoints.Add(PrcDim.TextPosition)
                    End If
                Else
                    EchoString(ActEdt, vbCrLf & "DS> Unsupported Object: " & ChkEnt.GetType.Name, True)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Writes a point list produced by GetPoints back into the entity and returns True when the
    ''' type was handled. PntLst must hold at least as many points as the type reads by index.
    ''' AvgScl scales sizes that points alone do not carry, such as block scale, MText and PDF size,
    ''' and polyline widths. The entity must be open for write.
    ''' </summary>
    Public Function SetPoints(ChkEnt As Entity, PntLst As List(Of Point3d), Optional AvgScl As Double = 1) As Boolean
        'AvgScl incase something needs to be scaled,like a font
        SetPoints = False
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim PrcArc As Arc = CType(ChkEnt, Arc)
                PrcArc.Center = PntLst(0)
                PrcArc.StartPoint = PntLst(1)
                PrcArc.EndPoint = PntLst(2)
                ' The radius is the mean of the centre's distances to the two new end points.
                ' Example: centre (0,0), start (3,0) and end (0,5) give a radius of 4.
                PrcArc.Radius = (Distance(PntLst(0), PntLst(1), False) + Distance(PntLst(0), PntLst(2), False)) / 2
                SetPoints = True
            Case "BlockReference"
                Dim PrcBlk As BlockReference = CType(ChkEnt, BlockReference)
                ' The block moves only in X and Y, keeping its Z, and is then scaled by AvgScl
                ' about its new position.
                Dim MovVec As New Vector3d(PntLst(0).X - PrcBlk.Position.X, PntLst(0).Y - PrcBlk.Position.Y, 0)
                PrcBlk.TransformBy(Matrix3d.Displacement(MovVec))
                PrcBlk.TransformBy(Matrix3d.Scaling(AvgScl, PntLst(0)))
                SetPoints = True
            Case "Circle"
                Dim PrcCrc As Circle = CType(ChkEnt, Circle)
                PrcCrc.Center = PntLst(0)
                PrcCrc.Radius = Distance(PrcCrc.Center, PntLst(1), False)
                SetPoints = True
            Case "Ellipse"
            Case "Face"
                Dim PrcFce As Face = CType(ChkEnt, Face)
                For i As Integer = 0 To 3
                    PrcFce.SetVertexAt(CType(i, Short), PntLst(i))
                Next
                SetPoints = True
            Case "Mline"
                Dim PrcMln As Mline = CType(ChkEnt, Mline)
                For Indx As Integer = 0 To PrcMln.NumberOfVertices - 1
                    PrcMln.MoveVertexAt(Indx, PntLst(Indx))
                Next
                SetPoints = True
            Case "MText"
                Dim PrcTxt As MText = CType(ChkEnt, MText)
                ' Scaling about the old location comes before the move, so the scale does not
                ' shift the insertion point that is set next.
                PrcTxt.TransformBy(Matrix3d.Scaling(AvgScl, PrcTxt.Location))
                PrcTxt.Location = PntLst(0)
                SetPoints = True
            Case "Line"
                Dim PrcLin As Line = CType(ChkEnt, Line)
                PrcLin.StartPoint = PntLst(0)
                PrcLin.EndPoint = PntLst(1)
                SetPoints = True
            Case "PdfReference"
                Dim PrcRef As PdfReference = CType(ChkEnt, PdfReference)
                PrcRef.TransformBy(Matrix3d.Scaling(AvgScl, PrcRef.Position))
                PrcRef.Position = PntLst(0)
                SetPoints = True
            Case "DBPoint"
                Dim PrcPnt As DBPoint = CType(ChkEnt, DBPoint)
                PrcPnt.Position = PntLst(0)
                SetPoints = True
            Case "PolyFaceMesh"
                Dim New3dPly As PolyFaceMesh = CType(ChkEnt, PolyFaceMesh)
                Dim PofVtx As Integer = 0
                For Each VtxId As ObjectId In New3dPly
                    Dim VtxTmp As DBObject = VtxId.GetObject(OpenMode.ForWrite)
                    If TypeOf VtxTmp Is PolyFaceMeshVertex Then
                        Dim MshVtx As PolyFaceMeshVertex = CType(VtxTmp, PolyFaceMeshVertex)
                        MshVtx.Position = PntLst(PofVtx)
                        PofVtx += 1
                    End If
                Next
                SetPoints = True
            Case "Polyline"
                Dim PrcPly As Polyline = CType(ChkEnt, Polyline)
                ' Points are applied by list index, so the list must not be longer than the vertex
                ' count. The Z of each point is dropped, and the first point's Z becomes the
                ' elevation. A constant width is scaled only when one is set.
                For i As Integer = 0 To PntLst.Count - 1
                    PrcPly.SetPointAt(i, New Point2d(PntLst(i).X, PntLst(i).Y))
                Next
                PrcPly.Elevation = PntLst(0).Z
                If PrcPly.ConstantWidth > 0 Then PrcPly.ConstantWidth *= AvgScl
                SetPoints = True
            Case "Polyline2d"
                Dim NewPly As Polyline2d = CType(ChkEnt, Polyline2d)
                Dim NewInt As Integer = 0
                ' Positions are assigned in order to the non-erased vertices, matching the order
                ' in which GetPoints read them.
                For Each VtxId As ObjectId In NewPly
                    If Not VtxId.IsErased Then
                        Dim NewVtx As Vertex2d = CType(VtxId.GetObject(OpenMode.ForWrite), Vertex2d)
                        Try
                            NewVtx.Position = PntLst(NewInt)
                        Finally
                            If NewVtx IsNot Nothing Then NewVtx.Dispose()
                        End Try
                        NewInt += 1
                    End If
                Next
                NewPly.ConstantWidth *= AvgScl
                SetPoints = True
            Case "Polyline3d"
                Dim New3dPly As Polyline3d = CType(ChkEnt, Polyline3d)
                Dim TmpInt As Integer = 0
                For Each VtxId As ObjectId In New3dPly
                    If Not VtxId.IsErased Then
                        Dim NewVtx As PolylineVertex3d = CType(VtxId.GetObject(OpenMode.ForWrite), PolylineVertex3d)
                        Try
                            NewVtx.Position = PntLst(TmpInt)
                        Finally
                            If NewVtx IsNot Nothing Then NewVtx.Dispose()
                        End Try
                        TmpInt += 1
                    End If
                Next
                SetPoints = True
            Case "RasterImage"
                Dim PrcImg As RasterImage = CType(ChkEnt, RasterImage)
                ' The rotation comes from points 0 and 3 through AngleMath. The U vector gets the
                ' length from point 0 to 3, and the V vector gets the length from point 0 to 1.
                PrcImg.Rotation = AngleMath(PntLst(0), PntLst(3))
                Dim VecYLen As Double = Distance(PntLst(0), PntLst(3), False)
                Dim VecXLen As Double = Distance(PntLst(0), PntLst(1), False)
                Dim OrgPnt As Point3d = PntLst(0)
                Dim UVect, VVect As Vector3d
                Dim VVecX, VVecY As Double
                If PrcImg.Rotation = 0 Then
                    UVect = New Vector3d(VecYLen, 0, 0)
                    VVect = New Vector3d(0, VecXLen, 0)
                Else
                    ' U and V are (VecYLen, 0) and (0, VecXLen) rotated by the image rotation, and
                    ' the multiplications by 0 are the zero parts of a 2D rotation. Example: a
                    ' rotation of π/2 gives U = (0, VecYLen) and V = (-VecXLen, 0).
                    VVecX = Math.Cos(PrcImg.Rotation) * VecYLen - Math.Sin(PrcImg.Rotation) * 0
                    VVecY = Math.Sin(PrcImg.Rotation) * VecYLen + Math.Cos(PrcImg.Rotation) * 0
                    UVect = New Vector3d(VVecX, VVecY, 0)
                    VVecX = Math.Cos(PrcImg.Rotation) * 0 - Math.Sin(PrcImg.Rotation) * VecXLen
                    VVecY = Math.Sin(PrcImg.Rotation) * 0 + Math.Cos(PrcImg.Rotation) * VecXLen
                    VVect = New Vector3d(VVecX, VVecY, 0)
                End If
                PrcImg.Orientation = New CoordinateSystem3d(OrgPnt, UVect, VVect)
                SetPoints = True
            Case "Solid"
                Dim PrcSld As Solid = CType(ChkEnt, Solid)
                For i As Integer = 0 To 3
                    ' Points go to corners 0 to 3 directly, matching GetPoints rather than the
                    ' outline order used by Points.
                    PrcSld.SetPointAt(CType(i, Short), PntLst(i))
                Next
                SetPoints = True
            Case "Spline"
                Dim PrcSpl As Spline = CType(ChkEnt, Spline)
                ' Only fit points are written, so a spline without fit data is left unchanged but
                ' still reports True.
                For i As Integer = 0 To PrcSpl.NumFitPoints - 1
                    PrcSpl.SetFitPointAt(i, PntLst(i))
                Next
                SetPoints = True
            Case "DBText"
                Dim PrcTxt As DBText = CType(ChkEnt, DBText)
                PrcTxt.Position = PntLst(0)
                PrcTxt.AlignmentPoint = PntLst(1)
                ' The height is the distance from the position to the third point, which GetPoints
                ' placed Height away, so scaling all three points scales the text. Example: points
                ' scaled by 2 about the position turn a height of 2.5 into 5.
                PrcTxt.Height = Distance(PntLst(0), PntLst(2), False)
                SetPoints = True
            Case Else
                If ChkEnt.GetType.Name.EndsWith("Dimension") Then
                    If TypeOf ChkEnt Is RotatedDimension Then
                        Dim PrcDim As RotatedDimension = CType(ChkEnt, RotatedDimension)
                        PrcDim.XLine1Point = PntLst(0)
                        PrcDim.XLine2Point = PntLst(1)
                        PrcDim.TextPosition = PntLst(2)
                        SetPoints = True
                    End If
                End If
        End Select
    End Function

    Public Sub Update(ChkEnt As Entity)
        ' Applies a zero displacement through TransformBy, which leaves the geometry where it is.
        ' The entity must be open for write for the call to succeed.
        Dim MovVec As Vector3d = New Vector3d(0, 0, 0)
        ChkEnt.TransformBy(Matrix3d.Displacement(MovVec))
    End Sub

    Public Sub XdataDelete(ByRef PrcEnt As Entity, AppNam As String)
        ' Assigning a buffer that holds only the application name (group 1001) clears that
        ' application's XData and leaves other applications' data in place. The entity is upgraded
        ' to write first when it is open for read only.
        If Not PrcEnt.IsWriteEnabled Then PrcEnt.UpgradeOpen()
        PrcEnt.XData = New ResultBuffer(New TypedValue() {New TypedValue(1001, AppNam)})
    End Sub

    ''' <summary>
    ''' Copies one application's XData into two parallel arrays of type codes and values, passed
    ''' back through the ByRef arguments, and returns True. The first entry is the 1001
    ''' application-name group. When the application has no data, the arrays are left as they were
    ''' and the result is False, because Nothing converts to False for a Boolean.
    ''' </summary>
    Public Function XdataGet(PrcEnt As Entity, AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean
        XdataGet = Nothing
        If XdataNames(PrcEnt).Contains(AppNam) Then
            Dim XdaArr As Array = PrcEnt.GetXDataForApplication(AppNam).AsArray
            If XdaArr.Length > 0 Then
                Dim Cnt As Integer = 0
                Dim ActTyp(XdaArr.Length - 1) As Short, ActDat(XdaArr.Length - 1) As Object
                For Each ChkVal As TypedValue In XdaArr
                    ActTyp(Cnt) = ChkVal.TypeCode
                    ActDat(Cnt) = ChkVal.Value
                    Cnt += 1
                Next
                RetTyp = ActTyp
                RetDat = ActDat
                XdataGet = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Lists the application names attached to the entity, in order, by collecting the value of
    ''' every 1001 group in its XData. An entity without XData gives an empty list.
    ''' </summary>
    Public Function XdataNames(ByRef PrcEnt As Entity) As List(Of String)
        XdataNames = New List(Of String)
        If PrcEnt.XData IsNot Nothing Then
            For Each RsbVal As TypedValue In PrcEnt.XData
                If RsbVal.TypeCode = 1001 Then XdataNames.Add(RsbVal.Value.ToString)
            Next
        End If
    End Function

    ''' <summary>
    ''' Writes XData built from parallel arrays. AddDat(0) is the application name, which is
    ''' registered in the RegAppTable of ActDbs if missing, and each AddTyp(i) is paired with
    ''' AddDat(i) up to the upper bound of AddTyp. A top transaction and the entity open for write
    ''' are needed, and any exception makes the function return False.
    ''' </summary>
    Public Function XdataSet(ByRef PrcEnt As Entity, AddTyp As Array, AddDat As Array) As Boolean
        XdataSet = False
        Dim MyTrn As Transaction = ActDbs.TransactionManager.TopTransaction
        Try
            Dim MyTbl As RegAppTable = CType(MyTrn.GetObject(ActDbs.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            If MyTbl.Has(AddDat(0)) = False Then
                Dim RecNew As New RegAppTableRecord
                RecNew.Name = CStr(AddDat(0))
                MyTbl.Add(RecNew)
                MyTrn.AddNewlyCreatedDBObject(RecNew, True)
            End If
            Dim XdatBuf As New ResultBuffer
            For i As Integer = 0 To UBound(AddTyp, 1)
                XdatBuf.Add(New TypedValue(CInt(AddTyp(i)), AddDat(i)))
            Next
            ' Assigning XData replaces the data only of the applications named in the buffer, so
            ' other applications' XData stays on the entity.
            PrcEnt.XData = XdatBuf
            XdataSet = True
        Catch ex As Exception
            XdataSet = False
        End Try
    End Function

    ''' <summary>
    ''' Reads key/value pairs written by SetExtended from the named application's XData into a
    ''' dictionary that ignores key case. Entries are strings of the form key¦value. The leading
    ''' 1001 entry is skipped when, as with the default name, it has no separator. No XData for the
    ''' application gives an empty dictionary.
    ''' </summary>
    Public Function GetExtended(PrcEnt As Entity, Optional AppNam As String = "DSMW_XDATA") As Dictionary(Of String, String)
        GetExtended = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim ExtTyp As Short() = Nothing
        Dim ExtDat As Object() = Nothing
        If XdataGet(PrcEnt, AppNam, ExtTyp, ExtDat) Then
            For i As Integer = LBound(ExtDat) To UBound(ExtDat)
                Dim NewStr As String = CStr(ExtDat(i))
                ' The key is the text before the first "¦" and the value is everything after it,
                ' so values may contain "¦" but keys cannot. SepPos > 0 also drops entries with an
                ' empty key. With duplicate keys, ignoring case, the first one wins.
                Dim SepPos As Integer = NewStr.IndexOf("¦")
                If SepPos > 0 Then
                    Dim IdcStr As String = NewStr.Substring(0, SepPos)
                    Dim DatStr As String = NewStr.Substring(SepPos + 1)
                    If Not GetExtended.ContainsKey(IdcStr) Then
                        GetExtended.Add(IdcStr, DatStr)
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Encodes a dictionary as XData for AppNam and hands the arrays to XdataSet. Element 0 is the
    ''' 1001 application name, followed by one 1000 string per pair joined with ¦, so the arrays
    ''' have upper bound SetDic.Count, one slot more than the pairs. Example: {A: 1, B: 2} gives the
    ''' types 1001, 1000, 1000 and the data AppNam, A¦1, B¦2. An empty dictionary returns False and
    ''' leaves the entity untouched.
    ''' </summary>
    Public Function SetExtended(ByRef PrcEnt As Entity, SetDic As Dictionary(Of String, String), Optional AppNam As String = "DSMW_XDATA") As Boolean
        SetExtended = False
        If SetDic.Count > 0 Then
            Dim Cnt As Integer = 1
            Dim ExtTyp(SetDic.Count - 0) As Integer
            Dim ExtDat(SetDic.Count - 0) As Object
            ExtTyp(0) = 1001
            ExtDat(0) = AppNam
            For Each ActKvp As KeyValuePair(Of String, String) In SetDic
                ExtTyp(Cnt) = 1000
                ExtDat(Cnt) = ActKvp.Key & "¦" & ActKvp.Value
                Cnt += 1
            Next
            SetExtended = XdataSet(PrcEnt, ExtTyp, ExtDat)
        End If
    End Function

    ''' <summary>
    ''' Returns the data of the Xrecord stored under DicKey in the entity's extension dictionary, or
    ''' Nothing when there is no dictionary or no such key. The entry is cast to Xrecord, and
    ''' objects are opened through GetObject, so an active transaction is needed.
    ''' </summary>
    Public Function XRecordGet(ByRef PrcEnt As Entity, DicKey As String) As ResultBuffer
        XRecordGet = Nothing
        Dim ObjDic As ObjectId = PrcEnt.ExtensionDictionary
        If ObjDic.IsValid Then
            Dim PrcDic As DBDictionary = CType(ObjDic.GetObject(OpenMode.ForRead), DBDictionary)
            If PrcDic.Contains(DicKey) Then
                Dim ChkObj As ObjectId = CType(PrcDic(DicKey), ObjectId)
                Dim Record As Xrecord = CType(ChkObj.GetObject(OpenMode.ForRead), Xrecord)
                XRecordGet = Record.Data
            End If
        End If
    End Function

    ''' <summary>
    ''' Stores ResBuf as a new Xrecord under DicKey in the entity's extension dictionary, creating
    ''' the dictionary if needed, which requires the entity open for write. A key that fails
    ''' SupExtStrings.IsValid returns False. An existing key keeps its old record, but the result is
    ''' still True.
    ''' </summary>
    Public Function XRecordSet(ByRef PrcEnt As Entity, DicKey As String, ResBuf As ResultBuffer) As Boolean
        XRecordSet = False
        If SupExtStrings.IsValid(DicKey) Then
            Dim ObjDic As ObjectId = PrcEnt.ExtensionDictionary
            If ObjDic.IsNull Then
                PrcEnt.CreateExtensionDictionary()
                ObjDic = PrcEnt.ExtensionDictionary
            End If
            Dim PrcDic As DBDictionary = CType(ObjDic.GetObject(OpenMode.ForWrite), DBDictionary)
            If Not PrcDic.Contains(DicKey) Then
                Dim Record As New Xrecord()
                Record.Data = ResBuf
                ' SetAt adds the Xrecord to the dictionary before it is registered with the top
                ' transaction of the entity's database.
                PrcDic.SetAt(DicKey, Record)
                PrcEnt.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(Record, True)
            End If
            XRecordSet = True
        End If
    End Function

    ''' <summary>
    ''' Returns one box enclosing the geometric extents of all listed entities, and AddExtents grows
    ''' the box to take in each further entity. Example: the boxes (0,0,0)-(1,1,0) and
    ''' (2,-1,0)-(3,0,0) give (0,-1,0)-(3,1,0).
    ''' </summary>
    Public Function Extents(ChkLst As List(Of Entity)) As Extents3d
        Extents = New Extents3d
        Dim HasExt As Boolean = False
        For Each RowEnt As Entity In ChkLst
            ' An empty list returns a default Extents3d. The first entity's box starts the result.
            If HasExt Then Extents.AddExtents(RowEnt.GeometricExtents) Else Extents = RowEnt.GeometricExtents
            HasExt = True
        Next
    End Function

End Module
