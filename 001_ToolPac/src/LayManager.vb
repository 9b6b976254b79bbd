' Declares the state and designer plumbing of a Windows Forms window that works against a Teigha
' drawing Database. Fields for the database, a Transaction, a LayerStateManager, three TreeNode
' roots, lists of name strings and several Boolean flags are shared by the class's methods. The
' constructor only calls InitializeComponent, so the WithEvents controls exist before any handler
' can run. Dispose releases the designer's components container and then always hands off to the
' base Form.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports BrxApp = Bricscad.ApplicationServices.Application
Imports ODBC = System.Data.Odbc
Imports OLE = System.Data.OleDb
Imports Teigha.Runtime
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO.Compression
Imports Microsoft.VisualBasic.FileIO
Imports Teigha.Colors
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

#Region " Class fields "
    Private Const AppNam As String = "DSTP_LAYTBLMAN"
    Private SrtCol As String = ""
    Private IsInit As Boolean = True
    ''' <summary>
    ''' DatBas, TrnAct and StaMgr start as Nothing, so any method that reads them must handle
    ''' Nothing until they have been assigned.
    ''' </summary>
    Private DatBas As Database = Nothing
    Private TrnAct As Transaction = Nothing
    Private StaMgr As LayerStateManager = Nothing
    ''' <summary>
    ''' These lists are created per instance when the form is constructed, so changing one form's
    ''' lists never affects another form.
    ''' </summary>
    Private FltLst As New List(Of String)({"FltGrp", "FltPrp"})
    Private WidLst As New List(Of String)({"LaySwt", "LayDes"})
    Private PicLst As New List(Of String)({"LaySta", "LayOff", "LayFrz", "LayLok", "LayPlt", "LayNvf"})
    Private StaScn As Boolean = False
    Private BlkBlt As Boolean = False
    Private PanIni As Boolean = False
    Private PstEna As Boolean = False
    Private IsBusy As Boolean = False
    Private StaMsk As Integer = 1535
    ''' <summary>
    ''' All three TreeNode roots start as Nothing and hold no node until they are assigned.
    ''' </summary>
    Private TreTop As TreeNode = Nothing
    Private StaTop As TreeNode = Nothing
    Private FltTop As TreeNode = Nothing
    Private ObjKey As String = "LayTblMgr"
    ''' <summary>
    ''' DrgBox starts as an empty Rectangle and DrgInd as 0 until they are set.
    ''' </summary>
    Private DrgBox As Drawing.Rectangle
    Private DrgInd As Integer
    ''' <summary>
    ''' FltExt starts empty, unlike the three lists above, which are seeded with names.
    ''' </summary>
    Private FltExt As New List(Of String)
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components container
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization, so the managed components
            ' container is left alone.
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
    ''' Because these fields are WithEvents, any Handles clause on them is hooked up when a control
    ''' is assigned and moved over when the field is reassigned.
    ''' </summary>
    Friend WithEvents AndLtp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndLwt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndLok As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndPlt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndPst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndTrn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndNvf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StaNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StaDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StaImp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaExa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FltCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FltDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StaClk As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FltClk As System.Windows.Forms.ToolStripButton
    Friend WithEvents FltItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FltRes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FltDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FltOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FltRen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FltImp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FltExp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurLmn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OthOne As System.Windows.Forms.ToolStripSeparator

End Class
