' Holds the designer-side half of a Windows Forms dialog: its disposal logic, the grid and column
' controls the rest of the class can use, two per-instance fields, and the constructor. The
' constructor runs the base Form constructor and then InitializeComponent, so the WithEvents
' control fields are expected to be populated by that call before any handler uses them. Dispose
' frees the components container only on an explicit dispose and then hands off to the base class.
Imports BricsCAD.ApplicationServices
Imports BricsCAD.EditorInput
Imports BricsCAD.Geometry
Imports BricsCAD.Runtime
Imports BricsCAD.Windows
Imports ToolPac.BricsCAD

'
'Main Dialog to view and edit Bricscad document (DWG)
'
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DwgEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures MyBase.Dispose still runs if disposing the container throws, so the
        ' form's own resources are still released.
        Try
            ' When disposing is False, the call comes from finalization and managed objects must
            ' not be touched, so the container is skipped; a Nothing container is skipped too.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the columns WithEvents lets the class attach event handlers to them through
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpTit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpSub As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpAut As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpCom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpLsb As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpRev As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpHyp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrpCus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Insertion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Rotation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _XScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _YScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _ZScale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Attributes As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Color As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _Layer As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' MtxGrd is the only DataGridView declared here; the Mtx-prefixed text columns listed after it
    ''' share its prefix.
    ''' </summary>
    Friend WithEvents MtxGrd As System.Windows.Forms.DataGridView
    Friend WithEvents MtxTrk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxCon As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxPos As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxHgt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxRot As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MtxWid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Each dialog instance gets its own empty list, which is not shared between open forms.
    ''' </summary>
    Dim DwgCol As New List(Of String)
    Dim ObjKey As String = "DwgEdtMul"
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' In Visual Basic, field initializers run right after MyBase.New, so DwgCol and ObjKey are
    ''' already set when InitializeComponent executes.
    ''' </summary>
    Public Sub New()
        ' An explicit base constructor call must be the first statement of a constructor.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

End Class
