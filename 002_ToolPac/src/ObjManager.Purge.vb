' Holds the ObjManager form's purge routines for registered application ids, named object
' dictionary entries, dimension styles, groups, layers and linetypes. Each routine takes the
' database, the caller's open transaction, the candidate ids and a level, and returns a copy of
' the candidates minus the ids it erased. A higher level does more: at level 1 only unreferenced
' records go, while levels 2 and 3 first strip, reassign or erase whatever still points at a
' candidate. The application id, dimension style, layer and linetype routines then call
' Database.Purge, which trims the passed collection down to unreferenced ids, and erase exactly
' those.
Option Strict Off
Option Explicit On
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.BoundaryRepresentation


Partial Public Class ObjManager
  Inherits System.Windows.Forms.Form

#Region "Arrays"

#End Region

#Region "Purge"

    ''' <summary>
    ''' Level 2 strips the candidate applications' XData from layers, and level 3 also strips it
    ''' from every entity in every block table record. Ids that are still referenced after that stay
    ''' in the returned collection.
    ''' </summary>
    Private Function AppIdPurge(ByVal DatBas As Database,
                              ByVal TrnAct As Transaction,
                              ByVal OidCol As ObjectIdCollection,
                              ByVal UseLev As Integer) As ObjectIdCollection

    AppIdPurge = GenOther.OidCollectionCloneX(OidCol)

    Dim AppNames As New List(Of String)

    ' Names are only gathered from level 2 up. At level 1 AppNames stays empty and nothing is
    ' stripped before the purge.
    If (UseLev > 1) Then '  delete XData belonging to AppIds to be purged, on Layers
      For Each ObjId As ObjectId In OidCol
        With CType(TrnAct.GetObject(ObjId, OpenMode.ForRead), RegAppTableRecord)
          AppNames.Add(.Name)
        End With
      Next
      If AppNames.Contains("RAK") Then '  ..but not for our RAK Layers wich would get unidentified
        ' Each layer is given a buffer holding only the RAK application name, which replaces that
        ' application's XData on the layer.
        Dim rb As New ResultBuffer
        rb.Add(New TypedValue(1001, "RAK"))
        For Each tblrecid As ObjectId In CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead, False), LayerTable)
          CType(TrnAct.GetObject(tblrecid, OpenMode.ForWrite),
                LayerTableRecord).XData = rb
        Next
        ' RAK is dropped from the name list, so the level 3 entity pass below leaves RAK XData on
        ' entities alone.
        AppNames.Remove("RAK")
      End If
    End If

    If (UseLev > 2) Then '  delete XData belonging to AppIds to be purged, in BlockTableRecords
      For Each BlockId As ObjectId In CType(TrnAct.GetObject(DatBas.BlockTableId,
                OpenMode.ForRead, False), BlockTable)
        Dim btrec As BlockTableRecord = CType(TrnAct.GetObject(BlockId,
                                         OpenMode.ForRead, False, True), BlockTableRecord)
        For Each Entid As ObjectId In btrec
          ' Entities are opened for write, erased ones included, even when they carry no XData at
          ' all.
          Dim Ent As Entity = CType(TrnAct.GetObject(Entid, OpenMode.ForWrite, False, True), Entity)
          If Ent.XData IsNot Nothing Then
            For Each AppName As String In AppNames
              ' Assigning XData that holds only a 1001 application name clears that one
              ' application's data on the entity and leaves the data of other applications in
              ' place.
              Dim rb As New ResultBuffer
              rb.Add(New TypedValue(1001, AppName))
              Ent.XData = rb
            Next
          End If
        Next
      Next
    End If

    ' Purge removes from OidCol every id still in use. For example, with candidates A and B where
    ' an entity still carries B's XData, only A is left. A is erased and the result keeps B.
    DatBas.Purge(OidCol)

    For Each ObjId As ObjectId In OidCol
      Dim AppTabRec As RegAppTableRecord = CType(TrnAct.GetObject(ObjId, OpenMode.ForRead),
                                                 RegAppTableRecord)
      ' The record was opened for read, so it must be upgraded before Erase.
      AppTabRec.UpgradeOpen()
      AppTabRec.Erase()
      AppIdPurge.Remove(ObjId)
    Next

  End Function 'AppIdPurge

  ''' <summary>
  ''' Only works at level 2 or higher; at level 1 the copy is returned unchanged. Database.Purge is
  ''' not called here, so candidates are unlinked and erased whether or not something refers to
  ''' them.
  ''' </summary>
  Private Function DictionaryPurge(ByVal DatBas As Database,
                              ByVal TrnAct As Transaction,
                              ByVal OidCol As ObjectIdCollection,
                              ByVal UseLev As Integer) As ObjectIdCollection

    DictionaryPurge = GenOther.OidCollectionCloneX(OidCol)

    If UseLev > 1 Then  ' delete empty, unused dictionaries
      Dim NoDict As DBDictionary =
        CType(TrnAct.GetObject(DatBas.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
      For Each objid As ObjectId In OidCol
        Try
          ' The entry is unlinked from the named objects dictionary and erased. An id that
          ' Remove rejects is skipped silently and stays in the result.
          NoDict.Remove(objid)
          TrnAct.GetObject(objid, OpenMode.ForWrite).Erase()
          DictionaryPurge.Remove(objid)
        Catch ex As Exception
        End Try
      Next
    End If

  End Function 'DictionaryPurge

  ''' <summary>
  ''' Candidate styles are replaced by the non-dependent "Standard" style before purging. If no such
  ''' record exists, the replacement is ObjectId.Null.
  ''' </summary>
  Private Function DimStylePurgeX(ByVal DatBas As Database,
                              ByVal TrnAct As Transaction,
                              ByVal OidCol As ObjectIdCollection,
                              ByVal UseLev As Integer) As ObjectIdCollection

    DimStylePurgeX = GenOther.OidCollectionCloneX(OidCol)

    ' Stays Null when the loop finds no matching record, and that Null is then assigned to the
    ' current style and to dimensions.
    Dim OidDimStdStyle As ObjectId = ObjectId.Null
    '  if ObjectId.IsNull it is erased!!!
    If True Then
      Dim DimStyleTab As DimStyleTable =
             CType(DatBas.DimStyleTableId.GetObject(OpenMode.ForRead, False), DimStyleTable)
      For Each objId As ObjectId In DimStyleTab
        Dim DimStyRec As DimStyleTableRecord =
              CType(TrnAct.GetObject(objId, OpenMode.ForRead), DimStyleTableRecord)
        ' Dependent records come from attached drawings and are never picked as the replacement.
        If Not DimStyRec.IsDependent Then '  External dependency!
          If DimStyRec.Name = "Standard" Then
            OidDimStdStyle = DimStyRec.ObjectId
            Exit For
          End If
        End If
      Next
    End If

    ' Moves the current dimension style off a candidate, so the database setting does not keep it
    ' in use during Purge.
    If OidCol.Contains(DatBas.Dimstyle) Then DatBas.Dimstyle = OidDimStdStyle

    ' From level 2 on, dimensions in every block table record, erased ones included, that use a
    ' candidate style are switched to the replacement.
    If (UseLev > 1) Then '  Dimensions
      Dim BTab As BlockTable =
             CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
      For Each BlockId As ObjectId In BTab
        Dim btrec As BlockTableRecord =
          CType(TrnAct.GetObject(BlockId, OpenMode.ForRead, False, True), BlockTableRecord)
        For Each ObjId As ObjectId In btrec
          Dim Ent As Entity = CType(TrnAct.GetObject(ObjId, OpenMode.ForRead, False, True), Entity)
          If TypeOf Ent Is Dimension Then
            Dim Dim1 As Dimension = CType(Ent, Dimension)
            If OidCol.Contains(Dim1.DimensionStyle) Then
              Dim1.UpgradeOpen()
              Dim1.DimensionStyle = OidDimStdStyle '  if ObjectId.IsNull it is erased!
            End If
          End If
        Next
      Next
    End If

    ' Purge narrows OidCol to unreferenced styles, and only those are erased and taken out of the
    ' result.
    DatBas.Purge(OidCol)
    '  There is no dependency of styles to styles
    For Each ObjID As ObjectId In OidCol
      Dim DimStyRec As DimStyleTableRecord = CType(TrnAct.GetObject(ObjID, OpenMode.ForWrite), DimStyleTableRecord)
      DimStyRec.Erase()
      DimStylePurgeX.Remove(ObjID)

    Next

  End Function 'DimStylePurgeX

  ''' <summary>
  ''' Walks the group dictionary, so candidate ids that are not groups there are never touched and
  ''' stay in the result. Level 2 erases empty candidate groups, level 3 erases every candidate
  ''' group, and any other level erases nothing. Database.Purge is not used.
  ''' </summary>
  Private Function GroupPurge(ByVal DatBas As Database,
                              ByVal TrnAct As Transaction,
                              ByVal OidCol As ObjectIdCollection,
                              ByVal UseLev As Integer) As ObjectIdCollection

    GroupPurge = GenOther.OidCollectionCloneX(OidCol)

    Dim GroupDict As DBDictionary = CType(TrnAct.GetObject(DatBas.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
    For Each kvp As System.Collections.DictionaryEntry In GroupDict
      Dim CanErase As Boolean = False
      With CType(TrnAct.GetObject(CType(kvp.Value, ObjectId), OpenMode.ForRead), Group)
        If OidCol.Contains(.ObjectId) Then
          Select Case UseLev
            Case 2
              If .NumEntities = 0 Then CanErase = True
            Case 3
              CanErase = True
          End Select
          If CanErase Then
            ' The id leaves the result before the group is upgraded and erased.
            GroupPurge.Remove(.ObjectId)
            .UpgradeOpen()
            .Erase()
          End If
        End If
      End With
    Next

  End Function 'GroupPurge

  Private Function LayerPurge(ByVal DatBas As Database,
                              ByVal TrnAct As Transaction,
                              ByVal OidCol As ObjectIdCollection,
                              ByVal UseLev As Integer) As ObjectIdCollection

    ' The result is built by copying each candidate id by hand instead of through the clone
    ' helper.
    LayerPurge = New ObjectIdCollection
    For Each Oid As ObjectId In OidCol
      LayerPurge.Add(Oid)
    Next

    Dim LayerNames As New Dictionary(Of ObjectId, ObjectIdCollection)

    ' The current layer is moved to layer 0 so that it does not keep a candidate layer in use.
    If OidCol.Contains(DatBas.Clayer) Then DatBas.Clayer = DatBas.LayerZero

    Dim LayFreezeColl As New List(Of ObjectId)

    Using LayTab As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead, False), LayerTable)
      For Each tblrecid As ObjectId In LayTab
        Dim tblrec As LayerTableRecord = CType(TrnAct.GetObject(tblrecid, OpenMode.ForWrite, False), LayerTableRecord)
        If OidCol.Contains(tblrec.ObjectId) Then
          ' Locked candidate layers are unlocked so that entities on them can be moved or erased.
          ' Their ids are kept so the lock can be put back at the end.
          If tblrec.IsLocked Then LayFreezeColl.Add(tblrec.ObjectId)
          tblrec.IsLocked = False
        End If
      Next
    End Using

    For Each BlockId As ObjectId In CType(TrnAct.GetObject(DatBas.BlockTableId,
              OpenMode.ForRead, False), BlockTable)
      Dim btrec As BlockTableRecord = CType(TrnAct.GetObject(BlockId, OpenMode.ForRead, False, True), BlockTableRecord)
      For Each Entid As ObjectId In btrec
        Using Ent As Entity = CType(TrnAct.GetObject(Entid, OpenMode.ForRead, False, True), Entity)
          If TypeOf Ent Is BlockReference Then
            ' The reference is opened a second time from its id to read its attributes.
            Dim Blk As BlockReference = CType(Entid.GetObject(OpenMode.ForRead, False, True), BlockReference)
            '  if the blockreference can be erased we have no further action with its attributes, for a faster exit
            If Blk.AttributeCollection.Count > 0 Then
              For Each AttId As ObjectId In Blk.AttributeCollection
                Dim Att As AttributeReference = CType(TrnAct.GetObject(AttId, OpenMode.ForRead, False, True), AttributeReference)
                ' Attributes on a candidate layer go to layer 0 at level 2 and are erased at level
                ' 3. At level 1 they stay, and so their layer stays referenced.
                If OidCol.Contains(Att.LayerId) Then
                  If Not LayerNames.ContainsKey(Att.LayerId) Then
                    LayerNames.Add(Att.LayerId, New ObjectIdCollection)
                  End If
                  LayerNames(Att.LayerId).Add(Att.ObjectId)
                  Att.UpgradeOpen()
                  If UseLev = 2 Then
                    Att.LayerId = DatBas.LayerZero  '  Returns layer "0"
                  ElseIf UseLev = 3 Then
                    Att.Erase()
                  End If
                End If
              Next
            End If
          End If
          ' The same rule is applied to the entity itself. Continue For skips the rest of the
          ' block, but the Using still disposes the entity.
          If OidCol.Contains(Ent.LayerId) Then
            If Not LayerNames.ContainsKey(Ent.LayerId) Then
              LayerNames.Add(Ent.LayerId, New ObjectIdCollection)
            End If
            LayerNames(Ent.LayerId).Add(Ent.ObjectId)
            Ent.UpgradeOpen()
            If UseLev = 2 Then
              Ent.LayerId = DatBas.LayerZero  '  Returns layer "0"
              Continue For
            ElseIf UseLev = 3 Then
              Ent.Erase()
              Continue For
            End If
          End If
        End Using
      Next
    Next

    'now purge the layers
    DatBas.Purge(OidCol)

    ' Only the layers that Purge left in OidCol are erased here.
    For Each ObjID As ObjectId In OidCol
      Dim LayerTabRec As LayerTableRecord = CType(TrnAct.GetObject(ObjID, OpenMode.ForWrite), LayerTableRecord)
      LayerTabRec.Erase()
      LayerPurge.Remove(ObjID)
    Next


    If LayFreezeColl.Count > 0 Then
      'lock the previously locked layers again
      For Each Oid As ObjectId In LayFreezeColl
        ' Layers erased just above are skipped, so only the surviving candidates that were locked
        ' before get their lock back.
        If Not (Oid.IsErased) Then
          CType(TrnAct.GetObject(Oid, OpenMode.ForWrite, False), LayerTableRecord).IsLocked = True
        End If
      Next Oid
    End If

  End Function 'LayerPurge

  ''' <summary>
  ''' Same flow as the dimension style routine, with the non-dependent "Continuous" linetype as the
  ''' replacement. It falls back to ObjectId.Null when no such record is found.
  ''' </summary>
  Private Function LinetypePurge(ByVal DatBas As Database,
                              ByVal TrnAct As Transaction,
                              ByVal OidCol As ObjectIdCollection,
                              ByVal UseLev As Integer) As ObjectIdCollection

    LinetypePurge = GenOther.OidCollectionCloneX(OidCol)

    Dim OidStdLt As ObjectId = ObjectId.Null
    '  if ObjectId.IsNull it is erased!!!
    If True Then
      Dim LtTab As LinetypeTable =
             CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead, False), LinetypeTable)
      For Each objId As ObjectId In LtTab
        Dim LtRec As LinetypeTableRecord =
              CType(TrnAct.GetObject(objId, OpenMode.ForRead), LinetypeTableRecord)
        If Not LtRec.IsDependent Then '  External dependency!
          If LtRec.Name = "Continuous" Then
            OidStdLt = LtRec.ObjectId
            Exit For
          End If
        End If
      Next
    End If

    ' The current linetype is moved off a candidate so that the database setting does not keep it
    ' referenced.
    If OidCol.Contains(DatBas.Celtype) Then DatBas.Celtype = OidStdLt

    If (UseLev > 1) Then '  Linetyped objects
      Dim BTab As BlockTable =
         CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
      For Each BlockId As ObjectId In BTab
        Dim btrec As BlockTableRecord =
          CType(TrnAct.GetObject(BlockId, OpenMode.ForRead, False, True), BlockTableRecord)
        For Each ObjId As ObjectId In btrec
          Dim Ent As Entity = CType(TrnAct.GetObject(ObjId, OpenMode.ForRead, False, True), Entity)
          ' From level 2 on, any entity whose linetype is a candidate is upgraded and reassigned.
          ' Entities in every block table record are checked, erased ones included.
          If OidCol.Contains(Ent.LinetypeId) Then
            Ent.UpgradeOpen()
            Ent.LinetypeId = OidStdLt '  if ObjectId.IsNull it is erased!
          End If
        Next
      Next
    End If

    ' Purge leaves only unreferenced candidates in OidCol. Those are erased and removed from the
    ' result, so the result lists the linetypes still in use.
    DatBas.Purge(OidCol)
    '  There is no dependency of Linetypes to Linetypes
    For Each ObjID As ObjectId In OidCol
      Dim LtRec As LinetypeTableRecord = CType(TrnAct.GetObject(ObjID, OpenMode.ForWrite), LinetypeTableRecord)
      LtRec.Erase()
      LinetypePurge.Remove(ObjID)

    Next

  End Function 'LinetypePurge

#End Region

End Class
