' Shows and adjusts the drawing's LTSCALE system variable. Load reads the current scale and a
' stored increment, the step and apply buttons all route through DoProcess, which writes and
' regenerates, and closing stores the increment again.
Imports app = IntelliCAD.ApplicationServices.Core.Application

Public Class LtypeScale
    ''' <summary>
    ''' Working scale kept between clicks; it can drop to zero or below. For example, 0.50 stepped
    ''' down by 1.0 gives -0.50.
    ''' </summary>
    Private UseScl As Single
    Private ObjKey As String = "GenLtpScl"
    Private Sub DoProcess(ByVal Direction As Short)
        ' Increment text that is not a number steps by nothing.
        Dim IncVal As Double
        Double.TryParse(TxtInc.Text, IncVal)
        Select Case Direction
            Case 1
                UseScl = UseScl + IncVal
            Case -1
                UseScl = UseScl - IncVal
        End Select
        ' Zero or negative scales are never written, so LTSCALE keeps its last applied value.
        If UseScl > 0.0 Then
            DoEvents()
            app.SetSystemVariable("LTSCALE", UseScl)
            ActEdt.Regen()
            DoEvents()
        End If
        ' Shown even when not applied, so a box reading -0.50 may not match LTSCALE.
        TxtScl.Text = Format(UseScl, "0.00")
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Stored under ObjKey so the next Load restores it.
        RegPutValue("ToolPac", ObjKey, "TxtInc", TxtInc.Text)
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Falls back to 1.0 when nothing is stored.
        TxtInc.Text = RegGetValue("ToolPac", ObjKey, "TxtInc", "1.0")
        UseScl = app.GetSystemVariable("LTSCALE")
        TxtScl.Text = Format(UseScl, "0.00")
    End Sub

    Private Sub Process_Click(sender As System.Object, e As System.EventArgs) Handles Process.Click
        ' Direction 0 applies the typed value without stepping. Text that is not a number leaves
        ' the scale as it was.
        Dim SclVal As Double
        If Double.TryParse(TxtScl.Text, SclVal) Then UseScl = SclVal
        DoProcess(0)
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub ValDec_Click(sender As System.Object, e As System.EventArgs) Handles ValDec.Click
        DoProcess(-1)
    End Sub

    Private Sub ValInc_Click(sender As System.Object, e As System.EventArgs) Handles ValInc.Click
        DoProcess(1)
    End Sub
End Class
