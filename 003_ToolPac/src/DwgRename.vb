' Renames or copies a batch of drawing files, taking each new name from an attribute value of a
' chosen block or from a template of bracketed drawing property tokens. ScnDwg_Click reads every
' listed drawing into a side database and fills BlkDic and the block, attribute and property pick
' lists. Accept_Click then reads each drawing again, builds its name, and copies it into the
' target folder or renames it in place. Each row's status goes to column 3 of the file grid, and
' copied or renamed files go into a report. Option and folder settings are read from the registry
' under ObjKey on load and written back on close.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Public Class DwgRename

    ''' <summary>
    ''' Maps block name to that block's TagList. ScnDwg_Click fills it and
    ''' BlkLst_SelectedIndexChanged reads it. It is never cleared, so names from earlier scans stay,
    ''' and the first tag list stored for a name is kept.
    ''' </summary>
    Dim BlkDic As New Dictionary(Of String, List(Of String))

    ''' <summary>
    ''' Registry subkey for this form's settings under "ToolPac", also used as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "DwgRenFil"

    ''' <summary>
    ''' Each check overwrites sMsg, so only the last failing check is shown. The form closes after a
    ''' run and stays open after a validation message.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        '/// Check If User Input Valid
        Dim sMsg As String = ""
        '/// Check For File List
        If DwgLst.PrcLst.Rows.Count = 0 Then sMsg = "No Files Selected To Process"
        '/// Check for Selected If Block
        If OptBlk.Checked AndAlso (BlkLst.Text = "" Or AttLst.Text = "") Then sMsg = "No Block and/or Attribute Selected"
        '/// Check for Selected If Property
        If OptPrp.Checked AndAlso (PrpTxt.Text = "" Or Not PrpTxt.Text.Contains("[") Or Not PrpTxt.Text.Contains("]")) Then sMsg = "No Property Fields Selected/Designated"
        '/// Check for Copy Folder
        If TarCpy.Checked AndAlso FolNam.Text.IsInvalid Then sMsg = "No Target Output Folder Designated"
        '/// Check Message
        If sMsg.IsInvalid Then

            '/// Create Report File
            Using DwgReport As New DataGridView
                DwgReport.AllowUserToAddRows = False
                DwgReport.RowHeadersVisible = False
                DwgReport.Tag = "Drawing Rename Report"
                ' Original path, action taken and resulting path. A row is added only when a copy
                ' or rename succeeds.
                DwgReport.Columns.Add("COL001", "Original")
                DwgReport.Columns.Add("COL002", "Process")
                DwgReport.Columns.Add("COL003", "Results")

                For ii As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1

                    Dim sSkpMsg As String = ""

                    ' Selecting and scrolling to the current row, together with DoEvents at the
                    ' end of the pass, lets the user watch progress through the list.
                    DwgLst.PrcLst.Rows(ii).Selected = True
                    DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = ii

                    ' Column 0 holds the full drawing path. Columns 1 to 3 are hidden on load, and
                    ' column 3 receives the status.
                    Dim sPthDwg As String = DwgLst.PrcLst.Rows(ii).Cells(0).Value

                    '/// Check for Missing Dwgs
                    If Not IO.File.Exists(sPthDwg) Then
                        sSkpMsg = "Skipped, Drawing File Missing!"
                    ElseIf IO.File.Exists(IO.Path.ChangeExtension(sPthDwg, "dwl")) Then
                        sSkpMsg = "Skipped, Drawing Lock Found!"
                    ElseIf sPthDwg.DwgVersInt > DwgVersMax() Then
                        sSkpMsg = "Skipped, Drawing Version Higher!"
                    End If
                    If sSkpMsg.Length = 0 Then

                        Dim sNewNam As String = ""

                        ' An empty database not tied to any open document, used only to read the
                        ' file and then disposed in Finally.
                        Dim DB As New Database(False, True)
                        Try
                        '/// Read Dwg File
                        DB.ReadDwgFile(sPthDwg, System.IO.FileShare.ReadWrite, False, Nothing)
                        '/// Start Transaction
                        Using TR As Transaction = DB.TransactionManager.StartTransaction
                            ' Block mode searches every layout block record (model and paper
                            ' space) for a reference whose name matches BlkLst, ignoring case. It
                            ' takes the text of the first attribute whose tag matches AttLst.
                            If OptBlk.Checked Then
                                Dim BT As BlockTable = TR.GetObject(DB.BlockTableId, OpenMode.ForRead)
                                For Each id As ObjectId In BT
                                    Dim BTR As BlockTableRecord = TR.GetObject(id, OpenMode.ForRead)
                                    '/// Is Layout
                                    If BTR.IsLayout Then
                                        For Each oID As ObjectId In BTR
                                            '/// Open Object
                                            Dim oEnt As Entity = TR.GetObject(oID, OpenMode.ForRead)
                                            '/// Entity = BlockRef
                                            If TypeOf oEnt Is BlockReference Then
                                                Dim oBlkRef As BlockReference = oEnt
                                                If oBlkRef.Name.ToUpper = BlkLst.Text.ToUpper Then
                                                    If oBlkRef.AttributeCollection.Count > 0 Then
                                                        For Each atID As ObjectId In oBlkRef.AttributeCollection
                                                            Dim oAttRef As AttributeReference = atID.GetObject(OpenMode.ForWrite)
                                                            If oAttRef.Tag.ToUpper = AttLst.Text.ToUpper Then
                                                                sNewNam = oAttRef.TextString
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If
                                            ' The loops stop only once a non-empty name is found.
                                            ' A matching attribute with empty text lets the search
                                            ' continue to later references and layouts.
                                            If sNewNam.IsValid Then Exit For
                                        Next
                                    End If
                                    If sNewNam.IsValid Then Exit For
                                Next
                            ElseIf OptPrp.Checked Then

                                sNewNam = PrpTxt.Text.Clone

                                ' The bracketed names found in the template, for example Author,
                                ' Subject and Revision from the default template.
                                Dim PrpLst As List(Of String) = sNewNam.ExtractList("[", "]")

                                ' With Author "ABC", Subject "Plan" and Revision "B", the template
                                ' "[Author] - [Subject] - [Revision]" becomes "ABC - Plan - B". A
                                ' token matching neither a built-in nor a custom property stays in
                                ' the name with its brackets.
                                Dim CurDwgInfo As New DatabaseSummaryInfoBuilder(DB.SummaryInfo)
                                Dim dCusInf As System.Collections.IDictionary = CurDwgInfo.CustomPropertyTable

                                For Each sPrp As String In PrpLst
                                    Select Case sPrp
                                        Case "Author" : sNewNam = sNewNam.Replace("[Author]", CurDwgInfo.Author)
                                        Case "Comments" : sNewNam = sNewNam.Replace("[Comments]", CurDwgInfo.Comments)
                                        Case "HyperlinkBase" : sNewNam = sNewNam.Replace("[HyperlinkBase]", CurDwgInfo.HyperlinkBase)
                                        Case "Keywords" : sNewNam = sNewNam.Replace("[Keywords]", CurDwgInfo.Keywords)
                                        Case "LastSavedBy" : sNewNam = sNewNam.Replace("[LastSavedBy]", CurDwgInfo.LastSavedBy)
                                        ' The token is "Revision" but the value comes from
                                        ' RevisionNumber.
                                        Case "Revision" : sNewNam = sNewNam.Replace("[Revision]", CurDwgInfo.RevisionNumber)
                                        Case "Subject" : sNewNam = sNewNam.Replace("[Subject]", CurDwgInfo.Subject)
                                        Case "Title" : sNewNam = sNewNam.Replace("[Title]", CurDwgInfo.Title)
                                        Case Else
                                            '/// Check Value
                                            If dCusInf.Contains(sPrp) Then sNewNam = sNewNam.Replace("[" & sPrp & "]", dCusInf(sPrp))
                                    End Select
                                Next

                            End If
                            '/// End Transaction
                            TR.Commit()
                        End Using
                        Catch ex As System.Exception
                            ' Clearing the name on a read error ensures the file-operation step
                            ' below does nothing for this drawing.
                            sNewNam = ""
                            sSkpMsg = "Skipped, Drawing Read Error!"
                        Finally
                        '/// Dispose of Database
                        DB.Dispose()
                        End Try
                        Try
                        ' An empty name leaves sSkpMsg empty, so the row gets a blank status and
                        ' no report entry, the same as a success.
                        If sNewNam.IsValid Then
                            '/// Check for Copy Folder
                            If TarCpy.Checked Then
                                ' The name comes from drawing data and may hold ".." or a rooted
                                ' path. The combined path must still resolve inside the target
                                ' folder.
                                If IsInFolder(FolNam.Text, FolNam.Text & "\" & sNewNam & ".dwg") Then
                                    ' Overwrite is on, so an existing file of the same name in the
                                    ' target folder is replaced.
                                    IO.File.Copy(sPthDwg, FolNam.Text & "\" & sNewNam & ".dwg", True)
                                    DwgReport.Rows.Add(New Object() {sPthDwg, "Copied To", FolNam.Text & "\" & sNewNam & ".dwg"})
                                Else
                                    sSkpMsg = "Skipped, New Name Outside Target Folder!"
                                End If
                            ElseIf TarRen.Checked Then
                                If IsInFolder(IO.Path.GetDirectoryName(sPthDwg), IO.Path.GetDirectoryName(sPthDwg) & "\" & sNewNam & ".dwg") Then
                                    ' File.Move throws if the destination already exists. That
                                    ' exception, like any other copy or move failure, becomes the
                                    ' row's status in the Catch below.
                                    IO.File.Move(sPthDwg, IO.Path.GetDirectoryName(sPthDwg) & "\" & sNewNam & ".dwg")
                                    DwgReport.Rows.Add(New Object() {sPthDwg, "Renamed To", IO.Path.GetDirectoryName(sPthDwg) & "\" & sNewNam & ".dwg"})
                                Else
                                    sSkpMsg = "Skipped, New Name Outside Original Folder!"
                                End If
                            End If
                        End If
                        Catch ex As System.Exception
                            ' The exception text is shown per row and the batch carries on with
                            ' the next drawing.
                            sSkpMsg = "Skipped, " & ex.Message
                        End Try
                    End If
                    ' Written for every processed row, so status left over from a scan is
                    ' replaced, with a blank status on success.
                    DwgLst.PrcLst.Rows(ii).Cells(3).Value = sSkpMsg
                    DoEvents()
                Next

                '/// Sort Report
                DwgReport.Sort(0, "A")
                '/// Send To Browswer
                DwgReport.SendToBrowser()
            End Using

        Else
            '/// Show Message
            MsgBox(sMsg, MsgBoxStyle.Exclamation, Text)
            Return
        End If

        '/// Close Form
        Close()

    End Sub

    ''' <summary>
    ''' Both paths are made absolute, which resolves "." and ".." segments. One trailing separator
    ''' is then appended to the folder, so "C:\Out" gives the prefix "C:\Out\". That prefix rejects
    ''' "C:\Output\x.dwg" and also "C:\Out\..\x.dwg", which resolves to "C:\x.dwg". Case is ignored.
    ''' </summary>
    Private Function IsInFolder(ByVal sFolder As String, ByVal sPath As String) As Boolean

        Dim sBase As String = IO.Path.GetFullPath(sFolder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Return IO.Path.GetFullPath(sPath).StartsWith(sBase, StringComparison.OrdinalIgnoreCase)

    End Function

    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged

        ' BlkLst items are added only from BlkDic keys in ScnDwg_Click, so the lookup finds the
        ' block's tag list. The first tag is then preselected.
        AttLst.Items.Clear() : AttLst.Items.AddRange(BlkDic.Item(BlkLst.Text).ToArray) : AttLst.SelectedIndex = 0

    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Close()

    End Sub

    Private Sub FolSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolSel.Click

        Using DwgDlgFol As New System.Windows.Forms.FolderBrowserDialog

            DwgDlgFol.Description = "Select Folder"

            DwgDlgFol.ShowNewFolderButton = False

            ' Opens the dialog at the current folder when one is already entered.
            If FolNam.Text.Length > 0 Then DwgDlgFol.SelectedPath = FolNam.Text

            Dim rRes As System.Windows.Forms.DialogResult = DwgDlgFol.ShowDialog

            If rRes = Windows.Forms.DialogResult.OK Then

                FolNam.Text = DwgDlgFol.SelectedPath

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Runs on every close, including the one after a completed run, so the options last used are
    ''' restored next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        '/// Save Settings
        Call RegPutValue("ToolPac", ObjKey, "OptBlk", OptBlk.Checked)
        Call RegPutValue("ToolPac", ObjKey, "OptPrp", OptPrp.Checked)
        Call RegPutValue("ToolPac", ObjKey, "TarRen", TarRen.Checked)
        Call RegPutValue("ToolPac", ObjKey, "TarCpy", TarCpy.Checked)
        Call RegPutValue("ToolPac", ObjKey, "FolNam", FolNam.Text)
        Call RegPutValue("ToolPac", ObjKey, "PrpTxt", PrpTxt.Text)

    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Close()

    End Sub

    ''' <summary>
    ''' The second argument of each RegGetValue is the default used when nothing was saved. By
    ''' default the form uses property mode, copies rather than renames, and copies into the user's
    ''' documents folder.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '/// Initialize
        Dim sDefDir As String = Application.GetSystemVariable("MYDOCUMENTSPREFIX")
        Dim sDefPrp As String = "[Author] - [Subject] - [Revision]"
        '/// Retrieve Settings
        OptBlk.Checked = RegGetValue("ToolPac", ObjKey, "OptBlk", False)
        OptPrp.Checked = RegGetValue("ToolPac", ObjKey, "OptPrp", True)
        TarRen.Checked = RegGetValue("ToolPac", ObjKey, "TarRen", False)
        TarCpy.Checked = RegGetValue("ToolPac", ObjKey, "TarCpy", True)
        FolNam.Text = RegGetValue("ToolPac", ObjKey, "FolNam", sDefDir)
        PrpTxt.Text = RegGetValue("ToolPac", ObjKey, "PrpTxt", sDefPrp)
        '/// Initialize Form
        DwgLst.PrcLst.Columns(1).Visible = False : DwgLst.PrcLst.Columns(2).Visible = False : DwgLst.PrcLst.Columns(3).Visible = False
        ' Sets the enabled state of the block and property controls to match the restored options.
        Call Source_Changed(Nothing, Nothing)
        ' Lets the form see keys before the focused control does, so Escape closes it from
        ' anywhere.
        KeyPreview = True
        Return

    End Sub

    Private Sub PrpIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrpIns.Click

        If PrpLst.Text.IsValid Then
            ' Pasting through the clipboard inserts the chosen token at the caret in PrpTxt, or
            ' replaces any selected text there. Whatever was on the clipboard is overwritten.
            My.Computer.Clipboard.SetText(PrpLst.Text) : PrpTxt.Focus() : PrpTxt.Paste()
        End If

    End Sub

    ''' <summary>
    ''' Gathers the choices that Accept_Click needs. Every readable drawing adds its attributed
    ''' block names to BlkDic and its custom property names to PrpLst, without clearing earlier
    ''' entries.
    ''' </summary>
    Private Sub ScnDwg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScnDwg.Click

        If DwgLst.PrcLst.Rows.Count > 0 Then

            For ii As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1

                Dim sMsg As String = ""

                DwgLst.PrcLst.Rows(ii).Selected = True
                DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = ii

                Dim sPthDwg As String = DwgLst.PrcLst.Rows(ii).Cells(0).Value

                '/// Check for Missing Dwgs
                If Not IO.File.Exists(sPthDwg) Then
                    sMsg = "Skipped, Drawing File Missing!"
                ElseIf IO.File.Exists(IO.Path.ChangeExtension(sPthDwg, "dwl")) Then
                    sMsg = "Skipped, Drawing Lock Found!"
                ElseIf sPthDwg.DwgVersInt > DwgVersMax() Then
                    sMsg = "Skipped, Drawing Version Higher!"
                End If
                Dim iFilSiz As Long = If(IO.File.Exists(sPthDwg), FileLen(sPthDwg), 0)
                Dim lngDBSize As Long = iFilSiz

                If sMsg.Length = 0 Then
                    '/// Pass Variables
                    Dim DB As New Database(False, True)
                    Try
                    '/// Put Dwg into a Database
                    DB.ReadDwgFile(sPthDwg, System.IO.FileShare.ReadWrite, False, Nothing)
                    '/// Start Transaction
                    Using TR As Transaction = DB.TransactionManager.StartTransaction

                        Using BT As BlockTable = DB.BlockTableId.GetObject(OpenMode.ForRead)
                            For Each bID As ObjectId In BT

                                Dim BTR As BlockTableRecord = bID.GetObject(OpenMode.ForWrite)
                                '/// Select Attributes
                                If Not BTR.IsDependent AndAlso BTR.HasAttributeDefinitions Then

                                    ' Only blocks with at least one direct reference are offered,
                                    ' since a block that is never inserted can't supply a name.
                                    Dim tIDs As ObjectIdCollection = BTR.GetBlockReferenceIds(True, False)

                                    If tIDs.Count > 0 AndAlso Not BlkDic.ContainsKey(BTR.Name) Then BlkDic.Add(BTR.Name, BTR.TagList)

                                End If

                            Next
                        End Using

                        Dim MySum As New DatabaseSummaryInfoBuilder(DB.SummaryInfo)
                        Dim MyCol As System.Collections.IDictionary = MySum.CustomPropertyTable
                        Dim sPrp As String

                        For Each thing As DictionaryEntry In MyCol
                            ' Tokens are made in the same "[Name]" form that Accept_Click extracts
                            ' and replaces.
                            sPrp = "[" & thing.Key & "]"
                            ' Custom property names are added as stored and only once, after the
                            ' built-in tokens from the designer.
                            If Not PrpLst.Items.Contains(sPrp) Then PrpLst.Items.Add(sPrp)
                        Next

                        '/// End Transaction
                        TR.Commit()
                    End Using

                    Catch ex As System.Exception
                        sMsg = "Skipped, Drawing Read Error!"
                    Finally
                    DB.Dispose()
                    End Try
                End If
                ' Only failures are written, so rows that scan cleanly keep whatever status they
                ' already had.
                If sMsg.IsValid Then DwgLst.PrcLst.Rows(ii).Cells(3).Value = sMsg

                DoEvents()

            Next

            If BlkDic.Count > 0 Then
                '/// Fill In Lists
                BlkLst.Items.Clear()
                For Each sBlk As KeyValuePair(Of String, List(Of String)) In BlkDic
                    BlkLst.Items.Add(sBlk.Key)
                Next
                ' Selecting the first block raises BlkLst_SelectedIndexChanged, which fills AttLst
                ' with that block's tags.
                BlkLst.SelectedIndex = 0
            End If

            '/// Resize
            DwgLst.PrcLst.AutoResizeColumns() : DwgLst.PrcLst.CurrentCell = Nothing

        Else

            MsgBox("No Files Selected!", MsgBoxStyle.Exclamation, Text)

        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        '/// Show Help
        ActEdt.ShowHelp(ObjKey)

    End Sub

    ''' <summary>
    ''' Enables only the controls of the chosen naming source: block and attribute lists, or the
    ''' property template with its token picker.
    ''' </summary>
    Private Sub Source_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptBlk.CheckedChanged, OptPrp.CheckedChanged

        '/// Block Based
        AttLst.Enabled = OptBlk.Checked : BlkLst.Enabled = OptBlk.Checked
        '/// Properties Based
        PrpTxt.Enabled = OptPrp.Checked : PrpIns.Enabled = OptPrp.Checked : PrpLst.Enabled = OptPrp.Checked

    End Sub
    ''' <summary>
    ''' The output folder and its browse button are usable only when copying, because renaming keeps
    ''' each file in its own folder.
    ''' </summary>
    Private Sub Target_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles TarRen.CheckedChanged, TarCpy.CheckedChanged

        '/// Options
        FolNam.Enabled = TarCpy.Checked : FolSel.Enabled = TarCpy.Checked

    End Sub

End Class
