' Hides and restores the contents of selected single-line and multiline text entities using a key
' typed into the form. ObjSel_Click fills OidCol with the picked entities and enables Accept.
' Accept_Click then handles each entity inside one transaction. If the entity already carries this
' application's xdata, its text is decrypted from that xdata and written back. Otherwise its text
' is encrypted into xdata chunks and the visible text is replaced with the display text. The
' display text is saved to the registry when the form closes and reloaded when it opens.
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class AnnEncrypt

    ''' <summary>
    ''' Holds the entities picked in ObjSel_Click and read by Accept_Click; it stays empty until a
    ''' selection succeeds.
    ''' </summary>
    Dim OidCol As New List(Of ObjectId)

    ''' <summary>
    ''' Used both as the help topic key and as the registry subkey for the saved display text.
    ''' </summary>
    Dim ObjKey As String = "AnnEncTxt"
    ''' <summary>
    ''' The registered application name that tags this tool's xdata; it is used both to detect and
    ''' to read encrypted entities.
    ''' </summary>
    Dim AppNam As String = "DSTP_ANNENCRYPT"

    ''' <summary>
    ''' Each entity goes one of two ways: one that already has this app's xdata is restored, and any
    ''' other is encrypted. The same key therefore toggles an entity back and forth on repeated
    ''' runs.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim EncByts() As Byte = New Byte(4) {0, 0, 0, 0, 0}

        If SupExtStrings.IsValid(KeyTxt.Text) AndAlso SupExtStrings.IsValid(ConTxt.Text) Then

            ' The confirmation field must match exactly, so a mistyped key cannot silently encrypt
            ' text that then cannot be recovered.
            If KeyTxt.Text = ConTxt.Text Then

                If OidCol.Count > 0 Then

                    Dim DwgDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                    ' This string is encrypted with the key and stored as the first binary chunk
                    ' of the xdata; the read path skips that chunk.
                    Dim TmpEnc As String = System.Text.Encoding.ASCII.GetString(EncByts)

                    Using DtaTrn As Transaction = DwgDbs.TransactionManager.StartTransaction
                        ' AutoCAD rejects xdata whose application name is not in the RegApp table,
                        ' so the name is registered before any entity is written.
                        Using AppRgs As RegAppTable = DtaTrn.GetObject(DwgDbs.RegAppTableId, OpenMode.ForWrite)
                            If Not AppRgs.Has(AppNam) Then
                                Using AppRcd As New RegAppTableRecord
                                    AppRcd.Name = AppNam
                                    AppRgs.Add(AppRcd)
                                    DtaTrn.AddNewlyCreatedDBObject(AppRcd, True)
                                End Using
                            End If
                        End Using
                        ' ProgressInit is matched by one ProgressBump per entity and a final
                        ' ProgressStop before the commit.
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing: ", OidCol.Count)
                        For Each ObjOid As ObjectId In OidCol
                            Using CurEnt As Entity = DtaTrn.GetObject(ObjOid, OpenMode.ForWrite, False)
                                Dim HavDat As Boolean = False
                                ' Only this app's name is looked for among the xdata group codes;
                                ' xdata from other applications does not mark an entity as
                                ' encrypted.
                                If CurEnt.XData IsNot Nothing Then
                                    For Each DatRbf As TypedValue In CurEnt.XData
                                        If DatRbf.TypeCode = CInt(DxfCode.ExtendedDataRegAppName) AndAlso DatRbf.Value.ToString = Me.AppNam Then
                                            HavDat = True
                                            Exit For
                                        End If
                                    Next
                                End If
                                If HavDat Then
                                    Using ExsRbf As ResultBuffer = CurEnt.GetXDataForApplication(Me.AppNam)
                                        Dim TmpLst As Long = 0
                                        Dim TmpTrk As Integer = 0
                                        Dim TmpDst() As Byte = Nothing
                                        ' The xdata is read by position: 0 is the app name, 1 is
                                        ' the encrypted chunk skipped here, 2 is the total byte
                                        ' length, and every later item is a data chunk.
                                        For Each DatRbf As TypedValue In ExsRbf
                                            Select Case TmpTrk
                                                Case 0                                          ' App Name

                                                Case 1

                                                Case 2
                                                    ' The length stored at position 2 sizes the buffer,
                                                    ' so the chunks that follow are copied back end to
                                                    ' end at the running offset TmpLst.
                                                    ReDim TmpDst(DatRbf.Value - 1)
                                                Case Else                                        ' Data
                                                    Dim TmpBts() As Byte = CType(DatRbf.Value, Byte())
                                                    System.Buffer.BlockCopy(TmpBts, 0, TmpDst, CInt(TmpLst), TmpBts.Length)
                                                    TmpLst += TmpBts.Length
                                            End Select
                                            TmpTrk += 1
                                        Next

                                        ' This reverses the write path: chunks are rejoined and
                                        ' decoded as UTF-16 to give the encrypted string.
                                        Dim DstStr As String = System.Text.Encoding.Unicode.GetString(TmpDst)
                                        Dim DecCon As String = CStr(SupExtStrings.Decrypted(DstStr, KeyTxt.Text))
                                        ' A decryption result that SupExtStrings.IsValid rejects
                                        ' is taken as a wrong key, and the entity is left
                                        ' unchanged.
                                        If SupExtStrings.IsValid(DecCon) Then
                                            Select Case CurEnt.GetType.Name
                                                Case "DBText"
                                                    CType(CurEnt, DBText).TextString = DecCon
                                                Case "MText"
                                                    CType(CurEnt, MText).Contents = DecCon
                                            End Select
                                            ' After a successful restore the xdata is cut down to
                                            ' just the app name, which drops the stored
                                            ' ciphertext.
                                            CurEnt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, Me.AppNam))
                                        Else
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Object (" & Hex(ObjOid.Handle.Value) & ")" & " Encryption Key Mismatch !!!", True)
                                        End If
                                    End Using
                                Else
                                    ' The selection filter only admits TEXT and MTEXT, so one of
                                    ' the two cases below normally sets this value.
                                    Dim TmpTxt As String = ""
                                    Select Case CurEnt.GetType.Name
                                        Case "DBText"
                                            TmpTxt = CType(CurEnt, Autodesk.AutoCAD.DatabaseServices.DBText).TextString
                                        Case "MText"
                                            TmpTxt = CType(CurEnt, MText).Contents
                                    End Select
                                    Dim EncTxt As String = SupExtStrings.Encrypted(TmpTxt, KeyTxt.Text)
                                    ' UTF-16 doubles the byte count: for example, 150 encrypted
                                    ' characters become 300 bytes.
                                    Dim TxtByt As Byte() = System.Text.Encoding.Unicode.GetBytes(EncTxt)

                                    Dim TxtIdx As Integer = 0
                                    Dim TxtLen As Integer = TxtByt.Length
                                    Dim PrtLst As New List(Of Byte())
                                    Do While (TxtLen > 0)
                                        ' Each xdata binary chunk holds at most 127 bytes, so 300
                                        ' bytes split into chunks of 127, 127 and 46.
                                        Dim PrtLen As Integer = Math.Min(127, TxtLen)
                                        Dim CpyBts(PrtLen - 1) As Byte
                                        System.Buffer.BlockCopy(TxtByt, TxtIdx, CpyBts, 0, PrtLen)
                                        PrtLst.Add(CpyBts)
                                        TxtLen -= PrtLen
                                        TxtIdx += PrtLen
                                    Loop

                                    Using NewXdt As New ResultBuffer
                                        Try
                                            NewXdt.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, Me.AppNam))
                                            NewXdt.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, System.Text.Encoding.Unicode.GetBytes(SupExtStrings.Encrypted(TmpEnc, KeyTxt.Text))))
                                            ' The full byte length is stored ahead of the chunks
                                            ' so the read path can allocate the buffer before
                                            ' copying.
                                            NewXdt.Add(New TypedValue(DxfCode.ExtendedDataInteger32, TxtByt.Length))
                                            For Each CpyBt As Byte() In PrtLst
                                                NewXdt.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, CpyBt))
                                            Next
                                            ' Assigning XData inside the Try means a failure on an
                                            ' oversized buffer lands in the Catch and only this
                                            ' entity is skipped.
                                            CurEnt.XData = NewXdt
                                            Select Case CurEnt.GetType.Name
                                                Case "DBText"
                                                    ' The real text now lives only in the xdata, and the
                                                    ' drawing shows the display text instead.
                                                    CType(CurEnt, DBText).TextString = DisTxt.Text
                                                Case "MText"
                                                    CType(CurEnt, MText).Contents = DisTxt.Text
                                            End Select
                                        Catch EX As Exception
                                            ' Any exception from building or assigning the xdata
                                            ' is reported with this storage-limit message, giving
                                            ' the entity handle in hex.
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Object (" & Hex(ObjOid.Handle.Value) & ")" & " Exceeded Xdata Storage Limit !!!", True)
                                        End Try
                                    End Using
                                End If
                            End Using
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                        ' The commit comes after the whole loop, so every entity's change lands
                        ' together.
                        DtaTrn.Commit()
                    End Using
                End If
                Me.Close()
            Else
                MsgBox("Key/Conformation Fields Not Equal!", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("Key Fields Cannot Be Blank!", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub DisTxt_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles DisTxt.Validating
        ' Cancelling validation keeps focus in the field, so an empty display text cannot be left
        ' there by tabbing away.
        If DisTxt.Text.Length = 0 Then
            MsgBox("Display Text Cannot Be Blank", MsgBoxStyle.Exclamation, Me.Text)
            e.Cancel = True
        End If
    End Sub

    Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' The display text is saved on every close, including Cancel, and is restored by
        ' MainForm_Load.
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "DisTxt", DisTxt.Text)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' On first use, when the registry has no saved value, the display text defaults to
        ' "ENCRYPTED".
        DisTxt.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "DisTxt", "ENCRYPTED"))

        ' Accept stays off until ObjSel_Click finds at least one entity.
        Accept.Enabled = False

        ' When a debugger is attached, both key fields are prefilled with the same fixed value, so
        ' the match check passes.
        If Debugger.IsAttached Then
            KeyTxt.Text = "BOOWHAADAT"
            ConTxt.Text = "BOOWHAADAT"
        End If

    End Sub

    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjSel.Click

        ' The form is hidden so the user can pick in the drawing, and it is shown again after the
        ' prompt ends.
        Me.Hide()

        Dim FltArg(0) As TypedValue
        ' DxfCode.Start matches the entity type name, and the comma-separated list admits either
        ' MTEXT or TEXT.
        FltArg.SetValue(New TypedValue(CInt(DxfCode.Start), "MTEXT,TEXT"), 0)
        Dim ObjFlt As New SelectionFilter(FltArg)

        Dim CurEdt As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim SelRes As PromptSelectionResult = CurEdt.GetSelection(ObjFlt)

        ' A cancelled or empty selection keeps the previous OidCol, so an earlier selection stays
        ' active.
        If SelRes.Status = PromptStatus.OK Then
            Dim SelIds() As ObjectId = SelRes.Value.GetObjectIds
            OidCol = New List(Of ObjectId)(SelIds)
        End If

        ObjRes.Text = "(" + Format(OidCol.Count, "") + ") Objects Selected"

        ' This ties Accept to the current selection count, so a run always has at least one
        ' entity.
        Accept.Enabled = (OidCol.Count > 0)

        Me.Show()

    End Sub

End Class
