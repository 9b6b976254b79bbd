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
    ''' Holds one text box placed by OCR: its corners, size, string and rotation.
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
    ''' Pairs an insertion point with its index in the source list, so sorting by position keeps the
    ''' link back to that list.
    ''' </summary>
    Private Structure PntIndType
        Friend InsPnt As Point3d
        Friend ArrInd As Integer
    End Structure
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
    ''' Shared state for one ReadFile call, reset at the start of every call.
    ''' </summary>
    Private CurSpc As ProcSpecs
    Private BakRgb As Integer = 0
    ''' <summary>
    ''' ReadFile returns this same list instance and clears it on the next call. A caller that keeps
    ''' the result must copy it first.
    ''' </summary>
    Private ObjLst As New List(Of Object)
    Private ImgLst As New List(Of Bitmap)
    Private CurFil As String = ""
    Private CurPag As Integer = 0
    Private PdfPag As PDFFile.PDFImportedPage = Nothing
#End Region

#Region "Methods"
    ''' <summary>
    ''' PagNum is one-based, because page PagNum - 1 is read.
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
        ' The editor background is stored as a VB RGB value, with red in the low byte.
        BakRgb = RGB(BakClr.R, BakClr.G, BakClr.B)
        CurFil = PdfFil
        CurPag = PagNum
        CurSpc = PrcSpc
        ' FileShare.ReadWrite allows the PDF to be read while another process has it open for
        ' writing.
        Using sr = New FileStream(PdfFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Using doc As PDFDocument = New PDFDocument(sr)
                doc.SerialNumber = My.Resources.PdfNetSer
                PdfPag = CType(doc.Pages(PagNum - 1), PDFFile.PDFImportedPage)
                ProcessPageNew(PdfPag)
            End Using
        End Using
        Return ObjLst
    End Function

    ''' <summary>
    ''' Samples a cubic Bezier curve given in power form. For the X values 0, 1, 2, 3 the
    ''' coefficients are 3, 0, 0, so x = 3k.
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
        Tst1 = 3 * (FrmPt2.X - FrmPt1.X)
        Tst2 = 3 * (FrmPt3.X - FrmPt2.X) - Tst1
        Tst3 = (FrmPt4.X - FrmPt1.X) - Tst1 - Tst2
        TsY1 = 3 * (FrmPt2.Y - FrmPt1.Y)
        TsY2 = 3 * (FrmPt3.Y - FrmPt2.Y) - TsY1
        TsY3 = (FrmPt4.Y - FrmPt1.Y) - TsY1 - TsY2
        Dim k As Double = 0
        ' Adding 0.1 ten times gives 0.9999999999999999, which is not above 1. The loop therefore
        ' yields 11 points, and the last one is about FrmPt4. Z is always 0.
        Do
            CurX = Tst3 * k ^ 3 + Tst2 * k ^ 2 + Tst1 * k + FrmPt1.X
            CurY = TsY3 * k ^ 3 + TsY2 * k ^ 2 + TsY1 * k + FrmPt1.Y
            RetLst.Add(New Point3d(CurX, CurY, 0))
            k += 0.1
        Loop Until k > 1
        Return RetLst
    End Function

    ''' <summary>
    ''' Returns a VB RGB value. A missing colour returns 0, which is black.
    ''' </summary>
    Private Function ColorNumber(PdfCol As PDFColor) As Long
        Dim DarVal As Integer
        Dim GrnVal As Integer
        Dim RedVal As Integer
        Dim RetVal As Long = 0
        Dim TstGry As PDFGrayColor
        Dim TstRgb As PDFRgbColor
        If PdfCol Is Nothing Then Return RetVal
        If PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.DeviceGray Then
            TstGry = CType(PdfCol, PDFGrayColor)
            RetVal = RGB(CInt(TstGry.G * 255), CInt(TstGry.G * 255), CInt(TstGry.G * 255))
        ElseIf PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.DeviceCMYK Then
            Dim TstCmy = CType(PdfCol, PDFCmykColor)
            Dim TmpCyn As Integer = CInt(TstCmy.C * 255)
            Dim TmpMag As Integer = CInt(TstCmy.M * 255)
            Dim TmpYel As Integer = CInt(TstCmy.Y * 255)
            Dim TmpBlk As Integer = CInt(TstCmy.K * 255)
            ' Each channel is (255 - ink) * (255 - K) \ 255. For C = 0.5 (128) and K = 0.2 (51),
            ' red = 127 * 204 \ 255 = 101.
            If TmpBlk <> 255 Then
                RedVal = ((255 - TmpCyn) * (255 - TmpBlk)) \ 255
                GrnVal = ((255 - TmpMag) * (255 - TmpBlk)) \ 255
                DarVal = ((255 - TmpYel) * (255 - TmpBlk)) \ 255
                RetVal = RGB(RedVal, GrnVal, DarVal)
            Else
                RedVal = 255 - TmpCyn
                GrnVal = 255 - TmpMag
                DarVal = 255 - TmpYel
                RetVal = RGB(RedVal, GrnVal, DarVal)
            End If
        ElseIf PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.ICCBased Then
            Dim TstIcc As PDFICCColor = CType(PdfCol, PDFICCColor)
            ' A single ICC component is treated as grey; otherwise the first three components are
            ' used as red, green and blue.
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
            ' Tint is inverted to grey: tint 1 gives 0 (black) and tint 0 gives 255 (white).
            Dim TmpInt As Short = CShort(255 - (TstSep.Tint * 255))
            RetVal = RGB(TmpInt, TmpInt, TmpInt)
        ElseIf PdfCol.ColorSpace.Type = ColorSpaces.PDFColorSpaceType.CalRGB Then
            Dim TstCalRgb As PDFCalRgbColor = CType(PdfCol, PDFCalRgbColor)
            RetVal = RGB(CInt(TstCalRgb.Red), CInt(TstCalRgb.Green), CInt(TstCalRgb.Blue))
        Else
            TstRgb = CType(PdfCol, PDFRgbColor)
            RetVal = RGB(TstRgb.R, TstRgb.G, TstRgb.B)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Orders points top to bottom (larger Y first), then left to right. For example, (5,10) comes
    ''' before (1,8), and (1,8) before (3,8). Only identical points compare equal.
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
    ''' Distance in the XY plane only; Z is not included.
    ''' </summary>
    Private Function DistanceX(Point1 As Point3d, Point2 As Point3d, Optional Use3D As Boolean = False) As Double
        Dim DifVer As Double
        Dim DifHor As Double
        DifHor = Point2.X - Point1.X
        DifVer = Point2.Y - Point1.Y
        Return Math.Sqrt(DifVer * DifVer + DifHor * DifHor)
    End Function

    ''' <summary>
    ''' Builds an MText font override, "{\fFont;text}", where "|b1" and "|i1" request bold and
    ''' italic.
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
            Case Else
                ' The order of these replacements matters. "Arial-BoldMT" loses "MT" and "-",
                ' giving "ArialBold", which becomes "Arial|b1". "SwitzerlandNarrow" must be
                ' replaced before "Switzerland", or it would become "ArialNarrow" without the
                ' space.
                FntNam = FntNam.Replace("Normal", "")
                FntNam = FntNam.Replace("MT", "")
                FntNam = FntNam.Replace("PS", "")
                ' Every zero is removed from the name, not only a trailing one.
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
        ' The text is trimmed before being placed in the override.
        RetStr &= TxtStr.Trim
        RetStr &= "}"
        Return RetStr
    End Function

    Private Function Pdf2Pnt(PdfPnt As O2S.Components.PDF4NET.PDFPoint) As Point3d
        Dim RetPnt As Point3d
        ' Mirrors the point across the X axis, so (10,20) becomes (10,-20). Z is always 0.
        RetPnt = New Point3d(0 + PdfPnt.X, 0 - PdfPnt.Y, 0)
        Return RetPnt
    End Function

    ''' <summary>
    ''' Converts radians to degrees, so pi / 2 gives 90.
    ''' </summary>
    Private Function Rad2DegX(InVal As Double) As Double
        If InVal = 0 Then Return 0
        Return (InVal / Math.PI * 180)
    End Function
#End Region

End Module
