' Shows a modal pick list centred over the rectangle from WindowsRect(ActEdt) and returns the
' chosen entry, or the chosen entries joined with ¦, as a string. Each SelectItem overload builds
' a GenSelectCls form and fills its list. The dictionary overload also writes each item's
' description into DesTxt right after adding the item. While IsInit is true the form catches those
' text changes and stores them in TagLst by item index, and the Shown handler fills any remaining
' slots and ends that phase. After that, selecting a single item shows its stored description.
Imports System.Collections.Generic
Imports acApp = IntelliCAD.ApplicationServices.Application

Public Class GenSelectCls
    ''' <summary>
    ''' True only while the list is being filled, so DesTxt changes are recorded and selection
    ''' changes are ignored.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Description for each list item, kept at the same index as in LstBox.
    ''' </summary>
    Private TagLst As New List(Of String)

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LstBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstBox.DoubleClick
        If Me.LstBox.SelectedItems.Count > 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub LstBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstBox.SelectedIndexChanged
        ' A description is shown only for exactly one selected item, and only when every item has
        ' an entry, so the index stays inside TagLst.
        If Not Me.IsInit AndAlso Me.LstBox.SelectedItems.Count = 1 AndAlso _
                                 Me.TagLst.Count >= Me.LstBox.Items.Count Then
            Me.DesTxt.Text = Me.TagLst.Item(Me.LstBox.SelectedIndex)
        End If
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Pads TagLst for trailing items whose description equalled the one before and so raised
        ' no TextChanged; the current text still holds that value.
        Do While Me.TagLst.Count < Me.LstBox.Items.Count
            Me.TagLst.Add(Me.DesTxt.Text)
        Loop
        If Me.LstBox.SelectionMode = SelectionMode.MultiExtended Then
            ' This runs while IsInit is still true, so selecting every item changes no
            ' description.
            Me.SelAll.PerformClick()
        Else
            Me.SelNon.Enabled = False
            Me.SelAll.Enabled = False
        End If
        Me.IsInit = False
        Me.DesTxt.Text = ""
        SupGenSystem.DoEvents()
    End Sub

    Private Sub SelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelAll.Click
        Me.LstBox.Focus()
        For i As Integer = 0 To Me.LstBox.Items.Count - 1
            LstBox.SetSelected(i, True)
        Next
    End Sub

    Private Sub SelNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelNon.Click
        Me.LstBox.Focus()
        For i As Integer = 0 To Me.LstBox.Items.Count - 1
            LstBox.SetSelected(i, False)
        Next

    End Sub

    Private Sub DesTxt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DesTxt.TextChanged
        If Me.IsInit Then
            ' Each change during filling adds one entry, after first adding any entries whose text
            ' matched the one before and raised no change, which keeps the index pairing with the
            ' list.
            Do While Me.TagLst.Count < Me.LstBox.Items.Count - 1
                ' With descriptions x, x, y, the second x raises no event, so when y arrives
                ' TagLst holds [x] for three items; the loop adds x, then y is added, giving [x,
                ' x, y].
                Me.TagLst.Add(If(Me.TagLst.Count > 0, Me.TagLst.Item(Me.TagLst.Count - 1), ""))
            Loop
            Me.TagLst.Add(Me.DesTxt.Text)
        End If
    End Sub
End Class

Public Module GenSelectMod

    ''' <summary>
    '''Genaral select method by using selected class
    ''' </summary>
    ''' <param name="Title">Title name of the form</param>
    ''' <param name="StrLst">List of List items available for selection</param>
    ''' <param name="RetMul">Multi items to be returned</param>
    ''' <returns>Selected string for single item selection or selected amplified with ¦ character</returns>
    Public Function SelectItem(ByVal Title As String, ByVal StrLst As List(Of String), ByVal RetMul As Boolean) As String
        Dim SelStr As String = ""
        Dim PrvRec As Rectangle = WindowsRect(ActEdt)
        Dim GenSelect As New GenSelectCls

        GenSelect.DesLbl.Visible = False
        GenSelect.DesTxt.Visible = False
        ' With Top 100, Height 600 and a form 400 high, Top becomes 100 + (600 - 400) / 2 = 200.
        GenSelect.Top = CInt(PrvRec.Top + (PrvRec.Height - GenSelect.Height) / 2)
        GenSelect.Left = CInt(PrvRec.Left + (PrvRec.Width - GenSelect.Width) / 2)
        GenSelect.Text = Title
        For Each Str As String In StrLst
            GenSelect.LstBox.Items.Add(Str)
            ' Descriptions stay empty here, and the description controls are hidden for this
            ' overload.
            GenSelect.DesTxt.Text = ""
        Next
        ' Set before showing, because the Shown handler reads the mode to choose between selecting
        ' all and disabling the select buttons.
        If RetMul Then GenSelect.LstBox.SelectionMode = SelectionMode.MultiExtended Else GenSelect.LstBox.SelectionMode = SelectionMode.One
        acApp.ShowModalDialog(GenSelect)
        ' Any other result, such as Cancel, returns an empty string.
        If GenSelect.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not RetMul Then
                SelStr = GenSelect.LstBox.Text
            Else
                For Each obj As String In GenSelect.LstBox.SelectedItems
                    ' A ¦ goes before an item only when SelStr.IsValid holds for the text built so
                    ' far.
                    SelStr &= IIf(SelStr.IsValid, "¦", "") & obj
                Next
            End If
            GenSelect.Dispose()
            GenSelect = Nothing
        End If
        ' Disposes the form when the OK branch did not, so every path disposes it once.
        If GenSelect IsNot Nothing Then GenSelect.Dispose()
        Return SelStr
    End Function
    ''' <summary>
    '''Genaral select method by using selected class
    ''' </summary>
    ''' <param name="Title">Title name of the form</param>
    ''' <param name="StrDic">dictionary of Item name [Key] and description [Value]</param>
    ''' <param name="RetMul">Multi items to be returned</param>
    ''' <returns>Selected string for single item selection or selected amplified with ¦ character</returns>
    Public Function SelectItem(ByVal Title As String, ByVal StrDic As Dictionary(Of String, String), ByVal RetMul As Boolean) As String
        Dim SelStr As String = ""
        Dim PrvRec As Rectangle = WindowsRect(ActEdt)
        Dim GenSelect As New GenSelectCls

        GenSelect.Top = CInt(PrvRec.Top + (PrvRec.Height - GenSelect.Height) / 2)
        GenSelect.Left = CInt(PrvRec.Left + (PrvRec.Width - GenSelect.Width) / 2)
        GenSelect.Text = Title
        For Each Str As KeyValuePair(Of String, String) In StrDic
            GenSelect.LstBox.Items.Add(Str.Key)
            ' Each value is stored at its key's index by DesTxt_TextChanged, and equal consecutive
            ' values are filled in later.
            GenSelect.DesTxt.Text = Str.Value
        Next
        If RetMul Then GenSelect.LstBox.SelectionMode = SelectionMode.MultiExtended Else GenSelect.LstBox.SelectionMode = SelectionMode.One
        acApp.ShowModalDialog(GenSelect)
        If GenSelect.DialogResult = Windows.Forms.DialogResult.OK Then
            If Not RetMul Then
                SelStr = GenSelect.LstBox.Text
            Else
                For Each obj As String In GenSelect.LstBox.SelectedItems
                    SelStr &= IIf(SelStr.IsValid, "¦", "") & obj
                Next
            End If
            GenSelect.Dispose()
            GenSelect = Nothing
        End If
        If GenSelect IsNot Nothing Then GenSelect.Dispose()
        Return SelStr
    End Function
End Module
