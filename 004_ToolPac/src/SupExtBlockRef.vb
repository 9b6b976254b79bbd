Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' Expanded methods for : BlockReference class - Collection of my custom extensions methods for the BlockReference class
''' </summary>
Public Module SupExtBlockRef
    ''' <summary>
    ''' Correct the rotation of texts in block, setting in norder to get a better reading of them
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AttrOrient(ByVal BlkRef As BlockReference)
        ' Each attribute is opened for write, so this needs an open transaction and a reference
        ' whose attributes can be modified.
        For Each xAttRefID As ObjectId In BlkRef.AttributeCollection
            Dim xAttRef As AttributeReference = xAttRefID.GetObject(OpenMode.ForWrite)
            ' Only middle-centred text is flipped, because its alignment point is the text centre
            ' and turning it by pi keeps it in place. Rotations up to pi/2 already read left to
            ' right and are left alone.
            If xAttRef.HorizontalMode = TextHorizontalMode.TextCenter AndAlso xAttRef.VerticalMode = TextVerticalMode.TextVerticalMid AndAlso xAttRef.Rotation > Math.PI / 2 Then
                ' Rotations in (pi/2, 3pi/2] are turned half a circle, so pi becomes 2pi and 2.0
                ' becomes about 5.14. Anything above 3pi/2 stays as it is.
                If xAttRef.Rotation <= 3 * Math.PI / 2 Then xAttRef.Rotation += Math.PI
            End If
        Next
    End Sub
    ''' <summary>
    ''' Get the effective name if the Blkref is dynaminc
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function EffectiveName(ByVal BlkRef As BlockReference) As String
        Dim BlockRecord As BlockTableRecord = Nothing
        ' Anonymous *U records are the per-reference copies of dynamic blocks, so their own name
        ' says nothing; the name is taken from the dynamic block definition instead.
        If BlkRef.IsDynamicBlock Or BlkRef.Name.StartsWith("*U", StringComparison.InvariantCultureIgnoreCase) Then
            BlockRecord = BlkRef.DynamicBlockTableRecord.GetObject(OpenMode.ForRead)
        Else
            BlockRecord = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
        End If
        Return BlockRecord.Name
    End Function
    ''' <summary>
    ''' Explode the block returning a list of entities not assigned to any database (could be erased - undo)
    '''    Contrary to the native autocad explode no layers are created; all objects have same layer and properties of the block
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <param name="DelOld">Delte the old block reference or not</param>
    ''' <returns>List of entities</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ExplodedObjects(ByVal BlkRef As BlockReference, Optional DelOld As Boolean = True) As List(Of Entity)
        Dim AppLst As New List(Of Entity)
        Using xTrans As Transaction = BlkRef.Database.TransactionManager.StartTransaction
            ' if scale is not a regular scale correct it
            If BlkRef.ScaleFactors.X = BlkRef.ScaleFactors.Y AndAlso Not BlkRef.ScaleFactors.Z = BlkRef.ScaleFactors.X Then
                BlkRef.UpgradeOpen()
                Dim tmp = BlkRef.ScaleFactors.X
                BlkRef.ScaleFactors = New Scale3d(tmp, tmp, tmp)
            End If
            ' capture all the sobjects recursively from block itself
            ExplodedRecursive(BlkRef, BlkRef.BlockTransform, AppLst)
            If DelOld Then
                If Not BlkRef.IsWriteEnabled Then BlkRef.UpgradeOpen()
                BlkRef.Erase()
            End If
            xTrans.Commit()
        End Using
        Return AppLst
    End Function
    Private Sub ExplodedRecursive(ByVal BlkRef As BlockReference, ByVal UseMat As Matrix3d, ByRef AppLst As List(Of Entity))
        Dim xBts As BlockTableRecord = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
        For Each objId As ObjectId In xBts
            Dim tmpEnt As Entity = TryCast(objId.GetObject(OpenMode.ForRead).Clone, Entity)
            Select Case True
                Case TypeOf tmpEnt Is BlockReference
                    Dim tBR As BlockReference = tmpEnt
                    ' Nested references are not returned themselves. Their contents are walked
                    ' with the nested transform premultiplied by the parent one, so coordinates
                    ' end up in the outer block's space. Their entities take their properties from
                    ' the nested reference.
                    ExplodedRecursive(tBR, tBR.BlockTransform.PreMultiplyBy(UseMat), AppLst)
                    tBR.Dispose()
                Case TypeOf tmpEnt Is AttributeDefinition
                    ' some is needed in order to get same result texts in exploded than in original block
                    Try
                        ' The definition is transformed first so the position and alignment point
                        ' read below are in final coordinates.
                        tmpEnt.TransformBy(UseMat)
                        Dim tmpAtr = DirectCast(tmpEnt, AttributeDefinition)
                        Dim tmpTxt As New DBText
                        tmpTxt.SetPropertiesFrom(BlkRef)
                        tmpTxt.Position = tmpAtr.Position
                        tmpTxt.HorizontalMode = tmpAtr.HorizontalMode
                        tmpTxt.VerticalMode = tmpAtr.VerticalMode
                        If Not tmpTxt.VerticalMode = 0 OrElse Not tmpTxt.HorizontalMode = 0 Then
                            tmpTxt.AlignmentPoint = tmpAtr.AlignmentPoint
                        End If
                        tmpTxt.Height = tmpAtr.Height
                        ' Text comes from the attribute reference with the same tag; when none
                        ' matches, the text stays empty.
                        For Each xID In BlkRef.AttributeCollection
                            Dim xAttRef As AttributeReference = xID.GetObject(OpenMode.ForRead)
                            If xAttRef.Tag = tmpAtr.Tag Then
                                tmpTxt.TextString = xAttRef.TextString
                                Exit For
                            End If
                        Next
                        AppLst.Add(tmpTxt)
                    Catch ex As Exception
                        ' nothing to do
                    Finally
                        tmpEnt.Dispose()
                    End Try
                ' This is a Case True select on a boolean, so invisible entities match no case and
                ' are dropped.
                Case tmpEnt.Visible
                    tmpEnt.TransformBy(UseMat)
                    tmpEnt.SetPropertiesFrom(BlkRef)
                    AppLst.Add(tmpEnt)
                Case Else
                    tmpEnt.Dispose()
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Geta dictionary of the attributes of the block
    ''' Each attribute if a key pair of tag (in capitals) and text
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <returns>Dictionary with each attribute as a key pair of tag and text</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetAttributes(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim AppDic As New Dictionary(Of String, String)
        If BlkRef.AttributeCollection.Count > 0 Then
            Dim xAtrCll As AttributeCollection = BlkRef.AttributeCollection
            For Each xID In xAtrCll
                Dim xAttRef As AttributeReference = xID.GetObject(OpenMode.ForRead)
                ' Tags are upper-cased, so tags differing only in case share one key. Texts of a
                ' repeated key are joined with a space, so NAME "A" and NAME "B" give "A B".
                If AppDic.ContainsKey(xAttRef.Tag.ToUpper) Then
                    AppDic(xAttRef.Tag.ToUpper) &= " " & xAttRef.TextString
                Else
                    AppDic.Add(xAttRef.Tag.ToUpper, xAttRef.TextString)
                End If
            Next
        End If
        Return AppDic
    End Function
    ''' <summary>
    ''' Get a dictionary of the properties of a block reference
    ''' Each property is a key pair with property name and value
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <returns>Dictionary with each property as a key pair of name and value</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetProperties(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim AppDic As New Dictionary(Of String, String)
        If BlkRef.IsDynamicBlock Then
            Dim xPrpCll = BlkRef.DynamicBlockReferencePropertyCollection
            For Each x As DynamicBlockReferenceProperty In xPrpCll
                ' When a property name repeats, the first occurrence wins. Non-dynamic references
                ' give an empty dictionary.
                If Not AppDic.ContainsKey(x.PropertyName) Then
                    AppDic.Add(x.PropertyName, x.Value.ToString)
                End If
            Next
        End If
        Return AppDic
    End Function
    ''' <summary>
    ''' Move the blockreference to a new location
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <param name="NewLoc">new location</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub MoveTo(ByVal BlkRef As BlockReference, ByVal NewLoc As Point3d)
        ' The move uses the vector from the insertion point, so rotation and scale are untouched;
        ' the reference must be open for write.
        Dim xVctTo As Vector3d = BlkRef.Position.GetVectorTo(NewLoc)
        BlkRef.TransformBy(Matrix3d.Displacement(xVctTo))
    End Sub
    ''' <summary>
    ''' Set values to the attributes of the blockreference
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <param name="AttDic">Dictionary with each attribute as a key pair of tag and text</param>
    ''' <returns>Always returns False</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SetAttributes(ByVal BlkRef As BlockReference, ByVal AttDic As Dictionary(Of String, String)) As Boolean
        Dim xAppBln As Boolean = False
        If BlkRef.AttributeCollection.Count > 0 Then
            Dim xAtrCll As AttributeCollection = BlkRef.AttributeCollection
            For Each xID In xAtrCll
                Dim xAttRef As AttributeReference = xID.GetObject(OpenMode.ForWrite)
                ' Dictionary keys must be upper case to match, as GetAttributes produces them;
                ' tags not in the dictionary keep their text.
                If AttDic.ContainsKey(xAttRef.Tag.ToUpper) Then
                    xAttRef.TextString = AttDic(xAttRef.Tag.ToUpper)
                End If

            Next
        End If
        Return xAppBln
    End Function
    ''' <summary>
    ''' Set values to the properties of the blockreference
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <param name="PrpDic">Dictionary with each attribute as a key pair of tag and text</param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetProperties(ByVal BlkRef As BlockReference, ByVal PrpDic As Dictionary(Of String, String))
        If BlkRef.IsDynamicBlock Then
            Dim xPrpCll = BlkRef.DynamicBlockReferencePropertyCollection
            For Each pr As DynamicBlockReferenceProperty In xPrpCll
                ' Names are matched exactly, case included, and read-only properties are skipped
                ' without notice.
                If PrpDic.ContainsKey(pr.PropertyName) Then
                    If pr.ReadOnly = False Then
                        Select Case pr.PropertyTypeCode
                            Case 1 'could be any number
                                ' Numeric text is stored as a double where the property holds a
                                ' number, anything else (a visibility state named "2") as a string;
                                ' the conversion follows the current culture.
                                If IsNumeric(PrpDic(pr.PropertyName)) AndAlso TypeOf pr.Value Is Double Then pr.Value = CDbl(PrpDic(pr.PropertyName)) Else pr.Value = PrpDic(pr.PropertyName)
                                Exit Select
                            Case 11 'point
                                Dim xStr As String = PrpDic(pr.PropertyName)
                                ' Expects three comma-separated numbers with parentheses optional,
                                ' such as "(1,2,0)"; fewer parts throw.
                                Dim xplst As New List(Of String)(xStr.Replace("(", "").Replace(")", "").Split(","))
                                pr.Value = New Point3d(CDbl(xplst(0)), CDbl(xplst(1)), CDbl(xplst(2)))
                                Exit Select
                            Case 40 '40 double
                                pr.Value = CDbl(PrpDic(pr.PropertyName))
                            Case Else
                                pr.Value = CStr(PrpDic(pr.PropertyName))
                        End Select

                    End If
                End If

            Next
        End If
    End Sub
    ''' <summary>
    ''' Transforms the block reference into polylines elements
    ''' </summary>
    ''' <param name="BlkRef">Block reference</param>
    ''' <returns>List of polylines</returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToPolylines(ByVal BlkRef As BlockReference) As List(Of Polyline)
        Dim myPolys As New List(Of Polyline)
        Dim xLayTbl = DirectCast(BlkRef.Database.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
        ' DelOld defaults to True, so the source reference is erased from the drawing.
        Dim xExplObs = ExplodedObjects(BlkRef)
        For Each xObj In xExplObs
            If TypeOf xObj Is DBText Then
                Dim myPltArr = DirectCast(xObj, DBText).ToMtext.ToPolylines.ToArray
                myPolys.AddRange(myPltArr)
            ElseIf TypeOf xObj Is MText Then
                Dim myPltArr = DirectCast(xObj, MText).ToPolylines.ToArray
                myPolys.AddRange(myPltArr)
            Else
                Dim myPnts = xObj.Points
                ' Entities giving fewer than two points are dropped.
                If myPnts.Count > 1 Then
                    Dim myPlt As New Polyline(myPnts.Count)
                    myPlt.SetPropertiesFrom(xObj)
                    ' A ByLayer colour is replaced by the layer's index colour so the polyline
                    ' keeps its look wherever it goes. Layers with a true colour leave it ByLayer.
                    If myPlt.ColorIndex = ColorByLayer Then
                        Dim xlay = DirectCast(xLayTbl(myPlt.Layer).GetObject(OpenMode.ForRead), LayerTableRecord)
                        If xlay.Color.ColorMethod = Autodesk.AutoCAD.Colors.ColorMethod.ByAci Then
                            myPlt.ColorIndex = xlay.Color.ColorIndex
                        End If
                    End If
                    For i As Integer = 0 To myPnts.Count - 1
                        ' Bulges are zero, so every segment is straight.
                        myPlt.AddVertexAt(i, myPnts(i).To2D, 0, 0, 0)
                    Next i
                    myPolys.Add(myPlt)
                End If
            End If

        Next
        ' The exploded clones are in no database and are disposed once their polylines are built.
        For Each xObj In xExplObs
            xObj.Dispose()
        Next
        Return myPolys
    End Function
End Module
