' Fills block attribute values in a drawing from rows of an external table file. The user first
' picks inserts with SelObj, which stores their handles in HndCol and lists their attribute tags
' in AttLst. TblRet then loads table names from the chosen file into TblLst. Accept reads the
' whole table, finds the header column whose name matches the chosen key tag, and for each insert
' copies the first row whose key value matches into any attributes named like the table's columns.
' Accept does nothing until a file, a table and at least one selected insert are present.
Imports ToolPac.SupGenSystem
Imports ToolPac.GenTypeDef

Public Class AttPopulate
    Private HndCol As New List(Of Long)
    Private ObjKey As String = "BlkAttPop"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If IsValid(FilNam.Text) AndAlso IsValid(TblLst.Text) AndAlso HndCol.Count > 0 Then
            Cursor = Cursors.WaitCursor
            ' Lets the window repaint with the wait cursor before the blocking table read.
            DoEvents()
            '
            Dim DataA(,) As String = DbGetAllData(FilNam.Text, TblLst.Text)
            '
            Cursor = Cursors.Default
            DoEvents()
            '
            If DataA.GetUpperBound(0) > 0 Then
                Dim Rws As Integer = UBound(DataA)
                Dim Cls As Integer = UBound(DataA, 2)
                Dim KeyC As Short = -1
                ' Finds the key column by comparing header names case-insensitively to the chosen
                ' tag; KeyC stays -1 if none match.
                For Z As Short = 0 To Cls
                    If DataA(0, Z).ToUpper = AttLst.Text.ToUpper Then
                        KeyC = Z
                        Exit For
                    End If
                Next
                If KeyC > -1 Then
                    Dim Pnt As Integer = 0
                    Dim DataZ As New DsInsertX
                    For Each InsHnd As Long In HndCol
                        Dim AttD As New Dictionary(Of String, String)
                        ' Skips inserts that fail to read, have no attributes, or lack the key
                        ' tag, though they still count toward progress.
                        If InsertGetX(InsHnd, DataZ, AttD) AndAlso DataZ.HasAtt AndAlso AttD.ContainsKey(AttLst.Text) Then
                            Dim AKey As String = AttD(AttLst.Text).ToUpper
                            For X As Integer = 1 To Rws
                                ' Only the first row whose key value matches (ignoring case) is
                                ' applied, because of the Exit For below.
                                If UCase(DataA(X, KeyC)) = AKey.ToUpper Then
                                    For Z As Short = 0 To Cls
                                        ' Overwrites only attributes whose tag is a key in AttD
                                        ' equal to a column name; other columns are ignored.
                                        If AttD.ContainsKey(DataA(0, Z)) Then AttD(DataA(0, Z)) = DataA(X, Z)
                                    Next
                                    ' Passes the merged dictionary to InsertUpdateX for this
                                    ' insert.
                                    InsertUpdateX(InsHnd, New DsInsertX, AttD, True)
                                    Exit For
                                End If
                            Next
                        End If
                        '
                        Pnt += 1
                        ' Percent of handles processed so far, truncated; for example 3 of 4 gives
                        ' Int(75) = 75.
                        Dim PctV As Object = Int(Pnt / HndCol.Count * 100)
                        ProBar.Value = PctV
                        ProLbl.Text = PctV.ToString & "%"
                        DoEvents()
                    Next
                Else
                    MsgBox("Exteral Data Does Not Contain Key Field", MsgBoxStyle.Exclamation, Text)
                End If
            End If
            ' The form closes after processing, and also after the missing-key message.
            Close()
        End If
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Debugger.IsAttached Then FilNam.Text = "E:\Drawing\AttrPopu.xls"
        '
        Dim BlockList As List(Of String) = BlockListX(False, True)
        If BlockList IsNot Nothing Then BlkLst.Items.AddRange(BlockList.ToArray)
        ' Called directly so BlkLst's enabled state matches the checkbox's initial value.
        FltBlk_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        Dim Dialog As OpenFileDialog = New OpenFileDialog
        Dialog.Filter = DbExtFilter()
        Dialog.Title = "Select Data Source"
        If Dialog.ShowDialog = DialogResult.OK Then FilNam.Text = Dialog.FileName
    End Sub

    Private Sub FltBlk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FltBlk.CheckedChanged
        BlkLst.Enabled = FltBlk.Checked
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp(ObjKey)
    End Sub

    Private Sub SelObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelObj.Click
        ' Hides the form while the user picks objects in the drawing, then shows it again at the
        ' end.
        Hide()
        Dim Typs() As Short = Nothing
        Dim Dats() As String = Nothing
        '
        If FltBlk.Checked Then
            If IsValid(BlkLst.Text) Then
                ' Filter pairs: type code 0 limits the selection to INSERT, code 2 carries the
                ' chosen block name, and code 66 is set to 1.
                ReDim Typs(2)
                ReDim Dats(2)
                '
                Typs(0) = 0
                Dats(0) = "INSERT"
                Typs(1) = 2
                Dats(1) = BlkLst.Text
                Typs(2) = 66
                Dats(2) = 1
            Else
                MsgBox("With filtering enabled, block name cannot be blank. ", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            ReDim Typs(1)
            ReDim Dats(1)
            '
            Typs(0) = 0
            Dats(0) = "INSERT"
            Typs(1) = 66
            Dats(1) = 1
        End If
        '
        HndCol = PmtGetSelection("Select Inserts to Process", Typs, Dats)
        If HndCol.Count > 0 Then
            Dim DataZ As New DsInsertX
            Dim AttD As New Dictionary(Of String, String)
            For Each InsHnd As Long In HndCol
                If InsertGetX(InsHnd, DataZ, AttD) AndAlso DataZ.HasAtt Then
                    For Each Entry As KeyValuePair(Of String, String) In AttD
                        ' Tags are stored in upper case and added only once, even when several
                        ' inserts share them.
                        If Not AttLst.Items.Contains(Entry.Key.ToUpper) Then AttLst.Items.Add(Entry.Key.ToUpper)
                    Next
                End If
            Next
            If AttLst.Items.Count > 0 Then AttLst.SelectedIndex = 0
        End If
        Show()
    End Sub

    Private Sub TblRet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblRet.Click
        If IsValid(FilNam.Text) Then
            TblLst.Items.Clear()
            TblLst.Items.AddRange(DbGetTableList(FilNam.Text).ToArray)
            If TblLst.Items.Count > 0 Then TblLst.SelectedIndex = 0
        Else
            MsgBox("Specify Filename First", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
    End Sub

End Class
