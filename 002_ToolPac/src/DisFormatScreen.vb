' Dialog that switches CAD display features on or off: dynamic input, UCS icon, menu bar, ribbon,
' navigation bar, view cube and viewport controls. Accept turns each checkbox into a
' system-variable value or a ribbon command. The checkbox states persist in the registry under
' ToolPac and ObjKey. Load reads them back and FormClosing saves them, so every way of closing the
' form stores the current boxes. The navigation bar, view cube and viewport settings are only read
' or applied when the editor version is 18.1 or higher.
Imports System.Windows.Forms
Imports IntelliCAD.ApplicationServices

Imports IntelliCAD.DatabaseServices


Public Class DisFormatScreen


    ''' <summary>
    ''' Serves as both the registry subkey for the saved checkbox states and the help topic key.
    ''' </summary>
    Dim ObjKey As String = "DisFmtScr"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' A checked box writes 3 here and for NAVVCUBEDISPLAY, and 1 for the other variables; an
        ' unchecked box always writes 0.
        Core.Application.SetSystemVariable("DYNMODE", IIf(DynMod.Checked = True, 3, 0))
        Core.Application.SetSystemVariable("UCSICON", IIf(UcsIco.Checked = True, 1, 0))

        Core.Application.SetSystemVariable("MENUBAR", IIf(MnuBar.Checked = True, 1, 0))

        ' The ribbon is switched by sending a command string ended with a carriage return, not by
        ' setting a variable.
        If RibBar.Checked = True Then
            SendCommand(ActEdt, "RIBBON" & vbCr, False, False, False)
        Else
            SendCommand(ActEdt, "RIBBONCLOSE" & vbCr, False, False, False)
        End If

        ' Below 18.1 these three boxes are saved but never applied.
        If VersionNum(ActEdt) >= 18.1 Then
            Core.Application.SetSystemVariable("NAVBARDISPLAY", IIf(NavBar.Checked = True, 1, 0))
            Core.Application.SetSystemVariable("NAVVCUBEDISPLAY", IIf(NavCub.Checked = True, 3, 0))
            Core.Application.SetSystemVariable("VPCONTROL", IIf(VptCon.Checked = True, 1, 0))

        End If


        ' Closing raises FormClosing, which writes the boxes to the registry.
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' FormClosing still saves the boxes here, so edits persist even though no variable is
        ' changed.
        Me.Close()
    End Sub

    Private Sub ChkAll_Click(sender As Object, e As EventArgs) Handles ChkAll.Click


        DynMod.Checked = True
        MnuBar.Checked = True
        NavBar.Checked = True
        NavCub.Checked = True
        RibBar.Checked = True
        UcsIco.Checked = True
        VptCon.Checked = True

    End Sub

    Private Sub ChkCur_Click(sender As Object, e As EventArgs) Handles ChkCur.Click


        ' Any nonzero value counts as checked, so DYNMODE values 1 to 3 all tick the box. The
        ' ribbon state comes from RIBBONSTATE.
        DynMod.Checked = IIf(Core.Application.GetSystemVariable("DYNMODE") = 0, False, True)
        UcsIco.Checked = IIf(Core.Application.GetSystemVariable("UCSICON") = 0, False, True)
        MnuBar.Checked = IIf(Core.Application.GetSystemVariable("MENUBAR") = 0, False, True)
        RibBar.Checked = IIf(Core.Application.GetSystemVariable("RIBBONSTATE") = 0, False, True)

        If VersionNum(ActEdt) >= 18.1 Then
            NavBar.Checked = IIf(Core.Application.GetSystemVariable("NAVBARDISPLAY") = 0, False, True)
            NavCub.Checked = IIf(Core.Application.GetSystemVariable("NAVVCUBEDISPLAY") = 0, False, True)
            VptCon.Checked = IIf(Core.Application.GetSystemVariable("VPCONTROL") = 0, False, True)
        End If

    End Sub

    Private Sub ChkNon_Click(sender As Object, e As EventArgs) Handles ChkNon.Click


        DynMod.Checked = False
        MnuBar.Checked = False
        NavBar.Checked = False
        NavCub.Checked = False
        RibBar.Checked = False
        UcsIco.Checked = False
        VptCon.Checked = False

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing

        RegPutValue("ToolPac", ObjKey, "DynMod", DynMod.Checked)
        RegPutValue("ToolPac", ObjKey, "MnuBar", MnuBar.Checked)
        RegPutValue("ToolPac", ObjKey, "NavBar", NavBar.Checked)
        RegPutValue("ToolPac", ObjKey, "NavCub", NavCub.Checked)
        RegPutValue("ToolPac", ObjKey, "RibBar", RibBar.Checked)
        RegPutValue("ToolPac", ObjKey, "VptCon", VptCon.Checked)
        RegPutValue("ToolPac", ObjKey, "UcsIco", UcsIco.Checked)
        Exit Sub
    End Sub


    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With no stored value, only the menu bar starts checked.
        DynMod.Checked = CBool(RegGetValue("ToolPac", ObjKey, "DynMod", False))
        MnuBar.Checked = CBool(RegGetValue("ToolPac", ObjKey, "MnuBar", True))
        NavBar.Checked = CBool(RegGetValue("ToolPac", ObjKey, "NavBar", False))
        NavCub.Checked = CBool(RegGetValue("ToolPac", ObjKey, "NavCub", False))
        RibBar.Checked = CBool(RegGetValue("ToolPac", ObjKey, "RibBar", False))
        VptCon.Checked = CBool(RegGetValue("ToolPac", ObjKey, "VptCon", False))
        UcsIco.Checked = CBool(RegGetValue("ToolPac", ObjKey, "UcsIco", False))

        ' This code never sets these controls to False.
        If VersionNum(ActEdt) >= 18.1 Then
            NavBar.Enabled = True
            NavCub.Enabled = True
            VptCon.Enabled = True
        End If
        Exit Sub
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        Call ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
