' Reads and edits single drawing entities in the active document, each identified by its numeric
' handle as a Long. Every handle-based routine follows the same pattern: open a transaction on the
' active database, turn the handle into an ObjectId, open the entity, act on it, then commit or
' let the transaction be disposed. Routines that only read, or whose edits must not persist, skip
' the commit, so disposing the transaction discards anything they touched. Entities created here
' are handed back as handle values, so callers keep working in handles throughout. The
' bounding-box and point-list routines also have overloads that take an already open database,
' transaction and ObjectId, so they can run inside a caller's transaction.
Option Explicit On
Imports System.Math

Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports IntelliCAD.ApplicationServices

Partial Public Module GenOther

    ''' <summary> sets the elevation of a polyline </summary>
    Public Sub PolySetElevX(ByVal ObjHnd As Long, ByVal SetElv As Double)
        ' The handle must refer to a lightweight Polyline; any other entity type fails when the
        ' opened object is assigned to PlnObj. The new elevation is kept only because the
        ' transaction is committed.
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            ' Passing False asks GetObjectId not to create an id when the handle is not in the
            ' database.
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim PlnObj As Teigha.DatabaseServices.Polyline = TrnAct.GetObject(ChkOid, OpenMode.ForWrite)
            PlnObj.Elevation = SetElv
            TrnAct.Commit()
        End Using
    End Sub

    Public Function PolyUpdateX(ByVal ObjHnd As Long, ByVal UpdDat As DsPolylineX) As Boolean
        PolyUpdateX = False
        ' Fewer than two points returns False without opening anything. HorBul, WidBeg and WidEnd
        ' are read with the same index as VtxPts, so each needs at least VtxPts.Length entries.
        If Not UpdDat.VtxPts.Length > 1 Then Exit Function
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim PlyEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForWrite)
            If TypeOf PlyEnt Is Teigha.DatabaseServices.Polyline Then
                Dim PlnObj As Teigha.DatabaseServices.Polyline = PlyEnt
                ' Matches the vertex count before overwriting. With 5 existing and 3 new points,
                ' VtxDif is 2 and vertex 0 is removed twice. With 2 existing and 4 new, two
                ' placeholder vertices are inserted at index 0. The next loop overwrites every
                ' position, so the placeholders' values do not matter.
                Dim VtxDif As Integer = PlnObj.NumberOfVertices - UpdDat.VtxPts.Length
                For I01 As Integer = 0 To Abs(VtxDif) - 1
                    If VtxDif > 0 Then PlnObj.RemoveVertexAt(0)
                    If VtxDif < 0 Then PlnObj.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
                Next I01
                For I01 As Integer = 0 To UpdDat.VtxPts.Length - 1
                    PlnObj.SetPointAt(I01, New Point2d(UpdDat.VtxPts(I01).X, UpdDat.VtxPts(I01).Y))
                    PlnObj.SetBulgeAt(I01, UpdDat.HorBul(I01))
                    PlnObj.SetStartWidthAt(I01, UpdDat.WidBeg(I01))
                    PlnObj.SetEndWidthAt(I01, UpdDat.WidEnd(I01))
                Next I01
                ' A lightweight polyline has one elevation for the whole shape, so only the first
                ' point's Z is used and the other Z values are dropped.
                PlnObj.Elevation = UpdDat.VtxPts(0).Z
                PlnObj.Closed = UpdDat.Closed
                PolyUpdateX = True
            ElseIf TypeOf PlyEnt Is Teigha.DatabaseServices.Polyline2d Then
                ' Old-style 2D polylines are rebuilt: every live vertex is erased, then one new
                ' vertex per point is appended. Bulges and widths from UpdDat are not applied on
                ' this path, and the full Z of each point goes into the vertex position.
                Using PlnObj As Teigha.DatabaseServices.Polyline2d = PlyEnt
                    For Each ObjVid As ObjectId In PlnObj
                        If Not ObjVid.IsErased Then
                            Using VtxEnt As Teigha.DatabaseServices.Vertex2d = TrnAct.GetObject(ObjVid, OpenMode.ForWrite)
                                VtxEnt.Erase()
                            End Using
                        End If
                    Next ObjVid
                    For Each PtsTmp As PointXYZ In UpdDat.VtxPts
                        ' Each new vertex takes the polyline's colour. AppendVertex has to run
                        ' before AddNewlyCreatedDBObject so the vertex is owned by the polyline
                        ' when the transaction registers it.
                        Using PlnVtx As New Teigha.DatabaseServices.Vertex2d
                            PlnVtx.Position = New Point3d(PtsTmp.X, PtsTmp.Y, PtsTmp.Z)
                            PlnVtx.Color = PlnObj.Color
                            PlnObj.AppendVertex(PlnVtx)
                            TrnAct.AddNewlyCreatedDBObject(PlnVtx, True)
                        End Using
                    Next PtsTmp
                    PlnObj.Closed = UpdDat.Closed
                End Using
                PolyUpdateX = True
            ElseIf TypeOf PlyEnt Is Teigha.DatabaseServices.Polyline3d Then
                ' Handled the same way as the 2D case, except it uses 3D polyline vertices.
                Using PlnObj As Teigha.DatabaseServices.Polyline3d = PlyEnt
                    For Each ObjVid As ObjectId In PlnObj
                        If Not ObjVid.IsErased Then
                            Using VtxEnt As Teigha.DatabaseServices.PolylineVertex3d = TrnAct.GetObject(ObjVid, OpenMode.ForWrite)
                                VtxEnt.Erase()
                            End Using
                        End If
                    Next ObjVid
                    For Each PtsTmp As PointXYZ In UpdDat.VtxPts
                        Using PlnVtx As New Teigha.DatabaseServices.PolylineVertex3d
                            PlnVtx.Position = New Point3d(PtsTmp.X, PtsTmp.Y, PtsTmp.Z)
                            PlnVtx.Color = PlnObj.Color
                            PlnObj.AppendVertex(PlnVtx)
                            TrnAct.AddNewlyCreatedDBObject(PlnVtx, True)
                        End Using
                    Next PtsTmp
                    PlnObj.Closed = UpdDat.Closed
                End Using
                PolyUpdateX = True
            End If
            ' The commit also runs when the entity is none of the three polyline types; nothing
            ' was changed in that case and the function returns False.
            TrnAct.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Returns False when the extents are not valid, and in that case MinPnt and MaxPnt keep
    ''' whatever the caller passed in. The transaction is only read from, so it is never committed.
    ''' </summary>
    Public Function ObjBoundingBoxX(ByVal ObjHnd As Long, ByRef MinPnt As PointXYZ, ByRef MaxPnt As PointXYZ) As Boolean
        ObjBoundingBoxX = False
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
            Dim BndBox As DsExtents = ObjBoundingBoxX(DatBas, TrnAct, ChkOid)
            If BndBox.IsValid Then
                MinPnt = BndBox.MinPnt
                MaxPnt = BndBox.MaxPnt
                ObjBoundingBoxX = True
            End If
        End Using
    End Function

    ''' <summary>
    ''' Opens the entity even when its layer is locked, but not if it is erased. GeometricExtents
    ''' throws for entities that have no extents; that Teigha exception is caught and a default
    ''' DsExtents is returned, and the handle form checks IsValid before copying any points.
    ''' </summary>
    Public Function ObjBoundingBoxX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal ChkOid As ObjectId) As DsExtents
        Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead, False, True)
        Dim MinPnt As PointXYZ
        Dim MaxPnt As PointXYZ
        Try
            MinPnt.X = ChkEnt.GeometricExtents.MinPoint.X
            MinPnt.Y = ChkEnt.GeometricExtents.MinPoint.Y
            MinPnt.Z = ChkEnt.GeometricExtents.MinPoint.Z
            MaxPnt.X = ChkEnt.GeometricExtents.MaxPoint.X
            MaxPnt.Y = ChkEnt.GeometricExtents.MaxPoint.Y
            MaxPnt.Z = ChkEnt.GeometricExtents.MaxPoint.Z
            Return New DsExtents(MinPnt, MaxPnt)
        Catch Enx As Teigha.Runtime.Exception
            Return New DsExtents
        End Try
    End Function

    ''' <summary>
    ''' Returns the clone's handle value, or -1 when nothing was cloned. Viewports are refused with
    ''' a message, and the early exit leaves the transaction uncommitted.
    ''' </summary>
    Public Function ObjCloneX(ByVal ObjHnd As Long, ByVal LyoNam As String) As Long
        ObjCloneX = -1
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
            If TypeOf ChkEnt Is Teigha.DatabaseServices.Viewport Then
                EchoString(ActEdt(), "DS> Unable to clone viewport object !!!", True)
                Exit Function
            End If
            Dim ClnIds As New ObjectIdCollection
            Using IdsMap As New IdMapping
                ClnIds.Add(ChkEnt.ObjectId)
                ' Deep-clones the entity into the same block that owns the original. IdsMap links
                ' the original's id to the clone's id, and the later steps look the clone up
                ' through that map.
                DatBas.DeepCloneObjects(ClnIds, ChkEnt.BlockId, IdsMap, False)
                ' When a layout name is given, the clone is moved from the original's owner block
                ' into that layout's block by AssumeOwnershipOf. Otherwise it stays beside the
                ' original.
                If IsValid(LyoNam) Then
                    Using LayMgr As LayoutManager = LayoutManager.Current
                        Dim LayOid As ObjectId = LayMgr.GetLayoutId(LyoNam)
                        Dim CurLay As Layout = TrnAct.GetObject(LayOid, OpenMode.ForRead)
                        Dim BlkRec As BlockTableRecord = TrnAct.GetObject(CurLay.BlockTableRecordId, OpenMode.ForWrite)
                        ClnIds = New ObjectIdCollection
                        ClnIds.Add(IdsMap(ChkEnt.ObjectId).Value)
                        BlkRec.AssumeOwnershipOf(ClnIds)
                    End Using
                End If
                Dim ClnOid As ObjectId = IdsMap(ChkEnt.ObjectId).Value
                Dim Entx As Entity = TrnAct.GetObject(ClnOid, OpenMode.ForRead)
                ObjCloneX = Entx.Handle.Value
            End Using
            TrnAct.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Returns False if the entity's layer is locked or if any exception occurs, such as an unknown
    ''' handle. The exception is swallowed, and the commit still runs because nothing was changed.
    ''' </summary>
    Public Function ObjDeleteX(ByVal ObjHnd As Long) As Boolean
        ObjDeleteX = False
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Try
                Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
                Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
                If LayerLockedX(ChkEnt.Layer) Then Exit Try
                ' The entity was opened ForRead for the lock check, so it has to be upgraded
                ' before Erase is allowed.
                ChkEnt.UpgradeOpen()
                ChkEnt.Erase()
                ObjDeleteX = True
            Catch ex As System.Exception
            End Try
            TrnAct.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Finds where OfsPnt projects onto a curve. DisRes receives the length along the curve to the
    ''' closest point, and OfsRes receives the distance from that point to OfsPnt, with the sign
    ''' showing which side of the curve OfsPnt lies on. Returns False only when a Teigha exception
    ''' is caught.
    ''' </summary>
    Public Function ObjDistOffsetX(ByVal ObjHnd As Long, ByVal OfsPnt As PointXYZ, ByRef DisRes As Double, ByRef OfsRes As Double) As Boolean
        ObjDistOffsetX = False
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Try
                Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
                Dim EntCrv As Curve = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
                Dim PrjPnt As Teigha.Geometry.Point3d
                Dim ParVal As Double
                ' A 3D polyline is first projected onto the XY plane along Z, so the station and
                ' offset are measured in plan. EntCrv is replaced by a clone of the projection
                ' because the projected curve is disposed when its Using block ends.
                If TypeOf EntCrv Is Polyline3d Then
                    Using Pl3 As Polyline3d = EntCrv
                        Dim PlnNrm As Vector3d = New Vector3d(0, 0, 1)
                        Dim PlnPnt As Point3d = New Point3d(0, 0, 0)
                        Using PlnNew As New Plane(PlnPnt, PlnNrm)
                            Using PrjCrv As Curve = EntCrv.GetProjectedCurve(PlnNew, PlnNrm)
                                EntCrv = PrjCrv.Clone
                            End Using
                        End Using
                    End Using
                End If
                PrjPnt = EntCrv.GetClosestPointTo(XYZ2P3D(OfsPnt), False)
                ParVal = EntCrv.GetParameterAtPoint(PrjPnt)
                DisRes = EntCrv.GetDistanceAtParameter(ParVal)
                OfsRes = DistanceX(P3D2XYZ(PrjPnt), OfsPnt, False)
                ' The side is judged against a second point on the curve 0.1 parameter units away.
                ' For ParVal 2.5 the reference point is at 2.4, behind the foot point. For ParVal
                ' 0.05 there is no room behind it, so the point at 0.15 ahead is used and the sign
                ' test is reversed, which keeps the same sign convention in both cases.
                If ParVal > 0.1 Then
                    Dim PrvVal As Double = ParVal - 0.1
                    Dim PrvPnt As Point3d = EntCrv.GetPointAtParameter(PrvVal)
                    If PntWhichSideX(OfsPnt, P3D2XYZ(PrjPnt), P3D2XYZ(PrvPnt)) > 0 Then OfsRes = -OfsRes
                Else
                    Dim NxtVal As Double = ParVal + 0.1
                    Dim NxtPnt As Point3d = EntCrv.GetPointAtParameter(NxtVal)
                    If PntWhichSideX(OfsPnt, P3D2XYZ(PrjPnt), P3D2XYZ(NxtPnt)) < 0 Then OfsRes = -OfsRes
                End If
                EntCrv.Dispose()
                ObjDistOffsetX = True
            Catch Enx As Teigha.Runtime.Exception
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Re-evaluates the field stored in the entity's extension dictionary under ACAD_FIELD and then
    ''' TEXT, and commits so the new value is saved. An entity that reports fields but has no TEXT
    ''' entry makes GetAt throw.
    ''' </summary>
    Public Sub ObjFieldUpdateX(ByVal ObjHnd As Long)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
            If ChkEnt.HasFields Then
                Dim ExtDic As DBDictionary = TrnAct.GetObject(ChkEnt.ExtensionDictionary, OpenMode.ForRead)
                Dim FldDic As DBDictionary = TrnAct.GetObject(ExtDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                Dim FldObj As Field = TrnAct.GetObject(FldDic.GetAt("TEXT"), OpenMode.ForWrite)
                FldObj.Evaluate()
            End If
            TrnAct.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Highlighting only changes the display and leaves the database alone, so the transaction is
    ''' disposed without a commit.
    ''' </summary>
    Public Sub ObjHighlightX(ByVal ObjHnd As Long, ByVal ShoLit As Boolean)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
            If ShoLit Then ChkEnt.Highlight()
            If Not ShoLit Then ChkEnt.Unhighlight()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the full length of the curve, measured as the distance at its end parameter. With
    ''' Use3D False, Lines and 3D polylines are measured after flattening to Z = 0; every other
    ''' curve type is measured as it is.
    ''' </summary>
    Public Function ObjLengthX(ByVal ObjHnd As Long, Optional Use3D As Boolean = True) As Double
        ObjLengthX = -1
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            ' The entity is opened ForWrite, even on a locked layer, because the Line branch edits
            ' its end points directly. The transaction is never committed, so those edits are
            ' discarded when it is disposed.
            Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForWrite, False, True)
            If Not Use3D Then
                If TypeOf ChkEnt Is Line Then
                    Using LinEnt As Line = ChkEnt
                        LinEnt.StartPoint = New Point3d(LinEnt.StartPoint.X, LinEnt.StartPoint.Y, 0)
                        LinEnt.EndPoint = New Point3d(LinEnt.EndPoint.X, LinEnt.EndPoint.Y, 0)
                        ChkEnt = LinEnt.Clone
                    End Using
                ElseIf TypeOf ChkEnt Is Polyline3d Then
                    Using PlnEnt As Polyline3d = ChkEnt
                        ' Builds a temporary lightweight polyline from the X and Y of each 3D
                        ' vertex, with zero bulge and width. Its length is therefore the plan
                        ' length of the straight segments between the vertices.
                        Using PlnEn2 As New Polyline()
                            For Each ObjVid As ObjectId In PlnEnt
                                Dim VtxEnt As PolylineVertex3d = TrnAct.GetObject(ObjVid, OpenMode.ForRead)
                                PlnEn2.AddVertexAt(PlnEn2.NumberOfVertices, New Point2d(VtxEnt.Position.X, VtxEnt.Position.Y), 0.0, 0.0, 0.0)
                            Next ObjVid
                            ChkEnt = PlnEn2.Clone
                        End Using
                    End Using
                End If
            End If
            Dim EntCrv As Curve = ChkEnt
            ObjLengthX = EntCrv.GetDistanceAtParameter(EntCrv.EndParam)
        End Using
    End Function

    Public Function ObjMoveX(ByVal ObjHnd As Long, ByVal OfsVec As PointXYZ) As Boolean
        ObjMoveX = False
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Try
                Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
                ' Opens the entity even if it is erased or on a locked layer, and shifts it by
                ' OfsVec with a displacement matrix. Any exception is echoed to the command line,
                ' the function returns False, and the commit still runs.
                Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForWrite, True, True)
                Dim MovVec As New Vector3d(OfsVec.X, OfsVec.Y, OfsVec.Z)
                ChkEnt.TransformBy(Matrix3d.Displacement(MovVec))
                ObjMoveX = True
            Catch ex As System.Exception
                EchoString(ActEdt(), "Exception: " & ex.ToString, True)
            End Try
            TrnAct.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Returns the handles of the offset curves that were created, or an empty list. One call can
    ''' produce several curves, and each one is appended to the block that owns the original. When
    ''' DelOrg is set, the original is erased only if its layer is unlocked.
    ''' </summary>
    Public Function ObjOffsetX(ByVal ObjHnd As Long, ByVal OfsDis As Double, ByVal DelOrg As Boolean) As List(Of Long)
        ObjOffsetX = New List(Of Long)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
            Try
                Dim EntCol As DBObjectCollection
                EntCol = DirectCast(ChkEnt, Curve).GetOffsetCurves(OfsDis)
                If EntCol.Count > 0 Then
                    Dim BlkRec As BlockTableRecord = Nothing
                    BlkRec = TrnAct.GetObject(ChkEnt.BlockId, OpenMode.ForWrite)
                    For Each CNew As DBObject In EntCol
                        BlkRec.AppendEntity(CNew)
                        TrnAct.AddNewlyCreatedDBObject(CNew, True)
                        ObjOffsetX.Add(CNew.Handle.Value)
                    Next CNew
                End If
                If DelOrg Then
                    If Not LayerLockedX(ChkEnt.Layer) Then
                        ChkEnt.UpgradeOpen()
                        ChkEnt.Erase()
                        ChkEnt.Dispose()
                    End If
                End If
            Catch Enx As Teigha.Runtime.Exception
            End Try
            TrnAct.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Returns one point per requested distance, in the same order, with each distance measured
    ''' along the curve from its start. Nothing is changed, so there is no commit.
    ''' </summary>
    Public Function ObjPointsAtDistX(ByVal ObjHnd As Long, ByVal DisLst As List(Of Double)) As List(Of PointXYZ)
        ObjPointsAtDistX = New List(Of PointXYZ)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim EntCrv As Curve = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
            For Each AtLen As Double In DisLst
                ObjPointsAtDistX.Add(P3D2XYZ(EntCrv.GetPointAtDist(AtLen)))
            Next AtLen
        End Using
    End Function

    ''' <summary>
    ''' Comma-separated DXF entity type names. The linear and nodal lists below are each subsets of
    ''' this one; CIRCLE appears in both of them, while IMAGE appears in neither.
    ''' </summary>
    Public Function ObjPointsStr() As String
        Return "3DFACE,ARC,CIRCLE,ELLIPSE,IMAGE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT,POLYLINE,SOLID,SPLINE,TEXT"
    End Function

    Public Function ObjPointsLinear() As String
        Return "3DFACE,ARC,CIRCLE,ELLIPSE,LINE,LWPOLYLINE,MLINE,POLYLINE,SOLID,SPLINE"
    End Function

    Public Function ObjPointsNodal() As String
        Return "CIRCLE,INSERT,MTEXT,POINT,TEXT"
    End Function

    ''' <summary>
    ''' Delegates to the overload that takes the open database, transaction and ObjectId, passing
    ''' TarSeg through unchanged, then converts each Point3d to a PointXYZ.
    ''' </summary>
    Public Function ObjPointsGetX(ByVal ObjHnd As Long, Optional ByVal TarSeg As Double = 0) As List(Of PointXYZ)
        ObjPointsGetX = New List(Of PointXYZ)
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim EntPts As Point3dCollection = ObjPointsGetX(DatBas, TrnAct, ChkOid, TarSeg)
            ' PointXYZ is a value type, because its fields are assigned without a New elsewhere in
            ' this module. Each Add therefore stores a copy, which is why NewPtx can be reused on
            ' every pass without overwriting earlier entries.
            Dim NewPtx As New PointXYZ
            For Each EntPnt As Point3d In EntPts
                NewPtx.X = EntPnt.X
                NewPtx.Y = EntPnt.Y
                NewPtx.Z = EntPnt.Z
                ObjPointsGetX.Add(NewPtx)
            Next EntPnt
        End Using
    End Function

End Module
