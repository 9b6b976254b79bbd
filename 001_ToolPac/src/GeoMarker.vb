' Creates and reads position markers, which are references to a block named POSITIONMARKER placed
' in model space of ActDbs. Add builds that block definition the first time it is missing, from
' five definition strings handed to AddStrings. It then inserts a reference at the given point,
' passing the database text size and the TEXT and NOTES attribute values. GetData reads the
' position and those two attributes back into a MarkerData.
Option Explicit On
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Public Module GeoMarker
	Public Const PosMrkSup As Boolean = False
	Public Structure MarkerData
		Public InsPnt As Point3d
		Public TxtStr As String
		Public NotStr As String
	End Structure
	Public Function Add(ByVal LocDat As MarkerData) As ObjectId
		Dim CurVal As ObjectId = ObjectId.Null
		Dim CurTrn As Transaction
		Dim ModSpc As BlockTableRecord
		Dim MrkRec As BlockTableRecord
		Dim MrkRef As BlockReference
		Dim BlkOid As ObjectId
		Dim BlkTxt As BlockTableRecord
		Dim TxtCol As List(Of String)
		Dim OidCol As List(Of ObjectId)
		Dim AttVal As Dictionary(Of String, String)
		CurTrn = ActDbs.TransactionManager.TopTransaction
		ModSpc = ModelSpace(ActDbs, OpenMode.ForWrite)
		' The definition is built only when the name is absent, so later calls reuse it and
		' BlockRecByName below finds either the existing or the new record.
		If BlockList(ActDbs, False, False).Contains("POSITIONMARKER") = False Then
			BlkOid = BlockAdd(ActDbs, "POSITIONMARKER")
			If BlkOid.IsValid = True Then
				BlkTxt = BlkOid.GetObject(OpenMode.ForWrite)
				TxtCol = New List(Of String)
				TxtCol.Add("LC,0,0.0,0.0,0.5")
				TxtCol.Add("LL,0,0.0,-0.5,0.0,0.5")
				TxtCol.Add("LL,0,-0.5,0.0,0.5,0.0")
				TxtCol.Add("TA,0,1.0,-0.5,TEXT,1.0,BL,1,1")
				TxtCol.Add("TA,0,1.0,-1.0,NOTES,1.0,TL,0,1")
				OidCol = AddStrings(BlkTxt, TxtCol)
			End If
		End If
		MrkRec = BlockRecByName(ActDbs, "POSITIONMARKER", OpenMode.ForWrite)
		AttVal = New Dictionary(Of String, String)
		AttVal.Add("TEXT", LocDat.TxtStr)
		AttVal.Add("NOTES", LocDat.NotStr)
		MrkRef = AddInsert(ModSpc, MrkRec, LocDat.InsPnt, ActDbs.Textsize, 0, AttVal)
		CurVal = MrkRef.ObjectId
		Return CurVal
	End Function
	Public Function GetData(ByVal ChkOid As ObjectId) As MarkerData
		Dim MrkVal As New MarkerData
		Dim MrkRef As BlockReference
		Dim AttDic As Dictionary(Of String, String)
		MrkVal.TxtStr = "???"
		MrkVal.NotStr = ""
		MrkRef = ChkOid.GetObject(OpenMode.ForRead)
		MrkVal.InsPnt = MrkRef.Position
		AttDic = MrkRef.GetAttributes
		' Both tags must exist on the reference, because the Dictionary indexer throws on a
		' missing key.
		MrkVal.TxtStr = AttDic("TEXT")
		MrkVal.NotStr = AttDic("NOTES")
		Return MrkVal
	End Function
End Module
