' Runs a regular-expression find and replace over annotation objects in the active drawing.
' ObjSel_Click lets the user pick dimensions, block inserts, MText, text and multileaders, keeps
' their ids in OidCol, and fills TagLst with the attribute tags found on the picked blocks.
' Accept_Click builds an ordered list of pattern and replacement pairs from either the single tab
' or the grid, checks every pattern, and then edits all picked objects in one transaction. It can
' also draw outline rectangles around changed text. Load and FormClosing restore and save the two
' option checkboxes through SupExtRegistry, and the grid rows through a "¦"-separated data file.
Imports System.IO
Imports System.Text.RegularExpressions

Imports BAP = Bricscad.ApplicationServices
Imports TDB = Teigha.DatabaseServices
Imports TED = Bricscad.EditorInput
Imports TEG = Teigha.Geometry
Public Class AnnFindReplace
    ''' <summary>
    ''' Ids from the last successful pick; ObjSel_Click replaces the list, and Accept_Click does
    ''' nothing but warn while it is empty.
    ''' </summary>
    Private OidCol As New List(Of TDB.ObjectId)
    ''' <summary>
    ''' One key shared by the registry values and the help topic.
    ''' </summary>
    Private ObjKey As String = "AnnFndRep"

    ''' <summary>
    ''' One pattern and replacement pair; pairs are applied in list order, so each pair works on the
    ''' text the previous pair produced.
    ''' </summary>
    Private Structure FndRep
        Dim PatStr As String
        Dim RepStr As String
    End Structure

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If OidCol.Count > 0 Then
            Dim DbMod As TDB.Database
            Dim LclFndRep As FndRep
            Dim FndRepLst As New List(Of FndRep)
            Dim OutExtLst As New List(Of TDB.Extents3d)
            Dim RegOpt As System.Text.RegularExpressions.RegexOptions
            ' Nothing assigned to an enum in VB is its zero value, so the options stay at
            ' RegexOptions.None unless Ignore Case is ticked.
            RegOpt = Nothing
            If IgnCas.Checked Then RegOpt = RegexOptions.IgnoreCase
            Dim IdxInt As Integer
            ' Tab 0 is the single-pair tab; any other tab takes its pairs from the grid.
            If TabCon.SelectedIndex = 0 Then
                LclFndRep.PatStr = SngPat.Text
                LclFndRep.RepStr = SngRep.Text
                FndRepLst.Add(LclFndRep)
            Else
                ' The loop stops one row short of RowCount, leaving out the grid's last row;
                ' Convert.ToString turns an empty cell into an empty string.
                For IdxInt = 0 To MulGrd.RowCount - 2
                    LclFndRep.PatStr = System.Convert.ToString(MulGrd.Item(0, IdxInt).Value)
                    LclFndRep.RepStr = System.Convert.ToString(MulGrd.Item(1, IdxInt).Value)
                    FndRepLst.Add(LclFndRep)
                Next
            End If
            ' Every pattern is compiled once before any object is opened, so one bad pattern in
            ' any row aborts the run before anything is edited.
            For Each LclFndRep In FndRepLst
                Try
                    Dim TstReg As New Regex(LclFndRep.PatStr, RegOpt)
                Catch ex As Exception
                    MsgBox("Invalid Find Pattern !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                End Try
            Next
            DbMod = BAP.Application.DocumentManager.MdiActiveDocument.Database
            ' All objects are edited inside this single transaction, so the whole run is stored or
            ' dropped together.
            Using DbTrn As TDB.Transaction = DbMod.TransactionManager.StartTransaction
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", OidCol.Count)
                For Each TxtOid As TDB.ObjectId In OidCol
                    ' The third argument is False, so erased objects are not opened.
                    Using TxtObj As TDB.Entity = DbTrn.GetObject(TxtOid, TDB.OpenMode.ForWrite, False)
                        If TypeOf TxtObj Is TDB.BlockReference Then
                            Dim BlkObj As TDB.BlockReference = TxtObj
                            Dim AtrCol As TDB.AttributeCollection = BlkObj.AttributeCollection
                            For Each AtrOid As TDB.ObjectId In AtrCol
                                Dim AtrObj As TDB.AttributeReference = AtrOid.GetObject(TDB.OpenMode.ForWrite)
                                ' Only attributes whose tag is currently selected in TagLst are
                                ' edited; with no tags selected, blocks are left untouched.
                                If TagLst.SelectedItems.Contains(AtrObj.Tag) Then
                                    Dim StrOld As String : StrOld = AtrObj.TextString
                                    ' Pairs chain: with "a"→"b" followed by "b"→"c", an attribute
                                    ' reading "a" ends up as "c".
                                    For Each LclFndRep In FndRepLst
                                        AtrObj.TextString = System.Text.RegularExpressions.Regex.Replace(AtrObj.TextString, LclFndRep.PatStr, LclFndRep.RepStr, (RegOpt))
                                    Next
                                    ' Extents are recorded only when the final text differs from
                                    ' the original, so a chain that restores the original text
                                    ' adds no outline.
                                    If AtrObj.TextString <> StrOld Then
                                        OutExtLst.Add(AtrObj.GeometricExtents)
                                    End If
                                End If
                            Next
                        ElseIf TypeOf TxtObj Is TDB.Dimension Then
                            Dim DimObj As TDB.Dimension : DimObj = TxtObj
                            Dim DimStr As String : DimStr = DimObj.DimensionText
                            ' Only a non-empty text override is edited, and one containing "<>" is
                            ' skipped, which keeps text built around the measured value unchanged.
                            If SupExtStrings.IsValid(DimStr) AndAlso Not DimStr.Contains("<>") Then
                                For Each LclFndRep In FndRepLst
                                    DimObj.DimensionText = System.Text.RegularExpressions.Regex.Replace(DimObj.DimensionText, LclFndRep.PatStr, LclFndRep.RepStr, (RegOpt))
                                Next
                                If DimObj.DimensionText <> DimStr Then
                                    OutExtLst.Add(DimObj.GeometricExtents)
                                End If
                            End If
                        ElseIf TypeOf TxtObj Is TDB.MText Then
                            Dim MtxObj As TDB.MText : MtxObj = TxtObj
                            Dim MtxStr As String : MtxStr = MtxObj.Contents
                            For Each LclFndRep In FndRepLst
                                MtxObj.Contents = System.Text.RegularExpressions.Regex.Replace(MtxObj.Contents, LclFndRep.PatStr, LclFndRep.RepStr, (RegOpt))
                            Next
                            If MtxObj.Contents <> MtxStr Then
                                OutExtLst.Add(MtxObj.GeometricExtents)
                            End If
                        ElseIf TypeOf TxtObj Is TDB.DBText Then
                            Dim TxtObjDBT As TDB.DBText : TxtObjDBT = TxtObj
                            Dim TxtStr As String : TxtStr = TxtObjDBT.TextString
                            For Each LclFndRep In FndRepLst
                                TxtObjDBT.TextString = System.Text.RegularExpressions.Regex.Replace(TxtObjDBT.TextString, LclFndRep.PatStr, LclFndRep.RepStr, (RegOpt))
                            Next
                            If TxtObjDBT.TextString <> TxtStr Then
                                OutExtLst.Add(TxtObjDBT.GeometricExtents)
                            End If
                        ElseIf TypeOf TxtObj Is TDB.MLeader Then
                            Dim MldObj As TDB.MLeader : MldObj = TxtObj
                            ' The leader's MText is edited on its own and then assigned back
                            ' through the MText property once the pairs have run.
                            Dim MtxObj As TDB.MText : MtxObj = MldObj.MText
                            ' Leaders that return no MText are skipped.
                            If MtxObj IsNot Nothing Then
                                Dim MtxAnnStr As String : MtxAnnStr = MtxObj.Contents
                                For Each LclFndRep In FndRepLst
                                    MtxObj.Contents = System.Text.RegularExpressions.Regex.Replace(MtxObj.Contents, LclFndRep.PatStr, LclFndRep.RepStr, (RegOpt))
                                Next
                                If MtxObj.Contents <> MtxAnnStr Then OutExtLst.Add(MtxObj.GeometricExtents)
                                MldObj.MText = MtxObj
                            End If
                        End If
                    End Using
                    ' The progress bar advances once per picked id, whatever its type and whether
                    ' or not it changed.
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                If OutExtLst.Count > 0 AndAlso OutChg.Checked Then
                    ' When anything changed and Outline Changes is on, DEFPOINTS is made red and
                    ' visible: it is created if missing, otherwise thawed, unlocked and turned on.
                    Dim LayCur As String = "DEFPOINTS"
                    Dim LayTbl As TDB.LayerTable = DbMod.LayerTableId.GetObject(TDB.OpenMode.ForRead)
                    ' The layer table is only upgraded to write when the layer has to be added,
                    ' because it was opened for read.
                    If Not LayTbl.Has(LayCur) Then
                        LayTbl.UpgradeOpen()
                        Using LayDst = New TDB.LayerTableRecord()
                            LayDst.Name = LayCur
                            ' Colour index 1 is used here and on the existing-layer branch, so
                            ' both paths give the layer the same colour.
                            LayDst.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, 1)
                            LayTbl.Add(LayDst) : DbTrn.AddNewlyCreatedDBObject(LayDst, True)
                        End Using
                    Else
                        Dim LayPtr As TDB.LayerTableRecord = DbTrn.GetObject(LayTbl.Item(LayCur), TDB.OpenMode.ForWrite)
                        LayPtr.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, 1)
                        If LayPtr.IsFrozen Then LayPtr.IsFrozen = False
                        LayPtr.IsLocked = False : LayPtr.IsOff = False
                    End If
                    If OutChg.Checked Then
                        Dim BlkTbl As TDB.BlockTable : BlkTbl = DbMod.BlockTableId.GetObject(TDB.OpenMode.ForRead)
                        ' Outlines are added to whichever space is current, not to the space
                        ' holding the edited objects.
                        Dim BlkDst As TDB.BlockTableRecord : BlkDst = DbTrn.GetObject(DbMod.CurrentSpaceId, TDB.OpenMode.ForWrite)
                        For Each OutCurExt As TDB.Extents3d In OutExtLst
                            Using OutCurPly = New TDB.Polyline(4)
                                With OutCurPly
                                    .SetDatabaseDefaults(DbMod)
                                    ' Corners run min-min, min-max, max-max, max-min in XY, with Z
                                    ' dropped; extents (0,0,0)-(10,2,0) give (0,0), (0,2), (10,2),
                                    ' (10,0).
                                    .AddVertexAt(0, New TEG.Point2d(OutCurExt.MinPoint.X, OutCurExt.MinPoint.Y), 0, 0, 0)
                                    .AddVertexAt(1, New TEG.Point2d(OutCurExt.MinPoint.X, OutCurExt.MaxPoint.Y), 0, 0, 0)
                                    .AddVertexAt(2, New TEG.Point2d(OutCurExt.MaxPoint.X, OutCurExt.MaxPoint.Y), 0, 0, 0)
                                    .AddVertexAt(3, New TEG.Point2d(OutCurExt.MaxPoint.X, OutCurExt.MinPoint.Y), 0, 0, 0)
                                    .Closed = True : .Layer = LayCur : .Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, ColorByLayer)
                                End With
                                ' The entity must be both appended to the space and registered
                                ' with the transaction, so that the commit stores it.
                                BlkDst.AppendEntity(OutCurPly) : DbTrn.AddNewlyCreatedDBObject(OutCurPly, True)
                            End Using
                        Next
                    End If
                End If
                ' Nothing is stored until this commit. If anything throws before it, the
                ' transaction is disposed uncommitted and every change is dropped.
                DbTrn.Commit()
            End Using
            ' The grid is saved after the edit, even when it has no entered rows, whichever tab
            ' was used.
            If MulGrd.RowCount > 0 Then
                ' The same path under the application folder is read back in MainForm_Load.
                Dim FilNam As String : FilNam = My.Application.Info.DirectoryPath & "/Data/MtxReplace.dat"
                Using MtxFil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    For IdxInt = 0 To MulGrd.RowCount - 2
                        ' Each row is written as pattern, "¦", replacement, and the grid's last
                        ' row is left out just as in the pair loop above.
                        MtxFil.WriteLine(MulGrd.Item(0, IdxInt).Value & "¦" & MulGrd.Item(1, IdxInt).Value)
                    Next
                    MtxFil.Close()
                End Using
            End If
            ' Closing raises FormClosing, which stores the checkbox states.
            Me.Close()
        Else
            MsgBox("No Objects Selected !", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including Cancel, so the checkbox states are kept even when nothing
        ' was applied.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OutChg", OutChg.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IgnCas", IgnCas.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Without stored values, outlining starts off and case-insensitive matching starts on.
        OutChg.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OutChg", False))
        IgnCas.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IgnCas", True))
        Dim FilNam As String : FilNam = My.Application.Info.DirectoryPath & "/Data/MtxReplace.dat"
        If File.Exists(FilNam) Then
            Using MtxFil As New StreamReader(FilNam, System.Text.Encoding.Default)
                ' Peek returns -1 at end of file, which ends the loop.
                Do While MtxFil.Peek() >= 0
                    Dim MtxLin As String = MtxFil.ReadLine()
                    ' The first two "¦"-separated fields fill the pattern and replacement columns.
                    Dim MtxRowArr() As String = MtxLin.Split("¦")
                    MulGrd.Rows.Add(MtxRowArr(0), MtxRowArr(1))
                Loop
                MtxFil.Close()
            End Using
        End If
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        ' The form is hidden so the user can pick in the drawing, and it is shown again at the end
        ' whatever the result of the pick.
        Me.Hide()
        Dim DxfStr As String : DxfStr = "DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
        ' Group code 0 filters on entity type, and the comma-separated list accepts any of the
        ' listed types.
        Dim AnnFilLst(0) As TDB.TypedValue : AnnFilLst.SetValue(New TDB.TypedValue(0, DxfStr), 0)
        Dim AnnFil = New TED.SelectionFilter(AnnFilLst)
        Dim EdtMod As TED.Editor : EdtMod = BAP.Application.DocumentManager.MdiActiveDocument.Editor
        Dim AnnSet As TED.PromptSelectionResult = EdtMod.GetSelection(AnnFil)
        If AnnSet.Status = TED.PromptStatus.OK Then
            Dim OidLst As TDB.ObjectId() = AnnSet.Value.GetObjectIds
            ' A cancelled or failed pick leaves OidCol and TagLst as they were before.
            OidCol = New List(Of TDB.ObjectId)(OidLst)
            TagLst.Items.Clear()
            Dim DbMod As TDB.Database : DbMod = BAP.Application.DocumentManager.MdiActiveDocument.Database
            Using DbTrn As TDB.Transaction = DbMod.TransactionManager.StartTransaction
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", OidCol.Count)
                For Each TxtOid As TDB.ObjectId In OidCol
                    ' This pass only reads objects; its sole purpose is gathering tags.
                    Using TxtObj As TDB.Entity = DbTrn.GetObject(TxtOid, TDB.OpenMode.ForRead, False)
                        If TypeOf TxtObj Is TDB.BlockReference Then
                            Dim BlkObj As TDB.BlockReference = TxtObj
                            Dim AtrCol As TDB.AttributeCollection = BlkObj.AttributeCollection
                            For Each AtrOid As TDB.ObjectId In AtrCol
                                Dim AtrObj As TDB.AttributeReference = AtrOid.GetObject(TDB.OpenMode.ForRead)
                                ' Each tag is listed once, however many blocks carry it.
                                If Not TagLst.Items.Contains(AtrObj.Tag) Then TagLst.Items.Add(AtrObj.Tag)
                            Next
                        End If
                    End Using
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End Using
            ' All found tags start selected, so by default Accept edits every attribute.
            If TagLst.Items.Count > 0 Then TagSel_Click(Nothing, Nothing)
        End If
        ' Format with an empty format string gives the plain count, for example "(3) Objects
        ' Selected".
        ObjRes.Text = "(" & Format(OidCol.Count, "") & ") Objects Selected"
        Accept.Enabled = (OidCol.Count > 0)
        Me.Show()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TagClr_Click(sender As Object, e As EventArgs) Handles TagClr.Click
        SupGenForms.SelectNone(TagLst)
    End Sub

    Private Sub TagSel_Click(sender As Object, e As EventArgs) Handles TagSel.Click
        SupGenForms.SelectAll(TagLst)
    End Sub

    Private Sub TesRep_Click(sender As Object, e As EventArgs) Handles TesRep.Click
        Try
            ' The preview uses only the single-tab pattern and replacement, never the grid, with
            ' the same case option as Accept.
            TesRes.Text = System.Text.RegularExpressions.Regex.Replace(TesSrc.Text, SngPat.Text, SngRep.Text, If(IgnCas.Checked, RegexOptions.IgnoreCase, RegexOptions.None))
        Catch ex As Exception
            ' An invalid pattern shows this marker instead of raising an error.
            TesRes.Text = "*** Error Parsing Replace ***"
        End Try
    End Sub

End Class
