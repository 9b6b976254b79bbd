' Reads, measures, moves, offsets and samples entities in the active drawing. Most routines take a
' Long handle, resolve it to an ObjectId in the active document's database, and open the entity in
' a transaction of their own. The Long-handle ObjPointsGetX does not sample anything itself: it
' passes its transaction to the ObjectId overload, which picks points by the entity's runtime
' class name, then converts each Point3d into a GenTypeDef.PointXYZ. The three string functions
' list, as DXF names, the entity kinds that the overload has a case for. No state is kept between
' calls.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module GenOther


    ''' <summary>
    ''' Compiled to an empty routine when the BricsCad constant is "Y". Otherwise it reaches the
    ''' field through the extension dictionary's "ACAD_FIELD" entry and then that dictionary's
    ''' "TEXT" entry, and re-evaluates it so its cached value is refreshed. It assumes both entries
    ''' exist whenever HasFields is true.
    ''' </summary>
    Public Sub ObjFieldUpdateX(ByVal ObjHnd As Long)

#If BricsCad <> "Y" Then

        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            ' GetObjectId is called with createIfNotFound False and a reserved argument of 0, so a
            ' handle from another drawing does not resolve to a valid entity.
            Dim ObjEnt As Entity = TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead)
            If ObjEnt.HasFields Then
                Dim FldDic As DBDictionary = TrnAct.GetObject(ObjEnt.ExtensionDictionary, OpenMode.ForRead)
                ' Despite the names, FldDic holds the entity's extension dictionary and ExtDic
                ' holds the "ACAD_FIELD" sub-dictionary inside it.
                Dim ExtDic As DBDictionary = TrnAct.GetObject(FldDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                ' Opened ForWrite because Evaluate stores the newly computed value in the field
                ' object.
                Dim ObjTxt As Field = TrnAct.GetObject(ExtDic.GetAt("TEXT"), OpenMode.ForWrite)
                ObjTxt.Evaluate()
            End If
            TrnAct.Commit()
        End Using
#End If

    End Sub

    ''' <summary>
    ''' Turns highlighting on or off for one entity. Highlight and Unhighlight change only what is
    ''' displayed, so the transaction ends without a Commit.
    ''' </summary>
    Public Sub ObjHighlightX(ByVal ObjHnd As Long, ByVal ShoLit As Boolean)

        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ObjEnt As Entity = TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead)
            If ShoLit Then
                ObjEnt.Highlight()
            Else
                ObjEnt.Unhighlight()
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Returns the curve length as the distance at the end parameter. When Use3D is False, a Line
    ''' or Polyline3d is first replaced by a flattened copy that is not in the database, so its
    ''' length ignores Z. Other curve types are measured as they are even then. An entity that is
    ''' not a Curve fails at the cast to ObjCrv.
    ''' </summary>
    Public Function ObjLengthX(ByVal ObjHnd As Long, Optional ByVal Use3D As Boolean = True) As Double

        Dim ObjCrv As Curve
        ObjLengthX = -1.0
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim StrLin As Line
        Dim StrPly3D As Polyline3d
        Dim TmpPly As Polyline
        Dim PlyVrt3D As PolylineVertex3d
        Dim VrtOid As ObjectId
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ObjEnt As Entity = TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForWrite)
            If Not Use3D Then
                If TypeOf ObjEnt Is Line Then
                    ' Clone makes a copy outside the database, so setting Z to 0 never changes the
                    ' drawing.
                    StrLin = ObjEnt.Clone
                    Try
                        StrLin.StartPoint = New Point3d(StrLin.StartPoint.X, StrLin.StartPoint.Y, 0)
                        StrLin.EndPoint = New Point3d(StrLin.EndPoint.X, StrLin.EndPoint.Y, 0)
                        ' Cloned again so StrLin can be disposed in the Finally block while ObjEnt
                        ' keeps a copy that still works.
                        ObjEnt = StrLin.Clone
                    Finally
                        StrLin.Dispose()
                    End Try
                ElseIf TypeOf ObjEnt Is Polyline3d Then
                    StrPly3D = ObjEnt
                    Try
                        TmpPly = New Polyline
                        Try
                            For Each VrtOid In StrPly3D
                                PlyVrt3D = TrnAct.GetObject(VrtOid, OpenMode.ForRead)
                                ' Each vertex is added at the end with zero bulge and zero widths,
                                ' and Z is dropped. For example, vertices (0,0,0) and (3,4,10)
                                ' measure 5 here, against about 11.18 in 3D.
                                TmpPly.AddVertexAt(TmpPly.NumberOfVertices, New Point2d(PlyVrt3D.Position.X, PlyVrt3D.Position.Y), 0, 0, 0)
                            Next
                            ' Copying Closed makes the segment from the last vertex back to the
                            ' first count toward the length.
                            TmpPly.Closed = StrPly3D.Closed
                            ObjEnt = TmpPly.Clone
                        Finally
                            TmpPly.Dispose()
                        End Try
                    Finally
                        StrPly3D.Dispose()
                    End Try
                End If
            End If
            ObjCrv = ObjEnt
            ObjLengthX = ObjCrv.GetDistanceAtParameter(ObjCrv.EndParam)
            ' Only the detached copies have a null ObjectId. The database entity is left to the
            ' transaction.
            If ObjEnt.ObjectId.IsNull Then ObjEnt.Dispose()
            TrnAct.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Moves an entity by the given offset and returns True only when the transform succeeds. The
    ''' extra GetObject arguments are openErased False and forceOpenOnLockedLayer True, so entities
    ''' on locked layers are moved too. A failure is echoed to the editor and gives False, and the
    ''' Commit still runs.
    ''' </summary>
    Public Function ObjMoveX(ByVal ObjHnd As Long, ByVal OfsVec As GenTypeDef.PointXYZ) As Boolean

        ObjMoveX = False
        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Try
                Dim ObjEnt As Entity = TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForWrite, False, True)
                ' For example, an offset of (10,0,0) moves the entity 10 units along X.
                Dim CpyVec As New Vector3d(OfsVec.X, OfsVec.Y, OfsVec.Z)
                ObjEnt.TransformBy(Matrix3d.Displacement(CpyVec))
                ObjMoveX = True
            Catch ex As System.Exception
                ' Let's log the exception
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Exception: " & ex.ToString, True)
            End Try
            TrnAct.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Offsets a curve and returns the handles of the new curves. Which side the offset goes to
    ''' follows the sign rules of GetOffsetCurves. Only AutoCAD runtime exceptions are swallowed,
    ''' and the transaction is still committed, so the list may be empty or partial. A non-curve
    ''' entity fails at the Curve cast and that error propagates.
    ''' </summary>
    Public Function ObjOffsetX(ByVal ObjHnd As Long, ByVal OfsDis As Double, ByVal DelOrg As Boolean) As List(Of Long)

        ObjOffsetX = New List(Of Long)

        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ObjEnt As Entity = TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead)
            Try
                Dim ObjCrv As Curve = ObjEnt
                Dim ObjDBC As DBObjectCollection = ObjCrv.GetOffsetCurves(OfsDis)
                If ObjDBC.Count > 0 Then
                    Dim ObjBTR As BlockTableRecord = Nothing
                    ' BlockId is the space or block that owns the source, so the offsets are
                    ' placed next to it.
                    ObjBTR = TrnAct.GetObject(ObjEnt.BlockId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    Dim ObjNew As DBObject
                    For Each ObjNew In ObjDBC
                        ObjBTR.AppendEntity(ObjNew)
                        ' AppendEntity gives the object its handle, and this line lets the
                        ' transaction manage it. That is why the handle is read only after these
                        ' two calls.
                        TrnAct.AddNewlyCreatedDBObject(ObjNew, True)
                        ObjOffsetX.Add(ObjNew.Handle.Value)
                    Next
                End If
                ' The original is erased only when requested and when LayerLockedX reports its
                ' layer as unlocked.
                If DelOrg AndAlso Not LayerLockedX(ObjEnt.Layer) Then
                    ' The entity was opened ForRead, so it must be upgraded before Erase.
                    ObjEnt.UpgradeOpen()
                    ObjEnt.Erase()
                    ObjEnt.Dispose()
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
            TrnAct.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Returns one point per distance, in the same order as the list. The entity must be a Curve. A
    ''' distance outside the curve makes GetPointAtDist throw, and the exception is not caught here.
    ''' Nothing is written, so there is no Commit.
    ''' </summary>
    Public Function ObjPointsAtDistX(ByVal ObjHnd As Long, ByVal DisLst As List(Of Double)) As List(Of GenTypeDef.PointXYZ)

        ObjPointsAtDistX = New List(Of GenTypeDef.PointXYZ)

        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim ObjCur As Curve = TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead)
            Dim CurDis As Double
            For Each CurDis In DisLst
                ObjPointsAtDistX.Add(GenTypeDef.P3D2XYZ(ObjCur.GetPointAtDist(CurDis)))
            Next
        End Using

    End Function

#Region "ObjectPoints"

    ''' <summary>
    ''' Each DXF name here has a case in the ObjectId overload under its class name: INSERT is
    ''' BlockReference, POINT is DBPoint, LWPOLYLINE is Polyline, 3DFACE is Face, IMAGE is
    ''' RasterImage, TEXT is DBText, and POLYLINE is Polyline2d or Polyline3d.
    ''' </summary>
    Public Function ObjPointsStr() As String

        ObjPointsStr = "3DFACE,ARC,CIRCLE,ELLIPSE,IMAGE,INSERT,LINE,LWPOLYLINE,MLINE,MTEXT,POINT,POLYLINE,SOLID,SPLINE,TEXT"

    End Function

    ''' <summary>
    ''' The subset whose points trace an outline or path, not a single location.
    ''' </summary>
    Public Function ObjPointsLinear() As String

        ObjPointsLinear = "3DFACE,ARC,CIRCLE,ELLIPSE,LINE,LWPOLYLINE,MLINE,POLYLINE,SOLID,SPLINE"

    End Function

    ''' <summary>
    ''' Kinds that give a single point. CIRCLE gives one point only when TarSeg is negative, which
    ''' makes it return its center.
    ''' </summary>
    Public Function ObjPointsNodal() As String

        ObjPointsNodal = "CIRCLE,INSERT,MTEXT,POINT,TEXT"

    End Function

    ''' <summary>
    ''' TarSeg is passed through unchanged. A negative value asks for centers or fit points, zero
    ''' for the default spacing, and a positive value for that spacing along the curve.
    ''' </summary>
    Public Function ObjPointsGetX(ByVal ObjHnd As Long, Optional ByVal TarSeg As Double = 0.0) As List(Of GenTypeDef.PointXYZ)

        ObjPointsGetX = New List(Of GenTypeDef.PointXYZ)

        Dim DatBas As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim CurPnt As Point3d
            Dim StrXYZ As GenTypeDef.PointXYZ
            Dim PtsCol As Point3dCollection = ObjPointsGetX(DatBas, TrnAct, DatBas.GetObjectId(False, New Handle(ObjHnd), 0), TarSeg)
            For Each CurPnt In PtsCol
                StrXYZ.X = CurPnt.X
                StrXYZ.Y = CurPnt.Y
                StrXYZ.Z = CurPnt.Z
                ObjPointsGetX.Add(StrXYZ)
            Next
            TrnAct.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Works inside the caller's transaction and never commits. The entity is opened even on a
    ''' locked layer. The match is on the exact runtime class name, so a subclass or any type not
    ''' listed here returns an empty collection.
    ''' </summary>
    Public Function ObjPointsGetX(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal ObjOid As ObjectId, Optional ByVal TarSeg As Double = 0.0) As Autodesk.AutoCAD.Geometry.Point3dCollection

        ObjPointsGetX = New Autodesk.AutoCAD.Geometry.Point3dCollection()
        Dim ForCnt As Integer

        Dim ObjEnt As Entity = TrnAct.GetObject(ObjOid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False, True)

        Select Case ObjEnt.GetType().Name
            Case "Arc"
                Dim StrArc As Arc = ObjEnt
                If TarSeg < 0.0 Then
                    ObjPointsGetX.Add(StrArc.Center)
                Else
                    Dim ArcLen As Double = StrArc.GetDistanceAtParameter(StrArc.EndParam)
                    ' Default spacing is built from a tolerance of ArcLen × 0.0025 / Radius. For
                    ' example, radius 10 with length 31.416 gives CalSeg ≈ 0.00785. That value is
                    ' fed to ArcCosine, and twice the radius times the result becomes the step
                    ' distance along the arc.
                    Dim CalSeg As Double = ArcLen * 0.05 / StrArc.Radius * 0.05
                    Dim ArcSeg As Double = StrArc.Radius * 2.0 * SupGenMath.ArcCosine((StrArc.Radius - CalSeg) / StrArc.Radius)
                    If TarSeg > 0.0 Then ArcSeg = TarSeg
                    ObjPointsGetX.Add(StrArc.StartPoint)
                    ' The start point is added separately, so the loop begins one step in. When
                    ' the last step lands exactly on ArcLen, the end point appears twice. A step
                    ' longer than the arc leaves only the start and end points.
                    For ForDis As Double = ArcSeg To ArcLen Step ArcSeg
                        ObjPointsGetX.Add(StrArc.GetPointAtDist(ForDis))
                    Next
                    ObjPointsGetX.Add(StrArc.EndPoint)
                End If
            Case "BlockReference"
                Dim StrInr As BlockReference = ObjEnt
                ObjPointsGetX.Add(StrInr.Position)
            Case "Circle"
                Dim StrCir As Circle = ObjEnt
                If TarSeg < 0.0 Then
                    ObjPointsGetX.Add(StrCir.Center)
                Else
                    Dim CirLen As Double = StrCir.GetDistanceAtParameter(StrCir.EndParam)
                    Dim CalSeg As Double = CirLen * 0.05 / StrCir.Radius * 0.05
                    Dim CirSeg As Double = StrCir.Radius * 2.0 * SupGenMath.ArcCosine((StrCir.Radius - CalSeg) / StrCir.Radius)
                    If TarSeg > 0 Then CirSeg = TarSeg
                    ' Sampling starts at distance 0. The line after the loop repeats the first
                    ' point so the ring closes.
                    For ForDis As Double = 0.0 To CirLen Step CirSeg
                        ObjPointsGetX.Add(StrCir.GetPointAtDist(ForDis))
                    Next
                    ObjPointsGetX.Add(ObjPointsGetX.Item(0))
                End If
            Case "Ellipse"
                Dim StrEll As Ellipse = ObjEnt
                If TarSeg < 0.0 Then
                    ObjPointsGetX.Add(StrEll.Center)
                Else
                    Dim EllLen As Double = StrEll.GetDistanceAtParameter(StrEll.EndParam)
                    ' By default the ellipse is cut into 50 steps. No closing point is added, and
                    ' the end point is included only if the accumulated distance stays within
                    ' EllLen.
                    Dim EllSeg As Double = EllLen / 50.0
                    If TarSeg > 0.0 Then EllSeg = TarSeg
                    For ForDis As Double = 0.0 To EllLen Step EllSeg
                        ObjPointsGetX.Add(StrEll.GetPointAtDist(ForDis))
                    Next
                End If
            Case "Face"
                Dim StrFac As Face = ObjEnt
                ' The four corners are followed by a repeat of the first, giving a closed ring.
                For ForCnt = 0 To 3
                    ObjPointsGetX.Add(StrFac.GetVertexAt(ForCnt))
                Next
                ObjPointsGetX.Add(ObjPointsGetX.Item(0))
            Case "Mline"
                Dim StrMln As Mline = ObjEnt
                ' Only the stored vertices are returned, and no closing point is added.
                For ForCnt = 0 To StrMln.NumberOfVertices - 1
                    ObjPointsGetX.Add(StrMln.VertexAt(ForCnt))
                Next
            Case "MText"
                Dim StrMtx As MText = ObjEnt
                ObjPointsGetX.Add(StrMtx.Location)
            Case "Line"
                Dim StrLin As Line = ObjEnt
                ObjPointsGetX.Add(StrLin.StartPoint)
                ObjPointsGetX.Add(StrLin.EndPoint)
            Case "DBPoint"
                Dim StrDbp As DBPoint = ObjEnt
                ObjPointsGetX.Add(StrDbp.Position)
            Case "Polyline"
                Dim StrPly As Polyline = ObjEnt
                For ForCnt = 0 To StrPly.NumberOfVertices - 1
                    ObjPointsGetX.Add(StrPly.GetPoint3dAt(ForCnt))
                    ' Arc (bulged) segments are densified only when TarSeg is positive, and never
                    ' for the segment after the last vertex. Intermediate points stay at least
                    ' TarSeg from both ends. For example, a segment from distance 10 to 20 with
                    ' TarSeg 3 gains points at 13 and 16.
                    If StrPly.GetBulgeAt(ForCnt) <> 0 AndAlso TarSeg > 0 AndAlso ForCnt < StrPly.NumberOfVertices - 1 Then
                        Dim FromDis As Double = StrPly.GetDistAtPoint(StrPly.GetPoint3dAt(ForCnt))
                        Dim ToDist As Double = StrPly.GetDistAtPoint(StrPly.GetPoint3dAt(ForCnt + 1))
                        For ForDis As Double = FromDis + TarSeg To ToDist - TarSeg Step TarSeg
                            ObjPointsGetX.Add(StrPly.GetPointAtDist(ForDis))
                        Next
                    End If
                Next
                If StrPly.Closed Then ObjPointsGetX.Add(ObjPointsGetX.Item(0))
            Case "Polyline2d"
                Dim StrPl2 As Polyline2d = ObjEnt
                ' The ObjOid parameter is reused as the loop variable. Its original value is no
                ' longer needed once the entity is open.
                For Each ObjOid In StrPl2
                    Dim Vrt2D As Vertex2d = TrnAct.GetObject(ObjOid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ObjPointsGetX.Add(New Point3d(Vrt2D.Position.X, Vrt2D.Position.Y, Vrt2D.Position.Z))
                Next
                If StrPl2.Closed Then ObjPointsGetX.Add(ObjPointsGetX.Item(0))
            Case "Polyline3d"
                Dim StrPl3 As Polyline3d = ObjEnt
                For Each ObjOid In StrPl3
                    Dim Vrt3D As PolylineVertex3d = TrnAct.GetObject(ObjOid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ObjPointsGetX.Add(New Point3d(Vrt3D.Position.X, Vrt3D.Position.Y, Vrt3D.Position.Z))
                Next
                If StrPl3.Closed Then ObjPointsGetX.Add(ObjPointsGetX.Item(0))
            Case "RasterImage"
                Dim StrImg As RasterImage = ObjEnt
                Dim VrtCol As Autodesk.AutoCAD.Geometry.Point3dCollection = StrImg.GetVertices
                ' Only the first four points of the vertex collection are taken.
                For ForCnt = 0 To 3
                    ObjPointsGetX.Add(VrtCol.Item(ForCnt))
                Next
            Case "Solid"
                Dim StrSol As Solid = ObjEnt
                ' SOLID corners are stored in zigzag order, so reading them as 0, 1, 3, 2 walks
                ' the perimeter, and repeating 0 closes it.
                ObjPointsGetX.Add(StrSol.GetPointAt(0))
                ObjPointsGetX.Add(StrSol.GetPointAt(1))
                ObjPointsGetX.Add(StrSol.GetPointAt(3))
                ObjPointsGetX.Add(StrSol.GetPointAt(2))
                ObjPointsGetX.Add(StrSol.GetPointAt(0))
            Case "Spline"
                Dim StrSpl As Spline = ObjEnt
                ' A negative TarSeg returns the fit points, or nothing for a spline without fit
                ' data. Otherwise the spline is sampled by distance, 100 steps by default.
                If TarSeg < 0.0 Then
                    If StrSpl.HasFitData Then
                        For ForCnt = 0 To StrSpl.NumFitPoints - 1
                            ObjPointsGetX.Add(StrSpl.GetFitPointAt(ForCnt))
                        Next
                    End If
                Else
                    Dim SplLen As Double = StrSpl.GetDistanceAtParameter(StrSpl.EndParam)
                    Dim SplSeg As Double = SplLen / 100.0
                    If TarSeg > 0.0 Then SplSeg = TarSeg
                    For ForDis As Double = 0.0 To SplLen Step SplSeg
                        Dim PntCrd As Point3d = StrSpl.GetPointAtDist(ForDis)
                        ObjPointsGetX.Add(New Point3d(PntCrd.X, PntCrd.Y, PntCrd.Z))
                    Next
                End If
                ' The Count check keeps Item(0) from being read on an empty collection, which
                ' happens when a closed spline has no fit data.
                If StrSpl.Closed AndAlso ObjPointsGetX.Count > 0 Then ObjPointsGetX.Add(ObjPointsGetX.Item(0))
            Case "DBText"
                Dim strTxt As DBText = ObjEnt
                ObjPointsGetX.Add(strTxt.Position)
        End Select

    End Function

#End Region

End Module
