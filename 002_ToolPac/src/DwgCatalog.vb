' Builds a browsable HTML catalog of the .dwg files in the folder chosen in DirTre and shows it in
' WebWin, from which it can be printed, saved or sent to the clipboard, Excel or Word. Choosing a
' folder runs four steps in a fixed order. BuildImages renders preview PNGs into the temp folder
' and records them in ImgDic. BuildProperties reads drawing properties into PrpDic, but only when
' a property column is switched on. BuildFileList fills FilLst with every drawing selected, and
' BuildReport writes the HTML to TmpHtm and navigates WebWin to it. The IsInit flag silences
' report rebuilds while Load restores settings and while code changes the list selection. Settings
' are restored from the registry on Load and saved on closing, when the temporary files are also
' deleted unless RetBmp is checked.
#Region "Imports directives"

Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Text

#End Region 'Imports directives

Public Class DwgCatalog

#Region "Members"

    ''' <summary>
    ''' Full path of the single report file; Load points it at the temp folder, every BuildReport
    ''' overwrites it, and closing deletes it unless RetBmp is checked.
    ''' </summary>
    Private TmpHtm As String = ""
    Private LstPth As String = ""
    ''' <summary>
    ''' Starts True so the change events raised while Load assigns saved values to controls do not
    ''' build reports before the form is ready; Load sets it False as its last step. Code also
    ''' raises it briefly around bulk selection changes.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Every PNG written in this session, including ones replaced by later regenerations, so that
    ''' closing can delete all of them and not just those still referenced by ImgDic.
    ''' </summary>
    Private PngLst As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Maps a drawing's full path to the PNG of its most recent preview. Entries from earlier
    ''' folders are never removed, but they do no harm because lookups use full paths.
    ''' </summary>
    Private ImgDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps a drawing's full path to its properties. It is emptied on every BuildProperties call
    ''' and stays empty when no property column is checked, which BuildReport takes as the signal to
    ''' print placeholders.
    ''' </summary>
    Private PrpDic As Dictionary(Of String, SupExtEditor.DsProps) = New Dictionary(Of String, SupExtEditor.DsProps)
    ''' <summary>
    ''' Names of the property options. BuildProperties looks each one up by name in
    ''' OptMnu.DropDownItems, so each entry must match a menu item name exactly. MenuReact uses the
    ''' same list to tell property clicks apart from other options.
    ''' </summary>
    Private PrpLst As List(Of String) = New List(Of String) From {"ShoTit", "ShoSub", "ShoAut", "ShoKey", "ShoCom", "ShoLsb", "ShoRev", "ShoEdt", "ShoCre", "ShoMod", "ShoHyp", "ShoCus"}

    ''' <summary>
    ''' Per-file property text, reassigned for every row inside BuildReport's loop before it is
    ''' read, so no value carries over between drawings.
    ''' </summary>
    Private TitStr As String
    Private SubStr As String
    Private AutStr As String
    Private KeyStr As String
    Private ComStr As String
    Private LsbStr As String
    Private RevStr As String
    Private EdtStr As String
    Private CreStr As String
    Private ModStr As String
    Private HypStr As String
    Private CusStr As String

    ''' <summary>
    ''' Registry subkey for this form's own settings, also passed as the help topic key; the HTML
    ''' font, border, padding and size settings go under the shared AppGenSet key instead.
    ''' </summary>
    Private ObjKey As String = "DwgCatGen"

#End Region 'Members

#Region "Event Handlers"

    ''' <summary>
    ''' Changing the column count only changes the layout, so the cached previews and properties are
    ''' reused and only the report is rebuilt.
    ''' </summary>
    Private Sub ColCnt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ColCnt.SelectedIndexChanged

        If IsInit Then Return

        BuildReport()

    End Sub 'ColCnt_SelectedIndexChanged

    ''' <summary>
    ''' The order matters. BuildReport reads ImgDic and PrpDic and walks FilLst's selected items, so
    ''' all three must be refreshed for the new folder before it runs. BuildFileList also leaves
    ''' IsInit False, so the final BuildReport is not skipped.
    ''' </summary>
    Private Sub DirTre_PathSelected(sender As Object, e As EventArgs) Handles DirTre.PathSelected

        If IsInit Then Return

        BuildImages()
        BuildProperties()
        BuildFileList()
        BuildReport()

    End Sub 'DirTre_PathSelected

    Private Sub FilAll_Click(sender As Object, e As EventArgs) Handles FilAll.Click

        ' Selecting items one by one raises FilLst_SelectedValueChanged for each item; raising
        ' IsInit turns those events into no-ops so the report is built once afterwards instead of
        ' once per file.
        IsInit = True
        SupGenForms.SelectAll(FilLst)
        IsInit = False

        BuildReport()

    End Sub 'FilAll_Click

    Private Sub FilInv_Click(sender As Object, e As EventArgs) Handles FilInv.Click

        ' The same IsInit guard as in FilAll_Click, so inverting the selection of N files costs
        ' one rebuild instead of N.
        IsInit = True
        SupGenForms.SelectInvert(FilLst)
        IsInit = False

        BuildReport()

    End Sub 'FilInv_Click

    Private Sub FilLst_SelectedValueChanged(sender As Object, e As EventArgs) Handles FilLst.SelectedValueChanged

        If IsInit Then Return

        BuildReport()

    End Sub 'FilLst_SelectedValueChanged

    Private Sub FilNon_Click(sender As Object, e As EventArgs) Handles FilNon.Click

        IsInit = True
        ' ClearSelected can raise the selection event as well, so it is guarded the same way
        ' before the single rebuild below.
        FilLst.ClearSelected()
        IsInit = False

        BuildReport()

    End Sub 'FilNon_Click

    Private Sub HtmBrd_CheckedChanged(sender As Object, e As EventArgs) Handles HtmBrd.CheckedChanged

        If IsInit Then Return

        BuildReport()

    End Sub 'HtmBrd_CheckedChanged

    ''' <summary>
    ''' Rebuilds when the font changes; the font name is placed in every font tag of the report.
    ''' </summary>
    Private Sub HtmNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmFnt.SelectedIndexChanged

        If IsInit Then Return

        BuildReport()

    End Sub 'HtmNam_SelectedIndexChanged

    Private Sub HtmPad_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmPad.SelectedIndexChanged

        If IsInit Then Return

        BuildReport()

    End Sub 'HtmPad_SelectedIndexChanged

    Private Sub HtmSiz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmSiz.SelectedIndexChanged

        If IsInit Then Return

        BuildReport()

    End Sub 'HtmSiz_SelectedIndexChanged

    ''' <summary>
    ''' Persists every option for the next Load, which reads the same names with its own defaults.
    ''' The splitter is saved as Panel1's width and restored as SplitterDistance.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmBrd", HtmBrd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmFnt", HtmFnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmPad", HtmPad.Text)
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "HtmSiz", HtmSiz.Text)

        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ColCnt", ColCnt.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SclFac", SclFac.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoBmp", ShoBmp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoVer", ShoVer.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoSiz", ShoSiz.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoDat", ShoDat.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoTim", ShoTim.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoTit", ShoTit.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoSub", ShoSub.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoAut", ShoAut.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoKey", ShoKey.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoCom", ShoCom.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoLsb", ShoLsb.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoRev", ShoRev.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoEdt", ShoEdt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoCre", ShoCre.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoMod", ShoMod.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoHyp", ShoHyp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ShoCus", ShoCus.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "RetBmp", RetBmp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "InvBmp", InvBmp.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        ' Temporary output is kept when RetBmp is checked, for example so a saved report can still
        ' find its images. Otherwise every PNG ever listed and the report file are removed.
        ' File.Delete does nothing for a path that does not exist, so repeated or never-written
        ' entries are harmless.
        If Not RetBmp.Checked Then
            For Each PngStr As String In PngLst
                File.Delete(PngStr)
            Next
            File.Delete(TmpHtm)

        End If

    End Sub 'MainForm_FormClosing

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' This fires even when a child control has focus because Load sets KeyPreview, so the form
        ' sees keys first.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub 'MainForm_KeyDown

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Offers layouts from 1 to 20 columns; BuildReport treats "1" as the tabular layout with a
        ' header row and any other value as a grid of cards.
        For i1 As Integer = 1 To 20
            ColCnt.Items.Add(i1.ToString)
        Next

        For Each FamDat As FontFamily In FontFamily.Families
            HtmFnt.Items.Add(FamDat.Name)
        Next

        HtmBrd.Checked = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmBrd", False)
        HtmFnt.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmFnt", "Arial")
        HtmPad.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmPad", "2")
        ' The size default is the full display text; BuildReport uses only its first character, so
        ' "2 (10 pt)" becomes font size 2.
        HtmSiz.Text = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "HtmSiz", "2 (10 pt)")

        ColCnt.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ColCnt", "1")
        SclFac.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SclFac", "0.5")
        ShoBmp.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoBmp", True)
        ShoVer.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoVer", True)
        ShoSiz.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoSiz", True)
        ShoDat.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoDat", True)
        ShoTim.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoTim", True)
        ShoTit.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoTit", False)
        ShoSub.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoSub", False)
        ShoAut.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoAut", False)
        ShoKey.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoKey", False)
        ShoCom.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoCom", False)
        ShoLsb.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoLsb", False)
        ShoRev.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoRev", False)
        ShoEdt.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoEdt", False)
        ShoCre.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoCre", False)
        ShoMod.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoMod", False)
        ShoHyp.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoHyp", False)
        ShoCus.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ShoCus", False)
        RetBmp.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "RetBmp", False)
        InvBmp.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "InvBmp", False)
        ' Using the current panel width as the default keeps the designer layout on first run.
        VerSpl.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        ' GetTempPath ends with a directory separator, so plain concatenation gives a valid file
        ' path.
        TmpHtm = System.IO.Path.GetTempPath & "tempfile.htm"

        Me.KeyPreview = True

        ' Cleared last so that none of the assignments above trigger a report build.
        IsInit = False

    End Sub 'MainForm_Load

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Lets the form paint before a possibly long preview and property pass starts.
        SupGenSystem.DoEvents()

        ' Builds the catalog at startup only if the tree already points at an existing folder;
        ' otherwise the window stays empty until a folder is picked.
        If Directory.Exists(DirTre.Path) Then
            DirTre_PathSelected(Nothing, Nothing)
        End If

    End Sub 'MainForm_Shown

    ''' <summary>
    ''' Handles every display option. The preview option regenerates all previews. A property option
    ''' reads properties only when PrpDic is empty, so once they are loaded, toggling other property
    ''' columns reuses the cache. sender is an Object, so sender.Name is resolved late-bound at run
    ''' time.
    ''' </summary>
    Private Sub MenuReact(sender As Object, e As EventArgs) Handles _
            ShoBmp.Click, ShoVer.Click, ShoDat.Click, ShoTim.Click, ShoSiz.Click,
            ShoTit.Click, ShoSub.Click, ShoAut.Click, ShoKey.Click, ShoCom.Click,
            ShoLsb.Click, ShoRev.Click, ShoEdt.Click, ShoCre.Click, ShoMod.Click,
            ShoHyp.Click, ShoCus.Click

        If sender.Name = "ShoBmp" Then
            BuildImages()
        ElseIf PrpLst.Contains(sender.Name) Then
            ' If PrpDic is empty and every property option is still off, BuildProperties reads
            ' nothing and the report shows no property data.
            If PrpDic.Count = 0 Then
                BuildProperties()
            End If
        End If

        BuildReport()

    End Sub 'MenuReact

    ''' <summary>
    ''' A new scale makes every cached PNG the wrong size, so previews are rendered again before the
    ''' rebuild.
    ''' </summary>
    Private Sub SclFac_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SclFac.SelectedIndexChanged

        If IsInit Then Return

        WebWin.Focus()

        BuildImages()
        BuildReport()

    End Sub 'SclFac_SelectedIndexChanged

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub 'ShoHlp_Click

    ''' <summary>
    ''' The toolbar handlers act on whatever page WebWin currently shows, which is the last report
    ''' written to TmpHtm.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub 'TbrCpy_Click

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub 'TbrExl_Click

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        WebWin.ShowPrintDialog()
    End Sub 'TbrPrt_Click

    Private Sub TbrPre_Click(sender As Object, e As EventArgs) Handles TbrPre.Click
        WebWin.ShowPrintPreviewDialog()
    End Sub 'TbrPre_Click

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub 'TbrSav_Click

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub 'TbrWrd_Click

    Private Sub InvBmp_Click(sender As Object, e As EventArgs) Handles InvBmp.Click
        ' Inverting only makes sense for previews already rendered; with none cached the report is
        ' rebuilt without rendering any.
        If ImgDic.Count > 0 Then BuildImages()
        BuildReport()
    End Sub 'InvBmp_Click

#End Region 'Event Handlers

#Region "Methods"

    ''' <summary>
    ''' Renders one PNG per drawing in the folder when previews are on, and always reports progress
    ''' per file. A drawing whose render throws or returns Nothing is skipped silently and keeps any
    ''' earlier ImgDic entry.
    ''' </summary>
    Private Sub BuildImages()

        Dim ObjCnt As Integer = 0
        ' The scale is parsed once and cached in Tag; non-numeric text makes CDbl throw here,
        ' before any file is touched.
        SclFac.Tag = CDbl(SclFac.Text)
        Dim filstr() As String = System.IO.Directory.GetFiles(DirTre.Path, "*.dwg")

        StaLab.Text = "(" & filstr.Length.ToString & ") Drawings"
        SelFol.Text = DirTre.Path
        ' A second-resolution timestamp shared by this pass; each PNG name is this stamp plus the
        ' file's four-digit index, so the third drawing gets the stamp followed by "0002". Each
        ' pass writes new names rather than overwriting old files.
        Dim TmpStr As String = DateTime.Now.ToString("yyyyMMddHHmmss")

        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Generating Previews:", filstr.Length)

        For Each sx As String In filstr
            Dim fnamestr As String = System.IO.Path.GetFileNameWithoutExtension(sx)
            ' ObjCnt advances for every file, even when previews are off, so a file's number
            ' always matches its position in the listing.
            Dim bmpstr As String = TmpStr & Format(ObjCnt, "0000")

            If ShoBmp.Checked Then

                Try

                    Dim bx1 As Bitmap = SupExtEditor.DwgBitmap(sx, CSng(SclFac.Tag))

                    If bx1 IsNot Nothing Then

                        ' Inversion is applied to the bitmap before saving, so the PNG on disk is
                        ' the inverted image.
                        If InvBmp.Checked Then SupGenImage.Negative(bx1)

                        Dim pngstr As String = System.IO.Path.GetTempPath() & bmpstr & ".png"
                        bx1.Save(pngstr, ImageFormat.Png)

                        If Not ImgDic.ContainsKey(sx) Then
                            ImgDic.Add(sx, pngstr)
                        Else
                            ' A regenerated preview replaces the old mapping; the old PNG stays on
                            ' disk and in PngLst until closing.
                            ImgDic.Item(sx) = pngstr
                        End If

                        PngLst.Add(pngstr)
                    End If

                    ' Disposal happens after Save so the image data is written before the bitmap
                    ' is released.
                    If bx1 IsNot Nothing Then bx1.Dispose()

                Catch ex As Exception

                End Try

            End If

            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            ObjCnt += 1
        Next

        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

    End Sub 'BuildImages

    ''' <summary>
    ''' Lists bare file names, so BuildReport must recombine them with DirTre.Path to find the cache
    ''' entries. IsInit keeps each SetSelected call from firing a rebuild.
    ''' </summary>
    Private Sub BuildFileList()

        IsInit = True
        FilLst.Items.Clear()
        Dim filstr() As String = System.IO.Directory.GetFiles(DirTre.Path, "*.dwg")

        For Each sx As String In filstr
            Dim flstr As String = Path.GetFileName(sx)
            FilLst.Items.Add(flstr)
            ' Every drawing starts selected, so a fresh folder shows all files in the report.
            FilLst.SetSelected(FilLst.Items.Count - 1, True)
        Next
        IsInit = False

    End Sub 'BuildFileList

    ''' <summary>
    ''' Reads properties for every drawing, but only if at least one property column is switched on.
    ''' Clearing PrpDic first means a later Add cannot hit a duplicate key, since GetFiles yields
    ''' each path once.
    ''' </summary>
    Private Sub BuildProperties()

        Dim PrpSel As Boolean = False

        PrpDic.Clear()

        For Each Win32PropID As String In PrpLst
            ' The loop stops at the first checked option; one is enough to justify reading all
            ' properties, since they arrive together per file.
            If DirectCast(OptMnu.DropDownItems(Win32PropID), ToolStripMenuItem).Checked Then
                PrpSel = True
                Exit For
            End If
        Next

        If PrpSel Then

            Dim filstr() As String = Directory.GetFiles(DirTre.Path, "*.dwg")
            StaLab.Text = "(" + filstr.Length.ToString + ") Drawings"

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Reading Properties:", filstr.Length)

            For Each sx As String In filstr

                Dim dsprops As SupExtEditor.DsProps = Nothing
                ' DwgPropDirect fills dsprops through its reference argument; the result is stored
                ' as returned, keyed by full path.
                SupExtEditor.DwgPropDirect(sx, dsprops)
                PrpDic.Add(sx, dsprops)
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        End If

    End Sub 'BuildProperties

    ''' <summary>
    ''' Rebuilds the whole page from the current options and selection, writes it to TmpHtm and
    ''' waits for WebWin to finish loading. The string fragments below open and close the font and
    ''' cell tags shared by headers, images and data cells, so every text cell uses the chosen font
    ''' and size.
    ''' </summary>
    Private Sub BuildReport()
        If IsInit Then Return
        ' HtmSiz.Text.Substring(0, 1) keeps only the leading digit of the size entry; an empty
        ' entry would make Substring throw.
        Dim TxtStr As String = "<font face='" & HtmFnt.Text & "' size='" & HtmSiz.Text.Substring(0, 1) & "'>"
        Dim FntEnd As String = "</font>"
        Dim ThdStr As String = "<th>" & TxtStr
        Dim TheStr As String = FntEnd & "</th>"
        Dim TdStr As String = "<td align='center'><img border='0' src='"
        Dim CerStr As String = "'></td>"
        Dim CdrStr As String = "<td align='right' valign='top'>" & TxtStr
        Dim CdlStr As String = "<td valign='top'>" & TxtStr
        Dim CdeStr As String = FntEnd & "</td>"

        Dim ReportText As New StringBuilder(100000)
        ReportText.Append("<html><body>")

        ReportText.Append("<title>Drawing Catalog</title>")
        ReportText.Append("<div align='center'>")

        ReportText.Append(TxtStr & "<b>Drawing Catalog</b>" & FntEnd & "<br>")
        ' The heading shows the time of this build, so every rebuild refreshes it.
        ReportText.Append(TxtStr & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & FntEnd & "<br>")

        ' The folder path is HTML-encoded so characters such as & in folder names display
        ' literally.
        ReportText.Append(TxtStr & "<b>" & WebUtility.HtmlEncode(DirTre.Path) & "</b>" & FntEnd & "<br>")

        ReportText.Append(TxtStr & "(" & FilLst.SelectedItems.Count.ToString & ") Drawings" & FntEnd & "<br>")

        ' With nothing selected, the page holds only the heading lines and no table.
        If FilLst.SelectedItems.Count > 0 Then

            Dim PgeCnt As Integer = 0

            ColCnt.Tag = CInt(ColCnt.Text)
            If ColCnt.Text <> "1" Then
                ReportText.Append("<br>")
            End If
            ' CInt(True) is -1 in Visual Basic, so Math.Abs turns a checked border box into
            ' border='1' and an unchecked one into '0'.
            ReportText.Append("<table style='border-collapse: collapse' border='" & Math.Abs(CInt(HtmBrd.Checked)) & "' bordercolor='#000000' cellpadding='" & HtmPad.Text & "'>")

            ' The single-column layout is a table with one header cell per enabled option; the
            ' order here must match the order of data cells appended per row below.
            If ColCnt.Text = "1" Then

                ReportText.Append("<tr>")

                If ShoBmp.Checked Then
                    ReportText.Append(ThdStr & "Preview" & TheStr)
                End If

                ReportText.Append(ThdStr & "File" & TheStr)

                If ShoVer.Checked Then
                    ReportText.Append(ThdStr & "Vers" & TheStr)
                End If

                If ShoSiz.Checked Then
                    ReportText.Append(ThdStr & "Size" & TheStr)
                End If

                If ShoDat.Checked Then
                    ReportText.Append(ThdStr & "Date" & TheStr)
                End If

                If ShoTim.Checked Then
                    ReportText.Append(ThdStr & "Time" & TheStr)
                End If

                If ShoTit.Checked Then
                    ReportText.Append(ThdStr & "Title" & TheStr)
                End If

                If ShoSub.Checked Then
                    ReportText.Append(ThdStr & "Subject" & TheStr)
                End If

                If ShoAut.Checked Then
                    ReportText.Append(ThdStr & "Author" & TheStr)
                End If

                If ShoKey.Checked Then
                    ReportText.Append(ThdStr & "Keywords" & TheStr)
                End If

                If ShoCom.Checked Then
                    ReportText.Append(ThdStr & "Comments" & TheStr)
                End If

                If ShoLsb.Checked Then
                    ReportText.Append(ThdStr & "Saved&nbsp;By" & TheStr)
                End If

                If ShoRev.Checked Then
                    ReportText.Append(ThdStr & "Revision" & TheStr)
                End If

                If ShoEdt.Checked Then
                    ReportText.Append(ThdStr & "Edit&nbsp;Time" & TheStr)
                End If

                If ShoCre.Checked Then
                    ReportText.Append(ThdStr & "Created" & TheStr)
                End If

                If ShoMod.Checked Then
                    ReportText.Append(ThdStr & "Modified" & TheStr)
                End If

                If ShoHyp.Checked Then
                    ReportText.Append(ThdStr & "Hyperlink&nbsp;Base" & TheStr)
                End If

                If ShoCus.Checked Then
                    ReportText.Append(ThdStr & "Custom" & TheStr)
                End If

                ReportText.Append("</tr>")
                ReportText.Append("<br>")

            Else
                ReportText.Append("<tr>")
            End If

            Dim ObjCnt As Integer = 0

            For Each flstr As String In FilLst.SelectedItems

                ' The lookup key is rebuilt by combining the folder and file name. It must match the
                ' full paths that Directory.GetFiles returned when ImgDic and PrpDic were filled,
                ' or the image and properties are not found.
                Dim dwgstr As String = Path.Combine(DirTre.Path, flstr)
                Dim pngstr As String = ""
                If ShoBmp.Checked AndAlso ImgDic.ContainsKey(dwgstr) Then
                    pngstr = ImgDic(dwgstr).Trim
                End If
                ' Only the file name is encoded here; the version, size and date strings come from
                ' the code and need no encoding.
                Dim fnamestr As String = WebUtility.HtmlEncode(Path.GetFileNameWithoutExtension(dwgstr))

                Dim verStr As String = SupExtEditor.DwgVersStr(dwgstr)
                ' FileLen is in bytes and is shown in kilobytes with group separators, so
                ' 2,560,000 bytes gives 2500 and prints as "2,500KB".
                Dim sizestr As String = Format(FileLen(dwgstr) / 1024, "###,###,###") & "KB"
                Dim fdat As Date = FileDateTime(dwgstr)
                Dim datstr As String = Format(fdat, "d")
                Dim timstr As String = Format(fdat, "t")

                ' When properties were never read, every property cell shows a non-breaking space
                ' so the table cells keep their borders and height.
                If PrpDic.Count > 0 Then
                    TitStr = WebUtility.HtmlEncode(PrpDic(dwgstr).Title)
                    SubStr = WebUtility.HtmlEncode(PrpDic(dwgstr).Subject)
                    AutStr = WebUtility.HtmlEncode(PrpDic(dwgstr).Author)
                    KeyStr = WebUtility.HtmlEncode(PrpDic(dwgstr).Keywords)
                    ComStr = WebUtility.HtmlEncode(PrpDic(dwgstr).Comments)
                    LsbStr = WebUtility.HtmlEncode(PrpDic(dwgstr).LastSavedBy)
                    RevStr = WebUtility.HtmlEncode(PrpDic(dwgstr).RevisionNumber)
                    EdtStr = WebUtility.HtmlEncode(PrpDic(dwgstr).TotalEditingTime)
                    CreStr = WebUtility.HtmlEncode(PrpDic(dwgstr).Created)
                    ModStr = WebUtility.HtmlEncode(PrpDic(dwgstr).Modified)
                    HypStr = WebUtility.HtmlEncode(PrpDic(dwgstr).HyperlinkBase)
                    CusStr = ""
                    ' Custom entries are joined into one cell. SupExtStrings.IsValid on the text
                    ' built so far decides whether a <br> separator goes in front of the next
                    ' entry.
                    If PrpDic(dwgstr).Custom IsNot Nothing AndAlso PrpDic(dwgstr).Custom.Length > 0 Then
                        For i1 As Integer = 0 To PrpDic(dwgstr).Custom.Length - 1
                            CusStr &= IIf(SupExtStrings.IsValid(CusStr), "<br>", "")
                            CusStr &= WebUtility.HtmlEncode(PrpDic(dwgstr).Custom(i1))
                        Next
                    End If
                Else
                    TitStr = "&nbsp;"
                    SubStr = "&nbsp;"
                    AutStr = "&nbsp;"
                    KeyStr = "&nbsp;"
                    ComStr = "&nbsp;"
                    LsbStr = "&nbsp;"
                    RevStr = "&nbsp;"
                    EdtStr = "&nbsp;"
                    CreStr = "&nbsp;"
                    ModStr = "&nbsp;"
                    HypStr = "&nbsp;"
                    CusStr = "&nbsp;"
                End If

                ObjCnt += 1

                ' The value tested here is the combo text, so the single-column layout appears
                ' only when the text is exactly "1".
                If ColCnt.Text = "1" Then

                    ReportText.Append("<tr>")

                    If ShoBmp.Checked Then
                        ReportText.Append(IIf(SupExtStrings.IsValid(pngstr), TdStr & pngstr & CerStr, "<td>&nbsp;</td>"))
                    End If

                    ReportText.Append(CdlStr & fnamestr & CdeStr)

                    If ShoVer.Checked Then
                        ReportText.Append(CdrStr & verStr & CdeStr)
                    End If

                    If ShoSiz.Checked Then
                        ReportText.Append(CdrStr & sizestr & CdeStr)
                    End If

                    If ShoDat.Checked Then
                        ReportText.Append(CdrStr & datstr & CdeStr)
                    End If

                    If ShoTim.Checked Then
                        ReportText.Append(CdrStr & timstr & CdeStr)
                    End If

                    If ShoTit.Checked Then
                        ReportText.Append(CdlStr & TitStr & CdeStr)
                    End If

                    If ShoSub.Checked Then
                        ReportText.Append(CdlStr & SubStr & CdeStr)
                    End If

                    If ShoAut.Checked Then
                        ReportText.Append(CdlStr & AutStr & CdeStr)
                    End If

                    If ShoKey.Checked Then
                        ReportText.Append(CdlStr & KeyStr & CdeStr)
                    End If

                    If ShoCom.Checked Then
                        ReportText.Append(CdlStr & ComStr & CdeStr)
                    End If

                    If ShoLsb.Checked Then
                        ReportText.Append(CdlStr & LsbStr & CdeStr)
                    End If

                    If ShoRev.Checked Then
                        ReportText.Append(CdlStr & RevStr & CdeStr)
                    End If

                    If ShoEdt.Checked Then
                        ReportText.Append(CdlStr & EdtStr & CdeStr)
                    End If

                    If ShoCre.Checked Then
                        ReportText.Append(CdlStr & CreStr & CdeStr)
                    End If

                    If ShoMod.Checked Then
                        ReportText.Append(CdlStr & ModStr & CdeStr)
                    End If

                    If ShoHyp.Checked Then
                        ReportText.Append(CdlStr & HypStr & CdeStr)
                    End If

                    If ShoCus.Checked Then
                        ReportText.Append(CdlStr & CusStr & CdeStr)
                    End If

                    ReportText.Append("</tr>")

                Else

                    ' PgeCnt counts the cards in the current row. It is reset when it reaches the
                    ' column count, and the row is then closed.
                    PgeCnt += 1

                    Dim tStr As String = ""

                    ' Each card gets an equal share of the width; with 3 columns 100/3 prints as
                    ' 33.3333333333333%.
                    tStr &= "<td align='center' valign='top' width='" & Format(100 / ColCnt.Tag, "") & "%'>"

                    If ShoBmp.Checked Then
                        tStr &= IIf(SupExtStrings.IsValid(pngstr), "<img border='0' src='" & pngstr & "'><br>", "")

                    End If

                    tStr &= TxtStr
                    tStr &= fnamestr & "<br>"

                    If ShoVer.Checked Then
                        tStr &= verStr & "<br>"
                    End If

                    If ShoSiz.Checked Then
                        tStr &= sizestr & "<br>"
                    End If

                    If ShoDat.Checked Then
                        tStr &= datstr & "<br>"
                    End If

                    If ShoTim.Checked Then
                        tStr &= timstr & "<br>"
                    End If

                    If ShoTit.Checked Then
                        tStr &= TitStr & "<br>"
                    End If

                    If ShoSub.Checked Then
                        tStr &= SubStr & "<br>"
                    End If

                    If ShoAut.Checked Then
                        tStr &= AutStr & "<br>"
                    End If

                    If ShoKey.Checked Then
                        tStr &= KeyStr & "<br>"
                    End If

                    If ShoCom.Checked Then
                        tStr &= ComStr & "<br>"
                    End If

                    If ShoLsb.Checked Then
                        tStr &= LsbStr & "<br>"
                    End If

                    If ShoRev.Checked Then
                        tStr &= RevStr & "<br>"
                    End If

                    If ShoEdt.Checked Then
                        tStr &= EdtStr & "<br>"
                    End If

                    If ShoCre.Checked Then
                        tStr &= CreStr & "<br>"
                    End If

                    If ShoMod.Checked Then
                        tStr &= ModStr & "<br>"
                    End If

                    If ShoHyp.Checked Then
                        tStr &= HypStr & "<br>"
                    End If

                    If ShoCus.Checked Then
                        tStr &= CusStr & "<br>"
                    End If

                    ' Each enabled line ends with <br>; the last one is trimmed (4 characters) so
                    ' the card has no empty line at the bottom.
                    If tStr.EndsWith("<br>") Then tStr = tStr.Substring(0, tStr.Length - 4)

                    ReportText.Append(tStr)
                    ReportText.Append(FntEnd)

                    ReportText.Append("</td>")

                    If PgeCnt = ColCnt.Tag Then
                        ReportText.Append("</tr>")
                        ' A new row is opened only if more selected files follow. With 5 files in
                        ' 2 columns, rows close after the 2nd and 4th cards, and the 5th card goes
                        ' into a row that is opened but never closed.
                        If ObjCnt < FilLst.SelectedItems.Count Then ReportText.Append("<tr>")
                        PgeCnt = 0
                    End If

                End If

            Next

            ReportText.Append("</table>")

        End If

        ReportText.Append("</div></body></html>")

        'Write report file
        Using sw As New StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
            ' The file is fully rewritten each time, so WebWin always loads a complete page rather
            ' than a mix of old and new output.
            sw.Write(ReportText.ToString)
            sw.Close()
        End Using

        'Open HTML page
        WebWin.SuspendLayout()
        WebWin.Navigate(TmpHtm)
        ' Navigate returns at once; pumping messages until IsBusy clears lets the page load before
        ' layout resumes and before any toolbar action can act on a half-loaded page.
        While WebWin.IsBusy = True
            SupGenSystem.DoEvents()
        End While
        WebWin.ResumeLayout()

    End Sub 'BuildReport

#End Region 'Methods

End Class 'DwgCatalog
