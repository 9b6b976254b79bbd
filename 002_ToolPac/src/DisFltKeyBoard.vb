''' <summary>
''' Works as an on-screen keyboard: each button click passes one character to
''' SupExtEditor.SendCommand, aimed at whatever SupExtEditor.ActEdt refers to at the moment of the
''' click, and every call uses the same trailing flags True, False, True. Most main-block keys send
''' their own caption text, so Shift works only by rewriting those captions and flipping ShiftDown;
''' the handlers never apply any shift logic themselves. Backspace, both Enter buttons, the space
''' bar and the N0 to N9 digit buttons send fixed characters, so the shift state never affects them.
''' ND, NB, NA, NM and NP send their own captions, which this class never changes.
''' </summary>
Public Class DisFltKeyboard
    ''' <summary>
    ''' Toggle state for the Shift button. It starts False, so the first Shift click always switches
    ''' to the shifted captions. It stays set until Shift is clicked again, like a lock key, because
    ''' no key handler clears it after sending a character.
    ''' </summary>
    Dim ShiftDown As Boolean

    ''' <summary>
    ''' Rewrites the captions of every shiftable key in one pass. The key handlers send whatever
    ''' caption a button currently shows, so these assignments decide which character each key
    ''' produces. Any new shiftable key needs a line in both branches, or it will show and send the
    ''' same character in both states.
    ''' </summary>
    Private Sub KShift_Click(sender As Object, e As EventArgs) Handles KShift.Click
        ' In the unshifted state, switch to the US-style shifted layout: symbols on the number row
        ' and punctuation keys, and uppercase letters.
        If ShiftDown = False Then
            KTIL.Text = "~"
            K1.Text = "!"
            K2.Text = "@"
            K3.Text = "#"
            K4.Text = "$"
            K5.Text = "%"
            K6.Text = "^"
            K7.Text = "&"
            K8.Text = "*"
            K9.Text = "("
            K0.Text = ")"
            KMIN.Text = "_"
            KEQU.Text = "+"
            KQ.Text = "Q"
            KW.Text = "W"
            KE.Text = "E"
            KR.Text = "R"
            KT.Text = "T"
            KY.Text = "Y"
            KU.Text = "U"
            KI.Text = "I"
            KO.Text = "O"
            KP.Text = "P"
            KLB.Text = "{"
            KRB.Text = "}"
            KBS.Text = "|"
            KA.Text = "A"
            KS.Text = "S"
            KD.Text = "D"
            KF.Text = "F"
            KG.Text = "G"
            KH.Text = "H"
            KJ.Text = "J"
            KK.Text = "K"
            KL.Text = "L"
            KSC.Text = ":"
            ' Chr(34) is the double-quote character, so KAP sends a double quote while shifted.
            KAP.Text = Chr(34)
            KZ.Text = "Z"
            KX.Text = "X"
            KC.Text = "C"
            KV.Text = "V"
            KB.Text = "B"
            KN.Text = "N"
            KM.Text = "M"
            KCOM.Text = "<"
            KPER.Text = ">"
            KFS.Text = "?"
            ' The flag flips only after all captions are rewritten, so it always matches the
            ' layout now shown on the keys.
            ShiftDown = True
        Else
            ' In the shifted state, restore the lowercase and unshifted punctuation captions, each
            ' exactly the inverse of the assignment in the branch above.
            KTIL.Text = "`"
            K1.Text = "1"
            K2.Text = "2"
            K3.Text = "3"
            K4.Text = "4"
            K5.Text = "5"
            K6.Text = "6"
            K7.Text = "7"
            K8.Text = "8"
            K9.Text = "9"
            K0.Text = "0"
            KMIN.Text = "-"
            KEQU.Text = "="
            KQ.Text = "q"
            KW.Text = "w"
            KE.Text = "e"
            KR.Text = "r"
            KT.Text = "t"
            KY.Text = "y"
            KU.Text = "u"
            KI.Text = "i"
            KO.Text = "o"
            KP.Text = "p"
            KLB.Text = "["
            KRB.Text = "]"
            KBS.Text = "\"
            KA.Text = "a"
            KS.Text = "s"
            KD.Text = "d"
            KF.Text = "f"
            KG.Text = "g"
            KH.Text = "h"
            KJ.Text = "j"
            KK.Text = "k"
            KL.Text = "l"
            KSC.Text = ";"
            KAP.Text = "'"
            KZ.Text = "z"
            KX.Text = "x"
            KC.Text = "c"
            KV.Text = "v"
            KB.Text = "b"
            KN.Text = "n"
            KM.Text = "m"
            KCOM.Text = ","
            KPER.Text = "."
            KFS.Text = "/"
            ' Clearing the flag returns the toggle to its starting state, so the next Shift click
            ' shifts again.
            ShiftDown = False
        End If
    End Sub


    ''' <summary>
    ''' This is the pattern for every caption-driven key: send the button's current Text, not a
    ''' fixed character. For example, after one Shift click KTIL shows "~" and sends "~", and after
    ''' a second click it sends "`".
    ''' </summary>
    Private Sub KTIL_Click(sender As Object, e As EventArgs) Handles KTIL.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KTIL.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' K1 through K0 send digits when unshifted and the symbols !@#$%^&amp;*() when shifted,
    ''' because they read their captions rather than fixed digits.
    ''' </summary>
    Private Sub K1_Click(sender As Object, e As EventArgs) Handles K1.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K1.Text, True, False, True)
    End Sub

    Private Sub K2_Click(sender As Object, e As EventArgs) Handles K2.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K2.Text, True, False, True)
    End Sub

    Private Sub K3_Click(sender As Object, e As EventArgs) Handles K3.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K3.Text, True, False, True)
    End Sub

    Private Sub K4_Click(sender As Object, e As EventArgs) Handles K4.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K4.Text, True, False, True)
    End Sub

    Private Sub K5_Click(sender As Object, e As EventArgs) Handles K5.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K5.Text, True, False, True)
    End Sub

    Private Sub K6_Click(sender As Object, e As EventArgs) Handles K6.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K6.Text, True, False, True)
    End Sub

    Private Sub K7_Click(sender As Object, e As EventArgs) Handles K7.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K7.Text, True, False, True)
    End Sub

    Private Sub K8_Click(sender As Object, e As EventArgs) Handles K8.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K8.Text, True, False, True)
    End Sub

    Private Sub K9_Click(sender As Object, e As EventArgs) Handles K9.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K9.Text, True, False, True)
    End Sub

    Private Sub K0_Click(sender As Object, e As EventArgs) Handles K0.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, K0.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' KMIN sends "-" or "_" and KEQU sends "=" or "+", depending on the captions Shift last set.
    ''' </summary>
    Private Sub KMIN_Click(sender As Object, e As EventArgs) Handles KMIN.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KMIN.Text, True, False, True)
    End Sub

    Private Sub KEQU_Click(sender As Object, e As EventArgs) Handles KEQU.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KEQU.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' Backspace sends control character 8 instead of a caption, so its label has no effect on what
    ''' it sends, and Shift leaves it alone.
    ''' </summary>
    Private Sub KBSP_Click(sender As Object, e As EventArgs) Handles KBSP.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, Chr(8), True, False, True)
    End Sub

    ''' <summary>
    ''' Letter keys get their case only from the caption. For example, KQ sends "q" at start-up,
    ''' then "Q" after one Shift click.
    ''' </summary>
    Private Sub KQ_Click(sender As Object, e As EventArgs) Handles KQ.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KQ.Text, True, False, True)
    End Sub

    Private Sub KW_Click(sender As Object, e As EventArgs) Handles KW.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KW.Text, True, False, True)
    End Sub

    Private Sub KE_Click(sender As Object, e As EventArgs) Handles KE.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KE.Text, True, False, True)
    End Sub

    Private Sub KR_Click(sender As Object, e As EventArgs) Handles KR.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KR.Text, True, False, True)
    End Sub

    Private Sub KT_Click(sender As Object, e As EventArgs) Handles KT.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KT.Text, True, False, True)
    End Sub

    Private Sub KY_Click(sender As Object, e As EventArgs) Handles KY.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KY.Text, True, False, True)
    End Sub

    Private Sub KU_Click(sender As Object, e As EventArgs) Handles KU.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KU.Text, True, False, True)
    End Sub

    Private Sub KI_Click(sender As Object, e As EventArgs) Handles KI.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KI.Text, True, False, True)
    End Sub

    Private Sub KO_Click(sender As Object, e As EventArgs) Handles KO.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KO.Text, True, False, True)
    End Sub

    Private Sub KP_Click(sender As Object, e As EventArgs) Handles KP.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KP.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' Bracket keys send "[" and "]" when unshifted, or "{" and "}" when shifted.
    ''' </summary>
    Private Sub KLB_Click(sender As Object, e As EventArgs) Handles KLB.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KLB.Text, True, False, True)
    End Sub

    Private Sub KRB_Click(sender As Object, e As EventArgs) Handles KRB.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KRB.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' KBS sends a backslash when unshifted and "|" when shifted.
    ''' </summary>
    Private Sub KBS_Click(sender As Object, e As EventArgs) Handles KBS.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KBS.Text, True, False, True)
    End Sub

    Private Sub KA_Click(sender As Object, e As EventArgs) Handles KA.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KA.Text, True, False, True)
    End Sub

    Private Sub KS_Click(sender As Object, e As EventArgs) Handles KS.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KS.Text, True, False, True)
    End Sub

    Private Sub KD_Click(sender As Object, e As EventArgs) Handles KD.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KD.Text, True, False, True)
    End Sub

    Private Sub KF_Click(sender As Object, e As EventArgs) Handles KF.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KF.Text, True, False, True)
    End Sub
    Private Sub KG_Click(sender As Object, e As EventArgs) Handles KG.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KG.Text, True, False, True)
    End Sub

    Private Sub KH_Click(sender As Object, e As EventArgs) Handles KH.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KH.Text, True, False, True)
    End Sub
    Private Sub KJ_Click(sender As Object, e As EventArgs) Handles KJ.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KJ.Text, True, False, True)
    End Sub
    Private Sub KK_Click(sender As Object, e As EventArgs) Handles KK.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KK.Text, True, False, True)
    End Sub
    Private Sub KL_Click(sender As Object, e As EventArgs) Handles KL.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KL.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' KSC sends ";" or ":" according to the current Shift toggle.
    ''' </summary>
    Private Sub KSC_Click(sender As Object, e As EventArgs) Handles KSC.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KSC.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' KAP sends an apostrophe when unshifted, or the double quote set through Chr(34) when
    ''' shifted.
    ''' </summary>
    Private Sub KAP_Click(sender As Object, e As EventArgs) Handles KAP.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KAP.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' Enter sends carriage return, character 13, rather than a caption. NE sends the same
    ''' character, so the two Enter buttons produce the same input.
    ''' </summary>
    Private Sub KENT_Click(sender As Object, e As EventArgs) Handles KENT.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, Chr(13), True, False, True)
    End Sub

    ''' <summary>
    ''' The bottom letter row works like the other letters. Its case follows the captions, so KZ
    ''' sends "z" or "Z".
    ''' </summary>
    Private Sub KZ_Click(sender As Object, e As EventArgs) Handles KZ.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KZ.Text, True, False, True)
    End Sub

    Private Sub KX_Click(sender As Object, e As EventArgs) Handles KX.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KX.Text, True, False, True)
    End Sub
    Private Sub KC_Click(sender As Object, e As EventArgs) Handles KC.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KC.Text, True, False, True)
    End Sub

    Private Sub KV_Click(sender As Object, e As EventArgs) Handles KV.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KV.Text, True, False, True)
    End Sub

    Private Sub KB_Click(sender As Object, e As EventArgs) Handles KB.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KB.Text, True, False, True)
    End Sub

    Private Sub KN_Click(sender As Object, e As EventArgs) Handles KN.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KN.Text, True, False, True)
    End Sub
    Private Sub KM_Click(sender As Object, e As EventArgs) Handles KM.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KM.Text, True, False, True)
    End Sub
    ''' <summary>
    ''' KCOM, KPER and KFS send ",", "." and "/" when unshifted, or "&lt;", "&gt;" and "?" when
    ''' shifted.
    ''' </summary>
    Private Sub KCOM_Click(sender As Object, e As EventArgs) Handles KCOM.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KCOM.Text, True, False, True)
    End Sub
    Private Sub KPER_Click(sender As Object, e As EventArgs) Handles KPER.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KPER.Text, True, False, True)
    End Sub
    Private Sub KFS_Click(sender As Object, e As EventArgs) Handles KFS.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, KFS.Text, True, False, True)
    End Sub
    ''' <summary>
    ''' Space is sent as a literal, so the space bar's caption can be anything without changing its
    ''' output.
    ''' </summary>
    Private Sub KSPA_Click(sender As Object, e As EventArgs) Handles KSPA.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, " ", True, False, True)
    End Sub
    ''' <summary>
    ''' Keypad digits send literal strings instead of their captions, and Shift never rewrites them.
    ''' N0 therefore sends "0" in both shift states, unlike K0, which sends ")" when shifted.
    ''' </summary>
    Private Sub N0_Click(sender As Object, e As EventArgs) Handles N0.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "0", True, False, True)
    End Sub

    Private Sub N1_Click(sender As Object, e As EventArgs) Handles N1.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "1", True, False, True)
    End Sub

    Private Sub N2_Click(sender As Object, e As EventArgs) Handles N2.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "2", True, False, True)
    End Sub

    Private Sub N3_Click(sender As Object, e As EventArgs) Handles N3.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "3", True, False, True)
    End Sub

    Private Sub N4_Click(sender As Object, e As EventArgs) Handles N4.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "4", True, False, True)
    End Sub

    Private Sub N5_Click(sender As Object, e As EventArgs) Handles N5.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "5", True, False, True)
    End Sub
    Private Sub N6_Click(sender As Object, e As EventArgs) Handles N6.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "6", True, False, True)
    End Sub
    Private Sub N7_Click(sender As Object, e As EventArgs) Handles N7.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "7", True, False, True)
    End Sub
    Private Sub N8_Click(sender As Object, e As EventArgs) Handles N8.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "8", True, False, True)
    End Sub
    Private Sub N9_Click(sender As Object, e As EventArgs) Handles N9.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, "9", True, False, True)
    End Sub

    ''' <summary>
    ''' ND sends its own caption. That caption is set nowhere in this class, so its output depends
    ''' only on the control's initial Text, and Shift does not change it.
    ''' </summary>
    Private Sub ND_Click(sender As Object, e As EventArgs) Handles ND.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, ND.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' Keypad Enter sends the same carriage return, character 13, as KENT, whatever caption NE
    ''' shows.
    ''' </summary>
    Private Sub NE_Click(sender As Object, e As EventArgs) Handles NE.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, Chr(13), True, False, True)
    End Sub

    ''' <summary>
    ''' NB, like ND, sends its unchanged caption. Renaming its label in the form changes the
    ''' character it sends.
    ''' </summary>
    Private Sub NB_Click(sender As Object, e As EventArgs) Handles NB.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, NB.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' NA sends its own caption, which no code here assigns, so Shift does not affect it.
    ''' </summary>
    Private Sub NA_Click(sender As Object, e As EventArgs) Handles NA.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, NA.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' NM sends its caption unchanged in both shift states.
    ''' </summary>
    Private Sub NM_Click(sender As Object, e As EventArgs) Handles NM.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, NM.Text, True, False, True)
    End Sub

    ''' <summary>
    ''' NP sends its own caption, so editing its label in the form changes the character it sends.
    ''' </summary>
    Private Sub NP_Click(sender As Object, e As EventArgs) Handles NP.Click
        SupExtEditor.SendCommand(SupExtEditor.ActEdt, NP.Text, True, False, True)
    End Sub

End Class
