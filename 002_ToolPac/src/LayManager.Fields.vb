Imports Teigha.Core
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsSystem
Imports Teigha.BoundaryRepresentation
Imports Teigha.Geometry
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Collections.Generic

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    'Richiesta da Progettazione Windows Form

    Private SrtCol As String = ""

    Private IsInit As Boolean = True
    Private FltLst As New List(Of String) From {"FltGrp", "FltPrp"}
    Private WidLst As New List(Of String) From {"LaySwt", "LayDes"}
    ''' <summary>
    ''' Names of the six image columns declared below. The two text columns, LaySwt and LayDes, are
    ''' listed separately in WidLst.
    ''' </summary>
    Private PicLst As New List(Of String) From {"LaySta", "LayOff", "LayFrz", "LayLok", "LayPlt", "LayNvf"}
    Private StaScn As Boolean = False
    Private BlkBlt As Boolean = False
    Private PanIni As Boolean = False
    Private PstEna As Boolean = False 'indica quando è possibile cancellare degli stati o cambiarli nome
    Private IsBusy As Boolean = False
    Private StaMsk As Integer = &H5FF

    Private ObjKey As String = "LayTblMgr"
    Private FltExt As New List(Of String)

    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base Form disposal always runs, even if disposing the
        ' designer components throws.
        Try
            ' Components are released only on an explicit Dispose; when disposing is False, other
            ' managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
