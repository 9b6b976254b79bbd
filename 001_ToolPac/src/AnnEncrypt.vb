' Toggles the text of selected DBText and MText entities between a plain and a hidden form, keyed
' by a user-entered string. ObjSel_Click gathers the entity ids into OidCol, and Accept_Click
' later walks that list inside one transaction. Entities without this application's xdata have
' their content passed through Encrypted, stored in chunked xdata, and replaced on screen by the
' display text. Entities that already carry the xdata are rebuilt from it, passed through
' Decrypted, restored and stripped of the xdata. The display text is kept in the registry between
' sessions.
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports System.ComponentModel
Imports System.Text

Public Class AnnEncrypt
    ''' <summary>
    ''' Filled by ObjSel_Click and read by Accept_Click, so Accept only acts on the most recent
    ''' successful selection.
    ''' </summary>
    Private OidCol As New List(Of ObjectId)
    ''' <summary>
    ''' Used both as the help topic key and as the registry section for the saved display text.
    ''' </summary>
    Private ObjKey As String = "AnnEncTxt"
    ''' <summary>
    ''' Registered application name that tags the xdata; its presence on an entity decides whether
    ''' Accept encrypts or decrypts it.
    ''' </summary>
    Private AppNam As String = "DSTP_ANNENCRYPT"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Both the key and its confirmation must pass IsValid before they are compared, so a blank
        ' pair never reaches the equality test.
        If Not (SupExtStrings.IsValid(KeyTxt.Text) AndAlso SupExtStrings.IsValid(ConTxt.Text)) Then
            MsgBox("Key Fields Cannot Be Blank!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text) : Exit Sub
        End If
        If KeyTxt.Text <> ConTxt.Text Then
            MsgBox("Key/Conformation Fields Not Equal!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text) : Exit Sub
        End If
        If OidCol.Count > 0 Then
            Dim Bytes As Byte() = New Byte() {&H0, &H0, &H0, &H0, &H0}
            Dim RegApp As String = System.Text.Encoding.ASCII.GetString(Bytes)
            Dim AcDbDoc As Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
            Using AcTrans As Transaction = AcDbDoc.TransactionManager.StartTransaction
                ' The application name is registered before any entity gets xdata under it,
                ' because xdata naming an unregistered application is rejected by the database.
                Using AcRegAppTbl As RegAppTable = AcTrans.GetObject(AcDbDoc.RegAppTableId, OpenMode.ForWrite)
                    If Not AcRegAppTbl.Has(AppNam) Then
                        Using AcRegApp As New RegAppTableRecord
                            AcRegApp.Name = AppNam
                            AcRegAppTbl.Add(AcRegApp)
                            AcTrans.AddNewlyCreatedDBObject(AcRegApp, True)
                        End Using
                    End If
                End Using
                ProgressInit(ActEdt, "Processing: ", OidCol.Count)
                For Each AcObjId As ObjectId In OidCol
                    ' Passing False for openErased means an erased entity in the list is not
                    ' opened.
                    Using AcEnt As Entity = AcTrans.GetObject(AcObjId, OpenMode.ForWrite, False)
                        Dim HasXD As Boolean = False
                        If AcEnt.XData IsNot Nothing Then
                            For Each AcTyp As TypedValue In AcEnt.XData
                                ' Only a 1001 group whose value matches AppNam counts, so xdata
                                ' belonging to other applications is ignored.
                                If AcTyp.TypeCode = 1001 AndAlso AcTyp.Value.ToString = AppNam Then HasXD = True : Exit For
                            Next
                        End If
                        If HasXD Then
                            'load array
                            Using AcResBuf As ResultBuffer = AcEnt.GetXDataForApplication(AppNam)
                                Dim Lc As Long = 0 : Dim pvInd As Integer = 0 : Dim BteArr As Byte() = Nothing
                                ' The xdata is read by position: entry 0 is the application name,
                                ' 1 is a binary entry that is skipped, 2 holds the total byte
                                ' count, and every later entry is a chunk appended in order.
                                For Each Tval As TypedValue In AcResBuf
                                    Select Case pvInd
                                        Case 0
                                            'do nothing read by filter
                                        Case 1
                                            'do nothing insert into array
                                        Case 2
                                            'build array
                                            ReDim BteArr(CInt(Tval.Value - 1))
                                        Case Else
                                            'insert into array
                                            Dim ValArr As Byte() = CType(Tval.Value, Byte())
                                            ' Lc advances by each chunk's length, so chunks of
                                            ' 127, 127 and 46 bytes land at offsets 0, 127 and
                                            ' 254.
                                            System.Buffer.BlockCopy(ValArr, 0, BteArr, CInt(Lc), ValArr.Length)
                                            Lc += ValArr.Length
                                    End Select
                                    pvInd += 1
                                Next
                                'unpack
                                Dim InpStr As String = System.Text.Encoding.Unicode.GetString(BteArr)
                                Dim OpsStr As String = Decrypted(InpStr, KeyTxt.Text)
                                ' An IsValid failure on the decrypted text is treated as a wrong
                                ' key, and the entity is then left with its xdata and display text
                                ' unchanged.
                                If SupExtStrings.IsValid(OpsStr) Then
                                    'set string
                                    Select Case AcEnt.GetType.Name
                                        Case "DBText"
                                            Dim AcEntTxt As DBText = CType(AcEnt, DBText) : AcEntTxt.TextString = OpsStr
                                        Case "MText"
                                            Dim AcEntTxt As MText = CType(AcEnt, MText) : AcEntTxt.Contents = OpsStr
                                    End Select
                                    'remove xdata
                                    With AcEnt
                                        ' Setting xdata to just the application name is the usual
                                        ' way to drop that application's entries, so the next run
                                        ' will encrypt this entity again.
                                        .XData = New ResultBuffer(New TypedValue(1001, AppNam))
                                    End With
                                Else
                                    'error message
                                    EchoString(ActEdt, "DS> Object (" & Hex(AcObjId.Handle.Value) & ") Encryption Key Mismatch !!!", True)
                                End If
                            End Using
                        Else
                            'get content 
                            Dim TxtCon As String = "" : Select Case AcEnt.GetType.Name
                                Case "DBText"
                                    Dim AcEntTxt As DBText = CType(AcEnt, DBText) : TxtCon = AcEntTxt.TextString
                                Case "MText"
                                    Dim AcEntTxt As MText = CType(AcEnt, MText) : TxtCon = AcEntTxt.Contents
                            End Select
                            'encrypt content
                            Dim OpsCon As String = Encrypted(TxtCon, KeyTxt.Text)
                            'convert to byte array
                            Dim TxtBar As Byte() = System.Text.Encoding.Unicode.GetBytes(OpsCon)
                            'slice into segments
                            Dim BteLst As New List(Of Byte())
                            ' Splits the encoded bytes into chunks of at most 127 bytes each, one
                            ' per 1004 entry; for 300 bytes TtC goes 300, 173, 46, 0.
                            Dim Lc As Integer = 0 : Dim TtC As Integer = TxtBar.Length
                            Do Until TtC <= 0
                                Dim ReqCnt As Integer = Math.Min(127, TtC)
                                Dim Target As Byte() = New Byte(ReqCnt - 1) {}
                                System.Buffer.BlockCopy(TxtBar, Lc, Target, 0, ReqCnt)
                                BteLst.Add(Target)
                                TtC -= ReqCnt : Lc += ReqCnt
                            Loop
                            'add to xdata
                            Dim AcResBuf As New ResultBuffer
                            Try
                                AcResBuf.Add(New TypedValue(1001, AppNam))
                                ' The binary entry is sized from the encoded length of
                                ' Encrypted(key, RegApp), then its contents are overwritten with
                                ' random bytes; decryption skips this entry by position.
                                Dim KeyBar As Byte() = System.Text.Encoding.Unicode.GetBytes(Encrypted(KeyTxt.Text, RegApp))
                                Using RndGen As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
                                    RndGen.GetBytes(KeyBar)
                                End Using
                                AcResBuf.Add(New TypedValue(1004, KeyBar))
                                ' The full byte count is stored ahead of the chunks so decryption
                                ' can size its buffer before copying.
                                AcResBuf.Add(New TypedValue(1071, CInt(TxtBar.Length)))
                                For Each Bvar As Byte() In BteLst
                                    AcResBuf.Add(New TypedValue(1004, Bvar))
                                Next
                                ' Any exception while building or assigning the xdata is reported
                                ' as a storage-limit overflow, and the on-screen text is changed
                                ' only after the assignment succeeds.
                                AcEnt.XData = AcResBuf
                                'change string
                                Select Case AcEnt.GetType.Name
                                    Case "DBText"
                                        Dim AcEntTxt As DBText = CType(AcEnt, DBText) : AcEntTxt.TextString = DisTxt.Text
                                    Case "MText"
                                        Dim AcEntTxt As MText = CType(AcEnt, MText) : AcEntTxt.Contents = DisTxt.Text
                                End Select
                            Catch Ex As System.Exception
                                'error message
                                EchoString(ActEdt, "DS> Object (" & Hex(AcObjId.Handle.Value) & ") Exceeded Xdata Storage Limit !!!", True)
                            Finally
                                AcResBuf.Dispose()
                            End Try

                        End If
                    End Using
                    ' Advanced once per entity, whether or not that entity succeeded, so the bar
                    ' matches the count given to ProgressInit.
                    ProgressBump(ActEdt)
                Next 'ac obj in col
                ProgressStop(ActEdt)
                'commit changes
                AcTrans.Commit()
            End Using 'trans
        End If 'objid count
        ' Reached even when no objects were processed, so Accept always closes the form after the
        ' key checks pass.
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DisTxt_Validating(sender As Object, e As CancelEventArgs) Handles DisTxt.Validating
        ' Cancelling validation keeps focus on the field, so an empty display text cannot be left
        ' behind.
        If DisTxt.Text.Length = 0 Then
            MsgBox("Display Text Cannot Be Blank", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
            e.Cancel = True
        End If
    End Sub

    Private Sub Help_Click(sender As Object, e As EventArgs) Handles Help.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saved on every close, including Cancel, and read back by MainForm_Load.
        Call RegPutValue("ToolPac", ObjKey, "DisTxt", DisTxt.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The stored value is used if present; otherwise the default shown here is used.
        DisTxt.Text = RegGetValue("ToolPac", ObjKey, "DisTxt", "ENCRYPTED")
        ' Stays disabled until ObjSel_Click produces at least one object.
        Accept.Enabled = False
        If System.Diagnostics.Debugger.IsAttached Then KeyTxt.Text = "BOOWHAADAT" : ConTxt.Text = "BOOWHAADAT"
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        ' The form is hidden so the user can pick objects in the drawing, then shown again
        ' whatever the result.
        Me.Hide()
        Dim FltVal(0) As TypedValue
        ' The filter accepts only MTEXT and TEXT entity types, matching the two cases Accept
        ' handles.
        FltVal(0) = New TypedValue(DxfCode.Start, "MTEXT,TEXT")
        Dim FltTyp As New SelectionFilter(FltVal)
        Dim AcDoc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim AcEd As Editor = AcDoc.Editor
        Dim AcSel As PromptSelectionResult = AcEd.GetSelection(FltTyp)
        ' On cancel or an empty pick, OidCol keeps its earlier contents.
        If AcSel.Status = PromptStatus.OK Then
            Dim AcObjIdArr As ObjectId() = AcSel.Value.GetObjectIds
            OidCol = New List(Of ObjectId)(CType(AcObjIdArr, IEnumerable(Of ObjectId)))
        End If
        ObjRes.Text = "(" & Format(OidCol.Count, "") & ") Objects Selected"
        Accept.Enabled = OidCol.Count > 0
        Me.Show()
    End Sub
End Class
