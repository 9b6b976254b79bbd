Imports System.IO.Compression
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ImgLst and TooTip are components rather than controls, so they never appear in Controls and
    ''' are released only through a container such as this one.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field is wrapped in a property, so assigning a different object moves every
    ''' Handles-clause handler from the old object to the new one, and setting it to Nothing
    ''' detaches them. Friend lets any code in the same assembly read or replace these controls.
    ''' </summary>
    Friend WithEvents Accept As Button
    ''' <summary>
    ''' A TableLayoutPanel places each child in a row and column cell. Adding or removing controls
    ''' shifts the cell layout rather than absolute positions.
    ''' </summary>
    Friend WithEvents BtnLyo As TableLayoutPanel
    Friend WithEvents ShoHlp As Button
    Friend WithEvents FrmLyo As TableLayoutPanel
    ''' <summary>
    ''' A SplitContainer holds its content in Panel1 and Panel2. Controls meant for either side are
    ''' added to those panels, not to the container itself.
    ''' </summary>
    Friend WithEvents SplCon As SplitContainer
    ''' <summary>
    ''' ToolStrip buttons and separators are held in the strip's Items collection, not in Controls.
    ''' They are reached through Items when enumerating.
    ''' </summary>
    Friend WithEvents TreBar As ToolStrip
    Friend WithEvents LayBar As ToolStrip
    ''' <summary>
    ''' A ToolStripSeparator only draws a divider. Its place in the Items collection, not its name,
    ''' decides where the divider appears.
    ''' </summary>
    Friend WithEvents LayTwo As ToolStripSeparator
    Friend WithEvents LayFiv As ToolStripSeparator
    Friend WithEvents TbrDel As ToolStripButton
    Friend WithEvents LayOne As ToolStripSeparator
    Friend WithEvents TbrNew As ToolStripButton
    Friend WithEvents TbrCur As ToolStripButton
    Friend WithEvents TbrClk As ToolStripButton
    Friend WithEvents TbrPrt As ToolStripButton
    Friend WithEvents LaySix As ToolStripSeparator
    Friend WithEvents TbrCpy As ToolStripButton
    Friend WithEvents TbrTbl As ToolStripButton
    Friend WithEvents TbrExl As ToolStripButton
    Friend WithEvents TbrWrd As ToolStripButton
    Friend WithEvents TbrPrv As ToolStripButton
    Friend WithEvents LaySev As ToolStripSeparator
    ''' <summary>
    ''' A ContextMenuStrip appears either through a control's ContextMenuStrip property or an
    ''' explicit Show call. Each control points to at most one such menu.
    ''' </summary>
    Friend WithEvents LayMnu As ContextMenuStrip
    Friend WithEvents LftPan As ToolStripButton
    ''' <summary>
    ''' A ToolStripMenuItem with entries in DropDownItems opens them as a submenu on hover. Clicking
    ''' it still raises its own Click event.
    ''' </summary>
    Friend WithEvents SetFly As ToolStripMenuItem
    Friend WithEvents PltFly As ToolStripMenuItem
    Friend WithEvents PltTru As ToolStripMenuItem
    Friend WithEvents PltFal As ToolStripMenuItem
    Friend WithEvents SelFly As ToolStripMenuItem
    Friend WithEvents SelAll As ToolStripMenuItem
    Friend WithEvents SelNon As ToolStripMenuItem
    Friend WithEvents OffFly As ToolStripMenuItem
    Friend WithEvents OffFal As ToolStripMenuItem
    Friend WithEvents OffTru As ToolStripMenuItem
    Friend WithEvents FrzFly As ToolStripMenuItem
    Friend WithEvents FrzTru As ToolStripMenuItem
    Friend WithEvents FrzFal As ToolStripMenuItem
    Friend WithEvents LokFly As ToolStripMenuItem
    Friend WithEvents LokTru As ToolStripMenuItem
    Friend WithEvents LokFal As ToolStripMenuItem
    Friend WithEvents NvfFly As ToolStripMenuItem
    Friend WithEvents NvfTru As ToolStripMenuItem
    Friend WithEvents NvfFal As ToolStripMenuItem
    Friend WithEvents SetDes As ToolStripMenuItem
    Friend WithEvents SetCol As ToolStripMenuItem
    Friend WithEvents SetLtp As ToolStripMenuItem
    Friend WithEvents SetLwt As ToolStripMenuItem
    Friend WithEvents MnuOne As ToolStripSeparator
    Friend WithEvents InvFly As ToolStripMenuItem
    Friend WithEvents InvOff As ToolStripMenuItem
    Friend WithEvents InvFrz As ToolStripMenuItem
    Friend WithEvents InvLok As ToolStripMenuItem
    Friend WithEvents InvPlt As ToolStripMenuItem
    Friend WithEvents InvNvf As ToolStripMenuItem
    Friend WithEvents MnuTwo As ToolStripSeparator
    Friend WithEvents SelOne As ToolStripSeparator
    Friend WithEvents SelVis As ToolStripMenuItem
    Friend WithEvents SelInv As ToolStripMenuItem
    Friend WithEvents OthFly As ToolStripMenuItem
    Friend WithEvents FrzOff As ToolStripMenuItem
    Friend WithEvents MnuThr As ToolStripSeparator
    Friend WithEvents SelTwo As ToolStripSeparator
    Friend WithEvents SelDwg As ToolStripMenuItem
    ''' <summary>
    ''' A second ContextMenuStrip lets different controls, or different areas handled in code, show
    ''' different item sets. The two menus hold separate Items collections.
    ''' </summary>
    Friend WithEvents ColMnu As ContextMenuStrip
    Friend WithEvents ColSta As ToolStripMenuItem
    Friend WithEvents ColOff As ToolStripMenuItem
    Friend WithEvents ColFrz As ToolStripMenuItem
    Friend WithEvents ColLok As ToolStripMenuItem
    Friend WithEvents ColSwt As ToolStripMenuItem
    Friend WithEvents ColCol As ToolStripMenuItem
    Friend WithEvents ColLtp As ToolStripMenuItem
    Friend WithEvents ColLwt As ToolStripMenuItem
    Friend WithEvents ColPst As ToolStripMenuItem
    Friend WithEvents ColTrn As ToolStripMenuItem
    Friend WithEvents ColNvf As ToolStripMenuItem
    Friend WithEvents ColDes As ToolStripMenuItem
    Friend WithEvents ColPlt As ToolStripMenuItem
    Friend WithEvents ExtVue As ToolStripMenuItem
    Friend WithEvents MrgLay As ToolStripMenuItem
    ''' <summary>
    ''' A Panel clips its children to its bounds. With AutoScroll enabled, it adds scroll bars when
    ''' they extend beyond it.
    ''' </summary>
    Friend WithEvents TrePan As Panel
    Friend WithEvents LayBot As TableLayoutPanel
    Friend WithEvents FltLab As Label
    ''' <summary>
    ''' TextChanged on a TextBox fires on every keystroke and on each programmatic change to Text.
    ''' Handlers tied to it run that many times.
    ''' </summary>
    Friend WithEvents NamFlt As TextBox
    Friend WithEvents TreBot As TableLayoutPanel
    Friend WithEvents TbrPst As ToolStripButton
    Friend WithEvents LayFou As ToolStripSeparator
    Friend WithEvents RgtLbl As Label
    Friend WithEvents CurLay As Label
    Friend WithEvents ColFly As ToolStripMenuItem
    Friend WithEvents ColAci As ToolStripMenuItem
    Friend WithEvents ColRgb As ToolStripMenuItem
    Friend WithEvents NamFly As ToolStripMenuItem
    Friend WithEvents CasFly As ToolStripMenuItem
    Friend WithEvents CasUpp As ToolStripMenuItem
    Friend WithEvents CasLow As ToolStripMenuItem
    Friend WithEvents CasSen As ToolStripMenuItem
    Friend WithEvents CasTit As ToolStripMenuItem
    Friend WithEvents PreSuf As ToolStripMenuItem
    Friend WithEvents SetPst As ToolStripMenuItem
    Friend WithEvents NamRep As ToolStripMenuItem
    ''' <summary>
    ''' Controls that reference an ImageList pick images by index or key. Reordering or removing
    ''' images changes what those indexes show.
    ''' </summary>
    Friend WithEvents ImgLst As ImageList
    Friend WithEvents StaDei As ToolStripMenuItem
    ''' <summary>
    ''' A single ToolTip serves many controls, each registered through SetToolTip with its own text.
    ''' Setting the text to Nothing or empty stops the tip for that control.
    ''' </summary>
    Friend WithEvents TooTip As ToolTip
    ''' <summary>
    ''' A DataGridViewImageColumn expects Image or Icon cell values. A Nothing value shows the
    ''' column's default error image unless the cell style's NullValue supplies another.
    ''' </summary>
    Friend WithEvents LaySta As DataGridViewImageColumn
    ''' <summary>
    ''' A DataGridViewTextBoxColumn edits values as text. On commit, the text is parsed into the
    ''' column's ValueType, and a failed conversion raises the grid's DataError event.
    ''' </summary>
    Friend WithEvents LayNam As DataGridViewTextBoxColumn
    Friend WithEvents LayOff As DataGridViewImageColumn
    Friend WithEvents LayFrz As DataGridViewImageColumn
    Friend WithEvents LayLok As DataGridViewImageColumn
    Friend WithEvents LaySwt As DataGridViewTextBoxColumn
    Friend WithEvents LayCol As DataGridViewTextBoxColumn
    Friend WithEvents LayLtp As DataGridViewTextBoxColumn
    Friend WithEvents LayLwt As DataGridViewTextBoxColumn
    Friend WithEvents LayTrn As DataGridViewTextBoxColumn
    Friend WithEvents LayPst As DataGridViewTextBoxColumn
    Friend WithEvents LayPlt As DataGridViewImageColumn
    Friend WithEvents LayNvf As DataGridViewImageColumn
    Friend WithEvents LayDes As DataGridViewTextBoxColumn
    Friend WithEvents StaRes As ToolStripMenuItem
    Friend WithEvents StaRen As ToolStripMenuItem
    Friend WithEvents StaDes As ToolStripMenuItem
    Friend WithEvents StaTwo As ToolStripSeparator
    Friend WithEvents StaExi As ToolStripMenuItem
    Friend WithEvents StaThr As ToolStripSeparator
    Friend WithEvents LayThr As ToolStripSeparator
    Friend WithEvents TbrRep As ToolStripButton
    ''' <summary>
    ''' A ToolStripButton acts as a toggle only when CheckOnClick is True. In that case each click
    ''' flips Checked before Click is raised.
    ''' </summary>
    Friend WithEvents OrdTog As ToolStripButton
    Friend WithEvents WblLay As ToolStripMenuItem
    Friend WithEvents OrdMtp As ToolStripButton
    Friend WithEvents OrdMup As ToolStripButton
    Friend WithEvents OrdMdn As ToolStripButton
    Friend WithEvents OrdMbt As ToolStripButton
    ''' <summary>
    ''' A ToolStripDropDownButton opens its DropDownItems on every click and has no separate default
    ''' action. Work is triggered only by the items inside it.
    ''' </summary>
    Friend WithEvents StaOpt As ToolStripDropDownButton
    Friend WithEvents StaNew As ToolStripMenuItem
    ''' <summary>
    ''' The numbered name is the designer's default. The separator behaves the same as the others
    ''' regardless of its name.
    ''' </summary>
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents StaDea As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents StaImp As ToolStripMenuItem
    Friend WithEvents StaExa As ToolStripMenuItem
    Friend WithEvents FltDea As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents FltRes As ToolStripMenuItem
    Friend WithEvents FltDei As ToolStripMenuItem
    Friend WithEvents FltOne As ToolStripSeparator
    Friend WithEvents FltRen As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents FltImp As ToolStripMenuItem
    Friend WithEvents FltExp As ToolStripMenuItem
    Friend WithEvents PurLmn As ToolStripMenuItem
    Friend WithEvents OthOne As ToolStripSeparator

#Region " Constant Declarations "
    ''' <summary>
    ''' A Const is substituted at compile time, so every use sees the same text and nothing can
    ''' change it at run time.
    ''' </summary>
    Private Const AppNam As String = "ALVOVEX_LAYTBLMAN"
#End Region

#Region " Local Variable Declarations "
    ''' <summary>
    ''' Boolean fields here start as False and Integer fields start at 0 until code sets them.
    ''' </summary>
    Private IsInit As Boolean
    ''' <summary>
    ''' Integer is a signed 32-bit type, so a value with its highest bit set is negative. Comparing
    ''' it with zero or ordering it would then treat that bit as a sign.
    ''' </summary>
    Private StaMsk As Integer
    ''' <summary>
    ''' These fields keep references to tree nodes. Clearing TreVue.Nodes detaches the nodes but
    ''' leaves the fields pointing at them, with each node's TreeView set to Nothing.
    ''' </summary>
    Private TreTop As TreeNode
    ''' <summary>
    ''' This defaults to Rectangle.Empty. With zero width and height, its Contains returns False for
    ''' every point.
    ''' </summary>
    Private DrgBox As Rectangle
    ''' <summary>
    ''' This starts at 0, which is also a valid first index in any zero-based collection. The
    ''' default alone cannot stand for "no index".
    ''' </summary>
    Private DrgInd As Integer
#End Region
End Class
