' Provides command routines for an IntelliCAD host that back up open drawings, keep lists of
' drawings in collection (.dfc) files, batch-convert files through the host's COM automation
' object, and open, step through, copy properties from, unlock and merge drawings. Backups share
' the cached BakFol path, which is loaded lazily from the registry and changed only by BackupFol.
' SaveShared writes the .dfc format that LoadShared and CollectionAttach read back: two header
' lines, then one "path¦Model" line per drawing. SaveShared also records the last saved file in
' the registry so that CollectionQuickLoad can reopen it later.
Imports Teigha
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports IntelliCAD.EditorInput

Public Module DwgCmdUtils
  ''' <summary>
  ''' Cached backup folder; empty means it has not been read from the registry yet in this session.
  ''' </summary>
  Private BakFol As String = ""

  Public Sub BackupCur()
    ' Read the registry only while the cache is empty, so a folder chosen through BackupFol takes
    ' effect without another registry read.
    If BakFol.Length = 0 Then BakFol = RegGetValue("ToolPac", "AppGenSet", "BakFol", "")
    If IsValid(BakFol) Then
      If Directory.Exists(BakFol) Then
        EchoString(ActEdt, "DS> Backing up current drawing to [" & BakFol & "]", True)
        ' The backup keeps the drawing's file name, so each backup overwrites the previous backup
        ' of the same name in the folder.
        Dim OriFil As String = FullName(ActEdt) : Dim BakFil As String = BakFol & "\" & Path.GetFileName(OriFil)
        ' Copies the file as it is on disk, so unsaved edits are not included; drawings with no
        ' file on disk are skipped, and any older backup is deleted first because File.Copy will
        ' not overwrite.
        If File.Exists(OriFil) Then File.Delete(BakFil) : File.Copy(OriFil, BakFil)
      Else : MsgBox("Backup Folder Not Found", 48, "ToolPac Drawing Backup") : End If
    Else : MsgBox("Backup Folder Undesignated", 48, "ToolPac Drawing Backup") : End If
  End Sub

  Public Sub BackupAll()
    If BakFol.Length = 0 Then BakFol = RegGetValue("ToolPac", "AppGenSet", "BakFol", "")
    If IsValid(BakFol) Then
      If Directory.Exists(BakFol) Then
        ' Documents returns the open drawings as file names; each is backed up under its own name,
        ' so two open drawings with the same name from different folders end up as a single backup
        ' file.
        Dim BakFil As String = "" : Dim DwgSet As List(Of String) = Documents(ActEdt)
        EchoString(ActEdt, "DS> Backing up all open drawings to [" & BakFol & "]", True)
        ProgressInit(ActEdt, "Backing Up", DwgSet.Count)
        For Each OriFil As String In DwgSet
          BakFil = BakFol & "\" & Path.GetFileName(OriFil)
          If File.Exists(OriFil) Then File.Delete(BakFil) : File.Copy(OriFil, BakFil)
          ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)
      Else : MsgBox("Backup Folder Not Found", 48, "ToolPac Drawing Backup") : End If
    Else : MsgBox("Backup Folder Undesignated", 48, "ToolPac Drawing Backup") : End If
  End Sub

  Public Sub BackupFol()
    Dim BakDlg As New FolderBrowserDialog
    With BakDlg
      .Description = "Designate Backup Folder"
      .ShowNewFolderButton = True
      If IsValid(BakFol) Then .SelectedPath = BakFol
      ' A ShowDialog result of 1 is DialogResult.OK; cancelling leaves both the cache and the
      ' registry unchanged.
      If .ShowDialog = 1 Then
        BakFol = .SelectedPath
        ' Persisting the path lets later sessions back up without asking for the folder again.
        RegPutValue("ToolPac", "AppGenSet", "BakFol", BakFol)
      End If
    End With
  End Sub

  Public Sub CollectionAttach()
    Dim ColDlg As New OpenFileDialog
    With ColDlg
      .Filter = "Drawing File Collections (*.dfc)|*.dfc"
      .Title = "Xref Attach Collection"
      If .ShowDialog = 1 Then
        Dim FilNam As String = .FileName
        If File.Exists(FilNam) Then
          Using InpFil As New StreamReader(FilNam, System.Text.Encoding.Default)
            'Read Declaration & Version
            InpFil.ReadLine() : InpFil.ReadLine()

            Do While InpFil.Peek >= 0
              ' Only the first "¦" field (the drawing path) is used; the "Model" field after it is
              ' ignored.
              Dim PtrAry() As String = InpFil.ReadLine.Split("¦")
              ' Each failure is only echoed, so one bad path does not stop the remaining
              ' attachments.
              If Attach(ActEdt, PtrAry(0)) Then
                EchoString(ActEdt, "DS> Attachment of [" & PtrAry(0) & "] Succeeded.", True)
              Else
                EchoString(ActEdt, "DS> Attachment of [" & PtrAry(0) & "] Failed !!!", True)
              End If
            Loop
            InpFil.Close()
          End Using
        End If
      End If
    End With
  End Sub

  Public Sub CollectionLoad()
    Dim Choice As New OpenFileDialog

    With Choice
      .Filter = "Drawing File Collections (*.dfc)|*.dfc"
      .Title = "Load Collection File"
      If .ShowDialog = 1 Then LoadShared(.FileName)
    End With
  End Sub

  Public Sub CollectionSave()
    Dim Choice As New SaveFileDialog

    With Choice
      .Filter = "Drawing File Collections (*.dfc)|*.dfc"
      .Title = "Create Collection File"
      ' With no overwrite prompt, picking an existing .dfc silently replaces it, because
      ' SaveShared opens the file with append set to False.
      .OverwritePrompt = False
      If .ShowDialog = 1 Then SaveShared(.FileName)
    End With
  End Sub

  Public Sub CollectionQuickLoad()
    ' Reopens the collection file most recently written by SaveShared; if that key is empty,
    ' LoadShared does nothing.
    LoadShared(RegGetValue("ToolPac", "DwgColSet", "LstSet", ""))
  End Sub

  Public Sub CollectionQuickSave()
    SaveShared(My.Application.Info.DirectoryPath & "\Data\QuickSave.dfc")
  End Sub

  Public Sub Convert()
    Dim OpnDlg As New OpenFileDialog

    With OpnDlg
      .Filter = "All Supported Formats|*.dwg;*.dxf;*.sld;*.stl;*.wmf|AutoCAD Drawing Files (*.dwg)|*.dwg|Drawing Exchange Files (*.dxf)|*.dxf|Windows Metafiles (*.wmf)|*.wmf"
      .Title = "Select Files"
      .Multiselect = True
      If .ShowDialog = 1 Then
        ' The keyword chosen here decides both the output extension and which export branch runs
        ' below.
        Dim Target As String = PmtGetKeyWord("DS> Convert to ", "BMP DGN DWG DXF EPS WMF", "DWG", False)
        If IsValid(Target) Then
          Dim VerPmt As String = ""
          Dim DWGVer As String = "R14 2000 2004 2007 2010" : Dim DXFVer As String = "R12 2000 2004 2007 2010"
          ' The version lists grow with the host's version number, and the choice below is passed
          ' to SaveAs as a format code.
          If VersionNum(ActEdt) >= 19 Then DWGVer = DWGVer & " 2010 2013" : DXFVer = DXFVer & " 2010 2013"
          If VersionNum(ActEdt) >= 22 Then DWGVer = DWGVer & " 2018" : DXFVer = DXFVer & " 2018"
          Select Case Target
            ' DGN has no default, so the user must pick V7 or V8.
            Case "DGN" : VerPmt = PmtGetKeyWord("DS> DGN Version ", "V7 V8", "", False)
            Case "DWG" : VerPmt = PmtGetKeyWord("DS> DWG Version ", DWGVer, "2007", False)
            Case "DXF" : VerPmt = PmtGetKeyWord("DS> DXF Version ", DXFVer, "2007", False)
          End Select

          ProgressInit(ActEdt, "Processing", .FileNames.Length)
          Dim ExpFil As String : Dim ExpBas As String
          ' Late-bound COM handle to the running host application; all opening, exporting and
          ' closing below goes through it.
          Dim AcadApp As Object = Marshal.GetActiveObject(ComAppString(ActEdt))
          For Each ImpFil As String In .FileNames
            ' Replaces the last three characters of the input name with the target extension, e.g.
            ' "C:\a\plan.dxf" converted to DWG gives "C:\a\plan.dwg".
            ExpFil = Mid(ImpFil, 1, Len(ImpFil) - 3) & Target.ToLower
            Dim ExpNxt As Boolean = False
            Dim ImpExt As String = ImpFil.Substring((ImpFil.Length - 3)).ToUpper
            Select Case ImpFil.Substring((ImpFil.Length - 3)).ToUpper
              Case "DWG"
                ' DWG inputs are opened only when DwgVersInt reports a version no higher than the
                ' host's; other DWGs are skipped and only bump the progress bar.
                If DwgVersInt(ImpFil) <= VersionNum(ActEdt) Then
                  AcadApp.Documents.Open(ImpFil)
                  AcadApp.Documents(Path.GetFileName(ImpFil)).Activate()
                  ExpNxt = True
                End If
              Case "DXF"
                AcadApp.Documents.Open(ImpFil)
                AcadApp.Documents(Path.GetFileName(ImpFil)).Activate()
                ExpNxt = True
              ' A WMF is imported into a new blank document at the origin (InsPt is all zeros)
              ' rather than opened.
              Case "WMF" : AcadApp.Documents.Add() : Dim InsPt(2) As Double : AcadApp.ActiveDocument.Import(ImpFil, InsPt, 1) : ExpNxt = True
            End Select

            If ExpNxt Then
              ' Imported and DXF content may lie outside the current view, so the view is zoomed
              ' to its extents before exporting.
              If ImpExt <> "DWG" Then AcadApp.ZoomExtents : DoEvents()
              Dim BakNam As String
              ' When the output file already exists, the input file is first copied to a .bak with
              ' the same base name in the input's folder, replacing any older .bak.
              If File.Exists(ExpFil) Then BakNam = Path.GetDirectoryName(ImpFil) & "\" & Path.GetFileNameWithoutExtension(ImpFil) & ".bak" : File.Delete(BakNam) : File.Copy(ImpFil, BakNam)

              Select Case Target
                Case "BMP"
                  ' A time-based key names the temporary selection set, which is looked up by the
                  ' same name afterwards and deleted.
                  Dim RasVar = DateTimeKey(Nothing)
                  Dim InpSet = AcadApp.ActiveDocument.SelectionSets.Add(RasVar)
                  InpSet.Select(5)
                  ' Drops the four-character ".bmp" so that Export receives the base name and the
                  ' format separately.
                  ExpBas = Mid(ExpFil, 1, Len(ExpFil) - 4)
                  AcadApp.ActiveDocument.Export(ExpBas, "BMP", InpSet)
                  AcadApp.ActiveDocument.SelectionSets.Item(RasVar).Delete()
                ' DGN output goes through a command-line script, so the existing output file is
                ' deleted beforehand; the run of carriage returns answers the command's remaining
                ' prompts.
                Case "DGN" : File.Delete(ExpFil) : AcadApp.ActiveDocument.SendCommand("-DGNEXPORT" & vbCr & VerPmt & vbCr & vbCr & vbCr & vbCr & vbCr)
                Case "DWG"
                  Select Case VerPmt
                    Case "R14" : AcadApp.ActiveDocument.SaveAs(ExpFil, 8)
                    Case "2000" : AcadApp.ActiveDocument.SaveAs(ExpFil, 12)
                    Case "2004" : AcadApp.ActiveDocument.SaveAs(ExpFil, 24)
                    Case "2007" : AcadApp.ActiveDocument.SaveAs(ExpFil, 36)
                    Case "2010" : AcadApp.ActiveDocument.SaveAs(ExpFil, 48)
                    Case "2013" : AcadApp.ActiveDocument.SaveAs(ExpFil, 60)
                    Case "2018" : AcadApp.ActiveDocument.SaveAs(ExpFil, 64)
                  End Select
                Case "DXF"
                  Select Case VerPmt
                    Case "R12" : AcadApp.ActiveDocument.SaveAs(ExpFil, 1)
                    Case "R13" : AcadApp.ActiveDocument.SaveAs(ExpFil, 5)
                    Case "R14" : AcadApp.ActiveDocument.SaveAs(ExpFil, 9)
                    Case "2000" : AcadApp.ActiveDocument.SaveAs(ExpFil, 13)
                    Case "2004" : AcadApp.ActiveDocument.SaveAs(ExpFil, 25)
                    Case "2007" : AcadApp.ActiveDocument.SaveAs(ExpFil, 37)
                    Case "2010" : AcadApp.ActiveDocument.SaveAs(ExpFil, 49)
                    Case "2013" : AcadApp.ActiveDocument.SaveAs(ExpFil, 61)
                    Case "2018" : AcadApp.ActiveDocument.SaveAs(ExpFil, 65)
                  End Select
                Case "EPS"
                  Dim RasVar = DateTimeKey(Nothing)
                  Dim InpSet = AcadApp.ActiveDocument.SelectionSets.Add(RasVar)
                  ExpBas = Mid(ExpFil, 1, Len(ExpFil) - 4)
                  AcadApp.ActiveDocument.Export(ExpBas, "EPS", InpSet)
                  AcadApp.ActiveDocument.SelectionSets.Item(RasVar).Delete()
                Case "WMF"
                  Dim RasVar = DateTimeKey(Nothing)
                  Dim InpSet = AcadApp.ActiveDocument.SelectionSets.Add(RasVar)
                  InpSet.Select(5)
                  ExpBas = Mid(ExpFil, 1, Len(ExpFil) - 4)
                  AcadApp.ActiveDocument.Export(ExpBas, "WMF", InpSet)
              End Select
              ' Every opened or imported document is closed without saving, so the source files
              ' stay unchanged; DoEvents lets the host finish the close before the next file is
              ' opened.
              AcadApp.ActiveDocument.Close(False) : DoEvents()
            End If

            ProgressBump(ActEdt)
          Next
          AcadApp = Nothing

          ProgressStop(ActEdt)
        End If
      End If
    End With
  End Sub

  Public Sub OpenBackup()
    Dim OpnDlg As New OpenFileDialog
    With OpnDlg
      .Filter = "All Supported Formats|*.bak;*.sv$|AutoCAD Drawing Backup Files (*.bak)|*.bak|AutoCAD Auto Save Files (*.sv$)|*.sv$"
      .Title = "Select Drawing Backup File"
      If .ShowDialog = 1 Then
        Dim FilNam As String = .FileName
        If IsValid(FilNam) Then
          Dim SvdFil As String = "" : Dim OrgFil As String = FilNam
          ' Builds the .dwg name by replacing the last three characters, e.g. "plan.bak" gives
          ' "plan.dwg"; if that file already exists, the fallback is "plan.bak.dwg".
          Dim Trnsnd As String = Left(OrgFil, Len(OrgFil) - 3, "") & "dwg" : SvdFil = IIf(File.Exists(Trnsnd), OrgFil & ".dwg", Trnsnd)
          If Not File.Exists(SvdFil) Then
            ' The backup is renamed rather than copied, so the .bak or .sv$ file no longer exists
            ' under its old name afterwards.
            My.Computer.FileSystem.RenameFile(OrgFil, Path.GetFileName(SvdFil))
            If Not DwgOpen(ActEdt, SvdFil, True) Then MsgBox("Drawing Failed to Open!", 48, "ToolPac Open Backup")
          Else : MsgBox("File: " & SvdFil & " already exists, couldn't rename")
          End If
        End If
      End If
    End With
  End Sub

  Public Sub OpenMove(ByVal Advance As Integer)
    If IsValid(FullName(ActEdt)) Then
      If Titled(ActEdt) Then
        ' Lists only .dwg files directly in the current drawing's folder; sorting gives a stable
        ' order for stepping.
        Dim FilAry() As String = Directory.GetFiles(Prefix(ActEdt), "*.dwg", SearchOption.TopDirectoryOnly)
        If FilAry.Length > 0 Then
          Array.Sort(FilAry)
          Const FilOfs As Integer = 1
          ' If the current file is not in the list, IndexOf returns -1, so a forward step gives
          ' the first file and a backward step gives the last.
          Dim FilNdx As Integer = Array.IndexOf(FilAry, FullName(ActEdt)) : Dim FilNam As String = ""
          ' Any Advance other than 1 steps backward, and both directions wrap, e.g. with files a,
          ' b, c and c current, Advance=1 gives index 2, which is not below 2, so the result is a.
          If Advance = 1 Then
            If FilNdx < FilAry.Length - FilOfs Then FilNam = FilAry(FilNdx + 1) Else FilNam = FilAry(0)
          ElseIf FilNdx > 0 Then
            FilNam = FilAry(FilNdx - 1)
          Else
            FilNam = FilAry(FilAry.Length - FilOfs)
          End If
          If IsValid(FilNam) Then
            ' An already open drawing is activated instead of being opened a second time.
            If Documents(ActEdt).Contains(FilNam) Then
              Activate(ActEdt, FilNam)
            Else
              DwgOpen(ActEdt, FilNam, True)
            End If
          End If
        End If
      Else
        EchoString(ActEdt, "DS> Current File is Untitled !!!", True)
      End If
    End If
  End Sub

  Public Sub PropsCopy()
    Dim db As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
    ' The builder copies the current drawing's summary info so that its fields and custom
    ' properties can be read.
    Dim myBuilder = New DatabaseSummaryInfoBuilder(db.SummaryInfo)
    Dim sb As New System.Text.StringBuilder()
    ' The first line tags the clipboard text format; each line after it is "Name¦Value".
    sb.AppendLine("ClipVers¦DwgProps1")
    sb.AppendLine("Title¦" & myBuilder.Title)
    sb.AppendLine("Subject¦" & myBuilder.Subject)
    sb.AppendLine("Author¦" & myBuilder.Author)
    sb.AppendLine("Keywords¦" & myBuilder.Keywords)
    sb.AppendLine("Comments¦" & myBuilder.Comments)
    sb.AppendLine("LastSavedBy¦" & myBuilder.LastSavedBy)
    sb.AppendLine("RevisionNumber¦" & myBuilder.RevisionNumber)
    sb.AppendLine("HyperlinkBase¦" & myBuilder.HyperlinkBase)
    Dim enumerator = myBuilder.CustomPropertyTable.GetEnumerator()
    Do While enumerator.MoveNext()
      Dim customProperty = CType(enumerator.Current, System.Collections.DictionaryEntry)
      ' Custom properties use a third separator, "Custom¦key|value", so the key and value can be
      ' split apart from the tag.
      sb.AppendLine("Custom¦" & customProperty.Key & "|" & customProperty.Value)
    Loop

    Dim txt = sb.ToString()
    ' Removes the CRLF left by the last AppendLine, so the text has no trailing empty line.
    txt = txt.Substring(0, txt.Length - 2)
    System.Windows.Forms.Clipboard.SetText(txt)
    EchoString(ActEdt, "DS> Drawing Properties Copied to Clipboard!", True)
  End Sub

  Public Sub PurgeLocks()
    SetCommandHelp(ActEdt, "")
    EchoString(ActEdt, "DS> Do not select a network folder where other", True)
    EchoString(ActEdt, "DS> users may be editing drawings at this time!", True)
    Using FolBrw As New FolderBrowserDialog
      With FolBrw
        .Description = "Select Folder"
        .ShowNewFolderButton = False
        .SelectedPath = DwgPath(ActEdt)
        If .ShowDialog = 1 Then
          Dim RcuKey As New PromptKeywordOptions(vbCrLf & "DS> Include Subfolders:")
          RcuKey.Keywords.Add("Yes") : RcuKey.Keywords.Add("No") : RcuKey.Keywords.Default = "No"
          Dim RcuVal As PromptResult = ActEdt.GetKeywords(RcuKey)
          If RcuVal.Status = PromptStatus.OK Then
            Dim RcuOpt As SearchOption = IIf(RcuVal.StringResult = "Yes", SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
            EchoString(ActEdt, "DS> Searching Designated Folders ... ", False) : DoEvents()
            ' The "?" matches zero or one character, so both .dwl and .dwl2 lock files are found.
            Dim DelTgt() As String = IO.Directory.GetFiles(.SelectedPath, "*.dwl?", RcuOpt)
            EchoString(ActEdt, "DS> Searching Designated Folders ... Done.", True) : DoEvents()
            For Each LckFil As String In DelTgt
              If File.Exists(LckFil) Then
                ' Files go to the Recycle Bin, and each failure is caught and echoed so the
                ' remaining files are still tried.
                Try : My.Computer.FileSystem.DeleteFile(LckFil, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin) : EchoString(ActEdt, "DS> Lock File [" & LckFil & "] Deleted.", True)
                Catch Excp As System.Exception : EchoString(ActEdt, "DS> Could not delete lock file [" & LckFil & "]", True)
                End Try
              End If
            Next
          End If
        End If
      End With
    End Using
  End Sub

  Public Sub Recover()
    Dim RcuDlg As New OpenFileDialog
    With RcuDlg
      .Filter = "AutoCAD Drawing File (*.dwg)|*.dwg"
      .Title = "Select Drawing File"
      If .ShowDialog = 1 Then
        Dim FilNam As String = .FileName
        ' Contents are merged into the current working database inside a single transaction.
        Dim BasDwg As Database = HostApplicationServices.WorkingDatabase

        Using BasTrn As Transaction = BasDwg.TransactionManager.StartTransaction

          Try

            Using CurDwg As New Database(False, False)

              ' The chosen file is read into a separate in-memory database that is disposed after
              ' use.
              CurDwg.ReadDwgFile(FilNam, FileShare.Read, False, Nothing)
              ' Inserting the whole database creates a block definition named after the file,
              ' whose id is used for the reference.
              Dim RtnId As ObjectId = BasDwg.Insert(Path.GetFileNameWithoutExtension(FilNam), CurDwg, False)

              Dim CurLay As BlockTableRecord = BasTrn.GetObject(BasDwg.CurrentSpaceId, OpenMode.ForWrite, True)
              Dim IstTxt As New BlockReference(New Point3d(0, 0, 0), RtnId)
              IstTxt.ScaleFactors = New Scale3d(1, 1, 1)
              IstTxt.Rotation = 0
              CurLay.AppendEntity(IstTxt)
              BasTrn.AddNewlyCreatedDBObject(IstTxt, True)

              ' Exploding the unscaled, unrotated reference at the origin copies its entities into
              ' the current space at their original coordinates; the reference itself is then
              ' erased.
              IstTxt.ExplodeToOwnerSpace()
              IstTxt.Erase()

              ' Commit happens only if every step succeeds; after an exception the transaction is
              ' disposed uncommitted and the error text is echoed.
              BasTrn.Commit()

            End Using

          Catch excp As System.Exception
            EchoString(ActEdt, excp.ToString(), True)
          End Try

        End Using

      End If
    End With

  End Sub

  Private Sub LoadShared(ByVal FilNam As String)
    If IsValid(FilNam) Then
      Dim DwgCnt As Integer = 0
      ' The open-document list doubles as a seen-set, so a path listed twice in the file, or one
      ' already open, is opened only once.
      Dim DwgSet As List(Of String) = Documents(ActEdt)
      If File.Exists(FilNam) Then
        Using InpFil As New StreamReader(FilNam, System.Text.Encoding.Default)
          'Read Declaration & Version
          InpFil.ReadLine() : InpFil.ReadLine()

          Do While InpFil.Peek >= 0
            Dim PtrAry() As String = InpFil.ReadLine.Split("¦")
            ' DwgCnt counts only newly opened drawings, not every line in the file.
            If Not DwgSet.Contains(PtrAry(0)) Then DwgOpen(ActEdt, PtrAry(0), False) : DwgSet.Add(PtrAry(0)) : DwgCnt = DwgCnt + 1
          Loop
          InpFil.Close()
        End Using
        EchoString(ActEdt, "DS> Set With (" & DwgCnt.ToString & ") Drawings Loaded from " & FilNam, True)
      End If
    End If
  End Sub

  Private Sub SaveShared(ByVal FilNam As String)
    Dim DwgCnt As Integer = 0
    Dim DwgSet As List(Of String) = Documents(ActEdt)
    Using OutFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
      'Write Declaration & Version
      OutFil.WriteLine("ToolPac Drawing Set") : OutFil.WriteLine("1.0")

      For Each ActFil As String In DwgSet
        ' Only entries containing a backslash, i.e. ones with a folder path, are written; "¦Model"
        ' fills the second field, which the readers ignore.
        If ActFil.Contains("\") Then OutFil.WriteLine(ActFil & "¦Model") : DwgCnt = DwgCnt + 1
      Next
      OutFil.Close()
    End Using
    ' Records this file for CollectionQuickLoad, including QuickSave.dfc when saved through
    ' CollectionQuickSave.
    RegPutValue("ToolPac", "DwgColSet", "LstSet", FilNam)
    EchoString(ActEdt, "DS> Set With (" & DwgCnt.ToString & ") Drawings Saved to " & FilNam, True)
  End Sub

End Module
