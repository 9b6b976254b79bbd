' Applies or removes a background mask on the selected dimensions, multiline text, multileaders
' and multiline attributes of block references, using the settings chosen in this dialog.
' ObjSel_Click stores the picked object ids in OidLst and fills TagLst with the distinct tags of
' their multiline attributes. Accept_Click then opens each object for write in a single
' transaction and sets the fill flag, color and offset factor. The settings are restored through
' RegGetValue on load and stored through RegPutValue on close under ObjKey. IsInit keeps the
' check-box handlers idle until loading has finished.
Option Explicit On

Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Bricscad.EditorInput
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows

Public Class AnnBackMask

    ' Ein- Ausgabe
    ' ------------ 

    Private IsInit As Boolean = True

    ' Program Variable Übergabe:

    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Section name for the saved settings, also passed to ShowHelp as the help key.
    ''' </summary>
    Private ObjKey As String = "AnnBakMsk"

#Region "Initialization"

    ''' <summary>
    ''' Checks its input first and then changes all objects in one transaction that is committed
    ''' only after the last object, so an exception part-way leaves the drawing unchanged;
    ''' attributes with fields are refreshed by handle after the commit.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' OK Button = Programm Start
        ' --------------------------

        ' Objekte vorhanden ?

        If OidLst.Count <= 0 Then
            MsgBox("No Objects Selected !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If

        ' The factor is only checked when masking is on, because CDbl(OfsFac.Text) is only reached
        ' in the masking branches below.
        If BakMsk.Checked AndAlso Not IsNumeric(OfsFac.Text) Then
            ' With a factor that is not a number the dialog stays open.
            MsgBox("Offset Factor is not a Number !", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If

        ' Liste der Namen:

        Dim AttTag As String
        ' Handle values of every attribute that was processed, kept for the field refresh after
        ' the transaction has ended.
        Dim NamLst As New List(Of Long)

        ' Setze die festgelegte Hintergrundfarbe:

        Dim ValClr As Color = Value2Color(CLng(BakCol.Tag))

        ' Actual Database - Document

        Dim ActDwg As Database = Application.DocumentManager.MdiActiveDocument.Database

        ' Open Database Transaction

        Using ActTrn As Transaction = ActDwg.TransactionManager.StartTransaction

            ' Progress Meter

            ProgressInit(ActEdt, "Processing: ", OidLst.Count)

            ' Evaluate - Objekte:

            For Each ActOid As ObjectId In OidLst

                ' Ersetze alle Begriffe:

                Dim ActEnt As Entity = CType(ActTrn.GetObject(ActOid, OpenMode.ForWrite, False), Entity)

                ' Only multiline attributes whose tag is selected in TagLst are changed;
                ' single-line attributes are skipped.
                If TypeOf ActEnt Is BlockReference Then

                    Dim ActBlk As BlockReference = CType(ActEnt, BlockReference)
                    Dim ColAtt As AttributeCollection = ActBlk.AttributeCollection

                    ' Attribut Objekte:

                    For Each ActId As ObjectId In ColAtt
                        ' Erased attribute ids can still be in the collection and are skipped
                        ' before they are opened.
                        If Not ActId.IsErased Then

                            Dim ActAtt As AttributeReference = CType(ActId.GetObject(OpenMode.ForWrite), AttributeReference)

                            If ActAtt.IsMTextAttribute Then

                                AttTag = ActAtt.Tag

                                ' Prüfe die Fing:

                                If TagLst.SelectedItems.Contains(AttTag) Then

                                    ' Auto :

                                    Dim ActTxt As Object = ActAtt.MTextAttribute

                                    ' Backgroundfill:

                                    If BakMsk.Checked Then

                                        ' With IgnBlk checked, an attribute whose text is empty
                                        ' gets no mask. It is still written back and listed in
                                        ' NamLst. With masking off, the fill is cleared whether or
                                        ' not the text is empty.
                                        Dim UseMsk As Boolean = True
                                        If ActAtt.TextString.Length = 0 Then
                                            If IgnBlk.Checked Then UseMsk = False
                                        End If

                                        If UseMsk Then

                                            ' ActTxt is declared As Object, so these property
                                            ' assignments are late-bound and resolved at run time.
                                            ActTxt.BackgroundFill = True
                                            ActTxt.BackgroundFillColor = ValClr
                                            ' The factor text was checked as a number before
                                            ' the transaction started.
                                            ActTxt.BackgroundScaleFactor = CDbl(OfsFac.Text)
                                            ActTxt.UseBackgroundColor = UseBak.Checked

                                        End If

                                    Else

                                        ' Only the fill flag is cleared; the color and factor set
                                        ' earlier stay on the text.
                                        ActTxt.BackgroundFill = False

                                    End If

                                    ' Speichere den Text:

                                    ActAtt.MTextAttribute = CType(ActTxt, MText)

                                    ' Die Attribute haben Feldervariablen !

                                    If ActAtt.HasFields Then

                                        ' The field is found through the attribute's extension
                                        ' dictionary, under the keys ACAD_FIELD and then TEXT.
                                        Dim FldDic As DBDictionary = CType(ActTrn.GetObject(ActAtt.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                                        Dim AcdDic As DBDictionary = CType(ActTrn.GetObject(FldDic.GetAt("ACAD_FIELD"), OpenMode.ForRead), DBDictionary)
                                        Dim ActFld As Field = CType(ActTrn.GetObject(AcdDic.GetAt("TEXT"), OpenMode.ForWrite), Field)
                                        Dim FldStr As String = ActFld.GetFieldCode

                                        ' The existing field code is wrapped in %< and >%; for
                                        ' example, code X becomes %<X>%. The same string goes into
                                        ' the field and the attribute text before Evaluate runs.
                                        ActFld.SetFieldCode("%<" & FldStr & ">%")
                                        ActAtt.TextString = "%<" & FldStr & ">%"
                                        ActFld.Evaluate()

                                    End If

                                    ' listet die attribute ID der hintergrund-form:

                                    NamLst.Add(ActAtt.ObjectId.Handle.Value)

                                End If

                            End If

                        End If
                    Next

                ElseIf TypeOf ActEnt Is Dimension Then

                    ' Dimensions use the DIMTFILL values: 0 for no fill, 1 for the drawing
                    ' background color, 2 for the color in Dimtfillclr. The offset factor is not
                    ' applied to dimensions.
                    Dim ActDim As Dimension = CType(ActEnt, Dimension)
                    If BakMsk.Checked Then
                        If UseBak.Checked Then
                            ActDim.Dimtfill = 1
                        Else
                            ActDim.Dimtfill = 2
                            ActDim.Dimtfillclr = ValClr
                        End If
                    Else
                        ActDim.Dimtfill = 0
                    End If

                ElseIf TypeOf ActEnt Is MText Then

                    ' Plain multiline text gets the same settings as attributes, but IgnBlk is not
                    ' checked here, so empty text is masked too.
                    Dim ActTxt As MText = CType(ActEnt, MText)
                    If BakMsk.Checked Then
                        ActTxt.BackgroundFill = True
                        ActTxt.BackgroundFillColor = ValClr
                        ActTxt.BackgroundScaleFactor = CDbl(OfsFac.Text)
                        ActTxt.UseBackgroundColor = UseBak.Checked
                    Else
                        ActTxt.BackgroundFill = False
                    End If

                ElseIf TypeOf ActEnt Is MLeader Then

                    ' The leader's text is read out, changed and then assigned back, so the new
                    ' settings end up on the leader.
                    Dim ActLdr As MLeader = CType(ActEnt, MLeader)
                    Dim ActTxt As MText = ActLdr.MText

                    If BakMsk.Checked Then
                        ActTxt.BackgroundFill = True
                        ActTxt.BackgroundFillColor = ValClr
                        ActTxt.BackgroundScaleFactor = CDbl(OfsFac.Text)
                        ActTxt.UseBackgroundColor = UseBak.Checked
                    Else
                        ActTxt.BackgroundFill = False
                    End If

                    ActLdr.MText = ActTxt

                End If

                ' Advanced once for each selected object, whatever its type.
                ProgressBump(ActEdt)

            Next

            ProgressStop(ActEdt)

            ' Disposing the transaction without this Commit would discard every change made above.
            ActTrn.Commit()

        End Using

        ' Update Feldervariable: funktioniert nicht !

        If NamLst.Count > 0 Then

            For Each NamVal As Long In NamLst
                ' Runs after the commit, so each handle refers to attributes that have already
                ' been saved.
                ObjFieldUpdateX(NamVal)
            Next

            ' Manuell aktualisieren:

            ActEdt.Regen()

        End If

        ' Close Dialog

        Me.Close()

    End Sub

    ''' <summary>
    ''' Turns the color text into a numeric value kept in BakCol.Tag. Text without a comma that is
    ''' numeric is stored negated, so "7" gives Tag "-7". Any other text, such as "255,128,0", goes
    ''' through String2Index.
    ''' </summary>
    Private Sub BakCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakCol.TextChanged

        ' The swatch color is also copied into BakSwt.Tag, so the masking and background toggles
        ' can restore it after showing the form color.
        If Not BakCol.Text.Contains(",") Then
            If IsNumeric(BakCol.Text) Then
                BakCol.Tag = Format(0 - CInt(BakCol.Text), "0")
            Else
                BakCol.Tag = String2Index(BakCol.Text)
            End If
        Else
            BakCol.Tag = String2Index(BakCol.Text)
        End If

        ' Display Color:

        BakSwt.BackColor = Value2System(CLng(BakCol.Tag))

        ' Save Color Tage:

        BakSwt.Tag = BakSwt.BackColor

    End Sub

    ' Steuere die Aktionen:
    ' ---------------------

    Private Sub BakMsk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakMsk.CheckedChanged

        ' aktiviert Kontrollen

        If Not IsInit Then
            ' The swatch shows the saved color when masking is on and the form's BackColor when it
            ' is off. UseBak_CheckedChanged must run last, because it disables the color controls
            ' again while UseBak is checked.
            OfsFac.Enabled = BakMsk.Checked
            UseBak.Enabled = BakMsk.Checked
            BakCol.Enabled = BakMsk.Checked
            BakSwt.Enabled = BakMsk.Checked
            BakSel.Enabled = BakMsk.Checked
            BakSwt.BackColor = CType(IIf(BakMsk.Checked, BakSwt.Tag, BackColor), System.Drawing.Color)
            UseBak_CheckedChanged(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' An ACI pick is written as its index, for example "5". Any other color method is written as
    ''' "R,G,B", for example "255,128,0". Setting BakCol.Text raises TextChanged, which updates the
    ''' Tag and the swatch. Canceling the dialog changes nothing.
    ''' </summary>
    Private Sub BakSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BakSel.Click

        Dim NewDlg As New ColorDialog
        Dim RgbStr As String
        Dim RedInd, GrnInd, BluInd As Byte

        ' Dialog Style:

        NewDlg.SetDialogTabs(ColorDialog.ColorTabs.ACITab Or ColorDialog.ColorTabs.TrueColorTab)

        ' Start dialog:

        If NewDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim ColStr As String = ""

            If NewDlg.Color.ColorMethod = ColorMethod.ByAci Then
                ColStr = NewDlg.Color.ColorIndex.ToString
            Else
                RedInd = NewDlg.Color.Red
                GrnInd = NewDlg.Color.Green
                BluInd = NewDlg.Color.Blue
                RgbStr = RedInd.ToString & "," & GrnInd.ToString & "," & BluInd.ToString
                ColStr = RgbStr
            End If

            BakCol.Text = ColStr

        End If

    End Sub

    ''' <summary>
    ''' Close raises FormClosing, so the current settings are stored even when the dialog is
    ''' canceled.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        ' Cancel Button = Dialog Close
        ' ----------------------------

        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs on every close, whether through Accept or Cancel, and stores the text fields as they
    ''' stand, even if they are not valid.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' save last values:

        RegPutValue("ToolPac", ObjKey, "BakMsk", BakMsk.Checked)
        RegPutValue("ToolPac", ObjKey, "OfsFac", OfsFac.Text)
        RegPutValue("ToolPac", ObjKey, "UseBak", UseBak.Checked)
        RegPutValue("ToolPac", ObjKey, "BakCol", BakCol.Text)
        RegPutValue("ToolPac", ObjKey, "IgnBlk", IgnBlk.Checked)

    End Sub

    ' Program Initialization
    ' ----------------------

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Start Dialog:
        ' -------------

        ' Display Last Settings:

        BakMsk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "BakMsk", True))
        ' Defaults are masking on, factor 1.2, background color on, color 1 and empty attributes
        ' included. Setting BakCol.Text raises TextChanged, which fills in BakCol.Tag.
        OfsFac.Text = CStr(RegGetValue("ToolPac", ObjKey, "OfsFac", "1.2"))
        UseBak.Checked = CBool(RegGetValue("ToolPac", ObjKey, "UseBak", True))
        BakCol.Text = CStr(RegGetValue("ToolPac", ObjKey, "BakCol", CStr(1)))
        IgnBlk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "IgnBlk", False))

        ' Cleared only now, because the CheckedChanged events raised by the assignments above were
        ' ignored; the two calls below apply the final state once.
        IsInit = False

        ' Activate the Values:

        BakMsk_CheckedChanged(Nothing, Nothing)
        UseBak_CheckedChanged(Nothing, Nothing)

    End Sub

    ' Select Objects:
    ' ---------------

    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click

        ' Hide Dialog
        ' -----------

        FormHide(ActEdt, Me, False)

        ' Select Objects
        ' --------------

        Dim Filter(0) As TypedValue
        ' A comma-separated DXF start value matches any of the listed types; INSERT selects block
        ' references and MULTILEADER selects multileaders.
        Dim TypLst As String = "DIMENSION,INSERT,MTEXT,MULTILEADER"

        Filter.SetValue(New TypedValue(DxfCode.Start, TypLst), 0)

        Dim Filt As New SelectionFilter(Filter)
        Dim ActDlg As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' If the prompt is canceled, OidLst and TagLst keep their previous contents, and the count
        ' label below shows the old selection again.
        Dim ActSel As PromptSelectionResult = ActDlg.GetSelection(Filt)

        ' Selection:

        If ActSel.Status = PromptStatus.OK Then

            ' Erfasse die Liste der Fangnamen:
            ' --------------------------------

            TagLst.Items.Clear()

            ' Auflisten der Tags

            OidLst = New List(Of ObjectId)(ActSel.Value.GetObjectIds)

            ' This transaction only reads the objects to gather tags and is never committed.
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                Dim SelTxt As String = "Evaluating: "

                ProgressInit(ActEdt, SelTxt, OidLst.Count)

                ' Evaluate - Objekte:

                For Each SelOid As ObjectId In OidLst

                    ' Ersetze alle Begriffe:

                    Dim ActEnt As Entity = CType(SelOid.GetObject(OpenMode.ForRead, False), Entity)

                    If TypeOf ActEnt Is BlockReference Then

                        Dim ActBlk As BlockReference = CType(ActEnt, BlockReference)
                        Dim ColAtt As AttributeCollection = ActBlk.AttributeCollection

                        ' Attribut Objekte:

                        For Each ActId As ObjectId In ColAtt
                            If Not ActId.IsErased Then

                                Dim ActAtt As AttributeReference = CType(ActId.GetObject(OpenMode.ForRead), AttributeReference)

                                If ActAtt.IsMTextAttribute Then
                                    Dim AttTag As String = ActAtt.Tag
                                    ' The check keeps each tag once, even when it appears in many
                                    ' blocks.
                                    If Not TagLst.Items.Contains(AttTag) Then
                                        TagLst.Items.Add(AttTag)
                                    End If
                                End If

                            End If
                        Next

                    End If

                    ProgressBump(ActEdt)

                Next

                ProgressStop(ActEdt)

            End Using

            ' default auswahl:

            If TagLst.Items.Count > 0 Then
                ' All collected tags start out selected, so by default every multiline attribute
                ' is processed.
                TagSel_Click(Nothing, Nothing)
            End If
        End If

        ' Display Count of selected objects:

        ObjRes.Text = "(" & Format(OidLst.Count) & ") Objects Selected"
        ' Accept is enabled only when the current selection holds objects.
        Accept.Enabled = OidLst.Count > 0

        ' Show Dialog
        ' -----------

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    ' Attributes:
    ' -----------

    Private Sub TagClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagClr.Click
        SelectNone(TagLst)
    End Sub

    Private Sub TagSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TagSel.Click
        SelectAll(TagLst)
    End Sub

    ' Select Background Color:
    ' ------------------------

    Private Sub UseBak_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseBak.CheckedChanged

        ' deaktiviert Kontrollen

        If Not IsInit Then
            ' The color controls are usable only when masking is on and the drawing background is
            ' not used. Otherwise the swatch falls back to the form's BackColor, and the stored
            ' color in BakSwt.Tag is kept for later.
            BakCol.Enabled = BakMsk.Checked AndAlso Not UseBak.Checked
            BakSwt.Enabled = BakMsk.Checked AndAlso Not UseBak.Checked
            BakSel.Enabled = BakMsk.Checked AndAlso Not UseBak.Checked
            BakSwt.BackColor = CType(IIf(BakMsk.Checked AndAlso Not UseBak.Checked, BakSwt.Tag, BackColor), System.Drawing.Color)
        End If

    End Sub

#End Region

End Class
