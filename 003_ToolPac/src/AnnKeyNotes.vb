' Drives an AutoCAD keynote palette: it keeps a CODE/DESCRIPTION/GROUP table in memory, lets the
' user pick a row and place its code or description in the active drawing, and builds a legend of
' the keynotes already used there. FileLoad fills WrkTbl from a .kds.xml file, binds it to DatGrd
' and fills the DatGrp filter list, and DatImp first turns CSV, .kds or .key text into such a
' file. Moving to a grid row copies the cell in column UseCol into PlcTxt, and CmdPrc places that
' text as a block attribute, a multileader or MText, according to CmdOpt. PrcCol matches KEYNOTE
' attributes and short MText in the drawing against WrkTbl to fill PrcGrd; PrcGen then copies the
' checked rows into WrkGrd, which PrcTbl sends to a drawing table. Settings are read from the
' registry on load and written back when the form's handle is destroyed, and the block list is
' rebuilt whenever another drawing becomes current.
#Region "Imports"

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports System
Imports System.Math
Imports System.Array
Imports System.IO
Imports System.Text
Imports System.Object
Imports System.Data
Imports System.Text.RegularExpressions

Imports System.Windows
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Xml

#End Region

Public Class AnnKeyNotes

#Region " Data "

    ''' <summary>
    ''' Index of the DatGrd column copied into PlcTxt on row entry: 0 picks CODE and 1 picks
    ''' DESCRIPTION, because FileLoad and DatNew create the columns in that order. CmdPrc also reads
    ''' it, giving MText a picked width only when it is 1.
    ''' </summary>
    Private UseCol As Integer = 0
    ''' <summary>
    ''' Path of the last file loaded or saved. It is stored in the registry on close and reloaded on
    ''' the next start, and it is the file name DatSav offers by default.
    ''' </summary>
    Private LstFil As String = ""
    ''' <summary>
    ''' True only while FileLoad rebinds the grid and refills DatGrp, so that DatGrd_RowEnter and
    ''' DatGrp_SelectedIndexChanged ignore the events fired by that rebuild.
    ''' </summary>
    Private LodAct As Boolean = False
    ''' <summary>
    ''' Registry subkey under "ToolPac" for this palette's settings, and the topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "AnnKeyNot"
    ''' <summary>
    ''' Grid built by PrcGen from the checked PrcGrd rows. It is never shown on the form and is the
    ''' source PrcTbl sends to a drawing table, so PrcTbl depends on PrcGen having run first.
    ''' </summary>
    Private WrkGrd As System.Windows.Forms.DataGridView = Nothing
    ''' <summary>
    ''' Keynote table bound to DatGrd. Grid edits land here, DatSav writes it to XML, and PrcCol
    ''' uses it as the code-to-description lookup.
    ''' </summary>
    Private WrkTbl As System.Data.DataTable = Nothing

#End Region

#Region "Procedures"

    ''' <summary>
    ''' The "Block" and "LeaderBlock" options both contain "Block" and need a block name from
    ''' BlkLst. With no block selected, the command falls back to plain MText.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged
        If CmdOpt.Text.Contains("Block") AndAlso BlkLst.SelectedIndex < 0 Then
            CmdOpt.Text = "Mtext"
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds BlkLst from the active drawing, keeping only blocks whose TagList contains KEYNOTE,
    ''' because CmdPrc fills that attribute on insertion. DocChanged calls it on every document
    ''' switch, so the list follows the current drawing.
    ''' </summary>
    Private Sub BlkRef_Click(sender As Object, e As EventArgs) Handles BlkRef.Click
        BlkLst.Items.Clear()
        ' The transaction is opened only to cover the block-record reads, and it is committed
        ' without changes.
        Using TsaTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each BlkNam As String In SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False)
                Dim BlkRec As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkNam, OpenMode.ForRead)
                If SupExtBlockRec.TagList(BlkRec).Contains("KEYNOTE") Then
                    BlkLst.Items.Add(BlkNam)
                End If
            Next
            TsaTrn.Commit()
        End Using
        ' Selecting the first block keeps SelectedIndex from staying at -1, which would make
        ' BlkLst_SelectedIndexChanged switch a block option back to Mtext.
        If BlkLst.Items.Count > 0 Then
            BlkLst.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Places the text in PlcTxt in the current drawing using the method in CmdOpt. Nothing happens
    ''' when PlcTxt fails SupExtStrings.IsValid.
    ''' </summary>
    Private Sub CmdPrc_Click(sender As Object, e As EventArgs) Handles CmdPrc.Click

        Dim sKeyNot As String = PlcTxt.Text
        Dim dTxtSiz As Double
        Dim dBlkScl As Double
        ' The AutoCAD window is activated before and after locking the document, so that the point
        ' prompts below get focus away from this form.
        If SupExtStrings.IsValid(sKeyNot) Then
            AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))
            dTxtSiz = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("TEXTSIZE")
            dBlkScl = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DIMSCALE")
            ' BlkScl overrides DIMSCALE only when it holds a number. Its registry default is the
            ' word "DIMSCALE", which is not numeric, so by default the insert scale follows the
            ' drawing's DIMSCALE variable.
            If IsNumeric(BlkScl.Text) Then
                dBlkScl = SupExtStrings.ToDouble(BlkScl.Text)
            End If
            ' The document lock is needed because this handler runs from a form event outside an
            ' AutoCAD command and then writes to the database.
            Using DocLck As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
                AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))
                ' Each branch only writes to the drawing after every prompt it issues returns OK,
                ' so a cancelled pick leaves the drawing unchanged.
                Select Case CmdOpt.Text
                    Case "Block"
                        Dim InsPntOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
                        Dim InsPntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(InsPntOpt)

                        If InsPntRes.Status = PromptStatus.OK Then
                            Using TsaTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                Dim KeyDic As Dictionary(Of String, String) = New Dictionary(Of String, String)
                                KeyDic.Add("KEYNOTE", sKeyNot)
                                Dim BlkTblRec As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkLst.Text, OpenMode.ForWrite)
                                ' Inserts BlkLst.Text at the picked point at rotation 0. KeyDic
                                ' supplies the KEYNOTE attribute value, which is the tag
                                ' BlkRef_Click filtered on.
                                Dim InsRef As BlockReference = SupExtBlockRec.AddInsert(SupExtEditor.ActSpc, BlkTblRec, InsPntRes.Value, dBlkScl, 0, KeyDic)
                                TsaTrn.Commit()
                            End Using
                        End If

                    ' Both leader options prompt the same two points: the first becomes the
                    ' leader's first vertex and the second its last vertex, where the content
                    ' sits. The second prompt rubber-bands from the first point.
                    Case "LeaderBlock", "LeaderText"
                        Dim FstOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> First Point:")
                        Dim FstRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(FstOpt)
                        If FstRes.Status = PromptStatus.OK Then
                            Dim SndOpt As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Second Point:")
                            SndOpt.UseBasePoint = True
                            SndOpt.BasePoint = FstRes.Value
                            Dim SndRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(SndOpt)
                            If SndRes.Status = PromptStatus.OK Then
                                Dim ActDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                                Using TsaTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                                    Dim TblRec As BlockTable = TsaTrn.GetObject(ActDbs.BlockTableId, OpenMode.ForRead)
                                    Dim AcdRec As BlockTableRecord = TsaTrn.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
                                    ' SetDatabaseDefaults pulls the current multileader defaults
                                    ' from the drawing, so anything not set below comes from that
                                    ' style.
                                    Dim MldLdr As MLeader = New MLeader
                                    MldLdr.SetDatabaseDefaults(ActDbs)
                                    Dim LdrIdx As Integer = MldLdr.AddLeader()
                                    Dim LinIdx As Integer = MldLdr.AddLeaderLine(LdrIdx)
                                    Dim FstPtn As Point3d = FstRes.Value
                                    Dim SndPtn As Point3d = SndRes.Value
                                    MldLdr.AddFirstVertex(LinIdx, FstPtn)
                                    MldLdr.AddLastVertex(LinIdx, SndPtn)

                                    ' LeaderText gives the leader MText holding the keynote.
                                    ' Otherwise the named block becomes the content, but only if
                                    ' it exists in the block table; if it does not, the leader
                                    ' keeps its default content.
                                    If CmdOpt.Text = "LeaderText" Then
                                        MldLdr.ContentType = ContentType.MTextContent
                                        Dim MtxtObj As MText = New MText()
                                        MTxtObj.SetDatabaseDefaults()
                                        MTxtObj.Contents = sKeyNot
                                        MldLdr.MText = MTxtObj
                                        MTxtObj.Dispose()

                                    ElseIf TblRec.Has(BlkLst.Text) Then
                                        MldLdr.ContentType = ContentType.BlockContent
                                        MldLdr.BlockContentId = TblRec.Item(BlkLst.Text)
                                        Dim BlkRec As BlockTableRecord = TsaTrn.GetObject(MldLdr.BlockContentId, OpenMode.ForRead)
                                        ' Attribute definitions are stored relative to the block's
                                        ' origin. Displacing them by BlockPosition puts each new
                                        ' attribute reference where the block content sits on the
                                        ' leader.
                                        Dim DatTfm As Matrix3d = Matrix3d.Displacement(MldLdr.BlockPosition.GetAsVector)
                                        For Each ObjIdn In BlkRec
                                            Dim AcdObj As Entity = TsaTrn.GetObject(ObjIdn, OpenMode.ForWrite)
                                            If TypeOf AcdObj Is AttributeDefinition Then
                                                Dim AttDef As AttributeDefinition = AcdObj
                                                ' Only the KEYNOTE definition gets a reference, and
                                                ' it carries the placed text. Other attributes of
                                                ' the block are left as the multileader creates
                                                ' them.
                                                If AttDef IsNot Nothing AndAlso AttDef.Tag.ToUpper = "KEYNOTE" Then
                                                    Dim AttRef As AttributeReference = New AttributeReference
                                                    AttRef.SetAttributeFromBlock(AttDef, DatTfm)
                                                    AttRef.Position = AttDef.Position.TransformBy(DatTfm)
                                                    AttRef.TextString = sKeyNot
                                                    ' The reference is keyed by its definition's
                                                    ' ObjectId, which is how the leader later matches
                                                    ' values to definitions. PrcCol reads them back
                                                    ' through GetBlockAttribute with the same ids.
                                                    MldLdr.SetBlockAttribute(ObjIdn, AttRef)
                                                End If
                                            End If
                                        Next
                                    End If

                                    ' The leader is appended to the current space (model or the
                                    ' active layout), not always model space.
                                    AcdRec.AppendEntity(MldLdr)
                                    TsaTrn.AddNewlyCreatedDBObject(MldLdr, True)
                                    TsaTrn.Commit()

                                End Using
                            End If
                        End If

                    ' ORTHOMODE is forced on so that the second point lies square to the first,
                    ' which gives a rotation of a multiple of 90 degrees. CMDECHO is silenced
                    ' during the prompts.
                    Case "Mtext"
                        Dim PrvOrt As Integer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("ORTHOMODE")
                        Dim PrvEch As Integer = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CMDECHO")
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", 0)
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", 1)
                        Dim TxtUpr As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Upper Left Corner of Mtext:")
                        Dim TxtUrs As PromptPointResult = SupExtEditor.ActEdt.GetPoint(TxtUpr)
                        If TxtUrs.Status = PromptStatus.OK Then
                            Dim TxtLwr As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Second Point to determine Rotation & Width:")
                            TxtLwr.UseBasePoint = True
                            TxtLwr.BasePoint = TxtUrs.Value
                            Dim TxtLrs As PromptPointResult = SupExtEditor.ActEdt.GetPoint(TxtLwr)
                            If TxtLrs.Status = PromptStatus.OK Then
                                Dim ActDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                                Using TsaTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                                    Dim AcdRec As BlockTableRecord = TsaTrn.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)
                                    Using AcdMtx As MText = New MText()
                                        AcdMtx.SetDatabaseDefaults(ActDbs)
                                        AcdMtx.Contents = sKeyNot
                                        AcdMtx.Location = TxtUrs.Value
                                        ' Width is the distance between the two picks only when
                                        ' descriptions are being placed (UseCol = 1), so long text
                                        ' wraps at the picked width. For codes the width is 0.
                                        AcdMtx.Width = IIf(UseCol = 1, SupGenMath.Distance(TxtUrs.Value, TxtLrs.Value, False), 0.0)
                                        ' Rotation follows the angle from the upper-left corner to
                                        ' the second pick, so with ortho on a pick straight above
                                        ' gives vertical text.
                                        AcdMtx.Rotation = SupGenMath.AngleMath(TxtUrs.Value, TxtLrs.Value)
                                        AcdRec.AppendEntity(AcdMtx)
                                        TsaTrn.AddNewlyCreatedDBObject(AcdMtx, True)
                                        TsaTrn.Commit()
                                    End Using
                                End Using
                            End If
                        End If
                        ' Restores the saved ORTHOMODE and CMDECHO values. This runs whether or
                        ' not the prompts were cancelled, because it sits outside the status
                        ' checks.
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("ORTHOMODE", PrvOrt)
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CMDECHO", PrvEch)
                End Select
            ' Redisplays the command prompt after the interaction, inside the lock for every
            ' option.
            SupExtEditor.ShowPrompt(SupExtEditor.ActEdt)
            End Using

        End If
    End Sub

    Private Sub DatExl_Click(sender As Object, e As EventArgs) Handles DatExl.Click
        SupExtDataGrid.SendToExcel(DatGrd, False)
    End Sub

    Private Sub DatExp_Click(sender As Object, e As EventArgs) Handles DatExp.Click
        SupExtDataGrid.SendToFile(DatGrd)
    End Sub

    ''' <summary>
    ''' Edited cells turn red to mark unsaved changes. DatSav resets every cell's colour after
    ''' writing the file.
    ''' </summary>
    Private Sub DatGrd_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DatGrd.CellEndEdit
        DatGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' While FileLoad is running the grid fires RowEnter during rebinding, and LodAct stops those
    ''' events from overwriting PlcTxt.
    ''' </summary>
    Private Sub DatGrd_RowEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DatGrd.RowEnter
        If LodAct = False Then
            Try
                ' A DBNull cell, a missing row or Nothing for e all end in the Catch branch, which
                ' clears PlcTxt.
                PlcTxt.Text = DatGrd(UseCol, e.RowIndex).Value
            Catch ex As Exception
                PlcTxt.Text = ""
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Converts a CSV, legacy .kds or .key file into a .kds.xml file next to it, then loads it as
    ''' the working table. The local WrkTbl here is a staging table: the form's field is only
    ''' replaced by the FileLoad call at the end.
    ''' </summary>
    Private Sub DatImp_Click(sender As Object, e As EventArgs) Handles DatImp.Click

        Using OpnFle As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
            OpnFle.Filter = "All Supported Formats|*.kds;*.key;*.csv|Comma Delimited Ascii (*.csv)|*.csv|Keynotes Data Legacy (*.kds)|*.kds|Ketiv Keynotes Format (*.key)|*.key"
            OpnFle.Title = "Select File"
            OpnFle.InitialDirectory = SupExtEditor.Prefix(SupExtEditor.ActEdt)

            ' DoEvents lets the form repaint once the dialog has closed and before the file is
            ' parsed.
            If OpnFle.ShowDialog = DialogResult.OK Then
                SupGenSystem.DoEvents()

                Dim LodFil As String = OpnFle.FileName

                ' Same three-column layout as FileLoad uses, so WriteXml produces a file FileLoad
                ' can read back with matching columns.
                Dim WrkTbl As System.Data.DataTable = New System.Data.DataTable
                WrkTbl.Columns.Add("CODE", GetType(String))
                WrkTbl.Columns.Add("DESCRIPTION", GetType(String))
                WrkTbl.Columns.Add("GROUP", GetType(String))
                WrkTbl.TableName = "KEYNOTES"

                Select Case Path.GetExtension(LodFil).ToUpper
                    ' Column 0 is taken as CODE, column 1 as DESCRIPTION and column 2, if present,
                    ' as GROUP. Any further columns are ignored.
                    Case ".CSV"
                        Dim FleTbl As System.Data.DataTable = New System.Data.DataTable
                        SupExtDataTable.LoadCSV(FleTbl, LodFil)

                        Dim TmpRow As DataRow
                        For Each FleRow As DataRow In FleTbl.Rows
                            TmpRow = WrkTbl.Rows.Add()
                            TmpRow.Item("CODE") = FleRow(0)
                            TmpRow.Item("DESCRIPTION") = FleRow(1)
                            If FleTbl.Columns.Count > 2 Then
                                TmpRow.Item("GROUP") = FleRow(2)
                            End If
                        Next
                        ' The last three characters are the extension, so for example "notes.csv"
                        ' becomes "notes." and then "notes.kds.xml".
                        LodFil = LodFil.Substring(0, LodFil.Length - 3)
                        LodFil = LodFil + "kds.xml"

                    ' Only files whose first line is exactly "TP60KEY" are read. Otherwise the
                    ' table stays empty but is still written out and loaded.
                    Case ".KDS"
                        Using StrRdr As System.IO.StreamReader = New System.IO.StreamReader(LodFil, System.Text.Encoding.Default)
                            Dim StrInf As String = StrRdr.ReadLine

                            ' The two lines after the header are read only to skip them. The
                            ' fourth line holds all entries as a list of lists.
                            If StrInf = "TP60KEY" Then
                                Dim StrNum As String = StrRdr.ReadLine
                                Dim StrSym As String = StrRdr.ReadLine
                                Dim StrKey As String = StrRdr.ReadLine.Trim
                                ' Given a line such as (("A1" "Wall" "G1") ("A2" "Door" "G1")),
                                ' this strips the outer two characters on each side, leaving "A1"
                                ' "Wall" "G1") ("A2" "Door" "G1".
                                StrKey = StrKey.Substring(2, StrKey.Length - 4)
                                ' Each ") (" between entries becomes the ¦ marker, so the split
                                ' yields "A1" "Wall" "G1" and "A2" "Door" "G1". Any ¦ already in
                                ' the data would split at the wrong place.
                                StrKey = StrKey.Replace(") (", "¦")
                                Dim KeyArr As List(Of String) = New List(Of String)(StrKey.Split("¦"))

                                For Each Ky As String In KeyArr
                                    ' Dropping the outer quotes leaves A1" "Wall" "G1, and the " "
                                    ' separators then split it into code A1, description Wall and
                                    ' group G1. Every entry must therefore have at least three
                                    ' quoted fields.
                                    Ky = Ky.Substring(1, Ky.Length - 2)
                                    Ky = Ky.Replace(""" """, "¦")
                                    Dim KeyEle As List(Of String) = New List(Of String)(Ky.Split("¦"))
                                    Dim DatRow As DataRow = WrkTbl.Rows.Add()
                                    DatRow.Item("CODE") = KeyEle.Item(0)
                                    DatRow.Item("DESCRIPTION") = KeyEle.Item(1)
                                    DatRow.Item("GROUP") = KeyEle.Item(2)
                                Next
                            End If
                            StrRdr.Close()
                        End Using
                        ' Appends to the full name, so "notes.kds" becomes "notes.kds.xml".
                        LodFil += ".xml"

                    ' The .key format is line based. "**" plus a number starts a keynote, "**"
                    ' plus any other text sets the group for the keynotes that follow, and a line
                    ' starting "***" is skipped.
                    Case ".KEY"
                        Dim GrpNam As String = ""
                        Dim DatRow As DataRow = Nothing
                        Using StrRdr As System.IO.StreamReader = New System.IO.StreamReader(LodFil, System.Text.Encoding.Default)
                            While StrRdr.Peek >= 0
                                Dim RawTxt As String = StrRdr.ReadLine.Trim
                                If SupExtStrings.IsValid(RawTxt) Then
                                    If RawTxt.StartsWith("**") Then
                                        Dim NewTxt As String = RawTxt.Substring(2)
                                        If Not NewTxt.StartsWith("*") Then
                                            ' For example, "**Walls" followed by "**101" creates
                                            ' row 101 in group Walls, with an empty description
                                            ' that the following lines fill.
                                            If IsNumeric(NewTxt) Then
                                                DatRow = WrkTbl.Rows.Add()
                                                DatRow.Item("CODE") = NewTxt
                                                DatRow.Item("DESCRIPTION") = ""
                                                DatRow.Item("GROUP") = GrpNam
                                            Else
                                                GrpNam = NewTxt
                                            End If
                                        End If
                                    Else
                                        ' A plain text line is added to the current keynote's
                                        ' description, separated by a space. Text lines before the
                                        ' first code are dropped because no row exists yet.
                                        If DatRow IsNot Nothing Then
                                            Dim RowTxt As Object = DatRow.Item("DESCRIPTION")
                                            ' A space goes in only when the description already
                                            ' holds text, so "Gyp board" followed by "5/8 in"
                                            ' gives "Gyp board 5/8 in".
                                            RowTxt &= IIf(SupExtStrings.IsValid(RowTxt), " ", "")
                                            RowTxt &= RawTxt
                                            DatRow.Item("DESCRIPTION") = RowTxt
                                        End If
                                    End If
                                End If
                            End While
                            StrRdr.Close()
                        End Using
                        ' As for CSV, "notes.key" becomes "notes.kds.xml".
                        LodFil = LodFil.Substring(0, LodFil.Length - 3)
                        LodFil += "kds.xml"
                End Select

                WrkTbl.TableName = "KEYNOTES"
                ' WriteXml replaces any existing file at this path. FileLoad then rebinds the
                ' grid, resets the group filter and makes this the remembered file.
                WrkTbl.WriteXml(LodFil)
                FileLoad(LodFil)
                MsgBox("File [" + LodFil + "] Created & Loaded.", vbInformation, Me.Text)


            End If

        End Using
    End Sub

    ''' <summary>
    ''' Filters DatGrd to the rows whose GROUP equals the chosen entry, and "*" shows every row.
    ''' Rows are hidden rather than removed, so WrkTbl and saved files keep all rows.
    ''' </summary>
    Private Sub DatGrp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DatGrp.SelectedIndexChanged
        If LodAct = False Then
            Cursor = Cursors.WaitCursor
            DatGrd.SuspendLayout()
            ' A DataGridView will not hide its current row or the uncommitted new row. Clearing
            ' CurrentCell and turning off the new row first lets the loop hide any row.
            DatGrd.AllowUserToAddRows = False
            DatGrd.CurrentCell = Nothing
            If DatGrp.Text = "*" Then
                For RowIdx As Integer = 0 To DatGrd.RowCount - 1
                    DatGrd.Rows(RowIdx).Visible = True
                Next
            Else
                For RowIdx As Integer = 0 To DatGrd.RowCount - 1
                    ' Convert.ToString turns DBNull groups into an empty string, so rows without a
                    ' group are shown only if the chosen entry is an empty string.
                    DatGrd.Rows(RowIdx).Visible = IIf(DatGrp.Text = Convert.ToString(DatGrd.Item("GROUP", RowIdx).Value), True, False)
                Next
            End If
            DatGrd.AllowUserToAddRows = True
            DatGrd.CurrentCell = DatGrd.FirstDisplayedCell
            DatGrd.ResumeLayout()
            Cursor = Cursors.Default
            ' Passing Nothing for e makes the handler's Try fail on e.RowIndex, so PlcTxt is
            ' cleared after each filter change.
            DatGrd_RowEnter(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Starts an empty table with the same columns as FileLoad creates. LstFil and the group list
    ''' are left as they were, so DatSav offers the previous file name until the user picks another.
    ''' </summary>
    Private Sub DatNew_Click(sender As Object, e As EventArgs) Handles DatNew.Click
        WrkTbl = New System.Data.DataTable
        WrkTbl.Columns.Add("CODE", GetType(String))
        WrkTbl.Columns.Add("DESCRIPTION", GetType(String))
        WrkTbl.Columns.Add("GROUP", GetType(String))
        DatGrd.SuspendLayout()
        DatGrd.DataSource = WrkTbl
        DatGrd.Columns("CODE").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DatGrd.Columns("DESCRIPTION").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DatGrd.Columns("DESCRIPTION").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DatGrd.Columns("GROUP").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DatGrd.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Only .kds.xml files are offered here. Other formats go through DatImp, which converts them
    ''' first.
    ''' </summary>
    Private Sub DatOpn_Click(sender As Object, e As EventArgs) Handles DatOpn.Click
        Dim OpnFle As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        OpnFle.Filter = "Key Data Source (*.kds.xml)|*.kds.xml"
        OpnFle.Title = "Select File"
        OpnFle.InitialDirectory = SupExtEditor.Prefix(SupExtEditor.ActEdt)

        If OpnFle.ShowDialog() = DialogResult.OK Then
            FileLoad(OpnFle.FileName)
        End If


    End Sub

    Private Sub DatPrt_Click(sender As Object, e As EventArgs) Handles DatPrt.Click
        SupExtDataGrid.SendToBrowser(DatGrd)
    End Sub

    ''' <summary>
    ''' Writes WrkTbl, which holds any grid edits because the grid is bound to it. Saving makes the
    ''' chosen path the remembered file and clears the red edit marks.
    ''' </summary>
    Private Sub DatSav_Click(sender As Object, e As EventArgs) Handles DatSav.Click

        Using XmlFle As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog
            XmlFle.Filter = "Key Data Source (*.kds.xml)|*.kds.xml"
            XmlFle.Title = "Specify File"
            XmlFle.FileName = LstFil

            If XmlFle.ShowDialog = DialogResult.OK Then
                LstFil = XmlFle.FileName
                ' The table name is set again because DatNew does not set it, and WriteXml uses it
                ' as the element name for each row.
                WrkTbl.TableName = "KEYNOTES"
                WrkTbl.WriteXml(LstFil)

                ' Resets every cell's colour, including rows hidden by the group filter, since all
                ' of them are now saved.
                For RowIdx As Integer = 0 To DatGrd.RowCount - 1
                    For CliIdx As Integer = 0 To DatGrd.ColumnCount - 1
                        DatGrd(CliIdx, RowIdx).Style.ForeColor = SystemColors.ControlText
                    Next
                Next

            End If
        End Using

    End Sub

    Private Sub DatTbl_Click(sender As Object, e As EventArgs) Handles DatTbl.Click
        SupExtDataGrid.SendToTable(DatGrd)
    End Sub

    Private Sub DatWrd_Click(sender As Object, e As EventArgs) Handles DatWrd.Click
        SupExtDataGrid.SendToWord(DatGrd, False)
    End Sub

    ''' <summary>
    ''' Only changes visibility. FileLoad applies the same setting whenever a file is loaded.
    ''' </summary>
    Private Sub GrpSho_Click(sender As Object, e As EventArgs) Handles GrpSho.Click
        DatGrd.Columns("GROUP").Visible = GrpSho.Checked
    End Sub

    ''' <summary>
    ''' Makes the two menu items behave as a radio pair: both are cleared, then the one that raised
    ''' the click is checked and UseCol follows it.
    ''' </summary>
    Private Sub LabelMethodChanged(sender As Object, e As System.EventArgs) Handles UseCod.Click, UseDes.Click

        UseCod.Checked = False
        UseDes.Checked = False

        ' Late-bound: sender is an Object here, and only UseCod and UseDes are wired to this
        ' handler.
        sender.Checked = True

        If UseCod.Checked Then
            UseCol = 0
        ElseIf UseDes.Checked Then
            UseCol = 1
        End If

    End Sub

    ''' <summary>
    ''' Detaches the document-switch handler so AutoCAD does not call back into a form whose handle
    ''' is gone. It then stores the settings that MainForm_Load reads, under the same names.
    ''' </summary>
    Private Sub MainForm_HandleDestroyed(sender As Object, e As EventArgs) Handles MyBase.HandleDestroyed
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "BlkScl", BlkScl.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "CmdOpt", CmdOpt.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "GrpSho", GrpSho.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "PrcSym", PrcSym.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseCod", UseCod.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "UseDes", UseDes.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "LstFil", LstFil)
    End Sub

    ''' <summary>
    ''' Reads the saved settings, with defaults for a first run, and loads the remembered keynote
    ''' file. If nothing was saved, that is Data\default.kds.xml under the application folder.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim AplPth As String = My.Application.Info.DirectoryPath
        Dim DatFil As String = AplPth + "\Data\default.kds.xml"

        BlkScl.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "BlkScl", "DIMSCALE")
        CmdOpt.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "CmdOpt", "Mtext")
        GrpSho.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "GrpSho", True)
        PrcSym.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "PrcSym", True)
        UseCod.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UseCod", True)
        UseDes.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "UseDes", False)

        LstFil = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "LstFil", DatFil)
        FileLoad(LstFil)

        ' Subscribing keeps BlkLst in step with whichever drawing becomes current, and the direct
        ' call fills it for the drawing open now.
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged
        DocChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Keeps the status label, which shows the loaded file's path, as wide as the status strip.
    ''' </summary>
    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        StaLab.Width = StaStr.Width
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Checks every row in PrcGrd so that PrcGen includes it.
    ''' </summary>
    Private Sub PrcAll_Click(sender As Object, e As EventArgs) Handles PrcAll.Click
        For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, RowIdx).Value = True
        Next
    End Sub

    ''' <summary>
    ''' Finds which keynote codes the drawing uses and lists each one once in PrcGrd as: included
    ''' flag, code, block name and description.
    ''' </summary>
    Private Sub PrcCol_Click(sender As Object, e As EventArgs) Handles PrcCol.Click
        Cursor = Cursors.WaitCursor

        PrcGrd.Rows.Clear()

        Dim FltLst As List(Of TypedValue) = New List(Of TypedValue)
        ' DXF group 0 (entity type) filters on block inserts, MText and multileaders. SelectAll
        ' searches the whole drawing without asking the user.
        FltLst.Add(New TypedValue(0, "INSERT,MTEXT,MULTILEADER"))

        Dim SltFlt As SelectionFilter = New SelectionFilter(FltLst.ToArray)
        Dim SltRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(SltFlt)

        If SltRes.Status = PromptStatus.OK Then
            ' Lookup from code to description built from WrkTbl. Rows without a code are skipped,
            ' and when a code repeats, the first row's description is kept.
            Dim KeyWrd As SortedDictionary(Of String, String) = New SortedDictionary(Of String, String)
            For Each DatRow As DataRow In WrkTbl.Rows
                If IsDBNull(DatRow.Item("CODE")) Then Continue For
                Dim KeyAbr As String = DatRow.Item("CODE")
                Dim KeyDes As String = ""
                If Not IsDBNull(DatRow.Item("DESCRIPTION")) Then
                    KeyDes = DatRow.Item("DESCRIPTION")
                End If
                If Not KeyWrd.ContainsKey(KeyAbr) Then
                    KeyWrd.Add(KeyAbr, KeyDes)
                End If
            Next

            If KeyWrd.Count > 0 Then
                ' Maps each code found in the drawing to the block that shows it. A
                ' SortedDictionary orders the PrcGrd rows by code.
                Dim ObjLst As SortedDictionary(Of String, String) = New SortedDictionary(Of String, String)

                Dim ObjCol As List(Of ObjectId) = New List(Of ObjectId)(SltRes.Value.GetObjectIds)

                Using TsaTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating: ", ObjCol.Count)
                    For Each ObjIdn As ObjectId In ObjCol
                        Dim AcdObj As Entity = ObjIdn.GetObject(OpenMode.ForRead)
                        ' Matching is by exact runtime type name, so each entity falls into one of
                        ' the three cases below or is skipped.
                        Select Case AcdObj.GetType.Name
                            Case "BlockReference"
                                Dim AcdBlk As BlockReference = AcdObj
                                Dim AcdRec As BlockTableRecord = TsaTrn.GetObject(AcdBlk.BlockTableRecord, OpenMode.ForRead, False)
                                For Each AttIdn In AcdBlk.AttributeCollection
                                    Dim ObjAtr As ObjectId = AttIdn
                                    Dim AttRef As AttributeReference = TsaTrn.GetObject(ObjAtr, OpenMode.ForRead, False, True)
                                    ' A code counts only when the KEYNOTE attribute text equals a
                                    ' code in WrkTbl exactly, case included.
                                    If AttRef.Tag.ToUpper = "KEYNOTE" Then
                                        If KeyWrd.ContainsKey(AttRef.TextString) Then
                                            ' The first block seen for a code is kept. An empty
                                            ' name, which means the code was found only as text so
                                            ' far, is replaced by the block's name, so for example
                                            ' MText "A1" followed by a block showing A1 records
                                            ' that block.
                                            If Not ObjLst.ContainsKey(AttRef.TextString) Then
                                                ObjLst.Add(AttRef.TextString, AcdRec.Name)
                                            ElseIf ObjLst(AttRef.TextString) = "" Then
                                                ObjLst(AttRef.TextString) = AcdRec.Name
                                            End If
                                        End If
                                    End If
                                Next

                            Case "MLeader"
                                Dim AcdMld As MLeader = AcdObj
                                Select Case AcdMld.ContentType
                                    Case ContentType.BlockContent
                                        Dim ObjBlk As ObjectId = AcdMld.BlockContentId
                                        Dim AcdRec As BlockTableRecord = TsaTrn.GetObject(ObjBlk, OpenMode.ForRead)
                                        If AcdRec.HasAttributeDefinitions Then
                                            For Each DefIdn As ObjectId In AcdRec
                                                Dim AcdAtr As Entity = TsaTrn.GetObject(DefIdn, OpenMode.ForRead)
                                                If TypeOf AcdAtr Is AttributeDefinition Then
                                                    Dim AttDef As AttributeDefinition = AcdAtr
                                                    ' Attributes of block content are read through the
                                                    ' leader by definition id, the same key CmdPrc used
                                                    ' when it attached them.
                                                    Dim AttRef As AttributeReference = AcdMld.GetBlockAttribute(DefIdn)
                                                    If AttRef.Tag.ToUpper = "KEYNOTE" Then
                                                        If KeyWrd.ContainsKey(AttRef.TextString) Then
                                                            If Not ObjLst.ContainsKey(AttRef.TextString) Then
                                                                ObjLst.Add(AttRef.TextString, AcdRec.Name)
                                                            ElseIf ObjLst(AttRef.TextString) = "" Then
                                                                ObjLst(AttRef.TextString) = AcdRec.Name
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If

                                    ' Text content counts only if the whole plain text is under 12
                                    ' characters and equals a code, so a placed description never
                                    ' registers. Text-only finds are stored with an empty block
                                    ' name.
                                    Case ContentType.MTextContent
                                        Dim AcdTxt As MText = AcdMld.MText
                                        Dim KeyRaw As String = AcdTxt.Text
                                        If KeyRaw.Length < 12 Then
                                            If KeyWrd.ContainsKey(KeyRaw) Then
                                                If Not ObjLst.ContainsKey(KeyRaw) Then
                                                    ObjLst.Add(KeyRaw, "")
                                                End If
                                            End If
                                        End If

                                End Select

                            ' Loose MText follows the same rule as leader text: short, exact code
                            ' text only.
                            Case "MText"
                                Dim AcdTxt As MText = AcdObj
                                Dim KeyRaw As String = AcdTxt.Text
                                If KeyRaw.Length < 12 Then
                                    If KeyWrd.ContainsKey(KeyRaw) Then
                                        If Not ObjLst.ContainsKey(KeyRaw) Then
                                            ObjLst.Add(KeyRaw, "")
                                        End If
                                    End If
                                End If

                        End Select
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                End Using

                If ObjLst.Count > 0 Then
                    For Each KstItm As KeyValuePair(Of String, String) In ObjLst
                        ' Each found code is listed as included, with the block name, which may be
                        ' empty, and the description looked up from WrkTbl.
                        PrcGrd.Rows.Add(True, KstItm.Key, KstItm.Value, KeyWrd(KstItm.Key))
                    Next
                End If
            End If

        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Key Elements Found !!!", True)
        End If

        ' Enables the selection and legend buttons once a scan has run, even when it found
        ' nothing.
        PrcAll.Enabled = True
        PrcNon.Enabled = True
        PrcSym.Enabled = True
        PrcGen.Enabled = True

        Cursor = Cursors.Default

    End Sub

    Private Sub PrcCpy_Click(sender As Object, e As EventArgs) Handles PrcCpy.Click
        SupExtDataGrid.Copy(PrcGrd)
    End Sub

    Private Sub PrcExl_Click(sender As Object, e As EventArgs) Handles PrcExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub

    ''' <summary>
    ''' Copies the code and description of each checked PrcGrd row into a fresh WrkGrd, then enables
    ''' the output buttons that read from it. Running it again discards the previous WrkGrd.
    ''' </summary>
    Private Sub PrcGen_Click(sender As Object, e As EventArgs) Handles PrcGen.Click
        Cursor = Cursors.WaitCursor

        WrkGrd = New System.Windows.Forms.DataGridView
        WrkGrd.Tag = "Keynote Table"

        Dim KeyCol As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        KeyCol.Name = "KeyCol"
        KeyCol.HeaderText = "Key"
        WrkGrd.Columns.Add(KeyCol)
        Dim DesCol As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        DesCol.Name = "DesCol"
        DesCol.HeaderText = "Description"
        WrkGrd.Columns.Add(DesCol)
        WrkGrd.RowHeadersVisible = False
        WrkGrd.AllowUserToAddRows = False
        WrkGrd.Rows.Clear()

        For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
            ' Column 0 is the include flag, column 1 the code and column 3 the description. The
            ' block name in column 2 is not copied; PrcTbl looks it up again.
            If PrcGrd(0, RowIdx).Value = True Then
                Dim KeyCod As String = PrcGrd(1, RowIdx).Value
                Dim KeyDes As String = PrcGrd(3, RowIdx).Value
                WrkGrd.Rows.Add(KeyCod, KeyDes)
            End If
        Next

        PrcCpy.Enabled = True
        PrcSav.Enabled = True
        PrcPrt.Enabled = True
        PrcTbl.Enabled = True
        PrcExl.Enabled = True
        PrcWrd.Enabled = True
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Unchecks every row so that PrcGen includes none.
    ''' </summary>
    Private Sub PrcNon_Click(sender As Object, e As EventArgs) Handles PrcNon.Click

        For RowIdx As Integer = 0 To PrcGrd.RowCount - 1
            PrcGrd(0, RowIdx).Value = False
        Next
    End Sub

    Private Sub PrcPrt_Click(sender As Object, e As EventArgs) Handles PrcPrt.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub PrcSav_Click(sender As Object, e As EventArgs) Handles PrcSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub

    ''' <summary>
    ''' Sends WrkGrd to a drawing table, inside a document lock because it runs from a form event.
    ''' </summary>
    Private Sub PrcTbl_Click(sender As Object, e As EventArgs) Handles PrcTbl.Click

        Using LckDoc As DocumentLock = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.LockDocument()
            ' With PrcSym checked, a Symbol column is put first and filled with "<<name>>" for
            ' each code that was found with a block. When a code matches several PrcGrd rows, the
            ' last match wins.
            If PrcSym.Checked Then
                Dim SymCol As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
                SymCol.Name = "SymCol"
                SymCol.HeaderText = "Symbol"
                WrkGrd.Columns.Insert(0, SymCol)
                For RowIdx As Integer = 0 To WrkGrd.RowCount - 1
                    Dim BlkNam As String = ""
                    For Each PrcRow As DataGridViewRow In PrcGrd.Rows
                        If Convert.ToString(PrcRow.Cells(1).Value) = Convert.ToString(WrkGrd("KeyCol", RowIdx).Value) Then
                            BlkNam = Convert.ToString(PrcRow.Cells("PrcBlk").Value)
                        End If
                    Next
                    If SupExtStrings.IsValid(BlkNam) Then
                        WrkGrd("SymCol", RowIdx).Value = "<<" + BlkNam + ">>"
                    End If
                Next
            End If

            ' The form is disabled while the table is placed so it cannot be used during AutoCAD's
            ' interaction.
            Me.Enabled = False
            AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))
            SupExtDataGrid.SendToTable(WrkGrd)
            ' The Symbol column is removed afterwards, so repeated calls insert it only once and
            ' WrkGrd goes back to the two columns PrcGen built.
            If WrkGrd.Columns.Contains("SymCol") Then WrkGrd.Columns.Remove("SymCol")
            Me.Enabled = True
        End Using
    End Sub

    Private Sub PrcWrd_Click(sender As Object, e As EventArgs) Handles PrcWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Handler for DocumentBecameCurrent: it only refreshes the block list for the new drawing.
    ''' </summary>
    Private Sub DocChanged(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        BlkRef_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Replaces the working table with the contents of LodFil and rebinds DatGrd. A missing file
    ''' only echoes a message, leaving the current table, grid and remembered path unchanged.
    ''' </summary>
    Private Sub FileLoad(ByVal LodFil As String)
        If System.IO.File.Exists(LodFil) = True Then
            ' Set before rebinding so that the grid's RowEnter and the group combo's change events
            ' do nothing until loading ends.
            LodAct = True

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading [" + LodFil + "] ...", False)

            WrkTbl = New System.Data.DataTable
            WrkTbl.Columns.Add("CODE", GetType(String))
            WrkTbl.Columns.Add("DESCRIPTION", GetType(String))
            WrkTbl.Columns.Add("GROUP", GetType(String))
            WrkTbl.TableName = "KEYNOTES"
            ' The columns are defined before ReadXml so they are always present as strings in this
            ' order, even for a file that lacks some of them.
            WrkTbl.ReadXml(LodFil)

            DatGrd.SuspendLayout()
            DatGrd.DataSource = WrkTbl

            DatGrd.Columns("CODE").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DatGrd.Columns("DESCRIPTION").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DatGrd.Columns("DESCRIPTION").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            ' The DESCRIPTION settings match DatNew, while GROUP visibility follows the GrpSho
            ' option here instead of an auto-size mode.
            DatGrd.Columns("GROUP").Visible = GrpSho.Checked
            DatGrd.ResumeLayout()

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading [" + LodFil + "] ... Done", True)

            StaLab.Text = LodFil
            LstFil = LodFil

            ' Rebuilds the group filter as "*" plus each distinct GROUP value in file order. The
            ' filter starts at "*", so every row is visible after a load.
            DatGrp.Items.Clear()
            DatGrp.Items.Add("*")
            DatGrp.Text = "*"

            For Each DatRow As DataRow In WrkTbl.Rows
                If Not DatGrp.Items.Contains(DatRow.Item("GROUP")) Then
                    DatGrp.Items.Add(DatRow.Item("GROUP"))
                End If
            Next

            ' Clearing CurrentCell after loading leaves no row selected, so PlcTxt keeps its text
            ' until the user picks a row.
            LodAct = False
            DatGrd.CurrentCell = Nothing
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" + LodFil + "] File Not Found !!!", True)
        End If

    End Sub

#End Region

End Class
