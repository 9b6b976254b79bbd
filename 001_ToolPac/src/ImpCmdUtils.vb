' Imports vector drawings and GIS shape data into the active drawing. ShapeFile draws a chosen
' .shp file straight into model space. VectorBlock turns a chosen SLD, CGM or SVG file into a new
' block definition and inserts it at a picked point in the current space. Both open a transaction
' on ActDbs before calling LoadFileData, which takes the database's top transaction to register
' every entity it creates, so it must be called inside an open transaction. LoadFileData picks a
' reader by file extension; the SVG reader uses Svg2Col for colour text and SvgParse to split
' quoted attributes.
Imports System.IO
Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Colors

Imports Teigha.Runtime
Imports Teigha.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports ToolPac.CgmDriver

''' <summary>
''' Every routine here works on whatever ActDbs and ActEdt return when it runs, so the drawing that
''' is active at call time receives the geometry and the prompts.
''' </summary>
Module ImpCmdUtils

    ''' <summary>
    ''' Draws into model space rather than into a block. Nothing happens if the dialog is cancelled.
    ''' The transaction is committed even when LoadFileData returns False, so any entities added
    ''' before that point are kept.
    ''' </summary>
    Public Sub ShapeFile()

        Dim OpnFilDlg As New OpenFileDialog

        ' The filter text is description, bar, pattern, so the dialog lists only files ending in
        ' .shp.
        OpnFilDlg.Filter = "ESRI Shape Files (*.shp)|*.shp"

        OpnFilDlg.Title = "Select File to Import"

        ' Only an OK result goes on; Cancel or closing the dialog opens no transaction and leaves
        ' the drawing untouched.
        If OpnFilDlg.ShowDialog = DialogResult.OK Then

            Dim FilNam As String = OpnFilDlg.FileName

            ' The transaction has to stay open for the whole of LoadFileData, which fetches it as
            ' the top transaction. If an exception escapes before Commit, the Using block disposes
            ' it uncommitted and the partial import is discarded.
            Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction

                ' The file name without folder or extension gives the name, so roads.shp gives
                ' roads.
                Dim BlkNam As String = Path.GetFileNameWithoutExtension(FilNam)

                ' Collects the existing block names so a clash with the file name can be detected
                ' before anything is created.
                Dim BlkLst As List(Of String) = BlockList(ActDbs, False, False)

                ' On a match the user is told and the name is replaced by a DateTimeKey value, so
                ' the name no longer equals the existing one.
                If SupExtStrings.Contains(BlkLst, BlkNam, True) Then

                    EchoString(ActEdt, "DS> Block [" & BlkNam & "] Exists, Using DateTimeKey !!!", True)

                    BlkNam = DateTimeKey(Nothing)

                End If

                ' Model space is opened for write because LoadFileData appends entities to it
                ' directly.
                Dim BlkSpc As BlockTableRecord = CType(ModelSpaceId(ActDbs).GetObject(OpenMode.ForWrite), BlockTableRecord)

                LoadFileData(BlkSpc, FilNam)

                ' The commit does not depend on the result of LoadFileData.
                Tr.Commit()

            End Using

        End If

    End Sub

    ''' <summary>
    ''' Builds a block from a graphics file and inserts it once. The dialog is wrapped in Using, so
    ''' it is disposed on every path out, including cancel at either prompt.
    ''' </summary>
    Public Sub VectorBlock()

        Using OpnFilDlg As New OpenFileDialog

            ' These descriptions become the dialog filter through ExtFilters; sorting fixes their
            ' order in the file-type list however they are added.
            Dim Filters As New List(Of String)
            Filters.Add("AutoCAD Slide Files (*.sld)")
            Filters.Add("Computer Graphics Metafile (*.cgm)")
            Filters.Add("Scalable Vector Graphics Files (*.svg)")
            Filters.Sort()

            OpnFilDlg.Filter = ExtFilters(Filters)

            OpnFilDlg.Title = "Select Graphics File"

            If OpnFilDlg.ShowDialog = DialogResult.OK Then

                Dim FilNam As String = OpnFilDlg.FileName

                ' The leading newline puts the prompt on a fresh command line.
                Dim Ppo As New PromptPointOptions(vbCrLf & "DS> Insertion Point:")

                Dim Ppr As PromptPointResult = ActEdt.GetPoint(Ppo)

                ' Escape or any other non-OK status ends the command here, before a transaction or
                ' block exists.
                If Ppr.Status = PromptStatus.OK Then

                    Using Tr As Teigha.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction

                        ' The block is named after the file; a clash with an existing block falls
                        ' back to a DateTimeKey name so BlockAdd is never asked for a name already
                        ' in use.
                        Dim BlkNam As String = Path.GetFileNameWithoutExtension(FilNam)

                        Dim BlkLst As List(Of String) = BlockList(ActDbs, False, False)

                        If SupExtStrings.Contains(BlkLst, BlkNam, True) Then

                            EchoString(ActEdt, "DS> Block [" & BlkNam & "] Exists, Using DateTimeKey !!!", True)

                            BlkNam = DateTimeKey(Nothing)

                        End If

                        ' BlockAdd gives the id of the new, empty block definition that
                        ' LoadFileData fills.
                        Dim BlkIdn As ObjectId = BlockAdd(ActDbs, BlkNam)

                        ' Opened for write because every reader appends its entities to this
                        ' record.
                        Dim BlkSpc As BlockTableRecord = CType(BlkIdn.GetObject(OpenMode.ForWrite), BlockTableRecord)

                        ' The insert is placed only when LoadFileData returns True. For an
                        ' unrecognised extension the empty block definition is still committed
                        ' with the transaction.
                        If LoadFileData(BlkSpc, FilNam) = True Then

                            ' CurrentSpaceId is model or paper space, whichever is active, so the
                            ' insert lands where the user is working.
                            Dim MsSpc As BlockTableRecord = CType(ActDbs.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)

                            ' Inserted at the picked point with scale 1 and rotation 0, so block
                            ' units map one to one onto drawing units.
                            Dim BkrId As BlockReference = AddInsert(MsSpc, BlkSpc, Ppr.Value, 1.0#, 0.0#, Nothing)

                        End If

                        Tr.Commit()

                    End Using

                End If

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Chooses a reader by the uppercased file extension and draws into BlkSpc. It returns True
    ''' once a CGM, SHP, SLD or SVG file has been read through. Any other extension leaves the
    ''' result False. Read errors propagate to the caller.
    ''' </summary>
    Public Function LoadFileData(ByVal BlkSpc As BlockTableRecord, ByVal FilNam As String) As Boolean

        ' Starts False so an extension that matches no branch returns False without touching
        ' BlkSpc.
        LoadFileData = False

        ' Every reader passes new entities to this transaction with AddNewlyCreatedDBObject, so a
        ' caller must already have started one on ActDbs.
        Dim Tr As Transaction = ActDbs().TransactionManager.TopTransaction

        ' Uppercasing lets .svg, .Svg and .SVG all reach the same branch. A name with no extension
        ' gives an empty string and no branch runs.
        Dim FilExt As String = Path.GetExtension(FilNam).ToUpper

        If FilExt = ".CGM" Then

#Region "PROCESS CGM FILE"

            ' FmtFlg holds the precision value handed to every ReadFX call. It starts at 32 until
            ' an integer precision element replaces it, and the polygon reader divides it by 4 to
            ' get bytes per point.
            Dim FmtFlg As Integer = 32
            ' IntVal becomes the MText attachment: 1 for plain text and 2 for annotation text,
            ' which are TopLeft and TopCenter in AttachmentPoint.
            Dim IntVal As Integer = 1
            ' Text height for CGM text, kept between elements; it changes only when annotation
            ' text or a positive scaling mode value arrives.
            Dim ChrSiz As Double = 0.01

            ' The Using closes the stream even when a record read throws part way through the
            ' file.
            Using Fls As FileStream = New FileStream(FilNam, FileMode.Open, FileAccess.Read)

            ' The loop stops at the end of the stream, at END METAFILE, or at the first record
            ' LoadRecord cannot read.
            Do While Fls.Position < Fls.Length

                ' A fresh Command per element; LoadRecord reads one element header and its
                ' parameters and advances Fls past them.
                Dim Cls As New ToolPac.CgmDriver.Command

                If Not Cls.LoadRecord(Fls) Then Exit Do

                ' ParStm holds this element's parameter bytes only, so reading from it can never
                ' run into the next element.
                Dim ParStm As MemoryStream = Cls.Parameters

                Dim Cde As New StreamReader(Cls.Parameters)

                Dim Ctx As String = Cde.ReadToEnd

                ' Rewinds the parameter stream so the binary readers below start at its first byte
                ' after the text read above.
                ParStm.Position = 0

                ' ElementClass picks the CGM element group and ElementID picks the element inside
                ' it; classes and IDs without a Case are skipped without error.
                Select Case Cls.ElementClass

                    Case 0
#Region "  GROUP 0 - DELIMITER   "
#End Region

                        ' Only END METAFILE has an effect; BEGIN METAFILE is read and ignored.
                        Select Case Cls.ElementID

                            Case 1 'DELIMITER / BEGIN METAFILE
                            Case 2 'DELIMITER / END METAFILE : break from loop.

#Region "  END METAFILE   "
#End Region

                                Exit Do

                        End Select

                    Case 1
#Region "  GROUP 1 - METAFILE DESCRIPTOR   "
#End Region

                        Select Case Cls.ElementID

#Region "INTGR - INTEGER PRECISION   "
                            ' Reading this element replaces FmtFlg, so every coordinate read after
                            ' it uses the new precision while earlier elements keep the old one.
                            Case 4

                                '256 A1 80 8

                                '    A1 80 - precision DX = 32 bit integer (automatically added by Corel to start of every file)

                                '    8 - N = number of bits for a point coordinate (byte X = integer)

                                FmtFlg = BinaryUtil.ReadWord(ParStm)

#End Region

                        End Select

                    Case 2
#Region "  GROUP 2 - PICTURE DESCRIPTOR   "
#End Region

                    Case 3
#Region "  GROUP 3 - CONTROL ELEMENTS   "
#End Region

                    Case 4
#Region "  GROUP 4 - DRAWING PRIMITIVES   "
#End Region

                        Select Case Cls.ElementID

#Region "POLYGON"
                            ' IDs 1 and 7 share this code and differ only in closure. The point
                            ' count is the parameter length divided by FmtFlg \ 4: with FmtFlg 32
                            ' each point takes 8 bytes, so 80 bytes give 10 points; with 16 each
                            ' takes 4 bytes, so 80 bytes give 20.
                            Case 1, 7

                                ' The form of the number of data bytes is: (2 * bytes per coordinate * number of points).
                                ' (16) = values are READ as 16 bit integers (2 bytes)
                                ' Thus, each polygon vertex pair (X, Y) occupies 4 bytes in the file.

                                Dim Ppt As Integer = ParStm.Length \ (FmtFlg \ 4)

                                ' Collects only the points that survive the filter below, so the
                                ' polyline vertex count can be less than Ppt.
                                Dim FltPts As New List(Of Point2d)

                                For I As Integer = 1 To Ppt

                                    Dim DblX As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                    Dim DblY As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                    ' A pair is dropped when either coordinate converts to the
                                    ' integer &H7FFF, which is 32767, so such points never become
                                    ' vertices.
                                    If SupGenDouble.ToInteger(DblX) <> &H7FFF AndAlso SupGenDouble.ToInteger(DblY) <> &H7FFF Then FltPts.Add(New Point2d(DblX, DblY))

                                Next

                                ' The constructor value only reserves space; the vertices
                                ' themselves are added one at a time below.
                                Dim Plne As Polyline = New Polyline(FltPts.Count)

                                Plne.SetDatabaseDefaults(ActDbs)

                                ' Vertices go in at consecutive indexes in file order with zero
                                ' bulge and zero start and end width, giving straight segments.
                                For I As Integer = 0 To FltPts.Count - 1

                                    Plne.AddVertexAt(I, FltPts(I), 0, 0, 0)

                                Next

                                ' ID 7 gives a closed polyline and ID 1 an open one.
                                Plne.Closed = (Cls.ElementID = 7)

                                ' The entity is appended to the block record first and then
                                ' registered with the transaction; both steps are needed for it to
                                ' be saved when the caller commits.
                                BlkSpc.AppendEntity(Plne)

                                Tr.AddNewlyCreatedDBObject(Plne, True)

#End Region

#Region "TEXT"
                            ' ID 4 is plain text and ID 5 annotation text. Both end with the
                            ' string, which starts three bytes after the last number read.
                            Case 4, 5

                                ' Rewinds so the text reader starts from the first parameter byte.
                                ParStm.Position = 0
                                Dim DsTxt As String = ""
                                Dim TxP As Double
                                Dim TxQ As Double
                                If Cls.ElementID = 4 Then ' Text

                                    ' The insertion point comes first in a plain text element.
                                    TxP = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                    TxQ = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                    ' Skips three bytes between the point and the string;
                                    ' StreamReader then reads every remaining byte as the text.
                                    ParStm.Position += 3

                                    ' Plain text uses attachment 1, top left.
                                    IntVal = 1

                                    DsTxt = New StreamReader(ParStm).ReadToEnd

                                ElseIf Cls.ElementID = 5 Then ' Annotation text

                                    ' Annotation text carries a width and a height ahead of the
                                    ' point; the height becomes ChrSiz and stays in force for
                                    ' later text elements.
                                    Dim TxtWth As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                    ChrSiz = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                    ' Annotation text uses attachment 2, top centre.
                                    IntVal = 2

                                    TxP = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                    TxQ = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                    ParStm.Position += 3
                                    DsTxt = New StreamReader(ParStm).ReadToEnd

                                End If

                                ' Text that fails IsValid creates no entity, though IntVal and
                                ' ChrSiz still keep the values set above.
                                If SupExtStrings.IsValid(DsTxt) = True Then

                                    Dim TxtIds As MText = New MText

                                    TxtIds.SetDatabaseDefaults(ActDbs)

                                    ' The integer is cast straight to AttachmentPoint, so 1 is
                                    ' TopLeft and 2 is TopCenter.
                                    TxtIds.Attachment = CType(IntVal, AttachmentPoint)

                                    TxtIds.Location = New Point3d(TxP, TxQ, 0)

                                    ' Height is the latest ChrSiz, which starts at 0.01 unless
                                    ' annotation text or scaling mode has changed it.
                                    TxtIds.TextHeight = ChrSiz

                                    TxtIds.Contents = DsTxt

                                    BlkSpc.AppendEntity(TxtIds)

                                    Tr.AddNewlyCreatedDBObject(TxtIds, True)

                                End If

#End Region

#Region "RECTANGLE"
                            Case 11
                                ' The form of the number of data bytes is: (2 * bytes per coordinate * number of points).
                                ' (16) = values are READ as 16 bit integers (2 bytes)
                                ' Thus, each rectangle pair (X1, Y1, X2, Y2) occupies 4 bytes in the file.

                                Dim X1 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Y1 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim X2 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Y2 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                Dim Plne As Polyline = New Polyline(4)
                                Plne.SetDatabaseDefaults(ActDbs)

                                ' Corners run (X1,Y1), (X1,Y2), (X2,Y2), (X2,Y1). For corners
                                ' (0,0) and (4,3) that gives (0,0), (0,3), (4,3), (4,0), closed
                                ' back to the start.
                                Plne.AddVertexAt(0, New Point2d(X1, Y1), 0, 0, 0)
                                Plne.AddVertexAt(1, New Point2d(X1, Y2), 0, 0, 0)
                                Plne.AddVertexAt(2, New Point2d(X2, Y2), 0, 0, 0)
                                Plne.AddVertexAt(3, New Point2d(X2, Y1), 0, 0, 0)
                                Plne.Closed = True

                                BlkSpc.AppendEntity(Plne)

                                Tr.AddNewlyCreatedDBObject(Plne, True)

#End Region

#Region "CIRCLE"
                            Case 12
                                ' The form of the number of data bytes is: (bytes per coordinate * 3).
                                ' (16) = values are READ as 16 bit integers (2 bytes)
                                ' Thus, each circle triplet (X1, Y1, R) occupies 6 bytes in the file.

                                Dim CtrX As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim CtrY As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Rds As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                ' The circle is made from the three values read in order: centre
                                ' X, centre Y, radius.
                                Dim Cir As Circle = New Circle

                                Cir.SetDatabaseDefaults(ActDbs)

                                ' The centre gets Z = 0, so the circle lies in the block's XY
                                ' plane.
                                Cir.Center = New Point3d(CtrX, CtrY, 0)
                                Cir.Radius = Rds

                                BlkSpc.AppendEntity(Cir)

                                Tr.AddNewlyCreatedDBObject(Cir, True)

#End Region

#Region "CIRCULAR ARC 3 POINT"
                            Case 13

                                ' The form of the number of data bytes is: (bytes per coordinate * number of points).
                                ' (16) = values are READ as 16 bit integers (2 bytes)
                                ' Thus, each circular arc triplet (Xc, Yc, X1, Y1, X2, Y2) occupies 12 bytes in the file.

                                Dim Pt1X As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Pt1Y As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Pt2X As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Pt2Y As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Pt3X As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Pt3Y As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                ' The three points define the arc: its center, radius and end angles
                                ' are copied to the Arc, which runs counterclockwise.
                                Dim CrcAr2 As CircularArc2d = New CircularArc2d(New Point2d(Pt1X, Pt1Y), New Point2d(Pt2X, Pt2Y), New Point2d(Pt3X, Pt3Y))

                                ' Centre and radius come from the CircularArc2d fit; the start and
                                ' end angles are worked out below from the original points.
                                Dim ArcIds As Arc = New Arc

                                ArcIds.SetDatabaseDefaults(ActDbs)

                                ArcIds.Center = New Point3d(CrcAr2.Center.X, CrcAr2.Center.Y, 0)
                                ArcIds.Radius = CrcAr2.Radius
                                ' The sign of this cross product shows the turn direction of
                                ' points 1, 2, 3. For (1,0), (0,1), (-1,0) it is (0-1)(0-0) -
                                ' (1-0)(-1-1) = 2, which is positive, so the arc runs
                                ' counterclockwise from angle 0 to π, through the middle point.
                                If (Pt2X - Pt1X) * (Pt3Y - Pt1Y) - (Pt2Y - Pt1Y) * (Pt3X - Pt1X) > 0 Then
                                    ArcIds.StartAngle = Math.Atan2(Pt1Y - CrcAr2.Center.Y, Pt1X - CrcAr2.Center.X)
                                    ArcIds.EndAngle = Math.Atan2(Pt3Y - CrcAr2.Center.Y, Pt3X - CrcAr2.Center.X)
                                Else
                                    ' For a clockwise triple the start and end points are swapped
                                    ' so the counterclockwise Arc still passes through the middle
                                    ' point.
                                    ArcIds.StartAngle = Math.Atan2(Pt3Y - CrcAr2.Center.Y, Pt3X - CrcAr2.Center.X)
                                    ArcIds.EndAngle = Math.Atan2(Pt1Y - CrcAr2.Center.Y, Pt1X - CrcAr2.Center.X)
                                End If

                                ' Appended and then registered with the transaction, in the same
                                ' order as every other entity.
                                BlkSpc.AppendEntity(ArcIds)

                                Tr.AddNewlyCreatedDBObject(ArcIds, True)

#End Region

#Region "RECTANGULAR EXTENT - SHAPE ATTRIBUTE SUBCOMMAND"
                            ' Reads six values from the record and draws nothing for this element.
                            Case 17
                                ' The form of the number of data bytes is: (2 * bytes per coordinate * number of points).
                                ' (16) = values are READ as 16 bit integers (2 bytes)
                                ' Thus, each rectangular extend element (X1, Y1, X2, Y2) occupies 4 bytes in the file.

                                Dim X1 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Y1 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim X2 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Y2 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim X3 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)
                                Dim Y3 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)

#End Region

#Region "MARKER"
                            Case 19

#End Region

#Region "INDICIES"
                            Case 26

#End Region

                            ' Any other drawing element ID is skipped; its parameters were already
                            ' taken by LoadRecord, so the stream stays in step.
                            Case Else
                                Dim SkpCmd As Integer = 0
                        End Select

                    Case 5
#Region "  GROUP 5 - ATTRIBUTES   "
#End Region

                        Select Case Cls.ElementID

#Region "SCALING MODE"
                            ' The first value, when positive, becomes ChrSiz for all later text. A
                            ' value of 2.5 sets height 2.5, while zero or a negative value keeps
                            ' the current height.
                            Case 15

                                Dim Sc1 As Double = BinaryUtil.ReadFX(ParStm, FmtFlg)

                                If Sc1 > 0 Then ChrSiz = Sc1

#End Region

                        End Select

                End Select

            Loop

            ' True is set once the loop ends, whether it ended at END METAFILE, at end of stream
            ' or on a record that could not be read.
            LoadFileData = True

            Fls.Close()

            End Using

#End Region

        ElseIf FilExt = ".SHP" Then

#Region "PROCESS SHP FILE"

            ' Here the file name is a layer name: each point and polyline from this file goes on a
            ' layer of that name.
            Dim BlkNam As String = Path.GetFileNameWithoutExtension(FilNam)

            ' BinaryReader reads little-endian, so the big-endian header fields are passed through
            ' EndianInteger.
            Dim BnrFil As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))

            ' The progress display runs over 100 steps, one for each percent of the file read.
            ProgressInit(ActEdt, "Processing: ", 100)

            '    POSITION     FIELD TYPE    ORDER    CONTENT
            '        0          int            Big      File Code: 9994
            '        4          int            Big      Unused
            '        8          int            Big      Unused
            '       12          int            Big      Unused
            '       16          int            Big      Unused
            '       20          int            Big      Unused
            '       24          int            Big      File length: Total length in 16-bit words (including header)
            '       28          int            Little   Version: 1000
            '       32          int            Little   Shape Type: 1=Point
            '       36          double         Little   Xmin: minimum value of X in the shapefile
            '       44          double         Little   Ymin: minimum value of Y in the shapefile
            '       52          double         Little   Xmax: maximum value of X in the shapefile
            '       60          double         Little   Ymax: maximum value of Y in the shapefile
            '       68          double         Little   Zmin: minimum value of Z in the shapefile    
            '       76          double         Little   Zmax: maximum value of Z in the shapefile    
            '       84          double         Little   Mmin: minimum value of M in the shapefile    
            '       92          double         Little   Mmax: maximum value of M in the shapefile   

            ' Record ID Should be: 9994
            Dim FilCod As Integer = EndianInteger(BnrFil.ReadInt32)

            ' Only a file whose first field, after byte-swapping, is 9994 is read. Any other file
            ' is closed with nothing drawn, and the function still returns True.
            If FilCod = 9994 Then

                '       Position 4-20     Unused
                Dim JnkInt As Integer = BnrFil.ReadInt32
                JnkInt = BnrFil.ReadInt32
                JnkInt = BnrFil.ReadInt32
                JnkInt = BnrFil.ReadInt32
                JnkInt = BnrFil.ReadInt32

                '       Position 24      File Length in 16-bit words
                Dim FilLen As Integer = EndianInteger(BnrFil.ReadInt32)

                ' Version Id Should be: 1000
                Dim VerId As Integer = BnrFil.ReadInt32

                ' Shape Type
                Dim FtrTyp As Integer = BnrFil.ReadInt32

                ' ProOld is the last percentage reported; it starts at 0, so the first record that
                ' gets past 0 percent bumps the display.
                Dim ProOld As Integer

                Dim MinPnt As PointXYZ

                Dim MaxPnt As PointXYZ

                ' Eight doubles follow the two integers, so after this block the reader sits at
                ' byte 36 + 8 × 8 = 100, where the first record header begins.
                MinPnt.X = BnrFil.ReadDouble

                MinPnt.Y = BnrFil.ReadDouble

                MaxPnt.X = BnrFil.ReadDouble

                MaxPnt.Y = BnrFil.ReadDouble

                MinPnt.Z = BnrFil.ReadDouble

                MaxPnt.Z = BnrFil.ReadDouble

                Dim MinMes As Double = BnrFil.ReadDouble

                Dim MaxMes As Double = BnrFil.ReadDouble

                ' FileEnd is set only once a seek reaches or passes the end of the stream.
                Dim FileEnd As Boolean = False

                Do

                    ' Each record starts with a big-endian record number and a big-endian content
                    ' length.
                    Dim Rcd As Integer = EndianInteger(BnrFil.ReadInt32)                         ' Record Number: X

                    ' The length is given in 16-bit words, so doubling gives bytes; 28 words means
                    ' 56 bytes of content after the 8-byte header.
                    Dim RcdSiz As Integer = EndianInteger(BnrFil.ReadInt32) * 2 ' Length in Word: X

                    'Position after the record header, used to seek to the next record
                    Dim RcdEnd As Integer = CInt(BnrFil.BaseStream.Position)

                    ' The first content field is the shape type, stored little-endian.
                    Dim RcdTyp As Integer = BnrFil.ReadInt32

                    Select Case RcdTyp

                        ' A null shape draws nothing; the seek at the bottom of the loop skips its
                        ' content.
                        Case 0      'NULL POINT

                        ' Type 1 gives X and Y with Z left at 0; type 9 reads a third double into
                        ' Z; type 11 reads Z and then M.
                        Case 1, 9, 11      'X,Y COORDINATE POINT (2 Doubles)   /    9 - X,Y, MEASURE POINT (3 Doubles)   /    11 - X,Y,Z,M POINT (4 Doubles)

                            ' Measure (M) is an additional value that can be used to store additional information in a GIS. 
                            ' Many parameters can be used as measure information depending on the purpose of the GIS application. 
                            ' Parameters stored as measure information can include:  quality of information, temperature, concentration, source of information, etc.
                            Dim X As Double = 0.0#
                            Dim Y As Double = 0.0#
                            Dim Z As Double = 0.0#
                            Dim M As Double

                            If RcdTyp = 1 Then ' 2 Doubles

                                X = BnrFil.ReadDouble

                                Y = BnrFil.ReadDouble

                            ElseIf RcdTyp = 9 Then  ' 3 Doubles

                                X = BnrFil.ReadDouble

                                Y = BnrFil.ReadDouble

                                Z = BnrFil.ReadDouble

                            ElseIf RcdTyp = 11 Then  ' 4 Doubles

                                X = BnrFil.ReadDouble

                                Y = BnrFil.ReadDouble

                                Z = BnrFil.ReadDouble

                                M = BnrFil.ReadDouble

                            End If

                            Dim DbPnt As New Point3d(X, Y, Z)

                            ' Each point is set to colour by layer, put on the layer named after
                            ' the file, appended to BlkSpc and registered with the transaction.
                            Using PntIds As New DBPoint(DbPnt)

                                PntIds.SetDatabaseDefaults()

                                PntIds.ColorIndex = ColorByLayer

                                ' LayerAdd is called once per point with the same name, so every
                                ' point ends up on the file's layer.
                                PntIds.LayerId = LayerAdd(ActDbs, BlkNam, -1)

                                BlkSpc.AppendEntity(PntIds)

                                Tr.AddNewlyCreatedDBObject(PntIds, True)

                            End Using

                        ' All of these types share one layout: bounding box, part count, point
                        ' count, part start indexes, then the XY pairs, with Z and M blocks for
                        ' some types.
                        Case 3, 5, 10, 13, 15, 23   ' POLYLINE SHAPE / POLYGON SHAPE    / MULTIPOINT SHAPE / POLYLINE Z SHAPE
                            '                                                    ' POLYGON Z SHAPE  / MULTIPOINT M SHAPE  / POLYLINE M SHAPE    / POLYGON M SHAPE 

                            ' Bounding Box
                            MinPnt.X = BnrFil.ReadDouble
                            ' The record's bounding box overwrites MinPnt and MaxPnt, which keeps
                            ' the reader moving in step with the record layout.
                            MinPnt.Y = BnrFil.ReadDouble
                            MaxPnt.X = BnrFil.ReadDouble
                            MaxPnt.Y = BnrFil.ReadDouble

                            ' Specifies the total number of parts for the shape record. 
                            ' The parts in the shape describe individual sub-geometry/multi-geometries for Polygon Shape (Marine Features)
                            ' and/or Polyline Shape (river network - long river/small river etc)
                            Dim NumParts As Integer

                            ' Specifies the total number of points for all parts in the entire shape record.
                            Dim NumPoint As Integer
                            Dim Points() As Integer

                            Dim OrdMinNum As Double
                            Dim OrdMaxNum As Double

                            Dim OrdXNum() As Double
                            Dim OrdYNum() As Double

                            Dim OrdZNum() As Double         ' Z Coordinates 

                            Dim OrdMnum() As Double         ' M Coordinates 

                            ' The two counts decide both the array sizes and how many bytes are
                            ' read next.
                            NumParts = BnrFil.ReadInt32                                               ' -0- Unsigned Integer 
                            NumPoint = BnrFil.ReadInt32                                               ' -1- Unsigned Integer  

                            ' Both counts must be positive, and the part indexes (4 bytes each)
                            ' plus the XY pairs (16 bytes each) must fit in what is left of the
                            ' stream. Two parts and 10 points need 8 + 160 = 168 bytes. The CLng
                            ' products keep large counts from overflowing Integer.
                            If NumParts > 0 AndAlso NumPoint > 0 AndAlso CLng(NumParts) * 4 + CLng(NumPoint) * 16 <= BnrFil.BaseStream.Length - BnrFil.BaseStream.Position Then

                                ' The Z and M arrays are sized for every type; for types without
                                ' those blocks they stay all zero, so vertices get Z = 0.
                                ReDim Points(NumParts - 1)

                                ReDim OrdXNum(NumPoint - 1)

                                ReDim OrdYNum(NumPoint - 1)

                                ReDim OrdZNum(NumPoint - 1)

                                ReDim OrdMnum(NumPoint - 1)

                                ' Each entry is the index of the first point of that part within
                                ' the shared point arrays.
                                For I As Integer = 0 To NumParts - 1

                                    Points(I) = BnrFil.ReadInt32                                         ' -2- UNSIGNED INTEGERS ARRAY DIM (NUM OF PARTS)

                                Next

                                ' X and Y are stored as interleaved pairs, so both are read in the
                                ' same pass.
                                For I As Integer = 0 To NumPoint - 1

                                    OrdXNum(I) = BnrFil.ReadDouble

                                    OrdYNum(I) = BnrFil.ReadDouble

                                Next

                                ' Types 10, 13 and 15 carry a Z range and one Z value per point
                                ' after the XY pairs.
                                If RcdTyp = 10 Or RcdTyp = 13 Or RcdTyp = 15 Then

                                    OrdMaxNum = BnrFil.ReadDouble                                 ' -3- DOUBLE

                                    OrdMinNum = BnrFil.ReadDouble

                                    For I As Integer = 0 To NumPoint - 1

                                        OrdZNum(I) = BnrFil.ReadDouble                                ' -3- DOUBLE ARRAY DIM(NUM OF POINTS)

                                    Next

                                    ' Types 13 and 15 also carry an M range and one M value per
                                    ' point after the Z block.
                                    If RcdTyp = 13 Or RcdTyp = 15 Then

                                        MinMes = BnrFil.ReadDouble                                   ' -5- DOUBLE

                                        MaxMes = BnrFil.ReadDouble

                                        For I As Integer = 0 To NumPoint - 1

                                            OrdMnum(I) = BnrFil.ReadDouble                            ' -6- DOUBLE ARRAY DIM(NUM OF POINTS)

                                        Next

                                    End If

                                End If

                                ' Now we have all the data we need, we can start looping back through to create the entities. 
                                For I As Integer = 0 To NumParts - 1

                                    ' A part covers the points from its own start index up to the
                                    ' next part's start, and the last part runs to NumPoint. With
                                    ' starts {0, 4} and 10 points, part 0 has indexes 0 to 3 and
                                    ' part 1 has 4 to 9.
                                    Dim SegLen As Integer = 0
                                    Dim NumSts As Integer = Points(I)
                                    Dim NxtSts As Integer = NumPoint

                                    If I < NumParts - 1 Then
                                        NxtSts = Points(I + 1)
                                    End If

                                    ' A part with a negative start, a start past the next part's
                                    ' start, or an end beyond NumPoint is skipped, so the array
                                    ' reads below stay in range.
                                    If NumSts < 0 OrElse NxtSts < NumSts OrElse NxtSts > NumPoint Then
                                        Continue For
                                    End If

                                    SegLen = NxtSts - NumSts

                                    Dim LinSeg As New List(Of Point3d)

                                    For J As Integer = 0 To SegLen - 1

                                        ' Each vertex takes its Z from OrdZNum, which is zero for
                                        ' types without a Z block.
                                        LinSeg.Add(New Point3d(OrdXNum(NumSts + J), OrdYNum(NumSts + J), OrdZNum(NumSts + J)))

                                    Next

                                    ' No bulge list is given, so every segment of the part is
                                    ' straight.
                                    Dim Plineshape As Polyline = AddLwPolyline(BlkSpc, LinSeg, Nothing)

                                    Plineshape.ColorIndex = ColorByLayer

                                    Plineshape.LayerId = LayerAdd(ActDbs, BlkNam, -1)

                                    ' Plinegen makes the linetype pattern run on across vertices
                                    ' rather than restarting at each one.
                                    Plineshape.Plinegen = True

                                Next

                            End If

                        ' Multipoint records create nothing here; the seek below still moves on to
                        ' the next record.
                        Case 8      'X,Y POINT CONTAINER "MULTIPOINT" (4 Doubles and an In)

                        Case Else

                    End Select

                    ' Since "record sizes" are dependent on the data they contain, usually the next record will not 
                    ' start exactly where we predicted. This means we will calculate the file position of the 
                    ' next record in advance, then skip to it using a Seek operation (The next time to run the loop)

                    Dim ProVal As Integer = CInt(BnrFil.BaseStream.Position / BnrFil.BaseStream.Length * 100)

                    ' ProVal is the rounded percentage of the stream read so far; the display is
                    ' bumped only when it rises, so a jump from 3 to 4 percent causes one bump.
                    If ProVal > ProOld Then

                        ProgressBump(ActEdt)

                        ProOld = ProVal

                    End If

                    ' RcdEnd is the position just after the 8-byte header, so adding RcdSiz
                    ' reaches the next header however much the matching case consumed. A header
                    ' ending at 108 with 56 content bytes sends the reader to 164.
                    BnrFil.BaseStream.Seek(RcdEnd + RcdSiz, SeekOrigin.Begin)

                    If BnrFil.BaseStream.Position >= BnrFil.BaseStream.Length Then

                        FileEnd = True

                    End If

                Loop Until FileEnd = True

            End If

            ' Closing the reader closes the file stream under it, then the progress display is
            ' stopped.
            BnrFil.Close()

            ProgressStop(ActEdt)

#End Region

            ' True is returned for any .shp file that is read without an exception, even one that
            ' failed the file code check.
            LoadFileData = True

        ElseIf FilExt = ".SLD" Then

#Region "PROCESS SLD FILE"

            ' FileShare.ReadWrite lets the slide open even while another process has the file open
            ' for writing.
            Using Fls As FileStream = New FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

                Using Brd As BinaryReader = New BinaryReader(Fls)

                    ' The header text takes 17 characters; only its start is compared, so the
                    ' bytes after "AutoCAD Slide" are not checked.
                    Dim CycOne As String = New String(Brd.ReadChars(17))

                    If CycOne.StartsWith("AutoCAD Slide") Then

                        Dim CycTwo As Byte = Brd.ReadByte

                        Dim CycThr As Byte = Brd.ReadByte

                        ' Unless these two bytes are &H56 and &H2, nothing is drawn, yet the
                        ' branch still returns True.
                        If CycTwo = &H56 AndAlso CycThr = &H2 Then

                            ' These five header fields are read to move past the header; only
                            ' SldChk decides whether drawing goes on.
                            Dim SldVrm As Int16 = Brd.ReadInt16

                            Dim SldTyp As Int16 = Brd.ReadInt16

                            Dim DelZro As Integer = Brd.ReadInt32

                            Dim Slidxm As Int16 = Brd.ReadInt16

                            Dim SldChk As Int16 = Brd.ReadInt16

                            ' Hex returns the digits as a string, and the comparison reads that
                            ' string as the number 1234. The check therefore passes only when
                            ' SldChk is &H1234.
                            If Hex(SldChk) = 1234 Then

                                ' Lines are drawn in colour index 7 until an FF command changes
                                ' ColInd.
                                Dim ColInd As Int16 = 7

                                ' ctrl counts the stored vertices of the current filled outline,
                                ' kept at indexes 1 to 256 of the two arrays; index 0 is never
                                ' written. ctrd records whether an outline is open.
                                Dim ctrl As Int16 = 0

                                Dim ctrd As Boolean = False

                                Dim ctrl1(256) As Int16

                                Dim ctrl2(256) As Int16

                                ' CurX and CurY hold the current point that the FB and FE offset
                                ' commands are relative to; both start at 0.
                                Dim CurX As Int16

                                Dim CurY As Int16

                                Do

                                    ' The start of each command is saved so a full vector can
                                    ' re-read its first two bytes as part of a 16-bit coordinate.
                                    Dim StpLen As Integer = CInt(Brd.BaseStream.Position)

                                    Dim Cmd1 As Byte = Brd.ReadByte

                                    ' The second byte selects the command; the first byte is
                                    ' either part of a coordinate or a value used by that command.
                                    Dim Cmd2 As Byte = Brd.ReadByte

                                    ' The second byte selects the command: 0 to 7F is a vector
                                    ' (its coordinate's high byte), FB to FF are named by their
                                    ' Hex text. An unmatched command consumes only its two bytes.
                                    Select Case If(Cmd2 <= &H7F, "0", Hex(Cmd2))

                                        ' A full vector rewinds to the saved start and reads four
                                        ' little-endian Int16 values: from X, from Y, to X, to Y,
                                        ' eight bytes in all. The from point becomes the current
                                        ' point.
                                        Case "0" 'MID BYTE ONLY

                                            Brd.BaseStream.Seek(StpLen, SeekOrigin.Begin)

                                            Dim bX1 As Int16 = Brd.ReadInt16

                                            Dim bY1 As Int16 = Brd.ReadInt16

                                            Dim nX1 As Int16 = Brd.ReadInt16

                                            Dim nY1 As Int16 = Brd.ReadInt16

                                            Dim iPT1 As Point3d = New Point3d(CDbl(bX1), CDbl(bY1), 0.0#)

                                            Dim iPT2 As Point3d = New Point3d(CDbl(nX1), CDbl(nY1), 0.0#)

                                            Dim Ln1 As Line = AddLine(BlkSpc, iPT1, iPT2)

                                            Ln1.ColorIndex = ColInd

                                            CurX = bX1

                                            CurY = bY1

                                        ' FB is an offset vector from four signed bytes: Cmd1 and
                                        ' A1 move the start, B1 and C1 move the end, all relative
                                        ' to the current point. From (100,50) with bytes 5, 246,
                                        ' 3, 2 it draws (105,40) to (103,52), and (105,40) becomes
                                        ' current.
                                        Case "FB"   'VECTOR

                                            Dim A1 As Byte = Brd.ReadByte

                                            Dim B1 As Byte = Brd.ReadByte

                                            Dim C1 As Byte = Brd.ReadByte

                                            ' A byte of 128 or above becomes negative, so 246 gives
                                            ' -10 and 128 gives -128.
                                            Dim nX1 As Int16 = IIf(Cmd1 >= 128, 0 - (256 - Cmd1), Cmd1)

                                            Dim nX2 As Int16 = IIf(A1 >= 128, 0 - (256 - A1), A1)

                                            Dim nY1 As Int16 = IIf(B1 >= 128, 0 - (256 - B1), B1)

                                            Dim nY2 As Int16 = IIf(C1 >= 128, 0 - (256 - C1), C1)

                                            ' The offsets are added in Int16, so the sums must
                                            ' stay between -32768 and 32767.
                                            Dim aX1 As Int16 = CurX + nX1

                                            Dim aY1 As Int16 = CurY + nX2

                                            Dim aX2 As Int16 = CurX + nY1

                                            Dim aY2 As Int16 = CurY + nY2

                                            Dim iPT1 As Point3d = New Point3d(CDbl(aX1), CDbl(aY1), 0.0#)

                                            Dim iPT2 As Point3d = New Point3d(CDbl(aX2), CDbl(aY2), 0.0#)

                                            Dim Lnv1 As Line = AddLine(BlkSpc, iPT1, iPT2)

                                            Lnv1.ColorIndex = ColInd

                                            CurX = aX1

                                            CurY = aY1

                                        ' FC is the only way out of the command loop.
                                        Case "FC" 'End Of Slide Data

                                            Exit Do

                                        ' FD carries a vertex pair. A positive second value stores
                                        ' a vertex while fewer than 256 are held. A non-positive
                                        ' one toggles the outline: the first clears the arrays and
                                        ' opens it, the second draws it.
                                        Case "FD" 'COORDINATE DATA

                                            Dim xt1 As Int16 = Brd.ReadInt16

                                            Dim xt2 As Int16 = Brd.ReadInt16

                                            If xt2 > 0 Then

                                                If ctrl < ctrl1.Length - 1 Then

                                                    ctrl += 1

                                                    ctrl1(ctrl) = xt1

                                                    ctrl2(ctrl) = xt2

                                                End If

                                            Else
                                                If ctrd = False Then
                                                    ctrd = True

                                                    ' Fresh arrays and a zero count mean vertices from
                                                    ' any earlier outline cannot leak into this one.
                                                    ctrl1 = New Int16(256) {}

                                                    ctrl2 = New Int16(256) {}

                                                    ctrl = 0

                                                Else

                                                    ctrd = False

                                                    ' Edges join each stored vertex to the next, then a
                                                    ' last edge runs from the final vertex back to the
                                                    ' first. Three vertices give edges 1 to 2, 2 to 3
                                                    ' and 3 to 1.
                                                    For Itx As Int16 = 2 To ctrl

                                                        Dim bX1 As Int16 = ctrl1(Itx - 1)

                                                        Dim bY1 As Int16 = ctrl2(Itx - 1)

                                                        Dim nX1 As Int16 = ctrl1(Itx)

                                                        Dim nY1 As Int16 = ctrl2(Itx)

                                                        Dim cn1 As String = IIf(Itx = 2, "B", "|")

                                                        Dim iPT1 As Point3d = New Point3d(CDbl(bX1), CDbl(bY1), 0.0#)

                                                        Dim iPT2 As Point3d = New Point3d(CDbl(nX1), CDbl(nY1), 0.0#)

                                                        Dim Lnp1 As Line = AddLine(BlkSpc, iPT1, iPT2)

                                                        Lnp1.ColorIndex = ColInd

                                                    Next

                                                    Dim LstX1 As Int16 = ctrl1(ctrl)

                                                    Dim LstY1 As Int16 = ctrl2(ctrl)

                                                    Dim FstX1 As Int16 = ctrl1(1)

                                                    Dim FstY1 As Int16 = ctrl2(1)

                                                    Dim LstPT1 As Point3d = New Point3d(CDbl(LstX1), CDbl(LstY1), 0.0#)

                                                    Dim LstPT2 As Point3d = New Point3d(CDbl(FstX1), CDbl(FstY1), 0.0#)

                                                    Dim Lnc1 As Line = AddLine(BlkSpc, LstPT1, LstPT2)

                                                    Lnc1.ColorIndex = ColInd

                                                End If

                                            End If

                                        ' FE draws a short line from the current point by the
                                        ' signed offsets Cmd1 and A1, and the end becomes current.
                                        ' From (10,10) with bytes 3 and 253 it draws to (13,7).
                                        Case "FE"   'LINE

                                            Dim A1 As Byte = Brd.ReadByte

                                            Dim nX1 As Int16 = IIf(Cmd1 >= 128, 0 - (256 - Cmd1), Cmd1)

                                            Dim nY1 As Int16 = IIf(A1 >= 128, 0 - (256 - A1), A1)

                                            Dim bX1 As Int16 = CurX

                                            Dim bY1 As Int16 = CurY

                                            Dim aX1 As Int16 = CurX + nX1

                                            Dim aY1 As Int16 = CurY + nY1

                                            Dim iPT1 As Point3d = New Point3d(CDbl(bX1), CDbl(bY1), 0.0#)

                                            Dim iPT2 As Point3d = New Point3d(CDbl(aX1), CDbl(aY1), 0.0#)

                                            Dim Lnf1 As Line = AddLine(BlkSpc, iPT1, iPT2)

                                            Lnf1.ColorIndex = ColInd

                                            CurX = aX1

                                            CurY = aY1

                                        ' FF sets the colour index from its first byte, for every
                                        ' line drawn after it.
                                        Case "FF"  'NEW COLOR

                                            ColInd = Cmd1

                                    End Select

                                Loop

                            End If

                        End If

                    End If

                    Brd.Close()

                End Using

                Fls.Close()

            End Using


#End Region

            ' True is returned whenever the slide file opens and is read without an exception,
            ' whether or not its header checks passed.
            LoadFileData = True

        ElseIf FilExt = ".SVG" Then

#Region "PROCESS SVG FILE"

            ' With DsSft True, the closing step of each path resets SvgClr before testing it, so
            ' paths come out as polylines rather than solid hatches.
            Dim DsSft As Boolean = True
            ' DsPct is the font size read from font-size attributes or a group; text height is
            ' 0.69 times this value.
            Dim DsPct As Double = 0.0#
            Dim SvgFlw As Double
            ' SvgClr is the current fill, Long.MinValue meaning no fill. It carries from tag to
            ' tag until a closing g tag resets it, so a group's fill reaches every shape inside
            ' it.
            Dim SvgClr As Long = Long.MinValue
            ' SvgPnt is the stroke colour for paths; while it is Long.MinValue the path polyline
            ' gets colour 0.
            Dim SvgPnt As Long = Long.MinValue
            ' SvgPct is the stroke width for path polylines, set by a path's or group's
            ' stroke-width and cleared to 0 by a closing g.
            Dim SvgPct As Double = 0.0#
            Dim DsTxt As String = "Arial"
            ' DsClr is the stroke colour for circles, ellipses and lines. It starts at 256 and
            ' keeps the last stroke value seen from one tag to the next.
            Dim DsClr As Integer = 256

            ' DsMtx is filled in by each text tag and handed to MtextAddX.
            Dim DsMtx As DsMtextX = Nothing

            'Method #1 Read entire file
            Dim SvgStr As String = File.ReadAllText(FilNam)

            'Method #2 Replace Tabs, Linefeeds, Returns, Returns and Linefeeds
            SvgStr = SvgStr.Replace(vbTab, "")
            ' Removing line breaks and tabs turns the whole file into one line, so tags can be
            ' split on text alone.
            SvgStr = SvgStr.Replace(vbLf, "")
            SvgStr = SvgStr.Replace(vbCr, "")
            SvgStr = SvgStr.Replace(vbCrLf, "")

            'Method #3 For 10 spaces generate replacement string 1, 2, 3, 4, 5, 6,  7,  8,  9, 10 spaces 
            For I As Integer = 1 To 10
                ' Closes up gaps of one to ten spaces between tags, so "> <" becomes "><". Longer
                ' gaps are left, and the tags on either side of them are not split apart.
                SvgStr = SvgStr.Replace(">" & StrDup(I, " ") & "<", "><")
            Next I

            'Method #4 Replace carots with carot and overstrike mark -> ¦<
            SvgStr = SvgStr.Replace("><", ">¦<")

            ' Pieces come from splitting at each marker set between tags. Text content has no "><"
            ' inside it, so <text x="5">Hi</text> stays one piece, with its content.
            Dim FenNodLst As New List(Of String)(SvgStr.Split("¦"))

            For Each FenNod As String In FenNodLst

                ' Only pieces that start with < and end with > are handled. The brackets and any
                ' trailing slash are removed, so <circle cx="5" r="2"/> becomes circle cx="5"
                ' r="2".
                If FenNod.StartsWith("<") AndAlso FenNod.EndsWith(">") Then

                    FenNod = FenNod.Substring(1, FenNod.Length - 2)

                    If FenNod.EndsWith(" /") Then

                        FenNod = FenNod.Substring(0, FenNod.Length - 2)

                    ElseIf FenNod.EndsWith("/") Then

                        FenNod = FenNod.Substring(0, FenNod.Length - 1)

                    End If

                    FenNod = FenNod.Trim

#Region "CIRCLE"
                    ' Tags are matched by prefix in this order, so the first branch whose word a
                    ' tag begins with handles it; the G branch near the end takes any tag starting
                    ' with G that nothing before it matched.
                    If FenNod.ToUpper.StartsWith("CIRCLE") Then

                        ' Drops the six letters of circle and the space after them.
                        FenNod = FenNod.Substring(7)

                        ' Each space-separated piece is read as name=value. A piece without "="
                        ' is skipped.
                        Dim CspLst() As String = FenNod.Split(" ")

                        ' XPos, YPos and RadVal have no initializer. VB keeps such locals across
                        ' passes of the enclosing For Each, so a circle that omits cx, cy or r
                        ' reuses the value from the previous circle tag.
                        Dim XPos As Double
                        Dim YPos As Double
                        Dim RadVal As Double

                        For Each SpcVal In CspLst

                            If Not SpcVal.Contains("=") Then Continue For

                            Dim SalLst() As String = SpcVal.Split("=")

                            ' The quotes are removed so the value can be converted to a number or
                            ' looked up as a colour.
                            SalLst(1) = SalLst(1).Replace("""", "").Trim

                            Select Case SalLst(0).ToUpper

                                Case "FILL"

                                    ' The fill colour persists after this tag, so later shapes
                                    ' without their own fill attribute pick it up.
                                    SvgClr = Svg2Col(SalLst(1))

                                Case "STROKE"

                                    ' Math.Max turns NONE, which is Long.MinValue, into 0, so the
                                    ' stroke always holds a usable colour value.
                                    DsClr = CInt(Math.Max(Svg2Col(SalLst(1)), 0))

                                Case "CX"

                                    ' "cm" is removed before the implicit conversion, so "12cm"
                                    ' gives 12.
                                    XPos = SalLst(1).Replace("cm", "")

                                Case "CY"

                                    ' Y is negated because SVG's Y axis points down while the
                                    ' drawing's points up; cy="30" lands at Y = -30.
                                    YPos = -SalLst(1).Replace("cm", "")

                                Case "R"

                                    RadVal = SupExtStrings.ToDouble(SalLst(1))

                            End Select

                        Next

                        Dim CirPnt As New Point3d(XPos, YPos, 0)

                        ' The outline circle is drawn first; the fill polyline below is a separate
                        ' entity on top of it.
                        Dim DsCrl As Circle = AddCircle(BlkSpc, CirPnt, RadVal)

                        DsCrl.Color = Value2Color(DsClr)

                        ' The fill is a closed two-vertex polyline with bulge 1 on both segments,
                        ' forming two half circles from x−r/2 to x+r/2 and back. Its width of r
                        ' covers radius 0 to r, so r = 10 gives width 10 and a disc of radius 10,
                        ' in the fill colour.
                        If SvgClr > Long.MinValue Then

                            Dim PntLst As New List(Of Point3d)(2)

                            Dim BlgLst As New List(Of Double)(2)

                            PntLst.Add(New Point3d(XPos - RadVal / 2, YPos, 0))

                            BlgLst.Add(1)

                            PntLst.Add(New Point3d(XPos + RadVal / 2, YPos, 0))

                            BlgLst.Add(1)

                            Dim LwpFil As Polyline = AddLwPolyline(BlkSpc, PntLst, BlgLst)

                            LwpFil.Closed = True

                            ' The fill uses the current SvgClr, which may have come from an
                            ' earlier tag or an enclosing group.
                            LwpFil.Color = Value2Color(SvgClr)

                            LwpFil.ConstantWidth = RadVal

                        End If

#End Region

#Region "ELLIPSE"
                    ElseIf FenNod.ToUpper.StartsWith("ELLIPSE") Then

                        ' Drops the seven letters of ellipse and the space after them.
                        FenNod = FenNod.Substring(8).Trim

                        Dim CspLst() As String = FenNod.Split(" ")

                        ' These have no initializer either, so a missing cx, cy, rx or ry reuses
                        ' the previous ellipse's value.
                        Dim XPos As Double
                        Dim YPos As Double
                        Dim RdsX As Double
                        Dim RdsY As Double

                        For Each SpcVal In CspLst

                            If Not SpcVal.Contains("=") Then Continue For

                            Dim SalLst() As String = SpcVal.Split("=")

                            SalLst(1) = SalLst(1).Replace("""", "").Trim

                            Select Case UCase(SalLst(0))

                                Case "FILL"

                                    SvgClr = Svg2Col(SalLst(1))

                                Case "STROKE"

                                    DsClr = CInt(Math.Max(Svg2Col(SalLst(1)), 0))

                                Case "CX"

                                    ' Here the value is converted implicitly with no unit
                                    ' stripping.
                                    XPos = SalLst(1)

                                Case "CY"

                                    YPos = -SalLst(1)

                                Case "RX"

                                    RdsX = SalLst(1)

                                Case "RY"

                                    RdsY = SalLst(1)

                            End Select

                        Next

                        Dim RadRto As Double
                        Dim VctX As Double
                        Dim VctY As Double
                        ' The longer radius sets the major axis and the ratio is short over long.
                        ' rx 10 and ry 4 give axis (10,0) and ratio 0.4; rx 3 and ry 6 give axis
                        ' (0,6) and ratio 0.5. Equal radii use a ratio just under 1 and an X axis.
                        If RdsX = RdsY Then

                            RadRto = 0.99989998340606690

                            VctX = RdsX

                            VctY = 0.0#

                        ElseIf RdsX > RdsY Then

                            RadRto = RdsY / RdsX

                            VctX = RdsX

                            VctY = 0.0#

                        Else

                            RadRto = RdsX / RdsY

                            VctX = 0.0#

                            VctY = RdsY

                        End If

                        Dim EllCnt As New Point3d(XPos, YPos, 0.0#)

                        Dim EllMjr As New Vector3d(VctX, VctY, 0.0#)

                        ' AddEllipse takes the centre, the major axis vector whose length is the
                        ' major radius, and the ratio.
                        Dim EllIds As Ellipse = AddEllipse(BlkSpc, EllCnt, EllMjr, RadRto)

                        EllIds.Color = Value2Color(DsClr)


#End Region

#Region "LINE"
                    ElseIf FenNod.ToUpper.StartsWith("LINE") Then

                        ' Drops the four letters of line and the space after them.
                        FenNod = FenNod.Substring(5)

                        Dim SpcLst() As String = FenNod.Split(" ")

                        Dim XPs1 As Double
                        Dim YPs1 As Double
                        Dim XPs2 As Double
                        Dim YPs2 As Double

                        For Each SpcStr As String In SpcLst

                            If SpcStr.Contains("=") Then

                                Dim ItxLst() As String = SpcStr.Split("=")

                                ItxLst(1) = ItxLst(1).Replace("""", "").Trim

                                Select Case UCase(ItxLst(0))

                                    Case "FILL"

                                        SvgClr = Svg2Col(ItxLst(1))

                                    Case "STROKE"

                                        DsClr = CInt(Math.Max(Svg2Col(ItxLst(1)), 0))

                                    Case "STROKE-WIDTH"

                                        ' SvgFlw is shared across line tags, so a line without
                                        ' stroke-width keeps the last width set.
                                        SvgFlw = SupExtStrings.ToDouble(ItxLst(1))

                                    Case "X1"

                                        XPs1 = ItxLst(1)

                                    Case "Y1"

                                        ' Both Y values are negated to turn SVG's downward Y into
                                        ' the drawing's upward Y.
                                        YPs1 = -ItxLst(1)

                                    Case "X2"

                                        XPs2 = ItxLst(1)

                                    Case "Y2"

                                        YPs2 = -ItxLst(1)

                                End Select

                            End If

                        Next

                        Dim LnsLst As New List(Of Point3d)(2)

                        LnsLst.Add(New Point3d(XPs1, YPs1, 0))

                        LnsLst.Add(New Point3d(XPs2, YPs2, 0))

                        ' The two-vertex polyline stands in for the SVG line, which lets it take
                        ' the stroke width as ConstantWidth.
                        Dim LwpFil As Polyline = AddLwPolyline(BlkSpc, LnsLst, Nothing)

                        LwpFil.Closed = True

                        LwpFil.Color = Value2Color(DsClr)

                        LwpFil.ConstantWidth = SvgFlw

#End Region

#Region "PATH"
                    ElseIf FenNod.ToUpper.StartsWith("PATH") Then

                        ' Drops the four letters of path and the space after them.
                        FenNod = FenNod.Substring(5).Trim

                        ' XYZVec keeps the last control point for the smooth S and T commands.
                        ' CurPnt is the pen position and PntLst the vertices of the current
                        ' subpath. CurPnt has no initializer, so it carries over from the previous
                        ' path tag.
                        Dim XYZVec As New PointXYZ
                        Dim CurPnt As PointXYZ
                        Dim IsClose As Boolean = False
                        Dim PntLst As New List(Of PointXYZ)
                        ' SvgParse splits at closing quotes, so a d value containing spaces, such
                        ' as "M 0 0 L 10 0", stays in one piece.
                        Dim NodLst() As String = SvgParse(FenNod)

                        For Each NodItx In NodLst

                            ' Each piece splits at "=" into a name and a quoted value.
                            Dim ItxLst() As String = NodItx.Split("=")

                            ItxLst(1) = ItxLst(1).Replace("""", "").Trim

                            Select Case UCase(ItxLst(0))

                                Case "D"

                                    ' A d string over 1000 characters prints a start message here
                                    ' and a done message once spacing is complete.
                                    If NodItx.Length > 1000 Then

                                        EchoString(ActEdt, "DS> Evaluating Long Path String ... ", False)

                                    End If

                                    Dim StvStr As String = ""

                                    Dim SvrStr As String = ""

                                    ' These are the command letters recognised. Any other letter,
                                    ' such as A, is not separated out and later ends the command
                                    ' loop through Case Else.
                                    Dim SvgLst As New List(Of String)({"C", "H", "L", "M", "Q", "S", "T", "V", "Z"})

                                    ' One pass adds a space before a command letter that follows a
                                    ' number, adds one after a command letter, and turns commas
                                    ' into spaces. "M10,20L30,40Z" becomes "M 10 20 L 30 40 Z".
                                    For C As Integer = 0 To ItxLst(1).Length - 1

                                        Dim PthChr As String = ItxLst(1).Substring(C, 1)

                                        If SvgLst.Contains(PthChr.ToUpper) AndAlso Not StvStr.EndsWith(" ") AndAlso IsNumeric(SvrStr) Then

                                            StvStr &= " "

                                        End If

                                        If SvgLst.Contains(SvrStr.ToUpper) Then

                                            If Not PthChr = " " Then

                                                If Not StvStr.EndsWith(" ") Then

                                                    StvStr &= " "

                                                End If

                                            End If

                                        End If

                                        If PthChr = "," Then

                                            PthChr = " "

                                        End If

                                        StvStr &= PthChr

                                        SvrStr = PthChr

                                    Next

                                    ' Repeated spaces are collapsed so splitting on a single space
                                    ' gives no empty tokens.
                                    Do While StvStr.Contains("  ")

                                        StvStr = StvStr.Replace("  ", " ")

                                    Loop

                                    ItxLst(1) = StvStr.Trim

                                    If NodItx.Length > 1000 Then

                                        EchoString(ActEdt, "DS> Evaluating Long Path String ... Done.", True)

                                    End If

                                    ' A minus sign right after a digit starts a new number, so
                                    ' "10-5" becomes "10 -5" and gives two tokens.
                                    For N As Byte = 0 To 9

                                        Dim OldStr As String = N.ToString & "-"

                                        Dim NewStr As String = N.ToString & " -"

                                        ItxLst(1) = ItxLst(1).Replace(OldStr, NewStr)

                                    Next

                                    Dim P1 As PointXYZ
                                    Dim P2 As PointXYZ
                                    Dim P3 As PointXYZ
                                    Dim P4 As PointXYZ

                                    Dim Ax As Double
                                    Dim Ay As Double
                                    Dim Bx As Double
                                    Dim By As Double
                                    Dim E1 As Double
                                    Dim E2 As Double
                                    Dim E3 As Double
                                    Dim E4 As Double

                                    Dim QudCtl As PointXYZ
                                    Dim QudEnd As PointXYZ

                                    Dim ItxPos As Integer = 0

                                    ' Tokens alternate command letters and numbers; ItxPos points
                                    ' at the next command letter to handle.
                                    Dim CmdLst As New List(Of String)(ItxLst(1).Split(" "))

                                    Do While ItxPos < CmdLst.Count

                                        Dim CmdStr As String = CmdLst(ItxPos)

                                        ' Each case reads its numbers from the tokens after the
                                        ' letter, turns them to Double implicitly, negates Y, and
                                        ' moves ItxPos past what it used.
                                        Select Case CmdStr

                                            ' Upper case takes absolute points and lower case
                                            ' offsets from CurPnt. For S and s the first control
                                            ' point is built from XYZVec and CurPnt through
                                            ' PntPolarX, AzimuthX and DistanceX.
                                            Case "C", "c", "S", "s"

                                                If CmdStr = "C" Then
                                                    P1 = CurPnt
                                                    P2 = XYZ2PNT(CmdLst(ItxPos + 1), -CmdLst(ItxPos + 2), 0)
                                                    P3 = XYZ2PNT(CmdLst(ItxPos + 3), -CmdLst(ItxPos + 4), 0)
                                                    P4 = XYZ2PNT(CmdLst(ItxPos + 5), -CmdLst(ItxPos + 6), 0)

                                                ElseIf CmdStr = "c" Then
                                                    P1 = CurPnt
                                                    P2 = XYZ2PNT(CurPnt.X + CmdLst(ItxPos + 1), CurPnt.Y + -CmdLst(ItxPos + 2), 0)
                                                    P3 = XYZ2PNT(CurPnt.X + CmdLst(ItxPos + 3), CurPnt.Y + -CmdLst(ItxPos + 4), 0)
                                                    P4 = XYZ2PNT(CurPnt.X + CmdLst(ItxPos + 5), CurPnt.Y + -CmdLst(ItxPos + 6), 0)

                                                ElseIf CmdStr = "S" Then
                                                    P1 = CurPnt
                                                    P2 = PntPolarX(CurPnt, AzimuthX(XYZVec, CurPnt), DistanceX(XYZVec, CurPnt, False))
                                                    P3 = XYZ2PNT(CmdLst(ItxPos + 1), -CmdLst(ItxPos + 2), 0)
                                                    P4 = XYZ2PNT(CmdLst(ItxPos + 3), -CmdLst(ItxPos + 4), 0)

                                                ElseIf CmdStr = "s" Then
                                                    P1 = CurPnt
                                                    P2 = PntPolarX(CurPnt, AzimuthX(XYZVec, CurPnt), DistanceX(XYZVec, CurPnt, False))
                                                    P3 = XYZ2PNT(CurPnt.X + CmdLst(ItxPos + 1), CurPnt.Y + -CmdLst(ItxPos + 2), 0)
                                                    P4 = XYZ2PNT(CurPnt.X + CmdLst(ItxPos + 3), CurPnt.Y + -CmdLst(ItxPos + 4), 0)

                                                End If

                                                ' These are the power-form coefficients of a cubic
                                                ' Bézier: x(t) = E1·t³ + Bx·t² + Ax·t + P1.X, and
                                                ' the same in Y with E2, By and Ay.
                                                Ax = 3 * (P2.X - P1.X)
                                                Bx = 3 * (P3.X - P2.X) - Ax
                                                E1 = P4.X - P1.X - Ax - Bx
                                                Ay = 3 * (P2.Y - P1.Y)
                                                By = 3 * (P3.Y - P2.Y) - Ay
                                                E2 = P4.Y - P1.Y - Ay - By

                                                ' Samples t from 0 in steps of 0.05. P4 is added
                                                ' right after, so the exact end point is present
                                                ' whatever the last sample reached.
                                                For T As Double = 0 To 1 Step 0.05

                                                    E3 = E1 * Math.Pow(T, 3) + Bx * Math.Pow(T, 2) + Ax * T + P1.X

                                                    E4 = E2 * Math.Pow(T, 3) + By * Math.Pow(T, 2) + Ay * T + P1.Y

                                                    PntLst.Add(XYZ2PNT(E3, E4, 0))

                                                Next

                                                PntLst.Add(P4)

                                                ' P3 is kept as the previous control point for a
                                                ' following S.
                                                XYZVec = P3

                                                CurPnt = P4

                                                ' C and c use seven tokens (the letter and six
                                                ' numbers) and S and s use five. A further set of
                                                ' numbers with no letter before it falls to Case
                                                ' Else and ends parsing.
                                                ItxPos += IIf(CmdStr.ToUpper = "C", 7, 5)

                                            ' H changes only X and v changes only Y; the other
                                            ' coordinate of CurPnt is kept.
                                            Case "H", "h"

                                                If CmdStr = "H" Then
                                                    CurPnt.X = CmdLst(ItxPos + 1)
                                                Else
                                                    CurPnt.X = CurPnt.X + CmdLst(ItxPos + 1)
                                                End If

                                                PntLst.Add(CurPnt)

                                                ItxPos += 2

                                            ' L and l take coordinate pairs until the next command
                                            ' letter or the end of the list. In "L 1 2 3 4 Z" two
                                            ' points are added, LinIdx reaches 4 and ItxPos moves
                                            ' 5 tokens on, to the Z.
                                            Case "L", "l"

                                                Dim LinIdx As Integer = 0
                                                Dim LinEnd As Boolean = False

                                                Do While Not LinEnd

                                                    If CmdStr = "L" Then
                                                        CurPnt.X = CmdLst(ItxPos + LinIdx + 1)
                                                        CurPnt.Y = -CmdLst(ItxPos + LinIdx + 2)
                                                        PntLst.Add(CurPnt)
                                                    Else
                                                        CurPnt.X = CurPnt.X + CmdLst(ItxPos + LinIdx + 1)
                                                        CurPnt.Y = CurPnt.Y + -CmdLst(ItxPos + LinIdx + 2)
                                                        PntLst.Add(CurPnt)
                                                    End If

                                                    LinIdx += 2

                                                    If ItxPos + LinIdx >= CmdLst.Count - 1 Then
                                                        LinEnd = True
                                                    ElseIf SvgLst.Contains(CmdLst(ItxPos + LinIdx + 1).ToUpper) Then
                                                        LinEnd = True
                                                    End If

                                                Loop

                                                ItxPos += LinIdx + 1

                                            ' A moveto first draws any points already collected as
                                            ' their own polyline, using the stroke colour and
                                            ' width in effect at that moment, and then starts a
                                            ' new subpath.
                                            Case "M", "m"

                                                If PntLst.Count > 0 Then

                                                    Dim DsPlm As New DsPolylineX

                                                    PolylineResizeX(DsPlm, PntLst.Count, False)

                                                    DsPlm.VtxPts = PntLst.ToArray

                                                    DsPlm.Closed = IsClose

                                                    DsPlm.Color = CInt(IIf(SvgPnt = Long.MinValue, 0, SvgPnt))

                                                    DsPlm.Linetype = "Continuous"

                                                    DsPlm.Width = SvgPct

                                                    PolyAddX(ActDbs, Tr, BlkSpc, DsPlm)

                                                    PntLst.Clear()

                                                    IsClose = False

                                                End If

                                                ' M sets an absolute pen position and m moves
                                                ' relative to CurPnt, which may still hold the last
                                                ' point of the previous path tag.
                                                If CmdStr = "M" Then
                                                    CurPnt.X = CmdLst(ItxPos + 1)
                                                    CurPnt.Y = 0 - CmdLst(ItxPos + 2)
                                                Else
                                                    CurPnt.X = CurPnt.X + CmdLst(ItxPos + 1)
                                                    CurPnt.Y = CurPnt.Y + -CmdLst(ItxPos + 2)
                                                End If

                                                PntLst.Add(CurPnt)

                                                ItxPos += 3

                                            ' Quadratic curves are built by repeated
                                            ' interpolation: a point a fraction of the way along
                                            ' start to control and along control to end, then the
                                            ' same fraction between those two. At 0.5 with (0,0),
                                            ' (10,10), (20,0) that gives (5,5) and (15,5), then
                                            ' (10,5).
                                            Case "Q", "q", "T", "t"

                                                Dim QudStr As PointXYZ = CurPnt

                                                If CmdStr = "Q" Then
                                                    QudCtl.X = CmdLst(ItxPos + 1)
                                                    QudCtl.Y = -CmdLst(ItxPos + 2)
                                                    QudEnd.X = CmdLst(ItxPos + 3)
                                                    QudEnd.Y = -CmdLst(ItxPos + 4)

                                                ElseIf CmdStr = "q" Then
                                                    QudCtl.X = CurPnt.X + CmdLst(ItxPos + 1)
                                                    QudCtl.Y = CurPnt.Y + -CmdLst(ItxPos + 2)
                                                    QudEnd.X = CurPnt.X + CmdLst(ItxPos + 3)
                                                    QudEnd.Y = CurPnt.Y + -CmdLst(ItxPos + 4)

                                                ElseIf CmdStr = "T" Then
                                                    ' For T and t the control point is built from the
                                                    ' previous control point XYZVec and the start point,
                                                    ' in the same way as for S.
                                                    QudCtl = PntPolarX(QudStr, AzimuthX(XYZVec, QudStr), DistanceX(XYZVec, QudStr, False))
                                                    QudEnd.X = CmdLst(ItxPos + 1)
                                                    QudEnd.Y = -CmdLst(ItxPos + 2)

                                                ElseIf CmdStr = "t" Then
                                                    QudCtl = PntPolarX(QudStr, AzimuthX(XYZVec, QudStr), DistanceX(XYZVec, QudStr, False))
                                                    QudEnd.X = CurPnt.X + CmdLst(ItxPos + 1)
                                                    QudEnd.Y = CurPnt.Y + -CmdLst(ItxPos + 2)

                                                End If

                                                ' Fractions run from 0.05 to 0.95 only; the start is
                                                ' already the current point and QudEnd is added
                                                ' after the loop.
                                                For QudPct As Single = 0.05F To 0.95F Step 0.05F

                                                    Dim QudPt1 As PointXYZ = PntOnLineX(QudStr, QudCtl, DistanceX(QudStr, QudCtl, False) * QudPct)

                                                    Dim QudPt2 As PointXYZ = PntOnLineX(QudCtl, QudEnd, DistanceX(QudCtl, QudEnd, False) * QudPct)

                                                    Dim QudPnt As PointXYZ = PntOnLineX(QudPt1, QudPt2, DistanceX(QudPt1, QudPt2, False) * QudPct)

                                                    PntLst.Add(QudPnt)

                                                Next

                                                PntLst.Add(QudEnd)

                                                XYZVec = QudCtl

                                                CurPnt = QudEnd

                                                ' Q and q use five tokens and T and t use three.
                                                ItxPos += IIf(CmdStr.ToUpper = "Q", 5, 3)

                                            Case "V", "v"

                                                If CmdStr = "V" Then
                                                    CurPnt.Y = -CmdLst(ItxPos + 1)
                                                Else
                                                    CurPnt.Y = CurPnt.Y + -CmdLst(ItxPos + 1)
                                                End If

                                                PntLst.Add(CurPnt)

                                                ItxPos += 2

                                            ' Z or z closes the subpath and goes back to its first
                                            ' point; the commands after it are read on.
                                            Case "Z", "z"

                                                ' Closing sets IsClose for the next flush and moves
                                                ' CurPnt back to the subpath's first point, so a
                                                ' following relative command starts there.
                                                IsClose = True

                                                If PntLst.Count > 0 Then CurPnt = PntLst(0)

                                                ItxPos += 1

                                            ' Any token that is not a recognised letter stops
                                            ' parsing of the rest of this d string.
                                            Case Else

                                                Exit Do

                                        End Select

                                    Loop

                                ' Fill, stroke and stroke-width only affect subpaths flushed after
                                ' them. Attributes written after d therefore reach only the last
                                ' subpath, which is drawn after the attribute loop.
                                Case "FILL"

                                    SvgClr = Svg2Col(ItxLst(1))

                                Case "STROKE"

                                    SvgPnt = Svg2Col(ItxLst(1))


                                Case "STROKE-WIDTH"

                                    SvgPct = CDbl(ItxLst(1))

                            End Select

                        Next

                        ' Draws the last subpath once all attributes are read; earlier subpaths
                        ' were drawn at each moveto.
                        If PntLst.Count > 0 Then

                            SvgClr = IIf(DsSft = True, Long.MinValue, SvgClr)

                            If SvgClr > Long.MinValue Then

                                Dim HchGnd As New DsHatchX

                                HchGnd.BndPts = New PointXYZ(PntLst.Count - 1) {}

                                For I As Integer = 0 To PntLst.Count - 1

                                    HchGnd.BndPts(I) = PntLst(I)

                                Next

                                If PntEqualX(PntLst(0), PntLst(PntLst.Count - 1), False, 0.00000001) = True Then

                                    ReDim Preserve HchGnd.BndPts(HchGnd.BndPts.Length - 1)

                                End If

                                HchGnd.Color = CInt(SvgClr)
                                HchGnd.HpName = "SOLID"
                                HchGnd.HpScale = 1

                            Else

                                ' The remaining points become one polyline with the current
                                ' closure, stroke colour and width.
                                Dim DsPly As New DsPolylineX

                                PolylineResizeX(DsPly, PntLst.Count, False)

                                DsPly.VtxPts = PntLst.ToArray

                                DsPly.Closed = IsClose

                                DsPly.Color = CInt(IIf(SvgPnt = Long.MinValue, 0, SvgPnt))

                                DsPly.Linetype = "Continuous"

                                DsPly.Width = SvgPct

                                PolyAddX(ActDbs, Tr, BlkSpc, DsPly)

                            End If

                        End If

                        ' The stroke is reset after each path so the next path does not inherit
                        ' it; fill and width carry on.
                        SvgPnt = 256

#End Region

#Region "POLY"
                        'Polygon
                        'Polyline
                    ElseIf FenNod.ToUpper.StartsWith("POLY") Then

                        Dim DsPly As New DsPolylineX

                        ' A polygon tag gives a closed polyline and a polyline tag an open one.
                        DsPly.Closed = FenNod.ToUpper.StartsWith("POLYGON")

                        ' Both words are 8 characters long; for polygon this also drops the space,
                        ' and for polyline the Trim removes it.
                        FenNod = FenNod.Substring(8).Trim

                        Dim NodLst() As String = SvgParse(FenNod)

                        For Each NodItx In NodLst

                            Dim ItxLst() As String = NodItx.Split("=")

                            ItxLst(1) = ItxLst(1).Replace("""", "").Trim

                            Select Case UCase(ItxLst(0))

                                Case "FILL"

                                    SvgClr = Svg2Col(ItxLst(1))

                                Case "STROKE"

                                    DsPly.Color = CInt(Math.Max(Svg2Col(ItxLst(1)), 0))

                                Case "STROKE-WIDTH"

                                    DsPly.Width = ItxLst(1)

                                Case "POINTS"

                                    Dim PntLst As New List(Of PointXYZ)

                                    ' The points value splits on spaces into pairs and each pair
                                    ' on commas, with Y negated. "0,0 10,0 10,10" gives (0,0),
                                    ' (10,0), (10,-10).
                                    For Each PntStr In New List(Of String)(ItxLst(1).Split(" "))

                                        Dim CrdLst As New List(Of String)(PntStr.Split(","))

                                        PntLst.Add(XYZ2PNT(CrdLst(0), -CrdLst(1), 0))

                                    Next

                                    PolylineResizeX(DsPly, PntLst.Count, False)

                                    DsPly.VtxPts = PntLst.ToArray

                            End Select

                        Next

                        ' The stroke colour and width come only from this tag's own attributes;
                        ' the shared SvgPnt and SvgPct are not used here.
                        PolyAddX(ActDbs, Tr, BlkSpc, DsPly)

#End Region

#Region "RECT"
                    ElseIf FenNod.ToUpper.StartsWith("RECT") Then

                        ' Drops the four letters of rect and the space after them.
                        FenNod = FenNod.Substring(5)

                        Dim RecPtX As New PointXYZ

                        Dim DsPly As New DsPolylineX

                        ' Four vertices are reserved so the corner assignments below have slots to
                        ' write into.
                        PolylineResizeX(DsPly, 4, False)

                        Dim IsrLst() As String = FenNod.Split(" ")

                        Dim RecWth As Double

                        Dim RecHgt As Double

                        For Each IsrStr As String In IsrLst

                            If IsrStr.Contains("=") Then

                                Dim ItxLst() As String = IsrStr.Split("=")

                                ItxLst(1) = ItxLst(1).Replace("""", "").Trim

                                Select Case UCase(ItxLst(0))

                                    Case "FILL"

                                        SvgClr = Svg2Col(ItxLst(1))

                                    Case "STROKE"

                                        DsPly.Color = CInt(Math.Max(Svg2Col(ItxLst(1)), 0))

                                    Case "X"

                                        RecPtX.X = CDbl(ItxLst(1))

                                    Case "Y"

                                        RecPtX.Y = CDbl(ItxLst(1))

                                    Case "WIDTH"

                                        RecWth = CDbl(ItxLst(1))

                                    Case "HEIGHT"

                                        RecHgt = CDbl(ItxLst(1))

                                    ' Corner radii are read and ignored, so rounded rectangles
                                    ' come out with square corners.
                                    Case "RX"

                                    Case "RY"

                                End Select

                            End If

                        Next

                        ' The corners run from (x,-y) across, then down by the height. x 10, y 20,
                        ' width 30, height 5 gives (10,-20), (40,-20), (40,-25), (10,-25).
                        DsPly.VtxPts(0).X = RecPtX.X
                        DsPly.VtxPts(0).Y = 0 - RecPtX.Y

                        DsPly.VtxPts(1).X = RecPtX.X + RecWth
                        DsPly.VtxPts(1).Y = 0 - RecPtX.Y

                        DsPly.VtxPts(2).X = RecPtX.X + RecWth
                        DsPly.VtxPts(2).Y = 0 - RecPtX.Y - RecHgt

                        DsPly.VtxPts(3).X = RecPtX.X
                        DsPly.VtxPts(3).Y = 0 - RecPtX.Y - RecHgt

                        DsPly.Closed = True

                        PolyAddX(ActDbs, Tr, BlkSpc, DsPly)

#End Region

#Region "TEXT"
                    ElseIf FenNod.ToUpper.StartsWith("TEXT") Then

                        ' Drops the four letters of text and the space after them.
                        FenNod = FenNod.Substring(5)

                        ' Only quoted attributes come back from SvgParse; the text content after
                        ' the last quote is read separately below.
                        Dim NodLst() As String = SvgParse(FenNod)

                        For Each NodItx As String In NodLst

                            If NodItx.Contains("=") Then

                                Dim ItxLst() As String = NodItx.Split("=")

                                ItxLst(1) = ItxLst(1).Replace("""", "").Trim

                                Select Case UCase(ItxLst(0))

                                    Case "FONT-FAMILY"

                                        DsTxt = ItxLst(1)

                                        If DsTxt.EndsWith(";") Then

                                            DsTxt = DsTxt.Substring(0, DsTxt.Length - 1)

                                        End If


                                    Case "FONT-SIZE"

                                        ' The px suffix is removed before conversion, so "12px"
                                        ' gives 12.
                                        DsPct = CSng(ItxLst(1).Replace("px", ""))


                                    Case "X"

                                        DsMtx.InsPnt.X = CDbl(ItxLst(1))


                                    Case "Y"

                                        ' The text's Y is negated like every other SVG coordinate.
                                        DsMtx.InsPnt.Y = -CDbl(ItxLst(1))


                                    Case "STYLE"

                                        ' Only the first two pieces of a split at ":" are looked
                                        ' at; for the single property font-size:12px they are the
                                        ' name and 12px.
                                        Dim ValStr() As String = ItxLst(1).Split(":")

                                        Select Case UCase(Replace(ValStr(0), """", ""))

                                            Case "FONT-FAMILY"

                                                DsTxt = ValStr(1)

                                                If DsTxt.EndsWith(";") Then

                                                    DsTxt = Mid(DsTxt, 1, Len(DsTxt) - 1)

                                                End If

                                            Case "FONT-SIZE"

                                                DsPct = CSng(ValStr(1).Replace("""", "").Replace("px", ""))

                                        End Select

                                End Select

                            End If


                        Next

                        ' The content is the text between the first > and the first <. After the
                        ' outer brackets were removed, x="5">Hello</text gives Hello.
                        If FenNod.Contains(">") AndAlso FenNod.Contains("<") Then

                            Dim BegPos As Object = FenNod.IndexOf(">")

                            Dim EndPos As Object = FenNod.IndexOf("<")

                            DsMtx.Text = FenNod.Substring(BegPos + 1, EndPos - BegPos - 1).Trim

                        End If

                        DsMtx.Attach = 7

                        ' \f followed by the family name and a semicolon is the MText font switch,
                        ' as in \fArial;.
                        DsMtx.Prefix = "\f" & DsTxt & ";"

                        ' Height is 0.69 times the font size, so 20px gives 13.8.
                        DsMtx.Height = DsPct * 0.69

                        MtextAddX(ActDbs, Tr, BlkSpc, DsMtx)

#End Region

#Region "GROUP"
                    ElseIf FenNod.ToUpper.StartsWith("G") Then

                        ' Group attributes set the shared fill, font size, stroke and width that
                        ' the shapes inside the group pick up.
                        Dim SegLst() As String = FenNod.Split(" ")

                        For Each SegStr In SegLst

                            If SegStr.Contains("=") Then

                                Dim SalLst() As String = SegStr.Split("=")

                                SalLst(1) = SalLst(1).Replace("""", "").Trim

                                Select Case SalLst(0).ToUpper

                                    Case "FILL"

                                        SvgClr = Svg2Col(SalLst(1))

                                    Case "FONT-SIZE"

                                        DsPct = CSng(SalLst(1).Replace("px", ""))

                                    Case "STROKE"

                                        SvgPnt = Svg2Col(SalLst(1))

                                    Case "STROKE-WIDTH"

                                        SvgPct = CDbl(SalLst(1))

                                End Select

                            End If

                        Next

                    ElseIf FenNod.ToUpper.StartsWith("/G") Then

                        ' A closing g restores defaults instead of the outer group's values, so
                        ' after nested groups the outer settings are not brought back. Font size
                        ' and DsClr are not reset.
                        SvgClr = Long.MinValue
                        SvgPnt = 256
                        SvgPct = 0.0#

                    Else
                        ' Any other tag, such as svg or defs, is skipped.
                        Dim NotTag As Integer = 0

#End Region

                    End If

                End If

            Next

#End Region

            ' True is returned once every piece of the SVG text has been processed.
            LoadFileData = True

        End If

    End Function

    ''' <summary>
    ''' Maps an uppercased SVG color name or a #RRGGBB string to an RGB Long, computed as R + G·256
    ''' + B·65536, or Long.MinValue for NONE (no colour; a stroke takes it as 0). When two Cases
    ''' match, the first one wins. Anything else falls off the end of the function and returns 0.
    ''' </summary>
    Private Function Svg2Col(ByVal StrVal As String) As Long

        ' Basic color constants:
        'Black = 0
        'Blue = 0xFF0000
        'Green = 0xFF00
        'Cyan = 0xFFFF00
        'Red = 0xFF
        'Purple = 0xFF00FF
        'Yellow = 0xFFFF
        'White = 0xFFFFFF

        Select Case StrVal.ToUpper

            ' NONE is tested first, so its sentinel is returned before any colour lookup.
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
            ' RGB packs red in the low byte, so BLUE (0,0,255) gives 16711680 and RED (255,0,0)
            ' gives 255.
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
            Case "GRAY"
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

            ' Any seven-character text is read as #RRGGBB with the first character skipped
            ' unchecked. "#FF8000" gives R 255, G 128, B 0, which is 255 + 128 × 256 = 33023.
            Case Else
                ' Hex color string #RRGGBB
                If StrVal.Length = 7 Then
                    ' Break out the hex values
                    Dim HexStr As String = StrVal.Substring(1, StrVal.Length - 1).ToUpper
                    ' Convert the values to an integer
                    Dim R As Integer = ("&H" & HexStr.Substring(0, 2))
                    ' Each pair of hex digits is prefixed with &H so VB's string-to-integer
                    ' conversion reads it as hexadecimal.
                    Dim G As Integer = ("&H" & HexStr.Substring(2, 2))
                    Dim B As Integer = ("&H" & HexStr.Substring(4, 2))
                    Return RGB(R, G, B)
                End If

        End Select

    End Function

    ''' <summary>
    ''' Splits an attribute string into pieces that each end at a closing quote. x="5" y="6"
    ''' fill="red" gives x="5", y="6" and fill="red". Text after the last closing quote is dropped.
    ''' </summary>
    Private Function SvgParse(ByVal inVal As String) As String()

        Dim ItmCnt As Short = 0

        ' Positions are 1-based to match Mid.
        Dim ItmBeg As Integer = 1

        Dim SttQut As Integer
        Dim EndQut As Integer

        ' There is room for 8 items at first, and a ninth quoted value grows it. With no quotes,
        ' ItmCnt stays 0 and the ReDim at 2317 returns an empty array.
        Dim ItmArr(7) As String

        For SvrPos As Integer = 1 To Len(inVal)

            Dim SvrVal As String = Mid(inVal, SvrPos, 1)

            Select Case SvrVal

                Case """"

                    ' Quotes are paired in order; the first of a pair is only noted, and the
                    ' second ends the item.
                    If SttQut = 0 Then

                        SttQut = SvrPos

                    Else

                        EndQut = SvrPos

                        ItmCnt += 1

                        ' The array doubles when full: the ninth item takes it from 8 to 16 slots,
                        ' the seventeenth to 32.
                        If ItmCnt > ItmArr.Length Then ReDim Preserve ItmArr(ItmArr.Length * 2 - 1)

                        ' The item runs from just after the previous closing quote to this one,
                        ' quotes included; Trim removes the spaces between attributes.
                        ItmArr(ItmCnt - 1) = Trim(Mid(inVal, ItmBeg, EndQut - ItmBeg + 1))

                        SttQut = 0

                        EndQut = 0

                        ' The next item starts right after this closing quote.
                        ItmBeg = SvrPos + 1

                    End If

            End Select
        Next

        ' Cuts the array down to the items found, so three items in eight slots come back as an
        ' array of three and callers never meet empty slots.
        ReDim Preserve ItmArr(ItmCnt - 1)

        Return ItmArr

    End Function

End Module
