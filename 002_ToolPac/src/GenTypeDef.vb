' Defines plain value structures that hold CAD entity and layer properties with coordinates in the
' neutral PointXYZ form, plus helpers that move points between PointXYZ, text and Teigha
' Point2d/Point3d. The Ds...X structures only carry data. Their List and array fields start as
' Nothing and must be created before use, and because those are reference types, a copied
' structure shares them with the original. The conversions run both ways through matching
' overloads for a single point, a List and an array. This lets callers extract geometry into
' PointXYZ and later rebuild Teigha points in the same count and order.
#Region "GenTypeDef"
Public Module GenTypeDef
    ''' <summary>
    ''' As a value type, assigning a PointXYZ copies all three coordinates, and a PointXYZ that is
    ''' declared but never set is (0,0,0).
    ''' </summary>
    Public Structure PointXYZ
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
    End Structure
    Enum PlineType
        PolyLw
        PolyFt
        Poly2d
        Poly3d
    End Enum
    Public Structure DsArcX
        Dim Handle As Long
        Dim ArcMid As GenTypeDef.PointXYZ
        Dim ClkWis As Boolean
        Dim CenPnt As GenTypeDef.PointXYZ
        Dim BegAng As Double
        Dim BegPnt As GenTypeDef.PointXYZ
        Dim EndAng As Double
        Dim EndPnt As GenTypeDef.PointXYZ
        Dim Radius As Double
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Lineweight As Single
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure
    Public Structure DsCircleX
        Dim Handle As Long
        Dim CenPnt As GenTypeDef.PointXYZ
        Dim Radius As Double
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Lineweight As Single
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure
    Public Structure DsFaceX
        Dim Handle As Long
        Dim CorPt1 As GenTypeDef.PointXYZ
        Dim CorPt2 As GenTypeDef.PointXYZ
        Dim CorPt3 As GenTypeDef.PointXYZ
        Dim CorPt4 As GenTypeDef.PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim XdaLst As List(Of String)
    End Structure
    ''' <summary>
    ''' HndOut/PtsOut and HndInn/PtsInn are separate handle and point collections, each Nothing
    ''' until the caller creates it with New.
    ''' </summary>
    Public Structure DsHatchX
        Dim Handle As Long
        Dim BndPts() As GenTypeDef.PointXYZ
        Dim BndRetain As Boolean    '=T then external boundary handles are retained, to match existing ones
        '=F then external boundary handles are discarded, previous handles returned undefined
        Dim Layer As String
        Dim Color As Integer
        Dim Elevation As Double
        Dim HpName As String
        Dim HpScale As Single
        Dim HpAngle As Double
        Dim HpDouble As Boolean
        Dim HndOut As List(Of Long)
        Dim HndInn As List(Of Long)
        ''' <summary>
        ''' PtsOut and PtsInn are lists of lists. Each inner list holds its own run of points, and
        ''' both the outer list and every inner list need New before points can be added.
        ''' </summary>
        Dim PtsOut As List(Of List(Of GenTypeDef.PointXYZ))
        Dim PtsInn As List(Of List(Of GenTypeDef.PointXYZ))
        Dim UseAssoc As Boolean
        Dim XdaLst As List(Of String)
    End Structure
    Public Structure DsImageX
        Dim Handle As Long
        Dim ImgFil As String
        Dim InsPnt As GenTypeDef.PointXYZ
        Dim Height As Double
        Dim Width As Double
        Dim Scale As Double
        Dim Rotate As Double
        Dim Layer As String
        Dim Color As Integer
        Dim UseTrn As Boolean
        Dim BndPts() As GenTypeDef.PointXYZ
        Dim XdaLst As List(Of String)
    End Structure
    Public Structure DsInsertX
        Dim Handle As Long
        Dim BlkNam As String
        Dim AnoNam As String
        Dim InsPnt As GenTypeDef.PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim Scale As GenTypeDef.PointXYZ
        Dim Rotate As Double
        Dim HasAtt As Boolean
        Dim XdaLst As List(Of String)
    End Structure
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
    Public Structure DsLineX
        Dim Handle As Long
        Dim BegPnt As GenTypeDef.PointXYZ
        Dim EndPnt As GenTypeDef.PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Lineweight As Single
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure
    Public Structure DsMtextX
        Dim Handle As Long
        Dim InsPnt As GenTypeDef.PointXYZ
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
    Public Structure DsPointX
        Dim Handle As Long
        Dim NodPnt As GenTypeDef.PointXYZ
        Dim Layer As String
        Dim Color As Integer
        Dim Thickness As Double
        Dim XdaLst As List(Of String)
    End Structure
    ''' <summary>
    ''' VtxPts, HorBul, VerBul, WidBeg and WidEnd are separate arrays. A caller filling them must
    ''' size each one itself, because nothing here keeps their lengths in step.
    ''' </summary>
    Public Structure DsPolylineX
        Dim Handle As Long
        Dim VtxPts() As GenTypeDef.PointXYZ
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
    Public Structure DsSplineX
        Dim Handle As Long
        Dim VtxPts() As GenTypeDef.PointXYZ
        Dim Closed As Boolean
        Dim Layer As String
        Dim Color As Integer
        Dim Linetype As String
        Dim Width As Double
        Dim XdaLst As List(Of String)
    End Structure
    Public Structure DsTextX
        Dim Handle As Long
        Dim InsPnt As GenTypeDef.PointXYZ
        Dim AliPnt As GenTypeDef.PointXYZ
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

    ''' <summary>
    ''' Accepts forms such as (1,2,3), 1, 2 or 10  20 5. Parentheses are removed, runs of spaces
    ''' shrink to one, and a comma, if present, wins over a space as the separator. Tracing (1.5, 2,
    ''' 3): it becomes 1.5, 2, 3, splits on the comma into 1.5 / " 2" / " 3", and gives X 1.5, Y 2,
    ''' Z 3. The leading spaces are accepted by the implicit String-to-Double conversion.
    ''' </summary>
    Public Function STR2PNT(ByVal PntStr As String) As GenTypeDef.PointXYZ
        'Parses a General Point string and returns a PointXYZ structure.
        Dim OutPnt As New GenTypeDef.PointXYZ       'Initiate Point Object
        'Clean up the string and make it standard
        PntStr = PntStr.Trim()
        PntStr = PntStr.Replace("(", "")
        PntStr = PntStr.Replace(")", "")
        ' This repeats until no double space is left, because one Replace pass turns four spaces
        ' into two. Without the loop, 1   2 could split into an empty middle part.
        Do While PntStr.Contains("  ") : PntStr = PntStr.Replace("  ", " ") : Loop
        'Look for Separator
        Dim PntSep As String = ""
        If PntStr.Contains(",") Then
            PntSep = ","
        ElseIf PntStr.Contains(" ") Then
            PntSep = " "
        End If
        ' The split only runs when PntSep.IsValid holds. When it is skipped, OutPnt is returned
        ' with all three coordinates still 0.
        If PntSep.IsValid Then
            Dim PntVal() As String = PntStr.Split(PntSep)
            OutPnt.X = PntVal(0)
            OutPnt.Y = PntVal(1)
            ' Z is read only when there are exactly three parts. Two parts leave Z at 0, and a
            ' fourth part or more leaves Z at 0 as well.
            If PntVal.Length = 3 Then OutPnt.Z = PntVal(2)
        End If
        Return OutPnt
    End Function
    ''' <summary>
    ''' Z is optional and defaults to 0, so XYZ2PNT(3, 4) gives (3,4,0) for 2D callers.
    ''' </summary>
    Public Function XYZ2PNT(ByVal X As Double, ByVal Y As Double, Optional Z As Double = 0) As GenTypeDef.PointXYZ
        'Creates New XYZ point
        Dim OutPnt As GenTypeDef.PointXYZ
        OutPnt.X = X : OutPnt.Y = Y : OutPnt.Z = Z
        Return OutPnt
    End Function
    Public Function P3D2XYZ(OldPnt As Teigha.Geometry.Point3d) As GenTypeDef.PointXYZ
        'Convert a single 3d point value to bare XYZ
        Dim OutPnt As GenTypeDef.PointXYZ
        OutPnt.X = OldPnt.X : OutPnt.Y = OldPnt.Y : OutPnt.Z = OldPnt.Z
        Return OutPnt
    End Function
    Public Function P3D2XYZ(OldPts As List(Of Teigha.Geometry.Point3d)) As List(Of GenTypeDef.PointXYZ)
        'Convert a list of POINT3D to the simpler XYZ format for easy external extractions
        Dim NewPnt As GenTypeDef.PointXYZ
        Dim NewPts As New List(Of GenTypeDef.PointXYZ)
        ' NewPnt is reused on every pass, but as a structure it is copied into the list on each
        ' Add. Earlier entries therefore keep their own values when NewPnt is overwritten.
        For Each Pt In OldPts
            NewPnt.X = Pt.X
            NewPnt.Y = Pt.Y
            NewPnt.Z = Pt.Z
            NewPts.Add(NewPnt)
        Next
        Return NewPts
    End Function
    ''' <summary>
    ''' This performs the same conversion as the List overload. The points are gathered in a List
    ''' and returned as an array with the same length and order as OldPts.
    ''' </summary>
    Public Function P3D2XYZ(OldPts() As Teigha.Geometry.Point3d) As GenTypeDef.PointXYZ()
        'Convert a list of POINT3D to the simpler XYZ format for easy external extractions
        Dim NewPnt As GenTypeDef.PointXYZ
        Dim NewPts As New List(Of GenTypeDef.PointXYZ)
        For Each Pt In OldPts
            NewPnt.X = Pt.X
            NewPnt.Y = Pt.Y
            NewPnt.Z = Pt.Z
            NewPts.Add(NewPnt)
        Next
        Return NewPts.ToArray
    End Function
    ''' <summary>
    ''' Z is dropped, so (1,2,9) becomes (1,2). Converting back through XYZ2P3D after this loses the
    ''' original elevation.
    ''' </summary>
    Public Function XYZ2P2D(ByVal CnvPnt As GenTypeDef.PointXYZ) As Teigha.Geometry.Point2d
        'Convert from General XYZ Point to Teigha.Point2d
        Return New Teigha.Geometry.Point2d(CnvPnt.X, CnvPnt.Y)
    End Function
    Public Function XYZ2P3D(ByVal OldPnt As GenTypeDef.PointXYZ) As Teigha.Geometry.Point3d
        'Converts from CAD Neutral Format to Teigha Point3d
        Return New Teigha.Geometry.Point3d(OldPnt.X, OldPnt.Y, OldPnt.Z)
    End Function
    ''' <summary>
    ''' Order and count are kept, so the result lines up index for index with the input list and
    ''' with any parallel data the caller holds for it.
    ''' </summary>
    Public Function XYZ2P3D(ByVal OldPts As List(Of GenTypeDef.PointXYZ)) As List(Of Teigha.Geometry.Point3d)
        'Converts from CAD Neutral Format to Teigha Point3d list
        Dim NewPts As New List(Of Teigha.Geometry.Point3d)
        For Each OldPt As GenTypeDef.PointXYZ In OldPts
            NewPts.Add(New Teigha.Geometry.Point3d(OldPt.X, OldPt.Y, OldPt.Z))
        Next
        Return NewPts
    End Function
    ''' <summary>
    ''' This is the array form of the List overload above. It collects into a List first and then
    ''' returns an array of equal length in the same order.
    ''' </summary>
    Public Function XYZ2P3D(ByVal OldPts() As GenTypeDef.PointXYZ) As Teigha.Geometry.Point3d()
        'Converts from CAD Neutral Format to Teigha Point3d list
        Dim NewPts As New List(Of Teigha.Geometry.Point3d)
        For Each OldPt As GenTypeDef.PointXYZ In OldPts
            NewPts.Add(New Teigha.Geometry.Point3d(OldPt.X, OldPt.Y, OldPt.Z))
        Next
        Return NewPts.ToArray
    End Function

End Module
#End Region
