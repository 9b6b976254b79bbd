' Provides three editor commands that work on a picked set of objects. One scales objects about a
' base point with separate X, Y and Z factors, and two narrow a selection by area or by Z range.
' The scaling command runs through its prompts in order: selection, base point, then three
' factors. It then handles every object in one transaction, choosing a branch by the object's
' runtime class name. Positions go through SupExtPoint3d.ScaleBy, and sizes get the single factor
' from SupExtScale3d.Average2d. The two selection commands only read objects inside a transaction,
' and they set the matches as the implied selection so that the next command acts on them. In all
' three commands, cancelling any prompt ends the command without changing the drawing.
Imports System.Text.RegularExpressions
Imports Teigha.DatabaseServices
Imports A = Teigha.Colors
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
#If nanoCADx64 Then
Imports HRESULT = System.Int64
#Else
Imports HRESULT = System.Int32
#End If


Partial Public Module ObjCmdUtils
    ''' <summary>
    ''' Points that place an object, such as centers, vertices, insertion and text points, are each
    ''' passed to ScaleBy with the base point and sc3. Sizes that cannot stretch unevenly, such as
    ''' radii, text height, or whole dimensions and hatches, are multiplied by the one uniform
    ''' factor that Average2d returns for sc3.
    ''' </summary>
    Public Sub ScaleXYZ()
        SetCommandHelp(ActEdt, "")
        Dim psr As PromptSelectionResult
        Dim fltr As SelectionFilter
        Dim flst As New List(Of TypedValue)
        ' The DXF start-name filter means only these object kinds can be picked, so only they ever
        ' reach the Select Case below.
        flst.Add(New TypedValue(DxfCode.Start, "3DFACE,ARC,CIRCLE,DIMENSION,ELLIPSE,HATCH,IMAGE,INSERT,LEADER,LINE,LWPOLYLINE,MULTILEADER,MLINE,MTEXT,POINT,POLYLINE,REGION,SOLID,SPLINE,ACAD_TABLE,TEXT,TOLERANCE,TRACE"))
        fltr = New SelectionFilter(flst.ToArray)
        psr = ActEdt.GetSelection(fltr)
        ' Any status other than OK, such as a cancel, ends the command before any further prompt
        ' or change.
        If psr.Status <> PromptStatus.OK Then
            Exit Sub
        Else
            Dim prb As PromptPointOptions
            Dim pnr As PromptPointResult
            Dim predx As PromptDoubleOptions
            Dim resx As PromptDoubleResult
            Dim predy As PromptDoubleOptions
            Dim resy As PromptDoubleResult
            Dim predz As PromptDoubleOptions
            Dim resz As PromptDoubleResult
            prb = New PromptPointOptions(vbNewLine & "DS> Base Point <0.0,0.0,0.0>:")
            ' Pressing Enter is accepted and gives status None, which the check below lets through
            ' along with OK. The prompt shows the origin as the default.
            prb.AllowNone = True
            pnr = ActEdt.GetPoint(prb)
            If (pnr.Status <> PromptStatus.OK) And (pnr.Status <> PromptStatus.None) Then
                Exit Sub
            Else
                ' The point is answered in user coordinates; objects are scaled about it in world
                ' coordinates.
                Dim basPnt As Point3d = pnr.Value.TransformBy(ActEdt.CurrentUserCoordinateSystem)
                predx = New PromptDoubleOptions(vbNewLine & "DS> X-Scale Factor:")
                ' Each factor prompt offers the value saved by the last completed run, read from
                ' the ToolPac/ObjSclXyz registry entry with 1.0 passed as the fallback. Pressing
                ' Enter accepts it.
                predx.DefaultValue = RegGetValue("ToolPac", "ObjSclXyz", "HorDef", 1.0)
                predx.UseDefaultValue = True
                resx = ActEdt.GetDouble(predx)
                ' A cancel at any of the three factor prompts leaves both the drawing and the
                ' saved defaults untouched.
                If resx.Status <> PromptStatus.OK Then
                    Exit Sub
                Else
                    predy = New PromptDoubleOptions(vbNewLine & "DS> Y-Scale Factor:")
                    predy.DefaultValue = RegGetValue("ToolPac", "ObjSclXyz", "VerDef", 1.0)
                    predy.UseDefaultValue = True
                    resy = ActEdt.GetDouble(predy)
                    If resy.Status <> PromptStatus.OK Then
                        Exit Sub
                    Else
                        predz = New PromptDoubleOptions(vbNewLine & "DS> Z-Scale Factor:")
                        predz.DefaultValue = RegGetValue("ToolPac", "ObjSclXyz", "ElvDef", 1.0)
                        predz.UseDefaultValue = True
                        resz = ActEdt.GetDouble(predz)
                        If resz.Status <> PromptStatus.OK Then
                            Exit Sub
                        Else
                            ' The all-1.0 test has to come before the equality test, because 1,1,1
                            ' also passes the equality test and would otherwise get the SCALE
                            ' message. Equal factors are refused because they amount to a plain
                            ' uniform scale.
                            If resx.Value = 1.0 And resy.Value = 1.0 And resz.Value = 1.0 Then
                                EchoString(ActEdt, "DS> All scale factors at 1.0, nothing to do!", True)
                                Exit Sub
                            ElseIf resx.Value = resy.Value And resx.Value = resz.Value Then
                                EchoString(ActEdt, "DS> All scale factors are equal, use SCALE command!", True)
                                Exit Sub
                            Else
                                ' Defaults are saved only once the factors are known to be usable,
                                ' so the next run offers them. For example, answering 2, 3, 1
                                ' stores HorDef 2, VerDef 3 and ElvDef 1.
                                RegPutValue("ToolPac", "ObjSclXyz", "HorDef", resx.Value)
                                RegPutValue("ToolPac", "ObjSclXyz", "VerDef", resy.Value)
                                RegPutValue("ToolPac", "ObjSclXyz", "ElvDef", resz.Value)
                                Dim sc3 As Scale3d
                                ' sc3 carries the three factors to ScaleBy for positions and to
                                ' Average2d for the one uniform factor used on sizes.
                                sc3 = New Scale3d(resx.Value, resy.Value, resz.Value)
                                Dim trn As Transaction
                                ' All edits happen in this one transaction. If anything throws
                                ' before Commit, disposing it at End Using discards the edits
                                ' already made, so the drawing is not left partly scaled.
                                trn = ActDbs.TransactionManager.StartTransaction
                                Using (trn)
                                    Dim enty As Entity
                                    Dim enid As ObjectId
                                    For Each enid In psr.Value.GetObjectIds
                                        ' The arguments skip erased objects and force open objects
                                        ' on locked layers, so objects on locked layers are scaled
                                        ' as well.
                                        enty = trn.GetObject(enid, OpenMode.ForWrite, False, True)
                                        ' Matching is on the exact runtime class name, not on DXF
                                        ' names or type tests. A class not named here, including a
                                        ' class derived from a listed one, goes to Case Else.
                                        ' MInsertBlock gets its own branch even though it is also
                                        ' a block reference.
                                        Select Case enty.GetType.Name
                                            Case "Arc"
                                                Dim arcenty As Arc
                                                arcenty = enty
                                                ' An arc cannot stay circular under unequal factors,
                                                ' so only its center follows the per-axis mapping
                                                ' and the radius takes the uniform factor. For
                                                ' example, radius 5 with a uniform factor of 2
                                                ' becomes 10.
                                                arcenty.Center = SupExtPoint3d.ScaleBy(arcenty.Center, basPnt, sc3)
                                                arcenty.Radius = arcenty.Radius * SupExtScale3d.Average2d(sc3)
                                            Case "Circle"
                                                Dim circenty As Circle
                                                circenty = enty
                                                circenty.Center = SupExtPoint3d.ScaleBy(circenty.Center, basPnt, sc3)
                                                circenty.Radius = circenty.Radius * SupExtScale3d.Average2d(sc3)
                                            ' Dimensions, hatches, images, multileaders and
                                            ' regions keep their shape. The center of the extents
                                            ' is moved to where ScaleBy maps it, and the object is
                                            ' then scaled evenly about that new point.
                                            Case "Dimension"
                                                Dim dimCnt As Point3d
                                                Dim dimPnt As Point3d
                                                ' Example: if ScaleBy maps a center of (10,4,0) to
                                                ' (20,12,0), the displacement is (10,8,0). Scaling
                                                ' about (20,12,0) then leaves that point fixed, so
                                                ' the center ends exactly at the mapped spot.
                                                dimCnt = SupExtExtents3d.Center(enty.GeometricExtents)
                                                dimPnt = SupExtPoint3d.ScaleBy(dimCnt, basPnt, sc3)
                                                enty.TransformBy(Matrix3d.Displacement(dimCnt.GetVectorTo(dimPnt)))
                                                ' The scaling must be about the moved point, not
                                                ' about basPnt, or the uniform scale would shift the
                                                ' object a second time.
                                                enty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), dimPnt))
                                            Case "Ellipse"
                                                Dim ellienty As Ellipse
                                                ellienty = enty
                                                ' The center is assigned first, so the next line
                                                ' reads the updated center and scales the axes about
                                                ' the new position.
                                                ellienty.Center = SupExtPoint3d.ScaleBy(ellienty.Center, basPnt, sc3)
                                                ellienty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), ellienty.Center))
                                            Case "Face"
                                                Dim facenty As Face
                                                facenty = enty
                                                Dim cntFace As Integer
                                                ' The face's four corners, indices 0 to 3, are each
                                                ' mapped on their own, so the face itself can
                                                ' stretch unevenly.
                                                For cntFace = 0 To 3
                                                    facenty.SetVertexAt(cntFace, SupExtPoint3d.ScaleBy(facenty.GetVertexAt(cntFace), basPnt, sc3))
                                                Next
                                            Case "Hatch"
                                                Dim hchCnt As Point3d
                                                Dim hchPnt As Point3d
                                                hchCnt = SupExtExtents3d.Center(enty.GeometricExtents)
                                                hchPnt = SupExtPoint3d.ScaleBy(hchCnt, basPnt, sc3)
                                                enty.TransformBy(Matrix3d.Displacement(hchCnt.GetVectorTo(hchPnt)))
                                                enty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), hchPnt))
                                            Case "RasterImage"
                                                Dim imgCnt As Point3d
                                                Dim imgPnt As Point3d
                                                imgCnt = SupExtExtents3d.Center(enty.GeometricExtents)
                                                imgPnt = SupExtPoint3d.ScaleBy(imgCnt, basPnt, sc3)
                                                enty.TransformBy(Matrix3d.Displacement(imgCnt.GetVectorTo(imgPnt)))
                                                enty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), imgPnt))
                                            Case "BlockReference"
                                                Dim insrenty As BlockReference
                                                Dim insrpnt As Point3d
                                                Dim newpnt As Point3d
                                                insrenty = enty
                                                ' A block reference is anchored by its insertion
                                                ' point rather than its extents center. The
                                                ' insertion point lands where ScaleBy maps it, and
                                                ' the block is then scaled evenly about it, so its
                                                ' own scale ratios stay as they were.
                                                insrpnt = insrenty.Position
                                                newpnt = SupExtPoint3d.ScaleBy(insrpnt, basPnt, sc3)
                                                insrenty.TransformBy(Matrix3d.Displacement(insrpnt.GetVectorTo(newpnt)))
                                                insrenty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), newpnt))
                                            Case "Line"
                                                Dim lineenty As Line
                                                lineenty = enty
                                                lineenty.StartPoint = SupExtPoint3d.ScaleBy(lineenty.StartPoint, basPnt, sc3)
                                                lineenty.EndPoint = SupExtPoint3d.ScaleBy(lineenty.EndPoint, basPnt, sc3)
                                            Case "MInsertBlock"
                                                Dim minsrenty As MInsertBlock
                                                minsrenty = enty
                                                minsrenty.Position = SupExtPoint3d.ScaleBy(minsrenty.Position, basPnt, sc3)
                                                ' Unlike a single block reference, a multi-insert
                                                ' has sc3 multiplied into its scale factors
                                                ' component by component. For example, (1,1,1) times
                                                ' (2,3,1) gives (2,3,1), so the block content does
                                                ' stretch unevenly. Row and column spacing take the
                                                ' uniform factor.
                                                minsrenty.ScaleFactors = minsrenty.ScaleFactors * sc3
                                                minsrenty.ColumnSpacing = minsrenty.ColumnSpacing * SupExtScale3d.Average2d(sc3)
                                                minsrenty.RowSpacing = minsrenty.RowSpacing * SupExtScale3d.Average2d(sc3)
                                            Case "MLeader"
                                                Dim mldrCnt As Point3d
                                                Dim mldrPnt As Point3d
                                                mldrCnt = SupExtExtents3d.Center(enty.GeometricExtents)
                                                mldrPnt = SupExtPoint3d.ScaleBy(mldrCnt, basPnt, sc3)
                                                enty.TransformBy(Matrix3d.Displacement(mldrCnt.GetVectorTo(mldrPnt)))
                                                enty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), mldrPnt))
                                            Case "Mline"
                                                Dim mlineenty As Mline
                                                mlineenty = enty
                                                Dim dex As Integer
                                                Dim pnt As Point3d
                                                Dim newp As Point3d
                                                ' Each vertex is moved in place by its index. The
                                                ' multiline scale, which sets the width between its
                                                ' elements, then takes the uniform factor.
                                                For dex = 0 To mlineenty.NumberOfVertices - 1
                                                    pnt = mlineenty.VertexAt(dex)
                                                    newp = SupExtPoint3d.ScaleBy(pnt, basPnt, sc3)
                                                    mlineenty.MoveVertexAt(dex, newp)
                                                Next
                                                mlineenty.Scale = mlineenty.Scale * SupExtScale3d.Average2d(sc3)
                                            Case "MText"
                                                Dim txtenty As MText
                                                txtenty = enty
                                                ' Only the insertion point follows the per-axis
                                                ' mapping. Height and wrap width take the uniform
                                                ' factor, so the text is resized without distortion,
                                                ' and a width of 0 stays 0.
                                                txtenty.Location = SupExtPoint3d.ScaleBy(txtenty.Location, basPnt, sc3)
                                                txtenty.TextHeight = txtenty.TextHeight * SupExtScale3d.Average2d(sc3)
                                                txtenty.Width = txtenty.Width * SupExtScale3d.Average2d(sc3)
                                            Case "DBPoint"
                                                Dim pntenty As DBPoint
                                                pntenty = enty
                                                ' A point has no size, so only its position is
                                                ' mapped.
                                                pntenty.Position = SupExtPoint3d.ScaleBy(pntenty.Position, basPnt, sc3)
                                            Case "Polyline"
                                                Dim plineenty As Polyline
                                                plineenty = enty
                                                Dim dex As Integer
                                                Dim pnt As Point3d
                                                Dim pnd As Point3d
                                                ' Each vertex is read as a 3D point and mapped, but
                                                ' SetPointAt takes only a 2D point. The polyline's
                                                ' height is therefore handled through Elevation
                                                ' below.
                                                For dex = 0 To plineenty.NumberOfVertices - 1
                                                    pnt = plineenty.GetPoint3dAt(dex)
                                                    pnd = SupExtPoint3d.ScaleBy(pnt, basPnt, sc3)
                                                    plineenty.SetPointAt(dex, SupExtPoint3d.To2D(pnd))
                                                Next
                                                ' Elevation is scaled by the Z factor about the
                                                ' base point's Z. An elevation of 5 with base Z 1
                                                ' and a Z factor of 2 becomes 9.
                                                plineenty.Elevation = basPnt.Z + (plineenty.Elevation - basPnt.Z) * resz.Value
                                            Case "Polyline2d"
                                                Dim plineenty As Polyline2d
                                                plineenty = enty
                                                Dim vert2d As Vertex2d
                                                Dim verId As ObjectId
                                                ' Enumerating a 2D polyline yields its vertex ids.
                                                ' Each vertex is a separate object that must be
                                                ' opened for write in this same transaction before
                                                ' it can be moved.
                                                For Each verId In plineenty
                                                    vert2d = trn.GetObject(verId, OpenMode.ForWrite)
                                                    vert2d.Position = SupExtPoint3d.ScaleBy(vert2d.Position, basPnt, sc3)
                                                Next
                                                plineenty.Elevation = basPnt.Z + (plineenty.Elevation - basPnt.Z) * resz.Value
                                            Case "Polyline3d"
                                                Dim plineenty As Polyline3d
                                                plineenty = enty
                                                Dim vert3d As PolylineVertex3d
                                                Dim verId As ObjectId
                                                ' A 3D polyline's vertices carry their own Z, so
                                                ' mapping each position covers all three axes and no
                                                ' elevation step is needed.
                                                For Each verId In plineenty
                                                    vert3d = trn.GetObject(verId, OpenMode.ForWrite)
                                                    vert3d.Position = SupExtPoint3d.ScaleBy(vert3d.Position, basPnt, sc3)
                                                Next
                                            Case "PolygonMesh"
                                                Dim surfenty As PolygonMesh
                                                surfenty = enty
                                                Dim mshVert As Entity
                                                Dim verId As ObjectId
                                                For Each verId In surfenty
                                                    mshVert = trn.GetObject(verId, OpenMode.ForWrite)
                                                    ' Only PolygonMeshVertex objects have a Position to
                                                    ' map here; any other object the enumeration returns
                                                    ' is left unchanged.
                                                    If TypeOf mshVert Is PolygonMeshVertex Then
                                                        Dim pmv As PolygonMeshVertex
                                                        pmv = mshVert
                                                        pmv.Position = SupExtPoint3d.ScaleBy(pmv.Position, basPnt, sc3)
                                                    End If
                                                Next
                                            Case "Region"
                                                Dim regionenty As Region
                                                regionenty = enty
                                                Dim rgnCnt As Point3d
                                                Dim rgnPnt As Point3d
                                                ' Regions are handled the same way as dimensions:
                                                ' the extents center is moved and the region is then
                                                ' scaled evenly, so its outline keeps its
                                                ' proportions.
                                                rgnCnt = SupExtExtents3d.Center(regionenty.GeometricExtents)
                                                rgnPnt = SupExtPoint3d.ScaleBy(rgnCnt, basPnt, sc3)
                                                regionenty.TransformBy(Matrix3d.Displacement(rgnCnt.GetVectorTo(rgnPnt)))
                                                regionenty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), rgnPnt))
                                            Case "Solid"
                                                Dim solidenty As Solid
                                                solidenty = enty
                                                Dim cntSol As Integer
                                                For cntSol = 0 To 3
                                                    solidenty.SetPointAt(cntSol, SupExtPoint3d.ScaleBy(solidenty.GetPointAt(cntSol), basPnt, sc3))
                                                Next
                                            Case "Spline"
                                                Dim splineenty As Spline
                                                splineenty = enty
                                                Dim cnd As Integer
                                                Dim srcPnt As Point3d
                                                Dim objPnt As Point3d
                                                ' When fit data exists, the fit points are moved and
                                                ' the curve is rebuilt through them. Otherwise the
                                                ' control points are moved directly. Only one of the
                                                ' two point sets is changed per spline.
                                                If splineenty.HasFitData Then
                                                    For cnd = 0 To splineenty.NumFitPoints - 1
                                                        srcPnt = splineenty.GetFitPointAt(cnd)
                                                        objPnt = SupExtPoint3d.ScaleBy(srcPnt, basPnt, sc3)
                                                        splineenty.SetFitPointAt(cnd, objPnt)
                                                    Next
                                                Else
                                                    For cnd = 0 To splineenty.NumControlPoints - 1
                                                        srcPnt = splineenty.GetControlPointAt(cnd)
                                                        objPnt = SupExtPoint3d.ScaleBy(srcPnt, basPnt, sc3)
                                                        splineenty.SetControlPointAt(cnd, objPnt)
                                                    Next
                                                End If
                                            Case "Table"
                                                Dim tblPnt As Point3d
                                                Dim newPnt As Point3d
                                                Dim tbleenty As Table
                                                tbleenty = enty
                                                ' Like a block reference, a table is anchored at its
                                                ' Position, moved there, and then scaled evenly so
                                                ' that rows and columns keep their proportions.
                                                tblPnt = tbleenty.Position
                                                newPnt = SupExtPoint3d.ScaleBy(tblPnt, basPnt, sc3)
                                                tbleenty.TransformBy(Matrix3d.Displacement(tblPnt.GetVectorTo(newPnt)))
                                                tbleenty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), newPnt))
                                            Case "Trace"
                                                Dim traceenty As Trace
                                                traceenty = enty
                                                Dim cnt As Integer
                                                ' Like Solid, a trace is four corner points, each
                                                ' mapped on its own.
                                                For cnt = 0 To 3
                                                    traceenty.SetPointAt(cnt, SupExtPoint3d.ScaleBy(traceenty.GetPointAt(cnt), basPnt, sc3))
                                                Next
                                            Case "DBText"
                                                Dim dbtex As DBText
                                                dbtex = enty
                                                dbtex.Position = SupExtPoint3d.ScaleBy(dbtex.Position, basPnt, sc3)
                                                ' Left-baseline text is placed by Position alone.
                                                ' For any other justification the alignment point
                                                ' governs placement, so it is mapped as well.
                                                If dbtex.HorizontalMode <> TextHorizontalMode.TextLeft OrElse dbtex.VerticalMode <> TextVerticalMode.TextBase Then dbtex.AlignmentPoint = SupExtPoint3d.ScaleBy(dbtex.AlignmentPoint, basPnt, sc3)
                                                ' Example: a height of 2.5 with a uniform factor of
                                                ' 2 becomes 5.
                                                dbtex.Height = dbtex.Height * SupExtScale3d.Average2d(sc3)
                                            Case Else
                                                Dim objCent As Point3d
                                                Dim scaCent As Point3d
                                                ' Any class name not matched above gets the same
                                                ' extents-center move and uniform scale as
                                                ' Dimension. If reading GeometricExtents throws, the
                                                ' exception leaves the loop and nothing is
                                                ' committed.
                                                objCent = SupExtExtents3d.Center(enty.GeometricExtents)
                                                scaCent = SupExtPoint3d.ScaleBy(objCent, basPnt, sc3)
                                                enty.TransformBy(Matrix3d.Displacement(objCent.GetVectorTo(scaCent)))
                                                enty.TransformBy(Matrix3d.Scaling(SupExtScale3d.Average2d(sc3), scaCent))
                                        End Select
                                    Next
                                    ' Commit runs only after every selected object has been
                                    ' handled, so all the edits land together.
                                    trn.Commit()
                                End Using
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a selection and an area range, then sets as the implied selection the closed curves
    ''' whose area lies in that range, with both bounds included, so a following command acts on
    ''' them.
    ''' </summary>
    Public Sub SelectByArea()
        SetCommandHelp(ActEdt, "")
        Dim db As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        '
        ' Start a transaction
        '
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim pss As PromptSelectionResult = Nothing
            Dim pso As PromptSelectionOptions

            pso = New PromptSelectionOptions
            pso.MessageForAdding = vbLf & "DS> Objects to Evaluate: "
            pss = ActEdt.GetSelection(pso)

            ' Exit Sub inside the Using still disposes the transaction. Objects are only read in
            ' this method, so nothing is ever committed.
            If pss.Status <> PromptStatus.OK Then
                Exit Sub
            End If

            Dim prd As PromptDoubleOptions
            Dim prs1, prs2 As PromptDoubleResult

            prd = New PromptDoubleOptions(vbNewLine & "DS> Minimum Value:")
            ' Zero and negative minimums are refused. Pressing Enter takes a tiny positive
            ' default, which drops curves of zero area but lets almost any real area through.
            prd.AllowZero = False
            prd.AllowNegative = False
            prd.AllowNone = True
            prd.DefaultValue = 0.00000001
            prd.UseDefaultValue = True
            prs1 = ActEdt.GetDouble(prd)

            If prs1.Status <> PromptStatus.OK Then
                Exit Sub
            End If

            prd = New PromptDoubleOptions(vbNewLine & "DS> Maximum Value:")
            prd.AllowZero = False
            prd.AllowNegative = False
            prd.AllowNone = True
            ' With Double.MaxValue as the default maximum, pressing Enter leaves the range without
            ' an upper bound.
            prd.DefaultValue = Double.MaxValue
            prd.UseDefaultValue = True
            prs2 = ActEdt.GetDouble(prd)

            If prs2.Status <> PromptStatus.OK Then
                Exit Sub
            End If

            Dim match As New List(Of ObjectId)
            '
            ' Iterate the selection set and process objects 
            '
            For Each sid As ObjectId In pss.Value.GetObjectIds
                '
                ' Process the object 
                '
                Dim ent As Entity = tr.GetObject(sid, OpenMode.ForRead, False)

                Try
                    ' TryCast leaves c as Nothing for objects that are not curves, such as text or
                    ' blocks, and those are skipped.
                    Using c As Curve = TryCast(ent, Curve)
                        If c IsNot Nothing Then
                            ' Only closed curves are tested; open ones are never added, whatever
                            ' their Area would report.
                            If c.Closed Then
                                Dim dbv As Double = c.Area
                                ' Both bounds are inclusive. A circle of radius 1 has an area of
                                ' about 3.1416, so a range of 3 to 4 selects it and a range of 3.2
                                ' to 4 does not.
                                If dbv >= prs1.Value AndAlso dbv <= prs2.Value Then
                                    match.Add(sid)
                                End If
                            End If
                        End If
                    End Using
                Catch ex As Teigha.Runtime.Exception
                    ' A library exception while reading one object, such as its area, skips just
                    ' that object instead of ending the command.
                    Continue For
                End Try
            Next

            ' When nothing matches, no message is shown and the current implied selection is left
            ' as it was.
            If match.Count > 0 Then
                ' The matches become the pickfirst set, so the next command starts with them
                ' already selected.
                ActEdt.SetImpliedSelection(match.ToArray)
                ActEdt.WriteMessage(vbCr & "DS> Total of (" & match.Count & ") Objects Selected")
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Works like SelectByArea but tests Z. An object is kept only when its whole extents, from
    ''' lowest to highest Z, lie inside the entered range, with both bounds included.
    ''' </summary>
    Public Sub SelectByElev()
        SetCommandHelp(ActEdt, "")
        '
        ' Start a transaction
        '
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction()

            Dim pss As PromptSelectionResult = Nothing
            Dim pso As PromptSelectionOptions

            pso = New PromptSelectionOptions
            pso.MessageForAdding = vbLf & "DS> Objects to Evaluate: "
            pss = ActEdt.GetSelection(pso)

            If pss.Status <> PromptStatus.OK Then
                Exit Sub
            End If

            Dim prd As PromptDoubleOptions
            Dim prs1, prs2 As PromptDoubleResult

            prd = New PromptDoubleOptions(vbNewLine & "DS> Minimum Value:")
            ' Zero and negative values are valid here, unlike the area bounds. The defaults
            ' Double.MinValue and Double.MaxValue make pressing Enter leave that side of the range
            ' open.
            prd.AllowZero = True
            prd.AllowNegative = True
            prd.AllowNone = True
            prd.DefaultValue = Double.MinValue
            prd.UseDefaultValue = True
            prs1 = ActEdt.GetDouble(prd)

            If prs1.Status <> PromptStatus.OK Then
                Exit Sub
            End If

            prd = New PromptDoubleOptions(vbNewLine & "DS> Maximum Value:")
            prd.AllowZero = True
            prd.AllowNegative = True
            prd.AllowNone = True
            prd.DefaultValue = Double.MaxValue
            prd.UseDefaultValue = True
            prs2 = ActEdt.GetDouble(prd)

            If prs2.Status <> PromptStatus.OK Then
                Exit Sub
            End If

            Dim match As New List(Of ObjectId)
            '
            ' Iterate the selection set and process objects 
            '
            For Each sid As ObjectId In pss.Value.GetObjectIds
                '
                ' Process the object 
                '
                Dim ent As Entity = tr.GetObject(sid, OpenMode.ForRead, False)

                Try
                    Dim elv1, elv2 As Double
                    ' Example: a line from Z 0 to Z 10 passes a range of 0 to 10 but fails 0 to 5,
                    ' because its top at 10 exceeds 5. A minimum above the maximum matches
                    ' nothing.
                    elv1 = ent.GeometricExtents.MinPoint.Z
                    elv2 = ent.GeometricExtents.MaxPoint.Z
                    If elv1 >= prs1.Value AndAlso elv2 <= prs2.Value Then
                        match.Add(sid)
                    End If
                Catch ex As Teigha.Runtime.Exception
                    ' An object whose extents cannot be computed throws here and is skipped rather
                    ' than ending the command.
                    Continue For
                End Try
            Next

            If match.Count > 0 Then
                ActEdt.SetImpliedSelection(match.ToArray)
                ActEdt.WriteMessage(vbCr & "DS> Total of (" & match.Count & ") Objects Selected")
            End If

        End Using
    End Sub
End Module
