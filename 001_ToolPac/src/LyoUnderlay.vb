' A form for placing the sheets of a DWF file as underlays on drawing layouts. Choosing a file
' fills the grid with one row per sheet, in the file's item order, showing a check box, thumbnail,
' name and extents. On Accept, every checked row gets a DWF underlay definition and a reference
' placed on the layout named in that row. If that layout does not exist, it is first copied from
' the source layout picked in the combo box. The Accept handler finds each sheet by its row
' number, so it depends on the rows still matching the file's item order.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Imports Teigha.GraphicsSystem

Imports System.IO

Partial Public Class LyoUnderlay
    ''' <summary>
    ''' Runs only when the file name passes the validity check. All definitions, layouts and
    ''' references are created in one transaction, which is committed after the last row.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If SupExtStrings.IsValid(FilNam.Text) Then
            ' The insertion, rotation and scale are converted to Double below, so text that isn't
            ' numeric is refused here and the form stays open.
            If Not (IsNumeric(InsHor.Text) AndAlso IsNumeric(InsVer.Text) AndAlso IsNumeric(InsRot.Text) AndAlso IsNumeric(InsScl.Text)) Then
                MsgBox("Insertion, rotation and scale must be numeric.", MsgBoxStyle.Exclamation, "ToolPac")
                Exit Sub
            End If
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim strLyo As List(Of String)
            Dim layNam As String
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Using bt As BlockTable = CType(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                    ' The layout names are read once. Each newly copied layout is added to this
                    ' list, so a later row naming the same layout reuses it instead of copying it
                    ' again.
                    strLyo = SupExtEditor.LayoutList(SupExtEditor.ActEdt)
                    ' Open the underlay file
                    Dim uf As UnderlayFile = UnderlayHost.DwfHost.GetFile(FilNam.Text, String.Empty)
                    ' Get the UnderlayItem to subsequently copy
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", PrcGrd.RowCount)
                    For sh As Integer = 0 To PrcGrd.RowCount - 1
                        If PrcGrd.Item(0, sh).Value = True Then
                            ' Row sh matches item sh because the file-selection handler added the
                            ' rows in the order of uf.Items.
                            Dim ui As UnderlayItem = uf.Items(sh)
                            ' Get the UnderlayDefinitions container dictionary
                            Dim nOd As DBDictionary = CType(tr.GetObject(db.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
                            Dim sDk As String = UnderlayDefinition.GetDictionaryKey(GetType(DwfDefinition))
                            ' The definitions dictionary is created under the named objects
                            ' dictionary on first use. Later rows and later runs find it already
                            ' there.
                            If Not nOd.Contains(sDk) Then
                                Using dbs As New DBDictionary
                                    nOd.SetAt(sDk, dbs)
                                    tr.AddNewlyCreatedDBObject(dbs, True)
                                End Using
                            End If
                            Dim uDs As DBDictionary = CType(tr.GetObject(nOd.GetAt(sDk), OpenMode.ForWrite), DBDictionary)
                            ' Create our new definition object
                            ' and add it to the dictionary
                            Dim defId As ObjectId
                            Using def As New DwfDefinition
                                def.SetUnderlayItem(FilNam.Text, FilNam.Text, ui)
                                ' The definition is keyed by the sheet name in the underlay
                                ' definitions dictionary, with a number appended when that
                                ' name is already taken.
                                Dim defKey As String = ui.Name
                                Dim defNum As Integer = 1
                                ' For example, if "A" and "A-1" are taken, the loop tries "A-1",
                                ' then "A-2", which is free, so the key becomes "A-2" and defNum
                                ' ends at 3.
                                While uDs.Contains(defKey)
                                    defKey = ui.Name & "-" & defNum.ToString()
                                    defNum += 1
                                End While
                                defId = uDs.SetAt(defKey, def)
                                tr.AddNewlyCreatedDBObject(def, True)
                            End Using
                            ' Get the layout's BTR to receive the new geometry
                            Dim btr As BlockTableRecord = Nothing
                            ' Column 2 holds the name cell, which starts as the sheet name, so
                            ' each sheet goes to a layout named after it.
                            layNam = CType(PrcGrd.Item(2, sh).Value, String)
                            Using lyom As LayoutManager = LayoutManager.Current
                                If Not strLyo.Contains(layNam) Then
                                    ' The new layout is a copy of the layout chosen in the source
                                    ' combo box.
                                    lyom.CopyLayout(SrcLyo.Text, layNam)
                                    strLyo.Add(layNam)
                                End If
                                ' The layout's own block table record receives the reference, so
                                ' the underlay appears in that paper space and not in model space.
                                Dim layId As ObjectId = lyom.GetLayoutId(layNam)
                                Dim layLyo As Layout = CType(tr.GetObject(layId, OpenMode.ForRead), Layout)
                                btr = CType(tr.GetObject(layLyo.BlockTableRecordId, OpenMode.ForWrite), BlockTableRecord)
                            End Using
                            ' Create a new underlay reference
                            Using def_Sheet As New DwfReference
                                ' Each reference goes on the editor's active layer, at the same
                                ' point, rotation and scale for every sheet.
                                def_Sheet.Layer = SupExtEditor.ActiveLayer
                                def_Sheet.DefinitionId = defId
                                ' The text boxes are converted to Double implicitly; they
                                ' were checked as numeric before the transaction started.
                                def_Sheet.Position = New Point3d(InsHor.Text, InsVer.Text, 0)
                                def_Sheet.Rotation = InsRot.Text
                                ' A single scale text box is used for all three axes, which keeps
                                ' the underlay's scaling uniform.
                                def_Sheet.ScaleFactors = New Scale3d(InsScl.Text, InsScl.Text, InsScl.Text)
                                btr.AppendEntity(def_Sheet)
                                tr.AddNewlyCreatedDBObject(def_Sheet, True)
                            End Using
                        End If
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                End Using
                ' Nothing is kept unless this line is reached, because a transaction disposed
                ' without a commit is aborted.
                tr.Commit()
            End Using
            ' The regeneration makes the new underlays show before the form closes.
            SupExtEditor.ActEdt.Regen()
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes the form without touching the drawing.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
        Dim fn As New OpenFileDialog()
        fn.Filter = "Drawing Web Files (*.dwf)|*.dwf"
        fn.Title = "Select Source File"
        If fn.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The old rows are cleared before the new file is read, and layout is suspended while
            ' rows are added.
            PrcGrd.Rows.Clear()
            PrcGrd.SuspendLayout()
            FilNam.Text = fn.FileName
            Dim uh As UnderlayHost = UnderlayHost.DwfHost
            Dim uf As UnderlayFile = uh.GetFile(FilNam.Text, String.Empty)
            For Each ui As UnderlayItem In uf.Items
                ' The column order is 0 check box (on by default), 1 thumbnail, 2 name, then 3 to
                ' 6 for the min X, min Y, max X and max Y of the extents.
                PrcGrd.Rows.Add(New Object() {True, ui.Thumbnail, ui.Name, _
                                              ui.Extents.MinPoint.X, ui.Extents.MinPoint.Y, _
                                              ui.Extents.MaxPoint.X, ui.Extents.MaxPoint.Y})
            Next
            PrcGrd.AutoResizeColumns()
            PrcGrd.ResumeLayout()
        End If
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ' Opens the help topic keyed for this command.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "LayoutUnd")
    End Sub

    ''' <summary>
    ''' Fills the source-layout combo box with every layout except Model and selects the first one.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lyo As New List(Of String)
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            lyo.AddRange(SupExtEditor.LayoutList(SupExtEditor.ActEdt).ToArray)
            tr.Commit()
        End Using
        lyo.Remove("Model")
        SrcLyo.Items.AddRange(lyo.ToArray)
        SrcLyo.SelectedIndex = 0
        ' When a debugger is attached, a fixed file name is preset.
        If Debugger.IsAttached Then
            FilNam.Text = "C:\Temp\!Entities.dwf"
        End If
    End Sub

    ''' <summary>
    ''' Checks the box in column 0 of every row.
    ''' </summary>
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        For rw As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item(0, rw).Value = True
        Next
    End Sub

    ''' <summary>
    ''' Clears the box in column 0 of every row.
    ''' </summary>
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For rw As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item(0, rw).Value = False
        Next
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        ' The toolbar buttons pass the whole grid, including unchecked rows, to the SupExtDataGrid
        ' helpers.
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
End Class
