' Creates, reads, updates, explodes and deletes block inserts and lines in an AutoCAD drawing,
' exchanging their properties through DsInsertX and DsLineX records. Most operations come as
' pairs. A handle-based entry opens the active document's database, starts its own transaction and
' resolves the handle to an object id. An overload taking a database, transaction and object id
' does the work inside the caller's transaction. Attribute values travel in dictionaries keyed by
' upper-cased tag. Read-only entries end their transaction without committing, while the ones that
' change the drawing commit it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Module GenOther

#Region "Insert"

    ''' <summary>
    ''' Add block insert from data.
    ''' </summary>
    ''' <remarks>Unchanged properties ANNO.</remarks>
    Function InsertAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord,
                        ByVal WrkDat As DsInsertX, Optional ByVal AttDic As Dictionary(Of String, String) = Nothing) As ObjectId
        ' Stays Null until the new reference is appended. The block definition is looked up by
        ' name through the block table indexer with no Has check, so it must already exist.
        InsertAddX = ObjectId.Null
        Dim BlkTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        Dim BlkTrc As BlockTableRecord = BlkTab(WrkDat.BlkNam).GetObject(OpenMode.ForRead)
        Dim IstPnt As Point3d = New Point3d(WrkDat.InsPnt.X, WrkDat.InsPnt.Y, WrkDat.InsPnt.Z)
        ' The reference points at the same block table entry that BlkTrc was opened from, so the
        ' attribute loop below reads the definition this insert uses.
        Using IntBlc As BlockReference = New BlockReference(IstPnt, BlkTab(WrkDat.BlkNam))
            ' Database defaults are applied first, so the explicit scale, layer, color and
            ' rotation that follow override them.
            IntBlc.SetDatabaseDefaults(DatBas)
            IntBlc.ScaleFactors = New Scale3d(WrkDat.Scale.X, WrkDat.Scale.Y, WrkDat.Scale.Z)
            IntBlc.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            IntBlc.Color = Value2Color(WrkDat.Color)
            IntBlc.Rotation = WrkDat.Rotate
            ' The reference is appended and registered before its attributes are built, because
            ' the field handling below needs its ObjectId. BlkRec must already be open for write.
            BlkRec.AppendEntity(IntBlc)
            TrnAct.AddNewlyCreatedDBObject(IntBlc, True)
            If BlkTrc.HasAttributeDefinitions Then
                ' Each AttributeDefinition in the definition yields one new AttributeReference on
                ' this insert. Other entities in the definition are skipped.
                For Each BlkOid As ObjectId In BlkTrc
                    Dim BlkEnt As Entity = TrnAct.GetObject(BlkOid, OpenMode.ForWrite)
                    If TypeOf (BlkEnt) Is AttributeDefinition Then
                        Using AttDef As AttributeDefinition = BlkEnt
                            Using AttRef As AttributeReference = New AttributeReference
                                AttRef.SetDatabaseDefaults(DatBas)
                                ' Copies the definition's text and properties and places them
                                ' through the insert's block transform, so the attribute follows
                                ' this insert's position, scale and rotation.
                                AttRef.SetAttributeFromBlock(AttDef, IntBlc.BlockTransform)
                                If AttDic IsNot Nothing Then
                                    ' Lookup is by upper-cased tag, so AttDic keys must be upper
                                    ' case. Tags missing from AttDic, or mapped to Nothing, keep
                                    ' the definition's default text.
                                    If AttDic.ContainsKey(AttRef.Tag.ToUpper) AndAlso AttDic(AttRef.Tag.ToUpper) IsNot Nothing Then
                                        AttRef.TextString = AttDic(AttRef.Tag.ToUpper)
                                    End If
                                End If
                                IntBlc.AttributeCollection.AppendAttribute(AttRef)
                                TrnAct.AddNewlyCreatedDBObject(AttRef, True)
                                ' A field in the attribute is reached through its extension
                                ' dictionary, then the ACAD_FIELD entry, then the TEXT field. The
                                ' "?BlockRefId" placeholder in the field code is replaced by an
                                ' _ObjId reference to this new insert, so the field resolves
                                ' against it.
                                If AttRef.HasFields Then
                                    Dim AttDdi As DBDictionary = TrnAct.GetObject(AttRef.ExtensionDictionary, OpenMode.ForRead)
                                    Dim AttFdd As DBDictionary = TrnAct.GetObject(AttDdi.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                                    Dim AttFld As Field = TrnAct.GetObject(AttFdd.GetAt("TEXT"), OpenMode.ForWrite)
                                    Dim CodStr As String = AttFld.GetFieldCode
                                    ' The object id's pointer value, rendered as a number, is the
                                    ' form the _ObjId field syntax embeds.
                                    Dim HndStr As String = IntBlc.ObjectId.OldIdPtr.ToString
                                    CodStr = CodStr.Replace("?BlockRefId", "%<\_ObjId " & HndStr & ">%")
                                    ' The rewritten code is wrapped back in field delimiters and
                                    ' assigned as the text, then evaluated so the displayed value
                                    ' is refreshed.
                                    AttRef.TextString = "%<" & CodStr & ">%"
                                    AttFld.Evaluate()
                                End If
                            End Using
                        End Using
                    End If
                Next
            End If
            ' Read inside the Using block while the wrapper is still valid.
            InsertAddX = IntBlc.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' Erases every INSERT in the active drawing whose block name matches BlkNam, found through an
    ''' editor SelectAll filter. Returns True only after the erase is committed. An invalid name or
    ''' an empty selection returns the default False.
    ''' </summary>
    Function InsertDeleteAll(ByVal BlkNam As String) As Boolean
        If Not IsValid(BlkNam) Then Exit Function
        Dim LibDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDbs As Transaction = LibDbs.TransactionManager.StartTransaction
            Dim EdtPrc As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            Try
                Dim TypVal2(1) As TypedValue
                TypVal2(0) = New TypedValue(DxfCode.Start, "INSERT")
                ' Selection filter strings are wildcard patterns, so characters such as * in
                ' BlkNam widen the match.
                TypVal2(1) = New TypedValue(DxfCode.BlockName, BlkNam)
                Dim SlcFlt As SelectionFilter = New SelectionFilter(TypVal2)
                ' SelectAll searches the whole drawing rather than the current view. If no entity
                ' matches, the status is not OK.
                Dim PmtRes As PromptSelectionResult = EdtPrc.SelectAll(SlcFlt)
                If PmtRes.Status = PromptStatus.OK Then
                    Dim SltSet As SelectionSet = PmtRes.Value
                    Dim SltObj() As ObjectId = SltSet.GetObjectIds()
                    For Each ObjOid As ObjectId In SltObj
                        ' Opened with openErased True, so an id that is already erased can still
                        ' be opened.
                        Dim ObjEnt As Entity = TrnDbs.GetObject(ObjOid, OpenMode.ForWrite, True)
                        ObjEnt.Erase()
                    Next
                    ' Commit is reached only on the OK path. Otherwise the transaction is disposed
                    ' uncommitted, after changing nothing.
                    TrnDbs.Commit()
                    InsertDeleteAll = True
                    Exit Function
                End If
            Finally

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Insert Object Explode To DrawingSpace.
    ''' </summary>
    ''' <param name="ObjHnd">Object Handle</param>
    ''' <returns>True on succeful</returns>
    Function InsertExplodeX(ByVal ObjHnd As Long) As Boolean
        ' The handle must name a block reference. Otherwise the lookup or the cast raises an
        ' exception before any commit, and the drawing is left unchanged rather than False being
        ' returned.
        Dim LibDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        InsertExplodeX = False
        Using TrnDbs As Transaction = LibDbs.TransactionManager.StartTransaction
            ' With createIfNotFound False, an unknown handle raises an error instead of yielding a
            ' new id.
            Dim InsOid As ObjectId = LibDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            ' ObjectId.GetObject opens through the top transaction, which here is TrnDbs.
            Dim InsBlk As BlockReference = InsOid.GetObject(OpenMode.ForWrite)
            ' The exploded pieces are added to whichever space owns the insert, and only then is
            ' the original erased.
            InsBlk.ExplodeToOwnerSpace()
            InsBlk.Erase()
            InsertExplodeX = True
            TrnDbs.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Get block insert data.
    ''' </summary>
    ''' <remarks>Unchanged properties ANNO.</remarks>
    Function InsertGetX(ByVal ObjHnd As Long, ByRef WrkDat As DsInsertX,
                  Optional ByRef AttCol As Dictionary(Of String, String) = Nothing) As Boolean
        ' Read-only wrapper. The transaction is disposed without commit because nothing is
        ' modified.
        InsertGetX = False
        Dim AttVal As New Dictionary(Of String, String)
        Dim LibDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDbs As Transaction = LibDbs.TransactionManager.StartTransaction
            Dim InsOid As ObjectId = LibDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            InsertGetX = InsertGetX(LibDbs, TrnDbs, InsOid, WrkDat, AttCol)
        End Using
    End Function

    ''' <summary>
    ''' Get block insert data.
    ''' </summary>
    ''' <remarks>Unchanged properties ANNO.</remarks>
    Function InsertGetX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal InsOid As ObjectId, ByRef WrkDat As DsInsertX,
                  Optional ByRef AttCol As Dictionary(Of String, String) = Nothing) As Boolean
        InsertGetX = False
        ' forceOpenOnLockedLayer is True, so inserts on locked layers can still be read.
        Dim InsBlk As BlockReference = TrnAct.GetObject(InsOid, OpenMode.ForRead, False, True)
        Dim InsRec As BlockTableRecord = TrnAct.GetObject(InsBlk.BlockTableRecord, OpenMode.ForRead)
        ' Only a record whose runtime type name is exactly BlockTableRecord is read. Otherwise the
        ' method returns False and leaves WrkDat untouched.
        If InsRec.GetType.Name = "BlockTableRecord" Then
            ' For a dynamic block, BlkNam gets the dynamic definition's name and AnoNam the name
            ' of the record the insert actually references. For a plain block, AnoNam is empty.
            If InsBlk.IsDynamicBlock Then
                Dim DynBlk As BlockTableRecord = TrnAct.GetObject(InsBlk.DynamicBlockTableRecord, OpenMode.ForRead)
                WrkDat.BlkNam = DynBlk.Name
                WrkDat.AnoNam = InsRec.Name
            Else
                WrkDat.BlkNam = InsRec.Name
                WrkDat.AnoNam = ""
            End If
            WrkDat.Color = Color2Value(InsBlk.Color)
            WrkDat.InsPnt.X = InsBlk.Position.X
            WrkDat.InsPnt.Y = InsBlk.Position.Y
            WrkDat.InsPnt.Z = InsBlk.Position.Z
            WrkDat.Layer = InsBlk.Layer
            WrkDat.Scale.X = InsBlk.ScaleFactors.X
            WrkDat.Scale.Y = InsBlk.ScaleFactors.Y
            WrkDat.Scale.Z = InsBlk.ScaleFactors.Z
            WrkDat.Rotate = InsBlk.Rotation
            WrkDat.HasAtt = IIf(InsBlk.AttributeCollection.Count > 0, True, False)
            ' Stores the handle's numeric value, the same form the handle-based entries accept.
            WrkDat.Handle = InsOid.Handle.Value
            If InsBlk.AttributeCollection.Count > 0 Then
                ' AttCol is replaced by a new dictionary only when attributes exist, otherwise the
                ' caller's value is left as passed. Tags that upper-case to the same key have
                ' their text concatenated. For example, two NOTE attributes reading "A" and "B"
                ' give "AB".
                AttCol = New Dictionary(Of String, String)
                Dim AttCln As AttributeCollection = InsBlk.AttributeCollection
                For Each AttInf As ObjectId In AttCln
                    Dim AttRef As AttributeReference = TrnAct.GetObject(AttInf, OpenMode.ForRead)
                    If AttCol.ContainsKey(AttRef.Tag.ToUpper()) Then
                        AttCol(AttRef.Tag.ToUpper()) &= AttRef.TextString
                    Else
                        AttCol.Add(AttRef.Tag.ToUpper(), AttRef.TextString)
                    End If
                Next
            End If
            InsertGetX = True
        End If
    End Function

    ''' <summary>
    ''' Get Block Insert Name.
    ''' </summary>
    ''' <param name="ObjHnd">Object Handle</param>
    ''' <returns>Block Insert Name</returns>
    Function InsertNameX(ByVal ObjHnd As Long) As String
        ' Returns the name of the record the insert references. For a dynamic block this can
        ' differ from the BlkNam that InsertGetX reports. Returns "" when the type check fails.
        InsertNameX = ""
        Dim LibDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDbs As Transaction = LibDbs.TransactionManager.StartTransaction
            Dim InsOid As ObjectId = LibDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim InsBlk As BlockReference = InsOid.GetObject(OpenMode.ForRead)
            Dim InsRec As BlockTableRecord = TrnDbs.GetObject(InsBlk.BlockTableRecord, OpenMode.ForRead)
            If InsRec.GetType.Name = "BlockTableRecord" Then
                InsertNameX = InsRec.Name
            End If
        End Using
    End Function

    ''' <summary>
    ''' Make the block insert static.
    ''' </summary>
    ''' <param name="ObjHnd">Object Handle</param>
    Sub InsertMakeStaticX(ByVal ObjHnd As Long)
        ' Converts the insert at the given handle in place and commits in a single transaction.
        Dim LibDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDbs As Transaction = LibDbs.TransactionManager.StartTransaction
            Dim InsOid As ObjectId = LibDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim InsBlk As BlockReference = InsOid.GetObject(OpenMode.ForWrite)
            InsBlk.ConvertToStaticBlock()
            TrnDbs.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Update block insert.
    ''' </summary>
    Function InsertUpdateX(ByVal ObjHnd As Long, ByVal WrkDat As DsInsertX,
                     Optional ByVal AttCol As Dictionary(Of String, String) = Nothing,
                     Optional ByVal AttOnl As Boolean = False) As Boolean
        ' The commit runs even when the overload returns False. That path makes no changes.
        InsertUpdateX = False
        Dim LibDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDbs As Transaction = LibDbs.TransactionManager.StartTransaction
            Dim InsOid As ObjectId = LibDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            InsertUpdateX = InsertUpdateX(LibDbs, TrnDbs, InsOid, WrkDat, AttCol, AttOnl)
            TrnDbs.Commit()
        End Using
    End Function
    ''' <summary>
    ''' Change block insert data.
    ''' </summary>
    Function InsertUpdateX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal PrcOid As ObjectId,
                   ByVal WrkDat As DsInsertX,
                  Optional ByVal AttCol As Dictionary(Of String, String) = Nothing,
                  Optional ByVal AttOnl As Boolean = False) As Boolean
        ' Only inserts whose layer exists and is unlocked are changed. The insert is opened for
        ' read and upgraded to write only after the lock check. Otherwise the method returns False
        ' without modifying anything.
        InsertUpdateX = False
        Dim InsBlk As BlockReference = TrnAct.GetObject(PrcOid, OpenMode.ForRead)
        Dim LayTab As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        If LayTab.Has(InsBlk.Layer) Then
            Dim LayRec As LayerTableRecord = TrnAct.GetObject(LayTab(InsBlk.Layer), OpenMode.ForRead)
            If Not LayRec.IsLocked Then
                InsBlk.UpgradeOpen()
                ' With AttOnl True, position, scale, layer, color and rotation are skipped and
                ' only attribute text is handled.
                If Not AttOnl Then
                    Dim WrkOrg As PointXYZ = P3D2XYZ(InsBlk.Position)
                    ' When PntEqualX with tolerance 0.00000001 reports a difference, the insert is
                    ' moved by a displacement matrix. TransformBy moves attached attributes along
                    ' with the insert.
                    If Not PntEqualX(WrkOrg, WrkDat.InsPnt, True, 0.00000001) Then
                        Dim FroPnt As Point3d = XYZ2P3D(WrkOrg)
                        Dim ToPnt As Point3d = XYZ2P3D(WrkDat.InsPnt)
                        Dim ChgMat As Matrix3d = Matrix3d.Displacement(FroPnt.GetVectorTo(ToPnt))
                        InsBlk.TransformBy(ChgMat)
                    End If
                    If Not WrkDat.Scale.X = InsBlk.ScaleFactors.X Or Not WrkDat.Scale.Y = InsBlk.ScaleFactors.Y Then
                        If WrkDat.Scale.X = WrkDat.Scale.Y AndAlso InsBlk.ScaleFactors.X = InsBlk.ScaleFactors.Y Then
                            ' With a uniform target and current scale the insert is rescaled about
                            ' its position. For example, current X 2 and target 3 give a factor of
                            ' 1.5. Other cases set ScaleFactors directly.
                            Dim ScaFac As Double = WrkDat.Scale.X / InsBlk.ScaleFactors.X
                            InsBlk.TransformBy(Matrix3d.Scaling(ScaFac, InsBlk.Position))
                        Else
                            InsBlk.ScaleFactors = New Scale3d(WrkDat.Scale.X, WrkDat.Scale.Y, WrkDat.Scale.Z)
                        End If
                    End If
                    ' The layer is set by the name LayerCheckAddX returns, whereas InsertAddX sets
                    ' LayerId through LayerCheckOidX.
                    InsBlk.Layer = LayerCheckAddX(WrkDat.Layer)
                    InsBlk.Color = Value2Color(WrkDat.Color)
                    ' When FuzzEqual with tolerance 0.0001 reports a difference, the insert is
                    ' rotated about its position around the world Z axis by the difference. For
                    ' example, current 0.5 and target 1.5 rotate by 1.0, so attributes turn with
                    ' it.
                    If Not FuzzEqual(InsBlk.Rotation, WrkDat.Rotate, 0.0001) Then
                        Dim ChgAng As Double = WrkDat.Rotate - InsBlk.Rotation
                        InsBlk.TransformBy(Matrix3d.Rotation(ChgAng, New Vector3d(0, 0, 1), InsBlk.Position))
                    End If
                End If
                ' Attributes are matched by upper-cased tag. Unmatched tags are left alone, and
                ' extra keys are ignored. An attribute holding a field keeps its text and only has
                ' the field re-evaluated, so any supplied value for that tag is not written.
                If AttCol IsNot Nothing Then
                    Dim AttCln As AttributeCollection = InsBlk.AttributeCollection
                    For Each AttOid As ObjectId In AttCln
                        Dim AttRef As AttributeReference = AttOid.GetObject(OpenMode.ForWrite)
                        If AttCol.ContainsKey(AttRef.Tag.ToUpper) Then
                            If Not AttRef.HasFields Then
                                AttRef.TextString = AttCol(AttRef.Tag.ToUpper())
                            Else
                                Dim AttDdi As DBDictionary = TrnAct.GetObject(AttRef.ExtensionDictionary, OpenMode.ForRead)
                                Dim AttFdd As DBDictionary = TrnAct.GetObject(AttDdi.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                                Dim AttFld As Field = TrnAct.GetObject(AttFdd.GetAt("TEXT"), OpenMode.ForWrite)
                                AttFld.Evaluate()
                            End If
                        End If
                    Next
                End If
                InsertUpdateX = True
            End If
        End If
    End Function

#End Region

#Region "Line"

    ''' <summary>
    ''' Add lines from Line data.
    ''' </summary>
    ''' <param name="DrwSpc">Drawing Space PAPER_SPACE or MODEL_SPACE</param>
    ''' <param name="WrkDat">Wrk Data </param>
    ''' <returns>Line Object Handle</returns>
    Function LineAddX(ByVal DrwSpc As String,
                      ByVal WrkDat As DsLineX) As Long
        ' -1 is only the initial value. The overload's new line handle replaces it before the
        ' commit, and any failure raises an exception instead.
        LineAddX = -1
        Dim LibDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDbs As Transaction = LibDbs.TransactionManager.StartTransaction
            ' The target space is opened for write by GetBlockRecordX from the DrwSpc name, as the
            ' append in the overload requires.
            Dim BlkRec As BlockTableRecord = GetBlockRecordX(LibDbs, TrnDbs, DrwSpc, OpenMode.ForWrite)
            LineAddX = LineAddX(LibDbs, TrnDbs, BlkRec, WrkDat).Handle.Value
            TrnDbs.Commit()
        End Using
    End Function

    ''' <summary>
    ''' Add lines from Line data.
    ''' </summary>
    ''' <param name="BlkRec">Block Record</param>
    ''' <param name="WrkDat">Wrk Data </param>
    Function LineAddX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByRef BlkRec As BlockTableRecord,
                      ByVal WrkDat As DsLineX) As ObjectId
        LineAddX = ObjectId.Null
        Dim BegPnt As Point3d = New Point3d(WrkDat.BegPnt.X, WrkDat.BegPnt.Y, WrkDat.BegPnt.Z)
        Dim EndPnt As Point3d = New Point3d(WrkDat.EndPnt.X, WrkDat.EndPnt.Y, WrkDat.EndPnt.Z)
        ' Same pattern as InsertAddX. The new line gets database defaults, then the layer, color
        ' and linetype resolved from the data, and is appended to the caller's open block record.
        Using LinDtc As Line = New Line(BegPnt, EndPnt)
            LinDtc.SetDatabaseDefaults(DatBas)
            LinDtc.LayerId = LayerCheckOidX(DatBas, TrnAct, WrkDat.Layer)
            LinDtc.Color = Value2Color(WrkDat.Color)
            LinDtc.LinetypeId = LtypeCheckOidX(DatBas, TrnAct, WrkDat.Linetype)
            BlkRec.AppendEntity(LinDtc)
            TrnAct.AddNewlyCreatedDBObject(LinDtc, True)
            ' The id is read inside the Using block while the wrapper is still valid.
            LineAddX = LinDtc.ObjectId
        End Using
    End Function

    ''' <summary>
    ''' Get Line data.
    ''' </summary>
    ''' <param name="ObjHnd">Object Handle</param>
    ''' <param name="WrkDat">Wrk Data </param>
    Function LineGetX(ByVal ObjHnd As Long, ByRef WrkDat As DsLineX) As Boolean
        ' Returns True whenever no exception occurs. An unknown handle, or an object that is not a
        ' Line, raises an error instead. WrkDat.Handle is set from the handle passed in, and the
        ' read-only transaction is not committed.
        Dim LibDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnDbs As Transaction = LibDbs.TransactionManager.StartTransaction
            Dim LinOid As ObjectId = LibDbs.GetObjectId(False, New Handle(ObjHnd), 0)
            Dim LinDtc As Line = TrnDbs.GetObject(LinOid, OpenMode.ForRead)
            WrkDat.BegPnt = XYZ2PNT(LinDtc.StartPoint.X, LinDtc.StartPoint.Y, LinDtc.StartPoint.Z)
            WrkDat.EndPnt = XYZ2PNT(LinDtc.EndPoint.X, LinDtc.EndPoint.Y, LinDtc.EndPoint.Z)
            WrkDat.Layer = LinDtc.Layer
            WrkDat.Color = Color2Value(LinDtc.Color)
            WrkDat.Linetype = LinDtc.Linetype
            WrkDat.Thickness = LinDtc.Thickness
            WrkDat.Handle = ObjHnd
        End Using
        Return True
    End Function

#End Region

End Module
