''' <summary>
''' Lets the user pick dimensions and mtext, then removes the chosen kinds of formatting codes from
''' their text. ObjSel_Click gathers mtext handles into HndCol and enables Accept, so a selection
''' must come before Accept_Click can run. Accept_Click turns the checked boxes into a bit mask and
''' passes each text through StripMtext. It writes each result back while a progress bar advances.
''' </summary>
Public Class AnnStripCodes
    ''' <summary>
    ''' Mtext handles to process; each non-empty selection replaces its contents.
    ''' </summary>
    Dim HndCol As New List(Of Long)
    Dim ObjKey As String = "AnnStrCod"
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        Dim Dr As DsMtextX
        Dim TgtRmvOpt As Short
        If HndCol.Count > 0 Then
            ' Each checkbox adds its own power of two, giving one bit per code kind. For example,
            ' TabCod plus ColCod gives 1+4=5, and all fourteen give 16383, which fits in a Short.
            TgtRmvOpt = 0
            If TabCod.Checked Then TgtRmvOpt += 1
            If HgtCod.Checked Then TgtRmvOpt += 2
            If ColCod.Checked Then TgtRmvOpt += 4
            If FntCod.Checked Then TgtRmvOpt += 8
            If UndCod.Checked Then TgtRmvOpt += 16
            If OvrCod.Checked Then TgtRmvOpt += 32
            If OblCod.Checked Then TgtRmvOpt += 64
            If TrkCod.Checked Then TgtRmvOpt += 128
            If WidCod.Checked Then TgtRmvOpt += 256
            If ParCod.Checked Then TgtRmvOpt += 512
            If NonBrk.Checked Then TgtRmvOpt += 1024
            If LinFed.Checked Then TgtRmvOpt += 2048
            If AliVal.Checked Then TgtRmvOpt += 4096
            If StaCod.Checked Then TgtRmvOpt += 8192

            Dr = New DsMtextX
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", HndCol.Count)
            For Each CurMtxHnd As Long In HndCol
                ' Objects whose text can't be read are skipped but still advance the progress bar.
                If GenOther.MtextGetX(CurMtxHnd, Dr) Then
                    Dr.Text = SupExtRichTextBox.StripMtext(Dr.Text, TgtRmvOpt)
                    GenOther.MtextUpdateX(CurMtxHnd, Dr, True)
                End If
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
            Next
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            Me.Close()
        Else
                MsgBox("No Objects Selected !", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ObjSel.Click
        Dim TypCod(0) As Short
        Dim TypSel(0) As String
        Dim SelSet As List(Of Long)
        ' The form is hidden while the user picks in the drawing and is shown again whatever the
        ' result.
        Me.Hide()
        TypCod(0) = 0 : TypSel(0) = "DIMENSION,MTEXT"
        SelSet = AcdApp.PmtGetSelection("DS> Select Dimensions, Mtext ...", TypCod, TypSel)
        ' An empty selection keeps the earlier handles and the Accept state.
        If SelSet.Count > 0 Then
            HndCol.Clear()
            ObjRes.Text = "(" & Format(SelSet.Count, "") & ") Objects Selected"
            Dim LinHnd As Long
            For Each CurHnd As Long In SelSet
                Select Case GenOther.ObjTypeX(CurHnd)
                        Case "MText"
                            HndCol.Add(CurHnd)
                        Case Else
                            ' Anything other than MText is treated as a dimension. A result of -1
                            ' drops it, so the count shown in ObjRes can exceed HndCol.Count.
                            LinHnd = GenOther.DimGetMtextX(CurHnd)
                        If LinHnd > -1 Then HndCol.Add(LinHnd)
                End Select
            Next
            Accept.Enabled = True
        End If
        Me.Show()
    End Sub
End Class
