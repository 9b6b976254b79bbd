' Provides drawing-database helpers for the active document. They locate block table records and
' create, list, inspect, purge and export block definitions, convert colors to and from a single
' Long code, and list raster image definitions. Most helpers take the active document's database,
' open a transaction in a Using block and read objects through it. Only the helpers that change
' the database commit, and a transaction that is disposed without committing is aborted.
' GetBlockRecordX and the second BlockPurgeX work inside a transaction the caller supplies, so
' committing is left to the caller. Color2Value packs a color into one Long, which Value2Color,
' Value2System and Value2String decode.
Imports Teigha.Core
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices

Partial Public Module GenOther

    Private BakDat As ResultBuffer

#Region "Blocks020"

    ''' <summary>
    ''' Resolves SpcNam to a block table record opened in OpnMod within the caller's transaction, or
    ''' returns Nothing when no record matches. The keywords "Model", "Paper", "Current" and the
    ''' empty string are matched case-sensitively by the Select. Any other name is compared
    ''' case-insensitively against plain block names and, for layout blocks, against the layout's
    ''' name rather than the block's name.
    ''' </summary>
    Public Function GetBlockRecordX(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal SpcNam As String, Optional ByVal OpnMod As OpenMode = OpenMode.ForWrite) As BlockTableRecord

        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead, False)
        Dim RecCid As ObjectId = ObjectId.Null

        Select Case SpcNam
            Case "Model"
                RecCid = Teigha.DatabaseServices.SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
            Case "Paper"
                RecCid = Teigha.DatabaseServices.SymbolUtilityServices.GetBlockPaperSpaceId(DatBas)
            Case "Current", ""
                RecCid = DatBas.CurrentSpaceId
            Case Else
                ' Stops at the first match, so when a block name and a layout name compare equal,
                ' the one found first in table order wins.
                For Each TmpOid As ObjectId In BlkTbl
                    Dim BlkTmp As BlockTableRecord = TrnAct.GetObject(TmpOid, OpenMode.ForRead)
                    If Not BlkTmp.IsLayout Then
                        If BlkTmp.Name.ToUpper = SpcNam.ToUpper Then RecCid = BlkTmp.ObjectId : Exit For
                    Else
                        ' A layout block's own name differs from the name of its layout, so the
                        ' Layout object is opened to compare against LayoutName.
                        If CType(TrnAct.GetObject(BlkTmp.LayoutId, OpenMode.ForRead), Teigha.DatabaseServices.Layout).LayoutName.ToUpper = SpcNam.ToUpper Then RecCid = BlkTmp.ObjectId : Exit For
                    End If
                Next
        End Select

        If RecCid.IsNull Then Return Nothing
        Return TrnAct.GetObject(RecCid, OpnMod)

    End Function

    ''' <summary>
    ''' Copies the ids into a new collection, so the copy can be changed while the original is still
    ''' being iterated or purged, as the second BlockPurgeX does.
    ''' </summary>
    Public Function OidCollectionCloneX(ByVal OidCol As ObjectIdCollection) As ObjectIdCollection

        OidCollectionCloneX = New ObjectIdCollection()

        For Each TmpOid As ObjectId In OidCol
            OidCollectionCloneX.Add(TmpOid)
        Next

    End Function

    ''' <summary>
    ''' Returns False without changing anything when the name already exists. The commit runs only
    ''' after a new empty record has been added, so a duplicate name leaves the transaction
    ''' uncommitted.
    ''' </summary>
    Public Function BlockAddX(ByVal BlkNam As String) As Boolean

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        BlockAddX = False

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
            If Not BlkTbl.Has(BlkNam) Then
                ' The record is added to the table before AddNewlyCreatedDBObject, and both happen
                ' before the commit.
                Using BlkTrec As New BlockTableRecord With {.Name = BlkNam}
                    BlkTbl.Add(BlkTrec)
                    DbTrn.AddNewlyCreatedDBObject(BlkTrec, True)
                    DbTrn.Commit()
                    BlockAddX = True
                End Using
            End If
        End Using

    End Function

    ''' <summary>
    ''' Adds an empty block named "*U" and returns the Name read back after it is added to the
    ''' table. Callers should use that returned value rather than assuming "*U".
    ''' </summary>
    Public Function BlockAddAnonX() As String

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        BlockAddAnonX = ""

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
            Using BlkTrec As New BlockTableRecord With {.Name = "*U"}
                BlkTbl.Add(BlkTrec)
                DbTrn.AddNewlyCreatedDBObject(BlkTrec, True)
                BlockAddAnonX = BlkTrec.Name
                DbTrn.Commit()
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Collects the upper-cased tag of every attribute definition in block SrcBlk, in the block's
    ''' entity order, keeping duplicates. SrcBlk must exist, because the name goes to BlkTbl.Item
    ''' without a Has check.
    ''' </summary>
    Public Function BlockAttrTagsX(ByVal SrcBlk As String) As List(Of String)

        BlockAttrTagsX = New List(Of String)

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkTrc As BlockTableRecord = DbTrn.GetObject(BlkTbl.Item(SrcBlk), OpenMode.ForRead)
            For Each TmpOid As ObjectId In BlkTrc
                Dim DbObj As Entity = DbTrn.GetObject(TmpOid, OpenMode.ForRead)
                If TypeOf DbObj Is AttributeDefinition Then
                    Dim AttDef As AttributeDefinition = DbObj
                    BlockAttrTagsX.Add(AttDef.Tag.ToUpper)
                End If
            Next
        End Using

    End Function

    ''' <summary>
    ''' Returns the TextString of the attribute definition whose tag matches TagNam
    ''' case-insensitively, or "" when none matches. The loop has no exit, so if several definitions
    ''' share the tag, the last one in entity order wins.
    ''' </summary>
    Public Function BlockAttrDefaultX(ByVal SrcBlk As String, ByVal TagNam As String) As String

        BlockAttrDefaultX = ""

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkTrc As BlockTableRecord = DbTrn.GetObject(BlkTbl.Item(SrcBlk), OpenMode.ForRead)
            For Each TmpOid As ObjectId In BlkTrc
                Dim DbObj As Entity = DbTrn.GetObject(TmpOid, OpenMode.ForRead)
                If TypeOf DbObj Is AttributeDefinition Then
                    Using AttDef As AttributeDefinition = DbObj
                        If AttDef.Tag.ToUpper = TagNam.ToUpper Then
                            BlockAttrDefaultX = AttDef.TextString
                        End If
                    End Using
                End If
            Next
        End Using

    End Function

    ''' <summary>
    ''' Returns the block's Comments text, or "" when the block table has no record named SrcBlk.
    ''' </summary>
    Public Function BlockDescGetX(ByVal SrcBlk As String) As String

        BlockDescGetX = ""

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            If BlkTbl.Has(SrcBlk) Then
                BlockDescGetX = CType(DbTrn.GetObject(BlkTbl.Item(SrcBlk), OpenMode.ForRead), BlockTableRecord).Comments
            End If
        End Using

    End Function

    ''' <summary>
    ''' Returns a two-point list: index 0 holds the largest X and Y of all entity bounding boxes,
    ''' and index 1 holds the smallest. For example, boxes from (0,0) to (2,3) and from (1,-1) to
    ''' (5,2) give max (5,3) and min (0,-1). Only X and Y are accumulated.
    ''' </summary>
    Public Function BlockExtentsX(ByVal BlkNam As String) As List(Of PointXYZ)

        BlockExtentsX = New List(Of PointXYZ)
        ' The sentinels start at the opposite extremes so the first entity always replaces them.
        ' For an empty block they are returned unchanged, with max at Double.MinValue and min at
        ' Double.MaxValue.
        Dim HldMax As New PointXYZ With {.X = Double.MinValue, .Y = Double.MinValue}
        Dim HldMin As New PointXYZ With {.X = Double.MaxValue, .Y = Double.MaxValue}

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkTrc As BlockTableRecord = DbTrn.GetObject(BlkTbl.Item(BlkNam), OpenMode.ForRead, False)
            Dim TmpMax As PointXYZ, TmpMin As PointXYZ
            For Each OutOid As ObjectId In BlkTrc
                ' Each entity is passed by its handle value, and ObjBoundingBoxX fills TmpMax and
                ' TmpMin by reference.
                ObjBoundingBoxX(OutOid.Handle.Value, TmpMax, TmpMin)
                HldMax.X = Math.Max(HldMax.X, TmpMax.X)
                HldMin.X = Math.Min(HldMin.X, TmpMin.X)
                HldMax.Y = Math.Max(HldMax.Y, TmpMax.Y)
                HldMin.Y = Math.Min(HldMin.Y, TmpMin.Y)
            Next
            BlockExtentsX.Add(HldMax)
            BlockExtentsX.Add(HldMin)
        End Using

    End Function

    Public Function BlockImageX(ByVal BlkNam As String, ByVal UseWid As Integer, ByVal UseHgt As Integer, Optional ByVal ZomFac As Double = 0.95) As System.Drawing.Bitmap

        Return New System.Drawing.Bitmap(1, 1)

    End Function

    ''' <summary>
    ''' Lists block definition names, skipping layout blocks, names starting with "A$C", the name
    ''' "ADCADD_ZZ", and names starting with "*" unless the block is dynamic. External and overlay
    ''' references are kept only when IncXrf is True, and with AttReq only blocks that have
    ''' attribute definitions are listed.
    ''' </summary>
    Public Function BlockListX(ByVal IncXrf As Boolean, Optional AttReq As Boolean = False) As List(Of String)

        BlockListX = New List(Of String)

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            For Each TmpOid As ObjectId In BlkTbl
                Dim BlkTmp As BlockTableRecord = DbTrn.GetObject(TmpOid, OpenMode.ForRead)
                ' The ElseIf chain takes the first exclusion that applies, and a block is added
                ' only if no rule cleared UseBlk.
                If Not BlkTmp.IsLayout Then
                    Dim UseBlk As Boolean = True
                    If BlkTmp.Name.ToUpper.StartsWith("A$C") Then
                        UseBlk = False
                    ElseIf BlkTmp.Name.ToUpper = "ADCADD_ZZ" Then
                        UseBlk = False
                    ElseIf BlkTmp.Name.StartsWith("*") AndAlso Not BlkTmp.IsDynamicBlock Then
                        UseBlk = False
                    ElseIf Not IncXrf AndAlso BlkTmp.IsFromExternalReference Then
                        UseBlk = False
                    ElseIf Not IncXrf AndAlso BlkTmp.IsFromOverlayReference Then
                        UseBlk = False
                    ElseIf AttReq AndAlso Not BlkTmp.HasAttributeDefinitions Then
                        UseBlk = False
                    End If
                    If UseBlk Then BlockListX.Add(BlkTmp.Name)
                End If
            Next
        End Using

    End Function

    ''' <summary>
    ''' Purges a single block by name and returns False only when IsValid rejects BlkNam. The block
    ''' must exist once the name is valid, because BlkTbl.Item is called without a Has check.
    ''' </summary>
    Public Function BlockPurgeX(ByVal BlkNam As String) As Boolean

        If IsValid(BlkNam) Then

            Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim DatBas As Database = Doc.Database

            Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
                Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim BlkTrc As BlockTableRecord = DbTrn.GetObject(BlkTbl.Item(BlkNam), OpenMode.ForWrite)
                Dim TrgCol As New ObjectIdCollection
                TrgCol.Add(BlkTrc.ObjectId)
                ' Purge shrinks TrgCol to the ids that can be purged, so a remaining count of 1
                ' means nothing references the block.
                DatBas.Purge(TrgCol)
                ' When the block is still referenced it is neither renamed nor erased. The method
                ' still commits and returns True.
                If TrgCol.Count = 1 Then
                    ' The name comes from DateTimeKey and is set before Erase, so the erased
                    ' record no longer carries BlkNam.
                    BlkTrc.Name = DateTimeKey(Nothing)
                    BlkTrc.Erase()
                End If
                DbTrn.Commit()
                Return True
            End Using

        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Erases the purgeable blocks in OidCol within the caller's transaction and returns the ids
    ''' that could not be purged. The caller must commit TrnAct for the erasures to persist. Purge
    ''' also trims the caller's OidCol in place to the purgeable ids.
    ''' </summary>
    Public Function BlockPurgeX(ByVal DatBas As Database,
                                ByVal TrnAct As Transaction,
                                ByVal OidCol As ObjectIdCollection, ByVal UseLev As Integer) As ObjectIdCollection

        ' The copy is taken before Purge trims OidCol, so it still holds every requested id. Each
        ' erased id is removed from the copy below.
        Dim RtnOid As ObjectIdCollection = OidCollectionCloneX(OidCol)

        ' When UseLev is above 2, every reference to the target blocks is erased first, in every
        ' block table record including layouts, so that Purge can accept those blocks.
        If UseLev > 2 Then
            Dim BlkTbl As BlockTable = TrnAct.GetObject(DatBas.BlockTableId, OpenMode.ForRead, False)
            For Each TmpOid As ObjectId In BlkTbl
                ' The fourth argument True also opens erased objects.
                Dim BlkTmp As BlockTableRecord = TrnAct.GetObject(TmpOid, OpenMode.ForRead, False, True)
                For Each UseOid As ObjectId In BlkTmp
                    Using DbEnt As Entity = TrnAct.GetObject(UseOid, OpenMode.ForRead, False, True)
                        If TypeOf DbEnt Is BlockReference Then
                            ' The reference is opened for read and upgraded only when it must be
                            ' erased, so references to other blocks stay read-only.
                            Dim Bref As BlockReference = UseOid.GetObject(OpenMode.ForRead, False, True)
                            If OidCol.Contains(Bref.BlockTableRecord) Then
                                Bref.UpgradeOpen()
                                Bref.Erase()
                            End If
                        End If
                    End Using
                Next
            Next
        End If

        DatBas.Purge(OidCol)

        For Each UseOid As ObjectId In OidCol
            ' After Purge, OidCol holds only purgeable ids, so each one here can be erased without
            ' being referenced.
            CType(TrnAct.GetObject(UseOid, OpenMode.ForWrite), BlockTableRecord).Erase()
            RtnOid.Remove(UseOid)
        Next

        Return RtnOid

    End Function

    ''' <summary>
    ''' Returns the block's preview icon, or a new 1 by 1 bitmap when the block has no icon.
    ''' </summary>
    Public Function BlockThumbX(ByVal BlkNam As String) As System.Drawing.Bitmap

        BlockThumbX = New System.Drawing.Bitmap(1, 1)

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
            Dim BlkTrc As BlockTableRecord = DbTrn.GetObject(BlkTbl.Item(BlkNam), OpenMode.ForRead)
            If BlkTrc.PreviewIcon IsNot Nothing Then BlockThumbX = BlkTrc.PreviewIcon
        End Using

    End Function

    ''' <summary>
    ''' Writes block BlkNam to FilNam as a separate drawing in the current DWG format and returns
    ''' True. It returns False only when IsValid rejects either argument.
    ''' </summary>
    Public Function BlockWriteX(ByVal BlkNam As String, ByVal FilNam As String) As Boolean

        If IsValid(BlkNam) AndAlso IsValid(FilNam) Then

            Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim DatBas As Database = Doc.Database

            Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
                Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
                Dim BlkTrc As BlockTableRecord = DbTrn.GetObject(BlkTbl.Item(BlkNam), OpenMode.ForWrite)

                ' Wblock builds a new in-memory database from the block's contents. The Using
                ' block disposes that database after SaveAs.
                Using DnwDat As Database = DatBas.Wblock(BlkTrc.ObjectId)
                    ' The preview icon becomes the new file's thumbnail, and the view is zoomed to
                    ' extents before saving.
                    If BlkTrc.PreviewIcon IsNot Nothing Then DnwDat.ThumbnailBitmap = BlkTrc.PreviewIcon
                    DbZoomExtents(DnwDat)
                    DnwDat.SaveAs(FilNam, DwgVersion.Current)
                End Using
                Return True
            End Using

        Else
            Return False
        End If

    End Function

#End Region

#Region "Colors000"

    ''' <summary>
    ''' Packs a color into one Long: ByLayer gives 256, ByBlock gives 0, and an ACI color gives its
    ''' negated index, so index 5 gives -5. Any other method gives RGB(r,g,b) = r + g*256 + b*65536,
    ''' so (10,20,30) gives 1971210.
    ''' </summary>
    Public Function Color2Value(ByVal ColObj As Teigha.Colors.Color) As Long

        Select Case ColObj.ColorMethod
            Case Teigha.Colors.ColorMethod.ByLayer
                Color2Value = 256
            Case Teigha.Colors.ColorMethod.ByBlock
                Color2Value = 0
            Case Teigha.Colors.ColorMethod.ByAci
                Color2Value = -ColObj.ColorIndex
            Case Else
                Color2Value = RGB(ColObj.Red, ColObj.Green, ColObj.Blue)
        End Select

    End Function

    ''' <summary>
    ''' Reverses Color2Value.
    ''' </summary>
    Public Function Value2Color(ByVal ColNum As Long) As Teigha.Colors.Color

        Value2Color = New Teigha.Colors.Color

        ' Codes 0 and 256 are tested before any RGB decoding, so an RGB value equal to either one
        ' decodes as ByBlock or ByLayer.
        If ColNum = 0 Then
            Value2Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByBlock, SupExtColorAcd.ColorByBlock)
        ElseIf ColNum = 0 Then
            Value2Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByBlock)
        ElseIf ColNum = 256 Then
            Value2Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByLayer)
        ElseIf ColNum > -256 AndAlso ColNum < 0 Then
            Value2Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, Math.Abs(ColNum))
        Else

            ' The magnitude is split into base-256 digits, lowest first. 1971210 gives red 10 and
            ' leaves 7700, which gives green 20 and leaves 30 for blue. A code below -255 is
            ' decoded the same way after Math.Abs.
            ColNum = Math.Abs(ColNum)
            Dim UseRed As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim UseGrn As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim UseBlu As Byte = ColNum Mod 256

            Value2Color = Teigha.Colors.Color.FromRgb(UseRed, UseGrn, UseBlu)

        End If

    End Function

    ''' <summary>
    ''' Decodes the same codes as Value2Color into a System.Drawing.Color. Here 0 maps to ACI 7's
    ''' color value, not to ByBlock.
    ''' </summary>
    Public Function Value2System(ByVal ColNum As Long) As System.Drawing.Color

        Value2System = New System.Drawing.Color

        If ColNum = 0 Then
            Value2System = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, 7).ColorValue
        ElseIf ColNum = 0 Then
            Value2System = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByBlock).ColorValue
        ElseIf ColNum = 256 Then
            Value2System = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, SupExtColorAcd.ColorByLayer).ColorValue
        ElseIf ColNum > -256 AndAlso ColNum < 0 Then
            Value2System = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, Math.Abs(ColNum)).ColorValue
        Else

            ColNum = Math.Abs(ColNum)
            Dim UseRed As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim UseGrn As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim UseBlu As Byte = ColNum Mod 256

            Value2System = System.Drawing.Color.FromArgb(UseRed, UseGrn, UseBlu)

        End If

    End Function

    ''' <summary>
    ''' Renders a color code as text: 0 gives "7", 256 gives "256", and -255 to -1 give the index as
    ''' text. Any other value becomes "RGB:rrr,ggg,bbb" with three-digit components, so 1971210
    ''' gives "RGB:010,020,030".
    ''' </summary>
    Public Function Value2String(ByVal ColNum As Long) As String

        If ColNum = 0 Then
            Value2String = "7"
        ElseIf ColNum = 0 Then
            Value2String = "0"
        ElseIf ColNum = 256 Then
            Value2String = "256"
        ElseIf ColNum > -256 AndAlso ColNum < 0 Then
            Value2String = Math.Abs(ColNum)
        Else

            ColNum = Math.Abs(ColNum)
            Dim UseRed As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim UseGrn As Byte = ColNum Mod 256
            ColNum = ColNum \ 256
            Dim UseBlu As Byte = ColNum Mod 256

            Value2String = "RGB:" & Format(UseRed, "000") & "," & Format(UseGrn, "000") & "," & Format(UseBlu, "000")

        End If

    End Function

#End Region

#Region "Rasters010"

    ''' <summary>
    ''' Lists the keys of the database's image dictionary, or an empty list when the dictionary id
    ''' is null or the dictionary has no entries. IncXrf is not consulted.
    ''' </summary>
    Public Function RasterListX(ByVal IncXrf As Boolean) As List(Of String)

        RasterListX = New List(Of String)

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database


        Using DbTrn As Teigha.DatabaseServices.Transaction = DatBas.TransactionManager.StartTransaction
            Dim IdBas As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If Not IdBas.IsNull Then
                Dim TmpDbd As DBDictionary = DbTrn.GetObject(IdBas, OpenMode.ForRead)
                If TmpDbd.Count > 0 Then
                    For Each TmpEnt As DictionaryEntry In TmpDbd
                        RasterListX.Add(TmpEnt.Key.ToString)
                    Next
                End If
            End If
        End Using

    End Function

    ''' <summary>
    ''' Returns the SourceFileName of the first image definition whose key matches ImgNam
    ''' case-insensitively, or "" when none matches or there is no image dictionary.
    ''' </summary>
    Public Function RasterFullNameX(ByVal ImgNam As String) As String

        RasterFullNameX = ""

        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim DatBas As Database = Doc.Database

        Using DbTrn As Transaction = DatBas.TransactionManager.StartTransaction
            Dim IdBas As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
            If Not IdBas.IsNull Then
                Dim TmpDbd As DBDictionary = DbTrn.GetObject(IdBas, OpenMode.ForRead)
                If TmpDbd.Count > 0 Then
                    For Each TmpEnt As DictionaryEntry In TmpDbd
                        If TmpEnt.Key.ToString.ToUpper = ImgNam.ToUpper Then
                            ' The dictionary entry's Value is the definition's ObjectId, so it is
                            ' opened and cast to RasterImageDef.
                            RasterFullNameX = CType(DbTrn.GetObject(TmpEnt.Value, OpenMode.ForRead), RasterImageDef).SourceFileName
                            Exit For
                        End If
                    Next
                End If
            End If
        End Using

    End Function

#End Region

End Module
