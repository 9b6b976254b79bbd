' Builds a Delaunay triangulation of a point list by incremental insertion, the Bowyer–Watson
' scheme, using parallel arrays of vertex indices and circumcircles. Triangulate drives the
' insertion and calls CircumCircle for each new triangle's centre and squared radius. A very large
' enclosing triangle is seeded first, and every triangle touching it is discarded at the end. With
' IsPoly the input list also serves as a boundary, and triangles whose centroid falls outside it
' are dropped.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Module Triangulation
    ''' <summary>
    ''' Triangle k has vertex indices NV1(k), nv2(k), nv4(k) into NuPnts, circle centre XArry(k),
    ''' YArry(k) and squared radius ZArry(k); Nr counts live triangles. Each point is inserted by
    ''' removing every triangle whose circle strictly contains it and joining the hole's boundary
    ''' edges to the new point.
    ''' </summary>
    Public Function Triangulate(PntLst As List(Of Point3d), Optional IsPoly As Boolean = True) As List(Of Triangle)
        Dim Steps As Int32
        Dim NuPnts As New List(Of Point3d)
        Dim XArry() As Double
        Dim YArry() As Double
        Dim ZArry() As Double
        Dim vDat3() As Integer
        Dim nv3() As Integer
        Dim NV1() As UInt32
        Dim nv2() As UInt32
        Dim nv4() As UInt32
        Dim Nr As Int32
        Dim Pnt1 As Int32
        Dim Grw1 As Int32
        Dim Csd3 As Double
        Dim XVal As Double
        Dim nv As UInt32
        Dim Rv As Double
        Dim YVal As Double
        Dim Dly1 As Int32
        Dim Gim1 As UInt32
        Dim BadTri As UInt32
        Dim NewTri As Triangle
        Dim NewCenter As Point3d
        Dim NewPnt As Point3d
        Dim HoldExt As Extents3d
        Dim KepTri As Boolean

        NuPnts.AddRange(PntLst.ToArray)
        ' Duplicates are purged before insertion; Steps keeps the count of real points, so indices
        ' at or above Steps belong to the enclosing triangle.
        NuPnts.PurgeDups(False)

        Nr = NuPnts.Count
        Steps = Nr
        ReDim NV1(Nr * 4) 'triangle vertices
        ReDim nv2(Nr * 4)
        ReDim nv4(Nr * 4)
        ReDim XArry(Nr * 4) 'triangle circumcircle center
        ReDim YArry(Nr * 4)
        ReDim ZArry(Nr * 4) 'Radius of circumcircle squared
        ReDim vDat3(Nr * 5) 'Triangle edge buffer
        ReDim nv3(Nr * 5)

        HoldExt = SupExtPoint3d.Extents(NuPnts)
        NewCenter = SupExtExtents3d.Center(HoldExt)
        ' The three enclosing vertices sit dozens of times the extents' width plus height from the
        ' centre, so all real points lie well inside the starting triangle.
        NewPnt = New Point3d(NewCenter.X - 90 * (SupExtExtents3d.Width(HoldExt) + SupExtExtents3d.Height(HoldExt)) - 100, NewCenter.Y - 50 * (SupExtExtents3d.Width(HoldExt) + SupExtExtents3d.Height(HoldExt)) - 100, 0)
        NuPnts.Add(NewPnt)
        NV1(0) = NuPnts.Count - 1
        NewPnt = New Point3d(NewCenter.X + 90 * (SupExtExtents3d.Width(HoldExt) + SupExtExtents3d.Height(HoldExt)) + 100, NewCenter.Y - 50 * (SupExtExtents3d.Width(HoldExt) + SupExtExtents3d.Height(HoldExt)) - 100, 0)
        NuPnts.Add(NewPnt)
        nv2(0) = NuPnts.Count - 1
        NewPnt = New Point3d(NewCenter.X, NewCenter.Y + 100 * (SupExtExtents3d.Width(HoldExt) + SupExtExtents3d.Height(HoldExt) + 1), 0)
        NuPnts.Add(NewPnt)
        nv4(0) = NuPnts.Count - 1

        ' From here Nr counts triangles instead of points; only the enclosing triangle exists.
        Nr = 1

        Triangulation.CircumCircle(NuPnts(NV1(0)), NuPnts(nv2(0)), NuPnts(nv4(0)), XArry(0), YArry(0), ZArry(0))
        For Pnt1 = 0 To Steps - 1
            Grw1 = 0
            nv = 0
            XVal = NuPnts(Pnt1).X
            YVal = NuPnts(Pnt1).Y

            ' A removed triangle is replaced by the last live one, and Grw1 is stepped back so the
            ' triangle moved in is tested too.
            Do While Grw1 < Nr
                Csd3 = XArry(Grw1) - XVal
                Rv = YArry(Grw1) - YVal
                Csd3 *= Csd3
                Rv *= Rv
                ' Squared distances are compared with the squared radius; a point exactly on the
                ' circle leaves the triangle in place.
                If Csd3 + Rv < ZArry(Grw1) Then
                    ' Each removed triangle adds its three directed edges, start in vDat3 and end
                    ' in nv3, in the order A to B, B to C, C to A.
                    vDat3(nv) = NV1(Grw1)
                    nv3(nv) = CInt(nv2(Grw1))
                    nv += 1
                    vDat3(nv) = nv2(Grw1)
                    nv3(nv) = CInt(nv4(Grw1))
                    nv += 1
                    vDat3(nv) = nv4(Grw1)
                    nv3(nv) = CInt(NV1(Grw1))
                    nv += 1
                    Nr -= 1
                    NV1(Grw1) = NV1(Nr)
                    nv2(Grw1) = nv2(Nr)
                    nv4(Grw1) = nv4(Nr)
                    XArry(Grw1) = XArry(Nr)
                    YArry(Grw1) = YArry(Nr)
                    ZArry(Grw1) = ZArry(Nr)
                    Grw1 -= 1
                End If
                Grw1 += 1
            Loop

            For Dly1 = 0 To nv - 2
                Gim1 = CUInt(Dly1 + 1)
                Do While Gim1 < nv
                    ' An edge shared by two removed triangles appears once in each direction, and
                    ' both copies are marked -1 because the edge lies inside the hole. Example:
                    ' removed triangles 1-2-3 and 3-2-4 record 2 to 3 and 3 to 2, which cancel.
                    If vDat3(Dly1) = nv3(Gim1) AndAlso nv3(Dly1) = vDat3(Gim1) Then
                        vDat3(Dly1) = -1
                        nv3(Dly1) = -1
                        vDat3(Gim1) = -1
                        nv3(Gim1) = -1
                    End If

                    Gim1 += 1
                Loop
            Next

            For Dly1 = 0 To nv - 1
                ' Only the hole's boundary edges remain, and each is joined to the new point to
                ' form a triangle.
                If vDat3(Dly1) >= 0 AndAlso nv3(Dly1) >= 0 Then
                    NV1(Nr) = CUInt(vDat3(Dly1))
                    nv2(Nr) = CUInt(nv3(Dly1))
                    nv4(Nr) = Pnt1
                    ' A failed circle keeps squared radius Double.MaxValue, so the next inserted
                    ' point removes that triangle; BadTri counts these cases.
                    If Not CircumCircle(NuPnts(NV1(Nr)), NuPnts(nv2(Nr)), NuPnts(nv4(Nr)), XArry(Nr), YArry(Nr), ZArry(Nr)) Then
                        BadTri += 1
                    End If
                    Nr += 1
                End If
            Next
        Next

        Grw1 = 0
        Do While Grw1 < Nr
            ' Triangles using any enclosing vertex are removed with the same swap-with-last step.
            If NV1(Grw1) >= Steps OrElse nv2(Grw1) >= Steps OrElse nv4(Grw1) >= Steps Then
                Nr -= 1
                NV1(Grw1) = NV1(Nr)
                nv2(Grw1) = nv2(Nr)
                nv4(Grw1) = nv4(Nr)
                XArry(Grw1) = XArry(Nr)
                YArry(Grw1) = YArry(Nr)
                ZArry(Grw1) = ZArry(Nr)
                Grw1 -= 1
            End If
            Grw1 += 1
        Loop

        Triangulate = New List(Of Triangle)

        If Nr > 0 Then
            For Gim1 = 0 To Nr - 1
                KepTri = True
                Dim Pntr10 As Point3d = NuPnts(NV1(Gim1))
                Dim Pntr11 As Point3d = NuPnts(nv2(Gim1))
                Dim Pntr12 As Point3d = NuPnts(nv4(Gim1))

                NewTri = New Triangle(Pntr10, Pntr11, Pntr12, 0)
                ' Encloses receives the original PntLst, so its point order defines the boundary
                ' polygon being tested.
                If IsPoly Then KepTri = SupExtPoint3d.Encloses(PntLst, NewTri.Centroid)
                If KepTri Then Triangulate.Add(NewTri)
            Next
        End If

    End Function

    ''' <summary>
    ''' Finds the circle through three points as the crossing of two perpendicular side bisectors,
    ''' returning the centre in xc, yc and the squared radius in r. A horizontal side has a vertical
    ''' bisector, so xc is that side's midpoint X. Example: (0,0), (2,0), (0,2) give M2 = 1, xc = 1,
    ''' yc = 1*(1-1)+1 = 1 and r = (2-1)²+(0-1)² = 2. Collinear points return False with the centre
    ''' at P1.
    ''' </summary>
    Private Function CircumCircle(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, ByRef xc As Double, ByRef yc As Double, ByRef r As Double) As Boolean
        Dim LessP1, LessP2, CYmP1, CYmP2, M1, M2, xB1, yB1, Qm1, Qm2 As Double
        CircumCircle = True

        CYmP1 = Math.Abs(P1.Y - P2.Y)          'Check for coincident points
        CYmP2 = Math.Abs(P2.Y - P3.Y)
        ' All three Y values within 0.000001 of each other put the points on one horizontal line.
        If CYmP1 < 0.000001 AndAlso CYmP2 < 0.000001 Then
            CircumCircle = False
            xc = P1.X
            yc = P1.Y
            r = Double.MaxValue
        ElseIf CYmP1 < 0.000001 Then                     'Slopes where P1 and P2
            M2 = -(P3.X - P2.X) / (P3.Y - P2.Y)      'are coincident
            Qm1 = (P2.X + P3.X) * 0.5
            Qm2 = (P2.Y + P3.Y) * 0.5
            xc = (P2.X + P1.X) * 0.5
            yc = M2 * (xc - Qm1) + Qm2
        ElseIf CYmP2 < 0.000001 Then                      'Slopes where P2 and P3
            M1 = -(P2.X - P1.X) / (P2.Y - P1.Y)      'are coincident
            LessP1 = (P1.X + P2.X) * 0.5
            LessP2 = (P1.Y + P2.Y) * 0.5
            xc = (P3.X + P2.X) * 0.5
            yc = M1 * (xc - LessP1) + LessP2
        Else
            M1 = -(P2.X - P1.X) / (P2.Y - P1.Y)      'Avoid division by zero
            M2 = -(P3.X - P2.X) / (P3.Y - P2.Y)      'by catching equally sloped
            If Math.Abs(M1 - M2) < 0.000001 Then     'lines
                CircumCircle = False                 'Indicate we have points in line
                xc = P1.X
                yc = P1.Y
                r = Double.MaxValue
            Else
                LessP1 = (P1.X + P2.X) * 0.5
                LessP2 = (P2.X + P3.X) * 0.5
                Qm1 = (P1.Y + P2.Y) * 0.5
                Qm2 = (P2.Y + P3.Y) * 0.5
                xc = (M1 * LessP1 - M2 * LessP2 + Qm2 - Qm1) / (M1 - M2) 'Calculate circlecenter as
                yc = M1 * (xc - LessP1) + Qm1                              'crosspoint of bisectors in
            End If                                                'triangle
        End If
        If CircumCircle Then
            xB1 = P2.X - xc
            yB1 = P2.Y - yc
            ' r stays squared so Triangulate can compare it with squared distances without a
            ' square root.
            r = xB1 * xB1 + yB1 * yB1                 'Radius of circle
        End If
    End Function
End Module
