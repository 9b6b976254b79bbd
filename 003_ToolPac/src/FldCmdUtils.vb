Option Strict Off
Option Explicit On

Imports System

Imports System.Runtime.InteropServices
Imports System.Reflection

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module FldCmdUtils

    Public Sub FindLink()
        '-----------------------------------------------------------------------
        SetCommandHelp(ActEdt, "")
        '-----------------------------------------------------------------------
        Dim sFieldStart, sFieldEnd As String
        Dim allExtents As New Extents3d()
        Dim FieldObjExtents As New List(Of Extents3d)

        Dim intStartPos, intEndPos As Integer
        Dim strObjHandle As String
        Dim objField As Entity


        ' Nested selection allows picking an annotation inside a block or xref.
        Dim anoOptions As New PromptNestedEntityOptions(vbLf & "Select Annotation Object:")
        Dim anoResult = ActEdt.GetNestedEntity(anoOptions)

        Dim hasFields As Boolean = False

        'Field start and end test text
        sFieldStart = "%<\_ObjId "
        sFieldEnd = ">%"

        If anoResult.Status = PromptStatus.OK Then
            'get the active drawing database
            Dim DB As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

            'start a transaction
            Using tr As Transaction = DB.TransactionManager.StartTransaction
                Dim obj As Entity

                'open the object for read, in order to read the extension dictionary
                obj = DirectCast(tr.GetObject(anoResult.ObjectId, OpenMode.ForRead, False, True), Entity)

                'if the selected object has fields
                If obj.HasFields = True Then
                    'get the parent annotation object extents
                    allExtents = obj.GeometricExtents
                    allExtents.TransformBy(anoResult.Transform)
                    ' Entry 0 is always the annotation itself. The drawing loop and the count
                    ' message both rely on this position.
                    FieldObjExtents.Add(allExtents)

                    'open the dictionaries
                    Dim dbDict As DBDictionary = tr.GetObject(obj.ExtensionDictionary, OpenMode.ForRead)
                    Dim fldDict As DBDictionary = tr.GetObject(dbDict.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                    'open the fields
                    Dim fld As Field = tr.GetObject(fldDict.GetAt("TEXT"), OpenMode.ForWrite)
                    strObjHandle = ""
                    'set the index
                    intStartPos = 0
                    'loop through
                    Dim sField As String = fld.GetFieldCode()

                    ' Only fields holding object links set hasFields, so an annotation whose
                    ' fields link to nothing reports "No Fields".
                    If sField.Contains(sFieldStart) Then

                        While intStartPos > -1
                            'perform the search
                            intStartPos = sField.IndexOf(sFieldStart, intStartPos)

                            'a -1 means no more linked objects
                            If intStartPos > -1 Then
                                'capture the ending position
                                intEndPos = sField.IndexOf(sFieldEnd, intStartPos)
                                'store the handle
                                strObjHandle = sField.Substring(intStartPos + sFieldStart.Length, intEndPos - (intStartPos + sFieldStart.Length))
                                Dim objID As ObjectId = ObjectId.Null
                                'convert the handle string to an object id
                                objID = New ObjectId(Convert.ToInt64(strObjHandle))
                                'open the actual field object in the drawing database
                                objField = DirectCast(tr.GetObject(objID, OpenMode.ForRead, False, True), Entity)

                                'add the object to our rectangle extents
                                allExtents.AddExtents(objField.GeometricExtents)
                                'create rectangle for each linked object
                                FieldObjExtents.Add(objField.GeometricExtents)

                                ' Step past this marker so the next IndexOf finds the following
                                ' link instead of the same one again.
                                intStartPos = intStartPos + sFieldStart.Length
                            End If
                        End While

                        ' Marks the annotation as having links even if the loop found none in the
                        ' field code.
                        hasFields = True

                    End If

                End If

            End Using
        End If

        If hasFields = True Then
            ZoomWindow(ActEdt, allExtents.MinPoint, allExtents.MaxPoint, 0.05)

            Dim index As Integer = 0
            For Each item As Extents3d In FieldObjExtents
                Dim ptMin, ptMax, ptA, ptB As Point3d
                ' Z is flattened to 0, so the outline is the extents' XY rectangle.
                ptMin = New Point3d(item.MinPoint.X, item.MinPoint.Y, 0)
                ptA = New Point3d(item.MinPoint.X, item.MaxPoint.Y, 0)
                ptMax = New Point3d(item.MaxPoint.X, item.MaxPoint.Y, 0)
                ptB = New Point3d(item.MaxPoint.X, item.MinPoint.Y, 0)

                ' These vectors are temporary editor graphics in colour 1, not database entities.
                ' They disappear on the next regen.
                ActEdt.DrawVector(ptMin, ptA, 1, True)
                ActEdt.DrawVector(ptA, ptMax, 1, True)
                ActEdt.DrawVector(ptMax, ptB, 1, True)
                ActEdt.DrawVector(ptB, ptMin, 1, True)

                ' Each linked object after entry 0 gets a line from its centre back to the
                ' annotation's centre.
                If index > 0 Then
                    ActEdt.DrawVector(Center(FieldObjExtents(0)), Center(item), 1, True)
                End If


                index += 1


            Next


            ' The annotation itself is not counted. An object linked twice appears twice and is
            ' counted twice.
            ActEdt.WriteMessage(vbLf & "DS> Displaying (" & (FieldObjExtents.Count - 1).ToString & ") Field Linked Objects.")


        Else
            ActEdt.WriteMessage(vbLf & "DS> Selected Object Has No Fields !!!")

        End If

    End Sub

    Public Sub StripAll()
        '-----------------------------------------------------------------------
        SetCommandHelp(ActEdt, "")
        '-----------------------------------------------------------------------
        Dim filterlist As TypedValue() = New TypedValue(0) {}
        Dim strObjects As String = "DIMENSION,INSERT,MTEXT,ACAD_TABLE,TEXT,MULTILEADER"
        filterlist.SetValue(New TypedValue(DxfCode.Start, strObjects), 0)
        'Entity name dxf code (0)
        Dim filter As New SelectionFilter(filterlist)

        Dim objDoc As Autodesk.AutoCAD.ApplicationServices.Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim objEditor As Autodesk.AutoCAD.EditorInput.Editor = objDoc.Editor

        'select the annotation objects
        Dim objSel As PromptSelectionResult = objEditor.GetSelection(filter)

        If objSel.Status = PromptStatus.OK Then
            Dim objIDs As ObjectId() = objSel.Value.GetObjectIds()


            Dim objDB As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

            Using objTrans As Transaction = objDB.TransactionManager.StartTransaction()

                ProgressInit(ActEdt, "Evaluating: ", objIDs.Length)

                For Each objID As ObjectId In objIDs
                    ' Objects on locked layers are opened too. Erased ids are not.
                    Dim selObj As Entity = DirectCast(objTrans.GetObject(objID, OpenMode.ForWrite, False, True), Entity)

                    ' The switch uses the .NET type name, not the DXF name in the filter. INSERT
                    ' arrives as "BlockReference" or "MInsertBlock" and TEXT arrives as "DBText".
                    Select Case selObj.GetType.Name
                        Case "BlockReference", "MInsertBlock"
                            'cast to a blockref object
                            Dim objref As BlockReference = DirectCast(selObj, BlockReference)
                            'get the collection of attributes contained within the object
                            Dim coll As AttributeCollection = objref.AttributeCollection
                            'loop through the attribute collection
                            For Each id As ObjectId In coll
                                'in order to change anything, you must open it for write
                                Dim attRef As AttributeReference = DirectCast(objTrans.GetObject(id, OpenMode.ForWrite, False, True), AttributeReference)
                                'now if there is a field present convert it
                                If attRef.HasFields Then attRef.ConvertFieldToText()
                            Next

                        Case "MLeader"
                            'cast to a multileader object
                            Dim mld As MLeader = DirectCast(selObj, MLeader)
                            'get the mtext object contained in the leader
                            Dim mtext As MText = mld.MText
                            If mtext IsNot Nothing Then
                                'if there is a field contained within the mtext convert it
                                If mtext.HasFields Then mtext.ConvertFieldToText()
                                'reset the leader with the field update
                                mld.MText = mtext
                            End If

                        Case "MText"
                            'cast to an mtext object
                            Dim mtxt As MText = DirectCast(selObj, MText)
                            If mtxt.HasFields = True Then mtxt.ConvertFieldToText()

                        Case "DBText"
                            'cast to a text object
                            Dim dbt As DBText = DirectCast(selObj, DBText)
                            If dbt.HasFields = True Then dbt.ConvertFieldToText()

                        Case "Table"
                            'cast to a table object
                            Dim tbl As Table = DirectCast(selObj, Table)
                            For r As Long = 0 To tbl.Rows.Count - 1
                                For c As Long = 0 To tbl.Columns.Count - 1
                                    Dim cell As Cell = tbl.Cells(r, c)
                                    'if it is a text cell and it is contains a reference then convert it to text
                                    If cell.CellType = TableCellType.TextCell Then
                                        'get the content and its dataformat
                                        If cell.FieldId <> ObjectId.Null Then
                                            Dim fld As Field = DirectCast(cell.FieldId.GetObject(OpenMode.ForWrite), Field)
                                            ' Only the first content of each cell is rewritten.
                                            Dim content As CellContent = cell.Contents(0)
                                            ' SetDefaultFormat can replace the cell's data format,
                                            ' so the old format is kept here and put back after
                                            ' the value is set.
                                            Dim dataformat As String = content.DataFormat
                                            'now set the value and then reset the format
                                            content.SetValue(fld.GetStringValue(), ParseOption.SetDefaultFormat)
                                            content.DataFormat = dataformat
                                        End If
                                    End If
                                Next
                            Next

                        ' The filter admits only the listed types. Every dimension subclass has
                        ' its own type name, so dimensions all land here.
                        Case Else
                            Dim dim1 As Dimension = DirectCast(selObj, Dimension)
                            'if the dimension has a field, remove it
                            'and refresh the dimension
                            If dim1.HasFields = True Then
                                dim1.RemoveTextField()
                                dim1.Visible = False
                                dim1.Visible = True
                            End If

                    End Select

                    ' The progress count advances once per selected object, whether or not it had
                    ' fields.
                    ProgressBump(ActEdt)

                Next

                ProgressStop(ActEdt)

                ' Nothing is saved unless every object is processed. An exception before this line
                ' leaves the transaction uncommitted, and the Using block discards all
                ' conversions.
                objTrans.Commit()

            End Using

        End If

    End Sub

    Public Sub UpdateAll()
        '-----------------------------------------------------------------------
        SetCommandHelp(ActEdt, "")
        '-----------------------------------------------------------------------
        Dim objDB As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim Qty As Integer = 0
        Using objTrans As Transaction = objDB.TransactionManager.StartTransaction()
            Dim objBT As BlockTable = DirectCast(objTrans.GetObject(objDB.BlockTableId, OpenMode.ForRead), BlockTable)

            For Each btrId As ObjectId In objBT
                ' Every block table record is opened for write, but only layout records are walked
                ' below. Block definitions are not searched.
                Dim objBTR As BlockTableRecord = DirectCast(objTrans.GetObject(btrId, OpenMode.ForWrite), BlockTableRecord)

                If objBTR.IsLayout Then

                    For Each entId As ObjectId In objBTR
                        ' Entities on locked layers are opened too, so their fields also get
                        ' updated.
                        Dim ent As Entity = DirectCast(objTrans.GetObject(entId, OpenMode.ForWrite, False, True), Entity)

                        If ent.HasFields Then
                            'open the dictionaries
                            Dim dict As DBDictionary = DirectCast(objTrans.GetObject(ent.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                            Dim fldDict As DBDictionary = DirectCast(objTrans.GetObject(dict.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
                            'open the fields
                            Dim fld As Field = DirectCast(objTrans.GetObject(fldDict.GetAt("TEXT"), OpenMode.ForWrite), Field)
                            ' Hidden here and shown again after evaluation, so the entity is
                            ' redrawn with the new field value.
                            ent.Visible = False
                            ' Children are evaluated before the parent so the parent builds its
                            ' value from freshly evaluated child results.
                            Dim children As Field() = fld.GetChildren()

                            For Each child As Field In children
                                child.Evaluate()
                            Next

                            'then tell the parent field to evaluate
                            fld.Evaluate()

                            'now make the entity visible to trigger a field update
                            ent.Visible = True

                            ' Counts entities with fields, not individual fields.
                            Qty = Qty + 1
                        End If
                    Next
                End If
            Next
            objTrans.Commit()
        End Using

        EchoString(ActEdt, "DS> Updated (" & Qty.ToString & ") Objects.", True)

    End Sub

End Module
