' Provides three AutoCAD commands for annotation that carries fields. FindLink reads the field
' code of one picked object through its extension dictionary (ACAD_FIELD, then TEXT) and pulls out
' every object id embedded in it. It then zooms to the combined extents of the object and its
' linked objects and draws temporary boxes and connector lines. StripAll turns the fields in a
' filtered selection into plain text inside one transaction that commits only at the end.
' UpdateAll re-evaluates the fields of every entity that sits directly in a layout.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module FldCmdUtils
    Public Sub FindLink()
        SetCommandHelp(ActEdt(), "")
        ' The single box grows to hold every linked object. The list keeps each box separately,
        ' with index 0 always the picked object, so the drawing loop can start its connectors from
        ' that object.
        Dim ToolPacExtents As New Extents3d
        Dim ToolPacExtentsList As New List(Of Extents3d)
        Dim ToolPacSuccess As Boolean = False
        Dim ToolPacStartDelim, ToolPacEndDelim As String
        ToolPacStartDelim = "%<\_ObjId "
        ToolPacEndDelim = ">%"
        Dim ToolPacObjPNestOpts As PromptNestedEntityOptions = New PromptNestedEntityOptions("" & vbCrLf & "Select Annotation Object:")
        Dim ToolPacObjPromptNestedEntityResult As PromptNestedEntityResult = ActEdt.GetNestedEntity(ToolPacObjPNestOpts)
        If ToolPacObjPromptNestedEntityResult.Status = PromptStatus.OK Then
            Using ToolPacTrans As Transaction = AcApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ' The last two arguments skip erased objects and open entities even on locked
                ' layers; nested picks may return an entity inside a block.
                Dim ToolPacEnt As Entity = DirectCast(ToolPacTrans.GetObject(ToolPacObjPromptNestedEntityResult.ObjectId, OpenMode.ForRead, False, True), Entity)
                If ToolPacEnt.HasFields Then
                    ToolPacExtents = ToolPacEnt.GeometricExtents()
                    ToolPacExtentsList.Add(ToolPacEnt.GeometricExtents)
                    Dim ToolPacNamedObjDict As DBDictionary = DirectCast(ToolPacTrans.GetObject(ToolPacEnt.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                    Dim ToolPacAcadFieldDict As DBDictionary = DirectCast(ToolPacTrans.GetObject(ToolPacNamedObjDict.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
                    Dim ToolPacField As Field = DirectCast(ToolPacTrans.GetObject(ToolPacAcadFieldDict.GetAt("TEXT"), OpenMode.ForWrite), Field)
                    Dim ToolPacFieldCode As String = ToolPacField.GetFieldCode
                    ' Linked objects appear in the field code as %<\_ObjId number>%. If no such
                    ' token exists, ToolPacSuccess stays False and the command reports that the
                    ' object has no fields.
                    If ToolPacFieldCode.Contains(ToolPacStartDelim) Then
                        Dim StartWordIndex As Integer = 0
                        While True
                            ' Each search starts from the last match, and StartWordIndex moves
                            ' past the start delimiter after each link, so every token is visited
                            ' once. The loop ends when IndexOf returns -1.
                            StartWordIndex = ToolPacFieldCode.IndexOf(ToolPacStartDelim, StartWordIndex)
                            If StartWordIndex <= -1 Then Exit While
                            Dim ToolPacEndDelimIndex As Integer = ToolPacFieldCode.IndexOf(ToolPacEndDelim, StartWordIndex)
                            ' Example: in "%<\_ObjId 42>%" the start is 0, the delimiter length is
                            ' 10 and ">%" is at 12, so Substring(10, 2) yields "42".
                            Dim ToolPacObjIdStr As String = ToolPacFieldCode.Substring(StartWordIndex + ToolPacStartDelim.Length, ToolPacEndDelimIndex - StartWordIndex - ToolPacStartDelim.Length)
                            Dim ToolPacObjId As ObjectId = ObjectId.Null
                            ' The decimal text becomes an Int64 and then an ObjectId in the
                            ' current database.
                            ToolPacObjId = New ObjectId(Convert.ToInt64(ToolPacObjIdStr))
                            Dim ToolPacLinkedEnt As Entity = DirectCast(ToolPacTrans.GetObject(ToolPacObjId, OpenMode.ForRead, False, True), Entity)
                            ToolPacExtents.AddExtents(ToolPacLinkedEnt.GeometricExtents)
                            ToolPacExtentsList.Add(ToolPacLinkedEnt.GeometricExtents)
                            StartWordIndex += ToolPacStartDelim.Length
                        End While
                        ToolPacSuccess = True
                    End If
                End If
            End Using
        End If
        If ToolPacSuccess Then
            ' Zooms to the union box so the picked object and all its linked objects are in view
            ' together.
            ZoomWindow(ActEdt(), ToolPacExtents.MinPoint, ToolPacExtents.MaxPoint, 0.05F)
            Dim ToolPacCounter As Integer = 0
            For Each ToolPacExtent In ToolPacExtentsList
                ' Each rectangle is built from the X and Y of the extents at Z = 0. Any elevation
                ' is ignored.
                Dim ToolPacPtUL As Point3d = New Point3d(ToolPacExtent.MinPoint.X, ToolPacExtent.MinPoint.Y, 0)
                Dim ToolPacPtBL As Point3d = New Point3d(ToolPacExtent.MinPoint.X, ToolPacExtent.MaxPoint.Y, 0)
                Dim ToolPacPtBR As Point3d = New Point3d(ToolPacExtent.MaxPoint.X, ToolPacExtent.MaxPoint.Y, 0)
                Dim ToolPacPtUR As Point3d = New Point3d(ToolPacExtent.MaxPoint.X, ToolPacExtent.MinPoint.Y, 0)
                ' DrawVector draws temporary highlighted graphics in colour index 1. These are not
                ' database objects and disappear on regen.
                ActEdt.DrawVector(ToolPacPtUL, ToolPacPtBL, 1, True)
                ActEdt.DrawVector(ToolPacPtBL, ToolPacPtBR, 1, True)
                ActEdt.DrawVector(ToolPacPtBR, ToolPacPtUR, 1, True)
                ActEdt.DrawVector(ToolPacPtUR, ToolPacPtUL, 1, True)
                ' Skips index 0, so each linked object gets one line from the picked object's
                ' centre to its own centre.
                If ToolPacCounter > 0 Then
                    ActEdt.DrawVector(ToolPacExtentsList(0).Center(), ToolPacExtent.Center(), 1, True)
                End If
                ToolPacCounter += 1
            Next
            ' The count subtracts one because the list also holds the picked object.
            ActEdt.WriteMessage(vbLf + "DS> Displaying (" + (ToolPacExtentsList.Count - 1).ToString + ") Field Linked Objects.")
        Else
            ActEdt.WriteMessage(vbLf + "DS> Selected Object Has No Fields !!!")
        End If
    End Sub
    Public Sub StripAll()
        SetCommandHelp(ActEdt(), "")
        ' One filter entry uses DXF code 0 (Start) with a comma-separated list, so GetSelection
        ' accepts any of the listed entity types.
        Dim ToolPacValues(0) As TypedValue
        Dim ToolPacType As String = "DIMENSION,INSERT,MTEXT,ACAD_TABLE,TEXT,MULTILEADER"
        ToolPacValues.SetValue(New TypedValue(CInt(DxfCode.Start), ToolPacType), 0)
        Dim ToolPacFilter As New SelectionFilter(ToolPacValues)
        Dim ToolPacEntRes As PromptSelectionResult = AcApp.DocumentManager.MdiActiveDocument.Editor.GetSelection(ToolPacFilter)
        If ToolPacEntRes.Status = PromptStatus.OK Then
            Dim ToolPacIds() As ObjectId = ToolPacEntRes.Value.GetObjectIds()
            Using ToolPacTrans As Transaction = AcApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ProgressInit(ActEdt(), "Evaluating: ", ToolPacIds.Length)
                For Each ToolPacId As ObjectId In ToolPacIds
                    ' Objects open ForWrite because the conversion changes them. Locked layers are
                    ' forced open so they are converted too.
                    Dim ToolPacObj As Entity = DirectCast(ToolPacTrans.GetObject(ToolPacId, OpenMode.ForWrite, False, True), Entity)
                    ' The match is on the exact runtime class name. Dimension subclasses have
                    ' their own names (for example RotatedDimension), so they reach Case Else.
                    Select Case ToolPacObj.GetType().Name
                        Case "BlockReference", "MInsertBlock"
                            Dim ToolPacBlkRef As BlockReference = CType(ToolPacObj, BlockReference)
                            Dim ToolPacAttColl As AttributeCollection = ToolPacBlkRef.AttributeCollection
                            For Each ToolPacAttId As ObjectId In ToolPacAttColl
                                ' ObjectId.GetObject opens through the top transaction, so
                                ' attribute edits are committed or rolled back with ToolPacTrans.
                                Dim ToolPacAttRef As AttributeReference = DirectCast(ToolPacAttId.GetObject(OpenMode.ForWrite), AttributeReference)
                                If ToolPacAttRef.HasFields = True Then ToolPacAttRef.ConvertFieldToText()
                            Next
                        Case "MLeader"
                            Dim ToolPacMLdr As MLeader = CType(ToolPacObj, MLeader)
                            Dim ToolPacMText As MText = ToolPacMLdr.MText
                            If ToolPacMText.HasFields = True Then ToolPacMText.ConvertFieldToText()
                            ' Assigning the text back writes the converted MText into the leader.
                            ' Changes to the retrieved MText alone would not reach the leader.
                            ToolPacMLdr.MText = ToolPacMText
                        Case "MText"
                            Dim ToolPacMText As MText = CType(ToolPacObj, MText)
                            If ToolPacMText.HasFields = True Then ToolPacMText.ConvertFieldToText()
                        Case "DBText"
                            Dim ToolPacDBText As DBText = CType(ToolPacObj, DBText)
                            If ToolPacDBText.HasFields = True Then ToolPacDBText.ConvertFieldToText()
                        Case "Table"
                            Dim ToolPacTable As Table = CType(ToolPacObj, Table)
                            ' Walks every cell by row and column index; only text cells with a
                            ' field id are touched.
                            For ToolPacRow As Long = 0 To ToolPacTable.Rows.Count - 1
                                For ToolPacCol As Long = 0 To ToolPacTable.Columns.Count - 1
                                    Dim ToolPacCell As Cell = ToolPacTable.Cells(ToolPacRow, ToolPacCol)
                                    If ToolPacCell.CellType = TableCellType.TextCell Then
                                        If ToolPacCell.FieldId <> ObjectId.Null Then
                                            Dim ToolPacFieldCellId As ObjectId = ToolPacCell.FieldId
                                            Dim ToolPacField As Field = DirectCast(ToolPacFieldCellId.GetObject(OpenMode.ForWrite), Field)
                                            ' Only the first content of the cell is rewritten. Its
                                            ' value becomes the field's current string, so the
                                            ' field link is replaced by static text.
                                            Dim ToolPacContent As CellContent = ToolPacCell.Contents.Item(0)
                                            Dim ToolPacOldFormat As String
                                            ' SetValue with SetDefaultFormat resets the format.
                                            ' Saving DataFormat first and restoring it afterwards
                                            ' keeps the cell's display format.
                                            ToolPacOldFormat = ToolPacContent.DataFormat
                                            ToolPacContent.SetValue(ToolPacField.GetStringValue(), ParseOption.SetDefaultFormat)
                                            ToolPacContent.DataFormat = ToolPacOldFormat
                                        End If
                                    End If
                                Next
                            Next
                        Case Else
                            Dim ToolPacDime As Dimension = CType(ToolPacObj, Dimension)
                            If ToolPacDime.HasFields = True Then
                                ToolPacDime.RemoveTextField()
                                ToolPacDime.Visible = False
                                ToolPacDime.Visible = True
                            End If
                    End Select
                    ' The bar advances once per selected object, whether or not that object had
                    ' fields.
                    ProgressBump(ActEdt())
                Next
                ProgressStop(ActEdt())
                ' Commits only after every object is processed. If an exception escapes, disposing
                ' the uncommitted transaction drops all the conversions.
                ToolPacTrans.Commit()
            End Using
        End If
    End Sub
    Public Sub UpdateAll()
        SetCommandHelp(ActEdt(), "")
        Dim ToolPacCounter As Integer = 0
        Dim ToolPacDb As Database = AcApp.DocumentManager.MdiActiveDocument.Database
        Using ToolPacTrans As Transaction = ToolPacDb.TransactionManager.StartTransaction()
            Dim ToolPacBlkTbl As BlockTable = CType(ToolPacTrans.GetObject(ToolPacDb.BlockTableId, OpenMode.ForRead), BlockTable)
            ' Every block table record is visited, but only layouts (model and paper spaces) are
            ' scanned. Entities inside block definitions are left unevaluated.
            For Each ToolPacBTRId As ObjectId In ToolPacBlkTbl
                Dim ToolPacBtr As BlockTableRecord = CType(ToolPacTrans.GetObject(ToolPacBTRId, OpenMode.ForWrite), BlockTableRecord)
                If ToolPacBtr.IsLayout = False Then Continue For
                For Each ToolPacEntId As ObjectId In ToolPacBtr
                    Dim ToolPacEntity As Entity = DirectCast(ToolPacTrans.GetObject(ToolPacEntId, OpenMode.ForWrite, False, True), Entity)
                    If ToolPacEntity.HasFields = True Then
                        Dim ToolPacDict As DBDictionary = CType(ToolPacTrans.GetObject(ToolPacEntity.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                        Dim ToolPacAcadFieldDict As DBDictionary = CType(ToolPacTrans.GetObject(ToolPacDict.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
                        Dim ToolPacField As Field = CType(ToolPacTrans.GetObject(ToolPacAcadFieldDict.GetAt("TEXT"), OpenMode.ForWrite), Field)
                        ToolPacEntity.Visible = False
                        ' Child fields are evaluated before the parent TEXT field, so the parent
                        ' is built from their fresh values.
                        For Each ToolPacChildField As Field In ToolPacField.GetChildren()
                            ToolPacChildField.Evaluate()
                        Next
                        ToolPacField.Evaluate()
                        ToolPacEntity.Visible = True
                        ' Counts entities updated, not individual fields, so an entity with
                        ' several nested fields adds one.
                        ToolPacCounter += 1
                    End If
                Next
            Next
            ToolPacTrans.Commit()
        End Using
        EchoString(ActEdt(), "DS> Updated (" + ToolPacCounter.ToString + ") Objects.", True)
    End Sub
End Module
