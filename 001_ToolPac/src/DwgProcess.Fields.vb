' Declares the private state a Windows Forms window keeps, with starting values, plus a small
' nested type pairing two strings with a flag. The constructor builds the controls first, and
' Dispose releases the component container before the base form.
Option Strict Off
Option Explicit On

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form
    '
    Private DwgFil As String = ""
    Private VarFil As Boolean = False
    '
    Private IsInit As Boolean = True
    Private IsProc As Boolean = False
    '
    Private ExcLst As New List(Of String)
    Private IncLst As New List(Of String)
    '
    Private PrcAct As Boolean = False
    '

    Private LayerDwgScn As Boolean = False
    Private LayerRelock As New List(Of String)
    '
    Private BlocksCntDic As New SortedDictionary(Of String, Integer)
    Private BlocksDatLst As New List(Of String)
    '
    Private LayerNamLst As New List(Of String)
    '
    Private PropSetKey As String = ""
    Private PropSetData As New DataTable

    '
    Private RenameDwgScn As Boolean = False
    '
    Private RenameBlkLst As New List(Of String)
    Private RenameDimLst As New List(Of String)
    Private RenameGrpLst As New List(Of String)
    Private RenameLayLst As New List(Of String)
    Private RenameLtpLst As New List(Of String)
    Private RenameLyoLst As New List(Of String)
    Private RenameTxtLst As New List(Of String)
    Private RenameUcsLst As New List(Of String)
    Private RenameVueLst As New List(Of String)
    '
    Private ReplaceEdit As Boolean = False
    Private ReplaceData As New List(Of RepRec)
    '
    Private TablesDatLst As New List(Of String)
    '
    Class RepRule
        Public SrcLStr As String = ""
        Public TgtLStr As String = ""
        ''' <summary>
        ''' Defaults to True, so a new instance is enabled unless it is cleared.
        ''' </summary>
        Public ReplaceAct As Boolean = True
    End Class

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally ensures the base form is disposed even if disposing the components throws.
        Try
            ' Components are released only on an explicit Dispose, not when disposing is False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
End Class
