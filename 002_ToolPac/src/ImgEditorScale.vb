''' <summary>
''' Scaling dialog that keeps absolute and percentage sizes in step against the original width and
''' height held in OrgWid and OrgHgt. Editing an absolute box rewrites its percentage box, and
''' editing a percentage box rewrites its absolute box. The shared IsInit flag blocks these handlers
''' while the form loads and while one handler writes its partner, so no edit echoes back. The two
''' radio buttons decide which frame of boxes can be edited.
''' </summary>
Public Class ImgEditorScale

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub AbsWid_TextChanged(sender As Object, e As EventArgs) Handles AbsWid.TextChanged
        If IsInit Then Exit Sub
        If Not SupExtStrings.IsValid(AbsWid.Text) OrElse Not IsNumeric(AbsWid.Text) Then Exit Sub
        Dim HltPct As Integer

        ' The typed width is rounded first, then taken as a percentage of the original: with 150
        ' against 200, Pct is 75.
        Dim Pct As Double = (Math.Round(CDbl(AbsWid.Text)) / CSng(OrgWid.Text)) * 100.0
        ' Values beyond the Integer range, such as infinity from a zero original width, are
        ' skipped rather than converted.
        If Math.Abs(Pct) > Integer.MaxValue Then Exit Sub
        HltPct = Pct
        IsInit = True
        RelWid.Text = HltPct.ToString
        IsInit = False

    End Sub
    Private Sub AbsHgt_TextChanged(sender As Object, e As EventArgs) Handles AbsHgt.TextChanged
        If IsInit Then Exit Sub
        If Not SupExtStrings.IsValid(AbsHgt.Text) OrElse Not IsNumeric(AbsHgt.Text) Then Exit Sub
        Dim HltPct As Integer

        ' Integer assignment rounds the quotient, so 133 against 400 gives 33.25 and shows 33.
        HltPct = (CInt(AbsHgt.Text) / CSng(OrgHgt.Text)) * 100.0
        IsInit = True
        RelHgt.Text = HltPct.ToString
        IsInit = False
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
    ''' <summary>
    ''' IsInit starts True so Load can fill the boxes without triggering recalculation. Shown then
    ''' clears it.
    ''' </summary>
    Private IsInit As Boolean = True
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        AbsWid.Text = OrgWid.Text
        AbsHgt.Text = OrgHgt.Text

    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        IsInit = False
    End Sub
    Private Sub RelWid_TextChanged(sender As Object, e As EventArgs) Handles RelWid.TextChanged
        If IsInit Then Exit Sub
        If Not SupExtStrings.IsValid(RelWid.Text) OrElse Not IsNumeric(RelWid.Text) Then Exit Sub
        Dim Size As Integer

        ' A setting of 50 percent against an original width of 200 writes 100.
        Size = CInt(OrgWid.Text) * CSng(RelWid.Text) / 100.0
        IsInit = True
        AbsWid.Text = Size.ToString
        IsInit = False

    End Sub
    Private Sub RelHgt_TextChanged(sender As Object, e As EventArgs) Handles RelHgt.TextChanged
        If IsInit Then Exit Sub
        If Not SupExtStrings.IsValid(RelHgt.Text) OrElse Not IsNumeric(RelHgt.Text) Then Exit Sub
        Dim Size As Integer

        Size = CInt(OrgHgt.Text) * CSng(RelHgt.Text) / 100.0
        IsInit = True
        AbsHgt.Text = Size.ToString
        IsInit = False

    End Sub

    Private Sub SclRel_CheckedChanged(sender As Object, e As EventArgs) Handles SclRel.CheckedChanged
        ' Both radio handlers run the same two assignments, so the frames match whichever button
        ' raises the event.
        AbsFrm.Enabled = SclAbs.Checked
        RelFrm.Enabled = SclRel.Checked
    End Sub
    Private Sub SclAbs_CheckedChanged(sender As Object, e As EventArgs) Handles SclAbs.CheckedChanged
        AbsFrm.Enabled = SclAbs.Checked
        RelFrm.Enabled = SclRel.Checked
    End Sub
End Class
