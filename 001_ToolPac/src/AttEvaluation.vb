' Collects numeric attribute values from block references in the active drawing's implied
' selection and shows their count, sum, average, minimum and maximum per attribute tag, optionally
' split by block name. SelChanged runs on ImpliedSelectionChanged, reads the selection in a
' read-only transaction into WrkLst, then calls DisplayData, which groups that list in a sorted
' dictionary and refills the grid. Because WrkLst is kept between calls, changing decimals or
' grouping redisplays without rereading the drawing. Load restores the toggles from the registry
' and subscribes the events; Disposed saves the toggles and unsubscribes.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices

Public Class AttEvaluation

#Region "Declarations"

#Region "Structures"
    ''' <summary>
    ''' Running statistics for one group key; AttAvg is recomputed from AttSum and AttCnt on every
    ''' update.
    ''' </summary>
    Private Structure AttDat
        Public AttCnt As Integer
        Public AttSum As Double
        Public AttAvg As Double
        Public AttMin As Double
        Public AttMax As Double
    End Structure
    ''' <summary>
    ''' One numeric attribute value read from one block reference; WrkLst holds one per value found.
    ''' </summary>
    Private Structure AttRec
        Public BlkNam As String
        Public AttNam As String
        Public AttVal As Double
    End Structure
#End Region

    ''' <summary>
    ''' Registry subkey for the saved settings, also passed as the help key.
    ''' </summary>
    Dim ObjKey As String = "BlkAttEva"
    ''' <summary>
    ''' Filled by SelChanged and read by DisplayData; emptied on every selection change.
    ''' </summary>
    Dim WrkLst As New List(Of AttRec)
#End Region

#Region "Clipboard Copy"
    Private Sub CpyClp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CpyClp.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub
#End Region

#Region "Form Actions"

    ''' <summary>
    ''' Removing the handlers from the document manager and every open document stops later events
    ''' from reaching this form after it is gone.
    ''' </summary>
    Private Sub MainForm_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed

        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TogAvg", TogAvg.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TogCnt", TogCnt.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TogMax", TogMax.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TogMin", TogMin.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TogSum", TogSum.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "TogByb", TogByb.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "NumDec", NumDec.Text)

        RemoveHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf Me.DocCreated
        For Each Doc As Document In Bricscad.ApplicationServices.Application.DocumentManager
            RemoveHandler Doc.ImpliedSelectionChanged, AddressOf Me.SelChanged
        Next

    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        TogAvg.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TogAvg", True)
        TogCnt.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TogCnt", True)
        TogMax.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TogMax", True)
        TogMin.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TogMin", True)
        TogSum.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TogSum", True)
        TogByb.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "TogByb", True)
        ' Seeds the default so RegGetValue falls back to 2 decimals when nothing is stored.
        NumDec.Text = 2
        NumDec.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "NumDec", NumDec.Text)

        AddHandler Bricscad.ApplicationServices.Application.DocumentManager.DocumentCreated, AddressOf Me.DocCreated

        AddDocEvents()
        ' Fills the grid from any selection already present when the form opens; the handler
        ' ignores its arguments.
        SelChanged(Nothing, Nothing)

    End Sub
#End Region

#Region "Document Actions"

    Private Sub AddDocEvents()

        ' Subscribes to the document that is active at call time. DocCreated subscribes each new
        ' document.
        AddHandler Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Me.SelChanged

    End Sub
    ''' <summary>
    ''' Gives drawings opened later the same selection handler as the one active at load.
    ''' </summary>
    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)

        AddHandler e.Document.ImpliedSelectionChanged, AddressOf Me.SelChanged

    End Sub
#End Region

#Region "Data Display"
    ''' <summary>
    ''' Aggregates WrkLst by key, then rebuilds every grid row; it reads nothing from the drawing.
    ''' </summary>
    Private Sub DisplayData()

        Dim WrkDic As New SortedDictionary(Of String, AttDat)

        For Each Rec As AttRec In Me.WrkLst

            ' With grouping by block, block DOOR and tag WIDTH give "DOOR¦WIDTH"; without it the
            ' key is "WIDTH", so the same tag in different blocks is merged.
            Dim Key As String = IIf(Me.TogByb.Checked, Rec.BlkNam & "¦" & Rec.AttNam, Rec.AttNam)
            If Not WrkDic.ContainsKey(Key) Then
                Dim IteDat As New AttDat
                ' The first value seeds all statistics, so no sentinel minimum or maximum is
                ' needed.
                IteDat.AttCnt = 1
                IteDat.AttMin = Rec.AttVal
                IteDat.AttMax = Rec.AttVal
                IteDat.AttSum = Rec.AttVal
                IteDat.AttAvg = Rec.AttVal
                WrkDic.Add(Key, IteDat)
            Else
                Dim IteDat As AttDat = WrkDic(Key)
                IteDat.AttCnt += 1
                IteDat.AttMin = Math.Min(IteDat.AttMin, Rec.AttVal)
                IteDat.AttMax = Math.Max(IteDat.AttMax, Rec.AttVal)
                IteDat.AttSum += Rec.AttVal
                ' Example: values 2, 4 and 9 give count 3, sum 15, average 5, minimum 2, maximum
                ' 9.
                IteDat.AttAvg = IteDat.AttSum / IteDat.AttCnt
                ' AttDat is a structure, so the changed copy must be stored back or the update is
                ' lost.
                WrkDic(Key) = IteDat
            End If

        Next

        Me.PrcGrd.Rows.Clear()

        For Each Rec As KeyValuePair(Of String, AttDat) In WrkDic

            Dim Blk As String = ""
            Dim Att As String
            ' The separator marks a block-grouped key; otherwise the block column stays empty.
            If Rec.Key.Contains("¦") Then
                Dim Wrk() As String = Rec.Key.Split("¦"c)
                Blk = Wrk(0)
                Att = Wrk(1)
            Else
                Blk = ""
                Att = Rec.Key
            End If
            Dim IteAtt As AttDat = Rec.Value

            ' The display format comes from the chosen number of decimals; CInt converts the combo
            ' box text.
            Dim Frmt As String = SupGenFormat.FormatStr(CInt(Me.NumDec.Text), False)
            Dim Cnt As String = IteAtt.AttCnt.ToString
            Dim Sum As String = Format(IteAtt.AttSum, Frmt)
            Dim Avg As String = Format(IteAtt.AttAvg, Frmt)
            Dim Min As String = Format(IteAtt.AttMin, Frmt)
            Dim Max As String = Format(IteAtt.AttMax, Frmt)

            Me.PrcGrd.Rows.Add(Blk, Att, Cnt, Sum, Avg, Min, Max)

        Next

        ' Leaves no cell current after the rebuild.
        Me.PrcGrd.CurrentCell = Nothing
        SupGenSystem.DoEvents()

    End Sub
#End Region

#Region "Object Selection"

    ''' <summary>
    ''' Rebuilds WrkLst from the active document's implied selection, then redisplays.
    ''' </summary>
    Private Sub SelChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim Edt As Editor = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        Dim PsrRes As PromptSelectionResult = Edt.SelectImplied()
        ' Value is Nothing when there is no implied selection, so list and grid are emptied and
        ' nothing is read.
        If PsrRes.Value Is Nothing Then
            WrkLst.Clear()
            Me.PrcGrd.Rows.Clear()
            Exit Sub
        End If

        WrkLst.Clear()

        Dim SelSet As SelectionSet = PsrRes.Value
        Dim ObjIds As New ObjectIdCollection(SelSet.GetObjectIds)

        Dim DB As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database

        ' Objects are only opened for read, and the transaction ends at End Using without a
        ' commit.
        Using Tra As Transaction = DB.TransactionManager.StartTransaction

            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating Inserts: ", ObjIds.Count)

            For Each Id As ObjectId In ObjIds

                Dim Ent As Entity = Tra.GetObject(Id, OpenMode.ForRead)

                ' Other entity types add nothing but still advance the progress, keeping it in
                ' step with ObjIds.Count.
                If TypeOf (Ent) Is BlockReference Then

                    Dim IteBrf As BlockReference = Ent
                    If IteBrf.AttributeCollection.Count > 0 Then

                        ' Opened only to get the block name for each record.
                        Dim BlkTblRcd As BlockTableRecord = Tra.GetObject(IteBrf.BlockTableRecord, OpenMode.ForRead)

                        For Each AttId As ObjectId In IteBrf.AttributeCollection

                            Dim IteAtt As AttributeReference = Tra.GetObject(AttId, OpenMode.ForRead)
                            ' Only text that converts to a number is kept, so "12.5" is counted
                            ' and "A1" is skipped.
                            If IsNumeric(IteAtt.TextString) Then
                                Dim Rec As New AttRec
                                Rec.BlkNam = BlkTblRcd.Name
                                Rec.AttNam = IteAtt.Tag
                                Rec.AttVal = CDbl(IteAtt.TextString)
                                WrkLst.Add(Rec)
                            End If

                        Next
                    End If

                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

            Next

            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        End Using

        DisplayData()

    End Sub
#End Region

#Region "Operation Selection"
    ''' <summary>
    ''' Only the formatting changes; the stored values are reused.
    ''' </summary>
    Private Sub NumDec_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NumDec.SelectedIndexChanged
        DisplayData()
    End Sub
    ''' <summary>
    ''' Each column toggle exits when the grid has no column with that name, otherwise it shows or
    ''' hides the column without recomputing.
    ''' </summary>
    Private Sub TogAvg_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TogAvg.CheckStateChanged
        If Not Me.PrcGrd.Columns.Contains("_Avg") Then Exit Sub
        Me.PrcGrd.Columns("_Avg").Visible = Me.TogAvg.Checked
    End Sub
    Private Sub TogCnt_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TogCnt.CheckStateChanged
        If Not Me.PrcGrd.Columns.Contains("_Cnt") Then Exit Sub
        Me.PrcGrd.Columns("_Cnt").Visible = Me.TogCnt.Checked
    End Sub
    Private Sub TogMax_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TogMax.CheckStateChanged
        If Not Me.PrcGrd.Columns.Contains("_Max") Then Exit Sub
        Me.PrcGrd.Columns("_Max").Visible = Me.TogMax.Checked
    End Sub
    Private Sub TogMin_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TogMin.CheckStateChanged
        If Not Me.PrcGrd.Columns.Contains("_Min") Then Exit Sub
        Me.PrcGrd.Columns("_Min").Visible = Me.TogMin.Checked
    End Sub
    Private Sub TogSum_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TogSum.CheckStateChanged
        If Not Me.PrcGrd.Columns.Contains("_Sum") Then Exit Sub
        Me.PrcGrd.Columns("_Sum").Visible = Me.TogSum.Checked
    End Sub
    ''' <summary>
    ''' Grouping changes the dictionary key, so besides showing the block column the rows must be
    ''' regrouped.
    ''' </summary>
    Private Sub TogByb_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TogByb.CheckStateChanged
        If Not Me.PrcGrd.Columns.Contains("_Block") Then Exit Sub
        Me.PrcGrd.Columns("_Block").Visible = Me.TogByb.Checked
        DisplayData()
    End Sub
#End Region

#Region "Help"
    ''' <summary>
    ''' Shows help for this tool using the same key as the registry settings.
    ''' </summary>
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, Me.ObjKey)

    End Sub
#End Region

End Class
