Imports System.Collections.ObjectModel

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Imports Line = Autodesk.AutoCAD.DatabaseServices.Line
Imports Polyline = Autodesk.AutoCAD.DatabaseServices.Polyline
Imports Spline = Autodesk.AutoCAD.DatabaseServices.Spline
Imports Dimension = Autodesk.AutoCAD.DatabaseServices.Dimension
Imports BlockReference = Autodesk.AutoCAD.DatabaseServices.BlockReference
Imports DBText = Autodesk.AutoCAD.DatabaseServices.DBText
Imports Attribute = Autodesk.AutoCAD.DatabaseServices.AttributeReference
Imports Table = Autodesk.AutoCAD.DatabaseServices.Table

Partial Public Module GenOther

#Region "ObjRotateX"
    ''' <summary>
    ''' ObjRotateX:
    ''' Rotates an object (with an handle ObjHnd) respect the Z common axis going
    ''' through a center point "CenPnt" of a certain angle "RotAng" (in degrees).
    ''' </summary>
    ''' <param name="ObjHnd">Long : entity's handle</param>
    ''' <param name="CenPnt">PointXYZ : rotation center point</param>
    ''' <param name="RotAng">Double : rotation angle (in degrees)</param>
    ''' <returns>True on success, else false</returns>
    ''' <remarks></remarks>
    Public Function ObjRotateX(ByVal ObjHnd As Long, CenPnt As GenTypeDef.PointXYZ, RotAng As Double) As Boolean

        Dim AuxBool As Boolean = False

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()
            Try
                ' With createIfNotFound False, an unknown handle throws here and ends in the Catch
                ' below.
                Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
                Dim TmpEnt As Entity = TrnAct.GetObject(ObjOid, OpenMode.ForWrite)

                ' On a locked layer the transaction is disposed without Commit, so nothing changes
                ' and False is returned.
                If (Not LayerLockedX(TmpEnt.Layer)) Then
                    ' Degrees to radians, e.g. 90 becomes about 1.5708. About +Z, a positive angle
                    ' turns counter-clockwise seen from above.
                    Dim ang As Double = SupGenMath.Deg2Rad(RotAng)
                    Dim vct As New Vector3d(0, 0, 1)
                    Dim cen As Point3d = GenTypeDef.XYZ2P3D(CenPnt)
                    TmpEnt.TransformBy(Matrix3d.Rotation(ang, vct, cen))
                    ' Commit comes before AuxBool is set, so True is reported only once the
                    ' rotation is stored.
                    TrnAct.Commit()
                    AuxBool = True
                End If

            Catch ex As Exception
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "Exception: " & ex.ToString, True)
            End Try
        End Using

        Return AuxBool

    End Function
#End Region

#Region "ObjSelectX"
    ''' <summary>
    ''' ObjSelectX:
    ''' Select objects through an handle list (HndCol as List(Of Long)).
    ''' </summary>
    ''' <param name="HndCol">Handle list (Of Long)</param>
    ''' <remarks></remarks>
    Public Sub ObjSelectX(HndCol As List(Of Long))

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Dim idx As Integer = 0
            ' Array sized to exactly the list count, one ObjectId per handle in list order.
            Dim index(HndCol.Count - 1) As ObjectId
            For Each LgnHnd As Long In HndCol
                index(idx) = DatBas.GetObjectId(False, New Handle(LgnHnd), 0)
                idx += 1
            Next

            ' The new implied selection replaces the current pickfirst set. Nothing is written, so
            ' the transaction is not committed.
            Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(index)

        End Using

    End Sub
#End Region

#Region "ObjTypeX"
    ''' <summary>
    ''' ObjTypeX:
    ''' Gets an object name of an entity (identified by its handle ObjHnd).
    ''' </summary>
    ''' <param name="ObjHnd">Long : entity's handle</param>
    ''' <returns>entity name</returns>
    ''' <remarks></remarks>
    Public Function ObjTypeX(ByVal ObjHnd As Long) As String

        Dim RetTyp As String

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            ' forceOpenOnLockedLayer is True so entities on locked layers can be read; erased
            ' entities are not opened.
            Dim TmpEnt As Entity = TrnAct.GetObject(ObjOid, OpenMode.ForRead, False, True)

            ' This is the .NET class name, e.g. "Line" or "BlockReference", not the DXF name.
            RetTyp = TmpEnt.GetType.Name

        End Using

        Return RetTyp

    End Function
#End Region

#Region "ObjXdataAddX"
    ''' <summary>
    ''' ObjXdataAddX:
    ''' Add X_data in an entity (identified thanks to the handle "ObjHnd")
    ''' </summary>
    ''' <param name="ObjHnd">Long : entity's handle</param>
    ''' <param name="AppNam">String : application name</param>
    ''' <param name="AddTyp">Array : X_data type for each value (ex. 1 for String, 10 for X point...)</param>
    ''' <param name="AddDat">Array : X_data value for each index</param>
    ''' <returns>True on success, else false</returns>
    ''' <remarks></remarks>
    ''' Note 1: if used with the important "for each" loop (see test20 in TEST
    ''' project), don't forget to put db.xdata = nothing at the end of the loop to
    ''' reset the cycle.
    ''' Note 2: this command replaces previuos X_data commands "ObjXdataPut" (that
    ''' add only a X_data string ) and "ObjXdataPutA" (used to add up to 7 X_data
    ''' couples type - value.
    Public Function ObjXdataAddX(ObjHnd As Long, AppNam As String, AddTyp As Array, AddDat As Array) As Boolean

        Dim AuxBool As Boolean

        Dim AcCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = AcCurDb.TransactionManager.StartTransaction()

            Dim objOid As ObjectId = AcCurDb.GetObjectId(False, New Handle(ObjHnd), 0)

            ' AppNam is not passed on; the application name is taken from AddDat(0).
            AuxBool = ObjXdataAddX(AcCurDb, TrnAct, objOid, AddTyp, AddDat)

            ' Commit runs whatever the inner call returned, so an application name registered
            ' before a failure is still stored.
            TrnAct.Commit()

        End Using

        Return AuxBool

    End Function
    ''' <summary>
    ''' Overload for callers that already hold a transaction. It never commits; the caller must.
    ''' </summary>
    Public Function ObjXdataAddX(DatBas As Database, TrnAct As Transaction, ObjOid As ObjectId, AddTyp As Array, AddDat As Array) As Boolean

        Dim AuxBool As Boolean = False
        Try
            Dim AcDbObj As DBObject = TrnAct.GetObject(ObjOid, OpenMode.ForWrite)

            ' The application name must be in the RegApp table before XData that refers to it is
            ' assigned, so registration comes first. AddDat(0) must therefore be the application
            ' name, with AddTyp(0) the matching 1001 code.
            Dim AcRegAppTbl As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)

            If (AcRegAppTbl.Has(AddDat(0)) = False) Then

                Dim AcRegAppEntry As New RegAppTableRecord()

                AcRegAppEntry.Name = AddDat(0)

                AcRegAppTbl.Add(AcRegAppEntry)

                TrnAct.AddNewlyCreatedDBObject(AcRegAppEntry, True)

            End If

            Dim rbXdata As New ResultBuffer

            ' AddTyp and AddDat are paired by index, so AddDat needs at least as many elements as
            ' AddTyp. An empty AddTyp still fails earlier on AddDat(0).
            For i As Integer = 0 To UBound(AddTyp)
                rbXdata.Add(New TypedValue(AddTyp(i), AddDat(i)))
            Next

            ' Assigning XData replaces only the sections of the applications named in the buffer;
            ' other applications' data on the object stays.
            AcDbObj.XData = rbXdata
            AuxBool = True
        Catch ex As Exception
            ' Any failure, such as an unknown handle, mismatched arrays or a bad type code, ends
            ' here as False with no echo.
            AuxBool = False
        End Try

        Return AuxBool

    End Function
#End Region

#Region "ObjXdataBackupX"
    ''' <summary>
    ''' ObjXdataBackupX:
    ''' X_data backup from entity
    ''' </summary>
    ''' <param name="ObjHnd">Long : entity's handle</param>
    ''' <remarks></remarks>
    Public Sub ObjXdataBackupX(ObjHnd As Long)

        Dim AcCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = AcCurDb.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = AcCurDb.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim TmpEnt As Entity = TrnAct.GetObject(ObjOid, OpenMode.ForRead)

            BakDat = TmpEnt.XData

        End Using

    End Sub
#End Region

#Region "ObjXdataGetX"
    ''' <summary>
    ''' ObjXdataGetX:
    ''' Get X_data of an entity (identified thanks to the handle "ObjHnd")
    ''' </summary>
    ''' <param name="ObjHnd">Long : entity's handle</param>
    ''' <param name="AppNam">String : application name</param>
    ''' <param name="RetTyp">Array : X_data types associated to the application name")</param>
    ''' <param name="RetDat">Array : X_data values associated to the application name")</param>
    ''' <returns>True on success, else false</returns>
    ''' <remarks></remarks>
    Public Function ObjXdataGetX(ByVal ObjHnd As Long, ByVal AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean
        'http://www.theswamp.org/index.php?topic=12294.0

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            ' openErased is True, so an erased entity's XData can still be read.
            Dim TmpEnt As Entity = TrnAct.GetObject(ObjOid, OpenMode.ForRead, True, False)

            Dim xTyp As New Collection()
            Dim xDat As New Collection()

            Try
                If (Not TmpEnt.XData Is Nothing) Then
                    ' GetXDataForApplication returns Nothing when the entity has no data for
                    ' AppNam; AsArray then throws and the Catch returns False.
                    Dim rb As Array = TmpEnt.GetXDataForApplication(AppNam).AsArray

                    ' The first element is the 1001 group carrying the application name itself, so
                    ' one stored string gives two entries, e.g. RetTyp = {1001, 1}.
                    If (rb.Length > 0) Then
                        Dim AuxIdx As Integer = 0
                        Dim tval(rb.Length - 1) As Short
                        Dim dval(rb.Length - 1) As Object

                        For Each tv As TypedValue In rb
                            tval(AuxIdx) = tv.TypeCode
                            dval(AuxIdx) = tv.Value
                            AuxIdx += 1
                        Next

                        ' RetTyp and RetDat are only replaced on success; on False they keep the
                        ' caller's values.
                        RetTyp = tval
                        RetDat = dval

                        Return True

                    End If
                End If
            Catch
                Return False
            End Try
        End Using

        Return False

    End Function
#End Region

#Region "ObjXdataNamesX"
    ''' <summary>
    ''' ObjXdataNamesX:
    ''' Get X_data application names of an entity (Identified if the handle)
    ''' </summary>
    ''' <param name="ObjHnd">Long : entity's handle</param>
    ''' <returns>X_data application names (Of String)</returns>
    ''' <remarks></remarks>
    Public Function ObjXdataNamesX(ObjHnd As Long) As List(Of String)

        Dim RetNam As List(Of String) = New List(Of String)

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim TmpEnt As Entity = TrnAct.GetObject(ObjOid, OpenMode.ForRead)

            If (Not TmpEnt.XData Is Nothing) Then
                For Each AcXdr As TypedValue In TmpEnt.XData
                    ' Each application's section starts with a 1001 group, so these are exactly
                    ' the application names in stored order. No XData gives an empty list.
                    If (AcXdr.TypeCode = CInt(DxfCode.ExtendedDataRegAppName)) Then
                        RetNam.Add(AcXdr.Value.ToString)
                    End If
                Next
            End If

        End Using

        Return RetNam

    End Function
#End Region

#Region "ObjXdataRemoveX"
    ''' <summary>
    ''' ObjXdataRemoveX:
    ''' Remove X_data from an entity (identified thanks to the handle "ObjHnd", with an
    ''' input application name "AppNam")
    ''' </summary>
    ''' <param name="ObjHnd">Long : entity's handle</param>
    ''' <param name="AppNam">String : application name</param>
    ''' <remarks></remarks>
    Public Sub ObjXdataRemoveX(ObjHnd As Long, AppNam As String)

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Dim ObjOid As ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim TmpEnt As Entity = TrnAct.GetObject(ObjOid, OpenMode.ForWrite)

            ' A buffer holding only the 1001 group removes this application's XData and leaves
            ' other applications' sections in place.
            TmpEnt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))

            TrnAct.Commit()

        End Using

    End Sub
#End Region

#Region "ObjXdataRestoreX"
    ''' <summary>
    ''' ObjXdataRestoreX:
    ''' X_data restore in an entity (identified thanks to the handle "ObjHnd")
    ''' </summary>
    ''' <param name="ObjHnd">Long : entity's handle</param>
    ''' <remarks></remarks>
    Public Sub ObjXdataRestoreX(ObjHnd As Long)

        ' Without a prior backup nothing happens and no transaction is started.
        If (Not BakDat Is Nothing) Then

            Dim AcCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using TrnAct As Transaction = AcCurDb.TransactionManager.StartTransaction()

                Dim objOid As ObjectId = AcCurDb.GetObjectId(False, New Handle(ObjHnd), 0)
                Dim AcDbObj As Entity = TrnAct.GetObject(objOid, OpenMode.ForWrite)
                ' Writes back every application's section held in the backup.
                AcDbObj.XData = BakDat

                TrnAct.Commit()

            End Using

        End If

    End Sub
#End Region

#Region "XREC"
    ''' <summary>
    ''' FGetXrec:
    ''' Get X recod with the selected name (RecNam) inside the dictionary
    ''' container with the input name "DicNam"
    ''' </summary>
    ''' <param name="DicNam">String : dictionary name</param>
    ''' <param name="RecNam">String : X record name</param>
    ''' <param name="RetTyp">Array : returned X_data type</param>
    ''' <param name="RetDat">Array : returned X_data values</param>
    ''' <returns>True on success, else false</returns>
    ''' <remarks></remarks>
    ''' Comment: Should be compared with the old FAcGetXRecord function
    ''' 
    ''' Example:
    '''    Dim XrecTyp() As Integer
    '''    Dim XrecDat() As Object
    '''    Dim AuxBol As Boolean
    '''
    '''    AuxBol = XRecordGetX("Simply", "Double", XrecTyp, XrecDat)
    '''    MsgBox(CStr(XrecTyp(0)))
    '''    MsgBox(CStr(XrecTyp(1)))
    '''    MsgBox(CStr(XrecTyp(2)))
    '''    MsgBox(CStr(XrecDat(0)))
    '''    MsgBox(CStr(XrecDat(1)))
    '''    MsgBox(CStr(XrecDat(2)))
    Public Function XRecordGetX(DicNam As String, RecNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean

        XRecordGetX = False

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Using NamDic As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForRead)

                ' A missing dictionary returns False, and RetTyp and RetDat keep their values.
                If NamDic.Contains(DicNam) Then

                    Using DicAct As DBDictionary = TrnAct.GetObject(NamDic.GetAt(DicNam), OpenMode.ForRead)
                        ' A missing RecNam returns False too.
                        If Not DicAct.Contains(RecNam) Then Exit Function
                        Using Xrec1 As Xrecord = TrnAct.GetObject(DicAct.GetAt(RecNam), OpenMode.ForRead, False)

                            Dim rb As Array = Xrec1.Data.AsArray

                            ' An Xrecord with empty data also returns False.
                            If (rb.Length > 0) Then

                                Dim AuxIdx As Integer = 0
                                Dim tval(rb.Length - 1) As Short
                                Dim dval(rb.Length - 1) As Object

                                For Each tv As TypedValue In rb
                                    tval(AuxIdx) = tv.TypeCode
                                    dval(AuxIdx) = tv.Value
                                    AuxIdx += 1
                                Next

                                RetTyp = tval
                                RetDat = dval
                                XRecordGetX = True
                            End If

                        End Using
                    End Using
                End If

            End Using
        End Using

    End Function
#End Region

#Region "XREC LIST"
    ''' <summary>
    ''' XRecordKeysX:
    ''' Get list with the X record keys
    ''' </summary>
    ''' <param name="DicNam">String : dictionary name</param>
    ''' <returns>List (Of String) with all X record keys, Nothing else</returns>
    ''' <remarks></remarks>
    Public Function XRecordKeysX(DicNam As String) As List(Of String)

        ' A missing dictionary returns an empty list, not Nothing.
        Dim RetLis As New List(Of String)

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Using DicNamDB As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForRead)

                If DicNamDB.Contains(DicNam) Then

                    Using DicActDB As DBDictionary = TrnAct.GetObject(DicNamDB.GetAt(DicNam), OpenMode.ForRead)
                        ' Every entry name in the dictionary is listed, whatever object type it
                        ' holds.
                        For Each DicEnumVal As System.Collections.DictionaryEntry In DicActDB
                            RetLis.Add(CStr(DicEnumVal.Key))
                        Next
                    End Using

                End If

            End Using

        End Using

        Return RetLis

    End Function
#End Region

#Region "XREC PURGE"
    ''' <summary>
    ''' XRecordPurgeX:
    ''' Purge X records from an input dictionary container name
    ''' </summary>
    ''' <param name="DicNam">String : dictionary name</param>
    ''' <returns>True on success, else false</returns>
    ''' <remarks></remarks>
    ''' Example:
    '''    Dim AuxBol As Boolean
    '''    AuxBol = XRecordPurgeX("Simply")
    Public Function XRecordPurgeX(DicNam As String) As Boolean

        XRecordPurgeX = False

        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

            Using DicNamDB As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForWrite)
                If DicNamDB.Contains(DicNam) Then
                    Using DicActDB As DBDictionary = TrnAct.GetObject(DicNamDB.GetAt(DicNam), OpenMode.ForWrite)
                        ' Erasing the dictionary also erases the entries it owns. True is returned
                        ' only if the dictionary existed.
                        DicActDB.Erase()
                        XRecordPurgeX = True
                    End Using
                End If
            End Using

            ' Committed even when the name was not found, in which case nothing changes.
            TrnAct.Commit()

        End Using

    End Function
#End Region

#Region "XREC SET"
    ''' <summary>
    ''' XRecordSetX:
    ''' Set object X record values thanks to the input dictionary container name
    ''' </summary>
    ''' <param name="DicNam">String : dictionary name</param>
    ''' <param name="RecNam">String : X record name</param>
    ''' <param name="AddTyp">Array : X_data types to be added</param>
    ''' <param name="AddDat">Array : X_data values to be added</param>
    ''' <returns>True on success, else false</returns>
    ''' <remarks></remarks>
    ''' Comment: same command as "its old version"add xrec" (FAcSetXRecord)
    ''' 
    ''' Example:
    '''    Dim XrecTyp() As Integer = {1, 1, 1}
    '''    Dim XrecDat() As Object = {"One", "Two", "Three"}
    '''    Dim AuxBol As Boolean
    '''    AuxBol = XRecordSetX("Simply", "Double", XrecTyp, XrecDat)
    '''    
    Public Function XRecordSetX(DicNam As String, RecNam As String, AddTyp As Array, AddDat As Array) As Boolean

        XRecordSetX = False

        ' Both names must pass IsValid; otherwise the result is False and nothing is written.
        If SupExtStrings.IsValid(DicNam) AndAlso SupExtStrings.IsValid(RecNam) Then

            Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using TrnAct As Transaction = DatBas.TransactionManager.StartTransaction()

                Dim NamDic As DBDictionary = TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForWrite, False)
                Dim DicAct As DBDictionary = Nothing

                If NamDic.Contains(DicNam) = True Then
                    DicAct = TrnAct.GetObject(NamDic.GetAt(DicNam), OpenMode.ForWrite)
                Else
                    ' The container is created on demand, so the first call for a new DicNam also
                    ' creates its dictionary.
                    DicAct = New DBDictionary
                    NamDic.SetAt(DicNam, DicAct)
                    TrnAct.AddNewlyCreatedDBObject(DicAct, True)
                End If

                Dim AcXREC As Xrecord = New Xrecord()

                Using rbuf As ResultBuffer = New ResultBuffer
                    ' Same pairing rule as ObjXdataAddX. Types are DXF group codes, e.g. 1 for a
                    ' string as in the example.
                    For i As Integer = 0 To UBound(AddTyp)
                        rbuf.Add(New TypedValue(AddTyp(i), AddDat(i)))
                    Next
                    ' An existing record keeps its ObjectId and has its data replaced; otherwise
                    ' the new Xrecord is added under RecNam.
                    If DicAct.Contains(RecNam) = True Then
                        Dim ExiRec As Xrecord = TrnAct.GetObject(DicAct.GetAt(RecNam), OpenMode.ForWrite)
                        ExiRec.Data = rbuf
                    Else
                        AcXREC.Data = rbuf
                        DicAct.SetAt(RecNam, AcXREC)
                        TrnAct.AddNewlyCreatedDBObject(AcXREC, True)
                    End If
                End Using

                AcXREC.Dispose()
                TrnAct.Commit()

                XRecordSetX = True

            End Using

        End If

    End Function
#End Region

End Module
