Public Class DisFltRelative

    ''' <summary>
    ''' Empties the text that every direction handler reads, so the next number starts from nothing.
    ''' </summary>
    Private Sub ValClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValClr.Click
        RelDis.Text = ""
    End Sub

    Private Sub BUL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUL.Click
        ' The editor comes from SupExtEditor.ActEdt() at the moment of the click. For example,
        ' with "12.5" in the box this sends "@12.5<135" and a carriage return. The text is not
        ' checked, so an empty box sends "@<135".
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@" & RelDis.Text & "<" & "135" & vbCr, True, False, True)
    End Sub

    Private Sub BUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUP.Click
        ' Same pattern as the handler above, with angle 90; only the angle differs between the
        ' eight direction handlers.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@" & RelDis.Text & "<" & "90" & vbCr, True, False, True)
    End Sub

    Private Sub BUR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUR.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@" & RelDis.Text & "<" & "45" & vbCr, True, False, True)
    End Sub

    Private Sub BLT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLT.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@" & RelDis.Text & "<" & "180" & vbCr, True, False, True)
    End Sub

    Private Sub BRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BRT.Click
        ' Angle 0 is the base of the set; the other handlers use 45, 90, 135, 180, 225, 270 and
        ' 315.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@" & RelDis.Text & "<" & "0" & vbCr, True, False, True)
    End Sub

    Private Sub BDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDL.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@" & RelDis.Text & "<" & "225" & vbCr, True, False, True)
    End Sub

    Private Sub BDN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDN.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@" & RelDis.Text & "<" & "270" & vbCr, True, False, True)
    End Sub

    Private Sub BDR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDR.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@" & RelDis.Text & "<" & "315" & vbCr, True, False, True)
    End Sub

    Private Sub ND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ND.Click
        ' The decimal point is appended like a digit, with no check for one already present; entry
        ' can only grow until it is cleared.
        RelDis.Text &= "."
    End Sub

    Private Sub N0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N0.Click
        RelDis.Text &= "0"
    End Sub

    Private Sub N1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N1.Click
        RelDis.Text &= "1"
    End Sub

    Private Sub N2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N2.Click
        RelDis.Text &= "2"
    End Sub

    Private Sub N3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N3.Click
        RelDis.Text &= "3"
    End Sub

    Private Sub N4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N4.Click
        RelDis.Text &= "4"
    End Sub

    Private Sub N5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N5.Click
        RelDis.Text &= "5"
    End Sub

    Private Sub N6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N6.Click
        RelDis.Text &= "6"
    End Sub

    Private Sub N7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N7.Click
        RelDis.Text &= "7"
    End Sub

    Private Sub N8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N8.Click
        RelDis.Text &= "8"
    End Sub

    Private Sub N9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N9.Click
        RelDis.Text &= "9"
    End Sub
End Class
