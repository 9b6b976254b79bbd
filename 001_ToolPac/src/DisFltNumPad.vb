''' <summary>
''' Every click handler here forwards one fixed character to SupExtEditor.SendCommand, always with
''' the flag arguments True, False, True. The target is whatever SupExtEditor.ActEdt() returns at
''' the moment of the click. The class keeps no state of its own, and no handler depends on another,
''' so clicks may arrive in any order. Because the target is looked up again on each click, any
''' change to what ActEdt reports between clicks sends later characters to the new target. A new key
''' needs one more handler with the same call shape and its own character.
''' </summary>
Public Class DisFltNumPad
    Private Sub RA_Click(sender As Object, e As EventArgs) Handles RA.Click
        ' ActEdt() is called inside each handler rather than stored, so the target is the one
        ' current at click time.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "@", True, False, True)
    End Sub

    Private Sub RF_Click(sender As Object, e As EventArgs) Handles RF.Click
        ' The apostrophe sits inside a string literal, so Visual Basic reads it as a character
        ' rather than as the start of a comment.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "'", True, False, True)
    End Sub

    Private Sub RI_Click(sender As Object, e As EventArgs) Handles RI.Click
        ' Inside a Visual Basic string a doubled quote stands for one quote, so this sends a
        ' single double-quote character.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), """", True, False, True)
    End Sub

    Private Sub RC_Click(sender As Object, e As EventArgs) Handles RC.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), ",", True, False, True)
    End Sub

    Private Sub RL_Click(sender As Object, e As EventArgs) Handles RL.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "<", True, False, True)
    End Sub

    Private Sub NB_Click(sender As Object, e As EventArgs) Handles NB.Click
        ' vbBack is the backspace control character, code 8, and it is sent through the same call
        ' as the printable characters.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), vbBack, True, False, True)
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
        ' The digit handlers send the text characters "0" through "9", not numeric values.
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
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), ".", True, False, True)
    End Sub

    Private Sub NP_Click(sender As Object, e As EventArgs) Handles NP.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), "+", True, False, True)
    End Sub

    Private Sub NE_Click(sender As Object, e As EventArgs) Handles NE.Click
        ' vbCr is the carriage return character, code 13, and it travels the same path as every
        ' other key.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), vbCr, True, False, True)
    End Sub
End Class
