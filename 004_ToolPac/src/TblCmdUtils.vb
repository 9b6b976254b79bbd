' Implements table commands for the drawing's Table entities. Exports a picked table through a
' temporary DataGridView to the clipboard, an Excel workbook, a CSV file or a Word document, and
' imports grid data from the clipboard, Excel or a CSV file into a new table. Also appends one
' table's rows to another, strips formatting codes from cell text, and scales a table style's text
' heights and margins. The grid is only a go-between: the imported fill and send helpers do the
' conversion. Each command starts its own transaction and commits it itself.
Imports GenColours.SupExtColours
Imports GenTypeDef.StrTypeDef
Imports GenTypeDef.PathTypeDef
Imports GenTypeDef.XLBStyles
Imports GenTypeDef.XLPStyles

Imports GenCadNet.SupExtDatabase
Imports GenCadNet.SupExtEditor
Imports GenCadNet.SupExtObjectId
Imports GenCadNet.SupExtDBObject
Imports GenCadNet.SupExtGeDimensions

Imports GenForms.SupExtDataGrid

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports System.Windows.Forms

Public Module TblCmdUtils

    ''' <summary>
    ''' Picks the source or target for ExportTo and ImportFrom. ImportFrom has no Word case, so that
    ''' choice leaves the grid empty and reports that no data was acquired.
    ''' </summary>
    Public Enum TblPrcFmt
        Clip = 1
        Excel = 2
        File = 3
        Word = 4
    End Enum

    '-------------------------------------------------------------------------------
    Public Sub ExportTo(ExpOpt As TblPrcFmt)
        ' Only Table entities pass the prompt, and the exact-match flag on AddAllowedClass rejects
        ' classes derived from Table.
        Dim PKOpt As New PromptEntityOptions(vbLf & "DS> Select Table Object:")
        PKOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        PKOpt.AddAllowedClass(GetType(Table), True)
        Dim PKRes As PromptEntityResult = ActEdt.GetEntity(PKOpt)
        If PKRes.Status = PromptStatus.OK Then
            ' The transaction keeps the table readable while FillFromTable copies its cells.
            ' Nothing is written, so the commit only ends the transaction.
            Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActTable As Table = DirectCast(PKRes.ObjectId.GetObject(OpenMode.ForRead), Table)
                Using ExpGrid As New DataGridView()
                    ' Without this, the grid keeps a blank new-row placeholder that would be
                    ' exported as an extra empty row.
                    ExpGrid.AllowUserToAddRows = False
                    ExpGrid.ColumnHeadersVisible = False
                    FillFromTable(ExpGrid, ActTable)
                    Select Case ExpOpt
                        Case TblPrcFmt.Clip
                            Copy(ExpGrid)
                        Case TblPrcFmt.Excel
                            SendToExcel(ExpGrid, True)
                        Case TblPrcFmt.File
                            SendToFile(ExpGrid)
                        Case TblPrcFmt.Word
                            SendToWord(ExpGrid, True)
                    End Select
                End Using
            ActTrans.Commit()
            End Using
        End If
    End Sub
    '-------------------------------------------------------------------------------
    Public Sub ImportFrom(ImpOpt As TblPrcFmt)
        Using ImpGrid As New DataGridView()
            ImpGrid.AllowUserToAddRows = False
            ImpGrid.ColumnHeadersVisible = False
            ' The grid ends up with whatever size the chosen helper gives it, and SendToTable
            ' later builds the new table from that size.
            Select Case ImpOpt
                Case TblPrcFmt.Clip
                    Paste(ImpGrid)
                Case TblPrcFmt.Excel
                    FillFromExcel(ImpGrid)
                Case TblPrcFmt.File
                    FileLoad(ImpGrid, "Comma Separated Ascii (*.csv)", "")
            End Select
            ' A zero row count is taken as no data and no table is created.
            If ImpGrid.RowCount > 0 Then
                EchoString(ActEdt, "DS> Table Contains (" & ImpGrid.RowCount.ToString & ") Rows x (" & ImpGrid.ColumnCount.ToString & ") Columns:", True)
                SendToTable(ImpGrid)
            Else
                EchoString(ActEdt, "*** No Table Data Acquired ***", True)
            End If
        End Using
    End Sub
    '-------------------------------------------------------------------------------
    Public Sub JoinTwo()
        Dim sTbId1 As Long
        Dim sTbId2 As Long
        Dim DumPt As New GenTypeDef.PointXYZ
        ' PmtGetObject returns the picked table's handle as a Long. Below it is turned back into
        ' an ObjectId through New Handle.
        If PmtGetObject("DS> Select Primary Table: ", sTbId1, DumPt, "ACAD_TABLE", "") Then
            If PmtGetObject("DS> Select Secondary Table: ", sTbId2, DumPt, "ACAD_TABLE", "") Then
                Dim ActDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using VTrans As Transaction = ActDwg.TransactionManager.StartTransaction()
                    Dim sObjId As ObjectId = ActDwg.GetObjectId(False, New Handle(sTbId1), 0)
                    Dim pTable As Table = DirectCast(VTrans.GetObject(sObjId, OpenMode.ForWrite), Table)
                    Dim pRowCount As Integer = pTable.Rows.Count
                    Dim pColCount As Integer = pTable.Columns.Count
                    Dim sObjId2 As ObjectId = ActDwg.GetObjectId(False, New Handle(sTbId2), 0)
                    Dim sTable As Table = DirectCast(VTrans.GetObject(sObjId2, OpenMode.ForWrite), Table)
                    Dim xRowCount As Integer = sTable.Rows.Count
                    Dim xColCount As Integer = sTable.Columns.Count
                    ' The tables must have the same column count. Otherwise the transaction is
                    ' disposed uncommitted and neither table changes.
                    If pColCount = xColCount Then
                        ' Appends one row per secondary row after the primary's last row, each
                        ' taking that last row's height. Example: 5 primary rows and 3 secondary
                        ' rows give new rows 5, 6 and 7, and secondary row rw is written to row 5
                        ' + rw.
                        pTable.InsertRows(pRowCount, pTable.Rows(pRowCount - 1).Height, xRowCount)
                        Dim CrntStr As String = ""
                        ProgressInit(ActEdt, "Joining:", xRowCount)
                        For rw As Long = 0 To xRowCount - 1
                            For cl As Long = 0 To xColCount - 1
                                Dim CrntCell As Cell = sTable.Cells(CInt(rw), CInt(cl))
                                CrntStr = CrntCell.GetTextString(FormatOption.FormatOptionNone)
                                ' Empty secondary cells are skipped, so the matching new cells
                                ' stay blank.
                                If IsValid(CrntStr) Then
                                    pTable.Cells(CInt(pRowCount + rw), CInt(cl)).TextString = CrntStr
                                End If
                            Next
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)
                        ' The secondary table is deleted once its text is copied, so the join
                        ' moves the rows rather than duplicating them.
                        sTable.Erase()
                        VTrans.Commit()
                    End If
                End Using
                ' Runs even when the column counts differed and nothing changed.
                Redraw(ActEdt, Nothing, 1)
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    Public Sub StripCodes()
        ' Filters the selection on DXF group code 0 (entity type) equal to ACAD_TABLE, so only
        ' tables are returned.
        Dim tCodes(0) As Short
        Dim tDatas(0) As String
        tCodes(0) = 0
        tDatas(0) = "ACAD_TABLE"
        Dim PkList As List(Of Long) = PmtGetSelection("DS> Select Tables ...", tCodes, tDatas)
        If PkList.Count > 0 Then
            For Each ItmId As Long In PkList
                Dim ActDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                ' Each table gets its own transaction, so tables are committed one by one.
                Using VTrans As Transaction = ActDwg.TransactionManager.StartTransaction()
                    Dim MyId As ObjectId = ActDwg.GetObjectId(False, New Handle(ItmId), 0)
                    Dim ActTable As Table = DirectCast(VTrans.GetObject(MyId, OpenMode.ForWrite), Table)
                    Dim rStr As String = ""
                    Dim tRows As Integer = ActTable.Rows.Count
                    Dim tCols As Integer = ActTable.Columns.Count
                    For rw As Long = 0 To tRows - 1
                        For cl As Long = 0 To tCols - 1
                            ' Reading the text with IgnoreMtextFormat gives the plain text.
                            ' Writing it back replaces the formatted contents, which removes the
                            ' inline formatting codes.
                            rStr = ActTable.Cells(CInt(rw), CInt(cl)).GetTextString(FormatOption.IgnoreMtextFormat)
                            ActTable.Cells(CInt(rw), CInt(cl)).TextString = rStr
                        Next
                    Next
                    VTrans.Commit()
                End Using
            Next
        End If
    End Sub
    '-------------------------------------------------------------------------------
    Public Sub StyleScale()
        SetCommandHelp(ActEdt, "")
        Using ActTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Maps style names to their ObjectIds. The string form of each id only fills the list
            ' shown by SelectItem, and the returned name is used as the key back into tStyleCol.
            Dim tStyleCol As Dictionary(Of String, ObjectId) = TableStyleDictionary(ActDbs, False)
            Dim tStyleStr As New Dictionary(Of String, String)
            For Each ItmPair As KeyValuePair(Of String, ObjectId) In tStyleCol
                tStyleStr.Add(ItmPair.Key, AsString(ItmPair.Value))
            Next
            Dim TmpStr As String = SelectItem("Select Style", tStyleStr, False)
            If IsValid(TmpStr) Then
                Dim PKOpt2 As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                ' Zero and negative factors are refused at the prompt, so any factor that is
                ' applied is positive.
                PKOpt2.AllowZero = False
                PKOpt2.AllowNegative = False
                PKOpt2.DefaultValue = 1.0
                Dim PKRes2 As PromptDoubleResult = ActEdt.GetDouble(PKOpt2)
                If PKRes2.Status = PromptStatus.OK Then
                    ' A factor of exactly 1.0 would change nothing, so the style is not opened for
                    ' write.
                    If Not (PKRes2.Value).Equals(1.0) Then
                        Dim pTable As TableStyle = DirectCast(tStyleCol(TmpStr).GetObject(OpenMode.ForWrite), TableStyle)
                        ' The header, title and data text heights and both cell margins are all
                        ' multiplied by the same factor. Example: with a factor of 2, a data text
                        ' height of 2.5 becomes 5.0 and a margin of 0.06 becomes 0.12.
                        pTable.SetTextHeight(pTable.TextHeight(RowType.HeaderRow) * PKRes2.Value, RowType.HeaderRow)
                        pTable.SetTextHeight(pTable.TextHeight(RowType.TitleRow) * PKRes2.Value, RowType.TitleRow)
                        pTable.SetTextHeight(pTable.TextHeight(RowType.DataRow) * PKRes2.Value, RowType.DataRow)
                        pTable.HorizontalCellMargin = pTable.HorizontalCellMargin * PKRes2.Value
                        pTable.VerticalCellMargin = pTable.VerticalCellMargin * PKRes2.Value
                    Else
                        EchoString(ActEdt, "DS> Scale factor 1.0, nothing to do !!!", True)
                    End If

                End If
            End If
            ' Commits the style edits. On cancel or a factor of 1.0 there is nothing to save.
            ActTrans.Commit()
        End Using
    End Sub

End Module
