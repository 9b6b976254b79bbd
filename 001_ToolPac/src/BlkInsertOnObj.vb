' Places either a point or a named block reference at every distinct vertex point of user-selected
' drawing objects, driven by a dialog whose options persist in the registry between sessions.
' ObjSel_Click gathers object ids into OidLst, and Accept_Click walks those ids inside a single
' transaction to create the new entities in the current block record. Load and FormClosing read
' and write the same option keys under ObjKey, and OptionChanged keeps the block panel enabled
' only while block insertion is selected.
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class BlkInsertOnObj
    ''' <summary>
    ''' Holds every id picked so far; it persists across repeated selections until the form closes.
    ''' </summary>
    Dim OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Registry subkey shared by the load and closing routines, and also the topic passed to
    ''' ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "BlkInsObj"
    '-------------------------------------------------------------------------------
    ' Accept Button Click Event
    '-------------------------------------------------------------------------------
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If OidLst.Count > 0 Then
            With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                Dim db As Database = .Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim btr As BlockTableRecord = GetBlockRecordX(db, tr, "Current", OpenMode.ForWrite)
                    ' Collects points across all objects, so a point shared by two objects is
                    ' placed only once, using the layer of the first object that produced it.
                    Dim PntLst As New Point3dCollection
                    Dim Dec As Integer = Bricscad.ApplicationServices.Application.GetSystemVariable("LUPREC")
                    ' Builds a numeric format from the linear precision; LUPREC 3 gives "0.000",
                    ' so 12.34567 is written as "12.346".
                    Dim ZroSup As String = "0." & StrDup(Dec, "0")
                    ProgressInit(ActEdt, "Processing:", OidLst.Count)
                    For Each oid In OidLst
                        Dim ent As Entity = tr.GetObject(oid, OpenMode.ForRead, False, True)
                        Dim EntPntLst As Point3dCollection = ObjPointsGetX(db, tr, oid, -1)
                        Dim AddPnts As New Point3dCollection
                        For Each EntPnt As Point3d In EntPntLst
                            ' A repeated id yields no new points here, since all its points are
                            ' already collected, so duplicate selections create nothing extra.
                            If Not PntLst.Contains(EntPnt) Then
                                PntLst.Add(EntPnt)
                                AddPnts.Add(EntPnt)
                            End If
                        Next
                        For Each Pnt As Point3d In AddPnts
                            If InsPnt.Checked Then
                                Dim PntRec As New DsPointX
                                ' Only LayObj decides the layer; LayCur is saved and restored but
                                ' not read here.
                                PntRec.Layer = IIf(LayObj.Checked, ent.Layer, ActiveLayer)
                                PntRec.NodPnt = P3D2XYZ(Pnt)
                                PntRec.Color = ColorByLayer
                                PointAddX(db, tr, btr, PntRec)
                            Else
                                Dim BlckRec As New DsInsertX
                                BlckRec.BlkNam = BlkLst.Text
                                BlckRec.Layer = IIf(LayObj.Checked, ent.Layer, ActiveLayer)
                                BlckRec.InsPnt = P3D2XYZ(Pnt)
                                BlckRec.Color = ColorByLayer
                                ' Horizontal and vertical scales come from the text boxes, with
                                ' the Z scale fixed at 1.
                                BlckRec.Scale = XYZ2PNT(HorScl.Text, VerScl.Text, 1)
                                BlckRec.Rotate = Deg2Rad(RotAng.Text)
                                Dim Properties As New Dictionary(Of String, String)
                                ' ELEVATION is always supplied, while the dot-prefixed entries
                                ' below are added only when FilDot is checked; every key is
                                ' distinct, so Add cannot hit a duplicate.
                                Properties.Add("ELEVATION", BlckRec.InsPnt.Z.ToString(ZroSup))
                                If FilDot.Checked Then
                                    Properties.Add(".INSPTX", BlckRec.InsPnt.X.ToString(ZroSup))
                                    Properties.Add(".INSPTY", BlckRec.InsPnt.Y.ToString(ZroSup))
                                    Properties.Add(".INSPTZ", BlckRec.InsPnt.Z.ToString(ZroSup))
                                    Properties.Add(".LAYER", ent.Layer)
                                    Dim Thick As Double = 0.0
                                    Try
                                        ' Thickness is read by late binding, so objects without
                                        ' that property raise an error that is swallowed, leaving
                                        ' the value at 0.
                                        Thick = CallByName(ent, "Thickness", CallType.Get)
                                    Catch ex As Exception
                                    End Try
                                    Properties.Add(".THICKNESS", Thick.ToString(ZroSup))
                                End If
                                InsertAddX(db, tr, btr, BlckRec, Properties)
                            End If
                        Next
                        ProgressBump(ActEdt)
                    Next
                    ProgressStop(ActEdt)
                    EchoString(ActEdt, "DS> Committing Transaction ... ", False)
                    DoEvents()
                    ' Commit happens only after every object is processed; an exception earlier
                    ' leaves the Using block disposing an uncommitted transaction, so none of the
                    ' new entities are kept.
                    tr.Commit()
                    EchoString(ActEdt, "DS> Committing Transaction ... Done.", True)
                    DoEvents()
                End Using
            End With
            ' Closing here also triggers FormClosing, so the options are saved after a successful
            ' run.
            Me.Close()
        Else
            MsgBox("No Objects Selected", vbExclamation + vbOKOnly, Text)
        End If
    End Sub
    '-------------------------------------------------------------------------------
    ' Cancel Button Click Event
    '-------------------------------------------------------------------------------
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    '-------------------------------------------------------------------------------
    ' Main Form Closing Routine 
    '-------------------------------------------------------------------------------
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the current option values, which is also how Cancel and Accept persist choices for
        ' the next session.
        RegPutValue("ToolPac", ObjKey, "InsPnt", InsPnt.Checked)
        RegPutValue("ToolPac", ObjKey, "InsBlk", InsBlk.Checked)
        RegPutValue("ToolPac", ObjKey, "HorScl", HorScl.Text)
        RegPutValue("ToolPac", ObjKey, "VerScl", VerScl.Text)
        RegPutValue("ToolPac", ObjKey, "RotAng", RotAng.Text)
        RegPutValue("ToolPac", ObjKey, "LayCur", LayCur.Checked)
        RegPutValue("ToolPac", ObjKey, "LayObj", LayObj.Checked)
        RegPutValue("ToolPac", ObjKey, "FilDot", FilDot.Checked)
    End Sub
    '-------------------------------------------------------------------------------
    ' Main Form Load Routine 
    '-------------------------------------------------------------------------------
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Each value falls back to the given default when the registry has none, so a first run
        ' starts in point mode on the object's layer.
        InsPnt.Checked = RegGetValue("ToolPac", ObjKey, "InsPnt", True)
        InsBlk.Checked = RegGetValue("ToolPac", ObjKey, "InsBlk", False)
        HorScl.Text = RegGetValue("ToolPac", ObjKey, "HorScl", "1.0")
        VerScl.Text = RegGetValue("ToolPac", ObjKey, "VerScl", "1.0")
        RotAng.Text = RegGetValue("ToolPac", ObjKey, "RotAng", "0.0")
        LayCur.Checked = RegGetValue("ToolPac", ObjKey, "LayCur", False)
        LayObj.Checked = RegGetValue("ToolPac", ObjKey, "LayObj", True)
        FilDot.Checked = RegGetValue("ToolPac", ObjKey, "FilDot", True)
        BlkLst.Items.AddRange(BlockListX(False, False).ToArray)
        ' With no blocks in the drawing, point mode is forced and the block option disabled, since
        ' a block name would be empty.
        If BlkLst.Items.Count > 0 Then
            BlkLst.SelectedIndex = 0
        Else
            InsPnt.Checked = True
            InsBlk.Enabled = False
        End If
        ' Called directly so the panel state matches the restored options before any
        ' CheckedChanged event fires.
        OptionChanged(Nothing, Nothing)
    End Sub
    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        Dim GrpFltTyp(0) As TypedValue                 'Pick all Entities
        Dim GrpFltDxf As String : GrpFltDxf = "*"
        ' A Start code of "*" accepts every entity type.
        GrpFltTyp.SetValue(New TypedValue(DxfCode.Start, "*"), 0)
        Dim GrpFlt As New Bricscad.EditorInput.SelectionFilter(GrpFltTyp)
        With Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
            Dim SelRes As PromptSelectionResult
            SelRes = .GetSelection(GrpFlt)
            If SelRes.Status = PromptStatus.OK Then
                ' Appends rather than replaces, so several picks accumulate into one list.
                OidLst.AddRange(SelRes.Value.GetObjectIds)
            End If
        End With
        ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"
        ' Accept is usable only once at least one id has been collected.
        Accept.Enabled = (OidLst.Count > 0)
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub OptionChanged(sender As Object, e As EventArgs) Handles InsPnt.CheckedChanged, InsBlk.CheckedChanged
        If InsBlk.Checked Then
            BlkPan.Enabled = True
            BlkLst.BackColor = SystemColors.Window
            BlkPan.BackColor = SystemColors.Window
            If BlkLst.Items.Count > 0 Then
                BlkLst.SelectedIndex = 0
            End If
        Else
            BlkPan.Enabled = False
            BlkLst.BackColor = SystemColors.Control
            BlkPan.BackColor = SystemColors.Control
            ' Clearing the selection leaves BlkLst.Text without a chosen block name while point
            ' mode is active.
            BlkLst.SelectedIndex = -1
        End If
    End Sub
    '-------------------------------------------------------------------------------
    ' ShoHlp Button Click Event
    '-------------------------------------------------------------------------------
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
