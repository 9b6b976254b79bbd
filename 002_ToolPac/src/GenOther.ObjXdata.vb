' Reads and writes extended entity data and named-dictionary xrecords in the active drawing, and
' rotates, selects or reports the type of objects given by numeric handle. Each public routine
' turns the handle into an ObjectId through the active database and opens the object in its own
' transaction. Only the routines that change the drawing commit that transaction. Extended data
' and xrecord contents pass in and out as two parallel arrays, one of group codes and one of
' values, matched by index. ObjXdataBackupX and ObjXdataRestoreX share the module-level BakDat
' buffer, so a backup must come before the restore it feeds, and each new backup replaces the
' last.
Imports System.Collections.Generic
Imports Teigha.Geometry
Imports Teigha.BoundaryRepresentation
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports IntelliCAD.EditorInput
Imports IntelliCAD.ApplicationServices
Imports GsDk = IntelliCAD.Graphics
Imports IntelliCAD.Runtime
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Module GenOther


    ''' <summary>Rotates an object rel to a center</summary>
    ''' <param name="ObjHnd">Handle of existing object</param>
    ''' <param name="CenPnt">Center pnt</param>
    ''' <param name="RotAng">Angle deg</param>
    ''' <returns>true/false</returns>
    Public Function ObjRotateX(ByVal ObjHnd As Long, ByVal CenPnt As GenTypeDef.PointXYZ, ByVal RotAng As Double) As Boolean

        ' Always works on the drawing that is active when called, not on any database the caller
        ' may hold.
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database
        ' Stays False on every path that does not reach the commit, including the locked-layer
        ' exit and any exception.
        ObjRotateX = False

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

            Try
                ' Passing False means a handle missing from the database is not created, so lookup
                ' of an unknown handle fails and lands in the Catch below.
                Dim ObjOid As Teigha.DatabaseServices.ObjectId = ActDbs.GetObjectId(False, New Handle(ObjHnd), 0)
                Dim Obj As Entity = ActTrn.GetObject(ObjOid, OpenMode.ForWrite)

                ' Leaving here exits the Using block without Commit, so the transaction is
                ' disposed and the entity is left unrotated, and the function returns False.
                If LayerLockedX(Obj.Layer) Then Exit Function

                ' Specify the angle of rotation in radians.
                Dim rotationAngle As Double = SupGenMath.Deg2Rad(RotAng)

                ' Assume the rotation axis is vertical and 
                ' passes through the insertion point.
                Dim rotationAxis As New Vector3d(0, 0, 1)
                ' The axis is world Z through CenPnt, so a positive angle turns the object
                ' counterclockwise seen from above; for example RotAng 90 becomes about 1.5708
                ' radians and a point at (CenX+1, CenY) moves to (CenX, CenY+1).
                Dim rotationCenter As Point3d = GenTypeDef.XYZ2P3D(CenPnt)

                ' Use the TransformBy() method to rotate the object.
                Obj.TransformBy(Matrix3d.Rotation( _
                    rotationAngle, rotationAxis, rotationCenter))

                ' The transform only persists once committed; without this the change is rolled
                ' back when the transaction is disposed.
                ActTrn.Commit()

                ObjRotateX = True

            Catch ex As System.Exception
                ' The full exception text is echoed to the command line rather than thrown, so
                ' callers see only the False result.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "Exception: " & ex.ToString, True)
            End Try


        End Using

    End Function

    ''' <summary>Selects objects by handle</summary>
    ''' <param name="HndCol">Handle collection</param>
    ''' <remarks>do ObjSelectX(Hnd) :  Sel1.add(Hnd) end do</remarks>
    Public Sub ObjSelectX(ByVal HndCol As List(Of Long))

        ' Selection is placed in the active document's editor, so the handles must belong to that
        ' document's database.
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        ' No objects are opened or changed here, so the transaction is never committed; it only
        ' scopes the handle lookups.
        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Col1 As Integer = 0
            ' Sized from the list count; an empty list gives a zero-length array, which sets an
            ' empty implied selection.
            Dim Oid(HndCol.Count - 1) As Teigha.DatabaseServices.ObjectId

            For Each Hnd1 As Long In HndCol
                ' Col1 keeps the array slot in step with the list order, so the selection order
                ' follows HndCol.
                Oid(Col1) = ActDbs.GetObjectId(False, New Handle(Hnd1), 0)
                Col1 += 1
            Next : Core.Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(Oid)

        End Using

    End Sub

    ''' <summary>Obj type</summary>
    ''' <param name="ObjHnd">Handle of existing object</param>
    ''' <returns>obj type</returns>
    Public Function ObjTypeX(ByVal ObjHnd As Long) As String

        ' Returns the .NET class name of the entity, for example "Line" or "Circle", rather than a
        ' DXF name.
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ObjOid As Teigha.DatabaseServices.ObjectId = ActDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            ' The last argument forces the open even when the entity sits on a locked layer, which
            ' is safe here because it is opened for read.
            Dim Obj As Entity = ActTrn.GetObject(ObjOid, OpenMode.ForRead, False, True)
            ObjTypeX = Obj.GetType.Name
        End Using

    End Function

    ''' <summary>Adds xdata to object</summary>
    ''' <param name="ObjHnd">Handle of an existing object</param>
    ''' <param name="AppNam">Application name</param>
    ''' <param name="AddTyp">code  eg 1000</param>
    ''' <param name="AddDat">data</param>
    ''' <returns>true/false</returns>
    Public Function ObjXdataAddX(ByVal ObjHnd As Long, ByVal AppNam As String, ByVal AddTyp As Array, ByVal AddDat As Array) As Boolean

        ' This overload only resolves the handle and owns the transaction; the work is done by the
        ' overload that takes a database, transaction and ObjectId.
        Dim DatBas As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction

            Dim ObjId As Teigha.DatabaseServices.ObjectId = DatBas.GetObjectId(False, New Handle(ObjHnd), 0)
            ' The inner overload catches its own exceptions, so the commit below runs whatever its
            ' result, keeping any changes made before a failure.
            ObjXdataAddX = ObjXdataAddX(DatBas, ActTrn, ObjId, AddTyp, AddDat)
            ActTrn.Commit()

        End Using

    End Function

    ''' <summary>Adds xdata to object</summary>
    ''' <param name="DatBas">Database</param>
    ''' <param name="TrnAct">Active transaction</param>
    ''' <param name="ObjOid">Objects ObjectId</param>
    ''' <param name="AddTyp">code eg 1000</param>
    ''' <param name="AddDat">data</param>
    ''' <returns>true/false</returns>
    ''' <remarks>overload to ObjXdataAddX(ByVal ObjHnd As Long, ByVal AppNam As String, ByVal AddTyp As Array, ByVal AddDat As Array) 
    ''' This function can be called if in a AutoCAD Lisp loop.
    ''' </remarks>
    Public Function ObjXdataAddX(ByVal DatBas As Database, ByVal TrnAct As Teigha.DatabaseServices.Transaction, ByVal ObjOid As Teigha.DatabaseServices.ObjectId, ByVal AddTyp As Array, ByVal AddDat As Array) As Boolean

        ' The result turns True only after the buffer has been assigned to the object.
        ObjXdataAddX = False
        Try
            Dim ObjOb1 As DBObject = TrnAct.GetObject(ObjOid, OpenMode.ForWrite)
            ' The registered-application table is opened for write because the name may need to be
            ' added before xdata can reference it.
            Dim regTable As RegAppTable = DirectCast(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite), RegAppTable)

            ' The first data element is taken as the application name, so AddDat(0) must be that
            ' name and AddTyp(0) should be the 1001 code, e.g. AddTyp = {1001, 1000}, AddDat =
            ' {"LAND", "Lot 4"}.
            If regTable.Has(AddDat(0)) = False Then
                Dim Reg1 As RegAppTableRecord = New RegAppTableRecord
                Reg1.Name = AddDat(0)
                regTable.Add(Reg1)
                ' A new table record must be registered with the transaction so it is written to
                ' the database on commit.
                TrnAct.AddNewlyCreatedDBObject(Reg1, True)
            End If

            Dim AddBuf As ResultBuffer = New ResultBuffer
            ' The loop runs to the upper bound of AddTyp, so AddDat must have at least as many
            ' elements; extra values in AddDat are ignored.
            For Col1 As Integer = 0 To UBound(AddTyp)
                AddBuf.Add(New TypedValue(AddTyp(Col1), AddDat(Col1)))
            Next : ObjOb1.XData = AddBuf : ObjXdataAddX = True
        Catch ex As System.Exception
            ' Any failure, such as a bad handle, a code and value mismatch or an unregistered
            ' name, is reported only as False.
            ObjXdataAddX = False
        End Try

    End Function

    ''' <summary>Backup xdata to bak</summary>
    ''' <param name="ObjHnd">Handle of existing object</param>
    ''' <remarks>see ObjXdataRestoreX</remarks>
    Public Sub ObjXdataBackupX(ByVal ObjHnd As Long)

        ' Reads whatever is on the object now; the object is opened for read and nothing is
        ' committed.
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ObjOid As Teigha.DatabaseServices.ObjectId = ActDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim Obj As Entity = ActTrn.GetObject(ObjOid, OpenMode.ForRead)
            ' XData returns the data of every application on the object, so a later restore writes
            ' back all of them, not one application only.
            BakDat = Obj.XData
        End Using

    End Sub

    ''' <summary>gets xdata by application name</summary>
    ''' <param name="ObjHnd">Handle of existing object</param>
    ''' <param name="AppNam">Application name</param>
    ''' <param name="RetTyp">Return type code</param>
    ''' <param name="RetDat">Return data</param>
    ''' <returns>true/false</returns>
    ''' <remarks>getxdata(obj,"land",codes,data)</remarks>
    Public Function ObjXdataGetX(ByVal ObjHnd As Long, ByVal AppNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean

        ' Results come back through the ByRef arrays, which are left untouched when the function
        ' returns False.
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ObjOid As Teigha.DatabaseServices.ObjectId = ActDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            ' The third argument allows an erased object to be opened, so data can still be read
            ' from an entity that has been deleted in this session.
            Dim Obj As Entity = ActTrn.GetObject(ObjOid, OpenMode.ForRead, True, False)

            Dim RetCod As New Collection
            Dim RetVal As New Collection

            Try
                ' An object with no xdata at all skips to the end, leaving the function at its
                ' default False.
                If Obj.XData IsNot Nothing Then

                    ' Only the section for AppNam is read; its first element is the 1001 group
                    ' holding the application name itself.
                    Dim datAry As Array = Obj.GetXDataForApplication(AppNam).AsArray
                    If datAry.Length > 0 Then

                        Dim Ctr1 As Integer = 0
                        ' Both arrays are sized from the same length so each index pairs a group
                        ' code with its value.
                        Dim RetCJU(datAry.Length - 1) As Short
                        Dim RetVJU(datAry.Length - 1) As Object

                        For Each DatTmp As TypedValue In datAry

                            RetCJU(Ctr1) = DatTmp.TypeCode
                            RetVJU(Ctr1) = DatTmp.Value

                            Ctr1 += 1

                        Next : RetTyp = RetCJU : RetDat = RetVJU : ObjXdataGetX = True

                    End If

                End If

            Catch ex As System.Exception
                ' An exception, for instance from an object with no data for AppNam, also yields
                ' False.
                ObjXdataGetX = False
            End Try

        End Using

    End Function

    ''' <summary>get application names of the xdata of an object</summary>
    ''' <param name="ObjHnd">Handle of existing object</param>
    ''' <returns>collection of names</returns>
    Public Function ObjXdataNamesX(ByVal ObjHnd As Long) As List(Of String)

        ' Starts as an empty list, which is what is returned when the object carries no xdata.
        ObjXdataNamesX = New List(Of String)
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ObjOid As Teigha.DatabaseServices.ObjectId = ActDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim Obj As Entity = ActTrn.GetObject(ObjOid, OpenMode.ForRead)

            If Obj.XData IsNot Nothing Then
                For Each DatTmp As TypedValue In Obj.XData
                    ' Group code 1001 opens each application's section in the combined xdata, so
                    ' collecting these values lists the applications present.
                    If DatTmp.TypeCode = 1001 Then
                        ObjXdataNamesX.Add(DatTmp.Value.ToString)
                    End If
                Next
            End If
        End Using

    End Function

    ''' <summary>Removes xdata per application name</summary>
    ''' <param name="ObjHnd">Handle of existing object</param>
    ''' <param name="AppNam">Application name</param>
    Public Sub ObjXdataRemoveX(ByVal ObjHnd As Long, ByVal AppNam As String)

        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ObjOid As Teigha.DatabaseServices.ObjectId = ActDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            ' Opened for write because the assignment below changes stored xdata.
            Dim WrtObj As Entity = ActTrn.GetObject(ObjOid, OpenMode.ForWrite)
            ' A buffer that holds only the 1001 application name clears that application's data
            ' while leaving other applications' xdata on the object.
            Dim VldBuf As New ResultBuffer(New TypedValue(1001, AppNam))
            WrtObj.XData = VldBuf : ActTrn.Commit()
        End Using

    End Sub

    ''' <summary>sets xdata from bak</summary>
    ''' <param name="ObjHnd">Handle of existing object</param>
    ''' <remarks>see ObjXdataBackupX</remarks>
    Public Sub ObjXdataRestoreX(ByVal ObjHnd As Long)

        ' With no prior backup nothing is opened and no change is made.
        If BakDat IsNot Nothing Then
            Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim ActDbs As Database = AppDoc.Database
            Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ObjOid As Teigha.DatabaseServices.ObjectId = ActDbs.GetObjectId(False, New Handle(ObjHnd), 0)
                Dim Obj As Entity = ActTrn.GetObject(ObjOid, OpenMode.ForWrite)
                ' The buffer is written to whatever handle is given, so backing up one object and
                ' restoring to another copies its xdata across.
                Obj.XData = BakDat
                ActTrn.Commit()
            End Using
        End If

    End Sub

    ''' <summary>gets data from AutoCAD dictionary</summary>
    ''' <param name="DicNam">Dictionary name</param>
    ''' <param name="RecNam">xRecord name</param>
    ''' <param name="RetTyp">returned array of typecodes</param>
    ''' <param name="RetDat">returned array of values</param>
    ''' <returns>true/false</returns>
    ''' <remarks>XRecordGetX("AppName","RecName",RetTyp,RetDat)</remarks>
    Public Function XRecordGetX(ByVal DicNam As String, ByVal RecNam As String, ByRef RetTyp As Array, ByRef RetDat As Array) As Boolean

        ' Stays False when the dictionary or record is missing or the record holds no data, and
        ' the ByRef arrays are then left unchanged.
        XRecordGetX = False
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Using NamObj As DBDictionary = ActTrn.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForRead)
                ' The dictionary is looked up directly under the drawing's named objects
                ' dictionary, one level deep.
                If NamObj.Contains(DicNam) Then
                    Using AclDic As DBDictionary = ActTrn.GetObject(NamObj.GetAt(DicNam), OpenMode.ForRead)
                        If AclDic.Contains(RecNam) Then
                        Using AclRes As Xrecord = ActTrn.GetObject(AclDic.GetAt(RecNam), OpenMode.ForRead, False)
                            ' The record's typed values are split into parallel code and value
                            ' arrays in the same way as the xdata reader above.
                            Dim datAry As Array = AclRes.Data.AsArray
                            If datAry.Length > 0 Then
                                Dim Ctr1 As Integer = 0
                                Dim RetCJU(datAry.Length - 1) As Short
                                Dim RetVJU(datAry.Length - 1) As Object
                                For Each DatTmp As TypedValue In datAry
                                    RetCJU(Ctr1) = DatTmp.TypeCode
                                    RetVJU(Ctr1) = DatTmp.Value
                                    Ctr1 += 1
                                Next : RetTyp = RetCJU : RetDat = RetVJU
                                XRecordGetX = True
                            End If
                        End Using
                        End If
                    End Using
                End If
            End Using
        End Using

    End Function

    ''' <summary>Gets the keys of xRecords - dictionaries</summary>
    ''' <param name="DicNam">dictionary name</param>
    ''' <returns>collection of names</returns>
    ''' <remarks>XRecordKeysX(DicNam)</remarks>
    Public Function XRecordKeysX(ByVal DicNam As String) As List(Of String)

        ' A missing dictionary returns an empty list rather than Nothing.
        XRecordKeysX = New List(Of String)
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            Using NamObj As DBDictionary = ActTrn.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForRead)
                If NamObj.Contains(DicNam) Then
                    Using AclDic As DBDictionary = ActTrn.GetObject(NamObj.GetAt(DicNam), OpenMode.ForRead)
                        ' Each entry key is the name under which an xrecord or sub-dictionary was
                        ' stored, such as RecNam in XRecordSetX.
                        For Each ActEnt As System.Collections.DictionaryEntry In AclDic
                            XRecordKeysX.Add(ActEnt.Key)
                        Next
                    End Using
                End If
            End Using
        End Using

    End Function

    ''' <summary>purges a named dictionary</summary>
    ''' <param name="DicNam">dictionary name</param>
    ''' <returns>true/false</returns>
    ''' <remarks>The return is not a good indicator of success</remarks>
    Public Function XRecordPurgeX(ByVal DicNam As String) As Boolean

        ' True means only that the named dictionary was found and erased before the commit.
        XRecordPurgeX = False
        Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As Database = AppDoc.Database

        Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            ' The named objects dictionary is opened for write because erasing a child changes its
            ' contents.
            Using NamObj As DBDictionary = ActTrn.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForWrite)
                If NamObj.Contains(DicNam) Then
                    Using usr As DBDictionary = ActTrn.GetObject(NamObj.GetAt(DicNam), OpenMode.ForWrite)
                        ' Erasing the dictionary removes it together with every xrecord stored
                        ' under it once the transaction commits.
                        usr.Erase : XRecordPurgeX = True
                    End Using
                End If
            End Using : ActTrn.Commit()
        End Using

    End Function

    ''' <summary>sets data to AutoCAD dictionary</summary>
    ''' <param name="DicNam">Dictionary name</param>
    ''' <param name="RecNam">xRecord name</param>
    ''' <param name="AddTyp">array of typecodes</param>
    ''' <param name="AddDat">array of values</param>
    ''' <returns>true/false</returns>
    Public Function XRecordSetX(ByVal DicNam As String, ByVal RecNam As String, ByVal AddTyp As Array, ByVal AddDat As Array) As Boolean

        ' Returns False without touching the drawing when either name fails the validity check.
        XRecordSetX = False
        If SupExtStrings.IsValid(DicNam) AndAlso SupExtStrings.IsValid(RecNam) Then
            Dim AppDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim ActDbs As Database = AppDoc.Database

            Using ActTrn As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                ' Opened for write because a new dictionary may be added under it.
                Dim DicNOD As DBDictionary = ActTrn.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForWrite, False)
                Dim DicUsr As DBDictionary = Nothing
                If DicNOD.Contains(DicNam) Then
                    DicUsr = ActTrn.GetObject(DicNOD.GetAt(DicNam), OpenMode.ForWrite)
                Else
                    DicUsr = New DBDictionary
                    ' A missing dictionary is created on demand, so the first call for a DicNam
                    ' both creates it and stores the record.
                    DicNOD.SetAt(DicNam, DicUsr)
                    ' A new dictionary must be registered with the transaction or it is not saved
                    ' on commit.
                    ActTrn.AddNewlyCreatedDBObject(DicUsr, True)
                End If
                Dim DnwXrc As Xrecord = New Xrecord
                Using AddBuf As ResultBuffer = New ResultBuffer
                    ' As with xdata, AddTyp and AddDat are read in parallel up to the upper bound
                    ' of AddTyp; for example codes {1000, 1040} with values {"A", 2.5} give two
                    ' typed values.
                    For Col1 As Integer = 0 To UBound(AddTyp)
                        AddBuf.Add(New TypedValue(AddTyp(Col1), AddDat(Col1)))
                    Next

                    'even though XRecord is a class, do not add to active transaction until Data are filled

                    If DicUsr.Contains(RecNam) Then
                        ' An existing record keeps its identity and only its data is replaced, so
                        ' the old contents are overwritten entirely rather than merged.
                        Dim ExiXrc As Xrecord = ActTrn.GetObject(DicUsr.GetAt(RecNam), OpenMode.ForWrite)
                        ExiXrc.Data = AddBuf
                    Else
                        ' The record gets its data before it is stored in the dictionary and
                        ' handed to the transaction.
                        DnwXrc.Data = AddBuf : DicUsr.SetAt(RecNam, DnwXrc)
                        ActTrn.AddNewlyCreatedDBObject(DnwXrc, True)
                    End If
                End Using : DnwXrc.Dispose()
                ' Commits the new or updated record and any newly created dictionary together.
                ActTrn.Commit()

                XRecordSetX = True
            End Using

        End If

    End Function


End Module
