' Turns typed text into drawing geometry. GDI+ lays the string out as a glyph outline in the
' chosen font and style, and the outline is flattened to straight segments. Each subpath is
' written into the active space as one polyline. The polylines are then either grouped, or split
' into outer and nested contours, built into a region and extruded to a solid. Stored settings
' fill the form on load and are written back on close. Accept relies on UseSty, which is set by
' PrvUpd_Click when the form loads and whenever the font name or style changes.
Imports System.Drawing.Drawing2D
Imports GenTypeDef
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports SupExtEditor
Imports SupExtDatabase

Public Class DrawTextOutline
    ' Definitions
    Private UseSty As New System.Drawing.FontStyle
    ''' <summary>
    ''' Key for this dialog's stored settings and for its help topic.
    ''' </summary>
    Private ObjKey As String = "DrwTxtOut"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If IsValid(FntTxt.Text) Then
            ' Get Single Character Height (used to normalise, not 100% accurate but useful
            Dim FntHgt As Double = 0#
            ' Measures a capital H at the FntRes em size. Text laid out at that same size can then
            ' be rescaled to drawing units.
            Using MeaPth As New GraphicsPath, MeaFam As New FontFamily(FntNam.Text)
                ' Only Height is Required
                MeaPth.AddString("H",
                                 MeaFam,
                                 UseSty,
                                 CSng(FntRes.Text),
                                 New Point(0, 0),
                                 StringFormat.GenericTypographic)
                ' A capital H comes out about FntSiz units tall. For example, an H 100 units high
                ' with FntSiz 10 gives FntScl 0.1, so a path point at x = 250 lands 25 units right
                ' of the insertion point.
                FntHgt = MeaPth.GetBounds.Height
            End Using
            ' Scale Pos
            InsHor.Tag = CDbl(InsHor.Text)
            InsVer.Tag = CDbl(InsVer.Text)
            ' Prepare Scale
            Dim ObjIdLst As New ObjectIdCollection
            Dim FntScl As Double = CDbl(FntSiz.Text) / FntHgt
            ' Keeps each polyline's vertices next to its id so the solid branch can test
            ' containment without reopening entities.
            Dim PlyPnt As New Dictionary(Of ObjectId, List(Of PointXYZ))
            With IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using CurTrn As Transaction = .TransactionManager.StartTransaction
                    ' Open Block table
                    Dim BltBlk As BlockTable = CType(.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                    Using GrpPat As New GraphicsPath, GrpFam As New FontFamily(FntNam.Text)
                        GrpPat.AddString(FntTxt.Text,
                                         GrpFam,
                                         UseSty,
                                         CSng(FntRes.Text),
                                         New Point(0, 0),
                                         StringFormat.GenericTypographic)
                        ' Flattening replaces Bezier curves with line segments, so every path
                        ' point can become a straight polyline vertex with zero bulge.
                        GrpPat.Flatten()
                        Using PthIte As New GraphicsPathIterator(GrpPat)
                            ProgressInit(ActEdt(), "Generating: ", PthIte.SubpathCount)
                            Dim IsClosed As Boolean
                            Dim StartIdx As Integer
                            Dim EndIdx As Integer
                            For I As Integer = 0 To PthIte.SubpathCount - 1
                                ' NextSubpath returns inclusive start and end indices, hence the
                                ' +1 when counting vertices.
                                PthIte.NextSubpath(StartIdx, EndIdx, IsClosed)
                                Dim NumVer = EndIdx - StartIdx + 1
                                Dim TPlyPnt As New List(Of PointXYZ)
                                ' Create Pline with NumVer Vertices
                                Dim PlyOut As New Polyline(NumVer)
                                ' Add Vertex on Pline by  Polyline.AddVertexAt();  Point2d
                                For J As Integer = 0 To NumVer - 1
                                    ' 1st Step
                                    With GrpPat.PathPoints(StartIdx + J)
                                        Dim HorPos As Double = CDbl(.X) * FntScl
                                        Dim VerPos As Double = CDbl(.Y) * FntScl
                                        ' GDI+ y grows downward, so the scaled y is subtracted to
                                        ' keep glyphs upright. The layout origin maps to the
                                        ' insertion point and the text hangs below it.
                                        Dim TmpPnt As New Point2d(CDbl(InsHor.Tag + HorPos), CDbl(InsVer.Tag + 0# - VerPos))
                                        PlyOut.AddVertexAt(J, TmpPnt, 0, 0, 0)
                                        TPlyPnt.Add(XYZ2PNT(TmpPnt.X, TmpPnt.Y, 0))
                                    End With
                                Next
                                ' Uses the subpath's own closed flag, which the closed glyph
                                ' contours carry.
                                PlyOut.Closed = IsClosed
                                ' Append Pline in CurSpc
                                ActSpc.AppendEntity(PlyOut)
                                ' Set Trn of Pline
                                CurTrn.AddNewlyCreatedDBObject(PlyOut, True)
                                ' Scan Only Top Level (Not Off)
                                PlyPnt.Add(PlyOut.ObjectId, TPlyPnt)
                                ' Creation order is kept here for grouping, for sorting contours
                                ' and for the later erase.
                                ObjIdLst.Add(PlyOut.ObjectId)
                                ProgressBump(ActEdt)
                            Next
                            ProgressStop(ActEdt)
                        End Using
                    End Using
                    ' Out To Pline
                    If OutPln.Checked Then
                        ' Polylines stay in the drawing; when GrpRes is checked they are also
                        ' added to the group returned by GroupAddAnon.
                        If GrpRes.Checked Then AddObjectIds(GroupAddAnon(""), ObjIdLst)
                        ' Out To Solid3d
                    ElseIf OutSol.Checked Then
                        Dim SemObj As New List(Of ObjectId)
                        ' Search for Same Rank ObjectId
                        For Each IteObj As KeyValuePair(Of ObjectId, List(Of PointXYZ)) In PlyPnt
                            Dim PnlDef As List(Of PointXYZ) = PlyPnt(IteObj.Key)
                            For Each SrcObj As KeyValuePair(Of ObjectId, List(Of PointXYZ)) In PlyPnt
                                If SrcObj.Key <> IteObj.Key Then
                                    If PntInPolyX(PnlDef(0), SrcObj.Value, False) Then SemObj.Add(IteObj.Key)
                                End If
                            Next
                        Next
                        ' Categorize
                        Dim IsBoth As New ObjectIdCollection
                        Dim IsTop As New ObjectIdCollection
                        ' Assemble
                        For Each IteObj As ObjectId In ObjIdLst
                            ' Contours inside nothing go to IsBoth; nested ones go to IsTop.
                            If Not SemObj.Contains(IteObj) Then
                                IsBoth.Add(IteObj)
                            Else
                                IsTop.Add(IteObj)
                            End If
                        Next
                        ' Make Region Boolean From Pline ... Erase it From Database Since Not Required it
                        Dim ObjReg As Teigha.DatabaseServices.Region = Nothing
                        ' With no nested contours the region is built from the outer list alone;
                        ' otherwise the nested list is passed as the second argument.
                        If IsTop.Count = 0 Then
                            ObjReg = ActSpc.AddRegion(IsBoth.ToList)
                        Else
                            ObjReg = ActSpc.AddRegion(IsBoth.ToList, IsTop.ToList)
                        End If
                        ' Once the region exists the source polylines are erased so that only the
                        ' solid remains. The last argument opens them even on locked layers.
                        For Each TmpIdx As ObjectId In ObjIdLst
                            CType(CurTrn.GetObject(TmpIdx, OpenMode.ForWrite, False, True), Entity).Erase()
                        Next
                        Using Sol3D As New Solid3d
                            ' SolHgt.Text is converted implicitly to the extrusion height, with no
                            ' taper.
                            Sol3D.Extrude(ObjReg, SolHgt.Text, 0)
                            ' Append Solid in CurSpc
                            ActSpc.AppendEntity(Sol3D)
                            ' Set Trn of Solid
                            CurTrn.AddNewlyCreatedDBObject(Sol3D, True)
                            ' The region is erased only after the solid has been appended and
                            ' registered with the transaction.
                            ObjReg.Erase()
                        End Using
                    End If
                    ' Without this commit every polyline, region and solid created above is
                    ' discarded when the transaction is disposed.
                    CurTrn.Commit()
                End Using
            End With
            ' Closing raises FormClosing, which saves the current settings.
            Close()
        Else
            MsgBox("No Text to Generate !!!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub FntNam_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FntNam.SelectedIndexChanged
        ' Refreshes UseSty and the preview whenever the font changes.
        PrvUpd_Click(Nothing, Nothing)
    End Sub

    Private Sub FntSty_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FntSty.SelectedIndexChanged
        PrvUpd_Click(Nothing, Nothing)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Every option is saved under ToolPac and ObjKey, the check boxes as Booleans and the rest
        ' as raw text, so the next load restores the dialog exactly as it was left.
        RegPutValue("ToolPac", ObjKey, "FntNam", FntNam.Text)
        RegPutValue("ToolPac", ObjKey, "FntSty", FntSty.Text)
        RegPutValue("ToolPac", ObjKey, "FntSiz", FntSiz.Text)
        RegPutValue("ToolPac", ObjKey, "FntRes", FntRes.Text)
        RegPutValue("ToolPac", ObjKey, "FntTxt", FntTxt.Text)
        RegPutValue("ToolPac", ObjKey, "OutPln", OutPln.Checked)
        RegPutValue("ToolPac", ObjKey, "OutSol", OutSol.Checked)
        RegPutValue("ToolPac", ObjKey, "GrpRes", GrpRes.Checked)
        RegPutValue("ToolPac", ObjKey, "SolHgt", SolHgt.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The font list is filled first so a stored font name can match an entry. Defaults apply
        ' when nothing is stored yet.
        For Each TmpFnt As System.Drawing.FontFamily In System.Drawing.FontFamily.Families : FntNam.Items.Add(TmpFnt.Name) : Next
        FntNam.Text = RegGetValue("ToolPac", ObjKey, "FntNam", "Arial")
        FntSty.Text = RegGetValue("ToolPac", ObjKey, "FntSty", "Regular")
        FntSiz.Text = RegGetValue("ToolPac", ObjKey, "FntSiz", "10")
        FntRes.Text = RegGetValue("ToolPac", ObjKey, "FntRes", "144")
        FntTxt.Text = RegGetValue("ToolPac", ObjKey, "FntTxt", "")
        OutPln.Checked = RegGetValue("ToolPac", ObjKey, "OutPln", True)
        OutSol.Checked = RegGetValue("ToolPac", ObjKey, "OutSol", False)
        GrpRes.Checked = RegGetValue("ToolPac", ObjKey, "GrpRes", True)
        SolHgt.Text = RegGetValue("ToolPac", ObjKey, "SolHgt", "5.0")
        ' Sets UseSty from the loaded style, so Accept can use the correct style even if the user
        ' never presses preview.
        PrvUpd_Click(Nothing, Nothing)
    End Sub

    Private Sub PntPik_Click(sender As Object, e As EventArgs) Handles PntPik.Click
        ' The dialog is hidden so the user can pick in the drawing. It is shown again whether or
        ' not a point was picked.
        Hide()
        Dim PnzPnt As PointXYZ
        If PmtGetPoint("DS> Pick Insertion Point: ", Nothing, PnzPnt, False, False) Then
            ' Coordinates are rounded to two decimals, and Accept later parses these rounded
            ' values.
            InsHor.Text = Format(PnzPnt.X, "0.00")
            InsVer.Text = Format(PnzPnt.Y, "0.00")
        End If
        Show()
    End Sub

    Private Sub PrvUpd_Click(sender As Object, e As EventArgs) Handles PrvUpd.Click
        Select Case FntSty.Text
            Case "Bold"
                UseSty = FontStyle.Bold
            Case "Bold Italic"
                UseSty = FontStyle.Bold Or FontStyle.Italic
            Case "Italic"
                UseSty = FontStyle.Italic
            Case "Regular"
                UseSty = FontStyle.Regular
        End Select
        ' The preview always uses size 14; FntSiz and FntRes affect only the generated geometry.
        PreLbl.Font = New System.Drawing.Font(FntNam.Text, 14, UseSty)
        PreLbl.Text = FntTxt.Text
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Opens help using the same key as the stored settings.
        ShowHelp(ActEdt(), ObjKey)
    End Sub

End Class
