' Removes chosen block definitions and their layout-level references from a batch of drawing
' files. PrcGrd holds the drawings as file name and folder, and DetGrd holds block names with a
' checkbox. Accept_Click loads each drawing into a side database and gathers the checked block
' records. It then erases references placed directly in layouts, and finally erases each gathered
' definition that has no unerased reference left. A changed drawing is saved to a .tmp file, the
' old file is copied to .bak, and the .tmp then replaces it. DetGrd is restored from BlkDetach.dat
' on load and rewritten after Accept.
Imports System.IO
Imports System.Text
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Public Class BlkDetach

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' ProgressBump sits after the Try block, so each drawing advances the progress once
        ' whether it succeeds or fails.
        ProgressInit(ActEdt(), "Processing: ", PrcGrd.RowCount)
        For I As Integer = 0 To PrcGrd.RowCount - 1
            Dim Modified As Boolean = False
            Dim TmpPth As String = ""
            ' Column 1 holds the folder and column 0 the file name, as PrcAdd_Click stores them;
            ' "C:\Dwg" and "A.dwg" give "C:\Dwg\A.dwg".
            Dim PrcPth As String = PrcGrd(1, I).Value & "\" & PrcGrd(0, I).Value
            Try
                ' The drawing is read into a standalone database, so it is processed without being
                ' opened as a document.
                Using WrkDwg As New Database(False, False)
                    WrkDwg.ReadDwgFile(PrcPth, IO.FileShare.ReadWrite, False, Nothing)
                    Using WrkTrn As Transaction = WrkDwg.TransactionManager.StartTransaction()
                        Using WrkBlkTbl As BlockTable = DirectCast(WrkTrn.GetObject(WrkDwg.BlockTableId, OpenMode.ForRead), BlockTable)

                            ' Build the list of requested blocks
                            Dim BlkIdLst As New List(Of ObjectId)
                            For Each ObjId As ObjectId In WrkBlkTbl
                                Using WrkBlkRec As BlockTableRecord = DirectCast(WrkTrn.GetObject(ObjId, OpenMode.ForRead), BlockTableRecord)
                                    ' Xref, layout and dependent records are never gathered, even
                                    ' when their name is checked.
                                    If WrkBlkRec.IsFromExternalReference Then Continue For
                                    If WrkBlkRec.IsLayout Then Continue For
                                    If WrkBlkRec.IsDependent Then Continue For
                                    ' DetGrd loops stop at RowCount - 2, so its last row is never
                                    ' read, while PrcGrd loops read every row.
                                    For J As Integer = 0 To DetGrd.RowCount - 2
                                        If DetGrd.Item(0, J).Value = True Then
                                            ' Names match case-insensitively through ToUpper, so
                                            ' "door" matches "DOOR", and Exit For adds a record
                                            ' only once even if several rows name it.
                                            If Convert.ToString(DetGrd.Item(1, J).Value).ToUpper = WrkBlkRec.Name.ToUpper Then
                                                BlkIdLst.Add(WrkBlkRec.ObjectId)
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End Using
                            Next

                            ' Remove all instances of all requested blocks
                            For Each ObjId As ObjectId In WrkBlkTbl
                                Using WrkBlkRec As BlockTableRecord = DirectCast(WrkTrn.GetObject(ObjId, OpenMode.ForRead), BlockTableRecord)
                                    ' Only entities directly inside layout records are scanned, so
                                    ' references nested in other block definitions are not erased
                                    ' here.
                                    If WrkBlkRec.IsLayout = True Then
                                        For Each lytObjId As ObjectId In WrkBlkRec
                                            Using WrkEnt As Entity = DirectCast(WrkTrn.GetObject(lytObjId, OpenMode.ForRead), Entity)
                                                If TypeOf WrkEnt Is BlockReference Then
                                                    Using WrkBlkRef As BlockReference = DirectCast(WrkEnt, BlockReference)
                                                        Dim WrkBlkId As New ObjectId
                                                        ' A dynamic reference is matched through its
                                                        ' defining record, so references to anonymous
                                                        ' variants are erased along with the named block.
                                                        If WrkBlkRef.IsDynamicBlock Then
                                                            WrkBlkId = WrkBlkRef.DynamicBlockTableRecord
                                                        Else
                                                            WrkBlkId = WrkBlkRef.BlockTableRecord
                                                        End If
                                                        If BlkIdLst.Contains(WrkBlkId) Then
                                                            ' Entities are opened ForRead, so each must be
                                                            ' upgraded before Erase.
                                                            WrkBlkRef.UpgradeOpen()
                                                            WrkBlkRef.Erase()
                                                        End If
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                    End If
                                End Using
                            Next

                            ' Remove the definitions of all requested blocks
                            If BlkIdLst.Count > 0 Then
                                ' This runs after every matching layout reference is erased; a
                                ' definition still referenced from inside another block is kept.
                                For Each ObjId As ObjectId In BlkIdLst
                                    Dim DelBlkRec As BlockTableRecord = DirectCast(ObjId.GetObject(OpenMode.ForWrite), BlockTableRecord)
                                    Dim InUse As Boolean = False
                                    ' A definition with any unerased direct reference left after
                                    ' the layout pass is kept.
                                    For Each RefId As ObjectId In DelBlkRec.GetBlockReferenceIds(True, False)
                                        If Not RefId.IsErased Then InUse = True
                                    Next
                                    If Not InUse Then DelBlkRec.Erase()
                                Next
                                ' Modified is set as soon as one block is gathered, even if every
                                ' definition was kept, so such a drawing is still saved.
                                Modified = True
                            End If

                        End Using

                        If Modified = True Then
                            ' Without Commit the transaction is disposed uncommitted and its
                            ' erasures are discarded, leaving unmatched drawings unsaved.
                            WrkTrn.Commit()
                            ' "C:\Dwg\A.dwg" gives "C:\Dwg\A.bak"; the delete comes first because
                            ' File.Copy fails when the target already exists.
                            Dim BakPth As String = Path.GetDirectoryName(PrcPth) & "\" & Path.GetFileNameWithoutExtension(PrcPth) & ".bak"
                            System.IO.File.Delete(BakPth)
                            System.IO.File.Copy(PrcPth, BakPth)
                            WrkDwg.RetainOriginalThumbnailBitmap = True
                            TmpPth = Path.GetDirectoryName(PrcPth) & "\" & Path.GetFileNameWithoutExtension(PrcPth) & ".tmp"
                            ' The save goes to a .tmp file, and the original is replaced only
                            ' after the database has been disposed.
                            WrkDwg.SaveAs(TmpPth, DwgVersion.Current)
                        End If

                    End Using
                End Using
                If Modified = True Then
                    System.IO.File.Delete(PrcPth)
                    System.IO.File.Move(TmpPth, PrcPth)
                End If
            Catch ex As Exception
                ' Any failure is logged with the drawing's path and the loop moves on to the next
                ' drawing.
                EchoString(ActEdt(), "DS> Error Processing: [" & PrcPth & "]", True)
            End Try
            ProgressBump(ActEdt())
        Next
        ProgressStop(ActEdt())

        ' Save Persistance Values
        Dim DatNam As String = My.Application.Info.DirectoryPath & "\Data\" & "BlkDetach.dat"
        ' The file is overwritten, not appended, so it holds exactly the DetGrd rows at the time
        ' of Accept.
        Using wrtr As New StreamWriter(DatNam, False, Encoding.Default)
            For DetRow As Integer = 0 To DetGrd.RowCount - 2
                ' Each row becomes checkbox value, broken bar, block name, for example
                ' "True¦DOOR".
                wrtr.WriteLine(DetGrd.Item(0, DetRow).Value & "¦" & DetGrd.Item(1, DetRow).Value)
            Next
            wrtr.Close()
        End Using

        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DetAdd_Click(sender As Object, e As EventArgs) Handles DetAdd.Click
        SupExtDataGrid.RowAdd(DetGrd)
    End Sub

    Private Sub DetAll_Click(sender As Object, e As EventArgs) Handles DetAll.Click
        ' Checks every row except the last, matching the range Accept_Click reads.
        For RowIdx As Integer = 0 To DetGrd.RowCount - 2
            DetGrd.Item(0, RowIdx).Value = True
        Next
    End Sub

    Private Sub DetNew_Click(sender As Object, e As EventArgs) Handles DetNew.Click
        DetGrd.Rows.Clear()
    End Sub

    Private Sub DetNon_Click(sender As Object, e As EventArgs) Handles DetNon.Click
        ' Unchecks the same rows that DetAll_Click checks.
        For RowIdx As Integer = 0 To DetGrd.RowCount - 2
            DetGrd.Item(0, RowIdx).Value = False
        Next
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Retrieve Persistance Values
        Dim DatNam As String = My.Application.Info.DirectoryPath & "\Data\" & "BlkDetach.dat"
        If System.IO.File.Exists(DatNam) = True Then
            ' Encoding.Default is used for both reading and writing, so the broken-bar separator
            ' round-trips.
            Using Rdr As New StreamReader(DatNam, System.Text.Encoding.Default)
                Dim Tokens As String()
                Do While Rdr.Peek() >= 0
                    ' Tokens(0) is the checkbox text and Tokens(1) the name; a line without the
                    ' separator has no Tokens(1).
                    Tokens = Rdr.ReadLine.Split(CChar("¦"))
                    DetGrd.Rows.Add(New Object() {Tokens(0), Tokens(1)})
                Loop
                Rdr.Close()
            End Using
        End If

    End Sub

    Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        ' Several drawings can be chosen at once, and each one becomes its own row.
        Dim AutoCADFiles As New OpenFileDialog
        AutoCADFiles.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        AutoCADFiles.Title = "Select Drawings to Process"
        AutoCADFiles.Multiselect = True
        If AutoCADFiles.ShowDialog = DialogResult.OK Then
            For Each PathName As String In AutoCADFiles.FileNames
                Dim filePath As String = Path.GetDirectoryName(PathName)
                Dim fileName As String = Path.GetFileName(PathName)
                ' Name and folder are stored separately, and Accept_Click joins them with a
                ' backslash.
                PrcGrd.Rows.Add(New Object() {fileName, filePath})
            Next
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' ObjKey is passed as the help key, and its value differs from the class name.
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Dim ObjKey As String = "BlkMulDet"

End Class
