Imports System
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module GenOther
    ''' <summary>
    ''' Returns True only when the entity's layer passes the LayerLockedX check and the rotation is
    ''' committed. On a locked layer it returns False and the transaction is disposed without a
    ''' commit.
    ''' </summary>
    Public Function ObjRotateX(ObjHnd As Long, CenPnt As PointXYZ, RotAng As Double) As Boolean
        ObjRotateX = False
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Try
                ' The False argument tells GetObjectId not to create an id when the handle is
                ' unknown, so a bad handle throws and lands in the Catch below.
                Dim TarEnt As Entity = CType(TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForWrite), Entity)
                If LayerLockedX(TarEnt.Layer) = False Then
                    Dim RotAgn As Double = Deg2Rad(RotAng)
                    Dim Vec3d_0 As New Vector3d(0, 0, 1)
                    ' Matrix3d.Rotation takes its angle in radians and turns about the +Z axis
                    ' through CenPnt. A positive angle is counterclockwise seen from above, and
                    ' points on that axis stay fixed.
                    Dim TraMat As Matrix3d = Matrix3d.Rotation(RotAgn, Vec3d_0, XYZ2P3D(CenPnt))
                    TarEnt.TransformBy(TraMat)
                    TrnAct.Commit()
                    ObjRotateX = True
                End If
            Catch ex As Exception
                ' Any failure, such as an unknown handle or an object that is not an Entity, is
                ' echoed and the result stays False.
                EchoString(ActEdt, "Exception: " & ex.ToString, True)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Turns each handle into an ObjectId in list order and makes them the editor's implied
    ''' (pickfirst) selection. The transaction is only a scope and is never committed.
    ''' </summary>
    Public Sub ObjSelectX(HndCol As List(Of Long))
        Dim TarDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = TarDb.TransactionManager.StartTransaction()
            Dim ObjCnt As Integer = 0
            ' The array is sized from the list count, so ObjCnt runs from 0 to Count-1. An empty
            ' list gives a zero-length array.
            Dim ObjOids(0 To HndCol.Count - 1) As ObjectId
            For Each ObjHnd As Long In HndCol
                ObjOids(ObjCnt) = TarDb.GetObjectId(False, New Handle(ObjHnd), 0)
                ObjCnt += 1
            Next
            Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed.SetImpliedSelection(ObjOids)
        End Using
    End Sub
    ''' <summary>
    ''' Returns the runtime class name, for example "Line" or "Circle". The final True opens
    ''' entities even on locked layers. There is no Try here, so a bad handle or a non-entity throws
    ''' to the caller.
    ''' </summary>
    Public Function ObjTypeX(ObjHnd As Long) As String
        ObjTypeX = ""
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using ActTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim AdnObj As Autodesk.AutoCAD.DatabaseServices.Entity = CType(ActTrn.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead, False, True), Entity)
            ObjTypeX = AdnObj.GetType.Name
        End Using
    End Function
    Public Function ObjXdataAddX(ObjHnd As Long, AppNam As String, AddTyp As Array, AddDat As Array) As Boolean
        ObjXdataAddX = False
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            ' Delegates to the overload below and then commits whatever that overload managed to
            ' change.
            ObjXdataAddX = ObjXdataAddX(DatBas, TrnAct, DatBas.GetObjectId(False, New Handle(ObjHnd), 0), AddTyp, AddDat)
            TrnAct.Commit()
        End Using
    End Function
    ''' <summary>
    ''' Uses the caller's transaction, so the caller must commit it. The application name is read
    ''' from AddDat(0) and registered if needed, because xdata may only use registered names. Then
    ''' AddTyp(I) is paired with AddDat(I). For example, AddTyp {1001, 1000} and AddDat {"MYAPP",
    ''' "text"} give the name group followed by one string. AddDat needs at least as many entries as
    ''' AddTyp.
    ''' </summary>
    Public Function ObjXdataAddX(DatBas As Database, TrnAct As Transaction, ObjOid As ObjectId, AddTyp As Array, AddDat As Array) As Boolean
        ObjXdataAddX = False
        Try
            Dim DatObj As DBObject = TrnAct.GetObject(ObjOid, OpenMode.ForWrite)
            Dim RgTabx As RegAppTable =
                CType(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            If RgTabx.Has(AddDat(0)) = False Then
                Dim RgTabr As New RegAppTableRecord
                RgTabr.Name = AddDat(0)
                RgTabx.Add(RgTabr)
                ' Binds the new registration record to the transaction, so it is kept or dropped
                ' together with the xdata write.
                TrnAct.AddNewlyCreatedDBObject(RgTabr, True)
            End If
            Dim RBuffr As New ResultBuffer
            For I As Integer = 0 To UBound(AddTyp)
                RBuffr.Add(New TypedValue(AddTyp(I), AddDat(I)))
            Next
            ' Assigning XData replaces the xdata of the application named in the buffer; other
            ' applications' xdata is left in place.
            DatObj.XData = RBuffr
            ObjXdataAddX = True
        Catch ex As Exception
            ObjXdataAddX = False
        End Try
    End Function
    Public Sub ObjXdataBackupX(ObjHnd As Long)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim TarEnt As Entity = CType(TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead), Entity)
            ' Stores the entity's complete xdata, covering every application, in the shared
            ' BakDat, and overwrites any earlier backup.
            BakDat = TarEnt.XData
        End Using
    End Sub
    ''' <summary>
    ''' Reads only AppNam's block; the trailing True, False lets erased entities be opened too. On
    ''' success, RetTyp starts with 1001 and RetDat with AppNam, followed by that application's
    ''' groups in stored order. When nothing is found, the result is False and both arrays are left
    ''' untouched.
    ''' </summary>
    Public Function ObjXdataGetX(ObjHnd As Long, AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim TarEnt As Entity = CType(TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead, True, False), Entity)
            Dim RetCol As New Microsoft.VisualBasic.Collection
            Dim EtyCol As New Microsoft.VisualBasic.Collection
            Try
                If TarEnt.XData Is Nothing = False Then
                    ' GetXDataForApplication gives Nothing when AppNam has no xdata. AsArray then
                    ' throws, and the Catch turns that into False.
                    Dim XDatArr As Array = TarEnt.GetXDataForApplication(AppNam).AsArray()
                    If XDatArr.Length > 0 Then
                        Dim Cntr As Integer = 0
                        Dim TypArr(0 To XDatArr.Length - 1) As Short
                        Dim DatArr(0 To XDatArr.Length - 1) As Object
                        For Each tv As TypedValue In XDatArr
                            TypArr(Cntr) = tv.TypeCode
                            DatArr(Cntr) = tv.Value()
                            Cntr += 1
                        Next
                        RetTyp = TypArr
                        RetDat = DatArr
                        ObjXdataGetX = True
                    End If
                End If
            Catch ex As Exception
                ObjXdataGetX = False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Every application's block in the combined xdata begins with group 1001 holding its name.
    ''' Collecting those groups therefore lists the applications in stored order, or gives an empty
    ''' list when there is no xdata.
    ''' </summary>
    Public Function ObjXdataNamesX(ObjHnd As Long) As List(Of String)
        ObjXdataNamesX = New List(Of String)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim TarEnt As Entity = CType(TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForRead), Entity)
            If TarEnt.XData Is Nothing = False Then
                For Each TypVal As TypedValue In TarEnt.XData
                    If TypVal.TypeCode = 1001 Then
                        ObjXdataNamesX.Add(TypVal.Value.ToString)
                    End If
                Next
            End If
        End Using
    End Function
    Public Sub ObjXdataRemoveX(ObjHnd As Long, AppNam As String)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Dim TarEnt As Entity = CType(TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForWrite), Entity)
            ' A buffer that holds only the application's 1001 name group clears that application's
            ' xdata and leaves other applications' xdata alone.
            TarEnt.XData = New ResultBuffer(New TypedValue() {New TypedValue(1001, AppNam)})
            TrnAct.Commit()
        End Using
    End Sub
    Public Sub ObjXdataRestoreX(ObjHnd As Long)
        ' Without an earlier backup nothing happens. BakDat is not cleared here, so the same
        ' backup can be written again or written onto another handle.
        If BakDat Is Nothing = False Then
            Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Dim TarEnt As Entity = CType(TrnAct.GetObject(DatBas.GetObjectId(False, New Handle(ObjHnd), 0), OpenMode.ForWrite), Entity)
                TarEnt.XData = BakDat
                TrnAct.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Returns False when the dictionary or the record is absent or the record is empty.
    ''' </summary>
    Public Function XRecordGetX(DicNam As String, RecNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean
        ' Walks from the named objects dictionary to the DicNam dictionary and then to the RecNam
        ' Xrecord. The arrays returned have the same parallel layout as ObjXdataGetX.
        Dim TarDat As Array
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        XRecordGetX = False
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Using NodDic As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForRead)
                If NodDic.Contains(DicNam) = True Then
                    Using ActDic As DBDictionary = TrnAct.GetObject(NodDic.GetAt(DicNam), OpenMode.ForRead)
                        ' Leaving here ends every open Using block and returns the default False,
                        ' with RetTyp and RetDat unchanged.
                        If Not ActDic.Contains(RecNam) Then Exit Function
                        Using EdtRec As Xrecord = TrnAct.GetObject(ActDic.GetAt(RecNam), OpenMode.ForRead, False)
                            TarDat = EdtRec.Data.AsArray()
                            If TarDat.Length > 0 Then
                                Dim Tcnt As Integer = 0
                                Dim TypArr(0 To TarDat.Length - 1) As Short
                                Dim DatArr(0 To TarDat.Length - 1) As Object
                                For Each EtyDat As TypedValue In TarDat
                                    TypArr(Tcnt) = EtyDat.TypeCode
                                    DatArr(Tcnt) = EtyDat.Value()
                                    Tcnt += 1
                                Next
                                RetTyp = TypArr
                                RetDat = DatArr
                                XRecordGetX = True
                            End If
                        End Using
                    End Using
                End If
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Gives the key of each entry in DicNam, whatever object type it holds. A missing dictionary
    ''' gives an empty list.
    ''' </summary>
    Public Function XRecordKeysX(DicNam As String) As List(Of String)
        XRecordKeysX = New List(Of String)
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Using NodDic As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForRead)
                If NodDic.Contains(DicNam) = True Then
                    Using ActDic As DBDictionary = TrnAct.GetObject(NodDic.GetAt(DicNam), OpenMode.ForRead)
                        For Each ActDst As DictionaryEntry In ActDic
                            XRecordKeysX.Add(ActDst.Key)
                        Next
                    End Using
                End If
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Erases the whole DicNam dictionary together with all its records. The commit runs even when
    ''' the name is absent, and in that case nothing changes and False is returned.
    ''' </summary>
    Public Function XRecordPurgeX(DicNam As String) As Boolean
        XRecordPurgeX = False
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
            Using NodDic As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForWrite)
                If NodDic.Contains(DicNam) = True Then
                    Using ActDic As DBDictionary = TrnAct.GetObject(NodDic.GetAt(DicNam), OpenMode.ForWrite)
                        ActDic.Erase()
                        XRecordPurgeX = True
                    End Using
                End If
            End Using
            TrnAct.Commit()
        End Using
    End Function
    ''' <summary>
    ''' Creates the dictionary and the record when they are missing and overwrites them otherwise.
    ''' Both names must pass IsValid; if not, it returns False without touching the database.
    ''' </summary>
    Public Function XRecordSetX(DicNam As String, RecNam As String, AddTyp As Array, AddDat As Array) As Boolean
        XRecordSetX = False
        If IsValid(DicNam) = True AndAlso IsValid(RecNam) = True Then
            Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction
                Dim NodDic As DBDictionary = CType(TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForWrite, False), DBDictionary)
                Dim ActDic As DBDictionary = Nothing
                If NodDic.Contains(DicNam) = True Then
                    ActDic = CType(TrnAct.GetObject(NodDic.GetAt(DicNam), OpenMode.ForWrite), DBDictionary)
                Else
                    ActDic = New DBDictionary()
                    ' The new dictionary is placed under DicNam before it is handed to the
                    ' transaction, so the named objects dictionary owns it once the commit runs.
                    NodDic.SetAt(DicNam, ActDic)
                    TrnAct.AddNewlyCreatedDBObject(ActDic, True)
                End If
                ' This new Xrecord is used only when RecNam is absent. Otherwise the existing
                ' record is opened and written, and CurRec is disposed unused.
                Dim CurRec As Xrecord = New Xrecord()
                Using DatBuf As ResultBuffer = New ResultBuffer()
                    For I As Integer = 0 To UBound(AddTyp)
                        ' CInt lets AddTyp hold any numeric type. As in ObjXdataAddX, AddDat must
                        ' have at least UBound(AddTyp)+1 entries.
                        DatBuf.Add(New TypedValue(CInt(AddTyp(I)), AddDat(I)))
                    Next
                    If ActDic.Contains(RecNam) = True Then
                        Dim ExiRec As Xrecord = CType(TrnAct.GetObject(ActDic.GetAt(RecNam), OpenMode.ForWrite), Xrecord)
                        ' The existing record's whole content is replaced and not merged, so
                        ' groups missing from AddTyp are dropped.
                        ExiRec.Data = DatBuf
                    Else
                        CurRec.Data = DatBuf
                        ActDic.SetAt(RecNam, CurRec)
                        TrnAct.AddNewlyCreatedDBObject(CurRec, True)
                    End If
                End Using
                CurRec.Dispose()
                TrnAct.Commit()
                ' True here means the names were valid and the commit ran; the two branches above
                ' do not change this result.
                XRecordSetX = True
            End Using
        End If
    End Function
End Module
