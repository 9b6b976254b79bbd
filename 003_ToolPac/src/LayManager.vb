' Partial form class that declares the controls of a layer-management window and the private state
' its other parts share. The controls include a tree view, a data grid's image and text columns,
' toolbar buttons, context menus and menu items, all declared WithEvents so that Handles clauses
' can bind to them. The shared state includes an AutoCAD Database, an open Transaction, a
' LayerStateManager, column-name lists, busy and init flags, tree root nodes and drag bookkeeping.
' The constructor builds the controls through InitializeComponent, and Dispose releases the
' designer's component container before the base form cleans up.
Option Explicit On
Imports System.ComponentModel
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Colors = Autodesk.AutoCAD.Colors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The Col menu items share their three-letter suffix with a Lay grid column further down, e.g.
    ''' ColFrz and LayFrz, but LaySta, LayNam and LayOff have no Col counterpart.
    ''' </summary>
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
    Friend WithEvents SetPst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NamRep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents TreVal As System.Windows.Forms.Label
    ''' <summary>
    ''' The four ContextMenuStrip fields StaItm, StaCol, FltCol and FltItm are separate menus, so
    ''' each item below belongs to whichever strip the designer code adds it to.
    ''' </summary>
    Friend WithEvents StaItm As Windows.Forms.ContextMenuStrip
    Friend WithEvents StaDei As Windows.Forms.ToolStripMenuItem
    Friend WithEvents TooTip As Windows.Forms.ToolTip
    ''' <summary>
    ''' The grid has six image columns (LaySta, LayOff, LayFrz, LayLok, LayPlt, LayNvf) and eight
    ''' text-box columns; PicLst and WidLst below refer to these columns by name.
    ''' </summary>
    Friend WithEvents LaySta As Windows.Forms.DataGridViewImageColumn
    Friend WithEvents LayNam As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayOff As Windows.Forms.DataGridViewImageColumn
    Friend WithEvents LayFrz As Windows.Forms.DataGridViewImageColumn
    Friend WithEvents LayLok As Windows.Forms.DataGridViewImageColumn
    Friend WithEvents LaySwt As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayCol As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayLtp As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayLwt As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayTrn As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayPst As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayPlt As Windows.Forms.DataGridViewImageColumn
    Friend WithEvents LayNvf As Windows.Forms.DataGridViewImageColumn
    Friend WithEvents LayDes As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StaRes As Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaRen As Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaDes As Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaTwo As Windows.Forms.ToolStripSeparator
    Friend WithEvents StaExi As Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaThr As Windows.Forms.ToolStripSeparator
    Friend WithEvents LayThr As Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrRep As Windows.Forms.ToolStripButton
    Friend WithEvents OrdTog As Windows.Forms.ToolStripButton
    Friend WithEvents WblLay As Windows.Forms.ToolStripMenuItem
    Friend WithEvents OrdMtp As Windows.Forms.ToolStripButton
    Friend WithEvents OrdMup As Windows.Forms.ToolStripButton
    Friend WithEvents OrdMdn As Windows.Forms.ToolStripButton
    Friend WithEvents OrdMbt As Windows.Forms.ToolStripButton
    Friend WithEvents ResOff As Windows.Forms.ToolStripButton
    Friend WithEvents StaOpt As Windows.Forms.ToolStripDropDownButton
    ''' <summary>
    ''' Ten And items mirror Lay column suffixes, covering every suffix except Sta, Nam, Swt and
    ''' Des.
    ''' </summary>
    Friend WithEvents AndOff As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndFrz As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndCol As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndLtp As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndLwt As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndLok As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndPlt As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndPst As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndTrn As Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndNvf As Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaCol As Windows.Forms.ContextMenuStrip
    Friend WithEvents StaNew As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As Windows.Forms.ToolStripSeparator
    Friend WithEvents StaDea As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As Windows.Forms.ToolStripSeparator
    Friend WithEvents StaImp As Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaExa As Windows.Forms.ToolStripMenuItem
    Friend WithEvents FltCol As Windows.Forms.ContextMenuStrip
    Friend WithEvents FltDea As Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaClk As Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As Windows.Forms.ToolStripSeparator
    Friend WithEvents FltClk As Windows.Forms.ToolStripButton
    Friend WithEvents FltItm As Windows.Forms.ContextMenuStrip
    Friend WithEvents FltRes As Windows.Forms.ToolStripMenuItem
    Friend WithEvents FltDei As Windows.Forms.ToolStripMenuItem
    Friend WithEvents FltOne As Windows.Forms.ToolStripSeparator
    Friend WithEvents FltRen As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As Windows.Forms.ToolStripSeparator
    Friend WithEvents FltImp As Windows.Forms.ToolStripMenuItem
    Friend WithEvents FltExp As Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurLmn As Windows.Forms.ToolStripMenuItem
    Friend WithEvents OthOne As Windows.Forms.ToolStripSeparator

    ''' <summary>
    ''' Starts empty, so no column is recorded until code assigns one.
    ''' </summary>
    Private SrtCol As String = ""
    ''' <summary>
    ''' The only flag that starts True; every other Boolean field below starts False.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' DatBas, TrnAct and StaMgr all start as Nothing, so any member that reads them must run after
    ''' they are assigned or check for Nothing.
    ''' </summary>
    Private DatBas As Database = Nothing
    Private TrnAct As Transaction = Nothing
    Private StaMgr As LayerStateManager = Nothing
    ''' <summary>
    ''' Two fixed strings that match none of the control field names declared here.
    ''' </summary>
    Private FltLst As New List(Of String)({"FltGrp", "FltPrp"})
    ''' <summary>
    ''' Holds the names of the two text-box columns LaySwt and LayDes, so a lookup by Column.Name,
    ''' for example "LayDes", finds a match here.
    ''' </summary>
    Private WidLst As New List(Of String)({"LaySwt", "LayDes"})
    ''' <summary>
    ''' Lists exactly the six image columns declared above, so testing a column's Name against this
    ''' list separates picture cells from text cells.
    ''' </summary>
    Private PicLst As New List(Of String)({"LaySta", "LayOff", "LayFrz", "LayLok", "LayPlt", "LayNvf"})
    Private StaScn As Boolean = False
    Private BlkBlt As Boolean = False
    Private PanIni As Boolean = False
    Private PstEna As Boolean = False
    Private IsBusy As Boolean = False
    ''' <summary>
    ''' An integer field initialised to 1535 rather than to zero.
    ''' </summary>
    Private StaMsk As Integer = 1535
    ''' <summary>
    ''' TreTop, StaTop and FltTop start as Nothing and hold no node until code assigns one.
    ''' </summary>
    Private TreTop As TreeNode = Nothing
    Private StaTop As TreeNode = Nothing
    Private FltTop As TreeNode = Nothing
    ''' <summary>
    ''' A fixed string key, constant unless reassigned.
    ''' </summary>
    Private ObjKey As String = "LayTblMgr"
    ''' <summary>
    ''' As a structure, DrgBox starts as an empty Rectangle and DrgInd starts at 0 without explicit
    ''' initializers.
    ''' </summary>
    Private DrgBox As Rectangle
    Private DrgInd As Integer
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so adding to it or enumerating it is valid from
    ''' construction on.
    ''' </summary>
    Private FltExt As New List(Of String)

    ''' <summary>
    ''' In VB the field initializers above run before the code that follows the base constructor
    ''' call, so the lists and flags already hold their initial values when InitializeComponent
    ''' creates and wires the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose even if disposing the component container
        ' throws.
        Try
            ' The check for Nothing covers forms whose designer code never created the container,
            ' and the disposing test limits this cleanup to explicit disposal rather than
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs on both paths, so the form's window handle and child controls are released
            ' however the block above ends.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
