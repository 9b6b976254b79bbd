' Formats and converts dates and time spans. It can word the gap between two DateTime values as
' days, hours and minutes, and turn a day-number Double or an eight-character yyyyMMdd string into
' a DateTime. It also spells hour or second counts as hours, minutes and seconds, and builds a
' time-stamped key. The functions keep no state, and only DateTimeKey uses the DatFmt pattern.
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Strings
Public Module SupExtDateTime
#Region "String Constants.........."
    Public Const DatFmt As String = "yyyyMMddHHmmss"
#End Region

#Region "Date Routines............"
    <Runtime.CompilerServices.Extension()> _
    Public Function DateDiffWords(ByVal DatOne As DateTime, ByVal DatTwo As DateTime, Optional ByVal ShtFmt As Boolean = False) As String
        Dim HldStr As String
        Dim DayStr As String
        Dim HrsStr As String
        Dim MinStr As String
        Dim TotMin As Long
        If Not ShtFmt Then
            DayStr = " Day(s), "
            HrsStr = " Hours(s), "
            MinStr = " Minute(s)."
        Else
            DayStr = "d "
            HrsStr = "h "
            MinStr = "m"
        End If
        ' The count is in whole minutes with the sign dropped, so argument order does not matter.
        ' For example, 1565 minutes splits as 1565\1440 = 1 day, leaving 125 = 2 hours and 5
        ' minutes, which gives "1d 2h 5m" in short form.
        TotMin = Math.Abs(DateDiff("n", DatOne, DatTwo))
        If TotMin <= 0 Then
            DateDiffWords = "0" & MinStr
        Else
            HldStr = ""
            If TotMin >= 1440 Then
                HldStr &= CStr(TotMin \ 1440) & DayStr
            End If
            TotMin = TotMin Mod 1440
            If TotMin >= 60 Then
                HldStr &= CStr(TotMin \ 60) & HrsStr
            End If
            TotMin = TotMin Mod 60
            ' Minutes are always written, so exactly 1440 minutes gives "1 Day(s), 0 Minute(s).",
            ' while zero days or zero hours are left out.
            HldStr &= TotMin & MinStr
            DateDiffWords = HldStr
        End If
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function JulianToDateTime(ByVal JulDbl As Double) As DateTime
        Dim PrcDat As New DateTime(1900, 1, 1, 0, 0, 0)
        ' Day 2415023 lands on 1 January 1900 at midnight, and any fraction becomes time of day,
        ' so 2415024.5 gives noon on 2 January.
        Return PrcDat.AddDays(JulDbl - 2415022 - 1)
    End Function
    Public Function StringDate(ByVal CnvStr As String) As DateTime
        Dim YrsStr As String
        Dim MosStr As String
        Dim DaysStr As String
        ' Only exactly eight characters are parsed, as year, month and day. Any other length
        ' returns Nothing, which for DateTime is DateTime.MinValue, and non-digit or out-of-range
        ' parts throw.
        If CnvStr.Length = 8 Then
            YrsStr = CnvStr.Substring(0, 4)
            MosStr = CnvStr.Substring(4, 2)
            DaysStr = CnvStr.Substring(6, 2)
            Return New DateTime(CInt(YrsStr), CInt(MosStr), CInt(DaysStr))
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Interval Routines........"
    <Runtime.CompilerServices.Extension()> _
    Public Function Hours2HMS(ByVal NumHrs As Double) As String
        Dim HldVar = New TimeSpan().FromHours(NumHrs)
        ' TotalHours is truncated rather than Hours, so whole days fold into the hour count: 30.5
        ' hours reads "30 Hours, 30 Minutes, 0 Seconds".
        Return Math.Truncate(HldVar.TotalHours).ToString & " Hours, " & HldVar.Minutes.ToString & " Minutes, " & HldVar.Seconds.ToString & " Seconds"
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Seconds2HMS(ByVal NumSec As Double) As String
        Dim HldVar = New TimeSpan().FromSeconds(NumSec)
        Return Math.Truncate(HldVar.TotalHours).ToString & " Hours, " & HldVar.Minutes.ToString & " Minutes, " & HldVar.Seconds.ToString & " Seconds"
    End Function
#End Region

#Region "Key Routines........."
    Public Function DateTimeKey(Optional ByVal Suffix As String = Nothing) As String
        Dim PrmStr As String
        PrmStr = DateTime.Now.ToString(DatFmt)
        ' A given suffix replaces the random part. Otherwise two digits are added, each Rnd()*9
        ' rounded to 0 through 9 after reseeding from the clock ticks, making a 16-character key.
        If Suffix IsNot Nothing Then
            PrmStr &= Suffix
        Else
            Randomize(DateTime.Now.Ticks)
            PrmStr &= Format(Rnd() * 9, "0")
            Randomize(DateTime.Now.Ticks)
            PrmStr &= Format(Rnd() * 9, "0")
        End If
        DateTimeKey = PrmStr
    End Function
#End Region

End Module
