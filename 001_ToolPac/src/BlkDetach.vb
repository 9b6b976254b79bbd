' Removes chosen block definitions, and their insertions placed directly in layouts, from a batch
' of drawing files, then saves each changed drawing in place. PrcGrd lists drawings as name and
' folder, and DetGrd lists block names with a check column. Accept_Click runs every drawing row
' against the checked names. The load handler fills DetGrd from a data file beside the
' application, and Accept_Click writes the grid back after the batch, so the block list carries
' over between runs.
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports SupExt.SupExtEditor
Imports SupExt.SupExtDataGrid

Public Class BlkDetach

    Private ObjKey As String = "BlkMulDet"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim DatFil As String, LstPrt As Integer, PrcNam As String
        Dim UpgOpn As Boolean
        ' The progress count is the number of drawing rows. It is bumped once per row, even when
        ' that drawing fails.
        ProgressInit(ActEdt, "Processing: ", PrcGrd.RowCount)
        For LstPrt = 0 To PrcGrd.RowCount - 1
            UpgOpn = False
            ' The path is built as folder & "/" & name from columns 1 and 0, the order in which
            ' PrcAdd_Click fills them.
            PrcNam = PrcGrd.Item(1, LstPrt).Value & "/" & PrcGrd.Item(0, LstPrt).Value
            Try
                ' The drawing is read into a separate side database, not the open document, and is
                ' disposed after each row.
                Using DwgDb As New Teigha.DatabaseServices.Database(False, False)
                    DwgDb.ReadDwgFile(PrcNam, IO.FileShare.ReadWrite, False, Nothing)
                    Using DwgTrn As Transaction = DwgDb.TransactionManager.StartTransaction
                        Using BlkTable As BlockTable = DwgTrn.GetObject(DwgDb.BlockTableId, OpenMode.ForRead)
                            Dim BlkLst As New List(Of ObjectId)
                            For Each BlkNam As ObjectId In BlkTable
                                Using BlkRec As BlockTableRecord = DwgTrn.GetObject(BlkNam, OpenMode.ForRead)
                                    ' Only ordinary named blocks can match; layout records and
                                    ' records that come from or depend on external references are
                                    ' skipped.
                                    If Not BlkRec.IsFromExternalReference AndAlso Not BlkRec.IsLayout AndAlso Not BlkRec.IsDependent Then
                                        ' RowCount - 2 leaves out the grid's trailing new-entry
                                        ' row, so three names plus that row give Cnt 0 to 2.
                                        For Cnt = 0 To DetGrd.RowCount - 2
                                            If DetGrd.Item(0, Cnt).Value = True Then
                                                ' Matching ignores case, so a checked "door" matches
                                                ' block DOOR. Exit For keeps a name listed twice
                                                ' from adding the same id twice.
                                                If System.Convert.ToString(DetGrd.Item(1, Cnt).Value).ToUpper = BlkRec.Name.ToUpper Then BlkLst.Add(BlkRec.ObjectId) : Exit For
                                            End If
                                        Next
                                    End If
                                End Using
                            Next
                            ' The second pass reads only layout records, so references nested
                            ' inside other block definitions are not erased here.
                            For Each LytBlk As ObjectId In BlkTable
                                Using LytRec As BlockTableRecord = DwgTrn.GetObject(LytBlk, OpenMode.ForRead)
                                    If LytRec.IsLayout Then
                                        For Each Ent As ObjectId In LytRec
                                            Using EntObj As Entity = DwgTrn.GetObject(Ent, OpenMode.ForRead)
                                                If TypeOf EntObj Is BlockReference Then
                                                    Using BlkIns As BlockReference = EntObj
                                                        Dim BlkRef As ObjectId = Nothing
                                                        ' A dynamic block reference can point at an
                                                        ' anonymous record, so DynamicBlockTableRecord maps
                                                        ' it back to the named definition held in BlkLst.
                                                        If BlkIns.IsDynamicBlock Then
                                                            BlkRef = BlkIns.DynamicBlockTableRecord
                                                        Else
                                                            BlkRef = BlkIns.BlockTableRecord
                                                        End If
                                                        If BlkLst.Contains(BlkRef) Then BlkIns.UpgradeOpen() : BlkIns.Erase()
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                    End If
                                End Using
                            Next
                            ' UpgOpn becomes True whenever a checked name matched a definition, so
                            ' the drawing is saved even when no reference was erased.
                            If BlkLst.Count > 0 Then
                                ' A definition still placed inside another block is kept.
                                For Each BlkNam As ObjectId In BlkLst
                                    Dim BlkTbl As BlockTableRecord = BlkNam.GetObject(OpenMode.ForWrite)
                                    Dim InUse As Boolean = False
                                    For Each RefId As ObjectId In BlkTbl.GetBlockReferenceIds(True, False)
                                        If Not RefId.IsErased Then InUse = True
                                    Next
                                    ' References erased in the layout pass already report
                                    ' IsErased, so only references that are still live keep the
                                    ' definition.
                                    If Not InUse Then BlkTbl.Erase()
                                Next
                                UpgOpn = True
                            End If
                        End Using
                        ' When nothing matched, the transaction is disposed without Commit, and
                        ' the file on disk is left untouched.
                        If UpgOpn = True Then
                            DwgTrn.Commit()
                            ' Any earlier .bak beside the drawing is replaced by a copy of the
                            ' file as it still stands on disk, before the save.
                            Dim BakFil As String = IO.Path.GetDirectoryName(PrcNam) & "/" & IO.Path.GetFileNameWithoutExtension(PrcNam) & ".bak"
                            IO.File.Delete(BakFil)
                            IO.File.Copy(PrcNam, BakFil)
                            DwgDb.RetainOriginalThumbnailBitmap = True
                            Dim TmpFil As String = IO.Path.GetDirectoryName(PrcNam) & "/" & IO.Path.GetFileNameWithoutExtension(PrcNam) & ".tmp"
                            ' CloseInput(True) loads the whole drawing and lets go of the source
                            ' file. The original can then be deleted after the save to a .tmp
                            ' file, and the .tmp file renamed into its place.
                            DwgDb.CloseInput(True)
                            DwgDb.SaveAs(TmpFil, DwgVersion.Current)
                            IO.File.Delete(PrcNam)
                            IO.File.Move(TmpFil, PrcNam)
                        End If
                    End Using
                End Using
            Catch Ex As System.Exception
                ' An error in one drawing is echoed and the loop goes on, so a half-built
                ' transaction is disposed without commit.
                EchoString(ActEdt, "DS> Error Processing: [" & PrcNam & "]", True)
            End Try
            ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)
        DatFil = My.Application.Info.DirectoryPath & "/Data/" & "BlkDetach.dat"
        Using OutFil As New IO.StreamWriter(DatFil, False, System.Text.Encoding.Default)
            For LstPrt = 0 To DetGrd.RowCount - 2
                ' Each row is written as check value, a broken bar, then block name, the same
                ' separator that MainForm_Load splits on.
                OutFil.WriteLine(DetGrd.Item(0, LstPrt).Value & "¦" & DetGrd.Item(1, LstPrt).Value)
            Next
            OutFil.Close()
        End Using
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DetAdd_Click(sender As Object, e As EventArgs) Handles DetAdd.Click
        RowAdd(DetGrd)
    End Sub

    Private Sub DetAll_Click(sender As Object, e As EventArgs) Handles DetAll.Click
        ' Ticks every entry row; the new-entry row is left alone.
        For Cnt = 0 To DetGrd.RowCount - 2
            DetGrd.Item(0, Cnt).Value = True
        Next
    End Sub

    Private Sub DetNew_Click(sender As Object, e As EventArgs) Handles DetNew.Click
        DetGrd.Rows.Clear()
    End Sub

    Private Sub DetNon_Click(sender As Object, e As EventArgs) Handles DetNon.Click
        For Cnt = 0 To DetGrd.RowCount - 2
            DetGrd.Item(0, Cnt).Value = False
        Next
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DatFil As String = My.Application.Info.DirectoryPath & "/Data/" & "BlkDetach.dat"
        If IO.File.Exists(DatFil) Then
            Using DatStr As New IO.StreamReader(DatFil, System.Text.Encoding.Default)
                Do While DatStr.Peek >= 0
                    Dim Itm As String = DatStr.ReadLine
                    ' ChrW(&HA6) is the broken bar used by Accept_Click, so part 0 is the check
                    ' state and part 1 the block name.
                    Dim PrcInf() As String = Itm.Split(ChrW(&HA6))
                    DetGrd.Rows.Add(PrcInf(0), PrcInf(1))
                Loop
                DatStr.Close()
            End Using
        End If
    End Sub

    Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Dim OpnFil As New OpenFileDialog
        OpnFil.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        OpnFil.Title = "Select Drawings to Process"
        OpnFil.Multiselect = True
        If OpnFil.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim FilNam As String, FilDir As String
            For Each FilPth As String In OpnFil.FileNames
                FilDir = IO.Path.GetDirectoryName(FilPth)
                FilNam = IO.Path.GetFileName(FilPth)
                ' Each selected file adds a row of name and folder; files already in the list are
                ' not filtered out.
                PrcGrd.Rows.Add(FilNam, FilDir)
            Next
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
