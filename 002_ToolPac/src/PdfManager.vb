' Designer half of a Windows Forms window: it declares the form's controls as event-bound fields,
' releases the component container on disposal, and holds the private state that the form's other
' partial code reads and writes. The constructor must run InitializeComponent before any of these
' control fields are used. The state fields get their starting values before the rest of the
' constructor body runs.
Imports System.Speech.Synthesis

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's Dispose still runs, and releases the window
        ' handle and child controls, even if disposing the component container throws.
        Try
            ' Managed components are disposed only on an explicit Dispose call (disposing True),
            ' not from the finalizer path. The Nothing check covers forms whose designer code
            ' never created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets Handles clauses elsewhere in the partial class attach
    ''' to their events. Assigning a new control to one of these fields moves those handlers to the
    ''' new instance. Friend access makes the controls reachable from anywhere in the assembly.
    ''' </summary>
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents PdfBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TooOpn As System.Windows.Forms.ToolStripButton
    Friend WithEvents PdfTre As System.Windows.Forms.TreeView
    Friend WithEvents PdfTip As System.Windows.Forms.ToolTip
    Friend WithEvents TooSrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents PdfMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PagMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExpFly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PdfPagClrAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PdfPagSelAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DesStd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DesAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FmtFly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgGif As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgJpg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgPng As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgTif As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgBmp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtFly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PdfExtImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PdfExtPag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PdfExtTxt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResFly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Res010 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Res025 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Res050 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Res075 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Res100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Res200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Res400 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PdfSta As System.Windows.Forms.StatusStrip
    Friend WithEvents ProBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ProLab As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PdfExpDwg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PdfExpImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopPagClrAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TopPagSelAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopExpFlyout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopExpDwg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopExpImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopExtFlyout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopExtImg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopExtPag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetTwo As System.Windows.Forms.GroupBox
    Friend WithEvents SetOne As System.Windows.Forms.GroupBox
    Friend WithEvents SetThr As System.Windows.Forms.GroupBox
    Friend WithEvents ImgExt As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SetFou As System.Windows.Forms.GroupBox
    Friend WithEvents PagSta As System.Windows.Forms.Label
    Friend WithEvents PagLbl As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SepFiv As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PagLab As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents WebLod As System.Windows.Forms.Button

    ''' <summary>
    ''' InitializeComponent creates the controls and assigns them to the fields above. Any code that
    ''' touches those controls must come after this call.
    ''' </summary>
    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' VB runs field initializers before the constructor body, so IsInit is already True while
    ''' InitializeComponent creates controls and raises their events.
    ''' </summary>
    Private IsInit As Boolean = True
    Private TopNod As TreeNode
    ''' <summary>
    ''' These two strings have no initializer and start as Nothing. SrcWrd and PdfFil, by contrast,
    ''' start as empty strings. Comparisons on LstFil and LstPag must allow for Nothing.
    ''' </summary>
    Private LstFil, LstPag As String
    ''' <summary>
    ''' Value-type defaults apply here: LstBtn starts at 0 and LstPnt starts at Point.Empty, that is
    ''' (0, 0).
    ''' </summary>
    Private LstBtn As Integer
    Private LstPnt As Point
    Private ImgFmt As String
    ''' <summary>
    ''' ImgRes starts at 0 and ImgFmt starts as Nothing until other code assigns them.
    ''' </summary>
    Private ImgRes As Single
    Private SrcWrd As String = ""
    Private ObjKey As String = "ImpPdfFil"
    Private PrcSpc As PdfReader.ProcSpecs
    Private PdfFil As String = ""
    ''' <summary>
    ''' Only the dictionary variable is declared here, and no instance is created. It stays Nothing
    ''' until assigned, so an Add or a lookup before that throws NullReferenceException.
    ''' </summary>
    Private SysDic As Dictionary(Of String, String)

End Class
