' A dialog that edits one layer's properties. On load it prompts for an entity, either a top-level
' pick or a nested pick, and remembers the last mode in the registry. It then fills the controls
' from that entity's layer, or closes if nothing was picked. Accept writes every control back to
' the layer record in one transaction, and Cancel only closes. LayOid and OrgNam are set during
' load and are read later by Accept and by the name check.
Imports System.ComponentModel

Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.Geometry
Imports Teigha.DatabaseServices

Imports ei = IntelliCAD.EditorInput
Imports aw = IntelliCAD.Windows

Public Class LayProperties

    ''' <summary>
    ''' Layer record of the picked entity; set in Load and opened for write in Accept.
    ''' </summary>
    Dim LayOid As ObjectId
    ''' <summary>
    ''' Upper-cased name at load time, so LayNam_Validating accepts the unchanged name, in any case,
    ''' without calling it a duplicate.
    ''' </summary>
    Dim OrgNam As String

    ''' <summary>
    ''' Registry subkey for the selection mode, and also the help topic key.
    ''' </summary>
    Dim ObjKey As String = "LayTblPrp"

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Keeps the form transparent while the command-line prompts run, so the user picks in the
        ' drawing before the dialog appears.
        Me.Opacity = 0
        DoEvents()

        ' The lineweight list is filled before the layer's weight is written into the box further
        ' down.
        LayLwt.Items.AddRange(WeightList(-1).ToArray())

        Dim EntOid As ObjectId = ObjectId.Null
        ' The stored mode decides which prompt comes first, defaulting to "Primary" when nothing
        ' is stored.
        Dim GetOpt As String = CStr(RegGetValue("ToolPac", ObjKey, "SelOpt", "Primary"))
        Select Case GetOpt
            Case "Primary"
                ' The "Nested" keyword switches to a nested pick for this run and stores that
                ' mode, so the next run starts with it.
                Dim SelOpt As New ei.PromptEntityOptions(vbCrLf & "Select Object or: [Nested]: ", "Nested")
                SelOpt.AllowNone = True
                SelOpt.AllowObjectOnLockedLayer = True
                Dim Res As ei.PromptEntityResult = ActEdt().GetEntity(SelOpt)
                If Res.Status = ei.PromptStatus.OK Then
                    EntOid = Res.ObjectId
                ElseIf Res.Status = ei.PromptStatus.Keyword Then
                    Dim NesOpt As New ei.PromptNestedEntityOptions(vbCrLf & "Select Nested Object:")
                    Dim NesRes As ei.PromptNestedEntityResult = ActEdt().GetNestedEntity(NesOpt)
                    RegPutValue("ToolPac", ObjKey, "SelOpt", "Nested")
                    EntOid = NesRes.ObjectId
                End If
            Case "Nested"
                ' Mirror of the primary branch: the "Primary" keyword falls back to a top-level
                ' pick and stores that mode.
                Dim SelOpt As New ei.PromptNestedEntityOptions(vbCrLf & "Select Nested Object or: [Primary]: ", "Primary")
                SelOpt.AllowNone = True
                Dim Res As ei.PromptEntityResult = ActEdt().GetNestedEntity(SelOpt)
                If Res.Status = ei.PromptStatus.OK Then
                    EntOid = Res.ObjectId
                ElseIf Res.Status = ei.PromptStatus.Keyword Then
                    Dim PriOpt As New ei.PromptEntityOptions(vbCrLf & "Select Primary Object:")
                    PriOpt.AllowNone = True
                    PriOpt.AllowObjectOnLockedLayer = True
                    Dim PriRes As ei.PromptEntityResult = ActEdt().GetEntity(PriOpt)
                    RegPutValue("ToolPac", ObjKey, "SelOpt", "Primary")
                    EntOid = PriRes.ObjectId
                End If
        End Select

        ' EntOid stays Null when the first prompt ends without a pick or a keyword, and then the
        ' dialog closes.
        If Not EntOid.IsNull Then

            Dim zDb As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            Using zTrans As Transaction = zDb.TransactionManager.StartTransaction

                Dim zEnt = CType(zTrans.GetObject(EntOid, OpenMode.ForRead), Entity)

                Dim zlToId As ObjectId = zDb.LayerTableId
                Dim zLayTbl = CType(zlToId.GetObject(OpenMode.ForRead), LayerTable)

                ' The entity only supplies its layer; a nested pick therefore shows the layer of
                ' the entity inside the block.
                LayOid = zEnt.LayerId
                Dim zLay = CType(zTrans.GetObject(LayOid, OpenMode.ForRead), LayerTableRecord)

                LayNam.Text = zLay.Name

                ' ACI colours show as an index and others as "r,g,b", the two formats Accept
                ' parses back.
                If zLay.Color.ColorMethod = ColorMethod.ByAci Then
                    LayCol.Text = zLay.Color.ColorIndex.ToString
                Else
                    LayCol.Text = zLay.Color.Red.ToString & "," & zLay.Color.Green.ToString & "," & zLay.Color.Blue.ToString
                End If
                ColSwt.BackColor = zLay.Color.ColorValue

                Dim LayLtpTbl As LinetypeTable = CType(zDb.LinetypeTableId.GetObject(OpenMode.ForRead, False), LinetypeTable)

                ' Dependent linetypes are listed only for a dependent layer with the same prefix
                ' before "|". For example, layer "Site|Walls" lists "Site|Dashed" but not
                ' "Other|Dashed". A non-dependent layer lists no dependent linetypes.
                For Each LtId As ObjectId In LayLtpTbl
                    Dim LtpMod As LinetypeTableRecord = CType(zTrans.GetObject(LtId, OpenMode.ForRead, False), LinetypeTableRecord)
                    Dim ShowLtp As Boolean = True
                    If LtpMod.IsDependent Then
                        If zLay.IsDependent Then
                            Dim prefv As String = zLay.Name.Substring(0, zLay.Name.IndexOf("|"))
                            If Not LtpMod.Name.StartsWith(prefv & "|") Then
                                ShowLtp = False
                            End If
                        Else
                            ShowLtp = False
                        End If
                    End If
                    If ShowLtp Then
                        Dim UprNam As String = LtpMod.Name.ToUpper
                        ' ByLayer and ByBlock are left out as choices for a layer.
                        If UprNam = "BYLAYER" OrElse UprNam = "BYBLOCK" Then Continue For
                        LayLtp.Items.Add(LtpMod.Name)
                        If LtpMod.ObjectId = zLay.LinetypeObjectId Then LayLtp.Text = LtpMod.Name
                    End If
                Next

                ' Strips the "mm" and inch-mark suffixes from the formatted weight.
                LayLwt.Text = WeightToString(CInt(zLay.LineWeight), -1, True).Replace("mm", "").Replace("""", "")

                Dim LayAlp As Integer = 0
                If zLay.Transparency.IsByAlpha Then
                    ' Converts alpha to a percentage of transparency. For example, alpha 127 gives
                    ' 100 - 49.8 = 50.2, shown as 50. A transparency that is not by alpha shows 0.
                    LayAlp = CInt(100 - zLay.Transparency.Alpha / 255 * 100)
                End If
                LayTrn.Text = LayAlp.ToString

                LayDes.Text = zLay.Description

                LayOff.Checked = zLay.IsOff
                LayFrz.Checked = zLay.IsFrozen
                ' The current layer cannot be frozen, so its checkbox is disabled.
                If zLay.ObjectId = zDb.Clayer Then
                    LayFrz.Enabled = False
                End If
                LayLok.Checked = zLay.IsLocked
                LayPlt.Checked = zLay.IsPlottable

                OrgNam = LayNam.Text.ToUpper
                ' Dependent layers and layer "0" keep their names. The read-only box also makes
                ' LayNam_Validating skip its checks.
                If zLay.IsDependent OrElse zLay.Name = "0" Then
                    LayNam.ReadOnly = True
                End If

                ' Focus starts on Cancel, so pressing Enter at once closes without changes.
                Cancel.Focus()

            End Using

        Else
            Me.Close()
        End If

    End Sub

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        With IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            Using zTrans = .TransactionManager.StartTransaction

                Dim LayTbl = CType(.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                ' Only the layer record is opened for write; the tables are only read.
                Dim Lay = CType(zTrans.GetObject(LayOid, OpenMode.ForWrite), LayerTableRecord)

                ' The name is not rechecked here; invalid or duplicate names are stopped earlier
                ' by LayNam_Validating.
                Lay.Name = LayNam.Text
                ' Text without a comma is an ACI index. "r,g,b" is a true color. Any other number
                ' of commas, or an index outside 0 to 256, leaves the color unchanged.
                If Not LayCol.Text.Contains(",") Then
                    Dim AciVal As Short
                    If Short.TryParse(LayCol.Text, AciVal) AndAlso AciVal >= 0 AndAlso AciVal <= 256 Then
                        Lay.Color = Color.FromColorIndex(ColorMethod.ByAci, AciVal)
                    End If
                Else
                    ' For example, "255,128,0" splits into three bytes and becomes a true colour,
                    ' while "300,0,0" fails Byte.TryParse.
                    Dim ColVal As String() = LayCol.Text.Split(CChar(","))
                    Dim RedVal, GrnVal, BluVal As Byte
                    If ColVal.Length = 3 AndAlso Byte.TryParse(ColVal(0), RedVal) AndAlso Byte.TryParse(ColVal(1), GrnVal) AndAlso Byte.TryParse(ColVal(2), BluVal) Then
                        Lay.Color = Color.FromRgb(RedVal, GrnVal, BluVal)
                    End If
                End If
                Dim LtpTbl As LinetypeTable = CType(.LinetypeTableId.GetObject(OpenMode.ForRead), LinetypeTable)
                ' The linetype is resolved by the name shown in the combo box through the linetype
                ' table.
                Lay.LinetypeObjectId = zTrans.GetObject(LtpTbl(LayLtp.Text), OpenMode.ForRead).ObjectId
                ' Converts the displayed weight text back to a lineweight value.
                Lay.LineWeight = CType(WeightIndex(LayLwt.Text), LineWeight)

                Dim TrnVal As Integer
                If Integer.TryParse(LayTrn.Text, TrnVal) AndAlso TrnVal >= 0 AndAlso TrnVal <= 100 Then
                    ' Inverse of the load formula. For example, 50% gives 255 * 50 / 100 = 127.5,
                    ' truncated to 127, which loads back as 50. Text that is not a number from 0
                    ' to 100 keeps the old transparency.
                    Dim TrnStn As Byte = CByte(Math.Truncate(255 * (100 - TrnVal) / 100))
                    Lay.Transparency = New Transparency(TrnStn)
                End If

                Lay.IsOff = LayOff.Checked
                ' Matches the disabled checkbox: the freeze state of the current layer is never
                ' written.
                If Lay.ObjectId <> .Clayer Then
                    Lay.IsFrozen = LayFrz.Checked
                End If
                Lay.IsLocked = LayLok.Checked
                Lay.IsPlottable = LayPlt.Checked

                Lay.Description = LayDes.Text

                ' All changes apply together here. An exception earlier leaves the transaction
                ' uncommitted, so none of them apply.
                zTrans.Commit()
            End Using

        End With

        EchoString(ActEdt(), "DS> Some changes may require the drawing to be regenerated !!!", True)

        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ColSel_Click(sender As Object, e As EventArgs) Handles ColSel.Click

        ' The dialog opens on the colour in the text box and offers only the index and true-colour
        ' tabs.
        Dim ColSel As New aw.ColorDialog
        ColSel.Color = String2Color(LayCol.Text)
        ColSel.SetDialogTabs(aw.ColorDialog.ColorTabs.IndexedColorTab Or aw.ColorDialog.ColorTabs.TrueColorTab)
        If ColSel.ShowDialog() = DialogResult.OK Then
            Dim ColStr As String = ""
            ' Writes the same text formats that Load produces and Accept parses.
            If ColSel.Color.ColorMethod = ColorMethod.ByAci Then
                ColStr = CStr(ColSel.Color.ColorIndex)
            Else
                ColStr = CStr(ColSel.Color.Red) & "," & CStr(ColSel.Color.Green) & "," & CStr(ColSel.Color.Blue)
            End If
            LayCol.Text = ColStr
            ColSwt.BackColor = ColSel.Color.ColorValue
        End If

    End Sub

    Private Sub LayCol_Validating(sender As Object, e As CancelEventArgs) Handles LayCol.Validating

        ' Only the swatch depends on this check. Invalid text is not rejected here: it leaves the
        ' swatch as it is, and OK then keeps the layer's colour.
        If IsValid(LayCol.Text) Then
            ' Conversion errors are swallowed, so leaving the box never raises.
            Try
                ColSwt.BackColor = String2System(LayCol.Text)
            Catch ex As System.Exception
            End Try
        End If

    End Sub

    Private Sub LayNam_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles LayNam.Validating

        ' Read-only names, such as dependent layers and layer "0", are not checked.
        If Not LayNam.ReadOnly Then

            Try
                ' Throws for a name that is not a valid symbol name, which the Catch below
                ' reports.
                SymbolUtilityServices.ValidateSymbolName(LayNam.Text, False)
                ' Comparing against OrgNam lets a case-only rename of the same layer pass, while
                ' any other existing name is rejected.
                If Not LayNam.Text.ToUpper = OrgNam AndAlso LayerExistsX(LayNam.Text) Then
                    EchoString(ActEdt(), "Layer Name [" & LayNam.Text.ToUpper & "] Exists", True)
                    ' Cancelling keeps focus in the name box until the name is valid.
                    e.Cancel = True
                End If
            Catch ex As System.Exception
                EchoString(ActEdt(), "Invalid Layer Name [" & LayNam.Text.ToUpper & "]", True)
                e.Cancel = True
            End Try

        End If

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Makes the dialog visible only after Load has filled the controls.
        Me.Opacity = 100
        DoEvents()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Uses the same key as the registry settings to pick the help topic.
        ShowHelp(ActEdt(), ObjKey)
    End Sub

End Class
