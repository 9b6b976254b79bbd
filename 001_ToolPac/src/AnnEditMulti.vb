' Lets the user select dimensions, block inserts, multiline text, single-line text and
' multileaders in the active drawing, lists each editable string in a grid, and writes the changed
' strings back. Load runs the selection and fills the grid, keeping each source object's handle in
' the Tag of the row's first cell. CellEndEdit marks edited rows with "*" in that cell. Accept
' reopens only the marked rows by handle and writes each value in the way that suits the entity
' type. The grid is the only state these steps share, so the row layout built at load must match
' what Accept reads back.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput

Public Class AnnEditMulti
    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "AnnEdtMul"

#Region "Form Events"

    ''' <summary>
    ''' Editing any cell colours it red and puts "*" in column 0 of its row; Accept writes back only
    ''' rows that carry this marker.
    ''' </summary>
    Private Sub CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
        PrcGrd(0, e.RowIndex).Value = "*"
    End Sub

    ''' <summary>
    ''' All writes share one transaction that is committed after the loop, so an exception thrown
    ''' before Commit leaves the drawing untouched when the Using block disposes the transaction.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim acCurDb As Database
        acCurDb = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            ProgressInit(ActEdt, "Updating: ", PrcGrd.RowCount)

            For Ind As Integer = 0 To PrcGrd.RowCount - 1

                If PrcGrd(0, Ind).Value = "*" Then

                    ' The handle was stored as a Long at load; GetObjectId with False as its first
                    ' argument looks up an existing object and does not create one.
                    Dim Hnd As Long = CLng(PrcGrd(0, Ind).Tag)
                    Dim Val As String = CStr(PrcGrd(1, Ind).Value)

                    Using acEnt As Entity = CType(acTrans.GetObject(acCurDb.GetObjectId(False, New Handle(Hnd), 0), OpenMode.ForWrite, False), Entity)

                        If TypeOf acEnt Is AttributeReference Then

                            Using acData As AttributeReference = CType(acEnt, AttributeReference)

                                acData.TextString = Val

                            End Using

                        ElseIf TypeOf acEnt Is Dimension Then

                            Using acData As Dimension = CType(acEnt, Dimension)

                                ' A row read from the dimension block keeps that text in its Tag;
                                ' left unchanged, the dimension keeps showing its measurement.
                                If PrcGrd(1, Ind).Tag Is Nothing OrElse Val <> CStr(PrcGrd(1, Ind).Tag) Then acData.DimensionText = Val

                            End Using

                        ElseIf TypeOf acEnt Is MText Then

                            Using acData As MText = CType(acEnt, MText)

                                ' The grid shows MText paragraph breaks as line breaks, so they
                                ' are turned back into \P here; for example, the lines "A" and "B"
                                ' are saved as "A\PB".
                                acData.Contents = Val.Replace(ControlChars.CrLf, "\P")

                            End Using

                        ElseIf TypeOf acEnt Is DBText Then

                            Using acData As DBText = CType(acEnt, DBText)

                                acData.TextString = Val

                            End Using

                        Else

                            ' Only multileaders reach this branch, given the selection filter.
                            ' Their text is read through the late-bound MText property, changed,
                            ' and assigned back through the same property with CallType.Let.
                            Using acData As MText = CallByName(acEnt, "MText", CallType.Get)

                                acData.Contents = Val

                                CallByName(acEnt, "MText", CallType.Let, acData)

                            End Using

                        End If

                    End Using

                End If

                ' Bumped for every row, marked or not, so the count matches the RowCount given to
                ' ProgressInit.
                ProgressBump(ActEdt)

            Next

            ProgressStop(ActEdt)

            acTrans.Commit()

        End Using

        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form stays hidden and disabled while the selection prompt runs and the grid fills.
        Enabled = False

        Visible = False

        Dim ValTpeVal As String = "DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
        Dim FltVal(0) As TypedValue

        ' DxfCode.Start filters on entity type, and the comma-separated list matches any one of
        ' the named types; INSERT selects block references.
        FltVal.SetValue(New TypedValue(DxfCode.Start, ValTpeVal), 0)

        Dim FltSet As New SelectionFilter(FltVal)
        Dim Edt As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        Dim SelSet As PromptSelectionResult = Edt.GetSelection(FltSet)

        If SelSet.Status = PromptStatus.OK Then

            Dim Ids As ObjectId() = SelSet.Value.GetObjectIds()
            Dim acCurDb As Database
            acCurDb = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction

                ProgressInit(ActEdt, "Evaluating: ", Ids.Length)

                For Each acId As ObjectId In Ids

                    Using acEnt As Entity = CType(acTrans.GetObject(acId, OpenMode.ForRead, False), Entity)

                        If TypeOf acEnt Is BlockReference Then

                            Dim Brf As BlockReference = CType(acEnt, BlockReference)
                            Dim BC As AttributeCollection = Brf.AttributeCollection

                            ' Each attribute of an insert becomes its own row keyed by the
                            ' attribute's handle, so Accept opens the AttributeReference directly.
                            ' An insert with no attributes adds no row.
                            For Each BCId As ObjectId In BC

                                Dim ARf As AttributeReference = CType(BCId.GetObject(OpenMode.ForRead), AttributeReference)

                                PrcGrd.Rows.Add("", ARf.TextString)

                                PrcGrd(0, PrcGrd.RowCount - 1).Tag = ARf.ObjectId.Handle.Value

                            Next

                        ElseIf TypeOf acEnt Is Dimension Then

                            Using acData As Dimension = CType(acEnt, Dimension)

                                Dim DimTyp As String = acData.DimensionText

                                ' An override that passes IsValid and has no "<>" measurement
                                ' placeholder is listed as it is. Otherwise the displayed text is
                                ' taken from the dimension's block. For example, an override of
                                ' "<> mm" displayed as "25.00 mm" lists "25.00 mm".
                                If SupExtStrings.IsValid(DimTyp) AndAlso DimTyp.Contains("<>") = False Then

                                    PrcGrd.Rows.Add("", acData.DimensionText)

                                    PrcGrd(0, PrcGrd.RowCount - 1).Tag = acData.ObjectId.Handle.Value

                                Else

                                    Using acDimText As BlockTableRecord = CType(acTrans.GetObject(acData.DimBlockId, OpenMode.ForRead), BlockTableRecord)

                                        For Each acId1 As ObjectId In acDimText

                                            Using acEnt1 As Entity = CType(acTrans.GetObject(acId1, OpenMode.ForRead), Entity)

                                                ' The comparison is by exact type name, and Exit For
                                                ' keeps only the first MText found in the block.
                                                If acEnt1.GetType().Name = "MText" Then

                                                    Using acMtxt As MText = acEnt1

                                                        PrcGrd.Rows.Add("", acMtxt.Contents)

                                                        ' The displayed text is kept so Accept can leave the
                                                        ' dimension alone if the user ends an edit without
                                                        ' changing the value, even though the row has been
                                                        ' marked.
                                                        PrcGrd(1, PrcGrd.RowCount - 1).Tag = acMtxt.Contents

                                                        PrcGrd(0, PrcGrd.RowCount - 1).Tag = acData.ObjectId.Handle.Value

                                                        Exit For

                                                    End Using

                                                End If

                                            End Using

                                        Next

                                    End Using

                                End If

                            End Using


                        ElseIf TypeOf acEnt Is MText Then

                            Using acData As MText = CType(acEnt, MText)

                                ' \P paragraph codes become line breaks so the grid cell shows
                                ' them as separate lines; Accept reverses this.
                                PrcGrd.Rows.Add("", acData.Contents.Replace("\P", ControlChars.CrLf))

                                PrcGrd(0, PrcGrd.RowCount - 1).Tag = acData.ObjectId.Handle.Value

                            End Using

                        ElseIf TypeOf acEnt Is DBText Then

                            Using acData As DBText = CType(acEnt, DBText)

                                PrcGrd.Rows.Add("", acData.TextString)

                                PrcGrd(0, PrcGrd.RowCount - 1).Tag = acData.ObjectId.Handle.Value

                            End Using

                        Else

                            ' Multileaders land here. Their contents are listed without \P
                            ' conversion, which matches Accept writing them back unconverted.
                            Using acData As MText = CallByName(acEnt, "MText", CallType.Get)

                                ' A multileader with block content has no MText and gives no row.
                                If acData IsNot Nothing Then

                                    PrcGrd.Rows.Add("", acData.Contents)

                                    PrcGrd(0, PrcGrd.RowCount - 1).Tag = acEnt.ObjectId.Handle.Value

                                End If

                            End Using

                        End If

                    End Using

                    ProgressBump(ActEdt)

                Next

                ProgressStop(ActEdt)

            End Using

            Visible = True

            Enabled = True

        Else

            ' When the selection is cancelled or fails, the form is made transparent and pending
            ' messages are processed before it closes, so it never shows.
            Opacity = 0

            DoEvents()

            Enabled = True ' Load disabled the form, and Mono ignores Close on a disabled form.

            Close()

        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

#End Region

#Region "ToolStrip"

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click

        SupExtDataGrid.Copy(PrcGrd)

    End Sub

    Private Sub TbrCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCut.Click

        SupExtDataGrid.Cut(PrcGrd)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click

        SupExtDataGrid.SendToExcel(PrcGrd, False)

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPrt.Click

        SupExtDataGrid.SendToBrowser(PrcGrd)

    End Sub

    ''' <summary>
    ''' Pasted values reach the drawing only in rows that carry the "*" marker when Accept runs.
    ''' </summary>
    Private Sub TbrPst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPst.Click

        SupExtDataGrid.Paste(PrcGrd)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click

        SupExtDataGrid.SendToFile(PrcGrd)

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrTbl.Click

        SupExtDataGrid.SendToTable(PrcGrd)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click

        SupExtDataGrid.SendToWord(PrcGrd, False)

    End Sub

#End Region

End Class
