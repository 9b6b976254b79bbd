''' <summary>
''' Gives a floating panel that keeps the host CAD's OSMODE object-snap bitmask in step with
''' fourteen snap check boxes and an on/off toggle, in both directions. Host values flow in through
''' GetSnaps or SysVarChanged into Osmode and are pushed onto the boxes by UpdateDia. User edits
''' flow out through PutSnaps, which rebuilds the mask from the boxes and writes it back. UpdActive
''' is the shared guard that keeps those two paths from feeding each other. Two registry slots hold
''' saved masks, and recalling one replays it through both paths.
''' </summary>
Public Class DisFltOsnaps
    ''' <summary>
    ''' Working copy of OSMODE: bits 1 to 8192 map to the snap boxes, and 16384 set means snapping
    ''' is off.
    ''' </summary>
    Dim Osmode As Integer
    ''' <summary>
    ''' True while code sets boxes, so each CheckedChanged handler returns early instead of calling
    ''' PutSnaps on a half-updated set of boxes.
    ''' </summary>
    Private UpdActive As Boolean
    ''' <summary>
    ''' Returns True when any bit of AndVal is set in ChkVal; UpdateDia passes the Integer Osmode,
    ''' which is narrowed to Short here.
    ''' </summary>
    Private Function AndCheck(ChkVal As Short, AndVal As Short) As Boolean
        If (ChkVal And AndVal) <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub AppIntersection_CheckedChanged(sender As Object, e As EventArgs) Handles AppIntersection.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub Center_CheckedChanged(sender As Object, e As EventArgs) Handles Center.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub ClrAll_Click(sender As Object, e As EventArgs) Handles ClrAll.Click
        ' Suppresses the fourteen per-box writes so the host gets one combined value from the
        ' PutSnaps below.
        UpdActive = True
        Endpoint.Checked = False
        Midpoint.Checked = False
        Center.Checked = False
        Node.Checked = False
        Quadrant.Checked = False
        Intersection.Checked = False
        Insertion.Checked = False
        Perpendicular.Checked = False
        Tangent.Checked = False
        Nearest.Checked = False
        ' OsnTog is not touched, so the off flag carried in the result still follows the toggle's
        ' current state.
        Quick.Checked = False
        AppIntersection.Checked = False
        Extension.Checked = False
        Parallel.Checked = False
        UpdActive = False
        PutSnaps()
    End Sub
    Private Sub Endpoint_CheckedChanged(sender As Object, e As EventArgs) Handles Endpoint.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub Extension_CheckedChanged(sender As Object, e As EventArgs) Handles Extension.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub GetSnaps()
        ' Runs once at load to seed Osmode and the boxes from the host's current value.
        Osmode = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("OSMODE")
        UpdateDia()
    End Sub
    Private Sub Insertion_CheckedChanged(sender As Object, e As EventArgs) Handles Insertion.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub Intersection_CheckedChanged(sender As Object, e As EventArgs) Handles Intersection.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub MemSto1_Click(sender As Object, e As EventArgs) Handles MemSto1.Click
        ' Stores the mask last built or read, off flag included, as decimal text in slot 1.
        SupExtRegistry.RegPutValue("ToolPac", "Osnaps", "Saved1", Osmode.ToString)
    End Sub
    Private Sub MemRec1_Click(sender As Object, e As EventArgs) Handles MemRec1.Click
        Dim strTxt As String = SupExtRegistry.RegGetValue("ToolPac", "Osnaps", "Saved1", "")
        ' An empty or invalid slot shows a message and leaves both the boxes and the host
        ' unchanged.
        If SupExtStrings.IsValid(strTxt) Then
            Osmode = CInt(strTxt)
            UpdateDia()
            ' PutSnaps rebuilds the value from the boxes, so only the fifteen bits the panel knows
            ' are written back to the host.
            PutSnaps()
        Else
            MsgBox("Save Slot (1) Empty!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ToolPac Osnaps")
        End If
    End Sub
    Private Sub MemSto2_Click(sender As Object, e As EventArgs) Handles MemSto2.Click
        SupExtRegistry.RegPutValue("ToolPac", "Osnaps", "Saved2", Osmode.ToString)
    End Sub
    Private Sub MemRec2_Click(sender As Object, e As EventArgs) Handles MemRec2.Click
        Dim strTxt As String = SupExtRegistry.RegGetValue("ToolPac", "Osnaps", "Saved2", "")
        If SupExtStrings.IsValid(strTxt) Then
            Osmode = CInt(strTxt)
            UpdateDia()
            PutSnaps()
        Else
            MsgBox("Save Slot (2) Empty!", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "ToolPac Osnaps")
        End If
    End Sub
    Private Sub Midpoint_CheckedChanged(sender As Object, e As EventArgs) Handles Midpoint.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub Nearest_CheckedChanged(sender As Object, e As EventArgs) Handles Nearest.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub Node_CheckedChanged(sender As Object, e As EventArgs) Handles Node.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub OsnTog_CheckedChanged(sender As Object, e As EventArgs) Handles OsnTog.CheckedChanged
        If OsnTog.Checked = True Then
            ' Only acts when the stored mask disagrees with the toggle, so it does nothing when
            ' UpdateDia sets the box to match. It clears or sets just bit 16384 and leaves the
            ' snap bits as they are.
            If (Osmode And 16384) Then
                Osmode = Osmode - 16384
                IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", Osmode)
                OsnTog.Text = "ON"
            End If
        Else
            ' Turning snaps off adds 16384: for example, 33 becomes 16417.
            If ((Osmode And 16384) = 0) Then
                Osmode = Osmode + 16384
                IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", Osmode)
                OsnTog.Text = "OFF"
            End If
        End If
    End Sub
    Private Sub Parallel_CheckedChanged(sender As Object, e As EventArgs) Handles Parallel.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub Perpendicular_CheckedChanged(sender As Object, e As EventArgs) Handles Perpendicular.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub PutSnaps()
        ' Starts from zero, so the result depends only on the boxes. Example: Endpoint and
        ' Intersection checked with the toggle on gives 1 + 32 = 33.
        Osmode = 0
        If Endpoint.Checked Then Osmode += 1
        If Midpoint.Checked Then Osmode += 2
        If Center.Checked Then Osmode += 4
        If Node.Checked Then Osmode += 8
        If Quadrant.Checked Then Osmode += 16
        If Intersection.Checked Then Osmode += 32
        If Insertion.Checked Then Osmode += 64
        If Perpendicular.Checked Then Osmode += 128
        If Tangent.Checked Then Osmode += 256
        If Nearest.Checked Then Osmode += 512
        If Quick.Checked Then Osmode += 1024
        If AppIntersection.Checked Then Osmode += 2048
        If Extension.Checked Then Osmode += 4096
        If Parallel.Checked Then Osmode += 8192
        ' The off flag is set when the toggle is unchecked, which matches UpdateDia's reading of
        ' the same bit.
        If OsnTog.Checked = False Then Osmode += 16384
        IntelliCAD.ApplicationServices.Core.Application.SetSystemVariable("OSMODE", Osmode)
    End Sub
    Private Sub Quadrant_CheckedChanged(sender As Object, e As EventArgs) Handles Quadrant.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub Quick_CheckedChanged(sender As Object, e As EventArgs) Handles Quick.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        ' Uses the same batched pattern as ClrAll: set every box silently, then write once.
        UpdActive = True
        Endpoint.Checked = True
        Midpoint.Checked = True
        Center.Checked = True
        Node.Checked = True
        Quadrant.Checked = True
        Intersection.Checked = True
        Insertion.Checked = True
        Perpendicular.Checked = True
        Tangent.Checked = True
        Nearest.Checked = True
        Quick.Checked = True
        AppIntersection.Checked = True
        Extension.Checked = True
        Parallel.Checked = True
        UpdActive = False
        PutSnaps()
    End Sub
    Private Sub Tangent_CheckedChanged(sender As Object, e As EventArgs) Handles Tangent.CheckedChanged
        If UpdActive Then Return
        PutSnaps()
    End Sub
    Private Sub UpdateDia()
        ' Without this flag, the first box assignment would fire its handler, and PutSnaps would
        ' write a mask made from mostly stale boxes back to the host, overwriting the value being
        ' shown.
        UpdActive = True
        ' A nonzero result counts as True, so the toggle shows OFF whenever bit 16384 is set.
        If Osmode And 16384 Then
            OsnTog.Checked = False
            OsnTog.Text = "OFF"
        Else
            OsnTog.Checked = True
            OsnTog.Text = "ON"
        End If
        Endpoint.Checked = AndCheck(Osmode, 1)
        Midpoint.Checked = AndCheck(Osmode, 2)
        Center.Checked = AndCheck(Osmode, 4)
        Node.Checked = AndCheck(Osmode, 8)
        Quadrant.Checked = AndCheck(Osmode, 16)
        Intersection.Checked = AndCheck(Osmode, 32)
        Insertion.Checked = AndCheck(Osmode, 64)
        Perpendicular.Checked = AndCheck(Osmode, 128)
        Tangent.Checked = AndCheck(Osmode, 256)
        Nearest.Checked = AndCheck(Osmode, 512)
        Quick.Checked = AndCheck(Osmode, 1024)
        AppIntersection.Checked = AndCheck(Osmode, 2048)
        Extension.Checked = AndCheck(Osmode, 4096)
        Parallel.Checked = AndCheck(Osmode, 8192)
        UpdActive = False
    End Sub
    Private Sub FloatingOsnaps_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Subscribes before the first read, so OSMODE changes made elsewhere in the host also
        ' refresh the panel.
        AddHandler IntelliCAD.ApplicationServices.Core.Application.SystemVariableChanged, AddressOf SysVarChanged
        GetSnaps()
    End Sub
    Private Sub SysVarChanged(sender As Object, e As IntelliCAD.ApplicationServices.SystemVariableChangedEventArgs)
        ' Name comparison ignores case, and all other system variables are ignored.
        If e.Name.ToUpper = "OSMODE" Then
            ' Only refreshes the display and does not write back, so this path cannot trigger
            ' another OSMODE change.
            Osmode = IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("OSMODE")
            UpdateDia()
        End If
    End Sub
End Class
