' Supplies helper routines that read and change an AutoCAD drawing database. They create or look
' up blocks, layers, linetypes, text and table styles, registered applications, raster image
' definitions and Xrecords, and they list the names those tables hold. Nearly every routine opens
' objects through ObjectId.GetObject or the database's TopTransaction, so the caller must already
' have a transaction open on that database. DimStyleList and ZoomExtents are the exceptions: each
' starts and commits its own. BlockList and BlockDictionary share the private ValidBlocks filter,
' and several listings treat a "|" in a name as marking an external-reference symbol.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.SymbolUtilityServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal.PropertyInspector.TypeHelpers
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports System.Runtime.InteropServices

Public Module SupExtDatabase

    ''' <summary>
    ''' The values start at 1, so a zero or default PurgeLevel matches none of the named levels.
    ''' </summary>
    Public Enum PurgeLevel
        Standard = 1
        Moderate = 2
        Aggressive = 3
    End Enum

    ''' <summary>
    ''' The result follows whichever document is active when this is called, so it changes when the
    ''' user switches drawings.
    ''' </summary>
    Public Function ActDbs() As Database
        Return DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>
    ''' Returns the new record's id only when the name was free. If a block with that name already
    ''' exists, the result is ObjectId.Null, so callers cannot use this to fetch an existing block.
    ''' </summary>
    Public Function BlockAdd(ByRef DatBas As Database, ByVal BlkNam As String) As ObjectId

        Dim BlkObjIdd As ObjectId = ObjectId.Null
        ' The new record must be registered with the open top transaction, so the caller has to
        ' have one started on DatBas.
        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
        If Not BlkTbl.Has(BlkNam) Then
            Dim BlkTblRec As New BlockTableRecord()
            BlkTblRec.Name = BlkNam
            BlkTbl.Add(BlkTblRec)
            DatTrn.AddNewlyCreatedDBObject(BlkTblRec, True)
            BlkObjIdd = BlkTblRec.ObjectId
        End If

        Return BlkObjIdd

    End Function

    ''' <summary>
    ''' The "*U" name asks the database for an anonymous block, so each call adds a fresh record.
    ''' The record is returned open, still owned by the caller's top transaction.
    ''' </summary>
    Public Function BlockAddAnon(ByRef DatBas As Database) As BlockTableRecord

        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
        Dim TmpBlk As New BlockTableRecord
        TmpBlk.Name = "*U"
        BlkTbl.Add(TmpBlk)
        DatTrn.AddNewlyCreatedDBObject(TmpBlk, True)

        Return TmpBlk

    End Function

    ''' <summary>
    ''' Tags are upper-cased and kept in the block's entity order; a block without attribute
    ''' definitions gives an empty list. SrcBlk must name an existing block, because the indexer
    ''' lookup comes before any check.
    ''' </summary>
    Public Function BlockAttrTags(ByRef DatBas As Database, ByVal SrcBlk As String) As List(Of String)

        Dim AttLst As New List(Of String)
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        Dim BlkTblRec As BlockTableRecord = BlkTbl(SrcBlk).GetObject(OpenMode.ForRead)

        For Each ObjIdd As ObjectId In BlkTblRec

            Dim Entt As Entity = ObjIdd.GetObject(OpenMode.ForRead)
            If TypeOf Entt Is AttributeDefinition Then
                Dim AttSrc As AttributeDefinition = Entt
                AttLst.Add(AttSrc.Tag.ToUpper())
            End If

        Next

        Return AttLst

    End Function

    ''' <summary>
    ''' Opens the block table including erased records and renames every erased block record it can
    ''' reach. The erased record then no longer holds its original name.
    ''' </summary>
    Public Function BlockAudit(ByRef DatBas As Database) As Boolean

        Dim Done As Boolean = False
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite, True, True)
        For Each BtrId As ObjectId In BlkTbl.IncludingErased
            ' Null or invalid ids are skipped. A failure on one record is echoed to the active
            ' editor, and the loop goes on to the next record.
            If BtrId.IsErased And Not BtrId.IsNull AndAlso BtrId.IsValid Then
                Try
                    Dim Btr As BlockTableRecord = BtrId.GetObject(OpenMode.ForWrite, True, True)
                    ' The replacement name comes from DateTimeKey; the result is True if at least
                    ' one rename succeeded.
                    Btr.Name = DateTimeKey(Nothing)
                    Done = True
                Catch Exc As System.Exception
                    EchoString(ActEdt(), Exc.ToString, True)
                End Try
            End If
        Next

        Return Done

    End Function

    ''' <summary>
    ''' Returns the names of the blocks that ValidBlocks accepts, in block-table order.
    ''' </summary>
    Public Function BlockList(ByRef DatBas As Database, ByVal IncXrf As Boolean, Optional ByVal AttReq As Boolean = False) As List(Of String)

        Dim BlkLst As List(Of ObjectId) = ValidBlocks(IncXrf, AttReq, DatBas)
        Dim TmpLst As New List(Of String)
        For Each BlkId As ObjectId In BlkLst
            Dim Blk As BlockTableRecord = BlkId.GetObject(OpenMode.ForRead)
            TmpLst.Add(Blk.Name)
        Next

        Return TmpLst

    End Function

    ''' <summary>
    ''' The names are first collected in a SortedDictionary so they come out in sorted order. They
    ''' are then copied into a case-insensitive dictionary, so callers can look up a block's
    ''' comments by name in any letter case.
    ''' </summary>
    Public Function BlockDictionary(ByRef DatBas As Database, ByVal IncXrf As Boolean, Optional ByVal AttReq As Boolean = False) As Dictionary(Of String, String)

        Dim BlkLst As List(Of ObjectId) = ValidBlocks(IncXrf, AttReq, DatBas)
        Dim TmpDic As New SortedDictionary(Of String, String)
        For Each BlkId As ObjectId In BlkLst
            Dim Blk As BlockTableRecord = BlkId.GetObject(OpenMode.ForRead)
            TmpDic.Add(Blk.Name, Blk.Comments)
        Next

        Dim BlkDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each Lin As KeyValuePair(Of String, String) In TmpDic
            BlkDic.Add(Lin.Key, Lin.Value)
        Next

        Return BlkDic

    End Function

    ''' <summary>
    ''' Reads the source file into a side database and inserts it into DatBas as a block definition
    ''' named BlkNam. The result is True whenever no exception is raised.
    ''' </summary>
    Public Function BlockLoad(ByRef DatBas As Database, ByVal SrcFil As String, ByVal BlkNam As String) As Boolean

        Dim Done As Boolean = False
        ' The side database is created empty and without a document. The Using block disposes of
        ' it once the insert has copied its contents.
        Using TmpDbs As New Database(False, True)
            If Path.GetExtension(SrcFil).ToUpper = ".DWG" Then
                TmpDbs.ReadDwgFile(SrcFil, FileShare.Read, True, "")
            ElseIf Path.GetExtension(SrcFil).ToUpper = ".DXF" Then
                Dim LogRef As Boolean
                Dim LogFil As String = SrcFil & ".log"
                LogRef = System.IO.File.Exists(LogFil)
                TmpDbs.DxfIn(SrcFil, LogFil)
                If Not LogRef And (FileLen(LogFil) = 0) Then
                    File.Delete(LogFil)
                End If
            End If

            ' Insert with preserveSourceDatabase False lets the side database be consumed by the
            ' copy, which is fine because it is thrown away right after.
            Dim BlkObjId As ObjectId = DatBas.Insert(BlkNam, TmpDbs, False)
            Done = True

        End Using

        Return Done

    End Function

    ''' <summary>
    ''' Tries the table's own lookup first and then falls back to a scan comparing upper-cased
    ''' names. It returns Nothing when neither finds the block.
    ''' </summary>
    Public Function BlockRecByName(ByRef DatBas As Database, ByVal BlkNam As String, ByVal OpnMod As OpenMode) As BlockTableRecord

        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        Dim BlkRec As BlockTableRecord = Nothing

        If BlkTbl.Has(BlkNam) Then
            BlkRec = BlkTbl(BlkNam).GetObject(OpnMod)
        Else
            For Each BlkObjId As ObjectId In BlkTbl
                ' A record found by the fallback scan stays open ForRead whatever OpnMod asks for,
                ' so callers wanting write access should be ready to call UpgradeOpen.
                Dim BlkRes As BlockTableRecord = BlkObjId.GetObject(OpenMode.ForRead)
                If BlkRes.Name.ToUpper = BlkNam.ToUpper Then
                    BlkRec = BlkRes
                    Exit For
                End If
            Next
        End If

        Return BlkRec

    End Function

    ''' <summary>
    ''' Works on the active document rather than a passed database and runs its own transaction.
    ''' Because it is only read from, the transaction ends without a commit.
    ''' </summary>
    Public Function DimStyleList(ByVal IncXrf As Boolean) As List(Of String)

        Dim TmpLst As New List(Of String)
        Dim TmpDbs As Database = DocumentManager.MdiActiveDocument.Database

        Using DatTrn As Transaction = TmpDbs.TransactionManager.StartTransaction

            Dim DsnTbl As DimStyleTable = TmpDbs.DimStyleTableId.GetObject(OpenMode.ForRead, False)
            For Each ObjIdd As ObjectId In DsnTbl

                Dim LogSts As Boolean
                Dim DsnRec As DimStyleTableRecord = DatTrn.GetObject(ObjIdd, OpenMode.ForRead)
                ' When IncXrf is False, styles that depend on an external reference are left out;
                ' otherwise every style in the table is listed.
                If Not IncXrf Then
                    LogSts = Not DsnRec.IsDependent
                Else
                    LogSts = True
                End If
                If LogSts Then TmpLst.Add(DsnRec.Name)

            Next

        End Using

        Return TmpLst

    End Function

    ''' <summary>
    ''' Temporarily sets the arrowhead system variable ArrNam to NewNam so that AutoCAD adds the
    ''' arrow's block definition to the drawing. It then restores the old value and returns the id
    ''' of the block named NewNam from the active database.
    ''' </summary>
    Public Function DimArrowObjectId(ByVal ArrNam As String, ByVal NewNam As String) As ObjectId

        Dim ArrTxt As String

        DimArrowObjectId = ObjectId.Null
        ArrTxt = GetSystemVariable(ArrNam)
        ' When IsValid rejects the saved value, "." is written back instead, which AutoCAD treats
        ' as the default arrowhead.
        ArrTxt = IIf(IsValid(ArrTxt), ArrTxt, ".")
        SetSystemVariable(ArrNam, NewNam)
        SetSystemVariable(ArrNam, ArrTxt)

        Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
        DimArrowObjectId = BlkTbl(NewNam)

    End Function

    ''' <summary>
    ''' Compares dictionary keys case-insensitively. It returns False when the drawing has no image
    ''' dictionary at all.
    ''' </summary>
    Public Function HasImage(ByVal DatBas As Database, ByVal ImgNam As String) As Boolean

        Dim Ret As Boolean = False
        Dim ImgDicId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)

        If ImgDicId.IsValid Then
            Dim ImgDic As DBDictionary = ImgDicId.GetObject(OpenMode.ForWrite)
            For Each Lin As DBDictionaryEntry In ImgDic
                If Lin.Key.ToUpper = ImgNam.ToUpper Then
                    Ret = True
                    Exit For
                End If
            Next
        End If

        Return Ret

    End Function

    ''' <summary>
    ''' Returns the image definition whose key is the upper-cased file name without extension,
    ''' creating the image dictionary and the definition when they are missing. For example,
    ''' "C:\maps\Site.png" is stored under the key "SITE".
    ''' </summary>
    Public Function ImageLoad(ByVal DatBas As Database, ByVal ImgFil As String) As RasterImageDef

        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim ImgDicId As ObjectId = RasterImageDef.GetImageDictionary(DatBas)

        If ImgDicId.IsNull Then
            ImgDicId = RasterImageDef.CreateImageDictionary(DatBas)
        End If

        Dim ImgDic As DBDictionary = ImgDicId.GetObject(OpenMode.ForWrite)
        Dim ImgNam As String = UCase(Path.GetFileNameWithoutExtension(ImgFil))
        Dim ImgDef As RasterImageDef = Nothing
        Dim ImgDefId As ObjectId = ObjectId.Null
        ' An existing definition is returned as found, opened ForWrite, without changing its
        ' source path or reloading it. So a different file that shares the base name yields the
        ' earlier definition.
        If ImgDic.Contains(ImgNam) Then
            ImgDefId = ImgDic.GetAt(ImgNam)
            ImgDef = ImgDefId.GetObject(OpenMode.ForWrite)
        Else
            ImgDef = New RasterImageDef
            ImgDef.SourceFileName = ImgFil
            ImgDefId = ImgDic.SetAt(ImgNam, ImgDef)
            ' The definition must already be in the dictionary before Load and
            ' AddNewlyCreatedDBObject, so that it belongs to the database when it is loaded and
            ' committed.
            ImgDef.Load()
            DatTrn.AddNewlyCreatedDBObject(ImgDef, True)
        End If

        Return ImgDef

    End Function

    ''' <summary>
    ''' Returns the id of the named layer, creating it when absent. LayCol is an ACI index applied
    ''' only to a newly created layer; the default of -1 leaves the new layer's color unset.
    ''' </summary>
    Public Function LayerAdd(ByRef DatBas As Database, ByVal LayNam As String, Optional ByVal LayCol As Integer = -1) As ObjectId

        Dim LayIdd As ObjectId

        ' Layer zero doubles as the "not found" marker. An empty name, or any failure while
        ' creating the layer, therefore returns the layer zero id.
        LayIdd = DatBas.LayerZero
        If Not String.IsNullOrEmpty(LayNam) Then
            Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            For Each vLayIdd As ObjectId In LayTbl
                Dim LayTblRec As LayerTableRecord = vLayIdd.GetObject(OpenMode.ForRead)

                ' The search is case-insensitive, so "walls" finds an existing "WALLS" and no
                ' duplicate is created.
                If LayTblRec.Name.ToUpper = LayNam.ToUpper Then
                    LayIdd = vLayIdd
                    Exit For
                End If

            Next

            ' A name that matches layer "0" itself also arrives here. The Add then fails as a
            ' duplicate, the catch swallows the error, and layer zero is returned.
            If LayIdd = DatBas.LayerZero Then
                Try
                    ' TIP: validates that this string can be used as a layer name
                    SymbolUtilityServices.ValidateSymbolName(LayNam, False)
                    ' Create the new layer table record
                    Using LayTblRec As New LayerTableRecord()
                        ' Set the layer name
                        LayTblRec.Name = LayNam
                        ' Add the new layer to the layer table
                        LayTbl.UpgradeOpen()
                        ' The table was opened ForRead for the search, so it must be upgraded
                        ' before a record can be added.
                        LayTbl.Add(LayTblRec)
                        DatBas.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(LayTblRec, True)
                        ' Set the layer color
                        If LayCol > -1 Then
                            LayTblRec.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, CShort(LayCol))
                        End If
                        LayIdd = LayTblRec.ObjectId
                    End Using
                Catch Exc As System.Exception
                End Try
            End If
        End If

        Return LayIdd

    End Function

    ''' <summary>
    ''' A "|" in a layer name marks a layer from an external reference, as in "Base|Walls". Such
    ''' names are listed only when IncXrf is True.
    ''' </summary>
    Public Function LayerList(ByRef DatBas As Database, ByVal IncXrf As Boolean) As List(Of String)

        Dim LogKey As Boolean = False
        Dim TmpLst As New List(Of String)
        Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        For Each LayIdd As ObjectId In LayTbl

            Dim LayTblRec As LayerTableRecord = LayIdd.GetObject(OpenMode.ForRead)

            LogKey = True
            If InStr(LayTblRec.Name, "|") > 0 And Not IncXrf Then LogKey = False
            If LogKey Then TmpLst.Add(LayTblRec.Name)
        Next

        Return TmpLst

    End Function

    ''' <summary>
    ''' Maps each layer's id to its name, for translating entity LayerId values without opening the
    ''' layer records.
    ''' </summary>
    Public Function LayerNameDictionary(ByRef DatBas As Database) As Dictionary(Of ObjectId, String)

        Dim TmpDic As New Dictionary(Of ObjectId, String)
        Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        For Each LayIdd As ObjectId In LayTbl
            Dim LayTblRec As LayerTableRecord = LayIdd.GetObject(OpenMode.ForRead)
            TmpDic.Add(LayTblRec.ObjectId, LayTblRec.Name)
        Next

        Return TmpDic

    End Function

    ''' <summary>
    ''' A layer maps to True only when it is used, not frozen and not off. The result is sorted by
    ''' the SortedDictionary's default string ordering.
    ''' </summary>
    Public Function LayerVisDictionary(ByRef DatBas As Database, Optional ByVal RefUse As Boolean = False) As SortedDictionary(Of String, Boolean)

        Dim LayDic As New SortedDictionary(Of String, Boolean)
        Dim LayTbl As LayerTable = DatBas.LayerTableId.GetObject(OpenMode.ForRead)

        ' IsUsed is only accurate after GenerateUsageData has run, which needs the table open for
        ' write. Without RefUse, the used flags are whatever the table last computed.
        If RefUse Then
            LayTbl.UpgradeOpen()
            LayTbl.GenerateUsageData()
        End If

        For Each LayIdd As ObjectId In LayTbl

            Dim LayTblRec As LayerTableRecord = LayIdd.GetObject(OpenMode.ForRead)
            Dim LayVal As Boolean = (LayTblRec.IsUsed AndAlso Not LayTblRec.IsFrozen AndAlso Not LayTblRec.IsOff)
            LayDic.Add(LayTblRec.Name, LayVal)

        Next

        Return LayDic

    End Function

    ''' <summary>
    ''' For each top-level layer filter, evaluates it against every layer and records the ids of the
    ''' layers it accepts. The result is keyed by filter name in sorted order.
    ''' </summary>
    Public Function FilterDictionary(ByRef DatBas As Database) As SortedDictionary(Of String, List(Of ObjectId))

        Dim FilDic As New SortedDictionary(Of String, List(Of ObjectId))
        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim LynFil As LayerFilterTree = DatBas.LayerFilters
        Dim LynLst As LayerFilterCollection = LynFil.Root.NestedFilters
        Dim LayTbl As LayerTable = DatTrn.GetObject(DatBas.LayerTableId, OpenMode.ForRead)
        ' Only the root's direct children are visited, so filters nested inside other filters do
        ' not appear in the result.
        For Each Lyn As LayerFilter In LynLst

            ' Exclude group and generated filters
            If Not (Lyn.IsIdFilter OrElse Lyn.DynamicallyGenerated) Then

                Dim LayLst As New List(Of ObjectId)
                For Each LayIdd As ObjectId In LayTbl
                    Dim LayTblRec As LayerTableRecord = DatTrn.GetObject(LayIdd, OpenMode.ForRead)
                    If Lyn.Filter(LayTblRec) Then LayLst.Add(LayIdd)
                Next

                FilDic.Add(Lyn.Name, LayLst)

            End If
        Next

        Return FilDic

    End Function

    ''' <summary>
    ''' Walks the block table and keeps only the records that own a layout. It keys each layout's id
    ''' by its layout name.
    ''' </summary>
    Public Function LayoutDictionary(ByRef DatBas As Database) As Dictionary(Of String, ObjectId)

        Dim LayDic As New Dictionary(Of String, ObjectId)
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        For Each ObjIdd As ObjectId In BlkTbl
            Dim BlkTblRec As BlockTableRecord = ObjIdd.GetObject(OpenMode.ForRead)
            If BlkTblRec.IsLayout = True Then
                Dim LayId As ObjectId = BlkTblRec.LayoutId
                Dim Layo As Layout = LayId.GetObject(OpenMode.ForRead)
                LayDic.Add(Layo.LayoutName, Layo.ObjectId)
            End If
        Next

        Return LayDic

    End Function

    ''' <summary>
    ''' Lists layout names in block-table order rather than tab order, since it reads the block
    ''' table and not the layouts' tab order.
    ''' </summary>
    Public Function LayoutList(ByRef DatBas As Database) As List(Of String)

        Dim TmpLst As New List(Of String)
        Dim BlkTbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        For Each ObjIdd As ObjectId In BlkTbl
            Dim BlkTblRec As BlockTableRecord = ObjIdd.GetObject(OpenMode.ForRead)
            If BlkTblRec.IsLayout = True Then
                Dim LayId As ObjectId = BlkTblRec.LayoutId
                Dim Layo As Layout = LayId.GetObject(OpenMode.ForRead)
                TmpLst.Add(Layo.LayoutName)
            End If
        Next

        Return TmpLst

    End Function

    ''' <summary>
    ''' Returns the id of the named linetype, loading it from ACAD.LIN when the drawing lacks it. If
    ''' the name is invalid or the load finds nothing, the id of "Continuous" is returned.
    ''' </summary>
    Public Function LtypeAdd(ByRef DatBas As Database, ByVal LtpNam As String) As ObjectId

        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)

        LtypeAdd = LtpTbl("Continuous")
        If IsValid(LtpNam) Then
            ' The name is passed through StripSpecial before the lookup and the load, so the
            ' linetype found or loaded may be named differently from the raw argument.
            LtpNam = StripSpecial(LtpNam, "")
            If Not LtpTbl.Has(LtpNam) Then
                ' A load failure is ignored; the Has check that follows decides whether the
                ' fallback id stays.
                Try
                    ' Load it from the acad.lin file
                    DatBas.LoadLineTypeFile(LtpNam, "ACAD.LIN")
                Catch Exc As System.Exception
                End Try
            End If

            If LtpTbl.Has(LtpNam) Then
                LtypeAdd = LtpTbl(LtpNam)
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds a two-element linetype that carries TxtStr as text. Dash 0 has length 3 and dash 1 is
    ''' a gap of 0.185 per character. For "GAS" the gap is -0.555 and the pattern length is 3.555.
    ''' It returns False without changes when a linetype with the upper-cased name already exists.
    ''' </summary>
    Public Function LtypeAddText(ByRef DatBas As Database, ByVal TxtStr As String, Optional ByVal StyNam As String = "Standard") As Boolean

        Dim Done As Boolean = False
        Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForWrite)
        If Not LtpTbl.Has(TxtStr.ToUpper) Then
            Dim LtpTblRec = New LinetypeTableRecord
            ' The record is named with the upper-cased text, while its description keeps the
            ' original spelling.
            LtpTblRec.Name = TxtStr.ToUpper
            LtpTblRec.Comments = TxtStr
            LtpTblRec.NumDashes = 2
            LtpTblRec.SetDashLengthAt(0, 3)
            LtpTblRec.SetDashLengthAt(1, -0.185 * TxtStr.Length)
            LtpTblRec.SetTextAt(0, TxtStr)
            LtpTblRec.SetShapeScaleAt(0, 0.125)
            Dim TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
            ' StyNam must name an existing text style, since the table indexer is used without a
            ' Has check.
            Dim TxtTrc As TextStyleTableRecord = TxtTbl(StyNam).GetObject(OpenMode.ForRead)
            LtpTblRec.SetShapeStyleAt(0, TxtTrc.ObjectId)
            LtpTblRec.SetShapeOffsetAt(0, New Autodesk.AutoCAD.Geometry.Vector2d(0.1, -0.03125))
            ' PatternLength is the dash plus the text gap.
            LtpTblRec.PatternLength = 3 + 0.185 * TxtStr.Length
            LtpTbl.Add(LtpTblRec)
            ' The new record is registered with the transaction returned by ActTrn(), not with
            ' DatBas's own top transaction.
            ActTrn().AddNewlyCreatedDBObject(LtpTblRec, True)
            Done = True
        End If

        Return Done

    End Function

    ''' <summary>
    ''' Names are gathered in a SortedDictionary for ordering and then copied to a plain Dictionary.
    ''' That Dictionary uses the default case-sensitive comparer, unlike BlockDictionary.
    ''' </summary>
    Public Function LtypeDictionary(ByRef DatBas As Database, ByVal IncXrf As Boolean) As Dictionary(Of String, String)

        Dim TmpDic As New SortedDictionary(Of String, String)
        Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
        For Each LtpIdd As ObjectId In LtpTbl

            Dim LtpTblRec As LinetypeTableRecord = LtpIdd.GetObject(OpenMode.ForRead, False)
            If IncXrf OrElse Not LtpTblRec.IsDependent Then TmpDic.Add(LtpTblRec.Name, LtpTblRec.Comments)

        Next

        Dim LtpDic As New Dictionary(Of String, String)
        For Each Lin As KeyValuePair(Of String, String) In TmpDic
            LtpDic.Add(Lin.Key, Lin.Value)
        Next

        Return LtpDic

    End Function

    Public Function LtypeList(ByRef DatBas As Database, ByVal IncXrf As Boolean) As List(Of String)

        Dim LogKey As Boolean
        Dim TmpLst As New List(Of String)
        Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
        For Each LtpIdd As ObjectId In LtpTbl

            Dim LtpTblRec As LinetypeTableRecord = LtpIdd.GetObject(OpenMode.ForRead, False)
            ' Unlike LtypeDictionary, this listing filters external-reference linetypes by a "|"
            ' in the name rather than by IsDependent, and it also skips erased records.
            If Not LtpTblRec.IsErased Then
                LogKey = True
                If InStr(LtpTblRec.Name, "|") > 0 And Not IncXrf Then LogKey = False
                If LogKey Then TmpLst.Add(LtpTblRec.Name)
            End If
        Next

        Return TmpLst

    End Function

    ''' <summary>
    ''' Ids that are already erased are skipped, so erasing the same object twice does nothing.
    ''' </summary>
    Public Sub ObjectErase(ByVal DatBas As Database, ByVal DelOid As ObjectId)
        If Not DelOid.IsErased Then DelOid.GetObject(OpenMode.ForWrite).Erase()
    End Sub

    ''' <summary>
    ''' Each id is checked separately, so a list that repeats an id or holds erased ids still erases
    ''' each live object once.
    ''' </summary>
    Public Sub ObjectErase(ByVal DatBas As Database, ByVal DelLst As List(Of ObjectId))
        For Each DelOid As ObjectId In DelLst
            If Not DelOid.IsErased Then DelOid.GetObject(OpenMode.ForWrite).Erase()
        Next
    End Sub

    ''' <summary>
    ''' Returns the last id met while enumerating the current space, which is normally the most
    ''' recently appended entity. It returns ObjectId.Null when the space is empty.
    ''' </summary>
    Public Function LastObjectId(ByRef DatBas As Database) As ObjectId

        LastObjectId = ObjectId.Null
        Dim SpcId As ObjectId = DatBas.CurrentSpaceId
        Dim BtrTbl As BlockTableRecord = SpcId.GetObject(OpenMode.ForRead)
        For Each ObjIdd As ObjectId In BtrTbl
            LastObjectId = ObjIdd
        Next

    End Function

    ''' <summary>
    ''' Collects the current-space ids that come after RefOid in enumeration order. Passing an id
    ''' taken from LastObjectId before entities were added therefore yields those added since. If
    ''' RefOid is never met, the list stays empty.
    ''' </summary>
    Public Function NewObjectIds(ByRef DatBas As Database, ByVal RefOid As ObjectId, Optional ByVal ExcTyp As List(Of String) = Nothing) As List(Of ObjectId)

        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim TmpLst As New List(Of ObjectId)

        Dim BtrTbl As BlockTableRecord = DatTrn.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
        Dim LogKey As Boolean = False
        For Each ObjIdd As ObjectId In BtrTbl
            If LogKey Then
                If ExcTyp Is Nothing Then
                    TmpLst.Add(ObjIdd)
                Else
                    Dim TmpObj As Object = DatTrn.GetObject(ObjIdd, OpenMode.ForRead)
                    ' Each object's upper-cased full type name is reduced with SplitLast and
                    ' compared against ExcTyp. Entries in ExcTyp must therefore be upper-case to
                    ' match.
                    If Not ExcTyp.Contains(SplitLast(TmpObj.GetType.ToString.ToUpper, "")) Then
                        TmpLst.Add(ObjIdd)
                    End If
                End If
            ElseIf ObjIdd.Equals(RefOid) Then
                LogKey = True
            End If
        Next

        Return TmpLst

    End Function

    ''' <summary>
    ''' RegAppTable.Has follows the symbol table's name rules, so no upper-casing is done here.
    ''' </summary>
    Public Function HasAppId(ByRef DatBas As Database, ByVal AppStr As String) As Boolean

        Dim RatTbl As RegAppTable = DatBas.RegAppTableId.GetObject(OpenMode.ForRead)

        Return RatTbl.Has(AppStr)

    End Function

    ''' <summary>
    ''' Moves the given entities to the top of model space's draw order, so they display above the
    ''' others. The ids are expected to be in model space, since that is the only draw order table
    ''' opened.
    ''' </summary>
    Public Sub ModelFloat(ByVal DatBas As Database, ByVal OidLst As List(Of ObjectId))

        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction

        ' Get the draw order for model space
        Dim BlkTbl As BlockTableRecord = GetBlockModelSpaceId(DatBas).GetObject(OpenMode.ForWrite)
        Dim DrwTbl As DrawOrderTable = DatTrn.GetObject(BlkTbl.DrawOrderTableId, OpenMode.ForWrite)

        ' Move it to top of the draw order
        DrwTbl.MoveToTop(OidLst.ToCollection)

    End Sub

    Public Function ModelSpaceId(ByVal DatBas As Database) As ObjectId
        Return GetBlockModelSpaceId(DatBas)
    End Function

    Public Function ModelSpace(ByVal DatBas As Database, ByVal OpnMod As OpenMode) As BlockTableRecord
        Return GetBlockModelSpaceId(DatBas).GetObject(OpnMod)
    End Function

    ''' <summary>
    ''' Returns the id of the registered application, adding it when absent. It returns
    ''' ObjectId.Null when IsValid rejects the name.
    ''' </summary>
    Public Function RegAppAdd(ByRef DatBas As Database, ByVal AppNam As String) As ObjectId

        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
        RegAppAdd = ObjectId.Null
        If IsValid(AppNam) Then
            Dim RatTbl As RegAppTable = DatTrn.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
            If Not RatTbl.Has(AppNam) Then
                Dim RatTblRec As RegAppTableRecord = New RegAppTableRecord()
                RatTblRec.Name = AppNam
                RatTbl.Add(RatTblRec)
                DatTrn.AddNewlyCreatedDBObject(RatTblRec, True)
                RegAppAdd = RatTblRec.ObjectId
            Else
                RegAppAdd = RatTbl.Item(AppNam)
            End If
        End If

    End Function

    ''' <summary>
    ''' Database.Purge removes from the collection any id that is still referenced. So a registered
    ''' application that is still in use stays in the collection's absence and is not erased, and
    ''' only an unreferenced one is erased.
    ''' </summary>
    Public Sub RegAppDel(ByRef DatBas As Database, ByVal AppNam As String)

        Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
        If IsValid(AppNam) Then
            Dim RatTbl As RegAppTable = DatTrn.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
            If RatTbl.Has(AppNam) Then
                Dim RatLst As New ObjectIdCollection
                RatLst.Add(RatTbl(AppNam))
                DatBas.Purge(RatLst)
                For Each RatIdd As ObjectId In RatLst
                    Dim RatTblRec As RegAppTableRecord = DatTrn.GetObject(RatIdd, OpenMode.ForRead)
                    ' The record is opened ForRead through the transaction and must be upgraded
                    ' before Erase is allowed.
                    RatTblRec.UpgradeOpen()
                    RatTblRec.Erase()
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks in the sub-dictionary DicNam of the named objects dictionary for the Xrecord RecNam.
    ''' It returns its data, or Nothing when either the dictionary or the record is missing.
    ''' </summary>
    Public Function XRecordGet(ByRef DatBas As Database, ByVal DicNam As String, ByVal RecNam As String) As ResultBuffer

        XRecordGet = Nothing
        Dim DicObj As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
        If DicObj.Contains(DicNam) Then
            Dim TmpDic As DBDictionary = DicObj.GetAt(DicNam).GetObject(OpenMode.ForRead)
            If TmpDic.Contains(RecNam) Then
                Dim RecVal As Xrecord = TmpDic.GetAt(RecNam).GetObject(OpenMode.ForRead)
                XRecordGet = RecVal.Data
            End If
        End If

    End Function

    ''' <summary>
    ''' Lists every key in the sub-dictionary, in dictionary order; a missing dictionary gives an
    ''' empty list.
    ''' </summary>
    Public Function XRecordKeys(ByRef DatBas As Database, ByVal DicNam As String) As List(Of String)

        Dim RecLst As New List(Of String)
        Dim DicObj As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
        If DicObj.Contains(DicNam) Then
            Dim TmpDic As DBDictionary = DicObj.GetAt(DicNam).GetObject(OpenMode.ForRead)
            For Each DicRes As DBDictionaryEntry In TmpDic
                RecLst.Add(DicRes.Key)
            Next
        End If

        Return RecLst

    End Function

    ''' <summary>
    ''' Ensures the sub-dictionary and an Xrecord exist and returns the Xrecord's id. An existing
    ''' record keeps its data, and a new one starts empty. It returns ObjectId.Null when IsValid
    ''' rejects either name.
    ''' </summary>
    Public Function XRecordMake(ByRef DatBas As Database, ByVal DicNam As String, ByVal RecNam As String) As ObjectId

        XRecordMake = ObjectId.Null
        If IsValid(DicNam) AndAlso IsValid(RecNam) Then
            Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
            Dim DicObj As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
            Dim OwnObj As DBDictionary = Nothing
            If DicObj.Contains(DicNam) Then
                OwnObj = DicObj.GetAt(DicNam).GetObject(OpenMode.ForWrite)
            Else
                OwnObj = New DBDictionary
                DicObj.SetAt(DicNam, OwnObj)
                DatTrn.AddNewlyCreatedDBObject(OwnObj, True)
            End If

            Dim XrcObj As Xrecord = Nothing
            If OwnObj.Contains(RecNam) Then
                XrcObj = OwnObj.GetAt(RecNam).GetObject(OpenMode.ForWrite)
            Else
                XrcObj = New Xrecord
                OwnObj.SetAt(RecNam, XrcObj)
                DatTrn.AddNewlyCreatedDBObject(XrcObj, True)
            End If

            ' The id is read before Dispose, because the returned ObjectId is all the caller gets.
            XRecordMake = XrcObj.ObjectId
            XrcObj.Dispose()
        End If

    End Function

    ''' <summary>
    ''' Erases the whole sub-dictionary, together with every Xrecord it owns, in one call. It
    ''' returns False when the dictionary does not exist.
    ''' </summary>
    Public Function XRecordPurge(ByRef DatBas As Database, ByVal DicNam As String) As Boolean

        XRecordPurge = False
        Dim DicObj As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
        If DicObj.Contains(DicNam) Then
            Dim TmpDic As DBDictionary = DicObj.GetAt(DicNam).GetObject(OpenMode.ForWrite)
            TmpDic.Erase()
            XRecordPurge = True
        End If

    End Function

    ''' <summary>
    ''' The rename happens only when OldNam exists and NewNam is free, so an existing entry is never
    ''' overwritten. It returns True when the rename happened.
    ''' </summary>
    Public Function XRecordRename(ByRef DatBas As Database, ByVal DicNam As String, ByVal OldNam As String, ByVal NewNam As String) As Boolean

        XRecordRename = False
        Dim DicObj As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
        If DicObj.Contains(DicNam) Then
            Dim TmpDic As DBDictionary = DicObj.GetAt(DicNam).GetObject(OpenMode.ForWrite)
            If TmpDic.Contains(OldNam) AndAlso Not TmpDic.Contains(NewNam) Then
                TmpDic.SetName(OldNam, NewNam)
                XRecordRename = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Works like XRecordMake, but also stores ResBuf as the record's data. On an existing record
    ''' this replaces the previous data entirely.
    ''' </summary>
    Public Function XRecordSet(ByRef DatBas As Database, ByVal DicNam As String, ByVal RecNam As String, ByVal ResBuf As ResultBuffer) As ObjectId

        XRecordSet = ObjectId.Null
        If IsValid(DicNam) AndAlso IsValid(RecNam) Then
            Dim DatTrn As Transaction = DatBas.TransactionManager.TopTransaction
            Dim DicObj As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
            Dim OwnObj As DBDictionary = Nothing
            If DicObj.Contains(DicNam) Then
                OwnObj = DicObj.GetAt(DicNam).GetObject(OpenMode.ForWrite)
            Else
                OwnObj = New DBDictionary
                DicObj.SetAt(DicNam, OwnObj)
                DatTrn.AddNewlyCreatedDBObject(OwnObj, True)
            End If


            Dim XrcObj As Xrecord = Nothing
            If OwnObj.Contains(RecNam) Then
                XrcObj = OwnObj.GetAt(RecNam).GetObject(OpenMode.ForWrite)
                XrcObj.Data = ResBuf
            Else
                XrcObj = New Xrecord
                XrcObj.Data = ResBuf
                OwnObj.SetAt(RecNam, XrcObj)
                DatTrn.AddNewlyCreatedDBObject(XrcObj, True)
            End If

            XRecordSet = XrcObj.ObjectId
            XrcObj.Dispose()
        End If

    End Function

    ''' <summary>
    ''' Runs its own transaction and acts only while model space is current (TileMode). It recenters
    ''' and resizes the active viewport record to fit the drawing extents.
    ''' </summary>
    Public Sub ZoomExtents(ByRef DatBas As Database)
        Using DbTrans As Transaction = DatBas.TransactionManager.StartTransaction()
            If DatBas.TileMode Then
                ' UpdateExt(True) recomputes the extents so that recently added or erased entities
                ' are reflected before they are read.
                DatBas.UpdateExt(True)

                ' Get the existing view
                Dim ViewTbl As ViewportTable = DbTrans.GetObject(DatBas.ViewportTableId, OpenMode.ForRead)

                Dim ViewTblRec As ViewportTableRecord = DbTrans.GetObject(ViewTbl("*Active"), OpenMode.ForWrite)

                ' Only entities in model space are considered
                Dim Ext1 As New Point2d(DatBas.Extmax.X, DatBas.Extmax.Y)
                Dim Ext2 As New Point2d(DatBas.Extmin.X, DatBas.Extmin.Y)

                ' The center is the midpoint of the extents. For Extmin (0,0) and Extmax (100,50)
                ' this gives center (50,25), height 50 and width 100.
                ViewTblRec.CenterPoint = Ext2 + (Ext1 - Ext2) / 2
                ViewTblRec.Height = Ext1.Y - Ext2.Y
                ViewTblRec.Width = Ext1.X - Ext2.X

            End If

            ' The commit runs even when TileMode is off and nothing was changed.
            DbTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the table style named StyNam opened for write, creating and registering a new
    ''' default TableStyle when the dictionary lacks it.
    ''' </summary>
    Public Function TableStyleAdd(ByRef DatBas As Database, ByVal StyNam As String) As TableStyle
        Dim DicTbl = DatBas.TableStyleDictionaryId.GetObject(OpenMode.ForWrite)
        Dim DbDic As DBDictionary = DicTbl
        If Not DbDic.Contains(StyNam) Then
            Dim TblStl As New TableStyle
            DbDic.SetAt(StyNam, TblStl)
            ActTrn().AddNewlyCreatedDBObject(TblStl, True)
            Return TblStl
        Else
            Dim TblSid As ObjectId = DbDic.Item(StyNam)
            Dim TblStl As TableStyle = TblSid.GetObject(OpenMode.ForWrite)
            Return TblStl
        End If
    End Function

    ''' <summary>
    ''' Keys are upper-cased names in a case-sensitive dictionary, so callers must look them up in
    ''' upper case. Names containing "|" are dropped unless IncXrf is True.
    ''' </summary>
    Public Function TableStyleDictionary(ByRef DatBas As Database, ByVal IncXrf As Boolean) As Dictionary(Of String, ObjectId)

        Dim TmpDic As New Dictionary(Of String, ObjectId)
        Dim DicTbl As DBDictionary = DatBas.TableStyleDictionaryId.GetObject(OpenMode.ForRead)
        For Each DicObj As DBDictionaryEntry In DicTbl

            Dim TstSty As TableStyle = DicObj.Value.GetObject(OpenMode.ForRead)
            If Not TstSty.IsErased Then
                Dim LogKey As Boolean = True
                If InStr(TstSty.Name, "|") > 0 And Not IncXrf Then LogKey = False
                If LogKey Then TmpDic.Add(TstSty.Name.ToUpper, TstSty.ObjectId)
            End If

        Next

        Return TmpDic

    End Function

    ''' <summary>
    ''' Adds a text style with a TrueType font description. It returns the new style's id, or
    ''' ObjectId.Null when a style with that name already exists; in that case the existing style is
    ''' left unchanged.
    ''' </summary>
    Public Function StyleAdd(ByRef DatBas As Database, ByVal StyNam As String, ByVal FntNam As String, Optional ByVal FntBld As Boolean = False, Optional ByVal FntIta As Boolean = False) As ObjectId

        StyleAdd = ObjectId.Null
        Dim TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForWrite)

        If Not TxtTbl.Has(StyNam) Then
            Using TxtTrc As New TextStyleTableRecord
                TxtTrc.Name = StyNam
                ' The compact spelling "TimesNewRoman" is mapped to the font's real face name
                ' before the font descriptor is built.
                If FntNam = "TimesNewRoman" Then FntNam = "Times New Roman"
                TxtTrc.Font = New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor(FntNam, FntBld, FntIta, 0, 0)
                TxtTbl.Add(TxtTrc)
                ActTrn().AddNewlyCreatedDBObject(TxtTrc, True)
                StyleAdd = TxtTrc.ObjectId
            End Using
        End If

    End Function

    ''' <summary>
    ''' Shape-file styles and erased records are left out. The keys are upper-cased, and the
    ''' comparer ignores case, so lookups work in any case.
    ''' </summary>
    Public Function StyleDictionary(ByRef DatBas As Database, Optional ByVal IncXrf As Boolean = False) As Dictionary(Of String, ObjectId)

        Dim StyDic As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Dim TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
        For Each StyIdd As ObjectId In TxtTbl

            Dim StyTrc As TextStyleTableRecord = StyIdd.GetObject(OpenMode.ForRead)
            If Not StyTrc.IsErased AndAlso Not StyTrc.IsShapeFile Then

                Dim LogKey As Boolean = True
                If InStr(StyTrc.Name, "|") > 0 And Not IncXrf Then LogKey = False
                If LogKey Then StyDic.Add(StyTrc.Name.ToUpper, StyIdd)

            End If

        Next

        Return StyDic
    End Function

    ''' <summary>
    ''' Returns the same names that StyleDictionary would key on, upper-cased and in table order.
    ''' </summary>
    Public Function StyleList(ByRef DatBas As Database, ByVal IncXrf As Boolean) As List(Of String)

        Dim TmpLst As New List(Of String)
        Dim TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
        For Each StyIdd As ObjectId In TxtTbl

            Dim StyTrc As TextStyleTableRecord = StyIdd.GetObject(OpenMode.ForRead)
            If Not StyTrc.IsErased AndAlso Not StyTrc.IsShapeFile Then

                Dim LogKey As Boolean = True
                If InStr(StyTrc.Name, "|") > 0 And Not IncXrf Then LogKey = False
                If LogKey Then TmpLst.Add(StyTrc.Name.ToUpper)

            End If

        Next

        Return TmpLst
    End Function

    ''' <summary>
    ''' Each record is disposed of as soon as its name has been read.
    ''' </summary>
    Public Function ViewList(ByRef DatBas As Database) As List(Of String)

        Dim TmpLst As New List(Of String)

        Dim ViwTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
        For Each ViwIdd As ObjectId In ViwTbl
            Dim ViwTblRec As ViewTableRecord = ViwIdd.GetObject(OpenMode.ForRead)
            Using ViwTblRec
                TmpLst.Add(ViwTblRec.Name)
            End Using
        Next

        Return TmpLst

    End Function

    ''' <summary>
    ''' Compares names case-insensitively and returns the first matching view record, open for read.
    ''' It returns Nothing when no view matches.
    ''' </summary>
    Public Function ViewByName(ByRef DatBas As Database, ByVal VueNam As String) As ViewTableRecord

        ViewByName = Nothing
        Dim ViwTbl As ViewTable = DatBas.ViewTableId.GetObject(OpenMode.ForRead)
        For Each ViwIdd As ObjectId In ViwTbl
            Dim ViwTblRec As ViewTableRecord = ViwIdd.GetObject(OpenMode.ForRead)
            If ViwTblRec.Name.ToUpper = VueNam.ToUpper Then
                ViewByName = ViwTblRec
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Reads the given database's block table, or the active document's when none is given. Layout
    ''' blocks are always left out, and anonymous "*" blocks are kept only when dynamic.
    ''' </summary>
    Private Function ValidBlocks(ByVal IncXrf As Boolean, Optional ByVal AttReq As Boolean = False, Optional ByVal DatBas As Database = Nothing) As List(Of ObjectId)

        Dim LstIdd As New List(Of ObjectId)
        ' When DatBas is Nothing, the active document's database is used instead.
        Dim BlkTbl As BlockTable = If(DatBas, ActDbs()).BlockTableId.GetObject(OpenMode.ForRead)
        For Each BlkIdd As ObjectId In BlkTbl

            Dim BlkTblRec As BlockTableRecord = BlkIdd.GetObject(OpenMode.ForRead)
            If Not BlkTblRec.IsLayout Then

                Dim LogSts As Boolean
                LogSts = True
                ' The tests run in order and the first that matches excludes the block. Because
                ' "*T" is tested before the general "*" rule, "*T" blocks are excluded even when
                ' dynamic.
                If BlkTblRec.Name.ToUpper = "ADCADD_ZZ" Then
                    LogSts = False
                ElseIf BlkTblRec.Name.StartsWith("$") Then
                    LogSts = False
                ElseIf BlkTblRec.Name.StartsWith("A$C") Then
                    LogSts = False
                ElseIf BlkTblRec.Name.StartsWith("*T") Then
                    LogSts = False
                ElseIf BlkTblRec.Name.StartsWith("*") AndAlso Not BlkTblRec.IsDynamicBlock Then
                    LogSts = False
                ElseIf Not IncXrf AndAlso BlkTblRec.IsFromExternalReference Then
                    LogSts = False
                ElseIf Not IncXrf AndAlso BlkTblRec.IsFromOverlayReference Then
                    LogSts = False
                ElseIf AttReq AndAlso Not BlkTblRec.HasAttributeDefinitions Then
                    LogSts = False
                End If
                If LogSts Then LstIdd.Add(BlkIdd)

            End If
        Next

        Return LstIdd

    End Function


End Module
