''' <summary>
''' Renames or copies drawing files using a name taken either from one block attribute or from a
''' template of bracketed drawing-property names. ScnDwg_Click opens each listed drawing to fill
''' BlkDic with attributed block names and their tags, and PrpLst with custom property names; these
''' feed the pickers. Accept_Click then reopens each drawing, builds the new name, and copies the
''' file into the target folder or renames it in place. Both passes skip missing, locked or too-new
''' drawings and put the reason in column 3 of the file list. Six settings are read from the
''' registry under ObjKey on load and written back on closing.
''' </summary>
Public Class DwgRename


#Region " Control Events "

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Msg collects validation failures. Each later failing check overwrites the earlier one,
        ' so only the last failure in this order is shown to the user.
        Dim Msg As String = ""

        If DwgLst.PrcLst.Rows.Count = 0 Then
            Msg = "No Files Selected To Process"
        End If

        ' Block mode needs both a block and an attribute tag chosen, because the name is read from
        ' that tag on that block.
        If OptBlk.Checked _
                AndAlso (BlkLst.Text = "" Or _
                AttLst.Text = "") Then
            Msg = "No Block and/or Attribute Selected"
        End If

        ' The template only has to contain at least one "[" and one "]". The brackets are not
        ' checked for pairing or order.
        If OptPrp.Checked _
                AndAlso (PrpTxt.Text = "" Or _
                Not PrpTxt.Text.Contains("[") Or _
                Not PrpTxt.Text.Contains("]")) Then
            Msg = "No Property Fields Selected/Designated"
        End If

        ' The copy target is the only one that needs a folder; rename writes beside the source
        ' file.
        If TarCpy.Checked _
                AndAlso IsInvalid(FolNam.Text) Then
            Msg = "No Target Output Folder Designated"
        End If

        ' Processing runs only when no validation message was set; otherwise the form stays open
        ' with a warning.
        If IsInvalid(Msg) Then

            ' RepLst is an off-screen grid used only to build the report. It gets one row per
            ' successful copy or rename, and the Using block disposes it after it is sent to the
            ' browser.
            Using RepLst As New DataGridView
                RepLst.AllowUserToAddRows = False
                RepLst.RowHeadersVisible = False
                RepLst.Tag = "Drawing Rename Report"
                RepLst.Columns.Add("COL001", "Original")
                RepLst.Columns.Add("COL002", "Process")
                RepLst.Columns.Add("COL003", "Results")

                For LupRwx = 0 To DwgLst.PrcLst.Rows.Count - 1
                    Dim Msgx As String = ""

                    ' Selecting and scrolling to the current row shows progress while the drawings
                    ' are processed one by one.
                    DwgLst.PrcLst.Rows(LupRwx).Selected = True
                    DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = LupRwx

                    Dim Pthx As String = DwgLst.PrcLst.Rows(LupRwx).Cells(0).Value

                    ' Skip checks run in this order, and only the first match is reported. A .dwl
                    ' file beside the drawing counts as a lock.
                    If Not IO.File.Exists(Pthx) Then
                        Msgx = "Skipped, Drawing File Missing!"

                    ElseIf IO.File.Exists(IO.Path.ChangeExtension(Pthx, "dwl")) Then
                        Msgx = "Skipped, Drawing Lock Found!"

                    ElseIf DwgVersInt(Pthx) > DwgVersMax() Then
                        Msgx = "Skipped, Drawing Version Higher!"

                    End If

                    If Msgx.Length = 0 Then
                        Dim Txtx As String = ""
                        ' The database is created empty, with no default drawing and no document,
                        ' so ReadDwgFile can load the file into it.
                        Dim DwgObj As New Teigha.DatabaseServices.Database(False, True)
                        Try
                        DwgObj.ReadDwgFile(Pthx,
                                           IO.FileShare.ReadWrite,
                                           False, Nothing)
                        Using DwgTrn As Teigha.DatabaseServices.Transaction = _
                                DwgObj.TransactionManager.StartTransaction
                            ' Block mode walks the layout block records and their entities. It
                            ' stops at the first reference whose block name matches BlkLst,
                            ' ignoring case, and that has an attribute whose tag matches AttLst
                            ' with non-empty text.
                            If OptBlk.Checked Then
                                Dim BlkTbl As Teigha.DatabaseServices.BlockTable = _
                                        DwgTrn.GetObject(DwgObj.BlockTableId,
                                                         Teigha.DatabaseServices.OpenMode.ForRead)

                                For Each BlkTrr As Teigha.DatabaseServices.ObjectId In BlkTbl
                                    Dim BlkRec As Teigha.DatabaseServices.BlockTableRecord = _
                                        DwgTrn.GetObject(BlkTrr,
                                                         Teigha.DatabaseServices.OpenMode.ForRead)
                                    If BlkRec.IsLayout Then

                                        For Each BlkIdx As Teigha.DatabaseServices.ObjectId In BlkRec
                                            Dim BlkEnt As Teigha.DatabaseServices.Entity = _
                                                DwgTrn.GetObject(BlkIdx,
                                                                 Teigha.DatabaseServices.OpenMode.ForRead)

                                            If TypeOf BlkEnt Is Teigha.DatabaseServices.BlockReference Then
                                                Dim BlkRef As Teigha.DatabaseServices.BlockReference = BlkEnt
                                                If BlkRef.Name.ToUpper = BlkLst.Text.ToUpper Then

                                                    If BlkRef.AttributeCollection.Count > 0 Then
                                                        Dim AttCol As Teigha.DatabaseServices.AttributeCollection = BlkRef.AttributeCollection
                                                        For Each AttTrr As Teigha.DatabaseServices.ObjectId In AttCol

                                                            Dim AttRef As Teigha.DatabaseServices.AttributeReference = _
                                                                AttTrr.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)

                                                            ' The tag match also ignores case. Only the first
                                                            ' matching attribute on a reference is read.
                                                            If AttRef.Tag.ToUpper = AttLst.Text.ToUpper Then
                                                                Txtx = AttRef.TextString
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If
                                            ' A matching attribute with empty text does not end
                                            ' the search, so a later reference can still supply
                                            ' the name.
                                            If SupExtStrings.IsValid(Txtx) Then Exit For
                                        Next
                                    End If
                                    If SupExtStrings.IsValid(Txtx) Then Exit For
                                Next
                            ElseIf OptPrp.Checked Then

                                ' Txtx starts as the whole template, and each placeholder is
                                ' replaced in place. For example, "[Author] - [Subject] -
                                ' [Revision]" with Author A1, Subject Plan and RevisionNumber 3
                                ' becomes "A1 - Plan - 3".
                                Txtx = PrpTxt.Text.Clone
                                ' The list items are compared below with bare names such as
                                ' "Author", so each entry is the text found between the brackets.
                                Dim Lstx As List(Of String) = ExtractList(Txtx, "[", "]")
                                Dim DbsInf As New Teigha.DatabaseServices.DatabaseSummaryInfoBuilder(DwgObj.SummaryInfo)
                                Dim NewPpt As IDictionary = DbsInf.CustomPropertyTable

                                For Each Itmx In Lstx
                                    Select Case Itmx
                                        Case "Author" : Txtx = Txtx.Replace("[Author]", DbsInf.Author)
                                        Case "Comments" : Txtx = Txtx.Replace("[Comments]", DbsInf.Comments)
                                        Case "HyperlinkBase" : Txtx = Txtx.Replace("[HyperlinkBase]", DbsInf.HyperlinkBase)
                                        Case "Keywords" : Txtx = Txtx.Replace("[Keywords]", DbsInf.Keywords)
                                        Case "LastSavedBy" : Txtx = Txtx.Replace("[LastSavedBy]", DbsInf.LastSavedBy)
                                        ' The placeholder is "[Revision]", but its value comes
                                        ' from RevisionNumber.
                                        Case "Revision" : Txtx = Txtx.Replace("[Revision]", DbsInf.RevisionNumber)
                                        Case "Subject" : Txtx = Txtx.Replace("[Subject]", DbsInf.Subject)
                                        Case "Title" : Txtx = Txtx.Replace("[Title]", DbsInf.Title)
                                        ' Any other name is looked up in the custom property table
                                        ' by exact key. An unknown name stays in the result as
                                        ' literal "[Name]" text.
                                        Case Else
                                            If NewPpt.Contains(Itmx) Then
                                                Txtx = Txtx.Replace("[" & Itmx & "]", NewPpt.Item(Itmx))
                                            End If
                                    End Select

                                Next


                            End If
                            ' The transaction is committed even though this pass only reads
                            ' values.
                            DwgTrn.Commit()
                        End Using
                        Catch ex As System.Exception
                            ' Any read or lookup failure marks the row and clears Txtx, so no copy
                            ' or rename is attempted for it.
                            Msgx = "Skipped, Drawing Unreadable!"
                            Txtx = ""
                        Finally
                        ' The database is disposed here, before the file is copied or moved below.
                        DwgObj.Dispose()
                        End Try
                        Try
                        ' If no name was found, for example when no matching attribute exists,
                        ' nothing is done and Msgx stays empty, so the row shows no message.
                        If SupExtStrings.IsValid(Txtx) Then
                            If TarCpy.Checked Then
                                ' InFolder rejects names that resolve outside the chosen folder,
                                ' such as ones containing "..". File.Copy is called with overwrite
                                ' True, so an existing file of the same name in the target is
                                ' replaced.
                                If InFolder(FolNam.Text, FolNam.Text & "/" & Txtx & ".dwg") Then
                                    IO.File.Copy(Pthx, FolNam.Text & "/" & Txtx & ".dwg", True)
                                    RepLst.Rows.Add(Pthx, "Copied To", FolNam.Text & "/" & Txtx & ".dwg")
                                Else
                                    Msgx = "Skipped, Target Name Outside Folder!"
                                End If
                            ElseIf TarRen.Checked Then
                                ' Renaming is refused when a different file already holds the new
                                ' name. Full paths are compared ignoring case, so a name that
                                ' resolves to the source file itself is not treated as a clash.
                                If IO.File.Exists(IO.Path.GetDirectoryName(Pthx) & "/" & Txtx & ".dwg") AndAlso String.Compare(IO.Path.GetFullPath(IO.Path.GetDirectoryName(Pthx) & "/" & Txtx & ".dwg"), IO.Path.GetFullPath(Pthx), True) <> 0 Then
                                    Msgx = "Skipped, Target File Exists!"
                                ElseIf InFolder(IO.Path.GetDirectoryName(Pthx), IO.Path.GetDirectoryName(Pthx) & "/" & Txtx & ".dwg") Then
                                    IO.File.Move(Pthx, IO.Path.GetDirectoryName(Pthx) & "/" & Txtx & ".dwg")
                                    RepLst.Rows.Add(Pthx, "Renamed To", IO.Path.GetDirectoryName(Pthx) & "/" & Txtx & ".dwg")
                                Else
                                    Msgx = "Skipped, Target Name Outside Folder!"
                                End If
                            End If
                        End If
                        Catch ex As System.Exception
                            ' Copy or move errors, such as access denied, are reported per row
                            ' with the exception text, and processing goes on to the next drawing.
                            Msgx = "Skipped, " & ex.Message
                        End Try

                    End If
                    ' Column 3 is written for every processed row, with an empty string on
                    ' success, which clears any earlier scan message.
                    DwgLst.PrcLst.Rows(LupRwx).Cells(3).Value = Msgx
                    ' DoEvents lets the form repaint between drawings during this long loop.
                    DoEvents()
                Next

                ' The report rows are sorted on the original path column before being shown.
                Sort(RepLst, 0, "A")
                SupExtDataGrid.SendToBrowser(RepLst)
            End Using


        Else
            MsgBox(Msg, vbExclamation, Me.Text)
            Return
        End If
        ' The form closes only after a completed run; validation failures return above and keep it
        ' open.
        Me.Close()


    End Sub

    ''' <summary>
    ''' AttLst is refilled with the tags that the scan stored for the chosen block, and the first
    ''' tag is selected.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged
        AttLst.Items.Clear()
        AttLst.Items.AddRange(BlkDic(BlkLst.Text).ToArray)
        AttLst.SelectedIndex = 0
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FolSel_Click(sender As Object, e As EventArgs) Handles FolSel.Click
        Using FolBrw As New FolderBrowserDialog
            FolBrw.Description = "Select Folder"
            FolBrw.ShowNewFolderButton = False
            ' The folder browser opens at the current folder when one is set.
            If FolNam.Text.Length > 0 Then FolBrw.SelectedPath = FolNam.Text
            Select Case FolBrw.ShowDialog
                Case DialogResult.OK
                    FolNam.Text = FolBrw.SelectedPath

                Case Else
                    'No Action - Unused

            End Select
        End Using
    End Sub

    ''' <summary>
    ''' These six values are saved under ObjKey and read back in MainForm_Load.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", ObjKey, "OptBlk", OptBlk.Checked)
        RegPutValue("ToolPac", ObjKey, "OptPrp", OptPrp.Checked)
        RegPutValue("ToolPac", ObjKey, "TarRen", TarRen.Checked)
        RegPutValue("ToolPac", ObjKey, "TarCpy", TarCpy.Checked)
        RegPutValue("ToolPac", ObjKey, "FolNam", FolNam.Text)
        RegPutValue("ToolPac", ObjKey, "PrpTxt", PrpTxt.Text)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The user's documents folder, taken from the MYDOCUMENTSPREFIX system variable, is used
        ' as the target folder only when no folder was saved.
        Dim DwgPth As String =
            CStr(Bricscad.ApplicationServices.Application.GetSystemVariable(
                  "MYDOCUMENTSPREFIX"))

        Dim PrpDef As String = "[Author] - [Subject] - [Revision]"


        ' On first use the defaults are property mode and copy target.
        OptBlk.Checked = RegGetValue("ToolPac", ObjKey, "OptBlk", False)
        OptPrp.Checked = RegGetValue("ToolPac", ObjKey, "OptPrp", True)
        TarRen.Checked = RegGetValue("ToolPac", ObjKey, "TarRen", False)
        TarCpy.Checked = RegGetValue("ToolPac", ObjKey, "TarCpy", True)
        FolNam.Text = RegGetValue("ToolPac", ObjKey, "FolNam", DwgPth)
        PrpTxt.Text = RegGetValue("ToolPac", ObjKey, "PrpTxt", PrpDef)


        ' Only column 0, the drawing path, stays visible. Status messages still go into column 3.
        DwgLst.PrcLst.Columns(1).Visible = False
        DwgLst.PrcLst.Columns(2).Visible = False
        DwgLst.PrcLst.Columns(3).Visible = False

        ' This call sets the enabled state once, even when loading the saved values did not change
        ' any checkbox.
        Source_Changed(Nothing, Nothing)
        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' The chosen property is inserted at the caret by going through the clipboard, so it replaces
    ''' any selected text and also overwrites the clipboard contents.
    ''' </summary>
    Private Sub PrpIns_Click(sender As Object, e As EventArgs) Handles PrpIns.Click
        If SupExtStrings.IsValid(PrpLst.Text) Then
            My.Computer.Clipboard.SetText(PrpLst.Text)
            PrpTxt.Focus()
            PrpTxt.Paste()
        End If
    End Sub

    ''' <summary>
    ''' The scan opens each drawing without changing it. From the block table it collects blocks
    ''' that are not dependent, have attribute definitions and have at least one direct reference.
    ''' Custom property names are added to PrpLst as "[Name]".
    ''' </summary>
    Private Sub ScnDwg_Click(sender As Object, e As EventArgs) Handles ScnDwg.Click

        If DwgLst.PrcLst.Rows.Count > 0 Then

            For LupInt As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1

                Dim Msgx As String = ""

                DwgLst.PrcLst.Rows(LupInt).Selected = True
                DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = LupInt

                Dim FilNam As String = DwgLst.PrcLst.Rows(LupInt).Cells(0).Value
                If Not IO.File.Exists(FilNam) Then
                    Msgx = "Skipped, Drawing File Missing!"

                ElseIf IO.File.Exists(IO.Path.ChangeExtension(FilNam, "dwl")) Then
                    Msgx = "Skipped, Drawing Lock Found!"

                ElseIf DwgVersInt(FilNam) > DwgVersMax() Then
                    Msgx = "Skipped, Drawing Version Higher!"

                End If

                If Msgx.Length = 0 Then

                    Dim DwgObj As New Teigha.DatabaseServices.Database(False, True)
                    Try
                    DwgObj.ReadDwgFile(FilNam,
                                       IO.FileShare.ReadWrite,
                                       False, Nothing)
                    Using DwgTrn As Teigha.DatabaseServices.Transaction = _
                            DwgObj.TransactionManager.StartTransaction

                        Using BlkTbl As Teigha.DatabaseServices.BlockTable = _
                                DwgObj.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)

                            For Each BlkTrr As Teigha.DatabaseServices.ObjectId In BlkTbl
                                Dim BlkRec As Teigha.DatabaseServices.BlockTableRecord = _
                                        BlkTrr.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
                                If Not BlkRec.IsDependent Then
                                    If BlkRec.HasAttributeDefinitions Then

                                        Dim BlnLst As Teigha.DatabaseServices.ObjectIdCollection = BlkRec.GetBlockReferenceIds(True, False)
                                        If BlnLst.Count > 0 Then

                                            ' BlkDic is never cleared, so repeated scans add to
                                            ' it. For a block name seen in several drawings, the
                                            ' tag list from the first drawing is kept.
                                            If Not BlkDic.ContainsKey(BlkRec.Name) Then
                                                BlkDic.Add(BlkRec.Name, TagList(BlkRec))
                                            End If

                                        End If

                                    End If
                                End If

                            Next

                        End Using

                        ' The builder gives access to the custom property table, whose keys become
                        ' the entries in PrpLst.
                        Dim DbsInf As New Teigha.DatabaseServices.DatabaseSummaryInfoBuilder(DwgObj.SummaryInfo)
                        Dim CstPpt As IDictionary = DbsInf.CustomPropertyTable

                        For Each Itmz As DictionaryEntry In CstPpt
                            Dim Addz As String = "[" & Itmz.Key & "]"
                            ' Custom property names are listed as stored, and only names not
                            ' already listed are added.
                            If Not PrpLst.Items.Contains(Addz) Then
                                PrpLst.Items.Add(Addz)
                            End If
                        Next

                    End Using
                    Catch ex As System.Exception
                        Msgx = "Skipped, Drawing Unreadable!"
                    Finally
                    DwgObj.Dispose()
                    End Try

                End If

                ' Only failures are written here, so a row that scans successfully keeps whatever
                ' text its column 3 already had.
                If SupExtStrings.IsValid(Msgx) Then DwgLst.PrcLst.Rows(LupInt).Cells(3).Value = Msgx

                DoEvents()
            Next
            ' The block picker is rebuilt from the whole of BlkDic. Setting SelectedIndex fires
            ' BlkLst_SelectedIndexChanged, which fills AttLst.
            If BlkDic.Count > 0 Then
                BlkLst.Items.Clear()
                For Each KvpObj As KeyValuePair(Of String, List(Of String)) In BlkDic
                    BlkLst.Items.Add(KvpObj.Key)
                Next
                BlkLst.SelectedIndex = 0
            End If
            DwgLst.PrcLst.AutoResizeColumns()
            ' Clearing CurrentCell removes the highlight that was left on the last processed row.
            DwgLst.PrcLst.CurrentCell = Nothing
        Else
            MsgBox("No Files Selected!", vbExclamation, Me.Text)

        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Only the controls for the active name source are enabled.
    ''' </summary>
    Private Sub Source_Changed(sender As Object, e As EventArgs) _
        Handles OptBlk.CheckedChanged, OptPrp.CheckedChanged
        AttLst.Enabled = OptBlk.Checked
        BlkLst.Enabled = OptBlk.Checked
        PrpTxt.Enabled = OptPrp.Checked
        PrpIns.Enabled = OptPrp.Checked
        PrpLst.Enabled = OptPrp.Checked

    End Sub

    ''' <summary>
    ''' The folder controls are used only when copying.
    ''' </summary>
    Private Sub Target_Changed(sender As Object, e As EventArgs) _
    Handles TarRen.CheckedChanged, TarCpy.CheckedChanged
        FolNam.Enabled = TarCpy.Checked
        FolSel.Enabled = TarCpy.Checked
    End Sub

#End Region

#Region " Routines "

    ''' <summary>
    ''' Maps each block name to the attribute tags returned by TagList. It is filled by the scan,
    ''' read when a block is picked, and kept for the life of the form.
    ''' </summary>
    Private BlkDic As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' ObjKey is the registry key for the saved settings and is also passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "DwgRenFil"

    ''' <summary>
    ''' Both paths are resolved with GetFullPath first, so ".." segments are collapsed. A trailing
    ''' separator is forced onto the folder, so "C:\Out" does not match "C:\Output\x.dwg". Example:
    ''' folder C:\Out and name "..\x" resolve to C:\x.dwg, which is rejected.
    ''' </summary>
    Private Function InFolder(Fldr As String, Flnm As String) As Boolean
        Dim Bsex As String = IO.Path.GetFullPath(Fldr).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim Fulx As String = IO.Path.GetFullPath(Flnm)
        ' The comparison ignores case, so folder "C:\Out" accepts "C:\OUT\A.dwg". A path equal to
        ' the folder itself is rejected, because it lacks the trailing separator.
        Return Fulx.StartsWith(Bsex, StringComparison.OrdinalIgnoreCase)
    End Function

#End Region

End Class
