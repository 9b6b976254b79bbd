' Provides two editor commands for field-bearing annotation objects in the active drawing.
' FindLink has the user pick one nested entity and reads its field code from the entity's
' extension dictionary under ACAD_FIELD, then TEXT. It extracts each object id embedded in that
' code, zooms to the combined extents, and draws temporary boxes linking the source to each
' referenced object. UpdateAll walks every layout's entities, re-evaluates each TEXT field,
' commits, and reports how many entities it touched. Both commands first clear the command help
' through SupExtEditor.
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports somdnet
Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module FldCmdUtils


    Sub FindLink()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Running union of all boxes, seeded with the source's extents once a field is found.
        Dim _Extents As Extents3d = New Extents3d
        ' Index 0 always holds the selected source and later entries hold linked objects; the
        ' drawing loop depends on this order.
        Dim _Extents_List As List(Of Extents3d) = New List(Of Extents3d)
        Dim _Has_Fields As Boolean = False

        ' The id sits between this 10-character marker and the next closing delimiter below.
        Dim _String1 As String = "%<\_ObjId "
        Dim _String2 As String = ">%"

        Dim _PromptNestedEntityResult As PromptNestedEntityOptions = New PromptNestedEntityOptions(vbCrLf + "Select Annotation Object:")

        Dim _PromptNestedEntityResult0 As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(_PromptNestedEntityResult)

        ' Any status other than OK leaves _Has_Fields False, so the no-fields message is shown.
        Select Case _PromptNestedEntityResult0.Status


            Case Is = PromptStatus.OK

                Using _Transaction As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    Dim _DBObject As Entity = _Transaction.GetObject(_PromptNestedEntityResult0.ObjectId, OpenMode.ForRead)
                    If _DBObject.HasFields Then

                        _Extents = _DBObject.GeometricExtents
                        _Extents_List.Add(_DBObject.GeometricExtents)

                        Dim _Dictionary1 As DBDictionary = _Transaction.GetObject(_DBObject.ExtensionDictionary, OpenMode.ForRead)
                        Dim _Dictionary2 As DBDictionary = _Transaction.GetObject(_Dictionary1.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                        Dim _Field As Field = _Transaction.GetObject(_Dictionary2.GetAt("TEXT"), OpenMode.ForWrite)
                        Dim _String As String = _Field.GetFieldCode

                        If _String.Contains(_String1) Then

                            Dim _Start As Integer = 0

                            Do

                                ' Searching resumes from _Start, which moves past the marker after
                                ' each hit so the same token is not found twice; IndexOf returning
                                ' -1 ends the loop.
                                _Start = _String.IndexOf(_String1, _Start)

                                If _Start > -1 Then

                                    Dim _End As Integer = _String.IndexOf(_String2, _Start)
                                    ' For code "%<\_ObjId 1234>%", _Start is 0 and _End is 14, so
                                    ' Substring(10, 4) yields "1234".
                                    Dim _IdString As String = _String.Substring(_Start + _String1.Length, _End - _Start - _String1.Length)
                                    Dim _ObjectId As ObjectId = ObjectId.Null
                                    ' The raw id text is parsed as a 64-bit integer and wrapped as
                                    ' an ObjectId in this database.
                                    _ObjectId = New ObjectId(Convert.ToInt64(_IdString))
                                    Dim _Entity As Entity = _Transaction.GetObject(_ObjectId, OpenMode.ForRead)

                                    _Extents.AddExtents(_Entity.GeometricExtents)
                                    _Extents_List.Add(_Entity.GeometricExtents)

                                    _Start = _Start + _String1.Length

                                End If

                            Loop Until _Start = -1

                            ' Set only when at least one id token exists, so an entity with fields
                            ' but no object references still reports no fields.
                            _Has_Fields = True

                        End If


                    End If

                End Using


        End Select

        If _Has_Fields Then

            SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, _Extents.MinPoint, _Extents.MaxPoint, 0.05)

            Dim _Num As Integer = 0

            For Each _Extents3d As Extents3d In _Extents_List

                ' Each box is flattened to Z = 0 from the X/Y of its min and max corners, then
                ' drawn as four temporary vectors in color 1.
                Dim _Point1 As Point3d = New Point3d(_Extents3d.MinPoint.X, _Extents3d.MinPoint.Y, 0.0)
                Dim _Point2 As Point3d = New Point3d(_Extents3d.MinPoint.X, _Extents3d.MaxPoint.Y, 0.0)
                Dim _Point3 As Point3d = New Point3d(_Extents3d.MaxPoint.X, _Extents3d.MaxPoint.Y, 0.0)
                Dim _Point4 As Point3d = New Point3d(_Extents3d.MaxPoint.X, _Extents3d.MinPoint.Y, 0.0)

                SupExtEditor.ActEdt.DrawVector(_Point1, _Point2, 1, True)
                SupExtEditor.ActEdt.DrawVector(_Point2, _Point3, 1, True)
                SupExtEditor.ActEdt.DrawVector(_Point3, _Point4, 1, True)
                SupExtEditor.ActEdt.DrawVector(_Point4, _Point1, 1, True)

                ' From the second entry on, a line joins the source's center to this linked
                ' object's center.
                If _Num > 0 Then

                    SupExtEditor.ActEdt.DrawVector(SupExtExtents3d.Center(_Extents_List.Item(0)), SupExtExtents3d.Center(_Extents3d), 1, True)

                End If

                _Num = _Num + 1

            Next


            ' One is subtracted to leave out the source; a repeated id is counted each time it
            ' appears.
            SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Displaying (" + (_Extents_List.Count - 1).ToString + ") Field Linked Objects.")


        Else

            SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Selected Object Has No Fields !!!")


        End If

    End Sub

    Sub StripAll()


    End Sub

    Sub UpdateAll()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim _Num As Integer = 0
        Dim _Database As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

        Using _Transaction As Transaction = _Database.TransactionManager.StartTransaction

            Dim _BlockTable As BlockTable = _Transaction.GetObject(_Database.BlockTableId, OpenMode.ForRead)

            For Each _ObjectId As ObjectId In _BlockTable

                ' Every block table record is opened, but only layout records (model space and
                ' paper layouts) have their entities walked.
                Dim _BlockTableRecord As BlockTableRecord = _Transaction.GetObject(_ObjectId, OpenMode.ForWrite)

                If _BlockTableRecord.IsLayout Then

                    For Each _BlockTableRecord_ObjectId As ObjectId In _BlockTableRecord

                        ' The final True forces entities on locked layers to open for write;
                        ' erased ones are not opened.
                        Dim _Entity As Entity = _Transaction.GetObject(_BlockTableRecord_ObjectId, OpenMode.ForWrite, False, True)
                        If _Entity.HasFields Then

                            Dim _Dictionary1 As DBDictionary = _Transaction.GetObject(_Entity.ExtensionDictionary, OpenMode.ForRead)
                            Dim _Dictionary2 As DBDictionary = _Transaction.GetObject(_Dictionary1.GetAt("ACAD_FIELD"), OpenMode.ForRead)

                            Dim _Field As Field = _Transaction.GetObject(_Dictionary2.GetAt("TEXT"), OpenMode.ForWrite)

                            ' Visibility is switched off during evaluation and always set to True
                            ' afterwards, whatever it was before.
                            _Entity.Visible = False

                            ' Child fields are evaluated before the parent field.
                            For Each _Child As Field In _Field.GetChildren()
                                _Child.Evaluate()
                            Next
                            ' Update the field's value
                            _Field.Evaluate()

                            _Entity.Visible = True

                            _Num = _Num + 1

                        End If

                    Next

                End If

            Next

            ' Without Commit, disposing the transaction would roll back every evaluation.
            _Transaction.Commit()

        End Using


        ' The count is the number of layout entities whose field was evaluated.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Updated (" + _Num.ToString + ") Objects.", True)


    End Sub

End Module
