' Keeps a list of find/replace rules, each holding an object type, a find string and a replace
' string, and applies them to drawing objects. Both strings hold entries separated by "¦", and
' each entry is "Property»Operator»Value". The grids and the rule list edit ReplaceData, which
' ReplaceLoad_Click fills from a file. ReplaceRules picks the rules for one object type, and
' ReplaceEval tests a single object against one rule and writes the replace values into it. FilCtr
' and FilTot are shared by all evaluations and feed the #FILCTR and #FILTOT tokens in replace
' values.
Imports System.IO
Imports Teigha.DatabaseServices

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Written into replace values wherever "#FILCTR" appears, but not into hyperlink names.
    ''' </summary>
    Dim FilCtr As Integer                           'Current file number
    ''' <summary>
    ''' Written into replace values wherever "#FILTOT" appears, with the same hyperlink exception.
    ''' </summary>
    Dim FilTot As Integer                           'Total number of files
    ''' <summary>
    ''' Index in ReplaceData of the rule the grids are showing, so that a pending edit is saved back
    ''' to it and not to the newly selected rule.
    ''' </summary>
    Dim ReplaceLast As Integer                      'Last entry saved

#Region "Common"

    ''' <summary>
    ''' Each find entry yields one flag in AllVal, and the flags go to AllTrue. When it returns
    ''' True, the object is opened for write and every replace entry is applied. The result is True
    ''' when the replace step ran, even if some property sets failed.
    ''' </summary>
    Private Function ReplaceEval(PrcObj As Object, PrcRul As RepRec) As Boolean
        Dim ChgFlg As Boolean = False
        Dim PrcVal As Object = Nothing
        Dim AllVal As New List(Of Boolean)
        'Loop through list of find values
        For Each Fnd In PrcRul.FndDat.Split("¦")
            Dim FndFlg As Boolean = False
            'Setup Fnd Property Name and Value
            Dim FndDat = Fnd.Split("»")
            'Collect current value for property
            If FndDat(0) = "BlockName" Then
                ' BlockName is not evaluated here and always counts as matched, because the test
                ' below skips it.
                FndFlg = True
            ElseIf FndDat(0) = "Hyperlink" Then
                ' The hyperlink value is the Name of the first hyperlink only. An object without
                ' hyperlinks leaves PrcVal unchanged.
                If PrcObj.HyperLinks.Count > 0 Then
                    Using HypCol As HyperLinkCollection = PrcObj.Hyperlinks
                        PrcVal = HypCol(0).Name
                    End Using
                End If
            Else
                ' Late-bound read of the property named in the rule, so an unknown name throws out
                ' of this function.
                PrcVal = CallByName(PrcObj, FndDat(0), CallType.Get)
            End If
            'Evaluate Property Value Fnd
            If FndDat(0) <> "BlockName" AndAlso Not PrcVal Is Nothing Then
                ' The comparisons are late-bound between the property value and the rule's string.
                ' A numeric property such as Radius 2.5 against "<" "3" compares as numbers. A
                ' missing value or an unknown operator leaves the flag False.
                Select Case FndDat(1)
                    Case "="
                        FndFlg = IIf(PrcVal = FndDat(2), True, False)
                    Case "<"
                        FndFlg = IIf(PrcVal < FndDat(2), True, False)
                    Case "<="
                        FndFlg = IIf(PrcVal <= FndDat(2), True, False)
                    Case ">"
                        FndFlg = IIf(PrcVal > FndDat(2), True, False)
                    Case ">="
                        FndFlg = IIf(PrcVal >= FndDat(2), True, False)
                    Case "<>"
                        FndFlg = IIf(PrcVal <> FndDat(2), True, False)
                    Case "SB"
                        ' SB, SE and SC mean starts with, ends with and contains, and they ignore
                        ' case by upper-casing both sides.
                        FndFlg = PrcVal.ToString().ToUpper.StartsWith(FndDat(2).ToUpper)
                    Case "SE"
                        FndFlg = PrcVal.ToString().ToUpper.EndsWith(FndDat(2).ToUpper)
                    Case "SC"
                        FndFlg = PrcVal.ToString().ToUpper.Contains(FndDat(2).ToUpper)
                End Select
            End If
            'Add current find value to return flag
            AllVal.Add(FndFlg)
        Next
        'Update fnd property with replace values
        If AllTrue(AllVal) Then
            ' Properties can only be set once the object is open for write.
            If PrcObj.IsWriteEnabled = False Then PrcObj.UpgradeOpen()
            Dim bMod As Boolean = True
            For Each Rep In PrcRul.RepDat.Split("¦")
                Dim RepDat = Rep.Split("»")
                'convert wild card replaces
                If RepDat(1) = "RB" Then
                    ' SrcStr is taken from the whole find string, not from this entry. For RB,
                    ' with PrcVal "ABC-123", SrcStr "ABC" and replace "XYZ", the tail "-123" is
                    ' appended, which gives "XYZ-123".
                    Dim SrcStr As String = PrcRul.FndDat.SplitLast("»")
                    If PrcVal IsNot Nothing AndAlso PrcVal.ToString().ToUpper.StartsWith(SrcStr.ToUpper) Then
                        RepDat(2) &= PrcVal.ToString().Substring(SrcStr.Length)
                    End If
                ElseIf RepDat(1) = "RE" Then
                    Dim SrcStr As String = PrcRul.FndDat.SplitLast("»")
                    If PrcVal IsNot Nothing AndAlso PrcVal.ToString().ToUpper.StartsWith(SrcStr.ToUpper) Then
                        ' For RE with the same values, the matched start "ABC" is kept and the
                        ' replace text follows, which gives "ABCXYZ". The rest of the old value is
                        ' dropped.
                        RepDat(2) = PrcVal.ToString().Substring(0, SrcStr.Length) & RepDat(2)
                    End If
                ElseIf RepDat(1) = "SP" Then
                    ' SP puts the replace text in front of the current value, so "P-" on "101"
                    ' gives "P-101".
                    RepDat(2) = RepDat(2) & CallByName(PrcObj, RepDat(0), CallType.Get)
                ElseIf RepDat(1) = "SR" Then
                    ' SR takes "old|new" and replaces within the current value. Without a "|", the
                    ' text is written as given.
                    If RepDat(2).Contains("|") Then
                        Dim AplStr As String = CallByName(PrcObj, RepDat(0), CallType.Get)
                        Dim TmpDat As String() = RepDat(2).Split("|")
                        RepDat(2) = AplStr.Replace(TmpDat(0), TmpDat(1))
                    End If
                ElseIf RepDat(1) = "SS" Then
                    ' SS appends the replace text after the current value.
                    RepDat(2) = CallByName(PrcObj, RepDat(0), CallType.Get) & RepDat(2)
                End If
                ' Every existing hyperlink is removed and one new one is added with the new name.
                ' The first old hyperlink's Description and SubLocation are carried over.
                If RepDat(0) = "Hyperlink" Then
                    Using HypCol As HyperLinkCollection = PrcObj.Hyperlinks
                        Dim HypEnt As HyperLink = If(HypCol.Count > 0, HypCol(0), Nothing)
                        Do While HypCol.Count > 0
                            HypCol.RemoveAt(0)
                        Loop
                        Using HypUpd As New HyperLink
                            HypUpd.Name = RepDat(2)
                            If HypEnt IsNot Nothing Then
                                HypUpd.Description = HypEnt.Description
                                HypUpd.SubLocation = HypEnt.SubLocation
                            End If
                            HypCol.Add(HypUpd)
                        End Using
                    End Using
                Else
                    'Put value string in replace property
                    RepDat(2) = RepDat(2).Replace("#FILCTR", FilCtr.ToString)
                    RepDat(2) = RepDat(2).Replace("#FILTOT", FilTot.ToString)
                    ' A failed set is caught so that the remaining entries are still applied. The
                    ' failures are reported as one message per object, giving the drawing file and
                    ' the object handle.
                    Try
                        CallByName(PrcObj, RepDat(0), CallType.Set, RepDat(2))
                    Catch ex As Exception
                        bMod = False
                    End Try
                End If
            Next
            If bMod = False Then
                EchoString(SupExtEditor.ActEdt(), $"[{DwgFil},{PrcObj.ObjectId.Handle.ToString()}] One or more properties not set", True)
            End If
            Return True
        Else
            Return False
        End If
    End Function

#End Region
#Region "Find Replace"
    Private Sub ReplaceFndGrd_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ReplaceFndGrd.CellEndEdit
        ReplaceEdit = True
    End Sub
    ''' <summary>
    ''' Builds the inverse of the rule string format from a grid. Rows whose first cell is empty are
    ''' skipped, and "¦" only goes between kept rows, never before the first.
    ''' </summary>
    Private Function ReplaceGrd2Str(GrdObj As DataGridView) As String
        Dim Holder As String
        Dim RetVal As String = ""
        ' RowCount - 2 leaves out the grid's trailing new-entry row.
        For jj As Int16 = 0 To GrdObj.RowCount - 2
            If GrdObj.Item(0, jj).Value IsNot Nothing AndAlso GrdObj.Item(0, jj).Value.ToString.IsValid Then
                Holder = GrdObj.Item(0, jj).Value & "»" & GrdObj.Item(1, jj).Value & "»" & GrdObj.Item(2, jj).Value
                RetVal &= IIf(RetVal.IsValid, "¦", "")
                RetVal &= Holder
            End If
        Next
        Return RetVal
    End Function
    Private Sub ReplaceListUpdate()
        ' Items are added in ReplaceData order, so a list index is also an index into ReplaceData,
        ' which the selection handler relies on.
        ReplacePrcLst.Items.Clear()
        For Each ReplaceTemp In ReplaceData
            ReplacePrcLst.Items.Add(ReplaceTemp.ObjTyp)
        Next
    End Sub
    ''' <summary>
    ''' The file holds a rule count on its first line, followed by three lines per rule: object
    ''' type, find string, replace string. A non-numeric count makes CInt throw. Loading replaces
    ''' the current rules, because the clear handler runs first.
    ''' </summary>
    Private Sub ReplaceLoad_Click(sender As Object, e As EventArgs) Handles ReplaceLoad.Click
        Using OpenFileDialog As New OpenFileDialog
            OpenFileDialog.Filter = "All Supported Formats|*.frd;*.fru|Find Replace Data (*.frd)|*.frd|Find Replace Unicode (*.fru)|*.fru"
            OpenFileDialog.Title = "Load Data File"
            If OpenFileDialog.ShowDialog() = DialogResult.OK Then
                ReplaceClear_Click(Nothing, Nothing)
                Dim MyEncoding As System.Text.Encoding = System.Text.Encoding.Default
                ' Files ending in .fru are read as UTF-16. Any other file uses the system default
                ' encoding.
                If OpenFileDialog.FileName.ToUpper.EndsWith("FRU") Then
                    MyEncoding = System.Text.Encoding.Unicode
                End If
                Using ImportReader As New StreamReader(OpenFileDialog.FileName, MyEncoding)
                    For JJ As Int16 = 1 To CInt(ImportReader.ReadLine())
                        ReplaceTemp.ObjTyp = ImportReader.ReadLine()
                        ReplaceTemp.FndDat = ImportReader.ReadLine()
                        ReplaceTemp.RepDat = ImportReader.ReadLine()
                        'update legacy property names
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
                    ImportReader.Close()
                End Using
                ReplaceListUpdate()
            End If
        End Using
    End Sub
    Private Sub ReplaceObjTyp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RepObjTyp.SelectedIndexChanged
        ' Changing the type drops the pending-edit flag, and the grids are cleared below, so
        ' unsaved grid edits are lost.
        ReplaceEdit = False
        Dim ObjDat As String = ""
        Dim ObjExc As String = ""
        Select Case RepObjTyp.Text
            Case "Obj2dPolyline"
                ' ObjDat lists the properties that can be tested, and ObjExc lists the subset
                ' offered for replace. Measured values such as Area or Length can only be found.
                ObjDat = "Area¦Length¦Elevation¦Closed¦LinetypeGeneration"
                ObjExc = "Elevation¦Closed¦LinetypeGeneration"
            Case "Obj3dPolyline"
                ObjDat = "Closed¦Length"
                ObjExc = "Closed"
            Case "Obj3dSolid"
                ObjDat = "Volume"
            Case "ObjArc"
                ObjDat = "Area¦EndAngle¦Radius¦StartAngle¦Thickness"
                ObjExc = "Radius¦StartAngle¦EndAngle¦Thickness"
            Case "ObjAttribute"
                ObjDat = "BlockName¦Tag¦TextString¦Height¦Rotation¦StyleName¦Alignment"
                ObjExc = "Tag¦TextString¦Height¦Rotation¦StyleName¦Alignment"
            Case "ObjBlockReference"
                ObjDat = "Name¦HasAttributes¦Rotation¦XScaleFactor¦YScaleFactor¦ZScaleFactor"
                ObjExc = "Rotation¦XScaleFactor¦YScaleFactor¦ZScaleFactor"
            Case "ObjCircle"
                ObjDat = "Area¦Circumference¦Diameter¦Radius¦Thickness"
                ObjExc = "Radius¦Thickness"
            Case "ObjDimension"
                ObjDat = "DimensionText¦Measurement"
                ObjExc = "DimensionText"
            Case "ObjEllipse"
                ObjDat = "Area¦StartAngle¦EndAngle"
                ObjExc = "StartAngle¦EndAngle"
            ' Types with no listed properties give an empty string here, and splitting it puts one
            ' blank item in the lists.
            Case "ObjFace"
            Case "ObjHatch"
                ObjDat = "Area¦Elevation¦PatternName¦PatternAngle¦PatternScale"
                ObjExc = "Elevation¦PatternName¦PatternAngle¦PatternScale"
            Case "ObjLeader"
            Case "ObjLine"
                ObjDat = "Angle¦Length¦Thickness"
                ObjExc = "Thickness"
            Case "ObjMLeader"
                ObjDat = "MText.Contents¦MText.Height¦MText.Rotation¦MText.Width¦MText.StyleName¦MText.AttachmentPoint"
                ObjExc = "MText.Contents¦MText.Height¦MText.Rotation¦MText.Width¦MText.StyleName¦MText.AttachmentPoint"
            Case "ObjMText"
                ObjDat = "Contents¦Height¦Rotation¦Width¦StyleName¦AttachmentPoint"
                ObjExc = "Contents¦Height¦Rotation¦Width¦StyleName¦AttachmentPoint"
            Case "ObjPoint"
                ObjDat = "Thickness"
                ObjExc = "Thickness"
            Case "ObjPolyline"
                ObjDat = "Area¦Length¦Elevation¦Closed¦LinetypeGeneration¦Thickness"
                ObjExc = "Elevation¦Closed¦LinetypeGeneration¦Thickness"
            Case "ObjMline"
            Case "ObjRasterImage"
                ObjDat = "Name¦ImageFile¦Height¦Rotation¦Width"
                ObjExc = "Name¦ImageFile"
            Case "ObjRay"
            Case "ObjRegion"
                ObjDat = "Area¦Perimeter"
            Case "ObjSolid"
                ObjDat = "Thickness"
                ObjExc = "Thickness"
            Case "ObjSpline"
                ObjDat = "Area¦Closed"
                ObjExc = "Closed"
            Case "ObjTable"
                ObjDat = "Height¦HorizontalCellMargin¦IsHeaderSuppressed¦IsTitleSuppressed¦VerticalCellMargin¦Width¦MinimumTableHeight¦MinimumTableWidth"
                ObjExc = "Height¦HorizontalCellMargin¦IsHeaderSuppressed¦IsTitleSuppressed¦VerticalCellMargin¦Width"
            Case "ObjText"
                ObjDat = "TextString¦Height¦Rotation¦StyleName¦Alignment"
                ObjExc = "TextString¦Height¦Rotation¦StyleName¦Alignment"
            Case "ObjXline"
        End Select
        Dim ObjFnd As New List(Of String)
        Dim ObjRep As New List(Of String)
        ObjFnd.AddRange(ObjDat.Split("¦"))
        ObjRep.AddRange(ObjExc.Split("¦"))
        ' Every "Obj" type and "*" also get the general entity properties, which can be both found
        ' and replaced.
        If RepObjTyp.Text = "*" Or RepObjTyp.Text.StartsWith("Obj") Then
            Dim LyrProp() = {"ColorIndex", "Hyperlink", "Layer", "Linetype", "LinetypeScale", "Lineweight"}
            ObjFnd.AddRange(LyrProp)
            ObjRep.AddRange(LyrProp)
        End If
        Dim FndCrt() = {"=", "<", "<=", ">", ">=", "<>", "SB", "SE", "SC"}
        Dim RepCrt() = {"=", "RB", "RE", "SP", "SR", "SS"}
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()
        ' The combo boxes in column 0 hold property names and column 1 holds operators. Find and
        ' replace have separate operator sets.
        Dim PrpCol As DataGridViewComboBoxColumn = CType(ReplaceFndGrd.Columns(0), DataGridViewComboBoxColumn)
        PrpCol.Items.Clear()
        PrpCol.Items.AddRange(ObjFnd.ToArray)
        PrpCol = CType(ReplaceFndGrd.Columns(1), DataGridViewComboBoxColumn)
        PrpCol.Items.Clear()
        PrpCol.Items.AddRange(FndCrt)
        PrpCol = CType(ReplaceRepGrd.Columns(0), DataGridViewComboBoxColumn)
        PrpCol.Items.Clear()
        PrpCol.Items.AddRange(ObjRep.ToArray)
        PrpCol = CType(ReplaceRepGrd.Columns(1), DataGridViewComboBoxColumn)
        PrpCol.Items.Clear()
        PrpCol.Items.AddRange(RepCrt)
    End Sub
    Private Sub ReplaceRepGrd_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ReplaceRepGrd.CellEndEdit
        ReplaceEdit = True
    End Sub
    Private Sub ReplacePrcLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ReplacePrcLst.SelectedIndexChanged
        If ReplaceEdit = False Then
            ' With no pending edit, the selected rule is loaded into the type box and both grids,
            ' and becomes ReplaceLast.
            ReplaceTemp = ReplaceData(ReplacePrcLst.SelectedIndex)
            RepObjTyp.Text = ReplaceTemp.ObjTyp
            ReplaceStr2Grd(ReplaceFndGrd, ReplaceTemp.FndDat)
            ReplaceStr2Grd(ReplaceRepGrd, ReplaceTemp.RepDat)
            ReplaceLast = ReplacePrcLst.SelectedIndex
        Else
            ' An edit is saved into ReplaceLast, the rule the grids were showing, then the newly
            ' selected rule is loaded.
            ReplaceTemp = ReplaceData(ReplaceLast)
            ReplaceTemp.FndDat = ReplaceGrd2Str(ReplaceFndGrd)
            ReplaceTemp.RepDat = ReplaceGrd2Str(ReplaceRepGrd)
            ReplaceData(ReplaceLast) = ReplaceTemp
            ReplaceEdit = False
            ' Calling itself again after ReplaceEdit is cleared takes the load branch for the new
            ' selection. The guard stops this when nothing is selected.
            If ReplacePrcLst.SelectedIndex >= 0 Then ReplacePrcLst_SelectedIndexChanged(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' Returns copies of the matching records from ReplaceData, in list order, for rules whose type
    ''' equals ObjTyp exactly and with case counted.
    ''' </summary>
    Private Function ReplaceRules(ObjTyp As String) As List(Of RepRec)
        Dim RetVal As New List(Of RepRec)
        For Each ReplaceTemp In ReplaceData
            If ObjTyp = ReplaceTemp.ObjTyp Then
                RetVal.Add(ReplaceTemp)
            End If
        Next
        Return RetVal
    End Function
#End Region

End Class
