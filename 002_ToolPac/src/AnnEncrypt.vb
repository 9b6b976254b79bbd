Imports System.ComponentModel

Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.Geometry

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.DatabaseServices
Imports IntelliCAD.EditorInput
Imports IntelliCAD.Geometry

''' <summary>
''' Encrypts or restores the text of selected TEXT and MTEXT entities in the active drawing from a
''' dialog. ObjSel_Click fills OidCol from a drawing selection, and Accept_Click then opens every
''' selected entity in one transaction. An entity without DSTP_ANNENCRYPT xdata has its text
''' encrypted with the key, stored as xdata chunks behind a salted key digest, and replaced by the
''' display text. An entity that already carries that xdata is checked against the key and, on a
''' match, gets its text back. KeyDigest writes the digest and KeyMatches checks it, so both must
''' keep the same 16-byte salt, 32-byte hash and 10000 iterations. The display text is kept in the
''' registry under ObjKey between sessions.
''' </summary>
Public Class AnnEncrypt

    ''' <summary>
    ''' Holds the ids from the last successful selection; it starts empty, so Accept_Click closes
    ''' the form without changes until something is picked.
    ''' </summary>
    Private OidCol As New List(Of ObjectId)
    Private ObjKey As String = "AnnEncTxt"
    ''' <summary>
    ''' Registered application name that tags this tool's xdata group; finding it on an entity is
    ''' what switches Accept_Click into restore mode.
    ''' </summary>
    Private AppNam As String = "DSTP_ANNENCRYPT"


    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Checks run in order: either key blank, then key and confirmation differ, then nothing
        ' selected, which closes the form quietly.
        If Not KeyTxt.Text.IsValid OrElse Not ConTxt.Text.IsValid Then
            MsgBox("Key Fields Cannot Be Blank!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        ElseIf KeyTxt.Text <> ConTxt.Text Then
            MsgBox("Key/Conformation Fields Not Equal!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        ElseIf OidCol.Count <= 0 Then
            Me.Close()
            Exit Sub
        End If

        Dim utDb As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using utTr As Transaction = utDb.TransactionManager.StartTransaction
            ' The host only accepts xdata under an app name listed in the RegAppTable, so the name
            ' is registered once before any entity is written.
            Using rat As RegAppTable = CType(utTr.GetObject(utDb.RegAppTableId, OpenMode.ForWrite), RegAppTable)
                If Not rat.Has(AppNam) Then
                    Using ratr As New RegAppTableRecord
                        ratr.Name = AppNam
                        rat.Add(ratr)
                        utTr.AddNewlyCreatedDBObject(ratr, True)
                    End Using
                End If
            End Using

            ProgressInit(ActEdt, "Processing: ", OidCol.Count)
            For Each id As ObjectId In OidCol
                Using ent As Entity = CType(utTr.GetObject(id, OpenMode.ForWrite, False), Entity)
                    Dim bDec As Boolean = False ' change to decrypt mode

                    ' First pass only looks for this app's name anywhere in the xdata, which
                    ' decides between restoring and encrypting.
                    If ent.XData IsNot Nothing Then
                        Dim trvValRbe As ResultBufferEnumerator = ent.XData.GetEnumerator
                        While trvValRbe.MoveNext
                            Dim dtVal As TypedValue = trvValRbe.Current

                            If dtVal.TypeCode = 1001 AndAlso dtVal.Value.ToString = AppNam Then
                                bDec = True
                                Exit While
                            End If
                        End While
                    End If

                    If bDec Then ' objects already encrypted by ToolPac

                        Using rebEnt As ResultBuffer = ent.XData
                            Dim lnBytCnt As Long

                            Dim ntVerIdx As Integer = 0
                            Dim retByt() As Byte = Nothing
                            Dim trvValRbe As ResultBufferEnumerator = rebEnt.GetEnumerator
                            Dim bInApp As Boolean = False
                            Dim bKeyOk As Boolean = False

                            While trvValRbe.MoveNext
                                Dim dtVal As TypedValue = trvValRbe.Current

                                ' A 1001 record starts a new app group, so bInApp stays true only
                                ' inside this tool's group; records of other apps are skipped and
                                ' not counted by ntVerIdx.
                                If dtVal.TypeCode = 1001 Then bInApp = (dtVal.Value.ToString = AppNam)
                                If Not bInApp Then Continue While

                                ' Inside the group the position decides the meaning, matching the
                                ' layout written when encrypting: 0 app name, 1 the 48-byte key
                                ' digest, 2 the raw byte length, 3 and on the byte chunks in
                                ' order.
                                Select Case ntVerIdx
                                    Case 0
                                        'appan
                                    Case 1
                                        'keyhash
                                        bKeyOk = KeyMatches(TryCast(dtVal.Value, Byte()), KeyTxt.Text)
                                    Case 2
                                        ' Sizes the buffer from the stored length, e.g. 300 yields
                                        ' indexes 0 to 299, so the chunks that follow fill it
                                        ' exactly.
                                        ReDim retByt(dtVal.Value - 1)
                                    Case Else
                                        Dim bytVal() As Byte = CType(dtVal.Value, Byte())
                                        ' lnBytCnt is the running write offset; with chunks of
                                        ' 127, 127 and 46 bytes the copies land at 0, 127 and 254.
                                        Buffer.BlockCopy(bytVal, 0, retByt, CInt(lnBytCnt), bytVal.Length)
                                        lnBytCnt += bytVal.Length
                                End Select
                                ntVerIdx += 1
                            End While

                            ' sKey stays empty unless the key digest matched and a length record
                            ' was read, and an empty result falls through to the mismatch message
                            ' with the entity left unchanged.
                            Dim sKey As String = ""
                            If bKeyOk AndAlso retByt IsNot Nothing Then sKey = CStr(Decompressed(System.Text.Encoding.Unicode.GetString(retByt))(CInt(KeyTxt.Text)))

                            If sKey.IsValid Then

                                ' Only the exact runtime types DBText and MText get their text
                                ' replaced; any other selected type keeps its text.
                                Select Case ent.GetType.Name
                                    Case "DBText"
                                        Dim dbText As DBText = CType(ent, DBText)
                                        dbText.TextString = sKey
                                    Case "MText"
                                        Dim dbMText As MText = CType(ent, MText)
                                        dbMText.Contents = sKey
                                End Select

                                ' Writes back only the app name record, so the digest, length and
                                ' chunks are not kept on the restored entity.
                                ent.XData = New ResultBuffer(New TypedValue(1001, AppNam))
                            Else
                                EchoString(ActEdt, "DS> Object (" & Hex(id.Handle.Value) & ") Encryption Key Mismatch !!!", True)
                            End If
                        End Using

                    Else ' objects not yet encrypted

                        Dim sEcpTxt As String = ""
                        Select Case ent.GetType.Name
                            Case "DBText"
                                Dim dbText As DBText = CType(ent, DBText)
                                sEcpTxt = dbText.TextString
                            Case "MText"
                                Dim dbMText As MText = CType(ent, MText)
                                sEcpTxt = dbMText.Contents
                        End Select

                        ' The encrypted string is turned into UTF-16 bytes so it can be stored as
                        ' binary xdata and rebuilt with the same encoding when restoring.
                        Dim strEncripted() As Byte = System.Text.Encoding.Unicode.GetBytes(Encrypted(sEcpTxt, KeyTxt.Text))

                        Dim srcOffset As Integer = 0
                        Dim remaining As Integer = strEncripted.Length

                        Dim chunks As New List(Of Byte())
                        Do While remaining > 0
                            ' Splits the bytes into pieces of at most 127 bytes each, e.g. 300
                            ' bytes give 127, 127 and 46.
                            Dim chunkSize As Integer = Math.Min(127, remaining)

                            Dim thisChunk(chunkSize - 1) As Byte
                            Buffer.BlockCopy(strEncripted, srcOffset, thisChunk, 0, chunkSize)
                            chunks.Add(thisChunk)

                            remaining -= chunkSize
                            srcOffset += chunkSize
                        Loop

                        Using rbOldEnt As New ResultBuffer ' app name, key, raw byte length & chunks
                            Try
                                rbOldEnt.Add(New TypedValue(1001, AppNam))

                                rbOldEnt.Add(New TypedValue(1004, KeyDigest(KeyTxt.Text))) ' key hash (salt + derived bytes)
                                ' The total length lets the restore path size its buffer before
                                ' the chunks arrive.
                                rbOldEnt.Add(New TypedValue(1071, strEncripted.Length)) ' raw byte length

                                For Each strTidy() As Byte In chunks
                                    rbOldEnt.Add(New TypedValue(1004, strTidy))
                                Next

                                ' The xdata is attached before the text is swapped, so if the
                                ' assignment throws, the entity keeps its original text.
                                ent.XData = rbOldEnt
                                Select Case ent.GetType.Name
                                    Case "DBText"
                                        Dim dbText As DBText = CType(ent, DBText)
                                        dbText.TextString = DisTxt.Text
                                    Case "MText"
                                        Dim dbMText As MText = CType(ent, MText)
                                        dbMText.Contents = DisTxt.Text
                                End Select
                            Catch ex As Exception
                                ' Any exception while building or assigning the buffer is reported
                                ' with this storage-limit message and the loop moves on to the
                                ' next entity.
                                EchoString(ActEdt, "DS> Object (" & Hex(id.Handle.Value) & ") Exceeded Xdata Storage Limit !!!", True)
                            End Try
                        End Using
                    End If
                End Using
                ProgressBump(ActEdt)
            Next
            ProgressStop(ActEdt)

            ' Commit happens once after the loop, so every change made in this pass is saved
            ' together.
            utTr.Commit()
        End Using


        Me.Close()
    End Sub

    ''' <summary>
    ''' Derives 32 bytes from the key with PBKDF2 over a fresh random 16-byte salt and 10000
    ''' iterations, and returns salt then hash as 48 bytes, so each call gives different bytes for
    ''' the same key.
    ''' </summary>
    Private Function KeyDigest(ByVal sKey As String) As Byte()
        Using kdf As New System.Security.Cryptography.Rfc2898DeriveBytes(sKey, 16, 10000)
            Dim hashByt() As Byte = kdf.GetBytes(32)
            Dim saltByt() As Byte = kdf.Salt
            Dim outByt(saltByt.Length + hashByt.Length - 1) As Byte
            Buffer.BlockCopy(saltByt, 0, outByt, 0, saltByt.Length)
            Buffer.BlockCopy(hashByt, 0, outByt, saltByt.Length, hashByt.Length)
            Return outByt
        End Using
    End Function

    ''' <summary>
    ''' Rejects anything not exactly 48 bytes, then rebuilds the hash using the salt from the first
    ''' 16 bytes and compares it with bytes 16 to 47.
    ''' </summary>
    Private Function KeyMatches(ByVal stored() As Byte, ByVal sKey As String) As Boolean
        If stored Is Nothing OrElse stored.Length <> 48 Then Return False
        Dim saltByt(15) As Byte
        Buffer.BlockCopy(stored, 0, saltByt, 0, 16)
        Using kdf As New System.Security.Cryptography.Rfc2898DeriveBytes(sKey, saltByt, 10000)
            Dim hashByt() As Byte = kdf.GetBytes(32)
            Dim diff As Integer = 0
            ' Every byte difference is ORed into diff rather than stopping at the first mismatch,
            ' and only a total of zero counts as a match.
            For i As Integer = 0 To 31
                diff = diff Or (hashByt(i) Xor stored(16 + i))
            Next
            Return diff = 0
        End Using
    End Function

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DisTxt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DisTxt.Validating
        ' Keeps focus in the field while it is empty, because this text replaces the visible
        ' content of each encrypted entity.
        If DisTxt.Text.Length = 0 Then
            MsgBox("Display Text Cannot Be Blank", MsgBoxStyle.Exclamation, Me.Text)
            e.Cancel = True
        End If
    End Sub

    Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the display text so the next load starts with it.
        RegPutValue("ToolPac", ObjKey, "DisTxt", DisTxt.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Falls back to "ENCRYPTED" when nothing is stored yet.
        DisTxt.Text = CStr(RegGetValue("ToolPac", ObjKey, "DisTxt", "ENCRYPTED"))

        ' Stays disabled until ObjSel_Click finds at least one object.
        Accept.Enabled = False

        ' Fills both key fields only when a debugger is attached.
        If System.Diagnostics.Debugger.IsAttached Then
            KeyTxt.Text = "BOOWHAADAT"
            ConTxt.Text = "BOOWHAADAT"
        End If
    End Sub

    Private Sub ObjSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjSel.Click
        ' The dialog is hidden so the user can pick in the drawing, then shown again after the
        ' prompt returns.
        Me.Hide()

        Dim SelOptVal() As TypedValue = New TypedValue() {New TypedValue(0, "DIMENSION,MTEXT,TEXT")}
        Dim SelTypFil As SelectionFilter = New SelectionFilter(SelOptVal)
        Dim SelPmtRes As PromptSelectionResult = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetSelection(SelTypFil)

        ' A cancelled or failed prompt keeps the previous OidCol, so the count and button state
        ' reflect the last successful pick.
        If SelPmtRes.Status = PromptStatus.OK Then
            Dim OidAr As ObjectId() = SelPmtRes.Value.GetObjectIds
            OidCol = New List(Of ObjectId)(OidAr)
        End If

        ObjRes.Text = "(" & Format(OidCol.Count, "") & ") Objects Selected"
        Accept.Enabled = OidCol.Count > 0

        MyBase.Show()
    End Sub
End Class
