' These are drawing clean-up commands. They erase duplicate, empty-text, proxy or near-zero-length
' entities, lift numeric annotations to the elevation their text states, and break entities into
' primitive geometry by way of a WMF picture. Each command asks for input or scans the drawing,
' then does all its changes inside one transaction that it commits before or after reporting a
' count on the command line. Entities on locked layers are left alone by the empty-text and proxy
' commands.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports System.IO

Partial Public Module ObjCmdUtils

    ''' <summary>
    ''' Two objects count as copies when their type names and geometric extents match and every
    ''' entry from their property lists has an equal value. The first object of each group is kept.
    ''' </summary>
    Public Sub DeleteDups()
        SetCommandHelp(ActEdt, "")
        Dim PSR As PromptSelectionResult = ActEdt.GetSelection
        Dim DupIds As List(Of ObjectId)
        Dim PropTitles As List(Of String)
        Dim PropDictionary As Dictionary(Of ObjectId, List(Of System.Reflection.PropertyInfo))
        If PSR.Status <> PromptStatus.OK Then Exit Sub
        DupIds = New List(Of ObjectId)
        Dim UniqueIds As New List(Of ObjectId)
        Dim AllIds As New List(Of ObjectId)(PSR.Value.GetObjectIds)
        PropTitles = New List(Of String)(New String() {"Handle", "ObjectId", "Id", "UnmanagedObject"})
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            PropDictionary = New Dictionary(Of ObjectId, List(Of System.Reflection.PropertyInfo))
            For Each ObjId In AllIds
                Dim ObjEnt As Entity = ObjId.GetObject(OpenMode.ForRead)
                ' Each property list is built once per entity and cached by id, so the comparison
                ' loop below only reads values. Entries are paired by position, so this relies on
                ' entities of the same type giving their lists in the same order.
                PropDictionary.Add(ObjId, ObjEnt.PropertyList(PropTitles))
            Next
            ' Each id not already marked as a copy is compared with every other id not yet kept as
            ' unique. For example, with A, B and C where only A and C match, A's pass adds C to
            ' DupIds, so A survives and C is erased, and C's own pass is skipped.
            For Each DupId In AllIds
                Dim IsMissing As Boolean = True
                If Not DupIds.Contains(DupId) Then
                    Dim DupEnt As Entity = DupId.GetObject(OpenMode.ForRead)
                    For Each OtherId In AllIds
                        If Not (UniqueIds.Contains(OtherId) OrElse OtherId.Equals(DupId)) Then
                            Dim OtherEnt As Entity = OtherId.GetObject(OpenMode.ForRead)
                            If DupEnt.GetType.Name.Equals(OtherEnt.GetType.Name) Then
                                ' Extents are compared with Equals, so any difference in corner
                                ' coordinates, however small, makes the two entities distinct.
                                If DupEnt.GeometricExtents.Equals(OtherEnt.GeometricExtents) Then
                                    Dim DupProp As List(Of System.Reflection.PropertyInfo) = PropDictionary.Item(DupId)
                                    Dim OtherProp As List(Of System.Reflection.PropertyInfo) = PropDictionary.Item(OtherId)
                                    Dim AllSame As Boolean = True
                                    ' The first differing plain value stops the scan for this
                                    ' pair.
                                    For X = 0 To DupProp.Count - 1
                                        Dim DupPropObj As System.Reflection.PropertyInfo = DupProp(X)
                                        Dim OtherPropObj As System.Reflection.PropertyInfo = OtherProp(X)
                                        Dim DupVal As Object = DupPropObj.GetValue(DupEnt, Nothing)
                                        ' Values of reference types, such as collections, are new
                                        ' objects on every read, so only plain values are compared.
                                        If (DupVal Is Nothing OrElse DupVal.GetType.IsValueType OrElse TypeOf DupVal Is String) AndAlso
                                            Not Object.Equals(DupVal, OtherPropObj.GetValue(OtherEnt, Nothing)) Then
                                            AllSame = False
                                            Exit For
                                        End If
                                    Next
                                    If AllSame Then
                                        DupIds.Add(OtherId)
                                        IsMissing = False
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' An id skipped because it is already a copy also lands here; UniqueIds only keeps
                ' later passes from comparing against it.
                If IsMissing Then UniqueIds.Add(DupId)
            Next
            If DupIds.Count > 0 Then
                EchoString(ActEdt, "DS> Total of (" & DupIds.Count & ") Duplicate Found !!!", True)
                ' The erase happens inside the still-open transaction, so the commit below is what
                ' makes it permanent.
                ObjectErase(ActDbs, DupIds)
            Else
                EchoString(ActEdt, "DS> No Duplicate Objects Found !!!", True)
            End If
            Trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Walks every layout block, meaning model space and each paper space. It erases MText whose
    ''' contents are empty or only the alignment code "\A1;", and single-line text whose string is
    ''' empty.
    ''' </summary>
    Public Sub DelNullText()
        SetCommandHelp(ActEdt, "")
        Dim ObjCount As Integer = 0
        Dim DwgDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = DwgDb.TransactionManager.StartTransaction()
            Using BlkTbl As BlockTable = CType(DwgDb.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                For Each BtrId As ObjectId In BlkTbl
                    Dim ObjBtr As BlockTableRecord = Trans.GetObject(BtrId, OpenMode.ForRead)
                    If ObjBtr.IsLayout Then
                        Dim ObjLay As Layout = Trans.GetObject(ObjBtr.LayoutId, OpenMode.ForRead)
                        For Each EntId As ObjectId In ObjBtr
                            Dim IsEmpty As Boolean = False
                            Dim TstObj As Entity = Trans.GetObject(EntId, OpenMode.ForRead)
                            If TypeOf TstObj Is MText Then
                                Dim TstMText As MText = TstObj
                                If TstMText.Contents = "" Or TstMText.Contents = "\A1;" Then
                                    IsEmpty = True
                                End If
                            ElseIf TypeOf TstObj Is DBText Then
                                Dim TstDBText As DBText = TstObj
                                If TstDBText.TextString = "" Then
                                    IsEmpty = True
                                End If
                            End If
                            ' Entities on locked layers are kept even when empty, and they are not
                            ' counted.
                            If IsEmpty AndAlso Not CType(Trans.GetObject(TstObj.LayerId, OpenMode.ForRead), LayerTableRecord).IsLocked Then
                                ' Entities are read-only while scanned; only the empty ones on
                                ' unlocked layers are upgraded to write.
                                TstObj.UpgradeOpen()
                                TstObj.Erase()
                                ObjCount += 1
                            End If
                        Next
                    End If
                Next
            End Using
            Trans.Commit()
        End Using
        ' The count is reported after the commit, so it matches what was actually erased.
        If ObjCount > 0 Then
            EchoString(ActEdt, "DS> Total of (" & ObjCount.ToString & ") Empty Text Objects Deleted !!!", True)
        Else
            EchoString(ActEdt, "DS> No Empty Text Objects Found !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Proxy entities in every layout block are erased unless their layer is locked. Counts are
    ''' kept per layout name.
    ''' </summary>
    Public Sub DelProxies()
        SetCommandHelp(ActEdt, "")
        ' A sorted dictionary makes the report list the layouts alphabetically.
        Dim ProxyLayoutDictionary As New System.Collections.Generic.SortedDictionary(Of String, Integer)
        Dim DwgDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = DwgDb.TransactionManager.StartTransaction()
            Using BlkTbl As BlockTable = CType(DwgDb.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                For Each BtrId As ObjectId In BlkTbl
                    Dim ObjBtr As BlockTableRecord = Trans.GetObject(BtrId, OpenMode.ForRead)
                    If ObjBtr.IsLayout Then
                        Dim ObjLay As Layout = Trans.GetObject(ObjBtr.LayoutId, OpenMode.ForRead)
                        For Each EntId As ObjectId In ObjBtr
                            Using BtrEnt As Entity = Trans.GetObject(EntId, OpenMode.ForRead)
                                If BtrEnt.IsAProxy AndAlso Not CType(Trans.GetObject(BtrEnt.LayerId, OpenMode.ForRead), LayerTableRecord).IsLocked Then
                                    BtrEnt.UpgradeOpen()
                                    BtrEnt.Erase()
                                    ' The first proxy erased on a layout starts that layout's
                                    ' count at 1.
                                    If Not ProxyLayoutDictionary.ContainsKey(ObjLay.LayoutName) Then
                                        ProxyLayoutDictionary.Add(ObjLay.LayoutName, 1)
                                    Else
                                        ProxyLayoutDictionary(ObjLay.LayoutName) += 1
                                    End If
                                End If
                            End Using
                        Next
                    End If
                Next
            End Using
            Trans.Commit()
        End Using
        If ProxyLayoutDictionary.Count > 0 Then
            For Each Kvp As System.Collections.Generic.KeyValuePair(Of String, Integer) In ProxyLayoutDictionary
                EchoString(ActEdt, Kvp.Key & " (" & Kvp.Value & ") Proxy Objects Erased.", True)
            Next
        Else
            ActEdt.WriteMessage(vbCr & "DS> No Proxy Objects found !!!")
        End If
    End Sub

    ''' <summary>
    ''' Erases selected curves whose total length is at or below a fuzz distance the user enters.
    ''' Anything that is not a curve is ignored.
    ''' </summary>
    Public Sub DelZeroLen()
        SetCommandHelp(ActEdt, "")
        Dim PSO As New PromptSelectionOptions
        PSO.MessageForAdding = vbLf & "DS> Select Objects: "
        Dim PSR As PromptSelectionResult = ActEdt.GetSelection(PSO)
        If PSR.Status <> PromptStatus.OK Then Exit Sub
        ' LUPREC is raised to 8 for the prompt only, so the default of 0.00000001 is shown at full
        ' precision instead of rounded.
        Dim CurLupRec As Integer = Application.GetSystemVariable("LUPREC")
        Application.SetSystemVariable("LUPREC", 8)
        Dim PDO As New PromptDistanceOptions(vbCrLf & "DS> Fuzz Factor Distance ")
        PDO.AllowZero = True
        PDO.AllowNegative = False
        PDO.DefaultValue = 0.00000001
        PDO.Only2d = True
        Dim PDR As PromptDoubleResult = ActEdt.GetDistance(PDO)
        ' The saved precision is restored before the status check, so cancelling the prompt also
        ' puts it back.
        Application.SetSystemVariable("LUPREC", CurLupRec)
        If PDR.Status <> PromptStatus.OK Then Exit Sub
        ' Get the Objects' ObjectIds into an array.
        Dim ObjCount As Integer = 0
        Dim SSObjIds() As ObjectId = PSR.Value.GetObjectIds
        Dim DwgDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Trans As Transaction = DwgDb.TransactionManager.StartTransaction
            For Each ObjId As ObjectId In SSObjIds
                Dim ObjEnt As Entity = Trans.GetObject(ObjId, OpenMode.ForRead)
                Try
                    Dim ObjCrv As Curve = TryCast(ObjEnt, Curve)
                    If ObjCrv IsNot Nothing Then
                        If ObjCrv.GetDistanceAtParameter(ObjCrv.EndParam) <= PDR.Value Then
                            ObjEnt.UpgradeOpen()
                            ObjEnt.Erase()
                            ObjCount += 1
                        End If
                    End If
                Catch ex As Teigha.Runtime.Exception
                    ' Not a curved object
                End Try
            Next
            Trans.Commit()
        End Using
        If ObjCount = 0 Then
            EchoString(ActEdt, "DS> No qualifying objects found !!!", True)
        Else
            EchoString(ActEdt, "DS> (" & ObjCount.ToString & ") Qualifying objects removed !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Moves each selected annotation along Z so the centre of its extents sits at the elevation
    ''' given by its numeric text.
    ''' </summary>
    Public Sub ElevateAnno()
        SetCommandHelp(ActEdt, "")
        Dim AnnColl As List(Of ObjectId) = SelectAnnotation()
        If AnnColl.Count > 0 Then
            ' Open the Transactions manager on the active database
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each AnnoId As ObjectId In AnnColl
                    Dim AnnoEnt As Entity = AnnoId.GetObject(OpenMode.ForWrite)
                    Dim EntText As String = GetText(AnnoEnt, True)
                    If EntText.IsValid AndAlso IsNumeric(EntText) Then
                        ' For example, text "12.5" whose extents centre is at Z 2.0 gives a move
                        ' of +10.5. Text that is not numeric leaves the entity where it is.
                        Dim Origin As Double = AnnoEnt.GeometricExtents.Center.Z
                        Dim Elevation As Double = EntText.ToDouble
                        Dim VertMove As New Vector3d(0.0, 0.0, (Elevation - Origin))
                        AnnoEnt.TransformBy(Matrix3d.Displacement(VertMove))
                    End If
                Next
                Trans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Each selected entity is written to a temporary WMF, read back as an anonymous block, and
    ''' fitted over the original's extents. The block is then exploded into the owner space and the
    ''' temporary insert and block are erased.
    ''' </summary>
    Public Sub ExplodeLow()
        SetCommandHelp(ActEdt, "")
        ' Warn the User of Implications !!!
        EchoString(ActEdt, "DS> WARNING: This is an *extremely low level* explode," _
                   & vbNewLine & "the resulting geometry cannot easily be reassembled!", True)
        Dim PSR As PromptSelectionResult = ActEdt.GetSelection
        If PSR.Status <> PromptStatus.OK Then Exit Sub
        Dim OIC As New List(Of ObjectId)(PSR.Value.GetObjectIds)
        ' One file path is reused for every entity, so each export overwrites the previous one.
        Dim TmpFil As String = Path.GetTempPath & "tempfile.wmf"
        Dim DoneIds As New List(Of ObjectId)
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            For Each ObjId In OIC
                ' The final argument opens entities even on locked layers, so those are converted
                ' too.
                Dim ObjEnt As Entity = ObjId.GetObject(OpenMode.ForWrite, False, True)
                Dim OldTxt As String = Nothing
                If TypeOf ObjEnt Is MText Then
                    Dim ObjMText As MText = ObjEnt
                    ' This edit only affects the exported picture: the original is erased at the
                    ' end, or gets its text back when its export or import fails.
                    OldTxt = ObjMText.Contents
                    ObjMText.Contents = "\W1.001x;" & ObjMText.Contents
                End If
                If ExportWMF(ObjId.ToList, TmpFil, True) Then
                    Dim TmpImpIns As ObjectId = ImportWMF(TmpFil, 1.0, "*U")
                    ' Verify the InsertId !!
                    If TmpImpIns.IsValid Then
                        ' The import is inserted at the upper-left corner of the original's
                        ' extents, which is also the base point for the scaling below.
                        Dim TmpInsPnt As Point3d = ObjEnt.GeometricExtents.UpperLeft
                        Dim TmpInsBtr As BlockTableRecord = TmpImpIns.GetObject(OpenMode.ForWrite)
                        Dim TmpInsRef As BlockReference = ActSpc.AddInsert(TmpInsBtr, TmpInsPnt, 1.0, 0.0, Nothing)
                        ' The two ratios compare the original's height and width with those of the
                        ' inserted picture. For example, an original of 10 by 4 over a picture of
                        ' 5 by 2 gives 2 and 2, so the scale is 2.
                        Dim MyZoomDx As Double = ObjEnt.GeometricExtents.Height / TmpInsRef.GeometricExtents.Height
                        Dim MyZoomDy As Double = ObjEnt.GeometricExtents.Width / TmpInsRef.GeometricExtents.Width
                        ' A ratio that is zero, negative, NaN or infinite, as with a flat
                        ' horizontal line of height 0, is replaced by the other ratio. When both
                        ' are unusable, no scaling is applied.
                        If Not (MyZoomDx > 0.0) OrElse Double.IsInfinity(MyZoomDx) Then MyZoomDx = MyZoomDy
                        If Not (MyZoomDy > 0.0) OrElse Double.IsInfinity(MyZoomDy) Then MyZoomDy = MyZoomDx
                        Dim ZoomFact As Double = MyZoomDx.Add(MyZoomDy).MultiplyBy(0.5)
                        If ZoomFact > 0.0 AndAlso Not Double.IsInfinity(ZoomFact) Then
                            TmpInsRef.TransformBy(Matrix3d.Scaling(ZoomFact, TmpInsPnt))
                        End If
                        ' Exploding puts the picture's primitives into the space that owns the
                        ' insert. The insert and its block are then removed so only that geometry
                        ' remains.
                        TmpInsRef.ExplodeToOwnerSpace()
                        TmpInsRef.Erase()
                        TmpInsBtr.Erase()
                        DoneIds.Add(ObjId)
                    End If
                End If
                ' MText that was not converted gets its original contents back, because it stays
                ' in the drawing.
                If OldTxt IsNot Nothing AndAlso Not DoneIds.Contains(ObjId) Then CType(ObjEnt, MText).Contents = OldTxt
            Next
            ' Only originals whose export and import succeeded are erased here.
            ObjectErase(ActDbs, DoneIds)
            Trans.Commit()
        End Using
    End Sub

End Module
