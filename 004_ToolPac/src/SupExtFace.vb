Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Module SupExtFace
    <Extension()>
    Public Function Area2D(FacObj As Face) As Double
        '********************************************************************************************
        '*
        '* To work we need all the elevations of the points to be the same!!!
        '*
        '********************************************************************************************
        '
        Dim mRes As Double = 0
        ' Both triangles share the 0-2 diagonal. On a triangular face the repeated fourth
        ' vertex collapses one of them onto coincident corners, so it adds nothing.
        Dim mTriA As New Triangle(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), 0)
        Dim mTriB As New Triangle(FacObj.GetVertexAt(0), FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), 0)
        mRes = mTriA.Area2D + mTriB.Area2D
        Return mRes
        '
    End Function
    <Extension()>
    Public Function Area3D(FacObj As Face) As Double
        '********************************************************************************************
        '*
        '* We need to break objects that are not triangles into triangles to calculate their area
        '*
        '********************************************************************************************
        '
        Dim mRes As Double = 0
        Dim mPnts As List(Of Point3d) = FacObj.UniquePoints ' need to purge the duplicates
        ' Only three or four distinct corners give an area. Any other count leaves the result
        ' at 0.
        If mPnts.Count = 3 Then
            Dim mTria As New Triangle(mPnts(0), mPnts(1), mPnts(2), 0)
            mRes = mTria.Area3D
        ElseIf mPnts.Count = 4 Then
            ' A warped quadrilateral has a different area depending on which diagonal splits
            ' it. Sampling the surface as 100 x 100 cells, which is 10,000 faces and 20,000
            ' triangles, approximates the curved area. Lower NumDiv to trade accuracy for
            ' speed.
            Dim mFacs As List(Of Face) = SubDivide(FacObj, 100)
            For Each mFac As Face In mFacs
                Dim mTriA As New Triangle(mFac.GetVertexAt(0), mFac.GetVertexAt(1), mFac.GetVertexAt(2), 0)
                Dim mTriB As New Triangle(mFac.GetVertexAt(0), mFac.GetVertexAt(2), mFac.GetVertexAt(3), 0)
                mRes += mTriA.Area3D + mTriB.Area3D
            Next
            ' The sub-faces are only created in memory and are never added to a database, so
            ' they are disposed here once the area has been summed.
            For Each mFac As Face In mFacs
                mFac.Dispose()
            Next
        End If
        Return mRes
    End Function
    <Extension()>
    Public Function Average(FacObj As Face) As Double
        '********************************************************************************************
        '*
        '* This computes the average of the vertices
        '*
        '********************************************************************************************
        '
        If FacObj.IsTriangle Then
            Return (FacObj.GetVertexAt(0).Z + FacObj.GetVertexAt(1).Z + FacObj.GetVertexAt(2).Z) / 3
        Else
            ' All four corners are weighted equally. For Z values 10, 12, 14 and 16 the
            ' average is 13.
            Return (FacObj.GetVertexAt(0).Z + FacObj.GetVertexAt(1).Z + FacObj.GetVertexAt(2).Z + FacObj.GetVertexAt(3).Z) / 4
        End If
    End Function
    <Extension()>
    Public Function Centroid(FacObj As Face) As Point3d
        '********************************************************************************************
        '*
        '* This computes the centroid of a triangular face
        '*
        '********************************************************************************************
        '
        '* Trying to use point3d objects to define triangles causes many problems, one
        '* of which is that point3d will automatically purge out duplicates.  So we need
        '* call Me.UniquePoints to reduce to correct number of points and we have to 
        ' *hope against hope that they have produced the points is a consistent sequence.
        '
        If FacObj.IsTriangle Then
            Dim mPnts As List(Of Point3d) = FacObj.UniquePoints
            ' This is the plain mean of the three distinct corners. For example (0,0,0),
            ' (3,0,0) and (0,3,3) give (1,1,1).
            Dim mX As Double = (mPnts(0).X + mPnts(1).X + mPnts(2).X) / 3.0
            Dim mY As Double = (mPnts(0).Y + mPnts(1).Y + mPnts(2).Y) / 3.0
            Dim mZ As Double = (mPnts(0).Z + mPnts(1).Z + mPnts(2).Z) / 3.0
            Return New Point3d(mX, mY, mZ)
        End If
    End Function
    <Extension()>
    Public Function Direction(FacObj As Face) As Double
        '* find azimuth of line extending from the centroid and
        '* perpendicular to the plane of the face
        Dim mCen As Point3d = FacObj.Centroid
        ' Stepping one unit along the normal from the centroid gives a second point, and the
        ' azimuth between the two points is the direction the face looks toward.
        Dim mPnt As Point3d = mCen.Add(FacObj.Normal)
        Return SupGenMath.Azimuth(mCen, mPnt)
    End Function
    <Extension()>
    Public Sub Flatten(ByRef FacObj As Face, SetElv As Double)
        '********************************************************************************************
        '*
        '* This flattens out a face relative to some datum.  The datum is given by SetElv
        '*
        '********************************************************************************************
        '
        For i As Integer = 0 To 3
            ' All four slots are set, including a repeated vertex, so a triangular face stays
            ' a triangle after flattening.
            Dim mPnt As Point3d = FacObj.GetVertexAt(i)
            Dim mNewPnt As New Point3d(mPnt.X, mPnt.Y, SetElv)
            FacObj.SetVertexAt(i, mNewPnt)
        Next
    End Sub
    <Extension()>
    Public Function IsClockwise(FacObj As Face) As Boolean
        '********************************************************************************************
        '*
        '* returns true of the face is defined clockwise
        '*
        '********************************************************************************************
        '
        Dim mPnts As List(Of Point3d) = FacObj.UniquePoints
        ' The winding is tested on the unique points, so the repeated vertex of a triangular
        ' face does not count twice.
        Return SupExtPoint3d.Clockwise(mPnts)
    End Function
    <Extension()>
    Public Function IsTriangle(FacObj As Face) As Boolean
        '********************************************************************************************
        '*
        '* Tests to see if a face is a triangle
        '*
        '********************************************************************************************
        '
        Dim mList As List(Of Point3d) = FacObj.UniquePoints
        ' Three distinct points make a triangle. The count is 4 for a quadrilateral and can be
        ' lower if more vertices coincide.
        Return mList.Count = 3
    End Function
    <Extension()>
    Function Lengths2D(FacObj As Face, Optional IncZer As Boolean = False) As List(Of Double)
        '********************************************************************************************
        '*
        '* Return the lengths of the sides in 2d.  If IncZer is false, it ommits the zero lengths.
        '*
        '********************************************************************************************
        '
        Dim mRes As New List(Of Double)
        Dim mPnts As New List(Of Integer)(New Integer() {0, 1, 2, 3, 0})
        For i As Integer = 0 To mPnts.Count - 2
            Dim mDst As Double = SupGenMath.Distance(FacObj.GetVertexAt(mPnts(i + 0)), FacObj.GetVertexAt(mPnts(i + 1)), False)
            ' A zero length comes from two equal vertices, which is how a triangle is stored
            ' in a four-vertex face.
            If mDst > 0 Then
                mRes.Add(mDst)
            Else
                If IncZer Then mRes.Add(mDst)
            End If
        Next
        Return mRes
    End Function
    <Extension()>
    Public Function Normal(FacObj As Face) As Vector3d
        '********************************************************************************************
        '*
        '* Return a unit vector that is normal to the triangular face surface
        '*
        '********************************************************************************************
        '
        Dim mRes As New Vector3d
        If FacObj.IsTriangle Then
            ' The unique points must be used here. The raw vertices 2 and 3 can be equal, and
            ' that would make the cross product zero.
            Dim mPnts As List(Of Point3d) = FacObj.UniquePoints 'we need to reduce to only 3 points!
            ' This is the cross product (p1 - p0) x (p2 - p0). Its sign follows the vertex
            ' order: corners running counterclockwise in plan give a positive Z. For (0,0,0),
            ' (15,0,3), (0,10,0) it is (-30,0,150), which scales to about (-0.196, 0, 0.981).
            Dim mU_X As Double = ((mPnts(1).Y - mPnts(0).Y) * (mPnts(2).Z - mPnts(0).Z)) - ((mPnts(2).Y - mPnts(0).Y) * (mPnts(1).Z - mPnts(0).Z))
            Dim mU_Y As Double = ((mPnts(1).Z - mPnts(0).Z) * (mPnts(2).X - mPnts(0).X)) - ((mPnts(2).Z - mPnts(0).Z) * (mPnts(1).X - mPnts(0).X))
            Dim mU_Z As Double = ((mPnts(1).X - mPnts(0).X) * (mPnts(2).Y - mPnts(0).Y)) - ((mPnts(2).X - mPnts(0).X) * (mPnts(1).Y - mPnts(0).Y))
            ' mMod is the length of the cross product, and dividing by it gives a unit vector.
            Dim mMod = (mU_X ^ 2 + mU_Y ^ 2 + mU_Z ^ 2) ^ 0.5
            mU_X = mU_X / mMod
            mU_Y = mU_Y / mMod
            mU_Z = mU_Z / mMod
            mRes = New Vector3d(mU_X, mU_Y, mU_Z)
        End If
        Return mRes
        '
    End Function
    <Extension()>
    Public Function Perimeter2D(FacObj As Face) As Double
        '********************************************************************************************
        '*
        '* Return the perimeter of the face in a 2d projection
        '*
        '********************************************************************************************
        '
        Dim mRes As Double = 0
        ' All four edges are summed. On a triangular face the edge between the two equal
        ' vertices is zero, so a 3-4-5 triangle still gives 12.
        mRes += SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), False)
        mRes += SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False)
        mRes += SupGenMath.Distance(FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), False)
        mRes += SupGenMath.Distance(FacObj.GetVertexAt(3), FacObj.GetVertexAt(0), False)
        Return mRes
    End Function
    <Extension()>
    Public Function Perimeter3D(FacObj As Face) As Double
        '********************************************************************************************
        '*
        '* Return the perimeter of the face in a 3d projection
        '*
        '********************************************************************************************
        '
        Dim mRes As Double = 0
        ' This is the same sum as Perimeter2D, but the edge lengths include the change in
        ' elevation.
        mRes += SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), True)
        mRes += SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), True)
        mRes += SupGenMath.Distance(FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), True)
        mRes += SupGenMath.Distance(FacObj.GetVertexAt(3), FacObj.GetVertexAt(0), True)
        Return mRes
    End Function
    <Extension()>
    Public Function Points(FacObj As Face) As List(Of Point3d)
        '********************************************************************************************
        '*
        '* Return the four vertices of the face
        '*
        '********************************************************************************************
        '
        Dim mRes As New List(Of Point3d)
        For i As Integer = 0 To 3
            mRes.Add(FacObj.GetVertexAt(i))
        Next
        Return mRes
    End Function
    <Extension()>
    Public Sub Reverse(FacObj As Face)
        '********************************************************************************************
        '*
        '* revere the point sequence of the face
        '*
        '********************************************************************************************
        '
        Dim mPnts As New List(Of Point3d)
        For i As Integer = 0 To 3
            mPnts.Add(FacObj.GetVertexAt(i))
        Next
        ' Reversing all four slots turns 0,1,2,3 into 3,2,1,0. That flips the winding, so
        ' Normal and Slope change sign.
        mPnts.Reverse()
        For i As Integer = 0 To 3
            FacObj.SetVertexAt(i, mPnts(i))
        Next
    End Sub
    <Extension()>
    Public Function Slope(FacObj As Face) As Double
        '********************************************************************************************
        '*
        '* this assumes triangluar faces and calculates the slope of the face where
        '* it has been defined as a six sided cube. It assumes that the plane of the face was 
        '* is horizonal, given the 90 degree angle with height and depth.  This function
        '* computes the slope of the hypotenuse.
        '*
        '********************************************************************************************
        '*
        '* Here is an example of slope of 11.31 degrees defined in polar coordiantes
        '* the horizontal distance is 15, the vertical 3:
        '*
        '* 15<0,3<570
        '*
        '* angle: Math.Atan(3/15)= 11.31 degrees, 0.19739 radians
        '* The slope of the hypotenuse: 100 * 3/15 = 20%
        '* the azimuth is parallel to XY (2d) plane 15<0
        '*
        '* let's pretend that the length of the triangle is 15 and that the slope is 20%
        '* then the height of the face is 3.0 and the length of the hypotenuse is 15.3 feet
        '********************************************************************************************
        '
        Dim mRes As Double
        Dim mPnts As List(Of Point3d) = FacObj.UniquePoints ' need to purge the duplicates
        If mPnts.Count = 3 Then
            Dim mU_X As Double = ((mPnts(1).Y - mPnts(0).Y) * (mPnts(2).Z - mPnts(0).Z)) - ((mPnts(2).Y - mPnts(0).Y) * (mPnts(1).Z - mPnts(0).Z))
            Dim mU_Y As Double = ((mPnts(1).Z - mPnts(0).Z) * (mPnts(2).X - mPnts(0).X)) - ((mPnts(2).Z - mPnts(0).Z) * (mPnts(1).X - mPnts(0).X))
            Dim mU_Z As Double = ((mPnts(1).X - mPnts(0).X) * (mPnts(2).Y - mPnts(0).Y)) - ((mPnts(2).X - mPnts(0).X) * (mPnts(1).Y - mPnts(0).Y))
            ' Slope is the horizontal length of the normal over its vertical part, times 100.
            ' For (0,0,0), (15,0,3), (0,10,0) the normal is (-30,0,150), so 100 * 30/150 =
            ' 20%, a rise of 3 over 15. A face whose corners run clockwise in plan has a
            ' negative mU_Z and gives a negative slope.
            mRes = 100.0 * ((mU_X ^ 2 + mU_Y ^ 2) ^ 0.5 / mU_Z)
        Else ' return zero.  We calculate only the three point triangular faces
            mRes = 0.0
        End If
        Return mRes
    End Function
    <Extension()>
    Public Function SubDivide(FacObj As Face,
                              Optional NumDiv As Integer = 100) As List(Of Face)
        '********************************************************************************************
        '*
        '* Divide the quadrilateral into smaller faces and return them in a list
        '*
        '********************************************************************************************
        '
        Dim mOut As New List(Of Face)
        '
        '* get the points on one side of the quadrilateral
        '
        Dim mPnts As New List(Of Point3d)
        Dim mLen As Double = SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False)
        ' An upright edge has no plan length, so its true length is stepped along instead.
        If SupGenMath.PntEqual(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False) Then mLen = SupGenMath.Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), True)
        Dim mSeg As Double = mLen / NumDiv
        Dim mDis As Double = 0
        Do
            mPnts.Add(SupGenMath.PntOnLine(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), mDis))
            mDis = mDis + mSeg
        Loop Until mPnts.Count > NumDiv
        '
        '* get the points on the other side of the quadrilateral
        '
        Dim mSpts As New List(Of Point3d)
        mLen = SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), False)
        If SupGenMath.PntEqual(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), False) Then mLen = SupGenMath.Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), True)
        mSeg = mLen / NumDiv
        mDis = 0
        Do
            mSpts.Add(SupGenMath.PntOnLine(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), mDis))
            mDis = mDis + mSeg
        Loop Until mSpts.Count > NumDiv
        '
        '* create the array of points
        '
        Dim mArr(NumDiv, NumDiv) As Object
        If mSpts.Count = mPnts.Count Then
            Dim mOff As Integer
            ' Row i joins the i-th point on edge 0-3 to the i-th point on edge 1-2, so the
            ' grid follows a bilinear surface between the four corners.
            For i As Integer = 0 To mSpts.Count - 1
                Dim mPt1 As Point3d = mSpts(i)
                Dim mPt2 As Point3d = mPnts(i)
                mLen = SupGenMath.Distance(mPt1, mPt2, False)
                If SupGenMath.PntEqual(mPt1, mPt2, False) Then mLen = SupGenMath.Distance(mPt1, mPt2, True)
                mSeg = mLen / NumDiv
                mDis = 0
                mOff = 0
                Do
                    mArr(i, mOff) = SupGenMath.PntOnLine(mPt1, mPt2, mDis)
                    mDis = mDis + mSeg
                    mOff = mOff + 1
                Loop Until mOff > NumDiv
            Next
        End If
        '
        '* create the faces, 
        '
        For i As Integer = 0 To NumDiv - 1
            For j As Integer = 0 To NumDiv - 1
                Dim mFac As New Face
                ' Corners are taken in the order (i,j), (i,j+1), (i+1,j+1), (i+1,j), so every
                ' sub-face keeps the same winding around its cell.
                mFac.SetVertexAt(0, mArr(i + 0, j + 0))
                mFac.SetVertexAt(1, mArr(i + 0, j + 1))
                mFac.SetVertexAt(2, mArr(i + 1, j + 1))
                mFac.SetVertexAt(3, mArr(i + 1, j + 0))
                mOut.Add(mFac)
            Next j
        Next i
        Return mOut
    End Function
    <Extension()>
    Public Function UniquePoints(FacObj As Face) As List(Of Point3d)
        '********************************************************************************************
        '*
        '* Returns the unique points, usefull because face objects are often defined using an
        '* extra vertex
        '*
        '********************************************************************************************
        '
        Dim mOut As New List(Of Point3d)
        ' A face always holds four vertex slots, and a triangle repeats one of them. The list
        ' is therefore built from all four slots before the duplicates are purged.
        For i As Integer = 0 To 3
            mOut.Add(FacObj.GetVertexAt(i))
        Next
        SupExtPoint3d.PurgeDups(mOut, False)
        Return mOut
    End Function
End Module
