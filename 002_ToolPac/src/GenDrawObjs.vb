' Converts lists of drawing-data records (arcs, circles, faces, hatches, images, inserts, lines,
' mtext, points, polylines, splines) into Teigha entities appended to one block table record. The
' first DbDrawObjects overload owns the whole run: it switches the working database, opens its own
' transaction, attaches hyperlinks and extended data, optionally accumulates geometric extents and
' drives a progress bar, then commits and returns handle values. The second overload works inside
' a transaction the caller already holds and returns object ids only. Module-level flags
' ExtentsCheck and ProgressBar must be set before a run, and ExtentMin/ExtentMax are read after
' it. The private builders each create one entity, apply layer, color and linetype, append it and
' register it with the transaction.
Imports System.Math
Imports System.IO
Imports Teigha.Core
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

'***********************************************************************************************************************
Public Module GenDrawObjs
   ''' <summary>
   ''' Shared by every call of the first overload until the ProgressBar property changes it.
   ''' </summary>
   Private UsePrg As Boolean = True     'True=Use ProgressBar
   Private MinPnt As GenTypeDef.PointXYZ
   Private MaxPnt As GenTypeDef.PointXYZ
   '***********************************************************************************************************************
   ''' <summary>Output Listed Drawing Objects to DrwBase {DrwSpc}</summary>
   Public Function DbDrawObjects(ByRef DatBas As Database, ByVal DrwSpc As String, ByVal ObjCol As List(Of Object), Optional ByVal AppNam As String = "DSMW_XDATA") As List(Of Long)
      Dim BlkRec As BlockTableRecord
      Dim PrvDbs As Database
      Dim NumObj As Long
      Dim PerLst, PerCur As Integer
      Dim XdaLst As List(Of String)
      Dim ObjOid As Long
      Dim OidLst As New List(Of Long)
      Dim ObjDat As Object

      ' The working database is switched to DatBas for the run and put back in the Finally block,
      ' even when the transaction throws.
      PrvDbs = HostApplicationServices.WorkingDatabase      'PrevDbs
      HostApplicationServices.WorkingDatabase() = DatBas    'SetDbs

      Try
      Using TrnAct = DatBas.TransactionManager.StartTransaction
         ' Opens the space named DrwSpc for write so every builder can append to the same record.
         BlkRec = GenOther.GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
         NumObj = 0
         ' The bar has 100 steps, so it is driven by whole-percent changes rather than by item
         ' count.
         If UsePrg = True Then   'InitProg
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Generating:", 100)
         End If

         ' ObjDat is typed Object, so ObjDat.XdaLst below is late-bound: every item must expose an
         ' XdaLst member or a MissingMemberException is raised.
         For Each ObjDat In ObjCol
            ' An item matching no case keeps -1, and that value still goes into the result list.
            ObjOid = -1

            ' Select Case True runs only the first case whose TypeOf test succeeds.
            Select Case True
               Case TypeOf ObjDat Is GenTypeDef.DsArcX
                  ' Handle.Value turns the ObjectId into a long handle that stays meaningful after
                  ' the transaction ends.
                  ObjOid = ArcAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsArcX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsCircleX
                  ObjOid = CircleAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsCircleX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsFaceX
                  ObjOid = FaceAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsFaceX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsHatchX
                  ObjOid = HatchAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsHatchX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsImageX
                  ObjOid = GenOther.ImageAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsImageX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsInsertX
                  ObjOid = GenOther.InsertAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsInsertX), Nothing).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsLineX
                  ObjOid = GenOther.LineAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsLineX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsMtextX
                  ObjOid = GenOther.MtextAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsMtextX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsPointX
                  ObjOid = GenOther.PointAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsPointX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsPolylineX
                  ObjOid = GenOther.PolyAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsPolylineX)).Handle.Value
               Case TypeOf ObjDat Is GenTypeDef.DsSplineX
                  ObjOid = SplineAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjDat, GenTypeDef.DsSplineX)).Handle.Value
            End Select

            ' A missing or empty list writes neither hyperlinks nor extended data.
            If ObjDat.XdaLst IsNot Nothing Then
               If ObjDat.XdaLst.Count > 0 Then
                  Dim XdaDel As New List(Of String)
                  ' DirectCast does not copy, so the removals below change the caller's own list.
                  XdaLst = DirectCast(ObjDat.XdaLst, List(Of String))
                  For Each XdaItm As String In XdaLst    'ProcXdaStr
                     ' Entries starting with "<HYPERLINK>" become hyperlinks instead of extended
                     ' data. They must hold at least one "¦" separator, or HypLst(1) throws. E.g.
                     ' "<HYPERLINK>¦C:\docs\plan.pdf" gives Name "C:\docs\plan.pdf" and
                     ' SubLocation and Description "plan".
                     If XdaItm.StartsWith("<HYPERLINK>") = True Then
                        Dim HypLst As List(Of String) = New List(Of String)(XdaItm.Split(CChar("¦")))
                        ' The stored handle is turned back into an ObjectId to open the new entity
                        ' for write.
                        Dim HypOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjOid), 0)
                        Using HypCol As Teigha.DatabaseServices.HyperLinkCollection =
                           (DirectCast(TrnAct.GetObject(HypOid, OpenMode.ForWrite), Entity)).Hyperlinks
                           Using NewHyp As New HyperLink()
                              NewHyp.Name = HypLst(1)
                              NewHyp.SubLocation = Path.GetFileNameWithoutExtension(HypLst(1))
                              NewHyp.Description = NewHyp.SubLocation
                              HypCol.Add(NewHyp)
                           End Using
                        End Using
                        ' Matches are collected and removed after the loop because removing from a
                        ' list inside its own For Each throws InvalidOperationException.
                        XdaDel.Add(XdaItm)
                     End If
                  Next
                  For Each XdaDlt As String In XdaDel
                     ' Remove drops the first equal string, and each duplicate appears in XdaDel
                     ' once per occurrence, so every hyperlink entry is removed.
                     XdaLst.Remove(XdaDlt)
                  Next

                  ' Failures here are echoed and swallowed, so the remaining objects are still
                  ' built and committed.
                  Try
                     Dim EntOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjOid), 0)
                     Dim EntDbo As DBObject = TrnAct.GetObject(EntOid, OpenMode.ForWrite)
                     Dim AppTbl As RegAppTable =
                           DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable)
                     ' An application name must be registered in the RegAppTable before extended
                     ' data can use it. The table is only upgraded to write when a record has to
                     ' be added.
                     If AppTbl.Has(AppNam) = False Then
                        Using AppRec As New RegAppTableRecord
                           AppRec.Name = AppNam
                           AppTbl.UpgradeOpen()
                           AppTbl.Add(AppRec)
                           TrnAct.AddNewlyCreatedDBObject(AppRec, True)
                        End Using
                     End If

                     Using ResBuf As ResultBuffer = New ResultBuffer()
                        ' Group code 1001 with the application name must lead the buffer. Each
                        ' remaining string follows as a 1000 string value. If every entry was a
                        ' hyperlink, only the name is written.
                        ResBuf.Add(New TypedValue(1001, AppNam))
                        For XdaCnt As Integer = 0 To XdaLst.Count - 1
                           ResBuf.Add(New TypedValue(1000, XdaLst(XdaCnt)))
                        Next
                        EntDbo.XData = ResBuf
                     End Using

                  Catch ex As Exception
                     SupExtEditor.EchoString(SupExtEditor.ActEdt, "Exception: " + ex.ToString(), True)
                  End Try
               End If
            End If

            ' The first item starts the extents and later ones are unioned in. NumObj counts every
            ' item, so the reset happens only on the first item of a run.
            If ExtChk = True Then   'ExtentsCheck (if asked)
               Dim EntOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjOid), 0)
               Dim EntEnt As Entity = DirectCast(TrnAct.GetObject(EntOid, OpenMode.ForRead), Entity)
               If NumObj = 0 Then
                  ExtDat = EntEnt.GeometricExtents
               Else
                  ExtDat.AddExtents(EntEnt.GeometricExtents)
               End If
            End If
            OidLst.Add(ObjOid)
            If UsePrg = True Then   'ProgressBar
               ' Rounds to the nearest even integer. With 200 items, NumObj 1 gives 0.5, which
               ' rounds to 0 (no bump), and NumObj 2 gives 1, which bumps. The bar advances only
               ' when the percentage rises, so it moves at most about 100 times.
               PerCur = CInt((NumObj / ObjCol.Count) * 100)
               If PerCur > PerLst Then
                  SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                  PerLst = PerCur
               End If
            End If
            NumObj += 1
         Next

         If UsePrg = True Then   'EndProg
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
         End If

         ' DoEvents lets the message show before a possibly long commit.
         SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False) : SupGenSystem.DoEvents()
         TrnAct.Commit()
         SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True) : SupGenSystem.DoEvents()
      End Using

      Finally
      HostApplicationServices.WorkingDatabase() = PrvDbs    'ResetDbs
      End Try
      Return OidLst
   End Function

   ''' <summary>
   ''' Uses the caller's transaction and block record. It switches no database and writes no
   ''' extended data, hyperlinks, extents or progress. Items of unlisted types add nothing, so the
   ''' result can be shorter than ObjCol.
   ''' </summary>
   Public Function DbDrawObjects(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal ObjCol As List(Of Object)) As ObjectIdCollection
      Dim OidAdd As ObjectIdCollection = New ObjectIdCollection()

      For Each ObjDat In ObjCol
         Select Case True
            Case TypeOf ObjDat Is GenTypeDef.DsArcX
               Dim ArcDat As GenTypeDef.DsArcX = DirectCast(ObjDat, GenTypeDef.DsArcX)
               OidAdd.Add(ArcAddX(DatBas, TrnAct, BlkRec, ArcDat))
            Case TypeOf ObjDat Is GenTypeDef.DsCircleX
               Dim CrcDat As GenTypeDef.DsCircleX = DirectCast(ObjDat, GenTypeDef.DsCircleX)
               OidAdd.Add(CircleAddX(DatBas, TrnAct, BlkRec, CrcDat))
            Case TypeOf ObjDat Is GenTypeDef.DsFaceX
               Dim FacDat As GenTypeDef.DsFaceX = DirectCast(ObjDat, GenTypeDef.DsFaceX)
               OidAdd.Add(FaceAddX(DatBas, TrnAct, BlkRec, FacDat))
            Case TypeOf ObjDat Is GenTypeDef.DsHatchX
               Dim HchDat As GenTypeDef.DsHatchX = DirectCast(ObjDat, GenTypeDef.DsHatchX)
               OidAdd.Add(HatchAddX(DatBas, TrnAct, BlkRec, HchDat))
            Case TypeOf ObjDat Is GenTypeDef.DsImageX
               Dim ImgDat As GenTypeDef.DsImageX = DirectCast(ObjDat, GenTypeDef.DsImageX)
               OidAdd.Add(GenOther.ImageAddX(DatBas, TrnAct, BlkRec, ImgDat))
            Case TypeOf ObjDat Is GenTypeDef.DsInsertX
               Dim InsDat As GenTypeDef.DsInsertX = DirectCast(ObjDat, GenTypeDef.DsInsertX)
               OidAdd.Add(GenOther.InsertAddX(DatBas, TrnAct, BlkRec, InsDat, Nothing))
            Case TypeOf ObjDat Is GenTypeDef.DsLineX
               Dim LinDat As GenTypeDef.DsLineX = DirectCast(ObjDat, GenTypeDef.DsLineX)
               OidAdd.Add(GenOther.LineAddX(DatBas, TrnAct, BlkRec, LinDat))
            Case TypeOf ObjDat Is GenTypeDef.DsMtextX
               Dim MtxDat As GenTypeDef.DsMtextX = DirectCast(ObjDat, GenTypeDef.DsMtextX)
               OidAdd.Add(GenOther.MtextAddX(DatBas, TrnAct, BlkRec, MtxDat))
            Case TypeOf ObjDat Is GenTypeDef.DsPointX
               Dim PntDat As GenTypeDef.DsPointX = DirectCast(ObjDat, GenTypeDef.DsPointX)
               OidAdd.Add(GenOther.PointAddX(DatBas, TrnAct, BlkRec, PntDat))
            Case TypeOf ObjDat Is GenTypeDef.DsPolylineX
               Dim PlyDat As GenTypeDef.DsPolylineX = DirectCast(ObjDat, GenTypeDef.DsPolylineX)
               OidAdd.Add(GenOther.PolyAddX(DatBas, TrnAct, BlkRec, PlyDat))
            Case TypeOf ObjDat Is GenTypeDef.DsSplineX
               Dim SplDat As GenTypeDef.DsSplineX = DirectCast(ObjDat, GenTypeDef.DsSplineX)
               OidAdd.Add(SplineAddX(DatBas, TrnAct, BlkRec, SplDat))
         End Select
      Next
      Return OidAdd
   End Function

   ''' <summary>
   ''' When True, the first overload accumulates the union of all created entities' geometric
   ''' extents into ExtDat.
   ''' </summary>
   Public Property ExtentsCheck() As Boolean
      Get
         Return ExtChk
      End Get
      Set(value As Boolean)
         ExtChk = value
      End Set
   End Property
   Private ExtChk As Boolean
   ''' <summary>
   ''' Keeps the extents from the last run made with ExtentsCheck on; ExtentMin and ExtentMax report
   ''' its corners as PointXYZ.
   ''' </summary>
   Private ExtDat As Extents3d
   Public ReadOnly Property ExtentMin() As GenTypeDef.PointXYZ
      Get
         Return GenTypeDef.P3D2XYZ(ExtDat.MinPoint)
      End Get
   End Property
   Public ReadOnly Property ExtentMax() As GenTypeDef.PointXYZ
      Get
         Return GenTypeDef.P3D2XYZ(ExtDat.MaxPoint)
      End Get
   End Property
   '***********************************************************************************************************************
   Public Property ProgressBar() As Boolean
      Get
         Return UsePrg
      End Get
      Set(value As Boolean)
         UsePrg = value
      End Set
   End Property
   '***********************************************************************************************************************
   'SubRoutines************************************************************************************************************
   '***********************************************************************************************************************
   Private Function ArcAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As GenTypeDef.DsArcX) As ObjectId
      Dim ObjOid As ObjectId = ObjectId.Null
      Dim ArcObj As Arc = Nothing
      Dim VcrNrm As New Vector3d(0, 0, 1)
      Dim PntCen As New Point3d(WrkDat.CenPnt.X, WrkDat.CenPnt.Y, WrkDat.CenPnt.Z)
      ' Any angle pair summing to zero (both zero, or 0.5 and -0.5) makes the angles come from the
      ' begin and end points around the center instead.
      If WrkDat.BegAng + WrkDat.EndAng = 0 Then
         ' Arc angles run counterclockwise from start to end, so a clockwise arc from BegPnt to
         ' EndPnt is built starting at the EndPnt angle.
         If WrkDat.ClkWis = True Then
            ArcObj = New Arc(
               PntCen,
               VcrNrm,
               WrkDat.Radius,
               SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(WrkDat.CenPnt), GenTypeDef.XYZ2P3D(WrkDat.EndPnt)),
               SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(WrkDat.CenPnt), GenTypeDef.XYZ2P3D(WrkDat.BegPnt))
            )
         Else
            ArcObj = New Arc(
               PntCen,
               VcrNrm,
               WrkDat.Radius,
               SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(WrkDat.CenPnt), GenTypeDef.XYZ2P3D(WrkDat.BegPnt)),
               SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(WrkDat.CenPnt), GenTypeDef.XYZ2P3D(WrkDat.EndPnt))
            )
         End If
      Else
         ' Explicit angles are passed unchanged as start and end.
         ArcObj = New Arc(PntCen, VcrNrm, WrkDat.Radius, WrkDat.BegAng, WrkDat.EndAng)
      End If

      ' Database defaults are applied first so the layer, color and linetype set next override
      ' them.
      ArcObj.SetDatabaseDefaults(DatBas)
      ArcObj.LayerId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      ArcObj.Color = GenOther.Value2Color(WrkDat.Color)
      ArcObj.LinetypeId = GenOther.LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
      BlkRec.AppendEntity(ArcObj)
      TrnAct.AddNewlyCreatedDBObject(ArcObj, True)

      ' The id is read before Dispose so the return value comes from the appended object.
      ObjOid = ArcObj.ObjectId : ArcObj.Dispose()
      Return ObjOid
   End Function
   ''' <summary>
   ''' Builds a circle with normal +Z and the record's thickness, then returns its object id.
   ''' </summary>
   Private Function CircleAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As GenTypeDef.DsCircleX) As ObjectId
      Dim ObjOid As ObjectId = ObjectId.Null
      Dim VcrNrm As New Vector3d(0, 0, 1)
      Dim PntCen As New Point3d(WrkDat.CenPnt.X, WrkDat.CenPnt.Y, WrkDat.CenPnt.Z)
      Dim CirObj As New Circle(PntCen, VcrNrm, WrkDat.Radius)

      CirObj.SetDatabaseDefaults(DatBas)
      CirObj.LayerId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      CirObj.Color = GenOther.Value2Color(WrkDat.Color)
      CirObj.LinetypeId = GenOther.LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
      CirObj.Thickness = WrkDat.Thickness
      BlkRec.AppendEntity(CirObj)
      TrnAct.AddNewlyCreatedDBObject(CirObj, True)

      Return CirObj.ObjectId
   End Function
   ''' <summary>
   ''' Builds a four-corner face with all edges visible; only layer and color are applied, with no
   ''' database defaults or linetype.
   ''' </summary>
   Private Function FaceAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As GenTypeDef.DsFaceX) As ObjectId
      Dim ObjOid As ObjectId = ObjectId.Null
      Dim VtxPt1 As New Point3d(WrkDat.CorPt1.X, WrkDat.CorPt1.Y, WrkDat.CorPt1.Z)
      Dim VtxPt2 As New Point3d(WrkDat.CorPt2.X, WrkDat.CorPt2.Y, WrkDat.CorPt2.Z)
      Dim VtxPt3 As New Point3d(WrkDat.CorPt3.X, WrkDat.CorPt3.Y, WrkDat.CorPt3.Z)
      Dim VtxPt4 As New Point3d(WrkDat.CorPt4.X, WrkDat.CorPt4.Y, WrkDat.CorPt4.Z)
      Dim FacObj As New Face(VtxPt1, VtxPt2, VtxPt3, VtxPt4, True, True, True, True)
      FacObj.LayerId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      FacObj.Color = GenOther.Value2Color(WrkDat.Color)
      BlkRec.AppendEntity(FacObj)
      TrnAct.AddNewlyCreatedDBObject(FacObj, True)
      Return FacObj.ObjectId
   End Function
   ''' <summary>
   ''' Builds closed polylines from point lists, tagging each as outer ("O") or inner ("I"). It adds
   ''' existing boundary entities given by handle, then hatches them with outer boundaries as
   ''' external loops. It returns ObjectId.Null when there is no outer boundary or the hatch fails.
   ''' </summary>
   Private Function HatchAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As GenTypeDef.DsHatchX) As ObjectId
      Dim HchOid As ObjectId = ObjectId.Null
      Dim HndRmv As New ObjectIdCollection
      Dim HndAdd As New ObjectIdCollection
      Dim LayOid As ObjectId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      Dim PtsLst As New List(Of KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ)))

      ' BndPts takes precedence and PtsOut/PtsInn are ignored. BndPts is copied, but PtsOut/PtsInn
      ' lists are used as-is, so trimming their closing point changes the caller's lists.
      If WrkDat.BndPts IsNot Nothing Then   'FixRef
         PtsLst.Add(New KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ))("O", New List(Of GenTypeDef.PointXYZ)(WrkDat.BndPts)))
      Else
         If WrkDat.PtsOut IsNot Nothing Then
            For Each PntOut As List(Of GenTypeDef.PointXYZ) In WrkDat.PtsOut
               PtsLst.Add(New KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ))("O", PntOut))
            Next
         End If
         If WrkDat.PtsInn IsNot Nothing Then
            For Each PntInn As List(Of GenTypeDef.PointXYZ) In WrkDat.PtsInn
               PtsLst.Add(New KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ))("I", PntInn))
            Next
         End If
      End If

      For Each PtsEnt As KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ)) In PtsLst
         Dim PtsTmp As List(Of GenTypeDef.PointXYZ) = PtsEnt.Value
         ' A closing point equal to the first within 1e-8 is dropped because Closed=True closes
         ' the shape. E.g. (0,0),(1,0),(1,1),(0,1),(0,0) leaves four vertices. An empty list
         ' throws here.
         If GenMath.PntEqualX(PtsTmp(PtsTmp.Count - 1), PtsTmp(0), False, 0.00000001) = True Then  'RmvDplPts
            PtsTmp.RemoveAt(PtsTmp.Count - 1)
         End If
         Using PlyObj As New Polyline(PtsTmp.Count)
            PlyObj.SetDatabaseDefaults(DatBas)
            PlyObj.Normal = Vector3d.ZAxis
            For PtsCnt As Integer = 0 To PtsTmp.Count - 1
               ' Only X and Y are used, with a bulge of 0 for straight segments; height comes from
               ' Elevation.
               PlyObj.AddVertexAt(PtsCnt, New Point2d(PtsTmp(PtsCnt).X, PtsTmp(PtsCnt).Y), 0.0, -1, -1)
            Next
            PlyObj.Closed = True
            PlyObj.LayerId = LayOid
            PlyObj.Color = GenOther.Value2Color(WrkDat.Color)
            PlyObj.Elevation = WrkDat.Elevation
            ' Boundaries with zero area (fewer than three distinct points or collinear) are never
            ' appended and so form no loop.
            If PlyObj.Area > 0 Then
               Dim NewOid As ObjectId = BlkRec.AppendEntity(PlyObj)
               TrnAct.AddNewlyCreatedDBObject(PlyObj, True)

               Select Case PtsEnt.Key
                  Case "O" : HndRmv.Add(NewOid)
                  Case "I" : HndAdd.Add(NewOid)
               End Select
            End If
         End Using
      Next

      ' Existing entities named by handle join the outer and inner loops without being created
      ' here.
      If WrkDat.HndOut IsNot Nothing Then
         For Each HndOut As Long In WrkDat.HndOut
            HndRmv.Add(DatBas.GetObjectId(False, New Handle(HndOut), 0))
         Next
      End If
      If WrkDat.HndInn IsNot Nothing Then
         For Each HndInn As Long In WrkDat.HndInn
            HndAdd.Add(DatBas.GetObjectId(False, New Handle(HndInn), 0))
         Next
      End If

      If HndRmv.Count > 0 Then
         Dim HchObj As New Hatch()
         HchObj.SetDatabaseDefaults(DatBas)
         HchObj.LayerId = LayOid
         HchObj.Color = GenOther.Value2Color(WrkDat.Color)
         HchObj.Normal = Vector3d.ZAxis
         HchObj.Elevation = WrkDat.Elevation
         ' The pattern is set again after angle and scale are assigned, so those values apply to
         ' the pattern definition.
         If SupExtEditor.VersionNum(SupExtEditor.ActEdt) >= 18.1 Then
            HchObj.SetHatchPattern(HatchPatternType.PreDefined, WrkDat.HpName)
         End If
         ' Solid fills have no angle, scale or spacing, so these are set only for patterns.
         If WrkDat.HpName.ToUpper <> "SOLID" Then
            If WrkDat.HpAngle <> HchObj.PatternAngle Then HchObj.PatternAngle = WrkDat.HpAngle
            HchObj.PatternScale = WrkDat.HpScale
            HchObj.PatternDouble = WrkDat.HpDouble
            HchObj.PatternSpace = WrkDat.HpScale
         End If
         HchObj.SetHatchPattern(HatchPatternType.PreDefined, WrkDat.HpName)
         Try
            BlkRec.AppendEntity(HchObj)
            TrnAct.AddNewlyCreatedDBObject(HchObj, True)
            ' Associativity is set after the hatch is in the database and before any loop is
            ' appended.
            HchObj.Associative = WrkDat.UseAssoc

            For Each RmvOid As ObjectId In HndRmv
               ' Each boundary object becomes its own loop.
               Dim OidTmp As New ObjectIdCollection(New ObjectId() {RmvOid})
               HchObj.AppendLoop(HatchLoopTypes.External, OidTmp)
            Next

            If HndAdd.Count > 0 Then
               For Each AddOid As ObjectId In HndAdd
                  Dim OidTmp As New ObjectIdCollection(New ObjectId() {AddOid})
                  HchObj.AppendLoop(HatchLoopTypes.Default, OidTmp)
               Next
            End If

            ' Computes the fill geometry from the loops appended above.
            HchObj.EvaluateHatch(True)

            ' When boundaries are not retained, generated and handle-supplied boundaries are both
            ' erased after evaluation.
            If WrkDat.BndRetain = False Then
               For Each RmvOid As ObjectId In HndRmv
                  TrnAct.GetObject(RmvOid, OpenMode.ForWrite).Erase()
               Next

               For Each AddOid As ObjectId In HndAdd
                  TrnAct.GetObject(AddOid, OpenMode.ForWrite).Erase()
               Next
            End If

            HchOid = HchObj.ObjectId

         Catch ex As Teigha.Runtime.Exception
            ' The hatch is erased only if it was already appended. Boundaries appended earlier
            ' stay, and Null is returned.
            If HchObj.ObjectId.IsNull = False Then HchObj.Erase()
            SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.ToString, True)
         End Try
      End If

      Return HchOid
   End Function
   ''' <summary>
   ''' Builds a cubic (order 4) spline through the fit points with zero tolerance, so the curve
   ''' passes through each point.
   ''' </summary>
   Private Function SplineAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As GenTypeDef.DsSplineX) As ObjectId
      Dim ObjOid As ObjectId = ObjectId.Null
      Dim VtxPts As New Point3dCollection
      For Each VtxPnt As GenTypeDef.PointXYZ In WrkDat.VtxPts 'BldPntCol
         VtxPts.Add(New Point3d(VtxPnt.X, VtxPnt.Y, VtxPnt.Z))
      Next
      Dim SplObj As New Spline(VtxPts, 4, 0.0) 'Order:4=Cubic
      SplObj.SetDatabaseDefaults(DatBas)
      SplObj.LayerId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
      SplObj.Color = GenOther.Value2Color(WrkDat.Color)
      SplObj.LinetypeId = GenOther.LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
      BlkRec.AppendEntity(SplObj)
      TrnAct.AddNewlyCreatedDBObject(SplObj, True)

      Return SplObj.ObjectId
   End Function
   '***********************************************************************************************************************
End Module
'***********************************************************************************************************************
