' Builds an HTML report of the active drawing's external references and shows it in the embedded
' browser WebWin. On load, GetXrefNodes walks the xref graph recursively into TmpDic, keyed by the
' pipe-joined parent path. Each entry then gets its attach type and path from its block table
' record and is stored in XrfDic, which every report reads. GenerateReport turns XrfDic into an
' indented tree, a grid or both, writes the result to a temp file and navigates WebWin to it; the
' font dropdowns and the two check boxes rerun it. IsInit holds off rebuilds while saved settings
' are restored, and closing the form saves those settings and deletes the temp file.
#Region "Import Namespaces"
Imports System.IO
Imports System.Text

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
#End Region

Public Class XrefReport

#Region "Private Declarations"
    ''' <summary>
    ''' True only while Load fills the dropdowns and restores settings, so the SelectedIndexChanged
    ''' handlers don't rebuild the report on each assignment; it is cleared just before Load's
    ''' single explicit GenerateReport call.
    ''' </summary>
    Private IsInit As Boolean                                                           ' Init Flag
    ''' <summary>
    ''' Path of the last written report. It stays empty until GenerateReport writes one, and
    ''' FormClosing deletes the file it names.
    ''' </summary>
    Private TmpHtm As String = ""                                                       ' Temporary HTML File Name
    ''' <summary>
    ''' Filled by GetXrefNodes. The key is the parent chain joined with "|" plus the xref name, e.g.
    ''' "A|B" for B nested in A, and the value is "handle¦status". Load empties it once it has
    ''' copied the entries into XrfDic.
    ''' </summary>
    Private TmpDic As New System.Collections.Generic.SortedDictionary(Of String, String) ' Generic Dictionary - Temporary Xref
    ''' <summary>
    ''' Same keys as TmpDic, with the value "status¦Overlay or Attach¦path". GenerateReport reads it
    ''' in key order, so the tree's nesting depends on each parent sorting just ahead of its nested
    ''' keys.
    ''' </summary>
    Private XrfDic As New System.Collections.Generic.SortedDictionary(Of String, String) ' Generic Dictionary - Xref by Level
    ''' <summary>
    ''' Registry section for this dialog's check box states, also passed to ShowHelp as the help
    ''' topic.
    ''' </summary>
    Private ObjKey As String = "XrfDatRep"                                              ' Dialog Storage Key
#End Region

#Region "Dropdown Events"
    ''' <summary>
    ''' Dropdown Selected Index Changed Event Procedure - FntNam 
    ''' </summary>
    ''' <param name="sender">The object that initiated the Event</param>
    ''' <param name="e">Event Arguments</param>
    Private Sub FntNam_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FntNam.SelectedIndexChanged
        ' This fires while Load assigns FntNam.Text; the flag skips those early rebuilds.
        If Not IsInit Then
            GenerateReport()
        End If
    End Sub
    ''' <summary>
    ''' Dropdown Selected Index Changed Event Procedure - FntSiz
    ''' </summary>
    ''' <param name="sender">The object that initiated the Event</param>
    ''' <param name="e">Event Arguments</param>
    Private Sub FntSiz_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FntSiz.SelectedIndexChanged
        ' Same guard as for FntNam: a size change rebuilds the report only after Load has
        ' finished.
        If Not IsInit Then
            GenerateReport()
        End If
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Generate Report in HTML Format
    ''' </summary>
    Private Sub GenerateReport()
        ' XrfDic is empty when the drawing has no xrefs or when collection in Load threw; then
        ' only the command-line message in the Else branch is produced.
        If XrfDic.Count > 0 Then
            Dim TxtFilNam As String = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGPREFIX") & IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME"))    ' Drawing Path and Name

            ' The HTML size takes the first character of the size text, e.g. "2 (10 pt)" gives
            ' size='2', so each size entry must start with a single digit.
            Dim FntTxt As String = "<font face='" + FntNam.Text + "' size='" + FntSiz.Text.Substring(0, 1) + "'>"  ' Font Statement
            Dim EndTxt As String = "</font>"                                                                        ' End Text
            ' Header and data cell fragments wrap each value in the font tag, padded with
            ' non-breaking spaces on both sides.
            Dim BgnTHd As String = "<th>" + FntTxt + "&nbsp;"                                                       ' HTML Start TH
            Dim EndTHd As String = "&nbsp;" + EndTxt + "</th>"                                                      ' End TH
            Dim BgnTD As String = "<td>" + FntTxt + "&nbsp;"                                                        ' Start TD
            Dim EndTD As String = "&nbsp;" + EndTxt + "</td>"                                                       ' End TD

            Dim TxtStr As New StringBuilder(100000)                                                                 ' HTML Building String
            Dim HstStr As String                                                                                    ' Hierarchy String
            Dim LstLvl As Integer

            TxtStr.Append("<html><body>")
            TxtStr.Append("<title>" + TxtFilNam + "</title>")                                                                                                       ' Page Title
            TxtStr.Append(FntTxt + "<b>Xref Report</b>" + EndTxt + "<br>")
            TxtStr.Append(FntTxt + "<b>" + TxtFilNam + "</b>" + EndTxt + "<br>")                                                                                              ' File Name
            TxtStr.Append(FntTxt & Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & EndTxt + "<br>")                                                               ' Date and Time

            ' Builds nested lists. Depth is the number of "|" in the key, and each change in depth
            ' opens or closes that many <ul> tags. E.g. keys "A", "A|B", "C" emit "<li>A",
            ' "<ul><li>B", "</ul><li>C".
            If IncTre.Checked Then
                TxtStr.Append(FntTxt)
                TxtStr.Append("<ul>")
                HstStr = ""
                LstLvl = 0
                For Each SngKvp As KeyValuePair(Of String, String) In XrfDic
                    Dim TmpAry As String() = SngKvp.Key.Split("|"c)
                    Dim SngNam As String = TmpAry(TmpAry.Length - 1)
                    ' Depth is 0 for top-level xrefs, 1 for their children, and so on; LstLvl
                    ' starts at 0, so the first top-level entry needs no extra tags.
                    Dim CurLvl As Integer = CharOccurs(SngKvp.Key, "|")
                    Dim DifLvl As Int16 = CurLvl - LstLvl

                    If DifLvl = 0 Then
                        HstStr = "<li>"
                    ElseIf DifLvl > 0 Then
                        HstStr = StrDup(CurLvl - LstLvl, "<ul>") + "<li>"
                    ElseIf DifLvl < 0 Then
                        HstStr = StrDup(LstLvl - CurLvl, "</ul>") + "<li>"
                    End If

                    TxtStr.Append(HstStr + SngNam)

                    LstLvl = CurLvl
                Next
                ' The first tag closes the outer list opened before the loop; StrDup then closes
                ' each level still open at the last entry, e.g. two when the last key was "A|B|C".
                TxtStr.Append("</ul>")
                TxtStr.Append(StrDup(LstLvl, "</ul>"))
                TxtStr.Append(EndTxt)
            End If

            If IncGrd.Checked Then
                TxtStr.Append("<table style='border-collapse: collapse' border='0' bordercolor='#000000' cellpadding='0'>")                                            ' Grid Table

                TxtStr.Append("<tr>")                                                                                                                               ' Grid Header
                TxtStr.Append(BgnTHd & "Name" & EndTHd)
                TxtStr.Append(BgnTHd & "Status" & EndTHd)
                TxtStr.Append(BgnTHd & "Type" & EndTHd)
                TxtStr.Append(BgnTHd & "Count" & EndTHd)
                TxtStr.Append(BgnTHd & "Size" & EndTHd)
                TxtStr.Append(BgnTHd & "Date" & EndTHd)
                TxtStr.Append(BgnTHd & "Path" & EndTHd)
                TxtStr.Append("</tr>")
                TxtStr.Append("<br>")
                                                                                                                                                                    ' Grid Rows
                For Each SngKvp As KeyValuePair(Of String, String) In XrfDic
                    Dim FilDat As String = ""
                    Dim FilSiz As String = ""

                    ' The name column shows only the last segment of the key, so a nested xref
                    ' appears under its own name and its parents show only in the tree.
                    Dim KeyAry As String() = SngKvp.Key.Split("|"c)
                    ' ObjAry holds status, attach type and path, in the order Load built them.
                    Dim ObjAry As String() = SngKvp.Value.Split("¦"c)

                    ' Date and size stay blank when the stored path doesn't name an existing file.
                    If File.Exists(ObjAry(2)) Then
                        FilDat = CStr(FileDateTime(ObjAry(2)))
                        ' Bytes are divided by 1024 and shown with thousands grouping: a
                        ' 2,560,000-byte file shows "2,500KB".
                        FilSiz = Format(FileLen(ObjAry(2)) / 1024, "###,###,###") & "KB"
                    End If

                    ' The filter arrays pair DXF group codes with values. 0/INSERT limits the
                    ' search to block references, and 2/key to those whose block name equals the
                    ' full dictionary key.
                    Dim XrfBnr(1) As Int16                                  ' Filter Types Are To Be Included
                    Dim XrfDxf(1) As String                                 ' Filter DXF Values Are To Be Included
                    XrfBnr(0) = 0                                           ' Start Process With 0
                    XrfDxf(0) = "INSERT"                                    ' Get Inserts
                    XrfBnr(1) = 2                                           ' Continue Process With 2
                    XrfDxf(1) = SngKvp.Key                                  ' Find Insert With This Block Name

                    ' The Count column is the number of entries this list holds.
                    Dim BlkLst As List(Of Long) = AcdApp.GetSelectSetX(XrfBnr, XrfDxf, "", Nothing)       ' Build Selection List

                    TxtStr.Append("<tr>")
                    TxtStr.Append(BgnTD & KeyAry(KeyAry.Length - 1) & EndTD)                                                                                        ' Name
                    TxtStr.Append(BgnTD & ObjAry(0) & EndTD)                                                                                                        ' Status
                    TxtStr.Append(BgnTD & ObjAry(1) & EndTD)                                                                                                        ' Type
                    ' Numeric columns swap the plain <td> for a top-aligned, right-aligned cell so
                    ' the numbers line up.
                    TxtStr.Append(BgnTD.Replace("<td>", "<td valign='top' align='right'>") & BlkLst.Count.ToString & EndTD)                                         ' Count
                    TxtStr.Append(BgnTD.Replace("<td>", "<td valign='top' align='right'>") & FilSiz & EndTD)                                                        ' Size
                    TxtStr.Append(BgnTD & FilDat & EndTD)                                                                                                           ' Date
                    TxtStr.Append(BgnTD & ObjAry(2) & EndTD)                                                                                                        ' Path
                    TxtStr.Append("</tr>")
                Next
            End If

            TxtStr.Append("</table>")                                                                               ' End Table
            TxtStr.Append("</body></html>")                                                                         ' End Page

            ' Fixed file name in the temp folder, overwritten on every rebuild (append is False).
            ' It is kept in TmpHtm so FormClosing can delete it.
            TmpHtm = Path.GetTempPath + "tempfile.htm"                                                              ' Temporary HTM File
            Using StrWrt As New StreamWriter(TmpHtm, False, Encoding.Default)                                       ' Stream Writer
                StrWrt.Write(TxtStr.ToString())                                                                     ' Write HTML Content
                StrWrt.Close()                                                                                      ' Close Stream Writer
            End Using
            ' Layout is suspended while the browser loads. The DoEvents loop pumps messages until
            ' IsBusy clears, so the page is in place before layout resumes.
            WebWin.SuspendLayout()                                                                                  ' Suspend Layout
            WebWin.Navigate(TmpHtm)                                                                                 ' Navigate To TMP File
            While WebWin.IsBusy                                                                                     ' While Busy
                DoEvents()                                                                                          ' Allow System Idle
            End While                                                                                               ' Loop
            WebWin.ResumeLayout()                                                                                   ' Resume Layout
            DoEvents()                                                                                              ' Allow System Idle
        Else
            EchoString(ActEdt(), "DS> No Xref Information Found !!!", True)                                        ' Echo Message
        End If
    End Sub
#End Region

#Region "Button Events"
    ''' <summary>
    ''' Check box clicks rebuild without the IsInit guard; Load sets Checked directly, which does
    ''' not raise Click.
    ''' </summary>
    Private Sub IncTre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncTre.Click       ' Click Event Procedure - Tree
        GenerateReport()
    End Sub
    Private Sub IncGrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncGrd.Click       ' Click Event Procedure - Grid
        GenerateReport()
    End Sub
#End Region

#Region "Form Events"
    ''' <summary>
    ''' Font choices go to the shared AppGenSet section and check box states to this dialog's ObjKey
    ''' section, so the next Load restores them. The temp report is removed only when TmpHtm passes
    ''' IsValid.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("ToolPac", "AppGenSet", "FntNam", FntNam.Text)                                                  ' Save ComboBox Text Into Registry
        RegPutValue("ToolPac", "AppGenSet", "FntSiz", FntSiz.Text)                                                  ' Save ComboBox Text Into Registry
        RegPutValue("ToolPac", ObjKey, "IncGrd", IncGrd.Checked)
        RegPutValue("ToolPac", ObjKey, "IncTre", IncTre.Checked)
        If IsValid(TmpHtm) Then
            File.Delete(TmpHtm)                                                                                     ' Delete Temp File - Leave Cleanly
        End If
    End Sub

    ''' <summary>
    ''' This catches Escape even while a child control has focus, because Load turns on KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown      ' Key Down Event Procedure
        If e.KeyCode = Keys.Escape Then Close()
    End Sub


    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load       ' Form Load Event

        ' Xrefs are collected only here, once per opening; later rebuilds only reformat XrfDic.
        Dim ActDwg As Database = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database ' Active Document Database

#Region "Collect Xref Report Content"
        ' Any exception from the walk or the lookups, including a duplicate key from TmpDic.Add,
        ' is echoed to the command line and leaves XrfDic partly or wholly empty.
        Using trx = ActDwg.TransactionManager.StartTransaction
            Try
                GetXrefNodes(ActDwg, String.Empty)                                                                      ' Get Drawing Xrefs
                If TmpDic.Count > 0 Then
                    Using BlkTbl As BlockTable = ActDwg.BlockTableId.GetObject(OpenMode.ForRead)
                        For Each SngKvp As KeyValuePair(Of String, String) In TmpDic
                            Dim ObjAry As String() = SngKvp.Value.Split("¦"c)
                            Dim XrfNam As String = ObjAry(1)                                                            ' Xref Name
                            ' The handle text stored by GetXrefNodes converts implicitly to Long
                            ' and is turned back into an ObjectId in the active database.
                            Dim BlkHdl As Long = ObjAry(0)

                            Dim XrfObj As ObjectId = ActDwg.GetObjectId(False, New Handle(BlkHdl), 0)                   ' Get XRef Block ID
                            Using BlkTblRcd As BlockTableRecord = XrfObj.GetObject(OpenMode.ForWrite)
                                ' The status text gains the attach type and the record's stored
                                ' path, giving the "status¦type¦path" value that GenerateReport
                                ' splits.
                                XrfNam = XrfNam & IIf(BlkTblRcd.IsFromOverlayReference, "¦Overlay", "¦Attach")          ' Type Overlay Attach
                                XrfNam = XrfNam + "¦" & BlkTblRcd.PathName                                              ' Path
                            End Using                                                                                   ' Release Lock
                            XrfDic.Add(SngKvp.Key, XrfNam)                                                              ' Add To Import Dictionary
                        Next
                    End Using
                    ' TmpDic serves only as staging; once it is cleared, XrfDic is the only source
                    ' for reports.
                    TmpDic.Clear()
                End If
            Catch ex As System.Exception
                EchoString(ActEdt(), ex.ToString(), True)                                                               ' Echo Exception Information
            End Try
        End Using
#End Region

        Dim SngFam As FontFamily
        ' Set before filling the combo boxes so their change events don't rebuild with
        ' half-restored settings.
        IsInit = True

        For Each SngFam In FontFamily.Families
            FntNam.Items.Add(SngFam.Name)                                                                       ' Add Font to ComboBox
        Next

        ' With nothing stored, the values fall back to Arial, "2 (10 pt)" and both report sections
        ' on.
        FntNam.Text = CType(RegGetValue("ToolPac", "AppGenSet", "FntNam", "Arial"), String)                                      ' Set Default Font Name
        FntSiz.Text = CType(RegGetValue("ToolPac", "AppGenSet", "FntSiz", "2 (10 pt)"), String)                                  ' Set Default Font Size
        IncGrd.Checked = CType(RegGetValue("ToolPac", ObjKey, "IncGrd", True), Boolean)
        IncTre.Checked = CType(RegGetValue("ToolPac", ObjKey, "IncTre", True), Boolean)

        IsInit = False                                                                                          ' Clear Init Flag

        ' Runs once with the restored settings; after this, dropdown changes and check box clicks
        ' trigger each rebuild.
        GenerateReport()                                                                                        ' Generate Report In HTML
        KeyPreview = True                                                                                       ' Key Preview ON
    End Sub
#End Region

#Region "Recursive Xref Report Generator"
    ''' <summary>
    ''' Recursive Function To Collect Xrefs By Name And Type As KeyValuePair Names - Preserve Order
    ''' </summary>
    ''' <param name="DatBas">Active Drawing Database</param>
    ''' <param name="ParNod">Parent Node</param>
    Private Sub GetXrefNodes(ByVal DatBas As Database, ByVal ParNod As String)                      ' Recursive Xref Report
        ' Graph of the given database. Nodes from index 1 upward are visited, and only those not
        ' flagged nested are recorded at this level; nested ones are reached by recursing into
        ' each resolved parent's own database.
        Dim XrgGrh As XrefGraph = DatBas.GetHostDwgXrefGraph(True)
        For SngNod As Integer = 1 To XrgGrh.NumNodes - 1
            Dim XrfNod As XrefGraphNode = XrgGrh.GetXrefNode(SngNod)                                ' Get Single Node
            If XrfNod.IsNested = False Then
                Dim BlkIdnVal As String = XrfNod.BlockTableRecordId.Handle.Value.ToString           ' Block Handle Value
                Dim XreSttTyp As String = XrfNod.XrefStatus.ToString                                ' Xref Status
                ' ParNod carries the chain of parents, e.g. "A|" when called for xref A, so B
                ' inside it is stored as "A|B". A second node producing the same key makes Add
                ' throw.
                TmpDic.Add(ParNod & XrfNod.Name, BlkIdnVal & "¦" & XreSttTyp)                       ' Add To Temporary Collection
                ' Only resolved xrefs are descended into; others are listed without children.
                If XrfNod.XrefStatus = XrefStatus.Resolved Then
                    GetXrefNodes(XrfNod.Database, ParNod & XrfNod.Name & "|")                       ' Get Nested Xref
                End If
            End If
        Next
    End Sub
#End Region

#Region "Toolbar Events"
    ''' <summary>
    ''' Toolbar actions work on the page WebWin currently shows, so they reflect the latest rebuild.
    ''' </summary>
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click       ' Click Event Procedure - Export To Excel
        SendToExcel(WebWin)
    End Sub
    Private Sub TbrHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrHlp.Click       ' Click Event Procedure - Help
        ShowHelp(ActEdt(), ObjKey)
    End Sub
    Private Sub TbrPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPre.Click       ' Click Event Procedure - Preview
        WebWin.ShowPrintPreviewDialog()
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click       ' Click Event Procedure - Print
        WebWin.ShowPrintDialog()
    End Sub
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click       ' Click Event Procedure - Save
        WebWin.ShowSaveAsDialog()
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click       ' Click Event Procedure - Export To Word
        SendToWord(WebWin)
    End Sub
#End Region

End Class
