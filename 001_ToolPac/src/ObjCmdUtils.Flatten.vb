' Flattens a user selection of drawing entities onto one Z elevation by a chain of prompts on the
' active editor. The prompts are an entity selection restricted by DXF type names, an optional
' Yes/No check that drops entities whose Normal vector fails SupExtVector3d.IsNormal, and the
' target elevation. A read-only transaction runs the check. A second transaction then opens each
' remaining entity for write and dispatches on its runtime class name to replace point Z values,
' set an Elevation property, or move the whole entity. Cancelling any prompt ends the command
' before any entity is written. The Bricscad editor and windowing imports are compiled only when
' the BRX_APP symbol is defined.
#If BRX_APP Then
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Bricscad.EditorInput
Imports System.Windows.Forms
#End If
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Module ObjCmdUtils
    Public Sub Flatten()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim tvs As New List(Of TypedValue)
        ' The DXF start names limit which classes can reach the Select Case further down.
        ' DIMENSION admits every dimension subclass, POLYLINE admits 2D, 3D, polyface and polygon
        ' mesh polylines, INSERT admits block references and MInsertBlock, and 3DFACE, TOLERANCE,
        ' ACAD_TABLE, IMAGE, POINT, TEXT and MESH arrive as Face, FeatureControlFrame, Table,
        ' RasterImage, DBPoint, DBText and SubDMesh.
        tvs.Add(New TypedValue(DxfCode.Start,
                               "3DFACE,ARC,CIRCLE,DIMENSION,ELLIPSE,HATCH,IMAGE,INSERT,LEADER,LINE,LWPOLYLINE,MESH,MULTILEADER,MLINE,MTEXT,POINT,POLYLINE,REGION,SOLID,SPLINE,ACAD_TABLE,TEXT,TOLERANCE,TRACE"))
        Dim sf As New SelectionFilter(tvs.ToArray)
        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sf)
        If psr.Status <> PromptStatus.OK Then Exit Sub
        ' The ids are copied into a List so the UCS check below can remove entries before the
        ' flattening pass.
        Dim Sset As New List(Of ObjectId)(psr.Value.GetObjectIds) ' defining selection set in list

        Dim pko As New PromptKeywordOptions(ControlChars.CrLf & "DS> Evaluate for UCS Problems:")
        pko.Keywords.Add("Yes")
        pko.Keywords.Add("No")
        pko.Keywords.Default = "No"
        Dim pkr As PromptResult = SupExtEditor.ActEdt.GetKeywords(pko)
        ' Any status other than OK or Keyword, such as a cancel, ends the command with nothing
        ' changed.
        If (pkr.Status <> PromptStatus.OK And pkr.Status <> PromptStatus.Keyword) Then Exit Sub
        ' Only the exact string "Yes" runs the check; any other result skips it and keeps the
        ' whole selection.
        If pkr.StringResult = "Yes" Then
            Dim ofx As New List(Of ObjectId)
            ' The check transaction only reads entities, so committing it changes nothing in the
            ' drawing.
            Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                For Each acObjId As ObjectId In Sset
                    Dim acEnt As Entity = acObjId.GetObject(OpenMode.ForRead)

                    ' Reflection finds a public property named Normal on whatever class the entity
                    ' is. An entity whose class has no such property never reaches ofx and
                    ' therefore stays in the selection.
                    For Each pi As System.Reflection.PropertyInfo In acEnt.GetType.GetProperties()
                        If pi.Name = "Normal" Then
                            ' GetValue returns Object; when it yields Nothing, the zero vector is
                            ' passed to IsNormal instead.
                            Dim iv As Vector3d = If(pi.[GetValue](acEnt, Nothing), New Vector3d(0, 0, 0))
                            ' An entity is kept when IsNormal returns True; otherwise its id is
                            ' recorded for removal.
                            If SupExtVector3d.IsNormal(iv) = True Then Exit For
                            ofx.Add(acObjId)
                            Exit For
                        End If
                    Next
                Next
                acTrans.Commit()
            End Using
            ' Removal happens after the loop because Sset is the collection being enumerated
            ' inside the transaction.
            If ofx.Count > 0 Then
                For Each xId As ObjectId In ofx
                    Sset.Remove(xId)
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt(),
                                    "DS> Total of (" & ofx.Count & ") Objects Removed from SelectionSet !!!", True)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> All objects appear parallel to WCS", True)
            End If
        End If
        ' The selection can become empty here when the check removed every selected entity.
        If Sset.Count <= 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Objects Selected to Process !!!", True)
            Exit Sub
        End If
        Dim pdo As New PromptDoubleOptions(ControlChars.CrLf & "DS> Flatten to Elevation:")
        pdo.DefaultValue = 0.0
        Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pdo)
        ' A cancelled or invalid elevation entry ends the command before the write transaction
        ' opens.
        If (pdr.Status <> PromptStatus.OK) Then Exit Sub

        Using acTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each acObjId As ObjectId In Sset
                ' The last two arguments skip erased objects and force the open on entities that
                ' lie on locked layers, so locked-layer geometry is flattened too.
                Dim ent As Entity = acTrans.GetObject(acObjId, OpenMode.ForWrite, False, True)
                ' Dispatch compares the exact runtime class name, so a class not listed here
                ' passes through this loop unchanged while still being opened for write.
                Select Case ent.GetType.Name
                    Case = "Arc"
                        Dim arc As Arc = ent
                        arc.Center = New Point3d(arc.Center.X, arc.Center.Y, pdr.Value)
                    Case = "Circle"
                        Dim circ As Circle = ent
                        circ.Center = New Point3d(circ.Center.X, circ.Center.Y, pdr.Value)
                    Case = "Dimension", "RotatedDimension", "AlignedDimension", "ArcDimension", "DiametricDimension",
                           "LineAngularDimension2", "OrdinateDimension", "Point3AngularDimension", "RadialDimension",
                           "RadialDimensionLarge"
                        ' Within this branch the first matching TypeOf case wins. Each case
                        ' rewrites only the Z of that dimension type's defining points, and a
                        ' dimension class with no case here is left as it was.
                        Dim dim1 As Dimension = ent
                        Select Case True
                            Case TypeOf dim1 Is AlignedDimension
                                Dim [dim] As AlignedDimension = dim1
                                [dim].DimLinePoint = New Point3d([dim].DimLinePoint.X, [dim].DimLinePoint.Y,
                                                           pdr.Value)
                                [dim].XLine1Point = New Point3d([dim].XLine1Point.X, [dim].XLine1Point.Y,
                                                          pdr.Value)
                                [dim].XLine2Point = New Point3d([dim].XLine2Point.X, [dim].XLine2Point.Y,
                                                          pdr.Value)
                            Case TypeOf dim1 Is ArcDimension
                                Dim [dim] As ArcDimension = dim1
                                [dim].ArcPoint = New Point3d([dim].ArcPoint.X, [dim].ArcPoint.Y, pdr.Value)
                                [dim].CenterPoint = New Point3d([dim].CenterPoint.X, [dim].CenterPoint.Y,
                                                              pdr.Value)
                                [dim].Leader1Point = New Point3d([dim].Leader1Point.X, [dim].Leader1Point.Y,
                                                               pdr.Value)
                                [dim].Leader2Point = New Point3d([dim].Leader2Point.X, [dim].Leader2Point.Y,
                                                               pdr.Value)
                                [dim].XLine1Point = New Point3d([dim].XLine1Point.X, [dim].XLine1Point.Y,
                                                              pdr.Value)
                                [dim].XLine2Point = New Point3d([dim].XLine2Point.X, [dim].XLine2Point.Y,
                                                              pdr.Value)
                            Case TypeOf dim1 Is DiametricDimension
                                Dim [dim] As DiametricDimension = dim1
                                [dim].ChordPoint = New Point3d([dim].ChordPoint.X, [dim].ChordPoint.Y,
                                                             pdr.Value)
                                [dim].FarChordPoint = New Point3d([dim].FarChordPoint.X,
                                                                [dim].FarChordPoint.Y, pdr.Value)
                            Case TypeOf dim1 Is LineAngularDimension2
                                Dim [dim] As LineAngularDimension2 = dim1
                                [dim].ArcPoint = New Point3d([dim].ArcPoint.X, [dim].ArcPoint.Y, pdr.Value)
                                [dim].XLine1Start = New Point3d([dim].XLine1Start.X, [dim].XLine1Start.Y,
                                                              pdr.Value)
                                [dim].XLine1End = New Point3d([dim].XLine1End.X, [dim].XLine1End.Y,
                                                            pdr.Value)
                                [dim].XLine2Start = New Point3d([dim].XLine2Start.X, [dim].XLine2Start.Y,
                                                              pdr.Value)
                                [dim].XLine2End = New Point3d([dim].XLine2End.X, [dim].XLine2End.Y,
                                                            pdr.Value)
                            Case TypeOf dim1 Is OrdinateDimension
                                Dim [dim] As OrdinateDimension = dim1
                                [dim].DefiningPoint = New Point3d([dim].DefiningPoint.X, [dim].DefiningPoint.Y,
                                                                pdr.Value)
                                [dim].LeaderEndPoint = New Point3d([dim].LeaderEndPoint.X,
                                                                 [dim].LeaderEndPoint.Y, pdr.Value)
                                [dim].TextPosition = New Point3d([dim].TextPosition.X, [dim].TextPosition.Y,
                                                               pdr.Value)
                            Case TypeOf dim1 Is Point3AngularDimension
                                Dim [dim] As Point3AngularDimension = dim1
                                [dim].ArcPoint = New Point3d([dim].ArcPoint.X, [dim].ArcPoint.Y, pdr.Value)
                                [dim].CenterPoint = New Point3d([dim].CenterPoint.X, [dim].CenterPoint.Y,
                                                              pdr.Value)
                                [dim].XLine1Point = New Point3d([dim].XLine1Point.X, [dim].XLine1Point.Y,
                                                              pdr.Value)
                                [dim].XLine2Point = New Point3d([dim].XLine2Point.X, [dim].XLine2Point.Y,
                                                              pdr.Value)
                            Case TypeOf dim1 Is RadialDimension
                                Dim [dim] As RadialDimension = dim1
                                [dim].Center = New Point3d([dim].Center.X, [dim].Center.Y, pdr.Value)
                                [dim].ChordPoint = New Point3d([dim].ChordPoint.X, [dim].ChordPoint.Y,
                                                             pdr.Value)
                            Case TypeOf dim1 Is RadialDimensionLarge
                                Dim [dim] As RadialDimensionLarge = dim1
                                [dim].Center = New Point3d([dim].Center.X, [dim].Center.Y, pdr.Value)
                                [dim].ChordPoint = New Point3d([dim].ChordPoint.X, [dim].ChordPoint.Y,
                                                             pdr.Value)
                                [dim].JogPoint = New Point3d([dim].JogPoint.X, [dim].JogPoint.Y, pdr.Value)
                            Case TypeOf dim1 Is RotatedDimension
                                Dim [dim] As RotatedDimension = dim1
                                [dim].DimLinePoint = New Point3d([dim].DimLinePoint.X, [dim].DimLinePoint.Y,
                                                               pdr.Value)
                                [dim].XLine1Point = New Point3d([dim].XLine1Point.X, [dim].XLine1Point.Y,
                                                              pdr.Value)
                                [dim].XLine2Point = New Point3d([dim].XLine2Point.X, [dim].XLine2Point.Y,
                                                              pdr.Value)
                                ' Unlike the other dimension cases, a rotated dimension also has
                                ' its Elevation property set to the target value.
                                [dim].Elevation = pdr.Value
                        End Select
                    Case = "Ellipse"
                        Dim ell As Ellipse = ent
                        ell.Center = New Point3d(ell.Center.X, ell.Center.Y, pdr.Value)

                    Case = "Face"
                        Dim tvf As Face = ent
                        Dim vtx As Point3d
                        ' A 3D face always has four vertices, indices 0 to 3. Each vertex keeps
                        ' its X and Y and takes the target Z, so a tilted face becomes planar at
                        ' that elevation.
                        For i As Integer = 0 To 3
                            vtx = tvf.GetVertexAt(i)
                            tvf.SetVertexAt(i, New Point3d(vtx.X, vtx.Y, pdr.Value))
                        Next

                    Case = "Hatch"
                        Dim hat As Hatch = ent
                        ' Setting Elevation moves the hatch plane as a whole without touching its
                        ' boundary loops.
                        hat.Elevation = pdr.Value

                    Case = "RasterImage"
                        Dim img As RasterImage = ent
                        ' RasterImage, BlockReference, Leader, MLeader, Mline and Region all use
                        ' this rigid move. The displacement runs from the extents centre to the
                        ' same XY at the target Z. For example, with centre (10,20,5) and
                        ' elevation 0, the entity moves by (0,0,-5), so only the centre reaches
                        ' the elevation and parts above or below it keep their offsets.
                        Dim midImg As Point3d = SupExtExtents3d.Center(img.GeometricExtents)
                        Dim toNew As New Point3d(midImg.X, midImg.Y, pdr.Value)
                        img.TransformBy(Matrix3d.Displacement(midImg.GetVectorTo(toNew)))

                    Case = "BlockReference"
                        Dim brf As BlockReference = ent
                        Dim midBlock As Point3d = SupExtExtents3d.Center(brf.GeometricExtents)
                        Dim toNew As New Point3d(midBlock.X, midBlock.Y, pdr.Value)
                        brf.TransformBy(Matrix3d.Displacement(midBlock.GetVectorTo(toNew)))

                    Case = "Leader"
                        Dim ldr As Leader = ent
                        Dim leadMid As Point3d = SupExtExtents3d.Center(ldr.GeometricExtents)
                        Dim toNew As New Point3d(leadMid.X, leadMid.Y, pdr.Value)
                        ldr.TransformBy(Matrix3d.Displacement(leadMid.GetVectorTo(toNew)))

                    ' Both ends keep X and Y. For example, start (3,4,7) and end (5,1,-2)
                    ' flattened to elevation 10 become (3,4,10) and (5,1,10).
                    Case = "Line"
                        Dim lne As Line = ent
                        lne.StartPoint = New Point3d(lne.StartPoint.X, lne.StartPoint.Y, pdr.Value)
                        lne.EndPoint = New Point3d(lne.EndPoint.X, lne.EndPoint.Y, pdr.Value)

                    Case = "MInsertBlock"
                        Dim min As MInsertBlock = ent
                        ' Only the insertion position of the multiple insert changes; rows,
                        ' columns and spacing are untouched.
                        min.Position = New Point3d(min.Position.X, min.Position.Y, pdr.Value)

                    Case = "MLeader"
                        Dim mlr As MLeader = ent
                        Dim mldrMid As Point3d = SupExtExtents3d.Center(mlr.GeometricExtents)
                        Dim toNew As New Point3d(mldrMid.X, mldrMid.Y, pdr.Value)
                        mlr.TransformBy(Matrix3d.Displacement(mldrMid.GetVectorTo(toNew)))

                    Case = "Mline"
                        Dim mln As Mline = ent
                        Dim midMlne As Point3d = SupExtExtents3d.Center(mln.GeometricExtents)
                        Dim toNew As New Point3d(midMlne.X, midMlne.Y, pdr.Value)
                        mln.TransformBy(Matrix3d.Displacement(midMlne.GetVectorTo(toNew)))

                    Case = "MText"
                        Dim mtx As MText = ent
                        mtx.Location = New Point3d(mtx.Location.X, mtx.Location.Y, pdr.Value)

                    Case = "DBPoint"
                        Dim pnt As DBPoint = ent
                        pnt.Position = New Point3d(pnt.Position.X, pnt.Position.Y, pdr.Value)

                    ' Enumerating a polyface mesh yields the ObjectIds of its sub-objects, which
                    ' are opened through the same transaction as the mesh.
                    Case = "PolyFaceMesh"
                        Dim pfm As PolyFaceMesh = ent
                        For Each mlnId As ObjectId In pfm
                            ' Each id is opened for read and opened again for write only when it is
                            ' a vertex, so face records in the mesh are never opened for write.
                            Dim pfmv As DBObject = acTrans.GetObject(mlnId, OpenMode.ForRead)
                            If TypeOf (pfmv) Is PolyFaceMeshVertex Then
                                Dim pfmVx As PolyFaceMeshVertex = CType(acTrans.GetObject(mlnId, OpenMode.ForWrite, False, True), PolyFaceMeshVertex)
                                pfmVx.Position = New Point3d(pfmVx.Position.X, pfmVx.Position.Y, pdr.Value)
                            End If
                        Next

                    ' This is the lightweight polyline from LWPOLYLINE. All its vertices share one
                    ' Elevation value, so setting it flattens the whole polyline.
                    Case = "Polyline"
                        Dim plx As Polyline = ent
                        plx.Elevation = pdr.Value

                    Case = "Polyline2d"
                        Dim plb As Polyline2d = ent
                        plb.Elevation = pdr.Value

                    Case = "Polyline3d"
                        Dim p3 As Polyline3d = ent
                        ' Each 3D polyline vertex is its own database object and is opened for
                        ' write individually. Changing only the parent entity would not move its
                        ' vertices.
                        For Each plnId As ObjectId In p3
                            Dim plv As PolylineVertex3d = acTrans.GetObject(plnId, OpenMode.ForWrite, False, True)
                            plv.Position = New Point3d(plv.Position.X, plv.Position.Y, pdr.Value)
                        Next

                    Case = "PolygonMesh"
                        Dim pgm As PolygonMesh = ent
                        For Each mshId As ObjectId In pgm
                            ' Every sub-object of the polygon mesh is opened for write, but only
                            ' PolygonMeshVertex objects have their position changed.
                            Dim pmv As Entity = acTrans.GetObject(mshId, OpenMode.ForWrite, False, True)
                            If TypeOf (pmv) Is PolygonMeshVertex Then
                                Dim pmVx As PolygonMeshVertex = CType(pmv, PolygonMeshVertex)
                                pmVx.Position = New Point3d(pmVx.Position.X, pmVx.Position.Y, pdr.Value)
                            End If
                        Next

                    Case = "Region"
                        Dim reg As Region = ent
                        Dim midReg As Point3d = SupExtExtents3d.Center(reg.GeometricExtents)
                        Dim toNew As New Point3d(midReg.X, midReg.Y, pdr.Value)
                        reg.TransformBy(Matrix3d.Displacement(midReg.GetVectorTo(toNew)))

                    Case = "Solid"
                        Dim sld As Solid = ent
                        Dim vtx As Point3d
                        ' A 2D solid always has four corner points, indices 0 to 3, rewritten the
                        ' same way as the face corners above.
                        For i As Integer = 0 To 3
                            vtx = sld.GetPointAt(i)
                            sld.SetPointAt(i, New Point3d(vtx.X, vtx.Y, pdr.Value))
                        Next

                    Case = "Spline"
                        Dim spLn As Spline = ent
                        Dim vtx As Point3d
                        ' Fit points are rewritten first and control points second. For a spline
                        ' without fit data, NumFitPoints is 0 and the loop runs from 0 to -1, so
                        ' it does no iterations.
                        For i As Integer = 0 To spLn.NumFitPoints - 1
                            vtx = spLn.GetFitPointAt(i)
                            spLn.SetFitPointAt(i, New Point3d(vtx.X, vtx.Y, pdr.Value))
                        Next
                        For i As Integer = 0 To spLn.NumControlPoints - 1
                            vtx = spLn.GetControlPointAt(i)
                            spLn.SetControlPointAt(i, New Point3d(vtx.X, vtx.Y, pdr.Value))
                        Next

                    Case = "SubDMesh"
                        Dim sdm As SubDMesh = ent
                        ' Mesh flattening is delegated to SupExtMesh.Flatten with the same target
                        ' elevation.
                        SupExtMesh.Flatten(sdm, pdr.Value)

                    Case = "Table"
                        Dim tbl As Table = ent
                        tbl.Position = New Point3d(tbl.Position.X, tbl.Position.Y, pdr.Value)

                    Case = "FeatureControlFrame"
                        Dim ftr As FeatureControlFrame = ent
                        ftr.Location = New Point3d(ftr.Location.X, ftr.Location.Y, pdr.Value)

                    Case = "Trace"
                        Dim trc As Trace = ent
                        Dim vtx As Point3d
                        ' A trace has four corner points, indices 0 to 3, handled exactly like the
                        ' solid case.
                        For i As Integer = 0 To 3
                            vtx = trc.GetPointAt(i)
                            trc.SetPointAt(i, New Point3d(vtx.X, vtx.Y, pdr.Value))
                        Next

                    Case = "DBText"
                        Dim txt As DBText = ent
                        txt.Position = New Point3d(txt.Position.X, txt.Position.Y, pdr.Value)
                        ' Justified text is placed by its alignment point, which is flattened too.
                        If txt.HorizontalMode <> TextHorizontalMode.TextLeft OrElse txt.VerticalMode <> TextVerticalMode.TextBase Then
                            ' Text with left horizontal mode and baseline vertical mode keeps its
                            ' alignment point unchanged, since only Position places such text.
                            txt.AlignmentPoint = New Point3d(txt.AlignmentPoint.X, txt.AlignmentPoint.Y, pdr.Value)
                        End If

                End Select
            Next
            ' All entity edits become permanent together at this commit. An exception earlier in
            ' the loop leaves the transaction uncommitted, so none of the changes are kept.
            acTrans.Commit()

        End Using
    End Sub
End Module
