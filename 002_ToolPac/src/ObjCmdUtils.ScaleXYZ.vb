' Implements a command that scales selected drawing entities by separate X, Y and Z factors about
' one base point. It first collects a filtered selection, a base point and three factors, with
' each factor's default read from and saved back to the registry. Inside a single transaction,
' each entity is dispatched on its runtime class name. Point-defined types have each defining
' point moved through ScaleBy with the base point and the factors. Other types have a reference
' point moved that way and are then scaled uniformly by Average2d about the moved point, so their
' shape keeps its proportions.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Module ObjCmdUtils

    Public Sub ScaleXYZ()

        SetCommandHelp(ActEdt, "")

        Dim tvs As New List(Of TypedValue)
        ' The filter names DXF entity types, so only these kinds can be selected. Anything else in
        ' the drawing is never offered to the loop below.
        tvs.Add(New TypedValue(DxfCode.Start, "3DFACE,ARC,CIRCLE,DIMENSION,ELLIPSE,HATCH,IMAGE,INSERT,LEADER,LINE,LWPOLYLINE,MULTILEADER,MLINE,MTEXT,POINT,POLYLINE,REGION,SOLID,SPLINE,ACAD_TABLE,TEXT,TOLERANCE,TRACE"))

        Dim pfo As New Global.IntelliCAD.EditorInput.SelectionFilter(tvs.ToArray)
        Dim ppr As Global.IntelliCAD.EditorInput.PromptSelectionResult = ActEdt.GetSelection(pfo)

        If ppr.Status <> Global.IntelliCAD.EditorInput.PromptStatus.OK Then Exit Sub

        ' The prompt offers the origin as a default. AllowNone lets Enter return status None,
        ' which is accepted below, and prs.Value is then used as returned.
        Dim prp As New Global.IntelliCAD.EditorInput.PromptPointOptions(vbCrLf & "DS> Base Point <0.0,0.0,0.0>:")
        prp.AllowNone = True

        Dim prs As Global.IntelliCAD.EditorInput.PromptPointResult = ActEdt.GetPoint(prp)

        If prs.Status <> Global.IntelliCAD.EditorInput.PromptStatus.OK AndAlso
            prs.Status <> Global.IntelliCAD.EditorInput.PromptStatus.None Then Exit Sub

        Dim pdp As New Global.IntelliCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> X-Scale Factor:")
        ' The default comes from the registry and falls back to 1.0 when no value is stored.
        ' UseDefaultValue makes Enter accept it, so the last applied factors are offered again.
        pdp.DefaultValue = CDbl(RegGetValue("ToolPac", "ObjSclXyz", "HorDef", 1.0))
        pdp.UseDefaultValue = True

        Dim pdr As Global.IntelliCAD.EditorInput.PromptDoubleResult = ActEdt.GetDouble(pdp)

        If pdr.Status <> Global.IntelliCAD.EditorInput.PromptStatus.OK Then Exit Sub

        Dim pdpY As New Global.IntelliCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Y-Scale Factor:")
        pdpY.DefaultValue = CDbl(RegGetValue("ToolPac", "ObjSclXyz", "VerDef", 1.0))
        pdpY.UseDefaultValue = True

        Dim pdrY As Global.IntelliCAD.EditorInput.PromptDoubleResult = ActEdt.GetDouble(pdpY)

        If pdrY.Status <> Global.IntelliCAD.EditorInput.PromptStatus.OK Then Exit Sub

        Dim pdpZ As New Global.IntelliCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Z-Scale Factor:")
        pdpZ.DefaultValue = CDbl(RegGetValue("ToolPac", "ObjSclXyz", "ElvDef", 1.0))
        pdpZ.UseDefaultValue = True

        Dim pdrZ As Global.IntelliCAD.EditorInput.PromptDoubleResult = ActEdt.GetDouble(pdpZ)

        If pdrZ.Status <> Global.IntelliCAD.EditorInput.PromptStatus.OK Then Exit Sub

        ' This check runs before the equal-factor check so that 1,1,1 gets its own message.
        ' Factors 3,3,3 pass here and are stopped by the next check.
        If pdr.Value = 1.0 And pdrY.Value = 1.0 And pdrZ.Value = 1.0 Then
            EchoString(ActEdt, "DS> All scale factors at 1.0, nothing to do!", True)
            Exit Sub
        End If

        If pdr.Value = pdrY.Value AndAlso pdrY.Value = pdrZ.Value Then
            EchoString(ActEdt, "DS> All scale factors are equal, use SCALE command!", True)
            Exit Sub
        End If

        ' Saving only happens after both early exits, so the stored defaults change only when a
        ' non-uniform scale is really applied.
        RegPutValue("ToolPac", "ObjSclXyz", "HorDef", pdr.Value)
        RegPutValue("ToolPac", "ObjSclXyz", "VerDef", pdrY.Value)
        RegPutValue("ToolPac", "ObjSclXyz", "ElvDef", pdrZ.Value)

        Dim bas3d As New Scale3d(pdr.Value, pdrY.Value, pdrZ.Value)

        ' Every change is made in this one transaction. If any entity throws, Commit is never
        ' reached and disposing the transaction discards all edits, including those already made
        ' to earlier entities.
        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

            For Each obd As ObjectId In ppr.Value.GetObjectIds

                ' The last two arguments skip erased objects and force entities on locked layers
                ' open for write, so locked-layer objects are scaled too.
                Dim ent As Entity = tr.GetObject(obd, OpenMode.ForWrite, False, True)

                ' Matching is on the exact runtime class name, not on inheritance. Any class whose
                ' name is not listed, including classes derived from a listed one, goes to Case
                ' Else.
                Select Case ent.GetType.Name

                    Case "Arc"
                        Dim trr As Arc = ent
                        ' Only the center follows the per-axis factors. The radius takes the
                        ' averaged factor, so the result is still a circular arc rather than an
                        ' elliptical one.
                        trr.Center = trr.Center.ScaleBy(prs.Value, bas3d)
                        trr.Radius *= bas3d.Average2d

                    Case "Circle"
                        Dim trr As Circle = ent
                        trr.Center = trr.Center.ScaleBy(prs.Value, bas3d)
                        trr.Radius *= bas3d.Average2d

                    Case "Dimension"
                        Dim trr As Dimension = ent
                        ' The extents center stands in for the entity's position. The entity is
                        ' moved to that point's scaled location and then scaled uniformly about
                        ' it. This order keeps the center fixed at pts2 during the second
                        ' transform.
                        Dim pts1 As Point3d = trr.GeometricExtents.Center
                        Dim pts2 As Point3d = pts1.ScaleBy(prs.Value, bas3d)
                        trr.TransformBy(Matrix3d.Displacement(pts1.GetVectorTo(pts2)))
                        trr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, pts2))

                    Case "Ellipse"
                        Dim trr As Ellipse = ent
                        trr.Center = trr.Center.ScaleBy(prs.Value, bas3d)
                        ' The scaling uses the already moved center, so this line must follow the
                        ' assignment above it.
                        trr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, trr.Center))

                    Case "Face"
                        Dim trr As Face = ent
                        ' A face always has four vertex slots, indexed 0 to 3, so all of them are
                        ' moved.
                        For ipp As Integer = 0 To 3
                            trr.SetVertexAt(ipp, trr.GetVertexAt(ipp).ScaleBy(prs.Value, bas3d))
                        Next

                    Case "Hatch"
                        Dim trr As Hatch = ent
                        Dim pts1 As Point3d = trr.GeometricExtents.Center
                        Dim pts2 As Point3d = pts1.ScaleBy(prs.Value, bas3d)
                        trr.TransformBy(Matrix3d.Displacement(pts1.GetVectorTo(pts2)))
                        trr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, pts2))

                    Case "RasterImage"
                        Dim trr As Teigha.DatabaseServices.RasterImage = ent
                        Dim pts1 As Point3d = trr.GeometricExtents.Center
                        Dim pts2 As Point3d = pts1.ScaleBy(prs.Value, bas3d)
                        trr.TransformBy(Matrix3d.Displacement(pts1.GetVectorTo(pts2)))
                        trr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, pts2))

                    Case "BlockReference"
                        Dim brr As BlockReference = ent
                        ' The insertion point is used as the reference point here, not the extents
                        ' center, so the insertion point lands exactly on its scaled location.
                        Dim pts1 As Point3d = brr.Position
                        Dim pts2 As Point3d = pts1.ScaleBy(prs.Value, bas3d)
                        brr.TransformBy(Matrix3d.Displacement(pts1.GetVectorTo(pts2)))
                        brr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, pts2))

                    Case "Line"
                        Dim trr As Line = ent
                        trr.StartPoint = trr.StartPoint.ScaleBy(prs.Value, bas3d)
                        trr.EndPoint = trr.EndPoint.ScaleBy(prs.Value, bas3d)

                    Case "MInsertBlock"
                        Dim brr As MInsertBlock = ent
                        brr.Position = brr.Position.ScaleBy(prs.Value, bas3d)
                        ' The block's own scale factors are combined with the per-axis factors,
                        ' while the array spacing only takes the averaged factor.
                        brr.ScaleFactors *= bas3d
                        brr.ColumnSpacing *= bas3d.Average2d
                        brr.RowSpacing *= bas3d.Average2d

                    Case "MLeader"
                        Dim trr As MLeader = ent
                        Dim pts1 As Point3d = trr.GeometricExtents.Center
                        Dim pts2 As Point3d = pts1.ScaleBy(prs.Value, bas3d)
                        trr.TransformBy(Matrix3d.Displacement(pts1.GetVectorTo(pts2)))
                        trr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, pts2))

                    Case "Mline"
                        Dim trr As Mline = ent
                        ' Each vertex is moved individually, which stretches the path
                        ' non-uniformly. The line's scale then takes the averaged factor.
                        For ipp As Integer = 0 To trr.NumberOfVertices - 1
                            Dim pt1 As Point3d = trr.VertexAt(ipp).ScaleBy(prs.Value, bas3d)
                            trr.MoveVertexAt(ipp, pt1)
                        Next
                        trr.Scale *= bas3d.Average2d

                    Case "MText"
                        Dim trr As MText = ent
                        trr.Location = trr.Location.ScaleBy(prs.Value, bas3d)
                        ' Height and wrap width both use the averaged factor. A width of zero
                        ' stays zero.
                        trr.TextHeight *= bas3d.Average2d
                        trr.Width *= bas3d.Average2d

                    Case "DBPoint"
                        Dim trr As DBPoint = ent
                        trr.Position = trr.Position.ScaleBy(prs.Value, bas3d)

                    Case "Polyline"
                        Dim trr As Polyline = ent
                        ' Vertices are read as 3D points but written back as 2D. The Z coordinate
                        ' is dropped here and handled through Elevation below. Bulge values are
                        ' left unchanged.
                        For ipp As Integer = 0 To trr.NumberOfVertices - 1
                            Dim pt1 As Point3d = trr.GetPoint3dAt(ipp).ScaleBy(prs.Value, bas3d)
                            trr.SetPointAt(ipp, pt1.To2D)
                        Next
                        ' The elevation is scaled by the Z factor about the base point Z. Example:
                        ' elevation 10 with base Z 0 and Z factor 2 becomes 20.
                        trr.Elevation = prs.Value.Z + (trr.Elevation - prs.Value.Z) * pdrZ.Value

                    Case "Polyline2d"
                        Dim trr As Polyline2d = ent
                        Dim obi As ObjectId
                        ' Vertices are separate objects in the same transaction and must each be
                        ' opened for write before their position can be set.
                        For Each obi In trr
                            Dim ver2 As Vertex2d = tr.GetObject(obi, OpenMode.ForWrite)
                            ver2.Position = ver2.Position.ScaleBy(prs.Value, bas3d)
                        Next
                        trr.Elevation = prs.Value.Z + (trr.Elevation - prs.Value.Z) * pdrZ.Value

                    Case "Polyline3d"
                        Dim trr As Polyline3d = ent
                        Dim obi As ObjectId
                        For Each obi In trr
                            ' Each 3D vertex carries its own Z, so no elevation step is needed
                            ' after this loop.
                            Dim ver3 As PolylineVertex3d = tr.GetObject(obi, OpenMode.ForWrite)
                            ver3.Position = ver3.Position.ScaleBy(prs.Value, bas3d)
                        Next

                    Case "PolygonMesh"
                        Dim pl As PolygonMesh = ent
                        Dim vt As ObjectId
                        Dim ver As Entity
                        For Each vt In pl
                            ver = tr.GetObject(vt, OpenMode.ForWrite)
                            ' Only PolygonMeshVertex objects are moved. Anything else the
                            ' enumeration yields is opened for write but left unchanged.
                            If TypeOf ver Is PolygonMeshVertex Then
                                Dim pp3 As PolygonMeshVertex = ver
                                pp3.Position = pp3.Position.ScaleBy(prs.Value, bas3d)
                            End If
                        Next

                    Case "Region"
                        Dim trr As Region = ent
                        Dim pts1 As Point3d = trr.GeometricExtents.Center
                        Dim pts2 As Point3d = pts1.ScaleBy(prs.Value, bas3d)
                        trr.TransformBy(Matrix3d.Displacement(pts1.GetVectorTo(pts2)))
                        trr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, pts2))

                    Case "Solid"
                        Dim trr As Solid = ent
                        ' Solid and trace both have exactly four corner points, indexes 0 to 3.
                        For ipp As Integer = 0 To 3
                            trr.SetPointAt(ipp, trr.GetPointAt(ipp).ScaleBy(prs.Value, bas3d))
                        Next

                    Case "Spline"
                        Dim trr As Spline = ent
                        ' Only one point set is edited: fit points when the spline has fit data,
                        ' otherwise control points.
                        If trr.HasFitData Then
                            For ipp As Integer = 0 To trr.NumFitPoints - 1
                                Dim pt1 As Point3d = trr.GetFitPointAt(ipp).ScaleBy(prs.Value, bas3d)
                                trr.SetFitPointAt(ipp, pt1)
                            Next
                        Else
                            For ipp As Integer = 0 To trr.NumControlPoints - 1
                                Dim pt1 As Point3d = trr.GetControlPointAt(ipp).ScaleBy(prs.Value, bas3d)
                                trr.SetControlPointAt(ipp, pt1)
                            Next
                        End If

                    Case "Table"
                        Dim trr As Table = ent
                        ' As with block references, the table's position is used as the reference
                        ' point instead of its extents center.
                        Dim pts1 As Point3d = trr.Position
                        Dim pts2 As Point3d = pts1.ScaleBy(prs.Value, bas3d)
                        trr.TransformBy(Matrix3d.Displacement(pts1.GetVectorTo(pts2)))
                        trr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, pts2))

                    Case "Trace"
                        Dim trr As Trace = ent
                        For ipp As Integer = 0 To 3
                            trr.SetPointAt(ipp, trr.GetPointAt(ipp).ScaleBy(prs.Value, bas3d))
                        Next

                    Case "DBText"
                        Dim trr As DBText = ent
                        trr.Position = trr.Position.ScaleBy(prs.Value, bas3d)
                        ' The alignment point matters only when either justification mode is
                        ' non-zero. With both at zero, Position alone places the text.
                        If Not trr.HorizontalMode = 0 OrElse Not trr.VerticalMode = 0 Then
                            trr.AlignmentPoint = trr.AlignmentPoint.ScaleBy(prs.Value, bas3d)
                        End If
                        ' The height takes the averaged factor. The width factor and rotation are
                        ' not changed.
                        trr.Height *= bas3d.Average2d

                    Case Else
                        Dim trr As Entity = ent
                        ' Types without their own case, such as images and dimension subclasses,
                        ' are handled like the extents-based cases above. They are moved, then
                        ' uniformly scaled about their moved extents center.
                        Dim pts1 As Point3d = trr.GeometricExtents.Center
                        Dim pts2 As Point3d = pts1.ScaleBy(prs.Value, bas3d)
                        trr.TransformBy(Matrix3d.Displacement(pts1.GetVectorTo(pts2)))
                        trr.TransformBy(Matrix3d.Scaling(bas3d.Average2d, pts2))

                End Select

            Next

            tr.Commit()

        End Using

    End Sub

End Module
