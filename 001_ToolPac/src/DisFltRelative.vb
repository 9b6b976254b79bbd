''' <summary>
''' Works as an on-screen keypad: digit and point buttons append characters to the RelDis text box,
''' the clear button empties it, and each of eight direction buttons sends the current text to the
''' active editor as one command line. Each line is built as "@", the typed text, "&lt;", a fixed
''' angle and a carriage return, so the value and the direction are combined only when it is sent.
''' RelDis is the only state the handlers share. It is not cleared after sending, so the same
''' distance can be sent in several directions.
''' </summary>
Public Class DisFltRelative
    Private Sub ValClr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValClr.Click
        ' An empty string lets the next digit start a new value. Sending while it is empty yields
        ' a line with nothing between "@" and "<".
        RelDis.Text = ""
    End Sub

    Private Sub BUL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUL.Click
        ' With RelDis holding 25, this sends "@25<135" followed by Chr(13), and the carriage
        ' return ends the command line. Every direction handler passes the same three flags.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "@" & RelDis.Text & "<135" & Chr(13), True, False, True)
    End Sub

    Private Sub BUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUP.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "@" & RelDis.Text & "<90" & Chr(13), True, False, True)
    End Sub

    Private Sub BUR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUR.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "@" & RelDis.Text & "<45" & Chr(13), True, False, True)
    End Sub

    Private Sub BLT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLT.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "@" & RelDis.Text & "<180" & Chr(13), True, False, True)
    End Sub

    Private Sub BRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BRT.Click
        ' The angles across the eight handlers run from 0 to 315 in steps of 45. Each is appended
        ' as plain text.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "@" & RelDis.Text & "<0" & Chr(13), True, False, True)
    End Sub

    Private Sub BDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDL.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "@" & RelDis.Text & "<225" & Chr(13), True, False, True)
    End Sub

    Private Sub BDN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDN.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "@" & RelDis.Text & "<270" & Chr(13), True, False, True)
    End Sub

    Private Sub BDR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDR.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "@" & RelDis.Text & "<315" & Chr(13), True, False, True)
    End Sub

    Private Sub ND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ND.Click
        ' The text is sent without being parsed, so whatever characters it holds reach the editor
        ' unchanged.
        RelDis.Text = RelDis.Text & "."
    End Sub

    Private Sub N0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N0.Click
        ' Each digit handler adds onto the existing text, so pressing 1, 2, point, then 5 builds
        ' "12.5".
        RelDis.Text = RelDis.Text & "0"
    End Sub

    Private Sub N1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N1.Click
        RelDis.Text = RelDis.Text & "1"
    End Sub

    Private Sub N2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N2.Click
        RelDis.Text = RelDis.Text & "2"
    End Sub

    Private Sub N3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N3.Click
        RelDis.Text = RelDis.Text & "3"
    End Sub

    Private Sub N4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N4.Click
        RelDis.Text = RelDis.Text & "4"
    End Sub

    Private Sub N5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N5.Click
        RelDis.Text = RelDis.Text & "5"
    End Sub

    Private Sub N6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N6.Click
        RelDis.Text = RelDis.Text & "6"
    End Sub

    Private Sub N7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N7.Click
        RelDis.Text = RelDis.Text & "7"
    End Sub

    Private Sub N8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N8.Click
        RelDis.Text = RelDis.Text & "8"
    End Sub

    Private Sub N9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N9.Click
        RelDis.Text = RelDis.Text & "9"
    End Sub

End Class
