' Commands for entities that carry fields. FindLink lets the user pick a possibly nested
' annotation, reads its text field code from the entity's extension dictionary, resolves every
' object-id token in that code to an entity, then zooms to the combined extents and draws
' temporary outlines and connector lines. UpdateAll walks every layout block record and
' re-evaluates each field-bearing entity's text field, children first, then commits and reports
' the count. Both go through the SupExtEditor helpers for the active editor.
Imports Teigha
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Bricscad

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Module FldCmdUtils

    Sub FindLink()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim bStart As String = "%<\_ObjId "
        Dim bEnd As String = ">%"
        Dim nTo As Integer
        Dim sValue As String

        Dim bFound As Boolean = False

        Dim ent As Entity

        Dim eExtFld As Extents3d = New Extents3d

        Dim pnto As PromptNestedEntityResult
        Dim peno As PromptNestedEntityOptions

        Dim extsList As List(Of Extents3d) = New List(Of Extents3d)
        Dim exts As Extents3d
        Dim pt1, pt2, pt3, pt4 As Point3d

        Dim i As Integer


        ' GetNestedEntity allows picking inside blocks or xrefs, so the result carries a transform
        ' as well as the picked object's id.
        peno = New PromptNestedEntityOptions(vbCrLf & "Select Annotation Object:")

        pnto = SupExtEditor.ActEdt.GetNestedEntity(peno)

        If pnto.Status = PromptStatus.OK Then

            Using tr As Transaction = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ent = tr.GetObject(pnto.ObjectId, OpenMode.ForRead, False, True)
                If ent.HasFields Then
                    eExtFld = ent.GeometricExtents
                    ' The picked entity's extents are in its own block space, so they are moved
                    ' into the current space with the nested transform before zooming or
                    ' outlining.
                    eExtFld.TransformBy(pnto.Transform)
                    ' The annotation itself is entry zero of extsList; every later entry is a
                    ' linked object.
                    extsList.Add(eExtFld)
                    Dim dictbase As DBDictionary = tr.GetObject(ent.ExtensionDictionary, OpenMode.ForRead)
                    ' Fields are reached through the entity's extension dictionary under
                    ' ACAD_FIELD, with the text field stored under the key TEXT.
                    Dim dict As DBDictionary = tr.GetObject(dictbase.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                    Dim fld As Field = tr.GetObject(dict.GetAt("TEXT"), OpenMode.ForWrite)
                    Dim sCode As String = fld.GetFieldCode()

                    If sCode.Contains(bStart) Then
                        i = 0
                        Dim ObjId As ObjectId
                        While True

                            ' Each pass searches from i for the next token; IndexOf returns -1
                            ' when none is left, which ends the loop.
                            i = sCode.IndexOf(bStart, i)

                            If (i <= -1) Then
                                Exit While
                            End If
                            nTo = sCode.IndexOf(bEnd, i)

                            ' The digits between the marker and the closing >% are cut out, e.g.
                            ' for a code starting "%<\_ObjId 123>%", i is 0, nTo is 13 and the
                            ' substring is Substring(10, 3), giving "123".
                            sValue = sCode.Substring(i + bStart.Length, nTo - i - bStart.Length)

                            ObjId = Nothing
                            ' The parsed number is used directly as the ObjectId's internal value.
                            ObjId = New ObjectId(New IntPtr(CLng(sValue)))

                            Dim item As Entity
                            item = CType(tr.GetObject(ObjId, OpenMode.ForRead, False, True), Entity)


                            eExtFld.AddExtents(item.GeometricExtents)
                            extsList.Add(item.GeometricExtents)

                            ' Moving i past the marker keeps the next search from finding the same
                            ' token again.
                            i = i + bStart.Length
                        End While

                        bFound = True

                    End If

                End If

            End Using

        End If

        If bFound Then

            ' The zoom window covers the annotation together with every linked object, plus a
            ' margin factor.
            SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, eExtFld.MinPoint, eExtFld.MaxPoint, 0.05F)

            i = 0
            For Each exts In extsList
                pt1 = New Point3d(exts.MinPoint.X, exts.MinPoint.Y, 0)
                pt2 = New Point3d(exts.MinPoint.X, exts.MaxPoint.Y, 0)
                pt3 = New Point3d(exts.MaxPoint.X, exts.MaxPoint.Y, 0)
                pt4 = New Point3d(exts.MaxPoint.X, exts.MinPoint.Y, 0)

                ' DrawVector produces temporary highlight graphics, not database entities, so
                ' nothing in the drawing is changed.
                SupExtEditor.ActEdt.DrawVector(pt1, pt2, 1, True)
                SupExtEditor.ActEdt.DrawVector(pt2, pt3, 1, True)
                SupExtEditor.ActEdt.DrawVector(pt3, pt4, 1, True)
                SupExtEditor.ActEdt.DrawVector(pt4, pt1, 1, True)

                ' Index 0 is the annotation, so connector lines run from its centre to each linked
                ' object and never from the annotation to itself.
                If i > 0 Then
                    SupExtEditor.ActEdt.DrawVector(SupExtExtents3d.Center(extsList(0)), SupExtExtents3d.Center(exts), 1, True)
                End If

                i += 1
            Next

            ' One is subtracted so that the count leaves out the annotation.
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Displaying (" & (extsList.Count - 1) & ") Field Linked Objects.")

        Else

            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Selected Object Has No Fields !!!")

        End If

    End Sub

    Sub StripAll()

    End Sub

    Sub UpdateAll()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim oEnt As Entity
        Dim oField As Field, oFld() As Field
        Dim iCount As Integer = 0

        Using t As Transaction = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

            Dim bt As BlockTable = CType(t.GetObject(Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            For Each bt_rec As ObjectId In bt
                Dim btr As BlockTableRecord = CType(t.GetObject(bt_rec, OpenMode.ForWrite), BlockTableRecord)
                ' Only layout records (model and paper spaces) are scanned; block definitions are
                ' skipped.
                If btr.IsLayout Then
                    For Each ablk As ObjectId In btr
                        oEnt = CType(t.GetObject(ablk, OpenMode.ForWrite, False, True), Entity)
                        If oEnt.HasFields Then
                            Dim dictbase As DBDictionary = t.GetObject(oEnt.ExtensionDictionary, OpenMode.ForRead)
                            Dim dict As DBDictionary = t.GetObject(dictbase.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                            oField = t.GetObject(dict.GetAt("TEXT"), OpenMode.ForWrite)

                            ' The entity is hidden while its fields evaluate and its original
                            ' visibility is put back afterwards.
                            Dim bVis As Boolean = oEnt.Visible
                            oEnt.Visible = False
                            oFld = oField.GetChildren()

                            Dim fldd As Field
                            ' Child fields are evaluated before the parent, so the parent's
                            ' evaluation sees refreshed child values.
                            For Each fldd In oFld
                                fldd.Evaluate()
                            Next

                            oField.Evaluate()
                            oEnt.Visible = bVis

                            iCount += 1

                        End If ' HasFields
                    Next
                End If
            Next

            ' Without the commit, disposing the transaction would discard the re-evaluated field
            ' values.
            t.Commit()

        End Using

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Updated (" & CStr(iCount) & ") Objects.", True)

    End Sub

End Module
