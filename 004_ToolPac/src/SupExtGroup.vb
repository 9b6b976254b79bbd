Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Public Module SupExtGroup
#Region "Add"
    <Runtime.CompilerServices.Extension()>
    Public Sub AddHandles(GrpObj As Group, HndCol As List(Of Long))
        Dim oidcol As New ObjectIdCollection
        For Each Hnd As Long In HndCol
            ' Every handle is resolved against ActDbs first, so Append gets all ids in a single
            ' call. GrpObj must be open for write.
            oidcol.Add(ActDbs.GetObjectId(False, New Handle(Hnd), Nothing))
        Next
        GrpObj.Append(oidcol)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub AddObjectIds(GrpObj As Group, OidCol As ObjectIdCollection)
        GrpObj.Append(OidCol)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub AddObjectIds(GrpObj As Group, OidArr As ObjectId())
        Dim oidcol As New ObjectIdCollection
        For Each fndoid As ObjectId In OidArr
            oidcol.Add(fndoid)
        Next
        GrpObj.Append(oidcol)
    End Sub
#End Region
#Region "Selection"
    ''' <summary>Returns List of ObjectIds</summary>
    ''' <param name="GrpObj">For this Group</param>
    <Runtime.CompilerServices.Extension()>
    Public Function ObjectIds(GrpObj As Group) As List(Of ObjectId)
        ObjectIds = New List(Of ObjectId)
        ObjectIds.AddRange(GrpObj.GetAllEntityIds)
    End Function
    ''' <summary>Add the Objects to the Current Selection</summary>
    ''' <param name="GrpObj">For this Group</param>
    <Runtime.CompilerServices.Extension()>
    Public Sub SelectObjects(GrpObj As Group)
        ' Any failure reading the group is swallowed, and the selection is left as it was.
        Try
            Dim fndoids As ObjectId() = GrpObj.GetAllEntityIds
            ' An empty group leaves the current selection unchanged.
            If fndoids.Length > 0 Then
                ActEdt.SetImpliedSelection(fndoids)
            Else
                '' No Object Ids in Group
            End If
        Catch ex As Exception
            '' Suspicious Group
        End Try
    End Sub
#End Region
#Region "Dictionary"
    <Runtime.CompilerServices.Extension()>
    Public Function Includes(GrpDic As DBDictionary, GrpNam As String) As Boolean
        Includes = False
        For Each IdvPar In GrpDic
            ' Opens every group for read and compares names case-insensitively, so it needs an
            ' open transaction.
            If CType(CType(IdvPar, DictionaryEntry).Value.GetObject(OpenMode.ForRead), Group).Name.ToUpper.Equals(GrpNam.ToUpper) Then
                Return True
            End If
        Next
    End Function

    ''' <param name="GrpNam">Name of the Group being added to the Group Dictionary</param>
    ''' <param name="GrpDes">Description in Groups Properties Window</param>
    ''' <remarks>The Group is Setup as a Tradional Static &amp; Named Group</remarks>
    Function GroupAdd(GrpNam As String, Optional GrpDes As String = "") As Group
        GroupAdd = Nothing
        Dim fnddic As DBDictionary
        ' The group dictionary must be open for write before SetAt.
        fnddic = CType(ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)
        ' The arguments are the description and True for a selectable group. The name comes only
        ' from the dictionary key.
        GroupAdd = New Group(GrpDes, True)
        fnddic.SetAt(GrpNam, GroupAdd)
        ' This must follow SetAt, which places the group in the database. Registering it with
        ' ActTrn commits it with the transaction, so the caller must have ActTrn open.
        ActTrn.AddNewlyCreatedDBObject(GroupAdd, True)
    End Function

    ''' <returns>Returns the Anonymous Group</returns>
    ''' <remarks>The Group is Setup as a Tradional Static &amp; Unnamed (Anonymous) Group</remarks>
    Function GroupAddAnon(Optional GrpDes As String = "") As Group
        GroupAddAnon = Nothing
        Dim fnddic As DBDictionary
        fnddic = CType(ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary) '' Modify DrwDic 
        GroupAddAnon = New Group(GrpDes, True)
        ' The key "*" makes the dictionary give the group a unique anonymous name, so repeated
        ' calls never share a key.
        fnddic.SetAt("*", GroupAddAnon)
        ActTrn.AddNewlyCreatedDBObject(GroupAddAnon, True)
    End Function

    ''' <param name="GrpNam">Name of the Group being searched for in the Group Dictionary, Case Insensitive</param>
    ''' <returns>Returns Group Object, or if not found then Returns Nothing</returns>
    Function GroupByName(GrpNam As String) As Group
        GroupByName = Nothing
        Dim fnddic As DBDictionary
        Dim grpoid As ObjectId = ActDbs.GroupDictionaryId
        fnddic = CType(grpoid.GetObject(OpenMode.ForRead), DBDictionary) '' Read FndDic from Drawing

        For Each entr As DictionaryEntry In fnddic
            Dim fndgrp As Group = CType(entr.Value.GetObject(OpenMode.ForRead), Group) '' Read fndGrp from Drawing
            ' Match is on the group's Name, case-insensitive, and the first match wins. The key
            ' GrpNam is not used as a lookup, so every group is opened until one matches.
            If fndgrp.Name.ToUpper.Equals(GrpNam.ToUpper) Then
                GroupByName = fndgrp
                Exit Function
            End If
        Next
    End Function

    ''' <returns>Returns the List(Of String) of All Group Names</returns>
    Public Function GroupList() As List(Of String)
        GroupList = New List(Of String)

        Dim fnddic As DBDictionary
        Dim grpoid As ObjectId = ActDbs.GroupDictionaryId

        fnddic = CType(grpoid.GetObject(OpenMode.ForRead), DBDictionary)

        For Each entr As DictionaryEntry In fnddic
            Dim fndgrp As Group = CType(entr.Value.GetObject(OpenMode.ForRead), Group) '' Read fndGrp from Drawing
            GroupList.Add(fndgrp.Name)
        Next
    End Function

    ''' <param name="FndOid">Object ID of the Curve being searched for</param>
    ''' <returns>List of Strings of All Groups containing FndOid</returns>
    ''' <remarks>Groups can contain Blocks of Blocks or Blocks, Attributes of Blocks or Blocks...</remarks>
    Function GroupOwners(ByRef FndOid As ObjectId) As List(Of String)
        GroupOwners = New List(Of String)
        ' FndOid must refer to an Entity. Any other object makes this assignment fail.
        Dim fndler As Entity = FndOid.GetObject(OpenMode.ForRead)
        Dim fnddic As DBDictionary

        Dim grpoid As ObjectId = ActDbs.GroupDictionaryId
        fnddic = CType(grpoid.GetObject(OpenMode.ForRead), DBDictionary)

        For Each entr As DictionaryEntry In fnddic
            ' A group attaches itself to each member as a persistent reactor, so this test finds
            ' owning groups without reading each group's member list.
            If fndler.HasPersistentReactor(CType(entr.Value, ObjectId)) Then
                Using fndgrp As Group = CType(entr.Value.GetObject(OpenMode.ForRead), Group)
                    GroupOwners.Add(fndgrp.Name)
                End Using
            End If
        Next
    End Function

    ''' <param name="FndOid">Object ID of the Curve being searched for</param>
    ''' <returns>List of ObjectIds of all Groups containing FndOid</returns>
    Function GroupOwnerIds(ByRef FndOid As ObjectId) As List(Of ObjectId)
        GroupOwnerIds = New List(Of ObjectId)
        Dim fndler As Entity = FndOid.GetObject(OpenMode.ForRead)
        Dim fnddic As DBDictionary

        Dim grpoid As ObjectId = ActDbs.GroupDictionaryId
        fnddic = CType(grpoid.GetObject(OpenMode.ForRead), DBDictionary)

        For Each entr As DictionaryEntry In fnddic
            ' Same reactor test as GroupOwners, but returns ids rather than names.
            If fndler.HasPersistentReactor(CType(entr.Value, ObjectId)) Then
                Using fndgrp As Group = CType(entr.Value.GetObject(OpenMode.ForRead), Group)
                    GroupOwnerIds.Add(fndgrp.ObjectId)
                End Using
            End If
        Next
    End Function

#End Region
End Module
