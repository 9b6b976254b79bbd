Public Class PolyGradeRep
  Private IsInit As Boolean
  ''' <summary>
  ''' Key passed to SupExtEditor.ShowHelp so the help shown belongs to this grade report.
  ''' </summary>
  Private ObjKey As String = "PlnGrdRep"
  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub
  Private Sub HelpShow_Click(sender As Object, e As EventArgs) Handles HelpShow.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  ''' <summary>
  ''' Hides the form while the user picks a 3D polyline in the drawing, then fills the grid with one
  ''' row per vertex and, between each pair of vertices, one row for the segment joining them.
  ''' </summary>
  Private Sub SelPol_Click(sender As Object, e As EventArgs) Handles SelPol.Click
    '----- Hide Form
    Me.Hide()

    '----- Declare current variables
    Dim PolId As Long = 0
    Dim PickPt As New GenTypeDef.PointXYZ
    Dim SelMsg As String = "Select 3DPolyline: "
    Dim ExpKey As String = "3DPOLYLINE"
    Dim StnTxt, EleTxt, GrdTxt, SlpTxt, RatTxt, HDstTxt, VDstTxt, DstTxt As String
    Dim Grd, Stn, Ele, Slp, Ldr, Rat, Ldg As Double
    Dim ItmIdx As Integer
    Dim HDist, VDist, Dst As Double
    Dim PlyPar As New GenTypeDef.DsPolylineX
    Dim CmmTxt As String
    Dim EleIdx As Integer
    Dim CurCol As Short

    '----- Selet Polyline and check for error
    Dim AllKey As String = ""
    ' The grid is only cleared when the pick succeeds, so a cancelled pick leaves the previous
    ' report on screen.
    If AcdApp.PmtGetObject(SelMsg, PolId, PickPt, ExpKey, AllKey) Then

      '----- Init Form
      ResGrd.Rows.Clear()

      '----- Begin grade computation
      PlyPar = New GenTypeDef.DsPolylineX
      GenOther.PolyGetX(PolId, PlyPar)
      ItmIdx = 0
      For EleIdx = 0 To UBound(PlyPar.VtxPts)
        CmmTxt = ""
        Ele = PlyPar.VtxPts(EleIdx).Z
        ' The first vertex has no previous vertex, so it gets only a vertex row at station 0; Stn
        ' is local and starts at 0 on each click.
        If ItmIdx > 0 Then
          Stn += GenMath.DistanceX(PlyPar.VtxPts(EleIdx - 1), PlyPar.VtxPts(EleIdx), False)
          ' Ldg holds the previous station, so HDist is the length this segment adds to the
          ' station.
          HDist = Stn - Ldg
          VDist = Ele - Ldr
          Dst = Math.Sqrt((HDist ^ 2) + (VDist ^ 2))
          ' IIf evaluates both branches, so VDist / HDist is computed even when HDist is 0; on
          ' Doubles this gives Infinity or NaN rather than an error, and 0 is returned. Example:
          ' HDist 50, VDist 2 gives Grd 4.0%, Slp 2.3°, Rat 25:1 and Dst 50.040.
          Grd = IIf(HDist > 0, VDist / HDist * 100, 0)
          Slp = IIf(HDist > 0, SupGenConvert.Rad2Deg(Math.Atan(VDist / HDist)), 0)
          ' Ratio drops the sign of the rise, so a climb and a fall of the same steepness show the
          ' same value; a flat segment gives 0.
          Rat = IIf(VDist <> 0, Math.Abs(HDist) / Math.Abs(VDist), 0)

          GrdTxt = Format(Grd, "0.0") & "%"
          SlpTxt = Format(Slp, "0.0") & "°"
          RatTxt = Format(Rat, "0") & ":1"
          HDstTxt = Format(HDist, "0.00")
          VDstTxt = Format(VDist, "0.00")
          DstTxt = Format(Dst, "0.000")
          ' Segment rows fill only the grade to distance columns; the station, elevation and
          ' comment cells are greyed to show they are unused.
          ResGrd.Rows.Add("", "", GrdTxt, SlpTxt, RatTxt, HDstTxt, VDstTxt, DstTxt, "")
          ResGrd.Item(0, ResGrd.Rows.Count - 1).Style.BackColor = Color.Gainsboro
          ResGrd.Item(1, ResGrd.Rows.Count - 1).Style.BackColor = Color.Gainsboro
          ResGrd.Item(8, ResGrd.Rows.Count - 1).Style.BackColor = Color.Gainsboro
        End If
        StnTxt = Format(Stn, "0.00")
        EleTxt = Format(Ele, "##,###.000")
        ' Vertex rows are the reverse: columns 2 to 7 are greyed and left empty.
        ResGrd.Rows.Add(StnTxt, EleTxt, "", "", "", "", "", "", CmmTxt)
        For CurCol = 2 To 7
          ResGrd.Item(CurCol, ResGrd.Rows.Count - 1).Style.BackColor = Color.Gainsboro
        Next CurCol
        ' The current station and elevation become the start point for the next segment.
        Ldg = Stn
        Ldr = Ele
        ItmIdx += 1
      Next EleIdx
    End If

    '----- Process events and show form
    SupGenSystem.DoEvents()
    ' The form is shown again whether or not a polyline was picked.
    Me.Show()
  End Sub

  Private Sub PolyGradeRep_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    ' The column order here fixes the indices 0, 1, 2 to 7 and 8 that SelPol_Click greys.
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
    Dim ColIdx As Short
    ' All but the last column are right-aligned and sized to their contents; Comment then fills
    ' the remaining width.
    For ColIdx = 0 To ResGrd.ColumnCount - 2
      ResGrd.Columns.Item(ColIdx).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
      ResGrd.Columns.Item(ColIdx).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    Next ColIdx
    ResGrd.Columns(ResGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    ResGrd.AllowUserToAddRows = False
    ResGrd.AllowUserToDeleteRows = False
    ResGrd.AllowUserToResizeRows = False
    ResGrd.DefaultCellStyle.Font = New Font("Tahoma", 8.25)
    ResGrd.MultiSelect = False
    ResGrd.RowTemplate.Height = 18
    ResGrd.RowHeadersVisible = False
  End Sub

  ''' <summary>
  ''' The toolbar handlers all pass the whole result grid to SupExtDataGrid for copying or
  ''' exporting.
  ''' </summary>
  Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
    SupExtDataGrid.Copy(ResGrd)

  End Sub

  Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
    SupExtDataGrid.SendToExcel(ResGrd, False)

  End Sub

  Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
    SupExtDataGrid.SendToBrowser(ResGrd)

  End Sub

  Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
    SupExtDataGrid.SendToFile(ResGrd)

  End Sub

  Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
    SupExtDataGrid.SendToTable(ResGrd)

  End Sub

  Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
    SupExtDataGrid.SendToWord(ResGrd, False)

  End Sub
End Class
