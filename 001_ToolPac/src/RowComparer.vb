' Orders DataGridView rows by the Boolean stored in the Tag of the cell in one column index. Rows
' whose tag is False sort before rows whose tag is True.
Option Compare Text

Imports System.Collections

Class RowComparer : Implements IComparer

    Private SrtInd As Integer
    Public Sub New(ByVal ColInd As Integer)
        SrtInd = ColInd
    End Sub
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                            Implements IComparer.Compare

        Dim rowx As DataGridViewRow
        rowx = CType(x, DataGridViewRow)
        ' The Tag is converted implicitly, so a Nothing tag counts as False.
        Dim b1 As Boolean = rowx.Cells(SrtInd).Tag

        Dim rowy As DataGridViewRow
        rowy = CType(y, DataGridViewRow)
        Dim b2 As Boolean = rowy.Cells(SrtInd).Tag

        If b1 = b2 Then Return 0
        ' For example, x True and y False returns 1, which places x after y.
        If b1 And Not b2 Then Return 1 Else Return -1
    End Function
End Class
