' Purge routines for the object manager form, one per kind of named object: dimension styles,
' groups, layers, linetypes and materials. Each takes the database, the caller's open transaction,
' the ids picked for removal and a level, and returns the picked ids it did not erase. All but the
' group routine follow one order: move the database's current setting off a doomed object where it
' has one, reassign references at higher levels, call Database.Purge to drop ids still in use,
' then erase what is left. Nothing is committed here, so the caller's transaction decides whether
' the changes stand.
#Region "Imports directives"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports System.Array
Imports Autodesk.AutoCAD.EditorInput
Imports U = ToolPac.GenUtility
Imports Sw = ToolPac.GenSwitch
Imports Cv = ToolPac.GenConvert
Imports Un= ToolPac.GenUnit
Imports St = ToolPac.GenString
Imports Ed = ToolPac.EdmUtility
Imports Bm = ToolPac.VisBmap
Imports Ap = Autodesk.AutoCAD.Windows
Imports Pm = ToolPac.GenMath
Imports ToolPac.GenMenus

#End Region
Partial Public Class ObjManager    'all objects
    Inherits System.Windows.Forms.Form

#Region "Dimstyle purge"
    ''' <summary>
    ''' Removes dimension styles; at level 1 only unreferenced ones go, while above 1 dimensions
    ''' using a picked style are moved to Standard first so that style becomes purgeable.
    ''' </summary>
    Private Function DimStylePurgeX _
   (ByVal DatBas As Database, ByVal TrnAct As Transaction,
    ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) _
    As ObjectIdCollection
        ' The result starts from the picked ids, and every style erased below is removed from it,
        ' so what is returned is the picked styles still in use.
        Dim OidColPur As New ObjectIdCollection
        OidColPur = GenOther.OidCollectionCloneX(OidCol)
        Dim DimID As New ObjectId
        DimID = ObjectId.Null
        Dim DimStytbl As DimStyleTable = _
           DatBas.DimStyleTableId.GetObject(OpenMode.ForRead, False)
        ' Only a non-dependent style named Standard is taken; if none is found DimID stays
        ' ObjectId.Null.
        For Each DimStyOid As ObjectId In DimStytbl
            Dim DimRec As DimStyleTableRecord = TrnAct.GetObject(DimStyOid, OpenMode.ForRead)
            If Not DimRec.IsDependent Then
                If DimRec.Name = "Standard" Then
                    DimID = DimRec.ObjectId
                    Exit For
                End If
            End If
        Next
        ' The current dimension style counts as a reference, so it is switched to Standard before
        ' purging.
        If OidCol.Contains(DatBas.Dimstyle) Then DatBas.Dimstyle = DimID
        If UseLev > 1 Then
            Dim BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each BTR As ObjectId In BlkTbl
                ' The trailing True opens erased records and entities too, so erased dimensions
                ' are reassigned as well.
                Dim BtrRec As BlockTableRecord = TrnAct.GetObject(BTR, OpenMode.ForRead, False, True)
                For Each EntId As ObjectId In BtrRec
                    Dim Ent As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)
                    If TypeOf Ent Is Dimension Then
                        Dim Dim1 As Dimension = Ent
                        If OidCol.Contains(Dim1.DimensionStyle) Then
                            Dim1.UpgradeOpen()
                            Dim1.DimensionStyle = DimID
                        End If
                    End If
                Next
            Next
        End If
        ' Purge strips from OidCol every id still referenced, e.g. picked {A,B} with A used by a
        ' dimension at level 1 leaves {B}, B is erased and {A} is returned; at level 2 both are
        ' erased and nothing is returned.
        DatBas.Purge(OidCol)
        For Each Sid As ObjectId In OidCol
            Dim SRec As DimStyleTableRecord = TrnAct.GetObject(Sid, OpenMode.ForWrite)
            SRec.Erase()
            OidColPur.Remove(Sid)
        Next
        Return OidColPur
    End Function 'dimstyle purge

#End Region 'done
#Region "Group purge"
    ''' <summary>
    ''' Removes groups straight from the group dictionary without Database.Purge; level 2 erases
    ''' picked groups holding no entities, level 3 erases every picked group.
    ''' </summary>
    Private Function GroupPurge _
       (ByVal DatBas As Database, ByVal TrnAct As Transaction,
        ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) _
        As ObjectIdCollection
        Dim OidColPur As New ObjectIdCollection
        OidColPur = GenOther.OidCollectionCloneX(OidCol)
        Dim GroupDic As DBDictionary =
            TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead)
        For Each Record As DictionaryEntry In GroupDic
            Dim Delete2 As Boolean = False
            Dim Gr1 As Group = TrnAct.GetObject(Record.Value, OpenMode.ForRead)
            If OidCol.Contains(Gr1.ObjectId) Then
                ' Any other level, such as 1, leaves the group alone, so its id stays in the
                ' returned collection.
                Select Case UseLev
                    Case = 2 'if empty
                        If Gr1.NumEntities = 0 Then
                            Delete2 = True
                        End If
                    Case = 3 'all
                        Delete2 = True
                End Select
                If Delete2 Then
                    ' Taken out of the result before erasing, so only groups actually erased are
                    ' dropped.
                    OidColPur.Remove(Gr1.ObjectId)
                    Gr1.UpgradeOpen()
                    Gr1.Erase()
                End If
            End If
        Next
        Return OidColPur
    End Function
#End Region
#Region "Layer purge"
    ''' <summary>
    ''' Removes layers; level 1 erases only unreferenced layers, level 2 moves objects on picked
    ''' layers to layer 0, level 3 erases those objects, then whatever Purge allows is erased.
    ''' </summary>
    Private Function LayerPurge _
       (ByVal DatBas As Database, ByVal TrnAct As Transaction,
        ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) _
        As ObjectIdCollection
        ' The result is built by adding each picked id; erased layers are removed from it at the
        ' end.
        Dim OidColPur As New ObjectIdCollection
        For Each TOid As ObjectId In OidCol
            OidColPur.Add(TOid)
        Next
        Dim ObjDic As New Dictionary(Of ObjectId, ObjectIdCollection)
        ' The current layer cannot be purged, so layer 0 becomes current when it is picked.
        If OidCol.Contains(DatBas.Clayer) Then
            DatBas.Clayer = DatBas.LayerZero
        End If
        Dim ReLock As New List(Of ObjectId)
        ' Every selected layer is unlocked, whether or not it was locked. The ones that were locked
        ' and survive the purge are locked again at the end.
        Using Lt1 As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
            For Each Lid As ObjectId In Lt1
                ' Every layer is opened for write, picked or not, though only picked ones change.
                Dim Lyr1 As LayerTableRecord = TrnAct.GetObject(Lid, OpenMode.ForWrite, False)
                If OidCol.Contains(Lyr1.ObjectId) Then
                    If Lyr1.IsLocked Then ReLock.Add(Lyr1.ObjectId)
                    Lyr1.IsLocked = False
                End If
            Next
        End Using
        Dim Btab As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
        For Each BtrId As ObjectId In Btab
            Dim Btr As BlockTableRecord = TrnAct.GetObject(BtrId, OpenMode.ForRead, False, True)
            For Each EntId As ObjectId In Btr
                Using Ent As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)
                    ' Attribute references belong to their block reference rather than the block
                    ' table record, so they are reached through each reference's
                    ' AttributeCollection.
                    If TypeOf Ent Is BlockReference Then
                        Dim Blk As BlockReference = EntId.GetObject(OpenMode.ForRead, False, True)
                        If Blk.AttributeCollection.Count > 0 Then
                            For Each AId As ObjectId In Blk.AttributeCollection
                                Dim Att As AttributeReference =
                               TrnAct.GetObject(AId, OpenMode.ForRead, False, True)
                                If OidCol.Contains(Att.LayerId) Then
                                    If Not ObjDic.ContainsKey(Att.LayerId) Then
                                        ObjDic.Add(Att.LayerId, New ObjectIdCollection)
                                    End If
                                    ObjDic.Item(Att.LayerId).Add(Att.ObjectId)
                                    Att.UpgradeOpen()
                                    ' Level 2 moves the attribute to layer 0, level 3 erases it;
                                    ' at level 1 nothing changes, so the layer stays referenced.
                                    Select Case UseLev
                                        Case = 2
                                            Att.LayerId = DatBas.LayerZero
                                        Case = 3
                                            Att.Erase()
                                    End Select
                                End If
                            Next
                        End If
                    End If
                    ' Applies to every entity, block references included, after their attributes
                    ' are handled.
                    If OidCol.Contains(Ent.LayerId) Then
                        If Not ObjDic.ContainsKey(Ent.LayerId) Then
                            ObjDic.Add(Ent.LayerId, New ObjectIdCollection)
                        End If
                        ObjDic.Item(Ent.LayerId).Add(Ent.ObjectId)
                        Ent.UpgradeOpen()
                        Select Case UseLev
                            Case = 2
                                Ent.LayerId = DatBas.LayerZero
                            Case = 3
                                Ent.Erase()
                        End Select
                    End If
                End Using
            Next
        Next
        ' Purge leaves only layers no longer referenced; those are erased and dropped from the
        ' result.
        DatBas.Purge(OidCol)
        For Each Sid As ObjectId In OidCol
            Dim SRec As LayerTableRecord = TrnAct.GetObject(Sid, OpenMode.ForWrite)
            SRec.Erase()
            OidColPur.Remove(Sid)
        Next
        ' Layers erased above report IsErased, so only surviving layers that had been locked are
        ' locked again.
        If ReLock.Count > 0 Then
            For Each TOid As ObjectId In ReLock
                If Not TOid.IsErased Then
                    Dim Lyr1 As LayerTableRecord =
                    TrnAct.GetObject(TOid, OpenMode.ForWrite, False)
                    Lyr1.IsLocked = True
                End If
            Next
        End If
        Return OidColPur
    End Function 'Layer
#End Region 'done
#Region "Linetype purge"
    ''' <summary>
    ''' Removes linetypes; above level 1 every entity using a picked linetype is switched to
    ''' Continuous first.
    ''' </summary>
    Private Function LinetypePurge _
       (ByVal DatBas As Database, ByVal TrnAct As Transaction,
        ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) _
        As ObjectIdCollection
        Dim OidColPur As New ObjectIdCollection
        OidColPur = GenOther.OidCollectionCloneX(OidCol)
        Dim ContId As New ObjectId
        ContId = ObjectId.Null
        Dim TypeTabl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead, False)
        For Each LTOid As ObjectId In TypeTabl
            Dim LTRec As LinetypeTableRecord = _
               TrnAct.GetObject(LTOid, OpenMode.ForRead)
            ' Only a non-dependent Continuous linetype is used; without one ContId stays
            ' ObjectId.Null.
            If Not LTRec.IsDependent Then
                If LTRec.Name = "Continuous" Then
                    ContId = LTRec.ObjectId
                    Exit For
                End If
            End If
        Next
        ' The current linetype is switched to Continuous before purging so it does not block
        ' removal.
        If OidCol.Contains(DatBas.Celtype) Then DatBas.Celtype = ContId
        If UseLev > 1 Then
            Dim BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each BTR As ObjectId In BlkTbl
                Dim BtrRec As BlockTableRecord = TrnAct.GetObject(BTR, OpenMode.ForRead, False, True)
                For Each EntId As ObjectId In BtrRec
                    Dim Ent As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)
                    ' The check covers every entity in every block table record, erased ones
                    ' included.
                    If OidCol.Contains(Ent.LinetypeId) Then
                        Ent.UpgradeOpen()
                        Ent.LinetypeId = ContId
                    End If
                Next
            Next
        End If
        ' Purge keeps only unreferenced picked linetypes in OidCol, and each of those is erased
        ' and removed from the result.
        DatBas.Purge(OidCol)
        For Each Sid As ObjectId In OidCol
            Dim SRec As LinetypeTableRecord =
           TrnAct.GetObject(Sid, OpenMode.ForWrite)
            SRec.Erase()
            OidColPur.Remove(Sid)
        Next
        Return OidColPur
    End Function 'linetype
#End Region 'done
#Region "Material purge"
    ''' <summary>
    ''' Removes materials; above level 1 entities using a picked material are switched to the
    ''' material named ByLayer, then unreferenced ones are erased.
    ''' </summary>
    Private Function MaterialPurge _
       (ByVal DatBas As Database, ByVal TrnAct As Transaction,
        ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) _
        As ObjectIdCollection
        Dim OidColPur As New ObjectIdCollection
        For Each TOid As ObjectId In OidCol
            OidColPur.Add(TOid)
        Next
        Dim Mlid As New ObjectId
        Mlid = ObjectId.Null
        Dim MatDic As DBDictionary = TrnAct.GetObject(DatBas.MaterialDictionaryId, OpenMode.ForRead)
        ' The dictionary is searched by name; if no ByLayer material exists Mlid stays
        ' ObjectId.Null.
        For Each MatRec As DictionaryEntry In MatDic
            Dim Ml1 As Material = TrnAct.GetObject(MatRec.Value, OpenMode.ForRead)
            If Ml1.Name = "ByLayer" Then
                Mlid = Ml1.ObjectId
                Exit For
            End If
        Next
        ' Unlike the other routines, no current setting is reset here before purging.
        If UseLev > 1 Then
            Dim BlkTbl As BlockTable =
                TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each BTR As ObjectId In BlkTbl
                Dim BtrRec As BlockTableRecord =
                    TrnAct.GetObject(BTR, OpenMode.ForRead, False, True)
                For Each EntId As ObjectId In BtrRec
                    Dim Ent As Entity = TrnAct.GetObject(EntId, OpenMode.ForRead, False, True)
                    If OidCol.Contains(Ent.MaterialId) Then
                        Ent.UpgradeOpen()
                        Ent.MaterialId = Mlid
                    End If
                Next
            Next
        End If
        ' Purge drops materials still referenced; the rest are erased, so the returned ids are the
        ' picked materials that stayed in use.
        DatBas.Purge(OidCol)
        For Each Sid As ObjectId In OidCol
            Dim SRec As Material =
                TrnAct.GetObject(Sid, OpenMode.ForWrite)
            SRec.Erase()
            OidColPur.Remove(Sid)
        Next
        Return OidColPur
    End Function 'material
#End Region 'done

End Class
