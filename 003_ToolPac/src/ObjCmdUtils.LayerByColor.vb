Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Module ObjCmdUtils

	'''<summary>If necessary, create then assign layer named by color indices of selected objects. </summary>
	Public Sub LayerByColor()
		' Each selected object is moved to a layer named from a prefix and its color number, and
		' its color is then set to ByLayer; objects already ByBlock or ByLayer are left alone.
		SetCommandHelp(ActEdt, "")
		Dim ssoSltSet As PromptSelectionResult = ActEdt.GetSelection
		Dim prsPmtRes As PromptResult
		If ssoSltSet.Status = PromptStatus.OK Then
			Dim lstOidObj As New List(Of ObjectId)(ssoSltSet.Value.GetObjectIds)
			Dim prsPmtStr As New PromptStringOptions(vbNewLine & "DS> Prefix (Enter for none):")
			prsPmtRes = ActEdt.GetString(prsPmtStr)
			If prsPmtRes.Status = PromptStatus.OK Then
				' Declared here but not referred to again in this method; the prefix check at the
				' next line goes through ValidName alone.
				Dim lstAnyChr As New List(Of String)(New String() {"\", "<", ">", "/", "?", """", ":", ";", "*", "|", ",", "=", "`"})
				' Any result from ValidName other than True skips all edits and shows the
				' invalid-character message at the end instead.
				If ValidName(ActEdt, prsPmtRes.StringResult) = True Then
					Dim dtmMrk As Date : dtmMrk = Now
					' Maps layer name to layer id. It starts with every existing layer so that
					' those are reused, and names created during this pass are added to it.
					Dim dclLyrCod As New Dictionary(Of String, ObjectId)
					EchoString(ActEdt, "DS> Processing Objects ... ", False)
					DoEvents()
					Using tatTrnCur As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
						Dim oetEtrTbl As SymbolTableEnumerator
						Dim oidObjTar As ObjectId
						Dim ltrTarObj As LayerTableRecord
						Dim ltbLyrTbl As LayerTable = CType(ActDbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
						oetEtrTbl = ltbLyrTbl.GetEnumerator()
						Using oetEtrTbl
							While oetEtrTbl.MoveNext
								oidObjTar = oetEtrTbl.Current
								ltrTarObj = oidObjTar.GetObject(OpenMode.ForRead)
								' Layer table names are unique, so this Add cannot meet a
								' duplicate key while the table is being loaded.
								dclLyrCod.Add(ltrTarObj.Name, ltrTarObj.ObjectId)
							End While
						End Using
						Dim enpEntTrg As Entity
						Dim oidObjVal As ObjectId
						Dim strLayNew As String
						For Each oidObjVal In lstOidObj
							enpEntTrg = tatTrnCur.GetObject(oidObjVal, OpenMode.ForWrite)
							' Index 0 is ByBlock and 256 is ByLayer, so neither carries a color
							' number to name a layer from.
							If enpEntTrg.ColorIndex = 0 OrElse enpEntTrg.ColorIndex = 256 Then Continue For
							' The color number is padded to three digits; for example, prefix "C"
							' and color 5 give "C005", and color 142 gives "C142".
							strLayNew = prsPmtRes.StringResult & enpEntTrg.ColorIndex.ToString("000")
							If dclLyrCod.ContainsKey(strLayNew) = False Then dclLyrCod.Add(strLayNew, LayerAdd(ActDbs, strLayNew, enpEntTrg.ColorIndex))
							enpEntTrg.LayerId = dclLyrCod(strLayNew)
							' This runs after the layer is assigned, so the object takes its color
							' from that layer from now on.
							enpEntTrg.ColorIndex = 256
						Next
						tatTrnCur.Commit()
					End Using
					EchoString(ActEdt, "DS> Processing Objects ... " & Now.Subtract(dtmMrk).TotalSeconds.ToString("0.0000 Seconds"), True)
					DoEvents()
				Else
					EchoString(ActEdt, "DS> Invalid Character in Specified Prefix !!!", True)
				End If
			End If
		End If
	End Sub

End Module
