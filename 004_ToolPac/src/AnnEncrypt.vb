' Toggles the text of selected single-line and multiline text entities between readable and
' encrypted forms, from a dialog. ObjSel_Click fills OidCol from a drawing selection. Accept_Click
' then runs one transaction over that list: entities without this application's extended data are
' encrypted, with their text replaced by the display text, and entities that already carry it are
' decrypted back. The display text persists in the registry between sessions under ObjKey, which
' also keys the help topic.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Runtime

Public Class AnnEncrypt
    ''' <summary>
    ''' Object ids from the last successful selection; Accept_Click reads it and ObjSel_Click
    ''' replaces it.
    ''' </summary>
    Private OidCol As New List(Of ObjectId)
    Private ObjKey As String = "AnnEncTxt"
    ''' <summary>
    ''' Registered application name that marks an entity as encrypted and heads its extended data.
    ''' </summary>
    Private AppNam As String = "DSTP_ANNENCRYPT"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Both key fields must pass IsValid and match before the drawing is touched; otherwise a
        ' message box shows and the dialog stays open.
        If SupExtStrings.IsValid(KeyTxt.Text) AndAlso SupExtStrings.IsValid(ConTxt.Text) Then
            If KeyTxt.Text = ConTxt.Text Then
                ' With nothing selected the dialog simply closes.
                If OidCol.Count > 0 Then
                    ' Fixed five-byte binary entry written as the second extended-data item; the
                    ' decrypt path skips it.
                    Dim KeyByt As Byte() = New Byte() {0, 0, 0, 0, 0}
                    Dim Db = Application.DocumentManager.MdiActiveDocument.Database
                    Using TrsAct As Transaction = Db.TransactionManager.StartTransaction
                        ' The name must exist in the RegAppTable before extended data can be
                        ' attached under it, so it is added once per drawing.
                        Using AppTbl As RegAppTable = DirectCast(TrsAct.GetObject(Db.RegAppTableId, OpenMode.ForWrite), RegAppTable)
                            If Not AppTbl.Has(AppNam) Then
                                Using AppTblRec As New RegAppTableRecord
                                    AppTblRec.Name = AppNam
                                    AppTbl.Add(AppTblRec)
                                    TrsAct.AddNewlyCreatedDBObject(AppTblRec, True)
                                End Using
                            End If
                        End Using
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", OidCol.Count)
                        Dim DatSte As New List(Of Byte())
                        For Each ObjId In OidCol
                            Using Ent = DirectCast(TrsAct.GetObject(ObjId, OpenMode.ForWrite, False), Entity)
                                ' The presence of a 1001 entry equal to AppNam decides the
                                ' direction: marked entities are decrypted, unmarked ones are
                                ' encrypted.
                                Dim XDatFlg As Boolean = False
                                If Ent.XData IsNot Nothing Then
                                    For Each XDat In Ent.XData
                                        If XDat.TypeCode = 1001 AndAlso XDat.Value.ToString = AppNam Then
                                            XDatFlg = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If XDatFlg Then
                                    Using XdatBuf As ResultBuffer = Ent.GetXDataForApplication(AppNam)
                                        Dim StrStp As Long = 0
                                        Dim XdtCnt As Integer = 0
                                        Dim XDatBin As Byte() = Nothing
                                        Dim XdtBin As Byte()
                                        For Each XDat In XdatBuf
                                            ' Stored layout is index 0 the name, 1 the fixed
                                            ' binary entry, 2 the total byte count, then the data
                                            ' chunks in order.
                                            Select Case XdtCnt
                                                Case 0, 1
                                                    'No Application Name/Bytes
                                                Case 2
                                                    ' The 1071 count sizes the buffer exactly; for 300
                                                    ' bytes this gives indexes 0 to 299, filled by
                                                    ' chunks of 127, 127 and 46 bytes.
                                                    ReDim XDatBin(CInt(XDat.Value - 1))
                                                Case Else
                                                    XdtBin = CType(XDat.Value, Byte())
                                                    Buffer.BlockCopy(XdtBin, 0, XDatBin, CInt(StrStp), XdtBin.Length)
                                                    ' StrStp advances by each chunk length so the next
                                                    ' chunk lands directly after the previous one.
                                                    StrStp += XdtBin.Length
                                            End Select
                                            XdtCnt += 1
                                        Next
                                        ' The reassembled bytes are read back as UTF-16, matching
                                        ' the encoding used when they were written.
                                        Dim StrDec As String = SupExtStrings.Decrypted(System.Text.Encoding.Unicode.GetString(XDatBin), KeyTxt.Text)
                                        ' Only a result that passes IsValid is written back;
                                        ' otherwise the entity keeps its display text and data,
                                        ' and its handle is reported in hex.
                                        If SupExtStrings.IsValid(StrDec) Then
                                            Select Case Ent.GetType.Name
                                                Case "DBText"
                                                    DirectCast(Ent, DBText).TextString = StrDec
                                                Case "MText"
                                                    DirectCast(Ent, MText).Contents = StrDec
                                            End Select
                                            ' Replacing the extended data with only the
                                            ' application name drops the stored count and chunks
                                            ' while keeping the 1001 marker.
                                            Ent.XData = New ResultBuffer(New TypedValue(1001, AppNam))
                                        Else
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Object (" & Hex(ObjId.Handle.Value) & ") Encryption Key Mismatch !!!", True)
                                        End If
                                    End Using
                                Else
                                    'Add Encryption/applicaton/storage data here
                                    Dim BigStr As String = ""
                                    ' For any entity type other than DBText or MText, nothing
                                    ' matches and BigStr stays empty.
                                    Select Case Ent.GetType.Name
                                        Case "DBText"
                                            BigStr = DirectCast(Ent, DBText).TextString
                                        Case "MText"
                                            BigStr = DirectCast(Ent, MText).Contents
                                    End Select
                                    Dim EncStr = SupExtStrings.Encrypted(BigStr, KeyTxt.Text)
                                    ' The encrypted string is stored as UTF-16 bytes, so the count
                                    ' written at index 2 is bytes, not characters.
                                    Dim EncBin = System.Text.Encoding.Unicode.GetBytes(EncStr)
                                    Dim DatStart As Integer = 0
                                    Dim DatCount As Integer = EncBin.Length
                                    ' DatSte is shared across loop iterations and must be cleared
                                    ' so chunks from the previous entity are not appended.
                                    DatSte.Clear()
                                    While DatCount > 0
                                        ' A single 1004 binary entry holds at most 127 bytes, so
                                        ' the data is split; 300 bytes yields 127, 127 and 46.
                                        Dim ByteCount As Integer = Math.Min(127, DatCount)
                                        Dim DatHolder(ByteCount - 1) As Byte
                                        Buffer.BlockCopy(EncBin, DatStart, DatHolder, 0, ByteCount)
                                        DatSte.Add(DatHolder)
                                        DatCount -= ByteCount
                                        DatStart += ByteCount
                                    End While
                                    Using ResBfr As New ResultBuffer
                                        Try
                                            ResBfr.Add(New TypedValue(1001, AppNam))
                                            ResBfr.Add(New TypedValue(1004, KeyByt))
                                            ResBfr.Add(New TypedValue(1071, EncBin.Length))
                                            For Each Dat In DatSte
                                                ResBfr.Add(New TypedValue(1004, Dat))
                                            Next
                                            ' The text is replaced only after the extended data is
                                            ' assigned, so a failure here leaves the original text
                                            ' in place.
                                            Ent.XData = ResBfr
                                            Select Case Ent.GetType.Name
                                                Case "DBText"
                                                    DirectCast(Ent, DBText).TextString = DisTxt.Text
                                                Case "MText"
                                                    DirectCast(Ent, MText).Contents = DisTxt.Text
                                            End Select
                                        Catch ex As System.Exception
                                            ' Any exception while building or assigning the buffer
                                            ' is reported as exceeding the storage limit;
                                            ' processing continues with the next entity.
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Object (" & Hex(ObjId.Handle.Value) & ") Exceeded Xdata Storage Limit !!!", True)
                                        End Try
                                    End Using
                                End If
                            End Using
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        ' A single commit covers every entity, so changes made before a failure in
                        ' another entity are still kept.
                        TrsAct.Commit()
                    End Using
                End If
                Me.Close()
            Else
                MsgBox("Key/Conformation Fields Not Equal!", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Key Fields Cannot Be Blank!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blocks leaving the display field while empty, so the encrypt path never writes a blank
    ''' display string.
    ''' </summary>
    Private Sub DisTxt_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles DisTxt.Validating
        If DisTxt.Text.Length = 0 Then
            MsgBox("Display Text Cannot Be Blank", MsgBoxStyle.Exclamation, Me.Text)
            e.Cancel = True
        End If
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the display text under ObjKey so MainForm_Load can restore it next time.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "DisTxt", DisTxt.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Falls back to "ENCRYPTED" when no value has been stored yet.
        DisTxt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "DisTxt", "ENCRYPTED"))
        ' Accept stays off until a selection returns at least one object.
        Accept.Enabled = False
        If Debugger.IsAttached Then
            KeyTxt.Text = "BOOWHAADAT"
            ConTxt.Text = "BOOWHAADAT"
        End If
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        ' The modal dialog is hidden so the user can pick objects in the drawing, then shown
        ' again.
        Hide()
        Dim Flt(0) As TypedValue
        ' DXF code 0 filters by entity type name, limiting the selection to dimensions, mtext and
        ' text.
        Flt.SetValue(New TypedValue(0, "DIMENSION,MTEXT,TEXT"), 0)
        Dim OidPrmRes As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.GetSelection(New SelectionFilter(Flt))
        ' A cancelled or empty selection keeps the previous list, so the count and Accept state
        ' reflect whatever was last selected.
        If OidPrmRes.Status = PromptStatus.OK Then OidCol = New List(Of ObjectId)(OidPrmRes.Value.GetObjectIds)
        ObjRes.Text = "(" & Format(OidCol.Count, "") & ") Objects Selected"
        Accept.Enabled = OidCol.Count > 0
        Show()
    End Sub
End Class
