' Wraps everyday entity operations on the active drawing behind functions keyed by a Long handle:
' bounding box, clone, delete, move, offset, length, station and offset measurement, field
' refresh, highlighting and point extraction. Each handle-based function resolves the handle to an
' ObjectId and works inside its own transaction, so callers deal only in handles, PointXYZ values,
' Longs and Booleans. ObjBoundingBoxX and ObjPointsGetX also have overloads that take a Database,
' Transaction and ObjectId; these run inside a transaction the caller already holds and leave
' committing to it. ObjBoundingBoxX, ObjDistOffsetX, ObjHighlightX, ObjLengthX, ObjPointsAtDistX
' and ObjPointsGetX never call Commit, so anything they alter is rolled back when their
' transaction is disposed.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Geometry
Imports Teigha.Colors

Partial Public Module GenOther

    ''' <summary>
    ''' Returns True and fills MinPnt and MaxPnt when the entity's extents can be computed.
    ''' Otherwise it returns False and leaves both ByRef points as the caller passed them.
    ''' </summary>
    Public Function ObjBoundingBoxX(ByVal ObjHnd As Long, ByRef MinPnt As PointXYZ, ByRef MaxPnt As PointXYZ) As Boolean
        ObjBoundingBoxX = False
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
            Dim BndBox As DsExtents = ObjBoundingBoxX(DatBas, TrnAct, ChkOid)
            ' The inner overload reports failure by returning a default-constructed DsExtents
            ' instead of throwing, so IsValid alone decides whether the points are copied out.
            If BndBox.IsValid Then
                MinPnt = BndBox.MinPnt
                MaxPnt = BndBox.MaxPnt
                ObjBoundingBoxX = True
            End If
        End Using
    End Function

    ''' <summary>
    ''' Runs inside the caller's transaction. Passing True as the last GetObject argument lets
    ''' entities on locked layers be read. An entity without computable extents makes
    ''' GeometricExtents throw a Teigha exception, which is caught and turned into a default
    ''' DsExtents.
    ''' </summary>
    Public Function ObjBoundingBoxX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal ChkOid As ObjectId) As DsExtents
        Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead, False, True)
        Dim MinPnt As PointXYZ
        Dim MaxPnt As PointXYZ
        Try
            ' The coordinates are copied one by one because DsExtents is built from PointXYZ
            ' values, not Teigha points.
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
    ''' Deep-clones the entity and returns the clone's handle as a Long. The clone can optionally be
    ''' moved into a named layout. Viewports return -1. Exceptions are not caught here.
    ''' </summary>
    Public Function ObjCloneX(ByVal ObjHnd As Long, ByVal LyoNam As String) As Long
        ObjCloneX = -1
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
            Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
            ' Viewports are refused before any cloning. The function exits with -1, and the
            ' transaction is disposed without a commit.
            If TypeOf ChkEnt Is Teigha.DatabaseServices.Viewport Then
                EchoString(ActEdt(), "DS> Unable to clone viewport object !!!", True)
                Exit Function
            End If
            Dim ClnIds As New ObjectIdCollection
            Using IdsMap As New IdMapping
                ClnIds.Add(ChkEnt.ObjectId)
                ' Passing the original's BlockId as owner places the copy in the same space as the
                ' source. IdsMap records the pairing from source ObjectId to clone ObjectId, which
                ' the code below relies on.
                DatBas.DeepCloneObjects(ClnIds, ChkEnt.BlockId, IdsMap, False)
                ' When SupExtStrings.IsValid accepts LyoNam, the clone is handed to that layout's
                ' block table record through AssumeOwnershipOf. This moves it out of the
                ' original's space instead of copying it again.
                If SupExtStrings.IsValid(LyoNam) Then
                    Using LayMgr As LayoutManager = LayoutManager.Current
                        Dim LayOid As ObjectId = LayMgr.GetLayoutId(LyoNam)
                        Dim CurLay As Layout = TrnAct.GetObject(LayOid, OpenMode.ForRead)
                        Dim BlkRec As BlockTableRecord = TrnAct.GetObject(CurLay.BlockTableRecordId, OpenMode.ForWrite)
                        ClnIds = New ObjectIdCollection
                        ClnIds.Add(IdsMap(ChkEnt.ObjectId).Value)
                        BlkRec.AssumeOwnershipOf(ClnIds)
                    End Using
                End If
                ' The clone is looked up through IdsMap again, so this works whether or not the
                ' clone was moved to another layout.
                Dim ClnOid As ObjectId = IdsMap(ChkEnt.ObjectId).Value
                Dim Entx As Entity = TrnAct.GetObject(ClnOid, OpenMode.ForRead)
                ObjCloneX = Entx.Handle.Value
            End Using
            ' Commit is what keeps the clone. If the transaction were disposed without it, both
            ' the copy and any move would be discarded.
            TrnAct.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Erases the entity unless its layer is locked. Returns True only once Erase has run. Any
    ''' exception, such as an unknown handle or an object that is not an Entity, is swallowed and
    ''' gives False.
    ''' </summary>
    Public Function ObjDeleteX(ByVal ObjHnd As Long) As Boolean
        ObjDeleteX = False
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Try
                Dim ChkOid As ObjectId = DatBas.GetObjectId(False, New Teigha.DatabaseServices.Handle(ObjHnd), 0)
                Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
                ' Exit Try skips the erase and leaves the result False. Commit still runs below,
                ' but nothing has changed.
                If LayerLockedX(ChkEnt.Layer) Then Exit Try
                ' The entity was opened ForRead. UpgradeOpen switches it to the write mode that
                ' Erase requires.
                ChkEnt.UpgradeOpen()
                ChkEnt.Erase()
                ObjDeleteX = True
            Catch ex As System.Exception
            End Try
            TrnAct.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Measures OfsPnt against a curve. DisRes is the length along the curve to the nearest point,
    ''' and OfsRes is the distance to that point, carrying a side sign. Only Teigha exceptions are
    ''' caught and give False; the ByRef values may already be partly set by then.
    ''' </summary>
    Public Function ObjDistOffsetX(ByVal ObjHnd As Long,
                                   ByVal OfsPnt As PointXYZ,
                                   ByRef DisRes As Double,
                                   ByRef OfsRes As Double) As Boolean

        Dim ResBln As Boolean = False
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction()

            Try

                Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)

                Dim ObjCrv As Teigha.DatabaseServices.Curve = TrnAct.GetObject(ObjOid, OpenMode.ForRead)

                ' A 3D polyline is projected onto the XY plane along the Z axis, so station and
                ' offset are measured in plan. The projected curve is cloned because the Using
                ' block disposes the projection itself.
                If TypeOf ObjCrv Is Teigha.DatabaseServices.Polyline3d Then

                    Using ObjP3d As Teigha.DatabaseServices.Polyline3d = ObjCrv

                        Dim ObjVcd As New Teigha.Geometry.Vector3d(0, 0, 1)
                        Dim ObjO3d As New Teigha.Geometry.Point3d(0, 0, 0)
                        Using ObjPln As New Teigha.Geometry.Plane(ObjO3d, ObjVcd)
                            Using PjcCrv As Teigha.DatabaseServices.Curve = ObjCrv.GetProjectedCurve(ObjPln, ObjVcd)
                                ObjCrv = CType(PjcCrv.Clone, Teigha.DatabaseServices.Curve)
                            End Using
                        End Using

                    End Using

                End If

                ' With extend False the nearest point stays on the curve. A point beyond an end is
                ' therefore measured to that endpoint.
                Dim PntNst = ObjCrv.GetClosestPointTo(XYZ2P3D(OfsPnt), False)
                Dim ParPnt = ObjCrv.GetParameterAtPoint(PntNst)
                ' Example: for a line from (0,0) to (10,0) and OfsPnt (4,3), the nearest point is
                ' (4,0). DisRes is 4 and OfsRes is 3 before the sign is applied.
                DisRes = ObjCrv.GetDistanceAtParameter(ParPnt)
                OfsRes = DistanceX(P3D2XYZ(PntNst), OfsPnt, False)
                ' The side test needs a second point on the curve to give a direction, taken 0.1
                ' parameter units behind the nearest point. Near the start there is no room
                ' behind, so a point 0.1 ahead is used instead. Because that reverses the
                ' reference direction, the sign test is inverted too.
                If ParPnt > 0.1 Then
                    Dim Ref1 = ObjCrv.GetPointAtParameter(ParPnt - 0.1)
                    Dim IntPnt = PntWhichSideX(OfsPnt, P3D2XYZ(PntNst), P3D2XYZ(Ref1))
                    If IntPnt > 0 Then OfsRes = -OfsRes
                Else
                    Dim Ref1 = ObjCrv.GetPointAtParameter(ParPnt + 0.1)
                    Dim IntPnt = PntWhichSideX(OfsPnt, P3D2XYZ(PntNst), P3D2XYZ(Ref1))
                    If IntPnt < 0 Then OfsRes = -OfsRes
                End If

                ObjCrv.Dispose()

                ResBln = True

            Catch ex As Teigha.Runtime.Exception
            End Try

        End Using

        Return ResBln

    End Function

    ''' <summary>
    ''' Re-evaluates the field attached to an entity and commits, so the refreshed value is stored.
    ''' The field is read from the "TEXT" entry of the "ACAD_FIELD" dictionary inside the entity's
    ''' extension dictionary.
    ''' </summary>
    Public Sub ObjFieldUpdateX(ByVal ObjHnd As Long)

        Dim ObjOid As ObjectId
        Dim ObjEnT As Teigha.DatabaseServices.Entity
        Dim ExtDic As Teigha.DatabaseServices.DBDictionary
        Dim FldDic As Teigha.DatabaseServices.DBDictionary
        Dim FldUdt As Teigha.DatabaseServices.Field

        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction()

            ObjOid = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            ObjEnT = TrnAct.GetObject(ObjOid, OpenMode.ForRead)

            ' HasFields gates the dictionary lookup. An entity without fields reaches Commit with
            ' nothing changed.
            If ObjEnT.HasFields = True Then
                ExtDic = TrnAct.GetObject(ObjEnT.ExtensionDictionary, OpenMode.ForRead)
                FldDic = TrnAct.GetObject(ExtDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                ' The field is opened ForWrite because Evaluate rewrites its stored value, and the
                ' Commit below keeps that value.
                FldUdt = TrnAct.GetObject(FldDic.GetAt("TEXT"), OpenMode.ForWrite)
                FldUdt.Evaluate()
            End If

            TrnAct.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Turns on-screen highlighting on or off. The transaction only serves to open the entity and
    ''' is never committed.
    ''' </summary>
    Public Sub ObjHighlightX(ByVal ObjHnd As Long, ByVal ShoLit As Boolean)

        Dim ObjOid As ObjectId
        Dim ObjEnt As Teigha.DatabaseServices.Entity

        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction()

            ObjOid = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            ObjEnt = TrnAct.GetObject(ObjOid, OpenMode.ForRead)

            If ShoLit = True Then
                ObjEnt.Highlight()
            Else
                ObjEnt.Unhighlight()
            End If

        End Using

    End Sub


    ''' <summary>
    ''' Returns the full curve length, measured as the distance at EndParam. With Use3D False, Lines
    ''' and 3D polylines are measured in plan, and every other curve is measured as it is. An entity
    ''' that is not a Curve fails at the cast below.
    ''' </summary>
    Public Function ObjLengthX(ByVal ObjHnd As Long, Optional ByVal Use3D As Boolean = True) As Double

        Dim ResDbl = -1.0
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            ' The entity is opened ForWrite because the Line branch edits its endpoints. The
            ' transaction is never committed, so that edit is rolled back when it is disposed.
            Dim ObjEnT As Teigha.DatabaseServices.Entity = TrnAct.GetObject(ObjOid, OpenMode.ForWrite, False, True)

            If Use3D = False Then

                If TypeOf ObjEnT Is Teigha.DatabaseServices.Line Then

                    Dim ObjLin As Teigha.DatabaseServices.Line = ObjEnT
                    ' Example: a line from (0,0,0) to (3,4,12) is 13 long in 3D. With both Z
                    ' values set to 0 it becomes (0,0,0) to (3,4,0), which measures 5.
                    ObjLin.StartPoint = New Point3d(ObjLin.StartPoint.X, ObjLin.StartPoint.Y, 0)
                    ObjLin.EndPoint = New Point3d(ObjLin.EndPoint.X, ObjLin.EndPoint.Y, 0)
                    ' The clone is a copy that is not in the database. Its null ObjectId triggers
                    ' the Dispose call after measuring.
                    ObjEnT = CType(ObjLin.Clone, Teigha.DatabaseServices.Entity)

                ElseIf TypeOf ObjEnT Is Teigha.DatabaseServices.Polyline3d Then

                    Dim ObjP3d As Teigha.DatabaseServices.Polyline3d = ObjEnT
                    ' Builds an in-memory lightweight polyline from each vertex's X and Y. Bulge
                    ' and widths are zero, so every segment is straight. Copying Closed makes the
                    ' closing segment count toward the length.
                    Dim ObjPly As New Teigha.DatabaseServices.Polyline
                    For Each ObjVid As ObjectId In ObjP3d
                        Dim ObjV3d As Teigha.DatabaseServices.PolylineVertex3d = TrnAct.GetObject(ObjVid, OpenMode.ForRead)
                        ObjPly.AddVertexAt(ObjPly.NumberOfVertices, New Point2d(ObjV3d.Position.X, ObjV3d.Position.Y), 0, 0, 0)
                    Next
                    ObjPly.Closed = ObjP3d.Closed
                    ObjP3d.Dispose()
                    ObjEnT = CType(ObjPly.Clone, Teigha.DatabaseServices.Entity)

                End If

            End If

            Dim ObjCrv As Teigha.DatabaseServices.Curve = CType(ObjEnT, Teigha.DatabaseServices.Curve)
            ' The distance at EndParam is the length from start to end, which is the whole curve.
            ResDbl = ObjCrv.GetDistanceAtParameter(ObjCrv.EndParam)
            ' Only the in-memory copies have a null ObjectId. Entities that live in the database
            ' are left for the transaction to release.
            If ObjEnT.ObjectId.IsNull Then ObjEnT.Dispose()

        End Using

        Return ResDbl

    End Function

    ''' <summary>
    ''' Moves the entity by OfsVec, treated as a displacement vector. Passing True as the last
    ''' GetObject argument means entities on locked layers are moved too. Exceptions are echoed to
    ''' the command line and return False.
    ''' </summary>
    Public Function ObjMoveX(ByVal ObjHnd As Long, ByVal OfsVec As PointXYZ) As Boolean

        Dim ResBln As Boolean = False
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction()

            Try

                Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
                Dim ObjEnT As Teigha.DatabaseServices.Entity = TrnAct.GetObject(ObjOid, OpenMode.ForWrite, False, True)

                Dim OfsVcr = New Teigha.Geometry.Vector3d(OfsVec.X, OfsVec.Y, OfsVec.Z)
                ObjEnT.TransformBy(Teigha.Geometry.Matrix3d.Displacement(OfsVcr))
                ResBln = True

            Catch ex As System.Exception
                EchoString(ActEdt, "Exception: " & ex.ToString, True)
            End Try

            TrnAct.Commit()

        End Using

        Return ResBln

    End Function

    ''' <summary>
    ''' Offsets a curve by OfsDis, adds every resulting curve to the original's owner block, and
    ''' returns their handles. Only Teigha exceptions are caught. Commit runs afterwards, so curves
    ''' appended before a failure are kept and their handles stay in the list.
    ''' </summary>
    Public Function ObjOffsetX(ByVal ObjHnd As Long,
                               ByVal OfsDis As Double,
                               ByVal DelOrg As Boolean) As List(Of Long)

        Dim OstHdl As New List(Of Long)

        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ObjEnT As Teigha.DatabaseServices.Entity = TrnAct.GetObject(ObjOid, OpenMode.ForWrite, False, True)

            Try

                Dim ObjCrv As Teigha.DatabaseServices.Curve = ObjEnT

                ' GetOffsetCurves can yield several curves or none. An empty collection adds
                ' nothing and leaves the list empty.
                Dim OstOcl As DBObjectCollection = ObjCrv.GetOffsetCurves(OfsDis)
                If OstOcl.Count > 0 Then

                    Dim ObjBtr As Teigha.DatabaseServices.BlockTableRecord = Nothing
                    ObjBtr = TrnAct.GetObject(ObjEnT.BlockId, OpenMode.ForWrite)

                    For Each OstObj As Teigha.DatabaseServices.DBObject In OstOcl
                        ' The entity receives its handle when it is appended to the block, which
                        ' is why the handle is read only after AppendEntity.
                        ObjBtr.AppendEntity(CType(OstObj, Teigha.DatabaseServices.Entity))
                        TrnAct.AddNewlyCreatedDBObject(OstObj, True)
                        OstHdl.Add(OstObj.Handle.Value)
                    Next

                End If

                ' The original was opened with locked layers allowed, so the locked-layer check
                ' has to be made explicitly before erasing.
                If DelOrg = True Then
                    If LayerLockedX(ObjEnT.Layer) = False Then
                        ObjEnT.Erase()
                        ObjEnT.Dispose()
                    End If
                End If

            Catch ex As Teigha.Runtime.Exception
            End Try

            TrnAct.Commit()

        End Using

        Return OstHdl

    End Function

    ''' <summary>
    ''' Returns the point at each distance from the curve's start, in the order the distances appear
    ''' in DisLst.
    ''' </summary>
    Public Function ObjPointsAtDistX(ByVal ObjHnd As Long, ByVal DisLst As List(Of Double)) As List(Of PointXYZ)

        Dim PntLst As New List(Of PointXYZ)
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ObjCrv As Teigha.DatabaseServices.Curve = TrnAct.GetObject(ObjOid, OpenMode.ForRead)

            For Each SegNbr As Double In DisLst
                PntLst.Add(P3D2XYZ(ObjCrv.GetPointAtDist(SegNbr)))
            Next

        End Using

        Return PntLst

    End Function

    ''' <summary>
    ''' Comma-separated DXF type names. Each maps to a case in ObjPointsGetX: 3DFACE to Face, IMAGE
    ''' to RasterImage, INSERT to BlockReference, LWPOLYLINE to Polyline, POINT to DBPoint, POLYLINE
    ''' to Polyline2d or Polyline3d, and TEXT to DBText.
    ''' </summary>
    Public Function ObjPointsStr() As String
        Return "3DFACE,ARC,CIRCLE,ELLIPSE,IMAGE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT,POLYLINE,SOLID,SPLINE,TEXT"
    End Function

    ''' <summary>
    ''' The ObjPointsStr list without IMAGE, INSERT, MTEXT, POINT and TEXT.
    ''' </summary>
    Public Function ObjPointsLinear() As String
        Return "3DFACE,ARC,CIRCLE,ELLIPSE,LINE,LWPOLYLINE,MLINE,POLYLINE,SOLID,SPLINE"
    End Function

    ''' <summary>
    ''' INSERT, MTEXT, POINT and TEXT always give one point in ObjPointsGetX. CIRCLE gives one
    ''' point, its center, only when TarSeg is negative.
    ''' </summary>
    Public Function ObjPointsNodal() As String
        Return "CIRCLE,INSERT,MTEXT,POINT,TEXT"
    End Function

    ''' <summary>
    ''' Resolves the handle, passes TarSeg through unchanged, and converts each returned Point3d to
    ''' a PointXYZ.
    ''' </summary>
    Public Function ObjPointsGetX(ByVal ObjHnd As Long, Optional ByVal TarSeg As Double = 0) As List(Of PointXYZ)

        Dim PntLst As New List(Of PointXYZ)
        Dim DatBas As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ObjPts = ObjPointsGetX(DatBas, TrnAct, ObjOid, TarSeg)
            Dim TmpPnt As New PointXYZ
            For Each VerPnt As Teigha.Geometry.Point3d In ObjPts
                TmpPnt.X = VerPnt.X
                TmpPnt.Y = VerPnt.Y
                TmpPnt.Z = VerPnt.Z
                PntLst.Add(TmpPnt)
            Next

        End Using

        Return PntLst

    End Function

    ''' <summary>
    ''' TarSeg selects the sampling mode: below zero returns a reference point (a center, or a
    ''' spline's fit points), zero uses automatic spacing, and above zero uses that spacing. The
    ''' Select matches the exact runtime type name, so any type not listed returns an empty
    ''' collection.
    ''' </summary>
    Public Function ObjPointsGetX(ByVal DatBas As Database,
                                  ByVal TrnAct As Teigha.DatabaseServices.Transaction,
                                  ByVal ObjOid As ObjectId,
                                  Optional ByVal TarSeg As Double = 0) As Point3dCollection

        Dim ResPts As New Point3dCollection
        Dim ObjEnT As Teigha.DatabaseServices.Entity = TrnAct.GetObject(ObjOid, OpenMode.ForRead, False, True)

        Select Case ObjEnT.GetType.Name

            Case "Arc"

                Dim ObjArc As Teigha.DatabaseServices.Arc = ObjEnT
                If TarSeg < 0 Then
                    ResPts.Add(ObjArc.Center)
                Else
                    Dim ArcLen = ObjArc.GetDistanceAtParameter(ObjArc.EndParam)
                    ' TmpSeg works out to ArcLen × 0.0025 / Radius. For a half circle of radius 10
                    ' (length 31.416), that is about 0.00785. With the angle in radians,
                    ' 2R·acos((R−s)/R) is the arc length whose chord lies s away from the arc.
                    Dim TmpSeg = ArcLen * 0.05 / ObjArc.Radius * 0.05
                    Dim NewSeg = ObjArc.Radius * 2 * ArcCosine((ObjArc.Radius - TmpSeg) / ObjArc.Radius)
                    If TarSeg > 0 Then NewSeg = TarSeg
                    ResPts.Add(ObjArc.StartPoint)
                    ' StartPoint is added before the loop and EndPoint after it, so both ends
                    ' appear even when ArcLen is not a multiple of the step.
                    For Seg As Double = NewSeg To ArcLen Step NewSeg
                        ResPts.Add(ObjArc.GetPointAtDist(Seg))
                    Next
                    ResPts.Add(ObjArc.EndPoint)
                End If

            Case "BlockReference"

                Dim BlkRef As Teigha.DatabaseServices.BlockReference = ObjEnT
                ResPts.Add(BlkRef.Position)

            Case "Circle"

                Dim ObjCrc As Teigha.DatabaseServices.Circle = ObjEnT
                If TarSeg < 0 Then
                    ResPts.Add(ObjCrc.Center)
                Else
                    Dim CrcLen = ObjCrc.GetDistanceAtParameter(ObjCrc.EndParam)
                    Dim TmpSeg = CrcLen * 0.05 / ObjCrc.Radius * 0.05
                    Dim NewSeg = ObjCrc.Radius * 2 * ArcCosine((ObjCrc.Radius - TmpSeg) / ObjCrc.Radius)
                    If TarSeg > 0 Then NewSeg = TarSeg
                    ' Sampling starts at distance 0, the start point. Repeating the first point
                    ' afterwards closes the ring.
                    For Seg As Double = 0.0 To CrcLen Step NewSeg
                        ResPts.Add(ObjCrc.GetPointAtDist(Seg))
                    Next
                    ResPts.Add(ResPts(0))
                End If

            Case "Ellipse"

                Dim ObjEli As Teigha.DatabaseServices.Ellipse = ObjEnT
                If TarSeg < 0 Then
                    ResPts.Add(ObjEli.Center)
                Else
                    Dim EliLen = ObjEli.GetDistanceAtParameter(ObjEli.EndParam)
                    ' Automatic spacing splits the ellipse into 50 equal lengths. Unlike the
                    ' circle, no closing point is appended.
                    Dim NewSeg = EliLen / 50
                    If TarSeg > 0 Then NewSeg = TarSeg
                    For Seg As Double = 0.0 To EliLen Step NewSeg
                        ResPts.Add(ObjEli.GetPointAtDist(Seg))
                    Next
                End If

            Case "Face"

                Dim ObjFce As Teigha.DatabaseServices.Face = ObjEnT
                ' A face always reports four corners, since a triangular face repeats one. Adding
                ' the first corner again gives a closed ring of five points.
                For SndSdx As Integer = 0 To 3
                    ResPts.Add(ObjFce.GetVertexAt(SndSdx))
                Next
                ResPts.Add(ResPts(0))

            Case "Mline"

                Dim ObjMln As Teigha.DatabaseServices.Mline = ObjEnT
                For VerSdx As Integer = 0 To ObjMln.NumberOfVertices - 1
                    ResPts.Add(ObjMln.VertexAt(VerSdx))
                Next

            Case "MText"

                Dim TxtMtx As Teigha.DatabaseServices.MText = ObjEnT
                ResPts.Add(TxtMtx.Location)

            Case "Line"

                Dim ObjLin As Teigha.DatabaseServices.Line = ObjEnT
                ResPts.Add(ObjLin.StartPoint)
                ResPts.Add(ObjLin.EndPoint)

            Case "DBPoint"

                Dim ObjDbp As Teigha.DatabaseServices.DBPoint = ObjEnT
                ResPts.Add(ObjDbp.Position)

            Case "Polyline"

                Dim ObjPly As Teigha.DatabaseServices.Polyline = ObjEnT
                For VerSdx As Integer = 0 To ObjPly.NumberOfVertices - 1
                    ResPts.Add(ObjPly.GetPoint3dAt(VerSdx))
                    ' Only arc segments (nonzero bulge) are densified, and only for a positive
                    ' TarSeg. Example: for a segment from distance 0 to 10 with TarSeg 3, the loop
                    ' runs from 3 to 7 and adds points at 3 and 6. The last vertex has no
                    ' following segment, so its bulge is ignored.
                    If ObjPly.GetBulgeAt(VerSdx) <> 0 AndAlso TarSeg > 0 Then
                        If VerSdx < ObjPly.NumberOfVertices - 1 Then
                            Dim StrNbr = ObjPly.GetDistAtPoint(ObjPly.GetPoint3dAt(VerSdx))
                            Dim EndNbr = ObjPly.GetDistAtPoint(ObjPly.GetPoint3dAt(VerSdx + 1))
                            For Seg As Double = StrNbr + TarSeg To EndNbr - TarSeg Step TarSeg
                                ResPts.Add(ObjPly.GetPointAtDist(Seg))
                            Next
                        End If
                    End If
                Next
                ' A closed polyline repeats its first vertex, so the list ends where it began.
                If ObjPly.Closed = True Then ResPts.Add(ResPts(0))

            Case "Polyline2d"

                Dim ObjP2d As Teigha.DatabaseServices.Polyline2d = ObjEnT
                For Each ObjVid As ObjectId In ObjP2d
                    Dim ObjV2d As Teigha.DatabaseServices.Vertex2d = TrnAct.GetObject(ObjVid, OpenMode.ForRead)
                    ResPts.Add(New Point3d(ObjV2d.Position.X, ObjV2d.Position.Y, ObjV2d.Position.Z))
                Next
                If ObjP2d.Closed = True Then ResPts.Add(ResPts(0))

            Case "Polyline3d"

                Dim ObjP3d As Teigha.DatabaseServices.Polyline3d = ObjEnT
                For Each ObjVid As ObjectId In ObjP3d
                    Dim ObjVtx As Teigha.DatabaseServices.PolylineVertex3d = TrnAct.GetObject(ObjVid, OpenMode.ForRead)
                    ResPts.Add(New Point3d(ObjVtx.Position.X, ObjVtx.Position.Y, ObjVtx.Position.Z))
                Next
                If ObjP3d.Closed = True Then ResPts.Add(ResPts(0))

            Case "RasterImage"

                Dim ObjIge As Teigha.DatabaseServices.RasterImage = ObjEnT
                ' The corners are rearranged into the order 0, 3, 2, 1 of GetVertices. This keeps
                ' the first corner and reverses the direction of travel around the image.
                Dim ObjPts = ObjIge.GetVertices()
                Dim ObjNew = New Point3dCollection
                ObjNew.Add(ObjPts(0))
                ObjNew.Add(ObjPts(3))
                ObjNew.Add(ObjPts(2))
                ObjNew.Add(ObjPts(1))
                ObjPts.Clear()
                For Sdx As Integer = 0 To 3
                    ObjPts.Add(ObjNew(Sdx))
                Next
                For Sdx As Integer = 0 To 3
                    ResPts.Add(ObjPts(Sdx))
                Next

            Case "Solid"

                Dim ObjSld As Teigha.DatabaseServices.Solid = ObjEnT
                ' A Solid stores its third and fourth corners crosswise, so the order 0, 1, 3, 2
                ' walks the outline. Corner 0 is repeated to close it.
                ResPts.Add(ObjSld.GetPointAt(0))
                ResPts.Add(ObjSld.GetPointAt(1))
                ResPts.Add(ObjSld.GetPointAt(3))
                ResPts.Add(ObjSld.GetPointAt(2))
                ResPts.Add(ObjSld.GetPointAt(0))

            Case "Spline"

                Dim ObjSpl As Teigha.DatabaseServices.Spline = ObjEnT
                ' With a negative TarSeg only fit points are returned. A spline defined without
                ' fit data yields an empty list. Automatic spacing splits the spline into 100
                ' equal lengths.
                If TarSeg < 0 Then
                    If ObjSpl.HasFitData Then
                        For NbrSdx As Integer = 0 To ObjSpl.NumFitPoints - 1
                            ResPts.Add(ObjSpl.GetFitPointAt(NbrSdx))
                        Next
                    End If
                Else
                    Dim SpnLen = ObjSpl.GetDistanceAtParameter(ObjSpl.EndParam)
                    Dim NewSeg = SpnLen / 100
                    If TarSeg > 0 Then NewSeg = TarSeg
                    For NbrSeg As Double = 0 To SpnLen Step NewSeg
                        Dim NbrPts As Point3d = ObjSpl.GetPointAtDist(NbrSeg)
                        ResPts.Add(New Point3d(NbrPts.X, NbrPts.Y, NbrPts.Z))
                    Next
                End If
                ' The count check is needed because the fit-point branch can leave the list empty,
                ' and then ResPts(0) would not exist.
                If ObjSpl.Closed = True AndAlso ResPts.Count > 0 Then
                    ResPts.Add(ResPts(0))
                End If

            Case "DBText"

                Dim TxtDbt As Teigha.DatabaseServices.DBText = ObjEnT
                ResPts.Add(TxtDbt.Position)

        End Select

        Return ResPts

    End Function

End Module
