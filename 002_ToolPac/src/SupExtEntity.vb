' Utility functions that read and edit drawing entities by checking their runtime type: area,
' vertex and sample points, segments, elevation, displayed color and linetype, annotation text,
' extended data and extension-dictionary xrecords. Many functions branch on the exact type name
' string, so a subclass whose name is not listed gets the default result (False, -1, 0 or an empty
' list). GetPoints and SetPoints form a pair: SetPoints expects, for the same entity type, a list
' in the order and count that GetPoints produced. GetExtended and SetExtended store "Key¦Value"
' strings through XdataGet and XdataSet. Area2D, Break, Copy, IntersectPoints, XdataSet and
' XRecordSet open or create database objects, so they need a running transaction.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Public Module SupExtEntity

    ''' <summary>
    ''' Comma-separated, uppercase entity type names for annotation objects, kept as one string.
    ''' </summary>
    Public Const AnnFltStr As String = "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"
    ''' <summary>Compute Entity 2D Area.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <returns>Area [double].</returns>
    Public Function Area2D(ByVal ChkEnt As Entity) As Double

        ' -1 is returned for any type other than Hatch, Region, Polyline or Spline, and also when
        ' the hatch field result is not numeric, so callers can tell "no area" from a real zero
        ' area.
        Area2D = -1
        If TypeOf ChkEnt Is Hatch Then
            ' A hatch area is read indirectly: a temporary MText is given a field expression that
            ' points at the hatch's Area property, the field is evaluated, the resulting text is
            ' parsed, and the MText is erased again.
            Using AreObj As New MText
                ' The temporary MText is appended to the current space of ActDbs and registered
                ' with ActTrn, because the field can only be evaluated on an object that lives in
                ' the database.
                Dim BtrId As ObjectId = ActDbs.CurrentSpaceId
                Dim CurBtr As BlockTableRecord = BtrId.GetObject(OpenMode.ForWrite)
                ' The ObjectId text has parentheses around the numeric id; they are stripped
                ' because the _ObjId field syntax takes the bare number.
                Dim StrVal As String = ChkEnt.ObjectId.ToString.Replace("(", "").Replace(")", "")
                AreObj.Contents = "%<\AcObjProp Object(%<\_ObjId " + StrVal + ">%).Area>%"
                CurBtr.AppendEntity(AreObj)
                ActTrn.AddNewlyCreatedDBObject(AreObj, True)
                Dim TxtFld As DBDictionary = AreObj.ExtensionDictionary.GetObject(OpenMode.ForRead)
                ' The field is stored in the MText extension dictionary under ACAD_FIELD, entry
                ' TEXT. It is opened for write because Evaluate updates it.
                Dim FldObj As Field = CType(TxtFld.GetAt("ACAD_FIELD").GetObject(OpenMode.ForRead), DBDictionary).GetAt("TEXT").GetObject(OpenMode.ForWrite)
                FldObj.Evaluate()
                ' After evaluation, Contents holds the field's text result. Only a value that
                ' parses as a number replaces the -1 default.
                If IsNumeric(AreObj.Contents) Then Area2D = CDbl(AreObj.Contents)
                ' Erasing inside the same transaction stops the helper text from staying in the
                ' drawing.
                AreObj.Erase()
            End Using
        ElseIf TypeOf ChkEnt Is Region Then
            Area2D = CType(ChkEnt, Region).Area
        ElseIf TypeOf ChkEnt Is Polyline Then
            Area2D = CType(ChkEnt, Polyline).Area
        ElseIf TypeOf ChkEnt Is Spline Then
            Area2D = CType(ChkEnt, Spline).Area
        End If

    End Function


    ''' <summary>Break Linear Entity.</summary>
    ''' <param name="ChkEnt">Entity to break.</param>
    ''' <param name="PntLst">List of Break Points.</param>
    ''' <param name="DelOrg">If True delete original Entity: default False.</param>
    ''' <returns>List of new Entities ObjectIds.</returns>
    ''' <remarks>Entity must be Linear.</remarks>
    Public Function Break(ByVal ChkEnt As Entity,
                          ByVal PntLst As List(Of Point3d),
                          Optional ByVal DelOrg As Boolean = False) As List(Of ObjectId)

        ' The result stays empty when PntLst is empty, and it keeps only the ids gathered so far
        ' when any step throws, because the Catch below swallows every exception.
        Break = New List(Of ObjectId)
        If PntLst.Count > 0 Then
            ' The pieces are added through the top transaction of ActDbs, so the caller must
            ' already have a transaction open. The document is locked because the owner block is
            ' written to.
            Dim ActTrn As Transaction = ActDbs.TransactionManager.TopTransaction
            Using IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                ' The pieces go into the block table record that owns ChkEnt, so they end up in
                ' the same space or block definition. The last argument opens it even when it sits
                ' on a locked layer.
                Dim ActBtr As BlockTableRecord = ActTrn.GetObject(ChkEnt.BlockId, OpenMode.ForWrite, False, True)
                Try
                    ' Casting the clone to Curve throws for non-curve entities, and the Catch then
                    ' yields an empty list. Working on a clone keeps the original unchanged unless
                    ' DelOrg is set.
                    Dim TmpEnt As Curve = ChkEnt.Clone
                    Dim SplCol As New Point3dCollection
                    For Each ActPnt As Point3d In PntLst
                        ' Each requested point is snapped onto the curve without extending it. For
                        ' example, a line from (0,0) to (10,0) with break point (4,3) is split at
                        ' (4,0).
                        SplCol.Add(TmpEnt.GetClosestPointTo(ActPnt, False))
                    Next
                    ' For example, two distinct interior split points on an open line give three
                    ' pieces. Nothing is added or erased when no pieces come back.
                    Dim EntCol As DBObjectCollection = TmpEnt.GetSplitCurves(SplCol)
                    If EntCol.Count > 0 Then
                        For Each ActEnt As Entity In EntCol
                            ' XData is copied first, then SetPropertiesFrom copies the display
                            ' properties, so each piece carries the same application data and
                            ' appearance as the source.
                            If ChkEnt.XData IsNot Nothing Then ActEnt.XData = ChkEnt.XData
                            ActEnt.SetPropertiesFrom(ChkEnt)
                            ActBtr.AppendEntity(ActEnt)
                            ActTrn.AddNewlyCreatedDBObject(ActEnt, True)
                            Break.Add(ActEnt.ObjectId)
                        Next
                        TmpEnt.Dispose()
                        ' The original is erased only after all pieces are in the database. It is
                        ' upgraded to write because it may have been opened read-only.
                        If DelOrg Then
                            ChkEnt.UpgradeOpen()
                            ChkEnt.Erase()
                        End If
                    End If
                Catch ex As Exception
                End Try
            End Using
        End If

    End Function

    ''' <summary>Clone a copy of original entity and displace it.</summary>
    ''' <param name="ChkEnt">Entity to copy.</param>
    ''' <param name="OfsVec">Displacement Vector3d.</param>
    ''' <returns>New Entity ObjectId.</returns>
    Public Function Copy(ByVal ChkEnt As Entity, ByVal OfsVec As Vector3d) As ObjectId

        Copy = ObjectId.Null
        Using ObjIdCol As New ObjectIdCollection, IdMap As New IdMapping
            ObjIdCol.Add(ChkEnt.ObjectId)
            ' The copy is deep-cloned into the same owner block (BlockId). Passing False applies
            ' the id translation straight away, so the clone can be opened at once.
            ChkEnt.Database.DeepCloneObjects(ObjIdCol, ChkEnt.BlockId, IdMap, False)
            ' IdMap is keyed by the original id, and its Value is the id of the clone.
            Dim NewId As ObjectId = IdMap.Item(ChkEnt.ObjectId).Value
            ' A zero vector skips the transform. Otherwise the clone is opened for write and
            ' moved; for example, OfsVec (5,0,0) shifts it 5 units along X.
            If Not OfsVec.Equals(New Vector3d()) Then
                CType(NewId.GetObject(OpenMode.ForWrite), Entity).TransformBy(Matrix3d.Displacement(OfsVec))
            End If
            Copy = NewId
        End Using

    End Function

    ''' <summary>Check if entity is closed.</summary>
    ''' <param name="ChkEnt">Checked entity.</param>
    ''' <returns>True if is closed.</returns>
    Public Function IsClosed(ByVal ChkEnt As Entity) As Boolean

        IsClosed = False
        ' The match is on the exact runtime type name, so any type not listed, including
        ' subclasses of listed ones, returns False.
        Select Case ChkEnt.GetType.Name
            ' A Face always counts as closed, because its corners form a loop.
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

    ''' <summary>Check if Entity is a Curve.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <returns>True if is Curve.</returns>
    ''' <remarks>Named object list in: CurveTypes.</remarks>
    Public Function IsCurve(ByVal ChkEnt As Entity) As Boolean

        ' The list is rebuilt from the comma string on every call. The match against the type name
        ' is exact and case-sensitive.
        Dim ActFilter As New List(Of String)(SupExtCurve.CurveTypes.Split(","))
        Return ActFilter.Contains(ChkEnt.GetType.Name)

    End Function

    ''' <summary>Check if Entity is Linear.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <returns>True if is Linear.</returns>
    ''' <remarks>Named object list in: Face, Line, Mline, Polyline, Polyline2d, Polyline3d, Spline.</remarks>
    Public Function IsLinear(ByVal ChkEnt As Entity) As Boolean

        ' The match is exact and case-sensitive on the type name. Face counts as linear here,
        ' while Arc and Circle do not.
        Dim ActFilter As New List(Of String) From {"Face", "Line", "Mline", "Polyline", "Polyline2d", "Polyline3d", "Spline"}
        Return ActFilter.Contains(ChkEnt.GetType.Name)

    End Function

    ''' <summary>Create a list of intersect points.</summary>
    ''' <param name="PriEnt">Primary Entity.</param>
    ''' <param name="SecEnt">Secondary Entity.</param>
    ''' <returns>List of Points3d.</returns>
    Public Function IntersectPoints(ByVal PriEnt As Entity, ByVal SecEnt As Entity) As List(Of Point3d)

        ' Both entities are compared in the XY plane. Non-planar curves are flattened onto Z = 0
        ' before intersecting.
        IntersectPoints = New List(Of Point3d)
        Dim ActDir As New Vector3d(0, 0, 1)
        Dim PlnOrg As New Point3d(0, 0, 0)
        Dim ActPln As New Plane(PlnOrg, ActDir)
        ' Side effect: a Polyline argument is upgraded to write and its stored elevation is set to
        ' 0. The change stays on the entity within the caller's transaction.
        If TypeOf PriEnt Is Polyline Then
            Dim PriPol As Polyline = PriEnt
            PriPol.UpgradeOpen()
            PriPol.Elevation = 0
        End If
        If TypeOf SecEnt Is Polyline Then
            Dim SecPol As Polyline = SecEnt
            SecPol.UpgradeOpen()
            SecPol.Elevation = 0
        End If
        Dim PriCrv As Curve = TryCast(PriEnt, Curve)
        ' If either entity is not a Curve, the empty list is returned.
        If PriCrv IsNot Nothing Then
            ' A non-planar curve is replaced by its projection along Z onto the XY plane. A planar
            ' curve is used as it is.
            If Not PriCrv.IsPlanar Then PriCrv = PriCrv.GetProjectedCurve(ActPln, ActDir)
            Dim SecCrv As Curve = TryCast(SecEnt, Curve)
            If SecCrv IsNot Nothing Then
                If Not SecCrv.IsPlanar Then SecCrv = SecCrv.GetProjectedCurve(ActPln, ActDir)
                Dim IntPnts As New Point3dCollection
                ' OnBothOperands keeps only points that lie on both curves, without extending
                ' either one. For example, two lines crossing at (2,2) give that one point, and
                ' parallel lines give an empty list.
                PriCrv.IntersectWith(SecCrv, Intersect.OnBothOperands, IntPnts, IntPtr.Zero, IntPtr.Zero)
                Dim PntLst As List(Of Point3d) = IntPnts.ToList3D
                IntersectPoints = PntLst
                PriCrv.Dispose()
                SecCrv.Dispose()
            End If
        End If

    End Function

    ''' <summary>Get Linetype shown.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <returns>Linetype String.</returns>
    Public Function LtypeShown(ByVal ChkEnt As Entity) As String

        LtypeShown = "Continuous"
        ' "BYLAYER", in any case, is resolved through the layer. BYBLOCK and explicit names
        ' are returned as stored.
        If String.Equals(ChkEnt.Linetype, "BYLAYER", StringComparison.OrdinalIgnoreCase) Then
            ' The entity's layer is opened to find its linetype record. For example, a BYLAYER
            ' entity on a layer with a dashed linetype returns that linetype's name.
            Dim ActLay As LayerTableRecord = ChkEnt.LayerId.GetObject(OpenMode.ForRead)
            Dim ActLtp As LinetypeTableRecord = ActLay.LinetypeObjectId.GetObject(OpenMode.ForRead)
            LtypeShown = ActLtp.Name
        Else
            LtypeShown = ChkEnt.Linetype
        End If

    End Function

    ''' <summary>Check if entity can host a multi point selection.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <returns>True if is a multi point entity.</returns>
    Public Function MultiPoint(ByVal ChkEnt As Entity) As Boolean

        MultiPoint = False
        ' The match is on the exact type name. Every type not listed returns False.
        Select Case ChkEnt.GetType.Name
            Case "Mline", "Polyline", "Polyline3d", "Spline", "FeatureLine"
                MultiPoint = True
        End Select

    End Function

    ''' <summary>Create a list of Vertices Points3d.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <param name="TarSeg">If [0] use only vertices, if [positive] use segment length else use every 12deg / 0.1 distance.</param>
    ''' <returns>List of Points3d.</returns>
    ''' <remarks>Iterating vertices may erase and invalidate [PolyfaceMesh, Polyline2d].</remarks>
    Public Function Points(ByVal ChkEnt As Entity, Optional ByVal TarSeg As Double = 0) As List(Of Point3d)

        ' TarSeg selects the mode: 0 returns defining points, a positive value samples at about
        ' that spacing, and a negative value samples densely. Types that are not listed give an
        ' empty list.
        Points = New List(Of Point3d)
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim ActArc As Arc = ChkEnt
                ' With TarSeg 0 an arc gives only its two end points.
                If TarSeg = 0 Then
                    Points.Add(ActArc.StartPoint)
                    Points.Add(ActArc.EndPoint)
                ElseIf TarSeg > 0 Then
                    Points.Add(ActArc.StartPoint)
                    ' The spacing is evened out. The step count is the length divided by TarSeg,
                    ' rounded by CInt (halves round to even), and SegLen is the length divided by
                    ' that count. For example, length 10 with TarSeg 3 gives 3 steps of 3.333.
                    Dim SegLen As Double = ActArc.Length / CInt(ActArc.Length / TarSeg)
                    For Dst As Double = SegLen To ActArc.Length Step SegLen
                        Points.Add(ActArc.GetPointAtDist(Dst))
                    Next
                    Points.Add(ActArc.EndPoint)
                Else
                    ' The sweep is the end angle minus the start angle, or it wraps past 2π when
                    ' the arc crosses angle 0. For example, start 5.5 rad and end 0.5 rad give
                    ' (6.283 - 5.5) + 0.5 = 1.283.
                    Dim IncAng As Double = 0
                    If ActArc.EndAngle > ActArc.StartAngle Then
                        IncAng = ActArc.EndAngle - ActArc.StartAngle
                    Else
                        IncAng = ((2 * Math.PI) - ActArc.StartAngle) + ActArc.EndAngle
                    End If
                    ' A bulge of tan(sweep/4) makes a single polyline segment follow the arc; a
                    ' half circle (sweep π) gives bulge 1.
                    Dim BulFac As Double = Math.Tan(IncAng * 0.25)
                    Dim Pline As New Polyline(2)
                    Pline.AddVertexAt(0, ActArc.StartPoint.To2D, BulFac, 0, 0)
                    Pline.AddVertexAt(1, ActArc.EndPoint.To2D, 0, 0, 0)
                    ' To2D drops Z, so the arc height is restored through Elevation. The negative
                    ' TarSeg is passed on, so the Polyline case does the sampling.
                    Pline.Elevation = ActArc.Center.Z
                    Points = SupExtEntity.Points(Pline, TarSeg)
                    Pline.Dispose()
                End If
            Case "BlockReference"
                Dim ActBrif As BlockReference = ChkEnt
                Points.Add(ActBrif.Position)
            Case "Circle"
                Dim ActCircle As Circle = ChkEnt
                ' With TarSeg 0 only the centre is returned. Any other value, positive or
                ' negative, samples the circumference.
                If TarSeg = 0 Then
                    Points.Add(ActCircle.Center)
                Else
                    Dim IncAng As Double = 0
                    ' The angle rises by 12 per step, and the loop stops only after passing 360,
                    ' so angles 0, 12, …, 360 give 31 points.
                    Do
                        Dim PnTest As Point3d = SupGenMath.PntPolar(ActCircle.Center, IncAng, ActCircle.Radius, Double.MinValue)
                        Points.Add(PnTest)
                        IncAng += 12
                    Loop Until IncAng > 360
                End If
            Case "Ellipse"
                Dim ActElps As Ellipse = ChkEnt
                ' With TarSeg 0 an ellipse leaves the list empty.
                If TarSeg = 0 Then
                Else
                    ' The distance at EndParam is the whole length. The default step is a fiftieth
                    ' of it, and a positive TarSeg is used directly as the step. Sampling starts
                    ' at distance 0.
                    Dim CrvLen As Double = ActElps.GetDistanceAtParameter(ActElps.EndParam)
                    Dim CrvInc As Double = CrvLen / 50
                    If TarSeg > 0 Then CrvInc = TarSeg
                    For IncDst As Double = 0 To CrvLen Step CrvInc
                        Points.Add(ActElps.GetPointAtDist(IncDst))
                    Next
                End If
            Case "Face"
                Dim ActFace As Face = ChkEnt
                ' The four corners are followed by the first one again, closing the ring with 5
                ' points.
                For VtxInd As Integer = 0 To 3
                    Points.Add(ActFace.GetVertexAt(VtxInd))
                Next
                Points.Add(Points.Item(0))
            Case "Mline"
                Dim ActMln As Mline = ChkEnt
                ' The Mline vertices are copied into a temporary polyline with zero bulges. To2D
                ' discards Z, so the copy lies at elevation 0. Using disposes it after the
                ' recursive call.
                Using ActPlin As New Polyline(ActMln.NumberOfVertices)
                    For VtxInd As Integer = 0 To ActMln.NumberOfVertices - 1
                        ActPlin.AddVertexAt(VtxInd, ActMln.VertexAt(VtxInd).To2D, 0, 0, 0)
                    Next
                    ActPlin.Closed = ActMln.IsClosed
                    Points = SupExtEntity.Points(ActPlin, TarSeg)
                End Using
            Case "MText"
                Dim ActMtxt As MText = ChkEnt
                Points.Add(ActMtxt.Location)
            Case "Line"
                Dim ActLine As Line = ChkEnt
                Points.Add(ActLine.StartPoint)
                ' With TarSeg 0 or negative, only the two end points are returned.
                If TarSeg > 0 Then
                    ' For example, length 10 with TarSeg 3 gives SegLen 3.333. The loop stops at
                    ' Length - SegLen/2 = 8.333, so it adds 3.333 and 6.667 but not the end, which
                    ' is added once afterwards, giving 4 points.
                    Dim SegLen As Double = ActLine.Length / CInt(ActLine.Length / TarSeg)
                    For Dst As Double = SegLen To ActLine.Length - SegLen / 2 Step SegLen
                        Points.Add(ActLine.GetPointAtDist(Dst))
                    Next
                End If
                Points.Add(ActLine.EndPoint)
            Case "DBPoint"
                Dim ActTextP As DBPoint = ChkEnt
                Points.Add(ActTextP.Position)
            Case "PolyFaceMesh"
                Dim ActMesh As PolyFaceMesh = ChkEnt
                ' Enumerating the mesh yields both vertex and face record ids. Only
                ' PolyFaceMeshVertex positions are kept. Opening each id needs a transaction.
                For Each EntId As ObjectId In ActMesh
                    Dim MshEnt As Entity = EntId.GetObject(OpenMode.ForRead)
                    If TypeOf MshEnt Is PolyFaceMeshVertex Then
                        Dim ActVrt As PolyFaceMeshVertex = MshEnt
                        Points.Add(ActVrt.Position)
                    End If
                Next
            Case "Polyline"
                Dim ActPline As Polyline = ChkEnt
                ' Any TarSeg above -1, which takes in 0, positive values and fractions between -1
                ' and 0, walks the vertices. Values of -1 or below hand over to
                ' SupExtCurve.DeCurved with 0.1.
                If TarSeg > -1 Then
                    For VtxInd As Integer = 0 To ActPline.NumberOfVertices - 1
                        Points.Add(ActPline.GetPoint3dAt(VtxInd))
                        If TarSeg > 0 Then
                            ' Each segment runs from the distance at parameter VtxInd to the
                            ' distance at the next vertex. The last vertex uses EndParam, which on
                            ' a closed polyline covers the closing segment back to vertex 0.
                            Dim VtxStrDst As Double = ActPline.GetDistanceAtParameter(SupExtInteger.ToDouble(VtxInd))
                            Dim VtxEndDst As Double = 0
                            If VtxInd < ActPline.NumberOfVertices - 1 Then
                                VtxEndDst = ActPline.GetDistanceAtParameter(VtxInd + 1)
                            Else
                                VtxEndDst = ActPline.GetDistanceAtParameter(ActPline.EndParam)
                            End If
                            Dim SegTotLen As Double = VtxEndDst - VtxStrDst
                            ' For example, a segment from distance 0 to 10 with TarSeg 4 gives
                            ' 10/4 = 2.5, CInt rounds it to 2, so SegLen is 5. The loop then runs
                            ' from 5 up to 7.5 and adds one interior point at 5; the next vertex
                            ' comes from the following iteration.
                            Dim SegLen As Double = SegTotLen / CInt(SegTotLen / TarSeg)
                            For IncDst As Double = VtxStrDst + SegLen To VtxEndDst - SegLen / 2 Step SegLen
                                Points.Add(ActPline.GetPointAtDist(IncDst))
                            Next
                        End If
                    Next
                    ' A closed polyline repeats its first vertex so the list forms a closed ring.
                    If ActPline.Closed Then Points.Add(Points.Item(0))
                Else
                    Points = SupExtCurve.DeCurved(ActPline, 0.1)     ' LwPline has no fit points
                End If
            Case "Polyline2d"
                Dim ActPline As Polyline2d = ChkEnt
                ' A polyline stored in a database is walked through vertex ids, skipping erased
                ' ones. One that exists only in memory yields its Vertex2d objects directly when
                ' enumerated.
                If ActPline.ObjectId.IsResident Then
                    For Each EntId As ObjectId In ActPline
                        If Not EntId.IsErased Then
                            Dim ActVert As Vertex2d = EntId.GetObject(OpenMode.ForRead)
                            Points.Add(ActVert.Position)
                        End If
                    Next
                Else
                    For Each ActVert As Vertex2d In ActPline
                        Points.Add(ActVert.Position)
                    Next
                End If
            Case "Polyline3d"
                Dim ActPline As Polyline3d = ChkEnt
                ' Each 3D vertex is opened through its id, which needs a transaction. Its
                ' coordinates are copied into a new point.
                For Each EntId As ObjectId In ActPline
                    Dim ActVert As PolylineVertex3d = EntId.GetObject(OpenMode.ForRead)
                    Points.Add(New Point3d(ActVert.Position.X, ActVert.Position.Y, ActVert.Position.Z))
                Next
                If ActPline.Closed Then Points.Add(Points.Item(0))
                ' For a positive TarSeg, points are re-collected into a SortedDictionary keyed by
                ' distance along the polyline. Vertices and new interior points come out ordered
                ' along the curve, and a point at an already used distance is dropped.
                If TarSeg > 0 Then
                    SupExtPoint3d.PurgeDups(Points, True)
                    Dim DstPntLst As New SortedDictionary(Of Double, Point3d)
                    For Each ActPnt3d As Point3d In Points
                        Dim ActDst As Double = ActPline.GetDistAtPoint(ActPnt3d)
                        If DstPntLst.ContainsKey(ActDst) = False Then
                            DstPntLst.Add(ActDst, ActPnt3d)
                        End If
                    Next
                    For CurInd As Integer = 0 To Points.Count - 2
                        Dim CurPnt As Point3d = Points.Item(CurInd + 0)
                        Dim NxtPnt As Point3d = Points.Item(CurInd + 1)
                        Dim ElcStr As Double = ActPline.GetDistAtPoint(CurPnt)
                        ' The segment length is the straight chord between consecutive points. For
                        ' example, chord 7 with TarSeg 2 gives CInt(3.5) = 4 steps of 1.75 each,
                        ' added at +1.75, +3.5, +5.25 and +7.
                        Dim SegTotLen As Double = CurPnt.DistanceTo(NxtPnt)
                        Dim SegLen As Double = SegTotLen / CInt(SegTotLen / TarSeg)
                        For IncDst As Double = ElcStr + SegLen To ElcStr + SegTotLen Step SegLen
                            If DstPntLst.ContainsKey(IncDst) = False Then
                                DstPntLst.Add(IncDst, ActPline.GetPointAtDist(IncDst))
                            End If
                        Next
                    Next
                    ' The list is rebuilt from the dictionary in ascending distance.
                    Points.Clear()
                    For Each DstPnt As KeyValuePair(Of Double, Point3d) In DstPntLst
                        Points.Add(DstPnt.Value)
                    Next
                End If
            Case "RasterImage"
                Dim IncImg As RasterImage = ChkEnt
                ' The corners come from SupExtRasterRef.Corners, and the first corner is appended
                ' again to close the ring.
                Points = SupExtRasterRef.Corners(IncImg)
                Points.Add(Points.Item(0))
            Case "Solid"
                Dim ActSolid As Solid = ChkEnt
                ' Corners are visited in the order 0, 1, 3, 2 because a solid stores its third and
                ' fourth corners crosswise. This order traces the outline, and corner 0 closes it.
                Points.Add(ActSolid.GetPointAt(0))
                Points.Add(ActSolid.GetPointAt(1))
                Points.Add(ActSolid.GetPointAt(3))
                Points.Add(ActSolid.GetPointAt(2))
                Points.Add(ActSolid.GetPointAt(0))
            Case "Spline"
                Dim ActSpline As Spline = ChkEnt
                ' With TarSeg 0 only fit points are returned, so a spline without fit data gives
                ' an empty list.
                If TarSeg = 0 Then
                    If ActSpline.HasFitData Then
                        For CtrPos As Integer = 0 To ActSpline.NumFitPoints - 1
                            Points.Add(ActSpline.GetFitPointAt(CtrPos))
                        Next
                    End If
                ElseIf TarSeg <> 0 Then
                    ' The default step is a hundredth of the length, and a positive TarSeg
                    ' replaces it. Start and end are added explicitly, and interior points stop at
                    ' CrvLen - CrvInc. For example, length 10 with step 3 gives 0, 3, 6 and 10.
                    Dim CrvLen As Double = ActSpline.GetDistanceAtParameter(ActSpline.EndParam)
                    Dim CrvInc As Double = CrvLen / 100
                    If TarSeg > 0 Then CrvInc = TarSeg
                    Points.Add(ActSpline.StartPoint)
                    For IncDst As Double = CrvInc To CrvLen - CrvInc Step CrvInc
                        Dim ActPnt As Point3d = ActSpline.GetPointAtDist(IncDst)
                        Points.Add(New Point3d(ActPnt.X, ActPnt.Y, ActPnt.Z))
                    Next
                    Points.Add(ActSpline.EndPoint)
                End If
                ' A closed spline repeats its first point, but only when something was collected.
                If ActSpline.Closed AndAlso Points.Count > 0 Then Points.Add(Points.Item(0))
            Case "DBText"
                Dim ActTxt As DBText = ChkEnt
                Points.Add(ActTxt.Position)
        End Select

    End Function

    ''' <summary>Get Properties.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <returns>List of Description and Value as String.</returns>
    Public Function Properties(ByVal ChkEnt As Entity) As Dictionary(Of String, String)

        ' Every public property is read through reflection and stored as its ToString text. A
        ' getter that throws, needs an index, or returns Nothing (whose ToString raises) is
        ' skipped by the empty Catch.
        Dim SrtPrp As New SortedDictionary(Of String, String)
        For Each ActPrp As System.Reflection.PropertyInfo In ChkEnt.GetType.GetProperties
            Try
                SrtPrp.Add(ActPrp.Name, ActPrp.GetValue(ChkEnt, Nothing).ToString)
            Catch ex As Exception
            End Try
        Next

        ' The entries are copied out of the SortedDictionary in ascending name order.
        Properties = New Dictionary(Of String, String)
        For Each ActPrp As KeyValuePair(Of String, String) In SrtPrp
            Properties.Add(ActPrp.Key, ActPrp.Value)
        Next

    End Function

    ''' <summary>Get Property List.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <param name="ExcLst">Black list of Description as String.</param>
    ''' <returns>List of Description.</returns>
    Public Function PropertyList(ByVal ChkEnt As Entity, Optional ExcLst As List(Of String) = Nothing) As List(Of System.Reflection.PropertyInfo)

        ' The list starts from every public property of the runtime type. ExcLst names are matched
        ' exactly.
        PropertyList = New List(Of System.Reflection.PropertyInfo)(ChkEnt.GetType.GetProperties)
        If ExcLst IsNot Nothing Then
            Dim ActInd As Integer = 0
            Dim RemLst As New List(Of Integer)
            For Each ActPrp As System.Reflection.PropertyInfo In PropertyList
                If ExcLst.Contains(ActPrp.Name) Then RemLst.Add(ActInd)
                ActInd += 1
            Next
            ' Removing the highest indices first keeps the lower ones valid. For example, removing
            ' index 1 first would shift old index 3 to 2.
            RemLst.Reverse()        ' Remove in reverse order
            For Each ActInd In RemLst
                PropertyList.RemoveAt(ActInd)
            Next
        End If

    End Function

    ''' <summary>Get Entity Color shown.</summary>
    ''' <param name="ChkEnt">Checked entity.</param>
    ''' <returns>Entity color integer [ByLayer = ChkEnt.LayerId.Color.ColorIndex = 195 default].</returns>
    Public Function ColorShown(ByVal ChkEnt As Entity) As Integer

        ColorShown = SupExtColorAcd.ColorByLayer        ' [256 = ByLayer].
        ' Only ByLayer (256) is resolved through the layer. Any other index, such as ByBlock (0),
        ' is returned as stored.
        If ChkEnt.Color.ColorIndex = SupExtColorAcd.ColorByLayer Then
            Dim ActLay As LayerTableRecord = ChkEnt.LayerId.GetObject(OpenMode.ForRead)
            If ActLay.Color.ColorMethod = Teigha.Colors.ColorMethod.ByAci Then      ' [195 = 0xc3 = ByAci].
                ColorShown = ActLay.Color.ColorIndex
            Else                                        ' ByNone / ByBlock
                ' The layer's RGB is converted into an ACI index through LookUpAci.
                ColorShown = Teigha.Colors.EntityColor.LookUpAci(ActLay.Color.Red, ActLay.Color.Green, ActLay.Color.Blue)
            End If
        Else
            ColorShown = ChkEnt.Color.ColorIndex
        End If

    End Function

    ''' <summary>Get Entity Color as RGB.</summary>
    ''' <param name="ChkEnt">Checked entity.</param>
    ''' <returns>Entity color.</returns>
    Public Function TrueColor(ByVal ChkEnt As Entity) As System.Drawing.Color

        ' A ByLayer entity takes both color and transparency from its layer; any other entity uses
        ' its own. Alpha is replaced only when the transparency is by alpha, otherwise the alpha
        ' of ColorValue is kept.
        If ChkEnt.ColorIndex = SupExtColorAcd.ColorByLayer Then
            Dim ActLay As LayerTableRecord = ChkEnt.LayerId.GetObject(OpenMode.ForRead)
            TrueColor = ActLay.Color.ColorValue
            If ActLay.Transparency.IsByAlpha Then
                TrueColor = System.Drawing.Color.FromArgb(ActLay.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)
            End If
        Else
            TrueColor = ChkEnt.Color.ColorValue
            If ChkEnt.Transparency.IsByAlpha Then
                TrueColor = System.Drawing.Color.FromArgb(ChkEnt.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)
            End If
        End If

    End Function

    ''' <summary>Get Elevation.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <returns>Elevation [double].</returns>
    Public Function GetElevation(ByVal PrcEnt As Entity) As Double

        ' Hatch and Polyline return their stored elevation. Any other entity returns the centre Z
        ' only when its extents have zero depth, so 3D objects return 0, the same as a flat object
        ' at zero height.
        GetElevation = 0
        If TypeOf PrcEnt Is Hatch Then
            GetElevation = CType(PrcEnt, Hatch).Elevation
        ElseIf TypeOf PrcEnt Is Polyline Then
            GetElevation = CType(PrcEnt, Polyline).Elevation
        Else
            If SupExtExtents3d.Depth(PrcEnt.GeometricExtents) = 0 Then
                GetElevation = SupExtExtents3d.Center(PrcEnt.GeometricExtents).Z
            End If
        End If

    End Function

    ''' <summary>Set Elevation.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <param name="NewElv">New Elevation.</param>
    Public Sub SetElevation(ByVal PrcEnt As Entity, ByVal NewElv As Double)

        If TypeOf PrcEnt Is Hatch Then
            CType(PrcEnt, Hatch).Elevation = NewElv
        ElseIf TypeOf PrcEnt Is Polyline Then
            CType(PrcEnt, Polyline).Elevation = NewElv
        Else
            ' Non-flat entities are left unchanged without notice. For a flat one the entity is
            ' moved by the Z difference; for example, old 2 and new 5 give a displacement of
            ' (0,0,3).
            If SupExtExtents3d.Depth(PrcEnt.GeometricExtents) = 0 Then
                Dim OldElv As Double = SupExtExtents3d.Center(PrcEnt.GeometricExtents).Z
                Dim OfsVec As New Teigha.Geometry.Vector3d(0, 0, NewElv - OldElv)
                PrcEnt.TransformBy(Matrix3d.Displacement(OfsVec))
            End If
        End If

    End Sub

    ''' <summary>Get linear entity Segment list.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <returns>List of Segments.</returns>
    ''' <remarks>Used to remove duplicate segments.</remarks>
    Public Function Segments(ByVal ChkEnt As Entity) As List(Of Segment)

        ' A Line gives one segment with the default BulFac. A Polyline gives one segment per
        ' vertex pair. Any other type gives an empty list.
        Segments = New List(Of Segment)
        If TypeOf ChkEnt Is Line Then
            Dim ActLin As Line = CType(ChkEnt, Line)
            Dim CurSeg As New Segment
            CurSeg.BegPnt = ActLin.StartPoint
            CurSeg.EndPnt = ActLin.EndPoint
            Segments.Add(CurSeg)
        ElseIf TypeOf ChkEnt Is Polyline Then
            Dim ActPol As Polyline = CType(ChkEnt, Polyline)
            ' A closed polyline with n vertices gives n segments, and an open one gives n - 1. For
            ' example, 4 closed vertices give 0-1, 1-2, 2-3 and 3-0.
            For VtxStr As Integer = 0 To CInt(IIf(ActPol.Closed, ActPol.NumberOfVertices - 1, ActPol.NumberOfVertices - 2))
                Dim StrInd As Integer
                Dim EndInd As Integer
                If VtxStr < ActPol.NumberOfVertices - 1 Then
                    StrInd = VtxStr
                    EndInd = VtxStr + 1
                Else
                    ' The last pass of a closed polyline wraps from the final vertex back to
                    ' vertex 0.
                    StrInd = ActPol.NumberOfVertices - 1
                    EndInd = 0
                End If
                Dim CurSeg As New Segment
                CurSeg.BegPnt = ActPol.GetPoint3dAt(StrInd)
                CurSeg.EndPnt = ActPol.GetPoint3dAt(EndInd)
                ' The bulge stored at the start vertex describes the arc of that segment.
                CurSeg.BulFac = ActPol.GetBulgeAt(StrInd)
                Segments.Add(CurSeg)
            Next
        End If

    End Function

    ''' <summary>Add allowed annotation classes to IntelliCAD.EditorInput.PromptEntityOptions.</summary>
    ''' <param name="SelOpt">IntelliCAD.EditorInput.PromptEntityOptions.</param>
    Public Sub AddAllowed(ByRef SelOpt As IntelliCAD.EditorInput.PromptEntityOptions)

        ' Dimension, Leader, MLeader, MText and DBText are added. AttributeReference and
        ' FeatureControlFrame, which HasText accepts, are not added here.
        SelOpt.AddAllowedClass(GetType(Dimension), True)
        SelOpt.AddAllowedClass(GetType(Leader), True)
        SelOpt.AddAllowedClass(GetType(MLeader), True)
        SelOpt.AddAllowedClass(GetType(MText), True)
        SelOpt.AddAllowedClass(GetType(DBText), True)

    End Sub

    ''' <summary>Check if is an annotation entity.</summary>
    ''' <param name="AnnEnt">Annotation Entity.</param>
    ''' <returns>True if is annotation entity.</returns>
    Public Function HasText(ByVal AnnEnt As Entity) As Boolean

        ' TypeOf also matches derived classes, so any Dimension subtype counts as an annotation.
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

    ''' <summary>Get annotation entity text string.</summary>
    ''' <param name="AnnEnt">Annotation entity.</param>
    ''' <param name="IncCod">If True include formatting code.</param>
    ''' <returns>Annotation entity text string.</returns>
    ''' <remarks>Ole is not considered [use routine for word type].</remarks>
    Public Function GetText(ByVal AnnEnt As Entity, Optional ByVal IncCod As Boolean = True) As String

        GetText = ""
        ' AttributeReference derives from DBText, so it must be tested before the DBText branch. A
        ' multiline attribute is read through its MText.
        If TypeOf AnnEnt Is AttributeReference Then
            Dim AttRef As AttributeReference = AnnEnt
            If AttRef.IsMTextAttribute Then
                Dim AttMtx As MText = AttRef.MTextAttribute
                ' IIf evaluates both Contents and Text before choosing. IncCod True returns the
                ' text with its formatting codes, and False returns plain text.
                GetText = IIf(IncCod, AttMtx.Contents, AttMtx.Text)
            Else
                GetText = AttRef.TextString
            End If
        ElseIf TypeOf AnnEnt Is Dimension Then
            ' DimensionText is the stored override string.
            GetText = CType(AnnEnt, Dimension).DimensionText
        ElseIf TypeOf AnnEnt Is Leader Then
            Dim LdrEnt As Leader = AnnEnt
            ' A leader without a valid annotation object returns "".
            If LdrEnt.Annotation.IsValid Then
                Dim LdrTxt As MText = LdrEnt.Annotation.GetObject(OpenMode.ForRead)
                GetText = IIf(IncCod, LdrTxt.Contents, LdrTxt.Text)
            End If
        ElseIf TypeOf AnnEnt Is MText Then
            Dim MtxEnt As MText = AnnEnt
            GetText = IIf(IncCod, MtxEnt.Contents, MtxEnt.Text)
        ElseIf TypeOf AnnEnt Is DBText Then
            GetText = CType(AnnEnt, DBText).TextString
        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            GetText = CType(AnnEnt, FeatureControlFrame).Text
        ElseIf TypeOf AnnEnt Is MLeader Then
            Dim AnnLead As MLeader = AnnEnt
            GetText = IIf(IncCod, AnnLead.MText.Contents, AnnLead.MText.Text)
        End If

    End Function

    ''' <summary>Set annotation entity text Rich format.</summary>
    ''' <param name="AnnEnt">Annotation entity.</param>
    ''' <param name="TxtStr">Annotation entity text Rich string.</param>
    Public Sub SetText(ByRef AnnEnt As Entity, ByVal TxtStr As String)

        ' AnnEnt must already be open for write. Types that are not listed are left untouched.
        If TypeOf AnnEnt Is AttributeReference Then
            Dim AttRef As AttributeReference = AnnEnt
            ' The edited MText is assigned back, and UpdateMTextAttribute is called so the
            ' attribute takes the new contents.
            If AttRef.IsMTextAttribute Then
                Dim AttMtx As MText = AttRef.MTextAttribute
                AttMtx.Contents = TxtStr
                AttRef.MTextAttribute = AttMtx
                AttRef.UpdateMTextAttribute()
            Else
                AttRef.TextString = TxtStr
            End If
        ElseIf TypeOf AnnEnt Is Dimension Then
            CType(AnnEnt, Dimension).DimensionText = TxtStr
        ElseIf TypeOf AnnEnt Is Leader Then
            Dim LdrEnt As Leader = AnnEnt
            If LdrEnt.Annotation.IsValid Then
                ' The leader's annotation MText is opened for write, which needs a transaction. A
                ' leader without a valid annotation is skipped.
                Dim LdrTxt As MText = LdrEnt.Annotation.GetObject(OpenMode.ForWrite)
                LdrTxt.Contents = TxtStr
            End If
        ElseIf TypeOf AnnEnt Is MText Then
            CType(AnnEnt, MText).Contents = TxtStr
        ElseIf TypeOf AnnEnt Is DBText Then
            CType(AnnEnt, DBText).TextString = TxtStr
        ElseIf TypeOf AnnEnt Is FeatureControlFrame Then
            CType(AnnEnt, FeatureControlFrame).Text = TxtStr
        ElseIf TypeOf AnnEnt Is MLeader Then
            Dim AnnLead As MLeader = AnnEnt
            ' The MLeader text is edited as an MText and then assigned back to the leader so the
            ' change is stored on it.
            Dim LdrTxt As MText = AnnLead.MText
            LdrTxt.Contents = TxtStr
            AnnLead.MText = LdrTxt
        End If

    End Sub

    ''' <summary>Create a list of reference Points3d or 3/4 corners for rectangular entities.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <returns>List of Points3d.</returns>
    ''' <remarks>Used by point algorithms.</remarks>
    Public Function GetPoints(ByVal ChkEnt As Entity) As List(Of Point3d)

        ' The per-type order and count of points here must match what SetPoints reads back.
        ' Callers can transform the list and write it back.
        GetPoints = New List(Of Point3d)
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim ActArc As Arc = ChkEnt
                GetPoints.Add(ActArc.Center)
                GetPoints.Add(ActArc.StartPoint)
                GetPoints.Add(ActArc.EndPoint)
            Case "BlockReference"
                Dim ActBrif As BlockReference = ChkEnt
                GetPoints.Add(ActBrif.Position)
            Case "Circle"
                Dim ActCircle As Circle = ChkEnt
                GetPoints.Add(ActCircle.Center)
                ' The second point lies on the circle at angle 45, so SetPoints can recover the
                ' radius as the distance between the two points.
                GetPoints.Add(SupGenMath.PntPolar(ActCircle.Center, 45, ActCircle.Radius, Double.MinValue))
            Case "Ellipse"
            ' Ellipse returns an empty list without the unsupported message.
            Case "Face"
                Dim ActFace As Face = ChkEnt
                For VtxInd As Integer = 0 To 3
                    GetPoints.Add(ActFace.GetVertexAt(VtxInd))
                Next
            Case "Mline"
                Dim ActMln As Mline = ChkEnt
                For VtxInd As Integer = 0 To ActMln.NumberOfVertices - 1
                    GetPoints.Add(ActMln.VertexAt(VtxInd))
                Next
            Case "MText"
                Dim ActText As MText = ChkEnt
                GetPoints.Add(ActText.Location)
            Case "Line"
                Dim ActLine As Line = ChkEnt
                GetPoints.Add(ActLine.StartPoint)
                GetPoints.Add(ActLine.EndPoint)
            Case "PdfReference"
                Dim ActRif As PdfReference = ChkEnt
                GetPoints.Add(ActRif.Position)
            Case "DBPoint"
                Dim ActPoint As DBPoint = ChkEnt
                GetPoints.Add(ActPoint.Position)
            Case "PolyFaceMesh"
                Dim ActMesh As PolyFaceMesh = ChkEnt
                For Each EntId As ObjectId In ActMesh
                    Dim MshEnt As DBObject = EntId.GetObject(OpenMode.ForRead)
                    If TypeOf MshEnt Is PolyFaceMeshVertex Then
                        Dim ActVert As PolyFaceMeshVertex = MshEnt
                        GetPoints.Add(ActVert.Position)
                    End If
                Next
            Case "Polyline"
                Dim ActPline As Polyline = ChkEnt
                For VtxInd As Integer = 0 To ActPline.NumberOfVertices - 1
                    GetPoints.Add(ActPline.GetPoint3dAt(VtxInd))
                Next
            Case "Polyline2d"
                Dim ActPline As Polyline2d = ChkEnt
                For Each EntId As ObjectId In ActPline
                    If Not EntId.IsErased Then
                        Dim ActVert As Vertex2d = EntId.GetObject(OpenMode.ForRead)
                        GetPoints.Add(ActVert.Position)
                    End If
                Next
            Case "Polyline3d"
                Dim ActPline As Polyline3d = ChkEnt
                For Each EntId As ObjectId In ActPline
                    If Not EntId.IsErased Then
                        Dim ActVert As PolylineVertex3d = EntId.GetObject(OpenMode.ForRead)
                        GetPoints.Add(ActVert.Position)
                    End If
                Next
            Case "RasterImage"
                Dim IncImg As RasterImage = ChkEnt
                GetPoints = SupExtRasterRef.Corners(IncImg)
            Case "Solid"
                Dim ActSolid As Solid = ChkEnt
                For VtxInd As Integer = 0 To 3
                    GetPoints.Add(ActSolid.GetPointAt(VtxInd))
                Next
            Case "Spline"
                Dim ActSpline As Spline = ChkEnt
                For CtrPos As Integer = 0 To ActSpline.NumFitPoints - 1
                    GetPoints.Add(ActSpline.GetFitPointAt(CtrPos))
                Next
            Case "DBText"
                Dim ActText As DBText = ChkEnt
                GetPoints.Add(ActText.Position)
                GetPoints.Add(ActText.AlignmentPoint)
                ' The third point sits at the text height from the position along angle 0, so
                ' SetPoints derives the height as the distance between points 0 and 2.
                GetPoints.Add(SupGenMath.PntPolar(GetPoints.Item(0), 0, ActText.Height, Double.MinValue))
            Case Else
                ' Among dimensions, only RotatedDimension gives points. Other dimension types
                ' return an empty list with no message.
                If ChkEnt.GetType.Name.EndsWith("Dimension") Then
                    If TypeOf ChkEnt Is RotatedDimension Then
                        Dim DimRot As RotatedDimension = ChkEnt
                        GetPoints.Add(DimRot.XLine1Point)
                        GetPoints.Add(DimRot.XLine2Point)
                        GetPoints.Add(DimRot.TextPosition)
                    End If
                Else
                    ' Any other type returns an empty list and prints the type name through
                    ' SupExtEditor.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf + "DS> Unsupported Object: " + ChkEnt.GetType.Name, True)
                End If
        End Select

    End Function

    ''' <summary>Set 3d points to Entity.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    ''' <param name="PntLst">New Points list.</param>
    ''' <param name="AvgScl">Average scale for linear and radial dimension.</param>
    ''' <returns>True if set [all points list values assigned].</returns>
    ''' <remarks>Used by point algorithms.</remarks>
    Public Function SetPoints(ByVal ChkEnt As Entity, ByVal PntLst As List(Of Point3d), Optional ByVal AvgScl As Double = 1) As Boolean

        ' PntLst must follow the layout GetPoints gives for the same type, and a shorter list
        ' throws ArgumentOutOfRange. The entity must be open for write. True means the type was
        ' handled.
        SetPoints = False      ' not all entities can have assigned the point list - not used
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim ActArc As Arc = ChkEnt
                ActArc.Center = PntLst(0)
                ActArc.StartPoint = PntLst(1)
                ActArc.EndPoint = PntLst(2)
                ' The radius is the mean of the centre-to-start and centre-to-end distances. For
                ' example, centre (0,0), start (3,0) and end (0,5) give radius 4.
                ActArc.Radius = (SupGenMath.Distance(PntLst(0), PntLst(1), False) + SupGenMath.Distance(PntLst(0), PntLst(2), False)) / 2
                SetPoints = True
            Case "BlockReference"
                Dim ActBrif As BlockReference = ChkEnt
                ' Only the XY offset is applied, so Z is kept. The block is then scaled about its
                ' new position, and AvgScl 1 leaves its size unchanged.
                Dim OfsVec As Vector3d = New Vector3d(PntLst(0).X - ActBrif.Position.X, PntLst(0).Y - ActBrif.Position.Y, 0)
                ActBrif.TransformBy(Matrix3d.Displacement(OfsVec))
                ActBrif.TransformBy(Matrix3d.Scaling(AvgScl, PntLst(0)))
                SetPoints = True
            Case "Circle"
                Dim ActCircle As Circle = ChkEnt
                ActCircle.Center = PntLst(0)
                ActCircle.Radius = SupGenMath.Distance(ActCircle.Center, PntLst(1), False)
                SetPoints = True
            Case "Ellipse"
            Case "Face"
                Dim ActFace As Face = ChkEnt
                For VtxInd As Integer = 0 To 3
                    ActFace.SetVertexAt(VtxInd, PntLst(VtxInd))
                Next
                SetPoints = True
            Case "Mline"
                Dim ActMln As Mline = ChkEnt
                For VtxInd As Integer = 0 To ActMln.NumberOfVertices - 1
                    ActMln.MoveVertexAt(VtxInd, PntLst(VtxInd))
                Next
                SetPoints = True
            Case "MText"
                Dim ActText As MText = ChkEnt
                ' The text is scaled about its current location first and then placed at
                ' PntLst(0).
                ActText.TransformBy(Matrix3d.Scaling(AvgScl, ActText.Location))
                ActText.Location = PntLst(0)
                SetPoints = True
            Case "Line"
                Dim ActLine As Line = ChkEnt
                ActLine.StartPoint = PntLst(0)
                ActLine.EndPoint = PntLst(1)
                SetPoints = True
            Case "PdfReference"
                Dim ActRif As PdfReference = ChkEnt
                ActRif.TransformBy(Matrix3d.Scaling(AvgScl, ActRif.Position))
                ActRif.Position = PntLst(0)
                SetPoints = True
            Case "DBPoint"
                Dim ActPoint As DBPoint = ChkEnt
                ActPoint.Position = PntLst(0)
                SetPoints = True
            Case "PolyFaceMesh"
                Dim ActMesh As PolyFaceMesh = ChkEnt
                Dim VtxCnt As Integer = 0
                ' Mesh vertices are written in the same enumeration order GetPoints used, skipping
                ' face records.
                For Each EntId As ObjectId In ActMesh
                    Dim MshEnt As DBObject = EntId.GetObject(OpenMode.ForWrite)
                    If TypeOf MshEnt Is PolyFaceMeshVertex Then
                        CType(MshEnt, PolyFaceMeshVertex).Position = PntLst(VtxCnt)
                        VtxCnt += 1
                    End If
                Next
                SetPoints = True
            Case "Polyline"
                Dim ActPline As Polyline = ChkEnt
                ' The loop runs over the list count, not the vertex count. Point Z values are
                ' dropped, and only the first point's Z sets the elevation.
                For VtxInd As Integer = 0 To PntLst.Count - 1
                    ActPline.SetPointAt(VtxInd, New Point2d(PntLst(VtxInd).X, PntLst(VtxInd).Y))
                Next
                ActPline.Elevation = PntLst(0).Z
                If ActPline.ConstantWidth > 0 Then ActPline.ConstantWidth *= AvgScl        ' if constant width greater than zero
                SetPoints = True
            Case "Polyline2d"
                Dim ActPline As Polyline2d = ChkEnt
                Dim VtxCnt As Integer = 0
                For Each EntId As ObjectId In ActPline
                    If EntId.IsErased = False Then
                        Using ActVert As Vertex2d = EntId.GetObject(OpenMode.ForWrite)
                            ActVert.Position = PntLst(VtxCnt)
                        End Using
                        VtxCnt += 1
                    End If
                Next
                ' The 2D polyline width is scaled even when it is zero.
                ActPline.ConstantWidth *= AvgScl
                SetPoints = True
            Case "Polyline3d"
                Dim ActPline As Polyline3d = ChkEnt
                Dim VtxCnt As Integer = 0
                For Each EntId As ObjectId In ActPline
                    If EntId.IsErased = False Then
                        Using ActVert As PolylineVertex3d = EntId.GetObject(OpenMode.ForWrite)
                            ActVert.Position = PntLst(VtxCnt)
                        End Using
                        VtxCnt += 1
                    End If
                Next
                SetPoints = True
            Case "RasterImage"
                Dim ActRast As RasterImage = ChkEnt
                ActRast.Rotation = SupGenMath.AngleMath(PntLst(0), PntLst(3))            ' 2 upper vertices
                Dim ImgHei As Double = SupGenMath.Distance(PntLst(0), PntLst(3), False)  ' upper left corner to lower left corner
                Dim ImgWdt As Double = SupGenMath.Distance(PntLst(0), PntLst(1), False)  ' upper left corner to upper right corner
                Dim RifXdir As Vector3d
                Dim RifYdir As Vector3d
                ' At zero rotation the vectors are used as built. Otherwise each vector is rotated
                ' by Rotation with the 2D rotation formula, where the zero terms stand for the
                ' empty component. For example, at π/2, (ImgHei,0) becomes (0,ImgHei) and
                ' (0,ImgWdt) becomes (-ImgWdt,0).
                If ActRast.Rotation = 0 Then
                    RifXdir = New Vector3d(ImgHei, 0, 0)
                    RifYdir = New Vector3d(0, ImgWdt, 0)
                Else
                    Dim RotPntX As Double = Math.Cos(ActRast.Rotation) * ImgHei - Math.Sin(ActRast.Rotation) * 0
                    Dim RotPntY As Double = Math.Sin(ActRast.Rotation) * ImgHei + Math.Cos(ActRast.Rotation) * 0
                    RifXdir = New Vector3d(RotPntX, RotPntY, 0)
                    RotPntX = Math.Cos(ActRast.Rotation) * 0 - Math.Sin(ActRast.Rotation) * ImgWdt
                    RotPntY = Math.Sin(ActRast.Rotation) * 0 + Math.Cos(ActRast.Rotation) * ImgWdt
                    RifYdir = New Vector3d(RotPntX, RotPntY, 0)
                End If
                ' The image's orientation takes PntLst(0) as origin with the two computed vectors.
                ActRast.Orientation = New CoordinateSystem3d(PntLst(0), RifXdir, RifYdir)
                SetPoints = True
            Case "Solid"
                Dim ActSolid As Solid = ChkEnt
                For VtxInd As Integer = 0 To 3
                    ActSolid.SetPointAt(VtxInd, PntLst(VtxInd))
                Next
                SetPoints = True
            Case "Spline"
                Dim ActSpline As Spline = ChkEnt
                ' Only fit points are written, and the count comes from the spline, so a spline
                ' without fit data is left unchanged yet returns True.
                For CtrPos As Integer = 0 To ActSpline.NumFitPoints - 1
                    ActSpline.SetFitPointAt(CtrPos, PntLst(CtrPos))
                Next
                SetPoints = True
            Case "DBText"
                Dim ActText As DBText = ChkEnt
                ' For example, point 0 at (0,0) and point 2 at (0,2.5) give height 2.5.
                ActText.Position = PntLst(0)
                ActText.AlignmentPoint = PntLst(1)
                ActText.Height = SupGenMath.Distance(PntLst(0), PntLst(2), False)
                SetPoints = True
            Case Else
                ' Only RotatedDimension is updated. Every other type reaching this branch returns
                ' False.
                If ChkEnt.GetType.Name.EndsWith("Dimension") Then
                    If TypeOf ChkEnt Is RotatedDimension Then
                        Dim DimRot As RotatedDimension = ChkEnt
                        DimRot.XLine1Point = PntLst(0)
                        DimRot.XLine2Point = PntLst(1)
                        DimRot.TextPosition = PntLst(2)
                        SetPoints = True
                    End If
                End If
        End Select

    End Function

    ''' <summary>Update entity.</summary>
    ''' <param name="ChkEnt">Checked Entity.</param>
    Public Sub Update(ByVal ChkEnt As Entity)

        ' A zero displacement moves nothing. Any effect comes only from TransformBy being called
        ' on the entity, which must be open for write.
        Dim OfsVct As New Vector3d(0, 0, 0)
        ChkEnt.TransformBy(Matrix3d.Displacement(OfsVct))

    End Sub

    ''' <summary>Delete Xdata for desired Appname.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <param name="AppNam">Desired Appname.</param>
    Public Sub XdataDelete(ByRef PrcEnt As Entity, ByVal AppNam As String)

        ' The entity is upgraded when it was opened read-only, because XData assignment writes to
        ' it.
        If Not PrcEnt.IsWriteEnabled Then PrcEnt.UpgradeOpen()
        ' A buffer holding only the 1001 application name entry clears that application's xdata
        ' and leaves other applications' data in place.
        PrcEnt.XData = New Teigha.DatabaseServices.ResultBuffer(New Teigha.DatabaseServices.TypedValue(1001, AppNam))

    End Sub

    ''' <summary>Check Xdata [AppNam] of an Entity.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <param name="AppNam">Desired Appname.</param>
    ''' <param name="RetTyp">Return Type value.</param>
    ''' <param name="RetDat">Return value - Array as ByRef.</param>
    ''' <returns>True if the appname exists.</returns>
    Public Function XdataGet(ByVal PrcEnt As Entity, ByVal AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean

        XdataGet = False
        ' The application data is read only when XdataNames lists AppNam.
        If XdataNames(PrcEnt).Contains(AppNam) Then
            Dim XdOutDat As Array = PrcEnt.GetXDataForApplication(AppNam).AsArray
            If XdOutDat.Length > 0 Then
                Dim VlsInd As Integer = 0
                ' VB array bounds are upper indices, so Length - 1 gives exactly one slot per
                ' value. The two arrays run in parallel, and entry 0 is the 1001 application name.
                Dim TypCod(XdOutDat.Length - 1) As Int16
                Dim VlsTpd(XdOutDat.Length - 1) As Object
                For Each CurVal As TypedValue In XdOutDat
                    TypCod(VlsInd) = CurVal.TypeCode
                    VlsTpd(VlsInd) = CurVal.Value
                    VlsInd += 1
                Next
                ' The caller's arrays are replaced only on success. Otherwise they keep whatever
                ' they held.
                RetTyp = TypCod
                RetDat = VlsTpd
                XdataGet = True
            End If
        End If

    End Function

    ''' <summary>Get Xdata appnames of an Entity.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <returns>List of appnames.</returns>
    Public Function XdataNames(ByRef PrcEnt As Entity) As List(Of String)

        XdataNames = New List(Of String)
        If PrcEnt.XData IsNot Nothing Then
            Dim OutLst As Teigha.DatabaseServices.ResultBufferEnumerator = PrcEnt.XData.GetEnumerator
            Do While OutLst.MoveNext()
                Dim ActTyp As TypedValue = OutLst.Current
                ' Each 1001 group code opens one application's section, so collecting them lists
                ' every attached application name in stored order.
                If ActTyp.TypeCode = 1001 Then XdataNames.Add(ActTyp.Value.ToString)
            Loop
        End If

    End Function

    ''' <summary>Set Xdata of an Entity.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <param name="AddTyp">Added Type value array.</param>
    ''' <param name="AddDat">Added value array.</param>
    ''' <returns>True if done.</returns>
    Public Function XdataSet(ByRef PrcEnt As Entity, ByVal AddTyp As Array, ByVal AddDat As Array) As Boolean

        XdataSet = False
        ' The top transaction of ActDbs is required for the registered-application table.
        Dim ActTrn As Transaction = ActDbs.TransactionManager.TopTransaction
        Try
            Dim RegApp As RegAppTable = ActTrn.GetObject(ActDbs.RegAppTableId, OpenMode.ForWrite)
            ' AddDat(0) is taken as the application name and registered when missing, because
            ' xdata can only be stored for registered applications. The arrays must therefore
            ' start with the 1001/name pair.
            If RegApp.Has(AddDat(0)) = False Then
                Dim RegRec As New RegAppTableRecord
                RegRec.Name = AddDat(0)
                RegApp.Add(RegRec)
                ActTrn.AddNewlyCreatedDBObject(RegRec, True)
            End If
            Dim ActBuf As New ResultBuffer
            ' Pairs are built up to UBound(AddTyp), so AddDat needs at least as many items as
            ' AddTyp.
            For CodInd As Integer = 0 To UBound(AddTyp)
                ActBuf.Add(New TypedValue(AddTyp(CodInd), AddDat(CodInd)))
            Next
            ' Assigning XData replaces the data of the applications named in the buffer.
            PrcEnt.XData = ActBuf
            XdataSet = True
        Catch ex As System.Exception
            XdataSet = False
        End Try

    End Function

    ''' <summary>Get Extended Data.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <param name="AppNam">AppName to search: default is "DSMW_XDATA".</param>
    ''' <returns>Dictionary of key and value.</returns>
    ''' <remarks>Extended data values are stored in the format "Key¦Value" starting after AppName Xdata.</remarks>
    Public Function GetExtended(ByVal PrcEnt As Entity, Optional ByVal AppNam As String = "DSMW_XDATA") As Dictionary(Of String, String)

        Dim TypCod() As Int16 = Nothing
        Dim VlsTpd() As Object = Nothing
        Dim RetDic As New Dictionary(Of String, String)(System.StringComparer.OrdinalIgnoreCase)
        ' When XdataGet fails, the dictionary stays empty.
        If XdataGet(PrcEnt, AppNam, TypCod, VlsTpd) Then
            For VlsInd As Integer = LBound(VlsTpd) To UBound(VlsTpd)
                Dim ActVal As String = CStr(VlsTpd(VlsInd))
                Dim SepPos As Integer = ActVal.IndexOf("¦")
                ' SepPos > 0 requires a key of at least one character. The application-name entry,
                ' which has no separator, and any value starting with ¦ are skipped. For example,
                ' "Width¦12.5" gives Width = 12.5, and "a¦b¦c" gives key a with value "b¦c".
                If SepPos > 0 Then
                    Dim CurKey As String = ActVal.Substring(0, SepPos)
                    Dim CurVal As String = ActVal.Substring(SepPos + 1)
                    ' Keys compare case-insensitively, and the first occurrence wins.
                    If RetDic.ContainsKey(CurKey) = False Then RetDic.Add(CurKey, CurVal)
                End If
            Next
        End If
        Return RetDic

    End Function

    ''' <summary>Set Extended Data.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <param name="SetDic">Set extended Dictionary.</param>
    ''' <param name="AppNam">AppName to search: default is "DSMW_XDATA".</param>
    ''' <returns>True if done.</returns>
    ''' <remarks>Extended data values are stored in the format "Key¦Value" starting after AppName Xdata.</remarks>
    Public Function SetExtended(ByRef PrcEnt As Entity, ByVal SetDic As Dictionary(Of String, String), Optional ByVal AppNam As String = "DSMW_XDATA") As Boolean

        SetExtended = False
        If SetDic.Count > 0 Then
            ' VB declares arrays by upper bound, so each array has Count + 1 slots. For example,
            ' {A:1, B:2} gives TypVal {1001,1000,1000} and DatVal {AppNam,"A¦1","B¦2"}.
            Dim ValInd As Integer = 1
            Dim TypVal(SetDic.Count) As Integer
            Dim DatVal(SetDic.Count) As Object
            TypVal(0) = 1001
            DatVal(0) = AppNam
            For Each ActPrp As KeyValuePair(Of String, String) In SetDic
                TypVal(ValInd) = 1000
                DatVal(ValInd) = ActPrp.Key & "¦" & ActPrp.Value
                ValInd += 1
            Next
            ' XdataSet registers AppNam as an application because it sits in DatVal(0). An empty
            ' SetDic returns False without touching the entity.
            SetExtended = XdataSet(PrcEnt, TypVal, DatVal)
        End If

    End Function

    ''' <summary>Get xrecord value of key of unique Entity dictionary.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <param name="DicKey">Desired Key.</param>
    ''' <returns>Values as Object [must by processed by reading type].</returns>
    Public Function XRecordGet(ByRef PrcEnt As Entity, ByVal DicKey As String) As ResultBuffer

        ' Nothing is returned when the entity has no extension dictionary or the key is absent.
        XRecordGet = Nothing
        Dim EntDic As ObjectId = PrcEnt.ExtensionDictionary
        If EntDic.IsValid Then
            Dim ActDic As DBDictionary = EntDic.GetObject(OpenMode.ForRead)
            If ActDic.Contains(DicKey) Then
                ' Item returns an Object holding the ObjectId, and CType unboxes it before
                ' opening.
                Dim ActRst As Xrecord = CType(ActDic.Item(DicKey), ObjectId).GetObject(OpenMode.ForRead)
                XRecordGet = ActRst.Data
            End If
        End If

    End Function

    ''' <summary>Set xrecord value of key of unique Entity dictionary.</summary>
    ''' <param name="PrcEnt">Processed Entity.</param>
    ''' <param name="DicKey">Desired Key.</param>
    ''' <param name="ResBuf">Values as ResultBuffer.</param>
    ''' <returns>True if done.</returns>
    Public Function XRecordSet(ByRef PrcEnt As Entity, ByVal DicKey As String, ByVal ResBuf As ResultBuffer) As Boolean

        XRecordSet = False
        ' Nothing happens, and False is returned, unless SupExtStrings.IsValid accepts the key.
        If SupExtStrings.IsValid(DicKey) Then
            Dim EntDic As ObjectId = PrcEnt.ExtensionDictionary
            ' The extension dictionary is created on first use, which needs the entity open for
            ' write.
            If EntDic.IsNull Then
                PrcEnt.CreateExtensionDictionary()
                EntDic = PrcEnt.ExtensionDictionary
            End If
            Dim ActDic As DBDictionary = EntDic.GetObject(OpenMode.ForWrite)
            ' An existing key keeps its xrecord unchanged, yet True is still returned, so this
            ' cannot overwrite stored data.
            If Not ActDic.Contains(DicKey) Then
                Dim NewRst As New Xrecord
                NewRst.Data = ResBuf
                ActDic.SetAt(DicKey, NewRst)
                ' The new xrecord is registered with the top transaction of the entity's own
                ' database.
                PrcEnt.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(NewRst, True)
            End If
            XRecordSet = True
        End If

    End Function

    ''' <summary>Get three-dimensional database extents from a list of entities.</summary>
    ''' <param name="ChkLst">Checked entities List.</param>
    ''' <returns>Three-dimensional database extents.</returns>
    Public Function Extents(ByVal ChkLst As List(Of Entity)) As Extents3d

        ' Each entity's extents widen the running box. An empty list returns the default Extents3d
        ' unchanged.
        Extents = New Extents3d
        For Each ActEnt As Entity In ChkLst
            Extents.AddExtents(ActEnt.GeometricExtents)
        Next

    End Function


End Module
