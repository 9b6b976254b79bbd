' Runs a batch of drawing commands over every file listed in DwgLst.PrcLst. Each drawing is opened
' into a side Database with no document, and the commands are applied in CmdLst order inside one
' transaction per file. Each command branch reads its settings from the form's checkboxes and
' grids. It then either edits the drawing and sets LstSav, or adds data to form-level stores such
' as BlocksCntDic, BlocksDatLst, TablesDatLst and ExtractResults, which this method adds to but
' never clears. A drawing is written back only when LstSav is set, through a temporary file that
' replaces the original. Status and file sizes go back into the grid row, and PrcAct is checked
' between files and commands so a run can stop part way.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports Teigha.GraphicsInterface
Imports Teigha.DatabaseServices
Imports Teigha.BoundaryRepresentation
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.Runtime
Imports Teigha.LayerManager

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Imports System.IO
Partial Public Class DwgProcess
    Inherits System.Windows.Forms.Form


#Region "Process Selected Drawing"


    ''' <summary>
    ''' Does the whole batch in one pass. For each listed file it runs the skip checks, opens the
    ''' drawing, runs every command, relocks layers and commits, saves if needed, and reports.
    ''' Nothing is shared between drawings except the form fields and the Repath flags declared just
    ''' below. A stop request leaves through Exit Sub, and the Finally blocks still dispose the open
    ''' Database and clear IsProc.
    ''' </summary>
    Private Sub DoProcess()

        ' These four flags are switched on by matching Repath grid rows. They are declared outside
        ' the file loop and are never set back to False in this method.
        Dim RefImx As Boolean
        Dim RefXrf As Boolean
        Dim RefShp As Boolean
        Dim RefSty As Boolean

        ' Work starts only if there is at least one drawing row and at least one command.
        ' Otherwise the message box in the Else branch is the only effect.
        If DwgLst.PrcLst.Rows.Count > 0 And CmdLst.Items.Count > 0 Then

            'Load Commands In List For Processing
            Dim CmdPrc As New List(Of String)
            ' A plain copy of the command names is made here. Every drawing runs the same commands
            ' in the same order while CmdLst's selection is moved to show progress.
            For Each CmdNam As String In CmdLst.Items
                CmdPrc.Add(CmdNam)
            Next

            'Initialize Purge Included/Excluded List
            If PurDic.Checked AndAlso PurSpc.Checked Then
                ' The include and exclude patterns are read only when dictionary purging in the
                ' PurSpc mode is on, the only case the Purge branch reads them. Text is
                ' upper-cased and split on commas, so "acad_*,*xref*" gives ["ACAD_*", "*XREF*"].
                ' Items are not trimmed, so any space after a comma stays in the next pattern.
                If PurInc.Text.Length = 0 Then
                    IncLst.Clear()
                Else
                    IncLst = New List(Of String)(PurInc.Text.ToUpper.Split(","c))
                End If
                If PurExc.Text.Length = 0 Then
                    ExcLst.Clear()
                Else
                    ExcLst = New List(Of String)(PurExc.Text.ToUpper.Split(","c))
                End If
            End If

            'Each File Selected ...
            IsProc = True
            ' IsProc is cleared however the run ends: finished, stopped or failed.
            Try
            ' These form fields hold the running position and the total for the file loop. The
            ' total is the grid's row count at the start of the run.
            FilCtr = 0
            FilTot = DwgLst.PrcLst.Rows.Count

            ' Each grid row is one drawing. The loop index also names the row that gets the sizes
            ' and status when the file is done.
            For FilIdx As Integer = 0 To DwgLst.PrcLst.Rows.Count - 1

                FilCtr += 1

                ' Only DwgNam has an initializer, so it is the one local that is set back to an
                ' empty string on every pass. The skip checks below and the later empty-length
                ' test depend on that reset. The long block of declarations is grouped by the
                ' command branch that uses each variable.
                Dim DwgNam As String = ""
                Dim DwgLog As String
                Dim DwgSi1 As Long
                Dim DwgSi2 As Long
                Dim DwgRev As Date
                Dim DwgDb As Database
                Dim LstSav As Boolean
                Dim DwgBkt As BlockTable
                Dim DwgLyt As LayerTable
                Dim DwgLtt As LinetypeTable

                Dim TsfObj As ObjectId
                Dim TsfBtr As BlockTableRecord
                Dim TsfOid As ObjectId
                Dim TsfEnt As Entity
                Dim TsfBlr As BlockReference
                Dim TsfBlk As BlockTableRecord
                Dim TsfTxt As String
                Dim TsfAtc As AttributeCollection
                Dim TsfAoi As ObjectId
                Dim TsfAtr As AttributeReference
                Dim TsfLst As List(Of String)
                Dim TsfOids As ObjectIdCollection

                Dim LsbOid As ObjectId
                Dim LsbBtr As BlockTableRecord
                Dim LsbBtl As Boolean
                Dim LsbEoi As ObjectId
                Dim LsbEnt As Entity
                Dim LsbMtx As MText
                Dim LsbTit As String
                Dim LsbIas As ObjectId
                Dim LsbEas As Entity
                Dim LsbBlr As BlockReference
                Dim LsbAtm As AttributeCollection
                Dim LsbAti As ObjectId
                Dim LsbAtr As AttributeReference
                Dim LsbLea As Leader
                Dim LsbLem As MText
                Dim LsbMlr As MLeader
                Dim LsbMlm As MText
                Dim LsbMta As Table
                Dim LsbTrw As Long
                Dim LsbTln As String
                Dim LsbTcl As Long
                Dim LsbIdt As DBText
                Dim LsbDcy As DictionaryEntry
                Dim LsbTxt As String

                Dim LstDsi As DatabaseSummaryInfoBuilder
                Dim LstSms As IDictionary
                Dim LstNam As String
                Dim LstVal As String
                Dim LstIdx As Integer
                Dim LstOif As String
                Dim LstLok As Boolean
                Dim LstKey As String
                Dim LstLys As LayerTableRecord
                Dim LstDel As Boolean

                Dim PrgIdx As Integer
                Dim PrgNam As String
                Dim PrgChg As String
                Dim PrgCon As String
                Dim PrgFzn As String
                Dim PrgLck As String
                Dim PrgCol As String
                Dim PrgLtp As String
                Dim PrgWgt As String
                Dim PrgPsn As String
                Dim PrgPlt As String
                Dim PrgDsc As String
                Dim PrgRgb As List(Of String)

                Dim PurDtc As DBDictionary
                Dim PurDcy As DictionaryEntry
                Dim PurBta As BlockTable
                Dim PurBoi As ObjectId
                Dim PurBtr As BlockTableRecord
                Dim PurDrw As DrawOrderTable
                Dim PurRwm As Integer
                Dim PurRat As RegAppTable
                Dim PurLyt As LayerTable
                Dim PurLoi As ObjectId
                Dim PurLyr As LayerTableRecord
                Dim PurEoi As ObjectId
                Dim PurEnt As Entity
                Dim PurTxd As DBText
                Dim PurMtx As MText
                Dim PurCrv As Curve
                Dim PurDtc1 As DBDictionary
                Dim PurDcy1 As DictionaryEntry
                Dim PurGpe As Group
                Dim PurDtc2 As DBDictionary
                Dim PurDcy2 As DictionaryEntry
                Dim PurPst As PlotSettings
                Dim PurAoi As ObjectId
                Dim PurEry As RegAppTableRecord
                Dim PurOcm As ObjectContextManager
                Dim PurOcc As ObjectContextCollection
                Dim PurCtx As ObjectContext
                Dim PurDst As DimStyleTable
                Dim PurDoi As ObjectId
                Dim PurDky As DimStyleTableRecord
                Dim PurLty As LinetypeTable
                Dim PurLti As ObjectId
                Dim PurLtr As LinetypeTableRecord
                Dim PurTxt As TextStyleTable
                Dim PurTxi As ObjectId
                Dim PurTxy As TextStyleTableRecord
                Dim PurUct As UcsTable
                Dim PurUci As ObjectId
                Dim PurUcy As UcsTableRecord
                Dim PurVwt As ViewTable
                Dim PurVui As ObjectId
                Dim PurVwy As ViewTableRecord
                Dim PurTid As ObjectId
                Dim PurObj As DBObject

                Dim RedRow As Integer
                Dim RedAvx As Dictionary(Of String, String)
                Dim RedBpt As Dictionary(Of String, Point3d)
                Dim RedAws As Dictionary(Of String, Double)
                Dim RedABt As AttributeReference
                Dim RedAti As ObjectId
                Dim RedMta As MText
                Dim RedOid As ObjectId
                Dim RedEnt As Entity
                Dim RedAdf As AttributeDefinition
                Dim RedWrk As Database
                Dim RedMtn As MText
                Dim RedDir As Vector3d

                Dim RenTyp As String
                Dim RenOvr As String
                Dim RenNvr As String
                Dim RenIdc As Integer
                Dim RenTbt As BlockTable
                Dim RenTbb As BlockTableRecord
                Dim RenTsd As DimStyleTable
                Dim RenTds As DimStyleTableRecord
                Dim RenDct As DBDictionary
                Dim RenDcy As DictionaryEntry
                Dim RenGrp As Group
                Dim RenTbl As LayerTable
                Dim RenTln As LayerTableRecord
                Dim RenTbu As BlockTable
                Dim RenTbo As ObjectId
                Dim RenTlb As BlockTableRecord
                Dim RenTly As Layout
                Dim RenTtt As LinetypeTable
                Dim RenTly2 As LinetypeTableRecord
                Dim RenTts As TextStyleTable
                Dim RenTss As TextStyleTableRecord
                Dim RenTtu As UcsTable
                Dim RenTsu As UcsTableRecord
                Dim RenTtv As ViewTable
                Dim RenTsv As ViewTableRecord

                Dim RefInt As Short
                Dim RefBoi As ObjectId
                Dim RefBtr As BlockTableRecord
                Dim RefBno As ObjectId
                Dim RefOid As ObjectId
                Dim RefEid As ObjectId
                Dim RefEnt As Entity
                Dim RefObt As String
                Dim RefIdx As Short
                Dim RefBkf As BlockReference
                Dim RefBkt As BlockTableRecord
                Dim RefOpn As String
                Dim RefPth As String
                Dim RefStk As String
                Dim RefNpt As String
                Dim RefPok As String
                Dim RefIdb As RasterImageDef
                Dim RefImg As RasterImage
                Dim RefImn As String
                Dim RefIpt As String
                Dim RefIsk As String
                Dim RefDct As TextStyleTable
                Dim RefToi As ObjectId
                Dim RefFts As TextStyleTableRecord
                Dim RefIpk As String
                Dim RefNew As String

                Dim ReplAtr As List(Of RepRec)
                Dim ReplArc As List(Of RepRec)
                Dim ReplBkr As List(Of RepRec)
                Dim ReplBtr As List(Of RepRec)
                Dim ReplCir As List(Of RepRec)
                Dim ReplDim As List(Of RepRec)
                Dim ReplEllipse As List(Of RepRec)
                Dim ReplFac As List(Of RepRec)
                Dim ReplHat As List(Of RepRec)
                Dim ReplImg As List(Of RepRec)
                Dim ReplLea As List(Of RepRec)
                Dim ReplLin As List(Of RepRec)
                Dim ReplMli As List(Of RepRec)
                Dim ReplMop As List(Of RepRec)
                Dim ReplMtx As List(Of RepRec)
                Dim ReplP2d As List(Of RepRec)
                Dim ReplP3d As List(Of RepRec)
                Dim ReplPly As List(Of RepRec)
                Dim ReplPnt As List(Of RepRec)
                Dim ReplRay As List(Of RepRec)
                Dim ReplReg As List(Of RepRec)
                Dim ReplSol As List(Of RepRec)
                Dim Replso3 As List(Of RepRec)
                Dim ReplSpl As List(Of RepRec)
                Dim ReplTbl As List(Of RepRec)
                Dim ReplTxt As List(Of RepRec)
                Dim ReplXli As List(Of RepRec)
                Dim RprOid As ObjectId
                Dim RprLyr As LayerTableRecord
                Dim ReplRec As RepRec
                Dim RepSrc As String()
                Dim RepPrt As String()
                Dim RepPr1 As String
                Dim RepLyr As LayerTableRecord
                Dim RepOid As ObjectId
                Dim RepBtr As BlockTableRecord
                Dim RepEid As ObjectId
                Dim RepEnt As Entity
                Dim RepTyp As String
                Dim RepBlk As BlockReference
                Dim RepBkd As BlockTableRecord
                Dim RepPos As RepRec
                Dim RepIsv As Boolean
                Dim RepRpk As RepRec
                Dim RepAtl As String()
                Dim RepAt1 As String()
                Dim RepAt2 As String
                Dim RepAtc As AttributeCollection
                Dim RepAti As ObjectId
                Dim RepAtr As AttributeReference
                Dim RepAty As RepRec
                Dim RepDbs As Database
                Dim RepMld As MLeader
                Dim RepMlr As RepRec
                Dim RepMtx As MText
                Dim RepEdy As List(Of RepRec)
                Dim RepAdt As RepRec

                Dim VarVcs As Integer
                Dim VarFnc As String
                Dim VarVal As String
                Dim VarGet As Object
                Dim VarPt2 As Point2d
                Dim VarAr2 As Array
                Dim VarPt3 As Point3d
                Dim VarAr3 As Array

                Dim StaIdx As Integer
                Dim StaFnc As String
                Dim StaIdk As String
                Dim StaLst As List(Of String)
                Dim StaLys As LayerStateManager
                Dim StaTbo As ObjectId
                Dim StaTby As LinetypeTableRecord
                Dim StiLnx As String()
                Dim StiLin As String
                Dim EsdPrv As String
                Dim EsdDbd As DBDictionary
                Dim EsdDby As DBDictionaryEntry

                Dim TblDbs As Database
                Dim TblRat As RegAppTable
                Dim TblAoi As ObjectId
                Dim TblEry As RegAppTableRecord
                Dim TblBta As BlockTable
                Dim TblBoi As ObjectId
                Dim TblBtr As BlockTableRecord
                Dim TblDst As DimStyleTable
                Dim TblDoi As ObjectId
                Dim TblDty As DimStyleTableRecord
                Dim TblGrd As DBDictionary
                Dim TblGry As DictionaryEntry
                Dim TblGro As Group
                Dim TblLyt As LayerTable
                Dim TblLoi As ObjectId
                Dim TblLyr As LayerTableRecord
                Dim TblLtp As LinetypeTableRecord
                Dim TblBly As Layout
                Dim TblLtt As LinetypeTable
                Dim TblLtx As ObjectId
                Dim TblLty As LinetypeTableRecord
                Dim TblSms As IDictionary
                Dim TblDsy As DatabaseSummaryInfoBuilder
                Dim TblDcy As DictionaryEntry
                Dim TblTst As TableStyle
                Dim TblTsx As TextStyleTable
                Dim TblToi As ObjectId
                Dim TblTxo As TextStyleTableRecord
                Dim TblUcs As UcsTable
                Dim TblUci As ObjectId
                Dim TblUcy As UcsTableRecord
                Dim TblVue As ViewTable
                Dim TblVui As ObjectId
                Dim TblVwy As ViewTableRecord
                Dim TblLny As String
                Dim TblLlu As Layout
                Dim VtdBtt As BlockTable
                Dim VtdBoi As ObjectId
                Dim VtdBty As BlockTableRecord

                Dim LayLys As LayerTableRecord

                ' A stop request ends the method before the next drawing is touched. Rows that
                ' were not reached keep their old status text.
                If PrcAct = False Then Exit Sub
                ' The current row is selected and scrolled into view before the drawing is opened,
                ' so the grid shows which file is being worked on.
                DwgLst.PrcLst.Rows(FilIdx).Selected = True
                DwgLst.PrcLst.FirstDisplayedScrollingRowIndex = FilIdx
                SupGenSystem.DoEvents()
                ' The first cell of the row holds the full drawing path. Everything that follows,
                ' including the log, backup and temp file names, is derived from it.
                DwgFil = DwgLst.PrcLst.Rows(FilIdx).Cells(0).Value

                ' The checks run in order and the first one that fails sets the status text. A
                ' missing file is reported before any lock, read-only or version problem.
                If File.Exists(DwgFil) = False Then
                    DwgNam = "Skipped, Drawing File Missing!"
                ElseIf File.Exists(IO.Path.ChangeExtension(DwgFil, ".dwl")) Then
                    DwgNam = "Skipped, Drawing Lock Found!"
                ElseIf (File.GetAttributes(DwgFil) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    DwgNam = "Skipped, Drawing is Read Only!"
                ElseIf SupExtEditor.DwgVersInt(DwgFil) > SupExtEditor.DwgVersMax Then
                    DwgNam = "Skipped, Drawing Version Higher!"
                End If

                'Get File Size Pre Processing
                DwgSi1 = 0
                ' The size is measured even for skipped files so that column shows something. A
                ' missing file shows 0KB, and the after-size starts equal to the before-size.
                If File.Exists(DwgFil) Then DwgSi1 = FileLen(DwgFil)
                DwgSi2 = DwgSi1

                ' An empty DwgNam means no skip reason was found. From here on, DwgNam holds the
                ' final status shown in the grid.
                If DwgNam.Length = 0 Then

                    LstSav = False
                    ' Log lines go into a file with the drawing's name and a .log extension in the
                    ' same folder, for example C:\Jobs\A101.dwg gives C:\Jobs\A101.log. They are
                    ' only written when CreLog is checked, and each write appends.
                    DwgLog = IO.Path.ChangeExtension(DwgFil, ".log")
                    ' The write time is captured before anything changes, so PreDat can put it
                    ' back after the save.
                    DwgRev = IO.Directory.GetLastWriteTime(DwgFil)

                    '---------------------------
                    ' Load the file in a Database
                    '---------------------------
                    DwgDb = New Database(False, True)
                    ' The Finally at the end of this block disposes the database whatever happens.
                    ' That covers normal ends, exceptions and the Exit Sub stop requests inside
                    ' it.
                    Try
                    ' The file is opened with no password and no code page conversion.
                    DwgDb.ReadDwgFile(DwgFil, IO.FileShare.ReadWrite, False, Nothing)

                    'Use Transaction to modify Database
                    Using tr As Transaction = DwgDb.TransactionManager.StartTransaction

                        ' The three tables are opened for reading. Branches that need to add or
                        ' change records upgrade them when needed, for example the linetype and
                        ' layer tables further down.
                        DwgBkt = DwgDb.BlockTableId.GetObject(OpenMode.ForRead)    ' Block table
                        DwgLyt = DwgDb.LayerTableId.GetObject(OpenMode.ForRead)    ' Layer table
                        DwgLtt = DwgDb.LinetypeTableId.GetObject(OpenMode.ForRead) ' LT table

                        '-----------------------------
                        ' Process Drawing
                        '-----------------------------

                        LayerRelock.Clear()
                        ' LayerRelock was emptied just above for this drawing. Each command sees
                        ' the uncommitted changes of the commands run before it in the same
                        ' transaction.
                        For Each PrgCmd As String In CmdPrc

                            'Load Command
                            CmdLst.Text = PrgCmd
                            ' Stopping here, between commands, abandons the uncommitted
                            ' transaction. The current drawing is then left exactly as it was on
                            ' disk.
                            If PrcAct = False Then Exit Sub
                            CmdLst.SelectedIndex = CmdLst.Items.IndexOf(PrgCmd)

                            ' The case names must match the command list text exactly. A name with
                            ' no case here does nothing for the drawing.
                            Select Case PrgCmd

                                Case "Blocks"

                                    ' Every block table record is walked, not only model and paper
                                    ' space. So inserts nested inside other block definitions are
                                    ' counted and recorded too.
                                    For Each TsfObj In DwgBkt
                                        TsfBtr = tr.GetObject(TsfObj, OpenMode.ForWrite)
                                        For Each TsfOid In TsfBtr
                                            TsfEnt = tr.GetObject(TsfOid, OpenMode.ForRead)
                                            If TsfEnt IsNot Nothing Then
                                                If TypeOf (TsfEnt) Is BlockReference Then
                                                    TsfBlr = TsfEnt
                                                    ' Write block insert name and count to the blocks dictionary
                                                    If BlocksCntDic.ContainsKey(TsfBlr.Name.ToUpper) = False Then
                                                        ' Counts are keyed on the upper-cased insert name
                                                        ' and add up across all drawings in the run. Two
                                                        ' inserts named "door" and one named "DOOR" give
                                                        ' DOOR = 3.
                                                        BlocksCntDic.Add(TsfBlr.Name.ToUpper, 1)
                                                    Else
                                                        BlocksCntDic(TsfBlr.Name.ToUpper) += 1
                                                    End If
                                                    ' Write block data atrributes to the blocks data list in the form BlockName¦Name§Value¦Name§Value
                                                    TsfBlk = tr.GetObject(TsfBlr.BlockTableRecord, OpenMode.ForRead)
                                                    ' Only inserts that carry attributes add an entry.
                                                    ' The line starts with the definition's name, taken
                                                    ' from the record the insert points to.
                                                    If TsfBlr.AttributeCollection.Count > 0 Then
                                                        TsfTxt = ""
                                                        TsfAtc = TsfBlr.AttributeCollection
                                                        For Each TsfAoi In TsfAtc
                                                            TsfAtr = TsfAoi.GetObject(OpenMode.ForWrite)
                                                            ' IsValid is checked on the text built so far to
                                                            ' decide whether a ¦ goes before the next tag/value
                                                            ' pair.
                                                            TsfTxt &= IIf(SupExtStrings.IsValid(TsfTxt), "¦", "")
                                                            TsfTxt &= TsfAtr.Tag.ToUpper & "§" & TsfAtr.TextString
                                                        Next
                                                        BlocksDatLst.Add(TsfBlk.Name.ToUpper & "¦" & TsfTxt)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next

                                Case "Delete"

                                    ' Purge Blocks with Defined Names from the Drawing DataBase
                                    TsfLst = New List(Of String)(DelBlkFld.Text.ToUpper.Split({vbCrLf, vbCr, vbLf}, StringSplitOptions.None))
                                    ' Block names are entered one per line, split on line breaks
                                    ' and compared upper-case.
                                    For Each TsfObj In DwgBkt
                                        ' Inserts are erased in every block table record, so
                                        ' nested inserts of a listed block also go. This only
                                        ' happens when DelBlkTog is checked.
                                        TsfBtr = tr.GetObject(TsfObj, OpenMode.ForWrite)
                                        For Each TsfOid In TsfBtr
                                            TsfEnt = tr.GetObject(TsfOid, OpenMode.ForRead)
                                            ' Only block references are looked at. Every other
                                            ' entity in the record is passed over.
                                            If TypeOf (TsfEnt) Is BlockReference Then
                                                If DelBlkTog.Checked = True Then
                                                    TsfBlr = TsfEnt
                                                    If TsfLst.Contains(TsfBlr.Name.ToUpper) Then
                                                        TsfBlr.UpgradeOpen()
                                                        TsfBlr.Erase()
                                                        LstSav = True
                                                    End If
                                                End If
                                            End If
                                        Next
                                    Next
                                    ' Definitions are removed only after some insert was erased in
                                    ' this drawing, as shown by LstSav, so the erased inserts no
                                    ' longer hold them.
                                    If LstSav And TsfLst.Count > 0 Then
                                        TsfOids = New ObjectIdCollection
                                        For Each TsfObj In DwgBkt
                                            TsfBtr = TsfObj.GetObject(OpenMode.ForRead)
                                            If TsfLst.Contains(TsfBtr.Name.ToUpper) Then TsfOids.Add(TsfObj)
                                        Next
                                        ' Purge takes out of TsfOids the ids that are still
                                        ' referenced. What is left are definitions with no
                                        ' remaining inserts, and only those are erased.
                                        DwgDb.Purge(TsfOids)
                                        If TsfOids.Count > 0 Then
                                            For Each TsfOid In TsfOids
                                                TsfBtr = TsfOid.GetObject(OpenMode.ForWrite)
                                                ' The log line is written before the erase is tried.
                                                ' A definition whose erase throws is still logged as
                                                ' removed.
                                                If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Block inserts and definition {1} removed." & vbCrLf, Now.ToString, TsfBtr.Name), True)
                                                Try
                                                    ' A failed erase is ignored, and the loop goes on to
                                                    ' the next definition.
                                                    TsfBtr.Erase()
                                                Catch ex As System.Exception
                                                End Try
                                            Next
                                        End If
                                    End If

                                Case "Extract"

                                    ' Get Object Texts from Drawing
                                    ExtractResults.Text &= StrDup(60, "-") & vbCrLf
                                    ' Each drawing's text is put under a block of 60 dashes, the
                                    ' file path and another 60 dashes, added to what earlier
                                    ' drawings already put in ExtractResults.
                                    ExtractResults.Text &= DwgFil & vbCrLf
                                    ExtractResults.Text &= StrDup(60, "-") & vbCrLf

                                    ' Process Drawing Layouts
                                    For Each LsbOid In DwgBkt
                                        LsbBtr = tr.GetObject(LsbOid, OpenMode.ForWrite)
                                        LsbBtl = False
                                        ' Names starting *MODEL or *PAPER are the layout spaces,
                                        ' including extra paper spaces such as *Paper_Space0.
                                        ' Those spaces have their entities scanned below.
                                        If LsbBtr.Name.ToUpper.StartsWith("*MODEL") Then
                                            LsbBtl = True
                                        ElseIf LsbBtr.Name.ToUpper.StartsWith("*PAPER") Then
                                            LsbBtl = True
                                        ElseIf LsbBtr.Name.ToUpper.StartsWith("*D") Then
                                            ' Anonymous *D records hold the pieces of dimensions.
                                            ' With ExtDim checked, their MText gives each
                                            ' dimension's shown text.
                                            If ExtDim.Checked Then
                                                For Each LsbEoi In LsbBtr
                                                    LsbEnt = tr.GetObject(LsbEoi, OpenMode.ForRead)
                                                    ' The match is on the exact runtime type name.
                                                    ' Objects whose type derives from MText under
                                                    ' another name are not picked up.
                                                    If LsbEnt.GetType().Name = "MText" Then
                                                        LsbMtx = LsbEnt
                                                        LsbTit = LsbMtx.Contents
                                                        ' A leading "\A1;" code is cut off by taking from
                                                        ' the fifth character on, so "\A1;12.50" becomes
                                                        ' "12.50".
                                                        If LsbTit.StartsWith("\A1;") Then LsbTit = Mid(LsbTit, 5, Len(LsbTit) - 4)
                                                        ExtractResults.Text &= LsbTit & vbCrLf
                                                    End If
                                                Next
                                            End If
                                        End If
                                        ' Only entities placed directly in model or paper space
                                        ' are read. Text inside ordinary block definitions is
                                        ' reached only through the attributes of inserts.
                                        If LsbBtl Then
                                            For Each LsbIas In LsbBtr
                                                LsbEas = tr.GetObject(LsbIas, OpenMode.ForRead)
                                                ' Each kind is chosen by its exact type name, and
                                                ' every kind has its own checkbox.
                                                LstNam = LsbEas.GetType().Name
                                                Select Case LstNam
                                                    Case "BlockReference"
                                                        LsbBlr = LsbEas
                                                        If ExtAtt.Checked Then
                                                            If LsbBlr.AttributeCollection.Count > 0 Then
                                                                LsbAtm = LsbBlr.AttributeCollection
                                                                For Each LsbAti In LsbAtm
                                                                    LsbAtr = LsbAti.GetObject(OpenMode.ForWrite)
                                                                    ExtractResults.Text &= LsbAtr.TextString & vbCrLf
                                                                Next
                                                            End If
                                                        End If
                                                    Case "Leader"
                                                        If ExtLea.Checked Then
                                                            ' A leader whose annotation is missing, or is not
                                                            ' MText, throws on the lookup or the cast. It is
                                                            ' then skipped without output.
                                                            Try
                                                                LsbLea = LsbEas
                                                                LsbLem = tr.GetObject(LsbLea.Annotation, OpenMode.ForRead)
                                                                ExtractResults.Text &= LsbLem.Text & vbCrLf
                                                            Catch ex As System.Exception
                                                            End Try
                                                        End If
                                                    Case "MLeader"
                                                        If ExtLea.Checked Then
                                                            LsbMlr = LsbEas
                                                            LsbMlm = LsbMlr.MText
                                                            ' A leader with block content has no MText.
                                                            If LsbMlm IsNot Nothing Then ExtractResults.Text &= LsbMlm.Text & vbCrLf
                                                        End If
                                                    Case "MText"
                                                        If ExtMtx.Checked Then
                                                            LsbMtx = LsbEas
                                                            ExtractResults.Text &= LsbMtx.Text & vbCrLf
                                                        End If
                                                    Case "Table"
                                                        If ExtTbl.Checked Then
                                                            LsbMta = LsbEas
                                                            ' Each table row becomes one line, with cells joined
                                                            ' by tabs and formatting codes stripped. A 3 by 2
                                                            ' table gives three lines of the form "a<TAB>b".
                                                            For LsbTrw = 0 To LsbMta.Rows.Count - 1
                                                                LsbTln = ""
                                                                For LsbTcl = 0 To LsbMta.Columns.Count - 1
                                                                    LsbTln &= IIf(SupExtStrings.IsValid(LsbTln), vbTab, "")
                                                                    LsbTln &= LsbMta.TextString(LsbTrw, LsbTcl, FormatOption.IgnoreMtextFormat)
                                                                Next
                                                                ExtractResults.Text &= LsbTln & vbCrLf
                                                            Next
                                                        End If
                                                    Case "DBText"
                                                        If ExtTxt.Checked Then
                                                            LsbIdt = LsbEas
                                                            LsbTit = LsbIdt.TextString
                                                            ExtractResults.Text &= LsbTit & vbCrLf
                                                        End If
                                                End Select
                                            Next
                                        End If
                                    Next

                                    'Process Drawing Properties
                                    LstDsi = New DatabaseSummaryInfoBuilder(DwgDb.SummaryInfo)
                                    If ExtTit.Checked Then ExtractResults.Text &= LstDsi.Title & vbCrLf
                                    If ExtSub.Checked Then ExtractResults.Text &= LstDsi.Subject & vbCrLf
                                    If ExtAut.Checked Then ExtractResults.Text &= LstDsi.Author & vbCrLf
                                    If ExtKey.Checked Then ExtractResults.Text &= LstDsi.Keywords & vbCrLf
                                    If ExtCom.Checked Then ExtractResults.Text &= LstDsi.Comments & vbCrLf
                                    If ExtLsb.Checked Then ExtractResults.Text &= LstDsi.LastSavedBy & vbCrLf
                                    If ExtRev.Checked Then ExtractResults.Text &= LstDsi.RevisionNumber & vbCrLf
                                    ' Custom properties are always written, one Key=Value line
                                    ' each, no matter which checkboxes are set.
                                    LstSms = LstDsi.CustomPropertyTable
                                    For Each LsbDcy In LstSms
                                        LsbTxt = LsbDcy.Key & "=" & LsbDcy.Value
                                        ExtractResults.Text &= LsbTxt & vbCrLf
                                    Next

                                Case "Layer"

                                    ' Process Drawing Layers
                                    For PrgIdx = 0 To LayerPrcGrd.RowCount - 1
                                        ' Each LayerPrcGrd row describes one layer in fixed column
                                        ' order. Column 0 is the existing name, column 1 the new
                                        ' name, and columns 2 to 10 are on, frozen, locked, color,
                                        ' linetype, lineweight, plot style, plot and description.
                                        ' An empty cell leaves that property unchanged.
                                        PrgNam = LayerPrcGrd.Item(0, PrgIdx).Value
                                        PrgChg = LayerPrcGrd.Item(1, PrgIdx).Value
                                        PrgCon = LayerPrcGrd.Item(2, PrgIdx).Value
                                        PrgFzn = LayerPrcGrd.Item(3, PrgIdx).Value
                                        PrgLck = LayerPrcGrd.Item(4, PrgIdx).Value
                                        PrgCol = LayerPrcGrd.Item(5, PrgIdx).Value
                                        PrgLtp = LayerPrcGrd.Item(6, PrgIdx).Value
                                        PrgWgt = LayerPrcGrd.Item(7, PrgIdx).Value
                                        PrgPsn = LayerPrcGrd.Item(8, PrgIdx).Value
                                        PrgPlt = LayerPrcGrd.Item(9, PrgIdx).Value
                                        PrgDsc = LayerPrcGrd.Item(10, PrgIdx).Value

                                        ' Rows naming a layer that does not exist in this drawing
                                        ' are skipped with no message.
                                        If DwgLyt.Has(PrgNam) Then
                                            LstLys = tr.GetObject(DwgLyt(PrgNam), OpenMode.ForWrite)
                                            ' The rename is done only when the new name is free.
                                            ' Otherwise a message goes to the editor and the rest
                                            ' of the row is still applied to the old layer. Later
                                            ' rows must use the new name to find the renamed
                                            ' layer.
                                            If String.IsNullOrEmpty(PrgChg) = False Then
                                                If DwgLyt.Has(PrgChg) = False Then
                                                    LstLys.Name = PrgChg
                                                Else
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "Layer Rename [" & PrgNam & "] to [" & PrgChg & "] Failed", True)
                                                End If
                                            End If
                                            ' The column is tested against "N" exactly, so only an
                                            ' upper-case N turns the layer off. Any other
                                            ' non-empty text turns it on. Frozen and locked work
                                            ' the same way with "Y".
                                            If String.IsNullOrEmpty(PrgCon) = False Then LstLys.IsOff = IIf(PrgCon = "N", True, False)
                                            If String.IsNullOrEmpty(PrgFzn) = False Then LstLys.IsFrozen = IIf(PrgFzn = "Y", True, False)
                                            If String.IsNullOrEmpty(PrgLck) = False Then LstLys.IsLocked = IIf(PrgLck = "Y", True, False)
                                            If String.IsNullOrEmpty(PrgCol) = False Then
                                                ' "255,0,0" is split into three parts and used as a
                                                ' true color, while a single number such as "7" is
                                                ' used as an index color. A comma list without
                                                ' exactly three parts, or any other text, leaves the
                                                ' color as it was.
                                                If PrgCol.Contains(",") Then
                                                    PrgRgb = New List(Of String)(PrgCol.Split(","c))
                                                    If PrgRgb.Count = 3 Then
                                                        LstLys.Color = Teigha.Colors.Color.FromRgb(PrgRgb(0), PrgRgb(1), PrgRgb(2))
                                                    End If
                                                ElseIf IsNumeric(PrgCol) Then
                                                    LstLys.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, PrgCol)
                                                End If
                                            End If
                                            If String.IsNullOrEmpty(PrgLtp) = False Then
                                                ' The IsWriteEnabled check means the linetype table
                                                ' is upgraded only once. It then stays open for
                                                ' write for all later rows of this drawing.
                                                If DwgLtt.IsWriteEnabled = False Then DwgLtt.UpgradeOpen()
                                                If DwgLtt.Has(PrgLtp) Then
                                                    ' CONTINUOUS is found in any letter case through the
                                                    ' helper, not by its table name. Other linetypes are
                                                    ' looked up by name.
                                                    If PrgLtp.ToUpper = "CONTINUOUS" Then
                                                        LstLys.LinetypeObjectId = SymbolUtilityServices.GetLinetypeContinuousId(DwgDb)
                                                    Else
                                                        LstLys.LinetypeObjectId = DwgLtt(PrgLtp)
                                                    End If
                                                Else
                                                    ' A linetype missing from the drawing is loaded by
                                                    ' name from ACAD.LIN. If loading fails, or the name
                                                    ' is not in that file, the layer keeps its linetype
                                                    ' and nothing is reported.
                                                    Try
                                                        DwgDb.LoadLineTypeFile(PrgLtp, "ACAD.LIN")
                                                        If DwgLtt.Has(PrgLtp) Then LstLys.LinetypeObjectId = DwgLtt(PrgLtp)
                                                    Catch ex As System.Exception
                                                    End Try
                                                End If
                                            End If
                                            ' The lineweight text is turned into a lineweight by
                                            ' WeightIndex before it is assigned.
                                            If String.IsNullOrEmpty(PrgWgt) = False Then LstLys.LineWeight = SupGenWeights.WeightIndex(PrgWgt)
                                            If String.IsNullOrEmpty(PrgPsn) = False Then LstLys.PlotStyleName = PrgPsn
                                            If String.IsNullOrEmpty(PrgPlt) = False Then
                                                ' Here "Y" and "N" are compared in any case. Any
                                                ' other text leaves the plot setting as it is.
                                                If PrgPlt.ToUpper = "Y" Then LstLys.IsPlottable = True
                                                If PrgPlt.ToUpper = "N" Then LstLys.IsPlottable = False
                                            End If
                                            If String.IsNullOrEmpty(PrgDsc) = False Then LstLys.Description = PrgDsc
                                            ' The drawing is marked for saving for every layer row
                                            ' that was found, even if every optional cell in the
                                            ' row was empty.
                                            LstSav = True
                                        End If
                                    Next

                                Case "PropSet"

                                    ' Process Drawing Properties
                                    LstDsi = New DatabaseSummaryInfoBuilder(DwgDb.SummaryInfo)
                                    ' Each checked property is set from its text box through
                                    ' PrpGetString. Unchecked ones keep the drawing's current
                                    ' value.
                                    If PrpTit.Checked Then LstDsi.Title = PrpGetString(PrpFL1.Text)
                                    If PrpSub.Checked Then LstDsi.Subject = PrpGetString(PrpFL2.Text)
                                    If PrpAut.Checked Then LstDsi.Author = PrpGetString(PrpFL3.Text)
                                    If PrpKey.Checked Then LstDsi.Keywords = PrpGetString(PrpFL4.Text)
                                    If PrpCom.Checked Then LstDsi.Comments = PrpGetString(PrpFL5.Text)
                                    If PrpHlb.Checked Then LstDsi.HyperlinkBase = PrpGetString(PrpFL6.Text)
                                    If PrpLsb.Checked Then LstDsi.LastSavedBy = PrpGetString(PrpFL7.Text)
                                    If PrpRev.Checked Then LstDsi.RevisionNumber = PrpGetString(PrpFL8.Text)
                                    ' The loop stops one row short of RowCount, leaving out the
                                    ' grid's last row. So RowCount > 1 means there is at least one
                                    ' row to use.
                                    If PrpGrd.RowCount > 1 Then
                                        LstSms = LstDsi.CustomPropertyTable
                                        For LstIdx = 0 To PrpGrd.RowCount - 2
                                            LstLok = False
                                            LstNam = PrpGrd.Item(0, LstIdx).Value       ' Property name 
                                            LstVal = PrpGrd.Item(1, LstIdx).Value       ' Property value
                                            LstOif = PrpGetString(LstVal)
                                            ' Names are matched without regard to case. When a
                                            ' match is found, its stored key is reused, so a grid
                                            ' name "client" updates an existing "Client" rather
                                            ' than adding a second entry.
                                            For Each LstKey In LstSms.Keys
                                                If LstKey.ToUpper = LstNam.ToUpper Then
                                                    LstNam = LstKey
                                                    LstLok = True
                                                    Exit For
                                                End If
                                            Next
                                            ' An existing key has its value replaced, and a new
                                            ' name is added.
                                            If LstLok Then
                                                LstSms.Item(LstNam) = LstOif
                                            Else
                                                LstSms.Add(LstNam, LstOif)
                                            End If

                                        Next
                                    End If
                                    DwgDb.SummaryInfo = LstDsi.ToDatabaseSummaryInfo       ' This MUST Be Done In Order To Save Properties
                                    LstSav = True

                                Case "Purge"

                                    If PurDic.Checked Then
                                        ' Every entry of the named objects dictionary is tested.
                                        ' The keys to remove are gathered in PurKey so the
                                        ' dictionary is not changed while it is being walked.
                                        PurDtc = tr.GetObject(DwgDb.NamedObjectsDictionaryId, OpenMode.ForWrite)
                                        Dim PurKey As New List(Of String)
                                        For Each PurDcy In PurDtc
                                            LstDel = False
                                            ' PurAll marks every entry. With PurSpc, an entry is
                                            ' marked when any include pattern matches and then
                                            ' unmarked when any exclude pattern matches, so an
                                            ' exclude always wins over an include.
                                            If PurAll.Checked Then
                                                LstDel = True
                                            ElseIf PurSpc.Checked Then
                                                'Load Include Items
                                                For Each PurItm As String In IncLst
                                                    If PurItm.StartsWith("*") AndAlso PurItm.EndsWith("*") Then
                                                        ' A pattern wrapped in asterisks is a plain
                                                        ' substring test after the asterisks are cut off,
                                                        ' for example "*XREF*" matches the key MY_XREF_DATA.
                                                        ' A lone "*" becomes an empty string, which every
                                                        ' key contains.
                                                        PurItm = PurItm.Substring(1, Math.Max(PurItm.Length - 2, 0))
                                                        If PurDcy.Key.ToString.ToUpper.Contains(PurItm) Then
                                                            LstDel = True
                                                        Else
                                                            Continue For
                                                        End If
                                                    Else
                                                        ' Any other non-empty include item is used as a
                                                        ' regular expression against the upper-cased key.
                                                        ' The first include that matches ends the search.
                                                        If PurItm.Length > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(PurDcy.Key.ToString.ToUpper, PurItm) Then
                                                            LstDel = True
                                                        Else
                                                            Continue For
                                                        End If
                                                    End If
                                                    Exit For
                                                Next
                                                'Load Exclude Items
                                                For Each PurItm As String In ExcLst
                                                    ' The exclude patterns use the same two forms as the
                                                    ' includes, and the first match clears the mark.
                                                    If PurItm.StartsWith("*") AndAlso PurItm.EndsWith("*") Then
                                                        PurItm = PurItm.Substring(1, Math.Max(PurItm.Length - 2, 0))
                                                        If PurDcy.Key.ToString.ToUpper.Contains(PurItm) Then
                                                            LstDel = False
                                                        Else
                                                            Continue For
                                                        End If
                                                    Else
                                                        If System.Text.RegularExpressions.Regex.IsMatch(PurDcy.Key.ToString.ToUpper, PurItm) Then
                                                            LstDel = False
                                                        Else
                                                            Continue For
                                                        End If
                                                    End If
                                                    Exit For
                                                Next
                                            End If
                                            ' Keys are stored as strings and removed in the next
                                            ' loop, after the walk through the dictionary has
                                            ' ended.
                                            If LstDel Then PurKey.Add(PurDcy.Key.ToString)
                                        Next
                                        ' Each removed entry marks the drawing for saving.
                                        For Each DelKey As String In PurKey
                                            PurDtc.Remove(DelKey)
                                            LstSav = True
                                        Next
                                    End If
                                    If PurBla.Checked Then ' Purge Unnamed Blocks
                                        PurBta = DwgDb.BlockTableId.GetObject(OpenMode.ForRead)
                                        For Each PurBoi In PurBta
                                            PurBtr = tr.GetObject(PurBoi, OpenMode.ForRead)
                                            ' Block records with an empty name get a new name made
                                            ' from "BLANK_" and DateTimeKey. They are renamed, not
                                            ' erased.
                                            If PurBtr.Name = "" Then
                                                PurBtr.UpgradeOpen()
                                                PurBtr.Name = "BLANK_" & SupExtDateTime.DateTimeKey(Nothing)
                                                LstSav = True
                                                If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Blank block renamed to {1}" & vbCrLf, Now.ToString, PurBtr.Name), True)
                                            End If
                                        Next
                                    End If

                                    If PurDot.Checked Then '  Purge Draw Order Tables
                                        For Each PurBoi In DwgBkt
                                            PurBtr = PurBoi.GetObject(OpenMode.ForRead)
                                            ' The draw order table is erased only for records that
                                            ' have an extension dictionary.
                                            If PurBtr.ExtensionDictionary.IsValid Then
                                                PurDrw = PurBtr.DrawOrderTableId.GetObject(OpenMode.ForWrite)
                                                PurDrw.Erase()
                                                LstSav = True
                                            End If
                                        Next
                                    End If

                                    If PurFlt.Checked Then '   Purge Filters
                                        Dim LayFil As LayerFilter = Nothing
                                        Dim FilTre As LayerFilterTree = DwgDb.LayerFilters
                                        Dim FilSub As LayerFilterCollection = FilTre.Root.NestedFilters
                                        ' Counting down keeps the indexes of unvisited filters
                                        ' stable while items are removed. Filters with
                                        ' AllowDelete False are kept.
                                        For PurRwm = FilSub.Count - 1 To 0 Step -1
                                            LayFil = FilSub(PurRwm)
                                            If LayFil.AllowDelete Then
                                                FilSub.Remove(LayFil)
                                                LstSav = True
                                            End If
                                        Next
                                        ' The filter tree is assigned back to the database so the
                                        ' removals are stored in the drawing.
                                        DwgDb.LayerFilters = FilTre
                                    End If
                                    If PurSta.Checked Then ' Purge States
                                        Dim DwgLsm As LayerStateManager = DwgDb.LayerStateManager
                                        ' Asking for the layer states dictionary with True creates
                                        ' it when it is missing, so the loop always has a
                                        ' dictionary to walk. Every state in it is deleted.
                                        Dim DwgLsd As DBDictionary = tr.GetObject(DwgDb.LayerStateManager.LayerStatesDictionaryId(True), OpenMode.ForRead)
                                        For Each DwgDcy As DictionaryEntry In DwgLsd
                                            DwgLsm.DeleteLayerState(DwgDcy.Key)
                                            LstSav = True
                                        Next
                                    End If
                                    If PurLmn.Checked Then ' Purge AutoLisp Function Data
                                        PurRat = tr.GetObject(DwgDb.RegAppTableId, OpenMode.ForRead)
                                        ' This only applies when the drawing has a registered
                                        ' application named "RAK".
                                        If PurRat.Has("RAK") Then
                                            Dim PurRbf As ResultBuffer = New ResultBuffer
                                            PurRbf.Add(New TypedValue(1001, "RAK"))
                                            PurLyt = DwgDb.LayerTableId.GetObject(OpenMode.ForRead)
                                            For Each PurLoi In PurLyt
                                                PurLyr = tr.GetObject(PurLoi, OpenMode.ForWrite)
                                                ' An xdata buffer holding only the 1001 application
                                                ' name clears that application's data from each
                                                ' layer. The xdata of other applications on the
                                                ' layer is kept.
                                                PurLyr.XData = PurRbf
                                            Next
                                            LstSav = True
                                        End If
                                    End If

                                    ' Only entities placed directly in model or paper space are
                                    ' checked. Anything on a locked layer is left alone.
                                    If PurEmp.Checked = True Or PurZer.Checked = True Then
                                        For Each PurBoi In DwgBkt
                                            PurBtr = tr.GetObject(PurBoi, OpenMode.ForWrite)
                                            If PurBtr.Name.ToUpper.StartsWith("*MODEL") Or PurBtr.Name.ToUpper.StartsWith("*PAPER") Then
                                                For Each PurEoi In PurBtr
                                                    PurEnt = tr.GetObject(PurEoi, OpenMode.ForRead)
                                                    ' The layer is found by the entity's layer name in
                                                    ' the layer table read at the start of the file.
                                                    PurLyr = tr.GetObject(DwgLyt(PurEnt.Layer), OpenMode.ForRead)    ' Determine if Layer is Locked
                                                    If Not PurLyr.IsLocked Then
                                                        Select Case PurEnt.GetType().Name
                                                            Case "DBText"
                                                                If PurEmp.Checked Then
                                                                    PurTxd = PurEnt
                                                                    If PurTxd.TextString = "" Then
                                                                        PurTxd.UpgradeOpen()
                                                                        PurTxd.Erase()
                                                                        LstSav = True
                                                                    End If
                                                                End If
                                                            Case "MText"
                                                                If PurEmp.Checked Then
                                                                    PurMtx = PurEnt
                                                                    ' An MText counts as empty when its contents are
                                                                    ' blank or hold nothing but the "\A1;" alignment
                                                                    ' code.
                                                                    If PurMtx.Contents = "" Or PurMtx.Contents = "\A1;" Then
                                                                        PurMtx.UpgradeOpen()
                                                                        PurMtx.Erase()
                                                                        LstSav = True
                                                                    End If
                                                                End If
                                                            Case Else
                                                                If PurZer.Checked Then
                                                                    Try
                                                                        ' Entities that are not curves fail the cast and are
                                                                        ' skipped through the Catch. A curve is erased only
                                                                        ' when its length at the end parameter is exactly 0.
                                                                        PurCrv = PurEnt
                                                                        If PurCrv.GetDistanceAtParameter(PurCrv.EndParam) = 0 Then
                                                                            PurEnt.UpgradeOpen()
                                                                            PurEnt.Erase()
                                                                            LstSav = True
                                                                        End If
                                                                    Catch ex As System.Exception
                                                                    End Try
                                                                End If
                                                        End Select
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If

                                    ' A stop request here abandons the whole drawing, including
                                    ' the purge steps already done above, because the transaction
                                    ' is not committed.
                                    If PrcAct = False Then Exit Sub

                                    If PurGrp.Checked Then
                                        PurDtc1 = tr.GetObject(DwgDb.GroupDictionaryId, OpenMode.ForWrite)
                                        For Each PurDcy1 In PurDtc1
                                            PurGpe = tr.GetObject(PurDcy1.Value, OpenMode.ForWrite)
                                            ' Groups with no entities are erased whenever PurGrp
                                            ' is checked. Groups that have members are erased only
                                            ' when PurGrA is also checked.
                                            If PurGpe.NumEntities = 0 Then
                                                PurGpe.Erase()
                                                LstSav = True
                                            Else
                                                If PurGrA.Checked Then
                                                    PurGpe.Erase()
                                                    LstSav = True
                                                End If
                                            End If
                                        Next
                                    End If
                                    If PurPcf.Checked Then
                                        PurDtc2 = tr.GetObject(DwgDb.PlotSettingsDictionaryId, OpenMode.ForWrite)
                                        Dim PurPid As New List(Of ObjectId)
                                        For Each PurDcy2 In PurDtc2
                                            ' Every plot settings entry is listed by id first,
                                            ' then removed from the dictionary in a second loop.
                                            PurPst = tr.GetObject(PurDcy2.Value, OpenMode.ForRead)
                                            PurPid.Add(PurPst.Id)
                                        Next
                                        For Each DelPid As ObjectId In PurPid
                                            PurDtc2.Remove(DelPid)
                                            LstSav = True
                                        Next
                                    End If

                                    ' This one collection gathers candidates from all the tables
                                    ' checked below. The repeated purge loop then works through
                                    ' them together.
                                    TsfOids = New ObjectIdCollection

                                    'Load Data For Purge Of Applications, Annotation Scales, Blocks, Dimension Styles, Linetypes, Text Styles, Ucs and Views

                                    If PurAid.Checked Then
                                        PurRat = tr.GetObject(DwgDb.RegAppTableId, OpenMode.ForRead)
                                        For Each PurAoi In PurRat
                                            PurEry = tr.GetObject(PurAoi, OpenMode.ForRead)
                                            ' Records that come from external references are added
                                            ' only when PurDep is checked. Local records are
                                            ' always added.
                                            If PurEry.IsDependent = False Then
                                                TsfOids.Add(PurAoi)
                                            Else
                                                If PurDep.Checked Then TsfOids.Add(PurAoi)
                                            End If
                                        Next
                                    End If
                                    If PurAnn.Checked Then
                                        PurOcm = DwgDb.ObjectContextManager
                                        If PurOcm IsNot Nothing Then
                                            ' Annotation scales are not table records, so each
                                            ' scale context is turned into an ObjectId from its
                                            ' UniqueIdentifier to join the same list.
                                            PurOcc = PurOcm.GetContextCollection("ACDB_ANNOTATIONSCALES")
                                            If PurOcc IsNot Nothing Then
                                                For Each PurCtx In PurOcc
                                                    If TypeOf PurCtx Is AnnotationScale Then
                                                        TsfOids.Add(New ObjectId(PurCtx.UniqueIdentifier))
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                    If PurBlk.Checked Then
                                        PurBta = DwgDb.BlockTableId.GetObject(OpenMode.ForRead)
                                        For Each PurBoi In PurBta
                                            PurBtr = tr.GetObject(PurBoi, OpenMode.ForRead)
                                            If PurBtr.IsDependent = False Then
                                                TsfOids.Add(PurBoi)
                                            Else
                                                If PurDep.Checked Then TsfOids.Add(PurBoi)
                                            End If
                                        Next
                                    End If
                                    If PurDim.Checked Then
                                        PurDst = tr.GetObject(DwgDb.DimStyleTableId, OpenMode.ForRead)
                                        For Each PurDoi In PurDst
                                            PurDky = tr.GetObject(PurDoi, OpenMode.ForRead)
                                            If PurDky.IsDependent = False Then
                                                TsfOids.Add(PurDoi)
                                            Else
                                                If PurDep.Checked Then TsfOids.Add(PurDoi)
                                            End If
                                        Next
                                    End If
                                    If PurLtp.Checked Then
                                        PurLty = tr.GetObject(DwgDb.LinetypeTableId, OpenMode.ForRead)
                                        For Each PurLti In PurLty
                                            PurLtr = tr.GetObject(PurLti, OpenMode.ForRead)
                                            If PurLtr.IsDependent = False Then
                                                TsfOids.Add(PurLti)
                                            Else
                                                If PurDep.Checked Then TsfOids.Add(PurLti)
                                            End If
                                        Next
                                    End If
                                    If PurSty.Checked Then
                                        PurTxt = tr.GetObject(DwgDb.TextStyleTableId, OpenMode.ForRead)
                                        For Each PurTxi In PurTxt
                                            PurTxy = tr.GetObject(PurTxi, OpenMode.ForRead)
                                            If PurTxy.IsDependent = False Then
                                                TsfOids.Add(PurTxi)
                                            Else
                                                If PurDep.Checked Then TsfOids.Add(PurTxi)
                                            End If
                                        Next
                                    End If
                                    If PurUcs.Checked Then
                                        PurUct = tr.GetObject(DwgDb.UcsTableId, OpenMode.ForRead)
                                        For Each PurUci In PurUct
                                            PurUcy = tr.GetObject(PurUci, OpenMode.ForRead)
                                            If PurUcy.IsDependent = False Then
                                                TsfOids.Add(PurUci)
                                            Else
                                                If PurDep.Checked Then TsfOids.Add(PurUci)
                                            End If
                                        Next
                                    End If
                                    If PurVue.Checked Then
                                        PurVwt = tr.GetObject(DwgDb.ViewTableId, OpenMode.ForRead)
                                        For Each PurVui In PurVwt
                                            PurVwy = tr.GetObject(PurVui, OpenMode.ForRead)
                                            If PurVwy.IsDependent = False Then
                                                TsfOids.Add(PurVui)
                                            Else
                                                If PurDep.Checked Then TsfOids.Add(PurVui)
                                            End If
                                        Next
                                    End If

                                    ' Purging is repeated because erasing one item can free others
                                    ' it was using. For example, erasing an unused block can leave
                                    ' the text style it used unreferenced. That style is then
                                    ' purged in the next pass.
                                    If TsfOids.Count > 0 Then
                                        Dim PurLpc As Integer = 0
                                        Dim PurExi As Boolean = False
                                        Do
                                            PurLpc += 1
                                            ' PurPtx is a copy of every candidate before Purge
                                            ' trims TsfOids. Ids that are erased are dropped from
                                            ' it, so it ends up holding what is still left to try.
                                            Dim PurPtx As New ObjectIdCollection
                                            For Each PurTid In TsfOids
                                                PurPtx.Add(PurTid)
                                            Next
                                            ' After this call TsfOids holds only the ids that
                                            ' nothing references. When it comes back empty, no
                                            ' further progress is possible and the loop ends.
                                            DwgDb.Purge(TsfOids)
                                            If TsfOids.Count > 0 Then
                                                For Each PurTid In TsfOids
                                                    PurObj = tr.GetObject(PurTid, OpenMode.ForWrite)
                                                    Try
                                                        PurObj.Erase()
                                                        PurPtx.Remove(PurTid)
                                                        LstSav = True
                                                    Catch ex As System.Exception
                                                    End Try
                                                Next
                                                ' The next pass starts from the candidates that were
                                                ' not erased, whether they were referenced or their
                                                ' erase failed.
                                                TsfOids.Clear()
                                                For Each PurTid In PurPtx
                                                    TsfOids.Add(PurTid)
                                                Next
                                            Else
                                                PurExi = True
                                            End If
                                            ' The loop stops after at most 25 passes, even if
                                            ' Purge keeps returning ids.
                                            If PurLpc >= 25 Then PurExi = True
                                        Loop Until PurExi
                                    End If
                                    If PurLay.Checked Then
                                        For Each PurLoi In DwgLyt
                                            PurLyr = tr.GetObject(PurLoi, OpenMode.ForRead)
                                            If PurLyr.IsDependent = False Then
                                                TsfOids.Add(PurLoi)
                                            Else
                                                If PurDep.Checked Then TsfOids.Add(PurLoi)
                                            End If
                                        Next
                                        ' TsfOids is reused here, so it still holds anything left
                                        ' from the loop above, with the layers added after it.
                                        ' Purge narrows it to items with no references, and each
                                        ' of those is erased.
                                        DwgDb.Purge(TsfOids)
                                        For Each PurLoi In TsfOids                              ' Layers Must Be Done Individually
                                            PurObj = tr.GetObject(PurLoi, OpenMode.ForWrite)    ' They Cannot Be Purged In A Group
                                            PurObj.Erase()
                                            LstSav = True
                                        Next
                                        LstSav = True
                                    End If

                                Case "Redefine"

                                    ' Redefine Block Attributes
                                    For RedRow = 0 To RedGrd.RowCount - 1
                                        ' Each RedGrd row pairs a block name with the drawing file
                                        ' that holds its new definition. Rows whose file does not
                                        ' exist are skipped.
                                        RefImn = RedGrd.Item(0, RedRow).Value   ' Block Name
                                        RefNew = RedGrd.Item(1, RedRow).Value   ' Replace Drawing
                                        If File.Exists(RefNew) Then
                                            RefBoi = ObjectId.Null
                                            ' let the nested using close the database
                                            Using RefDdb As New Database(False, False)
                                                ' Any failure to read the source drawing or insert
                                                ' it is reported to the editor. RefBoi then stays
                                                ' null, so the insert update below is skipped for
                                                ' that row.
                                                Try
                                                    RefDdb.ReadDwgFile(RefNew, IO.FileShare.Read, True, "")
                                                    ' The whole source drawing is brought in as the
                                                    ' block definition named in column 0, replacing a
                                                    ' definition of the same name. The call returns the
                                                    ' id of that block record.
                                                    RefBoi = DwgDb.Insert(RefImn, RefDdb, False)
                                                    If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Block {1} redefined from drawing {2}" & vbCrLf, Now.ToString, RefImn, RefNew), True)
                                                    LstSav = True
                                                Catch ex As System.Exception
                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Redefining [" & RefImn & "] in [" & DwgFil & "]", True)
                                                End Try
                                            End Using


                                            ' Only after a successful redefinition, and only when
                                            ' RedIns is checked, are the existing inserts rebuilt
                                            ' to match the new attribute definitions.
                                            If RefBoi.IsValid Then
                                                If RedIns.Checked Then
                                                    ' The block and its inserts are opened even when
                                                    ' they sit on locked layers, since the third
                                                    ' argument forces the open.
                                                    RefBtr = RefBoi.GetObject(OpenMode.ForWrite, False, True)
                                                    For Each RefBno In RefBtr.GetBlockReferenceIds(True, False)
                                                        RefBkf = RefBno.GetObject(OpenMode.ForWrite, False, True)
                                                        ' The current attribute values are read from the
                                                        ' insert before the old attributes are erased. They
                                                        ' are then copied into the new attributes by tag.
                                                        RedAvx = SupExtBlockRef.GetAttributes(RefBkf)
                                                        If RefBkf.AttributeCollection.Count > 0 Then
                                                            ' Both dictionaries ignore case, so a tag stored as
                                                            ' "Rev" is still found when looked up as "REV".
                                                            RedAws = New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
                                                            RedBpt = New Dictionary(Of String, Point3d)(StringComparer.OrdinalIgnoreCase)
                                                            For Each RedAti In RefBkf.AttributeCollection
                                                                RedABt = RedAti.GetObject(OpenMode.ForWrite, False, True)
                                                                If RedABt.IsMTextAttribute Then
                                                                    RedMta = RedABt.MTextAttribute
                                                                    RedAws.Add(RedABt.Tag, RedMta.Width)
                                                                Else
                                                                    RedAws.Add(RedABt.Tag, RedABt.WidthFactor)
                                                                    RedBpt.Add(RedABt.Tag, RedABt.Position)
                                                                End If
                                                                ' Each old attribute is erased once its width and
                                                                ' position are recorded. Multiline attributes give
                                                                ' their MText width and no position.
                                                                RedABt.Erase()
                                                            Next
                                                            For Each RedOid In RefBtr
                                                                RedEnt = tr.GetObject(RedOid, OpenMode.ForWrite, False, True)
                                                                ' One new attribute is built for every attribute
                                                                ' definition in the redefined block, placed with the
                                                                ' insert's transform. Tags that had no old value
                                                                ' keep the definition's default text.
                                                                If TypeOf RedEnt Is AttributeDefinition Then
                                                                    RedAdf = RedEnt
                                                                    Using RedAdf
                                                                        Using RedIdy As New AttributeReference
                                                                            RedIdy.SetDatabaseDefaults(DwgDb)
                                                                            RedIdy.SetAttributeFromBlock(RedAdf, RefBkf.BlockTransform)
                                                                            ' The old value is used only when the tag existed
                                                                            ' before and had a value. Only in that case are the
                                                                            ' width and position options applied.
                                                                            If RedAvx.ContainsKey(RedIdy.Tag.ToUpper) AndAlso RedAvx(RedIdy.Tag.ToUpper) IsNot Nothing Then
                                                                                ' The working database is pointed at this drawing
                                                                                ' for the text change and the alignment step, then
                                                                                ' set back to the previous one.
                                                                                RedWrk = HostApplicationServices.WorkingDatabase
                                                                                HostApplicationServices.WorkingDatabase = DwgDb
                                                                                RedIdy.TextString = RedAvx(RedIdy.Tag.ToUpper)
                                                                                RedIdy.AdjustAlignment(DwgDb)
                                                                                HostApplicationServices.WorkingDatabase = RedWrk
                                                                                ' With RedWid checked, the old width is put back, as
                                                                                ' the MText width for multiline attributes or as the
                                                                                ' width factor for single-line ones.
                                                                                If RedWid.Checked AndAlso RedAws.ContainsKey(RedIdy.Tag) Then
                                                                                    If RedIdy.IsMTextAttribute = True Then
                                                                                        RedMtn = RedIdy.MTextAttribute
                                                                                        RedMtn.Width = RedAws(RedIdy.Tag)
                                                                                        RedIdy.MTextAttribute = RedMtn
                                                                                    Else
                                                                                        RedIdy.WidthFactor = RedAws(RedIdy.Tag)
                                                                                    End If
                                                                                End If
                                                                                If RedPos.Checked AndAlso RedBpt.ContainsKey(RedIdy.Tag) AndAlso SupExtPoint3d.IsValid(RedBpt(RedIdy.Tag)) Then
                                                                                    ' The displacement runs from the new default
                                                                                    ' position to the recorded old one. For example, new
                                                                                    ' (10,5,0) and old (12,5,0) give a move of (2,0,0),
                                                                                    ' which puts the attribute back where it was.
                                                                                    RedDir = RedIdy.Position.GetVectorTo(RedBpt(RedIdy.Tag))
                                                                                    RedIdy.TransformBy(Matrix3d.Displacement(RedDir))
                                                                                End If
                                                                                LstSav = True
                                                                            End If
                                                                            ' The new attribute is appended to the insert and
                                                                            ' then added to the transaction, and its fields are
                                                                            ' updated against the insert.
                                                                            RefBkf.AttributeCollection.AppendAttribute(RedIdy)
                                                                            tr.AddNewlyCreatedDBObject(RedIdy, True)
                                                                            SupExtAttributeRef.FieldUpdate(RedIdy, RefBkf.ObjectId)
                                                                            If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Block {1}, Attribute Tag {2}, value {3} added to insert." & vbCrLf, Now.ToString, RefImn, RedIdy.Tag, RedIdy.TextString), True)
                                                                        End Using
                                                                    End Using
                                                                End If
                                                            Next
                                                        End If

                                                    Next
                                                End If

                                            End If

                                        End If

                                    Next


                                Case "Rename"

                                    'Rename Dimstyle and blocks
                                    For RenIdc = 0 To RenGrd.RowCount - 1
                                        ' Each RenGrd row is a type, an old name and a new name.
                                        ' Rows with an unknown type do nothing.
                                        RenTyp = RenGrd.Item(0, RenIdc).Value   ' Item Type
                                        RenOvr = RenGrd.Item(1, RenIdc).Value   ' Old Name
                                        RenNvr = RenGrd.Item(2, RenIdc).Value   ' New Name
                                        Select Case RenTyp
                                            Case "Block"
                                                ' Rename Block Definitions
                                                RenTbt = DwgDb.BlockTableId.GetObject(OpenMode.ForRead)
                                                ' For table-based types the rename happens only when
                                                ' the old name exists and the new one is not already
                                                ' taken. Otherwise the row is skipped without a
                                                ' message.
                                                If RenTbt.Has(RenOvr) Then
                                                    If RenTbt.Has(RenNvr) = False Then
                                                        RenTbb = tr.GetObject(RenTbt(RenOvr), OpenMode.ForWrite)
                                                        RenTbb.Name = RenNvr
                                                        LstSav = True
                                                    End If
                                                End If
                                            Case "DimStyle"
                                                ' Rename Dimstyle Definitions
                                                RenTsd = DwgDb.DimStyleTableId.GetObject(OpenMode.ForRead)
                                                If RenTsd.Has(RenOvr) Then
                                                    If RenTsd.Has(RenNvr) = False Then
                                                        RenTds = tr.GetObject(RenTsd(RenOvr), OpenMode.ForWrite)
                                                        RenTds.Name = RenNvr
                                                        LstSav = True
                                                    End If
                                                End If
                                            Case "Group"
                                                ' Rename Group Definitions
                                                RenDct = tr.GetObject(DwgDb.GroupDictionaryId, OpenMode.ForRead)
                                                For Each RenDcy In RenDct
                                                    RenGrp = tr.GetObject(RenDcy.Value, OpenMode.ForWrite)
                                                    ' Group names are compared without regard to case,
                                                    ' and every matching group is renamed. A rename that
                                                    ' throws is ignored.
                                                    If RenGrp.Name.ToUpper = RenOvr.ToUpper Then
                                                        Try
                                                            RenGrp.Name = RenNvr
                                                            LstSav = True
                                                        Catch ex As System.Exception
                                                        End Try
                                                    End If
                                                Next
                                            Case "Layer"
                                                ' Rename Layer Definitions
                                                RenTbl = DwgDb.LayerTableId.GetObject(OpenMode.ForRead)
                                                If RenTbl.Has(RenOvr) Then
                                                    If RenTbl.Has(RenNvr) = False Then
                                                        RenTln = tr.GetObject(RenTbl(RenOvr), OpenMode.ForWrite)
                                                        RenTln.Name = RenNvr
                                                        LstSav = True
                                                    End If
                                                End If
                                            Case "Layout"
                                                ' Rename Layout Definitions
                                                RenTbu = DwgDb.BlockTableId.GetObject(OpenMode.ForRead)
                                                For Each RenTbo In RenTbu
                                                    RenTlb = tr.GetObject(RenTbo, OpenMode.ForRead)
                                                    If RenTlb.IsLayout Then
                                                        RenTly = tr.GetObject(RenTlb.LayoutId, OpenMode.ForWrite)
                                                        ' Layouts are reached through the layout block
                                                        ' records. The Model layout is never renamed, and
                                                        ' other layout names are compared without regard to
                                                        ' case.
                                                        If RenTly.LayoutName.ToUpper <> "MODEL" Then
                                                            If RenTly.LayoutName.ToUpper = RenOvr.ToUpper Then
                                                                Try
                                                                    RenTly.LayoutName = RenNvr
                                                                    LstSav = True
                                                                Catch ex As System.Exception
                                                                End Try
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            Case "Linetype"
                                                ' Rename Linetype Definitions
                                                RenTtt = DwgDb.LinetypeTableId.GetObject(OpenMode.ForRead)
                                                If RenTtt.Has(RenOvr) Then
                                                    If RenTtt.Has(RenNvr) = False Then
                                                        RenTly2 = tr.GetObject(RenTtt(RenOvr), OpenMode.ForWrite)
                                                        RenTly2.Name = RenNvr
                                                        LstSav = True
                                                    End If
                                                End If
                                            Case "TextStyle"
                                                ' Rename TextStyle Definitions
                                                RenTts = DwgDb.TextStyleTableId.GetObject(OpenMode.ForRead)
                                                If RenTts.Has(RenOvr) Then
                                                    If RenTts.Has(RenNvr) = False Then
                                                        RenTss = tr.GetObject(RenTts(RenOvr), OpenMode.ForWrite)
                                                        RenTss.Name = RenNvr
                                                        LstSav = True
                                                    End If
                                                End If
                                            Case "UCS"
                                                'Rename UCS Definitions
                                                RenTtu = DwgDb.UcsTableId.GetObject(OpenMode.ForRead)
                                                If RenTtu.Has(RenOvr) Then
                                                    If RenTtu.Has(RenNvr) = False Then
                                                        RenTsu = tr.GetObject(RenTtu(RenOvr), OpenMode.ForWrite)
                                                        RenTsu.Name = RenNvr
                                                        LstSav = True
                                                    End If
                                                End If
                                            Case "View"
                                                'Rename View Definitions
                                                RenTtv = DwgDb.ViewTableId.GetObject(OpenMode.ForRead)
                                                If RenTtv.Has(RenOvr) Then
                                                    If RenTtv.Has(RenNvr) = False Then
                                                        RenTsv = tr.GetObject(RenTtv(RenOvr), OpenMode.ForWrite)
                                                        RenTsv.Name = RenNvr
                                                        LstSav = True
                                                    End If
                                                End If
                                        End Select
                                    Next

                                Case "Repath"

                                    'Load Repath Options
                                    For RefInt = 0 To RepathPrcGrd.RowCount - 1
                                        ' Only the first column is read here, to decide which of
                                        ' the two path passes below need to run.
                                        If RepathPrcGrd.Item(0, RefInt).Value = "Shape" Then RefShp = True
                                        If RepathPrcGrd.Item(0, RefInt).Value = "Style" Then RefSty = True
                                        If RepathPrcGrd.Item(0, RefInt).Value = "Image" Then RefImx = True
                                        If RepathPrcGrd.Item(0, RefInt).Value = "Xref" Then RefXrf = True
                                    Next
                                    ' Fix Image And Xref Path Names
                                    If RefImx Or RefXrf Then
                                        For Each RefOid In DwgBkt
                                            RefBtr = tr.GetObject(RefOid, OpenMode.ForWrite)
                                            For Each RefEid In RefBtr
                                                RefEnt = tr.GetObject(RefEid, OpenMode.ForRead)
                                                Select Case RefEnt.GetType().Name
                                                    Case "BlockReference"
                                                        ' Each block reference is checked against every Xref
                                                        ' row. An xref inserted several times is visited
                                                        ' once per insert, and after the first change later
                                                        ' visits compare against the path already changed.
                                                        For RefIdx = 0 To RepathPrcGrd.RowCount - 1
                                                            RefObt = RepathPrcGrd.Item(0, RefIdx).Value
                                                            If RefObt = "Xref" Then
                                                                RefBkf = RefEnt
                                                                RefBkt = tr.GetObject(RefBkf.BlockTableRecord, OpenMode.ForWrite)
                                                                ' Only inserts whose definition is an external
                                                                ' reference have their path rewritten. Ordinary
                                                                ' blocks are passed over.
                                                                If RefBkt.IsFromExternalReference Then
                                                                    RefPok = RepathPrcGrd.Item(1, RefIdx).Value
                                                                    RefOpn = RepathPrcGrd.Item(2, RefIdx).Value
                                                                    RefNpt = RepathPrcGrd.Item(3, RefIdx).Value
                                                                    RefPth = RefBkt.PathName
                                                                    ' StrRepPos gets the current path, the old and new
                                                                    ' text from columns 2 and 3, and the value in column
                                                                    ' 1.
                                                                    RefStk = SupExtStrings.StrRepPos(RefPth, RefOpn, RefNpt, RefPok)
                                                                    ' The path is written only when the result differs
                                                                    ' in more than letter case. A change that only
                                                                    ' affects case is not saved.
                                                                    If RefStk.ToUpper <> RefPth.ToUpper Then
                                                                        RefBkt.PathName = RefStk
                                                                        If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Xref {1}, path changed from {2} to {3}" & vbCrLf, Now.ToString, RefBkt.Name, RefPth, RefStk), True)
                                                                        LstSav = True
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                    Case "RasterImage"
                                                        For RefIdx = 0 To RepathPrcGrd.RowCount - 1
                                                            RefObt = RepathPrcGrd.Item(0, RefIdx).Value
                                                            If RefObt = "Image" Then
                                                                RefImg = RefEnt
                                                                ' The image definition, not the image entity, holds
                                                                ' the source file name. Several images that share
                                                                ' one definition therefore change it together.
                                                                RefIdb = tr.GetObject(RefImg.ImageDefId, OpenMode.ForWrite, False)
                                                                RefIpt = RepathPrcGrd.Item(1, RefIdx).Value
                                                                RefIsk = RepathPrcGrd.Item(2, RefIdx).Value
                                                                RefNpt = RepathPrcGrd.Item(3, RefIdx).Value
                                                                RefPth = RefIdb.SourceFileName
                                                                RefStk = SupExtStrings.StrRepPos(RefPth, RefIsk, RefNpt, RefIpt)
                                                                If RefStk.ToUpper <> RefPth.ToUpper Then
                                                                    RefIdb.SourceFileName = RefStk
                                                                    If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Image {1}, path changed from {2} to {3}" & vbCrLf, Now.ToString, IO.Path.GetFileNameWithoutExtension(RefStk), RefPth, RefStk), True)
                                                                    LstSav = True
                                                                End If
                                                            End If
                                                        Next
                                                End Select
                                            Next
                                        Next
                                    End If

                                    'Fix Shape and Style Path Names
                                    If RefShp Or RefSty Then
                                        RefDct = DwgDb.TextStyleTableId.GetObject(OpenMode.ForRead)
                                        For Each RefToi In RefDct
                                            RefFts = tr.GetObject(RefToi, OpenMode.ForWrite)
                                            For RefInt = 0 To RepathPrcGrd.RowCount - 1
                                                RefObt = RepathPrcGrd.Item(0, RefInt).Value
                                                ' Style and Shape rows are handled the same way,
                                                ' against the FileName of every text style.
                                                If RefObt = "Style" Or RefObt = "Shape" Then
                                                    RefIpk = RepathPrcGrd.Item(1, RefInt).Value
                                                    RefOpn = RepathPrcGrd.Item(2, RefInt).Value
                                                    RefNpt = RepathPrcGrd.Item(3, RefInt).Value
                                                    RefPth = RefFts.FileName ' Current BigFont / Shx File Name
                                                    RefStk = SupExtStrings.StrRepPos(RefPth, RefOpn, RefNpt, RefIpk)
                                                    If RefStk.ToUpper <> RefPth.ToUpper Then
                                                        RefFts.FileName = RefStk ' Update BigFont / Shx File Name
                                                        If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Style {1}, path changed from {2} to {3}" & vbCrLf, Now.ToString, RefFts.Name, RefPth, RefStk), True)
                                                        LstSav = True
                                                    End If
                                                End If
                                            Next
                                        Next
                                    End If

                                Case "Replace"
                                    ' Rules are fetched once per drawing for each object kind,
                                    ' with "*" giving the rules for all entities. ReplBtr is
                                    ' applied to block references and ReplBkr to their attributes.
                                    ReplAtr = ReplaceRules("*")
                                    ReplArc = ReplaceRules("ObjArc")
                                    ReplBtr = ReplaceRules("ObjBlockReference")
                                    ReplBkr = ReplaceRules("ObjAttribute")
                                    ReplCir = ReplaceRules("ObjCircle")
                                    ReplDim = ReplaceRules("ObjDimension")
                                    ReplEllipse = ReplaceRules("ObjEllipse")
                                    ReplFac = ReplaceRules("ObjFace")
                                    ReplHat = ReplaceRules("ObjHatch")
                                    ReplImg = ReplaceRules("ObjRasterImage")
                                    ReplLea = ReplaceRules("ObjLeader")
                                    ReplLin = ReplaceRules("ObjLine")
                                    ReplMli = ReplaceRules("ObjMline")
                                    ReplMop = ReplaceRules("ObjMLeader")
                                    ReplMtx = ReplaceRules("ObjMText")
                                    ReplP2d = ReplaceRules("Obj2dPolyline")
                                    ReplP3d = ReplaceRules("Obj3dPolyline")
                                    ReplPly = ReplaceRules("ObjPolyline")
                                    ReplPnt = ReplaceRules("ObjPoint")
                                    ReplRay = ReplaceRules("ObjRay")
                                    ReplReg = ReplaceRules("ObjRegion")
                                    ReplSol = ReplaceRules("ObjSolid")
                                    Replso3 = ReplaceRules("Obj3dSolid")
                                    ReplSpl = ReplaceRules("ObjSpline")
                                    ReplTbl = ReplaceRules("ObjTable")
                                    ReplTxt = ReplaceRules("ObjText")
                                    ReplXli = ReplaceRules("ObjXline")
                                    ' Unlock Locked Layers
                                    For Each RprOid In DwgLyt
                                        RprLyr = tr.GetObject(RprOid, OpenMode.ForRead)
                                        ' Local locked layers are unlocked so their entities can
                                        ' be changed, and their names are kept in LayerRelock.
                                        ' They are locked again before commit, but only if the
                                        ' drawing is going to be saved.
                                        If RprLyr.IsDependent = False Then
                                            If RprLyr.IsLocked = True Then
                                                LayerRelock.Add(RprLyr.Name)
                                                RprLyr.UpgradeOpen()
                                                RprLyr.IsLocked = False
                                            End If
                                        End If
                                    Next
                                    ' Create Layers and Load Linetypes Used by Replace Values
                                    For Each ReplRec In ReplaceData
                                        ' RepDat holds parts joined by ¦, and each part is a kind,
                                        ' then a value at index 2, separated by ». Layer and
                                        ' Linetype parts name things that must exist before the
                                        ' replacements run.
                                        RepSrc = ReplRec.RepDat.Split("¦"c)
                                        For Each RepPr1 In RepSrc
                                            RepPrt = RepPr1.Split("»"c)
                                            Select Case RepPrt(0)
                                                Case "Layer"
                                                    ' A missing layer is created with default
                                                    ' properties, and the layer table is upgraded only
                                                    ' the first time it is needed.
                                                    If DwgLyt.Has(RepPrt(2)) = False Then
                                                        RepLyr = New LayerTableRecord
                                                        RepLyr.Name = RepPrt(2)
                                                        If DwgLyt.IsWriteEnabled = False Then DwgLyt.UpgradeOpen()
                                                        DwgLyt.Add(RepLyr)
                                                        tr.AddNewlyCreatedDBObject(RepLyr, True)
                                                        If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Layer {1} Added" & vbCrLf, Now.ToString, RepPrt(2)), True)
                                                    End If
                                                Case "Linetype"
                                                    ' A missing linetype is loaded from ACAD.LIN. If
                                                    ' loading fails, it stays missing and nothing is
                                                    ' reported.
                                                    If DwgLtt.Has(RepPrt(2)) = False Then
                                                        Try
                                                            DwgDb.LoadLineTypeFile(RepPrt(2), "ACAD.LIN")
                                                            If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Linetype {1} Loaded" & vbCrLf, Now.ToString, RepPrt(2)), True)
                                                        Catch ex As System.Exception
                                                        End Try

                                                    End If
                                            End Select
                                        Next
                                    Next
                                    ' Every block record is scanned, so entities inside block
                                    ' definitions are changed as well as those in the layout
                                    ' spaces.
                                    For Each RepOid In DwgBkt
                                        RepBtr = tr.GetObject(RepOid, OpenMode.ForWrite)
                                        For Each RepEid In RepBtr
                                            RepEnt = tr.GetObject(RepEid, OpenMode.ForRead)
                                            ' Replace for All Entities
                                            If ReplAtr.Count > 0 Then
                                                ' The rules for all entities are tried on each
                                                ' entity first. The rules for its own kind follow.
                                                For Each RepPos In ReplAtr
                                                    If ReplaceEval(RepEnt, RepPos) Then LstSav = True
                                                Next
                                            End If
                                            RepTyp = RepEnt.GetType().Name
                                            Select Case RepTyp
                                                Case "BlockReference"
                                                    ' Replace For All Block References
                                                    RepBlk = RepEnt
                                                    RepBkd = tr.GetObject(RepBlk.BlockTableRecord, OpenMode.ForRead)
                                                    If ReplBtr.Count > 0 Then
                                                        For Each RepPos In ReplBtr
                                                            If ReplaceEval(RepEnt, RepPos) Then LstSav = True
                                                        Next
                                                    End If
                                                    ' Replace Attributes
                                                    If ReplBkr.Count > 0 Then
                                                        ' Attribute rules apply to an insert only if every
                                                        ' BlockName part across all of those rules matches
                                                        ' the definition's name. With rules naming TITLE and
                                                        ' BORDER, no insert passes, because each one fails
                                                        ' one of the two names.
                                                        RepIsv = True  ' Insure Block Matches Block Name 
                                                        For Each RepRpk In ReplBkr
                                                            RepAt1 = RepRpk.RepDat.Split("¦"c)
                                                            For Each RepAt2 In RepAt1
                                                                RepAtl = RepAt2.Split("»"c)
                                                                If RepAtl(0) = "BlockName" Then
                                                                    If RepAtl(2).ToUpper <> RepBkd.Name.ToUpper Then
                                                                        RepIsv = False
                                                                    End If
                                                                End If
                                                            Next
                                                        Next
                                                        ' Each attribute is tried against each attribute
                                                        ' rule. The alignment is adjusted only for
                                                        ' attributes that a rule actually changed.
                                                        If RepIsv Then
                                                            If RepBlk.AttributeCollection.Count > 0 Then
                                                                RepAtc = RepBlk.AttributeCollection
                                                                For Each RepAti In RepAtc
                                                                    RepAtr = RepAti.GetObject(OpenMode.ForWrite)
                                                                    For Each RepAty In ReplBkr
                                                                        If ReplaceEval(RepAtr, RepAty) Then
                                                                            ' The working database is pointed at this drawing
                                                                            ' for the alignment step, then set back.
                                                                            RepDbs = HostApplicationServices.WorkingDatabase
                                                                            HostApplicationServices.WorkingDatabase = DwgDb
                                                                            RepAtr.AdjustAlignment(DwgDb)
                                                                            HostApplicationServices.WorkingDatabase = RepDbs
                                                                            LstSav = True
                                                                        End If
                                                                    Next
                                                                Next
                                                            End If
                                                        End If
                                                    End If
                                                Case "MLeader"
                                                    If ReplMop.Count > 0 Then
                                                        ' Replace Multi Leader
                                                        RepMld = RepEnt
                                                        For Each RepMlr In ReplMop
                                                            ' Rules whose find text starts with "MText." target
                                                            ' the leader's text. The prefix is stripped from the
                                                            ' rule and the rest is applied to the leader's
                                                            ' MText.
                                                            If RepMlr.FndDat.StartsWith("MText.") Then
                                                                RepMtx = RepMld.MText
                                                                RepMlr.FndDat = RepMlr.FndDat.Replace("MText.", "")
                                                                RepMlr.RepDat = RepMlr.RepDat.Replace("MText.", "")
                                                                ' MLeader.MText hands back a separate MText. It has
                                                                ' to be assigned back to the leader for the change
                                                                ' to take effect.
                                                                If ReplaceEval(RepMtx, RepMlr) Then
                                                                    RepMld.UpgradeOpen()
                                                                    RepMld.MText = RepMtx
                                                                    LstSav = True
                                                                End If
                                                            Else
                                                                If ReplaceEval(RepEnt, RepMlr) Then LstSav = True
                                                            End If
                                                        Next
                                                    End If
                                                Case Else
                                                    ' Replace for Basic Item Types
                                                    RepEdy = Nothing
                                                    ' The runtime type name chooses the list of rules.
                                                    ' Any other type whose name contains "Dimension"
                                                    ' uses the dimension rules, and types not listed get
                                                    ' no rules of their own.
                                                    Select Case RepEnt.GetType().Name
                                                        Case "Arc" : RepEdy = ReplArc
                                                        Case "Circle" : RepEdy = ReplCir
                                                        Case "Ellipse" : RepEdy = ReplEllipse
                                                        Case "Face" : RepEdy = ReplFac
                                                        Case "Hatch" : RepEdy = ReplHat
                                                        Case "Leader" : RepEdy = ReplLea
                                                        Case "Line" : RepEdy = ReplLin
                                                        Case "Mline" : RepEdy = ReplMli
                                                        Case "MText" : RepEdy = ReplMtx
                                                        Case "DBPoint" : RepEdy = ReplPnt
                                                        Case "Polyline" : RepEdy = ReplPly
                                                        Case "Polyline2d" : RepEdy = ReplP2d
                                                        Case "Polyline3d" : RepEdy = ReplP3d
                                                        Case "RasterImage" : RepEdy = ReplImg
                                                        Case "Ray" : RepEdy = ReplRay
                                                        Case "Region" : RepEdy = ReplReg
                                                        Case "Solid" : RepEdy = ReplSol
                                                        Case "Solid3d" : RepEdy = Replso3
                                                        Case "Spline" : RepEdy = ReplSpl
                                                        Case "Table" : RepEdy = ReplTbl
                                                        Case "DBText" : RepEdy = ReplTxt
                                                        Case "Xline" : RepEdy = ReplXli
                                                        Case Else
                                                            If RepEnt.GetType().Name.Contains("Dimension") Then
                                                                RepEdy = ReplDim
                                                            End If
                                                    End Select
                                                    If RepEdy IsNot Nothing Then
                                                        If RepEdy.Count > 0 Then
                                                            For Each RepAdt In RepEdy
                                                                If ReplaceEval(RepEnt, RepAdt) Then
                                                                    ' The log records the type and handle of each object
                                                                    ' a rule changed, once for every rule that applied.
                                                                    If CreLog.Checked Then My.Computer.FileSystem.WriteAllText(DwgLog, String.Format("[{0}] Object of Type {1}, Handle {2} Processed" & vbCrLf, Now.ToString, RepEnt.GetType().Name, RepEnt.Handle.Value.ToString), True)
                                                                    LstSav = True
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                            End Select
                                        Next
                                    Next

                                Case "SetVar"

                                    'Set System Variables
                                    For VarVcs = 0 To VarGrd.RowCount - 2
                                        ' Each VarGrd row, except the last, holds a property name
                                        ' of the Database and the value to set.
                                        VarFnc = VarGrd.Item(0, VarVcs).Value
                                        VarVal = VarGrd.Item(1, VarVcs).Value
                                        Try
                                            ' The current value is read first so its type can
                                            ' decide how the text is converted. For example, a
                                            ' Double property with "0.5" is set with CDbl("0.5").
                                            VarGet = CallByName(DwgDb, VarFnc, CallType.Get)
                                            If TypeOf VarGet Is Double Then
                                                CallByName(DwgDb, VarFnc, CallType.Set, CDbl(VarVal))
                                            ElseIf TypeOf VarGet Is Integer Then
                                                CallByName(DwgDb, VarFnc, CallType.Set, CInt(VarVal))
                                            ElseIf TypeOf VarGet Is Long Then
                                                CallByName(DwgDb, VarFnc, CallType.Set, CLng(VarVal))
                                            ElseIf TypeOf VarGet Is Point2d Then
                                                ' Point values are written as comma lists, for
                                                ' example "1,2" for a 2D point or "1,2,0" for a 3D
                                                ' one.
                                                VarAr2 = VarVal.Split(","c)
                                                VarPt2 = New Point2d(VarAr2(0), VarAr2(1))
                                                CallByName(DwgDb, VarFnc, CallType.Set, VarPt2)
                                            ElseIf TypeOf VarGet Is Point3d Then
                                                VarAr3 = VarVal.Split(","c)
                                                VarPt3 = New Point3d(VarAr3(0), VarAr3(1), VarAr3(2))
                                                CallByName(DwgDb, VarFnc, CallType.Set, VarPt3)
                                            ElseIf TypeOf VarGet Is Short Then
                                                CallByName(DwgDb, VarFnc, CallType.Set, CShort(VarVal))
                                            ElseIf TypeOf VarGet Is String Then
                                                CallByName(DwgDb, VarFnc, CallType.Set, VarVal)
                                            Else
                                                CallByName(DwgDb, VarFnc, CallType.Set, VarVal)
                                            End If
                                        Catch ex As System.Exception
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to set variable " & VarFnc & " to " & VarVal & " in [" & DwgFil & "]", True)
                                        End Try
                                    Next
                                    ' The drawing is marked for saving after this command even if
                                    ' every row failed.
                                    LstSav = True


                                Case "States"

                                    If StaGrd.RowCount > 0 Then
                                        ' The names of the linetypes already in the drawing are
                                        ' gathered in upper case. The Import step uses them to
                                        ' avoid loading a linetype twice.
                                        StaLst = New List(Of String)
                                        For Each StaTbo In DwgLtt
                                            StaTby = tr.GetObject(StaTbo, OpenMode.ForRead, False)
                                            If Not StaTby.IsErased Then
                                                If Not StaTby.IsDependent Then
                                                    StaLst.Add(StaTby.Name.ToUpper)
                                                End If
                                            End If
                                        Next
                                        StaLys = DwgDb.LayerStateManager
                                        For StaIdx = 0 To StaGrd.RowCount - 1
                                            StaFnc = StaGrd.Item(0, StaIdx).Value
                                            StaIdk = StaGrd.Item(1, StaIdx).Value
                                            Select Case StaFnc
                                                Case "Delete"
                                                    ' Each StaGrd row is an action and its argument.
                                                    ' Delete, Restore and Import take a name or a path.
                                                    ' Describe and Rename take "name=text" and
                                                    ' "old=new".
                                                    If StaLys.HasLayerState(StaIdk) Then StaLys.DeleteLayerState(StaIdk)
                                                Case "Describe"
                                                    StiLnx = StaIdk.Split("="c)
                                                    If StaLys.HasLayerState(StiLnx(0)) Then StaLys.SetLayerStateDescription(StiLnx(0), StiLnx(1))
                                                Case "Export"
                                                    Try
                                                        ' Passing False does not create the dictionary. A
                                                        ' drawing with no layer states ends up in the Catch
                                                        ' and exports nothing.
                                                        EsdDbd = tr.GetObject(DwgDb.LayerStateManager.LayerStatesDictionaryId(False), OpenMode.ForRead)
                                                        If EsdDbd.Count > 0 Then
                                                            For Each EsdDby In EsdDbd
                                                                Try
                                                                    ' Each state is written to "<folder>/<state
                                                                    ' name>.las", with the folder taken from the row's
                                                                    ' argument.
                                                                    StaLys.ExportLayerState(EsdDby.Key.ToString, String.Concat(StaIdk, "/", EsdDby.Key.ToString, ".las"))
                                                                Catch ex As System.Exception
                                                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing [" & IO.Path.GetFileNameWithoutExtension(DwgFil) & "] while exporting to [" & StaIdk & "]", True)
                                                                End Try
                                                            Next
                                                        End If
                                                    Catch ex As System.Exception
                                                    End Try
                                                Case "Import"
                                                    Using StiSfr As New IO.StreamReader(StaIdk, System.Text.Encoding.Default)
                                                        EsdPrv = "" : StiLin = ""
                                                        ' The file is read as code/value line pairs, with
                                                        ' the previous line kept in EsdPrv. A value after a
                                                        ' "1" line is a state name, and a value after a "6"
                                                        ' line is a linetype name.
                                                        Do While StiSfr.Peek >= 0
                                                            StiLin = StiSfr.ReadLine.Trim
                                                            ' An existing state with the same name is deleted
                                                            ' first, so the import that follows can replace it.
                                                            If EsdPrv = "1" Then
                                                                If StaLys.HasLayerState(StiLin) Then
                                                                    StaLys.DeleteLayerState(StiLin)
                                                                End If
                                                            ElseIf EsdPrv = "6" Then
                                                                ' Linetypes the state uses are loaded from ACAD.LIN
                                                                ' before the import, except CONTINUOUS and names
                                                                ' already present. Each loaded name is added to
                                                                ' StaLst so it is not loaded again.
                                                                If StiLin.ToUpper <> "CONTINUOUS" Then
                                                                    If Not StaLst.Contains(StiLin.ToUpper) Then
                                                                        Try
                                                                            DwgDb.LoadLineTypeFile(StiLin, "ACAD.LIN")
                                                                            StaLst.Add(StiLin.ToUpper)
                                                                        Catch ex As System.Exception
                                                                        End Try
                                                                    End If
                                                                End If
                                                            End If
                                                            EsdPrv = StiLin
                                                        Loop
                                                        StiSfr.Close()
                                                    End Using
                                                    Try
                                                        ' The import runs after the file has been scanned
                                                        ' and closed. A failure is reported to the editor,
                                                        ' and the other rows still run.
                                                        StaLys.ImportLayerState(StaIdk)
                                                    Catch ex As System.Exception
                                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Processing [" & IO.Path.GetFileNameWithoutExtension(DwgFil) & "] while importing [" & IO.Path.GetFileNameWithoutExtension(StaIdk) & "]", True)
                                                    End Try
                                                Case "Rename"
                                                    ' The rename is done only when the old state exists
                                                    ' and the new name is free.
                                                    StiLnx = StaIdk.Split("="c)
                                                    If StaLys.HasLayerState(StiLnx(0)) Then
                                                        If StaLys.HasLayerState(StiLnx(1)) = False Then
                                                            StaLys.RenameLayerState(StiLnx(0), StiLnx(1))
                                                        End If
                                                    End If
                                                Case "Restore"
                                                    ' The restore brings back on, frozen, locked, plot,
                                                    ' new viewport, color, linetype, lineweight and plot
                                                    ' style settings, with no viewport given.
                                                    If StaLys.HasLayerState(StaIdk) Then StaLys.RestoreLayerState(StaIdk, ObjectId.Null, 0, LayerStateMasks.On Or LayerStateMasks.Frozen Or LayerStateMasks.Locked Or LayerStateMasks.Plot Or LayerStateMasks.NewViewport Or LayerStateMasks.Color Or LayerStateMasks.LineType Or LayerStateMasks.LineWeight Or LayerStateMasks.PlotStyle)
                                            End Select
                                        Next
                                        LstSav = True
                                    End If

                                Case "Tables"

                                    ' The Tables command only reads. Each record becomes one
                                    ' ¦-separated line in TablesDatLst, starting with a kind word
                                    ' and ending with the drawing path, so lines from many
                                    ' drawings can be told apart.
                                    TblDbs = DwgDb
                                    ' Application Table
                                    TblRat = TblDbs.RegAppTableId.GetObject(OpenMode.ForRead)
                                    Using TblRat
                                        For Each TblAoi In TblRat
                                            TblEry = tr.GetObject(TblAoi, OpenMode.ForRead)
                                            Using TblEry
                                                ' Registered applications give just their name and
                                                ' the file path.
                                                TablesDatLst.Add(String.Format("AppID¦{0}¦{1}", TblEry.Name, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' Block Table
                                    TblBta = TblDbs.BlockTableId.GetObject(OpenMode.ForRead)
                                    Using TblBta
                                        For Each TblBoi In TblBta
                                            TblBtr = tr.GetObject(TblBoi, OpenMode.ForRead)
                                            Using TblBtr
                                                ' Block lines carry the name, five flags (has
                                                ' attributes, explodable, anonymous, dynamic,
                                                ' layout), the origin's X, Y and Z, and the
                                                ' comments.
                                                TablesDatLst.Add(String.Format("Block¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}", TblBtr.Name, TblBtr.HasAttributeDefinitions.ToString, TblBtr.Explodable.ToString, TblBtr.IsAnonymous.ToString, TblBtr.IsDynamicBlock.ToString, TblBtr.IsLayout.ToString, TblBtr.Origin.X.ToString, TblBtr.Origin.Y.ToString, TblBtr.Origin.Z.ToString, TblBtr.Comments, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' DimStyle Table
                                    TblDst = TblDbs.DimStyleTableId.GetObject(OpenMode.ForRead)
                                    Using TblDst
                                        For Each TblDoi In TblDst
                                            TblDty = tr.GetObject(TblDoi, OpenMode.ForRead)
                                            Using TblDty
                                                TablesDatLst.Add(String.Format("DimStyle¦{0}¦{1}", TblDty.Name, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' Group Table
                                    TblGrd = tr.GetObject(TblDbs.GroupDictionaryId, OpenMode.ForRead)
                                    Using TblGrd
                                        For Each TblGry In TblGrd
                                            TblGro = tr.GetObject(TblGry.Value, OpenMode.ForRead)
                                            Using TblGro
                                                ' Group lines carry the name, the anonymous flag,
                                                ' the member count and the selectable flag.
                                                TablesDatLst.Add(String.Format("Group¦{0}¦{1}¦{2}¦{3}¦{4}", TblGro.Name, TblGro.IsAnonymous.ToString, TblGro.NumEntities.ToString, TblGro.Selectable.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' Layer Table
                                    TblLyt = TblDbs.LayerTableId.GetObject(OpenMode.ForRead)
                                    Using TblLyt
                                        For Each TblLoi In TblLyt
                                            TblLyr = tr.GetObject(TblLoi, OpenMode.ForRead)
                                            Using TblLyr
                                                TblLtp = tr.GetObject(TblLyr.LinetypeObjectId, OpenMode.ForRead)
                                                Using TblLtp
                                                    ' Layer fields in order: name, on, frozen, locked,
                                                    ' color, linetype name, lineweight text, plot style,
                                                    ' plottable, description, in use, path.
                                                    TablesDatLst.Add(String.Format("Layer¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}¦{11}", TblLyr.Name, (Not TblLyr.IsOff).ToString, TblLyr.IsFrozen.ToString, TblLyr.IsLocked.ToString, TblLyr.Color.ColorNameForDisplay, TblLtp.Name, SupGenWeights.WeightToString(TblLyr.LineWeight, -1, True), TblLyr.PlotStyleName, TblLyr.IsPlottable.ToString, TblLyr.Description, TblLyr.IsUsed.ToString, DwgFil))
                                                End Using
                                            End Using
                                        Next
                                    End Using
                                    ' Block Layout Definitions
                                    TblBta = TblDbs.BlockTableId.GetObject(OpenMode.ForRead)
                                    Using TblBta
                                        For Each TblBoi In TblBta
                                            TblBtr = tr.GetObject(TblBoi, OpenMode.ForRead)
                                            Using TblBtr
                                                If TblBtr.IsLayout Then
                                                    TblBly = tr.GetObject(TblBtr.LayoutId, OpenMode.ForRead)
                                                    Using TblBly
                                                        ' Layout lines carry the layout name followed by
                                                        ' twenty plot settings, in the order given in the
                                                        ' format.
                                                        TablesDatLst.Add(String.Format("Layout¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}¦{10}¦{11}¦{12}¦{13}¦{14}¦{15}¦{16}¦{17}¦{18}¦{19}¦{20}¦{21}", TblBly.LayoutName, TblBly.CanonicalMediaName, TblBly.CurrentStyleSheet, TblBly.CustomPrintScale.ToString, TblBly.DrawViewportsFirst.ToString, TblBly.PlotAsRaster.ToString, TblBly.PlotCentered.ToString, TblBly.PlotConfigurationName, TblBly.PlotHidden.ToString, TblBly.PlotOrigin.ToString, TblBly.PlotPaperMargins.ToString, TblBly.PlotPaperSize.ToString, TblBly.PlotPaperUnits.ToString, TblBly.PlotPlotStyles.ToString, TblBly.PlotRotation.ToString, TblBly.PlotSettingsName, TblBly.PlotWindowArea.ToString, TblBly.PlotWireframe.ToString, TblBly.PrintLineweights.ToString, TblBly.ScaleLineweights.ToString, TblBly.UseStandardScale.ToString, DwgFil))
                                                    End Using
                                                End If
                                            End Using
                                        Next
                                    End Using
                                    ' Linetype Table
                                    TblLtt = TblDbs.LinetypeTableId.GetObject(OpenMode.ForRead)
                                    Using TblLtt
                                        For Each TblLtx In TblLtt
                                            TblLty = tr.GetObject(TblLtx, OpenMode.ForRead)
                                            Using TblLty
                                                TablesDatLst.Add(String.Format("Linetype¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}", TblLty.Name, TblLty.AsciiDescription, TblLty.Comments, TblLty.IsScaledToFit.ToString, TblLty.NumDashes.ToString, TblLty.PatternLength.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' Document Properties
                                    LstNam = "" : TblDsy = New DatabaseSummaryInfoBuilder(TblDbs.SummaryInfo)
                                    ' Custom properties are packed into one field as Key=Value
                                    ' lines joined by line breaks.
                                    TblSms = TblDsy.CustomPropertyTable
                                    For Each TblDcy In TblSms
                                        LstNam &= IIf(SupExtStrings.IsValid(LstNam), vbCrLf, "")
                                        LstNam &= TblDcy.Key & "=" & TblDcy.Value
                                    Next
                                    ' The document properties give one line per drawing. The
                                    ' custom properties come before the path.
                                    TablesDatLst.Add(String.Format("Properties¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}", TblDsy.Title, TblDsy.Subject, TblDsy.Author, TblDsy.Keywords, TblDsy.Comments, TblDsy.LastSavedBy, TblDsy.RevisionNumber, LstNam, DwgFil))
                                    ' TableStyle 
                                    TblGrd = tr.GetObject(TblDbs.TableStyleDictionaryId, OpenMode.ForRead)
                                    Using TblGrd
                                        For Each TblGry In TblGrd
                                            TblTst = tr.GetObject(TblGry.Value, OpenMode.ForRead)
                                            Using TblTst
                                                TablesDatLst.Add(String.Format("TableStyle¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}", TblTst.Name, TblTst.FlowDirection.ToString, TblTst.HorizontalCellMargin.ToString, TblTst.IsHeaderSuppressed.ToString, TblTst.IsTitleSuppressed.ToString, TblTst.VerticalCellMargin.ToString, TblTst.Description, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' TextStyle Table
                                    TblTsx = TblDbs.TextStyleTableId.GetObject(OpenMode.ForRead)
                                    Using TblTsx
                                        For Each TblToi In TblTsx
                                            TblTxo = tr.GetObject(TblToi, OpenMode.ForRead)
                                            Using TblTxo
                                                TablesDatLst.Add(String.Format("TextStyle¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}¦{7}¦{8}¦{9}", TblTxo.Name, TblTxo.BigFontFileName, TblTxo.FileName, TblTxo.Font.ToString, TblTxo.IsShapeFile.ToString, TblTxo.IsVertical.ToString, TblTxo.ObliquingAngle.ToString, TblTxo.PriorSize.ToString, TblTxo.TextSize.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' Ucs Table
                                    TblUcs = TblDbs.UcsTableId.GetObject(OpenMode.ForRead)
                                    Using TblUcs
                                        For Each TblUci In TblUcs
                                            TblUcy = tr.GetObject(TblUci, OpenMode.ForRead)
                                            Using TblUcy
                                                TablesDatLst.Add(String.Format("UCS¦{0}¦{1}¦{2}¦{3}¦{4}", TblUcy.Name, TblUcy.Origin.ToString, TblUcy.XAxis.ToString, TblUcy.YAxis.ToString, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' View Table
                                    TblVue = TblDbs.ViewTableId.GetObject(OpenMode.ForRead)
                                    Using TblVue
                                        For Each TblVui In TblVue
                                            TblVwy = tr.GetObject(TblVui, OpenMode.ForRead)
                                            Using TblVwy
                                                TblLny = ""
                                                ' A view that is not tied to a layout leaves the
                                                ' layout name field empty.
                                                If TblVwy.Layout.IsValid Then
                                                    TblLlu = tr.GetObject(TblVwy.Layout, OpenMode.ForRead)
                                                    TblLny = TblLlu.LayoutName
                                                End If
                                                TablesDatLst.Add(String.Format("View¦{0}¦{1}¦{2}¦{3}¦{4}¦{5}¦{6}", TblVwy.Name, TblVwy.CategoryName, TblVwy.IsPaperspaceView.ToString, TblVwy.IsUcsAssociatedToView.ToString, TblVwy.LayerState, TblLny, DwgFil))
                                            End Using
                                        Next
                                    End Using
                                    ' Any Xrefs
                                    VtdBtt = TblDbs.BlockTableId.GetObject(OpenMode.ForRead)
                                    Using VtdBtt
                                        For Each VtdBoi In VtdBtt
                                            VtdBty = tr.GetObject(VtdBoi, OpenMode.ForRead)
                                            Using VtdBty
                                                ' Only block records from external references give
                                                ' Xref lines, each with its name and path.
                                                If VtdBty.IsFromExternalReference Then
                                                    TablesDatLst.Add(String.Format("Xref¦{0}¦{1}¦{2}", VtdBty.Name, VtdBty.PathName, DwgFil))
                                                End If
                                            End Using
                                        Next
                                    End Using

                            End Select

                        Next

                        ' Reset Locked Layer List
                        If LstSav AndAlso LayerRelock.Count > 0 Then
                            ' The layers unlocked by Replace are locked again by name when the
                            ' drawing is going to be saved. A layer renamed since then is no
                            ' longer found and stays unlocked.
                            For Each LayNam As String In LayerRelock
                                If DwgLyt.Has(LayNam) Then
                                    LayLys = tr.GetObject(DwgLyt(LayNam), OpenMode.ForWrite)
                                    LayLys.IsLocked = True
                                End If
                            Next
                        End If

                        ' Commit changes
                        tr.Commit()

                        'Save Changes
                        If LstSav Then
                            ' With DwgBak checked, any old .bak file in the drawing's folder is
                            ' deleted first and the unmodified drawing is copied to it.
                            If DwgBak.Checked Then
                                ' backup original file
                                Dim DwgBck As String = IO.Path.GetDirectoryName(DwgFil) & "/" & IO.Path.GetFileNameWithoutExtension(DwgFil) & ".bak"
                                File.Delete(DwgBck)
                                File.Copy(DwgFil, DwgBck)
                            End If
                            ' The drawing keeps its existing preview image instead of getting a
                            ' new one.
                            DwgDb.RetainOriginalThumbnailBitmap = True  ' true will always take original thumbnail bitmaps
                            ' save the DWG database to disk
                            Dim DwgTmp As String = IO.Path.GetDirectoryName(DwgFil) & "/" & IO.Path.GetFileNameWithoutExtension(DwgFil) & ".tmp"
                            ' All objects are read into memory and the database lets go of the
                            ' source file. This is what allows the original to be deleted and
                            ' replaced below.
                            DwgDb.CloseInput(True)
                            ' The version text chooses the save format, so "2000" gives AC1015.
                            ' Any text not listed saves in the AC1032 format.
                            Select Case DwgVer.Text
                                Case "2000" : DwgDb.SaveAs(DwgTmp, DwgVersion.AC1015)
                                Case "2004" : DwgDb.SaveAs(DwgTmp, DwgVersion.AC1800)
                                Case "2007" : DwgDb.SaveAs(DwgTmp, DwgVersion.AC1021)
                                Case "2010" : DwgDb.SaveAs(DwgTmp, DwgVersion.AC1024)
                                Case "2013" : DwgDb.SaveAs(DwgTmp, DwgVersion.AC1027)
                                Case "2018" : DwgDb.SaveAs(DwgTmp, DwgVersion.AC1032)
                                Case Else : DwgDb.SaveAs(DwgTmp, DwgVersion.AC1032)
                            End Select

                            ' The drawing is first written to a .tmp file beside it. The original
                            ' is deleted only after that save has completed, and the temp file
                            ' then takes its name.
                            File.Delete(DwgFil)
                            File.Move(DwgTmp, DwgFil)
                            ' With PreDat checked, the new file gets back the write time read
                            ' before processing.
                            If PreDat.Checked = True Then IO.Directory.SetLastWriteTime(DwgFil, DwgRev)
                            ' Only saved drawings get a new size measured. Drawings that were only
                            ' read keep their before-size in the after column.
                            DwgNam = "Processed, Drawing File Updated!"
                            ' Get File Size Post Processing
                            DwgSi2 = FileLen(DwgFil)
                        Else
                            ' Nothing set LstSav, so the transaction was committed but the file on
                            ' disk was never rewritten.
                            DwgNam = "Processed, Drawing File Read!"
                        End If

                    End Using
                    Finally
                    ' The database is disposed for every drawing that got this far, including
                    ' those stopped or failed part way.
                    DwgDb.Dispose()
                    End Try
                End If
                ' Sizes are shown in whole kilobytes, for example 153600 bytes gives "150KB".
                ' Column 3 gets the status or the skip reason.
                DwgLst.PrcLst.Rows(FilIdx).Cells(1).Value = Format(DwgSi1 / 1024, "0") & "KB"
                DwgLst.PrcLst.Rows(FilIdx).Cells(2).Value = Format(DwgSi2 / 1024, "0") & "KB"
                DwgLst.PrcLst.Rows(FilIdx).Cells(3).Value = DwgNam

                ' The bar shows the share of rows done. Row index 2 of 8 gives 3 / 8 × 100 = 37.5,
                ' which CInt rounds to 38.
                OvrBar.Value = CInt((FilIdx + 1) / DwgLst.PrcLst.RowCount * 100)
                SupGenSystem.DoEvents()

            Next

            ' Once every row is done, the columns are resized to fit the new text and the bar is
            ' set to full.
            DwgLst.PrcLst.AutoResizeColumns()
            OvrBar.Value = 100
            Finally
            ' Leaving by any path, including Exit Sub or an exception, marks processing as no
            ' longer running.
            IsProc = False
            End Try

        Else
            ' This message is all that happens when the drawing grid or the command list is empty.
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

#End Region

End Class
