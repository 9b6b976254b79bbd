<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisFltKeyboard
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        KTIL = New System.Windows.Forms.Button()
        K4 = New System.Windows.Forms.Button()
        K3 = New System.Windows.Forms.Button()
        K2 = New System.Windows.Forms.Button()
        K1 = New System.Windows.Forms.Button()
        K5 = New System.Windows.Forms.Button()
        K6 = New System.Windows.Forms.Button()
        K7 = New System.Windows.Forms.Button()
        K8 = New System.Windows.Forms.Button()
        K9 = New System.Windows.Forms.Button()
        K0 = New System.Windows.Forms.Button()
        KMIN = New System.Windows.Forms.Button()
        KEQU = New System.Windows.Forms.Button()
        KBSP = New System.Windows.Forms.Button()
        BB1 = New System.Windows.Forms.Button()
        NB = New System.Windows.Forms.Button()
        NA = New System.Windows.Forms.Button()
        NM = New System.Windows.Forms.Button()
        NP = New System.Windows.Forms.Button()
        N9 = New System.Windows.Forms.Button()
        N8 = New System.Windows.Forms.Button()
        N7 = New System.Windows.Forms.Button()
        N6 = New System.Windows.Forms.Button()
        N5 = New System.Windows.Forms.Button()
        N4 = New System.Windows.Forms.Button()
        ND = New System.Windows.Forms.Button()
        N0 = New System.Windows.Forms.Button()
        NE = New System.Windows.Forms.Button()
        N3 = New System.Windows.Forms.Button()
        N2 = New System.Windows.Forms.Button()
        N1 = New System.Windows.Forms.Button()
        KBS = New System.Windows.Forms.Button()
        KRB = New System.Windows.Forms.Button()
        KLB = New System.Windows.Forms.Button()
        KP = New System.Windows.Forms.Button()
        KO = New System.Windows.Forms.Button()
        KI = New System.Windows.Forms.Button()
        KU = New System.Windows.Forms.Button()
        KY = New System.Windows.Forms.Button()
        KT = New System.Windows.Forms.Button()
        KB1 = New System.Windows.Forms.Button()
        KR = New System.Windows.Forms.Button()
        KE = New System.Windows.Forms.Button()
        KW = New System.Windows.Forms.Button()
        KQ = New System.Windows.Forms.Button()
        KENT = New System.Windows.Forms.Button()
        KAP = New System.Windows.Forms.Button()
        KSC = New System.Windows.Forms.Button()
        KL = New System.Windows.Forms.Button()
        KK = New System.Windows.Forms.Button()
        KJ = New System.Windows.Forms.Button()
        KH = New System.Windows.Forms.Button()
        KG = New System.Windows.Forms.Button()
        KF = New System.Windows.Forms.Button()
        KB2 = New System.Windows.Forms.Button()
        KD = New System.Windows.Forms.Button()
        KS = New System.Windows.Forms.Button()
        KA = New System.Windows.Forms.Button()
        KB3 = New System.Windows.Forms.Button()
        KFS = New System.Windows.Forms.Button()
        KPER = New System.Windows.Forms.Button()
        KCOM = New System.Windows.Forms.Button()
        KM = New System.Windows.Forms.Button()
        KN = New System.Windows.Forms.Button()
        KB = New System.Windows.Forms.Button()
        KV = New System.Windows.Forms.Button()
        KShift = New System.Windows.Forms.Button()
        KC = New System.Windows.Forms.Button()
        KX = New System.Windows.Forms.Button()
        KZ = New System.Windows.Forms.Button()
        KB7 = New System.Windows.Forms.Button()
        KB6 = New System.Windows.Forms.Button()
        KSPA = New System.Windows.Forms.Button()
        KB4 = New System.Windows.Forms.Button()
        KB5 = New System.Windows.Forms.Button()
        SuspendLayout()
        ' 
        ' KTIL
        ' 
        KTIL.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KTIL.Location = New System.Drawing.Point(9, 0)
        KTIL.Margin = New System.Windows.Forms.Padding(0)
        KTIL.Name = "KTIL"
        KTIL.Size = New System.Drawing.Size(21, 21)
        KTIL.TabIndex = 159
        KTIL.Text = "`"
        KTIL.UseVisualStyleBackColor = True
        ' 
        ' K4
        ' 
        K4.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K4.Location = New System.Drawing.Point(93, 0)
        K4.Margin = New System.Windows.Forms.Padding(0)
        K4.Name = "K4"
        K4.Size = New System.Drawing.Size(21, 21)
        K4.TabIndex = 158
        K4.Text = "4"
        K4.UseVisualStyleBackColor = True
        ' 
        ' K3
        ' 
        K3.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K3.Location = New System.Drawing.Point(72, 0)
        K3.Margin = New System.Windows.Forms.Padding(0)
        K3.Name = "K3"
        K3.Size = New System.Drawing.Size(21, 21)
        K3.TabIndex = 157
        K3.Text = "3"
        K3.UseVisualStyleBackColor = True
        ' 
        ' K2
        ' 
        K2.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K2.Location = New System.Drawing.Point(51, 0)
        K2.Margin = New System.Windows.Forms.Padding(0)
        K2.Name = "K2"
        K2.Size = New System.Drawing.Size(21, 21)
        K2.TabIndex = 156
        K2.Text = "2"
        K2.UseVisualStyleBackColor = True
        ' 
        ' K1
        ' 
        K1.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K1.Location = New System.Drawing.Point(30, 0)
        K1.Margin = New System.Windows.Forms.Padding(0)
        K1.Name = "K1"
        K1.Size = New System.Drawing.Size(21, 21)
        K1.TabIndex = 155
        K1.Text = "1"
        K1.UseVisualStyleBackColor = True
        ' 
        ' K5
        ' 
        K5.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K5.Location = New System.Drawing.Point(114, 0)
        K5.Margin = New System.Windows.Forms.Padding(0)
        K5.Name = "K5"
        K5.Size = New System.Drawing.Size(21, 21)
        K5.TabIndex = 160
        K5.Text = "5"
        K5.UseVisualStyleBackColor = True
        ' 
        ' K6
        ' 
        K6.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K6.Location = New System.Drawing.Point(135, 0)
        K6.Margin = New System.Windows.Forms.Padding(0)
        K6.Name = "K6"
        K6.Size = New System.Drawing.Size(21, 21)
        K6.TabIndex = 161
        K6.Text = "6"
        K6.UseVisualStyleBackColor = True
        ' 
        ' K7
        ' 
        K7.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K7.Location = New System.Drawing.Point(156, 0)
        K7.Margin = New System.Windows.Forms.Padding(0)
        K7.Name = "K7"
        K7.Size = New System.Drawing.Size(21, 21)
        K7.TabIndex = 162
        K7.Text = "7"
        K7.UseVisualStyleBackColor = True
        ' 
        ' K8
        ' 
        K8.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K8.Location = New System.Drawing.Point(177, 0)
        K8.Margin = New System.Windows.Forms.Padding(0)
        K8.Name = "K8"
        K8.Size = New System.Drawing.Size(21, 21)
        K8.TabIndex = 163
        K8.Text = "8"
        K8.UseVisualStyleBackColor = True
        ' 
        ' K9
        ' 
        K9.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K9.Location = New System.Drawing.Point(198, 0)
        K9.Margin = New System.Windows.Forms.Padding(0)
        K9.Name = "K9"
        K9.Size = New System.Drawing.Size(21, 21)
        K9.TabIndex = 164
        K9.Text = "9"
        K9.UseVisualStyleBackColor = True
        ' 
        ' K0
        ' 
        K0.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        K0.Location = New System.Drawing.Point(219, 0)
        K0.Margin = New System.Windows.Forms.Padding(0)
        K0.Name = "K0"
        K0.Size = New System.Drawing.Size(21, 21)
        K0.TabIndex = 165
        K0.Text = "0"
        K0.UseVisualStyleBackColor = True
        ' 
        ' KMIN
        ' 
        KMIN.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KMIN.Location = New System.Drawing.Point(240, 0)
        KMIN.Margin = New System.Windows.Forms.Padding(0)
        KMIN.Name = "KMIN"
        KMIN.Size = New System.Drawing.Size(21, 21)
        KMIN.TabIndex = 166
        KMIN.Text = "-"
        KMIN.UseVisualStyleBackColor = True
        ' 
        ' KEQU
        ' 
        KEQU.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KEQU.Location = New System.Drawing.Point(261, 0)
        KEQU.Margin = New System.Windows.Forms.Padding(0)
        KEQU.Name = "KEQU"
        KEQU.Size = New System.Drawing.Size(21, 21)
        KEQU.TabIndex = 167
        KEQU.Text = "="
        KEQU.UseVisualStyleBackColor = True
        ' 
        ' KBSP
        ' 
        KBSP.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KBSP.Location = New System.Drawing.Point(282, 0)
        KBSP.Margin = New System.Windows.Forms.Padding(0)
        KBSP.Name = "KBSP"
        KBSP.Size = New System.Drawing.Size(31, 21)
        KBSP.TabIndex = 168
        KBSP.Text = "Bs"
        KBSP.UseVisualStyleBackColor = True
        ' 
        ' BB1
        ' 
        BB1.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        BB1.Location = New System.Drawing.Point(321, 0)
        BB1.Margin = New System.Windows.Forms.Padding(0)
        BB1.Name = "BB1"
        BB1.Size = New System.Drawing.Size(21, 21)
        BB1.TabIndex = 169
        BB1.UseVisualStyleBackColor = True
        ' 
        ' NB
        ' 
        NB.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        NB.Location = New System.Drawing.Point(342, 0)
        NB.Margin = New System.Windows.Forms.Padding(0)
        NB.Name = "NB"
        NB.Size = New System.Drawing.Size(21, 21)
        NB.TabIndex = 170
        NB.Text = "/"
        NB.UseVisualStyleBackColor = True
        ' 
        ' NA
        ' 
        NA.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        NA.Location = New System.Drawing.Point(363, 0)
        NA.Margin = New System.Windows.Forms.Padding(0)
        NA.Name = "NA"
        NA.Size = New System.Drawing.Size(21, 21)
        NA.TabIndex = 171
        NA.Text = "*"
        NA.UseVisualStyleBackColor = True
        ' 
        ' NM
        ' 
        NM.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        NM.Location = New System.Drawing.Point(384, 0)
        NM.Margin = New System.Windows.Forms.Padding(0)
        NM.Name = "NM"
        NM.Size = New System.Drawing.Size(21, 21)
        NM.TabIndex = 172
        NM.Text = "-"
        NM.UseVisualStyleBackColor = True
        ' 
        ' NP
        ' 
        NP.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        NP.Location = New System.Drawing.Point(384, 21)
        NP.Margin = New System.Windows.Forms.Padding(0)
        NP.Name = "NP"
        NP.Size = New System.Drawing.Size(21, 42)
        NP.TabIndex = 176
        NP.Text = "+"
        NP.UseVisualStyleBackColor = True
        ' 
        ' N9
        ' 
        N9.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N9.Location = New System.Drawing.Point(363, 21)
        N9.Margin = New System.Windows.Forms.Padding(0)
        N9.Name = "N9"
        N9.Size = New System.Drawing.Size(21, 21)
        N9.TabIndex = 175
        N9.Text = "9"
        N9.UseVisualStyleBackColor = True
        ' 
        ' N8
        ' 
        N8.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N8.Location = New System.Drawing.Point(342, 21)
        N8.Margin = New System.Windows.Forms.Padding(0)
        N8.Name = "N8"
        N8.Size = New System.Drawing.Size(21, 21)
        N8.TabIndex = 174
        N8.Text = "8"
        N8.UseVisualStyleBackColor = True
        ' 
        ' N7
        ' 
        N7.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N7.Location = New System.Drawing.Point(321, 21)
        N7.Margin = New System.Windows.Forms.Padding(0)
        N7.Name = "N7"
        N7.Size = New System.Drawing.Size(21, 21)
        N7.TabIndex = 173
        N7.Text = "7"
        N7.UseVisualStyleBackColor = True
        ' 
        ' N6
        ' 
        N6.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N6.Location = New System.Drawing.Point(363, 42)
        N6.Margin = New System.Windows.Forms.Padding(0)
        N6.Name = "N6"
        N6.Size = New System.Drawing.Size(21, 21)
        N6.TabIndex = 179
        N6.Text = "6"
        N6.UseVisualStyleBackColor = True
        ' 
        ' N5
        ' 
        N5.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N5.Location = New System.Drawing.Point(342, 42)
        N5.Margin = New System.Windows.Forms.Padding(0)
        N5.Name = "N5"
        N5.Size = New System.Drawing.Size(21, 21)
        N5.TabIndex = 178
        N5.Text = "5"
        N5.UseVisualStyleBackColor = True
        ' 
        ' N4
        ' 
        N4.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N4.Location = New System.Drawing.Point(321, 42)
        N4.Margin = New System.Windows.Forms.Padding(0)
        N4.Name = "N4"
        N4.Size = New System.Drawing.Size(21, 21)
        N4.TabIndex = 177
        N4.Text = "4"
        N4.UseVisualStyleBackColor = True
        ' 
        ' ND
        ' 
        ND.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        ND.Location = New System.Drawing.Point(363, 84)
        ND.Margin = New System.Windows.Forms.Padding(0)
        ND.Name = "ND"
        ND.Size = New System.Drawing.Size(21, 21)
        ND.TabIndex = 185
        ND.Text = "."
        ND.UseVisualStyleBackColor = True
        ' 
        ' N0
        ' 
        N0.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N0.Location = New System.Drawing.Point(321, 84)
        N0.Margin = New System.Windows.Forms.Padding(0)
        N0.Name = "N0"
        N0.Size = New System.Drawing.Size(42, 21)
        N0.TabIndex = 184
        N0.Text = "0"
        N0.UseVisualStyleBackColor = True
        ' 
        ' NE
        ' 
        NE.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        NE.Location = New System.Drawing.Point(384, 63)
        NE.Margin = New System.Windows.Forms.Padding(0)
        NE.Name = "NE"
        NE.Size = New System.Drawing.Size(21, 42)
        NE.TabIndex = 183
        NE.Text = "E"
        NE.UseVisualStyleBackColor = True
        ' 
        ' N3
        ' 
        N3.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N3.Location = New System.Drawing.Point(363, 63)
        N3.Margin = New System.Windows.Forms.Padding(0)
        N3.Name = "N3"
        N3.Size = New System.Drawing.Size(21, 21)
        N3.TabIndex = 182
        N3.Text = "3"
        N3.UseVisualStyleBackColor = True
        ' 
        ' N2
        ' 
        N2.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N2.Location = New System.Drawing.Point(342, 63)
        N2.Margin = New System.Windows.Forms.Padding(0)
        N2.Name = "N2"
        N2.Size = New System.Drawing.Size(21, 21)
        N2.TabIndex = 181
        N2.Text = "2"
        N2.UseVisualStyleBackColor = True
        ' 
        ' N1
        ' 
        N1.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        N1.Location = New System.Drawing.Point(321, 63)
        N1.Margin = New System.Windows.Forms.Padding(0)
        N1.Name = "N1"
        N1.Size = New System.Drawing.Size(21, 21)
        N1.TabIndex = 180
        N1.Text = "1"
        N1.UseVisualStyleBackColor = True
        ' 
        ' KBS
        ' 
        KBS.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KBS.Location = New System.Drawing.Point(292, 21)
        KBS.Margin = New System.Windows.Forms.Padding(0)
        KBS.Name = "KBS"
        KBS.Size = New System.Drawing.Size(21, 21)
        KBS.TabIndex = 199
        KBS.Text = "\"
        KBS.UseVisualStyleBackColor = True
        ' 
        ' KRB
        ' 
        KRB.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KRB.Location = New System.Drawing.Point(271, 21)
        KRB.Margin = New System.Windows.Forms.Padding(0)
        KRB.Name = "KRB"
        KRB.Size = New System.Drawing.Size(21, 21)
        KRB.TabIndex = 198
        KRB.Text = "]"
        KRB.UseVisualStyleBackColor = True
        ' 
        ' KLB
        ' 
        KLB.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KLB.Location = New System.Drawing.Point(250, 21)
        KLB.Margin = New System.Windows.Forms.Padding(0)
        KLB.Name = "KLB"
        KLB.Size = New System.Drawing.Size(21, 21)
        KLB.TabIndex = 197
        KLB.Text = "["
        KLB.UseVisualStyleBackColor = True
        ' 
        ' KP
        ' 
        KP.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KP.Location = New System.Drawing.Point(229, 21)
        KP.Margin = New System.Windows.Forms.Padding(0)
        KP.Name = "KP"
        KP.Size = New System.Drawing.Size(21, 21)
        KP.TabIndex = 196
        KP.Text = "p"
        KP.UseVisualStyleBackColor = True
        ' 
        ' KO
        ' 
        KO.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KO.Location = New System.Drawing.Point(208, 21)
        KO.Margin = New System.Windows.Forms.Padding(0)
        KO.Name = "KO"
        KO.Size = New System.Drawing.Size(21, 21)
        KO.TabIndex = 195
        KO.Text = "o"
        KO.UseVisualStyleBackColor = True
        ' 
        ' KI
        ' 
        KI.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KI.Location = New System.Drawing.Point(187, 21)
        KI.Margin = New System.Windows.Forms.Padding(0)
        KI.Name = "KI"
        KI.Size = New System.Drawing.Size(21, 21)
        KI.TabIndex = 194
        KI.Text = "i"
        KI.UseVisualStyleBackColor = True
        ' 
        ' KU
        ' 
        KU.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KU.Location = New System.Drawing.Point(166, 21)
        KU.Margin = New System.Windows.Forms.Padding(0)
        KU.Name = "KU"
        KU.Size = New System.Drawing.Size(21, 21)
        KU.TabIndex = 193
        KU.Text = "u"
        KU.UseVisualStyleBackColor = True
        ' 
        ' KY
        ' 
        KY.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KY.Location = New System.Drawing.Point(145, 21)
        KY.Margin = New System.Windows.Forms.Padding(0)
        KY.Name = "KY"
        KY.Size = New System.Drawing.Size(21, 21)
        KY.TabIndex = 192
        KY.Text = "y"
        KY.UseVisualStyleBackColor = True
        ' 
        ' KT
        ' 
        KT.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KT.Location = New System.Drawing.Point(124, 21)
        KT.Margin = New System.Windows.Forms.Padding(0)
        KT.Name = "KT"
        KT.Size = New System.Drawing.Size(21, 21)
        KT.TabIndex = 191
        KT.Text = "t"
        KT.UseVisualStyleBackColor = True
        ' 
        ' KB1
        ' 
        KB1.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KB1.Location = New System.Drawing.Point(9, 21)
        KB1.Margin = New System.Windows.Forms.Padding(0)
        KB1.Name = "KB1"
        KB1.Size = New System.Drawing.Size(31, 21)
        KB1.TabIndex = 190
        KB1.UseVisualStyleBackColor = True
        ' 
        ' KR
        ' 
        KR.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KR.Location = New System.Drawing.Point(103, 21)
        KR.Margin = New System.Windows.Forms.Padding(0)
        KR.Name = "KR"
        KR.Size = New System.Drawing.Size(21, 21)
        KR.TabIndex = 189
        KR.Text = "r"
        KR.UseVisualStyleBackColor = True
        ' 
        ' KE
        ' 
        KE.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KE.Location = New System.Drawing.Point(82, 21)
        KE.Margin = New System.Windows.Forms.Padding(0)
        KE.Name = "KE"
        KE.Size = New System.Drawing.Size(21, 21)
        KE.TabIndex = 188
        KE.Text = "e"
        KE.UseVisualStyleBackColor = True
        ' 
        ' KW
        ' 
        KW.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KW.Location = New System.Drawing.Point(61, 21)
        KW.Margin = New System.Windows.Forms.Padding(0)
        KW.Name = "KW"
        KW.Size = New System.Drawing.Size(21, 21)
        KW.TabIndex = 187
        KW.Text = "w"
        KW.UseVisualStyleBackColor = True
        ' 
        ' KQ
        ' 
        KQ.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KQ.Location = New System.Drawing.Point(40, 21)
        KQ.Margin = New System.Windows.Forms.Padding(0)
        KQ.Name = "KQ"
        KQ.Size = New System.Drawing.Size(21, 21)
        KQ.TabIndex = 186
        KQ.Text = "q"
        KQ.UseVisualStyleBackColor = True
        ' 
        ' KENT
        ' 
        KENT.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KENT.Location = New System.Drawing.Point(282, 42)
        KENT.Margin = New System.Windows.Forms.Padding(0)
        KENT.Name = "KENT"
        KENT.Size = New System.Drawing.Size(31, 21)
        KENT.TabIndex = 213
        KENT.Text = "Ent"
        KENT.UseVisualStyleBackColor = True
        ' 
        ' KAP
        ' 
        KAP.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KAP.Location = New System.Drawing.Point(261, 42)
        KAP.Margin = New System.Windows.Forms.Padding(0)
        KAP.Name = "KAP"
        KAP.Size = New System.Drawing.Size(21, 21)
        KAP.TabIndex = 212
        KAP.Text = "'"
        KAP.UseVisualStyleBackColor = True
        ' 
        ' KSC
        ' 
        KSC.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KSC.Location = New System.Drawing.Point(240, 42)
        KSC.Margin = New System.Windows.Forms.Padding(0)
        KSC.Name = "KSC"
        KSC.Size = New System.Drawing.Size(21, 21)
        KSC.TabIndex = 211
        KSC.Text = ";"
        KSC.UseVisualStyleBackColor = True
        ' 
        ' KL
        ' 
        KL.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KL.Location = New System.Drawing.Point(219, 42)
        KL.Margin = New System.Windows.Forms.Padding(0)
        KL.Name = "KL"
        KL.Size = New System.Drawing.Size(21, 21)
        KL.TabIndex = 210
        KL.Text = "l"
        KL.UseVisualStyleBackColor = True
        ' 
        ' KK
        ' 
        KK.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KK.Location = New System.Drawing.Point(198, 42)
        KK.Margin = New System.Windows.Forms.Padding(0)
        KK.Name = "KK"
        KK.Size = New System.Drawing.Size(21, 21)
        KK.TabIndex = 209
        KK.Text = "k"
        KK.UseVisualStyleBackColor = True
        ' 
        ' KJ
        ' 
        KJ.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KJ.Location = New System.Drawing.Point(177, 42)
        KJ.Margin = New System.Windows.Forms.Padding(0)
        KJ.Name = "KJ"
        KJ.Size = New System.Drawing.Size(21, 21)
        KJ.TabIndex = 208
        KJ.Text = "j"
        KJ.UseVisualStyleBackColor = True
        ' 
        ' KH
        ' 
        KH.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KH.Location = New System.Drawing.Point(156, 42)
        KH.Margin = New System.Windows.Forms.Padding(0)
        KH.Name = "KH"
        KH.Size = New System.Drawing.Size(21, 21)
        KH.TabIndex = 207
        KH.Text = "h"
        KH.UseVisualStyleBackColor = True
        ' 
        ' KG
        ' 
        KG.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KG.Location = New System.Drawing.Point(135, 42)
        KG.Margin = New System.Windows.Forms.Padding(0)
        KG.Name = "KG"
        KG.Size = New System.Drawing.Size(21, 21)
        KG.TabIndex = 206
        KG.Text = "g"
        KG.UseVisualStyleBackColor = True
        ' 
        ' KF
        ' 
        KF.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KF.Location = New System.Drawing.Point(114, 42)
        KF.Margin = New System.Windows.Forms.Padding(0)
        KF.Name = "KF"
        KF.Size = New System.Drawing.Size(21, 21)
        KF.TabIndex = 205
        KF.Text = "f"
        KF.UseVisualStyleBackColor = True
        ' 
        ' KB2
        ' 
        KB2.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KB2.Location = New System.Drawing.Point(9, 42)
        KB2.Margin = New System.Windows.Forms.Padding(0)
        KB2.Name = "KB2"
        KB2.Size = New System.Drawing.Size(42, 21)
        KB2.TabIndex = 204
        KB2.UseVisualStyleBackColor = True
        ' 
        ' KD
        ' 
        KD.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KD.Location = New System.Drawing.Point(93, 42)
        KD.Margin = New System.Windows.Forms.Padding(0)
        KD.Name = "KD"
        KD.Size = New System.Drawing.Size(21, 21)
        KD.TabIndex = 203
        KD.Text = "d"
        KD.UseVisualStyleBackColor = True
        ' 
        ' KS
        ' 
        KS.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KS.Location = New System.Drawing.Point(72, 42)
        KS.Margin = New System.Windows.Forms.Padding(0)
        KS.Name = "KS"
        KS.Size = New System.Drawing.Size(21, 21)
        KS.TabIndex = 202
        KS.Text = "s"
        KS.UseVisualStyleBackColor = True
        ' 
        ' KA
        ' 
        KA.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KA.Location = New System.Drawing.Point(51, 42)
        KA.Margin = New System.Windows.Forms.Padding(0)
        KA.Name = "KA"
        KA.Size = New System.Drawing.Size(21, 21)
        KA.TabIndex = 201
        KA.Text = "a"
        KA.UseVisualStyleBackColor = True
        ' 
        ' KB3
        ' 
        KB3.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KB3.Location = New System.Drawing.Point(271, 63)
        KB3.Margin = New System.Windows.Forms.Padding(0)
        KB3.Name = "KB3"
        KB3.Size = New System.Drawing.Size(42, 21)
        KB3.TabIndex = 227
        KB3.UseVisualStyleBackColor = True
        ' 
        ' KFS
        ' 
        KFS.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KFS.Location = New System.Drawing.Point(250, 63)
        KFS.Margin = New System.Windows.Forms.Padding(0)
        KFS.Name = "KFS"
        KFS.Size = New System.Drawing.Size(21, 21)
        KFS.TabIndex = 225
        KFS.Text = "/"
        KFS.UseVisualStyleBackColor = True
        ' 
        ' KPER
        ' 
        KPER.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KPER.Location = New System.Drawing.Point(229, 63)
        KPER.Margin = New System.Windows.Forms.Padding(0)
        KPER.Name = "KPER"
        KPER.Size = New System.Drawing.Size(21, 21)
        KPER.TabIndex = 224
        KPER.Text = "."
        KPER.UseVisualStyleBackColor = True
        ' 
        ' KCOM
        ' 
        KCOM.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KCOM.Location = New System.Drawing.Point(208, 63)
        KCOM.Margin = New System.Windows.Forms.Padding(0)
        KCOM.Name = "KCOM"
        KCOM.Size = New System.Drawing.Size(21, 21)
        KCOM.TabIndex = 223
        KCOM.Text = ","
        KCOM.UseVisualStyleBackColor = True
        ' 
        ' KM
        ' 
        KM.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KM.Location = New System.Drawing.Point(187, 63)
        KM.Margin = New System.Windows.Forms.Padding(0)
        KM.Name = "KM"
        KM.Size = New System.Drawing.Size(21, 21)
        KM.TabIndex = 222
        KM.Text = "m"
        KM.UseVisualStyleBackColor = True
        ' 
        ' KN
        ' 
        KN.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KN.Location = New System.Drawing.Point(166, 63)
        KN.Margin = New System.Windows.Forms.Padding(0)
        KN.Name = "KN"
        KN.Size = New System.Drawing.Size(21, 21)
        KN.TabIndex = 221
        KN.Text = "n"
        KN.UseVisualStyleBackColor = True
        ' 
        ' KB
        ' 
        KB.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KB.Location = New System.Drawing.Point(145, 63)
        KB.Margin = New System.Windows.Forms.Padding(0)
        KB.Name = "KB"
        KB.Size = New System.Drawing.Size(21, 21)
        KB.TabIndex = 220
        KB.Text = "b"
        KB.UseVisualStyleBackColor = True
        ' 
        ' KV
        ' 
        KV.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KV.Location = New System.Drawing.Point(124, 63)
        KV.Margin = New System.Windows.Forms.Padding(0)
        KV.Name = "KV"
        KV.Size = New System.Drawing.Size(21, 21)
        KV.TabIndex = 219
        KV.Text = "v"
        KV.UseVisualStyleBackColor = True
        ' 
        ' KShift
        ' 
        KShift.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KShift.Location = New System.Drawing.Point(9, 63)
        KShift.Margin = New System.Windows.Forms.Padding(0)
        KShift.Name = "KShift"
        KShift.Size = New System.Drawing.Size(52, 21)
        KShift.TabIndex = 218
        KShift.Text = "Shift"
        KShift.UseVisualStyleBackColor = True
        ' 
        ' KC
        ' 
        KC.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KC.Location = New System.Drawing.Point(103, 63)
        KC.Margin = New System.Windows.Forms.Padding(0)
        KC.Name = "KC"
        KC.Size = New System.Drawing.Size(21, 21)
        KC.TabIndex = 217
        KC.Text = "c"
        KC.UseVisualStyleBackColor = True
        ' 
        ' KX
        ' 
        KX.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KX.Location = New System.Drawing.Point(82, 63)
        KX.Margin = New System.Windows.Forms.Padding(0)
        KX.Name = "KX"
        KX.Size = New System.Drawing.Size(21, 21)
        KX.TabIndex = 216
        KX.Text = "x"
        KX.UseVisualStyleBackColor = True
        ' 
        ' KZ
        ' 
        KZ.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KZ.Location = New System.Drawing.Point(61, 63)
        KZ.Margin = New System.Windows.Forms.Padding(0)
        KZ.Name = "KZ"
        KZ.Size = New System.Drawing.Size(21, 21)
        KZ.TabIndex = 215
        KZ.Text = "z"
        KZ.UseVisualStyleBackColor = True
        ' 
        ' KB7
        ' 
        KB7.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KB7.Location = New System.Drawing.Point(282, 84)
        KB7.Margin = New System.Windows.Forms.Padding(0)
        KB7.Name = "KB7"
        KB7.Size = New System.Drawing.Size(31, 21)
        KB7.TabIndex = 240
        KB7.UseVisualStyleBackColor = True
        ' 
        ' KB6
        ' 
        KB6.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KB6.Location = New System.Drawing.Point(261, 84)
        KB6.Margin = New System.Windows.Forms.Padding(0)
        KB6.Name = "KB6"
        KB6.Size = New System.Drawing.Size(21, 21)
        KB6.TabIndex = 239
        KB6.UseVisualStyleBackColor = True
        ' 
        ' KSPA
        ' 
        KSPA.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KSPA.Location = New System.Drawing.Point(72, 84)
        KSPA.Margin = New System.Windows.Forms.Padding(0)
        KSPA.Name = "KSPA"
        KSPA.Size = New System.Drawing.Size(189, 21)
        KSPA.TabIndex = 235
        KSPA.Text = "Space"
        KSPA.UseVisualStyleBackColor = True
        ' 
        ' KB4
        ' 
        KB4.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KB4.Location = New System.Drawing.Point(9, 84)
        KB4.Margin = New System.Windows.Forms.Padding(0)
        KB4.Name = "KB4"
        KB4.Size = New System.Drawing.Size(31, 21)
        KB4.TabIndex = 231
        KB4.UseVisualStyleBackColor = True
        ' 
        ' KB5
        ' 
        KB5.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        KB5.Location = New System.Drawing.Point(40, 84)
        KB5.Margin = New System.Windows.Forms.Padding(0)
        KB5.Name = "KB5"
        KB5.Size = New System.Drawing.Size(32, 21)
        KB5.TabIndex = 229
        KB5.UseVisualStyleBackColor = True
        ' 
        ' PalKeyboard
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(6F, 13F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Controls.Add(KB7)
        Controls.Add(KB6)
        Controls.Add(KSPA)
        Controls.Add(KB4)
        Controls.Add(KB5)
        Controls.Add(KB3)
        Controls.Add(KFS)
        Controls.Add(KPER)
        Controls.Add(KCOM)
        Controls.Add(KM)
        Controls.Add(KN)
        Controls.Add(KB)
        Controls.Add(KV)
        Controls.Add(KShift)
        Controls.Add(KC)
        Controls.Add(KX)
        Controls.Add(KZ)
        Controls.Add(KENT)
        Controls.Add(KAP)
        Controls.Add(KSC)
        Controls.Add(KL)
        Controls.Add(KK)
        Controls.Add(KJ)
        Controls.Add(KH)
        Controls.Add(KG)
        Controls.Add(KF)
        Controls.Add(KB2)
        Controls.Add(KD)
        Controls.Add(KS)
        Controls.Add(KA)
        Controls.Add(KBS)
        Controls.Add(KRB)
        Controls.Add(KLB)
        Controls.Add(KP)
        Controls.Add(KO)
        Controls.Add(KI)
        Controls.Add(KU)
        Controls.Add(KY)
        Controls.Add(KT)
        Controls.Add(KB1)
        Controls.Add(KR)
        Controls.Add(KE)
        Controls.Add(KW)
        Controls.Add(KQ)
        Controls.Add(ND)
        Controls.Add(N0)
        Controls.Add(NE)
        Controls.Add(N3)
        Controls.Add(N2)
        Controls.Add(N1)
        Controls.Add(N6)
        Controls.Add(N5)
        Controls.Add(N4)
        Controls.Add(NP)
        Controls.Add(N9)
        Controls.Add(N8)
        Controls.Add(N7)
        Controls.Add(NM)
        Controls.Add(NA)
        Controls.Add(NB)
        Controls.Add(BB1)
        Controls.Add(KBSP)
        Controls.Add(KEQU)
        Controls.Add(KMIN)
        Controls.Add(K0)
        Controls.Add(K9)
        Controls.Add(K8)
        Controls.Add(K7)
        Controls.Add(K6)
        Controls.Add(K5)
        Controls.Add(KTIL)
        Controls.Add(K4)
        Controls.Add(K3)
        Controls.Add(K2)
        Controls.Add(K1)
        Name = "PalKeyboard"
        Size = New System.Drawing.Size(413, 111)
        ResumeLayout(False)
    End Sub
    Friend WithEvents KTIL As System.Windows.Forms.Button
    Friend WithEvents K4 As System.Windows.Forms.Button
    Friend WithEvents K3 As System.Windows.Forms.Button
    Friend WithEvents K2 As System.Windows.Forms.Button
    Friend WithEvents K1 As System.Windows.Forms.Button
    Friend WithEvents K5 As System.Windows.Forms.Button
    Friend WithEvents K6 As System.Windows.Forms.Button
    Friend WithEvents K7 As System.Windows.Forms.Button
    Friend WithEvents K8 As System.Windows.Forms.Button
    Friend WithEvents K9 As System.Windows.Forms.Button
    Friend WithEvents K0 As System.Windows.Forms.Button
    Friend WithEvents KMIN As System.Windows.Forms.Button
    Friend WithEvents KEQU As System.Windows.Forms.Button
    Friend WithEvents KBSP As System.Windows.Forms.Button
    Friend WithEvents BB1 As System.Windows.Forms.Button
    Friend WithEvents NB As System.Windows.Forms.Button
    Friend WithEvents NA As System.Windows.Forms.Button
    Friend WithEvents NM As System.Windows.Forms.Button
    Friend WithEvents NP As System.Windows.Forms.Button
    Friend WithEvents N9 As System.Windows.Forms.Button
    Friend WithEvents N8 As System.Windows.Forms.Button
    Friend WithEvents N7 As System.Windows.Forms.Button
    Friend WithEvents N6 As System.Windows.Forms.Button
    Friend WithEvents N5 As System.Windows.Forms.Button
    Friend WithEvents N4 As System.Windows.Forms.Button
    Friend WithEvents ND As System.Windows.Forms.Button
    Friend WithEvents N0 As System.Windows.Forms.Button
    Friend WithEvents NE As System.Windows.Forms.Button
    Friend WithEvents N3 As System.Windows.Forms.Button
    Friend WithEvents N2 As System.Windows.Forms.Button
    Friend WithEvents N1 As System.Windows.Forms.Button
    Friend WithEvents KBS As System.Windows.Forms.Button
    Friend WithEvents KRB As System.Windows.Forms.Button
    Friend WithEvents KLB As System.Windows.Forms.Button
    Friend WithEvents KP As System.Windows.Forms.Button
    Friend WithEvents KO As System.Windows.Forms.Button
    Friend WithEvents KI As System.Windows.Forms.Button
    Friend WithEvents KU As System.Windows.Forms.Button
    Friend WithEvents KY As System.Windows.Forms.Button
    Friend WithEvents KT As System.Windows.Forms.Button
    Friend WithEvents KB1 As System.Windows.Forms.Button
    Friend WithEvents KR As System.Windows.Forms.Button
    Friend WithEvents KE As System.Windows.Forms.Button
    Friend WithEvents KW As System.Windows.Forms.Button
    Friend WithEvents KQ As System.Windows.Forms.Button
    Friend WithEvents KENT As System.Windows.Forms.Button
    Friend WithEvents KAP As System.Windows.Forms.Button
    Friend WithEvents KSC As System.Windows.Forms.Button
    Friend WithEvents KL As System.Windows.Forms.Button
    Friend WithEvents KK As System.Windows.Forms.Button
    Friend WithEvents KJ As System.Windows.Forms.Button
    Friend WithEvents KH As System.Windows.Forms.Button
    Friend WithEvents KG As System.Windows.Forms.Button
    Friend WithEvents KF As System.Windows.Forms.Button
    Friend WithEvents KB2 As System.Windows.Forms.Button
    Friend WithEvents KD As System.Windows.Forms.Button
    Friend WithEvents KS As System.Windows.Forms.Button
    Friend WithEvents KA As System.Windows.Forms.Button
    Friend WithEvents KB3 As System.Windows.Forms.Button
    Friend WithEvents KFS As System.Windows.Forms.Button
    Friend WithEvents KPER As System.Windows.Forms.Button
    Friend WithEvents KCOM As System.Windows.Forms.Button
    Friend WithEvents KM As System.Windows.Forms.Button
    Friend WithEvents KN As System.Windows.Forms.Button
    Friend WithEvents KB As System.Windows.Forms.Button
    Friend WithEvents KV As System.Windows.Forms.Button
    Friend WithEvents KShift As System.Windows.Forms.Button
    Friend WithEvents KC As System.Windows.Forms.Button
    Friend WithEvents KX As System.Windows.Forms.Button
    Friend WithEvents KZ As System.Windows.Forms.Button
    Friend WithEvents KB7 As System.Windows.Forms.Button
    Friend WithEvents KB6 As System.Windows.Forms.Button
    Friend WithEvents KSPA As System.Windows.Forms.Button
    Friend WithEvents KB4 As System.Windows.Forms.Button
    Friend WithEvents KB5 As System.Windows.Forms.Button

End Class
