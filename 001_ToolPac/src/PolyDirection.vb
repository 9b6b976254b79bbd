Public Class PolyDirection
  ' Form Variables
  ' ==============
  Dim HndCol As New List(Of Long)      ' Selected Object Collection
  ''' <summary>
  ''' Also used as the help topic.
  ''' </summary>
  Dim ObjKey As String = "PlnSetDir"   ' Registry Key for Object Class

  Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
    ' Process Objects and Close Dialog

    If HndCol.Count > 0 Then
      Dim pls As New DsPolylineX ' Polyline Coordinates
      Dim hpl As Long            ' Polyline Handle

      ' Process Polylines in Handle Collection
      SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", HndCol.Count)
      ' Progress is bumped for every handle, even one PolyGetX fails to read, so the count ends at
      ' HndCol.Count.
      For Each hpl In HndCol
        If GenOther.PolyGetX(hpl, pls) Then
          Dim Rvs As Boolean = False ' True if Changing Polyline Direction

          If pls.Closed Then
            If Not ClsNon.Checked Then
              Dim clk As Boolean = GenMath.ClockwiseX(pls.VtxPts)

              ' Closed - Reverse for Clockwise Test
              If ClsClk.Checked AndAlso Not clk Then
                Rvs = True
              ElseIf ClsCtr.Checked Then
                ' Closed - Reverse for Counterclockwise Test
                If clk Then Rvs = True
              End If
            End If
          ElseIf Not GenMath.PntIsFlatX(pls.VtxPts) Then
            If Not OpnNon.Checked Then
              ' Uphill means the last vertex is higher than the first. Level ends count as not
              ' uphill, so Set Uphill reverses them and Set Downhill leaves them.
              Dim uph As Boolean = pls.VtxPts(pls.VtxPts.Length - 1).Z > pls.VtxPts(0).Z

              ' Open - Reverse for Uphill Test
              If OpnUph.Checked AndAlso Not uph Then
                Rvs = True
              ElseIf OpnDnh.Checked Then
                ' Open - Reverse for Downhill Test
                If uph Then Rvs = True
              End If
            End If
          End If

          ' Reverse Direction and Update Polyline
          If Rvs AndAlso GenPolyline.PolylineReverseX(pls) Then GenOther.PolyUpdateX(hpl, pls)
        End If

        ' Update Progress
        SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
      Next hpl
      ' End Progress
      SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
    End If

    Me.Close()
  End Sub

  Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
    ' Close Dialog
    Me.Close()
  End Sub
  Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
    ' Show Help
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
  End Sub
  Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    ' Save Registry Entries

    Dim CO As Integer = 0 ' Closed Polyline Option
    ' Codes 0 = No Change, 1 = Clockwise, 2 = CounterClockwise; MainForm_Load must read the same
    ' codes.
    If ClsClk.Checked Then CO = 1
    If ClsCtr.Checked Then CO = 2
    Dim OO As Integer = 0 ' Open Polyine Option
    ' Codes 0 = No Change, 1 = Uphill, 2 = Downhill, matched in MainForm_Load.
    If OpnUph.Checked Then OO = 1
    If OpnDnh.Checked Then OO = 2

    ' Save Registry Entries
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ClsOpt", CO)
    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OpnOpt", OO)
  End Sub
  Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
    ' Set Display Options

    ' Get Registry Defaults
    Dim CO As Integer = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ClsOpt", 0) ' Closed Polyline Option
    Dim OO As Integer = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OpnOpt", 0) ' Open Polyine Option

    ' Set Form Options
    If CO = 1 Then
      ClsClk.Checked = True
    ElseIf CO = 2 Then
      ClsCtr.Checked = True
    End If
    If OO = 1 Then
      OpnUph.Checked = True
    ElseIf OO = 2 Then
      OpnDnh.Checked = True
    End If

    ' Disable Accept Button
    Accept.Enabled = False
  End Sub
  Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
    ' Select Objects

    Me.Hide()
    Dim Typ(0) As Short
    Dim Dxf(0) As String

    ' Set Selection Options
    Typ(0) = 0 : Dxf(0) = "LWPOLYLINE,POLYLINE"

    ' Select Objects
    HndCol = AcdApp.PmtGetSelection("DS> Select Polylines to Set Direction ...", Typ, Dxf)

    ' Display Object Count
    ObjRes.Text = "(" & Format(HndCol.Count, "") & ") Objects Selected"

    ' Use Object Selection
    Accept.Enabled = HndCol.Count > 0
    Me.Show()
  End Sub
End Class
