' Builds an HTML report of the external references (xrefs) in the active BricsCAD drawing and
' shows it in the form's browser control. Load calls GetXrefNodes, which walks the xref graphs
' recursively and fills TmpDic. Load then opens each xref's block table record to add its attach
' or overlay type and its path, and moves the result into XrfDic. GenerateReport reads XrfDic
' together with the font and checkbox controls. It writes an optional nested list and an optional
' table to a temp file, then navigates the browser to that file. Font and checkbox changes rebuild
' the report; closing the form saves those settings and deletes the temp file.
Imports System.Linq
Public Class XrefReport
    '
    Dim IsInit As Boolean
    ''' <summary>
    ''' Holds the path of the temp HTML file last written. It stays empty until a report has been
    ''' generated, so FormClosing deletes a file only when this path is valid.
    ''' </summary>
    Dim TmpHtm As String = ""
    '
    Dim TmpDic As New SortedDictionary(Of String, String)
    ''' <summary>
    ''' The key is the chain of xref names from the top-level xref down, joined by "|", and the
    ''' value is "status¦type¦path". The tree view sorts the keys with "|" first, so each name
    ''' comes just before the names nested under it. TmpDic holds "handle¦status" for the same keys
    ''' until Load turns it into XrfDic.
    ''' </summary>
    Dim XrfDic As New SortedDictionary(Of String, String)
    '
    Dim ObjKey As String = "XrfDatRep"
    '
    Private Sub FntNam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FntNam.SelectedIndexChanged
        '
        If Not IsInit Then
            '
            GenerateReport()
            '
        End If
        '
    End Sub
    '
    Private Sub FntSiz_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FntSiz.SelectedIndexChanged
        '
        If Not IsInit Then
            '
            GenerateReport()
            '
        End If
        '
    End Sub
    '
    Private Sub GenerateReport()
        '
        Dim XrfPth As String = ""
        Dim XrfInf As String = ""
        Dim XrfNod As String = ""
        '
        If XrfDic.Count > 0 Then
            '
            Dim FilNam As String = ""
            Dim FilXrf As String = ""
            Dim FilSta As String = ""
            Dim FilSiz As String = ""
            Dim FilDat As String = ""
            Dim FilPat As String = ""
            '
            Dim RetXrf As New System.Collections.Generic.List(Of Long)
            '
            Dim ObjXrf As String() = Nothing
            Dim ObjInf As String() = Nothing
            Dim ObjSsp As Short() = Nothing
            Dim ObjSss As String() = Nothing
            Dim ObjRef As String() = Nothing
            Dim ObjNft As Short = 0
            '
            Dim HtmNam As String = CStr(Bricscad.ApplicationServices.Application.GetSystemVariable("DWGPREFIX") & Bricscad.ApplicationServices.Application.GetSystemVariable("DWGNAME"))
            Dim HtmTtl As String = "<title>" & HtmNam & "</title>"
            '
            Dim FntTyp As String = "Arial"
            Dim FntSze As String = "2"
            Dim FntTbg As String = "<th>"
            Dim FntTsb As String = "<td>"
            Dim FntTdg As String = "</th>"
            Dim FntTdb As String = "</td>"
            '
            Dim SB As New System.Text.StringBuilder(100000)
            SB.Append("<html>")
            SB.Append("<body>")
            SB.Append(HtmTtl)
            '
            FntTyp = FntNam.Text
            ' Only the first character of the size text becomes the HTML font size, so "2 (10 pt)"
            ' gives size "2". The text must not be empty, because Substring(0, 1) needs at least
            ' one character.
            FntSze = FntSiz.Text.Substring(0, 1)
            '
            FntTbg = "<th>" & "<font face='" _
                & FntTyp & "' size='" _
                & FntSze & "'>" & "&nbsp;"
            '
            FntTsb = "<td>" & "<font face='" _
                & FntTyp & "' size='" _
                & FntSze & "'>" & "&nbsp;"
            '
            FntTdg = "&nbsp;" & "</font>" & "</th>"
            FntTdb = "&nbsp;" & "</font>" & "</td>"
            '
            SB.Append("<font face='" & FntTyp & "' size='" & FntSze & "'>" & "<b>Xref Report</b>" & "</font>" & "<br>")
            SB.Append("<font face='" & FntTyp & "' size='" & FntSze & "'>" & "<b>" & HtmNam & "</b>" & "</font>" & "<br>")
            ' The timestamp is taken at generation time, so it changes every time a font or
            ' checkbox change rebuilds the page.
            SB.Append("<font face='" & FntTyp & "' size='" & FntSze & "'>" & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "</font>" & "<br>")
            '
            If IncTre.Checked Then
                '
                SB.Append("<font face='" & FntTyp & "' size='" & FntSze & "'>")
                '
                SB.Append("<ul>")
                '
                XrfNod = ""
                ' Holds the depth of the previous item, which is its count of "|" separators. Each
                ' new item opens or closes the difference in list levels.
                Dim XrfLev As Integer = 0
                '
                ' ***********************************************
                For Each Struct As System.Collections.Generic.KeyValuePair(Of String, String) In XrfDic.OrderBy(Function(Kvp) Kvp.Key.Replace("|"c, ChrW(0)), StringComparer.Ordinal)
                    ' ***********************************************
                    '
                    XrfInf = Struct.Key
                    ' Only the last name in the chain is shown; the nesting itself conveys the
                    ' parent chain.
                    ObjRef = XrfInf.Split("|"c)
                    XrfPth = ObjRef(ObjRef.Length - 1)
                    '
                    Dim CnrInt As Integer = SupExtStrings.CharOccurs(Struct.Key, "|")
                    ObjNft = CShort(CnrInt - XrfLev)
                    '
                    If ObjNft = 0 Then
                        XrfNod = "<li>"
                    ElseIf ObjNft > 0 Then
                        ' Space(n).Replace turns n blanks into n copies of the tag, which opens or
                        ' closes several levels in one step.
                        XrfNod = Space(CnrInt - XrfLev).Replace(" ", "<ul>") & "<li>"
                    ElseIf ObjNft < 0 Then
                        XrfNod = Space(XrfLev - CnrInt).Replace(" ", "</ul>") & "<li>"
                    End If
                    '
                    SB.Append(XrfNod & System.Net.WebUtility.HtmlEncode(XrfPth))
                    XrfLev = CnrInt
                    '
                    ' ***********************************************
                Next
                ' ***********************************************
                '
                SB.Append("</ul>")
                ' Closes whatever levels are still open after the last item. The "</ul>" just
                ' before this closes the outer list opened ahead of the loop.
                SB.Append(Space(XrfLev).Replace(" ", "</ul>"))
                SB.Append("</font>")
                '
            End If
            '
            If IncGrd.Checked Then
                '
                SB.Append("<table style='border-collapse: collapse' border='0' bordercolor='#000000' cellpadding='0'>")
                '
                SB.Append("<tr>")
                ' The header order must match the data cells appended for each row below: Name,
                ' Status, Type, Count, Size, Date, Path.
                SB.Append(FntTbg & "Name" & FntTdg)
                SB.Append(FntTbg & "Status" & FntTdg)
                SB.Append(FntTbg & "Type" & FntTdg)
                SB.Append(FntTbg & "Count" & FntTdg)
                SB.Append(FntTbg & "Size" & FntTdg)
                SB.Append(FntTbg & "Date" & FntTdg)
                SB.Append(FntTbg & "Path" & FntTdg)
                SB.Append("</tr>")
                '
                SB.Append("<br>")
                '
                ' ***********************************************
                For Each Struct As System.Collections.Generic.KeyValuePair(Of String, String) In XrfDic
                    ' ***********************************************
                    '
                    FilDat = ""
                    ' Size and date are reset for every row. A file that does not exist then
                    ' leaves both cells blank instead of repeating the previous row's values.
                    FilSiz = ""
                    '
                    ObjXrf = Struct.Key.Split("|"c)
                    ObjInf = Struct.Value.Split("¦"c)
                    '
                    FilNam = ObjXrf(ObjXrf.Length - 1)
                    FilSta = ObjInf(0)
                    FilXrf = ObjInf(1)
                    FilPat = ObjInf(2)
                    '
                    If System.IO.File.Exists(FilPat) Then
                        FilDat = CStr(FileDateTime(FilPat))
                        ' The size is the byte length divided by 1024, formatted with group
                        ' separators and no decimals. For example, 1,536,000 bytes gives 1500,
                        ' shown as "1,500KB".
                        FilSiz = Format((FileLen(FilPat) / 1024.0), "###,###,###") & "KB"
                    End If
                    '
                    ' ***********************************************
                    ReDim ObjSsp(1)
                    ReDim ObjSss(1)
                    '
                    ObjSsp(0) = 0
                    ObjSss(0) = "INSERT"
                    '
                    ObjSsp(1) = 2
                    ObjSss(1) = Struct.Key
                    '
                    RetXrf = AcdApp.GetSelectSetX(ObjSsp, ObjSss, "", Nothing)
                    ' ***********************************************
                    '
                    SB.Append("<tr>")
                    ' Name and path are HTML-encoded because file and folder names may contain
                    ' characters such as "&" or "<".
                    SB.Append(FntTsb & System.Net.WebUtility.HtmlEncode(FilNam) & FntTdb)
                    SB.Append(FntTsb & FilSta & FntTdb)
                    SB.Append(FntTsb & FilXrf & FntTdb)
                    ' Count and Size are right- and top-aligned by swapping the plain "<td>" in
                    ' the cell opener for one with alignment attributes.
                    SB.Append(FntTsb.Replace("<td>", "<td valign='top' align='right'>") & RetXrf.Count.ToString & FntTdb)
                    SB.Append(FntTsb.Replace("<td>", "<td valign='top' align='right'>") & FilSiz & FntTdb)
                    SB.Append(FntTsb & FilDat & FntTdb)
                    SB.Append(FntTsb & System.Net.WebUtility.HtmlEncode(FilPat) & FntTdb)
                    SB.Append("</tr>")
                    '
                    ' ***********************************************
                Next
                ' ***********************************************
                '
            End If
            '
            SB.Append("</table>")
            SB.Append("</body>")
            SB.Append("</html>")
            '
            TmpHtm = System.IO.Path.GetTempPath() & "tempfile.htm"
            '
            Using SW As New System.IO.StreamWriter(TmpHtm, False, System.Text.Encoding.Default)
                ' The writer does not append (its second argument is False), so every rebuild
                ' overwrites the same temp file. Encoding.Default is the system's default code
                ' page.
                SW.Write(SB.ToString)
                SW.Close()
            End Using
            '
            WebWin.SuspendLayout()
            ' Layout stays suspended while the browser loads the new page.
            WebWin.Navigate(TmpHtm)
            '
            Do While WebWin.IsBusy
                ' Messages are pumped until the browser finishes loading. The page is then
                ' complete before layout resumes and before the toolbar's print, save or export
                ' actions use it.
                SupGenSystem.DoEvents()
            Loop
            '
            WebWin.ResumeLayout()
            SupGenSystem.DoEvents()
            '
        Else
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Xref Information Found !!!", True)
            '
        End If
        '
    End Sub
    '
    Private Sub IncTre_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IncTre.Click
        '
        GenerateReport()
        '
    End Sub
    '
    Private Sub IncGrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IncGrd.Click
        '
        GenerateReport()
        '
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        '
        ' ***********************************************
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "FntNam", FntNam.Text)
        ' Font choices are stored under the "AppGenSet" section, while the checkboxes are stored
        ' under this report's ObjKey. Load reads the same names back with defaults.
        SupExtRegistry.RegPutValue("ToolPac", "AppGenSet", "FntSiz", FntSiz.Text)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncGrd", IncGrd.Checked)
        SupExtRegistry.RegPutValue("ToolPac", ObjKey, "IncTre", IncTre.Checked)
        ' ***********************************************
        '
        If SupExtStrings.IsValid(TmpHtm) Then
            '
            System.IO.File.Delete(TmpHtm)
            '
        End If
        '
    End Sub
    '
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' This only fires for keys pressed over child controls because Load sets KeyPreview.
        If (e.KeyCode = Keys.Escape) Then Me.Close()
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        '
        Dim ActDwg As Teigha.DatabaseServices.Database = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        '
        Using ActTrx As Teigha.DatabaseServices.Transaction = ActDwg.TransactionManager.StartTransaction()
            '
            Try
                '
                GetXrefNodes(ActDwg, String.Empty)
                '
                If TmpDic.Count > 0 Then
                    '
                    Using TmpBlt As Teigha.DatabaseServices.BlockTable = CType(ActDwg.BlockTableId.GetObject(Teigha.DatabaseServices.OpenMode.ForRead), Teigha.DatabaseServices.BlockTable)
                        '
                        For Each Struct As System.Collections.Generic.KeyValuePair(Of String, String) In TmpDic
                            '
                            Dim ObjPth As String() = Struct.Value.Split("¦"c)
                            ' Each TmpDic value is "handle¦status". The status is kept as the
                            ' first field of the final value, and the handle is only used for
                            ' lookup.
                            Dim XrfPth As String = ObjPth(1)
                            Dim XrfHnd As Long = CLng(ObjPth(0))
                            ' A top-level key is resolved by the handle recorded from the host
                            ' database. A nested key's handle came from the nested xref's own
                            ' database, so nested keys are looked up by name in the host block
                            ' table instead.
                            Dim XrfObj As Teigha.DatabaseServices.ObjectId = If(Struct.Key.Contains("|"c), TmpBlt(Struct.Key), ActDwg.GetObjectId(False, New Teigha.DatabaseServices.Handle(XrfHnd), 0))
                            '
                            Using TmpBtr As Teigha.DatabaseServices.BlockTableRecord = CType(XrfObj.GetObject(Teigha.DatabaseServices.OpenMode.ForWrite), Teigha.DatabaseServices.BlockTableRecord)
                                '
                                XrfPth = CStr(XrfPth & IIf(TmpBtr.IsFromOverlayReference, "¦Overlay", "¦Attach"))
                                XrfPth = XrfPth & "¦" & TmpBtr.PathName
                                '
                            End Using
                            '
                            XrfDic.Add(Struct.Key, XrfPth)
                            '
                        Next
                        '
                    End Using
                    '
                    TmpDic.Clear()
                    '
                End If
                '
            Catch Excp As Exception
                '
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), Excp.ToString, True)
                '
            End Try
            '
        End Using
        '
        IsInit = True
        '
        For Each FntFam As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
            '
            FntNam.Items.Add(FntFam.Name)
            '
        Next
        '
        FntNam.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "FntNam", "Arial"))
        ' The default size text fits GenerateReport's rule of taking only the first character.
        FntSiz.Text = CStr(SupExtRegistry.RegGetValue("ToolPac", "AppGenSet", "FntSiz", "2 (10 pt)"))
        '
        IncGrd.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncGrd", True))
        IncTre.Checked = CBool(SupExtRegistry.RegGetValue("ToolPac", ObjKey, "IncTre", True))
        '
        IsInit = False
        GenerateReport()
        '
        Me.KeyPreview = True
        '
    End Sub
    '
    Private Sub GetXrefNodes(ByVal DatBas As Teigha.DatabaseServices.Database, ByVal ParNod As String)
        '
        Dim DwgXrf As Teigha.DatabaseServices.XrefGraph = DatBas.GetHostDwgXrefGraph(True)
        '
        Dim XrfNdx As Int32 = 1
        Dim XrfCnt As Int32 = 0
        '
        Dim XrfHnd As String = ""
        Dim XrfSta As String = ""
        '
        Dim XrfNod As Teigha.DatabaseServices.XrefGraphNode = Nothing
        '
        For XrfCnt = XrfNdx To DwgXrf.NumNodes - 1
            '
            XrfNod = DwgXrf.GetXrefNode(XrfCnt)
            '
            If (Not XrfNod.IsNested) Then
                '
                XrfHnd = XrfNod.BlockTableRecordId.Handle.Value.ToString
                XrfSta = XrfNod.XrefStatus.ToString
                TmpDic.Add(ParNod & XrfNod.Name, XrfHnd & "¦" & XrfSta)
                '
                If (XrfNod.XrefStatus = Teigha.DatabaseServices.XrefStatus.Resolved) Then
                    ' ***********************************************
                    GetXrefNodes(XrfNod.Database, ParNod & XrfNod.Name & "|")
                    ' ***********************************************
                    '
                End If
                '
            End If
            '
        Next
        '
    End Sub
    '
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        '
        SupExtWebBrowser.SendToExcel(WebWin)
        '
    End Sub
    '
    Private Sub TbrHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrHlp.Click
        '
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
        '
    End Sub
    '
    Private Sub TbrPre_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPre.Click
        '
        WebWin.ShowPrintPreviewDialog()
        '
    End Sub
    '
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPrt.Click
        '
        WebWin.ShowPrintDialog()
        '
    End Sub
    '
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click
        '
        WebWin.ShowSaveAsDialog()
        '
    End Sub
    '
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        '
        SupExtWebBrowser.SendToWord(WebWin)
        '
    End Sub
    '
End Class
