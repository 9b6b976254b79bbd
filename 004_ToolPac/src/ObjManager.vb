' Declares part of a Windows Forms dialog that works on an AutoCAD drawing database, and it is
' compiled only when the conditional constant Installer equals "Y". If that constant is absent or
' has another value, the whole class is left out of the build. Field initializers run before the
' constructor body. So the property-name tables, the protected-name lists and the weight
' dictionary are all filled in before New calls InitializeComponent to create the controls. The
' Database and Transaction fields are shared by every method of the partial class, and they start
' as Nothing until something assigns them.
#If Installer = "Y" Then
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is still disposed even if disposing the
        ' component container throws.
        Try
            ' Components are released only on an explicit Dispose, because during finalization
            ' disposing is False and managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose runs in both the explicit and the finalizer path, so it tears down
            ' the window handle and child controls either way.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets Handles clauses attach to them, and assigning a new
    ''' control to one of these fields moves its handlers to that control.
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
    Friend WithEvents ImgCol As ContextMenuStrip
    Friend WithEvents ImgDea As ToolStripMenuItem
    Friend WithEvents ComCol As ContextMenuStrip
    Friend WithEvents ComDea As ToolStripMenuItem
    Friend WithEvents ComItm As ContextMenuStrip
    Friend WithEvents ComDei As ToolStripMenuItem
    Friend WithEvents ComCur As ToolStripMenuItem
    Friend WithEvents ImgRea As ToolStripMenuItem
    Friend WithEvents IcoOne As ToolStripSeparator
    Friend WithEvents ImgUna As ToolStripMenuItem
    Friend WithEvents ImgOne As ToolStripSeparator
    Friend WithEvents ImgRei As ToolStripMenuItem
    Friend WithEvents ImgUni As ToolStripMenuItem
    Friend WithEvents PurLvl As ToolStripComboBox

    ''' <summary>
    ''' Both references start as Nothing, so any code that reads them has to run after they are
    ''' assigned. A Transaction is IDisposable and must be committed or aborted and then disposed by
    ''' whichever code opens it.
    ''' </summary>
    Private DatBas As Database = Nothing
    Private TrnAct As Transaction = Nothing

#Region "Start up"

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
    Private AllTop As List(Of TreeNode) = New List(Of TreeNode) From {
        AppTop, BlkTop, DimTop, GrpTop, ImgTop, LayTop, LyoTop, LtpTop, MatTop, StyTop, TblTop, UcsTop, VueTop, XrfTop, DicTop}
    Private IsInit As Boolean = True
    ''' <summary>
    ''' An alpha of 255 makes this a fully opaque light gray, with red, green and blue each at 196.
    ''' </summary>
    Private DisCol As Color = Color.FromArgb(255, 196, 196, 196)

    ''' <summary>
    ''' Holds six item tags, each ending in Itm. A List(Of String).Contains lookup on them is
    ''' case-sensitive, so any tag compared against this list must match its spelling and case
    ''' exactly.
    ''' </summary>
    Private CurVal As List(Of String) =
            New List(Of String) From {"DimItm", "LtpItm", "LyoItm", "StyItm", "UcsItm", "VueItm"}
    ''' <summary>
    ''' Both "AcDb" and "ACDB" are listed because the default string comparison is case-sensitive,
    ''' so each casing needs its own entry to match.
    ''' </summary>
    Private DicInv As List(Of String) = New List(Of String) From {"ACAD", "AcDb", "ACDB"}
    ''' <summary>
    ''' ByBlock, ByLayer and Continuous are linetypes that AutoCAD builds into every drawing.
    ''' </summary>
    Private LtpInv As List(Of String) = New List(Of String) From {"ByBlock", "ByLayer", "Continuous"}
    ''' <summary>
    ''' ByBlock, ByLayer and Global are materials that AutoCAD builds into every drawing.
    ''' </summary>
    Private MatInv As List(Of String) = New List(Of String) From {"ByBlock", "ByLayer", "Global"}
    Private NewUcs As String = ""
    Private NewVue As String = ""
    Private ObjKey As String = "ObjMgrDia"

    ''' <summary>
    ''' Every property-name list here starts with "Name", so the first column is always the object's
    ''' name and the remaining entries follow in the order given.
    ''' </summary>
    Private AppLst As List(Of String) = New List(Of String) From {
        "Name"}

    ''' <summary>
    ''' These entries are spelled exactly as properties of the AutoCAD BlockTableRecord class, for
    ''' example BlockScaling, Explodable and Units.
    ''' </summary>
    Private BlkLst As List(Of String) = New List(Of String) From {
        "Name", "BlockScaling", "Comments", "Explodable", "HasAttributeDefinitions", "HasPreviewIcon",
        "IsAnonymous", "IsDynamicBlock", "Origin", "Units"}

    Private DicLst As List(Of String) = New List(Of String) From {
        "Name", "Count"}

    ''' <summary>
    ''' These entries match DimStyleTableRecord properties, one for each dimension system variable,
    ''' plus DimfxlenOn, which is the on/off switch that pairs with Dimfxlen.
    ''' </summary>
    Private DimLst As List(Of String) = New List(Of String) From {
        "Name", "Dimadec", "Dimalt", "Dimaltd", "Dimaltf", "Dimaltrnd", "Dimalttd",
        "Dimalttz", "Dimaltu", "Dimaltz", "Dimapost", "Dimarcsym", "Dimasz", "Dimatfit",
        "Dimaunit", "Dimazin", "Dimblk", "Dimblk1", "Dimblk2", "Dimcen", "Dimclrd", "Dimclre",
        "Dimclrt", "Dimdec", "Dimdle", "Dimdli", "Dimdsep", "Dimexe", "Dimexo", "Dimfrac", "Dimfxlen",
        "DimfxlenOn", "Dimgap", "Dimjogang", "Dimjust", "Dimldrblk", "Dimlfac", "Dimlim", "Dimltex1",
        "Dimltex2", "Dimltype", "Dimlunit", "Dimlwd", "Dimlwe", "Dimpost", "Dimrnd", "Dimsah",
        "Dimscale", "Dimsd1", "Dimsd2", "Dimse1", "Dimse2", "Dimsoxd", "Dimtad", "Dimtdec", "Dimtfac",
        "Dimtfill", "Dimtfillclr", "Dimtih", "Dimtix", "Dimtm", "Dimtmove", "Dimtofl", "Dimtoh", "Dimtol",
        "Dimtolj", "Dimtp", "Dimtsz", "Dimtvp", "Dimtxsty", "Dimtxt", "Dimtzin", "Dimupt", "Dimzin"}

    Private GrpLst As List(Of String) = New List(Of String) From {
        "Name", "Description", "IsAnonymous", "NumEntities", "Selectable"}

    Private ImgLst As List(Of String) = New List(Of String) From {
        "Name", "ActiveFileName", "ColorDepth", "FileType", "IsEmbedded", "IsLoaded", "SourceFileName"}

    ''' <summary>
    ''' These entries match LayerTableRecord properties. IsUsed is only meaningful after the
    ''' database has generated its layer usage data.
    ''' </summary>
    Private LayLst As List(Of String) = New List(Of String) From {
        "Name", "Color", "Description", "IsFrozen", "IsHidden", "IsLocked", "IsOff", "IsPlottable",
        "IsUsed", "LineWeight"}

    Private LtpLst As List(Of String) = New List(Of String) From {
        "Name", "AsciiDescription", "Comments", "IsScaledToFit", "NumDashes", "PatternLength"}

    Private LyoLst As List(Of String) = New List(Of String) From {
        "Name", "AnnoAllVisible", "Extents", "Limits", "TabOrder", "TabSelected"}

    Private MatLst As List(Of String) = New List(Of String) From {
        "Name", "Description"}

    Private StyLst As List(Of String) = New List(Of String) From {
        "Name", "Backward", "BigFontName", "FileName", "Font", "ObliquingAngle", "Overlined",
        "Strikethrough", "TextSize", "Underlined", "UpsideDown", "Vertical"}

    Private TblLst As List(Of String) = New List(Of String) From {
        "Name", "Description", "HorizontalCellMargin", "IsHeaderSuppressed", "IsTitleSuppressed",
        "VerticalCellMargin"}

    Private UcsLst As List(Of String) = New List(Of String) From {
        "Name", "Origin", "XAxis", "YAxis"}

    Private VueLst As List(Of String) = New List(Of String) From {
        "Name", "CenterPoint", "Height", "Target", "ViewDirection", "Width"}

    Private XrfLst As List(Of String) = New List(Of String) From {
        "Name", "Comments", "PathName", "IsFromOverlayReference", "IsUnloaded"}

    ''' <summary>
    ''' WeightDictionary is called from a field initializer, so it runs while the object is being
    ''' constructed and before InitializeComponent. It must therefore not touch any of the form's
    ''' controls.
    ''' </summary>
    Private WgtDic As Dictionary(Of String, Integer) = WeightDictionary()

    ''' <summary>
    ''' Holds 21 names whose order matches the AutoCAD UnitsValue enumeration. Using a units value
    ''' as an index would give its name: 0 gives Undefined, 4 gives Millimeters and 20 gives
    ''' Parsecs.
    ''' </summary>
    Private UniLst As List(Of String) = New List(Of String) From {
        "Undefined", "Inches", "Feet", "Miles", "Millimeters", "Centimeters", "Meters", "Kilometers", "MicroInches",
        "Mils", "Yards", "Angstroms", "Nanometers", "Microns", "Decimeters", "Dekameters", "Hectometers", "Gigameters",
        "Astronomical", "LightYears", "Parsecs"}

    ''' <summary>
    ''' By the time InitializeComponent creates the controls, all the field initializers above have
    ''' already run, so the lists and the dictionary are ready for any event that fires while the
    ''' controls are being set up.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region ' Start up

End Class
#End If
