' Converts between unit codes, their display names and scale factors. Positive codes are compared
' with the INSUNITS system variable, which is read whenever -1 is passed. Negative codes add
' chains, links, rods, international feet and degrees. Their factors to feet, inches and meters
' are written out here, and other pairs are chained through feet. All remaining pairs go to
' UnitsConverter.
Imports System.Math
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.ApplicationServices
Imports IcDbApp = IntelliCAD.ApplicationServices.Core.Application

Public Module SupGenUnits
    ''' <summary>
    ''' No member has the value -1, which the functions below use as "current INSUNITS" on input and
    ''' as "unknown" from UnitValue; Output shares the value 2 with Feet.
    ''' </summary>
    Public Enum UnitEnum
        Degrees = -6
        Rods = -5
        Links = -4
        Chains = -3
        IntFt = -2
        Unspecified = 0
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
    ''' UnitMin and UnitMax give the code range -6 to 21; -1 lies inside that range but is no
    ''' member.
    ''' </summary>
    Public Function UnitMin() As Integer
        Return UnitEnum.Degrees
    End Function
    Public Function UnitMax() As Integer
        Return UnitEnum.SurveyFeetUS
    End Function
    ''' <summary>
    ''' Codes matching no case, such as 22, keep the default "Other"; because Output equals 2, its
    ''' case is the one that names code 2 "Feet".
    ''' </summary>
    Public Function UnitName(Optional ByVal UniNum As UnitEnum = -1) As String
        UnitName = "Other"
        If UniNum = -1 Then UniNum = CInt(IcDbApp.GetSystemVariable("INSUNITS"))
        Select Case UniNum
            Case UnitEnum.Degrees : UnitName = "Degrees"
            Case UnitEnum.Rods : UnitName = "Rods"
            Case UnitEnum.Links : UnitName = "Links"
            Case UnitEnum.Chains : UnitName = "Chains"
            Case UnitEnum.IntFt : UnitName = "International Feet"
            Case UnitEnum.Unspecified : UnitName = "Unitless"
            Case UnitEnum.Inches : UnitName = "Inches"
            Case UnitEnum.Output : UnitName = "Feet"
            Case UnitEnum.Miles : UnitName = "Miles"
            Case UnitEnum.Millimeters : UnitName = "Millimeters"
            Case UnitEnum.Centimeters : UnitName = "Centimeters"
            Case UnitEnum.Meters : UnitName = "Meters"
            Case UnitEnum.Kilometers : UnitName = "Kilometers"
            Case UnitEnum.Microinches : UnitName = "Microinches"
            Case UnitEnum.Mils : UnitName = "Mils"
            Case UnitEnum.Yards : UnitName = "Yards"
            Case UnitEnum.Angstroms : UnitName = "Angstroms"
            Case UnitEnum.Nanometers : UnitName = "Nanometers"
            Case UnitEnum.Microns : UnitName = "Microns"
            Case UnitEnum.Decimeters : UnitName = "Decimeters"
            Case UnitEnum.Dekameters : UnitName = "Dekameters"
            Case UnitEnum.Hectometers : UnitName = "Hectometers"
            Case UnitEnum.Gigameters : UnitName = "Gigameters"
            Case UnitEnum.Astronomical : UnitName = "Astronomical Units"
            Case UnitEnum.LightYears : UnitName = "Light Years"
            Case UnitEnum.Parsecs : UnitName = "Parsecs"
            Case UnitEnum.SurveyFeetUS : UnitName = "SurveyFeetUS"
        End Select
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the multiplier taking a length in SrcUni to TarUni, e.g. chains to inches gives 792
    ''' since one chain is 66 feet. Equal codes return 1 before -1 is resolved, so (-1, -1) gives 1.
    ''' </summary>
    Public Function UnitScale(ByVal SrcUni As Integer, ByVal TarUni As Integer) As Double
        If SrcUni = TarUni Then UnitScale = 1 : Exit Function
        If SrcUni = -1 Then
            SrcUni = CInt(IcDbApp.GetSystemVariable("INSUNITS"))
        ElseIf TarUni = -1 Then
            TarUni = CInt(IcDbApp.GetSystemVariable("INSUNITS"))
        End If
        ' Each direct rule covers one ordered pair; reverse pairs without their own rule are
        ' reached through the inversion below.
        If (SrcUni = -2) And (TarUni = 2) Then UnitScale = 0.99999803149994 : Exit Function
        If (SrcUni = 2) And (TarUni = -2) Then UnitScale = 1.0000019685039 : Exit Function
        If (SrcUni = -3) And (TarUni = 1) Then UnitScale = 792.0 : Exit Function
        If (SrcUni = -3) And (TarUni = 2) Then UnitScale = 66.0 : Exit Function
        If (SrcUni = -3) And (TarUni = 6) Then UnitScale = 20.1168 : Exit Function
        If (SrcUni = -4) And (TarUni = 1) Then UnitScale = 7.92 : Exit Function
        If (SrcUni = -4) And (TarUni = 2) Then UnitScale = 0.66 : Exit Function
        If (SrcUni = -4) And (TarUni = 6) Then UnitScale = 0.201168 : Exit Function
        If (SrcUni = -5) And (TarUni = 1) Then UnitScale = 198.0 : Exit Function
        If (SrcUni = -5) And (TarUni = 2) Then UnitScale = 16.5 : Exit Function
        If (SrcUni = -5) And (TarUni = 6) Then UnitScale = 5.0292 : Exit Function
        If (SrcUni = 2) And (TarUni = 21) Then UnitScale = 0.999998000004 : Exit Function
        If (SrcUni = 21) And (TarUni = 2) Then UnitScale = 1.000002 : Exit Function
        ' Other pairs with a local unit are routed through feet, or inverted when the local unit is
        ' the target.
        If (SrcUni < -1) And (TarUni <> 2) Then UnitScale = UnitScale(SrcUni, 2) * UnitScale(2, TarUni) : Exit Function
        ' Example chains to links: the line above gives UnitScale(-3, 2) * UnitScale(2, -4); that
        ' second call lands here as 1 / UnitScale(-4, 2) = 1 / 0.66, so the result is 66 / 0.66 =
        ' 100.
        If TarUni < -1 Then UnitScale = 1 / UnitScale(TarUni, SrcUni) : Exit Function
        ' Every other pair goes to UnitsConverter.
        UnitScale = UnitsConverter.GetConversionFactor(SrcUni, TarUni)
        Exit Function
    End Function
    ' Unit Value
    Public Function UnitValue(ByVal UniNam As String) As UnitEnum
        ' Matching is case-insensitive and accepts a few aliases (DD, INTFT, FOOT, METER); every
        ' name UnitName returns except "Other" maps back to its code, and unmatched names give -1.
        Select Case UniNam.ToUpper
            Case "DD", "DEGREES" : UnitValue = UnitEnum.Degrees
            Case "RODS" : UnitValue = UnitEnum.Rods
            Case "LINKS" : UnitValue = UnitEnum.Links
            Case "CHAINS" : UnitValue = UnitEnum.Chains
            Case "INTERNATIONAL FEET", "INTFT" : UnitValue = UnitEnum.IntFt
            Case "UNITLESS" : UnitValue = UnitEnum.Unspecified
            Case "INCHES" : UnitValue = UnitEnum.Inches
            Case "FOOT", "FEET" : UnitValue = UnitEnum.Feet
            Case "MILES" : UnitValue = UnitEnum.Miles
            Case "MILLIMETERS" : UnitValue = UnitEnum.Millimeters
            Case "CENTIMETERS" : UnitValue = UnitEnum.Centimeters
            Case "METER", "METERS" : UnitValue = UnitEnum.Meters
            Case "KILOMETERS" : UnitValue = UnitEnum.Kilometers
            Case "MICROINCHES" : UnitValue = UnitEnum.Microinches
            Case "MILS" : UnitValue = UnitEnum.Mils
            Case "YARDS" : UnitValue = UnitEnum.Yards
            Case "ANGSTROMS" : UnitValue = UnitEnum.Angstroms
            Case "NANOMETERS" : UnitValue = UnitEnum.Nanometers
            Case "MICRONS" : UnitValue = UnitEnum.Microns
            Case "DECIMETERS" : UnitValue = UnitEnum.Decimeters
            Case "DEKAMETERS" : UnitValue = UnitEnum.Dekameters
            Case "HECTOMETERS" : UnitValue = UnitEnum.Hectometers
            Case "GIGAMETERS" : UnitValue = UnitEnum.Gigameters
            Case "ASTRONOMICAL UNITS" : UnitValue = UnitEnum.Astronomical
            Case "LIGHT YEARS" : UnitValue = UnitEnum.LightYears
            Case "PARSECS" : UnitValue = UnitEnum.Parsecs
            Case "SURVEYFEETUS" : UnitValue = UnitEnum.SurveyFeetUS
            Case Else : UnitValue = -1
        End Select
    End Function
End Module
