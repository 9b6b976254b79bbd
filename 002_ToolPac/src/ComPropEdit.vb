' Edits the link settings stored with the entity identified by PrcOid. Load reads the entity in a
' transaction, fills DatRec through XDataFetch and copies its fields into the controls. Accept
' copies the edited fields back into the same DatRec and passes it, with the entity opened for
' write, to XDataStore. Fields the form never edits, such as ObjTyp and FilTim, therefore carry
' through unchanged. The UpdLnk choice is kept in the registry under ObjKey.
Imports Teigha.DatabaseServices

Public Class ComPropEdit

    ''' <summary>
    ''' Stays True until Load finishes, so PathTypeChanged ignores the CheckedChanged events raised
    ''' when Load sets PthRel or PthAbs. Without it, the stored name would be converted before the
    ''' user touched it.
    ''' </summary>
    Private IsInit As Boolean = True
    Private DatRec As New XDataRecord

    Const ObjKey As String = "LnkPrpEdt"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        DatRec.FilNam = LnkFil.Text
        DatRec.AreNam = LnkAre.Text
        DatRec.AreLim = AreLim.Text
        ' Stored as "Y" or "N", the same flag Load tests when setting ObjLok.
        DatRec.ObjLok = IIf(ObjLok.Checked, "Y", "N")
        Using AcTrans = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            XDataStore(PrcOid.GetObject(OpenMode.ForWrite, False, True), DatRec)
            ' The write only persists because of this Commit. Disposing the transaction without it
            ' discards the change.
            AcTrans.Commit()
        End Using

        If UpdLnk.Checked Then
            ' A result of 0 only prints a notice; the settings are already saved and the form
            ' still closes.
            If UpdateLinked(New ObjectIdCollection({PrcOid}), True) = 0 Then SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Object not updated, may be already up to date ?", True)
        End If
        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click

        Using FilDlg As New OpenFileDialog
            ' An ObjTyp other than these three codes leaves no filter set on the dialog.
            Select Case DatRec.ObjTyp
                Case "DOC" : FilDlg.Filter = SupExtStrings.ExtFilters(DocFmtList)
                Case "SPR" : FilDlg.Filter = SupExtStrings.ExtFilters(SprFmtList)
                Case "TBL" : FilDlg.Filter = SupExtStrings.ExtFilters(TblFmtList)
            End Select

            Dim FilNam As String = LnkFil.Text
            ' A relative stored name is resolved against the active drawing's full name, so the
            ' dialog opens at the real file.
            If SupGenSystem.IsRelativeName(FilNam) Then FilNam = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt()), LnkFil.Text)
            FilDlg.FileName = FilNam

            If FilDlg.ShowDialog = DialogResult.OK Then

                FilNam = FilDlg.FileName
                ' The chosen file goes back into LnkFil in whichever path form the radio buttons
                ' select.
                If PthRel.Checked Then
                    LnkFil.Text = SupGenSystem.GetRelativePath(SupExtEditor.FullName(SupExtEditor.ActEdt()), FilNam)
                Else
                    LnkFil.Text = FilNam
                End If

            End If
        End Using

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saved on every close, Cancel included, so the next Load restores it; it defaults to True
        ' the first time.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UpdLnk", UpdLnk.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        UpdLnk.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UpdLnk", True))

        Using AcTrans = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction

            Dim AcEnt = CType(AcTrans.GetObject(PrcOid, OpenMode.ForRead, False, True), Entity)
            DatRec = XDataFetch(AcEnt)

            ObjTyp.Text = AcEnt.GetType.Name
            Select Case DatRec.ObjTyp
                Case "DOC" : LnkTyp.Text = "Document"
                Case "SPR" : LnkTyp.Text = "Spreadsheet"
                Case "TBL" : LnkTyp.Text = "Data Table"
            End Select
            LnkFil.Text = DatRec.FilNam
            If SupGenSystem.IsRelativeName(DatRec.FilNam) Then
                PthRel.Checked = True
            Else
                PthAbs.Checked = True
            End If
            LnkAre.Text = DatRec.AreNam
            AreLim.Text = DatRec.AreLim
            LstDat.Text = DatRec.FilTim
            ' Any stored value other than "Y" leaves the box unchecked.
            ObjLok.Checked = CBool(IIf(DatRec.ObjLok = "Y", True, False))

        End Using

        IsInit = False

    End Sub

    Private Sub PathTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PthRel.CheckedChanged, PthAbs.CheckedChanged

        If IsInit Then Exit Sub

        ' A name is converted only when it is not already in the chosen form. For example,
        ' choosing PthAbs while the name is relative resolves it against the drawing's path.
        If PthAbs.Checked _
            AndAlso SupGenSystem.IsRelativeName(LnkFil.Text) Then

            LnkFil.Text = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt()), LnkFil.Text)

        ElseIf PthRel.Checked AndAlso Not SupGenSystem.IsRelativeName(LnkFil.Text) Then

            LnkFil.Text = SupGenSystem.GetRelativePath(SupExtEditor.FullName(SupExtEditor.ActEdt()), LnkFil.Text)

        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey doubles as the help topic key.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

End Class
