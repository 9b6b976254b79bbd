Imports System.Collections.Generic
Imports IntelliCAD.ApplicationServices
Public Module SupExtLayer
    ''' <summary>
    ''' Group code 8 filters by layer name, so the match is by name, not by ObjectId. Any non-OK
    ''' selection status yields an empty list rather than an exception.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetObjects(ByVal LayObj As Teigha.DatabaseServices.LayerTableRecord) As List(Of Teigha.DatabaseServices.ObjectId)
        GetObjects = New List(Of Teigha.DatabaseServices.ObjectId)

        '1. Create the filter criteria
        '----------------------------------
        Dim flt As New System.Collections.Generic.List(Of Teigha.DatabaseServices.TypedValue)
        flt.Add(New Teigha.DatabaseServices.TypedValue(8, LayObj.Name))
        Dim fltr As New IntelliCAD.EditorInput.SelectionFilter(flt.ToArray)

        '2. Get the selection using the editor's SelectAll
        '-----------------------------------------------------------
        Dim selRes As IntelliCAD.EditorInput.PromptSelectionResult = ActEdt.SelectAll(fltr)

        '3. Return All the Results
        '-------------------------------
        ' If the result was not OK (something went wrong) then return an empty list
        ' If the result was OK then add the selected objects to the list and return
        '------------------------------------------------------
        If selRes.Status <> IntelliCAD.EditorInput.PromptStatus.OK Then Exit Function
        GetObjects.AddRange(selRes.Value.GetObjectIds)

    End Function

    ''' <summary>
    ''' Only entities yielded by ActSpc() are examined, and layers are matched by ObjectId. The
    ''' entities are opened ForRead only.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub Highlight(ByVal LayObj As Teigha.DatabaseServices.LayerTableRecord)
        '-----------------------------------------------------------
        'Purpose: highlight all objects in a particular layer
        'Inputs: LayObj
        'Outputs: none
        '-------------------------------------------------------------

        'loop through each element associated with the layer
        '-----------------------------------------------------------
        For Each BlkEnt In ActSpc()

            'cast the block entity as an entity type
            '------------------------------------------
            Dim EntObj As Teigha.DatabaseServices.Entity = BlkEnt.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)

            'check the layer identifier of the entity for a match, and 
            ' highlight the object as necessary
            '----------------------------------------------------------------
            If EntObj.LayerId = LayObj.ObjectId Then EntObj.Highlight()

        Next
    End Sub

    ''' <summary>
    ''' This scans the same set as Highlight, so it reverses exactly what Highlight marked.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub Unhighlight(ByVal LayObj As Teigha.DatabaseServices.LayerTableRecord)
        '-----------------------------------------------------------
        'Purpose: unhighlight all objects in a particular layer
        'Inputs: LayObj
        'Outputs: none
        '-------------------------------------------------------------

        'loop through each element associated with the layer
        '-----------------------------------------------------------
        For Each BlkEnt In ActSpc()

            'cast the block entity as an entity type
            '------------------------------------------
            Dim EntObj As Teigha.DatabaseServices.Entity = BlkEnt.GetObject(Teigha.DatabaseServices.OpenMode.ForRead)

            'check the layer identifier of the entity for a match, and 
            ' unhighlight the object as necessary
            '----------------------------------------------------------------
            If EntObj.LayerId = LayObj.ObjectId Then EntObj.Unhighlight()
        Next
    End Sub
    ''' <summary>
    ''' If OidLst is Nothing, every layer is a candidate. The current layer is switched to layer
    ''' zero first, because a current layer cannot be erased. The returned list ends up holding only
    ''' the candidates that were not erased.
    ''' </summary>
    Public Function Purge(ByRef LayTbl As Teigha.DatabaseServices.LayerTable,
                          ByVal UseLev As SupExtDatabase.PurgeLevel,
                          Optional ByVal OidLst As List(Of Teigha.DatabaseServices.ObjectId) = Nothing) As List(Of Teigha.DatabaseServices.ObjectId)
        Purge = New List(Of Teigha.DatabaseServices.ObjectId)

        '1. Verify all of the Objects in the drawing if no object list exists
        '------------------------------------------------------------------------
        If (OidLst Is Nothing) Then

            'initialize the object list
            '-------------------------------
            OidLst = New List(Of Teigha.DatabaseServices.ObjectId)

            'loop through the layers in the drawing database
            '-----------------------------------------------------
            For Each LayOid In LayTbl

                'add the object identifier to the list
                '-------------------------------------------
                OidLst.Add(LayOid)
            Next

        End If

        '2. Add the Object in the Database to the Purge List
        '------------------------------------------------------
        For Each Oid In OidLst

            'add the layer identifier to the purge list
            '--------------------------------------------
            Purge.Add(Oid)
        Next

        '3. Get the Layer Associated with the Objects in the Database
        '-----------------------------------------------------------------
        Dim LayDic As New Dictionary(Of Teigha.DatabaseServices.ObjectId,
                                       Teigha.DatabaseServices.ObjectIdCollection)

        '3b. Reset the Current Layer and Unlock the Layers in the Purge List
        '---------------------------------------------------------------------------------

        'make layer zero current if the current layer is in the purge list
        '---------------------------------------------
        If OidLst.Contains(ActDbs.Clayer) Then ActDbs.Clayer = ActDbs.LayerZero

        ' Candidate layers are unlocked before any entity is upgraded for write, because entities
        ' on locked layers cannot be modified. Their ids are kept so the lock can be restored in
        ' step 6.
        Dim LayLck As New List(Of Teigha.DatabaseServices.ObjectId)
        For Each LayOid In LayTbl
            Dim LayHnd As Teigha.DatabaseServices.LayerTableRecord = LayOid.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite, False)
            If OidLst.Contains(LayHnd.ObjectId) AndAlso LayHnd.IsLocked Then
                LayLck.Add(LayHnd.ObjectId)
                LayHnd.IsLocked = False
            End If
        Next

        '3c1. Verify the Layer Associated with the Entities in the Drawing
        '----------------------------------------------------------------------------
        Dim BlkTbl As Teigha.DatabaseServices.BlockTable = ActDbs.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead, False)
        ' The block table includes the layout spaces and every block definition, so entities
        ' inside definitions are moved or erased too.
        For Each BlkOid As Teigha.DatabaseServices.ObjectId In BlkTbl
            Dim BtrHnd As Teigha.DatabaseServices.BlockTableRecord = BlkOid.GetObject(Teigha.DatabaseServices.OpenMode.ForRead, False, True)

            '3c2. Loop through the Objects in the Element in the Drawing
            '---------------------------------------------------------------------
            For Each BtrOid As Teigha.DatabaseServices.ObjectId In BtrHnd
                ' Passing True opens entities even on locked layers, which covers layers that are
                ' not candidates.
                Dim BtrEnt As Teigha.DatabaseServices.Entity = BtrOid.GetObject(Teigha.DatabaseServices.OpenMode.ForRead, False, True)

                '3c3. Check Entities of Block References for Attributes
                '---------------------------------------------------------------------
                If TypeOf BtrEnt Is Teigha.DatabaseServices.BlockReference Then
                    Dim BrfHnd As Teigha.DatabaseServices.BlockReference = BtrOid.GetObject(Teigha.DatabaseServices.OpenMode.ForRead, False, True)
                    ' Attributes carry their own layer and are not yielded by the record
                    ' iteration, so they are checked separately.
                    If BrfHnd.AttributeCollection.Count > 0 Then
                        For Each AttOid As Object In BrfHnd.AttributeCollection
                            Dim AttHnd As Teigha.DatabaseServices.AttributeReference = CType(AttOid, Teigha.DatabaseServices.ObjectId).GetObject(Teigha.DatabaseServices.OpenMode.ForRead, False, True)
                            If OidLst.Contains(AttHnd.LayerId) Then
                                If Not (LayDic.ContainsKey(AttHnd.LayerId)) Then LayDic.Add(AttHnd.LayerId, New Teigha.DatabaseServices.ObjectIdCollection)
                                LayDic.Item(AttHnd.LayerId).Add(AttHnd.ObjectId)
                                AttHnd.UpgradeOpen()
                                ' Moderate moves the entity to layer zero, and Aggressive erases
                                ' it. Any other level leaves it in place, so its layer stays
                                ' referenced and Purge keeps the layer.
                                If UseLev = SupExtDatabase.PurgeLevel.Moderate Then
                                    AttHnd.LayerId = ActDbs.LayerZero
                                ElseIf UseLev = SupExtDatabase.PurgeLevel.Aggressive Then
                                    AttHnd.Erase()
                                End If
                            End If
                        Next
                    End If
                End If

                '3c4. Check the Layer of the Entity Object
                '--------------------------------------------------
                If OidLst.Contains(BtrEnt.LayerId) Then
                    If Not (LayDic.ContainsKey(BtrEnt.LayerId)) Then LayDic.Add(BtrEnt.LayerId, New Teigha.DatabaseServices.ObjectIdCollection)
                    LayDic.Item(BtrEnt.LayerId).Add(BtrOid)
                    BtrEnt.UpgradeOpen()
                    If UseLev = SupExtDatabase.PurgeLevel.Moderate Then
                        BtrEnt.LayerId = ActDbs.LayerZero
                    ElseIf UseLev = SupExtDatabase.PurgeLevel.Aggressive Then
                        BtrEnt.Erase()
                    End If
                End If
            Next
        Next
        '3d.    Convert the List to an Object Id Collection
        '----------------------------------------------------
        Dim OidCol As New Teigha.DatabaseServices.ObjectIdCollection(OidLst.ToArray)

        '4.  Purge the Layers in the Purge Collection
        '--------------------------------------------------
        ActDbs.Purge(OidCol)

        '5. Delete the Purgeable Objects from the Database
        '-----------------------------------------------------
        For Each Oid As Teigha.DatabaseServices.ObjectId In OidCol
            ' ActDbs.Purge has stripped from OidCol every id that is still referenced, so only
            ' unreferenced layers are erased and removed from the result.
            Dim LayOid As Teigha.DatabaseServices.LayerTableRecord = Oid.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite)
            LayOid.Erase()
            Purge.Remove(Oid)
        Next

        '6. Return Locked Layers to their Original State, if they Exist
        '------------------------------------------------------------------
        If LayLck.Count > 0 Then
            For Each LayOid In LayLck
                ' Layers erased in step 5 are skipped, so only surviving layers are locked again.
                If Not LayOid.IsErased Then
                    Dim LayHnd As Teigha.DatabaseServices.LayerTableRecord = LayOid.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite, False)
                    LayHnd.IsLocked = True
                End If
            Next
        End If

    End Function
End Module
