#Region " Imports "
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.Runtime.DisposableWrapper

Imports pdf = Autodesk.AutoCAD.Publishing
#End Region

#Region " Module SupExtBlockRef "
''' <summary>
''' Helpers for block references. Most members call GetObject or change the reference, so they
''' need an open transaction and a reference opened for write where they modify it.
''' </summary>
Public Module SupExtBlockRef

#Region " sub AttrOrient "
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub AttrOrient(ByVal BlkRef As BlockReference)
        Dim ObjID As ObjectId
        Dim AttrRef As AttributeReference

        ' Needs a transaction, because every attribute is opened for write.
        For Each ObjID In BlkRef.AttributeCollection
            AttrRef = ObjID.GetObject(OpenMode.ForWrite)
            ' Only middle-centre attributes with a rotation above 90° and up to 270° are
            ' turned by 180° so they read upright. For example, π becomes 2π, and 3π/2 becomes
            ' 5π/2, which is not brought back into 0 to 2π.
            If AttrRef.HorizontalMode = TextHorizontalMode.TextCenter AndAlso AttrRef.VerticalMode = TextVerticalMode.TextVerticalMid AndAlso AttrRef.Rotation > Math.PI / 2 AndAlso AttrRef.Rotation <= Math.PI * 3 / 2 Then
                AttrRef.Rotation += Math.PI
            End If
        Next
    End Sub
#End Region

#Region " Function EffectiveName "
    ''' <summary>
    ''' Returns the effective name of the BlockReference.
    ''' </summary>
    ''' <param name="BlkRef">The BlockReference object to retrieve the effective name</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function EffectiveName(ByVal BlkRef As BlockReference) As String
        Dim BlkDef As BlockTableRecord = Nothing

        ' An anonymous "*U" name means the reference's display was changed, so the name is
        ' read from the dynamic block definition instead of the anonymous one.
        If BlkRef.IsDynamicBlock Or BlkRef.Name.StartsWith("*U", StringComparison.InvariantCultureIgnoreCase) Then
            BlkDef = BlkRef.DynamicBlockTableRecord.GetObject(OpenMode.ForRead)
        Else
            BlkDef = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)
        End If

        Return BlkDef.Name
    End Function
#End Region

#Region " Function ExplodedObjects "
    ''' <summary>
    ''' Returns the objects list exploded from the BlockReference recursively.
    ''' </summary>
    ''' <param name="BlkRef">The BlockReference object to be exploded</param>
    ''' <param name="DelOld">True to erase or False to keep the BlockReference in the drawing after retrieving the exploded objects list</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ExplodedObjects(ByVal BlkRef As BlockReference, Optional ByVal DelOld As Boolean = True) As List(Of Entity)
        Dim NewScl As Double
        Dim ExpLst As New List(Of Entity)

        Using Trans As Transaction = BlkRef.Database.TransactionManager.StartTransaction
            ' A reference with equal X and Y but a different Z gets Z set to X, for example
            ' (2,2,1) becomes (2,2,2). This change is committed even when DelOld is False.
            If BlkRef.ScaleFactors.X = BlkRef.ScaleFactors.Y AndAlso Not BlkRef.ScaleFactors.Z.Equals(BlkRef.ScaleFactors.X) Then
                BlkRef.UpgradeOpen()
                NewScl = BlkRef.ScaleFactors.X
                BlkRef.ScaleFactors = New Scale3d(NewScl, NewScl, NewScl)
            End If

            ' The collected entities are clones that are not added to any database. The caller
            ' owns them and must dispose or append them.
            ExplodedRecursive(BlkRef, BlkRef.BlockTransform, ExpLst)

            ' Erasing happens after exploding, because the recursion still reads the
            ' reference's definition and attributes.
            If DelOld Then
                BlkRef.UpgradeOpen()
                BlkRef.Erase()
            End If

            Trans.Commit()
        End Using

        Return ExpLst
    End Function
    ''' <summary>
    ''' Returns the exploded objects into the list of Entity by the recursive loops in blocks contain blocks.
    ''' </summary>
    ''' <param name="BlkRef">The BlockReference object to be exploded</param>
    ''' <param name="UseMat">The Matrix3d object computes the translation. This parameter use as Vector 3D used for shifting points.</param>
    ''' <param name="AppLst">A list of Entity object use to collect the exploded objects (Must be in Extension Method to use without keyword ByRef).</param>
    <System.Runtime.CompilerServices.Extension()> _
    Private Sub ExplodedRecursive(ByVal BlkRef As BlockReference, ByVal UseMat As Matrix3d, ByRef AppLst As List(Of Entity))
        Dim CloEnt As Entity
        Dim ObjDBO As DBObject
        Dim BlkRec As BlockTableRecord = BlkRef.BlockTableRecord.GetObject(OpenMode.ForRead)

        For Each ObjID As ObjectId In BlkRec
            ObjDBO = ObjID.GetObject(OpenMode.ForRead)
            CloEnt = TryCast(ObjDBO.Clone, Entity)
            'If the Entity contain value then the following processes
            If TypeOf CloEnt Is BlockReference Then
                Dim SubBlkRef As BlockReference = DirectCast(CloEnt, BlockReference)
                ' The nested transform is applied first and the parent's after it, so deeper
                ' levels stack correctly. Nested references themselves are never added, only
                ' their contents.
                ExplodedRecursive(SubBlkRef, SubBlkRef.BlockTransform.PreMultiplyBy(UseMat), AppLst)
            ElseIf TypeOf CloEnt Is AttributeDefinition Then
                Try
                    CloEnt.TransformBy(UseMat)
                    Dim AttrDef As AttributeDefinition = DirectCast(CloEnt, AttributeDefinition)
                    ' Attribute definitions become plain text carrying the value of the
                    ' attribute with the same tag. If no tag matches, the text is left empty.
                    Dim SetTxt As New DBText
                    SetTxt.SetPropertiesFrom(BlkRef)
                    SetTxt.Position = AttrDef.Position
                    SetTxt.HorizontalMode = AttrDef.HorizontalMode
                    SetTxt.VerticalMode = AttrDef.VerticalMode
                    ' Left/baseline text is placed by Position alone. The alignment point is
                    ' copied only for other justifications.
                    If SetTxt.VerticalMode <> TextVerticalMode.TextBase OrElse _
                       SetTxt.HorizontalMode <> TextHorizontalMode.TextLeft Then SetTxt.AlignmentPoint = AttrDef.AlignmentPoint
                    SetTxt.Height = AttrDef.Height
                    SetTxt.Rotation = AttrDef.Rotation
                    SetTxt.TextStyleId = AttrDef.TextStyleId
                    SetTxt.WidthFactor = AttrDef.WidthFactor
                    For Each AttObjID As ObjectId In BlkRef.AttributeCollection
                        Dim AttrRef As AttributeReference = AttObjID.GetObject(OpenMode.ForRead)
                        If AttrRef.Tag = AttrDef.Tag Then
                            SetTxt.TextString = AttrRef.TextString
                            Exit For
                        End If
                    Next
                    AppLst.Add(SetTxt)
                Catch ex As Exception
                    'do nothing
                End Try
            Else
                ' Invisible entities are left out of the result.
                If CloEnt.Visible Then
                    CloEnt.TransformBy(UseMat)
                    CloEnt.SetPropertiesFrom(BlkRef)
                    AppLst.Add(CloEnt)
                End If
            End If
        Next
    End Sub
#End Region

#Region " Function GetAttributes "
    ''' <summary>
    ''' Returns a Dictionary with Attribute Tag as Key and Attribute Value as Value of the BlockReference.
    ''' </summary>
    ''' <param name="BlkRef">The BlockReference object to retrieve its attributes</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetAttributes(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim BlkAtt As New Dictionary(Of String, String)
        Dim AttCol As AttributeCollection
        Dim ObjID As ObjectId
        Dim AttRef As AttributeReference

        If BlkRef.AttributeCollection.Count > 0 Then
            AttCol = BlkRef.AttributeCollection
            For Each ObjID In AttCol
                AttRef = ObjID.GetObject(OpenMode.ForRead)
                ' Tags are keyed in upper case. Repeated tags are joined with a space, for
                ' example "A" and "B" give "A B".
                If BlkAtt.ContainsKey(AttRef.Tag.ToUpper) Then
                    BlkAtt(AttRef.Tag.ToUpper) &= " " & AttRef.TextString
                Else
                    BlkAtt.Add(AttRef.Tag.ToUpper, AttRef.TextString)
                End If
            Next
        End If

        Return BlkAtt
    End Function
#End Region

#Region " Function GetProperties "
    ''' <summary>
    ''' Returns a Dictionary with Property Name as Key and Property Value as Value of the BlockReference.
    ''' </summary>
    ''' <param name="BlkRef">The BlockReference object to retrieve its dynamic properties</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetProperties(ByVal BlkRef As BlockReference) As Dictionary(Of String, String)
        Dim BlkDPr As New Dictionary(Of String, String)
        Dim DPrCol As DynamicBlockReferencePropertyCollection
        Dim DPrRef As DynamicBlockReferenceProperty

        If BlkRef.IsDynamicBlock Then
            DPrCol = BlkRef.DynamicBlockReferencePropertyCollection
            For Each DPrRef In DPrCol
                ' Only the first property with a given name is kept; later duplicates are
                ' ignored.
                If BlkDPr.ContainsKey(DPrRef.PropertyName) Then
                Else
                    BlkDPr.Add(DPrRef.PropertyName, DPrRef.Value.ToString)
                End If
            Next
        End If

        Return BlkDPr
    End Function
#End Region

#Region " Sub MoveTo "
    ''' <summary>
    ''' Relocates the BlockReference object to another location.
    ''' </summary>
    ''' <param name="BlkRef">The BlockReference object to be relocated</param>
    ''' <param name="NewLoc">The new location of the BlockReference object</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub MoveTo(ByVal BlkRef As BlockReference, ByVal NewLoc As Point3d)
        ' The move is a displacement from the insertion point. For example, (1,1,0) to (4,5,0)
        ' moves by (3,4,0), carrying attributes along.
        Dim tVexVec As Vector3d = BlkRef.Position.GetVectorTo(NewLoc)
        BlkRef.TransformBy(Matrix3d.Displacement(tVexVec))
    End Sub
#End Region

#Region " Function SetAttributes "
    ''' <summary>
    ''' Returns a Boolean with new set of attributes to the exisiting BlockReference.
    ''' </summary>
    ''' <param name="BlkRef">The BlockReference object to be set with new attributes</param>
    ''' <param name="AttDic">A Dictionary with Attribute Tag as Key and Attribute Value as Value</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function SetAttributes(ByVal BlkRef As BlockReference, ByVal AttDic As Dictionary(Of String, String)) As Boolean
        Dim ChkBoo As Boolean = False
        Dim AttCol As AttributeCollection
        Dim ObjID As ObjectId
        Dim AttRef As AttributeReference

        If BlkRef.AttributeCollection.Count > 0 Then
            AttCol = BlkRef.AttributeCollection
            For Each ObjID In AttCol
                AttRef = ObjID.GetObject(OpenMode.ForWrite)
                ' The lookup uses the upper-cased tag, so AttDic keys must be upper case
                ' unless its comparer ignores case.
                If AttDic.ContainsKey(AttRef.Tag.ToUpper) Then AttRef.TextString = AttDic(AttRef.Tag.ToUpper)
            Next
        End If

        Return ChkBoo
    End Function
#End Region

#Region " Sub SetProperties "
    ''' <summary>
    ''' Changes the properties of existing BlockReference.
    ''' </summary>
    ''' <param name="BlkRef">The BlockReference object to be changed properties</param>
    ''' <param name="PrpDic">A Dictionary with Property Name as Key and Property Value as Value</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetProperties(ByVal BlkRef As BlockReference, ByVal PrpDic As Dictionary(Of String, String))
        Dim DPrCol As DynamicBlockReferencePropertyCollection
        Dim DPrRef As DynamicBlockReferenceProperty
        Dim PrpLst As List(Of String)
        Dim TriStr As String

        If BlkRef.IsDynamicBlock Then
            DPrCol = BlkRef.DynamicBlockReferencePropertyCollection
            For Each DPrRef In DPrCol
                ' Names are matched with PrpDic's own comparer. Missing names and read-only
                ' properties are skipped.
                If PrpDic.ContainsKey(DPrRef.PropertyName) Then
                    If Not DPrRef.ReadOnly Then
                        Select Case DPrRef.PropertyTypeCode
                            Case 1
                                ' Text that looks numeric is stored as Double where the property
                                ' holds a number, and other text (a visibility state named "2")
                                ' is stored as it is.
                                If IsNumeric(PrpDic(DPrRef.PropertyName)) AndAlso TypeOf DPrRef.Value Is Double Then
                                    DPrRef.Value = CDbl(PrpDic(DPrRef.PropertyName))
                                Else
                                    DPrRef.Value = PrpDic(DPrRef.PropertyName)
                                End If
                            Case 11
                                TriStr = PrpDic(DPrRef.PropertyName)
                                ' A point is written as "(x,y,z)". The parentheses are
                                ' removed, and at least three comma-separated numbers are
                                ' needed, for example "(1.5,2,0)" gives Point3d(1.5, 2, 0).
                                TriStr = TriStr.Replace("(", "").Replace(")", "")
                                PrpLst = New List(Of String)(TriStr.Split(","c))
                                DPrRef.Value = New Point3d(CDbl(PrpLst(0)), CDbl(PrpLst(1)), CDbl(PrpLst(2)))
                            Case 40
                                DPrRef.Value = CDbl(PrpDic(DPrRef.PropertyName))
                            Case Else
                                DPrRef.Value = PrpDic(DPrRef.PropertyName)
                        End Select
                    End If
                End If
            Next
        End If
    End Sub
#End Region

#Region " Function ToPolylines "
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToPolylines(ByVal BlkRef As BlockReference) As List(Of Polyline)
        Dim Pliness As New List(Of Polyline)

        With BlkRef.Database
            Dim LayTbl As LayerTable = .LayerTableId.GetObject(OpenMode.ForRead)
            ' The block is always erased from the drawing by this call.
            Dim ObjLst As List(Of Entity) = BlkRef.ExplodedObjects(True)

            Dim PliLst As List(Of Polyline)
            Dim MPLst As List(Of Polyline)
            Dim LPts As List(Of Point3d)
            Dim Plin As Polyline
            Dim LTRec As LayerTableRecord

            For Each BEnt As Entity In ObjLst
                If TypeOf BEnt Is DBText Then
                    PliLst = DirectCast(BEnt, DBText).ToMtext.ToPolylines
                    Pliness.AddRange(PliLst.ToArray)
                ElseIf TypeOf BEnt Is MText Then
                    MPLst = DirectCast(BEnt, MText).ToPolylines
                    Pliness.AddRange(MPLst.ToArray)
                Else
                    ' Entities yielding fewer than two points produce no polyline.
                    LPts = BEnt.Points(-1)
                    If LPts.Count > 1 Then
                        Plin = New Polyline(LPts.Count)
                        Plin.SetPropertiesFrom(BEnt)
                        ' A ByLayer colour (256) is replaced by the layer's index colour, so
                        ' the polyline keeps its look on any layer. Layers using true colours
                        ' leave it ByLayer.
                        If Plin.ColorIndex = 256 Then
                            LTRec = LayTbl(Plin.Layer).GetObject(OpenMode.ForRead)
                            If LTRec.Color.ColorMethod = Autodesk.AutoCAD.Colors.ColorMethod.ByAci Then Plin.ColorIndex = LTRec.Color.ColorIndex
                        End If
                        For Itm As Integer = 0 To LPts.Count - 1
                            ' Bulge and widths are 0, so every segment is straight with no
                            ' width.
                            Plin.AddVertexAt(Itm, LPts(Itm).To2D, 0, 0, 0)
                        Next
                        Pliness.Add(Plin)
                    End If
                End If
            Next

            ' The exploded clones belong to no database and are no longer needed once the
            ' polylines exist.
            For Each BEnt As Entity In ObjLst
                BEnt.Dispose()
            Next
        End With

        Return Pliness
    End Function
#End Region

End Module
#End Region
