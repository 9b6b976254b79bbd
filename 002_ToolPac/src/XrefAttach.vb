' Batch-adds external references or inserted blocks to a list of drawing files on disk, working on
' each file directly rather than through an open document. AttGrd holds what to add: name, method,
' layouts, layer, insertion point, scale, rotation, path mode and source file. It is filled from a
' file dialog or loaded from a list file, and PrcGrd holds the target drawings. Accept_Click opens
' each target in a side database, defines or reuses the block, places one reference per requested
' layout on the chosen layer, then keeps a .bak copy and replaces the file through a .tmp save.
' The path and method choices persist in the registry between Load and FormClosing.
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.IO

Public Class XrefAttach
    ''' <summary>
    ''' Registry subkey for the saved form settings, and also the key passed to the help viewer.
    ''' </summary>
    Private ObjKey As String = "XrfAttMul"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If Me.PrcGrd.RowCount > 0 Then
            ' The progress bar is sized to the number of target drawings. ProgressBump sits
            ' outside the Try, so failed drawings still advance it.
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", Me.PrcGrd.RowCount)
            For i As Integer = 0 To Me.PrcGrd.RowCount - 1
                ' Column 1 is the folder and column 0 the file name, in the order PrcAdd_Click
                ' stores them.
                Dim fn As String = Me.PrcGrd.Item(1, i).Value & "\" & Me.PrcGrd.Item(0, i).Value
                Try
                    Using acDB As New Database(False, True)
                        ' The file stays open as input until CloseInput below, so it cannot be
                        ' replaced before then.
                        acDB.ReadDwgFile(fn, FileShare.ReadWrite, False, vbNullString)
                        Using acTrans As Transaction = acDB.TransactionManager.StartTransaction
                            Using acBT As BlockTable = acTrans.GetObject(acDB.BlockTableId, OpenMode.ForRead)

                                ' Declared once per drawing, so if a row's method matches none of
                                ' the three cases and the name is new, the id from the previous
                                ' row is kept.
                                Dim acObjId As ObjectId = ObjectId.Null
                                ' Column order matches the array built in AttAdd_Click.
                                For i2 As Integer = 0 To Me.AttGrd.RowCount - 1
                                    Dim anme As String = Me.AttGrd.Item(0, i2).Value
                                    Dim meth As String = Me.AttGrd.Item(1, i2).Value
                                    Dim lyoP As String = Me.AttGrd.Item(2, i2).Value
                                    Dim layr As String = Me.AttGrd.Item(3, i2).Value
                                    Dim insP As String = Me.AttGrd.Item(4, i2).Value
                                    Dim sclP As String = Me.AttGrd.Item(5, i2).Value
                                    Dim rotP As String = Me.AttGrd.Item(6, i2).Value
                                    Dim sPth As String = Me.AttGrd.Item(7, i2).Value
                                    Dim fnme As String = Me.AttGrd.Item(8, i2).Value

                                    ' In Relative mode the stored path becomes whatever
                                    ' GetRelativePath returns for this target drawing and the
                                    ' source file, so the same row can yield different paths for
                                    ' drawings in different folders.
                                    If sPth = "Relative" Then fnme = SupGenSystem.GetRelativePath(fn, fnme)

                                    ' If the target already has a block of this name, its existing
                                    ' definition is reused, so running again on the same drawing
                                    ' adds more references rather than a second definition.
                                    If acBT.Has(anme) = False Then
                                        Select Case meth.ToUpper
                                            Case "ATTACH" : acObjId = acDB.AttachXref(fnme, anme)
                                            Case "OVERLAY" : acObjId = acDB.OverlayXref(fnme, anme)
                                            Case "INSERT"
                                                Dim strBlk As String = IO.Path.GetFileNameWithoutExtension(fnme)
                                                Using acInsDB As New Database(False, False)
                                                    ' The source is read from column 8 directly, not
                                                    ' from fnme, so Relative mode does not change where
                                                    ' an inserted block is loaded from. The block is
                                                    ' named after the source file, not the name column.
                                                    acInsDB.ReadDwgFile(CStr(Me.AttGrd.Item(8, i2).Value), IO.FileShare.Read, True, "")
                                                    acObjId = acDB.Insert(strBlk, acInsDB, False)
                                                End Using
                                        End Select
                                    Else : acObjId = acBT.Item(anme)
                                    End If
                                    ' Attach and Overlay are resolved so the xref block is loaded
                                    ' before references are placed. With the second argument True,
                                    ' only newly added xrefs are resolved.
                                    If meth.ToUpper <> "INSERT" Then acDB.ResolveXrefs(False, True)

                                    ' Split layout list...
                                    Dim layL As String() = lyoP.Split(",")
                                    ' Insertion point and scale are comma-separated x,y,z text,
                                    ' for example "0,0,0" and "1,1,1", converted implicitly to
                                    ' Double. Fewer than three parts throws, and the outer Catch
                                    ' then skips the whole drawing.
                                    Dim insL As String() = insP.Split(",")
                                    Dim sclL As String() = sclP.Split(",")
                                    ' One reference is placed per listed layout, so
                                    ' "Model,Layout1" adds two references.
                                    For Each layt As String In layL
                                        Dim lyon As String = ""

                                        ' The keywords Model, Paper and Current match
                                        ' case-sensitively. Any other text is compared to layout
                                        ' names ignoring case.
                                        Select Case layt
                                            Case "Model" : lyon = BlockTableRecord.ModelSpace
                                            Case "Paper" : lyon = BlockTableRecord.PaperSpace
                                            Case "Current"
                                                ' Uses whichever space was current when the drawing
                                                ' was last saved.
                                                Using acsp As BlockTableRecord = acTrans.GetObject(acDB.CurrentSpaceId, OpenMode.ForRead)
                                                    lyon = acsp.Name
                                                End Using
                                            ' Need to use layout Name not LayoutName...
                                            Case Else
                                                ' Layout tab names differ from block record names,
                                                ' so each layout's record is scanned. lyon gets the
                                                ' record name, because that is the key the block
                                                ' table lookup below needs.
                                                For Each acObjId2 As ObjectId In acBT
                                                    Dim acBTR As BlockTableRecord = acTrans.GetObject(acObjId2, OpenMode.ForRead)
                                                    If acBTR.IsLayout AndAlso CType(acTrans.GetObject(acBTR.LayoutId, OpenMode.ForRead), Layout).LayoutName.ToUpper = layt.ToUpper Then
                                                        lyon = acBTR.Name
                                                        Exit For
                                                    End If
                                                Next
                                        End Select
                                        'make sure lyon was set by one of the above or our layout was found...
                                        If SupExtStrings.IsValid(lyon) = True Then
                                            ' The reference starts at the origin and takes its
                                            ' real position, scale and rotation from the row
                                            ' values below.
                                            Dim acBlkRef As New BlockReference(New Point3d(0, 0, 0), acObjId)
                                            acBlkRef.SetDatabaseDefaults(acDB)
                                            ' Set origin position of overlay/attach block based on parameter...
                                            acBlkRef.Position = New Point3d(insL(0), insL(1), insL(2))
                                            ' Set the color to ByLayer
                                            acBlkRef.ColorIndex = SupExtColorAcd.ColorByLayer
                                            ' Rotation is in radians, so the "0.00" default from
                                            ' AttAdd_Click means no rotation.
                                            acBlkRef.Rotation = CDbl(rotP)
                                            acBlkRef.ScaleFactors = New Scale3d(sclL(0), sclL(1), sclL(2))

                                            Dim layrLay As New ObjectId

                                            ' ObjectId.GetObject opens the table in the active top
                                            ' transaction. A missing layer is created with default
                                            ' properties and then used.
                                            Using acLayTbl As LayerTable = acDB.LayerTableId.GetObject(OpenMode.ForWrite)
                                                If acLayTbl.Has(layr) = True Then
                                                    Using acLayTblRec As LayerTableRecord = acTrans.GetObject(acLayTbl(layr), OpenMode.ForRead)
                                                        layrLay = acLayTblRec.ObjectId
                                                    End Using
                                                Else
                                                    Using acLayTblRec As New LayerTableRecord
                                                        With acLayTblRec
                                                            .Name = layr
                                                        End With
                                                        acLayTbl.Add(acLayTblRec)
                                                        acTrans.AddNewlyCreatedDBObject(acLayTblRec, True)
                                                        layrLay = acLayTblRec.ObjectId
                                                    End Using
                                                End If
                                            End Using
                                            acBlkRef.LayerId = layrLay

                                            ' The reference goes into the target layout's block
                                            ' record and is registered with the transaction so the
                                            ' commit keeps it.
                                            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBT(lyon), OpenMode.ForWrite)
                                            acBlkTblRec.AppendEntity(acBlkRef)
                                            acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                                        Else : SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Layout [" & layt & "] not found in [" & IO.Path.GetFileNameWithoutExtension(fn) & "]", True)
                                        End If
                                    Next
                                Next
                            End Using
                            ' Committed before saving so the new references and layers are written
                            ' out.
                            acTrans.Commit()
                            ' The backup sits beside the drawing with a .bak extension. Any old
                            ' backup is deleted first because File.Copy without overwrite throws
                            ' when the target exists.
                            Dim oldFile As String = Path.GetDirectoryName(fn) & "\" & Path.GetFileNameWithoutExtension(fn) & ".bak"
                            IO.File.Delete(oldFile)
                            IO.File.Copy(fn, oldFile)
                            ' Keeps the file's original preview image instead of regenerating it
                            ' from the side database.
                            acDB.RetainOriginalThumbnailBitmap = True
                            Dim newFile As String = Path.GetDirectoryName(fn) & "\" & Path.GetFileNameWithoutExtension(fn) & ".tmp"
                            ' Loads any remaining data and releases the source file, so it can be
                            ' deleted after the save.
                            acDB.CloseInput(True)
                            ' The drawing is saved to a .tmp file first and only then swapped in,
                            ' so a failed save leaves the original untouched.
                            acDB.SaveAs(newFile, DwgVersion.Current)
                            IO.File.Delete(fn)
                            IO.File.Move(newFile, fn)
                        End Using
                    End Using
                Catch ex As Exception
                    ' A failure on one drawing is reported and the loop moves on. Leaving the
                    ' Using blocks without Commit discards that drawing's changes.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing: [" & fn & "]", True)
                End Try
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            ' The form closes after the batch whether or not individual drawings failed.
            Me.Close()
        Else : MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub AttAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttAdd.Click
        Using acDWG As New OpenFileDialog
            ' Filter out file types...
            acDWG.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            acDWG.Title = "Select Drawings to Attach"
            acDWG.Multiselect = True ' Allow for multiple selection...
            If acDWG.ShowDialog = DialogResult.OK Then
                Dim files As String() = acDWG.FileNames()
                For Each myFile As String In files
                    Dim anme As String = Path.GetFileNameWithoutExtension(myFile)
                    ' New rows take the form's current method, layout, layer, insertion, scale and
                    ' path values, with rotation defaulting to "0.00" and the name taken from the
                    ' file name.
                    Me.AttGrd.Rows.Add(New String() {anme, Me.TypLst.Text, Me.LyoFld.Text, Me.LayFld.Text, Me.InsFld.Text, Me.SclFld.Text, "0.00", Me.PthLst.Text, myFile})
                Next
            End If
        End Using
    End Sub

    Private Sub AttDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttDel.Click
        SupExtDataGrid.RowDelete(Me.AttGrd)
    End Sub

    Private Sub AttLod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttLod.Click
        ' Attach lists are loaded from and saved to .xal files through the shared grid helpers.
        SupExtDataGrid.FileLoad(Me.AttGrd, "ToolPac Xref Attach List (*.xal)", "")
    End Sub

    Private Sub AttNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttNew.Click
        Me.AttGrd.Rows.Clear()
    End Sub

    Private Sub AttSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttSav.Click
        SupExtDataGrid.FileSave(Me.AttGrd, "ToolPac Xref Attach List (*.xal)")
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Path mode and method are saved on close and restored in MainForm_Load.
        SupExtRegistry.RegPutValue("ToolPac", Me.ObjKey, "PthLst", Me.PthLst.Text)
        SupExtRegistry.RegPutValue("ToolPac", Me.ObjKey, "TypLst", Me.TypLst.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Defaults to Full and Attach when nothing has been saved yet.
        Me.PthLst.Text = SupExtRegistry.RegGetValue("ToolPac", Me.ObjKey, "PthLst", "Full")
        Me.TypLst.Text = SupExtRegistry.RegGetValue("ToolPac", Me.ObjKey, "TypLst", "Attach")

        ' The combo columns need these items, so that loaded or added values are valid choices for
        ' the cells.
        With DirectCast(Me.AttGrd.Columns("AttTyp"), DataGridViewComboBoxColumn)
            .Items.AddRange(New String() {"Attach", "Overlay", "Insert"})
        End With
        With DirectCast(Me.AttGrd.Columns("AttPth"), DataGridViewComboBoxColumn)
            .Items.AddRange(New String() {"Full", "Relative"})
        End With
    End Sub

    Private Sub PrcNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrcNew.Click
        Me.PrcGrd.Rows.Clear()
    End Sub

    Private Sub PrcAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrcAdd.Click
        Dim acDWG As New OpenFileDialog
        ' Filter out file types...
        acDWG.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        acDWG.Title = "Select Drawings to Process"
        acDWG.Multiselect = True ' Allow for multiple selection...
        If acDWG.ShowDialog = DialogResult.OK Then
            Dim files As String() = acDWG.FileNames()
            For Each myFile As String In files
                Dim fPth As String = IO.Path.GetDirectoryName(myFile)
                Dim anme As String = IO.Path.GetFileName(myFile)
                ' File name first and folder second, matching the columns Accept_Click reads.
                Me.PrcGrd.Rows.Add(New String() {anme, fPth})
            Next
        End If
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' The help topic is looked up by ObjKey.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
