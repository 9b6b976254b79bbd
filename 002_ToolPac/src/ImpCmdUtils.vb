' Imports vector drawings into the open drawing database. Two commands ask for a file, start a
' transaction and hand a target block table record to LoadFileData. LoadFileData picks a reader
' from the file extension and appends entities to that record. ShapeFile writes straight into
' model space. VectorBlock fills a new block definition and inserts it at a picked point in the
' current space. The binary CGM, shapefile and slide readers walk their records in sequence, and
' the SVG reader parses the file as text; each keeps running state, such as the current point,
' colours or text height, from one record or tag to the next. Svg2Col and SvgParse are helpers for
' the SVG reader.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Module ImpCmdUtils
    '
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '   Import ESRI Shape File into Model Space
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '
    Public Sub ShapeFile()
        ' The dialog offers only .shp files, and the extension chosen here is what later sends
        ' LoadFileData into its shapefile branch. Cancelling returns before any transaction
        ' starts, so the drawing is not touched.
        Dim OpenFd As New Windows.Forms.OpenFileDialog
        OpenFd.Filter = "ESRI Shape Files (*.shp)|*.shp"
        OpenFd.Title = "Select File to Import"
        If OpenFd.ShowDialog = Windows.Forms.DialogResult.OK Then
            '
            Dim FilNam As String = OpenFd.FileName
            '
            Using myT As Transaction = ActDbs.TransactionManager.StartTransaction()
                '
                Dim NewBlkNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)
                ' Compares the file's base name with the existing block names. On a match, a
                ' DateTimeKey value replaces the name and a notice is echoed to the command line.
                If BlockList(ActDbs, False, False).Contains(NewBlkNam, True) = True Then
                    EchoString(ActEdt, "DS> Block [" & NewBlkNam & "] Exists, Using DateTimeKey !!!", True)
                    NewBlkNam = DateTimeKey(Nothing)
                End If
                ' Model space is opened for write inside the transaction started above.
                ' LoadFileData does not receive the transaction as an argument; it reads it back
                ' through TopTransaction, so everything it appends is committed or discarded with
                ' this transaction.
                Dim acBlkTblRc As BlockTableRecord = ModelSpaceId(ActDbs).GetObject(OpenMode.ForWrite)
                ' If the reader throws, Commit is never reached and disposing the transaction at
                ' End Using discards every entity already appended, so a partly read file leaves
                ' no geometry behind.
                LoadFileData(acBlkTblRc, FilNam)
                '
                myT.Commit()
            End Using
        End If
    End Sub
    '
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '   Import Vector Graphics as Blocks
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '
    Public Sub VectorBlock()
        ' The Using block disposes the dialog however the command ends: a cancelled dialog, a
        ' cancelled point prompt or a finished import.
        Using OpenFd As New Windows.Forms.OpenFileDialog
            '
            Dim TmpExt As New List(Of String)
            TmpExt.Add("AutoCAD Slide Files (*.sld)")
            TmpExt.Add("Computer Graphics Metafile (*.cgm)")
            TmpExt.Add("Scalable Vector Graphics Files (*.svg)")
            ' The descriptions are sorted before ExtFilters builds the dialog filter from them, so
            ' the order in which they are added above has no effect on the result.
            TmpExt.Sort()
            OpenFd.Filter = ExtFilters(TmpExt)
            OpenFd.Title = "Select Graphics File"
            ' Only .sld, .cgm and .svg can be picked here, so the shapefile branch of LoadFileData
            ' is reached only through ShapeFile.
            If OpenFd.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim FilNam As String = OpenFd.FileName
                '
                Dim OptPnt As New IntelliCAD.EditorInput.PromptPointOptions(vbCrLf & "DS> Insertion Point:")
                Dim acDocEd As IntelliCAD.EditorInput.Editor = ActEdt()
                ' The insertion point is asked for after the file is chosen. A status other than
                ' OK ends the command before a transaction starts or a block is created.
                Dim ResPnt As IntelliCAD.EditorInput.PromptPointResult = acDocEd.GetPoint(OptPnt)
                If ResPnt.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
                    '
                    Using myT As Transaction = ActDbs.TransactionManager.StartTransaction()
                        Dim NewBlkNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)
                        ' Unlike ShapeFile, the resulting name matters here, because BlockAdd
                        ' creates the new block definition under it. A clash with an existing
                        ' block therefore gives a DateTimeKey name instead.
                        If BlockList(ActDbs, False, False).Contains(NewBlkNam, True) = True Then
                            EchoString(ActEdt, "DS> Block [" & NewBlkNam & "] Exists, Using DateTimeKey !!!", True)
                            NewBlkNam = DateTimeKey(Nothing)
                        End If
                        ' BlockAdd returns the id of the new definition. It is reopened for write
                        ' so that LoadFileData can append the imported geometry to it rather than
                        ' to a drawing space.
                        Dim NewBlkObjId As ObjectId = BlockAdd(ActDbs, NewBlkNam)
                        Dim acBlkTblRc As BlockTableRecord = NewBlkObjId.GetObject(OpenMode.ForWrite)
                        '
                        If LoadFileData(acBlkTblRc, FilNam) = True Then
                            ' A block reference is placed in the current space at the picked point
                            ' only when LoadFileData returns True. In the code below that happens
                            ' after any of its four extension branches finishes. The definition
                            ' itself is created and committed whether or not the reference is
                            ' added.
                            AddInsert(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), acBlkTblRc, ResPnt.Value, 1, 0, Nothing)
                        End If
                        '
                        myT.Commit()
                    End Using
                End If
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Reads FilNam and appends its geometry to BlkSpc, choosing the reader from the upper-cased
    ''' extension, so ".Svg" and ".svg" behave alike. Each of the four branches sets the result to
    ''' True once it completes, even if the file's own header checks fail and nothing is drawn. An
    ''' unrecognised extension returns False. Exceptions from I/O or number conversion propagate to
    ''' the caller. Coordinates are used in file units without scaling. The method needs an active
    ''' transaction, which it fetches through TopTransaction.
    ''' </summary>
    Public Function LoadFileData(ByVal BlkSpc As BlockTableRecord, ByVal FilNam As String) As Boolean
        '
        Dim BolVal As Boolean = False
        '
        Dim acTrans As Transaction = ActDbs.TransactionManager.TopTransaction
        '
        Dim FilExt As String = IO.Path.GetExtension(FilNam).ToUpper
        '
        Select Case FilExt
            ' Reads CGM records one at a time. VdcPrc, the text attachment, the text height and
            ' the text position carry over from record to record, so a record can rely on values
            ' set by an earlier one.
            Case Is = ".CGM"
                '
                Dim VdcPrc As Integer = 32
                Dim TxtAtt As Integer = 1
                ' Text height starts at 0.01 and changes only when a later text or height record
                ' supplies a new value.
                Dim TxtHgt As Double = 0.01
                ' The file is opened read-only, and the Using block closes it even when a record
                ' read throws.
                Using CgmStm As New IO.FileStream(FilNam, IO.FileMode.Open, IO.FileAccess.Read)
                Dim TxtX As Double
                Dim TxtY As Double
                ' The loop runs until the stream is used up or a class 0, ID 2 record is met,
                ' whichever comes first.
                While CgmStm.Position < CgmStm.Length
                    Dim CgmCmd As New CgmDriver.Command
                    ' LoadRecord consumes one whole record from the file stream. The parameter
                    ' bytes arrive as a separate MemoryStream, which is rewound so that every read
                    ' below starts at the first parameter byte.
                    CgmCmd.LoadRecord(CgmStm)
                    Dim ParStm As IO.MemoryStream = CgmCmd.Parameters
                    ParStm.Position = 0
                    ' Records are dispatched on class and then on ID. Any pair not listed is
                    ' ignored; its bytes have already been consumed by LoadRecord, so skipping it
                    ' needs no seek.
                    Select Case CgmCmd.ElementClass
                        Case 0
                            ' Within class 0, ID 1 is matched but does nothing, while ID 2 leaves
                            ' the read loop at once.
                            Select Case CgmCmd.ElementID
                                Case 1
                                Case 2
                                    Exit While
                            End Select
                        Case 1
                            Select Case CgmCmd.ElementID
                                Case 4
                                    ' Class 1, ID 4 sets the precision passed to every later
                                    ' ReadFX call. Coordinates read before such a record use the
                                    ' default of 32.
                                    VdcPrc = CgmDriver.BinaryUtil.ReadWord(ParStm)
                            End Select
                        Case 4
                            Select Case CgmCmd.ElementID
                                Case 1, 7
                                    ' The number of points is taken from the parameter length
                                    ' rather than from a count in the record. With VdcPrc 32, each
                                    ' point takes 32 \ 4 = 8 bytes, so 40 parameter bytes give 5
                                    ' points.
                                    Dim PntCnt As Integer = CInt(ParStm.Length \ (VdcPrc \ 4))
                                    Dim PntLst As New List(Of Point2d)
                                    For PntIdx As Integer = 1 To PntCnt
                                        Dim PntX As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                        Dim PntY As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                        ' Points whose X or Y converts to 32767 are dropped before
                                        ' the polyline is built. The vertex count therefore
                                        ' depends only on the points that are kept.
                                        If SupGenDouble.ToInteger(PntX) <> 32767 AndAlso SupGenDouble.ToInteger(PntY) <> 32767 Then
                                            PntLst.Add(New Point2d(PntX, PntY))
                                        End If
                                    Next
                                    ' Vertices are added in file order with zero bulge and zero
                                    ' widths, giving straight segments. ID 7 marks the polyline
                                    ' closed, and ID 1 leaves it open.
                                    Dim PolEnt As New Polyline(PntLst.Count)
                                    PolEnt.SetDatabaseDefaults(ActDbs)
                                    For VtxIdx As Integer = 0 To PntLst.Count - 1
                                        PolEnt.AddVertexAt(VtxIdx, PntLst(VtxIdx), 0, 0, 0)
                                    Next
                                    PolEnt.Closed = (CgmCmd.ElementID = 7)
                                    BlkSpc.AppendEntity(PolEnt)
                                    ' Each new entity is appended to the target record first and
                                    ' then registered with the caller's transaction, so it is
                                    ' committed or discarded with that transaction.
                                    acTrans.AddNewlyCreatedDBObject(PolEnt, True)
                                Case 4, 5
                                    ' Both text layouts read from the start of the parameters. The
                                    ' text position is stored in the shared TxtX and TxtY, which
                                    ' keep their values from one text record to the next.
                                    ParStm.Position = 0
                                    Dim TxtStr As String = ""
                                    If CgmCmd.ElementID = 4 Then
                                        ' ID 4 reads X and Y, skips 3 bytes, and takes the rest of
                                        ' the parameters as the string. Its attachment is set to
                                        ' 1.
                                        TxtX = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                        TxtY = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                        ParStm.Position += 3
                                        TxtAtt = 1
                                        ' The StreamReader decodes everything left in the
                                        ' parameter stream as text, using its default encoding
                                        ' detection.
                                        TxtStr = New IO.StreamReader(ParStm).ReadToEnd
                                    ElseIf CgmCmd.ElementID = 5 Then
                                        ' ID 5 reads one value and discards it, then reads the
                                        ' height, then the X and Y position. It skips 3 bytes and
                                        ' takes the rest as the string. Its attachment is set to
                                        ' 2.
                                        CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                        TxtHgt = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                        TxtAtt = 2
                                        TxtX = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                        TxtY = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                        ParStm.Position += 3
                                        TxtStr = New IO.StreamReader(ParStm).ReadToEnd
                                    End If
                                    ' An MText entity is created only when SupExtStrings.IsValid
                                    ' accepts the decoded string. The position, height and
                                    ' attachment come from whichever record last set them.
                                    If SupExtStrings.IsValid(TxtStr) Then
                                        Dim TxtEnt As New MText
                                        TxtEnt.SetDatabaseDefaults(ActDbs)
                                        ' The integer 1 or 2 set by the text branch above is
                                        ' assigned straight to the attachment property.
                                        TxtEnt.Attachment = TxtAtt
                                        TxtEnt.Location = New Point3d(TxtX, TxtY, 0)
                                        TxtEnt.TextHeight = TxtHgt
                                        TxtEnt.Contents = TxtStr
                                        BlkSpc.AppendEntity(TxtEnt)
                                        acTrans.AddNewlyCreatedDBObject(TxtEnt, True)
                                    End If
                                Case 11
                                    ' Two opposite corners are read, and the rectangle is drawn as
                                    ' a closed four-vertex polyline. Corners (0,0) and (4,3) give
                                    ' the vertices (0,0), (0,3), (4,3) and (4,0).
                                    Dim RecX1 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim RecY1 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim RecX2 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim RecY2 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim RecEnt As New Polyline(4)
                                    RecEnt.SetDatabaseDefaults(ActDbs)
                                    RecEnt.AddVertexAt(0, New Point2d(RecX1, RecY1), 0, 0, 0)
                                    RecEnt.AddVertexAt(1, New Point2d(RecX1, RecY2), 0, 0, 0)
                                    RecEnt.AddVertexAt(2, New Point2d(RecX2, RecY2), 0, 0, 0)
                                    RecEnt.AddVertexAt(3, New Point2d(RecX2, RecY1), 0, 0, 0)
                                    RecEnt.Closed = True
                                    BlkSpc.AppendEntity(RecEnt)
                                    acTrans.AddNewlyCreatedDBObject(RecEnt, True)
                                Case 12
                                    ' A centre X, a centre Y and a radius are read in that order
                                    ' and copied to a Circle at Z 0.
                                    Dim CirX As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim CirY As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim CirRad As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim CirEnt As New Circle
                                    CirEnt.SetDatabaseDefaults(ActDbs)
                                    CirEnt.Center = New Point3d(CirX, CirY, 0)
                                    CirEnt.Radius = CirRad
                                    BlkSpc.AppendEntity(CirEnt)
                                    acTrans.AddNewlyCreatedDBObject(CirEnt, True)
                                Case 13
                                    Dim ArcX1 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim ArcY1 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim ArcX2 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim ArcY2 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim ArcX3 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    Dim ArcY3 As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    ' The arc is defined by three points. Its centre, radius and
                                    ' end angles are copied to the Arc entity, running counterclockwise.
                                    Dim ArcGeo As New CircularArc2d(New Point2d(ArcX1, ArcY1), New Point2d(ArcX2, ArcY2), New Point2d(ArcX3, ArcY3))
                                    Dim ArcEnt As New Arc
                                    ArcEnt.SetDatabaseDefaults(ActDbs)
                                    ArcEnt.Center = New Point3d(ArcGeo.Center.X, ArcGeo.Center.Y, 0)
                                    ArcEnt.Radius = ArcGeo.Radius
                                    ' The sign of this cross product gives the turn direction of
                                    ' the three points. For (1,0), (0,1), (-1,0) it is (0-1)(0-0)
                                    ' - (1-0)(-1-1) = 2, which is positive. The arc then starts at
                                    ' atan2(0,1) = 0 and ends at atan2(0,-1) = π, passing through
                                    ' (0,1). A negative or zero value swaps the start and end
                                    ' angles, so that the counterclockwise sweep still passes
                                    ' through the middle point.
                                    If (ArcX2 - ArcX1) * (ArcY3 - ArcY1) - (ArcY2 - ArcY1) * (ArcX3 - ArcX1) > 0 Then
                                        ArcEnt.StartAngle = Math.Atan2(ArcY1 - ArcGeo.Center.Y, ArcX1 - ArcGeo.Center.X)
                                        ArcEnt.EndAngle = Math.Atan2(ArcY3 - ArcGeo.Center.Y, ArcX3 - ArcGeo.Center.X)
                                    Else
                                        ArcEnt.StartAngle = Math.Atan2(ArcY3 - ArcGeo.Center.Y, ArcX3 - ArcGeo.Center.X)
                                        ArcEnt.EndAngle = Math.Atan2(ArcY1 - ArcGeo.Center.Y, ArcX1 - ArcGeo.Center.X)
                                    End If
                                    BlkSpc.AppendEntity(ArcEnt)
                                    acTrans.AddNewlyCreatedDBObject(ArcEnt, True)
                                Case 17
                                    ' Six values are read, but no entity is created for this
                                    ' element.
                                    CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                ' IDs 19 and 26 are matched but produce nothing.
                                Case 19, 26
                            End Select
                        Case 5
                            Select Case CgmCmd.ElementID
                                Case 15
                                    ' Zero and negative heights are ignored, so an earlier
                                    ' positive height stays in effect for later text.
                                    Dim NewHgt As Double = CgmDriver.BinaryUtil.ReadFX(ParStm, VdcPrc)
                                    If NewHgt > 0 Then
                                        TxtHgt = NewHgt
                                    End If
                            End Select
                    End Select
                End While
                ' Reaching this point counts as success, whether the loop ended on the class 0, ID
                ' 2 record or at the end of the stream.
                BolVal = True
                CgmStm.Close()
                End Using
                '
            Case Is = ".SHP"
                '
                Dim PctCur As Integer
                ' Both percentages start at 0, so the first progress bump comes when the reader
                ' first passes 1 percent of the file.
                Dim PctLst As Integer
                Dim MinPnt As GenTypeDef.PointXYZ
                Dim MaxPnt As GenTypeDef.PointXYZ
                ' Every point and polyline from the file goes onto a layer named after the file's
                ' base name, with colour ByLayer.
                Dim LayNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)
                ' BinaryReader reads little-endian values. The fields passed through EndianInteger
                ' are the big-endian ones in this layout.
                Dim BinRdr As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                ProgressInit(ActEdt, "Processing: ", 100)
                ' The first big-endian Int32 must equal 9994. Otherwise no records are read, yet
                ' the branch still returns True once the reader is closed.
                If EndianInteger(BinRdr.ReadInt32) = 9994 Then
                    ' Header fields not needed here are read and discarded. Together with the
                    ' checked value, the header is consumed as nine Int32 values and eight Double
                    ' values, 100 bytes in all.
                    BinRdr.ReadInt32()
                    BinRdr.ReadInt32()
                    BinRdr.ReadInt32()
                    BinRdr.ReadInt32()
                    BinRdr.ReadInt32()
                    EndianInteger(BinRdr.ReadInt32)
                    BinRdr.ReadInt32()
                    BinRdr.ReadInt32()
                    ' The header's bounding box is read in the order min X, min Y, max X, max Y,
                    ' min Z and max Z. The two remaining doubles are skipped.
                    MinPnt.X = BinRdr.ReadDouble
                    MinPnt.Y = BinRdr.ReadDouble
                    MaxPnt.X = BinRdr.ReadDouble
                    MaxPnt.Y = BinRdr.ReadDouble
                    MinPnt.Z = BinRdr.ReadDouble
                    MaxPnt.Z = BinRdr.ReadDouble
                    BinRdr.ReadDouble()
                    BinRdr.ReadDouble()
                    ' Records are read until a seek lands at or beyond the end of the stream.
                    Dim EndFil As Boolean = False
                    Do
                        ' The big-endian record number is read and discarded.
                        EndianInteger(BinRdr.ReadInt32)
                        ' The record length is stored as a count of 16-bit words, so it is doubled
                        ' to give bytes. A stored length of 28 means 56 bytes follow.
                        Dim RecLen As Integer = EndianInteger(BinRdr.ReadInt32) * 2
                        ' RecPos marks the first byte after the 8-byte record header. The seek at
                        ' the end of the record is measured from here, so each record is fully
                        ' skipped however much of it was actually parsed.
                        Dim RecPos As Integer = CInt(BinRdr.BaseStream.Position)
                        ' The shape type is little-endian and decides how the rest of the record
                        ' is read.
                        Dim ShpTyp As Integer = BinRdr.ReadInt32
                        Select Case ShpTyp
                            ' Type 1 reads X and Y. Type 9 also reads Z. Type 11 reads X, Y, Z and
                            ' one more double that is not used. Z stays 0 for type 1.
                            Case 1, 9, 11
                                Dim PntX As Double = 0
                                Dim PntY As Double = 0
                                Dim PntZ As Double = 0
                                If ShpTyp = 1 Then
                                    PntX = BinRdr.ReadDouble
                                    PntY = BinRdr.ReadDouble
                                ElseIf ShpTyp = 9 Then
                                    PntX = BinRdr.ReadDouble
                                    PntY = BinRdr.ReadDouble
                                    PntZ = BinRdr.ReadDouble
                                ElseIf ShpTyp = 11 Then
                                    PntX = BinRdr.ReadDouble
                                    PntY = BinRdr.ReadDouble
                                    PntZ = BinRdr.ReadDouble
                                    BinRdr.ReadDouble()
                                End If
                                Dim InsPnt As New Point3d(PntX, PntY, PntZ)
                                ' The point gets database defaults, colour ByLayer and the
                                ' file-named layer, and it is registered with the caller's
                                ' transaction before the Using block ends.
                                Using DbPnt As New DBPoint(InsPnt)
                                    DbPnt.SetDatabaseDefaults()
                                    DbPnt.ColorIndex = SupExtColorAcd.ColorByLayer
                                    ' LayerAdd is called for each point with the same name and the
                                    ' argument -1.
                                    DbPnt.LayerId = LayerAdd(ActDbs, LayNam, -1)
                                    BlkSpc.AppendEntity(DbPnt)
                                    acTrans.AddNewlyCreatedDBObject(DbPnt, True)
                                End Using
                            ' These types share one layout: a bounding box, a part count, a point
                            ' count, the part start indices and then interleaved X,Y pairs. Types
                            ' 10, 13 and 15 follow this with a Z block, and 13 and 15 then add an
                            ' M block.
                            Case 3, 5, 10, 13, 15, 23
                                ' The record's own bounding box overwrites the header's box in
                                ' MinPnt and MaxPnt.
                                MinPnt.X = BinRdr.ReadDouble
                                MinPnt.Y = BinRdr.ReadDouble
                                MaxPnt.X = BinRdr.ReadDouble
                                MaxPnt.Y = BinRdr.ReadDouble
                                Dim PrtCnt As Integer = BinRdr.ReadInt32
                                Dim PntCnt As Integer = BinRdr.ReadInt32
                                ' A record with zero parts or zero points draws nothing. The seek
                                ' at the end of the loop still moves past its bytes.
                                If PrtCnt > 0 And PntCnt > 0 Then
                                    Dim PrtArr(PrtCnt - 1) As Integer
                                    Dim XArr(PntCnt - 1) As Double
                                    Dim YArr(PntCnt - 1) As Double
                                    ' ZArr starts filled with zeros, so types that carry no Z
                                    ' block produce polylines at Z 0.
                                    Dim ZArr(PntCnt - 1) As Double
                                    Dim MArr(PntCnt - 1) As Double
                                    For PrtIdx As Integer = 0 To PrtCnt - 1
                                        PrtArr(PrtIdx) = BinRdr.ReadInt32
                                    Next
                                    ' X and Y are stored as interleaved pairs for each point, not
                                    ' as two separate arrays.
                                    For PntIdx As Integer = 0 To PntCnt - 1
                                        XArr(PntIdx) = BinRdr.ReadDouble
                                        YArr(PntIdx) = BinRdr.ReadDouble
                                    Next
                                    ' The two doubles before the Z values, and before the M
                                    ' values, are range values and are read only to move past
                                    ' them.
                                    If ShpTyp = 10 Or ShpTyp = 13 Or ShpTyp = 15 Then
                                        BinRdr.ReadDouble()
                                        BinRdr.ReadDouble()
                                        For PntIdx As Integer = 0 To PntCnt - 1
                                            ZArr(PntIdx) = BinRdr.ReadDouble
                                        Next
                                        If ShpTyp = 13 Or ShpTyp = 15 Then
                                            BinRdr.ReadDouble()
                                            BinRdr.ReadDouble()
                                            For PntIdx As Integer = 0 To PntCnt - 1
                                                MArr(PntIdx) = BinRdr.ReadDouble
                                            Next
                                        End If
                                    End If
                                    ' Each part runs from its start index up to the next part's
                                    ' start, and the last part runs to the point count. With
                                    ' PrtArr {0, 5} and 8 points, part 0 uses points 0 to 4 and
                                    ' part 1 uses points 5 to 7.
                                    For PrtNum As Integer = 0 To PrtCnt - 1
                                        Dim PrtLen As Integer = 0
                                        Dim PrtBeg As Integer = PrtArr(PrtNum)
                                        If PrtNum < PrtCnt - 1 Then
                                            PrtLen = PrtArr(PrtNum + 1) - PrtArr(PrtNum)
                                        Else
                                            PrtLen = PntCnt - PrtArr(PrtNum)
                                        End If
                                        Dim VtxLst As New List(Of Point3d)
                                        For VtxNum As Integer = 0 To PrtLen - 1
                                            VtxLst.Add(New Point3d(XArr(PrtBeg + VtxNum), YArr(PrtBeg + VtxNum), ZArr(PrtBeg + VtxNum)))
                                        Next
                                        ' Each part becomes its own lightweight polyline, built
                                        ' from the 3D vertex list with no bulges.
                                        With AddLwPolyline(BlkSpc, VtxLst, Nothing)
                                            .ColorIndex = SupExtColorAcd.ColorByLayer
                                            .LayerId = LayerAdd(ActDbs, LayNam, -1)
                                            ' Plinegen is set so that the linetype pattern runs on
                                            ' across vertices instead of restarting at each one.
                                            .Plinegen = True
                                        End With
                                    Next
                                End If
                            ' These types are matched but produce nothing; the seek below moves
                            ' past their content.
                            Case 0, 2, 4, 6, 7, 8, 12, 14
                        End Select
                        ' The progress percentage is position divided by length, times 100. At
                        ' byte 250,000 of a 1,000,000-byte file this gives 25. The bar is bumped
                        ' only when that whole-number percentage rises, so many small records do
                        ' not each redraw it.
                        PctCur = CInt(BinRdr.BaseStream.Position / BinRdr.BaseStream.Length * 100)
                        If PctCur > PctLst Then
                            ProgressBump(ActEdt)
                            PctLst = PctCur
                        End If
                        ' Seeking from RecPos by the stated length places the reader on the next
                        ' record header, whatever was or was not read from this record.
                        BinRdr.BaseStream.Seek(RecPos + RecLen, IO.SeekOrigin.Begin)
                        If BinRdr.BaseStream.Position >= BinRdr.BaseStream.Length Then
                            EndFil = True
                        End If
                    Loop Until EndFil
                End If
                ' The reader is closed, which also closes the underlying file stream, before the
                ' progress display is stopped.
                BinRdr.Close()
                ProgressStop(ActEdt)
                BolVal = True
                '
            Case Is = ".SLD"
                '
                Dim LstX As Short
                ' LstX and LstY hold the current pen position. The relative records below measure
                ' their offsets from it.
                Dim LstY As Short
                ' FileShare.ReadWrite lets the slide be opened even while another process holds it
                ' open for writing.
                Using SldStm As New IO.FileStream(FilNam, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    Using BinRdr As New IO.BinaryReader(SldStm)
                        ' The first 17 characters are read as the header text, and only files
                        ' whose header starts with "AutoCAD Slide" are parsed further.
                        Dim HdrStr As New String(BinRdr.ReadChars(17))
                        If HdrStr.StartsWith("AutoCAD Slide") Then
                            ' The two bytes after the header text must be 86 and 2. Any other pair
                            ' skips the file, and the branch still returns True.
                            Dim SldTyp As Byte = BinRdr.ReadByte
                            Dim SldLvl As Byte = BinRdr.ReadByte
                            If SldTyp = 86 AndAlso SldLvl = 2 Then
                                ' These header fields are read and discarded to reach the check
                                ' word.
                                BinRdr.ReadInt16()
                                BinRdr.ReadInt16()
                                BinRdr.ReadInt32()
                                BinRdr.ReadInt16()
                                ' The next Int16 is formatted as hex and compared with 1234.
                                ' Parsing continues only when its hex digits read 1234.
                                If Hex(BinRdr.ReadInt16) = 1234 Then
                                    ' Lines are drawn with colour 7 until a colour record changes
                                    ' it.
                                    Dim ClrIdx As Short = 7
                                    Dim PolCnt As Short = 0
                                    Dim PolFlg As Boolean = False
                                    ' The fill vertex arrays are used from index 1 upward. Index 0
                                    ' is never written.
                                    Dim PolX(256) As Short
                                    Dim PolY(256) As Short
                                    Dim X1 As Short
                                    Dim Y1 As Short
                                    Dim X2 As Short
                                    Dim Y2 As Short
                                    Dim OffX1 As Short
                                    Dim OffY1 As Short
                                    Dim OffX2 As Short
                                    Dim OffY2 As Short
                                    Do
                                        Dim RecPos As Integer = CInt(BinRdr.BaseStream.Position)
                                        ' Each record starts with two bytes. The second byte
                                        ' selects the kind of record, and the first is either data
                                        ' or part of a coordinate.
                                        Dim LowByt As Byte = BinRdr.ReadByte
                                        Dim HghStr As String = Hex(BinRdr.ReadByte)
                                        ' Hex gives upper-case digits without leading zeros. A
                                        ' one-character result therefore means a value below 16,
                                        ' and two-character results compared as text pass up to
                                        ' "7F". Second bytes from 0 to 7F mark a full vector
                                        ' record.
                                        If HghStr >= "0" AndAlso (HghStr.Length = 1 OrElse HghStr <= "7F") Then
                                            ' A full vector record starts at its first byte, so
                                            ' the reader steps back to RecPos and reads the four
                                            ' Int16 values from there.
                                            BinRdr.BaseStream.Seek(RecPos, IO.SeekOrigin.Begin)
                                            X1 = BinRdr.ReadInt16
                                            Y1 = BinRdr.ReadInt16
                                            X2 = BinRdr.ReadInt16
                                            Y2 = BinRdr.ReadInt16
                                            Dim Pnt1 As New Point3d(X1, Y1, 0)
                                            Dim Pnt2 As New Point3d(X2, Y2, 0)
                                            ' A line is drawn from the first coordinate pair to
                                            ' the second, and the pen moves to the first pair, not
                                            ' the second.
                                            AddLine(BlkSpc, Pnt1, Pnt2).ColorIndex = ClrIdx
                                            LstX = X1
                                            LstY = Y1
                                        ElseIf HghStr = "FB" Then
                                            ' This record carries four signed byte offsets: the
                                            ' low byte already read plus three more bytes. Both
                                            ' ends of the line are measured from the current pen
                                            ' position.
                                            Dim Byt1 As Byte = BinRdr.ReadByte
                                            Dim Byt2 As Byte = BinRdr.ReadByte
                                            Dim Byt3 As Byte = BinRdr.ReadByte
                                            ' A byte above 128 is read as negative: 250 gives
                                            ' -(256 - 250) = -6, while 10 stays 10.
                                            OffX1 = IIf(LowByt > 128, -(256 - LowByt), LowByt)
                                            OffY1 = IIf(Byt1 > 128, -(256 - Byt1), Byt1)
                                            OffX2 = IIf(Byt2 > 128, -(256 - Byt2), Byt2)
                                            OffY2 = IIf(Byt3 > 128, -(256 - Byt3), Byt3)
                                            ' With the pen at (100,50) and offsets (-6,2,4,-1),
                                            ' the line runs from (94,52) to (104,49) and the pen
                                            ' moves to (94,52).
                                            X1 = LstX + OffX1
                                            Y1 = LstY + OffY1
                                            X2 = LstX + OffX2
                                            Y2 = LstY + OffY2
                                            Dim Pnt1 As New Point3d(X1, Y1, 0)
                                            Dim Pnt2 As New Point3d(X2, Y2, 0)
                                            AddLine(BlkSpc, Pnt1, Pnt2).ColorIndex = ClrIdx
                                            LstX = X1
                                            LstY = Y1
                                        ElseIf HghStr = "FC" Then
                                            ' This record ends the slide, and nothing after it is
                                            ' read.
                                            Exit Do
                                        ElseIf HghStr = "FD" Then
                                            ' Fill records arrive in sequence. The first record
                                            ' with a non-positive Y opens a polygon, records with
                                            ' positive Y add vertices, and the next non-positive Y
                                            ' closes the polygon and draws its outline.
                                            Dim FilX As Short = BinRdr.ReadInt16
                                            Dim FilY As Short = BinRdr.ReadInt16
                                            ' Vertices are stored from index 1. PolCnt counts the
                                            ' vertices stored so far.
                                            If FilY > 0 Then
                                                PolCnt += 1S
                                                PolX(PolCnt) = FilX
                                                PolY(PolCnt) = FilY
                                            ElseIf Not PolFlg Then
                                                PolFlg = True
                                                ReDim PolX(256)
                                                ReDim PolY(256)
                                                PolCnt = 0
                                            Else
                                                PolFlg = False
                                                ' The outline is drawn as separate lines through
                                                ' each pair of consecutive stored vertices. With
                                                ' three vertices this gives the edges 1-2 and 2-3,
                                                ' and the closing edge below adds 3-1.
                                                For PolIdx As Short = 2 To PolCnt
                                                    X1 = PolX(PolIdx - 1)
                                                    Y1 = PolY(PolIdx - 1)
                                                    X2 = PolX(PolIdx)
                                                    Y2 = PolY(PolIdx)
                                                    Dim Pnt1 As New Point3d(X1, Y1, 0)
                                                    Dim Pnt2 As New Point3d(X2, Y2, 0)
                                                    AddLine(BlkSpc, Pnt1, Pnt2).ColorIndex = ClrIdx
                                                Next
                                                X1 = PolX(PolCnt)
                                                Y1 = PolY(PolCnt)
                                                X2 = PolX(1)
                                                Y2 = PolY(1)
                                                Dim Pnt3 As New Point3d(X1, Y1, 0)
                                                Dim Pnt4 As New Point3d(X2, Y2, 0)
                                                AddLine(BlkSpc, Pnt3, Pnt4).ColorIndex = ClrIdx
                                            End If
                                        ElseIf HghStr = "FE" Then
                                            ' This record is a short vector with two signed byte
                                            ' offsets: the low byte and one more byte. The line
                                            ' runs from the pen position to the pen position plus
                                            ' the offsets.
                                            Dim Byt1 As Byte = BinRdr.ReadByte
                                            OffX1 = IIf(LowByt > 128, -(256 - LowByt), LowByt)
                                            OffY1 = IIf(Byt1 > 128, -(256 - Byt1), Byt1)
                                            X1 = LstX
                                            Y1 = LstY
                                            X2 = LstX + OffX1
                                            Y2 = LstY + OffY1
                                            Dim Pnt1 As New Point3d(X1, Y1, 0)
                                            Dim Pnt2 As New Point3d(X2, Y2, 0)
                                            AddLine(BlkSpc, Pnt1, Pnt2).ColorIndex = ClrIdx
                                            ' Unlike the four-offset record, this record moves the
                                            ' pen to the end of the line, so consecutive short
                                            ' vectors chain into a connected stroke.
                                            LstX = X2
                                            LstY = Y2
                                        ElseIf HghStr = "FF" Then
                                            ' The low byte becomes the colour index for the lines
                                            ' drawn after this record.
                                            ClrIdx = LowByt
                                        End If
                                    Loop
                                End If
                            End If
                        End If
                        BinRdr.Close()
                    End Using
                    SldStm.Close()
                End Using
                ' Success is reported even when a header check failed and nothing was drawn.
                BolVal = True
                '
            Case Is = ".SVG"
                '
                Dim SkpFil As Boolean = True
                Dim FntSiz As Double = 0
                ' Long.MinValue marks a colour as unset, both for the stroke and for the fill.
                Dim StkClr As Long = Long.MinValue
                Dim StkWid As Double = 0
                Dim FilClr As Long = Long.MinValue
                Dim FntNam As String = "Arial"
                ' The stroke colour index for circles, ellipses and lines starts at 256. It
                ' changes whenever one of those elements gives a stroke attribute, and the new
                ' value carries over to the elements after it.
                Dim ClrIdx As Integer = 256
                ' One text record is reused for every text element, so a text element with no x or
                ' y attribute keeps the position of the text element before it.
                Dim TxtDat As New GenTypeDef.DsMtextX
                Dim CurPnt As GenTypeDef.PointXYZ
                Dim CirX, CirY, CirRad As Double
                Dim RadX, RadY, EllX, EllY As Double
                Dim LinX1, LinY1, LinX2, LinY2, LinWid As Double
                Dim BezBeg, BezCt1, BezCt2, BezEnd As GenTypeDef.PointXYZ
                Dim QudCtl, QudEnd As GenTypeDef.PointXYZ
                Dim RecWid, RecHgt As Double
                ' The whole file is read as one string, and tabs and line breaks are removed so
                ' that tags which span several lines become single tokens.
                Dim SvgTxt As String = IO.File.ReadAllText(FilNam)
                SvgTxt = SvgTxt.Replace(vbTab, "")
                SvgTxt = SvgTxt.Replace(vbLf, "")
                SvgTxt = SvgTxt.Replace(vbCr, "")
                SvgTxt = SvgTxt.Replace(vbCrLf, "")
                Dim TagLst As List(Of String)
                ' Runs of one to ten spaces between a closing and an opening bracket are removed,
                ' so that every tag boundary becomes "><" before the split below.
                For SpcCnt As Integer = 1 To 10
                    SvgTxt = SvgTxt.Replace(">" & StrDup(SpcCnt, " ") & "<", "><")
                Next
                ' A "¦" is inserted between adjacent tags and the text is split on it.
                ' "<svg><circle r=\"1\"/></svg>" gives "<svg>", "<circle r=\"1\"/>" and "</svg>".
                SvgTxt = SvgTxt.Replace("><", ">¦<")
                TagLst = New List(Of String)(SvgTxt.Split("¦"c))
                For Each TagStr As String In TagLst
                    ' Only tokens that both start with "<" and end with ">" are treated as tags. A
                    ' text element's content stays inside its token, because there is no "><"
                    ' between the content and its closing tag.
                    If TagStr.StartsWith("<") AndAlso TagStr.EndsWith(">") Then
                        ' The brackets are removed, then a trailing " /" or "/" of a self-closing
                        ' tag. "<circle r=\"1\" />" leaves "circle r=\"1\"".
                        TagStr = TagStr.Substring(1, TagStr.Length - 2)
                        If TagStr.EndsWith(" /") Then
                            TagStr = TagStr.Substring(0, TagStr.Length - 2)
                        ElseIf TagStr.EndsWith("/") Then
                            TagStr = TagStr.Substring(0, TagStr.Length - 1)
                        End If
                        TagStr = TagStr.Trim
                        ' Element names are matched by case-insensitive prefix in this order, and
                        ' the first match wins. So POLY covers both polyline and polygon, and G is
                        ' tried only after every other name.
                        If TagStr.ToUpper.StartsWith("CIRCLE") Then
                            ' Dropping the first seven characters removes the element name and the
                            ' space that follows it.
                            TagStr = TagStr.Substring(7)
                            Dim CenPnt As Point3d
                            ' Attributes are split on single spaces. Tokens without '=' are
                            ' skipped, as in the line, rect and g branches.
                            For Each AttStr As String In TagStr.Split(" "c)
                                If Not AttStr.Contains("=") Then Continue For
                                Dim AttArr() As String = AttStr.Split("="c)
                                ' The quotes are removed from each attribute value. Splitting on
                                ' "=" keeps only the text before a second "=", if there is one.
                                AttArr(1) = AttArr(1).Replace("""", "").Trim
                                Select Case AttArr(0).ToUpper
                                    Case "FILL"
                                        FilClr = Svg2Col(AttArr(1))
                                    Case "STROKE"
                                        ' A stroke of "none" gives Long.MinValue, which Math.Max
                                        ' turns into 0, so the colour index never goes negative.
                                        ClrIdx = Math.Max(Svg2Col(AttArr(1)), 0)
                                    Case "CX"
                                        ' A "cm" suffix is removed before conversion, so cx="2cm"
                                        ' gives 2. The value is a plain number, not converted to
                                        ' other units.
                                        CirX = CDbl(AttArr(1).Replace("cm", ""))
                                    Case "CY"
                                        ' Y values are negated throughout the SVG reader, flipping
                                        ' the picture so that it keeps its orientation with Y
                                        ' pointing up.
                                        CirY = 0 - CDbl(AttArr(1).Replace("cm", ""))
                                    Case "R"
                                        ' The centre and radius persist between circles, so a
                                        ' circle that omits one of them reuses the previous
                                        ' circle's value.
                                        CirRad = SupExtStrings.ToDouble(AttArr(1))
                                End Select
                            Next
                            CenPnt = New Point3d(CirX, CirY, 0)
                            AddCircle(BlkSpc, CenPnt, CirRad).Color = Value2Color(ClrIdx)
                            ' A fill is drawn in the fill colour as a closed two-vertex polyline
                            ' on half the radius with bulge 1 and width the radius. With r = 10
                            ' the band is 10 wide and covers radii 0 to 10 around the centre.
                            If FilClr > Long.MinValue Then
                                Dim VtxLst As New List(Of Point3d)(2)
                                Dim BlgLst As New List(Of Double)(2)
                                VtxLst.Add(New Point3d(CirX - CirRad / 2, CirY, 0))
                                BlgLst.Add(1)
                                VtxLst.Add(New Point3d(CirX + CirRad / 2, CirY, 0))
                                BlgLst.Add(1)
                                With AddLwPolyline(BlkSpc, VtxLst, BlgLst)
                                    .Closed = True
                                    .Color = Value2Color(FilClr)
                                    .ConstantWidth = CirRad
                                End With
                            End If
                        ElseIf TagStr.ToUpper.StartsWith("ELLIPSE") Then
                            ' Dropping the first eight characters removes "ellipse " before the
                            ' attributes are split.
                            TagStr = TagStr.Substring(8).Trim
                            Dim MajX, MajY, RadRat As Double
                            Dim CenPnt As Point3d
                            Dim MajAxs As Vector3d
                            For Each AttStr As String In TagStr.Split(" "c)
                                If Not AttStr.Contains("=") Then Continue For
                                Dim AttArr() As String = AttStr.Split("="c)
                                AttArr(1) = AttArr(1).Replace("""", "").Trim
                                Select Case UCase(AttArr(0))
                                    Case "FILL"
                                        FilClr = Svg2Col(AttArr(1))
                                    Case "STROKE"
                                        ClrIdx = Math.Max(Svg2Col(AttArr(1)), 0)
                                    Case "CX"
                                        EllX = CDbl(AttArr(1))
                                    Case "CY"
                                        EllY = -CDbl(AttArr(1))
                                    Case "RX"
                                        RadX = CDbl(AttArr(1))
                                    Case "RY"
                                        RadY = CDbl(AttArr(1))
                                End Select
                            Next
                            ' Equal radii give a ratio of 0.9999 instead of 1, with the major axis
                            ' along X.
                            If RadX = RadY Then
                                RadRat = 0.9999F
                                MajX = RadX
                                MajY = 0
                            ElseIf RadX > RadY Then
                                RadRat = RadY / RadX
                                MajX = RadX
                                MajY = 0
                            Else
                                RadRat = RadX / RadY
                                MajX = 0
                                MajY = RadY
                            End If
                            CenPnt = New Point3d(EllX, EllY, 0)
                            MajAxs = New Vector3d(MajX, MajY, 0)
                            AddEllipse(BlkSpc, CenPnt, MajAxs, RadRat).Color = Value2Color(ClrIdx)
                        ElseIf TagStr.ToUpper.StartsWith("LINE") Then
                            ' Dropping the first five characters removes "line " before the
                            ' attributes are split. The endpoints and stroke width persist from
                            ' the previous line element if they are missing.
                            TagStr = TagStr.Substring(5)
                            For Each AttStr As String In TagStr.Split(" "c)
                                If AttStr.Contains("=") Then
                                    Dim AttArr() As String = AttStr.Split("="c)
                                    AttArr(1) = AttArr(1).Replace("""", "").Trim
                                    Select Case UCase(AttArr(0))
                                        Case "FILL"
                                            FilClr = Svg2Col(AttArr(1))
                                        Case "STROKE"
                                            ClrIdx = Math.Max(Svg2Col(AttArr(1)), 0)
                                        Case "STROKE-WIDTH"
                                            LinWid = SupExtStrings.ToDouble(AttArr(1))
                                        Case "X1"
                                            LinX1 = CDbl(AttArr(1))
                                        Case "Y1"
                                            ' Both Y coordinates are negated, in the same way as
                                            ' in the other branches.
                                            LinY1 = -CDbl(AttArr(1))
                                        Case "X2"
                                            LinX2 = CDbl(AttArr(1))
                                        Case "Y2"
                                            LinY2 = -CDbl(AttArr(1))
                                    End Select
                                End If
                            Next
                            ' The line is written as a two-vertex polyline marked closed, with the
                            ' stroke width as its constant width and the stroke colour.
                            Dim VtxLst As New List(Of Point3d)(2)
                            VtxLst.Add(New Point3d(LinX1, LinY1, 0))
                            VtxLst.Add(New Point3d(LinX2, LinY2, 0))
                            With AddLwPolyline(BlkSpc, VtxLst, Nothing)
                                .Closed = True
                                .Color = Value2Color(ClrIdx)
                                .ConstantWidth = LinWid
                            End With
                        ElseIf TagStr.ToUpper.StartsWith("PATH") Then
                            ' Path attributes are split with SvgParse rather than on spaces,
                            ' because the value of d contains spaces that must stay inside one
                            ' attribute.
                            TagStr = TagStr.Substring(5).Trim
                            Dim CtlPnt As New GenTypeDef.PointXYZ
                            Dim PthCls As Boolean = False
                            Dim PthPts As New List(Of GenTypeDef.PointXYZ)
                            ' Attributes are handled in the order they appear. A stroke or
                            ' stroke-width that comes after d affects only the final polyline
                            ' written after the loop, not the subpaths already written when an M
                            ' command is reached.
                            For Each AttStr As String In SvgParse(TagStr)
                                Dim AttArr() As String = AttStr.Split("="c)
                                AttArr(1) = AttArr(1).Replace("""", "").Trim
                                Select Case UCase(AttArr(0))
                                    Case "D"
                                        ' For a d string longer than 1000 characters, a progress
                                        ' message is echoed before the normalisation below and
                                        ' again when it is done.
                                        If AttStr.Length > 1000 Then
                                            EchoString(ActEdt, "DS> Evaluating Long Path String ... ", False)
                                        End If
                                        Dim NewStr As String = ""
                                        Dim LstChr As String = ""
                                        ' Command letters are matched in upper case, so relative
                                        ' lower-case commands are found too. Letters outside this
                                        ' list are kept and later reach Case Else.
                                        Dim CmdLst As New List(Of String)(New String() {"C", "H", "L", "M", "Q", "S", "T", "V", "Z"})
                                        Dim TokIdx As Integer
                                        Dim TokLst As List(Of String)
                                        ' The path data is rebuilt character by character so that
                                        ' every command letter and every number becomes its own
                                        ' space-separated token. "M10,20L30-5" becomes "M 10 20 L
                                        ' 30-5" here, and the minus-sign pass below then gives "M
                                        ' 10 20 L 30 -5".
                                        For ChrIdx As Integer = 0 To AttArr(1).Length - 1
                                            Dim CurChr As String = AttArr(1).Substring(ChrIdx, 1)
                                            ' A space goes before a command letter that directly
                                            ' follows a digit, so that "20L" splits into "20 L".
                                            If CmdLst.Contains(CurChr.ToUpper) AndAlso Not NewStr.EndsWith(" ") AndAlso IsNumeric(LstChr) Then
                                                NewStr &= " "
                                            End If
                                            ' A space goes after a command letter unless a space
                                            ' already follows it, so that "M10" splits into "M
                                            ' 10".
                                            If CmdLst.Contains(LstChr.ToUpper) AndAlso CurChr <> " " AndAlso Not NewStr.EndsWith(" ") Then
                                                NewStr &= " "
                                            End If
                                            ' Commas become spaces, so a pair such as "10,20"
                                            ' gives two tokens.
                                            If CurChr = "," Then
                                                CurChr = " "
                                            End If
                                            NewStr &= CurChr
                                            LstChr = CurChr
                                        Next
                                        ' Repeated spaces are collapsed until only single spaces
                                        ' remain, so splitting on a space gives no empty tokens
                                        ' between values.
                                        While NewStr.Contains("  ")
                                            NewStr = NewStr.Replace("  ", " ")
                                        End While
                                        AttArr(1) = NewStr.Trim
                                        If AttStr.Length > 1000 Then
                                            EchoString(ActEdt, "DS> Evaluating Long Path String ... Done.", True)
                                        End If
                                        ' A minus sign right after a digit starts a new number.
                                        ' "30-5" becomes "30 -5", while a minus after a space or a
                                        ' command letter is left as it is.
                                        For DigVal As Byte = 0 To 9
                                            Dim OldTxt As String = DigVal.ToString & "-"
                                            Dim NewTxt As String = DigVal.ToString & " -"
                                            AttArr(1) = AttArr(1).Replace(OldTxt, NewTxt)
                                        Next
                                        TokIdx = 0
                                        TokLst = New List(Of String)(AttArr(1).Split(" "c))
                                        ' TokIdx always points at a command token. Each case reads
                                        ' the command's arguments from the tokens that follow it
                                        ' and then moves TokIdx past them.
                                        While TokIdx < TokLst.Count
                                            Dim TokStr As String = TokLst(TokIdx)
                                            Select Case TokStr
                                                Case "C", "c", "S", "s"
                                                    ' The absolute form reads three coordinate pairs,
                                                    ' two control points and an end point. It negates
                                                    ' each Y and starts the curve at the current point.
                                                    If TokStr = "C" Then
                                                        BezBeg = CurPnt
                                                        BezCt1 = GenTypeDef.XYZ2PNT(CDbl(TokLst(TokIdx + 1)), -CDbl(TokLst(TokIdx + 2)), 0)
                                                        BezCt2 = GenTypeDef.XYZ2PNT(CDbl(TokLst(TokIdx + 3)), -CDbl(TokLst(TokIdx + 4)), 0)
                                                        BezEnd = GenTypeDef.XYZ2PNT(CDbl(TokLst(TokIdx + 5)), -CDbl(TokLst(TokIdx + 6)), 0)
                                                    ElseIf TokStr = "c" Then
                                                        BezBeg = CurPnt
                                                        ' The relative form adds each pair to the current
                                                        ' point. Because Y is negated, a positive offset in
                                                        ' the file moves the point downward in the drawing.
                                                        BezCt1 = GenTypeDef.XYZ2PNT(CurPnt.X + CDbl(TokLst(TokIdx + 1)), CurPnt.Y + -CDbl(TokLst(TokIdx + 2)), 0)
                                                        BezCt2 = GenTypeDef.XYZ2PNT(CurPnt.X + CDbl(TokLst(TokIdx + 3)), CurPnt.Y + -CDbl(TokLst(TokIdx + 4)), 0)
                                                        BezEnd = GenTypeDef.XYZ2PNT(CurPnt.X + CDbl(TokLst(TokIdx + 5)), CurPnt.Y + -CDbl(TokLst(TokIdx + 6)), 0)
                                                    ElseIf TokStr = "S" Then
                                                        BezBeg = CurPnt
                                                        ' The first control point is derived through the
                                                        ' GenMath helpers from CtlPnt and the current point,
                                                        ' using the azimuth and distance from CtlPnt to the
                                                        ' current point. Only the second control point and
                                                        ' the end point come from the tokens.
                                                        BezCt1 = GenMath.PntPolarX(CurPnt, GenMath.AzimuthX(CtlPnt, CurPnt), GenMath.DistanceX(CtlPnt, CurPnt, False))
                                                        BezCt2 = GenTypeDef.XYZ2PNT(CDbl(TokLst(TokIdx + 1)), -CDbl(TokLst(TokIdx + 2)), 0)
                                                        BezEnd = GenTypeDef.XYZ2PNT(CDbl(TokLst(TokIdx + 3)), -CDbl(TokLst(TokIdx + 4)), 0)
                                                    ElseIf TokStr = "s" Then
                                                        BezBeg = CurPnt
                                                        BezCt1 = GenMath.PntPolarX(CurPnt, GenMath.AzimuthX(CtlPnt, CurPnt), GenMath.DistanceX(CtlPnt, CurPnt, False))
                                                        BezCt2 = GenTypeDef.XYZ2PNT(CurPnt.X + CDbl(TokLst(TokIdx + 1)), CurPnt.Y + -CDbl(TokLst(TokIdx + 2)), 0)
                                                        BezEnd = GenTypeDef.XYZ2PNT(CurPnt.X + CDbl(TokLst(TokIdx + 3)), CurPnt.Y + -CDbl(TokLst(TokIdx + 4)), 0)
                                                    End If
                                                    ' These are the power-basis coefficients of the
                                                    ' cubic curve, so that x(t) = CoeX3·t³ + CoeX2·t² +
                                                    ' CoeX1·t + start. For control X values 0, 1, 2 and
                                                    ' 3, CoeX1 = 3, CoeX2 = 3 - 3 = 0 and CoeX3 = 3 - 0
                                                    ' - 3 - 0 = 0, which gives x(t) = 3t.
                                                    Dim CoeX1 As Double = 3 * (BezCt1.X - BezBeg.X)
                                                    Dim CoeX2 As Double = 3 * (BezCt2.X - BezCt1.X) - CoeX1
                                                    Dim CoeX3 As Double = BezEnd.X - BezBeg.X - CoeX1 - CoeX2
                                                    Dim CoeY1 As Double = 3 * (BezCt1.Y - BezBeg.Y)
                                                    Dim CoeY2 As Double = 3 * (BezCt2.Y - BezCt1.Y) - CoeY1
                                                    Dim CoeY3 As Double = BezEnd.Y - BezBeg.Y - CoeY1 - CoeY2
                                                    Dim ParVal As Double = 0
                                                    Dim CrvX, CrvY As Double
                                                    ' The curve is sampled at t = 0, 0.05, 0.10 and
                                                    ' onward while t stays at or below 1. Because the
                                                    ' step is added repeatedly in floating point,
                                                    ' rounding decides whether t = 1 itself is sampled.
                                                    ' The end point is appended afterwards, so the curve
                                                    ' reaches it either way.
                                                    Do
                                                        CrvX = CoeX3 * ParVal ^ 3 + CoeX2 * ParVal ^ 2 + CoeX1 * ParVal + BezBeg.X
                                                        CrvY = CoeY3 * ParVal ^ 3 + CoeY2 * ParVal ^ 2 + CoeY1 * ParVal + BezBeg.Y
                                                        PthPts.Add(GenTypeDef.XYZ2PNT(CrvX, CrvY, 0))
                                                        ParVal += 0.05
                                                    Loop While ParVal <= 1
                                                    PthPts.Add(BezEnd)
                                                    ' The second control point is kept in CtlPnt for a
                                                    ' following S, s, T or t. CtlPnt is reset for each
                                                    ' path element but not between commands, so a smooth
                                                    ' curve after a straight segment uses the last
                                                    ' curve's control point, or the origin if there was
                                                    ' none.
                                                    CtlPnt = BezCt2
                                                    CurPnt = BezEnd
                                                    ' C and c use seven tokens (the letter and six
                                                    ' numbers), while S and s use five.
                                                    TokIdx += IIf(TokStr.ToUpper = "C", 7, 5)
                                                Case "H", "h"
                                                    If TokStr = "H" Then
                                                        ' H changes only X, and V changes only Y. The other
                                                        ' coordinate of the current point is kept, and the
                                                        ' new point is added as a vertex.
                                                        CurPnt.X = CDbl(TokLst(TokIdx + 1))
                                                    Else
                                                        CurPnt.X += CDbl(TokLst(TokIdx + 1))
                                                    End If
                                                    PthPts.Add(CurPnt)
                                                    TokIdx += 2
                                                Case "L", "l"
                                                    ' L and l read coordinate pairs until the next token
                                                    ' is a command or the token list runs out. "L 1 2 3
                                                    ' 4 M" adds (1,-2) and (3,-4), stops when it sees M,
                                                    ' and moves TokIdx forward by 5 so that it lands on
                                                    ' the M.
                                                    Dim PntOff As Integer = 0
                                                    Dim EndFlg As Boolean = False
                                                    While Not EndFlg
                                                        If TokStr = "L" Then
                                                            CurPnt.X = CDbl(TokLst(TokIdx + PntOff + 1))
                                                            CurPnt.Y = -CDbl(TokLst(TokIdx + PntOff + 2))
                                                            PthPts.Add(CurPnt)
                                                        Else
                                                            CurPnt.X += CDbl(TokLst(TokIdx + PntOff + 1))
                                                            CurPnt.Y += -CDbl(TokLst(TokIdx + PntOff + 2))
                                                            PthPts.Add(CurPnt)
                                                        End If
                                                        PntOff += 2
                                                        ' The check looks one token ahead of the pair just
                                                        ' read. The loop stops at the end of the list or
                                                        ' when that token is one of the known command
                                                        ' letters.
                                                        If TokIdx + PntOff >= TokLst.Count - 1 Then
                                                            EndFlg = True
                                                        ElseIf CmdLst.Contains(TokLst(TokIdx + PntOff + 1).ToUpper) Then
                                                            EndFlg = True
                                                        End If
                                                    End While
                                                    TokIdx += PntOff + 1
                                                Case "M", "m"
                                                    ' Points gathered before a move are written as their
                                                    ' own polyline, with the current closed flag, and
                                                    ' the flag is cleared for the next subpath.
                                                    If PthPts.Count > 0 Then
                                                        Dim PolDat As New GenTypeDef.DsPolylineX
                                                        GenPolyline.PolylineResizeX(PolDat, PthPts.Count, False)
                                                        PolDat.VtxPts = PthPts.ToArray
                                                        PolDat.Closed = PthCls
                                                        ' With no stroke set, StkClr is Long.MinValue and
                                                        ' colour 0 is used. The width comes from the path's
                                                        ' or group's stroke-width, and the linetype is fixed
                                                        ' to Continuous.
                                                        PolDat.Color = IIf(StkClr = Long.MinValue, 0, StkClr)
                                                        PolDat.Linetype = "Continuous"
                                                        PolDat.Width = StkWid
                                                        GenOther.PolyAddX(ActDbs, acTrans, BlkSpc, PolDat)
                                                        PthPts.Clear()
                                                        PthCls = False
                                                    End If
                                                    ' M moves the current point and records it as the
                                                    ' first vertex of the new subpath. Points gathered
                                                    ' before it are first drawn as their own polyline.
                                                    If TokStr = "M" Then
                                                        CurPnt.X = CDbl(TokLst(TokIdx + 1))
                                                        CurPnt.Y = 0 - CDbl(TokLst(TokIdx + 2))
                                                    Else
                                                        CurPnt.X += CDbl(TokLst(TokIdx + 1))
                                                        CurPnt.Y += -CDbl(TokLst(TokIdx + 2))
                                                    End If
                                                    PthPts.Add(CurPnt)
                                                    TokIdx += 3
                                                ' The quadratic curve starts at the current point. Q
                                                ' and q read a control point and an end point, while
                                                ' T and t read only an end point.
                                                Case "Q", "q", "T", "t"
                                                    Dim QudBeg As GenTypeDef.PointXYZ = CurPnt
                                                    If TokStr = "Q" Then
                                                        QudCtl.X = CDbl(TokLst(TokIdx + 1))
                                                        QudCtl.Y = -CDbl(TokLst(TokIdx + 2))
                                                        QudEnd.X = CDbl(TokLst(TokIdx + 3))
                                                        QudEnd.Y = -CDbl(TokLst(TokIdx + 4))
                                                    ElseIf TokStr = "q" Then
                                                        QudCtl.X = CurPnt.X + CDbl(TokLst(TokIdx + 1))
                                                        QudCtl.Y = CurPnt.Y + -CDbl(TokLst(TokIdx + 2))
                                                        QudEnd.X = CurPnt.X + CDbl(TokLst(TokIdx + 3))
                                                        QudEnd.Y = CurPnt.Y + -CDbl(TokLst(TokIdx + 4))
                                                    ElseIf TokStr = "T" Then
                                                        ' For T and t, the control point is derived through
                                                        ' the GenMath helpers from CtlPnt and the start
                                                        ' point, in the same way as the first control point
                                                        ' of S.
                                                        QudCtl = GenMath.PntPolarX(QudBeg, GenMath.AzimuthX(CtlPnt, QudBeg), GenMath.DistanceX(CtlPnt, QudBeg, False))
                                                        QudEnd.X = CDbl(TokLst(TokIdx + 1))
                                                        QudEnd.Y = -CDbl(TokLst(TokIdx + 2))
                                                    ElseIf TokStr = "t" Then
                                                        QudCtl = GenMath.PntPolarX(QudBeg, GenMath.AzimuthX(CtlPnt, QudBeg), GenMath.DistanceX(CtlPnt, QudBeg, False))
                                                        QudEnd.X = CurPnt.X + CDbl(TokLst(TokIdx + 1))
                                                        QudEnd.Y = CurPnt.Y + -CDbl(TokLst(TokIdx + 2))
                                                    End If
                                                    ' The step fraction runs from 0.05 to 0.95 in steps
                                                    ' of 0.05, as a Single. The start point is not added
                                                    ' again because it is already the last vertex, and
                                                    ' the end point is appended after the loop.
                                                    Dim ParStp As Single = 0.05F
                                                    Do
                                                        ' Each leg's length, scaled by ParStp, is passed to
                                                        ' PntOnLineX: first along start to control, then
                                                        ' control to end, then between those two points. The
                                                        ' third point is the vertex that gets recorded.
                                                        Dim PntA As GenTypeDef.PointXYZ = GenMath.PntOnLineX(QudBeg, QudCtl, GenMath.DistanceX(QudBeg, QudCtl, False) * ParStp)
                                                        Dim PntB As GenTypeDef.PointXYZ = GenMath.PntOnLineX(QudCtl, QudEnd, GenMath.DistanceX(QudCtl, QudEnd, False) * ParStp)
                                                        Dim PntC As GenTypeDef.PointXYZ = GenMath.PntOnLineX(PntA, PntB, GenMath.DistanceX(PntA, PntB, False) * ParStp)
                                                        PthPts.Add(PntC)
                                                        ParStp += 0.05F
                                                    Loop While ParStp <= 0.95F
                                                    PthPts.Add(QudEnd)
                                                    CtlPnt = QudCtl
                                                    CurPnt = QudEnd
                                                    ' Q and q use five tokens, while T and t use three.
                                                    TokIdx += IIf(TokStr.ToUpper = "Q", 5, 3)
                                                Case "V", "v"
                                                    If TokStr = "V" Then
                                                        ' The Y value is negated and, for v, added to the
                                                        ' current Y.
                                                        CurPnt.Y = -CDbl(TokLst(TokIdx + 1))
                                                    Else
                                                        CurPnt.Y += -CDbl(TokLst(TokIdx + 1))
                                                    End If
                                                    PthPts.Add(CurPnt)
                                                    TokIdx += 2
                                                ' Z or z marks the path closed, goes back to its
                                                ' first point and parsing goes on. An arc command or
                                                ' any other token reaches Case Else, which stops
                                                ' parsing.
                                                Case "Z", "z"
                                                    PthCls = True
                                                    If PthPts.Count > 0 Then CurPnt = PthPts(0)
                                                    TokIdx += 1
                                                Case Else
                                                    Exit While
                                            End Select
                                        End While
                                    ' Fill, stroke and stroke-width given on the path itself
                                    ' overwrite the shared values, which stay set for later
                                    ' elements until a closing group tag or the end of a path
                                    ' resets them.
                                    Case "FILL"
                                        FilClr = Svg2Col(AttArr(1))
                                    Case "STROKE"
                                        StkClr = Svg2Col(AttArr(1))
                                    Case "STROKE-WIDTH"
                                        StkWid = CDbl(AttArr(1))
                                End Select
                            Next
                            If PthPts.Count > 0 Then
                                ' With SkpFil True, FilClr is set to Long.MinValue here, so the
                                ' gathered points are written as a polyline. The shared fill
                                ' colour is also cleared for the elements that follow.
                                FilClr = IIf(SkpFil, Long.MinValue, FilClr)
                                If FilClr > Long.MinValue Then
                                    Dim HchDat As New GenTypeDef.DsHatchX
                                    ReDim HchDat.BndPts(PthPts.Count - 1)
                                    For PntIdx As Integer = 0 To PthPts.Count - 1
                                        HchDat.BndPts(PntIdx) = PthPts(PntIdx)
                                    Next
                                    If GenMath.PntEqualX(PthPts(0), PthPts(PthPts.Count - 1), False, 0.00000001) Then
                                        ReDim Preserve HchDat.BndPts(HchDat.BndPts.Length - 1)
                                    End If
                                    HchDat.Color = FilClr
                                    HchDat.HpName = "SOLID"
                                    HchDat.HpScale = 1
                                Else
                                    ' The last subpath is written with the stroke colour, or 0 if
                                    ' none is set, the stroke width, a Continuous linetype and the
                                    ' closed flag set by Z.
                                    Dim PolDat As New GenTypeDef.DsPolylineX
                                    GenPolyline.PolylineResizeX(PolDat, PthPts.Count, False)
                                    PolDat.VtxPts = PthPts.ToArray
                                    PolDat.Closed = PthCls
                                    PolDat.Color = IIf(StkClr = Long.MinValue, 0, StkClr)
                                    PolDat.Linetype = "Continuous"
                                    PolDat.Width = StkWid
                                    GenOther.PolyAddX(ActDbs, acTrans, BlkSpc, PolDat)
                                End If
                            End If
                            ' After each path the stroke colour returns to 256, so a stroke set by
                            ' an enclosing group does not carry on to the next element.
                            StkClr = 256
                        ElseIf TagStr.ToUpper.StartsWith("POLY") Then
                            ' Both polygon and polyline elements are read as points lists. Only
                            ' polygon closes the shape.
                            Dim PolCls As Boolean = TagStr.ToUpper.StartsWith("POLYGON")
                            ' Eight characters are removed whichever name matched. "polygon" plus
                            ' its space and "polyline" are both eight characters, and Trim removes
                            ' the space left after "polyline".
                            TagStr = TagStr.Substring(8).Trim
                            Dim PolDat As New GenTypeDef.DsPolylineX
                            For Each AttStr As String In SvgParse(TagStr)
                                Dim AttArr() As String = AttStr.Split("="c)
                                AttArr(1) = AttArr(1).Replace("""", "").Trim
                                Select Case UCase(AttArr(0))
                                    Case "FILL"
                                        FilClr = Svg2Col(AttArr(1))
                                    Case "STROKE"
                                        ' For these shapes the stroke colour is stored on the
                                        ' polyline itself, and "none" becomes 0. A fill is
                                        ' recorded in FilClr but is not drawn.
                                        PolDat.Color = Math.Max(Svg2Col(AttArr(1)), 0)
                                    Case "STROKE-WIDTH"
                                        PolDat.Width = CDbl(AttArr(1))
                                    Case "POINTS"
                                        Dim VtxLst As New List(Of GenTypeDef.PointXYZ)
                                        ' Points are split on single spaces and then on commas.
                                        ' "1,2 3,4" gives the vertices (1,-2) and (3,-4).
                                        Dim PntLst As New List(Of String)(AttArr(1).Split(" "c))
                                        For Each PntStr As String In PntLst
                                            Dim XyLst As New List(Of String)(PntStr.Split(","c))
                                            VtxLst.Add(GenTypeDef.XYZ2PNT(CDbl(XyLst(0)), 0 - CDbl(XyLst(1)), 0))
                                        Next
                                        ' The polyline is resized to the vertex count before its
                                        ' vertex array is replaced by the parsed points.
                                        GenPolyline.PolylineResizeX(PolDat, VtxLst.Count, False)
                                        PolDat.VtxPts = VtxLst.ToArray
                                End Select
                            Next
                            If PolCls Then
                                PolDat.Closed = True
                            End If
                            GenOther.PolyAddX(ActDbs, acTrans, BlkSpc, PolDat)
                        ElseIf TagStr.ToUpper.StartsWith("RECT") Then
                            TagStr = TagStr.Substring(5)
                            Dim RecPnt As New GenTypeDef.PointXYZ
                            Dim PolDat As New GenTypeDef.DsPolylineX
                            ' A four-vertex polyline is prepared before the attributes are read.
                            ' Width and height persist from the previous rect if they are missing.
                            GenPolyline.PolylineResizeX(PolDat, 4, False)
                            For Each AttStr As String In TagStr.Split(" "c)
                                If AttStr.Contains("=") Then
                                    Dim AttArr() As String = AttStr.Split("="c)
                                    AttArr(1) = AttArr(1).Replace("""", "").Trim
                                    Select Case UCase(AttArr(0))
                                        Case "FILL"
                                            FilClr = Svg2Col(AttArr(1))
                                        Case "STROKE"
                                            PolDat.Color = Math.Max(Svg2Col(AttArr(1)), 0)
                                        Case "X"
                                            RecPnt.X = CDbl(AttArr(1))
                                        Case "Y"
                                            RecPnt.Y = CDbl(AttArr(1))
                                        Case "WIDTH"
                                            RecWid = CDbl(AttArr(1))
                                        Case "HEIGHT"
                                            RecHgt = CDbl(AttArr(1))
                                        ' Corner radii are matched but ignored, so rounded
                                        ' rectangles come out square.
                                        Case "RX", "RY"
                                    End Select
                                End If
                            Next
                            ' The corners run from the top-left corner, going right, then down by
                            ' the height, then back. With x 10, y 20, width 30 and height 5, the
                            ' vertices are (10,-20), (40,-20), (40,-25) and (10,-25).
                            PolDat.VtxPts(0).X = RecPnt.X
                            PolDat.VtxPts(0).Y = 0 - RecPnt.Y
                            PolDat.VtxPts(1).X = RecPnt.X + RecWid
                            PolDat.VtxPts(1).Y = 0 - RecPnt.Y
                            PolDat.VtxPts(2).X = RecPnt.X + RecWid
                            PolDat.VtxPts(2).Y = 0 - RecPnt.Y - RecHgt
                            PolDat.VtxPts(3).X = RecPnt.X
                            PolDat.VtxPts(3).Y = 0 - RecPnt.Y - RecHgt
                            PolDat.Closed = True
                            GenOther.PolyAddX(ActDbs, acTrans, BlkSpc, PolDat)
                        ElseIf TagStr.ToUpper.StartsWith("TEXT") Then
                            TagStr = TagStr.Substring(5)
                            ' Text attributes go through SvgParse so that values containing
                            ' spaces, such as font names, stay in one piece.
                            For Each AttStr As String In SvgParse(TagStr)
                                If AttStr.Contains("=") Then
                                    Dim AttArr() As String = AttStr.Split("="c)
                                    AttArr(1) = AttArr(1).Replace("""", "").Trim
                                    Select Case UCase(AttArr(0))
                                        Case "FONT-FAMILY"
                                            FntNam = AttArr(1)
                                            ' A trailing semicolon is removed from the font name
                                            ' before it goes into the MText font code.
                                            If FntNam.EndsWith(";") Then
                                                FntNam = FntNam.Substring(0, FntNam.Length - 1)
                                            End If
                                        Case "FONT-SIZE"
                                            ' A "px" suffix is removed, and the size is converted
                                            ' as a Single.
                                            FntSiz = CSng(AttArr(1).Replace("px", ""))
                                        Case "X"
                                            TxtDat.InsPnt.X = CDbl(AttArr(1))
                                        Case "Y"
                                            TxtDat.InsPnt.Y = 0 - CDbl(AttArr(1))
                                        Case "STYLE"
                                            ' Within a style attribute, the text before the first
                                            ' colon picks the property and the text after it is
                                            ' the value. Only font-family and font-size are used.
                                            Dim StyArr() As String = AttArr(1).Split(":"c)
                                            Select Case UCase(Replace(StyArr(0), """", ""))
                                                Case "FONT-FAMILY"
                                                    FntNam = StyArr(1)
                                                    If FntNam.EndsWith(";") Then
                                                        FntNam = Mid(FntNam, 1, Len(FntNam) - 1)
                                                    End If
                                                Case "FONT-SIZE"
                                                    FntSiz = CSng(StyArr(1).Replace("""", "").Replace("px", ""))
                                            End Select
                                    End Select
                                End If
                            Next
                            ' The displayed text is whatever lies between the first ">" and the
                            ' first "<" in the tag token. The token "text x=\"1\">Hello</text"
                            ' gives "Hello".
                            If TagStr.Contains(">") AndAlso TagStr.Contains("<") Then
                                Dim GtPos As Object = TagStr.IndexOf(">")
                                Dim LtPos As Object = TagStr.IndexOf("<")
                                TxtDat.Text = TagStr.Substring(GtPos + 1, LtPos - GtPos - 1).Trim
                            End If
                            ' Every SVG text uses attachment 7. The "\f" font switch in the prefix
                            ' selects the current font name.
                            TxtDat.Attach = 7
                            TxtDat.Prefix = "\f" & FntNam & ";"
                            ' The MText height is 0.69 times the font size, so a 16 px font gives
                            ' a height of 11.04.
                            TxtDat.Height = FntSiz * 0.69
                            GenOther.MtextAddX(ActDbs, acTrans, BlkSpc, TxtDat)
                        ElseIf TagStr.ToUpper.StartsWith("G") Then
                            ' Group attributes are split on single spaces, so a value that
                            ' contains spaces is cut at its first space.
                            For Each AttStr As String In TagStr.Split(" "c)
                                If AttStr.Contains("=") Then
                                    Dim AttArr() As String = AttStr.Split("="c)
                                    AttArr(1) = AttArr(1).Replace("""", "").Trim
                                    Select Case AttArr(0).ToUpper
                                        Case "FILL"
                                            FilClr = Svg2Col(AttArr(1))
                                        Case "FONT-SIZE"
                                            FntSiz = CSng(AttArr(1).Replace("px", ""))
                                        Case "STROKE"
                                            StkClr = Svg2Col(AttArr(1))
                                        Case "STROKE-WIDTH"
                                            StkWid = CDbl(AttArr(1))
                                    End Select
                                End If
                            Next
                        ElseIf TagStr.ToUpper.StartsWith("/G") Then
                            FilClr = Long.MinValue
                            StkClr = 256
                            StkWid = 0
                        End If
                    End If
                Next
                ' The SVG branch reports success once every tag has been visited.
                BolVal = True
                '
        End Select
        '
        Return BolVal
        '
    End Function

    ''' <summary>
    ''' Converts an SVG colour string to an RGB value. Names are matched case-insensitively through
    ''' ToUpper, and "none" gives Long.MinValue (no colour; a stroke takes it as 0).
    ''' </summary>
    Private Function Svg2Col(ByVal StrVal As String) As Long
        '
        Dim RetVal As Long
        '
        Select Case StrVal.ToUpper
            Case Is = "NONE" : RetVal = Long.MinValue
            ' The values come from the Visual Basic RGB function, which packs red + green·256 +
            ' blue·65536. ALICEBLUE is therefore 240 + 63,488 + 16,711,680 = 16,775,408.
            Case Is = "ALICEBLUE" : RetVal = RGB(240, 248, 255)
            Case Is = "ANTIQUEWHITE" : RetVal = RGB(250, 235, 215)
            Case Is = "AQUA" : RetVal = RGB(0, 255, 255)
            Case Is = "AQUAMARINE" : RetVal = RGB(127, 255, 212)
            Case Is = "AZURE" : RetVal = RGB(240, 255, 255)
            Case Is = "BEIGE" : RetVal = RGB(245, 245, 220)
            Case Is = "BISQUE" : RetVal = RGB(255, 228, 196)
            Case Is = "BLACK" : RetVal = RGB(0, 0, 0)
            Case Is = "BLANCHEDALMOND" : RetVal = RGB(255, 235, 205)
            Case Is = "BLUE" : RetVal = RGB(0, 0, 255)
            Case Is = "BLUEVIOLET" : RetVal = RGB(138, 43, 226)
            Case Is = "BROWN" : RetVal = RGB(165, 42, 42)
            Case Is = "BURLYWOOD" : RetVal = RGB(222, 184, 135)
            Case Is = "CADETBLUE" : RetVal = RGB(95, 158, 160)
            Case Is = "CHARTREUSE" : RetVal = RGB(127, 255, 0)
            Case Is = "CHOCOLATE" : RetVal = RGB(210, 105, 30)
            Case Is = "CORAL" : RetVal = RGB(255, 127, 80)
            Case Is = "LIGHTPINK" : RetVal = RGB(255, 182, 193)
            Case Is = "LIGHTSALMON" : RetVal = RGB(255, 160, 122)
            Case Is = "LIGHTSEAGREEN" : RetVal = RGB(32, 178, 170)
            Case Is = "LIGHTSKYBLUE" : RetVal = RGB(135, 206, 250)
            Case Is = "LIGHTSLATEGRAY" : RetVal = RGB(119, 136, 153)
            ' The GRAY and GREY spellings are both accepted and give the same value, as with the
            ' other gray names.
            Case Is = "LIGHTSLATEGREY" : RetVal = RGB(119, 136, 153)
            Case Is = "LIGHTSTEELBLUE" : RetVal = RGB(176, 196, 222)
            Case Is = "LIGHTYELLOW" : RetVal = RGB(255, 255, 224)
            Case Is = "LIME" : RetVal = RGB(0, 255, 0)
            Case Is = "LIMEGREEN" : RetVal = RGB(50, 205, 50)
            Case Is = "LINEN" : RetVal = RGB(250, 240, 230)
            Case Is = "MAGENTA" : RetVal = RGB(255, 0, 255)
            Case Is = "MAROON" : RetVal = RGB(128, 0, 0)
            Case Is = "MEDIUMAQUAMARINE" : RetVal = RGB(102, 205, 170)
            Case Is = "MEDIUMBLUE" : RetVal = RGB(0, 0, 205)
            Case Is = "MEDIUMORCHID" : RetVal = RGB(186, 85, 211)
            Case Is = "CORNFLOWERBLUE" : RetVal = RGB(100, 149, 237)
            Case Is = "CORNSILK" : RetVal = RGB(255, 248, 220)
            Case Is = "CRIMSON" : RetVal = RGB(220, 20, 60)
            Case Is = "CYAN" : RetVal = RGB(0, 255, 255)
            Case Is = "DARKBLUE" : RetVal = RGB(0, 0, 139)
            Case Is = "DARKCYAN" : RetVal = RGB(0, 139, 139)
            Case Is = "DARKGOLDENROD" : RetVal = RGB(184, 134, 11)
            Case Is = "DARKGRAY" : RetVal = RGB(169, 169, 169)
            Case Is = "DARKGREEN" : RetVal = RGB(0, 100, 0)
            Case Is = "DARKGREY" : RetVal = RGB(169, 169, 169)
            Case Is = "DARKKHAKI" : RetVal = RGB(189, 183, 107)
            Case Is = "DARKMAGENTA" : RetVal = RGB(139, 0, 139)
            Case Is = "DARKOLIVEGREEN" : RetVal = RGB(85, 107, 47)
            Case Is = "DARKORANGE" : RetVal = RGB(255, 140, 0)
            Case Is = "DARKORCHID" : RetVal = RGB(153, 50, 204)
            Case Is = "DARKRED" : RetVal = RGB(139, 0, 0)
            Case Is = "DARKSALMON" : RetVal = RGB(233, 150, 122)
            Case Is = "DARKSEAGREEN" : RetVal = RGB(143, 188, 143)
            Case Is = "DARKSLATEBLUE" : RetVal = RGB(72, 61, 139)
            Case Is = "DARKSLATEGRAY" : RetVal = RGB(47, 79, 79)
            Case Is = "DARKSLATEGREY" : RetVal = RGB(47, 79, 79)
            Case Is = "DARKTURQUOISE" : RetVal = RGB(0, 206, 209)
            Case Is = "DARKVIOLET" : RetVal = RGB(148, 0, 211)
            Case Is = "DEEPPINK" : RetVal = RGB(255, 20, 147)
            Case Is = "DEEPSKYBLUE" : RetVal = RGB(0, 191, 255)
            Case Is = "DIMGRAY" : RetVal = RGB(105, 105, 105)
            Case Is = "DIMGREY" : RetVal = RGB(105, 105, 105)
            Case Is = "DODGERBLUE" : RetVal = RGB(30, 144, 255)
            Case Is = "FIREBRICK" : RetVal = RGB(178, 34, 34)
            Case Is = "FLORALWHITE" : RetVal = RGB(255, 250, 240)
            Case Is = "FORESTGREEN" : RetVal = RGB(34, 139, 34)
            Case Is = "FUCHSIA" : RetVal = RGB(255, 0, 255)
            Case Is = "GAINSBORO" : RetVal = RGB(220, 220, 220)
            Case Is = "GHOSTWHITE" : RetVal = RGB(248, 248, 255)
            Case Is = "GOLD" : RetVal = RGB(255, 215, 0)
            Case Is = "GOLDENROD" : RetVal = RGB(218, 165, 32)
            Case Is = "GRAY" : RetVal = RGB(128, 128, 128)
            Case Is = "GREY" : RetVal = RGB(128, 128, 128)
            Case Is = "GREEN" : RetVal = RGB(0, 128, 0)
            Case Is = "GREENYELLOW" : RetVal = RGB(173, 255, 47)
            Case Is = "HONEYDEW" : RetVal = RGB(240, 255, 240)
            Case Is = "HOTPINK" : RetVal = RGB(255, 105, 180)
            Case Is = "INDIANRED" : RetVal = RGB(205, 92, 92)
            Case Is = "INDIGO" : RetVal = RGB(75, 0, 130)
            Case Is = "IVORY" : RetVal = RGB(255, 255, 240)
            Case Is = "KHAKI" : RetVal = RGB(240, 230, 140)
            Case Is = "LAVENDER" : RetVal = RGB(230, 230, 250)
            Case Is = "LAVENDERBLUSH" : RetVal = RGB(255, 240, 245)
            Case Is = "MEDIUMPURPLE" : RetVal = RGB(147, 112, 219)
            Case Is = "MEDIUMSEAGREEN" : RetVal = RGB(60, 179, 113)
            Case Is = "MEDIUMSLATEBLUE" : RetVal = RGB(123, 104, 238)
            Case Is = "MEDIUMSPRINGGREEN" : RetVal = RGB(0, 250, 154)
            Case Is = "MEDIUMTURQUOISE" : RetVal = RGB(72, 209, 204)
            Case Is = "MEDIUMVIOLETRED" : RetVal = RGB(199, 21, 133)
            Case Is = "MIDNIGHTBLUE" : RetVal = RGB(25, 25, 112)
            Case Is = "MINTCREAM" : RetVal = RGB(245, 255, 250)
            Case Is = "MISTYROSE" : RetVal = RGB(255, 228, 225)
            Case Is = "MOCCASIN" : RetVal = RGB(255, 228, 181)
            Case Is = "NAVAJOWHITE" : RetVal = RGB(255, 222, 173)
            Case Is = "NAVY" : RetVal = RGB(0, 0, 128)
            Case Is = "OLDLACE" : RetVal = RGB(253, 245, 230)
            Case Is = "OLIVE" : RetVal = RGB(128, 128, 0)
            Case Is = "OLIVEDRAB" : RetVal = RGB(107, 142, 35)
            Case Is = "ORANGE" : RetVal = RGB(255, 165, 0)
            Case Is = "ORANGERED" : RetVal = RGB(255, 69, 0)
            Case Is = "ORCHID" : RetVal = RGB(218, 112, 214)
            Case Is = "PALEGOLDENROD" : RetVal = RGB(238, 232, 170)
            Case Is = "PALEGREEN" : RetVal = RGB(152, 251, 152)
            Case Is = "PALETURQUOISE" : RetVal = RGB(175, 238, 238)
            Case Is = "PALEVIOLETRED" : RetVal = RGB(219, 112, 147)
            Case Is = "PAPAYAWHIP" : RetVal = RGB(255, 239, 213)
            Case Is = "PEACHPUFF" : RetVal = RGB(255, 218, 185)
            Case Is = "PERU" : RetVal = RGB(205, 133, 63)
            Case Is = "PINK" : RetVal = RGB(255, 192, 203)
            Case Is = "PLUM" : RetVal = RGB(221, 160, 221)
            Case Is = "POWDERBLUE" : RetVal = RGB(176, 224, 230)
            Case Is = "PURPLE" : RetVal = RGB(128, 0, 128)
            Case Is = "RED" : RetVal = RGB(255, 0, 0)
            Case Is = "ROSYBROWN" : RetVal = RGB(188, 143, 143)
            Case Is = "ROYALBLUE" : RetVal = RGB(65, 105, 225)
            Case Is = "SADDLEBROWN" : RetVal = RGB(139, 69, 19)
            Case Is = "SALMON" : RetVal = RGB(250, 128, 114)
            Case Is = "SANDYBROWN" : RetVal = RGB(244, 164, 96)
            Case Is = "SEAGREEN" : RetVal = RGB(46, 139, 87)
            Case Is = "SEASHELL" : RetVal = RGB(255, 245, 238)
            Case Is = "SIENNA" : RetVal = RGB(160, 82, 45)
            Case Is = "SILVER" : RetVal = RGB(192, 192, 192)
            Case Is = "SKYBLUE" : RetVal = RGB(135, 206, 235)
            Case Is = "SLATEBLUE" : RetVal = RGB(106, 90, 205)
            Case Is = "SLATEGRAY" : RetVal = RGB(112, 128, 144)
            Case Is = "SLATEGREY" : RetVal = RGB(112, 128, 144)
            Case Is = "SNOW" : RetVal = RGB(255, 250, 250)
            Case Is = "SPRINGGREEN" : RetVal = RGB(0, 255, 127)
            Case Is = "STEELBLUE" : RetVal = RGB(70, 130, 180)
            Case Is = "TAN" : RetVal = RGB(210, 180, 140)
            Case Is = "TEAL" : RetVal = RGB(0, 128, 128)
            Case Is = "LAWNGREEN" : RetVal = RGB(124, 252, 0)
            Case Is = "LEMONCHIFFON" : RetVal = RGB(255, 250, 205)
            Case Is = "LIGHTBLUE" : RetVal = RGB(173, 216, 230)
            Case Is = "LIGHTCORAL" : RetVal = RGB(240, 128, 128)
            Case Is = "LIGHTCYAN" : RetVal = RGB(224, 255, 255)
            Case Is = "LIGHTGOLDENRODYELLOW" : RetVal = RGB(250, 250, 210)
            Case Is = "LIGHTGRAY" : RetVal = RGB(211, 211, 211)
            Case Is = "LIGHTGREEN" : RetVal = RGB(144, 238, 144)
            Case Is = "LIGHTGREY" : RetVal = RGB(211, 211, 211)
            Case Is = "THISTLE" : RetVal = RGB(216, 191, 216)
            Case Is = "TOMATO" : RetVal = RGB(255, 99, 71)
            Case Is = "TURQUOISE" : RetVal = RGB(64, 224, 208)
            Case Is = "VIOLET" : RetVal = RGB(238, 130, 238)
            Case Is = "WHEAT" : RetVal = RGB(245, 222, 179)
            Case Is = "WHITE" : RetVal = RGB(255, 255, 255)
            Case Is = "WHITESMOKE" : RetVal = RGB(245, 245, 245)
            Case Is = "YELLOW" : RetVal = RGB(255, 255, 0)
            Case Is = "YELLOWGREEN" : RetVal = RGB(154, 205, 50)
            Case Else
                ' Any other string is read as a seven-character hex colour. "#FF8000" gives red
                ' 255, green 128 and blue 0, which is 255 + 128·256 = 33,023. Strings of any other
                ' length return 0, the same value as black.
                If StrVal.Length = 7 Then
                    ' The first character is dropped without being checked. The remaining six
                    ' characters are read as three pairs of hex digits.
                    Dim TmpStr As String = StrVal.Substring(1, StrVal.Length - 1).ToUpper
                    ' CInt with an "&H" prefix reads each pair as hex. A pair that is not valid
                    ' hex makes CInt throw, and the exception reaches the SVG reader.
                    Dim RedVal As Integer = CInt("&H" & TmpStr.Substring(0, 2))
                    Dim GrnVal As Integer = CInt("&H" & TmpStr.Substring(2, 2))
                    Dim BluVal As Integer = CInt("&H" & TmpStr.Substring(4, 2))
                    RetVal = RGB(RedVal, GrnVal, BluVal)
                End If
        End Select
        '
        Return RetVal
        '
    End Function

    ''' <summary>
    ''' Splits an attribute string into chunks, each ending at a closing quote, so that values
    ''' containing spaces stay whole. "d=\"M 1 2\" stroke=\"red\"" gives the two chunks "d=\"M 1
    ''' 2\"" and "stroke=\"red\"".
    ''' </summary>
    Private Function SvgParse(ByVal inVal As String) As String()
        ' The output array starts with eight slots and is trimmed to the number of chunks found
        ' before it is returned.
        Dim OutVal(7) As String
        Dim vIdx As Short = 0
        Dim StrPos As Integer = 1
        Dim Spos0 As Integer
        Dim Spos1 As Integer
        '
        Dim LocStr As String
        '
        Dim Strng As Integer
        ' Characters are scanned with 1-based Mid positions, and opening and closing double quotes
        ' are paired.
        For Strng = 1 To Len(inVal)
            '
            LocStr = Mid(inVal, Strng, 1)
            If LocStr = Chr(34) Then
                ' The first quote of a pair only records its position. The second quote completes
                ' a chunk.
                If Spos0 = 0 Then
                    Spos0 = Strng
                Else
                    Spos1 = Strng
                    vIdx += 1S
                    If vIdx > OutVal.Length Then
                        ReDim Preserve OutVal(vIdx + 7)
                    End If
                    ' A chunk runs from StrPos, just after the previous chunk, up to and including
                    ' the closing quote. Trim removes the space that separates attributes.
                    OutVal(vIdx - 1) = Trim(Mid(inVal, StrPos, Spos1 - StrPos + 1))
                    Spos0 = 0
                    Spos1 = 0
                    ' The next chunk starts just after the closing quote, and the pair markers are
                    ' cleared.
                    StrPos = Strng + 1
                End If
            End If
        Next
        '
        ReDim Preserve OutVal(vIdx - 1)
        ' Text after the last closing quote, such as a text element's content, is not included in
        ' the chunks. A string with no quotes gives an empty array.
        Return OutVal
        '
    End Function

End Module
