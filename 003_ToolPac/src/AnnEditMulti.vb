' Lets the user edit the text of several drawing objects in one grid. On load the form stays
' hidden while a filtered selection is taken. Each picked text, multiline text, dimension,
' multileader and block attribute becomes a row: the first cell's Tag holds the object's handle
' and the second cell holds its text. Editing a cell marks its row with "*" in the first column.
' Accept writes back only the marked rows, reopening each object by handle inside one transaction
' that is committed after the whole loop. The toolbar handlers pass the grid to shared export and
' clipboard helpers.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class AnnEditMulti

    ''' <summary>
    ''' Key passed with the active editor when help is shown for this form.
    ''' </summary>
    Dim ObjKey As String = "AnnEdtMul"

#Region "Methods"

    ''' <summary>
    ''' Colours the edited cell red and puts "*" in column 0, which is the only signal Accept reads
    ''' to decide which rows to write back.
    ''' </summary>
    Private Sub CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

        PrcGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = System.Drawing.Color.Red
        PrcGrd.Item(0, e.RowIndex).Value = "*"

    End Sub

#End Region

#Region "Toolstrip"

    ''' <summary>
    ''' Each toolbar handler below only passes the whole grid to a shared helper.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub TbrCut_Click(sender As System.Object, e As System.EventArgs) Handles TbrCut.Click
        SupExtDataGrid.Cut(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(sender As System.Object, e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrPst_Click(sender As System.Object, e As System.EventArgs) Handles TbrPst.Click
        SupExtDataGrid.Paste(PrcGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

#End Region

#Region "Buttons"

    ''' <summary>
    ''' Only rows marked "*" are written, but every row advances the progress bar, so the bar's
    ''' count matches the grid's row count.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' All writes share one transaction; if a row throws before Commit, disposing the
        ' uncommitted transaction discards every change made in the loop.
        Using Trans As Transaction = Db.TransactionManager.StartTransaction

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Updating: ", PrcGrd.RowCount)

            For X As Integer = 0 To PrcGrd.RowCount - 1

                If PrcGrd.Item(0, X).Value = "*" Then

                    ' The Tag holds the Handle.Value stored at load; for a dimension row it is the
                    ' dimension's handle even when the text came from its block.
                    Dim Han As Long = PrcGrd.Item(0, X).Tag
                    Dim Con As String = PrcGrd.Item(1, X).Value

                    ' Turns the stored handle back into an ObjectId in the active database; the
                    ' False argument asks not to create an id for an unknown handle.
                    Dim Oid As ObjectId = Db.GetObjectId(False, New Handle(Han), 0)

                    Using Ent As Entity = Trans.GetObject(Oid, OpenMode.ForWrite, False)
                        ' Cases are tried in order; AttributeReference is tested before DBText
                        ' because it derives from DBText and would otherwise fall into that case.
                        Select Case True

                            Case TypeOf Ent Is AttributeReference
                                Using Att As AttributeReference = Ent
                                    Att.TextString = Con
                                End Using
                            Case TypeOf Ent Is Dimension
                                Using Dim1 As Dimension = Ent
                                    ' A row read from the dimension block keeps that text in its
                                    ' Tag; left unchanged, the dimension keeps its measurement.
                                    If PrcGrd.Item(1, X).Tag Is Nothing OrElse Con <> CStr(PrcGrd.Item(1, X).Tag) Then Dim1.DimensionText = Con
                                End Using
                            Case TypeOf Ent Is MText
                                Using Mtx As MText = Ent
                                    ' Grid line breaks go back to the MText paragraph code,
                                    ' reversing the load step, e.g. "A" CrLf "B" is stored as
                                    ' "A\PB".
                                    Mtx.Contents = Con.Replace(vbCrLf, "\P")
                                End Using
                            Case TypeOf Ent Is DBText
                                Using Txt As DBText = Ent
                                    Txt.TextString = Con
                                End Using
                            Case Else
                                ' Any other type is treated as a multileader: its MText is read by
                                ' property name, edited, and assigned back through the same
                                ' property. Leader text is written as typed, without the
                                ' line-break conversion, matching how it was loaded.
                                Using MLder As MText = CallByName(Ent, "MText", CallType.Get)
                                    MLder.Contents = Con
                                    CallByName(Ent, "MText", CallType.Let, MLder)
                                End Using
                        End Select
                    End Using
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next X
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ' Commit runs only after every marked row is written; the form then closes.
            Trans.Commit()
        End Using
        Close()
    End Sub

    ''' <summary>
    ''' Closing here leaves the drawing unchanged, since nothing is written outside Accept.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

#End Region

#Region "Form"

    ''' <summary>
    ''' The form is disabled and hidden so the selection prompt runs in the drawing first; it
    ''' appears only after a successful selection.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Enabled = False
        Me.Visible = False

        Dim filList(0) As TypedValue

        ' DXF group code 0 filters by object type; the comma list accepts any of these, with
        ' INSERT covering block references and MULTILEADER reaching the late-bound case below.
        Dim objL As String = "DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
        filList.SetValue(New TypedValue(0, objL), 0)
        Dim filter As SelectionFilter = New SelectionFilter(filList)

        Dim Ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' A cancelled selection gives a status other than OK, and the form closes without being
        ' shown.
        Dim res As PromptSelectionResult = Ed.GetSelection(filter)
        If res.Status = PromptStatus.OK Then

            Dim Ids() As ObjectId = res.Value.GetObjectIds
            Dim Db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using Trans As Transaction = Db.TransactionManager.StartTransaction

                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", Ids.Length)

                For Each Id As ObjectId In Ids
                    Using Ent As Entity = Trans.GetObject(Id, OpenMode.ForRead, False)
                        Select Case True

                            ' Each attribute becomes its own row tagged with the attribute's
                            ' handle, so Accept edits the attribute rather than the block; a block
                            ' without attributes adds no row.
                            Case TypeOf Ent Is BlockReference
                                Dim Bref As BlockReference = Ent
                                Dim Attc As AttributeCollection = Bref.AttributeCollection
                                For Each aID As ObjectId In Attc
                                    Dim Att As AttributeReference = aID.GetObject(OpenMode.ForRead)
                                    PrcGrd.Rows.Add("", Att.TextString)
                                    PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = Att.ObjectId.Handle.Value
                                Next aID

                            Case TypeOf Ent Is Dimension
                                Using Dimn As Dimension = Ent
                                    Dim DimT As String = Dimn.DimensionText
                                    If SupExtStrings.IsValid(DimT) Then
                                        ' Empty text, or text containing "<>", means the measured
                                        ' value is shown. The grid then takes the first MText in
                                        ' the dimension's block. The row is tagged with the
                                        ' dimension's handle, and saving it writes fixed text to
                                        ' DimensionText only when that text was changed.
                                        If DimT.Contains("<>") = False Then
                                            ' Fixed dimension text: the row has no text Tag, so
                                            ' Accept writes it whenever the row is marked.
                                            PrcGrd.Rows.Add("", Dimn.DimensionText)
                                            PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = Dimn.ObjectId.Handle.Value
                                            Continue For
                                        End If
                                    End If
                                    Using DBTR As BlockTableRecord = Trans.GetObject(Dimn.DimBlockId, OpenMode.ForRead)
                                        For Each tID As ObjectId In DBTR
                                            Using Mtm As Entity = Trans.GetObject(tID, OpenMode.ForRead)
                                                ' Matches the exact type name, so only a plain MText
                                                ' in the dimension block counts; Exit For stops at
                                                ' the first one.
                                                If Mtm.GetType.Name = "MText" Then
                                                    Using MT As MText = Mtm
                                                        PrcGrd.Rows.Add("", MT.Contents)
                                                        ' The block's original text is kept in the Tag so
                                                        ' Accept can tell whether the user changed it.
                                                        PrcGrd.Item(1, PrcGrd.RowCount - 1).Tag = MT.Contents
                                                        PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = Dimn.ObjectId.Handle.Value
                                                        Exit For
                                                    End Using
                                                End If
                                            End Using
                                        Next tID
                                    End Using
                                End Using

                            Case TypeOf Ent Is MText
                                Using MT As MText = Ent
                                    ' Paragraph codes become CrLf so multi-line text reads as
                                    ' lines in the grid; Accept reverses this.
                                    PrcGrd.Rows.Add("", MT.Contents.Replace("\P", vbCrLf))
                                    PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = MT.ObjectId.Handle.Value
                                End Using

                            Case TypeOf Ent Is DBText
                                Using Txt As DBText = Ent
                                    PrcGrd.Rows.Add("", Txt.TextString)
                                    PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = Txt.ObjectId.Handle.Value
                                End Using

                            Case Else

                                ' Under the selection filter only multileaders reach this case;
                                ' their MText is read late-bound by property name.
                                Using Mtx As MText = CallByName(Ent, "MText", CallType.Get)
                                    ' A multileader with block content has no MText and gives no row.
                                    If Mtx IsNot Nothing Then
                                        PrcGrd.Rows.Add("", Mtx.Contents)
                                        PrcGrd.Item(0, PrcGrd.RowCount - 1).Tag = Ent.ObjectId.Handle.Value
                                    End If
                                End Using
                        End Select
                    End Using

                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next Id
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End Using
            Me.Visible = True
            Me.Enabled = True

        Else
            ' Opacity is set to 0 and pending window messages are processed before closing, so the
            ' hidden form does not flash as it closes.
            Me.Opacity = 0
            SupGenSystem.DoEvents()
            Me.Close()
        End If

    End Sub

#End Region

End Class
