''' <summary>
''' Builds a week-by-week grid of day numbers covering the span between the two date pickers, and
''' passes it on when Accept is pressed. Load first sets the pickers to the first and last day of
''' the current month and builds the grid. Only after that does it clear the init flag, so later
''' date changes rebuild the grid.
''' </summary>
Public Class TblCalendar
    ''' <summary>
    ''' Stays True while Load sets both dates, so their ValueChanged events do not trigger extra
    ''' rebuilds before Load's own build.
    ''' </summary>
    Private IsInit As Boolean = True

    Private ObjKey As String = "TblMakCal"

    Private Sub Accept_Click(sender As Object, e As System.EventArgs) Handles Accept.Click
        If PrcGrd.RowCount > 0 Then
            PrcGrd.Tag = "Calendar " & BegDat.Text & " to " & EndDat.Text
            SendToTable(PrcGrd)
        Else
            MsgBox("No Calendar Data", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, Text)
        End If
    End Sub

    Private Sub BegDat_ValueChanged(sender As Object, e As System.EventArgs) Handles BegDat.ValueChanged
        If Not IsInit Then GenerateGrid()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub EndDat_ValueChanged(sender As Object, e As System.EventArgs) Handles EndDat.ValueChanged
        If Not IsInit Then GenerateGrid()
    End Sub

    Private Sub GenerateGrid()
        Dim DayOfWek As Short
        Dim MakDay As Date
        Dim TotCaldDays As TimeSpan
        Dim WekNu As Short
        Dim j As Integer

        PrcGrd.Rows.Clear()
        PrcGrd.SuspendLayout()
        PrcGrd.Rows.Add("", "", "", "", "", "", "")
        TotCaldDays = EndDat.Value - BegDat.Value
        MakDay = BegDat.Value
        WekNu = 0
        ' Weekday with Sunday first returns 1 to 7, so subtracting one gives columns 0 to 6; a
        ' Wednesday start lands in column 3.
        DayOfWek = Weekday(BegDat.Value, vbSunday) - 1
        ' Runs TotalDays plus one times, so both end dates are included; an end before the start
        ' skips the loop and leaves one blank row.
        For j = 0 To TotCaldDays.TotalDays
            PrcGrd.Item(DayOfWek, WekNu).Value = MakDay.Day.ToString
            ' A new row is added after every Saturday, even the last day, so a range ending on
            ' Saturday leaves a trailing blank row.
            If DayOfWek = 6 Then
                PrcGrd.Rows.Add("", "", "", "", "", "", "")
                WekNu += 1
                DayOfWek = 0
            Else
                DayOfWek += 1
            End If
            MakDay = MakDay.AddDays(1)
        Next
        PrcGrd.ResumeLayout()
        PrcGrd.CurrentCell = Nothing
    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        BegDat.Value = DateSerial(Year(Now()), Month(Now), 1)
        EndDat.Value = New Date(Now.Year, Now.Month, 1).AddMonths(1).AddDays(-1)
        GenerateGrid()
        IsInit = False
        Accept.Focus()
    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
