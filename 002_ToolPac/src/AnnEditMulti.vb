' Lets the user edit the text of selected annotations (block attributes, dimensions, multiline
' text, single-line text and multileaders) in one grid and write the edits back to the drawing. On
' load the form stays hidden while the user picks objects. It then reads each object's text into a
' grid row and keeps the object's handle in that row's first-cell Tag. Ending a cell edit marks
' the row with "*" in column 0. Accept reopens each marked row's object by its handle, writes the
' text back according to the object's type, commits a single transaction and closes. The toolbar
' buttons pass the whole grid to shared copy, paste and export helpers.
Imports System.ComponentModel
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput
Imports acApp = IntelliCAD.ApplicationServices.Core.Application

Public Class AnnEditMulti
    ''' <summary>
    ''' Key passed to ShowHelp to select this form's help entry.
    ''' </summary>
    Private ObjKey As String = "AnnEdtMul"

    ''' <summary>
    ''' Only rows marked "*" by CellEndEdit are written. All writes share one transaction, so
    ''' nothing is committed if an exception escapes the loop.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        Dim CurDb As Teigha.DatabaseServices.Database = acApp.DocumentManager.MdiActiveDocument.Database
        Dim CurNdx As Integer

        Using CurTrn As Teigha.DatabaseServices.Transaction = CurDb.TransactionManager.StartTransaction

            ' The progress total is every row, not just marked ones, which is why ProgressBump
            ' sits outside the marked-row test.
            ProgressInit(ActEdt, "Updating: ", PrcGrd.RowCount)
            For CurNdx = 0 To PrcGrd.RowCount - 1

                If PrcGrd.Item(0, CurNdx).Value = "*" Then

                    ' The Tag holds the Long handle value stored at load time. Passing False to
                    ' GetObjectId means a missing handle is not created.
                    Dim EntHdl As Long = PrcGrd.Item(0, CurNdx).Tag
                    Dim NewTxt As String = PrcGrd.Item(1, CurNdx).Value
                    Dim EntIdn As Teigha.DatabaseServices.ObjectId

                    EntIdn = CurDb.GetObjectId(False, New Teigha.DatabaseServices.Handle(EntHdl), 0)
                    Using CurObj As Teigha.DatabaseServices.Entity = CurTrn.GetObject(EntIdn, Teigha.DatabaseServices.OpenMode.ForWrite, False)

                        ' AttributeReference derives from DBText, so this branch is tested ahead
                        ' of the DBText branch, which would also match it.
                        If TypeOf CurObj Is Teigha.DatabaseServices.AttributeReference Then

                            Using AttRef As Teigha.DatabaseServices.AttributeReference = CurObj

                                AttRef.TextString = NewTxt
                            End Using

                        ElseIf TypeOf CurObj Is Teigha.DatabaseServices.Dimension Then

                            Using DimRef As Teigha.DatabaseServices.Dimension = CurObj

                                ' A row read from the dimension block keeps that text in its Tag;
                                ' left unchanged, the dimension keeps showing its measurement.
                                If PrcGrd.Item(1, CurNdx).Tag Is Nothing OrElse NewTxt <> CStr(PrcGrd.Item(1, CurNdx).Tag) Then DimRef.DimensionText = NewTxt
                            End Using

                        ElseIf TypeOf CurObj Is Teigha.DatabaseServices.MText Then

                            Using MTxRef As Teigha.DatabaseServices.MText = CurObj

                                ' Load turned MText "\P" paragraph codes into CrLf for display,
                                ' and this reverses it. Example: a cell showing "A" and "B" on two
                                ' lines is saved as "A\PB".
                                MTxRef.Contents = NewTxt.Replace(ControlChars.CrLf, "\P")
                            End Using

                        ElseIf TypeOf CurObj Is Teigha.DatabaseServices.DBText Then

                            Using TxtRef As Teigha.DatabaseServices.DBText = CurObj

                                TxtRef.TextString = NewTxt
                            End Using

                        Else

                            ' Only multileaders reach this branch: block references contribute
                            ' rows keyed by their attributes' handles, not their own. The MText is
                            ' read late-bound, edited, then assigned back through the same
                            ' property so the leader receives the new contents. No "\P" conversion
                            ' is done, matching how the row was loaded.
                            Using LdrMTx As Teigha.DatabaseServices.MText = CallByName(CurObj, "MText", CallType.Get)

                                LdrMTx.Contents = NewTxt
                                CallByName(CurObj, "MText", CallType.Let, LdrMTx)
                            End Using

                        End If
                    End Using
                End If
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)

            ' Commits once, after every row has been processed.
            CurTrn.Commit()
        End Using

        Close()

    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click

        Close()

    End Sub

    ''' <summary>
    ''' Fires even when the text is left the same, so any edited row gets marked. The dimension
    ''' branch in Accept guards against rewriting such a row.
    ''' </summary>
    Private Sub CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

        PrcGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
        PrcGrd.Item(0, e.RowIndex).Value = "*"

    End Sub

    ''' <summary>
    ''' The form is hidden and disabled so the user can select objects in the drawing editor before
    ''' the grid is shown.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Enabled = False
        Visible = False
        Dim FltArr(0) As TypedValue
        ' DXF group code 0 filters by entity type. The comma list accepts any of the listed types,
        ' and INSERT selects block references.
        FltArr.SetValue(New TypedValue(0, "DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"), 0)
        Dim SelFlt As New SelectionFilter(FltArr)
        Dim SelStt As PromptSelectionResult = acApp.DocumentManager.MdiActiveDocument.Editor.GetSelection(SelFlt)

        If SelStt.Status = PromptStatus.OK Then

            Dim SelSet As SelectionSet = SelStt.Value
            Dim SelObj() As ObjectId = SelSet.GetObjectIds

            Using actTrnCur As Transaction = acApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction


                ProgressInit(ActEdt, "Evaluating: ", SelObj.Length)
                For Each obj As Teigha.DatabaseServices.ObjectId In SelObj
                    Using ent As Teigha.DatabaseServices.Entity = actTrnCur.GetObject(obj, Teigha.DatabaseServices.OpenMode.ForRead, False)

                        If TypeOf ent Is Teigha.DatabaseServices.BlockReference Then

                            ' Each attribute becomes its own row keyed by the attribute's handle.
                            ' A block with no attributes adds no row.
                            Dim att As Teigha.DatabaseServices.AttributeCollection = DirectCast(ent, Teigha.DatabaseServices.BlockReference).AttributeCollection

                            For Each objID As Teigha.DatabaseServices.ObjectId In att

                                ' GetObject on the ObjectId opens the attribute through the
                                ' transaction started above.
                                Dim ObjAtt As Teigha.DatabaseServices.AttributeReference = DirectCast(objID.GetObject(Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.AttributeReference)

                                PrcGrd.Rows.Add("", ObjAtt.TextString)
                                PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = ObjAtt.ObjectId.Handle.Value
                            Next

                        ElseIf TypeOf ent Is Teigha.DatabaseServices.Dimension Then

                            Using DimRef As Teigha.DatabaseServices.Dimension = DirectCast(ent, Teigha.DatabaseServices.Dimension)

                                ' Dimension text without "<>" is a full override and is shown as
                                ' is. Text containing the measurement placeholder "<>" instead
                                ' falls through to the generated text in the dimension's block.
                                If (IsValid(DimRef.DimensionText) AndAlso Not DimRef.DimensionText.Contains("<>")) Then

                                    PrcGrd.Rows.Add("", DimRef.DimensionText)
                                    PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = DimRef.ObjectId.Handle.Value

                                Else
                                    Using blkRef As Teigha.DatabaseServices.BlockTableRecord = DirectCast(actTrnCur.GetObject(DirectCast(ent, Teigha.DatabaseServices.Dimension).DimBlockId, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.BlockTableRecord)

                                        For Each objID As Teigha.DatabaseServices.ObjectId In blkRef

                                            Using blkEnt As Teigha.DatabaseServices.Entity = DirectCast(actTrnCur.GetObject(objID, Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.Entity)

                                                ' The exact type name is compared, so only plain
                                                ' MText in the dimension block matches. Exit For
                                                ' keeps just the first one.
                                                If blkEnt.GetType.Name = "MText" Then

                                                    Using ObjMTx As Teigha.DatabaseServices.MText = blkEnt

                                                        PrcGrd.Rows.Add("", ObjMTx.Contents)
                                                        ' Keeping the original text here lets Accept skip
                                                        ' the row when the user left it unchanged, so the
                                                        ' dimension keeps showing its measurement.
                                                        PrcGrd.Item(1, PrcGrd.RowCount - 1).Tag = ObjMTx.Contents
                                                        PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = DimRef.ObjectId.Handle.Value
                                                        Exit For
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If
                            End Using

                        ElseIf TypeOf ent Is Teigha.DatabaseServices.MText Then

                            Using ObjMTx As Teigha.DatabaseServices.MText = ent

                                ' Paragraph codes become line breaks so the cell shows the text as
                                ' separate lines.
                                PrcGrd.Rows.Add("", ObjMTx.Contents.Replace("\P", ControlChars.CrLf))
                                PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = ObjMTx.ObjectId.Handle.Value
                            End Using

                        ElseIf TypeOf ent Is Teigha.DatabaseServices.DBText Then

                            Using ObjTxt As Teigha.DatabaseServices.DBText = ent

                                PrcGrd.Rows.Add("", ObjTxt.TextString)
                                PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = ObjTxt.ObjectId.Handle.Value
                            End Using

                        Else

                            ' Per the selection filter, the remaining type is MULTILEADER. Its
                            ' MText property is read by late-bound name.
                            Using ObjMTx As Teigha.DatabaseServices.MText = CallByName(ent, "MText", CallType.Get)

                                ' A multileader with block content has no MText and gives no row.
                                If ObjMTx IsNot Nothing Then
                                    PrcGrd.Rows.Add("", ObjMTx.Contents)
                                    PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = ent.ObjectId.Handle.Value
                                End If
                            End Using
                        End If
                    End Using
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
            End Using

            ' The form appears only after every selected object has been read into the grid.
            Visible = True
            Enabled = True
        Else

            ' When the selection is cancelled or fails, the form is made transparent and pending
            ' messages are processed before closing, so the empty grid is never seen.
            Opacity = 0
            DoEvents()
            Close()
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

        Call ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' The toolbar handlers from here on each hand the entire grid to a shared helper; none of them
    ''' touch the drawing.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click

        Call Copy(PrcGrd)

    End Sub

    Private Sub TbrCut_Click(sender As System.Object, e As System.EventArgs) Handles TbrCut.Click

        Call Cut(PrcGrd)

    End Sub

    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click

        Call SendToExcel(PrcGrd, False)

    End Sub

    Private Sub TbrPrt_Click(sender As System.Object, e As System.EventArgs) Handles TbrPrt.Click

        Call SendToBrowser(PrcGrd)

    End Sub

    Private Sub TbrPst_Click(sender As System.Object, e As System.EventArgs) Handles TbrPst.Click

        Call Paste(PrcGrd)

    End Sub

    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click

        Call SendToFile(PrcGrd)

    End Sub

    ''' <summary>
    ''' Sends the grid contents to the table helper, the same grid that Accept later reads.
    ''' </summary>
    Private Sub TbrTbl_Click(sender As System.Object, e As System.EventArgs) Handles TbrTbl.Click

        Call SendToTable(PrcGrd)

    End Sub

    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click

        Call SendToWord(PrcGrd, False)

    End Sub

End Class
