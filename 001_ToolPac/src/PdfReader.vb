' Converts one page of a PDF into a list of drawing objects. Paths become solid hatches and
' polylines, rounded paths can become circles or arcs, text runs become MText, and images are
' saved as files next to the PDF. ReadFile loads the module state (options, background colour,
' file and page) and passes the page to ProcessPageNew. ProcessPageNew fills the shared ObjLst in
' passes: extraction, optional horizontal and then vertical merging of adjoining image tiles, OCR
' of images through tesseract.exe, replacement of images by vectorised blocks through
' imagvect.exe, and joining of stacked text into paragraphs. PDF display coordinates have Y
' growing downward, so every point is mapped with Y negated. Image files made redundant by merging
' or vectorising are collected and deleted at the end.
#Region "Imports directives"
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports O2S.Components.PDF4NET
Imports O2S.Components.PDF4NET.Graphics
Imports O2S.Components.PDF4NET.Graphics.Shadings
#End Region

Partial Public Module PdfReader

    ''' <summary>
    ''' One word found by OCR, in drawing units: its box corners, box size and text. RotAng is set
    ''' to 0 for every word.
    ''' </summary>
    Private Structure ImgOcrType
        Friend TopLft As Point3d
        Friend BotRgt As Point3d
        Friend BoxHgt As Double
        Friend BoxWid As Double
        Friend TxtStr As String
        Friend RotAng As Double
    End Structure

    ''' <summary>
    ''' Pairs a position, rounded to 0.1, with the index of its object in ObjLst, so a sorted list
    ''' of positions still leads back to the original entry.
    ''' </summary>
    Private Structure PntIndType
        Friend InsPnt As Point3d
        Friend ArrInd As Integer
    End Structure
    ''' <summary>
    ''' Options given to ReadFile and kept in CurSpc for every pass over the page.
    ''' </summary>
    Public Structure ProcSpecs
        Dim BakSol As Boolean    ' Process background pages
        Dim CnvRnd As Boolean    ' Convert rounded corners in polylines
        Dim ImgCon As Boolean    ' Save the image contents only
        Dim ImgExt As String     ' Extension for converted images
        Dim ImgVec As Boolean    ' Save an image as a PDF
        Dim ImpFil As Boolean    ' Import PDF file
        Dim ImpImg As Boolean    ' Import images
        Dim ImgOcr As Boolean    ' Import OCR text
        Dim ImpPth As Boolean    ' Import paths
        Dim ImpTxt As Boolean    ' Import text
        Dim SubFol As String     ' Full path to conversions subfolder
        Dim TotPix As Integer    ' Maximum image dimension of an image
        Dim TxtPar As Boolean    ' Highlite parameter prompts in text
        Dim UseWgt As Boolean    ' Use the style weights
    End Structure

#Region "Fields"
    ''' <summary>
    ''' These fields are module-wide and carry state from ReadFile into ProcessPageNew and its
    ''' helpers, so each ReadFile call resets them for the next page.
    ''' </summary>
    Private CurSpc As ProcSpecs
    ''' <summary>
    ''' Background colour packed the same way ColorNumber packs colours, so fill colours can be
    ''' compared with it directly.
    ''' </summary>
    Private BakRgb As Integer = 0
    ''' <summary>
    ''' Objects produced for the current page. ReadFile returns this list, and ProcessPageNew may
    ''' replace it with a rebuilt list.
    ''' </summary>
    Private ObjLst As New List(Of Object)
    Private ImgLst As New List(Of Bitmap)
    Private CurFil As String = ""
    Private CurPag As Integer = 0
    Private PdfPag As PDFFile.PDFImportedPage = Nothing
#End Region

#Region "Methods"
    ''' <summary>
    ''' Reads page PagNum, counted from one, of PdfFil and returns the converted objects. The caller
    ''' receives the module's list itself, so a later ReadFile clears it unless ProcessPageNew has
    ''' replaced the field with a new list in the meantime.
    ''' </summary>
    Public Function ReadFile(PdfFil As String,
                             PagNum As Integer,
                             PrcSpc As PdfReader.ProcSpecs,
                             Optional UseMat As Drawing2D.Matrix = Nothing) As List(Of Object)
        Dim BakClr As System.Drawing.Color

        ' Setup
        ObjLst.Clear()
        ImgLst.Clear()
        BakClr = BackColor(ActEdt())
        ' VB's RGB packs red + green*256 + blue*65536. Fills with exactly this value are dropped
        ' later unless BakSol is set.
        BakRgb = RGB(BakClr.R, BakClr.G, BakClr.B)
        CurFil = PdfFil
        CurPag = PagNum
        CurSpc = PrcSpc
        ' FileShare.ReadWrite lets the PDF be read while another program has it open for writing.
        Using sr = New FileStream(PdfFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using doc As PDFDocument = New PDFDocument(sr)
                doc.SerialNumber = My.Resources.PdfNetSer
                ' Pages are indexed from zero, so PagNum 1 reads the first page.
                PdfPag = CType(doc.Pages(PagNum - 1), PDFFile.PDFImportedPage)
                ProcessPageNew(PdfPag)
            End Using
        End Using
        Return ObjLst
    End Function

    ''' <summary>
    ''' Samples the cubic Bezier with control points FrmPt1 to FrmPt4 in power form. Tst1 to Tst3
    ''' (and TsY1 to TsY3) are the coefficients of t, t² and t³, so t = 0 gives FrmPt1 and t = 1
    ''' gives FrmPt4. The Z of the inputs is ignored and every result has Z 0.
    ''' </summary>
    Private Function BezierCurve(FrmPt1 As Point3d,
                                 FrmPt2 As Point3d,
                                 FrmPt3 As Point3d,
                                 FrmPt4 As Point3d) As List(Of Point3d)
        Dim CurX As Double
        Dim CurY As Double
        Dim RetLst As New List(Of Point3d)
        Dim Tst1 As Double
        Dim Tst2 As Double
        Dim Tst3 As Double
        Dim TsY1 As Double
        Dim TsY2 As Double
        Dim TsY3 As Double
        ' Coefficients: c = 3(P2-P1), b = 3(P3-P2)-c and a = (P4-P1)-c-b. For example, X values 0,
        ' 1, 2 and 3 give c = 3, b = 0 and a = 0, the straight line x = 3t.
        Tst1 = 3 * (FrmPt2.X - FrmPt1.X)
        Tst2 = 3 * (FrmPt3.X - FrmPt2.X) - Tst1
        Tst3 = (FrmPt4.X - FrmPt1.X) - Tst1 - Tst2
        TsY1 = 3 * (FrmPt2.Y - FrmPt1.Y)
        TsY2 = 3 * (FrmPt3.Y - FrmPt2.Y) - TsY1
        TsY3 = (FrmPt4.Y - FrmPt1.Y) - TsY1 - TsY2
        Dim k As Double = 0
        Do
            CurX = Tst3 * k ^ 3 + Tst2 * k ^ 2 + Tst1 * k + FrmPt1.X
            CurY = TsY3 * k ^ 3 + TsY2 * k ^ 2 + TsY1 * k + FrmPt1.Y
            RetLst.Add(New Point3d(CurX, CurY, 0))
            ' Adding 0.1 ten times gives a value just below 1, so a sample near t = 1 is still
            ' taken before k passes 1. That makes 11 points, and the first one equals FrmPt1.
            k += 0.1
        Loop Until k > 1
        Return RetLst
    End Function

    ''' <summary>
    ''' Converts a PDF colour to a VB RGB integer according to its colour space. Nothing gives 0,
    ''' which is black.
    ''' </summary>
    Private Function ColorNumber(PdfCol As PDFColor) As Long
        Dim BluVal As Integer
        Dim GrnVal As Integer
        Dim RedVal As Integer
        Dim RetVal As Long = 0
        Dim TstGry As PDFGrayColor
        Dim TstRgb As PDFRgbColor
        If PdfCol Is Nothing Then Return RetVal
        If PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.DeviceGray Then
            TstGry = CType(PdfCol, PDFGrayColor)
            ' The gray level from 0 to 1 is scaled to 0 to 255 on all three channels. For example,
            ' 0.5 gives 128 on each channel because CInt rounds half to even.
            RetVal = RGB(CInt(TstGry.G * 255), CInt(TstGry.G * 255), CInt(TstGry.G * 255))
        ElseIf PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.DeviceCMYK Then
            Dim TstCmy = CType(PdfCol, PDFCmykColor)
            Dim TmpCyn As Integer = CInt(TstCmy.C * 255)
            Dim TmpMag As Integer = CInt(TstCmy.M * 255)
            Dim TmpYel As Integer = CInt(TstCmy.Y * 255)
            Dim TmpBlk As Integer = CInt(TstCmy.K * 255)
            ' CMYK to RGB as channel = (255 - ink) * (255 - K) \ 255. For example, C 0, M 0.5, Y 1
            ' and K 0.2 give 204, 101 and 0. Full black skips the formula and returns 0.
            If TmpBlk <> 255 Then
                RedVal = ((255 - TmpCyn) * (255 - TmpBlk)) \ 255
                GrnVal = ((255 - TmpMag) * (255 - TmpBlk)) \ 255
                BluVal = ((255 - TmpYel) * (255 - TmpBlk)) \ 255
                RetVal = RGB(RedVal, GrnVal, BluVal)
            Else
                RetVal = RGB(0, 0, 0)
            End If
        ElseIf PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.ICCBased Then
            Dim TstIcc As PDFICCColor = CType(PdfCol, PDFICCColor)
            ' A single component is read as gray; otherwise the first three components are read as
            ' red, green and blue.
            If TstIcc.ColorComponents.Length = 1 Then
                RetVal = RGB(CInt(TstIcc.ColorComponents(0) * 255),
                             CInt(TstIcc.ColorComponents(0) * 255),
                             CInt(TstIcc.ColorComponents(0) * 255))
            Else
                RetVal = RGB(CInt(TstIcc.ColorComponents(0) * 255),
                             CInt(TstIcc.ColorComponents(1) * 255),
                             CInt(TstIcc.ColorComponents(2) * 255))
            End If
        ElseIf PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.Separation Then
            Dim TstSep As PDFSeparationColor = CType(PdfCol, PDFSeparationColor)
            ' The tint becomes a gray level: tint 1 gives black, tint 0 gives white, and tint 0.25
            ' gives 191.
            Dim TmpInt As Short = CShort(255 - (TstSep.Tint * 255))
            RetVal = RGB(TmpInt, TmpInt, TmpInt)
        ElseIf PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.CalRGB Then
            Dim TstCalRgb As PDFCalRgbColor = CType(PdfCol, PDFCalRgbColor)
            RetVal = RGB(CInt(TstCalRgb.Red), CInt(TstCalRgb.Green), CInt(TstCalRgb.Blue))
        Else
            ' Any other colour space is cast to an RGB colour.
            TstRgb = CType(PdfCol, PDFRgbColor)
            RetVal = RGB(TstRgb.R, TstRgb.G, TstRgb.B)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Sort comparer: higher Y comes first, and for equal Y the smaller X comes first. With the
    ''' negated Y axis this gives the top row first, read left to right. For example, (5,-10) comes
    ''' before (0,-20), and (0,-10) comes before (5,-10).
    ''' </summary>
    Private Function CompPntInd(ImgOne As PntIndType, ImgTwo As PntIndType) As Integer
        If ImgOne.InsPnt.Y = ImgTwo.InsPnt.Y AndAlso ImgOne.InsPnt.X = ImgTwo.InsPnt.X Then Return 0
        If ImgOne.InsPnt.Y > ImgTwo.InsPnt.Y Then
            Return -1
        Else
            If ImgOne.InsPnt.Y = ImgTwo.InsPnt.Y Then
                If ImgOne.InsPnt.X < ImgTwo.InsPnt.X Then
                    Return -1
                Else
                    Return 1
                End If
            Else
                Return 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Distance in the plane from the X and Y differences; for example, (0,0) to (3,4) gives 5.
    ''' </summary>
    Private Function DistanceX(Point1 As Point3d, Point2 As Point3d, Optional Use3D As Boolean = False) As Double
        Dim DifVer As Double
        Dim DifHor As Double
        DifHor = Point2.X - Point1.X
        DifVer = Point2.Y - Point1.Y
        Return Math.Sqrt(DifVer * DifVer + DifHor * DifHor)
    End Function

    ''' <summary>
    ''' Wraps text in an MText font group {\fName;text}. PDF base-font names are mapped to Windows
    ''' font names, with |b1 and |i1 as bold and italic flags. For example, "Times-Bold" gives
    ''' {\fTimes New Roman|b1;text}.
    ''' </summary>
    Private Function FontTextBuild(FntNam As String,
                                   TxtStr As String) As String
        Dim RetStr As String
        Select Case FntNam
            Case "Helvetica"
                FntNam = "Arial"
            Case "Times"
                FntNam = "Times New Roman"
            Case "Times-Bold"
                FntNam = "Times New Roman|b1"
            Case "Times-BoldItalic"
                FntNam = "Times New Roman|b1|i1"
            Case "Times-Italic"
                FntNam = "Times New Roman|i1"
            Case "Times-Roman"
                FntNam = "Times New Roman"
            ' Other names are cleaned step by step, and the order matters. Separators are removed
            ' before the family renames, SwitzerlandNarrow is handled before Switzerland, and
            ' BoldItalic before Bold so it is not split. For example, "Arial-BoldMT" becomes
            ' "Arial-Bold", then "ArialBold", then "Arial|b1".
            Case Else
                FntNam = FntNam.Replace("Normal", "")
                FntNam = FntNam.Replace("MT", "")
                FntNam = FntNam.Replace("PS", "")
                FntNam = FntNam.Replace("0", "")
                FntNam = FntNam.Replace("-", "")
                FntNam = FntNam.Replace(",", "")
                FntNam = FntNam.Replace("ArialNarrow", "Arial Narrow")
                FntNam = FntNam.Replace("CenturyGothic", "Century Gothic")
                FntNam = FntNam.Replace("CourierNew", "Courier New")
                FntNam = FntNam.Replace("Helvetica", "Arial")
                FntNam = FntNam.Replace("SwitzerlandNarrow", "Arial Narrow")
                FntNam = FntNam.Replace("Switzerland", "Arial")
                FntNam = FntNam.Replace("TimesNewRoman", "Times New Roman")
                FntNam = FntNam.Replace("TimesRoman", "Times New Roman")
                FntNam = FntNam.Replace("NetworkEngineer2NE2", "Wingdings")
                FntNam = FntNam.Replace("Wingdings2", "Wingdings 2")
                FntNam = FntNam.Replace("BoldItalic", "|b1|i1")
                FntNam = FntNam.Replace("Bold", "|b1")
                FntNam = FntNam.Replace("Italic", "|i1")
        End Select
        If FntNam = "TimesBold" Then FntNam = "Times New Roman|b1"
        RetStr = "{\f"
        RetStr &= FntNam
        RetStr &= ";"
        ' The text is trimmed here; the caller doubles backslashes before passing it in.
        RetStr &= TxtStr.Trim
        RetStr &= "}"
        Return RetStr
    End Function

    ''' <summary>
    ''' Lists every image in ObjLst with its index and its insertion point rounded to 0.1. DsInd is
    ''' a structure, so each Add stores its own copy and the same variable can be reused.
    ''' </summary>
    Private Function GetImages(ObjLst As List(Of Object)) As List(Of PntIndType)
        Dim DsInd As New PntIndType
        Dim ImgCol As New List(Of PntIndType)

        For LopCnt As Integer = 0 To ObjLst.Count - 1
            Dim CurObj As Object = ObjLst(LopCnt)
            If TypeOf CurObj Is GenTypeDef.DsImageX Then
                Dim CurImg As GenTypeDef.DsImageX = CType(CurObj, GenTypeDef.DsImageX)
                DsInd.ArrInd = LopCnt
                DsInd.InsPnt = New Point3d(Math.Round(CurImg.InsPnt.X, 1), Math.Round(CurImg.InsPnt.Y, 1), 0)
                ImgCol.Add(DsInd)
            End If
        Next

        Return ImgCol
    End Function

    ''' <summary>
    ''' Maps a PDF display point to drawing coordinates by negating Y; for example, (10,20) becomes
    ''' (10,-20,0).
    ''' </summary>
    Private Function Pdf2Pnt(PdfPnt As O2S.Components.PDF4NET.PDFPoint) As Point3d
        Return New Point3d(0 + PdfPnt.X, 0 - PdfPnt.Y, 0)
    End Function

    ''' <summary>
    ''' Runs every conversion pass on one page and appends the results to ObjLst. The passes after
    ''' extraction work on images already in ObjLst and may rebuild the list, so image indices are
    ''' collected again with GetImages before each pass.
    ''' </summary>
    Private Sub ProcessPageNew(PdfPag As PDFFile.PDFImportedPage)
        Dim PagPer As Integer = 0
        Dim PagPer1 As Integer = 0
        Dim msg As String = "DS> Extracting ..."

        ' Set to True once an image has been saved. The merge, OCR and vectorise passes run only
        ' when it is set.
        Dim bIncImg = False
        ' Image files made redundant by merging or vectorising; they are deleted after all passes.
        Dim FilLst As New List(Of String)
        SupExtImage.FormatByExt(CurSpc.ImgExt) ' for image drawing object

        ' "[File]" in the subfolder option becomes the PDF's base name, and the result is added to
        ' the PDF's folder with no separator in between. For example, folder Docs, file plan.pdf
        ' and SubFol "\[File]" give "Docs\plan".
        Dim SubFol As String = CurSpc.SubFol.Replace("[File]", Path.GetFileNameWithoutExtension(CurFil))
        Dim FilDir As String = Path.GetDirectoryName(CurFil) + SubFol
        Dim FilNam As String = Path.GetFileNameWithoutExtension(CurFil).Trim

        ' Shows the status line; later passes add their stage names to msg.
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), msg, False)

        Dim pageObjectCollection As PDFPageObjectCollection = PdfPag.ExtractPageObjects()

        ' *** Extract all the shapes from a page
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", 100)

        For Each pdfOb As Object In pageObjectCollection
            ' An object with no usable layer name goes to layer 0.
            Dim CurLayer As String = IIf(SupExtStrings.IsValid(pdfOb.LayerName.ToString), pdfOb.LayerName, "0")

            '* process supported objects
            If TypeOf pdfOb Is PDFImagePageObject Then
                If CurSpc.ImpImg Then
                    Dim pdfObImg As PDFImagePageObject = CType(pdfOb, PDFImagePageObject)
                    ' The test is on pixel count. A 10 by 10 image with TotPix 100 is not greater,
                    ' so it is dropped with no file and no object.
                    If pdfObImg.Image.Height * pdfObImg.Image.Width > CurSpc.TotPix Then
                        Dim ImgNam As String = FilDir & "/" & FilNam
                        ' The name pattern is "Base (page-tag).ext", with slashes removed from the
                        ' tag and commas turned into hyphens. For example, page 3, tag "/Im1" and
                        ' ImgExt PNG give "plan (003-Im1).png".
                        ImgNam &= " (" + Format(CurPag, "000") + "-" & pdfObImg.Image.Tag.Replace("/", "") & ")"
                        ImgNam = ImgNam.Replace(",", "-") + "." & CurSpc.ImgExt.ToLower

                        ' Bounds whose lower Y is above the upper Y are treated as an upside-down
                        ' image, so the bitmap is flipped vertically before it is saved.
                        If pdfObImg.PDFBounds.LLY > pdfObImg.PDFBounds.URY Then
                            pdfObImg.Image.RotateFlip(RotateFlipType.RotateNoneFlipY)
                        End If

                        ' save the image object
                        Dim DsImgObj As New GenTypeDef.DsImageX
                        DsImgObj.ImgFil = ImgNam
                        '  insertion point
                        DsImgObj.InsPnt.X = 0 + pdfObImg.DisplayBounds.Left
                        ' The insertion point is the lower-left corner; for example, display Top
                        ' 100 and Height 50 give Y -150.
                        DsImgObj.InsPnt.Y = 0 - (pdfObImg.DisplayBounds.Top + pdfObImg.DisplayBounds.Height)
                        ' width and height
                        DsImgObj.Width = pdfObImg.DisplayBounds.Width
                        DsImgObj.Height = pdfObImg.DisplayBounds.Height

                        ' On landscape pages, an image with orientation 0 is turned 270 degrees
                        ' and its width and height are swapped. An orientation of 90 keeps the
                        ' portrait placement.
                        If (PdfPag.Orientation = PDFPageOrientation.Landscape) Then
                            If (pdfObImg.Orientation = 0) Then
                                pdfObImg.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                                DsImgObj.InsPnt.X = 0 + pdfObImg.DisplayBounds.Left
                                DsImgObj.InsPnt.Y = 0 - pdfObImg.DisplayBounds.Width
                                DsImgObj.Width = pdfObImg.DisplayBounds.Height
                                DsImgObj.Height = pdfObImg.DisplayBounds.Width
                            ElseIf (pdfObImg.Orientation = 90) Then
                                DsImgObj.InsPnt.X = 0 + pdfObImg.DisplayBounds.Left
                                DsImgObj.InsPnt.Y = 0 - (pdfObImg.DisplayBounds.Top + pdfObImg.DisplayBounds.Height)
                                DsImgObj.Width = pdfObImg.DisplayBounds.Width
                                DsImgObj.Height = pdfObImg.DisplayBounds.Height
                            End If
                        End If

                        DsImgObj.Layer = CurLayer

                        ' Creates the output folder when needed; an existing folder is left as it
                        ' is.
                        Directory.CreateDirectory(FilDir)

                        ' A 1-bit image is redrawn on a full-colour bitmap so white can be made
                        ' transparent, and the object is flagged UseTrn. Other images are saved as
                        ' they are.
                        If bIncImg = True AndAlso pdfObImg.Image.PixelFormat = System.Drawing.Imaging.PixelFormat.Format1bppIndexed Then
                            Using bmpSave2 As New Bitmap(pdfObImg.Image.Width, pdfObImg.Image.Height)
                                Using gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmpSave2)
                                    gr.DrawImage(pdfObImg.Image, New System.Drawing.Point(0, 0))
                                    bmpSave2.MakeTransparent(System.Drawing.Color.White)
                                End Using

                                SupExtImage.SaveByStream(bmpSave2, ImgNam)
                            End Using
                            DsImgObj.UseTrn = True
                        Else
                            SupExtImage.SaveByStream(pdfObImg.Image, ImgNam)
                        End If
                        ObjLst.Add(DsImgObj)

                        bIncImg = True
                    End If
                End If

            ElseIf TypeOf pdfOb Is PDFPathPageObject Then
                ' PthList holds one point list per subpath. PthEnts refers to the list being
                ' built, so adding to PthEnts fills that entry in PthList.
                Dim PthEnts As New List(Of Point3d)
                Dim PthList As New List(Of List(Of Point3d))
                Dim pdfPathObj As PDFPathPageObject = CType(pdfOb, PDFPathPageObject)

                For i = 0 To pdfPathObj.PathOperators.Length - 1
                    Select Case pdfPathObj.PathOperators(i)

                        '* most likely a polyline with bulges, curve continues
                        Case PDFPathPageObjectOperatorType.BezierCurve
                            ' Cubic curve from the current point. Its samples start with that
                            ' point again, and the exact end point is added after them.
                            Dim Pnt1 As Point3d = PthEnts(PthEnts.Count - 1) ' previous point
                            Dim Pnt2 As Point3d = Pdf2Pnt(pdfPathObj.PathPoints(i)(0))
                            Dim Pnt3 As Point3d = Pdf2Pnt(pdfPathObj.PathPoints(i)(1))
                            Dim Pnt4 As Point3d = Pdf2Pnt(pdfPathObj.PathPoints(i)(2))

                            PthEnts.AddRange(BezierCurve(Pnt1, Pnt2, Pnt3, Pnt4).ToArray)
                            PthEnts.Add(Pnt4)

                            '* ready for a close command
                        Case PDFPathPageObjectOperatorType.ClosePath
                            ' Closing repeats the first point of the subpath being built. The
                            ' closed test further down turns that repeat into the Closed flag.
                            PthEnts.Add(PthEnts(0))

                            '* beginning of a polyline
                        Case PDFPathPageObjectOperatorType.LineTo
                            If (i = 0) AndAlso (PthEnts Is Nothing) Then
                                PthList.Add(New List(Of Point3d))
                                PthEnts = PthList.Item(PthList.Count - 1)
                                PthEnts.Add(Pdf2Pnt(pdfPathObj.PathPoints(i)(0)))
                            Else
                                PthEnts.Add(Pdf2Pnt(pdfPathObj.PathPoints(i)(0)))
                            End If

                            '* beginning of a polyline
                        Case PDFPathPageObjectOperatorType.MoveTo
                            ' Each MoveTo starts a new subpath, which later becomes one polyline
                            ' or one hatch loop.
                            PthList.Add(New List(Of Point3d))
                            PthEnts = PthList.Item(PthList.Count - 1)
                            PthEnts.Add(Pdf2Pnt(pdfPathObj.PathPoints(i)(0)))

                            '* add a rectangle
                        Case PDFPathPageObjectOperatorType.Rectangle
                            ' A rectangle is added to the current subpath and starts a new one
                            ' only when none exists yet.
                            If PthList.Count = 0 Then
                                PthList.Add(New List(Of Point3d))
                                PthEnts = PthList.Item(PthList.Count - 1)
                            End If
                            ' Five points trace the rectangle from its two corners and back. For
                            ' example, corners (0,0) and (10,5) give (0,0), (0,-5), (10,-5),
                            ' (10,0) and (0,0).
                            PthEnts.Add(Pdf2Pnt(pdfPathObj.PathPoints(i)(0)))
                            PthEnts.Add(New Point3d(pdfPathObj.PathPoints(i)(0).X, 0 - pdfPathObj.PathPoints(i)(1).Y, 0))
                            PthEnts.Add(Pdf2Pnt(pdfPathObj.PathPoints(i)(1)))
                            PthEnts.Add(New Point3d(pdfPathObj.PathPoints(i)(1).X, 0 - pdfPathObj.PathPoints(i)(0).Y, 0))
                            PthEnts.Add(Pdf2Pnt(pdfPathObj.PathPoints(i)(0)))

                            '* most likely a bulged polyline, following is third point in the series
                        Case PDFPathPageObjectOperatorType.V
                            ' PDF "v" operator: the first control point is the current point.
                            Dim Pnt1 As Point3d = PthEnts(PthEnts.Count - 1) ' previously added point is repeated
                            Dim Pnt2 As Point3d = PthEnts(PthEnts.Count - 1)
                            Dim Pnt3 As Point3d = Pdf2Pnt(pdfPathObj.PathPoints(i)(0))
                            Dim Pnt4 As Point3d = Pdf2Pnt(pdfPathObj.PathPoints(i)(1))

                            PthEnts.AddRange(BezierCurve(Pnt1, Pnt2, Pnt3, Pnt4).ToArray)
                            PthEnts.Add(Pnt4)

                        Case PDFPathPageObjectOperatorType.Y
                            ' PDF "y" operator: the second control point is the end point itself.
                            Dim Pnt1 As Point3d = PthEnts(PthEnts.Count - 1) ' previously added point is repeated
                            Dim Pnt2 As Point3d = Pdf2Pnt(pdfPathObj.PathPoints(i)(0))
                            Dim Pnt3 As Point3d = Pdf2Pnt(pdfPathObj.PathPoints(i)(1))
                            Dim Pnt4 As Point3d = Pdf2Pnt(pdfPathObj.PathPoints(i)(1))

                            PthEnts.AddRange(BezierCurve(Pnt1, Pnt2, Pnt3, Pnt4).ToArray)
                            PthEnts.Add(Pnt4)

                    End Select
                Next

                '* set the hatch from the path object
                If CurSpc.ImpFil AndAlso pdfPathObj.FillColor IsNot Nothing And PthList.Count > 0 Then
                    Dim ColNum As Long = ColorNumber(pdfPathObj.FillColor)
                    Dim SolFil As Boolean = True
                    ' A fill becomes a SOLID hatch: the first subpath is the outer loop and any
                    ' later subpaths are inner loops. A fill with the same colour as the
                    ' background is dropped unless BakSol is set.
                    If CurSpc.BakSol = False AndAlso ColNum = BakRgb Then
                        SolFil = False
                    End If

                    If SolFil = True Then
                        Dim DsHatObj As New GenTypeDef.DsHatchX
                        DsHatObj.Color = ColNum
                        DsHatObj.HpName = "SOLID"
                        DsHatObj.HpScale = 1
                        DsHatObj.Layer = CurLayer

                        '* set the polylines
                        DsHatObj.PtsOut = New List(Of List(Of GenTypeDef.PointXYZ))
                        DsHatObj.PtsOut.Add(GenTypeDef.P3D2XYZ(PthList(0)))
                        If PthList.Count > 1 Then
                            '* initialize the object
                            DsHatObj.PtsInn = New List(Of List(Of GenTypeDef.PointXYZ))
                            '* add the interior polylines
                            For LopCnt As Integer = 1 To PthList.Count - 1
                                DsHatObj.PtsInn.Add(GenTypeDef.P3D2XYZ(PthList(LopCnt)))
                            Next
                        End If

                        ' save the object
                        ObjLst.Add(DsHatObj)
                    End If
                End If

                '* translate the path into DSI (only anonymous polyline)
                If CurSpc.ImpPth AndAlso pdfPathObj.StrokeColor IsNot Nothing Then
                    ' Each subpath of a stroked path becomes its own object.
                    For Each PthEnts In PthList
                        Dim ClsLin As Boolean = False

                        '* redefine if closed through proximity
                        If PthEnts.Count > 2 AndAlso SupGenMath.PntEqual(PthEnts(0), PthEnts(PthEnts.Count - 1), False, 0.00000001) Then
                            PthEnts.RemoveAt(PthEnts.Count - 1)
                            ClsLin = True
                        End If

                        '* not adding duplicate points (will create a bulge zero)
                        If PthEnts.Count > 1 Then
                            ' RepObj stays True unless a circle or an arc replaces the polyline.
                            Dim RepObj As Boolean = True
                            Dim ColNum As Long = ColorNumber(pdfPathObj.StrokeColor)

                            '' set the anonymous polyline object
                            Dim DsPlnObj As New GenTypeDef.DsPolylineX
                            ' The arrays are sized to the vertex count. VtxPts is then replaced by
                            ' the converted point array, while bulges and widths keep their
                            ' default values.
                            ReDim DsPlnObj.VtxPts(PthEnts.Count - 1)
                            ReDim DsPlnObj.HorBul(PthEnts.Count - 1)
                            ReDim DsPlnObj.WidBeg(PthEnts.Count - 1)
                            ReDim DsPlnObj.WidEnd(PthEnts.Count - 1)
                            DsPlnObj.VtxPts = GenTypeDef.P3D2XYZ(PthEnts.ToArray)
                            DsPlnObj.Closed = ClsLin
                            DsPlnObj.Color = ColNum
                            DsPlnObj.Linetype = "Continuous"

                            DsPlnObj.Layer = CurLayer
                            ' The PDF line width is copied only when style weights are requested.
                            If CurSpc.UseWgt = True Then DsPlnObj.Width = pdfPathObj.LineWidth

                            '* try to convert some common shapes
                            If CurSpc.CnvRnd AndAlso PthEnts.Count > 4 Then
                                Dim CurArc As New GenCurve
                                Dim CurCir As New Point3d

                                ' get the area and length of the perimeter
                                Dim ObjAre As Double = SupExtPoint3d.Area(PthEnts)
                                Dim ObjLen As Double = SupExtPoint3d.Length(PthEnts, False)

                                '' see whether the object is a circle
                                If ClsLin = True Then
                                    ' A closed path is centred on its centroid. An open path uses
                                    ' the centre of the arc through its first, middle and last
                                    ' points; for 9 points the middle is index 4.
                                    CurCir = SupExtPoint3d.Centroid(PthEnts, SupExtPoint3d.CentroidMethod.Standard)
                                Else
                                    CurArc = New GenCurve(PthEnts(0), PthEnts(PthEnts.Count \ 2), PthEnts(PthEnts.Count - 1))
                                    CurCir = CurArc.CenPnt
                                End If

                                ' test whether the distances from the center are fairly constant
                                Dim SumDst As Double = 0, MaxDst As Double = Double.MaxValue, MinDst As Double = Double.MinValue
                                ' After this loop MaxDst holds the smallest and MinDst the largest
                                ' distance from the centre. Both must be within a Variance of 1 of
                                ' the average before a circle or arc is considered.
                                For Each CurPnt As Point3d In PthEnts
                                    Dim CurDst As Double = DistanceX(CurCir, CurPnt, False) ' via point statistics
                                    MaxDst = Math.Min(MaxDst, CurDst)
                                    MinDst = Math.Max(MinDst, CurDst)
                                    SumDst += CurDst
                                Next

                                Dim AvgDst As Double = SumDst / PthEnts.Count

                                ' identify circles
                                If SupGenDouble.Variance(AvgDst, MinDst) < 1 AndAlso
                                   SupGenDouble.Variance(AvgDst, MaxDst) < 1 Then
                                    ' A closed path is kept as a circle only if pi times the
                                    ' squared average distance also matches its absolute area. For
                                    ' example, an average distance of 10 expects an area of about
                                    ' 314.16.
                                    If ClsLin = True Then
                                        ' verification of circle by areas
                                        If SupGenDouble.Variance(Math.PI * (AvgDst ^ 2), Math.Abs(ObjAre)) <= 1 Then
                                            ' save as circle object
                                            Dim DsCirObj As New GenTypeDef.DsCircleX

                                            ' add properties 
                                            DsCirObj.CenPnt = GenTypeDef.P3D2XYZ(CurCir)
                                            ' The circle's radius is the average distance, not a
                                            ' three-point fit.
                                            DsCirObj.Radius = AvgDst
                                            DsCirObj.Color = DsPlnObj.Color
                                            DsCirObj.Layer = DsPlnObj.Layer

                                            '* add to the list
                                            ObjLst.Add(DsCirObj)
                                            RepObj = False
                                        End If
                                    Else
                                        ' verification of arc by area
                                        If Math.Abs(ObjAre) > 0.5 Then
                                            ' verification of arc by length
                                            If SupGenDouble.Variance(CurArc.ArcLen, ObjLen) < 1 Then
                                                ' save as arc object
                                                Dim DsArcObj As New GenTypeDef.DsArcX

                                                ' set the properties
                                                DsArcObj.CenPnt = GenTypeDef.P3D2XYZ(CurArc.CenPnt)
                                                ' The arc was accepted because the enclosed area is
                                                ' above 0.5 and the three-point arc's length matches
                                                ' the polyline length. It takes the fitted arc's
                                                ' centre, radius, end points and direction.
                                                DsArcObj.Radius = CurArc.Radius
                                                DsArcObj.BegPnt = GenTypeDef.P3D2XYZ(CurArc.BegPnt)
                                                DsArcObj.EndPnt = GenTypeDef.P3D2XYZ(CurArc.EndPnt)
                                                DsArcObj.ClkWis = CurArc.ClkWis
                                                DsArcObj.Color = DsPlnObj.Color
                                                DsArcObj.Layer = DsPlnObj.Layer

                                                '* add to the list
                                                ObjLst.Add(DsArcObj)
                                                RepObj = False
                                            End If
                                        End If
                                    End If

                                End If

                            End If

                            ' When no circle or arc replaced it, the polyline itself is kept.
                            If RepObj = True Then
                                '* save as polyline object
                                ObjLst.Add(DsPlnObj)
                            End If
                        End If
                    Next
                End If

            ElseIf TypeOf pdfOb Is PDFTextPageObject AndAlso
                   CurSpc.ImpTxt Then
                Dim pdfObTxt As PDFTextPageObject = CType(pdfOb, PDFTextPageObject)
                If SupExtStrings.IsValid(pdfObTxt.Text.Trim) Then
                    Dim DsText As New GenTypeDef.DsMtextX
                    ' The font size is scaled by 0.725 to give the text height, or by 0.49 for
                    ' font names containing Courier. For example, size 10 gives 7.25, or 4.9 for
                    ' Courier.
                    Dim TxtAdj As Single = 0.725
                    If pdfObTxt.FontName IsNot Nothing Then
                        ' workaround for now (1/2) al fonts in Courier
                        If pdfObTxt.FontName.Contains("Courier") Then
                            TxtAdj = 0.49
                        End If
                        ' Backslashes are doubled because MText reads a backslash as the start of
                        ' a format code. A known font name also wraps the text in a font group.
                        DsText.Text = FontTextBuild(pdfObTxt.FontName, pdfObTxt.Text.Replace("\", "\\"))
                    Else
                        DsText.Text = pdfObTxt.Text.Replace("\", "\\")
                    End If
                    ' DWG/DXF size X2; and explicit conversion
                    DsText.InsPnt.X = 0 + pdfObTxt.DisplayBounds.Left
                    ' Text is placed at the top of its display box, with Y negated.
                    DsText.InsPnt.Y = 0 - pdfObTxt.DisplayBounds.Top ' -- workaround

                    DsText.Height = pdfObTxt.ScaledFontSize * TxtAdj
                    DsText.BoxHgt = pdfObTxt.DisplayBounds.Height
                    DsText.BoxWid = pdfObTxt.DisplayBounds.Width
                    ' Each text starts as one line; the paragraph pass can increase NumLin.
                    DsText.NumLin = 1
                    DsText.Rotation = pdfObTxt.Orientation
                    DsText.Layer = CurLayer

                    ' The text colour comes from the fill colour; Nothing gives black.
                    DsText.Color = ColorNumber(pdfObTxt.FillColor)

                    ' save the object and layer
                    ObjLst.Add(DsText)
                End If

            End If

            '* progress bar
            PagPer += 1
            ' The bar moves once per whole-percent step. For example, with 250 objects the first
            ' step comes at the second object, because 0.8 rounds to 1.
            Dim PagNew As Integer = CInt((PagPer / pageObjectCollection.Count * 100))
            If PagNew > PagPer1 Then
                SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                PagPer1 = PagNew
            End If

        Next

        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        '* consolidate the images horizontally (a image by image scan)
        If bIncImg = True And CurSpc.ImgCon = True Then
            ' Merging runs only when at least one image was saved and ImgCon is set.
            msg = msg.Replace(" ...", "") & ", Consolidating ..."
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), msg, False)

            ' create image collection and sort
            Dim ImgCol As List(Of PntIndType) = GetImages(ObjLst)
            ' A single image has nothing to merge with.
            If ImgCol.Count > 1 Then

                PagPer = 0 : PagPer1 = 0 : Dim PrcPer As Integer = 0
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Horizontal: ", 100)

                Dim HgtTol As Double = 0.1
                ' The work is done on an array copy, so merged anchors can be written back by
                ' index while ImgCol still points to the original positions.
                Dim ObjAry As Object() = ObjLst.ToArray
                Dim NewObj As New List(Of Object)

                ImgCol.Sort(AddressOf CompPntInd)

                ' The sorted tiles are walked with an anchor IntFrm and a candidate IntTo. A
                ' candidate that fits is pasted to the right of the anchor's bitmap, the anchor
                ' gets wider, the candidate is queued for removal, and IntTo moves on with the
                ' same anchor. Otherwise the candidate becomes the new anchor. For example, tiles
                ' at X 0, 100 and 200, each 100 wide, merge into one tile 300 wide.
                Dim EncDat As Boolean = False
                Dim IntFrm As Integer = 0
                Dim IntTo As Integer = 1
                While EncDat = False
                    Dim AddRmv As Boolean = False

                    ' The anchor is read again from ObjAry at every step, so after a merge the
                    ' next candidate is compared with the wider tile.
                    Dim ImgFrm As GenTypeDef.DsImageX = ObjAry(ImgCol(IntFrm).ArrInd)
                    Dim ImgTo As GenTypeDef.DsImageX = ObjAry(ImgCol(IntTo).ArrInd)
                    ' Tiles join only if their drawing heights are exactly equal, their bottom
                    ' edges lie within HgtTol (0.1) of each other and the candidate starts where
                    ' the anchor ends. The pixel heights must also match before the bitmaps are
                    ' pasted side by side.
                    If ImgFrm.Height = ImgTo.Height AndAlso
                        SupGenDouble.FuzzEqual(ImgFrm.InsPnt.Y, ImgTo.InsPnt.Y, HgtTol) AndAlso
                        SupGenDouble.FuzzEqual(ImgFrm.InsPnt.X + ImgFrm.Width, ImgTo.InsPnt.X, HgtTol) Then
                        Using bitFrm As System.Drawing.Bitmap = SupExtImage.LoadByStream(ImgFrm.ImgFil),
                          bitTo As Bitmap = SupExtImage.LoadByStream(ImgTo.ImgFil)
                            ' Bitmaps of different pixel heights stay separate even when their
                            ' drawing geometry matches.
                            If bitFrm.Height = bitTo.Height Then
                                Using bmpComb As New Bitmap(bitFrm.Width + bitTo.Width, bitFrm.Height)
                                    Using gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmpComb)
                                        gr.DrawImage(bitFrm, New System.Drawing.Point(0, 0))
                                        gr.DrawImage(bitTo, New System.Drawing.Point(bitFrm.Width, 0))
                                    End Using


                                    ' The combined bitmap overwrites the anchor's file; the
                                    ' candidate's file is deleted at the end through FilLst.
                                    SupExtImage.SaveByStream(bmpComb, ImgFrm.ImgFil)
                                End Using
                                ImgFrm.Width += ImgTo.Width

                                ObjAry(ImgCol(IntFrm).ArrInd) = ImgFrm
                                NewObj.Add(ImgTo)
                                AddRmv = True
                            End If
                        End Using
                    End If

                    If AddRmv = True Then
                        '* continue in path (no removal)
                        IntTo += 1
                    Else
                        '* remove and continue to next in list
                        IntFrm = IntTo
                        IntTo = IntFrm + 1
                    End If

                    '* exit when all processed
                    If IntTo = ImgCol.Count Then EncDat = True

                    '* progress
                    PrcPer = CInt(Math.Max(IntFrm, IntTo) / ImgCol.Count * 100)

                    If PrcPer > PagPer1 Then
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                        PagPer1 = PrcPer
                    End If
                End While

                '* transfer back to object list
                ObjLst = New List(Of Object)(ObjAry) ' rebuild the list

                ' remove the combined objects
                For Each NxtObj As Object In NewObj
                    Dim DsImg As GenTypeDef.DsImageX = NxtObj
                    ' Each merged-away file is recorded once for deletion, and Remove drops the
                    ' first entry in the rebuilt list that equals the merged tile.
                    SupExtStrings.CheckAdd(FilLst, DsImg.ImgFil)
                    ObjLst.Remove(NxtObj)
                Next

                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                ' create image collection
                ImgCol = GetImages(ObjLst)

                ' The rebuilt list has shifted indices, so the images are collected and sorted
                ' again before the vertical pass.
                If ImgCol.Count > 1 Then
                    '* sort the list
                    ImgCol.Sort(AddressOf CompPntInd)

                    '* consolidate the images vertically

                    PagPer = 0 : PagPer1 = 0 : PrcPer = 0
                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Vertical: ", 100)

                    ObjAry = ObjLst.ToArray
                    NewObj.Clear()

                    EncDat = False
                    IntFrm = 0
                    IntTo = 1
                    While EncDat = False
                        Dim AddRmv As Boolean = False

                        Dim ImgFrm As GenTypeDef.DsImageX = ObjAry(ImgCol(IntFrm).ArrInd)
                        Dim ImgTo As GenTypeDef.DsImageX = ObjAry(ImgCol(IntTo).ArrInd)
                        ' Vertical merging compares only the left edge and the drawing width, and
                        ' no vertical gap is checked. The next image in sort order with the same
                        ' left edge and width is added below the anchor.
                        If ImgFrm.Width = ImgTo.Width AndAlso
                           SupGenDouble.FuzzEqual(ImgFrm.InsPnt.X, ImgTo.InsPnt.X, HgtTol) Then
                            Using bitFrm As Bitmap = SupExtImage.LoadByStream(ImgFrm.ImgFil),
                              bitTo As Bitmap = SupExtImage.LoadByStream(ImgTo.ImgFil)
                                ' The pixel widths must also match before the bitmaps are stacked.
                                If bitFrm.Width = bitTo.Width Then
                                    Using bmpComb As New Bitmap(bitFrm.Width, bitFrm.Height + bitTo.Height)
                                        Using gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmpComb)
                                            gr.DrawImage(bitFrm, New System.Drawing.Point(0, 0))
                                            gr.DrawImage(bitTo, New System.Drawing.Point(0, bitFrm.Height))
                                        End Using

                                        SupExtImage.SaveByStream(bmpComb, ImgFrm.ImgFil)
                                    End Using
                                    ImgFrm.Height += ImgTo.Height
                                    ' The insertion point is the lower-left corner, so growing
                                    ' downward lowers Y by the added height. For example, an
                                    ' anchor at Y -100 with height 50 plus a 50-high tile below
                                    ' ends at Y -150 with height 100.
                                    ImgFrm.InsPnt.Y -= ImgTo.Height

                                    ObjAry(ImgCol(IntFrm).ArrInd) = ImgFrm
                                    NewObj.Add(ImgTo)
                                    AddRmv = True
                                End If
                            End Using
                        End If

                        If AddRmv = True Then
                            '* continue in path (no removal)
                            IntTo += 1
                        Else
                            '* remove and continue to next in list
                            IntFrm = IntTo
                            IntTo = IntFrm + 1
                        End If

                        '* exit when all processed
                        If IntTo = ImgCol.Count Then EncDat = True

                        '* progress
                        PrcPer = CInt(Math.Max(IntFrm, IntTo) / ImgCol.Count * 100)
                        If PrcPer > PagPer1 Then
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                            PagPer1 = PrcPer
                        End If
                    End While

                    '* transfer back to object list
                    ObjLst = New List(Of Object)(ObjAry) ' rebuild the list

                    ' remove the combined objects
                    For Each NxtObj As Object In NewObj
                        Dim DsImg As GenTypeDef.DsImageX = NxtObj
                        SupExtStrings.CheckAdd(FilLst, DsImg.ImgFil)
                        ObjLst.Remove(NxtObj)
                    Next

                    ' finish up
                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

                End If

            End If

        End If

        '* perform text recognition on images
        If bIncImg = True And CurSpc.ImgOcr = True Then
            ' OCR pass: each image is run through tesseract.exe with hOCR output, and the
            ' recognised words become MText objects added to the end of ObjLst. Adding at the end
            ' leaves the indices in ImgCol valid.
            msg = msg.Replace(" ...", "") & ", Characters ..."
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), msg, False)

            Dim ImgCol As List(Of PntIndType) = GetImages(ObjLst)

            If ImgCol.Count > 0 Then
                PagPer = 0 : PagPer1 = 0 : Dim PrcPer As Integer = 0
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", 100)
                For Each NxtImg As PntIndType In ImgCol
                    ' determine resulting width and height of scaled image
                    Dim DsImg As GenTypeDef.DsImageX = ObjLst(NxtImg.ArrInd)
                    Dim DwgSiz As System.Drawing.Size = SupExtImage.ImageSize(DsImg.ImgFil)
                    ' Drawing units per pixel, used to map pixel boxes back onto the image's
                    ' placement. For example, an image 200 units wide and 400 pixels wide gives
                    ' 0.5.
                    Dim WidFac As Double = DsImg.Width / DwgSiz.Width
                    Dim HgtFac As Double = DsImg.Height / DwgSiz.Height

                    ' *** temp variables ***
                    Dim fileImg As String = DsImg.ImgFil
                    Dim fileHtm As String

                    ' set the temp locations
                    Dim outputHtm As String = Path.GetTempPath + "tempfile" ' temp file without extension
                    ' Every image and every run uses the same temporary base name. The .html file
                    ' read below is expected under that base name.
                    Dim outputXml As String = outputHtm + ".xml"

                    '* first create the html file through Tesseract
                    ' *** html create ***
                    Using procImg As New Process
                        With procImg
                            .StartInfo.UseShellExecute = False
                            .StartInfo.RedirectStandardOutput = True
                            .StartInfo.CreateNoWindow = True
                            ' The arguments are the image path, the output base and the hocr
                            ' configuration, with each path in quotes.
                            .StartInfo.Arguments = SupExtStrings.InQuotes(fileImg, """") & " " &
                                                    SupExtStrings.InQuotes(outputHtm, """") & " " &
                                                    "hocr"
                            .StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath
                            '  path of the tesseract*.exe files
                            .StartInfo.FileName = "tesseract.exe"
                            .Start()       'start the process
                            .WaitForExit() 'make the thread sleep until we've got an exit code from the process
                        End With
                    End Using

                    ' converted html to xml
                    fileHtm = File.ReadAllText(outputHtm & ".html", System.Text.Encoding.Default).Substring(165).Replace(vbLf, vbNewLine)
                    ' A fixed-length leading part of the hOCR text is discarded and line feeds
                    ' become CRLF; the rest is saved as XML for parsing.
                    File.WriteAllText(outputXml, fileHtm, System.Text.Encoding.Default)

                    ' *** XML file parse ***
                    '
                    '* create the XML read object
                    Dim xmlrdr As New System.Xml.XmlDocument()
                    xmlrdr.XmlResolver = Nothing                 ' no external entities
                    xmlrdr.Load(outputXml)                       ' load the xml data
                    xmlrdr.Normalize()                           ' query the formated text

                    Dim xmlPgeDiv As Xml.XmlElement = xmlrdr.DocumentElement
                    Dim nsMgr As New Xml.XmlNamespaceManager(xmlrdr.NameTable)
                    ' The document's default namespace gets the prefix "body" so the XPath below
                    ' can match the namespaced div elements.
                    nsMgr.AddNamespace("body", xmlrdr.DocumentElement.NamespaceURI)

                    Dim DivAll As Xml.XmlNodeList
                    Dim DivPge As Integer = 0 ' first page defined by system
                    DivAll = xmlPgeDiv.SelectNodes(".//body:div", nsMgr)
                    For Each DivItm As Xml.XmlNode In DivAll
                        ' The first div found is skipped; words are read from the later ones.
                        If DivPge > 0 Then
                            Dim TxtElm As New ImgOcrType
                            Dim TxtObj As New List(Of ImgOcrType)
                            Dim TxtOfs As Integer = 0

                            '* temp code to review lines
                            Dim TxtStr As String = DivItm.InnerXml.Replace("class=""", "class='").Replace(""" id=", "' id=")
                            TxtStr = TxtStr.Replace("<em>", "").Replace("</em>", "") ' remove stress tags
                            ' Double quotes around class values become apostrophes so the searches
                            ' below can match class='ocrx_word. Each word span found is cut out up
                            ' to its closing tag.
                            While TxtStr.IndexOf("<span class", TxtOfs) > -1
                                '* add result line
                                TxtOfs = TxtStr.IndexOf("<span class='ocrx_word", TxtOfs)

                                If TxtOfs > -1 Then
                                    Dim TxtSeg As Integer = TxtStr.IndexOf("</span>", TxtOfs)
                                    ' All double quotes are removed from the span. The text after
                                    ' "bbox " is split on spaces, with ">" turned into a space, to
                                    ' give left, top, right and bottom in pixels followed by the
                                    ' word.
                                    Dim TxtLin As String = TxtStr.Substring(TxtOfs, TxtSeg - TxtOfs).Replace("""", "")

                                    '* extract the parameters
                                    Dim BndTxt As String = TxtLin.Substring(TxtLin.IndexOf("bbox ") + 5).Replace(">", " ")
                                    Dim BndLst As New List(Of String)
                                    BndLst.AddRange(BndTxt.Split(" "c)) ' left, top, right, bottom, text

                                    '* translate to drawing coords
                                    TxtElm.TopLft = New Point3d(DsImg.InsPnt.X + (CType(BndLst(0), Double) * WidFac),
                                                                DsImg.InsPnt.Y + DsImg.Height - (CType(BndLst(1), Double) * HgtFac),
                                                                0)
                                    ' Pixel Y runs down from the top of the image, while drawing Y
                                    ' runs up from its lower-left insertion point. For example,
                                    ' for an image at Y 0 that is 50 units high and 100 pixels
                                    ' tall, a pixel top of 20 maps to Y 40.
                                    TxtElm.BotRgt = New Point3d(DsImg.InsPnt.X + (CType(BndLst(2), Double) * WidFac),
                                                                DsImg.InsPnt.Y + DsImg.Height - (CType(BndLst(3), Double) * HgtFac),
                                                                0)
                                    ' Box sizes in drawing units, taken from the pixel
                                    ' differences.
                                    TxtElm.BoxHgt = (CType(BndLst(3), Double) * HgtFac) - (CType(BndLst(1), Double) * HgtFac) ' bottom/top delta
                                    TxtElm.BoxWid = (CType(BndLst(2), Double) * WidFac) - (CType(BndLst(0), Double) * WidFac) ' right/left delta
                                    ' Only &amp; is decoded; other entities stay as written.
                                    TxtElm.TxtStr = BndLst(4).Replace("&amp;", "&")
                                    TxtElm.RotAng = 0

                                    '* add and increment
                                    TxtObj.Add(TxtElm)
                                    ' The next search starts inside the closing tag just found,
                                    ' past this word.
                                    TxtOfs = TxtSeg + 6 ' increment to next search start
                                End If

                            End While

                            '* convert to mtext (no updates)
                            If TxtObj.Count > 0 Then
                                '* refine the fragments
                                Dim SptTol As Double = 1.0 ' determines direct addition based on y
                                ' SptTol is the Y tolerance for two words to count as one line.
                                ' WrdSpc is the gap allowed before the next word starts a new
                                ' text.
                                Dim WrdSpc As Double = 0.0
                                Dim DsText As New GenTypeDef.DsMtextX

                                ' new insertion point
                                DsText.Attach = 1
                                ' Attachment 1 anchors the text at its top-left corner, which
                                ' matches TopLft.
                                DsText.InsPnt = GenTypeDef.P3D2XYZ(TxtObj.Item(0).TopLft)
                                DsText.Height = TxtObj.Item(0).BoxHgt
                                DsText.Text = TxtObj.Item(0).TxtStr

                                Dim NewWid As Double = 0.0
                                NewWid = TxtObj.Item(0).BoxWid
                                ' The join distance is 1.75 times the average character width of
                                ' the text's first word. For example, a 20-unit box holding 4
                                ' characters gives 8.75.
                                WrdSpc = NewWid / TxtObj.Item(0).TxtStr.Length * 1.75

                                For LinCnt = 1 To TxtObj.Count - 1
                                    ' A word on the same line that starts within the gap is joined
                                    ' with a space. The height drops to the smaller box and NewWid
                                    ' stretches to the new word's right edge. Otherwise the
                                    ' current text is added and a new one starts from this word.
                                    If SupGenDouble.FuzzEqual(DsText.InsPnt.Y, TxtObj.Item(LinCnt).TopLft.Y, SptTol) Then
                                        '* assume all on one line with a space added
                                        If SupGenDouble.FuzzEqual(DsText.InsPnt.X + NewWid, TxtObj.Item(LinCnt).TopLft.X, WrdSpc) Then
                                            DsText.Text += " " & TxtObj.Item(LinCnt).TxtStr
                                            DsText.Height = Math.Min(DsText.Height, TxtObj.Item(LinCnt).BoxHgt)
                                            ' redefine width here
                                            NewWid = TxtObj.Item(LinCnt).TopLft.X + TxtObj.Item(LinCnt).BoxWid - DsText.InsPnt.X

                                        Else
                                            '* dump the first and refresh variables
                                            ObjLst.Add(DsText)
                                            DsText.InsPnt = GenTypeDef.P3D2XYZ(TxtObj.Item(LinCnt).TopLft)
                                            DsText.Text = TxtObj.Item(LinCnt).TxtStr
                                            NewWid = TxtObj.Item(LinCnt).BoxWid
                                            DsText.Height = TxtObj.Item(LinCnt).BoxHgt
                                            WrdSpc = NewWid / TxtObj.Item(LinCnt).TxtStr.Length * 1.75
                                        End If

                                    Else
                                        '* dump the first and refresh variables
                                        ObjLst.Add(DsText)
                                        DsText.InsPnt = GenTypeDef.P3D2XYZ(TxtObj.Item(LinCnt).TopLft)
                                        DsText.Text = TxtObj.Item(LinCnt).TxtStr
                                        NewWid = TxtObj.Item(LinCnt).BoxWid
                                        DsText.Height = TxtObj.Item(LinCnt).BoxHgt
                                        WrdSpc = NewWid / TxtObj.Item(LinCnt).TxtStr.Length * 1.75

                                    End If
                                Next
                                ' Earlier texts were added when a break was found; the last one is
                                ' added here if it is valid.
                                If SupExtStrings.IsValid(DsText.Text) = True Then
                                    ObjLst.Add(DsText)
                                End If

                            End If

                        End If
                        DivPge = DivPge + 1
                    Next

                    ' The shared temporary files are deleted after each image.
                    File.Delete(outputHtm & ".html")
                    File.Delete(outputXml)

                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next

                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End If

        End If

        '* perform vectorization of images
        If bIncImg = True And CurSpc.ImgVec = True Then
            ' Vectorising pass: imagvect.exe converts each image into a file that is read into a
            ' new anonymous block. The image entry is then replaced in place by an insert of that
            ' block. An image whose conversion produces no file stays an image.
            msg = msg.Replace(" ...", "") & ", Vectorizing ..."
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), msg, False)

            Dim ImgCol As List(Of PntIndType) = GetImages(ObjLst)

            If ImgCol.Count > 0 Then
                PagPer = 0 : PagPer1 = 0 : Dim PrcPer As Integer = 0
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", 100)
                For Each NxtImg As PntIndType In ImgCol
                    ' determine resulting width and height of scaled image
                    Dim DsImg As GenTypeDef.DsImageX = ObjLst(NxtImg.ArrInd)
                    Dim DwgSiz As System.Drawing.Size = SupExtImage.ImageSize(DsImg.ImgFil)

                    ' A fixed temporary name, deleted before each run so an old result is never
                    ' read by mistake.
                    Dim SvgFil As String = Path.GetTempPath + "tempvect.ivo"
                    '* delete the old file
                    File.Delete(SvgFil)

                    ' *** call the executable to vectorize ***
                    Using procImg As New Process
                        With procImg
                            .StartInfo.UseShellExecute = False
                            .StartInfo.RedirectStandardOutput = True
                            .StartInfo.CreateNoWindow = True
                            .StartInfo.Arguments = SupExtStrings.InQuotes(DsImg.ImgFil, """") & " " &
                                                    SupExtStrings.InQuotes(SvgFil, """")
                            .StartInfo.WorkingDirectory = My.Application.Info.DirectoryPath & "/"
                            ' path of the vectorize*.exe files
                            .StartInfo.FileName = "imagvect.exe"
                            .Start()       'start the process
                            ' Reading standard output to the end before WaitForExit stops a full
                            ' redirected pipe from stalling the child process.
                            .StandardOutput.ReadToEnd()
                            .WaitForExit() 'make the thread sleep until we've got an exit code from the process
                        End With
                    End Using

                    If File.Exists(SvgFil) = True Then
                        Dim DwgBlk As String = BlockAddAnonX() ' create new anonymous block
                        Dim DsRes = GenVectorize.ReadVectFile(SvgFil) ' read the vectorized file
                        ' The block contents are drawn without the progress bar so the page's own
                        ' bar is not disturbed.
                        GenDrawObjs.ProgressBar = False
                        GenDrawObjs.DbDrawObjects(SupExtDatabase.ActDbs(), DwgBlk, DsRes, "DSMW_XDATA")
                        GenDrawObjs.ProgressBar = True

                        Dim DsIns As New GenTypeDef.DsInsertX ' to add to layout
                        DsIns.BlkNam = DwgBlk
                        DsIns.InsPnt = DsImg.InsPnt

                        ' The scale maps pixels to drawing units on each axis; for example, 200
                        ' units over 400 pixels gives 0.5. Z takes the mean of X and Y.
                        DsIns.Scale.X = DsImg.Width / DwgSiz.Width
                        DsIns.Scale.Y = DsImg.Height / DwgSiz.Height
                        DsIns.Scale.Z = (DsIns.Scale.X + DsIns.Scale.Y) / 2
                        '  replace the image with the block insert
                        ObjLst(NxtImg.ArrInd) = DsIns
                        ' The replacement keeps the same index, so the remaining ImgCol entries
                        ' stay valid. The source image file is queued for deletion.
                        SupExtStrings.CheckAdd(FilLst, DsImg.ImgFil)
                    End If

                    File.Delete(SvgFil)

                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                Next

                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End If

        End If

        ' "Done" is shown before the optional paragraph pass.
        msg = msg.Replace(" ...", "") & ", Done."
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), msg, True)

        If CurSpc.TxtPar = True Then
            '* set up to search and compare whether texts are in line
            Dim DsInd As New PntIndType
            ' Paragraph pass: texts are sorted top to bottom and left to right. Each source text
            ' not yet merged takes in later texts with the same X (within 0.01) whose Y is within
            ' its line count times 1.5 heights, adding each one as a new \P paragraph line.
            Dim TxtCol As New List(Of PntIndType)

            ' *** processing of multilines
            For LopCnt As Integer = 0 To ObjLst.Count - 1
                Dim PrvObj As Object = ObjLst(LopCnt)
                If TypeOf PrvObj Is GenTypeDef.DsMtextX Then
                    Dim CurTxt As GenTypeDef.DsMtextX = CType(PrvObj, GenTypeDef.DsMtextX)
                    DsInd.ArrInd = LopCnt
                    DsInd.InsPnt = New Point3d(Math.Round(CurTxt.InsPnt.X, 1), Math.Round(CurTxt.InsPnt.Y, 1), 0)
                    TxtCol.Add(DsInd)
                End If
            Next

            '* process the text collection
            If TxtCol.Count > 0 Then
                ' create object to remove
                Dim RemLst As New List(Of Object)
                Dim SkpLst As New List(Of Integer)

                TxtCol.Sort(AddressOf CompPntInd)

                Dim ObjAry As Object() = ObjLst.ToArray ' remove multilined texts

                ' SrcTxt is read again from ObjAry each time, so its updated NumLin and Text carry
                ' into the next comparison.
                For LopSrc As Integer = 0 To TxtCol.Count - 1
                    If SkpLst.Contains(LopSrc) = False Then
                        For LopCur As Integer = LopSrc + 1 To TxtCol.Count - 1
                            If SkpLst.Contains(LopCur) = False Then
                                Dim SrcTxt As GenTypeDef.DsMtextX = ObjAry(TxtCol(LopSrc).ArrInd)
                                Dim CurTxt As GenTypeDef.DsMtextX = ObjAry(TxtCol(LopCur).ArrInd)

                                ' same x position, then check the vertical distance
                                If SupGenDouble.FuzzEqual(SrcTxt.InsPnt.X, CurTxt.InsPnt.X, 0.01) Then
                                    ' The tolerance grows with each merge. For example, height 2.5
                                    ' gives 3.75 for one line and 7.5 after one line is added,
                                    ' always measured from the source's top.
                                    Dim BalTol As Double = SrcTxt.NumLin * (SrcTxt.Height * 1.5)
                                    If SupGenDouble.FuzzEqual(SrcTxt.InsPnt.Y, CurTxt.InsPnt.Y, BalTol) Then
                                        'keep all multilines under same text
                                        SrcTxt.Text += "\P" & CurTxt.Text
                                        SrcTxt.NumLin += 1
                                        SrcTxt.BoxHgt = SrcTxt.NumLin * SrcTxt.Height * 1.5
                                        ObjAry(TxtCol(LopSrc).ArrInd) = SrcTxt
                                        RemLst.Add(CurTxt)
                                        ' A merged text is never used again as a source or a
                                        ' target.
                                        SkpLst.Add(LopCur)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next

                '* transfer back to object list
                ObjLst = New List(Of Object)(ObjAry) ' rebuild the list

                ' remove the combined objects
                For Each NxtItm In RemLst
                    ObjLst.Remove(NxtItm)
                Next
            End If

        End If

        ' assure all temp files are cleared
        For Each DelFil As String In FilLst
            ' Deletes the images merged away or replaced by blocks; files still used by image
            ' objects are not in FilLst.
            File.Delete(DelFil)
        Next
    End Sub

    ''' <summary>
    ''' Converts radians to degrees; for example, pi/2 gives 90.
    ''' </summary>
    Private Function Rad2DegX(InVal As Double) As Double
        If InVal = 0 Then Return 0
        Return (InVal / Math.PI * 180)
    End Function
#End Region

End Module
