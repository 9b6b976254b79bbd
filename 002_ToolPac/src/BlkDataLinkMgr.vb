' Keeps a grid of named data links, each row tying a block, one of its attribute tags, a table
' name and an OLE DB connection string together, and stores them in the drawing's DSTP_DATABLOCK
' XRecord dictionary. MainForm_Load reads each record into the grid, and Accept_Click purges the
' dictionary and then rewrites it from the grid rows. RowAdd_Click and SelCon_Click fill cells
' from file dialogs, block data and database schemas. ExpLnk_Click turns the current row into a
' new Access or Excel file holding one record per matching block insert, and the remaining
' handlers pass the grid to shared load, save, copy and export helpers.
Option Explicit On
Imports System.Data.SqlClient
Imports Microsoft.Win32

Public Class BlkDataLinkMgr

    ''' <summary>
    ''' Loaded from the registry value DatWrn in MainForm_Load and set by MainForm_Activated, which
    ''' writes DatWrn back so later sessions start with it set.
    ''' </summary>
    Dim WasWrn As Boolean = False
    ''' <summary>
    ''' Help topic key handed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "BlkDatLnk"
    ''' <summary>
    ''' Name of the XRecord dictionary that both MainForm_Load and Accept_Click work on.
    ''' </summary>
    Const DicNam As String = "DSTP_DATABLOCK"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Runs before any row is written, so whatever it removes is replaced only by the rows the
        ' loop below writes.
        GenOther.XRecordPurgeX(DicNam)

        ' Five slots: Val(0) is the "1.0" marker that MainForm_Load checks, and Val(1) to Val(4)
        ' are grid columns 1 to 4; every entry uses group code 1001.
        Dim Ind(4) As Short
        Dim Val(4) As String

        ' The loop stops at RowCount - 2, so the grid's final row is never stored; column 0
        ' becomes the record key.
        For I% = 0 To PrcGrd.RowCount - 2
            Dim Key$ = PrcGrd(0, I%).Value

            Ind(0) = 1001
            Val(0) = "1.0"

            Ind(1) = 1001
            Val(1) = PrcGrd(1, I%).Value

            Ind(2) = 1001
            Val(2) = PrcGrd(2, I%).Value

            Ind(3) = 1001
            Val(3) = PrcGrd(3, I%).Value

            Ind(4) = 1001
            Val(4) = PrcGrd(4, I%).Value

            GenOther.XRecordSetX(DicNam, Key$, Ind, Val)
        Next I%

        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ExpLnk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpLnk.Click

        'NOTE:This module assumes that the block does not have a block table associated with it.
        'The Table Name must be unique.

        'Prompt to create empty DB/XLS
        'Create block temporatory table and populate with data.

        Dim LnkNam$ = PrcGrd(0, PrcGrd.CurrentCell.RowIndex).Value
        Dim BlkNam$ = PrcGrd(1, PrcGrd.CurrentCell.RowIndex).Value
        Dim TagNam$ = PrcGrd(2, PrcGrd.CurrentCell.RowIndex).Value
        Dim TblNam$ = PrcGrd(3, PrcGrd.CurrentCell.RowIndex).Value


        ' All four cells must pass IsValid; the column 4 connection string isn't checked because a
        ' new one is built from the chosen file.
        If IsValid(LnkNam$) And IsValid(BlkNam$) And
           IsValid(TagNam$) And IsValid(TblNam$) Then

            'Create data file
            Dim SavFil As New SaveFileDialog
            SavFil.Filter = _
                        "All Supported Formats|*.mdb;*.xls|" & _
                        "Microsoft Access Database (*.mdb)|*.mdb|" & _
                        "Microsoft Excel Spreadsheets (*.xls)|*.xls"
            SavFil.Title = "Create Data File"

            'Establish access to DB file
            If SavFil.ShowDialog = Windows.Forms.DialogResult.OK Then

                Dim Prvid As String = ""
                Dim Tail As String = ""

                ' Both formats use Jet 4.0, and Excel adds the Excel 8.0 extended property; for
                ' x.xls the string becomes Provider=Microsoft.Jet.OLEDB.4.0; Data Source='x.xls';
                ' Extended Properties=Excel 8.0;
                Select Case System.IO.Path.GetExtension(SavFil.FileName).ToUpper
                    Case Is = ".MDB"
                        Prvid = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='"
                        Tail = "';"
                    Case Is = ".XLS"
                        Prvid = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='"
                        Tail = "'; Extended Properties=Excel 8.0;"
                End Select

                'Delete existing file.
                Dim ConStr$ = Prvid & SavFil.FileName & Tail
                ' Any file already at the chosen path is deleted before the table is created, so
                ' its contents are lost.
                IO.File.Delete(SavFil.FileName)

                Dim SqlStr$ = ""


                'Create new block table
                Dim TagLst As List(Of String) = GenOther.BlockAttrTagsX(BlkNam$)
                ' Bracketed column list reused by every INSERT below; tags A and B give [A],[B].
                Dim Flds$ = "[" & Join(TagLst.ToArray, "],[") & "]"

                Using OleConn As New OleDb.OleDbConnection(ConStr$)

                    Dim OleComm As New OleDb.OleDbCommand
                    OleComm.Connection = OleConn
                    OleConn.Open()

                    'Create block links table

                    SqlStr$ = ""

                    ' One char(128) column per attribute tag in TagLst order; the IIf adds a comma
                    ' only once DefStr is non-empty, so tags A and B give CREATE TABLE [T] ([A]
                    ' char(128), [B] char(128)).
                    SqlStr$ &= "CREATE TABLE [" & TblNam$ & "] ("

                    Dim DefStr$ = ""
                    For Each FldNam$ In TagLst
                        DefStr$ &= IIf(IsValid(DefStr), ", ", "")
                        DefStr$ &= "[" & FldNam$ & "] char(128)"
                    Next

                    SqlStr$ &= DefStr$ & ")"

                    OleComm.CommandText = SqlStr$
                    OleComm.ExecuteNonQuery()

                    ' Selection filter by DXF group codes: code 0 (entity type) must be INSERT and
                    ' code 2 (block name) must be the row's block.
                    Dim Ind2(1) As Short
                    Dim Val2(1) As String
                    Ind2(0) = 0
                    Val2(0) = "INSERT"
                    Ind2(1) = 2
                    Val2(1) = BlkNam$
                    Dim InsLst As List(Of Long) =
                            AcdApp.GetSelectSetX(Ind2, Val2, "", Nothing)

                    If InsLst.Count > 0 Then

                        Dim InsDat As New GenTypeDef.DsInsertX
                        Dim TagTbl As New Dictionary(Of String, String)

                        For Each InsId As Long In InsLst
                            ' An insert is exported only when InsertGetX succeeds and its tag
                            ' table holds the row's tag; lookups use the uppercased name, so
                            ' TagTbl keys are matched in upper case.
                            If GenOther.InsertGetX(InsId, InsDat, TagTbl) Then
                                If TagTbl.ContainsKey(TagNam.ToUpper) Then

                                    SqlStr$ = "insert into [" & TblNam$ & "] (" & Flds$ & ") values("
                                    ' OLE DB binds ? markers by position and ignores the parameter
                                    ' names, so parameters must be added in the same TagLst order
                                    ' used for Flds; clearing first stops the previous insert's
                                    ' values from piling up.
                                    OleComm.Parameters.Clear()

                                    Dim ValStr$ = ""
                                    For Each FldNam$ In TagLst
                                        ValStr$ &= IIf(IsValid(ValStr), ", ", "")
                                        ValStr$ &= "?"
                                        If TagTbl.ContainsKey(FldNam.ToUpper) Then
                                            OleComm.Parameters.AddWithValue("@p" & OleComm.Parameters.Count, TagTbl(FldNam.ToUpper))
                                        Else
                                            ' A tag this insert lacks is stored as NULL, which
                                            ' keeps the parameter count equal to the column count.
                                            OleComm.Parameters.AddWithValue("@p" & OleComm.Parameters.Count, DBNull.Value)
                                        End If
                                    Next

                                    SqlStr$ &= ValStr$ & ")"

                                    OleComm.CommandText = SqlStr$
                                    OleComm.ExecuteNonQuery()

                                End If

                            End If
                        Next

                    End If

                    ' Once the connection closes, the row's column 4 is set to the new file's
                    ' connection string, so SelCon_Click can list tables from it.
                    OleConn.Close()
                End Using

                'Assign to table
                PrcGrd(4, PrcGrd.CurrentCell.RowIndex).Value = ConStr

            End If

        Else
            MsgBox("Name, Block, Tag & Table Fields Cannot be Blank!", _
                  vbExclamation, Me.Text)
        End If

    End Sub

    ''' <summary>
    ''' Fires on every activation; the flag limits the message to the first one shown.
    ''' </summary>
    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not WasWrn Then
            WasWrn = True
            MsgBox( _
                "" _
                & "Warning: The software has the ability to make numerous" & vbCrLf _
                & "irreversable changes to multiple datasources without" & vbCrLf _
                & "prompting.  As such, it is highly recommended that you" & vbCrLf _
                & "experiment with a copy of drawings and data files before" & vbCrLf _
                & "implementing on actual drawings/data.", _
                MsgBoxStyle.Exclamation, "ToolPac One Time Warning")
            RegPutValue("ToolPac", "AppGenSet", "DatWrn", True)
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' False is passed as the fallback, so without a stored value the warning is shown.
        WasWrn = CType(RegGetValue("ToolPac", "AppGenSet", "DatWrn", False), Boolean)

        Dim SrcLst As List(Of String) = GenOther.XRecordKeysX(DicNam)
        If SrcLst.Count > 0 Then

            Dim Ind() As Short = Nothing
            Dim Val() As Object = Nothing

            For Each Key In SrcLst
                Dim BlkNam$ = ""
                Dim TagNam$ = ""
                Dim TblNam$ = ""
                Dim ConStr$ = ""

                If GenOther.XRecordGetX(DicNam, Key, Ind, Val) Then

                    ' Only records marked "1.0" fill the cells, and any other record still adds a
                    ' row holding just its key. Rows.Add puts Val(1) to Val(4) into columns 1 to
                    ' 4, the same order Accept_Click wrote them, so a save and reload keeps each
                    ' cell in place.
                    If Val(0) = "1.0" Then
                        TagNam = Val(1)
                        TblNam = Val(2)
                        BlkNam = Val(3)
                        ConStr = Val(4)
                    End If
                    PrcGrd.Rows.Add(Key, TagNam, TblNam, BlkNam, ConStr)
                End If
            Next

        End If

    End Sub

    Private Sub RowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowAdd.Click

        Dim OpnFil As New OpenFileDialog
        OpnFil.Filter = _
                    "All Supported Formats|*.mdb;*.xls|" & _
                    "Microsoft Access Database (*.mdb)|*.mdb|" & _
                    "Microsoft Excel Spreadsheets (*.xls)|*.xls"
        OpnFil.Title = "Select Data Source"

        If OpnFil.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim Prvid As String = ""
            Dim Tail As String = ""

            ' Same provider choice as ExpLnk_Click, but here the file is only referenced, never
            ' created or deleted.
            Select Case System.IO.Path.GetExtension(OpnFil.FileName).ToUpper
                Case Is = ".MDB"
                    Prvid = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='"
                    Tail = "';"
                Case Is = ".XLS"
                    Prvid = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='"
                    Tail = "'; Extended Properties=Excel 8.0;"
            End Select

            Dim Prsnt As Boolean = False

            'Data File
            Dim KeyNam$ = System.IO.Path.GetFileNameWithoutExtension(OpnFil.FileName)

            ' Case-insensitive check against the stored rows; picking Parts.mdb when PARTS already
            ' exists makes the new row take DateTimeKey(Nothing) as its name instead.
            For I = 0 To PrcGrd.RowCount - 2
                If Convert.ToString(PrcGrd(0, I).Value).ToUpper = KeyNam.ToUpper Then
                    Prsnt = True
                    Exit For
                End If
            Next

            Dim LnkNam$ = IIf(Not Prsnt,
                KeyNam$, DateTimeKey(Nothing))

            Dim ConStr$ = Prvid & OpnFil.FileName & Tail

            ' Block, tag and table start blank, to be filled by SelCon_Click or by hand.
            PrcGrd.Rows.Add(LnkNam, "", "", "", ConStr)

        End If

    End Sub

    Private Sub SelCon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelCon.Click

        Dim SelLst As New List(Of String)

        ' The offered list depends on the current column: 1 lists blocks, 2 lists the row's block
        ' tags, 3 lists tables in the row's data source; any other column gives an empty list and
        ' no picker.
        Select Case PrcGrd.CurrentCell.ColumnIndex
            Case Is = 1
                Dim BlkLst As List(Of String) = GenOther.BlockListX(False, False)
                SelLst.AddRange(BlkLst.ToArray)
            Case Is = 2
                Dim BlkNam$ = PrcGrd(1, PrcGrd.CurrentCell.RowIndex).Value
                If IsValid(BlkNam) Then
                    Dim TagNams As List(Of String) = GenOther.BlockAttrTagsX(BlkNam)
                    SelLst.AddRange(TagNams.ToArray)
                Else
                    MsgBox("Block Name Cell is Blank", vbExclamation, Me.Text)
                End If
            Case Is = 3
                Dim ConStr$ = PrcGrd(4, PrcGrd.CurrentCell.RowIndex).Value

                If IsValid(ConStr$) Then
                    Using OleConn As New OleDb.OleDbConnection(ConStr$)
                        OleConn.Open()
                        ' The restriction array filters on TABLE_TYPE "Table", leaving out views
                        ' and system tables; column 2 of each schema row is TABLE_NAME.
                        Dim TblScm As DataTable = OleConn.GetSchema("Tables", New String() {Nothing, Nothing, Nothing, "Table"})
                        For I% = 0 To TblScm.Rows.Count - 1
                            Dim Val$ = TblScm.Rows(I%)(2).ToString
                            SelLst.Add(Val$)
                        Next
                        OleConn.Close()
                    End Using
                Else
                    MsgBox("Connection String is Blank", vbExclamation, Me.Text)
                End If
        End Select

        If SelLst.Count > 0 Then
            ' A blank choice leaves the cell unchanged; EndEdit commits a chosen value instead of
            ' leaving it as a pending edit.
            Dim Dat$ = SelectItem("Select Value", ToDictionary(SelLst, ""), False)

            If IsValid(Dat$) Then
                PrcGrd.Item(PrcGrd.CurrentCell.ColumnIndex, PrcGrd.CurrentCell.RowIndex).Value = Dat
                PrcGrd.EndEdit()
            End If
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey selects this form's help topic.
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub TblLod_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles TblLod.Click
        ' In this class only Accept_Click writes the XRecord dictionary, so a grid loaded from a
        ' .tdl file reaches the drawing only once accepted.
        FileLoad(PrcGrd, "ToolPac Data Links (*.tdl)", "")
    End Sub

    Private Sub TblNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblNew.Click
        ' Clears the grid only; with no rows, a later Accept_Click writes no records after
        ' purging.
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub TblSav_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles TblSav.Click
        FileSave(PrcGrd, "ToolPac Data Links (*.tdl)")
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' This and the following toolbar handlers each pass the whole grid to a shared clipboard
        ' or export helper.
        Copy(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, _
             ByVal e As System.EventArgs) Handles TbrExl.Click
        SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, _
                  ByVal e As System.EventArgs) Handles TbrPrt.Click
        SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles TbrWrd.Click
        SendToWord(PrcGrd, False)
    End Sub

End Class
