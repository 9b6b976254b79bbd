' Extension methods that link an attribute reference to the block reference that owns it, and to
' the attribute definition in that block's table record whose tag matches, ignoring case.
' FieldUpdate uses DefinitionId to check that a matching definition exists and carries fields. It
' then replaces the reference's text with a field that shows a given object's insertion point.
Imports Teigha.DatabaseServices

Public Module SupExtAttributeRef

    <System.Runtime.CompilerServices.Extension>
    Public Function ParentInsert(ByRef AttRef As AttributeReference, Optional OpnMod As OpenMode = OpenMode.ForRead) As BlockReference
        ' The owner of an attribute reference is its block reference, opened in the requested
        ' mode, which is read by default.
        Return AttRef.OwnerId.GetObject(OpnMod)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function DefinitionId(ByRef AttRef As AttributeReference) As ObjectId

        ' The result stays ObjectId.Null when the block has no definitions or no tag matches, so
        ' callers can test IsValid.
        DefinitionId = ObjectId.Null
        '-----------------------------------------------------------------------------------
        Dim AcdCurBrfObjInsRef As BlockReference = AttRef.OwnerId.GetObject(OpenMode.ForRead)
        Dim AcdCurBrfObjBlkTblRcd As BlockTableRecord = AcdCurBrfObjInsRef.BlockTableRecord.GetObject(OpenMode.ForRead)
        '-----------------------------------------------------------------------------------
        If AcdCurBrfObjBlkTblRcd.HasAttributeDefinitions = True Then
            ' Walks every entity in the block definition; the first attribute definition whose tag
            ' equals the reference's tag, ignoring case, is returned.
            For Each AcdOid As ObjectId In AcdCurBrfObjBlkTblRcd
                Dim AcdEnt As Entity = AcdOid.GetObject(OpenMode.ForRead)
                If TypeOf AcdEnt Is AttributeDefinition Then
                    Dim AcdAttDef As AttributeDefinition = AcdEnt
                    If String.Compare(AcdAttDef.Tag, AttRef.Tag, True) = 0 Then
                        Return AcdAttDef.ObjectId
                    End If
                End If
            Next
        End If
        '-----------------------------------------------------------------------------------
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Definition(ByRef AttRef As AttributeReference) As AttributeDefinition

        ' Runs the same search as DefinitionId but returns the opened definition itself, or
        ' Nothing when none matches.
        Definition = Nothing
        '-----------------------------------------------------------------------------------
        Dim AcdCurBrfObjInsRef As BlockReference = AttRef.OwnerId.GetObject(OpenMode.ForRead)
        Dim AcdCurBrfObjBlkTblRcd As BlockTableRecord = AcdCurBrfObjInsRef.BlockTableRecord.GetObject(OpenMode.ForRead)
        '-----------------------------------------------------------------------------------
        If AcdCurBrfObjBlkTblRcd.HasAttributeDefinitions = True Then
            For Each AcdOid As ObjectId In AcdCurBrfObjBlkTblRcd
                Dim AcdEnt As Entity = AcdOid.GetObject(OpenMode.ForRead)
                If TypeOf AcdEnt Is AttributeDefinition Then
                    Dim AcdAttDef As AttributeDefinition = AcdEnt
                    If String.Compare(AcdAttDef.Tag, AttRef.Tag, True) = 0 Then
                        Return AcdAttDef
                    End If
                End If
            Next
        End If
        '-----------------------------------------------------------------------------------
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub [FieldUpdate](ByRef AttRef As AttributeReference, ByVal InsOid As ObjectId)

        ' A Null id, meaning no matching definition, fails IsValid and leaves the reference
        ' untouched.
        Dim AcdAttDefOid As ObjectId = AttRef.DefinitionId
        If AcdAttDefOid.IsValid Then

            Dim CurBrbOid As String = InsOid.ToString

            Dim AcdAttDef As AttributeDefinition = AcdAttDefOid.GetObject(OpenMode.ForRead)
            If AcdAttDef.HasFields Then
                Dim AcdFld As Field
                Dim AcdFcc As FieldCodeWithChildren
                ' The outer field's code is only a placeholder for child 0; the child field built
                ' below fills it.
                Dim AcbFld As New Field("%<\_FldIdx 0>%", True)
                AttRef.SetField("TEXT", AcbFld)
                AcdFcc = AcbFld.GetFieldCodeWithChildren

                ' The child field reads the InsertionPoint property of the object whose id string
                ' replaces OIDVAL.
                Dim FldDef_ As String = "%<\AcObjProp Object(%<\_ObjId OIDVAL>%).InsertionPoint \f '%lu2%pt4'>%"
                FldDef_ = FldDef_.Replace("OIDVAL", CurBrbOid)
                AcdFld = New Field(FldDef_)
                AcdFld.EvaluationOption = FieldEvaluationOptions.Automatic
                ' Evaluates against the active database so the field holds a value straight away.
                AcdFld.Evaluate(32, SupExtDatabase.ActDbs)
                AcdFcc.Add(0, AcdFld)

                ' Writing the children back into the outer field makes index 0 resolve to the
                ' insertion point.
                AcbFld.SetFieldCodeWithChildren(AcdFcc)
                AcbFld.EvaluationOption = FieldEvaluationOptions.Automatic
                AcbFld.Evaluate(32, SupExtDatabase.ActDbs)
            End If

        End If

    End Sub

End Module
