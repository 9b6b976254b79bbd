' PointXYZ is a plain X/Y/Z value type, with converters to and from AutoCAD Point2d and Point3d
' and a parser for coordinate text. The Point3d converters come in single, List and array
' overloads and keep input order. The Ds…X structures are flat records of entity and layer
' properties built on PointXYZ. They carry no behaviour, so the code that fills or reads them
' decides what each field means. Their strings, arrays and lists start as Nothing and must be
' created before use.
Imports ACAP = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Aco = Autodesk.AutoCAD.Colors
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports Ae = Autodesk.AutoCAD.EditorInput
Imports Agi = Autodesk.AutoCAD.GraphicsInterface
Imports Ag = Autodesk.AutoCAD.Geometry
Imports Apl = Autodesk.AutoCAD.PlottingServices
Imports Apr = Autodesk.AutoCAD.Runtime
Imports Asm = Autodesk.AutoCAD.ApplicationServices
Imports Asi = Autodesk.AutoCAD.Interop
Imports Css = System.String

Imports ACSQ = SupExtStrings

Public Module GenTypeDef
    'Point XYZ
    Public Structure PointXYZ
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
    End Structure
    ''' <summary>
    ''' Parses text such as "(1,2,3)" or "1 2" into a PointXYZ. For example, "(4  5)" loses its
    ''' parentheses, becomes "4  5", collapses to "4 5", then splits on the space, giving X=4, Y=5
    ''' and Z left at 0.
    ''' </summary>
    Public Function STR2PNT(ByVal PntStr As String) As PointXYZ
        Dim NewPnt As New PointXYZ
        PntStr = PntStr.Trim
        PntStr = PntStr.Replace("(", "") : PntStr = PntStr.Replace(")", "")
        ' The loop repeats until no double space remains, so "4    5" shrinks in passes to "4 5"
        ' and the split yields no empty parts between the values.
        Do Until Not PntStr.Contains("  ") : PntStr = PntStr.Replace("  ", " ") : Loop
        Dim Delim As String = ""
        ' A comma takes priority over a space, so "1, 2" splits on the comma and any leftover
        ' spaces stay inside the parts.
        If PntStr.Contains(",") Then
            Delim = ","
        ElseIf PntStr.Contains(" ") Then
            Delim = " "
        End If
        If ACSQ.IsValid(Delim) Then
            ' The string parts are assigned to the Double fields through VB's implicit conversion.
            Dim Coords() As String = PntStr.Split(Delim)
            NewPnt.X = Coords(0)
            NewPnt.Y = Coords(1)
            ' Z is set only when there are exactly three parts. Two parts leave Z at 0, and with
            ' four or more, everything after Y is ignored.
            If Coords.Length = 3 Then
                NewPnt.Z = Coords(2)
            End If
        End If
        STR2PNT = NewPnt
    End Function
    ''' <summary>
    ''' Z defaults to 0.0, so a two-argument call gives a point in the XY plane.
    ''' </summary>
    Public Function XYZ2PNT(ByVal X As Double, ByVal Y As Double, Optional ByVal Z As Double = 0.0) As PointXYZ
        XYZ2PNT.X = X : XYZ2PNT.Y = Y : XYZ2PNT.Z = Z
    End Function

    Public Function P3D2XYZ(ByVal OldPnt As Ag.Point3d) As PointXYZ
        P3D2XYZ.X = OldPnt.X : P3D2XYZ.Y = OldPnt.Y : P3D2XYZ.Z = OldPnt.Z
    End Function
    ''' <summary>
    ''' NewPnt is reused on every pass. Because PointXYZ is a structure, Add stores a copy, so
    ''' earlier entries are not overwritten by later assignments.
    ''' </summary>
    Public Function P3D2XYZ(ByVal OldPts As List(Of Ag.Point3d)) As List(Of PointXYZ)
        P3D2XYZ = New List(Of PointXYZ)
        Dim NewPnt As PointXYZ
        For Each OldPnt As Ag.Point3d In OldPts
            NewPnt.X = OldPnt.X : NewPnt.Y = OldPnt.Y : NewPnt.Z = OldPnt.Z
            P3D2XYZ.Add(NewPnt)
        Next
    End Function
    ''' <summary>
    ''' Same copy as the List overload, but the results are collected in a list and returned as an
    ''' array of the same length and order as the input.
    ''' </summary>
    Public Function P3D2XYZ(ByVal OldPts() As Ag.Point3d) As PointXYZ()
        Dim XYZLst As List(Of PointXYZ) = New List(Of PointXYZ)
        Dim NewPnt As PointXYZ
        For Each OldPnt As Ag.Point3d In OldPts
            NewPnt.X = OldPnt.X
            NewPnt.Y = OldPnt.Y
            NewPnt.Z = OldPnt.Z
            XYZLst.Add(NewPnt)
        Next
        P3D2XYZ = XYZLst.ToArray
    End Function

    ''' <summary>
    ''' Drops Z, so (1,2,3) becomes (1,2).
    ''' </summary>
    Public Function XYZ2P2D(ByVal CnvPnt As PointXYZ) As Ag.Point2d
        Return New Ag.Point2d(CnvPnt.X, CnvPnt.Y)
    End Function
    Public Function XYZ2P3D(ByVal OldPnt As PointXYZ) As Ag.Point3d
        Return New Ag.Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z)
    End Function
    Public Function XYZ2P3D(ByVal OldPts As List(Of PointXYZ)) As List(Of Ag.Point3d)
        XYZ2P3D = New List(Of Ag.Point3d)
        For Each vPnt As PointXYZ In OldPts
            XYZ2P3D.Add(New Ag.Point3d(vPnt.X, vPnt.Y, vPnt.Z))
        Next
    End Function
    Public Function XYZ2P3D(ByVal OldPts() As PointXYZ) As Ag.Point3d()
        Dim NewPts As New List(Of Ag.Point3d)
        For Each OldPnt As PointXYZ In OldPts
            NewPts.Add(New Ag.Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z))
        Next
        XYZ2P3D = NewPts.ToArray
    End Function

    'DS Structures -- Data Structures the workhorse of the Database
    '
    '=============================================================================================
    Public Structure DsArcX
        ''' <summary>
        ''' Handle is stored as a plain Long number rather than as an AutoCAD Handle object.
        ''' </summary>
        Dim Handle As Long
        Dim ArcMid As PointXYZ
        ''' <summary>
        ''' Direction, centre, angles and end points are all independent fields. The structure does
        ''' not keep them consistent with each other.
        ''' </summary>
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
        ''' <summary>
        ''' Extended data as a list of strings. It is Nothing until the caller creates the list.
        ''' </summary>
        Dim XdaLst As List(Of String)
    End Structure
    ''' <summary>
    ''' Same property set as DsArcX, without the arc's direction, angle, end-point and mid-point
    ''' fields.
    ''' </summary>
    Public Structure DsCircleX
        Dim Handle As Long
        Dim CenPnt As PointXYZ
        Dim Radius As Double
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Lineweight As Single
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure
    '
    Public Structure DsFaceX
        ''' <summary>
        ''' Besides the four corners, only layer and colour are kept: no linetype, lineweight or
        ''' thickness.
        ''' </summary>
        Dim Handle As Long
        Dim CorPt1 As PointXYZ
        Dim CorPt2 As PointXYZ
        Dim CorPt3 As PointXYZ
        Dim CorPt4 As PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim XdaLst As List(Of String)
    End Structure
    '
    Public Structure DsHatchX
        Dim Handle As Long
        ''' <summary>
        ''' Array field that is Nothing until assigned, so it must be checked before enumerating.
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
        ''' HndOut and HndInn hold Long handles, while PtsOut and PtsInn each hold a list of point
        ''' lists. Nothing here ties the handle lists to the point lists, so whoever fills and reads
        ''' them must keep matching order.
        ''' </summary>
        Dim HndOut As List(Of Long)
        Dim HndInn As List(Of Long)
        Dim PtsOut As List(Of List(Of PointXYZ))
        Dim PtsInn As List(Of List(Of PointXYZ))
        Dim UseAssoc As Boolean
        Dim XdaLst As List(Of String)
    End Structure
    '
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
    '
    Public Structure DsInsertX
        Dim Handle As Long
        Dim BlkNam As String
        Dim AnoNam As String
        Dim InsPnt As PointXYZ
        Dim Layer As String
        Dim Color As Integer
        ''' <summary>
        ''' Scale reuses PointXYZ so X, Y and Z hold per-axis factors. A default structure gives 0
        ''' on every axis, not 1, so it must be set explicitly.
        ''' </summary>
        Dim Scale As PointXYZ
        Dim Rotate As Double
        Dim HasAtt As Boolean
        Dim XdaLst As List(Of String)
    End Structure
    '
    Public Structure DsLayerX
        ''' <summary>
        ''' Unlike the entity records, there is no Handle or XdaLst, and the layer is identified
        ''' only by Name.
        ''' </summary>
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
        Dim Transparency As Int16
    End Structure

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

    Public Structure DsMtextX
        Dim Handle As Long
        Dim InsPnt As PointXYZ
        Dim Attach As Int16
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
        Dim NumLin As Int16
        Dim XdaLst As List(Of String)
    End Structure

    ''' <summary>
    ''' The numeric values are fixed so they can be stored in DsPolylineX.Type as a Byte.
    ''' </summary>
    Enum PlineType
        PolyLw = 0  'LwPolyline
        PolyFt = 1  'Polyface
        Poly2d = 2  'Polyline2d
        Poly3d = 3  'Polyline3d
    End Enum

    Public Structure DsPointX
        Dim Handle As Long
        Dim NodPnt As PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure

    Public Structure DsPolylineX
        Dim Handle As Long
        ''' <summary>
        ''' HorBul, VerBul, WidBeg and WidEnd are separate arrays beside VtxPts. The structure does
        ''' not enforce equal lengths, so code that reads them by a shared index needs them sized
        ''' alike.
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
        ''' <summary>
        ''' Holds a PlineType value as a Byte; for example, Poly3d is stored as 3.
        ''' </summary>
        Dim Type As Byte   '=> PlineType
        Dim XdaLst As List(Of String)
    End Structure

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

    Public Structure DsTextX
        Dim Handle As Long
        Dim InsPnt As PointXYZ
        ''' <summary>
        ''' Both InsPnt and AliPnt are kept together with the HorMod and VerMod codes, whereas
        ''' DsMtextX has a single InsPnt and an Attach value.
        ''' </summary>
        Dim AliPnt As PointXYZ
        Dim Attach As Int16
        Dim Text As String
        Dim Layer As String
        Dim Color As Integer
        Dim Height As Double
        Dim HorMod As Int16
        Dim Width As Double
        Dim Rotation As Double
        Dim Style As String
        Dim VerMod As Int16
        Dim XdaLst As List(Of String)
    End Structure

End Module
