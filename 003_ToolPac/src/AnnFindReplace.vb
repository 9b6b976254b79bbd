' Runs a regex find and replace over the text of selected drawing objects: attribute values of
' chosen tags in block references, dimension text overrides, MText, single-line text and
' multileader text. ObjSel_Click fills the shared ObjectId list and the tag list. Accept_Click
' reads that list, edits the objects in one transaction, can outline each changed object with a
' rectangle, then saves the multi-pattern grid to a data file. The form's Load and Closing
' handlers restore and save the option checkboxes in the registry and reload the pattern grid from
' that file.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class AnnFindReplace
    ''' <summary>
    ''' Filled by ObjSel_Click and read by Accept_Click; while it is empty, Accept only reports that
    ''' nothing is selected.
    ''' </summary>
    Private OidCol As New List(Of ObjectId)
    Private ObjKey As String = "AnnFndRep"
    ''' <summary>
    ''' One find pattern and its replacement. Because this is a structure, adding it to a list
    ''' stores a copy, so one variable can be refilled for each grid row.
    ''' </summary>
    Private Structure FndRep 'Find & Replace Structure
        Public PatStr As String
        Public RepStr As String
    End Structure
    ''' <summary>
    ''' Builds the pattern list from the active tab, checks every pattern, rewrites matching text on
    ''' each selected object, outlines the changes if asked, commits, then saves the grid and closes
    ''' the form.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If OidCol.Count > 0 Then
            Dim Fra As New FndRep
            Dim FrL As New List(Of FndRep)
            Dim CrL As New List(Of Extents3d)
            ' Nothing for an enum is zero, which is the same as RegexOptions.None.
            Dim RxO As RegexOptions = Nothing
            If IgnCas.Checked Then
                RxO = RegexOptions.IgnoreCase
            End If
            ''Build the FndRep Array
            If TabCon.SelectedIndex = 0 Then
                Fra.PatStr = SngPat.Text
                Fra.RepStr = SngRep.Text
                FrL.Add(Fra)
            Else
                ' Reads rows 0 through RowCount-2, so the grid's last row is never used; with 3
                ' rows, rows 0 and 1 become pairs. A blank replacement cell becomes an empty
                ' string through Convert.ToString.
                For Rec As Integer = 0 To MulGrd.RowCount - 2
                    Fra.PatStr = MulGrd(0, Rec).Value
                    Fra.RepStr = Convert.ToString(MulGrd(1, Rec).Value)
                    FrL.Add(Fra)
                Next
            End If
            ' Every pattern is compiled once before any object is opened, so one invalid pattern
            ' stops the run before anything in the drawing changes.
            Try
                For Each Fra In FrL
                    Dim Tst As New Regex(Fra.PatStr, RxO)
                Next
            Catch ex As ArgumentException
                MsgBox("Invalid Find Pattern !", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End Try
            Dim Dot As Database = Application.DocumentManager.MdiActiveDocument.Database

            ''Start the transaction
            Using Trans As Transaction = Dot.TransactionManager.StartTransaction()
                ProgressInit(ActEdt, "Processing: ", OidCol.Count)
                ' Pairs are applied in list order and each one sees the previous one's output;
                ' with pairs A→B and B→C, the text "A" ends as "C".
                For Each Oid As ObjectId In OidCol
                    Using Obj As Entity = Trans.GetObject(Oid, OpenMode.ForWrite, False)
                        ''Process a Block Reference
                        If TypeOf Obj Is BlockReference Then
                            Dim BlkRef As BlockReference = Obj
                            Dim Atts As AttributeCollection = BlkRef.AttributeCollection
                            For Each AttId As ObjectId In Atts
                                Dim AttRef As AttributeReference = AttId.GetObject(OpenMode.ForWrite)
                                ' Only attributes whose tag is selected in TagLst are edited; any
                                ' other attribute is left alone even if the pattern matches.
                                If TagLst.SelectedItems.Contains(AttRef.Tag) Then
                                    ' The text from before the edit is kept so that only objects
                                    ' that really changed get an outline.
                                    Dim Sts As String = AttRef.TextString
                                    ''Find/Replace
                                    For Each Fra In FrL
                                        AttRef.TextString = Regex.Replace(AttRef.TextString, Fra.PatStr, Fra.RepStr, RxO)
                                    Next
                                    ''Add to the Outline List if it changed
                                    If AttRef.TextString <> Sts Then
                                        CrL.Add(AttRef.GeometricExtents)
                                    End If
                                End If
                            Next
                            ''Process a Dimension
                        ElseIf TypeOf Obj Is Dimension Then
                            Dim Dim1 As Dimension = Obj
                            Dim Dtx As String = Dim1.DimensionText
                            ' An override containing "<>" keeps the measured value, so text such
                            ' as "<> mm" is skipped completely, even if a pattern matches "mm".
                            If IsValid(Dtx) AndAlso Not Dtx.Contains("<>") Then  ''Only if it is not empty and not the default
                                ''Find/Replace
                                For Each Fra In FrL
                                    Dim1.DimensionText = Regex.Replace(Dim1.DimensionText, Fra.PatStr, Fra.RepStr, RxO)
                                Next
                                ''Add to the Outline List if it changed
                                If Dim1.DimensionText <> Dtx Then
                                    CrL.Add(Dim1.GeometricExtents)
                                End If
                            End If
                            ''Process a Mtext
                        ElseIf TypeOf Obj Is MText Then
                            Dim MtxT As MText = Obj
                            Dim Mtx As String = MtxT.Contents
                            ''Find/Replace
                            For Each Fra In FrL
                                MtxT.Contents = Regex.Replace(MtxT.Contents, Fra.PatStr, Fra.RepStr, RxO)
                            Next
                            ''Add to the Outline List if it changed
                            If MtxT.Contents <> Mtx Then
                                CrL.Add(MtxT.GeometricExtents)
                            End If
                            ''Process a Text
                        ElseIf TypeOf Obj Is DBText Then
                            Dim Txt As DBText = Obj
                            Dim Dtx As String = Txt.TextString
                            ''Find/Replace
                            For Each Fra In FrL
                                Txt.TextString = Regex.Replace(Txt.TextString, Fra.PatStr, Fra.RepStr, RxO)
                            Next
                            ''Add to the Outline List if it changed
                            If Txt.TextString <> Dtx Then
                                CrL.Add(Txt.GeometricExtents)
                            End If
                            ''Process an Mleader
                        ElseIf TypeOf Obj Is MLeader AndAlso DirectCast(Obj, MLeader).MText IsNot Nothing Then
                            Dim LdrT As MLeader = Obj
                            Dim Ldr As MText = LdrT.MText
                            Dim Lst As String = Ldr.Contents
                            ''Find/Replace
                            For Each Fra In FrL
                                Ldr.Contents = Regex.Replace(Ldr.Contents, Fra.PatStr, Fra.RepStr, RxO)
                            Next
                            ''Add to the Outline List if it changed
                            If Ldr.Contents <> Lst Then
                                CrL.Add(Ldr.GeometricExtents)
                            End If
                            ' The edited MText is written back to the leader whether or not its
                            ' contents changed.
                            LdrT.MText = Ldr
                        End If
                    End Using
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)

                ''Output the OutLine if requested
                If CrL.Count > 0 AndAlso OutChg.Checked Then
                    Dim LayNam As String = "DEFPOINTS"
                    Dim LayTbl As LayerTable = Dot.LayerTableId.GetObject(OpenMode.ForRead)
                    If Not LayTbl.Has(LayNam) Then
                        ' The layer table is opened for read, so it has to be upgraded before a
                        ' new record can be added.
                        LayTbl.UpgradeOpen()
                        Using LayRec As New LayerTableRecord
                            LayRec.Name = LayNam
                            LayRec.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                            LayTbl.Add(LayRec)
                            Trans.AddNewlyCreatedDBObject(LayRec, True)
                        End Using
                    Else
                        ' An existing layer is set to colour index 1 and made thawed, unlocked and
                        ' on, so the outlines can be seen and edited.
                        Dim Lay As LayerTableRecord = Trans.GetObject(LayTbl(LayNam), OpenMode.ForWrite)
                        Lay.Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
                        If Lay.IsFrozen Then
                            Lay.IsFrozen = False
                        End If
                        Lay.IsLocked = False
                        Lay.IsOff = False
                    End If
                    If OutChg.Checked Then
                        Dim BlkTbl As BlockTable = Dot.BlockTableId.GetObject(OpenMode.ForRead)
                        ' Outlines go into the current space, whatever space the edited objects
                        ' sit in.
                        Dim BlkRec As BlockTableRecord = Trans.GetObject(Dot.CurrentSpaceId, OpenMode.ForWrite)
                        For Each ColExt As Extents3d In CrL
                            ' The rectangle runs through the extents' corners in XY order and
                            ' drops Z; extents from (0,0) to (10,5) give vertices (0,0), (0,5),
                            ' (10,5) and (10,0).
                            Using Pol As New Polyline(4)
                                Pol.SetDatabaseDefaults(Dot)
                                Pol.AddVertexAt(0, New Point2d(ColExt.MinPoint.X, ColExt.MinPoint.Y), 0, 0, 0)
                                Pol.AddVertexAt(1, New Point2d(ColExt.MinPoint.X, ColExt.MaxPoint.Y), 0, 0, 0)
                                Pol.AddVertexAt(2, New Point2d(ColExt.MaxPoint.X, ColExt.MaxPoint.Y), 0, 0, 0)
                                Pol.AddVertexAt(3, New Point2d(ColExt.MaxPoint.X, ColExt.MinPoint.Y), 0, 0, 0)
                                Pol.Closed = True
                                Pol.Layer = LayNam
                                Pol.Color = Color.FromColorIndex(ColorMethod.ByAci, SupExtColorAcd.ColorByLayer)
                                BlkRec.AppendEntity(Pol)
                                Trans.AddNewlyCreatedDBObject(Pol, True)
                            End Using
                        Next
                    End If
                End If
                ' The text edits, the layer changes and the outlines are all committed together;
                ' if an exception leaves the Using block first, the transaction is disposed
                ' without a commit and none of them are kept.
                Trans.Commit()
            End Using

            ''Write the MultiFind/Replace File
            If MulGrd.RowCount > 1 OrElse File.Exists(My.Application.Info.DirectoryPath & "\Data\MtxReplace.dat") Then
                Dim PatFil As String = My.Application.Info.DirectoryPath & "\Data\MtxReplace.dat"
                Using SW As New StreamWriter(PatFil, False, Encoding.Default)
                    For Rec As Integer = 0 To MulGrd.RowCount - 2
                        ' "¦" separates pattern and replacement, matching the split in
                        ' MainForm_Load; both sides use Encoding.Default.
                        SW.WriteLine(MulGrd(0, Rec).Value & "¦" & MulGrd(1, Rec).Value)
                    Next
                    SW.Close()
                End Using
            End If

            ''Normal Close the Form
            Me.Close()
        Else
            MsgBox("No Objects Selected !", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs on every close, including Cancel, so checkbox changes are kept even when no replace was
    ''' done.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ''Save the form Settings
        RegPutValue("ToolPac", ObjKey, "OutChg", OutChg.Checked)
        RegPutValue("ToolPac", ObjKey, "IgnCas", IgnCas.Checked)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' When there is no stored value, OutChg starts off and IgnCas starts on.
        OutChg.Checked = CBool(RegGetValue("ToolPac", ObjKey, "OutChg", False))
        IgnCas.Checked = CBool(RegGetValue("ToolPac", ObjKey, "IgnCas", True))

        ''Read the MultiFind/Replace File
        Dim PatFil As String = My.Application.Info.DirectoryPath & "\Data\MtxReplace.dat"
        If File.Exists(PatFil) Then
            Using SR As New StreamReader(PatFil, Encoding.Default)
                Do While SR.Peek >= 0
                    Dim ItmStr As String = SR.ReadLine
                    ' Each line holds one pattern and one replacement, split at the "¦" character.
                    Dim ItmSpl() As String = ItmStr.Split("¦"c)
                    MulGrd.Rows.Add(ItmSpl(0), ItmSpl(1))
                Loop
                SR.Close()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' The form is hidden while the user picks objects in the drawing, then shown again at the end
    ''' whatever the prompt result.
    ''' </summary>
    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        Me.Hide()
        Dim Tvs(0) As TypedValue
        ' A DXF start-code filter with a comma-separated list of names admits any of these entity
        ' types.
        Dim Fltr As String = "DIMENSION,INSERT,MTEXT,TEXT,MULTILEADER"
        Tvs.SetValue(New TypedValue(CInt(DxfCode.Start), Fltr), 0)
        Dim Sfr As New SelectionFilter(Tvs)
        Dim Edr As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim Psr As PromptSelectionResult = Edr.GetSelection(Sfr)

        If Psr.Status = PromptStatus.OK Then
            Dim ObjIds() As ObjectId = Psr.Value.GetObjectIds
            ' The earlier selection is replaced only when the prompt returns OK; otherwise the old
            ' list, count label and Accept state are kept.
            OidCol = New List(Of ObjectId)(ObjIds)
            ' The tag list is rebuilt from the attributes of the selected block references, with
            ' each distinct tag added once.
            TagLst.Items.Clear()
            Dim Dot As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using Trans As Transaction = Dot.TransactionManager.StartTransaction
                ProgressInit(ActEdt, "Evaluating: ", OidCol.Count)
                For Each Oid As ObjectId In OidCol
                    Using Obj As Entity = Trans.GetObject(Oid, OpenMode.ForRead, False)
                        If TypeOf Obj Is BlockReference Then
                            Dim Ref As BlockReference = Obj
                            Dim Atts As AttributeCollection = Ref.AttributeCollection
                            For Each AttId As ObjectId In Atts
                                Dim AttRef As AttributeReference = AttId.GetObject(OpenMode.ForRead)
                                If Not TagLst.Items.Contains(AttRef.Tag) Then
                                    TagLst.Items.Add(AttRef.Tag)
                                End If
                            Next
                        End If
                    End Using
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
            End Using
            If TagLst.Items.Count > 0 Then
                ' Every tag found is selected by default, so a plain Accept edits all attribute
                ' tags.
                TagSel_Click(Nothing, Nothing)
            End If
        End If
        ' Shows the count of the current selection, which may be one kept from an earlier pick.
        ObjRes.Text = "(" + Format(OidCol.Count, "") + ") Objects Selected"
        Accept.Enabled = OidCol.Count > 0
        Me.Show()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TagClr_Click(sender As Object, e As EventArgs) Handles TagClr.Click
        SelectNone(TagLst)
    End Sub
    Private Sub TagSel_Click(sender As Object, e As EventArgs) Handles TagSel.Click
        SelectAll(TagLst)
    End Sub
    ''' <summary>
    ''' Tries the single-tab pattern and replacement on sample text without touching the drawing; an
    ''' invalid pattern, or any other exception, shows an error string.
    ''' </summary>
    Private Sub TesRep_Click(sender As Object, e As EventArgs) Handles TesRep.Click
        Try
            ' The test ignores case only when IgnCas is checked.
            TesRes.Text = Regex.Replace(TesSrc.Text, SngPat.Text, SngRep.Text, If(IgnCas.Checked, RegexOptions.IgnoreCase, RegexOptions.None))
        Catch ex As Exception
            TesRes.Text = "*** Error Parsing Replace ***"
        End Try
    End Sub
End Class
