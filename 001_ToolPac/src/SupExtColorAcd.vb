Imports Teigha.Colors
Imports Teigha.Geometry

''' <summary>Support extensions for the Teigha colors</summary>
Public Module SupExtColorAcd

    ''' <summary> Color by layer </summary>
    Public Const ColorByLayer As Integer = 256

    ''' <summary> Color by block </summary>
    Public Const ColorByBlock As Integer = 0

    ''' <summary> Convert aci number to RGB</summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ACI2RGB(AciCol As Integer) As Int64
        ' CType to Byte throws OverflowException for ColorByLayer (256) or any value outside
        ' 0–255.
        Return EntityColor.LookUpRgb(CType(AciCol, Byte))
    End Function

    ''' <summary> Convert aci number to the system color </summary>
    Public Function ACI2System(AciCol As Integer) As System.Drawing.Color
        Return Color.FromColorIndex(ColorMethod.ByAci, CType(AciCol, Short)).ColorValue
    End Function

    ''' <summary> Given a color return the ACI number </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function ClosestACI(ChkCol As System.Drawing.Color) As Integer
        ' Pure black is mapped to index 7 instead of being looked up.
        If ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0 Then
            Return 7
        Else
            Return EntityColor.LookUpAci(ChkCol.R, ChkCol.G, ChkCol.B)
        End If
    End Function

    ''' <summary> Convert a color in string format to a Teigha color </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function String2Color(ByVal ColStr As String) As Color
        String2Color = New Color
        If ColStr.Contains(",") Then
            Dim ColLst As New List(Of String)(ColStr.Split(","))
            If ColLst.Count = 3 Then
                ' Each part must parse and fit 0–255, or CInt or CType throws.
                String2Color = Color.FromRgb(CType(CInt(ColLst(0)), Byte), CType(CInt(ColLst(1)), Byte), CType(CInt(ColLst(2)), Byte))
            ElseIf ColLst.Count = 4 Then
                ' With four parts the first is skipped: "255,10,20,30" gives RGB 10,20,30.
                String2Color = Color.FromRgb(CType(CInt(ColLst(1)), Byte), CType(CInt(ColLst(2)), Byte), CType(CInt(ColLst(3)), Byte))
            End If
        Else
            ' Any other comma count leaves the default Color. Text without commas must convert
            ' to Short, or it throws.
            String2Color = Color.FromColorIndex(ColorMethod.ByAci, CType(ColStr, Short))
        End If
    End Function

    ''' <summary> Given a string of a color return the correct color number </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function String2Index(ByVal ColStr As String) As Integer
        ' The result stays 7 for invalid, non-numeric or non-three-part input.
        String2Index = 7
        If SupExtStrings.IsValid(ColStr) Then
            ' Names are matched case-insensitively, and BYBLOCK returns the same value as
            ' ColorByBlock.
            Select Case ColStr.ToUpper
                Case "BYBLOCK" : Return 0
                Case "RED" : Return 1
                Case "YELLOW" : Return 2
                Case "GREEN" : Return 3
                Case "CYAN" : Return 4
                Case "BLUE" : Return 5
                Case "MAGENTA" : Return 6
                Case "WHITE" : Return 7
                Case "BYLAYER" : Return ColorByLayer
            End Select

            If ColStr.Contains(",") = False Then
                If IsNumeric(ColStr) Then String2Index = SupExtStrings.ToInteger(ColStr)
            Else
                Dim ColLst As New List(Of String)(ColStr.Split(","))
                If ColLst.Count = 3 Then
                    Dim TmpRed As Byte = CType(ColLst(0), Byte)
                    Dim TmpGrn As Byte = CType(ColLst(1), Byte)
                    Dim TmpBlu As Byte = CType(ColLst(2), Byte)
                    String2Index = EntityColor.LookUpAci(TmpRed, TmpGrn, TmpBlu)
                End If
            End If
        End If
    End Function

    ''' <summary> Convert a color in string format to a System.Drawing.Color  </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function String2System(ByVal ColStr As String) As System.Drawing.Color
        Dim tmpRGB As Int64 = 0
        If ColStr.Contains(",") Then
            Dim ColLst() As String = ColStr.Split(",")
            If ColLst.Length = 3 Then
                ' VB RGB packs red in the low byte, which is the order FromOle reads. Any part
                ' count other than three leaves 0, which is black.
                tmpRGB = RGB(CType(ColLst(0), Integer), CType(ColLst(1), Integer), CType(ColLst(2), Integer))
            End If
        Else
            ' LookUpRgb puts red in the third byte, so ECL2RGB reorders it into the RGB
            ' packing.
            tmpRGB = SupExtColorSys.ECL2RGB(EntityColor.LookUpRgb(CType(ColStr, Byte)))
        End If
        Return System.Drawing.ColorTranslator.FromOle(CType(tmpRGB, Integer))
    End Function

    ''' <summary>Convert a System.Drawing.Color to a Teigha color </summary>
    <Runtime.CompilerServices.Extension()> _
    Public Function System2Color(ColVal As System.Drawing.Color) As Color
        ' Alpha is dropped, so the result is always opaque.
        Return Color.FromRgb(ColVal.R, ColVal.G, ColVal.B)
    End Function

End Module
