' Links external text documents, spreadsheet ranges and tabular data files into the drawing as
' MText, as block references built from spreadsheet cells, or as Table entities, and keeps them
' current. Each Add routine reads the source, builds the entity, then calls XDataCheck to register
' the application name and XDataStore to attach an eight-string record with the source path,
' range, file time and lock flag. UpdateLinked takes ids from ObtainCollection, reads each record
' back with XDataFetch, resolves relative paths against the current drawing, and rebuilds unlocked
' objects whose source is newer. UpdateDocObject, UpdateSprObject and UpdateTblObject serve both
' creation and refresh, so they alone decide the geometry in both paths. RunApplication opens the
' source file of a picked linked object.
Imports System.IO
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports IntelliCAD.ApplicationServices.Core
Imports IntelliCAD.EditorInput

Public Module LinkSupport
    ''' <summary>
    ''' Describes one spreadsheet cell as returned in TableData by ReadSpreadsheet and drawn by
    ''' UpdateSprObject. RowPos and ColPos are 1-based and are compared there with the loop
    ''' counters. RowSpn and ColSpn count how many rows and columns the cell covers, starting at its
    ''' own.
    ''' </summary>
    Public Structure CellData
        Public ColPos As Integer
        Public ColSpn As Integer
        Public RowPos As Integer
        Public RowSpn As Integer
        Public FntNam As String
        Public FntSiz As Double
        Public FntCol As Long
        Public FntBld As Boolean
        Public FntIta As Boolean
        ''' <summary>
        ''' TxtAli takes 1 to 9 in UpdateSprObject, where it chooses the text offset inside the cell
        ''' and is also assigned directly as the MText attachment; any other value leaves both
        ''' offsets at zero.
        ''' </summary>
        Public TxtAli As Integer
        Public TxtStr As String
        ''' <summary>
        ''' Colours here are Long values passed to Value2Color, and a FilCol of 16777215 makes
        ''' UpdateSprObject skip the fill solid.
        ''' </summary>
        Public FilCol As Long
        ''' <summary>
        ''' Each Border in this list adds one polyline to the cell, so a cell can carry several
        ''' single edges or a full outline.
        ''' </summary>
        Public BrdCol As List(Of Border)
    End Structure

    ''' <summary>
    ''' BrdTyp selects the geometry in UpdateSprObject: "A" draws a closed outline of the whole
    ''' cell, while "T", "B", "L" and "R" draw only the top, bottom, left or right edge. BrdWgt
    ''' multiplied by the scale fraction there becomes the polyline's constant width.
    ''' </summary>
    Public Structure Border
        Public BrdTyp As String
        Public BrdCol As Long
        Public BrdSty As String
        Public BrdWgt As Double
    End Structure

    Public Structure DocData
        Public ParLst As List(Of ParData)
    End Structure

    Public Structure ParData
        Public FntNam As String
        Public FntSiz As Double
        Public FntCol As Long
        Public FntBld As Boolean
        Public FntIta As Boolean
        Public TxtAli As Integer
        Public TxtStr As String
    End Structure

    ''' <summary>
    ''' RowHgt and ColWid are 0-based lists in drawing units. UpdateSprObject reads entry n-1 for
    ''' 1-based row or column n, and the list counts set how many grid positions it scans.
    ''' </summary>
    Public Structure TableData
        Public RowHgt As List(Of Double)
        Public ColWid As List(Of Double)
        Public CelLst As List(Of CellData)
    End Structure

    ''' <summary>
    ''' Kept on linked entities as eight xdata strings in exactly this field order. XDataStore
    ''' writes them and XDataFetch reads them by position, so adding or moving a field means
    ''' changing both together.
    ''' </summary>
    Public Structure XDataRecord
        Public AppNam As String
        Public AppVer As String
        ''' <summary>
        ''' ObjTyp is "DOC", "SPR" or "TBL" and picks the rebuild branch in UpdateLinked. FilNam may
        ''' be relative to the drawing, and FilTim is the source time compared on refresh. Only an
        ''' ObjLok of "N" allows a refresh.
        ''' </summary>
        Public ObjTyp As String
        Public FilNam As String
        Public AreNam As String
        Public AreLim As String
        Public FilTim As String
        Public ObjLok As String
    End Structure

    ''' <summary>
    ''' This application name is used to register the xdata, to tag the first group of each record,
    ''' to filter selections and to find the record again, so all of these must agree.
    ''' </summary>
    Public RegNam As String = "DSTP_LINKED"
    Public PrcOid As ObjectId = ObjectId.Null

    ''' <summary>
    ''' Lets the user pick a text document and two points, then creates an MText whose top-left
    ''' corner is the first point, with width and rotation taken from the pair of points. It then
    ''' fills the text from the file and links it.
    ''' </summary>
    Public Sub AddDocument()
        Dim EdtT0, EdtT1 As PointXYZ
        Using Ofd As New OpenFileDialog
            Ofd.Filter = ExtFilters(DocFmtList)
            If Ofd.ShowDialog = DialogResult.OK Then
                Dim FilNam As String = Ofd.FileName

                ' ORTHOMODE is forced to 1 while the two points are picked. The saved value is put
                ' back after the prompts, whether they were answered or cancelled.
                Dim SvOrtho As Integer = Application.GetSystemVariable("ORTHOMODE")
                Application.SetSystemVariable("ORTHOMODE", 1)

                ' These are registry defaults: UseRel stores the path relative to the drawing
                ' (default on), and LokNew marks new links as locked so that UpdateLinked skips
                ' them (default off).
                Dim UseRel As Boolean = RegGetValue("ToolPac", "Defaults", "UseRel", True)
                Dim LokNew As Boolean = RegGetValue("ToolPac", "Defaults", "LokNew", False)

                If AcdApp.PmtGetPoint("DS> Upper Left Corner of Mtext: ", EdtT0, EdtT0, False, False) Then
                    If AcdApp.PmtGetPoint("DS> Second Point to determine Rotation & Width: ", EdtT0, EdtT1, True, False) Then
                        ' Only the stored path becomes relative; reading and time stamping below
                        ' still use the absolute FilNam. RunApplication and UpdateLinked turn a
                        ' relative name back into a full path against the current drawing.
                        Dim OutFil As String = IIf(UseRel = True, GetRelativePath(FullName(ActEdt), FilNam), FilNam)
                        Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                        Using CurTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                            Dim CurBtr As BlockTableRecord = CurTrn.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
                            Using CurMtx As New MText
                                CurMtx.SetDatabaseDefaults(CurDwg)
                                ' This placeholder stays visible if UpdateDocObject has no branch
                                ' for the file's extension.
                                CurMtx.Contents = "???"
                                CurMtx.Location = New Point3d(EdtT0.X, EdtT0.Y, EdtT0.Z)
                                CurMtx.Attachment = AttachmentPoint.TopLeft
                                CurMtx.Width = Distance(XYZ2P3D(EdtT0), XYZ2P3D(EdtT1), False)
                                CurMtx.Rotation = AngleMath(XYZ2P3D(EdtT0), XYZ2P3D(EdtT1))
                                CurBtr.AppendEntity(CurMtx)
                                CurTrn.AddNewlyCreatedDBObject(CurMtx, True)

                                ' The content is filled after the MText is in the database and
                                ' before the xdata is attached. UpdateLinked uses the same routine
                                ' to refresh it.
                                UpdateDocObject(CurMtx, FilNam)

                                Dim CurXRc As New XDataRecord
                                CurXRc.AppNam = RegNam
                                CurXRc.AppVer = "1.0"
                                CurXRc.ObjTyp = "DOC"
                                CurXRc.FilNam = OutFil
                                CurXRc.AreNam = ""
                                CurXRc.AreLim = ""
                                ' FileTime is taken from the absolute path at link time.
                                ' UpdateLinked rebuilds only when a later FileTime reading lies at
                                ' least one minute boundary past this value.
                                CurXRc.FilTim = FileTime(FilNam)
                                CurXRc.ObjLok = IIf(LokNew = True, "Y", "N")
                                ' Registers RegNam in the RegApp table if it is missing. The
                                ' database does not accept xdata naming an unregistered
                                ' application, so this call must come before XDataStore.
                                XDataCheck(CurDwg, CurTrn)
                                XDataStore(CurMtx, CurXRc)
                            End Using
                            ' The commit happens once, after both content and xdata, so a failure
                            ' before it discards the whole new MText.
                            CurTrn.Commit()
                        End Using
                    End If
                End If

                Application.SetSystemVariable("ORTHOMODE", SvOrtho)

            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds a block definition of solids, border polylines and MText from a spreadsheet range,
    ''' lets the user drop a scaled reference to it, and links that reference.
    ''' </summary>
    Public Sub AddSpreadsheet()
        Using NewTbl As New SprMakeNew
            If IntelliCAD.ApplicationServices.Application.ShowModalDialog(NewTbl) = DialogResult.OK Then
                Dim FilNam As String = NewTbl.ActFil.Text
                Dim AreNam As String = NewTbl.AreNam.Text
                Dim AreLim As String = NewTbl.AreLim.Text

                Dim UseRel As Boolean = RegGetValue("ToolPac", "Defaults", "UseRel", True)
                Dim LokNew As Boolean = RegGetValue("ToolPac", "Defaults", "LokNew", False)

                Dim OutFil As String = IIf(UseRel = True, GetRelativePath(FullName(ActEdt), FilNam), FilNam)
                ' Each insertion defines a new block named with the LINK2CAD_ prefix plus
                ' DateTimeKey's string. UpdateLinked later rebuilds whichever definition the
                ' reference points to, which changes every reference to that definition.
                Dim BlkNam As String = "LINK2CAD_" & DateTimeKey(Nothing)

                ' Val reads the leading number of the text and gives 0 when the text doesn't start
                ' with one. The result scales both the jig preview size and the inserted
                ' reference.
                Dim ObjScl As Double = Val(NewTbl.SclFac.Text)

                Dim SprData As TableData = ReadSpreadsheet(FilNam, AreNam)

                Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using CurTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                    Dim BlkOid As ObjectId = BlockAdd(CurDwg, BlkNam)
                    Dim CurBtr As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)

                    ' The block is filled before its extents are measured so the jig can show the
                    ' true footprint. For example, a 4 by 1.5 block at scale 2 gives an 8 by 3
                    ' preview.
                    UpdateSprObject(CurDwg, CurTrn, CurBtr, SprData)

                    Dim BlkExt As Extents3d = SupExtBlockRec.Extents(CurBtr)

                    Dim PntJig As New LinkDropJig(SupExtExtents3d.Width(BlkExt) * ObjScl, SupExtExtents3d.Height(BlkExt) * ObjScl)

                    Dim PntRes As PromptPointResult = PntJig.StartJig()

                    ' A Nothing result means no point was given. The transaction then ends without
                    ' Commit, so its changes are rolled back.
                    If PntRes IsNot Nothing Then
                        Dim MdlSpc As BlockTableRecord = CurTrn.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
                        ' The reference goes into the current space, while the cell geometry lives
                        ' only in the block definition.
                        Using CurRef As New BlockReference(PntRes.Value, CurBtr.ObjectId)
                            CurRef.SetDatabaseDefaults(CurDwg)
                            CurRef.ScaleFactors = New Scale3d(ObjScl, ObjScl, ObjScl)

                            MdlSpc.AppendEntity(CurRef)
                            CurTrn.AddNewlyCreatedDBObject(CurRef, True)

                            Dim CurXRc As New XDataRecord
                            CurXRc.AppNam = RegNam
                            CurXRc.AppVer = "1.0"
                            CurXRc.ObjTyp = "SPR"
                            CurXRc.FilNam = OutFil
                            CurXRc.AreNam = AreNam
                            CurXRc.AreLim = AreLim
                            CurXRc.FilTim = FileTime(FilNam)
                            CurXRc.ObjLok = IIf(LokNew = True, "Y", "N")
                            XDataCheck(CurDwg, CurTrn)
                            XDataStore(CurRef, CurXRc)
                        End Using
                        CurTrn.Commit()
                    End If
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Creates a Table in the current space from CSV, spreadsheet or XML data, sizes a drop jig
    ''' from its filled extents, places it at the picked point and links it.
    ''' </summary>
    Public Sub AddTable()
        Using NewTbl As New TblMakeNew
            If IntelliCAD.ApplicationServices.Application.ShowModalDialog(NewTbl) = DialogResult.OK Then
                Dim FilNam As String = NewTbl.ActFil.Text
                Dim AreNam As String = NewTbl.AreNam.Text
                Dim AreLim As String = NewTbl.AreLim.Text

                Dim UseRel As Boolean = RegGetValue("ToolPac", "Defaults", "UseRel", True)
                Dim LokNew As Boolean = RegGetValue("ToolPac", "Defaults", "LokNew", False)

                Dim OutFil As String = IIf(UseRel = True, GetRelativePath(FullName(ActEdt), FilNam), FilNam)

                Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using CurTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                    Dim CurBtr As BlockTableRecord = CurTrn.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
                    ' The table is added and filled before placement because its GeometricExtents
                    ' supply the jig's width and height.
                    Dim CurTbl As New Table
                    CurTbl.SetDatabaseDefaults(CurDwg)
                    CurBtr.AppendEntity(CurTbl)
                    CurTrn.AddNewlyCreatedDBObject(CurTbl, True)
                    ' The drawing's current table style supplies the text height, margins and
                    ' title/header suppression used for the layout in UpdateTblObject.
                    Dim CurStl As TableStyle = CurTrn.GetObject(CurDwg.Tablestyle, OpenMode.ForRead)
                    Dim CurDtb As System.Data.DataTable = ReadTable(FilNam, AreNam, AreLim)
                    UpdateTblObject(CurTbl, CurStl, CurDtb)

                    Dim BlkWid As Double = CurTbl.GeometricExtents.MaxPoint.X - CurTbl.GeometricExtents.MinPoint.X
                    Dim BlkHgt As Double = CurTbl.GeometricExtents.MaxPoint.Y - CurTbl.GeometricExtents.MinPoint.Y

                    Dim PntJig As New LinkDropJig(BlkWid, BlkHgt)
                    Dim PntRes As PromptPointResult = PntJig.StartJig()
                    ' Commit is reached only when a point is returned. Otherwise the transaction
                    ' is disposed uncommitted and the new table is dropped.
                    If PntRes IsNot Nothing Then
                        CurTbl.Position = PntRes.Value
                        Dim CurXRc As New XDataRecord
                        CurXRc.AppNam = RegNam
                        CurXRc.AppVer = "1.0"
                        CurXRc.ObjTyp = "TBL"
                        CurXRc.FilNam = OutFil
                        CurXRc.AreNam = AreNam
                        ' AreLim is stored empty for tables. ReadTable does not use its AreLim
                        ' argument, so refreshes read the same data regardless.
                        CurXRc.AreLim = ""
                        CurXRc.FilTim = FileTime(FilNam)
                        CurXRc.ObjLok = IIf(LokNew = True, "Y", "N")
                        XDataCheck(CurDwg, CurTrn)
                        XDataStore(CurTbl, CurXRc)
                        CurTrn.Commit()
                    End If
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Asks for one entity, checks its xdata for a RegNam application group, and opens the linked
    ''' source file.
    ''' </summary>
    Public Sub RunApplication()
        Dim CurEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim EntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Linked Object")
        EntOpt.SetRejectMessage("DS> Selection Failed !!!")
        EntOpt.AllowNone = False
        EntOpt.AllowObjectOnLockedLayer = True
        Dim EntRes As PromptEntityResult = CurEdt.GetEntity(EntOpt)
        If EntRes.Status = PromptStatus.OK Then
            Using CurTrn As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                ' The last argument opens the entity even when it is on a locked layer, matching
                ' AllowObjectOnLockedLayer above.
                Dim TmpEnt As Entity = CurTrn.GetObject(EntRes.ObjectId, OpenMode.ForRead, False, True)
                Dim Found As Boolean = False
                If TmpEnt.XData IsNot Nothing Then
                    For Each TypVal As TypedValue In TmpEnt.XData
                        ' 1001 is the DXF group code for an xdata application name, the same group
                        ' that XDataStore writes first.
                        If TypVal.TypeCode = 1001 Then
                            ' RegNam is already upper case, so this comparison ignores the case of
                            ' the stored name.
                            If TypVal.Value.ToString.ToUpper = RegNam Then
                                Found = True                            ' ... found the correct key
                                Exit For
                            End If
                        End If
                    Next
                End If
                If Found Then
                    ' XDataFetch is called only after Found has confirmed that a RegNam group is
                    ' present.
                    Dim FilNam As String = XDataFetch(TmpEnt).FilNam
                    If IsRelativeName(FilNam) Then FilNam = GetRelativeRev(FullName(ActEdt), FilNam)
                    ' Only extensions listed in the document, spreadsheet or table format lists
                    ' are handed to Process.Start; anything else is reported instead.
                    If IsLinkedFormat(FilNam) Then
                        Process.Start(FilNam)
                    Else
                        EchoString(ActEdt, "DS> Linked File Type Not Supported !!!", True)
                    End If
                Else
                    EchoString(ActEdt, "DS> Object Does Not Contain Link2CAD XData !!!", True)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Refreshes each object in OidCol that is not locked and whose source file is newer than its
    ''' stored time, all in one transaction, and returns how many were rebuilt. An empty collection
    ''' returns 0 without starting a transaction.
    ''' </summary>
    Public Function UpdateLinked(OidCol As ObjectIdCollection, Optional LstItm As Boolean = True) As Integer
        Dim RefCnt As Integer = 0
        If OidCol.Count > 0 Then
            Dim UpdObj As New ObjectIdCollection
            Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using CurTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                ProgressInit(ActEdt, "Evaluating Objects:", OidCol.Count)
                For Each CurOid As ObjectId In OidCol          ' OidCol only contains linked objects
                    ' The entity is opened for read with force-open on locked layers, then
                    ' upgraded only when a rebuild is due, so unchanged objects are not opened for
                    ' write.
                    Dim TmpEnt As Entity = CurTrn.GetObject(CurOid, OpenMode.ForRead, False, True)
                    Dim CurXRc As XDataRecord = XDataFetch(TmpEnt)
                    If CurXRc.ObjLok = "N" Then                         ' If lockstate = Y the do not update this object !!!
                        Dim FilNam As String = CurXRc.FilNam
                        If IsRelativeName(FilNam) Then                  ' If necessary fixup just this file relative to THIS drawing
                            FilNam = GetRelativeRev(FullName(ActEdt), FilNam)
                        End If
                        If IO.File.Exists(FilNam) Then
                            Dim CurTim As String = FileTime(FilNam)                         ' Current File time
                            ' DateDiff with "n" counts the minute boundaries crossed between the
                            ' two time strings. For example, stored 10:00:59 and current 10:01:00
                            ' give 1 and trigger a rebuild, while 10:00:00 and 10:00:59 give 0 and
                            ' are skipped. An older file gives a negative value.
                            If DateDiff("n", CurXRc.FilTim, CurTim) > 0 Then
                                TmpEnt.UpgradeOpen()
                                If LstItm Then EchoString(ActEdt, "DS> Link2CAD Updating [" & FilNam & "] ...", False)
                                Select Case CurXRc.ObjTyp
                                    Case "DOC"
                                        ' These casts assume the stored ObjTyp matches the entity
                                        ' kind made by the corresponding Add routine: MText for
                                        ' DOC, BlockReference for SPR, and Table for TBL.
                                        Dim CurMtx As MText = TmpEnt
                                        UpdateDocObject(CurMtx, FilNam)
                                    Case "SPR"
                                        Dim SprData As TableData = ReadSpreadsheet(FilNam, CurXRc.AreNam)
                                        ' An empty cell list leaves the old block content in place
                                        ' instead of erasing it.
                                        If SprData.CelLst.Count > 0 Then
                                            Dim CurRef As BlockReference = TmpEnt
                                            Dim CurBtr As BlockTableRecord = CurTrn.GetObject(CurRef.BlockTableRecord, OpenMode.ForWrite)
                                            ' Every entity in the definition, including erased
                                            ' ones, is opened and erased before UpdateSprObject
                                            ' rebuilds it, so every reference to this block shows
                                            ' the new content.
                                            For Each BtrEnt As ObjectId In CurBtr
                                                CType(CurTrn.GetObject(BtrEnt, OpenMode.ForWrite, True, True), Entity).Erase()
                                            Next
                                            UpdateSprObject(CurDwg, CurTrn, CurBtr, SprData)
                                        End If
                                    Case "TBL"
                                        Dim CurTbl As Table = TmpEnt
                                        Dim CurDtb As System.Data.DataTable = ReadTable(FilNam, CurXRc.AreNam, CurXRc.AreLim)
                                        ' The table's own style is used here, not the drawing's
                                        ' current style that was used when the table was created.
                                        Dim CurStl As TableStyle = CurTrn.GetObject(CurTbl.TableStyle, OpenMode.ForRead)
                                        UpdateTblObject(CurTbl, CurStl, CurDtb)
                                        UpdObj.Add(CurTbl.ObjectId)
                                End Select
                                ' The stored time is refreshed and the record rewritten, so the
                                ' same file version is not rebuilt on the next run.
                                CurXRc.FilTim = FileTime(FilNam)
                                XDataStore(TmpEnt, CurXRc)
                                ' Counts every object whose source was newer, whatever the type
                                ' branch did.
                                RefCnt += 1 ' Increment counter
                                If LstItm Then EchoString(ActEdt, "DS> Link2CAD Updating [" & FilNam & "] ... Done.", True)
                            End If
                        End If
                    End If
                    ' The progress bar advances once per id, whether or not that object was
                    ' rebuilt, so it reaches OidCol.Count.
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                CurTrn.Commit()
            End Using
        End If
        Return RefCnt           ' Return the total number of objects that were updated
    End Function

    ''' <summary>
    ''' Replaces the MText contents from a .docx or .odt file (through ZipDocRead), an .rtf file
    ''' (through a RichTextBox, turning its formatting into MText codes) or a .txt file. The
    ''' extension test ignores case, and any other extension leaves the contents unchanged.
    ''' </summary>
    Public Sub UpdateDocObject(ByRef MtxObj As MText, FilNam As String)
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".DOCX", ".ODT"
                Dim DocPac As New ZipDocRead(FilNam)
                Try
                    MtxObj.Contents = DocPac.GetMtextStr("")
                Finally
                    ' The reader is disposed in Finally so it is released even when GetMtextStr
                    ' throws.
                    DocPac.Dispose()
                End Try
            Case ".RTF"
                Using TmpBox As New RichTextBox
                    TmpBox.LoadFile(FilNam)
                    MtxObj.SetContentsRtf(TmpBox.Rtf)
                End Using
            Case ".TXT"
                MtxObj.Contents = IO.File.ReadAllText(FilNam)
        End Select
    End Sub

    ''' <summary>
    ''' Lays out a TableData grid as block entities with the table's top-left corner at the block
    ''' origin. Rows run downward in negative Y and columns run to the right. Each cell can produce
    ''' a fill solid, border polylines and one MText.
    ''' </summary>
    Public Sub UpdateSprObject(ByRef DatBas As Database, ByRef TrnAct As Transaction, BlkRec As BlockTableRecord, TblDat As TableData)
        ' SclFrc converts border weight to polyline width, TxtScl converts font size to text
        ' height, and TxtOff is the inset of text from the cell edges, all in drawing units.
        Dim SclFrc As Double = 0.0138888889
        Dim TxtScl As Double = 0.0095
        Dim TxtOff As Double = 0.035

        Dim SolLst As New List(Of Solid)
        Dim BrdLst As New List(Of Polyline)
        Dim CelLst As New List(Of MText)
        ' OfsY is the top edge of the current row. For example, row heights of 0.5 and 0.3 put row
        ' 1's top at 0 and row 2's top at -0.5.
        Dim OfsY As Double = 0.0
        For RowCur As Integer = 1 To TblDat.RowHgt.Count
            Dim OfsX As Double = 0.0
            For ColCur As Integer = 1 To TblDat.ColWid.Count
                If Debugger.IsAttached Then EchoString(ActEdt, "R:" & RowCur.ToString & "  C:" & ColCur.ToString, True)
                ' Every cell entry is scanned at every grid position, so a cell is drawn once, at
                ' the position matching its RowPos and ColPos. A position with no matching entry
                ' draws nothing.
                For Each TblEnt As CellData In TblDat.CelLst
                    If TblEnt.RowPos = RowCur AndAlso TblEnt.ColPos = ColCur Then
                        Dim SizX As Double = 0.0
                        ' Spans add up widths from the cell's own column onward, converting
                        ' 1-based positions to list indexes. For example, ColCur 2 with ColSpn 2
                        ' adds ColWid(1) and ColWid(2).
                        For Idx As Integer = 1 To TblEnt.ColSpn
                            SizX += TblDat.ColWid(ColCur + Idx - 2)
                        Next
                        Dim SizY As Double = 0.0
                        For Idx As Integer = 1 To TblEnt.RowSpn
                            SizY += TblDat.RowHgt(RowCur + Idx - 2)
                        Next
                        ' Generate Rectangle
                        If TblEnt.FilCol <> 16777215 Then
                            ' P1 to P4 are bottom-left, top-left, bottom-right and top-right. A
                            ' Solid joins its third and fourth points crosswise, so this order
                            ' fills the whole rectangle rather than a bow-tie.
                            Dim P1 As New Point3d(OfsX, OfsY - SizY, 0.0)
                            Dim P2 As New Point3d(OfsX, OfsY, 0.0)
                            Dim P3 As New Point3d(OfsX + SizX, OfsY - SizY, 0.0)
                            Dim P4 As New Point3d(OfsX + SizX, OfsY, 0.0)
                            Dim ObjSol As New Solid(P1, P2, P3, P4)
                            ObjSol.SetDatabaseDefaults(DatBas)
                            ObjSol.LayerId = DatBas.LayerZero
                            ObjSol.Color = Value2Color(TblEnt.FilCol)
                            SolLst.Add(ObjSol)
                        End If

                        ' Generate Borders
                        If TblEnt.BrdCol IsNot Nothing Then
                            For Each BrwSet As Border In TblEnt.BrdCol
                                ' An "A" outline needs four vertices, while each single edge needs
                                ' two.
                                Dim PlyTmp As New Polyline(IIf(BrwSet.BrdTyp = "A", 4, 2))
                                PlyTmp.SetDatabaseDefaults(DatBas)
                                Select Case BrwSet.BrdTyp
                                    Case "A"
                                        PlyTmp.AddVertexAt(0, New Point2d(OfsX, OfsY - SizY), 0.0, 0.0, 0.0)
                                        PlyTmp.AddVertexAt(1, New Point2d(OfsX, OfsY), 0.0, 0.0, 0.0)
                                        PlyTmp.AddVertexAt(2, New Point2d(OfsX + SizX, OfsY), 0.0, 0.0, 0.0)
                                        PlyTmp.AddVertexAt(3, New Point2d(OfsX + SizX, OfsY - SizY), 0.0, 0.0, 0.0)
                                        PlyTmp.Closed = True
                                    Case "T"
                                        PlyTmp.AddVertexAt(0, New Point2d(OfsX, OfsY), 0.0, 0.0, 0.0)
                                        PlyTmp.AddVertexAt(1, New Point2d(OfsX + SizX, OfsY), 0.0, 0.0, 0.0)
                                    Case "B"
                                        PlyTmp.AddVertexAt(0, New Point2d(OfsX, OfsY - SizY), 0.0, 0.0, 0.0)
                                        PlyTmp.AddVertexAt(1, New Point2d(OfsX + SizX, OfsY - SizY), 0.0, 0.0, 0.0)
                                    Case "L"
                                        PlyTmp.AddVertexAt(0, New Point2d(OfsX, OfsY - SizY), 0.0, 0.0, 0.0)
                                        PlyTmp.AddVertexAt(1, New Point2d(OfsX, OfsY), 0.0, 0.0, 0.0)
                                    Case "R"
                                        PlyTmp.AddVertexAt(0, New Point2d(OfsX + SizX, OfsY), 0.0, 0.0, 0.0)
                                        PlyTmp.AddVertexAt(1, New Point2d(OfsX + SizX, OfsY - SizY), 0.0, 0.0, 0.0)
                                End Select
                                ' For example, a BrdWgt of 1 gives a constant width of
                                ' 0.0138888889.
                                PlyTmp.ConstantWidth = BrwSet.BrdWgt * SclFrc
                                PlyTmp.Color = Value2Color(BrwSet.BrdCol)
                                BrdLst.Add(PlyTmp)
                            Next
                        End If

                        ' Generate Annotation
                        If TblEnt.TxtStr.Length > 0 Then
                            ' Offsets are measured from the cell's top-left corner, X to the right
                            ' and Y downward, and agree with the attachment point set from the
                            ' same TxtAli. For example, a cell 3 wide and 0.5 high at (2,-1) with
                            ' TxtAli 6 puts the text at (4.965, -1.25).
                            Dim TxtOfX, TxtOfY As Double
                            Select Case TblEnt.TxtAli
                                Case 1
                                    TxtOfX = TxtOff
                                    TxtOfY = TxtOff
                                Case 2
                                    TxtOfX = SizX * 0.5
                                    TxtOfY = TxtOff
                                Case 3
                                    TxtOfX = SizX - TxtOff
                                    TxtOfY = TxtOff
                                Case 4
                                    TxtOfX = TxtOff
                                    TxtOfY = SizY * 0.5
                                Case 5
                                    TxtOfX = SizX * 0.5
                                    TxtOfY = SizY * 0.5
                                Case 6
                                    TxtOfX = SizX - TxtOff
                                    TxtOfY = SizY * 0.5
                                Case 7
                                    TxtOfX = TxtOff
                                    TxtOfY = SizY - TxtOff
                                Case 8
                                    TxtOfX = SizX * 0.5
                                    TxtOfY = SizY - TxtOff
                                Case 9
                                    TxtOfX = SizX - TxtOff
                                    TxtOfY = SizY - TxtOff
                            End Select
                            ' Builds an MText inline font code. For example, FntNam "Sans" with
                            ' bold set and italic unset gives "\fSans|b1|i0;" in front of the
                            ' text.
                            Dim FrmStr As String = "\f" & TblEnt.FntNam & "|b" & IIf(TblEnt.FntBld = True, 1, 0) & "|i" & IIf(TblEnt.FntIta = True, 1, 0) & ";"
                            Dim TxtObj As New MText
                            TxtObj.SetDatabaseDefaults(DatBas)
                            TxtObj.Location = New Point3d(OfsX + TxtOfX, OfsY - TxtOfY, 0.0)
                            TxtObj.Attachment = TblEnt.TxtAli
                            ' For example, a font size of 11 gives a text height of 0.1045.
                            TxtObj.TextHeight = TblEnt.FntSiz * TxtScl
                            ' The width equals the cell's full spanned width, so the text wraps
                            ' inside the cell.
                            TxtObj.Width = SizX
                            TxtObj.Contents = FrmStr & TblEnt.TxtStr
                            TxtObj.LayerId = DatBas.LayerZero
                            TxtObj.Color = Value2Color(TblEnt.FntCol)
                            CelLst.Add(TxtObj)

                        End If
                    End If
                Next
                ' OfsX advances by one column width per position even when a cell spans several
                ' columns, because the spanned positions are still visited.
                OfsX += TblDat.ColWid(ColCur - 1)
            Next
            OfsY -= TblDat.RowHgt(RowCur - 1)
        Next

        ' Entities are appended only after the whole grid is laid out: all fills first, then all
        ' borders, then all text, which sets their order within the block.
        For Each SolItm As Solid In SolLst
            BlkRec.AppendEntity(SolItm)
            TrnAct.AddNewlyCreatedDBObject(SolItm, True)
            SolItm.Dispose()
        Next

        For Each PlyItm As Polyline In BrdLst
            BlkRec.AppendEntity(PlyItm)
            TrnAct.AddNewlyCreatedDBObject(PlyItm, True)
            PlyItm.Dispose()
        Next

        For Each MtxItm As MText In CelLst
            BlkRec.AppendEntity(MtxItm)
            TrnAct.AddNewlyCreatedDBObject(MtxItm, True)
            MtxItm.Dispose()
        Next

    End Sub

    ''' <summary>
    ''' Resizes an existing Table to fit the DataTable plus any title and header rows the style
    ''' shows, sets column widths from text lengths, and writes every value, storing numbers as
    ''' numbers. It is used both for new tables and on refresh.
    ''' </summary>
    Public Sub UpdateTblObject(TblObj As Table, StyRec As TableStyle, DatTbl As System.Data.DataTable)
        Dim ColWid As New List(Of Integer)
        Dim LuPrec As Integer = Application.GetSystemVariable("LUPREC")

        ' Widths are counted in characters, taking the longest of the header name (when shown) and
        ' each value as it will be displayed. For example, "1234.5" with LUPREC 2 formats as
        ' "1,234.50" in a culture using comma grouping, which counts 8.
        For ColIdx As Integer = 0 To DatTbl.Columns.Count - 1          ' Calculate column widths
            Dim CurWid As Integer = 0
            If StyRec.IsHeaderSuppressed = False Then
                CurWid = DatTbl.Columns(ColIdx).ColumnName.Length
            End If
            For RowIdx As Integer = 0 To DatTbl.Rows.Count - 1          ' Get length of numeric strings as well
                Dim TxtVal As String = DatTbl.Rows(RowIdx).Item(ColIdx)
                If IsNumeric(TxtVal) Then
                    If TxtVal.Contains(".") Then
                        TxtVal = CDbl(TxtVal).ToString("n" & LuPrec.ToString)
                    End If
                End If
                CurWid = Math.Max(CurWid, TxtVal.Length)    ' Get length of longest string or header
            Next
            ColWid.Add(CurWid)
        Next

        Dim OfsRow0 As Integer = 0
        Dim InsRow As Integer = DatTbl.Rows.Count
        Dim InsCol As Integer = DatTbl.Columns.Count
        ' The row height is the data text height plus three vertical margins. For example, a text
        ' height of 0.18 and a margin of 0.06 give 0.36.
        Dim DltRow As Double = StyRec.TextHeight(RowType.DataRow) + (StyRec.VerticalCellMargin * 3.0)
        ' OfsRow0 ends as the index of the first data row, which is 0, 1 or 2 depending on how
        ' many of the title and header rows are shown. InsRow is the total number of rows the
        ' table needs.
        If StyRec.IsTitleSuppressed = False Then
            InsRow += 1
            OfsRow0 += 1
        End If
        If StyRec.IsHeaderSuppressed = False Then
            InsRow += 1
            OfsRow0 += 1
        End If

        Dim CurRow As Integer = TblObj.Rows.Count
        Dim CurCol As Integer = TblObj.Columns.Count
        Dim DifRow As Integer = CurRow - InsRow
        ' Rows are added at index CurRow - 1, or removed from index 2, until the table has exactly
        ' InsRow rows. Columns are added at index CurCol - 1 or removed from the end. For example,
        ' a 5-row table that needs 8 rows gets 3 rows inserted.
        If DifRow < 0 Then
            TblObj.InsertRows(CurRow - 1, DltRow, Math.Abs(DifRow))
            CurRow += Math.Abs(DifRow)
        ElseIf DifRow > 0 Then
            TblObj.DeleteRows(2, Math.Abs(DifRow))
            CurRow -= Math.Abs(DifRow)
        End If
        Dim DifCol As Integer = CurCol - InsCol
        If DifCol < 0 Then
            TblObj.InsertColumns(CurCol - 1, 1.0, Math.Abs(DifCol))
            CurCol += Math.Abs(DifCol)
        ElseIf DifCol > 0 Then
            TblObj.DeleteColumns(CurCol - Math.Abs(DifCol), Math.Abs(DifCol))
            CurCol -= Math.Abs(DifCol)
        End If

        If StyRec.IsTitleSuppressed = False Then
            TblObj.Cells(0, 0).TextString = DatTbl.TableName
        End If

        For ColIdx As Integer = 0 To TblObj.Columns.Count - 1
            ' For example, a longest string of 8 characters and a data text height of 0.18 give a
            ' column width of 1.62.
            TblObj.Columns(ColIdx).Width = (ColWid.Item(ColIdx) + 1) * StyRec.TextHeight(RowType.DataRow)
            If StyRec.IsHeaderSuppressed = False Then
                TblObj.Cells(1, ColIdx).TextString = DatTbl.Columns(ColIdx).ColumnName
            End If
        Next

        For Ofs As Integer = 0 To InsRow - 1
            TblObj.Rows(Ofs).Height = DltRow
        Next

        ' Table row RowIdx takes DataTable row RowIdx - OfsRow0, so with both title and header
        ' shown, table row 2 gets data row 0.
        For RowIdx As Integer = OfsRow0 To InsRow - 1
            For ColIdx As Integer = 0 To InsCol - 1
                Dim TxtVal As String = DatTbl.Rows(RowIdx - OfsRow0).Item(ColIdx)
                ' Numbers containing a decimal point become Double distance values. Other numeric
                ' text goes through CInt, and non-numeric text stays plain text.
                If IsNumeric(TxtVal) Then
                    If TxtVal.Contains(".") Then
                        TblObj.Cells(RowIdx, ColIdx).DataType = New DataTypeParameter(DataType.Double, UnitType.Distance)
                        TblObj.Cells(RowIdx, ColIdx).Value = CDbl(TxtVal)
                        TblObj.Cells(RowIdx, ColIdx).DataFormat = "%lu2%pt1"
                    Else
                        TblObj.Cells(RowIdx, ColIdx).Value = CInt(TxtVal)
                    End If
                Else
                    TblObj.Cells(RowIdx, ColIdx).TextString = TxtVal
                End If
            Next
        Next

        ' The style itself is opened for write and changed, so the grid setting applies to every
        ' table that uses this style.
        StyRec.UpgradeOpen()
        StyRec.SetGridVisibility(True, GridLineType.AllGridLines, RowType.DataRow)
        ' Recompute and layout generation run last so that the table's graphics reflect all the
        ' size and value changes above.
        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()
    End Sub

    ''' <summary>
    ''' Each description ends in "(*.ext)". ExtFilters builds the dialog filter from these strings,
    ''' and IsLinkedFormat matches extensions against the same suffix, so both rely on that form.
    ''' The list is sorted alphabetically by description.
    ''' </summary>
    Public Function DocFmtList() As List(Of String)
        Dim FilLst = New List(Of String)
        FilLst.Add("Ascii Text Files (*.txt)")
        FilLst.Add("OpenDocument Text (*.odt)")
        FilLst.Add("Rich Text Files (*.rtf)")
        FilLst.Add("Word Document (*.docx)")
        FilLst.Sort()
        Return FilLst
    End Function

    ''' <summary>
    ''' For example, "report.DOCX" yields ".DOCX", which matches "Word Document (*.docx)" when case
    ''' is ignored. A name with no extension returns False.
    ''' </summary>
    Private Function IsLinkedFormat(FilNam As String) As Boolean
        Dim FilExt As String = Path.GetExtension(FilNam)
        If String.IsNullOrEmpty(FilExt) Then Return False
        Dim FmtLst As New List(Of String)
        FmtLst.AddRange(DocFmtList())
        FmtLst.AddRange(SprFmtList())
        FmtLst.AddRange(TblFmtList())
        For Each FmtStr As String In FmtLst
            If FmtStr.EndsWith("(*" & FilExt & ")", StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Public Function SprFmtList() As List(Of String)
        Dim FilLst = New List(Of String)
        FilLst.Add("Microsoft Excel Spreadsheet (*.xlsx)")
        FilLst.Add("OpenDocument Spreadsheet (*.ods)")
        FilLst.Sort()
        Return FilLst
    End Function

    Public Function TblFmtList() As List(Of String)
        Dim FilLst = New List(Of String)
        FilLst.Add("Comma Separated Values (*.csv)")
        FilLst.Add("Microsoft Excel Spreadsheet (*.xlsx)")
        FilLst.Add("OpenDocument Spreadsheet (*.ods)")
        FilLst.Add("Extensible Markup Language (*.xml)")
        FilLst.Sort()
        Return FilLst
    End Function

    ''' <summary>
    ''' Returns the cells of the named range for .ods and .xlsx files, ignoring the case of the
    ''' extension. Any other extension gives an empty TableData whose lists are Nothing.
    ''' </summary>
    Public Function ReadSpreadsheet(FilNam As String, RngNam As String) As TableData
        Dim RetDct As New TableData
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".ODS", ".XLSX"
                Dim EvlObj As New ZipSprRead(FilNam)
                Try
                    RetDct = EvlObj.GetRangeCells(RngNam)
                Finally
                    EvlObj.Dispose()
                End Try
        End Select
        Return RetDct
    End Function

    ''' <summary>
    ''' Returns a DataTable from a CSV file (with the first line as String columns), or the table
    ''' named AreNam from a spreadsheet's data set or an XML data set. An unsupported extension, an
    ''' XML file with no tables, or a table name not in the set returns Nothing. AreLim is never
    ''' read.
    ''' </summary>
    Public Function ReadTable(FilNam As String, AreNam As String, AreLim As String) As System.Data.DataTable
        Dim RetDtb As System.Data.DataTable = Nothing   ' Declare as nothing for the purpose of XML read

        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".CSV"
                RetDtb = New System.Data.DataTable
                Using DataPrs As New FileIO.TextFieldParser(FilNam)
                    DataPrs.TextFieldType = FileIO.FieldType.Delimited
                    DataPrs.SetDelimiters(",")
                    DataPrs.HasFieldsEnclosedInQuotes = True
                    DataPrs.TrimWhiteSpace = True

                    While DataPrs.EndOfData = False
                        Dim CurFld() As String = DataPrs.ReadFields
                        ' TextFieldParser.LineNumber is the number of the next line to read, so it
                        ' is 2 right after the first line, which supplies the column names.
                        If DataPrs.LineNumber = 2 Then         ' First Row of Data
                            For Each ColNam As String In CurFld
                                RetDtb.Columns.Add(ColNam, GetType(String))
                            Next
                        Else
                            Dim CurRow As DataRow = RetDtb.NewRow
                            ' Fields past the header count are dropped, and a line with fewer
                            ' fields than the header leaves the rest empty.
                            For ColIdx As Integer = 0 To RetDtb.Columns.Count - 1
                                CurRow(ColIdx) = If(ColIdx < CurFld.Length, CurFld(ColIdx), String.Empty)
                            Next
                            RetDtb.Rows.Add(CurRow)
                        End If
                    End While
                    DataPrs.Close()
                End Using
            Case ".ODS", ".XLSX"
                Dim EvlObj As New ZipSprRead(FilNam)
                Try
                    RetDtb = EvlObj.GetDataSet().Tables(AreNam)
                Finally
                    EvlObj.Dispose()
                End Try
            Case ".XML"
                Dim RetDst As New DataSet
                Dim XmlNam As String = FilNam
                ' When a schema file with the same base name and an .xsd extension exists, it
                ' fixes the tables and column types before the data is read.
                Dim XsdNam As String = IO.Path.ChangeExtension(XmlNam, ".xsd")
                If IO.File.Exists(XsdNam) Then
                    RetDst.ReadXmlSchema(XsdNam)
                End If
                Dim XmlSet As New Xml.XmlReaderSettings
                ' The data reader refuses DTDs and has no resolver, so it resolves no external
                ' resources while reading the XML.
                XmlSet.DtdProcessing = Xml.DtdProcessing.Prohibit
                XmlSet.XmlResolver = Nothing
                Using XmlRdr As Xml.XmlReader = Xml.XmlReader.Create(XmlNam, XmlSet)
                    RetDst.ReadXml(XmlRdr)
                End Using
                If RetDst.Tables.Count > 0 Then
                    RetDtb = RetDst.Tables(AreNam)
                End If
        End Select

        Return RetDtb
    End Function

    ''' <summary>
    ''' Prompts for one entity and returns its id only when its xdata holds a RegNam application
    ''' group, compared ignoring case. Otherwise, including when the prompt is cancelled, it returns
    ''' ObjectId.Null.
    ''' </summary>
    Public Function ObtainObject() As ObjectId
        Dim RetOid As ObjectId = ObjectId.Null
        Dim CurEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim EntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object:")
        EntOpt.AllowNone = False
        EntOpt.AllowObjectOnLockedLayer = True
        Dim EntRes As PromptEntityResult = CurEdt.GetEntity(EntOpt)
        If EntRes.Status = PromptStatus.OK Then
            Using CurTrn As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                Dim TmpEnt As Entity = CurTrn.GetObject(EntRes.ObjectId, OpenMode.ForRead, False, True)
                If TmpEnt.XData IsNot Nothing Then
                    For Each TypVal As TypedValue In TmpEnt.XData
                        If TypVal.TypeCode = 1001 Then
                            If TypVal.Value.ToString.ToUpper = RegNam.ToUpper Then
                                RetOid = EntRes.ObjectId
                                Exit For
                            End If
                        End If
                    Next
                End If
            End Using
        End If
        CurEdt.WriteMessage(vbCrLf)
        Return RetOid
    End Function

    ''' <summary>
    ''' Returns the ids of entities carrying RegNam xdata, taken either from a user selection
    ''' (PmtRes True) or from the whole drawing. A cancelled or empty selection returns an empty,
    ''' non-Nothing collection.
    ''' </summary>
    Public Function ObtainCollection(PmtRes As Boolean) As ObjectIdCollection
        Dim RetOic As New ObjectIdCollection
        Dim SelTyp(1) As TypedValue
        ' Start "*" accepts any entity type, leaving the xdata application name as the only
        ' effective filter.
        SelTyp.SetValue(New TypedValue(DxfCode.Start, "*"), 0)
        SelTyp.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, RegNam), 1)
        Dim SelFil As New SelectionFilter(SelTyp)
        Dim CurEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim SelRes As PromptSelectionResult = Nothing
        If PmtRes Then                                  ' selection option
            SelRes = CurEdt.GetSelection(SelFil)
        Else                                            ' all option
            SelRes = CurEdt.SelectAll(SelFil)
        End If
        If SelRes.Value IsNot Nothing Then
            RetOic = New ObjectIdCollection(SelRes.Value.GetObjectIds())
        End If
        Return RetOic
    End Function

    Public Sub XDataCheck(DatBas As Database, TrnAct As Transaction)
        Dim RegTab As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
        If Not RegTab.Has(RegNam) Then
            Dim RegRec As New RegAppTableRecord
            RegRec.Name = RegNam
            RegTab.Add(RegRec)
            TrnAct.AddNewlyCreatedDBObject(RegRec, True)
        End If
    End Sub

    ''' <summary>
    ''' Reads the RegNam record by position: element 0 is the application name group, and elements 1
    ''' to 7 follow the order used by XDataStore. The entity must carry that record with all eight
    ''' groups.
    ''' </summary>
    Public Function XDataFetch(TmpEnt As Entity) As XDataRecord
        Dim RetVal As New XDataRecord
        Dim TmpVal As New TypedValue
        Dim DatArr As Array = TmpEnt.GetXDataForApplication(RegNam).AsArray
        TmpVal = DatArr(0)
        RetVal.AppNam = TmpVal.Value
        TmpVal = DatArr(1)
        RetVal.AppVer = TmpVal.Value
        TmpVal = DatArr(2)
        RetVal.ObjTyp = TmpVal.Value
        TmpVal = DatArr(3)
        RetVal.FilNam = TmpVal.Value
        TmpVal = DatArr(4)
        RetVal.AreNam = TmpVal.Value
        TmpVal = DatArr(5)
        RetVal.AreLim = TmpVal.Value
        TmpVal = DatArr(6)
        RetVal.FilTim = TmpVal.Value
        TmpVal = DatArr(7)
        RetVal.ObjLok = TmpVal.Value
        Return RetVal
    End Function

    Public Sub XDataStore(TmpEnt As Entity, DatRec As XDataRecord)
        Dim ResBuf As New ResultBuffer
        ' The first group names the application, which is what the 1001 checks and the selection
        ' filter look for. Assigning XData replaces this application's previous record on the
        ' entity.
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
