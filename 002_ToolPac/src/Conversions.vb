' Editor commands that replace selected drawing entities with converted ones, each inside one
' transaction. The conversions are single-line text to an attribute definition, text to MTEXT,
' regions to the curves from Region.ToPolylines, and 2D SOLID entities to closed polylines or 3D
' faces. Each command prompts through ActEdt and opens the target block table record for write. It
' then appends each new entity, registers it with AddNewlyCreatedDBObject and erases the source.
' Nothing is written unless the final Commit is reached, so a cancelled prompt or a skipped step
' leaves the drawing unchanged.
Imports System.Collections.Generic
Imports System.Text
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput
Imports IntelliCAD.GraphicsInterface
Imports IntelliCAD.ApplicationServices

' Mods V8.5h
'   Text Entity to Attribute Definition
'       TextToAttDef()
Partial Public Module Conversions

    ''' <summary>
    ''' Replaces one picked text with an attribute definition that copies its layer, color, style,
    ''' height, rotation, position and justification. The entered tag is used as the tag, the prompt
    ''' and the default value alike.
    ''' </summary>
    Public Sub TextToAttDef()
        SetCommandHelp(ActEdt, "")
        Dim pointOptions As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Text Object:")
        pointOptions.SetRejectMessage(vbCrLf & "Select only TEXT objects !!!")
        ' Passing True also accepts classes derived from DBText, not only plain TEXT.
        pointOptions.AddAllowedClass(GetType(DBText), True)

        Dim pr As PromptEntityResult = ActEdt.GetEntity(pointOptions)
        If pr.Status = PromptStatus.OK Then
            Using actDb As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim bt As BlockTableRecord = actDb.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
                Using tx As DBText = actDb.GetObject(pr.ObjectId, OpenMode.ForWrite)
                    Dim str As PromptStringOptions = New PromptStringOptions(vbCrLf & "DS> Tag Name:")
                    ' Spaces end the input rather than becoming part of it, so a tag never holds
                    ' blanks. For the same reason the default is the text with spaces removed,
                    ' e.g. "Room No" offers "RoomNo".
                    str.AllowSpaces = False
                    str.DefaultValue = tx.TextString.Replace(" ", "")
                    str.UseDefaultValue = True
                    Dim strRes As PromptResult = ActEdt.GetString(str)
                    If strRes.Status = PromptStatus.OK Then
                        Dim sDxstr As String = strRes.StringResult
                        ' When IsValid rejects the tag, the transaction is disposed without
                        ' Commit, so the text stays as it was.
                        If IsValid(sDxstr) Then
                            Using aD As New AttributeDefinition
                                aD.SetDatabaseDefaults()
                                aD.Color = tx.Color
                                aD.Layer = tx.Layer
                                aD.Prompt = sDxstr
                                aD.Rotation = tx.Rotation
                                aD.Tag = sDxstr
                                aD.TextStyleId = tx.TextStyleId
                                aD.TextString = sDxstr
                                aD.Position = tx.Position
                                aD.Height = tx.Height
                                aD.HorizontalMode = tx.HorizontalMode
                                aD.VerticalMode = tx.VerticalMode
                                ' Left/baseline text is placed by Position alone, while every
                                ' other justification also needs the alignment point. For example,
                                ' HorizontalMode TextCenter copies AlignmentPoint here.
                                If aD.HorizontalMode <> TextHorizontalMode.TextLeft OrElse aD.VerticalMode <> TextVerticalMode.TextBase Then
                                    aD.AlignmentPoint = tx.AlignmentPoint
                                End If
                                bt.AppendEntity(aD)
                                actDb.AddNewlyCreatedDBObject(aD, True)
                            End Using
                            ' The source text is erased only after its replacement is appended,
                            ' and both changes take effect together in the single Commit.
                            tx.Erase()
                            actDb.Commit()
                        End If
                    End If
                End Using
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Converts every selected TEXT entity to MTEXT in the current space, with MtextFromTextX
    ''' filling the new MText from each text before that text is erased. All conversions share one
    ''' transaction and are committed together.
    ''' </summary>
    Public Sub TextToMtext()
        SetCommandHelp(ActEdt, "")
        Dim ssTypeValues As List(Of TypedValue) = New List(Of TypedValue)
        ' DxfCode.Start filters on the DXF entity name, so only TEXT entities, not MTEXT, pass the
        ' selection.
        ssTypeValues.Add(New TypedValue(DxfCode.Start, "TEXT"))

        Dim general As SelectionFilter = New SelectionFilter(ssTypeValues.ToArray())

        Dim pr As PromptSelectionResult = ActEdt.GetSelection(general)
        If pr.Status = PromptStatus.OK Then

            Using act As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim bTr As BlockTableRecord = act.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                For Each oid As ObjectId In pr.Value.GetObjectIds()
                    Dim tx As DBText = act.GetObject(oid, OpenMode.ForWrite)
                    Using mText As New MText

                        MtextFromTextX(tx, mText)
                        bTr.AppendEntity(mText)
                        act.AddNewlyCreatedDBObject(mText, True)
                    End Using
                    tx.Erase()
                Next
                act.Commit()
            End Using
        End If
        Return
    End Sub

    ''' <summary>
    ''' Replaces each selected region by the curves that Region.ToPolylines returns, then erases the
    ''' region.
    ''' </summary>
    Public Sub RegionToPoly()
        SetCommandHelp(ActEdt, "")
        Dim ssTypeValues As List(Of TypedValue) = New List(Of TypedValue)
        ssTypeValues.Add(New TypedValue(DxfCode.Start, "REGION"))

        Dim general As SelectionFilter = New SelectionFilter(ssTypeValues.ToArray())
        Dim pr As PromptSelectionResult = ActEdt.GetSelection(general)
        If pr.Status = PromptStatus.OK Then
            Using act As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim objId As ObjectId = ActDbs.BlockTableId
                ' Model space is looked up in the block table by name, so the curves go to model
                ' space even when a paper space layout is current.
                objId = (CType(objId.GetObject(OpenMode.ForRead), BlockTable))(BlockTableRecord.ModelSpace)
                Dim model As BlockTableRecord = CType(objId.GetObject(OpenMode.ForWrite), BlockTableRecord)

                For Each objId In pr.Value.GetObjectIds
                    Dim region As Region = objId.GetObject(OpenMode.ForWrite)
                    If Not region Is Nothing Then
                        ' The returned objects are new and not yet in the database, so each one is
                        ' appended and registered with the transaction before Commit.
                        Dim colect As DBObjectCollection = region.ToPolylines
                        For Each dBObject As DBObject In colect
                            model.AppendEntity(dBObject)
                            act.AddNewlyCreatedDBObject(dBObject, True)
                        Next
                        region.Erase()
                    End If
                Next
                act.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Replaces each selected 2D SOLID by a closed lightweight polyline when CnvOpt is 1, or by a
    ''' 3D face when it is 2. With any other value no replacement is built, yet the solids are still
    ''' erased.
    ''' </summary>
    Public Sub SolidToOther(ByVal CnvOpt As Integer)
        SetCommandHelp(ActEdt, "")
        Dim ssTypeValues As List(Of TypedValue) = New List(Of TypedValue)
        ssTypeValues.Add(New TypedValue(DxfCode.Start, "SOLID"))

        Dim general As SelectionFilter = New SelectionFilter(ssTypeValues.ToArray)
        Dim pr As PromptSelectionResult = ActEdt.GetSelection(general)
        If pr.Status = PromptStatus.OK Then
            Using act As Transaction = ActDbs.TransactionManager.StartTransaction()
                Dim bTr As BlockTableRecord = act.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
                Dim objIds As ObjectId() = pr.Value.GetObjectIds
                ' The progress display is sized to the selection count and bumped once per solid,
                ' then stopped before Commit.
                ProgressInit(ActEdt, "Processing: ", objIds.Length)
                For Each objId As ObjectId In objIds
                    Dim Sol3d As Teigha.DatabaseServices.Solid = CType(act.GetObject(objId, OpenMode.ForWrite), Teigha.DatabaseServices.Solid)
                    Select Case CnvOpt
                        Case 1
                            Using pL As New Polyline(4)
                                pL.SetDatabaseDefaults()
                                ' Solid corners are stored in a crossed order, so they are read as
                                ' 0, 1, 3, 2 to trace the outline. A square stored as
                                ' (0,0),(1,0),(0,1),(1,1) becomes (0,0),(1,0),(1,1),(0,1).
                                pL.AddVertexAt(0, To2D(Sol3d.GetPointAt(0)), 0.0, 0.0, 0.0)
                                pL.AddVertexAt(1, To2D(Sol3d.GetPointAt(1)), 0.0, 0.0, 0.0)
                                pL.AddVertexAt(2, To2D(Sol3d.GetPointAt(3)), 0.0, 0.0, 0.0)
                                pL.AddVertexAt(3, To2D(Sol3d.GetPointAt(2)), 0.0, 0.0, 0.0)
                                pL.Layer = Sol3d.Layer
                                pL.Color = Sol3d.Color
                                pL.Closed = True
                                ' Elevation is set to 0, so the polyline lies at zero height
                                ' whatever the solid's own elevation.
                                pL.Elevation = 0
                                bTr.AppendEntity(pL)
                                act.AddNewlyCreatedDBObject(pL, True)
                            End Using
                        Case 2
                            ' The face uses the same 0, 1, 3, 2 corner order with full 3D points,
                            ' and the four True flags make every edge visible.
                            Using fa As New Teigha.DatabaseServices.Face(Sol3d.GetPointAt(0), Sol3d.GetPointAt(1), Sol3d.GetPointAt(3), Sol3d.GetPointAt(2), True, True, True, True)
                                fa.SetDatabaseDefaults()
                                fa.LayerId = Sol3d.LayerId
                                fa.Color = Sol3d.Color
                                bTr.AppendEntity(fa)
                                act.AddNewlyCreatedDBObject(fa, True)
                            End Using
                    End Select
                    Sol3d.Erase()
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                act.Commit()
            End Using
        End If
    End Sub

End Module
