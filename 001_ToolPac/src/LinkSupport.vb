' Links drawing entities to external document, spreadsheet and table files and keeps them
' refreshed. The Add routines ask for a source and build one of three things from it: an MText, a
' block of solids, polylines and MText, or a Table. They then tag that entity with an eight-field
' XData record under RegNam holding the path, range, file time stamp and lock flag. UpdateLinked
' reads that record back, compares the stored stamp with the file's current one and rebuilds the
' content through the same UpdateDocObject, UpdateSprObject and UpdateTblObject routines the Add
' routines use. XDataCheck must register RegNam in the transaction before XDataStore attaches the
' record, and XDataFetch reads fields in the exact order XDataStore writes them.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports System.Data
Imports System.Math
Imports System.IO

Public Module LinkSupport

    ''' <summary>
    ''' Registered application name under which each link record is stored and by which
    ''' ObtainCollection filters; RunApplication compares the upper-cased XData name with it as
    ''' written, which works because it is upper case.
    ''' </summary>
    Public RegNam As String = "DSTP_LINKED"
    Public PrcOid As ObjectId = ObjectId.Null

#Region "Structures"

    ''' <summary>
    ''' One link record, all strings, in the order XDataStore writes and XDataFetch reads them.
    ''' ObjTyp is "DOC", "SPR" or "TBL" as set by the Add routines, FilTim is the FileTime stamp of
    ''' the source when last read, and ObjLok is "Y" or "N".
    ''' </summary>
    Public Structure XDataRecord

        Public AppNam As String
        Public AppVer As String
        Public ObjTyp As String
        Public FilNam As String
        Public AreNam As String
        Public AreLim As String
        Public FilTim As String
        Public ObjLok As String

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

    Public Structure DocData

        Public ParLst As List(Of ParData)

    End Structure

    ''' <summary>
    ''' One cell edge: UpdateSprObject draws BrdTyp "A" as a closed rectangle and "T", "B", "L" or
    ''' "R" as the top, bottom, left or right side; BrdWgt is multiplied by Ipm to get the polyline
    ''' width.
    ''' </summary>
    Public Structure Border

        Public BrdTyp As String
        Public BrdCol As Long
        Public BrdSty As String
        Public BrdWgt As Double

    End Structure

    ''' <summary>
    ''' ColPos and RowPos are 1-based grid positions of the cell's top-left corner; ColSpn and
    ''' RowSpn count the columns and rows it covers. TxtAli (1 to 9) both places text inside the
    ''' cell and is used directly as the MText attachment value.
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
        Public TxtAli As Integer
        Public TxtStr As String
        Public FilCol As Long
        Public BrdCol As List(Of Border)

    End Structure

    ''' <summary>
    ''' RowHgt and ColWid are 0-based lists read with 1-based grid positions minus one; CelLst holds
    ''' only cells that exist, so a grid position without an entry draws nothing.
    ''' </summary>
    Public Structure TableData

        Public RowHgt As List(Of Double)
        Public ColWid As List(Of Double)
        Public CelLst As List(Of CellData)

    End Structure

#End Region

#Region "Add Objects"

    ''' <summary>
    ''' Creates an MText linked to a text document: the user picks the file, the top-left corner,
    ''' and a second point whose distance sets the width and whose direction sets the rotation.
    ''' </summary>
    Public Sub AddDocument()

        Dim SrcFil As String = ""
        Dim InsPt1 As New PointXYZ
        Dim UseRel As Boolean
        Dim LokNew As Boolean
        Dim SavInt As Integer
        Dim InsPt2 As PointXYZ

        Using TxtDlg As OpenFileDialog = New OpenFileDialog
            TxtDlg.Filter = ExtFilters(DocFmtList)
            If TxtDlg.ShowDialog = DialogResult.OK Then
                SrcFil = TxtDlg.FileName

                ' ORTHOMODE is forced on for the two point picks and restored from SavInt
                ' afterwards, whether or not the picks succeeded.
                SavInt = Application.GetSystemVariable("ORTHOMODE")
                Application.SetSystemVariable("ORTHOMODE", 1)

                ' Registry defaults: UseRel (default True) stores the link as a path relative to
                ' the drawing, LokNew (default False) marks new links as locked so UpdateLinked
                ' skips them.
                UseRel = RegGetValue("ToolPac", "Defaults", "UseRel", True)
                LokNew = RegGetValue("ToolPac", "Defaults", "LokNew", False)

                If PmtGetPoint("DS> Upper Left Corner of Mtext: ", InsPt1, InsPt1, False, False) Then
                    If PmtGetPoint("DS> Second Point to determine Rotation & Width: ", InsPt1, InsPt2, True, False) Then
                        ' Only the stored name is made relative; FileTime and UpdateDocObject
                        ' still read the absolute SrcFil.
                        Dim FilNam As String = IIf(UseRel,
                                                   GetRelativePath(ActEdt.FullName, SrcFil),
                                                   SrcFil)
                        Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                        Using CadTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                            Dim CurSps As BlockTableRecord = CadTrn.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
                            Using NewMtx As New MText
                                NewMtx.SetDatabaseDefaults(CurDwg)
                                ' Placeholder text, replaced by UpdateDocObject; for an extension
                                ' UpdateDocObject does not handle, it stays.
                                NewMtx.Contents = "???"
                                NewMtx.Location = New Point3d(InsPt1.X, InsPt1.Y, InsPt1.Z)
                                NewMtx.Attachment = AttachmentPoint.TopLeft
                                ' Example: points (0,0) and (3,4) give a width of 5, and AngleMath
                                ' turns the same pair of points into the rotation.
                                NewMtx.Width = Distance(XYZ2P3D(InsPt1), XYZ2P3D(InsPt2), False)
                                NewMtx.Rotation = AngleMath(XYZ2P3D(InsPt1), XYZ2P3D(InsPt2))
                                CurSps.AppendEntity(NewMtx)
                                CadTrn.AddNewlyCreatedDBObject(NewMtx, True)
                                UpdateDocObject(NewMtx, SrcFil)
                                Dim MtxDat As New XDataRecord With {
                                        .AppNam = RegNam,
                                        .AppVer = "1.0",
                                        .ObjTyp = "DOC",
                                        .FilNam = FilNam,
                                        .AreNam = "",
                                        .AreLim = "",
                                        .FilTim = FileTime(SrcFil),
                                        .ObjLok = IIf(LokNew, "Y", "N")}
                                ' The regapp must exist in the drawing before XData naming it is
                                ' attached, so XDataCheck runs before XDataStore in the same
                                ' transaction.
                                XDataCheck(CurDwg, CadTrn)
                                XDataStore(NewMtx, MtxDat)
                            End Using
                            CadTrn.Commit()
                        End Using
                    End If
                End If

                Application.SetSystemVariable("ORTHOMODE", SavInt)
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Inserts a spreadsheet range as a block: the cells are drawn as geometry into a block
    ''' definition named from LINK2CAD_ and DateTimeKey, the user drops it with LinkDropJig, and the
    ''' reference carries the link record.
    ''' </summary>
    Public Sub AddSpreadsheet()

        Using SprDlg As New SprMakeNew
            If Application.ShowModalDialog(SprDlg) = DialogResult.OK Then
                Dim ActFil As String = SprDlg.ActFil.Text
                Dim AreNam As String = SprDlg.AreNam.Text
                Dim AreLim As String = SprDlg.AreLim.Text
                Dim UseRel As Boolean = RegGetValue("ToolPac", "Defaults", "UseRel", True)
                Dim LokNew As Boolean = RegGetValue("ToolPac", "Defaults", "LokNew", False)
                Dim FilNam As String = IIf(UseRel,
                                           GetRelativePath(ActEdt.FullName, ActFil),
                                           ActFil)
                Dim StpNam As String = "LINK2CAD_" & DateTimeKey(Nothing)
                ' Val reads the leading number of the text and gives 0 when there is none; the
                ' result scales both the jig preview and the inserted reference uniformly.
                Dim SclFac As Double = Val(SprDlg.SclFac.Text)
                Dim SclDat As TableData = ReadSpreadsheet(ActFil, AreNam)
                Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using CadTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                    Dim BlkBtr As ObjectId = BlockAdd(CurDwg, StpNam)
                    Dim BlkRec As BlockTableRecord = BlkBtr.GetObject(OpenMode.ForWrite)
                    ' The contents are built before measuring, so the block's extents give the
                    ' footprint; e.g. a 4 by 1.5 block at SclFac 2 previews as 8 by 3.
                    UpdateSprObject(CurDwg, CadTrn, BlkRec, SclDat)
                    Dim BlkExt As Extents3d = SupExtBlockRec.Extents(BlkRec)
                    Dim LnkJig As New LinkDropJig(SupExtExtents3d.Width(BlkExt) * SclFac, SupExtExtents3d.Height(BlkExt) * SclFac)
                    Dim Result As PromptPointResult = LnkJig.StartJig()
                    ' A cancelled jig yields Nothing; nothing made in CadTrn is then committed.
                    If Result IsNot Nothing Then
                        Dim CurSps As BlockTableRecord = CadTrn.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
                        ' The reference points at the block record, which is what lets
                        ' UpdateLinked rebuild that record's contents in place.
                        Using BlkRef As New BlockReference(Result.Value, BlkRec.ObjectId)
                            BlkRef.SetDatabaseDefaults(CurDwg)
                            BlkRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
                            CurSps.AppendEntity(BlkRef)
                            CadTrn.AddNewlyCreatedDBObject(BlkRef, True)
                            Dim SprDat As New XDataRecord With {
                                    .AppNam = RegNam,
                                    .AppVer = "1.0",
                                    .ObjTyp = "SPR",
                                    .FilNam = FilNam,
                                    .AreNam = AreNam,
                                    .AreLim = AreLim,
                                    .FilTim = FileTime(ActFil),
                                    .ObjLok = IIf(LokNew, "Y", "N")}
                            XDataCheck(CurDwg, CadTrn)
                            XDataStore(BlkRef, SprDat)
                        End Using
                        CadTrn.Commit()
                    End If
                End Using
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Creates a native Table from a CSV, spreadsheet or XML source using the drawing's current
    ''' table style, sizes it to the data and places it with LinkDropJig.
    ''' </summary>
    Public Sub AddTable()

        Using TblDlg As New TblMakeNew
            If Application.ShowModalDialog(TblDlg) = DialogResult.OK Then
                Dim ActFil As String = TblDlg.ActFil.Text
                Dim AreNam As String = TblDlg.AreNam.Text
                Dim AreLim As String = TblDlg.AreLim.Text
                Dim UseRel As Boolean = RegGetValue("ToolPac", "Defaults", "UseRel", True)
                Dim LokNew As Boolean = RegGetValue("ToolPac", "Defaults", "LokNew", False)
                Dim FilNam As String = IIf(UseRel,
                                           GetRelativePath(ActEdt.FullName, ActFil),
                                           ActFil)
                Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using CadTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                    Dim CurSps As BlockTableRecord = CadTrn.GetObject(CurDwg.CurrentSpaceId, OpenMode.ForWrite)
                    Dim NewTbl As New Table
                    NewTbl.SetDatabaseDefaults(CurDwg)
                    ' The table joins the current space before it is filled; if no data is found,
                    ' the Return below leaves the transaction uncommitted, so the table is not
                    ' kept.
                    CurSps.AppendEntity(NewTbl)
                    CadTrn.AddNewlyCreatedDBObject(NewTbl, True)
                    Dim TblSty As TableStyle = CadTrn.GetObject(CurDwg.Tablestyle, OpenMode.ForRead)
                    Dim TblDat As System.Data.DataTable = ReadTable(ActFil, AreNam, AreLim)
                    If TblDat Is Nothing Then
                        EchoString(ActEdt, "DS> Sheet or Table Not Found !!!", True)
                        Return
                    End If
                    UpdateTblObject(NewTbl, TblSty, TblDat)
                    ' Summed row heights and column widths, as UpdateTblObject set them, give the
                    ' jig's preview rectangle.
                    Dim HgtTot As Double
                    For i As Integer = 0 To NewTbl.Rows.Count - 1
                        HgtTot += NewTbl.Rows(i).Height
                    Next
                    Dim WidTot As Double
                    For i As Integer = 0 To NewTbl.Columns.Count - 1
                        WidTot += NewTbl.Columns(i).Width
                    Next
                    Dim LnkJig As New LinkDropJig(WidTot, HgtTot)
                    Dim Result As PromptPointResult = LnkJig.StartJig()
                    If Result IsNot Nothing Then
                        NewTbl.Position = Result.Value
                        ' Tables store only the sheet or table name; the limits field is left
                        ' empty.
                        Dim TblRec As New XDataRecord With {
                                    .AppNam = RegNam,
                                    .AppVer = "1.0",
                                    .ObjTyp = "TBL",
                                    .FilNam = FilNam,
                                    .AreNam = AreNam,
                                    .AreLim = "",
                                    .FilTim = FileTime(ActFil),
                                    .ObjLok = IIf(LokNew, "Y", "N")}
                        XDataCheck(CurDwg, CadTrn)
                        XDataStore(NewTbl, TblRec)
                        CadTrn.Commit()
                    End If
                End Using
            End If
        End Using

    End Sub

#End Region

    ''' <summary>
    ''' Opens the source file of a picked linked entity in its associated program. It first checks
    ''' that the entity carries XData under RegNam and that the file's extension is one of the
    ''' listed formats.
    ''' </summary>
    Public Sub RunApplication()

        Dim CadEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim PmtEnt As PromptEntityOptions = New PromptEntityOptions("" & vbCrLf & "DS> Select Linked Object")
        PmtEnt.SetRejectMessage("DS> Selection Failed !!!")
        PmtEnt.AllowNone = False
        PmtEnt.AllowObjectOnLockedLayer = True
        Dim ResEnt As PromptEntityResult = CadEdt.GetEntity(PmtEnt)
        If ResEnt.Status = PromptStatus.OK Then
            Dim CadDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using CadTrn As Transaction = CadDwg.TransactionManager.StartTransaction
                ' The last argument opens entities on locked layers too, matching
                ' AllowObjectOnLockedLayer.
                Dim CadEnt As Entity = CadTrn.GetObject(ResEnt.ObjectId, OpenMode.ForRead, False, True)
                Dim RegFnd As Boolean = False
                If CadEnt.XData IsNot Nothing Then
                    Dim DatBuf As ResultBufferEnumerator = CadEnt.XData.GetEnumerator
                    Dim TmpVal As TypedValue
                    Do While DatBuf.MoveNext
                        TmpVal = DatBuf.Current
                        ' Group code 1001 marks the start of each application's XData, so only
                        ' those entries are compared with RegNam.
                        If TmpVal.TypeCode = 1001 Then
                            If TmpVal.Value.ToString.ToUpper = RegNam Then
                                RegFnd = True
                                Exit Do
                            End If
                        End If
                    Loop
                End If
                If RegFnd Then
                    Dim DatRec As XDataRecord = XDataFetch(CadEnt)
                    Dim FilNam As String = DatRec.FilNam
                    ' A stored relative name is resolved against the drawing's full name before
                    ' use.
                    If IsRelativeName(FilNam) Then
                        FilNam = GetRelativeRev(ActEdt.FullName, FilNam)
                    End If
                    If IsSourceFormat(FilNam) Then
                        ' Opens the file with the program Windows associates with its extension.
                        ' Mono 6.8 finds the desktop's opener (xdg-open) for a document but never starts it,
                        ' so on Unix what Mono can't start goes to xdg-open by name.
                        Try
                            System.Diagnostics.Process.Start(FilNam)
                        Catch ex As System.ComponentModel.Win32Exception When Environment.OSVersion.Platform = PlatformID.Unix
                            System.Diagnostics.Process.Start("xdg-open", """" & FilNam & """")
                        End Try
                    Else
                        EchoString(ActEdt, "DS> Linked Source Is Not A Supported File Type !!!", True)
                    End If
                Else
                    EchoString(ActEdt, "DS> Object Does Not Contain Link2CAD XData !!!", True)
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Refreshes each entity in OidCol whose source file is newer than its stored stamp and returns
    ''' how many were refreshed; LstItm controls the per-item messages. Every entity passed must
    ''' carry this application's XData, since XDataFetch reads it by position.
    ''' </summary>
    Public Function UpdateLinked(ByVal OidCol As ObjectIdCollection, Optional ByVal LstItm As Boolean = True) As Integer

        Dim UpdCnt As Integer = 0

        If OidCol.Count > 0 Then
            Dim CmnCol As New ObjectIdCollection
            Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
            ' All updates share one transaction committed after the loop, so an exception on any
            ' entity leaves none of the changes committed.
            Using CadTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                ProgressInit(ActEdt, "Evaluating Objects:", OidCol.Count)
                For Each TmpOid As ObjectId In OidCol
                    Dim CadEnt As Entity = CadTrn.GetObject(TmpOid, OpenMode.ForRead, False, True)
                    Dim DatRec As XDataRecord = XDataFetch(CadEnt)
                    ' Only "N" counts as unlocked; "Y" or any other value is skipped, though the
                    ' progress bar still advances.
                    If DatRec.ObjLok = "N" Then
                        Dim FilNam As String = DatRec.FilNam
                        If IsRelativeName(FilNam) Then
                            FilNam = GetRelativeRev(ActEdt.FullName, FilNam)
                        End If
                        If File.Exists(FilNam) Then
                            Dim CurTim As String = FileTime(FilNam)
                            ' Stored and current stamps are compared in whole minutes: e.g. 10:15
                            ' stored and 10:17 current gives 2, so the entity is refreshed; an
                            ' equal or older stamp gives 0 or less and is skipped.
                            If DateDiff("n", DatRec.FilTim, CurTim) > 0 Then
                                ' The entity was opened for read, and it must be upgraded before
                                ' its contents or XData change.
                                CadEnt.UpgradeOpen()
                                If LstItm Then EchoString(ActEdt, "DS> Link2CAD Updating [" & FilNam & "] ...", False)
                                Select Case DatRec.ObjTyp
                                    Case "DOC"
                                        Dim CadMtx As MText = CadEnt
                                        UpdateDocObject(CadMtx, FilNam)
                                    Case "SPR"
                                        Dim SclDat As TableData = ReadSpreadsheet(FilNam, DatRec.AreNam)
                                        ' An empty range leaves the old block contents untouched,
                                        ' yet the stamp and XData below are still rewritten.
                                        If SclDat.CelLst.Count > 0 Then
                                            Dim BlkRef As BlockReference = CadEnt
                                            Dim BlkRec As BlockTableRecord = CadTrn.GetObject(BlkRef.BlockTableRecord, OpenMode.ForWrite)
                                            ' Every entity in the block definition is erased and
                                            ' then redrawn, so each reference to this block shows
                                            ' the new contents.
                                            For Each EntOid As ObjectId In BlkRec
                                                Dim TmpEnt As Entity = CadTrn.GetObject(EntOid, OpenMode.ForWrite, True, True)
                                                TmpEnt.Erase()
                                            Next
                                            UpdateSprObject(CurDwg, CadTrn, BlkRec, SclDat)
                                        End If
                                    Case "TBL"
                                        Dim CadTbl As Table = CadEnt
                                        Dim SclDat As System.Data.DataTable = ReadTable(FilNam, DatRec.AreNam, DatRec.AreLim)
                                        Dim TblStl As TableStyle = CadTrn.GetObject(CadTbl.TableStyle, OpenMode.ForRead)
                                        UpdateTblObject(CadTbl, TblStl, SclDat)
                                        CmnCol.Add(CadTbl.ObjectId)
                                End Select
                                ' The stamp is re-read after the rebuild and written back with the
                                ' rest of the record, so the next run compares against this file
                                ' time.
                                DatRec.FilTim = FileTime(FilNam)
                                XDataStore(CadEnt, DatRec)
                                UpdCnt += 1
                                If LstItm Then EchoString(ActEdt, "DS> Link2CAD Updating [" & FilNam & "] ... Done.", True)
                            End If
                        End If
                    End If
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                CadTrn.Commit()
            End Using
        End If

        Return UpdCnt

    End Function

#Region "Update Objects"

    ''' <summary>
    ''' Replaces the MText contents from the file, chosen by extension. DOCX and ODT go through
    ''' ZipDocRead, RTF loads into a RichTextBox whose RTF is handed to SetContentsRtf, and TXT is
    ''' raw text; any other extension leaves the contents unchanged.
    ''' </summary>
    Public Sub UpdateDocObject(ByRef MtxObj As MText, ByVal FilNam As String)

        Select Case IO.Path.GetExtension(FilNam).ToUpper
            Case ".DOCX", ".ODT"
                ' Dispose in Finally releases the reader even if reading fails.
                Dim ZipDoc As New ZipDocRead(FilNam)
                Try
                    MtxObj.Contents = ZipDoc.GetMtextStr("")
                Finally
                    ZipDoc.Dispose()
                End Try
            Case ".RTF"
                Using TxtBox As New RichTextBox
                    TxtBox.LoadFile(FilNam)
                    MtxObj.SetContentsRtf(TxtBox.Rtf)
                End Using
            Case ".TXT"
                MtxObj.Contents = IO.File.ReadAllText(FilNam)
        End Select

    End Sub

    ''' <summary>
    ''' Draws a TableData grid as solids, polylines and MText in BlkRec, with the origin at its
    ''' top-left corner: columns grow along +X and rows downward along -Y. It does not clear BlkRec,
    ''' which is why UpdateLinked erases the old contents first.
    ''' </summary>
    Public Sub UpdateSprObject(ByRef DatBas As Database,
                               ByRef TrnAct As Transaction,
                               ByVal BlkRec As BlockTableRecord,
                               ByVal TblDat As TableData)

        ' Ipm turns a border weight into a polyline width; e.g. weight 2 gives about 0.0278.
        Const Ipm As Double = 0.0138888889
        ' TxtScl turns font size into text height (size 10 gives 0.095), and TxtOfs is the inset
        ' of text from the cell edges.
        Dim TxtScl As Double = 0.0095
        Dim TxtOfs As Double = 0.035

        ' Entities are collected first and appended at the end in a fixed order: all fills, then
        ' borders, then text, so fills lie beneath borders and text in the default draw order.
        Dim SldLst As New List(Of Solid)
        Dim BrdLst As New List(Of Polyline)
        Dim MtxLst As New List(Of MText)

        Dim RowTop As Double = 0

        For RowNdx As Integer = 1 To TblDat.RowHgt.Count
            Dim ColLft As Double = 0
            For ColNdx As Integer = 1 To TblDat.ColWid.Count

                If Debugger.IsAttached Then EchoString(ActEdt, "R:" & RowNdx.ToString & "  C:" & ColNdx.ToString, True)

                ' Each grid position scans the whole cell list for a cell anchored there;
                ' positions covered by another cell's span have no entry and draw nothing of their
                ' own.
                For Each CelRec As CellData In TblDat.CelLst
                    If CelRec.RowPos = RowNdx AndAlso CelRec.ColPos = ColNdx Then
                        Dim CelWid As Double = 0
                        ' Spans add consecutive widths from the anchor: ColNdx 3 with ColSpn 2
                        ' sums ColWid(2) and ColWid(3), the 0-based entries of columns 3 and 4;
                        ' heights add the same way.
                        For i As Integer = 1 To CelRec.ColSpn
                            CelWid += TblDat.ColWid(ColNdx + i - 2)
                        Next
                        Dim CelHgt As Double = 0
                        For i As Integer = 1 To CelRec.RowSpn
                            CelHgt += TblDat.RowHgt(RowNdx + i - 2)
                        Next
                        'Fill Contents
                        If CelRec.FilCol <> 16777215 Then
                            Dim StrPt As Point3d = New Point3d(ColLft, RowTop - CelHgt, 0)
                            Dim EndPt As Point3d = New Point3d(ColLft, RowTop, 0)
                            Dim NxtPt As Point3d = New Point3d(ColLft + CelWid, RowTop - CelHgt, 0)
                            Dim FnlPt As Point3d = New Point3d(ColLft + CelWid, RowTop, 0)
                            ' Vertices go bottom-left, top-left, bottom-right, top-right; a Solid
                            ' joins its third and fourth points crosswise, so this order fills the
                            ' rectangle rather than a bow-tie.
                            Dim NewSld As New Solid(StrPt, EndPt, NxtPt, FnlPt)
                            NewSld.SetDatabaseDefaults(DatBas)
                            NewSld.LayerId = DatBas.LayerZero
                            NewSld.Color = Value2Color(CelRec.FilCol)
                            SldLst.Add(NewSld)
                        End If
                        'Border Contents
                        If CelRec.BrdCol IsNot Nothing Then
                            For Each BrdRec As Border In CelRec.BrdCol
                                ' Four vertices are reserved for a full box, two for a single
                                ' side.
                                Dim NewLin As New Polyline(IIf(BrdRec.BrdTyp = "A", 4, 2))
                                NewLin.SetDatabaseDefaults(DatBas)
                                Select Case BrdRec.BrdTyp
                                    Case "A"
                                        NewLin.AddVertexAt(0, New Point2d(ColLft, RowTop - CelHgt), 0, 0, 0)
                                        NewLin.AddVertexAt(1, New Point2d(ColLft, RowTop), 0, 0, 0)
                                        NewLin.AddVertexAt(2, New Point2d(ColLft + CelWid, RowTop), 0, 0, 0)
                                        NewLin.AddVertexAt(3, New Point2d(ColLft + CelWid, RowTop - CelHgt), 0, 0, 0)
                                        NewLin.Closed = True
                                    Case "T"
                                        NewLin.AddVertexAt(0, New Point2d(ColLft, RowTop), 0, 0, 0)
                                        NewLin.AddVertexAt(1, New Point2d(ColLft + CelWid, RowTop), 0, 0, 0)
                                    Case "B"
                                        NewLin.AddVertexAt(0, New Point2d(ColLft, RowTop - CelHgt), 0, 0, 0)
                                        NewLin.AddVertexAt(1, New Point2d(ColLft + CelWid, RowTop - CelHgt), 0, 0, 0)
                                    Case "L"
                                        NewLin.AddVertexAt(0, New Point2d(ColLft, RowTop - CelHgt), 0, 0, 0)
                                        NewLin.AddVertexAt(1, New Point2d(ColLft, RowTop), 0, 0, 0)
                                    Case "R"
                                        NewLin.AddVertexAt(0, New Point2d(ColLft + CelWid, RowTop), 0, 0, 0)
                                        NewLin.AddVertexAt(1, New Point2d(ColLft + CelWid, RowTop - CelHgt), 0, 0, 0)
                                End Select
                                NewLin.ConstantWidth = BrdRec.BrdWgt * Ipm
                                NewLin.Color = Value2Color(BrdRec.BrdCol)
                                BrdLst.Add(NewLin)
                            Next
                        End If
                        'Cell Contents
                        If CelRec.TxtStr.Length > 0 Then
                            Dim TxtLft As Double
                            Dim TxtTop As Double
                            Select Case CelRec.TxtAli
                                Case 1
                                    TxtLft = TxtOfs
                                    TxtTop = TxtOfs
                                Case 2
                                    TxtLft = CelWid * 0.5
                                    TxtTop = TxtOfs
                                Case 3
                                    TxtLft = CelWid - TxtOfs
                                    TxtTop = TxtOfs
                                Case 4
                                    TxtLft = TxtOfs
                                    TxtTop = CelHgt * 0.5
                                Case 5
                                    TxtLft = CelWid * 0.5
                                    TxtTop = CelHgt * 0.5
                                Case 6
                                    TxtLft = CelWid - TxtOfs
                                    TxtTop = CelHgt * 0.5
                                Case 7
                                    TxtLft = TxtOfs
                                    TxtTop = CelHgt - TxtOfs
                                Case 8
                                    TxtLft = CelWid * 0.5
                                    TxtTop = CelHgt - TxtOfs
                                Case 9
                                    TxtLft = CelWid - TxtOfs
                                    TxtTop = CelHgt - TxtOfs
                            End Select
                            ' Inline font code made of a backslash, f, the font name, |b and 0 or
                            ' 1, |i and 0 or 1, and a semicolon; e.g. bold upright Arial gives
                            ' \fArial|b1|i0; ahead of the text.
                            Dim CelTxt As String = "\" &
                                String.Concat("f" & CelRec.FntNam, "|b") &
                                IIf(CelRec.FntBld, 1, 0) & "|i" & IIf(CelRec.FntIta, 1, 0) & ";"
                            Dim NewMtx As New MText
                            NewMtx.SetDatabaseDefaults(DatBas)
                            NewMtx.Location = New Point3d(ColLft + TxtLft, RowTop - TxtTop, 0)
                            ' TxtAli maps onto AttachmentPoint (1 TopLeft through 9 BottomRight),
                            ' so the point computed above becomes the text's matching anchor.
                            NewMtx.Attachment = CelRec.TxtAli
                            NewMtx.TextHeight = CelRec.FntSiz * TxtScl
                            NewMtx.Width = CelWid
                            NewMtx.Contents = CelTxt & CelRec.TxtStr
                            NewMtx.LayerId = DatBas.LayerZero
                            NewMtx.Color = Value2Color(CelRec.FntCol)
                            MtxLst.Add(NewMtx)
                        End If
                    End If
                Next
                ' The left edge advances by one column width per grid step regardless of spans,
                ' keeping the grid aligned; RowTop likewise moves down one row height per row.
                ColLft += TblDat.ColWid(ColNdx - 1)
            Next
            RowTop -= TblDat.RowHgt(RowNdx - 1)
        Next

        For Each SldObj As Solid In SldLst
            BlkRec.AppendEntity(SldObj)
            TrnAct.AddNewlyCreatedDBObject(SldObj, True)
            SldObj.Dispose()
        Next

        For Each BrdObj As Polyline In BrdLst
            BlkRec.AppendEntity(BrdObj)
            TrnAct.AddNewlyCreatedDBObject(BrdObj, True)
            BrdObj.Dispose()
        Next

        For Each MtxObj As MText In MtxLst
            BlkRec.AppendEntity(MtxObj)
            TrnAct.AddNewlyCreatedDBObject(MtxObj, True)
            MtxObj.Dispose()
        Next

    End Sub

    ''' <summary>
    ''' Fills a Table from a DataTable and serves both AddTable and UpdateLinked. It measures each
    ''' column in characters and makes the table's row and column counts match the data plus any
    ''' title and header rows the style shows. It then sizes the rows and columns and writes the
    ''' title, headers and cells.
    ''' </summary>
    Public Sub UpdateTblObject(ByVal TblObj As Table,
                               ByVal StyRec As TableStyle,
                               ByVal DatTbl As System.Data.DataTable)

        Dim ColWid As New List(Of Integer)
        Dim DblPrc As Integer = Application.GetSystemVariable("LUPREC")
        ' A column's width in characters is the longest of its header name, when headers show, and
        ' each value, with decimals first reformatted to LUPREC places; e.g. header Qty and value
        ' 12.5 at LUPREC 2 give 12.50, so 5 characters.
        For i As Integer = 0 To DatTbl.Columns.Count - 1
            Dim ColChr As Integer = 0
            If Not StyRec.IsHeaderSuppressed Then
                ColChr = DatTbl.Columns(i).ColumnName.Length
            End If
            For j As Integer = 0 To DatTbl.Rows.Count - 1
                Dim ColVal As String = DatTbl.Rows(j)(i)
                If IsNumeric(ColVal) AndAlso ColVal.Contains(".") Then
                    Dim DblVal As Double = ColVal
                    ColVal = DblVal.ToString("n" & DblPrc.ToString)
                End If
                ColChr = Max(ColChr, ColVal.Length)
            Next
            ColWid.Add(ColChr)
        Next

        Dim ColRow As Integer = 0
        Dim TtlRow As Integer = DatTbl.Rows.Count
        Dim TtlCol As Integer = DatTbl.Columns.Count
        ' Every row gets this height, the data text height plus three vertical margins; e.g. 0.18
        ' + 3 x 0.06 = 0.36.
        Dim ColWdt As Double = StyRec.TextHeight(RowType.DataRow) + StyRec.VerticalCellMargin * 3

        ' ColRow ends as the index of the first data row and TtlRow as the rows needed; e.g. 5
        ' data rows with both title and header shown give ColRow 2 and TtlRow 7.
        If Not StyRec.IsTitleSuppressed Then
            TtlRow += 1
            ColRow += 1
        End If

        If Not StyRec.IsHeaderSuppressed Then
            TtlRow += 1
            ColRow += 1
        End If

        Dim TblRow As Integer = TblObj.Rows.Count
        Dim TblCol As Integer = TblObj.Columns.Count
        Dim DifRow As Integer = TblRow - TtlRow
        ' With too few rows the shortfall is inserted before the last row; with too many, rows are
        ' deleted starting at row 1, just below the title row.
        If DifRow < 0 Then
            TblObj.InsertRows(TblRow - 1, ColWdt, Abs(DifRow))
            TblRow += Abs(DifRow)
        ElseIf DifRow > 0 Then
            TblObj.DeleteRows(1, Abs(DifRow))
            TblRow -= Abs(DifRow)
        End If

        Dim DifCol As Integer = TblCol - TtlCol
        ' Columns are inserted with width 1.0 before the last one, or removed from the end; their
        ' widths are set below anyway.
        If DifCol < 0 Then
            TblObj.InsertColumns(TblCol - 1, 1.0, Abs(DifCol))
            TblCol += Abs(DifCol)
        ElseIf DifCol > 0 Then
            TblObj.DeleteColumns(TblCol - Abs(DifCol), Abs(DifCol))
            TblCol -= Abs(DifCol)
        End If

        If Not StyRec.IsTitleSuppressed Then
            TblObj.Cells(0, 0).TextString = DatTbl.TableName
        End If

        For i As Integer = 0 To TblObj.Columns.Count - 1
            ' Width is characters plus one, times the data text height; e.g. 5 characters at 0.18
            ' give 1.08.
            TblObj.Columns(i).Width = (ColWid(i) + 1) * StyRec.TextHeight(RowType.DataRow)
            If Not StyRec.IsHeaderSuppressed Then
                TblObj.Cells(ColRow - 1, i).TextString = DatTbl.Columns(i).ColumnName
            End If
        Next

        For k As Integer = 0 To TblRow - 1
            TblObj.Rows(k).Height = ColWdt
        Next

        ' Table row j takes data row j - ColRow. Values containing a decimal point become
        ' distance-typed doubles with format %lu2%pt1, other numbers become integers, and
        ' non-numeric text is written as is.
        For j As Integer = ColRow To TtlRow - 1
            For i As Integer = 0 To TtlCol - 1
                Dim TmpStr As String = DatTbl.Rows(j - ColRow)(i)
                If IsNumeric(TmpStr) Then
                    If TmpStr.Contains(".") Then
                        TblObj.Cells(j, i).DataType = New DataTypeParameter(DataType.Double, UnitType.Distance)
                        TblObj.Cells(j, i).Value = CDbl(TmpStr)
                        TblObj.Cells(j, i).DataFormat = "%lu2%pt1"
                    Else
                        TblObj.Cells(j, i).Value = CInt(TmpStr)
                    End If
                Else
                    TblObj.Cells(j, i).TextString = TmpStr
                End If
            Next
        Next

        ' Grid visibility is set on the style object itself, so it must be opened for write first.
        StyRec.UpgradeOpen()
        StyRec.SetGridVisibility(True, CellBorderType.All, RowType.DataRow)
        ' Recomputing and regenerating the layout rebuild the table's graphics from the new sizes
        ' and contents.
        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()

    End Sub

#End Region

    ''' <summary>
    ''' Accepts a file when its upper-cased extension closes one of the format strings; e.g.
    ''' report.ods gives .ODS, which ends "(*.ODS)". A name without an extension is rejected.
    ''' </summary>
    Private Function IsSourceFormat(ByVal FilNam As String) As Boolean

        Dim FilExt As String = IO.Path.GetExtension(FilNam).ToUpper
        If FilExt.Length = 0 Then Return False
        For Each FmtLst As List(Of String) In {DocFmtList(), SprFmtList(), TblFmtList()}
            For Each FmtStr As String In FmtLst
                If FmtStr.ToUpper.EndsWith("(*" & FilExt & ")") Then Return True
            Next
        Next
        Return False

    End Function

    ''' <summary>
    ''' Entries have the form description (*.ext); IsSourceFormat relies on that closing pattern,
    ''' and ExtFilters builds the open dialog's filter from this list.
    ''' </summary>
    Public Function DocFmtList() As List(Of String)

        Dim FilFmt = New List(Of String)
        FilFmt.Add("Ascii Text Files (*.txt)")
        FilFmt.Add("OpenDocument Text (*.odt)")
        FilFmt.Add("Rich Text Files (*.rtf)")
        FilFmt.Add("Word Document (*.docx)")
        FilFmt.Sort()
        DocFmtList = FilFmt

    End Function

    Public Function SprFmtList() As List(Of String)

        Dim FilFmt = New List(Of String)
        FilFmt.Add("Microsoft Excel Spreadsheet (*.xlsx)")
        FilFmt.Add("OpenDocument Spreadsheet (*.ods)")
        FilFmt.Sort()
        SprFmtList = FilFmt

    End Function

    ''' <summary>
    ''' Table sources add CSV and XML to the two spreadsheet types; xlsx and ods also appear in
    ''' SprFmtList, which IsSourceFormat handles by returning at the first match.
    ''' </summary>
    Public Function TblFmtList() As List(Of String)

        Dim FilFmt = New List(Of String)
        FilFmt.Add("Comma Separated Values (*.csv)")
        FilFmt.Add("Microsoft Excel Spreadsheet (*.xlsx)")
        FilFmt.Add("OpenDocument Spreadsheet (*.ods)")
        FilFmt.Add("Extensible Markup Language (*.xml)")
        FilFmt.Sort()
        TblFmtList = FilFmt

    End Function

    ''' <summary>
    ''' Only ODS and XLSX are read, through ZipSprRead.GetRangeCells for the named range; any other
    ''' extension returns a TableData whose lists were never set.
    ''' </summary>
    Public Function ReadSpreadsheet(ByVal FilNam As String, ByVal RngNam As String) As TableData

        Dim RngRec As New TableData

        Select Case IO.Path.GetExtension(FilNam).ToUpper
            Case ".ODS", ".XLSX"
                Dim ZipSpr As New ZipSprRead(FilNam)
                Try
                    RngRec = ZipSpr.GetRangeCells(RngNam)
                Finally
                    ZipSpr.Dispose()
                End Try
        End Select

        Return RngRec

    End Function

    ''' <summary>
    ''' Returns Nothing when the extension is not handled or the named sheet or table is absent;
    ''' AddTable relies on that Nothing to report a missing source.
    ''' </summary>
    Public Function ReadTable(ByVal FilNam As String,
                              ByVal AreNam As String,
                              ByVal AreLim As String) As System.Data.DataTable

        Dim TmpDtb As System.Data.DataTable = Nothing

        Select Case IO.Path.GetExtension(FilNam).ToUpper
            Case ".CSV"
                TmpDtb = New System.Data.DataTable
                Using TxtPsr As New FileIO.TextFieldParser(FilNam)
                    TxtPsr.TextFieldType = FileIO.FieldType.Delimited
                    TxtPsr.SetDelimiters(",")
                    TxtPsr.HasFieldsEnclosedInQuotes = True
                    TxtPsr.TrimWhiteSpace = True
                    While Not TxtPsr.EndOfData
                        Dim NxtLin As String() = TxtPsr.ReadFields()
                        ' LineNumber already points at the next line, so it reads 2 right after
                        ' the first record: that record becomes the column names, all typed
                        ' String. A repeated header name makes Columns.Add throw.
                        If TxtPsr.LineNumber = 2 Then
                            For Each CmpNam As String In NxtLin
                                TmpDtb.Columns.Add(CmpNam, GetType(String))
                            Next
                        Else
                            Dim NewRow As DataRow = TmpDtb.NewRow
                            For i As Integer = 0 To TmpDtb.Columns.Count - 1
                                ' A row short of the header's fields leaves the rest empty; extra
                                ' fields are dropped.
                                NewRow(i) = If(i < NxtLin.Length, NxtLin(i), String.Empty)
                            Next
                            TmpDtb.Rows.Add(NewRow)
                        End If
                    End While
                    TxtPsr.Close()
                End Using
            Case ".ODS", ".XLSX"
                Dim ZipSpr As New ZipSprRead(FilNam)
                Try
                    Dim CelDst As DataSet = ZipSpr.GetDataSet()
                    ' The sheet is looked up by AreNam in the workbook's DataSet; a missing name
                    ' yields Nothing.
                    TmpDtb = CelDst.Tables(AreNam)
                Finally
                    ZipSpr.Dispose()
                End Try
            Case ".XML"
                Dim TmpDst As New DataSet()
                Dim TmpFil As String = FilNam
                ' A schema with the same base name and an .xsd extension, when present, sets the
                ' column names and types before the data is read.
                Dim TmpFlx As String = IO.Path.ChangeExtension(TmpFil, ".xsd")
                If IO.File.Exists(TmpFlx) Then
                    TmpDst.ReadXmlSchema(TmpFlx)
                End If
                Dim XmlSet As New System.Xml.XmlReaderSettings
                ' DTDs are ignored and no resolver is set, so external entities and references in
                ' the file are not fetched.
                XmlSet.DtdProcessing = System.Xml.DtdProcessing.Ignore
                XmlSet.XmlResolver = Nothing
                Using XmlRdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(TmpFil, XmlSet)
                    TmpDst.ReadXml(XmlRdr)
                End Using
                If TmpDst.Tables.Count > 0 Then
                    TmpDtb = TmpDst.Tables(AreNam)
                End If
        End Select

        Return TmpDtb

    End Function

#Region "Selection Sets"

    ''' <summary>
    ''' Prompts for one entity and returns its id only if its XData includes RegNam, compared
    ''' without case; otherwise, or on cancel, it returns ObjectId.Null. The transaction only reads
    ''' and is never committed.
    ''' </summary>
    Public Function ObtainObject() As ObjectId

        Dim PmtRes As ObjectId = ObjectId.Null
        Dim CadEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Dim PmtEnt As PromptEntityOptions = New PromptEntityOptions("" & vbCrLf & "DS> Select Object:")
        PmtEnt.AllowNone = False
        PmtEnt.AllowObjectOnLockedLayer = True
        Dim EntRes As PromptEntityResult = CadEdt.GetEntity(PmtEnt)
        If EntRes.Status = PromptStatus.OK Then
            Dim CurDwg As Database = Application.DocumentManager.MdiActiveDocument.Database
            Using CadTrn As Transaction = CurDwg.TransactionManager.StartTransaction
                Dim StcEnt As Entity = CadTrn.GetObject(EntRes.ObjectId, OpenMode.ForRead, False, True)
                If StcEnt.XData IsNot Nothing Then
                    Dim DatBuf As ResultBufferEnumerator = StcEnt.XData.GetEnumerator()
                    Dim TmpVal As TypedValue
                    While DatBuf.MoveNext()
                        TmpVal = DatBuf.Current
                        If TmpVal.TypeCode = 1001 Then
                            If TmpVal.Value.ToString.ToUpper = RegNam.ToUpper Then
                                PmtRes = EntRes.ObjectId
                                Exit While
                            End If
                        End If
                    End While
                End If
            End Using
        End If

        CadEdt.WriteMessage(vbCrLf)

        Return PmtRes

    End Function

    ''' <summary>
    ''' Builds a filter for any entity type carrying XData under RegNam; PmtRes True lets the user
    ''' pick, False takes the whole drawing. A cancelled or empty selection returns an empty
    ''' collection.
    ''' </summary>
    Public Function ObtainCollection(ByVal PmtRes As Boolean) As ObjectIdCollection

        Dim PmtObj As New ObjectIdCollection
        Dim PmtFil(1) As TypedValue
        PmtFil.SetValue(New TypedValue(DxfCode.Start, "*"), 0)
        PmtFil.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, RegNam), 1)
        Dim SelFil As New SelectionFilter(PmtFil)
        Dim CadEdt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim CmnSel As PromptSelectionResult = Nothing
        If PmtRes Then
            CmnSel = CadEdt.GetSelection(SelFil)
        Else
            CmnSel = CadEdt.SelectAll(SelFil)
        End If
        If CmnSel.Value IsNot Nothing Then
            PmtObj = New ObjectIdCollection(CmnSel.Value.GetObjectIds)
        End If

        Return PmtObj

    End Function

#End Region

    ''' <summary>
    ''' Adds RegNam to the drawing's RegApp table once; later calls find it and do nothing.
    ''' </summary>
    Public Sub XDataCheck(ByVal DatBas As Database, ByVal TrnAct As Transaction)

        Dim RegTab As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
        If Not RegTab.Has(RegNam) Then
            Dim NewApp As New RegAppTableRecord
            NewApp.Name = RegNam
            RegTab.Add(NewApp)
            TrnAct.AddNewlyCreatedDBObject(NewApp, True)
        End If

    End Sub

    ''' <summary>
    ''' Reads the eight values by position, in the order XDataStore writes them, starting with the
    ''' application name. The entity must have XData for RegNam with at least eight entries, or the
    ''' call throws.
    ''' </summary>
    Public Function XDataFetch(ByVal TmpEnt As Entity) As XDataRecord

        Dim GetRec As New XDataRecord
        Dim XdtAry As Array
        Dim XdtTyp As New TypedValue

        XdtAry = TmpEnt.GetXDataForApplication(RegNam).AsArray
        XdtTyp = CType(XdtAry(0), TypedValue)
        GetRec.AppNam = XdtTyp.Value
        XdtTyp = CType(XdtAry(1), TypedValue)
        GetRec.AppVer = XdtTyp.Value
        XdtTyp = CType(XdtAry(2), TypedValue)
        GetRec.ObjTyp = XdtTyp.Value
        XdtTyp = CType(XdtAry(3), TypedValue)
        GetRec.FilNam = XdtTyp.Value
        XdtTyp = CType(XdtAry(4), TypedValue)
        GetRec.AreNam = XdtTyp.Value
        XdtTyp = CType(XdtAry(5), TypedValue)
        GetRec.AreLim = XdtTyp.Value
        XdtTyp = CType(XdtAry(6), TypedValue)
        GetRec.FilTim = XdtTyp.Value
        XdtTyp = CType(XdtAry(7), TypedValue)
        GetRec.ObjLok = XdtTyp.Value

        Return GetRec

    End Function

    ''' <summary>
    ''' Writes the application name followed by seven ASCII strings; assigning XData replaces the
    ''' entity's data for that application, so a refresh overwrites the record rather than appending
    ''' to it.
    ''' </summary>
    Public Sub XDataStore(ByVal TmpEnt As Entity, ByVal DatRec As XDataRecord)

        Dim NewBuf As New ResultBuffer

        NewBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, DatRec.AppNam))
        NewBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AppVer))
        NewBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.ObjTyp))
        NewBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.FilNam))
        NewBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AreNam))
        NewBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AreLim))
        NewBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.FilTim))
        NewBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.ObjLok))

        TmpEnt.XData = NewBuf

    End Sub

End Module
