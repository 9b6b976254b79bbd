' Creates, reads and edits MText, point and polyline entities in the active document's database,
' and reports an entity's bounding box. Each handle-based public wrapper opens a transaction on
' the active database, turns the Long handle into an ObjectId and either works on it directly or
' delegates to an overload that takes an open database, transaction and block record, so callers
' can batch several edits in one transaction. Geometry travels in GenTypeDef structures. Polyline
' Type codes 0 to 3 select lightweight, fit-curve 2D, simple 2D and 3D polylines. PolyGetX writes
' those codes back, so its output can be fed to PolyAddX or PolyUpdateX.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module GenOther
   '
   Public Sub MtextUpdateX(ObjHnd As Long, WrkDat As GenTypeDef.DsMtextX, Optional ConOnl As Boolean = False)
      '
      Dim ActDrw As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
      ' All edits happen inside this transaction and are kept only by the Commit at the end; an
      ' exception before Commit leaves the MText unchanged when the transaction is disposed.
      Using TrnAct As Transaction = ActDrw.TransactionManager.StartTransaction()
         ' False means a handle that is not in the database is not created; the ObjectId comes
         ' back unusable and GetObject fails.
         Dim ObjOid As ObjectId = ActDrw.GetObjectId(False, New Handle(ObjHnd), 0)
         Dim ChgMtx As MText = TrnAct.GetObject(ObjOid, OpenMode.ForWrite)
         ' Text beginning with "{\rtf" is imported as RTF, and WrkDat.Prefix is not used. The
         ' inline \H (height) and \C (colour) MText codes, each ending at ";", are then passed to
         ' SupExtStrings.Remove so the entity-level height and colour set below take effect.
         If WrkDat.Text.StartsWith("{\rtf") Then
            ChgMtx.SetContentsRtf(WrkDat.Text)
            ChgMtx.Contents = SupExtStrings.Remove(ChgMtx.Contents, "\H", ";", False)
            ChgMtx.Contents = SupExtStrings.Remove(ChgMtx.Contents, "\C", ";", False)
         Else
            ChgMtx.Contents = WrkDat.Prefix & WrkDat.Text
         End If
         ' With ConOnl True only the contents change; position, attachment, height, layer, colour,
         ' rotation and style stay as they are.
         If Not ConOnl Then
            ChgMtx.Location = New Autodesk.AutoCAD.Geometry.Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
            ' Attach or Height of zero or less falls back to 1 and 1.0, so a zeroed structure
            ' still gives a valid attachment point and a visible height.
            ChgMtx.Attachment = IIf(WrkDat.Attach > 0, WrkDat.Attach, 1)
            ChgMtx.TextHeight = IIf(WrkDat.Height > 0, WrkDat.Height, 1.0)
            ChgMtx.Layer = LayerCheckAddX(WrkDat.Layer)
            ChgMtx.Color = Value2Color(WrkDat.Color)
            ' Rotation is stored in degrees in WrkDat and converted to radians for AutoCAD.
            ChgMtx.Rotation = SupGenMath.Deg2Rad(WrkDat.Rotation)
            '
            If SupExtStrings.IsValid(WrkDat.Style) Then
               ' An unknown or invalid style name is ignored and the current TextStyleId stays.
               Dim TxsTab As TextStyleTable = ActDrw.TextStyleTableId.GetObject(OpenMode.ForRead)
               If TxsTab.Has(WrkDat.Style) Then
                  Dim TxsTblRec As TextStyleTableRecord = TrnAct.GetObject(TxsTab(WrkDat.Style), OpenMode.ForRead)
                  ChgMtx.TextStyleId = TxsTblRec.ObjectId
                  ' A style's fixed height wins only when the caller gave no height. For example,
                  ' Height 0 with a style TextSize of 2.5 gives 1.0 from the fallback above and
                  ' then 2.5 here; Height 3 keeps 3.
                  If TxsTblRec.TextSize > 0.0 AndAlso WrkDat.Height = 0.0 Then ChgMtx.TextHeight = TxsTblRec.TextSize
               End If
            End If
         End If
         '
         TrnAct.Commit()
      End Using
      '
   End Sub
   '
   Public Function PointAddX(DrwSpc As String, WrkDat As GenTypeDef.DsPointX) As Long
      '
      Dim RetVal As Long = -1
      ' Wrapper: resolves the named space through GetBlockRecordX opened for write, adds the point
      ' in one committed transaction, and returns the new entity's handle value.
      Dim ActDrw As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
      Using TrnAct As Transaction = ActDrw.TransactionManager.StartTransaction()
         Dim BlkRec As BlockTableRecord = GetBlockRecordX(ActDrw, TrnAct, DrwSpc, OpenMode.ForWrite)
         RetVal = PointAddX(ActDrw, TrnAct, BlkRec, WrkDat).Handle.Value
         TrnAct.Commit()
      End Using
      '
      Return RetVal
   End Function
   '
   Public Function PointAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As GenTypeDef.DsPointX) As ObjectId
      '
      Dim RetVal As ObjectId = ObjectId.Null
      Dim Norml As New Autodesk.AutoCAD.Geometry.Vector3d(0, 0, 1)
      '
      Dim DrwPnt As Autodesk.AutoCAD.Geometry.Point3d = New Autodesk.AutoCAD.Geometry.Point3d(WrkDat.NodPnt.X, WrkDat.NodPnt.Y, WrkDat.NodPnt.Z)
      ' The Using disposes the managed wrapper after the point is in the database, so its ObjectId
      ' is captured inside the block.
      Using AcdPnt As New DBPoint(DrwPnt)
         ' Defaults are applied first so the explicit colour and layer that follow replace them.
         AcdPnt.SetDatabaseDefaults(DatBas)
         AcdPnt.Color = Value2Color(WrkDat.Color)
         AcdPnt.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
         ' The entity must be appended to the block record before AddNewlyCreatedDBObject, because
         ' the transaction can only track an object that already belongs to the database.
         BlkRec.AppendEntity(AcdPnt)
         TrnAct.AddNewlyCreatedDBObject(AcdPnt, True)
         RetVal = AcdPnt.ObjectId
      End Using
      '
      Return RetVal
   End Function
   '
   Public Function PolyAddX(DrwSpc As String, WrkDat As GenTypeDef.DsPolylineX) As Long
      '
      Dim RetVal As Long = -1
      ' Wrapper for PolyAddX, structured like the point wrapper: one committed transaction, and
      ' the handle value of the new polyline is returned.
      Dim ActDrw As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
      Using TrnAct As Transaction = ActDrw.TransactionManager.StartTransaction()
         Dim BlkRec As BlockTableRecord = GetBlockRecordX(ActDrw, TrnAct, DrwSpc, OpenMode.ForWrite)
         RetVal = PolyAddX(ActDrw, TrnAct, BlkRec, WrkDat).Handle.Value
         TrnAct.Commit()
      End Using
      '
      Return RetVal
   End Function
   '
   Public Function PolyAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As GenTypeDef.DsPolylineX) As ObjectId
      '
      Dim RetObj As ObjectId = ObjectId.Null
      ' A Type 0 request whose points GenMath.PntIsFlatX does not judge flat is switched to Type
      ' 3, because a lightweight polyline holds a single elevation for all vertices.
      Dim NewEnt As Autodesk.AutoCAD.DatabaseServices.Entity = Nothing
      '
      If WrkDat.Type = 0 AndAlso GenMath.PntIsFlatX(WrkDat.VtxPts) = False Then WrkDat.Type = 3
      '
      If WrkDat.Type = 0 Then
         ' Vertex count is the upper bound plus one. HorBul, WidBeg and WidEnd are indexed with
         ' the same counter, so each must have at least that many entries.
         Dim FrtDim As Object = WrkDat.VtxPts.GetUpperBound(0) + 1
         Dim DrwPll As New Polyline(FrtDim)
         DrwPll.SetDatabaseDefaults(DatBas)
         For Ctr As Integer = 0 To FrtDim - 1
            DrwPll.AddVertexAt(Ctr, New Autodesk.AutoCAD.Geometry.Point2d(WrkDat.VtxPts(Ctr).X, WrkDat.VtxPts(Ctr).Y), WrkDat.HorBul(Ctr), WrkDat.WidBeg(Ctr), WrkDat.WidEnd(Ctr))
         Next Ctr
         ' A Width above zero sets one constant width over the per-vertex widths just added; zero
         ' keeps the per-vertex values.
         If WrkDat.Width > 0.0 Then DrwPll.ConstantWidth = WrkDat.Width
         DrwPll.Closed = WrkDat.Closed
         DrwPll.Thickness = WrkDat.Thickness
         ' The first vertex's Z becomes the elevation; the Z values of the other vertices are not
         ' used here.
         DrwPll.Elevation = WrkDat.VtxPts(0).Z
         DrwPll.Plinegen = WrkDat.LtypeGen
         NewEnt = DrwPll
      ElseIf WrkDat.Type = 1 Then
         '
         Dim FrtArc As Point3dCollection = New Point3dCollection
         For Each Pnt As GenTypeDef.PointXYZ In WrkDat.VtxPts
            FrtArc.Add(New Autodesk.AutoCAD.Geometry.Point3d(Pnt.X, Pnt.Y, Pnt.Z))
         Next Pnt
         ' Type 1 is a fit-curve 2D polyline at the first vertex's Z, with zero start and end
         ' widths and no bulge list.
         Dim DrwPll As New Polyline2d(Autodesk.AutoCAD.DatabaseServices.Poly2dType.FitCurvePoly, FrtArc, WrkDat.VtxPts(0).Z, WrkDat.Closed, 0.0, 0.0, Nothing)
         DrwPll.SetDatabaseDefaults(DatBas)
         NewEnt = DrwPll
         '
      ElseIf WrkDat.Type = 2 Then
         Dim FrtArc As Point3dCollection = New Point3dCollection
         For Each Pnt As GenTypeDef.PointXYZ In WrkDat.VtxPts
            FrtArc.Add(New Autodesk.AutoCAD.Geometry.Point3d(Pnt.X, Pnt.Y, Pnt.Z))
         Next Pnt
         ' Type 2 uses the same construction with a simple, unfitted 2D polyline.
         Dim DrwPll As New Polyline2d(Autodesk.AutoCAD.DatabaseServices.Poly2dType.SimplePoly, FrtArc, WrkDat.VtxPts(0).Z, WrkDat.Closed, 0.0, 0.0, Nothing)
         DrwPll.SetDatabaseDefaults(DatBas)
         NewEnt = DrwPll
      ElseIf WrkDat.Type = 3 Then
         Dim FrtArc As Point3dCollection = New Point3dCollection
         For Each Pnt As GenTypeDef.PointXYZ In WrkDat.VtxPts
            FrtArc.Add(New Autodesk.AutoCAD.Geometry.Point3d(Pnt.X, Pnt.Y, Pnt.Z))
         Next Pnt
         ' Type 3 keeps each vertex's own Z in a simple 3D polyline.
         Dim DrwPll As New Polyline3d(Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, FrtArc, WrkDat.Closed)
         DrwPll.SetDatabaseDefaults(DatBas)
         DrwPll.Closed = WrkDat.Closed
         NewEnt = DrwPll
      End If
      '
      NewEnt.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      ' Layer, colour and linetype are applied after the branch so every polyline type gets them
      ' the same way; the ids come from LayerCheckOidX and LtypeCheckOidX for the given names.
      NewEnt.Color = Value2Color(WrkDat.Color)
      NewEnt.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
      BlkRec.AppendEntity(NewEnt)
      TrnAct.AddNewlyCreatedDBObject(NewEnt, True)
      RetObj = NewEnt.ObjectId
      ' The ObjectId is read before disposing the managed wrapper, and that id is what the caller
      ' receives.
      NewEnt.Dispose()
      '
      Return RetObj
   End Function
   '
   Public Function PolyGetX(ObjHnd As Long, ByRef WrkDat As GenTypeDef.DsPolylineX) As Boolean
      '
      Dim RetVal As Boolean = False
      ' The transaction only reads, so it is left uncommitted and aborts on disposal without
      ' changing the drawing.
      Dim ActDrw As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
      Using TrnAct As Transaction = ActDrw.TransactionManager.StartTransaction()
         RetVal = PolyGetX(ActDrw, TrnAct, ObjHnd, WrkDat)
      End Using
      '
      Return RetVal
   End Function
   '
   Public Function PolyGetX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ObjHnd As Long, ByRef WrkDat As GenTypeDef.DsPolylineX) As Boolean
      '
      Dim RetVal As Boolean = False
      '
      Dim PllEnt As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
      ' The two True arguments open the entity even if it is erased or sits on a locked layer.
      Dim RetPll As Entity = TrnAct.GetObject(PllEnt, OpenMode.ForRead, True, True)
      If TypeOf RetPll Is Polyline Then
         Dim PllOld As Polyline = RetPll
         ' ReDim without Preserve discards whatever arrays the caller passed in and sizes all four
         ' to the vertex count.
         ReDim WrkDat.VtxPts(PllOld.NumberOfVertices - 1)
         ReDim WrkDat.HorBul(PllOld.NumberOfVertices - 1)
         ReDim WrkDat.WidBeg(PllOld.NumberOfVertices - 1)
         ReDim WrkDat.WidEnd(PllOld.NumberOfVertices - 1)
         For Ctr As Integer = 0 To PllOld.NumberOfVertices - 1
            ' GetPoint3dAt returns world points that carry the elevation in Z, which matches
            ' PolyAddX taking the elevation from the first vertex's Z.
            WrkDat.VtxPts(Ctr) = GenTypeDef.P3D2XYZ(PllOld.GetPoint3dAt(Ctr))
            WrkDat.HorBul(Ctr) = PllOld.GetBulgeAt(Ctr)
            WrkDat.WidBeg(Ctr) = PllOld.GetStartWidthAt(Ctr)
            WrkDat.WidEnd(Ctr) = PllOld.GetEndWidthAt(Ctr)
         Next Ctr
         WrkDat.Closed = PllOld.Closed
         WrkDat.Layer = PllOld.Layer
         WrkDat.Color = Color2Value(PllOld.Color)
         WrkDat.Linetype = PllOld.Linetype
         WrkDat.LtypeGen = PllOld.Plinegen
         WrkDat.Thickness = PllOld.Thickness
         WrkDat.Type = 0
         '
         Try
            ' If reading ConstantWidth raises an AutoCAD exception, the catch below swallows it
            ' and WrkDat.Width keeps the value the caller passed in.
            If PllOld.ConstantWidth < Integer.MaxValue Then WrkDat.Width = PllOld.ConstantWidth
         Catch ex As Autodesk.AutoCAD.Runtime.Exception
            '
         End Try
         '
         RetVal = True
         '
      ElseIf TypeOf RetPll Is Polyline2d Then
         '
         Dim PllOld As Polyline2d = RetPll
         ' Vertices are collected from the polyline's child ObjectIds, skipping erased ones. Bulge
         ' and width arrays are created zero-filled with the same length so callers can index them
         ' as with lightweight data. Fit-curve 2D polylines are also reported as Type 2.
         Dim VtxAry As New List(Of GenTypeDef.PointXYZ)
         For Each PllVtx As ObjectId In PllOld
            If Not PllVtx.IsErased Then
               ' Here erased vertices are not opened, because the loop has already filtered them
               ' out.
               Using RetVtx As Vertex2d = TrnAct.GetObject(PllVtx, OpenMode.ForRead, False, True)
                  VtxAry.Add(GenTypeDef.P3D2XYZ(RetVtx.Position))
               End Using
            End If
         Next PllVtx
         WrkDat.VtxPts = VtxAry.ToArray
         ReDim WrkDat.HorBul(VtxAry.Count - 1)
         ReDim WrkDat.WidBeg(VtxAry.Count - 1)
         ReDim WrkDat.WidEnd(VtxAry.Count - 1)
         WrkDat.Closed = PllOld.Closed
         WrkDat.Layer = PllOld.Layer
         WrkDat.Color = Color2Value(PllOld.Color)
         WrkDat.Linetype = PllOld.Linetype
         WrkDat.LtypeGen = False
         WrkDat.Thickness = 0
         WrkDat.Width = 0
         WrkDat.Type = 2
         '
         RetVal = True
         '
      ElseIf TypeOf RetPll Is Polyline3d Then
         '
         Dim PllOld As Polyline3d = RetPll
         ' Same collection as the 2D case, but using PolylineVertex3d children and reporting Type
         ' 3.
         Dim VtxAry As New List(Of GenTypeDef.PointXYZ)
         For Each PllVtx As ObjectId In PllOld
            If Not PllVtx.IsErased Then
               Using RetVtx As PolylineVertex3d = TrnAct.GetObject(PllVtx, OpenMode.ForRead, False, True)
                  VtxAry.Add(GenTypeDef.P3D2XYZ(RetVtx.Position))
               End Using
            End If
         Next PllVtx
         WrkDat.VtxPts = VtxAry.ToArray
         ReDim WrkDat.HorBul(VtxAry.Count - 1)
         ReDim WrkDat.WidBeg(VtxAry.Count - 1)
         ReDim WrkDat.WidEnd(VtxAry.Count - 1)
         WrkDat.Closed = PllOld.Closed
         WrkDat.Layer = PllOld.Layer
         WrkDat.Color = Color2Value(PllOld.Color)
         WrkDat.Linetype = PllOld.Linetype
         WrkDat.LtypeGen = False
         WrkDat.Thickness = 0
         WrkDat.Width = 0
         WrkDat.Type = 3
         '
         RetVal = True
         '
      End If
      ' The handle is stored even when the entity is not a polyline and the function returns
      ' False.
      WrkDat.Handle = ObjHnd
      '
      Return RetVal
   End Function
   '
   Public Sub PolySetElevX(ObjHnd As Long, SetElv As Double)
      '
      Dim ActDrw As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
      Using TrnAct As Transaction = ActDrw.TransactionManager.StartTransaction()
         Dim PllEnt As ObjectId = ActDrw.GetObjectId(False, New Handle(ObjHnd), 0)
         ' The cast accepts only a lightweight Polyline, because only that type has a single
         ' Elevation.
         Dim PllOld As Polyline = TrnAct.GetObject(PllEnt, OpenMode.ForWrite)
         PllOld.Elevation = SetElv
         TrnAct.Commit()
      End Using
      '
   End Sub
   '
   Public Function PolyUpdateX(ObjHnd As Long, UpdDat As GenTypeDef.DsPolylineX) As Boolean
      '
      Dim RetVal As Boolean = False
      '
      If UpdDat.VtxPts.Length > 1 Then
         ' Fewer than two points returns False without opening a transaction.
         Dim ActDrw As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
         Using TrnAct As Transaction = ActDrw.TransactionManager.StartTransaction()
            Dim PllEnt As ObjectId = ActDrw.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim RetPll As Entity = TrnAct.GetObject(PllEnt, OpenMode.ForWrite)
            If TypeOf RetPll Is Polyline Then
               Dim PllOld As Polyline = RetPll
               ' VtxDif resizes the polyline before points are written. With 5 existing vertices
               ' and 3 new points, VtxDif is 2 and vertex 0 is removed twice. With 2 existing and
               ' 4 new, two placeholder vertices are inserted at index 0; every vertex is then
               ' overwritten by the next loop.
               Dim VtxDif As Integer = PllOld.NumberOfVertices - UpdDat.VtxPts.Length
               For Ctr As Integer = 0 To Math.Abs(VtxDif) - 1
                  If VtxDif > 0 Then
                     PllOld.RemoveVertexAt(0)
                  ElseIf VtxDif < 0 Then
                     PllOld.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d(0, 0), 0, 0, 0)
                  End If
               Next Ctr
               For Ctr As Integer = 0 To UpdDat.VtxPts.Length - 1
                  PllOld.SetPointAt(Ctr, New Autodesk.AutoCAD.Geometry.Point2d(UpdDat.VtxPts(Ctr).X, UpdDat.VtxPts(Ctr).Y))
                  ' HorBul, WidBeg and WidEnd must be at least as long as VtxPts, because they
                  ' share the counter.
                  PllOld.SetBulgeAt(Ctr, UpdDat.HorBul(Ctr))
                  PllOld.SetStartWidthAt(Ctr, UpdDat.WidBeg(Ctr))
                  PllOld.SetEndWidthAt(Ctr, UpdDat.WidEnd(Ctr))
               Next Ctr
               PllOld.Elevation = UpdDat.VtxPts(0).Z
               PllOld.Closed = UpdDat.Closed
               RetVal = True
            ElseIf TypeOf RetPll Is Polyline2d Then
               ' 2D and 3D polylines are rebuilt rather than edited: all live vertices are erased,
               ' then one vertex per point is appended with the polyline's colour. Bulges and
               ' widths from UpdDat are not applied here.
               Using PllOld As Polyline2d = RetPll
                  For Each PllVtx As ObjectId In PllOld
                     If Not PllVtx.IsErased Then
                        Using RetVtx As Vertex2d = TrnAct.GetObject(PllVtx, OpenMode.ForWrite)
                           RetVtx.Erase()
                        End Using
                     End If
                  Next PllVtx
                  For Each VtxPnt As GenTypeDef.PointXYZ In UpdDat.VtxPts
                     Using NewVtx As New Vertex2d
                        NewVtx.Position = New Autodesk.AutoCAD.Geometry.Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z)
                        NewVtx.Color = PllOld.Color
                        PllOld.AppendVertex(NewVtx)
                        ' AppendVertex links the vertex to its polyline before the transaction
                        ' registers it as new.
                        TrnAct.AddNewlyCreatedDBObject(NewVtx, True)
                     End Using
                  Next VtxPnt
                  PllOld.Closed = UpdDat.Closed
               End Using
               RetVal = True
            ElseIf TypeOf RetPll Is Polyline3d Then
               ' Same rebuild for 3D polylines using PolylineVertex3d, keeping each point's own Z.
               Using PllOld As Polyline3d = RetPll
                  For Each PllVtx As ObjectId In PllOld
                     If Not PllVtx.IsErased Then
                        Using RetVtx As PolylineVertex3d = TrnAct.GetObject(PllVtx, OpenMode.ForWrite)
                           RetVtx.Erase()
                        End Using
                     End If
                  Next PllVtx
                  For Each VtxPnt As GenTypeDef.PointXYZ In UpdDat.VtxPts
                     Using NewVtx As New Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d
                        NewVtx.Position = New Autodesk.AutoCAD.Geometry.Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z)
                        NewVtx.Color = PllOld.Color
                        PllOld.AppendVertex(NewVtx)
                        TrnAct.AddNewlyCreatedDBObject(NewVtx, True)
                     End Using
                  Next VtxPnt
                  PllOld.Closed = UpdDat.Closed
               End Using
               RetVal = True
            End If
            ' Commit runs even when the entity was none of the three polyline types; nothing was
            ' changed then and False is returned.
            TrnAct.Commit()
         End Using
      End If
      '
      Return RetVal
   End Function
   '
   Public Function ObjBoundingBoxX(ObjHnd As Long, ByRef MinPnt As GenTypeDef.PointXYZ, ByRef MaxPnt As GenTypeDef.PointXYZ) As Boolean
      '
      Dim RetBox As Boolean = False
      '
      Dim ActDrw As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
      Using TrnAct As Transaction = ActDrw.TransactionManager.StartTransaction()
         ' Read-only wrapper: the transaction is never committed, and MinPnt and MaxPnt are
         ' written only when the returned extents are valid.
         Dim ChkOid As ObjectId = ActDrw.GetObjectId(False, New Handle(ObjHnd), 0)
         Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead)
         '
         Dim RetDat As DsExtents = ObjBoundingBoxX(ActDrw, TrnAct, ChkOid)
         If RetDat.IsValid Then
            MinPnt = RetDat.MinPnt
            MaxPnt = RetDat.MaxPnt
            RetBox = True
         End If
         '
      End Using
      '
      Return RetBox
   End Function
   '
   Public Function ObjBoundingBoxX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ChkOid As ObjectId) As DsExtents
      '
      Dim ChkEnt As Entity = TrnAct.GetObject(ChkOid, OpenMode.ForRead, False, True)
      ' GeometricExtents is in world coordinates. If it raises an AutoCAD exception, the catch
      ' below returns a default DsExtents, which the wrapper tests through IsValid.
      Try
         Dim ObjMin As GenTypeDef.PointXYZ
         Dim ObjMax As GenTypeDef.PointXYZ
         ObjMin.X = ChkEnt.GeometricExtents.MinPoint.X
         ObjMin.Y = ChkEnt.GeometricExtents.MinPoint.Y
         ObjMin.Z = ChkEnt.GeometricExtents.MinPoint.Z
         ObjMax.X = ChkEnt.GeometricExtents.MaxPoint.X
         ObjMax.Y = ChkEnt.GeometricExtents.MaxPoint.Y
         ObjMax.Z = ChkEnt.GeometricExtents.MaxPoint.Z
         '
         Return New DsExtents(ObjMin, ObjMax)
      Catch ex As Autodesk.AutoCAD.Runtime.Exception
         Return New DsExtents
      End Try
      '
   End Function
   '
End Module
