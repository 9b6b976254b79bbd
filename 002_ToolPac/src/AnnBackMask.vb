' Sets or clears the text background mask on selected dimensions, MText, multileaders and
' multiline block attributes. ObjSel_Click fills OidLst and lists the tags of the multiline
' attributes it finds. Accept_Click then applies the form's settings to every object in OidLst
' inside one transaction, refreshes fields on the attributes it changed, and regenerates.
' BakCol.Tag holds the numeric colour value that Accept converts. IsInit holds back the
' enable/disable handlers until Load has restored the saved settings, which FormClosing writes
' back.
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput

Public Class AnnBackMask
#Region "Fields"
    ''' <summary>
    ''' Stays True while Load assigns the saved values, so the CheckedChanged handlers those
    ''' assignments fire do nothing; Load then clears it and runs both handlers once.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Ids from the last successful selection; while it is empty, Accept only shows a warning.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Names the settings section used on load and close, and the help topic.
    ''' </summary>
    Private ObjKey As String = "AnnBakMsk"
#End Region
#Region "Handlers"
    ''' <summary>
    ''' Works through OidLst by entity type inside one transaction, committing only after the whole
    ''' loop.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If OidLst.Count > 0 Then
            Dim ExtLst As New List(Of Long) ' List of Entities Extents Changed (needs update)
            ' Worked example: typing 3 in BakCol stores "-3" in its Tag, which becomes the Long -3
            ' here and is converted once for all objects.
            Dim ActClr As Teigha.Colors.Color = Value2Color(CType(BakCol.Tag, Long))
            Using Trans As Teigha.DatabaseServices.Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
                ProgressInit(ActEdt(), "Processing: ", OidLst.Count)
                For Each ObjC As ObjectId In OidLst
                    Dim Ent As Entity = CType(Trans.GetObject(ObjC, OpenMode.ForWrite, False), Entity)
                    If TypeOf Ent Is BlockReference Then
                        For Each OID As ObjectId In CType(Ent, BlockReference).AttributeCollection
                            ' Erased attribute ids can still be listed in the collection, and
                            ' opening one would throw.
                            If OID.IsErased Then Continue For 'Must check here
                            Dim AR As AttributeReference = CType(OID.GetObject(OpenMode.ForWrite), AttributeReference)
                            If AR.IsMTextAttribute Then
                                ' Only attributes whose tag is still highlighted in TagLst are
                                ' changed; all other attributes keep their current mask.
                                If TagLst.SelectedItems.Contains(AR.Tag) Then
                                    ' The attribute's MText is edited through a local and assigned
                                    ' back below, so the settings take effect through that
                                    ' assignment.
                                    Dim TempMtext As Object = AR.MTextAttribute
                                    If BakMsk.Checked Then
                                        Dim UseB As Boolean = True
                                        ' With IgnBlk checked, an attribute with empty text is
                                        ' skipped, and any mask it already has is kept.
                                        If AR.TextString.Length = 0 AndAlso IgnBlk.Checked Then UseB = False
                                        If UseB Then
                                            TempMtext.BackgroundFill = True
                                            TempMtext.BackgroundFillColor = ActClr
                                            ' Non-numeric offset text makes CDbl throw, and the
                                            ' transaction is then disposed without Commit, so none
                                            ' of the edits are kept.
                                            TempMtext.BackgroundScaleFactor = CDbl(OfsFac.Text)
                                            TempMtext.UseBackgroundColor = UseBak.Checked
                                        End If
                                    Else
                                        TempMtext.BackgroundFill = False
                                    End If
                                    AR.MTextAttribute = CType(TempMtext, MText)
                                    ' The field stored under ACAD_FIELD/TEXT in the attribute's
                                    ' extension dictionary has its code set again wrapped in %<
                                    ' >%. The same wrapped code is written as the text, and the
                                    ' field is evaluated so the attribute shows a value after the
                                    ' MText assignment.
                                    If AR.HasFields Then
                                        Dim XDictV As DBDictionary = CType(Trans.GetObject(AR.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                                        Dim FLstV As DBDictionary = CType(Trans.GetObject(XDictV.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
                                        Dim FldV As Field = CType(Trans.GetObject(FLstV.GetAt("TEXT"), OpenMode.ForWrite), Field)
                                        Dim ActCode As String = FldV.GetFieldCode()
                                        FldV.SetFieldCode("%<" & ActCode & ">%") : AR.TextString = "%<" & ActCode & ">%" : FldV.Evaluate()
                                    End If
                                    ' Handles are queued here and updated only after the commit;
                                    ' dimensions, MText and leaders are never queued.
                                    ExtLst.Add(AR.ObjectId.Handle.Value)
                                End If
                            End If
                        Next
                    ElseIf TypeOf Ent Is Dimension Then
                        ' Dimensions take no offset factor; only the fill mode and, for mode 2,
                        ' the fill colour are set.
                        With CType(Ent, Dimension)
                            If BakMsk.Checked Then
                                If UseBak.Checked Then
                                    .Dimtfill = 1 'Uses the drawing background color for the Dimension TEXT background fill
                                Else
                                    .Dimtfill = 2 'Uses the color specifies in .Dimtfillclr for the Dimension TEXT background fill
                                    .Dimtfillclr = ActClr
                                End If
                            Else
                                .Dimtfill = 0 'Disables the Dimension TEXT background fill
                            End If
                        End With
                    ElseIf TypeOf Ent Is MText Then
                        With CType(Ent, MText)
                            If BakMsk.Checked Then
                                .BackgroundFill = True
                                .BackgroundFillColor = ActClr
                                .BackgroundScaleFactor = CDbl(OfsFac.Text)
                                .UseBackgroundColor = UseBak.Checked
                            Else
                                .BackgroundFill = False
                            End If
                        End With
                    ElseIf TypeOf Ent Is MLeader Then
                        With CType(Ent, MLeader)
                            ' The leader's MText is changed on a local and assigned back, the same
                            ' way as the attribute text.
                            Dim TemMText As MText = .MText
                            If BakMsk.Checked Then
                                TemMText.BackgroundFill = True
                                TemMText.BackgroundFillColor = ActClr
                                TemMText.BackgroundScaleFactor = CDbl(OfsFac.Text)
                                TemMText.UseBackgroundColor = UseBak.Checked
                            Else
                                TemMText.BackgroundFill = False
                            End If
                            .MText = TemMText
                        End With
                    End If
                    ProgressBump(ActEdt())
                Next ObjC
                ProgressStop(ActEdt())
                Trans.Commit()
            End Using
            ' Runs after Commit, so the field updates and the regen see the saved changes; they
            ' are skipped when no attribute was touched.
            If ExtLst.Count > 0 Then
                For Each Lngl As Long In ExtLst : ObjFieldUpdateX(Lngl) : Next Lngl 'Updates fields acting on modified objects
                ActEdt.Regen()
            End If
            ' Closing raises FormClosing, which saves the current settings.
            Close()
        Else : MsgBox("No Objects Selected !", MsgBoxStyle.Exclamation, Text) : End If
    End Sub
    ''' <summary>
    ''' Text with no comma that is numeric is read as a colour index and stored negated, so "7"
    ''' becomes "-7". Anything else, such as "255,0,0", goes through String2Index.
    ''' </summary>
    Private Sub BakCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakCol.TextChanged
        If Not BakCol.Text.Contains(",") AndAlso IsNumeric(BakCol.Text) Then
            BakCol.Tag = Format(-CInt(BakCol.Text), "0")
        Else
            BakCol.Tag = String2Index(BakCol.Text)
        End If
        BakSwt.BackColor = Value2System(CType(BakCol.Tag, Long))
        ' Keeps the real swatch colour so the disable handlers can grey the swatch and later
        ' restore it.
        BakSwt.Tag = BakSwt.BackColor
    End Sub
    ''' <summary>
    ''' Turns the mask controls on or off as a group. The swatch shows its stored colour or the form
    ''' background.
    ''' </summary>
    Private Sub BakMsk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakMsk.CheckedChanged
        If Not IsInit Then
            OfsFac.Enabled = BakMsk.Checked : UseBak.Enabled = BakMsk.Checked
            BakCol.Enabled = BakMsk.Checked : BakSwt.Enabled = BakMsk.Checked
            BakSel.Enabled = BakMsk.Checked
            BakSwt.BackColor = CType(IIf(BakMsk.Checked, BakSwt.Tag, BackColor), System.Drawing.Color)
            ' Narrows the colour controls again, because they also depend on UseBak.
            UseBak_CheckedChanged(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' An ACI pick is written as its index and a true colour as "r,g,b". Setting BakCol.Text fires
    ''' TextChanged, which updates the Tag and swatch. A cancelled dialog changes nothing.
    ''' </summary>
    Private Sub BakSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakSel.Click
        Dim cDlg As New IntelliCAD.Windows.ColorDialog
        With cDlg
            .SetDialogTabs(IntelliCAD.Windows.ColorDialog.ColorTabs.ACITab Or IntelliCAD.Windows.ColorDialog.ColorTabs.TrueColorTab)
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim RetStr As String = ""
                If .Color.ColorMethod = ColorMethod.ByAci Then
                    RetStr = .Color.ColorIndex.ToString
                Else
                    RetStr = .Color.Red.ToString & "," & .Color.Green.ToString & "," & .Color.Blue.ToString
                End If
                BakCol.Text = RetStr
            End If
        End With
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub
    ''' <summary>
    ''' Runs for both Accept and Cancel, so the settings are saved however the form closes.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RegPutValue("ToolPac", ObjKey, "BakMsk", BakMsk.Checked)
        RegPutValue("ToolPac", ObjKey, "OfsFac", OfsFac.Text)
        RegPutValue("ToolPac", ObjKey, "UseBak", UseBak.Checked)
        RegPutValue("ToolPac", ObjKey, "BakCol", BakCol.Text)
        RegPutValue("ToolPac", ObjKey, "IgnBlk", IgnBlk.Checked)
    End Sub

    ''' <summary>
    ''' Defaults are: mask on, factor 1.2, drawing background on, colour 1, blanks not ignored.
    ''' Setting BakCol.Text here also fills its Tag through TextChanged.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        BakMsk.Checked = CType(RegGetValue("ToolPac", ObjKey, "BakMsk", True), Boolean)
        OfsFac.Text = CType(RegGetValue("ToolPac", ObjKey, "OfsFac", "1.2"), String)
        UseBak.Checked = CType(RegGetValue("ToolPac", ObjKey, "UseBak", True), Boolean)
        BakCol.Text = CType(RegGetValue("ToolPac", ObjKey, "BakCol", "1"), String)
        IgnBlk.Checked = CType(RegGetValue("ToolPac", ObjKey, "IgnBlk", False), Boolean)
        IsInit = False : BakMsk_CheckedChanged(Nothing, Nothing) : UseBak_CheckedChanged(Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' Hides the form while the user picks objects, filtered by DXF type name to dimensions,
    ''' inserts, MText and multileaders.
    ''' </summary>
    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        FormHide(ActEdt, Me, False)
        Dim MyFlt(0) As TypedValue : Dim FltStr As String = "DIMENSION,INSERT,MTEXT,MULTILEADER"
        MyFlt.SetValue(New TypedValue(CType(DxfCode.Start, Integer), FltStr), 0)
        Dim SftE As New SelectionFilter(MyFlt) : Dim SelR As PromptSelectionResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.GetSelection(SftE)
        If SelR.Status = PromptStatus.OK Then
            ' A new selection replaces the previous ids and tag list. A cancelled one leaves them,
            ' and the counter and Accept are still refreshed below.
            TagLst.Items.Clear() : OidLst = New List(Of ObjectId)(SelR.Value.GetObjectIds())
            ' Read-only transaction that is never committed; it lets ObjectId.GetObject open the
            ' entities.
            Using ActDbs.TransactionManager.StartTransaction()
                ProgressInit(ActEdt(), "Evaluating: ", OidLst.Count)
                For Each ObjC As ObjectId In OidLst
                    Dim Ent As Entity = CType(ObjC.GetObject(OpenMode.ForRead, False), Entity)
                    If TypeOf Ent Is BlockReference Then
                        Dim AttList As AttributeCollection = CType(Ent, BlockReference).AttributeCollection
                        For Each OID As ObjectId In AttList
                            If OID.IsErased Then Continue For 'Must check here
                            Dim AR As AttributeReference = CType(OID.GetObject(OpenMode.ForRead), AttributeReference)
                            ' Each tag is listed once, however many blocks carry it.
                            If AR.IsMTextAttribute AndAlso Not TagLst.Items.Contains(AR.Tag) Then TagLst.Items.Add(AR.Tag)
                        Next
                    End If
                    ProgressBump(ActEdt())
                Next ObjC
                ProgressStop(ActEdt())
            End Using
            ' Every found tag starts selected, so Accept changes all multiline attributes unless
            ' the user deselects some.
            If TagLst.Items.Count > 0 Then TagSel_Click(Nothing, Nothing)
        End If
        ObjRes.Text = "(" + Format(OidLst.Count, "") + ") Objects Selected"
        Accept.Enabled = OidLst.Count > 0
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TagClr_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TagClr.Click
        SelectNone(TagLst)
    End Sub
    Private Sub TagSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TagSel.Click
        SelectAll(TagLst)
    End Sub
    ''' <summary>
    ''' Colour controls are enabled only when the mask is on and the drawing background colour is
    ''' not used.
    ''' </summary>
    Private Sub UseBak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseBak.CheckedChanged
        If Not IsInit Then
            Dim UseClr As Boolean = BakMsk.Checked AndAlso Not UseBak.Checked
            BakCol.Enabled = UseClr : BakSwt.Enabled = UseClr
            BakSel.Enabled = UseClr : BakSwt.BackColor = CType(IIf(UseClr, BakSwt.Tag, BackColor), System.Drawing.Color)
        End If
    End Sub
#End Region
End Class
