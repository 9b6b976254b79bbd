' Extension routines on Double and List(Of Double): tolerant comparison, arithmetic wrappers,
' degree and radian conversion, rounding to a multiple, sign helpers, and list filling, searching
' and statistics. FuzzEqual, with its default tolerance of 0.00000001, decides Between when both
' bounds coincide and decides whether AddRange has reached its end value. Several list routines
' act on the caller's list. Median sorts it in place; AddRange, AddValues and CheckAdd append to
' it; and SetValues replaces the caller's variable with a new list.
Imports System
Public Module SupGenDouble
#Region "Structures............."
    Public Structure DoublePair
        Dim Item1 As Double
        Dim Item2 As Double
    End Structure
#End Region

#Region "Compare Routines......."
    <Runtime.CompilerServices.Extension()> _
    Public Function Between(ByVal ChkVal As Double, ByVal ValOne As Double, ByVal ValTwo As Double) As Boolean
        Between = False
        ' Bounds may come in either order and are inclusive. A tolerance is used only when they
        ' are equal, so 1.000000005 lies between 1 and 1, while unequal bounds compare exactly.
        If ValTwo > ValOne Then
            If (ChkVal >= ValOne) AndAlso (ChkVal <= ValTwo) Then Between = True
        ElseIf ValTwo < ValOne Then
            If (ChkVal >= ValTwo) AndAlso (ChkVal <= ValOne) Then Between = True
        ElseIf ValTwo = ValOne Then
            Between = FuzzEqual(ChkVal, ValOne)
        End If
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function FuzzEqual(ByVal PriVal As Double, ByVal SecVal As Double, Optional ByVal FuzAmt As Double = 0.00000001) As Boolean
        ' Equal values leave DifVal at zero, so they count as equal for any non-negative FuzAmt.
        Dim DifVal As Double = 0.0

        'check for difference dependant upon which is greater
        If PriVal < SecVal Then
            DifVal = Math.Abs(SecVal - PriVal)
        ElseIf PriVal > SecVal Then
            DifVal = Math.Abs(PriVal - SecVal)
        End If

        'if difference is within fuzz factor return true
        Return (DifVal <= FuzAmt)
    End Function
#End Region

#Region "Add Routines..........."
    <Runtime.CompilerServices.Extension()> _
    Public Function Add(ByVal ChkVal As Double, ByVal AddVal As Double) As Double
        Return ChkVal + AddVal
    End Function
#End Region

#Region "Divide Routines........"
    <Runtime.CompilerServices.Extension()> _
    Public Function DivideBy(ByVal ChkVal As Double, ByVal DivFac As Double) As Double
        ' Division by zero follows Double rules and yields infinity or NaN rather than throwing.
        Return ChkVal / DivFac
    End Function
#End Region

#Region "Multiply Routines......"
    <Runtime.CompilerServices.Extension()> _
    Public Function MultiplyBy(ByVal ChkVal As Double, ByVal MulFac As Double) As Double
        Return ChkVal * MulFac
    End Function
#End Region

#Region "Subtract Routines......"
    <Runtime.CompilerServices.Extension()> _
    Public Function Subtract(ByVal ChkVal As Double, ByVal SubVal As Double) As Double
        Return ChkVal - SubVal
    End Function
#End Region

#Region "Convert Routines......."
    <Runtime.CompilerServices.Extension()> _
    Public Function ToDegrees(ByVal OrgVal As Double) As Double
        ' Divides by π and multiplies by 180, so Math.PI / 2 becomes 90.
        Return CDbl(IIf(OrgVal = 0, 0.0, OrgVal / Math.PI * 180.0))
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function ToInteger(ByVal OrgVal As Double) As Integer
        ' Convert.ToInt32 rounds to the nearest integer with ties to even, so 2.5 gives 2 and 3.5
        ' gives 4. Values outside the Integer range throw OverflowException.
        Return System.Convert.ToInt32(OrgVal)
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function ToRadians(ByVal OrgVal As Double) As Double
        ' Multiplies by π over 180, so 180 becomes Math.PI.
        Return CDbl(IIf(OrgVal = 0, 0.0, Math.PI * (OrgVal / 180.0)))
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function ToSingle(ByVal OrgVal As Double) As Single
        Return System.Convert.ToSingle(OrgVal)
    End Function
#End Region

#Region "Round Routines........."
    <Runtime.CompilerServices.Extension()> _
    Public Function RoundBy(ByVal OrgVal As Double, ByVal RndFac As Double) As Double
        'rounds original number by factor
        '[MinVal] <- (-) -- (+) -> [MaxVal]
        Dim CurVal As Integer, EndVal As Integer, MinVal As Double, MaxVal As Double

        'check for validity
        If (OrgVal > Double.MinValue AndAlso OrgVal < Double.MaxValue) Then
            ' Infinite values, NaN and the extreme Double values fail the range test above and
            ' come back unchanged, as do a zero value or a zero factor.
            If (OrgVal <> 0 AndAlso RndFac <> 0) Then

                'get range
                If OrgVal > 0 Then
                    ' With a positive value and factor, MinVal and MaxVal are the multiples just
                    ' below and above: 7 by 5 gives CurVal 1, MinVal 5 and MaxVal 10. CInt throws
                    ' OverflowException when the quotient exceeds the Integer range.
                    CurVal = CInt(Fix(OrgVal / RndFac))
                    EndVal = CurVal + 1
                    MinVal = CurVal * RndFac
                    MaxVal = EndVal * RndFac
                ElseIf OrgVal < 0 Then
                    ' For a negative value the magnitudes are used, so -7 by 5 gives CurVal -1,
                    ' MinVal -5 and MaxVal -10.
                    CurVal = CInt(-(Fix(Math.Abs(OrgVal) / Math.Abs(RndFac))))
                    EndVal = CurVal - 1
                    MinVal = -(Math.Abs(CurVal * RndFac))
                    MaxVal = -(Math.Abs(EndVal * RndFac))
                End If

                'return appropriate value
                Dim ModVal As Double = OrgVal - MinVal
                ' A value within 0.00000001 of MinVal is already a multiple and is returned as is,
                ' such as 10 by 5. Otherwise a positive factor rounds toward positive infinity, 7
                ' to 10 and -7 to -5, and a negative factor on a negative value rounds away from
                ' zero, -7 to -10.
                If Math.Abs(ModVal) > 0.00000001 Then
                    If RndFac > 0 Then
                        Return CDbl(IIf((OrgVal > 0), MaxVal, MinVal))
                    ElseIf RndFac < 0 Then
                        Return CDbl(IIf((OrgVal > 0), MinVal, MaxVal))
                    End If
                Else
                    Return OrgVal
                End If
            Else
                Return OrgVal
            End If
        End If

        'in case rounding to supplied double out of range
        Return OrgVal
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function RoundTo(ByVal RndVal As Double, ByVal DecPlc As Integer) As Double
        ' Math.Round with no mode rounds midpoints to even, so 0.125 to 2 places gives 0.12.
        Return Math.Round(RndVal, DecPlc)
    End Function
#End Region

#Region "Computation Routines..."
    <Runtime.CompilerServices.Extension()> _
    Public Function Inverted(ByVal ChkVal As Double) As Double
        'intended for use with degrees
        If ChkVal < 0 Then
            Return Math.Abs(ChkVal)
        ElseIf ChkVal > 0 Then
            Return 0 - ChkVal
        Else
            Return ChkVal
        End If
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Negative(ByVal ChkVal As Double) As Double
        ' Returns negative value
        Return 0 - Math.Abs(ChkVal)
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Positive(ByVal ChkVal As Double) As Double
        Return Math.Abs(ChkVal)
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Remainder(ByVal PriVal As Double, ByVal SecVal As Double) As Double
        ' IEEERemainder takes the quotient rounded to the nearest integer, so its result can be
        ' negative before Abs. For example, 7 and 4 give 7 - 2*4 = -1, returned as 1, not the 3
        ' that Mod gives.
        Return Math.Abs(Math.IEEERemainder(PriVal, SecVal))
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Variance(ByVal OrgVal As Double, ByVal CmpVal As Double) As Double
        ' Gives the percentage change relative to OrgVal, so 50 against 60 gives 20. An OrgVal of
        ' zero yields infinity or NaN.
        Return Math.Abs((CmpVal - OrgVal) / OrgVal * 100)
    End Function
#End Region

#Region "List Routines........."
    <Runtime.CompilerServices.Extension()> _
    Public Sub AddRange(ByRef ChkLst As List(Of Double), ByVal BegVal As Double, ByVal EndVal As Double, ByVal IncVal As Double)
        ' Each value is counted from BegVal, so no rounding builds up, and EndVal is included within
        ' the fuzz: 0 to 0.3 step 0.1 adds 0, 0.1, 0.2 and 0.3. A negative IncVal counts down, and
        ' a zero IncVal adds BegVal once.
        Dim CurVal As Double = BegVal
        Dim StpCnt As Long = 0
        ' Nothing is added when BegVal already lies past EndVal in the counting direction,
        ' including a zero IncVal with BegVal above EndVal.
        Do Until (If(IncVal < 0, CurVal < EndVal, CurVal > EndVal) AndAlso Not FuzzEqual(CurVal, EndVal))
            ChkLst.Add(CurVal)
            If IncVal = 0 Then Exit Do
            StpCnt += 1
            CurVal = BegVal + StpCnt * IncVal
        Loop
    End Sub
    <Runtime.CompilerServices.Extension()> _
    Public Sub AddValues(ByRef PrcLst As List(Of Double), ByVal AddCnt As Integer, Optional ByVal AddVal As Double = 0.0)
        ' A zero or negative AddCnt adds nothing.
        For IntCnd As Integer = 0 To AddCnt - 1
            PrcLst.Add(AddVal)
        Next
    End Sub
    <Runtime.CompilerServices.Extension()> _
    Public Function Average(ByVal ChkLst As List(Of Double)) As Double
        Dim CurVal As Double
        Dim TotVal As Double = 0.0
        For Each CurVal In ChkLst
            TotVal += CurVal
        Next
        Return TotVal / ChkLst.Count.ToDouble()
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Average(ByVal ChkLst As List(Of Double), ByVal ChkWgt As List(Of Double)) As Double
        'calculates weighted average
        'ChkLst = list of data
        'ChkWgt = list of weights
        Dim TtlWgt As Double = 0
        Dim AvgVal As Double = 0.0
        Dim ValSum As Double = 0.0
        ' Weights pair with values by index, so ChkWgt needs at least as many entries as ChkLst,
        ' and extra weights are ignored. Values 10 and 20 weighted 1 and 3 give (10 + 60) / 4 =
        ' 17.5.
        For IntCnt As Long = 0 To ChkLst.Count - 1
            ValSum += (ChkLst(CInt(IntCnt)) * ChkWgt(CInt(IntCnt)))
            TtlWgt += ChkWgt(CInt(IntCnt))
        Next

        ' A zero or negative total weight, including that of an empty list, returns 0.0.
        If TtlWgt > 0 Then AvgVal = ValSum / TtlWgt
        Return AvgVal
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Sub CheckAdd(ByRef WrkLst As List(Of Double), ByVal ChkVal As Double)
        ' IndexOf matches exactly, so values differing only by rounding noise are both added.
        If WrkLst.IndexOf(ChkVal) = -1 Then WrkLst.Add(ChkVal)
    End Sub
    <Runtime.CompilerServices.Extension()> _
    Public Function Closest(ByVal ChkLst As List(Of Double), ByVal NeaVal As Double, Optional ByVal AziCmp As Boolean = False) As Double
        Dim NdxDbl As Double = 0.0
        Dim VerDif As Double = 0.0
        Dim HzlDif As Double = 0.0
        Dim TmpDif As Double = Double.MaxValue
        ' The strict less-than keeps the earliest of equally close values, and an empty list
        ' returns 0.0.
        If Not AziCmp Then

            'cartesian solution

            'check differences
            For Each ChkVal As Double In ChkLst
                VerDif = Math.Abs(NeaVal - ChkVal)

                'if new lower set new
                If VerDif < TmpDif Then TmpDif = VerDif : NdxDbl = ChkVal
            Next
        Else

            'polar solution

            'get polar point
            Dim OrgX As Double = 1.0 * Math.Cos(NeaVal * GenMath.EPi)
            ' Each value is placed on the unit circle from its cosine and sine after scaling by
            ' GenMath.EPi. Closeness is the straight-line distance between those points rather
            ' than the raw difference.
            Dim OrgY As Double = 1.0 * Math.Sin(NeaVal * GenMath.EPi)
            Dim ChkX As Double
            Dim ChkY As Double

            'check differences
            For Each ChkVal As Double In ChkLst

                'get polar point
                ChkX = 1.0 * Math.Cos(ChkVal * GenMath.EPi)
                ChkY = 1.0 * Math.Sin(ChkVal * GenMath.EPi)
                HzlDif = OrgX - ChkX
                VerDif = OrgY - ChkY
                VerDif = Math.Sqrt(HzlDif * HzlDif + VerDif * VerDif)

                'if new lower set new
                If VerDif < TmpDif Then TmpDif = VerDif : NdxDbl = ChkVal
            Next
        End If

        Return NdxDbl
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function IsEqual(ByVal ChkLst As List(Of Double)) As Boolean
        IsEqual = True
        If ChkLst.Count > 1 Then
            Dim HldVal As Double = ChkLst(0)
            For Each CurVar As Double In ChkLst
                ' Entries are compared exactly with the first, with no tolerance; empty and
                ' single-entry lists count as equal.
                If Math.Abs(CurVar - HldVal) > 0 Then IsEqual = False : Exit Function
            Next
        End If
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Maximum(ByVal ChkLst As List(Of Double)) As Double
        ' An empty list returns Double.MinValue as its maximum.
        Dim MaxVal As Double = Double.MinValue
        For Each ChkVal As Double In ChkLst
            MaxVal = Math.Max(MaxVal, ChkVal)
        Next
        Return MaxVal
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Median(ByVal ChkLst As List(Of Double)) As Double
        Median = 0.0
        ' An empty list skips both branches and returns 0.0.
        If ChkLst.Count = 1 Then
            Median = ChkLst(0)
        ElseIf ChkLst.Count > 1 Then
            ' Sort reorders the caller's list in place.
            ChkLst.Sort()
            If ChkLst.Count Mod 2 = 1 Then
                ' An odd count takes the middle index, so 5 entries give index 2.
                Median = ChkLst(CInt(Fix(ChkLst.Count * 0.5)))
            Else
                ' An even count averages the two middle entries, so 4 entries give HldDbl 1 and
                ' use indices 1 and 2.
                Dim HldDbl As Integer = CInt(Fix(ChkLst.Count * 0.5) - 1)
                Dim HldVal As Double = ChkLst(HldDbl) + ChkLst(HldDbl + 1)

                Median = HldVal * 0.5
            End If
        End If
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Function Minimum(ByVal ChkLst As List(Of Double)) As Double
        ' An empty list returns Double.MaxValue as its minimum.
        Dim MinVal As Double = Double.MaxValue
        For Each ChkVal As Double In ChkLst
            MinVal = Math.Min(MinVal, ChkVal)
        Next
        Return MinVal
    End Function
    <Runtime.CompilerServices.Extension()> _
    Public Sub SetValues(ByRef PrcLst As List(Of Double), ByVal AddCnt As Integer, Optional ByVal AddVal As Double = 0.0)
        ' The caller's variable is replaced by a new list of AddCnt copies of AddVal, dropping its
        ' old contents. A negative AddCnt makes the List constructor throw
        ' ArgumentOutOfRangeException.
        PrcLst = New List(Of Double)(AddCnt)
        For IntCnd As Integer = 0 To AddCnt - 1
            PrcLst.Add(AddVal)
        Next
    End Sub
    <Runtime.CompilerServices.Extension()> _
    Public Function Total(ByVal ChkLst As List(Of Double)) As Double
        Dim CurVal As Double
        Dim TtlVal As Double = 0.0
        For Each CurVal In ChkLst
            TtlVal += CurVal
        Next
        Return TtlVal
    End Function
#End Region

End Module
