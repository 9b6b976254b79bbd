' Holds a set of drawing commands for BricsCAD that draw curves, outlines, buffers, labels,
' leaders and traverses. Each command clears the command help and prompts through the active
' editor. If any prompt returns a status other than OK, the command stops without changing the
' drawing. Otherwise it opens a transaction on the active database, adds entities through the
' SupExtBlockRec helpers or directly to a block table record, and commits. The commands share no
' state with each other, apart from the last chosen options, which are kept in the registry under
' "ToolPac", and settings read from system variables such as TEXTSIZE and the editor's decimal
' count.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput

Public Module DrawCmdUtils

    ''' <summary>
    ''' Draws one cubic spline from four picked points: the beginning point, a reference that sets
    ''' the start tangent, the ending point, and a reference that sets the end tangent. The command
    ''' ends at the first prompt that PmtGetPoint reports as not accepted.
    ''' </summary>
    Public Sub BezierSpline()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim B As New GenTypeDef.PointXYZ
        Dim R1 As New GenTypeDef.PointXYZ
        Dim R2 As New GenTypeDef.PointXYZ
        Dim E As New GenTypeDef.PointXYZ
        Dim NoPnt As New GenTypeDef.PointXYZ
        ' NoPnt is a fresh PointXYZ passed as the base point for the two end points, while each
        ' reference prompt gets its own end point as the base.
        If AcdApp.PmtGetPoint("DS> Beginning Point: ", NoPnt, B, False, False) = False Then
            Exit Sub
        End If
        If AcdApp.PmtGetPoint("DS> Beginning Reference: ", B, R1, True, False) = False Then
            Exit Sub
        End If
        If AcdApp.PmtGetPoint("DS> Ending Point: ", NoPnt, E, False, False) = False Then
            Exit Sub
        End If
        If AcdApp.PmtGetPoint("DS> Ending Reference: ", E, R2, True, False) = False Then
            Exit Sub
        End If

        Dim AcCurDb As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using AcTrans As Transaction = AcCurDb.TransactionManager.StartTransaction()

            Dim AcBlkTbl As BlockTable
            AcBlkTbl = AcCurDb.BlockTableId.GetObject(OpenMode.ForWrite)
            Dim AcPts As New Point3dCollection
            AcPts.Add(GenTypeDef.XYZ2P3D(B))
            AcPts.Add(GenTypeDef.XYZ2P3D(R1))
            AcPts.Add(GenTypeDef.XYZ2P3D(R2))
            AcPts.Add(GenTypeDef.XYZ2P3D(E))
            ' Four control points at degree 3 with the clamped knot vector {0,0,0,0,1,1,1,1} form
            ' a single Bezier segment. The curve starts at B and ends at E, is tangent toward R1
            ' at the start and toward R2 at the end, and does not pass through R1 or R2. The empty
            ' weight collection makes the spline non-rational.
            Dim AcSpl As New Spline(3, False, False, False, AcPts, New DoubleCollection({0, 0, 0, 0, 1, 1, 1, 1}), New DoubleCollection, 0, 0)
            AcSpl.SetDatabaseDefaults(AcCurDb)
            ' The spline goes into the editor's active space through ActSpc rather than into a
            ' table looked up in this transaction, so it is registered with AcTrans on the next
            ' line before the commit.
            SupExtEditor.ActSpc.AppendEntity(AcSpl)
            AcTrans.AddNewlyCreatedDBObject(AcSpl, True)
            AcTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' For each selected entity, draws a closed rectangle around its geometric extents in the block
    ''' that owns the entity. In "Cube" mode, an entity whose extents have a nonzero thickness
    ''' instead gets a box solid extruded from that rectangle.
    ''' </summary>
    Public Sub BoundBox()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim ToolStr As String = "DrwBndBox"

        Dim AcTypValAr As New List(Of TypedValue)
        ' The "*" start filter accepts every entity type, so the filter does not narrow the
        ' selection.
        AcTypValAr.Add(New TypedValue(DxfCode.Start, "*"))
        Dim AcSelFt As New SelectionFilter(AcTypValAr.ToArray)
        Dim AcPmtSSetRes As PromptSelectionResult
        AcPmtSSetRes = SupExtEditor.ActEdt.GetSelection(AcSelFt)
        If AcPmtSSetRes.Status = PromptStatus.OK Then

            Dim AcPmtKeywords As New PromptKeywordOptions(vbCrLf & "DS> Bounding:")
            AcPmtKeywords.Keywords.Add("Box")
            AcPmtKeywords.Keywords.Add("Cube")
            ' The option chosen last time is read back as the default, falling back to "Box" when
            ' nothing is stored.
            AcPmtKeywords.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", ToolStr, "PriOpt", "Box")
            Dim AcPmtKeywordsRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(AcPmtKeywords)
            If AcPmtKeywordsRes.Status = PromptStatus.OK Then
                ' The choice is saved only after the keyword prompt succeeds, so cancelling keeps
                ' the previous default.
                SupExtRegistry.RegPutValue("ToolPac", ToolStr, "PriOpt", AcPmtKeywordsRes.StringResult)

                Dim AcObjIdSet As New List(Of ObjectId)(AcPmtSSetRes.Value.GetObjectIds())
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    Dim AcExts As Extents3d
                    Dim AcEnt As Entity
                    Dim AcBlkTblRec As BlockTableRecord
                    Dim AcPtsAr As List(Of Point3d)
                    Dim AcPlnRes As Polyline
                    Dim AcRegRes As Teigha.DatabaseServices.Region
                    Dim AcSldRes As Solid3d
                    For Each AcObjId As ObjectId In AcObjIdSet
                        AcEnt = AcObjId.GetObject(OpenMode.ForRead)
                        AcExts = AcEnt.GeometricExtents
                        ' The owner block is opened for write, so the new outline lands beside its
                        ' source entity, whether that is in model space, a layout or a block
                        ' definition.
                        AcBlkTblRec = AcEnt.BlockId.GetObject(OpenMode.ForWrite)

                        ' The rectangle is built from the 2D corners of the extents and lifted to
                        ' the lowest Z of the extents, so it sits under the entity. It copies
                        ' layer, color and the other common properties from the entity.
                        AcPtsAr = SupExtExtents3d.Points2D(AcExts)
                        AcPlnRes = SupExtPoint3d.ToPolyline(AcPtsAr)
                        AcPlnRes.SetPropertiesFrom(AcEnt)
                        AcPlnRes.Elevation = AcExts.MinPoint.Z
                        AcPlnRes.Closed = True
                        AcBlkTblRec.AppendEntity(AcPlnRes)
                        AcTrans.AddNewlyCreatedDBObject(AcPlnRes, True)

                        ' Flat entities, whose extents have zero thickness, keep the plain
                        ' rectangle even in "Cube" mode, because extruding by zero would give no
                        ' solid.
                        If AcPmtKeywordsRes.StringResult = "Cube" AndAlso SupExtExtents3d.Thickness(AcExts) <> 0 Then
                            ' The region is built from the rectangle just committed to the block.
                            ' It is then extruded by the height of the extents with a taper angle
                            ' of 0, so the solid spans from the minimum Z to the maximum Z.
                            AcRegRes = SupExtBlockRec.AddRegion(AcBlkTblRec, SupExtObjectId.ToList(AcPlnRes.ObjectId))
                            AcSldRes = New Solid3d
                            AcSldRes.Extrude(AcRegRes, SupExtExtents3d.Thickness(AcExts), 0)
                            AcBlkTblRec.AppendEntity(AcSldRes)
                            AcTrans.AddNewlyCreatedDBObject(AcSldRes, True)
                            ' The region and rectangle only served as construction geometry and
                            ' are erased once the solid exists, leaving only the solid for this
                            ' entity.
                            AcRegRes.Erase()
                            AcPlnRes.Erase()
                        End If

                    Next

                    AcTrans.Commit()
                End Using

            End If
        End If
    End Sub

    ''' <summary>
    ''' Places one point entity at the center of the geometric extents of each selected entity, in
    ''' the active space, and gives it the properties of its source entity.
    ''' </summary>
    Public Sub BoundCenter()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcTypValAr As New List(Of TypedValue)
        AcTypValAr.Add(New TypedValue(DxfCode.Start, "*"))
        Dim AcSelFt As New SelectionFilter(AcTypValAr.ToArray)
        Dim AcPmtSSetRes As PromptSelectionResult
        AcPmtSSetRes = SupExtEditor.ActEdt.GetSelection(AcSelFt)
        If AcPmtSSetRes.Status = PromptStatus.OK Then

            Dim AcObjIdSet As New List(Of ObjectId)(AcPmtSSetRes.Value.GetObjectIds())
            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                Dim AcEnt As Entity
                Dim AcDbPnt As DBPoint
                For Each AcObjId As ObjectId In AcObjIdSet
                    AcEnt = AcObjId.GetObject(OpenMode.ForRead)

                    AcDbPnt = SupExtBlockRec.AddPoint(SupExtEditor.ActSpc, SupExtExtents3d.Center(AcEnt.GeometricExtents))
                    AcDbPnt.SetPropertiesFrom(AcEnt)
                Next

                AcTrans.Commit()
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Builds a buffer outline around the vertices of the selected objects at a chosen offset
    ''' distance. A circle is drawn around every vertex, and a strip is drawn along each segment
    ''' between consecutive vertices of the same object. All shapes are merged into one region, and
    ''' that region is turned back into polylines in model space.
    ''' </summary>
    Public Sub Buffer()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Objects ...", True)

        Dim AcTypValAr As New List(Of TypedValue)
        AcTypValAr.Add(New TypedValue(DxfCode.Start, "*"))
        Dim AcSelFt As New SelectionFilter(AcTypValAr.ToArray)
        Dim AcPmtSSetRes As PromptSelectionResult
        AcPmtSSetRes = SupExtEditor.ActEdt.GetSelection(AcSelFt)
        If AcPmtSSetRes.Status = PromptStatus.OK Then

            Dim AcPmtDistOpts As New PromptDistanceOptions(vbCrLf & "DS> Offset Distance:")
            ' The current TEXTSIZE is offered as the default distance, so pressing Enter buffers
            ' by one text height.
            AcPmtDistOpts.DefaultValue = CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("TEXTSIZE"))
            Dim AcPmtDistRes As PromptDoubleResult
            AcPmtDistRes = SupExtEditor.ActEdt.GetDistance(AcPmtDistOpts)
            If AcPmtDistRes.Status = PromptStatus.OK Then

                ' Collects the ids of every temporary circle and strip, so they can be turned into
                ' regions and later erased.
                Dim AcObjIdSet As List(Of ObjectId) = New List(Of ObjectId)

                Dim AcDbs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                Using AcTrans As Transaction = AcDbs.TransactionManager.StartTransaction()

                    Dim AcSpc As BlockTableRecord = AcTrans.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(AcDbs), OpenMode.ForWrite)

                    Dim AcEnt As Entity
                    Dim SelPtsAr As Point3dCollection = Nothing
                    Dim FirPnt, SecPnt As Point3d
                    Dim HasFir As Boolean
                    Dim AcPln As Polyline
                    Dim FirAzi As Double
                    Dim AcPlnSet As Polyline
                    For Each AcObjId As ObjectId In AcPmtSSetRes.Value.GetObjectIds()
                        AcEnt = AcTrans.GetObject(AcObjId, OpenMode.ForRead)
                        ' The vertices of each object come from GenOther.ObjPointsGetX, and are
                        ' walked in the order that call returns them.
                        SelPtsAr = GenOther.ObjPointsGetX(AcEnt.Database, AcTrans, AcObjId, -1)

                        ' HasFir is reset for each object, so no strip joins the last vertex of
                        ' one object to the first vertex of the next. The first vertex of each
                        ' object gets only its circle.
                        HasFir = False
                        For Each SegPnt As Point3d In SelPtsAr
                            SecPnt = SegPnt

                            ' Two vertices at X minus and X plus the distance, each with bulge 1,
                            ' form two half circles, which together make a full circle. For a
                            ' vertex at (10,5) with distance 2, the vertices are (8,5) and (12,5),
                            ' giving a circle of radius 2 centered on the vertex.
                            AcPln = New Polyline(2)
                            AcPln.SetDatabaseDefaults()
                            AcPln.AddVertexAt(0, New Point2d(SecPnt.X - AcPmtDistRes.Value, SecPnt.Y), 1, 0, 0)
                            AcPln.AddVertexAt(1, New Point2d(SecPnt.X + AcPmtDistRes.Value, SecPnt.Y), 1, 0, 0)
                            AcPln.Closed = True
                            AcSpc.AppendEntity(AcPln)
                            AcTrans.AddNewlyCreatedDBObject(AcPln, True)
                            AcObjIdSet.Add(AcPln.ObjectId)

                            If HasFir Then
                                AcPlnSet = New Polyline(4)
                                AcPlnSet.SetDatabaseDefaults()
                                ' The strip corners are offset from both segment ends a quarter
                                ' turn to each side of the segment direction (+270 and +90), in
                                ' order first-left, second-left, second-right, first-right, so the
                                ' outline does not cross itself. A segment 10 long with distance 2
                                ' gives a 10 by 4 rectangle that joins the two vertex circles
                                ' tangentially.
                                FirAzi = GenMath.AzimuthX(GenTypeDef.P3D2XYZ(FirPnt), GenTypeDef.P3D2XYZ(SecPnt))
                                AcPlnSet.AddVertexAt(0, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(FirPnt), FirAzi + 270, AcPmtDistRes.Value)), 0, 0, 0)
                                AcPlnSet.AddVertexAt(1, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(SecPnt), FirAzi + 270, AcPmtDistRes.Value)), 0, 0, 0)
                                AcPlnSet.AddVertexAt(2, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(SecPnt), FirAzi + 90, AcPmtDistRes.Value)), 0, 0, 0)
                                AcPlnSet.AddVertexAt(3, GenTypeDef.XYZ2P2D(GenMath.PntPolarX(GenTypeDef.P3D2XYZ(FirPnt), FirAzi + 90, AcPmtDistRes.Value)), 0, 0, 0)
                                AcPlnSet.Closed = True
                                AcSpc.AppendEntity(AcPlnSet)
                                AcTrans.AddNewlyCreatedDBObject(AcPlnSet, True)
                                AcObjIdSet.Add(AcPlnSet.ObjectId)
                            End If
                            ' The current vertex becomes the start of the next strip of the same
                            ' object.
                            FirPnt = SecPnt
                            HasFir = True
                        Next

                    Next

                    Dim AcEntAr As New DBObjectCollection
                    For Each AcCurId As ObjectId In AcObjIdSet
                        AcEnt = AcTrans.GetObject(AcCurId, OpenMode.ForRead)
                        AcEntAr.Add(AcEnt)
                    Next

                    ' CreateFromCurves returns one region for each closed loop it finds, so each
                    ' circle and each strip becomes its own region.
                    Dim AcRegAr As DBObjectCollection = Teigha.DatabaseServices.Region.CreateFromCurves(AcEntAr)
                    Dim AcReg As Teigha.DatabaseServices.Region = AcRegAr(0)
                    AcReg.SetDatabaseDefaults()
                    Dim IdxInt As Integer
                    ' All other regions are united into the first one, and each merged region is
                    ' disposed because it is never added to the database.
                    For IdxInt = 1 To AcRegAr.Count - 1
                        AcReg.BooleanOperation(BooleanOperationType.BoolUnite, DirectCast(AcRegAr(IdxInt), Teigha.DatabaseServices.Region))
                        DirectCast(AcRegAr(IdxInt), Teigha.DatabaseServices.Region).Dispose()
                    Next
                    AcSpc.AppendEntity(AcReg)
                    AcTrans.AddNewlyCreatedDBObject(AcReg, True)

                    ' The temporary circles and strips are erased once the united region holds the
                    ' combined shape.
                    For Each AcObjId As ObjectId In AcObjIdSet
                        AcEnt = AcObjId.GetObject(OpenMode.ForWrite)
                        AcEnt.Erase()
                    Next

                    ' The united region is converted back to polylines. These are the only lasting
                    ' result, and the region itself is erased below.
                    Dim AcPlnCol As DBObjectCollection = SupExtRegion.ToPolylines(AcReg)
                    For Each AcPlnEnt As Entity In AcPlnCol
                        AcSpc.AppendEntity(AcPlnEnt)
                        AcTrans.AddNewlyCreatedDBObject(AcPlnEnt, True)
                    Next

                    AcReg.Erase()

                    AcTrans.Commit()
                End Using

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the complement of a picked arc: a copy with its start and end angles exchanged. Arcs
    ''' run counterclockwise from start to end, so an arc from 0° to 90° yields one from 90° to 0°,
    ''' covering the remaining 270° of the same circle.
    ''' </summary>
    Public Sub Complement()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim AcPmtEntOptions As New PromptEntityOptions(vbLf & "DS> Select Existing Arc:")
        AcPmtEntOptions.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Only Arc entities, and classes derived from them, are accepted by the pick.
        AcPmtEntOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.Arc), True)

        Dim AcPmtEntRes As PromptEntityResult
        AcPmtEntRes = SupExtEditor.ActEdt.GetEntity(AcPmtEntOptions)
        If AcPmtEntRes.Status = PromptStatus.OK Then
            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                Dim Arc1, Arc2 As Arc
                Dim AcObjId As ObjectId
                AcObjId = AcPmtEntRes.ObjectId()
                Arc2 = AcObjId.GetObject(OpenMode.ForRead)
                ' The clone keeps center, radius, layer and the other properties of the picked
                ' arc, which itself stays unchanged.
                Arc1 = Arc2.Clone
                With Arc1
                    ' SwapWith receives the two angle properties. VB passes properties given to
                    ' ByRef parameters by copy-in and copy-out, so the exchanged values are
                    ' written back to the clone.
                    AppSupport.SwapWith(Arc1.StartAngle, Arc1.EndAngle)
                End With

                ' The new arc always goes into model space, even when the picked arc lies
                ' elsewhere.
                AcBlkTblRec.AppendEntity(Arc1)
                AcTrans.AddNewlyCreatedDBObject(Arc1, True)

                AcTrans.Commit()
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Draws a set of concentric circles around a picked center. The first circle has the entered
    ''' radius, and each following circle is larger by the entered spacing.
    ''' </summary>
    Public Sub Concentric()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions As PromptPointOptions
        Dim AcPmtPntRes As PromptPointResult
        Dim AcPmtDistOptions As PromptDistanceOptions
        Dim AcPmtDblRes As PromptDoubleResult
        Dim AcPmtBtwRes As PromptDoubleResult
        Dim AcPmtIntOptions As PromptIntegerOptions
        Dim AcPmtIntRes As PromptIntegerResult

        AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Center Point:")
        AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            AcPmtDistOptions = New PromptDistanceOptions(vbCrLf & "DS> Radius of First:")
            ' Using the center as base point lets the first radius be picked with a rubber band
            ' from the center.
            AcPmtDistOptions.BasePoint = AcPmtPntRes.Value
            AcPmtDistOptions.UseBasePoint = True

            AcPmtDblRes = SupExtEditor.ActEdt.GetDistance(AcPmtDistOptions)
            If AcPmtDblRes.Status = PromptStatus.OK Then

                AcPmtIntOptions = New PromptIntegerOptions(vbCrLf & "DS> Number of Circles:")
                AcPmtIntRes = SupExtEditor.ActEdt.GetInteger(AcPmtIntOptions)
                If AcPmtIntRes.Status = PromptStatus.OK Then

                    AcPmtDistOptions = New PromptDistanceOptions(vbCrLf & "DS> Distance Between:")
                    AcPmtBtwRes = SupExtEditor.ActEdt.GetDistance(AcPmtDistOptions)
                    If AcPmtBtwRes.Status = PromptStatus.OK Then

                        Dim AcRad As Double = AcPmtDblRes.Value

                        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            ' Radius 5, count 3 and spacing 2 give circles of radius 5, 7 and 9. A
                            ' count of 0 or less runs the loop zero times and draws nothing.
                            For LoopInt As Integer = 1 To AcPmtIntRes.Value

                                SupExtBlockRec.AddCircle(SupExtEditor.ActSpc, AcPmtPntRes.Value, AcRad)
                                AcRad += AcPmtBtwRes.Value

                            Next

                            AcTrans.Commit()
                        End Using

                    End If
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Labels a picked coordinate with an ordinate dimension whose text shows X and Y, X, Y and Z,
    ''' or only Z, depending on the chosen option. The option is remembered in the registry.
    ''' </summary>
    Public Sub CoordLabel()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim ToolStr As String = "DrwLabXyz"
        Dim AcPmtKeywords As PromptKeywordOptions
        Dim AcPmtKeywordsRes As PromptResult
        AcPmtKeywords = New PromptKeywordOptions(vbCrLf & "DS> Label Option:")
        AcPmtKeywords.Keywords.Add("2dimensions")
        AcPmtKeywords.Keywords.Add("3dimensions")
        AcPmtKeywords.Keywords.Add("Elevation")
        AcPmtKeywords.Keywords.Default = SupExtRegistry.RegGetValue("ToolPac", ToolStr, "PriOpt", "Elevation")

        AcPmtKeywordsRes = SupExtEditor.ActEdt.GetKeywords(AcPmtKeywords)
        If AcPmtKeywordsRes.Status = PromptStatus.OK Then
            SupExtRegistry.RegPutValue("ToolPac", ToolStr, "PriOpt", AcPmtKeywordsRes.StringResult)

            Dim InsXYZ As Point3d
            Dim AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Coordinate Point:")
            Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
            If AcPmtPntRes.Status = PromptStatus.OK Then
                InsXYZ = AcPmtPntRes.Value
                Dim AcPmtPnt2Options = New PromptPointOptions(vbCrLf & "DS> Label Point:")
                AcPmtPnt2Options.UseBasePoint = True
                AcPmtPnt2Options.BasePoint = InsXYZ
                AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPnt2Options)
                If AcPmtPntRes.Status = PromptStatus.OK Then

                    ' The decimal count comes from the editor, so with 2 decimals the format is
                    ' "F2" and X 1250.5 prints as "1250.50".
                    Dim MyNum As Integer = SupExtEditor.Decimals(SupExtEditor.ActEdt)
                    Dim MyFmt As String = "F" & MyNum.ToString
                    Dim AcPmtMsg As String = ""
                    ' Only the first character of the keyword is tested: "2" gives "X:…  Y:…", "3"
                    ' adds Z, and "E" gives Z alone. For the point (1250.5, 300, 12.25) and "F2",
                    ' the 2D text is "X:1250.50  Y:300.00".
                    If AcPmtKeywordsRes.StringResult.StartsWith("2") Then
                        AcPmtMsg = String.Format("X:{0}  Y:{1}",
InsXYZ.X.ToString(MyFmt), InsXYZ.Y.ToString(MyFmt))

                    ElseIf AcPmtKeywordsRes.StringResult.StartsWith("3") Then
                        AcPmtMsg = String.Format("X:{0}  Y:{1}  Z:{2}",
InsXYZ.X.ToString(MyFmt), InsXYZ.Y.ToString(MyFmt), InsXYZ.Z.ToString(MyFmt))
                    ElseIf AcPmtKeywordsRes.StringResult.StartsWith("E") Then
                        AcPmtMsg = String.Format("Z:{0}",
InsXYZ.Z.ToString(MyFmt))
                    End If

                    Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                        ' The coordinate point and the label point are passed to AddDimOrd
                        ' together with the text, which is used as the dimension text.
                        SupExtBlockRec.AddDimOrd(SupExtEditor.ActSpc, InsXYZ, AcPmtPntRes.Value, AcPmtMsg)
                        AcTrans.Commit()
                    End Using

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a line from the first point toward the second point, ending at the fraction of the way
    ''' given by an integer numerator over an integer denominator.
    ''' </summary>
    Public Sub Fractional()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> First Point:")
        Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            Dim AcPmtPnt2Options = New PromptPointOptions(vbCrLf & "DS> Second Point:")
            AcPmtPnt2Options.BasePoint = AcPmtPntRes.Value
            AcPmtPnt2Options.UseBasePoint = True
            Dim AcPmtPnt2Res = SupExtEditor.ActEdt.GetPoint(AcPmtPnt2Options)

            If AcPmtPnt2Res.Status = PromptStatus.OK Then
                Dim AcPmtIntOptions As PromptIntegerOptions
                Dim AcPmtIntRes As PromptIntegerResult
                AcPmtIntOptions = New PromptIntegerOptions(vbCrLf & "DS> Integer Numerator:")
                AcPmtIntRes = SupExtEditor.ActEdt.GetInteger(AcPmtIntOptions)
                If AcPmtIntRes.Status = PromptStatus.OK Then

                    Dim AcPmtIntOpt2Options As PromptIntegerOptions
                    Dim AcPmtInt2Res As PromptIntegerResult
                    AcPmtIntOpt2Options = New PromptIntegerOptions(vbCrLf & "DS> Integer Denominator:")
                    AcPmtInt2Res = SupExtEditor.ActEdt.GetInteger(AcPmtIntOpt2Options)
                    If AcPmtInt2Res.Status = PromptStatus.OK Then

                        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                            Dim AcDis As Double = SupGenMath.Distance(AcPmtPntRes.Value, AcPmtPnt2Res.Value, False)
                            ' Both integers are converted to Double before DivideBy, so 1 and 4
                            ' give 0.25 rather than an integer quotient.
                            Dim FracVal As Double = SupGenDouble.DivideBy(SupExtInteger.ToDouble(AcPmtIntRes.Value), SupExtInteger.ToDouble(AcPmtInt2Res.Value))
                            ' PartWayTo receives both points and the fraction. For points 100
                            ' apart and 1/4, the line drawn is 25 long and points toward the
                            ' second point.
                            Dim AcPntRes As Point3d = SupExtPoint3d.PartWayTo(AcPmtPntRes.Value, AcPmtPnt2Res.Value, FracVal)

                            SupExtBlockRec.AddLine(SupExtEditor.ActSpc, AcPmtPntRes.Value, AcPntRes)

                            AcTrans.Commit()
                        End Using

                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Labels a picked point with an ordinate dimension whose text gives the northing (Y) on the
    ''' first line and the easting (X) on the second.
    ''' </summary>
    Public Sub LabelCoord()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Coordinate Point:")
        Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            Dim AcPmtPnt2Options = New PromptPointOptions(vbCrLf & "DS> Label Point:")
            AcPmtPnt2Options.UseBasePoint = True
            AcPmtPnt2Options.BasePoint = AcPmtPntRes.Value
            Dim AcPmtPnt2Res = SupExtEditor.ActEdt.GetPoint(AcPmtPnt2Options)
            If AcPmtPnt2Res.Status = PromptStatus.OK Then

                Dim AcPmtMsg As String = ""
                ' "\P" is the MText paragraph break, so the text shows as two lines, such as
                ' "N:300.00" over "E:1250.50" with 2 decimals.
                AcPmtMsg = AcPmtMsg & "N:" & AcPmtPntRes.Value.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                AcPmtMsg = AcPmtMsg & "\P"
                AcPmtMsg = AcPmtMsg & "E:" & AcPmtPntRes.Value.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    ' The dimension is written to model space, not to the editor's active space.
                    Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    SupExtBlockRec.AddDimOrd(AcBlkTblRec, AcPmtPntRes.Value, AcPmtPnt2Res.Value, AcPmtMsg)
                    AcTrans.Commit()
                End Using

            End If
        End If
    End Sub
    ''' <summary>
    ''' Labels a picked straight segment with two MText items at its midpoint. On one side goes the
    ''' direction, as a bearing when LabOpt is "B" and otherwise as a degree-minute-second azimuth.
    ''' On the other side goes the length, with the decimal count set in the editor.
    ''' </summary>
    Public Sub LabelDirDis(ByVal LabOpt As String)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtEntOptions As PromptEntityOptions
        Dim AcPmtEntRes As PromptEntityResult
        AcPmtEntOptions = New PromptEntityOptions(vbCrLf & "DS> Select Segment to Label:")
        AcPmtEntRes = SupExtEditor.ActEdt.GetEntity(AcPmtEntOptions)
        If AcPmtEntRes.Status = PromptStatus.OK Then
            Dim AcNodeXyz As Point3d
            Dim InsXYZ As Point3d
            Dim NodeXyz As Point3d
            Dim SegAzi As Double
            Dim SegDis As Double
            Dim MyDec As Integer
            Dim MyFmt As String
            Dim MsgStr As String
            Dim MsgBrg As String
            Dim MsgInt As String
            ' The picked point is first snapped to the nearest point on the segment. The midpoint
            ' and end snaps are then taken from that point, so they refer to the same segment.
            NodeXyz = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, AcPmtEntRes.PickedPoint, "_nea", True)
            InsXYZ = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, NodeXyz, "_mid", True)
            AcNodeXyz = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, NodeXyz, "_end", True)
            ' The far end is rebuilt by going from the snapped end through the midpoint for twice
            ' the end-to-mid distance. With the end at (0,0) and the midpoint at (5,0), this gives
            ' (10,0), the opposite end.
            NodeXyz = SupGenMath.PntPolar(AcNodeXyz, SupGenMath.Azimuth(AcNodeXyz, InsXYZ), SupGenMath.Distance(AcNodeXyz, InsXYZ, False) * 2, Double.MinValue)
            ' The direction and length run from the rebuilt far end to the snapped end, so the
            ' direction shown depends on which end the end snap found.
            SegAzi = SupGenMath.Azimuth(NodeXyz, AcNodeXyz)
            SegDis = SupGenMath.Distance(NodeXyz, AcNodeXyz, False)
            MyDec = SupExtEditor.Decimals(SupExtEditor.ActEdt)
            MyFmt = "F" & MyDec.ToString
            MsgStr = SupGenFormat.FmtDmsAng(SegAzi, 0)
            MsgBrg = SupGenFormat.FmtBearing(SegAzi, 0, 0)
            MsgInt = SegDis.ToString(MyFmt)
            ' The text offset from the segment is scaled by the current TEXTSIZE.
            Dim LabHei As Double = CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("TEXTSIZE"))

            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                ' The direction text sits 0.35 text heights toward azimuth +270 and hangs from its
                ' bottom center. The length sits the same distance toward +90 and hangs from its
                ' top center, so the two labels lie on opposite sides of the line. Both are
                ' rotated to the segment's math angle.
                SupExtBlockRec.AddMtext(AcBlkTblRec, SupGenMath.PntPolar(InsXYZ, SegAzi + 270, LabHei * 0.35, Double.MinValue), SupGenMath.AngleMath(NodeXyz, AcNodeXyz), AttachmentPoint.BottomCenter, CStr(IIf(LabOpt = "B", MsgBrg, MsgStr)))
                SupExtBlockRec.AddMtext(AcBlkTblRec, SupGenMath.PntPolar(InsXYZ, SegAzi + 90, LabHei * 0.35, Double.MinValue), SupGenMath.AngleMath(NodeXyz, AcNodeXyz), AttachmentPoint.TopCenter, MsgInt)

                AcTrans.Commit()
            End Using

        End If
    End Sub
    ''' <summary>
    ''' For each selected linear object, draws an aligned dimension from a picked point to the
    ''' closest point on that object, extended if needed. The text gives the distance along the
    ''' object followed by the measured offset.
    ''' </summary>
    Public Sub LabelDisObj()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Point to measure from:")
        Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            Dim AcTypValAr As New List(Of TypedValue)
            AcTypValAr.Add(New TypedValue(DxfCode.Start, "*"))

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Linear Objects ...", True)
            Dim AcSelFt As New SelectionFilter(AcTypValAr.ToArray)
            Dim AcPmtSSetRes As PromptSelectionResult
            AcPmtSSetRes = SupExtEditor.ActEdt.GetSelection(AcSelFt)
            If AcPmtSSetRes.Status = PromptStatus.OK Then

                Dim AcObjIdSet As New List(Of ObjectId)(AcPmtSSetRes.Value.GetObjectIds())
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    Dim AcLinSeg As Curve
                    Dim AcPt1 As Point3d
                    Dim AcDis As Double
                    Dim AcDim As Dimension
                    Dim DimStr As String
                    For Each AcObjId As ObjectId In AcObjIdSet
                        Dim AcEnt As Entity = AcObjId.GetObject(OpenMode.ForRead)
                        If SupExtEntity.IsLinear(AcEnt) Then
                            AcLinSeg = AcEnt

                            ' Passing True extends the curve, so the foot of the perpendicular may
                            ' lie beyond the real ends of the object.
                            AcPt1 = AcLinSeg.GetClosestPointTo(AcPmtPntRes.Value, True)
                            ' This is the distance along the curve from its start to the foot
                            ' point, or to the nearest end when the foot lies beyond it.
                            AcDis = AcLinSeg.GetDistAtPoint(AcLinSeg.GetClosestPointTo(AcPt1, False))
                            ' The text shows "D:" with three decimals and the culture's group
                            ' separators ("N3"), then a paragraph break, then "O:<>", where "<>"
                            ' is replaced by the measured offset. A station of 1234.5 prints as
                            ' "1,234.500" under an English culture.
                            DimStr = "D:" & AcDis.ToString("N3") & "\PO:<>"
                            AcDim = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, AcPmtPntRes.Value, AcPt1, DimStr)
                            ' Both extension lines are suppressed, so only the dimension line and
                            ' its text are drawn between the two points.
                            AcDim.Dimse1 = True
                            AcDim.Dimse2 = True

                        Else
                            ' Objects that fail the linear test are reported by handle and
                            ' skipped, and the rest of the selection is still processed.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Object [" & SupExtObjectId.AsString(AcObjId) & "] Not Linear !!!", True)
                        End If

                    Next

                    AcTrans.Commit()
                End Using

            End If
        End If
    End Sub
    ''' <summary>
    ''' Like the distance label above, but measured from the insertion points of selected blocks and
    ''' point entities to one chosen linear object. Each node gets an aligned dimension showing its
    ''' distance along the object and its offset.
    ''' </summary>
    Public Sub LabelDisOff()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtEntOptions As PromptEntityOptions
        Dim AcPmtEntRes As PromptEntityResult
        AcPmtEntOptions = New PromptEntityOptions(vbCrLf & "DS> Select Linear Object:")
        AcPmtEntRes = SupExtEditor.ActEdt.GetEntity(AcPmtEntOptions)
        If AcPmtEntRes.Status = PromptStatus.OK Then
            Dim AcTypValAr As New List(Of TypedValue)
            ' The selection is limited to block references and points, which are the two types
            ' handled in the loop.
            AcTypValAr.Add(New TypedValue(DxfCode.Start, "INSERT,POINT"))

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Nodal Objects ...", True)
            Dim AcSelFt As New SelectionFilter(AcTypValAr.ToArray)
            Dim AcPmtSSetRes As PromptSelectionResult
            AcPmtSSetRes = SupExtEditor.ActEdt.GetSelection(AcSelFt)
            If AcPmtSSetRes.Status = PromptStatus.OK Then

                Dim AcObjIdSet As New List(Of ObjectId)(AcPmtSSetRes.Value.GetObjectIds())
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    Dim AcEnt As Entity = AcPmtEntRes.ObjectId.GetObject(OpenMode.ForRead)
                    If SupExtEntity.IsLinear(AcEnt) Then
                        Dim AcLinSeg As Curve = AcEnt
                        Dim AcPt1 As Point3d
                        Dim AcPt2 As Point3d
                        Dim AcDim As Dimension
                        Dim AcDis As Double
                        Dim DimStr As String
                        Dim AcBlkRef As BlockReference
                        Dim AcDbPnt As DBPoint
                        For Each AcObjId As ObjectId In AcObjIdSet
                            ' The point is reset to its default on each pass, so a position from
                            ' the previous object is not reused when neither type matches.
                            AcPt1 = Nothing
                            AcEnt = AcObjId.GetObject(OpenMode.ForRead)
                            If TypeOf AcEnt Is BlockReference Then
                                AcBlkRef = AcEnt
                                AcPt1 = AcBlkRef.Position
                            ElseIf TypeOf AcEnt Is DBPoint Then
                                AcDbPnt = AcEnt
                                AcPt1 = AcDbPnt.Position
                            End If
                            If SupExtPoint3d.IsValid(AcPt1) Then
                                AcPt2 = AcLinSeg.GetClosestPointTo(AcPt1, True)
                                ' The foot is clamped back onto the curve before the distance is
                                ' measured, so a node beyond the end gets the distance to that
                                ' end.
                                AcDis = AcLinSeg.GetDistAtPoint(AcLinSeg.GetClosestPointTo(AcPt2, False))
                                DimStr = "D:" & AcDis.ToString("N3") & "\PO:<>"
                                AcDim = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, AcPt1, AcPt2, DimStr)
                                AcDim.Dimse1 = True
                                AcDim.Dimse2 = True
                            End If
                        Next
                    Else
                        ' When the chosen object is not linear, no dimensions are made, but the
                        ' empty transaction is still committed.
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Object Not Linear !!!", True)
                    End If

                    AcTrans.Commit()
                End Using

            End If
        End If
    End Sub
    ''' <summary>
    ''' Labels the length of a picked line or polyline segment with an aligned dimension that shows
    ''' only its text. The DIMTAD value echoed at the start controls whether the text sits above or
    ''' below the segment.
    ''' </summary>
    Public Sub LabelDistance()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim AcPmtEntOptions As PromptEntityOptions
        Dim AcPmtEntRes As PromptEntityResult
        Dim DimTad As Int32

        DimTad = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("DIMTAD"))
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> DIMTAD 1=Above, 4=Below, Current=" & DimTad, True)

        AcPmtEntOptions = New PromptEntityOptions(vbLf & "DS> Select Segment to Label:")
        AcPmtEntOptions.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Only lines and the three polyline classes can be picked, and the reject message is shown
        ' for anything else.
        AcPmtEntOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.Line), True)
        AcPmtEntOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.Polyline), True)
        AcPmtEntOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.Polyline2d), True)
        AcPmtEntOptions.AddAllowedClass(GetType(Teigha.DatabaseServices.Polyline3d), True)
        AcPmtEntRes = SupExtEditor.ActEdt.GetEntity(AcPmtEntOptions)
        If AcPmtEntRes.Status = PromptStatus.OK Then

            ' The end and midpoint snaps are both taken at the picked point, so they belong to the
            ' picked segment of a polyline.
            Dim SegLocEnd As Point3d = SupExtEditor.ActEdt.Snap("_END", AcPmtEntRes.PickedPoint)
            Dim SegLocMid As Point3d = SupExtEditor.ActEdt.Snap("_MID", AcPmtEntRes.PickedPoint)
            ' The fraction 2 from the snapped end through the midpoint gives the segment's other
            ' end, so the dimension spans the whole segment.
            Dim SegMidLoc As Point3d = SupExtPoint3d.PartWayTo(SegLocEnd, SegLocMid, 2)

            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                ' "<>" keeps the measured length as the displayed text.
                Dim Mdim As Dimension = SupExtBlockRec.AddDimAli(SupExtEditor.ActSpc, SegLocEnd, SegMidLoc, "<>")
                ' Suppressing both dimension lines and both extension lines leaves only the text
                ' visible.
                Mdim.Dimsd1 = True
                Mdim.Dimsd2 = True
                Mdim.Dimse1 = True
                Mdim.Dimse2 = True
                ' Turning off horizontal text inside and outside makes the text follow the
                ' segment's direction.
                Mdim.Dimtih = False
                Mdim.Dimtoh = False
                ' The text placement is copied from the database's DIMTAD value, so changing that
                ' variable before running the command changes the result.
                Mdim.Dimtad = SupExtDatabase.ActDbs.Dimtad
                AcTrans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws a multileader between two picked points with empty text, in the active space.
    ''' </summary>
    Public Sub LeaderBasic()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Leader Start Point:")
        Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            Dim AcPmtPnt2Options = New PromptPointOptions(vbCrLf & "DS> Leader End Point:")
            AcPmtPnt2Options.UseBasePoint = True
            AcPmtPnt2Options.BasePoint = AcPmtPntRes.Value
            Dim AcPmtPnt2Res = SupExtEditor.ActEdt.GetPoint(AcPmtPnt2Options)
            If AcPmtPnt2Res.Status = PromptStatus.OK Then

                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    SupExtBlockRec.AddMleader(SupExtEditor.ActSpc, AcPmtPntRes.Value, AcPmtPnt2Res.Value, "")

                    AcTrans.Commit()
                End Using

            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a multileader from a picked point to a label point, with text giving the point's two
    ''' coordinates. The prefixes and their order come from the registry.
    ''' </summary>
    Public Sub LeaderCoordAdd()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Coordinate Point:")
        Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            Dim AcPmtPnt2Options = New PromptPointOptions(vbCrLf & "DS> Label Point:")
            AcPmtPnt2Options.UseBasePoint = True
            AcPmtPnt2Options.BasePoint = AcPmtPntRes.Value
            Dim AcPmtPnt2Res = SupExtEditor.ActEdt.GetPoint(AcPmtPnt2Options)
            If AcPmtPnt2Res.Status = PromptStatus.OK Then

                Dim AcPmtMsg As String = ""
                ' The X and Y prefixes are read from the "AppGenSet" settings and default to "E:"
                ' and "N:".
                Dim ColXStr As String = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:")
                Dim ColYStr As String = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:")
                ' Northing comes first only when the Y prefix starts with "N" and the X prefix
                ' starts with "E". With the defaults and 2 decimals, the text reads "N:300.00", a
                ' paragraph break, then "E:1250.50". Any other prefixes put X first.
                If ColYStr.StartsWith("N") AndAlso ColXStr.StartsWith("E") Then
                    AcPmtMsg = AcPmtMsg & ColYStr & AcPmtPntRes.Value.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                    AcPmtMsg = AcPmtMsg & "\P"
                    AcPmtMsg = AcPmtMsg & ColXStr & AcPmtPntRes.Value.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                Else
                    AcPmtMsg = AcPmtMsg & ColXStr & AcPmtPntRes.Value.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                    AcPmtMsg = AcPmtMsg & "\P"
                    AcPmtMsg = AcPmtMsg & ColYStr & AcPmtPntRes.Value.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                End If
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    SupExtBlockRec.AddMleader(AcBlkTblRec, AcPmtPntRes.Value, AcPmtPnt2Res.Value, AcPmtMsg)
                    AcTrans.Commit()
                End Using

            End If
        End If

    End Sub
    ''' <summary>
    ''' Rewrites the text of selected ordinate dimensions, leaders and multileaders so it shows the
    ''' current coordinates of their anchor points. It uses the same prefix and order rules as
    ''' LeaderCoordAdd.
    ''' </summary>
    Public Sub LeaderCoordUpd()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim StrFmt As String
        Dim StrNrt, StrEst As String

        Dim AcTypValAr As New List(Of TypedValue)
        ' Selection is limited to dimensions, leaders and multileaders, which are the types tested
        ' in the loop.
        AcTypValAr.Add(New TypedValue(DxfCode.Start, "DIMENSION,LEADER,MULTILEADER"))
        Dim AcSelFt As New SelectionFilter(AcTypValAr.ToArray)
        Dim AcPmtSSetRes As PromptSelectionResult
        AcPmtSSetRes = SupExtEditor.ActEdt.GetSelection(AcSelFt)
        If AcPmtSSetRes.Status = PromptStatus.OK Then

            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim DimPnt As Point3d
                For Each AcObjId As ObjectId In AcPmtSSetRes.Value.GetObjectIds()
                    DimPnt = Nothing
                    ' Each entity is opened for write because its text is replaced further down.
                    Dim AcEnt As Entity = AcObjId.GetObject(OpenMode.ForWrite)
                    If TypeOf AcEnt Is Dimension Then
                        Dim AcDim As Dimension = AcEnt
                        ' Dimensions other than ordinate ones are skipped entirely and keep their
                        ' text.
                        If TypeOf AcEnt Is OrdinateDimension Then
                            Dim AcDimOrd As OrdinateDimension = AcDim
                            DimPnt = AcDimOrd.Origin
                        Else
                            Continue For
                        End If
                    ElseIf TypeOf AcEnt Is Leader Then
                        Dim AcLea As Leader = AcEnt
                        DimPnt = AcLea.StartPoint
                    ElseIf TypeOf AcEnt Is MLeader Then
                        Dim AcMlea As MLeader = AcEnt
                        DimPnt = AcMlea.GetFirstVertex(0)
                    End If

                    StrFmt = ""
                    ' The prefixes are read again for every entity. The result matches the format
                    ' used when the labels were created, as long as the registry values have not
                    ' changed since.
                    StrEst = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:")
                    StrNrt = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:")
                    If StrNrt.StartsWith("N") AndAlso StrEst.StartsWith("E") Then
                        StrFmt = StrFmt & StrNrt & DimPnt.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                        StrFmt = StrFmt & "\P"
                        StrFmt = StrFmt & StrEst & DimPnt.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                    Else
                        StrFmt = StrFmt & StrEst & DimPnt.X.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                        StrFmt = StrFmt & "\P"
                        StrFmt = StrFmt & StrNrt & DimPnt.Y.ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))
                    End If

                    ' SetText receives the entity as a plain Entity, together with the rebuilt
                    ' two-line text.
                    SupExtEntity.SetText(AcEnt, StrFmt)

                Next
                AcTrans.Commit()
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Draws a multileader from the pick point on a segment to a chosen label point, with text
    ''' showing the full length of that segment.
    ''' </summary>
    Public Sub LeaderDist()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtEntOptions As PromptEntityOptions
        Dim AcPmtEntRes As PromptEntityResult
        AcPmtEntOptions = New PromptEntityOptions(vbCrLf & "DS> Select Segment to Label:")
        AcPmtEntRes = SupExtEditor.ActEdt.GetEntity(AcPmtEntOptions)
        If AcPmtEntRes.Status = PromptStatus.OK Then
            Dim NodeXyz As Point3d
            Dim InsXYZ As Point3d
            Dim NodeXyx As Point3d
            Dim MsgStr As String
            Dim AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Label Point:")
            AcPmtPntOptions.UseBasePoint = True
            AcPmtPntOptions.BasePoint = AcPmtEntRes.PickedPoint
            Dim AcPmtOt3Res = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
            If AcPmtOt3Res.Status = PromptStatus.OK Then

                ' The nearest snap puts the pick exactly on the segment. The mid and end snaps
                ' taken from there give one end and the midpoint of the same segment.
                NodeXyx = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, AcPmtEntRes.PickedPoint, "_nea", True)

                InsXYZ = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, NodeXyx, "_mid", True)
                NodeXyz = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, NodeXyx, "_end", True)

                ' As in LabelDirDis, going from the end through the midpoint for twice their
                ' distance rebuilds the opposite end. The length printed is then the distance
                ' between the two ends.
                NodeXyx = SupGenMath.PntPolar(NodeXyz, SupGenMath.Azimuth(NodeXyz, InsXYZ), SupGenMath.Distance(NodeXyz, InsXYZ, False) * 2, Double.MinValue)

                MsgStr = SupGenMath.Distance(NodeXyx, NodeXyz, False).ToString("F" & SupExtEditor.Decimals(SupExtEditor.ActEdt))

                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    ' The leader starts at the raw pick point, not at the snapped point.
                    SupExtBlockRec.AddMleader(AcBlkTblRec, AcPmtEntRes.PickedPoint, AcPmtOt3Res.Value, MsgStr)
                    AcTrans.Commit()
                End Using

            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws a multileader from a begin point to an end point with typed text, then switches its
    ''' leader line to a spline.
    ''' </summary>
    Public Sub LeaderSplined()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions As PromptPointOptions
        AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Begin Point:")
        Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> End Point:")
            AcPmtPntOptions.UseBasePoint = True
            AcPmtPntOptions.BasePoint = AcPmtPntRes.Value
            Dim AcPmtOt3Res As PromptPointResult
            AcPmtOt3Res = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
            If AcPmtOt3Res.Status = PromptStatus.OK Then

                Dim AcPmtStrOptions As PromptStringOptions
                Dim AcPmtOt4Res As PromptResult
                AcPmtStrOptions = New PromptStringOptions(vbCrLf & "DS> Leader Text:")
                AcPmtOt4Res = SupExtEditor.ActEdt.GetString(AcPmtStrOptions)
                If AcPmtOt4Res.Status = PromptStatus.OK Then

                    Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                        Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                        Dim AcDbEnt As MLeader = SupExtBlockRec.AddMleader(AcBlkTblRec, AcPmtPntRes.Value, AcPmtOt3Res.Value, AcPmtOt4Res.StringResult)
                        ' The multileader returned by AddMleader is changed before the commit, so
                        ' the spline type is saved with it.
                        AcDbEnt.LeaderLineType = LeaderType.SplineLeader

                        AcTrans.Commit()
                    End Using

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a multileader with typed text between two picked points, in model space.
    ''' </summary>
    Public Sub LeaderText()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions As New PromptPointOptions(vbCrLf & "DS> Leader Start Point:")
        Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            AcPmtPntOptions = New PromptPointOptions(vbCrLf & "DS> Leader End Point:")
            AcPmtPntOptions.UseBasePoint = True
            AcPmtPntOptions.BasePoint = AcPmtPntRes.Value
            Dim AcPmtOt3Res = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
            If AcPmtOt3Res.Status = PromptStatus.OK Then

                Dim AcPmtStrOptions As PromptStringOptions
                Dim AcPmtOt4Res As PromptResult
                AcPmtStrOptions = New PromptStringOptions(vbCrLf & "DS> Leader Text:")
                AcPmtOt4Res = SupExtEditor.ActEdt.GetString(AcPmtStrOptions)
                If AcPmtOt4Res.Status = PromptStatus.OK Then

                    Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                        Dim AcBlkTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                        SupExtBlockRec.AddMleader(AcBlkTblRec, AcPmtPntRes.Value, AcPmtOt3Res.Value, AcPmtOt4Res.StringResult)

                        AcTrans.Commit()
                    End Using

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeatedly asks for a percentage and places a point at that share of the length of one
    ''' chosen linear object. It echoes each point's coordinates and stops when the prompt returns
    ''' anything but a number.
    ''' </summary>
    Public Sub PointsAtPerc()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtEntOptions As New PromptEntityOptions(vbCrLf & "DS> Select Linear Object:")
        Dim AcPmtEntRes As PromptEntityResult
        AcPmtEntRes = SupExtEditor.ActEdt.GetEntity(AcPmtEntOptions)
        If AcPmtEntRes.Status = PromptStatus.OK Then

            Dim AcEnDone As Boolean = False
            Dim AcPmtNumOptions As PromptDoubleOptions
            Dim AcPmtNumRes As PromptDoubleResult
            Dim AcLinSeg As Curve
            Dim AcDbPt1 As Point3d
            Dim AcDbPt As DBPoint
            ' The loop ends on Enter, which AllowNone turns into a None status rather than an
            ' error, and also on Esc. Both set the done flag.
            While AcEnDone = False
                AcPmtNumOptions = New PromptDoubleOptions(vbCrLf & "DS> Percent Distance (0.0 to 100.0):")
                AcPmtNumOptions.AllowNone = True
                AcPmtNumRes = SupExtEditor.ActEdt.GetDouble(AcPmtNumOptions)
                If AcPmtNumRes.Status = PromptStatus.OK Then
                    ' Each point gets its own transaction and commit, so points placed before a
                    ' later cancel are kept.
                    Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                        Dim AcEnt As Entity = AcPmtEntRes.ObjectId.GetObject(OpenMode.ForRead)
                        If SupExtEntity.IsLinear(AcEnt) Then
                            AcLinSeg = AcEnt
                            ' The percentage is turned into a fraction before the call, so 25
                            ' becomes 0.25.
                            AcDbPt1 = SupExtCurve.PointAtPerc(AcLinSeg, AcPmtNumRes.Value / 100, True)
                            ' A point is added and echoed only when the returned point passes
                            ' IsValid. Non-linear objects never reach this test and add nothing.
                            If SupExtPoint3d.IsValid(AcDbPt1) Then
                                AcDbPt = SupExtBlockRec.AddPoint(SupExtEditor.ActSpc, AcDbPt1)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Point At: " & SupExtPoint3d.ToStringXYZ(AcDbPt1, ""), True)
                            End If
                        End If

                        AcTrans.Commit()
                    End Using
                Else
                    AcEnDone = True
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' Builds a closed polyline around the positions of the selected nodal objects. It starts at
    ''' the point with the smallest X and then repeatedly picks the next point by the smallest
    ''' angle, until the walk returns to the start or no candidate is left.
    ''' </summary>
    Public Sub ShrinkPoints()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' One DXF start code is paired with one value, ObjPointsNodal, to form the filter for the
        ' selection prompt.
        Dim TypArr As Int16() = New Int16(0) {}
        Dim ValArr As String() = New String(0) {}

        TypArr(0) = DxfCode.Start
        ValArr(0) = GenOther.ObjPointsNodal
        Dim SelSet As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Nodal Objects to Process ...", TypArr, ValArr)

        If SelSet.Count > 0 Then
            ' SelPts holds one point for each selected object, in selection order.
            Dim SelPts(SelSet.Count - 1) As GenTypeDef.PointXYZ
            Dim SelPtsAr As List(Of GenTypeDef.PointXYZ)

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Nodes: ", SelSet.Count)
            Dim TstX As Double = Double.MaxValue
            Dim XmiPnt As GenTypeDef.PointXYZ
            For SelInt As Long = 0 To SelSet.Count - 1
                SelPtsAr = GenOther.ObjPointsGetX(SelSet.Item(SelInt), -1)
                ' Only the first point returned for each object is used as its node.
                SelPts(SelInt) = SelPtsAr.Item(0)
                ' The strictly smaller test keeps the first of several points that share the
                ' minimum X as the starting point.
                If SelPtsAr.Item(0).X < TstX Then
                    TstX = SelPtsAr.Item(0).X
                    XmiPnt = SelPtsAr.Item(0)
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing ... Please Wait", True)

            Dim AcEnDone As Boolean = False
            Dim AngInc As Double
            Dim AngMin As Double
            Dim IndInt As Long
            Dim FndInt As Long = 0
            Dim SrtPnt As GenTypeDef.PointXYZ
            Dim FdsPol As GenTypeDef.DsPolylineX

            SelPtsAr = New List(Of GenTypeDef.PointXYZ)
            SelPtsAr.Add(XmiPnt)

            ' Before the first step, the reference point is one unit from the start at azimuth 0,
            ' so the first angle is measured from a fixed direction.
            SrtPnt = GenMath.PntPolarX(SelPtsAr.Item(SelPtsAr.Count - 1), 0, 1)
            Do
                FndInt = -1
                AngMin = 360
                For IndInt = 0 To SelPts.Length - 1

                    ' Candidates equal to the current point or to the reference point are skipped
                    ' within 1e-8, which also skips the duplicate entries that coincident nodes
                    ' leave in SelPts.
                    If GenMath.PntEqualX(SelPts(IndInt), SelPtsAr.Item(SelPtsAr.Count - 1), False, 0.00000001) = False AndAlso GenMath.PntEqualX(SelPts(IndInt), SrtPnt, False, 0.00000001) = False Then
                        ' Angle3P receives the current point, the reference point and the
                        ' candidate. The candidate with the smallest returned angle is kept, and
                        ' ties keep the earlier index.
                        AngInc = SupGenMath.Angle3P(GenTypeDef.XYZ2P3D(SelPtsAr.Item(SelPtsAr.Count - 1)), GenTypeDef.XYZ2P3D(SrtPnt), GenTypeDef.XYZ2P3D(SelPts(IndInt)), True)
                        If AngInc < AngMin Then
                            AngMin = AngInc
                            FndInt = IndInt
                        End If
                    End If

                Next
                If FndInt > -1 Then
                    ' The chosen point is compared with the start in 3D. Reaching the start closes
                    ' the loop. Otherwise, the current point becomes the reference and the chosen
                    ' point is appended.
                    If GenMath.PntEqualX(SelPts(FndInt), SelPtsAr.Item(0), True, 0.00000001) = False Then
                        SrtPnt = SelPtsAr.Item(SelPtsAr.Count - 1)
                        SelPtsAr.Add(SelPts(FndInt))
                    Else
                        AcEnDone = True
                    End If
                Else
                    AcEnDone = True
                End If
            Loop Until AcEnDone = True

            ' At least two points are needed before a polyline is created. It takes the active
            ' layer and color and is added to "Model".
            If SelPtsAr.Count >= 2 Then
                FdsPol = New GenTypeDef.DsPolylineX
                With FdsPol
                    .Layer = SupExtEditor.ActiveLayer
                    .Color = CInt(SupExtEditor.ActiveColor)
                    GenPolyline.PolylineResizeX(FdsPol, SelPtsAr.Count, True)
                    .VtxPts = SelPtsAr.ToArray
                    .Closed = True
                End With

                GenOther.PolyAddX("Model", FdsPol)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a traverse from a starting point. Each entered distance adds a leg in the current
    ''' azimuth, and keywords change the azimuth, undo the last leg or close the figure. The legs
    ''' are drawn as temporary vectors and turned into a lightweight polyline at the end, unless the
    ''' command is cancelled.
    ''' </summary>
    Public Sub Traverse()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AcPmtPntOptions As New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim AcPmtPntRes = SupExtEditor.ActEdt.GetPoint(AcPmtPntOptions)
        If AcPmtPntRes.Status = PromptStatus.OK Then

            Dim CurAzi As Double = 0.0
            Dim TypInt As Integer = -1
            Dim AcEnDone As Boolean = False
            Dim CurPnt, LstPnt As Point3d
            CurPnt = AcPmtPntRes.Value
            ' The pointer shows the current position and azimuth, and is redrawn after every
            ' input.
            SupExtEditor.DrawPointer(SupExtEditor.ActEdt, CurPnt, CurAzi, 10)
            ' The vertex list starts with the starting point, so it always holds one more point
            ' than the number of legs.
            Dim AcPntAr As List(Of Point3d) = New List(Of Point3d)(New Point3d() {CurPnt})
            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                While AcEnDone = False

                    Dim AcPmtDistOptions As New PromptDistanceOptions(vbCrLf & "DS> Enter Distance or :")
                    AcPmtDistOptions.Keywords.Add("Angle")
                    AcPmtDistOptions.Keywords.Add("Close")
                    AcPmtDistOptions.Keywords.Add("Flip")
                    AcPmtDistOptions.Keywords.Add("Left")
                    AcPmtDistOptions.Keywords.Add("Right")
                    AcPmtDistOptions.Keywords.Add("North")
                    AcPmtDistOptions.Keywords.Add("South")
                    AcPmtDistOptions.Keywords.Add("East")
                    AcPmtDistOptions.Keywords.Add("West")
                    ' Undo is offered only once at least one leg exists, so undo always leaves the
                    ' starting point in the list.
                    If AcPntAr.Count > 1 Then
                        AcPmtDistOptions.Keywords.Add("Undo")
                    End If
                    AcPmtDistOptions.AllowNone = True
                    Dim AcPmtDblRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(AcPmtDistOptions)

                    ' The temporary drawing is cleared and every leg redrawn after each prompt, so
                    ' the display always matches the vertex list.
                    SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                    If AcPntAr.Count > 1 Then
                        For IdxInt As Integer = 0 To AcPntAr.Count - 2
                            SupExtEditor.DrawLine(SupExtEditor.ActEdt, AcPntAr.Item(IdxInt), AcPntAr.Item(IdxInt + 1), 1)
                        Next
                    End If

                    If AcPmtDblRes.Status = PromptStatus.Keyword Then
                        Select Case AcPmtDblRes.StringResult.ToUpper
                            Case "ANGLE"
                                ' Get Next Angle
                                Dim AcPmtAngOptions As New PromptAngleOptions(vbCrLf & "DS> Enter or Pick Two Points for New Angle Direction:")
                                AcPmtAngOptions.BasePoint = CurPnt
                                AcPmtAngOptions.UseBasePoint = True
                                Dim AcPmtAngleRes As PromptDoubleResult = SupExtEditor.ActEdt.GetAngle(AcPmtAngOptions)
                                If AcPmtAngleRes.Status = PromptStatus.OK Then
                                    ' The picked angle is turned into an azimuth by Math2Azimuth,
                                    ' where North is 0 and East is 90, matching the keyword
                                    ' directions below.
                                    CurAzi = SupGenMath.Math2Azimuth(AcPmtAngleRes.Value)
                                End If
                            Case "CLOSE"
                                ' Close ends the loop with TypInt 1, which later marks the
                                ' polyline as closed.
                                AcEnDone = True
                                TypInt = 1
                            Case "EAST"
                                CurAzi = 90
                            Case "FLIP"
                                ' Flip reverses the direction, and Left and Right turn it by a
                                ' quarter turn. The sum can leave the 0 to 360 range and is
                                ' wrapped below.
                                CurAzi = CurAzi + 180
                            Case "LEFT"
                                CurAzi = CurAzi - 90
                            Case "NORTH"
                                CurAzi = 0
                            Case "RIGHT"
                                CurAzi = CurAzi + 90
                            Case "SOUTH"
                                CurAzi = 180
                            Case "UNDO"
                                If AcPntAr.Count > 0 Then
                                    AcPntAr.RemoveAt(AcPntAr.Count - 1)
                                    ' After the last vertex is removed, the new last vertex
                                    ' becomes the current point, so the next leg continues from
                                    ' there.
                                    CurPnt = AcPntAr.Item(AcPntAr.Count - 1)
                                    SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                                    If AcPntAr.Count > 1 Then
                                        For IdxInt As Integer = 0 To AcPntAr.Count - 2
                                            SupExtEditor.DrawLine(SupExtEditor.ActEdt, AcPntAr.Item(IdxInt), AcPntAr.Item(IdxInt + 1), 1)
                                        Next
                                    End If
                                End If
                            Case "WEST"
                                CurAzi = 270
                        End Select
                        If AcEnDone = False Then
                            ' The azimuth is brought back into range by one wrap: -90 becomes 270
                            ' and 450 becomes 90. A value of exactly 360 is left as it is.
                            If CurAzi < 0 Then
                                CurAzi = 360 - Math.Abs(CurAzi)
                            ElseIf CurAzi > 360 Then
                                CurAzi = CurAzi - 360
                            End If
                        End If
                    ElseIf AcPmtDblRes.Status = PromptStatus.OK Then
                        Dim LegDis As Double = AcPmtDblRes.Value
                        ' A new leg runs from the current point for the entered distance along the
                        ' current azimuth, and its end becomes the new current point.
                        LstPnt = SupGenMath.PntPolar(CurPnt, CurAzi, LegDis, Double.MinValue)
                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, CurPnt, LstPnt, 1)
                        AcPntAr.Add(LstPnt)
                        CurPnt = LstPnt
                    ElseIf AcPmtDblRes.Status = PromptStatus.Cancel Then
                        AcEnDone = True
                        TypInt = -1
                    Else
                        AcEnDone = True
                        TypInt = 0
                    End If
                    SupExtEditor.DrawPointer(SupExtEditor.ActEdt, CurPnt, CurAzi, 10)
                End While

                If TypInt > -1 Then
                    If AcPntAr.Count > 1 Then
                        Dim AcObjId As ObjectId = ObjectId.Null
                        ' The polyline is written through its own nested transaction, which
                        ' commits before the outer one.
                        Using tmpTran As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                            Dim AcSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                            Dim AcPln As New Polyline(AcPntAr.Count)
                            Using AcPln
                                AcPln.SetDatabaseDefaults()
                                For IdxInt As Integer = 0 To AcPntAr.Count - 1
                                    ' Only the X and Y of each vertex are used, so the polyline
                                    ' lies flat at elevation 0 whatever the Z of the picked start.
                                    AcPln.AddVertexAt(IdxInt, SupExtPoint3d.To2D(AcPntAr.Item(IdxInt)), 0, 0, 0)
                                Next
                                ' Plinegen makes linetype patterns run continuously around the
                                ' vertices instead of restarting at each one.
                                AcPln.Plinegen = True
                                AcPln.Closed = CBool(IIf(TypInt = 1, True, False))
                                AcSpc.AppendEntity(AcPln)
                                tmpTran.AddNewlyCreatedDBObject(AcPln, True)
                                AcObjId = AcPln.ObjectId
                            End Using
                            tmpTran.Commit()

                        End Using
                    End If
                End If
                AcTrans.Commit()
            End Using
            ' The temporary legs and pointer are cleared after the transaction ends, whether or
            ' not a polyline was created.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        End If
    End Sub

End Module
