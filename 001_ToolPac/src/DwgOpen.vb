' Implements a file-open dialog for drawing files. The user picks a folder in a directory tree,
' and the form lists its .dwg, .dwt and .dxf files either as an icon list or as a details grid
' with optional preview thumbnails and drawing properties. Accept adds the chosen full paths to
' AppSupport.OpnCol and closes the form. FileListFill rebuilds whichever view is active when the
' form is shown, when the folder changes and when a non-Settings tab is picked; IsLoad and IsInit
' hold it off until Load has restored the saved settings. Load reads the column toggles, preview
' scale, splitter width and last tab from values stored under ObjKey, and FormClosing writes them
' back. Picking an item in the list view fills a side panel with that file's thumbnail, version,
' size, date and properties.
Imports Teigha.DatabaseServices
Imports System.IO
Public Class DwgOpen
    Private LstPth As String
    ''' <summary>
    ''' Tab caption read at Load and used there to pick the starting tab page.
    ''' </summary>
    Private LstPag As String
    ''' <summary>
    ''' IsInit and IsLoad both start True and are cleared only at the end of MainForm_Load. While
    ''' either is True, FileListFill returns at once and DirTre_PathSelected skips it, so events
    ''' raised while Load restores controls start no folder scan.
    ''' </summary>
    Private IsInit As Boolean = True
    Private IsLoad As Boolean = True
    ''' <summary>
    ''' Names the section under "ToolPac" that holds this form's saved settings; it is also the
    ''' topic key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "DwgOpnFil"
    ''' <summary>
    ''' Collects paths only from the tab being shown. On any other tab, such as Settings, nothing is
    ''' added, but the form still closes.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim ObjCnt As Short, DrwCnt As Integer
        Select Case OptTab.SelectedTab.Text
            Case "List"
                For ObjCnt = 0 To LstVue.SelectedItems.Count - 1
                    ' The full path is the folder, a separator, then the displayed file name.
                    AppSupport.OpnCol.Add(DirTre.Path & "/" & LstVue.SelectedItems(ObjCnt).Text)
                Next
            Case "Details"
                ' Walks every grid row and tests Selected, so paths are added in grid row order
                ' rather than in the order the rows were clicked.
                For DrwCnt = 0 To FilGrd.Rows.Count - 1
                    If FilGrd.Rows(DrwCnt).Selected Then
                        ' The "_Name" cell holds the bare file name written by FileListFill, so
                        ' the path is built the same way as in the List case.
                        AppSupport.OpnCol.Add(DirTre.Path & "/" & FilGrd.Item("_Name", DrwCnt).Value)
                    End If
                Next
        End Select
        Me.Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub DirTre_PathSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DirTre.PathSelected
        If Not IsInit Then
            FileListFill()
        End If
    End Sub
    ''' <summary>
    ''' Returns True if any of the twelve property column toggles is checked. FileListFill calls it
    ''' once per refill so it can skip reading drawing properties entirely when none of those
    ''' columns will be shown.
    ''' </summary>
    Private Function DoPropCheck() As Boolean
        Dim ChrChk As Boolean = False
        If TitTog.Checked Then ChrChk = True
        If SubTog.Checked Then ChrChk = True
        If AutTog.Checked Then ChrChk = True
        If KeyTog.Checked Then ChrChk = True
        If ComTog.Checked Then ChrChk = True
        If HypTog.Checked Then ChrChk = True
        If CreTog.Checked Then ChrChk = True
        If ModTog.Checked Then ChrChk = True
        If SavTog.Checked Then ChrChk = True
        If RevTog.Checked Then ChrChk = True
        If EdtTog.Checked Then ChrChk = True
        If CusTog.Checked Then ChrChk = True
        DoPropCheck = ChrChk
    End Function
    Private Sub FileListFill()
        ' Does nothing until MainForm_Load has finished restoring settings.
        If IsLoad = False And IsInit = False Then
            ' A tree selection that is not an existing folder leaves the current list or grid
            ' untouched rather than clearing it.
            If IO.Directory.Exists(DirTre.Path) Then
                ' Start time, used only for the timing echo at the end.
                Dim StrTim As Date = Now
                Dim DirInf As DirectoryInfo = New DirectoryInfo(DirTre.Path), DwgFnd As Integer
                Dim FilInf As FileInfo, FilLst() As FileInfo
                Dim FrmSiz As Single, GetPrp As Boolean
                Dim DrwCnt As Integer
                Dim PrvImg As Bitmap, BmpImg As Bitmap, GrfObj As Graphics
                Dim DwgPrp As DsProps
                Dim DrwCus As String, ObjCnt As Short, FilTim As Date
                Dim FilTms As TimeSpan, Suplst As List(Of String)
                ' Supported types are stored as lower-case "*.ext" patterns. A file matches when
                ' "*" plus its lower-cased extension is in the list, so "Plan.DWG" gives "*.dwg"
                ' and matches, while "Plan.bak" gives "*.bak" and is skipped.
                Suplst = New List(Of String)({"*.dwg", "*.dwt", "*.dxf"})
                Select Case OptTab.SelectedTab.Text
                    Case "List"
                        LstVue.Items.Clear()
                        For Each FilInf In DirInf.GetFiles("*.*")
                            If Suplst.Contains("*" & FilInf.Extension.ToLower) Then
                                If FilInf.Extension.ToUpper = ".DWG" Then
                                    If VerIco.Checked Then
                                        ' The image key is "AC" plus the two-digit value from
                                        ' DwgVersInt, so a result of 5 gives "AC05". With VerIco
                                        ' off, every .dwg file shares the key "ACUN" and the file
                                        ' is not opened for its version.
                                        LstVue.Items.Add(FilInf.Name, "AC" & DwgVersInt(FilInf.FullName).ToString("00"))
                                    Else
                                        LstVue.Items.Add(FilInf.Name, "ACUN")
                                    End If
                                Else
                                    ' Templates and DXF files take "AC" plus the three letters
                                    ' after the dot, keeping the file's own casing, so "a.dxf"
                                    ' gives "ACdxf".
                                    LstVue.Items.Add(FilInf.Name, "AC" & FilInf.Extension.Substring(1, 3))
                                End If
                            End If
                        Next
                    Case "Details"
                        ' A first pass counts supported files so the grid can be given exactly
                        ' that many rows up front. The count is also the divisor for the progress
                        ' bar.
                        DwgFnd = 0
                        FilLst = DirInf.GetFiles("*.*")
                        For Each FilInf In FilLst
                            If Suplst.Contains("*" & FilInf.Extension.ToLower) Then
                                DwgFnd += 1
                            End If
                        Next
                        ' Cleared even when no supported files are found, so an empty folder shows
                        ' an empty grid.
                        FilGrd.Rows.Clear()
                        If DwgFnd > 0 Then
                            FilGrd.Rows.Add(DwgFnd)
                            DrwCnt = 0
                            FilGrd.SuspendLayout()
                            ' Column visibility is re-applied from the toggles on every refill, so
                            ' a change on the Settings tab shows up the next time a view tab is
                            ' selected.
                            FilGrd.Columns("_Preview").Visible = PrvTog.Checked
                            FilGrd.Columns("_Size").Visible = SizTog.Checked
                            FilGrd.Columns("_Date").Visible = DatTog.Checked
                            FilGrd.Columns("_Version").Visible = VerTog.Checked
                            FilGrd.Columns("_Title").Visible = TitTog.Checked
                            FilGrd.Columns("_Subject").Visible = SubTog.Checked
                            FilGrd.Columns("_Author").Visible = AutTog.Checked
                            FilGrd.Columns("_Keywords").Visible = KeyTog.Checked
                            FilGrd.Columns("_Comments").Visible = ComTog.Checked
                            FilGrd.Columns("_Hyperlink").Visible = HypTog.Checked
                            FilGrd.Columns("_Created").Visible = CreTog.Checked
                            FilGrd.Columns("_Modified").Visible = ModTog.Checked
                            FilGrd.Columns("_SavedBy").Visible = SavTog.Checked
                            FilGrd.Columns("_Revision").Visible = RevTog.Checked
                            FilGrd.Columns("_EditTime").Visible = EdtTog.Checked
                            FilGrd.Columns("_Custom").Visible = CusTog.Checked
                            ' PrvScl.Text is converted implicitly to Single, so it must hold a
                            ' number. Load gives it "0.3" when nothing has been saved.
                            FrmSiz = PrvScl.Text
                            GetPrp = DoPropCheck()
                            For Each FilInf In FilLst
                                If Suplst.Contains("*" & FilInf.Extension.ToLower) Then
                                    If PrvTog.Checked Then
                                        ' DXF files get a blank 1x1 bitmap instead of a thumbnail;
                                        ' DwgThumbImage is called only for the other two types.
                                        If Path.GetExtension(FilInf.FullName.ToUpper) <> ".DXF" Then
                                            PrvImg = DwgThumbImage(FilInf.FullName)
                                            ' The thumbnail is disposed when this block ends, so
                                            ' the grid is always handed its own Bitmap: a copy at
                                            ' scale 1, or a new resized bitmap otherwise. A
                                            ' Nothing result leaves the preview cell empty.
                                            Using PrvImg
                                                If PrvImg IsNot Nothing Then
                                                    If FrmSiz = 1 Then
                                                        FilGrd.Item("_Preview", DrwCnt).Value = New Bitmap(PrvImg)
                                                    Else
                                                        ' Scales both sides by FrmSiz. A 180x120 thumbnail
                                                        ' at the default 0.3 becomes 54x36.
                                                        BmpImg = New Bitmap(CInt(PrvImg.Width * FrmSiz), CInt(PrvImg.Height * FrmSiz))
                                                        GrfObj = Graphics.FromImage(BmpImg)
                                                        Using GrfObj
                                                            GrfObj.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
                                                            ' Draws the whole source image into the whole target
                                                            ' bitmap, so the bilinear mode does the shrinking or
                                                            ' enlarging.
                                                            GrfObj.DrawImage(PrvImg, New Rectangle(0, 0, BmpImg.Width, BmpImg.Height), 0, 0, PrvImg.Width, PrvImg.Height, GraphicsUnit.Pixel)
                                                        End Using
                                                        FilGrd.Item("_Preview", DrwCnt).Value = BmpImg
                                                    End If
                                                End If
                                            End Using
                                        Else
                                            PrvImg = New Bitmap(1, 1)
                                            FilGrd.Item("_Preview", DrwCnt).Value = PrvImg
                                        End If
                                    End If
                                    FilGrd.Item("_Name", DrwCnt).Value = FilInf.Name
                                    ' Size is shown in whole kilobytes with thousands separators.
                                    ' A file of 2,560,000 bytes gives 2500 and shows "2,500KB",
                                    ' while a file under 512 bytes rounds to nothing and shows
                                    ' just "KB".
                                    FilGrd.Item("_Size", DrwCnt).Value = Format(FilInf.Length / 1024, "###,###,###") & "KB"
                                    FilGrd.Item("_Date", DrwCnt).Value = FilInf.LastWriteTime
                                    If VerTog.Checked Then
                                        FilGrd.Item("_Version", DrwCnt).Value = DwgVersStr(FilInf.FullName)
                                    End If
                                    ' If DwgPropDirect returns False, the property cells of this
                                    ' freshly added row stay empty.
                                    If GetPrp Then
                                        DwgPrp = New DsProps
                                        If DwgPropDirect(FilInf.FullName, DwgPrp) Then
                                            FilGrd.Item("_Title", DrwCnt).Value = DwgPrp.Title
                                            FilGrd.Item("_Subject", DrwCnt).Value = DwgPrp.Subject
                                            FilGrd.Item("_Author", DrwCnt).Value = DwgPrp.Author
                                            FilGrd.Item("_Keywords", DrwCnt).Value = DwgPrp.Keywords
                                            FilGrd.Item("_Comments", DrwCnt).Value = DwgPrp.Comments
                                            FilGrd.Item("_Hyperlink", DrwCnt).Value = DwgPrp.HyperlinkBase
                                            FilGrd.Item("_Created", DrwCnt).Value = DwgPrp.Created
                                            FilGrd.Item("_Modified", DrwCnt).Value = DwgPrp.Modified
                                            FilGrd.Item("_SavedBy", DrwCnt).Value = DwgPrp.LastSavedBy
                                            FilGrd.Item("_Revision", DrwCnt).Value = DwgPrp.RevisionNumber
                                            FilGrd.Item("_EditTime", DrwCnt).Value = DwgPrp.TotalEditingTime
                                            DrwCus = ""
                                            ' Custom entries are concatenated, with vbCr put
                                            ' before an entry whenever SupExtStrings.IsValid
                                            ' accepts the text built so far.
                                            If DwgPrp.Custom.Length > 0 Then
                                                For ObjCnt = 0 To DwgPrp.Custom.Length - 1
                                                    DrwCus &= IIf(SupExtStrings.IsValid(DrwCus), vbCr, "")
                                                    DrwCus &= DwgPrp.Custom(ObjCnt)
                                                Next
                                            End If
                                            FilGrd.Item("_Custom", DrwCnt).Value = DrwCus
                                        End If
                                    End If
                                    ' DrwCnt advances only for supported files, so it stays in
                                    ' step with the rows added earlier. With 12 files, the third
                                    ' one sets the bar to 25, and the bar is left at 100 when the
                                    ' loop ends.
                                    DrwCnt += 1
                                    ProBar.Value = (DrwCnt / DwgFnd) * 100.0
                                End If
                            Next
                            FilGrd.ResumeLayout()
                        End If
                End Select
                ' When a debugger is attached, the time taken by the refill is echoed to ActEdt in
                ' seconds with six decimals.
                If Debugger.IsAttached Then
                    FilTim = Now
                    FilTms = FilTim.Subtract(StrTim)
                    EchoString(ActEdt, FilTms.TotalSeconds.ToString("0.000000"), True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The side panel always describes the first selected item, even when several are selected.
    ''' </summary>
    Private Sub LstVue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstVue.SelectedIndexChanged
        If LstVue.SelectedItems.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            Dim FilPth As String = DirTre.Path & "/" & LstVue.SelectedItems.Item(0).Text, W() As String
            If File.Exists(FilPth) Then
                ' The thumbnail is drawn into a new bitmap so PreImg owns an image that outlives
                ' this Using block. The old image is released only after the new one is assigned,
                ' so the picture box never holds a disposed image.
                Using UseBmp = DwgThumbImage(FilPth)
                    If UseBmp IsNot Nothing Then
                        Dim TmpImg As Bitmap, TmpBmp As Bitmap, NewIco As Graphics
                        TmpImg = New Bitmap(UseBmp)
                        TmpBmp = New Bitmap(TmpImg.Width, TmpImg.Height)

                        NewIco = Graphics.FromImage(TmpBmp)
                        NewIco.DrawImage(TmpImg, 0, 0)
                        NewIco.Dispose()
                        TmpImg.Dispose()
                        Dim OldImg As Image = PreImg.Image
                        PreImg.Image = TmpBmp
                        If OldImg IsNot Nothing Then OldImg.Dispose()
                        PreImg.Visible = True
                        NopLbl.Visible = False
                    Else
                        PreImg.Visible = False
                        NopLbl.Visible = True
                    End If
                End Using
                FilVer.Text = DwgVersStr(FilPth)
                FilSiz.Text = Format(FileLen(FilPth) / 1024, "###,###,###") & "KB"
                Dim FchStr As String, SplGer() As String
                Dim FilSum As FileInfo, FilAtr As FileAttributes
                ' Assumes the date-time string puts the date first, then a space, then the time.
                ' FilTim gets all the text after the first space.
                FchStr = FileDateTime(FilPth).ToString
                SplGer = FchStr.Split(" "c)
                FilDat.Text = SplGer(0)
                FilTim.Text = String.Join(" ", SplGer, 1, SplGer.Length - 1)
                ' Custom rows are cleared before the properties are read, so a failed read leaves
                ' the table empty.
                CusLst.Rows.Clear()
                Dim DwgPrp As New DsProps
                If DwgPropDirect(FilPth, DwgPrp) Then
                    SumTit.Text = DwgPrp.Title
                    SumSub.Text = DwgPrp.Subject
                    SumAut.Text = DwgPrp.Author
                    SumKey.Text = DwgPrp.Keywords
                    SumCom.Text = DwgPrp.Comments
                    SumHyp.Text = DwgPrp.HyperlinkBase
                    StaCre.Text = DwgPrp.Created
                    StaMod.Text = DwgPrp.Modified
                    StaLas.Text = DwgPrp.LastSavedBy
                    StaRev.Text = DwgPrp.RevisionNumber
                    StaTot.Text = DwgPrp.TotalEditingTime
                    If DwgPrp.Custom.Length > 0 Then
                        Dim ObjCnt As Short
                        For ObjCnt = 0 To DwgPrp.Custom.Length - 1
                            ' Each custom entry is split at "=" into name and value, and only the
                            ' first two pieces are shown, so in "a=b=c" the value appears as "b".
                            W = DwgPrp.Custom(ObjCnt).Split("="c)
                            CusLst.Rows.Add(W(0), W(1))
                        Next
                    End If
                Else
                    SumTit.Text = ""
                    SumSub.Text = ""
                    SumAut.Text = ""
                    SumKey.Text = ""
                    SumCom.Text = ""
                    SumHyp.Text = ""
                    StaCre.Text = ""
                    StaMod.Text = ""
                    StaLas.Text = ""
                    StaRev.Text = ""
                    StaTot.Text = ""
                    CusLst.Rows.Clear()
                End If
                FilSum = My.Computer.FileSystem.GetFileInfo(FilPth)
                FilAtr = FilSum.Attributes
                ' Each checkbox reflects whether its flag bit is set in the file's attribute mask.
                FilHid.Checked = IIf((FilAtr And FileAttributes.Hidden) > 0, True, False)
                FilRon.Checked = IIf((FilAtr And FileAttributes.ReadOnly) > 0, True, False)
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Saves every view toggle, the preview scale and the splitter width on each close, so the next
    ''' Load restores them.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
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
        ' The Settings tab is never saved as the last page, so the dialog always reopens on a view
        ' that FileListFill can fill.
        If OptTab.SelectedTab.Text <> "Settings" Then
            RegPutValue("ToolPac", ObjKey, "LstPag", OptTab.SelectedTab.Text)
        End If
        ' Only a real folder path is kept. The tree's "Root" and paths without a separator are not
        ' saved.
        If DirTre.Path <> "Root" And InStr(DirTre.Path, IO.Path.DirectorySeparatorChar) > 0 Then
            RegPutValue("ToolPac", ObjKey, "WrkPth", DirTre.Path)
        End If
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When no value has been saved, the folder pane defaults to a quarter of the form width.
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
        EdtTog.Checked = RegGetValue("ToolPac", ObjKey, "EdtTog", False)
        CusTog.Checked = RegGetValue("ToolPac", ObjKey, "CusTog", False)
        PrvScl.Text = RegGetValue("ToolPac", ObjKey, "PrvScl", "0.3")
        VerIco.Checked = RegGetValue("ToolPac", ObjKey, "VerIco", True)
        ' The saved caption is used as the key into TabPages. The tab change fires while IsLoad is
        ' still True, so it triggers no scan; the first fill is left to MainForm_Shown.
        OptTab.SelectedTab = OptTab.TabPages(LstPag)
        IsLoad = False
        IsInit = False
        ' Sizes the progress bar once, since no Resize event has run with the final layout yet.
        MainForm_Resize(Nothing, Nothing)
        Cancel.Focus()
    End Sub
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ProBar.Width = StaStr.Width - 6
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Lets the form finish painting before the folder scan, which can be slow on large
        ' folders.
        DoEvents()
        FileListFill()
    End Sub
    Private Sub OptTab_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptTab.SelectedIndexChanged
        ' The Settings tab has no file view, so switching to it leaves the previous view's
        ' contents as they are.
        If OptTab.SelectedTab.Text <> "Settings" Then
            FileListFill()
        End If
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub PreImg_Click(sender As Object, e As EventArgs) Handles PreImg.Click

    End Sub
    Private Sub PrvCpy_Click(sender As Object, e As EventArgs) Handles PrvCpy.Click
        ' Needs a preview on screen and a selected list item, and acts on the first selected item.
        If PreImg.Image IsNot Nothing AndAlso LstVue.SelectedItems.Count > 0 Then
            Dim DrwNam As String = DirTre.Path & "/" & LstVue.SelectedItems(0).Text
            If File.Exists(DrwNam) Then
                ' Opens the drawing only when its version number from DwgVersInt does not exceed
                ' DwgVersMax; otherwise it warns the user.
                If DwgVersInt(DrwNam) <= DwgVersMax() Then
                    ' Reads the file into a fresh database opened without a default drawing and
                    ' with shared read access. The thumbnail is taken from that database, not from
                    ' the picture box, and the database is disposed when the block ends.
                    Using DwgDtb As New Database(False, True)
                        DwgDtb.ReadDwgFile(DrwNam, FileShare.Read, True, "")
                        Dim DwgThm As Bitmap = DwgDtb.ThumbnailBitmap
                        If DwgThm IsNot Nothing Then Clipboard.SetImage(DwgThm)
                    End Using
                Else
                    MsgBox("Skipped, Drawing Version Higher!", MsgBoxStyle.Exclamation, Me.Text)
                End If
            End If
        End If
    End Sub
End Class
