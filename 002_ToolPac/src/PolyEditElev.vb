' Lists chosen lightweight polylines in a grid, lets the user adjust their values, and writes
' elevations back to the drawing. Selecting adds one row per polyline: handle, area, length and
' elevation, in columns 0 to 3. The arithmetic command changes the grid only. Saving then writes
' each row's column 3 to the entity whose handle is in column 0. Another button zooms to and
' highlights the polyline of one row.
Imports System.Windows.Forms

Public Class PolyEditElev
    Dim ObjKey As String = "PlnEdtElv"

    Private Sub TbrSel_Click(sender As Object, e As EventArgs) Handles TbrSel.Click
        ' The form is hidden while the user picks entities in the drawing, then shown again once
        ' the rows are added.
        Call FormHide(ActEdt, Me, False)

        Dim TpVal(0) As Short : Dim TpStr(0) As String
        ' Group code 0 is the DXF entity-type code, so the selection is filtered to LWPOLYLINE
        ' entities.
        TpVal(0) = 0 : TpStr(0) = "LWPOLYLINE"
        Dim SelSet As List(Of Long) = PmtGetSelection("DS> Select Polylines ...", TpVal, TpStr)

        If SelSet.Count > 0 Then
            For Each FcPlnHnd As Long In SelSet
                Dim FcPlnX As New DsPolylineX
                Call PolyGetX(FcPlnHnd, FcPlnX)

                Dim FcPlnAcr As Double = PolylineAreaX(FcPlnX)
                Dim FcPlnLen As Double = PolylineLengthX(FcPlnX)
                ' The elevation is read from the first vertex's Z, so each polyline needs at least
                ' one vertex.
                Dim FcPlnElv As Double = FcPlnX.VtxPts(0).Z

                ' Rows are appended without clearing, so repeated selections accumulate rows and
                ' may list a handle twice.
                PrcGrd.Rows.Add(FcPlnHnd, FcPlnAcr, FcPlnLen, FcPlnElv)
            Next
        End If

        Call FormShow(ActEdt, Me, False)
    End Sub

    Private Sub TbrPrc_Click(sender As Object, e As EventArgs) Handles TbrPrc.Click
        Dim FcVal As Double
        If Not Double.TryParse(TbrVal.Text, FcVal) Then
            MsgBox("Enter a numeric value!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If

        ' The command applies to every selected cell except the handle column, so only Elevation
        ' cells should be selected.
        For Each FcCel As DataGridViewCell In PrcGrd.SelectedCells
            If FcCel.ColumnIndex = 0 Then Continue For
            Select Case TbrCmd.Text
                Case "Add"
                    FcCel.Value += CDbl(TbrVal.Text)
                Case "Divide"
                    FcCel.Value /= CDbl(TbrVal.Text)
                Case "Multiply"
                    FcCel.Value *= CDbl(TbrVal.Text)
                Case "Set"
                    FcCel.Value = CDbl(TbrVal.Text)
                Case "Subtract"
                    FcCel.Value -= CDbl(TbrVal.Text)
            End Select
        Next
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        Call ProgressInit(ActEdt, "Processing: ", PrcGrd.RowCount)

        ' Only columns 0 and 3 are read, so changes made to area or length cells are not saved.
        For I = 0 To PrcGrd.RowCount - 1
            Dim FcPlnHnd As Long = PrcGrd(0, I).Value
            Dim FcPlnElv As Double = PrcGrd(3, I).Value

            Call PolySetElevX(FcPlnHnd, FcPlnElv)

            Call ProgressBump(ActEdt)
        Next

        Call ProgressStop(ActEdt)
    End Sub

    Private Sub TbrSho_Click(sender As Object, e As EventArgs) Handles TbrSho.Click
        ' Exactly one cell must be selected; its row comes from the current cell.
        If PrcGrd.SelectedCells.Count = 1 Then
            Dim FcPlnHnd As Long = PrcGrd(0, PrcGrd.CurrentCell.RowIndex).Value

            Dim FcMinPnt As PointXYZ
            Dim FcMaxPnt As PointXYZ

            If ObjBoundingBoxX(FcPlnHnd, FcMinPnt, FcMaxPnt) Then
                Me.Hide()
                Call ZoomWindow(ActEdt, XYZ2P3D(FcMinPnt), XYZ2P3D(FcMaxPnt), 0.05F)

                Call ObjHighlightX(FcPlnHnd, True)
                ' Waiting for ENTER keeps the highlight visible until the user confirms, before it
                ' is removed and the form returns.
                Call PmtGetString("DS> Press ENTER to continue", "", Nothing)
                Call ObjHighlightX(FcPlnHnd, False)

                Me.Show()
            End If

        Else
            MsgBox("Select One Row!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub TbrHlp_Click(sender As Object, e As EventArgs) Handles TbrHlp.Click
        Call ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
