' Places or rewrites field-based labels that report a property of a drawing object, such as its
' area, length or a point. The form builds the field code from the property, format, precision,
' prefix, suffix and conversion controls and shows it in ExpTxt. On the Create tab, Accept puts
' one centred MText per selected object, using the template with OBJECTID replaced for that
' object. On the other tab, Accept repeatedly prompts for an object and then an attribute nested
' in a block reference, and writes the field code into that attribute. Closing the form saves
' every setting with RegPutValue, and loading reads them back with RegGetValue.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.LayerManager
Imports Teigha.GraphicsInterface
Imports IntelliCAD.EditorInput
Imports IntelliCAD.ApplicationServices
Imports AcDb = Teigha.DatabaseServices
Imports AcCm = Teigha.Colors
Imports AcGi = Teigha.GraphicsInterface
Imports AcGs = Teigha.GraphicsSystem
Imports AcBr = Teigha.BoundaryRepresentation
Imports TV_3dVertex = Teigha.DatabaseServices.Vertex3d

Public Class FldLabelObj
    ''' <summary>
    ''' Properties treated as numeric; they get unit, precision, prefix/suffix and conversion codes
    ''' instead of the text-case code.
    ''' </summary>
    Dim NumLst As New List(Of String)(New String() {"Area", "Circumference", "Diameter", "Elevation", "Length", "Radius", "Thickness"})
    ''' <summary>
    ''' Point properties; besides the numeric codes they can take a %pt point-format code, and their
    ''' conversion factor is fixed at 1.
    ''' </summary>
    Dim PntLst As New List(Of String)(New String() {"Center", "Delta", "End", "Start"})
    ''' <summary>
    ''' Objects from the last successful selection; a cancelled selection leaves the earlier list in
    ''' place.
    ''' </summary>
    Dim OidCol As New List(Of ObjectId)
    ''' <summary>
    ''' Key for the saved settings and the help topic.
    ''' </summary>
    Dim ObjKey As String = "AnnFldAdd"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Only the tab whose caption starts with "Create" builds new MText labels; any other tab
        ' runs the attribute-editing loop.
        If TabCon.SelectedTab.Text.StartsWith("Create") Then
            If OidCol.Count > 0 Then
                If IsValid(TplTxt.Text) Then
                    Dim AcDbMod As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                    Using AcDbTrn As Transaction = AcDbMod.TransactionManager.StartTransaction()
                        Using AcDbTbl As BlockTable = AcDbMod.BlockTableId.GetObject(OpenMode.ForRead)
                        Using SpcRec As BlockTableRecord = AcDbTrn.GetObject(AcDbMod.CurrentSpaceId, OpenMode.ForWrite)
                            ' Every object is processed inside one transaction, and all new labels
                            ' are committed together after the loop.
                            ProgressInit(ActEdt(), "Processing: ", OidCol.Count)
                            For Each OBJID As ObjectId In OidCol
                                Using AcDbEnt As Entity = AcDbTrn.GetObject(OBJID, OpenMode.ForWrite, False)
                                    ' The label point is the centre of the object's bounding box;
                                    ' Z is dropped to 0 below, and MiddleCenter attachment centres
                                    ' the text block on that point.
                                    Dim CtrPnt As PointXYZ = P3D2XYZ(AcDbEnt.GeometricExtents.Center())
                                    Dim ObjCode As String = ObjHnd2ID(OBJID.Handle.Value).ToString
                                    ' OBJECTID is the placeholder that ExpressionUpdate puts in
                                    ' the field code, so each label's field points at its own
                                    ' object; typed line breaks become the MText paragraph code
                                    ' \P.
                                    Dim MtxStr As String = TplTxt.Text.Replace("OBJECTID", ObjCode).Replace(vbNewLine, "\P")
                                    Using AcDbMTxt As New MText
                                        AcDbMTxt.SetDatabaseDefaults(AcDbMod)
                                        AcDbMTxt.Location = New Point3d(CtrPnt.X, CtrPnt.Y, 0)
                                        AcDbMTxt.Attachment = AttachmentPoint.MiddleCenter
                                        AcDbMTxt.Contents = MtxStr
                                        ' The MText is appended to the space before its field is
                                        ' looked up, so it is database-resident when its extension
                                        ' dictionary is read.
                                        SpcRec.AppendEntity(AcDbMTxt)
                                        If AcDbMTxt.HasFields Then
                                            Dim AcDbDic As DBDictionary = AcDbTrn.GetObject(AcDbMTxt.ExtensionDictionary, OpenMode.ForRead)
                                            ' Fields in the contents are kept in the ACAD_FIELD
                                            ' dictionary under the key TEXT; evaluating that field
                                            ' now makes the label show the computed value.
                                            Dim AcDbFld As DBDictionary = AcDbTrn.GetObject(AcDbDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                                            Dim AcDbEvl As Field = AcDbTrn.GetObject(AcDbFld.GetAt("TEXT"), OpenMode.ForWrite)
                                            AcDbEvl.Evaluate()
                                        End If
                                        AcDbTrn.AddNewlyCreatedDBObject(AcDbMTxt, True)
                                    End Using
                                End Using
                                ProgressBump(ActEdt)
                            Next
                            ProgressStop(ActEdt)
                        End Using
                        End Using
                        AcDbTrn.Commit()
                    End Using
                    ' Closing also raises FormClosing, which saves the current settings.
                    Me.Close()
                Else
                    MsgBox("Template Text is Blank !", vbExclamation + vbOKOnly, Me.Text)
                End If
            Else
                MsgBox("No Objects Selected !", vbExclamation + vbOKOnly, Me.Text)
            End If
        Else
            ' The form is hidden and closed first so the user can pick in the drawing; the loop
            ' below keeps prompting until a prompt fails.
            Me.Hide()
            Me.Close()
            Dim Quit As Boolean = False
            Dim AcDbMod As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            ' One transaction spans all picks, so nothing is committed until the loop ends.
            Using AcDbTrn As Transaction = AcDbMod.TransactionManager.StartTransaction()
                While Quit = False
                    Dim DnmStr As String = "DS> Referenced Object: "
                    Dim ObjHnd As Long
                    Dim BasPnt As New PointXYZ
                    ' The first pick chooses the object whose property the field reports; if it
                    ' fails the loop ends.
                    If PmtGetObject(DnmStr, ObjHnd, BasPnt, "", "") Then
                        DnmStr = "DS> Modify Attribute: "
                        Dim ObjNest As Long
                        BasPnt = New PointXYZ
                        ' The second pick must land on an attribute inside a block reference; the
                        ' nested handle is turned back into an ObjectId.
                        If PmtGetObjNested(DnmStr, ObjNest, BasPnt) Then
                            Dim RefId As ObjectId = AcDbMod.GetObjectId(False, New Handle(ObjNest), 0)
                            ' TryCast skips any nested pick that is not an attribute, so other
                            ' entities are left as they are and the loop carries on.
                            Dim RefTxt As AttributeReference = TryCast(AcDbTrn.GetObject(RefId, OpenMode.ForWrite), AttributeReference)
                            If RefTxt IsNot Nothing Then
                            ' The attribute gets ExpTxt, the bare field code, not the Create tab's
                            ' template, with OBJECTID replaced by the value for the first pick.
                            RefTxt.TextString = ExpTxt.Text.Replace("OBJECTID", ObjHnd2ID(ObjHnd).ToString)
                            Dim AcDbDic As DBDictionary = AcDbTrn.GetObject(RefTxt.ExtensionDictionary, OpenMode.ForRead)
                            Dim AcDbFld As DBDictionary = AcDbTrn.GetObject(AcDbDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                            Dim AcDbEvl As Field = AcDbTrn.GetObject(AcDbFld.GetAt("TEXT"), OpenMode.ForWrite)
                            AcDbEvl.Evaluate()
                            End If
                            ' Lets pending window messages run between picks.
                            DoEvents()
                        Else
                            Quit = True
                        End If
                    Else
                        Quit = True
                    End If
                End While
                AcDbTrn.Commit()
            End Using
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns a simple two-operand expression typed into the conversion box into its result; only
    ''' the first operator found, in the order *, /, +, -, is used, and only the first two parts.
    ''' </summary>
    Private Sub CnvFac_Validated(sender As Object, e As EventArgs) Handles CnvFac.Validated
        Dim TxtVal As Double
        ' Example: "12*2" becomes "24.0000000000000000" with format F16.
        If CnvFac.Text.Contains("*") Then
            Dim ValCol As New List(Of String)(CnvFac.Text.Split("*"))
            TxtVal = ValCol.Item(0) * ValCol.Item(1)
            CnvFac.Text = TxtVal.ToString("F16")
        ElseIf CnvFac.Text.Contains("/") Then
            Dim ValCol As New List(Of String)(CnvFac.Text.Split("/"))
            TxtVal = ValCol.Item(0) / ValCol.Item(1)
            CnvFac.Text = TxtVal.ToString("n16")
        ElseIf CnvFac.Text.Contains("+") Then
            Dim ValCol As New List(Of String)(CnvFac.Text.Split("+"))
            TxtVal = CDbl(ValCol.Item(0)) + CDbl(ValCol.Item(1))
            CnvFac.Text = TxtVal.ToString("n8")
        ElseIf CnvFac.Text.Length > 1 AndAlso CnvFac.Text.IndexOf("-"c, 1) > 0 Then
            Dim SepPos As Integer = CnvFac.Text.IndexOf("-"c, 1)
            Dim ValCol As New List(Of String)(New String() {CnvFac.Text.Substring(0, SepPos), CnvFac.Text.Substring(SepPos + 1)})
            ' Example: "10-4" splits at index 2 into "10" and "4", giving 6, shown as
            ' "6.00000000".
            TxtVal = ValCol.Item(0) - ValCol.Item(1)
            CnvFac.Text = TxtVal.ToString("n8")
        End If
        ExpressionUpdate()
    End Sub

    ''' <summary>
    ''' Builds the field code from the current control values into ExpTxt, keeping the literal
    ''' OBJECTID placeholder for Accept to replace.
    ''' </summary>
    Private Sub ExpressionUpdate()
        Dim ExpStr As String = ""
        ' Example: Length, Decimal, precision "0.00", no prefix or suffix, factor 1 gives
        ' %<\AcObjProp Object(%<\_ObjId OBJECTID>%).Length \f "%lu2%pr2">%.
        ExpStr += "%<\AcObjProp Object(%<\_ObjId OBJECTID>%)"
        ExpStr += "." + FldPrp.Text
        ' "(none)" leaves out the whole \f format clause, so the property shows in its default
        ' form.
        If FldFmt.Text <> "(none)" Then
            If NumLst.Contains(FldPrp.Text) Or PntLst.Contains(FldPrp.Text) Then
                ExpStr += " \f """
                Select Case FldFmt.Text
                    Case "Current"
                        ExpStr += "%lu6"
                    Case "Fractional"
                        ExpStr += "%lu5"
                    Case "Scientific"
                        ExpStr += "%lu1"
                    Case "Architectural"
                        ExpStr += "%lu4"
                    Case "Engineering"
                        ExpStr += "%lu3"
                    Case Else
                        ' Decimal, and any other choice, produces %lu2.
                        ExpStr += "%lu2"
                End Select
                If FldDec.Text <> "Current" Then
                    ' The precision list starts with "Current" at index 0, so index 1 ("0") gives
                    ' %pr0 and index 3 ("0.00") gives %pr2.
                    ExpStr += "%pr" + Format(FldDec.SelectedIndex - 1, "0")
                End If
                If IsValid(PreStr.Text) OrElse IsValid(SufStr.Text) Then
                    ' Prefix and suffix share one bracket, split by a comma, so commas are removed
                    ' from both texts.
                    ExpStr += "%ps["
                    ExpStr += PreStr.Text.Replace(",", "")
                    ExpStr += ","
                    ExpStr += SufStr.Text.Replace(",", "")
                    ExpStr += "]"
                End If
                If PntLst.Contains(FldPrp.Text) Then
                    If PntFmt.SelectedIndex > 0 Then
                        ' Index 0 of the point-format list adds no %pt code; any higher index is
                        ' written as that number.
                        ExpStr += "%pt" + PntFmt.SelectedIndex.ToString
                    End If
                End If
                ' A factor of exactly "1" adds nothing; any other valid text is written unchanged
                ' inside %ct8[...].
                If IsValid(CnvFac.Text) Then
                    If CnvFac.Text <> "1" Then
                        ExpStr += "%ct8[" + CnvFac.Text + "]"
                    End If
                End If
                ExpStr += """"
            Else
                ' Non-numeric properties get only a text-case code; the list order makes Upper 1,
                ' Lower 2, Sentence 3 and Title 4.
                ExpStr += " \f """
                ExpStr += "%tc" + FldFmt.SelectedIndex.ToString
                ExpStr += """"
            End If
        End If
        ExpStr += ">%"
        ExpTxt.Text = ExpStr
    End Sub

    ''' <summary>
    ''' Precision, prefix, suffix and point-format changes all rebuild the code; the conversion box
    ''' rebuilds it from its own Validated handler.
    ''' </summary>
    Private Sub ExpUpd_Event(sender As Object, e As EventArgs) Handles FldDec.SelectedIndexChanged, SufStr.Validated, PreStr.Validated, PntFmt.SelectedIndexChanged
        ExpressionUpdate()
    End Sub

    ''' <summary>
    ''' Inserts the latest field code at the template's caret by going through the clipboard, which
    ''' is cleared afterwards.
    ''' </summary>
    Private Sub FldIns_Click(sender As Object, e As EventArgs) Handles FldIns.Click
        ExpressionUpdate()
        Clipboard.SetText(ExpTxt.Text)
        TplTxt.Paste()
        TplTxt.Focus()
        Clipboard.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the format choices for the chosen property: numeric and point properties get unit
    ''' formats and enable the numeric controls, while other properties get case formats and disable
    ''' them.
    ''' </summary>
    Private Sub FldPrp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FldPrp.SelectedIndexChanged
        FldFmt.Items.Clear()
        PntLbl.Visible = False
        PntFmt.Visible = False
        If NumLst.Contains(FldPrp.Text) Or PntLst.Contains(FldPrp.Text) Then
            FldFmt.Items.Add("(none)")
            FldFmt.Items.Add("Current")
            FldFmt.Items.Add("Decimal")
            FldFmt.Items.Add("Architectural")
            FldFmt.Items.Add("Engineering")
            FldFmt.Items.Add("Fractional")
            FldFmt.Items.Add("Scientific")
            FldFmt.Text = "Current"
            FldDec.Enabled = True
            CnvFac.Enabled = True
            PreStr.Enabled = True
            SufStr.Enabled = True
            If PntLst.Contains(FldPrp.Text) Then
                ' Point properties are forced to a factor of 1 with the box disabled, so no %ct8
                ' code is written for them.
                CnvFac.Text = "1"
                CnvFac.Enabled = False
                PntLbl.Visible = True
                PntFmt.Visible = True
            End If
        Else
            FldFmt.Items.Add("(none)")
            FldFmt.Items.Add("Upper")
            FldFmt.Items.Add("Lower")
            FldFmt.Items.Add("Sentence")
            FldFmt.Items.Add("Title")
            FldDec.Enabled = False
            CnvFac.Enabled = False
            PreStr.Enabled = False
            SufStr.Enabled = False
        End If
        ExpressionUpdate()
    End Sub

    ''' <summary>
    ''' Refills the precision list on every format change; for non-numeric properties it is left
    ''' empty.
    ''' </summary>
    Private Sub FldFmt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FldFmt.SelectedIndexChanged
        FldDec.Items.Clear()
        If NumLst.Contains(FldPrp.Text) Or PntLst.Contains(FldPrp.Text) Then
            FldDec.Items.Add("Current")
            ' List positions line up with the %pr value: the entry at index n gives n-1 decimal
            ' places.
            FldDec.Items.AddRange(New String() {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
            FldDec.Text = "Current"
        End If
        ExpressionUpdate()
    End Sub

    ''' <summary>
    ''' Each control's text is saved under the ToolPac / ObjKey settings key and read back on the
    ''' next load.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", ObjKey, "TplTxt", TplTxt.Text)
        RegPutValue("ToolPac", ObjKey, "FldPrp", FldPrp.Text)
        RegPutValue("ToolPac", ObjKey, "FldFmt", FldFmt.Text)
        RegPutValue("ToolPac", ObjKey, "FldDec", FldDec.Text)
        RegPutValue("ToolPac", ObjKey, "CnvFac", CnvFac.Text)
        RegPutValue("ToolPac", ObjKey, "PreStr", PreStr.Text)
        RegPutValue("ToolPac", ObjKey, "SufStr", SufStr.Text)
        RegPutValue("ToolPac", ObjKey, "PntFmt", PntFmt.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Saved values load property first, then format, then precision, because the property and
        ' format change handlers clear and refill the lists that come after them.
        TplTxt.Text = RegGetValue("ToolPac", ObjKey, "TplTxt", "")
        FldPrp.Text = RegGetValue("ToolPac", ObjKey, "FldPrp", "Area")
        FldFmt.Text = RegGetValue("ToolPac", ObjKey, "FldFmt", "Decimal")
        FldDec.Text = RegGetValue("ToolPac", ObjKey, "FldDec", "Current")
        CnvFac.Text = RegGetValue("ToolPac", ObjKey, "CnvFac", "1")
        PreStr.Text = RegGetValue("ToolPac", ObjKey, "PreStr", "")
        SufStr.Text = RegGetValue("ToolPac", ObjKey, "SufStr", "")
        PntFmt.Text = RegGetValue("ToolPac", ObjKey, "PntFmt", "X,Y,Z")
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        ' The form is hidden during selection so the drawing can be picked, and shown again
        ' whether or not the selection succeeds.
        Me.Hide()
        Dim AcSsr As PromptSelectionResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.GetSelection()
        If AcSsr.Status = PromptStatus.OK Then
            Dim ObjIds As ObjectId() = AcSsr.Value.GetObjectIds()
            OidCol = New List(Of ObjectId)(ObjIds)
            TypLst.Items.Clear()
            Using AcDbTrn As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ProgressInit(ActEdt(), "Evaluating: ", OidCol.Count)
                For Each SelId As ObjectId In OidCol
                    Using AcDbObj As Entity = AcDbTrn.GetObject(SelId, OpenMode.ForRead, False)
                        ' TypLst shows each distinct .NET type name in the selection once.
                        Dim ObjTyp As String = AcDbObj.GetType.Name
                        If Not TypLst.Items.Contains(ObjTyp) Then
                            TypLst.Items.Add(ObjTyp)
                        End If
                    End Using
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
            End Using
        End If
        ObjRes.Text = "(" + Format(OidCol.Count, "") + ") Objects Selected"
        ' Accept stays disabled until at least one object is held.
        Accept.Enabled = OidCol.Count > 0
        Me.Show()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        TplTxt.Text = ""
        TplTxt.Focus()
    End Sub

    ''' <summary>
    ''' Loads a saved template from a text file into the template box, replacing its contents.
    ''' </summary>
    Private Sub TbrOpn_Click(sender As Object, e As EventArgs) Handles TbrOpn.Click
        Using openFileDialog As New OpenFileDialog()
            openFileDialog.Filter = "Text Files (*.txt)|*.txt"
            openFileDialog.Title = "Select Text File"
            If openFileDialog.ShowDialog() = DialogResult.OK Then
                TplTxt.Text = System.IO.File.ReadAllText(openFileDialog.FileName)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Writes the template box to the chosen text file.
    ''' </summary>
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        Using saveFileDialog As New SaveFileDialog()
            saveFileDialog.Filter = "Text Files (*.txt)|*.txt"
            saveFileDialog.Title = "Select Text File"
            If saveFileDialog.ShowDialog() = DialogResult.OK Then
                System.IO.File.WriteAllText(saveFileDialog.FileName, TplTxt.Text)
            End If
        End Using
    End Sub

    Private Sub TabCon_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabCon.SelectedIndexChanged
        ' Field insertion only applies on the Create tab, because the other tab uses ExpTxt
        ' directly and not the template.
        FldIns.Enabled = TabCon.SelectedTab.Text.StartsWith("Create")
    End Sub
End Class
