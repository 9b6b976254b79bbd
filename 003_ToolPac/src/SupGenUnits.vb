' Maps drawing unit codes to names and names back to codes, and computes conversion factors
' between two units. Zero and the positive codes follow the INSUNITS values, while negative codes
' add degrees and surveying units. UnitScale handles the surveying pairs itself before falling
' back to UnitsConverter. A value of -1 stands for the current drawing's INSUNITS in UnitName and
' UnitScale, and it is also what UnitValue returns for an unknown name.
Imports System.Math
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices

Public Module SupGenUnits

  Public Enum UnitEnum As Integer
    Degrees = -6
    Rods = -5
    Links = -4
    Chains = -3
    IntFt = -2
    Unspecified = 0
    ''' <summary>
    ''' Output shares the value 2 with Feet, so both names denote the same enum value and match the
    ''' same Case.
    ''' </summary>
    Output = 2
    Inches = 1
    Feet = 2
    Miles = 3
    Millimeters = 4
    Centimeters = 5
    Meters = 6
    Kilometers = 7
    Microinches = 8
    Mils = 9
    Yards = 10
    Angstroms = 11
    Nanometers = 12
    Microns = 13
    Decimeters = 14
    Dekameters = 15
    Hectometers = 16
    Gigameters = 17
    Astronomical = 18
    LightYears = 19
    Parsecs = 20
    SurveyFeetUS = 21
  End Enum

  ''' <summary>
  ''' Return the minimum unit enumeration value in drive order.
  ''' </summary>
  ''' <returns>Minimum value as Integer</returns>
  ''' <remarks></remarks>
  Public Function UnitMin() As Integer
    ' Degrees is the lowest member value, -6.
    Return UnitEnum.Degrees
  End Function

  ''' <summary>
  ''' Return the maximum unit enumeration value in drive order.
  ''' </summary>
  ''' <returns>Maxumum value as Integer</returns>
  ''' <remarks></remarks>
  Public Function UnitMax() As Integer
    Return UnitEnum.Parsecs
  End Function

  ''' <summary>
  ''' Return name of a units value.
  ''' </summary>
  ''' <param name="UniNum">Value (optional).</param>
  ''' <returns>Units name as String</returns>
  ''' <remarks></remarks>
  Public Function UnitName(Optional ByVal UniNum As UnitEnum = -1) As String
    Dim Res As String = "Other"
    ' The default -1 is not a member; it triggers a read of the drawing's INSUNITS. Codes with no
    ' Case, such as -7 or 22, leave the result as "Other".
    If UniNum = -1 Then UniNum = Application.GetSystemVariable("INSUNITS")
    Select Case UniNum
      Case UnitEnum.Degrees : Res = "Degrees"
      Case UnitEnum.Rods : Res = "Rods"
      Case UnitEnum.Links : Res = "Links"
      Case UnitEnum.Chains : Res = "Chains"
      Case UnitEnum.IntFt : Res = "International Feet"
      Case UnitEnum.Unspecified : Res = "Unitless"
      Case UnitEnum.Inches : Res = "Inches"
      ' Matches value 2, the Feet value, which is why this Case returns "Feet".
      Case UnitEnum.Output : Res = "Feet"
      Case UnitEnum.Miles : Res = "Miles"
      Case UnitEnum.Millimeters : Res = "Millimeters"
      Case UnitEnum.Centimeters : Res = "Centimeters"
      Case UnitEnum.Meters : Res = "Meters"
      Case UnitEnum.Kilometers : Res = "Kilometers"
      Case UnitEnum.Microinches : Res = "Microinches"
      Case UnitEnum.Mils : Res = "Mils"
      Case UnitEnum.Yards : Res = "Yards"
      Case UnitEnum.Angstroms : Res = "Angstroms"
      Case UnitEnum.Nanometers : Res = "Nanometers"
      Case UnitEnum.Microns : Res = "Microns"
      Case UnitEnum.Decimeters : Res = "Decimeters"
      Case UnitEnum.Dekameters : Res = "Dekameters"
      Case UnitEnum.Hectometers : Res = "Hectometers"
      Case UnitEnum.Gigameters : Res = "Gigameters"
      Case UnitEnum.Astronomical : Res = "Astronomical Units"
      Case UnitEnum.LightYears : Res = "Light Years"
      Case UnitEnum.Parsecs : Res = "Parsecs"
      Case UnitEnum.SurveyFeetUS : Res = "SurveyFeetUS"

    End Select
    Return Res
  End Function

  ''' <summary>
  ''' Determine units conversion factor from source to target.
  ''' </summary>
  ''' <param name="SrcUni">Source units (-1 for the current drawing units).</param>
  ''' <param name="TarUni">Target units (-1 for the current drawing units).</param>
  ''' <returns>Converstion factor as Double or Double.MaxValue if units are not compatible.</returns>
  ''' <remarks></remarks>
  Public Function UnitScale(ByVal SrcUni As Integer, ByVal TarUni As Integer) As Double

    ' Equal codes return 1 before any lookup, including when both are -1.
    If SrcUni = TarUni Then
      Return 1
    Else
      ' Because equal codes have already returned, at most one side is -1 here, so a single branch
      ' is enough.
      If SrcUni = -1 Then
        SrcUni = Application.GetSystemVariable("INSUNITS")
      ElseIf TarUni = -1 Then
        TarUni = Application.GetSystemVariable("INSUNITS")
      End If

      ' The hand-coded pairs are international feet (-2) against feet (2), chains, links and rods
      ' (-3, -4, -5) to inches, feet or meters, and feet against US survey feet (21). For example,
      ' chains to feet returns 66.
      If (SrcUni = -2 And TarUni = 2) Then
        Return 0.99999803149994
      ElseIf (SrcUni = 2 And TarUni = -2) Then
        Return 1.0000019685039
      ElseIf (SrcUni = -3 And TarUni = 1) Then
        Return 792.0
      ElseIf (SrcUni = -3 And TarUni = 2) Then
        Return 66.0
      ElseIf (SrcUni = -3 And TarUni = 6) Then
        Return 20.1168
      ElseIf (SrcUni = -4 And TarUni = 1) Then
        Return 7.92
      ElseIf (SrcUni = -4 And TarUni = 2) Then
        Return 0.66
      ElseIf (SrcUni = -4 And TarUni = 6) Then
        Return 0.201168
      ElseIf (SrcUni = -5 And TarUni = 1) Then
        Return 198.0
      ElseIf (SrcUni = -5 And TarUni = 2) Then
        Return 16.5
      ElseIf (SrcUni = -5 And TarUni = 6) Then
        Return 5.0292
      ElseIf (SrcUni = 2 And TarUni = 21) Then
        Return 0.999998000004
      ElseIf (SrcUni = 21 And TarUni = 2) Then
        Return 1.000002
      Else
        ' Every other pair, including the reverse of a surveying pair, is passed as plain integers
        ' to the platform converter.
        Return UnitsConverter.GetConversionFactor(SrcUni, TarUni)
      End If

    End If

  End Function

  ''' <summary>
  ''' Determine Unitenum value for a given unit name.
  ''' </summary>
  ''' <param name="UniNam">Unit name or alias.</param>
  ''' <returns>UnitEnum</returns>
  ''' <remarks></remarks>
  Public Function UnitValue(ByVal UniNam As String) As UnitEnum
    ' Starts at -1, so an unmatched name returns -1, the value UnitName and UnitScale treat as the
    ' current drawing units.
    Dim Res As Integer = -1
    ' Matching is case-insensitive, and aliases such as DD, FOOT and METER map to the same codes
    ' as the full names.
    Select Case UniNam.ToUpper
      Case "DD", "DEGREES" : Res = -6
      Case "RODS" : Res = -5
      Case "LINKS" : Res = -4
      Case "CHAINS" : Res = -3
      Case "INTERNATIONAL FEET", "INTFT" : Res = -2
      Case "UNITLESS" : Res = 0
      Case "INCHES" : Res = 1
      Case "FOOT", "FEET" : Res = 2
      Case "MILES" : Res = 3
      Case "MILLIMETERS" : Res = 4
      Case "CENTIMETERS" : Res = 5
      Case "METER", "METERS" : Res = 6
      Case "KILOMETERS" : Res = 7
      Case "MICROINCHES" : Res = 8
      Case "MILS" : Res = 9
      Case "YARDS" : Res = 10
      Case "ANGSTROMS" : Res = 11
      Case "NANOMETERS" : Res = 12
      Case "MICRONS" : Res = 13
      Case "DECIMETERS" : Res = 14
      Case "DEKAMETERS" : Res = 15
      Case "HECTOMETERS" : Res = 16
      Case "GIGAMETERS" : Res = 17
      Case "ASTRONOMICAL UNITS" : Res = 18
      Case "LIGHT YEARS" : Res = 19
      Case "PARSECS" : Res = 20
      Case "SURVEYFEETUS" : Res = 21

    End Select
    Return CType(Res, UnitEnum)
  End Function
End Module
