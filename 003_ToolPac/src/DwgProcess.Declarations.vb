' Declares the per-instance state of the DwgProcess form, along with its construction and
' disposal. Each collection field is created when an instance is constructed, so the form starts
' with empty lists, an empty sorted dictionary and an empty DataTable.
Imports System.Collections.Generic

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

#Region "Variables Declarations"

    ''' <summary>
    ''' Field initializers run before this body, so every field already holds its default when
    ''' InitializeComponent builds the designer controls.
    ''' </summary>
    Public Sub New()

        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

    End Sub

    Private components As System.ComponentModel.IContainer

    Private DwgFil As String = ""
    Private VarFil As Boolean = False

    Private IsInit As Boolean = True
    Private IsProc As Boolean = False

    Private ExcLst As New List(Of String)
    Private IncLst As New List(Of String)

    Private PrcAct As Boolean = False

    Private LayerRelock As New List(Of String)

    ''' <summary>
    ''' SortedDictionary keeps its string keys ordered by the default comparer, so enumerating it
    ''' yields entries in key order.
    ''' </summary>
    Private BlocksCntDic As New SortedDictionary(Of String, Integer)
    Private BlocksDatLst As New List(Of String)

    Private LayerDwgScn As Boolean = False
    Private LayerNamLst As New List(Of String)

    Private PropSetKey As String = ""
    Private PropSetData As New DataTable

    Private RenameDwgScn As Boolean = False
    Private RenameBlkLst As New List(Of String)
    Private RenameDimLst As New List(Of String)
    Private RenameGrpLst As New List(Of String)
    Private RenameLayLst As New List(Of String)
    Private RenameLtpLst As New List(Of String)
    Private RenameLyoLst As New List(Of String)
    Private RenameTxtLst As New List(Of String)
    Private RenameUcsLst As New List(Of String)
    Private RenameVueLst As New List(Of String)

    Private ReplaceEdit As Boolean = False
    Private ReplaceData As New List(Of RepRec)

    Private TablesDatLst As New List(Of String)

#End Region

    'form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure MyBase.Dispose runs even if disposing the container throws. When
        ' disposing is False, the container is left alone.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
