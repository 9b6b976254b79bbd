Imports Win = System.Windows.Media
Imports Sys = System.Drawing
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors.ColorMethod
''' <summary>
''' AutoCAD specific Color routines
''' </summary>
''' <remarks></remarks>
Public Module SupExtColorAcd
	''' <summary>
	''' Assigns the object to match the current layer. (256)
	''' </summary>
	Public Const ColorByLayer As Integer = 256
	''' <summary>
	''' Assigns the object to take the color of the block it belongs to. (0)
	''' </summary>
	Public Const ColorByBlock As Integer = 0

	''' <summary>
	''' CType to Byte throws OverflowException outside 0 to 255, so ColorByLayer (256) cannot be
	''' looked up here.
	''' </summary>
	Public Function ACI2RGB(ByVal AciCol As Integer) As Long
		Return EntityColor.LookUpRgb(CType(AciCol, Byte))
	End Function

	''' <summary>
	''' Returns a System.Drawing.Color value based on the provided Index.
	''' Uses only the standard 255 colors.
	''' </summary>
	''' <param name="AciCol"></param>
	''' <returns></returns>
	Public Function ACI2System(ByVal AciCol As Integer) As Sys.Color
		' ByAci comes from the imported ColorMethod enumeration.
		Return Autodesk.AutoCAD.Colors.Color.FromColorIndex(ByAci, CShort(AciCol)).ColorValue
	End Function

	''' <summary>
	''' Returns the closest Autocad ColorIndex color to the system color.
	''' </summary>
	''' <param name="ChkCol"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ClosestACI(ByVal ChkCol As Sys.Color) As Integer
		'If the colour is black then return white (7 in ACAD)
		'otherwise convert to an ACAD index
		If ChkCol.R = 0 And ChkCol.G = 0 And ChkCol.B = 0 Then
			Return 7
		Else
			Return EntityColor.LookUpAci(ChkCol.R, ChkCol.G, ChkCol.B)
		End If
	End Function

	Public Function String2Color(ByVal ColStr As String) As Autodesk.AutoCAD.Colors.Color
		Dim RetVal As New Autodesk.AutoCAD.Colors.Color
		' "R,G,B" is read as RGB, and so is a four-part list with its first part skipped. Any
		' other comma count returns the default Color.
		If ColStr.Contains(",") Then
			Dim StrPrt As List(Of String) : StrPrt = ColStr.Split(",").ToList
			If StrPrt.Count = 3 Then
				RetVal = Autodesk.AutoCAD.Colors.Color.FromRgb(CInt(StrPrt(0)), CInt(StrPrt(1)), CInt(StrPrt(2)))
			ElseIf StrPrt.Count = 4 Then
				RetVal = Autodesk.AutoCAD.Colors.Color.FromRgb(CInt(StrPrt(1)), CInt(StrPrt(2)), CInt(StrPrt(3)))
			End If
		Else
			' Text without commas must convert to a Short index, or CType throws.
			RetVal = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ByAci, CType(ColStr, Short))
		End If
		Return RetVal
	End Function

	Public Function String2Index(ByVal ColStr As String) As Integer
		' 7 is the fallback for invalid text, unknown names, and comma lists that are not exactly
		' three parts.
		Dim RetVal As Integer = 7
		If SupExtStrings.IsValid(ColStr) Then
			Select Case ColStr.ToUpper
				Case "BYBLOCK" : Return 0
				Case "RED" : Return 1
				Case "YELLOW" : Return 2
				Case "GREEN" : Return 3
				Case "CYAN" : Return 4
				Case "BLUE" : Return 5
				Case "MAGENTA" : Return 6
				Case "WHITE" : Return 7
				Case "BYLAYER" : Return 256
				Case Else
					If ColStr.Contains(",") Then
						Dim StrPrt As List(Of String) : StrPrt = ColStr.Split(",").ToList
						If StrPrt.Count = 3 Then
							Dim R, G, B As Byte
							' Assigning text to a Byte converts it, so a part that is non-numeric
							' or outside 0 to 255 throws.
							R = StrPrt(0) : G = StrPrt(1) : B = StrPrt(2)
							RetVal = Autodesk.AutoCAD.Colors.EntityColor.LookUpAci(R, G, B)
						End If
					Else
						If IsNumeric(ColStr) Then RetVal = SupExtStrings.ToInteger(ColStr)
					End If
			End Select
		End If
		Return RetVal
	End Function

	Public Function String2System(ByVal ColStr As String) As Sys.Color
		Dim RgbVal As Long : RgbVal = 0
		If ColStr.Contains(",") Then
			Dim StrPrt() As String : StrPrt = ColStr.Split(",")
			If StrPrt.Length = 3 Then
				RgbVal = RGB(CInt(StrPrt(0)), CInt(StrPrt(1)), CInt(StrPrt(2)))
			End If
		Else
			' ECL2RGB moves red from byte 2 to the low byte, which is the order RGB and FromOle
			' use.
			RgbVal = SupExtColorSys.ECL2RGB(Autodesk.AutoCAD.Colors.EntityColor.LookUpRgb(ColStr))
		End If
		' Use ColorTranslator to create the color in VB
		Return Sys.ColorTranslator.FromOle(RgbVal)
	End Function

	Public Function System2Color(ByVal ColVal As Sys.Color) As Autodesk.AutoCAD.Colors.Color
		Return Autodesk.AutoCAD.Colors.Color.FromRgb(ColVal.R, ColVal.G, ColVal.B)
	End Function
End Module
