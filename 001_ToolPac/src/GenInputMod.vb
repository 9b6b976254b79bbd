' Shows a modal text prompt centered over the active editor's window and returns the entered text,
' or an empty string unless the dialog closes with OK.
Option Explicit On

Imports BCAD = Bricscad.ApplicationServices.Application

Public Module GenInputMod

    Public Function InputWindow(ByVal PmtStr As String, ByVal TitStr As String, ByVal DefStr As String) As String

        Dim OutStr As String = ""
        Dim WinBox As Rectangle

        WinBox = WindowsRect(ActEdt)

        Dim GenInput As New GenInputCls
        ' Centering: a 1000-wide window at Left 0 with a 400-wide form gives Left 300.
        GenInput.Top = WinBox.Top + (WinBox.Height - GenInput.Height) / 2
        GenInput.Left = WinBox.Left + (WinBox.Width - GenInput.Width) / 2

        GenInput.Text = TitStr
        GenInput.DesLbl.Text = PmtStr
        GenInput.TxtBox.Text = DefStr

        BCAD.ShowModalDialog(GenInput)

        If GenInput.DialogResult = DialogResult.OK Then
            OutStr = GenInput.TxtBox.Text
        End If

        GenInput.Dispose()
        GenInput = Nothing
        Return OutStr

    End Function

End Module
