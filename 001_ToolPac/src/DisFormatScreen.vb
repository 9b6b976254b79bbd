Imports CadApp = Bricscad.ApplicationServices.Application

Public Class DisFormatScreen
    'Disply Format on the Screen
    Dim ObjKey As String = "DisFmtScr"
    ''' <summary>
    ''' DYNMODE and NAVVCUBEDISPLAY are set to 3 when checked while the others use 1; ChkCur treats
    ''' any nonzero value (any positive value for DYNMODE) as checked, so reloading current state round-trips.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        'Accept the changes
        CadApp.SetSystemVariable("DYNMODE", IIf(DynMod.Checked, 3, 0))
        CadApp.SetSystemVariable("UCSICON", IIf(UcsIco.Checked, 1, 0))
        CadApp.SetSystemVariable("MENUBAR", IIf(MnuBar.Checked, 1, 0))
        ' The ribbon is toggled by sending a command, while its state is read back through
        ' RIBBONSTATE.
        If RibBar.Checked Then
            SendCommand(ActEdt(), "RIBBON" & vbCr, 0, 0, 0)
        Else
            SendCommand(ActEdt(), "RIBBONCLOSE" & vbCr, 0, 0, 0)
        End If
        ' Below 18.1 these three values are never written, though their boxes are still saved to
        ' the registry.
        If VersionNum(ActEdt) >= 18.1 Then
            CadApp.SetSystemVariable("NAVBARDISPLAY", IIf(NavBar.Checked, 1, 0))
            CadApp.SetSystemVariable("NAVVCUBEDISPLAY", IIf(NavCub.Checked, 3, 0))
            CadApp.SetSystemVariable("VPCONTROL", IIf(VptCon.Checked, 1, 0))
        End If
        'Close the form
        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        'Cancel any changes and close the form
        Close()
    End Sub

    ''' <summary>
    ''' Also checks disabled boxes; their state is saved but only applied from 18.1.
    ''' </summary>
    Private Sub ChkAll_Click(sender As Object, e As EventArgs) Handles ChkAll.Click
        'Set everything to checked
        DynMod.Checked = True
        MnuBar.Checked = True
        NavBar.Checked = True
        NavCub.Checked = True
        RibBar.Checked = True
        UcsIco.Checked = True
        VptCon.Checked = True
    End Sub

    Private Sub ChkCur_Click(sender As Object, e As EventArgs) Handles ChkCur.Click
        'Set the checked boxes to the current values

        DynMod.Checked = IIf(CadApp.GetSystemVariable("DYNMODE") <= 0, False, True)
        UcsIco.Checked = IIf(CadApp.GetSystemVariable("UCSICON") = 0, False, True)
        MnuBar.Checked = IIf(CadApp.GetSystemVariable("MENUBAR") = 0, False, True)
        RibBar.Checked = IIf(CadApp.GetSystemVariable("RIBBONSTATE") = 0, False, True)
        ' On older versions these boxes keep their registry or button-set values.
        If VersionNum(ActEdt) >= 18.1 Then
            NavBar.Checked = IIf(CadApp.GetSystemVariable("NAVBARDISPLAY") = 0, False, True)
            NavCub.Checked = IIf(CadApp.GetSystemVariable("NAVVCUBEDISPLAY") = 0, False, True)
            VptCon.Checked = IIf(CadApp.GetSystemVariable("VPCONTROL") = 0, False, True)
        End If
    End Sub

    Private Sub ChkNon_Click(sender As Object, e As EventArgs) Handles ChkNon.Click
        'Set everything to unchecked
        DynMod.Checked = False
        MnuBar.Checked = False
        NavBar.Checked = False
        NavCub.Checked = False
        RibBar.Checked = False
        UcsIco.Checked = False
        VptCon.Checked = False
    End Sub

    ''' <summary>
    ''' Runs on every close, whether by OK, Cancel or the title bar, so the registry keeps the
    ''' on-screen choices even when nothing was applied to the program.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Save those on the screen to the registry
        RegPutValue("ToolPac", ObjKey, "DynMod", DynMod.Checked)
        RegPutValue("ToolPac", ObjKey, "MnuBar", MnuBar.Checked)
        RegPutValue("ToolPac", ObjKey, "NavBar", NavBar.Checked)
        RegPutValue("ToolPac", ObjKey, "NavCub", NavCub.Checked)
        RegPutValue("ToolPac", ObjKey, "RibBar", RibBar.Checked)
        RegPutValue("ToolPac", ObjKey, "VptCon", VptCon.Checked)
        RegPutValue("ToolPac", ObjKey, "UcsIco", UcsIco.Checked)
    End Sub

    ''' <summary>
    ''' Only MnuBar defaults to checked when no registry value exists.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Read from the registry and set those values
        DynMod.Checked = RegGetValue("ToolPac", ObjKey, "DynMod", False)
        MnuBar.Checked = RegGetValue("ToolPac", ObjKey, "MnuBar", True)
        NavBar.Checked = RegGetValue("ToolPac", ObjKey, "NavBar", False)
        NavCub.Checked = RegGetValue("ToolPac", ObjKey, "NavCub", False)
        RibBar.Checked = RegGetValue("ToolPac", ObjKey, "RibBar", False)
        VptCon.Checked = RegGetValue("ToolPac", ObjKey, "VptCon", False)
        UcsIco.Checked = RegGetValue("ToolPac", ObjKey, "UcsIco", False)
        If VersionNum(ActEdt) >= 18.1 Then
            'Enable commands available in this version
            NavBar.Enabled = True
            NavCub.Enabled = True
            VptCon.Enabled = True
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        'Show help
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
