' Links external text documents, spreadsheets and tabular data files to drawing objects, and
' refreshes those objects when the source file changes. AddDocument, AddSpreadsheet and AddTable
' each prompt for a source. They build an MText, a block reference to a newly filled block
' definition, or a Table, then register the application name and attach an eight-field XDATA
' record that describes the link. UpdateLinked reads that record back, compares the stored file
' time with the file on disk, and rebuilds the object through UpdateDocObject, UpdateSprObject or
' UpdateTblObject. XDataStore and XDataFetch rely on one fixed field order, so they must change
' together.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sdtd = System.Data
Imports sds = System.Drawing
Imports sdsi = System.Globalization
Imports sdw = System.Windows

Public Module LinkSupport

    '   GLOBAL VARIABLES
    Public RegNam As String = "DSTP_LINKED"
    Public PrcOid As ObjectId = ObjectId.Null

    '   CONSTRUCTION COMPONENTS
    Structure DocData
        Dim ParLst As List(Of ParData)
    End Structure

    ''' <summary>
    ''' Per-paragraph font and alignment settings that mirror the text fields of CellData, so a
    ''' paragraph carries the same styling values as a spreadsheet cell.
    ''' </summary>
    Structure ParData
        Dim FntNam As String
        Dim FntSiz As Double
        Dim FntCol As Long
        Dim FntBld As Boolean
        Dim FntIta As Boolean
        Dim TxtAli As Integer
        Dim TxtStr As String
    End Structure

    ''' <summary>
    ''' Intermediate form of a spreadsheet range, consumed by UpdateSprObject. RowHgt and ColWid are
    ''' zero-based lists, while each cell in CelLst addresses them by one-based RowPos and ColPos,
    ''' so row 1 uses RowHgt(0). A structure returned for an unsupported file type has all three
    ''' lists left as Nothing.
    ''' </summary>
    Structure TableData
        Dim RowHgt As List(Of Double)
        Dim ColWid As List(Of Double)
        Dim CelLst As List(Of CellData)
    End Structure

    ''' <summary>
    ''' One cell, anchored at its top-left grid position. ColSpn and RowSpn count how many columns
    ''' and rows it covers, and they must be at least 1 for its width and height to be non-zero.
    ''' FntSiz is divided by 72 when drawn. TxtAli takes 1 to 9 and is cast straight to an MText
    ''' attachment point. BrdCol holds the cell's border edges, not a colour.
    ''' </summary>
    Structure CellData
        Dim ColPos As Integer
        Dim ColSpn As Integer
        Dim RowPos As Integer
        Dim RowSpn As Integer
        Dim FntNam As String
        Dim FntSiz As Double
        Dim FntCol As Long
        Dim FntBld As Boolean
        Dim FntIta As Boolean
        Dim TxtAli As Integer
        Dim TxtStr As String
        Dim FilCol As Long
        Dim BrdCol As List(Of Border)
    End Structure

    ''' <summary>
    ''' One drawn edge of a cell. In UpdateSprObject, BrdTyp A gives a closed outline and T, B, L or
    ''' R give a single top, bottom, left or right segment. BrdWgt becomes the polyline width after
    ''' division by 72.
    ''' </summary>
    Structure Border
        Dim BrdTyp As String
        Dim BrdCol As Long
        Dim BrdSty As String
        Dim BrdWgt As Double
    End Structure

    ''' <summary>
    ''' Link description kept on each linked entity. The field order here is the order XDataStore
    ''' writes and XDataFetch reads. ObjTyp is DOC, SPR or TBL and chooses the refresh path. ObjLok
    ''' is Y or N, and only N allows a refresh. FilTim must stay parseable as a date because
    ''' UpdateLinked compares it with DateDiff.
    ''' </summary>
    Structure XDataRecord
        Dim AppNam As String
        Dim AppVer As String
        Dim ObjTyp As String
        Dim FilNam As String
        Dim AreNam As String
        Dim AreLim As String
        Dim FilTim As String
        Dim ObjLok As String
    End Structure

    ''' <summary>
    ''' Places a linked MText. The user picks the top-left corner and a second point; their distance
    ''' sets the width and their angle sets the rotation. The text is then filled from the chosen
    ''' file and tagged with DOC link data.
    ''' </summary>
    Public Sub AddDocument()

        '   DECLARE VARIABLES & USER INTERFACE
        Dim Ll As GenTypeDef.PointXYZ
        Dim Ur As GenTypeDef.PointXYZ
        Using Ofd As New OpenFileDialog
            Ofd.Filter = ExtFilters(DocFmtList())
            If Ofd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            '   ASSIGN VARIABLES FOR FILE NAME, AREA NAME AND LIMITS
            Dim FilPth As String = Ofd.FileName
            ' ORTHOMODE is saved and forced on so the second pick lines up horizontally or
            ' vertically with the first. The saved value is restored after the If block, so it is
            ' reset even when either point prompt is cancelled.
            Dim OrtMod As Integer = Core.Application.GetSystemVariable("ORTHOMODE")
            Core.Application.SetSystemVariable("ORTHOMODE", 1)

            '   ASSIGN VARIABLES TO APPLY RELATIVE PATH & LOCK CONTENTS AS REQUESTED
            Dim UseRel As Boolean = RegGetValue("ToolPac", "Defaults", "UseRel", True)
            ' Registry defaults: a relative path is stored unless UseRel is off, and new links
            ' start unlocked unless LokNew is set. UpdateLinked skips locked links.
            Dim LokNew As Boolean = RegGetValue("ToolPac", "Defaults", "LokNew", False)

            '   GET POINTS TO PLACE MTEXT IN THE CURRENT MODEL
            If AcdApp.PmtGetPoint("DS> Upper Left Corner of Mtext: ", Ll, Ll, False, False) AndAlso AcdApp.PmtGetPoint("DS> Second Point to determine Rotation & Width: ", Ll, Ur, True, False) Then

                '   ENSURE FILE PATH INCLUDES FULL, I.E. USR, OR  MINIMAL PATH INFORMATION DEPENDING ON USERS REGISTRY SETTINGS
                Dim StrFilPth As String = IIf(UseRel, GetRelativePath(FullName(ActEdt()), FilPth), FilPth)

                '   DECLARE CURRENT DATABASE, TRANSACTION AND BLOCK RECORD
                Dim ActDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                ' The entity, the RegApp record and the XDATA are committed together. If the Using
                ' ends without Commit, the transaction is aborted and nothing of the link remains.
                Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim ActRec As BlockTableRecord = CType(ActTrn.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    Using TmpMtx As New MText

                        '   ASSIGN GENERAL PROPERTIES TO THE MTEXT FORMAT
                        TmpMtx.SetDatabaseDefaults(ActDbs)

                        '   ASSIGN SPECIFIC PROPERTIES TO THE MTEXT FORMAT
                        TmpMtx.Contents = "???"
                        ' The placeholder text is replaced by UpdateDocObject below. TopLeft
                        ' attachment makes the first pick the corner from which the text grows
                        ' along the rotation direction.
                        TmpMtx.Location = New Point3d(Ll.X, Ll.Y, Ll.Z)
                        TmpMtx.Attachment = AttachmentPoint.TopLeft
                        ' The width is the plain distance between the picks; for example, picks at
                        ' (0,0) and (4,0) give width 4. The rotation comes from AngleMath on the
                        ' same two points.
                        TmpMtx.Width = Distance(XYZ2P3D(Ll), XYZ2P3D(Ur), False)
                        TmpMtx.Rotation = AngleMath(XYZ2P3D(Ll), XYZ2P3D(Ur))
                        ActRec.AppendEntity(TmpMtx)
                        ActTrn.AddNewlyCreatedDBObject(TmpMtx, True)

                        '   CONVERT THE DOCUMENT INTO MTEXT INCLUDING ALL GRAPHIC PROPERTIES
                        UpdateDocObject(TmpMtx, FilPth)

                        '   STORE THE LINK INFORMATION AS XDATA
                        Dim TmpXDat As New XDataRecord
                        ' FilNam keeps the possibly relative StrFilPth, while FilTim is taken from
                        ' the absolute FilPth. Document links leave the area name and limit empty.
                        With TmpXDat
                            .AppNam = RegNam
                            .AppVer = "1.0"
                            .ObjTyp = "DOC"
                            .FilNam = StrFilPth
                            .AreNam = ""
                            .AreLim = ""
                            .FilTim = FileTime(FilPth)
                            .ObjLok = IIf(LokNew, "Y", "N")
                        End With
                        ' The application name must exist in the RegApp table before XDATA under
                        ' that name is attached, so XDataCheck always runs before XDataStore.
                        XDataCheck(ActDbs, ActTrn)
                        XDataStore(TmpMtx, TmpXDat)

                    End Using

                    '   TERMINATE CURRENT TRANSACTION
                    ActTrn.Commit()
                End Using
            End If

            '   REVERT BACK TO THE USER SETTING OF ORTHOMODE
            Core.Application.SetSystemVariable("ORTHOMODE", OrtMod)
        End Using

    End Sub

    ''' <summary>
    ''' Builds a linked spreadsheet picture. The dialog supplies the file, range name, limit and
    ''' scale. The range is drawn as solids, polylines and MText inside a new block definition, and
    ''' a block reference to it is dropped with a jig and tagged with SPR link data.
    ''' </summary>
    Public Sub AddSpreadsheet()

        '   DECLARE VARIABLES & USER INTERFACE
        Using Tsm As New SprMakeNew
            If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Tsm) <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            '   ASSIGN VARIABLES FOR FILE NAME, AREA NAME AND LIMITS
            Dim FilPth As String = Tsm.ActFil.Text
            Dim AreNam As String = Tsm.AreNam.Text
            Dim AreLim As String = Tsm.AreLim.Text

            '   ASSIGN VARIABLES TO APPLY RELATIVE PATH & LOCK CONTENTS AS REQUESTED
            Dim UseRel As Boolean = RegGetValue("ToolPac", "Defaults", "UseRel", True)
            Dim LokNew As Boolean = RegGetValue("ToolPac", "Defaults", "LokNew", False)

            '   ENSURE FILE PATH INCLUDES FULL, I.E. USR, OR  MINIMAL PATH INFORMATION DEPENDING ON USERS REGISTRY SETTINGS
            Dim StrFilPth As String = IIf(UseRel, GetRelativePath(FullName(ActEdt()), FilPth), FilPth)
            ' The block name is LINK2CAD_ followed by the DateTimeKey result. UpdateLinked later
            ' empties and refills this definition in place, so every reference to it shows the new
            ' range.
            Dim BlkNam As String = "LINK2CAD_" & DateTimeKey(Nothing)
            ' Val reads the leading number from the scale box, so "2.5x" gives 2.5 and text that
            ' does not start with a number gives 0.
            Dim BlkScl As Double = Val(Tsm.SclFac.Text)

            '   READ THE SPREADSHEET RANGE AND WRITE THE CONTENTS INTO AN INTERMEDIATE TABLE INSTANCE
            Dim AreTab As TableData = ReadSpreadsheet(FilPth, AreNam)

            '   DECLARE CURRENT DATABASE AND TRANSACTION
            Dim ActDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            ' The range is read before the transaction starts, so a read failure leaves the
            ' drawing untouched.
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                '   ADD A NEW BLOCK TABLE RECORD
                Dim BlkIdd As ObjectId = BlockAdd(ActDbs, BlkNam)
                Dim BlkDef As BlockTableRecord = CType(BlkIdd.GetObject(OpenMode.ForWrite), BlockTableRecord)

                '   CONVERT THE SPREADSHEET TO GEOMETRY AND FILL INTO CURRENT ENTITY
                UpdateSprObject(ActDbs, ActTrn, BlkDef, AreTab)
                ' The definition's extents are measured after filling it so the jig can preview
                ' the placed size. For example, a 4 by 1.5 range at scale 2 previews as 8 by 3.
                Dim BlkExt As Extents3d = SupExtBlockRec.Extents(BlkDef)

                '   CREATE JIG OBJECT
                Dim DstJig As New LinkDropJig(SupExtExtents3d.Width(BlkExt) * BlkScl, SupExtExtents3d.Height(BlkExt) * BlkScl)
                ' A Nothing result ends the command before any reference is created. The Using
                ' then disposes the transaction without Commit, which discards the new block
                ' definition as well.
                Dim PRes As PromptPointResult = DstJig.StartJig()
                If PRes Is Nothing Then
                    Exit Sub
                End If

                Dim ActRec As BlockTableRecord = CType(ActTrn.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                '   ASSIGN GENEREL PROPERTIES TO THE BLOCK REFERENCE
                Using ActRef As New BlockReference(PRes.Value, BlkDef.ObjectId)
                    ' Uniform scaling on all three axes keeps the drawn cell proportions.
                    ActRef.SetDatabaseDefaults(ActDbs)

                    '   ASSIGN SPECIFIC PROPERTIES TO THE BLOCK REFERENCE
                    ActRef.ScaleFactors = New Scale3d(BlkScl, BlkScl, BlkScl)
                    ActRec.AppendEntity(ActRef)
                    ActTrn.AddNewlyCreatedDBObject(ActRef, True)

                    '   STORE THE LINK INFORMATION AS XDATA
                    Dim TmpXDat As New XDataRecord
                    ' Spreadsheet links keep both the range name and the limit text from the
                    ' dialog.
                    With TmpXDat
                        .AppNam = RegNam
                        .AppVer = "1.0"
                        .ObjTyp = "SPR"
                        .FilNam = StrFilPth
                        .AreNam = AreNam
                        .AreLim = AreLim
                        .FilTim = FileTime(FilPth)
                        .ObjLok = IIf(LokNew, "Y", "N")
                    End With
                    XDataCheck(ActDbs, ActTrn)
                    XDataStore(ActRef, TmpXDat)
                End Using

                '   TERMINATE CURRENT TRANSACTION
                ActTrn.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Creates a native Table filled from a CSV, spreadsheet or XML source. The user drops it with
    ''' a jig sized to its extents, and it is tagged with TBL link data.
    ''' </summary>
    Public Sub AddTable()

        '   DECLARE VARIABLES & USER INTERFACE
        Using Ttm As New TblMakeNew
            If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Ttm) <> System.Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            '   ASSIGN VARIABLES FOR FILE NAME, AREA NAME AND LIMITS
            Dim FilPth As String = Ttm.ActFil.Text
            Dim AreNam As String = Ttm.AreNam.Text
            Dim AreLim As String = Ttm.AreLim.Text

            '   ASSIGN VARIABLES TO APPLY RELATIVE PATH & LOCK CONTENTS AS REQUESTED
            Dim UseRel As Boolean = RegGetValue("ToolPac", "Defaults", "UseRel", True)
            Dim LokNew As Boolean = RegGetValue("ToolPac", "Defaults", "LokNew", False)
            Dim StrFilPth As String = IIf(UseRel, GetRelativePath(FullName(ActEdt()), FilPth), FilPth)

            '   DECLARE CURRENT DATABASE, TRANSACTION AND BLOCK RECORD
            Dim ActDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ActRec As BlockTableRecord = CType(ActTrn.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                ' The new table is appended and registered with the transaction before
                ' UpdateTblObject resizes and lays it out, and before its extents are read for the
                ' jig.
                Dim ActTbl As New Table

                '   ASSIGN GENERAL PROPERTIES TO THE TABLE FORMAT
                ActTbl.SetDatabaseDefaults(ActDbs)
                ActRec.AppendEntity(ActTbl)
                ActTrn.AddNewlyCreatedDBObject(ActTbl, True)

                '   DECLARE TABLE STYLE
                Dim ActTms As TableStyle = CType(ActTrn.GetObject(ActDbs.Tablestyle, OpenMode.ForRead), TableStyle)

                '   READ THE TABLE DATA RANGE AND ADD ROWS AND COLUMNS TO MATCH
                Dim AreTab As sdtd.DataTable = ReadTable(FilPth, AreNam, AreLim)

                '   ASSIGN THE TABLE DATA AND STYLE TO THE TABLE OBJECT
                UpdateTblObject(ActTbl, ActTms, AreTab)

                '   GET POINT TO PLACE TABLE IN THE MODEL
                Dim AreWid As Double = ActTbl.GeometricExtents.MaxPoint.X - ActTbl.GeometricExtents.MinPoint.X
                ' Width and height come from the layout generated inside UpdateTblObject, so that
                ' call has to come first.
                Dim AreHgt As Double = ActTbl.GeometricExtents.MaxPoint.Y - ActTbl.GeometricExtents.MinPoint.Y
                Dim DstJig As New LinkDropJig(AreWid, AreHgt)
                Dim PRes As PromptPointResult = DstJig.StartJig()
                If PRes Is Nothing Then
                    Exit Sub
                End If
                ' The table is positioned only after the jig, using the picked point as its
                ' insertion position.
                ActTbl.Position = PRes.Value

                '   STORE THE LINK INFORMATION AS XDATA
                Dim TmpXDat As New XDataRecord
                ' AreLim is stored empty for tables. ReadTable reads the limit in none of its
                ' branches, so refreshes load the same table either way.
                With TmpXDat
                    .AppNam = RegNam
                    .AppVer = "1.0"
                    .ObjTyp = "TBL"
                    .FilNam = StrFilPth
                    .AreNam = AreNam
                    .AreLim = ""
                    .FilTim = FileTime(FilPth)
                    .ObjLok = IIf(LokNew, "Y", "N")
                End With
                XDataCheck(ActDbs, ActTrn)
                XDataStore(ActTbl, TmpXDat)

                '   TERMINATE CURRENT TRANSACTION
                ActTrn.Commit()
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Opens the source of a picked linked object. The pick must carry an XDATA group under RegNam,
    ''' the stored path is resolved against the drawing when it is relative, and only supported
    ''' extensions are handed to the shell.
    ''' </summary>
    Public Sub RunApplication()

        '   OBTAIN REFERENCE TO LINKED FILE NAME FROM XDATA
        Dim CurEdt As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim PmtOpt As New PromptEntityOptions(vbCrLf & "DS> Select Linked Object")
        PmtOpt.SetRejectMessage("DS> Selection Failed !!!")
        PmtOpt.AllowNone = False
        ' Objects on locked layers are accepted here, which is why the entity is then opened with
        ' the locked-layer flag set.
        PmtOpt.AllowObjectOnLockedLayer = True
        Dim PmtRes As PromptEntityResult = CurEdt.GetEntity(PmtOpt)
        If PmtRes.Status <> PromptStatus.OK Then
            Exit Sub
        End If
        Using ActTrn As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim ActObj As Entity = CType(ActTrn.GetObject(PmtRes.ObjectId, OpenMode.ForRead, False, True), Entity)

            '   CHECK IF ENTITY CONTAINS THE CORRECT XDATA
            Dim DocSts As Boolean = False
            ' Type code 1001 marks an application name inside XDATA. The upper-cased value is
            ' compared with RegNam, which is already upper case.
            If ActObj.XData IsNot Nothing Then
                Dim ResBuf As ResultBufferEnumerator = ActObj.XData.GetEnumerator()
                While ResBuf.MoveNext()
                    Dim TypVal As TypedValue = ResBuf.Current
                    If TypVal.TypeCode = 1001 AndAlso TypVal.Value.ToString().ToUpper = RegNam Then
                        DocSts = True
                        Exit While
                    End If
                End While
            End If
            If Not DocSts Then
                EchoString(ActEdt(), "DS> Object Does Not Contain Link2CAD XData !!!", True)
                Exit Sub
            End If
            Dim FilNam As String = XDataFetch(ActObj).FilNam
            ' A relative name is turned back into a full path against the drawing's own file name,
            ' the reverse of what GetRelativePath did when the link was made.
            If IsRelativeName(FilNam) Then
                FilNam = GetRelativeRev(FullName(ActEdt()), FilNam)
            End If
            If Not IsLinkedFormat(FilNam) Then
                EchoString(ActEdt(), "DS> Linked File Type Not Supported !!!", True)
                Exit Sub
            End If
            ' Process.Start with a bare file path lets the shell open the file with the
            ' application registered for its extension.
            System.Diagnostics.Process.Start(FilNam)
        End Using

    End Sub

    ''' <summary>
    ''' Refreshes each entity in OidCol whose link is unlocked, whose file exists and whose file
    ''' time is later than the stored one, and returns how many were refreshed. All work runs in one
    ''' transaction committed at the end, so rebuilt objects and their new XDATA land together.
    ''' LstItm decides whether each refresh is echoed to the command line.
    ''' </summary>
    Function UpdateLinked(OidCol As ObjectIdCollection, Optional LstItm As Boolean = True) As Integer

        '   CHECK IF ObjectIdCollection IS EMPTY
        Dim UpdLnk As Integer = 0
        ' An empty collection returns 0 without opening a transaction or showing progress.
        If OidCol.Count < 1 Then
            Return UpdLnk
        End If

        '   COLLECT ANY SUCCESSFULY UPDATED TABLES IN A NEW ObjectIdCollection
        Dim TblOid As New ObjectIdCollection

        '   DECLARE THE CURRENT DATABASE & START A TRANSACTION MANAGER
        Dim ActDst As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using ActTrn As Transaction = ActDst.TransactionManager.StartTransaction
            ProgressInit(ActEdt(), "Evaluating Objects:", OidCol.Count)
            For Each TmpOid As ObjectId In OidCol

                '   OPEN ENTITY AND CHECK WHETHER LOCKED TO PREVENT UPDATE
                Dim TmpEnt As Entity = CType(ActTrn.GetObject(TmpOid, OpenMode.ForRead, False, True), Entity)
                Dim TmpXDat As XDataRecord = XDataFetch(TmpEnt)
                ' Only the exact string N counts as unlocked. Y or any other value skips the
                ' entity but still advances the progress meter.
                If TmpXDat.ObjLok = "N" Then
                    Dim FlPNam As String = TmpXDat.FilNam
                    If IsRelativeName(FlPNam) Then
                        FlPNam = GetRelativeRev(FullName(ActEdt()), FlPNam)
                    End If

                    '   CHECK LINKED FILE EXISTS AND OPEN OBJECT FOR WRITE
                    If File.Exists(FlPNam) Then
                        Dim FilTim As String = FileTime(FlPNam)
                        ' DateDiff with "n" measures minutes from the stored stamp to the current
                        ' file time. Only a positive count triggers a refresh, so equal or older
                        ' files are left alone.
                        If DateDiff("n", TmpXDat.FilTim, FilTim) > 0 Then
                            TmpEnt.UpgradeOpen()

                            '   UPDATE THE LINKED OBJECT THEN THE XDATA INCLUDING MODIFIED TIME STAMP
                            If LstItm Then EchoString(ActEdt(), "DS> Link2CAD Updating [" & FlPNam & "] ...", False)
                            ' ObjTyp picks the rebuild path, and the entity is cast to the type
                            ' the matching Add command created. Any other ObjTyp rebuilds nothing,
                            ' yet still gets a new time stamp and is counted as updated.
                            Select Case TmpXDat.ObjTyp
                                Case Is = "DOC"
                                    UpdateDocObject(CType(TmpEnt, MText), FlPNam)
                                Case Is = "SPR"
                                    Dim AreTab As TableData = ReadSpreadsheet(FlPNam, TmpXDat.AreNam)
                                    ' A range with no cells leaves the old block geometry in place
                                    ' rather than emptying it.
                                    If AreTab.CelLst.Count > 0 Then
                                        Dim BlkRef As BlockReference = CType(TmpEnt, BlockReference)
                                        Dim BlkRec As BlockTableRecord = CType(ActTrn.GetObject(BlkRef.BlockTableRecord, OpenMode.ForWrite), BlockTableRecord)
                                        ' Every entity in the definition is erased before fresh
                                        ' geometry is appended. All references to this definition
                                        ' therefore change together.
                                        For Each ObjId As ObjectId In BlkRec
                                            Dim ClrBlk As DBObject = CType(ActTrn.GetObject(ObjId, OpenMode.ForWrite, True, True), Entity)
                                            ClrBlk.Erase()
                                        Next
                                        UpdateSprObject(ActDst, ActTrn, BlkRec, AreTab)
                                    End If
                                Case Is = "TBL"
                                    Dim TblObj As Table = CType(TmpEnt, Table)
                                    Dim AreTab As System.Data.DataTable = ReadTable(FlPNam, TmpXDat.AreNam, TmpXDat.AreLim)
                                    Dim TblSty As TableStyle = CType(ActTrn.GetObject(TblObj.TableStyle, OpenMode.ForRead), TableStyle)
                                    UpdateTblObject(TblObj, TblSty, AreTab)
                                    TblOid.Add(TblObj.ObjectId)
                            End Select

                            '   ADD TIME MODIFICATION TIME STAMP, COMMENT AND INCREMENT COUNTER
                            TmpXDat.FilTim = FileTime(FlPNam)
                            XDataStore(TmpEnt, TmpXDat)
                            UpdLnk += 1
                            If LstItm Then EchoString(ActEdt(), "DS> Link2CAD Updating [" & FlPNam & "] ... Done.", True)
                        End If
                    End If
                End If
                ' Progress advances once per id, whether or not the id was refreshed, matching the
                ' count given to ProgressInit.
                ProgressBump(ActEdt())
            Next

            ProgressStop(ActEdt())
            ActTrn.Commit()
        End Using

        Return UpdLnk

    End Function

    ''' <summary>
    ''' Replaces the MText contents from a file chosen by extension. DOCX and ODT go through
    ''' ZipDocRead. RTF is loaded into a RichTextBox whose RTF is passed to SetContentsRtf. TXT is
    ''' read as raw text. Any other extension leaves the contents unchanged.
    ''' </summary>
    Public Sub UpdateDocObject(ByRef MtxObj As MText, FilNam As String)

        '   UPDATE MTEXT BASED ON FILE EXTENSION
        Select Case Path.GetExtension(FilNam).ToUpper
            Case Is = ".DOCX", ".ODT"
                Dim OdtObj As New ZipDocRead(FilNam)
                Try
                    ' ZipDocRead is disposed in Finally even when GetMtextStr throws.
                    MtxObj.Contents = OdtObj.GetMtextStr("")
                Finally
                    OdtObj.Dispose()
                End Try

            Case Is = ".RTF"
                Using RtfBox As New RichTextBox
                    RtfBox.LoadFile(FilNam)
                    MtxObj.SetContentsRtf(RtfBox.Rtf)
                End Using

            Case Is = ".TXT"
                ' Plain text goes in unconverted, so any MText control sequences in the file are
                ' read as formatting.
                MtxObj.Contents = IO.File.ReadAllText(FilNam)
        End Select

    End Sub

    ''' <summary>
    ''' Draws a TableData grid into BlkRec with the top-left corner at the origin; rows go down into
    ''' negative Y and columns go right. Each cell may add a fill Solid, border polylines and an
    ''' MText. These are gathered first and appended afterwards: fills, then borders, then text.
    ''' </summary>
    Public Sub UpdateSprObject(ByRef DatBas As Database, ByRef TrnAct As Transaction, BlkRec As BlockTableRecord, TblDat As TableData)

        '   SCALE FACTORS
        Dim SclLwt As Double = 1 / 72
        Dim SclFon As Double = 1 / 72
        Dim SclDia As Double = 1 / 72

        Dim SldLst As New List(Of Solid)
        Dim PolLst As New List(Of Polyline)
        Dim TxtLst As New List(Of MText)
        Dim CurHgt As Double = 0.0
        ' RowPos and ColPos are one-based to match CellData, while RowHgt and ColWid are indexed
        ' from zero, hence the minus one and minus two offsets below.
        For RowPos As Integer = 1 To TblDat.RowHgt.Count
            Dim CurWid As Double = 0.0
            For ColPos As Integer = 1 To TblDat.ColWid.Count
                If Debugger.IsAttached Then
                    EchoString(ActEdt(), "R:" & RowPos.ToString & "  C:" & ColPos.ToString, True)
                End If

                ' Every cell is tested at every grid position, so a cell is drawn only where the
                ' position equals its own RowPos and ColPos. Positions covered by a span but not
                ' anchoring a cell draw nothing.
                For Each CelDat As CellData In TblDat.CelLst
                    If CelDat.RowPos = RowPos AndAlso CelDat.ColPos = ColPos Then
                        Dim CelWid As Double = 0.0
                        For Lop As Integer = 1 To CelDat.ColSpn
                            ' Width sums the spanned columns starting at the anchor. For ColPos 2
                            ' and ColSpn 2 it adds ColWid(1) and ColWid(2).
                            CelWid += TblDat.ColWid(ColPos + Lop - 2)
                        Next
                        Dim CelHgt As Double = 0.0
                        For Lop As Integer = 1 To CelDat.RowSpn
                            ' Height sums the spanned rows in the same way. For example, RowPos 3
                            ' with RowSpn 1 uses RowHgt(2) only.
                            CelHgt += TblDat.RowHgt(RowPos + Lop - 2)
                        Next

                        '   ADD BACKGROUND FILL COLOUR
                        If CelDat.FilCol <> 16777215 Then
                            Dim Pt1 As New Point3d(CurWid, CurHgt - CelHgt, 0)
                            Dim Pt2 As New Point3d(CurWid, CurHgt, 0)
                            Dim Pt3 As New Point3d(CurWid + CelWid, CurHgt - CelHgt, 0)
                            Dim Pt4 As New Point3d(CurWid + CelWid, CurHgt, 0)
                            Dim TmpSld As New Solid(Pt1, Pt2, Pt3, Pt4)
                            TmpSld.SetDatabaseDefaults(DatBas)
                            TmpSld.LayerId = DatBas.LayerZero
                            TmpSld.Color = Value2Color(CelDat.FilCol)
                            SldLst.Add(TmpSld)
                        End If

                        If CelDat.BrdCol IsNot Nothing Then
                            For Each Bdr As Border In CelDat.BrdCol
                                ' Capacity is 4 for the closed outline and 2 for single edges. An
                                ' unknown BrdTyp adds no vertices.
                                Dim TmpLin As New Polyline(CType(IIf(Bdr.BrdTyp = "A", 4, 2), Integer))
                                TmpLin.SetDatabaseDefaults(DatBas)
                                Select Case Bdr.BrdTyp
                                    Case "A"
                                        TmpLin.AddVertexAt(0, New Point2d(CurWid, CurHgt - CelHgt), 0, 0, 0)
                                        TmpLin.AddVertexAt(1, New Point2d(CurWid, CurHgt), 0, 0, 0)
                                        TmpLin.AddVertexAt(2, New Point2d(CurWid + CelWid, CurHgt), 0, 0, 0)
                                        TmpLin.AddVertexAt(3, New Point2d(CurWid + CelWid, CurHgt - CelHgt), 0, 0, 0)
                                        TmpLin.Closed = True
                                    Case "T"
                                        TmpLin.AddVertexAt(0, New Point2d(CurWid, CurHgt), 0, 0, 0)
                                        TmpLin.AddVertexAt(1, New Point2d(CurWid + CelWid, CurHgt), 0, 0, 0)
                                    Case "B"
                                        TmpLin.AddVertexAt(0, New Point2d(CurWid, CurHgt - CelHgt), 0, 0, 0)
                                        TmpLin.AddVertexAt(1, New Point2d(CurWid + CelWid, CurHgt - CelHgt), 0, 0, 0)
                                    Case "L"
                                        TmpLin.AddVertexAt(0, New Point2d(CurWid, CurHgt - CelHgt), 0, 0, 0)
                                        TmpLin.AddVertexAt(1, New Point2d(CurWid, CurHgt), 0, 0, 0)
                                    Case "R"
                                        TmpLin.AddVertexAt(0, New Point2d(CurWid + CelWid, CurHgt), 0, 0, 0)
                                        TmpLin.AddVertexAt(1, New Point2d(CurWid + CelWid, CurHgt - CelHgt), 0, 0, 0)
                                End Select

                                TmpLin.ConstantWidth = Bdr.BrdWgt * SclLwt
                                TmpLin.Color = Value2Color(Bdr.BrdCol)
                                PolLst.Add(TmpLin)
                            Next
                        End If

                        ' CelTxt is an MText font override with the face name and bold and italic
                        ' flags written as 1 or 0, such as \fName|b1|i0; prefixed to the cell
                        ' text.
                        If CelDat.TxtStr.Length > 0 Then
                            Dim CelTxt As String = "\f" & CelDat.FntNam & "|b" & IIf(CelDat.FntBld, 1, 0) _
                                & "|i" & IIf(CelDat.FntIta, 1, 0) & ";"

                            '   DETERMINE THE CELL ALIGNMENT AND ADD XY OFFSET
                            Dim AliOfX As Double
                            Dim AliOfY As Double
                            ' TxtAli runs 1 to 3 along the top, 4 to 6 across the middle and 7 to
                            ' 9 along the bottom, left to right in each row. The offsets place the
                            ' location on the matching point of the cell, inset by 0.035 from its
                            ' edges. For example, value 6 in a 2 by 0.5 cell gives offsets 1.965
                            ' and 0.25. Any other value leaves both offsets at zero.
                            Select Case CelDat.TxtAli
                                Case 1 : AliOfX = 0.035 : AliOfY = 0.035
                                Case 2 : AliOfX = CelWid * 0.5 : AliOfY = 0.035
                                Case 3 : AliOfX = CelWid - 0.035 : AliOfY = 0.035
                                Case 4 : AliOfX = 0.035 : AliOfY = CelHgt * 0.5
                                Case 5 : AliOfX = CelWid * 0.5 : AliOfY = CelHgt * 0.5
                                Case 6 : AliOfX = CelWid - 0.035 : AliOfY = CelHgt * 0.5
                                Case 7 : AliOfX = 0.035 : AliOfY = CelHgt - 0.035
                                Case 8 : AliOfX = CelWid * 0.5 : AliOfY = CelHgt - 0.035
                                Case 9 : AliOfX = CelWid - 0.035 : AliOfY = CelHgt - 0.035
                            End Select

                            Dim TmpTxt As New MText
                            TmpTxt.SetDatabaseDefaults(DatBas)
                            TmpTxt.Location = New Point3d(CurWid + AliOfX, CurHgt - AliOfY, 0)
                            ' The same value is cast to AttachmentPoint, whose members 1 to 9
                            ' follow the same top-left to bottom-right order, so the text hangs
                            ' from the point just computed.
                            TmpTxt.Attachment = CType(CelDat.TxtAli, AttachmentPoint)
                            TmpTxt.TextHeight = CelDat.FntSiz * SclFon
                            TmpTxt.Width = CelWid
                            TmpTxt.Contents = CelTxt & CelDat.TxtStr
                            TmpTxt.LayerId = DatBas.LayerZero
                            TmpTxt.Color = Value2Color(CelDat.FntCol)
                            TxtLst.Add(TmpTxt)
                        End If
                    End If
                Next
                ' The running offsets advance at every grid position, whether or not a cell
                ' anchors there, so they always track the grid.
                CurWid += TblDat.ColWid(ColPos - 1)
            Next
            CurHgt -= TblDat.RowHgt(RowPos - 1)
        Next

        '   ADD ENTITIES TO CURRENT BLOCK DEFINITION
        For Each Sld As Solid In SldLst
            BlkRec.AppendEntity(Sld)
            TrnAct.AddNewlyCreatedDBObject(Sld, True)
            CType(Sld, IDisposable).Dispose()
        Next
        For Each Pol As Polyline In PolLst
            BlkRec.AppendEntity(Pol)
            TrnAct.AddNewlyCreatedDBObject(Pol, True)
            CType(Pol, IDisposable).Dispose()
        Next
        For Each Txt As MText In TxtLst
            BlkRec.AppendEntity(Txt)
            TrnAct.AddNewlyCreatedDBObject(Txt, True)
            CType(Txt, IDisposable).Dispose()
        Next

    End Sub

    ''' <summary>
    ''' Resizes TblObj to the DataTable plus any title and header rows the style shows, and sizes
    ''' columns from the longest text in each. It then writes the title, headers and values, turns
    ''' grid lines on in the style and regenerates the table. The style is upgraded to write, so the
    ''' caller's transaction must allow that.
    ''' </summary>
    Public Sub UpdateTblObject(ByVal TblObj As Table, ByVal StyRec As TableStyle, ByVal DatTbl As System.Data.DataTable)

        '   RETRIEVE NUMBER OF DECIMAL PLACES
        Dim CelMax As New List(Of Integer)
        ' LUPREC only affects how decimal values are measured for column width here; the cells
        ' themselves use a fixed data format.
        Dim LupPre As Integer = CType(Core.Application.GetSystemVariable("LUPREC"), Integer)

        '   SCAN DATA TABLE TO ESTABLISH MAXIMUM NUMBER OF CHARACTERS IN ANY SINGLE CELL FOR EACH COLUMNS IN THE TABLE
        For Col As Integer = 0 To DatTbl.Columns.Count - 1
            Dim CelLen As Integer = 0
            ' Header text counts toward the column width only when the header row is shown.
            If Not StyRec.IsHeaderSuppressed Then
                CelLen = DatTbl.Columns.Item(Col).ColumnName.Length
            End If
            For Row As Integer = 0 To DatTbl.Rows.Count - 1
                Dim CelVal As String = CType(DatTbl.Rows.Item(Row).Item(Col), String)
                If IsNumeric(CelVal) AndAlso CelVal.Contains(".") Then
                    ' Decimal values are measured as they would look with LUPREC places and
                    ' current-culture grouping. With comma grouping and LUPREC 2, 1234.5 becomes
                    ' 1,234.50 and counts as 8 characters.
                    CelVal = CType(CelVal, Double).ToString("n" & LupPre.ToString)
                End If
                CelLen = Math.Max(CelLen, CelVal.Length)
            Next
            CelMax.Add(CelLen)
        Next

        '   ESTABLISH THE RANGE OF DATA WITHIN THE SPREADSHEET
        Dim DatRow As Integer = 0
        Dim DatMxR As Integer = DatTbl.Rows.Count
        Dim DatMxC As Integer = DatTbl.Columns.Count
        ' Row height is the style's data text height plus three vertical margins, e.g. 0.18 + 3 ×
        ' 0.06 = 0.36.
        Dim DatHgt As Double = StyRec.TextHeight(RowType.DataRow) + (StyRec.VerticalCellMargin * 3)
        ' Each shown title or header row adds one to the required row count and pushes the first
        ' data row down by one. With both shown, data starts at row 2 and a 5-row DataTable needs
        ' 7 table rows.
        If Not StyRec.IsTitleSuppressed Then DatMxR += 1 : DatRow += 1
        If Not StyRec.IsHeaderSuppressed Then DatMxR += 1 : DatRow += 1

        '   ADD ANY ADDITIONAL ROWS OR COLUMNS NEEDED BY THE TABLE FORMAT
        Dim ActMxR As Integer = TblObj.Rows.Count
        Dim ActMxC As Integer = TblObj.Columns.Count
        ' Missing rows are inserted before the last existing row at height DatHgt. Surplus rows
        ' are deleted starting at row 2, so a 10-row table that needs 7 loses rows 2 to 4.
        Dim ChgRow As Integer = ActMxR - DatMxR
        If ChgRow < 0 Then
            TblObj.InsertRows(ActMxR - 1, DatHgt, Math.Abs(ChgRow))
            ActMxR += Math.Abs(ChgRow)
        ElseIf ChgRow > 0 Then
            TblObj.DeleteRows(2, Math.Abs(ChgRow))
            ActMxR -= Math.Abs(ChgRow)
        End If
        ' Missing columns are inserted before the last column at width 1.0, which the width pass
        ' below overwrites. Surplus columns are removed from the right-hand end.
        Dim ChgCol As Integer = ActMxC - DatMxC
        If ChgCol < 0 Then
            TblObj.InsertColumns(ActMxC - 1, 1.0, Math.Abs(ChgCol))
            ActMxC += Math.Abs(ChgCol)
        ElseIf ChgCol > 0 Then
            TblObj.DeleteColumns(ActMxC - Math.Abs(ChgCol), Math.Abs(ChgCol))
            ActMxC -= Math.Abs(ChgCol)
        End If

        '   ASSIGN THE TABLE TITLE, COLUMN HEADERS AND ROW HEIGHT
        If Not StyRec.IsTitleSuppressed Then
            Dim TmpStr As String = DatTbl.TableName
            TblObj.Cells.Item(0, 0).TextString = TmpStr
        End If

        ' The column count now equals the DataTable's, so CelMax has one entry per column. Width
        ' is one character more than the longest entry, times the data text height; 8 characters
        ' at 0.18 gives 1.62.
        For Col = 0 To TblObj.Columns.Count - 1
            TblObj.Columns.Item(Col).Width = (CelMax(Col) + 1) * StyRec.TextHeight(RowType.DataRow)
            If Not StyRec.IsHeaderSuppressed Then
                TblObj.Cells.Item(1, Col).TextString = DatTbl.Columns(Col).ColumnName
            End If
        Next
        For Row = 0 To DatMxR - 1
            TblObj.Rows.Item(Row).Height = DatHgt
        Next

        '   ASSIGN DATA TO EACH CELL IN THE TABLE
        For Row = DatRow To DatMxR - 1
            For Col = 0 To DatMxC - 1
                Dim CelVal As String = CType(DatTbl.Rows.Item(Row - DatRow).Item(Col), String)
                ' Numbers with a decimal point become Double cells with a distance unit and a
                ' fixed format. Other numbers are converted to Integer, and everything else is
                ' stored as text.
                If IsNumeric(CelVal) Then
                    If CelVal.Contains(".") Then
                        TblObj.Cells.Item(Row, Col).DataType = New DataTypeParameter(DataType.Double, UnitType.Distance)
                        TblObj.Cells.Item(Row, Col).Value = CType(CelVal, Double)
                        TblObj.Cells.Item(Row, Col).DataFormat = "%lu2%pt1"
                    Else
                        TblObj.Cells.Item(Row, Col).Value = CType(CelVal, Integer)
                    End If
                Else
                    TblObj.Cells.Item(Row, Col).TextString = CelVal
                End If
            Next
        Next

        '   SWITCH GRIDLINES ON; GENERATE TABLE; AND GENERATE TABLE GRAPHIC
        StyRec.UpgradeOpen()
        StyRec.SetGridVisibility(True, 63, 1)
        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()

    End Sub

    ''' <summary>
    ''' Accepts the union of the document, spreadsheet and table extensions, compared
    ''' case-insensitively through ToUpper.
    ''' </summary>
    Private Function IsLinkedFormat(FilNam As String) As Boolean
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".DOCX", ".ODT", ".RTF", ".TXT", ".ODS", ".XLSX", ".CSV", ".XML"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The descriptions are sorted alphabetically before being returned; AddDocument passes this
    ''' list to ExtFilters for its open dialog.
    ''' </summary>
    Function DocFmtList() As List(Of String)
        Dim EncLst As New List(Of String)
        EncLst.Add("Ascii Text Files (*.txt)")
        EncLst.Add("OpenDocument Text (*.odt)")
        EncLst.Add("Rich Text Files (*.rtf)")
        EncLst.Add("Word Document (*.docx)")
        EncLst.Sort()
        Return EncLst
    End Function

    ''' <summary>
    ''' Spreadsheet formats, sorted the same way as DocFmtList.
    ''' </summary>
    Function SprFmtList() As List(Of String)
        Dim EncLst As New List(Of String)
        EncLst.Add("Microsoft Excel Spreadsheet (*.xlsx)")
        EncLst.Add("OpenDocument Spreadsheet (*.ods)")
        EncLst.Sort()
        Return EncLst
    End Function

    ''' <summary>
    ''' Table formats add CSV and XML to the spreadsheet ones, matching the extensions ReadTable
    ''' handles.
    ''' </summary>
    Function TblFmtList() As List(Of String)
        Dim EncLst As New List(Of String)
        EncLst.Add("Comma Separated Values (*.csv)")
        EncLst.Add("Microsoft Excel Spreadsheet (*.xlsx)")
        EncLst.Add("OpenDocument Spreadsheet (*.ods)")
        EncLst.Add("Extensible Markup Language (*.xml)")
        EncLst.Sort()
        Return EncLst
    End Function

    ''' <summary>
    ''' Returns the cells of the named range from an ODS or XLSX file. For any other extension, the
    ''' default TableData is returned with all of its lists Nothing.
    ''' </summary>
    Function ReadSpreadsheet(FilNam As String, RngNam As String) As TableData

        '   READ SPREADSHEET CONTENTS - RETURN IF EMPTY
        Dim SprDat As New TableData
        Select Case Path.GetExtension(FilNam).ToUpper
            Case Is = ".ODS", ".XLSX"
                Dim OdsSts As New ZipSprRead(FilNam)
                Try
                    ' The reader is disposed in Finally even when the range lookup throws.
                    SprDat = OdsSts.GetRangeCells(RngNam)
                Finally
                    OdsSts.Dispose()
                End Try
        End Select
        Return SprDat

    End Function

    ''' <summary>
    ''' Loads tabular data into a DataTable. CSV files are parsed into one directly; ODS and XLSX
    ''' take the table named AreNam from the ZipSprRead DataSet; XML takes the table named AreNam
    ''' from a loaded DataSet. The result is Nothing for other extensions or when no such table
    ''' exists.
    ''' </summary>
    Function ReadTable(FilNam As String, AreNam As String, AreLim As String) As System.Data.DataTable

        '   DETERMINE SPREADSHEET FILE EXTENSION & PROCEED ACCORDINGLY
        Dim TblRes As sdtd.DataTable = Nothing
        Select Case Path.GetExtension(FilNam).ToUpper
            Case Is = ".CSV"
                TblRes = New sdtd.DataTable
                Using Parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(FilNam)
                    Parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                    Parser.SetDelimiters({","})
                    Parser.HasFieldsEnclosedInQuotes = True
                    Parser.TrimWhiteSpace = True
                    Do Until Parser.EndOfData
                        Dim TxtCur As String() = Parser.ReadFields()
                        ' LineNumber reports the next line to read, so it equals 2 right after the
                        ' first record. That record supplies the column names, all typed as
                        ' String.
                        If Parser.LineNumber = 2 Then
                            For Each Clm As String In TxtCur
                                TblRes.Columns.Add(Clm, GetType(String))
                            Next
                        Else
                            Dim TmpRow As sdtd.DataRow = TblRes.NewRow
                            For Col As Integer = 0 To TblRes.Columns.Count - 1
                                ' Rows shorter than the header are padded with empty strings, and
                                ' fields beyond the header count are dropped. In a 3-column file,
                                ' the row a,b gives a, b and an empty value.
                                TmpRow(Col) = If(Col < TxtCur.Length, CType(TxtCur(Col), String), String.Empty)
                            Next
                            TblRes.Rows.Add(TmpRow)
                        End If
                    Loop
                    Parser.Close()
                End Using
            Case Is = ".ODS", ".XLSX"
                Dim TmpOds As New ZipSprRead(FilNam)
                Try
                    ' Tables(AreNam) yields Nothing when the DataSet has no table of that name.
                    TblRes = TmpOds.GetDataSet.Tables(AreNam)
                Finally
                    TmpOds.Dispose()
                End Try
            Case Is = ".XML"
                Dim DatSet As New sdtd.DataSet
                Dim XmlPth As String = FilNam
                Dim XsdPth As String = Path.ChangeExtension(XmlPth, ".xsd")
                ' A schema file with the same base name and an .xsd extension is loaded first when
                ' present, so table structure and column types come from it instead of being
                ' inferred.
                If File.Exists(XsdPth) Then DatSet.ReadXmlSchema(XsdPth)
                DatSet.ReadXml(XmlPth)
                If DatSet.Tables.Count > 0 Then
                    TblRes = DatSet.Tables(AreNam)
                End If
        End Select
        Return TblRes

    End Function

    ''' <summary>
    ''' Prompts for one entity and returns its id only when it carries an XDATA application group
    ''' equal to RegNam, ignoring case. A cancelled prompt or an unlinked entity gives
    ''' ObjectId.Null.
    ''' </summary>
    Function ObtainObject() As ObjectId

        '   DECLARE VARIABLES
        Dim OidRes As ObjectId = ObjectId.Null

        '   PROMPT USER TO SELECT AN OBJECT
        Dim ActEdt As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim PmtOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object:")
        PmtOpt.AllowNone = False
        PmtOpt.AllowObjectOnLockedLayer = True
        Dim PmtRes As PromptEntityResult = ActEdt.GetEntity(PmtOpt)
        If PmtRes.Status = PromptStatus.OK Then
            Using ActTrn As Transaction = Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim ActObj As Entity = CType(ActTrn.GetObject(PmtRes.ObjectId, OpenMode.ForRead, False, True), Entity)
                If ActObj.XData IsNot Nothing Then
                    Dim ResBuf As ResultBufferEnumerator = ActObj.XData.GetEnumerator()
                    While ResBuf.MoveNext()
                        Dim TypVal As TypedValue = ResBuf.Current
                        If TypVal.TypeCode = 1001 AndAlso TypVal.Value.ToString().ToUpper = RegNam.ToUpper Then
                            OidRes = PmtRes.ObjectId
                            Exit While
                        End If
                    End While
                End If
            End Using
        End If
        ActEdt.WriteMessage(vbCrLf)
        Return OidRes

    End Function

    ''' <summary>
    ''' Gathers linked entities through a selection filter. With PmtRes True the user picks; with
    ''' False every matching entity in the drawing is taken. An empty or cancelled selection returns
    ''' an empty collection.
    ''' </summary>
    Function ObtainCollection(PmtRes As Boolean) As ObjectIdCollection

        '   BUILD FILTER TO RETURN SELECTIONSET ObjectIdCollection OF FORM ENTITIES WITH XDATA RegNam
        Dim OidCol As New ObjectIdCollection
        Dim FilLst(1) As TypedValue
        ' Start "*" matches every entity type, so the application name is the only real
        ' restriction.
        FilLst.SetValue(New TypedValue(DxfCode.Start, "*"), 0)
        FilLst.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, RegNam), 1)
        Dim SelFlt = New SelectionFilter(FilLst)
        Dim ActEdt As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim PmtSel As PromptSelectionResult = Nothing
        If PmtRes Then
            PmtSel = ActEdt.GetSelection(SelFlt)
        Else
            PmtSel = ActEdt.SelectAll(SelFlt)
        End If

        '   RETURN FOUND ObjectIdCollection
        If PmtSel.Value Is Nothing Then Return OidCol
        OidCol = New ObjectIdCollection(PmtSel.Value.GetObjectIds())
        Return OidCol

    End Function

    ''' <summary>
    ''' Registers RegNam in the RegApp table when it is absent. A repeated call finds the name and
    ''' adds nothing, so it can run before every XDataStore.
    ''' </summary>
    Sub XDataCheck(DatBas As Database, TrnAct As Transaction)
        Dim RegDoc As RegAppTable = CType(TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite), RegAppTable)
        If Not RegDoc.Has(RegNam) Then
            Dim TmpReg As New RegAppTableRecord With {.Name = RegNam}
            RegDoc.Add(TmpReg)
            TrnAct.AddNewlyCreatedDBObject(TmpReg, True)
        End If
    End Sub

    ''' <summary>
    ''' Reads the RegNam group back into a record by position. Entry 0 is the application name and
    ''' entries 1 to 7 are the fields in XDataStore order, so the entity must carry a full record
    ''' written by XDataStore.
    ''' </summary>
    Function XDataFetch(TmpEnt As Entity) As XDataRecord
        Dim DatRes As New XDataRecord
        Dim TypVal As TypedValue = Nothing
        Dim TmpArr As Array = TmpEnt.GetXDataForApplication(RegNam).AsArray()
        TypVal = CType(TmpArr(0), TypedValue) : DatRes.AppNam = CType(TypVal.Value, String)
        TypVal = CType(TmpArr(1), TypedValue) : DatRes.AppVer = CType(TypVal.Value, String)
        TypVal = CType(TmpArr(2), TypedValue) : DatRes.ObjTyp = CType(TypVal.Value, String)
        TypVal = CType(TmpArr(3), TypedValue) : DatRes.FilNam = CType(TypVal.Value, String)
        TypVal = CType(TmpArr(4), TypedValue) : DatRes.AreNam = CType(TypVal.Value, String)
        TypVal = CType(TmpArr(5), TypedValue) : DatRes.AreLim = CType(TypVal.Value, String)
        TypVal = CType(TmpArr(6), TypedValue) : DatRes.FilTim = CType(TypVal.Value, String)
        TypVal = CType(TmpArr(7), TypedValue) : DatRes.ObjLok = CType(TypVal.Value, String)
        Return DatRes
    End Function

    ''' <summary>
    ''' Writes the record as the group named by AppNam, which every caller sets to RegNam, with one
    ''' ASCII string per field in declaration order. Assigning XData replaces that application's
    ''' previous group, which is how UpdateLinked refreshes the stored file time.
    ''' </summary>
    Sub XDataStore(TmpEnt As Entity, DatRec As XDataRecord)
        Dim ResBuf As New ResultBuffer
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, DatRec.AppNam))
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AppVer))
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.ObjTyp))
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.FilNam))
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AreNam))
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AreLim))
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.FilTim))
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.ObjLok))
        TmpEnt.XData = ResBuf
    End Sub

End Module
