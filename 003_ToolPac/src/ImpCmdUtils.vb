' Imports vector drawings from ESRI shapefiles, CGM metafiles, AutoCAD slides and SVG files as
' AutoCAD entities. ShapeFile picks a .shp file and writes its shapes straight into model space.
' VectorBlock picks a .sld, .cgm or .svg file and an insertion point, fills a newly added block
' definition with the drawing, and inserts that block at the point. Both commands open a
' transaction and hand the target BlockTableRecord to LoadFileData, which chooses a reader by file
' extension and takes that transaction as the top one when it registers entities. The SVG reader
' uses Svg2Col to turn colour words and hex codes into RGB values, Svg2Aci to map those values to
' colour indexes, and SvgParse to split quoted attributes. A load that throws leaves the
' transaction uncommitted, so its additions are rolled back when the Using block disposes it.
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Imports ToolPac.CgmDriver

''' <summary>
''' Holds the two import commands and the format readers they share. It has no fields, so each call
''' works only from its arguments and from the ActDbs and ActEdt members.
''' </summary>
Module ImpCmdUtils

    ''' <summary>
    ''' Lets the user pick one .shp file and loads every shape it decodes into model space, all
    ''' within one transaction.
    ''' </summary>
    Public Sub ShapeFile()

        Dim ofd As New Windows.Forms.OpenFileDialog

        ofd.Filter = "ESRI Shape Files (*.shp)|*.shp"
        ofd.Title = "Select File to Import"

        ' Cancelling the dialog ends the command before any transaction is started.
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then

            Dim FilNam As String = ofd.FileName

            ' LoadFileData gets this transaction through TopTransaction, so it must be called
            ' inside this Using. Commit is reached only when loading returns normally.
            Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BlkNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)

                Dim Bli As List(Of String) = BlockList(ActDbs, False, False)

                ' A name that matches an existing block, compared by Contains with its third
                ' argument True, is replaced by a DateTimeKey value, and the user is told about
                ' the swap.
                If Contains(Bli, BlkNam, True) Then
                    EchoString(ActEdt, "DS> Block [" & BlkNam & "] Exists, Using DateTimeKey !!!", True)
                    BlkNam = DateTimeKey(Nothing)
                End If

                ' Model space is opened for write because the readers append their entities to
                ' whichever record they are given.
                Dim CurBlkSpcRec As BlockTableRecord = ModelSpaceId(ActDbs).GetObject(OpenMode.ForWrite)
                ' The Boolean result is not checked here. For a .shp file, LoadFileData returns
                ' True even when the header test fails and nothing is drawn.
                LoadFileData(CurBlkSpcRec, FilNam)

                Trn.Commit()

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Imports a slide, CGM or SVG file as a new block definition and places one reference to it.
    ''' The order is file, then insertion point, then transaction, so cancelling either prompt exits
    ''' before anything is added to the drawing.
    ''' </summary>
    Public Sub VectorBlock()

        Using ofd As New Windows.Forms.OpenFileDialog
            Dim sFilter As New List(Of String)
            sFilter.Add("AutoCAD Slide Files (*.sld)")
            sFilter.Add("Computer Graphics Metafile (*.cgm)")
            sFilter.Add("Scalable Vector Graphics Files (*.svg)")
            ' The three descriptions are sorted alphabetically before ExtFilters builds the dialog
            ' filter from them. Their order in the dialog follows the sort, not the order they
            ' were added in.
            sFilter.Sort()

            ofd.Filter = ExtFilters(sFilter)
            ofd.Title = "Select Graphics File"
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then

                Dim FilNam As String = ofd.FileName

                Dim sPpo As New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
                Dim sPpr As PromptPointResult = ActEdt.GetPoint(sPpo)
                ' Any status but OK, such as Escape, ends the command while nothing has been
                ' created yet.
                If sPpr.Status <> PromptStatus.OK Then Exit Sub

                Using Trn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim BlkNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)

                    Dim Bli As List(Of String) = BlockList(ActDbs, False, False)

                    If Contains(Bli, BlkNam, True) Then
                        EchoString(ActEdt, "DS> Block [" & BlkNam & "] Exists, Using DateTimeKey !!!", True)
                        BlkNam = DateTimeKey(Nothing)
                    End If
                    ' BlockAdd creates the block definition under the checked name. Its record is
                    ' then the container that LoadFileData fills.
                    Dim nBlk As ObjectId = BlockAdd(ActDbs, BlkNam)
                    Dim CurBlkSpcRec As BlockTableRecord = nBlk.GetObject(OpenMode.ForWrite)
                    ' The reference is inserted only when LoadFileData returns True, and it
                    ' returns False only for an extension matching none of its four cases. The new
                    ' block definition is committed either way.
                    If LoadFileData(CurBlkSpcRec, FilNam) Then

                        ' The reference goes into the database's current space, not into the new
                        ' block, at sPpr.Value exactly as the prompt returned it.
                        Dim curSpace As BlockTableRecord = ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite)
                        ' AddInsert receives the new block record, the picked point and the values
                        ' 1.0 and 0.0. The returned reference is not used further.
                        Dim blkRef As BlockReference = AddInsert(curSpace, CurBlkSpcRec, sPpr.Value, 1.0, 0.0, Nothing)

                    End If

                    Trn.Commit()
                End Using
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Chooses a reader from the upper-cased extension of FilNam and appends the decoded entities
    ''' to BlkSpc. It returns True when one of the four known extensions was handled without an
    ''' exception, and False for any other extension. It takes the caller's open transaction from
    ''' TopTransaction, and entities created here are registered with it.
    ''' </summary>
    Public Function LoadFileData(BlkSpc As BlockTableRecord, FilNam As String) As Boolean
        Dim ReDat As Boolean = False

        ' With no open transaction Trn is Nothing, so callers must start one before calling this
        ' function, as both commands do.
        Dim Trn As Transaction = ActDbs.TransactionManager.TopTransaction

        Select Case IO.Path.GetExtension(FilNam).ToUpper

            ' Decodes a binary CGM file one element record at a time until the end-metafile
            ' element or the end of the stream. Integer precision, text height and the attachment
            ' index carry over from record to record in myAccuracy, TxtHgt and myIndex.
            Case ".CGM"

                Dim CgmStm As IO.FileStream
                ' These are the defaults until the file sets its own values: precision 32,
                ' attachment 1 (TopLeft) and a text height of 0.01.
                Dim myAccuracy As Integer = 32
                Dim myIndex As Integer = 1
                Dim TxtHgt As Double = 0.01

                ' The Finally below closes this stream however decoding ends: normally, by the
                ' GoTo, or by an exception. An exception still leaves the function without ReDat
                ' being set.
                CgmStm = New IO.FileStream(FilNam, IO.FileMode.Open, IO.FileAccess.Read)
                Try

                Do While CgmStm.Position < CgmStm.Length

                    ' Each Command reads one element record from the current stream position and
                    ' exposes the record's class, its ID and its parameter bytes as a memory
                    ' stream.
                    Dim CgmCmd As New CgmDriver.Command
                    CgmCmd.LoadRecord(CgmStm)
                    Dim CgmMem As System.IO.MemoryStream = CgmCmd.Parameters
                    Dim ParStr As String = New System.IO.StreamReader(CgmCmd.Parameters).ReadToEnd
                    ' The position is set back to 0 after the text read, so the decoders below
                    ' start at the first parameter byte.
                    CgmMem.Position = 0

                    Select Case CgmCmd.ElementClass

                        Case 0 ' delimiter elements
                            Select Case CgmCmd.ElementID
                                Case 1 ' begin metafile
                                Case 2 ' end metafile
                                    ' The end-metafile element jumps past the loop to EndGrfFil,
                                    ' so any bytes after it are never read.
                                    GoTo EndGrfFil
                            End Select

                        Case 1 ' metafile descriptor elements
                            Select Case CgmCmd.ElementID
                                Case 4 ' integer precision
                                    ' The precision word sets how ReadFX reads every later
                                    ' coordinate and the divisor used for vertex counts below. It
                                    ' stays in force for the rest of the file.
                                    myAccuracy = BinaryUtil.ReadWord(CgmMem)
                            End Select

                        Case 2
                        Case 3
                        Case 4 ' graphical primitive elements
                            Select Case CgmCmd.ElementID
                                Case 1, 7 ' polyline, polygon
                                    ' Each vertex holds two coordinates, so a vertex takes
                                    ' myAccuracy \ 4 bytes, using integer division. With precision
                                    ' 32, a 48-byte parameter list gives 48 \ 8 = 6 vertices; with
                                    ' precision 16 it gives 48 \ 4 = 12.
                                    Dim VtxNbr As Integer = CgmMem.Length \ (myAccuracy \ 4)
                                    Dim VrtLst As New List(Of Autodesk.AutoCAD.Geometry.Point2d)
                                    For VtxIdx As Integer = 1 To VtxNbr
                                        Dim X, Y As Double
                                        X = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                        Y = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                        ' A vertex is skipped when its X or its Y gives
                                        ' Short.MaxValue (32767) through SupGenDouble.ToInteger.
                                        ' The polyline can therefore have fewer vertices than
                                        ' VtxNbr.
                                        If SupGenDouble.ToInteger(X) <> Short.MaxValue AndAlso SupGenDouble.ToInteger(Y) <> Short.MaxValue Then
                                            VrtLst.Add(New Point2d(X, Y))
                                        End If
                                    Next
                                    ' The lightweight polyline is sized to the kept vertices and
                                    ' gets zero start width, end width and bulge at each one.
                                    Dim LwPlyIid As New Polyline(VrtLst.Count)
                                    LwPlyIid.SetDatabaseDefaults(ActDbs)
                                    For VtxIdx As Integer = 0 To VrtLst.Count - 1
                                        LwPlyIid.AddVertexAt(VtxIdx, VrtLst(VtxIdx), 0.0, 0.0, 0.0)
                                    Next VtxIdx
                                    BlkSpc.AppendEntity(LwPlyIid)
                                    Trn.AddNewlyCreatedDBObject(LwPlyIid, True)

                                Case 4, 5 ' text, restricted text
                                    Dim XPos, YPos As Double

                                    ' Both text forms read from the first byte of their
                                    ' parameters.
                                    CgmMem.Position = 0
                                    Dim TxtMod As String = ""

                                    ' Plain text starts with its position. The rest of the
                                    ' parameters after the three skipped bytes becomes the
                                    ' content, and the attachment index is set to 1.
                                    If CgmCmd.ElementID = 4 Then
                                        XPos = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                        YPos = BinaryUtil.ReadFX(CgmMem, myAccuracy)

                                        ' Final flag and string length
                                        CgmMem.Position += 3
                                        myIndex = 1
                                        TxtMod = New IO.StreamReader(CgmMem).ReadToEnd

                                    ElseIf CgmCmd.ElementID = 5 Then
                                        ' Restricted text starts with two extents. The first is
                                        ' read only to move past it, and the second becomes the
                                        ' text height for this and every later text. The
                                        ' attachment index becomes 2, then the position follows.
                                        Dim CharHgt As Double
                                        CharHgt = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                        TxtHgt = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                        myIndex = 2
                                        XPos = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                        YPos = BinaryUtil.ReadFX(CgmMem, myAccuracy)

                                        CgmMem.Position += 3
                                        TxtMod = New IO.StreamReader(CgmMem).ReadToEnd
                                    End If
                                    ' IsValid checks the decoded string before any MText is made,
                                    ' so an element whose content fails that check adds nothing.
                                    If IsValid(TxtMod) Then
                                        Dim txtObj As New MText
                                        txtObj.SetDatabaseDefaults(ActDbs)
                                        ' The numeric index is cast to AttachmentPoint, where 1 is
                                        ' TopLeft and 2 is TopCenter.
                                        txtObj.Attachment = CType(myIndex, AttachmentPoint)
                                        txtObj.Location = New Point3d(XPos, YPos, 0.0)
                                        ' TxtHgt is whichever value came last: the starting 0.01,
                                        ' a positive character-height element, or the second
                                        ' extent of a restricted text.
                                        txtObj.TextHeight = TxtHgt
                                        txtObj.Contents = TxtMod
                                        BlkSpc.AppendEntity(txtObj)
                                        Trn.AddNewlyCreatedDBObject(txtObj, True)
                                    End If

                                Case 11 ' rectangle
                                    ' The two corner points are read in parameter order, RctBlc
                                    ' first and then RctTrc.
                                    Dim RctBlc As New Point2d(BinaryUtil.ReadFX(CgmMem, myAccuracy), BinaryUtil.ReadFX(CgmMem, myAccuracy))
                                    Dim RctTrc As New Point2d(BinaryUtil.ReadFX(CgmMem, myAccuracy), BinaryUtil.ReadFX(CgmMem, myAccuracy))
                                    Dim RctObj As New Polyline(4)
                                    RctObj.SetDatabaseDefaults(ActDbs)
                                    ' The vertices run from the first corner to the first X with
                                    ' the second Y, then to the second corner, then to the second
                                    ' X with the first Y. Corners (0,0) and (4,2) give (0,0),
                                    ' (0,2), (4,2), (4,0), and the polyline is closed back to the
                                    ' start.
                                    RctObj.AddVertexAt(0, New Point2d(RctBlc.X, RctBlc.Y), 0.0, 0.0, 0.0)
                                    RctObj.AddVertexAt(1, New Point2d(RctBlc.X, RctTrc.Y), 0.0, 0.0, 0.0)
                                    RctObj.AddVertexAt(2, New Point2d(RctTrc.X, RctTrc.Y), 0.0, 0.0, 0.0)
                                    RctObj.AddVertexAt(3, New Point2d(RctTrc.X, RctBlc.Y), 0.0, 0.0, 0.0)
                                    RctObj.Closed = True
                                    BlkSpc.AppendEntity(RctObj)
                                    Trn.AddNewlyCreatedDBObject(RctObj, True)

                                Case 12 ' circle

                                    ' Centre X, centre Y and radius are read in that order, each
                                    ' at the current precision.
                                    Dim CirRad, CirCen_X, CirCen_Y As Double
                                    CirCen_X = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    CirCen_Y = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    CirRad = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    Dim CirObj As New Circle
                                    CirObj.SetDatabaseDefaults(ActDbs)
                                    CirObj.Center = New Point3d(CirCen_X, CirCen_Y, 0.0)
                                    CirObj.Radius = CirRad
                                    BlkSpc.AppendEntity(CirObj)
                                    Trn.AddNewlyCreatedDBObject(CirObj, True)

                                Case 13 ' circular arc 3 point
                                    Dim P1_X, P1_Y, P2_X, P2_Y, P3_X, P3_Y As Double
                                    P1_X = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    P1_Y = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    P2_X = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    P2_Y = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    P3_X = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    P3_Y = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    ' CircularArc2d finds the centre and radius of the circle
                                    ' through the three points, with P2 lying on the arc between
                                    ' the two ends.
                                    Dim CrcRcr As New CircularArc2d(New Point2d(P1_X, P1_Y), New Point2d(P2_X, P2_Y), New Point2d(P3_X, P3_Y))
                                    Dim ArcObj As New Arc
                                    ArcObj.SetDatabaseDefaults(ActDbs)
                                    ArcObj.Center = New Point3d(CrcRcr.Center.X, CrcRcr.Center.Y, 0.0)
                                    ArcObj.Radius = CrcRcr.Radius
                                    ' The angles are those of the vectors from the centre to the
                                    ' end points, measured from the X axis. An AutoCAD arc runs
                                    ' counter-clockwise from StartAngle to EndAngle, so a
                                    ' clockwise arc has its ends swapped. Points (1,0), (0,1),
                                    ' (-1,0) give centre (0,0), a counter-clockwise arc and angles
                                    ' 0 to pi. The same points in reverse order are clockwise and
                                    ' produce the same 0 to pi arc.
                                    Dim AngP1 As Double = (New Point2d(P1_X, P1_Y) - CrcRcr.Center).Angle
                                    Dim AngP3 As Double = (New Point2d(P3_X, P3_Y) - CrcRcr.Center).Angle
                                    If CrcRcr.IsClockWise Then
                                        ArcObj.StartAngle = AngP3
                                        ArcObj.EndAngle = AngP1
                                    Else
                                        ArcObj.StartAngle = AngP1
                                        ArcObj.EndAngle = AngP3
                                    End If
                                    BlkSpc.AppendEntity(ArcObj)
                                    Trn.AddNewlyCreatedDBObject(ArcObj, True)

                                Case 17 ' ellipse
                                    Dim E_CTR_X, E_CTR_Y, E_CON1_X, E_CON1_Y, E_CON2_X, E_CON2_Y As Double
                                    E_CTR_X = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    E_CTR_Y = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    E_CON1_X = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    E_CON1_Y = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    E_CON2_X = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    E_CON2_Y = BinaryUtil.ReadFX(CgmMem, myAccuracy)

                                Case 19
                                Case 26

                                Case Else

                            End Select

                        Case 5 ' attribute elements
                            Select Case CgmCmd.ElementID
                                Case 15 ' character height
                                    Dim CurCharHeight As Double = BinaryUtil.ReadFX(CgmMem, myAccuracy)
                                    ' Only positive heights replace TxtHgt, so a zero or negative
                                    ' value keeps the previous height for later text.
                                    If CurCharHeight > 0.0 Then
                                        TxtHgt = CurCharHeight
                                    End If
                            End Select

                    End Select

                Loop
EndGrfFil:
                ' This is reached both through the GoTo and when the loop runs out of bytes, so
                ' either ending counts as a successful read.
                ReDat = True
                Finally
                CgmStm.Close()
                End Try

            ' Reads the main shapefile record by record. Point records become DBPoint entities,
            ' and each part of a line or polygon record becomes one lightweight polyline; all of
            ' them go on a layer named after the file. A file whose first word is not the file
            ' code draws nothing but is still reported as read.
            Case ".SHP"

                ' ESRI defines the format of a shapefile (*.shp) for storing geometry and
                ' the dBASE file (*.dbf) for storing attributes. The main file is a
                ' direct-access, variable-record-length file in which each record
                ' describes a shape with a list of its vertices.

                Dim alpha As IO.BinaryReader
                Dim IntNmb As Integer
                Dim RecNum As Integer
                Dim RecLen As Integer
                Dim CurPos As Integer
                Dim sType As Integer
                Dim Lim1, Lim2 As Integer
                Dim Rgfg As Boolean
                Dim PerDon As Integer
                Dim BlkNam As String
                Dim prt As Integer
                Dim PrmLst As Integer
                Dim prc As Integer
                Dim pt As Integer
                Dim MinX, MinY, MinZ As Double
                Dim MaxX, MaxY, MaxZ As Double
                Dim MesUre As Double

                ' The layer name is the file name without folder or extension, and LayerAdd is
                ' called with it for every entity drawn.
                BlkNam = IO.Path.GetFileNameWithoutExtension(FilNam)

                alpha = New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
                ' The progress meter is set up with 100 steps and is bumped below each time the
                ' read position passes a new whole percent.
                ProgressInit(ActEdt, "Processing: ", 100)

                ' File code 9994, stored as a big-endian integer
                IntNmb = SupGenConvert.EndianInteger(alpha.ReadInt32)

                'Shape Type

                '1   Point
                '3   PolyLine
                '5   Polygon
                '8   MultiPoint
                '11  PointZ
                '13  PolyLineZ
                '15  PolygonZ
                '18  MultiPointZ
                '21  PointM
                '23  PolyLineM
                '25  PolygonM
                '28  MultiPointM
                '31  MultiPatch

                If IntNmb = 9994 Then
                    ' Five unused integers
                    IntNmb = alpha.ReadInt32
                    IntNmb = alpha.ReadInt32
                    IntNmb = alpha.ReadInt32
                    IntNmb = alpha.ReadInt32
                    IntNmb = alpha.ReadInt32

                    ' File length in 16-bit words (big-endian)
                    Lim1 = SupGenConvert.EndianInteger(alpha.ReadInt32)

                    ' File version (little-endian)
                    Lim2 = alpha.ReadInt32

                    ' Shape type
                    IntNmb = alpha.ReadInt32

                    ' Bounding box: Xmin, Ymin, Xmax, Ymax, Zmin, Zmax, Mmin, Mmax
                    MinX = alpha.ReadDouble
                    MinY = alpha.ReadDouble
                    MaxX = alpha.ReadDouble
                    MaxY = alpha.ReadDouble
                    MinZ = alpha.ReadDouble
                    MaxZ = alpha.ReadDouble

                    ' The two M-range doubles complete the 100-byte header (4 + 20 + 4 + 4 + 4 +
                    ' 64), leaving the stream at the first record header.
                    MesUre = alpha.ReadDouble
                    MesUre = alpha.ReadDouble
                    ' Rgfg turns True once a record ends at or past the end of the stream, and
                    ' that ends the loop.
                    Rgfg = False

                    Do

                        ' Record header: record number and content length in 16-bit words (big-endian)
                        RecNum = SupGenConvert.EndianInteger(alpha.ReadInt32)
                        ' Content length is stored in 16-bit words, so doubling it gives bytes. A
                        ' length of 10 is 20 bytes, the size of a plain point record: 4 for the
                        ' type plus 8 each for X and Y.
                        RecLen = SupGenConvert.EndianInteger(alpha.ReadInt32) * 2

                        ' Store current position in the file - return here at the end of each record
                        CurPos = CInt(alpha.BaseStream.Position)

                        ' Each record's own type chooses the branch. Type 0, and any type without
                        ' a Case, reads nothing more and is passed over by the seek at the end of
                        ' the loop.
                        sType = alpha.ReadInt32

                        Select Case sType
                            Case 0   ' - NULL shape encountered.

                            Case 1, 9, 11  ' - POINT shape encountered.
                                Dim Xpnt, Ypnt, Zpnt As Double

                                Xpnt = 0.0
                                Ypnt = 0.0
                                Zpnt = 0

                                ' Type 1 holds X and Y only, so Z stays 0. Types 9 and 11 add Z,
                                ' and type 11 also holds an M value that is read but not drawn.
                                If sType = 1 Then
                                    Xpnt = alpha.ReadDouble
                                    Ypnt = alpha.ReadDouble
                                ElseIf sType = 9 Then
                                    Xpnt = alpha.ReadDouble
                                    Ypnt = alpha.ReadDouble
                                    Zpnt = alpha.ReadDouble
                                ElseIf sType = 11 Then
                                    Xpnt = alpha.ReadDouble
                                    Ypnt = alpha.ReadDouble
                                    Zpnt = alpha.ReadDouble
                                    MesUre = alpha.ReadDouble
                                End If

                                Dim NtwPnt As New DBPoint(New Autodesk.AutoCAD.Geometry.Point3d(Xpnt, Ypnt, Zpnt))

                                Try
                                    NtwPnt.SetDatabaseDefaults()
                                    ' ColorIndex 256 is ByLayer, so the point takes the colour of
                                    ' the layer named after the file.
                                    NtwPnt.ColorIndex = 256
                                    NtwPnt.LayerId = LayerAdd(ActDbs, BlkNam, -1)
                                    BlkSpc.AppendEntity(NtwPnt)
                                    Trn.AddNewlyCreatedDBObject(NtwPnt, True)

                                Finally
                                    If NtwPnt IsNot Nothing Then
                                        NtwPnt.Dispose()
                                    End If
                                End Try

                            Case 3, 5, 10, 13, 15, 23  ' - POLYLINE shape encountered.

                                Dim xMin, yMin, xMax, yMax, zMin, zMax As Double
                                Dim numPrt, numPts As Integer
                                Dim Parts() As Integer
                                Dim nPtx As Integer
                                Dim nPty() As Double
                                Dim nPtz() As Double
                                Dim nPtc() As Double
                                Dim nPtm() As Double
                                Dim AryPlyIid As Polyline

                                xMin = alpha.ReadDouble
                                yMin = alpha.ReadDouble
                                xMax = alpha.ReadDouble
                                yMax = alpha.ReadDouble

                                ' Number of parts and number of points
                                numPrt = alpha.ReadInt32
                                numPts = alpha.ReadInt32

                                ' Both counts must be positive, and the bytes left in the stream
                                ' must hold at least the part indexes (4 bytes each) and the
                                ' coordinate pairs (16 bytes each). CLng keeps the product exact:
                                ' 200,000,000 points need 3.2e9 bytes, which is past the Integer
                                ' range, so the check fails instead of overflowing. A record that
                                ' fails this check draws nothing.
                                If numPrt > 0 AndAlso numPts > 0 AndAlso
                                    CLng(numPrt) * 4 + CLng(numPts) * 16 <= alpha.BaseStream.Length - alpha.BaseStream.Position Then

                                    ' The four point arrays share each point's index. nPtc and
                                    ' nPtm stay 0 for types that carry no Z or M block.
                                    ReDim Parts(numPrt - 1)
                                    ReDim nPty(numPts - 1)
                                    ReDim nPtz(numPts - 1)
                                    ReDim nPtc(numPts - 1)
                                    ReDim nPtm(numPts - 1)

                                    ' - The index (0 based) of the first point for each part.
                                    For prt = 0 To numPrt - 1
                                        Parts(prt) = alpha.ReadInt32
                                    Next prt

                                    ' nPty takes the first double of each pair and nPtz the
                                    ' second. Below they become each vertex's X and Y, with nPtc
                                    ' as its Z.
                                    For pt = 0 To numPts - 1
                                        nPty(pt) = alpha.ReadDouble
                                        nPtz(pt) = alpha.ReadDouble
                                    Next pt

                                    ' Types 10, 13 and 15 carry a Z range and one Z per point
                                    ' after the pairs. Types 13 and 15 also carry an M range and
                                    ' one M per point, which are read but not drawn. Other types
                                    ' stop after the pairs, and their remaining record bytes are
                                    ' skipped by the seek.
                                    If sType = 10 Or sType = 13 Or sType = 15 Then

                                        zMin = alpha.ReadDouble
                                        zMax = alpha.ReadDouble
                                        For pt = 0 To numPts - 1
                                            nPtc(pt) = alpha.ReadDouble
                                        Next pt
                                        If sType = 13 Or sType = 15 Then
                                            MesUre = alpha.ReadDouble
                                            MesUre = alpha.ReadDouble
                                            For pt = 0 To numPts - 1
                                                nPtm(pt) = alpha.ReadDouble
                                            Next pt
                                        End If
                                    End If

                                    ' - read the points in each part
                                    For prt = 0 To numPrt - 1

                                        '- reset number of points in each part
                                        nPtx = 0

                                        ' get the start index of this part
                                        PrmLst = Parts(prt)

                                        ' A part runs from its start index up to the next part's
                                        ' start, and the last part runs to numPts. With 10 points
                                        ' and starts {0, 6}, the parts have 6 and 4 points.
                                        If prt < (numPrt - 1) Then
                                            ' - get the number of pts in this part
                                            nPtx = Parts(prt + 1) - Parts(prt)
                                        Else
                                            ' - get the number of pts in the last part
                                            nPtx = numPts - Parts(prt)
                                        End If

                                        ' This clamp keeps every index inside the arrays. A start
                                        ' below 0 or above numPts gives an empty part, and a count
                                        ' running past the end is cut short. With 10 points and
                                        ' starts {0, 12}, part 0 asks for 12 points and gets 10,
                                        ' while part 1 gets none. A start smaller than the one
                                        ' before it gives a negative count, and the loop below
                                        ' then adds no vertex.
                                        If PrmLst < 0 OrElse PrmLst > numPts Then
                                            nPtx = 0
                                        ElseIf nPtx > numPts - PrmLst Then
                                            nPtx = numPts - PrmLst
                                        End If

                                        Dim Lodpt As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                                        For prc = 0 To nPtx - 1
                                            Lodpt.Add(New Autodesk.AutoCAD.Geometry.Point3d(nPty(PrmLst + prc), nPtz(PrmLst + prc), nPtc(PrmLst + prc)))
                                        Next prc

                                        ' Each part becomes its own polyline, built in BlkSpc by
                                        ' AddLwPolyline from that part's points.
                                        AryPlyIid = AddLwPolyline(BlkSpc, Lodpt, Nothing)

                                        AryPlyIid.ColorIndex = 256
                                        AryPlyIid.LayerId = LayerAdd(ActDbs, BlkNam, -1)
                                        ' Plinegen makes the linetype pattern run continuously
                                        ' along all vertices instead of restarting at each one.
                                        AryPlyIid.Plinegen = True

                                    Next prt

                                End If 'NumPrt > 0 And NumPts > 0

                        End Select

                        ' The ratio is a Double that is rounded when assigned to Integer: position
                        ' 5,000 of 20,000 bytes gives 25. When a record jumps several percent, the
                        ' meter is bumped once, not once per percent.
                        Dim DatPct As Integer = (alpha.BaseStream.Position / alpha.BaseStream.Length) * 100
                        If DatPct > PerDon Then
                            ProgressBump(ActEdt)
                            PerDon = DatPct
                        End If

                        ' - return to next shape record
                        alpha.BaseStream.Seek(CurPos + RecLen, IO.SeekOrigin.Begin)
                        ' The seek above to CurPos plus RecLen moves past any bytes a branch did
                        ' not read, such as M values or unhandled types, so the next header is
                        ' always read at the record boundary. The first record's content starts at
                        ' 108, so with RecLen 20 the next header starts at 128.
                        If alpha.BaseStream.Position >= alpha.BaseStream.Length Then Rgfg = True
                    Loop While Rgfg = False
                End If

                ' The reader is closed and the meter stopped here, and ReDat becomes True even
                ' when the header test failed.
                alpha.Close()
                ProgressStop(ActEdt)
                ReDat = True

            ' Reads an AutoCAD slide and draws each vector as a Line in BlkSpc, using the slide's
            ' own integer coordinates unscaled. The drawing codes share a current point (CurntX,
            ' CurntY) and a current colour (rColor), so the order of the records decides where
            ' offset vectors land and what colour they get.
            Case ".SLD"

                ' FileShare.ReadWrite lets the slide be opened even while another process has it
                ' open for reading or writing.
                Using slide As New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Using reader As New BinaryReader(slide)

                        Dim ID As String = New String(reader.ReadChars(17))
                        ' A file is decoded only when its 17-character header starts with the text
                        ' AutoCAD Slide and the two following bytes are 86 and 2. Any other file
                        ' adds nothing and still returns True.
                        If ID.StartsWith("AutoCAD Slide") Then
                            Dim bMinor As Byte = reader.ReadByte()
                            Dim bMajor As Byte = reader.ReadByte()
                            If bMinor = 86 AndAlso bMajor = 2 Then

                                ' These header fields are read to move the stream to the first
                                ' record; only magicNum is tested.
                                Dim iniMaxY As Short = reader.ReadInt16()
                                Dim iniMaxX As Short = reader.ReadInt16()
                                Dim byteLen As Integer = reader.ReadInt32()
                                Dim vecLen As Short = reader.ReadInt16()
                                Dim magicNum As Short = reader.ReadInt16()

                                ' Hex turns the word into upper-case Hex text, which is converted
                                ' to Double and compared with 1234. The test therefore passes only
                                ' when the word's Hex digits read 1234.
                                If CType(Hex(magicNum), Double) = 1234 Then

                                    Dim CurntX As Short
                                    Dim CurntY As Short

                                    Dim rX1, rY1, rX2, rY2 As Short
                                    ' rColor starts at colour index 7 and keeps that value until
                                    ' an FF record sets another.
                                    Dim rColor As Short = 7
                                    ' An FD outline stores its points from index 1 upward. normIdx
                                    ' is the last filled index, and normVec tells whether an
                                    ' outline is being collected.
                                    Dim vectors As Short() = New Short(256) {}
                                    Dim counts As Short() = New Short(256) {}
                                    Dim normIdx As Short = 0
                                    Dim normVec As Boolean = False

                                    Do
                                        ' Each record starts with a two-byte word. startPos lets a
                                        ' full vector reread that word as the first of its
                                        ' coordinates.
                                        Dim startPos As Integer = reader.BaseStream.Position
                                        Dim byte1 As Byte = reader.ReadByte()
                                        ' A word whose high byte is 80 to FA matches no branch
                                        ' below and is passed over after these two bytes.
                                        Dim byte2 As Byte = reader.ReadByte()

                                        ' The opcode is the high byte of the next word, as Hex
                                        ' text: upper case, with no leading zero. The tests for FB
                                        ' to FF below compare these strings, not numbers.
                                        Dim opCode As String = Hex(byte2)

                                        ' A high byte from 0 to 7F
                                        ' marks a full vector. The reader rewinds and reads both
                                        ' end points as four Int16 values. byte1 and byte2 become
                                        ' the low and high bytes of rX1.
                                        If byte2 <= &H7F Then

                                            reader.BaseStream.Seek(startPos, SeekOrigin.Begin)
                                            rX1 = reader.ReadInt16()
                                            rY1 = reader.ReadInt16()
                                            rX2 = reader.ReadInt16()
                                            rY2 = reader.ReadInt16()

                                            Dim lnStt As New Point3d(rX1, rY1, 0)
                                            Dim lnEnd As New Point3d(rX2, rY2, 0)

                                            Dim LinIid As Line
                                            LinIid = AddLine(BlkSpc, lnStt, lnEnd)
                                            LinIid.ColorIndex = rColor

                                            ' The full vector's start point becomes the current
                                            ' point that later FB and FE offsets are added to.
                                            CurntX = rX1
                                            CurntY = rY1

                                        ElseIf opCode = "FB" Then
                                            Dim byte3 As Byte = reader.ReadByte()
                                            Dim byte4 As Byte = reader.ReadByte()
                                            Dim byte5 As Byte = reader.ReadByte()

                                            ' Bytes of 128 and above are read as negative, e.g. 250
                                            ' becomes -6.
                                            Dim R1X1 As Short = IIf(byte1 >= 128, (0 - (256 - byte1)), byte1)
                                            Dim R1Y1 As Short = IIf(byte3 >= 128, (0 - (256 - byte3)), byte3)
                                            Dim R1X2 As Short = IIf(byte4 >= 128, (0 - (256 - byte4)), byte4)
                                            Dim R1Y2 As Short = IIf(byte5 >= 128, (0 - (256 - byte5)), byte5)

                                            ' FB is an offset vector: byte1 and the three bytes
                                            ' after it are signed offsets of both end points from
                                            ' the current point. With current point (100, 50) and
                                            ' bytes 2, 3, 10, 0, the line runs from (102, 53) to
                                            ' (110, 50), and the current point moves to (102, 53),
                                            ' the new start point.
                                            rX1 = CurntX + R1X1
                                            rY1 = CurntY + R1Y1
                                            rX2 = CurntX + R1X2
                                            rY2 = CurntY + R1Y2

                                            Dim lnStt As New Point3d(rX1, rY1, 0)
                                            Dim lnEnd As New Point3d(rX2, rY2, 0)

                                            Dim LinIid As Line
                                            LinIid = AddLine(BlkSpc, lnStt, lnEnd)
                                            LinIid.ColorIndex = rColor

                                            CurntX = rX1
                                            CurntY = rY1

                                        ElseIf opCode = "FC" Then

                                            ' EndOfFile
                                            Exit Do

                                        ElseIf opCode = "FD" Then

                                            ' Begin Normal Vectors

                                            Dim lvX As Short = reader.ReadInt16()
                                            Dim lvY As Short = reader.ReadInt16()

                                            ' An FD record whose second value is zero or less
                                            ' toggles outline collection. The first such record
                                            ' starts a new outline with fresh arrays, and the next
                                            ' one draws it. An FD record with a positive second
                                            ' value appends its pair as the next outline point.
                                            If lvY <= 0 Then

                                                If normVec Then
                                                    normVec = False

                                                    For i As Short = 2 To normIdx
                                                        rX1 = vectors(i - 1)
                                                        rY1 = counts(i - 1)

                                                        rX2 = vectors(i)
                                                        rY2 = counts(i)

                                                        Dim tpe As String = IIf(i = 2, "B", "|")

                                                        Dim segStt As New Point3d(rX1, rY1, 0)
                                                        Dim segEnd As New Point3d(rX2, rY2, 0)

                                                        Dim segLin As Line
                                                        segLin = AddLine(BlkSpc, segStt, segEnd)
                                                        segLin.ColorIndex = rColor

                                                    Next

                                                    rX1 = vectors(normIdx)
                                                    rY1 = counts(normIdx)

                                                    rX2 = vectors(1)
                                                    rY2 = counts(1)

                                                    Dim lnStt As New Point3d(rX1, rY1, 0)
                                                    Dim lnEnd As New Point3d(rX2, rY2, 0)

                                                    Dim LinIid As Line
                                                    LinIid = AddLine(BlkSpc, lnStt, lnEnd)
                                                    LinIid.ColorIndex = rColor

                                                Else
                                                    normVec = True
                                                    vectors = New Short(256) {}
                                                    counts = New Short(256) {}
                                                    normIdx = 0
                                                End If
                                            Else

                                                ' normIdx is raised before storing, so the first
                                                ' point lands at index 1, matching the drawing loop
                                                ' that starts at 2.
                                                normIdx += 1
                                                vectors(normIdx) = lvX
                                                counts(normIdx) = lvY

                                            End If

                                        ElseIf opCode = "FE" Then

                                            Dim byte3 As Byte = reader.ReadByte()
                                            ' FE is a short offset: byte1 and one more byte give
                                            ' signed dx and dy. The line runs from the current
                                            ' point to the point offset by them, and its end
                                            ' becomes the new current point, so chained FE records
                                            ' form a connected path. From (10, 10), bytes 5 and
                                            ' 255 draw a line to (15, 9).
                                            Dim R2dx As Short = IIf(byte1 >= 128, (0 - (256 - byte1)), byte1)
                                            Dim R2dy As Short = IIf(byte3 >= 128, (0 - (256 - byte3)), byte3)

                                            rX1 = CurntX
                                            rY1 = CurntY

                                            rX2 = CurntX + R2dx
                                            rY2 = CurntY + R2dy

                                            Dim lnStt As New Point3d(rX1, rY1, 0)
                                            Dim lnEnd As New Point3d(rX2, rY2, 0)

                                            Dim LinIid As Line
                                            LinIid = AddLine(BlkSpc, lnStt, lnEnd)
                                            LinIid.ColorIndex = rColor

                                            CurntX = rX2
                                            CurntY = rY2

                                        ElseIf opCode = "FF" Then

                                            ' The low byte of the FF word becomes the colour index
                                            ' of every line drawn after it.
                                            rColor = byte1

                                        End If

                                    Loop While True
                                End If
                            End If
                        End If

                        reader.Close()
                    End Using
                    slide.Close()
                End Using
                ' The result is True for any slide file that could be opened and read, whether or
                ' not its header matched.
                ReDat = True

            ' Reads the SVG file as plain text rather than as XML: tags are found by splitting at
            ' each gap between > and <, and each tag is recognised by the start of its name.
            ' Colour, stroke width and font settings live in local variables across tags, so a
            ' value set by a group or an earlier shape stays in force for later shapes until /g
            ' resets some of them. SVG Y grows downward, so every Y value read is negated.
            Case ".SVG"

                ' Inkp stays True throughout, and later that makes every path go to the polyline
                ' branch.
                Dim Inkp As Boolean = True
                Dim FntSiz As Double = Nothing
                Dim StkWdt As Double = Nothing
                ' Long.MinValue marks no colour, the value Svg2Col returns for none. Stkclr 256
                ' means ByLayer until a stroke sets an index.
                Dim Stkcol As Long = Long.MinValue
                Dim fillcol As Long = Long.MinValue
                Dim fntabr As String = "Arial"
                Dim Stkclr As Integer = 256
                ' TxtInf is declared once for the whole file, so a text tag without x, y or
                ' content keeps those values from the previous text tag.
                Dim TxtInf As GenTypeDef.DsMtextX = Nothing

                Dim txt As String = IO.File.ReadAllText(FilNam)
                txt = txt.Replace(vbTab, "")
                txt = txt.Replace(vbLf, "")
                txt = txt.Replace(vbCr, "")
                txt = txt.Replace(vbCrLf, "")
                ' Runs of one to ten spaces between tags are removed, so that the split below
                ' finds >< at each such gap.
                For i As Integer = 1 To 10
                    txt = txt.Replace(">" & StrDup(i, " ") & "<", "><")
                Next

                ' The separator ¦ is put between tags and then used for the split, so
                ' <a><b>text</b> gives <a> and <b>text</b>. Text content therefore stays inside
                ' its tag's piece, where the TEXT branch finds it.
                txt = txt.Replace("><", ">¦<")
                Dim CmdLst As List(Of String) = New List(Of String)(txt.Split("¦"c))

                Dim line As String
                For Each line In CmdLst
                    ' Only pieces that start with < and end with > are handled. The angle brackets
                    ' and a trailing self-closing slash are removed before the tag name is tested.
                    If line.StartsWith("<") AndAlso line.EndsWith(">") Then
                        line = line.Substring(1, line.Length - 2)

                        If line.EndsWith(" /") Then
                            line = line.Substring(0, line.Length - 2)
                        ElseIf line.EndsWith("/") Then
                            line = line.Substring(0, line.Length - 1)
                        End If
                        line = line.Trim

                        ' Tag names are compared upper-cased by their start, so the order of these
                        ' tests decides which branch a name reaches.
                        If line.ToUpper.StartsWith("CIRCLE") Then

                            ' Substring(7) removes the name circle and one space, leaving the
                            ' attribute list.
                            line = line.Substring(7)
                            Dim seg As String
                            Dim pntgrp() As String
                            Dim CirCX, CirCY, CirRad As Double
                            ' Attributes here are split on spaces, then on '=', with quotes
                            ' removed from the value. A piece without '=' is skipped.
                            For Each seg In line.Split(" ")
                                If Not seg.Contains("=") Then Continue For
                                pntgrp = seg.Split("=")
                                pntgrp(1) = pntgrp(1).Replace("""", "").Trim
                                Select Case pntgrp(0).ToUpper
                                    Case "FILL"
                                        Stkcol = Svg2Col(pntgrp(1))
                                    Case "STROKE"
                                        Stkclr = Svg2Aci(Svg2Col(pntgrp(1)))
                                    Case "CX"
                                        ' cx and cy may carry a cm suffix, which is removed before
                                        ' the text is converted to Double. cy is negated to turn
                                        ' SVG's downward Y into drawing Y.
                                        CirCX = pntgrp(1).Replace("cm", "")
                                    Case "CY"
                                        CirCY = 0 - pntgrp(1).Replace("cm", "")
                                    Case "R"
                                        CirRad = ToDouble(pntgrp(1))
                                End Select
                            Next

                            Dim ptm As New Point3d(CirCX, CirCY, 0)

                            Dim cci As Circle

                            ' The circle outline takes the stroke colour index held in Stkclr,
                            ' which is 256 (ByLayer) until some tag sets a stroke.
                            cci = AddCircle(BlkSpc, ptm, CirRad)
                            cci.ColorIndex = Stkclr
                            ' A fill is drawn only while Stkcol holds a colour, whether it was set
                            ' by this tag or carried over from an earlier tag or group.
                            If Stkcol > Long.MinValue Then
                                Dim Lodpt As New List(Of Autodesk.AutoCAD.Geometry.Point3d)(2)
                                Dim LpnBlg As New List(Of Double)(2)
                                ' The fill is drawn in the fill colour as a closed two-vertex
                                ' polyline with bulge 1 at each vertex, which forms two half
                                ' circles on half the radius. For r = 10 the width is 10, so the
                                ' band covers radii 0 to 10.
                                Lodpt.Add(New Point3d(CirCX - CirRad / 2, CirCY, 0.0))
                                LpnBlg.Add(1.0)

                                Lodpt.Add(New Point3d(CirCX + CirRad / 2, CirCY, 0.0))
                                LpnBlg.Add(1.0)

                                Dim hvi As Polyline
                                hvi = AddLwPolyline(BlkSpc, Lodpt, LpnBlg)
                                hvi.Closed = True
                                hvi.ColorIndex = Svg2Aci(Stkcol)
                                hvi.ConstantWidth = CirRad

                            End If

                        ElseIf line.ToUpper.StartsWith("ELLIPSE") Then

                            ' Substring(8) removes the name ellipse and one space.
                            line = line.Substring(8).Trim
                            Dim seg As String
                            Dim pntgrp() As String
                            Dim ElpRat As Double
                            Dim ElpCX, ElpCY As Double
                            Dim EldWdt, EldLen As Double

                            For Each seg In line.Split(" ")
                                If Not seg.Contains("=") Then Continue For
                                pntgrp = seg.Split("=")
                                pntgrp(1) = pntgrp(1).Replace("""", "").Trim
                                Select Case UCase(pntgrp(0))
                                    Case "FILL"
                                        Stkcol = Svg2Col(pntgrp(1))
                                    Case "STROKE"
                                        Stkclr = Svg2Aci(Svg2Col(pntgrp(1)))
                                    Case "CX"
                                        ElpCX = pntgrp(1)
                                    Case "CY"
                                        ElpCY = -pntgrp(1)
                                    Case "RX"
                                        EldLen = pntgrp(1)
                                    Case "RY"
                                        EldWdt = pntgrp(1)
                                End Select
                            Next

                            Dim MjrX, MjrY As Double
                            ' An AutoCAD ellipse takes a major-axis vector and a ratio of minor to
                            ' major radius. The longer radius sets the axis, along X when rx is
                            ' larger and along Y when ry is larger. rx 20 with ry 5 gives axis
                            ' (20, 0) and ratio 0.25, and rx 5 with ry 20 gives axis (0, 20) and
                            ' ratio 0.25. Equal radii use the fixed ratio just under 1 written
                            ' here.
                            If EldLen = EldWdt Then
                                ElpRat = 0.9998999834060669 ' Deflt
                                MjrX = EldLen
                                MjrY = 0
                            ElseIf EldLen > EldWdt Then
                                ElpRat = EldWdt / EldLen
                                MjrX = EldLen
                                MjrY = 0
                            Else
                                ElpRat = EldLen / EldWdt
                                MjrX = 0
                                MjrY = EldWdt
                            End If

                            Dim ptm As New Point3d(ElpCX, ElpCY, 0)
                            Dim uvt As New Vector3d(MjrX, MjrY, 0)
                            Dim elp As Ellipse
                            elp = AddEllipse(BlkSpc, ptm, uvt, ElpRat)
                            elp.ColorIndex = Stkclr

                        ElseIf line.ToUpper.StartsWith("LINE") Then
                            ' Substring(5) removes the name line and one space. x1, y1 and x2, y2
                            ' become the two vertices, with the Y values negated.
                            line = line.Substring(5)
                            Dim seg As String
                            Dim pntgrp() As String
                            Dim NrtLtt, NrtLng, SthLtt, SthLng, LinWdt As Double
                            For Each seg In line.Split(" ")
                                If seg.Contains("=") Then
                                    pntgrp = seg.Split("=")
                                    pntgrp(1) = pntgrp(1).Replace("""", "").Trim
                                    Select Case UCase(pntgrp(0))
                                        Case "FILL"
                                            Stkcol = Svg2Col(pntgrp(1))
                                        Case "STROKE"
                                            Stkclr = Svg2Aci(Svg2Col(pntgrp(1)))
                                        Case "STROKE-WIDTH"
                                            LinWdt = ToDouble(pntgrp(1))
                                        Case "X1"
                                            NrtLtt = pntgrp(1)
                                        Case "Y1"
                                            NrtLng = -pntgrp(1)
                                        Case "X2"
                                            SthLtt = pntgrp(1)
                                        Case "Y2"
                                            SthLng = -pntgrp(1)
                                    End Select
                                End If
                            Next

                            Dim Lodpt As New List(Of Autodesk.AutoCAD.Geometry.Point3d)(2)
                            Lodpt.Add(New Point3d(NrtLtt, NrtLng, 0.0))
                            Lodpt.Add(New Point3d(SthLtt, SthLng, 0.0))

                            Dim lwp As Polyline
                            ' The segment is added as a two-vertex polyline so that stroke-width
                            ' can become its constant width; without a stroke-width the width
                            ' stays 0.
                            lwp = AddLwPolyline(BlkSpc, Lodpt, Nothing)
                            lwp.Closed = True
                            lwp.ColorIndex = Stkclr
                            lwp.ConstantWidth = LinWdt

                        ElseIf line.ToUpper.StartsWith("PATH") Then
                            ' A path's d data becomes one polyline per subpath. Curves are sampled
                            ' into points, straight commands add their end points, and each M that
                            ' arrives after points exist adds the finished subpath before starting
                            ' the next one.
                            line = line.Substring(5).Trim

                            Dim Pntprv As GenTypeDef.PointXYZ                 ' start point of the current curve
                            Dim Pnt1 As GenTypeDef.PointXYZ                   ' first control point
                            Dim Pnt2 As GenTypeDef.PointXYZ                   ' second control point
                            Dim Pnt3 As GenTypeDef.PointXYZ                   ' end point of the current curve
                            Dim Pntlst As GenTypeDef.PointXYZ                 ' last point added to the list
                            Dim Pntcur As GenTypeDef.PointXYZ = Nothing       ' last control point
                            Dim Closed As Boolean = False
                            Dim BezPnts As New List(Of GenTypeDef.PointXYZ)

                            Dim seg As String
                            Dim pntgrp() As String

                            ' SvgParse cuts the attribute list at closing quotes, so each seg is
                            ' one name="value" pair, in the order written.
                            For Each seg In SvgParse(line)
                                pntgrp = seg.Split("=")
                                pntgrp(1) = pntgrp(1).Replace("""", "").Trim
                                Select Case UCase(pntgrp(0))

                                    Case "D"

                                        ' A d value longer than 1000 characters gets a start
                                        ' message and a done message around the spacing pass,
                                        ' which walks the string one character at a time.
                                        If seg.Length > 1000 Then
                                            EchoString(ActEdt, "DS> Evaluating Long Path String ... ", False)
                                        End If

                                        ' Separate the command letters from the numbers with spaces
                                        Dim ThsSti As String
                                        Dim LstStr As String
                                        Dim ThiLtr As String

                                        LstStr = ""
                                        ThsSti = ""

                                        ' OvsLst holds the handled command letters in upper case.
                                        ' It marks where spaces are needed in this pass, and later
                                        ' it marks where a run of L pairs ends.
                                        Dim OvsLst As New List(Of String)({"C", "H", "L", "M", "Q", "S", "T", "V", "Z"})

                                        For idx As Integer = 0 To pntgrp(1).Length - 1
                                            ThiLtr = pntgrp(1).Substring(idx, 1)

                                            ' A space goes before a command letter that follows a
                                            ' digit, and after a command letter unless a space
                                            ' already follows; commas become spaces. For example,
                                            ' M10,20L30-5z becomes M 10 20 L 30-5 z, and the pass
                                            ' below then splits 30-5 into 30 -5.
                                            If OvsLst.Contains(ThiLtr.ToUpper) AndAlso Not (ThsSti.EndsWith(" ")) AndAlso IsNumeric(LstStr) Then ThsSti &= " "
                                            If OvsLst.Contains(LstStr.ToUpper) AndAlso Not ThiLtr = " " AndAlso Not (ThsSti.EndsWith(" ")) Then ThsSti &= " "
                                            If ThiLtr = "," Then ThiLtr = " "
                                            ThsSti &= ThiLtr
                                            LstStr = ThiLtr

                                        Next

                                        ' Doubled spaces are collapsed so that the split gives
                                        ' exactly one token per number or letter.
                                        Do While ThsSti.Contains("  ")
                                            ThsSti = ThsSti.Replace("  ", " ")
                                        Loop
                                        pntgrp(1) = ThsSti.Trim

                                        If seg.Length > 1000 Then
                                            EchoString(ActEdt, "DS> Evaluating Long Path String ... Done.", True)
                                        End If

                                        ' A minus sign that follows a digit starts a new number,
                                        ' so 30-5 becomes 30 -5. A minus sign after a space is
                                        ' left as it is.
                                        For idx As Byte = 0 To 9
                                            Dim src As String = idx.ToString & "-"
                                            Dim rpl As String = idx.ToString & " -"
                                            pntgrp(1) = pntgrp(1).Replace(src, rpl)
                                        Next

                                        Dim i As Integer = 0

                                        ' From here on, i points at a command token, and each
                                        ' command moves i past its operands. Operand tokens are
                                        ' turned into Double by implicit conversion.
                                        Dim pathCmds As List(Of String) = New List(Of String)(pntgrp(1).Split(" "c))

                                        Do While i < pathCmds.Count
                                            Dim pathCmd As String = pathCmds(i)

                                            Select Case pathCmd
                                                Case "C", "c", "S", "s"

                                                    ' C takes three absolute points, while c takes the
                                                    ' same three as offsets from the current point
                                                    ' Pntlst. The Y operands are negated in both.
                                                    If pathCmd = "C" Then
                                                        ' absolute points
                                                        Pntprv = Pntlst
                                                        Pnt1 = GenTypeDef.XYZ2PNT(pathCmds(i + 1), -pathCmds(i + 2), 0.0)
                                                        Pnt2 = GenTypeDef.XYZ2PNT(pathCmds(i + 3), -pathCmds(i + 4), 0.0)
                                                        Pnt3 = GenTypeDef.XYZ2PNT(pathCmds(i + 5), -pathCmds(i + 6), 0.0)

                                                    ElseIf pathCmd = "c" Then

                                                        Pntprv = Pntlst
                                                        Pnt1 = GenTypeDef.XYZ2PNT(Pntlst.X + pathCmds(i + 1), Pntlst.Y + -pathCmds(i + 2), 0.0)
                                                        Pnt2 = GenTypeDef.XYZ2PNT(Pntlst.X + pathCmds(i + 3), Pntlst.Y + -pathCmds(i + 4), 0.0)
                                                        Pnt3 = GenTypeDef.XYZ2PNT(Pntlst.X + pathCmds(i + 5), Pntlst.Y + -pathCmds(i + 6), 0.0)

                                                    ElseIf pathCmd = "S" Then

                                                        Pntprv = Pntlst
                                                        ' S and s derive their first control point through
                                                        ' PntPolarX, AzimuthX and DistanceX from Pntcur, the
                                                        ' last control point of the previous curve, and from
                                                        ' the current point. Their two operand pairs give
                                                        ' the second control point and the end point.
                                                        Pnt1 = PntPolarX(Pntlst, AzimuthX(Pntcur, Pntlst), DistanceX(Pntcur, Pntlst, False))
                                                        Pnt2 = GenTypeDef.XYZ2PNT(pathCmds(i + 1), -pathCmds(i + 2), 0.0)
                                                        Pnt3 = GenTypeDef.XYZ2PNT(pathCmds(i + 3), -pathCmds(i + 4), 0.0)

                                                    ElseIf pathCmd = "s" Then

                                                        Pntprv = Pntlst
                                                        Pnt1 = PntPolarX(Pntlst, AzimuthX(Pntcur, Pntlst), DistanceX(Pntcur, Pntlst, False))
                                                        Pnt2 = GenTypeDef.XYZ2PNT(Pntlst.X + pathCmds(i + 1), Pntlst.Y + -pathCmds(i + 2), 0.0)
                                                        Pnt3 = GenTypeDef.XYZ2PNT(Pntlst.X + pathCmds(i + 3), Pntlst.Y + -pathCmds(i + 4), 0.0)

                                                    End If

                                                    ' Cubic Bezier polynomial coefficients
                                                    Dim BEz3 As Double = 3 * (Pnt1.X - Pntprv.X)
                                                    Dim BEz2 As Double = 3 * (Pnt2.X - Pnt1.X) - BEz3
                                                    Dim BEz1 As Double = Pnt3.X - Pntprv.X - BEz3 - BEz2

                                                    Dim BEy3 As Double = 3 * (Pnt1.Y - Pntprv.Y)
                                                    Dim BEy2 As Double = 3 * (Pnt2.Y - Pnt1.Y) - BEy3
                                                    Dim BEy1 As Double = Pnt3.Y - Pntprv.Y - BEy3 - BEy2

                                                    Dim BzC As Double = 0.0

                                                    Dim p4xy As Double
                                                    Dim p4xx As Double
                                                    ' t runs from 0 in steps of 0.05 for as long as it
                                                    ' stays at or below 1, giving about 21 samples. The
                                                    ' first sample repeats the start point already in
                                                    ' the list.
                                                    Do
                                                        p4xx = BEz1 * Math.Pow(BzC, 3) + BEz2 * Math.Pow(BzC, 2) + BEz3 * BzC + Pntprv.X
                                                        p4xy = BEy1 * Math.Pow(BzC, 3) + BEy2 * Math.Pow(BzC, 2) + BEy3 * BzC + Pntprv.Y
                                                        BezPnts.Add(GenTypeDef.XYZ2PNT(p4xx, p4xy, 0.0))
                                                        BzC += 0.05
                                                    Loop While BzC <= 1.0
                                                    ' The end point is added after the loop so the curve
                                                    ' always finishes exactly on Pnt3. Pnt3 then becomes
                                                    ' the current point, and Pnt2 the reference for a
                                                    ' following S or T.
                                                    BezPnts.Add(Pnt3)
                                                    Pntcur = Pnt2
                                                    Pntlst = Pnt3

                                                    ' C and c consume seven tokens (the letter and six
                                                    ' numbers), and S and s consume five.
                                                    i += IIf(pathCmd.ToUpper = "C", 7, 5)

                                                Case "H", "h"
                                                    If pathCmd = "H" Then
                                                        ' H changes only X, keeping the current Y, and then
                                                        ' adds the updated point.
                                                        Pntlst.X = pathCmds(i + 1)
                                                    Else
                                                        Pntlst.X = Pntlst.X + pathCmds(i + 1)
                                                    End If
                                                    BezPnts.Add(Pntlst)
                                                    i += 2

                                                Case "L", "l"
                                                    ' L and l read coordinate pairs until the tokens run
                                                    ' out or the next token is a command letter, so one
                                                    ' letter can carry several points. For L 1 2 3 4 Z,
                                                    ' iLoc becomes 2 and then 4, stops at Z, and i moves
                                                    ' on by 5 to reach the Z.
                                                    Dim iLoc As Integer = 0
                                                    Dim Flgexit As Boolean = False

                                                    Do Until Flgexit
                                                        If pathCmd = "L" Then
                                                            Pntlst.X = pathCmds(i + iLoc + 1)
                                                            Pntlst.Y = -pathCmds(i + iLoc + 2)
                                                            BezPnts.Add(Pntlst)
                                                        Else
                                                            Pntlst.X = Pntlst.X + pathCmds(i + iLoc + 1)
                                                            Pntlst.Y = Pntlst.Y + -pathCmds(i + iLoc + 2)
                                                            BezPnts.Add(Pntlst)
                                                        End If
                                                        iLoc = iLoc + 2

                                                        If i + iLoc >= pathCmds.Count - 1 Then
                                                            Flgexit = True
                                                        ElseIf OvsLst.Contains(pathCmds(i + iLoc + 1).ToUpper) Then
                                                            Flgexit = True
                                                        End If
                                                    Loop
                                                    i += iLoc + 1

                                                Case "M", "m"
                                                    'start a new array
                                                    If BezPnts.Count > 0 Then
                                                        Dim TrgPly As GenTypeDef.DsPolylineX = Nothing
                                                        PolylineResizeX(TrgPly, BezPnts.Count, False)
                                                        TrgPly.VtxPts = BezPnts.ToArray
                                                        TrgPly.Closed = Closed
                                                        TrgPly.Color = If(fillcol = Long.MinValue, 0, fillcol)
                                                        TrgPly.Linetype = "Continuous"
                                                        TrgPly.Width = StkWdt
                                                        PolyAddX(ActDbs, Trn, BlkSpc, TrgPly)
                                                        BezPnts.Clear()
                                                        Closed = False
                                                    End If
                                                    ' The move point becomes the first point of the new
                                                    ' subpath; m is measured from the current point.
                                                    If pathCmd = "M" Then
                                                        Pntlst.X = pathCmds(i + 1)
                                                        Pntlst.Y = -pathCmds(i + 2)
                                                    Else
                                                        Pntlst.X = Pntlst.X + pathCmds(i + 1)
                                                        Pntlst.Y = Pntlst.Y + -pathCmds(i + 2)
                                                    End If
                                                    BezPnts.Add(Pntlst)
                                                    i += 3

                                                ' Q and q take a control point and an end point. T
                                                ' and t take only an end point and derive the
                                                ' control point from Pntcur and the current point,
                                                ' the same way S does.
                                                Case "Q", "q", "T", "t"
                                                    'Quadratic Bezier Curve Commands are Q and q
                                                    'Smooth Quadratic Bezier Curve Commands are T and t

                                                    Dim Pntpre As GenTypeDef.PointXYZ ' prv point
                                                    Dim Pntcon As GenTypeDef.PointXYZ ' cntl point
                                                    Dim Pntfin As GenTypeDef.PointXYZ ' final point

                                                    Pntpre = Pntlst

                                                    If pathCmd = "Q" Then
                                                        Pntcon.X = pathCmds(i + 1)
                                                        Pntcon.Y = -pathCmds(i + 2)
                                                        Pntfin.X = pathCmds(i + 3)
                                                        Pntfin.Y = -pathCmds(i + 4)

                                                    ElseIf pathCmd = "q" Then

                                                        Pntcon.X = Pntlst.X + pathCmds(i + 1)
                                                        Pntcon.Y = Pntlst.Y + -pathCmds(i + 2)
                                                        Pntfin.X = Pntlst.X + pathCmds(i + 3)
                                                        Pntfin.Y = Pntlst.Y + -pathCmds(i + 4)

                                                    ElseIf pathCmd = "T" Then

                                                        Pntcon = PntPolarX(Pntpre, AzimuthX(Pntcur, Pntpre), DistanceX(Pntcur, Pntpre, False))
                                                        Pntfin.X = pathCmds(i + 1)
                                                        Pntfin.Y = -pathCmds(i + 2)

                                                    ElseIf pathCmd = "t" Then

                                                        Pntcon = PntPolarX(Pntpre, AzimuthX(Pntcur, Pntpre), DistanceX(Pntcur, Pntpre, False))
                                                        Pntfin.X = Pntlst.X + pathCmds(i + 1)
                                                        Pntfin.Y = Pntlst.Y + -pathCmds(i + 2)

                                                    End If

                                                    ' For each t from 0.05 to 0.95, the three PntOnLineX
                                                    ' calls apply the same fraction t along the first
                                                    ' leg, along the second leg, and along the segment
                                                    ' joining those two results. The start point is
                                                    ' already in the list, and the end point is added
                                                    ' after the loop.
                                                    For QBzIdx As Single = 0.05 To 0.95 Step 0.05
                                                        Dim pntpc As GenTypeDef.PointXYZ = PntOnLineX(Pntpre, Pntcon, DistanceX(Pntpre, Pntcon, False) * QBzIdx)
                                                        Dim pntcf As GenTypeDef.PointXYZ = PntOnLineX(Pntcon, Pntfin, DistanceX(Pntcon, Pntfin, False) * QBzIdx)
                                                        Dim pntpf As GenTypeDef.PointXYZ = PntOnLineX(pntpc, pntcf, DistanceX(pntpc, pntcf, False) * QBzIdx)
                                                        BezPnts.Add(pntpf)

                                                    Next
                                                    BezPnts.Add(Pntfin)
                                                    Pntcur = Pntcon
                                                    Pntlst = Pntfin
                                                    ' Q and q consume five tokens, and T and t consume
                                                    ' three.
                                                    i += IIf(pathCmd.ToUpper = "Q", 5, 3)

                                                Case "V", "v"
                                                    If pathCmd = "V" Then
                                                        ' V changes only Y, negated like every other Y, and
                                                        ' keeps the current X.
                                                        Pntlst.Y = -pathCmds(i + 1)
                                                    Else
                                                        Pntlst.Y = Pntlst.Y + -pathCmds(i + 1)
                                                    End If
                                                    BezPnts.Add(Pntlst)
                                                    i += 2

                                                ' Z closes the subpath and goes back to its first
                                                ' point; the commands after it are read on.
                                                Case "Z", "z"
                                                    ' BezPnts(0) is the first point of this subpath,
                                                    ' because each M empties the list before adding its
                                                    ' own point. A following m is then measured from
                                                    ' that first point.
                                                    Closed = True
                                                    If BezPnts.Count > 0 Then Pntlst = BezPnts(0)
                                                    i += 1
                                                ' Any token that is not one of the handled letters
                                                ' ends the reading of this d value; the points
                                                ' gathered so far are kept.
                                                Case Else
                                                    Exit Do
                                            End Select
                                        Loop

                                    ' Attributes apply in the order they are written. A fill or
                                    ' stroke written after d still applies to the last subpath,
                                    ' which is added below once all attributes are read, while
                                    ' subpaths already added by an M used the values in force at
                                    ' that moment.
                                    Case "FILL"
                                        Stkcol = Svg2Col(pntgrp(1))
                                    Case "STROKE"
                                        fillcol = Svg2Col(pntgrp(1))
                                    Case "STROKE-WIDTH"
                                        StkWdt = pntgrp(1)

                                End Select
                            Next

                            ' Points left after the last attribute form the final subpath.
                            If BezPnts.Count > 0 Then

                                ' With Inkp True, Stkcol is set to Long.MinValue here, so the
                                ' polyline branch is the one taken, and the fill colour is cleared
                                ' for later tags as well.
                                Stkcol = IIf(Inkp, Long.MinValue, Stkcol)
                                If Stkcol > Long.MinValue Then
                                    Dim thp As GenTypeDef.DsHatchX = Nothing
                                    ReDim thp.BndPts(BezPnts.Count - 1)
                                    For i1 As Integer = 0 To BezPnts.Count - 1
                                        thp.BndPts(i1) = BezPnts(i1)
                                    Next
                                    If PntEqualX(BezPnts.Item(0), BezPnts.Item(BezPnts.Count - 1), False, 0.00000001) Then
                                        ReDim Preserve thp.BndPts(thp.BndPts.Length - 1)
                                    End If
                                    thp.Color = Stkcol
                                    thp.HpName = "SOLID"
                                    thp.HpScale = 1.0
                                Else

                                    Dim CrvPly As GenTypeDef.DsPolylineX = Nothing
                                    PolylineResizeX(CrvPly, BezPnts.Count, False)
                                    CrvPly.VtxPts = BezPnts.ToArray
                                    CrvPly.Closed = Closed
                                    CrvPly.Color = If(fillcol = Long.MinValue, 0, fillcol)
                                    CrvPly.Linetype = "Continuous"
                                    CrvPly.Width = StkWdt
                                    PolyAddX(ActDbs, Trn, BlkSpc, CrvPly)

                                End If
                            End If
                            ' fillcol is set back to 256 after every path, so a stroke set by a
                            ' group or by this path colours only this path's polylines. Later
                            ' paths use 256 unless they set their own stroke.
                            fillcol = 256

                        ElseIf line.ToUpper.StartsWith("POLY") Then
                            ' polygon and polyline are both eight letters long, so Substring(8)
                            ' removes either name and Trim removes the space after it. Only
                            ' polygon sets the closed flag.
                            Dim IsPlg As Boolean = line.ToUpper.StartsWith("POLYGON")
                            line = line.Substring(8).Trim
                            Dim Grtyp As String
                            Dim PlyTrc As New GenTypeDef.DsPolylineX
                            For Each Grtyp In SvgParse(line)
                                Dim Sptgry() As String = Grtyp.Split("=")

                                Sptgry(1) = Sptgry(1).Replace("""", "").Trim
                                Select Case UCase(Sptgry(0))
                                    Case "FILL"
                                        Stkcol = Svg2Col(Sptgry(1))
                                    Case "STROKE"
                                        ' Math.Max turns the no-colour value returned for none
                                        ' into 0.
                                        PlyTrc.Color = Math.Max(Svg2Col(Sptgry(1)), 0)
                                    Case "STROKE-WIDTH"
                                        PlyTrc.Width = CDbl(Sptgry(1))
                                    Case "POINTS"
                                        Dim pntlst As New List(Of GenTypeDef.PointXYZ)
                                        ' The points value is split on spaces into x,y pairs, and
                                        ' each Y is negated, so 0,0 10,5 gives (0,0) and (10,-5).
                                        ' PolylineResizeX sizes the vertex data to the pair count
                                        ' before the list replaces the vertex array.
                                        For Each pntenr As String In New List(Of String)(Sptgry(1).Split(" "c))
                                            Dim subp As New List(Of String)(pntenr.Split(","))
                                            pntlst.Add(GenTypeDef.XYZ2PNT(subp.Item(0), 0 - subp.Item(1), 0.0))
                                        Next

                                        PolylineResizeX(PlyTrc, pntlst.Count, False)
                                        PlyTrc.VtxPts = pntlst.ToArray

                                End Select
                            Next

                            If IsPlg Then PlyTrc.Closed = True
                            PolyAddX(ActDbs, Trn, BlkSpc, PlyTrc)

                        ElseIf line.ToUpper.StartsWith("RECT") Then
                            ' Substring(5) removes the name rect and one space.
                            line = line.Substring(5)

                            Dim RctPnt As New GenTypeDef.PointXYZ

                            Dim ReTtne As New GenTypeDef.DsPolylineX

                            PolylineResizeX(ReTtne, 4, False)

                            Dim seg As String
                            Dim nvlt() As String
                            Dim RctWdt, RctLen As Double
                            For Each seg In line.Split(" ")
                                If seg.Contains("=") Then

                                    nvlt = seg.Split("=")

                                    nvlt(1) = nvlt(1).Replace("""", "").Trim
                                    Select Case UCase(nvlt(0))
                                        Case "FILL"
                                            Stkcol = Svg2Col(nvlt(1))
                                        Case "STROKE"
                                            ReTtne.Color = Math.Max(Svg2Col(nvlt(1)), 0)
                                        Case "X"
                                            RctPnt.X = nvlt(1)
                                        Case "Y"
                                            RctPnt.Y = nvlt(1)
                                        Case "WIDTH"
                                            RctWdt = nvlt(1)
                                        Case "HEIGHT"
                                            RctLen = nvlt(1)
                                        Case "RX"
                                        Case "RY"
                                    End Select
                                End If
                            Next

                            ' The corners run clockwise in drawing space starting from (x, -y): x
                            ' 2, y 3, width 10 and height 4 give (2,-3), (12,-3), (12,-7), (2,-7).
                            ' rx and ry are matched above but take no part in the outline.
                            ReTtne.VtxPts(0).X = RctPnt.X
                            ReTtne.VtxPts(0).Y = -RctPnt.Y

                            ReTtne.VtxPts(1).X = RctPnt.X + RctWdt
                            ReTtne.VtxPts(1).Y = -RctPnt.Y

                            ReTtne.VtxPts(2).X = RctPnt.X + RctWdt
                            ReTtne.VtxPts(2).Y = -RctPnt.Y - RctLen

                            ReTtne.VtxPts(3).X = RctPnt.X
                            ReTtne.VtxPts(3).Y = -RctPnt.Y - RctLen

                            ReTtne.Closed = True
                            PolyAddX(ActDbs, Trn, BlkSpc, ReTtne)

                        ElseIf line.ToUpper.StartsWith("TEXT") Then

                            ' Substring(5) removes the name text and one space, leaving the
                            ' attributes followed by the element's content.
                            line = line.Substring(5)
                            Dim nvr() As String

                            For Each seg As String In SvgParse(line)
                                If seg.Contains("=") Then

                                    nvr = seg.Split("=")

                                    nvr(1) = nvr(1).Replace("""", "").Trim

                                    Select Case UCase(nvr(0))
                                        Case "FONT-FAMILY"
                                            fntabr = nvr(1)
                                            If fntabr.EndsWith(";") Then
                                                fntabr = fntabr.Substring(0, fntabr.Length - 1)
                                            End If
                                        Case "FONT-SIZE"
                                            ' font-size may end in px, which is removed before
                                            ' CSng; a size without px is converted as it stands.
                                            FntSiz = CSng(nvr(1).Replace("px", ""))
                                        Case "X"
                                            TxtInf.InsPnt.X = nvr(1)
                                        Case "Y"
                                            TxtInf.InsPnt.Y = 0 - nvr(1)
                                        Case "STYLE"
                                            ' The style value is split on colons: the part before
                                            ' the first colon names the property, and the part
                                            ' after it is read as that property's value.
                                            Dim SvgOdr() As String = nvr(1).Split(":")

                                            Select Case UCase(Replace(SvgOdr(0), """", ""))

                                                Case "FONT-FAMILY"
                                                    fntabr = SvgOdr(1)
                                                    If fntabr.EndsWith(";") Then
                                                        fntabr = Mid(fntabr, 1, Len(fntabr) - 1)
                                                    End If
                                                Case "FONT-SIZE"
                                                    FntSiz = CSng(SvgOdr(1).Replace("""", "").Replace("px", ""))
                                            End Select
                                    End Select

                                End If
                            Next

                            Dim idx0, idx1 As Object

                            ' The text content is the part between the first > and the next <,
                            ' trimmed, so x="1">Hi</text gives Hi.
                            If line.Contains(">") AndAlso line.Contains("<") Then

                                idx0 = line.IndexOf(">")
                                idx1 = line.IndexOf("<")
                                TxtInf.Text = line.Substring(idx0 + 1, idx1 - idx0 - 1).Trim

                            End If
                            ' Attachment 7 is BottomLeft, and Prefix holds an MText \f font code
                            ' built from fntabr. The height is 0.69 times the font size, so 20
                            ' gives 13.8, and FntSiz stays 0 if no size has been set anywhere in
                            ' the file.
                            TxtInf.Attach = 7
                            TxtInf.Prefix = "\f" & fntabr & ";"
                            TxtInf.Height = FntSiz * 0.69
                            MtextAddX(ActDbs, Trn, BlkSpc, TxtInf)

                        ElseIf line.ToUpper.StartsWith("G") Then
                            ' A group tag sets defaults that later shapes inherit until /g resets
                            ' them. Its stroke goes into fillcol, the same variable a path's
                            ' stroke uses.
                            Dim Nvs As String
                            For Each Nvs In line.Split(" ")
                                If Nvs.Contains("=") Then
                                    Dim Npg() As String = Nvs.Split("=")
                                    Npg(1) = Npg(1).Replace("""", "").Trim
                                    Select Case Npg(0).ToUpper
                                        Case "FILL"
                                            Stkcol = Svg2Col(Npg(1))
                                        Case "FONT-SIZE"
                                            FntSiz = CSng(Npg(1).Replace("px", ""))
                                        Case "STROKE"
                                            fillcol = Svg2Col(Npg(1))
                                        Case "STROKE-WIDTH"
                                            StkWdt = Npg(1)
                                    End Select
                                End If
                            Next

                        ElseIf line.ToUpper.StartsWith("/G") Then
                            ' Closing a group clears the fill colour and the width and puts
                            ' fillcol back to 256. Stkclr, FntSiz and fntabr are left as they
                            ' were.
                            Stkcol = Long.MinValue
                            fillcol = 256
                            StkWdt = 0
                        End If

                    End If
                Next
                ReDat = True
        End Select

        Return ReDat

    End Function

    ''' <summary>
    ''' Turns an SVG colour word or #rrggbb code into an RGB value with red in the low byte, as the
    ''' RGB function builds it. none gives Long.MinValue, the no-colour value the callers test for,
    ''' and names are matched upper-cased. A string that matches no name and is not seven characters
    ''' long leaves the Select, and the function then returns 0, the Long default.
    ''' </summary>
    Private Function Svg2Col(ByVal StrVal As String) As Long

        Dim Red As Integer
        Dim Green As Integer
        Dim Blue As Integer

        Select Case StrVal.ToUpper
            Case "NONE"
                Return Long.MinValue
            Case "ALICEBLUE"
                Return RGB(240, 248, 255)
            Case "ANTIQUEWHITE"
                Return RGB(250, 235, 215)
            Case "AQUA"
                Return RGB(0, 255, 255)
            Case "AQUAMARINE"
                Return RGB(127, 255, 212)
            Case "AZURE"
                Return RGB(240, 255, 255)
            Case "BEIGE"
                Return RGB(245, 245, 220)
            Case "BISQUE"
                Return RGB(255, 228, 196)
            Case "BLACK"
                Return RGB(0, 0, 0)
            Case "BLANCHEDALMOND"
                Return RGB(255, 235, 205)
            Case "BLUE"
                Return RGB(0, 0, 255)
            Case "BLUEVIOLET"
                Return RGB(138, 43, 226)
            Case "BROWN"
                Return RGB(165, 42, 42)
            Case "BURLYWOOD"
                Return RGB(222, 184, 135)
            Case "CADETBLUE"
                Return RGB(95, 158, 160)
            Case "CHARTREUSE"
                Return RGB(127, 255, 0)
            Case "CHOCOLATE"
                Return RGB(210, 105, 30)
            Case "CORAL"
                Return RGB(255, 127, 80)
            Case "LIGHTPINK"
                Return RGB(255, 182, 193)
            Case "LIGHTSALMON"
                Return RGB(255, 160, 122)
            Case "LIGHTSEAGREEN"
                Return RGB(32, 178, 170)
            Case "LIGHTSKYBLUE"
                Return RGB(135, 206, 250)
            Case "LIGHTSLATEGRAY"
                Return RGB(119, 136, 153)
            Case "LIGHTSLATEGREY"
                Return RGB(119, 136, 153)
            Case "LIGHTSTEELBLUE"
                Return RGB(176, 196, 222)
            Case "LIGHTYELLOW"
                Return RGB(255, 255, 224)
            Case "LIME"
                Return RGB(0, 255, 0)
            Case "LIMEGREEN"
                Return RGB(50, 205, 50)
            Case "LINEN"
                Return RGB(250, 240, 230)
            Case "MAGENTA"
                Return RGB(255, 0, 255)
            Case "MAROON"
                Return RGB(128, 0, 0)
            Case "MEDIUMAQUAMARINE"
                Return RGB(102, 205, 170)
            Case "MEDIUMBLUE"
                Return RGB(0, 0, 205)
            Case "MEDIUMORCHID"
                Return RGB(186, 85, 211)
            Case "CORNFLOWERBLUE"
                Return RGB(100, 149, 237)
            Case "CORNSILK"
                Return RGB(255, 248, 220)
            Case "CRIMSON"
                Return RGB(220, 20, 60)
            Case "CYAN"
                Return RGB(0, 255, 255)
            Case "DARKBLUE"
                Return RGB(0, 0, 139)
            Case "DARKCYAN"
                Return RGB(0, 139, 139)
            Case "DARKGOLDENROD"
                Return RGB(184, 134, 11)
            Case "DARKGRAY"
                Return RGB(169, 169, 169)
            Case "DARKGREEN"
                Return RGB(0, 100, 0)
            Case "DARKGREY"
                Return RGB(169, 169, 169)
            Case "DARKKHAKI"
                Return RGB(189, 183, 107)
            Case "DARKMAGENTA"
                Return RGB(139, 0, 139)
            Case "DARKOLIVEGREEN"
                Return RGB(85, 107, 47)
            Case "DARKORANGE"
                Return RGB(255, 140, 0)
            Case "DARKORCHID"
                Return RGB(153, 50, 204)
            Case "DARKRED"
                Return RGB(139, 0, 0)
            Case "DARKSALMON"
                Return RGB(233, 150, 122)
            Case "DARKSEAGREEN"
                Return RGB(143, 188, 143)
            Case "DARKSLATEBLUE"
                Return RGB(72, 61, 139)
            Case "DARKSLATEGRAY"
                Return RGB(47, 79, 79)
            Case "DARKSLATEGREY"
                Return RGB(47, 79, 79)
            Case "DARKTURQUOISE"
                Return RGB(0, 206, 209)
            Case "DARKVIOLET"
                Return RGB(148, 0, 211)
            Case "DEEPPINK"
                Return RGB(255, 20, 147)
            Case "DEEPSKYBLUE"
                Return RGB(0, 191, 255)
            Case "DIMGRAY"
                Return RGB(105, 105, 105)
            Case "DIMGREY"
                Return RGB(105, 105, 105)
            Case "DODGERBLUE"
                Return RGB(30, 144, 255)
            Case "FIREBRICK"
                Return RGB(178, 34, 34)
            Case "FLORALWHITE"
                Return RGB(255, 250, 240)
            Case "FORESTGREEN"
                Return RGB(34, 139, 34)
            Case "FUCHSIA"
                Return RGB(255, 0, 255)
            Case "GAINSBORO"
                Return RGB(220, 220, 220)
            Case "GHOSTWHITE"
                Return RGB(248, 248, 255)
            Case "GOLD"
                Return RGB(255, 215, 0)
            Case "GOLDENROD"
                Return RGB(218, 165, 32)
            Case "Gray"
                Return RGB(128, 128, 128)
            Case "GREY"
                Return RGB(128, 128, 128)
            Case "GREEN"
                Return RGB(0, 128, 0)
            Case "GREENYELLOW"
                Return RGB(173, 255, 47)
            Case "HONEYDEW"
                Return RGB(240, 255, 240)
            Case "HOTPINK"
                Return RGB(255, 105, 180)
            Case "INDIANRED"
                Return RGB(205, 92, 92)
            Case "INDIGO"
                Return RGB(75, 0, 130)
            Case "IVORY"
                Return RGB(255, 255, 240)
            Case "KHAKI"
                Return RGB(240, 230, 140)
            Case "LAVENDER"
                Return RGB(230, 230, 250)
            Case "LAVENDERBLUSH"
                Return RGB(255, 240, 245)
            Case "MEDIUMPURPLE"
                Return RGB(147, 112, 219)
            Case "MEDIUMSEAGREEN"
                Return RGB(60, 179, 113)
            Case "MEDIUMSLATEBLUE"
                Return RGB(123, 104, 238)
            Case "MEDIUMSPRINGGREEN"
                Return RGB(0, 250, 154)
            Case "MEDIUMTURQUOISE"
                Return RGB(72, 209, 204)
            Case "MEDIUMVIOLETRED"
                Return RGB(199, 21, 133)
            Case "MIDNIGHTBLUE"
                Return RGB(25, 25, 112)
            Case "MINTCREAM"
                Return RGB(245, 255, 250)
            Case "MISTYROSE"
                Return RGB(255, 228, 225)
            Case "MOCCASIN"
                Return RGB(255, 228, 181)
            Case "NAVAJOWHITE"
                Return RGB(255, 222, 173)
            Case "NAVY"
                Return RGB(0, 0, 128)
            Case "NONE"
                Return Long.MinValue
            Case "OLDLACE"
                Return RGB(253, 245, 230)
            Case "OLIVE"
                Return RGB(128, 128, 0)
            Case "OLIVEDRAB"
                Return RGB(107, 142, 35)
            Case "ORANGE"
                Return RGB(255, 165, 0)
            Case "ORANGERED"
                Return RGB(255, 69, 0)
            Case "ORCHID"
                Return RGB(218, 112, 214)
            Case "PALEGOLDENROD"
                Return RGB(238, 232, 170)
            Case "PALEGREEN"
                Return RGB(152, 251, 152)
            Case "PALETURQUOISE"
                Return RGB(175, 238, 238)
            Case "PALEVIOLETRED"
                Return RGB(219, 112, 147)
            Case "PAPAYAWHIP"
                Return RGB(255, 239, 213)
            Case "PEACHPUFF"
                Return RGB(255, 218, 185)
            Case "PERU"
                Return RGB(205, 133, 63)
            Case "PINK"
                Return RGB(255, 192, 203)
            Case "PLUM"
                Return RGB(221, 160, 221)
            Case "POWDERBLUE"
                Return RGB(176, 224, 230)
            Case "PURPLE"
                Return RGB(128, 0, 128)
            Case "RED"
                Return RGB(255, 0, 0)
            Case "ROSYBROWN"
                Return RGB(188, 143, 143)
            Case "ROYALBLUE"
                Return RGB(65, 105, 225)
            Case "SADDLEBROWN"
                Return RGB(139, 69, 19)
            Case "SALMON"
                Return RGB(250, 128, 114)
            Case "SANDYBROWN"
                Return RGB(244, 164, 96)
            Case "SEAGREEN"
                Return RGB(46, 139, 87)
            Case "SEASHELL"
                Return RGB(255, 245, 238)
            Case "SIENNA"
                Return RGB(160, 82, 45)
            Case "SILVER"
                Return RGB(192, 192, 192)
            Case "SKYBLUE"
                Return RGB(135, 206, 235)
            Case "SLATEBLUE"
                Return RGB(106, 90, 205)
            Case "SLATEGRAY"
                Return RGB(112, 128, 144)
            Case "SLATEGREY"
                Return RGB(112, 128, 144)
            Case "SNOW"
                Return RGB(255, 250, 250)
            Case "SPRINGGREEN"
                Return RGB(0, 255, 127)
            Case "STEELBLUE"
                Return RGB(70, 130, 180)
            Case "TAN"
                Return RGB(210, 180, 140)
            Case "TEAL"
                Return RGB(0, 128, 128)
            Case "LAWNGREEN"
                Return RGB(124, 252, 0)
            Case "LEMONCHIFFON"
                Return RGB(255, 250, 205)
            Case "LIGHTBLUE"
                Return RGB(173, 216, 230)
            Case "LIGHTCORAL"
                Return RGB(240, 128, 128)
            Case "LIGHTCYAN"
                Return RGB(224, 255, 255)
            Case "LIGHTGOLDENRODYELLOW"
                Return RGB(250, 250, 210)
            Case "LIGHTGRAY"
                Return RGB(211, 211, 211)
            Case "LIGHTGREEN"
                Return RGB(144, 238, 144)
            Case "LIGHTGREY"
                Return RGB(211, 211, 211)
            Case "THISTLE"
                Return RGB(216, 191, 216)
            Case "TOMATO"
                Return RGB(255, 99, 71)
            Case "TURQUOISE"
                Return RGB(64, 224, 208)
            Case "VIOLET"
                Return RGB(238, 130, 238)
            Case "WHEAT"
                Return RGB(245, 222, 179)
            Case "WHITE"
                Return RGB(255, 255, 255)
            Case "WHITESMOKE"
                Return RGB(245, 245, 245)
            Case "YELLOW"
                Return RGB(255, 255, 0)
            Case "YELLOWGREEN"
                Return RGB(154, 205, 50)
            Case Else
                ' Seven characters means # plus six Hex digits. #FF8000 gives red 255, green 128
                ' and blue 0, and RGB returns 255 + 128 × 256 = 33023.
                If StrVal.Length = 7 Then
                    Dim sHex As String = StrVal.Substring(1, StrVal.Length - 1).ToUpper
                    ' Putting &H in front makes the implicit conversion read the two characters as
                    ' a Hex number.
                    Red = "&H" & sHex.Substring(0, 2)
                    Green = "&H" & sHex.Substring(2, 2)
                    Blue = "&H" & sHex.Substring(4, 2)
                    Return RGB(Red, Green, Blue)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Turns a colour from Svg2Col into the nearest colour index. A negative value, the no-colour
    ''' result, gives 256 (ByLayer).
    ''' </summary>
    Private Function Svg2Aci(ByVal RgbVal As Long) As Integer
        If RgbVal < 0 Then Return 256
        ' The bytes are taken back out of the RGB layout, low byte first, and passed to LookUpAci
        ' in red, green, blue order. 33023 gives 255, 128 and 0.
        Return Autodesk.AutoCAD.Colors.EntityColor.LookUpAci(CByte(RgbVal And &HFF), CByte((RgbVal >> 8) And &HFF), CByte((RgbVal >> 16) And &HFF))
    End Function

    ''' <summary>
    ''' Splits an attribute list into name="value" pieces by cutting after every second double
    ''' quote, so spaces inside quoted values stay within one piece. Each piece runs from just after
    ''' the previous closing quote up to the next closing quote and is trimmed: a="1 2" b="3" gives
    ''' a="1 2" and b="3". Text after the last closing quote is not returned.
    ''' </summary>
    Private Function SvgParse(ByVal inVal As String) As String()

        Dim quotes As Short
        Dim startpos As Integer = 1
        Dim pos As Integer
        Dim qtpos As Integer
        Dim endpos As Integer
        ' The result array starts with 8 slots and is enlarged when more pieces arrive; the final
        ' ReDim trims it to the pieces found.
        Dim nvlues(7) As String

        ' Positions are 1-based for Mid. qtpos records an opening quote, and the next quote found
        ' closes the piece.
        For pos = 1 To Len(inVal)
            If Mid(inVal, pos, 1) = """" Then
                If qtpos = 0 Then
                    qtpos = pos
                Else
                    endpos = pos
                    quotes += 1
                    ' When the ninth piece arrives, the array grows from 8 slots to 18, twice the
                    ' piece count.
                    If quotes > nvlues.Length Then ReDim Preserve nvlues(quotes * 2 - 1)
                    nvlues(quotes - 1) = Trim(Mid(inVal, startpos, endpos - startpos + 1))
                    qtpos = 0
                    endpos = 0
                    startpos = pos + 1
                End If
            End If
        Next
        ' Cutting to quotes - 1 drops the unused slots; with no quotes at all, this gives a
        ' zero-length array.
        ReDim Preserve nvlues(quotes - 1)

        Return nvlues

    End Function

End Module
