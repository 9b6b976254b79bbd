' Keeps an ordered, duplicate-free list of command names in CmdLst, edited by the add, delete and
' move buttons, and shows the tab page named "_" plus the selected command whenever IsProc is
' false.
Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub CmdAdd_Click(sender As Object, e As EventArgs) Handles CmdAdd.Click
        ' Contains compares the exact text, so names differing only in case are both accepted.
        If Not CmdLst.Items.Contains(CmdNam.Text) Then
            CmdLst.Items.Add(CmdNam.Text)
        Else
            MsgBox("Command Already Established", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub CmdDel_Click(sender As Object, e As EventArgs) Handles CmdDel.Click
        If CmdLst.SelectedIndex >= 0 Then
            CmdLst.Items.RemoveAt(CmdLst.SelectedIndex)
        End If
    End Sub

    Private Sub CmdLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmdLst.SelectedIndexChanged
        ' While IsProc is set, selection changes leave the current tab alone.
        If Not IsProc Then TabCon.SelectedTab = TabCon.TabPages("_" & CmdLst.Text)
    End Sub

    Private Sub CmdMdn_Click(sender As Object, e As EventArgs) Handles CmdMdn.Click
        If CmdLst.SelectedIndex >= 0 AndAlso CmdLst.SelectedIndex < CmdLst.Items.Count - 1 Then
            ' With A,B,C and A selected, inserting B at 0 shifts the selection to A at 1, so
            ' removing index 2 leaves B,A,C.
            CmdLst.Items.Insert(CmdLst.SelectedIndex, CmdLst.Items(CmdLst.SelectedIndex + 1))
            CmdLst.Items.RemoveAt(CmdLst.SelectedIndex + 1)
        End If
    End Sub

    Private Sub CmdMup_Click(sender As Object, e As EventArgs) Handles CmdMup.Click
        If CmdLst.SelectedIndex > 0 Then
            ' With A,B,C and B selected, A goes in at 2, then index 0 is removed, giving B,A,C.
            CmdLst.Items.Insert(CmdLst.SelectedIndex + 1, CmdLst.Items(CmdLst.SelectedIndex - 1))
            CmdLst.Items.RemoveAt(CmdLst.SelectedIndex - 1)
        End If
    End Sub

End Class
