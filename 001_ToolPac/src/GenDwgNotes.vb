''' <summary>
''' Lets the user edit drawing notes as four text columns in a grid, stored in the active drawing's
''' named objects dictionary. On load it first checks for an entry under the older dictionary name.
''' If that entry exists, it fills the grid from that single Xrecord and sets HadOld. Otherwise it
''' reads one keyed record per row from the newer name through GenOther. Accept writes every saved
''' row under the newer name, and erases the older Xrecord first when HadOld is set, so older data
''' is moved over once. The row and toolbar buttons pass the grid to SupExtDataGrid or SupExtEditor
''' helpers.
''' </summary>
Public Class GenDwgNotes

#Region "Constants and variables"

  '******************************************
  'Variables
  '******************************************
  Private HadOld As Boolean = False
  ''' <summary>
  ''' Key handed to ShowHelp to pick this dialog's help.
  ''' </summary>
  Private ObjKey As String = "GenDwgNot"

  '******************************************
  'Constants
  '******************************************
  Private Const OldDic As String = "DSTP_DWGNOTES10"
  Private Const NewDic As String = "DSTP_DWGNOTES20"

#End Region

#Region "Main routine"
  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
    If HadOld Then
      'Erase the old stuff
      With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using ThisTrans As Teigha.DatabaseServices.Transaction = .TransactionManager.StartTransaction
          Using NOD As Teigha.DatabaseServices.DBDictionary = CType(ThisTrans.GetObject(.NamedObjectsDictionaryId,
                                                                                       Teigha.DatabaseServices.OpenMode.ForWrite),
                                                                   Teigha.DatabaseServices.DBDictionary)
            ' Checking Contains first keeps GetAt from being asked for an absent entry, for
            ' example when it was erased on an earlier Accept.
            If NOD.Contains(OldDic) Then
              Using ThisRec As Teigha.DatabaseServices.Xrecord =
                  CType(ThisTrans.GetObject(NOD.GetAt(OldDic),
                                            Teigha.DatabaseServices.OpenMode.ForWrite),
                        Teigha.DatabaseServices.Xrecord)
                ThisRec.Erase()
              End Using
            End If
          End Using

          'Send the changes to the database
          ThisTrans.Commit()
        End Using
      End With
    End If

    'Save the new stuff
    GenOther.XRecordPurgeX(NewDic)
    ' Each array has four slots, indices 0 to 3, one per grid column, and every value is tagged
    ' 1001. The newer entry was purged just before, so rows deleted from the grid do not come
    ' back.
    Dim DataTypes(3) As Short
    Dim DataValues(3) As String
    ' The loop leaves out the last grid row. With RowCount 5, rows 0 to 3 are written.
    For CurRow As Integer = 0 To PrcGrd.RowCount - 2
      ' Pads the key to five digits, so row 7 becomes "00007" and keys of equal width compare in
      ' the same order as the row numbers.
      Dim MyKey As String = Format(CurRow, "00000")
      'Set up the rest of the row
      DataTypes(0) = 1001
      DataValues(0) = CType(PrcGrd.Item(0, CurRow).Value,
                            String)
      DataTypes(1) = 1001
      DataValues(1) = CType(PrcGrd.Item(1, CurRow).Value,
                            String)
      DataTypes(2) = 1001
      DataValues(2) = CType(PrcGrd.Item(2, CurRow).Value,
                            String)
      DataTypes(3) = 1001
      DataValues(3) = CType(PrcGrd.Item(3, CurRow).Value,
                            String)
      GenOther.XRecordSetX(NewDic, MyKey, DataTypes, DataValues)
    Next
    ' Cancel closes without writing anything, so only Accept changes the drawing.
    Me.Close()
  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit
    'Change the color to indicate change
    PrcGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
  End Sub
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    'Copy from the Xrecord into the grid
    ' ... Is there any older data?
    With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
      Using ThisTrans As Teigha.DatabaseServices.Transaction = .TransactionManager.StartTransaction
        Using NOD As Teigha.DatabaseServices.DBDictionary = CType(ThisTrans.GetObject(.NamedObjectsDictionaryId,
                                                                                     Teigha.DatabaseServices.OpenMode.ForRead),
                                                                 Teigha.DatabaseServices.DBDictionary)
          If NOD.Contains(OldDic) Then
            'There also is an older set of data
            Using ThisRec As Teigha.DatabaseServices.Xrecord =
                CType(ThisTrans.GetObject(NOD.GetAt(OldDic),
                                          Teigha.DatabaseServices.OpenMode.ForRead),
                      Teigha.DatabaseServices.Xrecord)
              ' In the older layout, code 300 is skipped, and code 301 starts a new row with its
              ' value in column 0. Any other code goes into column TypeCode - 301 of the current
              ' row, so 302 fills column 1 and 304 fills column 3. Values that come before any 301
              ' land in row 0.
              Dim ThisCol As Array = ThisRec.Data.AsArray
              If ThisCol.Length > 0 Then
                'Get the contents
                Dim Row As Integer = 0
                For Each Item As Object In ThisCol
                  Dim TotVal As Teigha.DatabaseServices.TypedValue = CType(Item, Teigha.DatabaseServices.TypedValue)
                  Select Case TotVal.TypeCode
                    Case 300
                      Continue For
                    Case 301
                      'This goes in the first column
                      Row = PrcGrd.Rows.Add(TotVal.Value)
                    Case Else
                      'Put the next data in the same row
                      PrcGrd.Item(TotVal.TypeCode - 301, Row).Value = TotVal.Value
                  End Select
                Next
              End If
            End Using
            ' HadOld is set even when the Xrecord holds no data, and then the newer entry is not
            ' read at all.
            HadOld = True
          End If
        End Using

        'No need to send anything to the database
      End Using
    End With

    'Use the new data
    If Not HadOld Then
      ' Each key read from the newer entry fills one grid row, in the order the keys are returned.
      Dim ThisColl As Collections.Generic.List(Of String) = GenOther.XRecordKeysX(NewDic)
      If ThisColl.Count > 0 Then
        Dim DataTypes() As Short = Nothing
        Dim DataValues() As Object = Nothing
        For Each XKey As String In ThisColl
          ' A key whose read fails adds no row.
          If GenOther.XRecordGetX(NewDic, XKey, DataTypes, DataValues) Then
            PrcGrd.Rows.Add(DataValues(0), DataValues(1), DataValues(2), DataValues(3))
          End If
        Next
      End If
    End If
  End Sub

  Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click
    SupExtDataGrid.RowAdd(PrcGrd)
    ' Focus goes back to the grid so typing can continue in it.
    PrcGrd.Focus()
  End Sub

  Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click
    'Delete a row
    SupExtDataGrid.RowDelete(PrcGrd)
  End Sub

  Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click
    SupExtDataGrid.RowInsert(PrcGrd)
  End Sub
  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    'Copy the grid contents to the clipboard
    System.Windows.Forms.Clipboard.SetDataObject(PrcGrd.GetClipboardContent)
  End Sub

  Private Sub TbrCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCut.Click
    'Cut the grid contents to the clipboard
    SupExtDataGrid.Cut(PrcGrd)
  End Sub

  Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    'Send the grid to a spreadsheet
    SupExtDataGrid.SendToExcel(PrcGrd, False)
  End Sub

  Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
    'Send the contents to the browser
    SupExtDataGrid.SendToBrowser(PrcGrd)
  End Sub

  Private Sub TbrPst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPst.Click
    'Paste Clipboard contents into the current cell
    SupExtDataGrid.Paste(PrcGrd)
  End Sub

  Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
    'Copy the contents into an AutoCAD table
    SupExtDataGrid.SendToTable(PrcGrd)
  End Sub
  Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    'Send the contents to a Word table
    SupExtDataGrid.SendToWord(PrcGrd, False)
  End Sub

  '************************************************
#End Region

End Class
