Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.Geometry

Public Module SupExtLayer

    ''' <summary>
    ''' Get all ObjectId within that layer
    ''' </summary>
    ''' <param name="LayObj"> The layer table record</param>
    ''' <returns>List of ObjectId within that layer </returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetObjects(ByVal LayObj As LayerTableRecord) As List(Of ObjectId)
        Dim ObjLst As New List(Of ObjectId)
        Dim FilLst As New List(Of TypedValue)
        ' Layer-name filter values are wildcard patterns, so characters such as * or # in the
        ' name are escaped to match only this layer.
        FilLst.Add(New TypedValue(DxfCode.LayerName, EscWld(LayObj.Name)))
        Dim Filter As New SelectionFilter(FilLst.ToArray())
        Dim Rslt As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(Filter)
        ' When nothing matches, SelectAll does not return OK, so the list comes back empty.
        If Rslt.Status = PromptStatus.OK Then
            ObjLst.AddRange(Rslt.Value.GetObjectIds())
        End If
        Return ObjLst
    End Function
    Private Function EscWld(ByVal Txt As String) As String
        Dim Sb As New System.Text.StringBuilder()
        For Each Ch As Char In Txt
            If "#@.*?~[]-,`".IndexOf(Ch) >= 0 Then Sb.Append("`"c)
            Sb.Append(Ch)
        Next
        Return Sb.ToString()
    End Function
    ''' <summary>
    ''' Highlights a code layer object...
    ''' </summary>
    ''' <param name="LayObj">The layer whose objects are to be highlighted</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Highlight(ByVal LayObj As LayerTableRecord)
        ' Only the current space is scanned, so entities on the layer in other layouts or inside
        ' block definitions are not highlighted.
        For Each ObjId As ObjectId In SupExtEditor.ActSpc()
            Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForRead)
            If CurEnt.LayerId = LayObj.ObjectId Then
                CurEnt.Highlight()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Remove the highlight from a code layer object...
    ''' </summary>
    ''' <param name="LayObj">The layer whose object highlights are to be removed</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Unhighlight(ByVal LayObj As LayerTableRecord)
        ' This scans the same current space as Highlight, so the two calls pair up.
        For Each ObjId As ObjectId In SupExtEditor.ActSpc()
            Dim CurEnt As Entity = ObjId.GetObject(OpenMode.ForRead)
            If CurEnt.LayerId = LayObj.ObjectId Then
                CurEnt.Unhighlight()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Deletes the layers and objects on those layers and keeps reference to the layers
    ''' so that they can be recreated if there are references to layers in the XData or XRecords or
    ''' component objects...
    ''' </summary>
    ''' <param name="LayTbl">The layer table</param>
    ''' <param name="UseLev">The purge level that determines how rigorous the process is...</param>
    ''' <param name="OidLst">The list of layer object Ids</param>
    ''' <returns>List of objects ids that were erased...</returns>
    ''' <remarks>This process will NOT delete layers with external dependencies...</remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Purge(ByRef LayTbl As LayerTable, ByVal UseLev As SupExtDatabase.PurgeLevel, Optional ByVal OidLst As List(Of ObjectId) = Nothing) As List(Of ObjectId)
        ' The result starts with every requested layer. Layers erased below are taken out, so the
        ' returned list holds the requested layers that remain.
        Purge = New List(Of ObjectId)
        If OidLst Is Nothing Then
            OidLst = New List(Of ObjectId)
            For Each Oid As ObjectId In LayTbl
                OidLst.Add(Oid)
            Next
        End If
        For Each Oid As ObjectId In OidLst
            Purge.Add(Oid)
        Next
        Dim LayObjKey As New Dictionary(Of ObjectId, ObjectIdCollection)
        Dim LayLocLst As New List(Of ObjectId)
        ' Do we have a layer to purge that we are using?   If so reset the current layer
        ' to layer zero...
        If OidLst.Contains(SupExtDatabase.ActDbs().Clayer) Then
            SupExtDatabase.ActDbs().Clayer = SupExtDatabase.ActDbs().LayerZero
        End If
        ' Unlock layers such that we can access all entities and then keep a list of the
        ' unlocked layers
        For Each LayOid As ObjectId In LayTbl
            ' Entities on locked layers cannot be changed, so each requested layer is unlocked
            ' before the scan. LayLocLst holds only the requested layers that were locked.
            Dim LayTblRcd As LayerTableRecord = LayOid.GetObject(OpenMode.ForWrite, False)
            If OidLst.Contains(LayTblRcd.ObjectId) Then
                If LayTblRcd.IsLocked Then LayLocLst.Add(LayTblRcd.ObjectId)
                LayTblRcd.IsLocked = False
            End If
        Next
        Dim BlkTbl As BlockTable = SupExtDatabase.ActDbs().BlockTableId.GetObject(OpenMode.ForRead, False)
        ' Every block table record is walked, so model space, paper space layouts and block
        ' definitions are all covered.
        For Each BlkOid As ObjectId In BlkTbl
            Dim BlkRcd As BlockTableRecord = BlkOid.GetObject(OpenMode.ForRead, False, True)
            For Each ObjOid As ObjectId In BlkRcd
                Dim CurEnt As Entity = ObjOid.GetObject(OpenMode.ForRead, False, True)
                ' The entity may be an attribute reference that has an object Id of an attribute...
                ' If the block reference blick attribute is assigned to a locked layer we need to
                ' remove it and reassign the objects attributes so that we can erase the layer...
                If TypeOf (CurEnt) Is BlockReference Then
                    Dim BlkRef As BlockReference = ObjOid.GetObject(OpenMode.ForRead, False, True)
                    ' Attribute references are owned by the block reference, not the block table
                    ' record, so the outer loop never reaches them and they are handled here.
                    If BlkRef.AttributeCollection.Count > 0 Then
                        For Each AttObj In BlkRef.AttributeCollection
                            Dim AttRefId As ObjectId = AttObj
                            Dim AttRef As AttributeReference = AttRefId.GetObject(OpenMode.ForRead, False, True)
                            If OidLst.Contains(AttRef.LayerId) Then
                                If Not LayObjKey.ContainsKey(AttRef.LayerId) Then
                                    LayObjKey.Add(AttRef.LayerId, New ObjectIdCollection)
                                End If
                                LayObjKey(AttRef.LayerId).Add(AttRef.ObjectId)
                                AttRef.UpgradeOpen()
                                ' If the level is moderate, we dont remove the object, but set the
                                ' layer to zero.  If the level is aggressive we actually erase the
                                ' attributes.
                                If UseLev = SupExtDatabase.PurgeLevel.Moderate Then
                                    AttRef.LayerId = SupExtDatabase.ActDbs().LayerZero
                                ElseIf UseLev = SupExtDatabase.PurgeLevel.Aggressive Then
                                    AttRef.Erase()
                                End If
                            End If
                        Next
                    End If
                End If
                ' Regardles of the result of the process for attrubute, keep track of the
                ' attribute Id in the collection by layer key that will allow the
                ' iLogic to recreate those objects on those layers if necessary...
                If OidLst.Contains(CurEnt.LayerId) Then
                    If Not LayObjKey.ContainsKey(CurEnt.LayerId) Then
                        LayObjKey.Add(CurEnt.LayerId, New ObjectIdCollection)
                    End If
                    LayObjKey(CurEnt.LayerId).Add(CurEnt.ObjectId)
                    ' Change the entity layer to zero...
                    CurEnt.UpgradeOpen()
                    ' If the level is moderate, we dont remove the object, but set the
                    ' layer to zero.
                    If UseLev = SupExtDatabase.PurgeLevel.Moderate Then
                        CurEnt.LayerId = SupExtDatabase.ActDbs().LayerZero
                    ElseIf UseLev = SupExtDatabase.PurgeLevel.Aggressive Then
                        CurEnt.Erase()
                    End If
                End If
            Next
        Next
        Dim Oidc As New ObjectIdCollection(OidLst.ToArray)
        ' Database.Purge removes from the collection every id that is still referenced. Only the
        ' ids left are erased and dropped from the result.
        SupExtDatabase.ActDbs.Purge(Oidc)
        For Each Oid As ObjectId In Oidc
            Dim LayObj As LayerTableRecord = Oid.GetObject(OpenMode.ForWrite)
            LayObj.Erase()
            Purge.Remove(Oid)
        Next
        ' If we had to unlock a currently locked layer we need to re-lock...
        If LayLocLst.Count > 0 Then
            For Each Oid As ObjectId In LayLocLst
                ' Opening an erased layer with openErased False fails, so purged layers are
                ' skipped. Every originally locked layer that remains is locked again.
                If Not Oid.IsErased Then
                    Dim LayObj As LayerTableRecord = Oid.GetObject(OpenMode.ForWrite, False)
                    LayObj.IsLocked = True
                End If
            Next
        End If
        Return Purge
    End Function

End Module
