' Dialog form that collects a base name, start value, increment and a padding choice, and stays
' open on Accept while st.IsInvalid flags any of the three text fields.
Imports st = ToolPac.SupExtStrings
Partial Public Class LyoMgrRenSeq
	Private Sub Accept_Click(ByVal sender As Object, _
							  ByVal e As EventArgs) _
				   Handles Accept.Click
		If st.IsInvalid(BasNam.Text) Or
			st.IsInvalid(BegVal.Text) Or
			st.IsInvalid(IncVal.Text) Then
			MsgBox("Nothing To Do", MsgBoxStyle.Exclamation)
			' Resetting DialogResult to None keeps a modal form open after the click.
			Me.DialogResult = DialogResult.None
			Exit Sub
		End If
		Me.Close()
	End Sub
	Private Sub Cancel_Click(ByVal sender As Object, _
							 ByVal e As EventArgs) _
				Handles Cancel.Click
		Me.Close()
	End Sub
	Private Sub LayoutMgrRenSeq_Load(ByVal sender As Object, _
							  ByVal e As EventArgs) _
			    Handles MyBase.Load
		RgtSet.Items.Add("0 (1)")
		RgtSet.Items.Add("1 (01)")
		RgtSet.Items.Add("2 (001)")
		' Defaults to the unpadded first entry, with start and increment both 1.
		RgtSet.Text = "0 (1)"
		BegVal.Text = "1"
		IncVal.Text = "1"
		BegVal.Focus()
	End Sub
End Class
