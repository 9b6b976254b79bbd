' Declares the designer half of the ObjManager form: its menu controls, the drawing database and
' transaction its other methods share, one tree root node per kind of drawing object, and the name
' lists those methods read. Each property-name list starts with "Name", followed by the names of
' properties of the matching Teigha record type, such as the layer's IsFrozen or the dimension
' style's Dimasz. The reserved-name lists and the units table are fixed at construction. Dispose
' releases the designer's components before the base form is disposed.
Imports Teigha.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ObjManager
    Inherits Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the form's other methods bind to these menu items,
    ''' separators and the combo box.
    ''' </summary>
    Friend WithEvents ImgRea As ToolStripMenuItem
    Friend WithEvents IcoOne As ToolStripSeparator
    Friend WithEvents ImgUna As ToolStripMenuItem
    Friend WithEvents ImgOne As ToolStripSeparator
    Friend WithEvents ImgRei As ToolStripMenuItem
    Friend WithEvents ImgUni As ToolStripMenuItem
    Friend WithEvents PurLvl As ToolStripComboBox

    ''' <summary>
    ''' Both stay Nothing until some other method of the form assigns them, so code that reads them
    ''' must run after that assignment.
    ''' </summary>
    Private DatBas As Database = Nothing
    Private TrnAct As Transaction = Nothing

    Private AppTop As TreeNode = Nothing
    Private BlkTop As TreeNode = Nothing
    Private DicTop As TreeNode = Nothing
    Private DimTop As TreeNode = Nothing
    Private GrpTop As TreeNode = Nothing
    Private ImgTop As TreeNode = Nothing
    Private LayTop As TreeNode = Nothing
    Private LtpTop As TreeNode = Nothing
    Private LyoTop As TreeNode = Nothing
    Private MatTop As TreeNode = Nothing
    Private StyTop As TreeNode = Nothing
    Private TblTop As TreeNode = Nothing
    Private UcsTop As TreeNode = Nothing
    Private VueTop As TreeNode = Nothing
    Private XrfTop As TreeNode = Nothing
    Private AllTop As New List(Of TreeNode)({AppTop, BlkTop, DimTop, GrpTop, ImgTop, LayTop, LyoTop, LtpTop, MatTop, StyTop, TblTop, UcsTop, VueTop, XrfTop, DicTop})
    ''' <summary>
    ''' Starts True, so the form begins in its initial-load state until other code clears it.
    ''' </summary>
    Private IsInit As Boolean = True
    Private DisCol As Color = Color.FromArgb(255, 196, 196, 196)
    Private CurVal As New List(Of String)({"DimItm", "LtpItm", "LyoItm", "StyItm", "UcsItm", "VueItm"})
    Private DicInv As New List(Of String)({"ACAD", "AcDb", "ACDB"})
    ''' <summary>
    ''' ByBlock, ByLayer and Continuous are the linetypes every drawing database carries.
    ''' </summary>
    Private LtpInv As New List(Of String)({"ByBlock", "ByLayer", "Continuous"})
    ''' <summary>
    ''' ByBlock, ByLayer and Global are the materials every drawing database carries.
    ''' </summary>
    Private MatInv As New List(Of String)({"ByBlock", "ByLayer", "Global"})
    Private NewUcs As String = ""
    Private NewVue As String = ""
    Private ObjKey As String = "ObjMgrDia"

    Private AppLst As New List(Of String)({"Name"})
    ''' <summary>
    ''' Entries after Name match BlockTableRecord properties, and they are read in this order.
    ''' </summary>
    Private BlkLst As New List(Of String)({
        "Name", "BlockScaling", "Comments", "Explodable", "HasAttributeDefinitions", "HasPreviewIcon",
        "IsAnonymous", "IsDynamicBlock", "Origin", "Units"})
    Private DicLst As New List(Of String)({"Name", "Count"})
    Private DimLst As New List(Of String)({"Name",
        "Dimadec", "Dimalt", "Dimaltd", "Dimaltf", "Dimaltrnd", "Dimalttd", "Dimalttz", "Dimaltu", "Dimaltz", "Dimapost",
        "Dimarcsym", "Dimasz", "Dimatfit", "Dimaunit", "Dimazin", "Dimblk", "Dimblk1", "Dimblk2", "Dimcen", "Dimclrd",
        "Dimclre", "Dimclrt", "Dimdec", "Dimdle", "Dimdli", "Dimdsep", "Dimexe", "Dimexo", "Dimfrac", "Dimfxlen",
        "DimfxlenOn", "Dimgap", "Dimjogang", "Dimjust", "Dimldrblk", "Dimlfac", "Dimlim", "Dimltex1", "Dimltex2",
        "Dimltype", "Dimlunit", "Dimlwd", "Dimlwe", "Dimpost", "Dimrnd", "Dimsah", "Dimscale", "Dimsd1", "Dimsd2",
        "Dimse1", "Dimse2", "Dimsoxd", "Dimtad", "Dimtdec", "Dimtfac", "Dimtfill", "Dimtfillclr", "Dimtih", "Dimtix",
        "Dimtm", "Dimtmove", "Dimtofl", "Dimtoh", "Dimtol", "Dimtolj", "Dimtp", "Dimtsz", "Dimtvp", "Dimtxsty", "Dimtxt",
        "Dimtzin", "Dimupt", "Dimzin"})
    Private GrpLst As New List(Of String)({"Name", "Description", "IsAnonymous", "NumEntities", "Selectable"})
    Private ImgLst As New List(Of String)({
        "Name", "ActiveFileName", "ColorDepth", "FileType", "IsEmbedded", "IsLoaded", "SourceFileName"})
    Private LayLst As New List(Of String)({
        "Name", "Color", "Description", "IsFrozen", "IsHidden", "IsLocked", "IsOff", "IsPlottable", "IsUsed", "LineWeight"})
    Private LtpLst As New List(Of String)({"Name", "AsciiDescription", "Comments", "IsScaledToFit", "NumDashes", "PatternLength"})
    Private LyoLst As New List(Of String)({"Name", "AnnoAllVisible", "Extents", "Limits", "TabOrder", "TabSelected"})
    Private MatLst As New List(Of String)({"Name", "Description"})
    Private StyLst As New List(Of String)({
        "Name", "Backward", "BigFontName", "FileName", "Font", "ObliquingAngle", "Overlined",
        "Strikethrough", "TextSize", "Underlined", "UpsideDown", "Vertical"})
    Private TblLst As New List(Of String)({"Name", "Description", "HorizontalCellMargin", "IsHeaderSuppressed", "IsTitleSuppressed", "VerticalCellMargin"})
    Private UcsLst As New List(Of String)({"Name", "Origin", "XAxis", "YAxis"})
    Private VueLst As New List(Of String)({"Name", "CenterPoint", "Height", "Target", "ViewDirection", "Width"})
    Private XrfLst As New List(Of String)({"Name", "Comments", "PathName", "IsFromOverlayReference", "IsUnloaded"})
    ''' <summary>
    ''' Field initializers run before the constructor body, so this dictionary is built once for
    ''' each form instance, before InitializeComponent.
    ''' </summary>
    Private WgtDic As Dictionary(Of String, Integer) = WeightDictionary()
    ''' <summary>
    ''' The 21 names follow the order of the UnitsValue enumeration, so a units value can index the
    ''' list directly. For example, value 4 gives "Millimeters" and value 6 gives "Meters".
    ''' </summary>
    Private UniLst As New List(Of String)({
        "Undefined", "Inches", "Feet", "Miles", "Millimeters", "Centimeters", "Meters", "Kilometers", "MicroInches", "Mils",
        "Yards", "Angstroms", "Nanometers", "Microns", "Decimeters", "Dekameters", "Hectometers", "Gigameters", "Astronomical",
        "LightYears", "Parsecs"})

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the components throws.
        Try
            ' Components are released only on an explicit Dispose call, not when the finalizer
            ' runs, and only if the designer created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
