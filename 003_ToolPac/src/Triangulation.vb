' Builds a Delaunay-style triangulation by inserting points one at a time into a large enclosing
' triangle, then turns the surviving index triples into Triangle objects. Triangulate keeps
' parallel arrays per triangle slot: vertex indices (IPT1 to IPT3) and the circumcircle's centre
' and squared radius (XC, YC, RE). CircumCircle fills one slot of those arrays each time a
' triangle is created. Each inserted point deletes every triangle whose circumcircle contains it
' and joins the remaining cavity edges to itself. Triangles touching the enclosing corners are
' dropped at the end.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Public Module Triangulation

    ''' <summary>Forms a triangle list based on the given points.
    ''' </summary>
    ''' <param name="PntLst">The list of points from which to form a triangle list.</param>
    ''' <param name="IsPoly">When true, the triangle list will be checked to ensure 
    ''' that it falls within the outer region of the given points.</param>
    ''' <returns>A triangle list based on the given points.</returns>
    ''' <remarks>The triangle list forms an envelope around the given points.</remarks>
    Public Function Triangulate(ByVal PntLst As List(Of Point3d), _
                                Optional ByVal IsPoly As Boolean = True) As List(Of Triangle)
        '=======================================================================
        ' Copy the given points and purge all duplicate points from the copy.
        '=======================================================================
        Dim OrgCnt As Integer = PntLst.Count
        Dim Z As UInteger '      number of triangles
        Dim BadCnt As UInteger ' number of degenerate circumcircles
        Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, Z2 As Double
        Dim Pt1 As Point3d

        ' Work on a copy so the caller's list is not purged. Real points take indices 0 to NPT-1
        ' and the three corners are appended after them, so any index of NPT or more marks a
        ' corner, which the removal loop relies on.
        Dim CurPnt As New List(Of Point3d)(PntLst.ToArray)
        PurgeDups(CurPnt, False)

        Dim NPT As UInteger = CUInt(CurPnt.Count)
        ' Triangle slot arrays; Ig and Ig2 hold the start and end vertex of each directed cavity
        ' edge gathered for one inserted point.
        Dim IPT1(NPT * 4&) As UInteger, IPT2(NPT * 4&) As UInteger, IPT3(NPT * 4&) As UInteger
        Dim XC(NPT * 4&) As Double, YC(NPT * 4&) As Double, RE(NPT * 4&) As Double
        Dim Ig(NPT * 5&) As Integer, Ig2(NPT * 5&) As Integer
        Dim IND As UInteger
        Dim J As Integer
        Dim K As Integer
        Dim IFF As Integer
        Dim BndExt As Extents3d = Extents(CurPnt)
        Dim CenPnt As Point3d = Center(BndExt)

        '=======================================================================
        ' Add the three corners of a super triangle which encloses all points.
        '=======================================================================
        CurPnt.Add(New Point3d(CenPnt.X - 90.0 * (Width(BndExt) + Height(BndExt)) - 100.0, _
                               CenPnt.Y - 50.0 * (Width(BndExt) + Height(BndExt)) - 100.0, 0.0))
        ' With S = width + height, the corners sit at centre offsets (-90S-100, -50S-100),
        ' (90S+100, -50S-100) and (0, 100S+100); S = 15 gives (-1450,-850), (1450,-850), (0,1600).
        ' The constant terms keep the triangle non-degenerate even when S is zero.
        IPT1(0) = CUInt(CurPnt.Count - 1)
        CurPnt.Add(New Point3d(CenPnt.X + 90.0 * (Width(BndExt) + Height(BndExt)) + 100.0, _
                               CenPnt.Y - 50.0 * (Width(BndExt) + Height(BndExt)) - 100.0, 0.0))
        IPT2(0) = CUInt(CurPnt.Count - 1)
        CurPnt.Add(New Point3d(CenPnt.X, _
                               CenPnt.Y + 100.0 * (Width(BndExt) + Height(BndExt) + 1.0), 0.0))
        IPT3(0) = CUInt(CurPnt.Count - 1)

        ' Slot 0 holds the enclosing triangle; Z counts the live slots.
        Z = 1
        CircumCircle(CurPnt.Item(IPT1(0)), CurPnt.Item(IPT2(0)), CurPnt.Item(IPT3(0)), _
                     XC(0), YC(0), RE(0))
        For I As Integer = 0 To CInt(NPT) - 1
            J = 0
            IND = 0
            Pt1 = CurPnt.Item(I)
            X1 = Pt1.X
            Y1 = Pt1.Y
            ' Both Z2 and RE are squared, so no square root is needed. A hit pushes the triangle's
            ' three edges and overwrites its slot with the last live slot; J is stepped back so
            ' that the moved triangle is tested too.
            While (J < Z)
                X2 = XC(J) - X1
                Y2 = YC(J) - Y1
                Z2 = X2 * X2 + Y2 * Y2
                If Z2 < RE(J) Then
                    Ig(IND) = IPT1(J)
                    Ig2(IND) = IPT2(J)
                    IND += 1S
                    Ig(IND) = IPT2(J)
                    Ig2(IND) = IPT3(J)
                    IND += 1S
                    Ig(IND) = IPT3(J)
                    Ig2(IND) = IPT1(J)
                    IND += 1S
                    Z -= 1S
                    IPT1(J) = IPT1(Z)
                    IPT2(J) = IPT2(Z)
                    IPT3(J) = IPT3(Z)
                    XC(J) = XC(Z)
                    YC(J) = YC(Z)
                    RE(J) = RE(Z)
                    J -= 1S
                End If
                J += 1S
            End While
            ' Edges are matched only in reversed direction, and both copies are set to -1.
            ' Interior edges shared by two removed triangles therefore vanish, leaving just the
            ' boundary of the cavity.
            For J = 0 To IND - 2S
                K = J + 1
                For IFF = K To IND - 1S
                    If (Ig(J) = Ig2(IFF) AndAlso Ig2(J) = Ig(IFF)) Then
                        Ig(J) = -1
                        Ig2(J) = -1
                        Ig(IFF) = -1
                        Ig2(IFF) = -1
                    End If
                Next
            Next
            For J = 0 To IND - 1S
                If (Ig(J) >= 0 AndAlso Ig2(J) >= 0) Then
                    IPT1(Z) = CUInt(Ig(J))
                    IPT2(Z) = CUInt(Ig2(J))
                    IPT3(Z) = CUInt(I)
                    ' For a collinear edge and point, CircumCircle leaves RE at Double.MaxValue;
                    ' any finite squared distance is below that, so the next inserted point
                    ' removes this triangle.
                    If Not CircumCircle(CurPnt.Item(IPT1(Z)), CurPnt.Item(IPT2(Z)), _
                                        CurPnt.Item(IPT3(Z)), XC(Z), YC(Z), RE(Z)) Then
                        BadCnt += 1S
                    End If
                    Z += 1S
                End If
            Next
        Next

        '=======================================================================
        ' Remove all triangles which use a corner of the super triangle.
        '=======================================================================
        J = 0
        ' Same swap-and-step-back removal as above, dropping every triangle that uses a corner
        ' index of NPT or more.
        While (J < Z)
            If IPT1(J) >= NPT OrElse IPT2(J) >= NPT OrElse IPT3(J) >= NPT Then
                Z -= 1S
                IPT1(J) = IPT1(Z)
                IPT2(J) = IPT2(Z)
                IPT3(J) = IPT3(Z)
                XC(J) = XC(Z)
                YC(J) = YC(Z)
                RE(J) = RE(Z)
                J -= 1S
            End If
            J += 1S
        End While


        Dim OutLst As New List(Of Triangle)
        If Z > 0 Then
            Dim WriteOk As Boolean
            For TriInd As UInteger = 0 To Z - 1S
                WriteOk = True
                Dim Pt01 As Point3d = CurPnt.Item(IPT1(TriInd))
                Dim Pt02 As Point3d = CurPnt.Item(IPT2(TriInd))
                Dim Pt03 As Point3d = CurPnt.Item(IPT3(TriInd))
                Dim T01 As New Triangle(Pt01, Pt02, Pt03, 0)
                ' The IsPoly test uses PntLst, the caller's unpurged list, together with the point
                ' returned by T01(-1); triangles it rejects are not added.
                If IsPoly Then WriteOk = Encloses(PntLst, T01(-1))
                If WriteOk Then OutLst.Add(T01)
            Next
        End If

        '=======================================================================
        ' Return the triangle list
        '=======================================================================
        Return OutLst


    End Function
    ''' <summary>Calculates the circumcircle of three points.
    ''' </summary>
    ''' <param name="P1">The first point.</param>
    ''' <param name="P2">The second point.</param>
    ''' <param name="P3">The third point.</param>
    ''' <param name="xc">Returns the X coordinate of the center.</param>
    ''' <param name="yc">Returns the Y coordinate of the center.</param>
    ''' <param name="r">Returns the squared radius.</param>
    ''' <returns>False when the points are collinear.</returns>
    Private Function CircumCircle(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, _
                                  ByRef xc As Double, ByRef yc As Double, ByRef r As Double) As Boolean
        ' The centre is where the perpendicular bisectors of P1P2 and P2P3 meet; M1 and M2 are
        ' their slopes, the negative reciprocals of the edge slopes. Only X and Y are used.
        Dim DX As Double, DY As Double
        Dim M1 As Double, M2 As Double
        Dim MX1 As Double, MX2 As Double, MY1 As Double, MY2 As Double
        Dim AbsY1Y2 As Double, AbsY2Y3 As Double
        Dim OutVal As Boolean = True
        AbsY1Y2 = Math.Abs(P1.Y - P2.Y)
        AbsY2Y3 = Math.Abs(P2.Y - P3.Y)
        ' Two horizontal edges, or equal bisector slopes below, mean the points are collinear; the
        ' centre falls back to P1 and r to Double.MaxValue.
        If AbsY1Y2 < 0.000001 AndAlso AbsY2Y3 < 0.000001 Then
            OutVal = False
            xc = P1.X
            yc = P1.Y
            r = Double.MaxValue
        ElseIf AbsY1Y2 < 0.000001 Then
            M2 = -(P3.X - P2.X) / (P3.Y - P2.Y)
            MX2 = (P2.X + P3.X) * 0.5
            MY2 = (P2.Y + P3.Y) * 0.5
            xc = (P2.X + P1.X) * 0.5
            yc = M2 * (xc - MX2) + MY2
        ElseIf AbsY2Y3 < 0.000001 Then
            M1 = -(P2.X - P1.X) / (P2.Y - P1.Y)
            MX1 = (P1.X + P2.X) * 0.5
            MY1 = (P1.Y + P2.Y) * 0.5
            xc = (P3.X + P2.X) * 0.5
            yc = M1 * (xc - MX1) + MY1
        Else
            M1 = -(P2.X - P1.X) / (P2.Y - P1.Y)
            M2 = -(P3.X - P2.X) / (P3.Y - P2.Y)
            If Math.Abs(M1 - M2) < 0.000001 Then
                OutVal = False
                xc = P1.X
                yc = P1.Y
                r = Double.MaxValue
            Else
                MX1 = (P1.X + P2.X) * 0.5
                MX2 = (P2.X + P3.X) * 0.5
                MY1 = (P1.Y + P2.Y) * 0.5
                MY2 = (P2.Y + P3.Y) * 0.5
                xc = (M1 * MX1 - M2 * MX2 + MY2 - MY1) / (M1 - M2)
                yc = M1 * (xc - MX1) + MY1
            End If
        End If
        DX = P2.X - xc
        DY = P2.Y - yc
        ' r is the squared distance from P2 to the centre (2 in the example above), matching the
        ' squared distances compared in Triangulate.
        If OutVal Then r = DX * DX + DY * DY
        Return OutVal
    End Function

End Module
