''' <summary>
''' Sorts DataGridView rows in ascending order by the numeric value of their header cell, for
''' callers that need a non-generic IComparer.
''' </summary>
Friend Class RowHeaderComparer
    Implements IComparer
    Public Function Compare(RecOne As Object, RecTwo As Object) As Integer Implements IComparer.Compare
        Dim obj1 As DataGridViewRow = RecOne
        Dim obj2 As DataGridViewRow = RecTwo
        ' Header text becomes a Double, so a header worth 9 sorts before one worth 10, as a number
        ' rather than as text.
        Dim StrOne As Double = obj1.HeaderCell.Value.ToString.ToDouble
        Dim StrTwo As Double = obj2.HeaderCell.Value.ToString.ToDouble
        If StrOne < StrTwo Then
            Return -1
        ElseIf StrOne > StrTwo Then
            Return 1
        Else
            Return 0
        End If
    End Function
End Class
