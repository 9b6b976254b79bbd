Imports System.Runtime.CompilerServices
Imports Teigha.Geometry

''' <summary>
''' Conversions, text output and duplicate removal for 2D points.
''' </summary>
Public Module SupExtPoint2d

#Region "Convert2D"

    <Extension()> _
    Public Function To3D(ByVal CnvPnt As Point2d) As Point3d
        'A 2D Point can be made 3D by using a zero or any other Z Coordinate
        To3D = New Point3d(CnvPnt.X, CnvPnt.Y, 0)
    End Function
    ''' <summary>
    ''' Turns a 2D Point into a 3D Point by adding the elevation
    ''' </summary>
    ''' <param name="CnvPnt">The 2D Point to be converted</param>
    ''' <param name="UseElv">The elevation to be applied to the 2D Point</param>
    ''' <returns>The converted 3D Point</returns>
    ''' <remarks>It is expected that the elevation has been verified for validity</remarks>
    <Extension()> _
    Public Function To3D(ByVal CnvPnt As Point2d, ByVal UseElv As Double) As Point3d
        To3D = New Point3d(CnvPnt.X, CnvPnt.Y, UseElv)
    End Function


#End Region

#Region "Strings"

    ''' <summary>
    ''' Returns the String Value of the Coordinates, separated by comma
    ''' </summary>
    ''' <param name="CnvPnt">The Source Point</param>
    ''' <param name="FmtStr">An Optional Formatting String needed to NumberFormatting</param>
    ''' <returns>A String value of the two coordinates</returns>
	<Extension()> _
	Public Function ToStringXY(ByVal CnvPnt As Point2d, Optional ByVal FmtStr As String = "") As String
		' An empty format string gives the default number format.
		Return CnvPnt.X.ToString(FmtStr) & "," & CnvPnt.Y.ToString(FmtStr)
	End Function

#End Region

    ''' <summary>
    ''' Checks the Provided Value to Evaluate if Duplicate values are present. It remouves them either by value or by order.
    ''' </summary>
    ''' <param name="ChkPts">The list of 2D Values as a Reference</param>
    ''' <param name="KepOrd">Determines if the method returns an ordered list by values, or retains ther original order (Optional, Default = False)</param>
    <Extension()> _
	Public Sub PurgeDups(ByRef ChkPts As List(Of Point2d), Optional ByVal KepOrd As Boolean = False)
        'ChkPts is passed by reference, so the purged list replaces the original one.

        If ChkPts.Count > 1 Then
			'Get a working Copy of the List
			Dim SrtLst As List(Of Point2d) = New List(Of Point2d)(ChkPts)
			'Sort the Working List
			SrtLst.Sort(AddressOf SupExtPoint2d.Point2dByXY)
			'Create the new list Container
			Dim RpaLst As List(Of Point2d)
			'Add First Value to EndUp List
			RpaLst = New List(Of Point2d)(New Point2d() {SrtLst(0)})
			'Set Reference Holder
			Dim BasVal As Point2d = RpaLst(0)
			For Each PrcPnt In SrtLst
				If Not PrcPnt.Equals(BasVal) Then
					'Add the processed value to the list
					RpaLst.Add(PrcPnt)
					'Reset BasVal for the next Loop
					BasVal = PrcPnt
				End If
			Next
			' ChkPts is replaced when duplicates were found or when KepOrd is False. With KepOrd
			' True and no duplicates it keeps its original instance and order.
			If RpaLst.Count < SrtLst.Count OrElse KepOrd = False Then
				If KepOrd Then
					'Create a Variable to hold the Correct order
					Dim NewOrdLst As New List(Of Point2d)(RpaLst.Count)
					'Add only available Values
					For Each PrcPnt In ChkPts
						If RpaLst.Remove(PrcPnt) Then
							NewOrdLst.Add(PrcPnt)
						End If
					Next
					'Applies the Correct Ordered list to the passed variable by reference.
					ChkPts = NewOrdLst
				Else
					'Applies the list ordered by value to the passed variable by reference.
					ChkPts = RpaLst
				End If
			End If
		End If
	End Sub

	<Extension()> _
	Public Function To3D(ByVal ChkLst As List(Of Point2d)) As List(Of Point3d)
		'List2d.To3D
		To3D = New List(Of Point3d)
		For Each PrcPnt As Point2d In ChkLst
			' Z is set to 0.
			To3D.Add(New Point3d(PrcPnt.X, PrcPnt.Y, 0))
		Next
	End Function

	<Extension()> _
	Public Function ToCollection(ByVal ChkLst As List(Of Point2d)) As Teigha.Geometry.Point2dCollection
		If ChkLst.Count > 0 Then
			Return New Teigha.Geometry.Point2dCollection(ChkLst.ToArray)
		Else
			Return New Teigha.Geometry.Point2dCollection
		End If
	End Function

	''' <summary>
	''' Comparer for ascending X, then ascending Y. Returns 0 only when both coordinates are exactly
	''' equal.
	''' </summary>
	Public Function Point2dByXY(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Int32
		If PntOne.X = PntTwo.X AndAlso PntOne.Y = PntTwo.Y Then
			Return 0
		ElseIf PntOne.X < PntTwo.X Then
			Return -1
		ElseIf PntOne.X = PntTwo.X AndAlso PntOne.Y < PntTwo.Y Then
			Return -1
		Else
			Return 1
		End If
	End Function

	''' <summary>
	''' Comparer for ascending Y, then ascending X.
	''' </summary>
	Public Function Point2dByYX(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Int32
		If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then
			Return 0
		ElseIf PntOne.Y < PntTwo.Y Then
			Return -1
		ElseIf PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then
			Return -1
		Else
			Return 1
		End If
	End Function

End Module
