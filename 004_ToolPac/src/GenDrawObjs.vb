' Builds AutoCAD entities in a named drawing space from a list of in-memory shape descriptions
' (arcs, circles, faces, hatches, splines and others), dispatching each one by its runtime type to
' a matching private *AddX builder. The first DbDrawObjects overload owns the whole job: it
' switches the working database, opens and commits one transaction, moves hyperlink entries out of
' each object's xdata list, attaches the remaining xdata, optionally grows a shared extents box
' and drives a progress meter. The second overload only dispatches inside a transaction and block
' record the caller already holds, and leaves committing to the caller. Module-level state links
' the calls: set ExtentsCheck before calling the first overload, then read ExtentMin and ExtentMax
' afterwards.
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module GenDrawObjs
  'FrmCop Copy Draw Object

  Private MinPnt As PointXYZ
  Private MaxPnt As PointXYZ
  Private ExtChk As Boolean
  ''' <summary>
  ''' Running bounding box of every entity drawn by the last extents-checked call, seeded from the
  ''' first object and widened by each later one; it is meaningful only after such a call has drawn
  ''' at least one object.
  ''' </summary>
  Private ExtDat As Extents3d
  ''' <summary>
  ''' Shared switch read by the first DbDrawObjects overload; set it through the ProgressBar
  ''' property.
  ''' </summary>
  Private UsePrg As Boolean = True  'Active Use Progress
  ''' <summary>
  ''' Returns the handle value of each created entity, in input order, one per element of ObjCol; an
  ''' element matching none of the tested types contributes -1. Every element must expose an XdaLst
  ''' member, because it is read late-bound on each object.
  ''' </summary>
  Function DbDrawObjects(ByRef DatBas As Database, ByVal DrwSpc As String, ByVal ObjCol As List(Of Object), Optional AppNam As String = "DSMW_XDATA") As List(Of Long)

    DbDrawObjects = New List(Of Long)
    Dim BlkRec As BlockTableRecord
    Dim NewHdl As Long
    Dim CurPct As Integer
    Dim LasPct As Integer
    Dim WrkHdl As Long

    'Copy object to AutoCad-Db
    Dim TmpDbs As Database = HostApplicationServices.WorkingDatabase
    ' Makes DatBas the working database for the whole build, so code that reads
    ' HostApplicationServices.WorkingDatabase sees the target drawing; the Finally block restores
    ' the previous database even when an exception escapes.
    HostApplicationServices.WorkingDatabase = DatBas
    Try

    'Start an AutoCAD-transaction
    Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
      ' All entities land in this one block record, opened for write under the same transaction,
      ' so nothing is visible to other code until the commit.
      BlkRec = GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)
      NewHdl = 0

      'Open Progress Meter ---------------
      If UsePrg Then ProgressInit(ActEdt(), "Generating:", 100)
      '------------------------------------

      For Each ObjAct In ObjCol
        ' The type tests are independent Ifs rather than an ElseIf chain, so the last matching
        ' test wins; WrkHdl is then turned back into an ObjectId for the xdata, hyperlink and
        ' extents steps.
        WrkHdl = -1
        If TypeOf ObjAct Is DsArcX Then WrkHdl = ArcAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsArcX)).Handle.Value
        If TypeOf ObjAct Is DsCircleX Then WrkHdl = CircleAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsCircleX)).Handle.Value
        If TypeOf ObjAct Is DsFaceX Then WrkHdl = FaceAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsFaceX)).Handle.Value
        If TypeOf ObjAct Is DsHatchX Then WrkHdl = HatchAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsHatchX)).Handle.Value
        If TypeOf ObjAct Is DsImageX Then WrkHdl = ImageAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsImageX)).Handle.Value
        If TypeOf ObjAct Is DsInsertX Then WrkHdl = InsertAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsInsertX), Nothing).Handle.Value
        If TypeOf ObjAct Is DsLineX Then WrkHdl = LineAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsLineX)).Handle.Value
        If TypeOf ObjAct Is DsMtextX Then WrkHdl = MtextAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsMtextX)).Handle.Value
        If TypeOf ObjAct Is DsPointX Then WrkHdl = PointAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsPointX)).Handle.Value
        If TypeOf ObjAct Is DsPolylineX Then WrkHdl = PolyAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsPolylineX)).Handle.Value
        If TypeOf ObjAct Is DsSplineX Then WrkHdl = SplineAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsSplineX)).Handle.Value

        ' Hyperlink entries are collected first and removed afterwards, because removing them from
        ' XdaLst while the For Each still walks it would break the enumeration.
        If ObjAct.XdaLst IsNot Nothing AndAlso ObjAct.XdaLst.Count > 0 Then

          Dim HypDelLst As New List(Of String)
          Dim XdaLst As List(Of String) = CType(ObjAct.XdaLst, List(Of String))
          Dim DrwObjId As ObjectId
          Dim DrwObjWrk As DBObject
          'Move hyperlinks as there is no add-class for hyperlinks as we get with xdata
          For Each HypTxt In XdaLst
            If HypTxt.StartsWith("<HYPERLINK>") Then
              ' The entry is split on the broken-bar character and element 1 is the link target;
              ' for example "<HYPERLINK>¦C:\docs\plan.pdf" gives Name "C:\docs\plan.pdf" and
              ' SubLocation and Description "plan".
              Dim WrkStrLst As New List(Of String)(HypTxt.Split(CChar("¦"))) 'add Hyperlink
              Dim HypObjId As ObjectId = DatBas.GetObjectId(False, New Handle(WrkHdl), 0)
              Using DrwHypWrk As HyperLinkCollection = CType(TrnAct.GetObject(HypObjId, OpenMode.ForWrite), Entity).Hyperlinks
                Using HypWrk As New HyperLink
                  HypWrk.Name = WrkStrLst(1)
                  HypWrk.SubLocation = IO.Path.GetFileNameWithoutExtension(WrkStrLst(1))
                  HypWrk.Description = HypWrk.SubLocation
                  DrwHypWrk.Add(HypWrk)
                End Using
              End Using
              'remember to remove from Xdata
              HypDelLst.Add(HypTxt)
            End If
          Next
          'Remove hyperlinks from Xdata
          For Each HypDelObj As String In HypDelLst
            ' This removes entries from the object's own list, so the caller's XdaLst no longer
            ' holds the hyperlink lines after the call.
            XdaLst.Remove(HypDelObj)
          Next

          'Add remaining xdata to the drawing object
          DrwObjId = DatBas.GetObjectId(False, New Handle(WrkHdl), 0)
          DrwObjWrk = TrnAct.GetObject(DrwObjId, OpenMode.ForWrite)
          Try
            ' An xdata application name must be registered in the RegApp table before xdata can
            ' carry it, so the table is upgraded to write and extended only when the name is
            ' absent.
            Dim DrwRegApp As RegAppTable = CType(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable)
            'add regapp if no exists
            If DrwRegApp.Has(AppNam) = False Then
              Using RegAppNew As New RegAppTableRecord
                RegAppNew.Name = AppNam
                DrwRegApp.UpgradeOpen()
                DrwRegApp.Add(RegAppNew)
                TrnAct.AddNewlyCreatedDBObject(RegAppNew, True)
              End Using
            End If
            'add xdata to drawing object
            Using RstBuf As New ResultBuffer
              ' Group code 1001 opens the application's xdata block and each following 1000 code
              ' carries one text string, in list order. Assigning XData replaces any existing
              ' xdata the entity holds under this application name.
              RstBuf.Add(New TypedValue(1001, CObj(AppNam))) 'Xdata start
              For IX3 As Integer = 0 To XdaLst.Count - 1
                RstBuf.Add(New TypedValue(1000, CObj(XdaLst(IX3)))) 'Xdata text
              Next
              DrwObjWrk.XData = RstBuf
            End Using
          Catch ex As System.Exception
            ' Xdata failures are only echoed, so the entity is still kept and its handle is still
            ' returned.
            EchoString(ActEdt(), "Exception: " + ex.ToString, True)
          End Try
        End If

        If ExtChk Then
          Dim DrwObjId As ObjectId = DatBas.GetObjectId(False, New Handle(WrkHdl), 0)
          Dim DrwObjBox As Entity = CType(TrnAct.GetObject(DrwObjId, OpenMode.ForRead), Entity)
          ' NewHdl is really a zero-based object counter, so the first object replaces whatever
          ' box a previous call left and each later object widens it.
          If NewHdl = 0 Then
            ExtDat = DrwObjBox.GeometricExtents
          Else
            ExtDat.AddExtents(DrwObjBox.GeometricExtents)
          End If
        End If
        DbDrawObjects.Add(WrkHdl)

        ' Progress bar
        If UsePrg Then
          ' The percentage is taken before the counter is incremented and the meter is bumped only
          ' when the rounded value rises; with 200 objects, index 1 gives 0.5, which CInt rounds
          ' to 0, and index 2 gives 1, which causes the first bump.
          CurPct = CInt(NewHdl / ObjCol.Count * 100)
          If CurPct > LasPct Then
            ProgressBump(ActEdt())
            LasPct = CurPct
          End If
        End If
        NewHdl += 1

      Next ObjAct

      'Close Progressbar
      If UsePrg Then ProgressStop(ActEdt())

      EchoString(ActEdt(), "DS> Committing Transaction ... ", False)
      DoEvents()
      ' A single commit covers all the entities, the new RegApp record, and all the xdata and
      ' hyperlinks; if any exception escapes the loop, the Using disposes the transaction without
      ' a commit and nothing is kept.
      TrnAct.Commit()
      EchoString(ActEdt(), "DS> Committing Transaction ... Done.", True)
      DoEvents()

    End Using 'Transaction

    Finally
    HostApplicationServices.WorkingDatabase = TmpDbs  'Changes back to the active database
    End Try

  End Function

  ''' <summary>
  ''' Caller-owned variant: it writes into the given block record under the given transaction and
  ''' never commits. It adds no xdata, hyperlinks, extents or progress, does not test for DsInsertX,
  ''' and skips unmatched elements instead of recording a placeholder.
  ''' </summary>
  Function DbDrawObjects(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal ObjCol As List(Of Object)) As ObjectIdCollection

    DbDrawObjects = New ObjectIdCollection

    For Each ObjAct In ObjCol
      If TypeOf ObjAct Is DsArcX Then DbDrawObjects.Add(ArcAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsArcX)))
      If TypeOf ObjAct Is DsCircleX Then DbDrawObjects.Add(CircleAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsCircleX)))
      If TypeOf ObjAct Is DsFaceX Then DbDrawObjects.Add(FaceAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsFaceX)))
      If TypeOf ObjAct Is DsHatchX Then DbDrawObjects.Add(HatchAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsHatchX)))
      If TypeOf ObjAct Is DsImageX Then DbDrawObjects.Add(ImageAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsImageX)))
      If TypeOf ObjAct Is DsLineX Then DbDrawObjects.Add(LineAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsLineX)))
      If TypeOf ObjAct Is DsMtextX Then DbDrawObjects.Add(MtextAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsMtextX)))
      If TypeOf ObjAct Is DsPointX Then DbDrawObjects.Add(PointAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsPointX)))
      If TypeOf ObjAct Is DsPolylineX Then DbDrawObjects.Add(PolyAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsPolylineX)))
      If TypeOf ObjAct Is DsSplineX Then DbDrawObjects.Add(SplineAddX(DatBas, TrnAct, BlkRec, DirectCast(ObjAct, DsSplineX)))
    Next ObjAct

  End Function

  ''' <summary>
  ''' Turns on extents accumulation in the first DbDrawObjects overload; it must be set before that
  ''' call for ExtentMin and ExtentMax to reflect its entities.
  ''' </summary>
  Public Property ExtentsCheck As Boolean
    Get
      ExtentsCheck = ExtChk
    End Get
    Set(value As Boolean)
      ExtChk = value
    End Set
  End Property

  ''' <summary>
  ''' Reads the shared box as it is at the time of the call, so a later extents-checked call
  ''' overwrites what this returns.
  ''' </summary>
  Public ReadOnly Property ExtentMin As PointXYZ
    Get
      ExtentMin = P3D2XYZ(ExtDat.MinPoint)
    End Get
  End Property

  Public ReadOnly Property ExtentMax As PointXYZ
    Get
      ExtentMax = P3D2XYZ(ExtDat.MaxPoint)
    End Get
  End Property

#Region "Procedures"

  Public Property ProgressBar() As Boolean
    Get
      Return UsePrg
    End Get
    Set(ByVal value As Boolean)
      UsePrg = value
    End Set
  End Property

  ''' <summary>
  ''' Arc angles from the data are used directly unless both are zero, in which case they are
  ''' derived from the centre toward the stored begin and end points.
  ''' </summary>
  Private Function ArcAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsArcX) As ObjectId

    ArcAddX = ObjectId.Null
    Dim ArcPrp As Arc = Nothing
    Dim NorVct As New Vector3d(0, 0, 1)
    Dim CenPnt As New Point3d(WrkDat.CenPnt.X, WrkDat.CenPnt.Y, WrkDat.CenPnt.Z)

    ' The test is on the sum, so only paired zero angles (Dxf 50 and 51) choose the point-derived
    ' path.
    If WrkDat.BegAng + WrkDat.EndAng = 0.0 Then 'Dxf 50 and 51 is 0.0
      ' AutoCAD arcs always run counterclockwise from start angle to end angle, so a clockwise arc
      ' is built by swapping its end and begin points.
      If WrkDat.ClkWis Then
        ArcPrp = New Arc(CenPnt, NorVct, WrkDat.Radius, AngleMath(XYZ2P3D(WrkDat.CenPnt), XYZ2P3D(WrkDat.EndPnt)), AngleMath(XYZ2P3D(WrkDat.CenPnt), XYZ2P3D(WrkDat.BegPnt)))
      Else
        ArcPrp = New Arc(CenPnt, NorVct, WrkDat.Radius, AngleMath(XYZ2P3D(WrkDat.CenPnt), XYZ2P3D(WrkDat.BegPnt)), AngleMath(XYZ2P3D(WrkDat.CenPnt), XYZ2P3D(WrkDat.EndPnt)))
      End If
    Else
      ArcPrp = New Arc(CenPnt, NorVct, WrkDat.Radius, WrkDat.BegAng, WrkDat.EndAng)
    End If

    ArcPrp.SetDatabaseDefaults(DatBas)
    ArcPrp.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
    ArcPrp.Color = Value2Color(WrkDat.Color)
    ArcPrp.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
    BlkRec.AppendEntity(ArcPrp)
    TrnAct.AddNewlyCreatedDBObject(ArcPrp, True)
    ArcAddX = ArcPrp.ObjectId
    ' The ObjectId is captured before Dispose, because the id stays valid after the managed
    ' wrapper is released.
    ArcPrp.Dispose()
    Return ArcAddX

  End Function

  Private Function CircleAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsCircleX) As ObjectId

    CircleAddX = ObjectId.Null
    Dim NorVct As New Vector3d(0, 0, 1)
    Dim CenPnt As New Point3d(WrkDat.CenPnt.X, WrkDat.CenPnt.Y, WrkDat.CenPnt.Z)
    ' The normal is fixed to +Z, so the circle always lies in a plane parallel to XY at the
    ' centre's Z.
    Dim CrcPrp As New Circle(CenPnt, NorVct, WrkDat.Radius)
    CrcPrp.SetDatabaseDefaults(DatBas)
    CrcPrp.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
    CrcPrp.Color = Value2Color(WrkDat.Color)
    CrcPrp.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
    CrcPrp.Thickness = WrkDat.Thickness
    BlkRec.AppendEntity(CrcPrp)
    TrnAct.AddNewlyCreatedDBObject(CrcPrp, True)
    Return CrcPrp.ObjectId

  End Function

  Private Function FaceAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsFaceX) As ObjectId

    FaceAddX = ObjectId.Null
    Dim Cor1Pnt As New Point3d(WrkDat.CorPt1.X, WrkDat.CorPt1.Y, WrkDat.CorPt1.Z)
    Dim Cor2Pnt As New Point3d(WrkDat.CorPt2.X, WrkDat.CorPt2.Y, WrkDat.CorPt2.Z)
    Dim Cor3Pnt As New Point3d(WrkDat.CorPt3.X, WrkDat.CorPt3.Y, WrkDat.CorPt3.Z)
    Dim Cor4Pnt As New Point3d(WrkDat.CorPt4.X, WrkDat.CorPt4.Y, WrkDat.CorPt4.Z)
    ' The four True flags make all four edges visible.
    Dim FacPrp As New Face(Cor1Pnt, Cor2Pnt, Cor3Pnt, Cor4Pnt, True, True, True, True)
    FacPrp.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
    FacPrp.Color = Value2Color(WrkDat.Color)
    BlkRec.AppendEntity(FacPrp)
    TrnAct.AddNewlyCreatedDBObject(FacPrp, True)
    Return FacPrp.ObjectId

  End Function

  ''' <summary>
  ''' Boundary loops come either from point lists, which become temporary closed polylines, or from
  ''' handles of existing entities. The hatch is built only when at least one outer loop exists;
  ''' otherwise ObjectId.Null is returned.
  ''' </summary>
  Private Function HatchAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsHatchX) As ObjectId

    HatchAddX = ObjectId.Null
    Dim TmpOut As New ObjectIdCollection 'temp for hatch outer retaind hatch pattern (bnd problems)
    Dim TmpInn As New ObjectIdCollection
    Dim LayOid As ObjectId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)

    Dim OutPtsOutLst As New List(Of KeyValuePair(Of String, List(Of PointXYZ)))
    ' BndPts, when present, is copied as the single outer loop, and PtsOut and PtsInn are then
    ' ignored entirely.
    If WrkDat.BndPts IsNot Nothing Then
      OutPtsOutLst.Add(New KeyValuePair(Of String, List(Of PointXYZ))("O", New List(Of PointXYZ)(WrkDat.BndPts))) 'Create the bnd as outer
    Else
      If WrkDat.PtsOut IsNot Nothing Then
        For Each OutLst In WrkDat.PtsOut
          OutPtsOutLst.Add(New KeyValuePair(Of String, List(Of PointXYZ))("O", OutLst)) 'Add the outers
        Next OutLst
      End If
      If WrkDat.PtsInn IsNot Nothing Then
        For Each InnLst In WrkDat.PtsInn
          OutPtsOutLst.Add(New KeyValuePair(Of String, List(Of PointXYZ))("I", InnLst)) 'Add the inners
        Next InnLst
      End If
    End If

    For Each OutPtsObjAct In OutPtsOutLst
      Dim OutPtsLst As List(Of PointXYZ) = OutPtsObjAct.Value
      ' A last point that repeats the first within 1e-8 is dropped, because Closed = True already
      ' joins them; for PtsOut and PtsInn this removes the point from the caller's own list.
      If PntEqualX(OutPtsLst(OutPtsLst.Count - 1), OutPtsLst(0), False, 0.00000001) Then OutPtsLst.RemoveAt(OutPtsLst.Count - 1)
      Using PlyTmp As New Polyline(OutPtsLst.Count)
        PlyTmp.SetDatabaseDefaults(DatBas)
        PlyTmp.Normal = Vector3d.ZAxis
        For IX As Integer = 0 To OutPtsLst.Count - 1
          ' Only X and Y are used; the Z of each point is replaced by the single Elevation of the
          ' hatch data.
          PlyTmp.AddVertexAt(IX, New Point2d(OutPtsLst(IX).X, OutPtsLst(IX).Y), 0.0, -1.0, -1.0)
        Next IX
        PlyTmp.Closed = True  'allways close ?
        PlyTmp.LayerId = LayOid
        PlyTmp.Color = Value2Color(WrkDat.Color)
        PlyTmp.Elevation = CDbl(WrkDat.Elevation) 'do we have odd values as 1e30 or something similar

        ' Degenerate loops, such as collinear or repeated points, have zero area and are never
        ' added to the drawing or used as loops.
        If PlyTmp.Area > 0 Then

          Dim TmpOid As ObjectId = BlkRec.AppendEntity(PlyTmp) 'Add the entity
          TrnAct.AddNewlyCreatedDBObject(PlyTmp, True) 'Tally the new entity

          Select Case OutPtsObjAct.Key
            Case "O" : TmpOut.Add(TmpOid)
            Case "I" : TmpInn.Add(TmpOid)
          End Select
        End If
      End Using
    Next OutPtsObjAct

    'Add Hatch-Edge-Outer-Handles if any
    If WrkDat.HndOut IsNot Nothing Then
      For Each HndAct In WrkDat.HndOut
        ' Handles refer to entities already in DatBas; they are treated exactly like the generated
        ' polylines, including erasure below.
        TmpOut.Add(DatBas.GetObjectId(False, New Handle(HndAct), 0))
      Next HndAct
    End If

    'Add Hatch-Edge-Inner-Handles if any
    If WrkDat.HndInn IsNot Nothing Then
      For Each HndAct In WrkDat.HndInn
        TmpInn.Add(DatBas.GetObjectId(False, New Handle(HndAct), 0))
      Next HndAct
    End If

    ' A hatch needs at least one external loop, so inner loops or handles alone produce no hatch.
    If TmpOut.Count > 0 Then 'Any outer edges
      Dim HchPrp As New Hatch
      HchPrp.SetDatabaseDefaults(DatBas)
      HchPrp.LayerId = LayOid
      HchPrp.Color = Value2Color(WrkDat.Color)
      HchPrp.Normal = Vector3d.ZAxis  'allways XY-layer ?
      HchPrp.Elevation = CDbl(WrkDat.Elevation) 'do we have odd values as 1e30 or something similar

      'Add the new object to the block table record and the transaction
      'Set the hatch pattern and origin
      'Associate the hatch with the boundary, if requested
      'Evaluate the hatch
      If VersionNum(ActEdt()) >= 18.1 Then
        HchPrp.SetHatchPattern(HatchPatternType.PreDefined, WrkDat.HpName)
      End If

      'setting Solid-Attribute here as, if a patter change from solid to non-solid and back to solid
      'the patterparameters will be reset (dxf-pointer to null) and Autocad will crash by AddLoop
      If WrkDat.HpName.ToUpper <> "SOLID" Then
        ' The pattern is set here once before the scale, angle, double and spacing values are
        ' applied, and again afterwards so the pattern definition takes them into account;
        ' PatternSpace takes the HpScale value.
        If WrkDat.HpAngle <> HchPrp.PatternAngle Then HchPrp.PatternAngle = WrkDat.HpAngle
        HchPrp.PatternScale = CDbl(WrkDat.HpScale)
        HchPrp.PatternDouble = WrkDat.HpDouble
        HchPrp.PatternSpace = CDbl(WrkDat.HpScale)
      End If
      HchPrp.SetHatchPattern(HatchPatternType.PreDefined, WrkDat.HpName)

      Try 'A few hatches do still get stack in TrustedPoint filepath
        ' perhaps the saves above get a bit deeper in the processtime

        BlkRec.AppendEntity(HchPrp)
        ' The hatch must already be database-resident before Associative is set and loops are
        ' appended, which is why those steps follow AddNewlyCreatedDBObject.
        TrnAct.AddNewlyCreatedDBObject(HchPrp, True)

        'Associate the hatch with the boundary, if requested
        HchPrp.Associative = WrkDat.UseAssoc

        'get an outerboundary
        'Add OuterBoundaries (has to be framed as collection, even if only 1)
        For Each HchOut As ObjectId In TmpOut
          Dim TmpCol As New ObjectIdCollection(New ObjectId() {HchOut})
          ' Each outer id becomes its own External loop, so several outer boundaries give several
          ' separate hatched regions.
          HchPrp.AppendLoop(HatchLoopTypes.External, TmpCol)
        Next HchOut

        'Add InnerBoundaries (if any)
        If TmpInn.Count > 0 Then
          For Each HchInn As ObjectId In TmpInn
            ' Create our polyline vertex collection
            Dim TmpCol As New ObjectIdCollection(New ObjectId() {HchInn})
            ' Inner ids are appended as Default loops, and island detection then decides how they
            ' cut the outer regions.
            HchPrp.AppendLoop(HatchLoopTypes.Default, TmpCol)
          Next HchInn
        End If

        ' The hatch fill is computed from the loops here, so the boundaries must not be erased
        ' before this call.
        HchPrp.EvaluateHatch(True)

        ' Unless BndRetain is set, every boundary is erased after evaluation, including entities
        ' supplied through HndOut and HndInn, which leaves the hatch with no boundary objects.
        If Not WrkDat.BndRetain Then
          For Each HchOutEra As ObjectId In TmpOut
            TrnAct.GetObject(HchOutEra, OpenMode.ForWrite).Erase()
          Next HchOutEra
          For Each HchInnEra As ObjectId In TmpInn
            TrnAct.GetObject(HchInnEra, OpenMode.ForWrite).Erase()
          Next HchInnEra
        End If

        HatchAddX = HchPrp.ObjectId

      Catch ex As Autodesk.AutoCAD.Runtime.Exception
        EchoString(ActEdt(), ex.ToString(), True)
        ' The exception is rethrown after echoing, so in the first DbDrawObjects overload the
        ' whole transaction is discarded.
        Throw

      End Try

    End If

  End Function

  Private Function SplineAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ByVal WrkDat As DsSplineX) As ObjectId

    SplineAddX = ObjectId.Null
    Dim SplVtx As New Point3dCollection
    For Each Pnt3DPt In WrkDat.VtxPts
      SplVtx.Add(New Point3d(Pnt3DPt.X, Pnt3DPt.Y, Pnt3DPt.Z))
    Next Pnt3DPt
    ' The vertices are used as fit points for a spline of order 4 (cubic), and zero fit tolerance
    ' makes the curve pass through every point.
    Dim SplFit As New Spline(SplVtx, 4, 0.0)
    SplFit.SetDatabaseDefaults(DatBas)
    SplFit.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
    SplFit.Color = Value2Color(WrkDat.Color)
    SplFit.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
    BlkRec.AppendEntity(SplFit)
    TrnAct.AddNewlyCreatedDBObject(SplFit, True)
    Return SplFit.ObjectId

  End Function

#End Region

End Module
