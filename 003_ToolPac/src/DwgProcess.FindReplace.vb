' Holds the find/replace rule editor of the form and the engine that applies those rules to
' drawing entities. Each rule record carries an object type, find data and replace data; both data
' strings are "¦"-separated lists of "property»operator»value" triples, the same form shown in the
' two grids and written to .frd/.fru files. ReplaceEval reads each find property by name through
' late binding (PrcGet), and when the conditions pass it opens the entity for write and assigns
' each replacement through PrcSet. The editor shares ReplaceData, ReplaceTemp, the ReplaceEdit
' flag and ReplaceLast, so that grid edits are saved back to the rule they came from before
' another rule is shown.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    Friend WithEvents VarGrd As System.Windows.Forms.DataGridView

#Region "Propeties"
    ''' <summary>
    ''' Current file number, written into replacement text wherever the token #FILCTR appears;
    ''' ReplaceEval only reads it.
    ''' </summary>
    Private FilCtr As Integer
    ''' <summary>
    ''' Total file count, written into replacement text wherever the token #FILTOT appears.
    ''' </summary>
    Private FilTot As Integer
    ''' <summary>
    ''' Index in ReplaceData of the rule now loaded in the grids; pending grid edits are saved back
    ''' to this index when the list selection changes.
    ''' </summary>
    Private ReplaceLast As Integer
#End Region 'Propeties
#Region "ReplaceEval"
    ''' <summary>
    ''' Tests one rule against an entity and, on a match, writes the rule's replacements to it.
    ''' Returns True when the conditions matched, whether or not every property write succeeded.
    ''' </summary>
    Private Function ReplaceEval(ByVal PrcObj As Object, ByVal PrcRul As RepRec) As Boolean
        Dim PrcRes As Boolean = False
        Dim PrcObjVal As Object = Nothing
        Dim PrcCol As New List(Of Boolean)
        ' Each find entry is "property»operator»value", for example "Layer»=»WALLS"; one Boolean
        ' per entry goes into PrcCol.
        For Each PrcFnd As String In (PrcRul.FndDat).Split("¦")
            Dim PrcEvl As Boolean = False
            Dim PrcFndPrs As String() = PrcFnd.Split("»")
            ' A BlockName condition always passes in this method; its value is not compared here.
            If PrcFndPrs(0) = "BlockName" Then
                PrcEvl = True
            ElseIf PrcFndPrs(0) = "Hyperlink" Then
                ' Only the first hyperlink's Name is compared. With no hyperlinks, the condition
                ' is not met.
                If PrcObj.HyperLinks.Count > 0 Then
                    Using PrcHypCol As HyperLinkCollection = PrcObj.Hyperlinks
                        With PrcHypCol.Item(0)
                            PrcObjVal = .Name
                        End With
                    End Using
                Else
                    PrcObjVal = Nothing
                End If
            Else
                ' The property name may be a dotted path such as "MText.Contents", which PrcGet
                ' walks one member at a time.
                PrcObjVal = PrcGet(PrcObj, PrcFndPrs(0))
            End If
            ' When the value read is Nothing, the entry stays False, so the rule can't match.
            If PrcFndPrs(0) <> "BlockName" AndAlso PrcObjVal IsNot Nothing Then
                Select Case PrcFndPrs(1)
                    Case "="
                        ' The comparisons are late bound against the rule's text. With a numeric
                        ' property the text is converted to a number, so a Radius of 10 tested
                        ' with "<" and "9.5" gives False.
                        PrcEvl = IIf(PrcObjVal = PrcFndPrs(2), True, False)
                    Case "<"
                        PrcEvl = IIf(PrcObjVal < PrcFndPrs(2), True, False)
                    Case "<="
                        PrcEvl = IIf(PrcObjVal <= PrcFndPrs(2), True, False)
                    Case ">"
                        PrcEvl = IIf(PrcObjVal > PrcFndPrs(2), True, False)
                    Case ">="
                        PrcEvl = IIf(PrcObjVal >= PrcFndPrs(2), True, False)
                    Case "<>"
                        PrcEvl = IIf(PrcObjVal <> PrcFndPrs(2), True, False)
                    Case "SB"
                        ' SB, SE and SC (starts, ends, contains) upper-case both sides, so "wall"
                        ' matches "WALL-01".
                        PrcEvl = PrcObjVal.ToString.ToUpper.StartsWith(PrcFndPrs(2).ToUpper)
                    Case "SE"
                        PrcEvl = PrcObjVal.ToString.ToUpper.EndsWith(PrcFndPrs(2).ToUpper)
                    Case "SC"
                        PrcEvl = PrcObjVal.ToString.ToUpper.Contains(PrcFndPrs(2).ToUpper)
                End Select
            End If
            PrcCol.Add(PrcEvl)
        Next
        ' The replacements run only when the list of condition results passes this check, after
        ' every find entry has been evaluated.
        If SupExtBoolean.AllTrue(PrcCol) Then
            ' The entity must be open for write before any property is set; UpgradeOpen is only
            ' called when it is not open that way already.
            If PrcObj.IsWriteEnabled = False Then PrcObj.UpgradeOpen()
            Dim WriteAll As Boolean = True
            ' Each replace entry is "property»operator»value"; the operator decides how the final
            ' value is built from the typed text. Operators not listed below, such as "=", write
            ' the typed text as it stands.
            For Each PrsRep As String In (PrcRul.RepDat).Split("¦")
                Dim PrcInrEvl As Boolean = False
                Dim PrcRepPrs As String() = PrsRep.Split("»")
                Select Case PrcRepPrs(1)
                    Case "RB"
                        ' PrcObjVal still holds the value read by the last find entry. If it
                        ' starts with the reference text, that prefix is swapped for the typed
                        ' text: "OLD-12" with reference "OLD" and text "NEW" becomes "NEW-12".
                        ' Otherwise the typed text is written unchanged.
                        Dim RefLen As String = SupExtStrings.SplitLast(PrcRul.FndDat, "»")
                        If PrcObjVal.ToString.ToUpper.StartsWith(RefLen.ToUpper) Then
                            PrcRepPrs(2) = PrcRepPrs(2) & PrcObjVal.ToString.Substring(RefLen.Length)
                        End If
                    Case "RE"
                        ' RE swaps a matching ending: "A_OLD" with reference "_OLD" and text
                        ' "_NEW" becomes "A_NEW".
                        Dim RefLen As String = SupExtStrings.SplitLast(PrcRul.FndDat, "»")
                        If PrcObjVal.ToString.ToUpper.EndsWith(RefLen.ToUpper) Then
                            PrcRepPrs(2) = PrcObjVal.ToString.Substring(0, PrcObjVal.ToString.Length - RefLen.Length) & PrcRepPrs(2)
                        End If
                    Case "SP"
                        ' SP puts the typed text in front of the property's current value: Layer
                        ' "WALLS" with "X-" becomes "X-WALLS".
                        PrcRepPrs(2) = PrcRepPrs(2) & PrcGet(PrcObj, PrcRepPrs(0))
                    Case "SR"
                        ' SR expects "old|new" and replaces every "old" in the current value with
                        ' "new". Only the first two parts are used, and text without "|" is
                        ' written as typed.
                        If PrcRepPrs(2).Contains("|") Then
                            Dim PrcObjStr As String = PrcGet(PrcObj, PrcRepPrs(0))
                            Dim PrcRepStr As String() = PrcRepPrs(2).Split("|")
                            PrcRepPrs(2) = PrcObjStr.Replace(PrcRepStr(0), PrcRepStr(1))
                        End If
                    Case "SS"
                        ' SS appends the typed text to the current value: "WALLS" with "-OLD"
                        ' becomes "WALLS-OLD".
                        PrcRepPrs(2) = PrcGet(PrcObj, PrcRepPrs(0)) & PrcRepPrs(2)
                End Select
                ' Every existing hyperlink is removed and a single new one is added with the new
                ' name. Description and SubLocation come from the link that was first before
                ' clearing, and are empty when there was none.
                If PrcRepPrs(0) = "Hyperlink" Then
                    Using PrcHypCol As HyperLinkCollection = PrcObj.Hyperlinks
                        If PrcHypCol.Count = 0 Then PrcHypCol.Add(New HyperLink)
                        With PrcHypCol.Item(0)
                            While PrcHypCol.Count > 0
                                PrcHypCol.RemoveAt(0)
                            End While
                            Using NewHyperLink As New HyperLink
                                NewHyperLink.Name = PrcRepPrs(2)
                                NewHyperLink.Description = .Description
                                NewHyperLink.SubLocation = .SubLocation
                                PrcHypCol.Add(NewHyperLink)
                            End Using
                        End With
                    End Using
                Else
                    ' Token substitution happens only here, after the operator step, so hyperlink
                    ' names keep #FILCTR and #FILTOT literally. With FilCtr 3, "SHEET-#FILCTR"
                    ' becomes "SHEET-3".
                    PrcRepPrs(2) = PrcRepPrs(2).Replace("#FILCTR", FilCtr.ToString)
                    PrcRepPrs(2) = PrcRepPrs(2).Replace("#FILTOT", FilTot.ToString)
                    ' A failed write does not stop the remaining replacements; it only sets
                    ' WriteAll so that one warning is shown for the entity.
                    Try
                        PrcSet(PrcObj, PrcRepPrs(0), PrcRepPrs(2))
                    Catch ex As System.Exception
                        WriteAll = False
                    End Try
                End If
            Next
            ' The warning names the drawing and the entity handle, so the object can be found
            ' afterwards.
            If Not WriteAll Then SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                                         "[" & DwgFil & "," & _
                                                         PrcObj.ObjectId.Handle.ToString & _
                                                         "] One or more properties not set", True)
            PrcRes = True
        End If
        Return PrcRes
    End Function
    ''' <summary>
    ''' Follows a dotted path one member at a time: "MText.Height" reads MText from the entity, then
    ''' Height from that object. A path without dots is a single get.
    ''' </summary>
    Private Function PrcGet(ByVal PrcObj As Object, ByVal PrcPth As String) As Object
        For Each PrcNam As String In PrcPth.Split(".")
            PrcObj = CallByName(PrcObj, PrcNam, CallType.Get)
        Next
        Return PrcObj
    End Function
    ''' <summary>
    ''' Sets the last member of a dotted path recursively. For "MText.Contents" it gets MText, sets
    ''' Contents on it, then assigns MText back to the entity.
    ''' </summary>
    Private Sub PrcSet(ByVal PrcObj As Object, ByVal PrcPth As String, ByVal PrcVal As Object)
        Dim PrcDot As Integer = PrcPth.IndexOf(".")
        If PrcDot < 0 Then
            CallByName(PrcObj, PrcPth, CallType.Set, PrcVal)
        Else
            Dim PrcSub As Object = CallByName(PrcObj, PrcPth.Substring(0, PrcDot), CallType.Get)
            PrcSet(PrcSub, PrcPth.Substring(PrcDot + 1), PrcVal)
            ' Assigning the sub-object back makes the change reach the parent even when the getter
            ' returned a separate object rather than a live reference.
            CallByName(PrcObj, PrcPth.Substring(0, PrcDot), CallType.Set, PrcSub)
        End If
    End Sub
#End Region 'ReplaceEval
#Region "ReplaceFndGrd"
    ''' <summary>
    ''' Marks the loaded rule as changed, so ReplacePrcLst_SelectedIndexChanged saves the grid back
    ''' before showing another rule.
    ''' </summary>
    Private Sub ReplaceFndGrd_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ReplaceEdit = True
    End Sub
#End Region 'ReplaceFndGrd
#Region "ReplaceGrd2Str"
    ''' <summary>
    ''' Joins the grid rows into the rule format: rows ("Layer","=","0") and
    ''' ("ColorIndex","&lt;&gt;","7") give "Layer»=»0¦ColorIndex»&lt;&gt;»7". Rows whose first cell
    ''' fails IsValid are left out.
    ''' </summary>
    Private Function ReplaceGrd2Str(ByVal GrdObj As DataGridView) As String
        Dim PrcStr As String = ""
        ' The loop stops one short of RowCount, so the grid's final row (its new-row entry when
        ' adding rows is enabled) is never read.
        For PrcRow As Int16 = 0 To CShort(GrdObj.RowCount - 2)
            If (Convert.ToString(GrdObj.Item(0, PrcRow).Value)).IsValid Then
                Dim PrcFld As String = GrdObj.Item(0, PrcRow).Value & _
                    "»" & GrdObj.Item(1, PrcRow).Value & "»" & _
                    GrdObj.Item(2, PrcRow).Value
                PrcStr = PrcStr & IIf(PrcStr.IsValid, "¦", "") & PrcFld
            End If
        Next
        Return PrcStr
    End Function
#End Region 'ReplaceGrd2Str
#Region "ReplaceListUpdate"
    ''' <summary>
    ''' Rebuilds the list in ReplaceData order, so a list index equals the rule's index in
    ''' ReplaceData, which the selection handler relies on.
    ''' </summary>
    Private Sub ReplaceListUpdate()
        ReplacePrcLst.Items.Clear()
        For Each ReplaceTemp In ReplaceData
            ReplacePrcLst.Items.Add(ReplaceTemp.ObjTyp)
        Next
    End Sub
#End Region 'ReplaceListUpdate
#Region "ReplaceLoad"
    ''' <summary>
    ''' The file starts with a rule count, followed by three lines per rule: object type, find data
    ''' and replace data. ReplaceSave writes the same layout.
    ''' </summary>
    Private Sub ReplaceLoad_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using LoaDlg As New OpenFileDialog
            LoaDlg.Filter = "All Supported Formats|*.frd;*.fru|Find Replace Data (*.frd)|*.frd|Find Replace Unicode (*.fru)|*.fru"
            LoaDlg.Title = "Load Data File"
            If LoaDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Loading replaces the current rules instead of adding to them.
                ReplaceClear_Click(Nothing, Nothing)
                Dim EncFmt As System.Text.Encoding = System.Text.Encoding.Default
                ' Files ending in FRU are read as UTF-16 (Encoding.Unicode); all others use the
                ' system default code page.
                If LoaDlg.FileName.ToUpper.EndsWith("FRU") Then EncFmt = System.Text.Encoding.Unicode
                Using LoaDat As New System.IO.StreamReader(LoaDlg.FileName, EncFmt)
                    For PrsRow As Int16 = 1 To CInt(LoaDat.ReadLine)
                        ReplaceTemp.ObjTyp = LoaDat.ReadLine
                        ReplaceTemp.FndDat = LoaDat.ReadLine
                        ReplaceTemp.RepDat = LoaDat.ReadLine
                        ' Older property names in loaded rules are renamed to the names that
                        ' PrcGet and PrcSet use: Color to ColorIndex and TagString to Tag, and for
                        ' MText only, TextString to Contents. The "»" in each pattern limits the
                        ' match to the property field.
                        ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("Color»", "ColorIndex»")
                        ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("Color»", "ColorIndex»")
                        ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("TagString»", "Tag»")
                        ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("TagString»", "Tag»")
                        If ReplaceTemp.ObjTyp = "ObjMText" Then
                            ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("TextString»", "Contents»")
                            ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("TextString»", "Contents»")
                        End If
                        ReplaceData.Add(ReplaceTemp)
                    Next
                    LoaDat.Close()
                End Using
                ReplaceListUpdate()
            End If
        End Using
    End Sub
#End Region 'ReplaceLoad
#Region "ReplaceObjTyp"
    ''' <summary>
    ''' Rebuilds the property and operator choices of both grids for the selected object type.
    ''' </summary>
    Private Sub ReplaceObjTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Both grids are cleared below, so no edit is left to save back.
        ReplaceEdit = False
        Dim FndOpr As String() = {"=", "<", "<=", ">", ">=", "<>", "SB", "SE", "SC"}
        Dim FndFld As String = ""
        Dim FndCol As New List(Of String)
        Dim RepOpr As String() = {"=", "RB", "RE", "SP", "SR", "SS"}
        Dim RepFld As String = ""
        Dim RepCol As New List(Of String)
        ' Each type lists the properties it can test and the ones it can set. The find lists also
        ' include computed values, such as Area or Length, that the replace lists leave out.
        Select Case RepObjTyp.Text
            Case "Obj2dPolyline"
                FndFld = "Area¦Length¦Elevation¦Closed¦LinetypeGeneration"
                RepFld = "Elevation¦Closed¦LinetypeGeneration"
            Case "Obj3dPolyline"
                FndFld = "Closed¦Length"
                RepFld = "Closed"
            Case "Obj3dSolid"
                FndFld = "Volume"
            Case "ObjArc"
                FndFld = "Area¦EndAngle¦Radius¦StartAngle¦Thickness"
                RepFld = "Radius¦StartAngle¦EndAngle¦Thickness"
            Case "ObjAttribute"
                FndFld = "BlockName¦Tag¦TextString¦Height¦Rotation¦StyleName¦Alignment"
                RepFld = "Tag¦TextString¦Height¦Rotation¦StyleName¦Alignment"
            Case "ObjBlockReference"
                FndFld = "Name¦HasAttributes¦Rotation¦XScaleFactor¦YScaleFactor¦ZScaleFactor"
                RepFld = "Rotation¦XScaleFactor¦YScaleFactor¦ZScaleFactor"
            Case "ObjCircle"
                FndFld = "Area¦Circumference¦Diameter¦Radius¦Thickness"
                RepFld = "Radius¦Thickness"
            Case "ObjDimension"
                FndFld = "DimensionText¦Measurement"
                RepFld = "DimensionText"
            Case "ObjEllipse"
                FndFld = "Area¦StartAngle¦EndAngle"
                RepFld = "StartAngle¦EndAngle"
            Case "ObjFace"
            Case "ObjHatch"
                FndFld = "Area¦Elevation¦PatternName¦PatternAngle¦PatternScale"
                RepFld = "Elevation¦PatternName¦PatternAngle¦PatternScale"
            Case "ObjLeader"
            Case "ObjLine"
                FndFld = "Angle¦Length¦Thickness"
                RepFld = "Thickness"
            Case "ObjMLeader"
                FndFld = "MText.Contents¦MText.Height¦MText.Rotation¦MText.Width¦MText.StyleName¦MText.AttachmentPoint"
                RepFld = "MText.Contents¦MText.Height¦MText.Rotation¦MText.Width¦MText.StyleName¦MText.AttachmentPoint"
            Case "ObjMText"
                FndFld = "Contents¦Height¦Rotation¦Width¦StyleName¦AttachmentPoint"
                RepFld = "Contents¦Height¦Rotation¦Width¦StyleName¦AttachmentPoint"
            Case "ObjPoint"
                FndFld = "Thickness"
                RepFld = "Thickness"
            Case "ObjPolyline"
                FndFld = "Area¦Length¦Elevation¦Closed¦LinetypeGeneration¦Thickness"
                RepFld = "Elevation¦Closed¦LinetypeGeneration¦Thickness"
            Case "ObjMline"
            Case "ObjRasterImage"
                FndFld = "Name¦ImageFile¦Height¦Rotation¦Width"
                RepFld = "Name¦ImageFile"
            Case "ObjRay"
            Case "ObjRegion"
                FndFld = "Area¦Perimeter"
            Case "ObjSolid"
                FndFld = "Thickness"
                RepFld = "Thickness"
            Case "ObjSpline"
                FndFld = "Area¦Closed"
                RepFld = "Closed"
            Case "ObjTable"
                FndFld = "Height¦HorizontalCellMargin¦IsHeaderSuppressed¦IsTitleSuppressed¦VerticalCellMargin¦Width¦" & _
                    "MinimumTableHeight¦MinimumTableWidth"
                RepFld = "Height¦HorizontalCellMargin¦IsHeaderSuppressed¦IsTitleSuppressed¦VerticalCellMargin¦Width"
            Case "ObjText"
                FndFld = "TextString¦Height¦Rotation¦StyleName¦Alignment"
                RepFld = "TextString¦Height¦Rotation¦StyleName¦Alignment"
            Case "ObjXline"
        End Select
        FndCol.AddRange(FndFld.Split("¦"))
        RepCol.AddRange(RepFld.Split("¦"))
        ' The wildcard type "*" and every "Obj" type also get the common entity properties,
        ' Hyperlink among them, which ReplaceEval handles on its own path.
        If RepObjTyp.Text = "*" Or RepObjTyp.Text.StartsWith("Obj") Then
            Dim SupLst As String() = {"ColorIndex", "Hyperlink", "Layer", _
                                      "Linetype", "LinetypeScale", "Lineweight"}
            FndCol.AddRange(SupLst)
            RepCol.AddRange(SupLst)
        End If
        ' The rows are cleared before the combo items are swapped, so no row keeps a property that
        ' the new type does not offer.
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()
        Using ComFnd As DataGridViewComboBoxColumn = CType(ReplaceFndGrd.Columns(0), DataGridViewComboBoxColumn)
            With ComFnd
                .Items.Clear()
                .Items.AddRange(FndCol.ToArray)
            End With
        End Using
        Using ComOprFnd As DataGridViewComboBoxColumn = CType(ReplaceFndGrd.Columns(1), DataGridViewComboBoxColumn)
            With ComOprFnd
                .Items.Clear()
                .Items.AddRange(FndOpr)
            End With
        End Using
        Using ComRep As DataGridViewComboBoxColumn = CType(ReplaceRepGrd.Columns(0), DataGridViewComboBoxColumn)
            With ComRep
                .Items.Clear()
                .Items.AddRange(RepCol.ToArray)
            End With
        End Using
        Using ComOprRep As DataGridViewComboBoxColumn = CType(ReplaceRepGrd.Columns(1), DataGridViewComboBoxColumn)
            With ComOprRep
                .Items.Clear()
                .Items.AddRange(RepOpr)
            End With
        End Using
    End Sub
#End Region 'ReplaceObjTyp
#Region "ReplaceRepGrd"
    Private Sub ReplaceRepGrd_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ReplaceEdit = True
    End Sub
#End Region 'ReplaceRepGrd
#Region "ReplacePrcLst"
    Private Sub ReplacePrcLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' A pending edit is saved back first, then the selected rule is loaded into the grids. The
        ' type is set first, because changing it clears both grids.
        If ReplaceEdit Then
            ' ReplaceLast still points at the rule shown in the grids, because it is only updated
            ' after the new rule is loaded.
            ReplaceTemp = ReplaceData.Item(ReplaceLast)
            ReplaceTemp.FndDat = ReplaceGrd2Str(ReplaceFndGrd)
            ReplaceTemp.RepDat = ReplaceGrd2Str(ReplaceRepGrd)
            ' The changed record is stored back into the list at the same index.
            ReplaceData(ReplaceLast) = ReplaceTemp
            ReplaceEdit = False
        End If
        ' SelectedIndex is -1 when nothing is selected; the grids are then left as they are.
        If ReplacePrcLst.SelectedIndex >= 0 Then
            ReplaceTemp = ReplaceData.Item(ReplacePrcLst.SelectedIndex)
            RepObjTyp.Text = ReplaceTemp.ObjTyp
            ReplaceStr2Grd(ReplaceFndGrd, ReplaceTemp.FndDat)
            ReplaceStr2Grd(ReplaceRepGrd, ReplaceTemp.RepDat)
            ReplaceLast = ReplacePrcLst.SelectedIndex
        End If
    End Sub
#End Region 'ReplacePrcLst
#Region "ReplaceRules"
    ''' <summary>
    ''' Returns the rules whose object type equals ObjTyp, in the order they are stored in
    ''' ReplaceData.
    ''' </summary>
    Private Function ReplaceRules(ByVal ObjTyp As String) As List(Of RepRec)
        Dim RepRul As New List(Of RepRec)
        For Each ReplaceTemp In ReplaceData
            If ObjTyp = ReplaceTemp.ObjTyp Then RepRul.Add(ReplaceTemp)
        Next
        Return RepRul
    End Function
#End Region 'ReplaceRules 
#Region "ReplaceSave"
    ''' <summary>
    ''' Writes the rule count, then three lines per rule, in the layout that ReplaceLoad_Click
    ''' reads. An existing file is overwritten, and the encoding is chosen by extension as in
    ''' loading.
    ''' </summary>
    Private Sub ReplaceSave_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using SavDlg As New SaveFileDialog
            SavDlg.Filter = "All Supported Formats|*.frd;*.fru|Find Replace Data (*.frd)|*.frd|Find Replace Unicode (*.fru)|*.fru"
            SavDlg.Title = "Create Data File"
            If SavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim EncFmt As System.Text.Encoding = System.Text.Encoding.Default
                If SavDlg.FileName.ToUpper.EndsWith("FRU") Then EncFmt = System.Text.Encoding.Unicode
                Using savDat As New System.IO.StreamWriter(SavDlg.FileName, False, EncFmt)
                    savDat.WriteLine(ReplaceData.Count.ToString)
                    For Each ReplaceTemp In ReplaceData
                        savDat.WriteLine(ReplaceTemp.ObjTyp)
                        savDat.WriteLine(ReplaceTemp.FndDat)
                        savDat.WriteLine(ReplaceTemp.RepDat)
                    Next
                    savDat.Close()
                End Using
            End If
        End Using
    End Sub
#End Region 'ReplaceSave
#Region "ReplaceSort"
    ''' <summary>
    ''' Sorts with RepRec's default comparison, then rebuilds the list so that list indices match
    ''' ReplaceData again.
    ''' </summary>
    Private Sub ReplaceSort_Click(ByVal sender As Object, ByVal e As EventArgs)
        ReplaceData.Sort()
        ReplaceListUpdate()
    End Sub
#End Region 'ReplaceSort
#Region "ReplaceStr2Grd"
    ''' <summary>
    ''' Reverses ReplaceGrd2Str: each "¦" part becomes one row, split at "»" into property, operator
    ''' and value. An empty or invalid string leaves the grid empty.
    ''' </summary>
    Private Sub ReplaceStr2Grd(ByVal GrdObj As DataGridView, ByVal DatStr As String)
        GrdObj.Rows.Clear()
        If DatStr.IsValid Then
            For Each ReplacePart As String In DatStr.Split("¦")
                Dim ReplaceField As String() = ReplacePart.Split("»")
                GrdObj.Rows.Add(ReplaceField(0), ReplaceField(1), ReplaceField(2))
            Next
        End If
    End Sub
#End Region 'ReplaceStr2Grd
#Region "ReplaceFndGrd2"
    ''' <summary>
    ''' Commits the edit as soon as the cell becomes dirty, so a combo-box choice becomes the cell
    ''' value at once instead of when the cell is left.
    ''' </summary>
    Private Sub ReplaceFndGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ReplaceFndGrd.IsCurrentCellDirty Then ReplaceFndGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
#End Region 'ReplaceFndGrd2
#Region "ReplaceRepGrd2"
    Private Sub ReplaceRepGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        If ReplaceRepGrd.IsCurrentCellDirty Then ReplaceRepGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
#End Region 'ReplaceRepGrd2
#Region "VariableAdd"
    ''' <summary>
    ''' Adding and deleting variable rows is handled entirely by the SupExtDataGrid helpers.
    ''' </summary>
    Private Sub VarAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
        SupExtDataGrid.RowAdd(VarGrd)
    End Sub
#End Region 'VariableAdd
#Region "VariableCellDirtyStateChanged"
    ''' <summary>
    ''' Commits each change at once, as in the two rule grids.
    ''' </summary>
    Private Sub VarGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        If VarGrd.IsCurrentCellDirty Then VarGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
#End Region 'VariableCellDirtyStateChanged
#Region "VariableDelete"
    Private Sub VarDel_Click(ByVal sender As Object, ByVal e As EventArgs)
        SupExtDataGrid.RowDelete(VarGrd)
    End Sub
#End Region 'VariableDelete

End Class
