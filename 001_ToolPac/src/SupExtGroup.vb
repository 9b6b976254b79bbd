Option Explicit On

Imports System.Data.OleDb
Imports System.Reflection

Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime

''' <summary>
''' Group helpers. The GetObject calls need an open transaction, and changes to a group need it
''' opened for write.
''' </summary>
Public Module SupExtGroup

	'''	<summary>
	'''	Add entities to group from handle collection
	'''	</summary>
	Public Sub AddHandles(GrpObj As Group, HndCol As List(Of Long))

		'Get object ids corresponding to handles in list
		'-----------------------------------------------------------------------
		Dim OidCol As New ObjectIdCollection

		' Handles are resolved against the database from SupExtDatabase.ActDbs, so they must
		' belong to that drawing. Append changes GrpObj, so it must be open for write.
		For Each NxtHnd As Long In HndCol
			OidCol.Add(SupExtDatabase.ActDbs().GetObjectId(False, New Handle(NxtHnd), 0))
		Next

		'Add to group
		'-----------------------------------------------------------------------
		GrpObj.Append(OidCol)

	End Sub

	'''	<summary>
	'''	Add entities to group from object id collection
	'''	</summary>
	Public Sub AddObjectIds(GrpObj As Group, OidCol As ObjectIdCollection)

		'Add object ids to group
		'-----------------------------------------------------------------------
		GrpObj.Append(OidCol)

	End Sub

	'''	<summary>
	'''	Add entities to group from object id array
	'''	</summary>
	Public Sub AddObjectIds(GrpObj As Group, OidArr As ObjectId())

		'Add object ids to group
		'-----------------------------------------------------------------------
		Dim OidCol As New ObjectIdCollection

		For Each NxtOid As ObjectId In OidArr

			OidCol.Add(NxtOid)

		Next

		GrpObj.Append(OidCol)

	End Sub

	'''	<summary>
	'''	Get object ids of entities in group
	'''	</summary>
	Public Function ObjectIds(GrpObj As Group) As List(Of ObjectId)

		'Get object ids of group entities
		'-----------------------------------------------------------------------
		Dim CurOidLst As New List(Of ObjectId)
		' The ids are copied into a new list, so changing the list does not change the group.
		CurOidLst.AddRange(GrpObj.GetAllEntityIds)

		Return CurOidLst

	End Function

	'''	<summary>
	'''	Select group objects
	'''	</summary>
	Public Sub SelectObjects(GrpObj As Group)

		'Make implied selection for entities
		'-----------------------------------------------------------------------
		Try

			'Make implied selection of object id for all objects in group set
			'-----------------------------------------------------------------------
			Dim AllOid() As ObjectId = GrpObj.GetAllEntityIds
			' An empty group is skipped so the current selection is left as it is. Any exception
			' is swallowed, so a failed selection is silent.
			If AllOid.Length > 0 Then
				SupExtEditor.ActEdt().SetImpliedSelection(AllOid)
			End If

		Catch ex As System.Exception
		End Try

	End Sub

	'''	<summary>
	'''	Check if group is included in collection of groups
	'''	</summary>
	Public Function Includes(GrpDic As DBDictionary, GrpNam As String) As Boolean

		'Loop over collection items
		'-----------------------------------------------------------------------
		Dim GrpObj As Group
		Includes = False

		Using GrpDicEnm As DbDictionaryEnumerator = GrpDic.GetEnumerator
			While GrpDicEnm.MoveNext

				Dim CurGrpDic As DictionaryEntry = GrpDicEnm.Current
				GrpObj = CurGrpDic.Value.GetObject(OpenMode.ForRead)
				' Names are compared in upper case, so "Pipes" matches "PIPES".
				If GrpObj.Name.ToUpper.Equals(GrpNam.ToUpper) Then Return True

			End While
		End Using

	End Function

	'''	<summary>
	'''	Add group
	'''	</summary>
	Public Function GroupAdd(GrpNam As String, Optional GrpDes As String = "") As Group

		'Add group
		'----------------------------------------------------------------------
		Dim GrpDic As DBDictionary
		Dim GrpObj As Group = Nothing
		' The new group is given a dictionary entry before it is registered with the transaction,
		' because it must be in the database first. True makes the group selectable.
		GrpDic = SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForWrite)
		GrpObj = New Group(GrpDes, True)
		GrpDic.SetAt(GrpNam, GrpObj)
		SupExtEditor.ActTrn().AddNewlyCreatedDBObject(GrpObj, True)
		Return GrpObj

	End Function

	'''	<summary>
	'''	Add anonymous group
	'''	</summary>
	Public Function GroupAddAnon(Optional GrpDes As String = "") As Group

		'Add group
		'----------------------------------------------------------------------
		Dim GrpDic As DBDictionary
		Dim GrpObj As Group = Nothing
		GrpDic = SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForWrite)
		GrpObj = New Group(GrpDes, True)
		' The key "*" asks the database to generate a unique anonymous name. Read GrpObj.Name
		' afterwards to get it.
		GrpDic.SetAt("*", GrpObj)
		SupExtEditor.ActTrn().AddNewlyCreatedDBObject(GrpObj, True)
		Return GrpObj

	End Function

	'''	<summary>
	'''	Get group by name
	'''	</summary>
	Public Function GroupByName(GrpNam As String) As Group

		'Get dictionary and loop over entries
		'----------------------------------------------------------------------
		Dim GrpDic As DBDictionary
		Dim GrpObj As Group = Nothing
		GrpDic = SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForRead)
		Using GrpDicEnm As DbDictionaryEnumerator = GrpDic.GetEnumerator
			While GrpDicEnm.MoveNext

				Dim CurGrpDic As DictionaryEntry = GrpDicEnm.Current
				Dim CurGrpObj As Group = CurGrpDic.Value.GetObject(OpenMode.ForRead)
				' The match ignores case and the first match wins. Nothing is returned when no
				' group matches.
				If CurGrpObj.Name.ToUpper.Equals(GrpNam.ToUpper) Then Return CurGrpObj

			End While
		End Using

		Return GrpObj

	End Function

	'''	<summary>
	'''	Get names of all groups
	'''	</summary>
	Public Function GroupList() As List(Of String)

		'Get dictionary and loop over entries
		'----------------------------------------------------------------------
		Dim GrpDic As DBDictionary
		Dim GrpLst As New List(Of String)
		GrpDic = SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForRead)
		Using GrpDicEnm As DbDictionaryEnumerator = GrpDic.GetEnumerator
			While GrpDicEnm.MoveNext

				Dim CurGrpDic As DictionaryEntry = GrpDicEnm.Current
				Dim CurGrpObj As Group = CurGrpDic.Value.GetObject(OpenMode.ForRead)
				' Anonymous groups are listed too, in dictionary order.
				GrpLst.Add(CurGrpObj.Name)

			End While
		End Using

		Return GrpLst

	End Function

	'''	<summary>
	'''	Get list of names of groups entity is member
	'''	</summary>
	Public Function GroupOwners(ByRef FndOid As ObjectId) As List(Of String)

		'Loop over each entry in group dictionary
		'----------------------------------------------------------------------
		Dim FndEnt As Entity = FndOid.GetObject(OpenMode.ForRead)
		Dim GrpLst As New List(Of String)
		Dim GrpDic As DBDictionary
		GrpDic = SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForRead)
		Using GrpDicEnm As DbDictionaryEnumerator = GrpDic.GetEnumerator
			While GrpDicEnm.MoveNext

				'If current group owns bricscad entity, get name
				'-----------------------------------------------------------------------
				Dim CurGrpDic As DictionaryEntry = GrpDicEnm.Current
				' A group is a persistent reactor on each of its members, so membership is tested
				' without opening every group. Only groups that match are opened.
				If FndEnt.HasPersistentReactor(CurGrpDic.Value) Then
					Using GrpObj As Group = CurGrpDic.Value.GetObject(OpenMode.ForRead)
						GrpLst.Add(GrpObj.Name)
					End Using
				End If

			End While
		End Using

		Return GrpLst

	End Function

	'''	<summary>
	'''	Get list of object ids of groups entity is member
	'''	</summary>
	Public Function GroupOwnerIds(ByRef FndOid As ObjectId) As List(Of ObjectId)

		'Loop over each entry in group dictionary
		'----------------------------------------------------------------------
		Dim FndEnt As Entity = FndOid.GetObject(OpenMode.ForRead)
		Dim GrpLst As New List(Of ObjectId)
		Dim GrpDic As DBDictionary
		GrpDic = SupExtDatabase.ActDbs().GroupDictionaryId.GetObject(OpenMode.ForRead)
		Using GrpDicEnm As DbDictionaryEnumerator = GrpDic.GetEnumerator
			While GrpDicEnm.MoveNext

				'If current group owns bricscad entity, get object id
				'-----------------------------------------------------------------------
				Dim CurGrpDic As DictionaryEntry = GrpDicEnm.Current
				If FndEnt.HasPersistentReactor(CurGrpDic.Value) Then
					Using GrpObj As Group = CurGrpDic.Value.GetObject(OpenMode.ForRead)
						GrpLst.Add(GrpObj.ObjectId)
					End Using
				End If

			End While
		End Using

		Return GrpLst

	End Function

End Module
