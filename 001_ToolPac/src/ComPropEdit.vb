' Edits the link settings stored as extended data on the drawing entity identified by PrcOid. Load
' reads the record in a read transaction and fills the controls. Accept writes the edited fields
' back in a write transaction and can then refresh the linked object. Closing saves the refresh
' option to the registry. DatRec is filled at load and used by Accept and the file picker, so Load
' must run before either.
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.GraphicsInterface
Imports Teigha.Runtime
Imports Teigha.Windows

Public Class ComPropEdit

    ''' <summary>
    ''' Stays True until Load has filled every control, so PathTypeChanged ignores the
    ''' CheckedChanged events raised while Load selects PthRel or PthAbs.
    ''' </summary>
    Private IsInit As Boolean = True
    Dim DatRec As LinkSupport.XDataRecord = Nothing
    '
    Private Const ObjKey As String = "LnkPrpEdt"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        DatRec.FilNam = LnkFil.Text
        DatRec.AreNam = LnkAre.Text
        DatRec.AreLim = AreLim.Text
        ' Load maps only "Y" back to a checked box, so any other stored value reads as unlocked.
        DatRec.ObjLok = IIf(ObjLok.Checked, "Y", "N")
        '
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        '
        '   Start a transaction
        '
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction
            '
            '   Polyline database access
            '
            Dim DocPrc As Entity = PrcOid.GetObject(OpenMode.ForWrite, False, True)
            ' Without the Commit that follows, disposing the transaction would discard this write.
            XDataStore(DocPrc, DatRec)
            acTrans.Commit()
        End Using
        '
        '   Update the linked area only if requested
        '
        If UpdLnk.Checked Then
            '
            '   Update Linked object only on request
            '
            Dim LnkLst() As ObjectId = {PrcOid}
            ' Only this entity is passed, in a one-element collection. A result of 0 only echoes a
            ' message, and the form still closes.
            If UpdateLinked(New ObjectIdCollection(LnkLst), True) = 0 Then
                EchoString(ActEdt, "DS> Object not updated, may be already up to date ?", True)
            End If
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FilSel_Click(sender As Object, e As EventArgs) Handles FilSel.Click
        Using fld As New OpenFileDialog
            Dim FilNam As String
            ' Any other ObjTyp leaves the dialog with no filter set here.
            Select Case DatRec.ObjTyp
                Case "DOC"
                    fld.Filter = ExtFilters(DocFmtList)
                Case "SPR"
                    fld.Filter = ExtFilters(SprFmtList)
                Case "TBL"
                    fld.Filter = ExtFilters(TblFmtList)
            End Select
            FilNam = LnkFil.Text
            ' A stored relative name is resolved against the drawing's full name so the dialog
            ' opens at the actual file.
            If IsRelativeName(FilNam) Then FilNam = GetRelativeRev(FullName(ActEdt), LnkFil.Text)
            fld.FileName = FilNam
            If fld.ShowDialog = Windows.Forms.DialogResult.OK Then
                FilNam = fld.FileName
                ' The chosen file is stored relative or absolute according to the selected path
                ' button.
                If PthRel.Checked Then
                    LnkFil.Text = GetRelativePath(FullName(ActEdt), FilNam)
                Else
                    LnkFil.Text = FilNam
                End If
            End If
        End Using

    End Sub

    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim mRegValue As Boolean

        '   Store the update option in the registry
        '
        mRegValue = UpdLnk.Checked
        ' The value is saved on every close, including Cancel, and is read back by MainForm_Load.
        RegPutValue("ToolPac", ObjKey, "UpdLnk", mRegValue)
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim mRegValue As Boolean

        '   Restore the update option from the registry
        '
        mRegValue = RegGetValue("ToolPac", ObjKey, "UpdLnk", True)
        UpdLnk.Checked = mRegValue
        '
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        '
        '   Start a transaction
        '
        Using acTrans As Transaction = acDb.TransactionManager.StartTransaction
            '
            '   Polyline database access
            '
            Dim DocPrc As Entity = acTrans.GetObject(PrcOid, OpenMode.ForRead, False, True)
            DatRec = XDataFetch(DocPrc)
            Me.ObjTyp.Text = DocPrc.GetType.Name
            ' An unrecognised ObjTyp leaves LnkTyp empty.
            Select Case DatRec.ObjTyp
                Case "DOC"
                    LnkTyp.Text = "Document"
                Case "SPR"
                    LnkTyp.Text = "Spreadsheet"
                Case "TBL"
                    LnkTyp.Text = "Data Table"
            End Select
            LnkFil.Text = DatRec.FilNam
            ' The starting button follows the form of the stored name. No conversion happens here
            ' because IsInit is still True.
            If IsRelativeName(DatRec.FilNam) Then
                Me.PthRel.Checked = True
            Else
                Me.PthAbs.Checked = True
            End If
            LnkAre.Text = DatRec.AreNam
            Me.AreLim.Text = DatRec.AreLim
            LstDat.Text = DatRec.FilTim
            ObjLok.Checked = IIf(DatRec.ObjLok = "Y", True, False)
        End Using
        IsInit = False
    End Sub

    Private Sub PathTypeChanged(sender As Object, e As EventArgs) Handles PthAbs.CheckedChanged, PthRel.CheckedChanged
        If Not IsInit Then
            ' The text is converted only when its form disagrees with the checked button.
            ' Switching buttons raises CheckedChanged on both, so the second event finds the text
            ' already converted and does nothing.
            If PthAbs.Checked AndAlso IsRelativeName(LnkFil.Text) Then
                LnkFil.Text = GetRelativeRev(FullName(ActEdt), LnkFil.Text)
            ElseIf PthRel.Checked AndAlso Not IsRelativeName(LnkFil.Text) Then
                LnkFil.Text = GetRelativePath(FullName(ActEdt), LnkFil.Text)
            End If
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
