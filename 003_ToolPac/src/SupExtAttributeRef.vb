Imports Autodesk.AutoCAD.DatabaseServices


Public Module SupExtAttributeRef
  ''' <summary>
  ''' Accesses the definition database object of the supplied AttributeReference
  ''' </summary>
  ''' <param name="AttRef">The AttributeReference to be analyzed</param>
  ''' <returns>The property's Database ObjectID, otherwise Null</returns>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function DefinitionId(ByRef AttRef As AttributeReference) As ObjectId
    ' Stays Null when the block has no definition with a matching tag.
    Dim L_ObjId As ObjectId = ObjectId.Null
    ' The owner is cast to BlockReference, and the read opens need an active transaction.
    Dim L_BlkRef As BlockReference = AttRef.OwnerId.GetObject(OpenMode.ForRead)
    Dim L_BlkTab As BlockTableRecord = L_BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
    If L_BlkTab.HasAttributeDefinitions Then
      For Each Oid In L_BlkTab
        Dim Entity = Oid.GetObject(OpenMode.ForRead)
        If TypeOf (Entity) Is AttributeDefinition Then
          Dim ADef = DirectCast(Entity, AttributeDefinition)
          ' Tags match case-insensitively, and the first match in block order wins when tags
          ' repeat.
          If String.Compare(ADef.Tag, AttRef.Tag, True) = 0 Then
            L_ObjId = ADef.ObjectId
            Exit For
          End If
        End If
      Next
    End If
    DefinitionId = L_ObjId
  End Function

  ''' <summary>
  ''' Accesses the definition database object of the supplied AttributeReference
  ''' </summary>
  ''' <param name="AttRef">The AttributeReference to be analyzed</param>
  ''' <returns>The attribute definition, otherwise Null</returns>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function Definition(ByRef AttRef As AttributeReference) As AttributeDefinition
    ' Same search as DefinitionId, returning the read-opened definition instead of its id.
    Dim L_AttDef As AttributeDefinition = Nothing
    Dim L_BlkRef As BlockReference = AttRef.OwnerId.GetObject(OpenMode.ForRead)
    Dim L_BlkTab As BlockTableRecord = L_BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
    If L_BlkTab.HasAttributeDefinitions Then
      For Each Oid In L_BlkTab
        Dim Entity = Oid.GetObject(OpenMode.ForRead)
        If TypeOf (Entity) Is AttributeDefinition Then
          Dim ADef = DirectCast(Entity, AttributeDefinition)
          If String.Compare(ADef.Tag, AttRef.Tag, True) = 0 Then
            L_AttDef = ADef
            Exit For
          End If
        End If
      Next
    End If
    Definition = L_AttDef
  End Function

  ''' <summary>
  ''' Updates fields after the parameter insert creation
  ''' </summary>
  ''' <param name="InsOid">The new insert object id</param>

  <System.Runtime.CompilerServices.Extension()> _
  Public Sub FieldUpdate(ByRef AttRef As AttributeReference, ByVal InsOid As ObjectId)
    ' Attributes without fields are left untouched.
    If AttRef.HasFields Then
      Dim L_Str As String = InsOid.AsString
      Dim L_Oid As ObjectId = AttRef.GetField
      ' Opened for write because its child field codes are rewritten.
      Dim L_Fld As Field = L_Oid.GetObject(OpenMode.ForWrite)
      Dim L_Chil() As Field = L_Fld.GetChildren
      Dim L_Ind As Integer
      Dim L_Str1 As String
      For L_Ind = 0 To L_Chil.Length - 1
        Dim Chi As Field = L_Chil(L_Ind)
        L_Str1 = Chi.GetFieldCode
        ' Every "?BlockRefId" occurrence is replaced. Codes without it are still re-evaluated.
        L_Str1 = L_Str1.Replace("?BlockRefId", L_Str)
        Chi.SetFieldCode(L_Str1)
        Chi.Evaluate()
      Next
    End If
  End Sub

  ''' <summary>
  ''' Obtains the parent insert of the supplied AttributeReference
  ''' </summary>
  ''' <param name="AttRef">The AttributeReference of interest</param>
  ''' <param name="OpnMod">The caller OpenMode. Optional, default is to Read</param>
  ''' <returns>The parent BlockReference</returns>
  <System.Runtime.CompilerServices.Extension()> _
  Public Function ParentInsert(ByRef AttRef As AttributeReference, Optional ByVal OpnMod As OpenMode = OpenMode.ForRead) As BlockReference
    ' DirectCast throws if the owner is not a BlockReference.
    ParentInsert = DirectCast(AttRef.OwnerId.GetObject(OpnMod), BlockReference)
  End Function

End Module
