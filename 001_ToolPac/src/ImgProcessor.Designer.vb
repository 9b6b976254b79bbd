<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImgProcessor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SclVal = New System.Windows.Forms.TextBox()
        Me.RotVal = New System.Windows.Forms.TextBox()
        Me.SclWid = New System.Windows.Forms.TextBox()
        Me.SclHgt = New System.Windows.Forms.TextBox()
        Me.RotApp = New System.Windows.Forms.CheckBox()
        Me.SclApp = New System.Windows.Forms.CheckBox()
        Me.ScaleLabelHgt = New System.Windows.Forms.Label()
        Me.StartStop = New System.Windows.Forms.Button()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.ProBar = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProLbl = New System.Windows.Forms.Label()
        Me.ScaleLabelWid = New System.Windows.Forms.Label()
        Me.BakImg = New System.Windows.Forms.CheckBox()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.SclAbs = New System.Windows.Forms.RadioButton()
        Me.SclRel = New System.Windows.Forms.RadioButton()
        Me.RotLbl = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.ConJPG = New System.Windows.Forms.RadioButton()
        Me.ConApp = New System.Windows.Forms.CheckBox()
        Me.ConBMP = New System.Windows.Forms.RadioButton()
        Me.ConTIF = New System.Windows.Forms.RadioButton()
        Me.ConPNG = New System.Windows.Forms.RadioButton()
        Me.PrcLst = New System.Windows.Forms.ListBox()
        Me.PrcAdd = New System.Windows.Forms.Button()
        Me.PrcClr = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Help = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GraScl = New System.Windows.Forms.CheckBox()
        Me.Frame6.SuspendLayout()
        Me.Frame5.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SclVal
        '
        Me.SclVal.AcceptsReturn = True
        Me.SclVal.BackColor = System.Drawing.SystemColors.Window
        Me.SclVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SclVal.Location = New System.Drawing.Point(25, 54)
        Me.SclVal.MaxLength = 0
        Me.SclVal.Name = "SclVal"
        Me.SclVal.Size = New System.Drawing.Size(54, 20)
        Me.SclVal.TabIndex = 19
        Me.SclVal.Text = "1.0"
        Me.SclVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RotVal
        '
        Me.RotVal.AcceptsReturn = True
        Me.RotVal.BackColor = System.Drawing.SystemColors.Window
        Me.RotVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RotVal.Location = New System.Drawing.Point(10, 52)
        Me.RotVal.MaxLength = 0
        Me.RotVal.Name = "RotVal"
        Me.RotVal.Size = New System.Drawing.Size(66, 20)
        Me.RotVal.TabIndex = 14
        Me.RotVal.Text = "0.0"
        '
        'SclWid
        '
        Me.SclWid.AcceptsReturn = True
        Me.SclWid.BackColor = System.Drawing.SystemColors.Window
        Me.SclWid.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SclWid.Location = New System.Drawing.Point(25, 122)
        Me.SclWid.MaxLength = 0
        Me.SclWid.Name = "SclWid"
        Me.SclWid.Size = New System.Drawing.Size(54, 20)
        Me.SclWid.TabIndex = 22
        Me.SclWid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SclHgt
        '
        Me.SclHgt.AcceptsReturn = True
        Me.SclHgt.BackColor = System.Drawing.SystemColors.Window
        Me.SclHgt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SclHgt.Location = New System.Drawing.Point(25, 98)
        Me.SclHgt.MaxLength = 0
        Me.SclHgt.Name = "SclHgt"
        Me.SclHgt.Size = New System.Drawing.Size(54, 20)
        Me.SclHgt.TabIndex = 21
        Me.SclHgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RotApp
        '
        Me.RotApp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RotApp.Location = New System.Drawing.Point(10, 16)
        Me.RotApp.Name = "RotApp"
        Me.RotApp.Size = New System.Drawing.Size(52, 20)
        Me.RotApp.TabIndex = 15
        Me.RotApp.Text = "Apply"
        Me.RotApp.UseVisualStyleBackColor = True
        '
        'SclApp
        '
        Me.SclApp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SclApp.Location = New System.Drawing.Point(6, 16)
        Me.SclApp.Name = "SclApp"
        Me.SclApp.Size = New System.Drawing.Size(56, 20)
        Me.SclApp.TabIndex = 23
        Me.SclApp.Text = "Apply"
        Me.SclApp.UseVisualStyleBackColor = True
        '
        'ScaleLabelHgt
        '
        Me.ScaleLabelHgt.AutoSize = True
        Me.ScaleLabelHgt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ScaleLabelHgt.Location = New System.Drawing.Point(6, 104)
        Me.ScaleLabelHgt.Name = "ScaleLabelHgt"
        Me.ScaleLabelHgt.Size = New System.Drawing.Size(18, 13)
        Me.ScaleLabelHgt.TabIndex = 24
        Me.ScaleLabelHgt.Text = "H:"
        Me.ScaleLabelHgt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'StartStop
        '
        Me.StartStop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StartStop.Location = New System.Drawing.Point(400, 12)
        Me.StartStop.Name = "StartStop"
        Me.StartStop.Size = New System.Drawing.Size(94, 25)
        Me.StartStop.TabIndex = 37
        Me.StartStop.Text = "Start"
        Me.StartStop.UseVisualStyleBackColor = True
        '
        'Frame6
        '
        Me.Frame6.Controls.Add(Me.ProBar)
        Me.Frame6.Controls.Add(Me.Label2)
        Me.Frame6.Controls.Add(Me.ProLbl)
        Me.Frame6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame6.Location = New System.Drawing.Point(6, 427)
        Me.Frame6.Name = "Frame6"
        Me.Frame6.Size = New System.Drawing.Size(388, 44)
        Me.Frame6.TabIndex = 36
        Me.Frame6.TabStop = False
        Me.Frame6.Text = "Status"
        '
        'ProBar
        '
        Me.ProBar.Location = New System.Drawing.Point(56, 20)
        Me.ProBar.Name = "ProBar"
        Me.ProBar.Size = New System.Drawing.Size(268, 12)
        Me.ProBar.TabIndex = 28
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(330, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Complete"
        '
        'ProLbl
        '
        Me.ProLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ProLbl.Location = New System.Drawing.Point(6, 20)
        Me.ProLbl.Name = "ProLbl"
        Me.ProLbl.Size = New System.Drawing.Size(44, 16)
        Me.ProLbl.TabIndex = 27
        Me.ProLbl.Text = "0%"
        Me.ProLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ScaleLabelWid
        '
        Me.ScaleLabelWid.AutoSize = True
        Me.ScaleLabelWid.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ScaleLabelWid.Location = New System.Drawing.Point(6, 128)
        Me.ScaleLabelWid.Name = "ScaleLabelWid"
        Me.ScaleLabelWid.Size = New System.Drawing.Size(21, 13)
        Me.ScaleLabelWid.TabIndex = 7
        Me.ScaleLabelWid.Text = "W:"
        Me.ScaleLabelWid.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'BakImg
        '
        Me.BakImg.Checked = True
        Me.BakImg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BakImg.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BakImg.Location = New System.Drawing.Point(6, 477)
        Me.BakImg.Name = "BakImg"
        Me.BakImg.Size = New System.Drawing.Size(222, 20)
        Me.BakImg.TabIndex = 38
        Me.BakImg.Text = "Backup Existing File Before Overwriting"
        Me.BakImg.UseVisualStyleBackColor = True
        '
        'Frame5
        '
        Me.Frame5.Controls.Add(Me.SclAbs)
        Me.Frame5.Controls.Add(Me.SclRel)
        Me.Frame5.Controls.Add(Me.SclVal)
        Me.Frame5.Controls.Add(Me.SclHgt)
        Me.Frame5.Controls.Add(Me.SclWid)
        Me.Frame5.Controls.Add(Me.SclApp)
        Me.Frame5.Controls.Add(Me.ScaleLabelHgt)
        Me.Frame5.Controls.Add(Me.ScaleLabelWid)
        Me.Frame5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame5.Location = New System.Drawing.Point(400, 68)
        Me.Frame5.Name = "Frame5"
        Me.Frame5.Size = New System.Drawing.Size(94, 152)
        Me.Frame5.TabIndex = 35
        Me.Frame5.TabStop = False
        Me.Frame5.Text = "Scale"
        '
        'SclAbs
        '
        Me.SclAbs.AutoSize = True
        Me.SclAbs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SclAbs.Location = New System.Drawing.Point(7, 80)
        Me.SclAbs.Name = "SclAbs"
        Me.SclAbs.Size = New System.Drawing.Size(72, 18)
        Me.SclAbs.TabIndex = 41
        Me.SclAbs.Text = "Absolute"
        Me.SclAbs.UseVisualStyleBackColor = True
        '
        'SclRel
        '
        Me.SclRel.AutoSize = True
        Me.SclRel.Checked = True
        Me.SclRel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.SclRel.Location = New System.Drawing.Point(6, 36)
        Me.SclRel.Name = "SclRel"
        Me.SclRel.Size = New System.Drawing.Size(70, 18)
        Me.SclRel.TabIndex = 40
        Me.SclRel.TabStop = True
        Me.SclRel.Text = "Relative"
        Me.SclRel.UseVisualStyleBackColor = True
        '
        'RotLbl
        '
        Me.RotLbl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RotLbl.Location = New System.Drawing.Point(10, 36)
        Me.RotLbl.Name = "RotLbl"
        Me.RotLbl.Size = New System.Drawing.Size(36, 12)
        Me.RotLbl.TabIndex = 16
        Me.RotLbl.Text = "Value"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.ConJPG)
        Me.Frame2.Controls.Add(Me.ConApp)
        Me.Frame2.Controls.Add(Me.ConBMP)
        Me.Frame2.Controls.Add(Me.ConTIF)
        Me.Frame2.Controls.Add(Me.ConPNG)
        Me.Frame2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame2.Location = New System.Drawing.Point(400, 358)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Size = New System.Drawing.Size(94, 112)
        Me.Frame2.TabIndex = 33
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Convert"
        '
        'ConJPG
        '
        Me.ConJPG.AutoSize = True
        Me.ConJPG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConJPG.Location = New System.Drawing.Point(9, 87)
        Me.ConJPG.Margin = New System.Windows.Forms.Padding(2)
        Me.ConJPG.Name = "ConJPG"
        Me.ConJPG.Size = New System.Drawing.Size(51, 18)
        Me.ConJPG.TabIndex = 45
        Me.ConJPG.TabStop = True
        Me.ConJPG.Text = "JPG"
        Me.ConJPG.UseVisualStyleBackColor = True
        '
        'ConApp
        '
        Me.ConApp.AutoSize = True
        Me.ConApp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConApp.Location = New System.Drawing.Point(10, 16)
        Me.ConApp.Name = "ConApp"
        Me.ConApp.Size = New System.Drawing.Size(58, 18)
        Me.ConApp.TabIndex = 4
        Me.ConApp.Text = "Apply"
        Me.ConApp.UseVisualStyleBackColor = True
        '
        'ConBMP
        '
        Me.ConBMP.AutoSize = True
        Me.ConBMP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConBMP.Location = New System.Drawing.Point(9, 69)
        Me.ConBMP.Margin = New System.Windows.Forms.Padding(2)
        Me.ConBMP.Name = "ConBMP"
        Me.ConBMP.Size = New System.Drawing.Size(54, 18)
        Me.ConBMP.TabIndex = 44
        Me.ConBMP.TabStop = True
        Me.ConBMP.Text = "BMP"
        Me.ConBMP.UseVisualStyleBackColor = True
        '
        'ConTIF
        '
        Me.ConTIF.AutoSize = True
        Me.ConTIF.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConTIF.Location = New System.Drawing.Point(9, 52)
        Me.ConTIF.Margin = New System.Windows.Forms.Padding(2)
        Me.ConTIF.Name = "ConTIF"
        Me.ConTIF.Size = New System.Drawing.Size(47, 18)
        Me.ConTIF.TabIndex = 43
        Me.ConTIF.TabStop = True
        Me.ConTIF.Text = "TIF"
        Me.ConTIF.UseVisualStyleBackColor = True
        '
        'ConPNG
        '
        Me.ConPNG.AutoSize = True
        Me.ConPNG.Checked = True
        Me.ConPNG.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ConPNG.Location = New System.Drawing.Point(9, 34)
        Me.ConPNG.Margin = New System.Windows.Forms.Padding(2)
        Me.ConPNG.Name = "ConPNG"
        Me.ConPNG.Size = New System.Drawing.Size(54, 18)
        Me.ConPNG.TabIndex = 42
        Me.ConPNG.TabStop = True
        Me.ConPNG.Text = "PNG"
        Me.ConPNG.UseVisualStyleBackColor = True
        '
        'PrcLst
        '
        Me.PrcLst.BackColor = System.Drawing.SystemColors.Window
        Me.PrcLst.Location = New System.Drawing.Point(8, 20)
        Me.PrcLst.Name = "PrcLst"
        Me.PrcLst.Size = New System.Drawing.Size(371, 355)
        Me.PrcLst.TabIndex = 8
        '
        'PrcAdd
        '
        Me.PrcAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcAdd.Location = New System.Drawing.Point(11, 381)
        Me.PrcAdd.Name = "PrcAdd"
        Me.PrcAdd.Size = New System.Drawing.Size(180, 25)
        Me.PrcAdd.TabIndex = 1
        Me.PrcAdd.Text = "Add Files ..."
        Me.PrcAdd.UseVisualStyleBackColor = True
        '
        'PrcClr
        '
        Me.PrcClr.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.PrcClr.Location = New System.Drawing.Point(195, 381)
        Me.PrcClr.Name = "PrcClr"
        Me.PrcClr.Size = New System.Drawing.Size(184, 25)
        Me.PrcClr.TabIndex = 2
        Me.PrcClr.Text = "Clear List"
        Me.PrcClr.UseVisualStyleBackColor = True
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.PrcLst)
        Me.Frame1.Controls.Add(Me.PrcAdd)
        Me.Frame1.Controls.Add(Me.PrcClr)
        Me.Frame1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame1.Location = New System.Drawing.Point(6, 6)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Size = New System.Drawing.Size(388, 415)
        Me.Frame1.TabIndex = 32
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Process Files"
        '
        'Frame4
        '
        Me.Frame4.Controls.Add(Me.RotVal)
        Me.Frame4.Controls.Add(Me.RotApp)
        Me.Frame4.Controls.Add(Me.RotLbl)
        Me.Frame4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Frame4.Location = New System.Drawing.Point(400, 224)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Size = New System.Drawing.Size(94, 80)
        Me.Frame4.TabIndex = 34
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Rotate"
        '
        'Help
        '
        Me.Help.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Help.Location = New System.Drawing.Point(400, 40)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(94, 25)
        Me.Help.TabIndex = 39
        Me.Help.Text = "Help"
        Me.Help.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GraScl)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(400, 310)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(94, 42)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GrayScale"
        '
        'GraScl
        '
        Me.GraScl.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GraScl.Location = New System.Drawing.Point(10, 16)
        Me.GraScl.Name = "GraScl"
        Me.GraScl.Size = New System.Drawing.Size(52, 20)
        Me.GraScl.TabIndex = 15
        Me.GraScl.Text = "Apply"
        Me.GraScl.UseVisualStyleBackColor = True
        '
        'ImgProcessor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(502, 502)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StartStop)
        Me.Controls.Add(Me.Frame6)
        Me.Controls.Add(Me.BakImg)
        Me.Controls.Add(Me.Frame5)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Help)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImgProcessor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ToolPac Image Processor"
        Me.Frame6.ResumeLayout(False)
        Me.Frame6.PerformLayout()
        Me.Frame5.ResumeLayout(False)
        Me.Frame5.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents SclVal As System.Windows.Forms.TextBox
    Public WithEvents RotVal As System.Windows.Forms.TextBox
    Public WithEvents SclWid As System.Windows.Forms.TextBox
    Public WithEvents SclHgt As System.Windows.Forms.TextBox
    Public WithEvents RotApp As System.Windows.Forms.CheckBox
    Public WithEvents SclApp As System.Windows.Forms.CheckBox
    Public WithEvents ScaleLabelHgt As System.Windows.Forms.Label
    Public WithEvents StartStop As System.Windows.Forms.Button
    Public WithEvents Frame6 As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ProLbl As System.Windows.Forms.Label
    Public WithEvents ScaleLabelWid As System.Windows.Forms.Label
    Public WithEvents BakImg As System.Windows.Forms.CheckBox
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Friend WithEvents SclAbs As System.Windows.Forms.RadioButton
    Friend WithEvents SclRel As System.Windows.Forms.RadioButton
    Public WithEvents RotLbl As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents ConApp As System.Windows.Forms.CheckBox
    Public WithEvents PrcLst As System.Windows.Forms.ListBox
    Public WithEvents PrcAdd As System.Windows.Forms.Button
    Public WithEvents PrcClr As System.Windows.Forms.Button
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Help As System.Windows.Forms.Button
    Friend WithEvents ConPNG As System.Windows.Forms.RadioButton
    Friend WithEvents ConTIF As System.Windows.Forms.RadioButton
    Friend WithEvents ProBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ConJPG As System.Windows.Forms.RadioButton
    Friend WithEvents ConBMP As System.Windows.Forms.RadioButton
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents GraScl As System.Windows.Forms.CheckBox
End Class
