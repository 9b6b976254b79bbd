Imports System.IO.Path
Imports Ionic.Zip
Imports System.Xml

Public Class ZipSprRead

    ''' <summary>
    ''' Path of the opened file; its extension selects the .ods or .xlsx branch in each public
    ''' method, and its base name names the DataSet.
    ''' </summary>
    Private CurFil As String = ""
    ''' <summary>
    ''' Archive opened by the constructor and read by LoadXmlFile; it is Nothing after Dispose, so
    ''' no method can be called afterwards.
    ''' </summary>
    Private CurZip As ZipFile = Nothing
    ''' <summary>
    ''' Single document reused for every XML part; each LoadXmlFile call overwrites it, so a node
    ''' list taken from it is only meaningful until the next load.
    ''' </summary>
    Private XmlDoc As New XmlDocument
    ''' <summary>
    ''' Built on XmlDoc's name table so that prefixed XPath queries work against whichever part is
    ''' loaded; each method registers the office, table and style prefixes before its queries.
    ''' </summary>
    Private XmlNsm As XmlNamespaceManager = New XmlNamespaceManager(XmlDoc.NameTable)

#Region "Public"
    ''' <summary>
    ''' Opens the archive at once, so an unreadable file makes the constructor throw from
    ''' ZipFile.Read; no XML is loaded until a method asks for a part.
    ''' </summary>
    Public Sub New(FilNam As String)
        CurFil = FilNam
        CurZip = ZipFile.Read(FilNam)
    End Sub
    ''' <summary>
    ''' Releases the archive and drops the document; after this the instance cannot be used, because
    ''' CurZip and XmlDoc are Nothing.
    ''' </summary>
    Public Sub Dispose()
        CurZip.Dispose()
        CurZip = Nothing
        XmlDoc = Nothing
    End Sub
    ''' <summary>
    ''' Builds one DataTable per sheet, named after the sheet, inside a DataSet named after the file
    ''' without its extension. Cell values are stored as strings, and the first kept row supplies
    ''' the column names. Files with any other extension return an empty DataSet.
    ''' </summary>
    Public Function GetDataSet() As DataSet
        Dim NewDat As New DataSet(GetFileNameWithoutExtension(CurFil))
        ' The extension is upper-cased first, so the match ignores case.
        Select Case GetExtension(CurFil).ToUpper
            Case ".ODS"
                ' In an .ods archive every sheet lives in content.xml, so this one load serves the
                ' whole loop below.
                LoadXmlFile("content.xml")
                XmlNsm.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0")
                XmlNsm.AddNamespace("table", "urn:oasis:names:tc:opendocument:xmlns:table:1.0")

                Dim XmlSprTbl As XmlNode
                Dim DatSprTbl As DataTable
                Dim CelLst As XmlNodeList
                Dim SprRow As XmlNode
                Dim SprRpt As Integer
                Dim IsEmpRow As Boolean
                Dim DatRowLst As List(Of String)
                Dim DatRowCel As XmlNodeList
                Dim DatCel As XmlNode
                Dim CelAtt As XmlAttribute
                Dim ColCnt As Integer
                Dim MaxCnt As Integer
                Dim CelVal As String
                Dim SprRow2 As DataRow
                Dim ColDif As Integer
                ' Each table:table element is one sheet, and its table:name attribute becomes the
                ' DataTable name.
                For Each XmlSprTbl In XmlDoc.SelectNodes("/office:document-content/office:body/office:spreadsheet/table:table", XmlNsm)
                    DatSprTbl = New DataTable(XmlSprTbl.Attributes("table:name").Value)
                    CelLst = XmlSprTbl.SelectNodes("table:table-row", XmlNsm)
                    For Each SprRow In CelLst
                        ' A missing repeat attribute gives 0 through OdtAttToInt, which the
                        ' Math.Max(…, 1) calls below treat as one.
                        SprRpt = OdtAttToInt(SprRow.Attributes("table:number-rows-repeated"))
                        IsEmpRow = True
                        ' Collects the row's values from left to right, with repeated cells
                        ' expanded, before deciding whether the row is kept.
                        DatRowLst = New List(Of String)
                        DatRowCel = SprRow.SelectNodes("table:table-cell", XmlNsm)
                        For Each DatCel In DatRowCel
                            MaxCnt = OdtAttToInt(DatCel.Attributes("table:number-columns-repeated"))
                            CelVal = ""
                            ' office:value holds the typed value of numeric cells; without it the
                            ' displayed text is used.
                            CelAtt = DatCel.Attributes("office:value")
                            If CelAtt Is Nothing Then
                                CelVal = IIf(String.IsNullOrEmpty(DatCel.InnerText), "", DatCel.InnerText)
                            Else
                                CelVal = CelAtt.Value
                            End If
                            ' A cell with table:number-columns-repeated="3" and text "x" adds "x"
                            ' three times, so the cells after it land in the right columns.
                            For ColCnt = 1 To Math.Max(MaxCnt, 1)
                                DatRowLst.Add(CelVal)
                            Next
                            ' A row counts as empty only when every one of its values is empty; a
                            ' single non-empty value keeps it.
                            If CelVal.Length > 0 Then IsEmpRow = False
                        Next

                        ' Empty rows, including long repeated runs of blank rows, are dropped
                        ' entirely, so DataTable row numbers do not match sheet row numbers.
                        If Not IsEmpRow Then
                            ' Columns are only added here, so the table grows to the widest kept
                            ' row. For example, a first row of 3 values and a second of 5 give
                            ' ColDif 2 and two new columns.
                            ColDif = DatRowLst.Count - DatSprTbl.Columns.Count
                            If ColDif > 0 Then
                                For ColCnt = 1 To ColDif
                                    DatSprTbl.Columns.Add()
                                Next
                            End If
                            ' A kept row with table:number-rows-repeated="4" is added four times
                            ' with identical values.
                            For ColCnt = 1 To Math.Max(SprRpt, 1)
                                SprRow2 = DatSprTbl.NewRow
                                ' A row shorter than the table leaves its remaining columns at
                                ' DBNull.
                                SprRow2.ItemArray = DatRowLst.ToArray
                                DatSprTbl.Rows.Add(SprRow2)
                            Next
                        End If
                    Next
                    ' Trims empty columns from the right end only. Scanning stops at the first
                    ' column that holds any non-empty value, so empty columns between filled ones
                    ' stay, and column 0 is never removed.
                    For ColCnt = DatSprTbl.Columns.Count - 1 To 1 Step -1
                        IsEmpRow = True
                        For RowCnt = 0 To DatSprTbl.Rows.Count - 1
                            If Not IsDBNull(DatSprTbl.Rows(RowCnt)(ColCnt)) Then
                                If (DatSprTbl.Rows(RowCnt)(ColCnt).ToString.Length > 0) Then
                                    IsEmpRow = False
                                    Exit For
                                End If
                            End If
                        Next
                        If IsEmpRow Then
                            DatSprTbl.Columns.RemoveAt(ColCnt)
                        Else
                            Exit For
                        End If
                    Next

                    ' The first kept row is the header row, and its non-null values rename the
                    ' columns. That row was added but never accepted, so Delete removes it from
                    ' the table.
                    If DatSprTbl.Rows.Count > 0 Then
                        For ColCnt = 0 To DatSprTbl.Columns.Count - 1
                            If Not IsDBNull(DatSprTbl.Rows(0)(ColCnt)) Then DatSprTbl.Columns(ColCnt).ColumnName = CStr(DatSprTbl.Rows(0)(ColCnt))
                        Next
                        DatSprTbl.Rows(0).Delete()
                    End If
                    NewDat.Tables.Add(DatSprTbl)
                Next
            Case ".XLSX"
                ' Cells of type "s" store an index into this list, so its order must follow the
                ' order of the si elements in sharedStrings.xml.
                Dim ShrStrLst As New List(Of String)
                ' If the archive has no shared strings part, LoadXmlFile loads an empty root and
                ' the list stays empty.
                LoadXmlFile("/xl/sharedStrings.xml")
                ' The InnerText of an si element joins all of its text runs, so rich-text strings
                ' come back as plain text.
                Dim SitLst = XmlDoc.DocumentElement.GetElementsByTagName("si")
                Dim SitNod As XmlNode
                For Each SitNod In SitLst
                    ShrStrLst.Add(SitNod.InnerText)
                Next

                ' Sheet names are copied out of workbook.xml before the loop, because XlsSheetPart
                ' and the sheet load below both overwrite XmlDoc.
                Dim SprSitLst As New List(Of String)
                LoadXmlFile("/xl/workbook.xml")
                Dim SheLst = XmlDoc.DocumentElement.GetElementsByTagName("sheet")
                Dim RNam As String
                For Each She As XmlNode In SheLst
                    RNam = She.Attributes("name").Value
                    SprSitLst.Add(RNam)
                Next
                For Each CurSht In SprSitLst
                    Dim NewTbl As New DataTable(CurSht)
                    ' XlsSheetPart runs first as the argument and loads workbook.xml and its
                    ' relationships. Only then is the sheet part loaded, which leaves XmlDoc
                    ' holding the sheet.
                    LoadXmlFile(XlsSheetPart(CurSht))
                    ' col elements pre-create columns up to their max index, but ranges ending at
                    ' 1024 or beyond are ignored here. Any further columns are created only as
                    ' cells need them.
                    Dim NewCol = XmlDoc.DocumentElement.GetElementsByTagName("col")
                    Dim NamStr As String
                    For Each ColNod As XmlNode In NewCol
                        Dim ColMax = ColNod.Attributes("max").InnerText
                        If CInt(ColMax) < 1024 Then
                            While NewTbl.Columns.Count < CInt(ColMax)
                                ' Placeholder names combine SupExtDateTime.DateTimeKey with the
                                ' 1-based column number; the header row replaces them below
                                ' wherever it has a value.
                                NamStr = SupExtDateTime.DateTimeKey(Nothing) & "_" & (NewTbl.Columns.Count + 1).ToString
                                NewTbl.Columns.Add(NamStr)
                            End While
                        End If
                    Next
                    Dim TmpRow = XmlDoc.DocumentElement.GetElementsByTagName("row")
                    ' Every row element produces a DataTable row, including rows that exist only
                    ' to carry formatting.
                    For Each RowNod As XmlNode In TmpRow
                        Dim NewRow As DataRow
                        NewRow = NewTbl.Rows.Add
                        Dim ColCnt As Integer
                        Dim TmpNum As Integer
                        ' Walks the row's child elements in order; the child index is only the
                        ' fallback column when a cell has no r attribute.
                        For ColCnt = 0 To RowNod.ChildNodes.Count - 1
                            Dim NodTxt As String
                            TmpNum = -1
                            Dim TmpNod As XmlNode = RowNod.ChildNodes(ColCnt)
                            Dim TmpAtt As XmlAttribute = TmpNod.Attributes("t")
                            If (TmpAtt IsNot Nothing) Then
                                ' t="s" marks a shared string, so the cell text is an index into
                                ' ShrStrLst; any other type keeps the raw inner text.
                                If (TmpAtt.InnerText = "s") Then TmpNum = CInt(TmpNod.InnerText)
                            End If
                            If (TmpNum > -1) Then
                                NodTxt = ShrStrLst(TmpNum)
                            Else
                                NodTxt = TmpNod.InnerText
                            End If
                            Dim CelPos As Integer = ColCnt + 1
                            Dim RefRow As Integer
                            Dim RefAtt As XmlAttribute = TmpNod.Attributes("r")
                            ' The r address sets the column, so a row that omits empty cells still
                            ' places its values correctly: "C5" gives CelPos 3, and the value goes
                            ' to NewRow(2). RefRow is filled but not used.
                            If (RefAtt IsNot Nothing) Then XlsRowCol(RefAtt.InnerText, RefRow, CelPos)
                            ' Adds placeholder columns until the addressed column exists.
                            While NewTbl.Columns.Count < CelPos
                                NamStr = SupExtDateTime.DateTimeKey(Nothing) & "_" & (NewTbl.Columns.Count + 1).ToString
                                NewTbl.Columns.Add(NamStr)
                            End While
                            NewRow(CelPos - 1) = NodTxt
                        Next
                    Next
                    ' As in the .ods branch, row 0 supplies the column names and is then removed;
                    ' columns with no header value keep their placeholder names.
                    For ColCnt = 0 To NewTbl.Columns.Count - 1
                        If Not IsDBNull(NewTbl.Rows(0)(ColCnt)) Then NewTbl.Columns(ColCnt).ColumnName = CStr(NewTbl.Rows(0)(ColCnt))
                    Next
                    NewTbl.Rows(0).Delete()
                    NewDat.Tables.Add(NewTbl)
                Next
        End Select
        Return NewDat
    End Function
    ''' <summary>
    ''' Returns the sheet names of an .ods or .xlsx file; any other extension gives an empty list.
    ''' </summary>
    Public Function GetRangeList() As List(Of String)
        Dim ResVal As New List(Of String)
        Select Case GetExtension(CurFil).ToUpper()
            Case ".ODS"
                LoadXmlFile("content.xml")
                XmlNsm.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0")
                XmlNsm.AddNamespace("table", "urn:oasis:names:tc:opendocument:xmlns:table:1.0")

                For Each SheNod As XmlNode In XmlDoc.SelectNodes("/office:document-content/office:body/office:spreadsheet/table:table", XmlNsm)
                    Dim RNam = SheNod.Attributes("table:name").Value
                    ResVal.Add(RNam)
                Next
            Case ".XLSX"
                LoadXmlFile("/xl/workbook.xml")
                Dim SheLst = XmlDoc.DocumentElement.GetElementsByTagName("sheet")
                Dim RNam As String
                For Each She As XmlNode In SheLst
                    RNam = She.Attributes("name").Value
                    ResVal.Add(RNam)
                Next
        End Select
        ' Sorting with the default string comparison discards workbook order, so positions in this
        ' list are not sheet indexes.
        ResVal.Sort()
        Return ResVal
    End Function
    ''' <summary>
    ''' Builds the layout of one sheet, whose name is matched ignoring case. The result holds cells
    ''' with 1-based row and column positions, spans, text, font, fill, borders and an alignment
    ''' code from CellAlign, plus column widths and row heights. Nothing is added if no sheet
    ''' matches, and other extensions also return empty lists.
    ''' </summary>
    Public Function GetRangeCells(ShtNam As String) As LinkSupport.TableData
        ' CelLst, RowHgt, ColWid

        Dim Erg As LinkSupport.TableData
        ' The three lists are created before any branch, so callers always receive non-null lists,
        ' even when the sheet is not found.
        Erg.CelLst = New List(Of LinkSupport.CellData)
        Erg.ColWid = New List(Of Double)
        Erg.RowHgt = New List(Of Double)
        ' Reused for every style in the loop below; because it is a structure, each StlLst.Add
        ' stores a copy of its current field values.
        Dim CelSty As OdsCellStyle = Nothing

        Dim TmpFnt As XlsFont
        Dim StlLst As New Dictionary(Of String, OdsCellStyle)
        Dim RowHgt As New Dictionary(Of String, Double)
        Dim WidHgt As New Dictionary(Of String, Double)
        Dim DatNod As XmlNode = Nothing
        Dim StlNod As XmlNode
        Dim TmpAtt As String = ""
        Select Case GetExtension(CurFil).ToUpper()
            Case ".ODS"
                LoadXmlFile("content.xml")
                XmlNsm.AddNamespace("table", "urn:oasis:names:tc:opendocument:xmlns:table:1.0")
                XmlNsm.AddNamespace("office", "urn:oasis:names:tc:opendocument:xmlns:office:1.0")
                XmlNsm.AddNamespace("style", "urn:oasis:names:tc:opendocument:xmlns:style:1.0")
                ' Only the automatic styles in content.xml are read; a cell naming a style defined
                ' elsewhere gets the default formatting further down.
                Dim StyLst = XmlDoc.SelectNodes("/office:document-content/office:automatic-styles/style:style", XmlNsm)
                Dim StlNam As String
                Dim StlFam As String
                Dim ChdStl As XmlNode
                Dim ChdSty As XmlNode
                Dim ChdTxt As XmlNode
                For Each StlNod In StyLst
                    ' Cleared first so that a style of another family does not keep the border
                    ' list of the previous cell style.
                    CelSty.BrdLst = Nothing
                    StlNam = StlNod.Attributes("style:name").Value
                    StlFam = StlNod.Attributes("style:family").Value
                    Select Case StlFam
                        Case "table-cell"
                            ' Default fill used when the style has no cell properties or no
                            ' background color.
                            CelSty.BakCol = 16777215L
                            ' A fresh list per cell style, so each stored style owns its own
                            ' borders.
                            CelSty.BrdLst = New List(Of LinkSupport.Border)
                            ChdStl = StlNod.Item("style:table-cell-properties")
                            ChdSty = StlNod.Item("style:paragraph-properties")
                            ChdTxt = StlNod.Item("style:text-properties")
                            If ChdStl IsNot Nothing Then
                                ' Key "A" stands for fo:border, which covers all sides; the other
                                ' keys name one side each. A value of "none" adds no border.
                                Dim BrdTyp As New Dictionary(Of String, String)
                                BrdTyp.Add("A", "fo:border")
                                BrdTyp.Add("T", "fo:border-top")
                                BrdTyp.Add("B", "fo:border-bottom")
                                BrdTyp.Add("L", "fo:border-left")
                                BrdTyp.Add("R", "fo:border-right")
                                For Each KvpNod In BrdTyp
                                    TmpAtt = OdtAttString(ChdStl, KvpNod.Value, "").ToUpper
                                    If TmpAtt.Length > 0 Then
                                        If (TmpAtt <> "NONE") Then CelSty.BrdLst.Add(OdtStr2Border(KvpNod.Key, TmpAtt))
                                    End If
                                Next
                                ' Only "#rrggbb" values are converted; any other value, such as
                                ' "transparent", keeps the default.
                                CelSty.BakCol = OdtAttColor(ChdStl, "fo:background-color", 16777215)
                            End If
                            ' A missing property element or attribute falls back to MIDDLE, LEFT,
                            ' Arial and 10pt; OdtAttString accepts a Nothing node for this reason.
                            CelSty.VerAli = OdtAttString(ChdStl, "style:vertical-align", "MIDDLE").ToUpper
                            CelSty.HorAli = OdtAttString(ChdSty, "fo:text-align", "LEFT").ToUpper
                            CelSty.FntNam = OdtAttString(ChdTxt, "style:font-name", "Arial")
                            ' A size of "12pt" becomes 12.
                            CelSty.FntSiz = CDbl(OdtAttString(ChdTxt, "fo:font-size", "10pt").Replace("pt", ""))
                            CelSty.FntCol = OdtAttColor(ChdTxt, "fo:color", 0)
                            StlLst.Add(StlNam, CelSty)
                        Case "table-column"
                            DatNod = StlNod.Item("style:table-column-properties")
                            ' Widths and heights are read as inch values: "0.889in" is stored as
                            ' 0.889 under the style name.
                            TmpAtt = DatNod.Attributes("style:column-width").Value.Replace("in", "")
                            WidHgt.Add(StlNam, CDbl(TmpAtt))
                        Case "table-row"
                            DatNod = StlNod.Item("style:table-row-properties")
                            TmpAtt = DatNod.Attributes("style:row-height").Value.Replace("in", "")
                            RowHgt.Add(StlNam, CDbl(TmpAtt))
                    End Select
                Next

                ' Now the TableData for the given Sheet 
                Dim SprLst As XmlNodeList = XmlDoc.SelectNodes("/office:document-content/office:body/office:spreadsheet/table:table", XmlNsm)
                ' Only the sheet whose name matches ShtNam ignoring case is processed; the loop
                ' still visits the other sheets but skips them.
                Dim SprShtEnt As XmlNode
                For Each SprShtEnt In SprLst
                    If (SprShtEnt.Attributes("table:name").Value.ToUpper = ShtNam.ToUpper) Then
                        ' ColWid
                        Dim RowCnt As Integer = 1
                        Dim ColCnt As Integer = 1
                        ' Maps each 1-based column number to that column's default cell style
                        ' name, which is used for cells without a style of their own.
                        Dim CelStlRpt As New Dictionary(Of Integer, String)
                        Dim ColNodLst As XmlNodeList = SprShtEnt.SelectNodes("table:table-column", XmlNsm)
                        Dim CurCol As XmlNode
                        Dim ColNam As String
                        Dim DefCelSty As String
                        For Each CurCol In ColNodLst
                            ColNam = CurCol.Attributes("table:style-name").Value
                            DefCelSty = OdtAttString(CurCol, "table:default-cell-style-name", "")
                            ' table-column elements are expanded by their repeat count so that
                            ' ColWid has one entry per column; a column element repeated 3 times
                            ' adds three widths and three map entries.
                            Dim ColRpt As Integer = Math.Max(OdtAttToInt(CurCol.Attributes("table:number-columns-repeated")), 1)
                            For ColIdx As Integer = 1 To ColRpt
                                CelStlRpt.Add(ColCnt, DefCelSty)
                                Erg.ColWid.Add(WidHgt(ColNam))
                                ColCnt += 1
                            Next
                        Next
                        ' CelLst, RowHgt
                        Dim RowNodLst As XmlNodeList = SprShtEnt.SelectNodes("table:table-row", XmlNsm)
                        Dim CurRow As XmlNode
                        Dim RowNam As String
                        For Each CurRow In RowNodLst
                            ' Every row element adds one height, and repeated rows are not
                            ' expanded, so RowHgt has one entry per row element.
                            RowNam = CurRow.Attributes("table:style-name").Value
                            Erg.RowHgt.Add(RowHgt(RowNam))
                            ColCnt = 1
                            Dim CurCel As XmlNode
                            ' Iterates the row's child elements; only table-cell and
                            ' covered-table-cell elements change the column counter.
                            For Each CurCel In CurRow
                                ' Covered cells lie under a merged cell. They produce no output
                                ' but still advance ColCnt by their repeat count, which carries
                                ' the counter across the rest of a span.
                                If (CurCel.LocalName = "covered-table-cell") Then
                                    Dim ColRep = Math.Max(OdtAttToInt(CurCel.Attributes("table:number-columns-repeated")), 1)
                                    ColCnt += ColRep
                                ElseIf (CurCel.LocalName = "table-cell") Then
                                    Dim NewCel As New LinkSupport.CellData
                                    NewCel.RowPos = RowCnt
                                    NewCel.ColPos = ColCnt
                                    ' A missing span attribute reads as 0 and becomes 1.
                                    NewCel.ColSpn = Math.Max(OdtAttToInt(CurCel.Attributes("table:number-columns-spanned")), 1)
                                    NewCel.RowSpn = Math.Max(OdtAttToInt(CurCel.Attributes("table:number-rows-spanned")), 1)

                                    ' TxtStr
                                    Dim TmpRes As String = ""
                                    ' When a cell has several children, such as several
                                    ' paragraphs, their non-empty texts are joined with the two
                                    ' characters \P between them; paragraphs "a" and "b" give
                                    ' "a\Pb".
                                    If CurCel.ChildNodes.Count > 1 Then
                                        For Each DatRcd As XmlNode In CurCel
                                            If DatRcd.InnerText.Length > 0 Then
                                                TmpRes &= IIf(TmpRes.Length > 0, "\P", "")
                                                TmpRes &= DatRcd.InnerText
                                            End If
                                        Next
                                    Else
                                        If Not String.IsNullOrEmpty(CurCel.InnerText) Then
                                            TmpRes = CurCel.InnerText
                                        Else
                                            ' When there is no displayed text, the typed
                                            ' office:value is used.
                                            Dim OffAtt As XmlAttribute = CurCel.Attributes("office:value")
                                            If (OffAtt IsNot Nothing) Then TmpRes = OffAtt.Value
                                        End If
                                    End If
                                    NewCel.TxtStr = TmpRes

                                    TmpAtt = OdtAttString(CurCel, "table:style-name", "")

                                    ' A cell without its own style takes the default cell style of
                                    ' its column, if one was recorded for ColCnt.
                                    If (TmpAtt.Length = 0) Then
                                        If (CelStlRpt.ContainsKey(ColCnt)) Then TmpAtt = CelStlRpt(ColCnt)
                                    End If
                                    If (StlLst.ContainsKey(TmpAtt)) Then
                                        CelSty = StlLst(TmpAtt)
                                        NewCel.FntNam = CelSty.FntNam
                                        NewCel.FntBld = CelSty.FntBld
                                        NewCel.FntIta = CelSty.FntIta
                                        NewCel.FntSiz = CelSty.FntSiz
                                        NewCel.FntCol = CelSty.FntCol

                                        NewCel.FilCol = CelSty.BakCol
                                        NewCel.BrdCol = CelSty.BrdLst
                                        ' The stored upper-cased vertical and horizontal
                                        ' alignments are mapped to the 1–9 code.
                                        NewCel.TxtAli = CellAlign(CelSty.VerAli, CelSty.HorAli)
                                    Else
                                        ' An unstyled cell gets Arial 10, the default fill and
                                        ' alignment code 4, the same code CellAlign returns for
                                        ' MIDDLE with LEFT.
                                        NewCel.FntNam = "Arial"
                                        NewCel.FntSiz = 10
                                        NewCel.FilCol = 16777215
                                        NewCel.TxtAli = 4
                                    End If
                                    Erg.CelLst.Add(NewCel)
                                    ' A repeated cell is emitted once per repeat only when the
                                    ' count is between 1 and 98 and the cell has a border list;
                                    ' each further copy moves ColPos on by ColSpn. Any other
                                    ' repeated cell is emitted once, and ColCnt is advanced by the
                                    ' remaining repeats times the span.
                                    Dim RptCnt As Integer = OdtAttToInt(CurCel.Attributes("table:number-columns-repeated"))
                                    If RptCnt > 0 AndAlso RptCnt < 99 AndAlso NewCel.BrdCol IsNot Nothing Then
                                        NewCel.BrdCol.ToArray()
                                        For RptIdx As Integer = 1 To RptCnt - 1
                                            NewCel.ColPos += NewCel.ColSpn
                                            Erg.CelLst.Add(NewCel)
                                            ColCnt += NewCel.ColSpn
                                        Next
                                    ElseIf RptCnt > 1 Then
                                        ' For example, a cell repeated 5 times with span 1 and no
                                        ' borders advances ColCnt by 4 here and by 1 more below,
                                        ' ending 5 columns further on.
                                        ColCnt += (RptCnt - 1) * NewCel.ColSpn
                                    End If
                                    ' With a debugger attached, each processed cell's row, column
                                    ' and text are echoed to the active editor through
                                    ' SupExtEditor.
                                    If (Diagnostics.Debugger.IsAttached) Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "R:" & RowCnt.ToString & "  C:" & ColCnt.ToString & "  S:" & NewCel.TxtStr, True)
                                    End If
                                    ' Moves past this cell only. The covered cells that follow a
                                    ' spanned cell advance the counter for the rest of its span.
                                    ColCnt += 1
                                End If

                            Next
                            RowCnt += 1
                        Next
                    End If
                Next
            Case ".XLSX"
                ' Shared strings are read first, then styles.xml, then the sheet; each list is
                ' filled before the next load replaces XmlDoc.
                Dim ShrStrLst As New List(Of String)
                LoadXmlFile("/xl/sharedStrings.xml")
                Dim SitLst = XmlDoc.DocumentElement.GetElementsByTagName("si")
                For Each StyNod As XmlNode In SitLst
                    DatNod = StyNod
                    ShrStrLst.Add(DatNod.InnerText)
                Next

                ' The index in this list is the fontId that cellXfs entries refer to, so fonts are
                ' added in document order.
                Dim SprShtLst As New List(Of XlsFont)
                LoadXmlFile("/xl/styles.xml")
                Dim FntLst = XmlDoc.DocumentElement.GetElementsByTagName("font")
                ' Only b, i, color with an rgb attribute, name and sz children are read; any other
                ' color form leaves FntCol at 0.
                For Each StyNod As XmlNode In FntLst
                    TmpFnt = New XlsFont
                    For FntCnt As Integer = 0 To StyNod.ChildNodes.Count - 1
                        Dim TstNod As XmlNode = StyNod.ChildNodes(FntCnt)
                        Dim ChdNam As String = TstNod.LocalName
                        Select Case ChdNam
                            Case "b"
                                TmpFnt.FntBld = True
                            Case "i"
                                TmpFnt.FntIta = True
                            Case "color"
                                If (TstNod.Attributes("rgb") IsNot Nothing) Then TmpFnt.FntCol = XlsColor(TstNod.Attributes("rgb").InnerText)
                            Case "name"
                                TmpFnt.FntNam = TstNod.Attributes("val").InnerText
                            Case "sz"
                                TmpFnt.FntSiz = CDbl(TstNod.Attributes("val").InnerText)
                        End Select
                    Next
                    SprShtLst.Add(TmpFnt)
                Next

                ' The index in this list is the fillId. A fill keeps 16777215 unless its pattern
                ' is gray125 or solid.
                Dim FmtColLst As New List(Of Long)
                Dim FilLst = XmlDoc.DocumentElement.GetElementsByTagName("fill")
                For Each FilNod As XmlNode In FilLst
                    Dim TmpCol As Long = 16777215L
                    Dim ColNod As XmlNode = FilNod.FirstChild
                    Select Case ColNod.Attributes("patternType").InnerText
                        Case "gray125"
                            ' A fixed gray, RGB(191,191,191), which is 12566463.
                            TmpCol = RGB(191, 191, 191)
                        Case "solid"
                            For NodCnt As Integer = 0 To ColNod.ChildNodes.Count - 1
                                Dim TstNod As XmlNode = ColNod.ChildNodes(NodCnt)
                                Select Case TstNod.LocalName
                                    ' A solid fill takes its foreground color. When both rgb and
                                    ' indexed are present, indexed is read second and wins.
                                    Case "fgColor"
                                        If (TstNod.Attributes("rgb") IsNot Nothing) Then
                                            TmpCol = XlsColor(TstNod.Attributes("rgb").InnerText)
                                        End If
                                        If (TstNod.Attributes("indexed") IsNot Nothing) Then
                                            Dim TmpNum As String = TstNod.Attributes("indexed").InnerText
                                            ' Indexed colors arrive as short number strings, which
                                            ' XlsColor looks up in its table.
                                            TmpCol = XlsColor(TmpNum)
                                        End If
                                End Select
                            Next
                    End Select
                    FmtColLst.Add(TmpCol)
                Next

                ' The index in this list is the borderId. Each entry holds one Border per side
                ' element that has child content.
                Dim FmtBrdLst As New List(Of List(Of LinkSupport.Border))
                Dim BrdLst = XmlDoc.DocumentElement.GetElementsByTagName("border")
                For Each BrdNod As XmlNode In BrdLst
                    Dim BrdSty As New List(Of LinkSupport.Border)
                    For BrdCnt As Integer = 0 To BrdNod.ChildNodes.Count - 1
                        Dim RndNod As XmlNode = BrdNod.ChildNodes(BrdCnt)
                        If (RndNod.ChildNodes.Count > 0) Then
                            Dim BrdCel As New LinkSupport.Border
                            Dim BrdTyp = RndNod.Attributes("style").InnerText
                            ' The side letter is the upper-cased first letter of the element name:
                            ' left gives "L", right "R", top "T" and bottom "B".
                            BrdCel.BrdTyp = RndNod.LocalName.Substring(0, 1).ToUpper
                            ' Only thin and medium set a weight; any other style leaves BrdWgt
                            ' unset.
                            Select Case BrdTyp
                                Case "thin"
                                    BrdCel.BrdWgt = 0.12
                                Case "medium"
                                    BrdCel.BrdWgt = 0.18
                            End Select
                            BrdSty.Add(BrdCel)
                        End If
                    Next
                    FmtBrdLst.Add(BrdSty)
                Next

                ' Only xf elements under cellXfs are kept, so a cell's s attribute indexes
                ' straight into this list; cellStyleXfs entries are skipped.
                Dim SprStlLst As New List(Of XlsStyle)
                Dim XfsLst = XmlDoc.DocumentElement.GetElementsByTagName("xf")
                For Each XfsNod As XmlNode In XfsLst
                    If (XfsNod.ParentNode.LocalName = "cellXfs") Then
                        Dim TmpSty As New XlsStyle
                        TmpSty.HorAli = ""
                        TmpSty.VerAli = ""

                        TmpSty.FntSty = SprShtLst(CInt(XfsNod.Attributes("fontId").InnerText))
                        TmpSty.BrdLst = FmtBrdLst(CInt(XfsNod.Attributes("borderId").InnerText))
                        TmpSty.BakCol = FmtColLst(CInt(XfsNod.Attributes("fillId").InnerText))
                        TmpSty.FmtNum = CInt(XfsNod.Attributes("numFmtId").InnerText)
                        ' The first child of an xf, when present, is read as its alignment.
                        ' Missing attributes leave empty strings, which later select the automatic
                        ' alignment.
                        Dim AliNod As XmlNode = XfsNod.FirstChild
                        If (AliNod IsNot Nothing) Then
                            If (AliNod.Attributes("horizontal") IsNot Nothing) Then TmpSty.HorAli = AliNod.Attributes("horizontal").InnerText
                            If (AliNod.Attributes("vertical") IsNot Nothing) Then TmpSty.VerAli = AliNod.Attributes("vertical").InnerText
                        End If
                        SprStlLst.Add(TmpSty)
                    End If
                Next

                Dim ColMax As New List(Of Integer)
                Dim HidCol As New List(Of Integer)
                ' The sheet is loaded only after every style list is built, because this load
                ' replaces styles.xml in XmlDoc.
                LoadXmlFile(XlsSheetPart(ShtNam))
                ' ColWid, 
                Dim WidLst = XmlDoc.DocumentElement.GetElementsByTagName("col")
                ' Each col element covers columns min to max, and ColWid and ColMax are padded
                ' with zeros so that index ColNum - 1 exists. Columns without a col element keep
                ' width 0.
                For Each WidNod As XmlNode In WidLst
                    Dim ColMin As Integer = CInt(WidNod.Attributes("min").InnerText)
                    Dim MaxVal As Integer = CInt(WidNod.Attributes("max").InnerText)
                    Dim WidVal As Double = CDbl(WidNod.Attributes("width").InnerText)
                    Dim HidVal = WidNod.Attributes("hidden")
                    For ColNum As Integer = ColMin To MaxVal
                        While (Erg.ColWid.Count < ColNum)
                            Erg.ColWid.Add(0.0)
                        End While
                        While (ColMax.Count < ColNum)
                            ColMax.Add(0)
                        End While
                        ' The width is divided by 12 before it is stored, so a width of 24 becomes
                        ' 2.0.
                        Erg.ColWid(ColNum - 1) = WidVal / 12.0
                        ' The mere presence of a hidden attribute gives the column width 0, and
                        ' the column is recorded so that its cells are skipped later.
                        If (HidVal IsNot Nothing) Then
                            HidCol.Add(ColNum)
                            Erg.ColWid(ColNum - 1) = 0.0
                        Else
                            Erg.ColWid(ColNum - 1) = WidVal / 12.0
                        End If
                    Next
                Next

                Dim MrgBgn As New List(Of String)
                Dim MrgEnd As New List(Of String)
                ' Each mergeCell ref such as "B2:D4" is split into its start "B2" and end "D4";
                ' the two lists stay aligned by index.
                Dim MrgLst = XmlDoc.DocumentElement.GetElementsByTagName("mergeCell")
                For Each BrdNod As XmlNode In MrgLst
                    Dim MrgAdr As String = BrdNod.Attributes("ref").InnerText
                    Dim SitAdr = New List(Of String)(MrgAdr.Split(":"c))
                    MrgBgn.Add(SitAdr(0))
                    MrgEnd.Add(SitAdr(1))
                Next

                ' RowHgt, 
                Dim CurHgt As Double = 1.0
                Dim RowCnt As Integer
                Dim CelRow As Integer
                Dim CelCol As Integer
                Dim CelLst = XmlDoc.DocumentElement.GetElementsByTagName("row")
                ' Row positions come from cell addresses, not from this loop; RowCnt only feeds
                ' the debug output.
                For Each RowNod As XmlNode In CelLst
                    Dim RowRnd As Boolean = False
                    Dim HidAtt As XmlAttribute = RowNod.Attributes("hidden")
                    ' A row with hidden="1" adds height 0 and contributes no cells.
                    If (HidAtt IsNot Nothing) Then If (HidAtt.InnerText = "1") Then RowRnd = True
                    If (Not RowRnd) Then
                        Dim HgtAtt As XmlAttribute = RowNod.Attributes("ht")
                        ' A row without ht keeps the previous row's height in CurHgt, and the
                        ' first such row uses the starting value 1.0.
                        If (HgtAtt IsNot Nothing) Then CurHgt = CDbl(HgtAtt.InnerText)
                        ' The height in points divided by 72 gives inches, so ht 15 becomes about
                        ' 0.208.
                        Erg.RowHgt.Add(CurHgt / 72.0)
                        Dim CelCnt As Integer = 0, NodCnt As Integer = RowNod.ChildNodes.Count
                        ' CelCnt indexes the child cell elements and advances by each cell's
                        ' column span.
                        While (CelCnt < NodCnt)
                            Dim XlsSty As New XlsStyle
                            Dim CelNod As XmlNode = RowNod.ChildNodes(CelCnt)
                            Dim NodTyp As XmlAttribute = CelNod.Attributes("t")
                            ' s indexes SprStlLst, and ValRec marks that a style was found so that
                            ' formatting is applied below. A cell without s keeps a blank style
                            ' and gets no font, fill, border or alignment.
                            Dim FmtAtt As XmlAttribute = CelNod.Attributes("s")
                            If (FmtAtt IsNot Nothing) Then
                                XlsSty = SprStlLst(CInt(FmtAtt.InnerText))
                                XlsSty.ValRec = True
                            End If
                            Dim RowSpn As Integer = 1
                            Dim ColSpn As Integer = 1
                            ' Each cell element is read as carrying an r address, which sets
                            ' CelRow and CelCol.
                            Dim CelAdr As String = CelNod.Attributes("r").InnerText
                            XlsRowCol(CelAdr, CelRow, CelCol)

                            ' A cell that starts a merged range takes its spans from that range:
                            ' "B2:D4" gives RowSpn 3 and ColSpn 3. Other cells inside the range
                            ' keep spans of 1.
                            If (MrgBgn.Contains(CelAdr)) Then
                                Dim ItmPos = MrgBgn.IndexOf(CelAdr)
                                Dim EndAdr = MrgEnd(ItmPos)
                                Dim BgnRow As Integer
                                Dim BgnCol As Integer
                                XlsRowCol(CelAdr, BgnRow, BgnCol)
                                Dim EndRow As Integer
                                Dim EndCol As Integer
                                XlsRowCol(EndAdr, EndRow, EndCol)
                                RowSpn = EndRow - BgnRow + 1
                                ColSpn = EndCol - BgnCol + 1
                            End If
                            ' Cells in hidden columns are dropped, but CelCnt still advances.
                            If Not HidCol.Contains(CelCol) Then
                                Dim NewCel As New LinkSupport.CellData
                                NewCel.RowPos = CelRow
                                NewCel.ColPos = CelCol
                                NewCel.ColSpn = ColSpn
                                NewCel.RowSpn = RowSpn

                                ' TxtStr
                                Dim SitWrt As Integer = -1
                                If (NodTyp IsNot Nothing) Then
                                    ' t="s" means the text is an index into ShrStrLst.
                                    If (NodTyp.InnerText = "s") Then SitWrt = CInt(CelNod.InnerText)
                                End If
                                If (SitWrt > -1) Then
                                    NewCel.TxtStr = ShrStrLst(SitWrt)
                                Else
                                    ' Without a shared string, the text of the v child replaces
                                    ' InnerText, which would also include the text of any other
                                    ' child, such as a formula.
                                    NewCel.TxtStr = CelNod.InnerText
                                    For CldCnt As Integer = 0 To CelNod.ChildNodes.Count - 1
                                        Dim RcdCld As XmlNode = CelNod.ChildNodes(CldCnt)
                                        If (RcdCld.LocalName = "v") Then NewCel.TxtStr = RcdCld.InnerText
                                    Next
                                End If

                                ' The last row the cell covers: a cell at row 2 spanning 3 rows
                                ' gives 4.
                                Dim RGPos As Integer = NewCel.RowPos + NewCel.RowSpn - 1
                                If XlsSty.ValRec Then
                                    NewCel.FilCol = XlsSty.BakCol
                                    NewCel.FntNam = XlsSty.FntSty.FntNam
                                    NewCel.FntSiz = XlsSty.FntSty.FntSiz
                                    NewCel.FntCol = XlsSty.FntSty.FntCol
                                    NewCel.FntBld = XlsSty.FntSty.FntBld
                                    NewCel.FntIta = XlsSty.FntSty.FntIta

                                    ' With no explicit alignment, numeric text gets code 6 and
                                    ' other text code 4, which are middle-right and middle-left in
                                    ' CellAlign's grid.
                                    If XlsSty.VerAli = "" And XlsSty.HorAli = "" Then
                                        NewCel.TxtAli = IIf(IsNumeric(NewCel.TxtStr), 6, 4)
                                    Else
                                        NewCel.TxtAli = CellAlign(XlsSty.VerAli, XlsSty.HorAli)
                                    End If
                                    ' Format id 0 keeps the raw text; XlsFormat handles the
                                    ' conversion for the other ids.
                                    If (XlsSty.FmtNum > 0) Then
                                        If ((NewCel.TxtStr.Length > 0)) Then
                                            NewCel.TxtStr = XlsFormat(NewCel.TxtStr, XlsSty.FmtNum)
                                        End If
                                    End If
                                    ' ColMax holds the deepest row reached so far in each column.
                                    ' Borders are assigned only when this cell reaches further
                                    ' down than any earlier cell in its column.
                                    While (ColMax.Count < NewCel.ColPos)
                                        ColMax.Add(0)
                                    End While
                                    If (RGPos > ColMax(NewCel.ColPos - 1)) Then
                                        ColMax(NewCel.ColPos - 1) = RGPos
                                        NewCel.BrdCol = XlsSty.BrdLst
                                    End If

                                End If

                                ' Debug echo as in the .ods branch, here using the row loop
                                ' counter and the child index.
                                If (Diagnostics.Debugger.IsAttached) Then
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "R:" & RowCnt.ToString & "  C:" & CelCnt.ToString & "  S:" & NewCel.TxtStr, True)
                                End If
                                Erg.CelLst.Add(NewCel)
                            End If
                            ' Stepping by ColSpn instead of 1 means that a merged start cell skips
                            ' the next ColSpn - 1 child elements.
                            CelCnt += ColSpn
                        End While
                    Else
                        ' Hidden rows still add an entry, so RowHgt keeps one entry per row
                        ' element.
                        Erg.RowHgt.Add(0)
                    End If
                    RowCnt += 1
                Next
        End Select
        Return Erg
    End Function
#End Region
#Region "Private"
    ''' <summary>
    ''' Cell formatting gathered from one .ods automatic style; the .ods branch fills BakCol, the
    ''' font fields, both alignments and BrdLst.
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
    ''' One font from styles.xml, stored at its fontId position.
    ''' </summary>
    Private Structure XlsFont
        Dim FntNam As String
        Dim FntSiz As Double
        Dim FntBld As Boolean
        Dim FntIta As Boolean
        Dim FntCol As Long
    End Structure
    ''' <summary>
    ''' One cellXfs entry whose font, border list and fill have already been looked up; ValRec is
    ''' set only on the copies taken for styled cells.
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
    ''' Loads one part of the archive into the shared XmlDoc, replacing its previous content. A
    ''' missing entry loads an empty root element, so tag searches return nothing instead of
    ''' failing.
    ''' </summary>
    Private Sub LoadXmlFile(SubFil As String)
        Dim DatEnt As ZipEntry = CurZip(SubFil)
        If DatEnt Is Nothing Then
            XmlDoc.LoadXml("<root/>")
            Return
        End If
        Dim ZipStr As System.IO.Stream = New System.IO.MemoryStream
        DatEnt.Extract(ZipStr)
        ' Extract leaves the stream positioned at its end, so it must be rewound before parsing.
        ZipStr.Seek(0, System.IO.SeekOrigin.Begin)
        ' With no resolver, external references such as DTDs are not fetched while parsing.
        XmlDoc.XmlResolver = Nothing
        XmlDoc.Load(ZipStr)
    End Sub
    ''' <summary>
    ''' Finds the archive path of a sheet's XML part by taking the sheet's relationship id from
    ''' workbook.xml and then that relationship's Target from workbook.xml.rels. It leaves XmlDoc
    ''' holding one of those two parts, so callers must load the sheet afterwards.
    ''' </summary>
    Private Function XlsSheetPart(ShtNam As String) As String
        Dim RelId As String = ""
        LoadXmlFile("/xl/workbook.xml")
        For Each She As XmlNode In XmlDoc.DocumentElement.GetElementsByTagName("sheet")
            ' Sheet names are compared ignoring case.
            If (String.Compare(OdtAttString(She, "name", ""), ShtNam, True) = 0) Then
                For Each SheAtt As XmlAttribute In She.Attributes
                    ' Any attribute whose local name is id is taken, which finds the prefixed
                    ' relationship id whatever prefix the file uses.
                    If (SheAtt.LocalName = "id") Then RelId = SheAtt.Value
                Next
            End If
        Next
        If (RelId.Length > 0) Then
            LoadXmlFile("/xl/_rels/workbook.xml.rels")
            For Each RelNod As XmlNode In XmlDoc.DocumentElement.GetElementsByTagName("Relationship")
                If (OdtAttString(RelNod, "Id", "") = RelId) Then
                    Dim TgtStr As String = OdtAttString(RelNod, "Target", "")
                    ' Absolute targets are returned as they are, and relative ones are placed
                    ' under /xl/: "worksheets/sheet2.xml" becomes "/xl/worksheets/sheet2.xml".
                    If (TgtStr.StartsWith("/")) Then Return TgtStr
                    Return "/xl/" & TgtStr
                End If
            Next
        End If
        ' Fallback used when no relationship matched, built from the sheet name itself.
        Return "\xl\worksheets\" & ShtNam & ".xml"
    End Function
    ''' <summary>
    ''' Maps a vertical and a horizontal alignment to a code from 1 to 9, laid out as a 3 by 3 grid
    ''' with rows top, middle and bottom and columns left, center and right. START and END count as
    ''' LEFT and RIGHT. Any unmatched combination keeps 4: TOP with RIGHT gives 3, but BOTTOM with
    ''' JUSTIFY stays 4.
    ''' </summary>
    Private Function CellAlign(VerStr As String, HorStr As String) As Integer
        Dim IntSta As Integer = 4
        Select Case VerStr.ToUpper
            Case "TOP"
                Select Case HorStr.ToUpper
                    Case "LEFT", "START"
                        IntSta = 1
                    Case "CENTER"
                        IntSta = 2
                    Case "RIGHT", "END"
                        IntSta = 3
                End Select
            Case "MIDDLE", "CENTER", "AUTOMATIC"
                Select Case HorStr.ToUpper
                    Case "LEFT", "START"
                        IntSta = 4
                    Case "CENTER"
                        IntSta = 5
                    Case "RIGHT", "END"
                        IntSta = 6
                End Select
            Case "BOTTOM"
                Select Case HorStr.ToUpper
                    Case "LEFT", "START"
                        IntSta = 7
                    Case "CENTER"
                        IntSta = 8
                    Case "RIGHT", "END"
                        IntSta = 9
                End Select
        End Select
        Return IntSta
    End Function
    ''' <summary>
    ''' Converts an attribute's value to Integer, and a Nothing argument gives 0; callers use
    ''' Math.Max to turn that 0 into 1 where a count is expected. Because the parameter is Object,
    ''' Value is resolved at run time.
    ''' </summary>
    Private Function OdtAttToInt(ChkObj As Object) As Integer
        Dim IntVal As Integer
        If (ChkObj IsNot Nothing) Then IntVal = Convert.ToInt32(ChkObj.Value)
        Return IntVal
    End Function
    ''' <summary>
    ''' Parses an upper-cased ODF border value of width, style and color separated by spaces. For
    ''' example, "0.06PT SOLID #0000FF" gives weight 0.06, style SOLID and color RGB(0,0,255), which
    ''' is 16711680, for the side key BrdTyp.
    ''' </summary>
    Private Function OdtStr2Border(BrdTyp As String, PrcStr As String) As LinkSupport.Border
        Dim TmpLst As New List(Of String)(PrcStr.Split(" "c))
        Return New LinkSupport.Border With {.BrdTyp = BrdTyp, .BrdWgt = Val(TmpLst(0).Replace("PT", "")), .BrdSty = TmpLst(1).ToUpper, .BrdCol = OdtHex2Value(TmpLst(2).Replace("#", ""))}
    End Function
    ''' <summary>
    ''' Returns DefVal unless the node has the attribute and its value starts with "#"; in that case
    ''' the following hex digits are converted by OdtHex2Value.
    ''' </summary>
    Private Function OdtAttColor(ChkNod As XmlNode, KeyNam As String, DefVal As Long) As Long
        Dim OutCol As Long
        If ChkNod IsNot Nothing Then
            Dim ChkAtt As XmlAttribute = ChkNod.Attributes(KeyNam)
            If (ChkAtt IsNot Nothing) Then
                OutCol = DefVal
                Dim ChkStr As String = Convert.ToString(ChkAtt.Value)
                If (ChkStr.StartsWith("#")) Then OutCol = OdtHex2Value(ChkStr.Substring(1).ToUpper)
            Else
                OutCol = DefVal
            End If
        Else
            OutCol = DefVal
        End If
        Return OutCol
    End Function
    ''' <summary>
    ''' Reads an attribute as a string and returns DefVal when the node or the attribute is missing;
    ''' callers rely on this to pass Nothing for absent property elements.
    ''' </summary>
    Private Function OdtAttString(ChkNod As XmlNode, KeyNam As String, DefVal As String) As String
        Dim OutStr As String
        If ChkNod IsNot Nothing Then
            Dim ChkAtt As XmlAttribute = ChkNod.Attributes(KeyNam)
            If (ChkAtt IsNot Nothing) Then
                OutStr = Convert.ToString(ChkAtt.Value)
            Else
                OutStr = DefVal
            End If
        Else
            OutStr = DefVal
        End If
        Return OutStr
    End Function
    ''' <summary>
    ''' Converts six hex digits RRGGBB into a VB RGB value, computed as red plus green times 256
    ''' plus blue times 65536: "FF8000" gives 255 + 128*256 = 33023. Any other length returns
    ''' 16777215.
    ''' </summary>
    Private Function OdtHex2Value(StrVal As String) As Long
        Dim ResVal As Long = 0
        If (StrVal.Length = 6) Then
            Dim TmpCol As String = StrVal.ToUpper
            Dim HexR As Integer = CInt("&H" & TmpCol.Substring(0, 2))
            Dim HexG As Integer = CInt("&H" & TmpCol.Substring(2, 2))
            Dim HexB As Integer = CInt("&H" & TmpCol.Substring(4, 2))
            ResVal = RGB(HexR, HexG, HexB)
        Else
            Return 16777215
        End If
        Return ResVal
    End Function
    ''' <summary>
    ''' Converts an Excel color string to an RGB value. For eight-character values, the first two
    ''' characters are skipped and the rest are read as red, green and blue pairs. One- or
    ''' two-character values are indexes into the fixed table below, whose entries use the same
    ''' eight-digit layout, and other lengths return 16777215.
    ''' </summary>
    Private Function XlsColor(StrVal As String) As Long
        Select Case StrVal.Length()
            Case 1, 2
                If (StrVal = "64") Then Exit Select
                Dim ColNum As String = ""
                Select Case StrVal
                    Case "0" : ColNum = "00000000"
                    Case "1" : ColNum = "00FFFFFF"
                    Case "2" : ColNum = "00FF0000"
                    Case "3" : ColNum = "0000FF00"
                    Case "4" : ColNum = "000000FF"
                    Case "5" : ColNum = "00FFFF00"
                    Case "6" : ColNum = "00FF00FF"
                    Case "7" : ColNum = "0000FFFF"
                    Case "8" : ColNum = "00000000"
                    Case "9" : ColNum = "00FFFFFF"
                    Case "10" : ColNum = "00FF0000"
                    Case "11" : ColNum = "0000FF00"
                    Case "12" : ColNum = "000000FF"
                    Case "13" : ColNum = "00FFFF00"
                    Case "14" : ColNum = "00FF00FF"
                    Case "15" : ColNum = "0000FFFF"
                    Case "16" : ColNum = "00800000"
                    Case "17" : ColNum = "00008000"
                    Case "18" : ColNum = "00000080"
                    Case "19" : ColNum = "00808000"
                    Case "20" : ColNum = "00800080"
                    Case "21" : ColNum = "00008080"
                    Case "22" : ColNum = "00C0C0C0"
                    Case "23" : ColNum = "00808080"
                    Case "24" : ColNum = "009999FF"
                    Case "25" : ColNum = "00993366"
                    Case "26" : ColNum = "00FFFFCC"
                    Case "27" : ColNum = "00CCFFFF"
                    Case "28" : ColNum = "00660066"
                    Case "29" : ColNum = "00FF8080"
                    Case "30" : ColNum = "000066CC"
                    Case "31" : ColNum = "00CCCCFF"
                    Case "32" : ColNum = "00000080"
                    Case "33" : ColNum = "00FF00FF"
                    Case "34" : ColNum = "00FFFF00"
                    Case "35" : ColNum = "0000FFFF"
                    Case "36" : ColNum = "00800080"
                    Case "37" : ColNum = "00800000"
                    Case "38" : ColNum = "00008080"
                    Case "39" : ColNum = "000000FF"
                    Case "40" : ColNum = "0000CCFF"
                    Case "41" : ColNum = "00CCFFFF"
                    Case "42" : ColNum = "00CCFFCC"
                    Case "43" : ColNum = "00FFFF99"
                    Case "44" : ColNum = "0099CCFF"
                    Case "45" : ColNum = "00FF99CC"
                    Case "46" : ColNum = "00CC99FF"
                    Case "47" : ColNum = "00FFCC99"
                    Case "48" : ColNum = "003366FF"
                    Case "49" : ColNum = "0033CCCC"
                    Case "50" : ColNum = "0099CC00"
                    Case "51" : ColNum = "00FFCC00"
                    Case "52" : ColNum = "00FF9900"
                    Case "53" : ColNum = "00FF6600"
                    Case "54" : ColNum = "00666699"
                    Case "55" : ColNum = "00969696"
                    Case "56" : ColNum = "00003366"
                    Case "57" : ColNum = "00339966"
                    Case "58" : ColNum = "00003300"
                    Case "59" : ColNum = "00333300"
                    Case "60" : ColNum = "00993300"
                    Case "61" : ColNum = "00993366"
                    Case "62" : ColNum = "00333399"
                    Case "63" : ColNum = "00333333"
                End Select
                Dim HexR As Integer = CInt("&H" & ColNum.Substring(2, 2))
                Dim HexG As Integer = CInt("&H" & ColNum.Substring(4, 2))
                Dim HexB As Integer = CInt("&H" & ColNum.Substring(6, 2))
                Return RGB(HexR, HexG, HexB)
            ' For example, "FF336699" skips "FF" and gives RGB(51,102,153).
            Case 8
                Dim TmpCol As String = StrVal.ToUpper
                Dim HexR As Integer = CInt("&H" & TmpCol.Substring(2, 2))
                Dim HexG As Integer = CInt("&H" & TmpCol.Substring(4, 2))
                Dim HexB As Integer = CInt("&H" & TmpCol.Substring(6, 2))
                Return RGB(HexR, HexG, HexB)
            Case Else
                Return 16777215
        End Select
    End Function
    ''' <summary>
    ''' Formats a cell's raw value for a built-in Excel number-format id. Non-numeric text is
    ''' returned unchanged. Date and time ids 14–22, 45 and 47 read the number as an OLE Automation
    ''' date serial, and every other id goes through VB Format with the pattern chosen here.
    ''' </summary>
    Private Function XlsFormat(StrVal As String, FmtNum As Integer) As String
        Dim TmpVal As String = StrVal
        Dim TmpFmt As String = ""
        Select Case FmtNum
            Case 0
                TmpFmt = String.Empty
            Case 1
                TmpFmt = "0"
            Case 2
                TmpFmt = "0.00"
            Case 3
                TmpFmt = "#,##0"
            Case 4
                TmpFmt = "#,##0.00"
            Case 5
                TmpFmt = "$#,##0_);($#,##0)"
            Case 6
                TmpFmt = "$#,##0_);[Red]($#,##0)"
            Case 7
                TmpFmt = "$#,##0.00_);($#,##0.00)"
            Case 8
                TmpFmt = "$#,##0.00_);[Red]($#,##0.00)"
            Case 9
                TmpFmt = "0%"
            Case 10
                TmpFmt = "0.00%"
            Case 11
                TmpFmt = "0.00E+00"
            Case 12
                TmpFmt = "# ?/?"
            Case 13
                TmpFmt = "# ??/??"
            Case 14
                TmpFmt = "M/d/yyyy"
            Case 15
                TmpFmt = "d-MMM-yy"
            Case 16
                TmpFmt = "d-MMM"
            Case 17
                TmpFmt = "MMM-yy"
            Case 18
                TmpFmt = "h:mm tt"
            Case 19
                TmpFmt = "h:mm:ss tt"
            Case 20
                TmpFmt = "H:mm"
            Case 21
                TmpFmt = "H:mm:ss"
            Case 22
                TmpFmt = "M/d/yyyy H:mm"
            Case 37
                TmpFmt = "#,##0_);(#,##0)"
            Case 38
                TmpFmt = "#,##0_);[Red](#,##0)"
            Case 39
                TmpFmt = "#,##0.00_);(#,##0.00)"
            Case 40
                TmpFmt = "#,##0.00_);[Red](#,##0.00)"
            Case 45
                TmpFmt = "mm:ss"
            Case 46
                TmpFmt = "[h]:mm:ss"
            Case 47
                TmpFmt = "mm:ss.f"
            Case 48
                TmpFmt = "##0.0E+0"
            Case 49
                TmpFmt = "@"
        End Select
        ' Examples: "0.5" with id 20 gives DateTime.FromOADate(0.5) at 12:00, shown as "12:00".
        ' "1234.5" with id 4 gives Format(1234.5, "#,##0.00").
        If IsNumeric(StrVal) Then
            Select Case FmtNum
                Case 14 To 22, 45, 47
                    TmpVal = DateTime.FromOADate(Val(StrVal)).ToString(TmpFmt)
                Case 46
                    ' Elapsed time keeps hours beyond 24: "1.5" days gives 36 total hours, shown
                    ' as "36:00:00".
                    Dim ElpTim As TimeSpan = TimeSpan.FromDays(Val(StrVal))
                    TmpVal = Math.Floor(ElpTim.TotalHours).ToString & ElpTim.ToString("\:mm\:ss")
                Case Else
                    ' Ids not listed above leave TmpFmt empty.
                    TmpVal = Format(Val(StrVal), TmpFmt)
            End Select
        End If
        Return TmpVal
    End Function
    ''' <summary>
    ''' Splits an A1-style address into a 1-based row and column: everything before the first digit
    ''' is the column letters, and the rest is the row. "B12" gives column 66 - 64 = 2 and row 12;
    ''' "AB3" gives column 1 * 26 + 2 = 28 and row 3.
    ''' </summary>
    Private Sub XlsRowCol(StrVal As String, ByRef RowVal As Integer, ByRef ColVal As Integer)
        StrVal = StrVal.ToUpper
        Dim PosWrt As Integer = 0
        For StrCnt As Integer = 0 To StrVal.Length - 1
            If IsNumeric(StrVal.Substring(StrCnt, 1)) Then
                PosWrt = StrCnt
                Exit For
            End If
        Next
        Dim ColStr As String = StrVal.Substring(0, PosWrt)
        Dim RowStr As String = StrVal.Substring(PosWrt)
        ' Only one or two column letters are handled; any other length leaves ColVal as it was
        ' passed in.
        Select Case ColStr.Length
            Case 1
                ColVal = Asc(ColStr) - 64
            Case 2
                Dim ftlVal = ColStr.Substring(0, 1)
                Dim sndVal = ColStr.Substring(1, 1)
                Dim ftnVal As Integer = Asc(ftlVal) - 64
                Dim sdnVal As Integer = Asc(sndVal) - 64
                ColVal = ftnVal * 26 + sdnVal
        End Select
        RowVal = CInt(RowStr)
    End Sub
#End Region

End Class
