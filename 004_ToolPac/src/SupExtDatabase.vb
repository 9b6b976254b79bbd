' Helpers for the AutoCAD drawing database that create, find, list and erase symbol-table records,
' dictionary entries and entities. Most functions open objects with ObjectId.GetObject or
' TopTransaction, so the caller must already have a transaction running. DimStyleList is the
' exception and starts its own transaction on the active document. Several lookups ignore the
' Database argument and use the active drawing through ActDbs, ActEdt or ActTrn. LastObjectId and
' NewObjectIds are meant to be used as a pair: capture the last entity before some work, then
' collect everything added after it.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.LayerManager

Imports System.IO

Public Module SupExtDatabase

  ''' <summary>
  ''' Database of the active MDI document, which ValidBlocks and DimArrowObjectId use in place of
  ''' any Database argument.
  ''' </summary>
  Public Function ActDbs() As Database
    Return Application.DocumentManager.MdiActiveDocument.Database
  End Function

  ''' <summary>
  ''' Creates an empty block definition only when the name is free. An existing name returns
  ''' ObjectId.Null rather than the existing id, so callers cannot tell a clash apart from a
  ''' failure. Requires an open top transaction.
  ''' </summary>
  Public Function BlockAdd(ByRef DatBas As Database, BlkNam As String) As ObjectId
    '=== esta funcion, Adiciona una block record table al objeto activo
    '=== BlkNam  = Nombre del block que vamos añadir al objeto
    '=== retorna el objeto insertado al dibujo actual
    BlockAdd = ObjectId.Null
    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    Dim BlkTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
    If Not BlkTab.Has(BlkNam) Then
      Dim BlkTblRcd = New BlockTableRecord()
      BlkTblRcd.Name = BlkNam
      BlkTab.Add(BlkTblRcd)
      ' Registers the new record with the top transaction so it is committed or rolled back with
      ' it.
      Trn.AddNewlyCreatedDBObject(BlkTblRcd, True)
      BlockAdd = BlkTblRcd.ObjectId
    End If
  End Function

  Public Function BlockAddAnon(ByRef DatBas As Database) As BlockTableRecord
    ' no verificada ni utilizada ni testeada 
    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    Dim BlkTab As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite)
    Dim BlkTblRcd As New BlockTableRecord()
    BlkTblRcd.Name = "*U"
    BlkTab.Add(BlkTblRcd)
    Trn.AddNewlyCreatedDBObject(BlkTblRcd, True)
    Return BlkTblRcd
  End Function

  ''' <summary>
  ''' Returns the tags of every AttributeDefinition in the named block definition, uppercased and in
  ''' definition order, with duplicates kept. Other entities in the block are skipped.
  ''' </summary>
  Public Function BlockAttrTags(ByRef DatBas As Database, SrcBlk As String) As List(Of String)
    '==== Lee las "tags" de los bloques
    '==== Utilización : para poblar los grid_tag_names
    BlockAttrTags = New List(Of String)
    Dim BlkTblRcd As BlockTableRecord
    Dim Spaces As ObjectId = DatBas.BlockTableId
    ' Spaces is reused: it first holds the block table id, then the id of the record named SrcBlk
    ' taken from the table indexer.
    Spaces = CType(Spaces.GetObject(OpenMode.ForRead), BlockTable)(SrcBlk)
    BlkTblRcd = Spaces.GetObject(OpenMode.ForRead)
    For Each id As ObjectId In BlkTblRcd
      Dim Ent As Entity = id.GetObject(OpenMode.ForRead)
      If TypeOf (Ent) Is AttributeDefinition Then
        Dim Var As AttributeDefinition = Ent
        BlockAttrTags.Add(Var.Tag.ToUpper)
      End If
    Next
  End Function

  ''' <summary>
  ''' Returns True when at least one erased block record was renamed. Renaming failures are reported
  ''' through EchoString and do not stop the loop.
  ''' </summary>
  Public Function BlockAudit(ByRef DatBas As Database) As Boolean
    '==== Se utiliza en SupEdDbspur.vb
    '==== Detecta los Blokes BORRADOS y renombra su "posición" en el BlockTable.Names
    '==== el renombramiento evita la bronca de  "Doubly defined symbol" 
    BlockAudit = False
    Dim Spaces = DatBas.BlockTableId
    ' The trailing True, True arguments allow opening an erased object and opening on a locked
    ' layer. Without them the erased records found next could not be reached.
    Dim TblRcds As BlockTable = Spaces.GetObject(OpenMode.ForWrite, True, True)
    ' IncludingErased is needed because the default enumeration of the block table skips erased
    ' records, and erased records are the only ones this loop acts on.
    For Each Blk As ObjectId In TblRcds.IncludingErased
      If Blk.IsErased = True And Not Blk.IsNull AndAlso Blk.IsValid = True Then
        Try
          Dim BlkTblRcd As BlockTableRecord = Blk.GetObject(OpenMode.ForWrite, True, True)
          ' The new name comes from SupExtDateTime.DateTimeKey. This frees the original name in
          ' the table so a later block can take it.
          BlkTblRcd.Name = SupExtDateTime.DateTimeKey(Nothing)
          BlockAudit = True
        Catch ex As System.Exception
          EchoString(ActEdt, ex.ToString, True)
        End Try
      End If
    Next
  End Function

  ''' <summary>
  ''' Names of the blocks that pass the ValidBlocks filter, in block-table order. The records are
  ''' read from the active drawing, not from DatBas.
  ''' </summary>
  Public Function BlockList(ByRef DatBas As Database, IncXrf As Boolean, Optional AttReq As Boolean = False) As List(Of String)
    Dim BlkNam As String
    BlockList = New List(Of String)
    Dim BlkIds As List(Of ObjectId) = ValidBlocks(IncXrf, AttReq)
    For Each Blk_id As ObjectId In BlkIds
      Dim BlkTblRcd As BlockTableRecord = Blk_id.GetObject(OpenMode.ForRead)
      BlkNam = BlkTblRcd.Name
      BlockList.Add(BlkNam)
    Next
  End Function

  ''' <summary>
  ''' Builds the name-to-comments map sorted by name first. Then copies it into a dictionary whose
  ''' lookups ignore case, inserting entries in that sorted order.
  ''' </summary>
  Public Function BlockDictionary(ByRef DatBas As Database, IncXrf As Boolean, Optional AttReq As Boolean = False) As Dictionary(Of String, String)
    '=== lista de bloques "test" retorna BlckDict con Key = Name, Value = Comments
    Dim BlckList As New SortedDictionary(Of String, String)
    Dim AllBlck As List(Of ObjectId) = ValidBlocks(IncXrf, AttReq)
    For Each BlckId As ObjectId In AllBlck
      Dim BlckTmpRec As BlockTableRecord = BlckId.GetObject(OpenMode.ForRead)
      ' SortedDictionary.Add throws on a repeated key. This relies on block names being unique in
      ' the table.
      BlckList.Add(BlckTmpRec.Name, BlckTmpRec.Comments)
    Next
    '==== la case insensitive no anda con el sorted --- > pasarlo a un dictionary común
    Dim BlckDict As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    For Each Blck As KeyValuePair(Of String, String) In BlckList
      BlckDict.Add(Blck.Key, Blck.Value)
    Next
    Return BlckDict
  End Function

  ''' <summary>
  ''' Reads a DWG or DXF file into a side database, then inserts its model space into DatBas as a
  ''' block definition named BlkNam. Returns True once Insert succeeds; exceptions from reading or
  ''' inserting propagate.
  ''' </summary>
  Public Function BlockLoad(ByRef DatBas As Database, SrcFil As String, BlkNam As String) As Boolean
    '=== Carga el bloque del archivo en el  disco que se pasa como parametro
    BlockLoad = False
    ' Database(False, True): the side database starts without default drawing content and is not
    ' tied to a document. The Using disposes it after Insert has copied what it needs.
    Using DbAux As New Database(False, True)
      If Path.GetExtension(SrcFil).ToUpper = ".DWG" Then
        ' FileShare.Read lets other processes keep reading the file. The empty string is the
        ' password argument.
        DbAux.ReadDwgFile(SrcFil, FileShare.Read, True, "")
      ElseIf Path.GetExtension(SrcFil).ToUpper = ".DXF" Then
        ' DxfIn writes its log next to the source, e.g. "C:\parts\valve.dxf" logs to
        ' "C:\parts\valve.dxf.log".
        Dim SrcLog As String = SrcFil & ".log"
        Dim SrcExs As Boolean = File.Exists(SrcLog)
        DbAux.DxfIn(SrcFil, SrcLog)
        ' The log is deleted only when this call created it and it stayed empty. A pre-existing
        ' log, or one containing messages, is kept.
        If SrcExs = False And FileLen(SrcLog) = 0 Then File.Delete(SrcLog)
      End If
      ' False for preserveSourceDatabase, so the side database is not kept intact after the
      ' insert; it is disposed right after anyway.
      DatBas.Insert(BlkNam, DbAux, False)
      BlockLoad = True
    End Using
  End Function

  ''' <summary>
  ''' Finds a block record by name, opened in OpnMod. It first tries the table's own Has and
  ''' indexer, then falls back to an uppercase comparison of every record name. Returns Nothing when
  ''' neither finds a match.
  ''' </summary>
  Public Function BlockRecByName(ByRef DatBas As Database, BlkNam As String, OpnMod As OpenMode) As BlockTableRecord
    '=== esta funcion retorna un BlockTableRecord dado su  "Name"
    BlockRecByName = Nothing
    Dim Spaces As BlockTable
    Dim Spacid As ObjectId
    Spacid = DatBas.BlockTableId
    Spaces = Spacid.GetObject(OpenMode.ForRead)
    If (Spaces.Has(BlkNam) = True) Then
      Spacid = Spaces(BlkNam)
      BlockRecByName = Spacid.GetObject(OpnMod)
    Else
      For Each TmpId As ObjectId In Spaces
        Dim TmpRec As BlockTableRecord
        TmpRec = TmpId.GetObject(OpenMode.ForRead)
        If TmpRec.Name.ToUpper = BlkNam.ToUpper Then
          BlockRecByName = TmpRec
          Exit For
        End If
      Next
    End If
  End Function

  ''' <summary>
  ''' Lists dimension style names of the active drawing. It starts its own transaction, so it can be
  ''' called without one. Dependent, xref-borne styles are left out unless IncXrf is True.
  ''' </summary>
  Public Function DimStyleList(IncXrf As Boolean) As List(Of String)
    'LIST de los estilos de acotado en el dibujo
    'IncXrf = True incluye xrefs
    Dim Dwg As Document = Application.DocumentManager.MdiActiveDocument
    Dim Dtb As Database = Dwg.Database
    DimStyleList = New List(Of String)
    Using Trn As Transaction = Dtb.TransactionManager.StartTransaction
      Dim DimTbl As DimStyleTable = Dtb.DimStyleTableId.GetObject(OpenMode.ForRead, False)
      For Each SymTblRecId As ObjectId In DimTbl
        Dim DimClr As DimStyleTableRecord = Trn.GetObject(SymTblRecId, OpenMode.ForRead)
        If IncXrf = False Then
          If (DimClr.IsDependent = False) Then
            DimStyleList.Add(DimClr.Name)
          End If
        Else
          DimStyleList.Add(DimClr.Name)
        End If
      Next
    End Using
  End Function

  ''' <summary>
  ''' ArrNam is the name of a dimension-arrow system variable and NewNam an arrow block name. The
  ''' variable is set to NewNam and then restored, so the drawing's current setting ends up
  ''' unchanged. Afterwards the block table is indexed with NewNam in the active drawing.
  ''' </summary>
  Public Function DimArrowObjectId(ArrNam As String, NewNam As String) As ObjectId
    DimArrowObjectId = ObjectId.Null
    Dim CurArr As String = Application.GetSystemVariable(ArrNam)
    ' When IsValid rejects the current value, "." is used as the value to restore.
    CurArr = IIf(IsValid(CurArr), CurArr, ".")
    Application.SetSystemVariable(ArrNam, NewNam)
    Application.SetSystemVariable(ArrNam, CurArr)
    DimArrowObjectId = CType(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)(NewNam)
  End Function

  ''' <summary>
  ''' Case-insensitive scan of the raster image dictionary keys. Returns False when the drawing has
  ''' no image dictionary, because GetImageDictionary then gives a null id and IsValid is False.
  ''' </summary>
  Public Function HasImage(DatBas As Database, ImgNam As String) As Boolean
    Dim ImgDef As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
    Dim ImgExt As Boolean = False
    If ImgDef.IsValid Then
      Dim ImgDic As DBDictionary = ImgDef.GetObject(OpenMode.ForWrite)
      Dim ImgEnt As DBDictionaryEntry
      For Each ImgEnt In ImgDic
        If ImgEnt.Key.ToUpper = ImgNam.ToUpper Then
          ImgExt = True
          Exit For
        End If
      Next
    End If
    Return ImgExt
  End Function

  ''' <summary>
  ''' Returns the image definition keyed by the file's uppercased base name, reusing an existing
  ''' entry or creating one. The image dictionary is created first when the drawing has none.
  ''' Requires a top transaction.
  ''' </summary>
  Public Function ImageLoad(DatBas As Database, ImgFil As String) As RasterImageDef
    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    Dim ImgDct As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
    If ImgDct.IsNull Then
      ImgDct = RasterImageDef.CreateImageDictionary(DatBas)
    End If
    Dim Dict As DBDictionary = ImgDct.GetObject(OpenMode.ForWrite)
    '=== busco el nombre
    Dim ImgNam As String = UCase(Path.GetFileNameWithoutExtension(ImgFil))
    Dim RasDef As RasterImageDef = Nothing
    Dim RasId As ObjectId = ObjectId.Null
    ' An existing entry is returned opened for write without comparing its SourceFileName to
    ' ImgFil.
    If Dict.Contains(ImgNam) Then
      RasId = Dict.GetAt(ImgNam)
      RasDef = RasId.GetObject(OpenMode.ForWrite)
      ImageLoad = RasDef
    Else
      RasDef = New RasterImageDef()
      RasDef.SourceFileName = ImgFil
      ' SetAt adds the definition to the dictionary before the transaction registers it. Load then
      ' reads the image file that SourceFileName points to.
      RasId = Dict.SetAt(ImgNam, RasDef)
      RasDef.Load()
      Trn.AddNewlyCreatedDBObject(RasDef, True)
      Return RasDef
    End If
  End Function

  ''' <summary>
  ''' Returns the id of the layer named LayNam, matched without regard to case, creating it when
  ''' missing. Layer zero is both the default result and the "not found" marker. An empty name, or a
  ''' name rejected by ValidateSymbolName, returns layer zero.
  ''' </summary>
  Public Function LayerAdd(ByRef DatBas As Database, LayNam As String, Optional LayCol As Integer = -1) As ObjectId
    '=== retorna un objectId para una "layer" definido por su nombre
    LayerAdd = DatBas.LayerZero
    If Not String.IsNullOrEmpty(LayNam) Then
      Dim LayTbl As LayerTable
      Dim LayTblId As ObjectId = DatBas.LayerTableId
      LayTbl = LayTblId.GetObject(OpenMode.ForRead)
      '=== Busca el objectId para de la layer si Existe
      For Each LayId As ObjectId In LayTbl
        Dim LayRes As LayerTableRecord = LayId.GetObject(OpenMode.ForRead)
        If LayRes.Name.ToUpper = LayNam.ToUpper Then
          LayerAdd = LayId
          Exit For
        End If
      Next
      ' Still holding LayerZero means no match was found, so a layer literally named "0" is never
      ' recreated.
      If LayerAdd = DatBas.LayerZero Then
        Try
          ' Throws for names the symbol table would refuse. The empty Catch turns that into the
          ' layer-zero result.
          SymbolUtilityServices.ValidateSymbolName(LayNam, False)
          Using LayRcd As New LayerTableRecord()
            LayRcd.Name = LayNam
            '=== agrega Layer al LayerTable
            LayTbl.UpgradeOpen()
            LayTbl.Add(LayRcd)
            '=== agrega al objeto para exponer cambios
            DatBas.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(LayRcd, True)
            ' LayCol is an ACI colour index. The default -1 leaves the new layer's colour
            ' untouched, e.g. LayCol 1 gives ACI red.
            If LayCol > -1 Then LayRcd.Color = Color.FromColorIndex(ColorMethod.ByAci, CShort(LayCol))
            LayerAdd = LayRcd.ObjectId
          End Using
        Catch ex As System.Exception
        End Try
      End If
    End If
  End Function

  ''' <summary>
  ''' Erases every entity on LayNam that the active editor's SelectAll finds. Selection runs in the
  ''' active document regardless of DatBas, and erasing uses DatBas's top transaction.
  ''' </summary>
  Public Sub LayerEmpty(ByRef DatBas As Database, LayNam As String)
    '==== Borra todas los objetos perteneciente a una "layer" 
    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    '==== seteo un filtro para Seleccionar todos los models de la layer sobre el dibujo
    Dim Fil(0) As TypedValue
    ' DXF group code 8 filters on layer name. Selection filters treat the value as a pattern, so
    ' wildcard characters in LayNam can match several layers.
    Fil(0) = New TypedValue(8, LayNam)
    Dim Res As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(Fil))
    ' Value is Nothing when the selection found nothing, so an empty or unknown layer erases
    ' nothing.
    If Res.Value IsNot Nothing Then
      Using Sel As New ObjectIdCollection(Res.Value.GetObjectIds())
        For Each ObjId As ObjectId In Sel
          Using Ent As Entity = Trn.GetObject(ObjId, OpenMode.ForWrite)
            Ent.Erase()
          End Using
        Next
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Layer names in table order. A "|" in the name marks a layer that comes from an external
  ''' reference, e.g. "SITE|ROADS", and such layers are kept only when IncXrf is True.
  ''' </summary>
  Public Function LayerList(ByRef DatBas As Database, IncXrf As Boolean) As List(Of String)
    'Designed for Civil 3D layers that come in as (Xref|ACAD layer name) IncXef = True traer las Xref
    '=== Retorna una lista con las layer del dibujo
    LayerList = New List(Of String)
    Dim Add2List As Boolean = False
    Dim LayTbl As LayerTable
    Dim LayTblId As ObjectId = DatBas.LayerTableId
    LayTbl = LayTblId.GetObject(OpenMode.ForRead)
    For Each LayId As ObjectId In LayTbl
      Dim LayRes As LayerTableRecord = LayId.GetObject(OpenMode.ForRead)
      Add2List = True
      If InStr(LayRes.Name, "|") > 0 And IncXrf = False Then Add2List = False
      If Add2List = True Then LayerList.Add(LayRes.Name)
    Next
  End Function

  ''' <summary>
  ''' Maps each layer's ObjectId to its name, for every record the layer table enumerates.
  ''' </summary>
  Public Function LayerNameDictionary(ByRef DatBas As Database) As Dictionary(Of ObjectId, String)
    '==== retorna (objId, layNam) key = de_la_layer, value = "el_nombre" 
    LayerNameDictionary = New Dictionary(Of ObjectId, String)
    Dim LayTbl As LayerTable
    Dim LayTblId As ObjectId = DatBas.LayerTableId
    LayTbl = LayTblId.GetObject(OpenMode.ForRead)
    For Each LayId As ObjectId In LayTbl
      Dim LayRes As LayerTableRecord = LayId.GetObject(OpenMode.ForRead)
      LayerNameDictionary.Add(LayRes.ObjectId, LayRes.Name)
    Next
  End Function

  ''' <summary>
  ''' Maps each layer name, sorted, to whether it is used and neither frozen nor off.
  ''' </summary>
  Public Function LayerVisDictionary(ByRef DatBas As Database, Optional RefUse As Boolean = False) As SortedDictionary(Of String, Boolean)
    '==== retorna (key = layerName, visible = (IsUsed And Not IsFrozen And Not IsOff)
    LayerVisDictionary = New SortedDictionary(Of String, Boolean)
    Dim LayTbl As LayerTable
    Dim LayTblId As ObjectId = DatBas.LayerTableId
    LayTbl = LayTblId.GetObject(OpenMode.ForRead)
    ' IsUsed is only meaningful after GenerateUsageData, which needs the table open for write.
    ' With RefUse False the IsUsed values are whatever the table last held.
    If RefUse Then
      LayTbl.UpgradeOpen()
      LayTbl.GenerateUsageData()
    End If
    For Each LayId As ObjectId In LayTbl
      Dim LayRes As LayerTableRecord = LayId.GetObject(OpenMode.ForRead)
      Dim OnMem As Boolean = LayRes.IsUsed AndAlso Not LayRes.IsFrozen AndAlso Not LayRes.IsOff
      LayerVisDictionary.Add(LayRes.Name, OnMem)
    Next
  End Function

  ''' <summary>
  ''' For each top-level layer filter, lists the ids of the layers it accepts. Only direct children
  ''' of the root filter are visited, not nested ones. Requires a top transaction.
  ''' </summary>
  Public Function FilterDictionary(ByRef DatBas As Database) As SortedDictionary(Of String, List(Of ObjectId))
    '==== retorna key = "filter_name", value = list de ObjectId de las LayerTable
    FilterDictionary = New SortedDictionary(Of String, List(Of ObjectId))

    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction

    Dim LayFilTre As LayerFilterTree = DatBas.LayerFilters
    Dim LayFilCol As LayerFilterCollection = LayFilTre.Root.NestedFilters

    Dim LayTbl As LayerTable = Trn.GetObject(DatBas.LayerTableId, OpenMode.ForRead)

    For Each LayFil As LayerFilter In LayFilCol
      ' Group (id) filters and filters the program generates automatically are skipped. Only
      ' property filters evaluated through Filter are kept.
      If LayFil.IsIdFilter = False AndAlso LayFil.DynamicallyGenerated = False Then
        Dim TmpFil As New List(Of ObjectId)
        For Each LayIds As ObjectId In LayTbl
          Dim LayRes As LayerTableRecord = Trn.GetObject(LayIds, OpenMode.ForRead)
          If LayFil.Filter(LayRes) Then
            TmpFil.Add(LayIds)
          End If
        Next

        ' SortedDictionary.Add throws if two top-level filters share a name.
        FilterDictionary.Add(LayFil.Name, TmpFil)

      End If
    Next
  End Function

  '==========================================================
  '================ Layouts =================================
  '==========================================================

  Public Function LayoutDictionary(ByRef DatBas As Database) As Dictionary(Of String, ObjectId)
    '== usando un dictionary para almacenar datos no puede haber dos claves repetidas
    LayoutDictionary = New Dictionary(Of String, ObjectId)
    Dim BlkTbl As BlockTable
    Dim BlkTblRcd As BlockTableRecord
    BlkTbl = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
    For Each Blk_Id As ObjectId In BlkTbl
      BlkTblRcd = Blk_Id.GetObject(OpenMode.ForRead)
      If BlkTblRcd.IsLayout Then
        Dim Lay As Layout = BlkTblRcd.LayoutId.GetObject(OpenMode.ForRead)
        LayoutDictionary.Add(Lay.LayoutName, Lay.ObjectId)
      End If
    Next
  End Function

  ''' <summary>
  ''' Same walk as LayoutDictionary, returning only the names, in block-table order.
  ''' </summary>
  Public Function LayoutList(ByRef DatBas As Database) As List(Of String)
    '=== retorna el nombre de los layout del dibujo
    LayoutList = New List(Of String)
    Dim BlkTbl As BlockTable
    Dim BlkTblRcd As BlockTableRecord
    BlkTbl = DatBas.BlockTableId.GetObject(OpenMode.ForRead)
    For Each Blk_Id As ObjectId In BlkTbl
      BlkTblRcd = Blk_Id.GetObject(OpenMode.ForRead)
      If BlkTblRcd.IsLayout Then
        Dim Lay As Layout = BlkTblRcd.LayoutId.GetObject(OpenMode.ForRead)
        LayoutList.Add(Lay.LayoutName)
      End If
    Next
  End Function

  '==========================================================
  '================ Linetypes ===============================
  '==========================================================

  Public Function LtypeAdd(ByRef DatBas As Database, LtpNam As String) As ObjectId
    'Keep TopTransaction here
    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    Dim LtpTbl As LinetypeTable = DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)
    LtypeAdd = LtpTbl("Continuous")
    If IsValid(LtpNam) Then
      LtpNam = StripSpecial(LtpNam, "")
      If Not LtpTbl.Has(LtpNam) Then
        Try
          DatBas.LoadLineTypeFile(LtpNam, "ACAD.LIN")
        Catch ex As System.Exception

        End Try

      End If
      ' The table opened before the load is checked again because LoadLineTypeFile adds the record
      ' to the same table.
      If LtpTbl.Has(LtpNam) Then LtypeAdd = LtpTbl(LtpNam)
    End If
  End Function

  ''' <summary>
  ''' Creates a linetype named after the text in uppercase that repeats TxtStr inside its pattern,
  ''' with the original text kept as the comments. Returns False and changes nothing when that name
  ''' already exists. StyNam must name an existing text style, since its record is read without a
  ''' check.
  ''' </summary>
  Public Function LtypeAddText(ByRef DatBas As Database, TxtStr As String, Optional StyNam As String = "Standard") As Boolean
    'Add Text Linetype
    'Text styles used in linetypes are by default referenced to acad.shx
    'thus I had to create a new text style Standard for this linetype, otherwise the linetype is displayed in lines.
    LtypeAddText = False
    Dim LtpRec As LinetypeTableRecord
    Dim LtpTbl As LinetypeTable
    Dim LtpTblId As ObjectId = DatBas.LinetypeTableId
    LtpTbl = LtpTblId.GetObject(OpenMode.ForWrite)
    If Not LtpTbl.Has(TxtStr.ToUpper) Then
      LtpRec = New LinetypeTableRecord
      LtpRec.Name = TxtStr.ToUpper
      LtpRec.Comments = TxtStr
      ' Two dashes: element 0 is a 3-unit dash that also carries the text. Element 1 is a gap
      ' whose length grows with the text, 0.185 per character; "GAS" gives -0.555.
      LtpRec.NumDashes = 2
      LtpRec.SetDashLengthAt(0, 3)
      LtpRec.SetDashLengthAt(1, -0.185 * TxtStr.Length)
      LtpRec.SetTextAt(0, TxtStr)
      ' The text is drawn at 0.125 scale and shifted by (0.1, -0.03125) from the dash start.
      LtpRec.SetShapeScaleAt(0, 0.125)
      LtpTblId = DatBas.TextStyleTableId
      LtpTblId = CType(LtpTblId.GetObject(OpenMode.ForRead), TextStyleTable)(StyNam)
      Dim TxtStl As TextStyleTableRecord = LtpTblId.GetObject(OpenMode.ForRead)
      LtpRec.SetShapeStyleAt(0, TxtStl.ObjectId)
      LtpRec.SetShapeOffsetAt(0, New Vector2d(0.1, -0.03125))
      ' PatternLength is fixed at 0.625 whatever the dash and gap lengths add up to.
      LtpRec.PatternLength = 0.625
      LtpTbl.Add(LtpRec)
      ActTrn.AddNewlyCreatedDBObject(LtpRec, True)
      LtypeAddText = True
    End If
  End Function

  ''' <summary>
  ''' Linetype names mapped to their comments, sorted by name while built, then copied into a plain
  ''' Dictionary. Unlike BlockDictionary, lookups in the result are case-sensitive. Names containing
  ''' "|" (xref-dependent) are kept only when IncXrf is True.
  ''' </summary>
  Public Function LtypeDictionary(ByRef DatBas As Database, IncXrf As Boolean) As Dictionary(Of String, String)
    '=== retorna key = name,  Value = comments
    Dim ltsrt As New SortedDictionary(Of String, String)
    Dim LtpTbl As LinetypeTable
    Dim LtpTblId As ObjectId = DatBas.LinetypeTableId
    LtpTbl = LtpTblId.GetObject(OpenMode.ForRead)
    For Each LtpId As ObjectId In LtpTbl
      Dim LtpTblRcd As LinetypeTableRecord = LtpId.GetObject(OpenMode.ForRead, False)
      If IncXrf OrElse InStr(LtpTblRcd.Name, "|") = 0 Then ltsrt.Add(LtpTblRcd.Name, LtpTblRcd.Comments)
    Next
    Dim LtpDct As New Dictionary(Of String, String)
    For Each Lty As KeyValuePair(Of String, String) In ltsrt
      LtpDct.Add(Lty.Key, Lty.Value)
    Next
    Return LtpDct
  End Function

  ''' <summary>
  ''' Linetype names in table order, skipping erased records, with xref-dependent names containing
  ''' "|" dropped unless IncXrf is True.
  ''' </summary>
  Public Function LtypeList(ByRef DatBas As Database, IncXrf As Boolean) As List(Of String)
    'IncXef = True traer las Xref
    '=== retorna (nombre del tipo de linea) 
    LtypeList = New List(Of String)
    Dim LtpTbl As LinetypeTable
    Dim LtpTblId As ObjectId = DatBas.LinetypeTableId
    LtpTbl = LtpTblId.GetObject(OpenMode.ForRead)
    For Each LtpId As ObjectId In LtpTbl
      Dim LtpTblRcd As LinetypeTableRecord = LtpId.GetObject(OpenMode.ForRead, False)
      If LtpTblRcd.IsErased = False Then
        Dim AdiLst As Boolean = True
        If InStr(LtpTblRcd.Name, "|") > 0 And IncXrf = False Then AdiLst = False
        If AdiLst Then LtypeList.Add(LtpTblRcd.Name)
      End If
    Next
  End Function

  ''' <summary>
  ''' Erases one object unless it is already erased. The id must be valid, and a transaction must be
  ''' open for GetObject.
  ''' </summary>
  Public Sub ObjectErase(DatBas As Database, DelOid As ObjectId)
    If DelOid.IsErased = False Then DelOid.GetObject(OpenMode.ForWrite).Erase()
  End Sub

  ''' <summary>
  ''' List form of ObjectErase. Ids already erased are skipped, so duplicates in the list are erased
  ''' only once.
  ''' </summary>
  Public Sub ObjectErase(DatBas As Database, DelLst As List(Of ObjectId))
    For Each Oid As ObjectId In DelLst
      If Oid.IsErased = False Then Oid.GetObject(OpenMode.ForWrite).Erase()
    Next
  End Sub

  ''' <summary>
  ''' Walks the current space to its end and returns the last id seen, or ObjectId.Null when the
  ''' space is empty. Callers pass the result to NewObjectIds to find entities appended later.
  ''' </summary>
  Public Function LastObjectId(ByRef DatBas As Database) As ObjectId
    '=== retorna el ObjectID del ultimo objeto en el espacio actual
    LastObjectId = ObjectId.Null
    Dim BlkTblRcd As BlockTableRecord
    Dim BlkTblRcdId As ObjectId
    BlkTblRcdId = DatBas.CurrentSpaceId
    BlkTblRcd = BlkTblRcdId.GetObject(OpenMode.ForRead)
    For Each id As ObjectId In BlkTblRcd
      LastObjectId = id
    Next
  End Function

  ''' <summary>
  ''' Returns the ids in the current space that come after RefOid in enumeration order. Returns an
  ''' empty list when RefOid is not found, including when it is ObjectId.Null.
  ''' </summary>
  Public Function NewObjectIds(ByRef DatBas As Database, RefOid As ObjectId, Optional ExcTyp As List(Of String) = Nothing) As List(Of ObjectId)
    '=== retorna una lista de objectID a partir de un especifico
    '==== Opcionalmente podemos excluir de la lista objetos especificos
    NewObjectIds = New List(Of ObjectId)
    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    Dim BlkTblRcd As BlockTableRecord = Trn.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)
    Dim DupUse As Boolean = False
    For Each ObjId As ObjectId In BlkTblRcd
      ' DupUse turns True at RefOid itself, so RefOid is never included; only later entries are
      ' added.
      If DupUse Then
        If ExcTyp Is Nothing Then
          NewObjectIds.Add(ObjId)
        Else
          Dim ObjDwg = Trn.GetObject(ObjId, OpenMode.ForRead)
          ' Each ExcTyp entry is compared against the uppercased .NET type name after SplitLast.
          ' Entries must match that form exactly, and a match excludes the object.
          If ExcTyp.Contains(SplitLast(ObjDwg.GetType.ToString.ToUpper, "")) = False Then NewObjectIds.Add(ObjId)
        End If
      Else
        If ObjId.Equals(RefOid) Then DupUse = True
      End If
    Next
  End Function

  '==========================================================
  '================ Regapp ==================================
  '==========================================================

  Public Function HasAppId(ByRef DatBas As Database, AppStr As String) As Boolean
    'checks if the application name is registered in the database
    Dim RegAppTbl As RegAppTable
    RegAppTbl = DatBas.RegAppTableId.GetObject(OpenMode.ForRead)
    HasAppId = RegAppTbl.Has(AppStr)
  End Function

  ''' <summary>
  ''' Moves the given entities to the top of model space's draw order. Requires a top transaction,
  ''' and the ids must lie in model space.
  ''' </summary>
  Public Sub ModelFloat(DatBas As Database, OidLst As List(Of ObjectId))
    'ESTO HAY QUE HACERLO EN CONJUNTO CON REGEN SI NO NO ANDA
    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    Dim BlkTblRcd As BlockTableRecord = SymbolUtilityServices.GetBlockModelSpaceId(DatBas).GetObject(OpenMode.ForWrite)
    Dim DwdOrd As DrawOrderTable = Trn.GetObject(BlkTblRcd.DrawOrderTableId, OpenMode.ForWrite)
    DwdOrd.MoveToTop(OidLst.ToCollection)
  End Sub

  ''' <summary>
  ''' Id of the drawing's model space block record, found through SymbolUtilityServices rather than
  ''' the block table indexer.
  ''' </summary>
  Public Function ModelSpaceId(DatBas As Database) As ObjectId
    ModelSpaceId = SymbolUtilityServices.GetBlockModelSpaceId(DatBas)
  End Function

  ''' <summary>
  ''' Model space record opened in the requested mode; ForWrite is needed before appending entities
  ''' to it.
  ''' </summary>
  Public Function ModelSpace(DatBas As Database, OpnMod As OpenMode) As BlockTableRecord
    ModelSpace = SymbolUtilityServices.GetBlockModelSpaceId(DatBas).GetObject(OpnMod)
  End Function

  ''' <summary>
  ''' Returns the id of the registered application AppNam, creating the record when missing. Returns
  ''' ObjectId.Null when IsValid rejects the name. Requires a top transaction.
  ''' </summary>
  Public Function RegAppAdd(ByRef DatBas As Database, AppNam As String) As ObjectId
    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    RegAppAdd = ObjectId.Null
    If IsValid(AppNam) = True Then
      Dim RegAppTbl As RegAppTable = Trn.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
      If RegAppTbl.Has(AppNam) = False Then
        Dim RegAppTblRcd As New RegAppTableRecord
        RegAppTblRcd.Name = AppNam
        RegAppTbl.Add(RegAppTblRcd)
        Trn.AddNewlyCreatedDBObject(RegAppTblRcd, True)
        RegAppAdd = RegAppTblRcd.ObjectId
      Else
        RegAppAdd = RegAppTbl(AppNam)
      End If
    End If
  End Function

  ''' <summary>
  ''' Erases AppNam's registration only when nothing in the drawing still references it.
  ''' </summary>
  Public Sub RegAppDel(ByRef DatBas As Database, AppNam As String)
    '36 Remove all objects created with the command
    '37 Open the registered applications table for write
    '38 Search for the command, if one returns an ObjectID
    '39 Create a new ObjectIdCollection
    '40 Add the ObjectID for command to the collection
    '41 Purge the items in the collection from the database
    '42 For each item remaining in the collection
    '43 Open the item for write
    '44 Erase it

    Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
    If IsValid(AppNam) = True Then
      Dim RegAppTbl As RegAppTable = Trn.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
      If RegAppTbl.Has(AppNam) = True Then
        Dim ObjIdLst As New ObjectIdCollection
        ObjIdLst.Add(RegAppTbl(AppNam))
        ' Purge removes from the collection every id that is still referenced. Whatever remains is
        ' safe to erase, so a registration still in use is left in place.
        DatBas.Purge(ObjIdLst)
        For Each BjtId As ObjectId In ObjIdLst
          Dim RegApp As RegAppTableRecord = Trn.GetObject(BjtId, OpenMode.ForRead)
          RegApp.UpgradeOpen()
          RegApp.Erase()
        Next
      End If
    End If
  End Sub

  '==========================================================
  '================== Xrecord ===============================
  '==========================================================

  Public Function XRecordGet(ByRef DatBas As Database, DicNam As String, RecNam As String) As ResultBuffer
    '=== DEVUELVE LOS DATOS GRABADOS EN UN XRECORD FISICAMENTE,
    '==== CADA VEZ QUE LEVANTE EL DIBUJO
    '==== hay que llamarlo durante la inicialización de la aplicación
    XRecordGet = Nothing
    Dim NamDct As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
    If NamDct.Contains(DicNam) = True Then
      Dim TipDct As DBDictionary = NamDct.GetAt(DicNam).GetObject(OpenMode.ForRead)
      If TipDct.Contains(RecNam) = True Then
        Dim XRecord As Xrecord = TipDct.GetAt(RecNam).GetObject(OpenMode.ForRead)
        XRecordGet = XRecord.Data
      End If
    End If
  End Function

  ''' <summary>
  ''' Keys of every entry in the DicNam dictionary, or an empty list when that dictionary does not
  ''' exist.
  ''' </summary>
  Public Function XRecordKeys(ByRef DatBas As Database, DicNam As String) As List(Of String)
    XRecordKeys = New List(Of String)
    Dim NamDct As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
    If NamDct.Contains(DicNam) = True Then
      Dim TipDct As DBDictionary = NamDct.GetAt(DicNam).GetObject(OpenMode.ForRead)
      For Each XDidEnt As DBDictionaryEntry In TipDct
        XRecordKeys.Add(XDidEnt.Key)
      Next
    End If
  End Function

  ''' <summary>
  ''' Ensures both the DicNam dictionary and the RecNam Xrecord exist, creating each on demand, and
  ''' returns the Xrecord's id. Existing data in an Xrecord is left untouched. Invalid names return
  ''' ObjectId.Null.
  ''' </summary>
  Public Function XRecordMake(ByRef DatBas As Database, DicNam As String, RecNam As String) As ObjectId
    'Make an empty XRecord
    XRecordMake = ObjectId.Null
    If IsValid(DicNam) = True Then
      If IsValid(RecNam) = True Then
        Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim NamDct As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
        Dim TipDct As DBDictionary
        If NamDct.Contains(DicNam) = True Then
          TipDct = NamDct.GetAt(DicNam).GetObject(OpenMode.ForWrite)
        Else
          TipDct = New DBDictionary()
          NamDct.SetAt(DicNam, TipDct)
          ' The new sub-dictionary is added to the named objects dictionary before the transaction
          ' registers it, the same order used for the Xrecord below.
          Trn.AddNewlyCreatedDBObject(TipDct, True)
        End If
        Dim Xrecord As Xrecord
        If TipDct.Contains(RecNam) = True Then
          Xrecord = TipDct.GetAt(RecNam).GetObject(OpenMode.ForWrite)
        Else
          Xrecord = New Xrecord()
          TipDct.SetAt(RecNam, Xrecord)
          Trn.AddNewlyCreatedDBObject(Xrecord, True)
        End If
        XRecordMake = Xrecord.ObjectId
        Xrecord.Dispose()
      End If
    End If
  End Function

  ''' <summary>
  ''' Erases the whole DicNam dictionary, and with it every Xrecord it holds. Returns False when
  ''' DicNam does not exist.
  ''' </summary>
  Public Function XRecordPurge(ByRef DatBas As Database, DicNam As String) As Boolean
    XRecordPurge = False
    Dim NamDct As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
    If NamDct.Contains(DicNam) = True Then
      Dim TipDct As DBDictionary = NamDct.GetAt(DicNam).GetObject(OpenMode.ForWrite)
      TipDct.Erase()
      XRecordPurge = True
    End If
  End Function

  ''' <summary>
  ''' Renames an entry inside DicNam. Returns True only when OldNam exists and NewNam is free, so an
  ''' existing NewNam is never overwritten.
  ''' </summary>
  Public Function XRecordRename(ByRef DatBas As Database, DicNam As String, OldNam As String, NewNam As String) As Boolean
    XRecordRename = False
    Dim NamDct As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
    If NamDct.Contains(DicNam) = True Then
      Dim TipDct As DBDictionary = NamDct.GetAt(DicNam).GetObject(OpenMode.ForWrite)
      If TipDct.Contains(OldNam) = True AndAlso Not TipDct.Contains(NewNam) = True Then
        TipDct.SetName(OldNam, NewNam)
        XRecordRename = True
      End If
    End If
  End Function

  ''' <summary>
  ''' Writes ResBuf into Xrecord RecNam under DicNam, replacing any previous data. Missing
  ''' dictionary or record levels are created first. Invalid names return ObjectId.Null and write
  ''' nothing.
  ''' </summary>
  Public Function XRecordSet(ByRef DatBas As Database, DicNam As String, RecNam As String, ResBuf As ResultBuffer) As ObjectId
    'Set values data in Xrecord
    XRecordSet = ObjectId.Null
    If IsValid(DicNam) = True Then
      If IsValid(RecNam) = True Then
        Dim Trn As Transaction = DatBas.TransactionManager.TopTransaction
        Dim NamDct As DBDictionary = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
        Dim TipDct As DBDictionary
        If NamDct.Contains(DicNam) = True Then
          TipDct = NamDct.GetAt(DicNam).GetObject(OpenMode.ForWrite)
        Else
          TipDct = New DBDictionary()
          NamDct.SetAt(DicNam, TipDct)
          Trn.AddNewlyCreatedDBObject(TipDct, True)
        End If
        Dim Xrecord As Xrecord
        If TipDct.Contains(RecNam) = True Then
          Xrecord = TipDct.GetAt(RecNam).GetObject(OpenMode.ForWrite)
          Xrecord.Data = ResBuf
        Else
          Xrecord = New Xrecord()
          Xrecord.Data = ResBuf
          TipDct.SetAt(RecNam, Xrecord)
          Trn.AddNewlyCreatedDBObject(Xrecord, True)
        End If
        XRecordSet = Xrecord.ObjectId
        Xrecord.Dispose()
      End If
    End If
  End Function

  '==========================================================
  '================ TableStyle  =============================
  '==========================================================

  Public Function TableStyleAdd(ByRef DatBas As Database, StyNam As String) As TableStyle
    Dim TblIdi As ObjectId
    Dim TblDct As DBDictionary
    TblIdi = DatBas.TableStyleDictionaryId
    TblDct = TblIdi.GetObject(OpenMode.ForWrite)
    If Not TblDct.Contains(StyNam) Then
      Dim TblEnt As New TableStyle()
      TblDct.SetAt(StyNam, TblEnt)
      ActTrn.AddNewlyCreatedDBObject(TblEnt, True)
      TableStyleAdd = TblEnt
    Else
      Dim TblIdi2 As ObjectId = TblDct(StyNam)
      TableStyleAdd = TblIdi2.GetObject(OpenMode.ForWrite)
    End If
  End Function

  ''' <summary>
  ''' Maps uppercased table style names to their ids, skipping erased styles and, unless IncXrf is
  ''' True, xref-dependent names containing "|". Two names differing only in case would make Add
  ''' throw.
  ''' </summary>
  Public Function TableStyleDictionary(ByRef DatBas As Database, IncXrf As Boolean) As Dictionary(Of String, ObjectId)
    TableStyleDictionary = New Dictionary(Of String, ObjectId)
    Dim TblIdi As ObjectId
    Dim TblDct As DBDictionary
    TblIdi = DatBas.TableStyleDictionaryId
    TblDct = TblIdi.GetObject(OpenMode.ForRead)
    For Each TblEnt As DBDictionaryEntry In TblDct
      Dim TabLes As TableStyle = TblEnt.Value.GetObject(OpenMode.ForRead)
      If TabLes.IsErased = False Then
        Dim AdiLst As Boolean = True
        If InStr(TabLes.Name, "|") > 0 And IncXrf = False Then AdiLst = False
        If AdiLst Then TableStyleDictionary.Add(TabLes.Name.ToUpper, TabLes.ObjectId)
      End If
    Next
  End Function

  '==========================================================
  '================== TextStyles ============================
  '==========================================================

  Public Function StyleAdd(ByRef DatBas As Database, StyNam As String, FntNam As String, Optional FntBld As Boolean = False, Optional FntIta As Boolean = False) As ObjectId
    '==== Add text style
    StyleAdd = ObjectId.Null
    Dim TxtTbl As TextStyleTable = DatBas.TextStyleTableId.GetObject(OpenMode.ForWrite)
    If Not TxtTbl.Has(StyNam) Then
      Using TxtRcd As New TextStyleTableRecord()
        TxtRcd.Name = StyNam
        ' The compact spelling "TimesNewRoman" is mapped to the font's real family name before the
        ' descriptor is built.
        If FntNam = "TimesNewRoman" Then FntNam = "Times New Roman"
        ' The last two FontDescriptor arguments, character set and pitch-and-family, are both 0.
        TxtRcd.Font = New FontDescriptor(FntNam, FntBld, FntIta, 0, 0)
        TxtTbl.Add(TxtRcd)
        ActTrn.AddNewlyCreatedDBObject(TxtRcd, True)
        StyleAdd = TxtRcd.ObjectId
      End Using
    End If
  End Function

  ''' <summary>
  ''' Maps text style names to ids. Keys are stored uppercased, and lookups also ignore case through
  ''' OrdinalIgnoreCase. Erased records and shape-file entries are left out, and so are
  ''' xref-dependent names unless IncXrf is True.
  ''' </summary>
  Public Function StyleDictionary(ByRef DatBas As Database, Optional IncXrf As Boolean = False) As Dictionary(Of String, ObjectId)
    '=== retorna key = name, value = ObjectId
    StyleDictionary = New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
    Dim TxtTbl As TextStyleTable
    Dim TxtTblId As ObjectId = DatBas.TextStyleTableId
    TxtTbl = TxtTblId.GetObject(OpenMode.ForRead)
    For Each TxtId As ObjectId In TxtTbl
      Dim TxtTblRcd As TextStyleTableRecord = TxtId.GetObject(OpenMode.ForRead)
      If TxtTblRcd.IsErased = False AndAlso TxtTblRcd.IsShapeFile = False Then
        Dim AddLst As Boolean = True
        If InStr(TxtTblRcd.Name, "|") > 0 And IncXrf = False Then AddLst = False
        If AddLst Then StyleDictionary.Add(TxtTblRcd.Name.ToUpper, TxtId)
      End If
    Next
  End Function

  ''' <summary>
  ''' Same filter as StyleDictionary, returning only the uppercased names in table order.
  ''' </summary>
  Public Function StyleList(ByRef DatBas As Database, IncXrf As Boolean) As List(Of String)
    StyleList = New List(Of String)
    Dim TxtTbl As TextStyleTable
    Dim TxtTblId As ObjectId = DatBas.TextStyleTableId
    TxtTbl = TxtTblId.GetObject(OpenMode.ForRead)
    For Each TxtId As ObjectId In TxtTbl
      Dim TxtTblRcd As TextStyleTableRecord = TxtId.GetObject(OpenMode.ForRead)
      If TxtTblRcd.IsErased = False AndAlso TxtTblRcd.IsShapeFile = False Then
        Dim AddLst As Boolean = True
        If InStr(TxtTblRcd.Name, "|") > 0 And IncXrf = False Then AddLst = False
        If AddLst Then StyleList.Add(TxtTblRcd.Name.ToUpper)
      End If
    Next
  End Function

  '==========================================================
  '================== Views =================================
  '==========================================================

  Public Function ViewList(ByRef DatBas As Database) As List(Of String)
    '=== retorna nombre de las Views de la ViewTable
    ViewList = New List(Of String)
    Dim VueTbl As ViewTable
    Dim VueTblId As ObjectId = DatBas.ViewTableId
    VueTbl = VueTblId.GetObject(OpenMode.ForRead)
    For Each VueId As ObjectId In VueTbl
      Using VueTblRcd As ViewTableRecord = VueId.GetObject(OpenMode.ForRead)
        ViewList.Add(VueTblRcd.Name)
      End Using
    Next
  End Function

  ''' <summary>
  ''' Returns the first view whose name matches VueNam regardless of case, opened for read, or
  ''' Nothing when none matches.
  ''' </summary>
  Public Function ViewByName(ByRef DatBas As Database, VueNam As String) As ViewTableRecord
    '=== Retorna la ViewTableRecord cuyo Name es igual que la que pasamos como parametro
    '=== el TableRecord queda a cargo de la transaccion activa
    Dim VueTblRcd As ViewTableRecord = Nothing
    Dim VueTbl As ViewTable
    Dim VueTblId As ObjectId = DatBas.ViewTableId
    VueTbl = VueTblId.GetObject(OpenMode.ForRead)
    For Each VueId As ObjectId In VueTbl
      Dim VueRcd As ViewTableRecord = VueId.GetObject(OpenMode.ForRead)
      If VueRcd.Name.ToUpper = VueNam.ToUpper Then
        VueTblRcd = VueRcd
        Exit For
      End If
    Next
    Return VueTblRcd
  End Function

  ''' <summary>
  ''' Filters the block table of the active drawing, not of any Database argument. Layout records
  ''' are always dropped. The ElseIf chain stops at the first exclusion, e.g. a non-dynamic "*U12"
  ''' is dropped by the "*" rule. Names starting "*T" are dropped even when the record is a dynamic
  ''' block. With AttReq, a block without attribute definitions is dropped, e.g. a plain "DOOR"
  ''' block.
  ''' </summary>
  Private Function ValidBlocks(IncXrf As Boolean, Optional AttReq As Boolean = False) As List(Of ObjectId)
    'Excede a la versión anterior colocada en SupEdbclok
    '=== IncXrf = booleano que representa si se incluyen los XREF
    '=== AttReq = booleano que representa si se requieren atributos
    '==== retorna una lista de objectID de los block
    ValidBlocks = New List(Of ObjectId)
    Dim BlkTbl As BlockTable
    Dim BlkTblId As ObjectId = ActDbs.BlockTableId
    BlkTbl = BlkTblId.GetObject(OpenMode.ForRead)
    For Each BlkIdx As ObjectId In BlkTbl
      '==== excluyendo los siguientes Bloques                   
      Dim BlkRcd As BlockTableRecord = BlkIdx.GetObject(OpenMode.ForRead)
      If Not BlkRcd.IsLayout Then
        Dim FtroBlk As Boolean = True
        If BlkRcd.Name.ToUpper = "ADCADD_ZZ" Then
          FtroBlk = False
        ElseIf BlkRcd.Name.StartsWith("$") Then '==================== excluye los Bloques que comienza con $
          FtroBlk = False
        ElseIf BlkRcd.Name.StartsWith("A$C") Then '============================ excluye los Bloques que comienza con "A$C"
          FtroBlk = False
        ElseIf BlkRcd.Name.StartsWith("*T") Then
          FtroBlk = False
        ElseIf BlkRcd.Name.StartsWith("*") AndAlso Not BlkRcd.IsDynamicBlock Then
          FtroBlk = False
          ' ============================ excluye los Bloques que viene de la referencia de Xref "IncXrf"
        ElseIf Not IncXrf AndAlso BlkRcd.IsFromExternalReference Then
          FtroBlk = False
        ElseIf Not IncXrf AndAlso BlkRcd.IsFromOverlayReference Then
          FtroBlk = False
        ElseIf AttReq AndAlso BlkRcd.HasAttributeDefinitions = False Then
          FtroBlk = False
        End If
        If FtroBlk Then
          ValidBlocks.Add(BlkIdx)
        End If
      End If
    Next
  End Function

  '============================ Enumerations =============================
  Enum PurgeLevel
    ''' <summary>
    ''' Members start at 1, so an uninitialized PurgeLevel value of 0 matches none of them.
    ''' </summary>
    Standard = 1
    Moderate = 2
    Aggressive = 3
  End Enum

End Module
