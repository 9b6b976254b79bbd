''' <summary>
''' Sorts DataGridView rows by the Boolean in the Tag of one column's cell, so rows flagged False
''' come before rows flagged True.
''' </summary>
Friend Class RowComparer
    Implements System.Collections.IComparer
    Private SrtInd As Integer = 0
    Public Sub New(ColInd As Integer)
        SrtInd = ColInd
    End Sub
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer
        Dim xFlag As Boolean = CType(CType(x, DataGridViewRow).Cells(SrtInd).Tag, Boolean)
        Dim yFlag As Boolean = CType(CType(y, DataGridViewRow).Cells(SrtInd).Tag, Boolean)
        ' Equal flags return 0, leaving those rows unordered among themselves. For example, x True
        ' and y False returns 1, which places x after y.
        If xFlag = yFlag Then
            result = 0
        ElseIf xFlag And Not yFlag Then
            result = 1
        Else
            result = -1
        End If
        Return result
    End Function
End Class
