' Shows the input dialog centred over the active editor window, filled with the given title,
' prompt and default text. It returns the edited text when the user accepts and an empty string
' otherwise.
Imports System.Windows.Forms
Public Module GenInputMod
    Public Function InputWindow(PmtStr As String, TitStr As String, DefStr As String) As String
        Dim Rslt = ""
        Dim Rect = SupExtEditor.WindowsRect(SupExtEditor.ActEdt)
        '
        Dim Frm = New GenInputCls
        ' Half the leftover space centres the form; a 600-high editor and a 200-high form give Top
        ' = Rect.Top + 200.
        Frm.Top = Rect.Top + (Rect.Height - Frm.Height) / 2
        Frm.Left = Rect.Left + (Rect.Width - Frm.Width) / 2
        Frm.Text = TitStr
        Frm.DesLbl.Text = PmtStr
        Frm.TxtBox.Text = DefStr

        IntelliCAD.ApplicationServices.Application.ShowModalDialog(Frm)
        If Frm.DialogResult = DialogResult.OK Then
            Rslt = Frm.TxtBox.Text
        End If
        ' The text has already been copied into Rslt, so the form can be disposed here.
        Frm.Dispose()
        Frm = Nothing
        Return Rslt
    End Function
End Module
