' Converts lineweights between integer codes in hundredths of a millimetre and the text shown to
' users, in millimetres or inches. WeightIndex parses text into a code, WeightToString formats a
' code back into text, and WeightList supplies the selectable values in ascending order. Each
' numeric value in either list has a matching case in WeightIndex. The codes -3, -2 and -1 stand
' for Default, ByBlock and ByLayer, and a mode argument of -1 means the unit is read from the
' LWUNITS system variable.
Imports AcadApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module SupGenWeights
    Public Function WeightIndex(ByVal StrVal As String) As Integer
        ' -3 (Default) is the result both for "Default" in any letter case and for any value that
        ' matches no case below.
        WeightIndex = -3
        '
        If Not StrVal.ToUpper.Equals("DEFAULT") Then
            '
            StrVal = StrVal.Replace("mm", "")
            StrVal = StrVal.Replace("""", "")
            ' Formatting to three decimals lets "0.25" match as "0.250" and rounds inch input, so
            ' 0.0394 becomes "0.039" and returns 100.
            StrVal = SupExtStrings.ToSingle(StrVal).ToString("0.000")
            Select Case StrVal
                Case "0.000", "0.000" : Return 0
                'inch
                Case "0.050", "0.002" : Return 5
                Case "0.090", "0.004" : Return 9
                Case "0.130", "0.005" : Return 13
                Case "0.150", "0.006" : Return 15
                Case "0.180", "0.007" : Return 18
                Case "0.200", "0.008" : Return 20
                Case "0.250", "0.010" : Return 25
                Case "0.300", "0.012" : Return 30
                Case "0.350", "0.014" : Return 35
                Case "0.400", "0.016" : Return 40
                Case "0.500", "0.020" : Return 50
                Case "0.530", "0.021" : Return 53
                Case "0.600", "0.024" : Return 60
                Case "0.700", "0.028" : Return 70
                Case "0.800", "0.031" : Return 80
                Case "0.900", "0.035" : Return 90
                Case "1.000", "0.039" : Return 100
                Case "1.060", "0.042" : Return 106
                Case "1.200", "0.047" : Return 120
                Case "1.400", "0.055" : Return 140
                Case "1.580", "0.062" : Return 158
                Case "2.000", "0.079" : Return 200
                Case "2.110", "0.083" : Return 211
            End Select
            '
        End If
        '
    End Function
    ''' <summary>
    ''' pMode 1 gives millimetres with two decimals, and any other mode gives inches with three
    ''' decimals; pSuffix appends "mm" or a double quote.
    ''' </summary>
    Public Function WeightToString(ByVal inVal As Single, ByVal pMode As Integer, ByVal pSuffix As Boolean) As String
        WeightToString = "ByLayer"
        If inVal = -3 Then WeightToString = "Default" : Exit Function
        If inVal = -2 Then WeightToString = "ByBlock" : Exit Function
        If inVal = -1 Then WeightToString = "ByLayer" : Exit Function
        If pMode = -1 Then pMode = CInt(AcadApplication.GetSystemVariable("LWUNITS"))
        '
        Select Case pMode
            Case 1
                ' Example: code 25 becomes 0.25, shown as "0.25" or "0.25mm".
                Dim TmpVal As Single = CSng(inVal / 100)
                WeightToString = Format(TmpVal, "0.00")
                If pSuffix Then WeightToString += "mm"
            Case Else
                ' The three divisions together divide by 2540, turning hundredths of a millimetre
                ' into inches: 25 gives 0.00984, formatted as "0.010".
                Dim TmpVal As Single = CSng(inVal / 2.54)
                TmpVal = CSng(TmpVal / 100)
                TmpVal = CSng(TmpVal / 10)
                WeightToString = Format(TmpVal, "0.000")
                If pSuffix Then WeightToString += CStr(Chr(34))
        End Select
        '
    End Function
    ''' <summary>
    ''' inMod 0 gives inch values, 1 gives millimetre values and -1 follows LWUNITS; any other value
    ''' returns an empty list.
    ''' </summary>
    Public Function WeightList(ByVal inMod As Integer) As List(Of String)
        WeightList = New List(Of String)
        If inMod = -1 Then inMod = CInt(AcadApplication.GetSystemVariable("LWUNITS"))
        Select Case inMod
            Case 0
                Dim StrAry() As String = New String() {"Default", "0.000", "0.002", "0.004",
                          "0.005", "0.006", "0.007", "0.008", "0.010", "0.012", "0.014",
                          "0.016", "0.020", "0.021", "0.024", "0.028", "0.031", "0.035",
                          "0.039", "0.042", "0.047", "0.055", "0.062", "0.079", "0.083"}
                WeightList.AddRange(StrAry)
            Case 1
                Dim StrAry() As String = New String() {"Default", "0.00", "0.05", "0.09",
                          "0.13", "0.15", "0.18", "0.20", "0.25", "0.30", "0.35", "0.40",
                          "0.50", "0.53", "0.60", "0.70", "0.80", "0.90", "1.00", "1.06", "1.20",
                          "1.40", "1.58", "2.00", "2.11"}
                WeightList.AddRange(StrAry)
        End Select
    End Function
End Module
