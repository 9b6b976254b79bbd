' Purges chosen dimension styles, groups, layers, linetypes, materials and raster image
' definitions from a drawing database, all inside the transaction the caller passes in. Each
' function takes the ids chosen for purging and a level. Above level 1, most of them first move
' entities that use a chosen record to a fallback record, or erase those entities. They then let
' Database.Purge drop any id that is still referenced, and erase the rest. Each function returns a
' copy of the input ids minus the ones it erased, so the caller gets back what stayed. Nothing is
' final until the caller commits the transaction.
Imports BricsNeto
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.Colors
Imports CadApp = Bricscad.ApplicationServices.Application
Imports System.Text.RegularExpressions
Imports CADLib.Constants
Imports GenLib.FileFolder
Imports AddProperty.PropertyAdder
Imports System.ComponentModel
Imports GenLib.CheckDxfEntity
Imports GenLib.ExtCol
Imports GenLib.GenFile
Imports WinForms = System.Windows.Forms
Imports System.Collections.Generic
Imports Bricscad.Runtime
Imports Teigha.TV
Imports GenLib
Imports GeneralToolPac
Imports GeneralGUI

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

#Region " Declarations "

#End Region

#Region " Purge Dims "
    ''' <summary>
    ''' Example: OidCol holds styles A and B, and one dimension uses A. At level 1 that dimension
    ''' keeps A, so Purge drops A, only B is erased, and the result is {A}. At level 2 the dimension
    ''' is moved to Standard first, so both are erased and the result is empty.
    ''' </summary>
    Private Function DimStylePurgeX(ByVal DatBas As Database, ByVal TrnAct As Transaction, _
                                    ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) _
                                    As ObjectIdCollection

        ' The copy is needed because Database.Purge below trims OidCol in place, while the result
        ' must start from every chosen id.
        Dim SrcOidCol As ObjectIdCollection = OidCollectionCloneX(OidCol)

        Dim StdDimOid As ObjectId = ObjectId.Null

        Dim StdDimTabTrg As DimStyleTable =
            DirectCast(DatBas.DimStyleTableId.GetObject(OpenMode.ForRead, False), DimStyleTable)

        ' Only a non-dependent record named exactly Standard is taken as the fallback; if none is
        ' found, StdDimOid stays Null.
        For Each Oid As ObjectId In StdDimTabTrg
            Dim StdDimTabRecTargetFound As DimStyleTableRecord =
                    DirectCast(TrnAct.GetObject(Oid, OpenMode.ForRead), DimStyleTableRecord)
            If (Not StdDimTabRecTargetFound.IsDependent) AndAlso (StdDimTabRecTargetFound.Name = "Standard") Then
                StdDimOid = StdDimTabRecTargetFound.ObjectId
                Exit For
            End If
        Next

        ' The header's current dimension style counts as a reference, so it is switched first;
        ' otherwise Purge would keep that style.
        If OidCol.Contains(DatBas.Dimstyle) Then DatBas.Dimstyle = StdDimOid

        If UseLev > 1 Then

            Dim MsBlkTab As BlockTable =
                  DirectCast(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)

            For Each BlkTabRecOid As ObjectId In MsBlkTab
                Dim MspacBlkTabRecTarget As BlockTableRecord =
                        DirectCast(TrnAct.GetObject(BlkTabRecOid, OpenMode.ForRead, False, True), BlockTableRecord)
                ' Every block table record is walked, so dimensions in model space, paper space
                ' layouts and block definitions are all reassigned; entities on locked layers are
                ' still opened because of the last GetObject argument.
                For Each Id As ObjectId In MspacBlkTabRecTarget
                    Dim Ent As Entity =
                        DirectCast(TrnAct.GetObject(Id, OpenMode.ForRead, False, True), Entity)
                    If TypeOf Ent Is Teigha.DatabaseServices.Dimension Then
                        Dim dimension_ As Dimension =
                            DirectCast(Ent, Dimension)
                        If OidCol.Contains(dimension_.DimensionStyle) Then
                            dimension_.UpgradeOpen()
                            dimension_.DimensionStyle = StdDimOid
                        End If
                    End If
                Next
            Next
        End If

        ' After this call OidCol holds only the ids that nothing references any more, so only
        ' those are erased and removed from the result.
        DatBas.Purge(OidCol)

        For Each Oid As ObjectId In OidCol
            Dim Dim1 As DimStyleTableRecord = _
                DirectCast(TrnAct.GetObject(Oid, OpenMode.ForWrite), DimStyleTableRecord)
            Dim1.Erase()
            SrcOidCol.Remove(Oid)
        Next

        Return SrcOidCol

    End Function

#End Region

#Region " Purge Groups "
    ''' <summary>
    ''' Level 2 erases only chosen groups that have no members, level 3 erases every chosen group,
    ''' and any other level erases nothing. Database.Purge is not used here, so a group's membership
    ''' alone decides its fate.
    ''' </summary>
    Private Function GroupPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, _
                                ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection

        Dim SrcOidCol As ObjectIdCollection = OidCollectionCloneX(OidCol)
        Dim GrpDic As DBDictionary = DirectCast(TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead), DBDictionary)

        ' Groups are found through the group dictionary rather than by opening OidCol directly; a
        ' chosen id that is not in the dictionary is returned unchanged.
        For Each DicEnt As DictionaryEntry In GrpDic
            Dim DelGrp As Boolean = False

            Dim Group As Teigha.DatabaseServices.Group = DirectCast(TrnAct.GetObject(CType(DicEnt.Value, ObjectId), OpenMode.ForRead), Teigha.DatabaseServices.Group)
            If OidCol.Contains(Group.ObjectId) Then

                Select Case UseLev
                    Case 2
                        If Group.NumEntities = 0 Then DelGrp = True
                    Case 3
                        DelGrp = True
                End Select

                If DelGrp Then
                    SrcOidCol.Remove(Group.ObjectId)
                    Group.UpgradeOpen()
                    Group.Erase()

                End If
            End If
        Next
        Return SrcOidCol
    End Function

#End Region

#Region " Purge Layers "
    Private Function LayerPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, _
                                ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection

        ' Same result as OidCollectionCloneX: a full copy of the chosen ids, kept apart from the
        ' copy that Purge trims.
        Dim SrcOidCol As New ObjectIdCollection
        For Each Oid As ObjectId In OidCol
            SrcOidCol.Add(Oid)
        Next


        ' Collects, per chosen layer, the attribute and entity ids that were found on that layer
        ' and changed or erased.
        Dim AttValDic As New System.Collections.Generic.Dictionary(Of ObjectId, ObjectIdCollection)
        ' Layer 0 becomes current when the current layer is chosen, because Purge would keep a
        ' layer that the header still points to.
        If OidCol.Contains(DatBas.Clayer) Then DatBas.Clayer = DatBas.LayerZero
        Dim WasLocked As New System.Collections.Generic.List(Of ObjectId)

        ' Each chosen layer is unlocked so that entities on it can be opened for write below. Its
        ' id is kept, if it was locked, so the layer can be locked again afterwards.
        Using LyrTable As LayerTable = DirectCast(DatBas.LayerTableId.GetObject(OpenMode.ForRead, False), LayerTable)
            For Each Oid As ObjectId In LyrTable
                Dim LayTabRec As LayerTableRecord = DirectCast(TrnAct.GetObject(Oid, OpenMode.ForWrite, False), LayerTableRecord)
                If OidCol.Contains(LayTabRec.ObjectId) Then
                    If LayTabRec.IsLocked Then WasLocked.Add(LayTabRec.ObjectId)
                    LayTabRec.IsLocked = False
                End If
            Next
        End Using

        Dim MspaceBlock As BlockTable = DirectCast(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
        For Each MspaceBlockOid As ObjectId In MspaceBlock
            Dim MspaceBlkTabRec As BlockTableRecord = DirectCast(TrnAct.GetObject(MspaceBlockOid, OpenMode.ForRead, False, True), BlockTableRecord)
            For Each BlkPyl As ObjectId In MspaceBlkTabRec
                Dim BtrEnt As Entity = DirectCast(TrnAct.GetObject(BlkPyl, OpenMode.ForRead, False, True), Entity)
                Try
                    ' Attribute references are not enumerated by the owning block table record, so
                    ' each block reference's attribute collection is searched separately.
                    If TypeOf BtrEnt Is BlockReference Then
                        Dim blockRef As BlockReference = DirectCast(BlkPyl.GetObject(OpenMode.ForRead, False, True), BlockReference)
                        If blockRef.AttributeCollection.Count > 0 Then
                            For Each AttRefOid As ObjectId In blockRef.AttributeCollection
                                Dim AttRef As AttributeReference = DirectCast(TrnAct.GetObject(AttRefOid, OpenMode.ForRead, False, True), AttributeReference)
                                If OidCol.Contains(AttRef.LayerId) Then
                                    If Not AttValDic.ContainsKey(AttRef.LayerId) Then
                                        AttValDic.Add(AttRef.LayerId, New ObjectIdCollection)
                                    End If
                                    AttValDic(AttRef.LayerId).Add(AttRef.ObjectId)
                                    AttRef.UpgradeOpen()
                                    ' Level 2 moves the attribute to layer 0 and level 3 erases
                                    ' it; at level 1 it is only recorded, so its layer stays
                                    ' referenced and Purge will keep that layer.
                                    If UseLev = 2 Then
                                        AttRef.LayerId = DatBas.LayerZero
                                    ElseIf UseLev = 3 Then
                                        AttRef.Erase()
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' The entity itself is handled the same way as its attributes. A block
                    ' reference is checked after its attributes, so at level 3 the attributes are
                    ' erased before the reference they belong to.
                    If OidCol.Contains(BtrEnt.LayerId) Then
                        If Not AttValDic.ContainsKey(BtrEnt.LayerId) Then
                            AttValDic.Add(BtrEnt.LayerId, New ObjectIdCollection)
                        End If
                        AttValDic(BtrEnt.LayerId).Add(BtrEnt.ObjectId)
                        BtrEnt.UpgradeOpen()
                        If UseLev = 2 Then
                            BtrEnt.LayerId = DatBas.LayerZero
                        ElseIf UseLev = 3 Then
                            BtrEnt.Erase()
                        End If
                    End If
                Finally
                    ' The Finally block runs even when a cast or a write fails, so each opened
                    ' entity is disposed on every pass.
                    BtrEnt?.Dispose()
                End Try
            Next
        Next

        ' Layers still referenced after the pass above, for example at level 1, drop out of OidCol
        ' here and are neither erased nor removed from the result.
        DatBas.Purge(OidCol)

        For Each Oid As ObjectId In OidCol
            Dim LyrRec As LayerTableRecord =
                DirectCast(TrnAct.GetObject(Oid, OpenMode.ForWrite), LayerTableRecord)
            LyrRec.Erase()
            SrcOidCol.Remove(Oid)
        Next

        ' Only layers that were locked before the purge are locked again. A layer that was erased
        ' by the purge is skipped, since an erased record cannot be set.
        If WasLocked.Count > 0 Then
            For Each Oid As ObjectId In WasLocked
                If (Oid.IsErased) Then Continue For
                Dim LayTabRec As LayerTableRecord = DirectCast(TrnAct.GetObject(Oid, OpenMode.ForWrite, False), LayerTableRecord)
                LayTabRec.IsLocked = True
            Next
        End If
        Return SrcOidCol
    End Function

#End Region

#Region " Purge Linetypes "
    ''' <summary>
    ''' Mirrors the dimension-style purge, with Continuous as the fallback. At level 1 only the
    ''' current linetype is switched, so any linetype still used by an entity survives Purge.
    ''' </summary>
    Private Function LinetypePurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, _
                                   ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection

        Dim SrcOidCol As ObjectIdCollection = OidCollectionCloneX(OidCol)

        Dim LtContinuousOid As ObjectId = ObjectId.Null

        Dim LtypTabTrg As LinetypeTable =
                  DirectCast(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead, False), LinetypeTable)

        For Each Oid As ObjectId In LtypTabTrg
            Dim LtypTabRecTargetFound As LinetypeTableRecord =
                    DirectCast(TrnAct.GetObject(Oid, OpenMode.ForRead), LinetypeTableRecord)
            ' Dependent records are skipped so that a Continuous brought in through an external
            ' reference is not used as the fallback.
            If (Not LtypTabRecTargetFound.IsDependent) AndAlso
                    (LtypTabRecTargetFound.Name = "Continuous") Then
                LtContinuousOid = LtypTabRecTargetFound.ObjectId
                Exit For
            End If
        Next

        If OidCol.Contains(DatBas.Celtype) Then DatBas.Celtype = LtContinuousOid

        If UseLev > 1 Then
            Dim MsBlkTab As BlockTable =
                  DirectCast(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)

            For Each BlkTabRecOid As ObjectId In MsBlkTab
                Dim MspacBlkTabRecTarget As BlockTableRecord =
                        DirectCast(TrnAct.GetObject(BlkTabRecOid, OpenMode.ForRead, False, True), BlockTableRecord)
                For Each Id As ObjectId In MspacBlkTabRecTarget
                    Dim Ent As Entity =
                        DirectCast(TrnAct.GetObject(Id, OpenMode.ForRead, False, True), Entity)
                    ' Only entities whose own LinetypeId is chosen are changed. Example: a line
                    ' with a chosen linetype X becomes Continuous at level 2, so X can be erased.
                    If OidCol.Contains(Ent.LinetypeId) Then
                        Ent.UpgradeOpen()
                        Ent.LinetypeId = LtContinuousOid
                    End If
                Next
            Next
        End If

        DatBas.Purge(OidCol)

        For Each Oid As ObjectId In OidCol
            Dim Ltp As LinetypeTableRecord =
                DirectCast(TrnAct.GetObject(Oid, OpenMode.ForWrite), LinetypeTableRecord)
            Ltp.Erase()
            SrcOidCol.Remove(Oid)
        Next
        Return SrcOidCol

    End Function

#End Region

#Region " Purge Materials "
    ''' <summary>
    ''' Entities using a chosen material are moved to the material named ByLayer, looked up by name
    ''' in the material dictionary. Unlike the other purges, no header value is reset here.
    ''' </summary>
    Private Function MaterialPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, _
                                  ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection

        Dim SrcOidCol As New ObjectIdCollection
        For Each Oid As ObjectId In OidCol
            SrcOidCol.Add(Oid)
        Next

        Dim MatByLayerOid As ObjectId = ObjectId.Null

        Dim MatDic As DBDictionary =
                      DirectCast(TrnAct.GetObject(DatBas.MaterialDictionaryId, OpenMode.ForRead), DBDictionary)

        For Each DicEnt As DictionaryEntry In MatDic
            Dim Mtl As Material = DirectCast(TrnAct.GetObject(CType(DicEnt.Value, ObjectId), OpenMode.ForRead), _
                                             Material)
            If Mtl.Name = "ByLayer" Then
                MatByLayerOid = Mtl.ObjectId
                Exit For
            End If
        Next

        ' At level 1 no entity is changed, so any material still in use is kept by Purge and stays
        ' in the result.
        If UseLev > 1 Then
            Dim MsBlkTab As BlockTable =
                  DirectCast(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)

            For Each BlkTabRecOid As ObjectId In MsBlkTab
                Dim MspacBlkTabRecTarget As BlockTableRecord =
                        DirectCast(TrnAct.GetObject(BlkTabRecOid, OpenMode.ForRead, False, True), BlockTableRecord)
                For Each Id As ObjectId In MspacBlkTabRecTarget
                    Dim Ent As Entity =
                        DirectCast(TrnAct.GetObject(Id, OpenMode.ForRead, False, True), Entity)
                    If OidCol.Contains(Ent.MaterialId) Then
                        Ent.UpgradeOpen()
                        Ent.MaterialId = MatByLayerOid
                    End If
                Next
            Next
        End If

        ' As elsewhere, OidCol shrinks to the materials that are not referenced, and only those
        ' are erased below.
        DatBas.Purge(OidCol)


        For Each Oid As ObjectId In OidCol
            Dim MatTabRec As Material =
                DirectCast(TrnAct.GetObject(Oid, OpenMode.ForWrite), Material)
            MatTabRec.Erase()
            SrcOidCol.Remove(Oid)
        Next
        Return SrcOidCol
    End Function

#End Region

#Region " Purge Raster "
    ''' <summary>
    ''' The level works the other way round here. Below level 2, a definition is erased only when no
    ''' raster image in any block table record points to it; from level 2 on, every chosen
    ''' definition is erased. Example: definition D is used by one image. At level 1 it is kept and
    ''' returned; at level 2 it is erased and left out of the result.
    ''' </summary>
    Private Function RasterPurge(ByVal DatBas As Database, ByVal TrnAct As Transaction, _
                                ByVal ImgCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection

        Dim DelImgDefOidCol As New ObjectIdCollection
        For Each ImgOid As ObjectId In ImgCol
            DelImgDefOidCol.Add(ImgOid)
        Next

        For Each ImageDefOid As ObjectId In ImgCol
            Dim DelRast As Boolean = True
            ' Each definition is opened for write up front, so it can be erased without an upgrade
            ' once the reference check is done.
            Dim ImageDef As RasterImageDef = DirectCast(TrnAct.GetObject(ImageDefOid, OpenMode.ForWrite, False, True), RasterImageDef)

            If UseLev < 2 Then

                ' The block table scan is repeated for each chosen definition, so the work grows
                ' with the number of definitions times the number of entities.
                Dim MsBlkTab As BlockTable =
                        DirectCast(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)

                For Each BlkTabRecOid As ObjectId In MsBlkTab
                    Dim MspacBlkTabRecTarget As BlockTableRecord =
                            DirectCast(TrnAct.GetObject(BlkTabRecOid, OpenMode.ForRead, False, True), _
                                       BlockTableRecord)
                    For Each BlkPylOid As ObjectId In MspacBlkTabRecTarget
                        Dim Ent As Entity =
                            DirectCast(TrnAct.GetObject(BlkPylOid, OpenMode.ForRead, False, True), Entity)
                        Try
                            If TypeOf Ent Is RasterImage Then
                                Dim RastImg As RasterImage = DirectCast(BlkPylOid.GetObject(OpenMode.ForRead, False, True), RasterImage)
                                ' One matching image is enough to keep the definition. The scan
                                ' still runs to the end, because the loop does not exit early.
                                If RastImg.ImageDefId = ImageDef.ObjectId Then
                                    DelRast = False
                                End If
                            End If
                        Finally
                            Ent?.Dispose()
                        End Try
                    Next
                Next
            End If

            ' Database.Purge is not used for raster definitions, so the reference check above, or
            ' its absence from level 2 on, alone decides whether a definition is erased.
            If DelRast Then
                ImageDef.Erase()
                DelImgDefOidCol.Remove(ImageDefOid)
            End If
        Next

        Return DelImgDefOidCol

    End Function
#End Region

End Class
