' Moves table data between BricsCAD drawings and outside formats, and edits tables and table
' styles in place. ExportTo and ImportFrom use a hidden DataGridView as the carrier between a
' drawing table and the clipboard, Excel, a CSV file or Word, leaving the format work to
' SupExtDataGrid. JoinTwo appends one table's rows to another, StripCodes rewrites every cell's
' text, and StyleScale multiplies a table style's text heights and cell margins. Each routine that
' reads or writes the drawing does so inside its own transaction and commits it at the end.
Imports Teigha.DatabaseServices
Imports System.Windows.Forms
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices


Public Module TblCmdUtils

    ''' <summary>
    ''' Picks the target for ExportTo or the source for ImportFrom; ImportFrom has no Word branch,
    ''' so Word leaves its grid empty and it reports that no data was acquired.
    ''' </summary>
    Public Enum TblPrcFmt
        Clip = 1
        Excel = 2
        File = 3
        Word = 4
    End Enum
    ''' <summary>
    ''' A cancelled or rejected pick returns before any transaction is opened, so nothing else runs.
    ''' </summary>
    Public Sub ExportTo(ByVal ExpOpt As TblPrcFmt)
        Dim optSelectTable As New PromptEntityOptions("" & vbLf & "DS> Select Table Object:")
        optSelectTable.SetRejectMessage("" & vbLf & "DS> Selection Error !")
        ' The True argument asks for an exact class match, so only objects whose type is exactly
        ' Table can be picked.
        optSelectTable.AddAllowedClass(GetType(Table), True)
        Dim ResSelectTable As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(optSelectTable)
        If ResSelectTable.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' GetObject opens the table through the transaction started just above, read-only; the
            ' later Commit changes nothing in the drawing and only ends the transaction.
            Dim ClipTable As Table = ResSelectTable.ObjectId.GetObject(OpenMode.ForRead)
            ' The grid is never shown; it only holds the cell text while it is exported and is
            ' disposed afterwards. Turning off AllowUserToAddRows keeps the trailing blank "new
            ' row" out of the data.
            Using LclGrid As New DataGridView
                LclGrid.AllowUserToAddRows = False
                LclGrid.ColumnHeadersVisible = False
                SupExtDataGrid.FillFromTable(LclGrid, ClipTable)
                Select Case ExpOpt
                    Case TblPrcFmt.Clip
                        SupExtDataGrid.Copy(LclGrid)
                    Case TblPrcFmt.Excel
                        SupExtDataGrid.SendToExcel(LclGrid, True)
                    Case TblPrcFmt.File
                        SupExtDataGrid.SendToFile(LclGrid)
                    Case TblPrcFmt.Word
                        SupExtDataGrid.SendToWord(LclGrid, True)
                End Select

            End Using
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Opens no transaction of its own; any change to the drawing happens inside SendToTable.
    ''' </summary>
    Public Sub ImportFrom(ByVal ImpOpt As TblPrcFmt)
        Using LclGrid As New DataGridView
            LclGrid.AllowUserToAddRows = False
            LclGrid.ColumnHeadersVisible = False
            Select Case ImpOpt
                Case TblPrcFmt.Clip
                    SupExtDataGrid.Paste(LclGrid)
                Case TblPrcFmt.Excel
                    SupExtDataGrid.FillFromExcel(LclGrid)
                Case TblPrcFmt.File
                    SupExtDataGrid.FileLoad(LclGrid, "Comma Separated Ascii (*.csv)", "")
            End Select
            ' Because the blank new-row is disabled, RowCount counts only imported rows, so zero
            ' means nothing was read. For a 3 by 4 import the echo reads "DS> Table Contains (3)
            ' Rows x (4) Columns:".
            If LclGrid.RowCount > 0 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                        "DS> Table Contains (" & LclGrid.RowCount.ToString & ") Rows x (" & LclGrid.ColumnCount.ToString & ") Columns:", _
                                        True)
                SupExtDataGrid.SendToTable(LclGrid)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                        "*** No Table Data Acquired ***", _
                                        True)
            End If

        End Using
    End Sub
    ''' <summary>
    ''' PmtGetObject returns each pick as a handle in a Long, limited to ACAD_TABLE entities. The
    ''' second prompt appears only after a successful first pick.
    ''' </summary>
    Public Sub JoinTwo()
        Dim ft3d As New GenTypeDef.PointXYZ
        Dim msg1 As String = "DS> Select Primary Table: "
        Dim Key1 As String = "ACAD_TABLE"
        Dim Ent1 As Long
        Dim Res1 As String = ""
        If AcdApp.PmtGetObject(msg1, Ent1, ft3d, Key1, Res1) Then
            Dim msg2 As String = "DS> Select Secondary Table: "
            Dim Key2 As String = "ACAD_TABLE"
            Dim Ent2 As Long
            Dim Res2 As String = ""
            If AcdApp.PmtGetObject(msg2, Ent2, ft3d, Key2, Res2) Then
                Dim JoinOkay As Boolean = False
                Dim ThatDB As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                Using Trans As Transaction = ThatDB.TransactionManager.StartTransaction
                    ' The handle is turned back into an ObjectId; False asks not to create an id
                    ' when the handle is unknown.
                    Dim Tbl1Id As ObjectId = ThatDB.GetObjectId(False, New Handle(Ent1), 0)
                    Dim Tbl1 As Table = Trans.GetObject(Tbl1Id, OpenMode.ForWrite)
                    Dim Tbl1Rows As Integer = Tbl1.Rows.Count
                    Dim Tbl1Cols As Integer = Tbl1.Columns.Count
                    Dim Tbl2Id As ObjectId = ThatDB.GetObjectId(False, New Handle(Ent2), 0)
                    Dim Tbl2 As Table = Trans.GetObject(Tbl2Id, OpenMode.ForWrite)
                    Dim Tbl2Rows As Integer = Tbl2.Rows.Count
                    Dim Tbl2Cols As Integer = Tbl2.Columns.Count
                    ' With unequal column counts the transaction is disposed without Commit, so
                    ' neither table changes.
                    If Tbl1Cols = Tbl2Cols Then
                        ' Appends Tbl2Rows rows after the last row, each as tall as the current
                        ' last row, which needs Tbl1 to have at least one row. With 5 rows in the
                        ' first table and 3 in the second, new rows 5 to 7 are added and cell (r,
                        ' c) of the second table lands at (5 + r, c).
                        Tbl1.InsertRows(Tbl1Rows, _
                                        Tbl1.RowHeight(Tbl1Rows - 1), _
                                        Tbl2Rows)
                        Dim LclStr As String = ""
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Joining:", Tbl2Rows)
                        For Row As Long = 0 To (Tbl2Rows - 1)
                            For Col As Long = 0 To (Tbl2Cols - 1)
                                ' FormatOptionNone reads the cell's raw text, so inline formatting
                                ' codes are copied as they stand.
                                LclStr = Tbl2.TextString(Row, Col, FormatOption.FormatOptionNone)
                                ' Cells whose text fails IsValid are skipped, so the matching new
                                ' cells keep their inserted state.
                                If SupExtStrings.IsValid(LclStr) Then
                                    Tbl1.SetTextString(Tbl1Rows + Row, Col, LclStr)
                                End If
                            Next Col
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next Row
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        ' The second table is erased in the same transaction, so after the commit
                        ' its content exists only in the first table.
                        Tbl2.Erase()
                        Trans.Commit()
                        JoinOkay = True
                    End If
                End Using
                ' Runs after the transaction ends, whether or not the tables were joined.
                SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each selected table is handled in its own transaction, so the commits are independent of one
    ''' another.
    ''' </summary>
    Public Sub StripCodes()
        Dim SelectedObject As List(Of Long)
        SelectedObject = AcdApp.PmtGetSelection("DS> Select Tables ...", _
                                                New Short() {0}, _
                                                New String() {"ACAD_TABLE"})
        If SelectedObject.Count > 0 Then
            For Each SelectedEntity As Long In SelectedObject
                Dim ThatDB As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                Using Trans As Transaction = ThatDB.TransactionManager.StartTransaction
                    Dim ListID As ObjectId = ThatDB.GetObjectId(False, _
                                                                New Handle(SelectedEntity), _
                                                                0)
                    Dim ThisTable As Table = Trans.GetObject(ListID, OpenMode.ForWrite)
                    Dim OldString As String = ""
                    Dim RowCount, ColumnCount As Integer
                    RowCount = ThisTable.Rows.Count
                    ColumnCount = ThisTable.Columns.Count
                    ' Every cell is written back, including cells the stripping leaves unchanged.
                    For Rw As Long = 0 To (RowCount - 1)
                        For Cl As Long = 0 To (ColumnCount - 1)
                            OldString = ThisTable.TextString(Rw, Cl, FormatOption.FormatOptionNone)
                            ' The raw text (FormatOptionNone) goes through StripMtext and the
                            ' result replaces the cell text.
                            ThisTable.SetTextString(Rw, Cl, _
                                                    SupExtRichTextBox.StripMtext(OldString, 16383))
                        Next Cl
                    Next Rw
                    Trans.Commit()
                End Using
            Next SelectedEntity
        End If

    End Sub


    Public Sub StyleScale()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The name-to-id map is kept so that the name picked in the list can be turned back
            ' into the style's ObjectId.
            Dim TableNameToStyleId As Dictionary(Of String, ObjectId) = SupExtDatabase.TableStyleDictionary(SupExtDatabase.ActDbs, _
                                                                                                            False)
            Dim TableNameToStyleName As New Dictionary(Of String, String)
            For Each KeyPair As KeyValuePair(Of String, ObjectId) In TableNameToStyleId
                ' The picker receives names paired with strings, so each ObjectId is converted
                ' with SupExtObjectId.AsString.
                TableNameToStyleName.Add(KeyPair.Key, SupExtObjectId.AsString(KeyPair.Value))
            Next KeyPair
            Dim SelectedStyle As String = GenSelectMod.SelectItem("Select Style", _
                                                                  TableNameToStyleName, _
                                                                  False)
            If SupExtStrings.IsValid(SelectedStyle) Then
                Dim optScaleFactor As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                ' Zero and negative factors are refused at the prompt, and pressing Enter gives
                ' 1.0.
                optScaleFactor.AllowZero = False
                optScaleFactor.AllowNegative = False
                optScaleFactor.DefaultValue = 1.0
                Dim ResScaleFactor As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(optScaleFactor)
                If ResScaleFactor.Status = PromptStatus.OK Then
                    ' An exact 1.0 would leave every value unchanged, so the style is not opened
                    ' and a message is echoed instead. Other values such as 0.999 still scale.
                    If Not (ResScaleFactor.Value.Equals(1.0)) Then
                        Dim SelectedStyleId As ObjectId = TableNameToStyleId.Item(SelectedStyle)
                        Dim SelectedStyleDef As TableStyle = SelectedStyleId.GetObject(OpenMode.ForWrite)
                        ' Header, title and data text heights are each multiplied separately. With
                        ' a factor of 2, a data height of 0.18 becomes 0.36.
                        SelectedStyleDef.SetTextHeight(SelectedStyleDef.TextHeight(RowType.HeaderRow) * ResScaleFactor.Value, RowType.HeaderRow)
                        SelectedStyleDef.SetTextHeight(SelectedStyleDef.TextHeight(RowType.TitleRow) * ResScaleFactor.Value, RowType.TitleRow)
                        SelectedStyleDef.SetTextHeight(SelectedStyleDef.TextHeight(RowType.DataRow) * ResScaleFactor.Value, RowType.DataRow)
                        ' Both cell margins scale by the same factor, keeping spacing in
                        ' proportion to the new text heights.
                        SelectedStyleDef.HorizontalCellMargin = (SelectedStyleDef.HorizontalCellMargin * ResScaleFactor.Value)
                        SelectedStyleDef.VerticalCellMargin = (SelectedStyleDef.VerticalCellMargin * ResScaleFactor.Value)
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                                "DS> Scale factor 1.0, nothing to do !!!", _
                                                True)
                    End If
                End If
            End If
            ' Commit runs on every path, including a cancelled pick or prompt, so the only changes
            ' saved are the style edits above.
            Trans.Commit()
        End Using

    End Sub

End Module
