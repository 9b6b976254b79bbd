' Loads an image, shows its metadata property items as editable text in a grid, and writes the
' edited items back to a file of the user's choice. TbrLod_Click copies the file into the working
' bitmap WrkImg, decodes each item's bytes by its type code into text, and tags each grid row with
' the item id. Editing a value or adding a field turns its value cell red, and TbrSav_Click
' re-encodes only the red cells into WrkImg before saving. The tag table PrpTbl is read from an
' XML file in MainForm_Load, extended while images load, and written back on close. A list of tag
' names that are not yet in the image feeds the add and delete handlers.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions

Public Class ImgExifEditor

  ''' <summary>
  ''' Path of the last loaded or saved image; the save dialog starts from it and the backup name is
  ''' derived from it.
  ''' </summary>
  Dim CurFil As String = ""
  Dim XmlFil As String = ""
  ''' <summary>
  ''' True while TbrLod_Click rebuilds the grid, so RowEnter does not look up descriptions for rows
  ''' that are still being filled.
  ''' </summary>
  Dim LodAct As Boolean = False
  ''' <summary>
  ''' Editable copy of the loaded image that owns the property items being edited; it is replaced on
  ''' each load and disposed on close.
  ''' </summary>
  Dim WrkImg As Bitmap = Nothing
  ''' <summary>
  ''' Tag table with one row per known id, holding NAME, ID, TYPE, COUNT, DEFAULT and DESCRIPTION;
  ''' lookups by name or id use only a single match.
  ''' </summary>
  Dim PrpTbl As DataTable = Nothing
  ''' <summary>
  ''' Key under which the form's settings are stored in the registry and its help topic is found.
  ''' </summary>
  Dim ObjKey As String = "ImgExiEdt"
  Dim TitTxt As String = My.Application.Info.ProductName + " Exif Editor"

#Region "Event Procedures"

  Private Sub AddPan_Click(sender As System.Object, e As System.EventArgs) Handles AddPan.Click

    SplCon.Panel2Collapsed = Not (AddPan.Checked)

  End Sub

  ''' <summary>
  ''' Adds each selected tag name that has exactly one table row as a new, zero-filled item on
  ''' WrkImg. It also adds a red grid row showing the table's DEFAULT text, so the next save encodes
  ''' that text into the item. Names with no match or several matches stay in the list unchanged.
  ''' </summary>
  Private Sub FldAdd_Click(sender As Object, e As EventArgs) Handles FldAdd.Click

    If (FldLst.SelectedItems.Count > 0) Then

      Dim RemLst As New List(Of String)

      For Each FldStr As String In FldLst.SelectedItems

        Dim RowCol() As DataRow = PrpTbl.Select("NAME='" & FldStr & "'")

        If (RowCol.Length = 1) Then

          Dim TbRow As DataRow = RowCol(0)
          ' PropertyItem has no public constructor, so a new instance is made through its
          ' non-public parameterless constructor found by reflection.
          Dim PrpCon As ConstructorInfo = GetType(PropertyItem).GetConstructor(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic,
                                                                               Nothing, New Type() {}, Nothing)
          Dim PrpItm As PropertyItem = PrpCon.Invoke(Nothing)

          PrpItm.Id = CInt(TbRow("ID"))
          PrpItm.Len = CInt(TbRow("COUNT"))
          PrpItm.Type = CShort(TbRow("TYPE"))

          ' COUNT from the table sets the byte length; a COUNT of zero gives an empty array.
          Dim bary(0 To PrpItm.Len - 1) As Byte
          PrpItm.Value = bary
          WrkImg.SetPropertyItem(PrpItm)

          Dim txt As String = FldStr + " (" + PrpItm.Type.ToString("00") + ")"
          Dim dft As String = TbRow("DEFAULT").ToString()
          Dim row As Integer = PrcGrd.Rows.Add(New Object() {txt, dft})

          ' The name tag lets a deleted row return its name to the field list, and the row tag
          ' holds the id that the save step uses to find the item.
          PrcGrd(0, row).Tag = FldStr
          PrcGrd(1, row).Style.ForeColor = Color.Red
          PrcGrd.Rows(row).Tag = PrpItm.Id

          RemLst.Add(FldStr)

        End If

      Next

      '** Removing Any Added Fields
      For Each ElmStr As String In RemLst

        FldLst.Items.Remove(ElmStr)

      Next

      PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

    Else

      MsgBox("Nothing Selected", MsgBoxStyle.Information, "Exif Editor")

    End If

  End Sub

  ''' <summary>
  ''' Replaces the current selection with exactly those field names that start with "Gps".
  ''' </summary>
  Private Sub FldGps_Click(sender As Object, e As EventArgs) Handles FldGps.Click

    '** Selecting All GPS Field Items
    For Index As Integer = 0 To FldLst.Items.Count - 1

      If (FldLst.Items(Index).ToString.StartsWith("Gps")) Then

        FldLst.SetSelected(Index, True)

      Else

        FldLst.SetSelected(Index, False)

      End If

    Next

  End Sub

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    ' Works for any focused control because MainForm_Load turns on KeyPreview.
    If (e.KeyCode = Keys.Escape) Then

      Call Me.Close()

    End If

  End Sub

  ''' <summary>
  ''' Stores both checkbox states and releases the working bitmap before the tag table is saved.
  ''' </summary>
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    Call RegPutValue("ToolPac", ObjKey, "AddPan", AddPan.Checked)
    Call RegPutValue("ToolPac", ObjKey, "MakBak", MakBak.Checked)

    If (WrkImg IsNot Nothing) Then

      Call WrkImg.Dispose()

    End If

    ' The table keeps the rows added or updated while loading. Any failure is swallowed so closing
    ' is never blocked.
    Try

      Call PrpTbl.WriteXml(XmlFil)

    Catch ex As Exception

    End Try

  End Sub

  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' Both options default to checked when no stored value exists.
    AddPan.Checked = RegGetValue("ToolPac", ObjKey, "AddPan", True)
    MakBak.Checked = RegGetValue("ToolPac", ObjKey, "MakBak", True)

    SplCon.Panel2Collapsed = Not (AddPan.Checked)

    Me.KeyPreview = True

    Text = TitTxt
    XmlFil = My.Application.Info.DirectoryPath + "/Data/propitems.xml"

    PrpTbl = New DataTable

    ' The columns are declared before ReadXml so the values load with these types. TableName
    ' must match the element names in the file. Without the file the table stays empty.
    PrpTbl.Columns.Add("NAME", GetType(String))
    PrpTbl.Columns.Add("ID", GetType(Integer))
    PrpTbl.Columns.Add("TYPE", GetType(Integer))
    PrpTbl.Columns.Add("COUNT", GetType(Integer))
    PrpTbl.Columns.Add("DEFAULT", GetType(String))
    PrpTbl.Columns.Add("DESCRIPTION", GetType(String))

    PrpTbl.TableName = "TagInfo"

    If (File.Exists(XmlFil)) Then

      Call DoEvents()

      Call PrpTbl.ReadXml(XmlFil)

    End If

  End Sub

  ''' <summary>
  ''' Any finished edit marks the cell red, even when the value is unchanged, so the save step
  ''' re-encodes it.
  ''' </summary>
  Private Sub PrpGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

    Dim gc As DataGridViewCell = PrcGrd(e.ColumnIndex, e.RowIndex)

    gc.Style.ForeColor = Color.Red

  End Sub

  Private Sub PrpGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged

    ' Commits the edit right away so the cell value is current before focus leaves the cell.
    If (PrcGrd.IsCurrentCellDirty) Then

      Call PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)

    End If

  End Sub

  Private Sub PrpGrd_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PrcGrd.RowEnter

    If (LodAct = False) Then

      Dim RowIdx As Integer = e.RowIndex
      Dim PrpId As Integer = CInt(PrcGrd.Rows(RowIdx).Tag)
      Dim RowCol() As DataRow = PrpTbl.Select("ID=" + PrpId.ToString)

      If (RowCol.Length = 1) Then

        Dim TbRow As DataRow = RowCol(0)

        ' The table text uses "\P" as a line-break marker, which is shown as a real line break in
        ' the status label.
        StaLab.Text = TbRow("DESCRIPTION").ToString().Replace("\P", vbCrLf)

      End If

    End If

  End Sub

  ''' <summary>
  ''' Deleting a row removes the item from WrkImg at once rather than at save time, and puts its
  ''' name back in the field list without duplicating it.
  ''' </summary>
  Private Sub PrpGrd_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles PrcGrd.UserDeletingRow

    Dim PrpId As Integer = CInt(e.Row.Tag)

    WrkImg.RemovePropertyItem(PrpId)

    '** Inserting Removed Field
    Dim FldStr As String = CStr(e.Row.Cells(0).Tag)

    If (Not (FldLst.Items.Contains(FldStr))) Then

      FldLst.Items.Add(FldStr)

    End If

  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

    Call ShowHelp(ActEdt, ObjKey)

  End Sub

  ''' <summary>
  ''' Converts a degrees/minutes/seconds entry into decimal degrees with Dms2DD and puts the result
  ''' into the current row's value cell, marked red so the next save writes it.
  ''' </summary>
  Private Sub TbrCal_Click(sender As Object, e As EventArgs) Handles TbrCal.Click

    Dim InpTxt As String = ""

    InpTxt += "Instructions:" + vbCrLf + vbCrLf
    InpTxt += "Enter the degree, minute and second values into" + vbCrLf
    InpTxt += "the edit field below.  If there are no decimal" + vbCrLf
    InpTxt += "seconds, remove the trailing '.ss' text." + vbCrLf

    Dim InpStr As String = InputWindow(InpTxt, "Degree Decimal Conversion", "DD°MM'SS.ss""")

    If (SupExtStrings.IsValid(InpStr) AndAlso PrcGrd.CurrentCell IsNot Nothing) Then

      Dim DecDec As Double = Dms2DD(InpStr)

      PrcGrd(1, PrcGrd.CurrentCell.RowIndex).Value = DecDec.ToString
      PrcGrd(1, PrcGrd.CurrentCell.RowIndex).Style.ForeColor = Color.Red
      PrcGrd.EndEdit()

    End If

  End Sub

  Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click

    Call SupExtDataGrid.Copy(PrcGrd)

  End Sub

  Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click

    Call SupExtDataGrid.SendToExcel(PrcGrd, False)

  End Sub

  Private Sub TbrExp_Click(sender As Object, e As EventArgs) Handles TbrExp.Click

    Call SendToFile(PrcGrd)

  End Sub

  ''' <summary>
  ''' Loading rebuilds the field list, the working bitmap, the preview, the file details and the
  ''' grid, in that order. It also brings the tag table up to date with the ids and sizes found in
  ''' the image.
  ''' </summary>
  Private Sub TbrLod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrLod.Click

    Using FilDlg As New OpenFileDialog

      FilDlg.Filter = "All Supported Formats|*.jpg;*.tif;*.png|" +
        "Joint Photographic Experts Group (*.jpg)|*.jpg|" +
        "Portable Network Graphics (*.png)|*.png|" +
        "Tagged Image File (*.tif)|*.tif"

      FilDlg.Title = "Select Image File"

      If (FilDlg.ShowDialog = System.Windows.Forms.DialogResult.OK) Then

        LodAct = True

        FldLst.Items.Clear()

        For Each TbRow As DataRow In PrpTbl.Rows

          Dim GrpStr As String = CStr(TbRow("NAME"))

          ' Names that are only numbers come from rows the loader added for unknown ids, so they
          ' are not offered as addable fields.
          If (Not (IsNumeric(GrpStr))) Then

            FldLst.Items.Add(GrpStr)

          End If
        Next

        CurFil = FilDlg.FileName

        ' Each property item is copied onto the working copy so the edits and the save keep them.
        ' Disposing the original at the end of the block releases the file so it can later be
        ' overwritten.
        Using OrgImg As New Bitmap(CurFil)

          SngFmt.Text = OrgImg.PixelFormat.ToString
          If (WrkImg IsNot Nothing) Then WrkImg.Dispose()
          WrkImg = New Bitmap(OrgImg)

          For Each PrpItm As PropertyItem In OrgImg.PropertyItems()

            WrkImg.SetPropertyItem(PrpItm)

          Next

        End Using

        ' The preview gets its own clone, and the previous preview image is disposed only after it
        ' has been replaced.
        Dim OldPre As Image = SngPre.Image
        SngPre.Image = WrkImg.Clone
        If (OldPre IsNot Nothing) Then OldPre.Dispose()
        Call DoEvents()

        SngNam.Text = Path.GetFileName(CurFil)
        ' The size is shown in kilobytes; for example, 2048 bytes gives "2kb".
        SngSiz.Text = Format(FileLen(CurFil) / 1024.0, "0kb")

        SngDim.Text = WrkImg.Width.ToString + "x" + WrkImg.Height.ToString

        PrcGrd.SuspendLayout()
        PrcGrd.Rows.Clear()

        FldLst.SuspendLayout()

        For Each PrpItm As PropertyItem In WrkImg.PropertyItems()

          '** Step One:  Gets Properties Name
          Dim PrpNme As String = "???"
          Dim RowCol() As DataRow = PrpTbl.Select("ID='" + CStr(PrpItm.Id) + "'")

          If (RowCol.Length = 1) Then

            Dim TbRow As DataRow = RowCol(0)

            PrpNme = CStr(TbRow("NAME"))

          Else

            PrpNme = "Unknown ID:" + CStr(PrpItm.Id)

          End If

          '** Step Two:  Gets Properties Value
          Dim PrpVal As String = ""
          Dim UseNme As Boolean = False

          Select Case PrpItm.Type

            Case 1

              '** Type 1 - Byte Array
              For BytSub As Int16 = 0 To CShort(PrpItm.Len - 1)

                '** Concatenating
                PrpVal = PrpVal & IIf(SupExtStrings.IsValid(PrpVal), ".", "") & PrpItm.Value(BytSub).ToString

              Next

            Case 2

              '** Type 2 - String (Null Terminated)
              PrpVal = [Encoding].ASCII.GetString(PrpItm.Value).Trim(ControlChars.NullChar)

            Case 3

              '** Type 3 - Short (Two Bytes)
              Dim ShtVal As UShort

              ' Each pair of bytes is read with BitConverter in machine byte order and the values
              ' are joined with commas. For example, a 4-byte value of {1,0,2,0} reads as "1,2" on
              ' a little-endian machine.
              For ShtSub As Integer = 0 To PrpItm.Len - 1 Step 2

                ShtVal = BitConverter.ToUInt16(PrpItm.Value, ShtSub)

                '** Concatenating
                PrpVal += IIf(SupExtStrings.IsValid(PrpVal), ",", "") + ShtVal.ToString

              Next

            Case 4

              '** Type 4 - Integer (4 Bytes)
              Dim IntVal As Integer

              For IntSub As Integer = 0 To PrpItm.Len - 1 Step 4

                IntVal = BitConverter.ToInt32(PrpItm.Value, IntSub)

                '** Concatenating
                PrpVal += IIf(SupExtStrings.IsValid(PrpVal), ",", "") + IntVal.ToString

              Next

            Case 5

              '** Type 5 - Rationals (2 Integers [8 Bytes Total]) Unsigned
              Dim Rationals = RationalDoubles(PrpItm.Value)

              Select Case Rationals.Count

                Case 1

                  '** Single Value Only
                  Dim SngVal As Double = Rationals(0)

                  PrpVal = SngVal.ToString

                Case 3

                  '** DD Format
                  Dim Dbl = Rationals(0) + Rationals(1) / 60 + Rationals(2) / 3600

                  PrpVal = Dbl.ToString

                Case Else

                  '** Not Implemented

              End Select

            Case 7

              '** Type 7 - Undefined Byte Array
              If (PrpItm.Len > 0) Then

                PrpVal = [Encoding].ASCII.GetString(PrpItm.Value).Trim(ControlChars.NullChar)
                ' After trimming nulls, only letters, digits, spaces and hyphens are kept.
                PrpVal = Regex.Replace(PrpVal, "[^a-zA-Z0-9 -]", "")

              End If

            Case 9

              '** Type 9 - Long [4 Bytes] (*not implemented)
              UseNme = True

            Case 10

              '** Type 10 - Rational [8 Bytes (2 Longs)] Signed
              Dim Rationals = RationalDoubles(PrpItm.Value)

              Select Case Rationals.Count

                Case 1

                  '** Single Value Only
                  Dim SngVal As Double = Rationals(0)

                  PrpVal = SngVal.ToString

                Case 3

                  '** DD Format
                  Dim Dbl = Rationals(0) + Rationals(1) / 60 + Rationals(2) / 3600

                  PrpVal = Dbl.ToString

                Case Else

                  '** Not Implemented

              End Select

            Case 12

              '** Type 12 - IFD [8 Byte floats (4 IEEE single precision 754-1985)] Little Endian
              Dim Decimals As List(Of Double) = ByteArrayToDoubles(PrpItm.Value)

              For Each FltDec As Double In Decimals

                '** Concatenating
                PrpVal = PrpVal & IIf(SupExtStrings.IsValid(PrpVal), ",", "") & FltDec.ToString

              Next

          End Select

          '** Step Three:  Appends Information To DataGrid
          Dim rowIdx As Integer = PrcGrd.Rows.Add(New Object() {CStr(PrpNme.Trim() + " (" + PrpItm.Type.ToString("00") + ")"), CStr(PrpVal.Trim())})

          PrcGrd(0, rowIdx).Tag = PrpNme
          PrcGrd.Rows(rowIdx).Tag = PrpItm.Id

          If (UseNme) Then

            PrcGrd(1, rowIdx).ReadOnly = True
            PrcGrd(1, rowIdx).Style.BackColor = Color.FromArgb(255, 224, 224, 224)

          End If

          '** Step Four:  Checks Goto TagInfo Table Exists
          RowCol = PrpTbl.Select("ID=" + PrpItm.Id.ToString)

          If (RowCol.Length = 0) Then

            '** ADDING Row Info Does NOT Exist, Insert
            Dim TbRow As DataRow = PrpTbl.Rows.Add()

            TbRow("NAME") = PrpItm.Id
            TbRow("ID") = PrpItm.Id
            TbRow("TYPE") = PrpItm.Type
            TbRow("COUNT") = PrpItm.Len
            TbRow("DESCRIPTION") = "Added " & Now.ToString

          ElseIf (RowCol.Length = 1) Then

            '** UPDATING Row Info Does Exist
            Dim TbRow As DataRow = RowCol(0)

            TbRow("TYPE") = PrpItm.Type
            TbRow("COUNT") = PrpItm.Len

          End If

          '** Step Five:  Removes Added Label From Avail List
          If (FldLst.Items.Contains(PrpNme)) Then

            FldLst.Items.Remove(PrpNme)

          End If

        Next

        PrcGrd.Sort(PrcGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        ' Clearing the current cell leaves no row selected after the sort.
        PrcGrd.CurrentCell = Nothing
        PrcGrd.ResumeLayout()

        FldLst.ResumeLayout()

        FldBar.Enabled = True
        FldFrm.Enabled = True
        TbrSav.Enabled = True

        Text = TitTxt & " [" & CurFil & "]"

        LodAct = False

      End If
    End Using

  End Sub

  Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click

    Call SupExtDataGrid.SendToBrowser(PrcGrd)

  End Sub

  ''' <summary>
  ''' Saving only re-encodes value cells that are red. Each one is turned back into bytes according
  ''' to the item's type, and the item is replaced on WrkImg. The whole bitmap is then written to
  ''' the chosen path, after an optional backup of any file already there.
  ''' </summary>
  Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click

    Using FilDlg As New SaveFileDialog

      FilDlg.Filter = "All Supported Formats|*.jpg;*.tif;*.png|" +
        "Joint Photographic Experts Group (*.jpg)|*.jpg|" +
        "Portable Network Graphics (*.png)|*.png|" +
        "Tagged Image File (*.tif)|*.tif"

      FilDlg.Title = "Select Image File"
      FilDlg.FileName = CurFil

      '** Step One:  Change Dialog Settings If In Debug Mode
      If (System.Diagnostics.Debugger.IsAttached) Then

        ' With a debugger attached the overwrite prompt is skipped.
        FilDlg.OverwritePrompt = False

      End If

      If (FilDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

        '** Step Two:  Cache File Name
        CurFil = FilDlg.FileName

        '** Step Three:  Updates Row Information
        For RowIdx As Integer = 0 To PrcGrd.RowCount - 1

          Dim gc As DataGridViewCell = PrcGrd(1, RowIdx)

          If (gc.Style.ForeColor = Color.Red) Then

            Dim PrpId As Integer = CInt(PrcGrd.Rows(RowIdx).Tag)
            Dim PrpItm As PropertyItem = WrkImg.GetPropertyItem(PrpId)
            Dim PrpNme As String = CStr(PrcGrd(0, RowIdx).Value)
            Dim PrpVal As String = CStr(PrcGrd(1, RowIdx).Value)

            Select Case PrpItm.Type

              Case 1

                '** BYTE Format
                Dim StrLst() As String = PrpVal.Split(New Char() {"."c}, StringSplitOptions.RemoveEmptyEntries)
                Dim NewVal(0 To StrLst.Length - 1) As Byte

                For ByteSub As Integer = 0 To StrLst.Length - 1

                  NewVal(ByteSub) = CByte(StrLst(ByteSub))

                Next

                PrpItm.Value = NewVal
                PrpItm.Len = PrpItm.Value.Length
                WrkImg.SetPropertyItem(PrpItm)

              Case 2

                '** ASCII String (NULL ENDED)
                PrpItm.Value = System.Text.Encoding.ASCII.GetBytes(PrpVal & ControlChars.NullChar)
                PrpItm.Len = PrpItm.Value.Length
                WrkImg.SetPropertyItem(PrpItm)

              Case 3

                '** SHORTS (MAX VALUE 65535 [2 BYTES])
                Dim ShtLst As List(Of String) = PrpVal.Split(New Char() {","c}).ToList
                ' Each comma-separated value fills two bytes, so "1,2" becomes a 4-byte value; the
                ' string-to-UShort assignment relies on implicit conversion.
                Dim ByteArray(0 To ShtLst.Count * 2 - 1) As Byte

                For ShtSub As Integer = 0 To ShtLst.Count - 1

                  Dim SubIdx As Integer = ShtSub * 2
                  Dim ShtVal As UShort = ShtLst(ShtSub)

                  Array.Copy(BitConverter.GetBytes(ShtVal), 0, ByteArray, SubIdx, 2)

                Next

                PrpItm.Value = ByteArray
                PrpItm.Len = PrpItm.Value.Length
                WrkImg.SetPropertyItem(PrpItm)

              Case 4

                '** INTEGERS (MAX VALUE 4,294,967,295 [4 BYTES])
                Dim IntLst As List(Of String) = PrpVal.Split(New Char() {","c}).ToList
                ' Each comma-separated value is converted to an unsigned 32-bit integer and fills
                ' four bytes.
                Dim ByteArray(0 To IntLst.Count * 4 - 1) As Byte

                For IntSub As Integer = 0 To IntLst.Count - 1

                  Dim SubIdx As Integer = IntSub * 4
                  Dim IntVal As UInteger = IntLst(IntSub)

                  Array.Copy(BitConverter.GetBytes(IntVal), 0, ByteArray, SubIdx, 4)

                Next

                PrpItm.Value = ByteArray
                PrpItm.Len = PrpItm.Value.Length
                WrkImg.SetPropertyItem(PrpItm)

              Case 5

                '** Tag Type 5 [8 Bytes (2 Longs)] FL FL:[4 Bytes Numerator Long][4 Bytes Denominator Long]
                Select Case PrpItm.Id

                  ' For ids 2, 4 and 7, the decimal text is split into three rationals: degrees
                  ' over 1, minutes over 1 and seconds times 100 over 100. For example, 40.5 gives
                  ' 40/1, 30/1 and 0/100. The sign is dropped by Math.Abs.
                  Case 2, 4, 7

                    '** DD-MM-SS.ss as XX YY ZZ
                    Dim DblFlt As Double = CDbl(PrpVal)
                    Dim AbsVal As Double = Math.Abs(DblFlt)
                    Dim DegNum As Double = Math.Truncate(AbsVal)

                    AbsVal = (AbsVal - DegNum) * 60
                    Dim MinNum As Double = Math.Truncate(AbsVal)

                    AbsVal = (AbsVal - MinNum) * 60
                    Dim SecNum As Double = AbsVal

                    Dim ByteArray(0 To 24) As Byte

                    Array.Copy(BitConverter.GetBytes(CInt32(DegNum)), 0, ByteArray, 0, 4)
                    Array.Copy(BitConverter.GetBytes(CInt32(1)), 0, ByteArray, 4, 4)

                    Array.Copy(BitConverter.GetBytes(CInt32(MinNum)), 0, ByteArray, 8, 4)
                    Array.Copy(BitConverter.GetBytes(CInt32(1)), 0, ByteArray, 12, 4)

                    Array.Copy(BitConverter.GetBytes(CInt32(SecNum * 100)), 0, ByteArray, 16, 4)
                    Array.Copy(BitConverter.GetBytes(CInt32(100)), 0, ByteArray, 20, 4)

                    PrpItm.Value = ByteArray
                    WrkImg.SetPropertyItem(PrpItm)

                  Case Else

                    '** DPI X & Y (Two Unsigned 32-Bit Integers As FL:FL)
                    Dim ByteSiz As Integer = PrpItm.Value.Length

                    Select Case ByteSiz

                      Case 8

                        Dim ByteArray(0 To 7) As Byte
                        Dim TmpDeno As Integer
                        Dim TmpNume As Integer

                        If (PrpVal <> "NaN") Then

                          Call RationalEstimate(CDbl(PrpVal), TmpNume, TmpDeno)

                          Array.Copy(BitConverter.GetBytes(CInt32(TmpNume)), 0, ByteArray, 0, 4)
                          Array.Copy(BitConverter.GetBytes(CInt32(TmpDeno)), 0, ByteArray, 4, 4)

                        End If

                        If (TmpNume <> 0 AndAlso TmpDeno <> 0) Then

                          PrpItm.Value = ByteArray
                          WrkImg.SetPropertyItem(PrpItm)

                        End If

                    End Select

                End Select

              Case 7

                '*Type 7 Byte Array
                Dim StrVal As String = PrpVal & ControlChars.NullChar
                ' Each character's code becomes one byte, with a terminating null added at the
                ' end.
                Dim NewVal(0 To StrVal.Length - 1) As Byte

                For ByteSub As Integer = 0 To StrVal.Length - 1

                  NewVal(ByteSub) = CByte(Asc(StrVal.Substring(ByteSub, 1)))

                Next

                PrpItm.Value = NewVal
                PrpItm.Len = PrpItm.Value.Length
                WrkImg.SetPropertyItem(PrpItm)

              Case 9

                '** Type 9 - Long [4 Bytes]
                '** NOT IMPLEMENTED

              Case 10

                '** Tag Type 10 [8 Bytes (2 Longs)] -Rational- [Four byte numerator (N) followed by a four byte denominator (D)]
                Dim ValLen As Integer = PrpItm.Value.Length

                Select Case ValLen

                  Case 8

                    Dim ByteArray(0 To 7) As Byte
                    Dim TmpDeno As Integer
                    Dim TmpNume As Integer

                    If (PrpVal <> "NaN") Then

                      Call RationalEstimate(CDbl(PrpVal), TmpDeno, TmpNume)

                      Array.Copy(BitConverter.GetBytes(CInt32(TmpDeno)), 0, ByteArray, 0, 4)
                      Array.Copy(BitConverter.GetBytes(CInt32(TmpNume)), 0, ByteArray, 4, 4)

                    End If

                    If (TmpDeno <> 0 AndAlso TmpNume <> 0) Then

                      PrpItm.Value = ByteArray
                      WrkImg.SetPropertyItem(PrpItm)

                    End If

                  Case Else

                    Call EchoString(ActEdt, "DS> Error: Type (10) Array Encountered, Contact AlreMex !!!", True)

                End Select

              Case 12

                '** Type 12 - IFD [8 Byte floats (4 IEEE single precision 754-1985)] Little Endian
                '** NOT IMPLEMENTED

            End Select

            '** Step Four:  Indicates Field As Saved Value
            PrcGrd(1, RowIdx).Style.ForeColor = SystemColors.ControlText

          End If

        Next

        '** Step Five:  Backups Original File
        If (MakBak.Checked = True AndAlso File.Exists(CurFil)) Then

          Dim BakFil As String = CurFil.Substring(0, Len(CurFil) - 3) & "bak"

          File.Delete(BakFil)
          File.Copy(CurFil, BakFil)

        End If

        ' The output format is chosen by FormatByExt from the file extension.
        WrkImg.Save(CurFil, FormatByExt(System.IO.Path.GetExtension(CurFil)))

        SngNam.Text = Path.GetFileName(CurFil)
        Text = TitTxt & " [" & CurFil & "]"

      End If

    End Using

  End Sub

  Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click

    Call SendToTable(PrcGrd)

  End Sub

  Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click

    Call SupExtDataGrid.SendToWord(PrcGrd, False)

  End Sub

#End Region

End Class
