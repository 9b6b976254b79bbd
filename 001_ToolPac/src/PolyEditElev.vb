' Lets the user pick lightweight polylines in the drawing, lists each one's id, area, length and
' elevation in a grid, edits the elevation column in bulk, and writes the elevations back.
' Selecting adds grid rows, processing changes only the selected elevation cells, saving applies
' every row's elevation to its polyline, and showing zooms to one row's polyline and highlights
' it. Every handler reads the grid columns by index, in the order id, area, length, elevation.
Imports BrxDat = Teigha.DatabaseServices
Imports BrxGeo = Teigha.Geometry
Imports ToolPac.GenTypeDef

Public Class PolyEditElev

    ''' <summary>
    ''' Key passed to the help call for this form.
    ''' </summary>
    Private ObjKey As String = "PlnEdtElv"

    Private Sub TbrSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSel.Click
        Dim DsPolylineX As DsPolylineX
        Dim PlnIds As List(Of Long)
        Dim DimTypVal(0) As Short
        Dim DimTypTxt(0) As String
        Dim IdPln As Long
        Dim BakPnt As Double
        Dim Length As Double
        Dim Area As Double

        ' The form is hidden during selection so the user can pick objects in the drawing; it is
        ' shown again once the rows are added.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        ' A DXF group code 0 filter with the text "LWPOLYLINE" limits the selection to lightweight
        ' polylines.
        DimTypVal(0) = BrxDat.DxfCode.Start
        DimTypTxt(0) = "LWPOLYLINE"
        PlnIds = AcdApp.PmtGetSelection("DS> Select Polylines ...", _
                                        DimTypVal, DimTypTxt)
        ' Rows are appended without clearing the grid, so picking the same polyline twice gives
        ' two rows.
        If PlnIds.Count > 0 Then
            For Each IdPln In PlnIds
                DsPolylineX = Nothing
                GenOther.PolyGetX(IdPln, DsPolylineX)
                Area = GenPolyline.PolylineAreaX(DsPolylineX)
                Length = GenPolyline.PolylineLengthX(DsPolylineX)
                ' The Z of the first vertex is used as the polyline's elevation.
                BakPnt = DsPolylineX.VtxPts(0).Z
                PrcGrd.Rows.Add(IdPln, Area, Length, BakPnt)
            Next
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub TbrPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrc.Click
        Dim Cell As DataGridViewCell
        'Apply Command
        If Not IsNumeric(TbrVal.Text) Then
            MsgBox("Enter a numeric value!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        ' For example, with "Multiply" and value 2, a selected elevation of 10 becomes 20; other
        ' selected columns are skipped, and a command text matching no case changes nothing.
        For Each Cell In PrcGrd.SelectedCells
            ' Only the elevation column (index 3) is changed.
            If Cell.ColumnIndex <> 3 Then Continue For
            ' The choice must match the combo items exactly.
            Select Case TbrCmd.Text
                Case "Add"
                    Cell.Value = Cell.Value + CDbl(TbrVal.Text)
                Case "Divide"
                    Cell.Value = Cell.Value / CDbl(TbrVal.Text)
                Case "Multiply"
                    Cell.Value = Cell.Value * CDbl(TbrVal.Text)
                Case "Set"
                    Cell.Value = CDbl(TbrVal.Text)
                Case "Subtract"
                    Cell.Value = Cell.Value - CDbl(TbrVal.Text)
            End Select
        Next
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        Dim IdPln As Long
        Dim IdxRows As Integer
        Dim BakPnt As Double

        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", _
                                           PrcGrd.RowCount)
        ' Every row is written, whether or not it was edited.
        For IdxRows = 0 To PrcGrd.RowCount - 1
            IdPln = PrcGrd.Item(0, IdxRows).Value
            BakPnt = PrcGrd.Item(3, IdxRows).Value
            GenOther.PolySetElevX(IdPln, BakPnt)
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
    End Sub

    Private Sub TbrSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSho.Click
        Dim IdPln As Long
        Dim PntMax As PointXYZ
        Dim PntMin As PointXYZ
        Dim Txt As String
        Dim Val As String
        Dim Rsp As String

        ' Exactly one selected cell is required; the row comes from the current cell.
        If PrcGrd.SelectedCells.Count = 1 Then
            IdPln = PrcGrd.Item(0, PrcGrd.CurrentCell.RowIndex).Value
            If GenOther.ObjBoundingBoxX(IdPln, PntMax, PntMin) Then
                ' The form is hidden while the zoomed and highlighted polyline is shown, and the
                ' Enter prompt waits before the highlight is cleared and the form returns.
                Me.Hide()
                SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, _
                                        XYZ2P3D(PntMax), XYZ2P3D(PntMin), 0.05!)
                GenOther.ObjHighlightX(IdPln, True)
                Txt = "DS> Press ENTER to continue"
                Val = ""
                AcdApp.PmtGetString(Txt, Val, Rsp)
                GenOther.ObjHighlightX(IdPln, False)
                Me.Show()
            End If
        Else
            MsgBox("Select One Row!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End If
    End Sub


    Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
