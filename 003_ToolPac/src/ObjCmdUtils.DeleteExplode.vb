' Editor commands that clean up or reshape drawing entities: they remove duplicates, empty text,
' proxy objects and very short curves, lift numeric annotations to the elevation they state, and
' break objects into primitive geometry through a WMF round trip. Each command first clears the
' command help. It then gathers input from the active editor, either a selection, a whole-database
' scan or further prompts. It does its database work inside one transaction that it commits, and
' reports the outcome as a message. The commands share no state with each other; they rely on
' ActEdt, ActDbs and ActSpc and on helpers such as PropertyList, ObjectErase, GetText, ExportWMF
' and ImportWMF.
Imports System.IO
Imports cv = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Module ObjCmdUtils

    ''' <summary>
    ''' Scans for duplicate object and removes extras
    ''' </summary>
    Public Sub DeleteDups()
        ActEdt.SetCommandHelp("")
        Dim per As PromptSelectionResult = ActEdt.GetSelection()
        If per.Status = PromptStatus.OK Then
            Dim klClone As New List(Of ObjectId)
            Dim klKeep As New List(Of ObjectId)
            Dim klAllSel As New List(Of ObjectId)(per.Value.GetObjectIds)
            ' The names in this list are passed to PropertyList with each entity; the returned
            ' property lists are what the later pairwise comparison walks.
            Dim klflds As New List(Of String)(New String() {"Handle", "ObjectId", "Id", "UnmanagedObject"})
            Using trx As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Property lists are built once per selected id, so the nested comparison loop
                ' reuses them instead of reflecting again for every pair.
                Dim dProps As New Dictionary(Of ObjectId, List(Of Reflection.PropertyInfo))
                For Each oid As ObjectId In klAllSel
                    Dim ent As Entity = oid.GetObject(OpenMode.ForRead)
                    dProps.Add(oid, PropertyList(ent, klflds))
                Next
                ' klClone holds ids judged to be copies and due for erasure. klKeep holds ids that
                ' found no copy, and these are never compared again. An id that found copies goes
                ' into neither list and stays in the drawing. Example: if three identical lines A,
                ' B and C are selected in that order, A's pass marks B and C, their own passes are
                ' skipped, two objects are erased and A remains.
                For Each oid As ObjectId In klAllSel
                    Dim blKeepIt As Boolean = True
                    If Not klClone.Contains(oid) Then
                        Dim ent As Entity = oid.GetObject(OpenMode.ForRead)
                        For Each xid As ObjectId In klAllSel
                            If Not klKeep.Contains(xid) AndAlso
                                    Not xid.Equals(oid) Then
                                Dim xent As Entity = xid.GetObject(OpenMode.ForRead)
                                ' The cheap checks come first: a pair must share the runtime type
                                ' name and have exactly equal extents before any property value is
                                ' read.
                                If ent.GetType.Name.Equals(xent.GetType.Name) Then
                                    If ent.GeometricExtents.Equals(xent.GeometricExtents) Then
                                        Dim klPrps As List(Of Reflection.PropertyInfo) = dProps(oid)
                                        Dim klXprps As List(Of Reflection.PropertyInfo) = dProps(xid)
                                        Dim blSame As Boolean = True
                                        ' Values are paired by index, which relies on PropertyList
                                        ' giving the same properties in the same order for two
                                        ' entities of the same type.
                                        For i As Integer = 0 To klPrps.Count - 1
                                            Dim cpi As Reflection.PropertyInfo = klPrps(i)
                                            Dim xcpi As Reflection.PropertyInfo = klXprps(i)
                                            Dim cval As Object = cpi.GetValue(ent, Nothing)
                                            ' Reference values such as collections are new objects on
                                            ' every read, so only plain values are compared.
                                            If (cval Is Nothing OrElse cval.GetType.IsValueType OrElse TypeOf cval Is String) AndAlso
                                                    Not Object.Equals(cval, xcpi.GetValue(xent, Nothing)) Then
                                                blSame = False
                                                Exit For
                                            End If
                                        Next
                                        ' The other entity is the one marked for erasure; the
                                        ' current one stays in the drawing but is left out of
                                        ' klKeep.
                                        If blSame Then
                                            klClone.Add(xid)
                                            blKeepIt = False
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                    If blKeepIt Then klKeep.Add(oid)
                Next
                If klClone.Count > 0 Then
                    ActEdt.EchoString("DS> Total of (" & klClone.Count & ") Duplicate Found !!!", True)
                    ActDbs.ObjectErase(klClone)
                Else
                    ActEdt.EchoString("DS> No Duplicate Objects Found !!!", True)
                End If
                trx.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Scans databse for empty text and removes objects
    ''' </summary>
    Public Sub DelNullText()
        ActEdt.SetCommandHelp("")
        Dim count As Integer = 0
        ' The count is taken before the erase, so the message reports how many objects were there
        ' to be removed.
        count = ActDbs.CountEmptyObjects(2)
        ActDbs.EraseEmptyObjects(2)
        If count > 0 Then
            ActEdt.EchoString("DS> Total of (" & count.ToString & ") Empty Text Objects Deleted !!!", True)
        Else
            ActEdt.EchoString("DS> No Empty Text Objects Found !!!", True)
        End If
    End Sub

    ''' <summary>
    ''' Scans database for proxy objects and removes
    ''' </summary>
    Public Sub DelProxies()
        ActEdt.SetCommandHelp("")
        ' A sorted dictionary keeps the report in alphabetical order of layout name, with one line
        ' for each layout that had proxies.
        Dim proxies As New SortedDictionary(Of String, Integer)
        With cv.DocumentManager.MdiActiveDocument.Database
            Using tr As Transaction = .TransactionManager.StartTransaction()
                Using bt As BlockTable = .BlockTableId.GetObject(OpenMode.ForRead)
                    ' Only block table records that are layouts are scanned, so proxies in model
                    ' space and paper space are erased, but proxies inside ordinary block
                    ' definitions are left alone.
                    For Each btrId As ObjectId In bt
                        Dim btr As BlockTableRecord = tr.GetObject(btrId, OpenMode.ForRead)
                        If btr.IsLayout Then
                            ' The layout is opened only for its name, which keys the per-layout
                            ' tally.
                            Dim lay As Layout = tr.GetObject(btr.LayoutId, OpenMode.ForRead)
                            For Each Id As ObjectId In btr
                                Using ent As Entity = tr.GetObject(Id, OpenMode.ForRead)
                                    If ent.IsAProxy Then
                                        ' Entities are opened for read and are upgraded to write
                                        ' only when a proxy is found.
                                        ent.UpgradeOpen()
                                        ent.Erase()
                                        If Not proxies.ContainsKey(lay.LayoutName) Then
                                            proxies.Add(lay.LayoutName, 1)
                                        Else
                                            proxies(lay.LayoutName) += 1
                                        End If
                                    End If
                                End Using
                            Next
                        End If
                    Next
                End Using
                tr.Commit()
            End Using
            ' The report is written only after the commit.
            If proxies.Count > 0 Then
                For Each kvp As KeyValuePair(Of String, Integer) In proxies
                    ActEdt.EchoString(kvp.Key & " (" & kvp.Value & ") Proxy Objects Erased.", True)
                Next
            Else
                ActEdt.WriteMessage(vbCr + "DS> No Proxy Objects found !!!")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Deletes curves whose length is within a fuzz distance
    ''' </summary>
    Public Sub DelZeroLen()
        ActEdt.SetCommandHelp("")
        Dim pso As New PromptSelectionOptions()
        pso.MessageForAdding = vbLf + "DS> Select Objects: "
        Dim res As PromptSelectionResult = ActEdt.GetSelection(pso)
        If res.Status = PromptStatus.OK Then
            ' LUPREC is raised to 8 decimal places only while the prompt is shown, so the 1.0E-8
            ' default is displayed without rounding; it is restored straight afterwards, whatever
            ' the prompt's status.
            Dim lPrec As Int32 = cv.GetSystemVariable("LUPREC")
            cv.SetSystemVariable("LUPREC", 8)
            Dim pdo As New PromptDistanceOptions(vbNewLine + "DS> Fuzz Factor Distance ")
            With pdo
                ' A zero fuzz is accepted and then removes only curves whose length is exactly
                ' zero; negative input is refused.
                .AllowZero = True
                .AllowNegative = False
                .DefaultValue = 1.0E-8
                .Only2d = True
            End With
            Dim prd As PromptDoubleResult = ActEdt.GetDistance(pdo)
            cv.SetSystemVariable("LUPREC", lPrec)
            If prd.Status = PromptStatus.OK Then
                Dim dl As ObjectId() = res.Value.GetObjectIds
                Dim deleteCount As Integer = 0
                Dim dbs As Database = cv.DocumentManager.MdiActiveDocument.Database
                Using trx As Transaction = dbs.TransactionManager.StartTransaction
                    For Each id As ObjectId In dl
                        Dim ent As Entity = trx.GetObject(id, OpenMode.ForRead)
                        Dim curve As Curve
                        ' An exception for one entity is swallowed, so the loop goes on with the
                        ' rest of the selection and that entity is not counted.
                        Try
                            curve = TryCast(ent, Curve)
                            If Not curve Is Nothing Then
                                If curve.GetDistanceAtParameter(curve.EndParam) <= prd.Value Then
                                    ent.UpgradeOpen()
                                    ent.Erase()
                                    deleteCount += 1
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    trx.Commit()
                End Using
                If deleteCount = 0 Then
                    ActEdt.EchoString("DS> No qualifying objects found !!!", True)
                Else
                    ActEdt.EchoString("DS> (" & deleteCount.ToString & ") Qualifying objects removed !!!", True)
                End If
            End If
        End If
    End Sub

    Public Sub ElevateAnno()
        ActEdt.SetCommandHelp("")
        Dim klAnnos As List(Of ObjectId) = SelectAnnotation()
        If klAnnos.Count > 0 Then
            Using trx As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each oid As ObjectId In klAnnos
                    ' Every selected entity is opened for write at once, since any of them may be
                    ' moved.
                    Dim ent As Entity = oid.GetObject(OpenMode.ForWrite)
                    Dim tx As String = ent.GetText(True)
                    ' Only entities whose text reads as a number are moved; the rest of the
                    ' selection is left as it is.
                    If tx.IsValid AndAlso IsNumeric(tx) Then
                        Dim zin As Double = ent.GeometricExtents.Center.Z
                        Dim val As Double = tx.ToDouble
                        ' The move is purely vertical and puts the centre of the entity's extents
                        ' at the Z value written in its text. Example: text "12.5" whose extents
                        ' centre lies at Z 2.0 gives a displacement of 10.5, leaving the centre at
                        ' Z 12.5.
                        Dim vec As New Vector3d(0.0, 0.0, val - zin)
                        ent.TransformBy(Matrix3d.Displacement(vec))
                    End If
                Next
                trx.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Explodes objects into low level geometry by exporting and importing a WMF file.
    ''' </summary>
    Public Sub ExplodeLow()
        ActEdt.SetCommandHelp("")
        ActEdt.EchoString("DS> WARNING: This is an *extremely low level* explode," & vbCrLf & _
                      "the resulting geometry cannot easily be reassembled!", True)

        Dim res As PromptSelectionResult = ActEdt.GetSelection
        If res.Status = PromptStatus.OK Then
            Dim idCol As New List(Of ObjectId)(res.Value.GetObjectIds)
            ' The same temporary file path is used for every selected object, with one object
            ' written per export.
            Dim fileName As String = IO.Path.GetTempPath & "tempfile.wmf"
            Dim klDone As New List(Of ObjectId)
            Using trx As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each srcID As ObjectId In idCol
                    ' Erased objects are not opened, and objects on locked layers are opened
                    ' anyway so they can be changed.
                    Dim ent As Entity = srcID.GetObject(OpenMode.ForWrite, False, True)
                    Dim mtxtOld As String = Nothing
                    If TypeOf ent Is MText Then
                        Dim mtxt As MText = ent
                        ' The width-factor prefix is written into the source MText itself. A
                        ' replaced source is erased at the end and any other has its contents
                        ' restored, so the change does not remain in the drawing.
                        mtxtOld = mtxt.Contents
                        mtxt.Contents = "\W1.001x;" & mtxt.Contents
                    End If
                    ' Each object is exported on its own. If the export fails or the import gives
                    ' no valid id, the source stays in place and is not erased.
                    If ExportWMF(srcID.ToList, fileName, True) Then
                        Dim newID As ObjectId = ImportWMF(fileName, 1.0, "*U")
                        If newID.IsValid Then
                            ' The imported block is inserted at the upper-left corner of the
                            ' source extents, with scale 1 and no rotation, and that corner is
                            ' then the base point for rescaling.
                            Dim entSourceUL As Point3d = ent.GeometricExtents.UpperLeft
                            Dim btr As BlockTableRecord = newID.GetObject(OpenMode.ForWrite)
                            Dim insRef As BlockReference = _
                                ActSpc.AddInsert(btr, entSourceUL, 1.0, 0.0, Nothing)
                            ' The scale is the mean of the height and width ratios between source
                            ' and insert. A ratio that is zero, negative, NaN or infinite, as with
                            ' a flat source or a flat insert, is replaced by the other ratio.
                            ' Example: a source 10 high and 20 wide against an insert 5 high and
                            ' 10 wide gives ratios of 2 and 2, so the mean is 2. A horizontal line
                            ' of height 0 falls back on its width ratio alone.
                            Dim hscl As Double = ent.GeometricExtents.Height / insRef.GeometricExtents.Height
                            Dim wscl As Double = ent.GeometricExtents.Width / insRef.GeometricExtents.Width
                            If Not (hscl > 0.0) OrElse Double.IsInfinity(hscl) Then hscl = wscl
                            If Not (wscl > 0.0) OrElse Double.IsInfinity(wscl) Then wscl = hscl
                            Dim meanscl As Double = hscl.Add(wscl).MultiplyBy(0.5)
                            ' If both ratios were unusable, the insert keeps scale 1.
                            If meanscl > 0.0 AndAlso Not Double.IsInfinity(meanscl) Then
                                insRef.TransformBy(Matrix3d.Scaling(meanscl, entSourceUL))
                            End If
                            ' Exploding into the owner space leaves the pieces as separate
                            ' entities. The reference and the imported block definition are then
                            ' erased, so only those pieces remain.
                            insRef.ExplodeToOwnerSpace()
                            insRef.Erase()
                            btr.Erase()
                            ' klDone marks the sources that were replaced, and it decides both the
                            ' MText restore below and the final erase.
                            klDone.Add(srcID)
                        End If
                    End If
                    If mtxtOld IsNot Nothing AndAlso Not klDone.Contains(srcID) Then
                        DirectCast(ent, MText).Contents = mtxtOld
                    End If
                Next
                ' Only selected objects whose export and import produced a block are
                ' erased here.
                ActDbs.ObjectErase(klDone)
                trx.Commit()
            End Using
        End If
    End Sub
End Module
