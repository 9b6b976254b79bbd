' A Windows form that removes external references (xrefs) from a batch of drawing files. The user
' lists host drawings in PrcGrd and, unless DetAll is checked, lists the xref drawings to remove
' in DetGrd; both grids hold the file name in column 0 and the folder in column 1. Accept_Click
' opens each host as a side database and collects the matching xref definitions. It then erases
' their block references in every layout block and detaches them. Finally it rewrites the host in
' place, keeping the previous file as a .bak copy. Progress and per-file errors go to the editor
' through SupExtEditor.
Imports System.IO
Imports Teigha.DatabaseServices

Public Class XrefDetach


    '*******************************************************************************
    'Pre-Defined Declarations

    Dim ObjKey As String = "XrfDetMul"

    '*******************************************************************************
    'Form Functions


    ' Form Events

	Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        '----------------------------------------------------------------------------------------------------------------
        Dim PrcRow As Integer
		Dim CurFil As String
        Dim ProFlg As Boolean
        Dim BakNam As String
        Dim NewNam As String
        Dim IdLst As List(Of ObjectId)
        Dim IdLyo As ObjectId
        Dim LyoBlk As ObjectId
        Dim DetRow As Integer
		Dim AttNam As String
		Dim BlkNam As String

		'----------------------------------------------------------------------------------------------------------------

		If PrcGrd.RowCount > 0 Then

			' The progress total is the row count, and ProgressBump runs once per row even when a
			' file fails, so the bar always reaches its end.
			SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", PrcGrd.RowCount)

			For PrcRow = 0 To (PrcGrd.RowCount - 1)

                '-------------------------------------------------------------------

                ProFlg = False
				' Builds the host path as column 1, then "/", then column 0.
				CurFil = (PrcGrd(1, PrcRow).Value & "/") & PrcGrd(0, PrcRow).Value
                Try

                    ' The database is built without default drawing objects and without a
                    ' document, so the file is read into an empty side database rather than opened
                    ' in the editor.
                    Using WrkDbs As Database = New Database(False, True)

                        WrkDbs.ReadDwgFile(CurFil, FileShare.ReadWrite, False, Nothing)

                        Using Trans As Transaction = WrkDbs.TransactionManager.StartTransaction

                            Using BlkTbl As BlockTable = Trans.GetObject(WrkDbs.BlockTableId, OpenMode.ForRead)
                                IdLst = New List(Of ObjectId)

                                ' First pass: only xref block definitions are considered, and
                                ' their ids are gathered into IdLst for erasing and detaching
                                ' below.
                                For Each IdLyo In BlkTbl
                                    Using LyoRec As BlockTableRecord = Trans.GetObject(IdLyo, OpenMode.ForRead)
                                        If LyoRec.IsFromExternalReference Then
                                            If DetAll.Checked = True Then
                                                IdLst.Add(LyoRec.ObjectId)
                                            Else
                                                AttNam = ""
                                                ' A relative xref path is passed together with the
                                                ' host path to GetRelativeRev before matching; an
                                                ' absolute path is compared as stored.
                                                If SupGenSystem.IsRelativeName(LyoRec.PathName) = True Then
                                                    AttNam = SupGenSystem.GetRelativeRev(CurFil, LyoRec.PathName)
                                                Else
                                                    AttNam = LyoRec.PathName
                                                End If

                                                For DetRow = 0 To (DetGrd.RowCount - 1)
                                                    BlkNam = (DetGrd(1, DetRow).Value & IO.Path.DirectorySeparatorChar) & DetGrd(0, DetRow).Value
                                                    ' The match ignores case. Exit For stops at the
                                                    ' first matching row, so an xref listed twice in
                                                    ' DetGrd is still added only once.
                                                    If BlkNam.ToUpper = AttNam.ToUpper Then
                                                        IdLst.Add(LyoRec.ObjectId)
                                                        Exit For
                                                    End If
                                                Next

                                            End If
                                        End If
                                    End Using
                                Next

                                ' Second pass: in each layout block (model and paper spaces),
                                ' every insertion whose definition is in IdLst is erased before
                                ' the definitions are detached.
                                For Each IdLyo In BlkTbl
                                    Using LyoRec As BlockTableRecord = Trans.GetObject(IdLyo, OpenMode.ForRead)

                                        If LyoRec.IsLayout Then
                                            For Each LyoBlk In LyoRec
                                                Using LyoEnt As Entity = Trans.GetObject(LyoBlk, OpenMode.ForRead)

                                                    'Erase references to the xrefs being detached
                                                    If TypeOf (LyoEnt) Is BlockReference Then
                                                        Using LyoInr As BlockReference = LyoEnt

                                                            If IdLst.Contains(LyoInr.BlockTableRecord) Then
                                                                ' The entity was opened ForRead, so it must be
                                                                ' upgraded to write before Erase.
                                                                LyoInr.UpgradeOpen()
                                                                LyoInr.Erase()
                                                            End If

                                                        End Using
                                                    End If

                                                End Using
                                            Next
                                        End If
                                    End Using
                                Next

                                ' With no matching xref, ProFlg stays False and the transaction is
                                ' disposed without Commit. The drawing is left untouched on disk.
                                If IdLst.Count > 0 Then
                                    For Each IdLyo In IdLst
                                        WrkDbs.DetachXref(IdLyo)
                                    Next
                                    ProFlg = True
                                End If

                            End Using

                            If ProFlg = True Then
                                ' Commit comes first so the erased references are part of the
                                ' database that is saved.
                                Trans.Commit()

                                ' Save As, copy tmp to Original, Keep #
                                BakNam = Path.GetDirectoryName(CurFil) + "/" + Path.GetFileNameWithoutExtension(CurFil) + ".bak"
                                ' Any old .bak is removed first because File.Copy without
                                ' overwrite throws when the target exists; File.Delete does not
                                ' throw for a missing file.
                                File.Delete(BakNam)
                                File.Copy(CurFil, BakNam)

                                ' Keeps the preview thumbnail read from the source file in the
                                ' saved copy.
                                WrkDbs.RetainOriginalThumbnailBitmap = True
                                NewNam = Path.GetDirectoryName(CurFil) + "/" + Path.GetFileNameWithoutExtension(CurFil) + ".tmp"
                                ' Loads the rest of the drawing and releases the source file,
                                ' which must happen before CurFil can be deleted and replaced.
                                WrkDbs.CloseInput(True)
                                ' Saving goes to a .tmp sibling first. The original is only
                                ' deleted and replaced once this save has succeeded.
                                WrkDbs.SaveAs(NewNam, DwgVersion.Current)
                                File.Delete(CurFil)
                                File.Move(NewNam, CurFil)

                            End If

                        End Using
                    End Using

                Catch Ex As Exception
                    ' Any exception for one file is reported and the loop moves on to the next
                    ' row.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing: [" + CurFil + "]", True)
                End Try

                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

			Next

			SupExtEditor.ProgressStop(SupExtEditor.ActEdt)


            ' The form closes once every row has been handled.
            Close()

        Else
                ' An empty process list leaves the form open with only a warning.
                MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Text)

		End If

	End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
		Close()
	End Sub

	''' <summary>
	''' Adds the chosen xref drawings to DetGrd, one row per file, in the same name and folder
	''' layout that Accept_Click reads back.
	''' </summary>
	Private Sub DetAdd_Click(sender As Object, e As EventArgs) Handles DetAdd.Click
		Dim OpnDlg As OpenFileDialog
		Dim UPath As String
		Dim PName As String
		Dim FName As String

		OpnDlg = New OpenFileDialog

		OpnDlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
		OpnDlg.Title = "Select Drawings to Detach"
		OpnDlg.Multiselect = True

		If OpnDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
			For Each PName In OpnDlg.FileNames
				UPath = System.IO.Path.GetDirectoryName(PName)
				FName = System.IO.Path.GetFileName(PName)
				DetGrd.Rows.Add(New Object() {FName, UPath})
			Next

		End If

	End Sub

	''' <summary>
	''' Clears the xref list; Accept_Click then matches nothing unless DetAll is checked.
	''' </summary>
	Private Sub DetNew_Click(sender As Object, e As EventArgs) Handles DetNew.Click
		DetGrd.Rows.Clear()
	End Sub

    ''' <summary>
    ''' Only enables or disables the xref list and its toolbar; Accept_Click chooses its mode from
    ''' DetAll.Checked, not from DetSel.
    ''' </summary>
    Private Sub DetSel_CheckedChanged(sender As Object, e As EventArgs) Handles DetSel.CheckedChanged
		DetBar.Enabled = DetSel.Checked
        DetGrd.Enabled = DetSel.Checked

	End Sub

	''' <summary>
	''' Clears the list of drawings to process.
	''' </summary>
	Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click
		PrcGrd.Rows.Clear()
	End Sub

    ''' <summary>
    ''' Adds the chosen host drawings to PrcGrd, splitting each path into file name and folder.
    ''' </summary>
    Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
        Dim OpnDlg As OpenFileDialog
        Dim UPath As String
        Dim PName As String
        Dim FName As String

        OpnDlg = New OpenFileDialog

        OpnDlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
        OpnDlg.Title = "Select Drawings to Process"
        OpnDlg.Multiselect = True

        If OpnDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each PName In OpnDlg.FileNames
                UPath = System.IO.Path.GetDirectoryName(PName)
                FName = System.IO.Path.GetFileName(PName)
                PrcGrd.Rows.Add(New Object() {FName, UPath})
            Next

        End If

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

End Class
