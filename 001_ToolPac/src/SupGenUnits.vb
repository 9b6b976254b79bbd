Imports System.Runtime.InteropServices
Imports Bricscad.EditorInput
Imports Bricscad.Geometry
Imports Teigha.DatabaseServices
Imports TD = Teigha.DatabaseServices
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha

''' <summary>
''' Negative values are this tool's own survey and angle codes. The positive values follow INSUNITS
''' numbering, which is why Output and Feet share the value 2.
''' </summary>
Public Module SupGenUnits
    Public Enum UnitEnum
        ' --- Dimensionless Units (Others are Linear Units) ---
        Degrees = -6 '(DD) Angle expressed in Decimal Degrees [deg]
        Rods = -5 '(RODS) Length expressed in US Survey Rods [rd]
        Links = -4 '(LINKS) Length expressed in US Survey Links [li]
        Chains = -3 '(CHAINS) Length expressed in US Survey Chains [ch]
        IntFt = -2 '(INTFT) Length expressed in International Feet [ft]
        Unspecified = 0 '(UNITLESS) Unitless ('No Units' - dimensionless)
        ' --- General (Project) Units (System Variable INSUNITS) ---
        Output = 2 '(FEET) Length expressed in Feet [ft]
        ' --- Linear (according to BricsCAD .Net API help) ---
        Inches = 1 '(INCHES) Length expressed in Inches [in]
        Feet = 2 '(FEET) Length expressed in Feet [ft]
        Miles = 3 '(MILES) Length expressed in Miles [mi]
        Millimeters = 4 '(MILLIMETERS) Length expressed in Millimeters [mm]
        Centimeters = 5 '(CENTIMETERS) Length expressed in Centimeters [cm]
        Meters = 6 '(METERS) Length expressed in Meters [m]
        Kilometers = 7 '(KILOMETERS) Length expressed in Kilometers [km]
        Microinches = 8 '(MICROINCHES) Length expressed in Microinches [µin] (1/1,000,000 of 1 INCH)
        Mils = 9 '(MILS) Length expressed in Mils [mil] (1/1,000 of 1 INCH)
        Yards = 10 '(YARDS) Length expressed in Yards [yd] (3 FT)
        Angstroms = 11 '(ANGSTROMS) Length expressed in Angstroms [Å] (1.0 x 10^-10 m)
        Nanometers = 12 '(NANOMETERS) Length expressed in Nanometers [nm] (1.0 x 10^-9 m)
        Microns = 13 '(MICRONS) Length expressed in Microns [µm] (1.0 x 10^-6 m)
        Decimeters = 14 '(DECIMETERS) Length expressed in Decimeters [dm] (10 CM)
        Dekameters = 15 '(DEKAMETERS) Length expressed in Dekameters [dk] (10 M)
        Hectometers = 16 '(HECTOMETERS) Length expressed in Hectometers [hm] (10² M)
        Gigameters = 17 '(GIGAMETERS) Length expressed in Gigameters [gm] (10^9 M)
        Astronomical = 18 '(ASTRONOMICAL UNITS) Length expressed in Astronomical Units [au] (149,597,870,700 M)
        LightYears = 19 '(LIGHT YEARS) Length expressed in Light Years [ly] (9,460,730,472,580.8 KM)
        Parsecs = 20 '(PARSECS) Length expressed in Parsecs [pc] (30.857 million million KM)
        SurveyFeetUS = 21 '(SURVEYFEETUS) Length expressed in Survey Feet from the U.S.
    End Enum

    Public Function UnitMin() As Integer
        '###############################################################################################
        'Form to obtain the lowest possible value of UnitEnum
        '###############################################################################################
        UnitMin = -6
    End Function
    Public Function UnitMax() As Integer
        '###############################################################################################
        'Form to obtain the highest possible value of UnitEnum
        '###############################################################################################
        UnitMax = 21
    End Function

    ''' <summary>
    ''' The default -1 means the drawing's INSUNITS value is used. So a -1 returned by UnitValue for
    ''' an unknown name gets the drawing unit's name here, not "Other". A code with no case below
    ''' returns "Other".
    ''' </summary>
    Public Function UnitName(Optional UniNum As UnitEnum = -1) As String
        '###############################################################################################
        'Form to obtain the correct full name for the different units available
        '###############################################################################################
        'Default value
        UnitName = "Other"
        'Check to see if it's using INSUNITS
        If UniNum = -1 Then UniNum = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("INSUNITS"))
        'Continue
        Select Case UniNum
            Case UnitEnum.Degrees : UnitName = "Degrees"
            Case UnitEnum.Rods : UnitName = "Rods"
            Case UnitEnum.Links : UnitName = "Links"
            Case UnitEnum.Chains : UnitName = "Chains"
            Case UnitEnum.IntFt : UnitName = "International Feet"
            Case UnitEnum.Unspecified : UnitName = "Unitless"
            Case UnitEnum.Inches : UnitName = "Inches"
            ' Feet has the same value as Output, so this one case covers both.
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
    End Function
    '-------------------------------------------------------------------------------
    'Gets the correct scale factors for common, US-based imperial-to-metric and vice versa conversions
    '   Possible units are:
    ' Linear (according to BricsCAD .Net API help) ---
    ' 1	Inches (in)
    ' 2	Feet (ft) (default - INSUNITS)
    ' 3	Miles (mi)
    ' 4	Millimeters (mm)
    ' 5	Centimeters (cm)
    ' 6	Meters (m)
    ' 7	Kilometers (km)
    ' 8	Microinches (µin) (1/1,000,000 of 1 INCH)
    ' 9	Mils (mil) (1/1000 of 1 INCH)
    ' 10	Yards (yd) (3 FT)
    ' 11	Angstroms (Å) (1.0 x 10^-10 m)
    ' 12	Nanometers (nm) (1.0 x 10^-9 m)
    ' 13	Microns (µm) (1.0 x 10^-6 m)
    ' 14	Decimeters (dm) (10 CM)
    ' 15	Dekameters (dk) (10 M)
    ' 16	Hectometers (hm) (10^2 M)
    ' 17	Gigameters (gm) (10^9 M)
    ' 18	Astronomical Units (au) (149,597,870,700 m)
    ' 19	Light Years (ly) (9,460,730,472,580.8 KM)
    ' 20	Parsecs (pc) (30.857 million million km)
    ' 21 US Survey Feet (USFt)
    ' --- Dimensionless  ---
    ' 0	Unspecified (UNITLESS) Unitless ('No Units' -dimensionless)
    ' -2	Survey International Feet (INTFT)
    ' -3	Survey Chains (CHAINS) Length 
    ' -4	Survey Links (LINKS) Length 
    ' -5	Survey Rods (RODS) Length 
    ' -6	Decimal Degrees (DD)  [deg]
    '
    Public Function UnitScale(ByVal SrcUni As Integer, ByVal TarUni As Integer) As Double
        ' Equal codes return 1 before INSUNITS is read, so two -1 arguments never reach the system
        ' variable. After this test, at most one side can still be -1.
        If SrcUni <> TarUni Then
            '--- Use INSUNITS where a unit is given as -1
            If SrcUni = -1 Then
                SrcUni = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("INSUNITS"))
            ElseIf TarUni = -1 Then
                TarUni = CInt(Bricscad.ApplicationServices.Application.GetSystemVariable("INSUNITS"))
            End If
            '--- Set special common scale factors
            If SrcUni = -2 And TarUni = 2 Then 'Intl ft to US sft
                Return 0.99999803149994
            ElseIf SrcUni = 2 And TarUni = -2 Then 'US sft to Intl ft
                Return 1.0000019685039
            ElseIf SrcUni = -3 And TarUni = 1 Then 'Chains to inches
                ' 1 chain is 66 ft or 792 in, so 3 chains x 66 = 198 ft. A link is 1/100 chain
                ' (0.66 ft) and a rod is 1/4 chain (16.5 ft). The metre factors are the feet
                ' factors x 0.3048, e.g. 66 x 0.3048 = 20.1168.
                Return 792.0
            ElseIf SrcUni = -3 And TarUni = 2 Then 'Chains to feet
                Return 66.0
            ElseIf SrcUni = -3 And TarUni = 6 Then 'Chains to meters
                Return 20.1168
            ElseIf SrcUni = -4 And TarUni = 1 Then 'Links to inches
                Return 7.92
            ElseIf SrcUni = -4 And TarUni = 2 Then 'Links to feet
                Return 0.66
            ElseIf SrcUni = -4 And TarUni = 6 Then 'Links to meters
                Return 0.201168
            ElseIf SrcUni = -5 And TarUni = 1 Then 'Rods to inches
                Return 198.0
            ElseIf SrcUni = -5 And TarUni = 2 Then 'Rods to feet
                Return 16.5
            ElseIf SrcUni = -5 And TarUni = 6 Then 'Rods to meters
                Return 5.0292
            ElseIf SrcUni = 2 And TarUni = 21 Then 'Feet to US survey feet
                Return 0.999998000004
            ElseIf SrcUni = 21 And TarUni = 2 Then 'US survey feet to feet
                Return 1.000002
            ElseIf SrcUni < -1 And TarUni <> 2 Then 'Local unit to other units, through feet
                Return UnitScale(SrcUni, 2) * UnitScale(2, TarUni)
            ElseIf TarUni < -1 Then 'Other units to local unit
                Return 1 / UnitScale(TarUni, SrcUni)
            End If
            '--- Return the standard scale factor conversion
            Return Teigha.DatabaseServices.UnitsConverter.GetConversionFactor(CType(SrcUni, Teigha.DatabaseServices.UnitsValue), CType(TarUni, Teigha.DatabaseServices.UnitsValue))
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Matching ignores case and accepts the aliases DD, INTFT, FOOT and METER. Every name UnitName
    ''' returns, except "Other", maps back to its code. An unknown name returns -1, which is not a
    ''' UnitEnum member.
    ''' </summary>
    Public Function UnitValue(ByVal UniNam As String) As UnitEnum
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Returns the corresponding UnitEnum that has
        ' the input string as its name.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim RetVal As Integer
        '--- Test each possibility (necessary for conversion from before enum change)
        RetVal = -1 '--- Assume non-existant
        ' A Nothing name throws here.
        Select Case UniNam.ToUpper
            Case "DD", "DEGREES" : RetVal = UnitEnum.Degrees
            Case "RODS" : RetVal = UnitEnum.Rods
            Case "LINKS" : RetVal = UnitEnum.Links
            Case "CHAINS" : RetVal = UnitEnum.Chains
            Case "INTERNATIONAL FEET", "INTFT" : RetVal = UnitEnum.IntFt
            Case "UNITLESS" : RetVal = UnitEnum.Unspecified
            Case "INCHES" : RetVal = UnitEnum.Inches
            Case "FOOT", "FEET" : RetVal = UnitEnum.Feet
            Case "MILES" : RetVal = UnitEnum.Miles
            Case "MILLIMETERS" : RetVal = UnitEnum.Millimeters
            Case "CENTIMETERS" : RetVal = UnitEnum.Centimeters
            Case "METER", "METERS" : RetVal = UnitEnum.Meters
            Case "KILOMETERS" : RetVal = UnitEnum.Kilometers
            Case "MICROINCHES" : RetVal = UnitEnum.Microinches
            Case "MILS" : RetVal = UnitEnum.Mils
            Case "YARDS" : RetVal = UnitEnum.Yards
            Case "ANGSTROMS" : RetVal = UnitEnum.Angstroms
            Case "NANOMETERS" : RetVal = UnitEnum.Nanometers
            Case "MICRONS" : RetVal = UnitEnum.Microns
            Case "DECIMETERS" : RetVal = UnitEnum.Decimeters
            Case "DEKAMETERS" : RetVal = UnitEnum.Dekameters
            Case "HECTOMETERS" : RetVal = UnitEnum.Hectometers
            Case "GIGAMETERS" : RetVal = UnitEnum.Gigameters
            Case "ASTRONOMICAL UNITS" : RetVal = UnitEnum.Astronomical
            Case "LIGHT YEARS" : RetVal = UnitEnum.LightYears
            Case "PARSECS" : RetVal = UnitEnum.Parsecs
            Case "SURVEYFEETUS" : RetVal = UnitEnum.SurveyFeetUS
        End Select
        Return RetVal
    End Function
End Module
