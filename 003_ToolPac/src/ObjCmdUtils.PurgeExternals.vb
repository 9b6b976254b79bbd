Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms

Partial Public Module ObjCmdUtils

	'''<summary>Strip dependencies. </summary>
	Public Sub PurgeExternals() 'Erase External Dependencies
		Const strMsg As String = "The current drawing should be saved before continuing because" & vbNewLine & "the actions of this command cannot be undone with UNDO !!!" & vbNewLine & vbNewLine & "Are you sure you want to continue?"
		' The No button is the default, so pressing Enter cancels the whole command.
		If MessageBox.Show(strMsg, "ToolPac Strip Dependencies", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
			Dim dbsDwgCur As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
			Using tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction = dbsDwgCur.TransactionManager.StartTransaction
				Using btbBlkTbl As BlockTable = dbsDwgCur.BlockTableId.GetObject(OpenMode.ForRead)
					Dim EnumObjcts As SymbolTableEnumerator = btbBlkTbl.GetEnumerator
					Using EnumObjcts
						Dim oidObjTar As ObjectId, btrObjTar As BlockTableRecord
						While EnumObjcts.MoveNext
							oidObjTar = EnumObjcts.Current
							' Each block table record is opened for write, although only xref
							' records are acted on.
							btrObjTar = tatTrnCur.GetObject(oidObjTar, OpenMode.ForWrite)
							' Both attached and overlaid external references are detached through
							' their block table record id.
							If btrObjTar.IsFromExternalReference = True OrElse btrObjTar.IsFromOverlayReference = True Then dbsDwgCur.DetachXref(btrObjTar.ObjectId)
						End While
					End Using
				End Using
				' The named objects dictionary is opened for write so that its child dictionaries
				' can be erased.
				Dim dboNmdObj As DBDictionary = tatTrnCur.GetObject(dbsDwgCur.NamedObjectsDictionaryId, OpenMode.ForWrite)
				' These four named dictionaries are cleared, and any that the drawing lacks is
				' skipped by the Contains check.
				Dim lstSysDcn As New List(Of String)(New String() {"ACAD_DGNDEFINITIONS", "ACAD_DWFDEFINITIONS", "ACAD_PDFDEFINITIONS", "ACAD_IMAGE_DICT"})
				For Each strSysObj As String In lstSysDcn
					If dboNmdObj.Contains(strSysObj) = True Then
						Dim oidSysObj As ObjectId = dboNmdObj.GetAt(strSysObj)
						Dim dboSysDcn As DBDictionary = tatTrnCur.GetObject(oidSysObj, OpenMode.ForWrite)
						Dim EnumEntry As DBDictionaryEnumerator = dboSysDcn.GetEnumerator
						Using EnumEntry
							While EnumEntry.MoveNext
								' Each entry is held as Object, so Erase is bound at run time, and
								' every entry object is erased before its dictionary.
								Dim objSysDcn As Object = tatTrnCur.GetObject(EnumEntry.Current.Value, OpenMode.ForWrite)
								objSysDcn.Erase()
							End While
						End Using
						' The dictionary itself is erased only after all of its entries are gone.
						dboSysDcn.Erase()
					End If
				Next
				' The detaches and erasures are saved together by this single commit.
				tatTrnCur.Commit()
			End Using
			' The regen runs after the commit so that the display is redrawn from the changed
			' drawing.
			ActEdt.Regen()
		End If
	End Sub

End Module
