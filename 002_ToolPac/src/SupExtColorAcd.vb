Option Explicit On
Option Infer Off

Imports Teigha.Colors

''' <summary>
''' Extagonal Methods for System.Drawing.Color
''' </summary>
Public Module SupExtColorAcd

    ''' <summary>
    ''' Virtueller Index für "By Layer"
    ''' </summary>
    Public Const ColorByLayer As Integer = 256
    ''' <summary>
    ''' Virtueller Index für "By Block"
    ''' </summary>
    Public Const ColorByBlock As Integer = 0

    ''' <summary>
    ''' Konvertiert AutoCAD-Index in (long)-Color 
    ''' </summary>
    ''' <param name="AciCol">Der AutoCAD-Index</param>
    ''' <returns>Langzahl, der die Farbe repräsentiert</returns>
    Public Function ACI2RGB(AciCol As Integer) As Long
        ' CByte throws for values outside 0 to 255, so ColorByLayer (256) cannot be passed here.
        ' The value comes back as the lookup gives it; String2System runs the same lookup through
        ' ECL2RGB before FromOle.
        Return EntityColor.LookUpRgb(CByte(AciCol))
    End Function

    ''' <summary>
    ''' Konvertiert AutoCAD-Index in System-Color
    ''' </summary>
    ''' <param name="AciCol">Der AutoCAD-Index</param>
    Public Function ACI2System(AciCol As Integer) As System.Drawing.Color
        Return Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(AciCol)).ColorValue
    End Function

    ''' <summary>
    ''' Errechnet den ACI-Index, der am nächsten kommt
    ''' </summary>
    ''' <param name="ChkCol">Die System-Farbe</param>
    Public Function ClosestACI(ChkCol As System.Drawing.Color) As Integer
        ' Pure black returns index 7 without a lookup; any other color, even 1,1,1, goes through
        ' LookUpAci.
        If ChkCol.R = 0 AndAlso ChkCol.G = 0 AndAlso ChkCol.B = 0 Then
            Return 7
        End If
        Return EntityColor.LookUpAci(ChkCol.R, ChkCol.G, ChkCol.B)
    End Function

    ''' <summary>
    ''' Erstellt aus einem String ein Color-Objekt
    ''' </summary>
    ''' <param name="ColStr">Der Color-String</param>
    Public Function String2Color(ColStr As String) As Teigha.Colors.Color
        Dim RetVal As New Teigha.Colors.Color
        If ColStr.Contains(",") Then
            Dim Sl As New List(Of String)(ColStr.Split(CChar(",")))
            If Sl.Count = 3 Then
                RetVal = Teigha.Colors.Color.FromRgb(CByte(CInt(Sl.Item(0))), CByte(CInt(Sl.Item(1))), CByte(CInt(Sl.Item(2))))
            ElseIf Sl.Count = 4 Then
                ' With four parts the first one is skipped, so "9,10,20,30" gives 10,20,30. Any
                ' other part count returns the Color created at the start.
                RetVal = Teigha.Colors.Color.FromRgb(CByte(CInt(Sl.Item(1))), CByte(CInt(Sl.Item(2))), CByte(CInt(Sl.Item(3))))
            End If
        Else
            RetVal = Teigha.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(ColStr))
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Errechnet den AutoCAD-Index
    ''' </summary>
    ''' <param name="ColStr">Der Farb-String</param>
    ''' <returns>der AutoCAD-Index</returns>
    ''' <remarks>ColStr darf zur Verfauchssteigerung nicht als Optional deklariert werden!</remarks>
    Public Function String2Index(ColStr As String) As Integer
        ' ********************************
        ' RGB-Definitionen für die 7 Grundfarben
        ' 1   RED      255, 0,   0 
        ' 2   YELLOW   255, 255, 0
        ' 3   GREEN    0,   255, 0
        ' 4   CYAN     0,   255, 255
        ' 5   BLUE     0,   0,   255
        ' 6   MAGENTA  255, 0,   255
        ' 7   WHITE    255, 255, 255
        ' ********************************
        Dim RetVal As Integer = 7
        If ColStr.IsValid Then
            ' ToUpper makes the names case-insensitive. "BYBLOCK" and "BYLAYER" map to the
            ' ColorByBlock and ColorByLayer values.
            Select Case ColStr.ToUpper
                Case "BYBLOCK" : RetVal = 0
                Case "RED" : RetVal = 1
                Case "YELLOW" : RetVal = 2
                Case "GREEN" : RetVal = 3
                Case "CYAN" : RetVal = 4
                Case "BLUE" : RetVal = 5
                Case "MAGENTA" : RetVal = 6
                Case "WHITE" : RetVal = 7
                Case "BYLAYER" : RetVal = ColorByLayer
                Case Else
                    ' An unlisted name, or a comma list without exactly three parts, keeps the
                    ' default 7.
                    If ColStr.Contains(",") Then
                        Dim Sl As New List(Of String)(ColStr.Split(CChar(",")))
                        If Sl.Count = 3 Then
                            ' CByte throws for text that is not a number from 0 to 255; only the
                            ' single-value branch is guarded by IsNumeric.
                            Dim R As Byte = CByte(Sl.Item(0))
                            Dim G As Byte = CByte(Sl.Item(1))
                            Dim B As Byte = CByte(Sl.Item(2))
                            RetVal = EntityColor.LookUpAci(R, G, B)
                        End If
                    Else
                        If IsNumeric(ColStr) Then RetVal = ColStr.ToInteger
                    End If
            End Select
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Erstellt aus einem String ein Color-Objekt
    ''' </summary>
    ''' <param name="ColStr">Der Color-String</param>
    Public Function String2System(ColStr As String) As System.Drawing.Color
        ' ColDw stays 0 when the comma list does not have three parts, and FromOle turns 0 into
        ' black.
        Dim ColDw As Long = 0
        If ColStr.Contains(",") Then
            Dim Prt() As String = ColStr.Split(CChar(","))
            If Prt.Length = 3 Then
                Dim R As Integer = CInt(Prt(0))
                Dim G As Integer = CInt(Prt(1))
                Dim B As Integer = CInt(Prt(2))
                ColDw = RGB(R, G, B)
            End If
        Else
            ' CByte rejects 256, so the "by layer" index cannot be converted here. ECL2RGB moves
            ' byte 2 into the low byte that FromOle reads as red.
            ColDw = ECL2RGB(EntityColor.LookUpRgb(CByte(ColStr)))
        End If
        Return ColorTranslator.FromOle(CInt(ColDw))
    End Function

    ''' <summary>
    ''' <para>Erstellt aus einem System.Color-Objekt</para>
    ''' <para>ein Teigha.Colors.Color-Objekt</para>
    ''' </summary>
    ''' <param name="ColVal">Die zu konvertierende Farbe</param>
    Public Function System2Color(ColVal As System.Drawing.Color) As Teigha.Colors.Color
        ' Alpha is not carried over.
        Return Teigha.Colors.Color.FromRgb(ColVal.R, ColVal.G, ColVal.B)
    End Function

End Module
