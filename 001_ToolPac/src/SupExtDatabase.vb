Imports System.IO
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime


''' <summary>
''' Most members open objects through ObjectId.GetObject or TopTransaction, so a transaction must
''' already be running on the database. Only DimStyleList and ZoomExtents start their own.
''' </summary>
Public Module SupExtDatabase

    Public Enum PurgeLevel
        Standard = 1
        Moderate = 2
        Aggressive = 3
    End Enum

    ''' <summary>
    ''' Throws when no document is open, because MdiActiveDocument is then Nothing.
    ''' </summary>
    Public Function ActDbs() As Database
        Return Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ''' <summary>
    ''' Returns ObjectId.Null, not the existing id, when a block with that name is already present.
    ''' </summary>
    Public Function BlockAdd(ByRef DatBas As Database, ByVal BlkNam As String) _
        As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '   Add a new block with no geometry.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   blk_nam As String       : Name (and comment) of block to insert
        '
        'RETURNS
        '   As ObjectId             : ObjectId of the newly created block
        '
        '**************************************************************************

        Dim OID_Rtn As ObjectId = ObjectId.Null

        ' Identify the block table.
        Dim DBT_Blk As Transaction = DatBas.TransactionManager.TopTransaction
        Dim BLT_Tbl As BlockTable = _
            DatBas.BlockTableId.GetObject(OpenMode.ForWrite)

        ' Test whether the named block already exists.
        If Not BLT_Tbl.Has(BlkNam) Then

            ' Create a new block with the specified name.
            Dim BLK_Rec As New BlockTableRecord

            ' Assign a name (and comment) to the block record.
            BLK_Rec.Name = BlkNam

            ' Add the block to block table and to this transaction.
            BLT_Tbl.Add(BLK_Rec)
            ' The record joins the caller's top transaction, so it is kept or dropped with that
            ' transaction.
            DBT_Blk.AddNewlyCreatedDBObject(BLK_Rec, True)

            ' Capture the ObjectId of the newly created block to the return value.
            OID_Rtn = BLK_Rec.ObjectId

        End If

        ' Return the search result.
        Return OID_Rtn

    End Function

    ''' <summary>
    ''' Each call adds another anonymous block. The record is returned in the caller's transaction,
    ''' ready for entities to be appended.
    ''' </summary>
    Public Function BlockAddAnon(ByRef DatBas As Database) As BlockTableRecord

        '**************************************************************************
        '
        'DESCRIPTION
        '   Add a new anonymous block with no geometry.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : this database
        '
        'RETURNS
        '   As BlockTableRecord         : the newly created block record
        '
        '**************************************************************************

        ' Identify the block table.
        Dim DBT_Blk As Transaction = DatBas.TransactionManager.TopTransaction
        Dim BLT_Tbl As BlockTable = _
            DatBas.BlockTableId.GetObject(OpenMode.ForWrite)

        ' Create a new block.
        Dim BLK_Rec As New BlockTableRecord

        ' Assign to the new block a special internal block name 
        ' (created by the leading asterisk) so that it's name will 
        ' be automatically assigned.
        BLK_Rec.Name = "*U"

        ' Add the block to block table and to the transaction.
        BLT_Tbl.Add(BLK_Rec)
        DBT_Blk.AddNewlyCreatedDBObject(BLK_Rec, True)

        ' Return the new anonymous block record.
        Return BLK_Rec

    End Function

    ''' <summary>
    ''' Returns one upper-cased tag per attribute definition in the block's enumeration order, so
    ''' repeated tags appear more than once.
    ''' </summary>
    Public Function BlockAttrTags(ByRef DatBas As Database,
                                  ByVal SrcBlk As String) As List(Of String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Get the list of tags for a specified block.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : this database
        '   src_blk As String           : the name of the block
        '
        'RETURNS
        '   As List(Of String)          : a list variable to receive the tags
        '
        '**************************************************************************

        ' Define the return object.
        Dim STR_Lst As New List(Of String)

        ' Identify the block table.
        Dim BLT_Tbl As BlockTable = _
            DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        ' The indexer is used without Has, so SrcBlk must name an existing block.
        Dim BLK_Oid As ObjectId = _
            BLT_Tbl(SrcBlk)

        ' Open the block with the specified name.
        Dim BLK_Rec As BlockTableRecord = _
            BLK_Oid.GetObject(OpenMode.ForRead)

        ' Collect the tags of each attribute in this block.
        ' Loop over the block table record entities ...
        For Each ETT_Oid As ObjectId In BLK_Rec
            Dim ETT_Obj As Entity = _
                ETT_Oid.GetObject(OpenMode.ForRead)

            ' Identify an attribute def within the entity collection.
            If TypeOf ETT_Obj Is AttributeDefinition Then

                ' Load a variable with the instance of the AttributeDefinition object.
                Dim ATT_Def As AttributeDefinition = _
                    ETT_Obj

                ' Add the tag string to the list.
                STR_Lst.Add(ATT_Def.Tag.ToUpper)

            End If
        Next

        ' Return the list of tags.
        Return STR_Lst

    End Function

    ''' <summary>
    ''' Needs a transaction started by the caller. False means nothing was renamed, either because
    ''' no erased record existed or because every rename failed.
    ''' </summary>
    Public Function BlockAudit(ByRef DatBas As Database) As Boolean

        '**************************************************************************
        '
        'DESCRIPTION
        '   Generate unique block names for all erased blocks.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : this database
        '
        'RETURNS
        '   As Boolean                  : success indicator
        '
        '**************************************************************************

        Dim BOL_Chg As Boolean = False

        Dim BLK_Oid As ObjectId
        Dim BLT_Tbl As BlockTable = DatBas.BlockTableId.GetObject(OpenMode.ForWrite, True, True)
        Dim BLK_Rec As BlockTableRecord
        ' IncludingErased is needed because the plain table enumeration leaves erased records out.
        For Each BLK_Oid In BLT_Tbl.IncludingErased
            ' Only erased records are renamed, and live blocks keep their names. The openErased
            ' flags on both GetObject calls are what allow these objects to be opened.
            If BLK_Oid.IsErased And Not BLK_Oid.IsNull AndAlso BLK_Oid.IsValid Then

                Try
                    BLK_Rec = BLK_Oid.GetObject(OpenMode.ForWrite, True, True)

                    ' Generate a new name that is guaranteed to be unique.
                    BLK_Rec.Name = SupExtDateTime.DateTimeKey(Nothing)
                    ' The result is True once any record has been renamed. A failure on one record
                    ' is written through SupExtEditor.EchoString and the loop goes on.
                    BOL_Chg = True

                Catch SysExc As System.Exception

                    ' Report the error.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                            SysExc.ToString, True)

                End Try

            End If

        Next

        Return BOL_Chg

    End Function

    ''' <summary>
    ''' Names come from ValidBlocks, which reads the active document's block table.
    ''' </summary>
    Public Function BlockList(ByRef DatBas As Database, ByVal IncXrf As Boolean,
                              Optional ByVal AttReq As Boolean = False) As List(Of String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Extract the list of valid blocks in the drawing database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : this database
        '   inc_xrf As Boolean          : include xref blocks
        '   att_req As Boolean          : include only blocks with attributes
        '
        'RETURNS
        '   As List(Of String)          : a list variable to receive the block names
        '
        '**************************************************************************

        ' Define the return object.
        Dim STR_Lst As New List(Of String)

        ' Get the list of valid blocks.
        Dim BID_Lst As List(Of ObjectId) = _
            ValidBlocks(IncXrf, AttReq, DatBas)

        ' Loop over the list of block record ObjectIds.
        For Each BLT_Oid As ObjectId In BID_Lst
            Dim BLT_Rec As BlockTableRecord = _
                BLT_Oid.GetObject(OpenMode.ForRead)

            ' Add this block name to the list.
            STR_Lst.Add(BLT_Rec.Name)

        Next

        ' Return the list of blocks in this drawing database.
        Return STR_Lst

    End Function

    ''' <summary>
    ''' The result is filled in sorted order, its lookups ignore case, and each value is the block's
    ''' Comments.
    ''' </summary>
    Public Function BlockDictionary(ByRef DatBas As Database, ByVal IncXrf As Boolean,
                                    Optional ByVal AttReq As Boolean = False) As Dictionary(Of String, String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Extract the dictionary of valid blocks and comments in the drawing database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : this database
        '   inc_xrf As Boolean          : include xref blocks
        '   att_req As Boolean          : include only blocks with attributes
        '
        'RETURNS
        '   As Dictionary(Of String, String)    : a list variable to receive the block dictionary
        '
        '**************************************************************************

        ' Define the intermediate object.
        Dim DCT_Srt As New SortedDictionary(Of String, String)

        ' Get the list of valid blocks.
        Dim BID_Lst As List(Of ObjectId) = _
            ValidBlocks(IncXrf, AttReq, DatBas)

        ' Loop over the list of block record ObjectIds.
        For Each BLK_Oid As ObjectId In BID_Lst
            Dim BLK_Rec As BlockTableRecord = _
                BLK_Oid.GetObject(OpenMode.ForRead)

            ' Add this block name to the dictionary.
            DCT_Srt.Add(BLK_Rec.Name, BLK_Rec.Comments)

        Next

        ' Transfer the content of the sorted dictionary to the unsorted dictionary.
        Dim DCT_Rtn As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each PAR_Itm As KeyValuePair(Of String, String) In DCT_Srt
            ' Keys were unique in the SortedDictionary, which compares case-sensitively. Two names
            ' differing only in case would make this Add throw.
            DCT_Rtn.Add(PAR_Itm.Key, PAR_Itm.Value)
        Next

        ' Return the list of blocks in this drawing database.
        Return DCT_Rtn

    End Function

    Public Function BlockLoad(ByRef DatBas As Database,
                              ByVal SrcFil As String, ByVal BlkNam As String) As Boolean

        '**************************************************************************
        '
        'DESCRIPTION
        '   Load the specified DWG file as a block into this drawing.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   src_fil As String       : path\filename of the block source .dwg or .dxf file
        '   blk_nam As String       : the name to give the block in this drawing
        '
        'RETURNS
        '   As Boolean              : success indicator
        '
        '**************************************************************************

        Dim BOL_Rtn As Boolean = False

        ' Identify a temporary source database.
        Using TmpDbs As New Database(False, True)

            ' Read the dwg file into the temporary database.
            If Path.GetExtension(SrcFil).ToUpper = ".DWG" Then
                ' The extension test ignores case, and FileShare.Read lets other processes read
                ' the file while it is open here.
                TmpDbs.ReadDwgFile(SrcFil, _
                                   System.IO.FileShare.Read, True, "")

                ' Or read the dxf file into the temporary database.
            ElseIf Path.GetExtension(SrcFil).ToUpper = ".DXF" Then
                Dim BOL_Log As Boolean

                ' Handle the log file name.
                Dim LogFil As String = SrcFil & ".log"

                ' Load a boolean to flag the existence of a log file.
                BOL_Log = File.Exists(LogFil)

                ' The log goes next to the source as SrcFil & ".log", so "part.dxf" logs to
                ' "part.dxf.log".
                TmpDbs.DxfIn(SrcFil, LogFil)

                ' Delete the log file if it didn't exist before and 
                ' if it is empty.
                If Not (BOL_Log) And FileLen(LogFil) = 0 Then
                    File.Delete(LogFil)
                End If

            End If

            ' Insert the model space into the current drawing as a 
            ' new block with the specified name.
            Dim BLK_Oid As ObjectId = _
                DatBas.Insert(BlkNam, TmpDbs, False)

            ' Update the return value.
            BOL_Rtn = True

        End Using

        ' Return the status boolean.
        Return BOL_Rtn

    End Function

    Public Function BlockRecByName(ByRef DatBas As Database,
                                   ByVal BlkNam As String, ByVal OpnMod As OpenMode) _
                               As BlockTableRecord

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return a BlockTableRecord corresponding to a specified block name.
        '
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   blk_nam As String       : the block name string
        '   opn_mod As OpenMode     : indicate ForRead or Forwrite
        '
        'RETURNS
        '   As BlockTableRecord     : the associated BlockTableRecord
        '                             (or nothing if not found)
        '
        '**************************************************************************

        Dim BLK_Rtn As BlockTableRecord = Nothing

        ' Identify the specified block.
        Dim BLT_Tbl As BlockTable = _
            DatBas.BlockTableId.GetObject(OpenMode.ForRead)

        ' Has is tried first. The loop below is a fallback that compares the names upper-cased.
        If BLT_Tbl.Has(BlkNam) Then
            BLK_Rtn = BLT_Tbl(BlkNam).GetObject(OpnMod)

        Else

            ' Loop over the block table records.
            For Each BLT_Oid As ObjectId In BLT_Tbl
                Dim BLT_Rec As BlockTableRecord = _
                    BLT_Oid.GetObject(OpenMode.ForRead)

                ' Test whether the record has the name of interest.
                If BLT_Rec.Name.ToUpper = BlkNam.ToUpper Then
                    BLK_Rtn = BLT_Rec
                    Exit For
                End If

            Next

        End If

        ' Return the BlockTableRecord found.
        Return BLK_Rtn

    End Function

	''' <summary>
	''' Reads the active document's database inside its own transaction, which ends without Commit.
	''' Nothing is opened for write, so nothing is lost.
	''' </summary>
	Public Function DimStyleList(ByVal IncXrf As Boolean) As List(Of String)

		'**************************************************************************
		'
		'DESCRIPTION
		'   Get the list of dimension style names in the drawing database.
		'   
		'ARGUMENTS
		'   inc_xrf As Boolean      : include xrefs in the search
		'
		'RETURNS
		'   As List(Of String)      : a list variable to receive the name strings
		'
		'**************************************************************************

        ' Define the return object.
        Dim STR_Lst As New List(Of String)

        ' Identify the current drawing document.
        Dim DatBas As Database = Application.DocumentManager.MdiActiveDocument.Database

		' Create a transaction.
		Using DBT_Var As Transaction = DatBas.TransactionManager.StartTransaction

			' Identify the dimension style table.
			Dim DST_Tbl As DimStyleTable = _
				DatBas.DimStyleTableId.GetObject(OpenMode.ForRead, False)
			Dim DST_Oid As ObjectId

			' Loop over the dimension styles.
			For Each DST_Oid In DST_Tbl
				Dim DST_Rec As DimStyleTableRecord = _
					DBT_Var.GetObject(DST_Oid, OpenMode.ForRead)

				' IsDependent marks styles that come from an xref.
				If IncXrf = False Then
					' Skip this style if it belongs to a Xref.
					If DST_Rec.IsDependent = False Then
						STR_Lst.Add(DST_Rec.Name)
					End If
				Else
					STR_Lst.Add(DST_Rec.Name)
				End If

			Next
		End Using

		' Return the list.
		Return STR_Lst

	End Function

	''' <summary>
	''' Needs an open document and a transaction started by the caller. The system variable is
	''' changed and restored as a side effect.
	''' </summary>
	Public Function DimArrowObjectId(ByVal ArrNam As String, ByVal NewNam As String) As ObjectId

		'**************************************************************************
		'
		'DESCRIPTION
		'	return the object id of the arrow head block with the new name
		'
		'ARGUMENTS
		'	arr_nam	As String	: the arrow system variable name
		'	new_nam	As String	: the arrow block name
		'
		'RETURNS
		'	As ObjectId			: the ObjectId of the arrow block
		'
		'**************************************************************************

		Dim ArrOld As String

		' Define the default return value.
		Dim OID_Rtn As ObjectId = ObjectId.Null

		' Capture the current arrow setting.
		ArrOld = CStr(Application.GetSystemVariable(ArrNam))
		' A current value that fails SupExtStrings.IsValid is restored as "." instead.
		ArrOld = CStr(IIf(SupExtStrings.IsValid(ArrOld), ArrOld, "."))

		' Set the new arrow so that its block is created, then restore the old one.
		Application.SetSystemVariable(ArrNam, NewNam)
		Application.SetSystemVariable(ArrNam, ArrOld)


		' The block is looked up in the active document's database, where NewNam must now exist.
		' GetObject here uses the caller's transaction.
		OID_Rtn = CType(ActDbs().BlockTableId.GetObject(OpenMode.ForRead), BlockTable)(NewNam)
		' Return.
		Return OID_Rtn

	End Function

    ''' <summary>
    ''' Needs a transaction started by the caller, because the dictionary is opened through
    ''' GetObject.
    ''' </summary>
    Public Function HasImage(ByVal DatBas As Database, ByVal ImgNam As String) As Boolean

        '**************************************************************************
        '
        'DESCRIPTION
        '   Test whether the drawing contains an image definition with a specific file name.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : the database involved
        '   img_nam As String       : the image file name
        '
        'RETURNS
        '   As Boolean              : the existence indicator 
        '
        '**************************************************************************

        Dim BOL_Has As Boolean = False

        Dim OID_Dct As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
        ' A drawing with no image dictionary gives a null id here, and the result is False.
        If OID_Dct.IsValid Then
            Dim DBT_Dct As DBDictionary = OID_Dct.GetObject(OpenMode.ForWrite)
            For Each DCT_Ent As DBDictionaryEntry In DBT_Dct
                ' ImageLoad writes keys as upper-case base names without extension, so ImgNam
                ' matches only when it is given without folder or extension. The compare itself
                ' ignores case.
                If DCT_Ent.Key.ToUpper = ImgNam.ToUpper Then
                    BOL_Has = True
                    Exit For
                End If
            Next
        End If

        Return BOL_Has

    End Function

    ''' <summary>
    ''' Needs a transaction started by the caller. The definition found under the key is returned;
    ''' otherwise a new one is created, loaded and registered.
    ''' </summary>
    Public Function ImageLoad(ByVal DatBas As Database, ByVal ImgFil As String) As RasterImageDef

        '**************************************************************************
        '
        'DESCRIPTION
        '   Loads an image file as an image definition and adds a reference to
        '   the image definition to the NOD.
        '   
        '   If not already loaded, caches the image file as the root of an image reference.
        '
        'ARGUMENTS
        '   dat_bas As Database         : the database involved
        '   img_fil As String           : the path\filename of the image file to load
        '
        'RETURNS
        '   As RasterImageDef           : the loaded image definition
        '
        '**************************************************************************

        Dim TRN_Cur As Transaction = _
            DatBas.TransactionManager.TopTransaction

        ' Identify the NOD and the image dictionary.
        Dim OID_Dct As ObjectId = RasterImageDef.GetImageDictionary(DatBas)
        ' The image dictionary is created on first use.
        If OID_Dct.IsNull Then

            ' Create an image dictionary.
            OID_Dct = RasterImageDef.CreateImageDictionary(DatBas)
        End If
        Dim DBT_Dct As DBDictionary = OID_Dct.GetObject(OpenMode.ForWrite)

        ' Look for the file in the dictionary.
        Dim STR_Img As String = UCase(IO.Path.GetFileNameWithoutExtension(ImgFil))
        Dim DEF_Img As RasterImageDef = Nothing
        Dim OID_Def As ObjectId = ObjectId.Null
        ' A match on the key alone returns the existing definition as it is. A file with the same
        ' base name from another folder, or with another extension, reuses the first definition
        ' and its source path.
        If DBT_Dct.Contains(STR_Img) Then
            OID_Def = DBT_Dct.GetAt(STR_Img)
            DEF_Img = OID_Def.GetObject(OpenMode.ForWrite)
            Return DEF_Img
        End If

        ' Create an image definition.
        DEF_Img = New RasterImageDef

        ' Assign the file name to the image definition and load into memory.
        DEF_Img.SourceFileName = ImgFil

        ' Add the image definition to the image dictionary.
        OID_Def = DBT_Dct.SetAt(STR_Img, DEF_Img)

        ' Load the image into memory.
        DEF_Img.Load()

        ' The definition joins the caller's transaction after SetAt and Load, so an abort of that
        ' transaction drops it again.
        TRN_Cur.AddNewlyCreatedDBObject(DEF_Img, True)

        ' Return the image definition.
        Return DEF_Img

    End Function

    Public Function LayerAdd(ByRef DatBas As Database,
                             ByVal LayNam As String, Optional ByVal LayCol As Integer = -1) As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '   Add a new layer to the drawing database's layer table.
        '   
        '   Note that Bricscad and ACad use layer name 0 where BPlus and ZwCad use 0.
        '
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   lay_nam As String       : name of the layer to be added
        '   lay_col As Integer      : ACI color index
        '
        'RETURNS
        '   As ObjectId             : the ObjectId of the new layer
        '
        '**************************************************************************

        ' Define a default result.
        Dim OID_Rtn As ObjectId = DatBas.LayerZero

        ' Enforce a valid layer name.
        If Not String.IsNullOrEmpty(LayNam) Then

            ' Identify the layer table.
            Dim LAY_Tbl As LayerTable = _
                DatBas.LayerTableId.GetObject(OpenMode.ForRead)
            Dim OID_Lay As ObjectId

            ' First, test whether the layer already exists.
            For Each OID_Lay In LAY_Tbl
                Dim LAY_Rec As LayerTableRecord = _
                    OID_Lay.GetObject(OpenMode.ForRead)

                ' Names are compared upper-cased, so "walls" finds an existing "WALLS".
                If LAY_Rec.Name.ToUpper = LayNam.ToUpper Then

                    ' Upate the result value.
                    OID_Rtn = OID_Lay
                    Exit For

                End If

            Next

            ' Add the layer and assign the color index.
            If OID_Rtn = DatBas.LayerZero Then
                ' This block is reached for a new name and also for layer 0 itself, because the
                ' marker equals LayerZero. Adding an existing name or an invalid one throws, and
                ' the Catch then leaves LayerZero as the result.
                Try
                    ' With the second argument False, a name containing "|" is rejected as well,
                    ' so such names fall back to layer 0.
                    Teigha.DatabaseServices.SymbolUtilityServices.ValidateSymbolName(LayNam, False)

                    Using LayRec As New LayerTableRecord
                        LayRec.Name = LayNam

                        ' The table was opened ForRead for the scan and must be writable before
                        ' Add.
                        LAY_Tbl.UpgradeOpen()
                        LAY_Tbl.Add(LayRec)
                        DatBas.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(LayRec, True)

                        ' The default -1 leaves the new layer's default color, and other values
                        ' are taken as an ACI index through CShort. A layer that already exists is
                        ' returned with its color unchanged.
                        If LayCol > -1 Then
                            LayRec.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CShort(LayCol))
                        End If
                        OID_Rtn = LayRec.ObjectId
                    End Using
                Catch ex As System.Exception

                End Try
            End If
        End If

        Return OID_Rtn

    End Function

    Public Function LayerList(ByRef DatBas As Database, ByVal IncXrf As Boolean) As List(Of String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Get the list of layer names in the database.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   inc_xrf As Boolean      : include xrefs in the search
        '
        'RETURNS
        '   As List(Of String)      : a list variable to receive the layer names
        '
        '**************************************************************************

        Dim Keep As Boolean = False

        ' Identify the layer table.
        Dim LAY_Tbl As LayerTable = _
            DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        Dim LID_Lay As ObjectId

        ' Define the return object.
        Dim STR_Lst As New List(Of String)

        ' Loop over the layers.
        For Each LID_Lay In LAY_Tbl
            Dim LAY_Rec As LayerTableRecord = _
                LID_Lay.GetObject(OpenMode.ForRead)

            ' Indicate that this layer passes the test criteria.
            Keep = True

            ' A "|" in the name marks a symbol that depends on an xref, as in "SITE|WALLS". These
            ' are dropped unless IncXrf is True.
            If InStr(LAY_Rec.Name, "|") > 0 And IncXrf = False Then
                Keep = False
            End If

            ' Add the layer name to the list.
            If Keep = True Then

                ' Add this layer name to the return list.
                STR_Lst.Add(LAY_Rec.Name)

            End If

        Next

        ' Return the list of layers in this drawing database.
        Return STR_Lst

    End Function

    ''' <summary>
    ''' Keys are ObjectIds and cannot repeat. Every layer is included, xref-dependent ones too.
    ''' </summary>
    Public Function LayerNameDictionary(ByRef DatBas As Database) As Dictionary(Of ObjectId, String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Get a dictionary containing the complete list of layer names in the database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : This database
        '
        'RETURNS
        '   As List(Of ObjectId, String): a list variable to receive the layer name dictionary
        '
        '**************************************************************************

        ' Define the return object.
        Dim LAY_Dct As New Dictionary(Of ObjectId, String)

        ' Identify the layer table.
        Dim LAY_Tbl As LayerTable = _
            DatBas.LayerTableId.GetObject(OpenMode.ForRead)
        Dim LID_Lay As ObjectId

        ' Loop over the layers.
        For Each LID_Lay In LAY_Tbl
            Dim LAY_Rec As LayerTableRecord = _
                LID_Lay.GetObject(OpenMode.ForRead)

            ' Add this layer name to the return list.
            LAY_Dct.Add(LAY_Rec.ObjectId, LAY_Rec.Name)

        Next

        ' Return the list of layers in this drawing database.
        Return LAY_Dct

    End Function

    Public Function LayerVisDictionary(ByRef DatBas As Database,
                                       Optional ByVal RefUse As Boolean = False) As SortedDictionary(Of String, Boolean)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return a dictionary of layer names and employment/visability statuses.
        '   
        '   It is possible that Bricscad has a bug which prevents proper execution 
        '   of Regen and RegenAll if any layers are turned on which are not in used 
        '   and which are also defined in the drawing as contained within Xrefs. 
        '   Therefore extent values may be erroneously set to -infinity and +infinity
        '   without a regen successfully taking place. This error has been 
        '   observed on occasion, particularly when XrefMerge has been used 
        '   with an xref which defines layers which are not otherwise present in the drawing. 
        '   The program xref_detatch_all_xref_layers uses the layer visability 
        '   dictionary to turn off all of the layers thus avoiding the error. 
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '   
        'RETURNS
        '   As Dictionary           : the layer visability dictionary
        '
        '**************************************************************************

        Dim BOL_Tmp As Boolean

        ' Define the return object.
        Dim LAY_Dct As New SortedDictionary(Of String, Boolean)

        ' Identify the layer table.
        Dim LAY_Tbl As LayerTable = _
            DatBas.LayerTableId.GetObject(OpenMode.ForRead)

        ' GenerateUsageData needs the table open for write, hence UpgradeOpen, and it is what
        ' fills IsUsed. Without RefUse, IsUsed keeps whatever state it last had.
        If RefUse Then
            LAY_Tbl.UpgradeOpen()

            ' This method will mark each symbol as being in use or not in use.
            ' It is used by tools such as the LAYER PURGE dialog.
            LAY_Tbl.GenerateUsageData()
        End If

        ' Loop over the layers.
        Dim LID_Lay As ObjectId
        For Each LID_Lay In LAY_Tbl
            Dim LAY_Rec As LayerTableRecord = _
                LID_Lay.GetObject(OpenMode.ForRead)

            ' Add this layer name to the return list.
            BOL_Tmp = If(LAY_Rec.IsUsed AndAlso Not LAY_Rec.IsFrozen AndAlso Not LAY_Rec.IsOff, True, False)
            LAY_Dct.Add(LAY_Rec.Name, BOL_Tmp)

        Next

        ' Return the list of layers in this drawing database.
        Return LAY_Dct

    End Function

    Public Function FilterDictionary(ByRef DatBas As Database) As SortedDictionary(Of String, List(Of ObjectId))

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return a sorted dictionary of filters and layers belonging to each.
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '   
        'RETURNS
        '   As Dictionary           : the layer filter dictionary
        '
        '**************************************************************************

        ' Define the return variable.
        Dim SRT_Dct As New SortedDictionary(Of String, List(Of ObjectId))

        ' Identify the top transaction.
        Dim TRN_Top As Transaction = _
            DatBas.TransactionManager.TopTransaction

        ' Identify the layer filter tree.
        Dim LFT_Flt As Teigha.LayerManager.LayerFilterTree = DatBas.LayerFilters
        Dim LFC_Flt As Teigha.LayerManager.LayerFilterCollection = LFT_Flt.Root.NestedFilters

        ' Identify the layer table.
        Dim LAY_Tbl As LayerTable = _
            TRN_Top.GetObject(DatBas.LayerTableId, OpenMode.ForRead)

        ' Loop over the layer filters.
        Dim LFL_Flt As Teigha.LayerManager.LayerFilter
        For Each LFL_Flt In LFC_Flt

            ' Does this filter meet the selection criteria?
            If LFL_Flt.IsIdFilter = False AndAlso LFL_Flt.DynamicallyGenerated = False Then

                ' Load a list variable to receive the filter content and sort criteria.
                Dim DAT_Lst As New List(Of ObjectId)

                ' Loop over the layers in the database.
                Dim LAY_Oid As ObjectId
                ' Every layer is tested against each kept filter, so the cost is the number of
                ' filters times the number of layers.
                For Each LAY_Oid In LAY_Tbl
                    Dim LAY_Rec As LayerTableRecord = _
                        TRN_Top.GetObject(LAY_Oid, OpenMode.ForRead)

                    ' Does this layer have a name that meets the criteria for 
                    ' inclusion in this layer filter?
                    If LFL_Flt.Filter(LAY_Rec) = True Then

                        ' Add this layer name to the sort list.
                        DAT_Lst.Add(LAY_Oid)

                    End If

                Next

                ' Add the array to the dictionary of layer filters.
                SRT_Dct.Add(LFL_Flt.Name, DAT_Lst)

            End If

        Next

        ' Return the sorted dictionary.
        Return SRT_Dct

    End Function

    ''' <summary>
    ''' Keys are layout names, and values are the Layout object ids, not the block record ids. Model
    ''' space's layout is included.
    ''' </summary>
    Public Function LayoutDictionary(ByRef DatBas As Database) As Dictionary(Of String, ObjectId)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Extract the dictionary of valid layouts in the database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : this database
        'RETURNS
        '   As Dictionary(Of String, ObjectId)  : a list variable to receive the dictionary
        '
        '**************************************************************************

        ' Define the return object.
        Dim DCT_Rtn As New Dictionary(Of String, ObjectId)

        ' Identify the block table.
        Dim BLT_Tbl As BlockTable = _
            DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        Dim BLT_Oid As ObjectId

        ' Loop over the table.
        For Each BLT_Oid In BLT_Tbl
            Dim BLT_Rec As BlockTableRecord = _
                BLT_Oid.GetObject(OpenMode.ForRead)
            ' IsLayout is True for the model space and paper space records, and each of these owns
            ' one Layout.
            If BLT_Rec.IsLayout Then
                Dim OID_Lay As ObjectId = BLT_Rec.LayoutId
                Dim LAY_Rec As Layout = OID_Lay.GetObject(OpenMode.ForRead)
                DCT_Rtn.Add(LAY_Rec.LayoutName, LAY_Rec.ObjectId)
            End If
        Next

        ' Return the list of layouts in this drawing database.
        Return DCT_Rtn

    End Function

    Public Function LayoutList(ByRef DatBas As Database) As List(Of String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Extract the list of valid layouts in the database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : this database
        'RETURNS
        '   As List(Of String)          : a list variable to receive the layout name strings
        '
        '**************************************************************************

        ' Define the return object.
        Dim LST_Rtn As New List(Of String)

        ' Identify the block table.
        Dim BLT_Tbl As BlockTable = _
            DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        Dim BLT_Oid As ObjectId

        ' Loop over the table.
        For Each BLT_Oid In BLT_Tbl
            Dim BLT_Rec As BlockTableRecord = _
                BLT_Oid.GetObject(OpenMode.ForRead)
            If BLT_Rec.IsLayout Then
                Dim OID_Lay As ObjectId = BLT_Rec.LayoutId
                Dim LAY_Rec As Layout = OID_Lay.GetObject(OpenMode.ForRead)
                LST_Rtn.Add(LAY_Rec.LayoutName)
            End If
        Next

        ' Return the list of layouts in this drawing database.
        Return LST_Rtn

    End Function

    Public Function LtypeAdd(ByRef DatBas As Database, ByVal LtpNam As String) _
        As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '   Add a linetype record to the drawing linetype table.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   ltp_nam As String       : the name of the linetype to be added
        '
        'RETURNS
        '   As ObjectId             : the ObjectId of the linetype added
        '
        '**************************************************************************

        ' Identify the current transaction.
        Dim TRN_Cur As Transaction = _
            DatBas.TransactionManager.TopTransaction
        Dim OID_Rtn As ObjectId

        ' Identify the existing line types.
        Dim LTP_Tbl As LinetypeTable = _
            DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)

        ' Handle the default line type.
        OID_Rtn = LTP_Tbl("Continuous")

        ' Handle a valid name.
        If SupExtStrings.IsValid(LtpNam) Then

            ' Scrub the name.
            LtpNam = SupExtStrings.StripSpecial(LtpNam, "")

            ' Identify whether a line type with that name exists.
            If Not LTP_Tbl.Has(LtpNam) Then

                ' Identify whether the named line type resides within 
                ' the DB standard line type file.
                Try
                    ' A load failure is ignored, and the Has test below decides the result.
                    DatBas.LoadLineTypeFile(LtpNam, "ACAD.LIN")

                Catch SysExc As System.Exception

                End Try

            End If

            ' Identify whether the line type exists.
            If LTP_Tbl.Has(LtpNam) Then

                ' Assign the object id to the return value.
                OID_Rtn = LTP_Tbl(LtpNam)

            End If
        End If

        ' Return the ObjectId.
        Return OID_Rtn

    End Function

    ''' <summary>
    ''' Returns False and adds nothing when a linetype with the upper-cased name already exists.
    ''' </summary>
    Public Function LtypeAddText(ByRef DatBas As Database, ByVal TxtStr As String, _
                                 Optional ByVal StyNam As String = "Standard") As Boolean

        '**************************************************************************
        '
        'DESCRIPTION
        '   Add a text object to a linetype record.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   txt_str As String       : the text of the message to be added
        '   sty_nam As String       : the text style 
        '
        'RETURNS
        '   As Boolean              : success indicator
        '
        '**************************************************************************

        Dim BOL_Rtn As Boolean = False

        ' Identify the existing line types.
        Dim LTP_Tbl As LinetypeTable = _
            DatBas.LinetypeTableId.GetObject(OpenMode.ForWrite)

        ' Name a message-type line type.
        If Not LTP_Tbl.Has(TxtStr.ToUpper) Then

            ' Declare the object.
            Dim LTP_Tmp As LinetypeTableRecord = _
                New LinetypeTableRecord

            ' Assign properties to the Line type object
            LTP_Tmp.Name = TxtStr.ToUpper
            ' The record name is upper-cased, as in the Has test above, while Comments keeps the
            ' text as given.
            LTP_Tmp.Comments = TxtStr
            ' NumDashes is set first because the setters below address dashes 0 and 1 by index.
            LTP_Tmp.NumDashes = 2
            LTP_Tmp.SetDashLengthAt(0, 3)
            ' Dash 0 is a 3-unit line and dash 1 is a gap (negative length) sized to the text at
            ' 0.185 units per character. "WATER" gives -0.925.
            LTP_Tmp.SetDashLengthAt(1, -0.185 * TxtStr.Length)
            LTP_Tmp.SetTextAt(0, TxtStr)

            ' Assign scale to text 0.125.
            LTP_Tmp.SetShapeScaleAt(0, 0.125)

            ' Assign style to text object 'TextStyle STYLE'.
            Dim DatTxt As TextStyleTable = _
                DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
            ' The text style named by StyNam must exist, since it is read through the indexer with
            ' no Has check.
            Dim DTX_Tmp As TextStyleTableRecord = _
                DatTxt(StyNam).GetObject(OpenMode.ForRead)
            LTP_Tmp.SetShapeStyleAt(0, DTX_Tmp.ObjectId)

            ' Assign a shape offset.
            LTP_Tmp.SetShapeOffsetAt(0, New Vector2d(0.1, -0.03125))

            ' Assign the pattern length 
            LTP_Tmp.PatternLength = 3 + 0.185 * TxtStr.Length

            ' Add the object to the line type table and to the transaction stack. 
            LTP_Tbl.Add(LTP_Tmp)
            SupExtEditor.ActTrn.AddNewlyCreatedDBObject(LTP_Tmp, True)

            ' Update the search result.
            BOL_Rtn = True
        End If

        ' Return the status boolean.
        Return BOL_Rtn

    End Function

    ''' <summary>
    ''' Sorting uses the default case-sensitive comparer, and the result Dictionary is
    ''' case-sensitive too, unlike BlockDictionary.
    ''' </summary>
    Public Function LtypeDictionary(ByRef DatBas As Database, ByVal IncXrf As Boolean) As Dictionary(Of String, String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Extract the dictionary of linetype names and comments in the drawing database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : This database
        '   inc_xrf As Boolean          : include xrefs in the search
        '
        'RETURNS
        '   As Dictionary(Of String, String)   : a dictionary to receive the key-value pairs
        '
        '**************************************************************************

        ' Load an intermediate sort-ordered dictionary.
        Dim DCT_Srt As New SortedDictionary(Of String, String)

        ' Identify the line type table.
        Dim LTP_Tbl As LinetypeTable = _
            DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)

        ' Loop over the line types.
        Dim LID_Vlt As ObjectId
        For Each LID_Vlt In LTP_Tbl
            Dim LTP_Rec As LinetypeTableRecord = _
                LID_Vlt.GetObject(OpenMode.ForRead, False)

            ' Add the linetype name and comment to the dictionary.
            If InStr(LTP_Rec.Name, "|") = 0 Or IncXrf = True Then
                DCT_Srt.Add(LTP_Rec.Name, LTP_Rec.Comments)
            End If

        Next

        ' Define the return object.
        Dim DCT_Rtn As New Dictionary(Of String, String)

        ' Transfer the sorted key-value pairs to the definitive return variable.
        For Each PAR_Key As KeyValuePair(Of String, String) In DCT_Srt
            DCT_Rtn.Add(PAR_Key.Key, PAR_Key.Value)

        Next

        Return DCT_Rtn

    End Function

    Public Function LtypeList(ByRef DatBas As Database, ByVal IncXrf As Boolean) As List(Of String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Extract the list of linetype names in the drawing database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : This database
        '   inc_xrf As Boolean          : include xrefs in the search
        '
        'RETURNS
        '   As List(Of String)          : a list variable to receive the line type names
        '
        '**************************************************************************

        ' Define the return object.
        Dim STR_Lst As New List(Of String)

        ' Identify the line type table.
        Dim LTP_Tbl As LinetypeTable = _
            DatBas.LinetypeTableId.GetObject(OpenMode.ForRead)

        ' Loop over the line types.
        Dim LID_Vlt As ObjectId
        For Each LID_Vlt In LTP_Tbl
            Dim LTP_Rec As LinetypeTableRecord = _
                LID_Vlt.GetObject(OpenMode.ForRead, False)

            ' Erased records are skipped before the "|" test.
            If LTP_Rec.IsErased = False Then
                Dim Keep As Boolean = True

                ' Same xref rule as LayerList: a "|" in the name drops it unless IncXrf is True.
                If InStr(LTP_Rec.Name, "|") > 0 And IncXrf = False Then
                    Keep = False
                End If

                If Keep = True Then
                    STR_Lst.Add(LTP_Rec.Name)
                End If

            End If
        Next

        Return STR_Lst

    End Function

    Public Sub ObjectErase(ByVal DatBas As Database, ByVal DelOid As ObjectId)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Erase a single database object.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : the database containing the ObjectId
        '   del_oid As ObjectId     : the ObjectId to erase
        '
        '**************************************************************************

        ' Erase the objects.
        If DelOid.IsErased = False Then
            ' Ids already erased are skipped, because opening an erased object for write without
            ' the openErased flag fails.
            DelOid.GetObject(OpenMode.ForWrite).Erase()
        End If

    End Sub

    Public Sub ObjectErase(ByVal DatBas As Database, ByVal DelLst As List(Of ObjectId))

        '**************************************************************************
        '
        'DESCRIPTION
        '   Erase all database objects included in an ObjectId list.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : the database containing the ObjectIds
        '   del_lst As List         : the list of ObjectIds to be erased
        '
        '**************************************************************************


        ' Erase the objects.
        For Each DelOid As ObjectId In DelLst
            ' Erasing happens one id at a time in the caller's transaction, so an abort of that
            ' transaction restores all of them.
            If DelOid.IsErased = False Then
                DelOid.GetObject(OpenMode.ForWrite).Erase()
            End If
        Next

    End Sub

    Public Function LastObjectId(ByRef DatBas As Database) As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return the ObjectId of the last object inserted into the current space.
        '   
        'ARGUMENTS
        '   dat_bas As Database             : the database containing the ObjectIds
        '
        'RETURNS
        '   As ObjectId                     : the last object inserted into the current space
        '
        '**************************************************************************

        ' Define the initial return value.
        Dim OID_Rtn As ObjectId = ObjectId.Null

        ' Get the active space container
        Dim CSP_Oid As ObjectId = DatBas.CurrentSpaceId

        ' Get the active space container object
        Dim CSP_Con As BlockTableRecord = _
              CSP_Oid.GetObject(OpenMode.ForRead)

        ' Loop over the container contents up to the last object.
        Dim NEW_Oid As ObjectId
        ' The whole space is walked to reach the last id, so the cost grows with the entity count.
        ' An empty space returns ObjectId.Null.
        For Each NEW_Oid In CSP_Con
            OID_Rtn = NEW_Oid
        Next

        ' Return the ObjectId.
        Return OID_Rtn

    End Function

    ''' <summary>
    ''' The result follows the current space's enumeration order and reads through the caller's top
    ''' transaction.
    ''' </summary>
    Public Function NewObjectIds(ByRef DatBas As Database, ByVal RefOid As ObjectId,
                                 Optional ByVal ExcTyp As List(Of String) = Nothing) As List(Of ObjectId)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return the list of objects added to the current space after the specified ObjectId.
        '
        'ARGUMENTS
        '   dat_bas As Database     : the database containing the ObjectIds
        '   ref_oid As Objectid     : the reference Objectid
        '   exc_typ As List(Of String)  : an optional list of object types to exclude
        '
        'RETURNS
        '   As List(Of ObjectId)    : the list of newly created objects
        '
        '**************************************************************************

        Dim OID_Lst As New List(Of ObjectId)

        ' Identify the current transaction.
        Dim DBT_Cur As Transaction = _
            DatBas.TransactionManager.TopTransaction

        ' Get the current space object.
        Dim CSP_Con As BlockTableRecord = _
            DBT_Cur.GetObject(DatBas.CurrentSpaceId, OpenMode.ForRead)

        ' Loop over the container contents until we get to the reference object.
        Dim BOL_Tmp As Boolean = False
        Dim OBJ_Chk As Object
        For Each OID_Chk As ObjectId In CSP_Con
            ' Ids are collected only after RefOid has been seen. RefOid itself is not returned,
            ' and a RefOid absent from the current space gives an empty list.
            If BOL_Tmp Then
                If ExcTyp Is Nothing Then
                    OID_Lst.Add(OID_Chk)
                Else
                    ' Objects are opened only when ExcTyp is given. With Nothing, the ids are
                    ' returned without being opened.
                    OBJ_Chk = DBT_Cur.GetObject(OID_Chk, OpenMode.ForRead)
                    ' The type name is upper-cased before SplitLast, and List.Contains compares
                    ' case-sensitively, so ExcTyp entries match only when written in upper case.
                    If Not ExcTyp.Contains(SupExtStrings.SplitLast(OBJ_Chk.GetType.ToString.ToUpper, "")) Then
                        OID_Lst.Add(OID_Chk)
                    End If
                End If
            ElseIf OID_Chk.Equals(RefOid) Then
                BOL_Tmp = True
            End If
        Next

        ' Return the ObjectId.
        Return OID_Lst

    End Function

    Public Function HasAppId(ByRef DatBas As Database,
                             ByVal AppStr As String) As Boolean

        '**************************************************************************
        '
        'DESCRIPTION
        '	Perform a test of existence of an AppId in the database.
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '	APPSTR          As String  	: the appId to test for.
        '
        'RETURNS:
        '	            (As Boolean)	: exists = true.
        '
        '**************************************************************************

        Dim RID_Reg As RegAppTable = _
            DatBas.RegAppTableId.GetObject(OpenMode.ForRead)
        HasAppId = RID_Reg.Has(AppStr)

    End Function

    Public Sub ModelFloat(ByVal DatBas As Database, ByVal OidLst As List(Of ObjectId))

        '**************************************************************************
        '
        'DESCRIPTION
        '   Send the objects in the list to the top of the draw order table.
        '
        'ARGUMENTS
        '   dat_bas As Database     : the database containing the ObjectIds
        '   oid_lst As List         : the list of ObjectIds to be moved to the top of the drawing list
        '
        '**************************************************************************

        ' Identify this transaction and this database.
        Dim DBT_Cur As Transaction = _
            DatBas.TransactionManager.TopTransaction

        '// Get the model space of the current drawing
        Dim MOD_Spc As BlockTableRecord = _
            SymbolUtilityServices.GetBlockModelSpaceId(DatBas).GetObject(OpenMode.ForWrite)
        ' The draw order table is always the model space one, whatever space is current.
        Dim DOT_Spc As DrawOrderTable = _
            DBT_Cur.GetObject(MOD_Spc.DrawOrderTableId, OpenMode.ForWrite)

        ' Send the objects to the top of the draworder.
        DOT_Spc.MoveToTop(SupExtObjectId.ToCollection(OidLst))

    End Sub

    Public Function ModelSpaceId(ByVal DatBas As Database) As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return the ObjectId of the model space.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : the database with the model space
        '
        'RETURNS
        '   As ObjectId             : the model space ObjectId
        '
        '**************************************************************************

        Return SymbolUtilityServices.GetBlockModelSpaceId(DatBas)

    End Function

    Public Function ModelSpace(ByVal DatBas As Database, ByVal OpnMod As OpenMode) As BlockTableRecord

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return the ModelSpace block table record.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : the database with the model space
        '   opn_mod As OpenMode     : indicate ForRead or ForWrite
        '
        'RETURNS
        '   AS BlockTableRecord     : the model space
        '
        '**************************************************************************

        Return SymbolUtilityServices.GetBlockModelSpaceId(DatBas).GetObject(OpnMod)

    End Function

    Public Function RegAppAdd(ByRef DatBas As Database, ByVal AppNam As String) As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '	Add a new AppId to the DB registration table. 
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '	APPNAM As String      	: Application Name to register
        '
        'RETURNS
        '	        (As ObjectId)  	: object id of the appId record in the table
        '
        '**************************************************************************

        Dim OID_Rtn As ObjectId

        '// get the current transaction of the database.
        Dim DBT_Cur As Transaction _
            = DatBas.TransactionManager.TopTransaction
        OID_Rtn = ObjectId.Null

        ' A name that fails SupExtStrings.IsValid returns ObjectId.Null without opening the table.
        If SupExtStrings.IsValid(AppNam) Then
            Dim RID_Reg As RegAppTable = _
                DBT_Cur.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)

            ' An existing appid is returned as it is, so repeated calls add no duplicate record.
            If Not RID_Reg.Has(AppNam) Then
                Dim ROX_Reg As New RegAppTableRecord
                ROX_Reg.Name = AppNam
                RID_Reg.Add(ROX_Reg)
                DBT_Cur.AddNewlyCreatedDBObject(ROX_Reg, True)
                OID_Rtn = ROX_Reg.ObjectId
            Else

                '// get the object id of the existing appid record.
                OID_Rtn = RID_Reg(AppNam)
            End If
        End If
        RegAppAdd = OID_Rtn

    End Function

    Public Sub RegAppDel(ByRef DatBas As Database, ByVal AppNam As String)

        '**************************************************************************
        '
        'DESCRIPTION
        '	Remove an AppId from the DB registration table. 
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '	APPNAM As String      	: Application Name to de-register
        '
        '**************************************************************************

        '// get the current transaction of the database.
        Dim DBT_Cur As Transaction = DatBas.TransactionManager.TopTransaction

        '// Only valid if the registerd appid name is a string.
        If SupExtStrings.IsValid(AppNam) Then
            ' The table is opened ForWrite through the caller's top transaction. An invalid or
            ' unregistered name leaves the drawing unchanged.
            Dim RID_Reg As RegAppTable = _
                DBT_Cur.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)

            '// Only valid if the appid resides in current database..
            If RID_Reg.Has(AppNam) Then

                Dim ORX_Reg As RegAppTableRecord

                '// the application ids must be manually deleted from the database.
                Dim COL_Del As New ObjectIdCollection()

                '// make a collection containing the objects to delete.
                COL_Del.Add(RID_Reg(AppNam))

                '// allow the application to purge its own data in the drawing database.
                DatBas.Purge(COL_Del)

                '// remove the purged objects from the database.
                For Each OID_Reg As ObjectId In COL_Del
                    ORX_Reg = DBT_Cur.GetObject(OID_Reg, OpenMode.ForRead)
                    ORX_Reg.UpgradeOpen()
                    ORX_Reg.Erase()
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing when either the dictionary or the record is absent, so callers test for
    ''' Nothing before reading.
    ''' </summary>
    Public Function XRecordGet(ByRef DatBas As Database, ByVal DicNam As String, ByVal RecNam As String) As ResultBuffer

        '**************************************************************************
        '
        'DESCRIPTION
        '	Get the data of an XRecord, if present. 
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '   dic_nam As String       : Storage dictionary name
        '   rec_nam As String       : XRecord name
        '
        'RETURNS
        '   As resultbuffer         : the contents of the xrecord value
        '
        '**************************************************************************

        Dim RBF_Rtn As ResultBuffer = Nothing

        ' Identify the NOD.
        Dim DBT_Nod As DBDictionary = _
            DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)

        ' Identify the dictionary.
        If DBT_Nod.Contains(DicNam) Then
            Dim DBT_Sub As DBDictionary = _
                DBT_Nod.GetAt(DicNam).GetObject(OpenMode.ForRead)

            ' Only retrieve the record's data if a record by that name exists.
            If DBT_Sub.Contains(RecNam) Then
                ' The entry under RecNam is cast to Xrecord, so it must be one; any other object
                ' stored under that name does not fit.
                Dim XRC_Xrc As Xrecord = _
                    DBT_Sub.GetAt(RecNam).GetObject(OpenMode.ForRead)

                ' Get the Xrecord's data.
                RBF_Rtn = XRC_Xrc.Data
            End If
        End If

        ' Return the result buffer.
        Return RBF_Rtn

    End Function

    Public Function XRecordKeys(ByRef DatBas As Database, ByVal DicNam As String) As List(Of String)

        '**************************************************************************
        '
        'DESCRIPTION
        '	Locate the list of keys in a dictionary. 
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '   dic_nam As String       : Storage dictionary name
        '
        'RETURNS
        '   As list(Of String)      : the list of key names
        '
        '**************************************************************************

        ' Define the return value.
        Dim LST_Rtn As New List(Of String)

        ' Identify the NOD.
        Dim NOD_Dbt As DBDictionary = _
            DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)

        ' Identify the dictionary.
        If NOD_Dbt.Contains(DicNam) Then
            Dim DIC_Dbt As DBDictionary = _
                NOD_Dbt.GetAt(DicNam).GetObject(OpenMode.ForRead)

            ' Collect the keys of the dictionary.
            For Each TmpKey As System.Collections.DictionaryEntry In DIC_Dbt
                ' Keys come in the dictionary's own enumeration order and cover every entry,
                ' whether or not it is an Xrecord.
                LST_Rtn.Add(TmpKey.Key)
            Next
        End If

        ' Return the list of keys.
        Return LST_Rtn

    End Function

    Public Function XRecordMake(ByRef DatBas As Database, ByVal DicNam As String, ByVal RecNam As String) As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '	Locate XRecord. if not present create it. 
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '   dic_nam As String       : Storage dictionary name
        '   rec_nam As String       : XRecord name
        '
        'RETURNS
        '   As objectId             : The objectId of the xrecord
        '**************************************************************************

        Dim OID_Rtn As ObjectId = ObjectId.Null

        ' Both names must pass SupExtStrings.IsValid. Otherwise nothing is opened or created and
        ' ObjectId.Null is returned.
        If SupExtStrings.IsValid(DicNam) AndAlso SupExtStrings.IsValid(RecNam) Then

            ' Define the transaction.
            Dim TRN_Top As Transaction = _
                DatBas.TransactionManager.TopTransaction
            Dim DIC_Nod As DBDictionary
            Dim DIC_Xrc As DBDictionary
            Dim XRC_Var As Xrecord

            '// get the named object dictionary from the database in the transaction.
            '// each autocad document (drawing tab) has a database associated with it.
            '// each database has exactly one named object dictionary (NOD).
            DIC_Nod = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)

            '// if the system dictionary (my app) exists in the database then, 
            '// else create it.
            DIC_Xrc = Nothing
            If DIC_Nod.Contains(DicNam) Then

                '// get a writable reference to the ldt2k22 situation dictionary.
                DIC_Xrc = DIC_Nod.GetAt(DicNam).GetObject(OpenMode.ForWrite)
            Else

                '// create the ldt2k22 situation dictionary.
                DIC_Xrc = New DBDictionary

                '// add ldt2k22 situation dictionary to the nod's table.
                '// parameter 1 is the name of the entry in the nod's symbol table
                '// parameter 2 is the value associated with the added entry.
                DIC_Nod.SetAt(DicNam, DIC_Xrc)

                '// add ldt2k22 situation dictionary to transaction.
                TRN_Top.AddNewlyCreatedDBObject(DIC_Xrc, True)
            End If

            '// if the situation xrecord (sub-dictionary) exists in the parent dictionary then, 
            '// else create one.
            XRC_Var = Nothing
            ' An existing record is returned with its data kept, while a new one starts empty.
            If DIC_Xrc.Contains(RecNam) Then
                XRC_Var = DIC_Xrc.GetAt(RecNam).GetObject(OpenMode.ForWrite)

            Else

                '// the subdictionary doesnt exist, so create it.
                XRC_Var = New Xrecord

                '// add the subdictionary to the parent by using
                '// name, value - key, pair.
                DIC_Xrc.SetAt(RecNam, XRC_Var)

                '// add the situation xrecord to the transaction.
                TRN_Top.AddNewlyCreatedDBObject(XRC_Var, True)
            End If

            '// set the function return value.
            OID_Rtn = XRC_Var.ObjectId
            ' The ObjectId is read before Dispose. It is a value and stays usable after the
            ' wrapper is released.
            XRC_Var.Dispose()
        End If
        XRecordMake = OID_Rtn

    End Function

    ''' <summary>
    ''' Returns False when DicNam is absent from the NOD. Otherwise the dictionary is opened
    ''' ForWrite and erased in the caller's transaction.
    ''' </summary>
    Public Function XRecordPurge(ByRef DatBas As Database, ByVal DicNam As String) As Boolean

        '**************************************************************************
        '
        'DESCRIPTION
        '	purge a dictionary and its associated data. 
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '   dic_nam As String       : name of the dictionary to delete
        '
        'RETURNS
        '   as boolean              : success indicator
        '
        '**************************************************************************

        ' Set the default return value.
        Dim BOL_Rtn As Boolean = False

        ' Load a variable with the Named Object Dictionary.
        Dim NOD_Dbt As DBDictionary = _
            DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)

        ' Only remove the dictionary if present.
        If NOD_Dbt.Contains(DicNam) Then

            ' Open the requested dictionary.
            Dim DIC_Dbt As DBDictionary = _
                NOD_Dbt.GetAt(DicNam).GetObject(OpenMode.ForWrite)

            ' Erase the requested dictionary.
            DIC_Dbt.Erase()

            ' Reset the return value.
            BOL_Rtn = True
        End If

        ' Pass the flag back.
        Return BOL_Rtn

    End Function

    Public Function XRecordRename(ByRef DatBas As Database,
                                  ByVal DicNam As String,
                                  ByVal OldNam As String,
                                  ByVal NewNam As String) As Boolean

        '**************************************************************************
        '
        'DESCRIPTION
        '	Rename an xrecord entry. 
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '   dic_nam As String       : Storage dictionary name
        '   old_nam As String       : old Xrecord name
        '   new_nam As String       : new Xrecord name
        '
        'RETURNS
        '   As Boolean              : success indicator
        '
        '**************************************************************************

        ' Set the default return value.
        Dim BOL_Rtn As Boolean = False

        ' Load a variable with the Named Object Dictionary.
        Dim DBT_Nod As DBDictionary = _
            DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)

        ' Only rename within the dictionary if present.
        If DBT_Nod.Contains(DicNam) Then

            ' Open the dictionary for the rename.
            Dim DBT_Dic As DBDictionary = _
                DBT_Nod.GetAt(DicNam).GetObject(OpenMode.ForWrite)

            ' Only change the name if;
            ' -- the dictionary contains the old name
            ' -- the dictionary does not yet contain the new name
            If DBT_Dic.Contains(OldNam) = True AndAlso _
               DBT_Dic.Contains(NewNam) = False Then

                ' Rename the entry.
                DBT_Dic.SetName(OldNam, NewNam)

                ' Set the return value for success.
                BOL_Rtn = True
            End If
        End If

        ' Pass the flag back.
        Return BOL_Rtn

    End Function

    ''' <summary>
    ''' Creates or overwrites the Xrecord RecNam in the sub-dictionary DicNam of the NOD. An invalid
    ''' name returns ObjectId.Null and writes nothing.
    ''' </summary>
    Public Function XRecordSet(ByRef DatBas As Database,
                               ByVal DicNam As String,
                               ByVal RecNam As String,
                               ByVal ResBuf As ResultBuffer) As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '	create an xrecord and assign a value to it
        '
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '   dic_nam As String       : Storage dictionary name
        '   rec_nam As String       : XRecord name
        '   res_buf As ResultBuffer : Result buffer containing the dxf group codes 
        '                           : and values to store.
        'RETURNS
        '   As ObjectId             : xrecord ObjectId
        '
        '**************************************************************************

        Dim OID_Rtn As ObjectId = ObjectId.Null

        ' Both names must pass SupExtStrings.IsValid; otherwise nothing is opened.
        If SupExtStrings.IsValid(DicNam) AndAlso SupExtStrings.IsValid(RecNam) Then

            ' Define the transaction.
            Dim TRN_Top As Transaction = _
                DatBas.TransactionManager.TopTransaction
            Dim DBT_Nod As DBDictionary
            Dim DBT_Var As DBDictionary
            Dim XRC_Var As Xrecord

            ' Get the named object dictionary from the database in the transaction.
            ' Each autocad document (drawing tab) has a database associated with it.
            ' Each database has exactly one named object dictionary (NOD).
            DBT_Nod = DatBas.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)

            ' If the system dictionary (my app) exists in the database then, 
            ' else create it.
            DBT_Var = Nothing
            ' The storage dictionary and the record are each created on first use, so one call can
            ' add both. Both join the caller's top transaction.
            If DBT_Nod.Contains(DicNam) Then

                ' Get a writable reference to the ldt2k22 situation dictionary.
                DBT_Var = DBT_Nod.GetAt(DicNam).GetObject(OpenMode.ForWrite)
            Else

                ' Create the ldt2k22 situation dictionary.
                DBT_Var = New DBDictionary

                ' Add ldt2k22 situation dictionary to the nod's table.
                ' Parameter 1 is the name of the entry in the nod's symbol table
                ' Parameter 2 is the value associated with the added entry.
                DBT_Nod.SetAt(DicNam, DBT_Var)

                ' Add ldt2k22 situation dictionary to transaction.
                TRN_Top.AddNewlyCreatedDBObject(DBT_Var, True)
            End If

            ' If the situation xrecord (sub-dictionary) exists in the parent dictionary then, 
            ' else create one.
            XRC_Var = Nothing
            If DBT_Var.Contains(RecNam) Then

                '// Get a writable reference to a previously set variable in my ldt2k22 dictionary.
                XRC_Var = DBT_Var.GetAt(RecNam).GetObject(OpenMode.ForWrite)

                '// Set the value of ldt2k22 situation from incoming data.
                XRC_Var.Data = ResBuf
            Else

                ' The subdictionary doesnt exist, so create it.
                XRC_Var = New Xrecord
                XRC_Var.Data = ResBuf

                ' Add the subdictionary to the parent by using
                ' name, value - key, pair.
                DBT_Var.SetAt(RecNam, XRC_Var)

                ' Add the situation xrecord to the transaction.
                TRN_Top.AddNewlyCreatedDBObject(XRC_Var, True)
            End If

            ' Set the function return value.
            OID_Rtn = XRC_Var.ObjectId
            ' As in XRecordMake, the id is captured before the wrapper is disposed.
            XRC_Var.Dispose()
        End If

        Return OID_Rtn

    End Function

	''' <summary>
	''' Starts and commits its own transaction on DatBas, and edits only the "*Active" viewport
	''' table record.
	''' </summary>
	Public Sub ZoomExtents(ByRef DatBas As Database)

		' Create a new DB transaction
		Using TRN_Zom As Transaction = DatBas.TransactionManager.StartTransaction

			' Only model space is zoomed. In a layout nothing changes, though the transaction
			' still commits.
			If DatBas.TileMode = True Then
				' Extents are recomputed first so that Extmin and Extmax match the current
				' geometry.
				DatBas.UpdateExt(True)
				' get the viewport table 
				Dim VPT_Plc As ViewportTableRecord

				' Identify the view table.
				Dim VTT_Vpt As ViewportTable = _
					TRN_Zom.GetObject(DatBas.ViewportTableId, _
									OpenMode.ForRead)

				' get the active viewport 
				VPT_Plc = TRN_Zom.GetObject(VTT_Vpt("*Active"), OpenMode.ForWrite)
				' Worked example: extents (0,0) to (100,50) give center (50,25), height 50 and
				' width 100, so the extents are framed with no margin.
				Dim mxExt As New Point2d(DatBas.Extmax.X, DatBas.Extmax.Y)
				Dim mnExt As New Point2d(DatBas.Extmin.X, DatBas.Extmin.Y)

				' Set the height based on the database extents
				VPT_Plc.CenterPoint = mnExt + (mxExt - mnExt) / 2.0
				VPT_Plc.Height = mxExt.Y - mnExt.Y
				VPT_Plc.Width = mxExt.X - mnExt.X
			End If
			TRN_Zom.Commit()
		End Using
	End Sub

	Public Function TableStyleAdd(ByRef DatBas As Database,
								  ByVal StyNam As String) As TableStyle

		'**************************************************************************
		'
		'DESCRIPTION
		'   Add a table style, or return the existing one with that name.
		'
		'ARGUMENTS
		'   dat_bas As Database     : this database
		'   sty_nam As String       : The name of the new style
		'
		'RETURNS
		'   As TableStyle           : the table style
		'
		'**************************************************************************

		' Identify the table style dictionary
		Dim DBT_Tst As DBDictionary = _
			DatBas.TableStyleDictionaryId.GetObject(OpenMode.ForWrite)

		' Initialize the object.
		Dim TAL_Sty As TableStyle

		' Add the new Style 
		If Not DBT_Tst.Contains(StyNam) Then
			' Create a new table style.
			TAL_Sty = New TableStyle

			' The new style is added to the dictionary before it joins the transaction from
			' SupExtEditor.ActTrn.
			DBT_Tst.SetAt(StyNam, TAL_Sty)
			SupExtEditor.ActTrn.AddNewlyCreatedDBObject(TAL_Sty, True)

			Return TAL_Sty
		Else
			' The existing style's ObjectId is opened ForWrite in the caller's transaction.
			Return CType(DBT_Tst(StyNam), ObjectId).GetObject(OpenMode.ForWrite)
		End If

	End Function

    Public Function TableStyleDictionary(ByRef DatBas As Database,
                                         ByVal IncXrf As Boolean) As Dictionary(Of String, ObjectId)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Get the dictionary of table style names and ObjectIds in the drawing database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : This database
        '   inc_xrf As Boolean          : include xrefs in the search
        '
        'RETURNS
        '   As Dictionary(Of KeyValuePair(Of String, ObjectId))
        '                               : a key-value pair collection of table style names
        '                                 keyed to the ObjectId's
        '
        '**************************************************************************

        Dim Keep As Boolean = False

        ' Define the return object.
        Dim LST_Rtn As New Dictionary(Of String, ObjectId)

        ' Identify the style dictionary.
        Dim TST_Dct As DBDictionary = _
            DatBas.TableStyleDictionaryId.GetObject(OpenMode.ForRead)

        ' Loop over the table styles.
        For Each TST_Dic As DictionaryEntry In TST_Dct
            Dim TST_Rec As TableStyle = _
                TST_Dic.Value.GetObject(OpenMode.ForRead)

            If TST_Rec.IsErased = False Then

                Keep = True

                If InStr(TST_Rec.Name, "|") > 0 And IncXrf = False Then
                    Keep = False
                End If

                If Keep = True Then
                    ' Keys are upper-cased into a case-sensitive Dictionary, so lookups must use
                    ' upper-case names.
                    LST_Rtn.Add(TST_Rec.Name.ToUpper, TST_Rec.ObjectId)
                End If
            End If
        Next

        Return LST_Rtn

    End Function

    ''' <summary>
    ''' Returns ObjectId.Null when a style with that name already exists. "TimesNewRoman" is mapped
    ''' to "Times New Roman" before the font is built.
    ''' </summary>
    Public Function StyleAdd(ByRef DatBas As Database,
                             ByVal StyNam As String,
                             ByVal FntNam As String,
                             Optional ByVal FntBld As Boolean = False,
                             Optional ByVal FntIta As Boolean = False) As ObjectId

        '**************************************************************************
        '
        'DESCRIPTION
        '   Add a text style with specified characteristics.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   sty_nam As String       : type style name
        '   fnt_nam As String       : Font name for this style
        '   fnt_bld As Boolean      : Bold font indicator
        '   fnt_ita As Boolean      : Italic font indicator
        '
        'RETURNS
        '   As ObjectId             : The ObjectId of the new style
        '
        '**************************************************************************

        Dim OID_Rtn As ObjectId = ObjectId.Null

        ' Identify the text style table.
        Dim STT_Tbl As TextStyleTable = _
            DatBas.TextStyleTableId.GetObject(OpenMode.ForWrite)

        ' Test whether style with the specified name exists.
        If Not STT_Tbl.Has(StyNam) Then
            Using STT_Sty As New TextStyleTableRecord
                STT_Sty.Name = StyNam

                ' Load default settings into the text style.
                If FntNam = "TimesNewRoman" Then
                    FntNam = "Times New Roman"
                End If
                ' Character set and pitch-and-family are passed as 0.
                STT_Sty.Font = New Teigha.GraphicsInterface.FontDescriptor(FntNam, FntBld, FntIta, 0, 0)

                ' Add the text style to the text style table. 
                STT_Tbl.Add(STT_Sty)

                ' Add the new object to the transaction manager.
                SupExtEditor.ActTrn.AddNewlyCreatedDBObject(STT_Sty, True)
                OID_Rtn = STT_Sty.ObjectId
            End Using

        End If

        ' Return the value.
        Return OID_Rtn

    End Function

    Public Function StyleDictionary(ByRef DatBas As Database,
                                    Optional ByVal IncXrf As Boolean = False) _
                                As Dictionary(Of String, ObjectId)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Get the dictionary of text style names and ObjectIds in the drawing database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : This database
        '   inc_xrf As Boolean          : include xrefs in the search
        '
        'RETURNS
        '   As Dictionary(Of KeyValuePair(Of String, ObjectId)) 
        '                               : a key-value pair collection of text style names 
        '                                 keyed to the ObjectId's
        '
        '**************************************************************************

        Dim Keep As Boolean = False

        ' Define the return object.

		Dim DCT_Rtn As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

        ' Loop over the text styles.
        Dim STT_Tbl As TextStyleTable = _
            DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
        Dim STT_Oid As ObjectId

        For Each STT_Oid In STT_Tbl
            Dim STT_Sty As TextStyleTableRecord = _
                STT_Oid.GetObject(OpenMode.ForRead)
            ' Erased records and shape-file styles are left out.
            If STT_Sty.IsErased = False AndAlso STT_Sty.IsShapeFile = False Then

                ' Assume that the record should be included.
                Keep = True

                If InStr(STT_Sty.Name, "|") > 0 And IncXrf = False Then
                    Keep = False
                End If
                If Keep = True Then
                    ' Keys are upper-cased, and the dictionary ignores case on lookup as well.
                    DCT_Rtn.Add(STT_Sty.Name.ToUpper, STT_Oid)
                End If
            End If
        Next

        ' Return the dictionary.
        Return DCT_Rtn

    End Function

    Public Function StyleList(ByRef DatBas As Database, ByVal IncXrf As Boolean) As List(Of String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Extract the list of text style names in the drawing database.
        '   
        'ARGUMENTS
        '   dat_bas As Database         : This database
        '   inc_xrf As Boolean          : include xrefs in the search
        '
        'RETURNS
        '   As List(Of String)          : a list variable to receive the text style names
        '
        '**************************************************************************

        Dim Keep As Boolean = False

        ' Define the return object.
        Dim LST_Rtn As New List(Of String)

        ' Loop over the text styles.
        Dim STT_Tbl As TextStyleTable = _
            DatBas.TextStyleTableId.GetObject(OpenMode.ForRead)
        Dim STT_Oid As ObjectId

        For Each STT_Oid In STT_Tbl
            Dim STT_Sty As TextStyleTableRecord = _
                STT_Oid.GetObject(OpenMode.ForRead)
            If STT_Sty.IsErased = False AndAlso STT_Sty.IsShapeFile = False Then

                ' Assume that the record should be included.
                Keep = True

                If InStr(STT_Sty.Name, "|") > 0 And IncXrf = False Then
                    Keep = False
                End If
                If Keep = True Then

                    ' Add this style name to the list.
                    LST_Rtn.Add(STT_Sty.Name.ToUpper)

                End If
            End If
        Next

        Return LST_Rtn

    End Function

    Public Function ViewList(ByRef DatBas As Database) As List(Of String)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Get the list of view names in the drawing database.
        '   
        'ARGUMENTS
        '   dat_bas As Database     : this database
        '
        'RETURNS
        '   As List(Of String)      : a list variable to receive the view names
        '
        '**************************************************************************

        ' Set the return type.
        Dim LST_Rtn As New List(Of String)

        ' Identify the view table.
        Dim BBT_Vue As ViewTable = _
            DatBas.ViewTableId.GetObject(OpenMode.ForRead)

        Dim BID_Vue As ObjectId
        For Each BID_Vue In BBT_Vue
            ' Each record is disposed once its name has been read.
            Using BBX_Vue As ViewTableRecord = _
                    BID_Vue.GetObject(OpenMode.ForRead)
                LST_Rtn.Add(BBX_Vue.Name)
            End Using
        Next

        ' Return the list.
        Return LST_Rtn

    End Function

    Public Function ViewByName(ByRef DatBas As Database, ByVal VueNam As String) As ViewTableRecord

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return a ViewTableRecord corresponding to the view name.
        '
        'ARGUMENTS
        '   dat_bas As Database     : This database
        '   vue_nam As String       : the View name string
        '
        'RETURNS
        '   As ViewTableRecord      : the associated Viewtablerecord
        '                               (or nothing if not found)
        '
        '**************************************************************************

        Dim VBX_Rtn As ViewTableRecord = Nothing

        ' Identify the named views.
        Dim BBT_Vue As ViewTable = _
            DatBas.ViewTableId.GetObject(OpenMode.ForRead)

        Dim BID_Vue As ObjectId
        For Each BID_Vue In BBT_Vue
            ' Identify the named view.
            Dim VBX_Var As ViewTableRecord = _
                  BID_Vue.GetObject(OpenMode.ForRead)
                ' The match ignores case, and the first match wins.
                If VBX_Var.Name.ToUpper = VueNam.ToUpper Then

                    VBX_Rtn = VBX_Var
                    Exit For
                End If
        Next

        ' Return the viewtablerecord.
        Return VBX_Rtn

    End Function

    ''' <summary>
    ''' Reads the given database and needs a transaction started by the caller. The
    ''' rules below are tested in order, and the first that matches drops the block.
    ''' </summary>
    Private Function ValidBlocks(ByVal IncXrf As Boolean,
                                 ByVal AttReq As Boolean, ByVal DatBas As Database) As List(Of ObjectId)

        '**************************************************************************
        '
        'DESCRIPTION
        '   Return a list of valid block record ObjectIds.
        '   
        'ARGUMENTS
        '   inc_xrf As Boolean          : include xref blocks
        '   att_req As Boolean          : include only blocks with attributes
        '
        'RETURNS
        '   As List(Of ObjectId)        : the list of valid block record ObjectIds
        '
        '**************************************************************************

        Dim OID_Lst As New List(Of ObjectId)

        ' Identify the block table.
        Dim BLT_Tbl As BlockTable = _
            DatBas.BlockTableId.GetObject(OpenMode.ForRead)
        Dim BLT_Oid As ObjectId

        ' Define the inclusion flag.
        Dim Keep As Boolean

        ' Loop over the block table record entities ...
        For Each BLT_Oid In BLT_Tbl
            Dim BLT_Rec As BlockTableRecord = _
                BLT_Oid.GetObject(OpenMode.ForRead)


            ' Is this block record not a modelspace or paperspace declaration?
            If BLT_Rec.IsLayout = False Then

                ' This block passes the tests so far.
                Keep = True

                ' Remove adcadd blocks from the list.
                If BLT_Rec.Name.ToUpper = "ADCADD_ZZ" Then
                    Keep = False

                ElseIf BLT_Rec.Name.StartsWith("$") = True Then
                    Keep = False

                ElseIf BLT_Rec.Name.StartsWith("A$C") = True Then
                    Keep = False

                ElseIf BLT_Rec.Name.StartsWith("*T") = True Then
                    Keep = False

                ElseIf (BLT_Rec.Name.StartsWith("*") = True) AndAlso _
                       (BLT_Rec.IsDynamicBlock = False) Then
                    Keep = False

                ElseIf (IncXrf = False) AndAlso _
                       (BLT_Rec.IsFromExternalReference) Then
                    Keep = False

                ElseIf (IncXrf = False) AndAlso _
                       (BLT_Rec.IsFromOverlayReference) Then
                    Keep = False

                ElseIf AttReq AndAlso _
                       (Not BLT_Rec.HasAttributeDefinitions) Then
                    Keep = False
                End If

                If Keep Then

                    ' Add this blkid to the list.
                    OID_Lst.Add(BLT_Oid)
                End If

            End If
        Next


        ' Return the list of valid blocks.
        Return OID_Lst

    End Function

End Module
