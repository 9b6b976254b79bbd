' Dialog that places sheets from a DWF file as underlay references on paper layouts of the active
' drawing. Picking a file fills the grid with one row per sheet in the file, in the file's own
' order, with the rows checked by default. Accept then walks the checked rows inside one
' transaction. For each one it adds a DWF definition, makes sure the target layout exists, and
' appends a reference at the typed position, rotation and uniform scale. Grid column 0 holds the
' check state and column 2 holds the name that is used as the target layout.
Imports Teigha.Core
Imports IntelliCAD.ApplicationServices.Core
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class LyoUnderlay
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        ' Nothing is done and the dialog stays open when the file name fails validation. A
        ' non-numeric field also keeps the dialog open, after a message, and nothing is written to
        ' the drawing.
        If SupExtStrings.IsValid(FilNam.Text) Then
            If Not (IsNumeric(InsHor.Text) AndAlso IsNumeric(InsVer.Text) AndAlso IsNumeric(InsRot.Text) AndAlso IsNumeric(InsScl.Text)) Then
                MessageBox.Show("Insertion, rotation and scale must be numeric.")
                Exit Sub
            End If
            Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using LckTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                Try
                    ' ActLyo is the running list of layout names. Later rows see layouts that
                    ' earlier rows created, so each target layout is copied at most once.
                    Dim ActLyo As List(Of String) = SupExtEditor.LayoutList(SupExtEditor.ActEdt)
                    Dim SrcFil As UnderlayFile = UnderlayHost.DwfHost.GetFile(FilNam.Text, String.Empty)
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", PrcGrd.RowCount)
                    For PrcRow As Int32 = 0 To PrcGrd.RowCount - 1
                        If PrcGrd(0, PrcRow).Value = True Then
                            ' The grid row index is used directly as the item index. This holds
                            ' only while the rows keep the order in which FilSel_Click added them
                            ' from the file's items.
                            Dim DwgItm As UnderlayItem = SrcFil.Items(PrcRow)
                            Dim ExnDct As DBDictionary = LckTrs.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForWrite)
                            Dim DefKey As String = UnderlayDefinition.GetDictionaryKey(GetType(DwfDefinition))
                            ' The DWF definition dictionary under the named objects dictionary is
                            ' created the first time it is needed. It is then reopened for writing
                            ' on every pass.
                            If Not ExnDct.Contains(DefKey) Then
                                Using NewDct As New DBDictionary
                                    ExnDct.SetAt(DefKey, NewDct)
                                    LckTrs.AddNewlyCreatedDBObject(NewDct, True)
                                End Using
                            End If
                            Dim DefDct As DBDictionary = LckTrs.GetObject(ExnDct.GetAt(DefKey), OpenMode.ForWrite)
                            Dim DefId As ObjectId
                            Using DwfDef As New DwfDefinition
                                DwfDef.SetUnderlayItem(FilNam.Text, FilNam.Text, DwgItm)
                                ' Each definition is keyed by the sheet name inside the DWF
                                ' definition dictionary, with a numeric suffix when that name is taken.
                                Dim DefNam As String = DwgItm.Name
                                Dim DefIdx As Int32 = 0
                                ' For example, if "Sheet1" and "Sheet1_1" are already taken, the
                                ' loop ends with "Sheet1_2".
                                While DefDct.Contains(DefNam)
                                    DefIdx += 1
                                    DefNam = DwgItm.Name & "_" & DefIdx
                                End While
                                DefId = DefDct.SetAt(DefNam, DwfDef)
                                LckTrs.AddNewlyCreatedDBObject(DwfDef, True)
                            End Using
                            Dim LyoBtr As BlockTableRecord = Nothing
                            Dim DstLyo As String = PrcGrd(2, PrcRow).Value
                            Using LyoMgr As LayoutManager = LayoutManager.Current
                                ' A missing target layout is copied from the layout chosen in
                                ' SrcLyo. Its name is added to ActLyo so that a later row with the
                                ' same name reuses the copy.
                                If Not ActLyo.Contains(DstLyo) Then
                                    LyoMgr.CopyLayout(SrcLyo.Text, DstLyo)
                                    ActLyo.Add(DstLyo)
                                End If
                                Dim DstLid As ObjectId = LyoMgr.GetLayoutId(DstLyo)
                                Dim DstLoj As Layout = LckTrs.GetObject(DstLid, OpenMode.ForRead)
                                ' The layout's block table record is opened for writing because
                                ' the reference is appended to it, which puts the reference on
                                ' that paper layout.
                                LyoBtr = LckTrs.GetObject(DstLoj.BlockTableRecordId, OpenMode.ForWrite)
                            End Using
                            Using RefEnt As New DwfReference
                                RefEnt.Layer = SupExtEditor.ActiveLayer
                                ' The reference points at the definition added for this same row,
                                ' so each placed sheet has its own definition.
                                RefEnt.DefinitionId = DefId
                                ' CDbl parses with the current culture. The fields were checked
                                ' as numeric before the transaction started.
                                RefEnt.Position = New Point3d(CDbl(InsHor.Text), CDbl(InsVer.Text), 0)
                                RefEnt.Rotation = CDbl(InsRot.Text)
                                ' One scale value is used on all three axes, so the sheet scales
                                ' uniformly. The position is always at Z 0.
                                RefEnt.ScaleFactors = New Scale3d(CDbl(InsScl.Text), CDbl(InsScl.Text), CDbl(InsScl.Text))
                                LyoBtr.AppendEntity(RefEnt)
                                LckTrs.AddNewlyCreatedDBObject(RefEnt, True)
                            End Using
                        End If
                        ' The progress bar advances for unchecked rows too, so the total matches
                        ' the RowCount passed to ProgressInit.
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                    Next PrcRow
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                Finally
                    If BlkTbl IsNot Nothing Then BlkTbl.Dispose()
                End Try
                ' Everything is committed at once here: all definitions, copied layouts and
                ' references.
                LckTrs.Commit()
            End Using
            ' The regen runs after the commit so the new references are drawn before the dialog
            ' closes.
            SupExtEditor.ActEdt().Regen()
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FilSel_Click(sender As System.Object, e As System.EventArgs) Handles FilSel.Click
        Dim GetFil As New OpenFileDialog
        GetFil.Filter = "Drawing Web Files (*.dwf)|*.dwf"
        GetFil.Title = "Select Source File"
        If GetFil.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Old rows are cleared first, so the grid only ever lists the sheets of the file just
            ' chosen. This keeps row indices lined up with that file's items.
            PrcGrd.Rows.Clear()
            PrcGrd.SuspendLayout()
            FilNam.Text = GetFil.FileName
            Dim ExnFil As UnderlayFile = UnderlayHost.DwfHost.GetFile(FilNam.Text, String.Empty)
            For Each ExnItm As UnderlayItem In ExnFil.Items
                ' Each row holds the check state (default True), the thumbnail, the sheet name,
                ' and the extents given as min X, min Y, max X and max Y.
                PrcGrd.Rows.Add(True, ExnItm.Thumbnail, ExnItm.Name, ExnItm.Extents.MinPoint.X, ExnItm.Extents.MinPoint.Y, ExnItm.Extents.MaxPoint.X, ExnItm.Extents.MaxPoint.Y)
            Next
            PrcGrd.AutoResizeColumns()
            PrcGrd.ResumeLayout()
        End If
    End Sub

    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "LayoutUnd")
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ActLay As New List(Of String)
        ' The layout list is read inside a transaction, which is committed without making changes.
        Using LckTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            ActLay.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
            LckTrs.Commit()
        End Using
        ' Model space is removed, so only paper layouts can serve as the source for layout copies.
        ActLay.Remove("Model")
        SrcLyo.Items.AddRange(ActLay.ToArray)
        ' Selecting index 0 requires at least one layout other than Model.
        SrcLyo.SelectedIndex = 0
        If Diagnostics.Debugger.IsAttached Then FilNam.Text = "C:\Temp\!Entities.dwf"
    End Sub

    Private Sub SelAll_Click(sender As System.Object, e As System.EventArgs) Handles SelAll.Click
        ' Column 0 is the check column that Accept_Click reads to decide which sheets to place.
        For SelRow As Int32 = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, SelRow).Value = True
        Next SelRow
    End Sub

    Private Sub SelNon_Click(sender As System.Object, e As System.EventArgs) Handles SelNon.Click
        For SelRow As Int32 = 0 To PrcGrd.RowCount - 1
            ' Clearing every check makes Accept place nothing, though it still commits,
            ' regenerates and closes.
            PrcGrd(0, SelRow).Value = False
        Next SelRow
    End Sub

    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        ' The toolbar buttons pass the grid as shown to shared export helpers, so the exports
        ' match what the user sees.
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(sender As System.Object, e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As System.Object, e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

End Class
