' Searches a list of drawing files for one or more comma-separated words and lists the drawings
' that match. Paths enter the PrcGrd grid from the file, folder, text-list and drag-drop handlers,
' and every one of them goes through Add2Grid. StartStop_Click then runs DoProcess, which reads
' each drawing into a side Teigha database, walks the chosen entity kinds, symbol tables and
' summary properties, and passes each string to SearchCheckWord. SearchCheckWord marks words in
' the shared SearchWords array and raises the shared SearchFound flag, which DoProcess polls so it
' can stop scanning a drawing early. The PrcAct flag is toggled by StartStop_Click while DoEvents
' lets the form respond, and it ends a run between drawings; the option checkboxes are restored
' from the registry on load and saved on close.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.ListBox
Imports vb = Microsoft.VisualBasic
Imports Teigha.DatabaseServices
Imports TGA = Teigha.Geometry
Public Class DwgSearch

    ''' <summary>
    ''' Path of the drawing DoProcess is working on. It is set from each grid row and then used for
    ''' the skip checks, the window title and the result list.
    ''' </summary>
    Private DwgFil As String = ""
    ''' <summary>
    ''' True until MainForm_Load has restored every option checkbox from the registry.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' True while a search run is active. StartStop_Click sets it and clears it, and DoProcess
    ''' reads it before each row, before opening a drawing and after the block scan, so clearing it
    ''' during a DoEvents call ends the run.
    ''' </summary>
    Private PrcAct As Boolean = False

    ''' <summary>
    ''' One entry per comma-separated search word. It is rebuilt for every drawing, so each Fnd flag
    ''' starts False per file.
    ''' </summary>
    Private SearchWords() As SrcRec
    ''' <summary>
    ''' Set by SearchCheckWord once the any/all rule is met, and reset by DoProcess for each
    ''' drawing. DoProcess checks it to skip the rest of a drawing after a hit.
    ''' </summary>
    Private SearchFound As Boolean
    Private ObjKey As String = "DwgSrcFil"

    ''' <summary>
    ''' Str holds one trimmed search word. Fnd records whether any string checked so far in the
    ''' current drawing matched that word, so hits found in different objects add up toward an
    ''' all-words match.
    ''' </summary>
    Private Structure SrcRec
        Dim Str As String
        Dim Fnd As Boolean
    End Structure

    ''' <summary>
    ''' Empties the file grid only; the paths already listed in SrcRes stay as they are.
    ''' </summary>
    Private Sub AddClear_Click(sender As Object, e As EventArgs) Handles AddClr.Click

        PrcGrd.Rows.Clear()
        DoEvents()

    End Sub

    ''' <summary>
    ''' Lets the user pick several drawings at once. Each path goes through Add2Grid, which drops
    ''' duplicates, and the grid is sorted afterward.
    ''' </summary>
    Private Sub AddFiles_Click(sender As Object, e As EventArgs) Handles AddFil.Click

        Using PrpDlg As New OpenFileDialog
            Dim FilNam() As String

            With PrpDlg
                .Filter = "CAD Drawing Files (*.dwg)|*.dwg"
                .Title = "Select Drawing Files"
                .Multiselect = True
            End With

            If PrpDlg.ShowDialog = DialogResult.OK Then
                FilNam = PrpDlg.FileNames

                For Each File As String In FilNam
                    Add2Grid(File)
                Next

                'Prc Grd AZ
                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                PrcGrd.CurrentCell = Nothing
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Adds every drawing in a chosen folder. When IncSub is checked it also adds drawings from
    ''' qualifying subfolders and their whole subtrees, then sorts the grid by path.
    ''' </summary>
    Private Sub AddFolder_Click(sender As Object, e As EventArgs) Handles AddFol.Click

        'Get Selected Folder
        Dim BrzDlg As New FolderBrowserDialog
        Dim DefPat As String

        With BrzDlg
            .Description = "Select Folder to Scan"
            .ShowNewFolderButton = False
        End With

        If BrzDlg.ShowDialog = DialogResult.OK Then
            DefPat = BrzDlg.SelectedPath

            'Get Files to Process
            Dim FilLst() As String = Nothing

            ' Without IncSub, only drawings lying directly in the chosen folder are taken.
            If Not IncSub.Checked Then

                FilLst = IO.Directory.GetFiles(DefPat, "*.dwg", IO.SearchOption.TopDirectoryOnly)
            Else

                Cursor = Cursors.WaitCursor
                DoEvents()

                FilLst = IO.Directory.GetFiles(DefPat, "*.dwg", IO.SearchOption.TopDirectoryOnly)
                Dim DirInf As New IO.DirectoryInfo(DefPat)
                ' Only immediate subfolders whose Attributes value equals one of these exact
                ' numbers are searched. A folder with any other attribute combination is skipped
                ' together with everything below it.
                Dim UseInt As New List(Of Integer)(New Integer() {16, 17, 48, 8208, 8210, 8240})

                'Search All Folders
                For Each Dir As IO.DirectoryInfo In DirInf.GetDirectories

                    'Search Valid Folders Only
                    If UseInt.Contains(Dir.Attributes) Then

                        'Get Folder Files
                        Dim SubLst() As String

                        ' Inside an accepted subfolder the search uses AllDirectories, so deeper
                        ' folders are not checked against the attribute list.
                        SubLst = IO.Directory.GetFiles(Dir.FullName, "*.dwg", IO.SearchOption.AllDirectories)

                        'Convert Arrays to Lists
                        Dim GrpLst As New List(Of String)

                        ' FilLst already holds the chosen folder's own drawings, and each accepted folder's files are added to it.
                        If FilLst IsNot Nothing Then GrpLst.AddRange(FilLst)
                        GrpLst.AddRange(SubLst)

                        'Convert Lists to Arrays
                        FilLst = GrpLst.ToArray
                    End If
                Next

                ' Restores the normal cursor once the folder walk is done, before the rows are
                ' added.
                Cursor = Cursors.Default
                DoEvents()
            End If

            'Add Files to Grid
            If FilLst IsNot Nothing Then
                ' Add2Grid filters out names that are not .dwg and paths already listed, so
                ' choosing the same folder twice adds no duplicate rows.
                For Each File As String In FilLst
                    Add2Grid(File)
                Next
            End If

            'Prc Grd AZ
            PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
            PrcGrd.CurrentCell = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Loads a plain text list of paths, one per line, in the format that SaveList_Click writes.
    ''' </summary>
    Private Sub AddList_Click(sender As Object, e As EventArgs) Handles AddLst.Click

        Dim PrpDlg As New OpenFileDialog
        Dim FlsNam As String

        With PrpDlg
            .Title = "Select Data Source"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
        End With

        If PrpDlg.ShowDialog = DialogResult.OK Then
            FlsNam = PrpDlg.FileName

            Try
                Cursor = Cursors.WaitCursor

                PrcGrd.SuspendLayout()

                Using SR As New StreamReader(FlsNam)
                    ' Peek returns -1 at the end of the stream, which ends the loop. Lines that
                    ' IsValid rejects are skipped, and lines that are not .dwg paths are dropped
                    ' by Add2Grid.
                    Do While SR.Peek >= 0

                        Dim ReadLin As String = SR.ReadLine
                        If ReadLin.IsValid Then Add2Grid(ReadLin)
                    Loop
                    SR.Close()
                End Using
            Catch Ex As Exception
                ' A read failure stops loading at that point; rows added before it stay in the
                ' grid.
                MsgBox("Error Reading File!", vbExclamation)
            Finally
                ' The Finally block sorts and resumes layout even after an error, so the grid is
                ' not left suspended and the wait cursor is not left showing.
                PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

                PrcGrd.ResumeLayout()

                Cursor = Cursors.Default
                DoEvents()
            End Try
            PrcGrd.CurrentCell = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Closes the form. When OpnExi is checked, every path selected in SrcRes is first added to
    ''' OpnCol.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        If SrcRes.Items.Count > 0 AndAlso OpnExi.Checked Then

            For C As Integer = 0 To SrcRes.Items.Count - 1

                'If Row is selected Then AddFiles
                If SrcRes.GetSelected(C) Then OpnCol.Add(CStr(SrcRes.Items.Item(C)))
            Next
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs the search over the grid rows in order. It writes a status text into column 1 of each
    ''' processed row and adds matching paths to SrcRes; with an empty grid it only shows a message.
    ''' </summary>
    Private Sub DoProcess()

        If PrcGrd.Rows.Count > 0 Then
            Cursor = Cursors.WaitCursor
            DoEvents()

            ' The progress bar is sized to the row count, and ProgressBump advances it once per
            ' completed row.
            ProgressInit(ActEdt, "Searching:", PrcGrd.Rows.Count)

            For Row As Integer = 0 To PrcGrd.Rows.Count - 1

                Dim DwgMsg As String = ""

                'Set Select Row
                If PrcAct Then

                    With PrcGrd
                        .Rows.Item(Row).Selected = True
                        .FirstDisplayedScrollingRowIndex = Row

                        DoEvents()
                    End With
                Else
                    Exit For
                End If

                ' Column 0 holds the full drawing path that was added through Add2Grid.
                DwgFil = CStr(PrcGrd.Rows.Item(Row).Cells(0).Value)

                ' The checks run in this order, and the first one that fails names the skip
                ' reason: missing file, a .dwl file of the same name beside the drawing, read-only
                ' attribute, then a DwgVersInt version above VersionNum for ActEdt. Example:
                ' C:\A\P1.dwg is skipped when C:\A\P1.dwl exists.
                If Not File.Exists(DwgFil) Then
                    DwgMsg = "Skipped, Drawing File Missing!"
                ElseIf File.Exists(Path.ChangeExtension(DwgFil, ".dwl")) Then
                    DwgMsg = "Skipped, Drawing Lock Found!"
                ElseIf (File.GetAttributes(DwgFil) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    DwgMsg = "Skipped, Drawing is Read Only!"
                ElseIf DwgVersInt(DwgFil) > VersionNum(ActEdt) Then
                    DwgMsg = "Skipped, Drawing Version Higher!"
                End If

                Dim FilLen As Long = If(File.Exists(DwgFil), FileLen(DwgFil), 0)

                ' An empty message means no skip reason was found. A found drawing gets a message
                ' later; otherwise the row's status stays empty.
                If DwgMsg.Length = 0 Then

                    If PrcAct Then

                        'Process Data 
                        TopFrm.Text = "Processing (" & DwgFil & ")"

                        'Open and Close Drawing
                        Try
                        ' The database is created without default content so that ReadDwgFile can
                        ' fill it. Using disposes it after each drawing, so only one drawing is
                        ' held at a time.
                        Using AcdDwg As New Database(False, False)

                            'Read the DWG into a side database
                            AcdDwg.ReadDwgFile(DwgFil, FileShare.ReadWrite, False, Nothing)

                            'Use a transaction to inspect it
                            Using AcdTrn As Transaction = AcdDwg.TransactionManager.StartTransaction

                                'Set Search Value
                                SearchFound = False

                                ' The search text is split on commas and each part is trimmed, so
                                ' 'bolt, nut' gives 'bolt' and 'nut'. Text without a comma gives
                                ' one word, and ReDim to UBound sizes the array to the word count.
                                Dim SrcArr = SrcStr.Text.Split(",")
                                ReDim SearchWords(UBound(SrcArr))
                                For I = 0 To UBound(SrcArr)
                                    SearchWords(I).Str = SrcArr(I).ToString.Trim
                                    SearchWords(I).Fnd = False
                                Next

                                'Get Block Table
                                Dim AcdBlkTbl As BlockTable = AcdTrn.GetObject(AcdDwg.BlockTableId, OpenMode.ForRead, False, True)

                                ' Every block table record is walked, but only model and paper
                                ' space records are scanned entity by entity. Dimension blocks are
                                ' scanned for MText only when SrcDim is checked, and other block
                                ' definitions are reached only through the attributes on block
                                ' references.
                                For Each AcdBlkTblId As ObjectId In AcdBlkTbl

                                    'Exit If Search value Found
                                    If SearchFound = True Then Exit For

                                    'Process All Objects in the Drawing
                                    Dim AcdBlkTblRec As BlockTableRecord = AcdTrn.GetObject(AcdBlkTblId, OpenMode.ForRead, False, True)

                                    Dim GetBlk As Boolean = False

                                    ' Names are upper-cased, so the prefix tests ignore case.
                                    ' '*MODEL' catches model space, and '*PAPER' catches each
                                    ' paper space record such as '*PAPER_SPACE0'.
                                    If AcdBlkTblRec.Name.ToUpper.StartsWith("*MODEL") Then
                                        GetBlk = True
                                    ElseIf AcdBlkTblRec.Name.ToUpper.StartsWith("*PAPER") Then
                                        GetBlk = True
                                    ElseIf AcdBlkTblRec.Name.ToUpper.StartsWith("*D") Then
                                        If SrcDim.Checked Then

                                            For Each AcdObjId As ObjectId In AcdBlkTblRec

                                                Dim AcdEnt As Entity = AcdTrn.GetObject(AcdObjId, OpenMode.ForRead, False, True)

                                                ' The type is tested by exact class name, so only
                                                ' objects whose runtime class is MText are read.
                                                If AcdEnt.GetType.Name = "MText" Then
                                                    Dim TxtStr As String = CType(AcdEnt, MText).Contents

                                                    'Remove Format Syntax
                                                    If TxtStr.StartsWith("\A1;") Then TxtStr = Mid(TxtStr, 5, Len(TxtStr) - 4)

                                                    ' SearchCheckWord sees the text with a leading
                                                    ' '\A1;' removed (Mid from position 5), so
                                                    ' '\A1;12.50' becomes '12.50'. Other format codes
                                                    ' stay in the string.
                                                    SearchCheckWord(TxtStr)
                                                End If
                                            Next
                                        End If
                                    End If

                                    'Process User Specified Block
                                    If GetBlk Then

                                        ' Each entity in model or paper space is dispatched by its
                                        ' exact class name, and kinds not listed below are
                                        ' ignored.
                                        For Each AcdObjId As ObjectId In AcdBlkTblRec

                                            If SearchFound = True Then Exit For

                                            Dim AcdEnt As Entity = AcdTrn.GetObject(AcdObjId, OpenMode.ForRead, False, True)

                                            Select Case AcdEnt.GetType.Name

                                                Case "BlockReference"
                                                    Dim AcdBlkRef As BlockReference = AcdEnt

                                                    ' Attribute references are opened through their
                                                    ' ObjectId. The Exit For after the inner loop leaves
                                                    ' the whole entity loop once a match has been set.
                                                    If SrcAtt.Checked AndAlso AcdBlkRef.AttributeCollection.Count > 0 Then
                                                        Dim AtrCol As AttributeCollection = AcdBlkRef.AttributeCollection

                                                        For Each AcdAtrId As ObjectId In AtrCol
                                                            Dim AtrRef As AttributeReference = AcdAtrId.GetObject(OpenMode.ForRead)
                                                            SearchCheckWord(AtrRef.TextString)

                                                            If SearchFound = True Then Exit For
                                                        Next

                                                        If SearchFound = True Then Exit For
                                                    End If

                                                Case "FeatureControlFrame"
                                                    ' Only the frame's Text property is searched for
                                                    ' tolerance symbols.
                                                    If SrcTol.Checked Then
                                                        Dim AcdMtx As FeatureControlFrame = AcdEnt
                                                        SearchCheckWord(AcdMtx.Text)
                                                    End If

                                                Case "RasterImage"
                                                    ' For images, the searched string is the source file
                                                    ' name stored in the image definition, not anything
                                                    ' drawn on the sheet.
                                                    If SrcImg.Checked Then
                                                        Dim AcdMtx As RasterImage = AcdEnt
                                                        Dim AcdImgDef As RasterImageDef = AcdTrn.GetObject(AcdMtx.ImageDefId, OpenMode.ForRead, False, True)

                                                        SearchCheckWord(AcdImgDef.SourceFileName)
                                                    End If

                                                Case "Leader"
                                                    ' The leader's annotation is opened as MText. The
                                                    ' empty Catch swallows any failure to open or cast
                                                    ' it, so such a leader is simply passed over instead
                                                    ' of failing the whole drawing.
                                                    If SrcLea.Checked Then
                                                        Dim AcdMld As Leader = AcdEnt

                                                        Try
                                                            Dim AcdMtx As MText = AcdTrn.GetObject(AcdMld.Annotation, OpenMode.ForRead, False, True)
                                                            SearchCheckWord(AcdMtx.Text)
                                                        Catch MsgEx As System.Exception
                                                        End Try
                                                    End If

                                                Case "MLeader"
                                                    ' Block-content multileaders are searched through
                                                    ' their attribute values, fetched per attribute
                                                    ' definition in the content block with
                                                    ' GetBlockAttribute. MText-content multileaders are
                                                    ' searched through their MText; other content types
                                                    ' are ignored.
                                                    If SrcMle.Checked Then

                                                        Dim AcdMld As MLeader = AcdEnt, AcdBlkId As ObjectId, AcdBlk As BlockTableRecord
                                                        Dim AcdObj As Entity
                                                        Dim AcdMtx As MText

                                                        If AcdMld.ContentType = ContentType.BlockContent Then

                                                            AcdBlkId = AcdMld.BlockContentId
                                                            AcdBlk = AcdBlkId.GetObject(OpenMode.ForRead)

                                                            If AcdBlk.HasAttributeDefinitions Then

                                                                For Each AcdBlkObjId As ObjectId In AcdBlk

                                                                    'Process Attributes
                                                                    AcdObj = AcdBlkObjId.GetObject(OpenMode.ForRead)

                                                                    If TypeOf AcdObj Is AttributeDefinition Then

                                                                        Dim AcdAtrDef As AttributeDefinition = AcdObj

                                                                        ' Using disposes each attribute reference returned
                                                                        ' by GetBlockAttribute after its text has been
                                                                        ' checked.
                                                                        Using AtrRef As AttributeReference = AcdMld.GetBlockAttribute(AcdBlkObjId)
                                                                            SearchCheckWord(AtrRef.TextString)
                                                                        End Using

                                                                        If SearchFound = True Then Exit For
                                                                    End If
                                                                Next
                                                            End If
                                                        ElseIf AcdMld.ContentType = ContentType.MTextContent Then
                                                            AcdMtx = AcdMld.MText

                                                            SearchCheckWord(AcdMtx.Text)
                                                        End If
                                                    End If

                                                Case "MText"
                                                    If SrcMtx.Checked Then
                                                        Dim AcdMtx As MText = AcdEnt
                                                        SearchCheckWord(AcdMtx.Text)
                                                    End If

                                                Case "Table"
                                                    ' Every cell's text is read with MText formatting
                                                    ' ignored, so format codes do not split a word. C
                                                    ' runs over the rows and R over the columns, and the
                                                    ' three Exit For lines unwind out to the entity loop
                                                    ' after a hit.
                                                    If SrcTbl.Checked Then
                                                        Dim AcdTbl As Table = AcdEnt

                                                        For C As Long = 0 To AcdTbl.Rows.Count - 1
                                                            For R As Long = 0 To AcdTbl.Columns.Count - 1
                                                                SearchCheckWord(AcdTbl.Cells(C, R).GetTextString(FormatOption.IgnoreMtextFormat))
                                                                If SearchFound = True Then Exit For
                                                            Next
                                                            If SearchFound = True Then Exit For
                                                        Next
                                                        If SearchFound = True Then Exit For
                                                    End If

                                                Case "DBText"
                                                    ' Single-line text is searched through its
                                                    ' TextString.
                                                    If SrcTxt.Checked Then
                                                        Dim AcdTxt As DBText = AcdEnt
                                                        SearchCheckWord(AcdTxt.TextString)
                                                    End If
                                            End Select
                                        Next
                                    End If
                                Next
                                ' If PrcAct has been cleared, DoProcess returns here without
                                ' checking the tables or writing a status for this row.
                                If PrcAct = False Then Exit Sub

                                'Check Application ID
                                If SearchFound = False Then
                                    ' Each check below runs only while nothing has matched yet and
                                    ' its own checkbox is set, so the order of these blocks
                                    ' decides which ones are skipped after a hit.
                                    If SrcApp.Checked Then
                                        Dim AcdRegTblId As ObjectId = AcdDwg.RegAppTableId
                                        Using AcdRegTbl As RegAppTable = AcdRegTblId.GetObject(OpenMode.ForRead, False, True)
                                            For Each AcdRegTblRecId As ObjectId In AcdRegTbl

                                                Using AcdRegTblRec As RegAppTableRecord = AcdTrn.GetObject(AcdRegTblRecId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(AcdRegTblRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check Block Name
                                If SearchFound = False Then
                                    If SrcBlk.Checked Then
                                        Dim AcdBlkTblId As ObjectId = AcdDwg.BlockTableId
                                        ' The whole block table is walked, so model space, paper
                                        ' space and anonymous records are matched by name along
                                        ' with named blocks.
                                        Using AcdNamTbl As BlockTable = AcdBlkTblId.GetObject(OpenMode.ForRead, False, True)
                                            For Each AcdBlkTblRecId As ObjectId In AcdNamTbl

                                                Using AcdBlkTblRec As BlockTableRecord = AcdTrn.GetObject(AcdBlkTblRecId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(AcdBlkTblRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check DimStyle Name
                                If SearchFound = False Then
                                    If SrcDst.Checked Then
                                        Dim AcdDstTblId As ObjectId = AcdDwg.DimStyleTableId
                                        Using AcdDstTbl As DimStyleTable = AcdDstTblId.GetObject(OpenMode.ForRead, False, True)
                                            For Each AcdDstTblRecId As ObjectId In AcdDstTbl

                                                Using AcdDstTblRec As DimStyleTableRecord = AcdTrn.GetObject(AcdDstTblRecId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(AcdDstTblRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check Group Name
                                If SearchFound = False Then
                                    If SrcGrp.Checked Then
                                        ' Groups are read from the group dictionary. Each entry's
                                        ' Value is the group's ObjectId, and the search string is
                                        ' the group name.
                                        Using AcdGrpDic As DBDictionary = AcdTrn.GetObject(AcdDwg.GroupDictionaryId, OpenMode.ForRead, False, True)
                                            For Each AcdGrpRecId As DictionaryEntry In AcdGrpDic

                                                Using AcdGrpRec As Group = AcdTrn.GetObject(AcdGrpRecId.Value, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(AcdGrpRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check Layer Name
                                If SearchFound = False Then
                                    If SrcLay.Checked Then
                                        Dim AcdLyrTblId As ObjectId = AcdDwg.LayerTableId
                                        ' Every layer table record is checked by name.
                                        Using AcdLyrTbl As LayerTable = AcdLyrTblId.GetObject(OpenMode.ForRead, False, True)
                                            For Each LyrTblRecId As ObjectId In AcdLyrTbl
                                                Using LyrTblRec As LayerTableRecord = AcdTrn.GetObject(LyrTblRecId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(LyrTblRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check Layout Name
                                If SearchFound = False Then
                                    If SrcLyo.Checked Then
                                        Dim AcdBlkTblId As ObjectId = AcdDwg.BlockTableId

                                        Using AcdLyoTbl As BlockTable = AcdBlkTblId.GetObject(OpenMode.ForRead, False, True)

                                            ' Layout names come from the Layout object of each
                                            ' block record marked IsLayout, which covers model
                                            ' space and every paper space record.
                                            For Each AcdBlkTblRecId As ObjectId In AcdLyoTbl

                                                Using AcdBlkTblRec As BlockTableRecord = AcdTrn.GetObject(AcdBlkTblRecId, OpenMode.ForRead, False, True)
                                                    If AcdBlkTblRec.IsLayout Then

                                                        Using AcdLyoTblRec As Layout = AcdTrn.GetObject(AcdBlkTblRec.LayoutId, OpenMode.ForRead, False, True)

                                                            SearchCheckWord(AcdLyoTblRec.LayoutName)
                                                            ' This Exit For leaves the loop over block records,
                                                            ' not just the Using block.
                                                            If SearchFound = True Then Exit For

                                                        End Using
                                                    End If
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check Linetype Name
                                If SearchFound = False Then
                                    If SrcLtp.Checked Then
                                        Dim AcdLtpTblId As ObjectId = AcdDwg.LinetypeTableId

                                        ' Every linetype table record is checked by name.
                                        Using AcdLtpTbl As LinetypeTable = AcdLtpTblId.GetObject(OpenMode.ForRead, False, True)

                                            For Each AcdLtpTblRecId As ObjectId In AcdLtpTbl

                                                Using AcdLyrTblRec As LinetypeTableRecord = AcdTrn.GetObject(AcdLtpTblRecId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(AcdLyrTblRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check Text StyleName
                                If SearchFound = False Then
                                    If SrcTst.Checked Then
                                        Dim AcdTstTblId As ObjectId = AcdDwg.TextStyleTableId

                                        ' Every text style table record is checked by name.
                                        Using AcdTstTbl As TextStyleTable = AcdTstTblId.GetObject(OpenMode.ForRead, False, True)

                                            For Each AcdTstTblRecId As ObjectId In AcdTstTbl

                                                Using AcdLyrTblRec As TextStyleTableRecord = AcdTrn.GetObject(AcdTstTblRecId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(AcdLyrTblRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check UCS Name
                                If SearchFound = False Then
                                    If SrcUcs.Checked Then
                                        Dim AcdUcsTblId As ObjectId = AcdDwg.UcsTableId

                                        ' Every named UCS in the UCS table is checked by name.
                                        Using AcdUcsTbl As UcsTable = AcdUcsTblId.GetObject(OpenMode.ForRead, False, True)

                                            For Each AcdUcsTblRecId As ObjectId In AcdUcsTbl

                                                Using AcdLyrTblRec As UcsTableRecord = AcdTrn.GetObject(AcdUcsTblRecId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(AcdLyrTblRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check View Name
                                If SearchFound = False Then
                                    If SrcVue.Checked Then
                                        Dim AcdVueTblId As ObjectId = AcdDwg.ViewTableId

                                        ' Every named view in the view table is checked by name.
                                        Using AcdVueTbl As ViewTable = AcdVueTblId.GetObject(OpenMode.ForRead, False, True)

                                            For Each AcdVueTblRecId As ObjectId In AcdVueTbl

                                                Using AcdLyrTblRec As ViewTableRecord = AcdTrn.GetObject(AcdVueTblRecId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(AcdLyrTblRec.Name)
                                                    If SearchFound = True Then Exit For
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check Xref
                                If SearchFound = False Then
                                    If SrcXrf.Checked Then
                                        Dim AcdBlkTblId As ObjectId = AcdDwg.BlockTableId

                                        Using AcdXrfTbl As BlockTable = AcdBlkTblId.GetObject(OpenMode.ForRead, False, True)

                                            ' Only records marked IsFromExternalReference are
                                            ' checked, and the search string is their stored
                                            ' PathName, for example '..\Base\Site.dwg'.
                                            For Each AcdBlkTblRecId As ObjectId In AcdXrfTbl

                                                Using AcdBlkTblRec As BlockTableRecord = AcdTrn.GetObject(AcdBlkTblRecId, OpenMode.ForRead, False, True)
                                                    If AcdBlkTblRec.IsFromExternalReference Then

                                                        SearchCheckWord(AcdBlkTblRec.PathName)
                                                        If SearchFound = True Then Exit For

                                                    End If
                                                End Using
                                            Next
                                        End Using
                                    End If
                                End If

                                'Check Drawing Properties
                                If SearchFound = False Then

                                    ' The builder is filled from the database's SummaryInfo and is
                                    ' used here only to read the standard and custom properties.
                                    Dim AcdSumInfBld As New DatabaseSummaryInfoBuilder(AcdDwg.SummaryInfo)

                                    'Title
                                    If SearchFound = False Then
                                        If SrcTit.Checked Then SearchCheckWord(AcdSumInfBld.Title)
                                    End If

                                    'Subject
                                    If SearchFound = False Then
                                        If SrcSub.Checked Then SearchCheckWord(AcdSumInfBld.Subject)
                                    End If

                                    'Author
                                    If SearchFound = False Then
                                        If SrcAut.Checked Then SearchCheckWord(AcdSumInfBld.Author)
                                    End If

                                    'KeyWords
                                    If SearchFound = False Then
                                        If SrcKey.Checked Then SearchCheckWord(AcdSumInfBld.Keywords)
                                    End If

                                    'Comments
                                    If SearchFound = False Then
                                        If SrcCom.Checked Then SearchCheckWord(AcdSumInfBld.Comments)
                                    End If

                                    'LastSavedBy
                                    If SearchFound = False Then
                                        If SrcLsb.Checked Then SearchCheckWord(AcdSumInfBld.LastSavedBy)
                                    End If

                                    'Revision Number
                                    If SearchFound = False Then
                                        If SrcRev.Checked Then SearchCheckWord(AcdSumInfBld.RevisionNumber)
                                    End If

                                    'Custom Properties
                                    If SearchFound = False AndAlso SrcCus.Checked Then

                                        ' Custom properties are searched as 'name=value'. With
                                        ' whole word only, the search word must equal the full
                                        ' pair, such as 'Client=North'; substring mode can match
                                        ' either side.
                                        For Each Itm As DictionaryEntry In AcdSumInfBld.CustomPropertyTable

                                            SearchCheckWord(Itm.Key & "=" & Itm.Value)
                                            If SearchFound = True Then Exit For
                                        Next
                                    End If
                                End If

                                ' The status text and the result entry are written only when the
                                ' any/all rule was met somewhere in this drawing.
                                If SearchFound = True Then
                                    DwgMsg = "Search word(s) found in drawing."

                                    'Add Found Word
                                    SrcRes.Items.Add(DwgFil)
                                End If
                            End Using
                        End Using
                        Catch Ex As System.Exception
                            ' Any exception while reading or walking the drawing marks it as
                            ' unreadable, and the loop moves on to the next row.
                            DwgMsg = "Skipped, Drawing could not be Read!"
                        End Try
                    Else
                        ' Reached when PrcAct was cleared between the row start and here. The loop
                        ' ends without writing this row's status or bumping the progress.
                        Exit For
                    End If
                End If

                'Add Message to Grid
                PrcGrd.Rows.Item(Row).Cells(1).Value = DwgMsg

                'Update Progress
                ProgressBump(ActEdt)

            Next Row

            Cursor = Cursors.Default
            DoEvents()

            ' Progress is stopped only on this path; the return at 680 keeps the 'Nothing to Do!'
            ' message for the empty-grid case.
            ProgressStop(ActEdt)
            Exit Sub
        End If

        MsgBox("Nothing to Do!", vbExclamation, Text)

    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click

        ' Help is looked up with the same ObjKey that names this form's registry section.
        ShowHelp(ActEdt, ObjKey)

    End Sub

    ''' <summary>
    ''' Saves each option checkbox under the ObjKey section, using the same value names that
    ''' MainForm_Load reads back.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        RegPutValue("ToolPac", ObjKey, "SrcTxt", SrcTxt.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcMtx", SrcMtx.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcAtt", SrcAtt.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcDim", SrcDim.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcLea", SrcLea.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcTol", SrcTol.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcImg", SrcImg.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcTbl", SrcTbl.Checked)

        RegPutValue("ToolPac", ObjKey, "SrcApp", SrcApp.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcBlk", SrcBlk.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcDst", SrcDst.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcGrp", SrcGrp.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcLay", SrcLay.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcLyo", SrcLyo.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcLtp", SrcLtp.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcTst", SrcTst.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcUcs", SrcUcs.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcVue", SrcVue.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcXrf", SrcXrf.Checked)

        RegPutValue("ToolPac", ObjKey, "SrcTit", SrcTit.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcSub", SrcSub.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcAut", SrcAut.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcKey", SrcKey.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcCom", SrcCom.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcLsb", SrcLsb.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcRev", SrcRev.Checked)
        RegPutValue("ToolPac", ObjKey, "SrcCus", SrcCus.Checked)
    End Sub

    ''' <summary>
    ''' Restores every option checkbox. With nothing stored yet, text, MText and attributes default
    ''' to on and all other options to off.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        'Read Registry Values
        SrcTxt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcTxt", True))
        SrcMtx.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcMtx", True))
        SrcAtt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcAtt", True))
        SrcDim.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcDim", False))
        SrcLea.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcLea", False))
        SrcTol.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcTol", False))
        SrcImg.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcImg", False))
        SrcTbl.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcTbl", False))

        SrcApp.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcApp", False))
        SrcBlk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcBlk", False))
        SrcDst.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcDst", False))
        SrcGrp.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcGrp", False))
        SrcLay.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcLay", False))
        SrcLyo.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcLyo", False))
        SrcLtp.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcLtp", False))
        SrcTst.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcTst", False))
        SrcUcs.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcUcs", False))
        SrcVue.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcVue", False))
        SrcXrf.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcXrf", False))

        SrcTit.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcTit", False))
        SrcSub.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcSub", False))
        SrcAut.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcAut", False))
        SrcKey.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcKey", False))
        SrcCom.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcCom", False))
        SrcLsb.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcLsb", False))
        SrcRev.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcRev", False))
        SrcCus.Checked = CBool(RegGetValue("ToolPac", ObjKey, "SrcCus", False))

        'Set Visibility for AlreMex
        If Not My.Application.Info.DirectoryPath.Contains(".bundle") Then
            ' DotBar is hidden unless the application's folder path contains '.bundle'.
            DotBar.Visible = False
        End If

        ' Cleared last, so IsInit stays True while the checkboxes are being set above.
        IsInit = False

    End Sub

    ''' <summary>
    ''' Adds the dropped paths through Add2Grid, which discards anything without a .dwg extension.
    ''' Unlike the other add paths, it also resizes the columns and leaves the current cell as it
    ''' is.
    ''' </summary>
    Private Sub PrcLst_DragDrop(sender As Object, e As DragEventArgs)

        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim File() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            'Add Files to List
            For I As Integer = 0 To File.Length - 1
                Add2Grid(File(I))
            Next

            'Sort Grid
            PrcGrd.AutoResizeColumns()
            PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

        End If

    End Sub

    Private Sub PrcLst_DragOver(sender As Object, e As DragEventArgs)

        ' Copy is offered only for file drops. Any other data keeps the default effect, so it
        ' cannot be dropped.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy

    End Sub
    ''' <summary>
    ''' Writes column 0 of each row in grid order, one path per line, in the format AddList_Click
    ''' reads back. StreamWriter replaces an existing file of the same name.
    ''' </summary>
    Private Sub SaveList_Click(sender As Object, e As EventArgs) Handles SavLst.Click
        Dim PrpDlg As New SaveFileDialog
        Dim FlsNam As String

        With PrpDlg
            .Title = "Create Data File"
            .Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            .RestoreDirectory = True
        End With

        If PrpDlg.ShowDialog = DialogResult.OK Then
            FlsNam = PrpDlg.FileName

            Try
                Using SW As New StreamWriter(FlsNam)

                    For R As Integer = 0 To PrcGrd.Rows.Count - 1

                        'Write LineData
                        SW.WriteLine(PrcGrd.Rows.Item(R).Cells(0).Value)
                    Next
                    SW.Close()
                End Using
            Catch Ex As Exception
                ' A write failure shows this message, and any lines written before it remain in
                ' the file.
                MsgBox("Error Creating File!", vbExclamation)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Serves as both Start and Stop. While DoProcess runs, a second click is handled inside one of
    ''' its DoEvents calls; that nested call takes the Else branch, clears PrcAct and resets the
    ''' caption, and DoProcess ends at its next PrcAct check.
    ''' </summary>
    Private Sub StartStop_Click(sender As Object, e As EventArgs) Handles StartStop.Click

        If PrcAct = False Then

            ' A run needs search text accepted by IsValid, and results from the previous run are
            ' cleared first.
            If SrcStr.Text.IsValid Then
                SrcRes.Items.Clear()
                StartStop.Text = "Stop"
                PrcAct = True
                DoEvents()
                DoProcess()
                ' The caption and flag are reset here after DoProcess returns, whether it finished
                ' or was stopped.
                StartStop.Text = "Start"
                PrcAct = False
                DoEvents()
            Else
                MsgBox("No Search String Specified", vbExclamation, Text)
            End If
        Else
            StartStop.Text = "Start"
            TopFrm.Text = "Process Files"
            PrcAct = False
            DoEvents()
        End If
    End Sub

    Private Sub TooDot_Click(sender As Object, e As EventArgs) Handles TooDot.Click

        ' Opens a fixed web address with the system's default handler.
        Process.Start("http://www.alremex.example")

    End Sub


    ''' <summary>
    ''' Adds one path to column 0 of PrcGrd only if its extension is .dwg in any case and no row
    ''' already holds the same path ignoring case. 'C:\A\x.DWG' is not added when 'c:\a\X.dwg' is
    ''' listed; paths are compared as given, so 'C:\A\..\A\x.dwg' counts as different.
    ''' </summary>
    Private Sub Add2Grid(ByVal AddNam As String)

        'Check Extension
        If Path.GetExtension(AddNam).ToUpper = ".DWG" Then

            Dim Row As Integer, AddRow As Boolean = True

            If PrcGrd.Rows.Count > 0 Then
                For Row = 0 To PrcGrd.Rows.Count - 1
                    If UCase(AddNam) = UCase(PrcGrd.Rows.Item(Row).Cells(0).Value) Then
                        AddRow = False
                        Exit For
                    End If
                Next Row
            End If

            If AddRow Then PrcGrd.Rows.Add(New Object() {AddNam})
        End If

    End Sub

    ''' <summary>
    ''' Compares one candidate string with every search word and sets each matching word's Fnd flag.
    ''' It then judges SearchFound from all flags gathered so far in this drawing, and it only ever
    ''' sets SearchFound, never clears it.
    ''' </summary>
    Private Sub SearchCheckWord(ChkStr As String)

        If ChkStr.IsValid Then

            For Idx As Short = 0 To UBound(SearchWords)

                Dim ChkStrg As String = SearchWords(Idx).Str

                'Convert Case
                If MatCas.Checked = False Then
                    ChkStr = UCase(ChkStr)
                    ChkStrg = UCase(ChkStrg)
                End If

                'Check Pattern
                If PatMat.Checked Then
                    If ChkStr Like ChkStrg Then SearchWords(Idx).Fnd = True

                    'Not Whole Word Only
                ElseIf HolOnl.Checked = False Then

                    'Search for Word in String
                    If ChkStrg.Length > 0 AndAlso InStr(ChkStr, ChkStrg) Then SearchWords(Idx).Fnd = True
                Else

                    'Search for Whole Word Only
                    If ChkStr = ChkStrg Then SearchWords(Idx).Fnd = True
                End If
            Next

            'Match All Words
            Dim AllTru As Boolean = False, AnyTru As Boolean = False, AfaTru As Boolean = False

            For I = 0 To UBound(SearchWords)

                'Set Success Flag
                If SearchWords(I).Fnd Then
                    AnyTru = True
                ElseIf SearchWords(I).Str.Length > 0 Then
                    AfaTru = True
                End If
            Next

            ' All-match needs a hit and no unmatched non-empty word, so empty entries from input
            ' such as 'A,,B' never block it.
            If AfaTru = False AndAlso AnyTru Then AllTru = True

            'Check for All Match Search
            If AllTru And SrcAll.Checked Then
                SearchFound = True

                'Check for Any Match Search
            ElseIf AnyTru And SrcAny.Checked Then
                SearchFound = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Joins all result paths with CRLF between them and no trailing line break, then puts the text
    ''' on the clipboard.
    ''' </summary>
    Private Sub SearchCopy_Click(sender As Object, e As EventArgs) Handles CpyClp.Click

        If SrcRes.Items.Count > 0 Then
            Dim SetClp As String = ""

            For Each Itm As String In SrcRes.Items
                SetClp &= IIf(SetClp.IsValid, vbCrLf, "") : SetClp &= Itm
            Next

            Clipboard.SetText(SetClp)
        End If

    End Sub

    Private Sub SearchDetails_Click(sender As Object, e As EventArgs) Handles ShoDet.Click

        'Verify a Match was Found
        If SrcRes.SelectedItems.Count = 1 Then
            ' With exactly one selection, SrcRes.Text is that item's path, which is passed to
            ' SetDrawing before the dialog is shown modally.
            Using LstDlg As New AcdDwgDetails

                LstDlg.SetDrawing(SrcRes.Text)
                LstDlg.ShowDialog()
            End Using
        Else
            MsgBox("Multiple Files Selected", vbExclamation, "ToolPac Search")
        End If

    End Sub

    ''' <summary>
    ''' Pattern mode clears and disables whole-word and match-case. With MatCas forced off,
    ''' SearchCheckWord upper-cases both sides, so patterns match without regard to case.
    ''' </summary>
    Private Sub SearchPatternMatch_CheckedChanged(sender As Object, e As EventArgs)

        If PatMat.Checked Then
            HolOnl.Checked = False : HolOnl.Enabled = False
            MatCas.Checked = False : MatCas.Enabled = False
        Else
            HolOnl.Enabled = True
            MatCas.Enabled = True
        End If

    End Sub

End Class
