' Reads the active drawing's current space inside a transaction and reports the handle value of
' the last entity its enumeration yields.
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices
Public Module ActDwg

    Public Function LastHandleX() As Long
        ' Long.MinValue is returned when the space holds no entities.
        Dim Idx As Long = Long.MinValue
        Dim Dbf As Teigha.DatabaseServices.Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using Tns As Transaction = Dbf.TransactionManager.StartTransaction()
            Dim BlkTbl As BlockTableRecord
            BlkTbl = Tns.GetObject(Dbf.CurrentSpaceId, Teigha.DatabaseServices.OpenMode.ForWrite)
            For Each EntObjID As Teigha.DatabaseServices.ObjectId In BlkTbl
                Idx = EntObjID.Handle.Value
            Next
        End Using
        Return Idx
    End Function

End Module
