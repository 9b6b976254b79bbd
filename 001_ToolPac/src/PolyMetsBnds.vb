' A form that lists the sides of a selected polyline as bearing and distance rows in a grid. The
' toolbar buttons pass that grid to copy and export helpers. The load handler builds the two
' columns. The select handler hides the form and prompts for a POLYLINE or LWPOLYLINE. On a valid
' pick it reads the vertices, refills the grid and then shows the form again.
Imports System.Windows.Forms
Imports System.Drawing

Public Class PolyMetsBnds
  ''' <summary>
  ''' Key passed to the help viewer for this form.
  ''' </summary>
  Dim ObjKey As String = "PlnMetBnd"


  Private Sub SelPol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelPol.Click

    ' The form stays hidden for the whole prompt and is shown again at the end, whether or not a
    ' pick succeeded.
    Me.Hide()
    Dim OID As Long = 0
    Dim Pnt As GenTypeDef.PointXYZ = Nothing
    Dim PmtMsg As String = "DS> Select 3DPolyline: "
    Dim DxfCod As String = "POLYLINE,LWPOLYLINE"
    Dim IsValid As Boolean
    Dim ValMsg As String = ""
    IsValid = AcdApp.PmtGetObject(PmtMsg, OID, Pnt, DxfCod, ValMsg)

    If IsValid Then
      ' The grid is cleared only after a valid pick, so a cancelled prompt keeps the earlier rows.
      ResGrd.Rows.Clear()
      Dim Pln As New GenTypeDef.DsPolylineX : Dim Lim As Integer
      Dim B As String : Dim W As String : Dim I As Integer
      GenOther.PolyGetX(OID, Pln)
      ' Lim is the last vertex index. With 4 vertices, Lim is 3, the loop adds sides 0-1, 1-2 and
      ' 2-3, and the lines below add the closing side 3-0, giving 4 rows.
      Lim = UBound(Pln.VtxPts)
      For I = 0 To Lim - 1
        B = SupGenFormat.FmtBearing(GenMath.AzimuthX(Pln.VtxPts(I), Pln.VtxPts(I + 1)), 0, 0)
        W = Format(GenMath.DistanceX(Pln.VtxPts(I), Pln.VtxPts(I + 1), False), "0.00")
        ResGrd.Rows.Add(B, W)
      Next I
      ' The closing side is always added, even if the polyline is open.
      B = SupGenFormat.FmtBearing(GenMath.AzimuthX(Pln.VtxPts(Lim), Pln.VtxPts(0)), 0, 0)
      W = Format(GenMath.DistanceX(Pln.VtxPts(Lim), Pln.VtxPts(0), False), "0.00")
      ResGrd.Rows.Add(B, W)
    End If

    SupGenSystem.DoEvents()
    Me.Show()
  End Sub

  Private Sub HelpShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpShow.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
  End Sub

  Private Sub PolyMetsBnds_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    ResGrd.Columns.Add("", "Bearing")
    ResGrd.Columns.Add("", "Distance")

    ResGrd.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
    ResGrd.Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    ResGrd.Columns.Item(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    ResGrd.Columns.Item(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

    ' Rows come only from the selection code.
    ResGrd.AllowUserToAddRows = False
    ResGrd.AllowUserToDeleteRows = False
    ResGrd.AllowUserToResizeRows = False
    ResGrd.DefaultCellStyle.Font = New Font("Tahoma", 8.25!)
    ResGrd.MultiSelect = False
    ResGrd.RowTemplate.Height = 18
    ResGrd.RowHeadersVisible = False
    ResGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect

    Cancel.Focus()


  End Sub

  ''' <summary>
  ''' Each toolbar handler works on the grid as it stands, which holds the last selection's rows.
  ''' </summary>
  Private Sub ToolbarCopy_Click(sender As Object, e As EventArgs) Handles ToolbarCopy.Click
    SupExtDataGrid.Copy(ResGrd)
  End Sub

  Private Sub ToolbarExcel_Click(sender As Object, e As EventArgs) Handles ToolbarExcel.Click
    SupExtDataGrid.SendToExcel(ResGrd, False)
  End Sub

  Private Sub ToolbarPrint_Click(sender As Object, e As EventArgs) Handles ToolbarPrint.Click
    SupExtDataGrid.SendToBrowser(ResGrd)
  End Sub

  Private Sub ToolbarSave_Click(sender As Object, e As EventArgs) Handles ToolbarSave.Click
    SupExtDataGrid.SendToFile(ResGrd)
  End Sub

  Private Sub ToolbarTable_Click(sender As Object, e As EventArgs) Handles ToolbarTable.Click
    SupExtDataGrid.SendToTable(ResGrd)
  End Sub

  Private Sub ToolbarWord_Click(sender As Object, e As EventArgs) Handles ToolbarWord.Click
    SupExtDataGrid.SendToWord(ResGrd, False)
  End Sub
End Class
