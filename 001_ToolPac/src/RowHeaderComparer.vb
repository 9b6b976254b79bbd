''' <summary>
''' Sorts DataGridView rows by the number parsed from each row's header cell, for any sort that
''' takes a non-generic IComparer.
''' </summary>
Friend Class RowHeaderComparer
    Implements System.Collections.IComparer
    Public Function Compare(RecOne As Object, RecTwo As Object) As Integer _
       Implements System.Collections.IComparer.Compare
        ' cast objects back to DataGridViewRow type 
        Dim riOne As DataGridViewRow = CType(RecOne, DataGridViewRow)
        Dim riTwo As DataGridViewRow = CType(RecTwo, DataGridViewRow)
        ' sort based upon value in header cell
        Dim dOne As Double = riOne.HeaderCell.Value.ToString.ToDouble
        Dim dTwo As Double = riTwo.HeaderCell.Value.ToString.ToDouble
        ' The values are compared as numbers, so a header of 9 sorts before one of 10.
        If dOne < dTwo Then
            Return -1
        ElseIf dOne > dTwo Then
            Return 1
        Else
            Return 0
        End If
    End Function
End Class
