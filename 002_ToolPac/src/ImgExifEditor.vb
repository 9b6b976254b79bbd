' Lets the user open a JPEG, PNG or TIFF image, edit its metadata property items in a two-column
' grid, and save the image with an optional backup. A tag catalog DataTable, read from an XML file
' at form load, maps property IDs to names, types, counts and descriptions. Loading an image fills
' the grid and adds unknown IDs to the catalog, which is written back on closing. Each grid row's
' Tag holds the property ID and its first cell's Tag holds the tag name. A red value-cell
' foreground marks a row as changed, and saving converts only those rows back to bytes on the
' in-memory working bitmap before writing it to disk.
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Public Class ImgExifEditor
    ''' <summary>
    ''' Path of the loaded image. Saving replaces it with the chosen path, and it also serves as the
    ''' save dialog's default name and as the base of the backup name.
    ''' </summary>
    Private CurFil As String = ""
    Private XmlFil As String = ""
    ''' <summary>
    ''' True while the grid is being refilled on load, so RowEnter skips the description lookup for
    ''' rows that are only being added.
    ''' </summary>
    Private LodAct As Boolean = False
    ''' <summary>
    ''' In-memory copy of the loaded image that receives every property edit. The source file is not
    ''' held open, so saving can overwrite it. It is disposed when replaced and on closing.
    ''' </summary>
    Private WrkImg As Bitmap = Nothing
    ''' <summary>
    ''' Tag catalog with the columns NAME, ID, TYPE, COUNT, DEFAULT and DESCRIPTION. It stays
    ''' empty when the XML file is absent.
    ''' </summary>
    Private PrpTbl As DataTable = Nothing
    ''' <summary>
    ''' Key under which the panel and backup options are stored and under which help is shown.
    ''' </summary>
    Private ObjKey As String = "ImgExiEdt"
    Private TitTxt As String = My.Application.Info.ProductName & " Exif Editor"

    Private Sub AddPan_Click(sender As Object, e As EventArgs) Handles AddPan.Click

        SplCon.Panel2Collapsed = Not (AddPan.Checked)

    End Sub

    Private Sub FldAdd_Click(sender As Object, e As EventArgs) Handles FldAdd.Click

        ' For each selected catalog name, builds a zero-filled property item with the catalog's
        ' ID, TYPE and COUNT and sets it on the working image at once. It then adds a red grid row
        ' so that the save step writes whatever value the user types. Names without exactly one
        ' catalog match are skipped.
        If FldLst.SelectedItems.Count > 0 Then
            Dim LstNam As New List(Of String)
            For Each SetNam As String In FldLst.SelectedItems
                ' Single quotes are doubled so a name containing an apostrophe still forms a valid
                ' filter expression.
                Dim RowSel() As DataRow = PrpTbl.Select("NAME='" & SetNam.Replace("'", "''") & "'")
                If RowSel.Length = 1 Then
                    Dim NewRow As DataRow = RowSel(0)
                    ' PropertyItem has no public constructor, so its parameterless non-public
                    ' constructor is invoked through reflection.
                    Dim NewVal As PropertyItem = CType(GetType(PropertyItem).GetConstructor(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic, Nothing, New Type() {}, Nothing).Invoke(Nothing), PropertyItem)
                    NewVal.Id = NewRow("ID")
                    NewVal.Len = NewRow("COUNT")
                    NewVal.Type = NewRow("TYPE")
                    ' The array is COUNT bytes long whatever the type; a catalog COUNT of 4 gives
                    ' NewArr(3), four zero bytes.
                    Dim NewArr(NewVal.Len - 1) As Byte
                    NewVal.Value = NewArr
                    WrkImg.SetPropertyItem(NewVal)
                    ' The label pairs the name with the two-digit type, so name X with type 3
                    ' shows as "X (03)". The cell Tag below keeps the bare name for when the row
                    ' is deleted.
                    Dim FldNam As String = SetNam & " (" & NewVal.Type.ToString("00") & ")"
                    Dim DefVal As String = NewRow("DEFAULT").ToString
                    Dim IdxRow As Integer = PrcGrd.Rows.Add(FldNam, "")
                    PrcGrd.Item(0, IdxRow).Tag = SetNam
                    PrcGrd.Item(1, IdxRow).Style.ForeColor = Color.Red
                    PrcGrd.Rows(IdxRow).Tag = NewVal.Id
                    LstNam.Add(SetNam)
                End If
            Next
            ' Names are removed after the loop because removing them while enumerating
            ' SelectedItems would change the collection being enumerated.
            For Each SetNam As String In LstNam
                FldLst.Items.Remove(SetNam)
            Next
            PrcGrd.Sort(PrcGrd.Columns(0), ListSortDirection.Ascending)
        Else
            MsgBox("Nothing Selected", MsgBoxStyle.Information, "Exif Editor")
        End If
    End Sub

    Private Sub FldGps_Click(sender As Object, e As EventArgs) Handles FldGps.Click

        ' Selects exactly the list entries whose text starts with "Gps" and clears every other
        ' selection, ready for FldAdd.
        For FldIdx1 As Integer = 0 To FldLst.Items.Count - 1
            If FldLst.Items(FldIdx1).ToString.StartsWith("Gps") Then
                FldLst.SetSelected(FldIdx1, True)
            Else
                FldLst.SetSelected(FldIdx1, False)
            End If
        Next

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Both options are restored in MainForm_Load with True as the default.
        RegPutValue("ToolPac", ObjKey, "AddPan", AddPan.Checked)
        RegPutValue("ToolPac", ObjKey, "MakBak", MakBak.Checked)

        If Not Me.WrkImg Is Nothing Then WrkImg.Dispose()
        ' The catalog is written back with any IDs discovered during image loads. A write failure
        ' is swallowed, so closing always proceeds.
        Try : Me.PrpTbl.WriteXml(XmlFil) : Catch exi As Exception : End Try

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        AddPan.Checked = RegGetValue("ToolPac", ObjKey, "AddPan", True)
        MakBak.Checked = RegGetValue("ToolPac", ObjKey, "MakBak", True)

        SplCon.Panel2Collapsed = Not (AddPan.Checked)
        KeyPreview = True
        Me.Text = Me.TitTxt
        Me.XmlFil = My.Application.Info.DirectoryPath & "\Data\propitems.xml"
        ' The columns are defined before ReadXml so the file's values load with these types, and
        ' the table is named so that ReadXml maps the file's TagInfo rows onto it.
        Me.PrpTbl = New DataTable
        PrpTbl.Columns.Add("NAME", GetType(String))
        PrpTbl.Columns.Add("ID", GetType(Integer))
        PrpTbl.Columns.Add("TYPE", GetType(Integer))
        PrpTbl.Columns.Add("COUNT", GetType(Integer))
        PrpTbl.Columns.Add("DEFAULT", GetType(String))
        PrpTbl.Columns.Add("DESCRIPTION", GetType(String))
        PrpTbl.TableName = "TagInfo"
        ' When the file is absent the table stays empty, so every loaded property is labelled
        ' "Unknown ID:" and then added to the catalog by TbrLod_Click.
        If IO.File.Exists(XmlFil) Then
            DoEvents()
            PrpTbl.ReadXml(XmlFil)
        End If

    End Sub

    Private Sub PrpGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.CellEndEdit

        ' Any edited cell turns red, and red is the only signal TbrSav_Click uses to decide which
        ' rows to convert and write.
        PrcGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red

    End Sub
    Private Sub PrpGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        ' Committing as soon as the cell is dirty pushes the typed text into the cell Value
        ' without waiting for the user to leave the cell.
        If PrcGrd.IsCurrentCellDirty Then
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    Private Sub PrpGrd_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles PrcGrd.RowEnter
        ' Looks up the row's property ID in the catalog and shows its description in the status
        ' label, with each "\P" turned into a line break.
        If Not Me.LodAct Then
            Dim RowId As Integer = PrcGrd.Rows(e.RowIndex).Tag
            Dim RowSel() As DataRow = Me.PrpTbl.Select("ID=" & RowId.ToString)
            If RowSel.Length = 1 Then
                Dim NewRow As DataRow = RowSel(0)
                StaLab.Text = NewRow("DESCRIPTION").ToString.Replace("\P", vbCrLf)
            End If
        End If
    End Sub
    Private Sub PrpGrd_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles PrcGrd.UserDeletingRow
        ' The item is removed from the working image immediately rather than at save time. Its
        ' name returns to the add list so it can be re-added, and the Contains check avoids
        ' duplicates.
        Dim DelIdx As Integer = e.Row.Tag
        WrkImg.RemovePropertyItem(DelIdx)
        Dim FldNam As String = e.Row.Cells(0).Tag
        If Not FldLst.Items.Contains(FldNam) Then FldLst.Items.Add(FldNam)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub
    Private Sub TbrCal_Click(sender As Object, e As EventArgs) Handles TbrCal.Click

        ' Prompts for degrees, minutes and seconds text from a template. When IsValid accepts the
        ' input and a cell is current, the Dms2DD result goes into that row's value cell.
        Dim StrVal As String = GenInputMod.InputWindow("" &
            "Instructions:" & vbCrLf & vbCrLf &
            "Enter the degree, minute and second values into" & vbCrLf &
            "the edit field below.  If there are no decimal" & vbCrLf &
            "seconds, remove the trailing '.ss' text." & vbCrLf,
            "Degree Decimal Conversion", "DD°MM'SS.ss" & Chr(34))
        If IsValid(StrVal) AndAlso PrcGrd.CurrentCell IsNot Nothing Then
            Dim decimalDegrees As Double = Dms2DD(StrVal)
            Me.PrcGrd.Item(1, PrcGrd.CurrentCell.RowIndex).Value = decimalDegrees.ToString
            PrcGrd.EndEdit()
        End If

    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        Copy(Me.PrcGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SendToExcel(Me.PrcGrd, False)
    End Sub

    Private Sub TbrExp_Click(sender As Object, e As EventArgs) Handles TbrExp.Click
        SendToFile(Me.PrcGrd)
    End Sub

    Private Sub TbrLod_Click(sender As Object, e As EventArgs) Handles TbrLod.Click

        ' On OK, refills the add list with catalog names that are not numeric. Numeric names are
        ' the placeholders created below for unknown IDs.
        Using ImgDlg As New OpenFileDialog
            ImgDlg.Filter = "All Supported Formats|*.jpg;*.tif;*.png|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|Tagged Image File (*.tif)|*.tif"
            ImgDlg.Title = "Select Image File"
            If ImgDlg.ShowDialog() = DialogResult.OK Then
                Me.LodAct = True
                Me.FldLst.Items.Clear()
                For Each PrpRow As DataRow In PrpTbl.Rows
                    Dim PrpNam As String = CStr(PrpRow("NAME"))
                    If Not IsNumeric(PrpNam) Then
                        Me.FldLst.Items.Add(PrpNam)
                    End If
                Next
                CurFil = ImgDlg.FileName
                Dim SrcFmt As PixelFormat = PixelFormat.Undefined
                ' The file bitmap is disposed as soon as its pixels are copied into WrkImg. The
                ' loop then carries every property item over to WrkImg explicitly.
                Using ImgFil As New Bitmap(Me.CurFil)
                    SrcFmt = ImgFil.PixelFormat
                    If WrkImg IsNot Nothing Then WrkImg.Dispose()
                    WrkImg = New Bitmap(ImgFil)
                    Dim PrpVal() As PropertyItem = ImgFil.PropertyItems
                    For PrpLbl = 0 To PrpVal.Length - 1
                        Me.WrkImg.SetPropertyItem(PrpVal(PrpLbl))
                    Next
                End Using
                ' The preview shows a clone, so disposing the preview image never disposes WrkImg.
                If Me.SngPre.Image IsNot Nothing Then Me.SngPre.Image.Dispose()
                Me.SngPre.Image = CType(Me.WrkImg.Clone, Image)
                DoEvents()
                Me.SngNam.Text = IO.Path.GetFileName(Me.CurFil)
                ' File length is divided by 1024, so a 51200-byte file shows as 50kb.
                Me.SngSiz.Text = Format(FileLen(Me.CurFil) / 1024, "0kb")
                Me.SngDim.Text = Me.WrkImg.Width.ToString & "x" & Me.WrkImg.Height.ToString
                Me.SngFmt.Text = SrcFmt.ToString
                Me.PrcGrd.SuspendLayout()
                PrcGrd.Rows.Clear()
                FldLst.SuspendLayout()
                ' Each property becomes one grid row, and its value text is built according to its
                ' type code.
                For Each pi As PropertyItem In WrkImg.PropertyItems
                    Dim NewLbl As String = "???"
                    Dim FndRow() As DataRow = Me.PrpTbl.Select("ID='" & pi.Id & "'")
                    If FndRow.Length = 1 Then
                        NewLbl = CStr(FndRow(0)("NAME"))
                    Else
                        NewLbl = "Unknown ID:" & pi.Id
                    End If

                    Dim NewVal As String = ""
                    Dim SkpVal As Boolean = False

                    Select Case pi.Type
                        Case 1
                            For Lab1 As Short = 0 To CShort(pi.Len - 1)
                                NewVal &= IIf(IsValid(NewVal), ".", "")
                                NewVal &= pi.Value(Lab1).ToString
                            Next
                        Case 2
                            ' The whole value is decoded as ASCII with NUL characters trimmed from
                            ' both ends.
                            NewVal = System.Text.Encoding.ASCII.GetString(pi.Value).Trim(vbNullChar)
                        Case 3
                            ' Reads a two-byte unsigned value at every second offset and joins
                            ' them with commas; a Len of 4 gives two values, such as "1,2".
                            Dim Val1 As UShort
                            For I1 = 0 To pi.Len - 1 Step 2
                                Val1 = BitConverter.ToUInt16(pi.Value, I1)
                                NewVal += IIf(IsValid(NewVal), ",", "")
                                NewVal &= Val1.ToString
                            Next
                        Case 4
                            ' Reads four-byte signed values at every fourth offset and joins them
                            ' with commas.
                            Dim Val1 As Integer
                            For I1 = 0 To pi.Len - 1 Step 4
                                Val1 = BitConverter.ToInt32(pi.Value, I1)
                                NewVal += IIf(IsValid(NewVal), ",", "")
                                NewVal &= Val1.ToString
                            Next
                        Case 5
                            ' One value is shown as is. Three values are combined as first +
                            ' second/60 + third/3600, so 40, 26, 46.3 gives 40.4461944. Any other
                            ' count leaves the text empty.
                            Dim NewDbl As List(Of Double) = RationalDoubles(pi.Value)
                            Select Case NewDbl.Count
                                Case 1
                                    Dim dd As Double = NewDbl(0)
                                    NewVal = dd.ToString
                                Case 3
                                    Dim dms As Double = NewDbl(0) + NewDbl(1) / 60 + NewDbl(2) / 3600
                                    NewVal = dms.ToString
                            End Select
                        Case 7
                            If pi.Len > 0 Then
                                ' Only letters, digits, spaces and hyphens are kept from the ASCII
                                ' text.
                                NewVal = System.Text.Encoding.ASCII.GetString(pi.Value).Trim(vbNullChar)
                                NewVal = System.Text.RegularExpressions.Regex.Replace(NewVal, "[^a-zA-Z0-9 -]", "")
                            End If
                        Case 9
                            ' Not decoded. The value cell is made read-only and grey below, and
                            ' saving writes nothing for this type.
                            SkpVal = True
                        Case 10
                            ' Handled exactly like case 5: one value as is, three combined as
                            ' first + second/60 + third/3600.
                            Dim NewDbl As List(Of Double) = RationalDoubles(pi.Value)
                            Select Case NewDbl.Count
                                Case 1
                                    Dim SRat As Double = NewDbl(0)
                                    NewVal = SRat.ToString
                                Case 3
                                    Dim SRat As Double = NewDbl(0) + NewDbl(1) / 60 + NewDbl(2) / 3600
                                    NewVal = SRat.ToString
                            End Select
                        Case 12
                            ' Each value from ByteArrayToDoubles is joined with commas; saving
                            ' writes nothing for this type.
                            Dim NewDbl As List(Of Double) = ByteArrayToDoubles(pi.Value)
                            For Each Val1 As Double In NewDbl
                                NewVal &= IIf(IsValid(NewVal), ",", "")
                                NewVal &= Val1.ToString
                            Next
                    End Select
                    Dim NewIdx As Integer = Me.PrcGrd.Rows.Add(NewLbl.Trim & " (" & pi.Type.ToString("00") & ")", NewVal.Trim)
                    Me.PrcGrd.Item(0, NewIdx).Tag = NewLbl
                    Me.PrcGrd.Rows(NewIdx).Tag = pi.Id

                    If SkpVal Then
                        Me.PrcGrd.Item(1, NewIdx).ReadOnly = True
                        Me.PrcGrd.Item(1, NewIdx).Style.BackColor = Color.FromArgb(255, 224, 224, 224)
                    End If

                    ' Keeps the catalog in step with the image. An unknown ID is added with its
                    ' numeric ID as NAME, which the add list skips through IsNumeric, and a
                    ' timestamped description. A known ID takes TYPE and COUNT from the image.
                    Dim NewRow() As DataRow = PrpTbl.Select("ID=" & pi.Id.ToString)
                    If NewRow.Length = 0 Then
                        Dim AddRow As DataRow = Me.PrpTbl.Rows.Add()
                        AddRow("NAME") = pi.Id
                        AddRow("ID") = pi.Id
                        AddRow("TYPE") = pi.Type
                        AddRow("COUNT") = pi.Len
                        AddRow("DESCRIPTION") = "Added " & Now.ToString
                    ElseIf NewRow.Length = 1 Then
                        Dim AddRow As DataRow = NewRow(0)
                        AddRow("TYPE") = pi.Type
                        AddRow("COUNT") = pi.Len
                    End If

                    ' Tags already present in the image leave the add list, so it offers only
                    ' missing ones.
                    If Me.FldLst.Items.Contains(NewLbl) Then
                        Me.FldLst.Items.Remove(NewLbl)
                    End If
                Next
                Me.PrcGrd.Sort(Me.PrcGrd.Columns(0), ListSortDirection.Ascending)
                ' Clearing the current cell leaves no row selected after the label sort.
                Me.PrcGrd.CurrentCell = Nothing

                Me.PrcGrd.ResumeLayout()
                FldLst.ResumeLayout()
                Me.FldBar.Enabled = True
                Me.FldFrm.Enabled = True
                Me.TbrSav.Enabled = True
                Me.Text = TitTxt & " [" & CurFil & "]"
                ' Cleared only after all rows exist, so later row changes show catalog
                ' descriptions again.
                Me.LodAct = False
            End If
        End Using

    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click

        Using ImgDlg As New SaveFileDialog
            ImgDlg.Filter = "All Supported Formats|*.jpg;*.tif;*.png|Joint Photographic Experts Group (*.jpg)|*.jpg|Portable Network Graphics (*.png)|*.png|Tagged Image File (*.tif)|*.tif"
            ImgDlg.Title = "Select Image File"
            ImgDlg.FileName = CurFil
            ' The overwrite prompt is dropped while a debugger is attached.
            If Debugger.IsAttached Then
                ImgDlg.OverwritePrompt = False
            End If
            If ImgDlg.ShowDialog = DialogResult.OK Then
                CurFil = ImgDlg.FileName
                ' Only red rows are converted. Each row's item is fetched by the ID in the row
                ' Tag, rebuilt from the cell text by type and set on WrkImg, and the colour is
                ' then reset so the row is not written twice.
                For Row1 As Integer = 0 To Me.PrcGrd.RowCount - 1
                    If PrcGrd.Item(1, Row1).Style.ForeColor = Color.Red Then
                        Dim WrkPrp As Integer = PrcGrd.Rows(Row1).Tag
                        Dim ImgPrp As PropertyItem = WrkImg.GetPropertyItem(WrkPrp)
                        Dim NamFld As String = PrcGrd.Item(0, Row1).Value
                        Dim StrFld As String = PrcGrd.Item(1, Row1).Value
                        Select Case ImgPrp.Type
                            Case 1
                                Dim FmtStr() As String = StrFld.Split(New Char() {"."c}, StringSplitOptions.RemoveEmptyEntries)
                                Dim ArrVal(FmtStr.Length - 1) As Byte
                                For ChrIdx1 As Integer = 0 To FmtStr.Length - 1
                                    ArrVal(ChrIdx1) = CByte(FmtStr(ChrIdx1))
                                Next
                                ImgPrp.Value = ArrVal
                                ImgPrp.Len = ArrVal.Length
                                Me.WrkImg.SetPropertyItem(ImgPrp)
                            Case 2
                                ' A NUL terminator is appended, so Len is the text length plus
                                ' one.
                                ImgPrp.Value = System.Text.Encoding.ASCII.GetBytes(StrFld & vbNullChar)
                                ImgPrp.Len = ImgPrp.Value.Length
                                Me.WrkImg.SetPropertyItem(ImgPrp)
                            Case 3
                                ' Each comma-separated part becomes two bytes, so "1,2" gives a
                                ' four-byte array.
                                Dim LstPrs As New List(Of String)(StrFld.Split(","))
                                Dim AryVal(LstPrs.Count * 2 - 1) As Byte
                                For ArrIdx1 As Integer = 0 To LstPrs.Count - 1
                                    Dim AryIdx As Integer = ArrIdx1 * 2
                                    Array.Copy(BitConverter.GetBytes(CUShort(LstPrs.Item(ArrIdx1))), 0, AryVal, AryIdx, 2)
                                Next
                                ImgPrp.Value = AryVal
                                Me.WrkImg.SetPropertyItem(ImgPrp)
                            Case 4
                                ' Each comma-separated part becomes four bytes through CUInt.
                                Dim LstPrs As New List(Of String)(StrFld.Split(","))
                                Dim AryVal(LstPrs.Count * 4 - 1) As Byte
                                For ArrIdx1 As Integer = 0 To LstPrs.Count - 1
                                    Dim AryIdx As Integer = ArrIdx1 * 4
                                    Array.Copy(BitConverter.GetBytes(CUInt(LstPrs.Item(ArrIdx1))), 0, AryVal, AryIdx, 4)
                                Next
                                ImgPrp.Value = AryVal
                                Me.WrkImg.SetPropertyItem(ImgPrp)
                            Case 5
                                ' For IDs 2, 4 and 7 the absolute value is written as three
                                ' rationals: degrees/1, minutes/1 and seconds*100/100. For
                                ' example, 40.4461944 becomes 40/1, 26/1 and about 4630/100, and
                                ' any sign is dropped.
                                Select Case ImgPrp.Id
                                    Case 2, 4, 7
                                        Dim DegVal As Double = Math.Abs(CDbl(StrFld))
                                        Dim DegFlr As Double = Math.Truncate(DegVal)
                                        Dim MinVal As Double = (DegVal - DegFlr) * 60
                                        Dim MinFlr As Double = Math.Truncate(MinVal)
                                        Dim SecVal As Double = (MinVal - MinFlr) * 60
                                        Dim NewVal(24) As Byte
                                        Array.Copy(BitConverter.GetBytes(CInt32(DegFlr)), 0, NewVal, 0, 4)
                                        Array.Copy(BitConverter.GetBytes(CInt32(1)), 0, NewVal, 4, 4)
                                        Array.Copy(BitConverter.GetBytes(CInt32(MinFlr)), 0, NewVal, 8, 4)
                                        Array.Copy(BitConverter.GetBytes(CInt32(1)), 0, NewVal, 12, 4)
                                        Array.Copy(BitConverter.GetBytes(CInt32(SecVal * 100)), 0, NewVal, 16, 4)
                                        Array.Copy(BitConverter.GetBytes(CInt32(100)), 0, NewVal, 20, 4)
                                        ImgPrp.Value = NewVal
                                        Me.WrkImg.SetPropertyItem(ImgPrp)
                                    Case Else
                                        ' Other rational IDs are handled only when the existing
                                        ' value is 8 bytes. RationalEstimate fills the numerator
                                        ' and denominator, and the item is replaced only when both
                                        ' are nonzero, so the text "NaN" leaves the item
                                        ' unchanged.
                                        Dim AryLen As Integer = ImgPrp.Value.Length
                                        Select Case AryLen
                                            Case 8
                                                Dim Num1 As Integer
                                                Dim Num2 As Integer
                                                Dim ArrVal(7) As Byte
                                                If StrFld <> "NaN" Then
                                                    RationalEstimate(CDbl(StrFld), Num1, Num2)
                                                    Array.Copy(BitConverter.GetBytes(CInt32(Num1)), 0, ArrVal, 0, 4)
                                                    Array.Copy(BitConverter.GetBytes(CInt32(Num2)), 0, ArrVal, 4, 4)
                                                End If
                                                If Num1 <> 0 AndAlso Num2 <> 0 Then
                                                    ImgPrp.Value = ArrVal
                                                    Me.WrkImg.SetPropertyItem(ImgPrp)
                                                End If
                                        End Select
                                End Select
                            Case 7
                                ' Each character is converted through Asc and a NUL is appended.
                                Dim FmtTxt As String = StrFld & vbNullChar
                                Dim ArrVal(FmtTxt.Length - 1) As Byte
                                For ChrNdx = 0 To FmtTxt.Length - 1
                                    ArrVal(ChrNdx) = Asc(FmtTxt.Substring(ChrNdx, 1))
                                Next
                                ImgPrp.Value = ArrVal
                                Me.WrkImg.SetPropertyItem(ImgPrp)
                            ' Types 9, 11 and 12 are not converted, though their colour is still
                            ' reset below.
                            Case 9
                            Case 10
                                ' Follows the same 8-byte rational path as case 5. Any other
                                ' length is only logged and the item is left unchanged.
                                Dim AryLen As Integer = ImgPrp.Value.Length
                                Select Case AryLen
                                    Case 8
                                        Dim Num1 As Integer
                                        Dim Num2 As Integer
                                        Dim ArrVal(7) As Byte
                                        If StrFld <> "NaN" Then
                                            RationalEstimate(CDbl(StrFld), Num1, Num2)
                                            Array.Copy(BitConverter.GetBytes(CInt32(Num1)), 0, ArrVal, 0, 4)
                                            Array.Copy(BitConverter.GetBytes(CInt32(Num2)), 0, ArrVal, 4, 4)
                                        End If
                                        If Num1 <> 0 AndAlso Num2 <> 0 Then
                                            ImgPrp.Value = ArrVal
                                            Me.WrkImg.SetPropertyItem(ImgPrp)
                                        End If
                                    Case Else
                                        EchoString(ActEdt, "DS> Error: Type (10) Array Encountered, Contact AlreMex !!!", True)
                                End Select
                            Case 11
                            Case 12
                        End Select
                        Me.PrcGrd.Item(1, Row1).Style.ForeColor = SystemColors.ControlText
                    End If
                Next
                ' The backup name replaces the last three characters with "bak", so C:\img\a.jpg
                ' becomes C:\img\a.bak. An existing backup is deleted first because File.Copy
                ' without overwrite fails when the target exists.
                If MakBak.Checked AndAlso IO.File.Exists(CurFil) Then
                    Dim BakNam As String = CurFil.Substring(0, Len(CurFil) - 3) & "bak"
                    IO.File.Delete(BakNam)
                    IO.File.Copy(CurFil, BakNam)
                End If
                ' The image format is chosen from the file extension through FormatByExt, and all
                ' property edits travel with WrkImg.
                Me.WrkImg.Save(CurFil, FormatByExt(Path.GetExtension(CurFil)))
                Me.SngNam.Text = IO.Path.GetFileName(CurFil)
                Me.Text = TitTxt & " [" & CurFil & "]"
            End If
        End Using

    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SendToTable(PrcGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SendToWord(Me.PrcGrd, False)
    End Sub

End Class
