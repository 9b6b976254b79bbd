' Batch-adds external references or inserted blocks to a list of drawings. The user fills two
' grids: PrcGrd holds the drawings to change (file name and folder), and AttGrd holds one row per
' reference (name, type, target layouts, layer, insertion point, scale, rotation, path mode, full
' path). Accept_Click opens each target drawing in memory and places every AttGrd row into it
' inside one transaction. It then keeps a .bak copy, saves to a .tmp file and swaps that in for
' the original. The default path mode and type are kept in the registry between sessions.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO
Imports System.IO.FileShare

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Public Class XrefAttach
    Dim ObjKey As String = "XrfAttMul"

    ''' <summary>
    ''' Opens each listed drawing without showing it, applies all attach rows, and saves it back in
    ''' place. Progress is reported once per drawing, whether or not it succeeded.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        If PrcGrd.RowCount > 0 Then

            Call SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", PrcGrd.RowCount)

            For cnt_prc As Integer = 0 To PrcGrd.RowCount - 1 Step 1

                ' Column 1 holds the folder and column 0 the file name, matching the order
                ' PrcAdd_Click adds them in.
                Dim Fil As String = PrcGrd.Item(1, cnt_prc).Value & "\" & PrcGrd.Item(0, cnt_prc).Value

                Try
                    ' The database is created without a default drawing, so ReadDwgFile fills it.
                    ' ReadWrite sharing lets the file be read even if another process has it open.
                    Using Db As New Database(False, True)
                        Db.ReadDwgFile(Fil, FileShare.ReadWrite, False, Nothing)
                        Using Trn As Transaction = Db.TransactionManager.StartTransaction
                            Using Blt As BlockTable = Trn.GetObject(Db.BlockTableId, OpenMode.ForRead)

                                ' Declared outside the row loop, so it holds the id from the
                                ' previous row until the current row sets it.
                                Dim Oid As ObjectId = ObjectId.Null

                                For cnt_att As Integer = 0 To AttGrd.RowCount - 1 Step 1

                                    Dim Nam As String = AttGrd.Item(0, cnt_att).Value
                                    Dim Typ As String = AttGrd.Item(1, cnt_att).Value
                                    Dim Spc As String = AttGrd.Item(2, cnt_att).Value
                                    Dim Lay As String = AttGrd.Item(3, cnt_att).Value
                                    Dim Pnt As String = AttGrd.Item(4, cnt_att).Value
                                    Dim Sca As String = AttGrd.Item(5, cnt_att).Value
                                    Dim Rot As String = AttGrd.Item(6, cnt_att).Value
                                    Dim Pth As String = AttGrd.Item(7, cnt_att).Value
                                    Dim Ful As String = AttGrd.Item(8, cnt_att).Value

                                    ' The stored full path is converted against the path of the
                                    ' drawing being changed, so the saved reference is relative to
                                    ' that drawing's folder.
                                    If Pth = "Relative" Then
                                        Ful = SupGenSystem.GetRelativePath(Fil, Ful)
                                    End If

                                    ' If a block of this name already exists, that definition is
                                    ' reused instead of attaching again, so a second run adds more
                                    ' references rather than a duplicate definition.
                                    If Blt.Has(Nam) = False Then

                                        Select Case Typ.ToUpper
                                            Case "ATTACH"
                                                Oid = Db.AttachXref(Ful, Nam)
                                            Case "OVERLAY"
                                                Oid = Db.OverlayXref(Ful, Nam)
                                            Case "INSERT"
                                                ' For Insert, the new block definition is named
                                                ' after the source file name, not the name in column
                                                ' 0.
                                                Dim Fnx As String = Path.GetFileNameWithoutExtension(Ful)

                                                Using db1 As New Database(False, False)
                                                    ' Read is FileShare.Read, brought in by the
                                                    ' FileShare import at the top.
                                                    db1.ReadDwgFile(Ful, Read, True, "")
                                                    Oid = Db.Insert(Fnx, db1, False)
                                                End Using

                                        End Select

                                    Else

                                        Oid = Blt.Item(Nam)

                                    End If

                                    ' Resolves only newly added xrefs, so their definitions are
                                    ' loaded before references to them are placed. Inserted blocks
                                    ' are already plain block definitions and skip this step.
                                    If (Typ.ToUpper <> "INSERT") Then
                                        Db.ResolveXrefs(False, True)
                                    End If

                                    ' The layout column may list several comma-separated targets,
                                    ' and one reference is placed in each. For example,
                                    ' "Model,Sheet1" gives two references.
                                    Dim lay_arr() As String = Spc.Split(",")
                                    Dim pnt_arr() As String = Pnt.Split(",")
                                    Dim sca_arr() As String = Sca.Split(",")

                                    For Each itm_spc As String In lay_arr

                                        Dim Rsp As String = ""

                                        ' "Model" and "Paper" map to the fixed block table record
                                        ' names, and "Current" maps to the drawing's current
                                        ' space. Any other text is compared, ignoring case,
                                        ' against layout names to find that layout's block record.
                                        ' An empty Rsp means no match.
                                        Select Case itm_spc
                                            Case "Model"
                                                Rsp = BlockTableRecord.ModelSpace
                                            Case "Paper"
                                                Rsp = BlockTableRecord.PaperSpace
                                            Case "Current"
                                                Using Brc As BlockTableRecord = Trn.GetObject(Db.CurrentSpaceId, OpenMode.ForRead)
                                                    Rsp = Brc.Name
                                                End Using
                                            Case Else
                                                For Each Bid As ObjectId In Blt
                                                    Dim Brc As BlockTableRecord = Trn.GetObject(Bid, OpenMode.ForRead)
                                                    If (Brc.IsLayout) Then
                                                        Dim Lyo As Layout = Trn.GetObject(Brc.LayoutId, OpenMode.ForRead)
                                                        If Lyo.LayoutName.ToUpper = itm_spc.ToUpper Then
                                                            Rsp = Brc.Name
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                        End Select

                                        If (SupExtStrings.IsValid(Rsp) = True) Then

                                            ' The reference is created at the origin and moved
                                            ' afterwards. SetDatabaseDefaults must run first so
                                            ' the explicit values set next are not overwritten.
                                            Dim Pnt0 As Point3d = New Point3d(0, 0, 0)
                                            Dim Bls As BlockReference = New BlockReference(Pnt0, Oid)
                                            Bls.SetDatabaseDefaults(Db)

                                            ' The point text must have three comma-separated
                                            ' parts. For example, "10,20,0" gives X=10, Y=20, Z=0.
                                            ' Scale text works the same way, and "1,1,1" keeps the
                                            ' size unchanged.
                                            Bls.Position = New Point3d(pnt_arr(0), pnt_arr(1), pnt_arr(2))
                                            ' Colour index 256 is ByLayer, so the reference takes
                                            ' its colour from the layer assigned below.
                                            Bls.ColorIndex = 256
                                            ' The rotation text is converted to a Double and taken
                                            ' as radians. The default "0.00" from AttAdd_Click
                                            ' means no rotation.
                                            Bls.Rotation = Rot
                                            Bls.ScaleFactors = New Scale3d(sca_arr(0), sca_arr(1), sca_arr(2))

                                            Dim nLayId As ObjectId
                                            ' GetObject on the id opens the layer table through
                                            ' the running transaction. A missing layer is created
                                            ' with default properties, and an existing one is
                                            ' reused by id.
                                            Using indTb As LayerTable = Db.LayerTableId.GetObject(OpenMode.ForWrite)
                                                If (indTb.Has(Lay) = False) Then
                                                    Using indTbr As New LayerTableRecord
                                                        indTbr.Name = Lay
                                                        indTb.Add(indTbr)
                                                        Trn.AddNewlyCreatedDBObject(indTbr, True)
                                                        nLayId = indTbr.ObjectId
                                                    End Using
                                                Else
                                                    Using dtl As LayerTableRecord = Trn.GetObject(indTb.Item(Lay), OpenMode.ForRead)
                                                        nLayId = dtl.ObjectId
                                                    End Using
                                                End If
                                            End Using
                                            Bls.LayerId = nLayId

                                            ' The target space is opened for write by name so the
                                            ' reference can be appended. The reference must also
                                            ' be added to the transaction, or it would not be
                                            ' committed.
                                            Dim Btr As BlockTableRecord = Trn.GetObject(Blt.Item(Rsp), OpenMode.ForWrite)
                                            Btr.AppendEntity(Bls)
                                            Trn.AddNewlyCreatedDBObject(Bls, True)

                                        Else

                                            ' Reported to the editor and skipped, so the other
                                            ' layouts and rows of the same drawing still get
                                            ' processed.
                                            Dim Msg As String = "DS> Layout [" + itm_spc + "]" + " not found in [" + Path.GetFileNameWithoutExtension(Fil) + "]"
                                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, Msg, True)

                                        End If

                                    Next

                                Next

                            End Using

                            Trn.Commit()

                            ' Any earlier .bak is deleted first because File.Copy does not
                            ' overwrite. The backup is taken from the file on disk before it is
                            ' replaced.
                            Dim bak_path As String = Path.GetDirectoryName(Fil) + "\" + Path.GetFileNameWithoutExtension(Fil) + ".bak"
                            System.IO.File.Delete(bak_path)
                            System.IO.File.Copy(Fil, bak_path)

                            ' Keeps the drawing's existing preview image, since no view is
                            ' regenerated here.
                            Db.RetainOriginalThumbnailBitmap = True

                            Dim tmp_path As String = Path.GetDirectoryName(Fil) + "\" + Path.GetFileNameWithoutExtension(Fil) + ".tmp"
                            ' Saves to a temporary file in the same folder. The original is not
                            ' written directly because the database still reads from it.
                            Db.SaveAs(tmp_path, DwgVersion.AC1024)

                            ' Reads in whatever remains of the source file and releases it, so the
                            ' original can be deleted and the .tmp renamed into its place.
                            Db.CloseInput(True)
                            System.IO.File.Delete(Fil)
                            System.IO.File.Move(tmp_path, Fil)

                        End Using
                    End Using

                Catch ex As Exception
                    ' Any failure while reading, editing or saving one drawing is echoed, and the
                    ' loop moves on to the next drawing.
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing: [" + Fil + "]", True)
                End Try

                Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next

            Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

            ' The form closes only after a run over a non-empty list. An empty list shows a
            ' warning and leaves the form open.
            Close()

        Else

            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Text)

        End If

    End Sub

    ''' <summary>
    ''' Adds one attach row per chosen file. The current type, layout, layer, point, scale and path
    ''' fields are copied in, with rotation starting at "0.00". Column 0 gets the file name without
    ''' extension, which becomes the block name.
    ''' </summary>
    Private Sub AttAdd_Click(sender As Object, e As EventArgs) Handles AttAdd.Click

        Using Ofe As New OpenFileDialog
            With Ofe
                .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
                .Title = "Select Drawings to Attach"
                .Multiselect = True

                If .ShowDialog = DialogResult.OK Then
                    For Each Itm As String In Ofe.FileNames
                        Dim Tbl As String = Path.GetFileNameWithoutExtension(Itm)
                        AttGrd.Rows.Add(Tbl, TypLst.Text, LyoFld.Text, LayFld.Text, InsFld.Text, SclFld.Text, "0.00", PthLst.Text, Itm)
                    Next
                End If
            End With
        End Using

    End Sub

    Private Sub AttDel_Click(sender As Object, e As EventArgs) Handles AttDel.Click

        Call SupExtDataGrid.RowDelete(AttGrd)

    End Sub

    Private Sub AttLod_Click(sender As Object, e As EventArgs) Handles AttLod.Click
        ' Loads a saved attach list into the grid, replacing or adding rows as
        ' SupExtDataGrid.FileLoad decides.
        Call SupExtDataGrid.FileLoad(AttGrd, "ToolPac Xref Attach List (*.xal)", "")

    End Sub

    Private Sub AttNew_Click(sender As Object, e As EventArgs) Handles AttNew.Click

        Call AttGrd.Rows.Clear()

    End Sub

    Private Sub AttSav_Click(sender As Object, e As EventArgs) Handles AttSav.Click
        Call SupExtDataGrid.FileSave(AttGrd, "ToolPac Xref Attach List (*.xal)")

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Call Me.Close()

    End Sub

    ''' <summary>
    ''' Saves the chosen path mode and type so the next session starts with them.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PthLst", PthLst.Text)
        Call SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TypLst", TypLst.Text)

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Fall back to "Full" and "Attach" when nothing is stored yet.
        PthLst.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PthLst", "Full")
        TypLst.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TypLst", "Attach")

        With AttGrd
            ' The grid's combo columns accept only these values. Accept_Click compares the type in
            ' upper case and the path mode exactly as "Relative".
            CType(.Columns("AttTyp"), DataGridViewComboBoxColumn).Items.AddRange("Attach", "Overlay", "Insert")
            CType(.Columns("AttPth"), DataGridViewComboBoxColumn).Items.AddRange("Full", "Relative")
        End With

    End Sub

    Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click

        Call PrcGrd.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Adds each chosen drawing as a row of file name and folder, which Accept_Click later joins
    ''' back into the full path.
    ''' </summary>
    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click

        Using Ofe As New OpenFileDialog
        With Ofe
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Select Drawings to Process"
            .Multiselect = True

            If .ShowDialog = DialogResult.OK Then

                Dim Dir As String
                Dim Tbl As String

                For Each Itm As String In Ofe.FileNames

                    Dir = Path.GetDirectoryName(Itm)
                    Tbl = Path.GetFileName(Itm)

                    PrcGrd.Rows.Add(Tbl, Dir)

                Next

            End If
        End With
        End Using

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' ObjKey selects the help topic as well as the registry key used for this form's settings.
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
