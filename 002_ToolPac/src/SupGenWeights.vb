Imports IcadApp = IntelliCAD.ApplicationServices.Core

Public Module SupGenWeights

    ''' <summary>
    ''' Find enumerated integer based on Weight given by string argument
    ''' </summary>
    ''' <param name="StrVal">String which should represent a weight value in Millimeters</param>
    ''' <returns>Integer equal Enumerated integer with values in 1/100mm</returns>
    Public Function WeightIndex(StrVal As String) As Integer
        ' -3 (Default) is also the result for any text that matches no table entry, since there is
        ' no Case Else.
        WeightIndex = -3
        If StrVal.ToUpper.Equals("DEFAULT") Then Exit Function

        ' Purge suffix of value with arbitrary Units for Readability
        StrVal = StrVal.Replace("mm", "") : StrVal = StrVal.Replace("""", "")
        Dim wgt As Single = ToSingle(StrVal)
        ' Reformatting to three decimals lets "0.5" and "0.50mm" both match "0.500". Each inch
        ' entry is the millimetre value / 25.4, rounded; for example 0.25 mm gives 0.00984, which
        ' becomes "0.010".
        StrVal = wgt.ToString("0.000")
        Select Case StrVal
            Case "0.000" : WeightIndex = 0
            Case "0.050", "0.002" : WeightIndex = 5
            Case "0.090", "0.004" : WeightIndex = 9
            Case "0.130", "0.005" : WeightIndex = 13
            Case "0.150", "0.006" : WeightIndex = 15
            Case "0.180", "0.007" : WeightIndex = 18
            Case "0.200", "0.008" : WeightIndex = 20
            Case "0.250", "0.010" : WeightIndex = 25
            Case "0.300", "0.012" : WeightIndex = 30
            Case "0.350", "0.014" : WeightIndex = 35
            Case "0.400", "0.016" : WeightIndex = 40
            Case "0.500", "0.020" : WeightIndex = 50
            Case "0.530", "0.021" : WeightIndex = 53
            Case "0.600", "0.024" : WeightIndex = 60
            Case "0.700", "0.028" : WeightIndex = 70
            Case "0.800", "0.031" : WeightIndex = 80
            Case "0.900", "0.035" : WeightIndex = 90
            Case "1.000", "0.039" : WeightIndex = 100
            Case "1.060", "0.042" : WeightIndex = 106
            Case "1.200", "0.047" : WeightIndex = 120
            Case "1.400", "0.055" : WeightIndex = 140
            Case "1.580", "0.062" : WeightIndex = 158
            Case "2.000", "0.079" : WeightIndex = 200
            Case "2.110", "0.083" : WeightIndex = 211

        End Select
        Return WeightIndex
    End Function

    ''' <summary>
    ''' inVal is in 1/100 mm. The values -3, -2 and -1 are returned as names before any unit is
    ''' looked up, and a pMode of -1 takes the unit from LWUNITS.
    ''' </summary>
    Public Function WeightToString(ByVal inVal As Single, ByVal pMode As Integer, ByVal pSuffix As Boolean) As String
        ' Purpose : To return the given weight value or constant as a String
        ' Input   : inVal = Weight enumeration value
        '           pMode = Weight Mode, -1 for global mode, else 1 for Metric or not 1 for Imperial
        '           pSuffix as Boolean, If true, Suffix will be appended (""" or mm as part of string if string represents weight value
        ' Returns : String representing weight value
        WeightToString = ""
        ' Override all global settings if Enumerated Weights are expected
        If inVal = -3 Then WeightToString = "Default" : Exit Function
        If inVal = -2 Then WeightToString = "ByBlock" : Exit Function
        If inVal = -1 Then WeightToString = "ByLayer" : Exit Function

        ' Get current of given WeightMode is not indicates otherwise
        If pMode = -1 Then pMode = CInt(IcadApp.Application.GetSystemVariable("LWUNITS"))
        Dim Value As Single = inVal
        If pMode = 1 Then
            ' 1/100 mm to mm: 25 becomes "0.25".
            Value /= 100.0 : WeightToString = Format(Value, "0.00")
            If pSuffix Then WeightToString &= "mm"
            Exit Function
        End If
        ' Convert native to INCHES
        Value /= 2.54 : Value = Value / 100.0 : Value /= 10.0 : WeightToString = Format(Value, "0.000")
        If pSuffix Then WeightToString &= """"
    End Function

    Public Function WeightList(ByVal inMod As Integer) As List(Of String)
        ' Purpose: Return a list with possible string values for weights based on Values in 1/100mm
        '          and given ValueMode 0 for INCHES or 1 for METRIC
        WeightList = New List(Of String)
        ' Get current of given WeightMode is not indicates otherwise
        If inMod = -1 Then inMod = CInt(IcadApp.Application.GetSystemVariable("LWUNITS"))
        ' Any mode other than 0 or 1 gives an empty list. Entries follow the WeightIndex table
        ' order with "Default" first, and each one matches a WeightIndex case after reformatting.
        Select Case inMod
            Case 0 : WeightList.AddRange({"Default", "0.000", "0.002", "0.004", "0.005", "0.006",
                                     "0.007", "0.008", "0.010", "0.012", "0.014", "0.016",
                                     "0.020", "0.021", "0.024", "0.028", "0.031", "0.035",
                                     "0.039", "0.042", "0.047", "0.055", "0.062", "0.079", "0.083"})
            Case 1 : WeightList.AddRange({"Default", "0.00", "0.05", "0.09", "0.13", "0.15", "0.18",
                                    "0.20", "0.25", "0.30", "0.35", "0.40", "0.50",
                                    "0.53", "0.60", "0.70", "0.80", "0.90", "1.00",
                                    "1.06", "1.20", "1.40", "1.58", "2.00", "2.11"})
        End Select
    End Function

End Module
