' Lets the user pick drawing objects and then nudge or rotate them by amounts typed into the form.
' SelObj_Click hides the form, prompts for a selection and stores the returned handles in HndCol;
' the ten move buttons start disabled and are enabled by a non-empty pick. Each move button writes
' a fixed-direction offset, scaled by the RelDis text, into the shared OfsVec and calls Process,
' which moves every stored handle by it. The rotate buttons turn the same handles about SelCen,
' the centre of their combined bounding box. The distance and angle texts are read from the
' registry on load and written back on close.
Imports TD = Teigha.DatabaseServices
Imports TG = Teigha.Geometry

Public Class ObjNudge
    ''' <summary>
    ''' While False, each rotate click recalculates SelCen from the current bounding boxes before
    ''' turning; a new non-empty selection sets it back to False.
    ''' </summary>
    Dim ExtVal As Boolean
    Dim SelCen As PointXYZ
    ''' <summary>
    ''' Shared offset that every move button overwrites on all three axes before calling Process; a
    ''' new selection zeroes it.
    ''' </summary>
    Dim OfsVec As PointXYZ = New PointXYZ

    Dim HndCol As List(Of Long) = New List(Of Long)

    ''' <summary>
    ''' Registry subkey under "ToolPac" that holds the RelDis and RotAng texts between sessions.
    ''' </summary>
    Dim ObjKey As String = "ObjNudMov"

    Private Sub BUL_Click(sender As Object, e As EventArgs) Handles BUL.Click
        ' Unary minus converts the text to Double by late binding, so non-numeric text is
        ' rejected first. Diagonals move the full distance on both axes, so 0.1 gives a step
        ' of about 0.141.
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = -(Me.RelDis.Text)
        OfsVec.Y = (Me.RelDis.Text)
        OfsVec.Z = 0.0
        Process()
    End Sub

    Private Sub BUP_Click(sender As Object, e As EventArgs) Handles BUP.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = 0.0
        OfsVec.Y = (Me.RelDis.Text)
        OfsVec.Z = 0.0
        Process()
    End Sub

    Private Sub BUR_Click(sender As Object, e As EventArgs) Handles BUR.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = (Me.RelDis.Text)
        OfsVec.Y = (Me.RelDis.Text)
        OfsVec.Z = 0.0
        Process()
    End Sub

    Private Sub BLT_Click(sender As Object, e As EventArgs) Handles BLT.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = -(Me.RelDis.Text)
        OfsVec.Y = 0.0
        OfsVec.Z = 0.0
        Process()
    End Sub

    Private Sub BRT_Click(sender As Object, e As EventArgs) Handles BRT.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = (Me.RelDis.Text)
        OfsVec.Y = 0.0
        OfsVec.Z = 0.0
        Process()
    End Sub

    Private Sub BDL_Click(sender As Object, e As EventArgs) Handles BDL.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = -(Me.RelDis.Text)
        OfsVec.Y = -(Me.RelDis.Text)
        OfsVec.Z = 0.0
        Process()
    End Sub

    Private Sub BDN_Click(sender As Object, e As EventArgs) Handles BDN.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = 0.0
        OfsVec.Y = -(Me.RelDis.Text)
        OfsVec.Z = 0.0
        Process()
    End Sub

    Private Sub BDR_Click(sender As Object, e As EventArgs) Handles BDR.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = (Me.RelDis.Text)
        OfsVec.Y = -(Me.RelDis.Text)
        OfsVec.Z = 0.0
        Process()
    End Sub

    Private Sub BZU_Click(sender As Object, e As EventArgs) Handles BZU.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = 0.0
        OfsVec.Y = 0.0
        OfsVec.Z = (Me.RelDis.Text)
        Process()
    End Sub

    Private Sub BZD_Click(sender As Object, e As EventArgs) Handles BZD.Click
        If Not IsNumeric(Me.RelDis.Text) Then Return
        OfsVec.X = 0.0
        OfsVec.Y = 0.0
        OfsVec.Z = -(Me.RelDis.Text)
        Process()
    End Sub

    ''' <summary>
    ''' Builds the union of all bounding boxes in X and Y only, so Z is not set from the boxes.
    ''' Example: boxes (0,0)-(2,2) and (4,1)-(6,3) give a union of (0,0)-(6,3), and SelCen is the
    ''' point HalfWayTo returns between those corners.
    ''' </summary>
    Private Sub CalcCenter()

        Dim MinPnt As PointXYZ
        Dim MaxPnt As PointXYZ
        Dim TotMin As PointXYZ = New PointXYZ
        Dim TotMax As PointXYZ = New PointXYZ

        ' Extreme starting values let the first box replace them; with an empty HndCol they are
        ' never replaced and reach HalfWayTo unchanged.
        TotMin.X = Double.MaxValue
        TotMin.Y = Double.MaxValue

        TotMax.X = Double.MinValue
        TotMax.Y = Double.MinValue

        For Each HndVal As Long In HndCol

            GenOther.ObjBoundingBoxX(HndVal, MinPnt, MaxPnt)

            TotMin.X = Math.Min(MinPnt.X, TotMin.X)
            TotMin.Y = Math.Min(MinPnt.Y, TotMin.Y)

            TotMax.X = Math.Max(MaxPnt.X, TotMax.X)
            TotMax.Y = Math.Max(MaxPnt.Y, TotMax.Y)
        Next

        SelCen = P3D2XYZ(HalfWayTo(XYZ2P3D(TotMin), XYZ2P3D(TotMax)))

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "RelDis", Me.RelDis.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "RotAng", Me.RotAng.Text)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.RelDis.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "RelDis", "0.1")
        Me.RotAng.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "RotAng", "1.0")
        ' KeyPreview lets the form see Escape in KeyDown even when a text box or button has focus.
        Me.SetButtons(False)
        Me.KeyPreview = True
    End Sub

    ''' <summary>
    ''' Moves every object before a single redraw; an empty selection does nothing, not even a
    ''' redraw.
    ''' </summary>
    Private Sub Process()

        If HndCol.Count > 0 Then
            For Each HndVal As Long In HndCol
                GenOther.ObjMoveX(HndVal, Me.OfsVec)
            Next
            SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)
        End If
    End Sub

    Private Sub SelObj_Click(sender As Object, e As EventArgs) Handles SelObj.Click

        ' The form is hidden so the user can pick in the drawing, and shown again whether or not
        ' anything was picked.
        Me.Hide()

        Dim FltTyp(0) As Short
        Dim FltVal(0) As String

        ' A DxfCode.Start filter of "*" matches any entity type.
        FltTyp(0) = TD.DxfCode.Start
        FltVal(0) = "*"

        Me.HndCol = AcdApp.PmtGetSelection("DS> Select Objects ...", FltTyp, FltVal)

        ' An empty result still replaces HndCol, but leaves the buttons, ExtVal and OfsVec as they
        ' were.
        If Me.HndCol.Count > 0 Then
            Me.SetButtons(True)
            Me.ExtVal = False
            Me.OfsVec.X = 0.0
            Me.OfsVec.Y = 0.0
            Me.OfsVec.Z = 0.0
        End If

        Me.Show()

    End Sub

    Private Sub SetButtons(ByVal BooVal As Boolean)
        Me.BUL.Enabled = BooVal
        Me.BUP.Enabled = BooVal
        Me.BUR.Enabled = BooVal
        Me.BLT.Enabled = BooVal
        Me.BRT.Enabled = BooVal
        Me.BDL.Enabled = BooVal
        Me.BDN.Enabled = BooVal
        Me.BDR.Enabled = BooVal
        Me.BZD.Enabled = BooVal
        Me.BZU.Enabled = BooVal
    End Sub

    ''' <summary>
    ''' Turns by the negated RotAng value, while RotCtr_Click turns by the positive one; the unary
    ''' sign converts the text to Double by late binding.
    ''' </summary>
    Private Sub RotClk_Click(sender As Object, e As EventArgs) Handles RotClk.Click
        If Not IsNumeric(Me.RotAng.Text) Then Return

        If Not Me.ExtVal Then
            CalcCenter()
        End If

        For Each ObjHnd As Long In Me.HndCol
            GenOther.ObjRotateX(ObjHnd, SelCen, -Me.RotAng.Text)
        Next

        SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)

    End Sub

    Private Sub RotCtr_Click(sender As Object, e As EventArgs) Handles RotCtr.Click
        If Not IsNumeric(Me.RotAng.Text) Then Return

        If Not Me.ExtVal Then
            CalcCenter()
        End If

        For Each ObjHnd As Long In Me.HndCol
            GenOther.ObjRotateX(ObjHnd, SelCen, +Me.RotAng.Text)
        Next

        SupExtEditor.Redraw(SupExtEditor.ActEdt, Nothing, 1)

    End Sub

End Class
