Partial Class LayManager
    Inherits System.Windows.Forms.Form

    Friend WithEvents InvOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InvFrz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InvLok As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InvPlt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InvNvf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelVis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelInv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OthFly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrzOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelDwg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ColSta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColFrz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColLok As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColSwt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColLtp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColLwt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColPst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColTrn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColNvf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColDes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColPlt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtVue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MrgLay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrePan As System.Windows.Forms.Panel
    Friend WithEvents TreVue As System.Windows.Forms.TreeView
    Friend WithEvents LayBot As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FltLab As System.Windows.Forms.Label
    Friend WithEvents NamFlt As System.Windows.Forms.TextBox
    Friend WithEvents TreBot As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TreLab As System.Windows.Forms.Label
    Friend WithEvents TbrPst As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RgtLbl As System.Windows.Forms.Label
    Friend WithEvents CurLay As System.Windows.Forms.Label
    Friend WithEvents ColFly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColAci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColRgb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NamFly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CasFly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CasUpp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CasLow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CasSen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CasTit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PreSuf As System.Windows.Forms.ToolStripMenuItem

End Class
