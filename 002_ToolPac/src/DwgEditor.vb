' Loads one or more DWG files into a form of editable grids and writes edited values back into
' those files. FilOpn_Click checks each chosen file, records accepted paths in DwgCol and adds a
' row per drawing to the properties grid. It also adds one row per supported entity type to the
' grid for that type, but only for types whose toggle is checked. Column 0 of each entity row
' holds "drawingNumber|handle", where the drawing number is the file's 1-based position in DwgCol.
' CellEndEdit marks changed rows with a "*" tag. FilSav_Click then reopens each file, applies only
' the tagged rows whose drawing number matches, and saves through a temporary file.
Imports System.Windows.Forms
Imports System.IO

Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
''' <summary>
''' One form holds the nine grids, their type toggles, the backup and keep-date options, and the
''' status label that shows which file a clicked row came from.
''' </summary>
Public Class DwgEditor
#Region "Storage"
    ''' <summary>
    ''' Paths of the drawings accepted by the last open, in load order. An entry's index plus one is
    ''' the drawing number written into grid column 0, so this list must not be reordered between
    ''' loading and saving.
    ''' </summary>
    Private DwgCol As New List(Of String)
    ''' <summary>
    ''' Key passed to ShowHelp when the help button is pressed.
    ''' </summary>
    Private ObjKey As String = "DwgEdtMul"

#End Region
#Region "Functions"
    ''' <summary>
    ''' Shared click handler for every grid; it shows the full path of the drawing that the clicked
    ''' row belongs to.
    ''' </summary>
    Private Sub CellClicked(sender As Object, e As DataGridViewCellEventArgs) Handles TxtGrd.CellClick, LinGrd.CellClick, PlnGrd.CellClick, PntGrd.CellClick,
        PrpGrd.CellClick, MtxGrd.CellClick, CirGrd.CellClick, InsGrd.CellClick, ArcGrd.CellClick
        ' Clicking a column header reports RowIndex -1, and no data row exists for it.
        If e.RowIndex <= -1 Then Exit Sub
        ' Entity rows hold "n|handle" in column 0 and property rows hold just "n", so element 0 is
        ' the 1-based drawing number in both cases. For example "2|5321" gives DwgCol item 1.
        Dim TagVal() As String = sender.Item(0, e.RowIndex).Value.ToString.Split("|")
        StaLab.Text = DwgCol.Item(TagVal(0) - 1)
    End Sub
    ''' <summary>
    ''' Shared handler for all grids. It pushes each pending edit into the cell value straight away,
    ''' so the new value is stored without the user first leaving the cell.
    ''' </summary>
    Private Sub CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles TxtGrd.CurrentCellDirtyStateChanged,
        LinGrd.CurrentCellDirtyStateChanged, PlnGrd.CurrentCellDirtyStateChanged, PntGrd.CurrentCellDirtyStateChanged,
        PrpGrd.CurrentCellDirtyStateChanged, MtxGrd.CurrentCellDirtyStateChanged, CirGrd.CurrentCellDirtyStateChanged,
        ArcGrd.CurrentCellDirtyStateChanged, InsGrd.CurrentCellDirtyStateChanged
        ' sender is late-bound to the grid that raised the event.
        If sender.IsCurrentCellDirty = True Then
            sender.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    ''' <summary>
    ''' Marks an edited row so FilSav_Click knows to write it back. Only rows whose column 0 Tag is
    ''' "*" are applied.
    ''' </summary>
    Private Sub CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles TxtGrd.CellEndEdit, LinGrd.CellEndEdit,
        PlnGrd.CellEndEdit, PntGrd.CellEndEdit, PrpGrd.CellEndEdit, MtxGrd.CellEndEdit, CirGrd.CellEndEdit,
        ArcGrd.CellEndEdit, InsGrd.CellEndEdit
        ' The edited cell is shown in red so the user can see which values are pending.
        sender.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
        ' The marker is kept on column 0's Tag, not its Value, so the "n|handle" text that the
        ' save reads stays intact.
        sender.Item(0, e.RowIndex).Tag = "*"
    End Sub
    ''' <summary>
    ''' Empties all nine grids. Removing the rows also drops their "*" edit markers.
    ''' </summary>
    Private Sub ClearGrids()
        PrpGrd.Rows.Clear()
        ArcGrd.Rows.Clear()
        CirGrd.Rows.Clear()
        InsGrd.Rows.Clear()
        LinGrd.Rows.Clear()
        MtxGrd.Rows.Clear()
        PntGrd.Rows.Clear()
        PlnGrd.Rows.Clear()
        TxtGrd.Rows.Clear()
    End Sub
#End Region
#Region "Controls"

    ''' <summary>
    ''' Lets the user pick several DWG files and fills the grids from them. A file that fails a
    ''' check is skipped and reported on the echo line; the other files are read inside a
    ''' transaction that is never committed, so loading changes nothing on disk.
    ''' </summary>
    Private Sub FilOpn_Click(sender As Object, e As EventArgs) Handles FilOpn.Click
        Dim OpnFil As New OpenFileDialog
        With OpnFil
            .Filter = "AutoCAD Drawing Files (*.dwg)|*.dwg"
            .Title = "Open Files"
            .Multiselect = True
        End With
        ' Cancelling the dialog leaves the current list and grids as they are.
        If Not OpnFil.ShowDialog = DialogResult.OK Then Exit Sub

        ' Drawing numbers restart at 1 for each open, so the old list and rows must be cleared
        ' together. Otherwise old tags would point at the wrong paths.
        DwgCol.Clear()
        ClearGrids()

        Cursor = Cursors.WaitCursor
        ' Gives the UI a chance to redraw the wait cursor before the long loop starts.
        DoEvents()
        ProgressInit(ActEdt(), "Loading: ", OpnFil.FileNames.Length)
        For Each File As String In OpnFil.FileNames

            'check if file qualifies
            Dim QueFlg As String = ""
            ' Each check sets the reason text and jumps to DocLod, which echoes the reason. Such
            ' files are never added to DwgCol, so they get no drawing number.
            If Not IO.File.Exists(File) Then QueFlg = "Skipped, Drawing File Missing!" : GoTo DocLod
            ' A .dwl file beside the drawing is treated as a sign that the drawing is open
            ' elsewhere.
            If IO.File.Exists(IO.Path.ChangeExtension(File, "dwl")) Then QueFlg = "Skipped, Drawing Lock Found!" : GoTo DocLod
            ' The file attributes are masked with ReadOnly; a nonzero result counts as True and
            ' skips the file.
            If IO.File.GetAttributes(File) And IO.FileAttributes.ReadOnly Then QueFlg = "Skipped, Drawing is Read Only!" : GoTo DocLod
            ' Drawings saved in a format newer than the host's version number are not opened.
            If DwgVersInt(File) > VersionNum(ActEdt()) Then QueFlg = "Skipped, Drawing Version Higher!" : GoTo DocLod

            If QueFlg.Length = 0 Then
                ' The file is added before its rows are built, so DwgCol.Count is this drawing's
                ' 1-based number. For example, the third accepted file tags its rows "3|…", while
                ' skipped files use no number.
                DwgCol.Add(File)
                'open file and load data
                Using CurDwg As New Database(False, False)
                    ' Reads the file into a separate database that is not shown in any editor.
                    ' FileShare.ReadWrite lets the read go ahead while others have the file open.
                    CurDwg.ReadDwgFile(File, IO.FileShare.ReadWrite, False, Nothing)
                    ' Opened only to read objects. It is disposed without Commit, so any change
                    ' made while reading is discarded.
                    Using CurTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                        'load and add properties of drawing
                        PrpGrd.Rows.Add()

                        'retrieve custom properties
                        Dim CusStr As String = ""
                        ' The builder exposes the editable summary fields and the custom property
                        ' table. FilSav_Click uses the same builder to write them back.
                        Dim SumInf As New DatabaseSummaryInfoBuilder(CurDwg.SummaryInfo)
                        ' Custom properties are joined into one multi-line cell as key=value
                        ' lines, the same layout the save parses.
                        For Each CusEnt As Collections.DictionaryEntry In SumInf.CustomPropertyTable
                            ' IsValid on the text built so far decides whether a line break goes
                            ' in first, so no break is added before the first pair.
                            CusStr &= IIf(IsValid(CusStr), vbCrLf, "") & CusEnt.Key & "=" & CusEnt.Value
                        Next

                        'load data
                        PrpGrd.Item(0, PrpGrd.RowCount - 1).Value = DwgCol.Count.ToString
                        PrpGrd.Item(1, PrpGrd.RowCount - 1).Value = SumInf.Title
                        PrpGrd.Item(2, PrpGrd.RowCount - 1).Value = SumInf.Subject
                        PrpGrd.Item(3, PrpGrd.RowCount - 1).Value = SumInf.Author
                        PrpGrd.Item(4, PrpGrd.RowCount - 1).Value = SumInf.Keywords
                        PrpGrd.Item(5, PrpGrd.RowCount - 1).Value = SumInf.Comments
                        PrpGrd.Item(6, PrpGrd.RowCount - 1).Value = SumInf.LastSavedBy
                        PrpGrd.Item(7, PrpGrd.RowCount - 1).Value = SumInf.RevisionNumber
                        PrpGrd.Item(8, PrpGrd.RowCount - 1).Value = SumInf.HyperlinkBase
                        PrpGrd.Item(9, PrpGrd.RowCount - 1).Value = CusStr

                        ' Only the layout blocks are scanned, not every block definition, so
                        ' entities nested inside block definitions never appear in the grids.
                        Using CurBlk As BlockTable = CurTrn.GetObject(CurDwg.BlockTableId, OpenMode.ForRead)
                            For Each CurId As ObjectId In CurBlk
                                Dim CurRec As BlockTableRecord = CurTrn.GetObject(CurId, OpenMode.ForWrite)
                                ' Names are upper-cased first, so "*Model_Space" and
                                ' "*Paper_Space0" both match, and so does every extra paper
                                ' layout.
                                If CurRec.Name.ToUpper.StartsWith("*MODEL") Or CurRec.Name.ToUpper.StartsWith("*PAPER") Then
                                    For Each CurObj As ObjectId In CurRec
                                        Using CurEnt As Entity = CurTrn.GetObject(CurObj, OpenMode.ForRead)
                                            ' Dispatches on the exact runtime class name. An
                                            ' entity whose class name is not one of the eight
                                            ' listed here is ignored.
                                            Select Case CurEnt.GetType.Name
                                                Case "Arc"
                                                    ' Rows are built only for entity types whose toggle
                                                    ' is on. The toggle must keep the same value until
                                                    ' saving, because the matching tab is blocked while
                                                    ' it is off.
                                                    If TogArc.Checked Then
                                                        ArcGrd.Rows.Add()
                                                        Dim CurEntTyp As Arc = CurEnt
                                                        ' The handle's numeric value plus the drawing number
                                                        ' is all the save needs to find this same object
                                                        ' again in the reopened file.
                                                        ArcGrd.Item(0, ArcGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & CurEnt.Handle.Value.ToString
                                                        ' The parentheses are removed from the point text,
                                                        ' and STR2PNT turns that text back into a point on
                                                        ' save.
                                                        ArcGrd.Item(1, ArcGrd.RowCount - 1).Value = CurEntTyp.Center.ToString.Replace("(", "").Replace(")", "")
                                                        ' Angles are stored in radians and shown in degrees;
                                                        ' the save converts them back with Deg2Rad. For
                                                        ' example, an angle of pi/2 is shown as 90.
                                                        ArcGrd.Item(2, ArcGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(CurEntTyp.StartAngle).ToString
                                                        ArcGrd.Item(3, ArcGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(CurEntTyp.EndAngle).ToString
                                                        ArcGrd.Item(4, ArcGrd.RowCount - 1).Value = CurEntTyp.Radius.ToString
                                                        ArcGrd.Item(5, ArcGrd.RowCount - 1).Value = CurEntTyp.ColorIndex.ToString
                                                        ArcGrd.Item(6, ArcGrd.RowCount - 1).Value = CurEntTyp.Layer
                                                        ArcGrd.Item(7, ArcGrd.RowCount - 1).Value = CurEntTyp.Linetype
                                                    End If
                                                Case "BlockReference"
                                                    If TogIns.Checked Then
                                                        InsGrd.Rows.Add()
                                                        Dim CurEntTyp As BlockReference = CurEnt
                                                        'find coordinates and add traker
                                                        InsGrd.Item(0, InsGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & CurEnt.Handle.Value.ToString 'tag to tracker
                                                        InsGrd.Item(1, InsGrd.RowCount - 1).Value = CurEntTyp.Position.ToString.Replace("(", "").Replace(")", "") 'coordinates
                                                        InsGrd.Item(2, InsGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(CurEntTyp.Rotation).ToString
                                                        InsGrd.Item(3, InsGrd.RowCount - 1).Value = CurEntTyp.ScaleFactors.X.ToString
                                                        InsGrd.Item(4, InsGrd.RowCount - 1).Value = CurEntTyp.ScaleFactors.Y.ToString
                                                        InsGrd.Item(5, InsGrd.RowCount - 1).Value = CurEntTyp.ScaleFactors.Z.ToString
                                                        ' Attribute values are listed one Tag=Text pair per
                                                        ' line. The save matches the lines back to
                                                        ' attributes by tag.
                                                        If CurEntTyp.AttributeCollection.Count > 0 Then
                                                            Dim AttStr As String = ""
                                                            Dim AttCol As AttributeCollection = CurEntTyp.AttributeCollection
                                                            For Each ObjID As ObjectId In AttCol
                                                                ' GetObject on the ObjectId opens the attribute
                                                                ' through the transaction already running on this
                                                                ' database.
                                                                Dim Attrib As AttributeReference = ObjID.GetObject(OpenMode.ForRead)
                                                                AttStr &= IIf(IsValid(AttStr), vbCrLf, "") & Attrib.Tag & "=" & Attrib.TextString
                                                            Next
                                                            InsGrd.Item(6, InsGrd.RowCount - 1).Value = AttStr
                                                        Else
                                                            ' A block with no attributes gets an empty grey cell
                                                            ' as a visual cue. Even if the cell is edited, the
                                                            ' save only applies attribute text when the block
                                                            ' has attributes.
                                                            InsGrd.Item(6, InsGrd.RowCount - 1).Value = ""
                                                            InsGrd.Item(6, InsGrd.RowCount - 1).Style.BackColor = Color.LightGray
                                                        End If
                                                        InsGrd.Item(7, InsGrd.RowCount - 1).Value = CurEntTyp.ColorIndex.ToString
                                                        InsGrd.Item(8, InsGrd.RowCount - 1).Value = CurEntTyp.Layer
                                                    End If
                                                Case "Circle"
                                                    If TogCir.Checked Then
                                                        CirGrd.Rows.Add()
                                                        Dim CurEntTyp As Circle = CurEnt
                                                        CirGrd.Item(0, CirGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & CurEnt.Handle.Value.ToString
                                                        CirGrd.Item(1, CirGrd.RowCount - 1).Value = CurEntTyp.Center.ToString.Replace("(", "").Replace(")", "")
                                                        CirGrd.Item(2, CirGrd.RowCount - 1).Value = CurEntTyp.Radius.ToString
                                                        CirGrd.Item(3, CirGrd.RowCount - 1).Value = CurEntTyp.ColorIndex.ToString
                                                        CirGrd.Item(4, CirGrd.RowCount - 1).Value = CurEntTyp.Layer
                                                        CirGrd.Item(5, CirGrd.RowCount - 1).Value = CurEntTyp.Linetype
                                                    End If
                                                Case "Line"
                                                    If TogLin.Checked Then
                                                        LinGrd.Rows.Add()
                                                        Dim CurEntTyp As Line = CurEnt
                                                        LinGrd.Item(0, LinGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & CurEnt.Handle.Value.ToString
                                                        LinGrd.Item(1, LinGrd.RowCount - 1).Value = CurEntTyp.StartPoint.ToString.Replace("(", "").Replace(")", "")
                                                        LinGrd.Item(2, LinGrd.RowCount - 1).Value = CurEntTyp.EndPoint.ToString.Replace("(", "").Replace(")", "")
                                                        LinGrd.Item(3, LinGrd.RowCount - 1).Value = CurEntTyp.ColorIndex.ToString
                                                        LinGrd.Item(4, LinGrd.RowCount - 1).Value = CurEntTyp.Layer
                                                        LinGrd.Item(5, LinGrd.RowCount - 1).Value = CurEntTyp.Linetype
                                                    End If
                                                Case "MText"
                                                    If TogMtx.Checked Then
                                                        MtxGrd.Rows.Add()
                                                        Dim CurEntTyp As MText = CurEnt
                                                        MtxGrd.Item(0, MtxGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & CurEnt.Handle.Value.ToString
                                                        MtxGrd.Item(1, MtxGrd.RowCount - 1).Value = CurEntTyp.Contents
                                                        MtxGrd.Item(2, MtxGrd.RowCount - 1).Value = CurEntTyp.Location.ToString.Replace("(", "").Replace(")", "")
                                                        MtxGrd.Item(3, MtxGrd.RowCount - 1).Value = CurEntTyp.TextHeight.ToString
                                                        MtxGrd.Item(4, MtxGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(CurEntTyp.Rotation).ToString
                                                        MtxGrd.Item(5, MtxGrd.RowCount - 1).Value = CurEntTyp.Width.ToString
                                                        MtxGrd.Item(6, MtxGrd.RowCount - 1).Value = CurEntTyp.ColorIndex.ToString
                                                        MtxGrd.Item(7, MtxGrd.RowCount - 1).Value = CurEntTyp.Layer
                                                    End If
                                                Case "DBPoint"
                                                    If TogPnt.Checked Then
                                                        PntGrd.Rows.Add()
                                                        Dim CurEntTyp As DBPoint = CurEnt
                                                        PntGrd.Item(0, PntGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & CurEnt.Handle.Value.ToString
                                                        PntGrd.Item(1, PntGrd.RowCount - 1).Value = CurEntTyp.Position.ToString.Replace("(", "").Replace(")", "")
                                                        PntGrd.Item(2, PntGrd.RowCount - 1).Value = CurEntTyp.ColorIndex.ToString
                                                        PntGrd.Item(3, PntGrd.RowCount - 1).Value = CurEntTyp.Layer
                                                    End If
                                                Case "Polyline"
                                                    If TogPln.Checked Then
                                                        PlnGrd.Rows.Add()
                                                        Dim PtsGrd As String = ""
                                                        Dim CurEntTyp As Polyline = CurEnt
                                                        ' Each vertex becomes one line of the cell, in
                                                        ' vertex order. The save rebuilds the polyline from
                                                        ' these lines, so their order and count decide the
                                                        ' result.
                                                        For intATem As Integer = 0 To CurEntTyp.NumberOfVertices - 1
                                                            PtsGrd &= IIf(IsValid(PtsGrd), vbCrLf, "") & CurEntTyp.GetPoint3dAt(intATem).ToString.Replace("(", "").Replace(")", "")
                                                        Next
                                                        PlnGrd.Item(0, PlnGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & CurEnt.Handle.Value.ToString
                                                        PlnGrd.Item(1, PlnGrd.RowCount - 1).Value = PtsGrd
                                                        PlnGrd.Item(2, PlnGrd.RowCount - 1).Value = CurEntTyp.Elevation.ToString
                                                        ' Closed is stored as a Boolean, which the save
                                                        ' assigns straight back.
                                                        PlnGrd.Item(3, PlnGrd.RowCount - 1).Value = CurEntTyp.Closed
                                                        PlnGrd.Item(4, PlnGrd.RowCount - 1).Value = CurEntTyp.ConstantWidth.ToString
                                                        PlnGrd.Item(5, PlnGrd.RowCount - 1).Value = CurEntTyp.ColorIndex.ToString
                                                        PlnGrd.Item(6, PlnGrd.RowCount - 1).Value = CurEntTyp.Layer
                                                        PlnGrd.Item(7, PlnGrd.RowCount - 1).Value = CurEntTyp.Linetype
                                                    End If
                                                Case "DBText"
                                                    ' Continue For here skips to the next entity in the
                                                    ' layout, the same as doing nothing in the other
                                                    ' cases.
                                                    If Not TogTxt.Checked Then Continue For
                                                    TxtGrd.Rows.Add()
                                                    Dim CurEntTyp As DBText = CurEnt
                                                    TxtGrd.Item(0, TxtGrd.RowCount - 1).Value = DwgCol.Count.ToString & "|" & CurEnt.Handle.Value.ToString
                                                    TxtGrd.Item(1, TxtGrd.RowCount - 1).Value = CurEntTyp.TextString
                                                    TxtGrd.Item(2, TxtGrd.RowCount - 1).Value = CurEntTyp.Position.ToString.Replace("(", "").Replace(")", "")
                                                    TxtGrd.Item(3, TxtGrd.RowCount - 1).Value = CurEntTyp.Height.ToString
                                                    TxtGrd.Item(4, TxtGrd.RowCount - 1).Value = SupGenConvert.Rad2Deg(CurEntTyp.Rotation).ToString
                                                    TxtGrd.Item(5, TxtGrd.RowCount - 1).Value = CurEntTyp.WidthFactor.ToString
                                                    TxtGrd.Item(6, TxtGrd.RowCount - 1).Value = CurEntTyp.ColorIndex.ToString
                                                    TxtGrd.Item(7, TxtGrd.RowCount - 1).Value = CurEntTyp.Layer
                                            End Select
                                        End Using
                                    Next
                                End If
                            Next
                            ' A successfully read file jumps past DocLod, so only skipped files
                            ' produce an echo line. The jump leaves the Using blocks, which
                            ' disposes the transaction and the database.
                            GoTo DocNxt
                        End Using
                    End Using
                End Using
            End If
' QueFlg is reached only through the GoTo jumps above, so it always holds a skip reason here.
DocLod:     EchoString(ActEdt(), "File: [" & File & "] " & QueFlg, True)
' Every file, whether loaded or skipped, advances the progress bar once.
DocNxt:     ProgressBump(ActEdt())
        Next
        ProgressStop(ActEdt())
        Cursor = Cursors.Default
        DoEvents()
    End Sub
    ''' <summary>
    ''' Reopens every listed drawing and applies only the rows tagged "*" whose drawing number
    ''' matches. Entity rows are found again by handle. A file is saved only if it had at least one
    ''' applied change; all grids are cleared afterwards.
    ''' </summary>
    Private Sub FilSav_Click(sender As Object, e As EventArgs) Handles FilSav.Click
        Cursor = Cursors.WaitCursor
        DoEvents()
        ProgressInit(ActEdt(), "Saving: ", DwgCol.Count)
        ' The loop index plus one is the drawing number that FilOpn_Click wrote into column 0, and
        ' it is compared against each row's tag below.
        For intATem As Short = 0 To DwgCol.Count - 1
            Dim File As String = DwgCol.Item(intATem)

            'check if file qualifies
            Dim QueFlg As String = ""
            ' The same four checks as loading are repeated, because the file may have changed,
            ' been locked or become read-only since it was opened.
            If Not IO.File.Exists(File) Then QueFlg = "Skipped, Drawing File Missing!" : GoTo DocSav
            ' Here the lock path is made by replacing the text "dwg" in the path with "dwl", not
            ' by changing the extension.
            If IO.File.Exists(Replace(File, "dwg", "dwl")) Then QueFlg = "Skipped, Drawing Lock Found!" : GoTo DocSav
            If IO.File.GetAttributes(File) And IO.FileAttributes.ReadOnly Then QueFlg = "Skipped, Drawing is Read Only!" : GoTo DocSav
            If DwgVersInt(File) > VersionNum(ActEdt()) Then QueFlg = "Skipped, Drawing Version Higher!" : GoTo DocSav

            If QueFlg.Length = 0 Then
                'open file and update data
                Dim UpdFlg As Boolean = False
                Dim DwgIdd As New ObjectId
                ' Holds the names of layers unlocked below, so they can be locked again before
                ' committing.
                Dim LayLst As New List(Of String)
                ' Layer and linetype changes are collected by object id and applied after all
                ' grids are processed. This lets missing layers or linetypes be created or loaded
                ' in one place. Dictionary.Add throws if the same object id is added twice.
                Dim LayDic As New Dictionary(Of ObjectId, String)
                Dim LntDic As New Dictionary(Of ObjectId, String)
                ' The timestamp is captured before any write, so it can be put back after saving
                ' when the keep-date option is on.
                Dim DirDat As DateTime = IO.Directory.GetLastWriteTime(File)
                Using CurDwg As New Database(False, False)
                    CurDwg.ReadDwgFile(File, IO.FileShare.ReadWrite, False, Nothing)
                    Using CurTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                        ' Locked layers are unlocked for the rest of the transaction, so entities
                        ' on them can be opened for write. Layers from external references, which
                        ' are dependent, are left alone.
                        Using CurLay As LayerTable = CurDwg.LayerTableId.GetObject(OpenMode.ForRead)
                            For Each LayId As ObjectId In CurLay
                                Dim LayRec As LayerTableRecord = CurTrn.GetObject(LayId, OpenMode.ForRead)
                                If LayRec.IsDependent = False AndAlso
                                        LayRec.IsLocked = True Then
                                    LayLst.Add(LayRec.Name)
                                    ' UpgradeOpen turns the read-only record into a writable one
                                    ' inside the same transaction.
                                    LayRec.UpgradeOpen()
                                    LayRec.IsLocked = False
                                End If
                            Next
                        End Using
                        'compile properties
                        For intBTem As Integer = 0 To PrpGrd.RowCount - 1
                            ' Property rows are matched by the plain drawing number in column 0,
                            ' which Option Strict Off compares as a value against the index plus
                            ' one.
                            If PrpGrd.Item(0, intBTem).Value = intATem + 1 Then
                                ' The drawing's single property row was found but not edited, so
                                ' the search stops without changing the summary.
                                If Not PrpGrd.Item(0, intBTem).Tag = "*" Then Exit For
                                Dim SumInf As New DatabaseSummaryInfoBuilder(CurDwg.SummaryInfo)
                                SumInf.Title = PrpGrd.Item(1, intBTem).Value
                                SumInf.Subject = PrpGrd.Item(2, intBTem).Value
                                SumInf.Author = PrpGrd.Item(3, intBTem).Value
                                SumInf.Keywords = PrpGrd.Item(4, intBTem).Value
                                SumInf.Comments = PrpGrd.Item(5, intBTem).Value
                                SumInf.LastSavedBy = PrpGrd.Item(6, intBTem).Value
                                SumInf.RevisionNumber = PrpGrd.Item(7, intBTem).Value
                                SumInf.HyperlinkBase = PrpGrd.Item(8, intBTem).Value
                                Dim CusDic As System.Collections.IDictionary = SumInf.CustomPropertyTable
                                ' The custom property table is rebuilt from the cell text, so any
                                ' key deleted from the text is removed from the drawing.
                                CusDic.Clear()
                                For Each CusLin As String In PrpGrd.Item(9, intBTem).Value.Split(vbCrLf)
                                    Dim intMTem As Integer = CusLin.IndexOf("=")
                                    ' Lines without "=" are ignored.
                                    If intMTem < 0 Then Continue For
                                    ' Only the first "=" splits the line, and both sides are
                                    ' trimmed. For example, " Job = A=1 " gives key "Job" and
                                    ' value "A=1".
                                    Dim CusKey As String = CusLin.Substring(0, intMTem).Trim
                                    Dim CusVal As String = CusLin.Substring(intMTem + 1).Trim
                                    If Not CusDic.Contains(CusKey) Then
                                        CusDic.Add(CusKey, CusVal)
                                    Else
                                        ' A key repeated in the text keeps both values, joined
                                        ' with a space. For example, "A=1" and then "A=2" store A
                                        ' as "1 2".
                                        CusDic(CusKey) = CusDic(CusKey) & " " & CusVal
                                    End If
                                Next
                                ' The builder's edits take effect only once they are turned back
                                ' into summary info and assigned to the database.
                                CurDwg.SummaryInfo = SumInf.ToDatabaseSummaryInfo
                                UpdFlg = True
                                Exit For
                            End If
                        Next
                        'modify arcs
                        For intBTem As Integer = 0 To ArcGrd.RowCount - 1
                            ' Untagged rows are skipped, so unchanged entities are never opened
                            ' for write.
                            If ArcGrd.Item(0, intBTem).Tag = "*" Then
                                Dim RowTag() As String = ArcGrd.Item(0, intBTem).Value.ToString.Split("|")
                                ' Rows loaded from other drawings sit in the same grid. Only those
                                ' whose prefix equals this drawing's number are applied here.
                                If CInt(RowTag(0)) = intATem + 1 Then
                                    ' Rebuilds the object id from the stored handle value within
                                    ' this reopened database.
                                    DwgIdd = CurDwg.GetObjectId(False, New Handle(RowTag(1)), 0)
                                    Using CurEnt As Arc = CurTrn.GetObject(DwgIdd, OpenMode.ForWrite)
                                        CurEnt.Center = XYZ2P3D(STR2PNT(ArcGrd.Item(1, intBTem).Value))
                                        CurEnt.StartAngle = Deg2Rad(ArcGrd.Item(2, intBTem).Value)
                                        CurEnt.EndAngle = Deg2Rad(ArcGrd.Item(3, intBTem).Value)
                                        ' Grid text is converted to Double implicitly. A cell that
                                        ' is not numeric throws here, and the error is not caught
                                        ' inside this loop.
                                        CurEnt.Radius = ArcGrd.Item(4, intBTem).Value
                                        CurEnt.ColorIndex = ArcGrd.Item(5, intBTem).Value
                                        ' Layer and linetype are only recorded at this point; they
                                        ' are applied in the layer and linetype passes after all
                                        ' the grids.
                                        LayDic.Add(DwgIdd, ArcGrd.Item(6, intBTem).Value)
                                        LntDic.Add(DwgIdd, ArcGrd.Item(7, intBTem).Value)
                                    End Using
                                    UpdFlg = True
                                End If
                            End If
                        Next
                        'modify inserts
                        For intBTem As Integer = 0 To InsGrd.RowCount - 1
                            If InsGrd.Item(0, intBTem).Tag = "*" Then
                                Dim RowTag() As String = InsGrd.Item(0, intBTem).Value.ToString.Split("|")
                                If CInt(RowTag(0)) = intATem + 1 Then
                                    'change position and rotation
                                    DwgIdd = CurDwg.GetObjectId(False, New Handle(RowTag(1)), 0)
                                    Using CurEnt As BlockReference = CurTrn.GetObject(DwgIdd, OpenMode.ForWrite)
                                        CurEnt.Position = XYZ2P3D(STR2PNT(InsGrd.Item(1, intBTem).Value))
                                        CurEnt.Rotation = Deg2Rad(InsGrd.Item(2, intBTem).Value)
                                        ' The three scale columns are combined into one Scale3d,
                                        ' so all three must be numeric.
                                        CurEnt.ScaleFactors = New Scale3d(InsGrd.Item(3, intBTem).Value, InsGrd.Item(4, intBTem).Value, InsGrd.Item(5, intBTem).Value)
                                        'define fields
                                        If CurEnt.AttributeCollection.Count > 0 Then
                                            Dim AttStr As String = InsGrd.Item(6, intBTem).Value
                                            ' The cell is split on carriage returns. Each line
                                            ' after the first still starts with the line feed from
                                            ' CRLF, and that line feed is removed before matching.
                                            Dim AttRow As New List(Of String)(AttStr.Split(vbCr))
                                            Dim AttCol As AttributeCollection = CurEnt.AttributeCollection
                                            ' Each attribute takes the value of the first line
                                            ' whose tag matches exactly, including case.
                                            ' Attributes with no matching line keep their text.
                                            For Each ObjID As ObjectId In AttCol
                                                Dim Attrib As AttributeReference = ObjID.GetObject(OpenMode.ForWrite)
                                                For Each CurAtt As String In AttRow
                                                    ' The limit of 2 splits only at the first "=", so
                                                    ' attribute text may itself contain "=".
                                                    Dim RowEnt() As String = CurAtt.Replace(vbLf, "").Split(New Char() {"="c}, 2)
                                                    If RowEnt.Length > 1 AndAlso Attrib.Tag = RowEnt(0) Then
                                                        Attrib.TextString = RowEnt(1)
                                                        ' The working database is pointed at this drawing
                                                        ' only for the alignment call and is then restored,
                                                        ' so the host's current drawing is left unchanged.
                                                        Dim olddb As Database = HostApplicationServices.WorkingDatabase
                                                        HostApplicationServices.WorkingDatabase = CurDwg
                                                        Attrib.AdjustAlignment(CurDwg)
                                                        HostApplicationServices.WorkingDatabase = olddb
                                                        Exit For
                                                    End If
                                                Next
                                            Next
                                        End If
                                        CurEnt.ColorIndex = InsGrd.Item(7, intBTem).Value
                                        LayDic.Add(DwgIdd, InsGrd.Item(8, intBTem).Value)
                                    End Using
                                    UpdFlg = True
                                End If
                            End If
                        Next
                        'modify circles
                        For intBTem As Integer = 0 To CirGrd.RowCount - 1
                            If CirGrd.Item(0, intBTem).Tag = "*" Then
                                Dim RowTag() As String = CirGrd.Item(0, intBTem).Value.ToString.Split("|")
                                If CInt(RowTag(0)) = intATem + 1 Then
                                    DwgIdd = CurDwg.GetObjectId(False, New Handle(RowTag(1)), 0)
                                    Using CurEnt As Circle = CurTrn.GetObject(DwgIdd, OpenMode.ForWrite)
                                        CurEnt.Center = XYZ2P3D(STR2PNT(CirGrd.Item(1, intBTem).Value))
                                        CurEnt.Radius = CirGrd.Item(2, intBTem).Value
                                        CurEnt.ColorIndex = CirGrd.Item(3, intBTem).Value
                                        LayDic.Add(DwgIdd, CirGrd.Item(4, intBTem).Value)
                                        LntDic.Add(DwgIdd, CirGrd.Item(5, intBTem).Value)
                                    End Using
                                    UpdFlg = True
                                End If
                            End If
                        Next
                        'modify lines
                        For intBTem As Integer = 0 To LinGrd.RowCount - 1
                            If LinGrd.Item(0, intBTem).Tag = "*" Then
                                Dim RowTag() As String = LinGrd.Item(0, intBTem).Value.ToString.Split("|")
                                If CInt(RowTag(0)) = intATem + 1 Then
                                    DwgIdd = CurDwg.GetObjectId(False, New Handle(RowTag(1)), 0)
                                    Using CurEnt As Line = CurTrn.GetObject(DwgIdd, OpenMode.ForWrite)
                                        CurEnt.StartPoint = XYZ2P3D(STR2PNT(LinGrd.Item(1, intBTem).Value))
                                        CurEnt.EndPoint = XYZ2P3D(STR2PNT(LinGrd.Item(2, intBTem).Value))
                                        CurEnt.ColorIndex = LinGrd.Item(3, intBTem).Value
                                        LayDic.Add(DwgIdd, LinGrd.Item(4, intBTem).Value)
                                        LntDic.Add(DwgIdd, LinGrd.Item(5, intBTem).Value)
                                    End Using
                                    UpdFlg = True
                                End If
                            End If
                        Next
                        'modify mtexts
                        For intBTem As Integer = 0 To MtxGrd.RowCount - 1
                            If MtxGrd.Item(0, intBTem).Tag = "*" Then
                                Dim RowTag() As String = MtxGrd.Item(0, intBTem).Value.ToString.Split("|")
                                If CInt(RowTag(0)) = intATem + 1 Then
                                    'change position and rotation
                                    DwgIdd = CurDwg.GetObjectId(False, New Handle(RowTag(1)), 0)
                                    Using CurEnt As MText = CurTrn.GetObject(DwgIdd, OpenMode.ForWrite)
                                        CurEnt.Contents = MtxGrd.Item(1, intBTem).Value
                                        CurEnt.Location = XYZ2P3D(STR2PNT(MtxGrd.Item(2, intBTem).Value))
                                        CurEnt.TextHeight = MtxGrd.Item(3, intBTem).Value
                                        CurEnt.Rotation = Deg2Rad(MtxGrd.Item(4, intBTem).Value)
                                        CurEnt.Width = MtxGrd.Item(5, intBTem).Value
                                        CurEnt.ColorIndex = MtxGrd.Item(6, intBTem).Value
                                        LayDic.Add(DwgIdd, MtxGrd.Item(7, intBTem).Value)
                                    End Using
                                    UpdFlg = True
                                End If
                            End If
                        Next
                        'modify points
                        For intBTem As Integer = 0 To PntGrd.RowCount - 1
                            If PntGrd.Item(0, intBTem).Tag = "*" Then
                                Dim RowTag() As String = PntGrd.Item(0, intBTem).Value.ToString.Split("|")
                                If CInt(RowTag(0)) = intATem + 1 Then
                                    DwgIdd = CurDwg.GetObjectId(False, New Handle(RowTag(1)), 0)
                                    Using CurEnt As DBPoint = CurTrn.GetObject(DwgIdd, OpenMode.ForWrite)
                                        CurEnt.Position = XYZ2P3D(STR2PNT(PntGrd.Item(1, intBTem).Value))
                                        CurEnt.ColorIndex = PntGrd.Item(2, intBTem).Value
                                        LayDic.Add(DwgIdd, PntGrd.Item(3, intBTem).Value)
                                    End Using
                                    UpdFlg = True
                                End If
                            End If
                        Next
                        'modify polylines
                        For intBTem As Integer = 0 To PlnGrd.RowCount - 1
                            If PlnGrd.Item(0, intBTem).Tag = "*" Then
                                Dim RowTag() As String = PlnGrd.Item(0, intBTem).Value.ToString.Split("|")
                                If CInt(RowTag(0)) = intATem + 1 Then
                                    DwgIdd = CurDwg.GetObjectId(False, New Handle(RowTag(1)), 0)
                                    Using CurEnt As Polyline = CurTrn.GetObject(DwgIdd, OpenMode.ForWrite)
                                        Dim CooStr As String = PlnGrd.Item(1, intBTem).Value
                                        ' The polyline is rebuilt from the cell's vertex lines.
                                        ' Lines that fail IsValid, such as empty ones, are dropped
                                        ' before counting.
                                        Dim CooAgg As New List(Of String)(CooStr.Split(vbCr))
                                        Dim CooPrp As New List(Of String)
                                        For Each CooStg As String In CooAgg
                                            If IsValid(CooStg) Then CooPrp.Add(CooStg)
                                        Next
                                        ' Makes the vertex count equal the number of lines. For
                                        ' example, 5 vertices and 3 lines gives 2, so vertex 0 is
                                        ' removed twice. 2 vertices and 4 lines gives -2, so two
                                        ' origin vertices are inserted at index 0; all vertices
                                        ' are then overwritten below.
                                        Dim VerCnt As Integer = CurEnt.NumberOfVertices - CooPrp.Count
                                        For intCTem As Integer = 0 To Math.Abs(VerCnt) - 1
                                            If VerCnt > 0 Then
                                                CurEnt.RemoveVertexAt(0)
                                            ElseIf VerCnt < 0 Then
                                                ' Inserted vertices have zero bulge and widths, and
                                                ' only act as placeholders until SetPointAt gives
                                                ' them coordinates.
                                                CurEnt.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
                                            End If
                                        Next
                                        For intCTem As Integer = 0 To CooPrp.Count - 1
                                            ' Only X and Y are used, because lightweight polyline
                                            ' vertices are 2D; the height comes from the elevation
                                            ' column.
                                            CurEnt.SetPointAt(intCTem, XYZ2P2D(STR2PNT(CooPrp(intCTem))))
                                        Next
                                        CurEnt.Elevation = PlnGrd.Item(2, intBTem).Value
                                        ' The Closed cell value is assigned back as a Boolean, the
                                        ' same form it was loaded in.
                                        CurEnt.Closed = PlnGrd.Item(3, intBTem).Value
                                        CurEnt.ConstantWidth = PlnGrd.Item(4, intBTem).Value
                                        CurEnt.ColorIndex = PlnGrd.Item(5, intBTem).Value
                                        LayDic.Add(DwgIdd, PlnGrd.Item(6, intBTem).Value)
                                        LntDic.Add(DwgIdd, PlnGrd.Item(7, intBTem).Value)
                                    End Using
                                    UpdFlg = True
                                End If
                            End If
                        Next
                        'modify texts
                        For intBTem As Integer = 0 To TxtGrd.RowCount - 1
                            If TxtGrd.Item(0, intBTem).Tag = "*" Then
                                Dim RowTag() As String = TxtGrd.Item(0, intBTem).Value.ToString.Split("|")
                                If CInt(RowTag(0)) = intATem + 1 Then
                                    'change position and rotation
                                    DwgIdd = CurDwg.GetObjectId(False, New Handle(RowTag(1)), 0)
                                    Using CurEnt As DBText = CurTrn.GetObject(DwgIdd, OpenMode.ForWrite)
                                        CurEnt.TextString = TxtGrd.Item(1, intBTem).Value
                                        CurEnt.Position = XYZ2P3D(STR2PNT(TxtGrd.Item(2, intBTem).Value))
                                        CurEnt.Height = TxtGrd.Item(3, intBTem).Value
                                        CurEnt.Rotation = Deg2Rad(TxtGrd.Item(4, intBTem).Value)
                                        CurEnt.WidthFactor = TxtGrd.Item(5, intBTem).Value
                                        CurEnt.ColorIndex = TxtGrd.Item(6, intBTem).Value
                                        LayDic.Add(DwgIdd, TxtGrd.Item(7, intBTem).Value)
                                    End Using
                                    UpdFlg = True
                                End If
                            End If
                        Next
                        'process layer updates
                        If LayDic.Count > 0 Then
                            ' Any layer named in an edited row that is missing from the drawing is
                            ' first created with default settings, then assigned.
                            For Each KvpLay As KeyValuePair(Of ObjectId, String) In LayDic
                                Using CurEnt As Entity = CurTrn.GetObject(KvpLay.Key, OpenMode.ForWrite)
                                    Using CurLay As LayerTable = CurDwg.LayerTableId.GetObject(OpenMode.ForWrite)
                                        If Not CurLay.Has(KvpLay.Value) Then
                                            Dim NewLay As New LayerTableRecord
                                            NewLay.Name = KvpLay.Value
                                            CurLay.Add(NewLay)
                                            ' A new record must be registered with the transaction
                                            ' so that it is saved on commit and cleaned up on
                                            ' abort.
                                            CurTrn.AddNewlyCreatedDBObject(NewLay, True)
                                        End If
                                        If CurLay.Has(KvpLay.Value) Then
                                            CurEnt.Layer = KvpLay.Value
                                        End If
                                    End Using
                                End Using
                            Next
                        End If
                        'process linetype updates
                        If LntDic.Count > 0 Then
                            ' A missing linetype is loaded from ACAD.LIN. If loading fails, the
                            ' exception is swallowed and the entity keeps its current linetype.
                            For Each KvpLnt As KeyValuePair(Of ObjectId, String) In LntDic
                                Using CurEnt As Entity = CurTrn.GetObject(KvpLnt.Key, OpenMode.ForWrite)
                                    Using CurLnt As LinetypeTable = CurDwg.LinetypeTableId.GetObject(OpenMode.ForWrite)
                                        If Not CurLnt.Has(KvpLnt.Value) Then
                                            Try
                                                CurLnt.Database.LoadLineTypeFile(KvpLnt.Value, "ACAD.LIN")
                                            Catch ex As System.Exception

                                            End Try
                                        End If
                                        ' Checked again after the load attempt, so a linetype name
                                        ' that could not be loaded is never assigned.
                                        If CurLnt.Has(KvpLnt.Value) Then
                                            CurEnt.Linetype = KvpLnt.Value
                                        End If
                                    End Using
                                End Using
                            Next
                        End If
                        'commit trans
                        If UpdFlg = True Then
                            ' Layers unlocked at the start are locked again before commit, so the
                            ' saved file keeps its original lock states.
                            If LayLst.Count > 0 Then
                                For Each ItmLay As String In LayLst
                                    Using CurLay As LayerTable = CurDwg.LayerTableId.GetObject(OpenMode.ForRead)
                                        Dim LayRec As LayerTableRecord = CurTrn.GetObject(CurLay(ItmLay), OpenMode.ForWrite)
                                        LayRec.IsLocked = True
                                    End Using
                                Next
                            End If
                            ' Without this commit, disposing the transaction would discard every
                            ' change, including the layer unlocks. That is what happens to files
                            ' with no applied edits.
                            CurTrn.Commit()
                            'save file
                            If DwgBak.Checked Then
                                ' The backup sits beside the drawing with a .bak extension. Any
                                ' old backup is deleted first, because File.Copy without overwrite
                                ' fails when the target already exists.
                                Dim BakDwg As String = System.IO.Path.GetDirectoryName(File) & "\" & System.IO.Path.GetFileNameWithoutExtension(File) & ".bak"
                                System.IO.File.Delete(BakDwg)
                                System.IO.File.Copy(File, BakDwg)
                            End If
                            ' Keeps the drawing's existing preview image instead of making a new
                            ' one from this unseen database.
                            CurDwg.RetainOriginalThumbnailBitmap = True
                            Dim TmpDwg As String = System.IO.Path.GetDirectoryName(File) & "\" & System.IO.Path.GetFileNameWithoutExtension(File) & ".tmp"
                            ' Saving to a temporary file first means a failed save leaves the
                            ' original drawing in place. Every saved drawing is written in the
                            ' AC1032 format, whatever format it was in before.
                            CurDwg.SaveAs(TmpDwg, DwgVersion.AC1032)
                            ' The original is replaced only after the temporary file was written
                            ' successfully.
                            System.IO.File.Delete(File)
                            System.IO.File.Move(TmpDwg, File)
                            ' Puts back the timestamp read before editing, so the save does not
                            ' change the file's last write time.
                            If PreDat.Checked Then System.IO.Directory.SetLastWriteTime(File, DirDat)
                            EchoString(ActEdt(), "DS> File: [" & File & "] Processed, Drawing File Updated!", True)
                        Else
                            ' Nothing was applied, so the transaction is disposed uncommitted and
                            ' the file is not rewritten.
                            EchoString(ActEdt(), "DS> File: [" & File & "] Evaluated, Drawing File Unchanged!", True)
                        End If
                        ' Jumps past DocSav, which is used only for skip reasons. The Using blocks
                        ' are disposed on the way out.
                        GoTo DocNxt
                    End Using
                End Using
            End If
' Reached only through the skip checks above, with QueFlg holding the reason.
DocSav:     EchoString(ActEdt(), "DS> File: [" & File & "] " & QueFlg, True)
DocNxt:     ProgressBump(ActEdt())
        Next
        'clear tags
        ProgressStop(ActEdt())
        Cursor = Cursors.Default
        DoEvents()
        ' The rows and their "*" tags are removed, but DwgCol keeps its paths. A later save
        ' without reopening finds no rows and changes nothing.
        ClearGrids()
    End Sub
    ''' <summary>
    ''' KeyPreview, set when the form loads, lets Escape close the form even while a grid has focus.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Warns on open that every save rewrites drawings in the format reported for the active
        ' editor.
        StaLab.Text = "Important: All drawings are saved in " & SaveFormat(ActEdt()) & " format!"
        Me.KeyPreview = True
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' ObjKey selects this tool's help topic.
        ShowHelp(ActEdt(), Me.ObjKey)
    End Sub
    Private Sub TblPrt_Click(sender As Object, e As EventArgs) Handles TblPrt.Click
        ' Tab order maps to grids as properties, arcs, circles, inserts, lines, mtexts, points,
        ' polylines, texts. TabCon_Selecting follows the same order.
        Select Case TabCon.SelectedIndex
            Case 0
                SendToBrowser(PrpGrd)
            Case 1
                SendToBrowser(ArcGrd)
            Case 2
                SendToBrowser(CirGrd)
            Case 3
                SendToBrowser(InsGrd)
            Case 4
                SendToBrowser(LinGrd)
            Case 5
                SendToBrowser(MtxGrd)
            Case 6
                SendToBrowser(PntGrd)
            Case 7
                SendToBrowser(PlnGrd)
            Case 8
                SendToBrowser(TxtGrd)
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Stops the user opening the tab of an entity type whose toggle is off. Tab 0, the properties
    ''' tab, has no case here and can always be selected.
    ''' </summary>
    Private Sub TabCon_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles TabCon.Selecting
        Select Case e.TabPageIndex
            Case 1
                e.Cancel = Not TogArc.Checked
            Case 2
                e.Cancel = Not TogCir.Checked
            Case 3
                e.Cancel = Not TogIns.Checked
            Case 4
                e.Cancel = Not TogLin.Checked
            Case 5
                e.Cancel = Not TogMtx.Checked
            Case 6
                e.Cancel = Not TogPnt.Checked
            Case 7
                e.Cancel = Not TogPln.Checked
            Case 8
                e.Cancel = Not TogTxt.Checked
        End Select
    End Sub
#End Region
End Class
