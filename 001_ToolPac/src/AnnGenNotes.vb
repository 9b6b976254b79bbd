' A BricsCAD-hosted form for editing rich-text notes and placing them in the drawing. On load it
' lists RTF templates from the program's Data folder and from the search path, and it restores the
' last used settings. Selecting a row loads that file into the editor. The process button turns
' the editor text, or the combined selected files, into a leader, an mleader or new mtext, or
' writes it into picked mtext, inside one transaction. The IsInit flag keeps RowEnter from loading
' files while the grid is being filled or changed in code. The settings and the last chosen name
' are written back when the form closes.
Option Strict Off
Option Explicit On
Option Infer On

Imports System.IO
Imports Bricscad
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.LayerManager
Imports Bricscad.PlottingServices
Imports Microsoft
Imports Teigha
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Public Class AnnGenNotes
    Private RtfChk As Integer
    ''' <summary>
    ''' Set False at the end of MainForm_Load.
    ''' </summary>
    Private IsLoad As Boolean = True
    ''' <summary>
    ''' While True, RtfGrd_RowEnter returns at once, so adding, sorting or selecting rows in code
    ''' does not reload the editor.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Full path of the file last loaded or opened, used as the default name in the save dialog.
    ''' </summary>
    Private LstFil As String = ""
    ''' <summary>
    ''' Template name of the last entered row, saved on close and matched against the FilNam column
    ''' on the next load.
    ''' </summary>
    Private LstNam As String = ""
    ''' <summary>
    ''' Registry key passed to RegPutValue and RegGetValue, and help topic key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "AnnGenNot"

    Private Sub CmdPrc_Click(sender As Object, e As EventArgs) Handles CmdPrc.Click
        Dim StrArg As String
        Dim Indx As Integer
        Dim TmpBox As RichTextBox
        Dim TmpFil As String
        Dim TmpCel As DataGridViewRow

        ' Nothing is placed when the editor has no valid text, even if several grid rows are
        ' selected.
        If SupExtStrings.IsValid(RtfBox.Text) Then
            ' With UseSty checked the RTF markup is passed on, otherwise only the plain text.
            StrArg = IIf(UseSty.Checked, RtfBox.Rtf, RtfBox.Text)
            ' When more than one row is selected, the files replace the editor content. Each
            ' file's plain text goes into one scratch box in the order SelectedRows yields them.
            ' For example, two files holding A and B with AddLin checked give "1.<tab>A", a line
            ' break, then "2.<tab>B".
            If RtfGrd.SelectedRows.Count > 1 Then
                Indx = 1
                TmpBox = New RichTextBox
                For Each TmpCel In RtfGrd.SelectedRows
                    TmpFil = CType(TmpCel.Cells("FilFul").Value, String)
                    Using CurBox As New RichTextBox
                        CurBox.LoadFile(TmpFil)
                        ' A line break is added only once the scratch box already holds text, so
                        ' the first entry has none before it.
                        TmpBox.Text &= IIf(SupExtStrings.IsValid(TmpBox.Text), vbCrLf, "")
                        If AddLin.Checked Then
                            TmpBox.Text &= Indx.ToString & "." & vbTab & CurBox.Text
                        ElseIf AddBul.Checked Then
                            TmpBox.Text &= "{*}" & vbTab & CurBox.Text
                        Else
                            TmpBox.Text &= CurBox.Text
                        End If
                    End Using
                    ' The counter advances for every row, so numbers follow position even when
                    ' bullets or no prefix are used.
                    Indx += 1
                Next
                ' Because only plain text was appended, the scratch box RTF carries none of the
                ' files' formatting.
                StrArg = IIf(UseSty.Checked, TmpBox.Rtf, TmpBox.Text)
                TmpBox.Dispose()
            End If
            ' The form is hidden so the user can pick points or objects in the drawing, and
            ' FormShow brings it back once the transaction ends.
            FormHide(ActEdt, Me, False)
            Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim CurSpc As ObjectId = ActDbs.CurrentSpaceId
                ' The current model or paper space block is opened for write so the Add helpers
                ' can append new entities to it.
                Dim SpcBlk As BlockTableRecord = CurSpc.GetObject(OpenMode.ForWrite)
                Select Case CmdLst.Text
                    Case "Place Leader"
                        Dim Opt1 As New PromptPointOptions(vbCrLf & "DS> First Point:")
                        Dim Res1 As PromptPointResult = ActEdt.GetPoint(Opt1)
                        If Res1.Status = PromptStatus.OK Then
                            Dim Opt2 As New PromptPointOptions(vbCrLf & "DS> Second Point:")
                            Opt2.UseBasePoint = True
                            Opt2.BasePoint = Res1.Value
                            Dim Res2 As PromptPointResult = ActEdt.GetPoint(Opt2)
                            ' A cancelled second point leaves nothing created, though the
                            ' transaction is still committed below.
                            If Res2.Status = PromptStatus.OK Then AddLeader(SpcBlk, Res1.Value, Res2.Value, StrArg)
                        End If
                    Case "Place Mleader"
                        Dim Opt1 As New PromptPointOptions(vbCrLf & "DS> First Point:")
                        Dim Res1 As PromptPointResult = ActEdt.GetPoint(Opt1)
                        If Res1.Status = PromptStatus.OK Then
                            Dim Opt2 As New PromptPointOptions(vbCrLf & "DS> Second Point:")
                            Opt2.UseBasePoint = True
                            Opt2.BasePoint = Res1.Value
                            Dim Res2 As PromptPointResult = ActEdt.GetPoint(Opt2)
                            If Res2.Status = PromptStatus.OK Then AddMleader(SpcBlk, Res1.Value, Res2.Value, StrArg)
                        End If
                    Case "Place Mtext"
                        ' ORTHOMODE is saved and forced on so the second point lies orthogonal to
                        ' the first. It is restored after the prompts, including when they are
                        ' cancelled.
                        Dim OrtSta As Short = CType(Bricscad.ApplicationServices.Application.GetSystemVariable("ORTHOMODE"), Short)
                        Bricscad.ApplicationServices.Application.SetSystemVariable("ORTHOMODE", CShort(1))
                        Dim Opt1 As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner of Mtext:")
                        Dim Res1 As PromptPointResult = ActEdt.GetPoint(Opt1)
                        If Res1.Status = PromptStatus.OK Then
                            Dim Opt2 As New PromptPointOptions(vbCrLf & "DS> Second Point to determine Rotation & Width:")
                            Opt2.UseBasePoint = True
                            Opt2.BasePoint = Res1.Value
                            Dim Res2 As PromptPointResult = ActEdt.GetPoint(Opt2)
                            If Res2.Status = PromptStatus.OK Then
                                ' The first point is the insertion corner. The angle and distance
                                ' to the second point set the rotation and the wrapping width.
                                Dim TxtEnt As MText = AddMtext(SpcBlk, Res1.Value, StrArg)
                                TxtEnt.Rotation = AngleMath(Res1.Value, Res2.Value)
                                TxtEnt.Width = Distance(Res1.Value, Res2.Value, False)
                            End If
                        End If
                        Bricscad.ApplicationServices.Application.SetSystemVariable("ORTHOMODE", OrtSta)
                    Case "Update Mtext"
                        Dim Opt1 As New PromptEntityOptions(vbCrLf & "DS> Select Existing Mtext:")
                        Opt1.SetRejectMessage(vbCrLf & "Select only mtext objects !!!")
                        ' Passing True matches MText exactly rather than derived classes.
                        Opt1.AddAllowedClass(GetType(MText), True)
                        Opt1.AllowObjectOnLockedLayer = True
                        Dim Res1 As PromptEntityResult = ActEdt.GetEntity(Opt1)
                        If Res1.Status = PromptStatus.OK Then
                            Dim TxtOid As ObjectId = Res1.ObjectId
                            ' The object is opened for write, not opened if erased, and forced
                            ' open even on a locked layer, which matches AllowObjectOnLockedLayer
                            ' above.
                            Dim TxtEnt As MText = TxtOid.GetObject(OpenMode.ForWrite, False, True)
                            SupExtText.SetContents(TxtEnt, StrArg)
                        End If
                End Select
                ' The commit runs on every branch, including cancelled prompts, where nothing was
                ' changed.
                MyTrans.Commit()
            End Using
            ActEdt.UpdateScreen()
            FormShow(ActEdt, Me, False)
        Else
            MsgBox("No Text Content", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub EdtPst_Click(sender As Object, e As EventArgs) Handles EdtPst.Click
        ' The menu items reuse the toolbar handlers, which ignore their arguments, so Nothing is
        ' passed.
        TbrPst_Click(Nothing, Nothing)
    End Sub

    Private Sub EdtSel_Click(sender As Object, e As EventArgs) Handles EdtSel.Click
        TbrSel_Click(Nothing, Nothing)
    End Sub

    Private Sub EdtCpy_Click(sender As Object, e As EventArgs) Handles EdtCpy.Click
        TbrCpy_Click(Nothing, Nothing)
    End Sub

    Private Sub EdtCut_Click(sender As Object, e As EventArgs) Handles EdtCut.Click
        TbrCut_Click(Nothing, Nothing)
    End Sub

    Private Sub HlpSho_Click(sender As Object, e As EventArgs) Handles HlpSho.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The panel width saved here is restored as SplitterDistance in MainForm_Load.
        RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        RegPutValue("ToolPac", ObjKey, "AddBul", AddBul.Checked)
        RegPutValue("ToolPac", ObjKey, "AddLin", AddLin.Checked)
        RegPutValue("ToolPac", ObjKey, "CmdLst", CmdLst.Text)
        RegPutValue("ToolPac", ObjKey, "UseSty", UseSty.Checked)
        RegPutValue("ToolPac", ObjKey, "LstNam", LstNam)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' This handler sees keys typed in child controls only because MainForm_Load sets
        ' KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim FolPat As String
        Dim AppDbs As String
        ' This local list shadows the LstFil field, so loading does not change the remembered file
        ' path.
        Dim LstFil As List(Of String)
        Dim FilNam, BasNam As String
        Dim Lin, NumRow As Integer

        SplCon.SplitterDistance = RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
        AddBul.Checked = RegGetValue("ToolPac", ObjKey, "AddBul", False)
        AddLin.Checked = RegGetValue("ToolPac", ObjKey, "AddLin", False)
        CmdLst.Text = RegGetValue("ToolPac", ObjKey, "CmdLst", "Place Mtext")
        ' Under BricsCAD, styled RTF output is switched off and locked, and only plain text is
        ' placed. Elsewhere the saved choice is restored.
        If SupExtEditor.ProductName(ActEdt) = "BRICSCAD" Then
            UseSty.Checked = False
            UseSty.Enabled = False
        Else
            UseSty.Checked = RegGetValue("ToolPac", ObjKey, "UseSty", True)
        End If

        ' GET AVAILABLE TEMPLATE TEXT FILES (RTF)
        FolPat = My.Application.Info.DirectoryPath & "/Data"

        ' CHECK FOR DEFAULT FILES INCLUDED W/ PROGRAM
        If Directory.Exists(FolPat) Then
            ' Bundled templates are added first. Only the top folder is searched, and each row
            ' holds the base name and the full path.
            Dim Fils() As String = IO.Directory.GetFiles(FolPat, "*.rtf", SearchOption.TopDirectoryOnly)
            If Fils.Length > 0 Then
                For Each FilNam In Fils
                    BasNam = System.IO.Path.GetFileNameWithoutExtension(FilNam)
                    RtfGrd.Rows.Add(BasNam, FilNam)
                Next
            End If
        End If

        ' CHECK FOR USER FILES FROM SEARCH PATH
        AppDbs = EnginePath(ActEdt).ToUpper
        ' Search-path files whose upper-cased path starts with the engine path are skipped, so
        ' files inside the application's own folder are not listed.
        LstFil = FindFilesInPath(ActEdt, "rtf", True)
        For Each FilNam In LstFil
            BasNam = System.IO.Path.GetFileNameWithoutExtension(FilNam)
            If Not FilNam.ToUpper.StartsWith(AppDbs) Then
                RtfGrd.Rows.Add(BasNam, FilNam)
            End If
        Next

        ' RESORT LIST
        RtfGrd.Sort(RtfGrd.Columns("FilNam"), System.ComponentModel.ListSortDirection.Ascending)

        ' LOAD PREVIOUS SELECTED ROW
        LstNam = RegGetValue("ToolPac", ObjKey, "LstNam", "")
        ' Rows are matched case-insensitively on the template name. When there is no match, the
        ' current cell is cleared so no row is highlighted.
        If SupExtStrings.IsValid(LstNam) Then
            NumRow = -1
            For Lin = 0 To RtfGrd.RowCount - 1
                If RtfGrd.Item("FilNam", Lin).Value.ToString.ToUpper = LstNam.ToUpper Then
                    NumRow = Lin
                    Exit For
                End If
            Next
            If NumRow > -1 Then
                ' IsInit is still True here, so RowEnter returns early. Restoring the row only
                ' highlights it and does not load its file into the editor.
                RtfGrd.CurrentCell = RtfGrd.Item(0, NumRow)
            Else
                RtfGrd.CurrentCell = Nothing
            End If
        End If

        Me.KeyPreview = True
        IsInit = False
        IsLoad = False

        RtfBox.Focus()
    End Sub

    Private Sub RtfBox_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfBox.KeyDown
        ' Ctrl+A selects all the editor text.
        If e.Control And e.KeyValue.ToString.ToUpper = "A" Then RtfBox.SelectAll()
    End Sub

    Private Sub RtfGrd_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles RtfGrd.RowEnter
        If IsInit Then
            Exit Sub
        End If
        ' Both values are kept for later: the path is the default save name, and the name is saved
        ' on close.
        LstFil = CType(RtfGrd.Item("FilFul", e.RowIndex).Value, String)
        LstNam = CType(RtfGrd.Item("FilNam", e.RowIndex).Value, String)
        RtfBox.LoadFile(LstFil)
        StaLab.Text = LstFil
    End Sub

    Private Sub FntBld_Click(sender As Object, e As EventArgs) Handles FntBld.Click
        RtbChangeStyle(Drawing.FontStyle.Bold)
    End Sub

    Private Sub RtfBul_Click(sender As Object, e As EventArgs) Handles RtfBul.Click
        ' Each click toggles the bullet state of the selected paragraphs.
        RtfBox.SelectionBullet = Not RtfBox.SelectionBullet
    End Sub

    '@RtbChangeStyle: runs the style selected
    Private Sub RtbChangeStyle(ByVal fs As Drawing.FontStyle)
        ' Xor toggles just the one style bit and keeps the others. For example, Bold applied to
        ' bold italic text gives italic. A selection spanning several fonts has no SelectionFont
        ' and is left as it is.
        If RtfBox.SelectionFont Is Nothing Then Exit Sub
        RtfBox.SelectionFont = New Drawing.Font(RtfBox.SelectionFont.Name, RtfBox.SelectionFont.Size, RtfBox.SelectionFont.Style Xor fs)
    End Sub

    Private Sub RtfInd_Click(sender As Object, e As EventArgs) Handles RtfInd.Click
        ' Indent and outdent change SelectionIndent one pixel per click.
        RtfBox.SelectionIndent += 1
    End Sub

    Private Sub RtfIta_Click(sender As Object, e As EventArgs) Handles FntIta.Click
        RtbChangeStyle(Drawing.FontStyle.Italic)
    End Sub

    Private Sub RtfOut_Click(sender As Object, e As EventArgs) Handles RtfOut.Click
        RtfBox.SelectionIndent -= 1
    End Sub

    Private Sub RtfUnd_Click(sender As Object, e As EventArgs) Handles FntUnd.Click
        RtbChangeStyle(Drawing.FontStyle.Underline)
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        RtfBox.Copy()
        RtfBox.Focus()
    End Sub

    Private Sub TbrCut_Click(sender As Object, e As EventArgs) Handles TbrCut.Click
        RtfBox.Cut()
        RtfBox.Focus()
    End Sub

    Private Sub TbrFnt_Click(sender As Object, e As EventArgs) Handles TbrFnt.Click
        Using FontDlg As New FontDialog
            ' A selection spanning several fonts has no SelectionFont, so the dialog then starts
            ' without a preset font.
            If Not RtfBox.SelectionFont Is Nothing Then
                FontDlg.Font = RtfBox.SelectionFont
            Else
                FontDlg.Font = Nothing
            End If
            FontDlg.ShowColor = True
            FontDlg.ShowApply = True
            If FontDlg.ShowDialog() = DialogResult.OK Then
                ' The dialog's chosen color is applied together with the font.
                RtfBox.SelectionFont = FontDlg.Font
                RtfBox.SelectionColor = FontDlg.Color
            End If
        End Using
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        ' Clearing the current cell leaves no row highlighted, so nothing is reloaded and the
        ' empty editor starts a new note.
        RtfGrd.CurrentCell = Nothing
        RtfBox.ResetText()
    End Sub

    Private Sub RtfNum_Click(sender As Object, e As EventArgs) Handles RtfNum.Click
        ' SendKeys goes to the active control, so the editor must get focus first. The same chord
        ' is sent twice.
        RtfBox.Focus()
        SendKeys.Send("^+L")
        SendKeys.Send("^+L")
    End Sub

    Private Sub TbrOpn_Click(sender As Object, e As EventArgs) Handles TbrOpn.Click
        Dim FilExp As String
        Dim FilNam As String
        Dim SavFil As New OpenFileDialog
        SavFil.Filter = "All Supported Formats|*.htm;*.rtf;*.txt|Hypertext Markup Language (*.htm)|*.htm|Rich Text Format (*.rtf)|*.rtf|Plain Text Format (*.txt)|*.txt"
        SavFil.Title = "Open Document"
        ' The filter index is 1-based, so 3 preselects the RTF entry.
        SavFil.FilterIndex = 3
        If SavFil.ShowDialog() = DialogResult.OK Then
            FilExp = IO.Path.GetExtension(SavFil.FileName).ToUpper
            If FilExp = ".HTM" Then
                ' The HTML source is read as text and converted to RTF with Times New Roman at
                ' size 11 as the base font.
                FilNam = My.Computer.FileSystem.ReadAllText(SavFil.FileName)
                RtfBox.Rtf = Htm2Rtf(FilNam, "Times New Roman", 11)
            ElseIf FilExp = ".RTF" Then
                RtfBox.LoadFile(SavFil.FileName, RichTextBoxStreamType.RichText)
            ElseIf FilExp = ".TXT" Then
                RtfBox.LoadFile(SavFil.FileName, RichTextBoxStreamType.PlainText)
            End If
            ' The path is kept even for an extension not handled above, where nothing is loaded.
            LstFil = SavFil.FileName
        End If
        RtfBox.Focus()
    End Sub

    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click
        RtfBox.Paste()
        RtfBox.Focus()
    End Sub

    Private Sub TbrPre_Click(sender As Object, e As EventArgs)
        PreDia.ShowDialog()
        RtfBox.Focus()
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs)
        If PrtDia.ShowDialog() = DialogResult.OK Then PrtDoc.Print()
    End Sub

    Private Sub TbrPsu_Click(sender As Object, e As EventArgs)
        PrtDia.ShowDialog()
    End Sub

    Private Sub TbrRed_Click(sender As Object, e As EventArgs) Handles TbrRed.Click
        RtfBox.Redo()
        RtfBox.Focus()
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        Dim SavFil As New SaveFileDialog
        SavFil.Filter = "Rich Text Format (*.rtf)|*.rtf"
        SavFil.FileName = LstFil
        SavFil.Title = "Save Document"
        If SavFil.ShowDialog() = DialogResult.OK Then
            ' The editor is always saved as RTF, whatever the extension of the opened file.
            RtfBox.SaveFile(SavFil.FileName, RichTextBoxStreamType.RichText)

            Dim Fnd As Boolean = False
            Dim SndNam As String = IO.Path.GetFileNameWithoutExtension(SavFil.FileName)
            For NumRow = 0 To RtfGrd.RowCount - 1
                ' Paths are compared case-insensitively, so resaving a listed file adds no
                ' duplicate row.
                If RtfGrd.Item("FilFul", NumRow).Value.ToString.ToUpper = SavFil.FileName.ToUpper Then
                    Fnd = True
                    Exit For
                End If
            Next
            If Not Fnd Then
                ' IsInit stays True while the row is added, sorted and deselected, so none of
                ' these steps reloads the editor and overwrites unsaved edits.
                IsInit = True
                RtfGrd.Rows.Add(SndNam, SavFil.FileName)
                RtfGrd.Sort(RtfGrd.Columns("FilNam"), System.ComponentModel.ListSortDirection.Ascending)
                RtfGrd.CurrentCell = Nothing
                IsInit = False
            End If
        End If
        RtfBox.Focus()
    End Sub

    Private Sub TbrSel_Click(sender As Object, e As EventArgs) Handles TbrSel.Click
        IsInit = True
        RtfBox.Select(0, Len(RtfBox.Text))
        IsInit = True
        RtfBox.Focus()
    End Sub

    Private Sub TbrUnd_Click(sender As Object, e As EventArgs) Handles TbrUnd.Click
        RtfBox.Undo()
        RtfBox.Focus()
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs)
        Dim SrcApp As Object
        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                ' A running Word instance is reused. If none is found, a new one is started, made
                ' visible and given a new document.
                SrcApp = System.Runtime.InteropServices.Marshal.GetActiveObject("Word.Application")
            Catch Exc As System.Exception
                ' WORD APPLICATION IS NOT ACTIVE
                ' ATTEMPT TO OPEN A NEW CURRENT INSTANCE
                SrcApp = Activator.CreateInstance(Type.GetTypeFromProgID("Word.Application"))
                SrcApp.Application.Visible = True
                SrcApp.Documents.Add()
            End Try
            ' Pending messages are processed so the new Word window can finish starting before it
            ' is used.
            DoEvents()
            If Not SrcApp Is Nothing Then
                IsInit = True
                ' The text goes to Word through the clipboard: all of the editor is selected and
                ' copied, then pasted at Word's selection.
                RtfBox.SelectAll()
                IsInit = False
                RtfBox.Copy()
                SrcApp.Selection.Collapse(Direction:=1)
                SrcApp.Selection.Paste()
            End If
        Catch Exc As System.Exception
            ' Any failure, such as Word not being installed, is echoed to the command line instead
            ' of being raised.
            EchoString(ActEdt, Exc.ToString, True)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub AddBul_Click(sender As Object, e As EventArgs) Handles AddBul.Click
        ' The numbering and bullet options exclude each other, so checking one clears the other.
        If AddLin.Checked Then AddLin.Checked = False
    End Sub

    Private Sub AddLin_Click(sender As Object, e As EventArgs) Handles AddLin.Click
        If AddBul.Checked Then AddBul.Checked = False
    End Sub

    Private Sub OrdMbt_Click(sender As Object, e As EventArgs) Handles OrdMbt.Click
        ' Each ordering button is disabled while it runs, and DoEvents repaints it before and
        ' after the grid rows move.
        OrdMbt.Enabled = False
        DoEvents()
        MoveRowsToBottom(RtfGrd)
        OrdMbt.Enabled = True
        DoEvents()
    End Sub

    Private Sub OrdMup_Click(sender As Object, e As EventArgs) Handles OrdMup.Click
        OrdMup.Enabled = False
        DoEvents()
        MoveRowsUp(RtfGrd)
        OrdMup.Enabled = True
        DoEvents()
    End Sub

    Private Sub OrdMdn_Click(sender As Object, e As EventArgs) Handles OrdMdn.Click
        OrdMdn.Enabled = False
        DoEvents()
        MoveRowsDown(RtfGrd)
        OrdMdn.Enabled = True
        DoEvents()
    End Sub

    Private Sub OrdMtp_Click(sender As Object, e As EventArgs) Handles OrdMtp.Click
        OrdMtp.Enabled = False
        DoEvents()
        MoveRowsToTop(RtfGrd)
        OrdMtp.Enabled = True
        DoEvents()
    End Sub
End Class
