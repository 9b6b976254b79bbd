' Deletes registered application IDs that the active drawing no longer uses, from a dialog. Each
' path opens a transaction, gathers every valid ID in the RegApp table and lets Database.Purge
' narrow that collection to the unreferenced ones. In "all" mode every remaining ID is erased. In
' selection mode the remaining names are loaded into a checklist, and Accept erases only the
' checked ones. The dialog then closes and echoes the number deleted and the elapsed seconds.
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Imports IntelliCAD.Runtime
Imports IntelliCAD.Graphics
Imports IntelliCAD.EditorInput
Imports IntelliCAD.ApplicationServices

Imports AcadApp = IntelliCAD.ApplicationServices.Core.Application

''' <summary>Processing Code for Deleting of Unused AppIDs.</summary>
Public Class AppIdDelete

#Region " Declarations "

  ''' <summary>
  ''' True once the checklist holds the current scan, so switching back to selection mode does not
  ''' rescan. PrcAll_CheckedChanged resets it.
  ''' </summary>
  Private ScnRan As Boolean
  ''' <summary>
  ''' Key passed to ShowHelp to pick this command's help topic.
  ''' </summary>
  Private ObjKey As String = "GenAidDel"

#End Region

#Region " Form Events "

  Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
    Dim StrtTim As DateTime = Now()
    Dim AidDsc As Integer = 0
    If PrcAll.Checked = True Then
      ' Set Variable
      Dim ObjDbs As Database = AcadApp.DocumentManager.MdiActiveDocument.Database
      Using ObjTrn As Transaction = ObjDbs.TransactionManager.StartTransaction()
        ' Get List of Unused AppIDs
        Dim AidLst As ObjectIdCollection = New ObjectIdCollection
        Dim SymTbl As RegAppTable = ObjTrn.GetObject(ObjDbs.RegAppTableId, OpenMode.ForRead)
        For Each AidId As ObjectId In SymTbl
          If AidId.IsValid = True Then AidLst.Add(AidId)
        Next AidId
        ' Purge removes referenced IDs from the collection, so erasing must happen only after this
        ' call.
        ObjDbs.Purge(AidLst)
        ' Remove Unused AppIDs
        For Each AidId As ObjectId In AidLst
          ' Records come from a ForRead table, so each one is reopened for write before Erase.
          ObjTrn.GetObject(AidId, OpenMode.ForWrite).Erase()
          AidDsc += 1
        Next AidId
        ' Without Commit, disposing the transaction discards every erasure made above.
        ObjTrn.Commit()
      End Using
    Else
      ' Set Variable
      Dim ObjDbs As Database = AcadApp.DocumentManager.MdiActiveDocument.Database
      Using ObjTrn As Transaction = ObjDbs.TransactionManager.StartTransaction()
        ' Get List of Unused AppIDs
        Dim AidLst As ObjectIdCollection = New ObjectIdCollection
        Dim SymTbl As RegAppTable = ObjTrn.GetObject(ObjDbs.RegAppTableId, OpenMode.ForRead)
        For Each AidId As ObjectId In SymTbl
          If AidId.IsValid = True Then AidLst.Add(AidId)
        Next AidId
        ObjDbs.Purge(AidLst)
        ' Remove Unused AppIDs
        ProgressInit(ActEdt(), "Processing", AidLst.Count)
        For Each AidId As ObjectId In AidLst
          Dim AidRcd As RegAppTableRecord = ObjTrn.GetObject(AidId, OpenMode.ForRead)
          ' Finds the checkbox by matching the record name, so it relies on the list built in
          ' PrcSel_CheckedChanged holding each purged name.
          If AppLst.GetItemChecked(AppLst.Items.IndexOf(AidRcd.Name)) = True Then
            ' Switches the already-open record to write mode instead of fetching it again.
            AidRcd.UpgradeOpen()
            AidRcd.Erase()
            AidDsc += 1
          End If
          ProgressBump(ActEdt())
        Next AidId
        ProgressStop(ActEdt)
        ObjTrn.Commit()
      End Using
    End If
    ' The dialog closes before the report, so the timing includes the close.
    Me.Close()
    Dim StpTim As DateTime = Now()
    Dim ElpTim As TimeSpan = StpTim.Subtract(StrtTim)
    ' For example, 3 deletions in half a second echo "DS> 3 AppIDs Deleted, 0.500000 Seconds.".
    EchoString(ActEdt(), "DS> " & AidDsc.ToString & " AppIDs Deleted, " & ElpTim.TotalSeconds.ToString("0.000000") & " Seconds.", True)
  End Sub

  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub ClearAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClrAll.Click
    ' Unchecks every item, so Accept in selection mode then erases nothing.
    For X As Integer = 0 To AppLst.Items.Count - 1
      AppLst.SetItemChecked(X, False)
    Next X
  End Sub

  Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help.Click
    ShowHelp(ActEdt(), ObjKey)
  End Sub

  Private Sub PrcAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcAll.CheckedChanged
    ' Empties the checklist so stale names are not shown while it is disabled.
    AppLst.Items.Clear()
    AppLst.BackColor = Me.BackColor
    AppLst.Enabled = False
    SelAll.Enabled = False
    ClrAll.Enabled = False
    ' Forces a fresh scan the next time selection mode is chosen.
    ScnRan = False
    ' Restores the caption, because the scan appends a count to it.
    LstFrm.Text = "Process IDs"
  End Sub

  Private Sub PrcSel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcSel.CheckedChanged
    AppLst.BackColor = Color.White
    AppLst.Enabled = True
    SelAll.Enabled = True
    ClrAll.Enabled = True
    If ScnRan = False Then
      AppLst.Items.Clear()
      Cursor = Cursors.WaitCursor
      ' Lets the wait cursor and re-enabled controls repaint before the scan blocks the UI.
      DoEvents()
      '------------------------------------------------------------------- Select Records
      Dim ObjDbs As Database = AcadApp.DocumentManager.MdiActiveDocument.Database
      Using ObjTrn As Transaction = ObjDbs.TransactionManager.StartTransaction()
        ' Get List of Unused AppIDs
        Dim AidLst As ObjectIdCollection = New ObjectIdCollection
        Dim SymTbl As RegAppTable = ObjTrn.GetObject(ObjDbs.RegAppTableId, OpenMode.ForRead)
        For Each AidId As ObjectId In SymTbl
          If AidId.IsValid = True Then AidLst.Add(AidId)
        Next AidId
        ObjDbs.Purge(AidLst)
        ' Build List of Items
        ProgressInit(ActEdt(), "Building List", AidLst.Count)
        For Each AidId As ObjectId In AidLst
          Dim AidRcd As RegAppTableRecord = ObjTrn.GetObject(AidId, OpenMode.ForRead)
          AppLst.Items.Add(AidRcd.Name)
          ProgressBump(ActEdt())
        Next AidId
        ' For example, four unused IDs give "Process IDs (4) Qualified".
        LstFrm.Text += " (" & AidLst.Count.ToString & ") Qualified"
        ProgressStop(ActEdt)
        ' Only reads happen here, so the commit changes nothing in the drawing.
        ObjTrn.Commit()
      End Using
      ScnRan = True
      Cursor = Cursors.Default
    End If
  End Sub

  Private Sub SelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelAll.Click
    For X As Integer = 0 To AppLst.Items.Count - 1
      ' Checks every listed name, so Accept in selection mode erases the same set as "all" mode.
      AppLst.SetItemChecked(X, True)
    Next X
  End Sub

#End Region

End Class
