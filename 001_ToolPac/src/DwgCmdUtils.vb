' Provides the drawing-level commands: backing up open drawings to a chosen folder, saving and
' reopening named sets of drawings, batch format conversion, reopening backup files, stepping
' through a folder's drawings, copying drawing properties, clearing lock files and pulling another
' drawing's contents into the current one. The backup commands share the module-level BakFol,
' which is read from the registry on first use and replaced by BackupFol. CollectionSave and
' CollectionQuickSave go through SaveShared, which writes a two-line header and then one
' "path¦Model" line per drawing. SaveShared also records its target in the registry, where
' CollectionQuickLoad later reads it back. CollectionLoad, CollectionQuickLoad and
' CollectionAttach read that same format, skipping the header.
Imports System.IO

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows

Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Public Module DwgCmdUtils

    ''' <summary>
    ''' Cached backup folder. An empty value means it has not been read yet, so each backup command
    ''' retries the registry until a non-empty path is stored there.
    ''' </summary>
    Dim BakFol As String = ""

    ''' <summary>
    ''' Copies the active drawing's file on disk into the backup folder under the same file name,
    ''' replacing any earlier copy. What is copied is the last saved state, not unsaved edits.
    ''' </summary>
    Public Sub BackupCur()
        ' Loads the folder lazily so that a folder picked through BackupFol in this session, which
        ' sets BakFol directly, takes priority over the registry.
        If BakFol.Length = 0 Then
            BakFol = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "BakFol", "")
        End If
        ' Two separate messages tell an unset folder apart from one that no longer exists.
        If SupExtStrings.IsValid(BakFol) Then
            If Directory.Exists(BakFol) Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Backing up current drawing to [" & BakFol & "]", True)
                Dim NewNam As String
                Dim CurNam As String = SupExtEditor.FullName(SupExtEditor.ActEdt)
                NewNam = BakFol & "/" & Path.GetFileName(CurNam)
                ' File.Copy without overwrite throws if the target exists, so any earlier copy is
                ' deleted first. File.Delete does not throw when the file is missing. A drawing
                ' never saved has no file to copy.
                If File.Exists(CurNam) Then
                    File.Delete(NewNam)
                    File.Copy(CurNam, NewNam)
                End If
            Else
                MsgBox("Backup Folder Not Found", MsgBoxStyle.Exclamation, "ToolPac Drawing Backup")
                Exit Sub
            End If
        Else
            MsgBox("Backup Folder Undesignated", MsgBoxStyle.Exclamation, "ToolPac Drawing Backup")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same as BackupCur, but over every open drawing. A drawing with no file yet, such as an
    ''' unsaved new one, is skipped but still advances the progress bar.
    ''' </summary>
    Public Sub BackupAll()
        If BakFol.Length = 0 Then
            BakFol = SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "BakFol", "")
        End If
        If SupExtStrings.IsValid(BakFol) Then
            If Directory.Exists(BakFol) Then
                Dim NewNam As String = ""
                Dim OpnDrg As List(Of String) = SupExtEditor.Documents(SupExtEditor.ActEdt)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Backing up all open drawings to [" & BakFol & "]", True)
                ' The progress total is the number of open drawings, and the loop bumps once per
                ' drawing, so the bar always reaches its end.
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Backing Up", OpnDrg.Count)
                For Each CurNam As String In OpnDrg
                    NewNam = BakFol & "/" & Path.GetFileName(CurNam)
                    If File.Exists(CurNam) Then
                        File.Delete(NewNam)
                        File.Copy(CurNam, NewNam)
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next CurNam
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            Else
                MsgBox("Backup Folder Not Found", MsgBoxStyle.Exclamation, "ToolPac Drawing Backup")
                Exit Sub
            End If
        Else
            MsgBox("Backup Folder Undesignated", MsgBoxStyle.Exclamation, "ToolPac Drawing Backup")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick the backup folder, starting from the current one if set. Only OK updates
    ''' both the cache and the registry, so cancelling leaves the old folder in place.
    ''' </summary>
    Public Sub BackupFol()
        Dim DiaRes As System.Windows.Forms.DialogResult
        Dim FolDia As New System.Windows.Forms.FolderBrowserDialog
        FolDia.Description = "Designate Backup Folder"
        FolDia.ShowNewFolderButton = True
        If SupExtStrings.IsValid(BakFol) Then
            FolDia.SelectedPath = BakFol
        End If
        DiaRes = FolDia.ShowDialog()
        If DiaRes = System.Windows.Forms.DialogResult.OK Then
            BakFol = FolDia.SelectedPath
            SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "BakFol", BakFol)
        End If
    End Sub

    ''' <summary>
    ''' Attaches each drawing listed in a collection file to the active drawing as an xref and
    ''' reports success or failure for each one. A failure does not stop the remaining entries.
    ''' </summary>
    Public Sub CollectionAttach()
        Dim DiaBox As New System.Windows.Forms.OpenFileDialog
        Dim FilNam As String
        Dim LinBuf As String
        Dim LinAry() As String
        DiaBox.Filter = "Drawing File Collections (*.dfc)|*.dfc"
        DiaBox.Title = "Xref Attach Collection"
        If DiaBox.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FilNam = DiaBox.FileName
            If File.Exists(FilNam) Then
                Using FilStr As New StreamReader(FilNam, System.Text.Encoding.Default)
                    ' The first two reads discard the header lines ("ToolPac Drawing Set" and
                    ' "1.0") that SaveShared writes.
                    LinBuf = FilStr.ReadLine
                    LinBuf = FilStr.ReadLine
                    ' Peek returns -1 at end of stream, so the loop reads every remaining line. An
                    ' empty file or a header-only file attaches nothing.
                    Do While FilStr.Peek >= 0
                        LinBuf = FilStr.ReadLine
                        ' Only the first ¦-separated field, the drawing path, is used. The
                        ' trailing "Model" field written by SaveShared is ignored.
                        LinAry = LinBuf.Split((CChar("¦")))
                        If SupExtEditor.Attach(SupExtEditor.ActEdt, LinAry(0)) Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Attachment of [" & LinAry(0) & "] Succeeded.", True)
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Attachment of [" & LinAry(0) & "] Failed !!!", True)
                        End If
                    Loop
                    FilStr.Close()
                End Using
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens every drawing listed in a user-chosen collection file. Loading itself is done by
    ''' LoadShared.
    ''' </summary>
    Public Sub CollectionLoad()
        Dim DiaBox As New System.Windows.Forms.OpenFileDialog
        DiaBox.Filter = "Drawing File Collections (*.dfc)|*.dfc"
        DiaBox.Title = "Load Collection File"
        If DiaBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            LoadShared(DiaBox.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Writes the currently open drawings to a user-chosen collection file. That path also becomes
    ''' the one CollectionQuickLoad will use.
    ''' </summary>
    Public Sub CollectionSave()
        Dim DiaBox As New System.Windows.Forms.SaveFileDialog
        DiaBox.Filter = "Drawing File Collections (*.dfc)|*.dfc"
        DiaBox.Title = "Create Collection File"
        ' No overwrite prompt is shown, and SaveShared opens the file with append set to False, so
        ' an existing file of that name is replaced silently.
        DiaBox.OverwritePrompt = False
        If DiaBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveShared(DiaBox.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Reloads whichever collection file was saved last, whether by CollectionSave or
    ''' CollectionQuickSave, because SaveShared stores every target under LstSet. If no set was ever
    ''' saved, the empty default makes LoadShared do nothing.
    ''' </summary>
    Public Sub CollectionQuickLoad()
        LoadShared(SupExtRegistry.RegGetValue("ToolPac", "DwgColSet", "LstSet", ""))
    End Sub

    ''' <summary>
    ''' Always saves to a fixed file in the application's Data folder. After this call,
    ''' CollectionQuickLoad points to that file.
    ''' </summary>
    Public Sub CollectionQuickSave()
        SaveShared(My.Application.Info.DirectoryPath & "/Data/QuickSave.dfc")
    End Sub

    ''' <summary>
    ''' Batch-converts the selected files to one target format through the running application's COM
    ''' object. Each source is opened or imported as the active document, exported or saved as the
    ''' target, and then closed without saving.
    ''' </summary>
    Public Sub Convert()
        Dim DiaBox As New System.Windows.Forms.OpenFileDialog
        DiaBox.Filter = "All Supported Formats|*.dwg;*.dxf;*.sld;*.stl;*.wmf|AutoCAD Drawing Files (*.dwg)|*.dwg|Drawing Exchange Files (*.dxf)|*.dxf|Windows Metafiles (*.wmf)|*.wmf"
        DiaBox.Title = "Select Files"
        DiaBox.Multiselect = True
        If DiaBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' An empty keyword result, for example from a cancelled prompt, ends the command
            ' before any file is touched.
            Dim CvtTyp As String = AcdApp.PmtGetKeyWord("DS> Convert to ", "BMP DGN DWG DXF EPS WMF", "DWG", False)
            If SupExtStrings.IsValid(CvtTyp) Then
                Dim VerNum As String = ""
                Dim VerDwg As String = "R14 2000 2004 2007 2010"
                Dim VerDxf As String = "R12 2000 2004 2007 2010"
                ' Newer releases, judged by VersionNum, are offered more target version keywords
                ' for DWG and DXF.
                If SupExtEditor.VersionNum(SupExtEditor.ActEdt) >= 19.0 Then
                    VerDwg &= " 2010 2013"
                    VerDxf &= " 2010 2013"
                End If
                If SupExtEditor.VersionNum(SupExtEditor.ActEdt) >= 22.0 Then
                    VerDwg &= " 2018"
                    VerDxf &= " 2018"
                End If
                ' Only DGN, DWG and DXF ask for a version. For BMP, EPS and WMF, VerNum stays
                ' empty and is not used.
                If CvtTyp = "DGN" Then
                    VerNum = AcdApp.PmtGetKeyWord("DS> DGN Version ", "V7 V8", "", False)
                ElseIf CvtTyp = "DWG" Then
                    VerNum = AcdApp.PmtGetKeyWord("DS> DWG Version ", VerDwg, "2007", False)
                ElseIf CvtTyp = "DXF" Then
                    VerNum = AcdApp.PmtGetKeyWord("DS> DXF Version ", VerDxf, "2007", False)
                End If
                ' One progress step per selected file, including files that are skipped.
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing", DiaBox.FileNames.Length)
                ' Late-bound COM access to the live application. All the calls that start with "."
                ' inside this block go to that object.
                With Runtime.InteropServices.Marshal.GetActiveObject(SupExtEditor.ComAppString(SupExtEditor.ActEdt))
                    Dim ConDno As String
                    Dim BakPth As String
                    Dim BmpPth As String
                    Dim OpnFlg As Boolean
                    Dim CurExt As String
                    Dim ArgAry() As Double
                    Dim CurObj As Object
                    Dim SelKey As String
                    Dim SelSet As Object
                    Dim SldKey As String
                    Dim ApdKey As String
                    Dim WmfSet As Object
                    For Each CurPic As String In DiaBox.FileNames
                        ' The output path replaces the last three characters of the source path
                        ' with the target type in lower case. For example, C:\a\plan.dxf converted
                        ' to DWG gives C:\a\plan.dwg.
                        ConDno = Mid(CurPic, 1, Len(CurPic) - 3) & CvtTyp.ToLower
                        OpnFlg = False
                        ' CurExt is kept separately so that after opening, the code can still tell
                        ' whether the source was a DWG.
                        CurExt = CurPic.Substring(CurPic.Length - 3).ToUpper
                        Select Case CurPic.Substring(CurPic.Length - 3).ToUpper
                            Case "DWG"
                                ' A DWG is opened only if its file version number is no higher
                                ' than the running application's. Otherwise OpnFlg stays False and
                                ' the file is skipped.
                                If SupExtEditor.DwgVersInt(CurPic) <= SupExtEditor.VersionNum(SupExtEditor.ActEdt) Then
                                    .Documents.Open(CurPic)
                                    .Documents(Path.GetFileName(CurPic)).Activate()
                                    OpnFlg = True
                                End If
                            Case "DXF"
                                .Documents.Open(CurPic)
                                .Documents(Path.GetFileName(CurPic)).Activate()
                                OpnFlg = True
                            ' A WMF has no document of its own, so a new blank document is added
                            ' and the metafile is imported into it. ArgAry is a three-element
                            ' array of zeros passed as the import point.
                            Case "WMF"
                                .Documents.Add()
                                ReDim ArgAry(2)
                                .ActiveDocument.Import(CurPic, ArgAry, 1)
                                OpnFlg = True
                        End Select
                        If OpnFlg Then
                            ' Imported or DXF content is zoomed to extents. DoEvents then lets
                            ' pending application messages run before the export.
                            If CurExt <> "DWG" Then
                                .ZoomExtents()
                                SupGenSystem.DoEvents()
                            End If
                            ' When the output file already exists, the source file is first copied
                            ' next to itself with a .bak extension. For example, converting
                            ' plan.dwg to DWG overwrites plan.dwg itself, and plan.bak keeps the
                            ' previous copy.
                            If File.Exists(ConDno) Then
                                BakPth = Path.GetDirectoryName(CurPic) & "/" & Path.GetFileNameWithoutExtension(CurPic) & ".bak"
                                File.Delete(BakPth)
                                File.Copy(CurPic, BakPth)
                            End If
                            ' Each branch writes ConDno (or ConDno without its extension) from the
                            ' active document.
                            Select Case CvtTyp
                                Case "BMP"
                                    SelKey = SupExtDateTime.DateTimeKey()
                                    ' Selection sets need unique names, so a date-time key is
                                    ' used. The set is deleted after the export so that the name
                                    ' does not linger in the document.
                                    SelSet = .ActiveDocument.SelectionSets.Add(SelKey)
                                    SelSet.Select(5)
                                    ' Trims the four-character ".bmp" suffix, so Export receives
                                    ' the path without its extension, for example C:\a\plan.
                                    BmpPth = Mid(ConDno, 1, Len(ConDno) - 4)
                                    .ActiveDocument.Export(BmpPth, "BMP", SelSet)
                                    .ActiveDocument.SelectionSets.Item(SelKey).Delete()
                                Case "DGN"
                                    File.Delete(ConDno)
                                    .ActiveDocument.SendCommand("-DGNEXPORT" & vbCr & VerNum & vbCr & vbCr & vbCr & vbCr & vbCr)
                                Case "DWG"
                                    ' The version keyword picks the numeric file-type code given
                                    ' to SaveAs. A keyword with no case here, such as an empty
                                    ' VerNum, saves nothing for that file.
                                    Select Case VerNum
                                        Case "R14"
                                            .ActiveDocument.SaveAs(ConDno, 8)
                                        Case "2000"
                                            .ActiveDocument.SaveAs(ConDno, 12)
                                        Case "2004"
                                            .ActiveDocument.SaveAs(ConDno, 24)
                                        Case "2007"
                                            .ActiveDocument.SaveAs(ConDno, 36)
                                        Case "2010"
                                            .ActiveDocument.SaveAs(ConDno, 48)
                                        Case "2013"
                                            .ActiveDocument.SaveAs(ConDno, 60)
                                        Case "2018"
                                            .ActiveDocument.SaveAs(ConDno, 64)
                                    End Select
                                Case "DXF"
                                    Select Case VerNum
                                        Case "R12"
                                            .ActiveDocument.SaveAs(ConDno, 1)
                                        Case "R13"
                                            .ActiveDocument.SaveAs(ConDno, 5)
                                        Case "R14"
                                            .ActiveDocument.SaveAs(ConDno, 9)
                                        Case "2000"
                                            .ActiveDocument.SaveAs(ConDno, 13)
                                        Case "2004"
                                            .ActiveDocument.SaveAs(ConDno, 25)
                                        Case "2007"
                                            .ActiveDocument.SaveAs(ConDno, 37)
                                        Case "2010"
                                            .ActiveDocument.SaveAs(ConDno, 49)
                                        Case "2013"
                                            .ActiveDocument.SaveAs(ConDno, 61)
                                        Case "2018"
                                            .ActiveDocument.SaveAs(ConDno, 65)
                                    End Select
                                Case "EPS"
                                    ApdKey = SupExtDateTime.DateTimeKey()
                                    CurObj = .ActiveDocument.SelectionSets.Add(ApdKey)
                                    BmpPth = Mid(ConDno, 1, Len(ConDno) - 4)
                                    .ActiveDocument.Export(BmpPth, "EPS", CurObj)
                                    .ActiveDocument.SelectionSets.Item(ApdKey).Delete()
                                Case "WMF"
                                    SldKey = SupExtDateTime.DateTimeKey()
                                    WmfSet = .ActiveDocument.SelectionSets.Add(SldKey)
                                    WmfSet.Select(5)
                                    BmpPth = Mid(ConDno, 1, Len(ConDno) - 4)
                                    .ActiveDocument.Export(BmpPth, "WMF", WmfSet)
                            End Select
                            ' Closes the active document without saving, so the source file is
                            ' left untouched apart from any .bak copy made above.
                            .ActiveDocument.Close(False)
                            SupGenSystem.DoEvents()
                        End If
                        ' Progress moves forward for skipped files as well, keeping it in step
                        ' with ProgressInit's file count.
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next CurPic
                End With
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a .bak or .sv$ file back into a drawing by renaming it to a .dwg name, then opens it.
    ''' The backup file itself is renamed rather than copied.
    ''' </summary>
    Public Sub OpenBackup()
        Dim DiaBox As New System.Windows.Forms.OpenFileDialog
        Dim CurFil As String
        Dim CurFix As String
        Dim NewFil As String
        DiaBox.Filter = "All Supported Formats|*.bak;*.sv$|AutoCAD Drawing Backup Files (*.bak)|*.bak|AutoCAD Auto Save Files (*.sv$)|*.sv$"
        DiaBox.Title = "Select Drawing Backup File"
        If DiaBox.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            CurFil = DiaBox.FileName
            If SupExtStrings.IsValid(CurFil) Then
                NewFil = ""
                CurFix = CurFil
                ' Replaces the three-character extension with "dwg". For example, plan.bak gives
                ' plan.dwg.
                NewFil = SupExtStrings.Left(CurFix, Len(CurFix) - 3, "") & "dwg"
                ' If plan.dwg is already taken, the full name plus ".dwg" is tried instead, for
                ' example plan.bak.dwg.
                NewFil = IIf(File.Exists(NewFil), CurFix & ".dwg", NewFil)
                If Not File.Exists(NewFil) Then
                    ' RenameFile takes a bare file name, so the renamed file stays in the same
                    ' folder as the backup.
                    My.Computer.FileSystem.RenameFile(CurFix, Path.GetFileName(NewFil))
                    If Not SupExtEditor.DwgOpen(SupExtEditor.ActEdt, NewFil, True) Then
                        MsgBox("Drawing Failed to Open!", MsgBoxStyle.Exclamation, "ToolPac Open Backup")
                    End If
                Else
                    MsgBox("File: " & NewFil & " already exists, couldn't rename")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the next or previous drawing, in sorted path order, in the folder of the active
    ''' drawing, wrapping around at either end. Advance = 1 moves forward; any other value moves
    ''' backward.
    ''' </summary>
    Public Sub OpenMove(ByVal Advance As Integer)
        If SupExtStrings.IsValid(SupExtEditor.FullName(SupExtEditor.ActEdt)) Then
            If SupExtEditor.Titled(SupExtEditor.ActEdt) Then
                Dim CurDwg As String = SupExtEditor.Prefix(SupExtEditor.ActEdt)
                ' Only the top level of the folder is listed. Subfolders are not searched.
                Dim DwgAry() As String = Directory.GetFiles(CurDwg, "*.dwg", SearchOption.TopDirectoryOnly)
                If DwgAry.Length > 0 Then
                    ' The sort is an ordinal string sort of full paths, which sets the stepping
                    ' order.
                    Array.Sort(DwgAry)
                    ' IndexOf is an exact, case-sensitive match. If the active drawing's name
                    ' differs in case from the listed file, DwgIdx is -1: moving forward then
                    ' gives element 0, and moving backward gives the last element.
                    Dim DwgIdx As Integer = Array.IndexOf(DwgAry, SupExtEditor.FullName(SupExtEditor.ActEdt))
                    Dim OpnFil As String = ""
                    ' With three files [a, b, c] and the active drawing c, forward wraps to a.
                    ' With the active drawing a, backward wraps to c.
                    If Advance = 1 Then
                        If DwgIdx < DwgAry.Length - 1 Then
                            OpnFil = DwgAry(DwgIdx + 1)
                        Else
                            OpnFil = DwgAry(0)
                        End If
                    Else
                        If DwgIdx > 0 Then
                            OpnFil = DwgAry(DwgIdx - 1)
                        Else
                            OpnFil = DwgAry(DwgAry.Length - 1)
                        End If
                    End If
                    If SupExtStrings.IsValid(OpnFil) Then
                        Dim DocSet As List(Of String) = SupExtEditor.Documents(SupExtEditor.ActEdt)
                        ' A drawing that is already open is switched to instead of being opened a
                        ' second time.
                        If DocSet.Contains(OpnFil) Then
                            SupExtEditor.Activate(SupExtEditor.ActEdt, OpnFil)
                        Else
                            SupExtEditor.DwgOpen(SupExtEditor.ActEdt, OpnFil, True)
                        End If
                    End If
                End If
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current File is Untitled !!!", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the active drawing's summary properties to the clipboard as text lines. Each line has
    ''' a key, a ¦ separator and a value.
    ''' </summary>
    Public Sub PropsCopy()
        Dim CurDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim CurInf As New DatabaseSummaryInfoBuilder(CurDbs.SummaryInfo)
        Dim StrBld As New System.Text.StringBuilder()
        ' The first line is a format tag identifying the clipboard layout.
        StrBld.AppendLine("ClipVers¦DwgProps1")
        StrBld.AppendLine("Title¦" & CurInf.Title)
        StrBld.AppendLine("Subject¦" & CurInf.Subject)
        StrBld.AppendLine("Author¦" & CurInf.Author)
        StrBld.AppendLine("Keywords¦" & CurInf.Keywords)
        StrBld.AppendLine("Comments¦" & CurInf.Comments)
        StrBld.AppendLine("LastSavedBy¦" & CurInf.LastSavedBy)
        StrBld.AppendLine("RevisionNumber¦" & CurInf.RevisionNumber)
        StrBld.AppendLine("HyperlinkBase¦" & CurInf.HyperlinkBase)
        ' Custom properties follow the fixed fields in the dictionary's enumeration order. Each is
        ' written as "Custom¦name|value", with | separating the name from its value.
        Dim TblDic As System.Collections.IDictionary = CurInf.CustomPropertyTable
        Dim ItrEnt As System.Collections.IDictionaryEnumerator = TblDic.GetEnumerator()
        Do While ItrEnt.MoveNext()
            Dim CurEnt As DictionaryEntry = CType(ItrEnt.Current, DictionaryEntry)
            StrBld.AppendLine("Custom¦" & CurEnt.Key & "|" & CurEnt.Value)
        Loop
        Dim AllStk As String = StrBld.ToString()
        ' Drop the line break added by the last AppendLine (two characters on Windows, one on Unix).
        AllStk = AllStk.Substring(0, AllStk.Length - Environment.NewLine.Length)
        Windows.Forms.Clipboard.SetText(AllStk)
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Drawing Properties Copied to Clipboard!", True)
    End Sub

    ''' <summary>
    ''' Moves lock files found under a chosen folder, and optionally its subfolders, to the recycle
    ''' bin. Each result is echoed at the command line.
    ''' </summary>
    Public Sub PurgeLocks()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Do not select a network folder where other", True)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> users may be editing drawings at this time!", True)
        Using FolDia As New Windows.Forms.FolderBrowserDialog
            FolDia.Description = "Select Folder"
            FolDia.ShowNewFolderButton = False
            FolDia.SelectedPath = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
            Dim DirRes As System.Windows.Forms.DialogResult = FolDia.ShowDialog()
            If DirRes = System.Windows.Forms.DialogResult.OK Then
                Dim PrmOpn As New PromptKeywordOptions(vbCrLf & "DS> Include Subfolders:")
                PrmOpn.Keywords.Add("Yes")
                PrmOpn.Keywords.Add("No")
                PrmOpn.Keywords.Default = "No"
                Dim PrmRes As PromptResult = SupExtEditor.ActEdt().GetKeywords(PrmOpn)
                If PrmRes.Status = PromptStatus.OK Then
                    ' IIf returns Object, so the chosen SearchOption is converted back when it is
                    ' assigned. Any answer other than "Yes" searches the top folder only.
                    Dim SchOpt As SearchOption = IIf(PrmRes.StringResult = "Yes", SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Searching Designated Folders ... ", False)
                    SupGenSystem.DoEvents()
                    ' The folder list is built once before any deletion. The File.Exists check
                    ' below therefore skips entries that disappear in the meantime.
                    Dim DwlAry() As String = SupGenSystem.GetFiles(FolDia.SelectedPath, "*.dwl?", SchOpt)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Searching Designated Folders ... Done.", True)
                    SupGenSystem.DoEvents()
                    For Each CurFil As String In DwlAry
                        If File.Exists(CurFil) Then
                            ' A file that cannot be deleted, for example because it is in use, is
                            ' reported and the loop continues with the rest.
                            Try
                                My.Computer.FileSystem.DeleteFile(CurFil, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Lock File [" & CurFil & "] Deleted.", True)
                            Catch ex As Exception
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Could not delete lock file [" & CurFil & "]", True)
                            End Try
                        End If
                    Next CurFil
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Merges another drawing's entities into the current space of the working drawing. The file is
    ''' read into a side database, inserted as a block, placed as a reference at the origin, and
    ''' exploded.
    ''' </summary>
    Public Sub Recover()
        Dim DiaBox As New System.Windows.Forms.OpenFileDialog
        Dim FilNam As String
        DiaBox.Filter = "AutoCAD Drawing File (*.dwg)|*.dwg"
        DiaBox.Title = "Select Drawing File"
        If DiaBox.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim ActDb As Database
            FilNam = DiaBox.FileName
            ActDb = HostApplicationServices.WorkingDatabase
            ' All changes sit in one transaction. An exception before Commit leaves the
            ' transaction uncommitted, and the error text is echoed.
            Using Trans As Transaction = ActDb.TransactionManager.StartTransaction
                Try
                    ' The side database is created without default objects because ReadDwgFile
                    ' fills it, and Using disposes it once the insert is done.
                    Using rdDb As New Database(False, False)
                        rdDb.ReadDwgFile(FilNam, System.IO.FileShare.Read, False, Nothing)
                        ' The file's contents become a block definition in the working drawing,
                        ' named by the file's base name.
                        Dim objId As ObjectId = ActDb.Insert(Path.GetFileNameWithoutExtension(FilNam), rdDb, False)
                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = Trans.GetObject(ActDb.CurrentSpaceId, OpenMode.ForWrite, True)
                        ' Origin, unit scale and zero rotation place the exploded entities at the
                        ' same coordinates they had in the source file.
                        Dim blkId As Point3d = New Point3d(0, 0, 0)
                        Dim Blkref As New BlockReference(blkId, objId)
                        Blkref.ScaleFactors = New Scale3d(1, 1, 1)
                        Blkref.Rotation = 0
                        acBlkTblRec.AppendEntity(Blkref)
                        Trans.AddNewlyCreatedDBObject(Blkref, True)
                        ' Exploding copies the block's entities into the reference's owner space.
                        ' Erasing the reference then leaves only those copies, while the block
                        ' definition stays in the drawing.
                        Blkref.ExplodeToOwnerSpace()
                        CType(Blkref, DBObject).Erase()
                        Trans.Commit()
                    End Using
                Catch ex As Exception
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.ToString, True)
                End Try
            End Using
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Opens every drawing listed in a collection file that is not already open, then reports how
    ''' many it opened. An invalid name or a missing file does nothing and prints no report.
    ''' </summary>
    Private Sub LoadShared(ByVal FilNam As String)
        If SupExtStrings.IsValid(FilNam) Then
            Dim AddCnt As Integer = 0
            Dim LinBuf As String
            Dim LinAry() As String
            Dim OpnDrg As List(Of String) = SupExtEditor.Documents(SupExtEditor.ActEdt)
            If File.Exists(FilNam) Then
                Using FilStr As New StreamReader(FilNam, System.Text.Encoding.Default)
                    ' Skips the two header lines written by SaveShared.
                    LinBuf = FilStr.ReadLine
                    LinBuf = FilStr.ReadLine
                    Do While FilStr.Peek >= 0
                        LinBuf = FilStr.ReadLine
                        LinAry = LinBuf.Split((CChar("¦")))
                        ' Each opened path is added to OpnDrg, so a path listed twice in the file
                        ' is opened only once. The check compares exact strings.
                        If Not OpnDrg.Contains(LinAry(0)) Then
                            SupExtEditor.DwgOpen(SupExtEditor.ActEdt, LinAry(0), False)
                            OpnDrg.Add(LinAry(0))
                            AddCnt += 1
                        End If
                    Loop
                    FilStr.Close()
                End Using
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Set With (" & AddCnt.ToString & ") Drawings Loaded from " & FilNam, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the open drawings to FilNam in collection format and remembers FilNam in the registry
    ''' as the set to use for quick load.
    ''' </summary>
    Private Sub SaveShared(ByVal FilNam As String)
        Dim AddCnt As Integer = 0
        Dim OpnDrg As List(Of String) = SupExtEditor.Documents(SupExtEditor.ActEdt)
        ' Append is False, so an existing file is replaced. The two header lines are the ones
        ' every reader skips.
        Using FilStr As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            FilStr.WriteLine("ToolPac Drawing Set")
            FilStr.WriteLine("1.0")
            For Each CurStr As String In OpnDrg
                ' Entries without a folder separator carry no folder path and cannot be reopened, so
                ' they are left out.
                If CurStr.Contains(Path.DirectorySeparatorChar) Then
                    FilStr.WriteLine(CurStr & "¦Model")
                    AddCnt += 1
                End If
            Next CurStr
            FilStr.Close()
        End Using
        ' Stored even when no drawing qualified, so CollectionQuickLoad then loads a header-only
        ' file and opens nothing.
        SupExtRegistry.RegPutValue("ToolPac", "DwgColSet", "LstSet", FilNam)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Set With (" & AddCnt.ToString & ") Drawings Saved to " & FilNam, True)
    End Sub

End Module
