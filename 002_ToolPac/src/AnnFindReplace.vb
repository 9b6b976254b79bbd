' Runs regular-expression find and replace over the text of selected drawing objects: attribute
' values, dimension override text, multiline text, single-line text and multileader text. Picking
' objects also gathers the attribute tags offered for filtering. Accept then applies either the
' single pattern pair or every grid pair, in order, inside one transaction. Objects whose text
' changed have their extents collected; the DEFPOINTS layer is then prepared, and outline
' rectangles can be drawn around those extents. Checkbox states persist through the registry, and
' grid pairs are saved to and reloaded from a data file under the application folder.
#Region "Imports Directives"

Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports System.Text.RegularExpressions
Imports Teigha.Geometry

Imports IcadApp = IntelliCAD.ApplicationServices.Core.Application

#End Region
Public Class AnnFindReplace

#Region " FndRep Structure Block "
    ''' <summary>
    ''' One find/replace pair: a regex pattern and its replacement string, which may use regex
    ''' substitutions such as $1.
    ''' </summary>
    Private Structure FndRep
        Dim PatStr As String
        Dim RepStr As String
    End Structure
#End Region
#Region " Line Fields Block "

    ''' <summary>
    ''' Ids from the last successful selection. Accept only warns while this is empty, and a
    ''' cancelled selection leaves the previous list in place.
    ''' </summary>
    Private OidCol As New List(Of ObjectId)
    ''' <summary>
    ''' Key shared by this form's registry values and its help topic.
    ''' </summary>
    Private ObjKey As String = "AnnFndRep"

    ''' <summary>
    ''' Builds the pair list, validates every pattern, edits all selected objects in one
    ''' transaction, optionally outlines the changed ones, then saves the grid and closes.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        If OidCol.Count > 0 Then
#Region " Setup Fields Block "
            Dim SngFim As New FndRep
            Dim MulFim As New List(Of FndRep)
            Dim GemCol As New List(Of Extents3d)
            ' Nothing here equals RegexOptions.None, so matching is case-sensitive unless the box
            ' is checked.
            Dim RegStyle As RegexOptions = Nothing
            If IgnCas.Checked = True Then RegStyle = RegexOptions.IgnoreCase
#End Region
#Region " Single Filter Setup Block "
            ' Tab 0 uses only the single-pair fields; any other tab takes the grid rows instead.
            If TabCon.SelectedIndex = 0 Then
                SngFim.PatStr = SngPat.Text
                SngFim.RepStr = SngRep.Text
                MulFim.Add(SngFim)
            Else
#Region " Multiple Filter Setup Block "
                ' The last grid row is left out, so with RowCount 3 only rows 0 and 1 become
                ' pairs. Because FndRep is a structure, each Add stores its own copy of SngFim.
                For Idx As Integer = 0 To MulGrd.RowCount - 2
                    SngFim.PatStr = CStr(MulGrd.Item(0, Idx).Value)
                    SngFim.RepStr = CStr(MulGrd.Item(1, Idx).Value)
                    MulFim.Add(SngFim)
                Next
#End Region
            End If
#End Region
            ' Each pattern is compiled once before the transaction starts, so a bad pattern stops
            ' with a message before any object is touched, and the form stays open.
            For Each SngFim In MulFim
                Try
                    Dim TstReg As New Regex(SngFim.PatStr, RegStyle)
                Catch ex As Exception
                    MsgBox("Invalid Find Pattern !", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), Text)
                    Exit Sub
                End Try
            Next
            Dim Database As Database = IcadApp.DocumentManager.MdiActiveDocument.Database
            Using EntTrs As Transaction = Database.TransactionManager.StartTransaction
#Region " Process Selection Loop Block "
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", OidCol.Count)
                For Each ObjOid As ObjectId In OidCol
                    ' The False argument means erased objects are not opened.
                    Using TrsEnt As Entity = CType(EntTrs.GetObject(ObjOid, OpenMode.ForWrite, False), Entity)
#Region " BlockReference Object Block "
                        If TypeOf (TrsEnt) Is BlockReference Then
                            Dim ObjAtt As AttributeCollection = CType(TrsEnt, BlockReference).AttributeCollection
                            For Each ObjRef As ObjectId In ObjAtt
                                Dim AttRef As AttributeReference = CType(ObjRef.GetObject(OpenMode.ForWrite), AttributeReference)
                                ' Only attributes whose tag is selected in the tag list are
                                ' edited; that list is filled by the object selection.
                                If TagLst.SelectedItems.Contains(AttRef.Tag) = True Then
                                    Dim RefStr As String = AttRef.TextString
                                    ' Pairs run in order, each on the previous result, so pairs A
                                    ' to B and then B to C turn "A" into "C".
                                    For Each SngFim In MulFim
                                        AttRef.TextString = Regex.Replace(AttRef.TextString, SngFim.PatStr, SngFim.RepStr, RegStyle)
                                    Next
                                    ' Extents are recorded only when the final text differs from
                                    ' the original, so a match that changes nothing adds no
                                    ' outline.
                                    If AttRef.TextString <> RefStr Then GemCol.Add(AttRef.GeometricExtents)
                                End If
                            Next
#End Region
                        ElseIf TypeOf (TrsEnt) Is Dimension Then
                            Dim SngDim As Dimension = CType(TrsEnt, Dimension)
                            Dim RefStr As String = SngDim.DimensionText
                            ' Text containing "<>" is skipped, so overrides that keep the measured
                            ' value placeholder are never rewritten.
                            If SupExtStrings.IsValid(RefStr) = True AndAlso RefStr.Contains("<>") = False Then
                                For Each SngFim In MulFim
                                    SngDim.DimensionText = Regex.Replace(SngDim.DimensionText, SngFim.PatStr, SngFim.RepStr, RegStyle)
                                Next
                                If SngDim.DimensionText <> RefStr Then GemCol.Add(SngDim.GeometricExtents)
                            End If
                        ElseIf TypeOf (TrsEnt) Is MText Then
                            Dim SngTxt As MText = CType(TrsEnt, MText)
                            Dim RefStr As String = SngTxt.Contents
                            For Each SngFim In MulFim
                                SngTxt.Contents = Regex.Replace(SngTxt.Contents, SngFim.PatStr, SngFim.RepStr, RegStyle)
                            Next
                            If SngTxt.Contents <> RefStr Then GemCol.Add(SngTxt.GeometricExtents)
                        ElseIf TypeOf (TrsEnt) Is DBText Then
                            Dim SngTxt As DBText = CType(TrsEnt, DBText)
                            Dim RefStr As String = SngTxt.TextString
                            For Each SngFim In MulFim
                                SngTxt.TextString = Regex.Replace(SngTxt.TextString, SngFim.PatStr, SngFim.RepStr, RegStyle)
                            Next
                            If SngTxt.TextString <> RefStr Then GemCol.Add(SngTxt.GeometricExtents)
                        ElseIf TypeOf (TrsEnt) Is MLeader Then
                            Dim MulLdr As MLeader = CType(TrsEnt, MLeader)
                            Dim SngTxt As MText = MulLdr.MText
                            ' Leaders without text content are skipped.
                            If SngTxt IsNot Nothing Then
                            Dim RefStr As String = SngTxt.Contents
                            For Each SngFim In MulFim
                                SngTxt.Contents = Regex.Replace(SngTxt.Contents, SngFim.PatStr, SngFim.RepStr, RegStyle)
                            Next
                            If SngTxt.Contents <> RefStr Then GemCol.Add(SngTxt.GeometricExtents)
                            ' The edited text is assigned back to the leader once all pairs have
                            ' run.
                            MulLdr.MText = SngTxt
                            End If
                        End If
                    End Using
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
#End Region
                ' The layer and outline work happens only when at least one object changed.
                If GemCol.Count > 0 Then
#Region " Change Layer Block "
                    Dim LayStr As String = "DEFPOINTS"
                    Dim LytTbl As LayerTable = CType(Database.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                    ' A missing DEFPOINTS layer is created with colour index 1. An existing one is
                    ' given that colour and is thawed, unlocked and turned on, so any outlines are
                    ' visible and editable.
                    If LytTbl.Has(LayStr) = False Then
                        LytTbl.UpgradeOpen()
                        Using LytRcd As New LayerTableRecord
                            LytRcd.Name = LayStr
                            LytRcd.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, 1)
                            LytTbl.Add(LytRcd)
                            EntTrs.AddNewlyCreatedDBObject(LytRcd, True)
                        End Using
                    Else
                        Dim LytRcd As LayerTableRecord = CType(EntTrs.GetObject(LytTbl.Item(LayStr), OpenMode.ForWrite), LayerTableRecord)
                        LytRcd.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, 1)
                        If LytRcd.IsFrozen = True Then LytRcd.IsFrozen = False
                        LytRcd.IsLocked = False
                        LytRcd.IsOff = False
                    End If
#End Region
#Region " Create Rectangle Block "
                    ' One closed rectangle is drawn in the current space for each changed object's
                    ' extents.
                    If OutChg.Checked = True Then
                        Dim BlkTbl As BlockTable = CType(Database.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)
                        Dim BlkEnt As BlockTableRecord = CType(EntTrs.GetObject(Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        For Each RctExt As Extents3d In GemCol
                            Using RctPolyline As New Polyline(4)
                                RctPolyline.SetDatabaseDefaults(Database)
                                ' Z is dropped; extents (0,0)-(10,2) give corners (0,0), (0,2),
                                ' (10,2) and (10,0).
                                RctPolyline.AddVertexAt(0, New Point2d(RctExt.MinPoint.X, RctExt.MinPoint.Y), 0, 0, 0)
                                RctPolyline.AddVertexAt(1, New Point2d(RctExt.MinPoint.X, RctExt.MaxPoint.Y), 0, 0, 0)
                                RctPolyline.AddVertexAt(2, New Point2d(RctExt.MaxPoint.X, RctExt.MaxPoint.Y), 0, 0, 0)
                                RctPolyline.AddVertexAt(3, New Point2d(RctExt.MaxPoint.X, RctExt.MinPoint.Y), 0, 0, 0)
                                RctPolyline.Closed = True
                                RctPolyline.Layer = LayStr
                                ' ByLayer colour makes the outline take the layer's colour index
                                ' 1.
                                RctPolyline.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByLayer)
                                BlkEnt.AppendEntity(RctPolyline)
                                EntTrs.AddNewlyCreatedDBObject(RctPolyline, True)
                            End Using
                        Next
                    End If
#End Region
                End If
                ' Without this commit, disposing the transaction would discard every text edit and
                ' new object.
                EntTrs.Commit()
            End Using
#Region " Write Data File Block "
            ' The grid is saved on every accepted run, whichever tab was used; the file is
            ' overwritten and the last row is skipped, as when building pairs.
            If MulGrd.RowCount > 1 Then
                Dim PthStr As String = My.Application.Info.DirectoryPath & "\Data\MtxReplace.dat"
                Using MtxStm As New System.IO.StreamWriter(PthStr, False, System.Text.Encoding.Default)
                    For Indx As Integer = 0 To MulGrd.RowCount - 2
                        ' The ¦ character separates pattern from replacement, matching the split
                        ' used on load.
                        MtxStm.WriteLine(MulGrd.Item(0, Indx).Value & "¦" & MulGrd.Item(1, Indx).Value)
                    Next
                    MtxStm.Close()
                End Using
            End If
#End Region
            Close()
        Else
            MsgBox("No Objects Selected !", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Stores both checkbox states so the next load restores them.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OutChg", OutChg.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IgnCas", IgnCas.Checked)
    End Sub

    ''' <summary>
    ''' Restores the checkboxes, with rectangle outlining off and case-insensitive matching on by
    ''' default, then refills the grid from the saved pair file.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        OutChg.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OutChg", False), Boolean)
        IgnCas.Checked = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IgnCas", True), Boolean)

        Dim PthStr As String = My.Application.Info.DirectoryPath & "\Data\MtxReplace.dat"
        If System.IO.File.Exists(PthStr) = True Then
            Using MtxStm As New System.IO.StreamReader(PthStr, System.Text.Encoding.Default)
                While MtxStm.Peek >= 0
                    ' Each line is split on ¦; the first part fills the pattern column and the
                    ' second the replacement column.
                    Dim StrAry() As String = MtxStm.ReadLine.Split(CChar("¦"))
                    MulGrd.Rows.Add(New Object() {StrAry(0), StrAry(1)})
                End While
                MtxStm.Close()
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Hides the form while the user picks objects. A successful pick replaces the id list and
    ''' rebuilds the tag list. The form is shown again in every case.
    ''' </summary>
    Private Sub ObjSel_Click(sender As System.Object, e As System.EventArgs) Handles ObjSel.Click
        Me.Hide()
        Dim FltAry(0) As TypedValue
        ' The DXF start filter takes a comma-separated list, so an entity of any listed type
        ' passes.
        Dim RegExp As String = "DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
        FltAry.SetValue(New TypedValue(CInt(DxfCode.Start), RegExp), 0)
        Dim SelFlt As New IntelliCAD.EditorInput.SelectionFilter(FltAry)
        Dim SelRes As IntelliCAD.EditorInput.PromptSelectionResult = IcadApp.DocumentManager.MdiActiveDocument.Editor.GetSelection(SelFlt)
        If SelRes.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            OidCol = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
            TagLst.Items.Clear()
            Using EntTrs As Transaction = IcadApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", OidCol.Count)
                For Each ObjOid As ObjectId In OidCol
                    ' Objects are opened for read only, because this pass only collects attribute
                    ' tags.
                    Using TrsEnt As Entity = CType(EntTrs.GetObject(ObjOid, OpenMode.ForRead, False), Entity)
#Region " BlockReference Object Block "
                        If TypeOf (TrsEnt) Is BlockReference Then
                            Dim ObjAtt As AttributeCollection = CType(TrsEnt, BlockReference).AttributeCollection
                            For Each ObjRef As ObjectId In ObjAtt
                                Dim AttRef As AttributeReference = CType(ObjRef.GetObject(OpenMode.ForRead), AttributeReference)
                                ' Each distinct tag is added once, however many block references
                                ' carry it.
                                If TagLst.Items.Contains(AttRef.Tag) = False Then TagLst.Items.Add(AttRef.Tag)
                            Next
                        End If
#End Region
                    End Using
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End Using
            ' When tags were found they are all selected, so by default every attribute takes
            ' part.
            If TagLst.Items.Count > 0 Then TagSel_Click(Nothing, Nothing)
        End If
        ' The label and Accept button reflect the current list, which is the previous one if the
        ' pick was cancelled.
        ObjRes.Text = "(" & Format(OidCol.Count, "") & ") Objects Selected"
        Accept.Enabled = (OidCol.Count > 0)
        Me.Show()
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TagClr_Click(sender As System.Object, e As System.EventArgs) Handles TagClr.Click
        SupGenForms.SelectNone(TagLst)
    End Sub

    Private Sub TagSel_Click(sender As System.Object, e As System.EventArgs) Handles TagSel.Click
        SupGenForms.SelectAll(TagLst)
    End Sub

    ''' <summary>
    ''' Applies only the single-pair fields to the sample text, always matching case-insensitively.
    ''' A bad pattern shows a message in the result box instead of raising an error.
    ''' </summary>
    Private Sub TesRep_Click(sender As System.Object, e As System.EventArgs) Handles TesRep.Click
        Try
            TesRes.Text = Regex.Replace(TesSrc.Text, SngPat.Text, SngRep.Text, RegexOptions.IgnoreCase)
        Catch ex As Exception
            TesRes.Text = "*** Error Parsing Replace ***"
        End Try
    End Sub
#End Region

End Class
