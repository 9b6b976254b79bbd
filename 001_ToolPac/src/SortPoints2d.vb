Imports Teigha.Geometry

''' <summary>
''' Sorts by descending Y, then ascending X: top row first, left to right. For example, (5,9),
''' (1,2), (0,9) sort as (0,9), (5,9), (1,2).
''' </summary>
Class SortPoints2d
	Implements IComparer(Of Point2d)

	Public Function Compare(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Int32 Implements IComparer(Of Teigha.Geometry.Point2d).Compare
		'InvertionRule On Y
		If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then
			'Same
			Return 0
		ElseIf PntOne.Y > PntTwo.Y Then
			'Swap Places with the Polylines Normally Ordered
			Return -1
		ElseIf PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then
			'Swap Places with the Polylines Normally Ordered
			Return -1
		Else
			'Leave Places because Order is Fine
			Return 1
		End If

	End Function
End Class
