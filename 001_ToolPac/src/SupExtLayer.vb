Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

''' <summary>
''' Layer class supplemental methods
''' </summary>
Public Module SupExtLayer

#Region "Purge"

    ''' <summary>
    ''' Purges list of Layer ObjectIds
    ''' </summary>
    ''' <param name="LayTbl">LayerTable</param>
    ''' <param name="UseLev">Purge level for which way to handle assignment of entity layer in blocks.</param>
    ''' <param name="OidLst">Optional selected Oids.</param>
    ''' <remarks>Depending on purge level, entities on the given layers are moved to layer 0 or erased.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function Purge(ByRef LayTbl As LayerTable, UseLev As SupExtDatabase.PurgeLevel, Optional OidLst As List(Of ObjectId) = Nothing) As List(Of ObjectId)

        ' Every GetObject here opens through the top transaction of ActDbs. A transaction must
        ' therefore be active, and all of these changes commit or abort with it.
        Purge = New List(Of ObjectId)

        'Entities and attributes on the layers being purged are recorded in DictObjs by their originating layer.
        'Locked layers are unlocked during the process and locked again when finished.

        'Here the method uses the given list or selects all layers.
        If OidLst Is Nothing Then
            OidLst = New List(Of ObjectId)
            For Each LayOid As ObjectId In LayTbl
                OidLst.Add(LayOid)
            Next
        End If

        'The returned list starts with all given layers; purged layers are removed from it later.
        For Each LayOid As ObjectId In OidLst : Purge.Add(LayOid) : Next

        'Objects found on the given layers are recorded by layer.
        Dim DictObjs As New Dictionary(Of ObjectId, ObjectIdCollection)
        ' The current layer can never be purged, so layer 0 is made current first.
        If OidLst.Contains(ActDbs.Clayer) Then ActDbs.Clayer = ActDbs.LayerZero

        'We get a listing of locked layers in our active set - any that ARE locked will be returned to a locked state.
        Dim LockLayers As New List(Of ObjectId)
        ' Entities on locked layers cannot be opened for write. The selected locked layers are
        ' unlocked here and recorded so they can be locked again at the end.
        For Each LayOid As ObjectId In LayTbl
            Dim LayObj As LayerTableRecord = LayOid.GetObject(OpenMode.ForWrite, False)
            If OidLst.Contains(LayObj.ObjectId) AndAlso LayObj.IsLocked Then
                LockLayers.Add(LayObj.ObjectId)
                LayObj.IsLocked = False
            End If
        Next

        Dim blkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead, False)
        ' Every block table record is walked, including model space and paper space layouts, so
        ' entities inside block definitions are reached as well as drawn ones.
        For Each blkOid As ObjectId In blkTbl
            Dim blkObj As BlockTableRecord = blkOid.GetObject(OpenMode.ForRead, False, True)
            For Each ObjId As ObjectId In blkObj
                Dim EntObj As Entity = ObjId.GetObject(OpenMode.ForRead, False, True)
                'Check for an attribute collection requiring any Insert (BlockReference) attributes to be migrated to layer zero.
                If TypeOf (EntObj) Is BlockReference Then
                    Dim BriObj As BlockReference = ObjId.GetObject(OpenMode.ForRead, False, True)
                    'In order to preserve Attributes, we will be looking at attributes that use layers being purged.
                    If BriObj.AttributeCollection.Count > 0 Then
                        ' Attribute references belong to their block reference and do not appear
                        ' when the block table record is enumerated, so they are visited here
                        ' separately.
                        For Each AttRefId As ObjectId In BriObj.AttributeCollection
                            Dim AttObj As AttributeReference = AttRefId.GetObject(OpenMode.ForRead, False, True)
                            If OidLst.Contains(AttObj.LayerId) Then
                                If Not DictObjs.ContainsKey(AttObj.LayerId) Then DictObjs.Add(AttObj.LayerId, New ObjectIdCollection)
                                DictObjs(AttObj.LayerId).Add(AttObj.ObjectId)
                                AttObj.UpgradeOpen()
                                ' With any level other than Moderate or Aggressive, the attribute
                                ' is only recorded. It stays on its layer, which keeps that layer
                                ' referenced.
                                If UseLev = SupExtDatabase.PurgeLevel.Moderate Then
                                    'When moderate, we move the attribute to layer 0.
                                    AttObj.LayerId = ActDbs.LayerZero
                                ElseIf UseLev = SupExtDatabase.PurgeLevel.Aggressive Then
                                    'When we are aggressive we erase the attribute on our layers of interest.
                                    'NOTE: This will provide more complete purge, but blocks may become unusable if specific elements within them are erased.
                                    AttObj.Erase()
                                End If
                            End If
                        Next
                    End If
                End If
                If OidLst.Contains(EntObj.LayerId) Then
                    If Not DictObjs.ContainsKey(EntObj.LayerId) Then DictObjs.Add(EntObj.LayerId, New ObjectIdCollection)
                    DictObjs(EntObj.LayerId).Add(EntObj.ObjectId)
                    EntObj.UpgradeOpen()
                    ' As for attributes, any other level leaves the entity on its layer, and
                    ' Database.Purge below will then keep that layer.
                    If UseLev = SupExtDatabase.PurgeLevel.Moderate Then
                        'When moderate, we move the entity to layer 0.
                        EntObj.LayerId = ActDbs.LayerZero
                    ElseIf UseLev = SupExtDatabase.PurgeLevel.Aggressive Then
                        'When we are aggressive we erase the entity on our layers of interest.
                        'NOTE: This will provide more complete purge, but blocks may become unusable if specific elements within them are erased.
                        EntObj.Erase()
                    End If
                End If
            Next
        Next

        Dim AryObj As New ObjectIdCollection(OidLst.ToArray)
        ' Database.Purge removes from AryObj every id that is still referenced. Only the
        ' unreferenced layers remain to be erased.
        ActDbs.Purge(AryObj)

        For Each LayOid As ObjectId In AryObj
            Dim LayObj As LayerTableRecord = LayOid.GetObject(OpenMode.ForWrite)
            ' Removing erased layers from the result means the returned list holds exactly the
            ' given layers that survived.
            LayObj.Erase() : Purge.Remove(LayOid)
        Next

        'Any remaining original layers locked will be locked again.
        If LockLayers.Count > 0 Then
            For Each LayOid As ObjectId In LockLayers
                ' Layers erased above are skipped, so only surviving layers are locked again.
                If LayOid.IsErased Then Continue For
                Dim LayObj As LayerTableRecord = LayOid.GetObject(OpenMode.ForWrite, False)
                LayObj.IsLocked = True
            Next
        End If

    End Function

#End Region

#Region "GetObjects and Highlights"

    ''' <summary>
    ''' Gets all objects on a given layer.
    ''' </summary>
    ''' <param name="LayObj">Given layer</param>
    ''' <returns>List of ObjectId values.</returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetObjects(LayObj As LayerTableRecord) As List(Of ObjectId)

        GetObjects = New List(Of ObjectId)
        Dim SlcFlt As SelectionFilter
        Dim TypLst As New List(Of TypedValue)
        ' DxfCode.LayerName values are matched as wildcard patterns, so characters such as '*' or
        ' '#' in the layer name are escaped to match only this layer.
        TypLst.Add(New TypedValue(DxfCode.LayerName, EscWild(LayObj.Name)))
        SlcFlt = New SelectionFilter(TypLst.ToArray)
        ' SelectAll covers only entities the editor can select, not entities inside block
        ' definitions. Any status other than OK, including an empty result, leaves the list empty.
        Dim AllRes As PromptSelectionResult = ActEdt.SelectAll(SlcFlt)
        If AllRes.Status = PromptStatus.OK Then GetObjects.AddRange(AllRes.Value.GetObjectIds)

    End Function

    ''' <summary>
    ''' Escapes wildcard characters so the name is matched literally.
    ''' </summary>
    Public Function EscWild(Nam As String) As String
        Dim Sb As New System.Text.StringBuilder
        For Each Ch As Char In Nam
            If "#@.*?~[]-,`".IndexOf(Ch) >= 0 Then Sb.Append("`"c)
            Sb.Append(Ch)
        Next
        Return Sb.ToString
    End Function
    ''' <summary>
    ''' Highlights objects on given layer for visibility...
    ''' </summary>
    ''' <param name="LayObj">Given Layer to be highlighted.</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub Highlight(LayObj As LayerTableRecord)
        Dim tmpObj As Entity : For Each blkObj As Object In ActSpc()
            tmpObj = blkObj.GetObject(OpenMode.ForRead)
            ' Matching is by layer ObjectId rather than by name, so a renamed layer still matches.
            ' The highlight stays until Unhighlight is called.
            If tmpObj.LayerId = LayObj.ObjectId Then tmpObj.Highlight()
        Next
    End Sub

    ''' <summary>
    ''' Unhighlights objects on given layer
    ''' </summary>
    ''' <param name="LayObj">Given Layer to be unhighlighted.</param>
    <System.Runtime.CompilerServices.Extension>
    Public Sub Unhighlight(LayObj As LayerTableRecord)
        Dim tmpObj As Entity : For Each blkObj As Object In ActSpc()
            tmpObj = blkObj.GetObject(OpenMode.ForRead)
            If tmpObj.LayerId = LayObj.ObjectId Then tmpObj.Unhighlight()
        Next
    End Sub
#End Region

End Module
