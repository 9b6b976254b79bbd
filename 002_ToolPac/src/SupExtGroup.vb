' Helpers for drawing groups in a Teigha database: they add members to a group by handle or object
' id, read a group's entity ids, preselect them in the editor, and find, list or create groups in
' the database's group dictionary. They all work through the module-level ActDbs, ActEdt and
' ActTrn, so those must be set, and the GetObject calls need an open transaction on ActDbs. Name
' lookups compare upper-cased names, so they ignore case. The owner queries find a member's groups
' through the persistent reactors on the entity.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime

Public Module SupExtGroup

    ''' <summary>
    ''' Each Long is wrapped in a Handle and resolved with GetObjectId, passing False so no id is
    ''' created for a handle the database lacks. The ids are then appended in one call, and GrpObj
    ''' must already be open for write.
    ''' </summary>
    Public Sub AddHandles(ByVal GrpObj As Group, ByVal HndCol As List(Of Long))
        Dim OidCol As New ObjectIdCollection
        For Each Hnd As Long In HndCol
            OidCol.Add(ActDbs.GetObjectId(False, New Handle(Hnd), 0))
        Next
        GrpObj.Append(OidCol)
    End Sub

    Public Sub AddObjectIds(ByVal GrpObj As Group, ByVal OidCol As ObjectIdCollection)
        GrpObj.Append(OidCol)
    End Sub

    ''' <summary>
    ''' Works like the collection overload, but first copies the array into an ObjectIdCollection;
    ''' an empty array appends nothing.
    ''' </summary>
    Public Sub AddObjectIds(ByVal GrpObj As Group, ByVal OidArr() As ObjectId)
        Dim OidCol As New ObjectIdCollection
        For Each Oid As ObjectId In OidArr
            OidCol.Add(Oid)
        Next
        GrpObj.Append(OidCol)
    End Sub

    ''' <summary>
    ''' Returns a new list copied from GetAllEntityIds, so changing the list does not touch the
    ''' group.
    ''' </summary>
    Public Function ObjectIds(ByVal GrpObj As Group) As List(Of ObjectId)
        ObjectIds = New List(Of ObjectId)
        ObjectIds.AddRange(GrpObj.GetAllEntityIds())
    End Function

    Public Sub SelectObjects(ByVal GrpObj As Group)
        ' Any exception is swallowed, so a failure here is silent to the caller; an empty group is
        ' skipped before SetImpliedSelection is called.
        Try
            Dim ObjOids() As ObjectId = GrpObj.GetAllEntityIds
            If ObjOids.Length > 0 Then ActEdt.SetImpliedSelection(ObjOids)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Walks every entry of the given dictionary and opens each one as a Group. Names are compared
    ''' upper-cased, so "Doors" matches "DOORS", and the loop stops at the first hit.
    ''' </summary>
    Public Function Includes(ByVal GrpDic As DBDictionary, ByVal GrpNam As String) As Boolean
        Dim Gnm As DictionaryEntry
        Includes = False
        Using GrpLox As DbDictionaryEnumerator = GrpDic.GetEnumerator
            While GrpLox.MoveNext
                Gnm = GrpLox.Current
                If CType(Gnm.Value.GetObject(OpenMode.ForRead), Group).Name.ToUpper.Equals(GrpNam.ToUpper) Then
                    Includes = True
                    Exit While
                End If
            End While
        End Using
    End Function
    ''' <summary>
    ''' The description goes to the Group constructor and the name only becomes the dictionary key;
    ''' True makes the group selectable. SetAt places the group in the database before
    ''' AddNewlyCreatedDBObject registers it with ActTrn.
    ''' </summary>
    Public Function GroupAdd(ByVal GrpNam As String, Optional ByVal GrpDes As String = "") As Group
        GroupAdd = Nothing
        Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
        GroupAdd = New Group(GrpDes, True)
        GrpDic.SetAt(GrpNam, GroupAdd)
        ActTrn.AddNewlyCreatedDBObject(GroupAdd, True)
    End Function

    Public Function GroupAddAnon(Optional ByVal GrpDes As String = "") As Group
        GroupAddAnon = Nothing
        Dim GrpDic As DBDictionary = ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
        GroupAddAnon = New Group(GrpDes, True)
        ' The key "*" makes the dictionary give the group a generated anonymous name in place of a
        ' caller-chosen one.
        GrpDic.SetAt("*", GroupAddAnon)
        ActTrn.AddNewlyCreatedDBObject(GroupAddAnon, True)
    End Function

    Public Function GroupByName(ByVal GrpNam As String) As Group
        Dim Gnm As DictionaryEntry
        Dim Grp As Group
        Dim Oid As ObjectId
        Dim Dic As DBDictionary

        ' Stays Nothing when no group name matches; otherwise the first case-insensitive match
        ' wins.
        GroupByName = Nothing

        Oid = ActDbs.GroupDictionaryId
        Dic = Oid.GetObject(OpenMode.ForRead)

        Using GrpLox As DbDictionaryEnumerator = Dic.GetEnumerator
            While GrpLox.MoveNext
                Gnm = GrpLox.Current
                Grp = Gnm.Value.GetObject(OpenMode.ForRead)
                If Grp.Name.ToUpper.Equals(GrpNam.ToUpper) Then
                    GroupByName = Grp
                    Exit While
                End If
            End While
        End Using
    End Function
    ''' <summary>
    ''' Names come back in the dictionary's enumeration order, with their original case.
    ''' </summary>
    Public Function GroupList() As List(Of String)
        GroupList = New List(Of String)
        Dim Oid As ObjectId = ActDbs.GroupDictionaryId
        Dim Dic As DBDictionary = Oid.GetObject(OpenMode.ForRead)
        Using GrpDic As DbDictionaryEnumerator = Dic.GetEnumerator
            While GrpDic.MoveNext
                Dim Gnm As DictionaryEntry = GrpDic.Current
                Dim Grp As Group = Gnm.Value.GetObject(OpenMode.ForRead)
                GroupList.Add(Grp.Name)
            End While
        End Using
    End Function
    Public Function GroupOwners(ByRef FndOid As ObjectId) As List(Of String)
        GroupOwners = New List(Of String)
        Dim Ent As Entity = FndOid.GetObject(OpenMode.ForRead)
        Dim Oid As ObjectId = ActDbs.GroupDictionaryId
        Dim Dic As DBDictionary = Oid.GetObject(OpenMode.ForRead)
        Using GrpDic As DbDictionaryEnumerator = Dic.GetEnumerator
            While GrpDic.MoveNext
                Dim Gnm As DictionaryEntry = GrpDic.Current
                ' A group keeps itself as a persistent reactor on each member, so a reactor
                ' matching a group's id marks the entity as one of that group's members. FndOid is
                ' only read, even though it is passed ByRef.
                If Ent.HasPersistentReactor(Gnm.Value) Then
                    Using Grp As Group = Gnm.Value.GetObject(OpenMode.ForRead)
                        GroupOwners.Add(Grp.Name)
                    End Using
                End If
            End While
        End Using
    End Function

    ''' <summary>
    ''' Uses the same reactor test as GroupOwners, but returns the groups' ObjectIds in place of
    ''' their names.
    ''' </summary>
    Public Function GroupOwnerIds(ByRef FndOid As ObjectId) As List(Of ObjectId)
        GroupOwnerIds = New List(Of ObjectId)
        Dim Ent As Entity = FndOid.GetObject(OpenMode.ForRead)
        Dim Oid As ObjectId = ActDbs.GroupDictionaryId
        Dim Dic As DBDictionary = Oid.GetObject(OpenMode.ForRead)
        Using GrpDic As DbDictionaryEnumerator = Dic.GetEnumerator
            While GrpDic.MoveNext
                Dim Gnm As DictionaryEntry = GrpDic.Current
                If Ent.HasPersistentReactor(Gnm.Value) Then
                    Using Grp As Group = Gnm.Value.GetObject(OpenMode.ForRead)
                        GroupOwnerIds.Add(Grp.ObjectId)
                    End Using
                End If
            End While
        End Using
    End Function

End Module
