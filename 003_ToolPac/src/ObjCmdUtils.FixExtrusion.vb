' Normalizes the extrusion direction (Normal) of selected 2D AutoCAD entities to world +Z while
' keeping their position in the drawing. Each selected entity with a nonzero normal follows one of
' two paths. When SupExtVector3d.IsInverted reports an inverted normal, the entity is edited in
' place and its points, angles or scale are written back afterwards. Otherwise its world points
' are collected into plpts. Those points then build a lightweight polyline or a 3D polyline that
' takes over the original's ObjectId, and the original is erased. All edits share one transaction
' that is committed after the loop.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors


Partial Public Module ObjCmdUtils


#Region "2D Utils"

    Public Sub FixExtrusion()

        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The warning is echoed before selection because tilted entities are replaced, not edited.
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Converts Non-Ortho Objects to 3dPolylines !!!", True)

        'fix inverted normals of arcs and circles
        Dim NumObjChanged As Integer = 0
        ' NumObjProcessed counts every entity with a nonzero normal. NumObjChanged counts only the
        ' entities replaced by a Polyline3d.
        Dim NumObjProcessed As Integer = 0

        Dim objFilterList As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        With objFilterList
            ' LWPOLYLINE reaches the Polyline branch and POLYLINE the Polyline2d branch. A
            ' POLYLINE of another class, such as Polyline3d, matches no branch, so plpts stays
            ' empty and it is left untouched.
            .Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.Start, "ARC,CIRCLE,INSERT,LINE,LWPOLYLINE,POINT,POLYLINE,SOLID,TEXT"))
        End With

        Dim objFilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(objFilterList.ToArray)

        Dim PROpt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(objFilter)
        ' A cancelled or empty selection exits before any transaction is started.
        If PROpt.Status <> PromptStatus.OK Then Exit Sub

        ' The Using block disposes the transaction. If an exception occurs before Commit, every
        ' edit in the loop is rolled back together.
        Dim Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

        Dim objID As ObjectId
        Dim objEnt As Autodesk.AutoCAD.DatabaseServices.Entity
        ' Bulges is filled only for Polyline2d entities. For every other type, an empty list
        ' reaches AddLwPolyline.
        Dim Bulges As New List(Of Double)
        Dim Closed As Boolean

        Using (Trans)

            For Each objID In PROpt.Value.GetObjectIds

                objEnt = Trans.GetObject(objID, OpenMode.ForRead, False)
                Closed = False
                ' Bulges, plpts and Closed are reset for each entity so that no points from the
                ' previous entity trigger a replacement.
                Bulges = New List(Of Double)
                Dim plpts As New List(Of Point3d)

                If TypeOf objEnt Is Arc Then
                    Dim EntObj As Autodesk.AutoCAD.DatabaseServices.Arc = objEnt
                    ' Entities with a zero normal are skipped and are not counted.
                    If Not EntObj.Normal.Equals(New Autodesk.AutoCAD.Geometry.Vector3d) Then
                        EntObj.UpgradeOpen()

                        If SupExtVector3d.IsInverted(EntObj.Normal) Then
                            'invert objects okay with negatives but not with X-Mirror (ok for the moment)
                            Dim P1 As Point3d = EntObj.Center
                            ' The inverted case swaps start and end angles, measured in XY from
                            ' the center. Example: with old start at world (0,1) and end at (1,0),
                            ' the new StartAngle is 0 and EndAngle is π/2, which traces the same
                            ' quarter counterclockwise from +Z.
                            Dim P2 As Point3d = EntObj.StartPoint
                            Dim P3 As Point3d = EntObj.EndPoint
                            EntObj.Normal = New Vector3d(0, 0, 1)
                            EntObj.StartAngle = P1.To2d.GetVectorTo(P3.To2d).Angle
                            EntObj.EndAngle = P1.To2d.GetVectorTo(P2.To2d).Angle
                        Else
                            ' A tilted arc is rebuilt through its start, middle and end points.
                            ' Points receives Radius*0.001, e.g. 0.05 for radius 50. The exact
                            ' endpoints are then added at both ends of the list.
                            Dim Arc3D As New Autodesk.AutoCAD.Geometry.CircularArc3d(EntObj.StartPoint, SupExtArc.MidPoint(EntObj), EntObj.EndPoint)
                            plpts = Arc3D.Points(EntObj.Radius * 0.001)
                            plpts.Insert(0, EntObj.StartPoint)
                            plpts.Add(EntObj.EndPoint)
                        End If

                        NumObjProcessed = NumObjProcessed + 1
                    End If

                ElseIf TypeOf objEnt Is BlockReference Then
                    Dim EntObj As BlockReference = objEnt
                    If Not EntObj.Normal.Equals(New Vector3d) Then
                        EntObj.UpgradeOpen()

                        If SupExtVector3d.IsInverted(EntObj.Normal) Then
                            Dim P1 As Point3d = EntObj.Position
                            Dim R1 As Double = EntObj.Rotation
                            ' After the normal is set, position is restored, Y and Z scale are
                            ' negated and rotation becomes π − R. Example: a rotation of π/6
                            ' becomes 5π/6.
                            Dim S1 As Scale3d = EntObj.ScaleFactors
                            EntObj.Normal = New Vector3d(0, 0, 1)
                            EntObj.Position = P1
                            EntObj.ScaleFactors = New Scale3d(S1.X, -S1.Y, -S1.Z)
                            EntObj.Rotation = Math.PI - R1
                        End If
                        NumObjProcessed = NumObjProcessed + 1
                    End If

                ElseIf TypeOf objEnt Is Circle Then
                    Dim EntObj As Circle = objEnt
                    If Not EntObj.Normal.Equals(New Vector3d) Then
                        EntObj.UpgradeOpen()
                        ' Only a circle that is not inverted is sampled. In both cases the normal
                        ' is then forced to +Z, and a sampled circle is replaced afterwards.
                        If SupExtVector3d.IsInverted(EntObj.Normal) = False Then
                            Dim Arc3D As New Autodesk.AutoCAD.Geometry.CircularArc3d(EntObj.Center, EntObj.Normal, EntObj.Radius)
                            plpts = Arc3D.Points(EntObj.Radius * 0.001)
                        End If
                        EntObj.Normal = New Vector3d(0, 0, 1)
                        NumObjProcessed = NumObjProcessed + 1
                    End If

                ElseIf TypeOf objEnt Is Line Then
                    Dim EntObj As Line = objEnt
                    If Not EntObj.Normal.Equals(New Vector3d) Then 'vector not null
                        EntObj.UpgradeOpen()
                        If SupExtVector3d.IsInverted(EntObj.Normal) Then
                            ' Start and end points are captured in world coordinates and
                            ' reassigned after the normal change so that the line keeps its
                            ' location. A tilted line contributes only its two endpoints.
                            Dim P1 As Point3d = EntObj.StartPoint
                            Dim P2 As Point3d = EntObj.EndPoint
                            EntObj.Normal = New Vector3d(0, 0, 1)
                            EntObj.StartPoint = P1
                            EntObj.EndPoint = P2
                        Else
                            plpts.Insert(0, EntObj.StartPoint)
                            plpts.Add(EntObj.EndPoint)
                        End If
                        EntObj.Normal = New Vector3d(0, 0, 1)
                        NumObjProcessed = NumObjProcessed + 1
                    End If

                ElseIf TypeOf objEnt Is DBPoint Then
                    Dim EntObj As DBPoint = objEnt
                    If Not EntObj.Normal.Equals(New Vector3d) Then
                        EntObj.UpgradeOpen()
                        If SupExtVector3d.IsInverted(EntObj.Normal) Then
                            Dim P1 As Point3d = EntObj.Position
                            EntObj.Normal = New Vector3d(0, 0, 1)
                            EntObj.Position = P1
                        End If
                        NumObjProcessed = NumObjProcessed + 1
                    End If

                ElseIf TypeOf objEnt Is Polyline Then
                    Dim EntObj As Polyline = objEnt
                    If Not EntObj.Normal.Equals(New Vector3d) Then
                        EntObj.UpgradeOpen()
                        ' Vertices are read as world 3D points before the normal changes, because
                        ' later reads would use the new plane.
                        Dim vtcs As New List(Of Vertex3d)
                        Dim vtx As Integer
                        For vtx = 0 To EntObj.NumberOfVertices - 1
                            vtcs.Add(New Vertex3d(EntObj.GetPoint3dAt(vtx), EntObj.GetBulgeAt(vtx)))
                        Next
                        ' The bulged outline is sampled now for the same reason. It is used only
                        ' if the polyline turns out not to be flat.
                        Dim bpts As List(Of Point3d) = If(EntObj.HasBulges, SupExtEntity.Points(EntObj, -1), Nothing)
                        EntObj.Normal = New Vector3d(0, 0, 1)
                        For y As Integer = 0 To EntObj.NumberOfVertices - 1
                            ' Each vertex gets the XY of its old world point and its old bulge. Z
                            ' is carried by Elevation or by the replacement.
                            EntObj.SetPointAt(y, vtcs(y).Point.To2D)
                            EntObj.SetBulgeAt(y, vtcs(y).Bulge)
                        Next
                        If vtcs.Points.IsFlat(2) Then
                            ' A polyline that passes the IsFlat(2) check is kept and gets an
                            ' elevation from the first vertex's Z passed through RoundTo(2). A
                            ' non-flat one passes its points and closed flag to the replacement
                            ' step.
                            EntObj.Elevation = vtcs(0).Point.Z.RoundTo(2)
                        Else
                            'set flag to create a closed poly 3d only if vertex flat
                            If EntObj.HasBulges Then
                                plpts = bpts
                            Else
                                plpts = vtcs.Points
                            End If
                            Closed = EntObj.Closed
                        End If
                        NumObjProcessed = NumObjProcessed + 1
                    End If

                ElseIf TypeOf objEnt Is Polyline2d Then
                    Dim EntObj As Polyline2d = objEnt
                    ' A Polyline2d is never upgraded or given a new normal. It is always rebuilt
                    ' from its non-erased vertices.
                    If Not EntObj.Normal.Equals(New Vector3d) Then
                        Dim objVrtxID As ObjectId
                        Dim objVrtx As Vertex2d
                        For Each objVrtxID In EntObj
                            If objVrtxID.IsErased = False Then
                                ' Vertices open through the active top transaction, read-only,
                                ' since only their bulge and position are needed.
                                objVrtx = objVrtxID.GetObject(OpenMode.ForRead)
                                Bulges.Add(objVrtx.Bulge)
                                plpts.Add(objVrtx.Position)
                            End If
                        Next
                        Closed = EntObj.Closed
                        NumObjProcessed = NumObjProcessed + 1
                    End If

                ElseIf TypeOf objEnt Is Solid Then
                    Dim EntObj As Solid = objEnt
                    If Not EntObj.Normal.Equals(New Vector3d) Then 'vector not null
                        EntObj.UpgradeOpen()
                        If SupExtVector3d.IsInverted(EntObj.Normal) Then
                            ' The four corners are captured before the normal changes and written
                            ' back afterwards so that the solid keeps its shape and place.
                            Dim P1 As New List(Of Point3d)
                            For i As Integer = 0 To 3
                                P1.Add(EntObj.GetPointAt(CType(i, Int16)))
                            Next
                            EntObj.Normal = New Vector3d(0, 0, 1)
                            For i As Integer = 0 To 3
                                EntObj.SetPointAt(CType(i, Int16), P1(i))
                            Next
                        End If
                        NumObjProcessed = NumObjProcessed + 1
                    End If

                ElseIf TypeOf objEnt Is DBText Then
                    Dim EntObj As DBText = objEnt
                    If Not EntObj.Normal.Equals(New Vector3d) Then
                        EntObj.UpgradeOpen()
                        If SupExtVector3d.IsInverted(EntObj.Normal) Then
                            Dim pt As Point3d = EntObj.Position
                            ' Both points are reassigned because either can set the text's
                            ' location, depending on its alignment.
                            Dim alnpt As Point3d = EntObj.AlignmentPoint
                            EntObj.Normal = New Vector3d(0, 0, 1)
                            EntObj.Position = pt
                            EntObj.AlignmentPoint = alnpt
                        End If
                        NumObjProcessed = NumObjProcessed + 1
                    End If

                End If

                'Generate 3d polylines from 2D entities with extrusion
                If plpts.Count > 0 Then
                    ' The replacement goes into the same block record (model space, paper space or
                    ' a block) that owns the original.
                    Dim brObjID As ObjectId = objEnt.BlockId
                    Dim BlockRec As BlockTableRecord = brObjID.GetObject(OpenMode.ForWrite)
                    If plpts.IsFlat(2) Then
                        SupExtPoint3d.Flatten(plpts, plpts(0).Z.RoundTo(2))
                        ' In the flat branch, points are flattened to the rounded Z of the first
                        ' point and an LwPolyline is added. This branch does not increment
                        ' NumObjChanged.
                        Dim NewPly As Autodesk.AutoCAD.DatabaseServices.Polyline = SupExtBlockRec.AddLwPolyline(BlockRec, plpts, Bulges)
                        NewPly.Closed = Closed
                        ' SwapIdWith gives the new entity the original's ObjectId, together with
                        ' its XData and extension dictionary, so existing references now resolve
                        ' to the replacement.
                        NewPly.SwapIdWith(objEnt.ObjectId, True, True)
                    Else
                        ' A non-flat point list becomes a simple Polyline3d. It takes the
                        ' original's layer, color and other common properties through
                        ' SetPropertiesFrom.
                        Dim newpl3d As New Autodesk.AutoCAD.DatabaseServices.Polyline3d(Poly3dType.SimplePoly, plpts.ToCollection, Closed)
                        newpl3d.SetPropertiesFrom(objEnt)
                        BlockRec.AppendEntity(newpl3d)
                        Trans.AddNewlyCreatedDBObject(newpl3d, True)
                        newpl3d.SwapIdWith(objEnt.ObjectId, True, True)
                        NumObjChanged = NumObjChanged + 1
                    End If
                    ' A Polyline2d is still open for read at this point, and Erase needs it open
                    ' for write.
                    If Not objEnt.IsWriteEnabled Then objEnt.UpgradeOpen()
                    objEnt.Erase()

                End If

                Next
            Trans.Commit()
        End Using

        ' The summary reports both counters. The converted count excludes flat LwPolyline
        ' replacements.
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                     "DS> Total of (" & NumObjProcessed & ") Objects Processed, (" & _
                                     NumObjChanged & ") Objects Converted to 3dPolylines.", True)

    End Sub


#End Region


#Region "3D utils"

#End Region


End Module
