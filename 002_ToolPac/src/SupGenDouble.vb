' Numeric helpers for single Doubles and lists of Doubles: arithmetic wrappers, a tolerance
' comparison, rounding to a multiple, conversions and list statistics. FuzzEqual supplies the
' tolerance used by Between and AddRange; the other functions stand alone and share no state. Most
' list functions only read their list. AddRange, AddValues and CheckAdd append to it, SetValues
' replaces it and Median sorts it in place.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Public Module SupGenDouble
    '
    Public Function Add(ByVal ChkVal As Double, ByVal AddVal As Double) As Double
        Return ChkVal + AddVal
    End Function
    '
    Public Function Between(ByVal ChkVal As Double, ByVal ValOne As Double, ByVal ValTwo As Double) As Boolean
        '
        Between = False
        ' Bounds may come in either order and both ends count as inside, so Between(5, 10, 0) is
        ' True. Equal bounds fall back to FuzzEqual with its default tolerance.
        If ValTwo > ValOne Then
            If ChkVal >= ValOne AndAlso ChkVal <= ValTwo Then Between = True       'RETURN TRUE IF THE VALUE IS IN BETWEEN
        ElseIf ValTwo < ValOne Then
            If ChkVal >= ValTwo AndAlso ChkVal <= ValOne Then Between = True       'RETURN TRUE IF THE VALUE IS IN BETWEEN
        ElseIf ValTwo = ValOne Then
            Between = FuzzEqual(ChkVal, ValOne)                                    'SAME NUMBERS TO DON'T USE NORMAL TESTS
        End If
        '
    End Function 'RETURNS TRUE IF VALUE BETWEEN OTHER VALUES
    '
    Public Function DivideBy(ByVal ChkVal As Double, ByVal DivFac As Double) As Double
        Return ChkVal / DivFac
    End Function
    '
    Public Function FuzzEqual(ByVal PriVal As Double, ByVal SecVal As Double, Optional ByVal FuzAmt As Double = 0.00000001) As Boolean
        '
        Dim TmpDif As Double = 0
        '
        If PriVal < SecVal Then                                                    'SWAP THE VALUES IF ONE IS GREATER
            ' Equal inputs leave TmpDif at zero. The gap is compared inclusively with FuzAmt, so
            ' 1.000000005 and 1 count as equal under the default.
            TmpDif = Math.Abs(SecVal - PriVal)
        ElseIf PriVal > SecVal Then
            TmpDif = Math.Abs(PriVal - SecVal)
        End If
        '
        Return TmpDif <= FuzAmt                                                    'RETURN TRUE IF VALUE IS WITHIN THE FUZ AMOUNT
        '
    End Function 'RETURNS TRUE IF A NUMBER IS PRETTY MUCH EQUAL TO ANOTHER
    '
    Public Function Inverted(ByVal ChkVal As Double) As Double
        If ChkVal < 0 Then
            Return Math.Abs(ChkVal)
        ElseIf ChkVal > 0 Then
            Return 0 - ChkVal
        Else
            Return ChkVal
        End If
    End Function
    '
    Public Function MultiplyBy(ByVal ChkVal As Double, ByVal MulFac As Double) As Double
        Return ChkVal * MulFac
    End Function
    '
    Public Function Negative(ByVal ChkVal As Double) As Double
        Return 0 - Math.Abs(ChkVal)
    End Function
    '
    Public Function Positive(ByVal ChkVal As Double) As Double
        Return Math.Abs(ChkVal)
    End Function
    '
    Public Function Remainder(ByVal PriVal As Double, ByVal SecVal As Double) As Double
        ' IEEERemainder rounds the quotient to the nearest integer, so the raw result can be
        ' negative before Math.Abs. For example, 7 and 4 give 7 - 2 * 4 = -1, returned as 1 rather
        ' than 3.
        Return Math.Abs(Math.IEEERemainder(PriVal, SecVal))
    End Function
    '
    Public Function RoundBy(ByVal OrgVal As Double, ByVal RndFac As Double) As Double
        '
        If OrgVal > Double.MinValue AndAlso OrgVal < Double.MaxValue Then
            If OrgVal <> 0 AndAlso RndFac <> 0 Then
                '
                Dim ClsBlw As Double, ClsAbv As Double
                Dim BlwCnt As Integer, AbvCnt As Integer
                '
                If OrgVal > 0 Then
                    ' BlwCnt is the truncated count of whole factors, so ClsBlw and ClsAbv are the
                    ' multiples on either side: 7.2 with 0.5 gives 14, 7.0 and 7.5.
                    BlwCnt = CInt(Fix(OrgVal / RndFac))
                    AbvCnt = BlwCnt + 1
                    '
                    ClsBlw = BlwCnt * RndFac
                    ClsAbv = AbvCnt * RndFac
                    '
                ElseIf OrgVal < 0 Then
                    ' Counts are taken on magnitudes, so ClsBlw is the multiple nearer zero and
                    ' ClsAbv the next one away: -7.2 with 0.5 gives -7.0 and -7.5.
                    BlwCnt = CInt(0 - Fix(Math.Abs(OrgVal) / Math.Abs(RndFac)))
                    AbvCnt = BlwCnt - 1
                    '
                    ClsBlw = 0 - Math.Abs(BlwCnt * RndFac)
                    ClsAbv = 0 - Math.Abs(AbvCnt * RndFac)
                    '
                End If
                '
                If Math.Abs(OrgVal - ClsBlw) > 0.00000001 Then
                    If RndFac > 0 Then
                        Return CType(IIf(OrgVal > 0, ClsAbv, ClsBlw), Double)
                        '
                    ElseIf RndFac < 0 Then
                        Return CType(IIf(OrgVal > 0, ClsBlw, ClsAbv), Double)
                    End If
                    '
                Else
                    Return OrgVal
                End If
                '
            Else
                Return OrgVal
            End If
        End If
        '
        Return OrgVal
        '
    End Function
    '
    Public Function RoundTo(ByVal RndVal As Double, ByVal DecPlc As Integer) As Double
        Return Math.Round(RndVal, DecPlc)
    End Function
    '
    Public Function Subtract(ByVal ChkVal As Double, ByVal SubVal As Double) As Double
        Return ChkVal - SubVal
    End Function
    '
    Public Function ToDegrees(ByVal OrgVal As Double) As Double
        Return CType(IIf(OrgVal = 0, 0.0, OrgVal / Math.PI * 180), Double)
    End Function
    '
    Public Function ToInteger(ByVal OrgVal As Double) As Integer
        ' Convert.ToInt32 rounds halves to the even integer, so 2.5 gives 2 and 3.5 gives 4.
        ' Values outside the Integer range throw OverflowException.
        Return Convert.ToInt32(OrgVal)
    End Function
    '
    Public Function ToRadians(ByVal OrgVal As Double) As Double
        Return CType(IIf(OrgVal = 0, 0.0, Math.PI * (OrgVal / 180)), Double)
    End Function
    '
    Public Function ToSingle(ByVal OrgVal As Double) As Single
        Return Convert.ToSingle(OrgVal)
    End Function
    '
    Public Function Variance(ByVal OrgVal As Double, ByVal CmpVal As Double) As Double
        ' The change is relative to OrgVal, so 50 to 75 gives 50. An OrgVal of zero yields
        ' Infinity or NaN rather than throwing.
        Return Math.Abs(((CmpVal - OrgVal) / OrgVal) * 100)
    End Function 'RETURNS THE PERCENTAGE BETWEEN TWO NUMBERS REGARDLESS OF SIGNAGE
    '
    Public Sub AddRange(ByRef ChkLst As List(Of Double), ByVal BegVal As Double, ByVal EndVal As Double, ByVal IncVal As Double)
        '
        Dim LcBeg As Double = BegVal
        Dim LcEnd As Double = EndVal
        Dim LcInc As Double = IncVal
        '
        If LcInc >= 0 Then
            ' Each value is LcBeg + StpCnt * LcInc rather than a running sum, so rounding error
            ' does not build up. The end counts when within FuzzEqual tolerance: 0 to 1 by 0.25
            ' adds 0, 0.25, 0.5, 0.75 and 1.
            Dim RndVal As Double = LcBeg
            Dim StpCnt As Long = 0
            Do Until (RndVal > LcEnd AndAlso Not FuzzEqual(RndVal, LcEnd))
                ChkLst.Add(RndVal)
                ' A zero increment adds the start value once and stops instead of looping forever.
                If LcInc = 0 Then Exit Do
                StpCnt += 1
                RndVal = LcBeg + StpCnt * LcInc
            Loop
        Else
            ' Counting down, 1 to 0 by -0.5 adds 1, 0.5 and 0. A start already below the end adds
            ' nothing.
            Dim RndVal As Double = LcBeg
            Dim StpCnt As Long = 0
            Do Until (RndVal < LcEnd AndAlso Not FuzzEqual(RndVal, LcEnd))
                ChkLst.Add(RndVal)
                StpCnt += 1
                RndVal = LcBeg + StpCnt * LcInc
            Loop
        End If
        '
    End Sub
    '
    Public Sub AddValues(ByRef PrcLst As List(Of Double), ByVal AddCnt As Integer, Optional ByVal AddVal As Double = Nothing)
        '
        For IdxOne As Integer = 0 To AddCnt - 1
            ' Omitting AddVal appends zeros, and a count below 1 adds nothing.
            PrcLst.Add(AddVal)
        Next
        '
    End Sub
    '
    Public Function Average(ByVal ChkLst As List(Of Double)) As Double
        '
        Dim TtlVal As Double = 0
        For Each DblVal As Double In ChkLst
            TtlVal += DblVal
        Next
        '
        Return TtlVal / SupExtInteger.ToDouble(ChkLst.Count)
        '
    End Function 'ACCEPTS LIST OF NUMBERS AND RETURNS THE AVERAGE
    '
    Public Structure DoublePair
        Dim Item1 As Double
        Dim Item2 As Double
    End Structure
    '
    Public Function Average(ByVal ChkLst As List(Of Double), ByVal ChkWgt As List(Of Double)) As Double
        '
        Average = 0
        Dim BldSum As Double, BldWgt As Double
        '
        For IdxLst As Integer = 0 To ChkLst.Count - 1
            ' ChkWgt needs at least as many items as ChkLst. Values 2 and 4 with weights 1 and 3
            ' give (2 + 12) / 4 = 3.5. A total weight of zero or less returns 0.
            BldSum += ChkLst(IdxLst) * ChkWgt(IdxLst)
            BldWgt += ChkWgt(IdxLst)
        Next
        '
        If BldWgt > 0 Then Average = BldSum / BldWgt
        '
    End Function
    '
    Public Sub CheckAdd(ByRef WrkLst As List(Of Double), ByVal ChkVal As Double)
        ' IndexOf tests exact equality, so values differing only by rounding noise are both added.
        If WrkLst.IndexOf(ChkVal) = -1 Then
            WrkLst.Add(ChkVal)
        End If
    End Sub
    '
    Public Function Closest(ByVal ChkLst As List(Of Double), ByVal NeaVal As Double, Optional ByVal AziCmp As Boolean = False) As Double
        '
        Closest = 0
        '
        Dim OthVal As Double = 0
        ' With a strict less-than, the first of several equally close values wins, and an empty
        ' list returns 0.
        Dim DifVal As Double = Double.MaxValue
        '
        If AziCmp = False Then                                              'COMPARE ZERO BASED NUMBERS ONLY
            '
            For Each LstVal As Double In ChkLst
                '
                OthVal = Math.Abs(NeaVal - LstVal)
                '
                If OthVal < DifVal Then
                    DifVal = OthVal
                    Closest = LstVal
                End If
                '
            Next
            '
        Else                                                                'COMPENSATE FOR AZIMUTH
            '
            Dim PriX As Double = 1 * Math.Cos(NeaVal * (Math.PI / 180))
            ' Each angle in degrees becomes a point on the unit circle and chord lengths are
            ' compared, so wrap-around counts: for 1, the value 359 beats 10.
            Dim PriY As Double = 1 * Math.Sin(NeaVal * (Math.PI / 180))
            Dim SecX As Double, SecY As Double
            Dim AngVal As Double
            '
            For Each LstVal As Double In ChkLst
                '
                SecX = 1 * Math.Cos(LstVal * (Math.PI / 180))
                SecY = 1 * Math.Sin(LstVal * (Math.PI / 180))
                '
                Dim TmpSpc As Double = PriX - SecX                          'THE SPACE BETWEEN THE POINTS
                AngVal = PriY - SecY
                '
                OthVal = Math.Sqrt((TmpSpc * TmpSpc) + (AngVal * AngVal))   'MANUAL PYTHAGOREAN CALCULATION FOR SPEED
                '
                If OthVal < DifVal Then
                    DifVal = OthVal
                    Closest = LstVal
                End If
                '
            Next
        End If
        '
    End Function
    '
    Public Function IsEqual(ByVal ChkLst As List(Of Double)) As Boolean
        '
        IsEqual = True
        ' Values are compared exactly with the first, with no tolerance. An empty or single-item
        ' list counts as equal.
        If ChkLst.Count > 1 Then
            '
            Dim PriVal As Double = ChkLst.Item(0)
            '
            For Each NxtVal As Double In ChkLst
                If Math.Abs(NxtVal - PriVal) > 0 Then
                    IsEqual = False
                    Exit For
                End If
            Next
            '
        End If
        '
    End Function
    '
    Public Function Maximum(ByVal ChkLst As List(Of Double)) As Double
        '
        Maximum = Double.MinValue
        '
        For Each DblVal As Double In ChkLst
            ' An empty list returns Double.MinValue.
            Maximum = Math.Max(Maximum, DblVal)
        Next
        '
    End Function 'RETURNS THE HIGHEST VALUE FROM A LIST OF NUMBERS
    '
    Public Function Median(ByVal ChkLst As List(Of Double)) As Double
        '
        Median = 0
        '
        If ChkLst.Count = 1 Then
            Median = ChkLst(0)
            '
        ElseIf ChkLst.Count > 1 Then
            '
            ChkLst.Sort()
            '
            If ChkLst.Count Mod 2 = 1 Then                                  'ODD NUMBER
                '
                Dim OddIdx As Integer = CInt(Fix(ChkLst.Count * 0.5))
                ' The caller's list has been sorted in place. With five items, Fix(2.5) gives
                ' index 2, the middle value.
                Median = ChkLst(OddIdx)
                '
            Else                                                            'EVEN NUMBER
                '
                Dim EvnIdx As Integer = CInt(Fix(ChkLst.Count * 0.5) - 1)
                ' With four items, EvnIdx is 1, so items 1 and 2 are averaged. An empty list
                ' returns 0.
                Median = (ChkLst(EvnIdx) + ChkLst(EvnIdx + 1)) * 0.5
                '
            End If
        End If
        '
    End Function 'RETURNS THE MEDIAN OF A LIST OF NUMBERS
    '
    Public Function Minimum(ByVal ChkLst As List(Of Double)) As Double
        '
        Minimum = Double.MaxValue
        '
        For Each DblVal As Double In ChkLst
            ' An empty list returns Double.MaxValue.
            Minimum = Math.Min(Minimum, DblVal)
        Next
        '
    End Function 'RETURNS THE SMALLEST VALUE IN A LIST OF NUMBERS
    '
    Public Sub SetValues(ByRef PrcLst As List(Of Double), ByVal AddCnt As Integer, Optional ByVal AddVal As Double = Nothing)
        '
        PrcLst = New List(Of Double)(AddCnt)
        '
        For IdxOne As Integer = 0 To AddCnt - 1
            ' The caller's variable gets a new list, so earlier contents are dropped and other
            ' references keep the old list. A negative AddCnt makes the List constructor throw.
            PrcLst.Add(AddVal)
        Next
        '
    End Sub
    '
    Public Function Total(ByVal ChkLst As List(Of Double)) As Double
        '
        Total = 0
        '
        For Each DblVal As Double In ChkLst
            Total += DblVal
        Next
        '
    End Function 'RETURNS THE SUM OF A LIST OF NUMBERS
    '
End Module
