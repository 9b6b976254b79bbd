' Edits the properties of the layers selected in the PrcGrd grid, writes each selected layer's
' model-space entities to its own DWG file, and handles layer-order files and XData. Each selected
' row's Tag holds a layer ObjectId, which is opened through the shared transaction TrnAct against
' DatBas. After a change, the row is refreshed either through RowUpdate or by setting the cell
' directly. Every grid handler calls SelectionError when no row is selected. Option Compare Text
' makes the = comparisons and Select Case matches below case-insensitive.
Option Compare Text

#Region " Imports "

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System.IO
Imports System.Text

#End Region

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

#Region " Constants "

    ''' <summary>
    ''' Registered application name written as the group 1001 XData entry by OrderPurge.
    ''' </summary>
    Private Const AppNam As String = "DSTP_LAYTBLMAN"

#End Region

#Region " Form Variables "

#End Region

#Region " Controls "

#End Region

#Region " Control Functions "

    Private Sub SetDes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetDes.Click

        ' Set layer description.
        If PrcGrd.SelectedRows.Count > 0 Then
            ' The <LayNam> placeholder is filled in per layer, so "Walls of <LayNam>" on layer
            ' A-WALL becomes "Walls of A-WALL". String.Replace is ordinal, so Option Compare Text
            ' does not apply and the placeholder must be typed exactly.
            Dim DesStr As String = GenInputMod.InputWindow("Enter description string for the layer(s).  You can use <LayNam> as a field for the layer name.", Me.Text, "")
            ' Nothing is written unless SupExtStrings.IsValid accepts the entered text.
            If SupExtStrings.IsValid(DesStr) Then
                Dim LayIdn As ObjectId
                Dim LayTbr As LayerTableRecord
                For Each LayRow As DataGridViewRow In PrcGrd.SelectedRows

                    ' Get layer data.
                    LayIdn = PrcGrd.Rows(LayRow.Index).Tag
                    ' Each record is opened ForWrite inside TrnAct, so the change belongs to that
                    ' shared transaction.
                    LayTbr = TrnAct.GetObject(LayIdn, OpenMode.ForWrite)
                    LayTbr.Description = DesStr.Replace("<LayNam>", LayTbr.Name)

                    ' Update row values.
                    PrcGrd.Item("LayDes", LayRow.Index).Value = LayTbr.Description

                Next
            End If
        Else
            SelectionError()
        End If

    End Sub

    ''' <summary>
    ''' Shared handler for the property buttons. The sender's name picks the property, and its Tru
    ''' or Fal suffix picks the value written to every selected layer.
    ''' </summary>
    Private Sub SetFld_Value(ByVal Sender As Object, ByVal e As System.EventArgs) Handles PltTru.Click, PltFal.Click, OffFal.Click, OffTru.Click, FrzTru.Click, FrzFal.Click, LokTru.Click, LokFal.Click, NvfTru.Click, NvfFal.Click, SetCol.Click

        ' Set field value.
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim LayIdn As ObjectId
            Dim LayTbr As LayerTableRecord
            For Each LayRow As DataGridViewRow In PrcGrd.SelectedRows
                LayIdn = PrcGrd.Rows(LayRow.Index).Tag
                LayTbr = TrnAct.GetObject(LayIdn, OpenMode.ForWrite)
                ' Sender is typed Object, so .Name is resolved late, at run time.
                Select Case Sender.Name
                    Case "FrzTru", "FrzFal" ' Set frozen.
                        ' The current layer is skipped, because AutoCAD cannot freeze the current
                        ' layer.
                        If LayTbr.ObjectId <> DatBas.Clayer Then LayTbr.IsFrozen = IIf(Sender.Name = "FrzTru", True, False)
                    Case "LokTru", "LokFal" ' Set locked.
                        LayTbr.IsLocked = IIf(Sender.Name = "LokTru", True, False)
                    Case "NvfTru", "NvfFal" ' Set new viewport.
                        LayTbr.ViewportVisibilityDefault = IIf(Sender.Name = "NvfTru", True, False)
                    Case "OffTru", "OffFal" ' Set off.
                        LayTbr.IsOff = IIf(Sender.Name = "OffTru", True, False)
                    Case "PltTru", "PltFal" ' Set plottable.
                        ' DEFPOINTS keeps its plot flag whatever button is pressed. ToUpper
                        ' together with text comparison makes the name test case-insensitive.
                        If LayTbr.Name.ToUpper <> "DEFPOINTS" Then LayTbr.IsPlottable = IIf(Sender.Name = "PltTru", True, False)
                End Select
                ' Refreshes the grid row from the changed record.
                RowUpdate(LayRow.Index, LayTbr, False)
            Next
        Else
            SelectionError()
        End If

    End Sub

    Private Sub SetLtp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetLtp.Click

        ' Set linetype.
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim LinDlg As New Autodesk.AutoCAD.Windows.LinetypeDialog()
            LinDlg.Linetype = LinDlg.Linetype
            If LinDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim LayIdn As ObjectId
                Dim LayTbr As LayerTableRecord
                For Each LayRow As DataGridViewRow In PrcGrd.SelectedRows
                    LayIdn = PrcGrd.Rows(LayRow.Index).Tag
                    LayTbr = TrnAct.GetObject(LayIdn, OpenMode.ForWrite)
                    ' The dialog returns the ObjectId of the chosen linetype, and that id is
                    ' assigned to each selected layer.
                    LayTbr.LinetypeObjectId = LinDlg.Linetype
                    RowUpdate(LayRow.Index, LayTbr, False)
                Next
            End If
        Else
            SelectionError()
        End If

    End Sub

    Private Sub SetLwt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetLwt.Click

        ' Set lineweight.
        If PrcGrd.SelectedRows.Count > 0 Then
            ' The grid stays disabled while the modal dialog and the update loop run. It is
            ' re-enabled afterwards whether or not OK was pressed.
            PrcGrd.Enabled = False
            Dim LwtDlg As New Autodesk.AutoCAD.Windows.LineWeightDialog()
            ' ByBlock and ByLayer are hidden, since a layer needs a concrete lineweight.
            LwtDlg.IncludeByBlockByLayer = False
            If LwtDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim LayIdn As ObjectId
                Dim LayTbr As LayerTableRecord
                For Each LayRow As DataGridViewRow In PrcGrd.SelectedRows
                    LayIdn = PrcGrd.Rows(LayRow.Index).Tag
                    LayTbr = TrnAct.GetObject(LayIdn, OpenMode.ForWrite)
                    LayTbr.LineWeight = LwtDlg.LineWeight
                    RowUpdate(LayRow.Index, LayTbr, False)
                Next
            End If
            PrcGrd.Enabled = True
        Else
            SelectionError()
        End If

    End Sub

    ''' <summary>
    ''' Does nothing unless PstEna is set. Unlike the other handlers, it shows no message in that
    ''' case.
    ''' </summary>
    Private Sub SetPst_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Set plot style.
        If PstEna Then
            If PrcGrd.SelectedRows.Count > 0 Then
                Dim PstDlg As New Autodesk.AutoCAD.Windows.PlotStyleDialog
                PstDlg.IncludeByBlockByLayer = False
                If PstDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim LayIdn As ObjectId
                    Dim LayTbr As LayerTableRecord
                    For Each LayRow As DataGridViewRow In PrcGrd.SelectedRows
                        LayIdn = PrcGrd.Rows(LayRow.Index).Tag
                        LayTbr = TrnAct.GetObject(LayIdn, OpenMode.ForWrite)
                        ' The plot style is assigned by name as a string, not by ObjectId.
                        LayTbr.PlotStyleName = PstDlg.PlotStyle
                        RowUpdate(LayRow.Index, LayTbr, False)
                    Next
                End If
            Else
                SelectionError()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Groups the model-space entities by their layer, then creates one new database per selected
    ''' layer. It clones that layer's entities into the new database, zooms to extents and saves it
    ''' in the chosen folder.
    ''' </summary>
    Private Sub WblLay_Click(ByVal Sender As Object, ByVal e As EventArgs)

        ' Write selected layers out to separate DWG files.
        If PrcGrd.SelectedRows.Count > 0 Then

            ' Display folder browse dialog.
            Dim FlnDlg As New FolderBrowserDialog
            FlnDlg.Description = "Select Folder"
            FlnDlg.ShowNewFolderButton = False
            ' The browser opens at the user's temp folder.
            FlnDlg.SelectedPath = Path.GetTempPath
            Dim DlgRes As DialogResult = FlnDlg.ShowDialog
            If DlgRes = Windows.Forms.DialogResult.OK Then

                ' Initialize process.
                Dim FilCnt As Integer = 0
                ' Called before the rows are collected, so the loop below reads the selection as
                ' this call leaves it.
                DeSelectZeroOrXref()
                Me.Cursor = Cursors.WaitCursor
                DoEvents()

                ' Add dictionary entry for each selected layer row.
                Dim LayDct As New Dictionary(Of ObjectId, ObjectIdCollection)
                Dim LayIdn As ObjectId
                For Each LayRow As DataGridViewRow In PrcGrd.SelectedRows
                    LayIdn = PrcGrd.Rows(LayRow.Index).Tag
                    ' Keys are layer ids with empty collections. The model-space scan below fills
                    ' them, and entities on unselected layers are ignored.
                    LayDct.Add(LayIdn, New ObjectIdCollection)
                Next

                ' Build dictionary elements.
                Using BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead)
                    Dim BlkIdn As ObjectId = BlkTbl(BlockTableRecord.ModelSpace)
                    Using BlkTbr As BlockTableRecord = BlkIdn.GetObject(OpenMode.ForRead)
                        ' Only model space is scanned. Entities that exist only in paper space are
                        ' not exported.
                        For Each EntIdn As ObjectId In BlkTbr
                            Using ObjEnt As Entity = TrnAct.GetObject(EntIdn, OpenMode.ForRead)
                                If LayDct.ContainsKey(ObjEnt.LayerId) Then LayDct(ObjEnt.LayerId).Add(ObjEnt.ObjectId)
                            End Using
                        Next
                    End Using
                End Using

                ' Export layer objects to file.
                For Each LayEnt As KeyValuePair(Of ObjectId, ObjectIdCollection) In LayDct
                    Dim LayTbr As LayerTableRecord = TrnAct.GetObject(LayEnt.Key, OpenMode.ForRead)
                    ' The file is named after the layer. For example, layer WALL in folder C:\Out
                    ' gives C:\Out\WALL.dwg, with any earlier file backed up as C:\Out\WALL.bak.
                    Dim DatFil As String = FlnDlg.SelectedPath & "\" & LayTbr.Name & ".dwg"
                    ' Creates a new drawing with default content that is not opened as a document.
                    Using NewDbs As New Database(True, False)
                        With NewDbs
                            .Regenmode = True
                            ' WblockCloneObjects also brings over the objects the entities
                            ' reference, such as their layer and linetype. Replace overwrites
                            ' same-named records already in the new database.
                            DatBas.WblockCloneObjects(LayEnt.Value, SymbolUtilityServices.GetBlockModelSpaceId(NewDbs), _
                                                New IdMapping, DuplicateRecordCloning.Replace, False)
                            DbZoomExtents(NewDbs)
                            If File.Exists(DatFil) Then
                                ' Any older .bak is deleted first, because File.Copy without
                                ' overwrite throws when the target exists. File.Delete does not
                                ' fail when the file is absent.
                                Dim BakFil As String = Path.ChangeExtension(DatFil, "bak")
                                File.Delete(BakFil)
                                File.Copy(DatFil, BakFil)
                            End If
                            ' SaveAs overwrites the existing file, which is why the backup above
                            ' is taken first.
                            .SaveAs(DatFil, DwgVersion.Current)
                        End With
                    End Using
                    ' Counts the saved files, one per selected layer.
                    FilCnt += 1
                Next

                ' Finish process.
                Me.Cursor = Cursors.Default
                ' Lets the form repaint with the default cursor before the modal message box
                ' appears.
                DoEvents()
                MsgBox("Total of (" & FilCnt.ToString & ") layers written to files.", MsgBoxStyle.Information, Me.Text)

            End If

        Else
            SelectionError()
        End If

    End Sub

#End Region

    Private Sub OrdImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Import layer order.
        Using OpnDlg As New OpenFileDialog
            OpnDlg.Filter = "Layer Order Files (*.lod)|*.lod"
            OpnDlg.Title = "Select Data File"
            If OpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            End If
        End Using

    End Sub

    Private Sub OrdExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Export layer order.
        Using SavDlg As New SaveFileDialog
            SavDlg.Filter = "Layer Order Files (*.lod)|*.lod"
            SavDlg.Title = "Specify Data File"
            If SavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' False truncates any existing file. Encoding.Default is the system ANSI code
                ' page.
                Using HndFil As New StreamWriter(SavDlg.FileName, False, Encoding.Default)

                    ' Write header line.
                    HndFil.WriteLine("ToolPac Layer Order")
                    ' The header is a fixed name line followed by a format version line.
                    HndFil.WriteLine("1.0")

                    ' Read layout blocks.
                    Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
                        Dim MdlIdn As ObjectId = BlkTbl(BlockTableRecord.ModelSpace)
                        Dim LayLat As Layout
                        For Each BlkIdn As ObjectId In BlkTbl
                            ' The final False excludes erased block records from being opened.
                            Using BlkTbr As BlockTableRecord = TrnAct.GetObject(BlkIdn, OpenMode.ForRead, False)
                                If BlkTbr.IsLayout Then
                                    If BlkTbr.ObjectId = MdlIdn Then
                                    Else
                                        LayLat = TrnAct.GetObject(BlkTbr.LayoutId, OpenMode.ForRead)
                                    End If
                                End If
                            End Using
                        Next
                    End Using

                    ' Close file.
                    HndFil.Close()

                End Using
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Assigns a buffer holding only the AppNam entry. In AutoCAD, this removes that application's
    ''' XData from the object. In model space every layer record is cleared; otherwise only the
    ''' current paper-space block record is cleared.
    ''' </summary>
    Private Sub OrderPurge()

        ' Purge layer order entries.
        Using BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim MdlIdn As ObjectId = BlkTbl(BlockTableRecord.ModelSpace)
            Using BlkTbr As BlockTableRecord = DatBas.CurrentSpaceId.GetObject(OpenMode.ForRead)
                If BlkTbr.ObjectId = MdlIdn Then
                    Using LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead, False)
                        Dim LayTbr As LayerTableRecord
                        For Each LayIdn As ObjectId In LayTbl
                            LayTbr = TrnAct.GetObject(LayIdn, OpenMode.ForWrite)
                            LayTbr.XData = New ResultBuffer({New TypedValue(1001, AppNam)})
                        Next
                    End Using
                Else
                    ' The record was opened ForRead, so it must be upgraded before its XData can
                    ' be set.
                    BlkTbr.UpgradeOpen()
                    BlkTbr.XData = New ResultBuffer({New TypedValue(1001, AppNam)})
                End If
            End Using
        End Using

    End Sub

End Class
