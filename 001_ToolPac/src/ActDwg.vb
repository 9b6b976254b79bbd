' Reports the handle value of the last entity enumerated in the active drawing's current space.
Imports Teigha.DatabaseServices
Public Module ActDwg
    '-----------------------------------------------------BricsCAD Change
    Public Function LastHandleX() As Long
        '----------------------------------------------------------------------------------------
        ' Return the Last Handle of the current Database in the Current Space
        '----------------------------------------------------------------------------------------
        LastHandleX = Long.MinValue

        Dim db As Database
        db = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction ends without Commit, and nothing in it is modified.
        Using tr As Teigha.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            Dim curSp As BlockTableRecord
            curSp = tr.GetObject(db.CurrentSpaceId, Teigha.DatabaseServices.OpenMode.ForWrite)
            For Each oid As ObjectId In curSp
                ' Each id overwrites the result, so the last one in the iteration order wins. An
                ' empty space returns Long.MinValue.
                LastHandleX = oid.Handle.Value
            Next
        End Using
    End Function
End Module
