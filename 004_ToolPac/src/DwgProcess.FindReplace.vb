' Finds drawing objects whose properties match user rules and rewrites their properties, and holds
' the form logic for editing those rules. Rules (object type, find text, replace text) live in
' ReplaceData. They are loaded from .frd/.fru files, listed in ReplacePrcLst, edited in two grids,
' and stored back as strings: groups are separated by ChrW(166) and the property, operator and
' value fields by ChrW(187). Choosing an object type fills the grids' property and operator
' choices. A cell edit sets ReplaceEdit, so the next list selection saves the grids into the rule
' at ReplaceLast instead of loading. During processing, ReplaceRules picks the rules for a type
' and ReplaceEval tests and applies one rule to one object through late-bound property access.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
Imports System.Text

Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Substituted for the #FILCTR token in replace values by ReplaceEval.
    ''' </summary>
    Private FilCtr As Integer 'File Counter
    ''' <summary>
    ''' Substituted for the #FILTOT token in replace values by ReplaceEval.
    ''' </summary>
    Private FilTot As Integer 'File Total
#Region "Find/Replace"
#Region "Build Find Replace Screen"
    ''' <summary>
    ''' Index in ReplaceData of the rule last loaded into the grids; an edited grid is saved back
    ''' into this rule, not into the newly selected one.
    ''' </summary>
    Private ReplaceLast As Integer
    ''' <summary>
    ''' Returns True when every find group passes, even if some properties then fail to set;
    ''' otherwise returns False and leaves the object untouched. A find group such as "Layer»SB»A-"
    ''' matches a layer named "a-wall", because SB, SE and SC compare upper-cased text.
    ''' </summary>
    Private Function ReplaceEval(ByVal PrcObj As Object, ByVal PrcRul As RepRec) As Boolean
        Dim PrcVal As Object = Nothing
        Dim RepOCM As Boolean
        Dim RepBln As New List(Of Boolean)
        Dim RepI3L As String() = PrcRul.FndDat.Split(ChrW(166))
        For Each GrpSub As String In RepI3L
            Dim RepGrp As Boolean = False
            PrcVal = Nothing
            Dim RepI2L As String() = GrpSub.Split(ChrW(187))
            ' A BlockName group reads no value and always counts as passed, so it never filters
            ' out an object.
            If RepI2L(0) = "BlockName" Then
                RepGrp = True
            ElseIf RepI2L(0) = "Hyperlink" Then
                ' Only the first hyperlink's name is compared; with no hyperlinks PrcVal stays
                ' Nothing and the group fails.
                If PrcObj.HyperLinks.Count > 0 Then
                    Using HypLnkCol As HyperLinkCollection = PrcObj.Hyperlinks
                        PrcVal = HypLnkCol.Item(0).Name
                    End Using
                End If
            Else
                ' Any other name is read by late-bound property get, so it must be a readable
                ' property of the object's actual type.
                PrcVal = CallByName(PrcObj, RepI2L(0), CallType.Get)
            End If
            ' A Nothing value skips the comparison and leaves the group False.
            If PrcVal IsNot Nothing Then
                Select Case RepI2L(1)
                    Case "="
                        ' These comparisons are late bound against the rule's string; when the
                        ' property is numeric, VB converts the text to a number, so a ColorIndex
                        ' of 7 passes "=" with "7".
                        RepGrp = IIf(PrcVal = RepI2L(2), True, False)
                    Case "<"
                        RepGrp = IIf(PrcVal < RepI2L(2), True, False)
                    Case "<="
                        RepGrp = IIf(PrcVal <= RepI2L(2), True, False)
                    Case ">"
                        RepGrp = IIf(PrcVal > RepI2L(2), True, False)
                    Case ">="
                        RepGrp = IIf(PrcVal >= RepI2L(2), True, False)
                    Case "<>"
                        RepGrp = IIf(PrcVal <> RepI2L(2), True, False)
                    Case "SB"
                        RepGrp = PrcVal.ToString.ToUpper.StartsWith(RepI2L(2).ToUpper)
                    Case "SE"
                        RepGrp = PrcVal.ToString.ToUpper.EndsWith(RepI2L(2).ToUpper)
                    Case "SC"
                        RepGrp = PrcVal.ToString.ToUpper.Contains(RepI2L(2).ToUpper)
                End Select
            End If
            ' One result per group is kept and judged together by AllTrue below.
            RepBln.Add(RepGrp)
        Next

        If AllTrue(RepBln) Then
            ' The object may have been opened for read, so it is upgraded before any property is
            ' set.
            If PrcObj.IsWriteEnabled = False Then PrcObj.UpgradeOpen()
            ' Stays True only while every property set succeeds; it only controls the warning
            ' below.
            RepOCM = True
            For Each CodSub As String In PrcRul.RepDat.Split(ChrW(166))
                Dim RepC2L As String() = CodSub.Split(ChrW(187))
                ' RB keeps whatever follows the find value's length, e.g. find "OLD", current
                ' "OLD-WALL", replace "NEW" gives "NEW-WALL". PrcVal is the value read by the last
                ' find group, not the property named in this replace group.
                If RepC2L(1) = "RB" Then
                    Dim RepFnd As String = SplitLast(PrcRul.FndDat, ChrW(187))
                    If PrcVal IsNot Nothing AndAlso PrcVal.ToString.ToUpper.StartsWith(RepFnd.ToUpper) Then
                        RepC2L(2) &= PrcVal.ToString.Substring(RepFnd.Length)
                    End If
                ElseIf RepC2L(1) = "RE" Then
                    Dim RepFnd As String = SplitLast(PrcRul.FndDat, ChrW(187))
                    If PrcVal IsNot Nothing AndAlso PrcVal.ToString.ToUpper.StartsWith(RepFnd.ToUpper) Then
                        RepC2L(2) = PrcVal.ToString.Substring(0, RepFnd.Length) & RepC2L(2)
                    End If
                ElseIf RepC2L(1) = "SP" Then 'Set Prefix
                    ' The replace text is placed in front of the current value, e.g. "X-" and
                    ' "WALL" give "X-WALL".
                    RepC2L(2) &= CallByName(PrcObj, RepC2L(0), CallType.Get)
                ElseIf RepC2L(1) = "SR" Then
                    ' The value is written as old|new, e.g. "A|B" turns "A-WALL" into "B-WALL";
                    ' without a "|" the text is written unchanged as the new value.
                    If RepC2L(2).Contains("|") Then
                        Dim RepWrd As String = CallByName(PrcObj, RepC2L(0), CallType.Get)
                        Dim RepRpc As String() = RepC2L(2).Split(Chr(124))
                        RepC2L(2) = RepWrd.Replace(RepRpc(0), RepRpc(1))
                    End If
                ElseIf RepC2L(1) = "SS" Then 'Set Suffix
                    ' The current value comes first and the replace text is appended to it.
                    RepC2L(2) = CallByName(PrcObj, RepC2L(0), CallType.Get) & RepC2L(2)
                End If

                'Handle special case hyperlinks
                If RepC2L(0) = "Hyperlink" Then
                    ' All existing links are removed and one new link named by the replace value
                    ' is added, keeping the first old link's description and sublocation;
                    ' #FILCTR/#FILTOT are not substituted on this path.
                    Using HypLnkCol As HyperLinkCollection = PrcObj.Hyperlinks
                        Dim HypLnk As HyperLink = Nothing
                        If HypLnkCol.Count > 0 Then HypLnk = HypLnkCol.Item(0)
                        Do Until HypLnkCol.Count = 0
                            HypLnkCol.RemoveAt(0)
                        Loop
                        Using newHypLnk As New HyperLink
                            newHypLnk.Name = RepC2L(2)
                            If HypLnk IsNot Nothing Then
                                newHypLnk.Description = HypLnk.Description
                                newHypLnk.SubLocation = HypLnk.SubLocation
                            End If
                            HypLnkCol.Add(newHypLnk)
                        End Using
                    End Using
                Else
                    ' Tokens become the file counters, e.g. "SHEET #FILCTR OF #FILTOT" with FilCtr
                    ' 3 and FilTot 12 gives "SHEET 3 OF 12".
                    RepC2L(2) = RepC2L(2).Replace("#FILCTR", FilCtr.ToString)
                    RepC2L(2) = RepC2L(2).Replace("#FILTOT", FilTot.ToString)
                    ' A failed set is caught so the remaining replace groups still run; failures
                    ' are reported once per object.
                    Try
                        CallByName(PrcObj, RepC2L(0), CallType.Set, RepC2L(2))
                    Catch ex As Exception
                        RepOCM = False
                    End Try
                End If
            Next
            If RepOCM = False Then
                ' The message names the drawing file and the object handle so the object can be
                ' found.
                EchoString(ActEdt, "[" & DwgFil & "," & PrcObj.ObjectId.Handle.ToString & "] One or more properties not set", True)
            End If
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Marks the grids as changed so the next list selection saves them into the rule instead of
    ''' overwriting them.
    ''' </summary>
    Private Sub ReplaceFndGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ReplaceEdit = True
    End Sub
    ''' <summary>
    ''' Rows become property»operator»value groups joined by ChrW(166), the same format ReplaceEval
    ''' splits. The loop stops at RowCount - 2, leaving out the last row, which is the empty new-row
    ''' when the grid allows adding rows. Rows whose property cell is empty are dropped.
    ''' </summary>
    Private Function ReplaceGrd2Str(ByVal GrdObj As Windows.Forms.DataGridView) As String
        Dim GrpSub As String
        Dim GrpStr As String = ""
        For GrdCtr As Int16 = 0 To GrdObj.RowCount - 2
            If GrdObj.Item(0, GrdCtr).Value IsNot Nothing AndAlso GrdObj.Item(0, GrdCtr).Value.ToString.IsValid Then
                GrpSub = GrdObj.Item(0, GrdCtr).Value & ChrW(187) & GrdObj.Item(1, GrdCtr).Value & ChrW(187) & GrdObj.Item(2, GrdCtr).Value
                ' The group separator goes only between groups, never before the first one.
                GrpStr &= IIf(GrpStr.IsValid, ChrW(166), "")
                GrpStr &= GrpSub
            End If
        Next
        Return GrpStr
    End Function
    ''' <summary>
    ''' List positions match ReplaceData positions, which ReplacePrcLst_SelectedIndexChanged relies
    ''' on to index the rules.
    ''' </summary>
    Private Sub ReplaceListUpdate()
        ReplacePrcLst.Items.Clear()
        For Each FndRul As RepRec In ReplaceData
            ReplaceTemp = FndRul
            ReplacePrcLst.Items.Add(ReplaceTemp.ObjTyp)
        Next
    End Sub
    ''' <summary>
    ''' The file holds a rule count on its first line, then three lines per rule: object type, find
    ''' data and replace data. Rules already in the list are cleared first, so loading replaces
    ''' rather than merges.
    ''' </summary>
    Private Sub ReplaceLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using DlgBox As New OpenFileDialog
            DlgBox.Filter = "All Supported Formats|*.frd;*.fru|Find Replace Data (*.frd)|*.frd|Find Replace Unicode (*.fru)|*.fru"
            DlgBox.Title = "Load Data File"
            If DlgBox.ShowDialog = Windows.Forms.DialogResult.OK Then
                ReplaceClear_Click(Nothing, Nothing)
                ' .fru files are read as UTF-16 (Encoding.Unicode); all others use the system
                ' default code page.
                Dim ReplaceEnc As Encoding = Encoding.Default
                If DlgBox.FileName.ToUpper.EndsWith("FRU") Then
                    ReplaceEnc = Encoding.Unicode
                End If
                Using DatStr As New StreamReader(DlgBox.FileName, ReplaceEnc)
                    ' The first line must convert to an integer, or CInt throws.
                    For RepIdx As Int16 = 1 To CInt(DatStr.ReadLine)
                        ReplaceTemp.ObjTyp = DatStr.ReadLine
                        ReplaceTemp.FndDat = DatStr.ReadLine
                        ReplaceTemp.RepDat = DatStr.ReadLine
                        'Begin Backward Compatibility Code
                        ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("Color" & ChrW(187), "ColorIndex" & ChrW(187))
                        ' Matching a name together with its trailing » limits the rename to
                        ' property fields; a value sits last in its group and is never followed by
                        ' ».
                        ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("Color" & ChrW(187), "ColorIndex" & ChrW(187))
                        ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("TagString" & ChrW(187), "Tag" & ChrW(187))
                        ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("TagString" & ChrW(187), "Tag" & ChrW(187))

                        ' TextString becomes Contents only in MText rules, matching the property
                        ' list offered for ObjMText.
                        If ReplaceTemp.ObjTyp = "ObjMText" Then
                            ReplaceTemp.FndDat = ReplaceTemp.FndDat.Replace("TextString" & ChrW(187), "Contents" & ChrW(187))
                            ReplaceTemp.RepDat = ReplaceTemp.RepDat.Replace("TextString" & ChrW(187), "Contents" & ChrW(187))
                        End If
                        'End Backward Compatibility Code

                        ReplaceData.Add(ReplaceTemp)
                    Next
                    DatStr.Close()
                End Using
                ' Rebuilds the visible list once, after all rules are added.
                ReplaceListUpdate()
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Fills the grids' combo columns with the properties and operators valid for the chosen type
    ''' and clears both grids, so rows from another type never remain. Names go into CmnPrp for the
    ''' find grid and ReadOnlyPrp for the replace grid.
    ''' </summary>
    Private Sub ReplaceObjTyp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReplaceEdit = False
        Dim CmnPrp As String = ""
        Dim ReadOnlyPrp As String = ""
        Select Case RepObjTyp.Text
            Case "Obj2dPolyline"
                CmnPrp = "Area" & ChrW(166) & "Length" & ChrW(166) &
                 "Elevation" & ChrW(166) & "Closed" & ChrW(166) & "LinetypeGeneration"
                ReadOnlyPrp = "Elevation" & ChrW(166) & "Closed" & ChrW(166) &
                              "LinetypeGeneration"
            Case "Obj3dPolyline"
                CmnPrp = "Closed" & ChrW(166) & "Length"
                ReadOnlyPrp = "Closed"
            Case "Obj3dSolid"
                CmnPrp = "Volume"
            Case "ObjArc"
                CmnPrp = "Area" & ChrW(166) & "EndAngle" & ChrW(166) &
                         "Radius" & ChrW(166) & "StartAngle" & ChrW(166) &
                         "Thickness"
                ReadOnlyPrp = "Radius" & ChrW(166) & "StartAngle" & ChrW(166) &
                    "EndAngle" & ChrW(166) & "Thickness"
            Case "ObjAttribute"
                ' BlockName appears only in the find list; ReplaceEval treats it as always
                ' passing.
                CmnPrp = "BlockName" & ChrW(166) & "Tag" & ChrW(166) &
                         "TextString" & ChrW(166) & "Height" & ChrW(166) &
                         "Rotation" & ChrW(166) & "StyleName" & ChrW(166) &
                         "Alignment"
                ReadOnlyPrp = "Tag" & ChrW(166) & "TextString" & ChrW(166) &
                    "Height" & ChrW(166) & "Rotation" & ChrW(166) & "StyleName" &
                    ChrW(166) & "Alignment"
            Case "ObjBlockReference"
                CmnPrp = "Name" & ChrW(166) & "HasAttributes" & ChrW(166) &
                         "Rotation" & ChrW(166) & "XScaleFactor" & ChrW(166) &
                         "YScaleFactor" & ChrW(166) & "ZScaleFactor"
                ReadOnlyPrp = "Rotation" & ChrW(166) & "XScaleFactor" & ChrW(166) &
                         "YScaleFactor" & ChrW(166) & "ZScaleFactor"
            Case "ObjCircle"
                CmnPrp = "Area" & ChrW(166) & "Circumference" & ChrW(166) &
                         "Diameter" & ChrW(166) & "Radius" & ChrW(166) &
                         "Thickness"
                ReadOnlyPrp = "Radius" & ChrW(166) & "Thickness"
            Case "ObjDimension"
                CmnPrp = "DimensionText" & ChrW(166) & "Measurement"
                ReadOnlyPrp = "DimensionText"
            Case "ObjEllipse"
                CmnPrp = "Area" & ChrW(166) & "StartAngle" & ChrW(166) &
                         "EndAngle"
                ReadOnlyPrp = "StartAngle" & ChrW(166) & "EndAngle"
            Case "ObjFace"
            ' Types with an empty case get only the default properties plus one empty entry, since
            ' splitting an empty string yields one empty item.
            Case "ObjHatch"
                CmnPrp = "Area" & ChrW(166) & "Elevation" & ChrW(166) &
                         "PatternName" & ChrW(166) & "PatternAngle" & ChrW(166) &
                         "PatternScale"
                ReadOnlyPrp = "Elevation" & ChrW(166) & "PatternName" & ChrW(166) &
                         "PatternAngle" & ChrW(166) & "PatternScale"
            Case "ObjLeader"
            Case "ObjLine"
                CmnPrp = "Angle" & ChrW(166) & "Length" & ChrW(166) &
                         "Thickness"
                ReadOnlyPrp = "Thickness"
            Case "ObjMLeader"
                CmnPrp = "MText.Contents" & ChrW(166) &
                         "MText.Height" & ChrW(166) &
                         "MText.Rotation" & ChrW(166) &
                         "MText.Width" & ChrW(166) &
                         "MText.StyleName" & ChrW(166) &
                         "MText.AttachmentPoint"
                ReadOnlyPrp = "MText.Contents" & ChrW(166) &
                         "MText.Height" & ChrW(166) &
                         "MText.Rotation" & ChrW(166) &
                         "MText.Width" & ChrW(166) &
                         "MText.StyleName" & ChrW(166) &
                         "MText.AttachmentPoint"
            Case "ObjMText"
                CmnPrp = "Contents" & ChrW(166) &
                         "Height" & ChrW(166) &
                         "Rotation" & ChrW(166) &
                         "Width" & ChrW(166) &
                         "StyleName" & ChrW(166) &
                         "AttachmentPoint"
                ReadOnlyPrp = "Contents" & ChrW(166) &
                         "Height" & ChrW(166) &
                         "Rotation" & ChrW(166) &
                         "Width" & ChrW(166) &
                         "StyleName" & ChrW(166) &
                         "AttachmentPoint"
            Case "ObjPoint"
                CmnPrp = "Thickness"
                ReadOnlyPrp = "Thickness"
            Case "ObjPolyline"
                CmnPrp = "Area" & ChrW(166) & "Length" & ChrW(166) &
                 "Elevation" & ChrW(166) & "Closed" & ChrW(166) & "LinetypeGeneration" & ChrW(166) & "Thickness"
                ReadOnlyPrp = "Elevation" & ChrW(166) & "Closed" & ChrW(166) &
                              "LinetypeGeneration" & ChrW(166) & "Thickness"
            Case "ObjMline"
            Case "ObjRasterImage"
                CmnPrp = "Name" & ChrW(166) & "ImageFile" & ChrW(166) &
                         "Height" & ChrW(166) &
                         "Rotation" & ChrW(166) &
                         "Width"
                ReadOnlyPrp = "Name" & ChrW(166) & "ImageFile"
            Case "ObjRay"
            Case "ObjRegion"
                CmnPrp = "Area" & ChrW(166) & "Perimeter"
            Case "ObjSolid"
                CmnPrp = "Thickness"
                ReadOnlyPrp = "Thickness"
            Case "ObjSpline"
                CmnPrp = "Area" & ChrW(166) & "Closed"
                ReadOnlyPrp = "Closed"
            Case "ObjTable"
                CmnPrp = "Height" & ChrW(166) &
                         "HorizontalCellMargin" & ChrW(166) &
                         "IsHeaderSuppressed" & ChrW(166) &
                         "IsTitleSuppressed" & ChrW(166) &
                         "VerticalCellMargin" & ChrW(166) &
                         "Width" & ChrW(166) &
                         "MinimumTableHeight" & ChrW(166) &
                         "MinimumTableWidth"
                ReadOnlyPrp = "Height" & ChrW(166) &
                         "HorizontalCellMargin" & ChrW(166) &
                         "IsHeaderSuppressed" & ChrW(166) &
                         "IsTitleSuppressed" & ChrW(166) &
                         "VerticalCellMargin" & ChrW(166) &
                         "Width"
            Case "ObjText"
                CmnPrp = "TextString" & ChrW(166) & "Height" & ChrW(166) &
                         "Rotation" & ChrW(166) & "StyleName" & ChrW(166) &
                         "Alignment"
                ReadOnlyPrp = "TextString" & ChrW(166) & "Height" & ChrW(166) &
                              "Rotation" & ChrW(166) & "StyleName" & ChrW(166) &
                              "Alignment"
            Case "ObjXline"

        End Select

        Dim RepFndLst As New List(Of String)
        Dim RepRepLst As New List(Of String)
        ' Despite its name, ReadOnlyPrp feeds the replace list; names only in CmnPrp, such as
        ' Area, Length, Volume and BlockName, can be searched but not set.
        RepFndLst.AddRange(CmnPrp.Split(ChrW(166))) 'Add Common Properties to Both Lists
        RepRepLst.AddRange(ReadOnlyPrp.Split(ChrW(166))) 'Read Only not placed on the Replace List
        ' "*" and every Obj type also get the general properties, which are offered both for
        ' searching and for setting.
        If RepObjTyp.Text = "*" Or RepObjTyp.Text.StartsWith("Obj") Then 'Default Object Properties
            Dim ObjDef As String() = {"ColorIndex", "Hyperlink", "Layer", "Linetype", "LinetypeScale", "Lineweight"}
            RepFndLst.AddRange(ObjDef)
            RepRepLst.AddRange(ObjDef)
        End If
        ' These operator codes are the cases ReplaceEval handles; a code it does not know leaves a
        ' find group False and makes a replace group write its text as is.
        Dim RepFndOpr As String() = {"=", "<", "<=", ">", ">=", "<>", "SB", "SE", "SC"}
        Dim RepRepOpr As String() = {"=", "RB", "RE", "SP", "SR", "SS"}

        ' Clearing rows before changing the combo items stops old cells from holding values no
        ' longer in their column's list.
        ReplaceFndGrd.Rows.Clear()
        ReplaceRepGrd.Rows.Clear()
        Using FndPrpCol As DataGridViewComboBoxColumn = CType(ReplaceFndGrd.Columns(0), DataGridViewComboBoxColumn)
            FndPrpCol.Items.Clear()
            FndPrpCol.Items.AddRange(RepFndLst.ToArray)
        End Using
        Using FndOprCol As DataGridViewComboBoxColumn = CType(ReplaceFndGrd.Columns(1), DataGridViewComboBoxColumn)
            FndOprCol.Items.Clear()
            FndOprCol.Items.AddRange(RepFndOpr)
        End Using
        Using RepPrpCol As DataGridViewComboBoxColumn = CType(ReplaceRepGrd.Columns(0), DataGridViewComboBoxColumn)
            RepPrpCol.Items.Clear()
            RepPrpCol.Items.AddRange(RepRepLst.ToArray)
        End Using
        Using RepOprCol As DataGridViewComboBoxColumn = CType(ReplaceRepGrd.Columns(1), DataGridViewComboBoxColumn)
            RepOprCol.Items.Clear()
            RepOprCol.Items.AddRange(RepRepOpr)
        End Using
    End Sub
    Private Sub ReplaceRepGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Shares the ReplaceEdit flag with the find grid, so an edit in either grid is saved on
        ' the next selection.
        ReplaceEdit = True 'Required Otherwise it Reports false positives
    End Sub
    ''' <summary>
    ''' Either loads the selected rule into the grids, or, after an edit, saves the grids into the
    ''' rule at ReplaceLast.
    ''' </summary>
    Private Sub ReplacePrcLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ReplaceEdit = False Then
            ' A cleared selection gives -1, which would fail as an index into ReplaceData.
            If ReplacePrcLst.SelectedIndex < 0 Then Exit Sub
            ReplaceTemp = ReplaceData(ReplacePrcLst.SelectedIndex)
            ' The type is set before the grids are filled; if setting it raises
            ' ReplaceObjTyp_SelectedIndexChanged, that handler clears both grids, and filling them
            ' afterwards keeps the loaded rows.
            RepObjTyp.Text = ReplaceTemp.ObjTyp
            ReplaceStr2Grd(ReplaceFndGrd, ReplaceTemp.FndDat)
            ReplaceStr2Grd(ReplaceRepGrd, ReplaceTemp.RepDat)
            ReplaceLast = ReplacePrcLst.SelectedIndex
        Else
            ' In this branch the newly selected rule is not loaded; another selection change is
            ' needed to show it.
            ReplaceTemp = ReplaceData(ReplaceLast)
            ReplaceTemp.FndDat = ReplaceGrd2Str(ReplaceFndGrd)
            ReplaceTemp.RepDat = ReplaceGrd2Str(ReplaceRepGrd)
            ReplaceData(ReplaceLast) = ReplaceTemp
            ' Reset so the next selection loads instead of saving again.
            ReplaceEdit = False
        End If
    End Sub
    ''' <summary>
    ''' Returns the rules whose object type equals ObjTyp exactly and case-sensitively, in list
    ''' order. "*" rules come back only when "*" itself is asked for. The shared ReplaceTemp field
    ''' is overwritten along the way.
    ''' </summary>
    Private Function ReplaceRules(ByVal ObjTyp As String) As List(Of RepRec)
        Dim RepTmp As New List(Of RepRec)
        For Each FndRul As RepRec In ReplaceData
            ReplaceTemp = FndRul
            If ObjTyp = ReplaceTemp.ObjTyp Then
                RepTmp.Add(ReplaceTemp)
            End If
        Next
        Return RepTmp
    End Function
#End Region
#End Region
End Class
