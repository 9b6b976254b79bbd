' Date and time helpers built around the sort-friendly 14-digit stamp in DatFmt. DateTimeFromWeb
' parses that stamp from a web page and DateTimeKey builds one from the local clock. The other
' functions turn minute, hour and second counts, day numbers and 8-digit date strings into words
' or DateTime values. No state is shared.
Imports System.IO
Imports System.Net

Public Module SupExtDateTime
    '
    Public Const DatFmt As String = "yyyyMMddHHmmss"    'USE THIS DATE FORMAT FOR MOST FILE AND DIRECTORY NAMES (SORT FRIENDLY)
    '
    Public Function DateTimeFromWeb(ByRef CurDat As DateTime) As Boolean
        ' Returns True only after the whole parse succeeds. Any failure on the way, such as a
        ' network error, missing body tags or short or non-numeric text, ends in the empty Catch,
        ' returns False and leaves CurDat unchanged.
        DateTimeFromWeb = False
        Try
            Dim DatReq As HttpWebRequest
            DatReq = WebRequest.Create("http://www.timeservice.example/datetime.aspx")
            ' Get the stream associated with the response.
            DatReq.Timeout = DatReq.Timeout * 5

            Dim StrRes As String
            Using DatRes As HttpWebResponse = DatReq.GetResponse
                Using ReceiveStream As Stream = DatRes.GetResponseStream

                    Using sr As New StreamReader(ReceiveStream, System.Text.Encoding.ASCII)
                        StrRes = sr.ReadToEnd()
                    End Using
                End Using
            End Using

            Dim IdxBeg As Integer = StrRes.IndexOf("<body>")                   'MARKS THE OPENING OF A SECTION 6 CHARACTERS LONG
            Dim IdxEnd As Integer = StrRes.IndexOf("</body>")                  'MARKS THE CLOSING OF A SECTION 7 CHARACTERS LONG

            ' Skips the six characters of the opening tag and keeps everything up to the closing
            ' tag. Line breaks and tabs are then removed, so the stamp starts at index 0.
            Dim UNCStr As String = StrRes.Substring(IdxBeg + 6, IdxEnd - IdxBeg - 6).Replace(ControlChars.CrLf, "").Replace(ControlChars.Tab, "").Trim   'ISOLATE THE BODY TEXT FROM THE STRING

            ' The stamp is read by position in the DatFmt layout. Text shorter than 14 characters
            ' makes Substring throw, which the Catch turns into False.
            Dim YR As String = UNCStr.Substring(0, 4)
            Dim MO As String = UNCStr.Substring(4, 2)
            Dim DA As String = UNCStr.Substring(6, 2)
            Dim HR As String = UNCStr.Substring(8, 2)
            Dim MI As String = UNCStr.Substring(10, 2)
            Dim SE As String = UNCStr.Substring(12, 2)

            CurDat = New DateTime(CInt(YR), CInt(MO), CInt(DA), CInt(HR), CInt(MI), CInt(SE))

            DateTimeFromWeb = True
        Catch ex As Exception
            '
        End Try

    End Function
    '
    Public Function DateTimeKey(Optional Suffix As String = Nothing) As String
        '
        DateTimeKey = DateTime.Now.ToString(DatFmt)
        '
        If Not Suffix Is Nothing Then
            DateTimeKey &= Suffix
        Else
            ' Two digits are appended, each Rnd() * 9 rounded by the "0" format to a value from 0
            ' to 9, giving a 16-character key. This makes it less likely, but still possible, that
            ' keys made in the same second match.
            Randomize(Date.Now.Ticks)
            DateTimeKey &= Format((Rnd() * 9), "0")
            Randomize(Date.Now.Ticks)
            DateTimeKey &= Format((Rnd() * 9), "0")
        End If
        '
    End Function
    '
    Public Function DateDiffWords(ByVal DatOne As DateTime, ByVal DatTwo As DateTime, Optional ShtFmt As Boolean = False) As String
        '
        Dim DayFmt As String, HrFmt As String, MinFmt As String
        '
        If Not ShtFmt Then
            DayFmt = " Day(s), "
            HrFmt = " Hours(s), "
            MinFmt = " Minute(s)."
        Else
            DayFmt = "d "
            HrFmt = "h "
            MinFmt = "m"
        End If
        '
        Dim TmpSpn As Long = Math.Abs(DateDiff("n", DatOne, DatTwo))
        ' DateDiff gives whole minutes and Math.Abs makes argument order irrelevant. For 1500
        ' minutes, 1500 \ 1440 gives 1 day and the remainder 60 gives 1 hour, leaving 0, so the
        ' short form is "1d 1h 0m".
        Dim ReqDif As String
        '
        If TmpSpn <= 0 Then
            ReqDif = "0" & MinFmt
        Else
            ReqDif = ""
            If TmpSpn >= 24 * 60 Then
                ReqDif &= TmpSpn \ (24 * 60) & DayFmt
            End If
            TmpSpn = TmpSpn Mod (24 * 60)
            If TmpSpn >= 60 Then
                ReqDif &= TmpSpn \ 60 & HrFmt
            End If
            TmpSpn = TmpSpn Mod 60
            ReqDif += TmpSpn & MinFmt
        End If
        '
        DateDiffWords = ReqDif
        '
    End Function
    '
    Public Function JulianToDateTime(ByVal JulDbl As Double) As DateTime
        '
        Dim TmpDat As DateTime = New DateTime(1900, 1, 1, 0, 0, 0)
        '
        Return TmpDat.AddDays(JulDbl - 2415020 - 1)
        '
    End Function
    '
    Public Function Hours2HMS(ByVal NumHrs As Double) As String
        ' TimeSpan.Hours holds only the hours part, so whole days are not shown: 25.5 hours gives
        ' "1 Hours, 30 Minutes, 0 Seconds".
        Dim TmpSpn As TimeSpan = TimeSpan.FromHours(NumHrs)
        Return TmpSpn.Hours.ToString & " Hours, " & TmpSpn.Minutes.ToString & " Minutes, " & TmpSpn.Seconds.ToString & " Seconds"
    End Function
    Public Function Seconds2HMS(ByVal NumSec As Double) As String
        Dim TmpSpn As TimeSpan = TimeSpan.FromSeconds(NumSec)
        Return TmpSpn.Hours.ToString & " Hours, " & TmpSpn.Minutes.ToString & " Minutes, " & TmpSpn.Seconds.ToString & " Seconds"
    End Function
    '
    Public Function StringDate(ByVal CnvStr As String) As Date
        '
        Dim CnvDat As System.DateTime
        '
        If CnvStr.Length = 8 Then
            ' Non-digits or an invalid month or day make CInt or the Date constructor throw to the
            ' caller.
            Dim YR As String = CnvStr.Substring(0, 4)
            Dim MO As String = CnvStr.Substring(4, 2)
            Dim DA As String = CnvStr.Substring(6, 2)
            '
            CnvDat = New Date(CInt(YR), CInt(MO), CInt(DA))
        Else
            ' Any length other than 8 returns Nothing, which for a Date is midnight on 1 January
            ' of year 1.
            CnvDat = Nothing
        End If
        '
        Return CnvDat
        '
    End Function

End Module
