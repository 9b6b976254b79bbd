Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports ToolPac.GenOther
Imports ToolPac.SupExtApplication
Imports ToolPac.SupExtEditor
Imports ToolPac.VisBas
Partial Public Class ObjManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the raster image definitions from ImgCol that were kept. Each definition that this
    ''' pass does not find referenced is erased in the transaction. The result starts as a copy of
    ''' ImgCol and shrinks as definitions are erased.
    ''' </summary>
    Private Function RasterPurge(
            ByVal DatBas As Database,
            ByVal TrnAct As Transaction,
            ByVal ImgCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        '-----------------------------------------------------------------------------------------------------
        'Purpose: removes unused rasterimages
        'Called by: PurAll,PurGrp
        'Calls: nothing
        '-----------------------------------------------------------------------------------------------------
        Dim NotPur As New ObjectIdCollection
        ' Seeding the result with every input id means any definition that is not erased is
        ' reported back, without a separate list of survivors.
        For Each ImgOid As ObjectId In ImgCol
            NotPur.Add(ImgOid)
            'only unused images would be purged anyway
        Next
        Dim Usd As Boolean
        Dim RimgID As ObjectId
        Dim RImgDef As RasterImageDef
        Dim BlkTbl As BlockTable
        Dim BlkRid As ObjectId
        Dim BlkTypRcd As BlockTableRecord
        Dim BlkOid As ObjectId
        Dim BlkEnt As Entity
        Dim Rimg As RasterImage
        ' Each definition starts out assumed unused. It stays that way unless the scan below finds
        ' an image pointing at it.
        For Each Rimgid In ImgCol
            Usd = True
            ' Opened for write, including erased objects, so that Erase can be called later
            ' without upgrading.
            RImgDef = CType(TrnAct.GetObject(Rimgid, OpenMode.ForWrite, False, True), RasterImageDef)
            ' The reference scan only runs below level 2. At level 2 and above Usd stays True, so
            ' every definition in ImgCol is erased whether or not images still use it.
            If UseLev < 2 Then
                BlkTbl = CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
                ' Every block table record is walked, not just model space, so images nested in
                ' block definitions and layouts also count as uses.
                For Each BlkRid In BlkTbl
                    BlkTypRcd = CType(TrnAct.GetObject(BlkRid, OpenMode.ForRead, False, True), BlockTableRecord)
                    For Each BlkOid In BlkTypRcd
                        BlkEnt = CType(TrnAct.GetObject(BlkOid, OpenMode.ForRead, False, True), Entity)
                        Using BlkEnt
                            If TypeOf (BlkEnt) Is RasterImage Then
                                Rimg = CType(BlkOid.GetObject(OpenMode.ForRead, False, True), RasterImage)
                                ' An image is a use of this definition when its ImageDefId
                                ' matches. One match is enough to keep the definition, although
                                ' the loop keeps scanning.
                                If Rimg.ImageDefId = RImgDef.ObjectId Then
                                    Usd = False
                                End If
                            End If
                        End Using
                    Next
                Next
            End If
            ' For example, if ImgCol holds {D1, D2} and only D2 is matched by an image at level 0,
            ' D1 is erased and the function returns {D2}.
            If Usd Then
                RImgDef.Erase()
                NotPur.Remove(Rimgid)
            End If
        Next
        Return NotPur
    End Function
    ''' <summary>
    ''' Erases the text styles in OidCol that are no longer in use and returns the ones that had to
    ''' be kept. Above level 1 it first points references to those styles at the Standard style, so
    ''' that more of them become purgeable.
    ''' </summary>
    Private Function StylePurge(
            ByVal DatBas As Database,
            ByVal TrnAct As Transaction,
            ByVal OidCol As ObjectIdCollection,
            ByVal UseLev As Integer) As ObjectIdCollection
        '-----------------------------------------------------------------------------------------------------------------
        'Purpose: cleans text styles
        'Called by: PurAll,PurGrp,SetIni and SmtAll when cleaning the text styles select item in the context sub menu
        'Calls: OidCollectionCloneX,ProductName
        '-----------------------------------------------------------------------------------------------------------------
        Dim PurWrk As ObjectIdCollection
        ' Working copy that will end up holding only the ids that were not erased.
        PurWrk = OidCollectionCloneX(OidCol)
        Dim StyNon As ObjectId
        ' Standard is the replacement target for every reassignment below.
        StyNon = SymbolUtilityServices.GetTextStyleStandardId(DatBas)
        ' The database's current text style is moved to Standard first, because Purge would
        ' otherwise keep the current style.
        If OidCol.Contains(DatBas.Textstyle) Then
            DatBas.Textstyle = StyNon
        End If
        If UseLev > 1 Then
            Dim ObjTbl As BlockTable
            Dim DimSty As DimStyleTable
            Dim TblSty As DBDictionary
            Dim RowTyp As List(Of RowType)
            Dim DimStl As ObjectId
            Dim DimSts As DimStyleTableRecord
            Dim TblTyp As DictionaryEntry
            Dim TblStl As TableStyle
            Dim RowOne As RowType
            Dim MdlOid As ObjectId
            Dim MdlBlk As BlockTableRecord
            Dim BlkOid As ObjectId
            Dim BlkEnt As Entity
            Dim AttLst As AttributeCollection
            Dim BlkRef As BlockReference
            Dim AttRef As AttributeReference
            Dim AttIdx As Long
            Dim AttObj As ObjectId
            Dim FtrCtl As FeatureControlFrame
            Dim TblRef As Table
            Dim TblRwe As Long
            Dim TblCln As Long
            Dim Prpnam As String
            Dim DimSt1 As Dimension
            Dim Keywrd As List(Of String)
            Dim TxtSty As ObjectId
            Dim TxtObj As ObjectId
            ' All reassignment work is gated on the table style dictionary id, including the
            ' dimension style and entity passes that do not touch table styles.
            If Not DatBas.TableStyleDictionaryId.IsNull Then
                DimSty = CType(DatBas.DimStyleTableId.GetObject(OpenMode.ForRead, False), DimStyleTable)
                For Each DimStl In DimSty
                    DimSts = CType(TrnAct.GetObject(DimStl, OpenMode.ForRead), DimStyleTableRecord)
                    ' Dimension styles are opened read-only and upgraded only when their text
                    ' style is being purged. This avoids write-opening every record.
                    If OidCol.Contains(DimSts.Dimtxsty) Then
                        DimSts.UpgradeOpen()
                        DimSts.Dimtxsty = StyNon
                    End If
                Next
                TblSty = CType(TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead), DBDictionary)
                ' Each row type is checked on its own because a table style can hold a different
                ' text style for each.
                RowTyp = New List(Of RowType) From {RowType.DataRow, RowType.HeaderRow, RowType.TitleRow, RowType.UnknownRow}
                For Each TblTyp In TblSty
                    TblStl = CType(TrnAct.GetObject(CType(TblTyp.Value, ObjectId), OpenMode.ForRead), TableStyle)
                    For Each RowOne In RowTyp
                        If OidCol.Contains(TblStl.TextStyle(RowOne)) Then
                            TblStl.UpgradeOpen()
                            TblStl.SetTextStyle(StyNon, RowOne)
                        End If
                    Next
                Next
                ObjTbl = CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
                ' Every block table record is scanned, so entities inside block definitions and
                ' layouts are redirected as well as model space.
                For Each MdlOid In ObjTbl
                    MdlBlk = CType(TrnAct.GetObject(MdlOid, OpenMode.ForRead, False), BlockTableRecord)
                    For Each BlkOid In MdlBlk
                        ' Opened for write because most of the branches below modify the entity
                        ' directly.
                        BlkEnt = CType(TrnAct.GetObject(BlkOid, OpenMode.ForWrite, False), Entity)
                        ' Dispatch is by runtime type name, so subclasses with other names fall
                        ' through to Case Else.
                        Select Case BlkEnt.GetType.Name
                            Case "BlockReference"
                                BlkRef = CType(BlkEnt, BlockReference)
                                AttLst = BlkRef.AttributeCollection
                                ' The loop is 1-based and reads Item(AttIdx - 1), which covers
                                ' indices 0 to Count - 1. A block with no attributes runs zero
                                ' iterations.
                                For AttIdx = 1 To AttLst.Count
                                    AttObj = AttLst.Item(AttIdx - 1)
                                    AttRef = CType(AttObj.GetObject(OpenMode.ForWrite), AttributeReference)
                                    TxtSty = AttRef.TextStyleId
                                    If OidCol.Contains(TxtSty) Then
                                        AttRef.TextStyleId = StyNon
                                    End If
                                Next
                            Case "FeatureControlFrame"
                                FtrCtl = CType(BlkEnt, FeatureControlFrame)
                                If OidCol.Contains(FtrCtl.Dimtxsty) Then
                                    FtrCtl.Dimtxsty = StyNon
                                End If
                            Case "Table"
                                TblRef = CType(BlkEnt, Table)
                                ' Every cell is checked individually because cells can override
                                ' the table style's text style.
                                For TblRwe = 0 To TblRef.Rows.Count - 1
                                    For TblCln = 0 To TblRef.Columns.Count - 1
                                        If OidCol.Contains(TblRef.Cells.Item(TblRwe, TblCln).TextStyleId) Then
                                            TblRef.Cells.Item(TblRwe, TblCln).TextStyleId = StyNon
                                        End If
                                    Next
                                Next
                            Case Else
                                ' BricsCAD exposes the text style through a property named
                                ' TextStyle, while other hosts use TextStyleId. The chosen name
                                ' drives the late-bound calls below.
                                Prpnam = IIf(SupExtEditor.ProductName(ActEdt) = "BRICSCAD",
                                             "TextStyle",
                                             "TextStyleId")
                                ' Any type whose name ends in Dimension (aligned, rotated, radial
                                ' and so on) is handled through the common Dimension base class.
                                If BlkEnt.GetType.Name.EndsWith("Dimension") Then
                                    DimSt1 = CType(BlkEnt, Dimension)
                                    If OidCol.Contains(DimSt1.TextStyleId) Then
                                        DimSt1.UpgradeOpen()
                                        DimSt1.TextStyleId = StyNon
                                    End If
                                Else
                                    ' Only these four type names are redirected by reflection.
                                    ' Other text-bearing entities keep their style and may keep it
                                    ' from being purged.
                                    Keywrd = New List(Of String) From {"AttributeDefinition", "DBText", "MLeader", "MText"}
                                    If Keywrd.Contains(BlkEnt.GetType.Name) Then
                                        ' CallByName reads and writes the property by name at run
                                        ' time, so one code path works with either host's property
                                        ' name.
                                        TxtObj = CType(CallByName(BlkEnt, Prpnam, CallType.Get), ObjectId)
                                        If OidCol.Contains(TxtObj) Then
                                            CallByName(BlkEnt, Prpnam, CallType.Set, New Object() {StyNon})
                                        End If
                                    End If
                                End If
                        End Select
                    Next
                Next
            End If
        End If
        ' Purge removes from OidCol every id that is still referenced, leaving only erasable
        ' styles. For example, if OidCol is {A, B} and B is still used, OidCol becomes {A}, A is
        ' erased and the function returns {B}.
        DatBas.Purge(OidCol)
        Dim TxtSt1 As TextStyleTableRecord
        Dim TxtStd As ObjectId
        For Each TxtSty In OidCol
            TxtStd = TxtSty
            ' Each remaining style is erased and dropped from PurWrk, so the caller receives only
            ' the styles that survived.
            TxtSt1 = CType(TrnAct.GetObject(TxtStd, OpenMode.ForWrite), TextStyleTableRecord)
            TxtSt1.Erase()
            PurWrk.Remove(TxtStd)
        Next
        Return PurWrk
    End Function
    ''' <summary>
    ''' Table style counterpart of StylePurge: it moves references to a style named Standard, lets
    ''' Purge filter out styles still in use, erases the rest and returns the ones kept.
    ''' </summary>
    Private Function TableStylePurgeX(
            ByVal DatBas As Database,
            ByVal TrnAct As Transaction,
            ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection
        '-------------------------------------------------------------------------------------------------------------
        'Purpose: purges table styles
        'Called by: GrpPur,HelPur,PurAll,PurGrp,SetIni and SmtAll when cleaning the table styles select item in the
        '           context sub menu
        'Calls: OidCollectionCloneX
        '-------------------------------------------------------------------------------------------------------------
        Dim PurWrk As ObjectIdCollection
        PurWrk = OidCollectionCloneX(OidCol)
        Dim StyNon As ObjectId
        ' Stays Null if the dictionary has no style named Standard, and in that case references
        ' are reset to a null id.
        StyNon = ObjectId.Null
        Dim TblSty As DBDictionary
        TblSty = CType(TrnAct.GetObject(DatBas.TableStyleDictionaryId, OpenMode.ForRead), DBDictionary)
        Dim TblTyp As DictionaryEntry
        Dim TblStl As TableStyle
        ' The replacement is found by scanning for the exact name Standard, stopping at the first
        ' match.
        For Each TblTyp In TblSty
            TblStl = CType(TrnAct.GetObject(CType(TblTyp.Value, ObjectId), OpenMode.ForRead), TableStyle)
            If TblStl.Name = "Standard" Then
                StyNon = TblStl.ObjectId
                Exit For
            End If
        Next
        ' The current table style is switched first so that Purge can release it.
        If OidCol.Contains(DatBas.Tablestyle) Then
            DatBas.Tablestyle = StyNon
        End If
        If UseLev > 1 Then
            Dim ObjTbl As BlockTable
            ObjTbl = CType(TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False), BlockTable)
            Dim MdlOid As ObjectId
            Dim MdlBlk As BlockTableRecord
            Dim BlkOid As ObjectId
            Dim BlkEnt As Entity
            Dim TblBlk As Table
            ' All block table records are walked so that tables inside blocks and layouts are also
            ' redirected.
            For Each MdlOid In ObjTbl
                MdlBlk = CType(TrnAct.GetObject(MdlOid, OpenMode.ForRead, False, True), BlockTableRecord)
                For Each BlkOid In MdlBlk
                    ' Entities are read-only and only upgraded when a table actually uses a style
                    ' being purged.
                    BlkEnt = CType(TrnAct.GetObject(BlkOid, OpenMode.ForRead, False, True), Entity)
                    If BlkEnt.GetType.Name = "Table" Then
                        TblBlk = CType(BlkEnt, Table)
                        If OidCol.Contains(TblBlk.TableStyle) Then
                            TblBlk.UpgradeOpen()
                            TblBlk.TableStyle = StyNon
                        End If
                    End If
                Next
            Next
        End If
        ' After this call OidCol holds only styles with no remaining references. Those are erased
        ' and removed from PurWrk, which is returned as the kept set.
        DatBas.Purge(OidCol)
        Dim TblStd As ObjectId
        Dim TblStl1 As TableStyle
        For Each TblStd In OidCol
            TblStl1 = CType(TrnAct.GetObject(TblStd, OpenMode.ForWrite), TableStyle)
            TblStl1.Erase()
            PurWrk.Remove(TblStd)
        Next
        Return PurWrk
    End Function
    ''' <summary>
    ''' Runs only after form initialisation. It asks for confirmation before any purge level above
    ''' the first and recolours the top-level dictionary nodes to match the level.
    ''' </summary>
    Private Sub PurLvl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PurLvl.SelectedIndexChanged
        If Not IsInit Then
            If PurLvl.SelectedIndex > 0 Then
                Dim MsgRes As MsgBoxResult = MsgBox("Are you sure you want to increase the purge level?",
                                                    MsgBoxStyle.YesNo,
                                                    Text)
                ' Declining resets the level to 0. That change raises this event again, and with
                ' index 0 it recolours without prompting.
                If MsgRes <> MsgBoxResult.Yes Then
                    PurLvl.SelectedIndex = 0
                End If
            End If
            For Each Subtop As TreeNode In DicTop.Nodes
                ' Below level 2, nodes whose text starts with any name in DicInv are greyed with
                ' DisCol, which the tree helpers treat as excluded. At level 2 and above every
                ' node gets the normal tree colour back.
                If PurLvl.SelectedIndex < 2 Then
                    For Each ChkNam As String In DicInv
                        If Subtop.Text.StartsWith(ChkNam) Then
                            Subtop.ForeColor = DisCol
                            Exit For
                        End If
                    Next
                Else
                    Subtop.ForeColor = DicTop.ForeColor
                End If
            Next
        End If
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TbrClk_Click(sender As Object, e As EventArgs) Handles TbrClk.Click
        MsgBox("Additional functionality is available on right click menus," & vbCrLf &
               "many functions require you to select items before initializing.",
               MsgBoxStyle.Information,
               Text)
    End Sub
    ''' <summary>
    ''' Removes the child nodes of PrcTop that are not greyed out and whose tagged id is not in
    ''' NonPur, so that only the kept objects and disabled entries stay in the tree.
    ''' </summary>
    Private Sub TreeDeleteAllBut(ByVal PrcTop As TreeNode, ByVal NonPur As ObjectIdCollection)
        ' Nodes are collected first and removed afterwards, because removing from PrcTop.Nodes
        ' while enumerating it would break the For Each.
        Dim DelLis As New List(Of TreeNode)
        Dim Objoid As ObjectId
        'Loads list of nodes not in NonPur - the objects that are safe to delete
        For Each PrcSub As TreeNode In PrcTop.Nodes
            ' The Tag is expected to hold an ObjectId. A node with no Tag converts to
            ' ObjectId.Null, which is never in NonPur, so such a node would be removed.
            Objoid = CType(PrcSub.Tag, ObjectId)
            If PrcSub.ForeColor <> DisCol _
            AndAlso
               Not (NonPur.Contains(Objoid)) Then
                DelLis.Add(PrcSub)
            End If
        Next
        'Deletes the contents of Dellis from PrcTop
        For Each LisSub As TreeNode In DelLis
            TreVue.Nodes.Remove(LisSub)
        Next
    End Sub
    ''' <summary>
    ''' Inverse of TreeDeleteAllBut: removes the non-greyed children of PrcTop whose tagged id is in
    ''' OidCol.
    ''' </summary>
    Private Sub TreeDeleteNodes(ByVal PrcTop As TreeNode, ByVal OidCol As ObjectIdCollection)
        Dim DelLis As New List(Of TreeNode)
        Dim Objoid As ObjectId
        'Loads list to be deleted
        For Each PrcSub As TreeNode In PrcTop.Nodes
            Objoid = CType(PrcSub.Tag, ObjectId)
            If PrcSub.ForeColor <> DisCol _
            AndAlso
               OidCol.Contains(Objoid) Then
                DelLis.Add(PrcSub)
            End If
        Next
        'Deletes the contents of Dellis from PrcTop
        For Each LisSub As TreeNode In DelLis
            TreVue.Nodes.Remove(LisSub)
        Next
    End Sub
    ''' <summary>
    ''' Returns the text of every child of PrcTop in tree order. Unlike TreeObjectIds, greyed nodes
    ''' are included.
    ''' </summary>
    Private Function TreeNodeNames(ByVal PrcTop As TreeNode) As List(Of String)
        Dim TreNam1 As String
        Dim TreNmeLst As New List(Of String)
        For Each PrcSub As TreeNode In PrcTop.Nodes
            TreNam1 = PrcSub.Text
            TreNmeLst.Add(PrcSub.Text)
        Next
        Return TreNmeLst
    End Function
    ''' <summary>
    ''' Only ids that are valid and on nodes not greyed with DisCol are returned, so disabled
    ''' entries and untagged nodes never reach the purge routines through this list.
    ''' </summary>
    Private Function TreeObjectIds(ByVal PrcTop As TreeNode) As ObjectIdCollection
        'Returns a collection of all the tagged object ids 
        Dim OidLst As New ObjectIdCollection
        Dim ObjOid As ObjectId
        For Each PrcSub As TreeNode In PrcTop.Nodes
            ObjOid = CType(PrcSub.Tag, ObjectId)
            If ObjOid.IsValid _
            AndAlso
               PrcSub.ForeColor <> DisCol Then
                OidLst.Add(ObjOid)
            End If
        Next
        Return OidLst
    End Function
End Class
