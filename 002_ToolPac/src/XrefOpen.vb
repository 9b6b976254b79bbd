' Lists the external-reference drawings placed in the active drawing and lets the user tick the
' ones to open. On load, each xref or overlay definition with at least one insert gets a grid row.
' The row shows its name, insert count and path, and the names are joined into a filter list. The
' pick button selects inserts with that filter and ticks the rows whose names match. Accept hands
' the ticked paths to OpnCol and the checkbox state to OpnIns before closing.
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports acApp = IntelliCAD.ApplicationServices.Core.Application
Public Class XrefOpen
	''' <summary>
	''' Comma-separated names of the listed xrefs, filled on load; if it stays empty, the selection
	''' controls are disabled.
	''' </summary>
	Dim BlkStr As String = ""		
	Dim ObjKey As String = "XrfOpnDwg" 
	Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
		' Cleared first so that only the rows ticked at this moment are passed on.
		OpnCol.Clear()
		For Ent As Int16 = 0 To PrcGrd.RowCount - 1
			If PrcGrd.Item("_Select", Ent).Value = True Then OpnCol.Add(PrcGrd.Item("_Path", Ent).Value)
		Next Ent
		OpnIns = UseNew.Checked
		Close()
	End Sub
	Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
		Close()
	End Sub
	Private Sub DwgSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DwgSel.Click
		If IsValid(BlkStr) Then
			' Filter pairs use DXF group codes: 0 limits the pick to INSERT entities, and 2 limits
			' it to the listed block names.
			Dim Typ(1) As Int16 : Dim Val(1) As String
			Typ(0) = 0 : Val(0) = "INSERT"
			Typ(1) = 2 : Val(1) = BlkStr
			Dim Sel As List(Of Long) = PmtGetSelection("DS> Select Xrefs ...", Typ, Val)
			If Sel.Count > 0 Then
				Dim adb As Database = acApp.DocumentManager.MdiActiveDocument.Database
				Using Trans As Transaction = adb.TransactionManager.StartTransaction()
					For Each dwg As Long In Sel
						Dim oid As ObjectId = adb.GetObjectId(False, New Handle(dwg), 0)
						Dim obj = DirectCast(Trans.GetObject(oid, OpenMode.ForRead), BlockReference)
						Dim ltr = DirectCast(Trans.GetObject(obj.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
						For Ent As Int16 = 0 To PrcGrd.RowCount - 1
							' Names are compared in upper case, so "Xref1" ticks the row "XREF1".
							If PrcGrd.Item("_Name", Ent).Value.ToString.ToUpper = ltr.Name.ToUpper Then
								PrcGrd.Item("_Select", Ent).Value = True
							End If
						Next Ent
					Next
				End Using
			End If
		End If
	End Sub
	Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
		ShowHelp(ActEdt(), ObjKey)
	End Sub
	Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim acCurDb As Database = acApp.DocumentManager.MdiActiveDocument.Database
		Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
			Dim acBlkTbl As BlockTable = DirectCast(acCurDb.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
			For Each acObjIdBTR As ObjectId In acBlkTbl
				Dim acBlkTblRec As BlockTableRecord = DirectCast(acTrans.GetObject(acObjIdBTR, OpenMode.ForRead), BlockTableRecord)
				' Layout records are excluded; both attached and overlay xrefs qualify.
				If acBlkTblRec.IsLayout = False AndAlso (acBlkTblRec.IsFromExternalReference = True Or acBlkTblRec.IsFromOverlayReference = True) Then
					Dim Typ(1) As Int16 : Dim Val(1) As String
					Typ(0) = 0 : Val(0) = "INSERT"
					Typ(1) = 2 : Val(1) = acBlkTblRec.Name
					Dim Sel As List(Of Long) = GetSelectSetX(Typ, Val, "", Nothing)
					' Definitions with no inserts get no row, and the third column holds the
					' insert count.
					If Sel.Count > 0 Then
						Dim oid As ObjectId = acCurDb.GetObjectId(False, New Handle(Sel.Item(0)), 0)
						Dim obj As BlockReference = DirectCast(acTrans.GetObject(oid, OpenMode.ForRead), BlockReference)
						PrcGrd.Rows.Add(New Object() {False, acBlkTblRec.Name, Sel.Count.ToString, acBlkTblRec.PathName})
						' A comma goes in only once the list has content, so "A" then becomes
						' "A,B".
						BlkStr &= IIf(IsValid(BlkStr), ",", "") : BlkStr += acBlkTblRec.Name
					End If
				End If
			Next
		End Using
		If BlkStr.Length = 0 Then
			Accept.Enabled = False : DwgSel.Enabled = False
			SelAll.Enabled = False : SelNon.Enabled = False
		End If
	End Sub
	Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
		For Ent As Int16 = 0 To PrcGrd.RowCount - 1
			PrcGrd.Item("_Select", Ent).Value = True
		Next Ent
	End Sub
	Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
		For Ent As Int16 = 0 To PrcGrd.RowCount - 1
			PrcGrd.Item("_Select", Ent).Value = False
		Next Ent
	End Sub
End Class
