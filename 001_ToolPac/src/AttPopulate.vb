Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Core
Public Class AttPopulate

    Private HndCol As New List(Of Long)                                             'list of drawing object handles
    Private ObjKey As String = "BlkAttPop"                                          'help system entry key

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Needs a file, a table and an earlier insert selection; otherwise the click does nothing
        ' and the form stays open.
        If SupExtStrings.IsValid(FilNam.Text) AndAlso SupExtStrings.IsValid(TblLst.Text) AndAlso HndCol.Count > 0 Then  'if selections made

            Me.Cursor = Cursors.WaitCursor                                          'load data from database
            ' Lets the wait cursor paint before the data load blocks the UI thread.
            DoEvents()
            Dim XlAry(,) As String = DbGetAllData(FilNam.Text, TblLst.Text)
            Me.Cursor = Cursors.Default
            DoEvents()

            ' Row 0 holds the field names, so an upper bound above 0 means at least one data row.
            ' With only a header row nothing is updated, but the form still closes.
            If XlAry.GetUpperBound(0) > 0 Then                                      'if data returned

                Dim RowMax As Integer = UBound(XlAry, 1)                            'get matrix boundaries
                Dim ColMax As Integer = UBound(XlAry, 2)
                Dim ColPtr As Short = -1                                            'initialize to table field not found
                For ColIdx As Short = CShort(0) To CShort(ColMax)                   'for each table field
                    ' Field names are matched case-insensitively because the lookup list holds
                    ' upper-cased attribute names.
                    If XlAry(0, ColIdx).ToUpper = AttLst.Text.ToUpper Then          'if match
                        ColPtr = ColIdx                                             'save pointer
                        Exit For                                                    'and jump out
                    End If
                Next
                If ColPtr > -1 Then                                                 'if field found

                    Dim Ix As Integer = 0                                           'initialize count
                    Dim Insert As New DsInsertX                                     'insert record data
                    For Each objhnd In HndCol                                       'for each insert
                        Dim Attrs As New Dictionary(Of String, String)              'get attributes 
                        If InsertGetX(objhnd, Insert, Attrs) AndAlso _
                           Insert.HasAtt AndAlso Attrs.ContainsKey(AttLst.Text) Then    'if att exists
                            Dim AttVal As String = Attrs(AttLst.Text).ToUpper     'set prospective value

                            ' Data starts at row 1 after the header. Only the first matching row
                            ' is applied, because of the Exit For below.
                            For RowIdx = 1 To RowMax                            'for each data row
                                If String.Equals(XlAry(RowIdx, ColPtr), AttVal, StringComparison.OrdinalIgnoreCase) Then    'if key is equal
                                    For ColIdx As Short = CShort(0) To CShort(ColMax)   'add table data to att set
                                        ' Only columns whose header names an attribute already on
                                        ' the insert are written; other columns are ignored.
                                        If Attrs.ContainsKey(XlAry(0, ColIdx).ToUpper) Then
                                            Attrs(XlAry(0, ColIdx).ToUpper) = XlAry(RowIdx, ColIdx)
                                        End If
                                    Next
                                    Dim NewIns As New DsInsertX                     'create new instance
                                    ZalvaVio.GenOther.InsertUpdateX(objhnd, NewIns, Attrs, True)      'and update attributes
                                    Exit For                                        'and jump out
                                End If
                            Next
                        End If
                        ' Counts every handle, including inserts that were skipped, so the bar
                        ' always ends at 100%.
                        Ix += 1                                                     'increment count
                        ' HndCol.Count is above zero here because of the check on entry. With 3
                        ' inserts the bar shows 33, 66, then 100.
                        Dim V As Object = Int(Ix / HndCol.Count * 100)              'set progress value
                        ProBar.Value = V                                            'update progress bar
                        ProLbl.Text = V.ToString & "%"                              'and percentage label
                        DoEvents()                                                  'allow user interaction
                    Next

                Else                                                                'else could not find field
                    MsgBox("Exteral Data Does Not Contain Key Field", vbOKOnly + vbExclamation, Text)
                End If

            End If

            ' Runs after any attempt, including a missing key field or an empty table, so the user
            ' must reopen the dialog to retry.
            Me.Close()
        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        If Debugger.IsAttached Then                                                 'if debug mode
            FilNam.Text = "E:\Drawing\AttrPopu.xls"
        End If
        Dim BlkNames As List(Of String) = BlockListX(False, True)                   'load external blocks
        If BlkNames IsNot Nothing Then                                              'if list returned
            BlkLst.Items.AddRange(BlkNames.ToArray)                                 'load box
        End If
        ' Called directly so the block list's enabled state matches the checkbox when the form
        ' opens.
        FltBlk_CheckedChanged(Nothing, Nothing)                                     'set defaults

    End Sub

    Private Sub Cancel_Click(sender As Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click

        Dim FilDia As New OpenFileDialog
        FilDia.Filter = DbExtFilter()                                               'set file filter
        FilDia.Title = "Select Data Source"                                         'with appropraiate titles
        If FilDia.ShowDialog = DialogResult.OK Then                                 'if file selected
            Me.FilNam.Text = FilDia.FileName                                        'accept file
        End If

    End Sub

    Private Sub FltBlk_CheckedChanged(sender As Object, e As EventArgs) Handles FltBlk.CheckedChanged

        BlkLst.Enabled = FltBlk.Checked                                             'enable list if checked

    End Sub

    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub SelObj_Click(sender As Object, e As EventArgs) Handles SelObj.Click

        ' The dialog is hidden so the user can pick in the drawing. Show at the end must always
        ' run to bring it back.
        Me.Hide()                                                                   'to make main screen visible
        Dim Flt() As Short = Nothing                                                'declare the AutoCAD selection filter array
        Dim Par() As String = Nothing                                               'declare the AutoCAD filter arguments array
        If FltBlk.Checked Then                                                      'if filtering inserts
            If SupExtStrings.IsValid(BlkLst.Text) Then                                            'and string is not empty
                ReDim Flt(2)                                                        'allocate filter arrays
                ReDim Par(2)
                ' Filter pairs use DXF group codes: 0 is entity type, 2 is block name, 66 is
                ' attributes-follow.
                Flt(0) = 0                                                          'type is 0 = INSERT
                Par(0) = "INSERT"
                Flt(1) = 2                                                          'name is 2 = BlockName
                Par(1) = BlkLst.Text
                Flt(2) = 66                                                         'attributes follow flag = 66
                Par(2) = 1                                                          'yes
            Else                                                                    'otherwise show error
                MsgBox("With filtering enabled, block name cannot be blank. ", vbOKOnly + vbExclamation, Text)
                Me.Show()                                                           'show main screen again
                Exit Sub
            End If
        Else                                                                        'else if not filtering blocks
            ReDim Flt(1)                                                            'allocate filter arrays
            ReDim Par(1)
            Flt(0) = 0                                                              'type is 0 = INSERT
            Par(0) = "INSERT"
            Flt(1) = 66                                                             'attributes follow flag = 66
            Par(1) = 1                                                              'yes
        End If
        ' Each selection replaces the previous handle list rather than adding to it.
        HndCol = PmtGetSelection("Select Inserts to Process", Flt, Par)             'invoke the user selection method and save to module level

        If HndCol.Count > 0 Then                                                    'if at least 1 object selected
            Dim Attnam As New Dictionary(Of String, String)                         'load attribute columns
            Dim Insert As New DsInsertX                                             'insert record data
            For Each ObjHnd In HndCol                                               'for each insert
                If InsertGetX(ObjHnd, Insert, Attnam) AndAlso Insert.HasAtt Then    'if att exists
                    For Each KeyVal As KeyValuePair(Of String, String) In Attnam
                        ' AttLst is not cleared here, so names from earlier selections remain.
                        ' Names are stored upper-cased, which makes the Contains test ignore case.
                        If Not AttLst.Items.Contains(KeyVal.Key.ToUpper) Then       'if col name is not in list
                            AttLst.Items.Add(KeyVal.Key.ToUpper)                    'add to list
                        End If
                    Next
                End If
            Next
            ' The list is sorted, so the alphabetically first name is preselected.
            If AttLst.Items.Count > 0 Then AttLst.SelectedIndex = 0                 'preselect first item
        End If

        Me.Show()                                                                   'show main screen again

    End Sub

    Private Sub TblRet_Click(sender As Object, e As System.EventArgs) Handles TblRet.Click

        If SupExtStrings.IsValid(FilNam.Text) Then                                                'if name present
            ' Cleared first so pressing Retrieve again does not duplicate table names.
            TblLst.Items.Clear()                                                    'clear list
            TblLst.Items.AddRange(DbGetTableList(FilNam.Text).ToArray)              'and load box
            If TblLst.Items.Count > 0 Then TblLst.SelectedIndex = 0                 'preset to first item
        Else                                                                        'else file name required
            MsgBox("Specify Filename First", vbOKOnly + vbExclamation, Text)
        End If

    End Sub

End Class
