Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.Application

Imports ToolPac.ExceptionExtensions
Imports acaSup = ToolPac.Sup

Public Module SupExtAttributeRef

    ''' <summary> Gets the ObjectId of the associated <see cref="AttributeDefinition"/> </summary>
    ''' <param name="AttRef"> [The] Object of type <see cref="AttributeReference"/> to act upon. </param>
    ''' <remarks> If no associated AttributeDefinitions there will be NO field corresponding with the tag </remarks>
    <Runtime.CompilerServices.Extension>
    Public Function DefinitionId(ByRef AttRef As AttributeReference) As ObjectId
        ' GetObject here goes through the top transaction, so the caller needs an open
        ' transaction. The owner must be a BlockReference or the cast throws. Definitions are
        ' looked up in the block record that the reference inserts, not in the reference
        ' itself.
        Dim Bro As BlockTableRecord = CType(CType(AttRef.OwnerId.GetObject(OpenMode.ForRead), BlockReference).BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
        If Bro.HasAttributeDefinitions Then
            For Each Oid As ObjectId In Bro
                Dim AtDe As Entity = CType(Oid.GetObject(OpenMode.ForRead), Entity)
                If TypeOf AtDe Is AttributeDefinition Then
                    Dim Det As AttributeDefinition = CType(AtDe, AttributeDefinition)
                    ' Tags are matched ignoring case, and the first definition that matches is
                    ' used.
                    If String.Compare(Det.Tag, AttRef.Tag, True) = 0 Then
                        Return Det.ObjectId
                    End If
                End If
            Next

        End If
        ' ObjectId.Null means no definition carries this tag, so test IsNull before opening
        ' the result.
        Return ObjectId.Null

    End Function

    ''' <summary> Gets the associated <see cref="AttributeDefinition"/> </summary>
    ''' <param name="AttRef"> [The] Object of type <see cref="AttributeReference"/> to act upon. </param>
    ''' <remarks> If no associated AttributeDefinitions NO field corresponding with the tag </remarks>
    <Runtime.CompilerServices.Extension>
    Public Function Definition(ByRef AttRef As AttributeReference) As AttributeDefinition
        Dim Bro As BlockTableRecord = CType(CType(AttRef.OwnerId.GetObject(OpenMode.ForRead), BlockReference).BlockTableRecord.GetObject(OpenMode.ForRead), BlockTableRecord)
        If Bro.HasAttributeDefinitions Then
            For Each Oid As ObjectId In Bro
                Dim AtDe As Entity = CType(Oid.GetObject(OpenMode.ForRead), Entity)
                If TypeOf AtDe Is AttributeDefinition Then
                    Dim Det As AttributeDefinition = CType(AtDe, AttributeDefinition)
                    If String.Compare(Det.Tag, AttRef.Tag, True) = 0 Then
                        Return Det
                    End If
                End If
            Next

        End If
        ' This is the same search as DefinitionId, but it returns the object and gives Nothing
        ' when no tag matches.
        Return Nothing

    End Function

    ''' <summary> When an Attribute created using Fields, constants need to be updated in the Field </summary>
    ''' <param name="AttRef"> [The] Object of type <see cref="AttributeReference"/> to act upon. </param>
    ''' <param name="InsOid"> Parent block instance Objecid where AttRef is attached. </param>
    ''' <remarks> This routine uses "?BlockRefId" as place holder for the InsertId  </remarks>
    <Runtime.CompilerServices.Extension>
    Public Sub FieldUpdate(ByRef AttRef As AttributeReference, ByVal InsOid As ObjectId)
        If AttRef.HasFields Then
            Dim InsCstr As String = InsOid.AsString
            Dim FldOid As ObjectId = AttRef.GetField  '<-- Field Objectid connected to the AttributeReference 
            ' The field is opened for write because each child's code is rewritten below. Only
            ' the child fields are searched, not the top field's own code.
            Dim ChldFld() As Field = CType(FldOid.GetObject(OpenMode.ForWrite), Field).GetChildren()
            For Ind As Integer = 0 To ChldFld.Length - 1
                Dim ChldDet As Field = ChldFld(Ind)
                Dim FldDetCde As String = ChldDet.GetFieldCode()
                ' Every "?BlockRefId" becomes the insert's id text. A child without the
                ' placeholder still has its unchanged code set and evaluated.
                FldDetCde = FldDetCde.Replace("?BlockRefId", InsCstr)
                ChldDet.SetFieldCode(FldDetCde)
                ' Re-evaluate so the shown value follows the rewritten code.
                ChldDet.Evaluate()
            Next

        End If

    End Sub

    ''' <summary> Gets the parent BlockReference of the AttributeReference </summary>
    ''' <param name="AttRef"> Object of type <see cref="AttributeReference"/> to act upon. </param>
    ''' <param name="OpnMod"> Optional<see cref="OpenMode"/> - if omitted editor opens in read mode </param>
    <Runtime.CompilerServices.Extension>
    Public Function ParentInsert(ByRef AttRef As AttributeReference,
                                 Optional ByVal OpnMod As OpenMode = OpenMode.ForRead) As BlockReference
        ' This throws InvalidCastException when the owner is not a BlockReference. Pass
        ' ForWrite before changing the insert.
        Return CType(AttRef.OwnerId.GetObject(OpnMod), BlockReference)

    End Function

End Module
