' Adds two drawing-editor commands to the shared ObjCmdUtils module. DS_ObjSclXYZ asks for a
' selection limited to listed entity kinds, a base point and three per-axis factors, then rewrites
' each entity inside one transaction. Point-defined geometry has its points mapped through
' ScaleBy, while other objects are moved so an anchor point follows that mapping and are then
' scaled uniformly by the single value Average2d derives from the factors. The factors are kept
' through RegGetValue and RegPutValue, so the next run offers them as defaults. DS_ObjSelAr takes
' a selection and an area range, keeps closed curves whose area falls inside it, and returns them
' as the implied selection.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Windows

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports System.Runtime.CompilerServices
Imports ToolPac.Schema.FeatureClass

Imports Acam = Autodesk.AutoCAD.Interop.Common
Imports System.Reflection
Imports System.Data.SqlClient

Partial Public Module ObjCmdUtils
    ''' <summary>
    ''' Runs as a chain of prompts, and any non-OK reply at any step ends the command before
    ''' anything is written. The drawing changes only after all three factors are entered and pass
    ''' the equality checks.
    ''' </summary>
    <CommandMethod("DS_ObjSclXYZ")> _
    Public Sub ScaleXYZ()
        SetCommandHelp(ActEdt(), "")

        Dim en As ObjectId
        Dim ssRes As PromptSelectionResult = Nothing
        Dim ors As New List(Of TypedValue)
        With ors
            ' The filter matches DXF start names, but the Select Case below keys on .NET class
            ' names. So IMAGE arrives as RasterImage, POINT as DBPoint, LWPOLYLINE as Polyline,
            ' ACAD_TABLE as Table, and POLYLINE as Polyline2d, Polyline3d or PolygonMesh.
            .Add(New TypedValue(DxfCode.Start,
                                "3DFACE,ARC,CIRCLE," &
                                "DIMENSION,ELLIPSE," &
                                "HATCH,IMAGE,INSERT,LEADER,LINE,LWPOLYLINE,MULTILEADER,MLINE,MTEXT," &
                                "POINT,POLYLINE,REGION,SOLID,SPLINE,ACAD_TABLE,TEXT,TOLERANCE,TRACE"))
        End With
        Dim ssFlt As SelectionFilter = New SelectionFilter(ors.ToArray())

        ssRes = ActEdt().GetSelection(ssFlt)

        If ssRes.Status = PromptStatus.OK Then

            Dim ppo As PromptPointOptions
            ppo = New PromptPointOptions(vbCrLf & "DS> Base Point <0.0,0.0,0.0>:")
            ppo.AllowNone = True
            Dim ppr As PromptPointResult
            ppr = ActEdt().GetPoint(ppo)

            ' Enter with no point (None) also continues, and ppr.Value is then used as the base
            ' point in user coordinates.
            If ppr.Status = PromptStatus.OK Or ppr.Status = PromptStatus.None Then
                ' The picked point is in the current UCS while entity coordinates are in world
                ' space, so the point is transformed by the UCS matrix before it becomes the fixed
                ' point for every mapping below.
                Dim basPnt As Point3d = ppr.Value.TransformBy(ActEdt().CurrentUserCoordinateSystem)

                Dim pdo As PromptDoubleOptions
                pdo = New PromptDoubleOptions(vbCrLf & "DS> X-Scale Factor:")
                ' The stored value lets a plain Enter reuse the previous run's X factor, with 1.0
                ' passed as the fallback when nothing has been stored.
                pdo.DefaultValue = RegGetValue("ToolPac", "ObjSclXyz", "HorDef", 1.0#)
                pdo.UseDefaultValue = True
                Dim pdr As PromptDoubleResult
                pdr = ActEdt().GetDouble(pdo)

                If pdr.Status = PromptStatus.OK Then

                    Dim pdoV As PromptDoubleOptions
                    pdoV = New PromptDoubleOptions(vbCrLf & "DS> Y-Scale Factor:")
                    pdoV.DefaultValue = RegGetValue("ToolPac", "ObjSclXyz", "VerDef", 1.0#)
                    pdoV.UseDefaultValue = True
                    Dim pdrV As PromptDoubleResult
                    pdrV = ActEdt().GetDouble(pdoV)

                    If pdrV.Status = PromptStatus.OK Then

                        Dim pdoE As PromptDoubleOptions
                        pdoE = New PromptDoubleOptions(vbCrLf & "DS> Z-Scale Factor:")
                        pdoE.DefaultValue = RegGetValue("ToolPac", "ObjSclXyz", "ElvDef", 1.0#)
                        pdoE.UseDefaultValue = True
                        Dim pdrE As PromptDoubleResult
                        pdrE = ActEdt().GetDouble(pdoE)

                        If pdrE.Status = PromptStatus.OK Then

                            ' Worked cases: 1,1,1 stops here with nothing changed, 2,2,2 is
                            ' refused by the next branch, and 2,1,1 falls through to the edit.
                            ' Only a nonuniform set of factors reaches RegPutValue, so refused
                            ' entries are not remembered.
                            If pdr.Value = 1.0# And pdrV.Value = 1.0# And pdrE.Value = 1.0# Then
                                EchoString(ActEdt(), "DS> All scale factors at 1.0, nothing to do!", True)
                            ElseIf pdr.Value = pdrV.Value And pdrV.Value = pdrE.Value Then
                                EchoString(ActEdt(), "DS> All scale factors are equal, use SCALE command!", True)
                            Else

                                '
                                ' Save scale factors to be used as next cmd's defaults:
                                '
                                RegPutValue("ToolPac", "ObjSclXyz", "HorDef", pdr.Value)
                                RegPutValue("ToolPac", "ObjSclXyz", "VerDef", pdrV.Value)
                                RegPutValue("ToolPac", "ObjSclXyz", "ElvDef", pdrE.Value)

                                '
                                ' Set up the Scale3d object 
                                '
                                Dim actScl As Scale3d
                                ' One Scale3d carries all three factors, so every ScaleBy call and
                                ' the MInsert factor update use the same values.
                                actScl = New Scale3d(pdr.Value, pdrV.Value, pdrE.Value)

                                ' All edits share one transaction, and Commit is reached only
                                ' after every entity is handled. If any entity throws, the Using
                                ' block exits without committing and none of the selection is
                                ' changed.
                                Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction()

                                    For Each en In ssRes.Value.GetObjectIds()

                                        ' Opening with openErased False and forceOpenOnLockedLayer
                                        ' True means entities on locked layers are edited too.
                                        Dim acEn As Entity = CType(acTrans.GetObject(en,
                                                                                     OpenMode.ForWrite, False, True), Entity)
                                        ' Dispatch is on the exact runtime class name. A subclass
                                        ' that reports its own name does not match its base-class
                                        ' label and lands in Case Else.
                                        Select Case acEn.GetType().Name

                                            Case "Arc"

                                                Dim acArc As Arc = CType(acEn, Arc)

                                                acArc.Center = acArc.Center.ScaleBy(basPnt, actScl)
                                                ' A radius is one length and cannot take three
                                                ' factors, so it is multiplied by the single
                                                ' Average2d value and the arc stays circular while
                                                ' its center follows the per-axis mapping.
                                                acArc.Radius *= Average2d(actScl)

                                            Case "Circle"

                                                Dim acCirc As Circle = CType(acEn, Circle)

                                                acCirc.Center = acCirc.Center.ScaleBy(basPnt, actScl)
                                                acCirc.Radius *= Average2d(actScl)

                                            Case "Dimension"

                                                ' Anchor-and-scale: the extents center is mapped,
                                                ' the entity is displaced so that center lands on
                                                ' the mapped point, and it is then scaled uniformly
                                                ' about that point. The shape is kept and only its
                                                ' position follows the per-axis factors. Concrete
                                                ' dimension classes report names such as
                                                ' RotatedDimension, so they reach Case Else, which
                                                ' applies the same steps.
                                                Dim mePnt = acEn.GeometricExtents.Center()
                                                Dim vePnt As Point3d = mePnt.ScaleBy(basPnt, actScl)
                                                acEn.TransformBy(Matrix3d.Displacement(mePnt.GetVectorTo(vePnt)))
                                                acEn.TransformBy(Matrix3d.Scaling(Average2d(actScl), vePnt))

                                            Case "Ellipse"

                                                Dim acElps As Ellipse = CType(acEn, Ellipse)

                                                acElps.Center = acElps.Center.ScaleBy(basPnt, actScl)
                                                ' The center is moved first, so the uniform scaling
                                                ' uses the new center as its fixed point. Swapping
                                                ' these two lines would scale about the old center
                                                ' and shift the ellipse away from its mapped
                                                ' location.
                                                acElps.TransformBy(Matrix3d.Scaling(Average2d(actScl), acElps.Center))

                                            Case "Face"

                                                Dim acFace As Face = CType(acEn, Face)

                                                ' Face, Solid and Trace each hold four corners at
                                                ' indices 0 to 3. Every corner takes the full
                                                ' per-axis mapping, so these shapes may be
                                                ' distorted, unlike the anchor-and-scale cases.
                                                For nPt = 0 To 3
                                                    acFace.SetVertexAt(nPt, acFace.GetVertexAt(nPt).ScaleBy(basPnt, actScl))
                                                Next

                                            Case "Hatch"

                                                Dim mePnt = acEn.GeometricExtents.Center()
                                                Dim vePnt As Point3d = mePnt.ScaleBy(basPnt, actScl)
                                                acEn.TransformBy(Matrix3d.Displacement(mePnt.GetVectorTo(vePnt)))
                                                acEn.TransformBy(Matrix3d.Scaling(Average2d(actScl), vePnt))

                                            Case "RasterImage"

                                                Dim mePnt = acEn.GeometricExtents.Center()
                                                Dim vePnt As Point3d = mePnt.ScaleBy(basPnt, actScl)
                                                acEn.TransformBy(Matrix3d.Displacement(mePnt.GetVectorTo(vePnt)))
                                                acEn.TransformBy(Matrix3d.Scaling(Average2d(actScl), vePnt))

                                            Case "BlockReference"

                                                Dim acBlkRef As BlockReference = CType(acEn, BlockReference)
                                                ' Block references anchor on their insertion point
                                                ' rather than the extents center, so the insertion
                                                ' point lands exactly on the mapped location.
                                                Dim mePnt As Point3d = acBlkRef.Position
                                                Dim vePnt As Point3d = mePnt.ScaleBy(basPnt, actScl)
                                                acBlkRef.TransformBy(Matrix3d.Displacement(mePnt.GetVectorTo(vePnt)))
                                                acBlkRef.TransformBy(Matrix3d.Scaling(Average2d(actScl), vePnt))

                                            Case "Line"

                                                Dim acLine As Line = CType(acEn, Line)

                                                acLine.StartPoint = acLine.StartPoint.ScaleBy(basPnt, actScl)
                                                acLine.EndPoint = acLine.EndPoint.ScaleBy(basPnt, actScl)

                                            Case "MInsertBlock"

                                                Dim acInsertB As MInsertBlock = CType(acEn, MInsertBlock)

                                                acInsertB.Position = acInsertB.Position.ScaleBy(basPnt, actScl)
                                                ' Unlike a BlockReference, an MInsert keeps
                                                ' nonuniform scaling because its own factors are
                                                ' combined with actScl. The row and column spacings
                                                ' are single lengths, so they take the Average2d
                                                ' value.
                                                acInsertB.ScaleFactors *= actScl
                                                acInsertB.ColumnSpacing *= Average2d(actScl)
                                                acInsertB.RowSpacing *= Average2d(actScl)

                                            Case "MLeader"

                                                Dim mePnt = acEn.GeometricExtents.Center()
                                                Dim vePnt As Point3d = mePnt.ScaleBy(basPnt, actScl)
                                                acEn.TransformBy(Matrix3d.Displacement(mePnt.GetVectorTo(vePnt)))
                                                acEn.TransformBy(Matrix3d.Scaling(Average2d(actScl), vePnt))

                                            Case "Mline"

                                                Dim acMline As Mline = CType(acEn, Mline)

                                                ' Each vertex is mapped and moved on its own, and
                                                ' the multiline's Scale, a single value, is then
                                                ' multiplied by Average2d.
                                                For nVtx As Integer = 0 To acMline.NumberOfVertices - 1
                                                    Dim vtxPnt As Point3d = acMline.VertexAt(nVtx)
                                                    Dim scdPnt As Point3d = vtxPnt.ScaleBy(basPnt, actScl)
                                                    acMline.MoveVertexAt(nVtx, scdPnt)
                                                Next
                                                acMline.Scale *= Average2d(actScl)

                                            Case "MText"

                                                Dim acMText As MText = CType(acEn, MText)

                                                ' Only the insertion point follows the per-axis
                                                ' mapping. Height and wrapping width are lengths in
                                                ' the text plane, so they take the single Average2d
                                                ' value and the lettering is not distorted.
                                                acMText.Location = acMText.Location.ScaleBy(basPnt, actScl)
                                                acMText.TextHeight *= Average2d(actScl)
                                                acMText.Width *= Average2d(actScl)

                                            Case "DBPoint"

                                                Dim acDbPnt As DBPoint = CType(acEn, DBPoint)
                                                acDbPnt.Position = acDbPnt.Position.ScaleBy(basPnt, actScl)

                                            Case "Polyline"

                                                Dim acPoly As Polyline = CType(acEn, Polyline)

                                                ' Lightweight polyline vertices are 2D in the
                                                ' polyline's own plane. Each is read as a 3D point,
                                                ' mapped, and written back with To2D, which drops Z,
                                                ' so the Z factor is applied through Elevation
                                                ' below.
                                                For nVtx As Integer = 0 To acPoly.NumberOfVertices() - 1
                                                    Dim vtxPnt As Point3d = acPoly.GetPoint3dAt(nVtx)
                                                    Dim scdPnt As Point3d = vtxPnt.ScaleBy(basPnt, actScl)
                                                    acPoly.SetPointAt(nVtx, scdPnt.To2D())
                                                Next
                                                ' Elevation is scaled about the base point's Z. For
                                                ' example, an elevation of 5 with a Z factor of 2
                                                ' and a base point at Z 1 becomes 9.
                                                acPoly.Elevation = basPnt.Z + (acPoly.Elevation - basPnt.Z) * pdrE.Value

                                            Case "Polyline2d"

                                                Dim acPoly2d As Polyline2d = CType(acEn, Polyline2d)

                                                For Each vId As ObjectId In acPoly2d
                                                    ' Each vertex is a separate database object and must
                                                    ' be opened for write through the same transaction
                                                    ' before its Position can change.
                                                    Dim acVrtx As Vertex2d = acTrans.GetObject(vId, OpenMode.ForWrite)
                                                    acVrtx.Position = acVrtx.Position.ScaleBy(basPnt, actScl)
                                                Next
                                                ' Same elevation rule as the lightweight polyline:
                                                ' the Z offset from the base point is multiplied by
                                                ' the Z factor.
                                                acPoly2d.Elevation = basPnt.Z + (acPoly2d.Elevation - basPnt.Z) * pdrE.Value

                                            Case "Polyline3d"

                                                Dim acPoly3d As Polyline3d = CType(acEn, Polyline3d)

                                                ' 3D vertices carry their own Z, so the full mapping
                                                ' applies and no elevation step is needed.
                                                For Each vId As ObjectId In acPoly3d
                                                    Dim acVrtx As PolylineVertex3d = acTrans.GetObject(vId, OpenMode.ForWrite)
                                                    acVrtx.Position = acVrtx.Position.ScaleBy(basPnt, actScl)
                                                Next

                                            Case "PolygonMesh"

                                                Dim plg As PolygonMesh = CType(acEn, PolygonMesh)

                                                ' Enumerating a mesh yields its vertex ids. The
                                                ' TypeOf test limits the mapping to
                                                ' PolygonMeshVertex objects, and any other entry is
                                                ' opened but left unchanged.
                                                For Each vId As ObjectId In plg
                                                    Dim vtx As Entity = acTrans.GetObject(vId, OpenMode.ForWrite)

                                                    If TypeOf vtx Is PolygonMeshVertex Then
                                                        Dim mvt As PolygonMeshVertex = CType(vtx, PolygonMeshVertex)
                                                        mvt.Position = mvt.Position.ScaleBy(basPnt, actScl)
                                                    End If
                                                Next

                                            Case "Region"

                                                Dim acRgn As Region = CType(acEn, Region)
                                                ' Regions use the anchor-and-scale steps about their
                                                ' extents center, so the profile keeps its shape
                                                ' while its center follows the mapping.
                                                Dim mePnt = acRgn.GeometricExtents.Center()
                                                Dim vePnt As Point3d = mePnt.ScaleBy(basPnt, actScl)
                                                acRgn.TransformBy(Matrix3d.Displacement(mePnt.GetVectorTo(vePnt)))
                                                acRgn.TransformBy(Matrix3d.Scaling(Average2d(actScl), vePnt))


                                            Case "Solid"

                                                Dim acSolid As Solid = CType(acEn, Solid)

                                                For nPt = 0 To 3
                                                    acSolid.SetPointAt(nPt, acSolid.GetPointAt(nPt).ScaleBy(basPnt, actScl))
                                                Next

                                            Case "Spline"

                                                Dim acSpline As Spline = CType(acEn, Spline)
                                                '
                                                ' SCALE command MOVES the selected point while it scales!
                                                ' It needs to be mapped onto the same location after the
                                                ' scaling relative to <0.0,0.0,0.0>.
                                                ' Same problem occurs with the Rotate() method that
                                                ' rotates the selected point around itself!
                                                '
                                                If acSpline.HasFitData Then                             ' The Spline is defined by fit points

                                                    ' A spline defined by fit points is reshaped by
                                                    ' mapping those fit points, and the curve is refit
                                                    ' through them. Otherwise its control points are
                                                    ' mapped directly. Only one of the two sets is
                                                    ' edited for any spline.
                                                    For nPt = 0 To acSpline.NumFitPoints - 1
                                                        Dim vtxPnt As Point3d = acSpline.GetFitPointAt(nPt)
                                                        Dim scdPnt As Point3d = vtxPnt.ScaleBy(basPnt, actScl)
                                                        acSpline.SetFitPointAt(nPt, scdPnt)
                                                    Next

                                                Else                                                    ' The Spline is a control-point

                                                    For nPt = 0 To acSpline.NumControlPoints - 1
                                                        Dim vtxPnt As Point3d = acSpline.GetControlPointAt(nPt)
                                                        Dim scdPnt As Point3d = vtxPnt.ScaleBy(basPnt, actScl)
                                                        acSpline.SetControlPointAt(nPt, scdPnt)
                                                    Next
                                                End If

                                            Case "Table"

                                                Dim acTable As Table = CType(acEn, Table)
                                                ' Tables anchor on Position, their insertion point,
                                                ' so that point lands exactly on the mapped location
                                                ' before the uniform scaling.
                                                Dim mePnt = acTable.Position
                                                Dim vePnt As Point3d = mePnt.ScaleBy(basPnt, actScl)
                                                acTable.TransformBy(Matrix3d.Displacement(mePnt.GetVectorTo(vePnt)))
                                                acTable.TransformBy(Matrix3d.Scaling(Average2d(actScl), vePnt))

                                            Case "Trace"

                                                Dim acTrace As Trace = CType(acEn, Trace)

                                                For nPt = 0 To 3
                                                    acTrace.SetPointAt(nPt, acTrace.GetPointAt(nPt).ScaleBy(basPnt, actScl))
                                                Next

                                            Case "DBText"

                                                Dim acText As DBText = CType(acEn, DBText)

                                                acText.Position = acText.Position.ScaleBy(basPnt, actScl)
                                                '
                                                ' If in any of the alignment modes other than baseline-left,
                                                ' set the alignment points as well
                                                '
                                                If acText.HorizontalMode <> 0 OrElse acText.VerticalMode <> 0 Then
                                                    ' Text placed by its alignment point would ignore
                                                    ' the new Position, so that point is mapped with the
                                                    ' same factors to land the text at its scaled
                                                    ' location.
                                                    acText.AlignmentPoint = acText.AlignmentPoint.ScaleBy(basPnt, actScl)
                                                End If
                                                ' Height takes the single Average2d value so the
                                                ' glyphs keep their proportions.
                                                acText.Height *= Average2d(actScl)

                                            Case Else

                                                ' Fallback for every class name not listed above,
                                                ' including leaders and concrete dimension types:
                                                ' anchor-and-scale about the extents center.
                                                Dim mePnt = acEn.GeometricExtents.Center()
                                                Dim vePnt As Point3d = mePnt.ScaleBy(basPnt, actScl)
                                                acEn.TransformBy(Matrix3d.Displacement(mePnt.GetVectorTo(vePnt)))
                                                acEn.TransformBy(Matrix3d.Scaling(Average2d(actScl), vePnt))
                                        End Select
                                    Next
                                    acTrans.Commit()
                                End Using
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Filters a user selection down to closed curves whose area lies in an inclusive range and
    ''' leaves them as the pickfirst selection. Nothing is written to the drawing.
    ''' </summary>
    <CommandMethod("DS_ObjSelAr")> _
    Public Sub SelectByArea()

        SetCommandHelp(ActEdt(), "")

        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' The transaction only opens entities for read and is never committed. Disposing it at End
        ' Using ends it with no changes.
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            Dim promptResult As PromptSelectionResult = Nothing
            Dim selectionPrompt As New PromptSelectionOptions()
            selectionPrompt.MessageForAdding = vbLf & "DS> Objects to Evaluate: "

            promptResult = ActEdt().GetSelection(selectionPrompt)

            If promptResult.Status = PromptStatus.OK Then

                Dim minOpts As New PromptDoubleOptions(vbCrLf & "DS> Minimum Value:")
                ' Zero and negative values are refused, so any accepted minimum is positive.
                minOpts.AllowZero = False
                minOpts.AllowNegative = False
                minOpts.AllowNone = True
                minOpts.DefaultValue = 0.00000001

                Dim minRes As PromptDoubleResult = ActEdt().GetDouble(minOpts)

                ' Only an OK status continues. Any other status ends the command with the current
                ' selection unchanged.
                If minRes.Status = PromptStatus.OK Then

                    Dim maxOpts As New PromptDoubleOptions(vbCrLf & "DS> Maximum Value:")
                    maxOpts.AllowZero = False
                    maxOpts.AllowNegative = False
                    maxOpts.AllowNone = True
                    maxOpts.DefaultValue = Double.MaxValue

                    Dim maxRes As PromptDoubleResult = ActEdt().GetDouble(maxOpts)

                    If maxRes.Status = PromptStatus.OK Then

                        Dim oIdlist As New List(Of ObjectId)

                        For Each tEd As ObjectId In promptResult.Value.GetObjectIds

                            ' Entities are opened read-only and erased ones are not opened.
                            ' Anything that is not a Curve fails the TryCast below and is skipped.
                            Dim acEn As Entity = CType(acTrans.GetObject(tEd, OpenMode.ForRead, False), Entity)

                            Try
                                Using acCrv As Curve = TryCast(acEn, Curve)

                                    If Not acCrv Is Nothing Then

                                        ' Only closed curves are measured, because an open curve
                                        ' does not enclose an area.
                                        If acCrv.Closed Then
                                            Dim eArea As Double = acCrv.Area
                                            ' Both bounds are inclusive. With a minimum of 10 and
                                            ' a maximum of 20, areas of 10 and 20 are kept and
                                            ' 20.5 is not.
                                            If eArea >= minRes.Value AndAlso eArea <= maxRes.Value Then
                                                oIdlist.Add(tEd)
                                            End If
                                        End If

                                    End If
                                End Using
                            Catch ae As Autodesk.AutoCAD.Runtime.Exception
                                ' An AutoCAD runtime exception while reading one curve skips that
                                ' entity rather than ending the scan. Other exception types are
                                ' not caught here.
                                Continue For
                            End Try

                        Next

                        ' When nothing matched, the existing selection is left as it was and no
                        ' message is written.
                        If oIdlist.Count > 0 Then
                            ' The matches become the pickfirst set, so a following command such as
                            ' MOVE acts on them without a new pick.
                            ActEdt().SetImpliedSelection(oIdlist.ToArray())
                            ActEdt().WriteMessage(vbCr & "DS> Total of (" & oIdlist.Count & ") Objects Selected")
                        End If

                    End If

                End If

            End If
        End Using

    End Sub

End Module
