' Builds and reads position marker block inserts in the active drawing database. Add creates the
' "POSITIONMARKER" block definition on first use, then inserts a reference in model space that
' carries the marker's two texts as attribute values. GetData reads the position and those same
' two attribute values back from a reference. Both need a transaction already open, because Add
' reads TopTransaction and both open objects through GetObject.
Imports Teigha.DatabaseServices

Public Module GeoMarker
    'most of the code necessary to insert and retrieve geo location marker blocks
    'that show spatial information in cad form
    Public Structure MarkerData
        Dim InsPnt As Teigha.Geometry.Point3d
        Dim TxtStr As String 'major text, typically a station or elevation as string
        Dim NotStr As String 'minor text
    End Structure
    Public Const PosMrkSup As Boolean = False
    Public Function Add(LocDat As MarkerData) As ObjectId

        Dim Adid As ObjectId = ObjectId.Null
        Dim Trans = ActDbs.TransactionManager.TopTransaction
        Dim Modspc = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
        Dim GmsBlk As BlockTableRecord
        ' The definition is built only when no block of that name exists yet, so later calls reuse
        ' the same definition.
        If BlockList(ActDbs, False, False).Contains("POSITIONMARKER") = False Then
            Adid = BlockAdd(ActDbs, "POSITIONMARKER")
            If Adid.IsValid = True Then
                Dim BlkRec As BlockTableRecord = Adid.GetObject(OpenMode.ForWrite)
                Dim CmdStk As New List(Of String)
                CmdStk.Add("LC,0,0.0,0.0,0.5")
                CmdStk.Add("LL,0,0.0,-0.5,0.0,0.5")
                CmdStk.Add("LL,0,-0.5,0.0,0.5,0.0")
                CmdStk.Add("TA,0,1.0,-0.5,TEXT,1.0,BL,1,1")
                ' The TEXT and NOTES tags here must match the keys used in Add's dictionary and in
                ' GetData.
                CmdStk.Add("TA,0,1.0,-1.0,NOTES,1.0,TL,0,1")
                SupExtBlockRec.AddStrings(BlkRec, CmdStk)
            End If
        End If
        GmsBlk = BlockRecByName(ActDbs, "POSITIONMARKER", OpenMode.ForWrite)
        Dim ChgDic As New Dictionary(Of String, String)
        ChgDic.Add("TEXT", LocDat.TxtStr)
        ChgDic.Add("NOTES", LocDat.NotStr)
        Add = SupExtBlockRec.AddInsert(Modspc, GmsBlk, LocDat.InsPnt, ActDbs.Textsize, 0.0, ChgDic).ObjectId

    End Function
    Public Function GetData(ChkOid As ObjectId) As MarkerData
        GetData = New MarkerData
        GetData.TxtStr = "???"
        GetData.NotStr = ""
        Dim GmsObj As BlockReference = ChkOid.GetObject(OpenMode.ForRead)
        GetData.InsPnt = GmsObj.Position
        Dim ChgVal As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(GmsObj)
        ' A reference that lacks either tag makes the dictionary lookup throw
        ' KeyNotFoundException.
        GetData.TxtStr = ChgVal("TEXT")
        GetData.NotStr = ChgVal("NOTES")
    End Function

End Module
