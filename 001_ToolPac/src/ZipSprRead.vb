Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Internal

Imports Teigha.DatabaseServices
Imports Teigha.Runtime

''' <summary>
''' Reads a spreadsheet package (.ODS or .XLSX, chosen by file extension) as a zip archive and
''' returns one of three things: a DataSet of plain-text tables, a formatted cell range for one
''' sheet, or a sorted list of sheet names. The constructor opens the archive once. Each public
''' method then loads the XML parts it needs, one at a time, into a single shared XmlDocument
''' through LoadXmlFile, and each load replaces the last. Because of that, the XLSX branches copy
''' shared strings, fonts, fills, borders and styles into lists before they load the next part, and
''' XlsSheetFile must run before the sheet part is loaded. Private helpers convert colours, lengths,
''' alignments, number formats and A1-style addresses into the values stored in the results.
''' </summary>
Public Class ZipSprRead
    ''' <summary>
    ''' Path of the opened file. Its upper-cased extension picks the ODS or XLSX branch in every
    ''' public method, and its name without extension becomes the DataSet name.
    ''' </summary>
    Private CurFil As String = ""
    ''' <summary>
    ''' Archive opened in the constructor and read entry by entry by LoadXmlFile. It stays open
    ''' until Dispose.
    ''' </summary>
    Private CurZip As Ionic.Zip.ZipFile = Nothing
    ''' <summary>
    ''' The one document reused for every XML part. A LoadXmlFile call overwrites it, so anything
    ''' needed from one part must be copied out before the next part is loaded.
    ''' </summary>
    Private XmlDoc As New Xml.XmlDocument
    ''' <summary>
    ''' Bound to the document's name table. The ODS branches register their prefixes here before
    ''' running XPath queries against content.xml.
    ''' </summary>
    Private XmlNsm As New Xml.XmlNamespaceManager(XmlDoc.NameTable)
    ''' <summary>
    ''' Formatting taken from one ODS automatic table-cell style. GetRangeCells keys it by style
    ''' name and copies it into each cell that uses the style. Colours are RGB() values.
    ''' </summary>
    Private Structure OdsCellStyle
        Dim BakCol As Long
        Dim BrdCol As Long
        Dim BrdWgt As Single
        Dim BrdSty As String
        Dim FntNam As String
        Dim FntSiz As Double
        Dim FntBld As Boolean
        Dim FntIta As Boolean
        Dim FntCol As Long
        Dim HorAli As String
        Dim VerAli As String
        Dim BrdLst As List(Of LinkSupport.Border)
    End Structure
    ''' <summary>
    ''' Font settings from one font element of the XLSX styles part. Its position in the font list
    ''' is the fontId that cellXfs entries refer to.
    ''' </summary>
    Private Structure XlsFont
        Dim FntNam As String
        Dim FntSiz As Double
        Dim FntBld As Boolean
        Dim FntIta As Boolean
        Dim FntCol As Long
    End Structure
    ''' <summary>
    ''' One cellXfs entry with its font, fill colour and border list already looked up. ValRec is
    ''' set only when a cell's style was actually read, so a zeroed, unstyled value can be told
    ''' apart from a real one.
    ''' </summary>
    Private Structure XlsStyle
        Dim FntSty As XlsFont
        Dim FmtNum As Integer
        Dim HorAli As String
        Dim VerAli As String
        Dim BakCol As Long
        Dim BrdLst As List(Of LinkSupport.Border)
        Dim ValRec As Boolean
    End Structure
    ''' <summary>
    ''' Releases the archive and the document. It must be called at most once, because a second call
    ''' finds CurZip already set to Nothing.
    ''' </summary>
    Public Sub Dispose()
        CurZip.Dispose()
        CurZip = Nothing
        XmlDoc = Nothing
    End Sub
    ''' <summary>
    ''' Builds one DataTable per sheet holding only cell text. The first kept row becomes the column
    ''' names, and then that row is removed. Any extension other than .ODS or .XLSX gives an empty
    ''' DataSet named after the file.
    ''' </summary>
    Public Function GetDataSet() As DataSet
        Dim ChkTab As DataTable
        Dim RowLst As Xml.XmlNodeList
        Dim ChkNod As Xml.XmlNode
        Dim RowNod As Xml.XmlNode
        Dim BaaLst As List(Of String)
        Dim EmpRow As Boolean
        Dim CelLst As Xml.XmlNodeList
        Dim CelStr As String
        Dim ValAtt As Xml.XmlAttribute
        Dim CelIdx As Integer
        Dim RowArr As Integer
        Dim RowRep As Integer
        Dim AddCol As Integer
        Dim RowNew As DataRow
        Dim RowIdx As Integer
        Dim CenIdx As Integer
        Dim HdrEmp As Boolean
        Dim ColIdx As Integer
        Dim SheLst As Xml.XmlNodeList
        Dim ShtLst As List(Of String)
        Dim SheNam As String
        Dim LstNod As Xml.XmlNodeList
        Dim WrkTab As DataTable
        Dim SubLst As Xml.XmlNodeList
        Dim SubAtt As String
        Dim SubNod As Xml.XmlNode
        Dim LodNod As Xml.XmlNode
        Dim SstAtt As Xml.XmlAttribute
        Dim SelInt As Integer
        Dim ColPos As Integer
        ' Upper-casing lets ".ods" and ".Ods" take the same branch as ".ODS".
        Dim ChkExt As String = IO.Path.GetExtension(CurFil).ToUpper
        Dim NewSet As New DataSet(IO.Path.GetFileNameWithoutExtension(CurFil))
        If ChkExt = ".ODS" Then
            LoadXmlFile("content.xml")
            XmlNsm.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0")
            XmlNsm.AddNamespace("table", "urn:oasis:names:tc:opendocument:xmlns:table:1.0")
            For Each ShtNod As Xml.XmlNode In XmlDoc.SelectNodes("/office:document-content/office:body/office:spreadsheet/table:table", XmlNsm)
                ' Each sheet becomes a table named after its table:name attribute. Rows are
                ' collected as string lists and columns are added on demand.
                ChkTab = New DataTable(ShtNod.Attributes("table:name").Value)
                RowLst = ShtNod.SelectNodes("table:table-row", XmlNsm)
                For Each ChkNod In RowLst
                    ' An absent number-rows-repeated attribute gives 0 from OdtAttToInt, and
                    ' Math.Max later turns that into a single copy of the row.
                    RowArr = OdtAttToInt(ChkNod.Attributes("table:number-rows-repeated"))
                    EmpRow = True
                    BaaLst = New List(Of String)
                    CelLst = ChkNod.SelectNodes("table:table-cell", XmlNsm)
                    For Each RowNod In CelLst
                        ' Repeated cells are expanded into copies. For example, a cell holding "x"
                        ' with number-columns-repeated="3" adds "x" three times.
                        RowRep = OdtAttToInt(RowNod.Attributes("table:number-columns-repeated"))
                        CelStr = ""
                        ValAtt = RowNod.Attributes("office:value")
                        ' For numbers and dates, office:value holds the stored value, and that is
                        ' preferred over the displayed text. Cells without it fall back to their
                        ' inner text.
                        If ValAtt Is Nothing Then
                            CelStr = IIf(String.IsNullOrEmpty(RowNod.InnerText), "", RowNod.InnerText)
                        Else
                            CelStr = ValAtt.Value
                        End If
                        For CelIdx = 1 To Math.Max(RowRep, 1)
                            BaaLst.Add(CelStr)
                        Next CelIdx
                        ' A row is kept if any of its cells has text. Blank rows are dropped,
                        ' however many times they repeat.
                        If 0 < CelStr.Length Then EmpRow = False
                    Next RowNod
                    If EmpRow = False Then
                        ' The table widens to the widest row seen so far. Rows added earlier get
                        ' DBNull in the new columns, and shorter rows fill only their leading
                        ' columns.
                        AddCol = BaaLst.Count - ChkTab.Columns.Count
                        If 0 < AddCol Then
                            For CelIdx = 1 To AddCol
                                ChkTab.Columns.Add()
                            Next CelIdx
                        End If
                        ' The same values are added once per repeat. For example,
                        ' number-rows-repeated="2" gives two identical rows.
                        For RowIdx = 1 To Math.Max(RowArr, 1)
                            RowNew = ChkTab.NewRow
                            RowNew.ItemArray = BaaLst.ToArray
                            ChkTab.Rows.Add(RowNew)
                        Next RowIdx
                    End If
                Next ChkNod
                ' Trims trailing empty columns, which repeated blank cells can create. The scan
                ' runs from the last column down to index 1 and removes columns while every row is
                ' null or empty, and it stops at the first column holding data. For example, "a",
                ' "b" followed by a blank cell repeated five times gives seven columns, and five
                ' are removed. Column 0 is never removed.
                For CenIdx = ChkTab.Columns.Count - 1 To 1 Step -1
                    HdrEmp = True
                    For ColIdx = 0 To ChkTab.Rows.Count - 1
                        If Not IsDBNull(ChkTab.Rows(ColIdx).Item(CenIdx)) AndAlso ChkTab.Rows(ColIdx).Item(CenIdx).ToString.Length > 0 Then
                            HdrEmp = False
                            Exit For
                        End If
                    Next ColIdx
                    If HdrEmp = False Then Exit For
                    ChkTab.Columns.RemoveAt(CenIdx)
                Next CenIdx
                ' Promotes the first row to headers. A non-empty value that isn't already a column
                ' name renames its column, while blanks and duplicates keep the default name. The
                ' row was added in this session, so Delete removes it from the table outright.
                If ChkTab.Rows.Count > 0 Then
                    For ColIdx = 0 To ChkTab.Columns.Count - 1
                        CelStr = ChkTab.Rows(0).Item(ColIdx).ToString
                        If CelStr.Length > 0 AndAlso Not ChkTab.Columns.Contains(CelStr) Then ChkTab.Columns(ColIdx).ColumnName = CelStr
                    Next ColIdx
                    ChkTab.Rows(0).Delete()
                End If
                NewSet.Tables.Add(ChkTab)
            Next ShtNod
        ElseIf ChkExt = ".XLSX" Then

            ' The shared string table is read first. Each si element's InnerText joins its text
            ' runs, and the position in the list is the index that t="s" cells hold. A workbook
            ' without this part loads an empty root, so the list stays empty.
            BaaLst = New List(Of String)
            LoadXmlFile("/xl/sharedStrings.xml")
            LstNod = XmlDoc.DocumentElement.GetElementsByTagName("si")
            For Each LodNod In LstNod
                BaaLst.Add(LodNod.InnerText)
            Next LodNod

            ShtLst = New List(Of String)
            ' Sheet names are copied into a list in workbook order, because the loop below reloads
            ' the shared document for every sheet.
            LoadXmlFile("/xl/workbook.xml")
            SheLst = XmlDoc.DocumentElement.GetElementsByTagName("sheet")
            For Each LodNod In SheLst
                SheNam = LodNod.Attributes("name").Value
                ShtLst.Add(SheNam)
            Next LodNod
            For Each SheNam In ShtLst
                WrkTab = New DataTable(SheNam)
                ' XlsSheetFile itself loads the workbook and relationship parts. The sheet part is
                ' loaded only after it returns the path, so this order must be kept.
                LoadXmlFile(XlsSheetFile(SheNam))
                ' Pre-creates one column per col element whose max attribute is below 1024, named
                ' from DateTimeKey joined to that max value. The header row can rename these
                ' columns later.
                SubLst = XmlDoc.DocumentElement.GetElementsByTagName("col")
                For Each LodNod In SubLst
                    SubAtt = LodNod.Attributes("max").InnerText
                    If CInt(SubAtt) < 1024 Then
                        WrkTab.Columns.Add(SupExtDateTime.DateTimeKey(Nothing) & "_" & SubAtt)
                    End If
                Next LodNod
                LstNod = XmlDoc.DocumentElement.GetElementsByTagName("row")
                For Each SubNod In LstNod
                    ' Every row element adds one DataRow, even an empty one. The row number in the
                    ' cell addresses isn't used to place rows, so row numbers the sheet skips are
                    ' closed up.
                    RowNew = WrkTab.Rows.Add()
                    For ColPos = 0 To SubNod.ChildNodes.Count - 1
                        SelInt = -1
                        LodNod = SubNod.ChildNodes(ColPos)
                        ColIdx = ColPos + 1
                        ' The column comes from the cell address when present: "C7" gives 3.
                        ' Without an r attribute, the cell's position in the row plus one is used.
                        If LodNod.Attributes("r") IsNot Nothing Then XlsRowCol(LodNod.Attributes("r").InnerText, RowIdx, ColIdx)
                        ' Columns are added until the address fits. For example, a cell in column
                        ' 5 of a three-column table adds two columns, and the columns it skipped
                        ' stay DBNull.
                        Do While WrkTab.Columns.Count < ColIdx
                            WrkTab.Columns.Add()
                        Loop
                        SstAtt = LodNod.Attributes("t")
                        If SstAtt IsNot Nothing Then
                            ' For t="s" the element text is an index into the shared strings. Any
                            ' other cell keeps the InnerText of the whole c element.
                            If SstAtt.InnerText = "s" Then
                                SelInt = CInt(LodNod.InnerText)
                            End If
                        End If
                        If SelInt > -1 Then
                            RowNew(ColIdx - 1) = BaaLst(SelInt)
                        Else
                            RowNew(ColIdx - 1) = LodNod.InnerText
                        End If
                    Next
                Next SubNod
                ' Header promotion works the same way as in the ODS branch, with the first row
                ' deleted after renaming.
                If WrkTab.Rows.Count > 0 Then
                    For ColPos = 0 To WrkTab.Columns.Count - 1
                        CelStr = WrkTab.Rows(0).Item(ColPos).ToString
                        If CelStr.Length > 0 AndAlso Not WrkTab.Columns.Contains(CelStr) Then WrkTab.Columns(ColPos).ColumnName = CelStr
                    Next
                    WrkTab.Rows(0).Delete()
                End If
                NewSet.Tables.Add(WrkTab)
            Next SheNam

        End If
        Return NewSet
    End Function
    ''' <summary>
    ''' Returns the layout of one sheet: a list of cells with text, position, spans, font, fill,
    ''' borders and an alignment code from CellAlign, plus column widths and row heights. The sheet
    ''' name is matched case-insensitively. Positions are 1-based. If no sheet matches, or the
    ''' extension is neither .ODS nor .XLSX, the lists come back empty.
    ''' </summary>
    Public Function GetRangeCells(ByVal ShtNam As String) As LinkSupport.TableData
        Dim StyDic As New Dictionary(Of String, OdsCellStyle)
        Dim RngDat As LinkSupport.TableData
        Dim StyCel As OdsCellStyle = Nothing
        Dim ColLst As New Dictionary(Of String, Double)
        Dim RowLst As New Dictionary(Of String, Double)
        Dim ColNod As Xml.XmlNode = Nothing
        Dim SubStr As String = ""
        Dim StyLst As Xml.XmlNodeList
        Dim SheLst As Xml.XmlNodeList
        Dim StyNam As String
        Dim ShcNam As String
        Dim CelPrp As Xml.XmlNode
        Dim ParPrp As Xml.XmlNode
        Dim TxtPrp As Xml.XmlNode
        Dim RowStr As String
        Dim SheNam As String
        Dim NodLst As Xml.XmlNodeList
        Dim ColLnk As Dictionary(Of Integer, String)
        Dim BadSdx As Integer
        Dim RowLod As Integer
        Dim SutNod As Xml.XmlNode
        Dim ColSty As String
        Dim RepStr As String
        Dim ColPos As Integer
        Dim RowNod As Xml.XmlNode
        Dim ChkNod As Xml.XmlNode
        Dim CovCnt As Integer
        Dim CelDat As LinkSupport.CellData
        Dim NodAtt As Xml.XmlAttribute
        Dim ItmRow As Integer
        Dim BrdArr() As LinkSupport.Border
        Dim StrPos As Integer
        Dim ItmCol As Integer
        Dim SstLst As List(Of String)
        Dim SelLst As Xml.XmlNodeList
        Dim NodGrd As Xml.XmlNode
        Dim FntLst As List(Of XlsFont)
        Dim FntNod As Xml.XmlNode
        Dim FntTmp As XlsFont
        Dim FntBlk As Integer
        Dim SubNod As Xml.XmlNode
        Dim CelByt As List(Of Long)
        Dim FilLst As Xml.XmlNodeList
        Dim FilNod As Xml.XmlNode
        Dim FilCol As Long
        Dim FilPat As String
        Dim ColAtt As Xml.XmlAttribute
        Dim TesStr As String
        Dim BrdLst As List(Of List(Of LinkSupport.Border))
        Dim BrdTmp As List(Of LinkSupport.Border)
        Dim BrdPos As Integer 'Used to read through the border definitions
        Dim BrdOne As LinkSupport.Border
        Dim BrdStr As String
        Dim XlsLst As List(Of XlsStyle)
        Dim XlsTmp As XlsStyle
        Dim XlsAcc As List(Of Integer)
        Dim ColDel As List(Of Integer)
        Dim ColMin As Integer
        Dim ColMax As Integer
        Dim ColWdt As Double
        Dim GrdAtt As Xml.XmlAttribute
        Dim ColIdx As Integer
        Dim MrgSta As List(Of String)
        Dim MrgEnd As List(Of String)
        Dim MrgLst As Xml.XmlNodeList
        Dim MrgStr As String
        Dim SplSel As List(Of String)
        Dim RowHgt As Double
        Dim HidFlg As Boolean
        Dim RowHid As Xml.XmlAttribute
        Dim StyATT As Xml.XmlAttribute
        Dim ColSpn As Integer
        Dim RowSpn As Integer
        Dim ChkStr As String
        Dim RowOld As Integer
        Dim ColOld As Integer
        Dim MrgFnd As Integer
        Dim MrgNam As String
        Dim RowSta As Integer
        Dim ColSta As Integer
        Dim RowEnd As Integer
        Dim ColEnd As Integer
        Dim SstILn As Integer
        Dim CelNod As Xml.XmlNode
        Dim MrgRow As Integer
        Dim RowCnt As Integer
        Dim ChkExt As String = IO.Path.GetExtension(CurFil).ToUpper
        ' The three lists are created before branching, so callers always receive lists rather
        ' than Nothing.
        RngDat.CelLst = New List(Of LinkSupport.CellData)
        RngDat.ColWid = New List(Of Double)
        RngDat.RowHgt = New List(Of Double)
        If ChkExt = ".ODS" Then
            LoadXmlFile("content.xml")
            XmlNsm.AddNamespace("table", "urn:oasis:names:tc:opendocument:xmlns:table:1.0")
            XmlNsm.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0")
            XmlNsm.AddNamespace("style", "urn:oasis:names:tc:opendocument:xmlns:style:1.0")
            'Start with creating the style information
            StyLst = XmlDoc.SelectNodes("/office:document-content/office:automatic-styles/style:style", XmlNsm)
            ' Collects every automatic style by name first: cell styles into StyDic, column widths
            ' into ColLst and row heights into RowLst. Later column, row and cell nodes look them
            ' up by name, and a duplicate style name would make Add throw.
            For Each StyNod As Xml.XmlNode In StyLst
                StyCel = Nothing 'Set as no cell borders
                StyNam = StyNod.Attributes("style:name").Value
                ShcNam = StyNod.Attributes("style:family").Value
                Select Case ShcNam
                    Case "table-cell"
                        ' Cell styles start with a white background and an empty border list, so
                        ' unstyled sides and fills stay white and borderless.
                        StyCel.BakCol = &HFFFFFF
                        StyCel.BrdLst = New List(Of LinkSupport.Border)
                        CelPrp = StyNod("style:table-cell-properties")
                        ParPrp = StyNod("style:paragraph-properties")
                        TxtPrp = StyNod("style:text-properties")
                        ' Borders, background and alignment are read only when
                        ' table-cell-properties exists. Otherwise VerAli stays Nothing, which
                        ' CellAlign maps to code 4.
                        If CelPrp IsNot Nothing Then
                            ' Key A is the all-sides border and T, B, L and R are single sides.
                            ' Each value other than NONE is parsed. For example, "0.06pt solid
                            ' #000000" upper-cases to "0.06PT SOLID #000000" and gives weight
                            ' 0.06, style SOLID and colour RGB(0,0,0).
                            Dim SidLst As New Dictionary(Of String, String)
                            SidLst.Add("A", "fo:border")
                            SidLst.Add("T", "fo:border-top")
                            SidLst.Add("B", "fo:border-bottom")
                            SidLst.Add("L", "fo:border-left")
                            SidLst.Add("R", "fo:border-right")
                            For Each BrdKey As KeyValuePair(Of String, String) In SidLst
                                RowStr = OdtAttString(CelPrp, BrdKey.Value, "").ToUpper
                                If RowStr.Length > 0 AndAlso Not RowStr = "NONE" Then StyCel.BrdLst.Add(OdtStr2Border(BrdKey.Key, RowStr))
                            Next BrdKey
                            StyCel.BakCol = OdtAttColor(CelPrp, "fo:background-color", &HFFFFFF)
                            StyCel.VerAli = OdtAttString(CelPrp, "style:vertical-align", "MIDDLE").ToUpper
                            StyCel.HorAli = OdtAttString(ParPrp, "fo:text-align", "LEFT").ToUpper
                        End If
                        ' Font values are read even without text properties, because OdtAttString
                        ' accepts a missing node. The defaults are Arial, 10 pt, black, not bold
                        ' and not italic.
                        StyCel.FntNam = OdtAttString(TxtPrp, "style:font-name", "Arial")
                        ' The "pt" suffix is stripped before conversion, so "12pt" gives 12.
                        StyCel.FntSiz = CDbl(OdtAttString(TxtPrp, "fo:font-size", "10pt").Replace("pt", ""))
                        StyCel.FntCol = OdtAttColor(TxtPrp, "fo:color", 0)
                        StyCel.FntBld = OdtAttString(TxtPrp, "fo:font-weight", "").ToUpper = "BOLD"
                        StyCel.FntIta = OdtAttString(TxtPrp, "fo:font-style", "").ToUpper = "ITALIC"
                        StyDic.Add(StyNam, StyCel)
                    Case "table-column"
                        ColNod = StyNod("style:table-column-properties")
                        ' The "in" suffix is removed here. OdtLenToInch then converts any cm, mm
                        ' or pt value, so "2.54cm" is stored as 1.
                        SubStr = ColNod.Attributes("style:column-width").Value.Replace("in", "")
                        ColLst.Add(StyNam, OdtLenToInch(SubStr))
                    Case "table-row"
                        ColNod = StyNod("style:table-row-properties")
                        SubStr = ColNod.Attributes("style:row-height").Value.Replace("in", "")
                        RowLst.Add(StyNam, OdtLenToInch(SubStr))
                End Select
            Next StyNod
            'Get the sheet we want
            SheLst = XmlDoc.SelectNodes("/office:document-content/office:body/office:spreadsheet/table:table", XmlNsm)
            For Each SheNod As Xml.XmlNode In SheLst
                SheNam = SheNod.Attributes("table:name").Value
                ' Only the requested sheet is processed, and the comparison ignores case.
                If SheNam.ToUpper <> ShtNam.ToUpper Then Continue For
                ' ColLnk maps each 1-based column number to that column's default cell style, and
                ' BadSdx is the running column number. A column repeated three times adds three
                ' entries and three widths. Each column's style name must be among the collected
                ' column styles, because the lookup has no fallback.
                BadSdx = 1 : ColLnk = New Dictionary(Of Integer, String)
                NodLst = SheNod.SelectNodes("table:table-column", XmlNsm)
                For Each SutNod In NodLst
                    StyNam = SutNod.Attributes("table:style-name").Value
                    ColSty = "" : If SutNod.Attributes("table:default-cell-style-name") IsNot Nothing Then ColSty = SutNod.Attributes("table:default-cell-style-name").Value
                    RepStr = OdtAttString(SutNod, "table:number-columns-repeated", "")
                    For ItmCol = 1 To Math.Max(CInt(Val(RepStr)), 1)
                        ColLnk.Add(BadSdx, ColSty)
                        RngDat.ColWid.Add(ColLst(StyNam))
                        BadSdx += 1
                    Next ItmCol
                Next SutNod
                ' RowLod is the 1-based row number. Each row element adds one height looked up by
                ' its style name. Repeated rows are not expanded, so a repeated row adds one
                ' height and one row number.
                RowLod = 1 : NodLst = SheNod.SelectNodes("table:table-row", XmlNsm)
                For Each RowNod In NodLst
                    StyNam = RowNod.Attributes("table:style-name").Value
                    RngDat.RowHgt.Add(RowLst(StyNam))
                    ' ColPos is the 1-based sheet column of the next child node, and it advances
                    ' past covered, repeated and current cells.
                    ColPos = 1
                    For Each ChkNod In RowNod
                        Select Case ChkNod.LocalName
                            Case "covered-table-cell"
                                'Merged cells from OpenOffice do not have actual contents
                                CovCnt = Math.Max(OdtAttToInt(ChkNod.Attributes("table:number-columns-repeated")), 1)
                                ' Covered cells carry no content, so only the column counter
                                ' moves. The next real cell then lands after the merged area.
                                ColPos += CovCnt
                            Case "table-cell"
                                CelDat = Nothing
                                CelDat.RowPos = RowLod : CelDat.ColPos = ColPos
                                ' Spans default to 1 when the attribute is absent, because
                                ' OdtAttToInt returns 0.
                                CelDat.ColSpn = Math.Max(OdtAttToInt(ChkNod.Attributes("table:number-columns-spanned")), 1)
                                CelDat.RowSpn = Math.Max(OdtAttToInt(ChkNod.Attributes("table:number-rows-spanned")), 1)
                                SubStr = ""
                                ' Paragraphs with text are joined with "\P". For example, two
                                ' paragraphs "A" and "B" give "A\PB". A single child uses its
                                ' text, and an empty cell falls back to office:value.
                                If ChkNod.ChildNodes.Count > 1 Then
                                    For Each NodCel As Xml.XmlNode In ChkNod
                                        If NodCel.InnerText.Length > 0 Then
                                            SubStr &= IIf(SubStr.Length > 0, "\P", "") : SubStr += NodCel.InnerText
                                        End If
                                    Next NodCel
                                Else
                                    If Not String.IsNullOrEmpty(ChkNod.InnerText) Then
                                        SubStr = ChkNod.InnerText
                                    Else
                                        NodAtt = ChkNod.Attributes("office:value")
                                        If NodAtt IsNot Nothing Then
                                            SubStr = NodAtt.Value
                                        End If
                                    End If
                                End If
                                CelDat.TxtStr = SubStr
                                ' A cell without its own style uses its column's default cell
                                ' style. If neither exists in StyDic, the defaults below apply.
                                StyNam = OdtAttString(ChkNod, "table:style-name", "")
                                If StyNam.Length = 0 AndAlso ColLnk.ContainsKey(ColPos) Then StyNam = ColLnk(ColPos)
                                If StyDic.ContainsKey(StyNam) Then
                                    StyCel = StyDic(StyNam)
                                    CelDat.FntNam = StyCel.FntNam
                                    CelDat.FntBld = StyCel.FntBld
                                    CelDat.FntIta = StyCel.FntIta
                                    CelDat.FntSiz = StyCel.FntSiz
                                    CelDat.FntCol = StyCel.FntCol
                                    CelDat.FilCol = StyCel.BakCol
                                    CelDat.BrdCol = StyCel.BrdLst
                                    CelDat.TxtAli = CellAlign(StyCel.VerAli, StyCel.HorAli)
                                Else
                                    ' Defaults for unstyled cells: Arial, 10 pt, white fill and
                                    ' middle-left alignment. The font colour stays 0 and the
                                    ' border list stays Nothing.
                                    CelDat.FntNam = "Arial" : CelDat.FntSiz = 10 : CelDat.FilCol = &HFFFFFF : CelDat.TxtAli = 4
                                End If
                                RngDat.CelLst.Add(CelDat)
                                ' Repeats from 1 to 98 with borders add a copy of the cell, text
                                ' included, for each extra repeat. For example, three repeats of a
                                ' one-column cell at column 2 add cells at 2, 3 and 4. Without
                                ' borders, or from 99 repeats up, only ColPos advances.
                                ItmRow = OdtAttToInt(ChkNod.Attributes("table:number-columns-repeated"))
                                If 0 < ItmRow AndAlso ItmRow < 99 Then
                                    If CelDat.BrdCol IsNot Nothing Then
                                        BrdArr = CelDat.BrdCol.ToArray
                                        For StrPos = 1 To ItmRow - 1
                                            CelDat.ColPos += CelDat.ColSpn : RngDat.CelLst.Add(CelDat)
                                            ColPos += CelDat.ColSpn
                                        Next StrPos
                                    Else ' There are no borders on the cell, so skip the repeat
                                        ItmCol = 0 ' Horrible bodge because End If seems to fail here
                                        ColPos += (ItmRow - 1) * CelDat.ColSpn
                                    End If
                                ElseIf 99 <= ItmRow Then
                                    ColPos += (ItmRow - 1) * CelDat.ColSpn
                                End If
                                ' Echoes each cell's row, column and text to the editor only while
                                ' a debugger is attached.
                                If Debugger.IsAttached Then
                                    Dim ed As Editor = SupExtEditor.ActEdt()
                                    Call SupExtEditor.EchoString(ed, "R:" & RowLod.ToString & "  C:" & ColPos.ToString & "  S:" & CelDat.TxtStr, True)
                                End If
                                ' Moves past this cell. Columns a cell spans are stepped over by
                                ' the covered-table-cell nodes that follow it.
                                ColPos = ColPos + 1
                        End Select
                    Next ChkNod
                    RowLod = RowLod + 1
                Next RowNod
            Next SheNod
        ElseIf ChkExt = ".XLSX" Then

            ' Shared strings are copied to a list by index before the styles part replaces the
            ' document.
            SstLst = New List(Of String)
            LoadXmlFile("/xl/sharedStrings.xml")
            SelLst = XmlDoc.DocumentElement.GetElementsByTagName("si")
            For Each NodGrd In SelLst : SstLst.Add(NodGrd.InnerText) : Next NodGrd

            ' Each font element is read in document order, and its list position serves as the
            ' fontId. Child elements set bold, italic, colour, name and size, and any that are
            ' missing stay zero or empty.
            FntLst = New List(Of XlsFont)
            'First get the style definitions
            'These definitions seem to be standard so we'll have to figure them out once
            'and then expand to the extras as needed
            LoadXmlFile("/xl/styles.xml")
            'Next carry out the for loops of doom for font, fills, borders and xfs
            SelLst = XmlDoc.DocumentElement.GetElementsByTagName("font")
            For Each FntNod In SelLst
                FntTmp = Nothing
                For FntBlk = 0 To FntNod.ChildNodes.Count - 1
                    SubNod = FntNod.ChildNodes(FntBlk)
                    Select Case SubNod.LocalName
                        Case "b"
                            FntTmp.FntBld = True
                        Case "i"
                            FntTmp.FntIta = True
                        Case "color"
                            If SubNod.Attributes("rgb") IsNot Nothing Then
                                FntTmp.FntCol = XlsColor(SubNod.Attributes("rgb").InnerText)
                            End If
                        Case "name"
                            FntTmp.FntNam = SubNod.Attributes("val").InnerText
                        Case "sz"
                            ' The size attribute is converted implicitly from text, so "11" gives
                            ' 11.
                            FntTmp.FntSiz = SubNod.Attributes("val").InnerText
                    End Select
                Next FntBlk
                FntLst.Add(FntTmp)
            Next
            ' Fill colours are read in fillId order. The default is white, a gray125 pattern gives
            ' RGB(191,191,191), and a solid fill takes its fgColor. Any other pattern stays white.
            CelByt = New List(Of Long)
            FilLst = XmlDoc.DocumentElement.GetElementsByTagName("fill")
            For Each FilNod In FilLst
                FilCol = &HFFFFFF
                ' The first child of a fill is taken to be its pattern element, and it must carry
                ' a patternType attribute.
                SubNod = FilNod.FirstChild
                FilPat = SubNod.Attributes("patternType").InnerText
                Select Case FilPat
                    Case "gray125"
                        FilCol = RGB(191, 191, 191)
                    Case "solid"
                        For FntBlk = 0 To SubNod.ChildNodes.Count - 1
                            SutNod = SubNod.ChildNodes(FntBlk)
                            If SutNod.LocalName = "fgColor" Then
                                ColAtt = SutNod.Attributes("rgb")
                                If ColAtt IsNot Nothing Then
                                    FilCol = XlsColor(SutNod.Attributes("rgb").InnerText)
                                End If
                                ' The indexed attribute is checked after rgb, so if a fgColor has
                                ' both, the indexed colour wins.
                                ColAtt = SutNod.Attributes("indexed")
                                If ColAtt IsNot Nothing Then
                                    TesStr = SutNod.Attributes("indexed").InnerText : FilCol = XlsColor(TesStr)
                                End If
                            End If
                        Next FntBlk
                End Select
                CelByt.Add(FilCol)
            Next FilNod
            ' Builds one border list per border element in borderId order. Only side elements that
            ' have children become entries. Each entry's type is the upper-cased first letter of
            ' the side name, so "left" gives "L".
            BrdLst = New List(Of List(Of LinkSupport.Border))
            SelLst = XmlDoc.DocumentElement.GetElementsByTagName("border")
            For Each BrdNod As Xml.XmlNode In SelLst
                BrdTmp = New List(Of LinkSupport.Border)
                For BrdPos = 0 To BrdNod.ChildNodes.Count - 1
                    SubNod = BrdNod.ChildNodes(BrdPos)
                    If SubNod.ChildNodes.Count > 0 Then
                        BrdOne = Nothing
                        BrdStr = SubNod.Attributes("style").InnerText
                        BrdOne.BrdTyp = SubNod.LocalName.Substring(0, 1).ToUpper
                        ' Thin sets weight 0.12 and medium sets 0.18. Any other style leaves the
                        ' weight at 0.
                        Select Case BrdStr
                            Case "thin" : BrdOne.BrdWgt = 0.12
                            Case "medium" : BrdOne.BrdWgt = 0.18
                        End Select
                        BrdTmp.Add(BrdOne)
                    End If
                Next BrdPos
                BrdLst.Add(BrdTmp)
            Next BrdNod
            '
            'Build the xf list in one go for maximum efficiency.
            'As they are part of sub-lists now calculated, we can use positions to extract relevant information
            '
            XlsLst = New List(Of XlsStyle)
            ' Only xf entries under cellXfs are kept, so a list position equals the s attribute of
            ' the cells that use it. The id attributes are converted implicitly to list indexes
            ' and must be within the font, border and fill lists.
            SelLst = XmlDoc.DocumentElement.GetElementsByTagName("xf")
            For Each SubNod In SelLst
                If SubNod.ParentNode.LocalName = "cellXfs" Then
                    XlsTmp = Nothing
                    XlsTmp.HorAli = "" : XlsTmp.VerAli = ""
                    XlsTmp.FntSty = FntLst(SubNod.Attributes("fontId").InnerText)
                    XlsTmp.BrdLst = BrdLst(SubNod.Attributes("borderId").InnerText)
                    XlsTmp.BakCol = CelByt(SubNod.Attributes("fillId").InnerText)
                    XlsTmp.FmtNum = SubNod.Attributes("numFmtId").InnerText ' Number format id
                    ' The first child is read as alignment. Without horizontal or vertical
                    ' attributes, both stay empty, and a cell then gets an alignment chosen by its
                    ' value.
                    SutNod = SubNod.FirstChild ' look for alignment info
                    If SutNod IsNot Nothing Then
                        If SutNod.Attributes("horizontal") IsNot Nothing Then XlsTmp.HorAli = SutNod.Attributes("horizontal").InnerText
                        If SutNod.Attributes("vertical") IsNot Nothing Then XlsTmp.VerAli = SutNod.Attributes("vertical").InnerText
                    End If
                    XlsLst.Add(XlsTmp)
                End If
            Next SubNod
            '
            XlsAcc = New List(Of Integer)
            ' ColDel collects hidden columns, whose cells are dropped. XlsAcc holds, for each
            ' column, the last row already covered by a cell given borders.
            ColDel = New List(Of Integer)
            LoadXmlFile(XlsSheetFile(ShtNam))
            SelLst = XmlDoc.DocumentElement.GetElementsByTagName("col")
            For Each NodGrd In SelLst
                ' Each col element covers columns min to max. For example, min 2, max 4 and width
                ' 24 set widths 2 to 4 to 2. Columns named by no col element keep width 0 when the
                ' list is padded.
                ColMin = NodGrd.Attributes("min").InnerText
                ColMax = NodGrd.Attributes("max").InnerText
                ColWdt = NodGrd.Attributes("width").InnerText
                GrdAtt = NodGrd.Attributes("hidden")
                For ColIdx = ColMin To ColMax
                    Do While RngDat.ColWid.Count < ColIdx
                        RngDat.ColWid.Add(0)
                    Loop
                    If XlsAcc.Count < ColIdx Then XlsAcc.Add(0)
                    RngDat.ColWid(ColIdx - 1) = ColWdt / 12
                    If GrdAtt IsNot Nothing Then
                        ' Hidden columns get width 0 and are recorded so that their cells are
                        ' skipped below.
                        ColDel.Add(ColIdx) : RngDat.ColWid(ColIdx - 1) = 0
                    Else
                        RngDat.ColWid(ColIdx - 1) = ColWdt / 12
                    End If
                Next ColIdx
            Next NodGrd
            MrgSta = New List(Of String)
            MrgEnd = New List(Of String)
            MrgLst = XmlDoc.DocumentElement.GetElementsByTagName("mergeCell")
            For Each MrgNod As Xml.XmlNode In MrgLst
                MrgStr = MrgNod.Attributes("ref").InnerText
                ' Merge references are split into parallel start and end lists. For example,
                ' "B2:D3" stores "B2" and "D3" at the same index.
                SplSel = New List(Of String)(MrgStr.Split(":"c))
                MrgSta.Add(SplSel(0))
                MrgEnd.Add(SplSel(1))
            Next MrgNod
            ' Every row element adds exactly one height, and hidden rows add 0, so later row
            ' indexes stay aligned. A visible row's ht is in points divided by 72, and a missing
            ' ht gives 1/72.
            RowHgt = 1
            SelLst = XmlDoc.DocumentElement.GetElementsByTagName("row")
            For Each RowNod In SelLst
                HidFlg = False
                RowHid = RowNod.Attributes("hidden")
                If RowHid IsNot Nothing Then
                    If RowHid.InnerText = "1" Then HidFlg = True
                End If
                If Not HidFlg Then
                    NodAtt = RowNod.Attributes("ht")
                    If NodAtt IsNot Nothing Then RowHgt = CDbl(NodAtt.InnerText) Else RowHgt = 1
                    RngDat.RowHgt.Add(RowHgt / 72)
                    ' ColPos here is the child index within the row element, not the sheet column.
                    ColPos = 0
                    Do While ColPos < RowNod.ChildNodes.Count
                        XlsTmp = Nothing
                        SutNod = RowNod.ChildNodes(ColPos)
                        ColAtt = SutNod.Attributes("t") : StyATT = SutNod.Attributes("s")
                        ' A missing s attribute leaves XlsTmp zeroed with ValRec False. Such a
                        ' cell gets text and position but no font, fill, alignment or borders.
                        If StyATT IsNot Nothing Then
                            XlsTmp = XlsLst(StyATT.InnerText) 'Style Index
                            XlsTmp.ValRec = True
                        End If
                        RowSpn = 1 : ColSpn = 1
                        ' Every cell here must have an r attribute. The sheet's own row and column
                        ' numbers are used, so hidden rows don't shift later cells.
                        ChkStr = SutNod.Attributes("r").InnerText  ' Cell Address
                        XlsRowCol(ChkStr, RowOld, ColOld)
                        ' Only the top-left cell of a merge matches. For example, a merge from B2
                        ' to D3 gives RowSpn 2 and ColSpn 3.
                        If MrgSta.Contains(ChkStr) Then
                            MrgFnd = MrgSta.IndexOf(ChkStr)
                            MrgNam = MrgEnd(MrgFnd)
                            XlsRowCol(ChkStr, RowSta, ColSta)
                            XlsRowCol(MrgNam, RowEnd, ColEnd)
                            RowSpn = RowEnd - RowSta + 1 : ColSpn = ColEnd - ColSta + 1
                        End If
                        If Not ColDel.Contains(ColOld) Then
                            CelDat = Nothing
                            CelDat.RowPos = RowOld : CelDat.ColPos = ColOld : CelDat.ColSpn = ColSpn : CelDat.RowSpn = RowSpn
                            SstILn = -1
                            ' A shared-string index takes its text from the list. Otherwise the v
                            ' child's text, when present, replaces the whole-element text, so
                            ' formula text in an f child is not mixed in. Inline strings have no v
                            ' child and keep their InnerText.
                            If ColAtt IsNot Nothing AndAlso ColAtt.InnerText = "s" Then SstILn = CInt(SutNod.InnerText)
                            If SstILn > -1 Then
                                CelDat.TxtStr = SstLst(SstILn)
                            Else
                                CelDat.TxtStr = SutNod.InnerText
                                For SstILn = 0 To SutNod.ChildNodes.Count - 1
                                    CelNod = SutNod.ChildNodes(SstILn)
                                    If CelNod.LocalName = "v" Then
                                        CelDat.TxtStr = CelNod.InnerText
                                    End If
                                Next SstILn
                            End If
                            ' MrgRow is the last sheet row this cell covers. A cell spanning rows
                            ' 4 to 6 gives 6.
                            MrgRow = CelDat.RowPos + CelDat.RowSpn - 1
                            If XlsTmp.ValRec Then
                                CelDat.FilCol = XlsTmp.BakCol
                                CelDat.FntNam = XlsTmp.FntSty.FntNam : CelDat.FntSiz = XlsTmp.FntSty.FntSiz
                                CelDat.FntCol = XlsTmp.FntSty.FntCol : CelDat.FntBld = XlsTmp.FntSty.FntBld : CelDat.FntIta = XlsTmp.FntSty.FntIta
                                ' With no alignment in its style, a numeric cell gets middle-right
                                ' (6) and text gets middle-left (4).
                                If XlsTmp.VerAli = "" And XlsTmp.HorAli = "" Then
                                    CelDat.TxtAli = IIf(IsNumeric(CelDat.TxtStr), 6, 4)
                                Else
                                    CelDat.TxtAli = CellAlign(XlsTmp.VerAli, XlsTmp.HorAli)
                                End If
                                ' Only cells with a number format id above 0 and non-empty text
                                ' are reformatted. XlsFormat leaves non-numeric text unchanged.
                                If 0 < XlsTmp.FmtNum AndAlso CelDat.TxtStr.Length > 0 Then
                                    CelDat.TxtStr = XlsFormat(CelDat.TxtStr, XlsTmp.FmtNum)
                                End If
                                ' XlsAcc is padded so the cell's column has a slot. Borders are
                                ' attached only when the cell reaches below the last row already
                                ' covered in that column. For example, after A1:A3 gets borders, a
                                ' later A2 cell would get none.
                                Do While XlsAcc.Count < CelDat.ColPos
                                    XlsAcc.Add(0)
                                Loop
                                If MrgRow > XlsAcc(CelDat.ColPos - 1) Then
                                    XlsAcc(CelDat.ColPos - 1) = MrgRow : CelDat.BrdCol = XlsTmp.BrdLst
                                End If
                            End If
                            If Debugger.IsAttached Then
                                Dim ed As Editor = SupExtEditor.ActEdt()
                                Call SupExtEditor.EchoString(ed, "R:" & RowCnt.ToString & "  C:" & ColPos.ToString & "  S:" & CelDat.TxtStr, True)
                            End If
                            RngDat.CelLst.Add(CelDat)
                        End If
                        ' ColEnd is the first column after this cell. Following children inside a
                        ' merged span are skipped. For example, B2 with ColSpn 3 gives ColEnd 5,
                        ' so C2 and D2 are passed over and E2 is processed.
                        ColEnd = ColOld + ColSpn
                        ColPos += 1
                        Do While ColSpn > 1 AndAlso ColPos < RowNod.ChildNodes.Count
                            XlsRowCol(RowNod.ChildNodes(ColPos).Attributes("r").InnerText, RowSta, ColSta)
                            If ColSta >= ColEnd Then Exit Do
                            ColPos += 1
                        Loop
                    Loop
                Else
                    RngDat.RowHgt.Add(0)
                End If
                ' RowCnt counts every row element, hidden ones included, and is used only in the
                ' debug echo.
                RowCnt = RowCnt + 1
            Next
        End If
        Return RngDat
    End Function
    ''' <summary>
    ''' Returns sheet names from the ODS content part or the XLSX workbook part. Any other extension
    ''' gives an empty list.
    ''' </summary>
    Public Function GetRangeList() As List(Of String)
        Dim ChkNod As Xml.XmlNode
        Dim ChkLst As Xml.XmlNodeList
        Dim SheNod As Xml.XmlNode
        Dim SheAtt As String
        Dim SheLst As New List(Of String)
        Dim ChkExt As String = IO.Path.GetExtension(CurFil).ToUpper
        If ChkExt = ".ODS" Then
            LoadXmlFile("content.xml")
            XmlNsm.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0")
            XmlNsm.AddNamespace("table", "urn:oasis:names:tc:opendocument:xmlns:table:1.0")
            For Each ChkNod In XmlDoc.SelectNodes("/office:document-content/office:body/office:spreadsheet/table:table", XmlNsm)
                SheAtt = ChkNod.Attributes("table:name").Value
                SheLst.Add(SheAtt)
            Next ChkNod
        ElseIf ChkExt = ".XLSX" Then
            LoadXmlFile("/xl/workbook.xml")
            ChkLst = XmlDoc.DocumentElement.GetElementsByTagName("sheet")
            For Each SheNod In ChkLst
                SheAtt = SheNod.Attributes("name").Value
                SheLst.Add(SheAtt)
            Next SheNod
        End If
        ' Names are sorted alphabetically, so the order is not the order of the sheets in the
        ' workbook.
        SheLst.Sort()
        Return SheLst
    End Function
    Public Sub New(ByVal FilNam As String)
        ' With no resolver, loading a part never fetches external DTDs or entities it refers to.
        XmlDoc.XmlResolver = Nothing
        ' The file must exist and be a readable zip archive, or ZipFile.Read throws before any
        ' method can be used.
        CurFil = FilNam : CurZip = Ionic.Zip.ZipFile.Read(FilNam)
    End Sub
    ''' <summary>
    ''' Replaces the shared document with one archive entry, found by the name callers pass. ODS
    ''' uses "content.xml" and XLSX uses paths starting with "/xl/".
    ''' </summary>
    Private Sub LoadXmlFile(ByVal SubFil As String)
        Dim ChnStr As IO.Stream
        Dim ZipFil As Ionic.Zip.ZipEntry = CurZip.Item(SubFil)
        ' A missing entry loads an empty root element. Tag searches then return empty lists
        ' instead of failing, and the caller simply finds nothing.
        If ZipFil Is Nothing Then XmlDoc.LoadXml("<root/>") : Exit Sub
        ' The entry is extracted into memory and rewound to the start before parsing. Without
        ' Seek, Load would read from the end of the stream.
        ChnStr = New IO.MemoryStream : ZipFil.Extract(ChnStr) : ChnStr.Seek(0, IO.SeekOrigin.Begin) : XmlDoc.Load(ChnStr)
    End Sub
    ''' <summary>
    ''' Maps a vertical and horizontal pair to a code from 1 to 9 on a 3×3 grid: rows top, middle
    ''' and bottom, columns left, centre and right. For example, BOTTOM with END gives 9. ODS START
    ''' and END match LEFT and RIGHT. An unknown vertical value, or a known vertical with an unknown
    ''' horizontal value, keeps 4.
    ''' </summary>
    Private Function CellAlign(ByVal VerStr As String, ByVal HorStr As String) As Integer
        Dim CelAli As Integer = 4 ' Middle left as default value
        ' A Nothing vertical value becomes "" and falls through with code 4, so HorStr is never
        ' upper-cased in that case.
        Select Case If(VerStr, "").ToUpper
            Case "TOP"
                Select Case HorStr.ToUpper
                    Case "LEFT", "START" : CelAli = 1
                    Case "CENTER" : CelAli = 2
                    Case "RIGHT", "END" : CelAli = 3
                End Select
            Case "MIDDLE", "CENTER", "AUTOMATIC"
                Select Case HorStr.ToUpper
                    Case "LEFT", "START" : CelAli = 4 : Exit Select
                    Case "CENTER" : CelAli = 5 : Exit Select
                    Case "RIGHT", "END" : CelAli = 6 : Exit Select
                End Select
            Case "BOTTOM"
                Select Case HorStr.ToUpper
                    Case "LEFT", "START" : CelAli = 7
                    Case "CENTER" : CelAli = 8
                    Case "RIGHT", "END" : CelAli = 9
                End Select
        End Select
        Return CelAli
    End Function
    ''' <summary>
    ''' Converts an attribute's text to Int32, so "3" gives 3. For a Nothing argument the function
    ''' ends without Return and yields 0, which callers raise to 1 with Math.Max where a count is
    ''' needed.
    ''' </summary>
    Private Function OdtAttToInt(ByVal ChkObj As Object) As Integer
        If ChkObj IsNot Nothing Then
            Return System.Convert.ToInt32(ChkObj.Value)
        End If
    End Function
    ''' <summary>
    ''' Parses an ODS border value of the form width, style and colour separated by single spaces.
    ''' For example, "0.06PT SOLID #000000" gives weight 0.06, style SOLID and colour 0. The value
    ''' must have at least three space-separated parts.
    ''' </summary>
    Private Function OdtStr2Border(ByVal BrdTyp As String, ByVal PrcStr As String) As LinkSupport.Border
        Dim BrdStr As List(Of String)
        BrdStr = New List(Of String)(PrcStr.Split(" "c))
        Dim RetVal As New LinkSupport.Border With
            {.BrdTyp = BrdTyp,
             .BrdWgt = Val(BrdStr(0).Replace("PT", "")),
             .BrdSty = BrdStr(1).ToUpper,
             .BrdCol = OdtHex2Value(BrdStr(2).Replace("#", ""))}
        Return RetVal
    End Function
    ''' <summary>
    ''' Returns DefVal when the node or attribute is missing, or when the value doesn't start with
    ''' "#", as with "transparent". For "#FF0000" it returns RGB(255,0,0), which is 255 because RGB
    ''' puts red in the low byte.
    ''' </summary>
    Private Function OdtAttColor(ByVal ChkNod As Xml.XmlNode, ByVal KeyNam As String, ByVal DefVal As Long) As Long
        Dim OutCol As String
        Dim RetVal As Long
        If ChkNod IsNot Nothing Then
            Dim ChkAtt As Xml.XmlAttribute = ChkNod.Attributes.Item(KeyNam)
            If ChkAtt IsNot Nothing Then
                RetVal = DefVal
                OutCol = System.Convert.ToString(ChkAtt.Value)
                If OutCol.StartsWith("#") Then
                    RetVal = OdtHex2Value(OutCol.Substring(1).ToUpper)
                End If
                Return RetVal
            Else
                Return DefVal
            End If
        Else
            Return DefVal
        End If
    End Function
    ''' <summary>
    ''' Lets callers pass property nodes that may be Nothing. A missing node or attribute gives
    ''' DefVal, and otherwise the attribute text is returned unchanged.
    ''' </summary>
    Private Function OdtAttString(ByVal ChkNod As Xml.XmlNode, ByVal KeyNam As String, ByVal DefVal As String) As String
        Dim RetVal As String
        If ChkNod IsNot Nothing Then
            Dim ChkAtt As Xml.XmlAttribute = ChkNod.Attributes.Item(KeyNam)
            If ChkAtt IsNot Nothing Then
                RetVal = System.Convert.ToString(ChkAtt.Value)
                Return RetVal
            Else
                Return DefVal
            End If
        Else
            Return DefVal
        End If
    End Function
    ''' <summary>
    ''' Reads six hex digits as RRGGBB. For example, "336699" gives RGB(&amp;H33,&amp;H66,&amp;H99).
    ''' Any other length returns white.
    ''' </summary>
    Private Function OdtHex2Value(ByVal StrVal As String) As Long
        Dim RetVal As Long = 0
        If StrVal.Length = 6 Then
            Dim TxtVal As String = StrVal.ToUpper
            Dim RedVal As Integer = CInt("&H" & TxtVal.Substring(0, 2))
            Dim GrnVal As Integer = CInt("&H" & TxtVal.Substring(2, 2))
            Dim BluVal As Integer = CInt("&H" & TxtVal.Substring(4, 2))
            RetVal = RGB(RedVal, GrnVal, BluVal)
        Else
            Return &HFFFFFF 'White
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Val reads the leading number and stops at the unit. So "2.54cm" gives 1, "25.4mm" gives 1
    ''' and "72pt" gives 1, while a bare number is taken as inches.
    ''' </summary>
    Private Function OdtLenToInch(ByVal LenStr As String) As Double
        Dim LenVal As Double = Val(LenStr)
        If LenStr.EndsWith("cm") Then Return LenVal / 2.54
        If LenStr.EndsWith("mm") Then Return LenVal / 25.4
        If LenStr.EndsWith("pt") Then Return LenVal / 72
        Return LenVal
    End Function
    ''' <summary>
    ''' Finds a sheet's part path. It gets the sheet's relationship id (any attribute with local
    ''' name id) from the workbook and looks up that id's Target in the workbook relationships. As a
    ''' side effect it leaves one of those parts in the shared document.
    ''' </summary>
    Private Function XlsSheetFile(ByVal ShtNam As String) As String
        Dim RelId As String = ""
        Dim TgtStr As String
        LoadXmlFile("/xl/workbook.xml")
        For Each SheNod As Xml.XmlNode In XmlDoc.DocumentElement.GetElementsByTagName("sheet")
            If String.Equals(SheNod.Attributes("name").Value, ShtNam, StringComparison.OrdinalIgnoreCase) Then
                For Each SheAtt As Xml.XmlAttribute In SheNod.Attributes
                    If SheAtt.LocalName = "id" Then RelId = SheAtt.Value
                Next SheAtt
            End If
        Next SheNod
        ' With no matching sheet or id, a path built from the sheet name is returned instead.
        If RelId.Length = 0 Then Return "\xl\worksheets\" & ShtNam & ".xml"
        LoadXmlFile("/xl/_rels/workbook.xml.rels")
        For Each RelNod As Xml.XmlNode In XmlDoc.DocumentElement.GetElementsByTagName("Relationship")
            If RelNod.Attributes("Id").Value = RelId Then
                TgtStr = RelNod.Attributes("Target").Value
                ' Absolute targets are used as they are, and relative ones are placed under /xl/.
                ' For example, "worksheets/sheet2.xml" becomes "/xl/worksheets/sheet2.xml".
                If TgtStr.StartsWith("/") Then Return TgtStr
                Return "/xl/" & TgtStr
            End If
        Next RelNod
        Return "\xl\worksheets\" & ShtNam & ".xml"
    End Function
    ''' <summary>
    ''' Converts an XLSX colour to an RGB() value. An eight-digit value is read as ARGB with alpha
    ''' ignored, so "FF336699" gives RGB(&amp;H33,&amp;H66,&amp;H99). A one- or two-character value
    ''' is an index, looked up in a fixed table of eight-digit strings and converted the same way.
    ''' Any other length gives white.
    ''' </summary>
    Private Function XlsColor(ByVal StrVal As String) As Long
        Dim RedVal, GrnVal, BluVal As Integer
        Dim RetVal As Long
        Dim CeqStr As String
        Dim StrInt As Integer
        Select Case StrVal.Length
            Case 1, 2
                If StrVal = "64" Then Exit Select ' Automatic text colour, left as black
                CeqStr = ""
                Select Case StrVal
                    Case "0" : CeqStr = "00000000" : Case "1" : CeqStr = "00FFFFFF" : Case "2" : CeqStr = "00FF0000" : Case "3" : CeqStr = "0000FF00" : Case "4" : CeqStr = "000000FF" : Case "5" : CeqStr = "00FFFF00" : Case "6" : CeqStr = "00FF00FF"
                    Case "7" : CeqStr = "0000FFFF" : Case "8" : CeqStr = "00000000" : Case "9" : CeqStr = "00FFFFFF" : Case "10" : CeqStr = "00FF0000" : Case "11" : CeqStr = "0000FF00" : Case "12" : CeqStr = "000000FF" : Case "13" : CeqStr = "00FFFF00"
                    Case "14" : CeqStr = "00FF00FF" : Case "15" : CeqStr = "0000FFFF" : Case "16" : CeqStr = "00800000" : Case "17" : CeqStr = "00008000" : Case "18" : CeqStr = "00000080" : Case "19" : CeqStr = "00808000" : Case "20" : CeqStr = "00800080"
                    Case "21" : CeqStr = "00008080" : Case "22" : CeqStr = "00C0C0C0" : Case "23" : CeqStr = "00808080" : Case "24" : CeqStr = "009999FF" : Case "25" : CeqStr = "00993366" : Case "26" : CeqStr = "00FFFFCC" : Case "27" : CeqStr = "00CCFFFF"
                    Case "28" : CeqStr = "00660066" : Case "29" : CeqStr = "00FF8080" : Case "30" : CeqStr = "000066CC" : Case "31" : CeqStr = "00CCCCFF" : Case "32" : CeqStr = "00000080" : Case "33" : CeqStr = "00FF00FF" : Case "34" : CeqStr = "00FFFF00"
                    Case "35" : CeqStr = "0000FFFF" : Case "36" : CeqStr = "00800080" : Case "37" : CeqStr = "00800000" : Case "38" : CeqStr = "00008080" : Case "39" : CeqStr = "000000FF" : Case "40" : CeqStr = "0000CCFF" : Case "41" : CeqStr = "00CCFFFF"
                    Case "42" : CeqStr = "00CCFFCC" : Case "43" : CeqStr = "00FFFF99" : Case "44" : CeqStr = "0099CCFF" : Case "45" : CeqStr = "00FF99CC" : Case "46" : CeqStr = "00CC99FF" : Case "47" : CeqStr = "00FFCC99" : Case "48" : CeqStr = "003366FF"
                    Case "49" : CeqStr = "0033CCCC" : Case "50" : CeqStr = "0099CC00" : Case "51" : CeqStr = "00FFCC00" : Case "52" : CeqStr = "00FF9900" : Case "53" : CeqStr = "00FF6600" : Case "54" : CeqStr = "00666699" : Case "55" : CeqStr = "00969696"
                    Case "56" : CeqStr = "00003366" : Case "57" : CeqStr = "00339966" : Case "58" : CeqStr = "00003300" : Case "59" : CeqStr = "00333300" : Case "60" : CeqStr = "00993300" : Case "61" : CeqStr = "00993366" : Case "62" : CeqStr = "00333399"
                    Case "63" : CeqStr = "00333333"
                End Select
                ' An index missing from the table returns white.
                If CeqStr.Length = 0 Then Return &HFFFFFF 'White
                StrInt = CInt("&H" & CeqStr.Substring(2, 2))
                GrnVal = CInt("&H" & CeqStr.Substring(4, 2))
                BluVal = CInt("&H" & CeqStr.Substring(6, 2))
                Return RGB(StrInt, GrnVal, BluVal)
            Case 8
                Dim CelStr As String = StrVal.ToUpper
                RedVal = CInt("&H" & CelStr.Substring(2, 2))
                GrnVal = CInt("&H" & CelStr.Substring(4, 2))
                BluVal = CInt("&H" & CelStr.Substring(6, 2))
                Return RGB(RedVal, GrnVal, BluVal)
            Case Else
                Return &HFFFFFF    'White
        End Select
        Return RetVal
    End Function
    ''' <summary>
    ''' Applies a built-in Excel number format id to numeric text using Format. For example, id 2
    ''' turns "1234.5" into "1234.50" and id 9 turns "0.25" into "25%". Ids not listed use an empty
    ''' format, so "3.10" becomes "3.1". Non-numeric text is returned unchanged.
    ''' </summary>
    Private Function XlsFormat(ByVal StrVal As String, ByVal FmtNum As Integer) As String
        Dim RetVal As String = StrVal, FmtStr As String = ""
        Select Case FmtNum
            Case 0 : FmtStr = "" '"General"
            Case 1 : FmtStr = "0"
            Case 2 : FmtStr = "0.00"
            Case 3 : FmtStr = "#,##0"
            Case 4 : FmtStr = "#,##0.00"
            Case 5 : FmtStr = "$#,##0_);($#,##0)"
            Case 6 : FmtStr = "$#,##0_);[Red]($#,##0)"
            Case 7 : FmtStr = "$#,##0.00_);($#,##0.00)"
            Case 8 : FmtStr = "$#,##0.00_);[Red]($#,##0.00)"
            Case 9 : FmtStr = "0%"
            Case 10 : FmtStr = "0.00%"
            Case 11 : FmtStr = "0.00E+00"
            Case 12 : FmtStr = "# ?/?"
            Case 13 : FmtStr = "# ??/??"
            Case 14 : FmtStr = "M/d/yyyy"
            Case 15 : FmtStr = "d-MMM-yy"
            Case 16 : FmtStr = "d-MMM"
            Case 17 : FmtStr = "MMM-yy"
            Case 18 : FmtStr = "h:mm tt"
            Case 19 : FmtStr = "h:mm:ss tt"
            Case 20 : FmtStr = "H:mm"
            Case 21 : FmtStr = "H:mm:ss"
            Case 22 : FmtStr = "M/d/yyyy H:mm"
            Case 37 : FmtStr = "#,##0_);(#,##0)"
            Case 38 : FmtStr = "#,##0_);[Red](#,##0)"
            Case 39 : FmtStr = "#,##0.00_);(#,##0.00)"
            Case 40 : FmtStr = "#,##0.00_);[Red](#,##0.00)"
            Case 45 : FmtStr = "mm:ss"
            Case 46 : FmtStr = "[h]:mm:ss"
            Case 47 : FmtStr = "mm:ss.f"
            Case 48 : FmtStr = "##0.0E+0"
            Case 49 : FmtStr = "@"
        End Select
        If IsNumeric(StrVal) Then
            ' Id 46 shows elapsed hours. The value is in days, so "1.5" becomes 129600 seconds,
            ' which prints as "36:00:00".
            If FmtNum = 46 Then
                Dim ElpSpn As TimeSpan = TimeSpan.FromSeconds(Math.Round(Val(StrVal) * 86400))
                RetVal = Int(ElpSpn.TotalHours) & ElpSpn.ToString("\:mm\:ss")
            ElseIf (14 <= FmtNum AndAlso FmtNum <= 22) OrElse (45 <= FmtNum AndAlso FmtNum <= 47) Then
                ' Date and time ids read the value as an OLE Automation serial, so "0.5" with id
                ' 20 gives "12:00".
                RetVal = Format(DateTime.FromOADate(Val(StrVal)), FmtStr)
            Else
                RetVal = Format(Val(StrVal), FmtStr)
            End If
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Splits an A1-style address at its first digit into a 1-based column and row. For example,
    ''' "C7" gives column 3 and row 7, and "AB12" gives 1×26+2 = 28 and row 12. Only one- or
    ''' two-letter columns set ColVal.
    ''' </summary>
    Private Sub XlsRowCol(ByVal StrVal As String, ByRef RowVal As Integer, ByRef ColVal As Integer)
        StrVal = StrVal.ToUpper
        Dim ColStr As String, RowStr As String, NumPos As Integer = 0
        For StrLop As Integer = 0 To StrVal.Length - 1
            If IsNumeric(StrVal.Substring(StrLop, 1)) Then NumPos = StrLop : Exit For
        Next StrLop
        ColStr = StrVal.Substring(0, NumPos)
        RowStr = StrVal.Substring(NumPos)
        Dim FstVal As Integer, SndVal As Integer
        Dim ChkFst As String, ChkSnd As String
        Select Case ColStr.Length
            Case 1 : ColVal = Asc(ColStr) - 64
            Case 2
                ChkFst = ColStr.Substring(0, 1) : ChkSnd = ColStr.Substring(1, 1)
                FstVal = Asc(ChkFst) - 64 : SndVal = Asc(ChkSnd) - 64 : ColVal = (FstVal * 26) + SndVal
        End Select
        RowVal = CInt(RowStr)
    End Sub
End Class
