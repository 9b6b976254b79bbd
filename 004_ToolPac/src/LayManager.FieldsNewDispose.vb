' Declares fields that the other parts of the partial LayManager form share, namely string lists
' and Boolean flags, along with the constructor that builds the designer controls and the Dispose
' override that frees them.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.LayerManager

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

    ' Column sorting
    Dim SrtCol As String = ""
    ' Initialization
    Dim IsInit = True
    ' Transactions
    ' Data list
    Dim FltLst As New List(Of String) From {"FltGrp", "FltPrp"}
    Dim WidLst As New List(Of String) From {"LaySwt", "LayDes"}
    Dim PicLst As New List(Of String) From {"LaySta", "LayOff", "LayFrz", "LayLok", "LayPlt", "LayNvf"}
    ' Scan  layers
    Dim StaScn As Boolean = False
    ' Block call
    Dim BlkBlt As Boolean = False
    ' Process running
    Dim PanIni As Boolean = False
    Dim PstEna As Boolean = False
    Dim IsBusy As Boolean = False
    ' Object Properties overrule ByLayer
    Dim StaMsk = 1535
    ' Tree
    Dim ObjKey As String = "LayTblMgr" ' Attach data to selected command
    Dim FltExt As New List(Of String) ' Value searched

    ''' <summary>
    ''' InitializeComponent creates the form's controls, so it must run before any code touches
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally lets the base Form release its resources even if disposing the container
        ' throws.
        Try
            ' Components are freed only on an explicit Dispose call, not from the finalizer, and
            ' only when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
