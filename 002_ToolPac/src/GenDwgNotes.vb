''' <summary>
''' Lets the user edit drawing notes as a four-column grid kept in the active drawing's named
''' objects dictionary. On load it reads the single Xrecord under OldDic if there is one and sets
''' HadOld. Otherwise it fills rows from the entries under NewDic, read through XRecordKeysX and
''' XRecordGetX. Accept writes the grid back under NewDic as one keyed entry per row, and erases the
''' OldDic Xrecord first when one was loaded, so the older layout is replaced on the first save. The
''' toolbar handlers pass the grid to SupExtDataGrid for row editing, clipboard and export.
''' </summary>
Public Class GenDwgNotes

  Private HadOld As Boolean = False
  Private ObjKey As String = "GenDwgNot"
  Private Const OldDic As String = "DSTP_DWGNOTES10"
  Private Const NewDic As String = "DSTP_DWGNOTES20"

  Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

    ' The old Xrecord is erased and committed in its own transaction before the NewDic helpers
    ' run, so a drawing never keeps both layouts after Accept.
    If HadOld = True Then
      Dim But As Teigha.DatabaseServices.Database
      But = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
      Using Trans As Teigha.DatabaseServices.Transaction = But.TransactionManager.StartTransaction
        Using NOD As Teigha.DatabaseServices.DBDictionary = Trans.GetObject(But.NamedObjectsDictionaryId, Teigha.DatabaseServices.OpenMode.ForWrite)
          If NOD.Contains(OldDic) = True Then
            Using Rec As Teigha.DatabaseServices.Xrecord = Trans.GetObject(NOD.GetAt(OldDic), Teigha.DatabaseServices.OpenMode.ForWrite)
              Rec.Erase()
            End Using
          End If
        End Using
        Trans.Commit()
      End Using
    End If
    ' NewDic is purged before the rows are rewritten from key 00000 upward, so the stored entries
    ' follow the grid's current row count.
    XRecordPurgeX(NewDic)
    ' These four-slot arrays are reused for every row, and each slot is overwritten before it is
    ' written.
    Dim GrpC(3) As Int16
    Dim Valu(3) As String
    ' The loop stops one row short of RowCount, so the grid's last row is not saved.
    For Ind = 0 To PrcGrd.RowCount - 2
      ' Zero padding keeps string order equal to row order, so row 12 gives key 00012, which sorts
      ' after 00009.
      Dim Key As String = Format(Ind, "00000")
      GrpC(0) = 1001
      Valu(0) = PrcGrd.Item(0, Ind).Value
      GrpC(1) = 1001
      Valu(1) = PrcGrd.Item(1, Ind).Value
      GrpC(2) = 1001
      Valu(2) = PrcGrd.Item(2, Ind).Value
      GrpC(3) = 1001
      Valu(3) = PrcGrd.Item(3, Ind).Value
      XRecordSetX(NewDic, Key, GrpC, Valu)
    Next
    Me.Close()
  End Sub

  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' An edited cell is shown in red to mark it as changed in this session.
  ''' </summary>
  Private Sub CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
    PrcGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim But As Teigha.DatabaseServices.Database
    But = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
    Using Trans As Teigha.DatabaseServices.Transaction = But.TransactionManager.StartTransaction
      Using NOD As Teigha.DatabaseServices.DBDictionary = Trans.GetObject(But.NamedObjectsDictionaryId, Teigha.DatabaseServices.OpenMode.ForRead)
        If NOD.Contains(OldDic) = True Then
          Using Rec As Teigha.DatabaseServices.Xrecord = Trans.GetObject(NOD.GetAt(OldDic), Teigha.DatabaseServices.OpenMode.ForRead)
            ' The old record is a flat list of typed values in which code 301 starts a row and
            ' higher codes fill later columns of that row.
            Dim Ary As Array = Rec.Data.AsArray
            If Ary.Length > 0 Then
              Dim Row As Int32 = 0
              For Each Itm As Teigha.DatabaseServices.TypedValue In Ary
                Select Case Itm.TypeCode
                  ' Code 300 entries carry nothing for the grid and are skipped.
                  Case 300
                  Case 301
                    Row = PrcGrd.Rows.Add(Itm.Value)
                  Case Else
                    ' The column is the code minus 301, so codes 302, 303 and 304 land in columns
                    ' 1, 2 and 3 of the row last started by a 301.
                    PrcGrd.Item(Itm.TypeCode - 301, Row).Value = Itm.Value
                End Select
              Next
            End If
          End Using
          ' HadOld is set even when the record holds no values, so Accept still erases it.
          HadOld = True
        End If
      End Using
    End Using
    ' NewDic entries are read only when no old record exists, so the old record takes precedence.
    If HadOld = False Then
      Dim Keys As Collections.Generic.List(Of String) = XRecordKeysX(NewDic)
      If Keys.Count > 0 Then
        Dim GrpC() As Int16 = Nothing
        Dim Valu() As Object = Nothing
        For Each Ky As String In Keys
          If XRecordGetX(NewDic, Ky, GrpC, Valu) = True Then
            ' The first four values of each entry become one row, in key order.
            PrcGrd.Rows.Add(Valu(0), Valu(1), Valu(2), Valu(3))
          End If
        Next
      End If
    End If
  End Sub

  Private Sub RowAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowAdd.Click
    SupExtDataGrid.RowAdd(PrcGrd)
    PrcGrd.Focus()
  End Sub

  Private Sub RowDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowDel.Click
    SupExtDataGrid.RowDelete(PrcGrd)
  End Sub

  Private Sub RowIns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RowIns.Click
    SupExtDataGrid.RowInsert(PrcGrd)
  End Sub

  Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
    ' ObjKey selects this form's help topic.
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    Clipboard.SetDataObject(PrcGrd.GetClipboardContent)
  End Sub

  Private Sub TbrCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCut.Click
    SupExtDataGrid.Cut(PrcGrd)
  End Sub

  Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    SupExtDataGrid.SendToExcel(PrcGrd, False)
  End Sub

  Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
    SupExtDataGrid.SendToBrowser(PrcGrd)
  End Sub

  Private Sub TbrPst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPst.Click
    SupExtDataGrid.Paste(PrcGrd)
  End Sub

  Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
    SupExtDataGrid.SendToTable(PrcGrd)
  End Sub

  Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    SupExtDataGrid.SendToWord(PrcGrd, False)
  End Sub

End Class
