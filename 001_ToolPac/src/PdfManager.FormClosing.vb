' Saves the form's layout and option settings to the registry under "ToolPac" and ObjKey when the
' form closes, then closes and disposes VueDoc. Pressing Escape calls Close, which raises
' FormClosing, so that route saves settings the same way as any other close. The control fields
' declared here supply the saved values, from their Text or Checked properties.
Imports O2S.Components.PDFView4NET

Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form

    Private WithEvents TopBar As ToolStrip
    Private WithEvents ZomHdr As ToolStripLabel
    Private WithEvents ZomPer As ToolStripComboBox
    Private WithEvents RotHdr As ToolStripLabel
    Private WithEvents RotAng As ToolStripComboBox
    Private WithEvents ZomAct As ToolStripButton
    Private WithEvents ZomVis As ToolStripButton
    Private WithEvents ZomWid As ToolStripButton
    Private WithEvents ZomHgt As ToolStripButton
    Private WithEvents SepThr As ToolStripSeparator
    Private WithEvents ZomSng As ToolStripButton
    Private WithEvents ZomOne As ToolStripButton
    Private WithEvents ZomTwo As ToolStripButton
    Private WithEvents VueWin As PDFPageView
    ''' <summary>
    ''' The Public controls from here on can be reached from outside the form; several of them are
    ''' read again in MainForm_FormClosing.
    ''' </summary>
    Public WithEvents PrmFrm As GroupBox
    Public WithEvents Label13 As Label
    Public WithEvents InsHor As System.Windows.Forms.TextBox
    Public WithEvents Label12 As Label
    Public WithEvents InsVer As TextBox
    Public WithEvents PntPik As Button
    Public WithEvents InsScl As TextBox
    Public WithEvents SclLbl As Label
    Public WithEvents RotLbl As Label
    Public WithEvents InsRot As TextBox
    Public WithEvents PagLst As ListBox
    Public WithEvents SetFrm As GroupBox
    Public WithEvents DisLbl As Label
    Public WithEvents TotPix As TextBox
    Public WithEvents InsExp As CheckBox
    Public WithEvents UseWgt As CheckBox
    Public WithEvents BakSol As CheckBox
    Public WithEvents ImgVec As CheckBox
    Public WithEvents CnvRnd As CheckBox
    Public WithEvents ZomExt As CheckBox
    Public WithEvents ImpPth As CheckBox
    Public WithEvents ImpImg As CheckBox
    Public WithEvents Label2 As Label
    Public WithEvents ImpFil As CheckBox
    Public WithEvents ImpTxt As CheckBox
    Public WithEvents ImgCon As CheckBox
    Public WithEvents ClsCom As CheckBox
    Public WithEvents Label5 As Label
    Public WithEvents SubFol As TextBox
    Public WithEvents Label7 As Label
    Public WithEvents InsGap As TextBox
    Public WithEvents ImgOcr As CheckBox
    Public WithEvents TxtPar As CheckBox

    ''' <summary>
    ''' Runs on every close request and never reads e, so settings are written whatever the close
    ''' reason. VueDoc is released only after all values are stored.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '
        '   SAVE SETTINGS
        '
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)  ' SPLIT CONTAINER
        ' ImgFmt and ImgRes are stored as values, not as control text, unlike the entries that
        ' follow.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImgFmt", ImgFmt)               ' FORMAT
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImgRes", ImgRes)               ' RESOLUTION
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImgExt", ImgExt.Text)          ' DEFAULT EXTENSION
        '
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InsGap", InsGap.Text)          ' GAP
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InsScl", InsScl.Text)          ' SCALE
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InsRot", InsRot.Text)          ' ROTATE
        '
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SubFol", SubFol.Text)          ' SUBFOLDER
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TotPix", TotPix.Text)          ' LIMIT
        '
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "BakSol", BakSol.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ClsCom", ClsCom.Checked)       ' CLOSE COMMAND
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "CnvRnd", CnvRnd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImgCon", ImgCon.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImgOcr", ImgOcr.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImgVec", ImgVec.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImpFil", ImpFil.Checked)       ' IMPORT PARAMETERS
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImpImg", ImpImg.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImpPth", ImpPth.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ImpTxt", ImpTxt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InsExp", InsExp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TxtPar", TxtPar.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseWgt", UseWgt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ZomExt", ZomExt.Checked)
        '
        '   CLOSE VUEDOC
        '
        VueDoc.Close()
        VueDoc.Dispose()
    End Sub

    ''' <summary>
    ''' Escape goes through Close rather than ending the form directly, so FormClosing still runs
    ''' and saves the settings.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
