' Dialog that holds a library of layer definitions in a grid, loads and saves it as a
' pipe-delimited text file, and creates the selected definitions as layers in the active drawing.
' On load the form opens one transaction on the active document's database and keeps it in TrnAct
' for as long as the form is open. CreSel adds layers inside that transaction, Accept commits it,
' Cancel aborts it, and closing the form disposes it. Rows come from a library file through
' LoadLibrary or from the drawing's existing layers through RecAdd, and the Prp handlers change
' one column across all selected rows. Column visibility and the last library path are kept in the
' registry under ObjKey and restored when the form opens.
Imports Bricscad.ApplicationServices
Imports Bricscad.Runtime
Imports Bricscad.Windows
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Bricscad.EditorInput

Public Class LayLibrarian

    ''' <summary>
    ''' Commits the form-wide transaction so the layers CreSel added become part of the drawing. The
    ''' closing handler then disposes the transaction and, because the result is OK, saves the
    ''' column settings.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        TrnAct.Commit()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Aborts the form-wide transaction, which discards every layer CreSel created while the form
    ''' was open. Column settings are not saved because the result is Cancel.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        TrnAct.Abort()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each Col menu item shows or hides one grid column to match its check state. The choice is
    ''' saved on an OK close and applied again through SetColumns on load.
    ''' </summary>
    Private Sub ColCol_Click(sender As Object, e As EventArgs) Handles ColCol.Click
        PrcGrd.Columns("LayCol").Visible = ColCol.Checked
    End Sub
    Private Sub ColDes_Click(sender As Object, e As EventArgs) Handles ColDes.Click
        PrcGrd.Columns("LayDes").Visible = ColDes.Checked
    End Sub
    Private Sub ColFrz_Click(sender As Object, e As EventArgs) Handles ColFrz.Click
        PrcGrd.Columns("LayFrz").Visible = ColFrz.Checked
    End Sub
    Private Sub ColGrp_Click(sender As Object, e As EventArgs) Handles ColGrp.Click
        PrcGrd.Columns("LayGrp").Visible = ColGrp.Checked
    End Sub
    ''' <summary>
    ''' The ColOff item controls the LayOnn column, which holds the layer's on state.
    ''' </summary>
    Private Sub ColOff_Click(sender As Object, e As EventArgs) Handles ColOff.Click
        PrcGrd.Columns("LayOnn").Visible = ColOff.Checked
    End Sub
    Private Sub ColLok_Click(sender As Object, e As EventArgs) Handles ColLok.Click
        PrcGrd.Columns("LayLok").Visible = ColLok.Checked
    End Sub
    Private Sub ColLtp_Click(sender As Object, e As EventArgs) Handles ColLtp.Click
        PrcGrd.Columns("LayLtp").Visible = ColLtp.Checked
    End Sub
    Private Sub ColLwt_Click(sender As Object, e As EventArgs) Handles ColLwt.Click
        PrcGrd.Columns("LayLwt").Visible = ColLwt.Checked
    End Sub
    Private Sub ColPlt_Click(sender As Object, e As EventArgs) Handles ColPlt.Click
        PrcGrd.Columns("LayPlt").Visible = ColPlt.Checked
    End Sub
    Private Sub ColTrn_Click(sender As Object, e As EventArgs) Handles ColTrn.Click
        PrcGrd.Columns("LayTrn").Visible = ColTrn.Checked
    End Sub

    ''' <summary>
    ''' Creates a layer in the drawing for each selected row, inside the form-wide transaction, so
    ''' nothing is final until Accept commits. A row whose final name already exists in the layer
    ''' table is skipped without a message. An empty selection only shows a warning.
    ''' </summary>
    Private Sub CreSel_Click(sender As Object, e As EventArgs) Handles CreSel.Click

        Dim Selected As List(Of Integer) = SupExtDataGrid.Selected(PrcGrd)
        If Selected.Count > 0 Then
            Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForWrite)
                For Each Idx As Integer In Selected
                    Dim NewNam As String = PrcGrd.Item("LayNam", Idx).Value
                    ' A '#' marks a numbered layer, and the user's entry replaces every '#' in the
                    ' name, so 'WALL-#' with 3 becomes 'WALL-3'. If the entry is empty or left as
                    ' '#', the name keeps its '#' unchanged.
                    If NewNam.Contains("#") Then
                        Dim NumVal As String = InputWindow(NewNam & vbCrLf & vbCrLf & "Enter a numeric value to use for this instance of the number based layer.  The number will be substituted for the # sign before the layer is created.", "Enter Numeric Value", "#")
                        If SupExtStrings.IsValid(NumVal) And Not NumVal = "#" Then NewNam = NewNam.Replace("#", NumVal)
                    End If
                    If Not LayTbl.Has(NewNam) Then
                        Using NewLay As New LayerTableRecord
                            NewLay.Name = NewNam
                            ' The grid stores whether the layer is on, while the layer record
                            ' stores whether it is off, so the value is negated.
                            NewLay.IsOff = Not PrcGrd.Item("LayOnn", Idx).Value
                            NewLay.IsFrozen = PrcGrd.Item("LayFrz", Idx).Value
                            NewLay.IsLocked = PrcGrd.Item("LayLok", Idx).Value
                            ' Colour text is either an ACI index such as '7' or an 'r,g,b' triple
                            ' such as '255,128,0', the two forms that PrpCol and RecAdd write. A
                            ' comma value that does not split into exactly three parts leaves the
                            ' record's default colour.
                            Dim NewCol As String = PrcGrd.Item("LayCol", Idx).Value
                            If Not NewCol.Contains(",") Then
                                NewLay.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CType(NewCol, Short))
                            Else
                                Dim NumPts() As String = NewCol.Split(",")
                                If NumPts.Length = 3 Then
                                    NewLay.Color = Teigha.Colors.Color.FromRgb(CInt(NumPts(0)), CInt(NumPts(1)), CInt(NumPts(2)))
                                End If
                            End If
                            Dim NewLtp As String = PrcGrd.Item("LayLtp", Idx).Value
                            ' If the named linetype is not in the drawing, the code tries to load
                            ' it from ACAD.LIN and ignores any error. A linetype that still cannot
                            ' be found falls back to Continuous.
                            Using LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                                If Not LtpTbl.Has(NewLtp) Then
                                    Try
                                        LtpTbl.Database.LoadLineTypeFile(NewLtp, "ACAD.LIN")
                                    Catch ex As System.Exception
                                    End Try
                                End If
                                If LtpTbl.Has(NewLtp) Then
                                    NewLay.LinetypeObjectId = TrnAct.GetObject(LtpTbl.Item(NewLtp), OpenMode.ForRead).ObjectId
                                Else
                                    NewLay.LinetypeObjectId = TrnAct.GetObject(LtpTbl.Item("Continuous"), OpenMode.ForRead).ObjectId
                                End If
                            End Using
                            NewLay.IsPlottable = PrcGrd.Item("LayPlt", Idx).Value
                            ' The record is appended to the layer table before its lineweight,
                            ' description and transparency are set. It is then registered with the
                            ' transaction, so a commit or an abort decides whether it is kept.
                            LayTbl.Add(NewLay)
                            ' SupGenWeights.WeightIndex turns lineweight text such as 'Default'
                            ' into a lineweight value.
                            NewLay.LineWeight = SupGenWeights.WeightIndex(PrcGrd.Item("LayLwt", Idx).Value)
                            NewLay.Description = PrcGrd.Item("LayDes", Idx).Value
                            Dim NewTrn As String = PrcGrd.Item("LayTrn", Idx).Value
                            ' The grid holds transparency as a percentage, but the layer takes an
                            ' alpha byte, so 255 × (100 − percent) is integer-divided by 100. For
                            ' example, 90 gives 2550 \ 100 = 25, and 50 gives 127. An empty,
                            ' non-numeric or '0' value leaves the record's transparency unset.
                            If SupExtStrings.IsValid(NewTrn) AndAlso NewTrn <> "0" AndAlso IsNumeric(NewTrn) Then
                                Dim TrnPct As Integer = CInt(NewTrn)
                                Dim TrnVal As Byte = CByte(255 * (100 - TrnPct) \ 100)
                                NewLay.Transparency = New Transparency(TrnVal)
                            End If
                            TrnAct.AddNewlyCreatedDBObject(NewLay, True)
                        End Using
                    End If
                Next
            End Using
        Else
            MsgBox("No Rows Selected", MsgBoxStyle.Exclamation, FrmTit)
        End If

    End Sub

    ''' <summary>
    ''' Loads the chosen .lld file into the grid, then shows all rows and rebuilds the group list
    ''' with '*' selected.
    ''' </summary>
    Private Sub FilLod_Click(sender As Object, e As EventArgs) Handles FilLod.Click

        Dim Dlg As New OpenFileDialog
        With Dlg
            .Filter = "ToolPac Layer Libraries (*.lld)|*.lld"
            .Title = "Select Layer Library"
            .InitialDirectory = My.Application.Info.DirectoryPath & "/Data"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                LoadLibrary(.FileName)
                UpdateGrid("*")
                UpdateGroups("*")
                PopGrp.Text = "*"
            End If
        End With

    End Sub
    ''' <summary>
    ''' Writes the grid to the chosen .lld file as four header lines (ID, the form title, Version,
    ''' 2.0) followed by one record per row with eleven pipe-separated fields. LoadLibrary checks
    ''' the form-title line before it accepts a file.
    ''' </summary>
    Private Sub FilSav_Click(sender As Object, e As EventArgs) Handles FilSav.Click

        Dim Dlg As New SaveFileDialog
        With Dlg
            .Filter = "ToolPac Layer Libraries (*.lld)|*.lld"
            .Title = "Save Layer Library"
            .InitialDirectory = My.Application.Info.DirectoryPath & "/Data"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                SupGenSystem.DoEvents()
                Dim FilNam As String = .FileName
                Using SWrite As New System.IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    SWrite.WriteLine("ID")
                    SWrite.WriteLine(FrmTit)
                    SWrite.WriteLine("Version")
                    SWrite.WriteLine("2.0")
                    ' RowCount - 2 skips the trailing new-row placeholder. Saving is only enabled
                    ' when the grid allows adding rows, so that placeholder is always present
                    ' here.
                    For RowIdx As Integer = 0 To PrcGrd.RowCount - 2
                        ' Pipe characters are removed from text values so that no value can split
                        ' into extra fields, and booleans are written as Y or N. Plottable is
                        ' written before transparency, which is the order LoadLibrary reads them
                        ' back.
                        SWrite.Write(PrcGrd.Item("LayNam", RowIdx).Value.ToString.Replace("|", ""))
                        SWrite.Write("|")
                        SWrite.Write(IIf(PrcGrd.Item("LayOnn", RowIdx).Value = True, "Y", "N"))
                        SWrite.Write("|")
                        SWrite.Write(IIf(PrcGrd.Item("LayFrz", RowIdx).Value = True, "Y", "N"))
                        SWrite.Write("|")
                        SWrite.Write(IIf(PrcGrd.Item("LayLok", RowIdx).Value = True, "Y", "N"))
                        SWrite.Write("|")
                        SWrite.Write(PrcGrd.Item("LayCol", RowIdx).Value.ToString.Replace("|", ""))
                        SWrite.Write("|")
                        SWrite.Write(PrcGrd.Item("LayLtp", RowIdx).Value.ToString.Replace("|", ""))
                        SWrite.Write("|")
                        SWrite.Write(PrcGrd.Item("LayLwt", RowIdx).Value.ToString.Replace("|", ""))
                        SWrite.Write("|")
                        SWrite.Write(IIf(PrcGrd.Item("LayPlt", RowIdx).Value = True, "Y", "N"))
                        SWrite.Write("|")
                        SWrite.Write(PrcGrd.Item("LayTrn", RowIdx).Value.ToString.Replace("|", ""))
                        SWrite.Write("|")
                        SWrite.Write(PrcGrd.Item("LayDes", RowIdx).Value.ToString.Replace("|", ""))
                        SWrite.Write("|")
                        SWrite.Write(PrcGrd.Item("LayGrp", RowIdx).Value.ToString.Replace("|", ""))
                        SWrite.WriteLine()
                    Next
                    SWrite.Close()
                End Using
                ' The saved file becomes the current library: its path is shown in the title bar
                ' and stored in the registry, so the next session reopens it.
                ActFil = .FileName
                RegPutValue("ToolPac", ObjKey, "LibNam", ActFil)
                Me.Text = "ToolPac Layer Librarian [" & ActFil & "]"
                Me.Cursor = Cursors.Default
                SupGenSystem.DoEvents()
            End If
        End With

    End Sub

    Private Sub GrdClr_Click(sender As Object, e As EventArgs) Handles GrdClr.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Commits the edit as soon as a cell becomes dirty, so a checkbox click changes the cell value
    ''' at once instead of when focus leaves the cell.
    ''' </summary>
    Private Sub LayGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        If PrcGrd.IsCurrentCellDirty Then
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Defaults for a row the user starts on the new-row line are on, thawed, unlocked, colour 7,
    ''' Continuous, default lineweight, plottable and transparency 90. RecIns writes the same
    ''' values.
    ''' </summary>
    Private Sub LayGrd_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles PrcGrd.DefaultValuesNeeded
        With e.Row
            .Cells("LayNam").Value = ""
            .Cells("LayOnn").Value = True
            .Cells("LayFrz").Value = False
            .Cells("LayLok").Value = False
            .Cells("LayCol").Value = "7"
            .Cells("LayLtp").Value = "Continuous"
            .Cells("LayLwt").Value = "Default"
            .Cells("LayPlt").Value = True
            .Cells("LayTrn").Value = CInt(90)
            .Cells("LayDes").Value = ""
            .Cells("LayGrp").Value = ""
        End With
    End Sub

    ''' <summary>
    ''' A right-click anywhere on the grid opens the TogMnu context menu at the pointer.
    ''' </summary>
    Private Sub LayGrd_MouseDown(sender As Object, e As MouseEventArgs) Handles PrcGrd.MouseDown

        If e.Button = Windows.Forms.MouseButtons.Right Then
            TogMnu.Show(PrcGrd, e.Location)
        End If

    End Sub
    ''' <summary>
    ''' Replaces the grid with the records of a library file. Nothing happens unless the second line
    ''' equals the form title, so a file with any other signature is ignored silently and the grid
    ''' is left as it was. Each later line must hold at least eleven pipe-separated fields, or
    ''' indexing the record throws.
    ''' </summary>
    Private Sub LoadLibrary(FilNam As String)

        Using SRead As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
            Dim TstHdr As String = SRead.ReadLine()
            Dim ProNam As String = SRead.ReadLine()
            If ProNam = FrmTit Then
                Dim VerNum As String
                Dim AttRes As Integer
                Dim NamVal, ColVal, LtpVal, LwtVal, TrnVal, DesVal, GrpVal As String
                Dim OnVal, FrzVal, LokVal, PltVal As Boolean
                Me.Cursor = Cursors.WaitCursor
                SupGenSystem.DoEvents()
                PrcGrd.SuspendLayout()
                PrcGrd.Rows.Clear()
                ' The third and fourth header lines are read only to move past them; their content
                ' is not checked.
                VerNum = SRead.ReadLine()
                Dim TstVer As String = SRead.ReadLine()
                While SRead.Peek() >= 0
                    Dim rdLine As String = SRead.ReadLine()
                    Dim RecItm() As String = rdLine.Split("|")
                    NamVal = RecItm(0)
                    ' Fields are read in file order but added in grid column order, where
                    ' transparency comes before plottable, so TrnVal is passed before PltVal. An
                    ' empty transparency field becomes '0'.
                    OnVal = CBool(IIf(RecItm(1) = "Y", True, False))
                    FrzVal = CBool(IIf(RecItm(2) = "Y", True, False))
                    LokVal = CBool(IIf(RecItm(3) = "Y", True, False))
                    ColVal = RecItm(4)
                    LtpVal = RecItm(5)
                    LwtVal = RecItm(6)
                    PltVal = CBool(IIf(RecItm(7) = "Y", True, False))
                    TrnVal = CStr(IIf(RecItm(8) = "", "0", RecItm(8)))
                    DesVal = RecItm(9)
                    GrpVal = RecItm(10)
                    PrcGrd.Rows.Add(NamVal, OnVal, FrzVal, LokVal, ColVal, LtpVal, LwtVal, TrnVal, PltVal, DesVal, GrpVal)
                End While
                SRead.Close()
                PrcGrd.ResumeLayout()
                WasChg = False
                ActFil = FilNam
                RegPutValue("ToolPac", ObjKey, "LibNam", ActFil)
                Me.Text = "ToolPac Layer Librarian [" & ActFil & "]"
                Me.Cursor = Cursors.Default
                SupGenSystem.DoEvents()
                ' A read-only library makes the grid view-only: no typing, adding or deleting
                ' rows, no saving, no importing layers, and the property frame is hidden. A
                ' writable file turns all of these back on, undoing any earlier read-only load.
                AttRes = GetAttr(FilNam)
                If (AttRes And vbReadOnly) = vbReadOnly Then
                    PrcGrd.EditMode = DataGridViewEditMode.EditProgrammatically
                    PrcGrd.AllowUserToAddRows = False
                    PrcGrd.AllowUserToDeleteRows = False
                    FilSav.Enabled = False
                    RecAdd.Enabled = False
                    PrpFrm.Visible = False
                Else
                    PrcGrd.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                    PrcGrd.AllowUserToAddRows = True
                    PrcGrd.AllowUserToDeleteRows = True
                    FilSav.Enabled = True
                    RecAdd.Enabled = True
                    PrpFrm.Visible = True
                End If
            End If
        End Using

    End Sub
    ''' <summary>
    ''' Column visibility is saved only when the form closes with OK. The form-wide transaction is
    ''' disposed on every close, so if Accept did not commit it first, its changes are not kept.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            RegPutValue("ToolPac", ObjKey, "ColCol", ColCol.Checked)
            RegPutValue("ToolPac", ObjKey, "ColDes", ColDes.Checked)
            RegPutValue("ToolPac", ObjKey, "ColFrz", ColFrz.Checked)
            RegPutValue("ToolPac", ObjKey, "ColGrp", ColGrp.Checked)
            RegPutValue("ToolPac", ObjKey, "ColOff", ColOff.Checked)
            RegPutValue("ToolPac", ObjKey, "ColLok", ColLok.Checked)
            RegPutValue("ToolPac", ObjKey, "ColLtp", ColLtp.Checked)
            RegPutValue("ToolPac", ObjKey, "ColLwt", ColLwt.Checked)
            RegPutValue("ToolPac", ObjKey, "ColTrn", ColTrn.Checked)
            RegPutValue("ToolPac", ObjKey, "ColPlt", ColPlt.Checked)
        End If
        TrnAct.Dispose()
        DatBas = Nothing
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The database and transaction are captured once here and used by CreSel until the form
        ' closes. The form therefore works on whichever drawing was active when it opened.
        DatBas = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        TrnAct = DatBas.TransactionManager.StartTransaction

        ' Each column defaults to visible when the registry has no value for it yet.
        ColCol.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColCol", True))
        ColDes.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColDes", True))
        ColFrz.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColFrz", True))
        ColGrp.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColGrp", True))
        ColOff.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColOff", True))
        ColLok.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColLok", True))
        ColLtp.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColLtp", True))
        ColLwt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColLwt", True))
        ColTrn.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColTrn", True))
        ColPlt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "ColPlt", True))

        ' The last library is reopened only if its path was recorded and the file still exists;
        ' otherwise the grid starts empty.
        Dim LibNam As String = CStr(RegGetValue("ToolPac", ObjKey, "LibNam", ""))
        If SupExtStrings.IsValid(LibNam) Then
            If IO.File.Exists(LibNam) Then
                LoadLibrary(LibNam)
                UpdateGrid("*")
                UpdateGroups("*")
                PopGrp.Text = "*"
            End If
        End If

        ' Applied last so the restored check states take effect on the columns whether or not a
        ' library was loaded.
        SetColumns()

    End Sub

    Private Sub PrpCol_Click(sender As Object, e As EventArgs) Handles PrpCol.Click

        ' Offers the ACI and true-colour tabs, then writes the choice to all selected rows as an
        ' index string or an 'r,g,b' string, the two colour forms CreSel accepts.
        Dim ColDlg As New Bricscad.Windows.ColorDialog
        With ColDlg
            .SetDialogTabs(Bricscad.Windows.ColorDialog.ColorTabs.ACITab Or Bricscad.Windows.ColorDialog.ColorTabs.TrueColorTab)
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim NewVal As String = ""
                If .Color.ColorMethod = ColorMethod.ByAci Then
                    NewVal = .Color.ColorIndex.ToString
                Else
                    NewVal = .Color.Red.ToString & "," & .Color.Green.ToString & "," & .Color.Blue.ToString
                End If
                SetValue("LayCol", NewVal)
            End If
        End With

    End Sub
    Private Sub PrpFrz_Click(sender As Object, e As EventArgs) Handles PrpFrz.Click
        SetToggle("LayFrz", True)
    End Sub
    Private Sub PrpLok_Click(sender As Object, e As EventArgs) Handles PrpLok.Click
        SetToggle("LayLok", True)
    End Sub
    Private Sub PrpLtp_Click(sender As Object, e As EventArgs) Handles PrpLtp.Click

        ' Lets the user pick a linetype and writes its name to the selected rows. A local
        ' transaction, which hides the form-wide TrnAct inside this block, is opened only to read
        ' the record's name and is disposed without committing.
        Dim LtpDlg As New Bricscad.Windows.LinetypeDialog
        With LtpDlg
            .IncludeByBlockByLayer = False
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim CurDBs As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                Using TrnAct As Transaction = CurDBs.TransactionManager.StartTransaction
                    Using LtpTbl As LinetypeTable = CType(CurDBs.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
                        Dim LtpRcd As LinetypeTableRecord
                        LtpRcd = CType(TrnAct.GetObject(.Linetype, OpenMode.ForRead), LinetypeTableRecord)
                        SetValue("LayLtp", LtpRcd.Name)
                    End Using
                End Using
            End If
        End With

    End Sub
    Private Sub PrpLwt_Click(sender As Object, e As EventArgs) Handles PrpLwt.Click

        ' Lineweight editing from this menu only prints a message to the command line; lineweights
        ' can still be typed into the grid.
        Dim CurEdt As Editor = SupExtEditor.ActEdt
        SupExtEditor.EchoString(CurEdt, "Function currently unsupported on this CAD engine !!!", True)

    End Sub
    Private Sub PrpNop_Click(sender As Object, e As EventArgs) Handles PrpNop.Click
        SetToggle("LayPlt", False)
    End Sub
    Private Sub PrpOff_Click(sender As Object, e As EventArgs) Handles PrpOff.Click
        SetToggle("LayOnn", False)
    End Sub
    Private Sub PrpOnn_Click(sender As Object, e As EventArgs) Handles PrpOnn.Click
        SetToggle("LayOnn", True)
    End Sub
    Private Sub PrpPlt_Click(sender As Object, e As EventArgs) Handles PrpPlt.Click
        SetToggle("LayPlt", True)
    End Sub
    Private Sub PrpThw_Click(sender As Object, e As EventArgs) Handles PrpThw.Click
        SetToggle("LayFrz", False)
    End Sub
    Private Sub PrpTrn_Click(sender As Object, e As EventArgs) Handles PrpTrn.Click
        ' Accepts whole numbers from 0 to 90 inclusive and stores them as text on all selected
        ' rows. A value such as 95 is rejected with a message, while a cancelled or non-numeric
        ' entry is ignored silently.
        Dim RetVal As String = InputWindow("Enter Desired Value (0-90):", "Set Transparency", "0")
        If SupExtStrings.IsValid(RetVal) AndAlso IsNumeric(RetVal) Then
            Dim NewVal As Integer = CInt(RetVal)
            If NewVal > -1 And NewVal <= 90 Then
                SetValue("LayTrn", RetVal)
            Else
                MsgBox("Input value outside range 0-90", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If
    End Sub
    Private Sub PrpUnl_Click(sender As Object, e As EventArgs) Handles PrpUnl.Click
        SetToggle("LayLok", False)
    End Sub
    ''' <summary>
    ''' Imports layers from the active drawing by offering the sorted layer names in a multi-select
    ''' list, whose result joins the names with '¦'. A name already in the grid, compared without
    ''' regard to case, is skipped, so repeated imports add no duplicates.
    ''' </summary>
    Private Sub RecAdd_Click(sender As Object, e As EventArgs) Handles RecAdd.Click

        Dim LayLst As List(Of String) = GenOther.LayerListX(False)
        LayLst.Sort()
        If LayLst.Count > 0 Then
            Dim Selected As String = GenSelectMod.SelectItem("Select Layer(s)", SupExtStrings.ToDictionary(LayLst, ""), True)
            If SupExtStrings.IsValid(Selected) Then
                For Each Item As String In Selected.Split("¦")
                    Dim RecFnd As Boolean = False
                    For RowIdx As Integer = 0 To PrcGrd.RowCount - 2
                        If PrcGrd.Item("LayNam", RowIdx).Value.ToString.ToUpper = Item.ToUpper Then
                            RecFnd = True
                            Exit For
                        End If
                    Next
                    If Not RecFnd Then
                        Dim LayDat As New GenTypeDef.DsLayerX
                        GenOther.LayerGetX(Item, LayDat)
                        Dim RecVal(10) As Object
                        RecVal(0) = Item
                        RecVal(1) = Not LayDat.IsOff
                        RecVal(2) = LayDat.IsFrozen
                        RecVal(3) = LayDat.IsLocked
                        ' Colour values below 257 are written as an index, with Math.Abs dropping
                        ' any sign. Larger values are turned into 'r,g,b' text by
                        ' SupExtColorSys.Rgb2Str.
                        If LayDat.Color < 257 Then
                            RecVal(4) = Math.Abs(LayDat.Color).ToString
                        Else
                            RecVal(4) = SupExtColorSys.Rgb2Str(LayDat.Color)
                        End If
                        RecVal(5) = LayDat.Linetype
                        RecVal(6) = SupGenWeights.WeightToString(LayDat.Lineweight, -1, False)
                        RecVal(7) = CStr(LayDat.Transparency)
                        RecVal(8) = LayDat.IsPlottable
                        RecVal(9) = LayDat.Description
                        ' The group is the drawing name in upper case without its extension, so
                        ' 'Plan.dwg' gives 'PLAN'. Upper-casing comes first so that '.DWG' matches
                        ' the extension in any case.
                        RecVal(10) = CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("DWGNAME").ToUpper.Replace(".DWG", ""))
                        PrcGrd.Rows.Add(RecVal)
                    End If
                Next
            End If
        Else
            MsgBox("No Layers Found", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub
    Private Sub RecDel_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.RowDelete(PrcGrd)
    End Sub
    ''' <summary>
    ''' Adds a row through SupExtDataGrid.RowAdd and fills the row holding the current cell with the
    ''' same defaults as LayGrd_DefaultValuesNeeded.
    ''' </summary>
    Private Sub RecIns_Click(sender As Object, e As EventArgs)
        SupExtDataGrid.RowAdd(PrcGrd)
        With PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex)
            .Cells("LayNam").Value = ""
            .Cells("LayOnn").Value = True
            .Cells("LayFrz").Value = False
            .Cells("LayLok").Value = False
            .Cells("LayCol").Value = "7"
            .Cells("LayLtp").Value = "Continuous"
            .Cells("LayLwt").Value = "Default"
            .Cells("LayPlt").Value = True
            .Cells("LayTrn").Value = CInt(90)
            .Cells("LayDes").Value = ""
            .Cells("LayGrp").Value = ""
        End With
    End Sub
    ''' <summary>
    ''' Selects every row whose name contains the entered text, ignoring case, and clears the
    ''' selection on all other rows. The upper bound skips the new-row placeholder only when the
    ''' grid has one.
    ''' </summary>
    Private Sub RecFnd_Click(sender As Object, e As EventArgs) Handles RecFnd.Click
        Dim ViwStr As String = InputWindow("String:", "Find Grid Text", "")
        If SupExtStrings.IsValid(ViwStr) Then
            For I As Integer = 0 To PrcGrd.RowCount - If(PrcGrd.AllowUserToAddRows, 2, 1)
                If PrcGrd.Item("LayNam", I).Value.ToString.ToUpper.Contains(ViwStr.ToUpper) Then
                    PrcGrd.Rows(I).Selected = True
                Else
                    PrcGrd.Rows(I).Selected = False
                End If
            Next
        End If
    End Sub

    Private Sub RecSrt_Click(sender As Object, e As EventArgs) Handles RecSrt.Click
        ' Sorts by column 0, the layer name, in ascending order.
        SupExtDataGrid.Sort(PrcGrd, 0, "A")
    End Sub
    ''' <summary>
    ''' Filters the grid to the group typed or picked in PopGrp.
    ''' </summary>
    Private Sub SetGrp_Click(sender As Object, e As EventArgs) Handles SetGrp.Click
        UpdateGrid(PopGrp.Text)
    End Sub

    ''' <summary>
    ''' Sets each column's visibility to match its menu check state; called after the check states
    ''' are restored on load.
    ''' </summary>
    Private Sub SetColumns()
        PrcGrd.Columns("LayCol").Visible = ColCol.Checked
        PrcGrd.Columns("LayDes").Visible = ColDes.Checked
        PrcGrd.Columns("LayFrz").Visible = ColFrz.Checked
        PrcGrd.Columns("LayGrp").Visible = ColGrp.Checked
        PrcGrd.Columns("LayOnn").Visible = ColOff.Checked
        PrcGrd.Columns("LayLok").Visible = ColLok.Checked
        PrcGrd.Columns("LayLtp").Visible = ColLtp.Checked
        PrcGrd.Columns("LayLwt").Visible = ColLwt.Checked
        PrcGrd.Columns("LayTrn").Visible = ColTrn.Checked
        PrcGrd.Columns("LayPlt").Visible = ColPlt.Checked
    End Sub

    ''' <summary>
    ''' Sets a boolean column on every selected row and changes nothing when no row is selected.
    ''' SetValue does the same for text columns.
    ''' </summary>
    Private Sub SetToggle(ColNam As String, NewVal As Boolean)
        Dim Selected As List(Of Integer) = SupExtDataGrid.Selected(PrcGrd)
        If Selected.Count > 0 Then
            For Each Idx As Integer In Selected
                PrcGrd.Item(ColNam, Idx).Value = NewVal
            Next
        End If
    End Sub

    Private Sub SetValue(ColNam As String, NewVal As String)
        Dim Selected As List(Of Integer) = SupExtDataGrid.Selected(PrcGrd)
        If Selected.Count > 0 Then
            For Each Idx As Integer In Selected
                PrcGrd.Item(ColNam, Idx).Value = NewVal
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows only the rows whose group exactly equals GrpNam, with case counting, or every row for
    ''' '*'. Rows with no group are hidden by any named filter. Column auto-sizing is switched off
    ''' while row visibility changes, and each column's original mode is restored afterwards.
    ''' </summary>
    Private Sub UpdateGrid(GrpNam As String)

        GrpFrm.Text = "Layer Group [" & GrpNam & "]"
        PrcGrd.SuspendLayout()

        Dim AutoSizes As New Dictionary(Of String, DataGridViewAutoSizeColumnMode)
        For Each CurCol As DataGridViewColumn In PrcGrd.Columns
            AutoSizes.Add(CurCol.Name, CurCol.AutoSizeMode)
            CurCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        Next

        If GrpNam = "*" Then
            For Idx As Integer = 0 To PrcGrd.RowCount - If(PrcGrd.AllowUserToAddRows, 2, 1)
                PrcGrd.Rows(Idx).Visible = True
            Next
        Else
            ' Progress is reported on the editor only for a named filter; the '*' case just makes
            ' every row visible.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Applying Filter", PrcGrd.RowCount)
            For Idx As Integer = 0 To PrcGrd.RowCount - If(PrcGrd.AllowUserToAddRows, 2, 1)
                Dim OnFlg As Boolean = False
                Dim GrpVal As String = PrcGrd.Item("LayGrp", Idx).Value
                If Not GrpVal Is Nothing AndAlso SupExtStrings.IsValid(GrpVal) AndAlso GrpVal = GrpNam Then
                    OnFlg = True
                End If
                PrcGrd.Rows(Idx).Visible = OnFlg
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End If

        For Each CurCol As DataGridViewColumn In PrcGrd.Columns
            CurCol.AutoSizeMode = AutoSizes.Item(CurCol.Name)
        Next

        PrcGrd.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Rebuilds the group drop-down with '*' first and then each distinct non-empty group once, in
    ''' row order, and finally puts DefVal in its text. This loop runs to RowCount - 1, so it also
    ''' visits the new-row placeholder, and the Nothing check covers cells that hold no value.
    ''' </summary>
    Private Sub UpdateGroups(DefVal As String)
        PopGrp.Items.Clear()
        PopGrp.Items.Add("*")
        For I As Integer = 0 To PrcGrd.RowCount - 1
            Dim GrpStr As String = PrcGrd.Item("LayGrp", I).Value
            If Not GrpStr Is Nothing AndAlso SupExtStrings.IsValid(GrpStr) AndAlso Not PopGrp.Items.Contains(GrpStr) Then
                PopGrp.Items.Add(GrpStr)
            End If
        Next
        PopGrp.Text = DefVal
    End Sub

    ''' <summary>
    ''' Path of the library most recently loaded or saved; it is shown in the title bar and stored
    ''' in the registry as LibNam.
    ''' </summary>
    Private ActFil As String = ""
    Private WasChg As Boolean = False
    ''' <summary>
    ''' Database of the drawing that was active at load, and the transaction opened on it there;
    ''' both are used until the form closes.
    ''' </summary>
    Private DatBas As Database = Nothing
    Private TrnAct As Transaction = Nothing
    ''' <summary>
    ''' Registry key for this form's settings, and the help topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "LayTblLib"
    ''' <summary>
    ''' Written as the second line of every saved library and required on that line by LoadLibrary;
    ''' also used as the title of CreSel's warning.
    ''' </summary>
    Private Const FrmTit As String = "ToolPac Layer Librarian"

End Class
