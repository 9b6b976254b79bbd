''' <summary>
''' Builds a calendar grid of day numbers for the span between two date pickers and passes it to
''' SupExtDataGrid.SendToTable on accept. Load sets the span to the current month, fills the grid,
''' then clears IsInit so that only later picker changes rebuild it.
''' </summary>
Public Class TblCalendar
    Private IsInit As Boolean = True
    Private ObjKey As String = "TblMakCal"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If PrcGrd.RowCount > 0 Then
            PrcGrd.Tag = "Calendar " & BegDat.Text & " to " & EndDat.Text
            Call SupExtDataGrid.SendToTable(PrcGrd)
        Else
            MsgBox("No Calendar Data", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub
    Private Sub BegDat_ValueChanged(sender As Object, e As EventArgs) Handles BegDat.ValueChanged
        If Not IsInit Then Call GenerateGrid()
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub
    Private Sub EndDat_ValueChanged(sender As Object, e As EventArgs) Handles EndDat.ValueChanged
        If Not IsInit Then Call GenerateGrid()
    End Sub
    Private Sub GenerateGrid()
        Dim ActDay As Date, RowNum As Short
        Dim ColNum As Short, WkDay As Integer
        PrcGrd.Rows.Clear() : PrcGrd.SuspendLayout()
        ' The first row must exist before cells are written by index.
        PrcGrd.Rows.Add("", "", "", "", "", "", "")
        Dim PrdLng = EndDat.Value - BegDat.Value
        ActDay = BegDat.Value
        RowNum = 0
        ' Weekday with Sunday first gives 1 to 7, so a span starting on a Wednesday starts in
        ' column 3.
        ColNum = Weekday(BegDat.Value, FirstDayOfWeek.Sunday) - 1
        ' The loop is inclusive: the 1st to the 31st gives TotalDays 30 and 31 passes. An end date
        ' before the begin date makes the loop not run and leaves one blank row.
        For WkDay = 0 To CInt(PrdLng.TotalDays)
            PrcGrd(ColNum, RowNum).Value = ActDay.Day.ToString
            ' The row is added after each Saturday, so a span ending on a Saturday leaves an empty
            ' last row.
            If ColNum = 6 Then
                PrcGrd.Rows.Add("", "", "", "", "", "", "")
                RowNum += 1
                ColNum = 0
            Else
                ColNum += 1
            End If
            ActDay = ActDay.AddDays(1)
        Next
        PrcGrd.ResumeLayout()
        PrcGrd.CurrentCell = Nothing
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BegDat.Value = DateSerial(Year(Now), Month(Now), 1)
        ' Adding a month and then subtracting a day gives the month's last day, such as the 29th
        ' for a leap-year February.
        EndDat.Value = (New Date(Now.Year, Now.Month, 1)).AddMonths(1).AddDays(-1)
        Call GenerateGrid()
        IsInit = False
        Accept.Focus()
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
