' Declares a Windows Forms form that works on a Teigha drawing database. It holds a data grid
' built from image and text columns, toolbar buttons, drop-down and context-menu items, a tooltip
' and an image list, plus private state that its code shares. That state is one database with its
' transaction and layer state manager, three tree node references, and a rectangle with an index
' for drag and drop. Every control field is declared WithEvents, so any method in the class can
' bind to its events with a Handles clause.
Imports Teigha.DatabaseServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' When a WithEvents field is reassigned, its Handles bindings move to the new instance and are
    ''' removed from the old one.
    ''' </summary>
    Friend WithEvents SetPst As ToolStripMenuItem
    Friend WithEvents NamRep As ToolStripMenuItem
    Friend WithEvents ImgLst As ImageList
    Friend WithEvents TreVal As Label
    ''' <summary>
    ''' A ContextMenuStrip appears on right-click only after it is assigned to a control's
    ''' ContextMenuStrip property or opened from code.
    ''' </summary>
    Friend WithEvents StaItm As ContextMenuStrip
    Friend WithEvents StaDei As ToolStripMenuItem
    Friend WithEvents TooTip As ToolTip
    ''' <summary>
    ''' Image columns show a picture in each cell, while text columns hold strings that can be
    ''' edited unless the column is read-only.
    ''' </summary>
    Friend WithEvents LaySta As DataGridViewImageColumn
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
    Friend WithEvents OrdTog As ToolStripButton
    Friend WithEvents WblLay As ToolStripMenuItem
    Friend WithEvents OrdMtp As ToolStripButton
    Friend WithEvents OrdMup As ToolStripButton
    Friend WithEvents OrdMdn As ToolStripButton
    Friend WithEvents OrdMbt As ToolStripButton
    Friend WithEvents ResOff As ToolStripButton
    Friend WithEvents StaOpt As ToolStripDropDownButton
    Friend WithEvents AndOff As ToolStripMenuItem
    Friend WithEvents AndFrz As ToolStripMenuItem
    Friend WithEvents AndCol As ToolStripMenuItem
    Friend WithEvents AndLtp As ToolStripMenuItem
    Friend WithEvents AndLwt As ToolStripMenuItem
    Friend WithEvents AndLok As ToolStripMenuItem
    Friend WithEvents AndPlt As ToolStripMenuItem
    Friend WithEvents AndPst As ToolStripMenuItem
    Friend WithEvents AndTrn As ToolStripMenuItem
    Friend WithEvents AndNvf As ToolStripMenuItem
    Friend WithEvents StaCol As ContextMenuStrip
    Friend WithEvents StaNew As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents StaDea As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents StaImp As ToolStripMenuItem
    Friend WithEvents StaExa As ToolStripMenuItem
    Friend WithEvents FltCol As ContextMenuStrip
    Friend WithEvents FltDea As ToolStripMenuItem
    Friend WithEvents StaClk As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents FltClk As ToolStripButton
    Friend WithEvents FltItm As ContextMenuStrip
    Friend WithEvents FltRes As ToolStripMenuItem
    Friend WithEvents FltDei As ToolStripMenuItem
    Friend WithEvents FltOne As ToolStripSeparator
    Friend WithEvents FltRen As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents FltImp As ToolStripMenuItem
    Friend WithEvents FltExp As ToolStripMenuItem
    Friend WithEvents PurLmn As ToolStripMenuItem
    Friend WithEvents OthOne As System.Windows.Forms.ToolStripSeparator

    ''' <summary>
    ''' A class-level Const with no access modifier is Private, so this value is visible only inside
    ''' this class.
    ''' </summary>
    Const AppNam As String = "DSTP_LAYTBLMAN"

#Region " Global variables "

    Private DatBas As Database      'Reference in a temp. database
    ''' <summary>
    ''' A Teigha Transaction is disposable, and objects opened through it stay valid only until it
    ''' is committed or disposed.
    ''' </summary>
    Private TrnAct As Transaction   'Transaction opened for the data base
    ''' <summary>
    ''' Teigha's LayerStateManager saves and restores named sets of layer settings within a
    ''' database.
    ''' </summary>
    Private StaMgr As LayerStateManager

    'Tree view top nodes
    Private TreTop As TreeNode      'Tree view
    Private StaTop As TreeNode      'State display
    Private FltTop As TreeNode      'Filter Display

    'Drawing mode tool components
    Private DrgBox As Rectangle     'Drag and drop rectangle
    Private DrgInd As Integer       'location of drop index 

#End Region

End Class
