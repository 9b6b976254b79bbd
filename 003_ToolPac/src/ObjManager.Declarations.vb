' Holds the state of the object manager form: the top-level tree nodes, small lists of names that
' get special handling, one list of property names per kind of drawing object, a line-weight
' dictionary and the unit names. It also holds the constructor and the disposal of the form's
' components. Each form instance gets fresh copies of all these fields through their initializers.
' Every property list starts with "Name", so the name entry always comes first for each kind of
' object. Acad and AcApp are two aliases for the same AutoCAD Application class.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcCol = System.Drawing.Color
Imports AcCt2 = Autodesk.AutoCAD.Colors
Imports AcDb2 = Autodesk.AutoCAD.DatabaseServices
Imports AcPt2 = Autodesk.AutoCAD.Geometry.Point2d
Imports AcPt3 = Autodesk.AutoCAD.Geometry.Point3d
Imports AcRxO = Autodesk.AutoCAD.Runtime.RXObject

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

#Region " Ineternal Declarations "

    ''' <summary>
    ''' Designer-managed container, which stays Nothing unless designer code creates it; this is why
    ''' Dispose checks it before use.
    ''' </summary>
    Private components As IContainer

#End Region

#Region " External Declarations "

#End Region

#Region " Internal Declarations "

    ''' <summary>
    ''' Gathers the fifteen top-level tree nodes so they can be handled together. The list holds
    ''' whatever each field refers to at the moment this initializer runs.
    ''' </summary>
    Private AllTop As New List(Of TreeNode) From {AppTop, BlkTop, DimTop, GrpTop, ImgTop,
                                                  LayTop, LyoTop, LtpTop, MatTop, StyTop,
                                                  TblTop, UcsTop, VueTop, XrfTop, DicTop}

    ''' <summary>
    ''' Starts True for each new form instance.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Opaque light gray: alpha 255 and each colour channel 196 out of 255.
    ''' </summary>
    Private DisCol As Color = Color.FromArgb(255, 196, 196, 196)

    ''' <summary>
    ''' Six tags, each ending in "Itm", whose prefixes match those of the property lists below (Dim,
    ''' Ltp, Lyo, Sty, Ucs, Vue).
    ''' </summary>
    Private CurVal As New List(Of String) From {"DimItm", "LtpItm", "LyoItm",
                                                "StyItm", "UcsItm", "VueItm"}
    ''' <summary>
    ''' AcDb and ACDB appear as separate entries because List.Contains compares strings
    ''' case-sensitively, so a lookup would match only one of them.
    ''' </summary>
    Private DicInv As New List(Of String) From {"ACAD", "AcDb", "ACDB"}
    ''' <summary>
    ''' The three linetypes that every AutoCAD drawing contains by default.
    ''' </summary>
    Private LtpInv As New List(Of String) From {"ByBlock", "ByLayer", "Continuous"}
    ''' <summary>
    ''' The three materials that every AutoCAD drawing contains by default.
    ''' </summary>
    Private MatInv As New List(Of String) From {"ByBlock", "ByLayer", "Global"}

    ''' <summary>
    ''' Both start empty for each form instance.
    ''' </summary>
    Private NewUcs As String = ""
    Private NewVue As String = ""

    ''' <summary>
    ''' Fixed key string, the same for every instance.
    ''' </summary>
    Private ObjKey As String = "ObjMgrDia"

#Region " Property Lists "

    ''' <summary>
    ''' Each property list names, in display order, the properties shown for one kind of object,
    ''' starting with "Name".
    ''' </summary>
    Private AppLst As New List(Of String) From {"Name"}

    Private BlkLst As New List(Of String) From {"Name", "BlockScaling", "Comments",
                                                "Explodable", "HasAttributeDefinitions",
                                                "HasPreviewIcon", "IsAnonymous",
                                                "IsDynamicBlock", "Origin", "Units"}

    Private DicLst As New List(Of String) From {"Name", "Count"}

    ''' <summary>
    ''' Entries follow the names and casing of the dimension-variable properties on AutoCAD's
    ''' dimension style record, so the order here sets the order in which they are listed.
    ''' </summary>
    Private DimLst As New List(Of String) From {"Name", "Dimadec", "Dimalt",
                                                "Dimaltd", "Dimaltf", "Dimaltrnd",
                                                "Dimalttd", "Dimalttz", "Dimaltu",
                                                "Dimaltz", "Dimapost", "Dimarcsym",
                                                "Dimasz", "Dimatfit", "Dimaunit",
                                                "Dimazin", "Dimblk", "Dimblk1", "Dimblk2",
                                                "Dimcen", "Dimclrd", "Dimclre",
                                                "Dimclrt", "Dimdec", "Dimdle",
                                                "Dimdli", "Dimdsep", "Dimexe",
                                                "Dimexo", "Dimfrac", "Dimfxlen",
                                                "DimfxlenOn", "Dimgap",
                                                "Dimjogang", "Dimjust",
                                                "Dimldrblk", "Dimlfac",
                                                "Dimlim", "Dimltex1", "Dimltex2",
                                                "Dimltype", "Dimlunit",
                                                "Dimlwd", "Dimlwe", "Dimpost",
                                                "Dimrnd", "Dimsah", "Dimscale",
                                                "Dimsd1", "Dimsd2", "Dimse1",
                                                "Dimse2", "Dimsoxd",
                                                "Dimtad", "Dimtdec", "Dimtfac",
                                                "Dimtfill", "Dimtfillclr",
                                                "Dimtih", "Dimtix", "Dimtm",
                                                "Dimtmove", "Dimtofl",
                                                "Dimtoh", "Dimtol", "Dimtolj",
                                                "Dimtp", "Dimtsz",
                                                "Dimtvp", "Dimtxsty", "Dimtxt",
                                                "Dimtzin", "Dimupt", "Dimzin"}

    Private GrpLst As New List(Of String) From {"Name", "Description",
                                                "IsAnonymous", "NumEntities",
                                                "Selectable"}

    Private ImgLst As New List(Of String) From {"Name", "ActiveFileName",
                                                "ColorDepth", "FileType",
                                                "IsEmbedded", "IsLoaded",
                                                "SourceFileName"}

    ''' <summary>
    ''' Layer properties; the LineWeight entry is a value that WgtDic can map to a number.
    ''' </summary>
    Private LayLst As New List(Of String) From {"Name", "Color", "Description",
                                                "IsFrozen", "IsHidden", "IsLocked",
                                                "IsOff", "IsPlottable", "IsUsed",
                                                "LineWeight"}

    Private LtpLst As New List(Of String) From {"Name", "AsciiDescription", "Comments",
                                                "IsScaledToFit", "NumDashes",
                                                "PatternLength"}

    Private LyoLst As New List(Of String) From {"Name", "AnnoAllVisible",
                                                "Extents", "Limits",
                                                "TabOrder", "TabSelected"}

    Private MatLst As New List(Of String) From {"Name", "Description"}

    Private StyLst As New List(Of String) From {"Name", "Backward", "BigFontName",
                                                "FileName", "Font", "ObliquingAngle",
                                                "Overlined", "Strikethrough",
                                                "TextSize", "Underlined",
                                                "UpsideDown", "Vertical"}

    Private TblLst As New List(Of String) From {"Name", "Description",
                                                "HorizontalCellMargin",
                                                "IsHeaderSuppressed",
                                                "IsTitleSuppressed",
                                                "VerticalCellMargin"}
    Private UcsLst As New List(Of String) From {"Name", "Origin", "XAxis", "YAxis"}

    Private VueLst As New List(Of String) From {"Name", "CenterPoint", "Height",
                                                "Target", "ViewDirection", "Width"}
    ''' <summary>
    ''' External reference properties; PathName and IsUnloaded describe the referenced file and its
    ''' load state.
    ''' </summary>
    Private XrfLst As New List(Of String) From {"Name", "Comments", "PathName",
                                                "IsFromOverlayReference",
                                                "IsUnloaded"}

    ''' <summary>
    ''' Built once per form instance by WeightDictionary, as the form is created.
    ''' </summary>
    Private WgtDic As Dictionary(Of String, Integer) = WeightDictionary()
    ''' <summary>
    ''' Twenty-one unit names in the same order as AutoCAD's UnitsValue enumeration, so position
    ''' equals the enum value: for example, index 4 is Millimeters and index 20 is Parsecs.
    ''' </summary>
    Private UniLst As New List(Of String) From {"Undefined", "Inches", "Feet", "Miles",
                                                "Millimeters", "Centimeters", "Meters",
                                                "Kilometers", "MicroInches", "Mils",
                                                "Yards", "Angstroms", "Nanometers",
                                                "Microns", "Decimeters", "Dekameters",
                                                "Hectometers", "Gigameters",
                                                "Astronomical", "LightYears", "Parsecs"}

#End Region

#End Region

    ''' <summary>
    ''' VB runs the field initializers above before the constructor body, so every list already
    ''' exists when InitializeComponent builds the designer controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form still disposes its handle and child controls,
        ' even if disposing the components throws.
        Try
            ' disposing is False when the call comes from the finalizer, so managed components are
            ' released only on an explicit Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Must run last, because the base class tears down the window and controls that the
            ' components may depend on.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
