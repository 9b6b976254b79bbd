' A dialog for picking one point style, either from the list PdmLst or by clicking a tile picture
' named PDM plus three digits; list and tiles are kept in step through the list's text. The chosen
' code is handed back as "PT" plus the digits in AppSupport.DiaRes. The last list text is saved to
' the registry on closing and read back when the form is shown.
Imports System.Windows.Forms

Public Class BlkPoints
    Private OldTil As PictureBox = Nothing
    Private ObjKey As String = "BlkInsPts"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        DialogResult = DialogResult.OK
        ' Substring(6) drops the six-character "PDMODE" prefix, so "PDMODE034" yields "PT034".
        AppSupport.DiaRes = "PT" & PdmLst.Text.Substring(6)
        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        DialogResult = DialogResult.Cancel
        AppSupport.DiaRes = ""
        Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on every close, Cancel included.
        SupExtRegistry.RegPutValue("ToolPac", "BlkPoints", "PdmLst", PdmLst.Text)
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' PDMODE002 is the fallback when no value has been stored.
        PdmLst.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", "BlkPoints", "PdmLst", "PDMODE002"))
    End Sub

    Private Sub PdmLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PdmLst.SelectedIndexChanged
        Dim TilNam As String = "PDM" & PdmLst.Text.Substring(6)
        Dim NewTil As PictureBox = CType(PntLyo.Controls(TilNam), PictureBox)
        ' The previous tile is reset to white, so only one tile stays highlighted.
        If OldTil IsNot Nothing Then OldTil.BackColor = Color.White
        OldTil = NewTil
        ' Code 001 can be shown but never accepted.
        Accept.Enabled = (TilNam <> "PDM001")
        NewTil.BackColor = Color.FromArgb(255, 240, 240, 240)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub TilClk_Click(sender As Object, e As EventArgs) Handles PDM032.Click, PDM000.Click, PDM096.Click, PDM064.Click, PDM065.Click, PDM033.Click, PDM001.Click, PDM097.Click, PDM036.Click, PDM004.Click, PDM100.Click, PDM099.Click, PDM098.Click, PDM067.Click, PDM035.Click, PDM003.Click, PDM034.Click, PDM068.Click, PDM066.Click, PDM002.Click
        ' Tile PDM064 maps to list text PDMODE064 by keeping the digits after "PDM".
        PdmLst.Text = "PDMODE" & sender.Name.SubString(3)
    End Sub
End Class
