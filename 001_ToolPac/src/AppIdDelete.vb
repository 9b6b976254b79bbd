' Deletes registered application IDs from the active drawing's RegApp table, either every
' purgeable one or only those the user checks in a list. The conditional compilation block picks
' the BricsCAD/ZwCAD or AutoCAD namespaces. Choosing the selective option scans the table once,
' fills the checklist with the names that survive Purge, and sets a flag so the scan isn't
' repeated. Choosing the all option clears the list and resets that flag. Accept erases records in
' one transaction, closes the form and echoes the count and elapsed time.
#If BricsCAD_V17 Or BricsCAD_V18 or BricsCAD_V19 Or ZwCad_V19 Then
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
#ElseIf AutoCAD_V21 Or AutoCAD_V22 Or AutoCAD_V23 Or AutoCAD_V24 Then
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Teigha.DatabaseServices
#End If
Public Class AppIdDelete
    ''' <summary>
    ''' True once the checklist holds the current scan; PrcAll_CheckedChanged resets it, so the next
    ''' switch to selective mode rescans.
    ''' </summary>
    Dim ScnRan As Boolean
    ''' <summary>
    ''' Key passed to ShowHelp to choose the help topic.
    ''' </summary>
    Dim ObjKey As String = "GenAidDel"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Dim StartTime As DateTime = Now, StopTime As DateTime
        Dim Deletes As Integer = 0, ElpTime As TimeSpan
        ' All mode ignores the checklist and erases every record left after Purge.
        If PrcAll.Checked Then
            With Application.DocumentManager.MdiActiveDocument
                Dim RegAppTblRcdId As ObjectId

                With .Database
                    Using ObjTrans As Transaction = .TransactionManager.StartTransaction
                        Dim IdCol As ObjectIdCollection
                        Dim RegAppTbl As RegAppTable
                        Dim RegAppTblRcd As DBObject

                        IdCol = New ObjectIdCollection
                        RegAppTbl = ObjTrans.GetObject(.RegAppTableId, OpenMode.ForRead)
                        For Each RegAppTblRcdId In RegAppTbl
                            If RegAppTblRcdId.IsValid Then IdCol.Add(RegAppTblRcdId)
                        Next
                        ' Purge removes from IdCol the IDs still referenced in the drawing, so
                        ' only unreferenced records get erased; e.g. 10 records with 3 in use
                        ' leaves 7, and Deletes ends at 7.
                        .Purge(IdCol)

                        For Each RegAppTblRcdId In IdCol
                            RegAppTblRcd = ObjTrans.GetObject(RegAppTblRcdId, OpenMode.ForWrite)
                            RegAppTblRcd.Erase()
                            Deletes += 1
                        Next

                        ObjTrans.Commit()

                    End Using
                End With
            End With
        Else
            With Application.DocumentManager.MdiActiveDocument
                Dim RegAppTblRcdId As ObjectId

                With .Database
                    Using ObjTrans As Transaction = .TransactionManager.StartTransaction

                        Dim IdCol As ObjectIdCollection
                        Dim RegAppTbl As RegAppTable
                        Dim RegAppTblRcd As RegAppTableRecord

                        IdCol = New ObjectIdCollection
                        RegAppTbl = ObjTrans.GetObject(.RegAppTableId, OpenMode.ForRead)
                        For Each RegAppTblRcdId In RegAppTbl
                            If RegAppTblRcdId.IsValid Then IdCol.Add(RegAppTblRcdId)
                        Next
                        .Purge(IdCol)

                        ' The progress range is the purged count, and the bar advances once per
                        ' record whether or not it is erased.
                        SupExtEditor.ProgressInit(ActEdt, "Processing", IdCol.Count)
                        For Each RegAppTblRcdId In IdCol
                            ' Opened for read and upgraded only when its name is checked, so
                            ' unchecked records are never opened for write.
                            RegAppTblRcd = ObjTrans.GetObject(RegAppTblRcdId, OpenMode.ForRead)
                            ' The list was filled from the same Purge result in
                            ' PrcSel_CheckedChanged, so each record name is looked up by its text
                            ' to find its checkbox.
                            If AppLst.GetItemChecked(AppLst.Items.IndexOf(RegAppTblRcd.Name)) Then
                                RegAppTblRcd.UpgradeOpen()
                                RegAppTblRcd.Erase()
                                Deletes += 1
                            End If
                            SupExtEditor.ProgressBump(ActEdt)
                        Next
                        SupExtEditor.ProgressStop(ActEdt)

                        ' Committing applies all erasures together; leaving the Using block
                        ' without it would discard them.
                        ObjTrans.Commit()

                    End Using
                End With
            End With
        End If
        ' The form closes before the report, so the elapsed time includes closing it.
        Me.Close()
        StopTime = Now
        ElpTime = StopTime.Subtract(StartTime)
        ' Seconds use six decimals, e.g. 0.0123456 is shown as "0.012346".
        EchoString(ActEdt, "DS> " & Deletes.ToString & " AppIDs Deleted, " &
                           ElpTime.TotalSeconds.ToString("0.000000") & " Seconds.", True)
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub ClearAll_Click(sender As Object, e As EventArgs) Handles ClrAll.Click
        Dim Counter As Integer

        ' Unchecks every entry; it has no effect in all mode, where the list is empty.
        For Counter = 0 To AppLst.Items.Count - 1
            AppLst.SetItemChecked(Counter, False)
        Next
    End Sub
    Private Sub PrcAll_CheckedChanged(sender As Object, e As EventArgs) Handles PrcAll.CheckedChanged
        ' Empties and greys out the list, because all mode never reads it.
        AppLst.Items.Clear()
        AppLst.BackColor = Me.BackColor
        AppLst.Enabled = False
        SelAll.Enabled = False
        ClrAll.Enabled = False
        ScnRan = False
        LstFrm.Text = "Process IDs"
    End Sub
    Private Sub PrcSel_CheckedChanged(sender As Object, e As EventArgs) Handles PrcSel.CheckedChanged

        AppLst.BackColor = Color.White
        AppLst.Enabled = True
        SelAll.Enabled = True
        ClrAll.Enabled = True

        ' The table is scanned only the first time after a reset, so earlier checkmarks survive
        ' toggling buttons that don't switch to all mode.
        If Not ScnRan Then
            Dim SelLst As ObjectIdCollection
            Dim RegTbl As RegAppTable
            Dim RegTblRcdId As ObjectId
            Dim RegTblRcd As RegAppTableRecord
            Dim TotQty As String
            Dim RegAppTblRcdId As ObjectId

            AppLst.Items.Clear()
            Me.Cursor = Cursors.WaitCursor
            ' Lets the wait cursor paint before the scan blocks the UI thread.
            Call DoEvents()
            With Application.DocumentManager.MdiActiveDocument.Database
                Using ObjTrans As Transaction = .TransactionManager.StartTransaction
                    SelLst = New ObjectIdCollection
                    RegTbl =
                        ObjTrans.GetObject(.RegAppTableId, OpenMode.ForRead)
                    For Each RegTblRcdId In RegTbl
                        If RegTblRcdId.IsValid Then SelLst.Add(RegTblRcdId)
                    Next
                    .Purge(SelLst)
                    SupExtEditor.ProgressInit(ActEdt, "Building List", SelLst.Count)
                    For Each RegAppTblRcdId In SelLst
                        RegTblRcd = ObjTrans.GetObject(RegAppTblRcdId, OpenMode.ForRead)
                        AppLst.Items.Add(RegTblRcd.Name)
                        SupExtEditor.ProgressBump(ActEdt)
                    Next
                    TotQty = SelLst.Count.ToString
                    ' Appends the qualified count to the frame caption; PrcAll_CheckedChanged
                    ' restores the plain caption, so the suffix is added only once per scan.
                    LstFrm.Text &= " (" & TotQty & ") Qualified"
                    SupExtEditor.ProgressStop(ActEdt)
                    ' Nothing is modified here; the commit just ends the read-only transaction.
                    ObjTrans.Commit()
                End Using
            End With
            ScnRan = True
            Me.Cursor = Cursors.Default
        End If
    End Sub
    Private Sub SelectAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        Dim Counter As Integer

        ' Checks every listed ID, so Accept will erase all the purgeable ones.
        For Counter = 0 To AppLst.Items.Count - 1
            AppLst.SetItemChecked(Counter, True)
        Next
    End Sub
    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
