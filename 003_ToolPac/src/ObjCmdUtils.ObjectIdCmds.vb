Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Module ObjCmdUtils

	'''<summary>Provide a set of ObjectID commands. </summary>
	Public Sub ObjectIdCmds()
		SetCommandHelp(ActEdt, "")
		Const strCmdFnc As String = "ObjOidCmd"
		Dim prkOid As PromptKeywordOptions : prkOid = New PromptKeywordOptions(vbNewLine & "DS> ObjectID:")
		prkOid.Keywords.Add("Convert") : prkOid.Keywords.Add("Highlight") : prkOid.Keywords.Add("Obtain") : prkOid.Keywords.Add("Swap") : prkOid.Keywords.Add("Zoom")
		' The default keyword is read from the registry, with "Zoom" used when no value is stored
		' there.
		prkOid.Keywords.Default = RegGetValue("ToolPac", strCmdFnc, "PriOpt", "Zoom")
		Dim prrOid As PromptResult = ActEdt.GetKeywords(prkOid)
		' Both OK and Keyword are accepted as a valid pick, and any other status ends the command
		' without a message.
		If prrOid.Status = PromptStatus.OK Or prrOid.Status = PromptStatus.Keyword Then
			' The chosen keyword is stored before it runs, so it becomes the default on the next
			' run even if a later prompt is cancelled.
			RegPutValue("ToolPac", strCmdFnc, "PriOpt", prrOid.StringResult)
			Select Case prrOid.StringResult
			Case "Convert"
				Dim pssHndRef As New PromptStringOptions(vbNewLine & "DS> Enter Handle:")
				Dim pssHndVal As PromptResult = ActEdt.GetString(pssHndRef)
				If pssHndVal.Status = PromptStatus.OK Then
					' The entered text goes to ObjHnd2Oid unchanged, and the id it returns is
					' echoed as text without being opened.
					Dim oidObjRes As ObjectId = ObjHnd2Oid(pssHndVal.StringResult)
					EchoString(ActEdt, "DS> ObjectID: " & AsString(oidObjRes), True)
				End If
			Case "Highlight"
				Dim pssOidNum As New PromptStringOptions(vbNewLine & "DS> Enter ObjectID:")
				Dim prsOidNum As PromptResult = ActEdt.GetString(pssOidNum)
				If prsOidNum.Status = PromptStatus.OK Then
					' The typed text is converted to an integer and then to an ObjectId through
					' ObjVal2Oid.
					Dim intPmtRes As Integer = ToInteger(prsOidNum.StringResult)
					Using tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
						' ObjectId.GetObject opens the object through the top transaction, so
						' tatTrnCur must already be open at this point.
						Dim enpEntObj As Entity = ObjVal2Oid(intPmtRes).GetObject(OpenMode.ForWrite)
						enpEntObj.Highlight()
						tatTrnCur.Commit()
					End Using
				End If
			Case "Obtain"
				Dim penEntOid As PromptEntityOptions : penEntOid = New PromptEntityOptions(vbNewLine & "DS> Select Object:")
				Dim perEntOid As PromptEntityResult = ActEdt.GetEntity(penEntOid)
				If perEntOid.Status = PromptStatus.OK Then
					EchoString(ActEdt, "DS> ObjectID: " & AsString(perEntOid.ObjectId), True)
				End If
			Case "Swap"
				Dim penEnty1, penEnty2 As PromptEntityOptions
				penEnty1 = New PromptEntityOptions(vbNewLine & "DS> First Object:")
				Dim perEnty1 As PromptEntityResult = ActEdt.GetEntity(penEnty1)
				If perEnty1.Status = PromptStatus.OK Then
					penEnty2 = New PromptEntityOptions(vbNewLine & "DS> Second Object:")
					Dim perEnty2 As PromptEntityResult = ActEdt.GetEntity(penEnty2)
					If perEnty2.Status = PromptStatus.OK Then
						' The ids are echoed before the swap, so the message shows each object's
						' id as it was when picked.
						EchoString(ActEdt, "DS> ObjectIDs: " & AsString(perEnty1.ObjectId) & " <> " & AsString(perEnty2.ObjectId), True)
						Using tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
							Dim enpEntObj1 As Entity = perEnty1.ObjectId.GetObject(OpenMode.ForWrite)
							Dim enpEntObj2 As Entity = perEnty2.ObjectId.GetObject(OpenMode.ForWrite)
							' The two True arguments make the swap include extended data and
							' extension dictionaries as well as the ids.
							enpEntObj1.SwapIdWith(enpEntObj2.ObjectId, True, True)
							tatTrnCur.Commit()
						End Using
					End If
				End If
			Case "Zoom"
				Dim pssOidVal As New PromptStringOptions(vbNewLine & "DS> Enter ObjectID:")
				Dim prsOidVal As PromptResult = ActEdt.GetString(pssOidVal)
				If prsOidVal.Status = PromptStatus.OK Then
					Dim intPmtVal As Integer = ToInteger(prsOidVal.StringResult)
					Using tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
						Dim oidObjVal As ObjectId = ObjVal2Oid(intPmtVal)
						Dim enpEntVal As Entity = oidObjVal.GetObject(OpenMode.ForRead)
						Dim extCenPnt As Extents3d : extCenPnt = enpEntVal.GeometricExtents
						' The two corners of the entity's extents go to ZoomWindow together with
						' the factor 0.05.
						ZoomWindow(ActEdt, extCenPnt.MinPoint, extCenPnt.MaxPoint, 0.05)
						' Nothing was opened for write here; the commit only closes the
						' transaction.
						tatTrnCur.Commit()
					End Using
				End If
			End Select
		End If
	End Sub

End Module
