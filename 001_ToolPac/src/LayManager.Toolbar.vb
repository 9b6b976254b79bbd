' Moves layer settings between the drawing's layer table, the process grid PrcGrd and a plain-text
' clipboard format, and handles the toolbar and filter buttons. Each grid row keeps its layer's
' ObjectId in Tag, and every handler uses that Tag to open the record through the active
' transaction TrnAct. TableRead turns grid rows into a DataTable shaped by TableEmpty. Copy writes
' that table out as lines of text, paste parses them back, and TablePost writes each row to a new
' or existing layer and refreshes the grid through RowUpdate. With Option Compare Text, the = and
' <> string tests below ignore case.
Option Compare Text

Imports Teigha.BoundaryRepresentation
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.GraphicsInterface
Imports Teigha.GraphicsSystem
Imports Teigha.LayerManager
Imports Teigha.PlottingServices
Imports Teigha.LayerManager.LayerFilterCollection
Imports FileIO = Microsoft.VisualBasic.FileIO

Partial Public Class LayManager
    Inherits System.Windows.Forms.Form

#Region " Read Write and Table Sub-routines "

    ''' <summary>
    ''' Writes each DataRow to the layer named in its LayNam column. A missing layer is created and
    ''' gets a new grid row; an existing one is matched to its grid row with FindRecord. The grid is
    ''' then re-sorted and, when StaScn is set, every row's usage state is refreshed.
    ''' </summary>
    Private Sub TablePost(ByVal DatTbl As DataTable)

        Dim LylTbl As LayerTable
        Dim LinTbl As LinetypeTable
        Dim PrcInd As Integer = -1
        Dim LayNam As String
        Dim ColTxt As String

        ' The layer table is opened for write because records may be added to it. The linetype
        ' table only needs to be read, since loading a linetype goes through its Database.
        LylTbl = CType(DatBas.LayerTableId.GetObject(OpenMode.ForWrite, False), LayerTable)
        LinTbl = CType(DatBas.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)

        For Each IteRow As DataRow In DatTbl.Rows

            Dim LylRec As LayerTableRecord = Nothing
            Dim LynNam As String
            Dim TrnPic As String
            Dim TrnInt As Integer
            Dim ObjIds As ObjectId

            LynNam = CType(IteRow("LayNam"), String)

            If LylTbl.Has(LynNam) = False Then

                'When the layer is not found add a new layer and add it to the Process Datagrid
                LylRec = New LayerTableRecord
                LylRec.Name = LynNam
                LylTbl.Add(LylRec)
                ' This must follow Add, so that the new record is committed or rolled back
                ' together with TrnAct.
                TrnAct.AddNewlyCreatedDBObject(LylRec, True)

                PrcInd = PrcGrd.Rows.Add

                ' The Tag ObjectId is how TableRead, TbrCur, TbrDel and the usage refresh below
                ' find this row's layer again.
                PrcGrd.Rows(PrcInd).Tag = LylRec.ObjectId

            Else

                'If the layer is found, find the process table index of the record
                ObjIds = LylTbl(LynNam)
                LylRec = CType(ObjIds.GetObject(OpenMode.ForWrite, False), LayerTableRecord)
                PrcInd = FindRecord(LylRec.ObjectId)

            End If

            LylRec.IsOff = CType(IteRow("LayOff"), Boolean)

            ' The current layer is skipped because it cannot be frozen, so its freeze state stays
            ' as it was.
            If LylRec.ObjectId <> DatBas.Clayer Then LylRec.IsFrozen = CType(IteRow("LayFrz"), Boolean)

            LylRec.IsLocked = CType(IteRow("LayLok"), Boolean)

            ColTxt = CType(IteRow("LayCol"), String)

            ' The colour text uses the same format TableRead writes: a single ACI index such as
            ' "7", or "R,G,B" such as "255,128,0".
            If ColTxt.Contains(",") = False Then

                LylRec.Color = Color.FromColorIndex(ColorMethod.ByAci, CType(ColTxt, Short))

            Else

                Dim StrDat() As String
                StrDat = ColTxt.Split(",")
                LylRec.Color = Color.FromRgb(CInt(StrDat(0)), CInt(StrDat(1)), CInt(StrDat(2)))

            End If

            LayNam = CType(IteRow("LayLtp"), String)

            ' A missing linetype is loaded from ACAD.LIN. Any load failure is ignored, and the
            ' check below then falls back to Continuous.
            If LinTbl.Has(LayNam) = False Then

                Try
                    LinTbl.Database.LoadLineTypeFile(LayNam, "ACAD.LIN")
                Catch ex As System.Exception

                End Try

            End If

            If LinTbl.Has(LayNam) = True Then

                LylRec.LinetypeObjectId = TrnAct.GetObject(LinTbl(LayNam), OpenMode.ForRead).ObjectId

            Else

                LylRec.LinetypeObjectId = TrnAct.GetObject(LinTbl("Continuous"), OpenMode.ForRead).ObjectId

            End If

            LylRec.LineWeight = CType(IteRow("LayLwt"), LineWeight)

            TrnPic = CType(IteRow("LayTrn"), String)

            ' The value is a transparency percentage. "0" and non-numeric text leave the record's
            ' transparency unchanged. For "40", the alpha is 255*60 = 15300, and 15300 \ 100 = 153
            ' by integer division.
            If TrnPic <> "0" Then
                If IsNumeric(TrnPic) Then
                    TrnInt = TrnPic
                    ' Convert from value 0-100 to 255-0
                    Dim alpha As Byte = CType(255 * (100 - TrnInt) \ 100, Byte)
                    LylRec.Transparency = New Transparency(alpha)
                End If
            End If

            ' The plot style name is written only when PstEna is True; otherwise the record keeps
            ' its current plot style.
            If PstEna = True Then
                LylRec.PlotStyleName = CType(IteRow("LayPst"), String)
            End If

            LylRec.IsPlottable = CType(IteRow("LayPlt"), Boolean)

            LylRec.ViewportVisibilityDefault = CType(IteRow("LayNvf"), Boolean)

            LylRec.Description = CType(IteRow("LayDes"), String)

            RowUpdate(PrcInd, LylRec, False)

            LylRec.Dispose()

        Next

        PrcGrd.Sort(PrcGrd.Columns("LayNam"), System.ComponentModel.ListSortDirection.Ascending)

        PrcGrd.CurrentCell = Nothing

        ' GenerateUsageData runs once, after all rows are posted, so that every grid row,
        ' including the new ones, is refreshed against current usage data.
        If StaScn = True Then

            Dim LylTab As LayerTable
            Dim LytObj As LayerTableRecord
            Dim ObjIds As ObjectId

            LylTab = LylTbl

            LylTab.GenerateUsageData()

            For Each IteRow As DataGridViewRow In PrcGrd.Rows

                ObjIds = PrcGrd.Rows(IteRow.Index).Tag

                LytObj = TrnAct.GetObject(ObjIds, OpenMode.ForRead)

                RowUpdate(IteRow.Index, LytObj, True)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Builds a DataTable from the DataGridViewRows in RowCol, one row per layer, with the column
    ''' names that TablePost reads back. The layer is found through each grid row's Tag.
    ''' </summary>
    Public Function TableRead(ByVal RowCol As Object) As DataTable

        Dim IteTbl As DataTable
        Dim LynObj As LayerTableRecord
        Dim LtpRec As LinetypeTableRecord
        Dim IteRow As DataRow
        Dim LayerId As ObjectId
        Dim GrdRow As DataGridViewRow
        Dim TrnPic As Short

        IteTbl = TableEmpty()

        For Each GrdRow In RowCol

            LayerId = PrcGrd.Rows(GrdRow.Index).Tag
            LynObj = TrnAct.GetObject(LayerId, OpenMode.ForWrite)
            IteRow = IteTbl.NewRow

            IteRow("LaySta") = LynObj.IsUsed
            IteRow("LayNam") = LynObj.Name
            IteRow("LayOff") = LynObj.IsOff
            IteRow("LayFrz") = LynObj.IsFrozen
            IteRow("LayLok") = LynObj.IsLocked

            ' ACI colours are stored as the index and true colours as "R,G,B". Any other colour
            ' method leaves LayCol unset.
            If LynObj.Color.ColorMethod = ColorMethod.ByAci Then
                IteRow("LayCol") = LynObj.Color.ColorIndex
            ElseIf LynObj.Color.ColorMethod = ColorMethod.ByColor Then
                IteRow("LayCol") = LynObj.Color.Red & "," & LynObj.Color.Green & "," & LynObj.Color.Blue
            End If

            LtpRec = CType(TrnAct.GetObject(LynObj.LinetypeObjectId, OpenMode.ForRead), LinetypeTableRecord)
            IteRow("LayLtp") = LtpRec.Name

            IteRow("LayLwt") = LynObj.LineWeight

            TrnPic = 0
            If LynObj.Transparency.IsByAlpha Then
                ' This is the inverse of the conversion in TablePost. An alpha of 153 gives
                ' 153/255*100 = 60, so 100 - 60 = 40, and CType rounds to the nearest Short.
                ' Transparency that is not by alpha is stored as 0, which TablePost treats as
                ' "leave unchanged".
                TrnPic = CType(100 - LynObj.Transparency.Alpha / 255 * 100, Short)
            End If
            IteRow("LayTrn") = TrnPic

            IteRow("LayPst") = LynObj.PlotStyleName
            IteRow("LayPlt") = LynObj.IsPlottable
            IteRow("LayNvf") = LynObj.ViewportVisibilityDefault
            IteRow("LayDes") = LynObj.Description

            IteTbl.Rows.Add(IteRow)

        Next

        Return IteTbl

    End Function

    Private Sub TbrClk_Click(sender As Object, e As EventArgs) Handles TbrClk.Click

        MsgBox("Additional functionality is available on right click menus," & vbCrLf &
                "many functions require you to select items before initializing.",
                MsgBoxStyle.Information, Text)

    End Sub

    Private Sub TbrCur_Click(sender As Object, e As EventArgs) Handles TbrCur.Click

        Dim LayerId As ObjectId
        Dim LayRec As LayerTableRecord

        ' Exactly one row must be selected. The layer acted on is taken from the current cell's
        ' row.
        If PrcGrd.SelectedRows.Count = 1 Then

            LayerId = PrcGrd.Rows(PrcGrd.CurrentCell.RowIndex).Tag
            LayRec = TrnAct.GetObject(LayerId, OpenMode.ForWrite)

            If LayRec.IsDependent = False Then

                ' The layer is thawed, unlocked and turned on before it becomes Clayer, so the
                ' current layer is left usable. Dependent layers are rejected before any of this
                ' is done.
                LayRec.IsFrozen = False
                LayRec.IsLocked = False
                LayRec.IsOff = False
                DatBas.Clayer = LayerId
                CurLay.Text = LayRec.Name

                RowUpdate(PrcGrd.CurrentCell.RowIndex, LayRec, False)
            Else
                MsgBox("Cannot Set Dependent Layer Current", vbExclamation, Text)
            End If

        Else
            MsgBox("Multiple Rows Selected", vbExclamation, Text)
        End If

    End Sub

    ''' <summary>
    ''' Writes the clipboard format that TbrPst reads: a "LayerTable" line, then the row count, then
    ''' one line per column for each row, in column order. For example, two layers with C columns
    ''' give 2 + 2C lines.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click

        Dim IteTbl As DataTable
        Dim OutTxt As Text.StringBuilder
        Dim OutStr As String
        Dim OutLen As Integer

        If PrcGrd.SelectedRows.Count > 0 Then

            'Create string array from selected grid rows
            IteTbl = TableRead(PrcGrd.SelectedRows)

            OutTxt = New Text.StringBuilder
            OutTxt.AppendLine("LayerTable")
            OutTxt.AppendLine(IteTbl.Rows.Count)

            For Each IteRow As DataRow In IteTbl.Rows

                For Clm = 0 To IteTbl.Columns.Count - 1

                    'Convert Boolean object to integer value
                    If IteTbl.Columns(Clm).DataType Is GetType(Boolean) Then
                        ' In VB, CType(True, Integer) is -1, so Math.Abs turns booleans into 1 and
                        ' 0.
                        OutTxt.AppendLine(Math.Abs(CType(IteRow(Clm), Integer)))
                    Else
                        OutTxt.AppendLine(CType(IteRow(Clm), String))
                    End If

                Next

            Next

            OutStr = OutTxt.ToString
            OutLen = OutStr.Length

            ' The last two characters are cut off. These are the line break left by the final
            ' AppendLine, so the clipboard text does not end with an empty line.
            Clipboard.SetText(OutStr.Substring(0, OutLen - 2))

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Layers Copied to Clipboard!", True)

        Else

            SelectionError()

        End If

    End Sub

    ''' <summary>
    ''' Deselects layer 0 and xref rows, asks for confirmation, then purges the remaining selected
    ''' layers aggressively, removing the grid row of each layer that is gone.
    ''' </summary>
    Private Sub TbrDel_Click(sender As Object, e As EventArgs) Handles TbrDel.Click

        Dim DspRes As MsgBoxResult
        Dim DspStr As String
        Dim LrfBol As Boolean
        Dim ObjIds As List(Of ObjectId)

        If PrcGrd.SelectedRows.Count > 0 Then

            DeSelectZeroOrXref()

            DspStr = ""
            DspStr += "Are you sure you want to delete these (" & PrcGrd.SelectedRows.Count.ToString & ") layers?" & vbCrLf & vbCrLf
            DspStr += "Layer '0' and any xref layers have been automatically deselected." & vbCrLf
            DspStr += "This tool deletes all objects (in all blocks/layouts) that belong to" & vbCrLf
            DspStr += "the selected layers, then purges the layer(s)." & vbCrLf

            DspRes = MsgBox(DspStr, MsgBoxStyle.YesNo, Text)

            If DspRes = MsgBoxResult.Yes Then

                ObjIds = New List(Of ObjectId)
                For Each GrdRow As DataGridViewRow In PrcGrd.SelectedRows
                    ObjIds.Add(PrcGrd.Rows(GrdRow.Index).Tag)
                Next

                LrfBol = False
                Dim LrfNum As Integer = ObjIds.Count

                Dim LayTbl As LayerTable

                ' Each pass purges the layers still left over and drops the grid rows whose IDs
                ' are no longer returned. The loop stops when none remain or when a pass removes
                ' nothing. For example, 5 selected, then 2 left, then 2 left again stops with
                ' LrfNum = 2.
                Do

                    LayTbl = CType(SupExtDatabase.ActDbs.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
                    Dim LrcRem As List(Of ObjectId) = SupExtLayer.Purge(LayTbl, SupExtDatabase.PurgeLevel.Aggressive, ObjIds)

                    For Each GrdRow As DataGridViewRow In PrcGrd.SelectedRows
                        If LrcRem.Contains(PrcGrd.Rows(GrdRow.Index).Tag) = False Then
                            'If they no longer remain in this list then the layer has been deleted
                            PrcGrd.Rows.Remove(GrdRow)
                        End If
                    Next

                    If LrcRem.Count = 0 Then
                        LrfNum = 0
                        LrfBol = True
                    ElseIf LrcRem.Count = LrfNum Then
                        LrfNum = LrcRem.Count
                        LrfBol = True
                    Else
                        LrfNum = LrcRem.Count
                        ObjIds = LrcRem
                    End If

                Loop Until LrfBol = True

                ' Layers that could not be purged keep their rows, and the count is reported. When
                ' every layer was removed, the current cell is cleared instead.
                If LrfNum > 0 Then

                    MsgBox("A total of (" & LrfNum.ToString & ") layers could not be purged in this process" & vbCrLf &
                        "and remain highlighted.  Running the Delete procedure" & vbCrLf &
                        "again may remove additional layers.", MsgBoxStyle.Exclamation, Text)

                Else

                    PrcGrd.CurrentCell = Nothing

                End If

            End If

        Else

            SelectionError()

        End If

    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click

        SupExtDataGrid.SendToExcel(PrcGrd, False)

    End Sub

    ''' <summary>
    ''' Picks the first unused name "LayerN", comparing names in upper case: if Layer1 and Layer2
    ''' exist, Layer3 is chosen. It then adds that layer and a grid row for it, and makes that row
    ''' current.
    ''' </summary>
    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click

        Dim DtbInt As Integer
        Dim StrNew As String = ""
        Dim LstStr As New List(Of String)

        Using LytTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            For Each LynTbl As ObjectId In LytTbl
                Dim LytRcd As LayerTableRecord = CType(TrnAct.GetObject(LynTbl, OpenMode.ForRead), LayerTableRecord)
                LstStr.Add(LytRcd.Name.ToUpper)
            Next
        End Using

        DtbInt = 1

        ' DtbInt is incremented after the name is formed, so the loop tests names starting from
        ' Layer1.
        Do
            StrNew = "Layer" & DtbInt.ToString
            DtbInt += 1
        Loop Until LstStr.Contains(StrNew.ToUpper) = False

        PrcGrd.SuspendLayout()

        Using LyrTbl As LayerTable = CType(DatBas.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)

            Dim LayNew As New LayerTableRecord
            If PrcGrd.SelectedRows.Count = 1 Then
                Dim LayObj As LayerTableRecord = CType(TrnAct.GetObject(PrcGrd.SelectedRows(0).Tag, OpenMode.ForRead), LayerTableRecord)
                ' With exactly one row selected, the new layer clones that layer's settings.
                ' Otherwise it is a default record with the Continuous linetype. Either way, the
                ' name is replaced before Add.
                LayNew = CType(LayObj.Clone, LayerTableRecord)
            Else
                Dim LtpTbl As LinetypeTable
                LtpTbl = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
                LayNew.LinetypeObjectId = TrnAct.GetObject(LtpTbl("Continuous"), OpenMode.ForRead).ObjectId
            End If

            LayNew.Name = StrNew

            LyrTbl.Add(LayNew)
            TrnAct.AddNewlyCreatedDBObject(LayNew, True)

            Dim PrcInd As Integer = PrcGrd.Rows.Add()
            PrcGrd.Rows(PrcInd).Tag = LayNew.ObjectId
            RowUpdate(PrcInd, LayNew, False)
            LayNew.Dispose()

            ' The row is forced visible and made current so the user lands on the new layer.
            PrcGrd.Rows(PrcInd).Visible = True
            PrcGrd.CurrentCell = PrcGrd.Rows(PrcInd).Cells("LayNam")

        End Using

        PrcGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Builds an HTML report from a timestamped header, the active drawing's full name, the long
    ''' date and time, and the grid rendered as HTML, and sends it to print. TbrPrv builds the same
    ''' report but previews it.
    ''' </summary>
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click


        Dim StrHdr As String
        Dim StrRpt As String

        StrHdr = "Layer Report "
        StrRpt = SupExtWebBrowser.WebHeader(StrHdr & Now.ToString, PrcGrd.DefaultCellStyle.Font.Name, PrcGrd.DefaultCellStyle.Font.Size)

        StrRpt &= "<b>" & SupExtEditor.FullName(SupExtEditor.ActEdt) & "</b><br>" &
                  Format(Now, "Long Date") & "  " &
                  Format(Now, "Long Time") & "<br>"
        StrRpt &= "<br>"
        StrRpt &= SupExtDataGrid.GridToHtml(PrcGrd, "", 0, Nothing)
        StrRpt &= SupExtWebBrowser.WebFooter

        SupExtWebBrowser.WebPrint(StrRpt, Me)


    End Sub

    Private Sub TbrPrv_Click(sender As Object, e As EventArgs) Handles TbrPrv.Click


        Dim StrHdr As String
        Dim StrRpt As String

        StrHdr = "Layer Report "
        StrRpt = SupExtWebBrowser.WebHeader(StrHdr & Now.ToString, PrcGrd.DefaultCellStyle.Font.Name, PrcGrd.DefaultCellStyle.Font.Size)
        StrRpt &= "<b>" & SupExtEditor.FullName(SupExtEditor.ActEdt) & "</b><br>" &
                  Format(Now, "Long Date") & "  " &
                  Format(Now, "Long Time") & "<br>"
        StrRpt &= "<br>"
        StrRpt &= SupExtDataGrid.GridToHtml(PrcGrd, "", 0, Nothing)
        StrRpt &= SupExtWebBrowser.WebFooter

        SupExtWebBrowser.WebPreview(StrRpt, Me)


    End Sub

    ''' <summary>
    ''' Parses clipboard text written by TbrCpy. Text that does not start with "LayerTable" is
    ''' ignored.
    ''' </summary>
    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click

        Dim PstStr As String
        Dim StrAry() As String
        Dim IteTbl As DataTable
        Dim IntCls As Integer

        If Clipboard.ContainsText = True Then

            PstStr = Clipboard.GetText

            If PstStr.StartsWith("LayerTable") = True Then

                ' Line feeds are dropped before splitting into one field per line. StrAry(0) is
                ' the header, StrAry(1) is the row count, and fields start at index 2.
                Dim StrRem As String = PstStr.Replace(vbLf, "")

                StrAry = StrRem.Split(Environment.NewLine)

                IteTbl = TableEmpty()
                Dim RowNom As Integer = CType(StrAry(1), Integer)

                IntCls = 2

                For ItrRow = 1 To RowNom

                    Dim IteRow As DataRow = IteTbl.NewRow

                    ' Fields are read by position, so the clipboard column order must match
                    ' TableEmpty's. Boolean columns accept the "0" and "1" written by TbrCpy,
                    ' Short columns are parsed as numbers, and every other column keeps the text.
                    For CelRow = 0 To IteTbl.Columns.Count - 1
                        If IteTbl.Columns(CelRow).DataType Is GetType(Boolean) Then
                            IteRow(CelRow) = CType(StrAry(IntCls + CelRow), Boolean)
                        ElseIf IteTbl.Columns(CelRow).DataType Is GetType(Short) Then
                            IteRow(CelRow) = CType(StrAry(IntCls + CelRow), Short)
                        Else
                            IteRow(CelRow) = StrAry(IntCls + CelRow)
                        End If
                    Next

                    IteTbl.Rows.Add(IteRow)

                    ' Each row consumes one field per column, so with C columns, row k (counting
                    ' from 0) starts at index 2 + k*C.
                    IntCls += IteTbl.Columns.Count

                Next

                ' TablePost applies the pasted rows by layer name, updating layers that exist and
                ' creating the rest.
                TablePost(IteTbl)


            End If

        End If

    End Sub

#End Region

#Region " Tool Bar Club "

    Private Sub TbrRep_Click(sender As Object, e As EventArgs) Handles TbrRep.Click





            ' The dialog is shown modally and disposed when the Using block ends.
            Using LayRep As New LayManagerRepl


                Dim DltRes As DialogResult = LayRep.ShowDialog

                If DltRes = Windows.Forms.DialogResult.OK Then



                End If

            End Using






    End Sub

    ''' <summary>
    ''' Copies the visible grid rows and columns into a temporary grid, in on-screen column order
    ''' and as display text, then hands that grid to SupExtDataGrid.SendToTable.
    ''' </summary>
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click

        CheckBuildBlocks()

        ' Keying by DisplayIndex sorts the columns into their on-screen order. Each column's
        ' DisplayIndex is distinct within the grid, so Add never collides.
        Dim CelOrd As New SortedDictionary(Of Integer, String)

        For Each ColObj As DataGridViewColumn In PrcGrd.Columns
            If ColObj.Visible = True Then
                CelOrd.Add(ColObj.DisplayIndex, ColObj.Name)
            End If
        Next

        Using FutGrd As New DataGridView
            Dim TitSav As String

            With FutGrd

                .RowHeadersVisible = False
                .AllowUserToAddRows = False

                For Each ColKey As KeyValuePair(Of Integer, String) In CelOrd
                    Dim ColOld As DataGridViewColumn = PrcGrd.Columns(ColKey.Value)
                    Dim ColAdd As New DataGridViewTextBoxColumn
                    ColAdd.Name = ColOld.Name
                    ColAdd.HeaderText = ColOld.HeaderText
                    .Columns.Add(ColAdd)
                Next

                ' Rows are added only when at least one row is visible, because
                ' DataGridView.Rows.Add(count) rejects a count below 1.
                If PrcGrd.Rows.GetRowCount(DataGridViewElementStates.Visible) > 0 Then .Rows.Add(PrcGrd.Rows.GetRowCount(DataGridViewElementStates.Visible))

                Dim RowCou As Integer = 0

                For Each RowOld As DataGridViewRow In PrcGrd.Rows

                    If RowOld.Visible = True Then

                        Dim ColCou As Integer = 0

                        For Each ColKey As KeyValuePair(Of Integer, String) In CelOrd

                            Dim StrCol As String = ColKey.Value

                            .Item(ColCou, RowCou).Style = RowOld.Cells(StrCol).Style

                            If PicLst.Contains(StrCol) Then
                                ' Picture columns become a "<<...>>" placeholder built from
                                ' "LayTbl", characters 3 to 5 of the column name (for example
                                ' "Frz" from "LayFrz"), and the first three characters of the
                                ' cell's Tag. That Tag must be at least three characters long.
                                Dim ImgNam As String = "LayTbl" & StrCol.Substring(3, 3) & CType(RowOld.Cells(StrCol).Tag, String).Substring(0, 3)
                                .Item(ColCou, RowCou).Value = "<<" & ImgNam & ">>"
                            ElseIf StrCol = "LaySwt" Then
                                .Item(ColCou, RowCou).Value = "{\fWingdings;n}"
                            Else
                                .Item(ColCou, RowCou).Value = RowOld.Cells(StrCol).FormattedValue
                            End If


                            ColCou += 1

                        Next

                        RowCou += 1

                    End If

                Next

                ' The form title is set to "Layer Report" only while SendToTable runs, and the
                ' saved title is restored afterwards.
                TitSav = Text
                Text = "Layer Report"
                SupExtDataGrid.SendToTable(FutGrd)
                Text = TitSav

            End With
        End Using

    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click

        SupExtDataGrid.SendToWord(PrcGrd, False)

    End Sub

#End Region

#Region " Filter Club  "

    ''' <summary>
    ''' Removes every deletable top-level layer filter, writes the tree back to the database, and
    ''' rebuilds the filter tree view from it.
    ''' </summary>
    Private Sub FltDea_Click(sender As Object, e As EventArgs) Handles FltDea.Click

        Dim DtbTre As LayerFilterTree
        Dim FilCol As LayerFilterCollection

        DtbTre = DatBas.LayerFilters

        FilCol = DtbTre.Root.NestedFilters

        ' Iterating backwards keeps the indices of filters not yet visited valid after a removal.
        ' Every filter in the collection is visited, and only filters that allow deletion
        ' are removed.
        For ItrFil = FilCol.Count - 1 To 0 Step -1
            If FilCol(ItrFil).AllowDelete = True Then FilCol.Remove(FilCol(ItrFil))
        Next

        ' The edited tree is assigned back to LayerFilters so the database stores the removals.
        ' Editing the retrieved tree alone does not change the drawing.
        DatBas.LayerFilters = DtbTre

        FltTop.Nodes.Clear()
        FltTreeInit()

    End Sub

#End Region

End Class
