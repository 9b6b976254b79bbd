' Lets the user pick a polyline in the drawing and lists each side's bearing and distance in a
' two-column grid, including the closing side from the last vertex back to the first. Load builds
' the columns before any selection is made. The selection handler hides the form during the
' prompt, refills the grid and shows the form again. The toolbar handlers pass the filled grid to
' shared export helpers.
Imports System.Windows.Forms


Public Class PolyMetsBnds
    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help.
    ''' </summary>
    Private ObjKey As String = "PlnMetBnd"

    Private Sub SelPol_Click(sender As System.Object, e As System.EventArgs) Handles SelPol.Click
        Dim SafePoly As Long
        Dim PolySpecs As GenTypeDef.DsPolylineX
        Dim Points As GenTypeDef.PointXYZ

        Dim Bearing As String
        Dim Offset As String
        Dim VX As Integer, UpperV As Integer

        ' Hidden so the user can pick in the drawing; it is shown again at the end whether or not
        ' a selection succeeds.
        Me.Hide()

        If AcdApp.PmtGetObject("DS> Select 3DPolyline: ", SafePoly, Points,
                               "POLYLINE,LWPOLYLINE", "") = True Then

            ' Cleared only after a successful pick, so cancelling keeps the previous results.
            ResGrd.Rows.Clear()

            GenOther.PolyGetX(SafePoly, PolySpecs)

            UpperV = UBound(PolySpecs.VtxPts)
            ' Vertices 0 to UpperV give UpperV sides, e.g. 4 vertices (UpperV = 3) give rows 0-1,
            ' 1-2 and 2-3, and the closing row 3-0 follows the loop.
            For VX = 0 To (UpperV - 1)
                Bearing = SupGenFormat.FmtBearing(GenMath.AzimuthX(PolySpecs.VtxPts(VX), PolySpecs.VtxPts(VX + 1)), 0, 0)
                Offset = Format(GenMath.DistanceX(PolySpecs.VtxPts(VX), PolySpecs.VtxPts(VX + 1), False), "0.00")
                ResGrd.Rows.Add(Bearing, Offset)
            Next
            ' The closing side is always added, even if the polyline is open.
            Bearing = SupGenFormat.FmtBearing(GenMath.AzimuthX(PolySpecs.VtxPts(UpperV), PolySpecs.VtxPts(0)), 0, 0)
            Offset = Format(GenMath.DistanceX(PolySpecs.VtxPts(UpperV), PolySpecs.VtxPts(0), False), "0.00")

            ResGrd.Rows.Add(Bearing, Offset)

        End If

        SupGenSystem.DoEvents()
        Me.Show()

    End Sub

    ''' <summary>
    ''' Implements HelpShow button.
    ''' </summary>
    Private Sub HelpShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpShow.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub PolyMetsBnds_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Column order must match the (Bearing, Offset) order used in Rows.Add.
        ResGrd.Columns.Add("", "Bearing")
        ResGrd.Columns.Add("", "Distance")

        With ResGrd
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .DefaultCellStyle.Font = New Font("Tahoma", 8.25!)

            .MultiSelect = False

            .RowTemplate.Height = 18
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With

        Cancel.Focus()
    End Sub

#Region " ClpBrd"

    Private Sub ToolbarCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolbarCopy.Click
        SupExtDataGrid.Copy(ResGrd)
    End Sub

#End Region

#Region "SendToExternal"

    ''' <summary>
    ''' Each export handler hands the whole grid, as currently filled, to a shared helper.
    ''' </summary>
    Private Sub ToolbarExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolbarExcel.Click
        SupExtDataGrid.SendToExcel(ResGrd, False)
    End Sub

    Private Sub ToolbarPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolbarPrint.Click
        SupExtDataGrid.SendToBrowser(ResGrd)
    End Sub

    Private Sub ToolbarSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolbarSave.Click
        SupExtDataGrid.SendToFile(ResGrd)
    End Sub

    Private Sub ToolbarTable_Click(sender As Object, e As EventArgs) Handles ToolbarTable.Click
        SupExtDataGrid.SendToTable(ResGrd)
    End Sub

    Private Sub ToolbarWord_Click(sender As Object, e As EventArgs) Handles ToolbarWord.Click
        SupExtDataGrid.SendToWord(ResGrd, False)
    End Sub

#End Region

End Class
