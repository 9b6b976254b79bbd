' Manages a keynote table of codes, descriptions and groups in BricsCAD and places keynotes into
' the drawing. FileLoad reads a .kds.xml file into WrkTbl and shows it unbound in DatGrd, and
' TblFill copies grid edits back into WrkTbl before any save or drawing scan. Entering a grid row
' puts its code or its description, chosen by UseCol, into PlcTxt. CmdPrc then places that text as
' a block attribute, a multileader or Mtext. PrcCol scans the drawing for codes in use, PrcGen
' copies the ticked results into WrkGrd, and PrcTbl sends WrkGrd to a drawing table; DatImp
' converts .csv, .kds and .key files to .kds.xml before loading them. Settings are stored with
' RegPutValue under ObjKey when the form's handle is destroyed and read back with RegGetValue on
' load.
Imports System.IO
Imports System.Xml
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class AnnKeyNotes

#Region " Object Specific Variables "

    ''' <summary>
    ''' Index of the DatGrd column that row entry copies into PlcTxt: 0 is CODE and 1 is
    ''' DESCRIPTION, because GrdFill adds the columns in WrkTbl's order. CmdPrc gives Mtext a width
    ''' only when this is 1.
    ''' </summary>
    Private UseCol As Integer = 0
    ''' <summary>
    ''' Path of the keynote file last loaded or saved. The Save dialog proposes it, and it is
    ''' written to the registry on close.
    ''' </summary>
    Private LstFil As String = ""
    ''' <summary>
    ''' True only while FileLoad refills the grid and the group list.
    ''' </summary>
    Private LodAct As Boolean = False
    ''' <summary>
    ''' Registry subkey for this form's settings, and the help topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "AnnKeyNot"
    ''' <summary>
    ''' Key and description grid that PrcGen builds from the ticked scan results and PrcTbl reads.
    ''' It is Nothing until PrcGen runs.
    ''' </summary>
    Private WrkGrd As DataGridView = Nothing
    ''' <summary>
    ''' Keynote table with CODE, DESCRIPTION and GROUP string columns. GrdFill fills the grid from
    ''' it, and TblFill rebuilds it from the grid.
    ''' </summary>
    Private WrkTbl As DataTable = Nothing

#End Region

    ''' <summary>
    ''' Falls back to Mtext when BlkLst has no selection and the mode contains Block, which covers
    ''' both Block and LeaderBlock. Both of those modes need a block named in BlkLst.
    ''' </summary>
    Private Sub BlkLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkLst.SelectedIndexChanged
        If CmdOpt.Text.Contains("Block") AndAlso BlkLst.SelectedIndex < 0 Then CmdOpt.Text = "Mtext"
    End Sub

    ''' <summary>
    ''' Refills BlkLst with every block whose TagList includes KEYNOTE, which are the blocks CmdPrc
    ''' can fill with keynote text. DocChanged also calls this, so the list follows the current
    ''' drawing.
    ''' </summary>
    Private Sub BlkRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlkRef.Click
        Dim BlkNam As String
        Dim oBlkTbl As BlockTableRecord
        BlkLst.Items.Clear()
        Using oTrans As Transaction = ActDbs.TransactionManager.StartTransaction()
            For Each BlkNam In BlockList(ActDbs, False, False)
                oBlkTbl = BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)
                If oBlkTbl.TagList.Contains("KEYNOTE") Then BlkLst.Items.Add(BlkNam)
            Next BlkNam
            oTrans.Commit()
        End Using
        ' Selecting the first entry lets the block modes work at once. When no block qualifies,
        ' the index stays at -1.
        If BlkLst.Items.Count > 0 Then BlkLst.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Places the PlcTxt text in the current drawing in the mode named by CmdOpt: a block insert
    ''' with its KEYNOTE attribute set, a multileader holding Mtext or a block, or a free Mtext.
    ''' Nothing happens when PlcTxt fails SupExtStrings.IsValid, and a cancelled point prompt ends
    ''' the chosen mode without changing the drawing.
    ''' </summary>
    Private Sub CmdPrc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrc.Click
        Dim KeyDes As String = PlcTxt.Text
        If Not SupExtStrings.IsValid(KeyDes) Then Exit Sub
        ' Brings the editor window forward so the point prompts below take their input there
        ' rather than in this form.
        AppActivate(ActEdt.Caption)
        Dim KeyScl As Double
        Dim KeyHgt As Double
        KeyHgt = CDbl(Application.GetSystemVariable("TEXTSIZE"))
        ' The scale starts as DIMSCALE and is replaced only by a numeric BlkScl. The saved default
        ' text DIMSCALE is not numeric, so it keeps the system variable: with DIMSCALE 48, BlkScl
        ' "DIMSCALE" inserts at 48, while "2" inserts at 2.
        KeyScl = CDbl(Application.GetSystemVariable("DIMSCALE"))
        If IsNumeric(BlkScl.Text) Then KeyScl = BlkScl.Text.ToDouble
        ' The document is locked because the drawing is changed from a form event rather than a
        ' command. The lock is held until the chosen mode has finished.
        Using MyDoc = Application.DocumentManager.MdiActiveDocument.LockDocument
            AppActivate(ActEdt.Caption)
            Select Case CmdOpt.Text
                Case "Block"
                    Dim InsPtO As New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
                    Dim InsPtR As PromptPointResult = ActEdt.GetPoint(InsPtO)
                    If InsPtR.Status = PromptStatus.OK Then
                        Using KeyTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim KeyAtr As New Dictionary(Of String, String)
                            ' The dictionary maps attribute tags to values. Only KEYNOTE is
                            ' filled, which is why BlkRef lists only blocks that have that tag.
                            KeyAtr.Add("KEYNOTE", KeyDes)
                            Dim KeyBlk As BlockTableRecord = BlockRecByName(ActDbs, BlkLst.Text, OpenMode.ForWrite)
                            Dim KeyIns As BlockReference = AddInsert(ActSpc, KeyBlk, InsPtR.Value, KeyScl, 0R, KeyAtr)
                            KeyTrn.Commit()
                        End Using
                    End If
                Case "LeaderBlock", "LeaderText"
                    Dim OrgPtO As New PromptPointOptions(vbCrLf & "DS> First Point:")
                    Dim OrgPtR As PromptPointResult = ActEdt.GetPoint(OrgPtO)
                    If OrgPtR.Status = PromptStatus.OK Then
                        Dim DirPtO As New PromptPointOptions(vbCrLf & "DS> Second Point:")
                        ' Rubber-banding from the first point shows the leader line while the
                        ' second point is picked.
                        DirPtO.UseBasePoint = True
                        DirPtO.BasePoint = OrgPtR.Value
                        Dim DirPtR As PromptPointResult = ActEdt.GetPoint(DirPtO)
                        If DirPtR.Status = PromptStatus.OK Then
                            ' The first pick becomes the leader line's first vertex and the second
                            ' pick its last vertex, so the line runs in the order of the two
                            ' picks.
                            Dim TgtPt As Point3d = OrgPtR.Value
                            Dim ArwPt As Point3d = DirPtR.Value
                            Dim MyDwg = Application.DocumentManager.MdiActiveDocument.Database
                            Using MyTrn As Transaction = MyDwg.TransactionManager.StartTransaction
                                Dim MyBlkTbl As BlockTable = MyTrn.GetObject(MyDwg.BlockTableId, OpenMode.ForRead)
                                Dim BlkTblRes As BlockTableRecord = MyTrn.GetObject(MyDwg.CurrentSpaceId, OpenMode.ForWrite)
                                Dim MlrCrt As New MLeader
                                MlrCrt.SetDatabaseDefaults(MyDwg)
                                Dim LdrIdx As Integer = MlrCrt.AddLeader
                                Dim LinIdx As Integer = MlrCrt.AddLeaderLine(LdrIdx)
                                MlrCrt.AddFirstVertex(LinIdx, TgtPt)
                                MlrCrt.AddLastVertex(LinIdx, ArwPt)
                                ' LeaderText carries the keynote as Mtext, and LeaderBlock uses
                                ' the block named in BlkLst. When the drawing has no such block,
                                ' the leader is added with only the content its database defaults
                                ' give.
                                If CmdOpt.Text = "LeaderText" Then
                                    MlrCrt.ContentType = ContentType.MTextContent
                                    Dim TxtObj As New MText
                                    TxtObj.SetDatabaseDefaults()
                                    TxtObj.Contents = KeyDes
                                    MlrCrt.MText = TxtObj
                                    TxtObj.Dispose()
                                Else
                                    If MyBlkTbl.Has(BlkLst.Text) Then
                                        MlrCrt.ContentType = ContentType.BlockContent
                                        MlrCrt.BlockContentId = MyBlkTbl(BlkLst.Text)
                                        Dim MyBlkDef As BlockTableRecord = MyTrn.GetObject(MlrCrt.BlockContentId, OpenMode.ForRead)
                                        ' Attribute positions in the block definition are relative
                                        ' to the block's origin. This displacement moves them by
                                        ' the leader's block position, so the attribute text sits
                                        ' with the block content.
                                        Dim BlkMvx As Matrix3d = Matrix3d.Displacement(MlrCrt.BlockPosition.GetAsVector)
                                        For Each ObjPtr As ObjectId In MyBlkDef
                                            Dim AcdObj As Entity = MyTrn.GetObject(ObjPtr, OpenMode.ForWrite)
                                            If TypeOf (AcdObj) Is AttributeDefinition Then
                                                Dim AttDfn As AttributeDefinition = CType(AcdObj, AttributeDefinition)
                                                If Not AttDfn Is Nothing Then
                                                    ' Only the KEYNOTE attribute, compared upper-cased,
                                                    ' receives the keynote text. Other attribute
                                                    ' definitions get no value through
                                                    ' SetBlockAttribute.
                                                    If AttDfn.Tag.ToUpper = "KEYNOTE" Then
                                                        Dim AttRef As New AttributeReference
                                                        AttRef.SetAttributeFromBlock(AttDfn, BlkMvx)
                                                        AttRef.Position = AttDfn.Position.TransformBy(BlkMvx)
                                                        AttRef.TextString = KeyDes
                                                        MlrCrt.SetBlockAttribute(ObjPtr, AttRef)
                                                    End If
                                                End If
                                            End If
                                        Next ObjPtr
                                    End If
                                End If
                                ' The leader is appended to the current space and registered with
                                ' the transaction before the commit, as every new database object
                                ' must be.
                                BlkTblRes.AppendEntity(MlrCrt)
                                MyTrn.AddNewlyCreatedDBObject(MlrCrt, True)
                                MyTrn.Commit()
                            End Using
                        End If
                    End If
                Case "Mtext"
                    Dim OrtMde As Integer
                    ' ORTHOMODE and CMDECHO are saved, then echo is silenced and ortho is forced
                    ' on, so the second point is constrained orthogonally from the first. Both
                    ' variables are restored at the end of this case, whether or not the prompts
                    ' were accepted.
                    OrtMde = CInt(Application.GetSystemVariable("ORTHOMODE"))
                    Dim EchMde As Integer = CInt(Application.GetSystemVariable("CMDECHO"))
                    Application.SetSystemVariable("CMDECHO", 0)
                    Application.SetSystemVariable("ORTHOMODE", 1)
                    Dim OrgPtO As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner of Mtext:")
                    Dim OrgPtR As PromptPointResult = ActEdt.GetPoint(OrgPtO)
                    If OrgPtR.Status = PromptStatus.OK Then
                        Dim DirPtO As New PromptPointOptions(vbCrLf & "DS> Second Point to determine Rotation & Width:")
                        DirPtO.UseBasePoint = True
                        DirPtO.BasePoint = OrgPtR.Value
                        Dim DirPtR As PromptPointResult = ActEdt.GetPoint(DirPtO)
                        If DirPtR.Status = PromptStatus.OK Then
                            Dim MyDwg = Application.DocumentManager.MdiActiveDocument.Database
                            Using MyTrn As Transaction = MyDwg.TransactionManager.StartTransaction
                                Dim BlkTblRes As BlockTableRecord = MyTrn.GetObject(MyDwg.CurrentSpaceId, OpenMode.ForWrite)
                                Using MTxt As New MText
                                    MTxt.SetDatabaseDefaults(MyDwg)
                                    MTxt.Contents = KeyDes
                                    MTxt.Location = OrgPtR.Value
                                    ' The width comes from the pick distance only when
                                    ' descriptions are placed (UseCol 1); for example, points 40
                                    ' units apart give the text a 40-unit width to wrap in. Codes
                                    ' get width 0.
                                    MTxt.Width = IIf(UseCol = 1, Distance(OrgPtR.Value, DirPtR.Value, False), 0R)
                                    ' The rotation is AngleMath from the first point to the
                                    ' second, so one pick sets both the direction and, for
                                    ' descriptions, the width.
                                    MTxt.Rotation = AngleMath(OrgPtR.Value, DirPtR.Value)
                                    BlkTblRes.AppendEntity(MTxt)
                                    MyTrn.AddNewlyCreatedDBObject(MTxt, True)
                                    MyTrn.Commit()
                                End Using
                            End Using
                        End If
                    End If
                    Application.SetSystemVariable("ORTHOMODE", OrtMde)
                    Application.SetSystemVariable("CMDECHO", EchMde)
            End Select
            ActEdt.ShowPrompt()
        End Using

    End Sub

    Private Sub DatExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatExl.Click
        DatGrd.SendToExcel(False)
    End Sub

    Private Sub DatExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatExp.Click
        DatGrd.SendToFile
    End Sub

    ''' <summary>
    ''' An edited cell turns red until DatSav writes the file and resets every cell's colour.
    ''' </summary>
    Private Sub DatGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DatGrd.CellEndEdit
        DatGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' Copies the CODE or DESCRIPTION cell of the entered row, as chosen by UseCol, into PlcTxt for
    ''' CmdPrc to place. It is skipped while FileLoad runs. Any failure reading the cell, including
    ''' a call with no event arguments, clears PlcTxt instead.
    ''' </summary>
    Private Sub DatGrd_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DatGrd.RowEnter
        If LodAct Then Exit Sub
        Try
            PlcTxt.Text = CStr(DatGrd.Item(UseCol, e.RowIndex).Value)
        Catch ex As Exception
            PlcTxt.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Converts a .csv, .kds or .key keynote file into a KEYNOTES table, writes it beside the
    ''' source as a .kds.xml file and loads that file. An existing file of the same name is
    ''' overwritten.
    ''' </summary>
    Private Sub DatImp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatImp.Click
        Dim NewFil As String
        Using LodFil As New OpenFileDialog
            LodFil.Filter = "All Supported Formats|*.kds;*.key;*.csv|Comma Delimited Ascii (*.csv)|*.csv|Keynotes Data Legacy (*.kds)|*.kds|Ketiv Keynotes Format (*.key)|*.key"
            LodFil.Title = "Select File"
            LodFil.InitialDirectory = ActEdt.Prefix
            If LodFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                DoEvents()
                NewFil = LodFil.FileName
                Dim NewTbl As New DataTable
                Dim RowNew, RowOld As DataRow
                NewTbl.Columns.Add("CODE", GetType(String))
                NewTbl.Columns.Add("DESCRIPTION", GetType(String))
                NewTbl.Columns.Add("GROUP", GetType(String))
                NewTbl.TableName = "KEYNOTES"
                Select Case Path.GetExtension(NewFil).ToUpper
                    Case ".CSV"
                        Dim CsvTbl As New DataTable
                        CsvTbl.LoadCSV(NewFil)
                        ' Each CSV row gives CODE from its first field and DESCRIPTION from its
                        ' second. GROUP is filled only when the file has a third column; otherwise
                        ' it stays DBNull.
                        For Each RowOld In CsvTbl.Rows
                            RowNew = NewTbl.Rows.Add
                            RowNew("CODE") = RowOld(0)
                            RowNew("DESCRIPTION") = RowOld(1)
                            If CsvTbl.Columns.Count > 2 Then RowNew("GROUP") = RowOld(2)
                        Next RowOld
                        ' Cutting off the three-letter extension and adding kds.xml turns
                        ' notes.csv into notes.kds.xml.
                        NewFil = NewFil.Substring(0, NewFil.Length - 3)
                        NewFil += "kds.xml"
                    Case ".KDS"
                        Dim FilVrs As String
                        Dim ClgNam As String
                        Dim StrFig As String
                        Dim KeyLst As String
                        Dim KeyLyr As String
                        Dim KeyTmp As List(Of String)
                        Dim KeyRec As List(Of String)
                        Dim KeyEvl As String
                        Using textreader As New System.IO.StreamReader(NewFil, System.Text.Encoding.Default)
                            FilVrs = textreader.ReadLine
                            ' Only a file whose first line is exactly TP60KEY is parsed. Any other
                            ' first line yields an empty table, which is still written and loaded.
                            If FilVrs = "TP60KEY" Then
                                ClgNam = textreader.ReadLine  'the catalog name
                                KeyLyr = textreader.ReadLine
                                ' The second and third lines are read past, and the fourth holds
                                ' all the records. Cutting two characters from each end, replacing
                                ' ") (" with a marker and splitting gives one string per record:
                                ' for example, (("A" "B" "C") ("D" "E" "F")) becomes "A" "B" "C"
                                ' and "D" "E" "F".
                                StrFig = textreader.ReadLine.Trim
                                StrFig = StrFig.Substring(2, StrFig.Length - 4)
                                StrFig = StrFig.Replace(") (", "¦")
                                KeyTmp = New List(Of String)(StrFig.Split("¦"c))
                                For Each KeyLst In KeyTmp
                                    ' Dropping the outer quotes and splitting on the
                                    ' quote-space-quote marker turns "A" "B" "C" into A, B and C,
                                    ' which fill CODE, DESCRIPTION and GROUP. A record with fewer
                                    ' than three fields makes Item throw.
                                    KeyEvl = KeyLst.Substring(1, KeyLst.Length - 2)
                                    KeyEvl = KeyEvl.Replace(Chr(34) + " " + Chr(34), "¦")
                                    KeyRec = New List(Of String)(KeyEvl.Split("¦"c))
                                    RowNew = NewTbl.Rows.Add
                                    RowNew("CODE") = KeyRec.Item(0)
                                    RowNew("DESCRIPTION") = KeyRec.Item(1)
                                    RowNew("GROUP") = KeyRec.Item(2)
                                Next KeyLst
                            End If
                            textreader.Close()
                        End Using
                        ' The ".xml" suffix turns notes.kds into notes.kds.xml.
                        NewFil += ".xml"
                    Case ".KEY"
                        Dim KeyLin As String
                        Dim KeyGrp As String = ""
                        Dim KeyNew As DataRow = Nothing
                        Using textreader As New System.IO.StreamReader(NewFil, System.Text.Encoding.Default)
                            ' A line of ** followed by a number opens a keynote, and ** followed
                            ' by other text sets the group for the keynotes after it. Lines
                            ' starting with *** are skipped, and other lines are joined into the
                            ' current keynote's description. For example, **WALLS, **12, Paint,
                            ' finish gives code 12, group WALLS and description "Paint finish".
                            ' Text before the first code is dropped.
                            Do While textreader.Peek >= 0
                                KeyLin = textreader.ReadLine.Trim
                                If SupExtStrings.IsValid(KeyLin) Then
                                    If KeyLin.StartsWith("**") Then
                                        Dim NewSyn As String = KeyLin.Substring(2)
                                        If Not NewSyn.StartsWith("*") Then
                                            If IsNumeric(NewSyn) Then
                                                KeyNew = NewTbl.Rows.Add
                                                KeyNew("CODE") = NewSyn
                                                KeyNew("DESCRIPTION") = ""
                                                KeyNew("GROUP") = KeyGrp
                                            Else
                                                KeyGrp = NewSyn
                                            End If
                                        End If
                                    ElseIf KeyNew IsNot Nothing Then
                                        Dim NewDes As Object = KeyNew("DESCRIPTION")
                                        ' A space is added only when the description already has
                                        ' text, so the first line is not led by a space.
                                        NewDes = NewDes & IIf(SupExtStrings.IsValid(CStr(NewDes)), " ", "")
                                        NewDes = NewDes & KeyLin
                                        KeyNew("DESCRIPTION") = NewDes
                                    End If
                                End If
                            Loop
                            textreader.Close()
                        End Using
                        ' Cutting off the three-letter extension and adding kds.xml turns
                        ' notes.key into notes.kds.xml.
                        NewFil = NewFil.Substring(0, NewFil.Length - 3)
                        NewFil += "kds.xml"
                End Select
                NewTbl.TableName = "KEYNOTES"
                ' WriteXml names the row elements KEYNOTES after the table, the same name
                ' FileLoad's table carries, so ReadXml picks them up.
                NewTbl.WriteXml(NewFil)
                FileLoad(NewFil)
                MsgBox("File [" & NewFil & "] Created & Loaded.", MsgBoxStyle.Information, Text)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Shows only the rows whose GROUP cell text equals the selected group, or every row for *.
    ''' Rows are hidden rather than removed, so TblFill still saves all of them.
    ''' </summary>
    Private Sub DatGrp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatGrp.SelectedIndexChanged
        If LodAct Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        DatGrd.SuspendLayout()
        ' The new row is turned off while rows are hidden, because the grid refuses to make an
        ' uncommitted new row invisible. It is turned back on after the loop.
        DatGrd.AllowUserToAddRows = False
        DatGrd.CurrentCell = Nothing
        Dim i As Integer
        Dim j As Integer
        If DatGrp.Text = "*" Then
            For i = 0 To DatGrd.RowCount - 1
                DatGrd.Rows.Item(i).Visible = True
            Next i
        Else
            For j = 0 To DatGrd.RowCount - 1
                ' Convert.ToString turns a DBNull group into an empty string, so rows without a
                ' group show only when the selected group text is empty.
                DatGrd.Rows.Item(j).Visible = CBool(IIf(DatGrp.Text = System.Convert.ToString(DatGrd.Item("GROUP", j).Value), True, False))
            Next j
        End If
        DatGrd.AllowUserToAddRows = True
        DatGrd.CurrentCell = DatGrd.FirstDisplayedCell
        DatGrd.ResumeLayout()
        Me.Cursor = Cursors.Default
        ' With no event arguments, RowEnter's read of e.RowIndex throws and its Catch clears
        ' PlcTxt. No stale text from a row that is now hidden remains.
        DatGrd_RowEnter(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Starts an empty keynote table with the three standard columns and rebuilds the grid for it.
    ''' LstFil is left unchanged, so the next save proposes the last file name, and the group list
    ''' keeps its entries.
    ''' </summary>
    Private Sub DatNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatNew.Click
        WrkTbl = New Data.DataTable
        WrkTbl.Columns.Add("CODE", GetType(String))
        WrkTbl.Columns.Add("DESCRIPTION", GetType(String))
        WrkTbl.Columns.Add("GROUP", GetType(String))
        DatGrd.SuspendLayout()
        GrdFill()
        DatGrd.Columns("CODE").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DatGrd.Columns("DESCRIPTION").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DatGrd.Columns("DESCRIPTION").DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DatGrd.Columns("GROUP").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DatGrd.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Loads a .kds.xml keynote file chosen by the user, with the dialog starting in ActEdt.Prefix.
    ''' </summary>
    Private Sub DatOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatOpn.Click
        Using LodFil As New OpenFileDialog
            LodFil.Filter = "Key Data Source (*.kds.xml)|*.kds.xml"
            LodFil.Title = "Select File"
            LodFil.InitialDirectory = ActEdt.Prefix
            If LodFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                FileLoad(LodFil.FileName)
            End If
        End Using
    End Sub

    Private Sub DatPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatPrt.Click
        DatGrd.SendToBrowser
    End Sub

    ''' <summary>
    ''' Copies grid edits back into WrkTbl, writes the table as XML to the chosen file and resets
    ''' the cell colours so no cell shows as edited. The chosen path becomes LstFil, which is
    ''' proposed next time and stored on close.
    ''' </summary>
    Private Sub DatSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatSav.Click
        Dim i As Integer
        Dim j As Integer
        Using SavFil As New SaveFileDialog
            SavFil.Filter = "Key Data Source (*.kds.xml)|*.kds.xml"
            SavFil.Title = "Specify File"
            SavFil.FileName = LstFil
            If SavFil.ShowDialog = Windows.Forms.DialogResult.OK Then
                LstFil = SavFil.FileName
                TblFill()
                WrkTbl.TableName = "KEYNOTES"
                WrkTbl.WriteXml(LstFil)
                For i = 0 To DatGrd.RowCount - 1
                    For j = 0 To DatGrd.ColumnCount - 1
                        DatGrd.Item(j, i).Style.ForeColor = SystemColors.ControlText
                    Next j
                Next i
            End If
        End Using
    End Sub

    Private Sub DatTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatTbl.Click
        DatGrd.SendToTable
    End Sub

    Private Sub DatWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatWrd.Click
        DatGrd.SendToWord(False)
    End Sub

    ''' <summary>
    ''' This only hides the column; GROUP values are still saved and still used for filtering.
    ''' </summary>
    Private Sub GrpSho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpSho.Click
        DatGrd.Columns("GROUP").Visible = GrpSho.Checked
    End Sub

    ''' <summary>
    ''' Makes the two items act as a pair: both are unchecked, the clicked sender is checked, and
    ''' UseCol follows, 0 for code and 1 for description.
    ''' </summary>
    Private Sub LabelMethodChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCod.Click, UseDes.Click
        UseCod.Checked = False
        UseDes.Checked = False
        sender.Checked = True
        If UseCod.Checked Then
            UseCol = 0
        ElseIf UseDes.Checked Then
            UseCol = 1
        End If
    End Sub

    ''' <summary>
    ''' Detaches DocChanged so a closed form no longer reacts to document switches. It then stores
    ''' the settings that MainForm_Load reads back.
    ''' </summary>
    Private Sub MainForm_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        With Application.DocumentManager
            RemoveHandler .DocumentBecameCurrent, New Bricscad.ApplicationServices.DocumentCollectionEventHandler(AddressOf DocChanged)
        End With
        RegPutValue("ToolPac", ObjKey, "BlkScl", BlkScl.Text)
        RegPutValue("ToolPac", ObjKey, "CmdOpt", CmdOpt.Text)
        RegPutValue("ToolPac", ObjKey, "GrpSho", GrpSho.Checked)
        RegPutValue("ToolPac", ObjKey, "PrcSym", PrcSym.Checked)
        RegPutValue("ToolPac", ObjKey, "UseCod", UseCod.Checked)
        RegPutValue("ToolPac", ObjKey, "UseDes", UseDes.Checked)
        RegPutValue("ToolPac", ObjKey, "LstFil", LstFil)
    End Sub

    ''' <summary>
    ''' Restores the settings and loads the last file, or default.kds.xml in the Data folder under
    ''' the application directory when none is stored. It then hooks DocChanged and runs it once to
    ''' fill the block list for the current drawing.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DefFil As String = My.Application.Info.DirectoryPath & "/Data/default.kds.xml"
        BlkScl.Text = CStr(RegGetValue("ToolPac", ObjKey, "BlkScl", "DIMSCALE"))
        CmdOpt.Text = CStr(RegGetValue("ToolPac", ObjKey, "CmdOpt", "Mtext"))
        GrpSho.Checked = CBool(RegGetValue("ToolPac", ObjKey, "GrpSho", True))
        PrcSym.Checked = CBool(RegGetValue("ToolPac", ObjKey, "PrcSym", True))
        UseCod.Checked = CBool(RegGetValue("ToolPac", ObjKey, "UseCod", True))
        UseDes.Checked = CBool(RegGetValue("ToolPac", ObjKey, "UseDes", False))
        LstFil = CStr(RegGetValue("ToolPac", ObjKey, "LstFil", DefFil))
        ' A missing file is only reported by FileLoad, which leaves the grid empty.
        FileLoad(LstFil)
        With Application.DocumentManager
            AddHandler .DocumentBecameCurrent, New Bricscad.ApplicationServices.DocumentCollectionEventHandler(AddressOf DocChanged)
        End With
        DocChanged(Nothing, Nothing)
    End Sub

    Private Sub MainForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        StaLab.Width = StaStr.Width
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp(ObjKey)
    End Sub

    ''' <summary>
    ''' Ticks every scan result so PrcGen takes them all.
    ''' </summary>
    Private Sub PrcAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcAll.Click
        Dim i As Integer
        For i = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item(0, i).Value = True
        Next i
    End Sub

    ''' <summary>
    ''' Scans every insert, Mtext and multileader in the drawing for text matching a keynote code.
    ''' Each code found is listed once in PrcGrd with its block name and description. Grid edits are
    ''' first copied into WrkTbl, so unsaved codes count too.
    ''' </summary>
    Private Sub PrcCol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcCol.Click
        Me.Cursor = Cursors.WaitCursor
        PrcGrd.Rows.Clear()
        Dim sfTps As New List(Of TypedValue)
        ' The filter uses DXF entity names; MULTILEADER selects MLeader objects.
        sfTps.Add(New TypedValue(DxfCode.Start, "INSERT,MTEXT,MULTILEADER"))
        Dim sfFcn As New Bricscad.EditorInput.SelectionFilter(sfTps.ToArray)
        Dim slRes As PromptSelectionResult = ActEdt.SelectAll(sfFcn)
        If slRes.Status = PromptStatus.OK Then
            Dim KeyDic As New SortedDictionary(Of String, String)
            Dim KeyDes As String
            Dim KeyCod As String
            TblFill()
            ' Codes map to descriptions. Rows with no code are skipped, a missing description
            ' becomes an empty string, and for a repeated code the first row wins.
            For Each KeyNew As DataRow In WrkTbl.Rows
                If IsDBNull(KeyNew("CODE")) Then Continue For
                KeyCod = CStr(KeyNew("CODE"))
                KeyDes = ""
                If Not IsDBNull(KeyNew("DESCRIPTION")) Then KeyDes = CStr(KeyNew("DESCRIPTION"))
                If Not KeyDic.ContainsKey(KeyCod) Then KeyDic.Add(KeyCod, KeyDes)
            Next KeyNew
            If KeyDic.Count > 0 Then
                Dim KeyFnd As New SortedDictionary(Of String, String)
                Dim KeyObj As List(Of ObjectId) = New List(Of ObjectId)(slRes.Value.GetObjectIds)
                Using OrgTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim ObjPtr As ObjectId
                    Dim ObjAdn As Entity
                    ' Progress advances once per selected object.
                    ProgressInit(ActEdt, "Evaluating: ", KeyObj.Count)
                    For Each ObjPtr In KeyObj
                        ObjAdn = ObjPtr.GetObject(OpenMode.ForRead)
                        ' The cases compare the runtime type name, so only objects that are
                        ' exactly BlockReference, MLeader or MText are examined. Other types only
                        ' bump the progress.
                        Select Case ObjAdn.GetType.Name
                            Case "BlockReference"
                                Dim BlkRef As BlockReference = CType(ObjAdn, BlockReference)
                                Dim BlkDef As BlockTableRecord = OrgTrn.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead, False)
                                For Each AttPtr As ObjectId In BlkRef.AttributeCollection
                                    ' Attributes are opened even on locked layers, but not if they
                                    ' are erased.
                                    Dim AttRef As AttributeReference = OrgTrn.GetObject(AttPtr, OpenMode.ForRead, False, True)
                                    If AttRef.Tag.ToUpper = "KEYNOTE" Then
                                        ' A code is recorded with the first block name it appears
                                        ' in. An entry added with an empty name by an Mtext match
                                        ' gets the block name when a block later carries the same
                                        ' code.
                                        If KeyDic.ContainsKey(AttRef.TextString) Then
                                            If Not KeyFnd.ContainsKey(AttRef.TextString) Then
                                                KeyFnd.Add(AttRef.TextString, BlkDef.Name)
                                            ElseIf KeyFnd(AttRef.TextString) = "" Then
                                                KeyFnd(AttRef.TextString) = BlkDef.Name
                                            End If
                                        End If
                                    End If
                                Next AttPtr
                            Case "MLeader"
                                Dim Mlr As MLeader = CType(ObjAdn, MLeader)
                                Select Case Mlr.ContentType
                                    Case ContentType.BlockContent
                                        Dim BlkTag As ObjectId = Mlr.BlockContentId
                                        Dim BlkDef As BlockTableRecord = OrgTrn.GetObject(BlkTag, OpenMode.ForRead)
                                        ' Exit Select leaves only the content-type Select, so
                                        ' progress still advances.
                                        If Not BlkDef.HasAttributeDefinitions Then Exit Select
                                        For Each AttObj As ObjectId In BlkDef
                                            Dim AcdObj As Entity = OrgTrn.GetObject(AttObj, OpenMode.ForRead)
                                            If TypeOf (AcdObj) Is AttributeDefinition Then
                                                Dim AttDfn As AttributeDefinition = CType(AcdObj, AttributeDefinition)
                                                ' Each attribute's value on this leader is read
                                                ' through GetBlockAttribute, keyed by the
                                                ' definition's id. This is the same key CmdPrc uses
                                                ' with SetBlockAttribute.
                                                Dim AttRef As AttributeReference = Mlr.GetBlockAttribute(AttObj)
                                                If AttRef.Tag.ToUpper = "KEYNOTE" Then
                                                    If KeyDic.ContainsKey(AttRef.TextString) Then
                                                        If Not KeyFnd.ContainsKey(AttRef.TextString) Then
                                                            KeyFnd.Add(AttRef.TextString, BlkDef.Name)
                                                        ElseIf KeyFnd(AttRef.TextString) = "" Then
                                                            KeyFnd(AttRef.TextString) = BlkDef.Name
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next AttObj
                                    Case ContentType.MTextContent
                                        Dim TxtObj As MText = Mlr.MText
                                        Dim TxtVal As String = TxtObj.Text
                                        ' Only whole texts shorter than 12 characters are matched,
                                        ' so a code inside a longer note is not counted. Mtext
                                        ' matches carry no block name.
                                        If TxtVal.Length < 12 AndAlso KeyDic.ContainsKey(TxtVal) Then
                                            If Not KeyFnd.ContainsKey(TxtVal) Then KeyFnd.Add(TxtVal, "")
                                        End If
                                    Case Else
                                        'doesn't handle it for now
                                End Select
                            Case "MText"
                                Dim TxtObj As MText = CType(ObjAdn, MText)
                                Dim TxtVal As String = TxtObj.Text
                                If TxtVal.Length < 12 AndAlso KeyDic.ContainsKey(TxtVal) Then
                                    If Not KeyFnd.ContainsKey(TxtVal) Then KeyFnd.Add(TxtVal, "")
                                End If
                        End Select
                        ProgressBump(ActEdt)
                    Next ObjPtr
                    ProgressStop(ActEdt)
                End Using
                ' SortedDictionary lists codes in string order, so 10 comes before 2, and each row
                ' is ticked by default.
                If KeyFnd.Count > 0 Then
                    For Each KeyPtr In KeyFnd
                        PrcGrd.Rows.Add(True, KeyPtr.Key, KeyPtr.Value, KeyDic(KeyPtr.Key))
                    Next KeyPtr
                End If
            End If
        Else
            ' Only a failed selection is reported. An empty keynote table or no matches leave
            ' PrcGrd empty without a message.
            EchoString(ActEdt, "DS> No Key Elements Found !!!", True)
        End If
        ' The selection buttons are enabled after a scan, whatever it found.
        PrcAll.Enabled = True
        PrcNon.Enabled = True
        PrcSym.Enabled = True
        PrcGen.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub PrcCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcCpy.Click
        PrcGrd.Copy
    End Sub

    Private Sub PrcExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcExl.Click
        PrcGrd.SendToExcel(False)
    End Sub

    ''' <summary>
    ''' Builds WrkGrd as a new key and description grid from the ticked PrcGrd rows, in PrcGrd
    ''' order, and enables the output buttons. PrcTbl depends on this grid existing.
    ''' </summary>
    Private Sub PrcGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcGen.Click
        Me.Cursor = Cursors.WaitCursor
        WrkGrd = New DataGridView
        WrkGrd.Tag = "Keynote Table"
        Dim KeyCol As New DataGridViewTextBoxColumn
        With KeyCol
            .Name = "KeyCol"
            .HeaderText = "Key"
        End With
        WrkGrd.Columns.Add(KeyCol)
        Dim DesCol As New DataGridViewTextBoxColumn
        With DesCol
            .Name = "DesCol"
            .HeaderText = "Description"
        End With
        WrkGrd.Columns.Add(DesCol)
        WrkGrd.RowHeadersVisible = False
        WrkGrd.AllowUserToAddRows = False
        WrkGrd.Rows.Clear()
        Dim KeyCod As String
        Dim KeyDes As String
        Dim i As Integer
        For i = 0 To PrcGrd.RowCount - 1
            ' Column 0 is the tick box, 1 the code and 3 the description, matching the order in
            ' which PrcCol adds them.
            If PrcGrd.Item(0, i).Value = True Then
                KeyCod = CStr(PrcGrd.Item(1, i).Value)
                KeyDes = CStr(PrcGrd.Item(3, i).Value)
                WrkGrd.Rows.Add(KeyCod, KeyDes)
            End If
        Next i
        PrcCpy.Enabled = True
        PrcSav.Enabled = True
        PrcPrt.Enabled = True
        PrcTbl.Enabled = True
        PrcExl.Enabled = True
        PrcWrd.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub PrcNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcNon.Click
        Dim i As Integer
        For i = 0 To PrcGrd.RowCount - 1
            PrcGrd.Item(0, i).Value = False
        Next i
    End Sub

    Private Sub PrcPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcPrt.Click
        PrcGrd.SendToBrowser
    End Sub

    Private Sub PrcSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcSav.Click
        PrcGrd.SendToFile
    End Sub

    ''' <summary>
    ''' Sends WrkGrd to a drawing table, optionally adding a Symbol column that names each key's
    ''' block; for example, a code found in block B gets &lt;&lt;B&gt;&gt;.
    ''' </summary>
    Private Sub PrcTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcTbl.Click
        Using MyDoc = Application.DocumentManager.MdiActiveDocument.LockDocument
            If PrcSym.Checked Then
                Dim SymCol As New DataGridViewTextBoxColumn
                With SymCol
                    .Name = "SymCol"
                    .HeaderText = "Symbol"
                End With
                WrkGrd.Columns.Insert(0, SymCol)
                Dim BlkDef As String
                Dim j As Integer
                Dim k As Integer
                For j = 0 To WrkGrd.RowCount - 1
                    BlkDef = ""
                    For k = 0 To PrcGrd.RowCount - 1
                        ' For each key row, the first PrcGrd row with the same code gives the
                        ' block name. Codes found only in Mtext leave the Symbol cell empty.
                        If CStr(PrcGrd.Item("PrcKey", k).Value) = CStr(WrkGrd.Item("KeyCol", j).Value) Then
                            BlkDef = CStr(PrcGrd.Item("PrcBlk", k).Value)
                            Exit For
                        End If
                    Next k
                    If SupExtStrings.IsValid(BlkDef) Then WrkGrd.Item("SymCol", j).Value = "<<" & BlkDef & ">>"
                Next j
            End If
            ' The form is disabled while SendToTable works in the drawing. Afterwards the Symbol
            ' column is removed, so another click does not insert a second one.
            Me.Enabled = False
            AppActivate(ActEdt.Caption)
            WrkGrd.SendToTable()
            If WrkGrd.Columns.Contains("SymCol") Then WrkGrd.Columns.Remove("SymCol")
            Me.Enabled = True
        End Using
    End Sub

    Private Sub PrcWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcWrd.Click
        PrcGrd.SendToWord(False)
    End Sub

    ''' <summary>
    ''' Runs on each DocumentBecameCurrent event and once at load, so BlkLst lists the current
    ''' drawing's keynote blocks.
    ''' </summary>
    Private Sub DocChanged(ByVal sender As Object, ByVal e As Bricscad.ApplicationServices.DocumentCollectionEventArgs)
        BlkRef_Click(Nothing, Nothing)
    End Sub

    Private Sub GrdFill()
        ' The grid holds WrkTbl's rows unbound, in columns named as the table's, and TblFill reads
        ' them back. Bound to the table, Mono's grid loses the rows typed into its new row.
        DatGrd.CurrentCell = Nothing ' cleared from the current cell's row up, Mono's grid builds no new row
        DatGrd.Columns.Clear()
        For Each KeyCol As DataColumn In WrkTbl.Columns
            DatGrd.Columns.Add(KeyCol.ColumnName, KeyCol.ColumnName)
        Next KeyCol
        For Each KeyRow As DataRow In WrkTbl.Rows
            ' ItemArray follows WrkTbl's column order, which is the same order in which the grid
            ' columns were just added.
            DatGrd.Rows.Add(KeyRow.ItemArray)
        Next KeyRow
    End Sub

    ''' <summary>
    ''' Rebuilds WrkTbl from every grid row, hidden rows included, taking cell values in column
    ''' order and skipping the new-row placeholder. Callers run it before saving or scanning so that
    ''' grid edits are used.
    ''' </summary>
    Private Sub TblFill()
        WrkTbl.Rows.Clear()
        For Each KeyRow As DataGridViewRow In DatGrd.Rows
            If Not KeyRow.IsNewRow Then WrkTbl.Rows.Add(KeyRow.Cells.Cast(Of DataGridViewCell).Select(Function(KeyCel) KeyCel.Value).ToArray)
        Next KeyRow
    End Sub

    ''' <summary>
    ''' Loads a .kds.xml file into a new WrkTbl, refills the grid and records the path in LstFil and
    ''' the status text. It then rebuilds the group list from * plus each distinct GROUP value. A
    ''' missing file is only reported, and the current table is kept.
    ''' </summary>
    Private Sub FileLoad(ByVal LodFil As String)
        If File.Exists(LodFil) Then
            ' While LodAct is set, RowEnter and DatGrp's change handler return at once. Refilling
            ' the grid and resetting DatGrp to "*" would otherwise refilter and overwrite PlcTxt
            ' mid-load.
            LodAct = True
            EchoString(ActEdt, "DS> Loading [" & LodFil & "] ...", False)
            WrkTbl = New Data.DataTable
            WrkTbl.Columns.Add("CODE", GetType(String))
            WrkTbl.Columns.Add("DESCRIPTION", GetType(String))
            WrkTbl.Columns.Add("GROUP", GetType(String))
            WrkTbl.TableName = "KEYNOTES"
            Dim XmlSet As New XmlReaderSettings
            ' DTDs are ignored and no resolver is set, so external references in the file are not
            ' resolved while it is read.
            XmlSet.DtdProcessing = DtdProcessing.Ignore
            XmlSet.XmlResolver = Nothing
            Using XmlRdr As XmlReader = XmlReader.Create(LodFil, XmlSet)
                WrkTbl.ReadXml(XmlRdr)
            End Using
            DatGrd.SuspendLayout()
            GrdFill()
            DatGrd.Columns("CODE").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            DatGrd.Columns("DESCRIPTION").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DatGrd.Columns("DESCRIPTION").DefaultCellStyle.WrapMode = DataGridViewTriState.True
            DatGrd.Columns("GROUP").Visible = GrpSho.Checked
            DatGrd.ResumeLayout()
            EchoString(ActEdt, "DS> Loading [" & LodFil & "] ... Done", True)
            StaLab.Text = LodFil
            LstFil = LodFil
            DatGrp.Items.Clear()
            DatGrp.Items.Add("*")
            DatGrp.Text = "*"
            For Each KeyLod As DataRow In WrkTbl.Rows
                If Not DatGrp.Items.Contains(KeyLod("GROUP")) Then DatGrp.Items.Add(KeyLod("GROUP"))
            Next KeyLod
            LodAct = False
            DatGrd.CurrentCell = Nothing
        Else
            EchoString(ActEdt, "DS> [" & LodFil & "] File Not Found !!!", True)
        End If
    End Sub

End Class
