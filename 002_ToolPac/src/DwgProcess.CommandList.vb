' Edits the ordered list of command names in CmdLst. Names typed in CmdNam are added once only,
' the selected name can be removed or moved one place up or down, and selecting a name shows the
' tab page whose key is an underscore followed by that name, except while IsProc is True. Cancel
' closes the form.
Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    Friend WithEvents BlocksCntCpy As ToolStripButton
    Friend WithEvents BlocksCntSav As ToolStripButton
    Friend WithEvents BlocksCntPrt As ToolStripButton
    Friend WithEvents BlocksCntTbl As ToolStripButton
    Friend WithEvents BlocksCntExl As ToolStripButton
    Friend WithEvents BlocksCntWrd As ToolStripButton
    Friend WithEvents BlocksCntGrd As DataGridView
    Friend WithEvents BlkCntNam As DataGridViewTextBoxColumn
    Friend WithEvents BlkCntTot As DataGridViewTextBoxColumn
    Friend WithEvents RedBar As ToolStrip
    Friend WithEvents RedNew As ToolStripButton
    Friend WithEvents RedAdd As ToolStripButton
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents RedIns As ToolStripButton
    Friend WithEvents BotLyo As TableLayoutPanel
    Friend WithEvents RedWid As ToolStripButton
    Friend WithEvents RedPos As ToolStripButton

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub CmdAdd_Click(sender As Object, e As EventArgs) Handles CmdAdd.Click
        ' Duplicate names are refused with a warning, so each name appears in the list at most
        ' once.
        If Not CmdLst.Items.Contains(CmdNam.Text) Then
            CmdLst.Items.Add(CmdNam.Text)
        Else
            MsgBox("Command Already Established", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub CmdDel_Click(sender As Object, e As EventArgs) Handles CmdDel.Click
        If CmdLst.SelectedIndex >= 0 Then
            CmdLst.Items.RemoveAt(CmdLst.SelectedIndex)
        End If
    End Sub

    Private Sub CmdLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmdLst.SelectedIndexChanged
        If Not IsProc Then
            ' For example, selecting "Plot" selects the tab page keyed "_Plot".
            TabCon.SelectedTab = TabCon.TabPages("_" & CmdLst.Text)
        End If
    End Sub

    Private Sub CmdMdn_Click(sender As Object, e As EventArgs) Handles CmdMdn.Click
        ' This does nothing when there is no selection (index -1) or the last item is selected.
        ' SelectedIndex is read again after the insert.
        If CmdLst.SelectedIndex >= 0 AndAlso CmdLst.SelectedIndex < CmdLst.Items.Count - 1 Then
            CmdLst.Items.Insert(CmdLst.SelectedIndex, CmdLst.Items(CmdLst.SelectedIndex + 1))
            CmdLst.Items.RemoveAt(CmdLst.SelectedIndex + 1)
        End If
    End Sub

    Private Sub CmdMup_Click(sender As Object, e As EventArgs) Handles CmdMup.Click
        Dim Indx As Integer

        ' For example, with items [a,b,c] and b selected (Indx 1), a is inserted at 2, giving
        ' [a,b,a,c]. Removing index 0 then leaves [b,a,c].
        Indx = CmdLst.SelectedIndex
        If Indx > 0 Then
            CmdLst.Items.Insert(Indx + 1, CmdLst.Items(Indx - 1))
            CmdLst.Items.RemoveAt(Indx - 1)
        End If
    End Sub

End Class
