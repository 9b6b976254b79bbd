''' <summary>
''' Dialog for choosing a point display mode, either from the PdmLst list or by clicking a tile
''' named PDM plus a three-digit code; PdmLst's selection handler highlights the matching tile. The
''' last choice is restored from the registry when the form is shown and saved when it closes, and
''' Accept returns the code through DiaRes.
''' </summary>
Public Class BlkPoints
    Dim OldTil As PictureBox = Nothing
    Dim ObjKey As String = "BlkInsPts"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        DialogResult = DialogResult.OK
        ' The text after the six-character prefix is kept, so "PDMODE002" yields "PT002".
        DiaRes = "PT" & PdmLst.Text.Substring(6)
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        DialogResult = DialogResult.Cancel
        DiaRes = ""
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        RegPutValue("ToolPac", "BlkPoints", "PdmLst", PdmLst.Text)
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        PdmLst.Text = RegGetValue("ToolPac", "BlkPoints", "PdmLst", "PDMODE002")
    End Sub

    Private Sub PdmLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PdmLst.SelectedIndexChanged
        ' Assumes the text is the six-character prefix plus a code that matches a tile name;
        ' otherwise NewTil is Nothing.
        Dim PdmNam As String = "PDM" & PdmLst.Text.Substring(6)
        Dim NewTil As PictureBox = PntLyo.Controls.Item(PdmNam)
        If OldTil IsNot Nothing Then
            OldTil.BackColor = Color.White
        End If
        OldTil = NewTil
        ' Code 001 cannot be accepted.
        Accept.Enabled = (PdmNam <> "PDM001")
        NewTil.BackColor = Color.FromArgb(&HFFF0F0F0)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TilClk_Click(sender As Object, e As EventArgs) Handles PDM004.Click, PDM032.Click, PDM001.Click, PDM068.Click, _
                PDM000.Click, PDM064.Click, PDM096.Click, PDM003.Click, PDM035.Click, _
                PDM066.Click, PDM034.Click, PDM098.Click, PDM099.Click, PDM002.Click, _
                PDM036.Click, PDM067.Click, PDM065.Click, PDM097.Click, PDM100.Click, _
                PDM033.Click
        ' Tile "PDM035" sets "PDMODE035", reusing the list's selection path.
        PdmLst.Text = "PDMODE" & sender.Name.SubString(3)
    End Sub
End Class
