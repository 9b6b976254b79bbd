' Applies or removes a background mask on selected annotation objects in the active drawing:
' dimensions, MText, multileaders and the MText attributes of block references. ObjSel_Click asks
' for objects through a type filter, keeps their ids in OidLst and fills TagLst with the distinct
' MText attribute tags it finds, all preselected. Accept_Click then edits every stored object
' inside one write transaction, limiting attributes to the tags still selected, and afterwards
' passes the recorded attribute handles to ObjFieldUpdateX and regenerates. Settings come from the
' registry on load and go back on closing, and IsInit keeps the enable-state handlers idle until
' loading has finished.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Form state is held in three fields: IsInit stays True until MainForm_Load finishes, ObjKey names
''' both the registry section and the help topic, and OidLst holds the ids from the last accepted
''' selection for Accept_Click.
''' </summary>
Public Class AnnBackMask
    '
    ' initialization - first activation flags
    Dim IsInit As Boolean = True
    '
    ' this object's history key
    Dim ObjKey As String = "AnnBakMsk"
    '
    ' class objects
    Dim OidLst As New List(Of ObjectId)
    '
    ' OK - selection complete
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        '
        ' must have objects
        If OidLst.Count > 0 Then
            '
            Dim AttObj As Object
            '
            ' update list
            Dim RecLst As List(Of Long) = New List(Of Long)
            '
            ' active color selection
            Dim AcdClr As Color = GenOther.Value2Color(BakCol.Tag)
            '
            ' active database document
            Dim MyDwg As Database = DocumentManager.MdiActiveDocument.Database
            '
            ' start transaction
            Using MyTrs As Transaction = MyDwg.TransactionManager.StartTransaction()
                '
                ' init counter
                ProgressInit(ActEdt, "Processing: ", OidLst.Count)
                '
                ' main processing loop
                For Each ObjOid As ObjectId In OidLst
                    '
                    ' read object
                    Dim ObjTyp As Entity = MyTrs.GetObject(ObjOid, OpenMode.ForWrite, False)
                    '
                    ' entity selected - object collection
                    If TypeOf ObjTyp Is BlockReference Then
                        '
                        ' block reference read
                        Dim BlkEnt As BlockReference = ObjTyp
                        '
                        ' attribute collection
                        Dim AttCol As AttributeCollection = BlkEnt.AttributeCollection
                        '
                        ' main attribute loop
                        For Each AttRef As ObjectId In AttCol
                            '
                            If Not AttRef.IsErased Then
                                '
                                ' read attribute reference object
                                Dim AttOid As AttributeReference = AttRef.GetObject(OpenMode.ForWrite)
                                '
                                ' must have mtext attribute content, matching tag 
                                If AttOid.IsMTextAttribute Then
                                    ' Only attributes whose tag is still selected in TagLst are
                                    ' changed; if TagClr empties the selection, block references
                                    ' pass through untouched but still advance the progress
                                    ' counter.
                                    If TagLst.SelectedItems.Contains(AttOid.Tag) Then
                                        '
                                        ' get attribute text content as mtext
                                        AttObj = AttOid.MTextAttribute
                                        '
                                        ' enable mask and color
                                        If BakMsk.Checked = True Then
                                            '
                                            ' default
                                            Dim BakFil As Boolean = True
                                            '
                                            ' blank
                                            If AttOid.TextString.Length = 0 Then
                                                ' With IgnBlk checked, an attribute with empty text
                                                ' gets no fill settings at all, so it keeps whatever
                                                ' mask it already had rather than having it switched
                                                ' off.
                                                If IgnBlk.Checked Then
                                                    BakFil = False
                                                End If
                                            End If
                                            '
                                            ' apply fill parameters - background mask
                                            If BakFil Then
                                                ' AttObj is declared As Object, so these property
                                                ' sets are late-bound on the MText taken from
                                                ' MTextAttribute, and they reach the attribute only
                                                ' when it is assigned back to MTextAttribute below.
                                                AttObj.BackgroundFill = True
                                                AttObj.BackgroundFillColor = AcdClr
                                                ' CDbl turns the offset text into the scale factor,
                                                ' e.g. "1.2" gives 1.2; non-numeric text throws
                                                ' here, and the Using block then disposes the
                                                ' transaction without Commit, so no object in the
                                                ' run is changed.
                                                AttObj.BackgroundScaleFactor = CDbl(OfsFac.Text)
                                                AttObj.UseBackgroundColor = UseBak.Checked
                                            End If
                                        Else
                                            ' When the mask option is off, the fill flag is
                                            ' cleared for every matching attribute, including
                                            ' blank ones, because IgnBlk is only checked in the
                                            ' mask-on branch.
                                            AttObj.BackgroundFill = False
                                        End If
                                        '
                                        ' update attribute entity from mtext (string)
                                        AttOid.MTextAttribute = AttObj
                                        '
                                        ' field check - convert attribute to field text ==================================================
                                        If AttOid.HasFields Then
                                            '
                                            ' extension dictionary reference - DBDictionary
                                            Dim ExtDic As DBDictionary = MyTrs.GetObject(AttOid.ExtensionDictionary, OpenMode.ForRead)
                                            '
                                            ' field reference dictionary - DBDictionary
                                            Dim FldDic As DBDictionary = MyTrs.GetObject(ExtDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                                            '
                                            ' get dictionary field reference - Field
                                            Dim ObjFld As Field = MyTrs.GetObject(FldDic.GetAt("TEXT"), OpenMode.ForWrite)
                                            '
                                            ' get existing field code
                                            Dim FldCod As String = ObjFld.GetFieldCode
                                            '
                                            ' redefine field in document
                                            ObjFld.SetFieldCode("%<" & FldCod & ">%")
                                            '
                                            ' update visible text to display mode
                                            AttOid.TextString = "%<" & FldCod & ">%"
                                            '
                                            ' refresh field evaluation
                                            ObjFld.Evaluate()
                                            '
                                        End If
                                        '================================================================================================
                                        '
                                        ' save & update
                                        RecLst.Add(AttOid.ObjectId.Handle.Value)
                                        '
                                    End If
                                End If
                            End If
                            '
                        Next
                    ElseIf TypeOf ObjTyp Is Dimension Then
                        '
                        ' dimension reference
                        Dim EntDim As Dimension = ObjTyp
                        '
                        ' text edit
                        If BakMsk.Checked = True Then
                            ' These values follow the DIMTFILL convention: 1 fills with the
                            ' drawing background, 2 fills with Dimtfillclr and 0 turns the fill
                            ' off; the offset factor and IgnBlk are not used for dimensions.
                            If UseBak.Checked = True Then
                                EntDim.Dimtfill = 1
                            Else
                                EntDim.Dimtfill = 2
                                EntDim.Dimtfillclr = AcdClr
                            End If
                        Else
                            EntDim.Dimtfill = 0
                        End If
                    ElseIf TypeOf ObjTyp Is MText Then
                        '
                        ' mtext reference
                        Dim EntTxt As MText = ObjTyp
                        '
                        ' text edit
                        If BakMsk.Checked = True Then
                            ' Plain MText gets the same four fill settings as the attributes, but
                            ' without the blank-text check.
                            EntTxt.BackgroundFill = True
                            EntTxt.BackgroundFillColor = AcdClr
                            ' OfsFac.Text is assigned straight to a Double property, so the
                            ' implicit conversion behaves like the CDbl above and throws on
                            ' non-numeric text.
                            EntTxt.BackgroundScaleFactor = OfsFac.Text
                            EntTxt.UseBackgroundColor = UseBak.Checked
                        Else
                            EntTxt.BackgroundFill = False
                        End If
                    ElseIf TypeOf ObjTyp Is MLeader Then
                        ' The mask is edited on the MText obtained from the leader, and that MText
                        ' is assigned back to EntLdr.MText after the edit so the leader receives
                        ' the changes.
                        Dim EntLdr As MLeader = ObjTyp
                        Dim CldTxt As MText = EntLdr.MText
                        '
                        ' text edit
                        If BakMsk.Checked = True Then
                            CldTxt.BackgroundFill = True
                            CldTxt.BackgroundFillColor = AcdClr
                            CldTxt.BackgroundScaleFactor = OfsFac.Text
                            CldTxt.UseBackgroundColor = UseBak.Checked
                        Else
                            CldTxt.BackgroundFill = False
                        End If
                        '
                        EntLdr.MText = CldTxt
                    End If
                    '
                    ' update counter
                    ProgressBump(ActEdt)
                    '
                Next
                ' close counter
                ProgressStop(ActEdt)
                '
                ' close transaction
                MyTrs.Commit()
                '
            End Using
            '
            ' update all additional fields
            If RecLst.Count > 0 Then
                ' Runs after Commit, so ObjFieldUpdateX works on the saved attribute state for
                ' each recorded handle; the regen runs only when attributes were processed, so
                ' runs on dimensions, MText or leaders alone end without one.
                For Each FldId As Long In RecLst
                    ObjFieldUpdateX(FldId)
                Next
                '
                ' regen the editor in case of changes
                ActEdt.Regen()
            End If
            ' Closing the form raises FormClosing, which stores the current settings in the
            ' registry.
            Me.Close()
            '
        Else
            ' Accept is disabled by ObjSel_Click whenever OidLst is empty, so this message is a
            ' fallback for that state.
            MsgBox("No Objects Selected !", MsgBoxStyle.Exclamation, Text)
            '
        End If
        '
    End Sub
    ' background color direct edit
    Private Sub BakCol_TextChanged(sender As System.Object, e As System.EventArgs) Handles BakCol.TextChanged
        ' Whole-number text without a comma is read as a color index and stored negated in Tag,
        ' e.g. "1" gives Tag "-1"; other text, such as "255,0,0" from BakSel, goes through
        ' SupExtColorAcd.String2Index, and Accept_Click later reads the same Tag through
        ' Value2Color.
        If BakCol.Text.Contains(",") = False AndAlso IsNumeric(BakCol.Text) Then
            BakCol.Tag = Format(-CInt(BakCol.Text), "0")
        Else
            BakCol.Tag = SupExtColorAcd.String2Index(BakCol.Text)
        End If
        ' The swatch color is also copied into BakSwt.Tag, so the BakMsk and UseBak handlers can
        ' restore it after they have shown the form's own BackColor for a disabled state.
        BakSwt.BackColor = GenOther.Value2System(BakCol.Tag)
        BakSwt.Tag = BakSwt.BackColor
    End Sub
    ' background mask
    Private Sub BakMsk_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles BakMsk.CheckedChanged
        '
        ' initialization
        If IsInit Then Exit Sub
        '
        ' set enabled status
        OfsFac.Enabled = BakMsk.Checked
        ' Mask-related controls follow BakMsk, and the UseBak handler called below then narrows
        ' the three color controls further.
        UseBak.Enabled = BakMsk.Checked
        BakCol.Enabled = BakMsk.Checked
        BakSwt.Enabled = BakMsk.Checked
        BakSel.Enabled = BakMsk.Checked
        '
        BakSwt.BackColor = IIf(BakMsk.Checked, BakSwt.Tag, BackColor)
        '
        UseBak_CheckedChanged(Nothing, Nothing)
    End Sub
    ' mask color
    Private Sub BakSel_Click(sender As System.Object, e As System.EventArgs) Handles BakSel.Click
        '
        Dim FrmCol As New Autodesk.AutoCAD.Windows.ColorDialog
        ' The dialog shows only the ACI and true-color tabs, so the result is either an index or
        ' an RGB triple.
        FrmCol.SetDialogTabs(Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.ACIPage Or Autodesk.AutoCAD.Windows.ColorDialog.ColorTabs.TrueColorPage)
        If FrmCol.ShowDialog() = DialogResult.OK Then
            Dim ClrStr As String = ""

            ' An ACI choice becomes its index text and a true color becomes "R,G,B", e.g.
            ' "255,128,0"; assigning BakCol.Text fires BakCol_TextChanged, which rebuilds the Tag
            ' and the swatch.
            If FrmCol.Color.ColorMethod = ColorMethod.ByAci Then
                ClrStr = FrmCol.Color.ColorIndex.ToString
            Else
                Dim R, G, B As Byte

                R = FrmCol.Color.Red
                G = FrmCol.Color.Green
                B = FrmCol.Color.Blue

                ClrStr = R.ToString & "," & G.ToString & "," & B.ToString

            End If
            '
            BakCol.Text = ClrStr
        End If
        '
    End Sub

    ''' <summary>
    ''' Cancel leaves the drawing unchanged, but closing still saves the dialog settings through
    ''' FormClosing.
    ''' </summary>
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Each value is written under ToolPac and ObjKey with the same names that MainForm_Load
        ' reads back together with its defaults.
        RegPutValue("ToolPac", ObjKey, "BakMsk", BakMsk.Checked)
        RegPutValue("ToolPac", ObjKey, "OfsFac", OfsFac.Text)
        RegPutValue("ToolPac", ObjKey, "UseBak", UseBak.Checked)
        RegPutValue("ToolPac", ObjKey, "BakCol", BakCol.Text)
        RegPutValue("ToolPac", ObjKey, "IgnBlk", IgnBlk.Checked)
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        '
        ' initialization flag
        BakMsk.Checked = RegGetValue("ToolPac", ObjKey, "BakMsk", True)
        OfsFac.Text = RegGetValue("ToolPac", ObjKey, "OfsFac", "1.2")
        UseBak.Checked = RegGetValue("ToolPac", ObjKey, "UseBak", True)
        ' Setting BakCol.Text fires BakCol_TextChanged, which does not check IsInit, so the color
        ' Tag and swatch are ready before the enable-state handlers run below.
        BakCol.Text = RegGetValue("ToolPac", ObjKey, "BakCol", "1")
        IgnBlk.Checked = RegGetValue("ToolPac", ObjKey, "IgnBlk", False)
        '
        ' completed 
        IsInit = False
        '
        BakMsk_CheckedChanged(Nothing, Nothing)
        ' BakMsk_CheckedChanged already calls UseBak_CheckedChanged, so this call repeats the same
        ' enable-state pass.
        UseBak_CheckedChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The form is hidden while the user picks objects in the drawing and shown again at the end,
    ''' whatever the prompt result.
    ''' </summary>
    Private Sub ObjSel_Click(sender As System.Object, e As System.EventArgs) Handles ObjSel.Click
        '
        ' release form for selection
        FormHide(ActEdt, Me, False)
        '
        ' set selection insert filter
        Dim PntFil As TypedValue() = New TypedValue(0) {}

        ' DXF group 0 filters by entity type name, and a comma-separated list matches any of them;
        ' INSERT covers block references, which gives the four types handled in Accept_Click.
        Dim AnnTyp As String = "DIMENSION,INSERT,MTEXT,MULTILEADER"

        PntFil.SetValue(New TypedValue(0, AnnTyp), 0)
        Dim SlcFil As New SelectionFilter(PntFil)
        '
        ' run selection loop
        Dim RetSel As PromptSelectionResult = DocumentManager.MdiActiveDocument.Editor.GetSelection(SlcFil)
        '
        ' add selected objects
        If RetSel.Status = PromptStatus.OK Then
            ' Only an OK result clears the tags and replaces OidLst; after a cancelled prompt the
            ' earlier selection and tags stay, and the label and Accept state below still reflect
            ' them.
            TagLst.Items.Clear()
            OidLst = New List(Of ObjectId)(RetSel.Value.GetObjectIds)
            '
            ' update array and lists
            Using MyTrs As Transaction = ActDbs.TransactionManager.StartTransaction
                '
                ' init counter
                ProgressInit(ActEdt, "Evaluating: ", OidLst.Count)
                '
                For Each MyEid As ObjectId In OidLst
                    '
                    ' read object
                    Dim MyEnt As Entity = MyEid.GetObject(OpenMode.ForRead, False)
                    '
                    ' entity selected - object collection
                    If TypeOf MyEnt Is BlockReference Then
                        '
                        ' block reference read
                        Dim BlkEnt As BlockReference = MyEnt
                        '
                        ' attribute collection
                        Dim AttCol As AttributeCollection = BlkEnt.AttributeCollection
                        ' This loop only collects tags for the list; the matching attribute edits
                        ' happen later in Accept_Click.
                        For Each AttRef As ObjectId In AttCol

                            If Not AttRef.IsErased Then
                                '
                                ' read attribute reference object
                                Dim AttOid As AttributeReference = AttRef.GetObject(OpenMode.ForWrite)
                                '
                                ' must have mtext attribute content
                                If AttOid.IsMTextAttribute Then
                                    ' Tags are kept once each, e.g. two blocks that both carry a
                                    ' TITLE attribute add one TITLE entry.
                                    If Not TagLst.Items.Contains(AttOid.Tag) Then
                                        TagLst.Items.Add(AttOid.Tag)
                                    End If
                                End If
                                '
                            End If
                        Next
                    End If
                    '
                    ' update counter
                    ProgressBump(ActEdt)
                    '
                Next
                ' close counter
                ProgressStop(ActEdt)
                '
            End Using
            '
            If TagLst.Items.Count > 0 Then
                ' All collected tags start out selected, so Accept processes every MText attribute
                ' unless the user deselects some.
                TagSel_Click(Nothing, Nothing)
            End If
            '
        End If
        ' The count comes from OidLst, so it includes objects of every accepted type, not only
        ' blocks that carry tags.
        ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"
        ' Accept is enabled only when there is something to process, matching the check at the top
        ' of Accept_Click.
        Accept.Enabled = OidLst.Count > 0
        '
        ' restore form
        FormShow(ActEdt, Me, False)
        '
    End Sub
    ' port to help
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ' tag clear all
    Private Sub TagClr_Click(sender As System.Object, e As System.EventArgs) Handles TagClr.Click
        ' Clearing the tag selection makes Accept skip every block attribute while still handling
        ' dimensions, MText and leaders.
        SupGenForms.SelectNone(TagLst)
    End Sub
    ' tag select all
    Private Sub TagSel_Click(sender As System.Object, e As System.EventArgs) Handles TagSel.Click
        SupGenForms.SelectAll(TagLst)
    End Sub
    ' background color and edit tool state
    Private Sub UseBak_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles UseBak.CheckedChanged
        '
        ' initialization
        If IsInit Then Exit Sub
        '
        ' set enabled status
        BakCol.Enabled = BakMsk.Checked AndAlso Not UseBak.Checked
        ' The color controls are usable only while the mask is on and the background color is not
        ' used; otherwise the swatch shows the form's BackColor instead of the stored color in
        ' BakSwt.Tag.
        BakSwt.Enabled = BakMsk.Checked AndAlso Not UseBak.Checked
        BakSel.Enabled = BakMsk.Checked AndAlso Not UseBak.Checked
        '
        BakSwt.BackColor = IIf(BakMsk.Checked AndAlso Not UseBak.Checked, BakSwt.Tag, BackColor)
        '
    End Sub

End Class
