' Writes edits made in the editor's grids back into each drawing file listed in DwgCol, one
' drawing at a time, and reports each result to the active editor. Each drawing is checked first
' and skipped if it is missing, locked, read-only or of a newer version. Otherwise it is read into
' a separate database with no document, and its locked layers are unlocked. Only grid rows marked
' as edited and belonging to that drawing are applied: summary properties, then arcs, inserts,
' circles, lines, MText, points, polylines and text. After that, the deferred layer and linetype
' changes are applied, the locks are restored, and the drawing is saved through a temporary file.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices

Imports ToolPac.SupGenMath
Imports ToolPac.SupGenCadGeometry
Imports ToolPac.SupGenCadAnnotation
Imports ToolPac.SupGenSystem
Imports ToolPac.GenTypeDef
Imports ToolPac.SupGenEditor
Imports ToolPac.SupExtEditor
Imports ToolPac.SupGenclassesCAD
Imports ToolPac.SupGenGraphics
Imports ToolPac.SupExtMath
Imports ToolPac.SupExtGraphics
Imports ToolPac.SupExtIO
Imports ToolPac.SupExtStrings


Partial Public Class DwgEditor
    Inherits Form

#Region " File Methods"

    ' FIL
    ' MSV
    ' SAV
    Private Sub FilSav_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' DoEvents lets the wait cursor appear before the long loop over drawings blocks the UI
        ' thread.
        Me.Cursor = Cursors.WaitCursor
        DoEvents()
        ' The progress range is the number of drawings, and ProgressBump runs once per drawing
        ' whether it was skipped, left unchanged or updated.
        ProgressInit(ActEdt, "Saving: ", DwgCol.Count)
        For I As Short = 0 To DwgCol.Count - 1
            Dim DwgFi$ = DwgCol.Item(I)
            Dim DwgFiErr$ = ""
            ' The checks run in order and the first one that fails sets the message, so a drawing
            ' that is both locked and read-only is reported only as locked.
            If Not IO.File.Exists(DwgFi) Then
                DwgFiErr = "Skipped, Drawing File Missing!"
            ElseIf IO.File.Exists(Path.ChangeExtension(DwgFi, ".dwl")) Then
                DwgFiErr = "Skipped, Drawing Lock Found!"
            ElseIf (IO.File.GetAttributes(DwgFi) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                DwgFiErr = "Skipped, Drawing is Read Only!"
            ElseIf DwgVersInt(DwgFi) > VersionNum(ActEdt) Then
                DwgFiErr = "Skipped, Drawing Version Higher!"
            End If
            If DwgFiErr.Length = 0 Then
                ' Only the grid blocks below set this flag, and it decides whether the transaction
                ' is committed and the file rewritten.
                Dim DwgFiChg As Boolean = False
                Dim DwgFiLayEnt As New ObjectId
                ' Holds the names of layers that were locked before editing, so the same layers
                ' can be locked again before commit.
                Dim DwgFiLayLckLst As New List(Of String)
                ' Both maps are keyed by ObjectId, and Dictionary.Add throws if the same entity is
                ' added twice to one map, so each handle may appear in only one edited row per
                ' drawing.
                Dim DwgFiLayClrMap As New Dictionary(Of ObjectId, String)
                Dim DwgFiLayTypMap As New Dictionary(Of ObjectId, String)
                ' The timestamp is captured before anything is written, so the PreDat option can
                ' restore the original write time after the file is replaced.
                Dim DwgFiDat As DateTime = IO.Directory.GetLastWriteTime(DwgFi)
                ' The database is built empty, without a default drawing, so that ReadDwgFile can
                ' fill it from the file without opening a document in the editor.
                Using DwgFiDb As New Database(False, False)
                    DwgFiDb.ReadDwgFile(DwgFi, IO.FileShare.ReadWrite, False, Nothing)
                    ' If this transaction is disposed without Commit, every change in it is rolled
                    ' back, including the layer unlocking below.
                    Using DwgFiDbT As Transaction = DwgFiDb.TransactionManager.StartTransaction
                        Using myLayerTable As LayerTable = DwgFiDb.LayerTableId.GetObject(OpenMode.ForRead)
                            ' Entities on locked layers cannot be opened for write, so every
                            ' locked layer that does not come from an xref is unlocked here and
                            ' its name is kept for relocking.
                            For Each DwgFiLayLay As ObjectId In myLayerTable
                                Dim DwgFiLayRec As LayerTableRecord = DwgFiDbT.GetObject(DwgFiLayLay, OpenMode.ForRead)
                                If Not DwgFiLayRec.IsDependent AndAlso DwgFiLayRec.IsLocked Then ' don't process xref dependent layers
                                    DwgFiLayLckLst.Add(DwgFiLayRec.Name)
                                    DwgFiLayRec.UpgradeOpen()
                                    DwgFiLayRec.IsLocked = False
                                End If
                            Next
                        End Using
                        ' The property grid holds one row per drawing, and column 0 holds the
                        ' drawing number. Columns 1 to 8 are the summary fields and column 9 holds
                        ' the custom properties.
                        For J% = 0 To PrpGrd.RowCount - 1
                            If PrpGrd(0, J).Value = I + 1 Then
                                ' A cell Tag of "*" marks a row the user edited; unedited rows
                                ' leave the drawing's properties as they are.
                                If PrpGrd(0, J).Tag = "*" Then
                                    With New DatabaseSummaryInfoBuilder(DwgFiDb.SummaryInfo)
                                        .Title = PrpGrd(1, J).Value
                                        .Subject = PrpGrd(2, J).Value
                                        .Author = PrpGrd(3, J).Value
                                        .Keywords = PrpGrd(4, J).Value
                                        .Comments = PrpGrd(5, J).Value
                                        .LastSavedBy = PrpGrd(6, J).Value
                                        .RevisionNumber = PrpGrd(7, J).Value
                                        .HyperlinkBase = PrpGrd(8, J).Value
                                        Dim propPairs As IDictionary = .CustomPropertyTable
                                        ' The custom property table is rebuilt completely from the
                                        ' grid text, so a name no longer in the grid is removed
                                        ' from the drawing.
                                        propPairs.Clear()
                                        ' The property text is split into lines of the form
                                        ' name=value. Only the first "=" divides name from value,
                                        ' and both parts are trimmed.
                                        Dim splitPropPairs As String() = PrpGrd(9, J).Value.Split(ControlChars.CrLf)
                                        For Each propPair As String In splitPropPairs
                                            Dim indEnd As Integer = propPair.IndexOf("=")
                                            ' A line without "=", such as an empty line, is
                                            ' skipped.
                                            If indEnd < 0 Then Continue For
                                            Dim propName As String = propPair.Substring(0, indEnd).Trim()
                                            Dim propValue As String = propPair.Substring(indEnd + 1).Trim()
                                            ' A repeated name is merged rather than rejected: "Job
                                            ' = 12" followed by "Job = A" stores Job as "12 A".
                                            If Not propPairs.Contains(propName) Then
                                                propPairs.Add(propName, propValue)
                                            Else
                                                propPairs(propName) = propPairs(propName) & " " & propValue
                                            End If
                                        Next
                                        ' The builder works on a copy, so the result must be
                                        ' assigned back to SummaryInfo before the database holds
                                        ' the new values.
                                        DwgFiDb.SummaryInfo = .ToDatabaseSummaryInfo()
                                    End With
                                    DwgFiChg = True
                                End If
                                ' The loop stops at the first row for this drawing, whether or not
                                ' it was edited, so any later row with the same number is ignored.
                                Exit For ' properties should be only once
                            End If
                        Next
                        ' Every entity grid uses the same key: column 0 holds
                        ' "drawingNumber|handle" as its value and "*" as its Tag when the row was
                        ' edited.
                        For J% = 0 To ArcGrd.RowCount - 1
                            If ArcGrd(0, J).Tag = "*" Then
                                Dim TmpAry$() = ArcGrd(0, J).Value.ToString.Split(CType("|", Char))
                                If CInt(TmpAry$(0)) = I + 1 Then
                                    ' The handle text from the key is resolved to an ObjectId in
                                    ' this drawing's own database, because handles are only unique
                                    ' within one drawing.
                                    DwgFiLayEnt = DwgFiDb.GetObjectId(False, New Handle(TmpAry$(1)), 0)
                                    Using myArc As Arc = DwgFiDbT.GetObject(DwgFiLayEnt, OpenMode.ForWrite)
                                        ' Points are parsed from their grid text by STR2PNT, and
                                        ' angles are stored in the grid in degrees, so Deg2Rad
                                        ' converts them to the radians the entity expects.
                                        myArc.Center = XYZ2P3D(STR2PNT(ArcGrd(1, J).Value))
                                        myArc.StartAngle = Deg2Rad(ArcGrd(2, J).Value)
                                        myArc.EndAngle = Deg2Rad(ArcGrd(3, J).Value)
                                        myArc.Radius = ArcGrd(4, J).Value
                                        myArc.ColorIndex = ArcGrd(5, J).Value
                                        ' Layer and linetype names are only recorded here and are
                                        ' applied after all grids, because a layer may first have
                                        ' to be created in the layer table.
                                        DwgFiLayClrMap.Add(DwgFiLayEnt, ArcGrd(6, J).Value)
                                        DwgFiLayTypMap.Add(DwgFiLayEnt, ArcGrd(7, J).Value)
                                    End Using
                                    DwgFiChg = True
                                End If
                            End If
                        Next
                        For J% = 0 To InsGrd.RowCount - 1
                            If InsGrd(0, J).Tag = "*" Then
                                Dim TmpAry$() = InsGrd(0, J).Value.ToString.Split(CType("|", Char))
                                If CInt(TmpAry$(0)) = I + 1 Then
                                    DwgFiLayEnt = DwgFiDb.GetObjectId(False, New Handle(TmpAry$(1)), 0)
                                    Using myInsRef As BlockReference = DwgFiDbT.GetObject(DwgFiLayEnt, OpenMode.ForWrite)
                                        myInsRef.Position = XYZ2P3D(STR2PNT(InsGrd(1, J).Value))
                                        myInsRef.Rotation = Deg2Rad(InsGrd(2, J).Value)
                                        myInsRef.ScaleFactors = New Geometry.Scale3d(InsGrd(3, J).Value, InsGrd(4, J).Value, InsGrd(5, J).Value)
                                        ' Column 6 holds one "TAG=value" line per attribute,
                                        ' separated by carriage returns. Line feeds are stripped,
                                        ' and an attribute with no matching line keeps its current
                                        ' text.
                                        If myInsRef.AttributeCollection.Count > 0 Then
                                            Dim myAttLabs$ = InsGrd(6, J).Value
                                            Dim AttLabsList As New List(Of String)(myAttLabs.Split(ControlChars.Cr))
                                            Dim myAttCol As AttributeCollection = myInsRef.AttributeCollection
                                            For Each AttId As ObjectId In myAttCol
                                                Dim myAttRef As AttributeReference = AttId.GetObject(OpenMode.ForWrite)
                                                For Each myAttLabs In AttLabsList ' line loop
                                                    Dim myAttLabAry$() = myAttLabs.Replace(ControlChars.Lf, "").Split(CType("=", Char))
                                                    ' For each attribute reference, the first line whose
                                                    ' tag matches is used, and the search stops there.
                                                    If myAttRef.Tag = myAttLabAry(0) Then
                                                        myAttRef.TextString = myAttLabAry(1)
                                                        ' validate insert and set datamodel before adjusting alignenent
                                                        Dim curDb As Database = HostApplicationServices.WorkingDatabase
                                                        ' AdjustAlignment works against the working
                                                        ' database, so the side database is made current
                                                        ' just for this call and the previous one is put
                                                        ' back at once.
                                                        HostApplicationServices.WorkingDatabase = DwgFiDb
                                                        myAttRef.AdjustAlignment(DwgFiDb)
                                                        HostApplicationServices.WorkingDatabase = curDb
                                                        Exit For
                                                    End If
                                                Next
                                            Next
                                        End If
                                        ' Insert rows have no linetype column, so for block
                                        ' references only the layer is deferred to the map.
                                        myInsRef.ColorIndex = InsGrd(7, J).Value
                                        DwgFiLayClrMap.Add(DwgFiLayEnt, InsGrd(8, J).Value)
                                    End Using
                                    DwgFiChg = True
                                End If
                            End If
                        Next
                        For J% = 0 To CirGrd.RowCount - 1
                            If CirGrd(0, J).Tag = "*" Then
                                Dim TmpAry$() = CirGrd(0, J).Value.ToString.Split(CType("|", Char))
                                If CInt(TmpAry$(0)) = I + 1 Then
                                    DwgFiLayEnt = DwgFiDb.GetObjectId(False, New Handle(TmpAry$(1)), 0)
                                    Using myCircle As Circle = DwgFiDbT.GetObject(DwgFiLayEnt, OpenMode.ForWrite)
                                        myCircle.Center = XYZ2P3D(STR2PNT(CirGrd(1, J).Value))
                                        myCircle.Radius = CirGrd(2, J).Value
                                        myCircle.ColorIndex = CirGrd(3, J).Value
                                        DwgFiLayClrMap.Add(DwgFiLayEnt, CirGrd(4, J).Value)
                                        DwgFiLayTypMap.Add(DwgFiLayEnt, CirGrd(5, J).Value)
                                    End Using
                                    DwgFiChg = True
                                End If
                            End If
                        Next
                        For J% = 0 To LinGrd.RowCount - 1
                            If LinGrd(0, J).Tag = "*" Then
                                Dim TmpAry$() = LinGrd(0, J).Value.ToString.Split(CType("|", Char))
                                If CInt(TmpAry$(0)) = I + 1 Then
                                    DwgFiLayEnt = DwgFiDb.GetObjectId(False, New Handle(TmpAry$(1)), 0)
                                    Using myLine As Line = DwgFiDbT.GetObject(DwgFiLayEnt, OpenMode.ForWrite)
                                        myLine.StartPoint = XYZ2P3D(STR2PNT(LinGrd(1, J).Value))
                                        myLine.EndPoint = XYZ2P3D(STR2PNT(LinGrd(2, J).Value))
                                        myLine.ColorIndex = LinGrd(3, J).Value
                                        DwgFiLayClrMap.Add(DwgFiLayEnt, LinGrd(4, J).Value)
                                        DwgFiLayTypMap.Add(DwgFiLayEnt, LinGrd(5, J).Value)
                                    End Using
                                    DwgFiChg = True
                                End If
                            End If
                        Next
                        For J% = 0 To MtxGrd.RowCount - 1
                            If MtxGrd(0, J).Tag = "*" Then
                                Dim TmpAry$() = MtxGrd(0, J).Value.ToString.Split(CType("|", Char))
                                If CInt(TmpAry$(0)) = I + 1 Then
                                    DwgFiLayEnt = DwgFiDb.GetObjectId(False, New Handle(TmpAry$(1)), 0)
                                    Using myMText As MText = DwgFiDbT.GetObject(DwgFiLayEnt, OpenMode.ForWrite)
                                        myMText.Contents = MtxGrd(1, J).Value
                                        myMText.Location = XYZ2P3D(STR2PNT(MtxGrd(2, J).Value))
                                        myMText.TextHeight = MtxGrd(3, J).Value
                                        myMText.Rotation = Deg2Rad(MtxGrd(4, J).Value)
                                        myMText.Width = MtxGrd(5, J).Value
                                        myMText.ColorIndex = MtxGrd(6, J).Value
                                        DwgFiLayClrMap.Add(DwgFiLayEnt, MtxGrd(7, J).Value)
                                    End Using
                                    DwgFiChg = True
                                End If
                            End If
                        Next
                        For J% = 0 To PntGrd.RowCount - 1
                            If PntGrd(0, J).Tag = "*" Then
                                Dim TmpAry$() = PntGrd(0, J).Value.ToString.Split(CType("|", Char))
                                If CInt(TmpAry$(0)) = I + 1 Then
                                    DwgFiLayEnt = DwgFiDb.GetObjectId(False, New Handle(TmpAry$(1)), 0)
                                    Using myPoint As DBPoint = DwgFiDbT.GetObject(DwgFiLayEnt, OpenMode.ForWrite)
                                        myPoint.Position = XYZ2P3D(STR2PNT(PntGrd(1, J).Value))
                                        myPoint.ColorIndex = PntGrd(2, J).Value
                                        DwgFiLayClrMap.Add(DwgFiLayEnt, PntGrd(3, J).Value)
                                    End Using
                                    DwgFiChg = True
                                End If
                            End If
                        Next
                        For J% = 0 To PlnGrd.RowCount - 1
                            If PlnGrd(0, J).Tag = "*" Then
                                Dim TmpAry$() = PlnGrd(0, J).Value.ToString.Split(CType("|", Char))
                                If CInt(TmpAry$(0)) = I + 1 Then
                                    DwgFiLayEnt = DwgFiDb.GetObjectId(False, New Handle(TmpAry$(1)), 0)
                                    Using myPolyline As Polyline = DwgFiDbT.GetObject(DwgFiLayEnt, OpenMode.ForWrite)
                                        Dim myVerLst$ = PlnGrd(1, J).Value
                                        ' Vertices are one point per line in column 1, and only
                                        ' lines that IsValid accepts become vertices, so blank
                                        ' trailing lines add nothing.
                                        Dim myVerLstAry As New List(Of String)(myVerLst.Split(ControlChars.Cr))
                                        Dim mySetLstAry As New List(Of String)
                                        For Each pnt As String In myVerLstAry
                                            If IsValid(pnt) Then mySetLstAry.Add(pnt)
                                        Next
                                        ' delt is the current vertex count minus the wanted count.
                                        ' For example, with 5 vertices and 3 valid lines, delt is
                                        ' 2 and vertex 0 is removed twice; with 2 vertices and 4
                                        ' lines, delt is -2 and two vertices at (0,0) are inserted
                                        ' at the start.
                                        Dim delt% = myPolyline.NumberOfVertices - mySetLstAry.Count
                                        For K% = 0 To Math.Abs(delt) - 1
                                            If delt > 0 Then myPolyline.RemoveVertexAt(0)
                                            If delt < 0 Then myPolyline.AddVertexAt(0, New Geometry.Point2d(0, 0), 0, 0, 0) ' insert start
                                        Next
                                        For V% = 0 To mySetLstAry.Count - 1 ' set vertex values
                                            ' SetPointAt only moves each vertex, so the vertices
                                            ' that remain keep their bulge and widths, while
                                            ' inserted vertices start with zero bulge and width.
                                            myPolyline.SetPointAt(V, XYZ2P2D(STR2PNT(mySetLstAry.Item(V))))
                                        Next
                                        ' Elevation, the closed flag, constant width and color are
                                        ' taken straight from columns 2 to 5 and rely on implicit
                                        ' conversion from the cell values.
                                        myPolyline.Elevation = PlnGrd(2, J).Value                               ' ELV
                                        myPolyline.Closed = PlnGrd(3, J).Value                                  ' CLS
                                        myPolyline.ConstantWidth = PlnGrd(4, J).Value                           ' CWD
                                        myPolyline.ColorIndex = PlnGrd(5, J).Value                              ' CLR
                                        DwgFiLayClrMap.Add(DwgFiLayEnt, PlnGrd(6, J).Value)                     ' LAY
                                        DwgFiLayTypMap.Add(DwgFiLayEnt, PlnGrd(7, J).Value)                     ' TYPE
                                    End Using
                                    DwgFiChg = True
                                End If
                            End If
                        Next
                        For J% = 0 To TxtGrd.RowCount - 1
                            If TxtGrd(0, J).Tag = "*" Then
                                Dim TmpAry$() = TxtGrd(0, J).Value.ToString.Split(CType("|", Char))
                                If CInt(TmpAry$(0)) = I + 1 Then
                                    DwgFiLayEnt = DwgFiDb.GetObjectId(False, New Handle(TmpAry$(1)), 0)
                                    Using myDText As DBText = DwgFiDbT.GetObject(DwgFiLayEnt, OpenMode.ForWrite)
                                        myDText.TextString = TxtGrd(1, J).Value
                                        myDText.Position = XYZ2P3D(STR2PNT(TxtGrd(2, J).Value))
                                        myDText.Height = TxtGrd(3, J).Value
                                        myDText.Rotation = Deg2Rad(TxtGrd(4, J).Value)
                                        myDText.WidthFactor = TxtGrd(5, J).Value
                                        myDText.ColorIndex = TxtGrd(6, J).Value
                                        DwgFiLayClrMap.Add(DwgFiLayEnt, TxtGrd(7, J).Value)
                                    End Using
                                    DwgFiChg = True
                                End If
                            End If
                        Next
                        ' Each entity in the map is moved to its layer; a layer name not yet in
                        ' the drawing is first created with default settings and added to the
                        ' transaction.
                        If DwgFiLayClrMap.Count > 0 Then
                            For Each cMap As KeyValuePair(Of ObjectId, String) In DwgFiLayClrMap
                                Using DwgFiLdx As Entity = DwgFiDbT.GetObject(cMap.Key, OpenMode.ForWrite)
                                    Using myLayerTable As LayerTable = DwgFiDb.LayerTableId.GetObject(OpenMode.ForWrite)
                                        If Not myLayerTable.Has(cMap.Value) Then
                                            Dim myLay As New LayerTableRecord
                                            myLay.Name = cMap.Value
                                            myLayerTable.Add(myLay)
                                            DwgFiDbT.AddNewlyCreatedDBObject(myLay, True)
                                        End If
                                        ' The Has check is repeated after a possible Add, so the
                                        ' assignment only happens once the layer is present in the
                                        ' table.
                                        If myLayerTable.Has(cMap.Value) Then DwgFiLdx.Layer = cMap.Value
                                    End Using
                                End Using
                            Next
                        End If
                        ' A missing linetype is loaded from ACAD.LIN. A load failure is swallowed,
                        ' and the entity then keeps its current linetype because the Has check
                        ' below is false.
                        If DwgFiLayTypMap.Count > 0 Then
                            For Each cMap As KeyValuePair(Of ObjectId, String) In DwgFiLayTypMap
                                Using DwgFiLdx As Entity = DwgFiDbT.GetObject(cMap.Key, OpenMode.ForWrite)
                                    Using myLinetypeTable As LinetypeTable = DwgFiDb.LinetypeTableId.GetObject(OpenMode.ForWrite)
                                        If Not myLinetypeTable.Has(cMap.Value) Then
                                            Try
                                                myLinetypeTable.Database.LoadLineTypeFile(cMap.Value, "ACAD.LIN")
                                            Catch ex As Exception
                                            End Try
                                        End If
                                        If myLinetypeTable.Has(cMap.Value) Then DwgFiLdx.Linetype = cMap.Value
                                    End Using
                                End Using
                            Next
                        End If
                        ' Locks are restored and the file is saved only when at least one edited
                        ' row was applied; otherwise the transaction is disposed without Commit
                        ' and the drawing file is left as it was.
                        If DwgFiChg Then
                            ' The layers unlocked at the start are locked again inside the same
                            ' transaction, so the saved drawing keeps its original lock states.
                            If DwgFiLayLckLst.Count > 0 Then ' reestablish locked layers
                                For Each layNam As String In DwgFiLayLckLst
                                    Using acLyrTbl As LayerTable = DwgFiDb.LayerTableId.GetObject(OpenMode.ForRead)
                                        Dim acLyrTblRec As LayerTableRecord = DwgFiDbT.GetObject(acLyrTbl(layNam), OpenMode.ForWrite)
                                        acLyrTblRec.IsLocked = True
                                    End Using
                                Next
                            End If
                            ' The commit must come before SaveAs, or the saved file would not
                            ' contain the changes made in this transaction.
                            DwgFiDbT.Commit()
                            ' The backup copies the unmodified original file to a .bak beside it.
                            ' File.Delete does nothing when no old backup exists, and removing an
                            ' existing one lets File.Copy succeed.
                            If DwgBak.Checked Then
                                Dim DwgFiBak$ = Path.GetDirectoryName(DwgFi) & "\" & Path.GetFileNameWithoutExtension(DwgFi) & ".bak"
                                IO.File.Delete(DwgFiBak)
                                IO.File.Copy(DwgFi, DwgFiBak)
                            End If
                            ' Keeps the preview image stored in the file instead of generating a
                            ' new one from the side database.
                            DwgFiDb.RetainOriginalThumbnailBitmap = True
                            ' The drawing is written to a .tmp file first, and the original is
                            ' deleted only after SaveAs succeeds, so a failed save leaves the
                            ' original in place.
                            Dim DwgFiTmp$ = Path.GetDirectoryName(DwgFi) & "\" & Path.GetFileNameWithoutExtension(DwgFi) & ".tmp"
                            ' The file is always written in the AC1027 format, whatever format it
                            ' was read in.
                            DwgFiDb.SaveAs(DwgFiTmp, DwgVersion.AC1027)
                            IO.File.Delete(DwgFi)
                            IO.File.Move(DwgFiTmp, DwgFi)
                            ' With PreDat checked, the replaced file gets back the write time
                            ' captured before it was read, so it does not look newly modified.
                            If PreDat.Checked Then IO.Directory.SetLastWriteTime(DwgFi, DwgFiDat)
                            EchoString(ActEdt, "DS> File: [" & DwgFi & "] Processed, Drawing File Updated!", True)
                        Else
                            EchoString(ActEdt, "DS> File: [" & DwgFi & "] Evaluated, Drawing File Unchanged!", True)
                        End If
                    End Using
                End Using
            Else
                ' Skipped drawings are reported with the reason from the checks above and are
                ' never opened.
                EchoString(ActEdt, "DS> File: [" & DwgFi & "] " & DwgFiErr, True)
            End If
            ProgressBump(ActEdt)
        Next
        ' ProgressStop and the cursor reset run only after every drawing has been handled.
        ProgressStop(ActEdt)
        Me.Cursor = Cursors.Default
        DoEvents()
        ' The grids are cleared once all drawings are written, so edits that were already saved
        ' cannot be applied again by a second save.
        ClearGrids() ' clear data
    End Sub

#End Region ' File Methods

End Class
