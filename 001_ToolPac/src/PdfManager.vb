' Declares a Windows Forms window for working with PDF files. It holds toolbar buttons, layout
' panels, group boxes, labels and load buttons, plus private fields for its working state. The
' constructor builds the controls, and Dispose releases the component container before the base
' form cleans up. Strict and explicit options with inference off mean every variable needs a
' declared type and narrowing conversions must be written out.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Windows.Forms
Imports System.Windows

Imports GbxPrm = System.Collections.Generic.KeyValuePair(Of String, System.Collections.Generic.List(Of Double))
Imports StrPrm = System.Collections.Generic.KeyValuePair(Of Integer, String)

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PdfManager
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers for these controls be attached with Handles clauses, and rewires
    ''' them when a field is reassigned.
    ''' </summary>
    Friend WithEvents SepTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ZomInn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ZomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ZomWin As System.Windows.Forms.ToolStripButton
    Friend WithEvents RgtLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SepFou As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShoHlp As System.Windows.Forms.ToolStripButton
    Friend WithEvents LftLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PagPan As System.Windows.Forms.Panel
    Friend WithEvents Process As System.Windows.Forms.Button
    Friend WithEvents FilLod As System.Windows.Forms.Button
    Friend WithEvents TabSet As System.Windows.Forms.TabPage
    Friend WithEvents SetLyo As System.Windows.Forms.TableLayoutPanel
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

    Private IsInit As Boolean = True
    Private TopNod As TreeNode
    Private LstFil As String
    Private LstBtn As Integer
    Private LstPnt As Drawing.Point
    Private LstPag As String
    Private ImgFmt As String
    Private ImgRes As Single
    ''' <summary>
    ''' These strings start as empty rather than Nothing, so comparisons and concatenation work
    ''' before the first real assignment.
    ''' </summary>
    Private SrcWrd As String = ""
    Private ObjKey As String = "ImpPdfFil"
    Private PrcSpc As PdfReader.ProcSpecs
    Private PdfFil As String = ""
    Private SysDic As Dictionary(Of String, String)

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because every WithEvents
    ''' field stays Nothing until it is assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' The container is released only on explicit disposal, and only if it was ever
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
