' Click handlers for a layer manager form act on the layers listed in the grid PrcGrd, where each
' row's Tag holds the ObjectId of a LayerTableRecord. Most handlers loop over the selected rows,
' open each layer through the shared transaction TrnAct in database DatBas, change it, and then
' call RowUpdate so the row shows the new state. Some handlers first call DeSelectZeroOrXref, so
' their loops see only the selection that call leaves. Option Compare Text makes the Select Case
' on control names and the "DEFPOINTS" test case-insensitive, but String.Replace, String.Contains
' and List lookups stay case-sensitive.
Option Compare Text
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports _ACAD = Autodesk.AutoCAD.ApplicationServices.Application
Imports _ACCORE = Autodesk.AutoCAD.ApplicationServices.Core
Imports _ACDB = Autodesk.AutoCAD.DatabaseServices
Imports _ACED = Autodesk.AutoCAD.EditorInput
Imports _ACGE = Autodesk.AutoCAD.Geometry
Imports _ACGI = Autodesk.AutoCAD.GraphicsInterface
Imports _ACGS = Autodesk.AutoCAD.GraphicsSystem
Imports _ACWN = Autodesk.AutoCAD.Windows

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

#Region "Layer Manager:  Global Declarations"

#End Region

#Region "Layer Manager:  Tool Strips"
    ''' <summary>
    ''' Builds or updates a named view for each selected layer, named after the layer and framing
    ''' every model space entity on it. The view is 5% larger than the combined extents. For
    ''' example, extents from (0,0) to (100,50) give a centre of (50,25), a height of 52.5 and a
    ''' width of 105.
    ''' </summary>
    Private Sub ExtVue_Click(sender As Object, e As EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim LaySCT As ObjectId
            Dim NewObj As Integer
            Dim LayTbl As LayerTableRecord
            Dim Extent As Extents3d
            Dim PntCen As Point2d
            Dim BlkTbl As BlockTable
            Dim BlkTblRcd As BlockTableRecord
            Dim BlkTblCln As BlockTableRecordEnumerator
            Dim EntObjId As ObjectId
            Dim EntTbl As Entity
            Dim VueTbl As ViewTable
            Dim VueRcd As ViewTableRecord
            Dim AvgPnt As Point3d = New Point3d(0, 0, 0)
            Dim MinPnt As Point3d = New Point3d(0, 0, 0)
            Dim MaxPnt As Point3d = New Point3d(0, 0, 0)
            Dim HasExt As Boolean
            ' The selection is trimmed before the loop, so NewObj counts only the layers that
            ' remain selected.
            DeSelectZeroOrXref()
            NewObj = 0
            For Each LayRow As DataGridViewRow In PrcGrd.SelectedRows
                LaySCT = CType(PrcGrd.Rows.Item(LayRow.Index).Tag, ObjectId)
                LayTbl = CType(TrnAct.GetObject(LaySCT, OpenMode.ForWrite), _ACDB.LayerTableRecord)
                ' Resets the extents to a zero box at the origin for each layer. A layer with no
                ' measurable entities therefore gets a zero-size view centred at (0,0).
                Extent = New Extents3d(AvgPnt, MinPnt)
                HasExt = False
                BlkTbl = CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead), BlockTable)
                Using BlkTbl
                    BlkTblRcd = CType(TrnAct.GetObject(BlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                    Using (BlkTblRcd)
                        BlkTblCln = BlkTblRcd.GetEnumerator
                        ' Only model space is scanned, so entities that sit inside block
                        ' definitions or paper space do not widen the view.
                        Do While BlkTblCln.MoveNext
                            EntObjId = BlkTblCln.Current
                            EntTbl = CType(TrnAct.GetObject(EntObjId, OpenMode.ForRead), Entity)
                            Using (EntTbl)
                                If EntTbl.LayerId = LaySCT Then
                                    ' GeometricExtents can throw for entities that have no
                                    ' measurable geometry. Such entities are skipped so that one
                                    ' of them does not abort the whole layer.
                                    Try
                                        ' The first measured entity replaces the placeholder box.
                                        ' Later entities widen it, which keeps the origin out of
                                        ' the result.
                                        If HasExt Then
                                            Extent.AddExtents(EntTbl.GeometricExtents)
                                        Else
                                            Extent = EntTbl.GeometricExtents
                                            HasExt = True
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            End Using
                        Loop
                    End Using
                End Using
                VueTbl = CType(DatBas.ViewTableId.GetObject(OpenMode.ForWrite, False), ViewTable)
                Using (VueTbl)
                    VueRcd = Nothing
                    ' An existing view with the layer's name is overwritten in place. Otherwise a
                    ' new record is added and registered with the transaction so it is committed
                    ' with it.
                    If VueTbl.Has(LayTbl.Name) Then
                        VueRcd = CType(VueTbl.Item(LayTbl.Name).GetObject(OpenMode.ForWrite), ViewTableRecord)
                    Else
                        VueRcd = New ViewTableRecord
                        VueRcd.Name = LayTbl.Name
                        VueTbl.Add(VueRcd)
                        TrnAct.AddNewlyCreatedDBObject(VueRcd, True)
                    End If
                    PntCen = New Point2d(((Extent.MaxPoint.X + Extent.MinPoint.X) / 2), ((Extent.MaxPoint.Y + Extent.MinPoint.Y) / 2))
                    VueRcd.Height = (Extent.MaxPoint.Y - Extent.MinPoint.Y) * 1.05
                    VueRcd.Width = (Extent.MaxPoint.X - Extent.MinPoint.X) * 1.05
                    VueRcd.CenterPoint = PntCen
                    ' Counts each processed layer, including layers whose view ended up zero-size.
                    NewObj += 1
                End Using
            Next
            MsgBox("Total of (" & NewObj.ToString & ") views created or updated.", MsgBoxStyle.Information, Text)
            Exit Sub
        End If
        SelectionError()
    End Sub
    ''' <summary>
    ''' Freezes each selected layer that is currently off, leaving layers that are on untouched.
    ''' </summary>
    Private Sub FrzOff_Click(sender As Object, e As EventArgs) Handles FrzOff.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim LaySCT As ObjectId
            Dim LayTbl As LayerTableRecord
            For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                LaySCT = CType(PrcGrd.Rows.Item(SelRow.Index).Tag, ObjectId)
                LayTbl = CType(TrnAct.GetObject(LaySCT, OpenMode.ForWrite), _ACDB.LayerTableRecord)
                ' The current layer is excluded because AutoCAD does not allow the current layer
                ' to be frozen.
                If LayTbl.IsOff = True AndAlso LayTbl.ObjectId <> DatBas.Clayer Then
                    LayTbl.IsFrozen = True
                End If
                ' Every selected row is refreshed, whether or not its layer changed.
                Call RowUpdate(SelRow.Index, LayTbl, False)
            Next
        Else
            SelectionError()
        End If
    End Sub
    ''' <summary>
    ''' One handler serves five toggle buttons and picks the property to invert by the sender's
    ''' control name. The sender is late-bound, so each wired control must expose a Name property.
    ''' </summary>
    Private Sub InvFld_Value(ByVal Sender As Object, ByVal e As System.EventArgs) Handles InvOff.Click, InvFrz.Click, InvLok.Click, InvPlt.Click, InvNvf.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim LaySCT As ObjectId
            For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                LaySCT = CType(PrcGrd.Rows.Item(SelRow.Index).Tag, ObjectId)
                Dim LayTbl As LayerTableRecord = CType(TrnAct.GetObject(LaySCT, OpenMode.ForWrite), _ACDB.LayerTableRecord)
                Select Case Sender.Name
                    Case "InvFrz"
                        ' The current layer cannot be frozen, so its freeze state is never
                        ' toggled.
                        If LayTbl.ObjectId <> DatBas.Clayer Then
                            LayTbl.IsFrozen = Not (LayTbl.IsFrozen)
                        End If
                    Case "InvLok"
                        LayTbl.IsLocked = Not (LayTbl.IsLocked)
                    Case "InvNvf"
                        LayTbl.ViewportVisibilityDefault = Not (LayTbl.ViewportVisibilityDefault)
                    Case "InvOff"
                        LayTbl.IsOff = Not (LayTbl.IsOff)
                    Case "InvPlt"
                        ' The plot flag of DEFPOINTS is never changed. Under Option Compare Text
                        ' this test matches the name in any letter case.
                        If LayTbl.Name.ToUpper <> "DEFPOINTS" Then LayTbl.IsPlottable = Not (LayTbl.IsPlottable)
                End Select
                Call RowUpdate(SelRow.Index, LayTbl, False)
            Next
        Else
            SelectionError()
        End If
    End Sub
    ''' <summary>
    ''' Moves every entity on the selected layers onto one target layer that the user chooses. The
    ''' source layers stay in the drawing, which is why the closing message suggests deleting them.
    ''' </summary>
    Private Sub MrgLay_Click(sender As Object, e As EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim OldLay As List(Of String)
            OldLay = CurrentLayers()
            Dim DelStn As New ObjectIdCollection
            Dim LaySCT As ObjectId
            Dim LayTbl As LayerTableRecord
            For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                LaySCT = CType(PrcGrd.Rows.Item(SelRow.Index).Tag, ObjectId)
                LayTbl = CType(TrnAct.GetObject(LaySCT, OpenMode.ForWrite), _ACDB.LayerTableRecord)
                DelStn.Add(LaySCT)
                ' Takes the selected layers out of the choice list so a source layer cannot be
                ' picked as the target. The upper-cased name must match the form CurrentLayers
                ' returns, or the entry stays in the list.
                OldLay.Remove(LayTbl.Name.ToUpper)
            Next
            Dim NewNam As String = SelectItem("Select Layer", OldLay.ToDictionary(""), False)
            If NewNam.IsValid Then
                Dim LyrTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                Dim NewSCT As ObjectId = LyrTbl.Item(NewNam)
                Dim LayNam As LayerTableRecord = CType(NewSCT.GetObject(OpenMode.ForRead, False), LayerTableRecord)
                Dim BlkTbl As BlockTable = CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
                ' Removes the target from the source set in case it slipped through the name
                ' filter, so entities already on it are not reprocessed. The removal also keeps
                ' the reported count to source layers only.
                DelStn.Remove(LayNam.ObjectId)
                ' Walks every block table record, so entities in model space, paper space layouts
                ' and block definitions are all reassigned.
                For Each BlkTblRcdId As ObjectId In BlkTbl
                    Dim BlkTblRcd As BlockTableRecord
                    ' The fourth argument forces entities on locked layers to open, so those
                    ' entities are reassigned too.
                    BlkTblRcd = CType(TrnAct.GetObject(BlkTblRcdId, OpenMode.ForRead, False, True), BlockTableRecord)
                    For Each EntObjId As ObjectId In BlkTblRcd
                        Dim EntTbl As Entity = CType(TrnAct.GetObject(EntObjId, OpenMode.ForRead, False, True), Entity)
                        Using (EntTbl)
                            If DelStn.Contains(EntTbl.LayerId) Then
                                ' Each entity is opened for read and upgraded only when it is on a
                                ' source layer. This avoids write-opening the whole drawing.
                                EntTbl.UpgradeOpen()
                                EntTbl.LayerId = LayNam.ObjectId
                            End If
                        End Using
                    Next
                Next
                ' Recomputes each layer's in-use flag so that the RowUpdate calls, which pass
                ' True, show that the merged layers are now empty.
                LyrTbl.GenerateUsageData()
                For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                    LaySCT = CType(PrcGrd.Rows.Item(SelRow.Index).Tag, ObjectId)
                    LayTbl = CType(TrnAct.GetObject(LaySCT, OpenMode.ForRead), LayerTableRecord)
                    Call RowUpdate(SelRow.Index, LayTbl, True)
                Next
                MsgBox("Total of (" & DelStn.Count.ToString & ") layers merged, consider" & vbCrLf &
                       "using the delete function to remove" & vbCrLf & "the layers from the drawing.",
                       MsgBoxStyle.Information, Text)
            End If
        Else
            SelectionError()
        End If
    End Sub
    ''' <summary>
    ''' Renames each selected layer by replacing every case-sensitive occurrence of one text with
    ''' another. For example, "A-WALL" with find "WALL" and replace "DOOR" becomes "A-DOOR".
    ''' </summary>
    Private Sub NamRep_Click(sender As Object, e As EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            DeSelectZeroOrXref()
            Dim FndVal As String = InputWindow("Find Value:", Text, "")
            If FndVal.IsValid Then
                Dim RepVal As String = InputWindow("Replacement Value:", Text, "")
                If RepVal.IsValid Then
                    Dim OldLay As ObjectId
                    Dim LayTbl As LayerTableRecord
                    Dim NewNam As String
                    For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                        OldLay = CType(PrcGrd.Rows.Item(SelRow.Index).Tag, ObjectId)
                        LayTbl = CType(TrnAct.GetObject(OldLay, OpenMode.ForWrite), _ACDB.LayerTableRecord)
                        NewNam = LayTbl.Name.Replace(FndVal, RepVal)
                        ' CurrentLayers is called again for each row, so names given to earlier
                        ' rows in this loop count as taken. A name the replacement leaves
                        ' unchanged already exists, so it is echoed as "Already Exists".
                        If CurrentLayers.Contains(NewNam.ToUpper) = False Then
                            Try
                                ' Throws on characters that are not allowed in symbol names, so
                                ' the catch reports the name and the layer keeps its old name.
                                SymbolUtilityServices.ValidateSymbolName(NewNam, False)
                                LayTbl.Name = NewNam
                                PrcGrd.Item("LayNam", SelRow.Index).Value = LayTbl.Name
                            Catch ex As Exception
                                EchoString(ActEdt, "Invalid Name: " + NewNam, True)
                            End Try
                        Else
                            EchoString(ActEdt, "Already Exists: " + NewNam, True)
                        End If
                    Next
                End If
            End If
        Else
            SelectionError()
        End If
    End Sub
    ''' <summary>
    ''' Renames selected layers through a template in which the token &lt;LayNam&gt; stands for the
    ''' current name. For example, "X-&lt;LayNam&gt;-OLD" applied to "WALL" gives "X-WALL-OLD".
    ''' </summary>
    Private Sub PreSuf_Click(sender As Object, e As EventArgs)
        If PrcGrd.SelectedRows.Count > 0 Then
            DeSelectZeroOrXref()
            Dim NewVal As String = InputWindow("Modify the string template for the new layer " +
                                          "names.  You must use <LayNam> as a field for the layer " +
                                          "name.", Text, "Prefix <LayNam> Suffix")
            If NewVal.IsValid Then
                ' The token check is case-sensitive. A template without the exact token does
                ' nothing and shows no message.
                If NewVal.Contains("<LayNam>") Then
                    Dim OldLay As ObjectId
                    Dim LayTbl As LayerTableRecord
                    Dim NewNam As String
                    For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                        OldLay = CType(PrcGrd.Rows.Item(SelRow.Index).Tag, ObjectId)
                        LayTbl = CType(TrnAct.GetObject(OldLay, OpenMode.ForWrite), _ACDB.LayerTableRecord)
                        NewNam = NewVal.Replace("<LayNam>", LayTbl.Name)
                        ' Names taken by earlier rows in this pass are included in the check,
                        ' because the layer list is read again for each row.
                        If CurrentLayers.Contains(NewNam.ToUpper) = False Then
                            Try
                                SymbolUtilityServices.ValidateSymbolName(NewNam, False)
                                LayTbl.Name = NewNam
                                PrcGrd.Item("LayNam", SelRow.Index).Value = LayTbl.Name
                            Catch ex As Exception
                                EchoString(ActEdt, "Invalid Name: " + NewNam, True)
                            End Try
                        Else
                            EchoString(ActEdt, "Already Exists: " + NewNam, True)
                        End If
                    Next
                End If
            End If
        Else
            SelectionError()
        End If
    End Sub
    ''' <summary>
    ''' Assigns each selected layer an xdata buffer holding only the "RAK" application name. This
    ''' removes whatever xdata that application had stored on the layer.
    ''' </summary>
    Private Sub PurLmn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PurLmn.Click
        Dim RegApp As Autodesk.AutoCAD.DatabaseServices.RegAppTable =
            CType(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForRead), RegAppTable)
        ' The application must be registered in the RegApp table before xdata can name it, so the
        ' whole action is skipped when it is absent.
        If RegApp.Has("RAK") Then
            Dim ResBuf As New ResultBuffer
            ResBuf.Add(New TypedValue(1001, "RAK"))
            ' The selection is checked only after the application lookup, so a missing application
            ' is reported even when no rows are selected.
            If PrcGrd.SelectedRows.Count > 0 Then
                Dim LaySCT As ObjectId
                Dim LayTbl As LayerTableRecord
                For Each LayRow As DataGridViewRow In PrcGrd.SelectedRows
                    LaySCT = CType(PrcGrd.Rows.Item(LayRow.Index).Tag, ObjectId)
                    LayTbl = CType(TrnAct.GetObject(LaySCT, OpenMode.ForWrite), _ACDB.LayerTableRecord)
                    LayTbl.XData = ResBuf
                Next
            Else
                SelectionError()
            End If
        Else
            MsgBox("Lman State AppId Not Found", MsgBoxStyle.Information, Text)
        End If
    End Sub
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        PrcGrd.SelectAll()
    End Sub
    ''' <summary>
    ''' Lets the user pick objects in the drawing, then selects the grid rows of the layers those
    ''' objects lie on.
    ''' </summary>
    Private Sub SelDwg_Click(sender As Object, e As EventArgs) Handles SelDwg.Click
        Dim ActEdt As _ACED.Editor = _ACCORE.Application.DocumentManager.MdiActiveDocument.Editor
        ActEdt.WriteMessage(vbLf & "DS> Pick an object on each layer to select ..." + vbCr)
        Dim PmtRes As PromptSelectionResult = ActEdt.GetSelection()
        If PmtRes.Status = PromptStatus.OK Then
            ' Collects each layer once, however many picked objects share it.
            Dim LayLst As New ObjectIdCollection
            For Each ObjId As ObjectId In PmtRes.Value.GetObjectIds
                Dim EntTbl As Entity = CType(TrnAct.GetObject(ObjId, OpenMode.ForRead, False), Entity)
                Using (EntTbl)
                    If LayLst.Contains(EntTbl.LayerId) = False Then LayLst.Add(EntTbl.LayerId)
                End Using
            Next
            Dim SelRow As DataGridViewRow
            For Each SelRow In PrcGrd.Rows
                ' Rows hidden by filtering keep their current selection state. Each visible row is
                ' selected or deselected to match the picked layers.
                If SelRow.Visible Then
                    Dim LaySCT As ObjectId = PrcGrd.Rows.Item(SelRow.Index).Tag
                    SelRow.Selected = LayLst.Contains(LaySCT)
                End If
            Next
        End If
    End Sub
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        PrcGrd.ClearSelection()
    End Sub
    ''' <summary>
    ''' Selects visible rows by display state, and clears the selection on every other visible row.
    ''' SelVis picks layers that are both thawed and on, while SelInv picks layers that are frozen
    ''' or off.
    ''' </summary>
    Private Sub SelVis_Event(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles SelVis.Click, SelInv.Click
        For Each LayRow As DataGridViewRow In PrcGrd.Rows
            If LayRow.Visible Then
                Dim IsSel As Boolean = False
                Dim LaySCT As ObjectId = CType(PrcGrd.Rows.Item(LayRow.Index).Tag, ObjectId)
                Dim LayTbl As LayerTableRecord = CType(TrnAct.GetObject(LaySCT, OpenMode.ForWrite), LayerTableRecord)
                Select Case Sender.Name
                    Case "SelVis"
                        If LayTbl.IsFrozen = False Then
                            If LayTbl.IsOff = False Then IsSel = True
                        End If
                    Case "SelInv"
                        If LayTbl.IsFrozen = True Then IsSel = True
                        If LayTbl.IsOff = True Then IsSel = True
                End Select
                LayRow.Selected = IsSel
                ' Refreshes every visible row, so the grid also picks up state changes made
                ' outside this form.
                Call RowUpdate(LayRow.Index, LayTbl, False)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies one colour, picked in the AutoCAD colour dialog, to all selected layers. The dialog
    ''' offers the index-colour and true-colour tabs.
    ''' </summary>
    Private Sub SetCol_Click(sender As Object, e As EventArgs) Handles SetCol.Click
        If PrcGrd.SelectedRows.Count > 0 Then
            Dim ColDlg As New _ACWN.ColorDialog
            ColDlg.SetDialogTabs(_ACWN.ColorDialog.ColorTabs.ACITab Or _ACWN.ColorDialog.ColorTabs.TrueColorTab)
            ' Cancelling the dialog leaves all layers unchanged.
            If ColDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim LaySCT As ObjectId
                For Each SelRow As DataGridViewRow In PrcGrd.SelectedRows
                    LaySCT = CType(PrcGrd.Rows.Item(SelRow.Index).Tag, ObjectId)
                    Dim LayTbl As LayerTableRecord = CType(TrnAct.GetObject(LaySCT, OpenMode.ForWrite), LayerTableRecord)
                    LayTbl.Color = ColDlg.Color
                    Call RowUpdate(SelRow.Index, LayTbl, False)
                Next
            End If
        Else
            SelectionError()
        End If
    End Sub

#End Region

End Class
