' A dialog lets the user pick a drawing object, then shows and edits the properties of that
' object's layer. On load, the form prompts for a primary or nested object, using the mode stored
' in the registry. It then fills the controls from the layer record and remembers the layer's
' ObjectId and its original upper-case name. Validating handlers check the name and colour text as
' the user edits. OK reopens the same layer for write, parses each control back into a layer
' property and commits everything in one transaction.
Imports System.ComponentModel
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Colors
Imports Bricscad.Windows

Public Class LayProperties

    ''' <summary>
    ''' Set in MainForm_Load from the picked entity's layer; Accept_Click writes to this record, so
    ''' OK is only meaningful after a successful load.
    ''' </summary>
    Private LayOid As ObjectId
    ''' <summary>
    ''' Upper-case layer name as loaded, so renaming to the same name, or changing only its case, is
    ''' not reported as a duplicate.
    ''' </summary>
    Private OrgNam As String
    ''' <summary>
    ''' Serves both as the registry key for the remembered selection mode and as the help topic.
    ''' </summary>
    Private ObjKey As String = "LayTblPrp"

    Private Sub Accept_Click(sender As Object, e As EventArgs) _
    Handles Accept.Click

        Dim AcCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using Tx As Transaction = AcCurDb.TransactionManager.StartTransaction

            Dim LayTbl As LayerTable = DirectCast(AcCurDb.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            ' Only the layer record is opened for write; none of the assignments below persist
            ' unless Commit is reached.
            Dim LayTbr As LayerTableRecord = DirectCast(Tx.GetObject(LayOid, OpenMode.ForWrite), LayerTableRecord)

            LayTbr.Name = LayNam.Text

            ' Colour text is either one ACI index or "r,g,b". Any other comma count, text that is
            ' not a number, an index outside 0–256 or a component outside 0–255 leaves the layer
            ' colour unchanged.
            If Not LayCol.Text.Contains(",") Then
                Dim AciVal As Short
                If Short.TryParse(LayCol.Text, AciVal) AndAlso AciVal >= 0 AndAlso AciVal <= 256 Then LayTbr.Color = Color.FromColorIndex(ColorMethod.ByAci, AciVal)
            Else
                Dim Rgb() As String = LayCol.Text.Split(","c)
                Dim RedVal, GrnVal, BluVal As Byte
                If Rgb.Length = 3 AndAlso Byte.TryParse(Rgb(0), RedVal) AndAlso Byte.TryParse(Rgb(1), GrnVal) AndAlso Byte.TryParse(Rgb(2), BluVal) Then
                    LayTbr.Color = Color.FromRgb(RedVal, GrnVal, BluVal)
                End If
            End If

            Dim LtpTbl As LinetypeTable = DirectCast(AcCurDb.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
            LayTbr.LinetypeObjectId = Tx.GetObject(LtpTbl(LayLtp.Text), OpenMode.ForRead).ObjectId
            ' The lineweight text is mapped through the weights helper to an index, which is then
            ' cast to the LineWeight enumeration.
            LayTbr.LineWeight = CType(SupGenWeights.WeightIndex(LayLwt.Text), LineWeight)

            Dim AlpVal As Integer
            ' Percent transparency becomes an alpha byte. For example, 30 gives 255*70/100 =
            ' 178.5, truncated to 178. Load turns 178 back into 30. Text that is not a number from
            ' 0 to 100 leaves the transparency unchanged.
            If Integer.TryParse(LayTrn.Text, AlpVal) AndAlso AlpVal >= 0 AndAlso AlpVal <= 100 Then
                Dim iTrn As Byte = CByte(Math.Truncate(255 * (100 - AlpVal) / 100))
                LayTbr.Transparency = New Transparency(iTrn)
            End If

            LayTbr.IsOff = LayOff.Checked
            ' The current layer cannot be frozen, so its frozen state is never written; Load also
            ' disables that checkbox.
            If LayTbr.ObjectId <> AcCurDb.Clayer Then LayTbr.IsFrozen = LayFrz.Checked
            LayTbr.IsLocked = LayLok.Checked
            LayTbr.IsPlottable = LayPlt.Checked

            LayTbr.Description = LayDes.Text
            Tx.Commit()

        End Using

        ' The message is echoed only after the commit, and the form then closes.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Some changes may require the drawing to be regenerated !!!", True)
        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) _
    Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub ColSel_Click(sender As Object, e As EventArgs) _
    Handles ColSel.Click

        Dim ColDlg As New ColorDialog

        ' The dialog opens on the colour currently typed, so the user starts from the existing
        ' value.
        ColDlg.Color = SupExtColorAcd.String2Color(LayCol.Text)
        ColDlg.SetDialogTabs(ColorDialog.ColorTabs.ACITab Or ColorDialog.ColorTabs.TrueColorTab)

        If ColDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim Col As String = ""
            ' The choice is written back in the same text form Load produces, either an ACI index
            ' or "r,g,b", so Accept_Click can parse it.
            If ColDlg.Color.ColorMethod = ColorMethod.ByAci Then
                Col = ColDlg.Color.ColorIndex.ToString
            Else
                Col = ColDlg.Color.Red.ToString + "," + ColDlg.Color.Green.ToString + "," + ColDlg.Color.Blue.ToString
            End If
            LayCol.Text = Col
            ' The swatch is updated directly, because setting the text here does not by itself run
            ' the Validating handler.
            ColSwt.BackColor = ColDlg.Color.ColorValue

        End If

    End Sub

    Private Sub LayCol_Validating(sender As Object, e As CancelEventArgs) _
    Handles LayCol.Validating

        ' Text that is no colour leaves the swatch as it is, and OK then keeps the layer's colour.
        If SupExtStrings.IsValid(LayCol.Text) Then
            ' A conversion failure is swallowed, leaving the swatch showing the previous colour.
            Try
                ColSwt.BackColor = SupExtColorAcd.String2System(LayCol.Text)
            Catch ex As System.Exception
            End Try
        End If

    End Sub

    Private Sub LayNam_Validating(sender As Object, e As CancelEventArgs) _
    Handles LayNam.Validating

        ' Read-only names (layer "0" and xref-dependent layers) skip all validation.
        If Not LayNam.ReadOnly Then

            Try
                ' Throws for a name that breaks symbol naming rules; the catch below reports it
                ' and keeps focus in the box.
                SymbolUtilityServices.ValidateSymbolName(LayNam.Text, False)

                ' The duplicate check compares upper-case text, so "walls" and "WALLS" count as
                ' the same layer.
                If LayNam.Text.ToUpper <> OrgNam _
                AndAlso GenOther.LayerExistsX(LayNam.Text) Then

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "Layer Name [" + LayNam.Text.ToUpper + "] Exists", True)
                    e.Cancel = True

                End If

            Catch ex As System.Exception

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "Invalid Layer Name [" + LayNam.Text.ToUpper + "]", True)
                e.Cancel = True

            End Try

        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) _
    Handles MyBase.Load

        ' The form stays invisible while the user picks in the drawing; DoEvents lets the hidden
        ' state take effect before prompting starts.
        Me.Opacity = 0.0
        SupGenSystem.DoEvents()

        ' Comboboxes treatment

        LayLwt.Items.AddRange(SupGenWeights.WeightList(-1).ToArray)

        ' Check selection option

        Dim ObjOid As ObjectId = ObjectId.Null
        ' The mode defaults to "Primary". A stored value matching neither case leaves ObjOid null,
        ' so the form closes.
        Dim OptSel As String = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SelOpt", "Primary"))

        Select Case OptSel

            Case "Primary"

                ' AllowNone lets Enter end the prompt with no pick, which also leaves ObjOid null
                ' and closes the form.
                Dim PrompEntity As New PromptEntityOptions(vbCrLf + "Select Object or: [Nested]: ", "Nested")

                PrompEntity.AllowNone = True
                PrompEntity.AllowObjectOnLockedLayer = True
                Dim ResTxt As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PrompEntity)

                If ResTxt.Status = PromptStatus.OK Then

                    ObjOid = ResTxt.ObjectId

                ElseIf ResTxt.Status = PromptStatus.Keyword Then

                    Dim PrompNestedEntity As New PromptNestedEntityOptions(vbCrLf + "Select Nested Object:")
                    Dim EntNesRes As PromptNestedEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PrompNestedEntity)
                    ' Choosing the keyword switches the remembered mode, so the next run starts
                    ' with nested selection.
                    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SelOpt", "Nested")
                    ObjOid = EntNesRes.ObjectId

                End If

            ' This branch mirrors the primary one: the "Primary" keyword falls back to a normal
            ' pick and stores "Primary" for later runs.
            Case "Nested"

                Dim PrompNestedEntity As New PromptNestedEntityOptions(vbCrLf + "Select Nested Object or: [Primary]: ", "Primary")

                PrompNestedEntity.AllowNone = True
                Dim EntNesRes As PromptEntityResult = SupExtEditor.ActEdt.GetNestedEntity(PrompNestedEntity)

                If EntNesRes.Status = PromptStatus.OK Then

                    ObjOid = EntNesRes.ObjectId

                ElseIf EntNesRes.Status = PromptStatus.Keyword Then

                    Dim PrompEntity As New PromptEntityOptions(vbCrLf + "Select Primary Object:")

                    PrompEntity.AllowNone = True
                    PrompEntity.AllowObjectOnLockedLayer = True
                    Dim ResTxt As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PrompEntity)
                    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SelOpt", "Primary")
                    ObjOid = ResTxt.ObjectId

                End If

        End Select

        If Not ObjOid.IsNull Then

            Dim AcCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database

            Using Tx As Transaction = AcCurDb.TransactionManager.StartTransaction

                Dim Tbr As Entity = DirectCast(Tx.GetObject(ObjOid, OpenMode.ForRead), Entity)
                Dim LayTbl As LayerTable = DirectCast(AcCurDb.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                Dim LayTbr As LayerTableRecord
                ' The layer id is kept in a field so Accept_Click can reopen the same record for
                ' write.
                LayOid = Tbr.LayerId
                LayTbr = DirectCast(Tx.GetObject(LayOid, OpenMode.ForRead), LayerTableRecord)

                LayNam.Text = LayTbr.Name
                ' The colour text uses the format Accept_Click parses: the index for ACI colours,
                ' otherwise the RGB components joined by commas.
                If LayTbr.Color.ColorMethod = ColorMethod.ByAci Then
                    LayCol.Text = LayTbr.Color.ColorIndex.ToString
                Else
                    LayCol.Text = LayTbr.Color.Red.ToString + "," + LayTbr.Color.Green.ToString + "," + LayTbr.Color.Blue.ToString
                End If
                ColSwt.BackColor = LayTbr.Color.ColorValue

                Dim LtpTbl As LinetypeTable = DirectCast(AcCurDb.LinetypeTableId.GetObject(OpenMode.ForRead, False), LinetypeTable)

                For Each LtpOid As ObjectId In LtpTbl
                    Dim LtpTbr As LinetypeTableRecord = DirectCast(Tx.GetObject(LtpOid, OpenMode.ForRead, False), LinetypeTableRecord)
                    Dim Ok As Boolean = True
                    ' Xref-dependent linetypes are offered only for a dependent layer, and only
                    ' when their name starts with the layer's xref prefix and bar. For example, layer
                    ' "Site|Walls" keeps "Site|DASHED" but not "Site2|DASHED".
                    If LtpTbr.IsDependent Then
                        If LayTbr.IsDependent Then
                            ' A dependent layer's name contains a bar, and the part before it is
                            ' the xref prefix used for matching.
                            Dim BasNam As String = LayTbr.Name.Substring(0, LayTbr.Name.IndexOf("|"))
                            If Not LtpTbr.Name.StartsWith(BasNam & "|") Then Ok = False
                        Else
                            Ok = False
                        End If
                    End If

                    If Ok Then
                        Select Case LtpTbr.Name.ToUpper
                            ' BYLAYER and BYBLOCK are left out because they are not valid
                            ' linetypes for a layer itself.
                            Case "BYLAYER", "BYBLOCK"
                            Case Else
                                LayLtp.Items.Add(LtpTbr.Name)
                                If LtpTbr.ObjectId = LayTbr.LinetypeObjectId Then LayLtp.Text = LtpTbr.Name
                        End Select
                    End If
                Next

                ' The "mm" and double-quote unit marks are stripped from the weight string, so the
                ' box shows only the number.
                LayLwt.Text = SupGenWeights.WeightToString(CInt(LayTbr.LineWeight), -1, True).Replace("mm", "").Replace("""", "")

                Dim AlpVal As Integer = 0
                ' The conversion rounds back to whole percent; for example, alpha 178 gives 100 -
                ' 69.8 = 30.2, shown as 30. A transparency that is not by alpha is shown as 0.
                If LayTbr.Transparency.IsByAlpha Then AlpVal = CInt(100 - (LayTbr.Transparency.Alpha / 255 * 100))
                LayTrn.Text = AlpVal.ToString

                LayDes.Text = LayTbr.Description
                LayOff.Checked = LayTbr.IsOff
                LayFrz.Checked = LayTbr.IsFrozen
                If LayTbr.ObjectId = AcCurDb.Clayer Then LayFrz.Enabled = False
                LayLok.Checked = LayTbr.IsLocked
                LayPlt.Checked = LayTbr.IsPlottable
                ' Captured after the name is loaded, for the duplicate test in LayNam_Validating.
                OrgNam = LayNam.Text.ToUpper
                ' Layer "0" and xref-dependent layers cannot be renamed, so the name box is
                ' locked.
                If LayTbr.IsDependent OrElse LayTbr.Name = "0" Then
                    LayNam.ReadOnly = True
                End If
                ' Focus starts on Cancel, so pressing Enter right away does not apply changes.
                Cancel.Focus()

            End Using

        Else

            ' With nothing picked, the form closes before it is ever shown.
            Me.Close()

        End If

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) _
    Handles MyBase.Shown

        ' The form becomes visible only once loading and prompting have finished.
        Me.Opacity = 100
        SupGenSystem.DoEvents()

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) _
    Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

End Class
