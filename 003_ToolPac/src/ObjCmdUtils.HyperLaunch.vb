Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Module ObjCmdUtils

	'''<summary>Launch attached hyperlinks. </summary>
	Public Sub HyperLaunch()
		' Any command help set earlier is cleared by passing an empty string.
		SetCommandHelp(ActEdt, "")
		Dim blnHypLnk As Boolean
		Dim lngHspObj As Long
		Dim pt3SptObj As New PointXYZ
		Dim strHypLnk, strMsg, strOpts, strObjHnd As String
		Dim dbsDwgCur As Database
		Dim tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction
		Dim entObjTar As Autodesk.AutoCAD.DatabaseServices.Entity
		Dim oidObjTar As ObjectId
		Dim hnkHypLnk As Autodesk.AutoCAD.DatabaseServices.HyperLink
		strMsg = "DS> Select Object: " : strOpts = "*" : strObjHnd = ""
		' The "*" option string and an empty handle go to PmtGetObject, and a True result is taken
		' to mean lngHspObj now holds the picked object's handle value.
		blnHypLnk = PmtGetObject(strMsg, lngHspObj, pt3SptObj, strOpts, strObjHnd)
		If blnHypLnk = True Then
			dbsDwgCur = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
			tatTrnCur = dbsDwgCur.TransactionManager.StartTransaction
			Using tatTrnCur
				' The numeric handle is turned back into an ObjectId, and False means a handle
				' missing from the drawing is not created.
				oidObjTar = dbsDwgCur.GetObjectId(False, New Handle(lngHspObj), 0)
				entObjTar = tatTrnCur.GetObject(oidObjTar, OpenMode.ForWrite)
				If entObjTar.Hyperlinks.Count > 0 Then
					For Each hnkHypLnk In entObjTar.Hyperlinks
						strHypLnk = hnkHypLnk.Name
						' Relative link names are resolved against the current drawing's full
						' name, and absolute names are used unchanged.
						If IsRelativeName(hnkHypLnk.Name) = True Then strHypLnk = GetRelativeRev(FullName(ActEdt), strHypLnk)
						ActEdt.WriteMessage(vbLf & "DS> [" & strHypLnk & "]")
						' Process.Start passes the string to the shell, so every hyperlink on the
						' entity is opened in turn by its associated application.
						System.Diagnostics.Process.Start(strHypLnk)
					Next
				End If
			End Using
		End If
	End Sub

End Module
