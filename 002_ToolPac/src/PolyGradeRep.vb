''' <summary>
''' Lets the user pick a 3D polyline in the drawing, shows its profile in the ResGrd grid, and
''' passes that grid to copy and export actions. The Load handler builds nine columns in a fixed
''' order, and SelPol_Click fills them by position, so the two must change together. Rows alternate
''' between vertex rows, which hold station and elevation, and segment rows, which hold grade, slope
''' angle, ratio and three distances. Each pick clears the grid and rebuilds it from the polyline's
''' vertices, while a cancelled pick leaves the previous table in place.
''' </summary>
Public Class PolyGradeRep
    Dim IsInit As Boolean
    ''' <summary>
    ''' Key passed with the active editor to SupExtEditor.ShowHelp to choose the help topic.
    ''' </summary>
    Dim ObjKey As String = "PlnGrdRep"
    Private Sub Cancel_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub HelpShow_Click(ByVal sender As Object,
                               ByVal e As System.EventArgs) Handles HelpShow.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)

    End Sub

    Private Sub SelPol_Click(ByVal sender As System.Object, e As System.EventArgs) Handles SelPol.Click

        ' The form stays hidden while the pick prompt runs and is shown again at the end, whether
        ' or not an object was picked.
        Me.Hide()


        Dim objId As Long = 0
        Dim ptI As GenTypeDef.PointXYZ = New GenTypeDef.PointXYZ
        Dim msgK As String
        Dim bName As String
        Dim polyD As GenTypeDef.DsPolylineX

        ' Pp1r is the running station and starts at 0 on each pick, so the first vertex is station
        ' 0.00. pp0r and xx0r keep the previous vertex's station and elevation.
        Dim Pp1r As Double
        Dim Xx1I As Double
        Dim Yy1I As Double
        Dim Ss1r As Double


        Dim Ff As String
        Dim Ee As String

        Dim pp0r As Double
        Dim xx0r As Double

        Dim GrdP As Double
        Dim AngD As Double
        Dim RtoR As Double

        Dim Grd0 As String
        Dim Slp0 As String
        Dim Rto0 As String
        Dim Ver0 As String
        Dim Hor0 As String
        Dim Dis0 As String

        msgK = "Select 3DPolyline: "
        bName = "3DPOLYLINE"
        If AcdApp.PmtGetObject(msgK, objId, ptI, bName, "") = True Then               'Get the polyline


            ResGrd.Rows.Clear()

            polyD = New GenTypeDef.DsPolylineX                  'Get the vertex locations
            GenOther.PolyGetX(objId, polyD)

            Dim i As Integer
            i = 0

            Dim Sl As Double


            ' A polyline of n vertices gives 2n-1 rows, because every vertex after the first is
            ' preceded by its segment row.
            For j As Integer = 0 To UBound(polyD.VtxPts)
                Dim Rm1 As String = ""


                Xx1I = polyD.VtxPts(j).Z

                If i > 0 Then
                    Pp1r = Pp1r + GenMath.DistanceX(polyD.VtxPts(j - 1), polyD.VtxPts(j), False)     'Get the total distance

                    ' Yy1I is the segment's run along the station and Ss1r is its rise in Z. For
                    ' example, a run of 50 and a rise of -2 give a grade of -4.0%, a slope of
                    ' -2.3°, a ratio of 25:1 and an S-Dist of 50.040.
                    Yy1I = Pp1r - pp0r
                    Ss1r = Xx1I - xx0r

                    Sl = Math.Sqrt((Yy1I ^ 2) + (Ss1r ^ 2))
                    ' A zero run sets grade and angle to 0. A flat segment sets the ratio to 0
                    ' instead of an infinite value.
                    GrdP = CDbl(IIf(Yy1I > 0, (Ss1r / Yy1I) * 100, 0))                                    'calculate the slope

                    AngD = CDbl(IIf(Yy1I > 0, SupGenConvert.Rad2Deg(Math.Atan(Ss1r / Yy1I)), 0))                                        'calculate the degree of vertical inclinations
                    RtoR = CDbl(IIf(Ss1r <> 0, Math.Abs(Yy1I) / Math.Abs(Ss1r), 0))                 'calculating horizontal distance from vertical slope

                    Grd0 = Format(GrdP, "0.0") & "%"
                    Slp0 = Format(AngD, "0.0") & "°"
                    Rto0 = Format(RtoR, "0") & ":1"
                    Hor0 = Format(Yy1I, "0.00")
                    Ver0 = Format(Ss1r, "0.00")
                    Dis0 = Format(Sl, "0.000")

                    ' On segment rows the station, elevation and comment cells are greyed.
                    ' Rows.Count - 1 is the row just added because Load turns off user row adding.
                    ResGrd.Rows.Add("", "", Grd0, Slp0, Rto0, Hor0, Ver0, Dis0, "")
                    ResGrd.Item(0, ResGrd.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                    ResGrd.Item(1, ResGrd.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                    ResGrd.Item(8, ResGrd.Rows.Count - 1).Style.BackColor = Color.Gainsboro

                End If

                Ee = Format(Pp1r, "0.00")                                            'Display results in the screen.
                Ff = Format(Xx1I, "##,###.000")
                ' Vertex row with columns 2 to 7 greyed. Rm1 is always empty, so the comment
                ' column stays blank.
                ResGrd.Rows.Add(Ee, Ff, "", "", "", "", "", "", Rm1)
                For k As Int16 = 2 To 7
                    ResGrd.Item(k, ResGrd.Rows.Count - 1).Style.BackColor = Color.Gainsboro
                Next k

                pp0r = Pp1r
                xx0r = Xx1I
                i = i + 1


            Next

        End If
        SupGenSystem.DoEvents()
        Me.Show()

    End Sub

    Private Sub PolyGradeRep_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The positional Rows.Add calls and the column indexes in SelPol_Click depend on this
        ' column order.
        ResGrd.Columns.Add("", "Station")
        ResGrd.Columns.Add("", "Elevation")
        ResGrd.Columns.Add("", "Grade")
        ResGrd.Columns.Add("", "Slope")
        ResGrd.Columns.Add("", "Ratio")
        ResGrd.Columns.Add("", "H-Dist")
        ResGrd.Columns.Add("", "V-Dist")
        ResGrd.Columns.Add("", "S-Dist")
        ResGrd.Columns.Add("", "Comment")
        ResGrd.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' Every column except the last is right aligned and sized to its content, and the last
        ' one, Comment, fills the remaining width.
        For i As Int16 = 0 To ResGrd.ColumnCount - 2

            ResGrd.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ResGrd.Columns.Item(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        Next
        ResGrd.Columns.Item(ResGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill


        ResGrd.AllowUserToAddRows = False                           'This makes the table look like normal table
        ResGrd.AllowUserToDeleteRows = False
        ResGrd.AllowUserToResizeRows = False
        ResGrd.DefaultCellStyle.Font = New Font("Tahoma", 8.25!)
        ResGrd.MultiSelect = False

        ResGrd.RowTemplate.Height = 18                              'force a row of XX pixels
        ResGrd.RowHeadersVisible = False
    End Sub

    ''' <summary>
    ''' Each toolbar handler passes the grid as it is currently filled to a SupExtDataGrid routine,
    ''' without reading the polyline again.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        SupExtDataGrid.Copy(ResGrd)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        SupExtDataGrid.SendToExcel(ResGrd, False)

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click

        SupExtDataGrid.SendToBrowser(ResGrd)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        SupExtDataGrid.SendToFile(ResGrd)

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        SupExtDataGrid.SendToTable(ResGrd)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        SupExtDataGrid.SendToWord(ResGrd, False)

    End Sub
End Class
