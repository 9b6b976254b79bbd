' Edits rich-text annotation notes and places them into the active drawing. On load it restores
' settings from the registry and fills a grid with .rtf files from a Data folder under the
' application directory and from the editor's file search. Entering a grid row loads that file
' into the editor box. The process button takes the box content, or the joined text of several
' selected rows, hides the form, prompts for points or an entity, and writes a leader, multileader
' or mtext inside one transaction before showing the form again. The IsInit flag, shared by the
' load, save and selection handlers, stops row-enter events from reloading the box while the grid
' is filled or changed.
Imports System.IO
Imports Civil3D = IntelliCAD

Public Class AnnGenNotes

  Dim RtfChk As Integer

  Private IsLoad As Boolean = True
  ''' <summary>
  ''' Gates RtfGrd_RowEnter: while True, entering a row does not load its file. It starts True so
  ''' that rows added and selected during load do not touch the box, and it is set False at the end
  ''' of MainForm_Load.
  ''' </summary>
  Private IsInit As Boolean = True
  ''' <summary>
  ''' Full path of the last file loaded through the grid or the open dialog. The save dialog offers
  ''' it as the default name.
  ''' </summary>
  Private LstFil As String = ""
  ''' <summary>
  ''' Grid name of the last entered row. It is written to the registry on closing and matched again
  ''' on the next load to reselect that row.
  ''' </summary>
  Private LstNam As String = ""
  ''' <summary>
  ''' Used both as the registry subkey under "ToolPac" for every stored setting and as the help key.
  ''' </summary>
  Private ObjKey As String = "AnnGenNot"

  '**************************************************************************************************************
  ' procedures
  '**************************************************************************************************************
  Private Sub CmdPrc_Click(sender As Object, e As EventArgs) Handles CmdPrc.Click

    Dim Txt As String

    ' An empty box stops the command before the drawing is touched, even when grid rows are
    ' selected whose files hold text.
    If Not SupExtStrings.IsValid(RtfBox.Text) Then
      MsgBox("No Text Content", MsgBoxStyle.Exclamation, Me.Text) : Exit Sub
    End If

    ' UseSty chooses between the RTF markup and the plain text of the box. This value is kept when
    ' zero or one grid row is selected.
    Txt = IIf(UseSty.Checked, RtfBox.Rtf, RtfBox.Text)

    ' With two or more selected rows, the box content is ignored and the selected files are joined
    ' instead. Idx counts from 1 in SelectedRows order, so three rows with AddLin checked get the
    ' prefixes "1.", "2." and "3." each followed by a tab.
    If RtfGrd.SelectedRows.Count > 1 Then
      Dim Idx As Integer = 1
      Dim Rtb1 As RichTextBox = New RichTextBox     ' source editor
      For Each Row As DataGridViewRow In RtfGrd.SelectedRows
        Dim Pth As String = Row.Cells("FilFul").Value
        Using Rtb2 As RichTextBox = New RichTextBox  ' destiny editor
          Rtb2.LoadFile(Pth)
          ' A newline is added only before the second and later pieces, so the joined text never
          ' starts with a blank line.
          Rtb1.Text &= IIf(SupExtStrings.IsValid(Rtb1.Text), vbNewLine, "")
          ' If both options were checked, line numbers would take precedence over the "{*}" bullet
          ' marker. The AddBul and AddLin click handlers keep them from both being checked.
          If AddLin.Checked Then
            Rtb1.Text &= Idx.ToString & "." & vbTab & Rtb2.Text
          ElseIf AddBul.Checked Then
            Rtb1.Text &= "{*}" & vbTab & Rtb2.Text
          Else
            Rtb1.Text &= Rtb2.Text
          End If
        End Using
        Idx += 1
      Next
      Txt = IIf(UseSty.Checked, Rtb1.Rtf, Rtb1.Text)
      Rtb1.Dispose()
    End If

    ' The form is hidden so the user can pick in the drawing. FormShow at the end brings it back
    ' after the transaction closes.
    SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
    ' A single transaction covers every command. Commit is still reached when a prompt is
    ' cancelled through Exit Select, and in that case nothing was added.
    Using Trn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim Btr As Teigha.DatabaseServices.BlockTableRecord
      Dim Oid As Teigha.DatabaseServices.ObjectId = SupExtDatabase.ActDbs.CurrentSpaceId
      ' The current space record is opened for write, so new objects go to whichever space is
      ' active.
      Btr = Oid.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
      Select Case CmdLst.Text
        Case "Place Leader"
          Dim Pr1 As New Civil3D.EditorInput.PromptPointOptions(vbNewLine & "DS> First Point:")
          Dim Rs1 As Civil3D.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(Pr1)
          If Rs1.Status <> Civil3D.EditorInput.PromptStatus.OK Then Exit Select
          Dim Pr2 As New Civil3D.EditorInput.PromptPointOptions(vbNewLine & "DS> Second Point:")
          ' Using the first pick as the base point makes the second prompt rubber-band from it.
          Pr2.UseBasePoint = True : Pr2.BasePoint = Rs1.Value
          Dim Rs2 As Civil3D.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(Pr2)
          If Rs2.Status <> Civil3D.EditorInput.PromptStatus.OK Then Exit Select
          SupExtBlockRec.AddLeader(Btr, Rs1.Value, Rs2.Value, Txt)
        Case "Place Mleader"
          Dim Pr1 As New Civil3D.EditorInput.PromptPointOptions(vbNewLine & "DS> First Point:")
          Dim Rs1 As Civil3D.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(Pr1)
          If Rs1.Status <> Civil3D.EditorInput.PromptStatus.OK Then Exit Select
          Dim Pr2 As New Civil3D.EditorInput.PromptPointOptions(vbNewLine & "DS> Second Point:")
          Pr2.UseBasePoint = True : Pr2.BasePoint = Rs1.Value
          Dim Rs2 As Civil3D.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(Pr2)
          If Rs2.Status <> Civil3D.EditorInput.PromptStatus.OK Then Exit Select
          SupExtBlockRec.AddMleader(Btr, Rs1.Value, Rs2.Value, Txt)
        Case "Place Mtext"
          ' The user's ORTHOMODE is saved and then forced to 1, so the second pick, and with it
          ' the rotation, is constrained orthogonally. The saved value is restored afterwards
          ' whether or not the picks succeed.
          Dim One As Short = Civil3D.ApplicationServices.Core.Application.GetSystemVariable("ORTHOMODE")
          Civil3D.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", CShort(1))
          Dim P1 As New Civil3D.EditorInput.PromptPointOptions(vbNewLine & "DS> Upper Left Corner of Mtext:")
          Dim R1 As Civil3D.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(P1)
          If R1.Status = Civil3D.EditorInput.PromptStatus.OK Then
            Dim P2 As New Civil3D.EditorInput.PromptPointOptions(vbNewLine & "DS> Second Point to determine Rotation & Width:")
            P2.UseBasePoint = True : P2.BasePoint = R1.Value
            Dim R2 As Civil3D.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(P2)
            If R2.Status = Civil3D.EditorInput.PromptStatus.OK Then
              ' The mtext is created only when both picks return OK. Rotation and width are then
              ' derived from the same two points.
              Dim Txt1 As Teigha.DatabaseServices.MText = SupExtBlockRec.AddMtext(Btr, R1.Value, Txt)
              Txt1.Rotation = SupGenMath.AngleMath(R1.Value, R2.Value)
              Txt1.Width = SupGenMath.Distance(R1.Value, R2.Value, False)
            End If
          End If
          Civil3D.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", One)
        Case "Update Mtext"
          Dim P1 As New Civil3D.EditorInput.PromptEntityOptions(vbNewLine & "DS> Select Existing Mtext:")
          P1.SetRejectMessage(vbNewLine & "Select only mtext objects !!!")
          ' Passing True for exact match accepts MText only, not classes derived from it.
          P1.AddAllowedClass(GetType(Teigha.DatabaseServices.MText), True)
          P1.AllowObjectOnLockedLayer = True
          Dim R1 As Civil3D.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(P1)
          If R1.Status = Civil3D.EditorInput.PromptStatus.OK Then
            Oid = R1.ObjectId
            ' The last argument forces opening on a locked layer, which matches
            ' AllowObjectOnLockedLayer above, so such mtext can still be written.
            Dim Txt1 As Teigha.DatabaseServices.MText = Oid.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite, False, True)
            SupExtText.SetContents(Txt1, Txt)
          End If
      End Select
      Trn.Commit()
    End Using
    ' The screen is refreshed before the form reappears so the new or changed object is visible.
    SupExtEditor.ActEdt.UpdateScreen()
    SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

  End Sub
  ''' <summary>
  ''' Menu items reuse the toolbar handlers, passing Nothing because those handlers never read their
  ''' arguments.
  ''' </summary>
  Private Sub EdtPst_Click(sender As Object, e As EventArgs) Handles EdtPst.Click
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
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    ' These six values are exactly the keys MainForm_Load reads back.
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "AddBul", AddBul.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "AddLin", AddLin.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "CmdLst", CmdLst.Text)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseSty", UseSty.Checked)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "LstNam", LstNam)
  End Sub
  Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
    ' This handler catches Escape even when a child control has focus, because KeyPreview is set
    ' True at the end of load.
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    ' Each default is the control's current value, so a missing registry entry leaves the designer
    ' setting in place.
    SplCon.SplitterDistance = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SplCon", SplCon.Panel1.Width)
    AddBul.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "AddBul", False)
    AddLin.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "AddLin", False)
    CmdLst.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "CmdLst", "Place Mtext")

    ' For this product the style option is disabled and forced off, so only plain text is ever
    ' sent.
    If SupExtEditor.ProductName(SupExtEditor.ActEdt) = "BRICSCAD" Then
      UseSty.Checked = False : UseSty.Enabled = False
    Else
      UseSty.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UseSty", True)
    End If

    'Stored files in "Data" directory
    Dim DatDir As String = My.Application.Info.DirectoryPath & "\" & "Data"
    ' A missing Data folder is skipped silently. Only top-level .rtf files are listed, each as a
    ' name without extension plus its full path.
    If System.IO.Directory.Exists(DatDir) Then
      Dim Fils() As String = System.IO.Directory.GetFiles(DatDir, "*.rtf", System.IO.SearchOption.TopDirectoryOnly)
      If Fils.Length > 0 Then
        For Each Fil As String In Fils
          Dim Nam As String = Path.GetFileNameWithoutExtension(Fil)
          RtfGrd.Rows.Add(Nam, Fil)
        Next
      End If
    End If

    ' Retrieve additional files
    Dim UsrDir As String = SupExtEditor.EnginePath(SupExtEditor.ActEdt).ToUpper
    ' Results whose path starts with the engine path, compared case-insensitively after ToUpper,
    ' are left out.
    Dim FilTyp As List(Of String) = SupExtEditor.FindFilesInPath(SupExtEditor.ActEdt, "rtf", True)
    For Each Prc As String In FilTyp
      Dim Nam As String = Path.GetFileNameWithoutExtension(Prc)
      If Not Prc.ToUpper.StartsWith(UsrDir) Then
        RtfGrd.Rows.Add(Nam, Prc)
      End If
    Next

    ' The grid is sorted by name once both sources have been added.
    RtfGrd.Sort(RtfGrd.Columns.Item("FilNam"), System.ComponentModel.ListSortDirection.Ascending)

    'Select Element
    LstNam = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "LstNam", "")
    ' The first row whose name matches case-insensitively becomes current. Because IsInit is still
    ' True here, the row is only highlighted and its file is not loaded into the box. With no
    ' match the current cell is cleared.
    If SupExtStrings.IsValid(LstNam) Then
      Dim Idx As Integer = -1
      For Ndx As Integer = 0 To RtfGrd.RowCount - 1
        If RtfGrd.Item("FilNam", Ndx).Value.ToString.ToUpper = LstNam.ToUpper Then Idx = Ndx : Exit For
      Next
      If Idx > -1 Then
        RtfGrd.CurrentCell = RtfGrd.Item(0, Idx)
      Else
        RtfGrd.CurrentCell = Nothing
      End If
    End If

    Me.KeyPreview = True
    ' From here on, entering a row loads its file.
    IsInit = False : IsLoad = False

    RtfBox.Focus()

  End Sub
  Private Sub RtfBox_KeyDown(sender As Object, e As KeyEventArgs) Handles RtfBox.KeyDown
    ' Ctrl+A selects the whole box content.
    If e.Control And e.KeyCode.ToString.ToUpper = "A" Then RtfBox.SelectAll()
  End Sub
  Private Sub RtfGrd_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles RtfGrd.RowEnter
    If Not IsInit Then
      ' The path is read from the FilFul cell. LoadFile with only a path reads the file as RTF.
      LstFil = RtfGrd.Item("FilFul", e.RowIndex).Value
      LstNam = RtfGrd.Item("FilNam", e.RowIndex).Value
      RtfBox.LoadFile(LstFil)
      StaLab.Text = LstFil
    End If
  End Sub
  Private Sub FntBld_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FntBld.Click
    RtbChangeStyle(FontStyle.Bold)
  End Sub
  Private Sub RtfBul_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RtfBul.Click
    ' Toggles the bullet on the paragraphs in the selection.
    RtfBox.SelectionBullet = Not (RtfBox.SelectionBullet)
  End Sub
  Private Sub RtbChangeStyle(fs As FontStyle)
    ' Xor toggles only the given style bit. A selection spanning several fonts gives no
    ' SelectionFont, and then nothing is changed.
    If RtfBox.SelectionFont Is Nothing Then Exit Sub
    RtfBox.SelectionFont = New Font(RtfBox.SelectionFont.Name, RtfBox.SelectionFont.Size, RtfBox.SelectionFont.Style Xor fs)
  End Sub
  Private Sub RtfInd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RtfInd.Click
    ' SelectionIndent is measured in pixels, so each click of indent or outdent moves the
    ' selection by one pixel.
    RtfBox.SelectionIndent += 1
  End Sub
  Private Sub RtfIta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FntIta.Click
    RtbChangeStyle(FontStyle.Italic)
  End Sub
  Private Sub RtfOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RtfOut.Click
    RtfBox.SelectionIndent -= 1
  End Sub
  Private Sub RtfUnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FntUnd.Click
    RtbChangeStyle(FontStyle.Underline)
  End Sub
  Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    RtfBox.Copy()
    RtfBox.Focus()
  End Sub
  Private Sub TbrCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCut.Click
    RtfBox.Cut()
    RtfBox.Focus()
  End Sub
  Private Sub TbrFnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrFnt.Click
    Using DiaFnt As New FontDialog
      ' The dialog starts from the selection font when a single font is selected.
      If RtfBox.SelectionFont IsNot Nothing Then
        DiaFnt.Font = RtfBox.SelectionFont
      Else
        DiaFnt.Font = Nothing
      End If
      DiaFnt.ShowColor = True
      DiaFnt.ShowApply = True
      If DiaFnt.ShowDialog = Windows.Forms.DialogResult.OK Then
        RtfBox.SelectionFont = DiaFnt.Font
        ' Colour and font are applied together only when the dialog returns OK.
        RtfBox.SelectionColor = DiaFnt.Color
      End If
    End Using
  End Sub
  Private Sub TbrNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrNew.Click
    ' Clearing the current cell leaves no row entered. LstFil and LstNam keep their last values.
    RtfGrd.CurrentCell = Nothing
    RtfBox.ResetText()
  End Sub
  Private Sub RtfNum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RtfNum.Click
    RtfBox.Focus()
    SendKeys.Send("^+L") 'First close down any existing list.
    SendKeys.Send("^+L")
  End Sub
  Private Sub TbrOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrOpn.Click
    Dim DiaOpn As New OpenFileDialog
    DiaOpn.Filter = "All Supported Formats|*.htm;*.rtf;*.txt|Hypertext Markup Language (*.htm)|*.htm|Rich Text Format (*.rtf)|*.rtf|Plain Text Format (*.txt)|*.txt"
    DiaOpn.Title = "Open Document"
    ' FilterIndex is 1-based, so 3 preselects the Rich Text Format filter.
    DiaOpn.FilterIndex = 3
    If DiaOpn.ShowDialog = System.Windows.Forms.DialogResult.OK Then
      ' The file extension decides how the file is read. HTML is converted to RTF with Times New
      ' Roman 11 as the base font.
      Select Case Path.GetExtension(DiaOpn.FileName).ToUpper
        Case ".HTM"
          Dim Html As String = My.Computer.FileSystem.ReadAllText(DiaOpn.FileName)
          RtfBox.Rtf = SupExtRichTextBox.Htm2Rtf(Html, "Times New Roman", 11)
        Case ".RTF"
          RtfBox.LoadFile(DiaOpn.FileName, RichTextBoxStreamType.RichText)
        Case ".TXT"
          RtfBox.LoadFile(DiaOpn.FileName, RichTextBoxStreamType.PlainText)
      End Select
      LstFil = DiaOpn.FileName
    End If
    RtfBox.Focus()
  End Sub
  Private Sub TbrPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPst.Click
    RtfBox.Paste()
    RtfBox.Focus()
  End Sub
  Private Sub TbrPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    PreDia.ShowDialog()
    RtfBox.Focus()
  End Sub
  Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If PrtDia.ShowDialog() = Windows.Forms.DialogResult.OK Then
      PrtDoc.Print()
    End If
  End Sub
  Private Sub TbrPsu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    PrtDia.ShowDialog()
  End Sub
  Private Sub TbrRed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrRed.Click
    RtfBox.Redo()
    RtfBox.Focus()
  End Sub
  Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

    Dim DiaSav As New SaveFileDialog

    DiaSav.Filter = "Rich Text Format (*.rtf)|*.rtf"
    ' The last file path is proposed, so saving a grid file overwrites it by default.
    DiaSav.FileName = LstFil
    DiaSav.Title = "Save Document"

    If DiaSav.ShowDialog = Windows.Forms.DialogResult.OK Then

      RtfBox.SaveFile(DiaSav.FileName, RichTextBoxStreamType.RichText)

      Dim Exist As Boolean = False
      Dim Prc As String = Path.GetFileNameWithoutExtension(DiaSav.FileName)
      ' Full paths are compared case-insensitively so that re-saving an existing file does not add
      ' a duplicate row.
      For Ndx As Integer = 0 To RtfGrd.RowCount - 1
        If RtfGrd.Item("FilFul", Ndx).Value.ToString.ToUpper = DiaSav.FileName.ToUpper Then
          Exist = True : Exit For
        End If
      Next

      If Not Exist Then
        ' RowEnter is suppressed while the row is added, the grid is re-sorted and the current
        ' cell is cleared, so the box content just saved is not replaced by a reload.
        IsInit = True
        RtfGrd.Rows.Add(Prc, DiaSav.FileName)
        RtfGrd.Sort(RtfGrd.Columns.Item("FilNam"), System.ComponentModel.ListSortDirection.Ascending)
        RtfGrd.CurrentCell = Nothing
        IsInit = False
      End If
    End If

    RtfBox.Focus()

  End Sub
  Private Sub TbrSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSel.Click
    IsInit = True            ' prevents from rowenter event to be triggered during textload.
    RtfBox.Select(0, Len(RtfBox.Text))
    IsInit = False
    RtfBox.Focus()
  End Sub
  Private Sub TbrUnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrUnd.Click
    RtfBox.Undo()
    RtfBox.Focus()
  End Sub
  Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.Cursor = Cursors.WaitCursor
    Try
      Dim Wrd_App As Object
      Try
        Wrd_App = Runtime.InteropServices.Marshal.GetActiveObject("Word.Application")
      Catch ex As Exception
        Wrd_App = Activator.CreateInstance(Type.GetTypeFromProgID("Word.Application"))
        Wrd_App.Application.Visible = True
        Wrd_App.Documents.Add()
      End Try
      SupGenSystem.DoEvents()
      If Wrd_App IsNot Nothing Then
        IsInit = True
        RtfBox.SelectAll()
        IsInit = False
        RtfBox.Copy()
        Wrd_App.Selection.Collapse(Direction:=1)
        Wrd_App.Selection.Paste()
      End If
    Catch ex As System.Exception
      SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.ToString, True)
    End Try
    Me.Cursor = Cursors.Default
  End Sub
  Private Sub AddBul_Click(sender As Object, e As EventArgs) Handles AddBul.Click
    ' AddBul and AddLin act as mutually exclusive options: checking one clears the other.
    If AddLin.Checked Then AddLin.Checked = False
  End Sub
  Private Sub AddLin_Click(sender As Object, e As EventArgs) Handles AddLin.Click
    If AddBul.Checked Then AddBul.Checked = False
  End Sub
  Private Sub OrdMbt_Click(sender As Object, e As EventArgs) Handles OrdMbt.Click
    ' The button is disabled and DoEvents lets it repaint before the rows move, then it is enabled
    ' again. The other move buttons follow the same pattern.
    OrdMbt.Enabled = False : SupGenSystem.DoEvents()
    SupExtDataGrid.MoveRowsToBottom(RtfGrd)
    OrdMbt.Enabled = True : SupGenSystem.DoEvents()
  End Sub
  Private Sub OrdMup_Click(sender As Object, e As EventArgs) Handles OrdMup.Click
    OrdMup.Enabled = False : SupGenSystem.DoEvents()
    SupExtDataGrid.MoveRowsUp(RtfGrd)
    OrdMup.Enabled = True : SupGenSystem.DoEvents()
  End Sub
  Private Sub OrdMdn_Click(sender As Object, e As EventArgs) Handles OrdMdn.Click
    OrdMdn.Enabled = False : SupGenSystem.DoEvents()
    SupExtDataGrid.MoveRowsDown(RtfGrd)
    OrdMdn.Enabled = True : SupGenSystem.DoEvents()
  End Sub
  Private Sub OrdMtp_Click(sender As Object, e As EventArgs) Handles OrdMtp.Click
    OrdMtp.Enabled = False : SupGenSystem.DoEvents()
    SupExtDataGrid.MoveRowsToTop(RtfGrd)
    OrdMtp.Enabled = True : SupGenSystem.DoEvents()
  End Sub
End Class
