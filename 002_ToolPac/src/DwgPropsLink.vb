' Runs a batch over the drawing files listed in the DwgLst grid and writes a status message into
' each row. Each drawing is skipped if it is missing, has a lock file, is read-only or is newer
' than the running editor; otherwise it is opened in a side database. When doSave is set, the
' drawing is saved back through a temp file, with an optional .bak copy and its original timestamp
' restored. Loading the form restores checkbox settings from the registry and gathers the
' attribute tags of the active drawing, and closing it writes the settings back. The Start/Stop
' button sets PrcAct, and DoProcess checks that flag before each row.
#Region "Imports"
Imports System.IO
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices
#End Region

Partial Public Class DwgPropsLink
#Region " Class Variables "

	' Main Form
	Dim PrcAct As Boolean = False ' Is process flag
	''' <summary>
	''' Help key passed to ShowHelp for this form.
	''' </summary>
	Dim ObjKey As String = "DwgPrpLnk"

#End Region
	
#Region "Processing Routine"

	Private Sub DoProcess()

		If PrpChk.Checked Or BlkChk.Checked Then ' Some kind of populating is checked

			If DwgLst.PrcLst.Rows.Count > 0 Then	' Have a list of files
				Dim nPrcCnt As Integer = 0
				Dim nPrcTot As Integer = DwgLst.PrcLst.Rows.Count
				For nRow As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1	' Go through each drawing in the list
					Dim DwgMsg = ""
					' A Stop click handled during DoEvents clears PrcAct, so the loop ends before
					' the next row, leaving later rows without a status and the columns not
					' resized.
					If Not PrcAct Then	' Check for Stop set from within loop
						Exit Sub
					End If
					DwgLst.PrcLst.Rows(nRow).Selected = True
					DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = nRow
					' Lets the grid repaint and lets a pending Stop click run.
					SupGenSystem.DoEvents()
					Dim fName As String = CStr(DwgLst.PrcLst.Rows(nRow).Cells(0).Value)												 ' Drawing full path
					' The checks run in order and the first failure sets DwgMsg; an empty DwgMsg
					' means the drawing may be opened.
					If Not File.Exists(fName) Then	' File missing
						DwgMsg = "Skipped, Drawing File Missing!"
					Else
						If File.Exists(Path.ChangeExtension(fName, ".dwl")) Then	' Edit lock found - File open or in process
							DwgMsg = "Skipped, Drawing Lock Found!"
						Else
							If (File.GetAttributes(fName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then	' Read only
								DwgMsg = "Skipped, Drawing is Read Only!"
							Else
								' Compares the file's version number with the running editor's,
								' since a newer drawing cannot be read.
								If SupExtEditor.DwgVersInt(fName) > SupExtEditor.VersionNum(SupExtEditor.ActEdt()) Then
									DwgMsg = "Skipped, Drawing Version Higher!"
								End If
							End If
						End If
					End If
					If DwgMsg.Length = 0 Then	' Nothing previous
						Dim doSave As Boolean = False					' Drawing will have to be saved
						Using Database As New Teigha.DatabaseServices.Database(False, True)
						' The timestamp is captured before any write so PreDat can restore it
						' after the file is replaced.
						Dim FileDat As Date = Directory.GetLastWriteTime(fName)
						Database.ReadDwgFile(fName, FileShare.ReadWrite, False, Nothing)
						Using Trans As Transaction = Database.TransactionManager.StartTransaction
							HostApplicationServices.WorkingDatabase = Core.Application.DocumentManager.MdiActiveDocument.Database
							SupGenSystem.DoEvents()
							Trans.Commit()
							If doSave Then
								If DwgBak.Checked Then
									Dim bakName As String = Path.ChangeExtension(fName, ".bak")
									' The old .bak is removed first because File.Copy without
									' overwrite fails if the target exists.
									File.Delete(bakName)
									File.Copy(fName, bakName)
								End If
								Database.RetainOriginalThumbnailBitmap = True
								' Saving to a .tmp file in the same folder first means the
								' original is deleted only after SaveAs succeeds.
								Dim tmpName As String = Path.GetDirectoryName(fName) & "\" & Path.GetFileNameWithoutExtension(fName) & ".tmp"
								Database.SaveAs(tmpName, DwgVersion.Current)
								File.Delete(fName)
								File.Move(tmpName, fName)
								If PreDat.Checked Then
									Directory.SetLastWriteTime(fName, FileDat)
								End If
								DwgMsg = "Processed, Drawing File Updated!"
							End If
						End Using
						End Using
					End If
					' Column 3 holds the status; an eligible drawing that is not saved gets an
					' empty message.
					DwgLst.PrcLst.Rows(nRow).Cells(3).Value = DwgMsg
					nPrcCnt += 1
				Next


				DwgLst.PrcLst.AutoResizeColumns()

			Else	' No files in list
				MsgBox("Nothing to Do !!!", MsgBoxStyle.Exclamation, Me.Text)
			End If
		Else
			MsgBox("Nothing to Do !!!", MsgBoxStyle.Exclamation, Me.Text)
		End If
	End Sub

#End Region

#Region " Form Functions "

	Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
		' Settings live under ToolPac/AppGenSet and are read back in MainForm_Load.
		SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "PrpChk", PrpChk.Checked)
		SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "DwgBak", DwgBak.Checked)
		SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "PreDat", PreDat.Checked)

	End Sub

	Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.Escape Then
			Me.Close()
		End If

	End Sub

	Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The defaults apply when no value is stored: properties on, backup on, keep date off.
		PrpChk.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "PrpChk", True))
		DwgBak.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "DwgBak", True))
		PreDat.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "PreDat", False))
		DwgLst.PrcLst.Columns("StaOne").Visible = False
		DwgLst.PrcLst.Columns("StaTwo").Visible = False
		' Lets the form see Escape before focused controls do.
		Me.KeyPreview = True		' Make sure form receives key events
		' Tags are only gathered from a titled drawing; otherwise StartStop keeps its designer
		' state.
		If SupExtEditor.Titled(SupExtEditor.ActEdt()) Then
			Dim stFileName As String = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME"))
			BlkNam.Text = Path.GetFileNameWithoutExtension(stFileName)
			Dim Database As Teigha.DatabaseServices.Database = Core.Application.DocumentManager.MdiActiveDocument.Database
			Using Trans As Transaction = Database.TransactionManager.StartTransaction
				Dim BTR As BlockTableRecord = CType(Trans.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Database), OpenMode.ForRead), BlockTableRecord)
				For Each Bid As ObjectId In BTR
					' The final True also opens erased entities.
					Dim EntTmp As Entity = CType(Trans.GetObject(Bid, OpenMode.ForRead, False, True), Entity)
					If EntTmp.GetType.Name = "AttributeDefinition" Then
						Dim AttDef As AttributeDefinition = CType(EntTmp, AttributeDefinition)
						' Tags are upper-cased before the check, so "Title" and "TITLE" add one
						' entry.
						If Not TagLst.Items.Contains(AttDef.Tag.ToUpper) Then
							TagLst.Items.Add(AttDef.Tag.ToUpper)
						End If
					End If
				Next
			End Using
			If TagLst.Items.Count > 0 Then
				StartStop.Enabled = True
			End If
		End If
	End Sub

	Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
		SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
	End Sub

	Private Sub StartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartStop.Click

		' DoProcess runs synchronously on the UI thread, so a second click during a run reaches
		' the Else branch through DoEvents and stops it.
		If Not PrcAct Then
			StartStop.Text = "Stop"
			PrcAct = True
			DoProcess()
			StartStop.Text = "Start"
			PrcFrm.Text = "Processing"
			PrcAct = False
		Else
			StartStop.Text = "Start"
			PrcFrm.Text = "Processing"
			PrcAct = False
		End If
	End Sub

#End Region
End Class
