''' <summary>
''' A button pad where each click types one fixed character into the editor that
''' SupExtEditor.ActEdt() returns at that moment, passing it to SupExtEditor.SendCommand. Every
''' handler passes the same three flags (True, False, True) and keeps no state, so the clicks do not
''' depend on each other and need no set order. The keys are digits, arithmetic operators, a decimal
''' point, backspace, a carriage return and a few quoting and separator symbols.
''' </summary>
Public Class DisFltNumPad

    ''' <summary>
    ''' The R-prefixed buttons send punctuation used around values: @, apostrophe, double quote,
    ''' comma and &lt;.
    ''' </summary>
    Private Sub RA_Click(sender As Object, e As EventArgs) Handles RA.Click
        ' ActEdt() is called again on every click rather than cached, so the character goes to
        ' whichever editor is active when the button is pressed.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@", True, False, True)
    End Sub
    Private Sub RF_Click(sender As Object, e As EventArgs) Handles RF.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "'", True, False, True)
    End Sub
    Private Sub RI_Click(sender As Object, e As EventArgs) Handles RI.Click
        ' ControlChars.Quote supplies the single " character without writing a doubled quote
        ' inside a VB string literal.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), ControlChars.Quote, True, False, True)
    End Sub
    Private Sub RC_Click(sender As Object, e As EventArgs) Handles RC.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), ",", True, False, True)
    End Sub
    Private Sub RL_Click(sender As Object, e As EventArgs) Handles RL.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "<", True, False, True)
    End Sub

    Private Sub NB_Click(sender As Object, e As EventArgs) Handles NB.Click
        ' ControlChars.Back is the backspace control character (code 8), not the text "Back", so
        ' the editor receives a delete-left keystroke.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), ControlChars.Back, True, False, True)
    End Sub
    Private Sub NF_Click(sender As Object, e As EventArgs) Handles NF.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "/", True, False, True)
    End Sub
    Private Sub NA_Click(sender As Object, e As EventArgs) Handles NA.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "*", True, False, True)
    End Sub
    Private Sub NM_Click(sender As Object, e As EventArgs) Handles NM.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "-", True, False, True)
    End Sub
    Private Sub N0_Click(sender As Object, e As EventArgs) Handles N0.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "0", True, False, True)
    End Sub
    Private Sub N1_Click(sender As Object, e As EventArgs) Handles N1.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "1", True, False, True)
    End Sub
    Private Sub N2_Click(sender As Object, e As EventArgs) Handles N2.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "2", True, False, True)
    End Sub
    Private Sub N3_Click(sender As Object, e As EventArgs) Handles N3.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "3", True, False, True)
    End Sub
    Private Sub N4_Click(sender As Object, e As EventArgs) Handles N4.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "4", True, False, True)
    End Sub
    Private Sub N5_Click(sender As Object, e As EventArgs) Handles N5.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "5", True, False, True)
    End Sub
    Private Sub N6_Click(sender As Object, e As EventArgs) Handles N6.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "6", True, False, True)
    End Sub
    Private Sub N7_Click(sender As Object, e As EventArgs) Handles N7.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "7", True, False, True)
    End Sub
    Private Sub N8_Click(sender As Object, e As EventArgs) Handles N8.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "8", True, False, True)
    End Sub
    Private Sub N9_Click(sender As Object, e As EventArgs) Handles N9.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "9", True, False, True)
    End Sub
    Private Sub ND_Click(sender As Object, e As EventArgs) Handles ND.Click
        ' The decimal point is sent as a plain ".", whatever the culture's decimal separator is.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), ".", True, False, True)
    End Sub
    Private Sub NP_Click(sender As Object, e As EventArgs) Handles NP.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "+", True, False, True)
    End Sub
    Private Sub NE_Click(sender As Object, e As EventArgs) Handles NE.Click
        ' Enter sends only ControlChars.Cr (code 13), with no line feed after it, so a newline
        ' reaches the editor as a single character.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), ControlChars.Cr, True, False, True)
    End Sub

End Class
