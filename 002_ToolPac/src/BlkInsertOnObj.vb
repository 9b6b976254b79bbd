' Places either a point or a block reference at each distinct point taken from objects the user
' selects in the drawing. ObjSel_Click adds the selected object IDs to OidLst. Accept_Click then
' walks that list inside one transaction and writes each new entity into the current block table
' record through PointAddX or InsertAddX. Block inserts also carry a field dictionary holding the
' elevation and, optionally, the source position, layer and thickness. Dialog settings are read
' from the registry on load and written back on closing, which also follows a completed Accept.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.ApplicationServices.Core
Imports IntelliCAD.EditorInput

''' <summary>
''' Dialog class whose event handlers share OidLst, so a selection must be made before Accept can do
''' any work.
''' </summary>
Public Class BlkInsertOnObj
    ''' <summary>
    ''' IDs gathered by ObjSel_Click; each selection appends to the list without clearing it, and
    ''' Accept_Click iterates it in the order the IDs were added.
    ''' </summary>
    Dim OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Registry subkey name under "ToolPac" for this dialog's settings, also used as the help topic
    ''' key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "BlkInsObj"

    ' Evento su accept
    '-------------------------------------------------------------------------------------
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Inizializzazioni
        '-------------------------------------------------------------------------------------
        Dim CutDBs As Database
        Dim CuTR As BlockTableRecord
        Dim TrnCorn As Transaction
        Dim DefDec As Integer
        Dim DefFmt As String
        Dim CurNP3D As Point3dCollection
        Dim CutP3D As Point3d
        Dim CutPnt As DsPointX
        Dim CulBlk As DsInsertX

        ' Elenco degli Oggetti non vuoto
        '-------------------------------------------------------------------------------------
        If OidLst.Count > 0 Then

            ' Database corrente
            '-------------------------------------------------------------------------------------
            CutDBs = Application.DocumentManager.MdiActiveDocument.Database

            ' Transazione Corrente
            '-------------------------------------------------------------------------------------
            Using CutTrn As Transaction = CutDBs.TransactionManager.StartTransaction
                ' Keeps a reference to the open transaction so it can be passed to
                ' GetBlockRecordX.
                TrnCorn = CutTrn

                ' Prende il BlockTableRecord corrente
                '-------------------------------------------------------------------------------------
                CuTR = GetBlockRecordX(CutDBs, TrnCorn, "Current", OpenMode.ForWrite)

                ' Elenco punti vuoto
                '-------------------------------------------------------------------------------------
                CurNP3D = New Point3dCollection

                ' Formato decimali
                '-------------------------------------------------------------------------------------
                DefDec = CInt(Application.GetSystemVariable("LUPREC"))
                ' Builds a number format from the LUPREC system variable; for example, LUPREC 4
                ' gives "0.0000", so 12.3456789 is written as "12.3457".
                DefFmt = "0." + StrDup(DefDec, "0")

                ' Inizializza la progress-bar per il comando
                '-------------------------------------------------------------------------------------
                ProgressInit(ActEdt, "Processing:", OidLst.Count)

                ' Elabora gli oggetti
                '-------------------------------------------------------------------------------------
                For Each ObjIdd As ObjectId In OidLst
                    ' Legge l'oggetto e i suoi punti
                    '-------------------------------------------------------------------------------------
                    Dim GetEnt As Entity = CType(CutTrn.GetObject(ObjIdd, OpenMode.ForRead, False, True), Entity)
                    ' The object is opened with openErased False and forceOpenOnLockedLayer True,
                    ' so objects on locked layers can still be read for their layer and thickness.
                    Dim NodDps As Point3dCollection = ObjPointsGetX(CutDBs, CutTrn, ObjIdd, -1.0)
                    Dim CurDps As New Point3dCollection

                    ' Rimuove i punti doppi
                    '-------------------------------------------------------------------------------------
                    For Each CutP3D In NodDps
                        ' CurNP3D is shared across all objects, so a point shared by two objects
                        ' is placed only once, using the layer of whichever object came first in
                        ' OidLst; CurDps keeps only the points new to this object.
                        If Not CurNP3D.Contains(CutP3D) Then
                            CurNP3D.Add(CutP3D)
                            CurDps.Add(CutP3D)
                        End If
                    Next

                    ' Elabora i punti singoli
                    '-------------------------------------------------------------------------------------
                    For Each CutP3D In CurDps

                        ' Punti
                        '-------------------------------------------------------------------------------------
                        If InsPnt.Checked Then

                            ' Prepara il punto
                            '-------------------------------------------------------------------------------------
                            CutPnt = New DsPointX
                            ' IIf evaluates both branches, so GetEnt.Layer and ActiveLayer are
                            ' both read; the source entity's layer is used only when LayObj is
                            ' checked. Color 256 is the ByLayer index, so the new entity takes its
                            ' color from that layer.
                            CutPnt.Layer = CStr(IIf(LayObj.Checked, GetEnt.Layer, ActiveLayer))
                            CutPnt.NodPnt = P3D2XYZ(CutP3D)
                            CutPnt.Color = 256

                            ' Aggiunge il punto
                            '-------------------------------------------------------------------------------------
                            PointAddX(CutDBs, CutTrn, CuTR, CutPnt)


                        Else

                            ' Prepara il blocco
                            '-------------------------------------------------------------------------------------
                            CulBlk = New DsInsertX
                            ' Any state other than InsPnt checked leads here, and the block name
                            ' is taken from the list's current text.
                            CulBlk.BlkNam = BlkLst.Text
                            CulBlk.Layer = CStr(IIf(LayObj.Checked, GetEnt.Layer, ActiveLayer))
                            CulBlk.InsPnt = P3D2XYZ(CutP3D)
                            CulBlk.Color = 256
                            ' X and Y scale factors come from the two text boxes, converted with
                            ' CDbl, while Z is fixed at 1.0.
                            CulBlk.Scale = XYZ2PNT(CDbl(HorScl.Text), CDbl(VerScl.Text), 1.0)
                            ' The rotation is typed in degrees and passed through Deg2Rad before
                            ' being stored on the insert.
                            CulBlk.Rotate = Deg2Rad(CDbl(RotAng.Text))

                            ' Variabili esterne
                            '-------------------------------------------------------------------------------------
                            Dim FldLst As New Dictionary(Of String, String)

                            ' Aggiunge il valore elevazione
                            '-------------------------------------------------------------------------------------
                            FldLst.Add("ELEVATION", CulBlk.InsPnt.Z.ToString(DefFmt))

                            ' Imposta gli altri campi
                            '-------------------------------------------------------------------------------------
                            If FilDot.Checked Then

                                ' Punto
                                '-------------------------------------------------------------------------------------
                                FldLst.Add(".INSPTX", CulBlk.InsPnt.X.ToString(DefFmt))
                                ' Dotted keys are added only when FilDot is checked, and all
                                ' coordinates use the same LUPREC-based format as ELEVATION.
                                FldLst.Add(".INSPTY", CulBlk.InsPnt.Y.ToString(DefFmt))
                                FldLst.Add(".INSPTZ", CulBlk.InsPnt.Z.ToString(DefFmt))

                                ' Layer
                                '-------------------------------------------------------------------------------------
                                FldLst.Add(".LAYER", GetEnt.Layer)

                                ' Thickness
                                '-------------------------------------------------------------------------------------
                                Dim CurVAl As Double = 0.0
                                ' Thickness is read by late binding because not every entity type
                                ' exposes it; when the property is missing, the call throws and
                                ' CurVAl stays 0.0.
                                Try
                                    CurVAl = CDbl(CallByName(GetEnt, "Thickness", CallType.Get))
                                Catch ex As Exception
                                End Try
                                ' With LUPREC 4, an entity without a Thickness property therefore
                                ' gets ".THICKNESS" set to "0.0000".
                                FldLst.Add(".THICKNESS", CurVAl.ToString(DefFmt))

                            End If


                            ' Inserisce il Blocco nel database 
                            '-------------------------------------------------------------------------------------
                            InsertAddX(CutDBs, CutTrn, CuTR, CulBlk, FldLst)

                        End If
                    Next

                    ' Bump progress bar
                    '-----------------------------------------------------------------------------------
                    ProgressBump(ActEdt)

                Next

                ' Ferma la progress-bar
                '-----------------------------------------------------------------------------------
                ProgressStop(ActEdt)

                ' Scrive messaggio comando
                '-----------------------------------------------------------------------------------
                EchoString(ActEdt, "DS> Committing Transaction ... ", False)

                ' Aggiornamento
                '-------------------------------------------------------------------------------------
                DoEvents()

                ' Conferma la transazione
                '-------------------------------------------------------------------------------------
                CutTrn.Commit()

                ' Fine TRN
                '-------------------------------------------------------------------------------------
                EchoString(ActEdt, "DS> Committing Transaction ... Done.", True)
                ' Nothing written in the loop persists until Commit; if an exception leaves the
                ' Using block early, the transaction is disposed without commit and no points or
                ' blocks are added.
                DoEvents()

            End Using

            ' Chiude la finestra
            '-------------------------------------------------------------------------------------
            Close()

        Else

            ' Avvertimento di selezione degli oggetti
            '-------------------------------------------------------------------------------------
            MsgBox("No Objects Selected", MsgBoxStyle.Exclamation, Text)

        End If

    End Sub

    ' Evento su cancel
    '-------------------------------------------------------------------------------------
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        ' Chiude la finestra
        '-------------------------------------------------------------------------------------
        Close()

    End Sub

    ' Evento su chiusura
    '-------------------------------------------------------------------------------------
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ' Salva le impostazioni
        '-------------------------------------------------------------------------------------
        RegPutValue("ToolPac", ObjKey, "InsPnt", InsPnt.Checked)
        ' The checked states and text values are stored as they are; MainForm_Load converts them
        ' back with CBool and CStr.
        RegPutValue("ToolPac", ObjKey, "InsBlk", InsBlk.Checked)

        ' The scale and rotation text is saved unparsed, so whatever was typed is restored on the
        ' next load.
        RegPutValue("ToolPac", ObjKey, "HorScl", HorScl.Text)
        RegPutValue("ToolPac", ObjKey, "VerScl", VerScl.Text)
        RegPutValue("ToolPac", ObjKey, "RotAng", RotAng.Text)

        ' These layer and field options, like the others, are written every time the form closes,
        ' including the Close call at the end of Accept_Click.
        RegPutValue("ToolPac", ObjKey, "LayCur", LayCur.Checked)
        RegPutValue("ToolPac", ObjKey, "LayObj", LayObj.Checked)
        RegPutValue("ToolPac", ObjKey, "FilDot", FilDot.Checked)

    End Sub

    ' Evento al caricamento
    '-------------------------------------------------------------------------------------
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Carica le impostazioni
        '-------------------------------------------------------------------------------------
        InsPnt.Checked = CBool(RegGetValue("ToolPac", ObjKey, "InsPnt", True))
        ' The defaults used on first run are point mode, scale 1.0, rotation 0.0, the object's
        ' layer, and fields enabled.
        InsBlk.Checked = CBool(RegGetValue("ToolPac", ObjKey, "InsBlk", False))

        ' Restored text is not validated here; it is converted only when Accept_Click builds a
        ' block insert.
        HorScl.Text = CStr(RegGetValue("ToolPac", ObjKey, "HorScl", "1.0"))
        VerScl.Text = CStr(RegGetValue("ToolPac", ObjKey, "VerScl", "1.0"))
        RotAng.Text = CStr(RegGetValue("ToolPac", ObjKey, "RotAng", "0.0"))

        ' Setting Checked here can raise CheckedChanged before the block list is filled, which is
        ' why OptionChanged is called again at the end of the load.
        LayCur.Checked = CBool(RegGetValue("ToolPac", ObjKey, "LayCur", False))
        LayObj.Checked = CBool(RegGetValue("ToolPac", ObjKey, "LayObj", True))
        FilDot.Checked = CBool(RegGetValue("ToolPac", ObjKey, "FilDot", True))

        ' Carica l'elenco dei blocchi
        '-------------------------------------------------------------------------------------
        BlkLst.Items.AddRange(BlockListX(False, False).ToArray)
        ' When at least one block exists, the first one is preselected so that BlkLst.Text has a
        ' value.
        If BlkLst.Items.Count > 0 Then
            BlkLst.SelectedIndex = 0
        Else
            ' With no block definitions to choose from, point mode is forced on and block mode is
            ' disabled.
            InsPnt.Checked = True
            InsBlk.Enabled = False
        End If

        ' Aggiorna lo stato delle opzioni
        '-------------------------------------------------------------------------------------
        OptionChanged(Nothing, Nothing)

    End Sub

    ' Evento su selezione oggetti
    '-------------------------------------------------------------------------------------
    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click

        ' Filtro di Selezione
        '-------------------------------------------------------------------------------------
        Dim CutTyp(0) As TypedValue
        ' A start-code filter of "*" accepts every entity type, so the filter does not restrict
        ' what can be picked.
        CutTyp.SetValue(New TypedValue(DxfCode.Start, "*"), 0)
        Dim FilObj As New SelectionFilter(CutTyp)

        ' Legge tutti gli oggetti
        '-------------------------------------------------------------------------------------
        Dim SsPrm As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.GetSelection(FilObj)
        ' A cancelled or empty prompt leaves OidLst unchanged, and IDs from earlier selections are
        ' kept.
        If SsPrm.Status = PromptStatus.OK Then
            OidLst.AddRange(SsPrm.Value.GetObjectIds)
        End If

        ' Segnala il numero di oggetti
        '-------------------------------------------------------------------------------------
        ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"
        ' Accept is enabled only while the list holds at least one ID, which matches the guard in
        ' Accept_Click.
        Accept.Enabled = OidLst.Count > 0

    End Sub

    ' Cambio di opzione
    '-------------------------------------------------------------------------------------
    Private Sub OptionChanged(sender As Object, e As EventArgs) Handles InsPnt.CheckedChanged, InsBlk.CheckedChanged

        ' Inserimento blocchi
        '-------------------------------------------------------------------------------------
        If InsBlk.Checked Then

            ' Abilita
            '-------------------------------------------------------------------------------------
            BlkPan.Enabled = True
            ' Enabling block mode restores the normal window background on the list and panel and
            ' reselects the first block.
            BlkLst.BackColor = SystemColors.Window
            BlkPan.BackColor = SystemColors.Window

            ' Seleziona primo
            '-------------------------------------------------------------------------------------
            If BlkLst.Items.Count > 0 Then BlkLst.SelectedIndex = 0

        Else

            ' Disabilita
            '-------------------------------------------------------------------------------------
            BlkPan.Enabled = False
            ' In point mode, the panel is greyed and the selection is cleared with index -1;
            ' Accept_Click does not read BlkLst in this mode.
            BlkLst.BackColor = SystemColors.Control
            BlkPan.BackColor = SystemColors.Control

            ' Deseleziona tutto
            '-------------------------------------------------------------------------------------
            BlkLst.SelectedIndex = -1

        End If

    End Sub

    ' Evento su help
    '-------------------------------------------------------------------------------------
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        ' Visualizza l'help
        '-------------------------------------------------------------------------------------
        ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
