''' <summary>
''' Converts lineweights between three forms. WeightIndex reads text such as "0.25mm" or an inch
''' value and returns an integer in hundredths of a millimetre. In that integer, -3, -2 and -1 stand
''' for Default, ByBlock and ByLayer. WeightToString writes the integer back as millimetre or inch
''' text. WeightList supplies the choices as text in the same order as WeightIndex's cases, with
''' Default first. When a mode of -1 is passed, the unit comes from the LWUNITS system variable.
''' </summary>
Public Module SupGenWeights
  ''' <summary>
  ''' Each Case pairs a millimetre value with its inch equivalent, so "0.25mm" and "0.010" both give
  ''' 25. Text that matches no Case keeps the starting -3, the same result as "Default".
  ''' </summary>
  Public Function WeightIndex(ByVal StrVal As String) As Integer
    ' 
    ' List of Weights
    ' ----------------------------------
    Dim RetVal As Integer = -3
    ' Default is matched without regard to case, so "default" also returns -3.
    If Not StrVal.ToUpper.Equals("DEFAULT") Then
      ' 
      ' Remove unit suffixes
      ' ----------------
      StrVal = StrVal.Replace("mm", "")
      ' Only lowercase "mm" is stripped above. This Replace removes the inch mark.
      StrVal = StrVal.Replace("""", "")
      '
      ' Compare to value
      ' -----------------
      Dim wTemp As Single = SupExtStrings.ToSingle(StrVal)
      ' Reformatting to three decimals makes "0.25" and "0.25mm" both compare as "0.250". The text
      ' uses a period as decimal separator, whatever the current culture.
      StrVal = wTemp.ToString("0.000", Globalization.CultureInfo.InvariantCulture)
      '
      ' Possible values
      ' ------------------
      Select Case StrVal
        Case "0.000", "0.000"
          RetVal = 0
        Case "0.050", "0.002"
          RetVal = 5
        Case "0.090", "0.004"
          RetVal = 9
        Case "0.130", "0.005"
          RetVal = 13
        Case "0.150", "0.006"
          RetVal = 15
        Case "0.180", "0.007"
          RetVal = 18
        Case "0.200", "0.008"
          RetVal = 20
        Case "0.250", "0.010"
          RetVal = 25
        Case "0.300", "0.012"
          RetVal = 30
        Case "0.350", "0.014"
          RetVal = 35
        Case "0.400", "0.016"
          RetVal = 40
        Case "0.500", "0.020"
          RetVal = 50
        Case "0.530", "0.021"
          RetVal = 53
        Case "0.600", "0.024"
          RetVal = 60
        Case "0.700", "0.028"
          RetVal = 70
        Case "0.800", "0.031"
          RetVal = 80
        Case "0.900", "0.035"
          RetVal = 90
        Case "1.000", "0.039"
          RetVal = 100
        Case "1.060", "0.042"
          RetVal = 106
        Case "1.200", "0.047"
          RetVal = 120
        Case "1.400", "0.055"
          RetVal = 140
        Case "1.580", "0.062"
          RetVal = 158
        Case "2.000", "0.079"
          RetVal = 200
        Case "2.110", "0.083"
          RetVal = 211
      End Select
    End If
    Return RetVal
  End Function
  ''' <summary>
  ''' inVal is in hundredths of a millimetre. Mode 1 divides by 100 to get millimetres. Any other
  ''' mode divides by 2.54 and then by 1000 in total to get inches. For 25 that gives "0.25", or 25
  ''' / 2540 = 0.00984, written "0.010". Format uses the current culture's decimal separator.
  ''' </summary>
  Public Function WeightToString(ByVal inVal As Single, ByVal pMode As Integer, ByVal pSuffix As Boolean) As String
    Dim RetVal As String
    If inVal = -3 Then
      RetVal = "Default"
    ElseIf inVal = -2 Then
      RetVal = "ByBlock"
    ElseIf inVal = -1 Then
      RetVal = "ByLayer"
    Else
      If pMode = -1 Then pMode = CType(Bricscad.ApplicationServices.Application.GetSystemVariable("LWUNITS"), Integer)
      Dim wVal As Single = inVal
      If pMode = 1 Then
        ' metric in millimeters format := 0.00
        wVal /= 100
        RetVal = Format(wVal, "0.00")
        If pSuffix Then RetVal &= "mm"
      Else
        'Imperial( inches format := 0.000 ) 
        wVal /= 2.54
        wVal /= 100
        wVal /= 10
        RetVal = Format(wVal, "0.000")
        If pSuffix Then RetVal &= """"
      End If
    End If
    Return RetVal
  End Function
  ''' <summary>
  ''' Mode 0 gives inch strings and mode 1 gives millimetre strings. Any other value after the
  ''' LWUNITS lookup returns an empty list. Index 0 is "Default", and each later index follows the
  ''' Case order of WeightIndex, so the position of an entry matches the weight it stands for.
  ''' </summary>
  Public Function WeightList(ByVal inMod As Integer) As List(Of String)
    '
    ' Returns list of weight in (inMode)'s unit
    ' 
    Dim workWeights As New List(Of String)
    If inMod = -1 Then inMod = CType(Bricscad.ApplicationServices.Application.GetSystemVariable("LWUNITS"), Integer)
    Select Case inMod
      Case 0
        Dim retValI = {"Default", "0.000", "0.002", "0.004", "0.005", "0.006",
          "0.007", "0.008", "0.010", "0.012",
          "0.014", "0.016", "0.020", "0.021",
          "0.024", "0.028", "0.031", "0.035",
          "0.039", "0.042", "0.047", "0.055",
          "0.062", "0.079", "0.083"}
        workWeights.AddRange(retValI)
      Case 1
        Dim retValM = {"Default", "0.00", "0.05", "0.09", "0.13", "0.15",
          "0.18", "0.20", "0.25", "0.30",
          "0.35", "0.40", "0.50", "0.53",
          "0.60", "0.70", "0.80", "0.90",
          "1.00", "1.06", "1.20", "1.40",
          "1.58", "2.00", "2.11"}
        workWeights.AddRange(retValM)
    End Select
    Return workWeights
  End Function
End Module
