' Adds external references or block inserts to a batch of drawings from a WinForms dialog with two
' grids. AttGrd lists what to place: name, type, layouts, layer, insertion, scale, rotation, path
' mode and full path. PrcGrd lists the target drawings as file name and folder. Accept_Click opens
' each target as a side database, applies every AttGrd row to it, commits, keeps a .bak copy and
' swaps in a freshly saved file. The path and type choices persist in the registry under ObjKey
' between form load and close, and the attach list can be saved to or loaded from .xal files.
Imports System.IO
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput
Imports ToolPac.SupExtStrings
Imports ToolPac.SupGenSystem
Public Class XrefAttach
    ''' <summary>
    ''' Registry subkey for this dialog's settings, also passed as the help topic key to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "XrfAttMul"
    ''' <summary>
    ''' Runs the batch. Errors for a drawing are caught and echoed so one bad file does not stop the
    ''' loop, and the progress bar advances for each row either way.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If PrcGrd.RowCount > 0 Then
            ProgressInit(ActEdt, "Processing: ", PrcGrd.RowCount)
            For AI = 0 To PrcGrd.RowCount - 1
                ' Rebuilds the path from column 1 (folder) and column 0 (file name), the order
                ' PrcAdd_Click stores them in.
                Dim SorDwg As String = PrcGrd.Item(1, AI).Value & "/" & PrcGrd.Item(0, AI).Value
                Try
                    ' A database with no default drawing and no document, so the target is edited
                    ' without opening it in the editor.
                    Using SorDtb As New Database(False, True)
                        SorDtb.ReadDwgFile(SorDwg, FileShare.ReadWrite, False, Nothing)
                        Using Trans = SorDtb.TransactionManager.StartTransaction
                            Using SorAbt = CType(Trans.GetObject(SorDtb.BlockTableId, OpenMode.ForRead), BlockTable)
                                Dim BlkId = ObjectId.Null
                                ' Grid columns are read by position, so this order must match how
                                ' AttAdd_Click fills a row.
                                For AttIdx = 0 To AttGrd.RowCount - 1
                                    Dim XrfNam As String = AttGrd.Item(0, AttIdx).Value
                                    Dim XrfTyp As String = AttGrd.Item(1, AttIdx).Value
                                    Dim XrfLyo As String = AttGrd.Item(2, AttIdx).Value
                                    Dim XrfLay As String = AttGrd.Item(3, AttIdx).Value
                                    Dim XrfIns As String = AttGrd.Item(4, AttIdx).Value
                                    Dim XrfScl As String = AttGrd.Item(5, AttIdx).Value
                                    Dim XrfRot As String = AttGrd.Item(6, AttIdx).Value
                                    Dim XrfPth As String = AttGrd.Item(7, AttIdx).Value
                                    Dim XrfFul As String = AttGrd.Item(8, AttIdx).Value
                                    ' For Relative rows, the stored full path is replaced by
                                    ' GetRelativePath of it against the target drawing before
                                    ' attaching.
                                    If XrfPth = "Relative" Then XrfFul = GetRelativePath(SorDwg, XrfFul)
                                    ' A block already named XrfNam in the target is reused rather
                                    ' than attached again, so a repeated run adds more references
                                    ' to the existing definition instead of creating a duplicate
                                    ' name.
                                    If Not SorAbt.Has(XrfNam) Then
                                        ' Type matching ignores case. Attach and Overlay create
                                        ' xref definitions, while Insert copies the source drawing
                                        ' in as an ordinary block named after its file.
                                        Select Case XrfTyp.ToUpper()
                                            Case "ATTACH"
                                                BlkId = SorDtb.AttachXref(XrfFul, XrfNam)
                                            Case "OVERLAY"
                                                BlkId = SorDtb.OverlayXref(XrfFul, XrfNam)
                                            Case "INSERT"
                                                Dim BlkNam As String = System.IO.Path.GetFileNameWithoutExtension(XrfFul)
                                                Using BlkDtb As New Database(False, False)
                                                    ' The source drawing is read into its own database,
                                                    ' and Insert with preserveSourceDatabase False lets
                                                    ' its contents move into the target.
                                                    BlkDtb.ReadDwgFile(CStr(AttGrd.Item(8, AttIdx).Value), System.IO.FileShare.Read, True, "")
                                                    BlkId = SorDtb.Insert(BlkNam, BlkDtb, False)
                                                End Using
                                        End Select
                                    Else
                                        BlkId = SorAbt.Item(XrfNam)
                                    End If
                                    ' Xref rows are resolved so the definition is loaded before
                                    ' references to it are placed; Insert blocks skip this.
                                    If Not XrfTyp.ToUpper() = "INSERT" Then SorDtb.ResolveXrefs(False, True)
                                    ' Layouts, insertion and scale are comma lists: for example
                                    ' Model,Sheet1 places one reference in each layout, and
                                    ' 10,20,0 gives X=10, Y=20, Z=0.
                                    Dim LyoArr As String() = XrfLyo.Split(CChar(","))
                                    Dim InsArr As String() = XrfIns.Split(CChar(","))
                                    Dim SclArr As String() = XrfScl.Split(CChar(","))
                                    For Each AttLyo As String In LyoArr
                                        Dim LyoNam As String = ""
                                        ' Model and Paper map to the fixed space names and Current
                                        ' uses the drawing's current space. Any other text is
                                        ' matched, ignoring case, against layout names to find
                                        ' their block record.
                                        Select Case AttLyo
                                            Case "Model"
                                                LyoNam = BlockTableRecord.ModelSpace
                                            Case "Paper"
                                                LyoNam = BlockTableRecord.PaperSpace
                                            Case "Current"
                                                Using BtrRec = CType(Trans.GetObject(SorDtb.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                                                    LyoNam = BtrRec.Name
                                                    Exit Select
                                                End Using
                                            Case Else
                                                ' Exit Select leaves the search at the first
                                                ' matching layout. If none matches, LyoNam stays
                                                ' empty and the reference is skipped with a message.
                                                For Each BtrId As ObjectId In SorAbt
                                                    Dim BtrRec As BlockTableRecord = CType(Trans.GetObject(BtrId, OpenMode.ForRead), BlockTableRecord)
                                                    If BtrRec.IsLayout Then
                                                        Dim LayRec As Layout = CType(Trans.GetObject(BtrRec.LayoutId, OpenMode.ForRead), Layout)
                                                        If LayRec.LayoutName.ToUpper = AttLyo.ToUpper Then
                                                            LyoNam = BtrRec.Name
                                                            Exit Select
                                                        End If
                                                    End If
                                                Next
                                        End Select
                                        ' Only a layout name that passes SupExtStrings.IsValid
                                        ' gets a reference; otherwise the missing layout is
                                        ' reported and the next one is tried.
                                        If SupExtStrings.IsValid(LyoNam) Then
                                            Dim InsPnt = New Point3d(0, 0, 0)
                                            Dim XrfRef = New BlockReference(InsPnt, BlkId)
                                            ' Database defaults are applied first so the explicit
                                            ' position, color, rotation and scale set below
                                            ' override them.
                                            XrfRef.SetDatabaseDefaults(SorDtb)
                                            ' InsArr and SclArr each need at least three parts,
                                            ' and rotation goes straight through CDbl as radians.
                                            ' A short or non-numeric entry throws, and the whole
                                            ' drawing then falls into the catch without being
                                            ' saved.
                                            XrfRef.Position = New Point3d(CDbl(InsArr(0)), CDbl(InsArr(1)), CDbl(InsArr(2)))
                                            XrfRef.ColorIndex = ColorByLayer
                                            XrfRef.Rotation = CDbl(XrfRot)
                                            XrfRef.ScaleFactors = New Scale3d(CDbl(SclArr(0)), CDbl(SclArr(1)), CDbl(SclArr(2)))
                                            Dim LayId As ObjectId = Nothing
                                            ' The target layer is created when absent and looked
                                            ' up otherwise, so LayId refers to a layer named
                                            ' XrfLay in both branches.
                                            Using LayAbt = CType(SorDtb.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
                                                If LayAbt.Has(XrfLay) = False Then
                                                    Using LayRec As New LayerTableRecord
                                                        LayRec.Name = XrfLay
                                                        LayAbt.Add(LayRec)
                                                        Trans.AddNewlyCreatedDBObject(LayRec, True)
                                                        LayId = LayRec.ObjectId
                                                    End Using
                                                Else
                                                    Using LayRec = CType(Trans.GetObject(LayAbt.Item(XrfLay), OpenMode.ForRead), LayerTableRecord)
                                                        LayId = LayRec.ObjectId
                                                    End Using
                                                End If
                                            End Using
                                            XrfRef.LayerId = LayId
                                            ' The reference is appended to the chosen layout's
                                            ' block record and registered with the transaction, so
                                            ' it is written on Commit.
                                            Dim BtrRec = CType(Trans.GetObject(SorAbt.Item(LyoNam), OpenMode.ForWrite), BlockTableRecord)
                                            BtrRec.AppendEntity(XrfRef)
                                            Trans.AddNewlyCreatedDBObject(XrfRef, True)
                                        Else
                                            EchoString(ActEdt, "DS> Layout [" & AttLyo & "] not found in [" & System.IO.Path.GetFileNameWithoutExtension(SorDwg) & "]", True)
                                        End If
                                    Next AttLyo
                                Next AttIdx
                            End Using
                            ' Commit precedes the file swap, and nothing is saved if any step
                            ' above threw.
                            Trans.Commit()
                            ' The old .bak is deleted and the still-unmodified file is copied over
                            ' it, so the backup holds the drawing as it was before this run.
                            Dim SorBak = System.IO.Path.GetDirectoryName(SorDwg) & "/" & System.IO.Path.GetFileNameWithoutExtension(SorDwg) & ".bak"
                            IO.File.Delete(SorBak)
                            IO.File.Copy(SorDwg, SorBak)
                            SorDtb.RetainOriginalThumbnailBitmap = True
                            Dim SorTmp As String = System.IO.Path.GetDirectoryName(SorDwg) & "/" & System.IO.Path.GetFileNameWithoutExtension(SorDwg) & ".tmp"
                            ' CloseInput(True) loads everything into memory and releases the
                            ' source file so it can be deleted and replaced below.
                            SorDtb.CloseInput(True)
                            ' Saves to a .tmp file beside the drawing first, then deletes the
                            ' original and renames the temp file into its place.
                            SorDtb.SaveAs(SorTmp, DwgVersion.Current)
                            IO.File.Delete(SorDwg)
                            IO.File.Move(SorTmp, SorDwg)
                        End Using
                    End Using
                Catch ex As Exception
                    EchoString(ActEdt, "DS> Error Processing: [" & SorDwg & "]", True)
                End Try
                ProgressBump(ActEdt)
            Next AI
            ProgressStop(ActEdt)
            Me.Close()
        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub AttAdd_Click(sender As Object, e As EventArgs) Handles AttAdd.Click
        Using AddDlg = New System.Windows.Forms.OpenFileDialog()
            AddDlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            AddDlg.Title = "Select Drawings to Attach"
            AddDlg.Multiselect = True
            If AddDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                For Each FulNam In AddDlg.FileNames
                    Dim SorNam = System.IO.Path.GetFileNameWithoutExtension(FulNam)
                    ' Each picked file becomes one row using the form's current default fields.
                    ' Rotation starts at 0.00 and the full path goes in column 8, where
                    ' Accept_Click reads it.
                    AttGrd.Rows.Add(SorNam, TypLst.Text, LyoFld.Text, LayFld.Text, InsFld.Text, SclFld.Text, "0.00", PthLst.Text, FulNam)
                Next FulNam
            End If
        End Using
    End Sub
    Private Sub AttDel_Click(sender As Object, e As EventArgs) Handles AttDel.Click
        SupExtDataGrid.RowDelete(AttGrd)
    End Sub
    Private Sub AttLod_Click(sender As Object, e As EventArgs) Handles AttLod.Click
        ' Lists go through FileLoad and FileSave with the .xal filter, so they hold AttGrd rows
        ' only.
        FileLoad(AttGrd, "ToolPac Xref Attach List (*.xal)", "")
    End Sub
    Private Sub AttNew_Click(sender As Object, e As EventArgs) Handles AttNew.Click
        AttGrd.Rows.Clear()
    End Sub
    Private Sub AttSav_Click(sender As Object, e As EventArgs) Handles AttSav.Click
        FileSave(AttGrd, "ToolPac Xref Attach List (*.xal)")
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only the path mode and type choices persist. MainForm_Load restores them, defaulting to
        ' Full and Attach.
        RegPutValue("ToolPac", ObjKey, "PthLst", PthLst.Text)
        RegPutValue("ToolPac", ObjKey, "TypLst", TypLst.Text)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PthLst.Text = CType(RegGetValue("ToolPac", ObjKey, "PthLst", "Full"), String)
        TypLst.Text = CType(RegGetValue("ToolPac", ObjKey, "TypLst", "Attach"), String)
        ' Fills the grid's combo columns with the type and path values that Accept_Click acts on.
        Dim TypCmb = CType(AttGrd.Columns.Item("AttTyp"), DataGridViewComboBoxColumn)
        TypCmb.Items.AddRange(New String() {"Attach", "Overlay", "Insert"})
        Dim PthCmb = CType(AttGrd.Columns.Item("AttPth"), DataGridViewComboBoxColumn)
        PthCmb.Items.AddRange(New String() {"Full", "Relative"})
    End Sub
    Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click
        PrcGrd.Rows.Clear()
    End Sub
    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Using AddDlg = New System.Windows.Forms.OpenFileDialog
            AddDlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            AddDlg.Title = "Select Drawings to Process"
            AddDlg.Multiselect = True
            If AddDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim FilNam, FolNam As String
                For Each FulNam In AddDlg.FileNames
                    FolNam = Path.GetDirectoryName(FulNam)
                    FilNam = Path.GetFileName(FulNam)
                    ' Stores file name then folder, which Accept_Click joins back into a full
                    ' path.
                    PrcGrd.Rows.Add(FilNam, FolNam)
                Next FulNam
            End If
        End Using
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
End Class
