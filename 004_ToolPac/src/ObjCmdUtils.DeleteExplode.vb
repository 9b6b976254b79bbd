' Commands that clean up or reshape entities in the active AutoCAD drawing: erasing duplicate or
' too-short selected entities, empty text and layout proxies, moving numeric annotations to the
' elevation their text states, and exploding entities through a WMF export and re-import. Most
' commands clear the command help, prompt for a selection or value, do their work inside one
' transaction and commit, then echo a count or status line. Selections come from the active
' editor, and the database work goes through the SupExt helper modules and GenMetafile.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports System.Reflection

Partial Public Module ObjCmdUtils

    '''<summary>Finds Erases Duplicate Entities</summary>
    Public Sub DeleteDups()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim _ss As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()

        If Not _ss.Status = PromptStatus.OK Then Exit Sub

        Dim _stackErase As New List(Of ObjectId)
        Dim _stackNotErase As New List(Of ObjectId)
        ' Each pair of selected ids is compared, so the work grows with the square of the
        ' selection size. Example: identical lines A, B, C selected in that order are handled as
        ' follows: A marks B and C for erasing, B and C are then skipped as references, and A is
        ' kept.
        Dim _stackSelErase As New List(Of ObjectId)(_ss.Value.GetObjectIds())
        Dim _geoProps As New List(Of String)({"Handle", "ObjectId"})

        ' Every entity is opened only for read here, so committing when nothing is erased leaves
        ' the drawing unchanged.
        Using _ts As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            Dim _entPropsRec As New Dictionary(Of ObjectId, List(Of PropertyInfo))

            ' Each entity's property list is built once, up front, so the pairwise loop below
            ' reads from this cache instead of rebuilding lists for every pair.
            For Each _objId As ObjectId In _stackSelErase
                Dim _ent As Entity = DirectCast(_objId.GetObject(OpenMode.ForRead), Entity)

                _entPropsRec.Add(_objId, SupExtEntity.PropertyList(_ent, _geoProps))
            Next

            For Each _objId As ObjectId In _stackSelErase

                Dim retval As Boolean = True

                ' An entity already marked as a duplicate is never used as the reference, so one
                ' copy of each identical group survives.
                If Not _stackErase.Contains(_objId) Then

                    Dim _ent1 As Entity = DirectCast(_objId.GetObject(OpenMode.ForRead), Entity)

                    For Each _idx As ObjectId In _stackSelErase

                        '# si _idx ya esta marcado para conservar no vale la pena procesarlo.
                        If _stackNotErase.Contains(_idx) OrElse _idx.Equals(_objId) Then Continue For

                        ' The candidate is rejected first by class name and then by exact
                        ' geometric extents, before the costlier property-by-property comparison.
                        Dim _ent2 As Entity = DirectCast(_idx.GetObject(OpenMode.ForRead), Entity)

                        '# comparar nombre de la clase
                        If Not _ent1.GetType.Name.Equals(_ent2.GetType.Name) Then Continue For

                        '# comparar extents
                        If Not _ent1.GeometricExtents.Equals(_ent2.GeometricExtents) Then Continue For

                        ' Both lists are read by the same position, which relies on entities of
                        ' the same class yielding property lists of the same length and order.
                        Dim _entProps1 As List(Of PropertyInfo) = _entPropsRec(_objId)
                        Dim _entProps2 As List(Of PropertyInfo) = _entPropsRec(_idx)

                        '# recorrer propiedades
                        Dim _same As Boolean = True
                        For _idx2 As Integer = 0 To _entProps1.Count - 1
                            Dim _pi1 As PropertyInfo = _entProps1.Item(_idx2)
                            Dim _pi2 As PropertyInfo = _entProps2.Item(_idx2)

                            Dim _val1 As Object = _pi1.GetValue(_ent1, Nothing)
                            ' Values of reference types, such as collections, are new objects on
                            ' every read, so only plain values are compared.
                            If (_val1 Is Nothing OrElse _val1.GetType.IsValueType OrElse TypeOf _val1 Is String) AndAlso
                                Not Object.Equals(_val1, _pi2.GetValue(_ent2, Nothing)) Then
                                ' One differing plain value is enough to rule out the pair, so the
                                ' scan stops at the first mismatch.
                                _same = False
                                Exit For
                            End If
                        Next

                        '# cause if 2 then erase it of objectErase
                        If _same Then
                            _stackErase.Add(_idx)
                            ' A reference that found a duplicate is not added to the kept list,
                            ' but it is never erased either, because only candidates go into
                            ' _stackErase.
                            retval = False
                        End If
                    Next

                End If

                ' An entity that matched nothing can't match any later entity, since the
                ' comparison is symmetric, so later inner loops skip it.
                If retval Then _stackNotErase.Add(_objId)

            Next

            ' The erase list is handed over before the commit, so the erasure is done while the
            ' transaction is still open.
            If _stackErase.Count > 0 Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & CStr(_stackErase.Count) & ") Duplicate Found !!!", True)
                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), _stackErase)
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Duplicate Objects Found !!!", True)
            End If

            _ts.Commit()

        End Using '# tm

    End Sub

    '''<summary>Deletes text with no content</summary>
    Public Sub DelNullText()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim _stackErase As Integer = 0

        ' The count is taken before the erase, since afterwards none would be left to count, and
        ' the same argument goes to both calls so the reported number matches what is erased.
        _stackErase = SupExtDatabase.ActDbs.CountEmptyObjects(2)
        SupExtDatabase.ActDbs.EraseEmptyObjects(2)

        If _stackErase > 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & _stackErase.ToString & ") Empty Text Objects Deleted !!!", True)
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Empty Text Objects Found !!!", True)
        End If

    End Sub

    '''<summary>Deletes leftover proxies of deleted applications</summary>
    Public Sub DelProxies()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' Keys are layout names, so the report at the end is grouped per layout and sorted
        ' alphabetically.
        Dim _layerList As New SortedDictionary(Of String, Integer)

        Dim dwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using tr As Transaction = dwg.TransactionManager.StartTransaction()

            Using blkTbl As BlockTable = dwg.BlockTableId.GetObject(OpenMode.ForRead)

                For Each btrId As ObjectId In blkTbl

                    Dim btr As BlockTableRecord = tr.GetObject(btrId, OpenMode.ForRead)

                    ' Only layout blocks (model and paper spaces) are scanned, so proxies inside
                    ' ordinary block definitions are left alone.
                    If btr.IsLayout Then

                        Dim lay As Layout = tr.GetObject(btr.LayoutId, OpenMode.ForRead)

                        For Each entId As ObjectId In btr

                            Using _ent As Entity = DirectCast(tr.GetObject(entId, OpenMode.ForRead), Entity)

                                If _ent.IsAProxy Then

                                    ' The entity was opened for read, so it must be upgraded
                                    ' before it can be erased.
                                    _ent.UpgradeOpen()
                                    _ent.Erase()

                                    If Not _layerList.ContainsKey(lay.LayoutName) Then
                                        _layerList.Add(lay.LayoutName, 1)
                                    Else
                                        _layerList(lay.LayoutName) += 1
                                    End If

                                End If

                            End Using

                        Next

                    End If

                Next

            End Using

            tr.Commit()

        End Using '# tm

        ' Reporting happens after the transaction has committed, with one line per layout that had
        ' proxies.
        If _layerList.Count > 0 Then
            For Each _kvp As KeyValuePair(Of String, Integer) In _layerList
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), _kvp.Key & " (" & _kvp.Value & ") Proxy Objects Erased.", True)
            Next
        Else
            SupExtEditor.ActEdt().WriteMessage(vbCr & "DS> No Proxy Objects found !!!")
        End If

    End Sub

    '''<summary>Erases objects that are too small</summary>
    Public Sub DelZeroLen()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim _opts As New PromptSelectionOptions With {
            .MessageForAdding = vbLf & "DS> Select Objects: "
        }

        Dim _ss As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(_opts)

        If Not _ss.Status = PromptStatus.OK Then
            Exit Sub
        End If

        ' LUPREC is raised to 8 so that the tiny default distance is shown at full precision in
        ' the prompt.
        Dim _luprec As Integer = CInt(GetSystemVariable("LUPREC"))
        SetSystemVariable("LUPREC", 8)

        Dim _pr As New PromptDistanceOptions(vbNewLine & "DS> Fuzz Factor Distance ") With {
                .AllowZero = True,
                .AllowNegative = False,
                .DefaultValue = 0.00000001,
                .Only2d = True
            }

        Dim _ppr1 As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(_pr)

        ' The precision is restored before the status check, so a cancelled prompt also leaves
        ' LUPREC as it was.
        SetSystemVariable("LUPREC", _luprec)

        If Not _ppr1.Status = PromptStatus.OK Then
            Exit Sub
        End If

        Dim _cnt As Integer = 0
        Dim _objIdArray() As ObjectId = _ss.Value.GetObjectIds()

        Using _tr As Transaction = DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()

            For Each _oId As ObjectId In _objIdArray

                ' Entities that aren't curves fall through the cast below untouched.
                Dim ent As Entity = _tr.GetObject(_oId, OpenMode.ForRead)

                ' Any AutoCAD exception while measuring or erasing one entity is swallowed, so
                ' that entity is skipped and the loop goes on.
                Try
                    Dim curv As Curve = TryCast(ent, Curve)
                    If Not curv Is Nothing Then
                        ' The distance at the end parameter is the curve's full length. Example: a
                        ' line from (0,0) to (0.000000005,0) is 5e-9 long, which is at or below
                        ' the default fuzz of 1e-8, so it is erased.
                        Dim leng As Double = curv.GetDistanceAtParameter(curv.EndParam)
                        ' The test is inclusive, so with a fuzz of zero only curves of exactly
                        ' zero length are removed.
                        If leng <= _ppr1.Value Then
                            ent.UpgradeOpen()
                            ent.Erase()
                            _cnt += 1
                        End If
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try

            Next

            _tr.Commit()

        End Using

        ' A count of zero means that nothing met the length test, or that every curve failed to
        ' measure.
        If (_cnt = 0) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No qualifying objects found !!!", True)
            Exit Sub
        End If

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> (" & _cnt.ToString & ") Qualifying objects removed !!!", True)

    End Sub

    '''<summary>Moves numeric annotations to the elevation given by their text</summary>
    Public Sub ElevateAnno()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim _ss As List(Of ObjectId) = AnnCmdUtils.SelectAnnotation()

        If _ss.Count > 0 Then

            Using _ts As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                For Each _sso As ObjectId In _ss

                    ' Annotations are opened for write because any of them may be moved.
                    Dim _anno As Entity = DirectCast(_sso.GetObject(OpenMode.ForWrite), Entity)
                    Dim _text As String = SupExtEntity.GetText(_anno, True)

                    If SupExtStrings.IsValid(_text) Then
                        ' Text that is empty or not numeric is skipped and left where it is.
                        If IsNumeric(_text) Then

                            ' The current elevation is the Z of the extents centre, so the move
                            ' places the centre, not the insertion point, at the target.
                            Dim _val As Double = SupExtExtents3d.Center(_anno.GeometricExtents).Z
                            Dim _value As Double = SupExtStrings.ToDouble(_text)

                            ' Only Z changes. Example: text reading "12.5" whose extents centre
                            ' lies at Z=2 is displaced by +10.5.
                            Dim _move As New Vector3d(0, 0, _value - _val)
                            _anno.TransformBy(Matrix3d.Displacement(_move))

                        End If
                    End If

                Next

                _ts.Commit()

            End Using

        End If

    End Sub

    Public Sub ExplodeLow()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> WARNING: This is an *extremely low level* explode," & vbCrLf &
            "the resulting geometry cannot easily be reassembled!", True)

        Dim _ss As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()

        If Not _ss.Status = PromptStatus.OK Then Exit Sub

        Dim _selfid As New List(Of ObjectId)(_ss.Value.GetObjectIds)
        ' One temporary file path is reused, so each entity's export overwrites the previous one.
        Dim _tempfile As String = Path.GetTempPath & "tempfile.wmf"
        Dim _doneIds As New List(Of ObjectId)

        Using _ts As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            For Each _id As ObjectId In _selfid

                ' Entities on locked layers are still opened for write, while erased ones are not.
                Dim _ent As Entity = DirectCast(_id.GetObject(OpenMode.ForWrite, False, True), Entity)

                If TypeOf _ent Is MText Then
                    Dim _mtxt As MText = DirectCast(_ent, MText)
                    _mtxt.Contents = "\W1.001x;" & _mtxt.Contents
                End If

                ' Each entity is exported on its own. If the export or the import fails, the
                ' entity is left in place and not queued for erasing.
                Dim Res As Boolean = GenMetafile.ExportWMF(SupExtObjectId.ToList(_id), _tempfile, True)

                If Res Then
                    ' The metafile comes back as an anonymous block definition at unit scale.
                    Dim _blkid As ObjectId = GenMetafile.ImportWMF(_tempfile, 1.0, "*U")
                    If _blkid.IsValid Then

                        ' The reference is inserted at the original's upper-left corner, and the
                        ' later scaling is centred on that point, so the corner stays fixed.
                        Dim _pt As Point3d = SupExtExtents3d.UpperLeft(_ent.GeometricExtents)
                        Dim _btr As BlockTableRecord = DirectCast(_blkid.GetObject(OpenMode.ForWrite), BlockTableRecord)

                        Dim _bref As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, _btr, _pt, 1.0, 0.0, Nothing)

                        ' Scale is original size over imported size. Example: an original of 10
                        ' wide by 4 high, imported at 5 by 2, gives ratios of 2 and 2, and an
                        ' average of 2.
                        Dim Scal1 As Double = SupExtExtents3d.Height(_ent.GeometricExtents) / SupExtExtents3d.Height(_bref.GeometricExtents)
                        Dim Scal2 As Double = SupExtExtents3d.Width(_ent.GeometricExtents) / SupExtExtents3d.Width(_bref.GeometricExtents)
                        ' When one side is flat, only the other ratio is used.
                        Dim Scal As Double
                        ' A zero height on the original gives a ratio of 0, and a zero imported
                        ' height gives infinity or NaN, so either of these falls back to the width
                        ' ratio.
                        If Not (Scal1 > 0) OrElse Double.IsInfinity(Scal1) Then
                            Scal = Scal2
                        ElseIf Not (Scal2 > 0) OrElse Double.IsInfinity(Scal2) Then
                            Scal = Scal1
                        Else
                            Scal = SupGenDouble.MultiplyBy(SupGenDouble.Add(Scal1, Scal2), 0.5)
                        End If

                        _bref.TransformBy(Matrix3d.Scaling(Scal, _pt))
                        ' Exploding adds the pieces to the owner space, after which the temporary
                        ' reference and its definition are no longer needed.
                        _bref.ExplodeToOwnerSpace()
                        _bref.Erase()
                        _btr.Erase()
                        _doneIds.Add(_id)

                    End If
                End If

            Next

            ' Originals are erased after the loop, and only those that were converted
            ' successfully.
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, _doneIds)

            _ts.Commit()

        End Using

    End Sub

End Module
