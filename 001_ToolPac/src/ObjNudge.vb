' Lets the user pick drawing objects, then nudge them by the distance in RelDis along one of eight
' XY directions or along Z, or turn them about the centre of their combined XY bounding box by the
' angle in RotAng. Each move handler fills the shared OfsVec before Process applies it to every
' handle in HndCol and redraws. SelObj_Click replaces HndCol and resets ExtVal, so the next
' rotation recomputes SelCen. Both text boxes are restored from the registry on load and saved on
' close.
Imports System.Math

Public Class ObjNudge

  ''' <summary>
  ''' While False, each rotation click recomputes SelCen from the current bounding boxes; a new
  ''' non-empty selection sets it back to False.
  ''' </summary>
  Dim ExtVal As Boolean
  Dim SelCen As PointXYZ
  ''' <summary>
  ''' Shared by all move handlers; each one sets all three components before calling Process, so no
  ''' offset carries over from an earlier click.
  ''' </summary>
  Dim OfsVec As New PointXYZ
  Dim HndCol As New List(Of Long)
  ''' <summary>
  ''' Registry key name under "ToolPac" that holds both saved text values.
  ''' </summary>
  Dim ObjKey As String = "ObjNudMov"

  Private Sub BUL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUL.Click
    ' Text that does not convert to a number moves nothing.
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    ' The text is converted to a number implicitly. With "0.5" the offset is (-0.5, 0.5, 0), so a
    ' diagonal step is about 0.707 long, not 0.5.
    OfsVec.X = -RelDis.Text : OfsVec.Y = +RelDis.Text : OfsVec.Z = 0
    Call Process()
  End Sub
  Private Sub BUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUP.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = 0 : OfsVec.Y = +RelDis.Text : OfsVec.Z = 0
    Call Process()
  End Sub
  Private Sub BUR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUR.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = +RelDis.Text : OfsVec.Y = +RelDis.Text : OfsVec.Z = 0
    Call Process()
  End Sub
  Private Sub BLT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLT.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = -RelDis.Text : OfsVec.Y = 0 : OfsVec.Z = 0
    Call Process()
  End Sub
  Private Sub BRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BRT.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = +RelDis.Text : OfsVec.Y = 0 : OfsVec.Z = 0
    Call Process()
  End Sub
  Private Sub BDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDL.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = -RelDis.Text : OfsVec.Y = -RelDis.Text : OfsVec.Z = 0
    Call Process()
  End Sub
  Private Sub BDN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDN.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = 0 : OfsVec.Y = -RelDis.Text : OfsVec.Z = 0
    Call Process()
  End Sub
  Private Sub BDR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDR.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = +RelDis.Text : OfsVec.Y = -RelDis.Text : OfsVec.Z = 0
    Call Process()
  End Sub

  Private Sub BZU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BZU.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = 0 : OfsVec.Y = 0 : OfsVec.Z = +RelDis.Text
    Call Process()
  End Sub
  Private Sub BZD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BZD.Click
    If Not IsNumeric(RelDis.Text) Then Exit Sub
    OfsVec.X = 0 : OfsVec.Y = 0 : OfsVec.Z = -RelDis.Text
    Call Process()
  End Sub
  Private Sub CalcCenter()
    Dim TmpHnd As Long
    Dim TmpMax As New PointXYZ
    Dim TmpMin As New PointXYZ
    Dim MaxRng As New PointXYZ
    Dim MinRng As New PointXYZ
    ' Seeding the minimum with MaxValue and the maximum with MinValue lets the first box replace
    ' both. Only X and Y are accumulated.
    MinRng.X = Double.MaxValue
    MinRng.Y = Double.MaxValue
    MaxRng.X = Double.MinValue
    MaxRng.Y = Double.MinValue
    For Each TmpHnd In HndCol
      Call ObjBoundingBoxX(TmpHnd, TmpMin, TmpMax)
      MinRng.X = Min(TmpMin.X, MinRng.X)
      MinRng.Y = Min(TmpMin.Y, MinRng.Y)
      MaxRng.X = Max(TmpMax.X, MaxRng.X)
      MaxRng.Y = Max(TmpMax.Y, MaxRng.Y)
    Next TmpHnd

    ' Boxes (0,0)-(2,1) and (1,3)-(4,5) give the range (0,0)-(4,5) and a centre of (2, 2.5).
    SelCen = P3D2XYZ(HalfWayTo(XYZ2P3D(MinRng), XYZ2P3D(MaxRng)))
  End Sub

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Call RegPutValue("ToolPac", ObjKey, "RelDis", RelDis.Text)
    Call RegPutValue("ToolPac", ObjKey, "RotAng", RotAng.Text)
  End Sub
  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then Me.Close()
  End Sub
  Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    ' The last argument is the fallback text used when nothing has been stored yet.
    RelDis.Text = RegGetValue("ToolPac", ObjKey, "RelDis", "0.1")
    RotAng.Text = RegGetValue("ToolPac", ObjKey, "RotAng", "1.0")
    Call SetButtons(False)
    ' Lets the form see Escape before the focused control does.
    Me.KeyPreview = True
  End Sub

  Private Sub Process()
    Dim TmpObjHnd As Long
    ' An empty selection skips both the moves and the redraw.
    If HndCol.Count > 0 Then
      For Each TmpObjHnd In HndCol
        Call ObjMoveX(TmpObjHnd, OfsVec)
      Next TmpObjHnd
      Call Redraw(ActEdt, Nothing, 1)
    End If
  End Sub
  Private Sub SelObj_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles SelObj.Click
    ' The form is hidden while the user picks in the editor, and it is shown again even when
    ' nothing is picked.
    Me.Hide()
    Dim TypVal(0) As Short
    Dim DxfVal(0) As String
    TypVal(0) = 0 : DxfVal(0) = "*"
    HndCol = PmtGetSelection("DS> Select Objects ...", TypVal, DxfVal)
    ' HndCol is already replaced, so an empty pick leaves the buttons as they were but gives
    ' Process nothing to move.
    If HndCol.Count > 0 Then
      SetButtons(True)
      ExtVal = False
      OfsVec.X = 0 : OfsVec.Y = 0 : OfsVec.Z = 0
    End If
    Me.Show()
  End Sub
  Private Sub SetButtons(ByVal BooVal As Boolean)
    BUL.Enabled = BooVal : BUP.Enabled = BooVal : BUR.Enabled = BooVal
    BLT.Enabled = BooVal : BRT.Enabled = BooVal
    BDL.Enabled = BooVal : BDN.Enabled = BooVal : BDR.Enabled = BooVal
    BZD.Enabled = BooVal : BZU.Enabled = BooVal
  End Sub

  Private Sub RotClk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RotClk.Click
    If Not IsNumeric(RotAng.Text) Then Exit Sub
    ' Uses the negated angle, while RotCtr_Click passes it unchanged; both turn about the same
    ' SelCen.
    If Not ExtVal Then CalcCenter()
    For Each TmpHnd As Long In HndCol
      Call ObjRotateX(TmpHnd, SelCen, -RotAng.Text)
    Next TmpHnd
    Call Redraw(ActEdt, Nothing, 1)
  End Sub
  Private Sub RotCtr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RotCtr.Click
    If Not IsNumeric(RotAng.Text) Then Exit Sub
    If Not ExtVal Then CalcCenter()
    For Each TmpHnd As Long In HndCol
      Call ObjRotateX(TmpHnd, SelCen, +RotAng.Text)
    Next TmpHnd
    Call Redraw(ActEdt, Nothing, 1)
  End Sub

End Class
