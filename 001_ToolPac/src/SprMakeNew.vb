' A dialog for choosing a spreadsheet file and one of its named ranges, plus a scale factor.
' Browsing opens the chosen file with ZipSprRead, fills the range list from it, preselects the
' first entry and enables Accept. The scale factor is kept in the registry under two values, one
' for model space and one for paper space, chosen by TILEMODE. It is restored on load and saved on
' close. Each time the form is shown, it re-centers itself if it does not lie wholly inside any
' screen's working area.
Imports System.ComponentModel
Imports System.IO

Partial Public Class SprMakeNew

    ''' <summary>
    ''' Serves as the registry key for the saved scale values and as the help topic key.
    ''' </summary>
    Private Const ObjKey As String = "LnkSprAdd"

    ''' <summary>
    ''' Accept only closes the form, and closing fires FormClosing, which saves the scale factor.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Close()
    End Sub

    Private Sub ActSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActSel.Click

        Using FleDlg As New OpenFileDialog

            'using setup filter -------------------------------------------------------------------

            FleDlg.Filter = SupExtStrings.ExtFilters(LinkSupport.SprFmtList)

            'get file name ------------------------------------------------------------------------

            If FleDlg.ShowDialog = DialogResult.OK Then

                'display file name ----------------------------------------------------------------

                ActFil.Text = FleDlg.FileName

                'read spreadsheet file ------------------------------------------------------------

                Dim SprInf As New ZipSprRead(ActFil.Text)

                'list of ranges ---------------------------------------------------------------------

                Dim NamLst As List(Of String) = Nothing
                ' The Finally disposes the reader even if GetRangeList throws. The exception then
                ' propagates, leaving the earlier range list and Accept state untouched.
                Try
                    NamLst = SprInf.GetRangeList
                Finally
                    SprInf.Dispose()
                End Try

                'load ranges ------------------------------------------------------------------------

                AreNam.Items.Clear()
                ' Items are cleared first, so picking a second file replaces the previous file's
                ' ranges instead of appending to them.
                For Each TxtNam As String In NamLst
                    AreNam.Items.Add(TxtNam)
                Next

                'default selection ------------------------------------------------------------------

                If AreNam.Items.Count > 0 Then
                    ' Preselecting the first range means Accept can be pressed right away with a
                    ' valid choice.
                    AreNam.SelectedIndex = 0
                End If

                'enable accept button ---------------------------------------------------------------

                Accept.Enabled = True

                'end spreadsheet file name selected -------------------------------------------------

            End If

            'end using --------------------------------------------------------------------------------

        End Using

        'end browsing -------------------------------------------------------------------------

    End Sub

    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        'display context help for this editor -------------------------------------------------

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

        'end display help ---------------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' FormClosing fires on every close, whether by Accept, the title bar or otherwise, so the
    ''' current scale text is saved in each case.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'save layout settings ---------------------------------------------------------------------

        If Bricscad.ApplicationServices.Application.GetSystemVariable("TILEMODE") = 1 Then
            ' TILEMODE 1 is model space, so model and paper space each remember their own last
            ' scale.
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "ModScl", SclFac.Text)
        Else
            SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PapScl", SclFac.Text)
        End If

        'end form closing - and save settings -----------------------------------------------------

    End Sub

    Private Sub MainForm_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles Me.Load

        'get options from registry ----------------------------------------------------------------

        Dim ModScl As String = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "ModScl", "12.0")
        ' The defaults 12.0 and 1.5 apply only when no value has been saved yet.
        Dim PapScl As String = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PapScl", "1.5")

        ' IIf evaluates both arguments, which is harmless here because both are already-read
        ' strings.
        SclFac.Text = IIf(Bricscad.ApplicationServices.Application.GetSystemVariable("TILEMODE") = 1, ModScl, PapScl)

        'test if running in debugger ----------------------------------------------------------

        If System.Diagnostics.Debugger.IsAttached Then

            'sample open document -----------------------------------------------------------

            ActFil.Text = "E:\Link2CAD\Misc\Sample.ods"
            ' Under a debugger the form is prefilled with a sample file and range, so it can be
            ' tested without browsing.
            AreNam.Items.Add("Sheet1")
            AreNam.Text = "Sheet1"
            Accept.Enabled = True

            'end sample data ---------------------------------------------------------------

        End If

        'end open method --------------------------------------------------------------------------

    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        If Me.Visible Then

            'test if mainform visible on any screen ---------------------------------------------------------

            Dim VisBln As Boolean = False

            ' A window counts as visible only when it fits entirely inside a single screen's
            ' working area. For example, on a 1920-wide screen, a window at Left 1800 with Width
            ' 400 ends at 2200, so it is not contained. A window that straddles two monitors
            ' therefore also gets centered.
            For Each SrnItm As Screen In Screen.AllScreens

                Dim ScrRec As Rectangle = SrnItm.WorkingArea
                Dim WinRec As New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
                If ScrRec.Contains(WinRec) Then
                    VisBln = True
                    Exit For
                End If

            Next

            'center mainform if not visible ----------------------------------------------------------------

            If Not VisBln Then
                ' Centering moves the form back onscreen, which matters when a remembered position
                ' now lies off a disconnected monitor.
                Me.CenterToParent()
            End If

            'end if form visible --------------------------------------------------------------------------

        End If

        'end visible changed -----------------------------------------------------------------------------

    End Sub

End Class
