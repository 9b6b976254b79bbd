Imports System.Resources

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.Runtime.IFilerStream

Imports Bricscad.ApplicationServices

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Dim DwgFil As String = ""
    Dim VarFil As Boolean = False

    Dim IsInit As Boolean = True
    Dim IsProc As Boolean = False

    ''' <summary>
    ''' These lists start empty rather than Nothing, so entries can be added and counted without
    ''' null checks.
    ''' </summary>
    Dim ExcLst As List(Of String) = New List(Of String)         'Filtros para exclusão de arquivos (lista Excel)
    Dim IncLst As List(Of String) = New List(Of String)         'Filtros para inclusão de arquivos (lista Incel)

    Dim PrcAct As Boolean = False                               'Somente para processamento automático

#Disable Warning IDE0052 ' Remover membros particulares não lidos

    Dim LayerRelock As List(Of String) = New List(Of String)    'Lista de layers a Lock no processamente

    'Tabela de blocos/xrefs e quantidades
    Dim BlocksCntDic As SortedDictionary(Of String, Integer) = New SortedDictionary(Of String, Integer)

    'Tabela de blocos/xrefs e quantidades
    Dim BlocksDatLst As List(Of String) = New List(Of String)

    'Listagem de Layers usados
    Dim LayerDwgScn As Boolean = False
    Dim LayerNamLst As List(Of String) = New List(Of String)

    'Propriedades de Layout definidas
    Dim PropSetKey As String = ""
    Dim PropSetData As New DataTable

    'Tabela de Renamear elementos
    Dim RenameDwgScn As Boolean = False
    Dim RenameBlkLst As List(Of String) = New List(Of String)
    Dim RenameDimLst As List(Of String) = New List(Of String)
    Dim RenameGrpLst As List(Of String) = New List(Of String)
    Dim RenameLayLst As List(Of String) = New List(Of String)
    Dim RenameLtpLst As List(Of String) = New List(Of String)
    Dim RenameLyoLst As List(Of String) = New List(Of String)
    Dim RenameTxtLst As List(Of String) = New List(Of String)
    Dim RenameUcsLst As List(Of String) = New List(Of String)
    Dim RenameVueLst As List(Of String) = New List(Of String)

#Enable Warning IDE0052 ' Remover membros particulares não lidos
    Dim ReplaceEdit As Boolean = False
    Dim ReplaceData As List(Of RepRec) = New List(Of RepRec)

    'Tabela de blocos/xrefs e quantidades
    Dim TablesDatLst As List(Of String) = New List(Of String)

    ''' <summary>
    ''' InitializeComponent must run here first so the designer controls exist before any other code
    ''' of the form uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Formulário overrides descartam a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            ' components stays Nothing until the designer adds a component, so it is checked
            ' first; when disposing is False only the base cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form still releases its handle and controls even when
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try

    End Sub

End Class
