' Drawing commands for the active AutoCAD drawing. Most commands first collect input through the
' Editor and return quietly as soon as a prompt does not come back OK. They then open a
' transaction, add new entities (splines, polylines, regions, solids, points, circles, dimensions,
' multileaders) to a block table record, and commit. The editor, database and current space come
' from module-level helpers such as ActEdt, ActDbs and ActSpc; some commands instead read
' MdiActiveDocument or open model space through ModelSpace. BoundBox and CoordLabel remember the
' last chosen keyword under the "ToolPac" registry key so the next run offers it as the default.
' Traverse and PointsAtPerc keep prompting while a transaction is involved, so the drawing is
' built up step by step.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' The module declares no fields, so nothing carries over between command runs except registry
''' values and whatever the shared helpers hold.
''' </summary>
Public Module DrawCmdUtils
    '--------------------------------------------------------------------------------------------------
    Public Sub BezierSpline() 'Register: CmdDraw.dll.BezSpl.BezSpl
        '..requires beta testing from user
        SetCommandHelp(ActEdt, "")
        ' The four points are the start point, a start handle, the end point and an end handle.
        ' Each handle is picked with a rubber band from its own end point.
        Dim Pnt1 As PointXYZ, Pnt2 As PointXYZ, Pnt3 As PointXYZ, Pnt4 As PointXYZ
        ' AndAlso short-circuits, so cancelling any prompt skips the remaining prompts and draws
        ' nothing.
        If PmtGetPoint("DS> Beginning Point: ", Nothing, Pnt1, False, False) AndAlso
           PmtGetPoint("DS> Beginning Reference: ", Pnt1, Pnt2, True, False) AndAlso
           PmtGetPoint("DS> Ending Point: ", Nothing, Pnt3, False, False) AndAlso
           PmtGetPoint("DS> Ending Reference: ", Pnt3, Pnt4, True, False) Then
            '
            Dim ddBse As Database = DocumentManager.MdiActiveDocument.Database
            '
            Using trans As Transaction = ddBse.TransactionManager.StartTransaction()
                Dim btbl As BlockTable = ddBse.BlockTableId.GetObject(OpenMode.ForWrite)
                '
                Dim AcCol2 As New Point3dCollection
                ' The control polygon runs start, start handle, end handle, end. Pnt4 must come
                ' before Pnt3 so the end handle sits next to the end point, which makes the curve
                ' leave and arrive tangent to the two handles.
                AcCol2.Add(XYZ2P3D(Pnt1))
                AcCol2.Add(XYZ2P3D(Pnt2))
                AcCol2.Add(XYZ2P3D(Pnt4))
                AcCol2.Add(XYZ2P3D(Pnt3))
                ' Degree 3 with 4 control points needs 4 + 3 + 1 = 8 knots. Repeating 0 and 1 four
                ' times each clamps both ends, so the spline is one cubic Bezier segment that
                ' passes through Pnt1 and Pnt3.
                Dim kts3(7) As Double
                kts3(0) = 0.0 : kts3(1) = 0.0 : kts3(2) = 0.0 : kts3(3) = 0.0
                kts3(4) = 1.0 : kts3(5) = 1.0 : kts3(6) = 1.0 : kts3(7) = 1.0
                Dim Dds3Kts As New DoubleCollection(kts3)
                ' The arguments are degree 3, not rational, not closed, not periodic, the control
                ' points, the knots, an empty weight collection (matching non-rational) and zero
                ' fit and knot tolerances.
                Dim BezSpl As New Spline(3, False, False, False, AcCol2, Dds3Kts, New DoubleCollection, 0, 0)
                ' Layer, color and linetype are taken from the current database settings before
                ' the spline is appended.
                BezSpl.SetDatabaseDefaults(ddBse)
                ActSpc.AppendEntity(BezSpl)
                trans.AddNewlyCreatedDBObject(BezSpl, True)
                '
                trans.Commit()
            End Using
        End If
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub BoundBox() 'Register: CmdDraw.dll.DrwBndBox.DrwBndBox
        SetCommandHelp(ActEdt, "")
        '
        Dim MemTyp As String = "DrwBndBox"
        '
        Dim slrslt As PromptSelectionResult
        Dim typvals As New List(Of TypedValue)
        ' A start filter of "*" matches every entity type, so this selection accepts anything; the
        ' filter only satisfies the GetSelection overload.
        typvals.Add(New TypedValue(DxfCode.Start, "*"))
        Dim sltfltr As New SelectionFilter(typvals.ToArray)
        slrslt = ActEdt.GetSelection(sltfltr)
        If slrslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim CrnOpts As New PromptKeywordOptions(vbCrLf & "DS> Bounding:")
        CrnOpts.Keywords.Add("Box") : CrnOpts.Keywords.Add("Cube")
        ' The default is read from ToolPac\DrwBndBox\PriOpt and falls back to "Box". After a
        ' successful choice the registry value is overwritten, so the next run defaults to the
        ' same answer.
        CrnOpts.Keywords.Default = RegGetValue("ToolPac", MemTyp, "PriOpt", "Box")
        '
        Dim CrnRslt As PromptResult = ActEdt.GetKeywords(CrnOpts)
        '
        If CrnRslt.Status = PromptStatus.OK Then
            '
            RegPutValue("ToolPac", MemTyp, "PriOpt", CrnRslt.StringResult)
            '
            Dim ActIds As New List(Of ObjectId)(slrslt.Value.GetObjectIds)
            '
            Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Each selected entity gets its own box. Nothing is merged across the selection.
                For Each ActIdn As ObjectId In ActIds
                    '
                    Dim myEnty As Entity = ActIdn.GetObject(OpenMode.ForRead)
                    '
                    '
                    Dim GeoExts As Extents3d = myEnty.GeometricExtents
                    ' The box goes into the block table record that owns the entity, which is not
                    ' necessarily the current space. That record is opened for write so
                    ' AppendEntity can succeed.
                    Dim AcSpace As BlockTableRecord =
                        myEnty.BlockId.GetObject(OpenMode.ForWrite)
                    '
                    '
                    Dim Points As List(Of Point3d) = GeoExts.Points2D
                    ' Points2D and ToPolyline turn the extents into the outline vertices.
                    ' Elevation is then set to the minimum Z so the rectangle lies at the lowest
                    ' level of the object's extents.
                    Dim NewPlin As Polyline = Points.ToPolyline
                    ' SetPropertiesFrom copies layer, color, linetype and similar display
                    ' properties, so the box looks like its source.
                    NewPlin.SetPropertiesFrom(myEnty)
                    NewPlin.Elevation = GeoExts.MinPoint.Z
                    NewPlin.Closed = True
                    AcSpace.AppendEntity(NewPlin)
                    trans.AddNewlyCreatedDBObject(NewPlin, True)
                    '
                    '
                    If CrnRslt.StringResult = "Cube" AndAlso GeoExts.Thickness <> 0 Then
                        ' The polyline must already be appended, giving it a valid ObjectId,
                        ' before AddRegion can build a region from it.
                        Dim LstPrf3 As List(Of ObjectId) = NewPlin.ObjectId.ToList
                        Dim NewRegn As Region = AcSpace.AddRegion(LstPrf3)
                        Dim NewSld3 As New Solid3d
                        ' The region is extruded straight up by the extents' thickness with zero
                        ' taper, so the solid spans the full height of the object.
                        NewSld3.Extrude(NewRegn, GeoExts.Thickness, 0)
                        AcSpace.AppendEntity(NewSld3)
                        trans.AddNewlyCreatedDBObject(NewSld3, True)
                        ' Both the region and the rectangle are erased, leaving only the solid.
                        ' They can be erased because both were added to this transaction.
                        NewRegn.Erase() : NewPlin.Erase()
                    End If
                Next
                trans.Commit()
            End Using
        End If
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub BoundCenter() 'Register: CmdDraw.dll.DrwBndCen.DrwBndCen
        SetCommandHelp(ActEdt, "")
        '
        Dim slrslt As PromptSelectionResult
        Dim typvals As New List(Of TypedValue)
        ' As in BoundBox, "*" lets every entity type through.
        typvals.Add(New TypedValue(DxfCode.Start, "*"))
        Dim sltfltr As New SelectionFilter(typvals.ToArray)
        slrslt = ActEdt.GetSelection(sltfltr)
        If slrslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim ActIds As New List(Of ObjectId)(slrslt.Value.GetObjectIds)
        '
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each ActIdn As ObjectId In ActIds
                '
                Dim myEnty As Entity = ActIdn.GetObject(OpenMode.ForRead)
                '
                Dim GeoExts As Extents3d = myEnty.GeometricExtents
                ' A point is added to the current space at the center of each entity's geometric
                ' extents, then given the entity's layer, color and similar properties.
                Dim AcPint As DBPoint = AddPoint(ActSpc, Center(GeoExts))
                AcPint.SetPropertiesFrom(myEnty)
                '
            Next
            trans.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub Buffer() 'Register: CmdDraw.dll.DrwBuffer.DrwBuffer
        SetCommandHelp(ActEdt, "")
        '
        EchoString(ActEdt, "DS> Select Objects ...", True)
        Dim slrslt As PromptSelectionResult
        Dim typvals As New List(Of TypedValue)
        typvals.Add(New TypedValue(DxfCode.Start, "*"))
        Dim sltfltr As New SelectionFilter(typvals.ToArray)
        slrslt = ActEdt.GetSelection(sltfltr)
        If slrslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim KnsOpts As New PromptDistanceOptions(vbCrLf & "DS> Offset Distance:")
        ' The suggested offset defaults to the drawing's TEXTSIZE system variable.
        KnsOpts.DefaultValue = GetSystemVariable("TEXTSIZE")
        Dim KnsRslt As PromptDoubleResult = ActEdt.GetDistance(KnsOpts)
        If KnsRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim EntIds As New List(Of ObjectId) : Dim ObjCol As DBObjectCollection
        '
        Dim ddBase As Database = DocumentManager.MdiActiveDocument.Database
        '
        Using trans As Transaction = ddBase.TransactionManager.StartTransaction
            ' This local ActSpc is model space. It is used for every append in this Sub, whatever
            ' space is current.
            Dim ActSpc As BlockTableRecord = trans.GetObject(
                        SymbolUtilityServices.GetBlockModelSpaceId(ddBase), OpenMode.ForWrite)
            '
            For Each AcId As ObjectId In slrslt.Value.GetObjectIds
                Dim MyEnt As Entity = trans.GetObject(AcId, OpenMode.ForRead)
                ' Each selected object's vertices are fetched. The buffer is then built from a
                ' round cap at every vertex and a band along every pair of consecutive vertices.
                Dim Pnts3 As Point3dCollection = ObjPointsGetX(
                            MyEnt.Database, trans, AcId, -1)
                ' HasBas marks that a previous vertex exists. It is reset for each object, so
                ' connecting rectangles only join vertices of the same object.
                Dim BasPnt As Point3d = Point3d.Origin
                Dim HasBas As Boolean = False
                For Each TmpPnt As Point3d In Pnts3
                    Dim ActPnt As Point3d = TmpPnt
                    '
                    Dim LinPlin As New Polyline(2)
                    LinPlin.SetDatabaseDefaults()
                    LinPlin.AddVertexAt(0, New Point2d(ActPnt.X - KnsRslt.Value, ActPnt.Y), 1, 0, 0)
                    LinPlin.AddVertexAt(1, New Point2d(ActPnt.X + KnsRslt.Value, ActPnt.Y), 1, 0, 0)
                    LinPlin.Closed = True
                    ActSpc.AppendEntity(LinPlin)
                    trans.AddNewlyCreatedDBObject(LinPlin, True)
                    ' Every helper outline's id is kept so it can be turned into a region and
                    ' erased afterwards.
                    EntIds.Add(LinPlin.ObjectId)
                    '
                    If HasBas Then
                        ' A rectangle covers the segment from the previous vertex to this one,
                        ' offset by the distance on both perpendicular sides (azimuth plus 270 and
                        ' plus 90). For example, from (0,0) to (10,0) with distance 2, the corners
                        ' are (0,±2) and (10,±2).
                        Dim OfsPlin As New Polyline(4)
                        OfsPlin.SetDatabaseDefaults()
                        Dim OfsAzm As Double = AzimuthX(P3D2XYZ(BasPnt), P3D2XYZ(ActPnt))
                        OfsPlin.AddVertexAt(0, XYZ2P2D(PntPolarX(P3D2XYZ(BasPnt), OfsAzm + 270, KnsRslt.Value)), 0, 0, 0)
                        OfsPlin.AddVertexAt(1, XYZ2P2D(PntPolarX(P3D2XYZ(ActPnt), OfsAzm + 270, KnsRslt.Value)), 0, 0, 0)
                        OfsPlin.AddVertexAt(2, XYZ2P2D(PntPolarX(P3D2XYZ(ActPnt), OfsAzm + 90, KnsRslt.Value)), 0, 0, 0)
                        OfsPlin.AddVertexAt(3, XYZ2P2D(PntPolarX(P3D2XYZ(BasPnt), OfsAzm + 90, KnsRslt.Value)), 0, 0, 0)
                        OfsPlin.Closed = True
                        ActSpc.AppendEntity(OfsPlin)
                        trans.AddNewlyCreatedDBObject(OfsPlin, True)
                        EntIds.Add(OfsPlin.ObjectId)
                    End If
                    '
                    BasPnt = ActPnt
                    ' From the second vertex of an object onward, a band is drawn back to the
                    ' previous vertex.
                    HasBas = True
                Next
            Next
            ObjCol = New DBObjectCollection
            For Each ActId As ObjectId In EntIds
                Dim MyEnt As Entity = trans.GetObject(ActId, OpenMode.ForRead)
                ObjCol.Add(MyEnt)
            Next
            ' CreateFromCurves makes one region from each closed helper outline: the circles and
            ' the rectangles.
            Dim ColRes As DBObjectCollection = Region.CreateFromCurves(ObjCol)
            ' The first region collects the union. Every other region is united into it and then
            ' disposed, because only AcReg0 is ever added to the database.
            Dim AcReg0 As Region = ColRes(0)
            AcReg0.SetDatabaseDefaults()
            For Ctr As Integer = 1 To ColRes.Count - 1
                AcReg0.BooleanOperation(Autodesk.AutoCAD.DatabaseServices.BooleanOperationType.BoolUnite, ColRes(Ctr))
                ColRes(Ctr).Dispose()
            Next
            ' Only after the union is complete is the region appended. The helper circles and
            ' rectangles are then erased, so they do not remain in the drawing.
            ActSpc.AppendEntity(AcReg0)
            trans.AddNewlyCreatedDBObject(AcReg0, True)
            For Each ActId As ObjectId In EntIds
                Dim MyEnt As Entity = ActId.GetObject(OpenMode.ForWrite)
                MyEnt.Erase()
            Next
            ' The united region's boundary is converted to polylines, which are added to model
            ' space. The region itself is erased, so the result is a set of outline polylines.
            ColRes = AcReg0.ToPolylines
            For Each AcEnt As Entity In ColRes
                ActSpc.AppendEntity(AcEnt)
                trans.AddNewlyCreatedDBObject(AcEnt, True)
            Next
            AcReg0.Erase()
            trans.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub Complement() 'Register: CmdDraw.dll.DrwCmpArc.DrwCmpArc
        SetCommandHelp(ActEdt, "")
        Dim ArcOpts As New PromptEntityOptions(vbLf & "DS> Select Existing Arc:")
        ArcOpts.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Only Arc entities can be picked, including classes derived from Arc (second argument
        ' True).
        ArcOpts.AddAllowedClass(GetType(Arc), True)
        '
        Dim ArcRslt As PromptEntityResult = ActEdt.GetEntity(ArcOpts)
        If ArcRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActSpac As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            '
            Dim CctArc As Arc = ArcRslt.ObjectId.GetObject(OpenMode.ForRead).Clone
            '
            With CctArc
                ' An arc runs counterclockwise from StartAngle to EndAngle, so swapping the angles
                ' gives the rest of the circle. For example, an arc from 0° to 90° becomes 90° to
                ' 0°, the remaining 270°.
                SwapWith(.StartAngle, .EndAngle)
            End With
            '
            ActSpac.AppendEntity(CctArc)
            ActTrns.AddNewlyCreatedDBObject(CctArc, True)
            ActTrns.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub Concentric() 'Register: CmdDraw.dll.DrwConcnt.DrwConcnt
        SetCommandHelp(ActEdt, "")
        '
        Dim CenOpts As New PromptPointOptions(vbCrLf & "DS> Center Point:")
        Dim CenRslt As PromptPointResult = ActEdt.GetPoint(CenOpts)
        If CenRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim RadOpts As New PromptDistanceOptions(vbCrLf & "DS> Radius of First:")
        ' With the center as base point, the first radius can be shown with a rubber band from the
        ' center.
        RadOpts.BasePoint = CenRslt.Value
        RadOpts.UseBasePoint = True
        Dim RadRslt As PromptDoubleResult = ActEdt.GetDistance(RadOpts)
        If RadRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim CtrOpts As New PromptIntegerOptions(vbCrLf & "DS> Number of Circles:")
        Dim CtrRslt As PromptIntegerResult = ActEdt.GetInteger(CtrOpts)
        If CtrRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim DisOpts As New PromptDistanceOptions(vbCrLf & "DS> Distance Between:")
        Dim DisRslt As PromptDoubleResult = ActEdt.GetDistance(DisOpts)
        If DisRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim CtrRad As Double = RadRslt.Value
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            ' A count of zero or less leaves the loop body unrun, so no circles are drawn, but the
            ' transaction still commits.
            For IdxCtr As Integer = 1 To CtrRslt.Value Step 1
                AddCircle(ActSpc, CenRslt.Value, CtrRad)
                ' Each circle's radius grows by the spacing. For example, a first radius of 5, 3
                ' circles and a spacing of 2 give radii 5, 7 and 9.
                CtrRad += DisRslt.Value
            Next
            ActTrns.Commit()
        End Using
        '
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub CoordLabel() 'Register: CmdDraw.dll.DrwLabXyz.DrwLabXyz
        SetCommandHelp(ActEdt, "")
        Dim ButOpts As New PromptKeywordOptions(vbCrLf & "DS> Label Option:")
        ButOpts.Keywords.Add("2dimensions") : ButOpts.Keywords.Add("3dimensions") : ButOpts.Keywords.Add("Elevation")
        ' The default keyword is remembered under ToolPac\DrwLabXyz\PriOpt, with Elevation as the
        ' first-run default.
        ButOpts.Keywords.Default = RegGetValue("ToolPac", "DrwLabXyz", "PriOpt", "Elevation")
        '
        Dim ButRslt As PromptResult = ActEdt.GetKeywords(ButOpts)
        If ButRslt.Status <> PromptStatus.OK Then Exit Sub
        RegPutValue("ToolPac", "DrwLabXyz", "PriOpt", ButRslt.StringResult)
        '
        Dim CrdOpts As New PromptPointOptions(vbCrLf & "DS> Coordinate Point:")
        Dim CrdRslt As PromptPointResult = ActEdt.GetPoint(CrdOpts)
        If CrdRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim LabOpts As New PromptPointOptions(vbCrLf & "DS> Label Point:")
        LabOpts.UseBasePoint = True
        ' The label point is picked with a rubber band from the labelled coordinate.
        LabOpts.BasePoint = CrdRslt.Value
        Dim LabRslt As PromptPointResult = ActEdt.GetPoint(LabOpts)
        '
        If LabRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim CurTxt As String = ""
        ' The format string is built from the editor's decimal setting. With 3 decimals it is
        ' "F3", so 12.3456 prints as 12.346.
        Dim OrdFmt As String = "F" & Decimals(ActEdt).ToString
        '
        If ButRslt.StringResult.StartsWith("2") Then
            CurTxt = String.Format(
            "X:{0}  Y:{1}", CrdRslt.Value.X.ToString(OrdFmt), CrdRslt.Value.Y.ToString(OrdFmt))
        ElseIf ButRslt.StringResult.StartsWith("3") Then
            CurTxt = String.Format(
            "X:{0}  Y:{1}  Z:{2}", CrdRslt.Value.X.ToString(OrdFmt),
                                   CrdRslt.Value.Y.ToString(OrdFmt),
                                   CrdRslt.Value.Z.ToString(OrdFmt))
        ElseIf ButRslt.StringResult.StartsWith("E") Then
            CurTxt = String.Format("Z:{0}", CrdRslt.Value.Z.ToString(OrdFmt))
        End If
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            ' An ordinate dimension carries the coordinate text from the picked point to the label
            ' point.
            AddDimOrd(ActSpc, CrdRslt.Value, LabRslt.Value, CurTxt)
            ActTrns.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub Fractional() 'Register: CmdDraw.dll.DrwFrcLin.DrwFrcLin
        SetCommandHelp(ActEdt, "")
        '
        Dim FstOpts As New PromptPointOptions(vbCrLf & "DS> First Point:")
        Dim FstRslt As PromptPointResult = ActEdt.GetPoint(FstOpts)
        If FstRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim SndOpts As New PromptPointOptions(vbCrLf & "DS> Second Point:")
        SndOpts.BasePoint = FstRslt.Value
        SndOpts.UseBasePoint = True
        Dim SndRslt As PromptPointResult = ActEdt.GetPoint(SndOpts)
        If SndRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim NumOpts As New PromptIntegerOptions(vbCrLf & "DS> Integer Numerator:")
        Dim NumRslt As PromptIntegerResult = ActEdt.GetInteger(NumOpts)
        If NumRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim DenOpts As New PromptIntegerOptions(vbCrLf & "DS> Integer Denominator:")
        Dim DenRslt As PromptIntegerResult = ActEdt.GetInteger(DenOpts)
        If DenRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LinDis As Double = Distance(FstRslt.Value, SndRslt.Value, False)
            '
            Dim NewDis As Double = DivideBy(NumRslt.Value.ToDouble, DenRslt.Value.ToDouble)
            Dim NewPnt As Point3d = FstRslt.Value.PartWayTo(SndRslt.Value, NewDis)
            AddLine(ActSpc, FstRslt.Value, NewPnt)
            ActTrns.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LabelCoord() 'Register: CmdDraw.dll.DrwLabXyz.DrwLabXyz
        SetCommandHelp(ActEdt, "")
        '
        Dim CrdOpts As New PromptPointOptions(vbCrLf & "DS> Coordinate Point:")
        Dim CrdRslt As PromptPointResult = ActEdt.GetPoint(CrdOpts)
        If CrdRslt.Status <> PromptStatus.OK Then Exit Sub
        Dim LabOpts As New PromptPointOptions(vbCrLf & "DS> Label Point:") : LabOpts.UseBasePoint = True
        LabOpts.BasePoint = CrdRslt.Value
        Dim LabRslt As PromptPointResult = ActEdt.GetPoint(LabOpts)
        '
        If LabRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim CurTxt As String = ""
        ' Northing (Y) comes first, and "\P" is the MText paragraph break that puts easting (X) on
        ' a second line. For example, with 2 decimals the point (1000.5, 2000.25) gives
        ' "N:2000.25", then "E:1000.50".
        CurTxt &= "N:" & CrdRslt.Value.Y.ToString("F" & Decimals(ActEdt))
        CurTxt &= "\P" : CurTxt &= "E:" & CrdRslt.Value.X.ToString("F" & Decimals(ActEdt))
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Unlike CoordLabel, this command places the label in the record returned by
            ' ModelSpace, not in ActSpc.
            Dim ActSpac As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            AddDimOrd(ActSpac, CrdRslt.Value, LabRslt.Value, CurTxt)
            ActTrns.Commit()
        End Using
        '
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LabelDirDis(ByVal LabOpt As String)
        ' This Sub takes LabOpt from its caller. "B" labels the bearing; any other value labels a
        ' degree-minute-second angle.
        SetCommandHelp(ActEdt, "")
        '
        Dim LinOpts As New PromptEntityOptions(vbCrLf & "DS> Select Segment to Label:")
        Dim LinRslt As PromptEntityResult = ActEdt.GetEntity(LinOpts)
        If LinRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim PikPnt As Point3d = GetOsnap(ActEdt, LinRslt.PickedPoint, "_nea", True)
        Dim NxtPnt As Point3d = GetOsnap(ActEdt, PikPnt, "_mid", True)
        Dim EndPnt As Point3d = GetOsnap(ActEdt, PikPnt, "_end", True)
        ' Projecting from the endpoint through the midpoint for twice their distance reaches the
        ' other end of the segment. For example, end (0,0) and mid (5,0) give PlrPnt (10,0).
        Dim PlrPnt As Point3d = PntPolar(EndPnt, Azimuth(EndPnt, NxtPnt),
                                     Distance(EndPnt, NxtPnt, False) * 2, Double.MinValue)
        ' The direction runs from the far end back to the snapped end, and LinDis is the full
        ' segment length (10 in the example above).
        Dim RotDir As Double = Azimuth(PlrPnt, EndPnt)
        Dim LinDis As Double = Distance(PlrPnt, EndPnt, False)
        Dim OrdFmt As String = "F" & Decimals(ActEdt)
        Dim LinAng As String = FmtDmsAng(RotDir, 0)
        Dim LinHuv As String = FmtBearing(RotDir, 0, 0)
        Dim LinDis2 As String = LinDis.ToString(OrdFmt)
        Dim BloHit As Double = GetSystemVariable("TEXTSIZE")
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActSpac As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            '
            AddMtext(ActSpac, PntPolar(NxtPnt, RotDir + 270, BloHit * 0.35, Double.MinValue),
                    AngleMath(PlrPnt, EndPnt), AttachmentPoint.BottomCenter, IIf(LabOpt = "B", LinHuv, LinAng))
            AddMtext(ActSpac, PntPolar(NxtPnt, RotDir + 90, BloHit * 0.35, Double.MinValue),
                     AngleMath(PlrPnt, EndPnt), AttachmentPoint.TopCenter, LinDis2)
            ActTrns.Commit()
        End Using
        '
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LabelDisObj() 'Register: CmdDraw.dll.DrwDisObj.DrwDisObj
        SetCommandHelp(ActEdt, "")
        '
        Dim PntOpts As New PromptPointOptions(vbCrLf & "DS> Point to measure from:")
        Dim PntRslt As PromptPointResult = ActEdt.GetPoint(PntOpts)
        If PntRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim typvals As New List(Of TypedValue)
        ' "*" lets every type through. Non-linear objects are filtered out one by one in the loop
        ' instead.
        typvals.Add(New TypedValue(DxfCode.Start, "*"))
        '---------------------------------------------------------------
        EchoString(ActEdt, "DS> Select Linear Objects ...", True)
        Dim sltfltr As New SelectionFilter(typvals.ToArray)
        Dim slrslt As PromptSelectionResult = ActEdt.GetSelection(sltfltr)
        If slrslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim ActIds As New List(Of ObjectId)(slrslt.Value.GetObjectIds)
        '
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each ActIdn As ObjectId In ActIds
                '
                Dim myEnty As Entity = ActIdn.GetObject(OpenMode.ForRead)
                ' A non-linear object is reported by its id and skipped; the remaining objects are
                ' still labelled.
                If Not IsLinear(myEnty) Then
                    EchoString(ActEdt, "DS> Selected Object [" & AsString(ActIdn) & "] Not Linear !!!", True)
                Else
                    Dim MyCurv As Curve = myEnty, PikPnt As Point3d
                    ' The closest point is taken on the curve extended past its ends (True). This
                    ' gives the foot of the offset even when the measured point projects beyond
                    ' the curve.
                    PikPnt = MyCurv.GetClosestPointTo(PntRslt.Value, True)
                    ' The station is measured from the curve's start to the closest point on the
                    ' actual curve (False). A point beyond an end therefore gets the station of
                    ' that end.
                    Dim DisAtP As Double = MyCurv.GetDistAtPoint(MyCurv.GetClosestPointTo(PikPnt, False))
                    ' "D:" is the station, with thousands separators and three decimals. "O:<>"
                    ' uses the dimension's measured value, the offset from the point to the curve,
                    ' in place of <>.
                    Dim TxtLab As String = "D:" & DisAtP.ToString("N3") & "\P" & "O:<>"
                    Dim LinDim As Dimension = AddDimAli(ActSpc, PntRslt.Value, PikPnt, TxtLab)
                    ' Both extension lines are suppressed, leaving only the dimension line between
                    ' the point and the curve.
                    LinDim.Dimse1 = True : LinDim.Dimse2 = True
                End If
            Next
            trans.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LabelDisOff() 'Register: CmdDraw.dll.DrwDisOff.DrwDisOff
        SetCommandHelp(ActEdt, "")
        '
        Dim LinOpts As New PromptEntityOptions(vbCrLf & "DS> Select Linear Object:")
        Dim LinRslt As PromptEntityResult = ActEdt.GetEntity(LinOpts)
        '
        If LinRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim typvals As New List(Of TypedValue)
        ' Only block references and points can be selected, and each one is measured by its
        ' insertion or point position.
        typvals.Add(New TypedValue(DxfCode.Start, "INSERT,POINT"))
        '---------------------------------------------------------------
        EchoString(ActEdt, "DS> Select Nodal Objects ...", True)
        Dim sltfltr As New SelectionFilter(typvals.ToArray)
        Dim slrslt As PromptSelectionResult = ActEdt.GetSelection(sltfltr)
        If slrslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim ActIds As New List(Of ObjectId)(slrslt.Value.GetObjectIds)
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim LinEnt As Entity = LinRslt.ObjectId.GetObject(OpenMode.ForRead)
            If Not IsLinear(LinEnt) Then
                EchoString(ActEdt, "DS> Selected Object Not Linear !!!", True)
            Else
                '
                Dim MyCurv As Curve = LinEnt
                For Each ActIdn As ObjectId In ActIds
                    '
                    Dim InsPnt As New Point3d
                    Dim TmpEnt As Entity = ActIdn.GetObject(OpenMode.ForRead)
                    If TypeOf TmpEnt Is BlockReference Then
                        Dim BloRef As BlockReference = TmpEnt
                        InsPnt = BloRef.Position
                    ElseIf TypeOf TmpEnt Is DBPoint Then
                        Dim DBPnt As DBPoint = TmpEnt
                        InsPnt = DBPnt.Position
                    End If
                    ' Entries that fail IsValid are skipped, and the loop moves on to the next
                    ' nodal object.
                    If Not IsValid(InsPnt) Then Continue For
                    '
                    Dim PikPnt As Point3d = MyCurv.GetClosestPointTo(InsPnt, True)
                    Dim DisAtP As Double = MyCurv.GetDistAtPoint(MyCurv.GetClosestPointTo(PikPnt, False))
                    Dim TxtLab As String = "D:" & DisAtP.ToString("N3") & "\P" & "O:<>"
                    Dim LinDim As Dimension = AddDimAli(ActSpc, InsPnt, PikPnt, TxtLab)
                    LinDim.Dimse1 = True : LinDim.Dimse2 = True
                    '
                Next
            End If
            trans.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LabelDistance() 'Register: CmdDraw.dll.DimTotLin.DimTotLin
        SetCommandHelp(ActEdt, "")
        ' The current DIMTAD is only echoed, so the user can see where the text will sit; the
        ' dimension copies the database value below.
        Dim CurTad As Integer = GetSystemVariable("DIMTAD")
        '
        EchoString(ActEdt, "DS> DIMTAD 1=Above, 4=Below, Current=" & CurTad.ToString, True)
        '
        Dim KnsOpts As New PromptEntityOptions(vbLf & "DS> Select Segment to Label:")
        KnsOpts.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Only lines and the three polyline classes can be picked.
        KnsOpts.AddAllowedClass(GetType(Line), True)
        KnsOpts.AddAllowedClass(GetType(Polyline), True)
        KnsOpts.AddAllowedClass(GetType(Polyline2d), True)
        KnsOpts.AddAllowedClass(GetType(Polyline3d), True)
        Dim KnsRslt As PromptEntityResult = ActEdt.GetEntity(KnsOpts)
        If KnsRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim LinSts As Point3d = ActEdt.Snap("_END", KnsRslt.PickedPoint)
        Dim LinSnd As Point3d = ActEdt.Snap("_MID", KnsRslt.PickedPoint)
        Dim LinNxt As Point3d = LinSts.PartWayTo(LinSnd, 2)
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The aligned dimension spans the whole segment, and "<>" shows its measured length.
            Dim NewDim As Dimension = AddDimAli(ActSpc, LinSts, LinNxt, "<>")
            ' Suppressing both dimension-line halves and both extension lines leaves only the
            ' text. Turning off Dimtih and Dimtoh aligns the text with the segment instead of
            ' forcing it horizontal.
            NewDim.Dimsd1 = True : NewDim.Dimsd2 = True
            NewDim.Dimse1 = True : NewDim.Dimse2 = True
            NewDim.Dimtih = False : NewDim.Dimtoh = False
            NewDim.Dimtad = ActDbs.Dimtad
            ActTrns.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LeaderBasic() 'Register: CmdDraw.dll.DrwLdrSig.DrwLdrSig
        SetCommandHelp(ActEdt, "")
        '
        Dim PntOpts As New PromptPointOptions(vbCrLf & "DS> Leader Start Point:")
        Dim PntRslt As PromptPointResult = ActEdt.GetPoint(PntOpts)
        If PntRslt.Status <> PromptStatus.OK Then Exit Sub
        Dim MovOpts As New PromptPointOptions(vbCrLf & "DS> Leader End Point:")
        MovOpts.UseBasePoint = True : MovOpts.BasePoint = PntRslt.Value
        Dim MovRslt As PromptPointResult = ActEdt.GetPoint(MovOpts)
        If MovRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            ' The multileader gets empty text, so only the leader line and arrow are drawn.
            AddMleader(ActSpc, PntRslt.Value, MovRslt.Value, "")
            ActTrns.Commit()
        End Using
        '
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LeaderCoordAdd() 'Register: CmdDraw.dll.DrwLdrCrd.DrwLdrCrd
        SetCommandHelp(ActEdt, "")
        Dim CrdOpts As New PromptPointOptions(vbCrLf & "DS> Coordinate Point:")
        Dim CrdRslt As PromptPointResult = ActEdt.GetPoint(CrdOpts)
        If CrdRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim LabOpts As New PromptPointOptions(vbCrLf & "DS> Label Point:") : LabOpts.UseBasePoint = True
        LabOpts.BasePoint = CrdRslt.Value
        Dim LabRslt As PromptPointResult = ActEdt.GetPoint(LabOpts)
        If LabRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim CurTxt As String = ""
        ' Coordinate prefixes are read from ToolPac\AppGenSet. If nothing is stored there they
        ' default to "E:" for X and "N:" for Y.
        Dim LeaPrx As String = RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:")
        Dim LeaPry As String = RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:")
        ' When the prefixes look like survey notation (Y starts with N and X starts with E),
        ' northing is written first. Any other prefixes, such as "X=" and "Y=", put the X line
        ' first.
        If LeaPry.StartsWith("N") AndAlso LeaPrx.StartsWith("E") Then
            CurTxt &= LeaPry & CrdRslt.Value.Y.ToString("F" & Decimals(ActEdt))
            CurTxt &= "\P" : CurTxt &= LeaPrx & CrdRslt.Value.X.ToString("F" & Decimals(ActEdt))
        Else
            CurTxt &= LeaPrx & CrdRslt.Value.X.ToString("F" & Decimals(ActEdt))
            CurTxt &= "\P" : CurTxt &= LeaPry & CrdRslt.Value.Y.ToString("F" & Decimals(ActEdt))
        End If
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActSpac As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            AddMleader(ActSpac, CrdRslt.Value, LabRslt.Value, CurTxt)
            ActTrns.Commit()
        End Using
        '
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LeaderCoordUpd() 'Register: CmdDraw.dll.DrwLdrCoo.DrwLdrCoo
        SetCommandHelp(ActEdt, "")
        '
        Dim typvals As New List(Of TypedValue)
        ' Only dimensions, classic leaders and multileaders can be selected for a text refresh.
        typvals.Add(New TypedValue(DxfCode.Start, "DIMENSION,LEADER,MULTILEADER"))
        Dim sltfltr As SelectionFilter = New SelectionFilter(typvals.ToArray)
        '
        Dim ButRslt As PromptSelectionResult = ActEdt.GetSelection(sltfltr)
        If ButRslt.Status <> PromptStatus.OK Then Exit Sub
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each SltId As ObjectId In ButRslt.Value.GetObjectIds
                '
                Dim SltPnt As New Point3d
                ' Each entity is opened for write because SetText below replaces its text in
                ' place.
                Dim TmpEnt As Entity = SltId.GetObject(OpenMode.ForWrite)
                ' Dimensions that are not ordinate dimensions have no labelled point and are
                ' left unchanged.
                If TypeOf TmpEnt Is Dimension Then
                    Dim MyDim As Dimension = TmpEnt
                    If TypeOf MyDim Is OrdinateDimension Then
                        Dim MyOrd As OrdinateDimension = MyDim
                        SltPnt = MyOrd.Origin
                    Else
                        Continue For
                    End If
                ElseIf TypeOf TmpEnt Is Leader Then
                    Dim MyLdr As Leader = TmpEnt
                    ' A classic leader is labelled at its StartPoint.
                    SltPnt = MyLdr.StartPoint
                ElseIf TypeOf TmpEnt Is MLeader Then
                    Dim MyLdr As MLeader = TmpEnt
                    ' A multileader is labelled at the first vertex of its leader line at index 0.
                    SltPnt = MyLdr.GetFirstVertex(0)
                End If
                ' The text is rebuilt from the entity's own point using the same prefix rules as
                ' LeaderCoordAdd. Moving an entity and rerunning this command therefore refreshes
                ' its coordinates.
                Dim CurTxt As String = ""
                Dim LeaPrx As String = RegGetValue("ToolPac", "AppGenSet", "LeaPrx", "E:")
                Dim LeaPry As String = RegGetValue("ToolPac", "AppGenSet", "LeaPry", "N:")
                If LeaPry.StartsWith("N") AndAlso LeaPrx.StartsWith("E") Then
                    CurTxt &= LeaPry & SltPnt.Y.ToString("F" & Decimals(ActEdt))
                    CurTxt &= "\P" : CurTxt &= LeaPrx & SltPnt.X.ToString("F" & Decimals(ActEdt))
                Else
                    CurTxt &= LeaPrx & SltPnt.X.ToString("F" & Decimals(ActEdt))
                    CurTxt &= "\P" : CurTxt &= LeaPry & SltPnt.Y.ToString("F" & Decimals(ActEdt))
                End If
                '
                SetText(TmpEnt, CurTxt)
                '
            Next
            trans.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LeaderDist() 'Register: CmdDraw.dll.DrwLdrDis.DrwLdrDis
        SetCommandHelp(ActEdt, "")
        '
        Dim LinOpts As New PromptEntityOptions(vbCrLf & "DS> Select Segment to Label:")
        Dim LinRslt As PromptEntityResult = ActEdt.GetEntity(LinOpts)
        If LinRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim LabOpts As New PromptPointOptions(vbCrLf & "DS> Label Point:")
        ' The label point is picked with a rubber band from where the segment was picked.
        LabOpts.UseBasePoint = True : LabOpts.BasePoint = LinRslt.PickedPoint
        Dim LabRslt As PromptPointResult = ActEdt.GetPoint(LabOpts)
        If LabRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim PikPnt As Point3d = GetOsnap(ActEdt, LinRslt.PickedPoint, "_nea", True)
        Dim NxtPnt As Point3d = GetOsnap(ActEdt, PikPnt, "_mid", True)
        Dim EndPnt As Point3d = GetOsnap(ActEdt, PikPnt, "_end", True)
        ' As in LabelDirDis, this projection reaches the far end of the segment, so CurDis is the
        ' full segment length, not just the length up to the pick.
        Dim PlrPnt As Point3d = PntPolar(EndPnt, Azimuth(EndPnt, NxtPnt),
                                     Distance(EndPnt, NxtPnt, False) * 2, Double.MinValue)
        Dim CurDis As String = Distance(PlrPnt, EndPnt, False).ToString("F" & Decimals(ActEdt))
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActSpac As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' The leader's arrow sits at the original pick on the segment, and the length text at
            ' the label point.
            AddMleader(ActSpac, LinRslt.PickedPoint, LabRslt.Value, CurDis)
            ActTrns.Commit()
        End Using
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LeaderSplined() 'Register: CmdDraw.dll.DrwLdrSpl.DrwLdrSpl
        '
        SetCommandHelp(ActEdt, "")
        Dim PntOpts As New PromptPointOptions(vbCrLf & "DS> Begin Point:")
        Dim PntRslt As PromptPointResult = ActEdt.GetPoint(PntOpts)
        If PntRslt.Status <> PromptStatus.OK Then Exit Sub
        Dim MovOpts As New PromptPointOptions(vbCrLf & "DS> End Point:")
        MovOpts.UseBasePoint = True : MovOpts.BasePoint = PntRslt.Value
        Dim MovRslt As PromptPointResult = ActEdt.GetPoint(MovOpts)
        If MovRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim TxtOpts As New PromptStringOptions(vbCrLf & "DS> Leader Text:")
        Dim TxtRslt As PromptResult = ActEdt.GetString(TxtOpts)
        If TxtRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActSpac As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim NewLdr As MLeader = AddMleader(ActSpac, PntRslt.Value, MovRslt.Value, TxtRslt.StringResult)
            ' The multileader is created with straight segments and then switched to a spline
            ' leader line before the commit.
            NewLdr.LeaderLineType = Autodesk.AutoCAD.DatabaseServices.LeaderType.SplineLeader
            ActTrns.Commit()
        End Using
        '
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub LeaderText() 'Register: CmdDraw.dll.DrwLdrTxt.DrwLdrTxt
        SetCommandHelp(ActEdt, "")
        '
        Dim PntOpts As New PromptPointOptions(vbCrLf & "DS> Leader Start Point:")
        Dim PntRslt As PromptPointResult = ActEdt.GetPoint(PntOpts)
        If PntRslt.Status <> PromptStatus.OK Then Exit Sub
        Dim MovOpts As New PromptPointOptions(vbCrLf & "DS> Leader End Point:")
        MovOpts.UseBasePoint = True : MovOpts.BasePoint = PntRslt.Value
        Dim MovRslt As PromptPointResult = ActEdt.GetPoint(MovOpts)
        If MovRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim TxtOpts As New PromptStringOptions(vbCrLf & "DS> Leader Text:")
        Dim TxtRslt As PromptResult = ActEdt.GetString(TxtOpts)
        If TxtRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ActSpac As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' The entered string is used as the multileader text unchanged.
            AddMleader(ActSpac, PntRslt.Value, MovRslt.Value, TxtRslt.StringResult)
            ActTrns.Commit()
        End Using
        '
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub PointsAtPerc() 'Register: CmdDraw.dll.DrwAtPerc.DrwAtPerc
        SetCommandHelp(ActEdt, "")
        '
        Dim LinOpts As New PromptEntityOptions(vbCrLf & "DS> Select Linear Object:")
        Dim LinRslt As PromptEntityResult = ActEdt.GetEntity(LinOpts)
        If LinRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim Finish As Boolean = False
        '
        Do Until Finish
            ' Percentages are asked for repeatedly against the same object. Enter or cancel ends
            ' the loop, because AllowNone lets an empty reply return a non-OK status.
            Dim PerOpts As New PromptDoubleOptions(vbCrLf & "DS> Percent Distance (0.0 to 100.0):")
            PerOpts.AllowNone = True
            Dim PerRslt As PromptDoubleResult = ActEdt.GetDouble(PerOpts)
            If PerRslt.Status <> PromptStatus.OK Then
                Finish = True : Continue Do
            End If
            '
            Using ActTrns As Transaction = ActDbs.TransactionManager.StartTransaction
                ' The object is reopened in each pass, because every percentage has its own
                ' transaction. Each point is therefore committed before the next prompt.
                Dim MyEnty As Entity = LinRslt.ObjectId.GetObject(OpenMode.ForRead)
                If IsLinear(MyEnty) Then
                    Dim MyCurv As Curve = MyEnty
                    ' The percentage is turned into a fraction. For example, 25 becomes 0.25 of
                    ' the object's length.
                    Dim NewPnt As Point3d = MyCurv.PointAtPerc(PerRslt.Value / 100, True)
                    ' A point is added and echoed only when IsValid accepts the result; otherwise
                    ' that percentage produces nothing.
                    If IsValid(NewPnt) Then
                        Dim MyDBPnt As DBPoint = AddPoint(ActSpc, NewPnt)
                        EchoString(ActEdt, "DS> Point At: " & ToStringXYZ(NewPnt, ""), True)
                    End If
                End If
                ActTrns.Commit()
            End Using
            '
        Loop
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub ShrinkPoints() 'Register: CmdDraw.dll.DrwCloPnt.DrwCloPnt
        SetCommandHelp(ActEdt, "")
        '
        Dim FltIdx(0) As Short : Dim FltDat(0) As String
        ' The selection is restricted to the entity types listed by ObjPointsNodal.
        FltIdx(0) = DxfCode.Start : FltDat(0) = ObjPointsNodal()
        Dim slrslt As List(Of Long)
        slrslt = PmtGetSelection("DS> Select Nodal Objects to Process ...", FltIdx, FltDat)
        '
        If slrslt.Count > 0 Then
            Dim sortedPnt(slrslt.Count - 1) As PointXYZ
            '
            ProgressInit(ActEdt, "Evaluating Nodes: ", slrslt.Count)
            Dim minPntX As Double = Double.MaxValue
            Dim ExtPnt As PointXYZ
            '
            For ctrNod As Long = 0 To slrslt.Count - 1 Step 1
                Dim inslst As List(Of PointXYZ) = ObjPointsGetX(slrslt(ctrNod), -1)
                ' Only the first point returned for each node is used as that node's location.
                sortedPnt(ctrNod) = inslst(0)
                '
                If inslst(0).X < minPntX Then
                    minPntX = inslst(0).X : ExtPnt = inslst(0)
                End If
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
            '
            EchoString(ActEdt, "DS> Processing ... Please Wait", True)
            Dim PntStr As Boolean = False
            Dim polyPnt As New List(Of PointXYZ)
            polyPnt.Add(ExtPnt)
            ' The reference point starts 1 unit from the leftmost node at azimuth 0. It gives the
            ' first turn angle something to be measured against.
            Dim PntNxt As PointXYZ = PntPolarX(polyPnt(polyPnt.Count - 1), 0, 1)
            Dim ActIdx As Long = 0
            Do
                ' Each pass is one wrapping step: among all nodes, the one with the smallest
                ' Angle3P value at the current vertex between the reference point and the
                ' candidate becomes the next vertex.
                ActIdx = -1 : Dim MinAng As Double = 360
                For ctrOut As Long = 0 To sortedPnt.Length - 1 Step 1
                    ' The current vertex and the reference point are excluded within a tolerance
                    ' of 1e-8. The walk therefore cannot stay in place or step straight back to
                    ' the previous vertex.
                    If Not PntEqualX(sortedPnt(ctrOut), polyPnt(polyPnt.Count - 1), False, 0.00000001) AndAlso
                       Not PntEqualX(sortedPnt(ctrOut), PntNxt, False, 0.00000001) Then
                        Dim ActAng As Double = Angle3P(XYZ2P3D(polyPnt(polyPnt.Count - 1)), XYZ2P3D(PntNxt), XYZ2P3D(sortedPnt(ctrOut)), True)
                        If ActAng < MinAng Then
                            MinAng = ActAng : ActIdx = ctrOut
                        End If
                    End If
                Next
                If ActIdx > -1 Then
                    ' Reaching the start node again ends the walk without adding it twice. The
                    ' previous vertex becomes the new reference, so angles are measured from the
                    ' incoming edge.
                    If Not PntEqualX(sortedPnt(ActIdx), polyPnt(0), True, 0.00000001) Then
                        PntNxt = polyPnt(polyPnt.Count - 1)
                        polyPnt.Add(sortedPnt(ActIdx))
                    Else
                        PntStr = True
                    End If
                Else
                    ' If every node was excluded, the walk also ends.
                    PntStr = True
                End If
            Loop Until PntStr
            '
            If polyPnt.Count < 2 Then Exit Sub
            Dim NewPlD As New DsPolylineX
            NewPlD.Layer = ActiveLayer() : NewPlD.Color = ActiveColor()
            ' The polyline is sized for the collected vertices, filled with them, closed, given
            ' the current layer and color, and added to model space through PolyAddX.
            PolylineResizeX(NewPlD, polyPnt.Count, True)
            NewPlD.VtxPts = polyPnt.ToArray
            NewPlD.Closed = True
            PolyAddX("Model", NewPlD)
            '
        End If
        '
    End Sub
    '--------------------------------------------------------------------------------------------------
    Public Sub Traverse() 'Register: CmdDraw.dll.DrwTraAzm.DrwTraAzm
        Dim PntOpts As PromptPointOptions
        Dim PntRslt As PromptPointResult
        Dim KnsOpts As PromptDistanceOptions
        Dim KnsRslt As PromptDoubleResult
        Dim AziOpts As PromptAngleOptions
        Dim AziRslt As PromptDoubleResult
        '
        SetCommandHelp(ActEdt, "")
        PntOpts = New PromptPointOptions(vbCrLf & "DS> Starting Point:")
        PntRslt = ActEdt.GetPoint(PntOpts)
        If PntRslt.Status <> PromptStatus.OK Then Exit Sub
        '
        Dim RotDir As Double = 0
        ' LoopSts records how input ended. Close gives 1, a closed polyline. Enter gives -1, and
        ' no polyline is written. Any other non-keyword, non-OK status gives 0, an open polyline.
        Dim LoopSts As Integer = -1
        Dim LoopExt As Boolean = False
        Dim NodPnt As Point3d
        NodPnt = PntRslt.Value
        ' A temporary pointer shows the current node and heading. It is redrawn after every input.
        DrawPointer(ActEdt, NodPnt, RotDir, 10)
        ' PltPnt holds every traverse node in order, starting with the starting point.
        Dim PltPnt As New List(Of Point3d)(New Point3d() {NodPnt})
        '
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Do Until LoopExt
                KnsOpts = New PromptDistanceOptions(vbCrLf & "DS> Enter Distance or :")
                KnsOpts.Keywords.Add("Angle") : KnsOpts.Keywords.Add("Close") : KnsOpts.Keywords.Add("Flip")
                KnsOpts.Keywords.Add("Left") : KnsOpts.Keywords.Add("Right")
                KnsOpts.Keywords.Add("North") : KnsOpts.Keywords.Add("South") : KnsOpts.Keywords.Add("East") : KnsOpts.Keywords.Add("West")
                ' Undo is offered only once at least one leg exists. Undo therefore always leaves
                ' the starting point in the list.
                If PltPnt.Count > 1 Then KnsOpts.Keywords.Add("Undo")
                KnsOpts.AllowNone = True : KnsRslt = ActEdt.GetDistance(KnsOpts)
                ' Temporary graphics are cleared and all legs are redrawn on every pass, so a leg
                ' undone earlier disappears from the screen.
                DrawClear(ActEdt)
                If PltPnt.Count > 1 Then
                    For ctrScn As Integer = 0 To PltPnt.Count - 2 Step 1
                        DrawLine(ActEdt, PltPnt(ctrScn + 0), PltPnt(ctrScn + 1), 1)
                    Next
                End If
                If KnsRslt.Status = PromptStatus.Keyword Then
                    Select Case KnsRslt.StringResult.ToUpper
                        Case "ANGLE"
                            AziOpts = New PromptAngleOptions(vbCrLf & "DS> Enter or Pick Two Points for New Angle Direction:")
                            AziOpts.BasePoint = NodPnt : AziOpts.UseBasePoint = True
                            AziRslt = ActEdt.GetAngle(AziOpts)
                            ' A picked or typed angle is converted from a math angle into an
                            ' azimuth, matching the compass keywords below.
                            If AziRslt.Status = PromptStatus.OK Then RotDir = Math2Azimuth(AziRslt.Value)
                        Case "CLOSE"
                            LoopExt = True : LoopSts = 1
                        ' Azimuths are measured clockwise from north: North 0, East 90, South 180,
                        ' West 270. Right therefore adds 90 and Left subtracts 90.
                        Case "EAST" : RotDir = 90
                        Case "FLIP" : RotDir += 180
                        Case "LEFT" : RotDir -= 90
                        Case "NORTH" : RotDir = 0
                        Case "RIGHT" : RotDir += 90
                        Case "SOUTH" : RotDir = 180
                        Case "UNDO"
                            If PltPnt.Count > 0 Then
                                ' The last node is dropped, and drawing continues from the new
                                ' last node.
                                PltPnt.RemoveAt(PltPnt.Count - 1) : NodPnt = PltPnt(PltPnt.Count - 1)
                                DrawClear(ActEdt)
                                If PltPnt.Count > 1 Then
                                    For ctrScn As Integer = 0 To PltPnt.Count - 2 Step 1
                                        DrawLine(ActEdt, PltPnt(ctrScn + 0), PltPnt(ctrScn + 1), 1)
                                    Next
                                End If
                            End If
                        Case "WEST" : RotDir = 270
                    End Select
                    If Not LoopExt Then
                        ' Turns are wrapped back into range. For example, North then Left gives
                        ' -90, which becomes 270; 270 plus Right plus Right gives 450, which
                        ' becomes 90.
                        If RotDir < 0 Then
                            RotDir = 360 - Math.Abs(RotDir)
                        ElseIf RotDir > 360 Then
                            RotDir -= 360
                        End If
                    End If
                ElseIf KnsRslt.Status = PromptStatus.OK Then
                    '
                    Dim WrkDis As Double = KnsRslt.Value
                    ' A typed distance adds a leg from the current node along the current azimuth.
                    ' The leg's end becomes the next node.
                    Dim CurPnt As Point3d = PntPolar(NodPnt, RotDir, WrkDis, Double.MinValue)
                    DrawLine(ActEdt, NodPnt, CurPnt, 1)
                    PltPnt.Add(CurPnt)
                    NodPnt = CurPnt
                    '
                ElseIf KnsRslt.Status = PromptStatus.None Then
                    LoopExt = True : LoopSts = -1
                Else
                    LoopExt = True : LoopSts = 0
                End If
                DrawPointer(ActEdt, NodPnt, RotDir, 10)
            Loop
            '
            If LoopSts > -1 AndAlso PltPnt.Count > 1 Then
                Dim TmpId As ObjectId = ObjectId.Null
                ' The polyline is written in its own nested transaction and committed there.
                Using tns As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim tabSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Using newPln As New Polyline(PltPnt.Count)
                        newPln.SetDatabaseDefaults()
                        For Ctr As Integer = 0 To PltPnt.Count - 1 Step 1
                            ' Only X and Y of each node are kept, because the lightweight polyline
                            ' is 2D.
                            newPln.AddVertexAt(Ctr, To2D(PltPnt(Ctr)), 0, 0, 0)
                        Next
                        ' With Plinegen set, a dashed linetype runs continuously around vertices
                        ' instead of restarting at each one.
                        newPln.Plinegen = True
                        ' Only the Close keyword closes the polyline. Other ways of ending leave
                        ' it open.
                        newPln.Closed = IIf(LoopSts = 1, True, False)
                        tabSpc.AppendEntity(newPln)
                        tns.AddNewlyCreatedDBObject(newPln, True)
                        TmpId = newPln.ObjectId
                    End Using
                    tns.Commit()
                End Using
            End If
            trans.Commit()
        End Using
        ' Transient graphics are cleared after the transaction ends, so no pointer or rubber legs
        ' stay on screen.
        DrawClear(ActEdt)
    End Sub
    '--------------------------------------------------------------------------------------------------
End Module
