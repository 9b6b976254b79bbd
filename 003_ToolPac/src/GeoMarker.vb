Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Module GeoMarker

    Public Const PosMrkSup As Boolean = False

    ''' <summary>
    ''' Position marker data
    ''' </summary>
    Public Structure MarkerData
        ''' <summary>
        ''' Insertion point
        ''' </summary>
        Public InsPnt As Point3d
        ''' <summary>
        ''' Text string
        ''' </summary>
        Public TxtStr As String
        ''' <summary>
        ''' Notes string
        ''' </summary>
        Public NotStr As String
    End Structure

    ''' <summary>
    ''' Create a position marker
    ''' </summary>
    ''' <param name="LocDat">Marker data</param>
    ''' <returns>ObjectId of the block reference</returns>
    Public Function Add(LocDat As GeoMarker.MarkerData) As ObjectId
        Add = ObjectId.Null

        Dim actTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

        ' open model space
        Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

        ' get the marker block
        If Not SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False).Contains("POSITIONMARKER") Then
            ' The marker block is only defined when the drawing lacks it, so existing definitions
            ' are reused as they stand.
            Dim btrID As ObjectId = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, "POSITIONMARKER")

            If btrID.IsValid Then
                ' GetObject opens through the database's top transaction, so the caller must
                ' already have a transaction started.
                Dim actBlkTblRec As BlockTableRecord = btrID.GetObject(OpenMode.ForWrite)

                Dim fldStringList As New List(Of String)
                fldStringList.Add("LC,0,0.0,0.0,0.5")
                fldStringList.Add("LL,0,0.0,-0.5,0.0,0.5")
                fldStringList.Add("LL,0,-0.5,0.0,0.5,0.0")
                fldStringList.Add("TA,0,1.0,-0.5,TEXT,1.0,BL,1,1")
                fldStringList.Add("TA,0,1.0,-1.0,NOTES,1.0,TL,0,1")

                Dim outputIDs As List(Of ObjectId) = SupExtBlockRec.AddStrings(actBlkTblRec, fldStringList)
            End If
        End If

        ' add a block reference to modelspace
        Dim ID12 As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, "POSITIONMARKER", OpenMode.ForWrite)
        ' These keys must match the TEXT and NOTES tags of the block definition and the tag
        ' constants in GetData.
        Dim atrDict As New Dictionary(Of String, String)
        atrDict.Add("TEXT", LocDat.TxtStr)
        atrDict.Add("NOTES", LocDat.NotStr)

        ' Scaled by the drawing's current text size, so marker size follows that setting at
        ' insertion time.
        Dim blkRef As BlockReference = SupExtBlockRec.AddInsert(btr, ID12, LocDat.InsPnt, SupExtDatabase.ActDbs.Textsize, 0, atrDict)
        Add = blkRef.ObjectId

    End Function

    ''' <summary>
    ''' Provides access to the position marker atributes
    ''' </summary>
    ''' <param name="ChkOid">Valid position marker</param>
    ''' <returns>Position marker atributes</returns>
    Public Function GetData(ChkOid As ObjectId) As MarkerData
        Const TEXTTAG = "TEXT"
        Const NOTESTAG = "NOTES"
        GetData.TxtStr = "???"
        GetData.NotStr = ""

        ' ChkOid must refer to a BlockReference, or the assignment fails.
        Dim bRef As BlockReference = ChkOid.GetObject(OpenMode.ForRead)
        GetData.InsPnt = bRef.Position
        Dim atrd As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(bRef)

        ' Item throws KeyNotFoundException if either tag is missing from the reference.
        GetData.TxtStr = atrd.Item(TEXTTAG)
        GetData.NotStr = atrd.Item(NOTESTAG)

    End Function

End Module
