<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TblCalendar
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
    Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
    Me.Accept = New System.Windows.Forms.Button()
    Me.Cancel = New System.Windows.Forms.Button()
    Me.ShoHlp = New System.Windows.Forms.Button()
    Me.PrcGrd = New System.Windows.Forms.DataGridView()
    Me.SunDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.MonDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.TueDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.WedDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ThuDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.FriDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.SatDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.BegDat = New System.Windows.Forms.DateTimePicker()
    Me.EndDat = New System.Windows.Forms.DateTimePicker()
    Me.FrmLyo.SuspendLayout()
    Me.BtnLyo.SuspendLayout()
    Me.SuspendLayout()
    '
    'FrmLyo
    '
    Me.FrmLyo.ColumnCount = 4
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
    Me.FrmLyo.Controls.Add(Me.PrcGrd, 0, 2)
    Me.FrmLyo.Controls.Add(Me.Label2, 0, 0)
    Me.FrmLyo.Controls.Add(Me.Label3, 2, 0)
    Me.FrmLyo.Controls.Add(Me.BegDat, 1, 0)
    Me.FrmLyo.Controls.Add(Me.EndDat, 3, 0)
    Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
    Me.FrmLyo.Name = "FrmLyo"
    Me.FrmLyo.RowCount = 4
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.FrmLyo.Size = New System.Drawing.Size(488, 417)
    Me.FrmLyo.TabIndex = 1
    '
    'BtnLyo
    '
    Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
    Me.BtnLyo.AutoSize = True
    Me.BtnLyo.ColumnCount = 3
    Me.FrmLyo.SetColumnSpan(Me.BtnLyo, 4)
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
    Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
    Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
    Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
    Me.BtnLyo.Location = New System.Drawing.Point(113, 387)
    Me.BtnLyo.Name = "BtnLyo"
    Me.BtnLyo.RowCount = 1
    Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.BtnLyo.Size = New System.Drawing.Size(261, 27)
    Me.BtnLyo.TabIndex = 33
    '
    'Accept
    '
    Me.Accept.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Accept.Location = New System.Drawing.Point(3, 0)
    Me.Accept.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.Accept.Name = "Accept"
    Me.Accept.Size = New System.Drawing.Size(81, 27)
    Me.Accept.TabIndex = 3
    Me.Accept.Text = "OK"
    Me.Accept.UseVisualStyleBackColor = True
    '
    'Cancel
    '
    Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Cancel.Location = New System.Drawing.Point(90, 0)
    Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.Cancel.Name = "Cancel"
    Me.Cancel.Size = New System.Drawing.Size(81, 27)
    Me.Cancel.TabIndex = 4
    Me.Cancel.Text = "Cancel"
    Me.Cancel.UseVisualStyleBackColor = True
    '
    'ShoHlp
    '
    Me.ShoHlp.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.ShoHlp.Location = New System.Drawing.Point(177, 0)
    Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
    Me.ShoHlp.Name = "ShoHlp"
    Me.ShoHlp.Size = New System.Drawing.Size(81, 27)
    Me.ShoHlp.TabIndex = 5
    Me.ShoHlp.Text = "Help"
    Me.ShoHlp.UseVisualStyleBackColor = True
    '
    'PrcGrd
    '
    Me.PrcGrd.AllowUserToAddRows = False
    Me.PrcGrd.AllowUserToDeleteRows = False
    Me.PrcGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
    Me.PrcGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle34.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.PrcGrd.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle34
    Me.PrcGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.PrcGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SunDay, Me.MonDay, Me.TueDay, Me.WedDay, Me.ThuDay, Me.FriDay, Me.SatDay})
    Me.FrmLyo.SetColumnSpan(Me.PrcGrd, 4)
    DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle35.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle35.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle35.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle35.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle35.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle35.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.PrcGrd.DefaultCellStyle = DataGridViewCellStyle35
    Me.PrcGrd.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PrcGrd.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
    Me.PrcGrd.Location = New System.Drawing.Point(3, 29)
    Me.PrcGrd.Name = "PrcGrd"
    Me.PrcGrd.RowHeadersVisible = False
    Me.PrcGrd.RowTemplate.Height = 21
    Me.PrcGrd.Size = New System.Drawing.Size(482, 352)
    Me.PrcGrd.TabIndex = 2
    '
    'SunDay
    '
    DataGridViewCellStyle36.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
    DataGridViewCellStyle36.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Me.SunDay.DefaultCellStyle = DataGridViewCellStyle36
    Me.SunDay.HeaderText = "Sun"
    Me.SunDay.Name = "SunDay"
    '
    'MonDay
    '
    DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
    Me.MonDay.DefaultCellStyle = DataGridViewCellStyle37
    Me.MonDay.HeaderText = "Mon"
    Me.MonDay.Name = "MonDay"
    '
    'TueDay
    '
    DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
    Me.TueDay.DefaultCellStyle = DataGridViewCellStyle38
    Me.TueDay.HeaderText = "Tue"
    Me.TueDay.Name = "TueDay"
    '
    'WedDay
    '
    DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
    Me.WedDay.DefaultCellStyle = DataGridViewCellStyle39
    Me.WedDay.HeaderText = "Wed"
    Me.WedDay.Name = "WedDay"
    '
    'ThuDay
    '
    DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
    Me.ThuDay.DefaultCellStyle = DataGridViewCellStyle40
    Me.ThuDay.HeaderText = "Thu"
    Me.ThuDay.Name = "ThuDay"
    '
    'FriDay
    '
    DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
    Me.FriDay.DefaultCellStyle = DataGridViewCellStyle42
    Me.FriDay.HeaderText = "Fri"
    Me.FriDay.Name = "FriDay"
    '
    'SatDay
    '
    DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
    DataGridViewCellStyle41.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Me.SatDay.DefaultCellStyle = DataGridViewCellStyle41
    Me.SatDay.HeaderText = "Sat"
    Me.SatDay.Name = "SatDay"
    '
    'Label2
    '
    Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label2.AutoSize = True
    Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Label2.Location = New System.Drawing.Point(3, 6)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(57, 13)
    Me.Label2.TabIndex = 1
    Me.Label2.Text = "Beginning:"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Label3
    '
    Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
    Me.Label3.AutoSize = True
    Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.Label3.Location = New System.Drawing.Point(254, 6)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(43, 13)
    Me.Label3.TabIndex = 2
    Me.Label3.Text = "Ending:"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'BegDat
    '
    Me.BegDat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.BegDat.CustomFormat = ""
    Me.BegDat.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
    Me.BegDat.Location = New System.Drawing.Point(66, 3)
    Me.BegDat.Name = "BegDat"
    Me.BegDat.Size = New System.Drawing.Size(182, 20)
    Me.BegDat.TabIndex = 0
    '
    'EndDat
    '
    Me.EndDat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.EndDat.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
    Me.EndDat.Location = New System.Drawing.Point(303, 3)
    Me.EndDat.Name = "EndDat"
    Me.EndDat.Size = New System.Drawing.Size(182, 20)
    Me.EndDat.TabIndex = 1
    '
    'TblCalendar
    '
    Me.AcceptButton = Me.Accept
    Me.CancelButton = Me.Cancel
    Me.ClientSize = New System.Drawing.Size(494, 423)
    Me.Controls.Add(Me.FrmLyo)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "TblCalendar"
    Me.Padding = New System.Windows.Forms.Padding(3)
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "ToolPac Calendar Table"
    Me.FrmLyo.ResumeLayout(False)
    Me.FrmLyo.PerformLayout()
    Me.BtnLyo.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents BegDat As System.Windows.Forms.DateTimePicker
  Friend WithEvents EndDat As System.Windows.Forms.DateTimePicker
  Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
  Public WithEvents Accept As System.Windows.Forms.Button
  Public WithEvents Cancel As System.Windows.Forms.Button
  Public WithEvents ShoHlp As System.Windows.Forms.Button
  Friend WithEvents SunDay As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents MonDay As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents TueDay As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents WedDay As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ThuDay As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents FriDay As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents SatDay As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
