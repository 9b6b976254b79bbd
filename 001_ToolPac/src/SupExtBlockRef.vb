Imports System.Runtime.InteropServices
Imports Bricscad.ApplicationServices
Imports Bricscad.Colors
Imports Bricscad.EditorInput
Imports Bricscad.GraphicsInterface
Imports Bricscad.PlottingServices
Imports Bricscad.Runtime
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.DatabaseServices.DimStyleTableRecord
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.PlottingServices

''' <summary>
''' Extensions for BlockReference
''' </summary>
''' <remarks></remarks>
Public Module SupExtBlockRef

    ''' <summary>
    ''' Change text rotation 180° (this supports compact VxV dimension style)
    ''' </summary>
    ''' <param name="BlkRef"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Sub AttrOrient(BlkRef As BlockReference)
        ' Only centred, middle-aligned attributes turned more than a quarter and up to three
        ' quarters of a turn are flipped by half a turn, so 180° text becomes 360° and reads
        ' upright. Others keep their angle. Opening ForWrite needs a transaction started by the
        ' caller.
        For Each ObjId As ObjectId In BlkRef.AttributeCollection
            Dim AttRef As AttributeReference = ObjId.GetObject(OpenMode.ForWrite)
            If AttRef.HorizontalMode = TextHorizontalMode.TextCenter AndAlso AttRef.VerticalMode = TextVerticalMode.TextVerticalMid AndAlso
                    AttRef.Rotation > Math.PI / 2 AndAlso AttRef.Rotation <= 3 * Math.PI / 2 Then
                AttRef.Rotation += Math.PI
            End If
        Next
    End Sub

    ''' <summary>
    ''' Return effective name (dynamic "observed" name if it's a dynamic block)
    ''' </summary>
    ''' <param name="BlkRef">blockreference</param>
    ''' <returns>The block name</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function EffectiveName(BlkRef As BlockReference) As String
        Dim BtrItem As BlockTableRecord = Nothing
        ' Anonymous "*U" references are sent to DynamicBlockTableRecord as well, so a changed
        ' dynamic block reports its defining name, not the "*U" one.
        If BlkRef.IsDynamicBlock _
            Or BlkRef.Name.StartsWith("*U", StringComparison.InvariantCultureIgnoreCase) Then
            BtrItem = BlkRef.DynamicBlockTableRecord.GetObject(OpenMode.ForRead)
        Else
            BtrItem = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
        End If
        Return BtrItem.Name
    End Function
    ''' <summary>
    ''' List of exploded objects
    ''' </summary>
    ''' <param name="BlkRef">blockreference</param>
    ''' <param name="DelOld">blockreference erased</param>
    ''' <returns>List of exploded objects</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function ExplodedObjects(BlkRef As BlockReference, Optional DelOld As Boolean = True) As List(Of Entity)
        Dim EntityLst As New List(Of Entity)
        Using Trans As Transaction = BlkRef.Database.TransactionManager.StartTransaction
            ' Equal X and Y scale with a different Z forces Z to X. This writes to the source
            ' reference even when DelOld is False.
            If BlkRef.ScaleFactors.X = BlkRef.ScaleFactors.Y AndAlso Not BlkRef.ScaleFactors.Z.Equals(BlkRef.ScaleFactors.X) Then
                BlkRef.UpgradeOpen()
                Dim UseScale As Double = BlkRef.ScaleFactors.X
                BlkRef.ScaleFactors = New Scale3d(UseScale, UseScale, UseScale)
            End If
            ' The returned entities are clones outside any database. The caller must add them to a
            ' space or dispose them.
            ExplodedRecursive(BlkRef, BlkRef.BlockTransform, EntityLst)
            ' Erasing comes after collecting, because the recursion still reads the reference's
            ' attributes.
            If DelOld Then
                If Not BlkRef.IsWriteEnabled Then BlkRef.UpgradeOpen()
                BlkRef.Erase()
            End If
            Trans.Commit()
        End Using
        Return EntityLst
    End Function
    ''' <summary>
    ''' Recursive exploded block
    ''' </summary>
    ''' <param name="BlkRef">blockreference</param>
    ''' <param name="UseMat">matrix3d</param>
    ''' <param name="AppLst">entitylist</param>
    ''' <remarks></remarks>
    Private Sub ExplodedRecursive(BlkRef As BlockReference, UseMat As Matrix3d, ByRef AppLst As List(Of Entity))
        ' Each entity is cloned, so the block definition is never changed.
        Dim BtrItem As BlockTableRecord = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
        For Each EntId As ObjectId In BtrItem
            Dim ExpObj As DBObject = EntId.GetObject(OpenMode.ForRead)
            Dim CpyEnt As Entity = TryCast(ExpObj.Clone, Entity)
            If TypeOf CpyEnt Is BlockReference Then
                Dim CpyBlkRef As BlockReference = CpyEnt
                ' Nested blocks compose their own transform after the parent's, so any depth lands
                ' in world position.
                ExplodedRecursive(CpyBlkRef, CpyBlkRef.BlockTransform.PreMultiplyBy(UseMat), AppLst)
                CpyBlkRef.Dispose()
            ElseIf TypeOf CpyEnt Is AttributeDefinition Then
                'with single attribute (like with only one char @ N you have not to create a set of block)
                Try
                    ' Attribute definitions become plain DBText carrying the value of the
                    ' attribute reference with the same tag. With no matching tag the text stays
                    ' empty, except that a constant definition keeps its own value, and any
                    ' failure drops that attribute silently.
                    CpyEnt.TransformBy(UseMat)
                    Dim AttDef As AttributeDefinition = CpyEnt
                    Dim DbTxt As New DBText
                    DbTxt.SetPropertiesFrom(BlkRef)
                    DbTxt.Position = AttDef.Position
                    DbTxt.HorizontalMode = AttDef.HorizontalMode
                    DbTxt.VerticalMode = AttDef.VerticalMode
                    ' The alignment point is set only for non-default justification, because
                    ' base-left text is placed by Position alone.
                    If DbTxt.VerticalMode <> TextVerticalMode.TextBase OrElse DbTxt.HorizontalMode <> TextHorizontalMode.TextLeft Then
                        DbTxt.AlignmentPoint = AttDef.AlignmentPoint
                    End If
                    DbTxt.Height = AttDef.Height
                    DbTxt.Rotation = AttDef.Rotation
                    DbTxt.TextStyleId = AttDef.TextStyleId
                    DbTxt.WidthFactor = AttDef.WidthFactor
                    If AttDef.Constant Then DbTxt.TextString = AttDef.TextString
                    For Each AttId As ObjectId In BlkRef.AttributeCollection
                        Dim AttRef As AttributeReference = AttId.GetObject(OpenMode.ForRead)
                        If AttRef.Tag = AttDef.Tag Then
                            DbTxt.TextString = AttRef.TextString
                            Exit For
                        End If
                    Next
                    AppLst.Add(DbTxt)
                Catch ex As Exception
                Finally
                    CpyEnt.Dispose()
                End Try
            Else
                ' Invisible entities are left out of the result.
                If CpyEnt.Visible Then
                    CpyEnt.TransformBy(UseMat)
                    CpyEnt.SetPropertiesFrom(BlkRef)
                    AppLst.Add(CpyEnt)
                Else
                    CpyEnt.Dispose()
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Get dictionary with Attributes Value (key=tag - Value = TextString)
    ''' </summary>
    ''' <param name="BlkRef">blockreference</param>
    ''' <returns>Attributes Value</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetAttributes(BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim AttDic As New Dictionary(Of String, String)
        If BlkRef.AttributeCollection.Count > 0 Then
            Dim AttColl As AttributeCollection = BlkRef.AttributeCollection
            For Each ObjId As ObjectId In AttColl
                Dim AttDef As AttributeReference = ObjId.GetObject(OpenMode.ForRead)
                ' Keys are upper-cased. Repeated tags are joined with a space, so two "NOTE"
                ' attributes "A" and "B" give "A B".
                If AttDic.ContainsKey(AttDef.Tag.ToUpper) Then
                    AttDic(AttDef.Tag.ToUpper) &= " " & AttDef.TextString
                Else
                    AttDic.Add(AttDef.Tag.ToUpper, AttDef.TextString)
                End If
            Next
        End If
        Return AttDic
    End Function
    ''' <summary>
    ''' Get dictionary with Properties Value (key=PropertyName - Value = Value)
    ''' </summary>
    ''' <param name="BlkRef">blockreference</param>
    ''' <returns>Properties Value</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetProperties(BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim PrpDic As New Dictionary(Of String, String)
        If BlkRef.IsDynamicBlock Then
            Dim DynPrc As DynamicBlockReferencePropertyCollection = BlkRef.DynamicBlockReferencePropertyCollection
            For Each DynPro As DynamicBlockReferenceProperty In DynPrc
                ' Only the first property of each name is kept, and its value is stored as
                ' ToString text.
                If PrpDic.ContainsKey(DynPro.PropertyName) = False Then PrpDic.Add(DynPro.PropertyName, DynPro.Value.ToString)
            Next
        End If
        Return PrpDic
    End Function
    ''' <summary>
    ''' Move block to newloc
    ''' </summary>
    ''' <param name="BlkRef">blockreference</param>
    ''' <param name="NewLoc">new position</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Sub MoveTo(BlkRef As BlockReference, NewLoc As Point3d)
        Dim UseVec As Vector3d = BlkRef.Position.GetVectorTo(NewLoc)
        BlkRef.TransformBy(Matrix3d.Displacement(UseVec))
    End Sub
    ''' <summary>
    '''Define AttrivuteReference with value of dictionary (Key=Tag, Value=TextString)
    ''' </summary>
    ''' <param name="BlkRef">blockreference</param>
    ''' <param name="AttDic">Dictionary with Key=Tag, Value=TextString</param>
    ''' <returns>Always False</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function SetAttributes(BlkRef As BlockReference, AttDic As Dictionary(Of String, String)) As Boolean
        Dim FncRef As Boolean = False
        If BlkRef.AttributeCollection.Count > 0 Then
            Dim AttColl As AttributeCollection = BlkRef.AttributeCollection
            For Each ObjId As ObjectId In AttColl
                Dim AttRef As AttributeReference = ObjId.GetObject(OpenMode.ForWrite)
                ' Lookup uses the upper-cased tag, so the dictionary needs upper-case keys unless
                ' it was built case-insensitive. GetAttributes output fits directly.
                If AttDic.ContainsKey(AttRef.Tag.ToUpper) Then
                    AttRef.TextString = AttDic(AttRef.Tag.ToUpper)
                End If
            Next
        End If
        ' Always returns False.
        Return FncRef
    End Function
    ''' <summary>
    '''Define Properties with value of dictionary    
    ''' </summary>
    ''' <param name="BlkRef">blockreference</param>
    ''' <param name="PrpDic">Dictionary with Key=PropertyName, Value=Value as string</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Sub SetProperties(BlkRef As BlockReference, PrpDic As Dictionary(Of String, String))
        If BlkRef.IsDynamicBlock Then
            Dim DynPrc As DynamicBlockReferencePropertyCollection = BlkRef.DynamicBlockReferencePropertyCollection
            For Each DynPro As DynamicBlockReferenceProperty In DynPrc
                ' Read-only properties and names missing from the dictionary are skipped.
                If PrpDic.ContainsKey(DynPro.PropertyName) AndAlso DynPro.ReadOnly = False Then
                    Select Case DynPro.PropertyTypeCode
                        Case 1
                            ' For type code 1, numeric text is stored as Double where the property
                            ' holds a number, and anything else (a visibility state named "2") as
                            ' the raw string.
                            If IsNumeric(PrpDic.Item(DynPro.PropertyName)) AndAlso TypeOf DynPro.Value Is Double Then
                                DynPro.Value = CDbl(PrpDic.Item(DynPro.PropertyName))
                            Else
                                DynPro.Value = PrpDic.Item(DynPro.PropertyName)
                            End If
                        Case 11
                            Dim SngStr As String = PrpDic.Item(DynPro.PropertyName)
                            ' Expects "(x,y,z)", for example "(1,2,0)" gives Point3d(1,2,0). Fewer
                            ' than three parts throws, and CDbl follows the current culture.
                            Dim CooStr As New List(Of String)(SngStr.Replace("(", "").Replace(")", "").Split(","c))
                            DynPro.Value = New Point3d(CDbl(CooStr.Item(0)), CDbl(CooStr.Item(1)), CDbl(CooStr.Item(2)))
                        Case 40
                            DynPro.Value = CDbl(PrpDic.Item(DynPro.PropertyName))
                        Case Else
                            DynPro.Value = System.Convert.ChangeType(PrpDic.Item(DynPro.PropertyName), DynPro.Value.GetType())
                    End Select
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' transform to polylines (no recursive, for recursive call ToPolyline for each objects in "xxx".ExplodedObjects)
    ''' </summary>
    ''' <param name="BlkRef">Autocad blockreference</param>
    ''' <returns>list of autocad polylines</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToPolylines(BlkRef As BlockReference) As List(Of Polyline)
        Dim PlyLst As New List(Of Polyline)
        Dim CurDb As Database = BlkRef.Database
        Dim LayTab As LayerTable = CurDb.LayerTableId.GetObject(OpenMode.ForRead)
        'use explodedobject because need transformations
        Dim TotObj As List(Of Entity) = BlkRef.ExplodedObjects
        For Each EntLin As Entity In TotObj
            If TypeOf EntLin Is DBText Then
                ' Single-line text goes through MText so that both text kinds share one
                ' conversion.
                Dim BunLst As List(Of Polyline) = DirectCast(EntLin, DBText).ToMtext.ToPolylines
                PlyLst.AddRange(BunLst.ToArray)
            ElseIf TypeOf EntLin Is MText Then
                Dim BunLst As List(Of Polyline) = DirectCast(EntLin, MText).ToPolylines
                PlyLst.AddRange(BunLst.ToArray)
            Else
                Dim ObjLst As List(Of Point3d) = SupExtEntity.Points(EntLin, -1)
                ' Entities yielding fewer than two points produce no polyline.
                If ObjLst.Count > 1 Then
                    Dim PolObj As New Polyline(ObjLst.Count)
                    PolObj.SetPropertiesFrom(EntLin)
                    ' Colour 256 is ByLayer. It is replaced by the layer's ACI colour so the
                    ' polyline keeps its look on any layer. Layers with true colour stay ByLayer.
                    If PolObj.ColorIndex = ColorByLayer Then
                        Dim LayTblRec As LayerTableRecord = LayTab.Item(PolObj.Layer).GetObject(OpenMode.ForRead)
                        If LayTblRec.Color.ColorMethod = Teigha.Colors.ColorMethod.ByAci Then
                            PolObj.ColorIndex = LayTblRec.Color.ColorIndex
                        End If
                    End If
                    For Ind As Integer = 0 To ObjLst.Count - 1
                        ' Zero bulge gives straight segments only.
                        PolObj.AddVertexAt(Ind, ObjLst.Item(Ind).To2D, 0, 0, 0)
                    Next
                    PlyLst.Add(PolObj)
                End If
            End If
        Next
        ' The exploded clones never joined the database, so they are disposed here once the
        ' polylines are built.
        For Each EntObj As Entity In TotObj
            EntObj.Dispose()
        Next
        Return PlyLst
    End Function
End Module
