' Provides AutoCAD entity operations keyed by a numeric entity handle: cloning, erasing, measuring
' along a curve, offsetting, moving, highlighting, refreshing a field and sampling points. Each
' public routine turns the handle into an ObjectId in the active document's database and works on
' it inside its own transaction. Points cross the boundary as PointXYZ through P3D2XYZ and
' XYZ2P3D. Routines that change the drawing commit their transaction, and the read-only ones end
' without committing. Several routines report failure through their starting result (-1, False or
' an empty list) and swallow exceptions, while others let exceptions reach the caller.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Module GenOther
    Public Function ObjCloneX(ByVal ObjHnd As Long, ByVal LyoNam As String) As Long
        ' -1 stays the result when the entity is a viewport.
        ObjCloneX = -1
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Dim entid As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ent As Entity = DirectCast(Tr.GetObject(entid, OpenMode.ForRead), Entity)
            If TypeOf ent Is Viewport Then
                EchoString(ActEdt, "DS> Unable to clone viewport object !!!", True)
                ' Leaving here disposes the transaction without a commit, so nothing is changed.
                Exit Function
            End If
            Dim OIdClo As New ObjectIdCollection
            Using im As New IdMapping
                OIdClo.Add(ent.ObjectId)
                ' The clone first lands in the same owner block as the source, and the IdMapping
                ' records the source id against the clone id.
                adb.DeepCloneObjects(OIdClo, ent.BlockId, im, False)
                Dim EntClo As ObjectId
                ' With a layout name, the clone is moved out of its first owner into that layout's
                ' block table record, so it appears on that layout instead.
                If IsValid(LyoNam) Then
                    Using LyoMan As LayoutManager = LayoutManager.Current
#Disable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
                        Dim entlo As ObjectId = LyoMan.GetLayoutId(LyoNam)
#Enable Warning BC42025 ' Access of shared member, constant member, enum member or nested type through an instance
                        Dim Lo1 As Layout = DirectCast(Tr.GetObject(entlo, OpenMode.ForRead), Layout)
                        Dim BlockTableRec As BlockTableRecord = DirectCast(Tr.GetObject(Lo1.BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)
                        BlockTableRec.AssumeOwnershipOf(New ObjectIdCollection(New ObjectId() {im.Item(ent.ObjectId).Value}))
                    End Using
                End If
                ' The mapping's Value is the clone's id, read whether or not the clone was
                ' re-owned.
                EntClo = im.Item(ent.ObjectId).Value
                Dim EntEnt As Entity = DirectCast(Tr.GetObject(EntClo, OpenMode.ForRead), Entity)
                ObjCloneX = EntEnt.Handle.Value
            End Using
            Tr.Commit()
        End Using
    End Function
    Public Function ObjDeleteX(ByVal ObjHnd As Long) As Boolean
        ' Stays False when the layer is locked or any exception occurs, yet the transaction is
        ' still committed.
        ObjDeleteX = False
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Try
                Dim entid As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
                Dim ent As Entity = DirectCast(Tr.GetObject(entid, OpenMode.ForRead), Entity)
                ' An entity on a layer that LayerLockedX flags is left in place.
                If Not LayerLockedX(ent.Layer) Then
                    ent.UpgradeOpen()
                    ent.Erase()
                    ObjDeleteX = True
                End If
            Catch ex As System.Exception
                'precaution step
            End Try
            Tr.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Obtain the projected distance of a point to an entity
    ''' </summary>
    ''' <param name="ObjHnd">Object handle </param>
    ''' <param name="OfsPnt">  point coordinates </param>
    ''' <param name="DisRes"> distance to the beginning to the projected point</param>
    ''' <param name="OfsRes"> offset </param>
    ''' <returns></returns>
    Public Function ObjDistOffsetX(ByVal ObjHnd As Long, ByVal OfsPnt As PointXYZ, ByRef DisRes As Double, ByRef OfsRes As Double) As Boolean
        ObjDistOffsetX = False
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Try
                Dim entid As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
                Dim cur As Curve = DirectCast(Tr.GetObject(entid, OpenMode.ForRead), Curve)
                ' A 3D polyline is replaced by its projection onto the world XY plane along Z, so
                ' distance and offset are measured in plan.
                If TypeOf (cur) Is Polyline3d Then
                    Using pl As Polyline3d = cur
                        Dim nor As New Vector3d(0.0, 0.0, 1.0)
                        Dim ptl As New Point3d(0.0, 0.0, 0.0)
                        Using Pln As New Plane(ptl, nor)
                            Using cu2 As Curve = cur.GetProjectedCurve(Pln, nor)
                                cur = cu2.Clone
                            End Using
                        End Using
                    End Using
                End If
                ' Distance along the curve is measured from the start to the closest point, found
                ' without extending the curve.
                Dim Pclo As Point3d = cur.GetClosestPointTo(XYZ2P3D(OfsPnt), False)
                Dim Par As Double = cur.GetParameterAtPoint(Pclo)
                DisRes = cur.GetDistanceAtParameter(Par)
                OfsRes = DistanceX(P3D2XYZ(Pclo), OfsPnt, False)
                ' The side test compares the point with a second curve point 0.1 parameter away;
                ' for example Par 2.5 uses 2.4, behind the closest point, while Par 0.05 uses
                ' 0.15, ahead of it.
                If Par > 0.1 Then
                    Dim par2 As Double = Par - 0.1
                    Dim Ptx2 As Point3d = cur.GetPointAtParameter(par2)
                    Dim z1 As Integer = PntWhichSideX(OfsPnt, P3D2XYZ(Pclo), P3D2XYZ(Ptx2))
                    If z1 > 0 Then
                        OfsRes = -OfsRes
                    End If
                Else
                    Dim par2 As Double = Par + 0.1
                    Dim Ptx2 As Point3d = cur.GetPointAtParameter(par2)
                    Dim z1 As Integer = PntWhichSideX(OfsPnt, P3D2XYZ(Pclo), P3D2XYZ(Ptx2))
                    ' With the reference point ahead rather than behind, the direction is
                    ' reversed, so the sign test is inverted to keep the same side convention.
                    If z1 < 0 Then
                        OfsRes = -OfsRes
                    End If
                End If
                cur.Dispose()
                ' Only reached when every step succeeded; AutoCAD runtime errors leave False and
                ' the ByRef outputs possibly partly set.
                ObjDistOffsetX = True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                'do nothing as it includes things like being outside the start/end parameters
            End Try
        End Using
    End Function

    Public Sub ObjFieldUpdateX(ByVal ObjHnd As Long)
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Dim ent_id As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ent As Entity = DirectCast(Tr.GetObject(ent_id, OpenMode.ForRead), Entity)
            ' Only the field stored under the key TEXT in the ACAD_FIELD dictionary of the
            ' extension dictionary is evaluated.
            If ent.HasFields Then
                Dim dbd As DBDictionary = DirectCast(Tr.GetObject(ent.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                Dim dbb As DBDictionary = DirectCast(Tr.GetObject(dbd.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
                Dim dbf As Field = DirectCast(Tr.GetObject(dbb.GetAt("TEXT"), OpenMode.ForWrite), Field)
                dbf.Evaluate()
            End If
            Tr.Commit()
        End Using
    End Sub

    Public Sub ObjHighlightX(ByVal ObjHnd As Long, ByVal ShoLit As Boolean)
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Dim ent_id As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ent As Entity = DirectCast(Tr.GetObject(ent_id, OpenMode.ForRead), Entity)
            ' Highlighting is display-only, so the transaction ends without a commit.
            If ShoLit Then
                ent.Highlight()
            Else
                ent.Unhighlight()
            End If
        End Using
    End Sub

    Public Function ObjLengthX(ByVal ObjHnd As Long, Optional ByVal Use3D As Boolean = True) As Double
        ObjLengthX = -1
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Dim entid As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim ent As Entity = DirectCast(Tr.GetObject(entid, OpenMode.ForWrite), Entity)
            ' In plan mode only lines and 3D polylines are flattened; other curves are measured as
            ' they stand.
            If Not Use3D Then
                If TypeOf ent Is Line Then
                    Using Li2 As Line = ent
                        ' The Z edits are made on the write-opened line before cloning; since the
                        ' transaction is never committed they are rolled back.
                        Li2.StartPoint = New Point3d(Li2.StartPoint.X, Li2.StartPoint.Y, 0)
                        Li2.EndPoint = New Point3d(Li2.EndPoint.X, Li2.EndPoint.Y, 0)
                        ent = Li2.Clone
                    End Using
                ElseIf TypeOf ent Is Polyline3d Then
                    Using P3 As Polyline3d = ent
                        ' A 3D polyline is rebuilt as a 2D lightweight polyline from each vertex's
                        ' X and Y, with zero bulge and width, giving its plan length.
                        Using Pl3 As New Polyline
                            For Each objid As ObjectId In P3
                                Dim Pvn As PolylineVertex3d = Tr.GetObject(objid, OpenMode.ForRead)
                                Pl3.AddVertexAt(Pl3.NumberOfVertices, New Point2d(Pvn.Position.X, Pvn.Position.Y), 0, 0, 0)
                            Next
                            ent = Pl3.Clone
                        End Using
                    End Using
                End If
            End If
            Dim cur As Curve = DirectCast(ent, Curve)
            ' Length is the distance at the end parameter; an entity that is not a curve fails the
            ' cast here and the exception reaches the caller.
            ObjLengthX = cur.GetDistanceAtParameter(cur.EndParam)
        End Using
    End Function

    Public Function ObjMoveX(ByVal ObjHnd As Long, ByVal OfsVec As PointXYZ) As Boolean
        ObjMoveX = False
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Try
                Dim entid As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
                ' Opened with forceOpenOnLockedLayer, so entities on locked layers are moved too.
                Dim ent As Entity = DirectCast(Tr.GetObject(entid, OpenMode.ForWrite, False, True), Entity)
                Dim Vet As New Vector3d(OfsVec.X, OfsVec.Y, OfsVec.Z)
                ' OfsVec is a displacement, not a target point: (10,0,0) shifts the entity 10
                ' units along X.
                ent.TransformBy(Matrix3d.Displacement(Vet))
                ObjMoveX = True
            Catch ex As System.Exception
                ' The error is echoed, False is returned and the transaction is still committed.
                EchoString(ActEdt, "Exception: " & ex.ToString, True)
            End Try
            Tr.Commit()
        End Using
    End Function

    Public Function ObjOffsetX(ByVal ObjHnd As Long, ByVal OfsDis As Double, ByVal DelOrg As Boolean) As List(Of Long)
        ObjOffsetX = New List(Of Long)
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim EntIdn As ObjectId
        Dim ent As Entity
        Dim res As DBObjectCollection
        Dim Btr As BlockTableRecord
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            EntIdn = adb.GetObjectId(False, New Handle(ObjHnd), 0)
            ent = DirectCast(Tr.GetObject(EntIdn, OpenMode.ForRead), Entity)
            Try
                ' The sign of OfsDis picks the side according to AutoCAD's offset rules for the
                ' curve type.
                res = DirectCast(ent, Curve).GetOffsetCurves(OfsDis)
                If res.Count > 0 Then
                    Btr = Nothing
                    Btr = DirectCast(Tr.GetObject(ent.BlockId, OpenMode.ForWrite), BlockTableRecord)
                    For Each dObj As DBObject In res
                        ' Each offset curve goes into the source's owner block and is registered
                        ' with the transaction before its handle is read.
                        Btr.AppendEntity(DirectCast(dObj, Entity))
                        Tr.AddNewlyCreatedDBObject(dObj, True)
                        ObjOffsetX.Add(dObj.Handle.Value)
                    Next
                End If
                If DelOrg Then
                    If Not LayerLockedX(ent.Layer) Then
                        ent.UpgradeOpen()
                        ent.Erase()
                        ' The original is erased only when asked and only when its layer is not
                        ' flagged by LayerLockedX.
                        ent.Dispose()
                    End If
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            Tr.Commit()
        End Using
    End Function

    Public Function ObjPointsAtDistX(ByVal ObjHnd As Long, ByVal DisLst As List(Of Double)) As Generic.List(Of PointXYZ)
        ObjPointsAtDistX = New List(Of PointXYZ)
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Dim ent_id As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim cur As Curve = DirectCast(Tr.GetObject(ent_id, OpenMode.ForRead), Curve)
            ' Points come back in the order of DisLst; a distance the curve cannot resolve raises
            ' an exception that is not caught here.
            For Each DisItm As Double In DisLst
                ObjPointsAtDistX.Add(P3D2XYZ(cur.GetPointAtDist(DisItm)))
            Next
        End Using
    End Function

    Public Function ObjPointsStr() As String
        ' Comma-separated DXF entity names; the linear and nodal lists below are subsets of this
        ' one, CIRCLE belongs to both, and IMAGE to neither.
        Return "3DFACE,ARC,CIRCLE,ELLIPSE,IMAGE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT,POLYLINE,SOLID,SPLINE,TEXT"
    End Function
    Public Function ObjPointsLinear() As String
        Return "3DFACE,ARC,CIRCLE,ELLIPSE,LINE,LWPOLYLINE,MLINE,POLYLINE,SOLID,SPLINE"
    End Function
    Public Function ObjPointsNodal() As String
        Return "CIRCLE,INSERT,MTEXT,POINT,TEXT"
    End Function


    Public Function ObjPointsGetX(ByVal ObjHnd As Long, Optional ByVal TarSeg As Double = 0) As List(Of PointXYZ)
        ObjPointsGetX = New List(Of PointXYZ)
        Dim adb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Tr As Transaction = adb.TransactionManager.StartTransaction
            Dim ent_id As ObjectId = adb.GetObjectId(False, New Handle(ObjHnd), 0)
            ' The point extraction is done by the overload that takes the database, transaction
            ' and id; TarSeg is passed through unchanged.
            Dim pts As Point3dCollection = ObjPointsGetX(adb, Tr, ent_id, TarSeg)
            Dim Pte As New PointXYZ
            ' Each Point3d is turned into a PointXYZ, keeping the collection's order.
            For Each pt As Point3d In pts
                Pte.X = pt.X
                Pte.Y = pt.Y
                Pte.Z = pt.Z
                ObjPointsGetX.Add(Pte)
            Next
        End Using
    End Function

End Module
