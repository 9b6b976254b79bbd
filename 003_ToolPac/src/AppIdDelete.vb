' Deletes registered application IDs from the active drawing's RegApp table through a dialog. The
' list-building path and both deletion paths gather each valid record ID from the table and pass
' the collection through Database.Purge, so only unreferenced IDs are kept. Each then opens those
' IDs inside one transaction. Choosing the selected mode scans once and fills AppLst with record
' names, and ScnRan blocks a rescan until the all mode is chosen again. Accept then erases either
' every purgeable ID or only the checked names, closes the form, and echoes the count and elapsed
' time.
Imports Autodesk.AutoCAD.EditorInput
Public Class AppIdDelete
    ''' <summary>
    ''' True while AppLst holds a completed scan; PrcAll_CheckedChanged resets it so the next switch
    ''' to selected mode rebuilds the list.
    ''' </summary>
    Dim ScnRan As Boolean
    ''' <summary>
    ''' Key handed to ShowHelp to pick this dialog's help topic.
    ''' </summary>
    Private ObjKey As String = "GenAidDel"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' A marks the start for the elapsed-time report, and N counts erased records for the same
        ' message.
        Dim A As Date = Now() : Dim N As Integer = 0
        If PrcAll.Checked = True Then
            Dim PrvTbl As Autodesk.AutoCAD.DatabaseServices.RegAppTable
            Dim PrvTblId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim AcxObj As Autodesk.AutoCAD.DatabaseServices.DBObject
            Dim AcxId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim AcxIdS As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            Dim AcxDb As Autodesk.AutoCAD.DatabaseServices.Database
            AcxDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using AcxTr = AcxDb.TransactionManager.StartTransaction()
                AcxIdS = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                PrvTbl = AcxTr.GetObject(AcxDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                For Each PrvTblId In PrvTbl
                    If PrvTblId.IsValid = True Then AcxIdS.Add(PrvTblId)
                Next
                ' Purge trims the collection down to IDs nothing in the drawing still references,
                ' so only those are erased below.
                AcxDb.Purge(AcxIdS)
                For Each AcxId In AcxIdS
                    ' Opened ForWrite because Erase needs write access.
                    AcxObj = AcxTr.GetObject(AcxId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    AcxObj.Erase() : N = N + 1
                Next
                ' Without Commit, the erasures roll back when the Using block disposes the
                ' transaction.
                AcxTr.Commit()
            End Using
        Else
            Dim AcxId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim AcxIdS As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            Dim AcxDb As Autodesk.AutoCAD.DatabaseServices.Database
            AcxDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using AcxTr = AcxDb.TransactionManager.StartTransaction()
                AcxIdS = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                Dim PrvTbl As Autodesk.AutoCAD.DatabaseServices.RegAppTable
                Dim PrvTblId As Autodesk.AutoCAD.DatabaseServices.ObjectId
                PrvTbl = AcxTr.GetObject(AcxDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                For Each PrvTblId In PrvTbl
                    If PrvTblId.IsValid = True Then AcxIdS.Add(PrvTblId)
                Next
                AcxDb.Purge(AcxIdS)
                ' The progress range equals the purgeable count, and each loop pass bumps it once
                ' whether or not the record is erased.
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing", AcxIdS.Count)
                For Each AcxId In AcxIdS
                    Dim PrvTblR As Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                    PrvTblR = AcxTr.GetObject(AcxId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' Finds the record's name among the items added by PrcSel_CheckedChanged,
                    ' which came from the same purged collection, and tests that item's check box.
                    If AppLst.GetItemChecked(AppLst.Items.IndexOf(PrvTblR.Name)) = True Then
                        ' The record is upgraded from read to write only when it is actually going
                        ' to be erased.
                        PrvTblR.UpgradeOpen()
                        PrvTblR.Erase() : N = N + 1
                    End If
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                Next
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                AcxTr.Commit()
            End Using
        End If
        ' The form closes before the summary is echoed, so the timed span also covers the close.
        Me.Close()
        Dim B As Date = Now() : Dim D As TimeSpan = B.Subtract(A)
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> " & N.ToString & " AppIDs Deleted, " & D.TotalSeconds.ToString("0.000000") & " Seconds.", True)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClrAll.Click
        Dim N As Integer = 0
        ' Unchecks every item, from index 0 to Count - 1.
        For N = 0 To AppLst.Items.Count - 1 Step 1 : AppLst.SetItemChecked(N, False) : Next
    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub PrcAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcAll.CheckedChanged
        ' All mode needs no list, so the names are dropped and the list controls are greyed out.
        AppLst.Items.Clear() : AppLst.BackColor = Me.BackColor : AppLst.Enabled = False
        SelAll.Enabled = False : ClrAll.Enabled = False : ScnRan = False
        ' Resetting the caption stops the next scan's count suffix from stacking onto an older
        ' one.
        LstFrm.Text = "Process IDs"
    End Sub

    Private Sub PrcSel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcSel.CheckedChanged
        AppLst.BackColor = Color.White : AppLst.Enabled = True
        SelAll.Enabled = True : ClrAll.Enabled = True
        If ScnRan = False Then
            ' DoEvents lets the wait cursor appear before the scan blocks the UI.
            AppLst.Items.Clear() : Me.Cursor = Cursors.WaitCursor : SupGenSystem.DoEvents()
            Dim PrvTbl As Autodesk.AutoCAD.DatabaseServices.RegAppTable
            Dim PrvTblR As Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
            Dim PrvTblId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim AcxId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim AcxIdS As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
            Dim AcxDb As Autodesk.AutoCAD.DatabaseServices.Database
            AcxDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using AcxTr = AcxDb.TransactionManager.StartTransaction()
                AcxIdS = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                PrvTbl = AcxTr.GetObject(AcxDb.RegAppTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                For Each PrvTblId In PrvTbl
                    If PrvTblId.IsValid = True Then AcxIdS.Add(PrvTblId)
                Next
                ' Uses the same purge as Accept, so the listed names are exactly the ones that can
                ' be erased.
                AcxDb.Purge(AcxIdS)
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Building List", AcxIdS.Count)
                For Each AcxId In AcxIdS
                    PrvTblR = AcxTr.GetObject(AcxId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    AppLst.Items.Add(PrvTblR.Name)
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                Next
                ' Appends the scan size, for example "Process IDs (12) Qualified" when 12 IDs
                ' survive the purge.
                LstFrm.Text = LstFrm.Text & " (" & AcxIdS.Count.ToString & ") Qualified"
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                ' Nothing was modified; the commit just ends the read transaction normally.
                AcxTr.Commit()
            End Using
            ScnRan = True : Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        Dim N As Integer = 0
        ' Checks every item, from index 0 to Count - 1.
        For N = 0 To AppLst.Items.Count - 1 Step 1 : AppLst.SetItemChecked(N, True) : Next
    End Sub
End Class
