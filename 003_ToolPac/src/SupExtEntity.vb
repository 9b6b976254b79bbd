' Reads and edits AutoCAD entities of many kinds, working on the runtime class name or type of
' each entity. It covers areas, breaking and copying curves, closed/curve tests, intersections,
' shown colour and linetype, elevation, segments and sample points, annotation text, editable
' control points, XData and extension-dictionary Xrecords, and combined extents. Most routines
' expect the entity to be already opened by the caller inside a running transaction; several fetch
' further objects through GetObject or the database's top transaction, so they must be called
' while one is active. GetPoints and SetPoints are a pair: SetPoints reads back, index by index,
' the list layout that GetPoints produces for the same type. SetExtended and GetExtended store
' key/value pairs as XData strings through XdataSet and XdataGet.
Imports cApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports cDb = Autodesk.AutoCAD.DatabaseServices
Imports cEd = Autodesk.AutoCAD.EditorInput
Imports cGe = Autodesk.AutoCAD.Geometry
Imports cEn = Autodesk.AutoCAD.Colors
Imports cRx = Autodesk.AutoCAD.Runtime
Imports System.Reflection

Public Module SupExtEntity
#Region "Available Functions"
    'Area2D:            Provides the area of different types of entities having area
    'Break:             Breaks the selected entity at supplied points
    'Copy:              Copies directly the entity to the specified vector
    'IsClosed:          Check if entity is closed
    'IsCurve:           Check if entity is curve
    'IsLinear:          Check if entity is linear
    'IntersectPoints:   Provides the intersection points between the 2 selected entities
    'LtypeShown:        Provides the line type of the selected entity
    'MultiPoint:        Check if entity defined by multiple points
    'Points:            Provides the defining points of the selected entity
    'Properties:        Provides the dictionary for the entity properties list sorted by name
    'PropertyList:      Provides the list of the selected entity properties depending on the exclusion list
    'ColorShown:        Provides the color index of the selected entity
    'TrueColor:         Provides true color of the selected entity
    'GetElevation:      Gets the entity Elevation
    'SetElevation:      Sets the entity Elevation
    'Segments:          Provides segments collection of the selected entity
    'AddAllowed:        Adds the allowed classes to be selected
    'HasText:           Checks if the Annotative Entity has a text displayed in the model
    'GetText:           Gets the text of the selected annotative entity
    'SetText:           Sets the text of the selected annotative entity
    'GetPoints:         Get the defining points of the selected entity
    'SetPoints:         Transforms the Selected entity by points
    'Update:            Updates and refreshes the selected entity
    'XdataGet:          Get the selected ID Xdata
    'XdataNames:        Provides the Xdata application names of the selected ID
    'XdataSet:          Sets valid ID Xdata
    'XdataDelete:       Deletes data for the specified Xdata application
    'GetExtended:       Gets Xdata AppName data
    'SetExtended:       Sets Xdata AppName data
    'XRecordGet:        Gets Extended Dictionary for specific key
    'XRecordSet:        Set Extended Dictionary for specific key and data
    'Extents:           Provides the extents for the list of given entities
#End Region

    ''' <summary>
    ''' Comma-separated DXF type names of annotation entities, in the comma-list form that a DXF
    ''' code 0 selection filter accepts.
    ''' </summary>
    Public Const AnnFltStr As String = "ATTDEF,DIMENSION,INSERT,LEADER,MULTILEADER,MTEXT,TEXT,TOLERANCE"

#Region "Inquiry"
    ''' <summary>
    ''' Returns -1 for any entity type not handled below and for a hatch whose area field doesn't
    ''' evaluate to a number. Region, Polyline and Spline give their own Area property; a hatch is
    ''' measured through a field, because its area is read here from a field evaluation rather than
    ''' from a property.
    ''' </summary>
    Public Function Area2D(ChkEnt As cDb.Entity) As Double
        Area2D = -1
        If TypeOf ChkEnt Is cDb.Hatch Then
            Using ActTxt As New cDb.MText()
                ' A temporary MText is appended to the current space because the field must belong
                ' to a database-resident object before it can be evaluated. This needs the
                ' transaction held by SupExtEditor.ActTrn.
                Dim CurSpc As cDb.BlockTableRecord = SupExtDatabase.ActDbs.CurrentSpaceId.GetObject(cDb.OpenMode.ForWrite)
                ' ObjectId.ToString gives the id wrapped in parentheses, for example
                ' "(2130563072)"; stripping them leaves the bare number that the _ObjId field code
                ' expects.
                Dim EntHdl As String = ChkEnt.ObjectId.ToString.Replace("(", "").Replace(")", "")
                ActTxt.Contents = "%<\AcObjProp Object(%<\_ObjId " & EntHdl & ">%).Area>%"
                CurSpc.AppendEntity(ActTxt)
                SupExtEditor.ActTrn.AddNewlyCreatedDBObject(ActTxt, True)
                ' Setting Contents to a field code makes the MText carry the field in its
                ' extension dictionary under ACAD_FIELD, with the text field stored under the key
                ' TEXT.
                Dim ActDic As cDb.DBDictionary = ActTxt.ExtensionDictionary.GetObject(cDb.OpenMode.ForRead)
                Dim ActFld As cDb.DBDictionary = ActDic.GetAt("ACAD_FIELD").GetObject(cDb.OpenMode.ForRead)
                Dim TxtFld As cDb.Field = ActFld.GetAt("TEXT").GetObject(cDb.OpenMode.ForWrite)
                ' Evaluating the field writes the computed area into the MText contents, which are
                ' then parsed; a non-numeric result leaves the -1 default.
                TxtFld.Evaluate()
                If IsNumeric(ActTxt.Contents) Then
                    Area2D = CDbl(ActTxt.Contents)
                End If
                ' The helper MText is erased so nothing stays in the drawing; the Using block then
                ' disposes the managed wrapper.
                ActTxt.Erase()
            End Using
        ElseIf TypeOf ChkEnt Is cDb.Region Then
            Dim ActRgn As cDb.Region = ChkEnt
            Area2D = ActRgn.Area

        ElseIf TypeOf ChkEnt Is cDb.Polyline Then
            Dim ActPln As cDb.Polyline = ChkEnt
            Area2D = ActPln.Area

        ElseIf TypeOf ChkEnt Is cDb.Spline Then
            Dim ActSpn As cDb.Spline = ChkEnt
            Area2D = ActSpn.Area
        End If
    End Function

    ''' <summary>
    ''' Splits a curve at the given points and returns the ids of the new pieces, which go into the
    ''' same owner block as the original. An empty point list, a non-curve entity or any exception
    ''' produces an empty or partial list, because the Catch block discards errors silently.
    ''' </summary>
    Public Function Break(ChkEnt As cDb.Entity, PntLst As List(Of cGe.Point3d), Optional DelOrg As Boolean = False) As List(Of cDb.ObjectId)
        Dim ObjLst As New List(Of cDb.ObjectId)
        If PntLst.Count > 0 Then
            ' The pieces are added through the database's top transaction, so the caller must
            ' already have one open.
            Dim OrgTrn As cDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
            Using cApp.DocumentManager.MdiActiveDocument.LockDocument
                ' The owner is opened for write with the last argument true, so it also opens when
                ' the entity's layer is locked.
                Dim BlkRec As cDb.BlockTableRecord = OrgTrn.GetObject(ChkEnt.BlockId, cDb.OpenMode.ForWrite, False, True)
                Try
                    ' The split is done on a clone; when the entity is not a Curve the cast throws
                    ' and the catch returns whatever has been collected so far.
                    Dim OrgCrv As cDb.Curve = ChkEnt.Clone
                    Dim PntCol As New cGe.Point3dCollection
                    For Each ChkPnt As cGe.Point3d In PntLst
                        ' Each requested point is snapped to the nearest point on the curve,
                        ' without extension, so GetSplitCurves receives points that lie on it.
                        PntCol.Add(OrgCrv.GetClosestPointTo(ChkPnt, False))
                    Next

                    Dim BrkCol As cDb.DBObjectCollection = OrgCrv.GetSplitCurves(PntCol)
                    If BrkCol.Count > 0 Then
                        For Each BrkEnt As cDb.Entity In BrkCol
                            ' Each piece inherits the original's XData and general properties
                            ' (layer, colour, linetype and so on) before it is appended.
                            If ChkEnt.XData IsNot Nothing Then BrkEnt.XData = ChkEnt.XData
                            BrkEnt.SetPropertiesFrom(ChkEnt)
                            BlkRec.AppendEntity(BrkEnt)
                            OrgTrn.AddNewlyCreatedDBObject(BrkEnt, True)
                            ObjLst.Add(BrkEnt.ObjectId)
                        Next
                        OrgCrv.Dispose()
                        ' The original is erased only when DelOrg is set and the split produced
                        ' pieces; otherwise it stays beside them.
                        If DelOrg Then
                            ChkEnt.UpgradeOpen()
                            ChkEnt.Erase()
                        End If
                    End If
                Catch ex As Exception
                End Try
            End Using
        End If
        Return ObjLst
    End Function

    ''' <summary>
    ''' Deep-clones the entity into its own owner block and returns the copy's id, moved by OfsVec;
    ''' Null is returned only if the clone fails before the Return.
    ''' </summary>
    Public Function Copy(ChkEnt As cDb.Entity, OfsVec As cGe.Vector3d) As cDb.ObjectId
        Copy = cDb.ObjectId.Null
        Using ObjIdCol As New cDb.ObjectIdCollection
            Using IdMpg As New cDb.IdMapping
                ObjIdCol.Add(ChkEnt.ObjectId)
                ' The last argument false means the clone is not deferred; IdMapping then pairs
                ' the source id with the new id, which is read back on the next line.
                ChkEnt.Database.DeepCloneObjects(ObjIdCol, ChkEnt.BlockId, IdMpg, False)
                Dim CpyId As cDb.ObjectId = IdMpg(ChkEnt.ObjectId).Value
                ' A zero vector (the default Vector3d) skips the transform, so the copy sits
                ' exactly on the original. Opening the copy for write needs an active transaction.
                If Not OfsVec.Equals(New cGe.Vector3d) Then
                    Dim CpyObj As cDb.Entity = CpyId.GetObject(cDb.OpenMode.ForWrite)
                    CpyObj.TransformBy(cGe.Matrix3d.Displacement(OfsVec))
                End If
                Return CpyId
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Matches on the exact runtime class name, so subclasses with other names and types not listed
    ''' (Circle, Ellipse, Line and others) return False. A Face always counts as closed.
    ''' </summary>
    Public Function IsClosed(ChkEnt As cDb.Entity) As Boolean
        IsClosed = False
        Select Case ChkEnt.GetType.Name
            Case "Face"
                IsClosed = True
            Case "Mline"
                Dim Crv As cDb.Mline = ChkEnt
                IsClosed = Crv.IsClosed
            Case "Polyline"
                Dim Crv As cDb.Polyline = ChkEnt
                IsClosed = Crv.Closed
            Case "Polyline2d"
                Dim Crv As cDb.Polyline2d = ChkEnt
                IsClosed = Crv.Closed
            Case "Polyline3d"
                Dim Crv As cDb.Polyline3d = ChkEnt
                IsClosed = Crv.Closed
            Case "Spline"
                Dim Crv As cDb.Spline = ChkEnt
                IsClosed = Crv.Closed
        End Select
    End Function

    ''' <summary>
    ''' The curve type list comes from SupExtCurve.CurveTypes split on commas; the match is exact
    ''' and case-sensitive against the runtime class name.
    ''' </summary>
    Public Function IsCurve(ChkEnt As cDb.Entity) As Boolean
        Dim CurLst As New List(Of String)(SupExtCurve.CurveTypes.Split(","))
        Return CurLst.Contains(ChkEnt.GetType.Name)
    End Function

    ''' <summary>
    ''' Uses a fixed list of class names; Arc, Circle and Ellipse are not counted as linear here.
    ''' </summary>
    Public Function IsLinear(ChkEnt As cDb.Entity) As Boolean
        Dim LnrLst As New List(Of String) From {"Face", "Line", "Mline", "Polyline", "Polyline2d", "Polyline3d", "Spline"}
        Return LnrLst.Contains(ChkEnt.GetType.Name)
    End Function

    ''' <summary>
    ''' Returns the points where two curves meet, both taken in or projected onto the WCS XY plane;
    ''' if either entity is not a Curve the result is empty.
    ''' </summary>
    Public Function IntersectPoints(PriEnt As cDb.Entity, SecEnt As cDb.Entity) As List(Of cGe.Point3d)
        Dim IntPnts As New List(Of cGe.Point3d)
        Dim WcsNrm As New cGe.Vector3d(0, 0, 1)
        Dim WcsOrg As New cGe.Point3d(0, 0, 0)
        Dim WcsPln As New cGe.Plane(WcsOrg, WcsNrm)

        ' Lightweight polylines are flattened by setting their elevation to 0 on the entity
        ' itself. UpgradeOpen makes this a real edit that is committed with the caller's
        ' transaction.
        If TypeOf PriEnt Is cDb.Polyline Then
            Dim PriCrv As cDb.Polyline = PriEnt
            PriCrv.UpgradeOpen()
            PriCrv.Elevation = 0
        End If
        If TypeOf SecEnt Is cDb.Polyline Then
            Dim SecCrv As cDb.Polyline = SecEnt
            SecCrv.UpgradeOpen()
            SecCrv.Elevation = 0
        End If

        Dim PriCur As cDb.Curve = TryCast(PriEnt, cDb.Curve)
        If PriCur Is Nothing Then Return IntPnts
        ' A non-planar curve is replaced by its projection onto the XY plane along +Z, so 3D
        ' curves are compared by their plan shape.
        If Not PriCur.IsPlanar Then PriCur = PriCur.GetProjectedCurve(WcsPln, WcsNrm)

        Dim SecCur As cDb.Curve = TryCast(SecEnt, cDb.Curve)
        If SecCur Is Nothing Then Return IntPnts
        If Not SecCur.IsPlanar Then SecCur = SecCur.GetProjectedCurve(WcsPln, WcsNrm)

        Dim PntCol As New cGe.Point3dCollection
        ' OnBothOperands keeps only points lying on both curves as drawn, with neither curve
        ' extended.
        PriCur.IntersectWith(SecCur, cDb.Intersect.OnBothOperands, PntCol, IntPtr.Zero, IntPtr.Zero)
        IntPnts = SupExtPntCollection.ToList3D(PntCol)

        ' Only the temporary projected curves are disposed; the caller's entities are left open.
        If PriCur IsNot PriEnt Then PriCur.Dispose()
        If SecCur IsNot SecEnt Then SecCur.Dispose()

        Return IntPnts
    End Function

    ''' <summary>
    ''' The "Continuous" start value is always replaced. BYLAYER (any letter case) is resolved
    ''' through the layer to its linetype name; any other value, including BYBLOCK, is returned
    ''' exactly as stored.
    ''' </summary>
    Public Function LtypeShown(ChkEnt As cDb.Entity) As String
        LtypeShown = "Continuous"

        If String.Equals(ChkEnt.Linetype, "BYLAYER", StringComparison.OrdinalIgnoreCase) Then
            Dim LyrTbl As cDb.LayerTableRecord = ChkEnt.LayerId.GetObject(cDb.OpenMode.ForRead)
            Dim ActLtp As cDb.LinetypeTableRecord = LyrTbl.LinetypeObjectId.GetObject(cDb.OpenMode.ForRead)
            LtypeShown = ActLtp.Name
        Else
            LtypeShown = ChkEnt.Linetype
        End If
    End Function

    ''' <summary>
    ''' True only for the listed class names; Line, Polyline2d and Face are not included here even
    ''' though they have several points.
    ''' </summary>
    Public Function MultiPoint(ChkEnt As cDb.Entity) As Boolean
        MultiPoint = False

        Select Case ChkEnt.GetType.Name
            Case "Mline", "Polyline", "Polyline3d", "Spline", "FeatureLine"
                MultiPoint = True
        End Select
    End Function

    ''' <summary>
    ''' TarSeg chooses the sampling mode. 0 gives only defining points; a positive value is a target
    ''' spacing, so straight or curved parts get intermediate points at equal steps close to that
    ''' length. A negative value turns arcs and polylines into approximations and uses fixed
    ''' divisions for ellipses and splines. Unsupported types echo a message and return an empty
    ''' list.
    ''' </summary>
    Public Function Points(ChkEnt As cDb.Entity, Optional TarSeg As Double = 0) As List(Of cGe.Point3d)
        'Optional TarSeg parameter will group the entity by segments need to be used on functions related to MultiPoint entities
        Points = New List(Of cGe.Point3d)
        Dim EntTyp As String = ChkEnt.GetType.Name

        Select Case EntTyp
            Case "Arc"
                Dim ArcEnt As cDb.Arc = ChkEnt
                If TarSeg = 0 Then
                    Points.Add(ArcEnt.StartPoint)
                    Points.Add(ArcEnt.EndPoint)
                ElseIf TarSeg > 0 Then
                    Points.Add(ArcEnt.StartPoint)
                    ' The step length is the curve length divided by a rounded count of pieces.
                    ' Example: length 10 and TarSeg 3 give CInt(3.33) = 3 pieces of 3.333, so
                    ' points fall at 3.333, 6.667 and 10.
                    Dim SegLen As Double = ArcEnt.Length / CInt(ArcEnt.Length / TarSeg)
                    For StaLen As Double = SegLen To ArcEnt.Length Step SegLen
                        Points.Add(ArcEnt.GetPointAtDist(StaLen))
                    Next
                    Points.Add(ArcEnt.EndPoint)
                Else
                    ' The swept angle is measured counter-clockwise from start to end and wraps
                    ' past zero when EndAngle is smaller. Example: start 3π/2 and end π/2 give 2π
                    ' − 3π/2 + π/2 = π.
                    Dim BlgAng As Double = 0
                    If ArcEnt.EndAngle > ArcEnt.StartAngle Then
                        BlgAng = ArcEnt.EndAngle - ArcEnt.StartAngle
                    Else
                        BlgAng = cGe.Constants.TwoPI - ArcEnt.StartAngle + ArcEnt.EndAngle
                    End If

                    ' A bulge is the tangent of a quarter of the swept angle. Example: a half
                    ' circle (π) gives tan(π/4) = 1, and a quarter circle gives about 0.414.
                    Dim Blg As Double = Math.Tan(BlgAng * 0.25)
                    Dim ArcPln As New cDb.Polyline(2)
                    ArcPln.AddVertexAt(0, SupExtPoint3d.To2D(ArcEnt.StartPoint), Blg, 0, 0)
                    ArcPln.AddVertexAt(1, SupExtPoint3d.To2D(ArcEnt.EndPoint), 0, 0, 0)
                    ArcPln.Elevation = ArcEnt.Center.Z
                    ' The arc is rebuilt as a one-segment polyline at the arc's centre Z and
                    ' passed back through Points with the same negative TarSeg. The Polyline case
                    ' then either lists its vertices (above −1) or approximates the curve (−1 or
                    ' below).
                    Points = Points(ArcPln, TarSeg)
                    ArcPln.Dispose()
                End If

            Case "BlockReference"
                Dim BlkRef As cDb.BlockReference = ChkEnt
                Points.Add(BlkRef.Position)

            Case "Circle"
                Dim CirEnt As cDb.Circle = ChkEnt
                If TarSeg = 0 Then
                    Points.Add(CirEnt.Center)
                Else
                    ' The circle is sampled at 31 steps from 0 to 360 in steps of 12 using
                    ' SupGenMath.PntPolar, so the first and last samples coincide and close the
                    ' ring.
                    For StaAng As Double = 0 To 360 Step 12
                        Dim CirPnt As cGe.Point3d = SupGenMath.PntPolar(CirEnt.Center, StaAng, CirEnt.Radius, Double.MinValue)
                        Points.Add(CirPnt)
                    Next
                End If

            Case "Ellipse"
                Dim ElpEnt As cDb.Ellipse = ChkEnt
                ' Any nonzero TarSeg enters this branch. A positive value is the spacing; a
                ' negative one divides the ellipse length into 50 equal steps. TarSeg 0 returns an
                ' empty list.
                If TarSeg Then
                    Dim EndPrm As Double = ElpEnt.GetDistanceAtParameter(ElpEnt.EndParam)
                    Dim Sgmnt As Double = EndPrm / 50
                    If TarSeg > 0 Then Sgmnt = TarSeg

                    For Dis As Double = 0 To EndPrm Step Sgmnt
                        Points.Add(ElpEnt.GetPointAtDist(Dis))
                    Next
                End If

            Case "Face"
                Dim FcEnt As cDb.Face = ChkEnt
                For FcVrt As Integer = 0 To 3
                    Points.Add(FcEnt.GetVertexAt(FcVrt))
                Next
                ' Repeating the first vertex closes the outline, giving five points for the four
                ' corners.
                Points.Add(Points.Item(0))

            Case "Mline"
                Dim MliEnt As cDb.Mline = ChkEnt
                ' The multiline's vertices are copied into a temporary lightweight polyline with
                ' no bulges, keeping the closed flag, so the Polyline branch does the sampling;
                ' the temporary polyline is then disposed.
                Dim PlnTmp As New cDb.Polyline(MliEnt.NumberOfVertices)
                For MliVrt As Integer = 0 To MliEnt.NumberOfVertices - 1
                    PlnTmp.AddVertexAt(MliVrt, SupExtPoint3d.To2D(MliEnt.VertexAt(MliVrt)), 0, 0, 0)
                Next
                PlnTmp.Closed = MliEnt.IsClosed
                Points = Points(PlnTmp, TarSeg)
                PlnTmp.Dispose()

            Case "MText"
                Dim MTxEnt As cDb.MText = ChkEnt
                Points.Add(MTxEnt.Location)

            Case "Line"
                Dim LneEnt As cDb.Line = ChkEnt
                Points.Add(LneEnt.StartPoint)
                If TarSeg > 0 Then
                    Dim Sgmnt As Double = LneEnt.Length / CInt(LneEnt.Length / TarSeg)
                    For LenNxt As Double = Sgmnt To LneEnt.Length Step Sgmnt
                        Points.Add(LneEnt.GetPointAtDist(LenNxt))
                    Next
                End If
                Points.Add(LneEnt.EndPoint)

            Case "DBPoint"
                Dim DbpEnt As cDb.DBPoint = ChkEnt
                Points.Add(DbpEnt.Position)

            Case "PolyFaceMesh"
                Dim PlyFms As cDb.PolyFaceMesh = ChkEnt
                For Each PlyObj As cDb.ObjectId In PlyFms
                    Dim EntTmp As cDb.Entity = PlyObj.GetObject(cDb.OpenMode.ForRead)
                    If TypeOf EntTmp Is cDb.PolyFaceMeshVertex Then
                        Dim VteEnt As cDb.PolyFaceMeshVertex = EntTmp
                        Points.Add(VteEnt.Position)
                    End If
                Next

            Case "Polyline"
                Dim PlyEnt As cDb.Polyline = ChkEnt
                'Deals Differently with Polyline case
                If TarSeg > -1 Then
                    For PlVrt As Integer = 0 To PlyEnt.NumberOfVertices - 1
                        Points.Add(PlyEnt.GetPoint3dAt(PlVrt))
                        If TarSeg > 0 Then
                            ' Each segment is measured from the curve distance at this vertex's
                            ' parameter to the next vertex, or to EndParam for the last vertex,
                            ' which is the closing segment when the polyline is closed.
                            Dim StaLen As Double = PlyEnt.GetDistanceAtParameter(SupExtInteger.ToDouble(PlVrt))
                            Dim EndLen As Double = 0
                            If PlVrt < PlyEnt.NumberOfVertices - 1 Then
                                EndLen = PlyEnt.GetDistanceAtParameter(PlVrt + 1)
                            Else
                                EndLen = PlyEnt.GetDistanceAtParameter(PlyEnt.EndParam)
                            End If
                            Dim SegLen As Double = EndLen - StaLen
                            ' On an open polyline the last vertex has a zero-length segment; 0
                            ' divided by CInt(0) is NaN, and the IncLen > 0 test rejects it, so no
                            ' extra points are added there.
                            Dim IncLen As Double = SegLen / CInt(SegLen / TarSeg)
                            If IncLen > 0 Then
                                For DstLen As Double = StaLen + IncLen To StaLen + SegLen Step IncLen
                                    Points.Add(PlyEnt.GetPointAtDist(DstLen))
                                Next
                            End If
                        End If
                    Next
                    ' For a closed polyline the first point is appended so the list ends where it
                    ' began.
                    If PlyEnt.Closed Then Points.Add(Points.Item(0))
                Else
                    Points = SupExtCurve.DeCurved(PlyEnt, 0.1)
                End If

            Case "Polyline2d"
                Dim PlyEnt As cDb.Polyline2d = ChkEnt
                ' A database-resident polyline is walked through its vertex ids, skipping erased
                ' ones; a polyline that is not in a database is enumerated directly as Vertex2d
                ' objects.
                If PlyEnt.ObjectId.IsResident Then
                    For Each PlyObj As cDb.ObjectId In PlyEnt
                        If Not PlyObj.IsErased Then
                            Dim EntTmp As cDb.Vertex2d = PlyObj.GetObject(cDb.OpenMode.ForRead)
                            Points.Add(EntTmp.Position)
                        End If
                    Next
                Else
                    For Each EntTmp As cDb.Vertex2d In PlyEnt
                        Points.Add(EntTmp.Position)
                    Next
                End If

            Case "Polyline3d"
                Dim PlyEnt As cDb.Polyline3d = ChkEnt
                For Each PlyObj As cDb.ObjectId In PlyEnt
                    Dim EntTmp As cDb.PolylineVertex3d = PlyObj.GetObject(cDb.OpenMode.ForRead)
                    ' Every vertex id is opened and its position copied; for a closed polyline the
                    ' first point is appended again afterwards.
                    Points.Add(New cGe.Point3d(EntTmp.Position.X, EntTmp.Position.Y, EntTmp.Position.Z))
                Next
                If PlyEnt.Closed Then Points.Add(Points.Item(0))

                ' With a spacing, the points are put into a SortedDictionary keyed by distance
                ' along the polyline. Intermediate points are then added per segment, and reading
                ' the dictionary back returns every point in order along the curve. A distance
                ' already present as a key is not added twice.
                If TarSeg > 0 Then
                    SupExtPoint3d.PurgeDups(Points, True)
                    Dim PlyDst As New SortedDictionary(Of Double, cGe.Point3d)
                    For Each ChkPnt As cGe.Point3d In Points
                        Dim PntDst As Double = PlyEnt.GetDistAtPoint(ChkPnt)
                        If Not PlyDst.ContainsKey(PntDst) Then
                            PlyDst.Add(PntDst, ChkPnt)
                        End If
                    Next

                    For PntCnt As Integer = 0 To Points.Count - 2
                        Dim StaPnt As cGe.Point3d = Points.Item(PntCnt + 0)
                        Dim EndPnt As cGe.Point3d = Points.Item(PntCnt + 1)
                        Dim StaDst As Double = PlyEnt.GetDistAtPoint(StaPnt)
                        ' The step is based on the straight distance between consecutive vertices.
                        ' Example: a segment 7 long with TarSeg 2 gives CInt(3.5) = 4 (banker's
                        ' rounding to even), so points are added every 1.75.
                        Dim SegLen As Double = StaPnt.DistanceTo(EndPnt)
                        Dim SegAdd As Double = SegLen / CInt(SegLen / TarSeg)
                        For DstCnt As Double = StaDst + SegAdd To StaDst + SegLen Step SegAdd
                            If Not PlyDst.ContainsKey(DstCnt) Then
                                PlyDst.Add(DstCnt, PlyEnt.GetPointAtDist(DstCnt))
                            End If
                        Next
                    Next

                    Points.Clear()
                    For Each KvpPnt As KeyValuePair(Of Double, cGe.Point3d) In PlyDst
                        Points.Add(KvpPnt.Value)
                    Next
                End If

            Case "RasterImage"
                Dim RasEnt As cDb.RasterImage = ChkEnt
                ' Corner points come from SupExtRasterRef.Corners; the first corner is appended to
                ' close the outline.
                Points = SupExtRasterRef.Corners(RasEnt)
                Points.Add(Points.Item(0))

            Case "Solid"
                Dim SolEnt As cDb.Solid = ChkEnt
                ' Corners are read in the order 0, 1, 3, 2 and then 0 again. Because of the Solid
                ' entity's vertex numbering, this order traces the boundary instead of crossing
                ' it.
                Points.Add(SolEnt.GetPointAt(0))
                Points.Add(SolEnt.GetPointAt(1))
                Points.Add(SolEnt.GetPointAt(3))
                Points.Add(SolEnt.GetPointAt(2))
                Points.Add(SolEnt.GetPointAt(0))

            Case "Spline"
                Dim CrvEnt As cDb.Spline = ChkEnt
                ' With TarSeg 0 only fit points are returned, and a spline without fit data gives
                ' an empty list. Any nonzero TarSeg samples the curve: a positive value is the
                ' spacing, and a negative one divides the length into 100 steps, with the end
                ' point added explicitly.
                If TarSeg = 0 Then
                    If CrvEnt.HasFitData Then
                        For FitCnt As Integer = 0 To CrvEnt.NumFitPoints - 1
                            Points.Add(CrvEnt.GetFitPointAt(FitCnt))
                        Next
                    End If
                ElseIf TarSeg Then
                    Dim EndPrm As Double = CrvEnt.GetDistanceAtParameter(CrvEnt.EndParam)
                    Dim Sgmnt As Double = EndPrm / 100
                    If TarSeg > 0 Then Sgmnt = TarSeg
                    Points.Add(CrvEnt.StartPoint)
                    For Dis As Double = 0 To EndPrm - Sgmnt Step Sgmnt
                        Dim ChkPnt As cGe.Point3d = CrvEnt.GetPointAtDist(Dis)
                        Dim NewPnt As New cGe.Point3d(ChkPnt.X, ChkPnt.Y, ChkPnt.Z)
                        Points.Add(NewPnt)
                    Next
                    Points.Add(CrvEnt.EndPoint)
                End If

                ' Closed splines get their first point repeated; the count check avoids indexing
                ' an empty list.
                If CrvEnt.Closed AndAlso Points.Count > 0 Then Points.Add(Points.Item(0))

            Case "DBText"
                Dim TxtEnt As cDb.DBText = ChkEnt
                Points.Add(TxtEnt.Position)

            Case Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf & "DS> Unsupported Object: " & ChkEnt.GetType.Name, True)

        End Select
    End Function

    ''' <summary>
    ''' Reads every public property of the entity's runtime type by reflection and keeps each name
    ''' with the text of its value. Properties whose getter throws, or that return Nothing (so
    ''' ToString fails), are skipped silently.
    ''' </summary>
    Public Function Properties(ChkEnt As cDb.Entity) As Dictionary(Of String, String)
        Dim RetDic As New SortedDictionary(Of String, String)
        Dim PrpTyp() As PropertyInfo = ChkEnt.GetType.GetProperties
        For Each Prp As PropertyInfo In PrpTyp
            Try
                RetDic.Add(Prp.Name, Prp.GetValue(ChkEnt, Nothing).ToString)
            Catch ex As Exception
            End Try
        Next

        'Convert SortedDictionary to Dictionary for sort
        Properties = New Dictionary(Of String, String)
        ' The result is filled in the sorted dictionary's key order, so entries are added
        ' alphabetically by property name.
        For Each Kvp As KeyValuePair(Of String, String) In RetDic
            Properties.Add(Kvp.Key, Kvp.Value)
        Next
    End Function

    ''' <summary>
    ''' Returns the runtime type's public properties minus any whose name appears exactly in ExcLst;
    ''' Nothing for ExcLst returns them all.
    ''' </summary>
    Public Function PropertyList(ChkEnt As cDb.Entity, Optional ExcLst As List(Of String) = Nothing) As List(Of PropertyInfo)
        'ExcLst: Excluded properties
        Dim PrpLst As New List(Of PropertyInfo)(ChkEnt.GetType.GetProperties)
        If ExcLst IsNot Nothing Then
            Dim PrpCnt As Integer = 0
            Dim ClpLst As New List(Of Integer)
            For Each PrpTem As PropertyInfo In PrpLst
                If ExcLst.Contains(PrpTem.Name) Then ClpLst.Add(PrpCnt)
                PrpCnt += 1
            Next
            ' Indexes are removed from highest to lowest, so earlier removals don't shift later
            ' ones. Example: removing 2 and 5 deletes 5 first, leaving index 2 still pointing at
            ' the right property.
            ClpLst.Reverse()
            For Each ClpCnt As Integer In ClpLst
                PrpLst.RemoveAt(ClpCnt)
            Next
        End If
        Return PrpLst
    End Function
#End Region

#Region "Properties"
    Public Function ColorShown(ChkEnt As cDb.Entity) As Integer
        'ACI color
        ColorShown = 256
        ' ACI 256 means ByLayer, so the layer colour is used. A layer set by true colour is mapped
        ' to the nearest ACI through LookUpAci. Any other entity value, including ByBlock (0), is
        ' returned unchanged.
        If ChkEnt.Color.ColorIndex = 256 Then
            Dim LyrTbl As cDb.LayerTableRecord = ChkEnt.LayerId.GetObject(cDb.OpenMode.ForRead)
            If LyrTbl.Color.ColorMethod = cEn.ColorMethod.ByAci Then
                ColorShown = LyrTbl.Color.ColorIndex
            Else
                ColorShown = cEn.EntityColor.LookUpAci(LyrTbl.Color.Red, LyrTbl.Color.Green, LyrTbl.Color.Blue)
            End If
        Else
            ColorShown = ChkEnt.ColorIndex
        End If
    End Function

    Public Function TrueColor(ChkEnt As cDb.Entity) As System.Drawing.Color
        ' Index 256 is ByLayer, so the layer's colour is taken. Alpha is applied when the
        ' entity's transparency is set by alpha, or, for ByLayer colour, when it takes the layer's.
        If ChkEnt.ColorIndex = 256 Then
            Dim LyrTbl As cDb.LayerTableRecord = ChkEnt.LayerId.GetObject(cDb.OpenMode.ForRead)
            TrueColor = LyrTbl.Color.ColorValue
            If ChkEnt.Transparency.IsByAlpha Then
                TrueColor = System.Drawing.Color.FromArgb(ChkEnt.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)
            ElseIf ChkEnt.Transparency.IsByLayer AndAlso LyrTbl.Transparency.IsByAlpha Then
                TrueColor = System.Drawing.Color.FromArgb(LyrTbl.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)
            End If
        Else
            TrueColor = ChkEnt.Color.ColorValue
            If ChkEnt.Transparency.IsByAlpha Then
                TrueColor = System.Drawing.Color.FromArgb(ChkEnt.Transparency.Alpha, TrueColor.R, TrueColor.G, TrueColor.B)
            End If
        End If

    End Function

    ''' <summary>
    ''' Hatches and lightweight polylines report their Elevation property. Any other entity reports
    ''' the Z of its extents centre when its extents have zero depth, meaning it lies flat in one Z
    ''' plane, and 0 otherwise.
    ''' </summary>
    Public Function GetElevation(PrcEnt As cDb.Entity) As Double
        GetElevation = 0
        If TypeOf PrcEnt Is cDb.Hatch Then
            Dim TmpHat As cDb.Hatch = PrcEnt
            GetElevation = TmpHat.Elevation
        ElseIf TypeOf PrcEnt Is cDb.Polyline Then
            Dim TmpPln As cDb.Polyline = PrcEnt
            GetElevation = TmpPln.Elevation
        ElseIf SupExtExtents3d.Depth(PrcEnt.GeometricExtents) = 0 Then
            GetElevation = SupExtExtents3d.Center(PrcEnt.GeometricExtents).Z
        End If
    End Function
    ''' <summary>
    ''' Mirrors GetElevation. Flat entities of other types are moved by the difference in Z;
    ''' example: a centre at Z 5 with NewElv 12 gives a displacement of (0, 0, 7). Entities with
    ''' depth are left unchanged.
    ''' </summary>
    Public Sub SetElevation(PrcEnt As cDb.Entity, NewElv As Double)
        If TypeOf PrcEnt Is cDb.Hatch Then
            Dim TmpHat As cDb.Hatch = PrcEnt
            TmpHat.Elevation = NewElv
        ElseIf TypeOf PrcEnt Is cDb.Polyline Then
            Dim TmpPln As cDb.Polyline = PrcEnt
            TmpPln.Elevation = NewElv
        ElseIf SupExtExtents3d.Depth(PrcEnt.GeometricExtents) = 0 Then
            Dim OrgElv As Double = SupExtExtents3d.Center(PrcEnt.GeometricExtents).Z
            Dim MovVec As New cGe.Vector3d(0, 0, NewElv - OrgElv)
            PrcEnt.TransformBy(cGe.Matrix3d.Displacement(MovVec))
        End If
    End Sub

    ''' <summary>
    ''' Returns Segment records: one for a Line, one per polyline span with the start vertex's
    ''' bulge, and an empty list for any other type.
    ''' </summary>
    Public Function Segments(ChkEnt As cDb.Entity) As List(Of Segment)
        Segments = New List(Of Segment)

        If TypeOf ChkEnt Is cDb.Line Then
            Dim LneEnt As cDb.Line = ChkEnt
            Dim TmpSeg As New Segment
            TmpSeg.BegPnt = LneEnt.StartPoint
            TmpSeg.EndPnt = LneEnt.EndPoint
            Segments.Add(TmpSeg)

        ElseIf TypeOf ChkEnt Is cDb.Polyline Then
            Dim PlnEnt As cDb.Polyline = ChkEnt
            ' A closed polyline gets an extra span from the last vertex back to vertex 0. Example:
            ' four vertices closed give 0-1, 1-2, 2-3 and 3-0; open, they give only the first
            ' three.
            Dim EndVtx As Integer = IIf(PlnEnt.Closed, PlnEnt.NumberOfVertices - 1, PlnEnt.NumberOfVertices - 2)
            For VtxCnt As Integer = 0 To EndVtx
                Dim StaVtx As Integer
                Dim EndCnt As Integer
                If VtxCnt < PlnEnt.NumberOfVertices - 1 Then
                    StaVtx = VtxCnt
                    EndCnt = VtxCnt + 1
                Else
                    StaVtx = PlnEnt.NumberOfVertices - 1
                    EndCnt = 0
                End If
                Dim TmpSeg As New Segment
                TmpSeg.BegPnt = PlnEnt.GetPoint3dAt(StaVtx)
                TmpSeg.EndPnt = PlnEnt.GetPoint3dAt(EndCnt)
                TmpSeg.BulFac = PlnEnt.GetBulgeAt(StaVtx)
                Segments.Add(TmpSeg)
            Next

        End If
    End Function

    ''' <summary>
    ''' Restricts an entity prompt to the listed annotation classes; the options object is changed
    ''' in place. Passing True as the second argument asks for an exact class match.
    ''' </summary>
    Public Sub AddAllowed(ByRef SelOpt As cEd.PromptEntityOptions)
        SelOpt.AddAllowedClass(GetType(cDb.Dimension), True)
        SelOpt.AddAllowedClass(GetType(cDb.Leader), True)
        SelOpt.AddAllowedClass(GetType(cDb.MLeader), True)
        SelOpt.AddAllowedClass(GetType(cDb.MText), True)
        SelOpt.AddAllowedClass(GetType(cDb.DBText), True)
    End Sub
    ''' <summary>
    ''' Returns True only for the annotation types that GetText and SetText handle, and False for
    ''' anything else.
    ''' </summary>
    Public Function HasText(AnnEnt As cDb.Entity) As Boolean
        'Check if annotative entity has text: active when selecting multiple annotative entities, to avoid error in case of selecting a LW Polyline
        HasText = False
        If TypeOf AnnEnt Is cDb.AttributeReference Then Return True
        If TypeOf AnnEnt Is cDb.Dimension Then Return True
        If TypeOf AnnEnt Is cDb.Leader Then Return True
        If TypeOf AnnEnt Is cDb.MText Then Return True
        If TypeOf AnnEnt Is cDb.DBText Then Return True
        If TypeOf AnnEnt Is cDb.FeatureControlFrame Then Return True
        If TypeOf AnnEnt Is cDb.MLeader Then Return True
    End Function
    ''' <summary>
    ''' IncCod chooses MText Contents, which keeps formatting and field codes, over Text, the plain
    ''' displayed string. IIf evaluates both arguments, so both properties are read either way.
    ''' Unhandled types return an empty string.
    ''' </summary>
    Public Function GetText(AnnEnt As cDb.Entity, Optional IncCod As Boolean = True) As String
        'IncCod: text includes field codes
        GetText = ""
        If TypeOf AnnEnt Is cDb.AttributeReference Then
            Dim AttRef As cDb.AttributeReference = AnnEnt
            If AttRef.IsMTextAttribute = True Then
                Dim TmpTxt As cDb.MText = AttRef.MTextAttribute
                GetText = IIf(IncCod, TmpTxt.Contents, TmpTxt.Text)
            Else
                GetText = AttRef.TextString
            End If
        ElseIf TypeOf AnnEnt Is cDb.Dimension Then
            Dim DimEnt As cDb.Dimension = AnnEnt
            ' DimensionText is the stored text property, not a measured value computed here.
            GetText = DimEnt.DimensionText
        Else
            If TypeOf AnnEnt Is cDb.Leader Then
                Dim LdrEnt As cDb.Leader = AnnEnt
                Dim AnnId As cDb.ObjectId = LdrEnt.Annotation
                ' A leader without attached annotation has an invalid id and leaves the result
                ' empty.
                If AnnId.IsValid Then
                    Dim TxtEnt As cDb.MText = LdrEnt.Annotation.GetObject(cDb.OpenMode.ForRead)
                    GetText = IIf(IncCod, TxtEnt.Contents, TxtEnt.Text)
                End If
            ElseIf TypeOf AnnEnt Is cDb.MText Then
                Dim MTxEnt As cDb.MText = AnnEnt
                GetText = IIf(IncCod, MTxEnt.Contents, MTxEnt.Text)
            ElseIf TypeOf AnnEnt Is cDb.DBText Then
                Dim DBtEnt As cDb.DBText = AnnEnt
                GetText = DBtEnt.TextString

            ElseIf TypeOf AnnEnt Is cDb.FeatureControlFrame Then
                Dim FcfEnt As cDb.FeatureControlFrame = AnnEnt
                GetText = FcfEnt.Text

            ElseIf TypeOf AnnEnt Is cDb.MLeader Then
                Dim MldEnt As cDb.MLeader = AnnEnt
                GetText = IIf(IncCod, MldEnt.MText.Contents, MldEnt.MText.Text)

            End If
        End If
    End Function
    ''' <summary>
    ''' Writes TxtStr into whichever text the annotation carries. The entity must already be open
    ''' for write, except a leader's annotation, which is opened here. Unhandled types are ignored
    ''' and the reference is never reassigned.
    ''' </summary>
    Public Sub SetText(ByRef AnnEnt As cDb.Entity, TxtStr As String)
        'If not annotive entity, returns the mother entity i.e. Leader into MText
        If TypeOf AnnEnt Is cDb.AttributeReference Then
            Dim AttRef As cDb.AttributeReference = AnnEnt
            If AttRef.IsMTextAttribute = True Then
                Dim TmpTxt As cDb.MText = AttRef.MTextAttribute
                TmpTxt.Contents = TxtStr
                ' The edited MText is assigned back and UpdateMTextAttribute is called so the
                ' attribute applies the new contents.
                AttRef.MTextAttribute = TmpTxt
                AttRef.UpdateMTextAttribute()
            Else
                AttRef.TextString = TxtStr
            End If
        ElseIf TypeOf AnnEnt Is cDb.Dimension Then
            Dim DimEnt As cDb.Dimension = AnnEnt
            DimEnt.DimensionText = TxtStr
        Else
            If TypeOf AnnEnt Is cDb.Leader Then
                Dim LdrEnt As cDb.Leader = AnnEnt
                ' An annotation, when there is one, is opened for write here within the current
                ' transaction.
                If LdrEnt.Annotation.IsValid Then
                    Dim TxtEnt As cDb.MText = LdrEnt.Annotation.GetObject(cDb.OpenMode.ForWrite)
                    TxtEnt.Contents = TxtStr
                End If
            ElseIf TypeOf AnnEnt Is cDb.MText Then
                Dim MTxEnt As cDb.MText = AnnEnt
                MTxEnt.Contents = TxtStr
            ElseIf TypeOf AnnEnt Is cDb.DBText Then
                Dim DBtEnt As cDb.DBText = AnnEnt
                DBtEnt.TextString = TxtStr
            ElseIf TypeOf AnnEnt Is cDb.FeatureControlFrame Then
                Dim FcfEnt As cDb.FeatureControlFrame = AnnEnt
                FcfEnt.Text = TxtStr
            ElseIf TypeOf AnnEnt Is cDb.MLeader Then
                Dim MldEnt As cDb.MLeader = AnnEnt
                Dim TmpMtx As cDb.MText = MldEnt.MText
                TmpMtx.Contents = TxtStr
                ' The MText is edited and then set back through the MLeader's MText property so
                ' the leader takes the new contents.
                MldEnt.MText = TmpMtx
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the editable control points for each supported type in a fixed order that SetPoints
    ''' reads back by index: Arc center/start/end, Circle center plus a rim point, DBText
    ''' position/alignment/a height point, RotatedDimension two extension-line points and the text
    ''' position. Other dimension classes and ellipses give an empty list without a message.
    ''' </summary>
    Public Function GetPoints(ChkEnt As cDb.Entity) As List(Of cGe.Point3d)
        GetPoints = New List(Of cGe.Point3d)
        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim ArcEnt As cDb.Arc = ChkEnt
                GetPoints.Add(ArcEnt.Center)
                GetPoints.Add(ArcEnt.StartPoint)
                GetPoints.Add(ArcEnt.EndPoint)
            Case "BlockReference"
                Dim BlkRef As cDb.BlockReference = ChkEnt
                GetPoints.Add(BlkRef.Position)
            Case "Circle"
                Dim CirEnt As cDb.Circle = ChkEnt
                GetPoints.Add(CirEnt.Center)
                ' The rim point lies one radius from the centre at 45 through SupGenMath.PntPolar;
                ' SetPoints turns its distance from the centre back into the radius.
                GetPoints.Add(SupGenMath.PntPolar(CirEnt.Center, 45, CirEnt.Radius, Double.MinValue))
            Case "Ellipse"
                'Ellipse not covered as Not supported by the xyz scale function
            Case "Face"
                Dim FcEnt As cDb.Face = ChkEnt
                For FcVrt As Integer = 0 To 3
                    GetPoints.Add(FcEnt.GetVertexAt(FcVrt))
                Next
            Case "Mline"
                Dim MliEnt As cDb.Mline = ChkEnt
                For MliVrt As Integer = 0 To MliEnt.NumberOfVertices - 1
                    GetPoints.Add(MliEnt.VertexAt(MliVrt))
                Next
            Case "MText"
                Dim MTxEnt As cDb.MText = ChkEnt
                GetPoints.Add(MTxEnt.Location)
            Case "Line"
                Dim LneEnt As cDb.Line = ChkEnt
                GetPoints.Add(LneEnt.StartPoint)
                GetPoints.Add(LneEnt.EndPoint)
            Case "PdfReference"
                Dim PdfEnt As cDb.PdfReference = ChkEnt
                GetPoints.Add(PdfEnt.Position)
            Case "DBPoint"
                Dim DbpEnt As cDb.DBPoint = ChkEnt
                GetPoints.Add(DbpEnt.Position)
            Case "PolyFaceMesh"
                Dim PlyFms As cDb.PolyFaceMesh = ChkEnt
                For Each PlyObj As cDb.ObjectId In PlyFms
                    Dim EntTmp As cDb.DBObject = PlyObj.GetObject(cDb.OpenMode.ForRead)
                    If TypeOf EntTmp Is cDb.PolyFaceMeshVertex Then
                        Dim VteEnt As cDb.PolyFaceMeshVertex = EntTmp
                        GetPoints.Add(VteEnt.Position)
                    End If
                Next
            Case "Polyline"
                Dim PlyEnt As cDb.Polyline = ChkEnt
                For PlVrt As Integer = 0 To PlyEnt.NumberOfVertices - 1
                    GetPoints.Add(PlyEnt.GetPoint3dAt(PlVrt))
                Next
            Case "Polyline2d"
                Dim PlyEnt As cDb.Polyline2d = ChkEnt
                For Each PlyObj As cDb.ObjectId In PlyEnt
                    If Not PlyObj.IsErased Then
                        Dim EntTmp As cDb.Vertex2d = PlyObj.GetObject(cDb.OpenMode.ForRead)
                        GetPoints.Add(EntTmp.Position)
                    End If
                Next
            Case "Polyline3d"
                Dim PlyEnt As cDb.Polyline3d = ChkEnt
                For Each PlyObj As cDb.ObjectId In PlyEnt
                    If Not PlyObj.IsErased Then
                        Dim EntTmp As cDb.PolylineVertex3d = PlyObj.GetObject(cDb.OpenMode.ForRead)
                        GetPoints.Add(EntTmp.Position)
                    End If
                Next
            Case "RasterImage"
                Dim RasEnt As cDb.RasterImage = ChkEnt
                GetPoints = SupExtRasterRef.Corners(RasEnt)
            Case "Solid"
                Dim SolEnt As cDb.Solid = ChkEnt
                For SolPnt As Integer = 0 To 3
                    GetPoints.Add(SolEnt.GetPointAt(SolPnt))
                Next
            Case "Spline"
                Dim SplEnt As cDb.Spline = ChkEnt
                For FtpCnt As Integer = 0 To SplEnt.NumFitPoints - 1
                    GetPoints.Add(SplEnt.GetFitPointAt(FtpCnt))
                Next
            Case "DBText"
                Dim TxtEnt As cDb.DBText = ChkEnt
                GetPoints.Add(TxtEnt.Position)
                GetPoints.Add(TxtEnt.AlignmentPoint)
                ' The third point sits one text height from the position at angle 0, so scaling
                ' the points scales the height that SetPoints recovers.
                GetPoints.Add(SupGenMath.PntPolar(GetPoints.Item(0), 0, TxtEnt.Height, Double.MinValue))
            Case Else
                If ChkEnt.GetType.Name.EndsWith("Dimension") Then
                    If TypeOf ChkEnt Is cDb.RotatedDimension Then
                        Dim RotDim As cDb.RotatedDimension = ChkEnt
                        GetPoints.Add(RotDim.XLine1Point)
                        GetPoints.Add(RotDim.XLine2Point)
                        GetPoints.Add(RotDim.TextPosition)
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf & "DS> Unsupported Object: " & ChkEnt.GetType.Name, True)
                End If

        End Select
    End Function

    ''' <summary>
    ''' Applies a list laid out as GetPoints returns it and returns True when the type was handled.
    ''' The list must hold at least as many points as the type reads, and the entity must be open
    ''' for write. AvgScl scales things that have no point of their own: block scale, MText and PDF
    ''' size, and polyline width.
    ''' </summary>
    Public Function SetPoints(ChkEnt As cDb.Entity, PntLst As List(Of cGe.Point3d), Optional AvgScl As Double = 1) As Boolean
        SetPoints = False

        Select Case ChkEnt.GetType.Name
            Case "Arc"
                Dim ArcEnt As cDb.Arc = ChkEnt
                ArcEnt.Center = PntLst(0)
                ArcEnt.StartPoint = PntLst(1)
                ArcEnt.EndPoint = PntLst(2)
                ' The radius is the mean of the centre-to-start and centre-to-end distances.
                ' Example: distances 4 and 6 give radius 5.
                ArcEnt.Radius = (SupGenMath.Distance(PntLst(0), PntLst(1), False) + SupGenMath.Distance(PntLst(0), PntLst(2), False)) / 2
                SetPoints = True

            Case "BlockReference"
                Dim BkrEnt As cDb.BlockReference = ChkEnt
                ' The block is moved in X and Y only, with Z unchanged, and then scaled uniformly
                ' about its new position.
                Dim MovVec As New cGe.Vector3d(PntLst(0).X - BkrEnt.Position.X, PntLst(0).Y - BkrEnt.Position.Y, 0)
                BkrEnt.TransformBy(cGe.Matrix3d.Displacement(MovVec))
                BkrEnt.TransformBy(cGe.Matrix3d.Scaling(AvgScl, PntLst(0)))
                SetPoints = True

            Case "Circle"
                Dim CrcEnt As cDb.Circle = ChkEnt
                CrcEnt.Center = PntLst(0)
                CrcEnt.Radius = SupGenMath.Distance(CrcEnt.Center, PntLst(1), False)
                SetPoints = True

            Case "Ellipse"
            Case "Face"
                Dim FceEnt As cDb.Face = ChkEnt
                For FcePnt As Integer = 0 To 3
                    FceEnt.SetVertexAt(FcePnt, PntLst(FcePnt))
                Next
                SetPoints = True

            Case "Mline"
                Dim MliEnt As cDb.Mline = ChkEnt
                For MliVrt As Integer = 0 To MliEnt.NumberOfVertices - 1
                    MliEnt.MoveVertexAt(MliVrt, PntLst(MliVrt))
                Next
                SetPoints = True

            Case "MText"
                'MText does not support incomplete scale
                Dim MTxEnt As cDb.MText = ChkEnt
                ' The text is scaled about its current location first and then moved, so the scale
                ' does not shift where it lands.
                MTxEnt.TransformBy(cGe.Matrix3d.Scaling(AvgScl, MTxEnt.Location))
                MTxEnt.Location = PntLst(0)
                SetPoints = True

            Case "Line"
                Dim LneEnt As cDb.Line = ChkEnt
                LneEnt.StartPoint = PntLst(0)
                LneEnt.EndPoint = PntLst(1)
                SetPoints = True

            Case "PdfReference"
                Dim PdfEnt As cDb.PdfReference = ChkEnt
                'PdfReference does not support incomplete scale
                PdfEnt.TransformBy(cGe.Matrix3d.Scaling(AvgScl, PdfEnt.Position))
                PdfEnt.Position = PntLst(0)
                SetPoints = True

            Case "DBPoint"
                Dim DbpEnt As cDb.DBPoint = ChkEnt
                DbpEnt.Position = PntLst(0)
                SetPoints = True

            Case "PolyFaceMesh"
                Dim PlyFms As cDb.PolyFaceMesh = ChkEnt
                Dim PlyPcn As Integer = 0
                For Each PlyObj As cDb.ObjectId In PlyFms
                    Dim EntTmp As cDb.DBObject = PlyObj.GetObject(cDb.OpenMode.ForWrite)
                    If TypeOf EntTmp Is cDb.PolyFaceMeshVertex Then
                        Dim VteEnt As cDb.PolyFaceMeshVertex = EntTmp
                        VteEnt.Position = PntLst(PlyPcn)
                        PlyPcn += 1
                    End If
                Next
                SetPoints = True

            Case "Polyline"
                Dim PlyEnt As cDb.Polyline = ChkEnt
                For PlVrt As Integer = 0 To PntLst.Count - 1
                    PlyEnt.SetPointAt(PlVrt, New cGe.Point2d(PntLst(PlVrt).X, PntLst(PlVrt).Y))
                Next
                ' Only X and Y are written per vertex; the whole polyline's elevation comes from
                ' the first point's Z. A constant width is scaled only when it is set.
                PlyEnt.Elevation = PntLst(0).Z
                If PlyEnt.ConstantWidth > 0 Then PlyEnt.ConstantWidth *= AvgScl
                SetPoints = True

            Case "Polyline2d"
                Dim PlyEnt As cDb.Polyline2d = ChkEnt
                Dim PlyPcn As Integer = 0
                For Each PlyObj As cDb.ObjectId In PlyEnt
                    If Not PlyObj.IsErased Then
                        Dim EntTmp As cDb.Vertex2d = PlyObj.GetObject(cDb.OpenMode.ForWrite)
                        Using EntTmp
                            EntTmp.Position = PntLst(PlyPcn)
                        End Using
                    End If
                    ' The index advances for erased vertices too, so the list is read by vertex id
                    ' position.
                    PlyPcn += 1
                Next
                PlyEnt.ConstantWidth *= AvgScl
                SetPoints = True

            Case "Polyline3d"
                Dim PlyEnt As cDb.Polyline3d = ChkEnt
                Dim PlyPcn As Integer = 0
                For Each PlyObj As cDb.ObjectId In PlyEnt
                    If Not PlyObj.IsErased Then
                        Dim EntTmp As cDb.PolylineVertex3d = PlyObj.GetObject(cDb.OpenMode.ForWrite)
                        Using EntTmp
                            EntTmp.Position = PntLst(PlyPcn)
                        End Using
                    End If
                    PlyPcn += 1
                Next
                SetPoints = True

            Case "RasterImage"
                Dim RasEnt As cDb.RasterImage = ChkEnt
                ' The width corner is index 3 and the height corner index 1, both measured from
                ' index 0. Rotation is taken from the direction of index 0 to index 3 through
                ' SupGenMath.AngleMath.
                RasEnt.Rotation = SupGenMath.AngleMath(PntLst(0), PntLst(3))
                Dim RasW As Double = SupGenMath.Distance(PntLst(0), PntLst(3), False)
                Dim RasH As Double = SupGenMath.Distance(PntLst(0), PntLst(1), False)
                Dim BasePnt As cGe.Point3d = PntLst(0)
                Dim WidVec As cGe.Vector3d
                Dim HgtVec As cGe.Vector3d
                If RasEnt.Rotation = 0 Then
                    WidVec = New cGe.Vector3d(RasW, 0, 0)
                    HgtVec = New cGe.Vector3d(0, RasH, 0)
                Else
                    ' The width and height vectors are (W, 0) and (0, H) rotated by the image
                    ' rotation. Example: at 90° the width vector becomes (0, W) and the height
                    ' vector (−H, 0).
                    Dim Xa As Double = Math.Cos(RasEnt.Rotation) * RasW - Math.Sin(RasEnt.Rotation) * 0
                    Dim Ya As Double = Math.Sin(RasEnt.Rotation) * RasW + Math.Cos(RasEnt.Rotation) * 0
                    WidVec = New cGe.Vector3d(Xa, Ya, 0)
                    Xa = Math.Cos(RasEnt.Rotation) * 0 - Math.Sin(RasEnt.Rotation) * RasH
                    Ya = Math.Sin(RasEnt.Rotation) * 0 + Math.Cos(RasEnt.Rotation) * RasH
                    HgtVec = New cGe.Vector3d(Xa, Ya, 0)
                End If
                ' Setting the orientation places the image at the base point with those axis
                ' vectors, which fixes both its size and its rotation.
                RasEnt.Orientation = New cGe.CoordinateSystem3d(BasePnt, WidVec, HgtVec)
                SetPoints = True

            Case "Solid"
                Dim SolEnt As cDb.Solid = ChkEnt
                For SolPnt As Integer = 0 To 3
                    SolEnt.SetPointAt(SolPnt, PntLst(SolPnt))
                Next
                SetPoints = True

            Case "Spline"
                Dim SplEnt As cDb.Spline = ChkEnt
                For FtpCnt As Integer = 0 To SplEnt.NumFitPoints - 1
                    SplEnt.SetFitPointAt(FtpCnt, PntLst(FtpCnt))
                Next
                SetPoints = True

            Case "DBText"
                Dim TxtEnt As cDb.DBText = ChkEnt
                TxtEnt.Position = PntLst(0)
                TxtEnt.AlignmentPoint = PntLst(1)
                ' The height is recovered as the distance from the position to the third point
                ' that GetPoints placed.
                TxtEnt.Height = SupGenMath.Distance(PntLst(0), PntLst(2), False)
                SetPoints = True

            Case Else
                If ChkEnt.GetType.Name.EndsWith("Dimension") Then
                    If TypeOf ChkEnt Is cDb.RotatedDimension Then
                        Dim RotDim As cDb.RotatedDimension = ChkEnt
                        RotDim.XLine1Point = PntLst(0)
                        RotDim.XLine2Point = PntLst(1)
                        RotDim.TextPosition = PntLst(2)
                        SetPoints = True
                    End If
                End If

        End Select
    End Function

    ''' <summary>
    ''' A zero displacement is an identity transform. Applying it to an entity open for write marks
    ''' it as changed, which gets it redrawn.
    ''' </summary>
    Public Sub Update(ChkEnt As cDb.Entity)
        'How to refresh graphically a single entity
        Dim MovVec As New cGe.Vector3d(0, 0, 0)
        ChkEnt.TransformBy(cGe.Matrix3d.Displacement(MovVec))
    End Sub


#End Region

#Region "Xdata"
    Public Sub XdataDelete(ByRef PrcEnt As cDb.Entity, AppNam As String)
        'AppNam : Xdata to be deleted
        'PrcEnt should be a clone of the original object not freezed
        If PrcEnt.IsWriteEnabled = False Then PrcEnt.UpgradeOpen()
        ' Setting XData to a buffer that holds only the application name (code 1001) removes that
        ' application's data from the entity and leaves other applications' data in place.
        PrcEnt.XData = New cDb.ResultBuffer(New cDb.TypedValue(1001, AppNam))
    End Sub
    ''' <summary>
    ''' Returns True and fills two parallel arrays, type codes and values, when the entity carries
    ''' the named application. Element 0 is the 1001 application-name entry. When the application is
    ''' absent the arrays are left untouched and False is returned.
    ''' </summary>
    Public Function XdataGet(PrcEnt As cDb.Entity, AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean
        'Returns false in case there are no values
        'Returns datatype array code data value array for specified entity XDATA
        If XdataNames(PrcEnt).Contains(AppNam) Then
            Dim XdaVal As Array = PrcEnt.GetXDataForApplication(AppNam).AsArray
            If XdaVal.Length > 0 Then
                Dim XdaCnt As Integer = 0
                Dim XdaTyp(XdaVal.Length - 1) As Int16
                Dim XdaDat(XdaVal.Length - 1) As Object

                For Each XdaTmp As cDb.TypedValue In XdaVal
                    XdaTyp(XdaCnt) = XdaTmp.TypeCode
                    XdaDat(XdaCnt) = XdaTmp.Value
                    XdaCnt += 1
                Next
                RetTyp = XdaTyp
                RetDat = XdaDat
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Collects every value with type code 1001 from the entity's XData; these are the registered
    ''' application names, in the order they appear. An entity without XData gives an empty list.
    ''' </summary>
    Public Function XdataNames(ByRef PrcEnt As cDb.Entity) As List(Of String)
        XdataNames = New List(Of String)
        If PrcEnt.XData IsNot Nothing Then
            For Each XdaTmp As cDb.TypedValue In PrcEnt.XData
                If XdaTmp.TypeCode = 1001 Then XdataNames.Add(XdaTmp.Value.ToString)
            Next
        End If
    End Function
    ''' <summary>
    ''' AddTyp and AddDat are parallel arrays of equal length, and AddDat(0) must be the application
    ''' name registered in the RegAppTable. The name is registered if missing, so it needs the
    ''' database's top transaction and an entity open for write. Any exception returns False.
    ''' </summary>
    Public Function XdataSet(ByRef PrcEnt As cDb.Entity, AddTyp As Array, AddDat As Array) As Boolean
        'Sets XData Array (ReDim XData if array already exists)

        Dim RetVal As Boolean = False
        Dim ActTrn As cDb.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        Try
            'get the RegApps table, check if the type is there.
            Dim ActTbl As cDb.RegAppTable = ActTrn.GetObject(SupExtDatabase.ActDbs.RegAppTableId, cDb.OpenMode.ForWrite)
            ' An XData application name must exist in the RegAppTable before data under it can be
            ' attached, so a missing name is added as a new record.
            If ActTbl.Has(AddDat(0)) = False Then
                Dim ActApp As New cDb.RegAppTableRecord
                ActApp.Name = AddDat(0)
                ActTbl.Add(ActApp)
                ActTrn.AddNewlyCreatedDBObject(ActApp, True)
            End If

            'Now add the XData Array
            Dim ActBuf As New cDb.ResultBuffer
            Dim ActCnt As Integer
            For ActCnt = 0 To UBound(AddTyp)
                ActBuf.Add(New cDb.TypedValue(AddTyp(ActCnt), AddDat(ActCnt)))
            Next
            ' The buffer is attached as the entity's XData and replaces the data stored under that
            ' application.
            PrcEnt.XData = ActBuf
            RetVal = True

        Catch ex As Exception
            RetVal = False
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Rebuilds the key/value pairs stored by SetExtended. Keys are compared without regard to
    ''' case, and when a key appears twice the first value is kept.
    ''' </summary>
    Public Function GetExtended(PrcEnt As cDb.Entity, Optional AppNam As String = "DSMW_XDATA") As Dictionary(Of String, String)
        'Get data extendend stored in specific xdata name (default DSMW_XDATA)
        GetExtended = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim TypOut As Short() = Nothing
        Dim RetVal As Object() = Nothing
        If XdataGet(PrcEnt, AppNam, TypOut, RetVal) Then
            For RecCnt As Integer = LBound(RetVal) To UBound(RetVal)
                Dim RecTmp As String = RetVal(RecCnt)
                ' Each string is split at its first "¦". The application-name element has none
                ' (IndexOf gives −1) and a string that starts with "¦" gives 0, so RecPos > 0
                ' skips both.
                Dim RecPos As Integer = RecTmp.IndexOf("¦")
                If RecPos > 0 Then
                    Dim RecKey As String = RecTmp.Substring(0, RecPos)
                    Dim RecVal As String = RecTmp.Substring(RecPos + 1)
                    If GetExtended.ContainsKey(RecKey) = False Then GetExtended.Add(RecKey, RecVal)
                End If
            Next
        End If
    End Function
    ''' <summary>
    ''' Stores a dictionary as XData strings under AppNam. An empty dictionary writes nothing and
    ''' returns False; otherwise the result of XdataSet is returned.
    ''' </summary>
    Public Function SetExtended(ByRef PrcEnt As cDb.Entity, SetDic As Dictionary(Of String, String), Optional AppNam As String = "DSMW_XDATA") As Boolean
        SetExtended = False
        If SetDic.Count > 0 Then
            Dim SetCnt As Integer = 1
            ' VB array bounds are upper indexes, so Count + 1 slots hold the application name at 0
            ' followed by one string per entry. Example: {A: 1, B: 2} gives types 1001, 1000, 1000
            ' and data AppNam, "A¦1", "B¦2".
            Dim SetTyp(SetDic.Count) As Integer
            Dim SetDat(SetDic.Count) As Object
            SetTyp(0) = 1001
            SetDat(0) = AppNam
            For Each SetTmp As KeyValuePair(Of String, String) In SetDic
                SetTyp(SetCnt) = 1000
                SetDat(SetCnt) = SetTmp.Key & "¦" & SetTmp.Value
                SetCnt += 1
            Next

            SetExtended = XdataSet(PrcEnt, SetTyp, SetDat)
        End If
    End Function

    ''' <summary>
    ''' Returns the data buffer of the Xrecord stored under DicKey in the entity's extension
    ''' dictionary, or Nothing when there is no dictionary or no such key.
    ''' </summary>
    Public Function XRecordGet(ByRef PrcEnt As cDb.Entity, DicKey As String) As cDb.ResultBuffer
        XRecordGet = Nothing
        Dim ExtDic As cDb.ObjectId = PrcEnt.ExtensionDictionary
        If ExtDic.IsValid Then
            Dim ActDic As cDb.DBDictionary = ExtDic.GetObject(cDb.OpenMode.ForRead)
            If ActDic.Contains(DicKey) Then
                Dim ActObj As cDb.ObjectId = ActDic(DicKey)
                Dim ActRec As cDb.Xrecord = ActObj.GetObject(cDb.OpenMode.ForRead)
                Return ActRec.Data
            End If
        End If
    End Function
    ''' <summary>
    ''' Stores ResBuf in a new Xrecord under DicKey, creating the extension dictionary first if
    ''' needed, which requires the entity open for write and an active top transaction. If the key
    ''' already exists its record is left unchanged and True is still returned. A key rejected by
    ''' SupExtStrings.IsValid returns False.
    ''' </summary>
    Public Function XRecordSet(ByRef PrcEnt As cDb.Entity, DicKey As String, ResBuf As cDb.ResultBuffer) As Boolean
        XRecordSet = False
        If SupExtStrings.IsValid(DicKey) Then
            Dim ExtDic As cDb.ObjectId = PrcEnt.ExtensionDictionary
            If ExtDic.IsNull Then
                PrcEnt.CreateExtensionDictionary()
                ExtDic = PrcEnt.ExtensionDictionary
            End If
            Dim ActDic As cDb.DBDictionary = ExtDic.GetObject(cDb.OpenMode.ForWrite)
            If Not ActDic.Contains(DicKey) Then
                Dim ActRec As New cDb.Xrecord
                ActRec.Data = ResBuf
                ActDic.SetAt(DicKey, ActRec)
                PrcEnt.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(ActRec, True)
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' The first entity's extents seed the result and later ones are merged in, so the
    ''' default-constructed extents never take part in the union. An empty list returns that default
    ''' Extents3d.
    ''' </summary>
    Public Function Extents(ChkLst As List(Of cDb.Entity)) As cDb.Extents3d
        Dim OveExt As New cDb.Extents3d
        Dim HasExt As Boolean = False
        For Each ChkEnt As cDb.Entity In ChkLst
            If HasExt Then
                OveExt.AddExtents(ChkEnt.GeometricExtents)
            Else
                OveExt = ChkEnt.GeometricExtents
                HasExt = True
            End If
        Next
        Return OveExt
    End Function

#End Region

End Module
