<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SupCtlDirTree
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SupCtlDirTree))
        Me.FolTre = New System.Windows.Forms.TreeView()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'FolTre
        '
        Me.FolTre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolTre.HideSelection = False
        Me.FolTre.ImageIndex = 0
        Me.FolTre.ImageList = Me.ImgLst
        Me.FolTre.Location = New System.Drawing.Point(0, 0)
        Me.FolTre.Name = "FolTre"
        Me.FolTre.SelectedImageIndex = 0
        Me.FolTre.ShowRootLines = False
        Me.FolTre.Size = New System.Drawing.Size(207, 409)
        Me.FolTre.TabIndex = 0
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.White
        Me.ImgLst.Images.SetKeyName(0, "mycomputer.bmp")
        Me.ImgLst.Images.SetKeyName(1, "drivestandard.bmp")
        Me.ImgLst.Images.SetKeyName(2, "drivecdrom.bmp")
        Me.ImgLst.Images.SetKeyName(3, "drivenetwork.bmp")
        Me.ImgLst.Images.SetKeyName(4, "driveremove.bmp")
        Me.ImgLst.Images.SetKeyName(5, "folderc.bmp")
        Me.ImgLst.Images.SetKeyName(6, "entirenet.bmp")
        '
        'SupCtlDirTree
        '
        Me.Controls.Add(Me.FolTre)
        Me.Name = "SupCtlDirTree"
        Me.Size = New System.Drawing.Size(207, 409)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents FolTre As System.Windows.Forms.TreeView

End Class
