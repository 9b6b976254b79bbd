' Defines the fields and lifetime code of a Windows Forms dialog that shows the contents of a
' drawing database in a tree beside a property grid. Designer-declared controls hold the layout,
' toolbars and context menus, while plain fields hold the working state: the database and
' transaction, top-level tree nodes per object category, and per-category lists of property names.
' The field initializers run when the form is built, before the constructor calls
' InitializeComponent to create the controls. Dispose releases the designer's component container
' and then the base form.
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Geometry
Imports bPlot = Bricscad.PlottingServices
Imports bApp = Bricscad.ApplicationServices.Application
Imports bWnd = Bricscad.Windows
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ObjManager : Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form release its handle and child controls even when
        ' disposing the component container throws.
        Try
            ' The container is Nothing when the designer added no non-visual components, and
            ' disposing is False on the finalizer path, where other managed objects must not be
            ' touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This runs last so that components owned by the container are released before the
            ' form they belong to.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new instance to one
    ''' of these fields moves its handlers to that instance.
    ''' </summary>
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents TreLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TrePan As System.Windows.Forms.Panel
    Friend WithEvents TreVue As System.Windows.Forms.TreeView
    Friend WithEvents TreImg As System.Windows.Forms.ImageList
    Friend WithEvents TreBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PurAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrcPan As System.Windows.Forms.Panel
    Friend WithEvents PrcGrd As System.Windows.Forms.DataGridView
    Friend WithEvents PrcBar As System.Windows.Forms.ToolStrip
    Friend WithEvents PrcPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents LayCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LayDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LayDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrcExp As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrcCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrcWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents XrfCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents XrfDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TbrClk As System.Windows.Forms.ToolStripButton
    Friend WithEvents XrfUni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XriOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XrfRei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrcOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XrfRea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfUna As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfBni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfBna As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfAtt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrfOvl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XrcTwo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XrcThr As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents XrfPta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImgDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ImgDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComCol As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComDea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComItm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComDei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComCur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgRea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IcoOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImgUna As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImgRei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImgUni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurLvl As System.Windows.Forms.ToolStripComboBox

    ''' <summary>
    ''' The database and the transaction start as Nothing, so any member that reads them must allow
    ''' for that until they have been set.
    ''' </summary>
    Dim DatBas As Database = Nothing
    Dim TrnAct As Transaction = Nothing
    ''' <summary>
    ''' Each node starts as Nothing; the name shows which object category it belongs to.
    ''' </summary>
    Dim AppTop As TreeNode = Nothing
    Dim BlkTop As TreeNode = Nothing
    Dim DicTop As TreeNode = Nothing
    Dim DimTop As TreeNode = Nothing
    Dim GrpTop As TreeNode = Nothing
    Dim ImgTop As TreeNode = Nothing
    Dim LayTop As TreeNode = Nothing
    Dim LtpTop As TreeNode = Nothing
    Dim LyoTop As TreeNode = Nothing
    Dim MatTop As TreeNode = Nothing
    Dim StyTop As TreeNode = Nothing
    Dim TblTop As TreeNode = Nothing
    Dim UcsTop As TreeNode = Nothing
    Dim VueTop As TreeNode = Nothing
    Dim XrfTop As TreeNode = Nothing
    Dim AllTop As New List(Of TreeNode) From {AppTop, BlkTop, DimTop, GrpTop, ImgTop, LayTop, LyoTop,
                                              LtpTop, MatTop, StyTop, TblTop, UcsTop, VueTop, XrfTop, DicTop}
    Dim IsInit As Boolean = True
    Dim LyoDel As New List(Of String)
    ''' <summary>
    ''' This is an opaque light gray: alpha 255 and 196 in each of red, green and blue.
    ''' </summary>
    Dim DisCol As Color = Color.FromArgb(255, 196, 196, 196)
    ''' <summary>
    ''' This list holds six tag strings that share the "Itm" suffix, one for each of dimension
    ''' styles, linetypes, layouts, text styles, UCSs and views.
    ''' </summary>
    Dim CurVal As New List(Of String) From {"DimItm", "LtpItm", "LyoItm", "StyItm", "UcsItm", "VueItm"}
    ''' <summary>
    ''' These are name prefixes that appear on dictionaries the drawing format itself creates.
    ''' </summary>
    Dim DicInv As New List(Of String) From {"ACAD", "AcDb", "ACDB"}
    ''' <summary>
    ''' ByBlock, ByLayer and Continuous are linetype records that every drawing carries, so they
    ''' form a fixed set, separate from user-defined linetypes.
    ''' </summary>
    Dim LtpInv As New List(Of String) From {"ByBlock", "ByLayer", "Continuous"}
    ''' <summary>
    ''' ByBlock, ByLayer and Global are the material records a drawing provides by default.
    ''' </summary>
    Dim MatInv As New List(Of String) From {"ByBlock", "ByLayer", "Global"}
    Dim NewUcs As String = ""
    Dim NewVue As String = ""
    Dim ObjKey As String = "ObjMgrDia"

    ''' <summary>
    ''' The lists from here to XrfLst give, for each category, the property names in the order they
    ''' are listed, and each starts with "Name". The names are spelled as the properties of the
    ''' matching database record types, for example IsFrozen and LineWeight on a layer record.
    ''' </summary>
    Dim AppLst As New List(Of String) From {"Name"}
    ''' <summary>
    ''' Ten block properties are listed, including Units, whose numeric value can be turned into a
    ''' name through UniLst.
    ''' </summary>
    Dim BlkLst As New List(Of String) From {"Name", "BlockScaling", "Comments", "Explodable",
                                            "HasAttributeDefinitions", "HasPreviewIcon",
                                            "IsAnonymous", "IsDynamicBlock", "Origin", "Units"}
    Dim DicLst As New List(Of String) From {"Name", "Count"}
    ''' <summary>
    ''' The dimension style entries use the Dim-prefixed property names of a dimension style record,
    ''' listed alphabetically after Name.
    ''' </summary>
    Dim DimLst As New List(Of String) From {"Name", "Dimadec", "Dimalt", "Dimaltd", "Dimaltf", "Dimaltrnd",
                                            "Dimalttd", "Dimalttz", "Dimaltu", "Dimaltz", "Dimapost",
                                            "Dimarcsym", "Dimasz", "Dimatfit", "Dimaunit", "Dimazin", "Dimblk",
                                            "Dimblk1", "Dimblk2", "Dimcen", "Dimclrd", "Dimclre", "Dimclrt",
                                            "Dimdec", "Dimdle", "Dimdli", "Dimdsep", "Dimexe", "Dimexo",
                                            "Dimfrac", "Dimfxlen", "DimfxlenOn", "Dimgap", "Dimjogang",
                                            "Dimjust", "Dimldrblk", "Dimlfac", "Dimlim", "Dimltex1",
                                            "Dimltex2", "Dimltype", "Dimlunit", "Dimlwd", "Dimlwe", "Dimpost",
                                            "Dimrnd", "Dimsah", "Dimscale", "Dimsd1", "Dimsd2", "Dimse1",
                                            "Dimse2", "Dimsoxd", "Dimtad", "Dimtdec", "Dimtfac", "Dimtfill",
                                            "Dimtfillclr", "Dimtih", "Dimtix", "Dimtm", "Dimtmove", "Dimtofl",
                                            "Dimtoh", "Dimtol", "Dimtolj", "Dimtp", "Dimtsz", "Dimtvp",
                                            "Dimtxsty", "Dimtxt", "Dimtzin", "Dimupt", "Dimzin"}
    Dim GrpLst As New List(Of String) From {"Name", "Description", "IsAnonymous", "NumEntities", "Selectable"}
    Dim ImgLst As New List(Of String) From {"Name", "ActiveFileName", "ColorDepth", "FileType",
                                            "IsEmbedded", "IsLoaded", "SourceFileName"}
    Dim LayLst As New List(Of String) From {"Name", "Color", "Description", "IsFrozen", "IsHidden",
                                            "IsLocked", "IsOff", "IsPlottable", "IsUsed", "LineWeight"}
    Dim LtpLst As New List(Of String) From {"Name", "AsciiDescription", "Comments", "IsScaledToFit",
                                             "NumDashes", "PatternLength"}
    ''' <summary>
    ''' Extents and Limits are two-point values, and TabOrder and TabSelected describe where the
    ''' layout sits among the drawing's layout tabs.
    ''' </summary>
    Dim LyoLst As New List(Of String) From {"Name", "AnnoAllVisible", "Extents", "Limits", "TabOrder", "TabSelected"}
    Dim MatLst As New List(Of String) From {"Name", "Description"}
    Dim StyLst As New List(Of String) From {"Name", "Backward", "BigFontName", "FileName", "Font",
                                            "ObliquingAngle", "Overlined", "Strikethrough", "TextSize",
                                            "Underlined", "UpsideDown", "Vertical"}
    Dim TblLst As New List(Of String) From {"Name", "Description", "HorizontalCellMargin", "IsHeaderSuppressed",
                                            "IsTitleSuppressed", "VerticalCellMargin"}
    ''' <summary>
    ''' Origin, XAxis and YAxis together set out a user coordinate system: its origin point and two
    ''' axis directions.
    ''' </summary>
    Dim UcsLst As New List(Of String) From {"Name", "Origin", "XAxis", "YAxis"}
    Dim VueLst As New List(Of String) From {"Name", "CenterPoint", "Height", "Target", "ViewDirection", "Width"}
    Dim XrfLst As New List(Of String) From {"Name", "Comments", "PathName", "IsFromOverlayReference", "IsUnloaded"}
    ''' <summary>
    ''' WeightDictionary is called while the instance field initializers run, which happens before
    ''' the constructor body and before any control exists, so it must not use form controls.
    ''' </summary>
    Dim WgtDic As Dictionary(Of String, Integer) = WeightDictionary()
    ''' <summary>
    ''' The 21 names run in the same order as the drawing units codes 0 to 20, so a code can be used
    ''' directly as an index: a code of 4 gives Millimeters and a code of 0 gives Undefined.
    ''' </summary>
    Dim UniLst As New List(Of String) From {"Undefined", "Inches", "Feet", "Miles",
                                            "Millimeters", "Centimeters", "Meters", "Kilometers",
                                            "MicroInches", "Mils", "Yards", "Angstroms", "Nanometers",
                                            "Microns", "Decimeters", "Dekameters", "Hectometers",
                                            "Gigameters", "Astronomical", "LightYears", "Parsecs"}

    ''' <summary>
    ''' By the time this body runs, all of the field initializers above have already executed;
    ''' InitializeComponent then creates the controls, sets their properties and wires their events.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
