' Defines a plain X/Y/Z point structure with converters between it, text, and the AutoCAD Point3d
' and Point2d types. It also holds a four-value polyline kind enum and a set of data-holder
' structures, one per kind of drawing object. The converters keep no state. Each list or array
' overload builds a new collection in the same order as its input. The data holders have only
' public fields, and most of them carry a handle, a layer, a colour and an XdaLst list.
Imports Autodesk.AutoCAD.Geometry

Public Module GenTypeDef
#Region "PointXYZ"
    'This tries to make a 3D-point as basic build it as X, Y and Z values
    Public Structure PointXYZ
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
    End Structure
#Region "CnvDbl2Pnt3D"
    'Function To convert 2 or 3 Double to PointXYZ
    Public Function XYZ2PNT(ByVal X As Double, ByVal Y As Double, Optional Z As Double = 0.0) As PointXYZ
        Dim CnvPnt As PointXYZ
        CnvPnt.X = X
        CnvPnt.Y = Y
        CnvPnt.Z = Z
        Return CnvPnt
    End Function
#End Region
#Region "CnvStr2Pnt3d"
    'Function To convert String With 2 or 3 values separated by comma"," Or space" "  To PointXYZ
    Public Function STR2PNT(ByVal PntStr As String) As PointXYZ
        ' Starting from the zero point means any coordinate that is not parsed stays 0.
        STR2PNT = New PointXYZ

        PntStr = PntStr.Trim
        ' Removing parentheses lets the "(X,Y,Z)" notation parse the same as "X,Y,Z".
        PntStr = PntStr.Replace("(", "")
        PntStr = PntStr.Replace(")", "")
        ' Runs of spaces are collapsed, so "1   2" becomes "1 2" and a later split on a space
        ' yields no empty pieces.
        Do While PntStr.Contains("  ")
            PntStr = PntStr.Replace("  ", " ")
        Loop

        Dim strSpt As String = ""
        ' Comma wins over space, so "1, 2, 3" splits on commas; the leading spaces left in " 2"
        ' and " 3" are accepted by CDbl.
        If PntStr.Contains(",") Then
            strSpt = ","
        ElseIf PntStr.Contains(" ") Then
            strSpt = " "
        End If

        ' The string is split only when IsValid accepts the chosen separator; otherwise the zero
        ' point from the first step is returned.
        If IsValid(strSpt) Then
            Dim arrPnt() As String = PntStr.Split(CChar(strSpt))
            ' CDbl follows the current culture and throws on a piece that is not numeric, for
            ' example "a,b".
            STR2PNT.X = CDbl(arrPnt(0))
            STR2PNT.Y = CDbl(arrPnt(1))
            ' Z is read only when there are exactly three pieces: "(10 20 5)" gives (10, 20, 5),
            ' while "1,2" gives (1, 2, 0).
            If arrPnt.Length = 3 Then STR2PNT.Z = CDbl(arrPnt(2))
        End If

    End Function
#End Region
#Region "CnvPntXYZ2Pnt3D"

    ''' <summary>
    ''' This Function Converts Form PointXYZ Structure to Point3d Struct
    ''' </summary>
    ''' <param name="OldPnt">
    ''' Having either 2 or 3 Values in Point3d Format "(X,Y,Z)"
    ''' If Only X and Y Values Is used Z Is then aumaticly set to 0
    ''' </param>
    Public Function XYZ2P3D(ByVal OldPnt As PointXYZ) As Point3d
        Return New Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z)
    End Function

    ''' <summary>
    ''' Returns a new list in input order; an empty list gives an empty list, and a Nothing list
    ''' makes For Each throw.
    ''' </summary>
    Public Function XYZ2P3D(ByVal OldPts As List(Of PointXYZ)) As List(Of Point3d)
        Dim CnvPts As New List(Of Point3d)
        For Each OldPnt As PointXYZ In OldPts
            CnvPts.Add(New Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z))
        Next
        Return CnvPts
    End Function

    ''' <summary>
    ''' The points are gathered in a List and copied out with ToArray, so the result has the same
    ''' length and order as the input array.
    ''' </summary>
    Public Function XYZ2P3D(ByVal OldPts() As PointXYZ) As Point3d()
        Dim CnvPts As New List(Of Point3d)
        For Each OldPnt As PointXYZ In OldPts
            CnvPts.Add(New Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z))
        Next
        Return CnvPts.ToArray
    End Function
#End Region
#Region "CnvP3D2PntXYZ"
    ''' <summary>
    ''' This Function Converts Form Point3d Structure to PointXYZ Struct
    ''' </summary>
    ''' <param name="OldPnt">
    ''' Having either 2 or 3 Values in Point3d Format "(X,Y,Z)"
    ''' If Only X and Y Values Is used Z Is then aumaticly set to 0
    ''' </param>
    Public Function P3D2XYZ(ByVal OldPnt As Point3d) As PointXYZ
        Dim CnvPnt As PointXYZ
        CnvPnt.X = OldPnt.X
        CnvPnt.Y = OldPnt.Y
        CnvPnt.Z = OldPnt.Z
        Return CnvPnt
    End Function

    ''' <summary>
    ''' The reverse of the list overload of XYZ2P3D: a new list is built, each Point3d is copied
    ''' field by field, and the order is kept.
    ''' </summary>
    Public Function P3D2XYZ(ByVal OldPts As List(Of Point3d)) As List(Of PointXYZ)
        Dim CnvPts As New List(Of PointXYZ)
        For Each OldPnt As Point3d In OldPts
            Dim CnvPnt As PointXYZ
            CnvPnt.X = OldPnt.X
            CnvPnt.Y = OldPnt.Y
            CnvPnt.Z = OldPnt.Z
            CnvPts.Add(CnvPnt)
        Next
        Return CnvPts
    End Function

    ''' <summary>
    ''' The same as the list overload, but the result goes out through ToArray, so its length
    ''' matches the input array.
    ''' </summary>
    Public Function P3D2XYZ(ByVal OldPts() As Point3d) As PointXYZ()
        Dim CnvPts As New List(Of PointXYZ)
        For Each OldPnt As Point3d In OldPts
            Dim CnvPnt As PointXYZ
            CnvPnt.X = OldPnt.X
            CnvPnt.Y = OldPnt.Y
            CnvPnt.Z = OldPnt.Z
            CnvPts.Add(CnvPnt)
        Next
        Return CnvPts.ToArray
    End Function
#End Region

#Region "CnvP3D2PntXY"
    ''' <summary>
    ''' This Function Converts Form PointXYZ Structure to Point2d Struct
    ''' </summary>
    ''' <param name="CnvPnt">
    ''' Having 2 or 3 Values in Point3d Format "(X,Y,(opt)Z)"
    ''' If Z Value exists it's Is discarded
    ''' </param>
    Public Function XYZ2P2D(ByVal CnvPnt As PointXYZ) As Point2d
        Return New Point2d(CnvPnt.X, CnvPnt.Y)
    End Function
#End Region
#End Region
#Region "CategoryItem Def"
    ''' <summary>
    ''' The values are set explicitly to 0 to 3, so each kind keeps a fixed integer when it is
    ''' stored or compared as a number.
    ''' </summary>
    Public Enum PlineType
        PolyLw = 0
        PolyFt = 1
        Poly2d = 2
        Poly3d = 3
    End Enum
#End Region
#Region "DataSets Def"
#Region "Layers"
    Public Structure DsLayerX
        Dim Name As String
        Dim Color As Integer
        Dim ColorName As String
        Dim Description As String
        Dim IsFrozen As Boolean
        Dim IsLocked As Boolean
        Dim IsOff As Boolean
        Dim IsPlottable As Boolean
        Dim IsUsed As Boolean
        Dim Linetype As String
        Dim Lineweight As Single
        Dim PlotStyle As String
        Dim Transparency As Short
    End Structure

#End Region
#Region "CircleX"
    Public Structure DsCircleX
        Dim Handle As Long
        Dim CenPnt As PointXYZ
        Dim Radius As Double
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Lineweight As Single
        Dim Thickness As Double
        ''' <summary>
        ''' List is a reference type, so a new structure holds Nothing here until a list is
        ''' assigned, and a copy of the structure shares the same list with the original.
        ''' </summary>
        Dim XdaLst As List(Of String)
    End Structure

#End Region
#Region "ArcX"
    Public Structure DsArcX
        Dim Handle As Long
        Dim ArcMid As PointXYZ
        Dim ClkWis As Boolean
        Dim CenPnt As PointXYZ
        Dim BegAng As Double
        Dim BegPnt As PointXYZ
        Dim EndAng As Double
        Dim EndPnt As PointXYZ
        Dim Radius As Double
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Lineweight As Single
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "Face3dX"
    Public Structure DsFaceX
        Dim Handle As Long
        Dim CorPt1 As PointXYZ
        Dim CorPt2 As PointXYZ
        Dim CorPt3 As PointXYZ
        Dim CorPt4 As PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "HatchX"
    Public Structure DsHatchX
        Dim Handle As Long
        ''' <summary>
        ''' Array fields start as Nothing in a new structure, like the list fields, and must be
        ''' created before elements are set.
        ''' </summary>
        Dim BndPts() As PointXYZ
        Dim BndRetain As Boolean
        Dim Layer As String
        Dim Color As Integer
        Dim Elevation As Double
        Dim HpName As String
        Dim HpScale As Single
        Dim HpAngle As Double
        Dim HpDouble As Boolean
        ''' <summary>
        ''' Both handle lists start as Nothing and are separate from the point lists below.
        ''' </summary>
        Dim HndOut As List(Of Long)
        Dim HndInn As List(Of Long)
        ''' <summary>
        ''' Each outer list holds several point sequences, one inner list per sequence; neither
        ''' level exists until it is created.
        ''' </summary>
        Dim PtsOut As List(Of List(Of PointXYZ))
        Dim PtsInn As List(Of List(Of PointXYZ))
        Dim UseAssoc As Boolean
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "ImageX"
    Public Structure DsImageX
        Dim Handle As Long
        Dim ImgFil As String
        Dim InsPnt As PointXYZ
        Dim Height As Double
        Dim Width As Double
        Dim Scale As Double
        Dim Rotate As Double
        Dim Layer As String
        Dim Color As Integer
        Dim UseTrn As Boolean
        Dim BndPts() As PointXYZ
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "InsertX"
    Public Structure DsInsertX
        Dim Handle As Long
        Dim BlkNam As String
        Dim AnoNam As String
        Dim InsPnt As PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim Scale As PointXYZ
        Dim Rotate As Double
        Dim HasAtt As Boolean
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "LineX"
    Public Structure DsLineX
        Dim Handle As Long
        Dim BegPnt As PointXYZ
        Dim EndPnt As PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Lineweight As Single
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "MtextX"
    Public Structure DsMtextX
        Dim Handle As Long
        Dim InsPnt As PointXYZ
        Dim Attach As Short
        Dim Prefix As String
        Dim Text As String
        Dim Layer As String
        Dim Color As Integer
        Dim Height As Double
        Dim Width As Double
        Dim Rotation As Double
        Dim Style As String
        Dim Strikethru As Boolean
        Dim BoxHgt As Double
        Dim BoxWid As Double
        Dim NumLin As Short
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "PointX"
    Public Structure DsPointX
        Dim Handle As Long
        Dim NodPnt As PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "PolylineX"
    Public Structure DsPolylineX
        Dim Handle As Long
        ''' <summary>
        ''' VtxPts and the four Double arrays after it are separate arrays; nothing in this
        ''' structure sizes them together, so code that fills them must keep their lengths in step.
        ''' </summary>
        Dim VtxPts() As PointXYZ
        Dim HorBul() As Double
        Dim VerBul() As Double
        Dim WidBeg() As Double
        Dim WidEnd() As Double
        Dim Closed As Boolean
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim LtypeGen As Boolean
        Dim Thickness As Double
        Dim Width As Double
        Dim Type As Byte
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "SplineX"
    Public Structure DsSplineX
        Dim Handle As Long
        Dim VtxPts() As PointXYZ
        Dim Closed As Boolean
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Width As Double
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#Region "TextX"
    Public Structure DsTextX
        Dim Handle As Long
        Dim InsPnt As PointXYZ
        Dim AliPnt As PointXYZ
        Dim Attach As Short
        Dim Text As String
        Dim Layer As String
        Dim Color As Integer
        Dim Height As Double
        Dim HorMod As Short
        Dim Width As Double
        Dim Rotation As Double
        Dim Style As String
        Dim VerMod As Short
        Dim XdaLst As List(Of String)
    End Structure
#End Region
#End Region
End Module
