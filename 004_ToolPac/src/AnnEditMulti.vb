' Lets the user pick dimensions, block references, MText, single-line text and multileaders in the
' active drawing, lists their text in the PrcGrd grid for editing, and writes the changed rows
' back when Accept is pressed. MainForm_Load fills the grid, CellEndEdit marks edited rows, and
' Accept_Click acts on those marks, so the grid is the only state passed between them. Each row
' keeps the object's handle value in the Tag of column 0 and the text in column 1. A dimension row
' read from its block's MText also keeps that original text in column 1's Tag.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class AnnEditMulti
    '
    ' Program to edit annotations
    '

    '
    Dim ObjKey As String = "AnnEdtMul"


    ''' <summary>
    ''' Writes back every row whose column 0 holds the "*" left by CellEndEdit, all inside one
    ''' transaction that is committed only after the loop, then closes the form. The branch taken by
    ''' entity type mirrors the one in MainForm_Load, so each text is stored the way it was read.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim DBx As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = DBx.TransactionManager.StartTransaction()
            ' The progress count is the whole grid, and it is bumped for unmodified rows too, so
            ' it reaches RowCount.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Updating: ", PrcGrd.RowCount)
            For Row As Integer = 0 To PrcGrd.RowCount - 1
                If PrcGrd(0, Row).Value = "*" Then
                    '
                    ' have a modified data row
                    '
                    Dim Han As Long = CType(PrcGrd(0, Row).Tag, Long)
                    Dim Str As String = CType(PrcGrd(1, Row).Value, String)
                    ' The handle value stored at load is turned back into an ObjectId in the
                    ' active database; False asks that no id be created for a handle that is not
                    ' found.
                    Dim ObjId As ObjectId = DBx.GetObjectId(False, New Handle(Han), 0)
                    Using Ent As Entity = Trans.GetObject(ObjId, OpenMode.ForWrite)
                        If TypeOf (Ent) Is AttributeReference Then
                            Using ATR As AttributeReference = CType(Ent, AttributeReference)
                                ATR.TextString = Str
                            End Using
                        ElseIf TypeOf (Ent) Is Dimension Then
                            Using [DIM] As Dimension = CType(Ent, Dimension)
                                ' Column 1's Tag is set only for dimensions whose text came from
                                ' the MText in their block. If the edited text still equals that
                                ' tag, the dimension is left alone. For example, a dimension
                                ' showing a measured 12.50 whose cell is retyped as 12.50 keeps
                                ' its measured text instead of getting a fixed 12.50.
                                If PrcGrd(1, Row).Tag Is Nothing OrElse Not String.Equals(Str, CType(PrcGrd(1, Row).Tag, String)) Then
                                    [DIM].DimensionText = Str
                                End If
                            End Using
                        ElseIf TypeOf (Ent) Is MText Then
                            Using MTX As MText = CType(Ent, MText)
                                ' MainForm_Load turned the \P paragraph codes into line breaks for
                                ' the grid, and they are turned back here.
                                MTX.Contents = Str.Replace(vbCrLf, "\P")
                            End Using
                        ElseIf TypeOf (Ent) Is DBText Then
                            Using TXT As DBText = CType(Ent, DBText)
                                TXT.TextString = Str
                            End Using
                        Else
                            ' Remaining entities are multileaders, reached by late binding: the
                            ' MText property is read, its Contents replaced, and the MText
                            ' assigned back through the same property. Unlike plain MText, no
                            ' line-break conversion is done here or at load.
                            Using MLD As MText = CType(CallByName(Ent, "MText", CallType.Get), MText)
                                MLD.Contents = Str
                                CallByName(Ent, "MText", CallType.Set, MLD)
                            End Using
                        End If
                    End Using
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            '
            Trans.Commit()
        End Using
        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Closes without writing anything, since the load transaction only read the drawing.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any finished cell edit, even one that leaves the text unchanged, colours that cell red and
    ''' marks the row with "*" in column 0, which is what Accept_Click looks for.
    ''' </summary>
    Private Sub CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
        PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
        PrcGrd(0, e.RowIndex).Value = "*"
    End Sub

    ''' <summary>
    ''' Runs the selection before the form is shown: the form stays hidden and disabled while the
    ''' user picks objects, and appears only if the selection succeeds. The read transaction is
    ''' never committed, since nothing is changed.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Enabled = False
        Me.Visible = False
        '
        ' define the filter
        '
        Dim Flt(0) As TypedValue
        ' Comma-separated DXF start names. INSERT selects block references, whose attributes
        ' become the rows.
        Dim Typ As String = "DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
        Flt.SetValue(New TypedValue(DxfCode.Start, Typ), 0)
        Dim SF As New SelectionFilter(Flt)
        Dim Resx As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.GetSelection(SF)
        If Resx.Status = PromptStatus.OK Then
            '
            ' retrieve any OK selection
            '
            Dim Sel As ObjectId() = Resx.Value.GetObjectIds
            Using Trans As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", Sel.Length)
                For Each Obj As ObjectId In Sel
                    Using Ent As Entity = Trans.GetObject(Obj, OpenMode.ForRead)
                        If TypeOf (Ent) Is BlockReference Then
                            '
                            ' loop thru any attributes
                            '
                            Dim ACol As AttributeCollection = CType(Ent, BlockReference).AttributeCollection
                            ' One row per attribute, each tagged with the attribute's own handle,
                            ' so Accept_Click edits the attribute rather than the block reference.
                            ' A block with no attributes adds no row.
                            For Each AId As ObjectId In ACol
                                Dim ATR As AttributeReference = CType(AId.GetObject(OpenMode.ForRead), AttributeReference)
                                PrcGrd.Rows.Add("", ATR.TextString)
                                PrcGrd(0, PrcGrd.RowCount - 1).Tag = ATR.ObjectId.Handle.Value
                            Next
                        ElseIf TypeOf (Ent) Is Dimension Then
                            Using [DIM] As Dimension = CType(Ent, Dimension)
                                Dim Str As String = [DIM].DimensionText
                                ' A dimension with its own text override, one that does not hold
                                ' the <> placeholder for the measured value, is listed by that
                                ' override.
                                If SupExtStrings.IsValid(Str) AndAlso Not Str.Contains("<>") Then
                                    PrcGrd.Rows.Add("", [DIM].DimensionText)
                                    PrcGrd(0, PrcGrd.RowCount - 1).Tag = [DIM].ObjectId.Handle.Value
                                Else
                                    ' Otherwise the displayed text is read from the first entity
                                    ' in the dimension's block whose type name is MText, and it is
                                    ' kept in column 1's Tag so Accept_Click can tell whether it
                                    ' was changed. If no MText is found, the dimension adds no
                                    ' row.
                                    Using BTR As BlockTableRecord = CType(Trans.GetObject([DIM].DimBlockId, OpenMode.ForRead), BlockTableRecord)
                                        For Each Ent2 As ObjectId In BTR
                                            Using EXX As Entity = Trans.GetObject(Ent2, OpenMode.ForRead)
                                                If EXX.GetType.Name = "MText" Then
                                                    Using MXX As MText = CType(EXX, MText)
                                                        PrcGrd.Rows.Add("", MXX.Contents)
                                                        PrcGrd(1, PrcGrd.RowCount - 1).Tag = MXX.Contents
                                                        PrcGrd(0, PrcGrd.RowCount - 1).Tag = [DIM].ObjectId.Handle.Value
                                                        Exit For
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                    End Using
                                End If
                            End Using
                        ElseIf TypeOf (Ent) Is MText Then
                            Using MTX As MText = CType(Ent, MText)
                                ' \P paragraph codes become CRLF so the grid shows separate lines.
                                PrcGrd.Rows.Add("", MTX.Contents.Replace("\P", vbCrLf))
                                PrcGrd(0, PrcGrd.RowCount - 1).Tag = MTX.ObjectId.Handle.Value
                            End Using
                        ElseIf TypeOf (Ent) Is DBText Then
                            Using DBX As DBText = CType(Ent, DBText)
                                PrcGrd.Rows.Add("", DBX.TextString)
                                PrcGrd(0, PrcGrd.RowCount - 1).Tag = DBX.ObjectId.Handle.Value
                            End Using
                        Else
                            ' Any other selected entity is a multileader from the filter. Its
                            ' MText property is read by name, and a Nothing result adds no row.
                            Using MLD As MText = CType(CallByName(Ent, "MText", CallType.Get), MText)
                                If MLD IsNot Nothing Then
                                    PrcGrd.Rows.Add("", MLD.Contents)
                                    PrcGrd(0, PrcGrd.RowCount - 1).Tag = Ent.ObjectId.Handle.Value
                                End If
                            End Using
                        End If
                    End Using
                    ' The bar advances once per selected object, not once per attribute row.
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            End Using
            Me.Visible = True
            Me.Enabled = True
        Else
            ' When the selection is cancelled or fails, the form is made fully transparent,
            ' SupGenSystem.DoEvents is called, and the form closes without ever being shown.
            Me.Opacity = 0
            SupGenSystem.DoEvents()
            Me.Close()
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The clipboard and export buttons each hand the whole grid to the matching SupExtDataGrid
    ''' routine.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(Me.PrcGrd)
    End Sub

    Private Sub TbrCut_Click(sender As Object, e As EventArgs) Handles TbrCut.Click
        SupExtDataGrid.Cut(Me.PrcGrd)

    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(Me.PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(Me.PrcGrd)
    End Sub

    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click
        SupExtDataGrid.Paste(Me.PrcGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(Me.PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(Me.PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(Me.PrcGrd, False)
    End Sub
End Class
