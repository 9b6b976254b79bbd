' Lets the user view and step the drawing's LTSCALE setting. Loading reads the current scale and
' restores the saved increment from the registry, and closing saves the increment back. Every
' button routes through DoProcess, which adjusts the shared UseScl field, writes it only when
' positive, regenerates the active editor and shows the result to two decimals.
Imports acApp = Bricscad.ApplicationServices.Application

Partial Public Class LtypeScale
    ''' <summary>
    ''' Working scale shared by all handlers. It can go to zero or below, and the drawing then keeps
    ''' its last positive value.
    ''' </summary>
    Dim UseScl As Single
    Dim ObjKey As String = "GenLtpScl"

    ''' <summary>
    ''' Direction 1 adds the increment and -1 subtracts it. Any other value, such as 0 from
    ''' Process_Click, applies UseScl unchanged.
    ''' </summary>
    Private Sub DoProcess(ByVal Direction As Short)
        ' Increment text that is not a number steps by nothing.
        Dim IncVal As Double
        Double.TryParse(TxtInc.Text, IncVal)
        If Direction = 1 Then
            UseScl = UseScl + IncVal
        ElseIf Direction = -1 Then
            UseScl = UseScl - IncVal
        End If

        ' With a scale of 0.5 and an increment of 1.0, one decrement gives -0.5, which is
        ' displayed but never written.
        If UseScl > 0 Then
            SupGenSystem.DoEvents()
            acApp.SetSystemVariable("LTSCALE", UseScl)
            SupExtEditor.ActEdt.Regen()
            SupGenSystem.DoEvents()
        End If

        TxtScl.Text = Format(UseScl, "0.00")
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TxtInc", TxtInc.Text)
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TxtInc.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TxtInc", "1.0")
        UseScl = acApp.GetSystemVariable("LTSCALE")
        TxtScl.Text = Format(UseScl, "0.00")
    End Sub
    Private Sub Process_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Process.Click
        ' Scale text that is not a number leaves the scale as it was.
        Dim SclVal As Double
        If Double.TryParse(TxtScl.Text, SclVal) Then UseScl = SclVal
        Call DoProcess(0)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub ValDec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValDec.Click
        Call DoProcess(-1)
    End Sub
    Private Sub ValInc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValInc.Click
        Call DoProcess(1)
    End Sub

End Class
