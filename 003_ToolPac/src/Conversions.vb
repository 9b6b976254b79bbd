' Converts selected drawing entities into other entity types: regions to polylines, TEXT to
' attribute definitions or MText, classic leaders to multileaders, TEXT/MTEXT to multileaders,
' linear entities to classic leaders with MText, and 2D solids to polylines or faces. Each command
' prompts through ActEdt, opens one transaction on ActDbs, builds new entities that copy
' properties and geometry from the source, appends each one to a block table record and registers
' it with the transaction, erases the source, and then commits. An Exit Sub or exception inside
' the Using block disposes the transaction uncommitted, so the drawing keeps none of that
' command's changes. Helpers from other modules supply text rectangle corners, distances, polar
' points and progress reporting.
Option Explicit On
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Module Conversions
    ''' <summary>
    ''' Replaces each selected region with the objects returned by SupExtRegion.ToPolylines, and
    ''' always places them in model space.
    ''' </summary>
    Sub RegionToPoly()
        SetCommandHelp(ActEdt, "")
        Dim flt As SelectionFilter, res As Generic.List(Of TypedValue) = New Generic.List(Of TypedValue)
        With res
            ' DXF group code 0 matches the entity type name, so the selection can only contain
            ' REGION entities.
            .Add(New TypedValue(0, "REGION"))
        End With
        flt = New SelectionFilter(res.ToArray)
        Dim PromptRez As PromptSelectionResult = ActEdt.GetSelection(flt)
        ' A cancelled or empty selection leaves before any transaction is opened.
        If PromptRez.Status <> PromptStatus.OK Then Exit Sub
        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Open the Block table for read
            Dim acBlkTbl As BlockTable = DirectCast(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
            ' Model space is opened here instead of CurrentSpaceId, so regions picked in a paper
            ' space layout get their replacements in model space.
            Dim acBlkTblRec As BlockTableRecord = DirectCast(acBlkTbl(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite), BlockTableRecord)
            Dim LstIds() As ObjectId
            LstIds = PromptRez.Value.GetObjectIds
            For Each acObjId As ObjectId In LstIds
                ' Open the selected object for write
                Dim acRegion As Region = DirectCast(acObjId.GetObject(OpenMode.ForWrite), Region)

                If Not (acRegion Is Nothing) Then
                    ' Add the new object to the block table record and the transaction
                    Dim ColObjs As DBObjectCollection = SupExtRegion.ToPolylines(acRegion)
                    ' Each returned object is appended to the block table record before
                    ' AddNewlyCreatedDBObject registers it with the transaction, and this happens
                    ' before the region is erased.
                    For Each dbo As DBObject In ColObjs
                        acBlkTblRec.AppendEntity(dbo)
                        acTrans.AddNewlyCreatedDBObject(dbo, True)
                    Next
                    acRegion.Erase()
                End If
            Next
            ' Save the new object to the database
            acTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Converts one DBText into an attribute definition whose tag, prompt and default value all
    ''' equal the entered tag, and copies layer, color, style, height, rotation and justification
    ''' from the text.
    ''' </summary>
    Sub TextToAttDef()
        'the selected Text will only be converted if the entered Tag is a valid att.Tag
        Dim PntOb As PromptEntityOptions
        SetCommandHelp(ActEdt, "")
        PntOb = New PromptEntityOptions(vbCrLf & "DS> Text Object:")
        PntOb.SetRejectMessage(vbCrLf + "Select only TEXT objects !!!")
        PntOb.AddAllowedClass(GetType(DBText), True)
        Dim EntRes3 As PromptEntityResult = ActEdt.GetEntity(PntOb)
        If EntRes3.Status <> PromptStatus.OK Then Exit Sub
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord = AcTrans.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Using OldText As DBText = AcTrans.GetObject(EntRes3.ObjectId, OpenMode.ForWrite)
                Dim PromptStrOptions As New PromptStringOptions(vbCrLf & "DS> Tag Name:")
                PromptStrOptions.AllowSpaces = False
                ' AllowSpaces is False, so the offered default is the text with its spaces
                ' removed; for example "PART NO" proposes "PARTNO".
                PromptStrOptions.DefaultValue = OldText.TextString.Replace(" ", "")
                Dim PromptStrResult As PromptResult = ActEdt.GetString(PromptStrOptions)
                ' Leaving here disposes the transaction uncommitted, so the text stays unchanged.
                If PromptStrResult.Status <> PromptStatus.OK Then Exit Sub
                Dim NewAttTag As String = PromptStrResult.StringResult
                ' If SupExtStrings.IsValid rejects the tag, Commit is never reached, the text is
                ' kept and no message is shown.
                If SupExtStrings.IsValid(NewAttTag) Then
                    Using NewAtt As New AttributeDefinition
                        NewAtt.SetDatabaseDefaults()
                        NewAtt.Color = OldText.Color
                        NewAtt.Layer = OldText.Layer
                        NewAtt.Prompt = NewAttTag
                        NewAtt.Rotation = OldText.Rotation
                        NewAtt.Tag = NewAttTag
                        NewAtt.TextStyleId = OldText.TextStyleId
                        NewAtt.TextString = NewAttTag
                        NewAtt.Position = OldText.Position
                        NewAtt.Height = OldText.Height
                        NewAtt.HorizontalMode = OldText.HorizontalMode
                        NewAtt.VerticalMode = OldText.VerticalMode
                        ' Left/baseline text is placed by Position alone. Every other
                        ' justification also needs AlignmentPoint, so it is copied only in those
                        ' cases.
                        If NewAtt.HorizontalMode <> TextHorizontalMode.TextLeft OrElse NewAtt.VerticalMode <> TextVerticalMode.TextBase Then
                            NewAtt.AlignmentPoint = OldText.AlignmentPoint
                        End If
                        acBlkTblRec.AppendEntity(NewAtt)
                        AcTrans.AddNewlyCreatedDBObject(NewAtt, True)
                    End Using

                    ' The text is erased only after the new definition has been appended, so both
                    ' changes commit together.
                    OldText.Erase()
                    AcTrans.Commit()
                End If
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Replaces each selected classic leader with a multileader. The text is the leader's own MText
    ''' annotation, or else the closest unused MText near the leader's last vertex, or else the text
    ''' "???". The leader and any adopted MText are then erased.
    ''' </summary>
    Sub LeaderToMleader()
        SetCommandHelp(ActEdt, "")
        Dim flt As SelectionFilter, res As Generic.List(Of TypedValue) = New Generic.List(Of TypedValue)
        With res
            .Add(New TypedValue(0, "LEADER"))
        End With
        flt = New SelectionFilter(res.ToArray)
        Dim Filter As SelectionFilter
        Dim PromptSelRez As PromptSelectionResult = ActEdt.GetSelection(flt)
        If PromptSelRez.Status <> PromptStatus.OK Then Exit Sub
        Dim AcSelSetFilter(0) As TypedValue
        AcSelSetFilter(0) = New TypedValue(DxfCode.Start, "MTEXT")
        Filter = New SelectionFilter(AcSelSetFilter)
        ' Every MText in the drawing becomes a candidate for leaders that have no MText
        ' annotation; if none exist, LstObjIdsB stays empty and those leaders get "???".
        Dim PromptSelRez2 As PromptSelectionResult = ActEdt.SelectAll(Filter)

        Dim ColObjIds As List(Of ObjectId)
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord = AcTrans.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim LstObjIdsA As List(Of ObjectId) = New List(Of ObjectId)(PromptSelRez.Value.GetObjectIds)
            Dim LstObjIdsB As List(Of ObjectId) = New List(Of ObjectId)
            If PromptSelRez2.Status = PromptStatus.OK Then LstObjIdsB.AddRange(PromptSelRez2.Value.GetObjectIds)
            Dim Ldr As Leader
            ' The progress count is the number of selected leaders, and each loop pass bumps it
            ' once.
            ProgressInit(ActEdt, "Processing: ", LstObjIdsA.Count)
            For Each ObjId In LstObjIdsA
                Ldr = AcTrans.GetObject(ObjId, OpenMode.ForWrite)
                Dim ObjIdAr(0) As ObjectId
                ObjIdAr(0) = Ldr.ObjectId
                ' ColObjIds lists what is erased once the multileader exists: first the leader
                ' itself, then any MText it adopts.
                ColObjIds = New List(Of ObjectId)(ObjIdAr)
                ' This default MText is the placeholder; if the leader has no MText annotation,
                ' its default text height also sets the search radius below.
                Dim Text As MText = New MText
                Text.SetDatabaseDefaults()
                Text.Contents = "\A1;"
                If Ldr.Annotation.IsValid AndAlso Ldr.Annotation.ObjectClass.DxfName = "MTEXT" Then
                    ' The last argument forces the open on locked layers, so annotations on locked
                    ' layers can still be reused and erased.
                    Text = AcTrans.GetObject(Ldr.Annotation, OpenMode.ForWrite, False, True)
                    ' Removing the adopted MText from the candidates stops a later leader's search
                    ' from claiming it a second time.
                    LstObjIdsB.Remove(Ldr.Annotation)
                    ColObjIds.Add(Ldr.Annotation)
                End If
                ' The placeholder "\A1;" set above survives only when the leader has no valid
                ' MText annotation, so it marks that a nearby MText must be searched for. An annotation
                ' whose contents are exactly "\A1;" also takes this path.
                If Text.Contents = "\A1;" Then
                    Dim TextId As ObjectId = ObjectId.Null, TextDist As Double = Double.MaxValue
                    ' For example, a text height of 2.5 gives a radius of 6.25, and a rectangle
                    ' corner of an MText must lie closer than that to the leader's last vertex.
                    Dim RadiusSearch As Double = Text.TextHeight * 2.5
                    Dim PntXYZa As PointXYZ = P3D2XYZ(Ldr.LastVertex)
                    Dim TextDistTest As Double
                    For Each Id As ObjectId In LstObjIdsB
                        Dim MTextTemp As MText = AcTrans.GetObject(Id, OpenMode.ForRead)
                        Dim ColRes As Generic.List(Of PointXYZ) = GenOther.MtextRectangleX(MTextTemp)
                        For Each PntXYZc As PointXYZ In ColRes
                            TextDistTest = GenMath.DistanceX(PntXYZa, PntXYZc, False)
                            ' Among corners inside the radius, the nearest one wins. Because the
                            ' test is a strict less-than, a tie keeps the MText found first.
                            If TextDistTest < RadiusSearch AndAlso TextDistTest < TextDist Then
                                TextId = Id
                                TextDist = TextDistTest
                            End If
                        Next
                    Next

                    If Not TextId.IsNull Then
                        Text = AcTrans.GetObject(TextId, OpenMode.ForWrite, False, True)
                        LstObjIdsB.Remove(TextId)
                        ColObjIds.Add(TextId)
                    Else
                        ' Even with no nearby MText the multileader is still created, showing
                        ' "???" so the gap is visible in the drawing.
                        Text.Contents = "???"
                    End If
                End If
                Using MLdr As MLeader = New MLeader
                    MLdr.SetDatabaseDefaults()
                    Dim IndexLeader As Integer = MLdr.AddLeader()
                    Dim IndexLeadLine As Integer = MLdr.AddLeaderLine(IndexLeader)

                    Dim ColPoints As List(Of PointXYZ)
                    ' Corner indexes 0 to 3 of the text rectangle are used below, so
                    ' MtextRectangleX must return at least four points.
                    ColPoints = GenOther.MtextRectangleX(Text)
                    Dim P As Point3d = Ldr.StartPoint
                    Dim PntXYZa As PointXYZ = P3D2XYZ(P), PntXYZb As PointXYZ
                    Dim PntXYZc As PointXYZ

                    ' Read after SetDatabaseDefaults, so the dogleg length and landing gap come
                    ' from the multileader defaults.
                    Dim Dist As Double = MLdr.DoglegLength + MLdr.LandingGap
                    ' If corner 1 is nearer the arrow start than corner 2, the landing sits at the
                    ' midpoint of edge 0-1. It is pushed out by Dist along the direction from
                    ' corner 2 to corner 1, and the dogleg points along +X. Otherwise edge 2-3 is
                    ' used, the direction runs from corner 1 to corner 2, and the dogleg points
                    ' along -X.
                    If GenMath.DistanceX(ColPoints(1), PntXYZa, False) < GenMath.DistanceX(ColPoints(2), PntXYZa, False) Then
                        PntXYZc = P3D2XYZ(HalfWayTo(XYZ2P3D(ColPoints(0)), XYZ2P3D(ColPoints(1))))
                        PntXYZb = GenMath.PntPolarX(PntXYZc, GenMath.AzimuthX(ColPoints(2), ColPoints(1)), Dist)
                        MLdr.SetDogleg(IndexLeader, Vector3d.XAxis)
                    Else
                        PntXYZc = P3D2XYZ(HalfWayTo(XYZ2P3D(ColPoints(2)), XYZ2P3D(ColPoints(3))))
                        PntXYZb = GenMath.PntPolarX(PntXYZc, GenMath.AzimuthX(ColPoints(1), ColPoints(2)), Dist)
                        MLdr.SetDogleg(IndexLeader, Vector3d.XAxis.MultiplyBy(-1))
                    End If
                    Dim PB As Point3d = XYZ2P3D(PntXYZb)

                    MLdr.AddFirstVertex(IndexLeadLine, P)
                    MLdr.AddLastVertex(IndexLeadLine, PB)
                    MLdr.MText = Text
                    acBlkTblRec.AppendEntity(MLdr)
                    AcTrans.AddNewlyCreatedDBObject(MLdr, True)
                    ' The placeholder MText was never appended to the database, so it is never in
                    ' this list; only the leader and any MText it adopted are erased, forced open
                    ' even on locked layers.
                    For Each ObjId2 In ColObjIds
                        Dim EntTemp As Entity = AcTrans.GetObject(ObjId2, OpenMode.ForWrite, False, True)
                        EntTemp.Erase()
                    Next
                End Using
                Text.Dispose()
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
            ' A single commit covers all leaders, so an exception on any one leader discards the
            ' whole batch.
            AcTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Turns one TEXT or MTEXT into a multileader with its arrow at a picked point, and places the
    ''' landing with the same corner test as LeaderToMleader.
    ''' </summary>
    Sub TextToLeader()
        Dim PntOb As PromptEntityOptions
        PntOb = New PromptEntityOptions(vbCrLf & "DS> Select Text/Mtext Object:")
        PntOb.SetRejectMessage(vbCrLf + "Select only TEXT/MTEXT objects !!!")
        PntOb.AddAllowedClass(GetType(DBText), True)
        PntOb.AddAllowedClass(GetType(MText), True)
        Dim EntRes3 As PromptEntityResult = ActEdt.GetEntity(PntOb)
        If EntRes3.Status <> PromptStatus.OK Then Exit Sub
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim pRes As PromptPointResult = ActEdt.GetPoint(vbLf + "DS> Arrow Point")
        If pRes.Status <> PromptStatus.OK Then Exit Sub
        ' GetPoint returns UCS coordinates; transforming by the current UCS matrix gives the world
        ' coordinates the database stores.
        Dim StartPt As Point3d = pRes.Value.TransformBy(ActEdt.CurrentUserCoordinateSystem)
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord = AcTrans.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim TextTemp As MText = New MText
            ' The two True flags open the entity even if it is erased or on a locked layer.
            Dim EntTemp As Entity = AcTrans.GetObject(EntRes3.ObjectId, OpenMode.ForWrite, True, True)
            If TypeOf EntTemp Is MText Then
                TextTemp = EntTemp
            ElseIf TypeOf EntTemp Is DBText Then
                Dim DbTextTemp As DBText = EntTemp
                ' A DBText is first copied into the new TextTemp by MtextFromTextX; an MText is
                ' used as is.
                MtextFromTextX(DbTextTemp, TextTemp)
            End If
            Dim PntXYZa As PointXYZ = P3D2XYZ(StartPt), PntXYZb As PointXYZ
            Dim ColPoints As Generic.List(Of PointXYZ)
            ColPoints = GenOther.MtextRectangleX(TextTemp)
            Dim NewEnt As MLeader = New MLeader
            Dim IndexLeader As Integer, IndexVertex As Integer
            NewEnt.SetDatabaseDefaults()
            IndexLeader = NewEnt.AddLeader()
            IndexVertex = NewEnt.AddLeaderLine(IndexLeader)
            Dim PntXYZc As PointXYZ
            Dim Dist As Double = NewEnt.DoglegLength + NewEnt.LandingGap
            If GenMath.DistanceX(ColPoints(1), PntXYZa, False) < GenMath.DistanceX(ColPoints(2), PntXYZa, False) Then
                PntXYZc = P3D2XYZ(HalfWayTo(XYZ2P3D(ColPoints(0)), XYZ2P3D(ColPoints(1))))
                PntXYZb = GenMath.PntPolarX(PntXYZc, GenMath.AzimuthX(ColPoints(2), ColPoints(1)), Dist)
                NewEnt.SetDogleg(IndexLeader, Vector3d.XAxis)
            Else
                PntXYZc = P3D2XYZ(HalfWayTo(XYZ2P3D(ColPoints(2)), XYZ2P3D(ColPoints(3))))
                PntXYZb = GenMath.PntPolarX(PntXYZc, GenMath.AzimuthX(ColPoints(1), ColPoints(2)), Dist)
                NewEnt.SetDogleg(IndexLeader, Vector3d.XAxis.MultiplyBy(-1))
            End If
            Dim PntEnd As Point3d = XYZ2P3D(PntXYZb)
            NewEnt.AddFirstVertex(IndexVertex, StartPt)
            NewEnt.AddLastVertex(IndexVertex, PntEnd)
            NewEnt.MText = TextTemp

            acBlkTblRec.AppendEntity(NewEnt)
            AcTrans.AddNewlyCreatedDBObject(NewEnt, True)
            ' The source text is erased only after the multileader has been appended and
            ' registered.
            EntTemp.Erase()
            AcTrans.Commit()
            TextTemp.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' Replaces one arc, line, mline, polyline or spline with a classic leader that follows its
    ''' points, annotated by a new MText holding the entered text.
    ''' </summary>
    Sub LinearToLeader()
        SetCommandHelp(ActEdt, "")
        Dim PntOb As PromptEntityOptions
        PntOb = New PromptEntityOptions(vbCrLf & "DS> Linear Object to Convert:")
        PntOb.SetRejectMessage(vbCrLf + "Select only supported objects !!!")
        PntOb.AddAllowedClass(GetType(Arc), True)
        PntOb.AddAllowedClass(GetType(Line), True)
        PntOb.AddAllowedClass(GetType(Mline), True)
        PntOb.AddAllowedClass(GetType(Polyline), True)
        PntOb.AddAllowedClass(GetType(Spline), True)

        Dim PtRes As PromptEntityResult = ActEdt.GetEntity(PntOb)
        If PtRes.Status <> PromptStatus.OK Then Exit Sub
        Dim PromptOptions As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Leader Text:")
        Dim PromptText As PromptResult = ActEdt.GetString(PromptOptions)
        If PromptText.Status <> PromptStatus.OK Then Exit Sub
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord = AcTrans.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim ColPoints As List(Of Point3d)
            Dim Sent As Entity
            Dim IdT As ObjectId = PtRes.ObjectId
            Sent = IdT.GetObject(OpenMode.ForWrite)
            ' The vertices come from SupExtEntity.GetPoints in order; the first and last points
            ' decide which side the text goes on, and all of them become leader vertices.
            ColPoints = SupExtEntity.GetPoints(Sent)
            Dim PntA As Point3d = ColPoints(0)
            Dim PntB As Point3d = ColPoints(ColPoints.Count - 1)
            Dim MTxt As MText = New MText
            MTxt.SetDatabaseDefaults()
            ' If the end point lies to the right of the start, the text attaches MiddleLeft and is
            ' offset from the end by half the default text height at angle 0; otherwise it
            ' attaches MiddleRight with angle 270.
            If PntB.X > PntA.X Then
                MTxt.Attachment = AttachmentPoint.MiddleLeft
                MTxt.Location = SupGenMath.PntPolar(PntB, 0, MTxt.TextHeight * 0.5, Double.MinValue)
            Else
                MTxt.Attachment = AttachmentPoint.MiddleRight
                MTxt.Location = SupGenMath.PntPolar(PntB, 270, MTxt.TextHeight * 0.5, Double.MinValue)
            End If
            MTxt.SetContents(PromptText.StringResult)
            ' A width of zero stops the MText from wrapping, so each line stays as long as its
            ' content.
            MTxt.Width = 0.0#
            acBlkTblRec.AppendEntity(MTxt)
            AcTrans.AddNewlyCreatedDBObject(MTxt, True)
            Dim NewLeader As Leader = New Leader
            NewLeader.SetDatabaseDefaults()
            NewLeader.Dimscale = ActDbs.Dimscale
            For Each PntC As Point3d In ColPoints
                NewLeader.AppendVertex(PntC)
            Next
            NewLeader.HasArrowHead = True
            ' Layer, color and the other common entity properties are copied from the source
            ' entity.
            NewLeader.SetPropertiesFrom(Sent)
            acBlkTblRec.AppendEntity(NewLeader)
            AcTrans.AddNewlyCreatedDBObject(NewLeader, True)
            ' The annotation is linked only after both entities are in the database.
            ' EvaluateLeader then recomputes the leader geometry against the MText.
            NewLeader.Annotation = MTxt.ObjectId
            NewLeader.EvaluateLeader()
            ' Swapping ids and handles gives the new leader the source's identity, so anything
            ' that referenced the old entity now finds the leader. The object erased next then
            ' carries only the leader's former id.
            Sent.SwapIdWith(NewLeader.ObjectId, True, True)
            Sent.Erase()
            AcTrans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Replaces each selected TEXT entity with an MText built by MtextFromTextX in the current
    ''' space.
    ''' </summary>
    Sub TextToMtext()
        SetCommandHelp(ActEdt, "")
        Dim flt As SelectionFilter, res As Generic.List(Of TypedValue) = New Generic.List(Of TypedValue)
        With res
            .Add(New TypedValue(0, "TEXT"))
        End With
        flt = New SelectionFilter(res.ToArray)

        Dim PromptSelRez As PromptSelectionResult = ActEdt.GetSelection(flt)
        If PromptSelRez.Status <> PromptStatus.OK Then Exit Sub
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord = AcTrans.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim LstObjIdsA() As ObjectId = PromptSelRez.Value.GetObjectIds
            For Each ObjId As ObjectId In LstObjIdsA
                Dim OldText As DBText = AcTrans.GetObject(ObjId, OpenMode.ForWrite)
                Using NewText As MText = New MText
                    MtextFromTextX(OldText, NewText)
                    acBlkTblRec.AppendEntity(NewText)
                    AcTrans.AddNewlyCreatedDBObject(NewText, True)
                End Using
                ' Each TEXT is erased right after its MText is registered, and one commit at the
                ' end covers the whole selection.
                OldText.Erase()
            Next
            AcTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Converts each selected 2D SOLID into either a closed lightweight polyline or a 3D face,
    ''' depending on CnvOpt, and erases the solid.
    ''' </summary>
    Public Sub SolidToOther(ByVal CnvOpt As Integer)
        'Cnv = 1=Polyline
        '      2=Face

        SetCommandHelp(ActEdt, "")
        Dim flt As SelectionFilter, res As Generic.List(Of TypedValue) = New Generic.List(Of TypedValue)
        With res
            .Add(New TypedValue(0, "SOLID"))
        End With
        flt = New SelectionFilter(res.ToArray)

        Dim PromptSelRez As PromptSelectionResult = ActEdt.GetSelection(flt)
        If PromptSelRez.Status <> PromptStatus.OK Then Exit Sub
        Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim acBlkTblRec As BlockTableRecord = AcTrans.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
            Dim LstObjIdsA() As ObjectId = PromptSelRez.Value.GetObjectIds
            Dim TempSolid As Solid
            ProgressInit(ActEdt, "Processing: ", LstObjIdsA.Length)
            For Each ObjId As ObjectId In LstObjIdsA
                TempSolid = AcTrans.GetObject(ObjId, OpenMode.ForWrite)
                Select Case CnvOpt
                    Case 1
                        Using polyTemp As New Polyline(4)
                            polyTemp.SetDatabaseDefaults()
                            ' A SOLID stores its third and fourth corners in crossed order, so
                            ' adding the points as 0, 1, 3, 2 traces the outline without a
                            ' self-crossing bow tie.
                            polyTemp.AddVertexAt(0, TempSolid.GetPointAt(0).To2D, 0, 0, 0)
                            polyTemp.AddVertexAt(1, TempSolid.GetPointAt(1).To2D, 0, 0, 0)
                            polyTemp.AddVertexAt(2, TempSolid.GetPointAt(3).To2D, 0, 0, 0)
                            polyTemp.AddVertexAt(3, TempSolid.GetPointAt(2).To2D, 0, 0, 0)
                            polyTemp.Layer = TempSolid.Layer
                            polyTemp.Color = TempSolid.Color
                            polyTemp.Closed = True
                            ' To2D drops Z, and elevation 0 puts the outline in the XY plane
                            ' whatever the solid's height was.
                            polyTemp.Elevation = 0.0#
                            acBlkTblRec.AppendEntity(polyTemp)
                            AcTrans.AddNewlyCreatedDBObject(polyTemp, True)
                        End Using
                    Case 2
                        ' The face takes the same 0, 1, 3, 2 corner order, and the four True flags
                        ' make all of its edges visible.
                        Using FaceTemp As New Face(TempSolid.GetPointAt(0), TempSolid.GetPointAt(1), TempSolid.GetPointAt(3), TempSolid.GetPointAt(2), True, True, True, True)
                            FaceTemp.SetDatabaseDefaults()
                            FaceTemp.LayerId = TempSolid.LayerId
                            FaceTemp.Color = TempSolid.Color
                            acBlkTblRec.AppendEntity(FaceTemp)
                            AcTrans.AddNewlyCreatedDBObject(FaceTemp, True)
                        End Using
                End Select
                ' The solid is erased after the new entity is registered, and progress advances
                ' once per solid.
                TempSolid.Erase()
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)
            AcTrans.Commit()
        End Using
    End Sub
End Module
