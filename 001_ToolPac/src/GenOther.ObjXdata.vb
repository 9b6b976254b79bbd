' Reads and writes extended data on drawing entities and Xrecords kept in named dictionaries of
' the active BricsCAD drawing, and also rotates and selects entities by handle. Each public
' routine opens its own transaction on the active document's database and finds the entity from a
' numeric handle. Xdata and Xrecord contents pass in and out as two parallel arrays: one holds the
' type codes and the other the values at the same index, and handles travel as strings.
' ObjXdataBackupX and ObjXdataRestoreX share the module-level BakDat, so a backup must come before
' the restore it feeds.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports System.Runtime.InteropServices

Imports BrxDat = Teigha.DatabaseServices
Imports BrxGe = Teigha.Geometry

Imports GenTypeDef

Partial Public Module GenOther
    'Global needed to backup and restore data

    Public Function ObjRotateX(ObjHnd As Long, CenPnt As PointXYZ, RotAng As Double) As Boolean
        ' The result stays False unless the transaction commits, so a locked layer or any
        ' exception reports failure.
        ObjRotateX = False
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction
            Try
                Dim ObjOID As BrxDat.ObjectId = ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0) ' Wrk object's ObjId.
                Dim ObjEnt As BrxDat.Entity = Trans.GetObject(ObjOID, BrxDat.OpenMode.ForWrite) ' Opened in write to be changed.
                ' Leaving here skips Commit, so disposing the transaction discards the write-open
                ' and the entity is left unchanged.
                If LayerLockedX(ObjEnt.Layer) Then Exit Function
                Dim RotRad As Double = SupGenMath.Deg2Rad(RotAng) 'Rotation angle to radiants
                Dim VecRot As New BrxGe.Vector3d(0, 0, 1) ' Vector to rotate about
                Dim PntCen As BrxGe.Point3d = XYZ2P3D(CenPnt) ' Center of rotation.
                ' The rotation axis is world Z through the centre point, so RotAng = 90 becomes
                ' about 1.5708 radians and turns the entity a quarter turn counterclockwise in
                ' plan about CenPnt.
                ObjEnt.TransformBy(BrxGe.Matrix3d.Rotation(RotRad, VecRot, PntCen))
                Trans.Commit()
                ObjRotateX = True
            Catch Ex As Exception
                ' Commit is never reached on this path, so no partial transform is kept.
                EchoString(ActEdt, "Exception: " & Ex.ToString, True)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Makes the entities named by the handles the editor's pickfirst selection, in list order.
    ''' </summary>
    Public Sub ObjSelectX(HndCol As List(Of Long))
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction()
            Dim ObjCnt As Integer = 0
            ' The array is sized to the list count, so an empty list gives a zero-length array and
            ' clears the implied selection.
            Dim ObjArr(HndCol.Count - 1) As BrxDat.ObjectId
            Dim ObjHnd As Long
            For Each ObjHnd In HndCol
                ObjArr(ObjCnt) = ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0)
                ObjCnt += 1
            Next
            Dim Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ' The transaction is only used to resolve ids and is never committed, because nothing
            ' in the database changes.
            Ed.SetImpliedSelection(ObjArr)
        End Using
    End Sub
    ''' <summary>
    ''' Returns the .NET runtime class name of the entity, for example "Line" for a line entity.
    ''' </summary>
    Public Function ObjTypeX(ObjHnd As Long) As String
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction()
            ' The flags refuse erased objects but force the open when the entity's layer is
            ' locked, so a locked layer does not stop the lookup.
            Dim ObjEnt As Entity = Trans.GetObject _
                (ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0), OpenMode.ForRead, False, True)
            ObjTypeX = ObjEnt.GetType.Name
        End Using
    End Function

    ''' <summary>
    ''' Handle-based wrapper that resolves the id and runs the transaction-based overload inside a
    ''' transaction of its own, then commits it.
    ''' </summary>
    Public Function ObjXdataAddX(ObjHnd As Long, AppNam As String, AddTyp As Array, AddDat As Array) As Boolean
        'Purpose: Add xdata to an object identified with cn object handle number (decimal)
        'Args: Obj Handle, AppNam, standard arrays with Xdata type and Xdata dats
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database

        Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction()
            Dim ObjOID As ObjectId = ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0) ' Wrk object's ObjId.
            ObjXdataAddX = ObjXdataAddX(ThisDrawing, Trans, ObjOID, AddTyp, AddDat)
            Trans.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Works inside the caller's transaction and does not commit it, so several objects can be
    ''' written before one commit.
    ''' </summary>
    Public Function ObjXdataAddX(DatBas As BrxDat.Database, TrnAct As BrxDat.Transaction, ObjOid As ObjectId, AddTyp As Array, AddDat As Array) As Boolean
        ObjXdataAddX = False
        Try
            Dim ObjDbo As DBObject = TrnAct.GetObject(ObjOid, OpenMode.ForWrite)
            Dim RgiTbl As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
            ' The application name registered here is the first data element, so callers put the
            ' 1001 application name at index 0 and not only in AppNam.
            If RgiTbl.Has(AddDat(0)) = False Then
                Dim RgiTbx As New RegAppTableRecord
                RgiTbx.Name = AddDat(0)
                RgiTbl.Add(RgiTbx)
                TrnAct.AddNewlyCreatedDBObject(RgiTbx, True)
            End If
            Dim AddRes As New ResultBuffer
            Dim Ind As Integer
            Dim DatStr As String
            Dim ObjHnd As Long
            Dim LnkOid As ObjectId
            Dim ObjHnLink As Handle
            ' AddTyp and AddDat are parallel, and AddDat needs at least as many elements as
            ' AddTyp. For example, types {1001, 1000, 1005} with data {"APP", "text", "1A"} give
            ' an app name, a string and a handle link.
            For Ind = 0 To UBound(AddTyp, 1)
                If (AddTyp(Ind) = 1005) Then
                    DatStr = CStr(AddDat(Ind)) 'Handles are store as strings in the arrays
                    ' A 1005 entry arrives as a handle string. It is turned into a number and then
                    ' an ObjectId so that a real database Handle is stored, not the string.
                    ObjHnd = ObjHnd2Dec(DatStr)
                    LnkOid = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
                    ObjHnLink = LnkOid.Handle
                    AddRes.Add(New TypedValue(1005, ObjHnLink))
                Else
                    AddRes.Add(New TypedValue(CInt(AddTyp(Ind)), AddDat(Ind)))
                End If
            Next
            ObjDbo.XData = AddRes
            ObjXdataAddX = True
        Catch ex As Exception
            ' Any failure, such as an unknown handle string or mismatched arrays, reports False
            ' without rethrowing.
            ObjXdataAddX = False
        End Try
    End Function
    ''' <summary>
    ''' Copies the entity's whole xdata into the shared BakDat. Each call overwrites the previous
    ''' backup, and an entity without xdata leaves BakDat as Nothing.
    ''' </summary>
    Public Sub ObjXdataBackupX(ObjHnd As Long)
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction
            Dim ObjEnt As Entity = Trans.GetObject _
                (ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0), OpenMode.ForRead)

            BakDat = ObjEnt.XData
        End Using
    End Sub
    ''' <summary>
    ''' On success RetTyp and RetDat receive new parallel arrays for the AppNam group only. On any
    ''' False result they are left as the caller passed them.
    ''' </summary>
    Public Function ObjXdataGetX(ObjHnd As Long, AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean
        ObjXdataGetX = False
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction()
            Dim ObjEnt As Entity = Trans.GetObject _
                (ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0), OpenMode.ForRead, True, False)
            Dim XtbKod As New Collection
            Dim XtbVal As New Collection
            Try
                ' An entity with no xdata at all returns False.
                If ObjEnt.XData Is Nothing Then ' No Xdata found at all, exit function
                Else
                    ' Only the group for AppNam is read, starting with its own 1001 name entry. If
                    ' the lookup throws, the Catch below turns it into False.
                    Dim xDatTyp As Array = ObjEnt.GetXDataForApplication(AppNam).AsArray
                    Dim XdatLng As Integer = xDatTyp.Length
                    If XdatLng > 0 Then
                        Dim cn As Integer = 0
                        Dim ArrTyp(XdatLng - 1) As Short
                        Dim ArrDat(XdatLng - 1) As Object
                        Dim TypedVal As TypedValue
                        For Each TypedVal In xDatTyp
                            ArrTyp(cn) = TypedVal.TypeCode
                            If TypedVal.TypeCode = 1005 Then
                                Dim HndVal As Handle = TypedVal.Value
                                ' Stored handles are turned back into strings through an ObjectId
                                ' lookup, so the caller gets the same string form that
                                ' ObjXdataAddX accepts.
                                Dim HndHnd As Long = ThisDrawing.GetObjectId(False, HndVal, 0).Handle.Value
                                Dim HndStr As String = ObjHnd2Str(HndHnd) ' Convert handle to string
                                ArrDat(cn) = HndStr
                            Else
                                ArrDat(cn) = TypedVal.Value
                            End If
                            cn += 1
                        Next
                        RetTyp = ArrTyp
                        RetDat = ArrDat
                        ObjXdataGetX = True 'Indicates success
                    End If
                End If
            Catch ex As Exception
                ObjXdataGetX = False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Every 1001 entry starts a new application group, so collecting them lists each application
    ''' that has xdata on the entity, in stored order.
    ''' </summary>
    Public Function ObjXdataNamesX(ObjHnd As Long) As List(Of String)
        ObjXdataNamesX = New List(Of String)
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction
            Dim ObjEnt As Entity = Trans.GetObject _
            (ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0), OpenMode.ForRead)
            If ObjEnt.XData Is Nothing = False Then
                For Each TypedVal As TypedValue In ObjEnt.XData
                    If TypedVal.TypeCode = 1001 Then ObjXdataNamesX.Add(TypedVal.Value.ToString)
                Next
            End If
        End Using
    End Function
    ''' <summary>
    ''' Assigns a buffer holding only the 1001 application name, which removes that application's
    ''' xdata group and leaves other applications' groups in place.
    ''' </summary>
    Public Sub ObjXdataRemoveX(ObjHnd As Long, AppNam As String)
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction()
            Dim ObjEnt As Entity = Trans.GetObject(ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0), OpenMode.ForWrite)
            ObjEnt.XData = New ResultBuffer(New TypedValue(1001, AppNam))
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Writes the last backup to the given entity, which need not be the entity that was backed up,
    ''' so xdata can be copied between entities this way.
    ''' </summary>
    Public Sub ObjXdataRestoreX(ObjHnd As Long)
        If BakDat Is Nothing Then 'Happens when no XData had been backed up
        Else
            Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
            Using Trans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction
                Dim ObjEnt As Entity = Trans.GetObject _
                    (ThisDrawing.GetObjectId(False, New BrxDat.Handle(ObjHnd), 0), OpenMode.ForWrite)

                ObjEnt.XData = BakDat
                Trans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Reads one Xrecord from a dictionary under the named objects dictionary into parallel type
    ''' and value arrays. A missing dictionary or an empty record returns False and leaves the
    ''' arrays untouched.
    ''' </summary>
    Public Function XRecordGetX(DicNam As String, RecNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean
        XRecordGetX = False
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using ThisTrans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction
            Using NamObjDic As BrxDat.DBDictionary = ThisTrans.GetObject(ThisDrawing.NamedObjectsDictionaryId, OpenMode.ForRead)
                If NamObjDic.Contains(DicNam) Then
                    Using ObjDic As BrxDat.DBDictionary = CType(ThisTrans.GetObject(NamObjDic.GetAt(DicNam), OpenMode.ForRead), BrxDat.DBDictionary)
                        ' A missing RecNam returns False too.
                        If Not ObjDic.Contains(RecNam) Then Exit Function
                        Using Rec As BrxDat.Xrecord = CType(ThisTrans.GetObject(ObjDic.GetAt(RecNam), OpenMode.ForRead, False), BrxDat.Xrecord)
                            Dim DatTyp As Array = Rec.Data.AsArray
                            Dim XdatLng As Integer = DatTyp.Length
                            If XdatLng > 0 Then
                                Dim cn As Integer = 0
                                Dim ArrTyp(XdatLng - 1) As Short
                                Dim ArrDat(XdatLng - 1) As Object
                                Dim TypedVal As TypedValue
                                For Each TypedVal In DatTyp
                                    ArrTyp(cn) = TypedVal.TypeCode
                                    ' Unlike the xdata reader, 1005 values are passed through as
                                    ' stored and are not turned into strings.
                                    ArrDat(cn) = TypedVal.Value
                                    cn += 1
                                Next
                                RetTyp = ArrTyp
                                RetDat = ArrDat
                                XRecordGetX = True
                            End If
                        End Using
                    End Using
                End If
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Lists the entry names of the named dictionary in enumeration order, or returns an empty list
    ''' when the dictionary is absent.
    ''' </summary>
    Public Function XRecordKeysX(DicNam As String) As List(Of String)
        XRecordKeysX = New List(Of String)
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using ThisTrans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction
            Using NamObjDic As BrxDat.DBDictionary = ThisTrans.GetObject(ThisDrawing.NamedObjectsDictionaryId, OpenMode.ForRead)
                If NamObjDic.Contains(DicNam) Then
                    Using ObjDic As DBDictionary = CType(ThisTrans.GetObject(NamObjDic.GetAt(DicNam), OpenMode.ForRead), BrxDat.DBDictionary)
                        Dim DicEnu As DbDictionaryEnumerator = ObjDic.GetEnumerator
                        Try
                            While DicEnu.MoveNext
                                Dim thisEntry As System.Collections.DictionaryEntry = DicEnu.Current
                                XRecordKeysX.Add(CStr(thisEntry.Key))
                            End While
                        Finally
                            ' The dictionary enumerator is disposed in Finally so it is released
                            ' even if adding a key throws.
                            If DicEnu IsNot Nothing Then DirectCast(DicEnu, IDisposable).Dispose()
                        End Try
                    End Using
                End If
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Erases a whole named dictionary, and with it every Xrecord under it. It returns True only
    ''' when the dictionary existed.
    ''' </summary>
    Public Function XRecordPurgeX(DicNam As String) As Boolean
        XRecordPurgeX = False
        Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
        Using ThisTrans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction
            Using NamObjDic As BrxDat.DBDictionary = ThisTrans.GetObject(ThisDrawing.NamedObjectsDictionaryId, OpenMode.ForWrite)
                If NamObjDic.Contains(DicNam) Then
                    Using ObjDic As BrxDat.DBDictionary = CType(ThisTrans.GetObject(NamObjDic.GetAt(DicNam), OpenMode.ForWrite), BrxDat.DBDictionary)
                        ObjDic.Erase()
                        XRecordPurgeX = True
                    End Using
                End If
            End Using
            ' Commit also runs when nothing was found, which only ends the transaction without
            ' changes.
            ThisTrans.Commit()
        End Using
    End Function
    ''' <summary>
    ''' Creates or overwrites one Xrecord, creating the dictionary first if needed. Both names must
    ''' pass SupExtStrings.IsValid, or the method returns False without opening a transaction.
    ''' </summary>
    Public Function XRecordSetX(DicNam As String, RecNam As String, AddTyp As Array, AddDat As Array) As Boolean
        XRecordSetX = False
        If (SupExtStrings.IsValid(DicNam) AndAlso SupExtStrings.IsValid(RecNam)) = False Then
        Else
            Dim ThisDrawing As BrxDat.Database = Application.DocumentManager.MdiActiveDocument.Database
            Using ThisTrans As BrxDat.Transaction = ThisDrawing.TransactionManager.StartTransaction
                Dim NamObjDic As BrxDat.DBDictionary = ThisTrans.GetObject(ThisDrawing.NamedObjectsDictionaryId, OpenMode.ForWrite, False)
                Dim ObjDic As BrxDat.DBDictionary = Nothing
                If NamObjDic.Contains(DicNam) Then
                    ObjDic = CType(ThisTrans.GetObject(NamObjDic.GetAt(DicNam), OpenMode.ForWrite), BrxDat.DBDictionary)
                Else
                    ' A new dictionary must be placed in the named objects dictionary and
                    ' registered with the transaction before the Commit, or it would not be kept.
                    ObjDic = New BrxDat.DBDictionary
                    NamObjDic.SetAt(DicNam, ObjDic)
                    ThisTrans.AddNewlyCreatedDBObject(ObjDic, True)
                End If

                ' This new record is used only when RecNam does not exist yet. Otherwise the
                ' stored record is opened and written, and this one is disposed unused.
                Dim ObjRec As New BrxDat.Xrecord
                Using DatBuf As New BrxDat.ResultBuffer
                    Dim ind As Integer
                    ' Builds the buffer from the parallel arrays as given. Unlike ObjXdataAddX,
                    ' 1005 values get no handle conversion here.
                    For ind = 0 To UBound(AddTyp, 1)
                        DatBuf.Add(New TypedValue(CInt(AddTyp(ind)), AddDat(ind)))
                    Next
                    If ObjDic.Contains(RecNam) Then
                        Dim ExiRec As BrxDat.Xrecord = ThisTrans.GetObject(ObjDic.GetAt(RecNam), OpenMode.ForWrite)
                        ' Assigning Data replaces the whole record, so entries from the earlier
                        ' call that are not in the new arrays are lost.
                        ExiRec.Data = DatBuf
                    Else
                        ObjRec.Data = DatBuf
                        ObjDic.SetAt(RecNam, ObjRec)
                        ThisTrans.AddNewlyCreatedDBObject(ObjRec, True)
                    End If
                End Using
                ObjRec.Dispose()
                ThisTrans.Commit()
                ' True is set only after a successful Commit. An exception propagates out instead
                ' of returning False.
                XRecordSetX = True
            End Using
        End If
    End Function

End Module
