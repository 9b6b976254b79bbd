' Shows GenSelectCls through BricsCAD's modal dialog call and lets the user pick one or several
' strings. Both overloads fill the list while the form is still in its capture phase, so each text
' written to DesTxt becomes the description of the item just added. The list overload also hides
' the description controls. Each returns the chosen text, or "" when the dialog does not end with
' OK.
Imports App = Bricscad.ApplicationServices.Application

Public Module GenSelectMod
    '
    Public Function SelectItem(Title As String, StrLst As List(Of String), RetMul As Boolean) As String
        Dim RetStr As String = ""
        Dim WndRec As Rectangle = WindowsRect(ActEdt)
        Dim WinFrm As New GenSelectCls
        WinFrm.DesLbl.Visible = False
        WinFrm.DesTxt.Visible = False
        ' Centres the form on the rectangle from WindowsRect, e.g. top 100, height 800 and form
        ' height 400 give Top = 100 + (800 - 400) / 2 = 300.
        WinFrm.Top = WndRec.Top + (WndRec.Height - WinFrm.Height) / 2
        WinFrm.Left = WndRec.Left + (WndRec.Width - WinFrm.Width) / 2
        WinFrm.Text = Title
        '
        For Each Str As String In StrLst
            WinFrm.LstBox.Items.Add(Str)
            ' Each "" adds an empty description, so a TagLst index matches its item index.
            WinFrm.DesTxt.Text = ""
        Next
        ' The mode is set before showing because the Shown handler reads it to select all items or
        ' to disable the select buttons.
        If RetMul Then WinFrm.LstBox.SelectionMode = SelectionMode.MultiExtended Else WinFrm.LstBox.SelectionMode = SelectionMode.One
        App.ShowModalDialog(WinFrm)
        ' DialogResult is still readable after Close, because the form is disposed only below.
        If WinFrm.DialogResult = DialogResult.OK Then
            If Not RetMul Then
                ' In single mode, Text is the string of the selected item.
                RetStr = WinFrm.LstBox.Text
            Else
                For Each Str As String In WinFrm.LstBox.SelectedItems
                    ' Selected items are joined with "¦", and a separator is added only when
                    ' SupExtStrings.IsValid accepts the text built so far.
                    RetStr &= IIf(SupExtStrings.IsValid(RetStr), "¦", "") : RetStr &= Str
                Next
            End If
        End If
        WinFrm.Dispose()
        WinFrm = Nothing
        Return RetStr
    End Function
    Public Function SelectItem(Title As String, StrDic As Dictionary(Of String, String), RetMul As Boolean) As String
        Dim RetStr As String = ""
        Dim WndRec As Rectangle = WindowsRect(ActEdt)
        Dim WinFrm As New GenSelectCls
        WinFrm.Top = WndRec.Top + (WndRec.Height - WinFrm.Height) / 2
        WinFrm.Left = WndRec.Left + (WndRec.Width - WinFrm.Width) / 2
        WinFrm.Text = Title
        '
        For Each ATag In StrDic
            WinFrm.LstBox.Items.Add(ATag.Key)
            ' Assigning the value right after its key stores it in TagLst at the same index, so
            ' selecting that key shows this value.
            WinFrm.DesTxt.Text = ATag.Value
        Next
        If RetMul Then WinFrm.LstBox.SelectionMode = SelectionMode.MultiExtended Else WinFrm.LstBox.SelectionMode = SelectionMode.One
        App.ShowModalDialog(WinFrm)
        If WinFrm.DialogResult = DialogResult.OK Then
            If Not RetMul Then
                RetStr = WinFrm.LstBox.Text
            Else
                For Each Str As String In WinFrm.LstBox.SelectedItems
                    RetStr &= IIf(SupExtStrings.IsValid(RetStr), "¦", "") : RetStr &= Str
                Next
            End If
        End If
        WinFrm.Dispose()
        WinFrm = Nothing
        Return RetStr
    End Function

End Module
