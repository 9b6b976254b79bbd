' Implements a command that flattens selected drawing entities to a single elevation. The user
' selects objects and can optionally run a check that drops every entity whose Normal vector
' SupExtVector3d.IsNormal rejects. The user is then asked for an elevation, and each remaining
' entity's Z is rewritten to that value. Control passes through three prompts (selection, the
' Yes/No check and the elevation), and any of them can end the command early. The check reads in
' one transaction and only shrinks the shared id list. The flatten pass then opens each remaining
' id for write in a second transaction and picks its edit by runtime class name.
Imports System.Reflection
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports ADSK = Autodesk.AutoCAD
Partial Public Module ObjCmdUtils

    ''' <summary>
    ''' Registers FF_OBJEDIT_FLATTEN in the ZZ__Overkill command group. Modal means it cannot run
    ''' transparently inside another command.
    ''' </summary>
    <CommandMethod("ZZ__Overkill", "FF_OBJEDIT_FLATTEN", CommandFlags.Modal)>
    Public Sub Flatten()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim tvList As New List(Of TypedValue)
        ' DxfCode.Start matches an entity's DXF name, and the comma list acts as an OR. These are
        ' DXF names, not .NET class names: INSERT arrives as BlockReference, TEXT as DBText,
        ' 3DFACE as Face, MESH as SubDMesh, and POLYLINE as Polyline2d, Polyline3d, PolygonMesh or
        ' PolyFaceMesh.
        tvList.Add(New TypedValue(DxfCode.Start, "3DFACE,ARC,CIRCLE,DIMENSION,ELLIPSE,HATCH,IMAGE,INSERT,LEADER,LINE,LWPOLYLINE,MESH,MULTILEADER,MLINE,MTEXT,POINT,POLYLINE,REGION,SOLID,SPLINE,ACAD_TABLE,TEXT,TOLERANCE,TRACE"))

        Dim psour As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(tvList.ToArray))

        ' An empty pick, Escape or any status other than OK ends the command before anything is
        ' read.
        If psour.Status <> PromptStatus.OK Then Exit Sub

        ' The ids are copied into a List so that the optional check can remove entries, which an
        ' ObjectId array cannot do.
        Dim IdSet As New List(Of ObjectId)(psour.Value.GetObjectIds)

        Dim pKyOpt = New PromptKeywordOptions(vbCrLf & "DS> Evaluate for UCS Problems:")
        pKyOpt.Keywords.Add("Yes")
        pKyOpt.Keywords.Add("No")
        pKyOpt.Keywords.Default = "No"

        Dim pKyRez As PromptResult = SupExtEditor.ActEdt.GetKeywords(pKyOpt)

        ' A None status is accepted as well as OK, so pressing Enter continues. Only the exact
        ' string "Yes" runs the check, and any other status exits with no message.
        If pKyRez.Status = PromptStatus.OK _
        Or pKyRez.Status = PromptStatus.None Then

            If pKyRez.StringResult = "Yes" Then

                Dim RemList As New List(Of ObjectId)

                ' This transaction only reads. It exists so that GetObject on each id has a top
                ' transaction to open under.
                Using txSM As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    For Each IdRec As ObjectId In IdSet

                        Dim edRec As Entity = IdRec.GetObject(OpenMode.ForRead)

                        Dim classType As Type = edRec.GetType

                        ' Reflection is used because no common base class is used here to reach
                        ' Normal across these types. Entities with no property of that name are
                        ' never added to RemList and so are always kept.
                        Dim classProperties As PropertyInfo() = classType.GetProperties

                        For Each classProp As PropertyInfo In classProperties

                            If classProp.Name = "Normal" Then

                                ' The property value is boxed as Object and converted to Vector3d
                                ' by assignment.
                                Dim vecRec As Vector3d = classProp.GetValue(edRec, Nothing)

                                ' An entity is kept when IsNormal returns True. Otherwise it is
                                ' queued for removal, and the loop over properties stops either
                                ' way after the first property named Normal.
                                If SupExtVector3d.IsNormal(vecRec) = True Then Exit For

                                RemList.Add(IdRec)

                                Exit For
                            End If
                        Next
                    Next
                    ' Nothing was opened for write, so committing just ends the transaction.
                    txSM.Commit()
                End Using

                ' Removal waits until after the read loop because IdSet is the collection that
                ' loop was iterating.
                If RemList.Count > 0 Then

                    For Each IdRem As ObjectId In RemList
                        ' Selection-set ids are distinct, so removing the first match drops
                        ' exactly that entity.
                        IdSet.Remove(IdRem)
                    Next
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & RemList.Count & ") Objects Removed from SelectionSet !!!", True)

                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> All objects appear parallel to WCS", True)
                End If

            End If

            ' The selection always holds at least one id, so an empty list here means the check
            ' removed every entity.
            If IdSet.Count > 0 Then

                Dim pDblOpt As New ADSK.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Flatten to Elevation:")
                ' With UseDefaultValue set, pressing Enter returns 0 as the elevation.
                pDblOpt.DefaultValue = 0
                pDblOpt.UseDefaultValue = True

                Dim pDblRez As ADSK.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(pDblOpt)

                ' Cancelling the elevation prompt ends the command with the drawing unchanged,
                ' even when the check already ran.
                If pDblRez.Status <> PromptStatus.OK Then Exit Sub

                ' Every change below is made inside this one transaction. If an exception escapes
                ' before Commit, the Using block disposes it uncommitted and no entity is changed.
                Using txSm As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    For Each IdRec As ObjectId In IdSet

                        ' The arguments false and true skip erased objects and force write access
                        ' on locked layers, so entities on locked layers are flattened too.
                        Dim edRec As Entity = CType(txSm.GetObject(IdRec, OpenMode.ForWrite, False, True), Entity)

                        ' The edit is chosen by exact runtime class name, not by TypeOf. A class
                        ' whose name matches no Case is left as it is. For example, MInsertBlock
                        ' reaches its own Case below rather than the BlockReference one.
                        Select Case edRec.GetType.Name

                            Case "Arc"

                                Dim arRec As Arc = edRec

                                ' Each direct edit follows one pattern: keep X and Y and replace
                                ' Z. For example, a centre of (10, 5, 3.2) at elevation 0 becomes
                                ' (10, 5, 0).
                                arRec.Center = New Point3d(arRec.Center.X, arRec.Center.Y, pDblRez.Value)

                            Case "Circle"

                                Dim ciRec As Circle = edRec

                                ciRec.Center = New Point3d(ciRec.Center.X, ciRec.Center.Y, pDblRez.Value)

                            Case "Dimension", "RotatedDimension", "AlignedDimension", "ArcDimension", "DiametricDimension", "LineAngularDimension2", "OrdinateDimension", "Point3AngularDimension", "RadialDimension", "RadialDimensionLarge"

                                Dim diRec As Dimension = edRec

                                ' Dimension subclasses are siblings, so the order of these TypeOf
                                ' tests decides nothing. Each one rewrites the definition points
                                ' its type exposes.
                                If TypeOf diRec Is AlignedDimension Then

                                    Dim adRec As AlignedDimension = CType(diRec, AlignedDimension)
                                    adRec.DimLinePoint = New Point3d(adRec.DimLinePoint.X, adRec.DimLinePoint.Y, pDblRez.Value)

                                    adRec.XLine1Point = New Point3d(adRec.XLine1Point.X, adRec.XLine1Point.Y, pDblRez.Value)

                                    adRec.XLine2Point = New Point3d(adRec.XLine2Point.X, adRec.XLine2Point.Y, pDblRez.Value)

                                ElseIf TypeOf diRec Is ArcDimension Then

                                    Dim adRec As ArcDimension = CType(diRec, ArcDimension)
                                    adRec.ArcPoint = New Point3d(adRec.ArcPoint.X, adRec.ArcPoint.Y, pDblRez.Value)

                                    adRec.CenterPoint = New Point3d(adRec.CenterPoint.X, adRec.CenterPoint.Y, pDblRez.Value)

                                    adRec.Leader1Point = New Point3d(adRec.Leader1Point.X, adRec.Leader1Point.Y, pDblRez.Value)

                                    adRec.Leader2Point = New Point3d(adRec.Leader2Point.X, adRec.Leader2Point.Y, pDblRez.Value)

                                    adRec.XLine1Point = New Point3d(adRec.XLine1Point.X, adRec.XLine1Point.Y, pDblRez.Value)

                                    adRec.XLine2Point = New Point3d(adRec.XLine2Point.X, adRec.XLine2Point.Y, pDblRez.Value)

                                ElseIf TypeOf diRec Is DiametricDimension Then
                                    Dim adRec As DiametricDimension = CType(diRec, DiametricDimension)
                                    adRec.ChordPoint = New Point3d(adRec.ChordPoint.X, adRec.ChordPoint.Y, pDblRez.Value)

                                    adRec.FarChordPoint = New Point3d(adRec.FarChordPoint.X, adRec.FarChordPoint.Y, pDblRez.Value)

                                ElseIf TypeOf diRec Is LineAngularDimension2 Then
                                    Dim adRec As LineAngularDimension2 = CType(diRec, LineAngularDimension2)
                                    adRec.ArcPoint = New Point3d(adRec.ArcPoint.X, adRec.ArcPoint.Y, pDblRez.Value)

                                    adRec.XLine1Start = New Point3d(adRec.XLine1Start.X, adRec.XLine1Start.Y, pDblRez.Value)

                                    adRec.XLine1End = New Point3d(adRec.XLine1End.X, adRec.XLine1End.Y, pDblRez.Value)

                                    adRec.XLine2Start = New Point3d(adRec.XLine2Start.X, adRec.XLine2Start.Y, pDblRez.Value)

                                    adRec.XLine2End = New Point3d(adRec.XLine2End.X, adRec.XLine2End.Y, pDblRez.Value)

                                ElseIf TypeOf diRec Is OrdinateDimension Then
                                    Dim adRec As OrdinateDimension = CType(diRec, OrdinateDimension)
                                    adRec.DefiningPoint = New Point3d(adRec.DefiningPoint.X, adRec.DefiningPoint.Y, pDblRez.Value)

                                    adRec.LeaderEndPoint = New Point3d(adRec.LeaderEndPoint.X, adRec.LeaderEndPoint.Y, pDblRez.Value)

                                    adRec.TextPosition = New Point3d(adRec.TextPosition.X, adRec.TextPosition.Y, pDblRez.Value)

                                ElseIf TypeOf diRec Is Point3AngularDimension Then
                                    Dim adRec As Point3AngularDimension = CType(diRec, Point3AngularDimension)
                                    adRec.ArcPoint = New Point3d(adRec.ArcPoint.X, adRec.ArcPoint.Y, pDblRez.Value)

                                    adRec.CenterPoint = New Point3d(adRec.CenterPoint.X, adRec.CenterPoint.Y, pDblRez.Value)

                                    adRec.XLine1Point = New Point3d(adRec.XLine1Point.X, adRec.XLine1Point.Y, pDblRez.Value)

                                    adRec.XLine2Point = New Point3d(adRec.XLine2Point.X, adRec.XLine2Point.Y, pDblRez.Value)

                                ElseIf TypeOf diRec Is RadialDimension Then
                                    Dim adRec As RadialDimension = CType(diRec, RadialDimension)
                                    adRec.Center = New Point3d(adRec.Center.X, adRec.Center.Y, pDblRez.Value)

                                    adRec.ChordPoint = New Point3d(adRec.ChordPoint.X, adRec.ChordPoint.Y, pDblRez.Value)

                                ElseIf TypeOf diRec Is RadialDimensionLarge Then
                                    Dim adRec As RadialDimensionLarge = CType(diRec, RadialDimensionLarge)
                                    adRec.Center = New Point3d(adRec.Center.X, adRec.Center.Y, pDblRez.Value)

                                    adRec.ChordPoint = New Point3d(adRec.ChordPoint.X, adRec.ChordPoint.Y, pDblRez.Value)

                                    adRec.JogPoint = New Point3d(adRec.JogPoint.X, adRec.JogPoint.Y, pDblRez.Value)

                                ElseIf TypeOf diRec Is RotatedDimension Then
                                    Dim adRec As RotatedDimension = CType(diRec, RotatedDimension)
                                    adRec.DimLinePoint = New Point3d(adRec.DimLinePoint.X, adRec.DimLinePoint.Y, pDblRez.Value)

                                    adRec.XLine1Point = New Point3d(adRec.XLine1Point.X, adRec.XLine1Point.Y, pDblRez.Value)

                                    adRec.XLine2Point = New Point3d(adRec.XLine2Point.X, adRec.XLine2Point.Y, pDblRez.Value)

                                    ' RotatedDimension is the only dimension kind whose Elevation
                                    ' property is also set here.
                                    adRec.Elevation = pDblRez.Value
                                    Dim AllowEtrnl As Integer = 0
                                End If

                            Case "Ellipse"

                                Dim eaRec As Ellipse = edRec

                                eaRec.Center = New Point3d(eaRec.Center.X, eaRec.Center.Y, pDblRez.Value)

                            Case "Face"

                                Dim faRec As Face = edRec

                                ' A Face always has four vertex slots, indexed 0 to 3, and each is
                                ' rewritten in place.
                                For i = 0 To 3
                                    Dim newPt As Point3d = faRec.GetVertexAt(i)

                                    Dim newVal As New Point3d(newPt.X, newPt.Y, pDblRez.Value)

                                    faRec.SetVertexAt(i, newVal)
                                Next

                            Case "Hatch"

                                Dim haRec As Hatch = edRec

                                ' A hatch has a single elevation in its own plane, so setting
                                ' Elevation moves the whole boundary and pattern at once.
                                haRec.Elevation = pDblRez.Value

                            Case "RasterImage"

                                Dim riRec As RasterImage = edRec

                                ' Entities without one simple Z-bearing point are translated
                                ' instead. The vector runs from the centre of their extents
                                ' straight down or up to the elevation, and only the centre lands
                                ' on it.
                                Dim ptCen As Point3d = SupExtExtents3d.Center(riRec.GeometricExtents)

                                Dim pt2 As Point3d = New Point3d(ptCen.X, ptCen.Y, pDblRez.Value)

                                Dim vec As Vector3d = ptCen.GetVectorTo(pt2)

                                ' For example, if the extents centre is at Z = 7.5 and the
                                ' elevation is 0, the displacement is (0, 0, -7.5). Any depth the
                                ' entity has keeps its span about the new centre.
                                riRec.TransformBy(Matrix3d.Displacement(vec))

                            Case "BlockReference"

                                Dim brRec As BlockReference = edRec

                                Dim ptCen As Point3d = SupExtExtents3d.Center(brRec.GeometricExtents)

                                Dim pt2 As Point3d = New Point3d(ptCen.X, ptCen.Y, pDblRez.Value)

                                Dim vec As Vector3d = ptCen.GetVectorTo(pt2)

                                brRec.TransformBy(Matrix3d.Displacement(vec))

                            Case "Leader"

                                Dim lrRec As Leader = edRec

                                Dim ptCen As Point3d = SupExtExtents3d.Center(lrRec.GeometricExtents)

                                Dim pt2 As Point3d = New Point3d(ptCen.X, ptCen.Y, pDblRez.Value)

                                Dim vec As Vector3d = ptCen.GetVectorTo(pt2)

                                lrRec.TransformBy(Matrix3d.Displacement(vec))

                            Case "Line"

                                Dim lnRec As Line = edRec

                                lnRec.StartPoint = New Point3d(lnRec.StartPoint.X, lnRec.StartPoint.Y, pDblRez.Value)

                                lnRec.EndPoint = New Point3d(lnRec.EndPoint.X, lnRec.EndPoint.Y, pDblRez.Value)

                            Case "MInsertBlock"

                                Dim mbRec As MInsertBlock = edRec

                                ' An MInsertBlock is placed by its Position rather than by the
                                ' extents-centre shift used for BlockReference.
                                mbRec.Position = New Point3d(mbRec.Position.X, mbRec.Position.Y, pDblRez.Value)

                            Case "MLeader"

                                Dim mlRec As MLeader = edRec

                                Dim ptCen As Point3d = SupExtExtents3d.Center(mlRec.GeometricExtents)

                                Dim pt2 As Point3d = New Point3d(ptCen.X, ptCen.Y, pDblRez.Value)

                                Dim vec As Vector3d = ptCen.GetVectorTo(pt2)

                                mlRec.TransformBy(Matrix3d.Displacement(vec))

                            Case "Mline"

                                Dim mmRec As Mline = edRec

                                Dim ptCen As Point3d = SupExtExtents3d.Center(mmRec.GeometricExtents)

                                Dim pt2 As Point3d = New Point3d(ptCen.X, ptCen.Y, pDblRez.Value)

                                Dim vec As Vector3d = ptCen.GetVectorTo(pt2)

                                mmRec.TransformBy(Matrix3d.Displacement(vec))

                            Case "MText"

                                Dim mtRec As MText = edRec

                                mtRec.Location = New Point3d(mtRec.Location.X, mtRec.Location.Y, pDblRez.Value)

                            Case "DBPoint"

                                Dim dbRec As DBPoint = edRec

                                dbRec.Position = New Point3d(dbRec.Position.X, dbRec.Position.Y, pDblRez.Value)

                            Case "PolyFaceMesh"

                                Dim pmRec As PolyFaceMesh = edRec

                                ' Iterating a PolyFaceMesh yields face records as well as
                                ' vertices. TryCast filters these out so that only vertex
                                ' positions are changed.
                                For Each idVer As ObjectId In pmRec

                                    Dim pfVerts As DBObject = txSm.GetObject(idVer, OpenMode.ForWrite, False, True)

                                    Dim pvRec As PolyFaceMeshVertex = TryCast(pfVerts, PolyFaceMeshVertex)

                                    If pvRec IsNot Nothing Then
                                        ' The vertex is opened ForWrite, including on locked
                                        ' layers, so it is only upgraded if not yet writable.
                                        If Not pvRec.IsWriteEnabled Then pvRec.UpgradeOpen()
                                        pvRec.Position = New Point3d(pvRec.Position.X, pvRec.Position.Y, pDblRez.Value)
                                    End If
                                Next

                            Case "Polyline"

                                Dim plRec As Polyline = edRec

                                ' A lightweight polyline stores one elevation for all its
                                ' vertices, so this single assignment flattens it.
                                plRec.Elevation = pDblRez.Value

                            Case "Polyline2d"

                                Dim pdRec As Polyline2d = edRec

                                ' A 2D polyline likewise carries a single elevation for its plane
                                ' rather than a Z on each vertex.
                                pdRec.Elevation = pDblRez.Value

                            Case "Polyline3d"

                                Dim p3RecIt As Polyline3d = edRec

                                ' A 3D polyline has no shared elevation. Each vertex is a separate
                                ' object and is opened for write, locked layers included, before
                                ' its Z is replaced.
                                For Each idVtx As ObjectId In p3RecIt

                                    Dim p3Rec As PolylineVertex3d = txSm.GetObject(idVtx, OpenMode.ForWrite, False, True)

                                    p3Rec.Position = New Point3d(p3Rec.Position.X, p3Rec.Position.Y, pDblRez.Value)
                                Next

                            Case "PolygonMesh"

                                Dim pyRecIt As PolygonMesh = edRec

                                For Each pyId As ObjectId In pyRecIt

                                    Dim pyRec As Entity = txSm.GetObject(pyId, OpenMode.ForWrite, False, True)

                                    ' TryCast skips any child object that is not a
                                    ' PolygonMeshVertex, leaving it untouched.
                                    Dim pvRec As PolygonMeshVertex = TryCast(pyRec, PolygonMeshVertex)

                                    If pvRec IsNot Nothing Then
                                        pvRec.Position = New Point3d(pvRec.Position.X, pvRec.Position.Y, pDblRez.Value)
                                    End If
                                Next

                            Case "Region"

                                Dim rgRec As Region = edRec

                                Dim ptCen As Point3d = SupExtExtents3d.Center(rgRec.GeometricExtents)

                                Dim pt2 As Point3d = New Point3d(ptCen.X, ptCen.Y, pDblRez.Value)

                                Dim vec As Vector3d = ptCen.GetVectorTo(pt2)

                                rgRec.TransformBy(Matrix3d.Displacement(vec))

                            Case "Solid"

                                Dim soRec As Solid = edRec

                                For i As Integer = 0 To 3
                                    Dim ptOne As Point3d = soRec.GetPointAt(i)

                                    Dim ptTwo As Point3d = New Point3d(ptOne.X, ptOne.Y, pDblRez.Value)

                                    soRec.SetPointAt(i, ptTwo)
                                Next

                            Case "Spline"

                                Dim spRec As Spline = edRec

                                ' Fit points are handled first and control points afterwards. A
                                ' spline with no fit data has NumFitPoints equal to 0, so this
                                ' loop runs 0 To -1 and is skipped.
                                For ki = 0 To spRec.NumFitPoints - 1

                                    Dim pt1 As Point3d = spRec.GetFitPointAt(ki)

                                    Dim pt2 As New Point3d(pt1.X, pt1.Y, pDblRez.Value)

                                    spRec.SetFitPointAt(ki, pt2)
                                Next

                                ' Every control point is flattened as well, so a spline whose
                                ' shape comes only from control points still ends at the
                                ' elevation.
                                For ki = 0 To spRec.NumControlPoints - 1

                                    Dim pt1 As Point3d = spRec.GetControlPointAt(ki)

                                    Dim pt2 As New Point3d(pt1.X, pt1.Y, pDblRez.Value)

                                    spRec.SetControlPointAt(ki, pt2)
                                Next

                            Case "SubDMesh"

                                Dim smRec As SubDMesh = edRec

                                ' Mesh flattening is handed to SupExtMesh.Flatten together with
                                ' the chosen elevation.
                                SupExtMesh.Flatten(smRec, pDblRez.Value)

                            Case "Table"

                                Dim taRec As Table = edRec

                                ' A table is moved by its insertion Position only.
                                taRec.Position = New Point3d(taRec.Position.X, taRec.Position.Y, pDblRez.Value)

                            Case "FeatureControlFrame"

                                Dim tfRec As FeatureControlFrame = edRec

                                ' Geometric tolerance frames arrive as FeatureControlFrame and are
                                ' moved by their Location.
                                tfRec.Location = New Point3d(tfRec.Location.X, tfRec.Location.Y, pDblRez.Value)

                            Case "Trace"

                                Dim trRec As Trace = edRec

                                ' A Trace, like a Solid, has exactly four corner points, indexed 0
                                ' to 3.
                                For tk = 0 To 3
                                    Dim ptOne As Point3d = trRec.GetPointAt(tk)

                                    Dim ptTwo As Point3d = New Point3d(ptOne.X, ptOne.Y, pDblRez.Value)

                                    trRec.SetPointAt(tk, ptTwo)
                                Next

                            Case "DBText"

                                Dim dtRec As DBText = edRec

                                ' Single-line text is moved by its Position, which keeps its X and
                                ' Y.
                                dtRec.Position = New Point3d(dtRec.Position.X, dtRec.Position.Y, pDblRez.Value)

                        End Select

                    Next
                    ' One commit applies every flattened entity together, after all of them have
                    ' been edited.
                    txSm.Commit()
                End Using

            Else
                ' Reached only when the UCS check removed every selected object.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Objects Selected to Process !!!", True)
            End If
        End If

    End Sub

End Module
