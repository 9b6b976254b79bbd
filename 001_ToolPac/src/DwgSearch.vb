' Searches a list of drawing files for one or more comma-separated words. Each file is opened in
' memory with no document, and the code checks text-bearing entities, symbol table names, layouts,
' xref paths and summary properties, as chosen by check boxes. Files reach the grid PrcGrd from
' file and folder dialogs, a text list or drag and drop, and every route goes through Add2Grid,
' which keeps only unique .dwg paths. StartStop_Click runs DoProcess on the UI thread. DoProcess
' rebuilds SearchWords for each drawing and passes every candidate string to SearchCheckWord,
' which sets the shared SearchFound flag that lets the later loops stop early. A run can be
' stopped because DoEvents lets a second Start/Stop click or form closing clear PrcAct, which
' DoProcess checks between steps.
Imports System.IO
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports SupEditor = ToolPac.SupExtEditor
Imports SupGeneral = ToolPac.SupGenSystem
Imports SupRegistry = ToolPac.SupExtRegistry
Imports SupStrings = ToolPac.SupExtStrings

Public Class DwgSearch

    ''' <summary>
    ''' One search word and whether it has matched anywhere in the current drawing. Fnd is not reset
    ''' by SearchCheckWord, so different words can be satisfied by different entities of the same
    ''' file.
    ''' </summary>
    Private Structure SrcRec

        Dim Str As String
        Dim Fnd As Boolean
    End Structure

    ''' <summary>
    ''' Path of the drawing DoProcess is working on, taken from column 0 of the current grid row.
    ''' </summary>
    Private DwgFil As String = ""
    Private IsInit As Boolean = True
    ''' <summary>
    ''' True only while a run is active. StartStop_Click or MainForm_FormClosing clears it while
    ''' DoProcess yields through DoEvents, and DoProcess tests it before each row and between
    ''' stages.
    ''' </summary>
    Private PrcAct As Boolean = False
    ''' <summary>
    ''' Rebuilt from SrcStr at the start of each drawing, so Fnd flags never carry from one file to
    ''' the next.
    ''' </summary>
    Private SearchWords() As SrcRec
    ''' <summary>
    ''' Set by SearchCheckWord once the any/all rule is met. DoProcess resets it for each drawing
    ''' and tests it to skip the remaining entities, tables and properties.
    ''' </summary>
    Private SearchFound As Boolean
    ''' <summary>
    ''' Used both as the registry key holding the check box settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "DwgSrcFil"

    Private Sub AddClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddClr.Click

        ' Removes every row, including status text from an earlier run; the result list SrcRes is
        ' left as it is.
        PrcGrd.Rows.Clear()
        SupGeneral.DoEvents()
    End Sub

    Private Sub AddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFil.Click

        Dim FilNam As String

        Using FilDlg As New OpenFileDialog
            With FilDlg
                .Filter = "CAD Drawing Files (*.dwg)|*.dwg"
                .Title = "Select Drawing Files"
                .Multiselect = True
            End With
            If FilDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Each chosen path goes through Add2Grid, so a file that is already listed is not
                ' added a second time.
                For Each FilNam In FilDlg.FileNames
                    Add2Grid(FilNam)
                Next
                ' Sorting on the path column and clearing CurrentCell leaves the grid ordered with
                ' no row highlighted before a run.
                PrcGrd.Sort(PrcGrd.Columns(0), ListSortDirection.Ascending)
                PrcGrd.CurrentCell = Nothing
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Collects *.dwg files from the chosen folder, and also from its subfolders when Subfolders is
    ''' ticked, and adds them through Add2Grid.
    ''' </summary>
    Private Sub AddFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFol.Click

        Dim Rst As DialogResult
        Dim Fbd As New FolderBrowserDialog
        Dim ProDir As String
        Dim ProLst() As String = Nothing
        Dim SubDir As IO.DirectoryInfo
        Dim Dwgs() As String
        Dim NewLst As List(Of String)
        Dim SrcDir As DirectoryInfo
        Dim FilNam As String

        With Fbd
            .Description = "Select Folder to Scan"
            .ShowNewFolderButton = False
            Rst = .ShowDialog
            ProDir = .SelectedPath
        End With
        ' With Subfolders off, only the chosen folder is read. With it on, the top folder's files
        ' are read first and then the tree of each accepted immediate subfolder is appended.
        If Rst = Windows.Forms.DialogResult.OK Then
            If Not IncSub.Checked Then
                ProLst = Directory.GetFiles(ProDir, "*.dwg", SearchOption.TopDirectoryOnly)
            Else
                Cursor = Cursors.WaitCursor
                SupGeneral.DoEvents()
                'add folders with standard access to attribute list
                SrcDir = New IO.DirectoryInfo(ProDir)
                ProLst = Directory.GetFiles(ProDir, "*.dwg", SearchOption.TopDirectoryOnly)
                ' An immediate subfolder is taken only when its attributes equal one of these sets
                ' exactly. Directory alone is 16; Directory Or Hidden is 18, which is not listed,
                ' so such a folder is skipped. Folders below an accepted one are all taken, except
                ' those that cannot be read.
                Dim AllowAtr As New List(Of Integer)(New Integer() {FileAttributes.Directory,
                                             FileAttributes.Directory Or FileAttributes.ReadOnly,
                                             FileAttributes.Directory Or FileAttributes.Archive,
                                             FileAttributes.Directory Or FileAttributes.NotContentIndexed,
                                             FileAttributes.Directory Or FileAttributes.Hidden Or FileAttributes.NotContentIndexed,
                                             FileAttributes.Directory Or FileAttributes.Archive Or FileAttributes.NotContentIndexed})

                For Each SubDir In SrcDir.GetDirectories
                    If AllowAtr.Contains(SubDir.Attributes) Then
                        ' The helper returns every drawing in the tree below this subfolder. The
                        ' array is rebuilt with them appended, so earlier entries keep their place
                        ' until the grid is sorted.
                        Dwgs = SupGenSystem.GetFiles(SubDir.FullName, "*.dwg", SearchOption.AllDirectories)
                        NewLst = New List(Of String)
                        If Not ProLst Is Nothing Then NewLst.AddRange(ProLst)
                        NewLst.AddRange(Dwgs)
                        ProLst = NewLst.ToArray
                    End If
                Next
                Cursor = Cursors.Default
                SupGeneral.DoEvents()
            End If
            ' ProLst holds the files gathered above.
            If ProLst IsNot Nothing Then
                ' Add2Grid drops duplicates of paths already in the grid, so scanning the same
                ' folder twice adds nothing new.
                For Each FilNam In ProLst
                    Add2Grid(FilNam)
                Next
            End If
            PrcGrd.Sort(PrcGrd.Columns(0), ListSortDirection.Ascending)
            PrcGrd.CurrentCell = Nothing
        End If
    End Sub

    Private Sub AddList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLst.Click

        Dim ImpDlg As OpenFileDialog
        Dim SrcLin As String

        ImpDlg = New OpenFileDialog
        ImpDlg.Title = "Select Data Source"
        ImpDlg.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        ImpDlg.RestoreDirectory = True
        If ImpDlg.ShowDialog() = DialogResult.OK Then
            Try
                Cursor = Cursors.WaitCursor
                PrcGrd.SuspendLayout()
                ' Each line that passes SupStrings.IsValid is treated as one path. Add2Grid then
                ' rejects lines that do not end in .dwg or are already listed.
                Using SrcFil As New IO.StreamReader(ImpDlg.FileName)
                    With SrcFil
                        Do While .Peek >= 0
                            SrcLin = .ReadLine()
                            If SupStrings.IsValid(SrcLin) Then Add2Grid(SrcLin)
                        Loop
                        .Close()
                    End With
                End Using
            Catch
                ' Any read error shows a single message. Rows added before the error stay, and
                ' Finally still sorts the grid and restores layout and cursor.
                MsgBox("Error Reading File!", MsgBoxStyle.Exclamation)
            Finally
                PrcGrd.Sort(PrcGrd.Columns(0), ListSortDirection.Ascending)
                PrcGrd.ResumeLayout()
                Cursor = Cursors.Default
                SupGeneral.DoEvents()
            End Try
            PrcGrd.CurrentCell = Nothing
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        ' When OpnExi is ticked, every selected result path is added to AppSupport.OpnCol before
        ' the form closes; if nothing is selected, nothing is added.
        If SrcRes.Items.Count > 0 AndAlso OpnExi.Checked Then
            For Indx As Integer = 0 To SrcRes.Items.Count - 1
                If SrcRes.GetSelected(Indx) = True Then AppSupport.OpnCol.Add(SrcRes.Items(Indx))
            Next
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Works through the grid rows in order and writes a status into column 1 of each row: a skip
    ''' reason, an unreadable message, a found message, or an empty string when no match was made.
    ''' For each readable drawing, the entities of model and paper space blocks are checked first,
    ''' then the ticked tables, then the summary properties. Every stage runs only while SearchFound
    ''' is still False.
    ''' </summary>
    Private Sub DoProcess()

        Dim Res As String
        Dim DwgSiz As Long = 0
        Dim EstSiz As Long
        Dim RowNdx As Integer

        If PrcGrd.Rows.Count > 0 Then
            Cursor = Cursors.WaitCursor
            SupGeneral.DoEvents()
            SupEditor.ProgressInit(SupEditor.ActEdt, "Searching:", PrcGrd.Rows.Count)
            'process file list
            For RowNdx = 0 To PrcGrd.Rows.Count - 1
                Res = ""
                ' PrcAct is tested before yielding and again after DoEvents, because the Stop
                ' click or form closing is handled inside that DoEvents call.
                If Not PrcAct Then Exit For
                PrcGrd.Rows(RowNdx).Selected = True
                PrcGrd.FirstDisplayedScrollingRowIndex = RowNdx
                SupGeneral.DoEvents()
                ' The row count is checked again because the grid could have been cleared while
                ' events were being pumped.
                If Not PrcAct OrElse RowNdx >= PrcGrd.Rows.Count Then Exit For
                DwgFil = PrcGrd.Rows(RowNdx).Cells(0).Value
                'file checks
                If Not System.IO.File.Exists(DwgFil) Then
                    Res = "Skipped, Drawing File Missing!"
                ElseIf System.IO.File.Exists(Path.ChangeExtension(DwgFil, "dwl")) Then
                    Res = "Skipped, Drawing Lock Found!"
                ElseIf (System.IO.File.GetAttributes(DwgFil) And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                    Res = "Skipped, Drawing is Read Only!"
                ElseIf SupEditor.DwgVersInt(DwgFil) > SupEditor.VersionNum(SupEditor.ActEdt) Then
                    Res = "Skipped, Drawing Version Higher!"
                End If
                'process drawing
                If System.IO.File.Exists(DwgFil) Then DwgSiz = FileLen(DwgFil)
                EstSiz = DwgSiz
                ' An empty Res means every file check passed; any skip reason leaves the drawing
                ' unopened.
                If Res.Length = 0 Then
                    If Not PrcAct Then Exit For
                    TopFrm.Text = "Processing (" & DwgFil & ")"
                    Try
                    ' The database is built empty, with no default objects and no document, and is
                    ' filled by ReadDwgFile. The Using blocks dispose the transaction and the
                    ' database even when a Stop exits the row loop from inside them.
                    Using TmpDat As New Database(False, False)
                        TmpDat.ReadDwgFile(DwgFil, System.IO.FileShare.ReadWrite, False, Nothing)
                        Using TmpTrx As Transaction = TmpDat.TransactionManager.StartTransaction
                            SearchFound = False
                            'set up search array
                            Dim TmpArr() As String = SrcStr.Text.Split(",")
                            ReDim SearchWords(UBound(TmpArr))
                            For TmpCtr As Short = 0 To UBound(TmpArr)
                                SearchWords(TmpCtr).Str = TmpArr(TmpCtr).ToString.Trim
                                SearchWords(TmpCtr).Fnd = False
                            Next
                            Dim TmpBlkTab As BlockTable = TmpTrx.GetObject(TmpDat.BlockTableId, OpenMode.ForRead, False, True)
                            For Each TmpBlkObjId As ObjectId In TmpBlkTab
                                If SearchFound Then Exit For
                                Dim TmpBlkTbl As BlockTableRecord = TmpTrx.GetObject(TmpBlkObjId, OpenMode.ForRead, False, True)
                                Dim BlkChk As Boolean = False
                                ' Blocks whose names start with *MODEL or *PAPER are scanned
                                ' entity by entity below. Blocks starting with *D are scanned here
                                ' only for their MText, and only when SrcDim is ticked.
                                If TmpBlkTbl.Name.ToUpper.StartsWith("*MODEL") Then
                                    BlkChk = True
                                ElseIf TmpBlkTbl.Name.ToUpper.StartsWith("*PAPER") Then
                                    BlkChk = True
                                ElseIf TmpBlkTbl.Name.ToUpper.StartsWith("*D") AndAlso SrcDim.Checked = True Then
                                    For Each TmpBlkRec As ObjectId In TmpBlkTbl
                                        Dim TmpEnt As Entity = TmpTrx.GetObject(TmpBlkRec, OpenMode.ForRead, False, True)
                                        If TmpEnt.GetType.Name = "MText" Then
                                            Dim TmpTxt As MText = TmpEnt
                                            Dim TmpMtx As String = TmpTxt.Contents
                                            ' Contents keeps MText format codes, so a leading
                                            ' "\A1;" is removed first: "\A1;12.50" is compared as
                                            ' "12.50". This loop does not stop on a hit, so it
                                            ' runs through the whole block.
                                            If TmpMtx.StartsWith("\A1;") Then TmpMtx = Mid(TmpMtx, 5, Len(TmpMtx) - 4)
                                            SearchCheckWord(TmpMtx)
                                        End If
                                    Next
                                End If
                                If BlkChk Then
                                    For Each TmpBtrRec As ObjectId In TmpBlkTbl
                                        If SearchFound Then Exit For
                                        Dim TmpEnt As Entity = TmpTrx.GetObject(TmpBtrRec, OpenMode.ForRead, False, True)
                                        ' Dispatch uses the exact runtime type name, so only
                                        ' entities whose class name equals one of these cases are
                                        ' examined; any other type is passed over.
                                        Select Case TmpEnt.GetType.Name
                                            Case "BlockReference"
                                                Dim TmpRef As BlockReference = TmpEnt
                                                If SrcAtt.Checked Then
                                                    If TmpRef.AttributeCollection.Count > 0 Then
                                                        Dim TmpCol As Teigha.DatabaseServices.AttributeCollection = TmpRef.AttributeCollection
                                                        For Each TmpAttId As ObjectId In TmpCol
                                                            Dim TmpAtt As AttributeReference = TmpAttId.GetObject(OpenMode.ForRead)
                                                            SearchCheckWord(TmpAtt.TextString)
                                                            If SearchFound Then Exit For
                                                        Next
                                                        ' This Exit For is outside the attribute loop, so a
                                                        ' hit here ends the scan of the whole block's
                                                        ' entities.
                                                        If SearchFound Then Exit For
                                                    End If
                                                End If
                                            Case "FeatureControlFrame"
                                                If SrcTol.Checked Then
                                                    Dim TmpTol As FeatureControlFrame = TmpEnt
                                                    SearchCheckWord(TmpTol.Text)
                                                End If
                                            Case "RasterImage"
                                                If SrcImg.Checked Then
                                                    Dim TmpRas As RasterImage = TmpEnt
                                                    Dim TmpDef As RasterImageDef = TmpTrx.GetObject(TmpRas.ImageDefId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(TmpDef.SourceFileName)
                                                End If
                                            Case "Leader"
                                                If SrcLea.Checked Then
                                                    Dim TmpLea As Leader = TmpEnt
                                                    Try
                                                        ' Annotation may be empty or not an MText. The
                                                        ' exception is swallowed so that one such leader
                                                        ' neither stops the scan nor marks the drawing
                                                        ' unreadable.
                                                        Dim TmpLtr As MText = TmpTrx.GetObject(TmpLea.Annotation, OpenMode.ForRead, False, True)
                                                        SearchCheckWord(TmpLtr.Text)
                                                    Catch ex As System.Exception
                                                    End Try
                                                End If
                                            Case "MLeader"
                                                If SrcMle.Checked Then
                                                    Dim TmpLdr As MLeader = TmpEnt
                                                    ' For block content, each attribute definition is
                                                    ' checked until a hit. Its value is read from this
                                                    ' leader through GetBlockAttribute.
                                                    If TmpLdr.ContentType = ContentType.BlockContent Then
                                                        ' BlockContentId names the block shown by this
                                                        ' leader. Its attribute definitions are used as keys
                                                        ' to fetch this leader's own attribute values.
                                                        Dim TmpAttId As ObjectId = TmpLdr.BlockContentId
                                                        Dim TmpLdrBtr As BlockTableRecord = TmpAttId.GetObject(OpenMode.ForRead)
                                                        If TmpLdrBtr.HasAttributeDefinitions = True Then
                                                            For Each LdrRec As ObjectId In TmpLdrBtr
                                                                Dim TmpAtt As Entity = LdrRec.GetObject(OpenMode.ForRead)
                                                                If TypeOf (TmpAtt) Is AttributeDefinition Then
                                                                    Dim TmpAtr As AttributeDefinition = TmpAtt
                                                                    Dim TmpAtRf As AttributeReference = TmpLdr.GetBlockAttribute(LdrRec)
                                                                    ' GetBlockAttribute returns an object that is not
                                                                    ' taken from the transaction, so Using disposes it
                                                                    ' here.
                                                                    Using TmpAtRf
                                                                        SearchCheckWord(TmpAtRf.TextString)
                                                                    End Using
                                                                    If SearchFound Then Exit For
                                                                End If
                                                            Next
                                                        End If
                                                    ElseIf TmpLdr.ContentType = ContentType.MTextContent Then
                                                        Dim TmpMtx As MText = TmpLdr.MText
                                                        SearchCheckWord(TmpMtx.Text)
                                                    End If
                                                End If
                                            Case "MText"
                                                If SrcMtx.Checked Then
                                                    Dim TmpMtx As MText = TmpEnt
                                                    SearchCheckWord(TmpMtx.Text)
                                                End If
                                            Case "Table"
                                                If SrcTbl.Checked Then
                                                    Dim TmpTbl As Table = TmpEnt
                                                    ' Cells are read row by row using their display
                                                    ' text. The three Exit For statements leave the
                                                    ' column loop, then the row loop, then the block's
                                                    ' entity loop.
                                                    For TmpRow As Int64 = 0 To TmpTbl.Rows.Count - 1
                                                        For TmpCol As Int64 = 0 To TmpTbl.Columns.Count - 1
                                                            SearchCheckWord(TmpTbl.TextString(TmpRow, TmpCol, FormatOption.IgnoreMixedUnits))
                                                            If SearchFound Then Exit For
                                                        Next
                                                        If SearchFound Then Exit For
                                                    Next
                                                    If SearchFound Then Exit For
                                                End If
                                            Case "DBText"
                                                If SrcTxt.Checked Then
                                                    Dim TmpTxt As DBText = TmpEnt
                                                    SearchCheckWord(TmpTxt.TextString)
                                                End If
                                        End Select
                                    Next
                                End If
                            Next
                            ' A Stop pressed during the entity scan abandons this drawing before
                            ' the table searches start, and the row keeps an empty status.
                            If Not PrcAct Then Exit For
                            'look at application names
                            If SearchFound = False AndAlso SrcApp.Checked Then
                                ' Each table search below runs only if nothing has been found yet
                                ' and its check box is ticked. Inside each one, scanning stops at
                                ' the first record that completes a match.
                                Using TmpTbl As RegAppTable = TmpDat.RegAppTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpID As ObjectId In TmpTbl
                                        Using TmpRecord As RegAppTableRecord = TmpTrx.GetObject(TmpID, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpRecord.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at blocks
                            If SearchFound = False AndAlso SrcBlk.Checked Then
                                ' Block names include the model and paper space blocks and
                                ' anonymous blocks, not only named user blocks.
                                Using TmpTbl As BlockTable = TmpDat.BlockTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpID As ObjectId In TmpTbl
                                        Using TmpRecord As BlockTableRecord = TmpTrx.GetObject(TmpID, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpRecord.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at dimstyles
                            If SearchFound = False AndAlso SrcDst.Checked Then
                                Using TmpTbl As DimStyleTable = TmpDat.DimStyleTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpID As ObjectId In TmpTbl
                                        Using TmpRecord As DimStyleTableRecord = TmpTrx.GetObject(TmpID, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpRecord.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at groups
                            If SearchFound = False AndAlso SrcGrp.Checked Then
                                Using TmpTbl As DBDictionary = TmpTrx.GetObject(TmpDat.GroupDictionaryId, OpenMode.ForRead, False, True)
                                    For Each TmpID As DictionaryEntry In TmpTbl
                                        Using TmpGrp As Group = TmpTrx.GetObject(TmpID.Value, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpGrp.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at layers
                            If SearchFound = False AndAlso SrcLay.Checked Then
                                Using TmpTbl As LayerTable = TmpDat.LayerTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpID As ObjectId In TmpTbl
                                        Using TmpRecord As LayerTableRecord = TmpTrx.GetObject(TmpID, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpRecord.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at layouts
                            If SearchFound = False AndAlso SrcLyo.Checked Then
                                ' Layout names are reached through the block records flagged as
                                ' layouts, following each record's LayoutId.
                                Using TmpBlk As BlockTable = TmpDat.BlockTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpBlkObjId As ObjectId In TmpBlk
                                        Using TmpBlkTbl As BlockTableRecord = TmpTrx.GetObject(TmpBlkObjId, OpenMode.ForRead, False, True)
                                            If TmpBlkTbl.IsLayout Then
                                                Using TmpLay As Layout = TmpTrx.GetObject(TmpBlkTbl.LayoutId, OpenMode.ForRead, False, True)
                                                    SearchCheckWord(TmpLay.LayoutName)
                                                    If SearchFound Then Exit For
                                                End Using
                                            End If
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at linetypes
                            If SearchFound = False AndAlso SrcLtp.Checked Then
                                Using TmpTbl As LinetypeTable = TmpDat.LinetypeTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpID As ObjectId In TmpTbl
                                        Using TmpRecord As LinetypeTableRecord = TmpTrx.GetObject(TmpID, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpRecord.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at textstyles
                            If SearchFound = False AndAlso SrcTst.Checked Then
                                Using TmpTbl As TextStyleTable = TmpDat.TextStyleTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpID As ObjectId In TmpTbl
                                        Using TmpRecord As TextStyleTableRecord = TmpTrx.GetObject(TmpID, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpRecord.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at ucs
                            If SearchFound = False AndAlso SrcUcs.Checked Then
                                Using TmpTbl As UcsTable = TmpDat.UcsTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpID As ObjectId In TmpTbl
                                        Using TmpRecord As UcsTableRecord = TmpTrx.GetObject(TmpID, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpRecord.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at views
                            If SearchFound = False AndAlso SrcVue.Checked Then
                                Using TmpTbl As ViewTable = TmpDat.ViewTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpID As ObjectId In TmpTbl
                                        Using TmpRecord As ViewTableRecord = TmpTrx.GetObject(TmpID, OpenMode.ForRead, False, True)
                                            SearchCheckWord(TmpRecord.Name)
                                            If SearchFound Then Exit For
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at xrefs
                            If SearchFound = False AndAlso SrcXrf.Checked Then
                                Using TmpBlk As BlockTable = TmpDat.BlockTableId.GetObject(OpenMode.ForRead, False, True)
                                    For Each TmpBlkObjId As ObjectId In TmpBlk
                                        Using TmpBlkTbl As BlockTableRecord = TmpTrx.GetObject(TmpBlkObjId, OpenMode.ForRead, False, True)
                                            ' Only xref block records are checked, and their
                                            ' stored path is compared rather than the block name.
                                            If TmpBlkTbl.IsFromExternalReference Then
                                                SearchCheckWord(TmpBlkTbl.PathName)
                                                If SearchFound Then Exit For
                                            End If
                                        End Using
                                    Next
                                End Using
                            End If
                            'look at summary info
                            If SearchFound = False Then
                                ' The builder copies the drawing's summary info so that its fields
                                ' can be read one by one. The field checks run in order and stop
                                ' once SearchFound is set.
                                Dim SumInf As New DatabaseSummaryInfoBuilder(TmpDat.SummaryInfo)
                                If SearchFound = False AndAlso SrcTit.Checked Then SearchCheckWord(SumInf.Title)
                                If SearchFound = False AndAlso SrcSub.Checked Then SearchCheckWord(SumInf.Subject)
                                If SearchFound = False AndAlso SrcAut.Checked Then SearchCheckWord(SumInf.Author)
                                If SearchFound = False AndAlso SrcKey.Checked Then SearchCheckWord(SumInf.Keywords)
                                If SearchFound = False AndAlso SrcCom.Checked Then SearchCheckWord(SumInf.Comments)
                                If SearchFound = False AndAlso SrcLsb.Checked Then SearchCheckWord(SumInf.LastSavedBy)
                                If SearchFound = False AndAlso SrcRev.Checked Then SearchCheckWord(SumInf.RevisionNumber)
                                If SearchFound = False AndAlso SrcCus.Checked Then
                                    Dim CstTbl As IDictionary = SumInf.CustomPropertyTable
                                    For Each CstEnt As DictionaryEntry In CstTbl
                                        ' Each custom property is tested as "Key=Value", so a
                                        ' property Job with value 42 is compared as "Job=42".
                                        SearchCheckWord(CstEnt.Key & "=" & CstEnt.Value)
                                        If SearchFound = True Then Exit For
                                    Next
                                End If
                            End If
                            If SearchFound = True Then
                                Res = "Search word(s) found in drawing."
                                ' Only drawings that match are listed in SrcRes; Cancel_Click,
                                ' SearchCopy_Click and SearchDetails_Click work from that list.
                                SrcRes.Items.Add(DwgFil)
                            End If
                        End Using
                    End Using
                    Catch DwgErr As System.Exception
                        Res = "Skipped, Drawing Could Not Be Read!"
                    End Try
                End If
                ' Status is written even for skipped rows; when no match is found it is the empty
                ' string set at the top of the loop.
                PrcGrd.Rows(RowNdx).Cells(1).Value = Res
                SupEditor.ProgressBump(SupEditor.ActEdt)
            Next
            Cursor = Cursors.Default
            SupGeneral.DoEvents()
            SupEditor.ProgressStop(SupEditor.ActEdt)
        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click

        ' Opens the help topic registered under ObjKey.
        SupEditor.ShowHelp(SupEditor.ActEdt, ObjKey)

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Clearing PrcAct first lets a run that is still in progress stop at its next check.
        PrcAct = False
        ' Every check box is saved under ObjKey with a value name equal to the control name.
        ' MainForm_Load reads the same names back, so the two lists must be kept in step.
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcTxt", SrcTxt.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcMtx", SrcMtx.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcAtt", SrcAtt.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcDim", SrcDim.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcLea", SrcLea.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcTol", SrcTol.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcImg", SrcImg.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcTbl", SrcTbl.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcApp", SrcApp.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcBlk", SrcBlk.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcDst", SrcDst.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcGrp", SrcGrp.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcLay", SrcLay.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcLyo", SrcLyo.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcLtp", SrcLtp.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcTst", SrcTst.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcUcs", SrcUcs.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcVue", SrcVue.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcXrf", SrcXrf.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcTit", SrcTit.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcSub", SrcSub.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcAut", SrcAut.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcKey", SrcKey.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcCom", SrcCom.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcLsb", SrcLsb.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcRev", SrcRev.Checked)
        SupRegistry.RegPutValue("ToolPac", ObjKey, "SrcCus", SrcCus.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Defaults apply when no value is stored yet: plain text, MText and attributes are
        ' searched, and everything else is off.
        SrcTxt.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcTxt", True)
        SrcMtx.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcMtx", True)
        SrcAtt.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcAtt", True)
        SrcDim.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcDim", False)
        SrcLea.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcLea", False)
        SrcTol.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcTol", False)
        SrcImg.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcImg", False)
        SrcTbl.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcTbl", False)
        SrcApp.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcApp", False)
        SrcBlk.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcBlk", False)
        SrcDst.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcDst", False)
        SrcGrp.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcGrp", False)
        SrcLay.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcLay", False)
        SrcLyo.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcLyo", False)
        SrcLtp.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcLtp", False)
        SrcTst.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcTst", False)
        SrcUcs.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcUcs", False)
        SrcVue.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcVue", False)
        SrcXrf.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcXrf", False)
        SrcTit.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcTit", False)
        SrcSub.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcSub", False)
        SrcAut.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcAut", False)
        SrcKey.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcKey", False)
        SrcCom.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcCom", False)
        SrcLsb.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcLsb", False)
        SrcRev.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcRev", False)
        SrcCus.Checked = SupRegistry.RegGetValue("ToolPac", ObjKey, "SrcCus", False)
        ' The DotBar strip stays visible only when the application runs from a folder path
        ' containing ".bundle".
        If My.Application.Info.DirectoryPath.Contains(".bundle") = False Then DotBar.Visible = False
        IsInit = False
    End Sub

    Private Sub PrcLst_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        Dim Data() As String
        Dim Indx As Integer

        ' Each dropped path goes through Add2Grid, so folders and non-drawing files are rejected
        ' by the extension test.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Data = e.Data.GetData(DataFormats.FileDrop)
            For Indx = 0 To Data.Length - 1
                Add2Grid(Data(Indx))
            Next
            PrcGrd.AutoResizeColumns()
            PrcGrd.Sort(PrcGrd.Columns(0), ListSortDirection.Ascending)
        End If
    End Sub

    Private Sub PrcLst_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        ' Only file drops get the Copy effect; any other data keeps the default effect set by the
        ' framework.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub SaveList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavLst.Click

        Dim ExpDlg As SaveFileDialog
        Dim RowIdx As Integer

        ExpDlg = New SaveFileDialog
        ExpDlg.Title = "Create Data File"
        ExpDlg.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
        ExpDlg.RestoreDirectory = True
        If ExpDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                Using DesFil As New IO.StreamWriter(ExpDlg.FileName)
                    With DesFil
                        ' One path per line, in grid order, which is the format AddList_Click
                        ' reads back.
                        For RowIdx = 0 To PrcGrd.Rows.Count - 1
                            .WriteLine(PrcGrd.Rows(RowIdx).Cells(0).Value)
                        Next
                        .Close()
                    End With
                End Using
            Catch
                MsgBox("Error Creating File!", MsgBoxStyle.Exclamation)
            End Try
            Return
        End If
    End Sub

    Private Sub StartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartStop.Click

        ' When idle, a valid search string starts a run. DoProcess blocks here until it finishes
        ' or is stopped, then the button label and PrcAct are reset.
        If PrcAct = False Then
            If SupStrings.IsValid(SrcStr.Text) Then
                ' The results of the previous run are cleared before searching begins.
                SrcRes.Items.Clear()
                StartStop.Text = "Stop"
                PrcAct = True
                SupGeneral.DoEvents()
                DoProcess()
                StartStop.Text = "Start"
                PrcAct = False
                SupGeneral.DoEvents()
            Else
                MsgBox("No Search String Specified", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            ' This branch is reached through DoEvents while DoProcess is still running. Clearing
            ' PrcAct makes DoProcess leave its loop at the next check, and the first call of this
            ' handler then finishes.
            StartStop.Text = "Start"
            TopFrm.Text = "Process Files"
            PrcAct = False
            SupGeneral.DoEvents()
        End If
    End Sub

    Private Sub TooDot_Click(sender As Object, e As EventArgs) Handles TooDot.Click

        ' Hands a fixed web address to the shell, which opens it in the default handler.
        Process.Start("http://www.alremex.com")
    End Sub
    ''' <summary>
    ''' Adds a path to column 0 only when its extension is .dwg in any letter case and no existing
    ''' row holds the same path ignoring case, so "C:\A\X.DWG" and "c:\a\x.dwg" count as one. The
    ''' local DwgFil is a flag and has nothing to do with the field of the same name.
    ''' </summary>
    Private Sub Add2Grid(AddNam As String)

        Dim DwgFil As Boolean = True
        Dim RowIdx As Integer

        'only allow drawing files
        If Path.GetExtension(AddNam).ToUpper = ".DWG" Then
            If PrcGrd.Rows.Count > 0 Then
                For RowIdx = 0 To PrcGrd.Rows.Count - 1
                    If UCase(AddNam) = UCase(PrcGrd.Rows(RowIdx).Cells(0).Value) Then
                        DwgFil = False
                        Exit For
                    End If
                Next
            End If
            If DwgFil = True Then
                PrcGrd.Rows.Add(AddNam)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests one candidate string against every search word, setting Fnd on each word that matches.
    ''' It then sets SearchFound when all words are marked and SrcAll is ticked, or when at least
    ''' one is marked and SrcAny is ticked. Null or invalid strings are ignored. Because Fnd
    ''' persists within a drawing, searching "PUMP,VALVE" in all mode can be satisfied by "PUMP 1"
    ''' in one text and "VALVE 2" in another.
    ''' </summary>
    Private Sub SearchCheckWord(ChkStr As String)

        Dim HitChk As Boolean
        Dim HavFnd As Boolean
        Dim HavMis As Boolean
        Dim CurWrd As String

        If SupStrings.IsValid(ChkStr) Then
            'check each search word
            For Indx As Short = 0 To UBound(SearchWords)
                CurWrd = SearchWords(Indx).Str
                ' Without Match Case, both sides are uppercased, so "pump" matches "PUMP 1".
                If Not MatCas.Checked Then
                    ChkStr = UCase(ChkStr)
                    CurWrd = UCase(CurWrd)
                End If
                If PatMat.Checked Then
                    ' Like must match the whole string, so "PUMP*" matches "PUMP 12" but not "MAIN
                    ' PUMP", while "*PUMP*" matches both.
                    If ChkStr Like CurWrd Then SearchWords(Indx).Fnd = True
                Else
                    If Not HolOnl.Checked Then
                        ' InStr returns a position greater than 0 for an empty word, so the length
                        ' test lets an empty word count as found only in all-words mode, where it
                        ' does not block the other words.
                        If InStr(ChkStr, CurWrd) > 0 AndAlso (Len(CurWrd) > 0 OrElse SrcAll.Checked) Then SearchWords(Indx).Fnd = True
                    Else
                        ' Whole Only requires exact equality, so "PUMP" matches a text of "PUMP"
                        ' but not "PUMP 1".
                        If ChkStr = CurWrd Then SearchWords(Indx).Fnd = True
                    End If
                End If
            Next
            'check for complete hit
            HitChk = False
            HavFnd = False
            HavMis = False
            For Indx = 0 To UBound(SearchWords)
                If SearchWords(Indx).Fnd Then
                    HavFnd = True
                Else
                    HavMis = True
                End If
            Next
            If HavMis = False Then HitChk = True
            'all search words found
            If HitChk = True And SrcAll.Checked Then
                SearchFound = True
                'any search word found 
            ElseIf HavFnd = True And SrcAny.Checked Then
                SearchFound = True
            End If
        End If
    End Sub

    Private Sub SearchCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CpyClp.Click

        Dim FilStr As String
        Dim LinStr As String

        If SrcRes.Items.Count > 0 Then
            FilStr = ""
            ' Paths are joined with newlines, and the IsValid test on the growing string keeps a
            ' newline from coming before the first path.
            For Each LinStr In SrcRes.Items
                FilStr &= IIf(SupStrings.IsValid(FilStr), vbNewLine, "") & LinStr
            Next
            Clipboard.SetText(FilStr)
        End If
    End Sub

    Private Sub SearchDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoDet.Click

        Dim DetFrm As AcdDwgDetails

        ' The details dialog is shown only for a single selection; SrcRes.Text then holds that
        ' item's path.
        If SrcRes.SelectedItems.Count = 1 Then
            DetFrm = New AcdDwgDetails
            DetFrm.SetDrawing(SrcRes.Text)
            DetFrm.ShowDialog()
            DetFrm.Dispose()
        Else
            MsgBox("Multiple Files Selected", MsgBoxStyle.Exclamation, "ToolPac Search")
        End If
    End Sub

    Private Sub SearchPatternMatch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Pattern mode clears and disables Whole Only and Match Case. SearchCheckWord therefore
        ' uppercases both sides before Like, which makes patterns case-insensitive.
        If PatMat.Checked Then
            HolOnl.Checked = False
            HolOnl.Enabled = False
            MatCas.Checked = False
            MatCas.Enabled = False
        Else
            HolOnl.Enabled = True
            MatCas.Enabled = True
        End If
    End Sub
End Class
