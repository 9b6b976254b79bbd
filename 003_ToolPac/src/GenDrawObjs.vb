' Rebuilds AutoCAD entities from saved record objects (arcs, circles, faces, hatches, images,
' inserts, lines, mtext, points, polylines and splines) and appends them to a named block table
' record. The first DbDrawObjects overload owns the whole pass: it swaps the working database,
' opens one transaction, dispatches each record by its runtime type to an add routine, attaches
' hyperlinks and xdata from the record's text codes, and commits once at the end. The second
' overload does only the dispatch, inside a transaction and block record that the caller supplies.
' Module fields carry state between calls: ExtentsCheck makes the first overload gather combined
' extents that ExtentMin and ExtentMax read back later, and ProgressBar switches its progress
' meter. DbZoomExtents separately fits the active model-space viewport to the database extents.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Module GenDrawObjs

#Region "Declarations"

    ''' <summary>
    ''' Only the first DbDrawObjects overload reads this flag, for the init, bump and stop calls of
    ''' the progress meter.
    ''' </summary>
    Private UsePrg As Boolean = True                                              'flag to use progress bar
    Private MinPnt As GenTypeDef.PointXYZ
    Private MaxPnt As GenTypeDef.PointXYZ
    ''' <summary>
    ''' When True, the first DbDrawObjects overload reads each new entity back and merges its
    ''' geometric extents into ExtDat.
    ''' </summary>
    Private ExtChk As Boolean
    ''' <summary>
    ''' Holds the combined extents from the last DbDrawObjects run that had ExtChk on, and keeps
    ''' them until the next such run replaces them at its first object.
    ''' </summary>
    Private ExtDat As Extents3d

#End Region

#Region "Create Drawing Objects"

    ''' <summary>
    ''' Returns one handle value per record, in ObjCol order; a record that matches none of the
    ''' types still adds an entry, left at -1. The whole batch is committed together, so an
    ''' exception before the commit rolls back every object in it. AppNam is the registered
    ''' application name written as the first xdata item.
    ''' </summary>
    Public Function DbDrawObjects(ByRef DatBas As Database, DrwSpc As String, ObjCol As List(Of Object), Optional AppNam As String = "DSMW_XDATA") As List(Of Long)
        ' Cnt counts the records already processed; it drives the progress percentage and marks
        ' the first object, whose extents replace ExtDat instead of widening it.
        Dim Cnt As Long = 0I
        Dim Pcd As Integer
        Dim OldPcd As Integer
        Dim Hnd As Long
        Dim WrkObj As Object
        Dim WrkArc As GenTypeDef.DsArcX
        Dim WrkCir As GenTypeDef.DsCircleX
        Dim WrkFac As GenTypeDef.DsFaceX
        Dim WrkHat As GenTypeDef.DsHatchX
        Dim WrkImg As GenTypeDef.DsImageX
        Dim WrkIns As GenTypeDef.DsInsertX
        Dim WrkLin As GenTypeDef.DsLineX
        Dim WrkMtx As GenTypeDef.DsMtextX
        Dim WrkPnt As GenTypeDef.DsPointX
        Dim WrkPly As GenTypeDef.DsPolylineX
        Dim WrkSpl As GenTypeDef.DsSplineX
        Dim RtnIds As New List(Of Long)
        Dim OldDbs As Database
        Dim BlkRec As BlockTableRecord

        'save current db and set working db
        OldDbs = HostApplicationServices.WorkingDatabase
        ' The Finally block puts the previous working database back even when the transaction
        ' throws, so the host never stays pointed at DatBas.
        HostApplicationServices.WorkingDatabase = DatBas
        Try

        'start transaction
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction

            'get block table record
            BlkRec = GenOther.GetBlockRecordX(DatBas, TrnAct, DrwSpc, OpenMode.ForWrite)

            'init progress meter
            Cnt = 0
            ' The meter is set up for 100 steps and is bumped once each time the whole-number
            ' percentage rises, not once per object.
            If UsePrg Then SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Generating:", 100L)

            'create objects from saved data
            For Each WrkObj In ObjCol

                'init return code
                Hnd = -1

                'what type of object
                If TypeOf WrkObj Is GenTypeDef.DsArcX Then
                    ' Each branch casts the record and keeps only the handle value of the new
                    ' entity; the hyperlink, xdata and extents steps below reopen the entity from
                    ' that handle.
                    WrkArc = CType(WrkObj, GenTypeDef.DsArcX)
                    Hnd = ArcAddX(DatBas, TrnAct, BlkRec, WrkArc).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsCircleX Then
                    WrkCir = CType(WrkObj, GenTypeDef.DsCircleX)
                    Hnd = CircleAddX(DatBas, TrnAct, BlkRec, WrkCir).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsFaceX Then
                    WrkFac = CType(WrkObj, GenTypeDef.DsFaceX)
                    Hnd = FaceAddX(DatBas, TrnAct, BlkRec, WrkFac).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsHatchX Then
                    WrkHat = CType(WrkObj, GenTypeDef.DsHatchX)
                    Hnd = HatchAddX(DatBas, TrnAct, BlkRec, WrkHat).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsImageX Then
                    WrkImg = CType(WrkObj, GenTypeDef.DsImageX)
                    Hnd = GenOther.ImageAddX(DatBas, TrnAct, BlkRec, WrkImg).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsInsertX Then
                    WrkIns = CType(WrkObj, GenTypeDef.DsInsertX)
                    Hnd = GenOther.InsertAddX(DatBas, TrnAct, BlkRec, WrkIns, Nothing).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsLineX Then
                    WrkLin = CType(WrkObj, GenTypeDef.DsLineX)
                    Hnd = GenOther.LineAddX(DatBas, TrnAct, BlkRec, WrkLin).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsMtextX Then
                    WrkMtx = CType(WrkObj, GenTypeDef.DsMtextX)
                    Hnd = GenOther.MtextAddX(DatBas, TrnAct, BlkRec, WrkMtx).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsPointX Then
                    WrkPnt = CType(WrkObj, GenTypeDef.DsPointX)
                    Hnd = GenOther.PointAddX(DatBas, TrnAct, BlkRec, WrkPnt).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsPolylineX Then
                    WrkPly = CType(WrkObj, GenTypeDef.DsPolylineX)
                    Hnd = GenOther.PolyAddX(DatBas, TrnAct, BlkRec, WrkPly).Handle.Value
                ElseIf TypeOf WrkObj Is GenTypeDef.DsSplineX Then
                    WrkSpl = CType(WrkObj, GenTypeDef.DsSplineX)
                    Hnd = SplineAddX(DatBas, TrnAct, BlkRec, WrkSpl).Handle.Value
                End If

                'add objects xda
                If WrkObj.XdaLst IsNot Nothing AndAlso
                    WrkObj.XdaLst.Count > 0I Then

                    'init
                    Dim LnkLst As New List(Of String)                           'temp list for links
                    ' XdaLst is read late-bound from the Object, so any record type that carries
                    ' such a list gets the same treatment.
                    Dim CodLst As List(Of String)                               'working list for text codes
                    Dim Obid As ObjectId                                        'object id
                    Dim WrkEnt As Entity                                        'working entity for links
                    Dim HypLnk As HyperLinkCollection                           'hyperlink collection for entity
                    Dim Link As HyperLink                                       'working hyperlink
                    Dim tUsed As RegAppTable
                    Dim tRecord As RegAppTableRecord
                    Dim DbObj As DBObject
                    Dim rb As ResultBuffer
                    Dim I As Integer

                    'get the text codes of the object
                    CodLst = CType(WrkObj.XdaLst, List(Of String))

                    'import links
                    For Each CodTxt As String In CodLst
                        ' A hyperlink code is split on '¦' and part 1 is the link target, so the
                        ' code needs at least one separator; for example
                        ' "<HYPERLINK>¦docs\plan.pdf" gives Name "docs\plan.pdf" and SubLocation
                        ' and Description "plan".
                        If CodTxt.StartsWith("<HYPERLINK>") Then

                            'split link code into its parts
                            Dim CodArr() As String = CodTxt.Split("¦"c)
                            Dim lList As New List(Of String)(CodArr)

                            'get objectid of object and open it
                            Obid = DatBas.GetObjectId(False, New Handle(Hnd), 0I)
                            ' The entity is opened for write through its handle, because only the
                            ' handle value was kept from the add routine.
                            WrkEnt = TrnAct.GetObject(Obid, OpenMode.ForWrite)

                            'add hyperlink to object
                            HypLnk = WrkEnt.Hyperlinks
                            Using HypLnk
                                Link = New HyperLink
                                Using Link
                                    Link.Name = lList(1)
                                    Link.SubLocation = IO.Path.GetFileNameWithoutExtension(lList(1))
                                    Link.Description = Link.SubLocation
                                    HypLnk.Add(Link)
                                End Using
                            End Using

                            'add link to list
                            LnkLst.Add(CodTxt)

                        End If
                    Next CodTxt

                    'remove link from list
                    For Each Ichk As String In LnkLst
                        ' Hyperlink codes are removed only after the scan, because removing items
                        ' from CodLst while the For Each above enumerates it would throw; whatever
                        ' remains becomes plain xdata.
                        CodLst.Remove(Ichk)
                    Next

                    'add xdata to object
                    Obid = DatBas.GetObjectId(False, New Handle(Hnd), 0I)
                    ' The object is reopened here, separately from the hyperlink step, so xdata is
                    ' written even when the record had no hyperlink codes.
                    DbObj = TrnAct.GetObject(Obid, OpenMode.ForWrite)

                    'add app if needed to regapptable
                    Try
                        ' Xdata can name only an application that is in the RegApp table, so the
                        ' name is registered first; the table is upgraded to write only when the
                        ' name is missing.
                        tUsed = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead)
                        If Not tUsed.Has(AppNam) Then
                            tRecord = New RegAppTableRecord
                            Using tRecord
                                tRecord.Name = AppNam
                                tUsed.UpgradeOpen()
                                tUsed.Add(tRecord)
                                TrnAct.AddNewlyCreatedDBObject(tRecord, True)
                            End Using
                        End If

                        'create new resultbuffer with appname as first entry
                        rb = New ResultBuffer
                        Using rb
                            ' Group code 1001 opens the application's xdata, and each remaining
                            ' code follows as a 1000 string; codes "A" and "B" give (1001,
                            ' AppNam), (1000, "A"), (1000, "B"). If every code was a hyperlink,
                            ' only the application entry is written.
                            rb.Add(New TypedValue(1001I, AppNam))

                            'add the rest of the xdata fields from the original
                            For I = 0I To CodLst.Count - 1I
                                rb.Add(New TypedValue(1000I, CodLst(I)))
                            Next I

                            'apply xdata to object
                            DbObj.XData = rb
                        End Using

                    Catch ex As System.Exception
                        ' A failure in registration or xdata is only echoed; the loop goes on, and
                        ' the entity stays in the batch without xdata.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "Exception: " & ex.ToString, True)
                    End Try

                End If

                'update extents in extdat
                If ExtChk Then
                    Dim Obid As ObjectId                                        'object id
                    Dim WrkEnt As Entity                                        'working entity for extents
                    Obid = DatBas.GetObjectId(False, New Handle(Hnd), 0I)
                    ' The entity is read back after any hyperlink or xdata writes; its
                    ' GeometricExtents supply the box that is merged.
                    WrkEnt = TrnAct.GetObject(Obid, OpenMode.ForRead)
                    ' At Cnt 0, ExtDat is overwritten rather than merged, so extents from an
                    ' earlier run never leak into this one.
                    If Cnt = 0I Then
                        ExtDat = WrkEnt.GeometricExtents
                    Else
                        ExtDat.AddExtents(WrkEnt.GeometricExtents)
                    End If
                End If

                'add handle to list
                RtnIds.Add(Hnd)

                'bump progress meter
                If UsePrg Then
                    ' The percentage uses Cnt before it is incremented; with 200 records it
                    ' reaches 1 at Cnt 2, with 50 records it rises by 2 per record, and at Cnt 0
                    ' it is 0, which does not exceed the initial OldPcd of 0. An empty ObjCol
                    ' never enters the loop, so the division by Count never runs.
                    Pcd = CInt(CDbl(Cnt) / ObjCol.Count * 100R)
                    If Pcd > OldPcd Then
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        OldPcd = Pcd
                    End If
                End If
                Cnt += 1I

            Next WrkObj

            'kill progress meter
            If UsePrg Then SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            'commit the database changes
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
            ' DoEvents lets the echoed message appear before a possibly long commit, and again
            ' afterwards for the completion message.
            SupGenSystem.DoEvents()
            ' Committing inside the Using block is the only point where the objects become
            ' permanent; if the block is left without it, the transaction is disposed and the
            ' changes are discarded.
            TrnAct.Commit()
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
            SupGenSystem.DoEvents()

        End Using

        Finally
        'reset working database
        HostApplicationServices.WorkingDatabase = OldDbs
        End Try

        DbDrawObjects = RtnIds

    End Function
    ''' <summary>
    ''' Works entirely within the caller's transaction and block record: there are no hyperlinks,
    ''' xdata, extents, progress meter or commit. Insert records have no branch here, and any record
    ''' that matches no branch adds nothing, so the returned collection can be shorter than ObjCol
    ''' and its indices need not line up with it.
    ''' </summary>
    Public Function DbDrawObjects(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, ObjCol As List(Of Object)) As ObjectIdCollection
        Dim RtnIds As New ObjectIdCollection
        Dim WrkObj As Object
        Dim WrkArc As GenTypeDef.DsArcX
        Dim WrkCir As GenTypeDef.DsCircleX
        Dim WrkFac As GenTypeDef.DsFaceX
        Dim WrkHat As GenTypeDef.DsHatchX
        Dim WrkImg As GenTypeDef.DsImageX
        Dim WrkLin As GenTypeDef.DsLineX
        Dim WrkMtx As GenTypeDef.DsMtextX
        Dim WrkPnt As GenTypeDef.DsPointX
        Dim WrkPly As GenTypeDef.DsPolylineX
        Dim WrkSpl As GenTypeDef.DsSplineX

        For Each WrkObj In ObjCol

            'what type of object
            If TypeOf WrkObj Is GenTypeDef.DsArcX Then
                WrkArc = CType(WrkObj, GenTypeDef.DsArcX)
                RtnIds.Add(ArcAddX(DatBas, TrnAct, BlkRec, WrkArc))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsCircleX Then
                WrkCir = CType(WrkObj, GenTypeDef.DsCircleX)
                RtnIds.Add(CircleAddX(DatBas, TrnAct, BlkRec, WrkCir))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsFaceX Then
                WrkFac = CType(WrkObj, GenTypeDef.DsFaceX)
                RtnIds.Add(FaceAddX(DatBas, TrnAct, BlkRec, WrkFac))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsHatchX Then
                WrkHat = CType(WrkObj, GenTypeDef.DsHatchX)
                RtnIds.Add(HatchAddX(DatBas, TrnAct, BlkRec, WrkHat))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsImageX Then
                WrkImg = CType(WrkObj, GenTypeDef.DsImageX)
                RtnIds.Add(GenOther.ImageAddX(DatBas, TrnAct, BlkRec, WrkImg))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsLineX Then
                WrkLin = CType(WrkObj, GenTypeDef.DsLineX)
                RtnIds.Add(GenOther.LineAddX(DatBas, TrnAct, BlkRec, WrkLin))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsMtextX Then
                WrkMtx = CType(WrkObj, GenTypeDef.DsMtextX)
                RtnIds.Add(GenOther.MtextAddX(DatBas, TrnAct, BlkRec, WrkMtx))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsPointX Then
                WrkPnt = CType(WrkObj, GenTypeDef.DsPointX)
                RtnIds.Add(GenOther.PointAddX(DatBas, TrnAct, BlkRec, WrkPnt))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsPolylineX Then
                WrkPly = CType(WrkObj, GenTypeDef.DsPolylineX)
                RtnIds.Add(GenOther.PolyAddX(DatBas, TrnAct, BlkRec, WrkPly))
            ElseIf TypeOf WrkObj Is GenTypeDef.DsSplineX Then
                WrkSpl = CType(WrkObj, GenTypeDef.DsSplineX)
                RtnIds.Add(SplineAddX(DatBas, TrnAct, BlkRec, WrkSpl))
            End If

        Next WrkObj

        DbDrawObjects = RtnIds

    End Function
    ''' <summary>
    ''' Has effect only in model space (TileMode); in a layout the transaction is committed with no
    ''' change. It sets the active viewport record to the database extents, after UpdateExt
    ''' recomputes them.
    ''' </summary>
    Public Sub DbZoomExtents(DatBas As Database)

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction

            If DatBas.TileMode Then
                'make sure extents are up-to-date
                DatBas.UpdateExt(True)

                'get the viewport table from the database
                Dim vTbl As ViewportTable = TrnAct.GetObject(DatBas.ViewportTableId, OpenMode.ForRead)

                'get the active viewport
                Dim vRec As ViewportTableRecord = TrnAct.GetObject(vTbl.Item("*Active"), OpenMode.ForWrite)

                'we're going to program this.....so set up the points
                Dim MaxPnt As Point2d = New Point2d(DatBas.Extmax.X, DatBas.Extmax.Y)
                Dim MinPnt As Point2d = New Point2d(DatBas.Extmin.X, DatBas.Extmin.Y)
                ' The center is the midpoint of the XY extents and the view size is their span;
                ' for Extmin (0,0) and Extmax (100,50) this gives center (50,25), height 50 and
                ' width 100.
                vRec.CenterPoint = MinPnt + (MaxPnt - MinPnt) / 2.0
                vRec.Height = MaxPnt.Y - MinPnt.Y
                vRec.Width = MaxPnt.X - MinPnt.X
            End If
            TrnAct.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Must be set before the first DbDrawObjects overload runs for ExtentMin and ExtentMax to
    ''' reflect that run.
    ''' </summary>
    Public Property ExtentsCheck As Boolean
        Get
            Return ExtChk
        End Get
        Set(value As Boolean)
            ExtChk = value
        End Set
    End Property
    ''' <summary>
    ''' Reads ExtDat as it stands; before any run with ExtentsCheck on, that is the default
    ''' Extents3d value.
    ''' </summary>
    Public ReadOnly Property ExtentMin As GenTypeDef.PointXYZ
        Get
            Return GenTypeDef.P3D2XYZ(ExtDat.MinPoint)
        End Get
    End Property
    Public ReadOnly Property ExtentMax As GenTypeDef.PointXYZ
        Get
            Return GenTypeDef.P3D2XYZ(ExtDat.MaxPoint)
        End Get
    End Property
    Public Property ProgressBar As Boolean
        Get
            Return UsePrg
        End Get
        Set(value As Boolean)
            UsePrg = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the arc in the XY plane (normal +Z). A zero sum of the stored angles is taken to mean
    ''' the angles were not saved, so they are computed from the center toward the begin and end
    ''' points instead.
    ''' </summary>
    Private Function ArcAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As GenTypeDef.DsArcX) As ObjectId
        Dim ArcPnt As Point3d                                                   'center point
        Dim ArcObj As Arc = Nothing                                             'arc object
        Dim VecNrm As Vector3d

        ArcAddX = ObjectId.Null

        'get normal and center point
        VecNrm = New Vector3d(0.0R, 0.0R, 1.0R)
        ArcPnt = New Point3d(WrkDat.CenPnt.X, WrkDat.CenPnt.Y, WrkDat.CenPnt.Z)

        'set arc 
        If WrkDat.BegAng + WrkDat.EndAng = 0.0R Then
            If WrkDat.ClkWis Then
                ' An Arc always runs counterclockwise from its start angle to its end angle, so a
                ' clockwise arc is built by swapping the roles of its end and begin points.
                ArcObj = New Arc(ArcPnt, VecNrm, WrkDat.Radius, SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(WrkDat.CenPnt), GenTypeDef.XYZ2P3D(WrkDat.EndPnt)),
                                                                SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(WrkDat.CenPnt), GenTypeDef.XYZ2P3D(WrkDat.BegPnt)))
            Else
                ArcObj = New Arc(ArcPnt, VecNrm, WrkDat.Radius, SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(WrkDat.CenPnt), GenTypeDef.XYZ2P3D(WrkDat.BegPnt)),
                                                                SupGenMath.AngleMath(GenTypeDef.XYZ2P3D(WrkDat.CenPnt), GenTypeDef.XYZ2P3D(WrkDat.EndPnt)))
            End If
        Else
            ArcObj = New Arc(ArcPnt, VecNrm, WrkDat.Radius, WrkDat.BegAng, WrkDat.EndAng)
        End If

        'add arc to database
        ArcObj.SetDatabaseDefaults(DatBas)
        ArcObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        ArcObj.Color = Value2Color(WrkDat.Color)
        ArcObj.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
        BlkRec.AppendEntity(ArcObj)
        TrnAct.AddNewlyCreatedDBObject(ArcObj, True)

        'return object id
        ArcAddX = ArcObj.ObjectId
        ' The ObjectId is read before Dispose, so the returned id remains valid for the caller.
        ArcObj.Dispose()

    End Function
    ''' <summary>
    ''' Same pattern as ArcAddX, plus the saved thickness; the circle's normal is fixed to +Z.
    ''' </summary>
    Private Function CircleAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As GenTypeDef.DsCircleX) As ObjectId
        Dim CirPnt As Point3d                                                   'center point
        Dim CirObj As Circle                                                    'circle object
        Dim VecNrm As Vector3d

        'init return value to null
        CircleAddX = ObjectId.Null

        'get normal and center point
        VecNrm = New Vector3d(0.0R, 0.0R, 1.0R)
        CirPnt = New Point3d(WrkDat.CenPnt.X, WrkDat.CenPnt.Y, WrkDat.CenPnt.Z)

        'add circle to database
        CirObj = New Circle(CirPnt, VecNrm, WrkDat.Radius)
        CirObj.SetDatabaseDefaults(DatBas)
        CirObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        CirObj.Color = Value2Color(WrkDat.Color)
        CirObj.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
        CirObj.Thickness = WrkDat.Thickness
        BlkRec.AppendEntity(CirObj)
        TrnAct.AddNewlyCreatedDBObject(CirObj, True)

        'return object id
        CircleAddX = CirObj.ObjectId

    End Function
    ''' <summary>
    ''' All four edges are made visible by the four True flags. Only layer and color are applied
    ''' from the record; database defaults and linetype are not set here.
    ''' </summary>
    Private Function FaceAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As GenTypeDef.DsFaceX) As ObjectId
        Dim FacObj As Face                                                      'face object 
        Dim FacPt1 As Point3d                                                   'corner 1
        Dim FacPt2 As Point3d                                                   'corner 2
        Dim FacPt3 As Point3d                                                   'corner 3
        Dim FacPt4 As Point3d                                                   'corner 4

        'init return value to null
        FaceAddX = ObjectId.Null

        'get corners
        FacPt1 = New Point3d(WrkDat.CorPt1.X, WrkDat.CorPt1.Y, WrkDat.CorPt1.Z)
        FacPt2 = New Point3d(WrkDat.CorPt2.X, WrkDat.CorPt2.Y, WrkDat.CorPt2.Z)
        FacPt3 = New Point3d(WrkDat.CorPt3.X, WrkDat.CorPt3.Y, WrkDat.CorPt3.Z)
        FacPt4 = New Point3d(WrkDat.CorPt4.X, WrkDat.CorPt4.Y, WrkDat.CorPt4.Z)

        'add face to db
        FacObj = New Face(FacPt1, FacPt2, FacPt3, FacPt4, True, True, True, True)
        FacObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        FacObj.Color = Value2Color(WrkDat.Color)
        BlkRec.AppendEntity(FacObj)
        TrnAct.AddNewlyCreatedDBObject(FacObj, True)

        'return object id
        FaceAddX = FacObj.ObjectId

    End Function
    ''' <summary>
    ''' Builds closed polylines from saved points, adds boundary objects given by handle, and
    ''' hatches them. It returns ObjectId.Null if no outer boundary is left, and passes a hatch
    ''' error on to the caller.
    ''' </summary>
    Private Function HatchAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As GenTypeDef.DsHatchX) As ObjectId
        Dim HatObj As Hatch                                                     'working hatch object
        Dim HatOid As ObjectId                                                  'hatch objectid
        Dim HatLid As ObjectId                                                  'layer objectid
        Dim RtnOut As ObjectIdCollection
        Dim RtnInn As ObjectIdCollection
        Dim BndLst As List(Of KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ)))

        'init return value to null
        HatchAddX = ObjectId.Null

        'initialize collections
        RtnInn = New ObjectIdCollection
        RtnOut = New ObjectIdCollection

        'get layer objectid
        HatLid = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)

        'regenerate boundary points if used
        BndLst = New List(Of KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ)))
        ' A BndPts list takes precedence: it is copied into a single outer boundary, and PtsOut
        ' and PtsInn are then ignored. Because of the copy, trimming the closing point below
        ' leaves WrkDat.BndPts unchanged, whereas the PtsOut and PtsInn lists are used as they
        ' are.
        If WrkDat.BndPts IsNot Nothing Then

            'add outer region
            BndLst.Add(New KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ))("O", New List(Of GenTypeDef.PointXYZ)(WrkDat.BndPts)))

        Else

            'outer region
            If WrkDat.PtsOut IsNot Nothing Then
                For Each BndPts As List(Of GenTypeDef.PointXYZ) In WrkDat.PtsOut
                    BndLst.Add(New KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ))("O", BndPts))
                Next BndPts
            End If

            'inner regions
            If WrkDat.PtsInn IsNot Nothing Then
                For Each BndPts As List(Of GenTypeDef.PointXYZ) In WrkDat.PtsInn
                    BndLst.Add(New KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ))("I", BndPts))
                Next BndPts
            End If

        End If

        'add polylines for every pair
        For Each Bnd As KeyValuePair(Of String, List(Of GenTypeDef.PointXYZ)) In BndLst
            ' The list must hold at least one point; if its last point repeats the first within
            ' 1e-8, that point is dropped, so five points tracing a square become four vertices,
            ' and Closed draws the fourth side.
            Dim Pts As List(Of GenTypeDef.PointXYZ) = Bnd.Value

            'remove last point if its equal to the first point
            If GenMath.PntEqualX(Pts(Pts.Count - 1I), Pts(0I), False, 0.00000001R) Then Pts.RemoveAt(Pts.Count - 1I)

            'add polyline
            Using Ply As New Polyline(Pts.Count)

                'add vertex
                Ply.SetDatabaseDefaults(DatBas)
                ' The vertices use only X and Y; the height of the polyline comes from Elevation,
                ' and the normal is fixed to +Z to match the hatch.
                Ply.Normal = Vector3d.ZAxis
                For I As Integer = 0I To Pts.Count - 1I
                    Ply.AddVertexAt(I, New Point2d(Pts(I).X, Pts(I).Y), 0R, -1R, -1R)
                Next I

                'close and set layer
                Ply.Closed = True
                Ply.LayerId = HatLid
                Ply.Color = Value2Color(WrkDat.Color)
                ' Polylines with zero area, for example collinear points, are never appended; the
                ' Using block disposes them and they contribute no loop.
                Ply.Elevation = WrkDat.Elevation

                'add to db if not degenerate
                If Ply.Area > 0R Then

                    'add to db
                    HatOid = BlkRec.AppendEntity(Ply)
                    TrnAct.AddNewlyCreatedDBObject(Ply, True)

                    'switch on region
                    Select Case Bnd.Key
                        ' The key set while building BndLst decides whether the appended polyline
                        ' becomes an outer or an inner loop.
                        Case "O"
                            RtnOut.Add(HatOid)
                        Case "I"
                            RtnInn.Add(HatOid)
                    End Select

                End If

            End Using

        Next Bnd

        'add the outer objects
        If WrkDat.HndOut IsNot Nothing Then
            ' Existing entities given by handle are used as boundaries as they are; the False
            ' argument keeps GetObjectId from creating an id for a handle it cannot find. These
            ' entities are also erased below when BndRetain is False.
            For Each Hndl As Long In WrkDat.HndOut
                RtnOut.Add(DatBas.GetObjectId(False, New Handle(Hndl), 0I))
            Next Hndl
        End If

        'add the inner objects
        If WrkDat.HndInn IsNot Nothing Then
            For Each Hndl As Long In WrkDat.HndInn
                RtnInn.Add(DatBas.GetObjectId(False, New Handle(Hndl), 0I))
            Next Hndl
        End If

        'add outer boundaries
        If RtnOut.Count > 0I Then

            'create hatch object
            HatObj = New Hatch

            'set attributes
            HatObj.SetDatabaseDefaults(DatBas)
            HatObj.LayerId = HatLid
            HatObj.Color = Value2Color(WrkDat.Color)
            HatObj.Normal = Vector3d.ZAxis
            HatObj.Elevation = WrkDat.Elevation

            'set type and double to false and pattern scale to previous scale
            If SupExtEditor.VersionNum(SupExtEditor.ActEdt) >= 18.1 Then
                HatObj.SetHatchPattern(HatchPatternType.PreDefined, WrkDat.HpName)
            End If
            ' A SOLID fill has no pattern geometry, so its angle, scale, double and spacing are
            ' left alone.
            If WrkDat.HpName.ToUpper <> "SOLID" Then
                If WrkDat.HpAngle <> HatObj.PatternAngle Then HatObj.PatternAngle = WrkDat.HpAngle
                HatObj.PatternScale = WrkDat.HpScale
                HatObj.PatternDouble = WrkDat.HpDouble
                HatObj.PatternSpace = WrkDat.HpScale
            End If
            HatObj.SetHatchPattern(HatchPatternType.PreDefined, WrkDat.HpName)

            'add to database
            Try

                'add to database
                BlkRec.AppendEntity(HatObj)
                ' The hatch is appended and added to the transaction before Associative is set and
                ' loops are appended, because those steps act on a database-resident hatch.
                TrnAct.AddNewlyCreatedDBObject(HatObj, True)

                'set associativity
                HatObj.Associative = WrkDat.UseAssoc

                'add boundary if object found
                For Each Bid As ObjectId In RtnOut
                    ' Each boundary id becomes its own loop: outer ids as External loops and inner
                    ' ids as Default loops.
                    Dim RtnHat As ObjectIdCollection = New ObjectIdCollection({Bid})
                    HatObj.AppendLoop(HatchLoopTypes.External, RtnHat)
                Next Bid

                'add interior boundaries
                If RtnInn.Count > 0I Then
                    For Each Bid As ObjectId In RtnInn
                        Dim RtnHat As ObjectIdCollection = New ObjectIdCollection({Bid})
                        HatObj.AppendLoop(HatchLoopTypes.Default, RtnHat)
                    Next Bid
                End If

                'evaluate hatch
                HatObj.EvaluateHatch(True)

                'delete boundaries if not retaining
                If Not WrkDat.BndRetain Then
                    ' Boundaries are erased only after EvaluateHatch has built the fill from them;
                    ' both the generated polylines and the entities given by handle are erased.
                    For Each BndOid As ObjectId In RtnOut
                        Dim HndObj As DBObject = TrnAct.GetObject(BndOid, OpenMode.ForWrite)
                        HndObj.Erase()
                    Next BndOid
                    For Each BndOid As ObjectId In RtnInn
                        Dim HndObj As DBObject = TrnAct.GetObject(BndOid, OpenMode.ForWrite)
                        HndObj.Erase()
                    Next BndOid
                End If

                'return objectid
                HatchAddX = HatObj.ObjectId

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Only AutoCAD runtime exceptions are caught here. The error is echoed and passed
                ' on, since the hatch may already be appended when one occurs.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.ToString, True)
                Throw
            End Try

        End If

    End Function
    ''' <summary>
    ''' Builds a spline through the saved vertices as fit points; an order of 4 makes it cubic, and
    ''' a fit tolerance of 0 makes it pass through every point.
    ''' </summary>
    Private Function SplineAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord, WrkDat As GenTypeDef.DsSplineX) As ObjectId
        Dim SplObj As Spline                                                    'spline object
        Dim SplPts As Point3dCollection

        'init return value to null
        SplineAddX = ObjectId.Null

        'build point collection
        SplPts = New Point3dCollection
        For Each Pnt As GenTypeDef.PointXYZ In WrkDat.VtxPts
            SplPts.Add(New Point3d(Pnt.X, Pnt.Y, Pnt.Z))
        Next Pnt

        'create spline
        SplObj = New Spline(SplPts, 4I, 0.0R)
        ' Database defaults are applied first so that the layer, color and linetype set next
        ' override them.
        SplObj.SetDatabaseDefaults(DatBas)
        SplObj.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
        SplObj.Color = Value2Color(WrkDat.Color)
        SplObj.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
        BlkRec.AppendEntity(SplObj)
        TrnAct.AddNewlyCreatedDBObject(SplObj, True)

        'return objectid
        SplineAddX = SplObj.ObjectId

    End Function

#End Region

End Module
