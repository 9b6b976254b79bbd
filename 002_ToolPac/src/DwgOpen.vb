' A WinForms dialog for picking drawing files (.dwg, .dwt, .dxf) from the folder chosen in DirTre.
' Files show either as an icon list or as a details grid with optional thumbnails, version and
' summary-property columns, and Accept copies the chosen full paths into OpnCol. Load restores the
' toggles, preview scale, splitter and last tab from the registry under ObjKey, and FormClosing
' writes them back. IsLoad and IsInit start True so that events raised while Load sets up controls
' cannot start a fill. Load clears both flags and Shown does the first fill. Picking a list item
' fills the side panel, and PrvCpy copies that file's thumbnail to the clipboard.
Imports System.IO
Imports System.ComponentModel
Imports System.Environment
Imports Teigha.DatabaseServices
Imports System.Data.OleDb
Public Class DwgOpen

    Private LstPth As String
    ''' <summary>
    ''' Name of the tab read from the registry in Load, then used there to reselect that tab.
    ''' </summary>
    Private LstPag As String
    ''' <summary>
    ''' While True, DirTre_PathSelected and FileListFill do nothing; only MainForm_Load sets it
    ''' False, after all controls are restored.
    ''' </summary>
    Private IsInit As Boolean = (True)
    ''' <summary>
    ''' Second guard checked first in FileListFill; it is cleared in Load together with IsInit.
    ''' </summary>
    Private IsLoad As Boolean = (True)
    ''' <summary>
    ''' Registry key under "ToolPac" for every stored setting, and also the help topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = ("DwgOpnFil")

    ''' <summary>
    ''' Each path is DirTre.Path, a backslash and the file name, e.g. folder C:\Dwg and item A.dwg
    ''' give C:\Dwg\A.dwg. On the Settings tab no case matches, so nothing is added, but the form
    ''' still closes.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        Select Case OptTab.SelectedTab.Text
            Case Is = "List"
                For i As Int16 = 0 To LstVue.SelectedItems.Count - 1
                    OpnCol.Add(DirTre.Path & "\" & LstVue.SelectedItems(i).Text)
                Next
            Case Is = "Details"
                ' Every grid row is tested for Selected, so paths are added in row order, not in
                ' the order they were clicked.
                For i As Integer = 0 To FilGrd.Rows.Count - 1
                    If FilGrd.Rows(i).Selected Then OpnCol.Add(DirTre.Path & "\" & FilGrd.Item("_Name", i).Value)
                Next
        End Select
        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' A path change refills the active view only after Load has cleared IsInit.
    ''' </summary>
    Private Sub DirTre_PathSelected(ByVal sender As Object, ByVal e As EventArgs) Handles DirTre.PathSelected
        If Not IsInit Then
            Call FileListFill()
        End If
    End Sub
    ''' <summary>
    ''' True when at least one summary-property column is switched on. FileListFill uses it to skip
    ''' DwgPropDirect for every file when no such column is shown. Preview, size, date and version
    ''' toggles are left out because those columns need no properties.
    ''' </summary>
    Private Function DoPropCheck() As Boolean
        DoPropCheck = (False)
        If TitTog.Checked Then DoPropCheck = (True)
        If SubTog.Checked Then DoPropCheck = (True)
        If AutTog.Checked Then DoPropCheck = (True)
        If KeyTog.Checked Then DoPropCheck = (True)
        If ComTog.Checked Then DoPropCheck = (True)
        If HypTog.Checked Then DoPropCheck = (True)
        If CreTog.Checked Then DoPropCheck = (True)
        If ModTog.Checked Then DoPropCheck = (True)
        If SavTog.Checked Then DoPropCheck = (True)
        If RevTog.Checked Then DoPropCheck = (True)
        If EdtTog.Checked Then DoPropCheck = (True) 'Editing Time
        If CusTog.Checked Then DoPropCheck = (True)  'Custom
    End Function
    ''' <summary>
    ''' Rebuilds the view of the active tab from the files in DirTre.Path. Nothing happens before
    ''' Load has finished or when the folder does not exist. The Settings tab matches no case, so
    ''' the List and Details views keep their contents.
    ''' </summary>
    Private Sub FileListFill()
        If Not IsLoad Then
            If Not IsInit Then
                If Directory.Exists(DirTre.Path) Then
                    Dim tStamp As Date = Now()
                    Dim FilInf As New DirectoryInfo(DirTre.Path)
                    ' The patterns carry a leading "*" because each file's extension is tested as
                    ' "*" plus the extension, e.g. ".dwg" becomes "*.dwg".
                    Dim tExt As New List(Of String) From {"*.dwg", "*.dwt", "*.dxf"}
                    Select Case OptTab.SelectedTab.Text
                        Case Is = "List"
                            LstVue.Items.Clear()
                            ' All files are fetched and filtered here, because GetFiles takes only
                            ' one search pattern.
                            For Each FilLst As FileInfo In FilInf.GetFiles("*.*")
                                ' The extension is lowered before List.Contains, so ".dwg", ".dwt"
                                ' and ".dxf" files are listed whatever their case.
                                If tExt.Contains("*" & FilLst.Extension.ToLower) Then
                                    ' Image keys: with VerIco on, a DWG gets "AC" plus its
                                    ' DwgVersInt number as two digits (5 gives "AC05"); otherwise
                                    ' it gets "ACUN". The filter above guarantees a four-character
                                    ' extension, so Substring(1, 3) is the three letters after the
                                    ' dot, kept in the file's own case.
                                    Select Case FilLst.Extension.ToUpper
                                        Case Is = ".DWG"
                                            If VerIco.Checked Then LstVue.Items.Add(FilLst.Name, "AC" & DwgVersInt(FilLst.FullName).ToString("00")) Else LstVue.Items.Add(FilLst.Name, "ACUN")
                                        Case Else
                                            LstVue.Items.Add(FilLst.Name, "AC" & FilLst.Extension.Substring(1, 3))
                                    End Select
                                End If
                            Next
                        Case Is = "Details"
                            ' The first pass counts matching files so that all grid rows can be
                            ' added at once and progress can be shown as a percentage.
                            Dim tTotal As Integer
                            Dim tFiles() As FileInfo = FilInf.GetFiles("*.*")
                            For Each FilLst As FileInfo In tFiles
                                If tExt.Contains("*" & FilLst.Extension.ToLower) Then tTotal += 1
                            Next
                            FilGrd.Rows.Clear()
                            If tTotal > 0 Then
                                ' Adds tTotal empty rows that the second pass fills by index tCnt.
                                ' Both passes must therefore use the same tFiles array and the
                                ' same filter, or rows and files drift apart.
                                FilGrd.Rows.Add(tTotal)
                                Dim tCnt As Integer = 0
                                FilGrd.SuspendLayout()
                                FilGrd.Columns.Item("_Preview").Visible = PrvTog.Checked
                                FilGrd.Columns.Item("_Size").Visible = SizTog.Checked
                                FilGrd.Columns.Item("_Date").Visible = DatTog.Checked
                                FilGrd.Columns.Item("_Version").Visible = VerTog.Checked
                                FilGrd.Columns.Item("_Title").Visible = TitTog.Checked
                                FilGrd.Columns.Item("_Subject").Visible = SubTog.Checked
                                FilGrd.Columns.Item("_Author").Visible = AutTog.Checked
                                FilGrd.Columns.Item("_Keywords").Visible = KeyTog.Checked
                                FilGrd.Columns.Item("_Comments").Visible = ComTog.Checked
                                FilGrd.Columns.Item("_Hyperlink").Visible = HypTog.Checked
                                FilGrd.Columns.Item("_Created").Visible = CreTog.Checked
                                FilGrd.Columns.Item("_Modified").Visible = ModTog.Checked
                                FilGrd.Columns.Item("_SavedBy").Visible = SavTog.Checked
                                FilGrd.Columns.Item("_Revision").Visible = RevTog.Checked
                                FilGrd.Columns.Item("_EditTime").Visible = EdtTog.Checked
                                FilGrd.Columns.Item("_Custom").Visible = CusTog.Checked
                                ' The scale text is converted implicitly, e.g. "0.3" turns a
                                ' 200x150 thumbnail into CInt(60) x CInt(45) = 60x45 pixels.
                                Dim tScale As Single = PrvScl.Text
                                Dim tDoProp As Boolean = DoPropCheck()
                                For Each FilLst As FileInfo In tFiles
                                    If tExt.Contains("*" & FilLst.Extension.ToLower) Then
                                        If PrvTog.Checked Then
                                            ' DXF files get a 1x1 bitmap in the preview cell
                                            ' rather than a thumbnail read from the file.
                                            If Not System.IO.Path.GetExtension(FilLst.FullName.ToUpper) = ".DXF" Then
                                                Using ObjPrv As Bitmap = DwgThumbImage(FilLst.FullName)
                                                    If Not ObjPrv Is Nothing Then
                                                        If tScale = 1 Then
                                                            ' A copy is stored because ObjPrv is disposed at End
                                                            ' Using, while the grid cell must keep a live image.
                                                            FilGrd.Item("_Preview", tCnt).Value = New Bitmap(ObjPrv)
                                                        Else
                                                            ' For any other scale, the thumbnail is redrawn into
                                                            ' a new bitmap of the scaled size with bilinear
                                                            ' filtering. That new bitmap is not disposed here
                                                            ' because the cell now owns it.
                                                            Dim tImage As New Drawing.Bitmap(CInt(ObjPrv.Width * tScale), CInt(ObjPrv.Height * tScale))
                                                            Using g As Graphics = Graphics.FromImage(tImage)
                                                                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                                                g.DrawImage(ObjPrv, New Rectangle(0, 0, tImage.Width, tImage.Height), 0, 0, ObjPrv.Width, ObjPrv.Height, GraphicsUnit.Pixel)
                                                            End Using
                                                            FilGrd.Item("_Preview", tCnt).Value = tImage
                                                        End If
                                                    End If
                                                End Using
                                            Else
                                                Dim tImage As New Bitmap(1, 1)
                                                FilGrd.Item("_Preview", tCnt).Value = tImage
                                            End If
                                        End If
                                        ' Name, size and date are filled for every row whatever
                                        ' the toggles; the toggles above only hide or show
                                        ' columns.
                                        FilGrd.Item("_Name", tCnt).Value = FilLst.Name
                                        ' Size in kilobytes with thousands separators, e.g.
                                        ' 1,536,000 bytes / 1024 = 1500, shown as "1,500KB".
                                        FilGrd.Item("_Size", tCnt).Value = Format(FilLst.Length / 1024, "###,###,###") & "KB"
                                        FilGrd.Item("_Date", tCnt).Value = FilLst.LastWriteTime
                                        If VerTog.Checked Then FilGrd.Item("_Version", tCnt).Value = DwgVersStr(FilLst.FullName)
                                        If tDoProp Then
                                            Dim tDsProp As New DsProps
                                            If DwgPropDirect(FilLst.FullName, tDsProp) Then
                                                FilGrd.Item("_Title", tCnt).Value = tDsProp.Title
                                                FilGrd.Item("_Subject", tCnt).Value = tDsProp.Subject
                                                FilGrd.Item("_Author", tCnt).Value = tDsProp.Author
                                                FilGrd.Item("_Keywords", tCnt).Value = tDsProp.Keywords
                                                FilGrd.Item("_Comments", tCnt).Value = tDsProp.Comments
                                                FilGrd.Item("_Hyperlink", tCnt).Value = tDsProp.HyperlinkBase
                                                FilGrd.Item("_Created", tCnt).Value = tDsProp.Created
                                                FilGrd.Item("_Modified", tCnt).Value = tDsProp.Modified
                                                FilGrd.Item("_SavedBy", tCnt).Value = tDsProp.LastSavedBy
                                                FilGrd.Item("_Revision", tCnt).Value = tDsProp.RevisionNumber
                                                FilGrd.Item("_EditTime", tCnt).Value = tDsProp.TotalEditingTime
                                                ' All custom entries go into one cell, with vbCr put
                                                ' before an entry whenever IsValid accepts the text
                                                ' gathered so far.
                                                Dim tSumCus As String = ("")
                                                If tDsProp.Custom.Length > 0 Then
                                                    For i As Int16 = 0 To tDsProp.Custom.Length - 1
                                                        tSumCus &= IIf(IsValid(tSumCus), vbCr, "")
                                                        tSumCus &= tDsProp.Custom(i)
                                                    Next
                                                End If
                                                FilGrd.Item("_Custom", tCnt).Value = tSumCus
                                            End If
                                        End If
                                        tCnt += 1
                                        ' Percentage of matching files done, e.g. 3 of 12 gives
                                        ' 25.
                                        ProBar.Value = (tCnt / tTotal * 100)
                                    End If
                                Next
                                FilGrd.ResumeLayout()
                            End If
                    End Select
                    ' Elapsed fill time in seconds is echoed to the editor only when a debugger is
                    ' attached.
                    If Debugger.IsAttached Then
                        Dim tDone As Date = Now()
                        Dim tDiff As TimeSpan = tDone.Subtract(tStamp)
                        EchoString(ActEdt(), tDiff.TotalSeconds.ToString("0.000000"), True)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the first selected item drives the side panel, even when several are selected.
    ''' </summary>
    Private Sub LstVue_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LstVue.SelectedIndexChanged
        If LstVue.SelectedItems.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            Dim tFilSpc As String = DirTre.Path & "\" & LstVue.SelectedItems(0).Text
            If System.IO.File.Exists(tFilSpc) Then
                Using tImage As Bitmap = DwgThumbImage(tFilSpc)
                    If Not tImage Is Nothing Then
                        ' The thumbnail is redrawn into a new bitmap that PreImg owns, since
                        ' tImage is disposed when the Using block ends.
                        Dim tSrcImg = New System.Drawing.Bitmap(tImage)
                        Dim tDesImg As New Bitmap(tSrcImg.Width, tSrcImg.Height)
                        Dim tGph As Graphics = Graphics.FromImage(tDesImg)
                        tGph.DrawImage(tSrcImg, 0, 0)
                        tGph.Dispose()
                        tSrcImg.Dispose()
                        ' The old image is kept until PreImg holds the new one, then disposed, so
                        ' the PictureBox never points at a disposed image.
                        Dim tOldImg As Image = PreImg.Image
                        PreImg.Image = tDesImg
                        If Not tOldImg Is Nothing Then tOldImg.Dispose()
                        PreImg.Visible = True
                        NopLbl.Visible = False
                    Else
                        PreImg.Visible = False
                        NopLbl.Visible = True
                    End If
                End Using
                FilVer.Text = DwgVersStr(tFilSpc)
                FilSiz.Text = Format(FileLen(tFilSpc) / 1024, "###,###,###") & "KB"
                ' The date-time text is split on spaces. Piece 0 is the date and piece 1 the time
                ' only in cultures whose format separates them with a space; an AM/PM designator
                ' would be a third piece that is not shown.
                Dim FilSpl() As String = FileDateTime(tFilSpc).ToString.Split(" "c)
                FilDat.Text = FilSpl(0)
                FilTim.Text = FilSpl(1)
                CusLst.Rows.Clear()
                Dim DwgSum As New DsProps
                If DwgPropDirect(tFilSpc, DwgSum) Then
                    SumTit.Text = DwgSum.Title
                    SumSub.Text = DwgSum.Subject
                    SumAut.Text = DwgSum.Author
                    SumKey.Text = DwgSum.Keywords
                    SumCom.Text = DwgSum.Comments
                    SumHyp.Text = DwgSum.HyperlinkBase
                    StaCre.Text = DwgSum.Created
                    StaMod.Text = DwgSum.Modified
                    StaLas.Text = DwgSum.LastSavedBy
                    StaRev.Text = DwgSum.RevisionNumber
                    StaTot.Text = DwgSum.TotalEditingTime
                    If DwgSum.Custom.Length > 0 Then
                        For i As Int16 = 0 To DwgSum.Custom.Length - 1
                            ' Each custom entry is split on "=" into name and value. Only pieces 0
                            ' and 1 are used, so text after a second "=" is dropped.
                            Dim tZut() As String = DwgSum.Custom(i).Split("="c)
                            CusLst.Rows.Add(tZut(0), tZut(1))
                        Next
                    End If
                Else
                    ' When the properties cannot be read, every field is blanked so values from
                    ' the previously selected file do not remain.
                    SumTit.Text = "" : SumSub.Text = "" : SumAut.Text = "" : SumKey.Text = ""
                    SumCom.Text = "" : SumHyp.Text = "" : StaCre.Text = ""
                    StaMod.Text = "" : StaLas.Text = "" : StaRev.Text = "" : StaTot.Text = ""
                    CusLst.Rows.Clear()
                End If
                Dim tFil As FileAttributes = My.Computer.FileSystem.GetFileInfo(tFilSpc).Attributes()
                ' Masking with the attribute flag leaves a nonzero value when the flag is set, and
                ' CBool turns that into True.
                FilHid.Checked = IIf(CBool(tFil And FileAttributes.Hidden), True, False)
                FilRon.Checked = IIf(CBool(tFil And FileAttributes.ReadOnly), True, False)
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Settings are saved under ObjKey and are read back by MainForm_Load with the same value
        ' names.
        RegPutValue("ToolPac", ObjKey, "FrmSpl", FrmSpl.Panel1.Width)
        RegPutValue("ToolPac", ObjKey, "PrvTog", PrvTog.Checked)
        RegPutValue("ToolPac", ObjKey, "SizTog", SizTog.Checked)
        RegPutValue("ToolPac", ObjKey, "DatTog", DatTog.Checked)
        RegPutValue("ToolPac", ObjKey, "VerTog", VerTog.Checked)
        RegPutValue("ToolPac", ObjKey, "TitTog", TitTog.Checked)
        RegPutValue("ToolPac", ObjKey, "SubTog", SubTog.Checked)
        RegPutValue("ToolPac", ObjKey, "AutTog", AutTog.Checked)
        RegPutValue("ToolPac", ObjKey, "KeyTog", KeyTog.Checked)
        RegPutValue("ToolPac", ObjKey, "ComTog", ComTog.Checked)
        RegPutValue("ToolPac", ObjKey, "HypTog", HypTog.Checked)
        RegPutValue("ToolPac", ObjKey, "CreTog", CreTog.Checked)
        RegPutValue("ToolPac", ObjKey, "ModTog", ModTog.Checked)
        RegPutValue("ToolPac", ObjKey, "SavTog", SavTog.Checked)
        RegPutValue("ToolPac", ObjKey, "RevTog", RevTog.Checked)
        RegPutValue("ToolPac", ObjKey, "EdtTog", EdtTog.Checked)
        RegPutValue("ToolPac", ObjKey, "CusTog", CusTog.Checked)
        RegPutValue("ToolPac", ObjKey, "PrvScl", PrvScl.Text)
        RegPutValue("ToolPac", ObjKey, "VerIco", VerIco.Checked)
        ' The Settings tab is never stored as the last page, so the dialog reopens on List or
        ' Details.
        If Not OptTab.SelectedTab.Text = "Settings" Then RegPutValue("ToolPac", ObjKey, "LstPag", OptTab.SelectedTab.Text)
        ' The working path is stored only when it is not "Root" and contains a backslash.
        If (DirTre.Path <> "Root") And (InStr(DirTre.Path, "\") > 0) Then RegPutValue("ToolPac", ObjKey, "WrkPth", DirTre.Path)
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Defaults for a first run: splitter at a quarter of the form width, preview, size, date
        ' and version columns on, all property columns off, preview scale "0.3" and version icons
        ' on.
        FrmSpl.SplitterDistance = RegGetValue("ToolPac", ObjKey, "FrmSpl", Me.Width * 0.25)
        LstPag = RegGetValue("ToolPac", ObjKey, "LstPag", "List")
        PrvTog.Checked = RegGetValue("ToolPac", ObjKey, "PrvTog", True)
        SizTog.Checked = RegGetValue("ToolPac", ObjKey, "SizTog", True)
        DatTog.Checked = RegGetValue("ToolPac", ObjKey, "DatTog", True)
        VerTog.Checked = RegGetValue("ToolPac", ObjKey, "VerTog", True)
        TitTog.Checked = RegGetValue("ToolPac", ObjKey, "TitTog", False)
        SubTog.Checked = RegGetValue("ToolPac", ObjKey, "SubTog", False)
        AutTog.Checked = RegGetValue("ToolPac", ObjKey, "AutTog", False)
        KeyTog.Checked = RegGetValue("ToolPac", ObjKey, "KeyTog", False)
        ComTog.Checked = RegGetValue("ToolPac", ObjKey, "ComTog", False)
        HypTog.Checked = RegGetValue("ToolPac", ObjKey, "HypTog", False)
        CreTog.Checked = RegGetValue("ToolPac", ObjKey, "CreTog", False)
        ModTog.Checked = RegGetValue("ToolPac", ObjKey, "ModTog", False)
        SavTog.Checked = RegGetValue("ToolPac", ObjKey, "SavTog", False)
        RevTog.Checked = RegGetValue("ToolPac", ObjKey, "RevTog", False)
        EdtTog.Checked = RegGetValue("ToolPac", ObjKey, "EdtTog", False) 'Editing Time
        CusTog.Checked = RegGetValue("ToolPac", ObjKey, "CusTog", False)  'Custom
        PrvScl.Text = RegGetValue("ToolPac", ObjKey, "PrvScl", "0.3")
        VerIco.Checked = RegGetValue("ToolPac", ObjKey, "VerIco", True)
        ' TabPages(key) looks a page up by its Name, so the stored tab text must match a page
        ' name. The SelectedIndexChanged raised here does not fill anything, because IsLoad is
        ' still True.
        OptTab.SelectedTab = OptTab.TabPages(LstPag)
        ' The guards are cleared only after every control has its stored value, so the first fill
        ' sees the final settings.
        IsLoad = (False)
        IsInit = (False)
        ' Called directly so the progress bar is sized once before any real resize happens.
        MainForm_Resize(Nothing, Nothing)
        Cancel.Focus()
    End Sub
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the progress bar 6 pixels narrower than the status strip.
        ProBar.Width = StaStr.Width - 6
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' The first fill happens here, once the form is shown and Load has cleared both guards.
        ToolPac.DoEvents() : Call FileListFill()
    End Sub
    Private Sub OptTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OptTab.SelectedIndexChanged
        ' Switching to List or Details rebuilds that view each time; Settings leaves both views as
        ' they were.
        If Not OptTab.SelectedTab.Text = "Settings" Then Call FileListFill()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        Call ShowHelp(ActEdt(), ObjKey)
    End Sub
    Private Sub PreImg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PreImg.Click
    End Sub
    Private Sub PrvCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrvCpy.Click
        ' Needs a preview on show and a list selection. The thumbnail is read again from the file
        ' through a Teigha database rather than taken from PreImg.
        If Not PreImg.Image Is Nothing AndAlso LstVue.SelectedItems.Count > 0 Then
            Dim tFilSpc As String = DirTre.Path & "\" & LstVue.SelectedItems(0).Text
            If System.IO.File.Exists(tFilSpc) Then
                ' Only drawings whose version number is not above DwgVersMax are opened; newer
                ' ones get a message and nothing is copied.
                If DwgVersInt(tFilSpc) <= DwgVersMax() Then
                    ' The database is created without a default drawing and without a document.
                    ' The file is then read with shared read access, code-page conversion allowed
                    ' and an empty password.
                    Using tDbs As New Database(False, True)
                        tDbs.ReadDwgFile(tFilSpc, FileShare.Read, True, "")
                        Dim tThumb As Bitmap = tDbs.ThumbnailBitmap
                        If Not tThumb Is Nothing Then Clipboard.SetImage(tThumb)
                    End Using
                Else
                    MsgBox("Skipped, Drawing Version Higher!", vbExclamation, Me.Text)
                End If
            End If
        End If
    End Sub


End Class
