''' <summary>
''' Layer tools for the active drawing, using the module-level ActEdt, ActSpc and ActDbs. GetObjects
''' selects by layer name through an editor selection filter, and Highlight and Unhighlight walk
''' ActSpc and compare each entity's LayerId. Purge moves or erases everything on the given layers
''' in every block table record, lets Database.Purge decide which layers are no longer referenced,
''' erases those and relocks the survivors. Because objects are opened through ObjectId.GetObject,
''' calls need an open transaction.
''' </summary>
Public Module SupExtLayer

    <System.Runtime.CompilerServices.Extension()>
    Public Function GetObjects(ByVal LayObj As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord) As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)

        'Gets all objects in drawing on given layer. Locked layers cannot be given.

        GetObjects = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)

        Dim ObjFil As Autodesk.AutoCAD.EditorInput.SelectionFilter
        Dim FilLst As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        Dim SelSet As Autodesk.AutoCAD.EditorInput.PromptSelectionResult

        ' DXF group code 8 is the layer name, so the filter keeps only entities whose layer
        ' matches LayObj.Name.
        FilLst.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(8, LayObj.Name))
        ObjFil = New Autodesk.AutoCAD.EditorInput.SelectionFilter(FilLst.ToArray)
        SelSet = ActEdt.SelectAll(ObjFil)

        ' Any non-OK status, such as nothing found, leaves the returned list empty rather than
        ' raising an error.
        If SelSet.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            GetObjects.AddRange(SelSet.Value.GetObjectIds)
        Else
            'Nothing needed.
        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub Highlight(ByVal LayObj As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord)

        'Highlight each element by layer.

        Dim ObjEnt As Autodesk.AutoCAD.DatabaseServices.Entity

        ' Each entity in ActSpc is opened only ForRead, because highlighting changes the display
        ' and not the database.
        For Each Obj In ActSpc
            ObjEnt = Obj.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            If ObjEnt.LayerId = LayObj.ObjectId Then
                ObjEnt.Highlight()
            End If
        Next Obj

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub Unhighlight(ByVal LayObj As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord)

        'See Highlight() for commenting.

        Dim ObjEnt As Autodesk.AutoCAD.DatabaseServices.Entity

        For Each Obj In ActSpc
            ObjEnt = Obj.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            If ObjEnt.LayerId = LayObj.ObjectId Then
                ObjEnt.Unhighlight()
            End If
        Next Obj

    End Sub

    ''' <summary>
    ''' Purge switches the current layer to 0, unlocks the listed layers and sends each entity or
    ''' attribute on them to layer 0 (Moderate), erases it (Aggressive) or leaves it. It then erases
    ''' whatever Database.Purge reports as unreferenced. Listed layers that were locked and survive
    ''' are locked again. It returns the listed layers that were kept.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Purge(ByRef LayTbl As Autodesk.AutoCAD.DatabaseServices.LayerTable,
                          ByVal UseLev As PurgeLevel,
                          Optional ByVal OidLst As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) = Nothing) As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)

        'Registered Application is not being purged by this function!

        Dim OidOrg As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Dim OidLck As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Dim OidCol As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim RefDic As Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)

        Dim ObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Dim ObjLay As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord

        ' When no list is passed, every layer in the table becomes a candidate, including layer 0.
        If OidLst Is Nothing Then
            OidLst = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
            For Each Oid As Autodesk.AutoCAD.DatabaseServices.ObjectId In LayTbl
                OidLst.Add(Oid)
            Next Oid
        End If

        ' OidOrg starts as a copy of the candidates; erased layers are removed from it later, so
        ' what is left is the kept layers that get returned.
        For Each OidPrg In OidLst
            OidOrg.Add(OidPrg)
        Next OidPrg

        RefDic = New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)

        ' The current layer stays referenced by Clayer, so the code switches it to layer 0 before
        ' purging it.
        If OidLst.Contains(ActDbs.Clayer) Then
            ActDbs.Clayer = ActDbs.LayerZero
        End If

        OidLck = New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)

        ' Only listed layers that were locked are recorded here, and each of them that survives is
        ' locked again at the end.
        For Each OidLay As Autodesk.AutoCAD.DatabaseServices.ObjectId In LayTbl
            ' Every layer is opened ForWrite, but only listed layers are changed.
            ObjLay = OidLay.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
            If OidLst.Contains(ObjLay.ObjectId) Then
                If ObjLay.IsLocked Then
                    OidLck.Add(ObjLay.ObjectId)
                End If
                ' Unlocking comes before the block walk because entities on a locked layer cannot
                ' be upgraded to write and then moved or erased.
                ObjLay.IsLocked = False
            End If
        Next OidLay

        'Code performance for objTblBrk does not increase with movement of code line either above or below the loop that
        '  it is in at variable ObjLayTbl.

        Dim ObjTblBrk As Autodesk.AutoCAD.DatabaseServices.BlockTable = ActDbs.BlockTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False)
        Dim ObjRecBrk As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
        Dim ObjTypBrk As Autodesk.AutoCAD.DatabaseServices.Entity
        Dim ObjRfrBrk As Autodesk.AutoCAD.DatabaseServices.BlockReference
        Dim ObjRatBrk As Autodesk.AutoCAD.DatabaseServices.AttributeReference

        ' Walking every block table record covers model space, paper space layouts and block
        ' definitions, so nested entities are handled too. The forceOpenOnLockedLayer argument is
        ' True.
        For Each BrkDef As Autodesk.AutoCAD.DatabaseServices.ObjectId In ObjTblBrk
            ObjRecBrk = BrkDef.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False, True)

            For Each BrkRef As Autodesk.AutoCAD.DatabaseServices.ObjectId In ObjRecBrk
                ObjTypBrk = BrkRef.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False, True)

                If TypeOf ObjTypBrk Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                    ObjRfrBrk = BrkRef.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False, True)

                    ' Attributes are held in the reference's AttributeCollection and not in the
                    ' record, so they need their own pass.
                    If ObjRfrBrk.AttributeCollection.Count > 0 Then
                        For Each ColBrk In ObjRfrBrk.AttributeCollection
                            ObjId = ColBrk
                            ObjRatBrk = ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False, True)
                            If OidLst.Contains(ObjRatBrk.LayerId) Then
                                ' RefDic groups each id that was found under its layer id, adding
                                ' a new collection the first time a layer appears.
                                If Not RefDic.ContainsKey(ObjRatBrk.LayerId) Then
                                    RefDic.Add(ObjRatBrk.LayerId, New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)
                                End If
                                RefDic.Item(ObjRatBrk.LayerId).Add(ObjRatBrk.ObjectId)
                                ObjRatBrk.UpgradeOpen()
                                ' With any other level, the entity is opened for write but left
                                ' alone, so its layer stays referenced and survives the purge.
                                If UseLev = PurgeLevel.Moderate Then
                                    ObjRatBrk.LayerId = ActDbs.LayerZero
                                ElseIf UseLev = PurgeLevel.Aggressive Then
                                    ObjRatBrk.Erase()
                                End If
                            End If
                        Next ColBrk
                    End If

                End If

                ' This applies to every entity in the record, including the block references whose
                ' attributes were just handled.
                If OidLst.Contains(ObjTypBrk.LayerId) Then
                    If Not RefDic.ContainsKey(ObjTypBrk.LayerId) Then
                        RefDic.Add(ObjTypBrk.LayerId, New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)
                    End If
                    RefDic.Item(ObjTypBrk.LayerId).Add(ObjTypBrk.ObjectId)
                    ObjTypBrk.UpgradeOpen()
                    If UseLev = PurgeLevel.Moderate Then
                        ObjTypBrk.LayerId = ActDbs.LayerZero
                    ElseIf UseLev = PurgeLevel.Aggressive Then
                        ObjTypBrk.Erase()
                    End If
                End If

            Next BrkRef
        Next BrkDef

        ' Database.Purge trims this collection in place to the ids that nothing references. For
        ' example, with three listed layers and one entity left on one of them at a non-Moderate,
        ' non-Aggressive level, OidCol shrinks to two.
        OidCol = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(OidLst.ToArray)
        ActDbs.Purge(OidCol)

        For Each LayItm In OidCol
            ObjId = LayItm
            ObjLay = ObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            ObjLay.Erase()
            ' Each erased layer leaves OidOrg, so only kept layers are returned.
            OidOrg.Remove(ObjId)
        Next LayItm

        If OidLck.Count > 0 Then
            For Each LckLay In OidLck
                ' A layer that was locked and has been erased is skipped; only survivors are
                ' relocked.
                If Not LckLay.IsErased Then
                    ObjLay = LckLay.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False)
                    ObjLay.IsLocked = True
                End If
            Next LckLay
        End If

        Purge = OidOrg

    End Function

End Module
