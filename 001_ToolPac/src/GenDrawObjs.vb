' Turns lists of drawing-description objects (DsArcX, DsLineX and the like) into Teigha entities
' appended to a block table record, picking one builder per kind from each item's runtime type.
' The overload that takes a space name runs the whole job itself. It makes the target the working
' database, opens and commits its own transaction, shows progress, attaches hyperlinks and XData,
' and can gather extents into module state that ExtentMin and ExtentMax read back. The other
' overload only does the dispatch inside the caller's transaction. ExtentsCheck and ProgressBar
' affect a run only if set before it, and DbZoomExtents separately fits the active model-space
' viewport to the database extents.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports GenTypeDef

Public Module GenDrawObjs
#Region "---Drawing Objects"

    Private MinPnt As PointXYZ
    Private MaxPnt As PointXYZ
    ''' <summary>
    ''' When True, the space-name overload of DbDrawObjects merges the geometric extents of every
    ''' entity it adds into ExtDat. Set it through ExtentsCheck.
    ''' </summary>
    Private ExtChk As Boolean
    ''' <summary>
    ''' Kept at module level so the result outlives the call and can be read through ExtentMin and
    ''' ExtentMax. The first entity of each checked run overwrites it, so it never mixes extents
    ''' from two runs.
    ''' </summary>
    Private ExtDat As Extents3d
    ''' <summary>
    ''' True by default, so a run shows a progress bar unless ProgressBar was set to False first.
    ''' </summary>
    Private UsePrg As Boolean = True

    ''------------------------------------------------------------------------------------------------
    ''    Add geometry to database
    ''------------------------------------------------------------------------------------------------
    ''
    Function DbDrawObjects(ByRef DatBas As Database,
                           ByVal DrwSpc As String,
                           ByVal ObjCol As List(Of Object),
                           Optional ByVal AppNam As String = "DSMW_XDATA") As List(Of Long)
        ''routine purpose is to draw sets of objects into database
        ''   limited to poly objects holding background and hatching

        ''------------------------------------------------------------------------------------------------
        ''    Initial values
        ''------------------------------------------------------------------------------------------------
        Dim IntOut As List(Of Long) = New List(Of Long) ''function return object

        ' Draws ObjCol into the named space of DatBas within one transaction and returns the
        ' handle value of each added entity, in input order. DatBas becomes the working database
        ' for the run so that any code reading the working database acts on it. The Finally block
        ' restores the saved database even when drawing throws.
        Dim DbsOld As Database = HostApplicationServices.WorkingDatabase() ''original database
        HostApplicationServices.WorkingDatabase = DatBas
        Try

        ''------------------------------------------------------------------------------------------------
        ''    draw object collection
        ''------------------------------------------------------------------------------------------------
        ''
        Using TrnLoc As Transaction = DatBas.TransactionManager.StartTransaction()
            ''
            Dim BlkRec As BlockTableRecord = GenOther.GetBlockRecordX(DatBas, TrnLoc, DrwSpc, OpenMode.ForWrite)

            ' Holds the new entity's handle value, not its ObjectId. Later steps turn it back into
            ' an ObjectId through DatBas.GetObjectId whenever they need to reopen the entity.
            Dim LstIdx As Long
            ' Starts at 0, so the first bump needs the computed percentage to reach at least 1.
            Dim IdxPrv As Integer
            Dim IdxNow As Integer
            Dim ObjCnt As Long
            ''   -----------------------------------------------------------------------------------------------
            ''   draw objects
            ''
            ObjCnt = 0
            ' The bar is given 100 steps and is bumped at most once per object, whenever the whole
            ' percentage rises.
            If UsePrg = True Then
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Generating:", 100) ''set progress bar
            End If
            For Each DrwObj As Object In ObjCol
                ' Objects of any type not tested below add no entity, and -1 is placed in the
                ' result for them.
                LstIdx = -1 ''object id of entity added
                ' The TypeOf chain stops at the first match. Each builder returns an ObjectId, and
                ' its Handle.Value is what goes into LstIdx.
                If TypeOf DrwObj Is DsArcX Then
                    Dim DsArc As DsArcX
                    DsArc = DrwObj
                    LstIdx = ArcAddX(DatBas, TrnLoc, BlkRec, DsArc).Handle.Value
                ElseIf TypeOf DrwObj Is DsCircleX Then
                    Dim DsCir As DsCircleX
                    DsCir = DrwObj
                    LstIdx = CircleAddX(DatBas, TrnLoc, BlkRec, DsCir).Handle.Value
                ElseIf TypeOf DrwObj Is DsFaceX Then
                    Dim DsFac As DsFaceX
                    DsFac = DrwObj
                    LstIdx = FaceAddX(DatBas, TrnLoc, BlkRec, DsFac).Handle.Value
                ElseIf TypeOf DrwObj Is DsHatchX Then
                    Dim DsHat As DsHatchX
                    DsHat = DrwObj
                    LstIdx = HatchAddX(DatBas, TrnLoc, BlkRec, DsHat).Handle.Value
                ElseIf TypeOf DrwObj Is DsImageX Then
                    Dim DsImg As DsImageX
                    DsImg = DrwObj
                    LstIdx = ZalvaVio.GenOther.ImageAddX(DatBas, TrnLoc, BlkRec, DsImg).Handle.Value
                ElseIf TypeOf DrwObj Is DsInsertX Then
                    Dim DsIns As DsInsertX
                    DsIns = DrwObj
                    LstIdx = ZalvaVio.GenOther.InsertAddX(DatBas, TrnLoc, BlkRec, DsIns, Nothing).Handle.Value
                ElseIf TypeOf DrwObj Is DsLineX Then
                    Dim DsLin As DsLineX
                    DsLin = DrwObj
                    LstIdx = GenOther.LineAddX(DatBas, TrnLoc, BlkRec, DsLin).Handle.Value
                ElseIf TypeOf DrwObj Is DsMtextX Then
                    Dim DsMtx As DsMtextX
                    DsMtx = DrwObj
                    LstIdx = GenOther.MtextAddX(DatBas, TrnLoc, BlkRec, DsMtx).Handle.Value
                ElseIf TypeOf DrwObj Is DsPointX Then
                    Dim DsPnt As DsPointX
                    DsPnt = DrwObj
                    LstIdx = GenOther.PointAddX(DatBas, TrnLoc, BlkRec, DsPnt).Handle.Value
                ElseIf TypeOf DrwObj Is DsPolylineX Then
                    Dim DsPly As DsPolylineX
                    DsPly = DrwObj
                    LstIdx = GenOther.PolyAddX(DatBas, TrnLoc, BlkRec, DsPly).Handle.Value
                ElseIf TypeOf DrwObj Is DsSplineX Then
                    Dim DsPly As DsSplineX
                    DsPly = DrwObj
                    LstIdx = SplineAddX(DatBas, TrnLoc, BlkRec, DsPly).Handle.Value
                End If

                ''   check if any xdata found
                If DrwObj.XdaLst IsNot Nothing Then
                    If DrwObj.XdaLst.Count > 0 Then
                        ''   find any hyperlink to the back
                        Dim NamLst As List(Of String)
                        ' Hyperlink entries are gathered in NamLst and removed only after the loop
                        ' below ends, because removing items from HypLst while enumerating it
                        ' would throw.
                        Dim HypLst As List(Of String)
                        NamLst = New List(Of String)
                        HypLst = DrwObj.XdaLst

                        For Each StrHyp As String In HypLst
                            ' Each entry is split on the broken bar, and field 1 is the link
                            ' target. For "<HYPERLINK>¦C:\docs\plan.pdf", Name is
                            ' "C:\docs\plan.pdf" and SubLocation and Description are both "plan".
                            ' An entry without a separator has no field 1 and throws.
                            If StrHyp.StartsWith("<HYPERLINK>") = True Then
                                ''   found, extract list
                                Dim WrkLst As List(Of String)
                                WrkLst = New List(Of String)(StrHyp.Split("¦"c))
                                ''   attach hyperlink to the object
                                Dim EntLoc As Entity
                                Dim IdHypObj As ObjectId
                                ' Only the handle value was kept, so the entity is found again by
                                ' handle and opened for write before its hyperlink collection can
                                ' change.
                                IdHypObj = DatBas.GetObjectId(False, New Handle(LstIdx), 0)
                                EntLoc = CType(TrnLoc.GetObject(IdHypObj, OpenMode.ForWrite), Entity)
                                Using HypCol As HyperLinkCollection = EntLoc.Hyperlinks
                                    Using HypLnk As HyperLink = New HyperLink
                                        With HypLnk
                                            .Name = WrkLst(1)
                                            .SubLocation = Path.GetFileNameWithoutExtension(WrkLst(1))
                                            .Description = .SubLocation
                                        End With
                                        HypCol.Add(HypLnk)
                                    End Using
                                End Using
                                ' The whole original string is recorded, so the removal below
                                ' matches the entry exactly.
                                NamLst.Add(StrHyp)
                            End If
                        Next
                        ''
                        For Each StrHyp As String In NamLst
                            HypLst.Remove(StrHyp)
                        Next
                        ''   write out leftover data
                        Dim IdObjId As ObjectId
                        Dim EntDwg As DBObject
                        ' A failure while writing XData is echoed and does not stop the loop. The
                        ' transaction is still committed with whatever was added.
                        Try
                        IdObjId = DatBas.GetObjectId(False, New Handle(LstIdx), 0)
                        EntDwg = TrnLoc.GetObject(IdObjId, OpenMode.ForWrite)
                        ''   create registry for the application
                            ' The table is opened for read and upgraded only when the name must be
                            ' added. XData under an application name can be set only after that
                            ' name is registered here.
                            Dim AppTab As RegAppTable = CType(TrnLoc.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If AppTab.Has(AppNam) = False Then
                                Using AppRec As RegAppTableRecord = New RegAppTableRecord
                                    AppRec.Name = AppNam
                                    AppTab.UpgradeOpen()
                                    AppTab.Add(AppRec)
                                    TrnLoc.AddNewlyCreatedDBObject(AppRec, True)
                                End Using
                            End If
                            ''   write data to object
                            Using ResBuf As ResultBuffer = New ResultBuffer
                                ' Group code 1001 names the registered application and must come
                                ' before that application's data. Each 1000 entry that follows is
                                ' one plain string.
                                ResBuf.Add(New TypedValue(CType(1001, Int16), AppNam))
                                ' Only entries left after the hyperlink removal are written. If
                                ' every entry was a hyperlink, the XData holds just the
                                ' application name.
                                For Idx As Integer = 0 To HypLst.Count - 1
                                    ResBuf.Add(New TypedValue(CType(1000, Int16), HypLst.Item(Idx)))
                                Next
                                ' Assigning XData replaces any XData already stored on the entity
                                ' under this application name.
                                EntDwg.XData = ResBuf
                            End Using
                        Catch ex As System.Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Exception: " & ex.ToString(), True)
                        End Try
                    End If
                End If

                ''   get extents of entities if requested
                ''   -----------------------------------------------------------------------------------------------
                If ExtChk = True Then
                    Dim EntAdd As Entity
                    Dim IdObjId As ObjectId
                    IdObjId = DatBas.GetObjectId(False, New Handle(LstIdx), 0)
                    ' Opened for read only, because the extents are merely read.
                    EntAdd = CType(TrnLoc.GetObject(IdObjId, OpenMode.ForRead), Entity)
                    ' ObjCnt is 0 only for the first object of this call. Its extents replace
                    ' whatever an earlier run left in ExtDat, and every later entity enlarges that
                    ' box.
                    If ObjCnt = 0 Then
                        ExtDat = EntAdd.GeometricExtents
                    Else
                        ExtDat.AddExtents(EntAdd.GeometricExtents)
                    End If
                End If
                ''   -----------------------------------------------------------------------------------------------
                ''
                IntOut.Add(LstIdx)

                ''   progress check
                ''   -----------------------------------------------------------------------------------------------
                If UsePrg = True Then
                    ' ObjCnt is the zero-based index, counted before it is incremented. With 250
                    ' objects, index 2 gives 0.8, which rounds to 1 and so bumps the bar. With 10
                    ' objects, every index from 1 to 9 raises the percentage by 10, giving 9 bumps
                    ' in all. The loop body runs only when ObjCol is not empty, so the division
                    ' never uses a zero count.
                    IdxNow = CType(ObjCnt / ObjCol.Count * 100, Integer)
                    If IdxNow > IdxPrv Then
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        IdxPrv = IdxNow
                    End If
                End If
                ' Incremented last, so both the extents test and the percentage above see the
                ' zero-based index.
                ObjCnt += 1
            Next
            If UsePrg = True Then
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt) ''end progress bar
            End If

            ''commit changes
            ''-----------------------------------------------------------------------------------------------
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
            DoEvents()
            ' The new entities, hyperlinks, XData and any new application record become part of
            ' the database only here. If anything above throws, the Using block disposes the
            ' transaction without committing it, and every change from this call is discarded.
            TrnLoc.Commit()
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
            DoEvents()
        End Using

        Finally
        ''   set old database
        HostApplicationServices.WorkingDatabase = DbsOld
        End Try
        ''------------------------------------------------------------------------------------------------
        ''    cleanup
        ''------------------------------------------------------------------------------------------------
        ''
        Return IntOut
    End Function

    ''------------------------------------------------------------------------------------------------
    ''    Add geometry to database
    ''------------------------------------------------------------------------------------------------
    ''
    Function DbDrawObjects(ByRef DatBas As Database,
                           ByRef TrnAct As Transaction,
                           ByRef BlkRec As BlockTableRecord,
                           ByVal ObjCol As List(Of Object)) As ObjectIdCollection
        ''routine purpose is to draw sets of objects into database
        ''   limited to poly objects holding background and hatching

        Dim IdsDrw As ObjectIdCollection = New ObjectIdCollection ''object id of return object

        ' The caller owns the transaction and the commit. There is no progress bar, extents
        ' tracking, hyperlink or XData handling here. Only the types listed below add an id, so
        ' the result can be shorter than ObjCol.
        For Each DrwObj As Object In ObjCol
            ' Returns ObjectIds rather than handle values. HatchAddX returns ObjectId.Null when it
            ' adds no hatch, and that value goes to IdsDrw.Add like any other.
            If TypeOf DrwObj Is DsArcX Then
                Dim DsArc As DsArcX
                DsArc = DrwObj
                IdsDrw.Add(ArcAddX(DatBas, TrnAct, BlkRec, DsArc))
            ElseIf TypeOf DrwObj Is DsCircleX Then
                Dim DsCir As DsCircleX
                DsCir = DrwObj
                IdsDrw.Add(CircleAddX(DatBas, TrnAct, BlkRec, DsCir))
            ElseIf TypeOf DrwObj Is DsFaceX Then
                Dim DsFac As DsFaceX
                DsFac = DrwObj
                IdsDrw.Add(FaceAddX(DatBas, TrnAct, BlkRec, DsFac))
            ElseIf TypeOf DrwObj Is DsHatchX Then
                Dim DsHat As DsHatchX
                DsHat = DrwObj
                IdsDrw.Add(HatchAddX(DatBas, TrnAct, BlkRec, DsHat))
            ElseIf TypeOf DrwObj Is DsImageX Then
                Dim DsImg As DsImageX
                DsImg = DrwObj
                IdsDrw.Add(ZalvaVio.GenOther.ImageAddX(DatBas, TrnAct, BlkRec, DsImg))
            ElseIf TypeOf DrwObj Is DsInsertX Then
                Dim DsIns As DsInsertX
                DsIns = DrwObj
                IdsDrw.Add(ZalvaVio.GenOther.InsertAddX(DatBas, TrnAct, BlkRec, DsIns, Nothing))
            ElseIf TypeOf DrwObj Is DsLineX Then
                Dim DsLin As DsLineX
                DsLin = DrwObj
                IdsDrw.Add(GenOther.LineAddX(DatBas, TrnAct, BlkRec, DsLin))
            ElseIf TypeOf DrwObj Is DsMtextX Then
                Dim DsMtx As DsMtextX
                DsMtx = DrwObj
                IdsDrw.Add(GenOther.MtextAddX(DatBas, TrnAct, BlkRec, DsMtx))
            ElseIf TypeOf DrwObj Is DsPointX Then
                Dim DsPnt As DsPointX
                DsPnt = DrwObj
                IdsDrw.Add(GenOther.PointAddX(DatBas, TrnAct, BlkRec, DsPnt))
            ElseIf TypeOf DrwObj Is DsPolylineX Then
                Dim DsPly As DsPolylineX
                DsPly = DrwObj
                IdsDrw.Add(GenOther.PolyAddX(DatBas, TrnAct, BlkRec, DsPly))
            ElseIf TypeOf DrwObj Is DsSplineX Then
                Dim DsPly As DsSplineX
                DsPly = DrwObj
                IdsDrw.Add(SplineAddX(DatBas, TrnAct, BlkRec, DsPly))
            End If
        Next

        ''------------------------------------------------------------------------------------------------
        ''    cleanup
        ''------------------------------------------------------------------------------------------------
        ''
        Return IdsDrw
    End Function


    ''------------------------------------------------------------------------------------------------
    ''    Zoom to database
    ''------------------------------------------------------------------------------------------------
    ''
    Sub DbZoomExtents(ByVal DatBas As Database)


        ''------------------------------------------------------------------------------------------------
        ''    initial settings
        ''------------------------------------------------------------------------------------------------
        ''
        Using MyT As Transaction = DatBas.TransactionManager.StartTransaction
            ''---------------------------------------
            ''  zoom to extents
            If DatBas.TileMode = True Then
                ' Acts only when TileMode is on, meaning model space is current. Otherwise the
                ' transaction commits without any change.
                Dim P1 As Point2d
                Dim P2 As Point2d
                Dim MyV As ViewportTableRecord

                ' Recomputes Extmin and Extmax from the entities now in the database, so objects
                ' that were just drawn are included.
                DatBas.UpdateExt(True)

                With CType(MyT.GetObject(DatBas.ViewportTableId, OpenMode.ForRead), ViewportTable)
                    ' "*Active" is the viewport record currently in use. It is opened for write
                    ' because its center and size are changed below.
                    MyV = CType(MyT.GetObject(.Item("*Active"), OpenMode.ForWrite), ViewportTableRecord)
                End With
                P1 = New Point2d(DatBas.Extmax.X, DatBas.Extmax.Y)
                P2 = New Point2d(DatBas.Extmin.X, DatBas.Extmin.Y)
                ' Center and size come straight from the XY extents, with no margin, and Z is
                ' ignored. For Extmin (0,0) and Extmax (100,50), the center becomes (50,25), the
                ' height 50 and the width 100.
                MyV.CenterPoint = P2 + (P1 - P2) / 2.0
                MyV.Height = P1.Y - P2.Y
                MyV.Width = P1.X - P2.X

            End If
            ''
            ''------------------------------------------------------------------------------------------------
            ''    restore settings and cleanup
            ''------------------------------------------------------------------------------------------------
            MyT.Commit()
        End Using
    End Sub

    ''------------------------------------------------------------------------------------------------
    ''    Extents and progress settings
    ''------------------------------------------------------------------------------------------------
    ''
    Public Property ExtentsCheck As Boolean
        Get
            ' Read by the space-name overload of DbDrawObjects only. The ObjectIdCollection
            ' overload never gathers extents.
            Return ExtChk
        End Get
        Set(value As Boolean)
            ExtChk = value
        End Set
    End Property

    Public ReadOnly Property ExtentMin As PointXYZ
        Get
            ' Reflects only the most recent DbDrawObjects run made with ExtentsCheck on. Until
            ' such a run, ExtDat holds no drawn extents.
            Return GenTypeDef.P3D2XYZ(ExtDat.MinPoint)
        End Get
    End Property

    Public ReadOnly Property ExtentMax As PointXYZ
        Get
            Return GenTypeDef.P3D2XYZ(ExtDat.MaxPoint)
        End Get
    End Property

    Public Property ProgressBar As Boolean
        Get
            ' When False, the space-name overload skips ProgressInit, ProgressBump and
            ' ProgressStop entirely.
            Return UsePrg
        End Get
        Set(value As Boolean)
            UsePrg = value
        End Set
    End Property


    ''------------------------------------------------------------------------------------------------
    ''    Draw Arcs to screen (special)
    ''------------------------------------------------------------------------------------------------

    Private Function ArcAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                             ByRef BlkRec As BlockTableRecord, WrkDat As DsArcX) As ObjectId
        ' Builds an arc in the XY plane (normal +Z) at the center's Z. The arc's angles come
        ' either from the stored angles or from the begin and end points.
        Dim CenLoc As Point3d
        Dim ArcLoc As Arc
        Dim ObjRet As ObjectId
        Dim NorLoc As Vector3d
        ''   ----------------------------------------------
        ''   initialize return value
        ObjRet = ObjectId.Null
        ArcLoc = Nothing
        ''   build entity and append
        NorLoc = New Vector3d(0.0, 0.0, 1.0)
        CenLoc = New Point3d(WrkDat.CenPnt.X, WrkDat.CenPnt.Y, WrkDat.CenPnt.Z)

        ' When the two angles sum to zero, they are taken as unset and the angles are measured
        ' from the center to the points instead. The test is on the sum, so a pair such as 0.5 and
        ' -0.5 also goes to the point-based branch.
        If WrkDat.BegAng + WrkDat.EndAng = 0 Then
            If WrkDat.ClkWis = True Then
                ' Arc always sweeps counterclockwise from start to end, so for a clockwise arc the
                ' points swap roles. Clockwise from (10,0) to (0,10) about the origin passes
                ' through (0,-10), and so does counterclockwise from (0,10) to (10,0).
                ArcLoc = New Arc(CenLoc, NorLoc, WrkDat.Radius, AngleMath(XYZ2P3D(WrkDat.CenPnt), XYZ2P3D(WrkDat.EndPnt)), AngleMath(XYZ2P3D(WrkDat.CenPnt), XYZ2P3D(WrkDat.BegPnt)))
            Else
                ArcLoc = New Arc(CenLoc, NorLoc, WrkDat.Radius, AngleMath(XYZ2P3D(WrkDat.CenPnt), XYZ2P3D(WrkDat.BegPnt)), AngleMath(XYZ2P3D(WrkDat.CenPnt), XYZ2P3D(WrkDat.EndPnt)))
            End If
        Else
            ' The stored angles are passed unchanged, so they must already be in radians and
            ' counterclockwise order.
            ArcLoc = New Arc(CenLoc, NorLoc, WrkDat.Radius, WrkDat.BegAng, WrkDat.EndAng)
        End If

        ' Defaults are applied before layer, color and linetype are set, so the explicit values
        ' below override them.
        ArcLoc.SetDatabaseDefaults(DatBas)

        ArcLoc.LayerId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        ArcLoc.Color = GenOther.Value2Color(WrkDat.Color)
        ArcLoc.LinetypeId = GenOther.LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)

        With BlkRec
            .AppendEntity(ArcLoc)
            TrnAct.AddNewlyCreatedDBObject(ArcLoc, True)
            ' The ObjectId is read while the wrapper is still open. The Dispose that follows
            ' releases only the managed object, and the entity stays owned by the transaction.
            ObjRet = ArcLoc.ObjectId
        End With
        ''   ----------------------------------------------
        ''   set results
        ArcLoc.Dispose()
        ''   ----------------------------------------------
        ''   return value
        Return ObjRet

    End Function

    ''------------------------------------------------------------------------------------------------
    ''    Draw circles to screen (special)
    ''------------------------------------------------------------------------------------------------

    Private Function CircleAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                                ByRef BlkRec As BlockTableRecord, WrkDat As DsCircleX) As ObjectId

        ' Same pattern as ArcAddX with a fixed radius. It adds Thickness, which extrudes the
        ' circle along its normal.
        Dim CenLoc As Point3d
        Dim CirOut As Circle
        Dim ObjRet As ObjectId
        Dim NorLoc As Vector3d
        ''   ----------------------------------------------
        ''   initialize return value
        ObjRet = ObjectId.Null

        ''   build entity and append
        NorLoc = New Vector3d(0.0, 0.0, 1.0)
        CenLoc = New Point3d(WrkDat.CenPnt.X, WrkDat.CenPnt.Y, WrkDat.CenPnt.Z)
        CirOut = New Circle(CenLoc, NorLoc, WrkDat.Radius)
        ''   set entity layer
        CirOut.SetDatabaseDefaults(DatBas)

        CirOut.LayerId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        CirOut.Color = GenOther.Value2Color(WrkDat.Color)
        CirOut.LinetypeId = GenOther.LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
        CirOut.Thickness = WrkDat.Thickness
        With BlkRec
            .AppendEntity(CirOut)
            TrnAct.AddNewlyCreatedDBObject(CirOut, True)
            ObjRet = CirOut.ObjectId
        End With
        ''   ----------------------------------------------
        ''   set results
        Return ObjRet

    End Function

    ''------------------------------------------------------------------------------------------------
    ''    Draw faces to screen (special)
    ''------------------------------------------------------------------------------------------------
    ''
    Private Function FaceAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction,
                              ByRef BlkRec As BlockTableRecord, WrkDat As DsFaceX) As ObjectId
        ''------------------------------------------------------------------------------------------------
        ''    set basic data
        ''------------------------------------------------------------------------------------------------
        ''
        Dim ObjRet As ObjectId
        ' Builds a four-cornered 3D face with all four edges visible and keeps each corner's Z.
        ' Only layer and color are set, and SetDatabaseDefaults is not called.
        Dim FacPtX As Face
        Dim Pt01 As Point3d
        Dim Pt02 As Point3d
        Dim Pt03 As Point3d
        Dim Pt04 As Point3d

        ''   ----------------------------------------------
        ''   initialize return value
        ObjRet = ObjectId.Null

        ''    draw face
        ''   ----------------------------------------------
        Pt01 = New Point3d(WrkDat.CorPt1.X, WrkDat.CorPt1.Y, WrkDat.CorPt1.Z)
        Pt02 = New Point3d(WrkDat.CorPt2.X, WrkDat.CorPt2.Y, WrkDat.CorPt2.Z)
        Pt03 = New Point3d(WrkDat.CorPt3.X, WrkDat.CorPt3.Y, WrkDat.CorPt3.Z)
        Pt04 = New Point3d(WrkDat.CorPt4.X, WrkDat.CorPt4.Y, WrkDat.CorPt4.Z)
        ''   ----------------------------------------------
        FacPtX = New Face(Pt01, Pt02, Pt03, Pt04, True, True, True, True)

        ''   set color and layer
        ''   ----------------------------------------------
        FacPtX.LayerId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        FacPtX.Color = GenOther.Value2Color(WrkDat.Color)
        ''   ----------------------------------------------
        ''   add to database
        ''   ----------------------------------------------
        With BlkRec
            .AppendEntity(FacPtX)
            TrnAct.AddNewlyCreatedDBObject(FacPtX, True)
            ObjRet = FacPtX.ObjectId
        End With

        ''   ----------------------------------------------
        ''   set results
        Return ObjRet

    End Function

    ''------------------------------------------------------------------------------------------------
    ''    Draw Hatches to screen (special)
    ''------------------------------------------------------------------------------------------------

    Private Function HatchAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As DsHatchX) As ObjectId
        ''------------------------------------------------------------------------------------------------
        ''    set basic data
        ''------------------------------------------------------------------------------------------------
        Dim ObjRet As ObjectId
        ''   ----------------------------------------------
        ''   initialize return value
        ObjRet = ObjectId.Null

        ''    list of outer loops to hatch
        Dim IdsOut As ObjectIdCollection = New ObjectIdCollection
        Dim IdsInn As ObjectIdCollection = New ObjectIdCollection


        ''    get layer id
        Dim IdLyr As ObjectId
        IdLyr = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        ''------------------------------------------------------------------------------------------------
        ''    draw outer loops
        ''------------------------------------------------------------------------------------------------
        Dim PntLst As List(Of KeyValuePair(Of String, List(Of PointXYZ))) = New List(Of KeyValuePair(Of String, List(Of PointXYZ)))
        ' BndPts takes precedence, and PtsOut and PtsInn are ignored when it is set. BndPts is
        ' copied into a new list first, while the PtsOut and PtsInn lists are added as they are.
        If WrkDat.BndPts IsNot Nothing Then
            PntLst.Add(New KeyValuePair(Of String, List(Of PointXYZ))("O", New List(Of PointXYZ)(WrkDat.BndPts)))
        ElseIf WrkDat.PtsOut IsNot Nothing Then
            ''   loops on the outside
            ''   extract boundary and holes
            For Each PtLst As List(Of PointXYZ) In WrkDat.PtsOut
                PntLst.Add(New KeyValuePair(Of String, List(Of PointXYZ))("O", PtLst))
            Next
            If WrkDat.PtsInn IsNot Nothing Then
                ''   loops on the inside
                ''   extract boundary and holes
                For Each PtLst As List(Of PointXYZ) In WrkDat.PtsInn
                    PntLst.Add(New KeyValuePair(Of String, List(Of PointXYZ))("I", PtLst))
                Next
            End If
        End If

        For Each PntSet As KeyValuePair(Of String, List(Of PointXYZ)) In PntLst
            Dim PntLoc As List(Of PointXYZ)
            PntLoc = PntSet.Value
            ' A last point equal to the first within 1e-8 is dropped, because Closed supplies the
            ' closing segment. A square given as (0,0),(1,0),(1,1),(0,1),(0,0) keeps four
            ' vertices. Each list must hold at least one point, or the index used here is out of
            ' range.
            If GenMath.PntEqualX(PntLoc(PntLoc.Count - 1), PntLoc(0), False, 0.00000001) = True Then
                PntLoc.RemoveAt(PntLoc.Count - 1)
            End If

            ''   single plane polygon
            Using PlyId As Polyline = New Polyline(PntLoc.Count)
                ''   -----------------------------------------------------------------------------------------------
                ''   set user defined data
                PlyId.SetDatabaseDefaults(DatBas)
                ''   set coordinates (ocs)
                ''       set ocs
                PlyId.Normal = Vector3d.ZAxis
                ''       assign vertexes
                For Idx As Integer = 0 To PntLoc.Count - 1
                    ' Only X and Y are used, with bulge 0 for straight segments. Height comes from
                    ' Elevation, not from the points' Z.
                    PlyId.AddVertexAt(Idx, New Point2d(PntLoc(Idx).X, PntLoc(Idx).Y), 0.0, -1, -1)
                Next
                ''       close polygon
                PlyId.Closed = True
                ''   ----------------------------------------------
                ''   set generic entity data
                PlyId.LayerId = IdLyr
                PlyId.Color = GenOther.Value2Color(WrkDat.Color)
                PlyId.Elevation = WrkDat.Elevation

                ''   draw polygon
                ''   ----------------------------------------------
                ''   add to database unless area is 0
                If PlyId.Area > 0.0 Then
                    Dim IdsNow As ObjectId
                    IdsNow = BlkRec.AppendEntity(PlyId)
                    TrnAct.AddNewlyCreatedDBObject(PlyId, True)

                    ' The key decides which loop list receives the new boundary, and so whether it
                    ' becomes an External or a Default loop.
                    Select Case PntSet.Key
                        Case "O"
                            IdsOut.Add(IdsNow)
                        Case "I"
                            IdsInn.Add(IdsNow)
                    End Select
                End If
            End Using
        Next

        ''   add handles if defined
        If WrkDat.HndOut IsNot Nothing Then
            ' These boundaries are existing entities looked up by handle. They are used in the
            ' hatch exactly like the generated polylines, including the erase below.
            For Each Hndl As Long In WrkDat.HndOut
                IdsOut.Add(DatBas.GetObjectId(False, New Handle(Hndl), 0))
            Next
        End If
        If WrkDat.HndInn IsNot Nothing Then
            For Each Hndl As Long In WrkDat.HndInn
                IdsInn.Add(DatBas.GetObjectId(False, New Handle(Hndl), 0))
            Next
        End If

        ''------------------------------------------------------------------------------------------------
        If IdsOut.Count > 0 Then
            ''------------------------------------------------------------------------------------------------
            ''    draw hatch entity (outer loops and inner ones)
            ''------------------------------------------------------------------------------------------------
            Dim HatPat As Hatch = New Hatch
            ''   set general values
            ''       set segment basics
            HatPat.SetDatabaseDefaults(DatBas)
            ''   set layer
            HatPat.LayerId = IdLyr
            ' The hatch shares the boundaries' layer id, color and elevation, and its normal is
            ' fixed to +Z.
            HatPat.Color = GenOther.Value2Color(WrkDat.Color)

            ''   define the hatch ocs, origin must be 0,0,0 in WCS
            HatPat.Normal = Vector3d.ZAxis
            HatPat.Elevation = WrkDat.Elevation

            ''       define data
            If Not WrkDat.HpName.Contains("DOTS1") Then WrkDat.HpName = WrkDat.HpName.Replace("DOTS", "DOTS1") ''change dots to 3 columns

            ' Names not already containing DOTS1 have each DOTS replaced with DOTS1, so "DOTS"
            ' becomes "DOTS1". DASH becomes ISO02W100 with its scale multiplied by 0.03, so 10
            ' becomes 0.3. Both changes are written back into WrkDat.
            If WrkDat.HpName = "DASH" Then ''change dash to ansi32
                WrkDat.HpName = "ISO02W100"
                WrkDat.HpScale *= 0.03
            End If

            ' For SOLID, angle, scale, double and spacing are left at their defaults, since the
            ' fill has no pattern lines. The name test ignores case.
            If WrkDat.HpName.ToUpper <> "SOLID" Then
                If WrkDat.HpAngle <> HatPat.PatternAngle Then
                    HatPat.PatternAngle = WrkDat.HpAngle
                End If
                HatPat.PatternScale = WrkDat.HpScale
                HatPat.PatternDouble = WrkDat.HpDouble
                HatPat.PatternSpace = WrkDat.HpScale
            End If

            ' Angle and scale must be set before this call, because the pattern definition is
            ' built with the values in effect when it is assigned.
            HatPat.SetHatchPattern(HatchPatternType.PreDefined, WrkDat.HpName)

            ''   add hatch entities to database
            Try
                With BlkRec
                    ' The hatch is placed in the database and associativity is set before loops
                    ' are appended.
                    .AppendEntity(HatPat)
                    TrnAct.AddNewlyCreatedDBObject(HatPat, True)
                    ''   make hatch associated to the loop
                    HatPat.Associative = WrkDat.UseAssoc
                    ''-----------------------------------------------------------------------------------------------
                    ''   start with outer boundary
                    ''-----------------------------------------------------------------------------------------------
                    For Each ObjId As ObjectId In IdsOut
                        Dim IdsLop As ObjectId
                        Dim ObjLop As ObjectIdCollection
                        IdsLop = ObjId
                        ObjLop = New ObjectIdCollection(New ObjectId() {IdsLop})
                        ' Each boundary becomes its own loop holding a single entity id. All
                        ' External loops are appended before any inner loop.
                        HatPat.AppendLoop(HatchLoopTypes.External, ObjLop)
                    Next
                    ''-----------------------------------------------------------------------------------------------
                    ''   add inner boundaries if any
                    ''-----------------------------------------------------------------------------------------------
                    If IdsInn.Count > 0 Then
                        For Each ObjId As ObjectId In IdsInn
                            Dim IdsLop As ObjectId
                            Dim ObjLop As ObjectIdCollection
                            IdsLop = ObjId
                            ObjLop = New ObjectIdCollection(New ObjectId() {IdsLop})
                            HatPat.AppendLoop(HatchLoopTypes.Default, ObjLop)
                        Next
                    End If
                    ''   evaluate hatch (in the open, upon close this happens anyway!)
                    HatPat.EvaluateHatch(True)
                    ''   erase boundaries
                    If WrkDat.BndRetain = False Then
                        ' Erases every boundary used, both the generated polylines and the ones
                        ' supplied through HndOut and HndInn, when BndRetain is False.
                        For Each ObjId As ObjectId In IdsOut
                            Dim ObjDwg As DBObject
                            ObjDwg = TrnAct.GetObject(ObjId, OpenMode.ForWrite)
                            ObjDwg.Erase()
                        Next
                        For Each ObjId As ObjectId In IdsInn
                            Dim ObjDwg As DBObject
                            ObjDwg = TrnAct.GetObject(ObjId, OpenMode.ForWrite)
                            ObjDwg.Erase()
                        Next
                    End If
                    ' This is set only after all steps succeed. A caught Teigha exception erases
                    ' an already appended hatch, and the function returns ObjectId.Null. Other
                    ' exception types are not caught here.
                    ObjRet = HatPat.ObjectId
                End With
            Catch Ex As Teigha.Runtime.Exception
                SupExtEditor.EchoString(SupExtEditor.ActEdt, Ex.ToString, True)
                ' An id that is not null shows the hatch was already appended, so it is erased to
                ' leave no partial hatch in the transaction.
                If Not HatPat.ObjectId.IsNull Then HatPat.Erase()
            End Try
        End If

        ''   ----------------------------------------------
        ''   set results
        Return ObjRet

    End Function

    ''------------------------------------------------------------------------------------------------
    ''    Draw splines to screen (special)
    ''------------------------------------------------------------------------------------------------
    ''
    Private Function SplineAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As DsSplineX) As ObjectId
        ' Builds a fit-point spline of order 4 through every point in VtxPts with zero fit
        ' tolerance, so the curve passes through each point. Each point keeps its Z.
        Dim PlyOut As Spline
        Dim ObjRet As ObjectId
        Dim VtxDat As Point3dCollection
        ''   ----------------------------------------------
        ''   initialize return value
        ObjRet = ObjectId.Null

        ''   build entity and append
        ''   ----------------------------------------------
        VtxDat = New Point3dCollection
        For Each PntObj As PointXYZ In WrkDat.VtxPts
            VtxDat.Add(New Point3d(PntObj.X, PntObj.Y, PntObj.Z))
        Next

        ' The collection is handed over as fit points. Points are not treated as control points.
        PlyOut = New Spline(VtxDat, 4, 0.0)
        PlyOut.SetDatabaseDefaults(DatBas)

        ''   set entity layer
        PlyOut.LayerId = GenOther.LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        ' Layer, color and linetype are set after SetDatabaseDefaults, so these values override
        ' the defaults.
        PlyOut.Color = GenOther.Value2Color(WrkDat.Color)
        PlyOut.LinetypeId = GenOther.LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)

        With BlkRec
            .AppendEntity(PlyOut)
            TrnAct.AddNewlyCreatedDBObject(PlyOut, True)
            ObjRet = PlyOut.ObjectId
        End With
        ''   ----------------------------------------------
        ''   set results
        Return ObjRet

    End Function

#End Region
End Module
