' Converts a line of text into geometry in the active BricsCAD drawing: it traces the glyph
' outlines of a chosen system font with GDI+ and draws them as polylines, or as one extruded
' solid. The form restores its inputs from the registry when it loads, refreshes a label preview
' whenever the font or style changes, and saves the inputs again whenever it closes. On
' acceptance, the outlines are scaled so that a capital 'H' matches the requested size. They are
' then placed at the insertion point, and either grouped or turned into regions, merged by nesting
' depth and extruded.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices

''' <summary>
''' The form holds three pieces of state: ObjKey serves both as the registry subkey and as the help
''' topic. UseSty is set only by PrvUpd_Click and is read by Accept_Click. PrvFnt is the preview
''' font, which the form creates and disposes.
''' </summary>
Public Class DrawTextOutline

    '
    ' Chiave entry registro
    '
    Dim ObjKey As String = "DrwTxtOut"

    ' 
    ' Stile font
    '
    Dim UseSty As Drawing.FontStyle = Nothing

    ' 
    ' Font preview corrente
    '
    Dim PrvFnt As Drawing.Font = Nothing

    ' 
    ' Chiusura form
    ' 
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        ' Chiusura form
        Close()

    End Sub

    ' 
    ' Chiusura form
    ' 
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        '
        ' Salvataggio entry registro
        '
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FntNam", FntNam.Text)
        ' This runs on every close, after Accept as well as after Cancel, so the next Load gets
        ' back the last values, stored as text.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FntSty", FntSty.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FntSiz", FntSiz.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FntRes", FntRes.Text)
        '
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "FntTxt", FntTxt.Text)
        '
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OutPln", OutPln.Checked)
        ' The checkbox states are stored as Booleans, and Load reads them back.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "OutSol", OutSol.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "GrpRes", GrpRes.Checked)
        '
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "SolHgt", SolHgt.Text)

    End Sub

    ' 
    ' Inizializzazione form
    ' 
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        '
        ' Popolazione lista font disponibili sul PC
        ' 
        Dim MidFnt As FontFamily
        ' The name list is filled from the font families installed on the machine, and FntNam.Text
        ' names the family that is used later.
        For Each MidFnt In System.Drawing.FontFamily.Families
            FntNam.Items.Add(MidFnt.Name)
        Next MidFnt

        '
        ' Valori input da registro
        '
        FntNam.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FntNam", "Arial")
        ' When no entry exists yet, these defaults apply: Arial, Regular, size 10 and an outline
        ' resolution of 144.
        FntSty.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FntSty", "Regular")
        FntSiz.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FntSiz", "10")
        FntRes.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FntRes", "144")
        '
        FntTxt.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "FntTxt", "")
        '
        OutPln.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OutPln", True)
        ' The value returned from the registry is converted implicitly to Boolean when it is
        ' assigned to Checked.
        OutSol.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "OutSol", False)
        GrpRes.Checked = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "GrpRes", True)
        '
        SolHgt.Text = SupExtRegistry.RegGetValue("ToolPac", ObjKey, "SolHgt", "5.0")

        ' 
        ' Aggiornamento preview
        '
        PrvUpd_Click(Nothing, Nothing)

    End Sub

    ' 
    ' Pulsante cambiamento font name
    ' 
    Private Sub FntNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FntNam.SelectedIndexChanged

        ' 
        ' Aggiornamento preview
        ' 
        PrvUpd_Click(Nothing, Nothing)

    End Sub

    ' 
    ' Pulsante cambiamento font style
    ' 
    Private Sub FntSty_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FntSty.SelectedIndexChanged

        ' 
        ' Aggiornamento preview
        ' 
        PrvUpd_Click(Nothing, Nothing)

    End Sub

    ' 
    ' Pulsante aggiornamento preview
    ' 
    Private Sub PrvUpd_Click(sender As Object, e As EventArgs) Handles PrvUpd.Click

        ' If the style text matches none of the cases, UseSty keeps its previous value; before the
        ' first match it is the enum's zero value, which is Regular.
        Select Case FntSty.Text

            Case "Bold"
                UseSty = Drawing.FontStyle.Bold
            Case "Bold Italic"
                UseSty = Drawing.FontStyle.Bold Or Drawing.FontStyle.Italic
            Case "Italic"
                UseSty = Drawing.FontStyle.Italic
            Case "Regular"
                UseSty = Drawing.FontStyle.Regular

        End Select


        ' The label is switched to the new font before the old one is disposed, so the label never
        ' points at a disposed font.
        Dim OldFnt As Drawing.Font = PrvFnt
        ' The preview always uses size 14, whatever FntSiz holds.
        PrvFnt = New Drawing.Font(FntNam.Text, 14, UseSty)
        PreLbl.Font = PrvFnt
        If OldFnt IsNot Nothing Then OldFnt.Dispose()
        PreLbl.Text = FntTxt.Text

    End Sub

    ' 
    ' Pulsante aiuto
    ' 
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ' Mostra help in linea
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    ' 
    ' Pulsante inserimento punto in modeless
    ' 
    Private Sub PntPik_Click(sender As Object, e As EventArgs) Handles PntPik.Click

        ' Nasconde la Null-Form
        Hide()

        ' Richiede punto di input
        Dim ScdPnt As New PointXYZ
        Dim UsePnt As New PointXYZ
        ' The form is hidden so that the user can pick in the drawing. The fields change only when
        ' the prompt returns True, so cancelling leaves the typed coordinates as they were.
        If AcdApp.PmtGetPoint("DS> Pick Insertion Point: ", ScdPnt, UsePnt, False, False) Then
            InsHor.Text = Format(UsePnt.X, "0.00")
            InsVer.Text = Format(UsePnt.Y, "0.00")
        End If

        ' Mostra la Null-Form
        Show()

    End Sub

    ' 
    ' Pulsante di accettazione
    ' 
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' Valida stringa
        If SupExtStrings.IsValid(FntTxt.Text) Then

            ' Estrae altezza della 'H' maiuscola
            Dim BasHgt As Double = 0
            ' An 'H' is traced with the same family, style and em size (FntRes) that are used for
            ' the real text, so its height is in the same path units as the outlines.
            Using Pth As New Drawing2D.GraphicsPath, PthFam As New Drawing.FontFamily(FntNam.Text)
                Pth.AddString("H", PthFam, UseSty, CSng(FntRes.Text), New Point(0, 0), Drawing.StringFormat.GenericTypographic)
                Dim BndBox As RectangleF = Pth.GetBounds
                ' GenericTypographic adds no layout padding, so this height is the glyph's ink
                ' height.
                BasHgt = BndBox.Height
            End Using

            ' Valori di partenza
            InsHor.Tag = CDbl(InsHor.Text)
            ' Each coordinate is parsed once into the Tag; CDbl throws if the field is not
            ' numeric.
            InsVer.Tag = CDbl(InsVer.Text)
            Dim LstOID As New ObjectIdCollection
            ' For example, with FntSiz 10 and an 'H' that measures 100 path units, ScaFct is 0.1,
            ' so a traced 'H' comes out 10 drawing units tall.
            Dim ScaFct As Double = CDbl(FntSiz.Text) / BasHgt
            ' These vertex lists are kept for each polyline so that the solid branch can test
            ' contour containment without reading the entities back.
            Dim OutLst As New Dictionary(Of ObjectId, List(Of PointXYZ)) ' Lista polyline estratte

            ' Iniziatlizza database e transazione
            Dim ActDrw As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            ' Every entity made below lives in this transaction; nothing is kept unless Commit is
            ' reached.
            Using ActTrn As Transaction = ActDrw.TransactionManager.StartTransaction

                ' Per poter scrivere nel database bisogna 
                ' effettuare la transazione con BlockTableRecord
                ' in modalita' scrittura
                With CType(ActDrw.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)

                    ' GraphicsPath per estrazione contorni glifi
                    Using GtrPth As New Drawing2D.GraphicsPath, GtrFam As New FontFamily(FntNam.Text)

                        ' Valorizza path
                        GtrPth.AddString(FntTxt.Text, GtrFam, UseSty, CSng(FntRes.Text), New Point(0, 0), StringFormat.GenericTypographic)
                        ' Flatten replaces the curves with straight segments, so every path point
                        ' can become a polyline vertex. A larger FntRes gives more points per
                        ' glyph, and so smoother outlines.
                        GtrPth.Flatten()

                        ' GraphicsPathIterator per scorrimento contorni
                        Using GthItr As New Drawing2D.GraphicsPathIterator(GtrPth)

                            ' Prepara avanzamento progress
                            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Generating: ", GthItr.SubpathCount)

                            ' Scorre contorni
                            For PthCnt As Integer = 0 To GthItr.SubpathCount - 1

                                ' Recupera indici punti del contorno
                                Dim StrIdx As Integer
                                Dim FnsIdx As Integer
                                Dim IsClosed As Boolean
                                ' The start and end indexes are inclusive. For example, points 0
                                ' to 11 give 12 vertices.
                                GthItr.NextSubpath(StrIdx, FnsIdx, IsClosed)

                                ' Verifica validita contorno
                                Dim SrtFin As Boolean = False
                                If Not SrtFin Then

                                    ' Costruisce polylinea
                                    Dim PlyVtxNum = FnsIdx - StrIdx + 1
                                    Dim PlyLst As New List(Of PointXYZ)
                                    Dim PthPly As New Polyline(PlyVtxNum)
                                    For PlyCnt As Integer = 0 To PlyVtxNum - 1

                                        ' Punto angolosa corrente
                                        Dim RfPnt As PointF = GtrPth.PathPoints(StrIdx + PlyCnt)

                                        ' Collocazione punto angolosa in modello
                                        Dim OutPntX As Double = RfPnt.X * ScaFct
                                        Dim OutPntY As Double = RfPnt.Y * ScaFct
                                        ' GDI+ Y grows downward, so it is subtracted. For example,
                                        ' a path point (50, 20) at scale 0.1 with insertion (100,
                                        ' 200) lands at (105, 198).
                                        Dim OutPnt2D As New Point2d(InsHor.Tag + OutPntX, InsVer.Tag + 0.0 - OutPntY)
                                        PthPly.AddVertexAt(PlyCnt, OutPnt2D, 0, 0, 0)
                                        ' The same model coordinates are kept as PointXYZ for the
                                        ' containment tests.
                                        PlyLst.Add(GenTypeDef.XYZ2PNT(OutPnt2D.X, OutPnt2D.Y, 0))

                                    Next PlyCnt
                                    ' The closed flag comes from the subpath itself, so each
                                    ' closed glyph contour gives a closed polyline.
                                    PthPly.Closed = IsClosed

                                    ' Registra polyline estratta
                                    SupExtEditor.ActSpc.AppendEntity(PthPly)
                                    ' Each polyline goes into the active space and is registered
                                    ' with the transaction, which makes it part of the commit.
                                    ActTrn.AddNewlyCreatedDBObject(PthPly, True)
                                    OutLst.Add(PthPly.ObjectId, PlyLst)
                                    LstOID.Add(PthPly.ObjectId)

                                End If

                                ' Avanza progress
                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

                            Next PthCnt

                            ' Chiude progress
                            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                        End Using

                    End Using

                    ' Opzione polylinea
                    If OutPln.Checked Then

                        ' Raggruppa entita' se richiesto
                        If GrpRes.Checked Then
                            ' This is reached only when polyline output is checked, which wins if
                            ' both options are checked. With neither option checked, the polylines
                            ' stay ungrouped.
                            Dim ResGrp As Group = SupExtGroup.GroupAddAnon("")
                            SupExtGroup.AddObjectIds(ResGrp, LstOID)
                        End If

                    ElseIf OutSol.Checked Then

                        ' Analizza flag isola

                        ' Raccolta profondita' contorni
                        Dim LstDep As New Dictionary(Of ObjectId, Integer)
                        ' A contour's depth is the number of other contours that hold its first
                        ' point. Odd depths are holes, and a contour inside two others is filled
                        ' again.
                        For Each MidPly As KeyValuePair(Of ObjectId, List(Of PointXYZ)) In OutLst
                            Dim CurPly As List(Of PointXYZ) = OutLst(MidPly.Key)
                            Dim DepCnt As Integer = 0
                            For Each OthPly As KeyValuePair(Of ObjectId, List(Of PointXYZ)) In OutLst
                                If Not (OthPly.Key = MidPly.Key) Then
                                    ' Only the first vertex is tested, so a contour counts as
                                    ' inside another when that single point falls within it.
                                    If GenMath.PntInPolyX(CurPly(0), OthPly.Value, False) Then
                                        DepCnt += 1
                                    End If
                                End If
                            Next OthPly
                            ' For example, in an 'O' the outer ring gets depth 0 and the inner
                            ' counter gets depth 1.
                            LstDep.Add(MidPly.Key, DepCnt)
                        Next MidPly

                        ' Crea region: the outer contours, then each depth in turn cut (odd) or
                        ' united (even), so an island inside a hole is not cut away with it.
                        Dim MidRgn As Region = SupExtBlockRec.AddRegion(SupExtEditor.ActSpc, LstDep.Keys.Where(Function(x) LstDep(x) = 0).ToList)
                        ' In the 'O' example, the depth-0 region is the filled disc, and
                        ' subtracting the depth-1 region leaves the ring.
                        For DepLvl As Integer = 1 To LstDep.Values.Max
                            Dim LstLvl As List(Of ObjectId) = LstDep.Keys.Where(Function(x) LstDep(x) = DepLvl).ToList
                            If LstLvl.Count > 0 Then
                                Dim LvlRgn As Region = SupExtBlockRec.AddRegion(SupExtEditor.ActSpc, LstLvl)
                                MidRgn.BooleanOperation(If(DepLvl Mod 2 = 1, BooleanOperationType.BoolSubtract, BooleanOperationType.BoolUnite), LvlRgn)
                                ' The level region has been merged into MidRgn, so it is erased.
                                LvlRgn.Erase()
                            End If
                        Next DepLvl

                        ' Cancella contorni
                        For Each MidEnt As ObjectId In LstOID
                            ' The source polylines are erased because the region now carries their
                            ' shape. The last argument also opens entities on locked layers.
                            Dim ObjEnt As Entity = ActTrn.GetObject(MidEnt, OpenMode.ForWrite, False, True)
                            ObjEnt.Erase()
                        Next MidEnt

                        ' Estrusione modello solido
                        Using MidSol As New Solid3d
                            ' SolHgt.Text is converted implicitly to Double. With the default 5.0
                            ' and a taper of 0, the region is extruded 5 units with straight
                            ' sides.
                            MidSol.Extrude(MidRgn, SolHgt.Text, 0)
                            SupExtEditor.ActSpc.AppendEntity(MidSol)
                            ActTrn.AddNewlyCreatedDBObject(MidSol, True)
                            ' The region is erased once the solid exists, so only the solid is
                            ' left in the drawing.
                            MidRgn.Erase()
                        End Using

                    End If

                    ' Commit keeps the polylines, the group or the solid. If an exception is
                    ' thrown before this point, the transaction is disposed without being
                    ' committed and nothing is kept.
                    ActTrn.Commit()
                End With

            End Using

            ' Chiusura form
            Close()

        Else

            ' Non c'è alcuna stringa da convertire
            MsgBox("No Text to Generate !!!", MsgBoxStyle.Exclamation, Text)

        End If

    End Sub

End Class
