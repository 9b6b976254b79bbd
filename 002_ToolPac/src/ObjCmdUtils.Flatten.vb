' Implements an editor command that moves selected drawing entities onto one elevation. The
' command prompts for a selection restricted by entity type, then optionally drops entities whose
' Normal property fails SupExtVector3d.IsNormal, then asks for a target Z. One write transaction
' then rewrites each entity according to its runtime class name. Some cases set a point's Z, some
' set an Elevation property, and some move the whole entity so that the center of its extents
' lands at the target Z. Cancelling any prompt ends the command before the write transaction
' opens, so nothing is changed.
Imports System.Collections.Generic
Imports Teigha.Core
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsInterface
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput

Imports ToolPac.ObjCmdUtils


Partial Public Module ObjCmdUtils

    ''' <summary>
    ''' The steps run in a fixed order: selection, optional screening in a read-only transaction,
    ''' elevation prompt, then a single write transaction that commits every edit together.
    ''' </summary>
    Public Sub Flatten()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim lstSsfilter = New List(Of TypedValue)
        ' DxfCode.Start filters on DXF entity names, and the comma list accepts any of them. These
        ' names differ from the class names matched further down. For example, INSERT arrives as
        ' BlockReference, TEXT as DBText, 3DFACE as Face, TOLERANCE as FeatureControlFrame,
        ' ACAD_TABLE as Table, IMAGE as RasterImage and LWPOLYLINE as Polyline.
        lstSsfilter.Add(New TypedValue(CInt(DxfCode.Start), "3DFACE,ARC,CIRCLE,DIMENSION,ELLIPSE,HATCH,IMAGE,INSERT,LEADER,LINE,LWPOLYLINE,MESH,MULTILEADER,MLINE,MTEXT,POINT,POLYLINE,REGION,SOLID,SPLINE,ACAD_TABLE,TEXT,TOLERANCE,TRACE"))
        Dim ssfilter = New SelectionFilter(lstSsfilter.ToArray())

        ' Any status other than OK, such as a cancelled or empty selection, ends the command
        ' before anything is opened.
        Dim SS1Ps As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(ssfilter)
        If SS1Ps.Status <> PromptStatus.OK Then Exit Sub

        ' The ids are copied into a List so that screened entities can be removed from it before
        ' the write pass.
        Dim lstFlatIds = New List(Of ObjectId)(SS1Ps.Value.GetObjectIds)
        Dim objFlatProps As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Evaluate for UCS Problems:")
        objFlatProps.Keywords.Add("Yes")
        objFlatProps.Keywords.Add("No")
        ' With "No" as the default, pressing Enter skips the screening.
        objFlatProps.Keywords.Default = "No"

        Dim strFlatProps As PromptResult = SupExtEditor.ActEdt.GetKeywords(objFlatProps)
        ' Both OK and Keyword are accepted as a valid answer. A cancelled prompt skips the rest of
        ' the command silently, including the "No Objects" message further down.
        If strFlatProps.Status = PromptStatus.OK Or strFlatProps.Status = PromptStatus.Keyword Then

            ' The comparison is exact, so only the keyword text "Yes" turns screening on.
            If strFlatProps.StringResult = "Yes" Then

                ' This list collects the ids that fail the normal test. They are removed only
                ' after the loop, so the list being iterated is never changed mid-loop.
                Dim lstNormIds = New List(Of ObjectId)
                Using objTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    For Each entID As ObjectId In lstFlatIds

                        ' The entity is opened through the transaction just started, read-only,
                        ' because this pass only inspects it.
                        Dim ent As Entity = entID.GetObject(OpenMode.ForRead)
                        ' Reflection is used because Normal is not a member of the Entity base
                        ' type. Any class that exposes a property named Normal is tested, and
                        ' entities without one are always kept.
                        Dim infos() = ent.GetType.GetProperties()
                        For Each infoX As System.Reflection.PropertyInfo In infos
                            If infoX.Name = "Normal" Then
                                ' The property value is cast to Vector3d and passed to
                                ' SupExtVector3d.IsNormal. A False result marks the entity for
                                ' removal.
                                If SupExtVector3d.IsNormal(CType(infoX.GetValue(ent, Nothing), Vector3d)) = False Then
                                    lstNormIds.Add(entID)
                                End If
                                ' The loop stops at the first property named Normal, so each
                                ' entity is tested at most once.
                                Exit For
                            End If
                        Next

                    Next

                    ' Nothing was modified, so committing only closes the read pass.
                    objTrans.Commit()

                End Using

                If lstNormIds.Count > 0 Then
                    For Each cntID As ObjectId In lstNormIds
                        ' Remove deletes the first matching id. The selection yields each id once,
                        ' so one call per id is enough.
                        lstFlatIds.Remove(cntID)
                    Next
                    ' The echoed count is the number of entities excluded from flattening, not the
                    ' number flattened.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & lstNormIds.Count & ") Objects Removed from SelectionSet !!!", True)
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> All objects appear parallel to WCS", True)
                End If

            End If

            ' The selection had at least one entity, so the list can be empty here only when
            ' screening removed every entity.
            If lstFlatIds.Count > 0 Then

                Dim DblOptFlatElev As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Flatten to Elevation:")
                ' A default of 0 means pressing Enter flattens to Z = 0. Cancelling at this prompt
                ' exits before any entity is opened for write.
                DblOptFlatElev.DefaultValue = 0
                Dim DblResFlatElev As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(DblOptFlatElev)
                If DblResFlatElev.Status <> PromptStatus.OK Then Exit Sub

                ' All edits share this transaction. If an exception is thrown before Commit,
                ' disposing it aborts the transaction, and none of the changes persist.
                Using objTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                    For Each entID As ObjectId In lstFlatIds
                        ' The final True is forceOpenOnLockedLayer, so entities on locked layers
                        ' are opened for write and flattened as well. Erased objects are not
                        ' opened.
                        Dim objEnt As Entity = objTrans.GetObject(entID, OpenMode.ForWrite, False, True)
                        ' Matching uses the exact runtime class name. A type reaching here under a
                        ' name not listed falls to Case Else and is left unchanged.
                        Select Case objEnt.GetType.Name

                            Case "Arc"
                                Dim objArc As Arc = CType(objEnt, Arc)
                                ' Only the center's Z changes. For example, center (10,5,3) with
                                ' elevation 0 becomes (10,5,0). Radius, angles and normal are
                                ' kept.
                                objArc.Center = New Point3d(objArc.Center.X, objArc.Center.Y, DblResFlatElev.Value)
                            Case "Circle"
                                Dim objCirc As Circle = CType(objEnt, Circle)
                                objCirc.Center = New Point3d(objCirc.Center.X, objCirc.Center.Y, DblResFlatElev.Value)
                            ' Every dimension class name enters this one case, and the TypeOf
                            ' chain below picks the branch. The first matching test wins, and a
                            ' name matched by no branch is left unchanged.
                            Case "Dimension", "RotatedDimension", "AlignedDimension", "ArcDimension", "DiametricDimension", "LineAngularDimension2", "OrdinateDimension", "Point3AngularDimension", "RadialDimension", "RadialDimensionLarge"
                                Dim objDim As Dimension = CType(objEnt, Dimension)
                                If TypeOf objDim Is AlignedDimension Then
                                    Dim Ali As AlignedDimension = objDim
                                    ' An aligned dimension is defined by its dimension-line point
                                    ' and two extension-line origins, so all three get the new Z.
                                    Ali.DimLinePoint = New Point3d(Ali.DimLinePoint.X, Ali.DimLinePoint.Y, DblResFlatElev.Value)
                                    Ali.XLine1Point = New Point3d(Ali.XLine1Point.X, Ali.XLine1Point.Y, DblResFlatElev.Value)
                                    Ali.XLine2Point = New Point3d(Ali.XLine2Point.X, Ali.XLine2Point.Y, DblResFlatElev.Value)
                                ElseIf TypeOf objDim Is ArcDimension Then
                                    Dim Arc As ArcDimension = objDim
                                    ' An arc dimension carries six defining points, and each keeps
                                    ' its X and Y with the target Z.
                                    Arc.ArcPoint = New Point3d(Arc.ArcPoint.X, Arc.ArcPoint.Y, DblResFlatElev.Value)
                                    Arc.CenterPoint = New Point3d(Arc.CenterPoint.X, Arc.CenterPoint.Y, DblResFlatElev.Value)
                                    Arc.Leader1Point = New Point3d(Arc.Leader1Point.X, Arc.Leader1Point.Y, DblResFlatElev.Value)
                                    Arc.Leader2Point = New Point3d(Arc.Leader2Point.X, Arc.Leader2Point.Y, DblResFlatElev.Value)
                                    Arc.XLine1Point = New Point3d(Arc.XLine1Point.X, Arc.XLine1Point.Y, DblResFlatElev.Value)
                                    Arc.XLine2Point = New Point3d(Arc.XLine2Point.X, Arc.XLine2Point.Y, DblResFlatElev.Value)
                                ElseIf TypeOf objDim Is DiametricDimension Then
                                    Dim Diam As DiametricDimension = objDim
                                    Diam.ChordPoint = New Point3d(Diam.ChordPoint.X, Diam.ChordPoint.Y, DblResFlatElev.Value)
                                    Diam.FarChordPoint = New Point3d(Diam.FarChordPoint.X, Diam.FarChordPoint.Y, DblResFlatElev.Value)
                                ElseIf TypeOf objDim Is LineAngularDimension2 Then
                                    Dim ANG As LineAngularDimension2 = objDim
                                    ANG.ArcPoint = New Point3d(ANG.ArcPoint.X, ANG.ArcPoint.Y, DblResFlatElev.Value)
                                    ' A two-line angular dimension is defined by the arc point
                                    ' plus the start and end of both lines, five points in all.
                                    ANG.XLine1Start = New Point3d(ANG.XLine1Start.X, ANG.XLine1Start.Y, DblResFlatElev.Value)
                                    ANG.XLine1End = New Point3d(ANG.XLine1End.X, ANG.XLine1End.Y, DblResFlatElev.Value)
                                    ANG.XLine2Start = New Point3d(ANG.XLine2Start.X, ANG.XLine2Start.Y, DblResFlatElev.Value)
                                    ANG.XLine2End = New Point3d(ANG.XLine2End.X, ANG.XLine2End.Y, DblResFlatElev.Value)
                                ElseIf TypeOf objDim Is OrdinateDimension Then
                                    Dim Ordn As OrdinateDimension = objDim
                                    ' For ordinate dimensions the text position is moved along
                                    ' with the defining and leader-end points, so the label stays
                                    ' on the same plane.
                                    Ordn.DefiningPoint = New Point3d(Ordn.DefiningPoint.X, Ordn.DefiningPoint.Y, DblResFlatElev.Value)
                                    Ordn.LeaderEndPoint = New Point3d(Ordn.LeaderEndPoint.X, Ordn.LeaderEndPoint.Y, DblResFlatElev.Value)
                                    Ordn.TextPosition = New Point3d(Ordn.TextPosition.X, Ordn.TextPosition.Y, DblResFlatElev.Value)
                                ElseIf TypeOf objDim Is Point3AngularDimension Then
                                    Dim ANG As Point3AngularDimension = objDim
                                    ANG.ArcPoint = New Point3d(ANG.ArcPoint.X, ANG.ArcPoint.Y, DblResFlatElev.Value)
                                    ANG.CenterPoint = New Point3d(ANG.CenterPoint.X, ANG.CenterPoint.Y, DblResFlatElev.Value)
                                    ANG.XLine1Point = New Point3d(ANG.XLine1Point.X, ANG.XLine1Point.Y, DblResFlatElev.Value)
                                    ANG.XLine2Point = New Point3d(ANG.XLine2Point.X, ANG.XLine2Point.Y, DblResFlatElev.Value)
                                ElseIf TypeOf objDim Is RadialDimension Then
                                    Dim Radd As RadialDimension = objDim
                                    ' Radial dimensions have a center and a chord point. The large
                                    ' variant below adds a jog point.
                                    Radd.Center = New Point3d(Radd.Center.X, Radd.Center.Y, DblResFlatElev.Value)
                                    Radd.ChordPoint = New Point3d(Radd.ChordPoint.X, Radd.ChordPoint.Y, DblResFlatElev.Value)
                                ElseIf TypeOf objDim Is RadialDimensionLarge Then
                                    Dim Radd As RadialDimensionLarge = objDim
                                    Radd.Center = New Point3d(Radd.Center.X, Radd.Center.Y, DblResFlatElev.Value)
                                    Radd.ChordPoint = New Point3d(Radd.ChordPoint.X, Radd.ChordPoint.Y, DblResFlatElev.Value)
                                    Radd.JogPoint = New Point3d(Radd.JogPoint.X, Radd.JogPoint.Y, DblResFlatElev.Value)
                                ElseIf TypeOf objDim Is RotatedDimension Then
                                    Dim Rot As RotatedDimension = objDim
                                    Rot.DimLinePoint = New Point3d(Rot.DimLinePoint.X, Rot.DimLinePoint.Y, DblResFlatElev.Value)
                                    Rot.XLine1Point = New Point3d(Rot.XLine1Point.X, Rot.XLine1Point.Y, DblResFlatElev.Value)
                                    Rot.XLine2Point = New Point3d(Rot.XLine2Point.X, Rot.XLine2Point.Y, DblResFlatElev.Value)
                                    ' Of the dimension branches, only the rotated one also assigns
                                    ' Elevation after moving its points.
                                    Rot.Elevation = DblResFlatElev.Value
                                End If

                            Case "Ellipse"
                                Dim objEllipse As Ellipse = CType(objEnt, Ellipse)
                                objEllipse.Center = New Point3d(objEllipse.Center.X, objEllipse.Center.Y, DblResFlatElev.Value)
                            Case "Face"
                                Dim face As Face = CType(objEnt, Face)
                                ' A 3D face always has four vertices, indices 0 to 3. Each one is
                                ' rebuilt with the same X and Y.
                                For i As Integer = 0 To 3
                                    Dim pt As Point3d = face.GetVertexAt(CShort(i))
                                    Dim newpt As Point3d = New Point3d(pt.X, pt.Y, DblResFlatElev.Value)
                                    face.SetVertexAt(CShort(i), newpt)
                                Next
                            Case "Hatch"
                                Dim Hatch As Hatch = CType(objEnt, Hatch)
                                ' Hatch boundaries lie in the hatch's plane, so replacing
                                ' Elevation moves the whole pattern without touching its loops.
                                Hatch.Elevation = DblResFlatElev.Value
                            Case "RasterImage"
                                Dim objRImage As RasterImage = CType(objEnt, RasterImage)
                                ' An image has no single insertion Z to edit here, so the center
                                ' of its extents is used as the reference point. For example, a
                                ' center at (4,6,12) with elevation 2 gives a displacement of
                                ' (0,0,-10). Parts away from the center keep their Z offset
                                ' relative to it.
                                Dim pntRImageExt As Point3d = SupExtExtents3d.Center(objRImage.GeometricExtents)
                                Dim pntRImageElv As Point3d = New Point3d(pntRImageExt.X, pntRImageExt.Y, DblResFlatElev.Value)
                                objRImage.TransformBy(Matrix3d.Displacement(pntRImageExt.GetVectorTo(pntRImageElv)))
                            Case "BlockReference"
                                Dim objBlRef As BlockReference = CType(objEnt, BlockReference)
                                ' A block reference is translated the same way, so its nested
                                ' geometry moves as a unit and keeps its internal Z differences.
                                Dim pntBlRFExt As Point3d = SupExtExtents3d.Center(objBlRef.GeometricExtents)
                                Dim pntBlRFNew As Point3d = New Point3d(pntBlRFExt.X, pntBlRFExt.Y, DblResFlatElev.Value)
                                objBlRef.TransformBy(Matrix3d.Displacement(pntBlRFExt.GetVectorTo(pntBlRFNew)))
                            Case "Leader"
                                Dim Leader As Leader = CType(objEnt, Leader)
                                ' Leaders are moved by the displacement from their extents center,
                                ' not vertex by vertex.
                                Dim ptLeadExt As Point3d = SupExtExtents3d.Center(Leader.GeometricExtents)
                                Dim ptLeadNew As Point3d = New Point3d(ptLeadExt.X, ptLeadExt.Y, DblResFlatElev.Value)
                                Leader.TransformBy(Matrix3d.Displacement(ptLeadExt.GetVectorTo(ptLeadNew)))
                            Case "Line"
                                Dim objLine As Line = CType(objEnt, Line)
                                objLine.StartPoint = New Point3d(objLine.StartPoint.X, objLine.StartPoint.Y, DblResFlatElev.Value)
                                objLine.EndPoint = New Point3d(objLine.EndPoint.X, objLine.EndPoint.Y, DblResFlatElev.Value)
                            ' MInsertBlock has its own class name, so it does not reach the
                            ' BlockReference case. Its Position is set directly instead of using
                            ' the extents center.
                            Case "MInsertBlock"
                                Dim objMInsertBlock As MInsertBlock = CType(objEnt, MInsertBlock)
                                objMInsertBlock.Position = New Point3d(objMInsertBlock.Position.X, objMInsertBlock.Position.Y, DblResFlatElev.Value)
                            Case "MLeader"
                                Dim Leader As MLeader = CType(objEnt, MLeader)
                                ' A multileader is moved by the same extents-center displacement
                                ' as the classic leader above.
                                Dim ptLeadExt As Point3d = SupExtExtents3d.Center(Leader.GeometricExtents)
                                Dim ptLeadNew As Point3d = New Point3d(ptLeadExt.X, ptLeadExt.Y, DblResFlatElev.Value)
                                Leader.TransformBy(Matrix3d.Displacement(ptLeadExt.GetVectorTo(ptLeadNew)))
                            Case "Mline"
                                Dim Mline As Mline = CType(objEnt, Mline)
                                ' Multilines are also translated as a whole from their extents
                                ' center.
                                Dim ptMlinExt As Point3d = SupExtExtents3d.Center(Mline.GeometricExtents)
                                Dim ptMlinNew As Point3d = New Point3d(ptMlinExt.X, ptMlinExt.Y, DblResFlatElev.Value)
                                Mline.TransformBy(Matrix3d.Displacement(ptMlinExt.GetVectorTo(ptMlinNew)))
                            Case "MText"
                                Dim MText As MText = CType(objEnt, MText)
                                ' MText is placed by Location alone, so changing that point's Z
                                ' moves the whole text.
                                MText.Location = New Point3d(MText.Location.X, MText.Location.Y, DblResFlatElev.Value)
                            Case "DBPoint"
                                Dim DBPoint As DBPoint = CType(objEnt, DBPoint)
                                DBPoint.Position = New Point3d(DBPoint.Position.X, DBPoint.Position.Y, DblResFlatElev.Value)
                            Case "PolyFaceMesh"
                                Dim objPolyFace As PolyFaceMesh = CType(objEnt, PolyFaceMesh)
                                ' Iterating the mesh yields all of its subentity ids, including
                                ' face records. The TypeOf test keeps only the vertices.
                                For Each idNeo2 As ObjectId In objPolyFace
                                    Dim DBObject As DBObject = objTrans.GetObject(idNeo2, OpenMode.ForRead)
                                    If TypeOf DBObject Is PolyFaceMeshVertex Then
                                        Dim pVertex As PolyFaceMeshVertex = CType(DBObject, PolyFaceMeshVertex)
                                        ' Each vertex is opened read-only and then upgraded, so
                                        ' that only the vertices actually edited are opened for
                                        ' write.
                                        pVertex.UpgradeOpen()
                                        pVertex.Position = New Point3d(pVertex.Position.X, pVertex.Position.Y, DblResFlatElev.Value)
                                    End If
                                Next
                            Case "Polyline"
                                Dim objPline As Polyline = CType(objEnt, Polyline)
                                ' This is the lightweight polyline. Its vertices are 2D and share
                                ' one Elevation, so a single assignment flattens all of them.
                                objPline.Elevation = DblResFlatElev.Value
                            Case "Polyline2d"
                                Dim objPline2d As Polyline2d = CType(objEnt, Polyline2d)
                                ' Old-style 2D polylines also store one Elevation for all
                                ' vertices.
                                objPline2d.Elevation = DblResFlatElev.Value
                            Case "Polyline3d"
                                Dim objPoly3d As Polyline3d = CType(objEnt, Polyline3d)
                                ' Each 3D polyline vertex has its own Z, so each one is opened for
                                ' write with the same locked-layer override as the parent.
                                For Each idVert3d As ObjectId In objPoly3d
                                    Dim objVrtx3d As PolylineVertex3d = objTrans.GetObject(idVert3d, OpenMode.ForWrite, False, True)
                                    objVrtx3d.Position = New Point3d(objVrtx3d.Position.X, objVrtx3d.Position.Y, DblResFlatElev.Value)
                                Next
                            Case "PolygonMesh"
                                Dim objPolyMesh As PolygonMesh = CType(objEnt, PolygonMesh)
                                For Each idNeo1 As ObjectId In objPolyMesh
                                    ' Polygon mesh subentities are opened for write directly, then
                                    ' filtered to vertices before their position is changed.
                                    Dim DBObject As Entity = objTrans.GetObject(idNeo1, OpenMode.ForWrite)
                                    If TypeOf DBObject Is PolygonMeshVertex Then
                                        Dim ObjPMeshVert As PolygonMeshVertex = CType(DBObject, PolygonMeshVertex)
                                        ObjPMeshVert.Position = New Point3d(ObjPMeshVert.Position.X, ObjPMeshVert.Position.Y, DblResFlatElev.Value)
                                    End If
                                Next
                            Case "Region"
                                Dim Region As Region = CType(objEnt, Region)
                                ' Regions get the same extents-center displacement as images and
                                ' blocks.
                                Dim ptRgnExt As Point3d = SupExtExtents3d.Center(Region.GeometricExtents)
                                Dim ptRgnNew As Point3d = New Point3d(ptRgnExt.X, ptRgnExt.Y, DblResFlatElev.Value)
                                Region.TransformBy(Matrix3d.Displacement(ptRgnExt.GetVectorTo(ptRgnNew)))
                            Case "Solid"
                                Dim solid As Solid = CType(objEnt, Solid)
                                ' The 2D solid has four corner points, 0 to 3, each set
                                ' separately.
                                For i As Integer = 0 To 3
                                    Dim pt As Point3d = solid.GetPointAt(CShort(i))
                                    Dim newpt As Point3d = New Point3d(pt.X, pt.Y, DblResFlatElev.Value)
                                    solid.SetPointAt(CShort(i), newpt)
                                Next
                            Case "Spline"
                                Dim objSpline As Spline = CType(objEnt, Spline)
                                ' Fit points come first and control points second. When
                                ' NumFitPoints is 0 the range is 0 To -1, so a control-point-only
                                ' spline skips this loop.
                                For FPoin As Integer = 0 To objSpline.NumFitPoints - 1
                                    Dim PtFit3d As Point3d = objSpline.GetFitPointAt(FPoin)
                                    Dim PtFit3dFlat As Point3d = New Point3d(PtFit3d.X, PtFit3d.Y, DblResFlatElev.Value)
                                    objSpline.SetFitPointAt(FPoin, PtFit3dFlat)
                                Next
                                ' Control points are flattened whether or not fit points existed.
                                For CPoin As Integer = 0 To objSpline.NumControlPoints - 1
                                    Dim PtCont3d As Point3d = objSpline.GetControlPointAt(CPoin)
                                    Dim PtCont3dFlat As Point3d = New Point3d(PtCont3d.X, PtCont3d.Y, DblResFlatElev.Value)
                                    objSpline.SetControlPointAt(CPoin, PtCont3dFlat)
                                Next
                            Case "SubDMesh"
                                Dim objSubDMesh As SubDMesh = CType(objEnt, SubDMesh)
                                ' Subdivision meshes are passed to SupExtMesh.Flatten together
                                ' with the target elevation.
                                SupExtMesh.Flatten(objSubDMesh, DblResFlatElev.Value)
                            Case "Table"
                                Dim objTable As Table = CType(objEnt, Table)
                                ' A table is placed by its Position, so only that point's Z is
                                ' replaced.
                                Dim ptTable As Point3d = objTable.Position
                                Dim ptTableNew As Point3d = New Point3d(ptTable.X, ptTable.Y, DblResFlatElev.Value)
                                objTable.Position = ptTableNew
                            Case "FeatureControlFrame"
                                Dim objTol As FeatureControlFrame = CType(objEnt, FeatureControlFrame)
                                ' TOLERANCE entities arrive as FeatureControlFrame and are placed
                                ' by Location.
                                objTol.Location = New Point3d(objTol.Location.X, objTol.Location.Y, DblResFlatElev.Value)
                            Case "Trace"
                                Dim objTrace As Trace = CType(objEnt, Trace)
                                ' Traces store four corner points like the 2D solid, and they are
                                ' handled the same way.
                                For i As Integer = 0 To 3
                                    Dim pt As Point3d = objTrace.GetPointAt(CShort(i))
                                    Dim newpt As Point3d = New Point3d(pt.X, pt.Y, DblResFlatElev.Value)
                                    objTrace.SetPointAt(CShort(i), newpt)
                                Next
                            Case "DBText"
                                Dim objText As DBText = CType(objEnt, DBText)
                                ' Position is always moved.
                                objText.Position = New Point3d(objText.Position.X, objText.Position.Y, DblResFlatElev.Value)
                                ' For any justification other than left and baseline, the
                                ' alignment point places the text, so it needs the target Z as
                                ' well.
                                If objText.HorizontalMode <> TextHorizontalMode.TextLeft OrElse objText.VerticalMode <> TextVerticalMode.TextBase Then
                                    objText.AlignmentPoint = New Point3d(objText.AlignmentPoint.X, objText.AlignmentPoint.Y, DblResFlatElev.Value)
                                End If
                            ' Any other class name is left unchanged, and no message is given.
                            Case Else
                        End Select
                    Next

                    ' A single commit applies every entity change made in this pass.
                    objTrans.Commit()

                End Using

            Else

                ' The command reaches this message only after screening has removed every selected
                ' entity.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Objects Selected to Process !!!", True)


            End If

        End If

    End Sub
End Module
