' Batch-renames or copies drawing files, building each new name from an attribute value in a
' chosen block or from the drawing's summary and custom properties. The drawing list's grid
' supplies full paths. A scan pass (ScnDwg_Click) opens each drawing in a side database to fill
' BlkDic and the block, attribute and property pickers, so block mode needs a scan before
' accepting. The accept pass reopens each drawing, builds the name, then copies or moves the file.
' Both passes apply the same skip checks and write status text into column 3 of that grid. Options
' and texts are restored from the registry on load and saved on close.
#Region "Imports"

Imports System.IO
Imports System.Windows.Forms
Imports Teigha.DatabaseServices

#End Region



''' <summary>
''' The option pairs OptBlk/OptPrp and TarRen/TarCpy choose the name source and the output action;
''' every handler reads their Checked state directly instead of caching it.
''' </summary>
Public Class DwgRename
    Inherits Form

#Region "Form Level Declarations"
    ''' <summary>
    ''' Maps each attributed block name found by a scan to its TagList; the first drawing to
    ''' contribute a name wins, and entries persist across repeated scans for the life of the form.
    ''' </summary>
    Private BlkDic As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Registry subkey under "ToolPac" for this form's settings, also passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "DwgRenFil"
#End Region

#Region "Form Overrides"

    ''' <summary>
    ''' Validates inputs, then for each listed drawing builds a new base name, applies the copy or
    ''' rename, writes a status to column 3 and adds a report row for each completed action.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        'stores errorstring
        Dim ErrStr As String = ""

        'no files error
        If DwgLst.PrcLst.Rows.Count = 0 Then
            ' Each later check may overwrite this message, so when several fail only the last is
            ' shown; e.g. no files plus no target folder reports only the folder message.
            ErrStr = "No Files Selected To Process"
        End If

        'no block or attribute error
        If OptBlk.Checked AndAlso (BlkLst.Text = "" Or AttLst.Text = "") Then
            ErrStr = "No Block and/or Attribute Selected"
        End If

        'no dwg property error
        If OptPrp.Checked AndAlso (PrpTxt.Text = "" Or PrpTxt.Text.Contains("[") = False Or PrpTxt.Text.Contains("]") = False) Then
            ' Property mode needs a non-empty template holding at least one '[' and one ']'; their
            ' order and pairing are not checked here.
            ErrStr = "No Property Fields Selected/Designated"
        End If

        'no valid target folder error
        If TarCpy.Checked AndAlso FolNam.Text.IsInvalid Then
            ' The folder is only required when copying, because renaming always writes into the
            ' drawing's own folder.
            ErrStr = "No Target Output Folder Designated"
        End If

        'checks for errors
        If ErrStr.IsInvalid Then

            'creates datagrid
            Using DatGrid As New DataGridView

                'adds report headers
                DatGrid.AllowUserToAddRows = False
                ' The report grid exists only in memory; it is never placed on the form and is
                ' disposed when the Using block ends.
                DatGrid.RowHeadersVisible = False
                DatGrid.Tag = "Drawing Rename Report"
                ' Columns hold the source path, the action taken and the destination path,
                ' matching the order of the object arrays added below.
                DatGrid.Columns.Add("COL001", "Original")
                DatGrid.Columns.Add("COL002", "Process")
                DatGrid.Columns.Add("COL003", "Results")

                'loops through datagridview
                For rowcnt As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1

                    'stores new name
                    Dim NewNam As String = ""

                    'retrieves full name
                    DwgLst.PrcLst.Rows(rowcnt).Selected = True
                    ' Selecting and scrolling to the row, together with DoEvents below, lets the
                    ' user watch progress through the list.
                    DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = rowcnt
                    ' Column 0 of PrcLst is read as the full drawing path.
                    Dim FilNam As String = CStr(DwgLst.PrcLst.Rows(rowcnt).Cells(0).Value)

                    'checks to see if file exists
                    If File.Exists(FilNam) = False Then
                        NewNam = "Skipped, Drawing File Missing!"
                    ElseIf File.Exists(Path.ChangeExtension(FilNam, "dwl")) Then
                        ' A lock file with the same base name counts as a lock; e.g. C:\Jobs\A.dwg
                        ' checks for C:\Jobs\A.dwl and is skipped if it exists.
                        NewNam = "Skipped, Drawing Lock Found!"
                    ElseIf DwgVersInt(FilNam) > DwgVersMax() Then
                        ' Drawings whose DwgVersInt exceeds DwgVersMax are skipped before any
                        ' attempt to read them.
                        NewNam = "Skipped, Drawing Version Higher!"
                    End If

                    'checks for errors and continues processing if no new name is assigned
                    If NewNam.Length = 0 Then

                        'stores variable to hold new filename
                        Dim TxtVal As String = ""

                        'creates empty drawing database and reads in drawing
                        Dim ExtDb As New Database(False, True)
                        ' The Try covers the read and both name-building branches; any exception
                        ' marks the row unreadable and clears TxtVal, so no file operation
                        ' follows. Database(False, True) gives an empty database with no document,
                        ' which ReadDwgFile fills.
                        Try
                        ' Sharing ReadWrite lets the read proceed while other processes have the
                        ' file open.
                        ExtDb.ReadDwgFile(FilNam, IO.FileShare.ReadWrite, False, Nothing)

                        'starts reading the drawing
                        Using ExtTrx As Transaction = ExtDb.TransactionManager.StartTransaction

                            'handles block and attributes
                            If OptBlk.Checked = True Then

                                'opens block table
                                Dim BlkTbl As BlockTable = ExtTrx.GetObject(ExtDb.BlockTableId, OpenMode.ForRead)

                                'loops through the members of the block table
                                For Each ObjId As ObjectId In BlkTbl

                                    'opens blocktablerecord
                                    Dim BlkRec As BlockTableRecord = DirectCast(ExtTrx.GetObject(ObjId, OpenMode.ForRead), BlockTableRecord)

                                    'processes model or layout record
                                    If BlkRec.IsLayout = True Then

                                        'loops through blkrec
                                        For Each ObjectId As ObjectId In BlkRec

                                            'stores entity
                                            Dim ent As Entity = ExtTrx.GetObject(ObjectId, OpenMode.ForRead)

                                            'reviews attribute when blockreference
                                            If TypeOf ent Is BlockReference Then

                                                'opens blockreference
                                                Dim BlkRef As BlockReference = ent

                                                'scans block reference
                                                If BlkRef.Name.ToUpper = BlkLst.Text.ToUpper AndAlso BlkRef.AttributeCollection.Count > 0 Then

                                                    'opens attribute collection
                                                    Dim AttCol As AttributeCollection = BlkRef.AttributeCollection

                                                    'reads elements in attribute collection
                                                    For Each AttColId As ObjectId In AttCol

                                                        'opens attribute reference
                                                        Dim AttRef As AttributeReference = AttColId.GetObject(OpenMode.ForWrite)

                                                        'reads tag
                                                        If AttRef.Tag.ToUpper = AttLst.Text.ToUpper Then
                                                            ' Only layout records (model and paper space) are
                                                            ' searched, so references nested inside other block
                                                            ' definitions are ignored. The outer loops stop only
                                                            ' once TxtVal.IsValid holds, so a matching attribute
                                                            ' whose text fails that test lets the search
                                                            ' continue with later references.
                                                            TxtVal = AttRef.TextString
                                                            ' Leaves only the attribute loop; the IsValid checks
                                                            ' after it break out of the entity and block-table
                                                            ' loops.
                                                            Exit For        'exits for loop
                                                        End If

                                                    Next AttColId

                                                End If
                                            End If

                                            'exits loop if found
                                            If TxtVal.IsValid Then Exit For

                                        Next ObjectId

                                    End If

                                    'exits loop if found
                                    If TxtVal.IsValid Then Exit For

                                Next ObjId

                                'handles drawing properties
                            ElseIf OptPrp.Checked Then

                                'sets txtval to custom property string
                                TxtVal = CStr(PrpTxt.Text.Clone)

                                'extracts values to be replaced
                                Dim ParLst As List(Of String) = ExtractList(TxtVal, "[", "]")

                                'creates summary info builder from database
                                Dim ExtSum As New DatabaseSummaryInfoBuilder(ExtDb.SummaryInfo)
                                ' The cases below compare bare names such as Author, so they match
                                ' only when ExtractList yields names without the brackets.
                                Dim CusPrp As System.Collections.IDictionary = ExtSum.CustomPropertyTable

                                'loops through each item in list
                                For Each Param As String In ParLst

                                    'compares against known list of value
                                    Select Case Param

                                        'summary included
                                        Case "Author"
                                            ' With the default template "[Author] - [Subject] -
                                            ' [Revision]" and summary values A1, Plan and 3, the
                                            ' three Replace calls give "A1 - Plan - 3".
                                            TxtVal = TxtVal.Replace("[Author]", ExtSum.Author)
                                        Case "Comments"
                                            TxtVal = TxtVal.Replace("[Comments]", ExtSum.Comments)
                                        Case "HyperlinkBase"
                                            TxtVal = TxtVal.Replace("[HyperlinkBase]", ExtSum.HyperlinkBase)
                                        Case "Keywords"
                                            TxtVal = TxtVal.Replace("[Keywords]", ExtSum.Keywords)
                                        Case "LastSavedBy"
                                            TxtVal = TxtVal.Replace("[LastSavedBy]", ExtSum.LastSavedBy)
                                        Case "Revision"
                                            ' The placeholder is named Revision but is filled from
                                            ' RevisionNumber.
                                            TxtVal = TxtVal.Replace("[Revision]", ExtSum.RevisionNumber)
                                        Case "Subject"
                                            TxtVal = TxtVal.Replace("[Subject]", ExtSum.Subject)
                                        Case "Title"
                                            TxtVal = TxtVal.Replace("[Title]", ExtSum.Title)
                                        ' A name that is neither a summary field nor a custom
                                        ' property key stays in the text with its brackets.
                                        Case Else
                                            'custom properties
                                            If CusPrp.Contains(Param) Then
                                                ' Keys are matched as written in the template; e.g.
                                                ' [Job] resolves only when the custom table holds
                                                ' the key Job.
                                                TxtVal = TxtVal.Replace("[" & Param & "]", CStr(CusPrp(Param)))
                                            End If
                                    End Select

                                Next Param

                            End If

                            'commits changes
                            ExtTrx.Commit()

                        End Using

                        Catch ex As System.Exception
                            ' Clearing TxtVal here makes the name block below skip this drawing
                            ' entirely.
                            NewNam = "Skipped, Drawing Unreadable!"
                            TxtVal = ""
                        Finally
                        'releases drawing database
                        ExtDb.Dispose()
                        End Try

                        'creates new filename and destination path
                        If TxtVal.IsValid Then

                            'skips names that are not a plain file name
                            If TxtVal.IndexOfAny(Path.GetInvalidFileNameChars) >= 0 Then

                                ' A value containing characters such as \ or : would yield an
                                ' invalid or different path, so the file is left untouched.
                                NewNam = "Skipped, Invalid File Name!"

                                'copy paste rename
                            ElseIf TarCpy.Checked Then

                                'copies to new location
                                File.Copy(FilNam, FolNam.Text & "\" & TxtVal & ".dwg", True)

                                'updates report
                                DatGrid.Rows.Add(New Object() {FilNam, "Copied To", FolNam.Text & "\" & TxtVal & ".dwg"})

                            ElseIf TarRen.Checked AndAlso File.Exists(Path.GetDirectoryName(FilNam) & "\" & TxtVal & ".dwg") AndAlso String.Compare(Path.GetDirectoryName(FilNam) & "\" & TxtVal & ".dwg", FilNam, True) <> 0 Then

                                ' Renaming is refused when another file already has the target
                                ' name; the case-insensitive compare still lets a rename that only
                                ' changes letter case, e.g. a.dwg to A.dwg, go ahead. Copies, by
                                ' contrast, overwrite an existing target.
                                NewNam = "Skipped, Target File Exists!"

                                'rename
                            ElseIf TarRen.Checked Then

                                'renames in place
                                File.Move(FilNam, Path.GetDirectoryName(FilNam) & "\" & TxtVal & ".dwg")

                                'updates report
                                DatGrid.Rows.Add(New Object() {FilNam, "Renamed To", Path.GetDirectoryName(FilNam) & "\" & TxtVal & ".dwg"})

                            End If

                        End If

                    End If

                    'updates datagrid
                    DwgLst.PrcLst.Rows(rowcnt).Cells(3).Value = NewNam
                    ' Successful copies and renames leave NewNam empty, so column 3 is cleared for
                    ' them; DoEvents lets the grid repaint and the form respond between drawings.
                    DoEvents()


                Next rowcnt

                'sorts and shows report
                DatGrid.Sort(0, "A")
                ' Sorts by original path ascending; only completed copies and renames appear here,
                ' while skip reasons stay in the drawing list.
                DatGrid.SendToBrowser()

            End Using

            'shows error message
        Else
            ' The form closes after this message as well, so correcting inputs means reopening it.
            MsgBox(ErrStr, vbExclamation, Me.Text)
        End If

        'closes form
        Me.Close()

    End Sub

    ''' <summary>
    ''' Relies on BlkLst holding only BlkDic keys, which ScnDwg ensures, since the lookup needs the
    ''' selected text as an existing key.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged
        AttLst.Items.Clear()
        AttLst.Items.AddRange(BlkDic(BlkLst.Text).ToArray)
        ' Selecting the first tag assumes the block's tag list has at least one entry.
        AttLst.SelectedIndex = 0
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FolSel_Click(sender As Object, e As EventArgs) Handles FolSel.Click

        ' The browser opens at the current folder when one is set; cancelling keeps the old path.
        Using Browse As New FolderBrowserDialog

            'sets properties
            Browse.Description = "Select Folder"
            Browse.ShowNewFolderButton = False

            'sets path
            If FolNam.Text.Length > 0 Then Browse.SelectedPath = FolNam.Text

            'shows dialog box
            If Browse.ShowDialog = DialogResult.OK Then FolNam.Text = Browse.SelectedPath

        End Using

    End Sub

    ''' <summary>
    ''' Runs on every close path (Accept, Cancel, Escape) and stores the options and both texts
    ''' under ObjKey for the next load.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        'saves settings
        RegPutValue("ToolPac", ObjKey, "OptBlk", OptBlk.Checked)
        RegPutValue("ToolPac", ObjKey, "OptPrp", OptPrp.Checked)
        RegPutValue("ToolPac", ObjKey, "TarRen", TarRen.Checked)
        RegPutValue("ToolPac", ObjKey, "TarCpy", TarCpy.Checked)
        RegPutValue("ToolPac", ObjKey, "FolNam", FolNam.Text)
        RegPutValue("ToolPac", ObjKey, "PrpTxt", PrpTxt.Text)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Works regardless of focus because load sets KeyPreview, so the form sees keys before its
        ' controls.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        'gets paths
        Dim DefPth As String = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("MYDOCUMENTSPREFIX"))
        ' Fallback template used when no PrpTxt has been saved.
        Dim PrpPth As String = "[Author] - [Subject] - [Revision]"

        'reads registry values
        OptBlk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "OptBlk", False))
        OptPrp.Checked = CBool(RegGetValue("ToolPac", ObjKey, "OptPrp", True))
        TarRen.Checked = CBool(RegGetValue("ToolPac", ObjKey, "TarRen", False))
        TarCpy.Checked = CBool(RegGetValue("ToolPac", ObjKey, "TarCpy", True))
        ' First-use defaults are property mode, copying, the host's MYDOCUMENTSPREFIX folder and
        ' the template above.
        FolNam.Text = CStr(RegGetValue("ToolPac", ObjKey, "FolNam", DefPth))
        PrpTxt.Text = CStr(RegGetValue("ToolPac", ObjKey, "PrpTxt", PrpPth))

        'sets default columns
        DwgLst.PrcLst.Columns(1).Visible = False
        ' Only column 0 (the path) stays visible; column 3 still receives status text from both
        ' passes.
        DwgLst.PrcLst.Columns(2).Visible = False
        DwgLst.PrcLst.Columns(3).Visible = False

        'updates displayed settings
        Source_Changed(Nothing, Nothing)

        'sets key preview
        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' Inserts the picked [name] at the caret by way of the clipboard, replacing any selected text
    ''' and leaving the name on the clipboard.
    ''' </summary>
    Private Sub PrpIns_Click(sender As Object, e As EventArgs) Handles PrpIns.Click

        'copies text input to clipboard and pastes
        If PrpLst.Text.IsValid Then
            My.Computer.Clipboard.SetText(PrpLst.Text)
            PrpTxt.Focus()
            PrpTxt.Paste()
        End If

    End Sub

    ''' <summary>
    ''' Opens every listed drawing to gather attributed blocks into BlkDic and bracketed custom
    ''' property names into PrpLst, using the same skip checks as Accept. Results add to what
    ''' earlier scans found; only BlkLst is rebuilt, from the whole of BlkDic.
    ''' </summary>
    Private Sub ScnDwg_Click(sender As Object, e As EventArgs) Handles ScnDwg.Click

        'starts datagrid
        If DwgLst.PrcLst.Rows.Count > 0 Then

            'loops through filenames
            For RowCnt As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1

                'stores errorstring
                Dim ErrStr As String = ""

                'retrieves full name
                DwgLst.PrcLst.Rows(RowCnt).Selected = True
                DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = RowCnt
                Dim FilNam As String = CStr(DwgLst.PrcLst.Rows(RowCnt).Cells(0).Value)

                'file and lock errors
                If File.Exists(FilNam) = False Then
                    ErrStr = "Skipped, Drawing File Missing!"
                ElseIf File.Exists(Path.ChangeExtension(FilNam, "dwl")) Then
                    ErrStr = "Skipped, Drawing Lock Found!"
                ElseIf DwgVersInt(FilNam) > DwgVersMax() Then
                    ErrStr = "Skipped, Drawing Version Higher!"
                End If

                'reads file length
                If File.Exists(FilNam) Then FileLen(FilNam)

                'continues checking for valid block reference
                If ErrStr.Length = 0 Then

                    'creates empty drawing database
                    Dim ExtDb As New Database(False, True)
                    ' Any failure in reading or scanning marks the row unreadable, but whatever
                    ' earlier drawings added to BlkDic and PrpLst is kept.
                    Try

                    'reads drawing
                    ExtDb.ReadDwgFile(FilNam, IO.FileShare.ReadWrite, False, Nothing)

                    'starts reading the drawing
                    Using ExtTrx As Transaction = ExtDb.TransactionManager.StartTransaction

                        'ATTRIBUTES:  'opens block table
                        Dim BlkId As ObjectId = ExtDb.BlockTableId
                        Using BlkTbl As BlockTable = BlkId.GetObject(OpenMode.ForRead)

                            'collects blocks with attributes
                            For Each ObjId As ObjectId In BlkTbl

                                'opens blocktablerecord
                                Dim BlkRec As BlockTableRecord = ObjId.GetObject(OpenMode.ForWrite)

                                'checks for attributes with a blkref associated
                                If BlkRec.IsDependent = False Then
                                    ' A block qualifies only when it is not dependent, defines
                                    ' attributes and has at least one reference;
                                    ' GetBlockReferenceIds(True, False) asks for direct references
                                    ' only.
                                    If BlkRec.HasAttributeDefinitions = True Then
                                        If BlkRec.GetBlockReferenceIds(True, False).Count > 0 Then
                                            ' The first drawing listing a block name supplies its
                                            ' tags; the same name in later drawings is ignored
                                            ' even if its tags differ.
                                            If BlkDic.ContainsKey(BlkRec.Name) = False Then
                                                BlkDic.Add(BlkRec.Name, BlkRec.TagList)
                                            End If
                                        End If
                                    End If
                                End If

                            Next ObjId

                        End Using

                        'summary info
                        Dim ExtSum As New DatabaseSummaryInfoBuilder(ExtDb.SummaryInfo)

                        'creates custom property list
                        For Each CusPrp As DictionaryEntry In ExtSum.CustomPropertyTable

                            'creates lookup key
                            Dim NewPrp As String = "[" & CusPrp.Key & "]"

                            'adds key value to list
                            If PrpLst.Items.Contains(NewPrp) = False Then
                                ' Custom property names are listed as stored and deduplicated
                                ' in that form.
                                PrpLst.Items.Add(NewPrp)
                            End If

                        Next CusPrp

                    End Using

                    Catch ex As System.Exception
                        ErrStr = "Skipped, Drawing Unreadable!"
                    Finally
                    'releases drawing database
                    ExtDb.Dispose()
                    End Try

                End If

                'updates datagrid
                If ErrStr.IsValid Then DwgLst.PrcLst.Rows(RowCnt).Cells(3).Value = ErrStr
                ' Rows without a problem keep whatever column 3 held before.
                DoEvents()

            Next RowCnt

            'inserts block names
            If BlkDic.Count > 0 Then

                'purges box
                BlkLst.Items.Clear()

                'loops and reads keys
                For Each BlkKyp As KeyValuePair(Of String, List(Of String)) In BlkDic
                    ' Reached only when BlkDic has entries, so when none are found BlkLst keeps
                    ' its old items. Setting the first index afterwards raises
                    ' SelectedIndexChanged, which fills AttLst.
                    BlkLst.Items.Add(BlkKyp.Key)
                Next BlkKyp

                'sets index to first entry
                BlkLst.SelectedIndex = 0

            End If

            'updates datagrid width
            DwgLst.PrcLst.AutoResizeColumns()
            ' Clears the current cell so no row stays highlighted after the loop's selections.
            DwgLst.PrcLst.CurrentCell = Nothing

        Else
            MsgBox("No Files Selected!", vbExclamation, Me.Text)
        End If

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Passes ObjKey, the same key used for the saved settings.
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Load also calls this once with Nothing arguments so enable states match the restored
    ''' options; only the controls are read, never the arguments.
    ''' </summary>
    Private Sub Source_Changed(sender As Object, e As EventArgs) Handles OptPrp.CheckedChanged, OptBlk.CheckedChanged

        'updates user display options
        AttLst.Enabled = OptBlk.Checked
        BlkLst.Enabled = OptBlk.Checked
        PrpTxt.Enabled = OptPrp.Checked
        PrpIns.Enabled = OptPrp.Checked
        PrpLst.Enabled = OptPrp.Checked

    End Sub

    Private Sub Target_Changed(sender As Object, e As EventArgs) Handles TarCpy.CheckedChanged, TarRen.CheckedChanged

        'enables/disables folder paths
        FolNam.Enabled = TarCpy.Checked
        ' Folder controls matter only for copying, because a rename targets the drawing's own
        ' folder.
        FolSel.Enabled = TarCpy.Checked

    End Sub

#End Region


End Class
