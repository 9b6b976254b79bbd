Imports Autodesk.AutoCAD.Geometry
Public Module SupExtPoint2d
    ''' <summary>
    ''' Convert an 2d point to a 3d point with elevation equal to 0.0
    ''' </summary>
    ''' <param name="CnvPnt">2d point to convert</param>
    ''' <returns>3d Point</returns>
    ''' <remarks>Get a third dimension for a flat point even if the height is 0</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function To3D(ByVal CnvPnt As Point2d) As Point3d
        'Convert flat point to 3d point
        Return New Point3d(CnvPnt.X, CnvPnt.Y, 0.0)
    End Function
    ''' <summary>
    ''' Convert an 2d point to a 3d point with an elevation
    ''' </summary>
    ''' <param name="CnvPnt">2d point to convert</param>
    ''' <param name="UseElv">Elevation to add</param>
    ''' <returns>3d Point</returns>
    <System.Runtime.CompilerServices.Extension()> Public Function To3D(ByVal CnvPnt As Point2d, ByVal UseElv As Double) As Point3d
        'Convert flat point to 3d point
        Return New Point3d(CnvPnt.X, CnvPnt.Y, UseElv)
    End Function
    ''' <summary>
    ''' Converts a 2D point into StringXY
    ''' </summary>
    ''' <param name="CnvPnt">2D point to convert to a string</param>
    ''' <param name="FmtStr">Formatting string to use (optional)</param>
    ''' <returns>2D point as a string formatted with the selected formating if selected</returns>
    ''' <remarks>Convert a point into a string</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToStringXY(ByVal CnvPnt As Point2d, Optional FmtStr As String = "") As String
        'Return the point as a string
        Return CnvPnt.X.ToString(FmtStr) & "," & CnvPnt.Y.ToString(FmtStr)
    End Function
    ''' <summary>
    ''' Purge duplicate 2D points from a list of 2D points.
    ''' </summary>
    ''' <param name="ChkPts">List of 2D point</param>
    ''' <param name="KepOrd">True = Keep original order, False = Sort by XY (Optional) </param>
    ''' <remarks>Purge duplicate point from point list</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Sub PurgeDups(ByRef ChkPts As List(Of Point2d), Optional ByVal KepOrd As Boolean = False)
        'Test for more than 1
        If ChkPts.Count > 1 Then
            ' Sorting a copy leaves the caller's list untouched unless it is replaced below.
            Dim SrtLst As New List(Of Point2d)(ChkPts)
            'Sort vertex list
            SrtLst.Sort(AddressOf Point2dByXY)
            ' Build the duplicate list
            ' Prime the duplicate list with the first point
            Dim SrtDup As New List(Of Point2d)(New Point2d() {SrtLst(0)})
            'Store it for testing
            Dim PrvPnt As Point2d = SrtDup(0)
            ' Sorting puts equal points next to each other, so comparing with the last kept point
            ' finds every repeat. The first point equals PrvPnt and is skipped because SrtDup
            ' already holds it. (1,1),(0,0),(1,1) gives (0,0),(1,1).
            For Each CurPnt As Point2d In SrtLst
                'Test if the current point is the same as the previous point
                If CurPnt.Equals(PrvPnt) = False Then
                    'Add new point to duplicate ordered list
                    SrtDup.Add(CurPnt)
                    'Replace the previous point
                    PrvPnt = CurPnt
                End If
            Next
            'Test if there are duplicates or the list must be sorted
            If SrtDup.Count < SrtLst.Count OrElse KepOrd = False Then
                ' ChkPts is replaced when duplicates were found or when KepOrd is False. With
                ' KepOrd True and no duplicates the caller's list stays as it was.
                If KepOrd = True Then
                    'Make a new list to return
                    Dim RetLst As New List(Of Point2d)(SrtDup.Count)
                    ' Keeps the first occurrence of each point in its original position. The
                    ' Contains scans make this O(n²).
                    For Each CurPnt As Point2d In ChkPts
                        If SrtDup.Contains(CurPnt) = True AndAlso RetLst.Contains(CurPnt) = False Then
                            RetLst.Add(CurPnt)
                        End If
                    Next
                    'Replace the point list
                    ChkPts = RetLst
                Else
                    ' Without KepOrd the result comes back sorted by X, then Y.
                    ChkPts = SrtDup
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Convert a list of 2D points to a list of 3d points
    ''' </summary>
    ''' <param name="ChkLst">Points to convert from 2D to 3D</param>
    ''' <returns>3D form of the points</returns>
    ''' <remarks>Convert a 2D point to a 3D point with no elevation</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function To3D(ByVal ChkLst As List(Of Point2d)) As List(Of Point3d)
        'Create new list
        Dim Lst3D As New List(Of Point3d)()
        ' Every point gets Z = 0.
        For Each CurPt As Point2d In ChkLst
            'Add 3d point
            Lst3D.Add(New Point3d(CurPt.X, CurPt.Y, 0.0))
        Next
        'Return the upgraded list
        Return Lst3D
    End Function
    ''' <summary>
    ''' Convert a list of 2D points int a 2D point collection
    ''' </summary>
    ''' <param name="ChkLst">2D points to convert to a collection</param>
    ''' <returns>2D point collection</returns>
    ''' <remarks>Convert a point list to a point collection</remarks>
    <System.Runtime.CompilerServices.Extension()> Public Function ToCollection(ByVal ChkLst As List(Of Point2d)) As Point2dCollection
        If ChkLst.Count > 0 Then
            Return New Point2dCollection(ChkLst.ToArray)
        Else
            Return New Point2dCollection
        End If
    End Function
    ''' <summary>
    ''' Sort 2D point list order from lowest X than when X equals then lowest Y, ascending
    ''' </summary>
    ''' <param name="PntOne">2D point one for sorting</param>
    ''' <param name="PntTwo">2D point two for sorting</param>
    ''' <returns>Relation between point one and point two for sorting in ascending order</returns>
    ''' <remarks>Sort point list by X and the Y, ascending</remarks>
    Public Function Point2dByXY(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Integer
        'Compare settings
        If PntOne.X = PntTwo.X AndAlso PntOne.Y = PntTwo.Y Then
            ' Coordinates are compared exactly with no tolerance, so points that differ only by
            ' rounding do not count as equal here.
            Return 0
        ElseIf PntOne.X < PntTwo.X Then
            Return -1
        ElseIf PntOne.X = PntTwo.X AndAlso PntOne.Y < PntTwo.Y Then
            ' When X ties, Y decides, so (1,5) sorts before (1,7).
            Return -1
        Else
            ' This is reached when X is greater, or when X is equal and Y greater, so (2,0) sorts
            ' after (1,9).
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Sort 2D point list order from lowest Y then when Ys equals then lowest X, ascending
    ''' </summary>
    ''' <param name="PntOne">2D point one for sorting</param>
    ''' <param name="PntTwo">2D point two for sorting</param>
    ''' <returns>Relation between point one and point two for sorting in ascending order</returns>
    ''' <remarks>Sort point list by Y and the X, ascending</remarks>
    Public Function Point2dByYX(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Integer
        'Compare settings
        If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then
            Return 0
        ElseIf PntOne.Y < PntTwo.Y Then
            ' Y decides first here, so (9,1) sorts before (0,2).
            Return -1
        ElseIf PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Module
''' <summary>
''' Sort 2D points by highest Y than when Y=Y lowest X
''' </summary>
''' <remarks>Sort list of 2D points</remarks>
Friend Class SortPoints2d
    Implements IComparer(Of Point2d)
    ''' <summary>
    ''' Orders by Y descending, then X ascending, so the top row comes first and each row runs left
    ''' to right. (0,5) comes before (3,2), and (1,4) before (2,4).
    ''' </summary>
    Public Function Compare(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Integer Implements IComparer(Of Point2d).Compare
        'Compare settings
        If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then
            Return 0
        ElseIf PntOne.Y > PntTwo.Y Then
            Return -1
        ElseIf PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Class
