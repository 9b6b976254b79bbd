' Declares the designer half of a settings form: the controls it owns, how its component container
' is disposed, and a constructor that builds the controls. Each control field is declared
' WithEvents, so handlers can attach to it through Handles clauses. The fields stay Nothing until
' InitializeComponent runs.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Form disposal run even if disposing the component
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose, where disposing is True, not
            ' during finalization, and only if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CmdBar As System.Windows.Forms.ToolStrip
    Friend WithEvents CmdAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents CmdDel As System.Windows.Forms.ToolStripButton
    Friend WithEvents CmdGrd As System.Windows.Forms.DataGridView
    Friend WithEvents CmdClr As System.Windows.Forms.ToolStripButton
    Friend WithEvents PatNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayNam As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HtmBrd As System.Windows.Forms.CheckBox
    Friend WithEvents PagHover As TabPage
    Friend WithEvents HovLyo As TableLayoutPanel
    Friend WithEvents FldFrm As GroupBox
    Friend WithEvents FldLyo As TableLayoutPanel
    Friend WithEvents HovEdt As TextBox
    Friend WithEvents HovPst As Button
    Friend WithEvents HovFld As ListBox
    Friend WithEvents OptFrm As GroupBox
    Friend WithEvents OptLyo As TableLayoutPanel
    Friend WithEvents HovNes As RadioButton
    Friend WithEvents Label3 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents HovSep As TextBox
    Friend WithEvents HovPri As RadioButton
    Friend WithEvents ObjFrm As GroupBox
    Friend WithEvents HovLst As ListBox
    Friend WithEvents HovIni As CheckBox
    Friend WithEvents ContextMenuStrip5 As ContextMenuStrip
    Friend WithEvents ContextMenuStrip6 As ContextMenuStrip
    Friend WithEvents ContextMenuStrip7 As ContextMenuStrip
    Friend WithEvents ContextMenuStrip8 As ContextMenuStrip
    Friend WithEvents DocLyo As TableLayoutPanel
    Friend WithEvents ReaLyo As TableLayoutPanel
    Friend WithEvents SnkLyo As TableLayoutPanel
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents SwtLyo As TableLayoutPanel
    Friend WithEvents CntLyo As TableLayoutPanel
    Friend WithEvents DatLyo As TableLayoutPanel
    Friend WithEvents OthLyo As TableLayoutPanel
    Friend WithEvents VarLyo As TableLayoutPanel
    Friend WithEvents LayLyo As TableLayoutPanel
    Friend WithEvents CmdLyo As TableLayoutPanel
    Friend WithEvents CmdOne As ToolStripSeparator
    Friend WithEvents IsoLyo As TableLayoutPanel
    Friend WithEvents LitLyo As TableLayoutPanel
    Friend WithEvents DrwLyo As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents GenPan As TableLayoutPanel
    Friend WithEvents StaLyo As TableLayoutPanel
    Friend WithEvents IntLyo As TableLayoutPanel
    Friend WithEvents _Variable As DataGridViewComboBoxColumn
    Friend WithEvents _Value As DataGridViewTextBoxColumn

    ''' <summary>
    ''' AppPth and VarFil start as empty strings rather than Nothing, so string operations on them
    ''' do not fail before they are assigned.
    ''' </summary>
    Dim AppPth As String = ""
    ''' <summary>
    ''' Field initializers run before the constructor body, so IsInit is already True while
    ''' InitializeComponent creates and configures the controls.
    ''' </summary>
    Dim IsInit As Boolean = True
    Dim VarFil As String = ""
    ''' <summary>
    ''' VarChg has no initializer, so it starts False.
    ''' </summary>
    Dim VarChg As Boolean

    ''' <summary>
    ''' Any code added here that touches a control must come after InitializeComponent, since the
    ''' control fields are Nothing until it returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
