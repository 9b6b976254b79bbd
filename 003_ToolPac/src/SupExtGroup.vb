' Creates and queries AutoCAD groups in the active drawing's group dictionary, which is reached
' through SupExtDatabase.ActDbs.GroupDictionaryId. Members can be added by handle or ObjectId,
' read back, or made the implied selection. The lookups enumerate the dictionary, open each entry
' as a Group for read and match names case-insensitively with ToUpper. New groups are registered
' with SupExtEditor.ActTrn, and the GetObject calls open objects through the top transaction, so
' each routine must run inside an open transaction that the caller commits.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Public Module SupExtGroup
  Public Sub AddHandles(ByVal GrpObj As Group, ByVal HndCol As List(Of Long))
    'Adds new group handles
    Dim TmpCol As New ObjectIdCollection

    For Each OneVal As Long In HndCol
      ' Each Long is wrapped in a Handle and resolved in the active database with createIfNotFound
      ' False. All ids are gathered first, so the group receives them in one Append call.
      TmpCol.Add(SupExtDatabase.ActDbs.GetObjectId(False, New Handle(OneVal), 0))
    Next OneVal

    GrpObj.Append(TmpCol)
  End Sub

  Public Sub AddObjectIds(ByVal GrpObj As Group, ByVal OidCol As ObjectIdCollection)
    'Add new groups as Objects Ids
    GrpObj.Append(OidCol)
  End Sub

  Public Sub AddObjectIds(GrpObj As Group, OidArr() As ObjectId)
    'Add new groups as Objects Ids Array
    Dim TmpCol As New ObjectIdCollection
    ' Group.Append takes an ObjectIdCollection, so the array is copied into one first.
    For Each SmpOid As ObjectId In OidArr
      TmpCol.Add(SmpOid)
    Next SmpOid
    GrpObj.Append(TmpCol)
  End Sub

  Public Function ObjectIds(GrpObj As Group) As List(Of ObjectId)
    'Obtains the Object Ids
    ObjectIds = New List(Of ObjectId)
    ' The group's id array is copied into a new list, so callers can change the list freely.
    ObjectIds.AddRange(GrpObj.GetAllEntityIds)
  End Function

  Public Sub SelectObjects(ByVal GrpObj As Group)
    'Selects the objects of the group

    Try

      Dim OidArr() As ObjectId = GrpObj.GetAllEntityIds

      ' An empty group is skipped and the current selection is left alone. Any exception from
      ' reading the group or setting the implied selection is swallowed with the same result.
      If OidArr.Length > 0 Then
        SupExtEditor.ActEdt.SetImpliedSelection(OidArr)
      End If
    Catch ex As Exception

    End Try

  End Sub

  Public Function Includes(ByVal GrpDic As DBDictionary, ByVal GrpNam As String) As Boolean
    'Checks whether a dictionary has a certain group name
    Includes = False
    Dim SmpGrp As Group

    Using GrpEnu As DBDictionaryEnumerator = GrpDic.GetEnumerator
      While GrpEnu.MoveNext
        ' The stored Group.Name is compared, not the dictionary key, with both sides uppercased so
        ' "Doors" matches "DOORS". The scan stops at the first hit, and an empty dictionary yields
        ' False.
        SmpGrp = CType(GrpEnu.Current.Value.GetObject(OpenMode.ForRead), Group)
        If SmpGrp.Name.ToUpper.Equals(GrpNam.ToUpper) Then
          Includes = True
          Exit While
        End If
      End While
    End Using

  End Function

  Public Function GroupAdd(ByVal GrpNam As String, Optional ByVal GrpDes As String = "") As Group
    'Adds a group
    GroupAdd = Nothing

    ' The dictionary is opened for write because SetAt adds an entry. The group is created
    ' selectable, with GrpDes as its description. It is put in the dictionary before
    ' AddNewlyCreatedDBObject, so the transaction commits or discards it together with that entry.
    Dim GrpDic As DBDictionary = CType(SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)
    GroupAdd = New Group(GrpDes, True)
    GrpDic.SetAt(GrpNam, GroupAdd)
    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(GroupAdd, True)

  End Function

  Public Function GroupAddAnon(Optional ByVal GrpDes As String = "") As Group
    'Adds an anonymous group
    GroupAddAnon = Nothing

    Dim GrpDic As DBDictionary = CType(SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)
    GroupAddAnon = New Group(GrpDes, True)
    ' The key "*" makes AutoCAD generate a unique anonymous group name.
    GrpDic.SetAt("*", GroupAddAnon)
    SupExtEditor.ActTrn.AddNewlyCreatedDBObject(GroupAddAnon, True)

  End Function

  Public Function GroupByName(ByVal GrpNam As String) As Group
    'Returns a group by name
    GroupByName = Nothing

    Dim GrpId As ObjectId = SupExtDatabase.ActDbs.GroupDictionaryId
    Dim GrpDic As DBDictionary = CType(GrpId.GetObject(OpenMode.ForRead), DBDictionary)
    Dim GrpNow As Group

    Using GrpEnu As DBDictionaryEnumerator = GrpDic.GetEnumerator
      While GrpEnu.MoveNext
        GrpNow = CType(GrpEnu.Current.Value.GetObject(OpenMode.ForRead), Group)
        ' This is the same case-insensitive first-match scan as Includes, but it returns the
        ' opened Group, or Nothing when no group has that name.
        If GrpNow.Name.ToUpper.Equals(GrpNam.ToUpper) Then
          GroupByName = GrpNow
          Exit While
        End If
      End While
    End Using

  End Function

  Public Function GroupList() As List(Of String)
    'Returns a list of group names
    GroupList = New List(Of String)

    Dim GrpId As ObjectId = SupExtDatabase.ActDbs.GroupDictionaryId
    Dim GrpDic As DBDictionary = CType(GrpId.GetObject(OpenMode.ForRead), DBDictionary)
    Dim GrpNow As Group

    Using GrpEnu As DBDictionaryEnumerator = GrpDic.GetEnumerator
      While GrpEnu.MoveNext
        GrpNow = CType(GrpEnu.Current.Value.GetObject(OpenMode.ForRead), Group)
        ' Names come out in dictionary enumeration order, anonymous groups included.
        GroupList.Add(GrpNow.Name)
      End While
    End Using

  End Function

  Public Function GroupOwners(ByRef FndOid As Autodesk.AutoCAD.DatabaseServices.ObjectId) As List(Of String)
    'Returns the groups names the object is part of
    GroupOwners = New List(Of String)
    Dim EntObj As Autodesk.AutoCAD.DatabaseServices.Entity = FndOid.GetObject(OpenMode.ForRead)
    Dim GrpDic As DBDictionary = CType(SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
    Dim GrpNow As Group

    Using GrpEnu As DBDictionaryEnumerator = GrpDic.GetEnumerator
      While GrpEnu.MoveNext
        ' A group attaches itself to each member entity as a persistent reactor. Testing the
        ' entity's reactors for the group's id therefore detects membership without reading any
        ' group's member list. The group is opened only to read its name.
        If EntObj.HasPersistentReactor(CType(GrpEnu.Current.Value, ObjectId)) Then
          GrpNow = GrpEnu.Current.Value.GetObject(OpenMode.ForRead)
          Try
            GroupOwners.Add(GrpNow.Name)
          Finally
            If GrpNow IsNot Nothing Then GrpNow.Dispose()
          End Try
        End If
      End While
    End Using

  End Function

  Public Function GroupOwnerIds(ByRef FndOid As Autodesk.AutoCAD.DatabaseServices.ObjectId) As List(Of ObjectId)
    'Returns the groups id the object is part of
    GroupOwnerIds = New List(Of ObjectId)
    Dim EntObj As Autodesk.AutoCAD.DatabaseServices.Entity = FndOid.GetObject(OpenMode.ForRead)
    Dim GrpDic As DBDictionary = CType(SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
    Dim GrpNow As Group

    Using GrpEnu As DBDictionaryEnumerator = GrpDic.GetEnumerator
      While GrpEnu.MoveNext
        ' This is the same reactor test as GroupOwners, but it collects group ids. An entity in no
        ' group yields an empty list.
        If EntObj.HasPersistentReactor(CType(GrpEnu.Current.Value, ObjectId)) Then
          GrpNow = GrpEnu.Current.Value.GetObject(OpenMode.ForRead)
          Try
            GroupOwnerIds.Add(GrpNow.ObjectId)
          Finally
            If GrpNow IsNot Nothing Then GrpNow.Dispose()
          End Try
        End If
      End While
    End Using

  End Function

End Module
