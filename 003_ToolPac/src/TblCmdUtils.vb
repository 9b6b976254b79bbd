' Exposes commands that move AutoCAD table contents between the drawing and the clipboard, Excel,
' Word or a CSV file, using a DataGridView as the go-between. Export reads a picked table into the
' grid and sends it out, while import fills the grid from the chosen source and then builds a
' table from it. The remaining commands work on tables in place: joining two tables, stripping
' inline text formatting from cells, and scaling the text heights and cell margins of a table
' style.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.String
Imports System.Text

Imports GlobalRoutines.General
Imports GstexHandling
Imports GeneralMod.GenSelectMod

Imports ToolPac.SupportFunctions

Public Module TblCmdUtils

    ''' <summary>
    ''' Selects the target or source of ExportTo and ImportFrom. ImportFrom has cases only for Clip,
    ''' Excel and File, so Word leaves the grid empty and reports that no data was acquired.
    ''' </summary>
    Public Enum TblPrcFmt
        Clip = 1
        Excel = 2
        File = 3
        Word = 4
    End Enum

    Public Sub ExportTo(ExpOpt As TblPrcFmt)
        Dim Pea As New PromptEntityOptions(vbLf & "DS> Select Table Object:")
        Pea.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True makes the filter accept only Table entities exactly, not classes derived
        ' from it.
        Pea.AddAllowedClass(GetType(Table), True)
        Dim Per As PromptEntityResult = ActEdt.GetEntity(Pea)
        If Per.Status <> PromptStatus.OK Then Exit Sub
        ' The transaction stays open while the grid is filled, because the table object is read
        ' through it.
        Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Tbl As Table = Per.ObjectId.GetObject(OpenMode.ForRead)
            Using Dgv As New DataGridView
                Dgv.AllowUserToAddRows = False
                Dgv.ColumnHeadersVisible = False
                Dgv.FillFromTable(Tbl)
                Select Case ExpOpt
                    Case TblPrcFmt.Clip
                        Dgv.Copy
                    Case TblPrcFmt.Excel
                        Dgv.SendToExcel(True)
                    Case TblPrcFmt.File
                        Dgv.SendToFile
                    Case TblPrcFmt.WORD
                        Dgv.SendToWord(True)
                End Select
            End Using
            Trx.Commit()
        End Using
    End Sub

    Public Sub ImportFrom(ImpOpt As TblPrcFmt)
        ' Header rows are hidden and the blank new-row line is disabled, so RowCount counts only
        ' the rows that were actually loaded.
        Using Dgv As New DataGridView
            Dgv.AllowUserToAddRows = False
            Dgv.ColumnHeadersVisible = False
            Select Case ImpOpt
                Case TblPrcFmt.Clip
                    Dgv.Paste
                Case TblPrcFmt.Excel
                    Dgv.FillFromExcel
                Case TblPrcFmt.File
                    Dgv.FileLoad("Comma Separated Ascii (*.csv)", "")
            End Select
            ' An empty grid, from a cancelled or failed load or an unhandled option, never reaches
            ' SendToTable.
            If Dgv.RowCount > 0 Then
                ActEdt.EchoString("DS> Table Contains (" & Dgv.RowCount.ToString & ") Rows x (" & Dgv.ColumnCount.ToString & ") Columns:", True)
                Dgv.SendToTable
            Else
                ActEdt.EchoString("*** No Table Data Acquired ***", True)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Appends every row of the secondary table to the end of the primary table and then erases the
    ''' secondary table. This happens only when both tables have the same number of columns.
    ''' </summary>
    Public Sub JoinTwo()
        Dim IP0 As New PointXYZ()
        Dim Ssf As Long
        If (AcdApp.PmtGetObject("DS> Select Primary Table: ", Ssf, IP0, "ACAD_TABLE", "")) Then
            Dim Tb2 As Long
            If (AcdApp.PmtGetObject("DS> Select Secondary Table: ", Tb2, IP0, "ACAD_TABLE", "")) Then
                Dim Tbl2Erase As Boolean = False
                Dim Db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                Using Trx As Transaction = Db.TransactionManager.StartTransaction()
                    Dim TblRows As Integer
                    Dim TblCols As Integer
                    ' The Long values returned by the prompts are entity handles, and they are
                    ' turned back into ObjectIds here.
                    Dim Tbl1Obj As ObjectId = Db.GetObjectId(False, New Handle(Ssf), 0)
                    Dim Tbl1 As Table = DirectCast(Trx.GetObject(Tbl1Obj, OpenMode.ForWrite), Table)
                    TblRows = Tbl1.Rows.Count
                    TblCols = Tbl1.Columns.Count
                    Dim Tbl2Obj As ObjectId = Db.GetObjectId(False, New Handle(Tb2), 0)
                    Dim Tbl2 As Table = DirectCast(Trx.GetObject(Tbl2Obj, OpenMode.ForWrite), Table)
                    Dim Tbl2Rws As Integer = Tbl2.Rows.Count
                    Dim Tbl2Col As Integer = Tbl2.Columns.Count
                    ' When the column counts differ, the transaction is disposed without Commit,
                    ' so both tables stay unchanged.
                    If TblCols = Tbl2Col Then
                        ' New rows go in at the end and copy the height of the last existing row,
                        ' so the primary table needs at least one row. For example, with 5 primary
                        ' rows and 3 secondary rows, secondary rows 0 to 2 land in rows 5 to 7.
                        Tbl1.InsertRows(TblRows, Tbl1.Rows(TblRows - 1).Height, Tbl2Rws)
                        Dim SldCel As String = ""
                        ActEdt.ProgressInit("Joining:", Tbl2Rws)
                        For Jrw As Long = 0 To Tbl2Rws - 1
                            For Jcl As Long = 0 To Tbl2Col - 1
                                SldCel = Tbl2.Cells(Jrw, Jcl).GetTextString(FormatOption.FormatOptionNone)
                                ' Cells whose text fails IsValid are skipped and stay empty in the
                                ' new rows.
                                If IsValid(SldCel) Then
                                    Tbl1.Cells(TblRows + Jrw, Jcl).TextString = SldCel
                                End If
                            Next
                            ActEdt.ProgressBump()
                        Next
                        ActEdt.ProgressStop()
                        ' The secondary table is erased only after all of its cells have been
                        ' copied, inside the same transaction.
                        Tbl2.Erase()
                        Trx.Commit()
                        Tbl2Erase = True
                    End If
                End Using
                ActEdt.Redraw(Nothing, 1)
            End If
        End If
    End Sub

    Public Sub StripCodes()
        ' Each selected handle is handled in its own transaction, so tables that were already
        ' processed stay committed if a later one fails.
        Dim Ssf As List(Of Long) = AcdApp.PmtGetSelection("DS> Select Tables ...", {0}, {"ACAD_TABLE"})
        If Ssf.Count > 0 Then
            For Each Obj As Long In Ssf
                Dim Db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                Using Trx As Transaction = Db.TransactionManager.StartTransaction()
                    Dim Tbl As Table = DirectCast(Trx.GetObject(Db.GetObjectId(False, New Handle(Obj), 0), OpenMode.ForWrite), Table)
                    Dim CelStr As String = ""
                    Dim Tbrws As Integer = Tbl.Rows.Count
                    Dim Tbcls As Integer = Tbl.Columns.Count
                    For Jrw As Long = 0 To Tbrws - 1
                        For Jcl As Long = 0 To Tbcls - 1
                            ' Reading the text with IgnoreMtextFormat and writing it back replaces
                            ' each cell's formatted content with its plain text. Every row is
                            ' processed, including title and header rows.
                            CelStr = Tbl.Cells(Jrw, Jcl).GetTextString(FormatOption.IgnoreMtextFormat)
                            Tbl.Cells(Jrw, Jcl).TextString = CelStr
                        Next
                    Next
                    Trx.Commit()
                End Using
            Next
        End If
    End Sub

    Public Sub StyleScale()
        ActEdt.SetCommandHelp("")
        Using Trx As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim StyDic As Dictionary(Of String, ObjectId) = ActDbs.TableStyleDictionary(False)
            Dim StlLst As New Dictionary(Of String, String)
            Dim TblStl As TableStyle
            ' SelectItem is given style names mapped to ObjectId strings, and the chosen name is
            ' then used as a key into StyDic.
            For Each KvPr As KeyValuePair(Of String, ObjectId) In StyDic
                StlLst.Add(KvPr.Key, KvPr.Value.AsString)
            Next
            Dim StyNam As String = SelectItem("Select Style", StlLst, False)
            If IsValid(StyNam) Then
                Dim TblObj As ObjectId
                Dim IsfDbl As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                ' Zero and negative factors are rejected at the prompt, and pressing Enter gives
                ' the default of 1.
                IsfDbl.AllowZero = False
                IsfDbl.AllowNegative = False
                IsfDbl.DefaultValue = 1
                Dim Ipld As PromptDoubleResult = ActEdt.GetDouble(IsfDbl)
                If Ipld.Status = PromptStatus.OK Then
                    ' A factor of 2 turns a data text height of 2.5 into 5.0 and also doubles both
                    ' cell margins. Title, header and data rows are scaled alike.
                    If Not Ipld.Value.Equals(1) Then
                        TblObj = StyDic.Item(StyNam)
                        TblStl = DirectCast(TblObj.GetObject(OpenMode.ForWrite), TableStyle)
                        TblStl.SetTextHeight(TblStl.TextHeight(RowType.HeaderRow) * Ipld.Value, RowType.HeaderRow)
                        TblStl.SetTextHeight(TblStl.TextHeight(RowType.TitleRow) * Ipld.Value, RowType.TitleRow)
                        TblStl.SetTextHeight(TblStl.TextHeight(RowType.DataRow) * Ipld.Value, RowType.DataRow)
                        TblStl.HorizontalCellMargin *= Ipld.Value
                        TblStl.VerticalCellMargin *= Ipld.Value
                    Else
                        ActEdt.EchoString("DS> Scale factor 1.0, nothing to do !!!", True)
                    End If
                End If
            End If
            ' Commit runs on every path, including cancellation, but writes happen only after a
            ' valid factor other than 1.
            Trx.Commit()
        End Using
    End Sub

End Module
