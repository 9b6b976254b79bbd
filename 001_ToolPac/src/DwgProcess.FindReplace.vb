' Keeps a list of find/replace rules for drawing objects and applies them. Each rule holds an
' object type, a find string and a replace string; the find and replace strings are "¦"-separated
' lists of "property»operator»value" entries. Two grids edit one rule at a time, ReplacePrcLst
' lists the rules, and ReplaceEdit with ReplaceLast decide when grid edits must be written back
' into ReplaceData before another rule is shown. Rules are saved to and loaded from line-based
' text files. During processing, ReplaceRules picks the rules for a type, and ReplaceEval tests
' each find entry against the object through late-bound property reads; when every entry passes,
' it writes each replace entry through ReplaceSet.
Imports ToolPac.SupExtDataGrid
Imports ToolPac.SupExtEditor
Imports ToolPac.SupExtStrings
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports System.IO
Imports System.Math
Imports System.Text
Imports Cmn = ToolPac.Constants
Imports Blk = ToolPac.DwgBlockStatus

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    'Replace Properties

    Private Function ReplaceEval(ByVal PrcObj As Object, ByVal PrcRul As RepRec) As Boolean
        ' Holds the value read for the current find entry; after the loop it keeps the value of
        ' the last entry only, which is what the RB and RE modes use.
        Dim FndVal As Object
        Dim FndSrc, PrcTyp As String()
        Dim IsFnd As Boolean
        ' One result per find entry; the rule matches only when AllTrue accepts the whole list.
        Dim BolLst As List(Of Boolean) = New List(Of Boolean)
        Dim RepStr As String
        Dim IsRep2Chk As Boolean
        Dim IsRepSet As Boolean
        Dim RepDat, RepTyp As String()
        Dim RepFnd As String

        ReplaceEval = False
        FndVal = Nothing

        'Find Processing --------------------------------------------------
        FndSrc = PrcRul.FndDat.Split(CType("¦", Char))

        For Each FndNam As String In FndSrc

            ' Both are reset for each entry, so an unreadable or null property counts as a failed
            ' entry.
            IsFnd = False
            FndVal = Nothing
            PrcTyp = FndNam.Split(CType("»", Char))

            ' A BlockName entry always counts as a match here and reads no value, so its operator
            ' and value are not compared.
            If PrcTyp(0) = "BlockName" Then
                IsFnd = True
            ElseIf PrcTyp(0) = "Hyperlink" Then
                ' Only the name of the first hyperlink is read; an object without hyperlinks
                ' leaves FndVal as Nothing, so the entry fails.
                If PrcObj.HyperLinks.Count > 0 Then
                    Using HypCol As HyperLinkCollection = PrcObj.Hyperlinks()
                        FndVal = HypCol(0).Name
                    End Using
                End If
            Else
                FndVal = ReplaceGet(PrcObj, PrcTyp(0))
            End If

            If Not FndVal Is Nothing Then

                ' The first six operators compare late-bound, so a numeric property is compared
                ' numerically against the rule text, e.g. Radius 2.5 ">" "2" matches. SB, SE and
                ' SC compare text without case. An operator not listed leaves the entry unmatched.
                Select Case PrcTyp(1)
                    Case "="
                        IsFnd = CType(IIf(FndVal = PrcTyp(2), True, False), Boolean)
                    Case "<"
                        IsFnd = CType(IIf(FndVal < PrcTyp(2), True, False), Boolean)
                    Case "<="
                        IsFnd = CType(IIf(FndVal <= PrcTyp(2), True, False), Boolean)
                    Case ">"
                        IsFnd = CType(IIf(FndVal > PrcTyp(2), True, False), Boolean)
                    Case ">="
                        IsFnd = CType(IIf(FndVal >= PrcTyp(2), True, False), Boolean)
                    Case "<>"
                        IsFnd = CType(IIf(FndVal <> PrcTyp(2), True, False), Boolean)
                    Case "SB"
                        IsFnd = FndVal.ToString.ToUpper.StartsWith(PrcTyp(2).ToUpper)
                    Case "SE"
                        IsFnd = FndVal.ToString.ToUpper.EndsWith(PrcTyp(2).ToUpper)
                    Case "SC"
                        IsFnd = FndVal.ToString.ToUpper.Contains(PrcTyp(2).ToUpper)
                End Select

            End If

            BolLst.Add(IsFnd)

        Next

        'Replace Processing
        If AllTrue(BolLst) = True Then

            ' The object is opened for write only after all find entries pass, so objects that
            ' don't match are left read-only.
            If PrcObj.IsWriteEnabled = False Then PrcObj.UpgradeOpen()

            ' Stays True unless some property write throws; one failure does not stop the
            ' remaining entries.
            IsRep2Chk = True
            RepDat = PrcRul.RepDat.Split(CType("¦", Char))

            For Each RepNam As String In RepDat

                IsRepSet = False
                RepTyp = RepNam.Split(CType("»", Char))

                ' RB keeps the tail of the found value after RepFnd and puts the rule text in
                ' front of it. If RepFnd is "ABC", FndVal is "abc-12" and the rule text is "XYZ",
                ' the result is "XYZ-12".
                If RepTyp(1) = "RB" Then        'Replace Beginning
                    RepFnd = PrcRul.FndDat.SplitLast("»")
                    If FndVal IsNot Nothing AndAlso FndVal.ToString.ToUpper.StartsWith(RepFnd.ToUpper) Then
                        RepTyp(2) &= FndVal.ToString.Substring(RepFnd.Length)
                    End If
                Else
                    If RepTyp(1) = "RE" Then    'Replace End
                        ' RE places the leading RepFnd.Length characters of the found value before
                        ' the rule text. If RepFnd is "ABC", FndVal is "ABC-12" and the rule text
                        ' is "-99", the result is "ABC-99".
                        RepFnd = PrcRul.FndDat.SplitLast("»")
                        If FndVal IsNot Nothing AndAlso FndVal.ToString.ToUpper.StartsWith(RepFnd.ToUpper) Then
                            RepTyp(2) = FndVal.ToString.Substring(0, RepFnd.Length) & RepTyp(2)
                        End If
                    Else
                        ' SP puts the rule text in front of the property's current value, e.g.
                        ' "P-" and "101" give "P-101".
                        If RepTyp(1) = "SP" Then    'Surround Prefix
                            RepTyp(2) &= ReplaceGet(PrcObj, RepTyp(0))
                        Else
                            ' SR needs "old|new" in the value field and replaces old with new
                            ' inside the current value; without a "|" the rule text is written
                            ' unchanged.
                            If RepTyp(1) = "SR" Then    'Surround Replace
                                If RepTyp(2).Contains("|") Then
                                    RepStr = ReplaceGet(PrcObj, RepTyp(0))
                                    ' Reassigning RepDat here does not change the loop, since For
                                    ' Each already holds the original array.
                                    RepDat = RepTyp(2).Split(CType("|", Char))
                                    RepTyp(2) = RepStr.Replace(RepDat(0), RepDat(1))
                                End If
                            Else
                                ' SS appends the rule text after the current value, e.g. "101" and
                                ' "-A" give "101-A".
                                If RepTyp(1) = "SS" Then    'Surround Suffix
                                    RepTyp(2) = ReplaceGet(PrcObj, RepTyp(0)) & RepTyp(2)
                                End If
                            End If
                        End If
                    End If
                End If

                ' A Hyperlink entry clears all hyperlinks and adds one with the new name. It keeps
                ' the description and sub-location of the first old link, if there was one.
                If RepTyp(0) = "Hyperlink" Then
                    Using HypCol As HyperLinkCollection = PrcObj.Hyperlinks()
                        Dim CurHyp As HyperLink = Nothing
                        If HypCol.Count > 0 Then CurHyp = HypCol(0)
                        Do While HypCol.Count > 0
                            HypCol.RemoveAt(0)
                        Loop
                        Using TmpHyp As New HyperLink
                            TmpHyp.Name = RepTyp(2)
                            If CurHyp IsNot Nothing Then
                                TmpHyp.Description = CurHyp.Description
                                TmpHyp.SubLocation = CurHyp.SubLocation
                            End If
                            HypCol.Add(TmpHyp)
                        End Using
                    End Using
                    ' Hyperlink entries skip the #FILCTR/#FILTOT substitution and ReplaceSet.
                    Continue For
                End If

                ' The tokens are replaced with the values of FilCtr and FilTot, e.g. "Sheet
                ' #FILCTR of #FILTOT" can become "Sheet 3 of 10".
                RepTyp(2) = RepTyp(2).Replace("#FILCTR", FilCtr.ToString)
                RepTyp(2) = RepTyp(2).Replace("#FILTOT", FilTot.ToString)

                Try
                    ReplaceSet(PrcObj, RepTyp(0), RepTyp(2))

                Catch ex As System.Exception
                    IsRep2Chk = False
                End Try

            Next

            If IsRep2Chk = False Then
                ' One message per object names the drawing and the object handle, not the
                ' properties that failed.
                EchoString(ActEdt, "[" & DwgFil & "," & PrcObj.ObjectId.Handle.ToString & "] One or more properties not set", True)
            End If

            ' True means the find matched and the replace ran, even if some writes failed.
            ReplaceEval = True
        End If

    End Function

    ''' <summary>
    ''' Reads a property by name; a dotted name such as "MText.Contents" is read one step at a time.
    ''' </summary>
    Private Function ReplaceGet(ByVal PrcObj As Object, ByVal PrpNam As String) As Object
        ' Each step reads from the object returned by the previous step; a name without dots makes
        ' a single read.
        For Each PrpStp As String In PrpNam.Split("."c)
            PrcObj = CallByName(PrcObj, PrpStp, CallType.Get)
        Next
        Return PrcObj
    End Function

    ''' <summary>
    ''' Sets a property by name. For a dotted name the inner object is read, set and assigned back,
    ''' since a property such as MLeader.MText hands out a copy.
    ''' </summary>
    Private Sub ReplaceSet(ByVal PrcObj As Object, ByVal PrpNam As String, ByVal PrpVal As Object)
        ' Only the first dot splits the name; deeper names are handled by the recursion, and each
        ' level assigns its inner object back on the way out.
        Dim PrpDot As Integer = PrpNam.IndexOf(".")
        If PrpDot < 0 Then
            CallByName(PrcObj, PrpNam, CallType.Set, PrpVal)
        Else
            Dim PrpSub As Object = CallByName(PrcObj, PrpNam.Substring(0, PrpDot), CallType.Get)
            ReplaceSet(PrpSub, PrpNam.Substring(PrpDot + 1), PrpVal)
            CallByName(PrcObj, PrpNam.Substring(0, PrpDot), CallType.Set, PrpSub)
        End If
    End Sub

    Private Sub ReplaceFndGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ReplaceFndGrd.CellEndEdit
        ' Marks the grids as changed so that the next list selection writes them back to the rule
        ' first.
        ReplaceEdit = True
    End Sub

    Private Function ReplaceGrd2Str(ByVal GrdObj As DataGridView) As String
        Dim StrTmp, StrRpt As String

        StrRpt = ""
        ' The last grid row is left out, and rows whose property cell fails IsValid are dropped.
        For ItmCtr As Short = 0 To GrdObj.RowCount - 2

            If System.Convert.ToString(GrdObj(0, ItmCtr).Value).IsValid Then
                ' Builds "property»operator»value", e.g. "Layer»=»0"; entries are joined with "¦",
                ' giving "Layer»=»0¦ColorIndex»>»2".
                StrTmp = CType(GrdObj(0, ItmCtr).Value & "»" & GrdObj(1, ItmCtr).Value & "»" & GrdObj(2, ItmCtr).Value, String)
                StrRpt &= IIf(StrRpt.IsValid, "¦", "")
                StrRpt &= StrTmp
            End If

        Next

        Return StrRpt
    End Function

    Private Sub ReplaceListUpdate()

        ' The list shows rules in ReplaceData order, so a list index is also the index into
        ' ReplaceData.
        ReplacePrcLst.Items.Clear()
        For Each ReplaceTemp In ReplaceData
            ReplacePrcLst.Items.Add(ReplaceTemp.ObjTyp)
        Next

    End Sub

    Private Sub ReplaceLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceLoad.Click

        Using IptDlg As New OpenFileDialog
            IptDlg.Filter = "All Supported Formats|*.frd;*.fru|Find Replace Data (*.frd)|*.frd|Find Replace Unicode (*.fru)|*.fru"
            IptDlg.Title = "Load Data File"
            If IptDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' Existing rules are cleared before loading, so a load replaces the set rather
                ' than adding to it.
                ReplaceClear_Click(Nothing, Nothing)
                ' The extension picks the encoding: .fru files are read as Unicode and any other
                ' file with the system default. ReplaceSave_Click uses the same rule.
                Dim EncTyp As Encoding = Encoding.Default
                If IptDlg.FileName.ToUpper.EndsWith("FRU") Then
                    EncTyp = Encoding.Unicode
                End If
                Using RdrObj As New StreamReader(IptDlg.FileName, EncTyp)

                    ' The first line gives the rule count, and each rule then takes three lines:
                    ' type, find string, replace string.
                    For Ctr As Short = 1 To CInt(RdrObj.ReadLine())
                        ReplaceTemp.ObjTyp = RdrObj.ReadLine()
                        ReplaceTemp.FndDat = RdrObj.ReadLine()
                        ReplaceTemp.RepDat = RdrObj.ReadLine()

                        ' These renames map older property names to the ones read here. Including
                        ' "»" keeps names that merely start with them, such as ColorIndex, from
                        ' being renamed again.
                        ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("Color»", "ColorIndex»")
                        ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("Color»", "ColorIndex»")
                        ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("TagString»", "Tag»")    'Acad To Bricad
                        ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("TagString»", "Tag»")    'Acad To Bricad

                        ' TextString becomes Contents only for MText rules; other types keep
                        ' TextString.
                        If ReplaceTemp.ObjTyp = "ObjMText" Then
                            ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("TextString»", "Contents»")
                            ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("TextString»", "Contents»")
                        End If

                        ReplaceData.Add(ReplaceTemp)
                    Next

                    RdrObj.Close()
                End Using
                ReplaceListUpdate()
            End If
        End Using

    End Sub

    Private Sub ReplaceObjTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RepObjTyp.SelectedIndexChanged
        Dim BolOpr, RepOps, ComPrp As String()
        Dim FndCol, RepCol As List(Of String)
        Dim FndTxt, RepTxt As String

        ' A type change resets the edit flag because the grids are cleared below.
        ReplaceEdit = False
        FndTxt = ""
        RepTxt = ""

        ' Each case lists the properties offered for finding and for replacing. Read-only ones,
        ' such as Area or Volume, appear only in the find list. Types with no case or an empty
        ' case get no type-specific properties.
        Select Case RepObjTyp.Text
            Case "Obj2dPolyline"
                FndTxt = "Area¦Length¦Elevation¦Closed¦LinetypeGeneration"
                RepTxt = "Elevation¦Closed¦LinetypeGeneration"
            Case "Obj3dPolyline"
                FndTxt = "Closed¦Length"
                RepTxt = "Closed"
            Case "Obj3dSolid"
                FndTxt = "Volume"     'ReadOnly
            Case "ObjArc"
                FndTxt = "Area¦EndAngle¦Radius¦StartAngle¦Thickness"
                RepTxt = "Radius¦StartAngle¦EndAngle¦Thickness"
            Case "ObjAttribute"
                FndTxt = "BlockName¦Tag¦TextString¦Height¦Rotation¦StyleName¦Alignment"
                RepTxt = "Tag¦TextString¦Height¦Rotation¦StyleName¦Alignment"
            Case "ObjBlockReference"
                FndTxt = "Name¦HasAttributes¦Rotation¦XScaleFactor¦YScaleFactor¦ZScaleFactor"
                RepTxt = "Rotation¦XScaleFactor¦YScaleFactor¦ZScaleFactor"
            Case "ObjCircle"
                FndTxt = "Area¦Circumference¦Diameter¦Radius¦Thickness"
                RepTxt = "Radius¦Thickness"
            Case "ObjDimension"
                FndTxt = "DimensionText¦Measurement"
                RepTxt = "DimensionText"
            Case "ObjEllipse"
                FndTxt = "Area¦StartAngle¦EndAngle"
                RepTxt = "StartAngle¦EndAngle"
            Case "ObjFace"
                '  Cannot modify this object because it is read-only.
                '  Properties = 4corners
            Case "ObjHatch"
                FndTxt = "Area¦Elevation¦PatternName¦PatternAngle¦PatternScale"
                RepTxt = "Elevation¦PatternName¦PatternAngle¦PatternScale"
            Case "ObjLeader"
                '  Variable
            Case "ObjLine"
                FndTxt = "Angle¦Length¦Thickness"
                RepTxt = "Thickness"
            Case "ObjMLeader"
                FndTxt = "MText.Contents¦MText.Height¦MText.Rotation¦MText.Width¦MText.StyleName¦MText.AttachmentPoint"
                RepTxt = FndTxt
            Case "ObjMText"
                FndTxt = "Contents¦Height¦Rotation¦Width¦StyleName¦AttachmentPoint"
                RepTxt = FndTxt
            Case "ObjPoint"
                FndTxt = "Thickness"
                RepTxt = FndTxt
            Case "ObjPolyline"
                FndTxt = "Area¦Length¦Elevation¦Closed¦LinetypeGeneration¦Thickness"
                RepTxt = "Elevation¦Closed¦LinetypeGeneration¦Thickness"
            Case "ObjMline"
                '  n/a
            Case "ObjRasterImage"
                FndTxt = "Name¦ImageFile¦Height¦Rotation¦Width"
                RepTxt = "Name¦ImageFile"
            Case "ObjRay"
                '  Unknown  Position Vector and Direction Vector
            Case "ObjRegion"
                FndTxt = "Area¦Perimeter"     'ReadOnly
            Case "ObjSolid"
                FndTxt = "Thickness"
                RepTxt = "Thickness"
            Case "ObjSpline"
                FndTxt = "Area¦Closed"
                RepTxt = "Closed"
            Case "ObjTable"
                FndTxt = "Height¦HorizontalCellMargin¦IsHeaderSuppressed¦IsTitleSuppressed¦VerticalCellMargin¦Width¦MinimumTableHeight¦MinimumTableWidth"
                RepTxt = "Height¦HorizontalCellMargin¦IsHeaderSuppressed¦IsTitleSuppressed¦VerticalCellMargin¦Width"
            Case "ObjText"
                FndTxt = "TextString¦Height¦Rotation¦StyleName¦Alignment"
                RepTxt = FndTxt
            Case "ObjXline"
        End Select

        FndCol = New List(Of String)
        RepCol = New List(Of String)

        ' Splitting an empty list gives one blank item, which then appears in the combo column.
        FndCol.AddRange(FndTxt.Split(CType("¦", Char)))
        RepCol.AddRange(RepTxt.Split(CType("¦", Char)))

        ' The shared entity properties, including the special Hyperlink entry, are added for "*"
        ' and for every type whose name starts with "Obj".
        If RepObjTyp.Text = "*" Or RepObjTyp.Text.StartsWith("Obj") Then
            ComPrp = {"ColorIndex", "Hyperlink", "Layer", "Linetype", "LinetypeScale", "Lineweight"}
            FndCol.AddRange(ComPrp)
            RepCol.AddRange(ComPrp)
        End If

        ' These are the operators that ReplaceEval understands, for find and replace respectively.
        BolOpr = {"=", "<", "<=", ">", ">=", "<>", "SB", "SE", "SC"}
        RepOps = {"=", "RB", "RE", "SP", "SR", "SS"}

        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()

        ' The combo columns are refilled before any rows are loaded, so stored values match an
        ' item in the list.
        Dim ColObj As DataGridViewComboBoxColumn = CType(ReplaceFndGrd.Columns(0), DataGridViewComboBoxColumn)
        ColObj.Items.Clear()
        ColObj.Items.AddRange(FndCol.ToArray())

        ColObj = CType(ReplaceFndGrd.Columns(1), DataGridViewComboBoxColumn)
        ColObj.Items.Clear()
        ColObj.Items.AddRange(BolOpr)

        ColObj = CType(ReplaceRepGrd.Columns(0), DataGridViewComboBoxColumn)
        ColObj.Items.Clear()
        ColObj.Items.AddRange(RepCol.ToArray())

        ColObj = CType(ReplaceRepGrd.Columns(1), DataGridViewComboBoxColumn)
        ColObj.Items.Clear()
        ColObj.Items.AddRange(RepOps)

    End Sub

    Private Sub ReplaceRepGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ReplaceRepGrd.CellEndEdit
        ReplaceEdit = True
    End Sub

    ''' <summary>
    ''' With no pending edits, loads the selected rule into the grids. Otherwise it first writes the
    ''' grids back to the rule last loaded, then loads the new selection.
    ''' </summary>
    Private Sub ReplacePrcLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplacePrcLst.SelectedIndexChanged

        ' While ReplaceEdit is False, the grids show the rule at ReplaceLast unchanged.
        If ReplaceEdit = False Then
            If ReplacePrcLst.SelectedIndex < 0 Then Exit Sub
            ReplaceTemp = ReplaceData(ReplacePrcLst.SelectedIndex)
            ' Setting the type comes before the grids are filled. If it changes the selection, the
            ' type handler clears and rebuilds the columns, and the rows are added after that.
            RepObjTyp.Text = ReplaceTemp.ObjTyp
            ReplaceStr2Grd(ReplaceFndGrd, ReplaceTemp.FndDat)
            ReplaceStr2Grd(ReplaceRepGrd, ReplaceTemp.RepDat)
            ReplaceLast = ReplacePrcLst.SelectedIndex
        Else
            ' Saves into the rule that was shown, not into the new selection.
            ReplaceTemp = ReplaceData(ReplaceLast)
            ReplaceTemp.FndDat = ReplaceGrd2Str(ReplaceFndGrd)
            ReplaceTemp.RepDat = ReplaceGrd2Str(ReplaceRepGrd)
            ReplaceData(ReplaceLast) = ReplaceTemp
            ReplaceEdit = False
            ' ReplaceEdit is now False, so this call takes the load branch for the new selection.
            ReplacePrcLst_SelectedIndexChanged(sender, e)
        End If

    End Sub

    Private Function ReplaceRules(ByVal ObjTyp As String) As List(Of RepRec)
        Dim RtnVal As New List(Of RepRec)

        ' Matching is exact and case-sensitive on the type text.
        For Each ReplaceTemp In ReplaceData
            If ObjTyp = ReplaceTemp.ObjTyp Then
                RtnVal.Add(ReplaceTemp)
            End If
        Next
        Return RtnVal
    End Function

    Private Sub ReplaceSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceSave.Click
        Dim EncTyp As Encoding

        Using IptDlg As New SaveFileDialog
            IptDlg.Filter = "All Supported Formats|*.frd;*.fru|Find Replace Data (*.frd)|*.frd|Find Replace Unicode (*.fru)|*.fru"
            IptDlg.Title = "Create Data File"
            If IptDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

                EncTyp = Encoding.Default
                If IptDlg.FileName.ToUpper.EndsWith("FRU") Then
                    EncTyp = Encoding.Unicode
                End If

                Using WtrOut As New StreamWriter(IptDlg.FileName, False, EncTyp)
                    ' Writes the same layout that ReplaceLoad_Click reads: a count, then three
                    ' lines per rule.
                    WtrOut.WriteLine(ReplaceData.Count.ToString())

                    For Each ReplaceTemp In ReplaceData
                        WtrOut.WriteLine(ReplaceTemp.ObjTyp)
                        WtrOut.WriteLine(ReplaceTemp.FndDat)
                        WtrOut.WriteLine(ReplaceTemp.RepDat)
                    Next

                    WtrOut.Close()
                End Using
            End If
        End Using

    End Sub

    Private Sub ReplaceSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceSort.Click
        ' Pending grid edits are saved first, because after sorting ReplaceLast could point at a
        ' different rule.
        If ReplaceEdit = True AndAlso ReplacePrcLst.SelectedIndex >= 0 Then ReplacePrcLst_SelectedIndexChanged(Nothing, Nothing)
        ReplaceData.Sort()
        ReplaceListUpdate()
    End Sub

    Private Sub ReplaceStr2Grd(ByVal GrdObj As DataGridView, ByVal DatStr As String)
        Dim PrcDat, PrcFld As String()

        GrdObj.Rows.Clear()
        ' An empty rule string leaves the grid with no rows.
        If DatStr.IsValid Then
            PrcDat = DatStr.Split(CType("¦", Char))
            For Each PrcPrp As String In PrcDat
                PrcFld = PrcPrp.Split(CType("»", Char))
                ' Each entry must have three "»" fields: property, operator, value.
                GrdObj.Rows.Add(PrcFld(0), PrcFld(1), PrcFld(2))
            Next
        End If

    End Sub

    Private Sub ReplaceFndGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceFndGrd.CurrentCellDirtyStateChanged
        ' Commits combo edits at once, so the value is stored before focus leaves the cell.
        If ReplaceFndGrd.IsCurrentCellDirty() Then
            ReplaceFndGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub ReplaceRepGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceRepGrd.CurrentCellDirtyStateChanged
        If ReplaceRepGrd.IsCurrentCellDirty() Then
            ReplaceRepGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub VarAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarAdd.Click
        RowAdd(VarGrd)
    End Sub

    Private Sub VarGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarGrd.CurrentCellDirtyStateChanged
        ' Commits at once so that VarGrd values are current when they are read.
        If VarGrd.IsCurrentCellDirty() Then
            VarGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub VarDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VarDel.Click
        RowDelete(VarGrd)
    End Sub

End Class
