' Builds object-property field expressions and uses them to label or annotate entities in the
' active drawing. The format controls all feed ExpressionUpdate, which rebuilds ExpTxt whenever
' one of them changes. FldIns pastes that expression into the template TplTxt. ObjSel fills
' OidCol, and on the Create tab Accept reads it to place one MText label per entity, with the
' entity's id put in place of each OBJECTID placeholder. On the other tab, Accept loops over a
' picked source object and a nested attribute until a prompt fails. Control values are restored on
' load and saved on close under ObjKey.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class FldLabelObj

#Region " Private Fields "

    ''' <summary>
    ''' Properties treated as numeric. Together with PntLst, this list decides whether the unit,
    ''' precision, prefix/suffix and conversion controls apply, or whether only the text-case codes
    ''' do.
    ''' </summary>
    Private NumLst As New List(Of String)({"Area", "Circumference", "Diameter", "Elevation", "Length", "Radius", "Thickness"})
    ''' <summary>
    ''' Point-valued properties. These also get the point-format option, and their conversion factor
    ''' is pinned to "1".
    ''' </summary>
    Private PntLst As New List(Of String)({"Center", "Delta", "End", "Start"})
    ''' <summary>
    ''' Filled by ObjSel_Click and read by Accept_Click. It starts empty, so Create mode shows "No
    ''' Objects Selected" until a selection has been made.
    ''' </summary>
    Private OidCol As New List(Of ObjectId)

    ''' <summary>
    ''' Key under "ToolPac" for the saved settings, also passed to ShowHelp as the topic.
    ''' </summary>
    Private ObjKey As String = "AnnFldAdd"

#End Region

    ''' <summary>
    ''' The mode is chosen by the tab caption. Create places new labels. Any other tab rewrites
    ''' picked attributes using the current expression.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        If TabCon.SelectedTab.Text.StartsWith("Create") Then

            If OidCol.Count > 0 Then
                If SupExtStrings.IsValid(TplTxt.Text) Then

                    Dim DwgDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
                    Using DocLok As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument
                        Using DbsTrn As Transaction = DwgDbs.TransactionManager.StartTransaction
                            Using BlkTbl As BlockTable = DwgDbs.BlockTableId.GetObject(OpenMode.ForRead)
                                ' Labels go into the current space, opened for write so
                                ' AppendEntity can add to it.
                                Using BlkTblRcd As BlockTableRecord = DbsTrn.GetObject(DwgDbs.CurrentSpaceId, OpenMode.ForWrite)
                                    ActEdt.ProgressInit("Processing: ", OidCol.Count)
                                    For Each Id As ObjectId In OidCol
                                        Using Ent As Entity = DbsTrn.GetObject(Id, OpenMode.ForWrite, False)
                                            ' Each label is centred on its entity's extents. Z is
                                            ' dropped when the location is set, so labels lie at
                                            ' elevation 0.
                                            Dim Ext As GenTypeDef.PointXYZ = P3D2XYZ(Ent.GeometricExtents.Center)
                                            Dim Hnd As String = ObjHnd2ID(Id.Handle.Value).ToString
                                            ' Every OBJECTID placeholder gets this entity's
                                            ' converted handle. CrLf becomes \P, so a two-line
                                            ' template becomes a single MText contents string with
                                            ' a paragraph break.
                                            Dim Exs As String = TplTxt.Text.Replace("OBJECTID", Hnd).Replace(vbCrLf, "\P")

                                            Using MtxOne As New MText
                                                MtxOne.SetDatabaseDefaults(DwgDbs)
                                                MtxOne.Location = New Point3d(Ext.X, Ext.Y, 0)
                                                MtxOne.Attachment = AttachmentPoint.MiddleCenter
                                                MtxOne.Contents = Exs
                                                BlkTblRcd.AppendEntity(MtxOne)
                                                ' The field is reached through the ACAD_FIELD entry
                                                ' of the extension dictionary under key TEXT, then
                                                ' evaluated so the label shows a value rather than
                                                ' the raw code.
                                                If MtxOne.HasFields Then
                                                    Dim ExtDic As DBDictionary = DbsTrn.GetObject(MtxOne.ExtensionDictionary, OpenMode.ForRead)
                                                    Dim FldDic As DBDictionary = DbsTrn.GetObject(ExtDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                                                    Dim Fldobj As Field = DbsTrn.GetObject(FldDic.GetAt("TEXT"), OpenMode.ForWrite)
                                                    Fldobj.Evaluate()
                                                End If
                                                ' Registers the new MText with the transaction, so
                                                ' the Commit below saves it along with the others.
                                                DbsTrn.AddNewlyCreatedDBObject(MtxOne, True)
                                            End Using

                                        End Using
                                        ActEdt.ProgressBump()
                                    Next
                                    ActEdt.ProgressStop()
                                End Using
                            End Using
                            ' All labels are committed together after the loop. An exception
                            ' before this point leaves none of them in the drawing.
                            DbsTrn.Commit()
                        End Using
                    End Using
                    ' The dialog closes only after success. Either validation message keeps it
                    ' open for correction.
                    Me.Close()
                Else
                    MsgBox("Template Text is Blank !", MsgBoxStyle.Exclamation, Me.Text)
                End If
            Else
                MsgBox("No Objects Selected !", MsgBoxStyle.Exclamation, Me.Text)
            End If

        Else

            ' The dialog is hidden so the user can pick objects in the drawing.
            Me.Hide()

            Me.Close()

            Dim ObjCnt As Long
            Dim SrvObj As Long
            Dim RefPnt As New GenTypeDef.PointXYZ

            Dim Cont As Boolean = False

            Dim wrkDatabase As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using wrkTransaction As Transaction = wrkDatabase.TransactionManager.StartTransaction
                ' Each pass asks for a source object (SrvObj), then a nested attribute (ObjCnt).
                ' When either prompt returns False, the loop ends.
                Do Until Cont
                    If AcdApp.PmtGetObject("DS> Referenced Object: ", SrvObj, RefPnt, "", "") Then
                        If AcdApp.PmtGetObjNested("DS> Modify Attribute: ", ObjCnt, RefPnt) Then
                            ' ObjCnt holds a handle value, and it is turned into an ObjectId of
                            ' the working database.
                            Dim pObjectId As ObjectId = wrkDatabase.GetObjectId(False, New Handle(Long.Parse(ObjCnt.ToString)), 0)
                            ' TryCast gives Nothing for a pick that is not an attribute. That pick
                            ' is skipped and the loop asks again.
                            Dim attribute As AttributeReference = TryCast(wrkTransaction.GetObject(pObjectId, OpenMode.ForWrite), AttributeReference)
                            If attribute IsNot Nothing Then
                            ' This mode uses ExpTxt, the single current expression, not the
                            ' template, with the source object's id put in place of OBJECTID.
                            attribute.TextString = ExpTxt.Text.Replace("OBJECTID", ObjHnd2ID(SrvObj).ToString)
                            If attribute.HasFields Then
                                Dim ExtDic As DBDictionary = wrkTransaction.GetObject(attribute.ExtensionDictionary, OpenMode.ForRead)
                                Dim FldDic As DBDictionary = wrkTransaction.GetObject(ExtDic.GetAt("ACAD_FIELD"), OpenMode.ForRead)
                                Dim Fldobj As Field = wrkTransaction.GetObject(FldDic.GetAt("TEXT"), OpenMode.ForWrite)
                                Fldobj.Evaluate()
                            End If
                            End If
                            ' Lets the UI process pending messages between picks.
                            DoEvents()
                        Else
                            Cont = True
                        End If
                    Else
                        Cont = True
                    End If
                Loop
                ' All attribute edits are committed together once the loop ends.
                wrkTransaction.Commit()
            End Using

        End If

    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Evaluates a simple two-operand entry, testing the operators in the order *, /, +, -. Only
    ''' the first two parts are used. For example, "1/12" becomes "0.0833333333333333" (F16), while
    ''' sums and differences use F8.
    ''' </summary>
    Private Sub CnvFac_Validated(sender As System.Object, e As System.EventArgs) Handles CnvFac.Validated

        If CnvFac.Text.Contains("*") Then
            Dim FncLst As List(Of String) = CnvFac.Text.Split("*").ToList
            Dim CalVal As Double = FncLst(0) * FncLst(1)
            CnvFac.Text = CalVal.ToString("F16")
        ElseIf CnvFac.Text.Contains("/") Then
            Dim FncLst As List(Of String) = CnvFac.Text.Split("/").ToList
            Dim CalVal As Double = FncLst(0) / FncLst(1)
            CnvFac.Text = CalVal.ToString("F16")
        ElseIf CnvFac.Text.Contains("+") Then
            Dim FncLst As List(Of String) = CnvFac.Text.Split("+").ToList
            Dim CalVal As Double = CDbl(FncLst(0)) + CDbl(FncLst(1))
            CnvFac.Text = CalVal.ToString("F8")
        ElseIf CnvFac.Text.Length > 1 AndAlso CnvFac.Text.IndexOf("-", 1) > 0 Then
            Dim SplPos As Integer = CnvFac.Text.IndexOf("-", 1)
            Dim FncLst As New List(Of String)({CnvFac.Text.Substring(0, SplPos), CnvFac.Text.Substring(SplPos + 1)})
            Dim CalVal As Double = FncLst(0) - FncLst(1)
            CnvFac.Text = CalVal.ToString("F8")
        End If
        ExpressionUpdate()
    End Sub

    ''' <summary>
    ''' Builds %&lt;\AcObjProp Object(%&lt;\_ObjId OBJECTID&gt;%).Property \f "..." &gt;%. OBJECTID
    ''' is left in place for Accept to substitute, and the \f clause is left out when FldFmt is
    ''' "(none)".
    ''' </summary>
    Private Sub ExpressionUpdate()
        Dim NewTxt As String = ""
        NewTxt &= "%<\AcObjProp Object(%<\_ObjId OBJECTID>%)"
        NewTxt &= "." & FldPrp.Text

        If FldFmt.Text <> "(none)" Then
            ' For numeric and point properties, the quoted format is a %lu unit code, optionally
            ' followed by %pr, %ps, %pt and %ct8 parts in that order.
            If NumLst.Contains(FldPrp.Text) Or PntLst.Contains(FldPrp.Text) Then
                NewTxt &= " \f " & Chr(34)
                Select Case FldFmt.Text
                    Case "Current"
                        NewTxt &= "%lu6"
                    Case "Fractional"
                        NewTxt &= "%lu5"
                    Case "Scientific"
                        NewTxt &= "%lu1"
                    Case "Architectural"
                        NewTxt &= "%lu4"
                    Case "Engineering"
                        NewTxt &= "%lu3"
                    Case Else
                        NewTxt &= "%lu2"    ''Decimal
                End Select

                If FldDec.Text <> "Current" Then
                    ' Index 0 of FldDec is "Current", so subtracting 1 lines the index up with the
                    ' decimal places. For example, "0.00" (index 3) gives %pr2.
                    NewTxt &= "%pr" & Format(FldDec.SelectedIndex - 1, "0")
                End If

                If SupExtStrings.IsValid(PreStr.Text) OrElse SupExtStrings.IsValid(SufStr.Text) Then
                    NewTxt &= "%ps["
                    ' Commas are removed because a comma separates prefix from suffix inside
                    ' %ps[...]. For example, prefix "A=" and suffix " m" give %ps[A=, m].
                    NewTxt &= PreStr.Text.Replace(",", "")
                    NewTxt &= ","
                    NewTxt &= SufStr.Text.Replace(",", "")
                    NewTxt &= "]"
                End If

                If PntLst.Contains(FldPrp.Text) Then
                    ' Index 0 of PntFmt adds no %pt code. Any other index is written as it stands.
                    If PntFmt.SelectedIndex > 0 Then
                        NewTxt &= "%pt" & PntFmt.SelectedIndex.ToString
                    End If
                End If

                If SupExtStrings.IsValid(CnvFac.Text) Then
                    ' A factor of exactly "1" adds no %ct8 part.
                    If CnvFac.Text <> "1" Then
                        NewTxt &= "%ct8[" & CnvFac.Text & "]"
                    End If
                End If

                NewTxt &= Chr(34)
            Else
                ' Text properties use the FldFmt index as the %tc code. "(none)" is index 0 and is
                ' excluded above, so Upper gives %tc1 and Title gives %tc4.
                NewTxt &= " \f " & Chr(34)
                NewTxt &= "%tc" & FldFmt.SelectedIndex.ToString
                NewTxt &= Chr(34)
            End If
        End If

        NewTxt &= ">%"
        ExpTxt.Text = NewTxt
    End Sub

    ''' <summary>
    ''' Keeps ExpTxt in step with the format controls.
    ''' </summary>
    Private Sub ExpUpd_Event(sender As System.Object, e As System.EventArgs) Handles PntFmt.SelectedIndexChanged, PreStr.Validated, SufStr.Validated, FldDec.SelectedIndexChanged
        ExpressionUpdate()
    End Sub

    Private Sub FldIns_Click(sender As System.Object, e As System.EventArgs) Handles FldIns.Click

        ExpressionUpdate()
        ' The clipboard is used to insert at the caret of TplTxt, replacing any selected text. It
        ' is cleared afterwards, so whatever was on it before is lost.
        Clipboard.SetText(ExpTxt.Text)
        TplTxt.Paste()
        TplTxt.Focus()
        Clipboard.Clear()

    End Sub

    ''' <summary>
    ''' Rebuilds the format choices to suit the property kind and enables the numeric-only controls
    ''' only for numeric and point properties.
    ''' </summary>
    Private Sub FldPrp_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FldPrp.SelectedIndexChanged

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
                ' Forcing "1" means ExpressionUpdate never adds %ct8 for point properties.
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

    Private Sub FldFmt_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FldFmt.SelectedIndexChanged

        ' Only numeric and point properties get precision entries. For text properties the list
        ' stays empty.
        FldDec.Items.Clear()

        If NumLst.Contains(FldPrp.Text) Or PntLst.Contains(FldPrp.Text) Then

            FldDec.Items.Add("Current")
            FldDec.Items.AddRange({"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})

            FldDec.Text = "Current"

        End If

        ExpressionUpdate()

    End Sub

    ''' <summary>
    ''' Each control's text is stored under the same value name that MainForm_Load reads back.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", ObjKey, "TplTxt", TplTxt.Text)
        RegPutValue("ToolPac", ObjKey, "FldPrp", FldPrp.Text)
        RegPutValue("ToolPac", ObjKey, "FldFmt", FldFmt.Text)
        RegPutValue("ToolPac", ObjKey, "FldDec", FldDec.Text)
        RegPutValue("ToolPac", ObjKey, "CnvFac", CnvFac.Text)
        RegPutValue("ToolPac", ObjKey, "PreStr", PreStr.Text)
        RegPutValue("ToolPac", ObjKey, "SufStr", SufStr.Text)
        RegPutValue("ToolPac", ObjKey, "PntFmt", PntFmt.Text)
    End Sub

    ''' <summary>
    ''' The defaults apply when nothing has been stored yet.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        TplTxt.Text = RegGetValue("ToolPac", ObjKey, "TplTxt", "")
        FldPrp.Text = RegGetValue("ToolPac", ObjKey, "FldPrp", "Area")
        FldFmt.Text = RegGetValue("ToolPac", ObjKey, "FldFmt", "Decimal")
        FldDec.Text = RegGetValue("ToolPac", ObjKey, "FldDec", "Current")
        CnvFac.Text = RegGetValue("ToolPac", ObjKey, "CnvFac", "1")
        PreStr.Text = RegGetValue("ToolPac", ObjKey, "PreStr", "")
        SufStr.Text = RegGetValue("ToolPac", ObjKey, "SufStr", "")
        PntFmt.Text = RegGetValue("ToolPac", ObjKey, "PntFmt", "X,Y,Z")
    End Sub

    Private Sub ObjSel_Click(sender As System.Object, e As System.EventArgs) Handles ObjSel.Click

        ' The dialog is hidden while the user selects objects in the drawing.
        Me.Hide()

        Dim RetVal As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.GetSelection
        ' OidCol is replaced only on OK. On cancel, the earlier selection is kept and its count is
        ' shown again below.
        If RetVal.Status = PromptStatus.OK Then
            Dim Sset As SelectionSet = RetVal.Value
            Dim EntIds() As ObjectId = Sset.GetObjectIds
            OidCol = New List(Of ObjectId)(EntIds)
            TypLst.Items.Clear()
            Dim DwgBase As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using DbsTrns As Transaction = DwgBase.TransactionManager.StartTransaction
                ''------start progress-------
                ActEdt.ProgressInit("Evaluating: ", OidCol.Count)
                ''----------------------------
                '' check selected objects ---
                For Each Itm As ObjectId In OidCol
                    ''-----bump ----
                    Using Ent As Entity = DbsTrns.GetObject(Itm, OpenMode.ForRead, False)
                        ' TypLst collects each distinct entity type name in the selection once.
                        Dim ObjTyp As String = Ent.GetType.Name
                        If Not TypLst.Items.Contains(ObjTyp) Then
                            TypLst.Items.Add(ObjTyp)
                        End If
                    End Using
                    ActEdt.ProgressBump()
                    ''----------------
                Next
                ''------end progress--------
                ActEdt.ProgressStop()
                ''--------------------------
            End Using

        End If

        ObjRes.Text = "(" & Format(OidCol.Count, "") & ") Objects Selected"

        ' Accept stays disabled until at least one object is selected.
        Accept.Enabled = (OidCol.Count > 0)

        Me.Show()

    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub TbrNew_Click(sender As System.Object, e As System.EventArgs) Handles TbrNew.Click
        TplTxt.Text = ""
        TplTxt.Focus()
    End Sub

    Private Sub TbrOpn_Click(sender As System.Object, e As System.EventArgs) Handles TbrOpn.Click
        ' Loads a template from a plain text file, replacing the current template.
        Using ImpFil As New OpenFileDialog
            ImpFil.Filter = "Text Files (*.txt)|*.txt"
            ImpFil.Title = "Select Text File"
            If ImpFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                TplTxt.Text = System.IO.File.ReadAllText(ImpFil.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click
        ' Saves the template text to a file exactly as entered.
        Using ExpFil As New SaveFileDialog
            ExpFil.Filter = "Text Files (*.txt)|*.txt"
            ExpFil.Title = "Select Text File"
            If ExpFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                System.IO.File.WriteAllText(ExpFil.FileName, TplTxt.Text)
            End If

        End Using
    End Sub

    Private Sub TabCon_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TabCon.SelectedIndexChanged

        ' Inserting into the template is offered only on the Create tab, because the other mode
        ' uses ExpTxt directly.
        FldIns.Enabled = TabCon.SelectedTab.Text.StartsWith("Create")


    End Sub

End Class
