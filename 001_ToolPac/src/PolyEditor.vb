''' <summary>
''' Edits a drawing polyline as a grid with one row per vertex, holding horizontal, vertical and
''' elevation coordinates plus begin width, end width and bulge. Loading a picked POLYLINE or
''' LWPOLYLINE fills the grid from PlnObj and keeps the entity's handle in ObjHnd. Saving writes the
''' grid back into PlnObj, then updates that entity, or adds a new one when ObjHnd is -1. SetColVis
''' switches between a 2D layout with one shared elevation field and a 3D layout with an elevation
''' per vertex. The remaining buttons pass the grid to shared row and export helpers.
''' </summary>
Public Class PolyEditor
  Private ObjHnd As Long = -1
  ''' <summary>
  ''' Stays True until Load finishes, so PlnGrd_RowsAdded leaves rows created before then without
  ''' default values.
  ''' </summary>
  Private IsLoad As Boolean = True
  Private PlnObj As GenTypeDef.DsPolylineX = Nothing
  Private ObjKey As String = "PlnEdtDia"

  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub

  Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
    MyBase.KeyPreview = True
    IsLoad = False
  End Sub

  Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
    ' Each opening starts as an empty 2D polyline with elevation 0.00.
    New2DP_Click(Nothing, Nothing)
  End Sub

  Private Sub New2DP_Click(sender As Object, e As System.EventArgs) Handles New2DP.Click
    ' Resetting the handle to -1 makes the next save add a new entity instead of updating the last
    ' one.
    ObjHnd = -1
    Me.PrcGrd.Rows.Clear()
    Me.ElvFld.Text = "0.00"
    Call SetColVis(2)
  End Sub

  Private Sub New3DP_Click(sender As Object, e As System.EventArgs) Handles New3DP.Click
    ObjHnd = -1
    Me.PrcGrd.Rows.Clear()
    Me.ElvFld.Text = ""
    Call SetColVis(3)
  End Sub

  Private Sub PlnGrd_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles PrcGrd.KeyDown
    If (e.Control AndAlso e.KeyCode = Keys.Enter) Then
      ' Ctrl+Enter jumps to the first column of the next row; on the last row it does nothing.
      If PrcGrd.CurrentCell.RowIndex + 1 < PrcGrd.RowCount Then PrcGrd.CurrentCell = PrcGrd.Item(0, PrcGrd.CurrentCell.RowIndex + 1)
    End If
  End Sub

  Private Sub PlnGrd_RowsAdded(sender As Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles PrcGrd.RowsAdded
    If IsLoad Then Exit Sub
    ' Rows loaded in PlnLod_Click get these zeros first, and the second loop there then overwrites
    ' them.
    PrcGrd("BegWid", e.RowIndex).Value = 0.0
    PrcGrd("EndWid", e.RowIndex).Value = 0.0
    PrcGrd("BulFac", e.RowIndex).Value = 0.0
  End Sub

  Private Sub PlnLod_Click(sender As System.Object, e As System.EventArgs) Handles PlnLod.Click
    Dim PntObj As GenTypeDef.PointXYZ
    Dim Indx As Integer
    ' The form is disabled and hidden so the user can pick in the drawing; both are undone at the
    ' end whether or not a polyline was picked.
    Me.Enabled = False
    Me.Hide()
    If AcdApp.PmtGetObject("Select Polyline: ", ObjHnd, CType(Nothing, GenTypeDef.PointXYZ), "POLYLINE,LWPOLYLINE", "") Then
      Call SupGenSystem.DoEvents()
      If GenOther.PolyGetX(ObjHnd, PlnObj) Then
        PrcGrd.Rows.Clear()
        Me.PrcGrd.SuspendLayout()
        For Each PntObj In PlnObj.VtxPts
          PrcGrd.Rows.Add(New Object() {PntObj.X, PntObj.Y, PntObj.Z})
        Next
        ' Widths and bulge need a second pass because Rows.Add above fills only the first three
        ' columns.
        For Indx = 0 To PlnObj.VtxPts.Length - 1
          PrcGrd("BegWid", Indx).Value = PlnObj.WidBeg(Indx)
          PrcGrd("EndWid", Indx).Value = PlnObj.WidEnd(Indx)
          PrcGrd("BulFac", Indx).Value = PlnObj.HorBul(Indx)
        Next
        Me.PrcGrd.ResumeLayout()
        ' When PntIsFlatX accepts the vertices, the polyline is shown in 2D mode with the first
        ' vertex's Z as the shared elevation; otherwise elevations are shown per vertex and widths
        ' and bulge are hidden.
        If GenMath.PntIsFlatX(PlnObj.VtxPts) Then
          Call SetColVis(2)
          Me.ElvFld.Text = SupGenFormat.FormatSig(PlnObj.VtxPts(0).Z, 16)
        Else
          Call SetColVis(3)
          Me.ElvFld.Text = ""
        End If
      End If
    End If
    Me.Enabled = True
    ' Growing and then shrinking by one pixel leaves the size unchanged while making the grid lay
    ' itself out again.
    PrcGrd.Width += 1
    PrcGrd.Width -= 1
    Call Me.Show()
  End Sub

  Private Sub PlnSav_Click(sender As Object, e As System.EventArgs) Handles PlnSav.Click
    Dim Indx As Integer

    ' The grid's last row is not read as a vertex, so more than two rows means at least two
    ' vertices; for example, RowCount 5 gives PolylineResizeX a count of 4 and the loop reads rows
    ' 0 to 3.
    If PrcGrd.RowCount > 2 Then
      If Me.ElvFld.Enabled AndAlso Not IsNumeric(Me.ElvFld.Text) Then
        Call MsgBox("Invalid Elevation", vbExclamation, Me.Text)
        Exit Sub
      End If
      Call GenPolyline.PolylineResizeX(PlnObj, PrcGrd.RowCount - 1, False)
      For Indx = 0 To PrcGrd.RowCount - 2
        PlnObj.VtxPts(Indx).X = CDbl(PrcGrd("VtxHor", Indx).Value)
        PlnObj.VtxPts(Indx).Y = CDbl(PrcGrd("VtxVer", Indx).Value)
        ' In 2D mode every vertex takes the single elevation from ElvFld, already checked as
        ' numeric above; in 3D mode each row's VtxElv is used.
        If Me.ElvFld.Enabled Then
          PlnObj.VtxPts(Indx).Z = CDbl(Me.ElvFld.Text)
        Else
          PlnObj.VtxPts(Indx).Z = CDbl(PrcGrd("VtxElv", Indx).Value)
        End If
        PlnObj.WidBeg(Indx) = CDbl(PrcGrd("BegWid", Indx).Value)
        PlnObj.WidEnd(Indx) = CDbl(PrcGrd("EndWid", Indx).Value)
        PlnObj.HorBul(Indx) = CDbl(PrcGrd("BulFac", Indx).Value)
      Next Indx
      ' A new entity gets the active layer and color, and its returned handle is kept so later
      ' saves update it.
      If ObjHnd = -1 Then
        PlnObj.Layer = SupExtEditor.ActiveLayer
        PlnObj.Color = SupExtEditor.ActiveColor
        ObjHnd = GenOther.PolyAddX("Current", PlnObj)
      Else
        Call GenOther.PolyUpdateX(ObjHnd, PlnObj)
      End If
    Else
      Call MsgBox("Insufficient Number of Points", vbExclamation, Me.Text)
    End If
  End Sub

  Private Sub PntPik_Click(sender As Object, e As System.EventArgs) Handles PntPik.Click
    Dim TmpPnt1, TmpPnt2 As GenTypeDef.PointXYZ
    Dim IsPik As Boolean

    TmpPnt1 = Nothing : TmpPnt2 = Nothing
    ' Only X and Y of the picked point go into the current row; its elevation, widths and bulge
    ' stay as they were.
    IsPik = AcdApp.PmtGetPoint("Point Location: ", TmpPnt2, TmpPnt1, False, False)
    If IsPik Then
      PrcGrd("VtxHor", PrcGrd.CurrentCell.RowIndex).Value = TmpPnt1.X
      PrcGrd("VtxVer", PrcGrd.CurrentCell.RowIndex).Value = TmpPnt1.Y
    End If
  End Sub

  Private Sub RowAdd_Click(sender As Object, e As System.EventArgs) Handles RowAdd.Click
    Call SupExtDataGrid.RowAdd(PrcGrd)
  End Sub

  Private Sub RowDel_Click(sender As Object, e As System.EventArgs) Handles RowDel.Click
    Call SupExtDataGrid.RowDelete(PrcGrd)
  End Sub

  Private Sub RowIns_Click(sender As Object, e As System.EventArgs) Handles RowIns.Click
    Call SupExtDataGrid.RowInsert(PrcGrd)
  End Sub

  Private Sub SetColVis(ByVal PlnDim As Integer)
    If PlnDim = 2 Then
      ' Mode 2 uses one shared elevation and shows widths and bulge; any other value hides those
      ' and shows an elevation per vertex instead.
      ElvLab.Enabled = True : ElvFld.Enabled = True
      PrcGrd.Columns("VtxElv").Visible = False
      PrcGrd.Columns("BegWid").Visible = True
      PrcGrd.Columns("EndWid").Visible = True
      PrcGrd.Columns("BulFac").Visible = True
    Else
      ElvLab.Enabled = False : ElvFld.Enabled = False
      PrcGrd.Columns("VtxElv").Visible = True
      PrcGrd.Columns("BegWid").Visible = False
      PrcGrd.Columns("EndWid").Visible = False
      PrcGrd.Columns("BulFac").Visible = False
    End If
  End Sub

  Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
    Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  Private Sub TbrExl_Click(sender As Object, e As System.EventArgs) Handles TbrExl.Click
    Call SupExtDataGrid.SendToExcel(PrcGrd, False)
  End Sub

  Private Sub TbrPrt_Click(sender As Object, e As System.EventArgs) Handles TbrPrt.Click
    Call SupExtDataGrid.SendToBrowser(PrcGrd)
  End Sub

  Private Sub TbrSav_Click(sender As Object, e As System.EventArgs) Handles TbrSav.Click
    Call SupExtDataGrid.SendToFile(PrcGrd)
  End Sub

  Private Sub TbrTbl_Click(sender As Object, e As System.EventArgs) Handles TbrTbl.Click
    Call SupExtDataGrid.SendToTable(PrcGrd)
  End Sub

  Private Sub TbrWrd_Click(sender As Object, e As System.EventArgs) Handles TbrWrd.Click
    Call SupExtDataGrid.SendToWord(PrcGrd, False)
  End Sub

  Private Sub VtxSho_Click(sender As System.Object, e As System.EventArgs) Handles VtxSho.Click
    Dim XyzVal As GenTypeDef.PointXYZ
    XyzVal.X = CDbl(PrcGrd("VtxHor", PrcGrd.CurrentCell.RowIndex).Value)
    XyzVal.Y = CDbl(PrcGrd("VtxVer", PrcGrd.CurrentCell.RowIndex).Value)
    ' Only the current row's horizontal and vertical values are used to place the marker.
    Call SupExtEditor.GrMarker(AppSupport.O2N(XyzVal), 1)
  End Sub

End Class
