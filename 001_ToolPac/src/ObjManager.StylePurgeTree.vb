' Implements the text-style and table-style purges for the object manager form, along with
' tree-view helpers, the purge-level selector and the export buttons for the PrcGrd grid. Each
' purge function first points the database default style at a fallback style. When the level is
' above 1, it also repoints every reference it scans. It then lets Database.Purge withhold ids
' that are still in use and erases the rest. The returned collection comes from
' OidCollectionCloneX over the candidates, and each erased id is removed from it. The tree helpers
' read ObjectIds from node tags and skip nodes painted DisCol, the colour the purge-level handler
' applies.
Imports Teigha.DatabaseServices

Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    Private Function StylePurge(DatBas As Database, TrnAct As Transaction, OidCol As ObjectIdCollection, UseLev As Integer) As ObjectIdCollection
        Dim RtnCol As ObjectIdCollection = OidCollectionCloneX(OidCol)
        Dim Oid As ObjectId
        Dim StyId As ObjectId

        Oid = DatBas.Textstyle
        ' The Standard text style is the replacement for every reference reassigned below,
        ' including the database's current text style.
        StyId = SymbolUtilityServices.GetTextStyleStandardId(DatBas)
        If OidCol.Contains(Oid) Then DatBas.Textstyle = StyId

        ' At level 1 only the database default is moved, so candidates still referenced elsewhere
        ' stay in use and Purge keeps them.
        If UseLev > 1 Then
            Dim TabBlk As BlockTable
            Dim TabDim As DimStyleTable
            Dim TabTab As DBDictionary
            Dim RowTyp As List(Of RowType)
            Dim TabDis As TableStyle

            Oid = DatBas.DimStyleTableId
            If Oid.IsValid Then
                TabDim = Oid.GetObject(OpenMode.ForRead, False)
                For Each Oid In TabDim
                    Dim DimSty As DimStyleTableRecord
                    DimSty = TrnAct.GetObject(Oid, OpenMode.ForRead)
                    ' The dimension style is upgraded to write only when its text style is
                    ' actually a candidate, so untouched records stay read-only.
                    If OidCol.Contains(DimSty.Dimtxsty) Then
                        DimSty.UpgradeOpen()
                        DimSty.Dimtxsty = StyId
                    End If
                    DimSty = Nothing
                Next Oid
            End If

            Oid = DatBas.TableStyleDictionaryId
            If Oid.IsValid Then
                TabTab = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
                ' A table style stores a separate text style per row type, so each of these four
                ' is checked independently.
                RowTyp = New List(Of RowType)({RowType.DataRow, RowType.TitleRow, RowType.HeaderRow, RowType.UnknownRow})
                For Each DicEnt As DictionaryEntry In TabTab
                    TabDis = TrnAct.GetObject(DicEnt.Value, OpenMode.ForRead)
                    For Each RowKey As RowType In RowTyp
                        If OidCol.Contains(TabDis.TextStyle(RowKey)) Then
                            ' The guard avoids a second UpgradeOpen once an earlier row type of
                            ' the same style has already opened it for write.
                            If Not TabDis.IsWriteEnabled Then TabDis.UpgradeOpen()
                            TabDis.SetTextStyle(StyId, RowKey)
                        End If
                    Next RowKey
                    TabDis = Nothing
                Next DicEnt
            End If

            'BlockReference.AttributeCollection.TextStyleId
            'FeatureControlFrame.TextStyleId
            'Table.Cells.TextStyleId

            TabBlk = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            ' Block table records include model space and paper space layouts as well as block
            ' definitions, so this walks every entity in the drawing.
            For Each Oid In TabBlk
                Dim BlkRec As BlockTableRecord
                BlkRec = TrnAct.GetObject(Oid, OpenMode.ForRead, False)
                For Each BlkOid As ObjectId In BlkRec
                    ' The final True forces entities on locked layers to open for write. Dispatch
                    ' is by runtime type name, so any class not named exactly below falls to Case
                    ' Else.
                    Using BlkEnt As Entity = TrnAct.GetObject(BlkOid, OpenMode.ForWrite, False, True)
                        Select Case BlkEnt.GetType.Name
                            Case "BlockReference"
                                Dim BlkRef As BlockReference
                                Dim AttCol As AttributeCollection
                                Dim AttRef As AttributeReference
                                Dim AttInx As Long
                                Dim AttOid As ObjectId
                                Dim TxtOid As ObjectId

                                BlkRef = BlkEnt
                                AttCol = BlkRef.AttributeCollection
                                ' The loop index is 1-based and read as AttInx - 1 for the
                                ' zero-based collection; an empty collection runs no iterations.
                                For AttInx = 1 To AttCol.Count
                                    AttOid = AttCol.Item(AttInx - 1)
                                    AttRef = AttOid.GetObject(OpenMode.ForWrite, False, True)
                                    TxtOid = AttRef.TextStyleId
                                    If OidCol.Contains(TxtOid) Then AttRef.TextStyleId = StyId
                                Next AttInx
                            Case "FeatureControlFrame"
                                Dim FcfFrm As FeatureControlFrame

                                FcfFrm = BlkEnt
                                Using FcfFrm
                                    If OidCol.Contains(FcfFrm.Dimtxsty) Then FcfFrm.Dimtxsty = StyId
                                End Using
                            Case "Table"
                                Dim TabEdt As Table

                                TabEdt = BlkEnt
                                For RowInx As Long = 0 To TabEdt.Rows.Count - 1
                                    For ColInx As Long = 0 To TabEdt.Columns.Count - 1
                                        ' A cell's TextStyleId is nullable, hence .Value for the
                                        ' lookup.
                                        If OidCol.Contains(TabEdt.Cells(RowInx, ColInx).TextStyleId.Value) Then
                                            TabEdt.Cells(RowInx, ColInx).TextStyleId = StyId
                                        End If

                                    Next ColInx
                                Next RowInx
                            Case Else
                                Dim StyNam As String

                                ' The late-bound property name depends on the host: "TextStyle"
                                ' when the product name is BRICSCAD, otherwise "TextStyleId".
                                StyNam = IIf(SupExtEditor.ProductName(SupExtEditor.ActEdt()) = "BRICSCAD", "TextStyle", "TextStyleId")
                                ' Dimension subclasses are matched by suffix, for example
                                ' RotatedDimension or AlignedDimension, and handled through the
                                ' Dimension base type.
                                If BlkEnt.GetType.Name.EndsWith("Dimension") Then
                                    Dim DimEdt As Dimension

                                    DimEdt = BlkEnt
                                    If OidCol.Contains(DimEdt.TextStyleId) Then
                                        DimEdt.TextStyleId = StyId
                                    End If
                                    DimEdt = Nothing
                                Else
                                    Dim TypLst As List(Of String)

                                    ' Only these four exact type names get their style read and
                                    ' written by late binding; every other entity is left
                                    ' unchanged.
                                    TypLst = New List(Of String)({"AttributeDefinition", "DBText", "MLeader", "MText"})
                                    If TypLst.Contains(BlkEnt.GetType.Name) Then
                                        Dim TxtOid As ObjectId

                                        ' CallByName reads the property named in StyNam, and
                                        ' CallByName with CallType.Let writes StyId back only when
                                        ' the current value is a candidate.
                                        TxtOid = CallByName(BlkEnt, StyNam, CallType.Get)
                                        If OidCol.Contains(TxtOid) Then CallByName(BlkEnt, StyNam, CallType.Let, StyId)
                                    End If
                                End If
                        End Select
                    End Using
                Next BlkOid
            Next Oid
        End If

        ' Purge strips from OidCol every id still referenced. Example: with candidates {A, B} and
        ' B still used by a dimension, OidCol becomes {A}, A is erased, and RtnCol is left holding
        ' B.
        DatBas.Purge(OidCol)

        For Each Oid In OidCol
            Dim TxtRec As TextStyleTableRecord
            TxtRec = TrnAct.GetObject(Oid, OpenMode.ForWrite)
            TxtRec.Erase()
            RtnCol.Remove(Oid)
        Next Oid

        Return RtnCol
    End Function
    Private Function TableStylePurgeX(DatBas As Database, TrnAct As Transaction, OidCol As ObjectIdCollection, UseLev As Integer) As ObjectIdCollection
        Dim RtnCol As ObjectIdCollection = OidCollectionCloneX(OidCol)
        Dim StyId As ObjectId = ObjectId.Null
        Dim TabTab As DBDictionary
        Dim TabDis As TableStyle

        'Get StandardID
        TabTab = TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead)
        ' The dictionary is scanned for a style named exactly "Standard". If none exists, StyId
        ' stays ObjectId.Null and that is the value assigned below.
        For Each DicEnt As DictionaryEntry In TabTab
            TabDis = TrnAct.GetObject(DicEnt.Value, OpenMode.ForRead)
            If TabDis.Name = "Standard" Then
                StyId = TabDis.ObjectId
                Exit For
            End If
        Next DicEnt

        'purge DataBase
        If OidCol.Contains(DatBas.Tablestyle) Then DatBas.Tablestyle = StyId

        'remove refernces
        If UseLev > 1 Then
            Dim TabBlk As BlockTable

            TabBlk = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each Oid As ObjectId In TabBlk
                Dim BlkRec As BlockTableRecord
                ' The final True opens block records even if they are erased.
                BlkRec = TrnAct.GetObject(Oid, OpenMode.ForRead, False, True)
                For Each BlkOid As ObjectId In BlkRec
                    Dim BlkEnt As Entity = TrnAct.GetObject(BlkOid, OpenMode.ForRead, False, True)
                    ' Only entities whose type name is exactly "Table" are checked, and each is
                    ' upgraded to write only when its style is a candidate.
                    If BlkEnt.GetType.Name = "Table" Then
                        Dim TabRef As Table

                        TabRef = BlkEnt
                        If OidCol.Contains(TabRef.TableStyle) Then
                            TabRef.UpgradeOpen()
                            TabRef.TableStyle = StyId
                        End If
                    End If
                Next BlkOid
            Next Oid
        End If

        'Purge Table Style
        DatBas.Purge(OidCol)
        ' After Purge, OidCol holds only unreferenced table styles; each is erased and dropped
        ' from RtnCol, leaving the styles that could not be purged.
        For Each Oid As ObjectId In OidCol
            Dim TabRec As TableStyle
            TabRec = TrnAct.GetObject(Oid, OpenMode.ForWrite)
            TabRec.Erase()
            RtnCol.Remove(Oid)
        Next Oid

        'Rtn-Lst
        Return RtnCol
    End Function
    Private Sub PurLvl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PurLvl.SelectedIndexChanged
        ' IsInit suppresses the prompt and recolouring while the form is still setting its
        ' controls.
        If IsInit Then Exit Sub
        If PurLvl.SelectedIndex > 0 Then
            Dim Rsp As MsgBoxResult

            ' Any level above 0 needs confirmation. Answering No puts the selector back to 0, and
            ' the recolouring below then uses that level.
            Rsp = MsgBox("Are you sure you want to increase the purge level?", MsgBoxStyle.YesNo, Me.Text)
            If Rsp <> MsgBoxResult.Yes Then
                PurLvl.SelectedIndex = 0
            End If
        End If

        For Each PrcTop As TreeNode In DicTop.Nodes
            ' Below level 2, top nodes whose text starts with any DicInv prefix are painted
            ' DisCol, which the tree helpers treat as excluded. At level 2 or above every top node
            ' gets the tree's default colour back.
            If PurLvl.SelectedIndex < 2 Then
                For Each TxtTxt As String In DicInv
                    If PrcTop.Text.StartsWith(TxtTxt) Then
                        PrcTop.ForeColor = DisCol
                        Exit For
                    End If
                Next TxtTxt
            Else
                PrcTop.ForeColor = DicTop.ForeColor
            End If

        Next PrcTop
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub
    Private Sub TbrClk_Click(sender As Object, e As EventArgs) Handles TbrClk.Click
        MsgBox("Additional functionality is available on right click menus," & vbCrLf & "many functions require you to select items before initializing.", MsgBoxStyle.Information, Text)
    End Sub
    ''' <summary>
    ''' Removes the child nodes that are not greyed and whose tag id is absent from NonPur. Greyed
    ''' nodes and the ids that survived purging are kept.
    ''' </summary>
    Private Sub TreeDeleteAllBut(PrcTop As TreeNode, NonPur As ObjectIdCollection)
        ' Matches are gathered first and removed afterwards, because removing nodes while a For
        ' Each runs over PrcTop.Nodes would break the enumeration.
        Dim NonNodLst As List(Of TreeNode) = New List(Of TreeNode)
        Dim NodOid As ObjectId
        For Each NonNod As TreeNode In PrcTop.Nodes
            NodOid = CType(NonNod.Tag, ObjectId)
            If NonNod.ForeColor <> DisCol AndAlso Not NonPur.Contains(NodOid) Then NonNodLst.Add(NonNod)
        Next NonNod
        For Each NonNod As TreeNode In NonNodLst
            TreVue.Nodes.Remove(NonNod)
        Next
    End Sub
    ''' <summary>
    ''' This is the inverse of TreeDeleteAllBut: it removes the non-greyed child nodes whose tag id
    ''' is in OidCol, again collecting them before removal.
    ''' </summary>
    Private Sub TreeDeleteNodes(PrcTop As TreeNode, OidCol As ObjectIdCollection)
        Dim NodOid As ObjectId
        Dim NonNodLst As List(Of TreeNode) = New List(Of TreeNode)
        For Each NonNod As TreeNode In PrcTop.Nodes
            NodOid = CType(NonNod.Tag, ObjectId)
            If NonNod.ForeColor <> DisCol AndAlso OidCol.Contains(NodOid) Then NonNodLst.Add(NonNod)
        Next NonNod
        For Each NonNod As TreeNode In NonNodLst
            TreVue.Nodes.Remove(NonNod)
        Next
    End Sub
    ''' <summary>
    ''' Returns the text of each direct child node in tree order; deeper levels are not visited.
    ''' </summary>
    Private Function TreeNodeNames(PrcTop As TreeNode) As List(Of String)
        Dim RtnLst As List(Of String) = New List(Of String)
        Dim OrgTxt As String
        For Each TmpNod As TreeNode In PrcTop.Nodes
            OrgTxt = TmpNod.Text
            RtnLst.Add(TmpNod.Text)
        Next TmpNod
        Return RtnLst
    End Function
    ''' <summary>
    ''' Builds the purge candidate list from the direct children, skipping invalid ids and nodes
    ''' greyed out with DisCol.
    ''' </summary>
    Private Function TreeObjectIds(PrcTop As TreeNode) As ObjectIdCollection
        Dim RtnCol As ObjectIdCollection = New ObjectIdCollection
        Dim NodOid As ObjectId
        For Each TmpNod As TreeNode In PrcTop.Nodes
            NodOid = CType(TmpNod.Tag, ObjectId)
            If NodOid.IsValid AndAlso TmpNod.ForeColor <> DisCol Then RtnCol.Add(NodOid)
        Next
        Return RtnCol
    End Function
    ''' <summary>
    ''' Maps each LineWeight member name to its integer value; every key is distinct, so none of the
    ''' Add calls collides.
    ''' </summary>
    Private Function WeightDictionary() As Dictionary(Of String, Integer)
        Dim RtnDic As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

        RtnDic.Add("ByBlock", LineWeight.ByBlock)
        RtnDic.Add("ByLayer", LineWeight.ByLayer)
        RtnDic.Add("ByLineWeightDefault", LineWeight.ByLineWeightDefault)
        RtnDic.Add("LineWeight000", LineWeight.LineWeight000)
        RtnDic.Add("LineWeight005", LineWeight.LineWeight005)
        RtnDic.Add("LineWeight009", LineWeight.LineWeight009)
        RtnDic.Add("LineWeight013", LineWeight.LineWeight013)
        RtnDic.Add("LineWeight015", LineWeight.LineWeight015)
        RtnDic.Add("LineWeight018", LineWeight.LineWeight018)
        RtnDic.Add("LineWeight020", LineWeight.LineWeight020)
        RtnDic.Add("LineWeight025", LineWeight.LineWeight025)
        RtnDic.Add("LineWeight030", LineWeight.LineWeight030)
        RtnDic.Add("LineWeight035", LineWeight.LineWeight035)
        RtnDic.Add("LineWeight040", LineWeight.LineWeight040)
        RtnDic.Add("LineWeight050", LineWeight.LineWeight050)
        RtnDic.Add("LineWeight053", LineWeight.LineWeight053)
        RtnDic.Add("LineWeight060", LineWeight.LineWeight060)
        RtnDic.Add("LineWeight070", LineWeight.LineWeight070)
        RtnDic.Add("LineWeight080", LineWeight.LineWeight080)
        RtnDic.Add("LineWeight090", LineWeight.LineWeight090)
        RtnDic.Add("LineWeight100", LineWeight.LineWeight100)
        RtnDic.Add("LineWeight106", LineWeight.LineWeight106)
        RtnDic.Add("LineWeight120", LineWeight.LineWeight120)
        RtnDic.Add("LineWeight140", LineWeight.LineWeight140)
        RtnDic.Add("LineWeight158", LineWeight.LineWeight158)
        RtnDic.Add("LineWeight200", LineWeight.LineWeight200)
        RtnDic.Add("LineWeight211", LineWeight.LineWeight211)
        Return RtnDic
    End Function
    ''' <summary>
    ''' This and the handlers below send the contents of PrcGrd to the clipboard, Excel, a file, a
    ''' browser, a drawing table or Word.
    ''' </summary>
    Private Sub PrcCpy_Click(sender As Object, e As EventArgs) Handles PrcCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub
    Private Sub PrcExl_Click(sender As Object, e As EventArgs) Handles PrcExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    Private Sub PrcExp_Click(sender As Object, e As EventArgs) Handles PrcExp.Click
        SendToFile(PrcGrd)
    End Sub
    Private Sub PrcPrt_Click(sender As Object, e As EventArgs) Handles PrcPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub PrcTbl_Click(sender As Object, e As EventArgs) Handles PrcTbl.Click
        SendToTable(PrcGrd)
    End Sub
    Private Sub PrcWrd_Click(sender As Object, e As EventArgs) Handles PrcWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
End Class
