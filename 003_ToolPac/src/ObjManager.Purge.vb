' Purges dimension styles, groups, layers, linetypes and materials from an AutoCAD database inside
' the caller's transaction. Each function takes the candidate ids and a usage level, and returns
' the ids it could not remove. Apart from groups, each function runs the same steps. It may move a
' database current setting off a candidate, then may retarget or erase the entities in every block
' table record that still use a candidate. Database.Purge then drops the ids that are still
' referenced, and what is left is erased. At level 1 the references are left alone, so only
' unreferenced items go.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

#Region "Dim Style purge"

    'Returns the Dim Style ids that were not purged
    Private Function DimStylePurgeX(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        ' BakColX starts with every candidate and loses each id as it is erased, so it ends as the
        ' not-purged set. For example, take candidates {A, B} where A is still used by a dimension
        ' at level 1. Purge leaves only B in OidCol, B is erased, and {A} is returned.
        Dim BakColX As ObjectIdCollection = GenOther.OidCollectionCloneX(OidCol)

        'get default Dim Style id
        Dim StdOid As ObjectId = ObjectId.Null
        ' Looks for the non-dependent "Standard" style, which becomes the replacement for the
        ' current style and for dimensions that use a candidate.
        Dim DimStyleTab As DimStyleTable = DatBas.DimStyleTableId.GetObject(OpenMode.ForRead, False)
        For Each DimStyleOid As ObjectId In DimStyleTab
            Dim DimStyleTabRec As DimStyleTableRecord = TrnAct.GetObject(DimStyleOid, OpenMode.ForRead)
            If DimStyleTabRec.IsDependent = False Then
                If DimStyleTabRec.Name = "Standard" Then
                    StdOid = DimStyleTabRec.ObjectId
                    Exit For
                End If
            End If
        Next
        ' The current dimension style is switched first, because a current style counts as in use
        ' and Purge would hold it back.
        If OidCol.Contains(DatBas.Dimstyle) = True Then DatBas.Dimstyle = StdOid

        'remove the reference to the to-be-purged style:
        If UseLev > 1 Then
            Dim BlkTab As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each BtrOid As ObjectId In BlkTab
                ' The fourth argument true force-opens objects on locked layers, so dimensions
                ' there can also be upgraded and reassigned.
                Dim Btr As BlockTableRecord = TrnAct.GetObject(BtrOid, OpenMode.ForRead, False, True)
                For Each EntId As ObjectId In Btr
                    Dim Ent As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)
                    If TypeOf Ent Is Dimension Then
                        Dim Dim1 As Dimension = Ent
                        If OidCol.Contains(Dim1.DimensionStyle) = True Then
                            Dim1.UpgradeOpen()
                            Dim1.DimensionStyle = StdOid
                        End If
                    End If
                Next
            Next
        End If

        'do the purge:
        DatBas.Purge(OidCol)

        'erase the purged Dim Styles
        For Each DimStyleOid As ObjectId In OidCol
            ' After Purge, OidCol holds only ids that nothing references, so each can be opened
            ' for write and erased.
            Dim DimStyleRec As DimStyleTableRecord = TrnAct.GetObject(DimStyleOid, OpenMode.ForWrite)
            DimStyleRec.Erase()
            BakColX.Remove(DimStyleOid)
        Next DimStyleOid

        Return BakColX
    End Function
#End Region
#Region "Group purge"
    ''' <summary>
    ''' Groups are not passed to Database.Purge, so the level alone decides. Level 2 erases only
    ''' empty listed groups, and level 3 erases every listed group. Any other level erases nothing
    ''' and returns all ids.
    ''' </summary>
    Private Function GroupPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        'Returns the group ids that were not purged
        Dim BakColX As ObjectIdCollection = GenOther.OidCollectionCloneX(OidCol)

        Dim GrpDic As DBDictionary = TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)

        For Each GrpOid As DictionaryEntry In GrpDic
            Dim PurgeDo As Boolean = False
            ' GrpOid.Value is the object id of the group stored under that dictionary entry.
            Dim Grp As Group = TrnAct.GetObject(GrpOid.Value, OpenMode.ForRead)
            If OidCol.Contains(Grp.ObjectId) = True Then
                Select Case UseLev
                    Case 2  'groups without entites
                        If Grp.NumEntities = 0 Then : PurgeDo = True
                        End If
                    Case 3  'all groups
                        PurgeDo = True
                End Select
            End If

            If PurgeDo = True Then
                BakColX.Remove(Grp.ObjectId)
                ' The group was opened for read, so it must be upgraded before Erase.
                Grp.UpgradeOpen()
                Grp.Erase()
            End If
        Next

        Return BakColX
    End Function
#End Region
#Region "Layer purge"

    Private Function LayerPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        ' Copies every candidate layer id, then removes each id as its layer is erased, leaving
        ' the not-purged layers.
        Dim BakColX As New ObjectIdCollection
        For Each LayOid As ObjectId In OidCol
            BakColX.Add(LayOid)
        Next
        ' Maps each candidate layer id to the attributes and entities found on it during the
        ' entity scan.
        Dim PurgedLayersWithXattrs As New Dictionary(Of ObjectId, ObjectIdCollection)
        ' The current layer is moved to layer 0 so it no longer holds a reference to a candidate.
        If OidCol.Contains(DatBas.Clayer) = True Then DatBas.Clayer = DatBas.LayerZero
        'unlock layers
        Dim LayLockLi As New List(Of ObjectId)
        Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
        Try
            For Each LayOid As ObjectId In LayTab
                Dim LayTabRec As LayerTableRecord = TrnAct.GetObject(LayOid, OpenMode.ForWrite, False)
                If OidCol.Contains(LayTabRec.ObjectId) = True Then
                    If LayTabRec.IsLocked = True Then LayLockLi.Add(LayTabRec.ObjectId)
                    ' Entities on a locked layer cannot be changed or erased, so the listed layers
                    ' are unlocked and those that were locked are relocked at the end.
                    LayTabRec.IsLocked = False
                End If
            Next
        Finally : LayTab.Dispose()
        End Try

        ' Scans every block table record, including model and paper space, for entities on
        ' candidate layers.
        Dim BlkTab As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
        For Each BtrOid In BlkTab
            Dim Btr As BlockTableRecord = TrnAct.GetObject(BtrOid, OpenMode.ForRead, False, True)
            For Each EntId In Btr
                ' Opened with erased objects excluded and locked-layer objects force-opened.
                Dim Ent As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)
                Try
                    'it may have attributes

                    If TypeOf Ent Is BlockReference Then
                        Dim Blk As BlockReference = EntId.GetObject(OpenMode.ForRead, False, True)

                        ' Attribute references belong to the block reference, not to the block
                        ' table record, so the entity loop alone would never reach them.
                        If Blk.AttributeCollection.Count > 0 Then
                            'it is a block that has attributes = a document-specific block 
                            For Each AttrId As ObjectId In Blk.AttributeCollection
                                Dim Attr As AttributeReference = TrnAct.GetObject(AttrId, OpenMode.ForRead, False, True)
                                If OidCol.Contains(Attr.LayerId) Then
                                    If PurgedLayersWithXattrs.ContainsKey(Attr.LayerId) = False Then
                                        PurgedLayersWithXattrs.Add(Attr.LayerId, New ObjectIdCollection)
                                    End If
                                    PurgedLayersWithXattrs(Attr.LayerId).Add(Attr.ObjectId)
                                    Attr.UpgradeOpen()
                                    ' Level 2 moves the attribute to layer 0 and level 3 erases
                                    ' it. Level 1 only records it, so its reference stays and
                                    ' Purge keeps that layer.
                                    If UseLev = 2 Then
                                        Attr.LayerId = DatBas.LayerZero
                                    ElseIf UseLev = 3 Then
                                        Attr.Erase()
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' The entity itself is handled the same way as its attributes: moved to layer
                    ' 0 at level 2, erased at level 3, left in place at level 1.
                    If OidCol.Contains(Ent.LayerId) Then
                        If PurgedLayersWithXattrs.ContainsKey(Ent.LayerId) = False Then
                            PurgedLayersWithXattrs.Add(Ent.LayerId, New ObjectIdCollection)
                        End If
                        PurgedLayersWithXattrs(Ent.LayerId).Add(Ent.ObjectId)
                        Ent.UpgradeOpen()
                        If UseLev = 2 Then
                            Ent.LayerId = DatBas.LayerZero
                        ElseIf UseLev = 3 Then
                            Ent.Erase()
                        End If
                    End If
                Finally : Ent.Dispose()
                End Try
            Next EntId
        Next BtrOid

        'Do the purge :
        DatBas.Purge(OidCol)

        ' Only layers that Purge left in OidCol reach this loop, and each one is erased and
        ' dropped from BakColX.
        For Each LayOid In OidCol
            Dim LayTabRec As LayerTableRecord = TrnAct.GetObject(LayOid, OpenMode.ForWrite)
            LayTabRec.Erase()
            BakColX.Remove(LayOid)
        Next LayOid

        If LayLockLi.Count > 0 Then
            For Each LayOid In LayLockLi
                ' Layers erased above are skipped, so only locked layers that Purge kept are
                ' locked again. For example, take locked layers L1 and L2 at level 1 where L1
                ' still holds entities: L2 is erased and L1 is relocked.
                If LayOid.IsErased Then Continue For
                Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayOid, OpenMode.ForWrite, False)
                LayRec.IsLocked = True
            Next
        End If

        Return BakColX
    End Function
#End Region
#Region "Linetype purge"

    Private Function LinetypePurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        ' Holds every candidate linetype, shrinking to the not-purged ones as linetypes are
        ' erased.
        Dim BakColX As ObjectIdCollection = GenOther.OidCollectionCloneX(OidCol)

        'get default LT id
        Dim ContLinetypeId As ObjectId = ObjectId.Null
        ' Looks for the non-dependent "Continuous" linetype, which replaces the current linetype
        ' and the candidate linetypes on entities.
        Dim LinetypeTab As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead, False)
        For Each LtyOid As ObjectId In LinetypeTab
            Dim LinetypeTableRec As LinetypeTableRecord = TrnAct.GetObject(LtyOid, OpenMode.ForRead)
            If LinetypeTableRec.IsDependent = False Then
                If LinetypeTableRec.Name = "Continuous" Then
                    ContLinetypeId = LinetypeTableRec.ObjectId
                    Exit For
                End If
            End If
        Next LtyOid
        ' A current linetype counts as in use, so it is moved off a candidate before Purge runs.
        If OidCol.Contains(DatBas.Celtype) = True Then DatBas.Celtype = ContLinetypeId

        'remove the reference to the to-be-purged linetype:
        If UseLev > 1 Then
            Dim BlkTab As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each BtrOid As ObjectId In BlkTab
                Dim Btr As BlockTableRecord = TrnAct.GetObject(BtrOid, OpenMode.ForRead, False, True)
                For Each EntId As ObjectId In Btr
                    Dim Ent As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)

                    ' At level 2 or higher, each entity with a candidate linetype is switched to
                    ' Continuous, which frees that linetype for Purge.
                    If OidCol.Contains(Ent.LinetypeId) = True Then
                        Ent.UpgradeOpen()
                        Ent.LinetypeId = ContLinetypeId
                    End If
                Next
            Next
        End If

        ' Purge removes from OidCol every linetype that is still referenced, so those stay in the
        ' returned set.
        DatBas.Purge(OidCol)

        For Each LtyOid As ObjectId In OidCol
            Dim LinetypeTableRec As LinetypeTableRecord = TrnAct.GetObject(LtyOid, OpenMode.ForWrite)
            LinetypeTableRec.Erase()
            BakColX.Remove(LtyOid)
        Next LtyOid

        Return BakColX
    End Function
#End Region
#Region "Material purge"

    Private Function MaterialPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        ' Copies each candidate material id, then removes each one as it is erased, leaving the
        ' materials that could not be purged.
        Dim BakColX As New ObjectIdCollection
        For Each MatOid As ObjectId In OidCol
            BakColX.Add(MatOid)
        Next

        'ByLayer material id
        Dim ByLayerMatOid As ObjectId = ObjectId.Null

        ' The "ByLayer" material is looked up by name in the material dictionary and serves as the
        ' replacement for candidate materials.
        Dim MatDictio As DBDictionary = TrnAct.GetObject(DatBas.MaterialDictionaryId, OpenMode.ForRead)
        For Each MatDictEntr As DictionaryEntry In MatDictio
            Dim OneMat As Material = TrnAct.GetObject(MatDictEntr.Value, OpenMode.ForRead)
            If OneMat.Name = "ByLayer" Then
                ByLayerMatOid = OneMat.ObjectId
                Exit For
            End If
        Next

        'if user wants to reset material references then :
        If UseLev > 1 Then
            Dim BlkTab As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each BtrOid As ObjectId In BlkTab
                Dim Btr As BlockTableRecord = TrnAct.GetObject(BtrOid, OpenMode.ForRead, False, True)
                For Each EntId As ObjectId In Btr
                    Dim Ent As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)
                    ' At level 2 or higher, entities that use a candidate material are reset to
                    ' ByLayer. No current-material setting is changed here.
                    If OidCol.Contains(Ent.MaterialId) = True Then
                        Ent.UpgradeOpen()
                        Ent.MaterialId = ByLayerMatOid
                    End If
                Next
            Next
        End If


        'Do the purge :
        DatBas.Purge(OidCol)

        ' Only materials left in OidCol after Purge are erased, and each is dropped from BakColX.
        For Each MatOid As ObjectId In OidCol
            Dim ThisMaterial As Material = TrnAct.GetObject(MatOid, OpenMode.ForWrite)
            ThisMaterial.Erase()
            BakColX.Remove(MatOid)
        Next

        Return BakColX
    End Function
#End Region


End Class
