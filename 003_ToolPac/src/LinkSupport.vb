' Links drawing objects to external files: an MText takes the text of a document, a block
' definition is drawn from a spreadsheet range, and an AutoCAD Table is filled from CSV,
' spreadsheet or XML data. Each Add routine collects a file and a placement and builds the object
' inside one transaction. It then registers the application name with XDataCheck and writes an
' eight-value XDataRecord with XDataStore. UpdateLinked reads that record back through XDataFetch
' and compares the stored file time with the file's current time. When the file is newer, it
' rebuilds the object with the same Update routine that created it. The format lists feed both the
' file dialogs and IsLinkedFormat, and RegNam is the key used by the xdata lookups and the
' selection filter.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.VisualBasic.FileIO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports AcAp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Module LinkSupport
#Region "   Constants   "
    ''' <summary>
    ''' Application name that tags linked objects. RunApplication upper-cases the name it finds
    ''' before comparing it with this value, so the value must stay upper case for that match to
    ''' succeed.
    ''' </summary>
    Public RegNam As String = "DSTP_LINKED"
#End Region
#Region "   Variables   "
    Public PrcOid As ObjectId = ObjectId.Null
#End Region

#Region "   Data Structures"
#Region "   Document Table Access Structures"
    Public Structure ParData
        Dim FntNam As String
        Dim FntSiz As Double
        Dim FntCol As Long
        Dim FntBld As Boolean
        Dim FntIta As Boolean
        Dim TxtAli As Integer
        Dim TxtStr As String
    End Structure
    Public Structure DocData
        Dim ParLst As List(Of ParData)
    End Structure
#End Region
#Region "   Spreadsheet/Table Access Data Structures"
    ''' <summary>
    ''' One cell edge to draw. BrdTyp selects the shape in UpdateSprObject: "A" is a closed
    ''' rectangle, and "T", "B", "L" and "R" are single top, bottom, left and right lines. BrdWgt is
    ''' scaled into a polyline width.
    ''' </summary>
    Public Structure Border
        Dim BrdTyp As String
        Dim BrdCol As Long
        Dim BrdSty As String
        Dim BrdWgt As Double
    End Structure
    ''' <summary>
    ''' RowPos and ColPos are 1-based, because UpdateSprObject matches them against its 1-based row
    ''' and column loops. The spans count how many consecutive rows or columns the cell covers,
    ''' starting at its own.
    ''' </summary>
    Public Structure CellData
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
    ''' Read with 0-based indexes. The number of RowHgt and ColWid entries fixes how many row and
    ''' column positions UpdateSprObject walks, and each entry is added to the running drawing
    ''' offset.
    ''' </summary>
    Public Structure TableData
        Dim RowHgt As List(Of Double)
        Dim ColWid As List(Of Double)
        Dim CelLst As List(Of CellData)
    End Structure
#End Region
#Region "   Xdata Enhanced Extended Data Access Structure "
    ''' <summary>
    ''' The field order here matches the position order that XDataStore writes and XDataFetch reads
    ''' back, so a new field must be added at the same place in all three.
    ''' </summary>
    Public Structure XDataRecord
        Dim AppNam As String    ' Internal (Constant) Development Application Name ("DSTP_LINKED")
        Dim AppVer As String    ' Internal (Constant) Record Version
        Dim ObjTyp As String    ' Object Type Descriptor: DOC, SPR, TBL
        Dim FilNam As String    ' Fully Qualified Pathname
        Dim AreNam As String    ' Area or Sheet Name
        Dim AreLim As String    ' Area Limits
        Dim FilTim As String    ' Timestamp of the File as it existed Last Time the Object Data was Accessed
        Dim ObjLok As String    ' Lock/Unlock on Update -- "Y" = True(Locked); "N" = False(Not Locked) --- Treated as True by default
    End Structure
#End Region
#End Region

#Region "   Add Link Functions   "
    ''' <summary>
    ''' Asks for a document file and two points, then creates a top-left-attached MText whose width
    ''' and rotation come from the distance and angle between those points. The MText is filled from
    ''' the file and tagged as a "DOC" link.
    ''' </summary>
    Public Sub AddDocument()
        Using [OF] As New OpenFileDialog()
            [OF].Filter = ExtFilters(DocFmtList())
            If [OF].ShowDialog() = DialogResult.OK Then
                Dim FilNam As String = [OF].FileName

                Dim PtLrc As PointXYZ
                Dim PtRot As PointXYZ

                Dim UselPn As Boolean
                Dim ValRsp As Boolean
                Dim ValStr As String
                Dim IniNum As Integer

                ' The current ORTHOMODE is saved and orthogonal mode is forced on while the points
                ' are picked. The saved value is restored after the prompts whether or not they
                ' succeed.
                IniNum = CInt(AcAp.GetSystemVariable("ORTHOMODE"))
                AcAp.SetSystemVariable("ORTHOMODE", 1)

                ' UseRel decides whether the stored path is the one GetRelativePath makes against
                ' the drawing's name or the full path. LokNew decides whether the new link starts
                ' locked, which UpdateLinked then skips.
                UselPn = CType(RegGetValue("ToolPac", "Defaults", "UseRel", True), Boolean)
                ValRsp = CType(RegGetValue("ToolPac", "Defaults", "LokNew", False), Boolean)

                If (PmtGetPoint("DS> Upper Left Corner of Mtext: ", PtLrc, PtLrc, False, False)) Then
                    If (PmtGetPoint("DS> Second Point to determine Rotation & Width: ", PtLrc, PtRot, True, False)) Then
                        ' ValStr holds only the value written to xdata. FileTime and
                        ' UpdateDocObject below still use the full FilNam picked in the dialog.
                        ValStr = CStr(IIf(UselPn, GetRelativePath(FullName(ActEdt), FilNam), FilNam))
                        Dim ActDB As Database = AcAp.DocumentManager.MdiActiveDocument.Database
                        Using ActTrn As Transaction = ActDB.TransactionManager.StartTransaction
                            Dim ActBlk As BlockTableRecord = ActTrn.GetObject(ActDB.CurrentSpaceId, OpenMode.ForWrite)
                            Using ActMxt As New MText
                                ActMxt.SetDatabaseDefaults(ActDB)
                                ' The placeholder stays visible if UpdateDocObject does not
                                ' recognise the file's extension, because it changes the contents
                                ' only for DOCX, ODT, RTF and TXT.
                                ActMxt.Contents = "???"
                                ActMxt.Location = New Point3d(PtLrc.X, PtLrc.Y, PtLrc.Z)
                                ActMxt.Attachment = AttachmentPoint.TopLeft
                                ActMxt.Width = Distance(XYZ2P3D(PtLrc), XYZ2P3D(PtRot), False)
                                ActMxt.Rotation = AngleMath(XYZ2P3D(PtLrc), XYZ2P3D(PtRot))

                                ActBlk.AppendEntity(ActMxt)
                                ActTrn.AddNewlyCreatedDBObject(ActMxt, True)

                                ' The MText is filled only after it has been appended and added to
                                ' the transaction, so it already belongs to the active database
                                ' when its contents are set.
                                UpdateDocObject(ActMxt, FilNam)

                                Dim RcdDat As New XDataRecord

                                RcdDat.AppNam = RegNam      ' Internal (Constant) Development Application Name
                                RcdDat.AppVer = "1.0"       ' Internal (Constant) Record Version
                                RcdDat.ObjTyp = "DOC"       ' Object Type Descriptor: DOC, SPR, TBL
                                RcdDat.FilNam = ValStr      ' Fully Qualified Pathname
                                RcdDat.AreNam = ""          ' Area or Sheet Name
                                RcdDat.AreLim = ""          ' Area Limits
                                RcdDat.FilTim = FileTime(FilNam)    ' Timestamp of the File as it existed Last Time the Object Data was Accessed
                                RcdDat.ObjLok = CType(IIf(ValRsp, "Y", "N"), String)   ' Lock/Unlock on Update -- "Y" = True(Locked)

                                ' The application name must exist in the RegAppTable before XData
                                ' naming it can be attached, so this call has to come before
                                ' XDataStore.
                                XDataCheck(ActDB, ActTrn)
                                XDataStore(ActMxt, RcdDat)
                            End Using
                            ' Nothing is saved unless both points were given. Leaving the
                            ' transaction without Commit aborts it and drops the MText.
                            ActTrn.Commit()
                        End Using
                    End If
                End If

                AcAp.SetSystemVariable("ORTHOMODE", IniNum)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Shows the spreadsheet dialog, draws the chosen range into a new block definition, lets the
    ''' user place a scaled reference with a jig and tags that reference as an "SPR" link. The range
    ''' limits are stored, but only the range name is used for reading.
    ''' </summary>
    Public Sub AddSpreadsheet()
        Using SF As New SprMakeNew
            If (Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(SF) = DialogResult.OK) Then
                Dim FilNam As String = SF.ActFil.Text
                Dim RngNam As String = SF.AreNam.Text
                Dim RngLim As String = SF.AreLim.Text

                Dim UselPn As Boolean
                Dim LokNew As Boolean
                Dim ValStr As String
                Dim BlkNam As String
                Dim SclFac As Double
                Dim BlkTxt As TableData

                UselPn = CType(RegGetValue("ToolPac", "Defaults", "UseRel", True), Boolean)
                LokNew = CType(RegGetValue("ToolPac", "Defaults", "LokNew", False), Boolean)
                ValStr = CType(IIf(UselPn, GetRelativePath(FullName(ActEdt), FilNam), FilNam), String)
                ' Every insertion gets its own block definition, so later updates that redraw one
                ' definition touch only the references made by this call.
                BlkNam = "LINK2CAD_" & DateTimeKey(Nothing)
                ' Val returns 0 for text that does not begin with a number. A blank scale field
                ' therefore yields a zero preview size and zero scale factors.
                SclFac = Val(SF.SclFac.Text)

                ' The file is read before the transaction starts. The cells are drawn into the
                ' block before placement, so the jig can be sized from the block's real extents.
                BlkTxt = ReadSpreadsheet(FilNam, RngNam)

                Dim ActDB As Database = AcAp.DocumentManager.MdiActiveDocument.Database
                Using ActTrn As Transaction = ActDB.TransactionManager.StartTransaction()
                    Dim TmpOid As ObjectId = BlockAdd(ActDB, BlkNam)
                    Dim TmpBtr As BlockTableRecord = TmpOid.GetObject(OpenMode.ForWrite)

                    UpdateSprObject(ActDB, ActTrn, TmpBtr, BlkTxt)

                    Dim TmpExt As Extents3d = Extents(TmpBtr)
                    ' The preview size is the block's extents multiplied by the scale. For
                    ' example, extents 4 by 2 with SclFac 0.5 give a 2 by 1 rectangle.
                    Dim BlkJig As New LinkDropJig(TmpExt.Width * SclFac, TmpExt.Height * SclFac)
                    Dim BlkRes As PromptPointResult = BlkJig.StartJig()
                    ' If the jig returns Nothing, the transaction is never committed, so the block
                    ' definition made above is discarded along with everything else.
                    If (Not BlkRes Is Nothing) Then
                        Dim ActBtr As BlockTableRecord = ActTrn.GetObject(ActDB.CurrentSpaceId, OpenMode.ForWrite)
                        Using BrfRef As New BlockReference(BlkRes.Value, TmpBtr.ObjectId)
                            BrfRef.SetDatabaseDefaults(ActDB)
                            ' The same factor is used on all three axes so the drawn cells keep
                            ' their proportions.
                            BrfRef.ScaleFactors = New Scale3d(SclFac, SclFac, SclFac)
                            ActBtr.AppendEntity(BrfRef)
                            ActTrn.AddNewlyCreatedDBObject(BrfRef, True)

                            Dim SetDat As New XDataRecord
                            SetDat.AppNam = RegNam      ' Internal (Constant) Development Application Name
                            SetDat.AppVer = "1.0"       ' Internal (Constant) Record Version
                            SetDat.ObjTyp = "SPR"       ' Object Type Descriptor: DOC, SPR, TBL
                            SetDat.FilNam = ValStr      ' Fully Qualified Pathname
                            SetDat.AreNam = RngNam      ' Area or Sheet Name
                            SetDat.AreLim = RngLim      ' Area Limits
                            SetDat.FilTim = FileTime(FilNam)    ' Timestamp of the File as it existed Last Time the Object Data was Accessed
                            SetDat.ObjLok = CType(IIf(LokNew, "Y", "N"), String)   ' Lock/Unlock on Update -- "Y" = True(Locked); "N" = False(Not Locked)

                            XDataCheck(ActDB, ActTrn)
                            XDataStore(BrfRef, SetDat)
                        End Using
                        ActTrn.Commit()
                    End If
                End Using
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Shows the table dialog, creates an AutoCAD Table in the current space using the current
    ''' table style, fills it from the file and lets the user place it with a jig. The result is
    ''' tagged as a "TBL" link.
    ''' </summary>
    Public Sub AddTable()
        Using AcTb As New TblMakeNew
            If (Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(AcTb) = DialogResult.OK) Then
                Dim FilNam As String = AcTb.ActFil.Text
                Dim RngNam As String = AcTb.AreNam.Text
                Dim RngLim As String = AcTb.AreLim.Text

                Dim UselPn As Boolean
                Dim LokNew As Boolean
                Dim ValStr As String


                UselPn = CType(RegGetValue("ToolPac", "Defaults", "UseRel", True), Boolean)
                LokNew = CType(RegGetValue("ToolPac", "Defaults", "LokNew", False), Boolean)
                ValStr = CType(IIf(UselPn, GetRelativePath(FullName(ActEdt), FilNam), FilNam), String)

                Dim ActDB As Database = AcAp.DocumentManager.MdiActiveDocument.Database
                Using ActTrn As Transaction = ActDB.TransactionManager.StartTransaction()
                    Dim ActBtr As BlockTableRecord = ActTrn.GetObject(ActDB.CurrentSpaceId, OpenMode.ForWrite)

                    ' The table is appended before it is filled, so UpdateTblObject works on an
                    ' object that already belongs to the database.
                    Dim TmpTbl As New Table
                    TmpTbl.SetDatabaseDefaults(ActDB)
                    ActBtr.AppendEntity(TmpTbl)
                    ActTrn.AddNewlyCreatedDBObject(TmpTbl, True)

                    Dim TblSty As TableStyle = ActTrn.GetObject(ActDB.Tablestyle, OpenMode.ForRead)
                    Dim DatTbl As System.Data.DataTable = ReadTable(FilNam, RngNam, RngLim)
                    If (DatTbl Is Nothing) Then
                        EchoString(ActEdt, "DS> Sheet or Table Not Found !!!", True)
                        ' Returning inside the Using disposes the transaction without Commit,
                        ' which discards the empty table appended above.
                        Return
                    End If

                    UpdateTblObject(TmpTbl, TblSty, DatTbl)

                    ' The jig is sized from the filled table's geometric extents. This is why
                    ' UpdateTblObject must run before the size is taken.
                    Dim TblSiz As Double = TmpTbl.GeometricExtents.MaxPoint.X - TmpTbl.GeometricExtents.MinPoint.X
                    Dim TblHgh As Double = TmpTbl.GeometricExtents.MaxPoint.Y - TmpTbl.GeometricExtents.MinPoint.Y
                    Dim TblJig As LinkDropJig = New LinkDropJig(TblSiz, TblHgh)
                    Dim TblPos As PromptPointResult = TblJig.StartJig

                    ' A cancelled placement skips Commit, so neither the table nor its xdata is
                    ' kept.
                    If (Not TblPos Is Nothing) Then

                        TmpTbl.Position = TblPos.Value

                        Dim SetDat As New XDataRecord

                        SetDat.AppNam = RegNam      ' Internal (Constant) Development Application Name
                        SetDat.AppVer = "1.0"       ' Internal (Constant) Record Version
                        SetDat.ObjTyp = "TBL"       ' Object Type Descriptor: DOC, SPR, TBL
                        SetDat.FilNam = ValStr      ' Fully Qualified Pathname
                        SetDat.AreNam = RngNam      ' Area or Sheet Name
                        SetDat.AreLim = ""          ' Area Limits
                        SetDat.FilTim = FileTime(FilNam)    ' Timestamp of the File as it existed Last Time the Object Data was Accessed
                        SetDat.ObjLok = CType(IIf(LokNew, "Y", "N"), String)   ' Lock/Unlock on Update -- "Y" = True(Locked); "N" = False(Not Locked)

                        XDataCheck(ActDB, ActTrn)
                        XDataStore(TmpTbl, SetDat)

                        ActTrn.Commit()
                    End If

                End Using
            End If
        End Using
    End Sub
#End Region
#Region "   File Open Functions  "
    ''' <summary>
    ''' Opens the file behind a picked linked object. The object counts as linked only if one of its
    ''' 1001 xdata values, upper-cased, equals RegNam. A relative stored path is resolved against
    ''' the drawing before the extension is checked against the known formats.
    ''' </summary>
    Public Sub RunApplication()
        Dim SelEdt As Editor = AcAp.DocumentManager.MdiActiveDocument.Editor
        Dim PmtOpt As New PromptEntityOptions(vbCrLf & "DS> Select Linked Object")
        PmtOpt.SetRejectMessage("DS> Selection Failed !!!")
        PmtOpt.AllowNone = False
        ' Objects on locked layers can be picked, and the GetObject call below force-opens them
        ' for reading for the same reason.
        PmtOpt.AllowObjectOnLockedLayer = True
        Dim PmtRes As PromptEntityResult = SelEdt.GetEntity(PmtOpt)
        If (PmtRes.Status = PromptStatus.OK) Then

            Dim ActDB As Database = AcAp.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDB.TransactionManager.StartTransaction
                Dim ActEnt As Entity = ActTrn.GetObject(PmtRes.ObjectId, OpenMode.ForRead, False, True)

                ' The loop stops at the first matching application name. Without a match,
                ' XDataFetch is never called, which avoids reading a record the entity does not
                ' carry.
                Dim IsXdat As Boolean = False
                If Not (ActEnt.XData Is Nothing) Then
                    Dim ItrLst As ResultBufferEnumerator = ActEnt.XData.GetEnumerator()
                    Dim TmpVal As TypedValue
                    Do While ItrLst.MoveNext()
                        TmpVal = ItrLst.Current

                        If (TmpVal.TypeCode = 1001) Then
                            If (TmpVal.Value.ToString.ToUpper = RegNam) Then
                                IsXdat = True
                                Exit Do
                            End If
                        End If
                    Loop
                End If

                If (IsXdat) Then
                    Dim XdrRec As XDataRecord = XDataFetch(ActEnt)

                    Dim TkyStr As String = XdrRec.FilNam
                    ' The reverse of the GetRelativePath step used when the link was created. It
                    ' turns the stored name back into a path that Process.Start can use.
                    If (IsRelativeName(TkyStr)) Then TkyStr = GetRelativeRev(FullName(ActEdt), TkyStr)
                    If (IsLinkedFormat(TkyStr)) Then
                        ' The resolved path is handed to Process.Start only when its extension
                        ' appears in one of the three format lists.
                        System.Diagnostics.Process.Start(TkyStr)
                    Else
                        EchoString(ActEdt, "DS> Linked File Format Not Supported !!!", True)
                    End If
                Else
                    EchoString(ActEdt, "DS> Object Does Not Contain Link2CAD XData !!!", True)
                End If

            End Using


        End If
    End Sub
    ''' <summary>
    ''' Refreshes each linked object in OidCol whose file has changed and returns how many were
    ''' rebuilt. An empty collection returns 0 without starting a transaction. When LstItm is True,
    ''' a message is echoed before and after each update. All changes are committed together at the
    ''' end of the loop.
    ''' </summary>
    Public Function UpdateLinked(ByVal OidCol As ObjectIdCollection, Optional ByVal LstItm As Boolean = True) As Integer
        Dim ObjCnt As Integer = 0
        Dim CnfCol As ObjectIdCollection
        If (OidCol.Count > 0) Then
            CnfCol = New ObjectIdCollection

            Dim ActDB As Database = AcAp.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDB.TransactionManager.StartTransaction
                ProgressInit(ActEdt, "Evaluating Objects:", OidCol.Count)

                For Each SelOid As ObjectId In OidCol


                    Dim SelEnt As Entity = ActTrn.GetObject(SelOid, OpenMode.ForRead, False, True)
                    Dim XdrRec As XDataRecord = XDataFetch(SelEnt)
                    ' Only an ObjLok of exactly "N" allows an update. "Y", an empty string or any
                    ' other value leaves the object as it is.
                    If (XdrRec.ObjLok = "N") Then
                        Dim NamStr As String = XdrRec.FilNam
                        ' Objects whose file cannot be found after resolving the path are skipped
                        ' silently. They are neither counted nor given a new timestamp.
                        If (IsRelativeName(NamStr)) Then NamStr = GetRelativeRev(FullName(ActEdt), NamStr)
                        If (System.IO.File.Exists(NamStr)) Then

                            Dim FilTym As String = FileTime(NamStr)
                            ' DateDiff with "n" counts minute boundaries crossed from the stored
                            ' time to the current time. For example, 10:15:59 stored against
                            ' 10:16:01 now gives 1 and triggers an update, while any file time at
                            ' or before the stored one gives 0 or less and is skipped.
                            If (DateDiff("n", XdrRec.FilTim, FilTym) > 0) Then
                                ' The entity was opened for reading, so it has to be upgraded
                                ' before its contents or xdata can be changed.
                                SelEnt.UpgradeOpen()

                                If (LstItm) Then EchoString(ActEdt, "DS> Link2CAD Updating [" & NamStr & "] ...", False)
                                Select Case XdrRec.ObjTyp
                                    Case "DOC"
                                        UpdateDocObject(CType(SelEnt, MText), NamStr)
                                    Case "SPR"
                                        Dim BlkTxt As TableData = ReadSpreadsheet(NamStr, XdrRec.AreNam)
                                        ' The old drawing is erased only when the read returned
                                        ' cells, so a read that returns no cells keeps the
                                        ' previous graphics in place.
                                        If (BlkTxt.CelLst.Count > 0) Then
                                            Dim BrfRef As BlockReference = SelEnt
                                            Dim TmpBtr As BlockTableRecord = ActTrn.GetObject(BrfRef.BlockTableRecord, OpenMode.ForWrite)
                                            ' Every entity in the block definition is erased and
                                            ' then redrawn. Each reference to this definition
                                            ' shows the new cells without being touched itself.
                                            For Each TmpOid As ObjectId In TmpBtr
                                                Dim TmpEnt As Entity = ActTrn.GetObject(TmpOid, OpenMode.ForWrite, True, True)
                                                TmpEnt.Erase()
                                            Next
                                            UpdateSprObject(ActDB, ActTrn, TmpBtr, BlkTxt)
                                        End If
                                    Case "TBL"
                                        Dim ActTbl As Table = CType(SelEnt, Table)
                                        Dim DatTbl As System.Data.DataTable = ReadTable(NamStr, XdrRec.AreNam, XdrRec.AreLim)
                                        Dim TblSty As TableStyle = ActTrn.GetObject(ActTbl.TableStyle, OpenMode.ForRead)
                                        ' The table's own style is reused, so the style chosen at
                                        ' creation keeps driving text height, margins and which
                                        ' header rows exist.
                                        UpdateTblObject(ActTbl, TblSty, DatTbl)
                                        CnfCol.Add(ActTbl.ObjectId)
                                End Select

                                ' The stored time is replaced with the file's current time and the
                                ' record is rewritten. This stops the same file version from
                                ' triggering another update on the next run.
                                XdrRec.FilTim = FileTime(NamStr)
                                XDataStore(SelEnt, XdrRec)

                                ObjCnt += 1
                                If (LstItm) Then EchoString(ActEdt, "DS> Link2CAD Updating [" & NamStr & "] ... Done.", True)
                            End If
                        End If
                    End If

                    ' The progress counter advances for every selected object, including skipped
                    ' ones, so it reaches the count that ProgressInit was given.
                    ProgressBump(ActEdt)
                Next
                ProgressStop(ActEdt)
                ActTrn.Commit()
            End Using

        End If

        Return ObjCnt
    End Function

    ''' <summary>
    ''' Loads a document file into the MText by extension, ignoring case. DOCX and ODT go through
    ''' ZipDocRead, RTF is passed through as RTF markup, and TXT is copied as plain text. Any other
    ''' extension leaves the contents unchanged.
    ''' </summary>
    Public Sub UpdateDocObject(ByRef MtxObj As MText, ByVal FilNam As String)
        Dim FilExt As String = Path.GetExtension(FilNam).ToUpper

        If (FilExt = ".DOCX") OrElse (FilExt = ".ODT") Then
            Dim DocRed As New ZipDocRead(FilNam)
            Try
                ' The reader is disposed in Finally, so the file is released even if the
                ' conversion throws.
                MtxObj.Contents = DocRed.GetMtextStr("")
            Finally
                DocRed.Dispose()
            End Try
        ElseIf (FilExt = ".RTF") Then
            ' A RichTextBox is created only to load the file and hand its RTF to SetContentsRtf,
            ' which converts the markup into MText formatting.
            Using TmpRtb As New RichTextBox
                TmpRtb.LoadFile(FilNam)
                MtxObj.SetContentsRtf(TmpRtb.Rtf)
            End Using
        ElseIf (FilExt = ".TXT") Then
            MtxObj.Contents = File.ReadAllText(FilNam)
        End If
    End Sub

    ''' <summary>
    ''' Draws a TableData grid into BlkRec, starting at the origin and working rightward and
    ''' downward. Each listed cell produces an optional fill solid, its border polylines and an
    ''' optional MText, all sized to the cell's spanned width and height. The pieces are collected
    ''' first and then appended in groups, so fills come before borders and borders before text.
    ''' </summary>
    Public Sub UpdateSprObject(ByRef DatBas As Database, ByRef TrnAct As Transaction, ByVal BlkRec As BlockTableRecord, ByVal TblDat As TableData)
        ' Fixed factors. Border weights are multiplied by TtlWid and font sizes by TtpFct, and
        ' TtpMrg is the inset from a cell edge to its text. For example, font size 10 gives a text
        ' height of 0.095, and border weight 2 gives a width of about 0.0278.
        Dim TtlWid As Double = 0.0138888889
        Dim TtpFct As Double = 0.0095
        Dim TtpMrg As Double = 0.035

        Dim TtpTxt As New List(Of Solid)
        Dim TblBrd As New List(Of Polyline)
        Dim TblTxt As New List(Of MText)

        ' DwgRow is the top edge of the current row. It starts at 0 and only decreases, so the
        ' grid hangs below the block's origin.
        Dim DwgRow As Double = 0.0
        For RowIdx As Integer = 1 To TblDat.RowHgt.Count
            Dim DwgCol As Double = 0.0
            For ColIdx As Integer = 1 To TblDat.ColWid.Count

                If (Debugger.IsAttached) Then EchoString(ActEdt, "R:" & RowIdx.ToString & "  C:" & ColIdx.ToString, True)

                ' Every cell is checked against every grid position. A position with no matching
                ' cell draws nothing, which is how positions covered by another cell's span stay
                ' empty.
                For Each CelTxt As CellData In TblDat.CelLst
                    If (CelTxt.RowPos = RowIdx) AndAlso (CelTxt.ColPos = ColIdx) Then

                        ' The loops are 1-based and the lists are 0-based, which is why 2 is
                        ' subtracted. For example, a cell at column 2 spanning 2 adds ColWid(1)
                        ' and ColWid(2).
                        Dim TtlWth As Double = 0.0
                        For ColSpn As Integer = 1 To CelTxt.ColSpn
                            TtlWth += TblDat.ColWid(ColIdx + ColSpn - 2)
                        Next
                        Dim TtlHgh As Double = 0.0
                        For RowSpn As Integer = 1 To CelTxt.RowSpn
                            TtlHgh += TblDat.RowHgt(RowIdx + RowSpn - 2)
                        Next

                        ' A fill value of &HFFFFFF produces no solid. Any other value draws a
                        ' filled rectangle on layer 0.
                        If (CelTxt.FilCol <> &HFFFFFF) Then
                            ' Determine the Current Cell's Point 1 low left corner
                            Dim CurPt1 As New Point3d(DwgCol, DwgRow - TtlHgh, 0.0)
                            Dim CurPt2 As New Point3d(DwgCol, DwgRow, 0.0)
                            Dim CurPt3 As New Point3d(DwgCol + TtlWth, DwgRow - TtlHgh, 0.0)
                            Dim CurPt4 As New Point3d(DwgCol + TtlWth, DwgRow, 0.0)

                            ' A Solid joins its third and fourth points crosswise, so this order
                            ' (lower-left, upper-left, lower-right, upper-right) fills the
                            ' rectangle instead of drawing a bow-tie.
                            Dim TfgCel As New Solid(CurPt1, CurPt2, CurPt3, CurPt4)
                            TfgCel.SetDatabaseDefaults(DatBas)
                            TfgCel.LayerId = DatBas.LayerZero
                            TfgCel.Color = Value2Color(CelTxt.FilCol)
                            TtpTxt.Add(TfgCel)
                        End If

                        If (Not CelTxt.BrdCol Is Nothing) Then
                            For Each TysBrd As Border In CelTxt.BrdCol
                                ' The constructor argument only sets the expected vertex count: 4
                                ' for the closed "A" rectangle and 2 for the single edges. A
                                ' border type with no matching case stays without vertices.
                                Dim BrfBrd As New Polyline(CInt(IIf(TysBrd.BrdTyp = "A", 4, 2)))
                                BrfBrd.SetDatabaseDefaults(DatBas)
                                Select Case TysBrd.BrdTyp
                                    Case "A"
                                        BrfBrd.AddVertexAt(0, New Point2d(DwgCol, DwgRow - TtlHgh), 0.0, 0.0, 0.0)
                                        BrfBrd.AddVertexAt(1, New Point2d(DwgCol, DwgRow), 0.0, 0.0, 0.0)
                                        BrfBrd.AddVertexAt(2, New Point2d(DwgCol + TtlWth, DwgRow), 0.0, 0.0, 0.0)
                                        BrfBrd.AddVertexAt(3, New Point2d(DwgCol + TtlWth, DwgRow - TtlHgh), 0.0, 0.0, 0.0)
                                        BrfBrd.Closed = True
                                    Case "T"
                                        BrfBrd.AddVertexAt(0, New Point2d(DwgCol, DwgRow), 0.0, 0.0, 0.0)
                                        BrfBrd.AddVertexAt(1, New Point2d(DwgCol + TtlWth, DwgRow), 0.0, 0.0, 0.0)
                                    Case "B"
                                        BrfBrd.AddVertexAt(0, New Point2d(DwgCol, DwgRow - TtlHgh), 0.0, 0.0, 0.0)
                                        BrfBrd.AddVertexAt(1, New Point2d(DwgCol + TtlWth, DwgRow - TtlHgh), 0.0, 0.0, 0.0)
                                    Case "L"
                                        BrfBrd.AddVertexAt(0, New Point2d(DwgCol, DwgRow - TtlHgh), 0.0, 0.0, 0.0)
                                        BrfBrd.AddVertexAt(1, New Point2d(DwgCol, DwgRow), 0.0, 0.0, 0.0)
                                    Case "R"
                                        BrfBrd.AddVertexAt(0, New Point2d(DwgCol + TtlWth, DwgRow), 0.0, 0.0, 0.0)
                                        BrfBrd.AddVertexAt(1, New Point2d(DwgCol + TtlWth, DwgRow - TtlHgh), 0.0, 0.0, 0.0)
                                End Select
                                ' ConstantWidth is the polyline thickness in drawing units. It
                                ' does not change the border's position along the cell edge.
                                BrfBrd.ConstantWidth = TysBrd.BrdWgt * TtlWid
                                BrfBrd.Color = Value2Color(TysBrd.BrdCol)
                                TblBrd.Add(BrfBrd)
                            Next
                        End If

                        If (CelTxt.TxtStr.Length > 0) Then
                            Dim OfsX As Double
                            Dim OfsY As Double
                            ' The offset moves the insertion point from the cell's top-left corner
                            ' to the anchor that matches the alignment. For example, MiddleCenter
                            ' in a cell 2 wide and 0.5 high at the origin puts the text at (1,
                            ' -0.25). Values outside 1 to 9 leave both offsets at 0.
                            Select Case CelTxt.TxtAli
                                Case 1  ' Mtext.TextAlignMode.TopLeft
                                    OfsX = TtpMrg
                                    OfsY = TtpMrg
                                Case 2  ' Mtext.TextAlignMode.TopCenter
                                    OfsX = TtlWth * 0.5
                                    OfsY = TtpMrg
                                Case 3  ' Mtext.TextAlignMode.TopRight
                                    OfsX = TtlWth - TtpMrg
                                    OfsY = TtpMrg
                                Case 4  ' Mtext.TextAlignMode.MiddleLeft
                                    OfsX = TtpMrg
                                    OfsY = TtlHgh * 0.5
                                Case 5  ' Mtext.TextAlignMode.MiddleCenter
                                    OfsX = TtlWth * 0.5
                                    OfsY = TtlHgh * 0.5
                                Case 6  ' Mtext.TextAlignMode.MiddleRight
                                    OfsX = TtlWth - TtpMrg
                                    OfsY = TtlHgh * 0.5
                                Case 7  ' Mtext.TextAlignMode.BottomLeft
                                    OfsX = TtpMrg
                                    OfsY = TtlHgh - TtpMrg
                                Case 8  ' Mtext.TextAlignMode.BottomCenter
                                    OfsX = TtlWth * 0.5
                                    OfsY = TtlHgh - TtpMrg
                                Case 9  ' Mtext.TextAlignMode.BottomRight
                                    OfsX = TtlWth - TtpMrg
                                    OfsY = TtlHgh - TtpMrg
                            End Select
                            ' An inline MText font code that sets the font name, bold and italic.
                            ' For example, a bold non-italic Arial cell gets the prefix
                            ' \fArial|b1|i0; before its text.
                            Dim TxtStl As String = "\f" & CelTxt.FntNam & "|b" & IIf(CelTxt.FntBld, 1, 0) & "|i" & IIf(CelTxt.FntIta, 1, 0) & ";"
                            Dim BrfTxt As New MText
                            BrfTxt.SetDatabaseDefaults(DatBas)
                            BrfTxt.Location = New Point3d(DwgCol + OfsX, DwgRow - OfsY, 0.0)
                            ' The values 1 to 9 used above line up with AttachmentPoint TopLeft
                            ' through BottomRight, so the same number sets both the anchor offset
                            ' and the attachment.
                            BrfTxt.Attachment = CType(CelTxt.TxtAli, AttachmentPoint)
                            BrfTxt.TextHeight = CelTxt.FntSiz * TtpFct
                            BrfTxt.Width = TtlWth
                            BrfTxt.Contents = TxtStl & CelTxt.TxtStr
                            BrfTxt.LayerId = DatBas.LayerZero
                            BrfTxt.Color = Value2Color(CelTxt.FntCol)
                            TblTxt.Add(BrfTxt)
                        End If
                    End If

                Next

                ' Columns always advance by their own width, not the spanned width, so the next
                ' position starts correctly after a spanning cell.
                DwgCol += TblDat.ColWid(ColIdx - 1)
            Next
            ' After a row is finished, the top edge moves down by that row's height for the next
            ' row.
            DwgRow -= TblDat.RowHgt(RowIdx - 1)
        Next

        ' Appending in three passes sets the draw order. Each entity is disposed once the
        ' transaction holds it.
        For Each TtpSol As Solid In TtpTxt
            BlkRec.AppendEntity(TtpSol)
            TrnAct.AddNewlyCreatedDBObject(TtpSol, True)
            TtpSol.Dispose()
        Next
        For Each TtpLin As Polyline In TblBrd
            BlkRec.AppendEntity(TtpLin)
            TrnAct.AddNewlyCreatedDBObject(TtpLin, True)
            TtpLin.Dispose()
        Next
        For Each TtpTxr As MText In TblTxt
            BlkRec.AppendEntity(TtpTxr)
            TrnAct.AddNewlyCreatedDBObject(TtpTxr, True)
            TtpTxr.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Reshapes an AutoCAD Table to fit a DataTable and fills it. Column widths come from the
    ''' longest text per column, the row and column counts are adjusted to match the data, and then
    ''' the title, header and data cells are written. Numbers are written as values with the
    ''' drawing's LUPREC precision.
    ''' </summary>
    Public Sub UpdateTblObject(ByVal TblObj As Table, ByVal StyRec As TableStyle, ByVal DatTbl As System.Data.DataTable)
        Dim ColNum As Integer
        Dim RowNum As Integer
        Dim MatCol As Integer
        Dim CelHgt As Double
        Dim ColRng As New List(Of Integer)

        Dim NumDec As Integer
        NumDec = CType(AcAp.GetSystemVariable("LUPREC"), Integer)

        Dim RowDif As Integer
        Dim ColDif As Integer
        Dim MtcBas As Integer
        Dim MtcTop As Integer

        ' " # Find Maximum string length for each column To determine each Column Width"
        For ColIdx As Integer = 0 To DatTbl.Columns.Count - 1
            ' When the header is visible, the column name counts toward the width, so a short
            ' column with a long name still fits its title.
            Dim MaxLen As Integer = 0   ' " # Initialize the Maximum Column Length Counter
            If (Not StyRec.IsHeaderSuppressed) Then MaxLen = DatTbl.Columns(ColIdx).ColumnName.Length   ' " # Initialize it to the Column title if the header is not suppressed"

            For RowIdx As Integer = 0 To DatTbl.Rows.Count - 1
                Dim TabStr As String = CStr(DatTbl.Rows(RowIdx).Item(ColIdx))
                ' Decimal values are measured as they will be displayed. With LUPREC 2, "1234.5"
                ' is formatted as "1,234.50" in a culture that groups by comma, which is 8
                ' characters instead of 6.
                If (IsNumeric(TabStr)) Then
                    If (TabStr.Contains(".")) Then
                        Dim TmpVal As Double = CDbl(TabStr)
                        TabStr = TmpVal.ToString("n" & NumDec.ToString) ' -- Set the Text With preferred precision as entered user config. in ACAD (can be from 0 to 8 decimal places)
                    End If
                End If
                MaxLen = Math.Max(MaxLen, TabStr.Length)    ' " # Determine the Column length to cater for the larger entry"
            Next RowIdx

            ColRng.Add(MaxLen)
        Next ColIdx

        ' MtcTop counts the rows above the data (0 to 2, for the title and header if shown), and
        ' MtcBas is the total number of rows needed. For example, title and header shown with 5
        ' data rows give MtcTop 2 and MtcBas 7.
        MtcTop = 0
        MtcBas = DatTbl.Rows.Count
        MatCol = DatTbl.Columns.Count
        ' Every row, title and header included, is later set to the data text height plus three
        ' vertical margins.
        CelHgt = StyRec.TextHeight(RowType.DataRow) + (StyRec.VerticalCellMargin * 3.0)


        If (Not StyRec.IsTitleSuppressed) Then
            MtcBas += 1
            MtcTop += 1
        End If
        If (Not StyRec.IsHeaderSuppressed) Then
            MtcBas += 1
            MtcTop += 1
        End If
        RowNum = TblObj.Rows.Count
        ColNum = TblObj.Columns.Count
        ' A negative difference means rows are missing and are inserted before the last row. A
        ' positive difference deletes the surplus starting at index 2, so the title and header
        ' rows stay.
        RowDif = RowNum - MtcBas
        If (RowDif < 0) Then
            TblObj.InsertRows(RowNum - 1, CelHgt, Math.Abs(RowDif))
            RowNum += Math.Abs(RowDif)
        ElseIf (RowDif > 0) Then
            TblObj.DeleteRows(2, Math.Abs(RowDif))
            RowNum -= Math.Abs(RowDif)
        End If

        ' Columns are added before the last column with width 1, or removed from the end, until
        ' their count equals the DataTable's. The real widths are set in the next loop.
        ColDif = ColNum - MatCol
        If (ColDif < 0) Then
            TblObj.InsertColumns(ColNum - 1, 1, Math.Abs(ColDif))
            ColNum = ColNum + Math.Abs(ColDif)
        ElseIf (ColDif > 0) Then
            TblObj.DeleteColumns(ColNum - Math.Abs(ColDif), Math.Abs(ColDif))
            ColNum = ColNum - Math.Abs(ColDif)
        End If

        If (Not StyRec.IsTitleSuppressed) Then
            TblObj.Cells(0, 0).TextString = DatTbl.TableName
        End If
        For ColIdx As Integer = 0 To TblObj.Columns.Count - 1
            ' The width is one character more than the longest entry, with each character taken as
            ' one data text height. For example, a maximum length of 8 at height 0.18 gives 1.62.
            TblObj.Columns(ColIdx).Width = ((ColRng(ColIdx) + 1) * StyRec.TextHeight(RowType.DataRow))
            If (Not StyRec.IsHeaderSuppressed) Then
                TblObj.Cells(1, ColIdx).TextString = DatTbl.Columns(ColIdx).ColumnName
            End If
        Next ColIdx

        ' Heights are set for the title and header rows as well as the data rows, so all rows
        ' share CelHgt.
        For I As Integer = 0 To MtcBas - 1
            TblObj.Rows(I).Height = CelHgt
        Next

        ' DataTable row 0 goes to table row MtcTop. Text that IsNumeric accepts becomes a Double
        ' when it contains a point and an Integer otherwise, and everything else is written as
        ' text.
        For ARow As Integer = MtcTop To MtcBas - 1
            For ACol As Integer = 0 To MatCol - 1
                Dim ST As String = CStr(DatTbl.Rows(ARow - MtcTop).Item(ACol))
                If (IsNumeric(ST)) Then
                    If (ST.Contains(".")) Then
                        ' Decimal cells get a distance data type and a format code built from
                        ' LUPREC. For example, LUPREC 4 gives %lu2%pt4.
                        TblObj.Cells(ARow, ACol).DataType = New Global.Autodesk.AutoCAD.DatabaseServices.DataTypeParameter(DataType.Double, UnitType.Distance)
                        TblObj.Cells(ARow, ACol).Value = CDbl(ST)
                        TblObj.Cells(ARow, ACol).DataFormat = "%lu2%pt" & CStr(NumDec)
                    Else
                        TblObj.Cells(ARow, ACol).Value = CInt(ST)
                    End If
                Else
                    TblObj.Cells(ARow, ACol).TextString = ST
                End If
            Next ACol
        Next ARow

        ' The grid setting is written to the shared TableStyle record, so it applies to every
        ' table that uses this style, not only TblObj.
        StyRec.UpgradeOpen()
        StyRec.SetGridVisibility(True, CInt(GridLineType.AllGridLines), CInt(RowType.DataRow))
        ' The table block is recomputed and the layout regenerated after all edits, so the new
        ' sizes and contents appear in the drawing.
        TblObj.RecomputeTableBlock(True)
        TblObj.GenerateLayout()
    End Sub
#End Region

#Region "   File Format Lists    "
    ''' <summary>
    ''' Accepts a path only when its extension appears, ignoring case, as the "(*.ext)" suffix of an
    ''' entry in the document, spreadsheet or table lists. A path with no extension is rejected at
    ''' once.
    ''' </summary>
    Private Function IsLinkedFormat(ByVal FilNam As String) As Boolean
        Dim FilExt As String = Path.GetExtension(FilNam)
        If (String.IsNullOrEmpty(FilExt)) Then Return False
        Dim FmtLst As New List(Of String)
        FmtLst.AddRange(DocFmtList())
        FmtLst.AddRange(SprFmtList())
        FmtLst.AddRange(TblFmtList())
        For Each FmtStr As String In FmtLst
            ' For example, "plan.XLSX" gives ".XLSX", which matches "Microsoft Excel Spreadsheet
            ' (*.xlsx)". This works only because every list entry ends with that exact pattern.
            If (FmtStr.EndsWith("(*" & FilExt & ")", StringComparison.OrdinalIgnoreCase)) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' The entries are sorted alphabetically by description, and the "(*.ext)" ending is what
    ''' IsLinkedFormat matches on.
    ''' </summary>
    Public Function DocFmtList() As List(Of String)
        Dim TmpLst As New List(Of String)
        With TmpLst
            .Add("Ascii Text Files (*.txt)")
            .Add("OpenDocument Text (*.odt)")
            .Add("Rich Text Files (*.rtf)")
            .Add("Word Document (*.docx)")
            .Sort()
        End With
        Return TmpLst
    End Function
    Public Function SprFmtList() As List(Of String)
        Dim TmpLst As New List(Of String)
        With TmpLst
            .Add("Microsoft Excel Spreadsheet (*.xlsx)")
            .Add("OpenDocument Spreadsheet (*.ods)")
            .Sort()
        End With
        Return TmpLst
    End Function
    Public Function TblFmtList() As List(Of String)
        Dim TmpLst As New List(Of String)
        With TmpLst
            .Add("Comma Separated Values (*.csv)")
            .Add("Microsoft Excel Spreadsheet (*.xlsx)")
            .Add("OpenDocument Spreadsheet (*.ods)")
            .Add("Extensible Markup Language (*.xml)")
            .Sort()
        End With
        Return TmpLst
    End Function
#End Region

#Region "   File Read Specific Functions "
    ''' <summary>
    ''' Only ODS and XLSX files are read, through ZipSprRead's range reader. Any other extension
    ''' returns a new TableData whose lists are left unassigned.
    ''' </summary>
    Public Function ReadSpreadsheet(ByVal FilNam As String, ByVal RngNam As String) As TableData
        ReadSpreadsheet = New TableData

        Dim FilExt As String = Path.GetExtension(FilNam).ToUpper

        ' The reader is disposed in Finally, so the file is closed even if GetRangeCells throws.
        If (FilExt = ".ODS") OrElse (FilExt = ".XLSX") Then
            Dim SprRed As New ZipSprRead(FilNam)
            Try
                ReadSpreadsheet = SprRed.GetRangeCells(RngNam)
            Finally
                SprRed.Dispose()
            End Try
        End If
    End Function
    ''' <summary>
    ''' Returns the data for a table link, or Nothing when the extension is not CSV, ODS, XLSX or
    ''' XML or when no table named AreNam exists. CSV files are returned whole. For spreadsheets and
    ''' XML, the table is picked from a DataSet by AreNam.
    ''' </summary>
    Public Function ReadTable(ByVal FilNam As String, ByVal AreNam As String, ByVal AreLim As String) As System.Data.DataTable
        ReadTable = Nothing

        Dim FilExt As String = Path.GetExtension(FilNam).ToUpper

        ' The CSV is parsed with comma delimiters, quoted fields allowed and whitespace trimmed
        ' around each field.
        If (FilExt = ".CSV") Then
            ReadTable = New System.Data.DataTable
            Using TxtRed As New TextFieldParser(FilNam)
                TxtRed.TextFieldType = FieldType.Delimited
                TxtRed.SetDelimiters(",")
                TxtRed.HasFieldsEnclosedInQuotes = True
                TxtRed.TrimWhiteSpace = True

                While Not TxtRed.EndOfData
                    Dim CurFld As String() = TxtRed.ReadFields()

                    ' LineNumber reports the line after the one just read, so the value 2 means
                    ' the first record was just consumed. That record supplies the column names,
                    ' and every column is typed String.
                    Select Case TxtRed.LineNumber
                        Case 2
                            For Each TmpStr As String In CurFld
                                ReadTable.Columns.Add(TmpStr, GetType(String))
                            Next
                        Case Else
                            Dim ColNew As System.Data.DataRow = ReadTable.NewRow()
                            For CelIdx As Integer = 0 To ReadTable.Columns.Count - 1
                                ' A row with fewer fields than columns leaves the rest
                                ' empty; extra fields are dropped.
                                ColNew(CelIdx) = If(CelIdx < CurFld.Length, CurFld(CelIdx), String.Empty)
                            Next
                            ReadTable.Rows.Add(ColNew)
                    End Select
                End While

                TxtRed.Close()
            End Using

        ElseIf (FilExt = ".ODS") OrElse (FilExt = ".XLSX") Then
            Dim SprRed As New ZipSprRead(FilNam)
            Try
                ' Looking up a name that DataTableCollection does not contain returns Nothing,
                ' which AddTable reports as sheet or table not found.
                Dim TmpSet As DataSet = SprRed.GetDataSet
                ReadTable = TmpSet.Tables(AreNam)
            Finally
                SprRed.Dispose()
            End Try
        ElseIf (FilExt = ".XML") Then
            Dim TmpSet As New DataSet
            Dim TmpSrc As String = FilNam
            ' A schema with the same base name and an .xsd extension is loaded first when it
            ' exists, so ReadXml builds typed tables from it instead of inferring them.
            Dim SchSrc As String = System.IO.Path.ChangeExtension(TmpSrc, ".xsd")
            Dim XmlCfg As New XmlReaderSettings
            ' DTDs are ignored and no resolver is set, so neither file can cause external
            ' resources to be fetched while it is read.
            XmlCfg.DtdProcessing = DtdProcessing.Ignore
            XmlCfg.XmlResolver = Nothing
            If (System.IO.File.Exists(SchSrc)) Then
                Using SchRed As XmlReader = XmlReader.Create(SchSrc, XmlCfg)
                    TmpSet.ReadXmlSchema(SchRed)
                End Using
            End If
            Using XmlRed As XmlReader = XmlReader.Create(TmpSrc, XmlCfg)
                TmpSet.ReadXml(XmlRed)
            End Using
            ' When the XML yields no tables, the result stays Nothing.
            If (TmpSet.Tables.Count > 0) Then
                ReadTable = TmpSet.Tables(AreNam)
            End If
        End If
    End Function
#End Region
#Region "   Selection By Types   "
    ''' <summary>
    ''' Prompts for one object and returns its id only when one of its 1001 xdata values matches
    ''' RegNam, ignoring case. A cancelled pick or an unlinked object returns ObjectId.Null.
    ''' </summary>
    Public Function ObtainObject() As ObjectId
        ObtainObject = ObjectId.Null

        Dim ActEdt As Editor = AcAp.DocumentManager.MdiActiveDocument.Editor
        Dim PmtOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object:")
        PmtOpt.AllowNone = False
        PmtOpt.AllowObjectOnLockedLayer = True
        Dim PmtRes As PromptEntityResult = ActEdt.GetEntity(PmtOpt)
        If (PmtRes.Status = PromptStatus.OK) Then

            Dim ActDB As Database = AcAp.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDB.TransactionManager.StartTransaction
                Dim ActEnt As Entity = ActTrn.GetObject(PmtRes.ObjectId, OpenMode.ForRead, False, True)

                If Not (ActEnt.XData Is Nothing) Then
                    Dim ItrLst As ResultBufferEnumerator = ActEnt.XData.GetEnumerator()
                    Dim TmpVal As TypedValue
                    Do While ItrLst.MoveNext()
                        TmpVal = ItrLst.Current

                        ' Code 1001 marks an xdata application name, so only those entries are
                        ' compared with RegNam.
                        If (TmpVal.TypeCode = 1001) Then
                            If (TmpVal.Value.ToString.ToUpper = RegNam.ToUpper) Then
                                ObtainObject = PmtRes.ObjectId
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            End Using

        End If

        ' A newline is written after every prompt, whatever the outcome.
        ActEdt.WriteMessage(vbCrLf)
    End Function
    ''' <summary>
    ''' Returns the ids of objects carrying RegNam xdata, either from a user selection (PmtRes True)
    ''' or from the whole drawing (False). An empty collection is returned when nothing is found or
    ''' the prompt is cancelled.
    ''' </summary>
    Public Function ObtainCollection(ByVal PmtRes As Boolean) As ObjectIdCollection
        ObtainCollection = New ObjectIdCollection

        Dim TtpFlt As SelectionFilter
        Dim TtpCod(1) As TypedValue

        ' "*" accepts any entity type, and the regapp code limits the result to entities that
        ' carry xdata under RegNam.
        TtpCod(0) = New TypedValue(DxfCode.Start, "*")
        TtpCod(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, RegNam)
        TtpFlt = New SelectionFilter(TtpCod)

        Dim ActEdt As Editor = AcAp.DocumentManager.MdiActiveDocument.Editor

        Dim SelRes As PromptSelectionResult = Nothing
        If (PmtRes) Then
            SelRes = ActEdt.GetSelection(TtpFlt)     '-- returns only Selected Items within Filter
        Else
            SelRes = ActEdt.SelectAll(TtpFlt)                  '-- returns All Items within Filter
        End If

        ' A failed or cancelled selection leaves Value as Nothing, so the empty collection created
        ' at the start is returned.
        If (Not SelRes.Value Is Nothing) Then
            ObtainCollection = New ObjectIdCollection(SelRes.Value.GetObjectIds)
        End If

    End Function
#End Region

#Region "   Xdata Access Functions   "
#Region "   Alternate Xdata "
    ''' <summary>
    ''' Adds RegNam to the drawing's RegAppTable when it is missing. Calling it again does nothing,
    ''' so every Add routine can call it before storing xdata.
    ''' </summary>
    Public Sub XDataCheck(ByVal DatBas As Database, ByVal TrnAct As Transaction)
        Dim RgtTbl As RegAppTable = TrnAct.GetObject(DatBas.RegAppTableId, OpenMode.ForWrite)
        If Not (RgtTbl.Has(RegNam)) Then
            Dim RgtRec As New RegAppTableRecord
            RgtRec.Name = RegNam
            RgtTbl.Add(RgtRec)
            TrnAct.AddNewlyCreatedDBObject(RgtRec, True)
        End If
    End Sub

    ''' <summary>
    ''' Reads RegNam's xdata back into a record by fixed positions 0 to 7. Position 0 is the
    ''' application name entry, and the rest follow the order used by XDataStore.
    ''' </summary>
    Public Function XDataFetch(ByVal TmpEnt As Entity) As XDataRecord
        XDataFetch = New XDataRecord

        Dim ResArr As ResultBuffer = TmpEnt.GetXDataForApplication(RegNam)
        Dim DatRec As Array = ResArr.AsArray

        Dim RecVal As New TypedValue

        ' Each value is converted with CStr, so the record holds text even where the stored entry
        ' came from another code.
        RecVal = DatRec(0)
        XDataFetch.AppNam = CStr(RecVal.Value)
        RecVal = DatRec(1)
        XDataFetch.AppVer = CStr(RecVal.Value)
        RecVal = DatRec(2)
        XDataFetch.ObjTyp = CStr(RecVal.Value)
        RecVal = DatRec(3)
        XDataFetch.FilNam = CStr(RecVal.Value)
        RecVal = DatRec(4)
        XDataFetch.AreNam = CStr(RecVal.Value)
        RecVal = DatRec(5)
        XDataFetch.AreLim = CStr(RecVal.Value)
        RecVal = DatRec(6)
        XDataFetch.FilTim = CStr(RecVal.Value)
        RecVal = DatRec(7)
        XDataFetch.ObjLok = CStr(RecVal.Value)
    End Function

    ''' <summary>
    ''' Writes the record as one regapp entry (1001) followed by seven ASCII string entries (1000),
    ''' in the order XDataFetch expects.
    ''' </summary>
    Public Sub XDataStore(ByVal TmpEnt As Entity, ByVal DatRec As XDataRecord)
        Dim RecBuf As New ResultBuffer
        With RecBuf
            .Add(New TypedValue(DxfCode.ExtendedDataRegAppName, DatRec.AppNam))
            .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AppVer))
            .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.ObjTyp))
            .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.FilNam))
            .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AreNam))
            .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.AreLim))
            .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.FilTim))
            .Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DatRec.ObjLok))
        End With
        ' Assigning XData replaces the entries held for the application named in the buffer. This
        ' lets UpdateLinked rewrite FilTim without leaving a second copy behind.
        TmpEnt.XData = RecBuf
    End Sub
#End Region
#End Region
End Module
