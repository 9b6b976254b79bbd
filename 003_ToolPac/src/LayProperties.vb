' Shows and edits the properties of the layer that holds an entity the user picks in the drawing.
' On load the form hides itself and prompts for a primary or nested entity, remembering the last
' mode in the registry. It then fills its controls from that entity's layer record and keeps the
' record's id and original upper-case name in fields. The colour button and the colour box's
' validation keep the swatch in step with the colour text, and the name box's validation rejects
' bad or already used names. Accept reopens the stored layer record for write and copies the
' controls back in one transaction, while Cancel closes without changes.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports _ACADOC = Autodesk.AutoCAD.ApplicationServices.Document
Imports acApp = Autodesk.AutoCAD.ApplicationServices
Imports acDbMgd = Autodesk.AutoCAD.DatabaseServices
Imports acApp2 = Autodesk.AutoCAD.ApplicationServices

Public Class LayProperties

    ''' <summary>
    ''' Id of the layer record being edited. Load sets it from the picked entity, and Accept reopens
    ''' it for write.
    ''' </summary>
    Dim LayOid As acDbMgd.ObjectId
    ''' <summary>
    ''' Upper-case layer name as loaded. The name check compares against it so that keeping the same
    ''' name, in any case, is not reported as an existing layer.
    ''' </summary>
    Dim OrgNam As String

    ''' <summary>
    ''' Registry key under which the pick mode is stored, and the help topic passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "LayTblPrp"

    ''' <summary>
    ''' Writes every control back to the stored layer record inside one transaction. Without the
    ''' Commit near the end, disposing the transaction would discard all the changes.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim actDb As acDbMgd.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using tr As acDbMgd.Transaction = actDb.TransactionManager.StartTransaction

            ' Read the layertable
            Dim layt As acDbMgd.LayerTable = actDb.LayerTableId.GetObject(acDbMgd.OpenMode.ForRead)

            ' Only this record is opened for write. The layer and linetype tables are only read.
            Dim ltr As acDbMgd.LayerTableRecord = tr.GetObject(LayOid, acDbMgd.OpenMode.ForWrite)

            'Name
            ltr.Name = LayNam.Text

            'Color
            If Not LayCol.Text.Contains(",") Then
                ' LayCol holds either an ACI index or "R,G,B". This is the same format that Load
                ' and ColSel write. Other text, an index outside 0 to 256 or a part that is no
                ' byte leaves the color unchanged.
                Dim AciVal As Short
                If Short.TryParse(LayCol.Text, AciVal) AndAlso AciVal >= 0 AndAlso AciVal <= 256 Then
                    ltr.Color = Color.FromColorIndex(ColorMethod.ByAci, AciVal)
                End If
            Else
                Dim cola() As String = LayCol.Text.Split(","c)
                Dim RedVal, GrnVal, BluVal As Byte
                If cola.Length = 3 AndAlso Byte.TryParse(cola(0), RedVal) AndAlso Byte.TryParse(cola(1), GrnVal) AndAlso Byte.TryParse(cola(2), BluVal) Then
                    ltr.Color = Color.FromRgb(RedVal, GrnVal, BluVal)
                End If
            End If

            'Linetype
            Dim actDbLt As acDbMgd.LinetypeTable = actDb.LinetypeTableId.GetObject(acDbMgd.OpenMode.ForRead)
            ' Looks the linetype up by the name shown in the list. Load fills that list only with
            ' names from the same table.
            ltr.LinetypeObjectId = tr.GetObject(actDbLt.Item(LayLtp.Text), acDbMgd.OpenMode.ForRead).ObjectId

            'Lineweight
            ltr.LineWeight = SupGenWeights.WeightIndex(LayLwt.Text)

            'Transparency
            Dim LayTrnVal As Integer
            ' Converts the percentage to an alpha byte, where 0 % is opaque (255). For example, 30
            ' gives 255 * 70 / 100 = 178.5, truncated to 178. Text that is not an integer from 0
            ' to 100 leaves the transparency unchanged.
            If Integer.TryParse(LayTrn.Text, LayTrnVal) AndAlso LayTrnVal >= 0 AndAlso LayTrnVal <= 100 Then
                Dim Trans As Byte = Math.Truncate(255 * (100 - LayTrnVal) / 100)
                ltr.Transparency = New Transparency(Trans)
            End If

            'Off
            ltr.IsOff = LayOff.Checked
            'Freeze
            If ltr.ObjectId <> actDb.Clayer Then
                ' The current layer keeps its frozen state. Load disables the Freeze box for it
                ' for the same reason.
                ltr.IsFrozen = LayFrz.Checked
            End If

            'Lock
            ltr.IsLocked = LayLok.Checked

            'Plot
            ltr.IsPlottable = LayPlt.Checked

            'Description
            ltr.Description = LayDes.Text

            tr.Commit()

        End Using

        ' Printed after the transaction has closed, whether or not anything changed.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Some changes may require the drawing to be regenerated !!!", True)

        Me.Close()

    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' Opens the AutoCAD colour dialog, preset with the colour now in the text box. On OK it writes
    ''' the choice back in the same index or R,G,B text that Accept parses.
    ''' </summary>
    Private Sub ColSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColSel.Click

        Dim ColDia As New Autodesk.AutoCAD.Windows.ColorDialog

        ColDia.Color = SupExtColorAcd.String2Color(LayCol.Text)
        ' Only the index and true-colour tabs are offered. A colour-book colour therefore cannot
        ' be picked here.
        ColDia.SetDialogTabs(Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.ACITab Or Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.TrueColorTab)

        If ColDia.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim lstu As String = ""
            If ColDia.Color.ColorMethod = ColorMethod.ByAci Then
                lstu = ColDia.Color.ColorIndex.ToString
            Else
                lstu = ColDia.Color.Red.ToString & "," & ColDia.Color.Green.ToString & "," & ColDia.Color.Blue.ToString
            End If
            LayCol.Text = lstu
            ' Updates the swatch directly, so it does not wait for the text box to be validated.
            ColSwt.BackColor = ColDia.Color.ColorValue
        End If

    End Sub
    Private Sub LayCol_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LayCol.Validating

        If SupExtStrings.IsValid(LayCol.Text) Then
            ' The swatch is only refreshed for valid text. Invalid text does not cancel
            ' validation: text that is no colour leaves the swatch as it is.
            Try
                ColSwt.BackColor = SupExtColorAcd.String2System(LayCol.Text)
            Catch ex As System.Exception
            End Try
        End If

    End Sub
    ''' <summary>
    ''' ValidateSymbolName throws for a name AutoCAD does not accept. The catch turns that into a
    ''' message and keeps focus in the box. For example, an original name "Walls" is stored as
    ''' "WALLS", so typing "walls" skips the existence check.
    ''' </summary>
    Private Sub LayNam_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LayNam.Validating

        ' Load makes the box read-only for layer 0 and dependent layers, so no check is needed
        ' then.
        If LayNam.ReadOnly Then Exit Sub

        Try
            acDbMgd.SymbolUtilityServices.ValidateSymbolName(LayNam.Text, False)
            If LayNam.Text.ToUpper <> OrgNam Then
                If GenOther.LayerExistsX(LayNam.Text) Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "Layer Name [" & LayNam.Text.ToUpper & "] Exists", True)
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Invalid Layer Name [" & LayNam.Text.ToUpper & "]", True)
            e.Cancel = True
        End Try


    End Sub

    ''' <summary>
    ''' The form is made fully transparent while the user picks on the command line, and Shown makes
    ''' it visible again. If nothing usable is picked, the form closes before it is shown.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Me.Opacity = 0.0
        SupGenSystem.DoEvents()

        LayLwt.Items.AddRange(SupGenWeights.WeightList(-1).ToArray)

        Dim SelOid As acDbMgd.ObjectId = acDbMgd.ObjectId.Null
        ' The last pick mode comes from the registry, defaulting to "Primary". Answering the other
        ' mode's keyword switches mode for this pick and stores it for next time.
        Dim SelOpt As String = CType(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SelOpt", "Primary"), String)

        Select Case SelOpt
            Case "Primary"

                Dim peo As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf & "Select Object or: [Nested]: ", "Nested")

                ' Pressing Enter returns a status that is neither OK nor Keyword. SelOid then
                ' stays null and the form closes.
                peo.AllowNone = True
                ' Objects on locked layers may be picked, so a locked layer's properties can still
                ' be opened.
                peo.AllowObjectOnLockedLayer = True

                Dim per As Autodesk.AutoCAD.EditorInput.PromptEntityResult

                per = SupExtEditor.ActEdt.GetEntity(peo)

                If per.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                    SelOid = per.ObjectId

                ElseIf per.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then

                    Dim npeo As New Autodesk.AutoCAD.EditorInput.PromptNestedEntityOptions(vbCrLf & "Select Nested Object:")
                    Dim nper As Autodesk.AutoCAD.EditorInput.PromptNestedEntityResult

                    nper = SupExtEditor.ActEdt.GetNestedEntity(npeo)

                    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SelOpt", "Nested")

                    SelOid = nper.ObjectId

                End If

            Case "Nested"

                Dim penpeo As New Autodesk.AutoCAD.EditorInput.PromptNestedEntityOptions(vbCrLf & "Select Nested Object or: [Primary]: ", "Primary")
                penpeo.AllowNone = True
                Dim penper As Autodesk.AutoCAD.EditorInput.PromptNestedEntityResult

                penper = SupExtEditor.ActEdt.GetNestedEntity(penpeo)

                If penper.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                    SelOid = penper.ObjectId

                ElseIf penper.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then

                    Dim peopeo As New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbCrLf & "Select Primary Object:")
                    peopeo.AllowNone = True
                    peopeo.AllowObjectOnLockedLayer = True
                    Dim peoper As Autodesk.AutoCAD.EditorInput.PromptEntityResult

                    peoper = SupExtEditor.ActEdt.GetEntity(peopeo)

                    SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SelOpt", "Primary")

                    SelOid = peoper.ObjectId

                End If


        End Select

        If SelOid.IsNull() = False Then

            ' Start the Transaction
            Dim actDb As acDbMgd.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            Using tr As acDbMgd.Transaction = actDb.TransactionManager.StartTransaction

                Dim ent As acDbMgd.Entity = tr.GetObject(SelOid, acDbMgd.OpenMode.ForRead)

                'Read the layertable
                Dim lid As acDbMgd.ObjectId = actDb.LayerTableId
                Dim layt As acDbMgd.LayerTable = lid.GetObject(acDbMgd.OpenMode.ForRead)

                'Read the layer record
                LayOid = ent.LayerId
                ' For a nested pick, this is the layer of the entity inside the block or xref, not
                ' of the block reference.
                Dim ltr As acDbMgd.LayerTableRecord = tr.GetObject(LayOid, acDbMgd.OpenMode.ForRead)


                'LayerID name
                LayNam.Text = ltr.Name

                If ltr.Color.ColorMethod = ColorMethod.ByAci Then
                    LayCol.Text = ltr.Color.ColorIndex.ToString
                Else
                    LayCol.Text = ltr.Color.Red.ToString & "," & ltr.Color.Green.ToString & "," & ltr.Color.Blue.ToString
                End If

                ColSwt.BackColor = ltr.Color.ColorValue

                ' Fill the Line Patterns with the available values

                lid = actDb.LinetypeTableId
                Dim lt As acDbMgd.LinetypeTable = lid.GetObject(acDbMgd.OpenMode.ForRead, False)

                ' Loop through each linetype in the table
                Dim ltId As acDbMgd.ObjectId
                ' Fills the linetype list with the names that may be assigned to this layer, and
                ' selects the one the layer uses now.
                For Each ltId In lt

                    Dim tbr As acDbMgd.LinetypeTableRecord = tr.GetObject(ltId, acDbMgd.OpenMode.ForRead, False)

                    Dim ValidLTyp As Boolean = True
                    ' A dependent linetype is listed only for a dependent layer from the same
                    ' xref. Non-dependent linetypes are always listed.
                    If tbr.IsDependent Then
                        If ltr.IsDependent Then
                            ' A dependent layer name has the form "Xref|Layer". Only linetypes
                            ' whose name starts with the same xref prefix are listed, so
                            ' "Site|Walls" keeps linetypes beginning with "Site|".
                            Dim ParentLayerName As String = ltr.Name.Substring(0, ltr.Name.IndexOf("|") + 1)
                            If Not tbr.Name.StartsWith(ParentLayerName) Then
                                ValidLTyp = False
                            End If
                        Else
                            ValidLTyp = False    ' And the Layer is NOT, dependent, then skip this dependent Linetype
                        End If
                    End If

                    If ValidLTyp Then
                        ' BYLAYER and BYBLOCK are table entries, but they are left out of the
                        ' list.
                        Select Case tbr.Name.ToUpper

                            Case "BYLAYER"
                                ' By definition, a Layer should NOT be set to "BYLAYER"

                            Case "BYBLOCK"
                                ' By definition, a Layer should NOT be set to "BYBLOCK"

                            Case Else
                                LayLtp.Items.Add(tbr.Name)
                                ' Check to see if this is the one that is set
                                If tbr.ObjectId = ltr.LinetypeObjectId Then
                                    LayLtp.Text = tbr.Name
                                End If
                        End Select
                    End If

                Next

                'Lineweight

                LayLwt.Text = SupGenWeights.WeightToString(ltr.LineWeight, -1, True).Replace("mm", "").Replace("""", "")

                'Transparency
                Dim LayTrnVal As Integer = 0
                If ltr.Transparency.IsByAlpha Then
                    ' Converts alpha back to a percentage. For example, alpha 178 gives 100 - 69.8
                    ' = 30.2, which CInt rounds to 30, the value Accept turned into 178. Layers
                    ' whose transparency is not set by alpha show 0.
                    LayTrnVal = CInt(100 - ((ltr.Transparency.Alpha / 255) * 100))
                End If
                LayTrn.Text = LayTrnVal.ToString

                'Description
                LayDes.Text = ltr.Description

                'Off
                LayOff.Checked = ltr.IsOff

                'Freeze
                LayFrz.Checked = ltr.IsFrozen
                ' The current layer's Freeze box is shown but cannot be changed, which matches the
                ' check in Accept.
                If ltr.ObjectId = actDb.Clayer Then
                    LayFrz.Enabled = False
                End If

                'Lock
                LayLok.Checked = ltr.IsLocked

                'Plot
                LayPlt.Checked = ltr.IsPlottable

                'Original Layer Name
                OrgNam = LayNam.Text.ToUpper

                'Restriction for Layer 0 and dependent Layers
                If ltr.IsDependent OrElse (ltr.Name = "0") Then LayNam.ReadOnly = True

                ' Focus starts on Cancel rather than on an editable field.
                Cancel.Focus()

            End Using
        Else
            Me.Close()
        End If


    End Sub
    Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        ' Brings back the form that Load made transparent, once it is actually on screen.
        Me.Opacity = 100.0
        SupGenSystem.DoEvents()

    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ' Opens help using the same key as the registry setting.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

End Class
