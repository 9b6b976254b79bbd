' Flattens a user-picked set of drawing entities so their geometry lies at one chosen Z elevation,
' editing them in place in the active database. Flatten first gathers a filtered selection, then
' can drop entities whose Normal property fails SupExtVector3d.IsNormal, then asks for the target
' elevation. A second transaction opens each remaining entity for write and branches on its
' runtime .NET class name. Depending on the class it rewrites the Z of stored points, sets an
' Elevation property, moves vertex sub-objects, or displaces the whole entity by a vector. Nothing
' is written until every prompt has succeeded, and all edits are committed together at the end.
Imports Autodesk.AutoCAD
Imports ToolPac.Visual

Partial Public Module ObjCmdUtils
    ''' <summary>
    ''' Any prompt that is cancelled or fails ends the routine without modifying the drawing,
    ''' because writes happen only in the last transaction.
    ''' </summary>
    Public Sub Flatten()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The filter uses DxfCode.Start, whose value is a comma-separated list of DXF entity
        ' names, so the selection prompt only accepts these kinds of objects; entity types outside
        ' this list never reach the Select Case below.
        Dim lXTypedValue As New List(Of DatabaseServices.TypedValue)
        lXTypedValue.Add(New DatabaseServices.TypedValue(DatabaseServices.DxfCode.Start, "3DFACE,ARC,CIRCLE,DIMENSION,ELLIPSE,HATCH,IMAGE,INSERT,LEADER,LINE,LWPOLYLINE,MESH,MULTILEADER,MLINE,MTEXT,POINT,POLYLINE,REGION,SOLID,SPLINE,ACAD_TABLE,TEXT,TOLERANCE,TRACE"))
        Dim prSltSet As EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New EditorInput.SelectionFilter(lXTypedValue.ToArray))
        If prSltSet.Status <> EditorInput.PromptStatus.OK Then Exit Sub
        ' The ids are copied into a List so the optional normal check can remove them one by one
        ' before the flatten pass.
        Dim lSelSet As New List(Of DatabaseServices.ObjectId)(prSltSet.Value.GetObjectIds)

        ' This check is optional; with "No" as the default keyword it is skipped and every
        ' selected entity goes on to be flattened.
        Dim prKw As New EditorInput.PromptKeywordOptions(vbCrLf & "DS> Evaluate for UCS Problems:")
        prKw.Keywords.Add("Yes")
        prKw.Keywords.Add("No")
        prKw.Keywords.Default = "No"
        Dim prKwRes As EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(prKw)
        ' Any status other than OK or Keyword, for example a cancel, ends the command before any
        ' entity has been opened.
        If prKwRes.Status <> EditorInput.PromptStatus.OK And prKwRes.Status <> EditorInput.PromptStatus.Keyword Then Exit Sub
        If prKwRes.StringResult = "Yes" Then
            Dim lRemove As New List(Of DatabaseServices.ObjectId)
            ' This pass only reads: entities are opened ForRead through the transaction just
            ' started, and the commit only ends it, since nothing is changed here.
            Using Tx = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                For Each objId In lSelSet
                    Dim ent As DatabaseServices.Entity = objId.GetObject(DatabaseServices.OpenMode.ForRead)
                    ' Reflection is used because Normal is looked up by name on the runtime type;
                    ' an entity whose type exposes no property named Normal is never added to
                    ' lRemove and so stays in the set.
                    Dim prprt() As Reflection.PropertyInfo = ent.GetType.GetProperties
                    For Each p As Reflection.PropertyInfo In prprt
                        If p.Name = "Normal" Then
                            ' GetValue returns Object, which is converted to Vector3d by late
                            ' binding; the loop stops at the first property named Normal, whether
                            ' the entity is kept or removed.
                            Dim Normal As Geometry.Vector3d = p.GetValue(ent, Nothing)
                            If Not SupExtVector3d.IsNormal(Normal) Then lRemove.Add(objId)
                            Exit For
                        End If
                    Next
                Next
                Tx.Commit()
            End Using
            ' The ids are removed only after the transaction, because lSelSet is being enumerated
            ' in the loop above and a List cannot be changed while it is enumerated.
            If lRemove.Count > 0 Then
                For Each objid In lRemove
                    lSelSet.Remove(objid)
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & lRemove.Count & ") Objects Removed from SelectionSet !!!", True)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> All objects appear parallel to WCS", True)
            End If
        End If
        ' This is reached when the normal check removed every selected entity; stopping here
        ' avoids asking for an elevation that would be applied to nothing.
        If lSelSet.Count = 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Objects Selected to Process !!!", True)
            Exit Sub
        End If


        ' The value entered here is the target Z used by every branch below, written directly as a
        ' point's Z, assigned as an Elevation, or turned into a displacement.
        Dim prDbl As New EditorInput.PromptDoubleOptions(vbCrLf & "DS> Flatten to Elevation:")
        prDbl.DefaultValue = 0.0
        Dim prDblres As EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prDbl)
        If prDblres.Status <> EditorInput.PromptStatus.OK Then Exit Sub

        ' All changes are held in this single transaction, so an exception on any entity leaves
        ' the Using block without a commit and discards the edits to every entity.
        Using Tx = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            For Each objId In lSelSet
                ' The final True forces entities on locked layers to open for write, and the False
                ' means erased ids are not opened.
                Dim acEnt As DatabaseServices.Entity = Tx.GetObject(objId, DatabaseServices.OpenMode.ForWrite, False, True)
                ' The branch is chosen by .NET class name, not by the DXF name in the filter.
                ' INSERT arrives as BlockReference or MInsertBlock, POINT as DBPoint, TEXT as
                ' DBText, LWPOLYLINE as Polyline, 3DFACE as Face, IMAGE as RasterImage, ACAD_TABLE
                ' as Table, TOLERANCE as FeatureControlFrame and MESH as SubDMesh. POLYLINE
                ' arrives as Polyline2d, Polyline3d, PolyFaceMesh or PolygonMesh. A class whose
                ' exact name is not listed matches no case and is left unchanged.
                Dim ObjTyp As String = acEnt.GetType.Name
                Select Case ObjTyp
                    Case "Arc"
                        Dim ArcEnt As DatabaseServices.Arc = acEnt
                        ' Only the Z of the center changes and X and Y are kept, so a center at
                        ' (5,8,12) with elevation 0 becomes (5,8,0).
                        ArcEnt.Center = New Geometry.Point3d(ArcEnt.Center.X, ArcEnt.Center.Y, prDblres.Value)
                    Case "Circle"
                        Dim CirEnt As DatabaseServices.Circle = acEnt
                        CirEnt.Center = New Geometry.Point3d(CirEnt.Center.X, CirEnt.Center.Y, prDblres.Value)
                    ' The listed names are concrete dimension classes. The inner Select Case True
                    ' tests each TypeOf in order and runs only the first match, setting the Z of
                    ' that class's defining points.
                    Case "Dimension", "RotatedDimension", "AlignedDimension", "ArcDimension", "DiametricDimension", "LineAngularDimension2", "OrdinateDimension", "Point3AngularDimension", "RadialDimension", "RadialDimensionLarge"
                        Dim DimEnt As DatabaseServices.Dimension = acEnt
                        Select Case True
                            Case TypeOf DimEnt Is DatabaseServices.AlignedDimension
                                Dim AlgDimEnt As DatabaseServices.AlignedDimension = DimEnt
                                ' Each defining point of the dimension is rebuilt with its X and Y
                                ' unchanged and the target Z.
                                AlgDimEnt.DimLinePoint = New Geometry.Point3d(AlgDimEnt.DimLinePoint.X, AlgDimEnt.DimLinePoint.Y, prDblres.Value)
                                AlgDimEnt.XLine1Point = New Geometry.Point3d(AlgDimEnt.XLine1Point.X, AlgDimEnt.XLine1Point.Y, prDblres.Value)
                                AlgDimEnt.XLine2Point = New Geometry.Point3d(AlgDimEnt.XLine2Point.X, AlgDimEnt.XLine2Point.Y, prDblres.Value)
                            Case TypeOf DimEnt Is DatabaseServices.ArcDimension
                                Dim ArcDimEnt As DatabaseServices.ArcDimension = DimEnt
                                ArcDimEnt.ArcPoint = New Geometry.Point3d(ArcDimEnt.ArcPoint.X, ArcDimEnt.ArcPoint.Y, prDblres.Value)
                                ArcDimEnt.CenterPoint = New Geometry.Point3d(ArcDimEnt.CenterPoint.X, ArcDimEnt.CenterPoint.Y, prDblres.Value)
                                ArcDimEnt.Leader1Point = New Geometry.Point3d(ArcDimEnt.Leader1Point.X, ArcDimEnt.Leader1Point.Y, prDblres.Value)
                                ArcDimEnt.Leader2Point = New Geometry.Point3d(ArcDimEnt.Leader2Point.X, ArcDimEnt.Leader2Point.Y, prDblres.Value)
                                ArcDimEnt.XLine1Point = New Geometry.Point3d(ArcDimEnt.XLine1Point.X, ArcDimEnt.XLine1Point.Y, prDblres.Value)
                                ArcDimEnt.XLine2Point = New Geometry.Point3d(ArcDimEnt.XLine2Point.X, ArcDimEnt.XLine2Point.Y, prDblres.Value)
                            Case TypeOf DimEnt Is DatabaseServices.DiametricDimension
                                Dim DiameterDimEnt As DatabaseServices.DiametricDimension = DimEnt
                                DiameterDimEnt.ChordPoint = New Geometry.Point3d(DiameterDimEnt.ChordPoint.X, DiameterDimEnt.ChordPoint.Y, prDblres.Value)
                                DiameterDimEnt.FarChordPoint = New Geometry.Point3d(DiameterDimEnt.FarChordPoint.X, DiameterDimEnt.FarChordPoint.Y, prDblres.Value)
                            Case TypeOf DimEnt Is DatabaseServices.LineAngularDimension2
                                Dim LineAngualrDimEnt As DatabaseServices.LineAngularDimension2 = DimEnt
                                LineAngualrDimEnt.ArcPoint = New Geometry.Point3d(LineAngualrDimEnt.ArcPoint.X, LineAngualrDimEnt.ArcPoint.Y, prDblres.Value)
                                LineAngualrDimEnt.XLine1Start = New Geometry.Point3d(LineAngualrDimEnt.XLine1Start.X, LineAngualrDimEnt.XLine1Start.Y, prDblres.Value)
                                LineAngualrDimEnt.XLine1End = New Geometry.Point3d(LineAngualrDimEnt.XLine1End.X, LineAngualrDimEnt.XLine1End.Y, prDblres.Value)
                                LineAngualrDimEnt.XLine2Start = New Geometry.Point3d(LineAngualrDimEnt.XLine2Start.X, LineAngualrDimEnt.XLine2Start.Y, prDblres.Value)
                                LineAngualrDimEnt.XLine2End = New Geometry.Point3d(LineAngualrDimEnt.XLine2End.X, LineAngualrDimEnt.XLine2End.Y, prDblres.Value)
                            Case TypeOf DimEnt Is DatabaseServices.OrdinateDimension
                                Dim OrdinateDimEnt As DatabaseServices.OrdinateDimension = DimEnt
                                OrdinateDimEnt.DefiningPoint = New Geometry.Point3d(OrdinateDimEnt.DefiningPoint.X, OrdinateDimEnt.DefiningPoint.Y, prDblres.Value)
                                OrdinateDimEnt.LeaderEndPoint = New Geometry.Point3d(OrdinateDimEnt.LeaderEndPoint.X, OrdinateDimEnt.LeaderEndPoint.Y, prDblres.Value)
                                OrdinateDimEnt.TextPosition = New Geometry.Point3d(OrdinateDimEnt.TextPosition.X, OrdinateDimEnt.TextPosition.Y, prDblres.Value)
                            Case TypeOf DimEnt Is DatabaseServices.Point3AngularDimension
                                Dim Point3AngleDimEnt As DatabaseServices.Point3AngularDimension = DimEnt
                                Point3AngleDimEnt.ArcPoint = New Geometry.Point3d(Point3AngleDimEnt.ArcPoint.X, Point3AngleDimEnt.ArcPoint.Y, prDblres.Value)
                                Point3AngleDimEnt.CenterPoint = New Geometry.Point3d(Point3AngleDimEnt.CenterPoint.X, Point3AngleDimEnt.CenterPoint.Y, prDblres.Value)
                                Point3AngleDimEnt.XLine1Point = New Geometry.Point3d(Point3AngleDimEnt.XLine1Point.X, Point3AngleDimEnt.XLine1Point.Y, prDblres.Value)
                                Point3AngleDimEnt.XLine2Point = New Geometry.Point3d(Point3AngleDimEnt.XLine2Point.X, Point3AngleDimEnt.XLine2Point.Y, prDblres.Value)
                            Case TypeOf DimEnt Is DatabaseServices.RadialDimension
                                Dim RadiusDimEnt As DatabaseServices.RadialDimension = DimEnt
                                RadiusDimEnt.Center = New Geometry.Point3d(RadiusDimEnt.Center.X, RadiusDimEnt.Center.Y, prDblres.Value)
                                RadiusDimEnt.ChordPoint = New Geometry.Point3d(RadiusDimEnt.ChordPoint.X, RadiusDimEnt.ChordPoint.Y, prDblres.Value)
                            Case TypeOf DimEnt Is DatabaseServices.RadialDimensionLarge
                                Dim RadiusLargeDimEnt As DatabaseServices.RadialDimensionLarge = DimEnt
                                RadiusLargeDimEnt.Center = New Geometry.Point3d(RadiusLargeDimEnt.Center.X, RadiusLargeDimEnt.Center.Y, prDblres.Value)
                                RadiusLargeDimEnt.ChordPoint = New Geometry.Point3d(RadiusLargeDimEnt.ChordPoint.X, RadiusLargeDimEnt.ChordPoint.Y, prDblres.Value)
                                ' The large radial dimension also has a jog point, which is
                                ' flattened along with its center and chord point.
                                RadiusLargeDimEnt.JogPoint = New Geometry.Point3d(RadiusLargeDimEnt.JogPoint.X, RadiusLargeDimEnt.JogPoint.Y, prDblres.Value)
                            Case TypeOf DimEnt Is DatabaseServices.RotatedDimension
                                Dim RotDimEnt As DatabaseServices.RotatedDimension = DimEnt
                                RotDimEnt.DimLinePoint = New Geometry.Point3d(RotDimEnt.DimLinePoint.X, RotDimEnt.DimLinePoint.Y, prDblres.Value)
                                RotDimEnt.XLine1Point = New Geometry.Point3d(RotDimEnt.XLine1Point.X, RotDimEnt.XLine1Point.Y, prDblres.Value)
                                RotDimEnt.XLine2Point = New Geometry.Point3d(RotDimEnt.XLine2Point.X, RotDimEnt.XLine2Point.Y, prDblres.Value)
                                ' RotatedDimension is the only dimension branch that also assigns
                                ' Elevation after moving its points.
                                RotDimEnt.Elevation = prDblres.Value
                        End Select
                    Case "Ellipse"
                        Dim ElipseEnt As DatabaseServices.Ellipse = acEnt
                        ElipseEnt.Center = New Geometry.Point3d(ElipseEnt.Center.X, ElipseEnt.Center.Y, prDblres.Value)
                    Case "Face"
                        Dim FAC3DEnt As DatabaseServices.Face = acEnt
                        ' A Face has four corner vertices at indexes 0 to 3; each keeps its X and
                        ' Y and takes the target Z.
                        For i = 0 To 3
                            Dim P3 = FAC3DEnt.GetVertexAt(i)
                            Dim P3t As New Geometry.Point3d(P3.X, P3.Y, prDblres.Value)
                            FAC3DEnt.SetVertexAt(i, P3t)
                        Next
                    Case "Hatch"
                        Dim HatchEnt As DatabaseServices.Hatch = acEnt
                        ' The hatch is moved by assigning its single Elevation property, not by
                        ' editing its boundary loops.
                        HatchEnt.Elevation = prDblres.Value
                    Case "RasterImage"
                        Dim ImageEnt As DatabaseServices.RasterImage = acEnt
                        ' This type is moved as a whole. The vector from its extents center to the
                        ' same X,Y at the target Z is applied as a displacement. A center of
                        ' (10,20,7) with elevation 3 gives (0,0,-4), so the center lands at Z 3,
                        ' but points above or below it keep their offsets from it.
                        Dim Pt As Geometry.Point3d = SupExtExtents3d.Center(ImageEnt.GeometricExtents)
                        Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                        ImageEnt.TransformBy(Geometry.Matrix3d.Displacement(Pt.GetVectorTo(Ptt)))
                    Case "BlockReference"
                        Dim BlockrefEnt As DatabaseServices.BlockReference = acEnt
                        ' Block references use the same extents-center displacement, so the
                        ' insertion point moves by that vector and reaches the target Z only if it
                        ' shares the center's Z.
                        Dim Pt As Geometry.Point3d = SupExtExtents3d.Center(BlockrefEnt.GeometricExtents)
                        Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                        BlockrefEnt.TransformBy(Geometry.Matrix3d.Displacement(Pt.GetVectorTo(Ptt)))
                    Case "Leader"
                        Dim LeaderEnt As DatabaseServices.Leader = acEnt
                        Dim Pt As Geometry.Point3d = SupExtExtents3d.Center(LeaderEnt.GeometricExtents)
                        Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                        LeaderEnt.TransformBy(Geometry.Matrix3d.Displacement(Pt.GetVectorTo(Ptt)))
                    Case "Line"
                        Dim LineEnt As DatabaseServices.Line = acEnt
                        ' Both endpoints take the target Z; for example, (1,2,5)-(3,4,-2) with
                        ' elevation 0 becomes (1,2,0)-(3,4,0).
                        LineEnt.StartPoint = New Geometry.Point3d(LineEnt.StartPoint.X, LineEnt.StartPoint.Y, prDblres.Value)
                        LineEnt.EndPoint = New Geometry.Point3d(LineEnt.EndPoint.X, LineEnt.EndPoint.Y, prDblres.Value)
                    Case "MInsertBlock"
                        Dim MInsertEnt As DatabaseServices.MInsertBlock = acEnt
                        ' MInsertBlock has its own case even though DXF INSERT also selects it,
                        ' and only its Position Z is replaced instead of applying a displacement.
                        MInsertEnt.Position = New Geometry.Point3d(MInsertEnt.Position.X, MInsertEnt.Position.Y, prDblres.Value)
                    Case "MLeader"
                        Dim MleaderEnt As DatabaseServices.MLeader = acEnt
                        Dim Pt As Geometry.Point3d = SupExtExtents3d.Center(MleaderEnt.GeometricExtents)
                        Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                        MleaderEnt.TransformBy(Geometry.Matrix3d.Displacement(Pt.GetVectorTo(Ptt)))
                    Case "Mline"
                        Dim MlineEnt As DatabaseServices.Mline = acEnt
                        Dim Pt As Geometry.Point3d = SupExtExtents3d.Center(MlineEnt.GeometricExtents)
                        Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                        MlineEnt.TransformBy(Geometry.Matrix3d.Displacement(Pt.GetVectorTo(Ptt)))
                    Case "MText"
                        Dim MTextEnt As DatabaseServices.MText = acEnt
                        ' For multiline text only Location takes the target Z.
                        MTextEnt.Location = New Geometry.Point3d(MTextEnt.Location.X, MTextEnt.Location.Y, prDblres.Value)
                    Case "DBPoint"
                        Dim Point3Ent As DatabaseServices.DBPoint = acEnt
                        Point3Ent.Position = New Geometry.Point3d(Point3Ent.Position.X, Point3Ent.Position.Y, prDblres.Value)
                    Case "PolyFaceMesh"
                        Dim PfaceMeshEnt As DatabaseServices.PolyFaceMesh = acEnt
                        ' Enumerating the mesh yields the ids of all its sub-objects. They are
                        ' opened ForRead, and only PolyFaceMeshVertex items are upgraded to write,
                        ' so other records such as face records are never opened for write.
                        For Each PfbVrtId In PfaceMeshEnt
                            Dim PfbVrt = Tx.GetObject(PfbVrtId, DatabaseServices.OpenMode.ForRead)
                            If TypeOf PfbVrt Is DatabaseServices.PolyFaceMeshVertex Then
                                Dim PpfbVRT As DatabaseServices.PolyFaceMeshVertex = PfbVrt
                                PpfbVRT.UpgradeOpen()
                                PpfbVRT.Position = New Geometry.Point3d(PpfbVRT.Position.X, PpfbVRT.Position.Y, prDblres.Value)
                            End If
                        Next
                    Case "Polyline"
                        Dim PolyLine1Ent As DatabaseServices.Polyline = acEnt
                        ' A lightweight polyline keeps one elevation for all its vertices, so
                        ' assigning it moves every vertex at once; the Polyline2d case below works
                        ' the same way.
                        PolyLine1Ent.Elevation = prDblres.Value
                    Case "Polyline2d"
                        Dim PolyLine2Ent As DatabaseServices.Polyline2d = acEnt
                        PolyLine2Ent.Elevation = prDblres.Value
                    Case "Polyline3d"
                        Dim PolyLine3Ent As DatabaseServices.Polyline3d = acEnt
                        ' Each vertex of a 3D polyline has its own Z, so every vertex object is
                        ' opened for write and moved individually.
                        For Each Id In PolyLine3Ent
                            Dim PVRT3D As DatabaseServices.PolylineVertex3d = Tx.GetObject(Id, DatabaseServices.OpenMode.ForWrite)
                            PVRT3D.Position = New Geometry.Point3d(PVRT3D.Position.X, PVRT3D.Position.Y, prDblres.Value)
                        Next
                    Case "PolygonMesh"
                        Dim PMeshEnt As DatabaseServices.PolygonMesh = acEnt
                        ' Unlike the PolyFaceMesh case, every sub-object is opened ForWrite before
                        ' its type is checked; only PolygonMeshVertex positions are changed.
                        For Each oid In PMeshEnt
                            Dim ent As DatabaseServices.Entity = Tx.GetObject(oid, DatabaseServices.OpenMode.ForWrite)
                            If TypeOf ent Is DatabaseServices.PolygonMeshVertex Then
                                Dim PfbVRT As DatabaseServices.PolygonMeshVertex = ent
                                PfbVRT.Position = New Geometry.Point3d(PfbVRT.Position.X, PfbVRT.Position.Y, prDblres.Value)
                            End If
                        Next
                    Case "Region"
                        Dim RegionEnt As DatabaseServices.Region = acEnt
                        Dim Pt As Geometry.Point3d = SupExtExtents3d.Center(RegionEnt.GeometricExtents)
                        Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                        RegionEnt.TransformBy(Geometry.Matrix3d.Displacement(Pt.GetVectorTo(Ptt)))
                    Case "Solid"
                        Dim SolidEnt As DatabaseServices.Solid = acEnt
                        ' A Solid, like the Trace below, has four corner points at indexes 0 to 3.
                        For I = 0 To 3
                            Dim Pt As Geometry.Point3d = SolidEnt.GetPointAt(I)
                            Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                            SolidEnt.SetPointAt(I, Ptt)
                        Next
                    Case "Spline"
                        Dim SpLineEnt As DatabaseServices.Spline = acEnt
                        ' Fit points are flattened first and control points second. A spline
                        ' without fit points has NumFitPoints 0, so the first loop does nothing.
                        ' The second loop reads the control points as the spline holds them after
                        ' the fit-point edits.
                        For I = 0 To SpLineEnt.NumFitPoints - 1
                            Dim Pt = SpLineEnt.GetFitPointAt(I)
                            Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                            SpLineEnt.SetFitPointAt(I, Ptt)
                        Next
                        For I = 0 To SpLineEnt.NumControlPoints - 1
                            Dim Pt = SpLineEnt.GetControlPointAt(I)
                            Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                            SpLineEnt.SetControlPointAt(I, Ptt)
                        Next
                    Case "SubDMesh"
                        Dim subDMeshEnt As DatabaseServices.SubDMesh = acEnt
                        ' Mesh flattening is delegated to SupExtMesh.Flatten with the target Z.
                        SupExtMesh.Flatten(subDMeshEnt, prDblres.Value)
                    Case "Table"
                        Dim AcadTableEnt As DatabaseServices.Table = acEnt
                        ' Only the Z of the table's Position is replaced.
                        AcadTableEnt.Position = New Geometry.Point3d(AcadTableEnt.Position.X, AcadTableEnt.Position.Y, prDblres.Value)
                    Case "FeatureControlFrame"
                        Dim Point3Ent As DatabaseServices.FeatureControlFrame = acEnt
                        ' Tolerance frames are placed by Location, which takes the target Z.
                        Point3Ent.Location = New Geometry.Point3d(Point3Ent.Location.X, Point3Ent.Location.Y, prDblres.Value)
                    Case "Trace"
                        Dim TRACEEnt As DatabaseServices.Trace = acEnt
                        For I = 0 To 3
                            Dim Pt As Geometry.Point3d = TRACEEnt.GetPointAt(I)
                            Dim Ptt As New Geometry.Point3d(Pt.X, Pt.Y, prDblres.Value)
                            TRACEEnt.SetPointAt(I, Ptt)
                        Next
                    Case "DBText"
                        Dim Point3Ent As DatabaseServices.DBText = acEnt
                        ' For single-line text only Position is rewritten with the target Z.
                        Point3Ent.Position = New Geometry.Point3d(Point3Ent.Position.X, Point3Ent.Position.Y, prDblres.Value)
                End Select
            Next
            ' Committing here writes every change from the loop at once; leaving the Using block
            ' without reaching this line discards them all.
            Tx.Commit()
        End Using
    End Sub
End Module
