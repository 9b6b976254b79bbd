' Extension methods on AutoCAD Point2d values: lift points to Point3d, format them as "X,Y" text,
' strip duplicate points from a list, and convert lists to Point3d lists or a Point2dCollection.
' Three comparison routines order points by X then Y, by Y then X, or by descending Y then
' ascending X. PurgeDups sorts a copy of its list with Point2dByXY so that equal points sit next
' to each other, then keeps one point from each run.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Public Module SupExtPoint2d
#Region "Support Extensions 01 3d Conversion"
    <System.Runtime.CompilerServices.Extension()> _
        Public Function [To3D] _
   (ByVal CnvPnt As Point2d) _
As Point3d
        ' Z is fixed at 0.0, so the result lies on the Z=0 plane.
        Return New Point3d(CnvPnt.X, CnvPnt.Y, 0.0)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function [To3D] _
        (ByVal CnvPnt As Point2d, _
        ByVal UseElv As Double) _
            As Point3d
        Return New Point3d(CnvPnt.X, CnvPnt.Y, UseElv)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToStringXY _
        (ByVal CnvPnt As Point2d, _
        Optional ByVal FmtStr As String = "") As String
        ' The same format applies to both coordinates, e.g. (1.5,2) with "0.00" gives "1.50,2.00".
        Return CnvPnt.X.ToString(FmtStr) & "," & CnvPnt.Y.ToString(FmtStr)
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub PurgeDups _
        (ByRef ChkPts As List(Of Point2d), _
        Optional ByVal KepOrd As Boolean = False)
        'this module is called after adding polypoint to database, so intended to screen
        'for multiple points at same location which otherwise create nuisance segments

        Dim OrdPtsLst As List(Of Point2d)
        ' UniqPts ends up in X-then-Y sorted order.
        Dim UniqPts As List(Of Point2d)
        Dim ThsPnt As Point2d
        Dim PrvPnt As Point2d
        If ChkPts.Count > 1 Then
            OrdPtsLst = New List(Of Point2d)(ChkPts)
            'organize a list of point2d
            OrdPtsLst.Sort(AddressOf Point2dByXY)
            'start the unique list with the first sorted point
            UniqPts = New List(Of Point2d)({OrdPtsLst(0)})
            ' The loop also visits this first point, but it equals PrvPnt and is skipped.
            PrvPnt = UniqPts(0)

            For Each ThsPnt In OrdPtsLst
                If ThsPnt.Equals(PrvPnt) Then
                    'Do nothing
                Else
                    UniqPts.Add(ThsPnt)
                    PrvPnt = ThsPnt
                End If
            Next
            ' The caller's list is replaced only when a duplicate was removed, which is why ChkPts
            ' is ByRef; otherwise it is left untouched.
            If UniqPts.Count < OrdPtsLst.Count Then
                If KepOrd = True Then
                    ' Keeps the first occurrence of each point in its input order, e.g.
                    ' {(2,0),(1,0),(2,0)} gives {(2,0),(1,0)} here, but {(1,0),(2,0)} without
                    ' KepOrd. Both Contains checks scan lists linearly.
                    Dim KepPts As New List(Of Point2d)(UniqPts.Count)
                    For Each ITmPt As Point2d In ChkPts
                        If UniqPts.Contains(ITmPt) AndAlso Not KepPts.Contains(ITmPt) Then
                            KepPts.Add(ITmPt)
                        Else
                            'Do nothing
                        End If
                    Next
                    ChkPts = KepPts
                Else
                    ' Without KepOrd, the input order is lost.
                    ChkPts = UniqPts
                End If
            End If
        Else
            ' 0 or 1 point in 2d list
        End If
    End Sub
    <System.Runtime.CompilerServices.Extension()> _
    Public Function [To3D] _
        (ByVal ChkLst As List(Of Point2d)) _
        As List(Of Point3d)
        Dim LstPts3d As New List(Of Point3d)
        For Each IteP2 As Point2d In ChkLst
            ' Each point gets elevation 0.0, as in the single-point To3D.
            LstPts3d.Add(New Point3d(IteP2.X, IteP2.Y, 0.0))
        Next
        Return LstPts3d
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function [ToCollection] _
        (ByVal ChkLst As List(Of Point2d)) _
        As Point2dCollection
        ' An empty list gives an empty collection rather than one built from an empty array.
        If ChkLst.Count > 0 Then
            Return New Point2dCollection(ChkLst.ToArray)
        Else
            Return New Point2dCollection
        End If
    End Function

    ''' <summary>
    ''' Comparison for List.Sort that orders by X, then by Y on equal X, returning -1, 0 or 1.
    ''' Equality is exact.
    ''' </summary>
    Public Function Point2dByXY(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) _
        As Integer
        If PntOne.X = PntTwo.X Then
            If PntOne.Y = PntTwo.Y Then
                Return 0
            ElseIf PntOne.Y < PntTwo.Y Then
                Return -1
            Else
                Return 1 'to larger
            End If
        ElseIf PntOne.X < PntTwo.X Then
            Return -1 'to smaller
        Else
            Return 1 'to larger
        End If
    End Function
    ''' <summary>
    ''' Mirrors Point2dByXY with Y as the primary key.
    ''' </summary>
    Public Function Point2dByYX(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) _
        As Integer
        If PntOne.Y = PntTwo.Y Then
            If PntOne.X = PntTwo.X Then
                Return 0
            ElseIf PntOne.X < PntTwo.X Then
                Return -1
            Else
                Return 1 'to larger
            End If
        ElseIf PntOne.Y < PntTwo.Y Then
            Return -1 'to smaller
        Else
            Return 1 'to larger
        End If
    End Function
#End Region
End Module
Friend Class SortPoints2d
    Implements IComparer(Of Point2d)

    ''' <summary>
    ''' Orders larger Y first, and ties by ascending X, so (0,5) sorts before (0,3), and (1,3)
    ''' before (4,3).
    ''' </summary>
    Public Function Compare(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) _
        As Integer Implements IComparer(Of Point2d).Compare
        If PntOne.Y = PntTwo.Y Then
            If PntOne.X = PntTwo.X Then
                Return 0
            ElseIf PntOne.X < PntTwo.X Then
                Return -1
            Else
                Return 1 'to larger
            End If
        ElseIf PntOne.Y > PntTwo.Y Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Class
