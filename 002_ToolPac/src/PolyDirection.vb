''' <summary>
''' Lets the user pick polylines, then reverses each one whose direction differs from the chosen
''' option. Closed polylines are judged by ClockwiseX winding, and open non-flat ones by whether the
''' last vertex is higher than the first. ObjSel_Click fills the handle list and enables Accept, and
''' Accept_Click walks that list under a progress bar and then closes the form. The options are
''' loaded from the registry on load and saved back on closing.
''' </summary>
Public Class PolyDirection
    ''' <summary>
    ''' Handles from the latest selection; each pick replaces the whole list.
    ''' </summary>
    Private HndCol As New List(Of Long)
    ''' <summary>
    ''' Serves as both the help topic and the registry key for the saved options.
    ''' </summary>
    Private ObjKey As String = "PlnSetDir"

    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        If HndCol.Count > 0 Then
            Dim PlyRec As New DsPolylineX
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", HndCol.Count)
            For Each Hnd As Long In HndCol
                If GenOther.PolyGetX(Hnd, PlyRec) Then
                    ' A polyline is reversed only when it differs from the requested direction, so
                    ' matching ones and those under a "Non" option stay untouched.
                    Dim DoSet As Boolean = False 'Test whether Setting
                    If PlyRec.Closed Then
                        If Not ClsNon.Checked Then
                            Dim IsClk As Boolean = ClockwiseX(PlyRec.VtxPts)
                            If ClsClk.Checked AndAlso Not IsClk Then
                                DoSet = True
                            ElseIf ClsCtr.Checked Then
                                If IsClk Then DoSet = True
                            End If
                        End If
                    Else
                        If Not PntIsFlatX(PlyRec.VtxPts) AndAlso Not OpnNon.Checked Then
                            ' For example, first Z 10 and last Z 4 gives IsUpH False, so OpnUph
                            ' reverses the polyline to run from 4 up to 10.
                            Dim IsUpH As Boolean = PlyRec.VtxPts(PlyRec.VtxPts.Length - 1).Z > PlyRec.VtxPts(0).Z
                            If OpnUph.Checked AndAlso Not IsUpH Then
                                DoSet = True
                            ElseIf OpnDnh.Checked Then
                                If IsUpH Then DoSet = True
                            End If
                        End If
                    End If
                    If DoSet Then
                        ' The drawing is updated only if the reversal succeeds.
                        If GenPolyline.PolylineReverseX(PlyRec) Then
                            GenOther.PolyUpdateX(Hnd, PlyRec)
                        End If
                    End If
                End If
                ' Progress is bumped for every handle, including ones that failed to read or were
                ' left unchanged.
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next Hnd
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub Help_Click(sender As System.Object, e As System.EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The options are saved as 0 (neither checked), 1 or 2, and Load maps them back.
        Dim ClsOpt As Integer
        If ClsClk.Checked Then ClsOpt = 1
        If ClsCtr.Checked Then ClsOpt = 2
        Dim OpnOpt As Integer
        If OpnUph.Checked Then OpnOpt = 1
        If OpnDnh.Checked Then OpnOpt = 2
        RegPutValue("ToolPac", ObjKey, "ClsOpt", ClsOpt)
        RegPutValue("ToolPac", ObjKey, "OpnOpt", OpnOpt)
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim ClsOpt As Integer = CInt(RegGetValue("ToolPac", ObjKey, "ClsOpt", 0))
        Dim OpnOpt As Integer = CInt(RegGetValue("ToolPac", ObjKey, "OpnOpt", 0))
        If ClsOpt = 1 Then
            ClsClk.Checked = True
        ElseIf ClsOpt = 2 Then
            ClsCtr.Checked = True
        End If
        If OpnOpt = 1 Then
            OpnUph.Checked = True
        ElseIf OpnOpt = 2 Then
            OpnDnh.Checked = True
        End If
        ' Accept stays disabled until a selection returns at least one handle.
        Accept.Enabled = False
    End Sub

    Private Sub ObjSel_Click(sender As System.Object, e As System.EventArgs) Handles ObjSel.Click
        ' The form is hidden while the user picks in the drawing.
        Me.Hide()
        Dim FltTyp(0) As Short
        Dim FltArg(0) As String
        FltTyp(0) = 0
        ' Filter code 0 with this list limits the pick to the two named entity types.
        FltArg(0) = "LWPOLYLINE,POLYLINE"
        HndCol = AcdApp.PmtGetSelection("DS> Select Polylines to Set Direction ...", FltTyp, FltArg)
        ObjRes.Text = "(" & Format(HndCol.Count, "") & ") Objects Selected"
        Accept.Enabled = (HndCol.Count > 0)
        Me.Show()
    End Sub
End Class
