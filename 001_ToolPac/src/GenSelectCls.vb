''' <summary>
''' A selection dialog that shows a list of items, with an optional description for each one that
''' appears when exactly one item is selected. Until the Shown handler clears IsInit, each
''' assignment to DesTxt.Text is stored in TagLst and the box is reset to a placeholder, so callers
''' register one description per item by setting the text right after adding that item. Accept,
''' Cancel and a double-click on a selected item close the form with a DialogResult.
''' </summary>
Public Class GenSelectCls

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LstBox_DoubleClick(sender As Object, e As EventArgs) Handles LstBox.DoubleClick
        If LstBox.SelectedItems.Count > 0 Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private IsInit As Boolean = True

    Private Sub LstBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LstBox.SelectedIndexChanged
        ' The count check keeps SelectedIndex inside TagLst when fewer descriptions than items
        ' were registered, and the IsInit check keeps the box empty during setup.
        If Not IsInit AndAlso LstBox.SelectedItems.Count = 1 AndAlso TagLst.Count >= LstBox.Items.Count Then
            DesTxt.Text = TagLst(LstBox.SelectedIndex)
        End If
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If LstBox.SelectionMode = SelectionMode.MultiExtended Then
            ' This runs while IsInit is still True, so the selection changes it causes show no
            ' description.
            SelAll.PerformClick()
        Else
            SelNon.Enabled = False
            SelAll.Enabled = False
        End If
        IsInit = False
        ' IsInit is already False, so clearing the text here adds nothing to TagLst.
        DesTxt.Text = ""
        DoEvents()
    End Sub
    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        LstBox.Focus()
        For I = 0 To LstBox.Items.Count - 1
            LstBox.SetSelected(I, True)
        Next
    End Sub
    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        LstBox.Focus()
        For I = 0 To LstBox.Items.Count - 1
            LstBox.SetSelected(I, False)
        Next
    End Sub
    Private Sub DesTxt_TextChanged(sender As Object, e As EventArgs) Handles DesTxt.TextChanged
        ' TextChanged fires only when the text changes, so after each entry DesTxt holds a unique
        ' placeholder, and a repeated or empty value still adds an entry.
        If IsInit AndAlso Not Resetting Then
            TagLst.Add(DesTxt.Text)
            ResetDesTxt()
        End If
    End Sub

    Private TagLst As New List(Of String)

    Private Resetting As Boolean
    ''' <summary>
    ''' Each form gets a new GUID, so a caller's text is unlikely to equal it and TextChanged still
    ''' fires for each entry.
    ''' </summary>
    Private ReadOnly Placeholder As String = Guid.NewGuid().ToString()

    Public Sub New()
        InitializeComponent()
        ResetDesTxt()
    End Sub

    Private Sub ResetDesTxt()
        ' Resetting keeps DesTxt_TextChanged from recording the placeholder as a description.
        Resetting = True
        DesTxt.Text = Placeholder
        Resetting = False
    End Sub

End Class
