' Batch-detaches external references from a list of drawings. Accept reads each file listed in
' PrcGrd into a side database. It collects the xref block definitions: all of them when DetAll is
' checked, otherwise only those whose resolved path matches a file listed in DetGrd. It then
' erases their references from every layout, detaches them and rewrites the drawing, keeping a
' .bak copy. The Add and New buttons fill or clear the two grids, with the file name in column 0
' and the folder in column 1, and Accept relies on that order.
Imports System.IO
Imports Teigha.DatabaseServices

Public Class XrefDetach

	''' <summary>
	''' Key handed to ShowHelp to pick this command's help topic.
	''' </summary>
	Private ObjKey As String = "XrfDetMul"

#Region " Process Buttons "
	'======================================================================
	Private Sub Accept_Click(Sender As Object, e As EventArgs) Handles Accept.Click
		'----------
		If PrcGrd.RowCount > 0 Then
			'------ start progress count
			ProgressInit(ActEdt, "Processing: ", PrcGrd.RowCount)

			For r As Integer = 0 To PrcGrd.RowCount - 1
				Dim TmpMod As Boolean = False
				' Rebuilds the full path from the grid columns (folder in column 1, name in column
				' 0).
				Dim TmpFil As String = PrcGrd.Item(1, r).Value & "\" & PrcGrd.Item(0, r).Value
				Try
					' The database is created without a default drawing and without a document, so
					' only ReadDwgFile fills it.
					Using TmpDwg As New Database(False, True)
						TmpDwg.ReadDwgFile(TmpFil, FileShare.ReadWrite, False, Nothing)
						Using TmpTnw As Transaction = TmpDwg.TransactionManager.StartTransaction
							Using TmpBlk As BlockTable = TmpTnw.GetObject(TmpDwg.BlockTableId, OpenMode.ForRead)
								'------ Process dependency blocks
								Dim XrefLst As New List(Of ObjectId)
								' First pass only gathers ids; nothing is changed until the
								' references are erased and the xrefs detached below.
								For Each DwgObjId As ObjectId In TmpBlk
									Using TmpBlkRcd As BlockTableRecord = TmpTnw.GetObject(DwgObjId, OpenMode.ForRead)
										If TmpBlkRcd.IsFromExternalReference Then
											If DetAll.Checked Then
												'------ Collect Xrefs for all
												XrefLst.Add(TmpBlkRcd.ObjectId)
											Else
												'------ Collect Xrefs for selected only
												Dim FilStr As String = ""
												' Relative xref paths are resolved against the host
												' drawing's path so they can be compared with the
												' absolute paths in DetGrd.
												If IsRelativeName(TmpBlkRcd.PathName) Then
													FilStr = GetRelativeRev(TmpFil, TmpBlkRcd.PathName)
												Else : FilStr = TmpBlkRcd.PathName
												End If
												For x As Integer = 0 To DetGrd.RowCount - 1
													' The comparison is on the whole upper-cased path,
													' so it ignores case but needs the same folder and
													' name.
													Dim ChkFil As String = CStr(DetGrd.Item(1, x).Value & "\" & DetGrd.Item(0, x).Value).ToUpper
													If ChkFil = FilStr.ToUpper Then
														XrefLst.Add(TmpBlkRcd.ObjectId)
														Exit For
													End If
												Next
											End If
										End If
									End Using
								Next
								'------ Erase references to the collected Xrefs
								For Each DwgObjId As ObjectId In TmpBlk
									' Only layout block records are scanned, so references nested
									' inside other block definitions are not erased here.
									Using TmpBlkRfn As BlockTableRecord = TmpTnw.GetObject(DwgObjId, OpenMode.ForRead)
										If TmpBlkRfn.IsLayout Then
											For Each TmpObjId As ObjectId In TmpBlkRfn
												Using TmpEnt As Entity = TmpTnw.GetObject(TmpObjId, OpenMode.ForRead)
													If TypeOf TmpEnt Is BlockReference Then
														Using TmpRfn As BlockReference = TmpEnt
															If XrefLst.Contains(TmpRfn.BlockTableRecord) Then
																' The entity was opened for read, so it must be
																' upgraded before Erase.
																TmpRfn.UpgradeOpen()
																TmpRfn.Erase()
															End If
														End Using
													End If
												End Using
											Next
										End If
									End Using
								Next
								' TmpMod is set only when something was collected, so drawings
								' without matching xrefs are neither committed nor rewritten.
								If XrefLst.Count > 0 Then
									'------ Detach Xrefs
									For Each XrfId As ObjectId In XrefLst
										TmpDwg.DetachXref(XrfId)
									Next
									TmpMod = True
								End If
							End Using
							If TmpMod Then
								TmpTnw.Commit()
								' Example: C:\Jobs\A.dwg gets C:\Jobs\A.bak. Any old backup is
								' deleted first because File.Copy without overwrite fails when the
								' target exists.
								Dim OldFil As String = Path.GetDirectoryName(TmpFil) + "\" + Path.GetFileNameWithoutExtension(TmpFil) + ".bak"
								File.Delete(OldFil)
								File.Copy(TmpFil, OldFil)
								TmpDwg.RetainOriginalThumbnailBitmap = True
								' Reads the rest of the file into memory and releases it, so the
								' original can later be deleted and replaced.
								TmpDwg.CloseInput(True)
								' Saving to a .tmp file first means a failed save leaves the
								' original drawing untouched.
								Dim NewFil As String = Path.GetDirectoryName(TmpFil) + "\" + Path.GetFileNameWithoutExtension(TmpFil) + ".tmp"
								TmpDwg.SaveAs(NewFil, DwgVersion.Current)
								File.Delete(TmpFil)
								File.Move(NewFil, TmpFil)
							End If
						End Using
					End Using
				Catch ex As Exception
					' A failure is reported for this drawing only, and the loop continues with the
					' next file.
					EchoString(ActEdt, "DS> Error Processing: [" + TmpFil + "]", True)
				End Try
				'------ next
				ProgressBump(ActEdt)
			Next

			'------ end progress count
			ProgressStop(ActEdt)

			'------ close
			Me.Close()
		Else
			' Reached only when PrcGrd is empty. The form stays open.
			MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
		End If
	End Sub
	'======================================================================
	Private Sub Cancel_Click(Sender As Object, e As EventArgs) Handles Cancel.Click
		'----------
		Me.Close()
	End Sub
	'======================================================================
	Private Sub DetAdd_Click(sender As Object, e As EventArgs) Handles DetAdd.Click
		Dim OpenDlg As OpenFileDialog = New OpenFileDialog
		OpenDlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
		OpenDlg.Title = "Select Drawings to Detach"
		OpenDlg.Multiselect = True
		'----------
		If OpenDlg.ShowDialog = DialogResult.OK Then
			For Each AcFil As String In OpenDlg.FileNames
				Dim FilDir As String = Path.GetDirectoryName(AcFil)
				Dim FilNam As String = Path.GetFileName(AcFil)
				' Rows are added as name then folder, matching the order Accept reads them in.
				DetGrd.Rows.Add(FilNam, FilDir)
			Next
		Else
			'------  do nothing
		End If
	End Sub
	'======================================================================
	Private Sub DetNew_Click(sender As Object, e As EventArgs) Handles DetNew.Click
		'----------
		DetGrd.Rows.Clear()
	End Sub
	'======================================================================
	Private Sub DetSel_CheckedChanged(sender As Object, e As EventArgs) Handles DetSel.CheckedChanged
		'----------
		DetBar.Enabled = DetSel.Checked
		' The grid is greyed out but keeps its rows; Accept ignores them only when DetAll is
		' checked.
		DetGrd.Enabled = DetSel.Checked
	End Sub
	'======================================================================
	Private Sub PrcNew_Click(sender As Object, e As EventArgs) Handles PrcNew.Click
		'----------
		PrcGrd.Rows.Clear()
	End Sub
	'======================================================================
	Private Sub PrcAdd_Click(sender As Object, e As EventArgs) Handles PrcAdd.Click
		Dim OpenDlg As OpenFileDialog = New OpenFileDialog
		OpenDlg.Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
		OpenDlg.Title = "Select Drawings to Process"
		OpenDlg.Multiselect = True
		'----------
		If OpenDlg.ShowDialog = DialogResult.OK Then
			For Each AcFil As String In OpenDlg.FileNames
				Dim FilDir As String = Path.GetDirectoryName(AcFil)
				Dim FilNam As String = Path.GetFileName(AcFil)
				' Same column order as the detach grid, which Accept depends on.
				PrcGrd.Rows.Add(FilNam, FilDir)
			Next
		Else
			'------  do nothing
		End If
	End Sub
	'======================================================================
	Private Sub ShoHlp_Click(Sender As Object, e As EventArgs) Handles ShoHlp.Click
		'----------
		ShowHelp(ActEdt, ObjKey)
	End Sub
	'======================================================================
#End Region

End Class
