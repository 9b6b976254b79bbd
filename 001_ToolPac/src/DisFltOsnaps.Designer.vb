<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisFltOsnaps
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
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

	'Required by the UserControl Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the UserControl Designer
	'It can be modified using the UserControl Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.ObjFrm = New System.Windows.Forms.GroupBox()
		Me.SelAll = New System.Windows.Forms.Button()
		Me.ClrAll = New System.Windows.Forms.Button()
		Me.Endpoint = New System.Windows.Forms.CheckBox()
		Me.Quick = New System.Windows.Forms.CheckBox()
		Me.Nearest = New System.Windows.Forms.CheckBox()
		Me.Tangent = New System.Windows.Forms.CheckBox()
		Me.Perpendicular = New System.Windows.Forms.CheckBox()
		Me.Insertion = New System.Windows.Forms.CheckBox()
		Me.Intersection = New System.Windows.Forms.CheckBox()
		Me.Quadrant = New System.Windows.Forms.CheckBox()
		Me.Node = New System.Windows.Forms.CheckBox()
		Me.Center = New System.Windows.Forms.CheckBox()
		Me.Midpoint = New System.Windows.Forms.CheckBox()
		Me.Parallel = New System.Windows.Forms.CheckBox()
		Me.AppIntersection = New System.Windows.Forms.CheckBox()
		Me.Extension = New System.Windows.Forms.CheckBox()
		Me.MemFrm = New System.Windows.Forms.GroupBox()
		Me.MemSto1 = New System.Windows.Forms.Button()
		Me.MemSto2 = New System.Windows.Forms.Button()
		Me.MemRec1 = New System.Windows.Forms.Button()
		Me.MemRec2 = New System.Windows.Forms.Button()
		Me.OsnTog = New System.Windows.Forms.CheckBox()
		Me.ObjFrm.SuspendLayout()
		Me.MemFrm.SuspendLayout()
		Me.SuspendLayout()
		'
		'ObjFrm
		'
		Me.ObjFrm.Controls.Add(Me.SelAll)
		Me.ObjFrm.Controls.Add(Me.ClrAll)
		Me.ObjFrm.Controls.Add(Me.Endpoint)
		Me.ObjFrm.Controls.Add(Me.Quick)
		Me.ObjFrm.Controls.Add(Me.Nearest)
		Me.ObjFrm.Controls.Add(Me.Tangent)
		Me.ObjFrm.Controls.Add(Me.Perpendicular)
		Me.ObjFrm.Controls.Add(Me.Insertion)
		Me.ObjFrm.Controls.Add(Me.Intersection)
		Me.ObjFrm.Controls.Add(Me.Quadrant)
		Me.ObjFrm.Controls.Add(Me.Node)
		Me.ObjFrm.Controls.Add(Me.Center)
		Me.ObjFrm.Controls.Add(Me.Midpoint)
		Me.ObjFrm.Controls.Add(Me.Parallel)
		Me.ObjFrm.Controls.Add(Me.AppIntersection)
		Me.ObjFrm.Controls.Add(Me.Extension)
		Me.ObjFrm.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ObjFrm.Location = New System.Drawing.Point(6, 96)
		Me.ObjFrm.Name = "ObjFrm"
		Me.ObjFrm.Size = New System.Drawing.Size(144, 334)
		Me.ObjFrm.TabIndex = 4
		Me.ObjFrm.TabStop = False
		Me.ObjFrm.Text = "Object Snaps"
		'
		'SelAll
		'
		Me.SelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.SelAll.Location = New System.Drawing.Point(11, 300)
		Me.SelAll.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
		Me.SelAll.Name = "SelAll"
		Me.SelAll.Size = New System.Drawing.Size(63, 24)
		Me.SelAll.TabIndex = 14
		Me.SelAll.Text = "Select All"
		Me.SelAll.UseVisualStyleBackColor = True
		'
		'ClrAll
		'
		Me.ClrAll.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.ClrAll.Location = New System.Drawing.Point(74, 300)
		Me.ClrAll.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
		Me.ClrAll.Name = "ClrAll"
		Me.ClrAll.Size = New System.Drawing.Size(60, 24)
		Me.ClrAll.TabIndex = 15
		Me.ClrAll.Text = "Clear All"
		Me.ClrAll.UseVisualStyleBackColor = True
		'
		'Endpoint
		'
		Me.Endpoint.AutoSize = True
		Me.Endpoint.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Endpoint.Location = New System.Drawing.Point(11, 17)
		Me.Endpoint.Name = "Endpoint"
		Me.Endpoint.Size = New System.Drawing.Size(74, 18)
		Me.Endpoint.TabIndex = 0
		Me.Endpoint.Text = "Endpoint"
		Me.Endpoint.UseVisualStyleBackColor = True
		'
		'Quick
		'
		Me.Quick.AutoSize = True
		Me.Quick.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Quick.Location = New System.Drawing.Point(11, 217)
		Me.Quick.Name = "Quick"
		Me.Quick.Size = New System.Drawing.Size(60, 18)
		Me.Quick.TabIndex = 1
		Me.Quick.Text = "Quick"
		Me.Quick.UseVisualStyleBackColor = True
		'
		'Nearest
		'
		Me.Nearest.AutoSize = True
		Me.Nearest.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Nearest.Location = New System.Drawing.Point(11, 197)
		Me.Nearest.Name = "Nearest"
		Me.Nearest.Size = New System.Drawing.Size(69, 18)
		Me.Nearest.TabIndex = 2
		Me.Nearest.Text = "Nearest"
		Me.Nearest.UseVisualStyleBackColor = True
		'
		'Tangent
		'
		Me.Tangent.AutoSize = True
		Me.Tangent.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Tangent.Location = New System.Drawing.Point(11, 177)
		Me.Tangent.Name = "Tangent"
		Me.Tangent.Size = New System.Drawing.Size(72, 18)
		Me.Tangent.TabIndex = 3
		Me.Tangent.Text = "Tangent"
		Me.Tangent.UseVisualStyleBackColor = True
		'
		'Perpendicular
		'
		Me.Perpendicular.AutoSize = True
		Me.Perpendicular.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Perpendicular.Location = New System.Drawing.Point(11, 157)
		Me.Perpendicular.Name = "Perpendicular"
		Me.Perpendicular.Size = New System.Drawing.Size(97, 18)
		Me.Perpendicular.TabIndex = 4
		Me.Perpendicular.Text = "Perpendicular"
		Me.Perpendicular.UseVisualStyleBackColor = True
		'
		'Insertion
		'
		Me.Insertion.AutoSize = True
		Me.Insertion.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Insertion.Location = New System.Drawing.Point(11, 137)
		Me.Insertion.Name = "Insertion"
		Me.Insertion.Size = New System.Drawing.Size(72, 18)
		Me.Insertion.TabIndex = 5
		Me.Insertion.Text = "Insertion"
		Me.Insertion.UseVisualStyleBackColor = True
		'
		'Intersection
		'
		Me.Intersection.AutoSize = True
		Me.Intersection.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Intersection.Location = New System.Drawing.Point(11, 117)
		Me.Intersection.Name = "Intersection"
		Me.Intersection.Size = New System.Drawing.Size(87, 18)
		Me.Intersection.TabIndex = 6
		Me.Intersection.Text = "Intersection"
		Me.Intersection.UseVisualStyleBackColor = True
		'
		'Quadrant
		'
		Me.Quadrant.AutoSize = True
		Me.Quadrant.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Quadrant.Location = New System.Drawing.Point(11, 97)
		Me.Quadrant.Name = "Quadrant"
		Me.Quadrant.Size = New System.Drawing.Size(76, 18)
		Me.Quadrant.TabIndex = 7
		Me.Quadrant.Text = "Quadrant"
		Me.Quadrant.UseVisualStyleBackColor = True
		'
		'Node
		'
		Me.Node.AutoSize = True
		Me.Node.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Node.Location = New System.Drawing.Point(11, 77)
		Me.Node.Name = "Node"
		Me.Node.Size = New System.Drawing.Size(58, 18)
		Me.Node.TabIndex = 8
		Me.Node.Text = "Node"
		Me.Node.UseVisualStyleBackColor = True
		'
		'Center
		'
		Me.Center.AutoSize = True
		Me.Center.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Center.Location = New System.Drawing.Point(11, 57)
		Me.Center.Name = "Center"
		Me.Center.Size = New System.Drawing.Size(63, 18)
		Me.Center.TabIndex = 9
		Me.Center.Text = "Center"
		Me.Center.UseVisualStyleBackColor = True
		'
		'Midpoint
		'
		Me.Midpoint.AutoSize = True
		Me.Midpoint.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Midpoint.Location = New System.Drawing.Point(11, 37)
		Me.Midpoint.Name = "Midpoint"
		Me.Midpoint.Size = New System.Drawing.Size(72, 18)
		Me.Midpoint.TabIndex = 10
		Me.Midpoint.Text = "Midpoint"
		Me.Midpoint.UseVisualStyleBackColor = True
		'
		'Parallel
		'
		Me.Parallel.AutoSize = True
		Me.Parallel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Parallel.Location = New System.Drawing.Point(11, 277)
		Me.Parallel.Name = "Parallel"
		Me.Parallel.Size = New System.Drawing.Size(66, 18)
		Me.Parallel.TabIndex = 11
		Me.Parallel.Text = "Parallel"
		Me.Parallel.UseVisualStyleBackColor = True
		'
		'AppIntersection
		'
		Me.AppIntersection.AutoSize = True
		Me.AppIntersection.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.AppIntersection.Location = New System.Drawing.Point(11, 237)
		Me.AppIntersection.Name = "AppIntersection"
		Me.AppIntersection.Size = New System.Drawing.Size(109, 18)
		Me.AppIntersection.TabIndex = 12
		Me.AppIntersection.Text = "App Intersection"
		Me.AppIntersection.UseVisualStyleBackColor = True
		'
		'Extension
		'
		Me.Extension.AutoSize = True
		Me.Extension.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Extension.Location = New System.Drawing.Point(11, 257)
		Me.Extension.Name = "Extension"
		Me.Extension.Size = New System.Drawing.Size(78, 18)
		Me.Extension.TabIndex = 13
		Me.Extension.Text = "Extension"
		Me.Extension.UseVisualStyleBackColor = True
		'
		'MemFrm
		'
		Me.MemFrm.Controls.Add(Me.MemSto1)
		Me.MemFrm.Controls.Add(Me.MemSto2)
		Me.MemFrm.Controls.Add(Me.MemRec1)
		Me.MemFrm.Controls.Add(Me.MemRec2)
		Me.MemFrm.Location = New System.Drawing.Point(6, 39)
		Me.MemFrm.Name = "MemFrm"
		Me.MemFrm.Size = New System.Drawing.Size(144, 51)
		Me.MemFrm.TabIndex = 5
		Me.MemFrm.TabStop = False
		Me.MemFrm.Text = "Memories"
		'
		'MemSto1
		'
		Me.MemSto1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.MemSto1.Location = New System.Drawing.Point(8, 19)
		Me.MemSto1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
		Me.MemSto1.Name = "MemSto1"
		Me.MemSto1.Size = New System.Drawing.Size(30, 24)
		Me.MemSto1.TabIndex = 0
		Me.MemSto1.Text = "S1"
		Me.MemSto1.UseVisualStyleBackColor = True
		'
		'MemSto2
		'
		Me.MemSto2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.MemSto2.Location = New System.Drawing.Point(74, 19)
		Me.MemSto2.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
		Me.MemSto2.Name = "MemSto2"
		Me.MemSto2.Size = New System.Drawing.Size(30, 24)
		Me.MemSto2.TabIndex = 1
		Me.MemSto2.Text = "S2"
		Me.MemSto2.UseVisualStyleBackColor = True
		'
		'MemRec1
		'
		Me.MemRec1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.MemRec1.Location = New System.Drawing.Point(38, 19)
		Me.MemRec1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
		Me.MemRec1.Name = "MemRec1"
		Me.MemRec1.Size = New System.Drawing.Size(30, 24)
		Me.MemRec1.TabIndex = 2
		Me.MemRec1.Text = "R1"
		Me.MemRec1.UseVisualStyleBackColor = True
		'
		'MemRec2
		'
		Me.MemRec2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.MemRec2.Location = New System.Drawing.Point(104, 19)
		Me.MemRec2.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
		Me.MemRec2.Name = "MemRec2"
		Me.MemRec2.Size = New System.Drawing.Size(30, 24)
		Me.MemRec2.TabIndex = 3
		Me.MemRec2.Text = "R2"
		Me.MemRec2.UseVisualStyleBackColor = True
		'
		'OsnTog
		'
		Me.OsnTog.Appearance = System.Windows.Forms.Appearance.Button
		Me.OsnTog.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.OsnTog.Location = New System.Drawing.Point(6, 7)
		Me.OsnTog.Name = "OsnTog"
		Me.OsnTog.Size = New System.Drawing.Size(144, 26)
		Me.OsnTog.TabIndex = 7
		Me.OsnTog.Text = "ON"
		Me.OsnTog.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.OsnTog.UseVisualStyleBackColor = True
		'
		'DisFltOsnaps
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.OsnTog)
		Me.Controls.Add(Me.ObjFrm)
		Me.Controls.Add(Me.MemFrm)
		Me.Name = "DisFltOsnaps"
		Me.Size = New System.Drawing.Size(160, 439)
		Me.ObjFrm.ResumeLayout(False)
		Me.ObjFrm.PerformLayout()
		Me.MemFrm.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents ObjFrm As System.Windows.Forms.GroupBox
	Public WithEvents Endpoint As System.Windows.Forms.CheckBox
	Public WithEvents Quick As System.Windows.Forms.CheckBox
	Public WithEvents Nearest As System.Windows.Forms.CheckBox
	Public WithEvents Tangent As System.Windows.Forms.CheckBox
	Public WithEvents Perpendicular As System.Windows.Forms.CheckBox
	Public WithEvents Insertion As System.Windows.Forms.CheckBox
	Public WithEvents Intersection As System.Windows.Forms.CheckBox
	Public WithEvents Quadrant As System.Windows.Forms.CheckBox
	Public WithEvents Node As System.Windows.Forms.CheckBox
	Public WithEvents Center As System.Windows.Forms.CheckBox
	Public WithEvents Midpoint As System.Windows.Forms.CheckBox
	Public WithEvents Parallel As System.Windows.Forms.CheckBox
	Public WithEvents AppIntersection As System.Windows.Forms.CheckBox
	Public WithEvents Extension As System.Windows.Forms.CheckBox
	Public WithEvents MemFrm As System.Windows.Forms.GroupBox
	Public WithEvents MemSto1 As System.Windows.Forms.Button
	Public WithEvents MemSto2 As System.Windows.Forms.Button
	Public WithEvents MemRec1 As System.Windows.Forms.Button
	Public WithEvents MemRec2 As System.Windows.Forms.Button
	Friend WithEvents OsnTog As Windows.Forms.CheckBox
	Public WithEvents SelAll As Windows.Forms.Button
	Public WithEvents ClrAll As Windows.Forms.Button
End Class
