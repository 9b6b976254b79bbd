' Returns the handle value of the last entity in the current space of the active drawing.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices


Public Module ActDwg

    Function LastHandleX() As Long
        ' Stays Long.MinValue when the space contains no entities.
        Dim RetVal As Long = Long.MinValue
        Dim AcApDoc = Application.DocumentManager.MdiActiveDocument
        Dim AcApDat = AcApDoc.Database
        Using AcAppTrs = AcApDat.TransactionManager.StartTransaction
            Dim BlkTblRec As BlockTableRecord = AcAppTrs.GetObject(AcApDat.CurrentSpaceId, OpenMode.ForWrite)
            ' The whole record is enumerated and only the final id is kept. The transaction is
            ' never committed, so it is aborted on dispose.
            For Each Id As ObjectId In BlkTblRec
                RetVal = Id.Handle.Value
            Next
        End Using
        Return RetVal
    End Function

End Module
