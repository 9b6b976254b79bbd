' Lets the user keep a grid of data links and export block attribute values to a file. Each row
' holds, in columns 0 to 4, a link name, a block name, a tag, a table name and an OLE DB
' connection string, and every handler here uses that column order. On load the grid is filled
' from records stored under the DSTP_DATABLOCK dictionary, and Accept writes every row back there
' before closing. RowAdd and SelCon fill in cells, and ExpLnk creates a table in a new .mdb or
' .xls file with one row per matching block insert. The remaining toolbar handlers pass the grid
' to helpers for loading, saving, copying and export.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Public Class BlkDataLinkMgr : Inherits Form

#Region " Fields & Constants "
#Region " Fields "

    ' Private fields
    Private WasWrn As New Boolean

    ' Objects for help
    Private ObjKey As String = "BlkDatLnk"

    ' Dictionary name
    Private Const DicNam = "DSTP_DATABLOCK"

#End Region
#End Region

#Region " Constructors "
    Public Sub New()

        InitializeComponent()
    End Sub
#End Region

#Region " Routines "

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' The dictionary is passed to XRecordPurgeX before the loop writes a record for each row,
        ' so the stored set is rebuilt from what the grid shows now.
        XRecordPurgeX(DicNam)

        Dim LinNam As String
        ' Each record carries five values, each with its own type code; all five get the same code
        ' 1001 here.
        Dim ValVrt(4) As Short
        Dim InpVal(4) As String

        ' The loop stops at RowCount - 2, so the grid's last row is never written, as in
        ' RowAdd_Click's duplicate search.
        For Ind As Integer = 0 To PrcGrd.RowCount - 2
            LinNam = CStr(PrcGrd.Item(0, Ind).Value)
            ValVrt(0) = 1001
            ' Slot 0 holds the format tag "1.0", which MainForm_Load checks before it reads slots
            ' 1 to 4 back into the block, tag, table and connection columns.
            InpVal(0) = "1.0"
            ValVrt(1) = 1001
            InpVal(1) = CStr(PrcGrd.Item(1, Ind).Value)
            ValVrt(2) = 1001
            InpVal(2) = CStr(PrcGrd.Item(2, Ind).Value)
            ValVrt(3) = 1001
            InpVal(3) = CStr(PrcGrd.Item(3, Ind).Value)
            ValVrt(4) = 1001
            InpVal(4) = CStr(PrcGrd.Item(4, Ind).Value)
            XRecordSetX(DicNam, LinNam, ValVrt, InpVal)
        Next

        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ExpLnk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpLnk.Click

        ' All four values come from the row of the current cell; column 4 is not read because the
        ' export builds its own connection string from the file chosen below.
        Dim LnkNam As String = CStr(PrcGrd.Item(0, PrcGrd.CurrentCell.RowIndex).Value)
        Dim BlkNam As String = CStr(PrcGrd.Item(1, PrcGrd.CurrentCell.RowIndex).Value)
        Dim BlkTag As String = CStr(PrcGrd.Item(2, PrcGrd.CurrentCell.RowIndex).Value)
        Dim TblNam As String = CStr(PrcGrd.Item(3, PrcGrd.CurrentCell.RowIndex).Value)

        If SupExtStrings.IsValid(LnkNam) And SupExtStrings.IsValid(BlkNam) And SupExtStrings.IsValid(BlkTag) And SupExtStrings.IsValid(TblNam) Then
            Dim DlgBox As SaveFileDialog
            Dim PrtTmp, EprTmp, ConStr, PrtStr, EprStr As String
            Dim TblScr, AttStr, InsStr As String
            Dim BlkAtt As List(Of String)
            Dim FilExt As String

            DlgBox = New SaveFileDialog
            DlgBox.Filter = "All Supported Formats|*.mdb;*.xls" & _
                "|Microsoft Access Database (*.mdb)|*.mdb" & _
                "|Microsoft Excel Spreadsheets (*.xls)|*.xls"
            DlgBox.Title = "Create Data File"

            If DlgBox.ShowDialog = DialogResult.OK Then

                PrtTmp = "" : EprTmp = ""
                ' Only .MDB and .XLS, compared in upper case, get a Jet prefix and suffix; any
                ' other extension leaves both empty, so the connection string is just the bare
                ' file name.
                FilExt = IO.Path.GetExtension(DlgBox.FileName).ToUpper
                If FilExt = ".MDB" Then
                    PrtTmp = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='"
                    EprTmp = "';"
                ElseIf FilExt = ".XLS" Then
                    PrtTmp = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='"
                    EprTmp = "'; Extended Properties=Excel 8.0;"
                End If

                ConStr = PrtTmp & DlgBox.FileName & EprTmp
                ' An existing file at the chosen path is removed first, so the CREATE TABLE below
                ' does not meet an earlier table of the same name.
                System.IO.File.Delete(DlgBox.FileName)

                TblScr = ""
                BlkAtt = BlockAttrTagsX(BlkNam)
                ' The block's attribute tags become a bracketed column list, e.g. tags A and B
                ' give "[A],[B]", used as the column list of every INSERT.
                AttStr = "[" & Join(BlkAtt.ToArray, "],[") & "]"

                'Create connection
                Using OleCon As New OleDb.OleDbConnection(ConStr)

                    'Creating commands
                    Dim cmd As OleDbCommand = New OleDbCommand

                    'Assign connection to command
                    cmd.Connection = OleCon

                    'Open connection
                    OleCon.Open()

                    TblScr = ""
                    ' Builds one char(128) column per attribute tag, e.g. table T with tags A and
                    ' B gives "CREATE TABLE [T] ([A] char(128), [B] char(128))"; the IIf adds ", "
                    ' only once PrtStr is no longer empty.
                    TblScr &= "CREATE TABLE [" & TblNam & "] ("
                    PrtStr = ""
                    For Each Txt As String In BlkAtt
                        PrtStr &= IIf(SupExtStrings.IsValid(PrtStr), ", ", "")
                        PrtStr &= "[" & Txt & "] char(128)"
                    Next
                    TblScr &= PrtStr & ")"
                    cmd.CommandText = TblScr
                    cmd.ExecuteNonQuery()

                    'Write data
                    Dim FilBlk(1) As Short
                    Dim FilVal(1) As String
                    ' Selection filter codes and values go in parallel arrays: code 0 is paired
                    ' with "INSERT" and code 2 with the chosen block name.
                    FilBlk(0) = 0 : FilVal(0) = "INSERT"
                    FilBlk(1) = 2 : FilVal(1) = BlkNam
                    Dim SS As Generic.List(Of Long) = GetSelectSetX(FilBlk, FilVal, "", Nothing)
                    If SS.Count > 0 Then
                        Dim InsDef As New DsInsertX
                        Dim Attributes As New Generic.Dictionary(Of String, String)
                        For Each Obj As Long In SS
                            ' An insert is exported only if InsertGetX succeeds and its attributes
                            ' contain the chosen tag; attribute keys are looked up in upper case.
                            If InsertGetX(Obj, InsDef, Attributes) Then
                                If Attributes.ContainsKey(BlkTag.ToUpper) Then
                                    'Add Insert Commands
                                    InsStr = "insert into [" & TblNam & "] (" & AttStr & ") values("
                                    PrtTmp = ""
                                    ' The same command object is reused for every row, so the
                                    ' parameters left from the previous INSERT must be cleared
                                    ' first.
                                    cmd.Parameters.Clear()
                                    For Each Txt As String In BlkAtt
                                        PrtStr = ""
                                        PrtTmp &= IIf(SupExtStrings.IsValid(PrtTmp), ", ", "")
                                        If Attributes.ContainsKey(Txt.ToUpper) Then
                                            ' Every value, numeric or not, becomes a "?"
                                            ' placeholder. OLE DB
                                            ' binds placeholders by order, so the "@p" names only
                                            ' need to be distinct.
                                            PrtTmp &= "?"
                                            cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, Attributes(Txt.ToUpper))
                                        Else
                                            ' A tag the insert lacks becomes a literal NULL, so
                                            ' the value count still matches AttStr, e.g. tags A
                                            ' and B with only A present give "values(?, NULL)".
                                            PrtTmp &= "NULL"
                                        End If
                                    Next
                                    InsStr &= PrtTmp & ")"
                                    cmd.CommandText = InsStr
                                    cmd.ExecuteNonQuery()
                                End If
                            End If
                        Next Obj
                    End If

                    'Remove resources
                    OleCon.Close()
                End Using

                ' The new file's connection string is put into the row's connection column, so
                ' SelCon can later list its tables; it is stored only when Accept writes the grid.
                PrcGrd.Item(4, PrcGrd.CurrentCell.RowIndex).Value = ConStr

            End If
        Else
            MsgBox("Name, Block, Tag & Table Fields Cannot be Blank!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub MainForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' WasWrn is loaded from the registry in MainForm_Load, which runs before the first
        ' Activated, so the warning appears only while the stored flag is False. After that both
        ' the field and the registry flag are set, so later activations and later sessions skip
        ' it.
        If WasWrn = False Then
            WasWrn = True
            Dim WrnMsg As String = ""
            WrnMsg &= "Warning: The software has the ability to make numerous" & vbNewLine
            WrnMsg &= "irreversable changes to multiple datasources without" & vbNewLine
            WrnMsg &= "prompting.  As such, it is highly recommended that you" & vbNewLine
            WrnMsg &= "experiment with a copy of drawings and data files before" & vbNewLine
            WrnMsg &= "implementing on actual drawings/data."
            MsgBox(WrnMsg, vbExclamation, "ToolPac One Time Warning")
            RegPutValue("ToolPac", "AppGenSet", "DatWrn", True)
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim LnkLst As List(Of String)
        Dim ValVrt() As Short
        Dim FilVal() As Object
        Dim LnkNam As String
        Dim LnkBlk As String
        Dim LnkBlkTag As String
        Dim LnkTbl As String
        Dim LnkCon As String

        'Get WasWrn
        WasWrn = CBool(RegGetValue("ToolPac", "AppGenSet", "DatWrn", False))

        'Build links in datagridview
        LnkLst = XRecordKeysX(DicNam)
        ' With no stored keys the grid keeps whatever rows the designer gave it.
        If LnkLst.Count > 0 Then
            ValVrt = Nothing
            FilVal = Nothing
            For Each LnkNam In LnkLst
                LnkBlk = ""
                LnkBlkTag = ""
                LnkTbl = ""
                LnkCon = ""
                ' A key whose record cannot be read adds no row at all.
                If XRecordGetX(DicNam, LnkNam, ValVrt, FilVal) Then
                    ' Records whose slot 0 is not "1.0" still add a row with their name, but the
                    ' block, tag, table and connection cells stay empty.
                    If FilVal(0) = "1.0" Then
                        LnkBlk = CStr(FilVal(1))
                        LnkBlkTag = CStr(FilVal(2))
                        LnkTbl = CStr(FilVal(3))
                        LnkCon = CStr(FilVal(4))
                    End If
                    PrcGrd.Rows.Add(LnkNam, LnkBlk, LnkBlkTag, LnkTbl, LnkCon)
                End If
            Next
        End If
    End Sub

    Private Sub RowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowAdd.Click
        Dim LnkNam As String
        Dim LnkCon As String
        Dim PrtTmp As String
        Dim EprTmp As String
        Dim DrwNam As String
        Dim DlgBox As OpenFileDialog
        Dim FilExt As String
        Dim Found As Boolean
        Dim Ind As Integer

        DlgBox = New OpenFileDialog
        DlgBox.Filter = "All Supported Formats|*.mdb;*.xls" & _
            "|Microsoft Access Database (*.mdb)|*.mdb" & _
            "|Microsoft Excel Spreadsheets (*.xls)|*.xls"
        DlgBox.Title = "Select Data Source"

        If DlgBox.ShowDialog = DialogResult.OK Then
            PrtTmp = "" : EprTmp = ""
            ' Connection prefix and suffix are chosen the same way as in ExpLnk_Click, so a file
            ' picked here yields the same string an export would store.
            FilExt = IO.Path.GetExtension(DlgBox.FileName).ToUpper
            If FilExt = ".MDB" Then
                PrtTmp = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='"
                EprTmp = "';"
            ElseIf FilExt = ".XLS" Then
                PrtTmp = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source='"
                EprTmp = "'; Extended Properties=Excel 8.0;"
            End If

            Found = False
            DrwNam = System.IO.Path.GetFileNameWithoutExtension(DlgBox.FileName)
            For Ind = 0 To PrcGrd.RowCount - 2
                ' Names are compared case-insensitively, and Convert.ToString turns an empty cell
                ' into an empty string, so blank rows do not throw.
                If System.Convert.ToString(PrcGrd.Item(0, Ind).Value).ToUpper = DrwNam.ToUpper Then Found = True : Exit For
            Next

            ' The file name becomes the link name unless it is already in use; then DateTimeKey
            ' supplies one, e.g. picking Parts.mdb when a row is already named "PARTS".
            LnkNam = CStr(IIf(Found = False, DrwNam, DateTimeKey(Nothing)))

            LnkCon = PrtTmp & DlgBox.FileName & EprTmp
            PrcGrd.Rows.Add(LnkNam, "", "", "", LnkCon)
        End If

    End Sub

    Private Sub SelCon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelCon.Click
        Dim PrtLst As New Generic.List(Of String)
        Dim EprStr As String
        Dim PrtStr As String
        Dim NewStr As String

        ' What is offered depends on the current column: 1 lists blocks, 2 lists the attribute
        ' tags of the row's block, and 3 lists tables reachable through the row's connection
        ' string; columns 0 and 4 offer nothing.
        Select Case PrcGrd.CurrentCell.ColumnIndex
            Case 1
                Dim BlkLst As List(Of String) = BlockListX(False, False)
                PrtLst.AddRange(BlkLst.ToArray)
            Case 2
                EprStr = CStr(PrcGrd.Item(1, PrcGrd.CurrentCell.RowIndex).Value)
                If SupExtStrings.IsValid(EprStr) Then
                    Dim BlkAtt As List(Of String) = BlockAttrTagsX(EprStr)
                    PrtLst.AddRange(BlkAtt.ToArray)
                Else
                    MsgBox("Block Name Cell is Blank", MsgBoxStyle.Exclamation, Me.Text)
                End If
            Case 3
                'List tables
                EprStr = CStr(PrcGrd.Item(4, PrcGrd.CurrentCell.RowIndex).Value)
                If SupExtStrings.IsValid(EprStr) Then

                    'Create connection
                    Using conn As New OleDbConnection(EprStr)

                        ' Connection must be Open
                        conn.Open()

                        ' The fourth restriction, "Table", limits the schema rows to user tables,
                        ' and column 2 of each row is the table name.
                        Dim ColSch As DataTable = conn.GetSchema("Tables", New String() {Nothing, Nothing, Nothing, "Table"})
                        For Tbl As Integer = 0 To ColSch.Rows.Count - 1
                            PrtStr = ColSch.Rows(Tbl)(2).ToString
                            PrtLst.Add(PrtStr)
                        Next

                        ' Take care of returning resources to the pool and de-allocating resources
                        conn.Close()
                    End Using
                Else
                    MsgBox("Connection String is Blank", MsgBoxStyle.Exclamation, Me.Text)
                End If
        End Select

        ' An empty list, from an unlisted column, a blank prerequisite cell or a source with no
        ' tables, skips the selection dialog.
        If PrtLst.Count > 0 Then
            NewStr = SelectItem("Select Value", SupExtStrings.ToDictionary(PrtLst, ""), False)
            If SupExtStrings.IsValid(NewStr) Then
                ' The choice is written only when it is valid, and EndEdit commits it so the grid
                ' value matches what is shown.
                PrcGrd.Item(PrcGrd.CurrentCell.ColumnIndex, PrcGrd.CurrentCell.RowIndex).Value = NewStr
                PrcGrd.EndEdit()
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' The help topic is picked by ObjKey, "BlkDatLnk".
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub TblLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblLod.Click
        ' Rows are loaded from a ToolPac Data Links (*.tdl) file; stored records change only when
        ' Accept is pressed.
        FileLoad(PrcGrd, "ToolPac Data Links (*.tdl)", "")
    End Sub

    Private Sub TblNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblNew.Click
        ' Only the grid is emptied; the records under DicNam stay as they are until Accept
        ' rewrites them from the now empty grid.
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub TblSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblSav.Click
        ' The grid is saved to a .tdl file, separate from the records Accept writes.
        FileSave(PrcGrd, "ToolPac Data Links (*.tdl)")
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' Copies the grid contents through the shared grid helper.
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        ' Passes the grid to SendToTable, unlike the Excel, browser and Word exports, which go
        ' through SupExtDataGrid.
        SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

#End Region

End Class
