''' <summary>
''' Lets the user choose a new image size either in pixels or as a percentage of the original size
''' held in OrgWid and OrgHgt, keeping each pixel box and its percentage box in step. Each
''' TextChanged handler recomputes the partner box, setting IsInit around the write so the partner's
''' handler does not write back. Load copies the original size while IsInit is still True, and Shown
''' clears it, so syncing starts only once the dialog is visible.
''' </summary>
Public Class ImgEditorScale
    Private IsInit As Boolean = True

    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub AbsWid_TextChanged(sender As Object, e As System.EventArgs) Handles AbsWid.TextChanged
        Dim Value As Integer
        If IsInit = False Then
            If SupExtStrings.IsValid(AbsWid.Text) Then
                If IsNumeric(AbsWid.Text) Then
                    ' Example: original width 200 and entered 150 give 150 / 200 * 100 = 75, so
                    ' RelWid shows 75. Math.Round and CInt round halves to even. A width too large
                    ' for a percentage leaves RelWid as it was.
                    Dim Pct As Double = (Math.Round(CDbl(AbsWid.Text)) / CSng(OrgWid.Text)) * 100
                    If Math.Abs(Pct) > Integer.MaxValue Then Exit Sub
                    Value = CInt(Pct)
                    ' Without the guard, writing RelWid would fire RelWid_TextChanged and rewrite
                    ' AbsWid from the rounded percentage: 151 of 200 gives 75.5, rounded to 76,
                    ' then 200 * 76 / 100 = 152, replacing what the user typed.
                    IsInit = True
                    RelWid.Text = Value.ToString
                    IsInit = False
                End If
            End If
        End If
    End Sub

    Private Sub AbsHgt_TextChanged(sender As Object, e As System.EventArgs) Handles AbsHgt.TextChanged
        Dim Value As Integer
        If IsInit = False Then
            If SupExtStrings.IsValid(AbsHgt.Text) Then
                If IsNumeric(AbsHgt.Text) Then
                    ' Example: original height 300 and entered 100 give 33.33, stored as 33.
                    Value = CInt((CInt(AbsHgt.Text) / CSng(OrgHgt.Text)) * 100)
                    IsInit = True
                    RelHgt.Text = Value.ToString
                    IsInit = False
                End If
            End If
        End If
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' IsInit is still True here, so the relative boxes keep whatever text they already had.
        AbsWid.Text = OrgWid.Text
        AbsHgt.Text = OrgHgt.Text
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        IsInit = False
    End Sub

    Private Sub RelWid_TextChanged(sender As Object, e As System.EventArgs) Handles RelWid.TextChanged
        Dim Value As Integer
        If IsInit = False Then
            If SupExtStrings.IsValid(RelWid.Text) Then
                If IsNumeric(RelWid.Text) Then
                    ' Example: original width 200 at 33.3 percent gives 66.6, which CInt rounds to
                    ' 67 pixels.
                    Value = CInt(CInt(OrgWid.Text) * CSng(RelWid.Text) / 100)
                    IsInit = True
                    AbsWid.Text = Value.ToString
                    IsInit = False
                End If
            End If
        End If
    End Sub

    Private Sub RelHgt_TextChanged(sender As Object, e As System.EventArgs) Handles RelHgt.TextChanged
        Dim Value As Integer
        If IsInit = False Then
            If SupExtStrings.IsValid(RelHgt.Text) Then
                If IsNumeric(RelHgt.Text) Then
                    Value = CInt(CInt(OrgHgt.Text) * CSng(RelHgt.Text) / 100)
                    IsInit = True
                    AbsHgt.Text = Value.ToString
                    IsInit = False
                End If
            End If
        End If
    End Sub

    Private Sub SclRel_CheckedChanged(sender As Object, e As System.EventArgs) Handles SclRel.CheckedChanged
        ' Enables only the frame of the checked option; switching options fires this and the
        ' SclAbs handler, and both set the same state.
        AbsFrm.Enabled = SclAbs.Checked
        RelFrm.Enabled = SclRel.Checked
    End Sub

    Private Sub SclAbs_CheckedChanged(sender As Object, e As System.EventArgs) Handles SclAbs.CheckedChanged
        AbsFrm.Enabled = SclAbs.Checked
        RelFrm.Enabled = SclRel.Checked
    End Sub
End Class
