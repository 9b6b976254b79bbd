' Provides a keynote palette for the CAD editor: a table of code, description and group rows is
' loaded from XML, edited in DatGrd, and the chosen value is placed in the drawing as a block,
' multileader or MText. FileLoad is the one routine that fills the WrkTbl field and binds it to
' DatGrd, and import converts CSV, KDS and KEY files into the same XML before calling it. The cell
' that UseCol picks from the entered row feeds PlcTxt, which CmdPrc places. PrcCol scans the
' drawing for keynotes in use, PrcGen copies the checked results into WrkGrd, and the output
' buttons it enables rely on that grid existing. Settings are saved to the registry in
' HandleDestroyed and read back in Load.
#Region "Imports"

Imports System.IO
Imports System.Text

Imports Teigha.Runtime
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput
Imports Teigha.Geometry
Imports Application = IntelliCAD.ApplicationServices.Core.Application

#End Region

#Region "Main"

''' <summary>
''' Handlers that add entities (CmdPrc, PrcTbl) lock the active document first and make their
''' changes inside a transaction that is committed only after the new objects are appended.
''' </summary>
Public Class AnnKeyNotes

#Region "Declarations"

#Region "Main"

    ''' <summary>
    ''' Column index read by DatGrd_RowEnter: 0 takes the CODE cell and 1 the DESCRIPTION cell.
    ''' LabelMethodChanged sets it, and it also decides whether placed MText gets a width.
    ''' </summary>
    Private UseCol As Integer = 0
    ''' <summary>
    ''' Path of the last loaded or saved keynote XML. DatSav proposes it, it is stored in the
    ''' registry on close, and Load reopens it.
    ''' </summary>
    Private LstFil As String = ""
    ''' <summary>
    ''' True while FileLoad rebinds the grid and refills DatGrp, so that RowEnter and the group
    ''' filter ignore the events raised by rebinding.
    ''' </summary>
    Private LodAct As Boolean = False
    ''' <summary>
    ''' Registry subkey under ToolPac for this form's settings, and the topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "AnnKeyNot"
    ''' <summary>
    ''' Output grid built by PrcGen from the checked PrcGrd rows. It is Nothing until PrcGen runs,
    ''' which is why the buttons that use it are enabled only there.
    ''' </summary>
    Private WrkGrd As DataGridView = Nothing
    ''' <summary>
    ''' Keynote table with CODE, DESCRIPTION and GROUP columns, bound to DatGrd. FileLoad and DatNew
    ''' replace it, and DatSav writes it out.
    ''' </summary>
    Private WrkTbl As DataTable = Nothing

#End Region

#End Region

#Region "Methods"

#Region "Main"

    ''' <summary>
    ''' Picking a block while the mode is Block or LeaderBlock switches the mode to Mtext.
    ''' BlkRef_Click sets SelectedIndex to 0 after clearing the list, so each refresh that finds at
    ''' least one block has the same effect, both on load and on every document switch.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BlkLst.SelectedIndexChanged

        If CmdOpt.Text.Contains("Block") Then

            CmdOpt.Text = "Mtext"

        End If

    End Sub

    ''' <summary>
    ''' Refills BlkLst with the names of blocks in the active database whose attribute tags, as
    ''' returned by TagList, include KEYNOTE. The helpers run inside a transaction that is committed
    ''' at the end.
    ''' </summary>
    Private Sub BlkRef_Click(sender As Object, e As EventArgs) Handles BlkRef.Click

        BlkLst.Items.Clear()

        Using AppTrns = ActDbs.TransactionManager.StartTransaction

            For Each BlkNam As String In BlockList(ActDbs, False, False)

                If TagList(BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)).Contains("KEYNOTE") Then BlkLst.Items.Add(BlkNam)

            Next

            AppTrns.Commit()

        End Using

        ' After Clear the index is -1, so setting it to 0 always raises SelectedIndexChanged.
        If BlkLst.Items.Count > 0 Then BlkLst.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Places the text in PlcTxt into the drawing according to CmdOpt: as an inserted block, as a
    ''' multileader with MText or block content, or as MText. Nothing happens unless IsValid accepts
    ''' the text.
    ''' </summary>
    Private Sub CmdPrc_Click(sender As Object, e As EventArgs) Handles CmdPrc.Click

        Dim KeyCod As String = PlcTxt.Text

        If IsValid(KeyCod) Then

            AppActivate(Caption(ActEdt))

            Application.GetSystemVariable("TEXTSIZE")

            Dim ObjSca As Double = Application.GetSystemVariable("DIMSCALE")

            ' The scale falls back to DIMSCALE when BlkScl is not numeric. The registry default
            ' for BlkScl is the word DIMSCALE, so a first run uses the system variable, while
            ' typing 2.5 gives a scale of 2.5.
            If IsNumeric(BlkScl.Text) Then ObjSca = BlkScl.Text.ToDouble()

            ' The lock is held across all picks and edits, and ShowPrompt runs before it is
            ' released.
            Using DocLck As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument()

                AppActivate(Caption(ActEdt))

                ' Any other CmdOpt text matches no case and only redisplays the prompt.
                Select Case CmdOpt.Text

                    Case Is = "Block"

                        Dim StaOpt As New PromptPointOptions(vbCrLf & "DS> Insertion Point:")

                        Dim StaRes As PromptPointResult = ActEdt.GetPoint(StaOpt)

                        ' A cancelled or failed pick leaves the Select without touching the
                        ' database.
                        If StaRes.Status <> PromptStatus.OK Then Exit Select

                        Using AppTrns As Transaction = ActDbs.TransactionManager.StartTransaction()

                            ' Attribute values keyed by tag. Only the KEYNOTE attribute is filled,
                            ' and it gets the placed code.
                            Dim KeyAtb As New Dictionary(Of String, String) From {{"KEYNOTE", KeyCod}}

                            Dim BlkRec As BlockTableRecord = BlockRecByName(ActDbs, BlkLst.Text, OpenMode.ForWrite)

                            ' Inserted at the picked point into ActSpc, with uniform scale ObjSca
                            ' and rotation 0.
                            AddInsert(ActSpc, BlkRec, StaRes.Value, ObjSca, 0, KeyAtb)

                            AppTrns.Commit()

                        End Using

                    ' Two picks define a single leader line. The second prompt rubber-bands from
                    ' the first point.
                    Case Is = "LeaderBlock", "LeaderText"

                        Dim StaOpt As New PromptPointOptions(vbCrLf & "DS> First Point:")

                        Dim StaRes As PromptPointResult = ActEdt.GetPoint(StaOpt)

                        If StaRes.Status <> PromptStatus.OK Then Exit Select

                        Dim EndOpt As New PromptPointOptions(vbCrLf & "DS> Second Point:")

                        EndOpt.UseBasePoint = True

                        EndOpt.BasePoint = StaRes.Value

                        Dim EndRes As PromptPointResult = ActEdt.GetPoint(EndOpt)

                        If EndRes.Status <> PromptStatus.OK Then Exit Select

                        Dim ActDb As Database = Application.DocumentManager.MdiActiveDocument.Database

                        Using AppTrns As Transaction = ActDb.TransactionManager.StartTransaction

                            Dim ActBtr As BlockTable = AppTrns.GetObject(ActDb.BlockTableId, OpenMode.ForRead)

                            Dim SpaRec As BlockTableRecord = AppTrns.GetObject(ActDb.CurrentSpaceId, OpenMode.ForWrite)

                            Dim MulLdr As New MLeader()

                            MulLdr.SetDatabaseDefaults(ActDb)

                            ' One leader cluster holding one line. The index returned by
                            ' AddLeaderLine is the one the vertices are added to.
                            Dim LdrIdx As Integer = MulLdr.AddLeader()

                            Dim LinIdx As Integer = MulLdr.AddLeaderLine(LdrIdx)

                            Dim StaPnt As Point3d = StaRes.Value

                            Dim EndPnt As Point3d = EndRes.Value

                            MulLdr.AddFirstVertex(LinIdx, StaPnt)

                            MulLdr.AddLastVertex(LinIdx, EndPnt)

                            ' LeaderText puts the code in MText content. LeaderBlock uses block
                            ' content, but only when BlkLst names a block in the block table;
                            ' otherwise the leader keeps whatever SetDatabaseDefaults gave it.
                            If CmdOpt.Text = "LeaderText" Then

                                MulLdr.ContentType = ContentType.MTextContent

                                Dim AppTxt As MText = New MText()

                                AppTxt.SetDatabaseDefaults()

                                AppTxt.Contents = KeyCod

                                MulLdr.MText = AppTxt

                                AppTxt.Dispose()

                            ElseIf ActBtr.Has(BlkLst.Text) Then

                                MulLdr.ContentType = ContentType.BlockContent

                                MulLdr.BlockContentId = ActBtr(BlkLst.Text)

                                Dim BlkRec As BlockTableRecord = AppTrns.GetObject(MulLdr.BlockContentId, OpenMode.ForRead)

                                Dim MulPos As Point3d = MulLdr.BlockPosition

                                ' Attribute positions are shifted by the block's position within
                                ' the leader, so each definition's block-relative position becomes
                                ' a drawing position.
                                Dim AtbMtx As Matrix3d = Matrix3d.Displacement(MulPos.GetAsVector())

                                For Each ObjId In BlkRec

                                    Dim AppEnt As Entity = AppTrns.GetObject(ObjId, OpenMode.ForWrite)

                                    If TypeOf AppEnt Is AttributeDefinition Then

                                        Dim AppDef As AttributeDefinition = DirectCast(AppEnt, AttributeDefinition)

                                        If AppDef IsNot Nothing Then

                                            ' Only a definition tagged KEYNOTE (compared in upper
                                            ' case) gets a reference carrying the code. Other
                                            ' attribute definitions are given no reference here.
                                            If AppDef.Tag.ToUpper = "KEYNOTE" Then

                                                Dim AppRef As New AttributeReference()

                                                AppRef.SetAttributeFromBlock(AppDef, AtbMtx)

                                                AppRef.Position = AppDef.Position.TransformBy(AtbMtx)

                                                AppRef.TextString = KeyCod

                                                ' The reference is keyed by the definition's
                                                ' ObjectId, which is how PrcCol reads it back with
                                                ' GetBlockAttribute.
                                                MulLdr.SetBlockAttribute(ObjId, AppRef)

                                            End If

                                        End If

                                    End If

                                Next

                            End If

                            ' The leader is appended only after its content is set, and it is
                            ' registered with the transaction so it is committed along with it.
                            SpaRec.AppendEntity(MulLdr)

                            AppTrns.AddNewlyCreatedDBObject(MulLdr, True)

                            AppTrns.Commit()

                        End Using

                    Case Is = "Mtext"

                        ' ORTHOMODE is saved and forced on so the second pick lies horizontally or
                        ' vertically from the first, which gives rotations in 90 degree steps. It
                        ' is restored after the picks whether they succeed or not.
                        Dim ActOrt As Integer = Application.GetSystemVariable("ORTHOMODE")

                        Application.SetSystemVariable("CMDECHO", 0)

                        Application.SetSystemVariable("ORTHOMODE", 1)

                        Dim StaOpt As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner of Mtext:")

                        Dim StaRes As PromptPointResult = ActEdt.GetPoint(StaOpt)

                        If StaRes.Status = PromptStatus.OK Then

                            Dim EndOpt As New PromptPointOptions(vbCrLf & "DS> Second Point to determine Rotation & Width:")

                            EndOpt.UseBasePoint = True

                            EndOpt.BasePoint = StaRes.Value

                            Dim EndRes As PromptPointResult = ActEdt.GetPoint(EndOpt)

                            If EndRes.Status = PromptStatus.OK Then

                                Dim ActDbs As Database = Application.DocumentManager.MdiActiveDocument.Database

                                Using AppTrns As Transaction = ActDbs.TransactionManager.StartTransaction

                                    Dim SpaRec As BlockTableRecord = AppTrns.GetObject(ActDbs.CurrentSpaceId, OpenMode.ForWrite)

                                    Using ObjTxt As New MText()

                                        ObjTxt.SetDatabaseDefaults(ActDbs)

                                        ObjTxt.Contents = KeyCod

                                        ObjTxt.Location = StaRes.Value

                                        ' Width is the pick distance only when descriptions are
                                        ' placed (UseCol 1), so long text wraps. Codes get width
                                        ' 0, which means the MText does not wrap.
                                        ObjTxt.Width = IIf(UseCol = 1, Distance(StaRes.Value, EndRes.Value, False), 0.0)

                                        ' Rotation follows the direction from the first pick to
                                        ' the second, as computed by AngleMath.
                                        ObjTxt.Rotation = AngleMath(StaRes.Value, EndRes.Value)

                                        SpaRec.AppendEntity(ObjTxt)

                                        AppTrns.AddNewlyCreatedDBObject(ObjTxt, True)

                                        AppTrns.Commit()

                                    End Using

                                End Using

                            End If

                        End If

                        Application.SetSystemVariable("ORTHOMODE", ActOrt)

                        Application.SetSystemVariable("CMDECHO", 1)

                End Select

                ActEdt.ShowPrompt()

            End Using

        End If

    End Sub

    Private Sub DatExl_Click(sender As Object, e As EventArgs) Handles DatExl.Click

        SendToExcel(Me.DatGrd, False)

    End Sub

    Private Sub DatExp_Click(sender As Object, e As EventArgs) Handles DatExp.Click

        SendToFile(Me.DatGrd)

    End Sub

    ''' <summary>
    ''' Edited cells turn red to mark unsaved changes. DatSav resets every cell to the normal text
    ''' color after writing.
    ''' </summary>
    Private Sub DatGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DatGrd.CellEndEdit

        DatGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = System.Drawing.Color.Red

    End Sub

    ''' <summary>
    ''' Copies the entered row's code or description, chosen by UseCol, into PlcTxt for CmdPrc. If
    ''' the lookup fails, including when it is called with no event arguments as
    ''' DatGrp_SelectedIndexChanged does, PlcTxt is cleared.
    ''' </summary>
    Private Sub DatGrd_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DatGrd.RowEnter

        ' Skipped during FileLoad so binding does not overwrite PlcTxt with each row it enters.
        If LodAct Then Exit Sub

        Try

            PlcTxt.Text = DatGrd.Item(UseCol, e.RowIndex).Value

        Catch ex As Exception

            PlcTxt.Text = ""

        End Try

    End Sub

    ''' <summary>
    ''' Converts a CSV, KDS or KEY file into a KEYNOTES table, writes it as XML next to the source
    ''' and loads that XML through FileLoad, so every format ends up in the same .kds.xml form.
    ''' </summary>
    Private Sub DatImp_Click(sender As Object, e As EventArgs) Handles DatImp.Click

        Using DlgFil As New OpenFileDialog

            DlgFil.Filter = "All Supported Formats|*.kds;*.key;*.csv|" _
                            & "Comma Delimited Ascii (*.csv)|*.csv|" _
                            & "Keynotes Data Legacy (*.kds)|*.kds|" _
                            & "Ketiv Keynotes Format (*.key)|*.key"

            DlgFil.Title = "Select File"

            DlgFil.InitialDirectory = Prefix(ActEdt)

            If (DlgFil.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

                DoEvents()

                Dim LodFil As String = DlgFil.FileName

                ' Local table, separate from the WrkTbl field. The field is replaced only when
                ' FileLoad reads the written XML back.
                Dim WrkTbl As New DataTable

                WrkTbl.Columns.Add("CODE", GetType(String))

                WrkTbl.Columns.Add("DESCRIPTION", GetType(String))

                WrkTbl.Columns.Add("GROUP", GetType(String))

                WrkTbl.TableName = "KEYNOTES"

                Select Case Path.GetExtension(LodFil).ToUpper

                    ' CSV columns are positional: the first is the code, the second the
                    ' description and an optional third the group. Any further columns are
                    ' ignored.
                    Case Is = ".CSV"

                        Dim SrcTbl As New DataTable

                        LoadCSV(SrcTbl, LodFil)

                        For Each SrcRow As DataRow In SrcTbl.Rows

                            Dim NewRow As DataRow = WrkTbl.Rows.Add

                            NewRow.Item("CODE") = SrcRow.Item(0)

                            NewRow.Item("DESCRIPTION") = SrcRow.Item(1)

                            If SrcTbl.Columns.Count > 2 Then NewRow.Item("GROUP") = SrcRow.Item(2)

                        Next

                        ' Swaps the three-letter extension: notes.csv becomes notes. and then
                        ' notes.kds.xml.
                        LodFil = LodFil.Substring(0, LodFil.Length - 3)

                        LodFil = LodFil & "kds.xml"

                    Case Is = ".KDS"

                        ' KDS holds a header line, two lines that are skipped, and then one line
                        ' with every keynote as a parenthesized list of quoted strings.
                        Using DatRdr As New StreamReader(LodFil, System.Text.Encoding.Default)

                            ' With any other first line no rows are added, and the empty table is
                            ' still written below.
                            If DatRdr.ReadLine = "TP60KEY" Then

                                DatRdr.ReadLine()

                                DatRdr.ReadLine()

                                Dim StrLin As String

                                StrLin = DatRdr.ReadLine.Trim

                                ' For ((\"A1\" \"Wall\" \"G1\") (\"A2\" \"Door\" \"G2\")) the
                                ' Substring drops two characters at each end, leaving \"A1\"
                                ' \"Wall\" \"G1\") (\"A2\" \"Door\" \"G2\". The Replace then turns
                                ' each \") (\" boundary into the split character.
                                StrLin = StrLin.Substring(2, StrLin.Length - 4)

                                StrLin = StrLin.Replace(") (", "¦")

                                Dim KeyLst As New List(Of String)(StrLin.Split("¦"c))

                                For Each KeyStr As String In KeyLst

                                    ' Each entry loses its outer quotes, so \"A1\" \"Wall\" \"G1\"
                                    ' becomes A1\" \"Wall\" \"G1. Its quote-space-quote separators
                                    ' then become the split character, giving A1, Wall and G1 as
                                    ' code, description and group.
                                    KeyStr = KeyStr.Substring(1, KeyStr.Length - 2)

                                    KeyStr = KeyStr.Replace(""" """, "¦")

                                    Dim WrkLst As New List(Of String)(KeyStr.Split("¦"c))

                                    Dim NewRow As DataRow = WrkTbl.Rows.Add

                                    NewRow.Item("CODE") = WrkLst(0)

                                    NewRow.Item("DESCRIPTION") = WrkLst(1)

                                    NewRow.Item("GROUP") = WrkLst(2)

                                Next

                            End If

                            DatRdr.Close()

                        End Using

                        ' notes.kds becomes notes.kds.xml.
                        LodFil = LodFil & ".xml"

                    ' In KEY files, lines starting with ** carry the structure. A numeric
                    ' remainder starts a new keynote with that code under the current group, and
                    ' any other remainder not starting with a third * becomes the group name for
                    ' the keynotes that follow. Plain lines extend the current keynote's
                    ' description.
                    Case Is = ".KEY"

                        Dim GrpNam As String = ""

                        Dim CurRow As DataRow = Nothing

                        Using DatRdr As New StreamReader(LodFil, System.Text.Encoding.Default)

                            While DatRdr.Peek >= 0

                                Dim StrLin As String

                                StrLin = DatRdr.ReadLine.Trim

                                If IsValid(StrLin) Then

                                    If StrLin.StartsWith("**") Then

                                        Dim WrkTmp As String = StrLin.Substring(2)

                                        If Not WrkTmp.StartsWith("*") Then

                                            If IsNumeric(WrkTmp) Then

                                                CurRow = WrkTbl.Rows.Add

                                                CurRow.Item("CODE") = WrkTmp

                                                CurRow.Item("DESCRIPTION") = ""

                                                CurRow.Item("GROUP") = GrpNam

                                            Else

                                                GrpNam = WrkTmp

                                            End If

                                        End If

                                    Else

                                        Dim WrkDes = CurRow.Item("DESCRIPTION")

                                        ' Continuation lines are appended to the description. A
                                        ' space is put in front only when IsValid accepts the text
                                        ' already collected.
                                        WrkDes = WrkDes & IIf(IsValid(CStr(WrkDes)), " ", "") & StrLin

                                        CurRow.Item("DESCRIPTION") = WrkDes

                                    End If

                                End If

                            End While

                            DatRdr.Close()

                        End Using

                        ' notes.key becomes notes.kds.xml.
                        LodFil = LodFil.Substring(0, LodFil.Length - 3)

                        LodFil = LodFil & "kds.xml"

                End Select

                WrkTbl.TableName = "KEYNOTES"

                ' Any XML file with the same name is overwritten.
                WrkTbl.WriteXml(LodFil)

                FileLoad(LodFil)

                MsgBox("File [" & LodFil & "] Created & Loaded.", MsgBoxStyle.Information, Me.Text)

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Shows only the rows whose GROUP cell equals the chosen group, or every row when * is chosen.
    ''' </summary>
    Private Sub DatGrp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DatGrp.SelectedIndexChanged

        If LodAct Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        DatGrd.SuspendLayout()

        ' A DataGridView cannot hide its new-row placeholder or its current row. The placeholder
        ' is therefore turned off and the current cell cleared before visibility changes, and both
        ' are restored afterwards.
        DatGrd.AllowUserToAddRows = False

        DatGrd.CurrentCell = Nothing

        If DatGrp.Text = "*" Then

            For RowIdx = 0 To DatGrd.RowCount - 1

                DatGrd.Rows(RowIdx).Visible = True

            Next

        Else

            For RowIdx = 0 To DatGrd.RowCount - 1

                DatGrd.Rows(RowIdx).Visible = IIf(DatGrp.Text = DatGrd.Item("GROUP", RowIdx).Value, True, False)

            Next

        End If

        DatGrd.AllowUserToAddRows = True

        DatGrd.CurrentCell = DatGrd.FirstDisplayedCell

        DatGrd.ResumeLayout()

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Refreshes PlcTxt after filtering. With no event arguments this call ends in the Catch of
        ' DatGrd_RowEnter, which clears it.
        DatGrd_RowEnter(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Starts an empty keynote table bound to the grid. LstFil is kept, so DatSav still proposes
    ''' the last file, and DatGrp keeps the old groups until the next FileLoad.
    ''' </summary>
    Private Sub DatNew_Click(sender As Object, e As EventArgs) Handles DatNew.Click

        Me.WrkTbl = New DataTable

        WrkTbl.Columns.Add("CODE", GetType(String))

        WrkTbl.Columns.Add("DESCRIPTION", GetType(String))

        WrkTbl.Columns.Add("GROUP", GetType(String))

        DatGrd.SuspendLayout()

        DatGrd.DataSource = WrkTbl

        DatGrd.Columns("CODE").AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells

        DatGrd.Columns("DESCRIPTION").AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill

        DatGrd.Columns("DESCRIPTION").DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True

        DatGrd.Columns("GROUP").AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells

        DatGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Opens an existing .kds.xml through FileLoad, which also makes it the remembered file.
    ''' </summary>
    Private Sub DatOpn_Click(sender As Object, e As EventArgs) Handles DatOpn.Click

        Using DlgFil As New OpenFileDialog

        DlgFil.Filter = "Key Data Source (*.kds.xml)|*.kds.xml"

        DlgFil.Title = "Select File"

        DlgFil.InitialDirectory = Prefix(ActEdt)

        If (DlgFil.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

            FileLoad(DlgFil.FileName)

        End If

        End Using

    End Sub

    Private Sub DatPrt_Click(sender As Object, e As EventArgs) Handles DatPrt.Click

        SendToBrowser(Me.DatGrd)

    End Sub

    ''' <summary>
    ''' Writes WrkTbl as XML to the chosen file and remembers the path. TableName must be KEYNOTES
    ''' so that FileLoad's table of the same name reads the rows back.
    ''' </summary>
    Private Sub DatSav_Click(sender As Object, e As EventArgs) Handles DatSav.Click

        Using DlgFil As New SaveFileDialog

            DlgFil.Filter = "Key Data Source (*.kds.xml)|*.kds.xml"

            DlgFil.Title = "Specify File"

            DlgFil.FileName = LstFil

            If (DlgFil.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

                LstFil = DlgFil.FileName

                WrkTbl.TableName = "KEYNOTES"

                WrkTbl.WriteXml(LstFil)

                ' Clears the red unsaved marks set in DatGrd_CellEndEdit.
                For rwIdx As Integer = 0 To DatGrd.RowCount - 1

                    For clIdx As Integer = 0 To DatGrd.ColumnCount - 1

                        DatGrd.Item(clIdx, rwIdx).Style.ForeColor = System.Drawing.SystemColors.ControlText

                    Next

                Next

            End If

        End Using

    End Sub

    Private Sub DatTbl_Click(sender As Object, e As EventArgs) Handles DatTbl.Click

        SendToTable(Me.DatGrd)

    End Sub

    Private Sub DatWrd_Click(sender As Object, e As EventArgs) Handles DatWrd.Click

        SendToWord(Me.DatGrd, False)

    End Sub

    Private Sub GrpSho_Click(sender As Object, e As EventArgs) Handles GrpSho.Click

        ' FileLoad reapplies this setting after each rebind, because binding recreates the
        ' columns.
        DatGrd.Columns("GROUP").Visible = GrpSho.Checked

    End Sub

    ''' <summary>
    ''' Makes UseCod and UseDes behave as a pair of exclusive options. Both are cleared, the clicked
    ''' one (reached late-bound through sender) is checked, and UseCol follows it.
    ''' </summary>
    Private Sub LabelMethodChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseCod.Click, UseDes.Click

        Me.UseCod.Checked = False

        Me.UseDes.Checked = False

        sender.Checked = True

        Select Case True

            Case Is = UseCod.Checked

                UseCol = 0

            Case Is = UseDes.Checked

                UseCol = 1

        End Select

    End Sub

    ''' <summary>
    ''' Removes the document-switch handler added in Load and saves the form's settings under
    ''' ToolPac and ObjKey for the next Load.
    ''' </summary>
    Private Sub MainForm_HandleDestroyed(sender As Object, e As EventArgs) Handles MyBase.HandleDestroyed

        RemoveHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged

        RegPutValue("ToolPac", ObjKey, "BlkScl", BlkScl.Text)

        RegPutValue("ToolPac", ObjKey, "CmdOpt", CmdOpt.Text)

        RegPutValue("ToolPac", ObjKey, "GrpSho", GrpSho.Checked)

        RegPutValue("ToolPac", ObjKey, "PrcSym", PrcSym.Checked)

        RegPutValue("ToolPac", ObjKey, "UseCod", UseCod.Checked)

        RegPutValue("ToolPac", ObjKey, "UseDes", UseDes.Checked)

        RegPutValue("ToolPac", ObjKey, "LstFil", Me.LstFil)

    End Sub

    ''' <summary>
    ''' Restores settings, using defaults on a first run, and loads the last file or default.kds.xml
    ''' in the Data folder beside the application. It then subscribes to document switches and runs
    ''' DocChanged once so BlkLst matches the current drawing.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim DflFil As String = My.Application.Info.DirectoryPath & "\Data\default.kds.xml"

        BlkScl.Text = RegGetValue("ToolPac", ObjKey, "BlkScl", "DIMSCALE")

        CmdOpt.Text = RegGetValue("ToolPac", ObjKey, "CmdOpt", "Mtext")

        GrpSho.Checked = RegGetValue("ToolPac", ObjKey, "GrpSho", True)

        PrcSym.Checked = RegGetValue("ToolPac", ObjKey, "PrcSym", True)

        UseCod.Checked = RegGetValue("ToolPac", ObjKey, "UseCod", True)

        UseDes.Checked = RegGetValue("ToolPac", ObjKey, "UseDes", False)

        LstFil = RegGetValue("ToolPac", ObjKey, "LstFil", DflFil)

        ' If the file is missing, FileLoad only echoes a message.
        FileLoad(LstFil)

        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocChanged

        DocChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Keeps the label that shows the loaded path as wide as the status strip.
    ''' </summary>
    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

        StaLab.Width = StaStr.Width

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub PrcAll_Click(sender As Object, e As EventArgs) Handles PrcAll.Click

        ' Ticks the checkbox column of every result row, so PrcGen includes them all.
        For RowIdx As Integer = 0 To PrcGrd.RowCount - 1

            PrcGrd.Item(0, RowIdx).Value = True

        Next

    End Sub

    ''' <summary>
    ''' Scans the whole drawing for keynotes in use and lists each code once. Each row gets a
    ''' checked box, a block name where one was found, and the code's description from WrkTbl.
    ''' </summary>
    Private Sub PrcCol_Click(sender As Object, e As EventArgs) Handles PrcCol.Click

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        PrcGrd.Rows.Clear()

        Dim SelFlt As New List(Of TypedValue)

        ' DXF type names: INSERT for block references, plus MTEXT and MULTILEADER.
        SelFlt.Add(New TypedValue(DxfCode.Start, "INSERT,MTEXT,MULTILEADER"))

        Dim SelOpt As New SelectionFilter(SelFlt.ToArray)

        Dim ObjSet As PromptSelectionResult = ActEdt.SelectAll(SelOpt)

        If ObjSet.Status = PromptStatus.OK Then

            ' Code-to-description lookup built from the loaded table. For duplicate codes the
            ' first row wins, and a null description becomes an empty string.
            Dim KeyLst As New SortedDictionary(Of String, String)

            For Each datRow As DataRow In WrkTbl.Rows

                Dim KeyCod As String = datRow.Item("CODE")

                Dim KeyDes = ""

                If Not IsDBNull(datRow.Item("DESCRIPTION")) Then KeyDes = datRow.Item("DESCRIPTION")

                If Not KeyLst.ContainsKey(KeyCod) Then KeyLst.Add(KeyCod, KeyDes)

            Next

            If KeyLst.Count > 0 Then

                ' Maps each code found in the drawing to a block name. It is sorted, so result
                ' rows come out in code string order; for example, 10 sorts before 9.
                Dim KeyUse As New SortedDictionary(Of String, String)

                Dim ObjIds As New List(Of ObjectId)(ObjSet.Value.GetObjectIds)

                Using AppTrns As Transaction = ActDbs.TransactionManager.StartTransaction()

                    ProgressInit(ActEdt, "Evaluating: ", ObjIds.Count)

                    For Each ObjId As ObjectId In ObjIds

                        Dim AppEnt As Entity = ObjId.GetObject(OpenMode.ForRead)

                        ' Dispatch is on the runtime class name, so objects whose class has
                        ' another name fall through every case.
                        Select Case AppEnt.GetType.Name

                            Case Is = "BlockReference"

                                Dim InsBlk As BlockReference = DirectCast(AppEnt, BlockReference)

                                Dim BlkRec As BlockTableRecord = AppTrns.GetObject(InsBlk.BlockTableRecord, OpenMode.ForRead, False)

                                For Each AnyId In InsBlk.AttributeCollection

                                    Dim AtbId As ObjectId = AnyId
                                    ' The trailing arguments skip erased objects and force objects
                                    ' on locked layers open, so attributes on locked layers are
                                    ' still read.
                                    Dim AtbRef As AttributeReference = AppTrns.GetObject(AtbId, OpenMode.ForRead, False, True)

                                    If AtbRef.Tag.ToUpper = "KEYNOTE" Then

                                        Dim KeyCod As String = AtbRef.TextString

                                        ' A code found in several places keeps the first block
                                        ' name. An entry added earlier with an empty name from
                                        ' MText receives the block name when a block using that
                                        ' code is seen later.
                                        If KeyLst.ContainsKey(KeyCod) Then

                                            If Not KeyUse.ContainsKey(KeyCod) Then

                                                KeyUse.Add(KeyCod, BlkRec.Name)

                                            ElseIf KeyUse(KeyCod) = "" Then

                                                KeyUse(KeyCod) = BlkRec.Name

                                            End If

                                        End If

                                    End If

                                Next

                            Case Is = "MLeader"

                                Dim MulLdr As MLeader = DirectCast(AppEnt, MLeader)

                                Select Case MulLdr.ContentType

                                    Case Is = ContentType.BlockContent

                                        Dim ObjBth As ObjectId = MulLdr.BlockContentId

                                        Dim BlkRec As BlockTableRecord = AppTrns.GetObject(ObjBth, OpenMode.ForRead)

                                        If BlkRec.HasAttributeDefinitions Then

                                            For Each AtbId In BlkRec

                                                Dim AppDef As Entity = AppTrns.GetObject(AtbId, OpenMode.ForRead)

                                                If TypeOf AppDef Is AttributeDefinition Then

                                                    Dim ViwDef As AttributeDefinition = DirectCast(AppDef, AttributeDefinition)

                                                    ' Reads the leader's own attribute value for this
                                                    ' definition, which is the one CmdPrc set with
                                                    ' SetBlockAttribute.
                                                    Dim AtbRef As AttributeReference = MulLdr.GetBlockAttribute(AtbId)

                                                    If AtbRef.Tag.ToUpper = "KEYNOTE" Then

                                                        Dim KeyCod As String = AtbRef.TextString

                                                        If KeyLst.ContainsKey(KeyCod) Then

                                                            If Not KeyUse.ContainsKey(KeyCod) Then

                                                                KeyUse.Add(KeyCod, BlkRec.Name)

                                                            ElseIf KeyUse(KeyCod) = "" Then

                                                                KeyUse(KeyCod) = BlkRec.Name

                                                            End If

                                                        End If

                                                    End If

                                                End If

                                            Next

                                        End If

                                    Case Is = ContentType.MTextContent

                                        Dim KeyCod As String = MulLdr.MText.Text

                                        ' Counts only short MText (under 12 characters) whose
                                        ' plain text equals a known code, so longer notes are
                                        ' never matched. Such an entry has no block name.
                                        If KeyCod.Length < 12 AndAlso KeyLst.ContainsKey(KeyCod) Then

                                            If Not KeyUse.ContainsKey(KeyCod) Then KeyUse.Add(KeyCod, "")

                                        End If

                                End Select

                            Case Is = "MText"

                                Dim MulTxt As MText = DirectCast(AppEnt, MText)

                                Dim KeyCod As String = MulTxt.Text

                                If KeyCod.Length < 12 AndAlso KeyLst.ContainsKey(KeyCod) Then

                                    If Not KeyUse.ContainsKey(KeyCod) Then KeyUse.Add(KeyCod, "")

                                End If

                        End Select

                        ProgressBump(ActEdt)

                    Next

                    ProgressStop(ActEdt)

                End Using

                If KeyUse.Count > 0 Then

                    For Each KeyVal In KeyUse

                        ' Row cells in order: include checkbox, code, block name (empty for codes
                        ' found only in MText), description.
                        PrcGrd.Rows.Add({True, KeyVal.Key, KeyVal.Value, KeyLst.Item(KeyVal.Key)})

                    Next

                End If

            End If

        Else

            ' Reached when the selection finds nothing of those types. An empty code table instead
            ' gives an empty list with no message.
            EchoString(ActEdt, "DS> No Key Elements Found !!!", True)

        End If

        ' The selection and generate buttons are enabled even when nothing was found.
        PrcAll.Enabled = True

        PrcNon.Enabled = True

        PrcSym.Enabled = True

        PrcGen.Enabled = True

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub PrcCpy_Click(sender As Object, e As EventArgs) Handles PrcCpy.Click

        Copy(PrcGrd)

    End Sub

    Private Sub PrcExl_Click(sender As Object, e As EventArgs) Handles PrcExl.Click

        SendToExcel(PrcGrd, False)

    End Sub

    ''' <summary>
    ''' Builds the off-screen WrkGrd with Key and Description columns from the checked result rows.
    ''' Each row's Tag keeps the block name so PrcTbl can add a symbol column. Running it again
    ''' replaces WrkGrd entirely.
    ''' </summary>
    Private Sub PrcGen_Click(sender As Object, e As EventArgs) Handles PrcGen.Click

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        WrkGrd = New System.Windows.Forms.DataGridView

        WrkGrd.Tag = "Keynote Table"

        Dim KeyCol As New DataGridViewTextBoxColumn

        KeyCol.Name = "KeyCol"

        KeyCol.HeaderText = "Key"

        WrkGrd.Columns.Add(KeyCol)

        Dim DesCol As New DataGridViewTextBoxColumn

        DesCol.Name = "DesCol"

        DesCol.HeaderText = "Description"

        WrkGrd.Columns.Add(DesCol)

        WrkGrd.RowHeadersVisible = False

        WrkGrd.AllowUserToAddRows = False

        WrkGrd.Rows.Clear()

        For RowIdx As Integer = 0 To PrcGrd.RowCount - 1

            ' Column 0 is the include checkbox, column 1 the code and column 3 the description.
            If PrcGrd.Item(0, RowIdx).Value = True Then

                Dim KeyCod As String = PrcGrd.Item(1, RowIdx).Value

                Dim KeyDes As String = PrcGrd.Item(3, RowIdx).Value

                ' Rows.Add returns the new row's index, which is used to set its Tag.
                WrkGrd.Rows(WrkGrd.Rows.Add({KeyCod, KeyDes})).Tag = PrcGrd("PrcBlk", RowIdx).Value

            End If

        Next

        ' The outputs become available only now that WrkGrd exists. PrcCpy, PrcExl, PrcPrt, PrcSav
        ' and PrcWrd pass PrcGrd itself; only PrcTbl uses WrkGrd.
        PrcCpy.Enabled = True

        PrcSav.Enabled = True

        PrcPrt.Enabled = True

        PrcTbl.Enabled = True

        PrcExl.Enabled = True

        PrcWrd.Enabled = True

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub PrcNon_Click(sender As Object, e As EventArgs) Handles PrcNon.Click

        For RowIdx As Integer = 0 To PrcGrd.RowCount - 1

            PrcGrd.Item(0, RowIdx).Value = False

        Next

    End Sub

    Private Sub PrcPrt_Click(sender As Object, e As EventArgs) Handles PrcPrt.Click

        SendToBrowser(PrcGrd)

    End Sub

    Private Sub PrcSav_Click(sender As Object, e As EventArgs) Handles PrcSav.Click

        SendToFile(PrcGrd)

    End Sub

    ''' <summary>
    ''' Sends WrkGrd to SendToTable under a document lock. When PrcSym is checked, a leading Symbol
    ''' column is added whose cells read &lt;&lt;block name&gt;&gt; for rows that have a block name.
    ''' </summary>
    Private Sub PrcTbl_Click(sender As Object, e As EventArgs) Handles PrcTbl.Click

        Using DocLok As DocumentLock = Application.DocumentManager.MdiActiveDocument.LockDocument

            If PrcSym.Checked Then

                Dim SymCol As New DataGridViewTextBoxColumn

                SymCol.Name = "SymCol"

                SymCol.HeaderText = "Symbol"

                WrkGrd.Columns.Insert(0, SymCol)

                ' Each WrkGrd row carries in its Tag the block name copied from its PrcGrd row.
                For RowIdx As Integer = 0 To WrkGrd.RowCount - 1

                    Dim SymTxt As String = WrkGrd.Rows(RowIdx).Tag

                    If IsValid(SymTxt) Then

                        WrkGrd("SymCol", RowIdx).Value = "<<" & SymTxt & ">>"

                    End If

                Next

            End If

            ' The form stays disabled until SendToTable returns.
            Me.Enabled = False

            AppActivate(Caption(ActEdt))

            SendToTable(WrkGrd)

            ' The Symbol column is removed afterwards so pressing the button again does not insert
            ' a second one.
            If WrkGrd.Columns.Contains("SymCol") Then WrkGrd.Columns.Remove("SymCol")

            Me.Enabled = True

        End Using

    End Sub

    Private Sub PrcWrd_Click(sender As Object, e As EventArgs) Handles PrcWrd.Click

        SendToWord(PrcGrd, False)

    End Sub

    ''' <summary>
    ''' Handler for DocumentBecameCurrent, also called once from Load. It rebuilds BlkLst for the
    ''' drawing that is now current.
    ''' </summary>
    Private Sub DocChanged(sender As Object, e As DocumentCollectionEventArgs)

        BlkRef_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Reads a KEYNOTES XML file into a new WrkTbl and binds it to DatGrd. It records the path in
    ''' StaLab and LstFil and rebuilds the group list as * followed by each distinct GROUP in row
    ''' order.
    ''' </summary>
    Private Sub FileLoad(LodFil As String)

        If File.Exists(LodFil) Then

            LodAct = True

            EchoString(ActEdt, "DS> Loading [" & LodFil & "] ...", False)

            WrkTbl = New DataTable

            ' The columns are declared before ReadXml so all three fields exist as strings and the
            ' table name matches the row elements written by WriteXml.
            WrkTbl.Columns.Add("CODE", GetType(String))

            WrkTbl.Columns.Add("DESCRIPTION", GetType(String))

            WrkTbl.Columns.Add("GROUP", GetType(String))

            WrkTbl.TableName = "KEYNOTES"

            WrkTbl.ReadXml(LodFil)

            DatGrd.SuspendLayout()

            DatGrd.DataSource = WrkTbl

            DatGrd.Columns("CODE").AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells

            DatGrd.Columns("DESCRIPTION").AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill

            DatGrd.Columns("DESCRIPTION").DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True

            DatGrd.Columns("GROUP").Visible = GrpSho.Checked

            DatGrd.ResumeLayout()

            EchoString(ActEdt, "DS> Loading [" & LodFil & "] ... Done", True)

            StaLab.Text = LodFil

            LstFil = LodFil

            DatGrp.Items.Clear()

            DatGrp.Items.Add("*")

            DatGrp.Text = "*"

            For Each datRow As DataRow In WrkTbl.Rows

                If Not DatGrp.Items.Contains(datRow.Item("GROUP")) Then DatGrp.Items.Add(datRow.Item("GROUP"))

            Next

            LodAct = False

            ' Leaves no cell selected once loading is finished.
            DatGrd.CurrentCell = Nothing

        Else

            EchoString(ActEdt, "DS> [" & LodFil & "] File Not Found !!!", True)

        End If


    End Sub

#End Region

#End Region

End Class

#End Region
