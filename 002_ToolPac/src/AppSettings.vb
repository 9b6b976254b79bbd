' Declares a Windows Forms form's layout panels, a tool strip separator and two grid columns as
' WithEvents fields, plus four private state fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AppSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds components that are not child controls; it is Nothing until something assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this partial class bind to each panel's events through Handles
    ''' clauses.
    ''' </summary>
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
    ''' <summary>
    ''' Cells in this column take their values from a drop-down list.
    ''' </summary>
    Friend WithEvents _Variable As DataGridViewComboBoxColumn
    Friend WithEvents _Value As DataGridViewTextBoxColumn

    Private AppPth As String
    ''' <summary>
    ''' Both Boolean flags start False and both strings start as Nothing until assigned.
    ''' </summary>
    Private IsInit As Boolean
    Private VarFil As String
    Private VarChg As Boolean
End Class
