' Stand-in for the host's API (Teigha.DatabaseServices): the non-curve entities (texts, block references and
' attributes, hatches, dimensions, leaders, tables, images, regions and solids). Data in m_ fields (see DrawingFile.vb).
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    ''' Helpers of this file: ids from stored handles, and the text layout of the stand-in's font
    ''' (every character advances one text height times the width factor; lines are 5/3 of the height apart).
    Friend Module OtherEnt
        Friend Function DbOf(o As DBObject) As Database
            Return If(o.Db, HostApplicationServices.WorkingDatabase)
        End Function
        Friend Function IdOf(o As DBObject, h As Long) As ObjectId
            Dim db = DbOf(o)
            Return If(h = 0 OrElse db Is Nothing, ObjectId.Null, New ObjectId(db, h))
        End Function
        Friend Function Rotated(p As Point3d, origin As Point3d, angle As Double, dx As Double, dy As Double) As Point3d
            Return New Point3d(origin.X + dx * Math.Cos(angle) - dy * Math.Sin(angle), origin.Y + dx * Math.Sin(angle) + dy * Math.Cos(angle), origin.Z)
        End Function
        Friend Function WidthFactorOf(o As DBObject, styleHandle As Long) As Double
            Dim db = DbOf(o)
            Dim obj As DBObject = Nothing
            If db IsNot Nothing AndAlso db.Objects.TryGetValue(styleHandle, obj) AndAlso TypeOf obj Is TextStyleTableRecord Then
                Dim f = DirectCast(obj, TextStyleTableRecord).m_XScale
                If f > 0 Then Return f
            End If
            Return 1.0
        End Function
        ''' The text of MText contents without its format codes; paragraphs (\P) become line breaks.
        Friend Function StripCodes(s As String) As String
            Dim sb As New System.Text.StringBuilder
            Dim i = 0
            While i < s.Length
                Dim c = s(i)
                If c = "{"c OrElse c = "}"c Then
                    i += 1
                ElseIf c = "\"c AndAlso i + 1 < s.Length Then
                    Dim k = s(i + 1)
                    Select Case k
                        Case "P"c, "X"c : sb.Append(vbCrLf) : i += 2
                        Case "~"c : sb.Append(" "c) : i += 2
                        Case "\"c, "{"c, "}"c : sb.Append(k) : i += 2
                        Case "L"c, "l"c, "O"c, "o"c, "K"c, "k"c, "N"c : i += 2
                        Case "S"c
                            Dim e = s.IndexOf(";"c, i)
                            If e < 0 Then e = s.Length
                            sb.Append(s.Substring(i + 2, e - i - 2).Replace("^", "/").Replace("#", "/"))
                            i = e + 1
                        Case "U"c
                            If i + 6 < s.Length AndAlso s(i + 2) = "+"c Then
                                sb.Append(ChrW(Convert.ToInt32(s.Substring(i + 3, 4), 16)))
                                i += 7
                            Else
                                i += 2
                            End If
                        Case Else
                            ' \f \F \H \C \c \T \Q \W \A \p: a code that ends at ';'
                            Dim e = s.IndexOf(";"c, i)
                            i = If(e < 0, s.Length, e + 1)
                    End Select
                Else
                    sb.Append(c)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function
        ''' Lines of a text, word-wrapped to width (0 = no wrapping) where each character is charWidth wide.
        Friend Function WrapLines(text As String, width As Double, charWidth As Double) As List(Of String)
            Dim lines As New List(Of String)
            For Each para In text.Replace(vbCrLf, vbLf).Split(ChrW(10))
                If width <= 0 OrElse charWidth <= 0 OrElse para.Length * charWidth <= width Then
                    lines.Add(para)
                    Continue For
                End If
                Dim cur = ""
                For Each word In para.Split(" "c)
                    Dim tryLine = If(cur = "", word, cur & " " & word)
                    If cur <> "" AndAlso tryLine.Length * charWidth > width Then
                        lines.Add(cur)
                        cur = word
                    Else
                        cur = tryLine
                    End If
                Next
                lines.Add(cur)
            Next
            Return lines
        End Function
        Friend Function BoxOf(pts As IEnumerable(Of Point3d)) As Extents3d
            Dim list = pts.ToList()
            If list.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eInvalidExtents")
            Dim ext As New Extents3d(list(0), list(0))
            For Each p In list
                ext.AddPoint(p)
            Next
            Return ext
        End Function
        ''' Angle of a vector in the XY plane, 0..2π.
        Friend Function AngleXY(v As Vector3d) As Double
            Dim a = Math.Atan2(v.Y, v.X)
            Return If(a < 0, a + 2 * Math.PI, a)
        End Function
    End Module

    ' ---------------------------------------------------------------- texts

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaseLeft = 10
        BaseCenter = 11
        BaseRight = 12
        BaseAlign = 13
        BottomAlign = 14
        MiddleAlign = 15
        TopAlign = 16
        BaseFit = 17
        BottomFit = 18
        MiddleFit = 19
        TopFit = 20
        BaseMid = 21
        BottomMid = 22
        MiddleMid = 23
        TopMid = 24
    End Enum

    Partial Public Class DBText
        Inherits Entity
        Friend m_TextString As String = ""
        Friend m_Position As Point3d
        Friend m_AlignmentPoint As Point3d
        Friend m_Height As Double = 0.2
        Friend m_Rotation As Double
        Friend m_WidthFactor As Double = 1.0
        Friend m_Oblique As Double
        Friend m_HorizontalMode As TextHorizontalMode
        Friend m_VerticalMode As TextVerticalMode
        Friend m_TextStyle As Long
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_Thickness As Double

        Public Sub New()
        End Sub

        Public Property TextString As String
            Get
                Return m_TextString
            End Get
            Set(value As String)
                m_TextString = If(value, "")
            End Set
        End Property
        Public Property Position As Point3d
            Get
                If IsJustified Then Return Rotated(m_AlignmentPoint, m_AlignmentPoint, m_Rotation, OffsetX(), OffsetY())
                Return m_Position
            End Get
            Set(value As Point3d)
                m_Position = value
            End Set
        End Property
        Public Property AlignmentPoint As Point3d
            Get
                Return If(IsJustified, m_AlignmentPoint, m_Position)
            End Get
            Set(value As Point3d)
                m_AlignmentPoint = value
            End Set
        End Property
        Public Property Height As Double
            Get
                Return m_Height
            End Get
            Set(value As Double)
                m_Height = value
            End Set
        End Property
        Public Property Rotation As Double
            Get
                Return m_Rotation
            End Get
            Set(value As Double)
                m_Rotation = value
            End Set
        End Property
        Public Property WidthFactor As Double
            Get
                Return m_WidthFactor
            End Get
            Set(value As Double)
                m_WidthFactor = value
            End Set
        End Property
        Public Property Oblique As Double
            Get
                Return m_Oblique
            End Get
            Set(value As Double)
                m_Oblique = value
            End Set
        End Property
        Public Property Thickness As Double
            Get
                Return m_Thickness
            End Get
            Set(value As Double)
                m_Thickness = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Public Property HorizontalMode As TextHorizontalMode
            Get
                Return m_HorizontalMode
            End Get
            Set(value As TextHorizontalMode)
                m_HorizontalMode = value
            End Set
        End Property
        Public Property VerticalMode As TextVerticalMode
            Get
                Return m_VerticalMode
            End Get
            Set(value As TextVerticalMode)
                m_VerticalMode = value
            End Set
        End Property
        Public Property Justify As AttachmentPoint
            Get
                Select Case m_HorizontalMode
                    Case TextHorizontalMode.TextAlign : Return AttachmentPoint.BaseAlign
                    Case TextHorizontalMode.TextFit : Return AttachmentPoint.BaseFit
                    Case TextHorizontalMode.TextMid : Return AttachmentPoint.BaseMid
                End Select
                Dim col = CInt(m_HorizontalMode)
                Select Case m_VerticalMode
                    Case TextVerticalMode.TextTop : Return CType(1 + col, AttachmentPoint)
                    Case TextVerticalMode.TextVerticalMid : Return CType(4 + col, AttachmentPoint)
                    Case TextVerticalMode.TextBottom : Return CType(7 + col, AttachmentPoint)
                    Case Else : Return CType(10 + col, AttachmentPoint)
                End Select
            End Get
            Set(value As AttachmentPoint)
                Dim v = CInt(value)
                If v <= 12 Then
                    m_HorizontalMode = CType((v - 1) Mod 3, TextHorizontalMode)
                    m_VerticalMode = {TextVerticalMode.TextTop, TextVerticalMode.TextVerticalMid, TextVerticalMode.TextBottom, TextVerticalMode.TextBase}((v - 1) \ 3)
                Else
                    m_HorizontalMode = {TextHorizontalMode.TextAlign, TextHorizontalMode.TextFit, TextHorizontalMode.TextMid}((v - 13) \ 4)
                    m_VerticalMode = {TextVerticalMode.TextBase, TextVerticalMode.TextBottom, TextVerticalMode.TextVerticalMid, TextVerticalMode.TextTop}((v - 13) Mod 4)
                End If
            End Set
        End Property
        Public ReadOnly Property IsDefaultAlignment As Boolean
            Get
                Return Not IsJustified
            End Get
        End Property
        Public Property TextStyleId As ObjectId
            Get
                Dim db = DbOf(Me)
                Return IdOf(Me, If(m_TextStyle = 0 AndAlso db IsNot Nothing, db.Textstyle.Handle.Value, m_TextStyle))
            End Get
            Set(value As ObjectId)
                m_TextStyle = value.Handle.Value
            End Set
        End Property
        ' TextStyle: the API's older name of TextStyleId (read late-bound by the plug-in).
        Public Property TextStyle As ObjectId
            Get
                Return TextStyleId
            End Get
            Set(value As ObjectId)
                TextStyleId = value
            End Set
        End Property
        Public ReadOnly Property TextStyleName As String
            Get
                Dim id = TextStyleId
                Return If(id.IsNull, "", DirectCast(id.Db.Objects(id.Handle.Value), SymbolTableRecord).Name)
            End Get
        End Property
        Friend Sub CopyTextFrom(src As DBText)
            m_TextString = src.m_TextString : m_Position = src.m_Position : m_AlignmentPoint = src.m_AlignmentPoint
            m_Height = src.m_Height : m_Rotation = src.m_Rotation : m_WidthFactor = src.m_WidthFactor : m_Oblique = src.m_Oblique
            m_HorizontalMode = src.m_HorizontalMode : m_VerticalMode = src.m_VerticalMode : m_TextStyle = src.m_TextStyle
            m_Normal = src.m_Normal : m_Thickness = src.m_Thickness
        End Sub
        Public Sub AdjustAlignment(db As Database)
            If IsJustified Then m_Position = Position
        End Sub

        Private ReadOnly Property IsJustified As Boolean
            Get
                Return m_HorizontalMode <> TextHorizontalMode.TextLeft OrElse (m_VerticalMode <> TextVerticalMode.TextBase AndAlso m_VerticalMode <> TextVerticalMode.TextBottom)
            End Get
        End Property
        ''' Length of the text along its baseline.
        Friend ReadOnly Property TextWidth As Double
            Get
                If m_HorizontalMode = TextHorizontalMode.TextAlign OrElse m_HorizontalMode = TextHorizontalMode.TextFit Then Return m_Position.DistanceTo(m_AlignmentPoint)
                Return m_TextString.Length * m_Height * m_WidthFactor
            End Get
        End Property
        Private Function OffsetX() As Double
            Select Case m_HorizontalMode
                Case TextHorizontalMode.TextCenter, TextHorizontalMode.TextMid : Return -TextWidth / 2
                Case TextHorizontalMode.TextRight : Return -TextWidth
                Case Else : Return 0
            End Select
        End Function
        Private Function OffsetY() As Double
            If m_HorizontalMode = TextHorizontalMode.TextMid Then Return -m_Height / 2
            Select Case m_VerticalMode
                Case TextVerticalMode.TextTop : Return -m_Height
                Case TextVerticalMode.TextVerticalMid : Return -m_Height / 2
                Case Else : Return 0
            End Select
        End Function
        Private ReadOnly Property BaseAngle As Double
            Get
                If m_HorizontalMode = TextHorizontalMode.TextAlign OrElse m_HorizontalMode = TextHorizontalMode.TextFit Then
                    If m_Position.DistanceTo(m_AlignmentPoint) > 0 Then Return AngleXY(m_AlignmentPoint - m_Position)
                End If
                Return m_Rotation
            End Get
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim p = If(m_HorizontalMode = TextHorizontalMode.TextAlign OrElse m_HorizontalMode = TextHorizontalMode.TextFit, m_Position, Position)
            Dim a = BaseAngle, w = TextWidth, h = m_Height
            Return {p, Rotated(p, p, a, w, 0), Rotated(p, p, a, w, h), Rotated(p, p, a, 0, h)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim dir = New Vector3d(Math.Cos(m_Rotation), Math.Sin(m_Rotation), 0).TransformBy(m)
            Dim up = New Vector3d(-Math.Sin(m_Rotation), Math.Cos(m_Rotation), 0).TransformBy(m)
            m_Position = m_Position.TransformBy(m)
            m_AlignmentPoint = m_AlignmentPoint.TransformBy(m)
            m_Rotation = AngleXY(dir)
            m_Height *= up.Length
            If dir.Length > 0 AndAlso up.Length > 0 Then m_WidthFactor *= dir.Length / up.Length
        End Sub
    End Class

    Partial Public Class MText
        Inherits Entity
        Friend m_Contents As String = ""
        Friend m_Location As Point3d
        Friend m_TextHeight As Double = 0.2
        Friend m_Width As Double
        Friend m_Height As Double
        Friend m_Attachment As AttachmentPoint = AttachmentPoint.TopLeft
        Friend m_Direction As Vector3d = Vector3d.XAxis
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_TextStyle As Long
        Friend m_LineSpacingFactor As Double = 1.0
        Friend m_BackgroundFill As Boolean
        Friend m_UseBackgroundColor As Boolean
        Friend m_BackgroundScaleFactor As Double = 1.5

        Public Sub New()
        End Sub

        Public Property Contents As String
            Get
                Return m_Contents
            End Get
            Set(value As String)
                m_Contents = If(value, "")
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Return StripCodes(m_Contents)
            End Get
        End Property
        Public Sub SetContentsRtf(rtf As String)
            Using box As New System.Windows.Forms.RichTextBox()
                box.Rtf = rtf
                m_Contents = box.Text.Replace(vbCrLf, "\P").Replace(vbLf, "\P")
            End Using
        End Sub
        Public Property Location As Point3d
            Get
                Return m_Location
            End Get
            Set(value As Point3d)
                m_Location = value
            End Set
        End Property
        Public Property TextHeight As Double
            Get
                Return m_TextHeight
            End Get
            Set(value As Double)
                m_TextHeight = value
            End Set
        End Property
        Public Property Width As Double
            Get
                Return m_Width
            End Get
            Set(value As Double)
                m_Width = value
            End Set
        End Property
        Public Property Height As Double
            Get
                Return m_Height
            End Get
            Set(value As Double)
                m_Height = value
            End Set
        End Property
        Public Property Attachment As AttachmentPoint
            Get
                Return m_Attachment
            End Get
            Set(value As AttachmentPoint)
                m_Attachment = value
            End Set
        End Property
        Public Property Direction As Vector3d
            Get
                Return m_Direction
            End Get
            Set(value As Vector3d)
                m_Direction = value.GetNormal()
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Public Property Rotation As Double
            Get
                Return AngleXY(m_Direction)
            End Get
            Set(value As Double)
                m_Direction = New Vector3d(Math.Cos(value), Math.Sin(value), 0)
            End Set
        End Property
        Public Property LineSpacingFactor As Double
            Get
                Return m_LineSpacingFactor
            End Get
            Set(value As Double)
                m_LineSpacingFactor = value
            End Set
        End Property
        Public Property BackgroundFill As Boolean
            Get
                Return m_BackgroundFill
            End Get
            Set(value As Boolean)
                m_BackgroundFill = value
            End Set
        End Property
        Public Property UseBackgroundColor As Boolean
            Get
                Return m_UseBackgroundColor
            End Get
            Set(value As Boolean)
                m_UseBackgroundColor = value
            End Set
        End Property
        Public Property BackgroundScaleFactor As Double
            Get
                Return m_BackgroundScaleFactor
            End Get
            Set(value As Double)
                m_BackgroundScaleFactor = value
            End Set
        End Property
        Public Property TextStyleId As ObjectId
            Get
                Dim db = DbOf(Me)
                Return IdOf(Me, If(m_TextStyle = 0 AndAlso db IsNot Nothing, db.Textstyle.Handle.Value, m_TextStyle))
            End Get
            Set(value As ObjectId)
                m_TextStyle = value.Handle.Value
            End Set
        End Property
        ' TextStyle: the API's older name of TextStyleId (read late-bound by the plug-in).
        Public Property TextStyle As ObjectId
            Get
                Return TextStyleId
            End Get
            Set(value As ObjectId)
                TextStyleId = value
            End Set
        End Property
        Public ReadOnly Property HasFields As Boolean
            Get
                Return m_Contents.Contains("%<")
            End Get
        End Property

        Friend ReadOnly Property CharWidth As Double
            Get
                Return m_TextHeight * WidthFactorOf(Me, TextStyleId.Handle.Value)
            End Get
        End Property
        Friend Function Lines() As List(Of String)
            Return WrapLines(Text, m_Width, CharWidth)
        End Function
        Friend ReadOnly Property LineSpacing As Double
            Get
                Return m_TextHeight * 5 / 3 * m_LineSpacingFactor
            End Get
        End Property
        Public ReadOnly Property ActualWidth As Double
            Get
                Dim lines = Me.Lines()
                Return If(lines.Count = 0, 0, lines.Max(Function(l) l.Length) * CharWidth)
            End Get
        End Property
        Public ReadOnly Property ActualHeight As Double
            Get
                Dim n = Math.Max(1, Lines().Count)
                Return m_TextHeight + (n - 1) * LineSpacing
            End Get
        End Property
        ''' The top left corner of the text box.
        Friend Function TopLeft() As Point3d
            Dim a = CInt(m_Attachment)
            Dim col = (a - 1) Mod 3, row = (a - 1) \ 3
            If a > 9 Then col = 0 : row = 0
            Return Rotated(m_Location, m_Location, Rotation, -col * ActualWidth / 2, row * ActualHeight / 2)
        End Function
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim p = TopLeft(), a = Rotation, w = ActualWidth, h = ActualHeight
            Return {p, Rotated(p, p, a, w, 0), Rotated(p, p, a, w, -h), Rotated(p, p, a, 0, -h)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim dir = m_Direction.TransformBy(m)
            Dim up = m_Normal.CrossProduct(m_Direction).TransformBy(m)
            m_Location = m_Location.TransformBy(m)
            m_TextHeight *= up.Length
            m_Width *= dir.Length
            m_Direction = dir.GetNormal()
        End Sub

        ''' One DBText a line, placed on the line's baseline.
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            Dim top = TopLeft(), a = Rotation
            Dim lines = Me.Lines()
            For i = 0 To lines.Count - 1
                If lines(i) = "" Then Continue For
                Dim t As New DBText()
                t.SetPropertiesFrom(Me)
                t.m_TextString = lines(i)
                t.m_Height = m_TextHeight
                t.m_Rotation = a
                t.m_TextStyle = m_TextStyle
                t.m_WidthFactor = WidthFactorOf(Me, TextStyleId.Handle.Value)
                t.m_Position = Rotated(top, top, a, 0, -(m_TextHeight + i * LineSpacing))
                t.m_AlignmentPoint = t.m_Position
                entitySet.Add(t)
            Next
        End Sub
        Public Sub ExplodeFragments(callback As MTextFragmentCallback, userData As Object)
            Dim top = TopLeft(), a = Rotation
            Dim lines = Me.Lines()
            For i = 0 To lines.Count - 1
                If lines(i) = "" Then Continue For
                Dim f As New MTextFragment With {
                    .Text = lines(i), .Location = Rotated(top, top, a, 0, -(m_TextHeight + i * LineSpacing)), .Direction = m_Direction,
                    .Normal = m_Normal, .CapsHeight = m_TextHeight, .Extents = New Vector2d(lines(i).Length * CharWidth, m_TextHeight),
                    .WidthFactor = WidthFactorOf(Me, TextStyleId.Handle.Value)}
                If callback(f, userData) = MTextFragmentCallbackStatus.Terminate Then Exit For
            Next
        End Sub
        Public Sub ExplodeFragments(callback As MTextFragmentCallback)
            ExplodeFragments(callback, Nothing)
        End Sub
    End Class

    Public Enum MTextFragmentCallbackStatus
        Terminate = 0
        [Continue] = 1
    End Enum

    Public Delegate Function MTextFragmentCallback(fragment As MTextFragment, userData As Object) As MTextFragmentCallbackStatus

    Partial Public Class MTextFragment
        Public Property Text As String = ""
        Public Property Location As Point3d
        Public Property Direction As Vector3d
        Public Property Normal As Vector3d
        Public Property Extents As Vector2d
        Public Property CapsHeight As Double
        Public Property WidthFactor As Double = 1
        Public Property Font As String = ""
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- blocks and attributes

    Partial Public Class BlockReference
        Inherits Entity
        Friend m_Position As Point3d
        Friend m_Rotation As Double
        Friend m_ScaleX As Double = 1.0
        Friend m_ScaleY As Double = 1.0
        Friend m_ScaleZ As Double = 1.0
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_BlockTableRecord As Long
        ''' the block this one was made from, for an anonymous copy of a dynamic block
        Friend m_DynamicBlock As Long
        Friend m_Attributes As New List(Of Long)

        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            m_Position = position
            m_BlockTableRecord = blockTableRecord.Handle.Value
        End Sub

        Friend Overrides Sub AdoptChild(handle As Long)
            If Not m_Attributes.Contains(handle) Then m_Attributes.Add(handle)
        End Sub
        Friend Overrides Sub DropChild(handle As Long)
            m_Attributes.Remove(handle)
        End Sub

        Public Property Position As Point3d
            Get
                Return m_Position
            End Get
            Set(value As Point3d)
                m_Position = value
            End Set
        End Property
        Public Property Rotation As Double
            Get
                Return m_Rotation
            End Get
            Set(value As Double)
                m_Rotation = value
            End Set
        End Property
        Public Property ScaleFactors As Scale3d
            Get
                Return New Scale3d(m_ScaleX, m_ScaleY, m_ScaleZ)
            End Get
            Set(value As Scale3d)
                m_ScaleX = value.X : m_ScaleY = value.Y : m_ScaleZ = value.Z
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Public Property BlockTableRecord As ObjectId
            Get
                Return IdOf(Me, m_BlockTableRecord)
            End Get
            Set(value As ObjectId)
                m_BlockTableRecord = value.Handle.Value
            End Set
        End Property
        Friend ReadOnly Property Block As BlockTableRecord
            Get
                Dim db = DbOf(Me)
                Dim obj As DBObject = Nothing
                If db IsNot Nothing AndAlso db.Objects.TryGetValue(m_BlockTableRecord, obj) Then Return TryCast(obj, BlockTableRecord)
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Dim b = Block
                Return If(b Is Nothing, "", b.Name)
            End Get
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return m_DynamicBlock <> 0 OrElse (Block IsNot Nothing AndAlso Block.m_IsDynamic)
            End Get
        End Property
        Public ReadOnly Property DynamicBlockTableRecord As ObjectId
            Get
                Return IdOf(Me, If(m_DynamicBlock <> 0, m_DynamicBlock, m_BlockTableRecord))
            End Get
        End Property
        Public ReadOnly Property AnonymousBlockTableRecord As ObjectId
            Get
                Return If(m_DynamicBlock <> 0, IdOf(Me, m_BlockTableRecord), ObjectId.Null)
            End Get
        End Property
        ''' A dynamic block reference made static keeps its present geometry (its own anonymous block) and forgets the dynamic one.
        Public Sub ConvertToStaticBlock()
            m_DynamicBlock = 0
        End Sub
        Public Sub ConvertToStaticBlock(newBlockName As String)
            Dim b = Block
            If b IsNot Nothing AndAlso b.IsAnonymous Then b.Name = newBlockName
            m_DynamicBlock = 0
        End Sub
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property

        ''' Block coordinates to world coordinates: base point to origin, scale, rotate about the normal, move to the position.
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim origin = If(Block Is Nothing, Point3d.Origin, Block.m_Origin)
                Dim scale = New Matrix3d(New Double() {m_ScaleX, 0, 0, 0, 0, m_ScaleY, 0, 0, 0, 0, m_ScaleZ, 0, 0, 0, 0, 1})
                Return Matrix3d.Displacement(m_Position.GetAsVector()) * Matrix3d.Rotation(m_Rotation, m_Normal, Point3d.Origin) * scale *
                    Matrix3d.Displacement(Point3d.Origin - origin)
            End Get
        End Property

        Friend Iterator Function BlockEntities() As IEnumerable(Of Entity)
            Dim b = Block
            If b Is Nothing Then Return
            For Each h In b.m_Entities
                Dim obj As DBObject = Nothing
                If b.Db.Objects.TryGetValue(h, obj) AndAlso Not obj.IsErased AndAlso TypeOf obj Is Entity Then Yield DirectCast(obj, Entity)
            Next
        End Function
        Friend Iterator Function AttributeObjects() As IEnumerable(Of AttributeReference)
            Dim db = DbOf(Me)
            If db Is Nothing Then Return
            For Each h In m_Attributes
                Dim obj As DBObject = Nothing
                If db.Objects.TryGetValue(h, obj) AndAlso Not obj.IsErased Then Yield DirectCast(obj, AttributeReference)
            Next
        End Function

        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim m = BlockTransform
            Dim pts As New List(Of Point3d)
            For Each ent In BlockEntities()
                If TypeOf ent Is AttributeDefinition AndAlso Not DirectCast(ent, AttributeDefinition).m_Constant Then Continue For
                For Each p In ent.BoundingPoints()
                    pts.Add(p.TransformBy(m))
                Next
            Next
            For Each att In AttributeObjects()
                If Not att.m_Invisible AndAlso att.m_TextString <> "" Then pts.AddRange(att.BoundingPoints())
            Next
            If pts.Count = 0 Then pts.Add(m_Position)
            Return pts
        End Function

        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim xAxis = New Vector3d(Math.Cos(m_Rotation), Math.Sin(m_Rotation), 0).TransformBy(m)
            Dim yAxis = New Vector3d(-Math.Sin(m_Rotation), Math.Cos(m_Rotation), 0).TransformBy(m)
            Dim zAxis = m_Normal.TransformBy(m)
            m_Position = m_Position.TransformBy(m)
            m_Rotation = AngleXY(xAxis)
            m_ScaleX *= xAxis.Length
            m_ScaleY *= If(xAxis.CrossProduct(yAxis).DotProduct(m_Normal) < 0, -yAxis.Length, yAxis.Length)
            m_ScaleZ *= zAxis.Length
            For Each att In AttributeObjects().ToList()
                att.TransformBy(m)
            Next
        End Sub

        ''' The block's entities, copied and placed as this reference places them (attribute definitions that
        ''' are not constant stay out, as the attribute references stand for them).
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            Dim m = BlockTransform
            For Each ent In BlockEntities()
                Dim copy = DirectCast(ent.Clone(), Entity)
                copy.TransformBy(m)
                entitySet.Add(copy)
            Next
        End Sub
        Public Function ExplodeToOwnerSpace() As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            Dim parts As New DBObjectCollection
            Explode(parts)
            Dim owner = DirectCast(Db.Objects(m_Owner), BlockTableRecord)
            For Each part As Entity In parts
                If TypeOf part Is AttributeDefinition AndAlso Not DirectCast(part, AttributeDefinition).m_Constant Then Continue For
                ids.Add(owner.AppendEntity(part))
            Next
            For Each att In AttributeObjects().ToList()
                If att.m_Invisible Then Continue For
                Dim t As New DBText()
                t.SetPropertiesFrom(att)
                t.CopyTextFrom(att)
                ids.Add(owner.AppendEntity(t))
            Next
            Return ids
        End Function
        Public Overrides Sub [Erase](erasing As Boolean)
            MyBase.Erase(erasing)
            For Each h In m_Attributes
                Dim obj As DBObject = Nothing
                If Db IsNot Nothing AndAlso Db.Objects.TryGetValue(h, obj) Then obj.m_Erased = erasing
            Next
        End Sub
    End Class

    Partial Public Class AttributeCollection
        Implements IEnumerable
        Private ReadOnly mRef As BlockReference
        Friend Sub New(ref As BlockReference)
            mRef = ref
        End Sub
        Private Function Ids() As List(Of ObjectId)
            Return mRef.AttributeObjects().Select(Function(a) a.ObjectId).ToList()
        End Function
        Public Function AppendAttribute(att As AttributeReference) As ObjectId
            If mRef.Db Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNoDatabase")
            Return mRef.Db.AddObject(att, mRef.ObjectId)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Ids().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return Ids()(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids().GetEnumerator()
        End Function
    End Class

    Partial Public Class AttributeReference
        Inherits DBText
        Friend m_Tag As String = ""
        Friend m_Invisible As Boolean
        Friend m_Constant As Boolean
        Friend m_LockPositionInBlock As Boolean
        Friend m_FieldLength As Integer

        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, style As ObjectId)
            m_Position = position
            m_TextString = text
            m_Tag = tag
            m_TextStyle = style.Handle.Value
        End Sub
        Public Property Tag As String
            Get
                Return m_Tag
            End Get
            Set(value As String)
                m_Tag = If(value, "").ToUpperInvariant()
            End Set
        End Property
        Public Property Invisible As Boolean
            Get
                Return m_Invisible
            End Get
            Set(value As Boolean)
                m_Invisible = value
            End Set
        End Property
        Public ReadOnly Property IsConstant As Boolean
            Get
                Return m_Constant
            End Get
        End Property
        Public Property LockPositionInBlock As Boolean
            Get
                Return m_LockPositionInBlock
            End Get
            Set(value As Boolean)
                m_LockPositionInBlock = value
            End Set
        End Property
        Public ReadOnly Property IsMTextAttribute As Boolean
            Get
                Return m_IsMText
            End Get
        End Property
        ''' Takes the definition's tag, text, style and look, placed by the block reference's transform.
        Public Sub SetAttributeFromBlock(def As AttributeDefinition, blockTransform As Matrix3d)
            CopyTextFrom(def)
            SetPropertiesFrom(def)
            m_Tag = def.m_Tag
            m_Invisible = def.m_Invisible
            m_Constant = def.m_Constant
            m_LockPositionInBlock = def.m_LockPositionInBlock
            m_IsMText = def.m_IsMTextDef
            TransformBy(blockTransform)
        End Sub
        Public Sub SetAttributeFromBlock(blockTransform As Matrix3d)
            TransformBy(blockTransform)
        End Sub
    End Class

    Partial Public Class AttributeDefinition
        Inherits DBText
        Friend m_Tag As String = ""
        Friend m_Prompt As String = ""
        Friend m_Invisible As Boolean
        Friend m_Constant As Boolean
        Friend m_Verifiable As Boolean
        Friend m_Preset As Boolean
        Friend m_LockPositionInBlock As Boolean

        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, prompt As String, style As ObjectId)
            m_Position = position
            m_TextString = text
            m_Tag = tag
            m_Prompt = prompt
            m_TextStyle = style.Handle.Value
        End Sub
        Public Property Tag As String
            Get
                Return m_Tag
            End Get
            Set(value As String)
                m_Tag = If(value, "").ToUpperInvariant()
            End Set
        End Property
        Public Property Prompt As String
            Get
                Return m_Prompt
            End Get
            Set(value As String)
                m_Prompt = value
            End Set
        End Property
        Public Property Invisible As Boolean
            Get
                Return m_Invisible
            End Get
            Set(value As Boolean)
                m_Invisible = value
            End Set
        End Property
        Public Property Constant As Boolean
            Get
                Return m_Constant
            End Get
            Set(value As Boolean)
                m_Constant = value
            End Set
        End Property
        Public Property Verifiable As Boolean
            Get
                Return m_Verifiable
            End Get
            Set(value As Boolean)
                m_Verifiable = value
            End Set
        End Property
        Public Property Preset As Boolean
            Get
                Return m_Preset
            End Get
            Set(value As Boolean)
                m_Preset = value
            End Set
        End Property
        Public Property LockPositionInBlock As Boolean
            Get
                Return m_LockPositionInBlock
            End Get
            Set(value As Boolean)
                m_LockPositionInBlock = value
            End Set
        End Property
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- hatches

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum
    Public Enum HatchStyle
        Normal = 0
        Outer = 1
        Ignore = 2
    End Enum
    <Flags> Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
        NotClosed = 32
        SelfIntersecting = 64
        TextIsland = 128
        Duplicate = 256
    End Enum

    ''' A hatch keeps its boundary loops as polylines: vertices and bulges, with the vertex count and type of each loop.
    Partial Public Class Hatch
        Inherits Entity
        Friend m_PatternName As String = "SOLID"
        Friend m_PatternType As HatchPatternType = HatchPatternType.PreDefined
        Friend m_PatternAngle As Double
        Friend m_PatternScale As Double = 1.0
        Friend m_PatternSpace As Double = 1.0
        Friend m_PatternDouble As Boolean
        Friend m_Associative As Boolean
        Friend m_Elevation As Double
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_HatchStyle As HatchStyle
        Public Property PatternName As String
            Get
                Return m_PatternName
            End Get
            Set(value As String)
                m_PatternName = value
            End Set
        End Property
        Public Property PatternType As HatchPatternType
            Get
                Return m_PatternType
            End Get
            Set(value As HatchPatternType)
                m_PatternType = value
            End Set
        End Property
        Public Property PatternAngle As Double
            Get
                Return m_PatternAngle
            End Get
            Set(value As Double)
                m_PatternAngle = value
            End Set
        End Property
        Public Property PatternScale As Double
            Get
                Return m_PatternScale
            End Get
            Set(value As Double)
                m_PatternScale = value
            End Set
        End Property
        Public Property PatternSpace As Double
            Get
                Return m_PatternSpace
            End Get
            Set(value As Double)
                m_PatternSpace = value
            End Set
        End Property
        Public Property PatternDouble As Boolean
            Get
                Return m_PatternDouble
            End Get
            Set(value As Boolean)
                m_PatternDouble = value
            End Set
        End Property
        Public Property Associative As Boolean
            Get
                Return m_Associative
            End Get
            Set(value As Boolean)
                m_Associative = value
            End Set
        End Property
        Public Property Elevation As Double
            Get
                Return m_Elevation
            End Get
            Set(value As Double)
                m_Elevation = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Public Property HatchStyle As HatchStyle
            Get
                Return m_HatchStyle
            End Get
            Set(value As HatchStyle)
                m_HatchStyle = value
            End Set
        End Property
        Friend m_LoopTypes As New List(Of Integer)
        Friend m_LoopCounts As New List(Of Integer)
        Friend m_LoopVertices As New List(Of Point2d)
        Friend m_LoopBulges As New List(Of Double)

        Public Sub New()
        End Sub
        Public Sub SetHatchPattern(patType As HatchPatternType, name As String)
            m_PatternType = patType
            m_PatternName = name
        End Sub
        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
        End Sub
        Public ReadOnly Property NumberOfLoops As Integer
            Get
                Return m_LoopCounts.Count
            End Get
        End Property
        Public Sub AppendLoop(loopType As HatchLoopTypes, vertices As Point2dCollection, bulges As DoubleCollection)
            m_LoopTypes.Add(CInt(loopType))
            m_LoopCounts.Add(vertices.Count)
            For i = 0 To vertices.Count - 1
                m_LoopVertices.Add(vertices(i))
                m_LoopBulges.Add(If(bulges IsNot Nothing AndAlso i < bulges.Count, bulges(i), 0))
            Next
        End Sub
        ''' A loop for each closed curve given by id, as its vertices and bulges (see Loops.PolyOf).
        Public Sub AppendLoop(loopType As HatchLoopTypes, dbObjIds As ObjectIdCollection)
            For Each oid In dbObjIds
                Dim vb = Loops.PolyOf(oid.GetObject(OpenMode.ForRead), m_Elevation)
                m_LoopTypes.Add(CInt(loopType))
                m_LoopCounts.Add(vb.Item1.Count)
                m_LoopVertices.AddRange(vb.Item1)
                m_LoopBulges.AddRange(vb.Item2)
            Next
        End Sub
        Friend Function LoopList() As List(Of Tuple(Of List(Of Point2d), List(Of Double)))
            Dim list As New List(Of Tuple(Of List(Of Point2d), List(Of Double)))
            Dim k = 0
            For Each n In m_LoopCounts
                list.Add(Tuple.Create(m_LoopVertices.GetRange(k, n), m_LoopBulges.GetRange(k, n)))
                k += n
            Next
            Return list
        End Function
        ''' Area of the loops; a loop inside an odd number of others is a hole.
        Public ReadOnly Property Area As Double
            Get
                Return Loops.AreaOf(LoopList())
            End Get
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return Loops.PointsOf(LoopList(), m_Elevation)
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim x = New Vector3d(1, 0, 0).TransformBy(m)
            Dim mirror = x.CrossProduct(New Vector3d(0, 1, 0).TransformBy(m)).Z < 0
            For i = 0 To m_LoopVertices.Count - 1
                Dim p = New Point3d(m_LoopVertices(i).X, m_LoopVertices(i).Y, m_Elevation).TransformBy(m)
                m_LoopVertices(i) = New Point2d(p.X, p.Y)
                If mirror Then m_LoopBulges(i) = -m_LoopBulges(i)
            Next
            m_Elevation = New Point3d(0, 0, m_Elevation).TransformBy(m).Z
            m_PatternScale *= x.Length
            m_PatternAngle += AngleXY(x)
        End Sub
    End Class

    ''' Loops as polylines (vertices, bulges): their areas, lengths, containment.
    Friend Module Loops
        Friend Function PolyOf(obj As Object, ByRef elevation As Double) As Tuple(Of List(Of Point2d), List(Of Double))
            Dim pts As New List(Of Point2d), bulges As New List(Of Double)
            Select Case obj.GetType().Name
                Case "Polyline"
                    For i = 0 To obj.NumberOfVertices - 1
                        pts.Add(obj.GetPoint2dAt(i))
                        bulges.Add(obj.GetBulgeAt(i))
                    Next
                    elevation = obj.Elevation
                Case "Circle"
                    Dim c As Point3d = obj.Center, r As Double = obj.Radius
                    pts.Add(New Point2d(c.X + r, c.Y)) : pts.Add(New Point2d(c.X - r, c.Y))
                    bulges.Add(1) : bulges.Add(1)
                    elevation = c.Z
                Case Else
                    ' any other closed curve: points along it
                    Dim n = 64
                    Dim sp As Double = obj.StartParam, ep As Double = obj.EndParam
                    For i = 0 To n - 1
                        Dim p As Point3d = obj.GetPointAtParameter(sp + (ep - sp) * i / n)
                        pts.Add(New Point2d(p.X, p.Y))
                        bulges.Add(0)
                        elevation = p.Z
                    Next
            End Select
            Return Tuple.Create(pts, bulges)
        End Function
        ''' Signed area (counter-clockwise positive) of a closed loop with bulges.
        Friend Function SignedArea(pts As List(Of Point2d), bulges As List(Of Double)) As Double
            Dim a = 0.0
            For i = 0 To pts.Count - 1
                Dim p = pts(i), q = pts((i + 1) Mod pts.Count)
                a += (p.X * q.Y - q.X * p.Y) / 2
                Dim b = bulges(i)
                If b <> 0 Then
                    Dim c = p.GetDistanceTo(q), theta = 4 * Math.Atan(b), r = c / (2 * Math.Sin(theta / 2))
                    a += r * r * (theta - Math.Sin(theta)) / 2
                End If
            Next
            Return a
        End Function
        Friend Function Length(pts As List(Of Point2d), bulges As List(Of Double), closed As Boolean) As Double
            Dim l = 0.0
            For i = 0 To If(closed, pts.Count - 1, pts.Count - 2)
                Dim c = pts(i).GetDistanceTo(pts((i + 1) Mod pts.Count)), b = bulges(i)
                If b = 0 Then
                    l += c
                Else
                    Dim theta = 4 * Math.Atan(Math.Abs(b))
                    l += c / (2 * Math.Sin(theta / 2)) * theta
                End If
            Next
            Return l
        End Function
        ''' The vertices and the outermost points of the arcs of the loops.
        Friend Function PointsOf(loops As List(Of Tuple(Of List(Of Point2d), List(Of Double))), z As Double) As List(Of Point3d)
            Dim pts As New List(Of Point3d)
            For Each lp In loops
                Dim v = lp.Item1, b = lp.Item2
                For i = 0 To v.Count - 1
                    pts.Add(New Point3d(v(i).X, v(i).Y, z))
                    If b(i) = 0 Then Continue For
                    Dim p = v(i), q = v((i + 1) Mod v.Count)
                    Dim theta = 4 * Math.Atan(b(i)), c = p.GetDistanceTo(q)
                    If c = 0 Then Continue For
                    Dim r = c / (2 * Math.Sin(theta / 2))
                    Dim mx = (p.X + q.X) / 2, my = (p.Y + q.Y) / 2, d = r * Math.Cos(theta / 2)
                    Dim ux = -(q.Y - p.Y) / c, uy = (q.X - p.X) / c
                    Dim cx = mx + ux * d, cy = my + uy * d
                    Dim a0 = Math.Atan2(p.Y - cy, p.X - cx)
                    For k = 1 To 16
                        Dim a = a0 + theta * k / 16
                        pts.Add(New Point3d(cx + Math.Abs(r) * Math.Cos(a), cy + Math.Abs(r) * Math.Sin(a), z))
                    Next
                Next
            Next
            Return pts
        End Function
        Friend Function Inside(p As Point2d, poly As List(Of Point2d)) As Boolean
            Dim c = False
            Dim j = poly.Count - 1
            For i = 0 To poly.Count - 1
                If (poly(i).Y > p.Y) <> (poly(j).Y > p.Y) AndAlso p.X < (poly(j).X - poly(i).X) * (p.Y - poly(i).Y) / (poly(j).Y - poly(i).Y) + poly(i).X Then c = Not c
                j = i
            Next
            Return c
        End Function
        Friend Function AreaOf(loops As List(Of Tuple(Of List(Of Point2d), List(Of Double)))) As Double
            Dim total = 0.0
            For i = 0 To loops.Count - 1
                If loops(i).Item1.Count = 0 Then Continue For
                Dim depth = 0
                For j = 0 To loops.Count - 1
                    If j <> i AndAlso loops(j).Item1.Count > 2 AndAlso Inside(loops(i).Item1(0), loops(j).Item1) Then depth += 1
                Next
                Dim a = Math.Abs(SignedArea(loops(i).Item1, loops(i).Item2))
                total += If(depth Mod 2 = 0, a, -a)
            Next
            Return total
        End Function
    End Module

    ' ---------------------------------------------------------------- dimensions

    ''' A dimension measures its defining points; its text is DimensionText with "<>" (or an empty text) standing for the measurement.
    Partial Public MustInherit Class Dimension
        Inherits Entity
        Friend m_DimensionText As String = ""
        Friend m_TextPosition As Point3d
        Friend m_TextRotation As Double
        Friend m_Dimscale As Double = 1.0
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Public Property DimensionText As String
            Get
                Return m_DimensionText
            End Get
            Set(value As String)
                m_DimensionText = value
            End Set
        End Property
        Public Property TextPosition As Point3d
            Get
                Return m_TextPosition
            End Get
            Set(value As Point3d)
                m_TextPosition = value
            End Set
        End Property
        Public Property TextRotation As Double
            Get
                Return m_TextRotation
            End Get
            Set(value As Double)
                m_TextRotation = value
            End Set
        End Property
        Public Property Dimscale As Double
            Get
                Return m_Dimscale
            End Get
            Set(value As Double)
                m_Dimscale = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Friend m_DimStyle As Long
        Friend m_DimBlock As Long

        Public MustOverride ReadOnly Property Measurement As Double
        Friend MustOverride Function DefiningPoints() As List(Of Point3d)
        Friend MustOverride Sub SetDefiningPoints(p As List(Of Point3d))

        Public Property DimensionStyle As ObjectId
            Get
                Dim db = DbOf(Me)
                Return IdOf(Me, If(m_DimStyle = 0 AndAlso db IsNot Nothing, db.Dimstyle.Handle.Value, m_DimStyle))
            End Get
            Set(value As ObjectId)
                m_DimStyle = value.Handle.Value
            End Set
        End Property
        Public ReadOnly Property DimensionStyleName As String
            Get
                Dim id = DimensionStyle
                Return If(id.IsNull, "", DirectCast(id.Db.Objects(id.Handle.Value), SymbolTableRecord).Name)
            End Get
        End Property
        Friend Overridable ReadOnly Property IsAngular As Boolean
            Get
                Return False
            End Get
        End Property
        ''' The measurement as the dimension shows it: the style's DIMDEC decimals, angles in degrees.
        Public Function FormatMeasurement() As String
            Dim dec = 4
            Dim id = DimensionStyle
            If Not id.IsNull AndAlso TypeOf id.Db.Objects(id.Handle.Value) Is DimStyleTableRecord Then dec = DirectCast(id.Db.Objects(id.Handle.Value), DimStyleTableRecord).m_Dimdec
            Dim v = If(IsAngular, Measurement * 180 / Math.PI, Measurement)
            Dim s = Math.Round(v, dec).ToString("0." & New String("0"c, dec), Globalization.CultureInfo.InvariantCulture).TrimEnd("."c)
            Return If(IsAngular, s & "%%d", s)
        End Function
        Friend ReadOnly Property ShownText As String
            Get
                If m_DimensionText = "" Then Return FormatMeasurement()
                If m_DimensionText = "." Then Return ""
                Return m_DimensionText.Replace("<>", FormatMeasurement())
            End Get
        End Property
        ''' The block of the dimension's graphics; here it holds the dimension's text as an MText, remade on each call.
        Public ReadOnly Property DimBlockId As ObjectId
            Get
                If Db Is Nothing Then Return ObjectId.Null
                Dim blk As BlockTableRecord = Nothing
                Dim obj As DBObject = Nothing
                If m_DimBlock <> 0 AndAlso Db.Objects.TryGetValue(m_DimBlock, obj) Then blk = TryCast(obj, BlockTableRecord)
                If blk Is Nothing Then
                    Dim bt = DirectCast(Db.Objects(Database.BlockTableHandle), BlockTable)
                    Dim n = 1
                    While bt.Has("*D" & n)
                        n += 1
                    End While
                    blk = New BlockTableRecord() With {.m_Name = "*D" & n}
                    Db.AddObject(blk, bt.ObjectId)
                    m_DimBlock = blk.HandleValue
                End If
                For Each h In blk.m_Entities.ToList()
                    Db.Objects(h).m_Erased = True
                Next
                Dim txt As New MText()
                txt.SetPropertiesFrom(Me)
                txt.m_Contents = ShownText
                txt.m_Location = m_TextPosition
                txt.m_Attachment = AttachmentPoint.MiddleCenter
                txt.Rotation = m_TextRotation
                Db.AddObject(txt, blk.ObjectId)
                Return blk.ObjectId
            End Get
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim pts = DefiningPoints()
            pts.Add(m_TextPosition)
            Return pts
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            SetDefiningPoints(DefiningPoints().Select(Function(p) p.TransformBy(m)).ToList())
            m_TextPosition = m_TextPosition.TransformBy(m)
            m_TextRotation += AngleXY(New Vector3d(1, 0, 0).TransformBy(m))
        End Sub
    End Class

    Partial Public Class AlignedDimension
        Inherits Dimension
        Friend m_XLine1Point As Point3d
        Friend m_XLine2Point As Point3d
        Friend m_DimLinePoint As Point3d
        Friend m_Oblique As Double
        Public Property XLine1Point As Point3d
            Get
                Return m_XLine1Point
            End Get
            Set(value As Point3d)
                m_XLine1Point = value
            End Set
        End Property
        Public Property XLine2Point As Point3d
            Get
                Return m_XLine2Point
            End Get
            Set(value As Point3d)
                m_XLine2Point = value
            End Set
        End Property
        Public Property DimLinePoint As Point3d
            Get
                Return m_DimLinePoint
            End Get
            Set(value As Point3d)
                m_DimLinePoint = value
            End Set
        End Property
        Public Property Oblique As Double
            Get
                Return m_Oblique
            End Get
            Set(value As Double)
                m_Oblique = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(xLine1Point As Point3d, xLine2Point As Point3d, dimLinePoint As Point3d, dimText As String, dimStyle As ObjectId)
            m_XLine1Point = xLine1Point : m_XLine2Point = xLine2Point : m_DimLinePoint = dimLinePoint
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = New Point3d((xLine1Point.X + xLine2Point.X) / 2, (xLine1Point.Y + xLine2Point.Y) / 2, xLine1Point.Z)
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return m_XLine1Point.DistanceTo(m_XLine2Point)
            End Get
        End Property
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_XLine1Point, m_XLine2Point, m_DimLinePoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_XLine1Point = p(0)
            m_XLine2Point = p(1)
            m_DimLinePoint = p(2)
        End Sub
    End Class

    Partial Public Class RotatedDimension
        Inherits Dimension
        Friend m_XLine1Point As Point3d
        Friend m_XLine2Point As Point3d
        Friend m_DimLinePoint As Point3d
        Friend m_Oblique As Double
        Public Property XLine1Point As Point3d
            Get
                Return m_XLine1Point
            End Get
            Set(value As Point3d)
                m_XLine1Point = value
            End Set
        End Property
        Public Property XLine2Point As Point3d
            Get
                Return m_XLine2Point
            End Get
            Set(value As Point3d)
                m_XLine2Point = value
            End Set
        End Property
        Public Property DimLinePoint As Point3d
            Get
                Return m_DimLinePoint
            End Get
            Set(value As Point3d)
                m_DimLinePoint = value
            End Set
        End Property
        Public Property Oblique As Double
            Get
                Return m_Oblique
            End Get
            Set(value As Double)
                m_Oblique = value
            End Set
        End Property
        Friend m_Rotation As Double
        Public Property Rotation As Double
            Get
                Return m_Rotation
            End Get
            Set(value As Double)
                m_Rotation = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(rotation As Double, xLine1Point As Point3d, xLine2Point As Point3d, dimLinePoint As Point3d, dimText As String, dimStyle As ObjectId)
            m_Rotation = rotation : m_XLine1Point = xLine1Point : m_XLine2Point = xLine2Point : m_DimLinePoint = dimLinePoint
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = New Point3d((xLine1Point.X + xLine2Point.X) / 2, (xLine1Point.Y + xLine2Point.Y) / 2, xLine1Point.Z)
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return Math.Abs((m_XLine2Point - m_XLine1Point).DotProduct(New Vector3d(Math.Cos(m_Rotation), Math.Sin(m_Rotation), 0)))
            End Get
        End Property
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_XLine1Point, m_XLine2Point, m_DimLinePoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_XLine1Point = p(0)
            m_XLine2Point = p(1)
            m_DimLinePoint = p(2)
        End Sub
    End Class

    Partial Public Class RadialDimension
        Inherits Dimension
        Friend m_Center As Point3d
        Friend m_ChordPoint As Point3d
        Friend m_LeaderLength As Double
        Public Property Center As Point3d
            Get
                Return m_Center
            End Get
            Set(value As Point3d)
                m_Center = value
            End Set
        End Property
        Public Property ChordPoint As Point3d
            Get
                Return m_ChordPoint
            End Get
            Set(value As Point3d)
                m_ChordPoint = value
            End Set
        End Property
        Public Property LeaderLength As Double
            Get
                Return m_LeaderLength
            End Get
            Set(value As Double)
                m_LeaderLength = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, chordPoint As Point3d, leaderLength As Double, dimText As String, dimStyle As ObjectId)
            m_Center = center : m_ChordPoint = chordPoint : m_LeaderLength = leaderLength
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = chordPoint
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return m_Center.DistanceTo(m_ChordPoint)
            End Get
        End Property
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_Center, m_ChordPoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_Center = p(0)
            m_ChordPoint = p(1)
        End Sub
    End Class

    Partial Public Class DiametricDimension
        Inherits Dimension
        Friend m_ChordPoint As Point3d
        Friend m_FarChordPoint As Point3d
        Friend m_LeaderLength As Double
        Public Property ChordPoint As Point3d
            Get
                Return m_ChordPoint
            End Get
            Set(value As Point3d)
                m_ChordPoint = value
            End Set
        End Property
        Public Property FarChordPoint As Point3d
            Get
                Return m_FarChordPoint
            End Get
            Set(value As Point3d)
                m_FarChordPoint = value
            End Set
        End Property
        Public Property LeaderLength As Double
            Get
                Return m_LeaderLength
            End Get
            Set(value As Double)
                m_LeaderLength = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(chordPoint As Point3d, farChordPoint As Point3d, leaderLength As Double, dimText As String, dimStyle As ObjectId)
            m_ChordPoint = chordPoint : m_FarChordPoint = farChordPoint : m_LeaderLength = leaderLength
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = chordPoint
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return m_ChordPoint.DistanceTo(m_FarChordPoint)
            End Get
        End Property
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_ChordPoint, m_FarChordPoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_ChordPoint = p(0)
            m_FarChordPoint = p(1)
        End Sub
    End Class

    Partial Public Class LineAngularDimension2
        Inherits Dimension
        Friend m_XLine1Start As Point3d
        Friend m_XLine1End As Point3d
        Friend m_XLine2Start As Point3d
        Friend m_XLine2End As Point3d
        Friend m_ArcPoint As Point3d
        Public Property XLine1Start As Point3d
            Get
                Return m_XLine1Start
            End Get
            Set(value As Point3d)
                m_XLine1Start = value
            End Set
        End Property
        Public Property XLine1End As Point3d
            Get
                Return m_XLine1End
            End Get
            Set(value As Point3d)
                m_XLine1End = value
            End Set
        End Property
        Public Property XLine2Start As Point3d
            Get
                Return m_XLine2Start
            End Get
            Set(value As Point3d)
                m_XLine2Start = value
            End Set
        End Property
        Public Property XLine2End As Point3d
            Get
                Return m_XLine2End
            End Get
            Set(value As Point3d)
                m_XLine2End = value
            End Set
        End Property
        Public Property ArcPoint As Point3d
            Get
                Return m_ArcPoint
            End Get
            Set(value As Point3d)
                m_ArcPoint = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(xLine1Start As Point3d, xLine1End As Point3d, xLine2Start As Point3d, xLine2End As Point3d, arcPoint As Point3d, dimText As String, dimStyle As ObjectId)
            m_XLine1Start = xLine1Start : m_XLine1End = xLine1End : m_XLine2Start = xLine2Start : m_XLine2End = xLine2End : m_ArcPoint = arcPoint
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = arcPoint
        End Sub
        Friend Overrides ReadOnly Property IsAngular As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return (m_XLine1End - m_XLine1Start).GetAngleTo(m_XLine2End - m_XLine2Start)
            End Get
        End Property
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_XLine1Start, m_XLine1End, m_XLine2Start, m_XLine2End, m_ArcPoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_XLine1Start = p(0)
            m_XLine1End = p(1)
            m_XLine2Start = p(2)
            m_XLine2End = p(3)
            m_ArcPoint = p(4)
        End Sub
    End Class

    Partial Public Class Point3AngularDimension
        Inherits Dimension
        Friend m_CenterPoint As Point3d
        Friend m_XLine1Point As Point3d
        Friend m_XLine2Point As Point3d
        Friend m_ArcPoint As Point3d
        Public Property CenterPoint As Point3d
            Get
                Return m_CenterPoint
            End Get
            Set(value As Point3d)
                m_CenterPoint = value
            End Set
        End Property
        Public Property XLine1Point As Point3d
            Get
                Return m_XLine1Point
            End Get
            Set(value As Point3d)
                m_XLine1Point = value
            End Set
        End Property
        Public Property XLine2Point As Point3d
            Get
                Return m_XLine2Point
            End Get
            Set(value As Point3d)
                m_XLine2Point = value
            End Set
        End Property
        Public Property ArcPoint As Point3d
            Get
                Return m_ArcPoint
            End Get
            Set(value As Point3d)
                m_ArcPoint = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(centerPoint As Point3d, xLine1Point As Point3d, xLine2Point As Point3d, arcPoint As Point3d, dimText As String, dimStyle As ObjectId)
            m_CenterPoint = centerPoint : m_XLine1Point = xLine1Point : m_XLine2Point = xLine2Point : m_ArcPoint = arcPoint
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = arcPoint
        End Sub
        Friend Overrides ReadOnly Property IsAngular As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return (m_XLine1Point - m_CenterPoint).GetAngleTo(m_XLine2Point - m_CenterPoint)
            End Get
        End Property
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_CenterPoint, m_XLine1Point, m_XLine2Point, m_ArcPoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_CenterPoint = p(0)
            m_XLine1Point = p(1)
            m_XLine2Point = p(2)
            m_ArcPoint = p(3)
        End Sub
    End Class

    Partial Public Class ArcDimension
        Inherits Dimension
        Friend m_Center As Point3d
        Friend m_XLine1Point As Point3d
        Friend m_XLine2Point As Point3d
        Friend m_ArcPoint As Point3d
        Public Property Center As Point3d
            Get
                Return m_Center
            End Get
            Set(value As Point3d)
                m_Center = value
            End Set
        End Property
        Public Property XLine1Point As Point3d
            Get
                Return m_XLine1Point
            End Get
            Set(value As Point3d)
                m_XLine1Point = value
            End Set
        End Property
        Public Property XLine2Point As Point3d
            Get
                Return m_XLine2Point
            End Get
            Set(value As Point3d)
                m_XLine2Point = value
            End Set
        End Property
        Public Property ArcPoint As Point3d
            Get
                Return m_ArcPoint
            End Get
            Set(value As Point3d)
                m_ArcPoint = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, xLine1Point As Point3d, xLine2Point As Point3d, arcPoint As Point3d, dimText As String, dimStyle As ObjectId)
            m_Center = center : m_XLine1Point = xLine1Point : m_XLine2Point = xLine2Point : m_ArcPoint = arcPoint
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = arcPoint
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return m_Center.DistanceTo(m_XLine1Point) * (m_XLine1Point - m_Center).GetAngleTo(m_XLine2Point - m_Center)
            End Get
        End Property
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_Center, m_XLine1Point, m_XLine2Point, m_ArcPoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_Center = p(0)
            m_XLine1Point = p(1)
            m_XLine2Point = p(2)
            m_ArcPoint = p(3)
        End Sub
    End Class

    Partial Public Class OrdinateDimension
        Inherits Dimension
        Friend m_UsingXAxis As Boolean
        Friend m_Origin As Point3d
        Friend m_DefiningPoint As Point3d
        Friend m_LeaderEndPoint As Point3d
        Public Property UsingXAxis As Boolean
            Get
                Return m_UsingXAxis
            End Get
            Set(value As Boolean)
                m_UsingXAxis = value
            End Set
        End Property
        Public Property Origin As Point3d
            Get
                Return m_Origin
            End Get
            Set(value As Point3d)
                m_Origin = value
            End Set
        End Property
        Public Property DefiningPoint As Point3d
            Get
                Return m_DefiningPoint
            End Get
            Set(value As Point3d)
                m_DefiningPoint = value
            End Set
        End Property
        Public Property LeaderEndPoint As Point3d
            Get
                Return m_LeaderEndPoint
            End Get
            Set(value As Point3d)
                m_LeaderEndPoint = value
            End Set
        End Property
        Public Sub New()
        End Sub
        Public Sub New(useXAxis As Boolean, definingPoint As Point3d, leaderEndPoint As Point3d, dimText As String, dimStyle As ObjectId)
            m_UsingXAxis = useXAxis : m_DefiningPoint = definingPoint : m_LeaderEndPoint = leaderEndPoint
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = leaderEndPoint
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return Math.Abs(If(m_UsingXAxis, m_DefiningPoint.X - m_Origin.X, m_DefiningPoint.Y - m_Origin.Y))
            End Get
        End Property
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_Origin, m_DefiningPoint, m_LeaderEndPoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_Origin = p(0)
            m_DefiningPoint = p(1)
            m_LeaderEndPoint = p(2)
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- leaders

    Partial Public Class Leader
        Inherits Entity
        Friend m_HasArrowHead As Boolean = True
        Friend m_Dimscale As Double = 1.0
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Public Property HasArrowHead As Boolean
            Get
                Return m_HasArrowHead
            End Get
            Set(value As Boolean)
                m_HasArrowHead = value
            End Set
        End Property
        Public Property Dimscale As Double
            Get
                Return m_Dimscale
            End Get
            Set(value As Double)
                m_Dimscale = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Friend m_Vertices As New List(Of Point3d)
        Friend m_Annotation As Long

        Public Sub New()
        End Sub
        Public Sub AppendVertex(p As Point3d)
            m_Vertices.Add(p)
        End Sub
        Public ReadOnly Property NumVertices As Integer
            Get
                Return m_Vertices.Count
            End Get
        End Property
        Public Function VertexAt(index As Integer) As Point3d
            Return m_Vertices(index)
        End Function
        Public Sub SetVertexAt(index As Integer, p As Point3d)
            m_Vertices(index) = p
        End Sub
        Public ReadOnly Property StartPoint As Point3d
            Get
                Return m_Vertices(0)
            End Get
        End Property
        Public ReadOnly Property LastVertex As Point3d
            Get
                Return m_Vertices(m_Vertices.Count - 1)
            End Get
        End Property
        Public Property Annotation As ObjectId
            Get
                Return IdOf(Me, m_Annotation)
            End Get
            Set(value As ObjectId)
                m_Annotation = value.Handle.Value
            End Set
        End Property
        ''' Ties the last vertex to the annotation: it moves to the middle of the annotation's left or right edge, the side nearer the previous vertex.
        Public Sub EvaluateLeader()
            Dim ann = TryCast(If(m_Annotation = 0 OrElse Db Is Nothing OrElse Not Db.Objects.ContainsKey(m_Annotation), Nothing, Db.Objects(m_Annotation)), Entity)
            If ann Is Nothing OrElse m_Vertices.Count < 2 Then Return
            Dim ext = ann.GeometricExtents
            Dim prev = m_Vertices(m_Vertices.Count - 2)
            Dim y = (ext.MinPoint.Y + ext.MaxPoint.Y) / 2
            Dim x = If(Math.Abs(prev.X - ext.MinPoint.X) <= Math.Abs(prev.X - ext.MaxPoint.X), ext.MinPoint.X, ext.MaxPoint.X)
            m_Vertices(m_Vertices.Count - 1) = New Point3d(x, y, prev.Z)
        End Sub
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return m_Vertices
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_Vertices = m_Vertices.Select(Function(p) p.TransformBy(m)).ToList()
        End Sub
    End Class

    Public Enum ContentType
        NoneContent = 0
        BlockContent = 1
        MTextContent = 2
        ToleranceContent = 3
    End Enum

    ''' A multileader: leaders (each with its dogleg direction), their leader lines (vertex lists), and an MText content kept as its own fields.
    Partial Public Class MLeader
        Inherits Entity
        Friend m_DoglegLength As Double = 0.36
        Friend m_LandingGap As Double = 0.09
        Friend m_ArrowSize As Double = 0.18
        Friend m_ContentType As ContentType = ContentType.MTextContent
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_EnableLanding As Boolean = True
        Friend m_EnableDogleg As Boolean = True
        Public Property DoglegLength As Double
            Get
                Return m_DoglegLength
            End Get
            Set(value As Double)
                m_DoglegLength = value
            End Set
        End Property
        Public Property LandingGap As Double
            Get
                Return m_LandingGap
            End Get
            Set(value As Double)
                m_LandingGap = value
            End Set
        End Property
        Public Property ArrowSize As Double
            Get
                Return m_ArrowSize
            End Get
            Set(value As Double)
                m_ArrowSize = value
            End Set
        End Property
        Public Property ContentType As ContentType
            Get
                Return m_ContentType
            End Get
            Set(value As ContentType)
                m_ContentType = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Public Property EnableLanding As Boolean
            Get
                Return m_EnableLanding
            End Get
            Set(value As Boolean)
                m_EnableLanding = value
            End Set
        End Property
        Public Property EnableDogleg As Boolean
            Get
                Return m_EnableDogleg
            End Get
            Set(value As Boolean)
                m_EnableDogleg = value
            End Set
        End Property
        Friend m_LeaderDoglegs As New List(Of Vector3d)
        Friend m_LineLeader As New List(Of Integer)
        Friend m_LineCounts As New List(Of Integer)
        Friend m_LineVertices As New List(Of Point3d)
        Friend m_TextContents As String = ""
        Friend m_TextLocation As Point3d
        Friend m_TextHeight As Double = 0.18
        Friend m_TextAttachment As AttachmentPoint = AttachmentPoint.TopLeft
        Friend m_TextWidth As Double
        Friend m_TextStyle As Long

        Public Sub New()
        End Sub
        Public Function AddLeader() As Integer
            m_LeaderDoglegs.Add(Vector3d.XAxis)
            Return m_LeaderDoglegs.Count - 1
        End Function
        Public Function AddLeaderLine(leaderIndex As Integer) As Integer
            m_LineLeader.Add(leaderIndex)
            m_LineCounts.Add(0)
            Return m_LineLeader.Count - 1
        End Function
        Public Function AddLeaderLine(p As Point3d) As Integer
            If m_LeaderDoglegs.Count = 0 Then AddLeader()
            Dim i = AddLeaderLine(0)
            AddFirstVertex(i, p)
            Return i
        End Function
        Private Function LineStart(line As Integer) As Integer
            Return m_LineCounts.Take(line).Sum()
        End Function
        Public Sub AddFirstVertex(leaderLineIndex As Integer, p As Point3d)
            m_LineVertices.Insert(LineStart(leaderLineIndex), p)
            m_LineCounts(leaderLineIndex) += 1
        End Sub
        Public Sub AddLastVertex(leaderLineIndex As Integer, p As Point3d)
            m_LineVertices.Insert(LineStart(leaderLineIndex) + m_LineCounts(leaderLineIndex), p)
            m_LineCounts(leaderLineIndex) += 1
        End Sub
        Public Function GetFirstVertex(leaderLineIndex As Integer) As Point3d
            Return m_LineVertices(LineStart(leaderLineIndex))
        End Function
        Public Function GetLastVertex(leaderLineIndex As Integer) As Point3d
            Return m_LineVertices(LineStart(leaderLineIndex) + m_LineCounts(leaderLineIndex) - 1)
        End Function
        Public Function VerticesCount(leaderLineIndex As Integer) As Integer
            Return m_LineCounts(leaderLineIndex)
        End Function
        Public Function GetVertex(leaderLineIndex As Integer, index As Integer) As Point3d
            Return m_LineVertices(LineStart(leaderLineIndex) + index)
        End Function
        Public Function GetLeaderIndexes() As ArrayList
            Return New ArrayList(Enumerable.Range(0, m_LeaderDoglegs.Count).ToList())
        End Function
        Public Function GetLeaderLineIndexes(leaderIndex As Integer) As ArrayList
            Return New ArrayList(Enumerable.Range(0, m_LineLeader.Count).Where(Function(i) m_LineLeader(i) = leaderIndex).ToList())
        End Function
        Public Sub SetDogleg(leaderIndex As Integer, direction As Vector3d)
            m_LeaderDoglegs(leaderIndex) = direction
        End Sub
        Public Function GetDogleg(leaderIndex As Integer) As Vector3d
            Return m_LeaderDoglegs(leaderIndex)
        End Function
        ''' A copy of the content; setting it stores the given MText's text, place and look.
        Public Property MText As MText
            Get
                Dim t As New MText()
                t.SetPropertiesFrom(Me)
                t.m_Contents = m_TextContents : t.m_Location = m_TextLocation : t.m_TextHeight = m_TextHeight
                t.m_Attachment = m_TextAttachment : t.m_Width = m_TextWidth : t.m_TextStyle = m_TextStyle
                Return t
            End Get
            Set(value As MText)
                m_TextContents = value.m_Contents : m_TextLocation = value.m_Location : m_TextHeight = value.m_TextHeight
                m_TextAttachment = value.m_Attachment : m_TextWidth = value.m_Width : m_TextStyle = value.m_TextStyle
                m_ContentType = ContentType.MTextContent
            End Set
        End Property
        Public Property TextLocation As Point3d
            Get
                Return m_TextLocation
            End Get
            Set(value As Point3d)
                m_TextLocation = value
            End Set
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim pts As New List(Of Point3d)(m_LineVertices)
            If m_ContentType = ContentType.MTextContent AndAlso m_TextContents <> "" Then pts.AddRange(MText.BoundingPoints())
            Return pts
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_LineVertices = m_LineVertices.Select(Function(p) p.TransformBy(m)).ToList()
            m_LeaderDoglegs = m_LeaderDoglegs.Select(Function(v) v.TransformBy(m).GetNormal()).ToList()
            m_TextLocation = m_TextLocation.TransformBy(m)
            m_BlockPosition = m_BlockPosition.TransformBy(m)
            m_TextHeight *= New Vector3d(0, 1, 0).TransformBy(m).Length
        End Sub
    End Class

    ' ---------------------------------------------------------------- tables

    Public Enum CellAlignment
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum
    <Flags> Public Enum RowType
        UnknownRow = 0
        DataRow = 1
        TitleRow = 2
        HeaderRow = 4
    End Enum
    Public Enum FormatOption
        FormatOptionNone = 0
        ForEditing = 1
        ForExpression = 2
        UseMaximumPrecision = 4
        IgnoreMtextFormat = 8
        IgnoreMixedUnits = 16
    End Enum

    ''' A table: rows × columns of cells kept row by row in lists (text, alignment), with row heights and column widths.
    Partial Public Class Table
        Inherits Entity
        Friend m_Position As Point3d
        Friend m_Direction As Vector3d = Vector3d.XAxis
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Public Property Position As Point3d
            Get
                Return m_Position
            End Get
            Set(value As Point3d)
                m_Position = value
            End Set
        End Property
        Public Property Direction As Vector3d
            Get
                Return m_Direction
            End Get
            Set(value As Vector3d)
                m_Direction = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Friend m_TableStyle As Long
        Friend m_NumRows As Integer = 1
        Friend m_NumColumns As Integer = 1
        Friend m_RowHeights As New List(Of Double) From {0.3}
        Friend m_ColumnWidths As New List(Of Double) From {2.5}
        ' per cell, row by row
        Friend m_CellTexts As New List(Of String) From {""}
        Friend m_CellAlignments As New List(Of Integer) From {CInt(CellAlignment.TopCenter)}
        Friend m_CellFormats As New List(Of String) From {""}
        Friend m_CellDataTypes As New List(Of Integer) From {CInt(DataType.String)}
        Friend m_CellUnitTypes As New List(Of Integer) From {CInt(UnitType.Unitless)}
        Friend m_CellContentColors As New List(Of Color) From {Color.FromColorIndex(ColorMethod.ByBlock, 0)}
        Friend m_CellBackColors As New List(Of Color) From {Color.FromColorIndex(ColorMethod.None, 257)}
        Friend m_CellBlocks As New List(Of Long) From {0L}
        ' text height (0 = the style's for the row) and block scale (0 = fit the block to the cell)
        Friend m_CellTextHeights As New List(Of Double) From {0.0}
        Friend m_CellBlockScales As New List(Of Double) From {0.0}
        ' text style (0 = the style's for the row) and text rotation
        Friend m_CellTextStyles As New List(Of Long) From {0L}
        Friend m_CellTextRotations As New List(Of Integer) From {0}
        Friend m_ColumnNames As New List(Of String) From {""}
        ' merged ranges, four numbers each: top row, left column, bottom row, right column
        Friend m_MergedRanges As New List(Of Integer)

        ' The per-cell lists, and a new cell's value for each.
        Private Function CellLists() As IList()
            Return {m_CellTexts, m_CellAlignments, m_CellFormats, m_CellDataTypes, m_CellUnitTypes, m_CellContentColors, m_CellBackColors, m_CellBlocks, m_CellTextHeights, m_CellBlockScales, m_CellTextStyles, m_CellTextRotations}
        End Function
        Private Shared Function NewCell() As Object()
            Return {"", CInt(CellAlignment.TopLeft), "", CInt(DataType.String), CInt(UnitType.Unitless), Color.FromColorIndex(ColorMethod.ByBlock, 0), Color.FromColorIndex(ColorMethod.None, 257), 0L, 0.0, 0.0, 0L, 0}
        End Function
        ''' Pads lists that a drawing file gave shorter than the table (a hand-written file may leave some out).
        Friend Sub FixLists()
            Dim lists = CellLists(), vals = NewCell()
            For k = 0 To lists.Length - 1
                While lists(k).Count < m_NumRows * m_NumColumns
                    lists(k).Add(vals(k))
                End While
            Next
            While m_ColumnNames.Count < m_NumColumns
                m_ColumnNames.Add("")
            End While
        End Sub
        Private Sub InsertCell(at As Integer)
            Dim lists = CellLists(), vals = NewCell()
            For k = 0 To lists.Length - 1
                lists(k).Insert(at, vals(k))
            Next
        End Sub
        Private Sub RemoveCells(at As Integer, count As Integer)
            For Each l In CellLists()
                For k = 1 To count
                    l.RemoveAt(at)
                Next
            Next
        End Sub

        Public Sub New()
        End Sub
        Public Property TableStyle As ObjectId
            Get
                Dim db = DbOf(Me)
                If m_TableStyle = 0 AndAlso db IsNot Nothing Then Return db.Tablestyle
                Return IdOf(Me, m_TableStyle)
            End Get
            Set(value As ObjectId)
                m_TableStyle = value.Handle.Value
            End Set
        End Property
        Public ReadOnly Property Cells As CellRange
            Get
                FixLists()
                Return New CellRange(Me, 0, 0, m_NumRows - 1, m_NumColumns - 1)
            End Get
        End Property
        Public ReadOnly Property Rows As RowsCollection
            Get
                Return New RowsCollection(Me)
            End Get
        End Property
        Public ReadOnly Property Columns As ColumnsCollection
            Get
                FixLists()
                Return New ColumnsCollection(Me)
            End Get
        End Property
        Public Property NumRows As Integer
            Get
                Return m_NumRows
            End Get
            Set(value As Integer)
                SetSize(value, m_NumColumns)
            End Set
        End Property
        Public Property NumColumns As Integer
            Get
                Return m_NumColumns
            End Get
            Set(value As Integer)
                SetSize(m_NumRows, value)
            End Set
        End Property
        Public Sub SetSize(rows As Integer, columns As Integer)
            If rows > m_NumRows Then InsertRows(m_NumRows, m_RowHeights(m_NumRows - 1), rows - m_NumRows)
            If rows < m_NumRows Then DeleteRows(rows, m_NumRows - rows)
            If columns > m_NumColumns Then InsertColumns(m_NumColumns, m_ColumnWidths(m_NumColumns - 1), columns - m_NumColumns)
            If columns < m_NumColumns Then DeleteColumns(columns, m_NumColumns - columns)
        End Sub
        Public Sub InsertRows(row As Integer, height As Double, rows As Integer)
            FixLists()
            ShiftMerges(0, row, rows)
            For k = 1 To rows
                m_RowHeights.Insert(row, height)
                Dim at = row * m_NumColumns
                For c = 0 To m_NumColumns - 1
                    InsertCell(at)
                Next
                m_NumRows += 1
            Next
        End Sub
        Public Sub DeleteRows(row As Integer, rows As Integer)
            FixLists()
            ShiftMerges(0, row, -rows)
            m_RowHeights.RemoveRange(row, rows)
            RemoveCells(row * m_NumColumns, rows * m_NumColumns)
            m_NumRows -= rows
        End Sub
        Public Sub InsertColumns(col As Integer, width As Double, columns As Integer)
            FixLists()
            ShiftMerges(1, col, columns)
            For k = 1 To columns
                m_ColumnWidths.Insert(col, width)
                m_ColumnNames.Insert(col, "")
                For r = m_NumRows - 1 To 0 Step -1
                    InsertCell(r * m_NumColumns + col)
                Next
                m_NumColumns += 1
            Next
        End Sub
        Public Sub DeleteColumns(col As Integer, columns As Integer)
            FixLists()
            ShiftMerges(1, col, -columns)
            For r = m_NumRows - 1 To 0 Step -1
                RemoveCells(r * m_NumColumns + col, columns)
            Next
            m_ColumnWidths.RemoveRange(col, columns)
            m_ColumnNames.RemoveRange(col, columns)
            m_NumColumns -= columns
        End Sub
        ''' Moves merged ranges for rows (axis 0) or columns (axis 1) inserted (count > 0) or deleted (count < 0) at index;
        ''' a range that loses a row or column it spans is unmerged.
        Private Sub ShiftMerges(axis As Integer, index As Integer, count As Integer)
            Dim kept As New List(Of Integer)
            For i = 0 To m_MergedRanges.Count - 4 Step 4
                Dim r = m_MergedRanges.GetRange(i, 4)
                Dim lo = r(axis), hi = r(axis + 2)
                If count > 0 Then
                    If lo >= index Then lo += count
                    If hi >= index Then hi += count
                ElseIf hi >= index Then
                    If lo < index - count Then Continue For
                    lo += count : hi += count
                End If
                r(axis) = lo : r(axis + 2) = hi
                kept.AddRange(r)
            Next
            m_MergedRanges = kept
        End Sub
        ' Row heights and column widths are kept as set and cells are read live, so nothing is left to lay out.
        Public Sub GenerateLayout()
        End Sub
        Public Sub RecomputeTableBlock(forceUpdate As Boolean)
        End Sub
        ''' Setting the width scales every column by the same factor.
        Public Property Width As Double
            Get
                Return m_ColumnWidths.Sum()
            End Get
            Set(value As Double)
                Dim f = value / m_ColumnWidths.Sum()
                m_ColumnWidths = m_ColumnWidths.Select(Function(w) w * f).ToList()
            End Set
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return m_RowHeights.Sum()
            End Get
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim a = AngleXY(m_Direction), p = m_Position
            Return {p, Rotated(p, p, a, Width, 0), Rotated(p, p, a, Width, -Height), Rotated(p, p, a, 0, -Height)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim s = m_Direction.TransformBy(m).Length
            m_Position = m_Position.TransformBy(m)
            m_Direction = m_Direction.TransformBy(m).GetNormal()
            m_RowHeights = m_RowHeights.Select(Function(h) h * s).ToList()
            m_ColumnWidths = m_ColumnWidths.Select(Function(w) w * s).ToList()
        End Sub
    End Class

    ''' A cell or a range of cells of a table; a range's values are those of its top left cell.
    Partial Public Class CellRange
        Friend ReadOnly Tbl As Table
        Public ReadOnly Property TopRow As Integer
        Public ReadOnly Property LeftColumn As Integer
        Public ReadOnly Property BottomRow As Integer
        Public ReadOnly Property RightColumn As Integer
        Friend Sub New(t As Table, top As Integer, left As Integer, bottom As Integer, right As Integer)
            Tbl = t : TopRow = top : LeftColumn = left : BottomRow = bottom : RightColumn = right
        End Sub
        Public Shared Function Create(t As Table, topRow As Integer, leftColumn As Integer, bottomRow As Integer, rightColumn As Integer) As CellRange
            Return New CellRange(t, topRow, leftColumn, bottomRow, rightColumn)
        End Function
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                If row < 0 OrElse row >= Tbl.m_NumRows OrElse column < 0 OrElse column >= Tbl.m_NumColumns Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidIndex, "eInvalidIndex")
                Return New Cell(Tbl, row, column)
            End Get
        End Property
        Private ReadOnly Property Index As Integer
            Get
                Return TopRow * Tbl.m_NumColumns + LeftColumn
            End Get
        End Property
        Public Property TextString As String
            Get
                Return Tbl.m_CellTexts(Index)
            End Get
            Set(value As String)
                For r = TopRow To BottomRow
                    For c = LeftColumn To RightColumn
                        Tbl.m_CellTexts(r * Tbl.m_NumColumns + c) = If(value, "")
                    Next
                Next
            End Set
        End Property
        Public Function GetTextString(opt As FormatOption) As String
            Dim s = TextString
            Return If((opt And FormatOption.IgnoreMtextFormat) <> 0, StripCodes(s), s)
        End Function
        Public Property Value As Object
            Get
                Dim d As Double
                If Tbl.m_CellDataTypes(Index) = CInt(DatabaseServices.DataType.Double) AndAlso Double.TryParse(TextString, d) Then Return d
                Return TextString
            End Get
            Set(v As Object)
                TextString = Convert.ToString(v, Globalization.CultureInfo.CurrentCulture)
            End Set
        End Property
        Private Sub SetAll(list As IList, value As Object)
            For r = TopRow To BottomRow
                For c = LeftColumn To RightColumn
                    list(r * Tbl.m_NumColumns + c) = value
                Next
            Next
        End Sub
        Public Property DataFormat As String
            Get
                Return Tbl.m_CellFormats(Index)
            End Get
            Set(value As String)
                SetAll(Tbl.m_CellFormats, If(value, ""))
            End Set
        End Property
        Public Property DataType As DataTypeParameter
            Get
                Return New DataTypeParameter(CType(Tbl.m_CellDataTypes(Index), DatabaseServices.DataType), CType(Tbl.m_CellUnitTypes(Index), UnitType))
            End Get
            Set(value As DataTypeParameter)
                SetAll(Tbl.m_CellDataTypes, CInt(value.DataType))
                SetAll(Tbl.m_CellUnitTypes, CInt(value.UnitType))
            End Set
        End Property
        Public Property ContentColor As Color
            Get
                Return Tbl.m_CellContentColors(Index)
            End Get
            Set(value As Color)
                SetAll(Tbl.m_CellContentColors, value)
            End Set
        End Property
        Public Property BackgroundColor As Color
            Get
                Return Tbl.m_CellBackColors(Index)
            End Get
            Set(value As Color)
                SetAll(Tbl.m_CellBackColors, value)
            End Set
        End Property
        Public Property BlockTableRecordId As ObjectId
            Get
                Return IdOf(Tbl, Tbl.m_CellBlocks(Index))
            End Get
            Set(value As ObjectId)
                SetAll(Tbl.m_CellBlocks, value.Handle.Value)
            End Set
        End Property
        Public Property Alignment As CellAlignment
            Get
                Return CType(Tbl.m_CellAlignments(Index), CellAlignment)
            End Get
            Set(value As CellAlignment)
                For r = TopRow To BottomRow
                    For c = LeftColumn To RightColumn
                        Tbl.m_CellAlignments(r * Tbl.m_NumColumns + c) = CInt(value)
                    Next
                Next
            End Set
        End Property
    End Class

    Partial Public Class Cell
        Inherits CellRange
        Friend Sub New(t As Table, row As Integer, column As Integer)
            MyBase.New(t, row, column, row, column)
        End Sub
    End Class

    Partial Public Class Row
        Private ReadOnly mTbl As Table
        Private ReadOnly mIndex As Integer
        Friend Sub New(t As Table, i As Integer)
            mTbl = t : mIndex = i
        End Sub
        Public Property Height As Double
            Get
                Return mTbl.m_RowHeights(mIndex)
            End Get
            Set(value As Double)
                mTbl.m_RowHeights(mIndex) = value
            End Set
        End Property
    End Class

    Partial Public Class Column
        Private ReadOnly mTbl As Table
        Private ReadOnly mIndex As Integer
        Friend Sub New(t As Table, i As Integer)
            mTbl = t : mIndex = i
        End Sub
        Public Property Width As Double
            Get
                Return mTbl.m_ColumnWidths(mIndex)
            End Get
            Set(value As Double)
                mTbl.m_ColumnWidths(mIndex) = value
            End Set
        End Property
    End Class

    Partial Public Class RowsCollection
        Private ReadOnly mTbl As Table
        Friend Sub New(t As Table)
            mTbl = t
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return mTbl.m_NumRows
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return New Row(mTbl, index)
            End Get
        End Property
    End Class

    Partial Public Class ColumnsCollection
        Private ReadOnly mTbl As Table
        Friend Sub New(t As Table)
            mTbl = t
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return mTbl.m_NumColumns
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return New Column(mTbl, index)
            End Get
        End Property
    End Class

    ' ---------------------------------------------------------------- images

    ''' An image placed by its origin and the vectors of its bottom and left edges; a clip boundary in image pixels if clipped.
    Partial Public Class RasterImage
        Inherits Entity
        Friend m_Brightness As Integer = 50
        Friend m_Contrast As Integer = 50
        Friend m_Fade As Integer
        Friend m_ShowImage As Boolean = True
        Friend m_IsClipped As Boolean
        Friend m_ImageTransparency As Boolean
        Public Property Brightness As Integer
            Get
                Return m_Brightness
            End Get
            Set(value As Integer)
                m_Brightness = value
            End Set
        End Property
        Public Property Contrast As Integer
            Get
                Return m_Contrast
            End Get
            Set(value As Integer)
                m_Contrast = value
            End Set
        End Property
        Public Property Fade As Integer
            Get
                Return m_Fade
            End Get
            Set(value As Integer)
                m_Fade = value
            End Set
        End Property
        Public Property ShowImage As Boolean
            Get
                Return m_ShowImage
            End Get
            Set(value As Boolean)
                m_ShowImage = value
            End Set
        End Property
        Public Property IsClipped As Boolean
            Get
                Return m_IsClipped
            End Get
            Set(value As Boolean)
                m_IsClipped = value
            End Set
        End Property
        Public Property ImageTransparency As Boolean
            Get
                Return m_ImageTransparency
            End Get
            Set(value As Boolean)
                m_ImageTransparency = value
            End Set
        End Property
        Friend m_Origin As Point3d
        Friend m_U As Vector3d = Vector3d.XAxis
        Friend m_V As Vector3d = Vector3d.YAxis
        Friend m_ImageDef As Long
        Friend m_ClipBoundary As New List(Of Point2d)

        Public Sub New()
        End Sub
        Public Property ImageDefId As ObjectId
            Get
                Return IdOf(Me, m_ImageDef)
            End Get
            Set(value As ObjectId)
                m_ImageDef = value.Handle.Value
                DefDb = value.Database
            End Set
        End Property
        ''' The drawing of the definition, read while the image is in no drawing yet.
        Private DefDb As Database
        Public Property Orientation As CoordinateSystem3d
            Get
                Return New CoordinateSystem3d(m_Origin, m_U, m_V)
            End Get
            Set(value As CoordinateSystem3d)
                m_Origin = value.Origin : m_U = value.Xaxis : m_V = value.Yaxis
            End Set
        End Property
        Public Function SetOrientation(origin As Point3d, uCorner As Vector3d, vOnPlane As Vector3d) As Boolean
            m_Origin = origin : m_U = uCorner : m_V = vOnPlane
            Return True
        End Function
        Friend ReadOnly Property Pixels As Vector2d
            Get
                Dim db = If(Me.Db, If(DefDb, DbOf(Me)))
                Dim d = TryCast(If(m_ImageDef = 0 OrElse db Is Nothing, Nothing, db.Objects(m_ImageDef)), RasterImageDef)
                Return If(d Is Nothing OrElse d.m_PixelsX = 0, New Vector2d(1, 1), d.Size)
            End Get
        End Property
        ''' Width and height of the image in drawing units.
        Public ReadOnly Property Scale As Vector2d
            Get
                Return New Vector2d(m_U.Length, m_V.Length)
            End Get
        End Property
        Public ReadOnly Property ImageSize As Vector2d
            Get
                Return Pixels
            End Get
        End Property
        Public Sub SetClipBoundary(type As ClipBoundaryType, pts As Point2dCollection)
            m_ClipBoundary = pts.ToList()
            m_IsClipped = (type = ClipBoundaryType.Poly OrElse type = ClipBoundaryType.Rectangle) AndAlso pts.Count > 0
        End Sub
        Public ReadOnly Property ClipBoundary As Point2dCollection
            Get
                Return New Point2dCollection(m_ClipBoundary.ToArray())
            End Get
        End Property
        ''' The boundary in world coordinates, closed: the clip boundary if clipped (a rectangle given by two corners), else the image's corners.
        Public Function GetVertices() As Point3dCollection
            Dim px = Pixels
            Dim uv As New List(Of Point2d)
            If m_IsClipped AndAlso m_ClipBoundary.Count >= 2 Then
                uv.AddRange(m_ClipBoundary)
                If uv.Count = 2 Then uv = New List(Of Point2d) From {uv(0), New Point2d(uv(1).X, uv(0).Y), uv(1), New Point2d(uv(0).X, uv(1).Y)}
                uv = uv.Select(Function(p) New Point2d(p.X / px.X, 1 - p.Y / px.Y)).ToList()
            Else
                uv.AddRange({New Point2d(0, 0), New Point2d(1, 0), New Point2d(1, 1), New Point2d(0, 1)})
            End If
            If uv(0).GetDistanceTo(uv(uv.Count - 1)) > 0 Then uv.Add(uv(0))
            Return New Point3dCollection(uv.Select(Function(p) m_Origin + m_U * p.X + m_V * p.Y).ToArray())
        End Function
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return GetVertices().ToArray()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_Origin = m_Origin.TransformBy(m)
            m_U = m_U.TransformBy(m)
            m_V = m_V.TransformBy(m)
        End Sub
    End Class

    Public Enum ClipBoundaryType
        Invalid = 0
        Rectangle = 1
        Poly = 2
    End Enum

    ''' An image file: its name, and its size in pixels and colour depth read from the file by Load.
    Partial Public Class RasterImageDef
        Inherits DBObject
        Friend m_SourceFileName As String = ""
        Friend m_ActiveFileName As String = ""
        Public Property SourceFileName As String
            Get
                Return m_SourceFileName
            End Get
            Set(value As String)
                m_SourceFileName = value
            End Set
        End Property
        Public Property ActiveFileName As String
            Get
                Return m_ActiveFileName
            End Get
            Set(value As String)
                m_ActiveFileName = value
            End Set
        End Property
        Friend m_PixelsX As Integer
        Friend m_PixelsY As Integer
        Friend m_ColorDepth As Integer
        Friend m_FileType As String = ""
        Friend m_IsLoaded As Boolean

        Public Sub New()
        End Sub
        Public Shared Function GetImageDictionary(db As Database) As ObjectId
            Dim nod = DirectCast(db.Objects(Database.NamedDictHandle), DBDictionary)
            Return If(nod.Contains("ACAD_IMAGE_DICT"), nod.GetAt("ACAD_IMAGE_DICT"), ObjectId.Null)
        End Function
        Public Shared Function CreateImageDictionary(db As Database) As ObjectId
            Dim id = GetImageDictionary(db)
            If Not id.IsNull Then Return id
            Dim nod = DirectCast(db.Objects(Database.NamedDictHandle), DBDictionary)
            Return nod.SetAt("ACAD_IMAGE_DICT", New DBDictionary())
        End Function
        Public Sub Load()
            Dim path = If(m_ActiveFileName <> "" AndAlso IO.File.Exists(m_ActiveFileName), m_ActiveFileName, m_SourceFileName)
            If Not IO.File.Exists(path) Then Throw New Teigha.Runtime.Exception(ErrorStatus.FileNotFound, "eFileNotFound")
            Using stream = IO.File.OpenRead(path), img = System.Drawing.Image.FromStream(stream)
                m_PixelsX = img.Width
                m_PixelsY = img.Height
                m_ColorDepth = System.Drawing.Image.GetPixelFormatSize(img.PixelFormat)
                m_DpiX = img.HorizontalResolution
                m_DpiY = img.VerticalResolution
                m_FileType = New System.Drawing.ImageFormatConverter().ConvertToInvariantString(img.RawFormat).ToUpperInvariant()
            End Using
            m_ActiveFileName = IO.Path.GetFullPath(path)
            m_IsLoaded = True
        End Sub
        Public Sub Unload(modifyDatabase As Boolean)
            m_IsLoaded = False
        End Sub
        Public Sub UpdateEntities()
        End Sub
        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return m_IsLoaded
            End Get
        End Property
        Public ReadOnly Property Size As Vector2d
            Get
                Return New Vector2d(m_PixelsX, m_PixelsY)
            End Get
        End Property
        Public ReadOnly Property ColorDepth As Integer
            Get
                Return m_ColorDepth
            End Get
        End Property
        Public ReadOnly Property FileType As String
            Get
                Return m_FileType
            End Get
        End Property
    End Class

    ' ---------------------------------------------------------------- multilines

    Public Enum MlineJustification
        Top = 0
        Zero = 1
        Bottom = 2
    End Enum

    Partial Public Class Mline
        Inherits Entity
        Friend m_Justification As MlineJustification = MlineJustification.Top
        Friend m_Scale As Double = 1.0
        Friend m_Normal As Vector3d = Vector3d.ZAxis
        Friend m_IsClosed As Boolean
        Public Property Justification As MlineJustification
            Get
                Return m_Justification
            End Get
            Set(value As MlineJustification)
                m_Justification = value
            End Set
        End Property
        Public Property Scale As Double
            Get
                Return m_Scale
            End Get
            Set(value As Double)
                m_Scale = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
            Set(value As Vector3d)
                m_Normal = value
            End Set
        End Property
        Public Property IsClosed As Boolean
            Get
                Return m_IsClosed
            End Get
            Set(value As Boolean)
                m_IsClosed = value
            End Set
        End Property
        Friend m_Vertices As New List(Of Point3d)
        Friend m_Style As Long

        Public Sub New()
        End Sub
        Public Property Style As ObjectId
            Get
                Return IdOf(Me, m_Style)
            End Get
            Set(value As ObjectId)
                m_Style = value.Handle.Value
            End Set
        End Property
        Public Sub AppendSegment(p As Point3d)
            m_Vertices.Add(p)
        End Sub
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return m_Vertices.Count
            End Get
        End Property
        Public Function VertexAt(index As Integer) As Point3d
            Return m_Vertices(index)
        End Function
        Public Sub MoveVertexAt(index As Integer, p As Point3d)
            m_Vertices(index) = p
        End Sub
        Public Sub RemoveLastSegment(ByRef lastVertex As Point3d)
            lastVertex = m_Vertices(m_Vertices.Count - 1)
            m_Vertices.RemoveAt(m_Vertices.Count - 1)
        End Sub
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return m_Vertices
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_Vertices = m_Vertices.Select(Function(p) p.TransformBy(m)).ToList()
            m_Scale *= New Vector3d(1, 0, 0).TransformBy(m).Length
        End Sub
    End Class

    ' ---------------------------------------------------------------- viewports

    Partial Public Class Viewport
        Inherits Entity
        Friend m_CenterPoint As Point3d
        Friend m_Width As Double
        Friend m_Height As Double
        Friend m_ViewCenter As Point2d
        Friend m_ViewDirection As Vector3d = Vector3d.ZAxis
        Friend m_ViewHeight As Double
        Friend m_ViewTarget As Point3d
        Friend m_On As Boolean
        Friend m_Locked As Boolean
        Friend m_TwistAngle As Double
        Public Property CenterPoint As Point3d
            Get
                Return m_CenterPoint
            End Get
            Set(value As Point3d)
                m_CenterPoint = value
            End Set
        End Property
        Public Property Width As Double
            Get
                Return m_Width
            End Get
            Set(value As Double)
                m_Width = value
            End Set
        End Property
        Public Property Height As Double
            Get
                Return m_Height
            End Get
            Set(value As Double)
                m_Height = value
            End Set
        End Property
        Public Property ViewCenter As Point2d
            Get
                Return m_ViewCenter
            End Get
            Set(value As Point2d)
                m_ViewCenter = value
            End Set
        End Property
        Public Property ViewDirection As Vector3d
            Get
                Return m_ViewDirection
            End Get
            Set(value As Vector3d)
                m_ViewDirection = value
            End Set
        End Property
        Public Property ViewHeight As Double
            Get
                Return m_ViewHeight
            End Get
            Set(value As Double)
                m_ViewHeight = value
            End Set
        End Property
        Public Property ViewTarget As Point3d
            Get
                Return m_ViewTarget
            End Get
            Set(value As Point3d)
                m_ViewTarget = value
            End Set
        End Property
        Public Property [On] As Boolean
            Get
                Return m_On
            End Get
            Set(value As Boolean)
                m_On = value
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Return m_Locked
            End Get
            Set(value As Boolean)
                m_Locked = value
            End Set
        End Property
        Public Property TwistAngle As Double
            Get
                Return m_TwistAngle
            End Get
            Set(value As Double)
                m_TwistAngle = value
            End Set
        End Property
        Friend m_Number As Integer

        Public Sub New()
        End Sub
        Public ReadOnly Property Number As Integer
            Get
                Return m_Number
            End Get
        End Property
        ''' Paper units per model unit.
        Public Property CustomScale As Double
            Get
                Return If(m_ViewHeight = 0, 1.0, m_Height / m_ViewHeight)
            End Get
            Set(value As Double)
                m_ViewHeight = m_Height / value
            End Set
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim c = m_CenterPoint, w = m_Width / 2, h = m_Height / 2
            Return {New Point3d(c.X - w, c.Y - h, c.Z), New Point3d(c.X + w, c.Y + h, c.Z)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim s = New Vector3d(1, 0, 0).TransformBy(m).Length
            m_CenterPoint = m_CenterPoint.TransformBy(m)
            m_Width *= s
            m_Height *= s
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- regions and solids

    Public Enum BooleanOperationType
        BoolUnite = 0
        BoolIntersect = 1
        BoolSubtract = 2
    End Enum

    ''' A planar region: its boundary loops as polylines (vertices, bulges) at an elevation; a loop inside an odd number of others is a hole.
    ''' Boolean operations cut the loops where they meet and keep the pieces that bound the result.
    Partial Public Class Region
        Inherits Entity
        Friend m_LoopCounts As New List(Of Integer)
        Friend m_LoopVertices As New List(Of Point2d)
        Friend m_LoopBulges As New List(Of Double)
        Friend m_Elevation As Double
        Friend m_Normal As Vector3d = Vector3d.ZAxis

        Public Sub New()
        End Sub
        ''' One region for each closed curve of the collection.
        Public Shared Function CreateFromCurves(curveSegments As DBObjectCollection) As DBObjectCollection
            Dim result As New DBObjectCollection
            For Each c In curveSegments
                Dim r As New Region()
                r.SetPropertiesFrom(DirectCast(c, Entity))
                Dim vb = Loops.PolyOf(c, r.m_Elevation)
                r.AddLoop(vb.Item1, vb.Item2)
                result.Add(r)
            Next
            Return result
        End Function
        Private Sub AddLoop(v As List(Of Point2d), b As List(Of Double))
            m_LoopCounts.Add(v.Count)
            m_LoopVertices.AddRange(v)
            m_LoopBulges.AddRange(b)
        End Sub
        Friend Function LoopList() As List(Of Tuple(Of List(Of Point2d), List(Of Double)))
            Dim list As New List(Of Tuple(Of List(Of Point2d), List(Of Double)))
            Dim k = 0
            For Each n In m_LoopCounts
                list.Add(Tuple.Create(m_LoopVertices.GetRange(k, n), m_LoopBulges.GetRange(k, n)))
                k += n
            Next
            Return list
        End Function
        Public ReadOnly Property Area As Double
            Get
                Return Loops.AreaOf(LoopList())
            End Get
        End Property
        Public ReadOnly Property Perimeter As Double
            Get
                Return LoopList().Sum(Function(l) Loops.Length(l.Item1, l.Item2, True))
            End Get
        End Property
        Public Overrides ReadOnly Property IsPlanar As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return m_LoopCounts.Count = 0
            End Get
        End Property
        Public ReadOnly Property Normal As Vector3d
            Get
                Return m_Normal
            End Get
        End Property
        ''' The boundary of the result: the edges of both regions are cut where they meet, a piece stays where the result lies
        ''' on one side of it only (once where both regions have it), turned to have the result on its left, and the pieces
        ''' are joined into loops, straight pieces in line and arcs of one circle made one.
        Public Sub BooleanOperation(operation As BooleanOperationType, otherRegion As Region)
            Dim mine = LoopList(), theirs = otherRegion.LoopList()
            Dim inResult As Func(Of Point2d, Boolean)
            Select Case operation
                Case BooleanOperationType.BoolUnite
                    inResult = Function(p) InsideArea(p, mine) OrElse InsideArea(p, theirs)
                Case BooleanOperationType.BoolSubtract
                    inResult = Function(p) InsideArea(p, mine) AndAlso Not InsideArea(p, theirs)
                Case Else
                    inResult = Function(p) InsideArea(p, mine) AndAlso InsideArea(p, theirs)
            End Select
            Dim all = mine.Concat(theirs).SelectMany(Function(l) l.Item1).ToList()
            Dim tol = 0.0000000001 * (1 + all.Select(Function(p) Math.Max(Math.Abs(p.X), Math.Abs(p.Y))).DefaultIfEmpty(0).Max())
            ' points closer than tol are one point
            Dim pool As New List(Of Point2d)
            Dim snap = Function(p As Point2d) As Point2d
                           Dim k = pool.FindIndex(Function(x) x.GetDistanceTo(p) <= tol)
                           If k >= 0 Then Return pool(k)
                           pool.Add(p)
                           Return p
                       End Function
            Dim edgesOf = Function(loops As List(Of Tuple(Of List(Of Point2d), List(Of Double)))) As List(Of Piece)
                              Dim res As New List(Of Piece)
                              For Each l In loops
                                  For i = 0 To l.Item1.Count - 1
                                      Dim e As New Piece(snap(l.Item1(i)), snap(l.Item1((i + 1) Mod l.Item1.Count)), l.Item2(i))
                                      If e.A.GetDistanceTo(e.B) > tol Then res.Add(e)
                                  Next
                              Next
                              Return res
                          End Function
            Dim edgesA = edgesOf(mine), edgesB = edgesOf(theirs)
            For Each e In edgesA
                For Each f In edgesB
                    For Each p In Piece.Meets(e, f, tol).Concat({e.A, e.B, f.A, f.B})
                        If e.Holds(p, tol) AndAlso f.Holds(p, tol) Then
                            Dim q = snap(p)
                            e.Cuts.Add(q) : f.Cuts.Add(q)
                        End If
                    Next
                Next
            Next
            Dim kept As New List(Of Piece)
            For Each e In edgesA.Concat(edgesB)
                Dim sweep = 4 * Math.Atan(e.Bulge)
                Dim stops = e.Cuts.Where(Function(p) p.GetDistanceTo(e.A) > tol AndAlso p.GetDistanceTo(e.B) > tol).Distinct().OrderBy(Function(p) e.At(p)).ToList()
                stops.Insert(0, e.A) : stops.Add(e.B)
                For i = 0 To stops.Count - 2
                    Dim g As New Piece(stops(i), stops(i + 1), If(e.Bulge = 0, 0, Math.Tan(sweep * (e.At(stops(i + 1)) - e.At(stops(i))) / 4)))
                    Dim c = g.A.GetDistanceTo(g.B), m = g.Mid(), eps = Math.Min(1000 * tol, c / 4)
                    If c <= tol Then Continue For
                    ' a point on each side of the piece's middle
                    Dim n As New Vector2d(-(g.B.Y - g.A.Y) / c * eps, (g.B.X - g.A.X) / c * eps)
                    Dim left = inResult(m + n)
                    If left = inResult(m - n) Then Continue For
                    If Not left Then g = New Piece(g.B, g.A, -g.Bulge)
                    If Not kept.Any(Function(k) k.A.GetDistanceTo(g.A) <= tol AndAlso k.B.GetDistanceTo(g.B) <= tol AndAlso k.Mid().GetDistanceTo(g.Mid()) <= eps) Then kept.Add(g)
                Next
            Next
            m_LoopCounts.Clear() : m_LoopVertices.Clear() : m_LoopBulges.Clear()
            While kept.Count > 0
                Dim lp As New List(Of Piece) From {kept(0)}
                kept.RemoveAt(0)
                Do While lp.Last().B.GetDistanceTo(lp(0).A) > tol
                    Dim k = kept.FindIndex(Function(x) x.A.GetDistanceTo(lp.Last().B) <= tol)
                    If k < 0 Then Exit Do
                    lp.Add(kept(k)) : kept.RemoveAt(k)
                Loop
                Dim i = 0
                While lp.Count > 2 AndAlso i < lp.Count
                    Dim p = lp(i), q = lp((i + 1) Mod lp.Count)
                    Dim joined = (p.Bulge = 0 AndAlso q.Bulge = 0 AndAlso Math.Abs(Cross(p.A, p.B, q.B)) <= tol * p.A.GetDistanceTo(q.B) AndAlso
                                  (p.B.X - p.A.X) * (q.B.X - q.A.X) + (p.B.Y - p.A.Y) * (q.B.Y - q.A.Y) > 0) OrElse
                                 (p.Bulge * q.Bulge > 0 AndAlso p.Center().GetDistanceTo(q.Center()) <= 1000 * tol AndAlso Math.Abs(p.Radius() - q.Radius()) <= 1000 * tol)
                    If joined Then
                        lp(i) = New Piece(p.A, q.B, Math.Tan(Math.Atan(p.Bulge) + Math.Atan(q.Bulge)))
                        lp.RemoveAt((i + 1) Mod lp.Count)
                        i = 0
                    Else
                        i += 1
                    End If
                End While
                AddLoop(lp.Select(Function(g) g.A).ToList(), lp.Select(Function(g) g.Bulge).ToList())
            End While
            otherRegion.m_LoopCounts.Clear() : otherRegion.m_LoopVertices.Clear() : otherRegion.m_LoopBulges.Clear()
        End Sub
        ''' Whether a point lies in the area of the loops (inside an odd number of them).
        Private Shared Function InsideArea(p As Point2d, loops As List(Of Tuple(Of List(Of Point2d), List(Of Double)))) As Boolean
            Return loops.Where(Function(l) InsideLoop(p, l)).Count() Mod 2 = 1
        End Function
        ''' Inside the loop's polygon of chords, turned over by each arc whose segment (between chord and arc) holds the point.
        Private Shared Function InsideLoop(p As Point2d, l As Tuple(Of List(Of Point2d), List(Of Double))) As Boolean
            Dim v = l.Item1, res = v.Count > 2 AndAlso Loops.Inside(p, v)
            For i = 0 To v.Count - 1
                If l.Item2(i) = 0 Then Continue For
                Dim e As New Piece(v(i), v((i + 1) Mod v.Count), l.Item2(i))
                ' a point on the chord is taken as the polygon test takes it: moved a little to the right, else a little up
                Dim s = Cross(e.A, e.B, p)
                If s = 0 Then s = If(e.A.Y <> e.B.Y, e.A.Y - e.B.Y, e.B.X - e.A.X)
                If e.Center().GetDistanceTo(p) < e.Radius() AndAlso s * Cross(e.A, e.B, e.Mid()) > 0 Then res = Not res
            Next
            Return res
        End Function
        ' (a - o) × (b - o): positive when b lies left of the way from o to a.
        Private Shared Function Cross(o As Point2d, a As Point2d, b As Point2d) As Double
            Return (a.X - o.X) * (b.Y - o.Y) - (a.Y - o.Y) * (b.X - o.X)
        End Function
        ''' A piece of boundary from A to B: straight, or an arc turning 4·atan(Bulge) (counterclockwise positive); Cuts: where it is to be cut.
        Private Class Piece
            Public ReadOnly A, B As Point2d
            Public ReadOnly Bulge As Double
            Public ReadOnly Cuts As New List(Of Point2d)
            Public Sub New(a As Point2d, b As Point2d, bulge As Double)
                Me.A = a : Me.B = b : Me.Bulge = bulge
            End Sub
            Public Function Center() As Point2d
                Dim c = A.GetDistanceTo(B), d = c / (2 * Math.Tan(2 * Math.Atan(Bulge)))
                Return New Point2d((A.X + B.X) / 2 - (B.Y - A.Y) / c * d, (A.Y + B.Y) / 2 + (B.X - A.X) / c * d)
            End Function
            Public Function Radius() As Double
                Return Center().GetDistanceTo(A)
            End Function
            ''' The middle of the piece.
            Public Function Mid() As Point2d
                Return New Point2d((A.X + B.X) / 2 + Bulge / 2 * (B.Y - A.Y), (A.Y + B.Y) / 2 - Bulge / 2 * (B.X - A.X))
            End Function
            ''' Where p lies along the piece: 0 at A, 1 at B (on an arc: the share of its turn).
            Public Function At(p As Point2d) As Double
                If Bulge = 0 Then Return ((p.X - A.X) * (B.X - A.X) + (p.Y - A.Y) * (B.Y - A.Y)) / A.GetDistanceTo(B) ^ 2
                Dim o = Center(), sweep = 4 * Math.Atan(Bulge)
                Dim f = Math.Atan2(Cross(o, A, p), (A.X - o.X) * (p.X - o.X) + (A.Y - o.Y) * (p.Y - o.Y))
                If sweep > 0 AndAlso f < 0 Then f += 2 * Math.PI
                If sweep < 0 AndAlso f > 0 Then f -= 2 * Math.PI
                Return f / sweep
            End Function
            Public Function Holds(p As Point2d, tol As Double) As Boolean
                If p.GetDistanceTo(A) <= tol OrElse p.GetDistanceTo(B) <= tol Then Return True
                Dim s = At(p)
                If s < 0 OrElse s > 1 Then Return False
                If Bulge <> 0 Then Return Math.Abs(Center().GetDistanceTo(p) - Radius()) <= tol
                Return p.GetDistanceTo(New Point2d(A.X + (B.X - A.X) * s, A.Y + (B.Y - A.Y) * s)) <= tol
            End Function
            ''' Where the lines or circles of two pieces meet (a touching counts once).
            Public Shared Function Meets(e As Piece, f As Piece, tol As Double) As List(Of Point2d)
                Dim res As New List(Of Point2d)
                If e.Bulge = 0 AndAlso f.Bulge = 0 Then
                    Dim det = (e.B.X - e.A.X) * (f.B.Y - f.A.Y) - (e.B.Y - e.A.Y) * (f.B.X - f.A.X)
                    If det = 0 Then Return res
                    Dim t = ((f.A.X - e.A.X) * (f.B.Y - f.A.Y) - (f.A.Y - e.A.Y) * (f.B.X - f.A.X)) / det
                    res.Add(New Point2d(e.A.X + (e.B.X - e.A.X) * t, e.A.Y + (e.B.Y - e.A.Y) * t))
                ElseIf e.Bulge = 0 OrElse f.Bulge = 0 Then
                    Dim ln = If(e.Bulge = 0, e, f), o = If(e.Bulge = 0, f, e).Center(), r = If(e.Bulge = 0, f, e).Radius()
                    Dim c = ln.A.GetDistanceTo(ln.B), ux = (ln.B.X - ln.A.X) / c, uy = (ln.B.Y - ln.A.Y) / c
                    Dim s = (o.X - ln.A.X) * ux + (o.Y - ln.A.Y) * uy
                    Dim foot As New Point2d(ln.A.X + ux * s, ln.A.Y + uy * s)
                    Dim h = foot.GetDistanceTo(o)
                    If Math.Abs(h - r) <= tol Then
                        res.Add(foot)
                    ElseIf h < r Then
                        Dim w = Math.Sqrt(r * r - h * h)
                        res.Add(New Point2d(foot.X + ux * w, foot.Y + uy * w)) : res.Add(New Point2d(foot.X - ux * w, foot.Y - uy * w))
                    End If
                Else
                    Dim o1 = e.Center(), o2 = f.Center(), r1 = e.Radius(), r2 = f.Radius(), d = o1.GetDistanceTo(o2)
                    If d <= tol Then Return res
                    Dim a = (d * d + r1 * r1 - r2 * r2) / (2 * d), ux = (o2.X - o1.X) / d, uy = (o2.Y - o1.Y) / d
                    Dim h2 = r1 * r1 - a * a
                    If Math.Abs(d - r1 - r2) <= tol OrElse Math.Abs(d - Math.Abs(r1 - r2)) <= tol Then h2 = 0
                    If h2 < 0 Then Return res
                    Dim h = Math.Sqrt(h2)
                    res.Add(New Point2d(o1.X + ux * a - uy * h, o1.Y + uy * a + ux * h)) : res.Add(New Point2d(o1.X + ux * a + uy * h, o1.Y + uy * a - ux * h))
                End If
                Return res
            End Function
        End Class
        ''' The boundary as curves: a Line for each straight edge, an Arc for each bulged one.
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            For Each l In LoopList()
                Dim v = l.Item1, b = l.Item2
                For i = 0 To v.Count - 1
                    Dim p = New Point3d(v(i).X, v(i).Y, m_Elevation), q2 = v((i + 1) Mod v.Count), q = New Point3d(q2.X, q2.Y, m_Elevation)
                    Dim c As Curve
                    If b(i) = 0 Then
                        c = New Line(p, q)
                    Else
                        Dim theta = 4 * Math.Atan(b(i)), chord = p.DistanceTo(q), r = chord / (2 * Math.Sin(theta / 2))
                        Dim mid = New Point3d((p.X + q.X) / 2, (p.Y + q.Y) / 2, m_Elevation)
                        Dim ux = -(q.Y - p.Y) / chord, uy = (q.X - p.X) / chord, d = r * Math.Cos(theta / 2)
                        Dim ctr = New Point3d(mid.X + ux * d, mid.Y + uy * d, m_Elevation)
                        Dim a1 = Math.Atan2(p.Y - ctr.Y, p.X - ctr.X), a2 = Math.Atan2(q.Y - ctr.Y, q.X - ctr.X)
                        c = If(b(i) > 0, New Arc(ctr, Math.Abs(r), a1, a2), New Arc(ctr, Math.Abs(r), a2, a1))
                    End If
                    c.SetPropertiesFrom(Me)
                    entitySet.Add(c)
                Next
            Next
        End Sub
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return Loops.PointsOf(LoopList(), m_Elevation)
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim mirror = New Vector3d(1, 0, 0).TransformBy(m).CrossProduct(New Vector3d(0, 1, 0).TransformBy(m)).Z < 0
            For i = 0 To m_LoopVertices.Count - 1
                Dim p = New Point3d(m_LoopVertices(i).X, m_LoopVertices(i).Y, m_Elevation).TransformBy(m)
                m_LoopVertices(i) = New Point2d(p.X, p.Y)
                If mirror Then m_LoopBulges(i) = -m_LoopBulges(i)
            Next
            m_Elevation = New Point3d(0, 0, m_Elevation).TransformBy(m).Z
        End Sub
    End Class

    ''' A solid made by extruding a region straight up: its base outline (arcs as points along them), bottom elevation and height.
    Partial Public Class Solid3d
        Inherits Entity
        Friend m_Base As New List(Of Point2d)
        Friend m_Bottom As Double
        Friend m_Height As Double
        Public Sub New()
        End Sub
        Public Sub Extrude(region As Region, height As Double, taperAngle As Double)
            Dim outer = region.LoopList().OrderByDescending(Function(l) Math.Abs(Loops.SignedArea(l.Item1, l.Item2))).FirstOrDefault()
            If outer Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            m_Base = Loops.PointsOf(New List(Of Tuple(Of List(Of Point2d), List(Of Double))) From {outer}, 0).Select(Function(p) New Point2d(p.X, p.Y)).ToList()
            m_Bottom = If(height < 0, region.m_Elevation + height, region.m_Elevation)
            m_Height = Math.Abs(height)
        End Sub
        Private ReadOnly Property BaseArea As Double
            Get
                Return Math.Abs(Loops.SignedArea(m_Base, m_Base.Select(Function(p) 0.0).ToList()))
            End Get
        End Property
        ''' Surface area: two caps and the sides.
        Public ReadOnly Property Area As Double
            Get
                Return 2 * BaseArea + Loops.Length(m_Base, m_Base.Select(Function(p) 0.0).ToList(), True) * m_Height
            End Get
        End Property
        Public ReadOnly Property MassProperties As Solid3dMassProperties
            Get
                Return New Solid3dMassProperties(m_Base, m_Bottom, m_Height)
            End Get
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return m_Base.Select(Function(p) New Point3d(p.X, p.Y, m_Bottom)).Concat(m_Base.Select(Function(p) New Point3d(p.X, p.Y, m_Bottom + m_Height)))
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim s = New Vector3d(0, 0, 1).TransformBy(m).Length
            m_Base = m_Base.Select(Function(p)
                                       Dim q = New Point3d(p.X, p.Y, m_Bottom).TransformBy(m)
                                       Return New Point2d(q.X, q.Y)
                                   End Function).ToList()
            m_Bottom = New Point3d(0, 0, m_Bottom).TransformBy(m).Z
            m_Height *= s
        End Sub
    End Class

    ''' Mass properties of a prism (unit density), from its base polygon by the polygon moment formulas.
    Partial Public Class Solid3dMassProperties
        Public ReadOnly Property Volume As Double
        Public ReadOnly Property Centroid As Point3d
        Public ReadOnly Property MomentsOfIntertia As Vector3d
        Public ReadOnly Property ProductsOfIntertia As Vector3d
        Public ReadOnly Property PrincipalMoments As Vector3d
        Public ReadOnly Property RadiiOfGyration As Vector3d
        Public ReadOnly Property Extents As Extents3d
        Friend Sub New(base As List(Of Point2d), z0 As Double, h As Double)
            Dim a = 0.0, cx = 0.0, cy = 0.0, ixx = 0.0, iyy = 0.0, ixy = 0.0
            For i = 0 To base.Count - 1
                Dim p = base(i), q = base((i + 1) Mod base.Count)
                Dim cr = p.X * q.Y - q.X * p.Y
                a += cr / 2
                cx += (p.X + q.X) * cr / 6 : cy += (p.Y + q.Y) * cr / 6
                iyy += (p.X * p.X + p.X * q.X + q.X * q.X) * cr / 12
                ixx += (p.Y * p.Y + p.Y * q.Y + q.Y * q.Y) * cr / 12
                ixy += (p.X * q.Y + 2 * p.X * p.Y + 2 * q.X * q.Y + q.X * p.Y) * cr / 24
            Next
            If a < 0 Then a = -a : cx = -cx : cy = -cy : ixx = -ixx : iyy = -iyy : ixy = -ixy
            Volume = a * h
            Centroid = If(a = 0, New Point3d(0, 0, z0), New Point3d(cx / a, cy / a, z0 + h / 2))
            ' moments about the world axes: Ixx = ∫(y²+z²), Iyy = ∫(x²+z²), Izz = ∫(x²+y²)
            Dim zz = a * ((z0 + h) ^ 3 - z0 ^ 3) / 3
            MomentsOfIntertia = New Vector3d(ixx * h + zz, iyy * h + zz, (ixx + iyy) * h)
            ProductsOfIntertia = New Vector3d(ixy * h, cy * h * (2 * z0 + h) / 2, cx * h * (2 * z0 + h) / 2)
            ' principal moments about the centroid (the prism's axis is vertical)
            Dim m = Volume
            Dim cxx = ixx * h - m * Centroid.Y ^ 2, cyy = iyy * h - m * Centroid.X ^ 2, cxy = ixy * h - m * Centroid.X * Centroid.Y
            Dim czz = m * h * h / 12
            Dim avg = (cxx + cyy) / 2, dif = Math.Sqrt(((cxx - cyy) / 2) ^ 2 + cxy ^ 2)
            PrincipalMoments = New Vector3d(avg - dif + czz, avg + dif + czz, cxx + cyy)
            RadiiOfGyration = If(m = 0, New Vector3d(0, 0, 0), New Vector3d(Math.Sqrt(MomentsOfIntertia.X / m), Math.Sqrt(MomentsOfIntertia.Y / m), Math.Sqrt(MomentsOfIntertia.Z / m)))
            If base.Count > 0 Then Extents = New Extents3d(New Point3d(base.Min(Function(p) p.X), base.Min(Function(p) p.Y), z0), New Point3d(base.Max(Function(p) p.X), base.Max(Function(p) p.Y), z0 + h))
        End Sub
    End Class

    ''' A polyface mesh: its vertices and face records are entities it owns, in order.
    Partial Public Class PolyFaceMesh
        Inherits Entity
        Implements IEnumerable(Of ObjectId)
        Friend m_Children As New List(Of Long)
        Public Sub New()
        End Sub
        Friend Overrides Sub AdoptChild(handle As Long)
            If Not m_Children.Contains(handle) Then m_Children.Add(handle)
        End Sub
        Friend Overrides Sub DropChild(handle As Long)
            m_Children.Remove(handle)
        End Sub
        Public Function AppendVertex(v As PolyFaceMeshVertex) As ObjectId
            Return Db.AddObject(v, ObjectId)
        End Function
        Public Function AppendFaceRecord(f As FaceRecord) As ObjectId
            Return Db.AddObject(f, ObjectId)
        End Function
        Friend Function Children() As IEnumerable(Of DBObject)
            Return m_Children.Where(Function(h) Db.Objects.ContainsKey(h) AndAlso Not Db.Objects(h).IsErased).Select(Function(h) Db.Objects(h))
        End Function
        Public ReadOnly Property NumVertices As Integer
            Get
                Return Children().OfType(Of PolyFaceMeshVertex)().Count()
            End Get
        End Property
        Public ReadOnly Property NumFaces As Integer
            Get
                Return Children().OfType(Of FaceRecord)().Count()
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Children().Select(Function(o) o.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            If Db Is Nothing Then Return New Point3d() {}
            Return Children().OfType(Of PolyFaceMeshVertex)().Select(Function(v) v.m_Position).ToList()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            If Db Is Nothing Then Return
            For Each v In Children().OfType(Of PolyFaceMeshVertex)()
                Db.TransactionManager.TopTransaction?.Remember(v)
                v.m_Position = v.m_Position.TransformBy(m)
            Next
        End Sub
    End Class

    Partial Public Class PolyFaceMeshVertex
        Inherits Entity
        Friend m_Position As Point3d
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            m_Position = position
        End Sub
        Public Property Position As Point3d
            Get
                Return m_Position
            End Get
            Set(value As Point3d)
                m_Position = value
            End Set
        End Property
    End Class

    ''' A face of a polyface mesh: the 1-based indexes of its vertices (negative = invisible edge, 0 = unused).
    Partial Public Class FaceRecord
        Inherits Entity
        Friend m_Indexes As New List(Of Integer) From {0, 0, 0, 0}
        Public Sub New()
        End Sub
        Public Sub New(v0 As Short, v1 As Short, v2 As Short, v3 As Short)
            m_Indexes = New List(Of Integer) From {v0, v1, v2, v3}
        End Sub
        Public Function GetVertexAt(index As Short) As Short
            Return CShort(m_Indexes(index))
        End Function
        Public Sub SetVertexAt(index As Short, value As Short)
            m_Indexes(index) = value
        End Sub
    End Class

    ' ---------------------------------------------------------------- fields

    Public Enum FieldEvaluationOptions
        Disable = 0
        OnOpen = 1
        OnSave = 2
        OnPlot = 4
        OnEtransmit = 8
        OnRegen = 16
        OnDemand = 32
        Automatic = 63
    End Enum
    <Flags> Public Enum FieldCodeFlags
        FieldCode = 1
        EvaluatedText = 2
        EvaluatedChildren = 4
        ObjectReference = 8
        AddMarkers = 16
        EscapeBackslash = 32
        StripOptions = 64
        PreserveFields = 128
        TextField = 256
        PreserveOptions = 512
        DetachChildren = 1024
        ForExpression = 2048
    End Enum

    ''' A field: its code, its child fields and its last evaluated text. Evaluating knows \AcObjProp Object(%<\_ObjId n>%).Property,
    ''' \AcVar name and \_FldIdx n (a child's value); a field stored under TEXT of an object puts its value in that object's text.
    Partial Public Class Field
        Inherits DBObject
        Friend m_Code As String = ""
        Friend m_Value As String = ""
        Friend m_EvaluationOption As FieldEvaluationOptions = FieldEvaluationOptions.Automatic
        Friend m_Children As New List(Of Long)
        Public Sub New()
        End Sub
        Public Sub New(code As String)
            m_Code = code
        End Sub
        Public Sub New(code As String, isTextField As Boolean)
            m_Code = code
        End Sub
        Public Property EvaluationOption As FieldEvaluationOptions
            Get
                Return m_EvaluationOption
            End Get
            Set(value As FieldEvaluationOptions)
                m_EvaluationOption = value
            End Set
        End Property
        Public Function GetFieldCode() As String
            Return m_Code
        End Function
        Public Function GetFieldCode(flags As FieldCodeFlags) As String
            Return If((flags And FieldCodeFlags.EvaluatedText) <> 0, m_Value, m_Code)
        End Function
        Public Sub SetFieldCode(code As String)
            m_Code = code
        End Sub
        Public Function GetChildren() As Field()
            Dim db = DbOf(Me)
            Return m_Children.Where(Function(h) db IsNot Nothing AndAlso db.Objects.ContainsKey(h)).Select(Function(h) DirectCast(db.Objects(h), Field)).ToArray()
        End Function
        Public Function GetFieldCodeWithChildren() As FieldCodeWithChildren
            Dim f As New FieldCodeWithChildren() With {.Code = m_Code}
            Dim kids = GetChildren()
            For i = 0 To kids.Length - 1
                f.Add(i, kids(i))
            Next
            Return f
        End Function
        Public Sub SetFieldCodeWithChildren(flags As FieldCodeFlags, fieldCode As FieldCodeWithChildren)
            If fieldCode.Code IsNot Nothing Then m_Code = fieldCode.Code
            m_Children = fieldCode.Children.OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Value.HandleValue).ToList()
        End Sub
        Public ReadOnly Property Value As Object
            Get
                Return m_Value
            End Get
        End Property
        Public Function GetStringValue() As String
            Return m_Value
        End Function
        Public Sub Evaluate()
            Evaluate(0, DbOf(Me))
        End Sub
        Public Sub Evaluate(context As Integer, db As Database)
            For Each c In GetChildren()
                c.Evaluate(context, db)
            Next
            m_Value = FieldText.Expand(m_Code, db, GetChildren())
            ' a field stored under TEXT in its object's ACAD_FIELD dictionary shows its value in that object
            If Db Is Nothing OrElse Not Db.Objects.ContainsKey(m_Owner) Then Return
            Dim dict = TryCast(Db.Objects(m_Owner), DBDictionary)
            If dict Is Nothing OrElse dict.NameAt(ObjectId) <> "TEXT" OrElse Not Db.Objects.ContainsKey(dict.m_Owner) Then Return
            Dim ext = Db.Objects(dict.m_Owner)
            If Not Db.Objects.ContainsKey(ext.m_Owner) Then Return
            Dim host = Db.Objects(ext.m_Owner)
            If TypeOf host Is MText Then DirectCast(host, MText).m_Contents = m_Value
            If TypeOf host Is DBText Then DirectCast(host, DBText).m_TextString = m_Value
        End Sub
    End Class

    Partial Public Class FieldCodeWithChildren
        Public Property Code As String
        Friend ReadOnly Children As New SortedDictionary(Of Integer, Field)
        Public Sub Add(index As Integer, field As Field)
            Children(index) = field
        End Sub
    End Class

    Friend Module FieldText
        ''' Replaces each %<...>% of the code by its value.
        Friend Function Expand(code As String, db As Database, children As Field()) As String
            Dim result = code
            Dim guard = 0
            Do
                Dim e = result.IndexOf(">%")
                If e < 0 OrElse guard > 100 Then Exit Do
                Dim s = result.LastIndexOf("%<", e)
                If s < 0 Then Exit Do
                result = result.Substring(0, s) & ValueOf(result.Substring(s + 2, e - s - 2), db, children) & result.Substring(e + 2)
                guard += 1
            Loop
            Return result
        End Function
        Private Function ValueOf(inner As String, db As Database, children As Field()) As String
            Dim t = inner.Trim()
            If t.StartsWith("\_ObjId ") Then Return t.Substring(8).Trim()
            If t.StartsWith("\_FldIdx ") Then
                Dim i = CInt(t.Substring(9).Trim())
                Return If(i < children.Length, children(i).m_Value, "")
            End If
            If t.StartsWith("\AcVar ") Then
                Dim name = t.Substring(7).Split(" "c, "\"c)(0)
                Return Convert.ToString(Bricscad.ApplicationServices.Application.GetSystemVariable(name))
            End If
            If t.StartsWith("\AcObjProp ") Then
                ' \AcObjProp Object(123).Property  (123 = the object's handle, as ObjectId.ToString shows it)
                Dim m = System.Text.RegularExpressions.Regex.Match(t, "Object\((\d+)\)\.(\w+)")
                If Not m.Success OrElse db Is Nothing Then Return "####"
                Dim obj As DBObject = Nothing
                If Not db.Objects.TryGetValue(CLng(m.Groups(1).Value), obj) Then Return "####"
                Return Convert.ToString(CallByName(obj, m.Groups(2).Value, CallType.Get))
            End If
            Return t
        End Function
    End Module

    Partial Public Class DBObject
        Public ReadOnly Property HasFields As Boolean
            Get
                If Db Is Nothing OrElse m_ExtDict = 0 OrElse Not Db.Objects.ContainsKey(m_ExtDict) Then Return False
                Return DirectCast(Db.Objects(m_ExtDict), DBDictionary).Contains("ACAD_FIELD")
            End Get
        End Property
        ''' Stores the field in this object's extension dictionary, ACAD_FIELD, under the property name, and evaluates it.
        Public Function SetField(propertyName As String, field As Field) As ObjectId
            CreateExtensionDictionary()
            Dim ext = DirectCast(Db.Objects(m_ExtDict), DBDictionary)
            Dim fd As DBDictionary
            If ext.Contains("ACAD_FIELD") Then
                fd = DirectCast(Db.Objects(ext.GetAt("ACAD_FIELD").Handle.Value), DBDictionary)
            Else
                fd = New DBDictionary()
                ext.SetAt("ACAD_FIELD", fd)
            End If
            Dim id As ObjectId
            If field.Db Is Db AndAlso field.HandleValue <> 0 Then
                fd.Store(propertyName, field.HandleValue)
                field.m_Owner = fd.HandleValue
                id = field.ObjectId
            Else
                id = fd.SetAt(propertyName, field)
            End If
            field.Evaluate()
            Return id
        End Function
        Public Function GetField(propertyName As String) As ObjectId
            If Not HasFields Then Return ObjectId.Null
            Dim fd = DirectCast(Db.Objects(DirectCast(Db.Objects(m_ExtDict), DBDictionary).GetAt("ACAD_FIELD").Handle.Value), DBDictionary)
            Return If(fd.Contains(propertyName), fd.GetAt(propertyName), ObjectId.Null)
        End Function
        ''' For a text whose contents hold a field code (%<...>%): the field the host makes of it when the text enters the drawing.
        Friend Sub MakeTextField()
            Dim code = If(TypeOf Me Is MText, DirectCast(Me, MText).m_Contents, If(TypeOf Me Is DBText, DirectCast(Me, DBText).m_TextString, Nothing))
            If Db Is Nothing OrElse code Is Nothing OrElse Not code.Contains("%<") OrElse Not GetField("TEXT").IsNull Then Return
            SetField("TEXT", New Field(code, True))
        End Sub
    End Class

    Partial Public Class Database
        Public Function AddDBObject(obj As DBObject) As ObjectId
            Return AddObject(obj, ObjectId.Null)
        End Function
    End Class

    Public NotInheritable Class SymbolUtilityServices
        Public Shared Function GetBlockModelSpaceId(db As Database) As ObjectId
            Return db.ModelSpaceId
        End Function
        Public Shared Function GetBlockPaperSpaceId(db As Database) As ObjectId
            Return db.PaperSpaceId
        End Function
        Public Shared Function GetLinetypeContinuousId(db As Database) As ObjectId
            Return db.ContinuousLinetype
        End Function
        Public Shared Function GetTextStyleStandardId(db As Database) As ObjectId
            Return New ObjectId(db, Database.StandardStyleHandle)
        End Function
        ''' Throws eInvalidInput for a name with characters a symbol name may not hold (&lt;&gt;/\":;?*|,=`) or blank.
        Public Shared Sub ValidateSymbolName(name As String, allowVerticalBar As Boolean)
            Dim bad = "<>/\"":;?*,=`" & If(allowVerticalBar, "", "|")
            If String.IsNullOrWhiteSpace(name) OrElse name.IndexOfAny(bad.ToCharArray()) >= 0 OrElse name.Length > 255 Then
                Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            End If
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    Partial Public Class AttributeReference
        Friend m_IsMText As Boolean
        ''' The attribute's text as an MText at its position (multi-line attributes).
        Public Property MTextAttribute As MText
            Get
                Dim t As New MText()
                t.SetPropertiesFrom(Me)
                t.m_Contents = m_TextString.Replace(vbCrLf, "\P").Replace(vbLf, "\P")
                t.m_Location = Position
                t.m_TextHeight = m_Height
                t.Rotation = m_Rotation
                t.m_TextStyle = m_TextStyle
                t.m_Attachment = AttachmentPoint.BottomLeft
                Return t
            End Get
            Set(value As MText)
                m_TextString = value.m_Contents
                m_Position = value.m_Location
                m_Height = value.m_TextHeight
                m_Rotation = value.Rotation
                m_IsMText = True
            End Set
        End Property
        Public Sub UpdateMTextAttribute()
            m_IsMText = True
        End Sub
    End Class

    <Flags> Public Enum ImageDisplayOptions
        Show = 1
        ShowUnAligned = 2
        Clip = 4
        Transparent = 8
    End Enum

    Partial Public Class RasterImage
        Friend m_DisplayOptions As ImageDisplayOptions = ImageDisplayOptions.Show
        Public Property DisplayOptions As ImageDisplayOptions
            Get
                Return m_DisplayOptions
            End Get
            Set(value As ImageDisplayOptions)
                m_DisplayOptions = value
            End Set
        End Property
        Public Sub AssociateRasterDef(def As RasterImageDef)
            m_ImageDef = def.HandleValue
        End Sub
        ''' Angle of the image's bottom edge; setting it turns the image about its origin.
        Public Property Rotation As Double
            Get
                Return AngleXY(m_U)
            End Get
            Set(value As Double)
                Dim m = Matrix3d.Rotation(value - AngleXY(m_U), Vector3d.ZAxis, Point3d.Origin)
                m_U = m_U.TransformBy(m)
                m_V = m_V.TransformBy(m)
            End Set
        End Property
    End Class

    Partial Public Class RasterImageDef
        Friend m_DpiX As Double
        Friend m_DpiY As Double
        ''' Millimetres a pixel, from the resolution stored in the image file (0 when it has none).
        Public ReadOnly Property ResolutionMMPerPixel As Vector2d
            Get
                Return New Vector2d(If(m_DpiX > 0, 25.4 / m_DpiX, 0), If(m_DpiY > 0, 25.4 / m_DpiY, 0))
            End Get
        End Property
    End Class

    Partial Public Class DBObject
        Public Function SetField(field As Field) As ObjectId
            Return SetField("TEXT", field)
        End Function
    End Class

    Partial Public Class Field
        Public Sub SetFieldCodeWithChildren(fieldCode As FieldCodeWithChildren)
            SetFieldCodeWithChildren(FieldCodeFlags.PreserveFields, fieldCode)
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ''' A tolerance frame: its text (with the frame codes), location, direction and text height.
    Partial Public Class FeatureControlFrame
        Inherits Entity
        Friend m_Text As String = ""
        Friend m_Location As Point3d
        Friend m_Direction As Vector3d = Vector3d.XAxis
        Friend m_TextHeight As Double = 0.18
        Public Sub New()
        End Sub
        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(value As String)
                m_Text = If(value, "")
            End Set
        End Property
        Public Property Location As Point3d
            Get
                Return m_Location
            End Get
            Set(value As Point3d)
                m_Location = value
            End Set
        End Property
        Public Property Direction As Vector3d
            Get
                Return m_Direction
            End Get
            Set(value As Vector3d)
                m_Direction = value.GetNormal()
            End Set
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim p = m_Location, a = AngleXY(m_Direction), w = StripCodes(m_Text).Length * m_TextHeight, h = 2 * m_TextHeight
            Return {Rotated(p, p, a, 0, -h / 2), Rotated(p, p, a, w, -h / 2), Rotated(p, p, a, w, h / 2), Rotated(p, p, a, 0, h / 2)}
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_TextHeight *= m_Direction.TransformBy(m).Length
            m_Location = m_Location.TransformBy(m)
            m_Direction = m_Direction.TransformBy(m).GetNormal()
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- hyperlinks

    ''' A hyperlink: its address (Name), description and sub-location (a view or layout in the target).
    Partial Public Class HyperLink
        Inherits DisposableWrapper
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property SubLocation As String = ""
        Public Sub New()
        End Sub
    End Class

    ''' The hyperlinks of an entity, kept in its xdata under the application "PE_URL": each link as three strings
    ''' (1000 name, 1000 description, 1000 sub-location). Every change is written back to the entity.
    Partial Public Class HyperLinkCollection
        Inherits DisposableWrapper
        Implements IEnumerable(Of HyperLink)
        Friend Const App As String = "PE_URL"
        Private ReadOnly mEnt As Entity
        Private ReadOnly mLinks As New List(Of HyperLink)
        Friend Sub New(ent As Entity)
            mEnt = ent
            Dim rb = ent.GetXDataForApplication(App)
            If rb Is Nothing Then Return
            Dim vals = rb.AsArray().Skip(1).Where(Function(t) t.TypeCode = 1000).Select(Function(t) CStr(t.Value)).ToList()
            For i = 0 To vals.Count - 3 Step 3
                mLinks.Add(New HyperLink With {.Name = vals(i), .Description = vals(i + 1), .SubLocation = vals(i + 2)})
            Next
        End Sub
        Private Sub Store()
            Dim tv As New List(Of TypedValue) From {New TypedValue(1001, App)}
            For Each l In mLinks
                tv.Add(New TypedValue(1000, If(l.Name, "")))
                tv.Add(New TypedValue(1000, If(l.Description, "")))
                tv.Add(New TypedValue(1000, If(l.SubLocation, "")))
            Next
            mEnt.XData = New ResultBuffer(tv.ToArray())
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return mLinks.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As HyperLink
            Get
                Return mLinks(index)
            End Get
        End Property
        Public Sub Add(link As HyperLink)
            mLinks.Add(New HyperLink With {.Name = link.Name, .Description = link.Description, .SubLocation = link.SubLocation})
            Store()
        End Sub
        Public Sub RemoveAt(index As Integer)
            mLinks.RemoveAt(index)
            Store()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of HyperLink) Implements IEnumerable(Of HyperLink).GetEnumerator
            Return mLinks.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mLinks.GetEnumerator()
        End Function
    End Class

    Partial Public Class Entity
        Public ReadOnly Property Hyperlinks As HyperLinkCollection
            Get
                Return New HyperLinkCollection(Me)
            End Get
        End Property
    End Class

    ' ---------------------------------------------------------------- image pixels

    Partial Public Class RasterImage
        ''' Width and height of the image in drawing units; setting one stretches the image along that edge.
        Public Property ImageWidth As Double
            Get
                Return m_U.Length
            End Get
            Set(value As Double)
                m_U = m_U.GetNormal() * value
            End Set
        End Property
        Public Property ImageHeight As Double
            Get
                Return m_V.Length
            End Get
            Set(value As Double)
                m_V = m_V.GetNormal() * value
            End Set
        End Property
        ''' Maps pixel coordinates (origin at the image's top left corner, Y down, one unit a pixel) to the drawing.
        Public ReadOnly Property PixelToModelTransform As Matrix3d
            Get
                Dim px = Pixels
                Dim u = m_U / px.X, v = -m_V / px.Y, n = m_U.CrossProduct(m_V).GetNormal(), o = m_Origin + m_V
                Return New Matrix3d(New Double() {u.X, v.X, n.X, o.X, u.Y, v.Y, n.Y, o.Y, u.Z, v.Z, n.Z, o.Z, 0, 0, 0, 1})
            End Get
        End Property
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- more table members

    Partial Public Class Table
        ''' While set, the host would not rebuild the table's graphics on each change; the stand-in keeps no graphics.
        Friend RegenSuppressed As Boolean
        Public Sub SuppressRegenerateTable(suppress As Boolean)
            RegenSuppressed = suppress
        End Sub
        Friend Function Style() As TableStyle
            Dim id = TableStyle
            Return If(id.IsNull, Nothing, TryCast(id.Db.Objects(id.Handle.Value), TableStyle))
        End Function
        ''' The kind of a row: a title row, then a header row, unless the table style suppresses them; data rows after.
        Friend Function RowKind(row As Integer) As RowType
            Dim st = Style(), k = 0
            If st Is Nothing OrElse Not st.m_IsTitleSuppressed Then
                If row = k Then Return RowType.TitleRow
                k += 1
            End If
            If (st Is Nothing OrElse Not st.m_IsHeaderSuppressed) AndAlso row = k Then Return RowType.HeaderRow
            Return RowType.DataRow
        End Function
        Public Sub MergeCells(range As CellRange)
            FixLists()
            m_MergedRanges.AddRange({range.TopRow, range.LeftColumn, range.BottomRow, range.RightColumn})
        End Sub
        Public Sub SetBlockTableRecordId(row As Integer, column As Integer, blockId As ObjectId, autoFit As Boolean)
            Cells(row, column).BlockTableRecordId = blockId
            m_CellBlockScales(row * m_NumColumns + column) = If(autoFit, 0.0, 1.0)
        End Sub
        Public Sub SetBlockScale(row As Integer, column As Integer, scale As Double)
            FixLists()
            m_CellBlockScales(row * m_NumColumns + column) = scale
        End Sub
        Public Sub SetAlignment(row As Integer, column As Integer, alignment As CellAlignment)
            Cells(row, column).Alignment = alignment
        End Sub
    End Class

    Partial Public Class CellRange
        ''' The text height of the top left cell: its own if set, else its table style's for its row.
        Public Property TextHeight As Double?
            Get
                Dim h = Tbl.m_CellTextHeights(TopRow * Tbl.m_NumColumns + LeftColumn)
                If h > 0 Then Return h
                Dim st = Tbl.Style()
                Return If(st Is Nothing, 0.18, st.TextHeight(Tbl.RowKind(TopRow)))
            End Get
            Set(value As Double?)
                SetAll(Tbl.m_CellTextHeights, If(value, 0.0))
            End Set
        End Property
    End Class

    Partial Public Class Column
        Public Property Name As String
            Get
                Return mTbl.m_ColumnNames(mIndex)
            End Get
            Set(value As String)
                mTbl.m_ColumnNames(mIndex) = If(value, "")
            End Set
        End Property
        ''' The alignment of the column's top cell; setting it aligns every cell of the column.
        Public Property Alignment As CellAlignment
            Get
                Return CType(mTbl.m_CellAlignments(mIndex), CellAlignment)
            End Get
            Set(value As CellAlignment)
                CellRange.Create(mTbl, 0, mIndex, mTbl.m_NumRows - 1, mIndex).Alignment = value
            End Set
        End Property
    End Class

    Partial Public Class TableStyle
        ' background colours of data, title and header rows
        Friend m_BackgroundColors As New List(Of Color) From {Color.FromColorIndex(ColorMethod.None, 257), Color.FromColorIndex(ColorMethod.None, 257), Color.FromColorIndex(ColorMethod.None, 257)}
        Public Function BackgroundColor(rowType As RowType) As Color
            Return m_BackgroundColors(Slot(rowType))
        End Function
        Public Sub SetBackgroundColor(color As Color, rowTypes As Integer)
            For Each t In {RowType.DataRow, RowType.TitleRow, RowType.HeaderRow}
                If (rowTypes And t) <> 0 Then m_BackgroundColors(Slot(t)) = color
            Next
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- meshes and surfaces

    Public Enum PolyMeshType
        SimpleMesh = 0
        QuadSurfaceMesh = 5
        CubicSurfaceMesh = 6
        BezierSurfaceMesh = 8
    End Enum

    ''' A grid mesh of MSize rows by NSize columns; its vertices are child objects, row by row.
    Partial Public Class PolygonMesh
        Inherits Entity
        Implements IEnumerable(Of ObjectId)
        Friend m_Children As New List(Of Long)
        Friend m_PolyMeshType As PolyMeshType
        Friend m_MSize As Integer
        Friend m_NSize As Integer
        Friend m_IsMClosed As Boolean
        Friend m_IsNClosed As Boolean
        Public Sub New()
        End Sub
        Friend Overrides Sub AdoptChild(handle As Long)
            If Not m_Children.Contains(handle) Then m_Children.Add(handle)
        End Sub
        Friend Overrides Sub DropChild(handle As Long)
            m_Children.Remove(handle)
        End Sub
        Public Function AppendVertex(v As PolygonMeshVertex) As ObjectId
            Return Db.AddObject(v, ObjectId)
        End Function
        Friend Function Vertices() As IEnumerable(Of PolygonMeshVertex)
            Return m_Children.Where(Function(h) Db.Objects.ContainsKey(h) AndAlso Not Db.Objects(h).IsErased).Select(Function(h) Db.Objects(h)).OfType(Of PolygonMeshVertex)()
        End Function
        Public Property PolyMeshType As PolyMeshType
            Get
                Return m_PolyMeshType
            End Get
            Set(value As PolyMeshType)
                m_PolyMeshType = value
            End Set
        End Property
        Public Property MSize As Integer
            Get
                Return m_MSize
            End Get
            Set(value As Integer)
                m_MSize = value
            End Set
        End Property
        Public Property NSize As Integer
            Get
                Return m_NSize
            End Get
            Set(value As Integer)
                m_NSize = value
            End Set
        End Property
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            If Db Is Nothing Then Return New List(Of ObjectId)().GetEnumerator()
            Return Vertices().Select(Function(o) o.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            If Db Is Nothing Then Return New Point3d() {}
            Return Vertices().Select(Function(v) v.m_Position).ToList()
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            If Db Is Nothing Then Return
            For Each v In Vertices()
                Db.TransactionManager.TopTransaction?.Remember(v)
                v.m_Position = v.m_Position.TransformBy(m)
            Next
        End Sub
    End Class

    Partial Public Class PolygonMeshVertex
        Inherits Entity
        Friend m_Position As Point3d
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            m_Position = position
        End Sub
        Public Property Position As Point3d
            Get
                Return m_Position
            End Get
            Set(value As Point3d)
                m_Position = value
            End Set
        End Property
    End Class

    ''' Vertices and faces of a mesh: FaceArray holds each face as its corner count then that many vertex indexes.
    Partial Public Class MeshDataCollection
        Public ReadOnly Property VertexArray As Point3dCollection
        Public ReadOnly Property FaceArray As Int32Collection
        Friend Sub New(vertices As IEnumerable(Of Point3d), faces As IEnumerable(Of Integer))
            VertexArray = New Point3dCollection(vertices.ToArray())
            FaceArray = New Int32Collection(faces.ToArray())
        End Sub
    End Class

    ''' Helpers for faceted geometry: the faces of a face list, and where a ray meets them.
    Friend Module Facets
        Friend Iterator Function Faces(faceArray As List(Of Integer)) As IEnumerable(Of Integer())
            Dim i = 0
            While i < faceArray.Count
                Dim n = faceArray(i)
                Yield faceArray.GetRange(i + 1, Math.Min(n, faceArray.Count - i - 1)).ToArray()
                i += n + 1
            End While
        End Function
        ''' Distance along the ray (in units of the direction's length) to where it meets the face, split into triangles
        ''' from its first corner; -1 if it misses.
        Friend Function RayFace(p As Point3d, d As Vector3d, pts As List(Of Point3d), face As Integer(), tol As Double) As Double
            For k = 1 To face.Length - 2
                Dim a = pts(face(0)), e1 = pts(face(k)) - a, e2 = pts(face(k + 1)) - a
                Dim h = d.CrossProduct(e2), det = e1.DotProduct(h)
                If Math.Abs(det) < 1.0E-12 Then Continue For
                Dim s = p - a, u = s.DotProduct(h) / det
                Dim q = s.CrossProduct(e1), v = d.DotProduct(q) / det, t = e2.DotProduct(q) / det
                Dim slack = tol / Math.Max(e1.Length, e2.Length)
                If u >= -slack AndAlso v >= -slack AndAlso u + v <= 1 + slack AndAlso t >= 0 Then Return t
            Next
            Return -1
        End Function
    End Module

    ''' A subdivision mesh: its vertices, its faces (FaceArray form) and the colours given to single faces.
    Partial Public Class SubDMesh
        Inherits Entity
        Friend m_Vertices As New List(Of Point3d)
        Friend m_FaceArray As New List(Of Integer)
        Friend m_SmoothLevel As Integer
        ' face index and colour of each face whose colour was set
        Friend m_FaceColorIndexes As New List(Of Integer)
        Friend m_FaceColors As New List(Of Teigha.Colors.Color)
        Public Sub New()
        End Sub
        Public Sub SetSubDMesh(vertexArray As Point3dCollection, indexArray As Int32Collection, smoothLevel As Integer)
            m_Vertices = vertexArray.ToList()
            m_FaceArray = indexArray.ToList()
            m_SmoothLevel = smoothLevel
            m_FaceColorIndexes.Clear()
            m_FaceColors.Clear()
        End Sub
        Public ReadOnly Property Vertices As Point3dCollection
            Get
                Return New Point3dCollection(m_Vertices.ToArray())
            End Get
        End Property
        Public ReadOnly Property FaceArray As Int32Collection
            Get
                Return New Int32Collection(m_FaceArray.ToArray())
            End Get
        End Property
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return m_Vertices.Count
            End Get
        End Property
        Public ReadOnly Property NumberOfFaces As Integer
            Get
                Return Facets.Faces(m_FaceArray).Count()
            End Get
        End Property
        Public ReadOnly Property SmoothLevel As Integer
            Get
                Return m_SmoothLevel
            End Get
        End Property
        Private Function FaceIndex(id As SubentityId) As Integer
            Dim i = id.IndexPtr.ToInt32()
            If id.Type <> SubentityType.Face OrElse i < 0 OrElse i >= NumberOfFaces Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput")
            Return i
        End Function
        ''' The colour of a face: its own if set, else the mesh's.
        Public Function GetSubentColor(id As SubentityId) As Teigha.Colors.Color
            Dim k = m_FaceColorIndexes.IndexOf(FaceIndex(id))
            Return If(k < 0, Color, m_FaceColors(k))
        End Function
        Public Sub SetSubentColor(id As SubentityId, color As Teigha.Colors.Color)
            Dim i = FaceIndex(id), k = m_FaceColorIndexes.IndexOf(i)
            If k < 0 Then
                m_FaceColorIndexes.Add(i)
                m_FaceColors.Add(color)
            Else
                m_FaceColors(k) = color
            End If
        End Sub
        ''' A surface made of the mesh's faces.
        Public Function ConvertToSurface(convertAsSmooth As Boolean, optimize As Boolean) As Surface
            Dim s As New Surface()
            s.SetPropertiesFrom(Me)
            s.m_Vertices = New List(Of Point3d)(m_Vertices)
            s.m_FaceArray = New List(Of Integer)(m_FaceArray)
            Return s
        End Function
        ''' The faces of a mesh or a surface.
        Public Shared Function GetObjectMesh(obj As Entity, faceterData As Object) As MeshDataCollection
            If TypeOf obj Is SubDMesh Then Return New MeshDataCollection(DirectCast(obj, SubDMesh).m_Vertices, DirectCast(obj, SubDMesh).m_FaceArray)
            If TypeOf obj Is Surface Then Return New MeshDataCollection(DirectCast(obj, Surface).m_Vertices, DirectCast(obj, Surface).m_FaceArray)
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable")
        End Function
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return m_Vertices
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_Vertices = m_Vertices.Select(Function(p) p.TransformBy(m)).ToList()
        End Sub
    End Class

    ''' A surface, kept as its faces (vertices and a FaceArray face list).
    Partial Public Class Surface
        Inherits Entity
        Friend m_Vertices As New List(Of Point3d)
        Friend m_FaceArray As New List(Of Integer)
        Friend m_UIsoLineDensity As Integer = 6
        Friend m_VIsoLineDensity As Integer = 6
        Public Sub New()
        End Sub
        Public Property UIsoLineDensity As Integer
            Get
                Return m_UIsoLineDensity
            End Get
            Set(value As Integer)
                m_UIsoLineDensity = value
            End Set
        End Property
        Public Property VIsoLineDensity As Integer
            Get
                Return m_VIsoLineDensity
            End Get
            Set(value As Integer)
                m_VIsoLineDensity = value
            End Set
        End Property
        ''' The faces a ray meets, nearest first, and the distance along the ray to each (in units of the direction's length).
        Public Sub RayTest(rayBasePoint As Point3d, rayDir As Vector3d, rayRadius As Double, ByRef subentIds As SubentityId(), ByRef parameters As DoubleCollection)
            Dim hits As New List(Of KeyValuePair(Of Double, Integer))
            Dim i = 0
            For Each f In Facets.Faces(m_FaceArray)
                Dim t = Facets.RayFace(rayBasePoint, rayDir, m_Vertices, f, rayRadius)
                If t >= 0 Then hits.Add(New KeyValuePair(Of Double, Integer)(t * rayDir.Length, i))
                i += 1
            Next
            hits = hits.OrderBy(Function(h) h.Key).ToList()
            subentIds = hits.Select(Function(h) New SubentityId(SubentityType.Face, New IntPtr(h.Value))).ToArray()
            parameters = New DoubleCollection(hits.Select(Function(h) h.Key).ToArray())
        End Sub
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Return m_Vertices
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            m_Vertices = m_Vertices.Select(Function(p) p.TransformBy(m)).ToList()
        End Sub
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    Public Enum RotationAngle
        DegreesUnknown = -1
        Degrees000 = 0
        Degrees090 = 1
        Degrees180 = 2
        Degrees270 = 3
    End Enum

    ''' The table's cell-by-cell members (row, column), as in the older table interface.
    Partial Public Class Table
        Public Function TextString(row As Integer, column As Integer) As String
            Return Cells(row, column).TextString
        End Function
        Public Function TextString(row As Integer, column As Integer, opt As FormatOption) As String
            Return Cells(row, column).GetTextString(opt)
        End Function
        Public Sub SetTextString(row As Integer, column As Integer, text As String)
            Cells(row, column).TextString = text
        End Sub
        Public Function RowHeight(row As Integer) As Double
            Return m_RowHeights(row)
        End Function
        Public Function BlockTableRecordId(row As Integer, column As Integer) As ObjectId
            Return Cells(row, column).BlockTableRecordId
        End Function
        Public Function Alignment(row As Integer, column As Integer) As CellAlignment
            Return Cells(row, column).Alignment
        End Function
        Public Function BackgroundColor(row As Integer, column As Integer) As Color
            Return Cells(row, column).BackgroundColor
        End Function
        Public Sub SetBackgroundColor(row As Integer, column As Integer, color As Color)
            Cells(row, column).BackgroundColor = color
        End Sub
        Public Function ContentColor(row As Integer, column As Integer) As Color
            Return Cells(row, column).ContentColor
        End Function
        Public Sub SetContentColor(row As Integer, column As Integer, color As Color)
            Cells(row, column).ContentColor = color
        End Sub
        Public Function TextHeight(row As Integer, column As Integer) As Double
            Return Cells(row, column).TextHeight.Value
        End Function
        Public Sub SetTextHeight(row As Integer, column As Integer, height As Double)
            Cells(row, column).TextHeight = height
        End Sub
        Public Function TextRotation(row As Integer, column As Integer) As RotationAngle
            FixLists()
            Return CType(m_CellTextRotations(row * m_NumColumns + column), RotationAngle)
        End Function
        Public Sub SetTextRotation(row As Integer, column As Integer, rotation As RotationAngle)
            FixLists()
            m_CellTextRotations(row * m_NumColumns + column) = CInt(rotation)
        End Sub
        Public Function TextStyle(row As Integer, column As Integer) As ObjectId
            Return Cells(row, column).TextStyleId.Value
        End Function
        Public Sub SetTextStyle(row As Integer, column As Integer, id As ObjectId)
            Cells(row, column).TextStyleId = id
        End Sub
    End Class

    Partial Public Class CellRange
        ''' The text style of the top left cell: its own if set, else its table style's.
        Public Property TextStyleId As ObjectId?
            Get
                Dim h = Tbl.m_CellTextStyles(TopRow * Tbl.m_NumColumns + LeftColumn)
                If h <> 0 Then Return IdOf(Tbl, h)
                Dim st = Tbl.Style()
                Return If(st Is Nothing, IdOf(Tbl, Database.StandardStyleHandle), st.TextStyle(Tbl.RowKind(TopRow)))
            End Get
            Set(value As ObjectId?)
                SetAll(Tbl.m_CellTextStyles, If(value.HasValue, value.Value.Handle.Value, 0L))
            End Set
        End Property
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    Public Enum LeaderType
        InVisibleLeader = 0
        StraightLeader = 1
        SplineLeader = 2
    End Enum
    Public Enum LeaderDirectionType
        UnknownLeader = 0
        LeaderLeft = 1
        LeaderRight = 2
        LeaderUp = 3
        LeaderDown = 4
    End Enum
    Public Enum TextAttachmentType
        TextAttachmentTopOfTop = 0
        TextAttachmentMiddleOfTop = 1
        TextAttachmentMiddle = 2
        TextAttachmentMiddleOfBottom = 3
        TextAttachmentBottomOfBottom = 4
        TextAttachmentBottomLine = 5
        TextAttachmentBottomOfTopLine = 6
        TextAttachmentBottomOfTop = 7
        TextAttachmentAllLine = 8
        TextAttachmentCenter = 9
        TextAttachmentLinedCenter = 10
    End Enum

    ''' Block content of a multileader: the block, where it sits, and the texts of its attributes (by definition handle).
    Partial Public Class MLeader
        Friend m_BlockContent As Long
        Friend m_BlockPosition As Point3d
        Friend m_BlockAttDefs As New List(Of Long)
        Friend m_BlockAttTexts As New List(Of String)
        Friend m_LeaderLineType As LeaderType = LeaderType.StraightLeader
        ' text attachment for leaders on the left and on the right
        Friend m_TextAttachmentLeft As TextAttachmentType = TextAttachmentType.TextAttachmentMiddle
        Friend m_TextAttachmentRight As TextAttachmentType = TextAttachmentType.TextAttachmentMiddle
        ''' Setting the block puts it at the end of the first leader line's landing.
        Public Property BlockContentId As ObjectId
            Get
                Return IdOf(Me, m_BlockContent)
            End Get
            Set(value As ObjectId)
                m_BlockContent = value.Handle.Value
                m_ContentType = ContentType.BlockContent
                If m_LineCounts.Count > 0 AndAlso m_LineCounts(0) > 0 Then
                    Dim dogleg = If(m_EnableDogleg AndAlso m_LeaderDoglegs.Count > 0, m_LeaderDoglegs(m_LineLeader(0)) * m_DoglegLength, New Vector3d(0, 0, 0))
                    m_BlockPosition = GetLastVertex(0) + dogleg
                End If
            End Set
        End Property
        Public Property BlockPosition As Point3d
            Get
                Return m_BlockPosition
            End Get
            Set(value As Point3d)
                m_BlockPosition = value
            End Set
        End Property
        Public Sub SetBlockAttribute(attDefId As ObjectId, attRef As AttributeReference)
            Dim i = m_BlockAttDefs.IndexOf(attDefId.Handle.Value)
            If i < 0 Then
                m_BlockAttDefs.Add(attDefId.Handle.Value)
                m_BlockAttTexts.Add(attRef.TextString)
            Else
                m_BlockAttTexts(i) = attRef.TextString
            End If
        End Sub
        ''' The attribute of the block content for a definition: made from the definition at the block's position,
        ''' with the text stored for it (else the definition's own).
        Public Function GetBlockAttribute(attDefId As ObjectId) As AttributeReference
            Dim def = DirectCast(attDefId.Db.Objects(attDefId.Handle.Value), AttributeDefinition)
            Dim att As New AttributeReference()
            att.SetAttributeFromBlock(def, Matrix3d.Displacement(m_BlockPosition.GetAsVector()))
            Dim i = m_BlockAttDefs.IndexOf(attDefId.Handle.Value)
            If i >= 0 Then att.TextString = m_BlockAttTexts(i)
            Return att
        End Function
        Public Property LeaderLineType As LeaderType
            Get
                Return m_LeaderLineType
            End Get
            Set(value As LeaderType)
                m_LeaderLineType = value
            End Set
        End Property
        Public Sub SetTextAttachmentType(type As TextAttachmentType, direction As LeaderDirectionType)
            If direction = LeaderDirectionType.LeaderLeft Then m_TextAttachmentLeft = type
            If direction = LeaderDirectionType.LeaderRight Then m_TextAttachmentRight = type
        End Sub
    End Class

    Partial Public Class MText
        Friend m_BackgroundFillColor As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Public Property BackgroundFillColor As Color
            Get
                Return m_BackgroundFillColor
            End Get
            Set(value As Color)
                m_BackgroundFillColor = value
            End Set
        End Property
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- more block members

    Public Enum BlockScaling
        Any = 0
        Uniform = 1
    End Enum

    Public Enum UnitsValue
        Undefined = 0
        Inches = 1
        Feet = 2
        Miles = 3
        Millimeters = 4
        Centimeters = 5
        Meters = 6
        Kilometers = 7
        MicroInches = 8
        Mils = 9
        Yards = 10
        Angstroms = 11
        Nanometers = 12
        Microns = 13
        Decimeters = 14
        Dekameters = 15
        Hectometers = 16
        Gigameters = 17
        Astronomical = 18
        LightYears = 19
        Parsecs = 20
        USSurveyFeet = 21
    End Enum

    Public NotInheritable Class UnitsConverter
        ' metres in one unit, in the order of UnitsValue (0 = no unit)
        Private Shared ReadOnly Metres As Double() = {0, 0.0254, 0.3048, 1609.344, 0.001, 0.01, 1, 1000, 0.0000000254, 0.0000254, 0.9144,
            0.0000000001, 0.000000001, 0.000001, 0.1, 10, 100, 1000000000.0, 149597870700.0, 9460730472580800.0, 3.0856775814913672E+16, 1200 / 3937}
        ''' The factor that turns a length in one unit into the other; 1 when either is undefined.
        Public Shared Function GetConversionFactor(fromUnits As UnitsValue, toUnits As UnitsValue) As Double
            If fromUnits = UnitsValue.Undefined OrElse toUnits = UnitsValue.Undefined Then Return 1.0
            Return Metres(fromUnits) / Metres(toUnits)
        End Function
    End Class

    Partial Public Class BlockTableRecord
        Friend m_Units As UnitsValue
        Friend m_BlockScaling As BlockScaling
        Public Property Units As UnitsValue
            Get
                Return m_Units
            End Get
            Set(value As UnitsValue)
                m_Units = value
            End Set
        End Property
        Public Property BlockScaling As BlockScaling
            Get
                Return m_BlockScaling
            End Get
            Set(value As BlockScaling)
                m_BlockScaling = value
            End Set
        End Property
        ''' Moves the entities from the block that owns them into this one.
        Public Sub AssumeOwnershipOf(entitiesToMove As ObjectIdCollection)
            For Each id As ObjectId In entitiesToMove
                Dim obj = Db.Objects(id.Handle.Value)
                Db.TransactionManager.TopTransaction?.Remember(obj)
                If obj.m_Owner <> 0 AndAlso Db.Objects.ContainsKey(obj.m_Owner) Then
                    Db.TransactionManager.TopTransaction?.Remember(Db.Objects(obj.m_Owner))
                    Db.Objects(obj.m_Owner).DropChild(obj.HandleValue)
                End If
                obj.m_Owner = HandleValue
                AdoptChild(obj.HandleValue)
            Next
        End Sub
    End Class

    ''' A property of a dynamic block reference: its name and its value (a TypedValue keeps the value's type).
    Partial Public Class DynamicBlockReferenceProperty
        Private ReadOnly mRef As BlockReference
        Private ReadOnly mIndex As Integer
        Friend Sub New(ref As BlockReference, index As Integer)
            mRef = ref : mIndex = index
        End Sub
        Public ReadOnly Property PropertyName As String
            Get
                Return mRef.m_DynPropNames(mIndex)
            End Get
        End Property
        Public Property Value As Object
            Get
                Return mRef.m_DynPropValues(mIndex).Value
            End Get
            Set(v As Object)
                Dim old = mRef.m_DynPropValues(mIndex)
                mRef.m_DynPropValues(mIndex) = New TypedValue(old.TypeCode, Convert.ChangeType(v, old.Value.GetType(), Globalization.CultureInfo.InvariantCulture))
            End Set
        End Property
        ''' The DXF type code of the stored value (1 text, 11 point, 40 real...).
        Public ReadOnly Property PropertyTypeCode As Short
            Get
                Return mRef.m_DynPropValues(mIndex).TypeCode
            End Get
        End Property
        Public ReadOnly Property [ReadOnly] As Boolean
            Get
                Return mIndex < mRef.m_DynPropReadOnly.Count AndAlso mRef.m_DynPropReadOnly(mIndex)
            End Get
        End Property
    End Class

    Partial Public Class DynamicBlockReferencePropertyCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of DynamicBlockReferenceProperty)
        Friend Sub New(items As IList(Of DynamicBlockReferenceProperty))
            MyBase.New(items)
        End Sub
    End Class

    Partial Public Class BlockReference
        Friend m_DynPropNames As New List(Of String)
        Friend m_DynPropValues As New List(Of TypedValue)
        Friend m_DynPropReadOnly As New List(Of Boolean)
        Public ReadOnly Property DynamicBlockReferencePropertyCollection As DynamicBlockReferencePropertyCollection
            Get
                Return New DynamicBlockReferencePropertyCollection(Enumerable.Range(0, Math.Min(m_DynPropNames.Count, m_DynPropValues.Count)).
                    Select(Function(i) New DynamicBlockReferenceProperty(Me, i)).ToList())
            End Get
        End Property
    End Class

    ''' An array of block references: Rows × Columns copies, rows along the block's Y axis, columns along its X axis.
    Partial Public Class MInsertBlock
        Inherits BlockReference
        Friend m_Rows As Integer = 1
        Friend m_Columns As Integer = 1
        Friend m_RowSpacing As Double
        Friend m_ColumnSpacing As Double
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, blockTableRecord As ObjectId, columns As Integer, rows As Integer, columnSpacing As Double, rowSpacing As Double)
            MyBase.New(position, blockTableRecord)
            m_Columns = columns : m_Rows = rows : m_ColumnSpacing = columnSpacing : m_RowSpacing = rowSpacing
        End Sub
        Public Property Rows As Integer
            Get
                Return m_Rows
            End Get
            Set(value As Integer)
                m_Rows = value
            End Set
        End Property
        Public Property Columns As Integer
            Get
                Return m_Columns
            End Get
            Set(value As Integer)
                m_Columns = value
            End Set
        End Property
        Public Property RowSpacing As Double
            Get
                Return m_RowSpacing
            End Get
            Set(value As Double)
                m_RowSpacing = value
            End Set
        End Property
        Public Property ColumnSpacing As Double
            Get
                Return m_ColumnSpacing
            End Get
            Set(value As Double)
                m_ColumnSpacing = value
            End Set
        End Property
        Friend Overrides Function BoundingPoints() As IEnumerable(Of Point3d)
            Dim one = MyBase.BoundingPoints().ToList()
            Dim pts As New List(Of Point3d)
            For r = 0 To Math.Max(m_Rows, 1) - 1
                For c = 0 To Math.Max(m_Columns, 1) - 1
                    Dim d = Rotated(Point3d.Origin, Point3d.Origin, m_Rotation, c * m_ColumnSpacing, r * m_RowSpacing).GetAsVector()
                    pts.AddRange(one.Select(Function(p) p + d))
                Next
            Next
            Return pts
        End Function
        Public Overrides Sub TransformBy(m As Matrix3d)
            Dim xLen = New Vector3d(Math.Cos(m_Rotation), Math.Sin(m_Rotation), 0).TransformBy(m).Length
            Dim yLen = New Vector3d(-Math.Sin(m_Rotation), Math.Cos(m_Rotation), 0).TransformBy(m).Length
            m_ColumnSpacing *= xLen
            m_RowSpacing *= yLen
            MyBase.TransformBy(m)
        End Sub
    End Class

    Partial Public Class Entity
        ''' The entity's own coordinate system (from its normal, by the arbitrary axis rule); the world for entities in the XY plane.
        Public ReadOnly Property Ecs As Matrix3d
            Get
                Dim n = EcsNormal()
                Dim ax = If(Math.Abs(n.X) < 1 / 64.0 AndAlso Math.Abs(n.Y) < 1 / 64.0, Vector3d.YAxis.CrossProduct(n), Vector3d.ZAxis.CrossProduct(n)).GetNormal()
                Dim ay = n.CrossProduct(ax).GetNormal()
                Return New Matrix3d(New Double() {ax.X, ay.X, n.X, 0, ax.Y, ay.Y, n.Y, 0, ax.Z, ay.Z, n.Z, 0, 0, 0, 0, 1})
            End Get
        End Property
        Friend Overridable Function EcsNormal() As Vector3d
            Return Vector3d.ZAxis
        End Function
        ''' Prints the entity's type, handle, owner and stored data, one item a line, as the host's LIST does.
        Public Sub List()
            Dim ed = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument?.Editor
            Dim lines As New System.Collections.Generic.List(Of String) From {Me.GetType().Name & "  Handle = " & Handle.ToString() & "  Owner = " & New Handle(m_Owner).ToString()}
            For Each kv In DrawingFile.ReadData(Me)
                If kv.Key <> "Owner" Then lines.Add("    " & kv.Key & ": " & kv.Value)
            Next
            For Each l In lines
                If ed Is Nothing Then Console.WriteLine(l) Else ed.WriteMessage(vbLf & l)
            Next
        End Sub
    End Class

    Partial Public Class BlockReference
        Friend Overrides Function EcsNormal() As Vector3d
            Return m_Normal.GetNormal()
        End Function
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    ' ---------------------------------------------------------------- dimension variables

    ''' A dimension's own values of dimension variables (overrides): the variable's name and its value as the drawing file
    ''' writes it. A variable not overridden is read from the dimension's style.
    Partial Public Class Dimension
        Friend m_OverrideNames As New List(Of String)
        Friend m_OverrideValues As New List(Of String)
        Private Function Style() As DimStyleTableRecord
            Dim id = DimensionStyle
            Return If(id.IsNull, New DimStyleTableRecord(), TryCast(id.Db.Objects(id.Handle.Value), DimStyleTableRecord))
        End Function
        Private Function DimVar(name As String) As Object
            Dim f = GetType(DimStyleTableRecord).GetField("m_" & name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim i = m_OverrideNames.IndexOf(name)
            Return If(i >= 0, DrawingFile.Parse(m_OverrideValues(i), f.FieldType), f.GetValue(Style()))
        End Function
        Private Sub SetDimVar(name As String, value As Object)
            Dim f = GetType(DimStyleTableRecord).GetField("m_" & name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Dim i = m_OverrideNames.IndexOf(name)
            If i < 0 Then
                m_OverrideNames.Add(name)
                m_OverrideValues.Add("")
                i = m_OverrideNames.Count - 1
            End If
            m_OverrideValues(i) = DrawingFile.Format(value, f.FieldType)
        End Sub
        Public Property Dimse1 As Boolean
            Get
                Return CBool(DimVar("Dimse1"))
            End Get
            Set(value As Boolean)
                SetDimVar("Dimse1", value)
            End Set
        End Property
        Public Property Dimse2 As Boolean
            Get
                Return CBool(DimVar("Dimse2"))
            End Get
            Set(value As Boolean)
                SetDimVar("Dimse2", value)
            End Set
        End Property
        Public Property Dimsd1 As Boolean
            Get
                Return CBool(DimVar("Dimsd1"))
            End Get
            Set(value As Boolean)
                SetDimVar("Dimsd1", value)
            End Set
        End Property
        Public Property Dimsd2 As Boolean
            Get
                Return CBool(DimVar("Dimsd2"))
            End Get
            Set(value As Boolean)
                SetDimVar("Dimsd2", value)
            End Set
        End Property
        Public Property Dimtad As Integer
            Get
                Return CInt(DimVar("Dimtad"))
            End Get
            Set(value As Integer)
                SetDimVar("Dimtad", value)
            End Set
        End Property
        Public Property Dimtih As Boolean
            Get
                Return CBool(DimVar("Dimtih"))
            End Get
            Set(value As Boolean)
                SetDimVar("Dimtih", value)
            End Set
        End Property
        Public Property Dimtoh As Boolean
            Get
                Return CBool(DimVar("Dimtoh"))
            End Get
            Set(value As Boolean)
                SetDimVar("Dimtoh", value)
            End Set
        End Property
        Public Property Dimtfill As Integer
            Get
                Return CInt(DimVar("Dimtfill"))
            End Get
            Set(value As Integer)
                SetDimVar("Dimtfill", value)
            End Set
        End Property
        Public Property Dimtfillclr As Color
            Get
                Return DirectCast(DimVar("Dimtfillclr"), Color)
            End Get
            Set(value As Color)
                SetDimVar("Dimtfillclr", value)
            End Set
        End Property
        Public Property Dimtxsty As ObjectId
            Get
                Return IdOf(Me, CLng(DimVar("Dimtxsty")))
            End Get
            Set(value As ObjectId)
                SetDimVar("Dimtxsty", value.Handle.Value)
            End Set
        End Property
        Public Property TextStyleId As ObjectId
            Get
                Return Dimtxsty
            End Get
            Set(value As ObjectId)
                Dimtxsty = value
            End Set
        End Property
        ''' The height of the dimension's plane: the Z of its text position; setting it moves the dimension along Z.
        Public Property Elevation As Double
            Get
                Return m_TextPosition.Z
            End Get
            Set(value As Double)
                TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, value - m_TextPosition.Z)))
            End Set
        End Property
    End Class

    Partial Public Class ArcDimension
        Friend m_Leader1Point As Point3d
        Friend m_Leader2Point As Point3d
        Public Property CenterPoint As Point3d
            Get
                Return m_Center
            End Get
            Set(value As Point3d)
                m_Center = value
            End Set
        End Property
        Public Property Leader1Point As Point3d
            Get
                Return m_Leader1Point
            End Get
            Set(value As Point3d)
                m_Leader1Point = value
            End Set
        End Property
        Public Property Leader2Point As Point3d
            Get
                Return m_Leader2Point
            End Get
            Set(value As Point3d)
                m_Leader2Point = value
            End Set
        End Property
        Public Overrides Sub TransformBy(m As Matrix3d)
            MyBase.TransformBy(m)
            m_Leader1Point = m_Leader1Point.TransformBy(m)
            m_Leader2Point = m_Leader2Point.TransformBy(m)
        End Sub
    End Class

    ''' A jogged radius dimension: centre, chord point, the centre shown (override centre) and the jog point.
    Partial Public Class RadialDimensionLarge
        Inherits Dimension
        Friend m_Center As Point3d
        Friend m_ChordPoint As Point3d
        Friend m_OverrideCenter As Point3d
        Friend m_JogPoint As Point3d
        Friend m_JogAngle As Double = Math.PI / 4
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, chordPoint As Point3d, overrideCenter As Point3d, jogPoint As Point3d, jogAngle As Double, dimText As String, dimStyle As ObjectId)
            m_Center = center : m_ChordPoint = chordPoint : m_OverrideCenter = overrideCenter : m_JogPoint = jogPoint : m_JogAngle = jogAngle
            m_DimensionText = If(dimText, "") : m_DimStyle = dimStyle.Handle.Value
            m_TextPosition = chordPoint
        End Sub
        Public Property Center As Point3d
            Get
                Return m_Center
            End Get
            Set(value As Point3d)
                m_Center = value
            End Set
        End Property
        Public Property ChordPoint As Point3d
            Get
                Return m_ChordPoint
            End Get
            Set(value As Point3d)
                m_ChordPoint = value
            End Set
        End Property
        Public Property OverrideCenter As Point3d
            Get
                Return m_OverrideCenter
            End Get
            Set(value As Point3d)
                m_OverrideCenter = value
            End Set
        End Property
        Public Property JogPoint As Point3d
            Get
                Return m_JogPoint
            End Get
            Set(value As Point3d)
                m_JogPoint = value
            End Set
        End Property
        Public Property JogAngle As Double
            Get
                Return m_JogAngle
            End Get
            Set(value As Double)
                m_JogAngle = value
            End Set
        End Property
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return m_Center.DistanceTo(m_ChordPoint)
            End Get
        End Property
        ' the centre itself may lie far away, so it does not bound the dimension
        Friend Overrides Function DefiningPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {m_ChordPoint, m_OverrideCenter, m_JogPoint}
        End Function
        Friend Overrides Sub SetDefiningPoints(p As List(Of Point3d))
            m_ChordPoint = p(0) : m_OverrideCenter = p(1) : m_JogPoint = p(2)
        End Sub
        Public Overrides Sub TransformBy(m As Matrix3d)
            MyBase.TransformBy(m)
            m_Center = m_Center.TransformBy(m)
        End Sub
    End Class

    Partial Public Class FeatureControlFrame
        Friend m_Dimtxsty As Long = Database.StandardStyleHandle
        Public Property Dimtxsty As ObjectId
            Get
                Return IdOf(Me, m_Dimtxsty)
            End Get
            Set(value As ObjectId)
                m_Dimtxsty = value.Handle.Value
            End Set
        End Property
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    Partial Public Class AttributeDefinition
        Friend m_IsMTextDef As Boolean
        Friend m_MTextWidth As Double
        ''' Whether the attribute is multi-line; its references made from now on are multi-line too.
        Public Property IsMTextAttributeDefinition As Boolean
            Get
                Return m_IsMTextDef
            End Get
            Set(value As Boolean)
                m_IsMTextDef = value
            End Set
        End Property
        ''' The definition's text as an MText at its position (a copy; setting it stores the text, place, height and width).
        Public Property MTextAttributeDefinition As MText
            Get
                Dim t As New MText()
                t.SetPropertiesFrom(Me)
                t.m_Contents = m_TextString.Replace(vbCrLf, "\P").Replace(vbLf, "\P")
                t.m_Location = Position
                t.m_TextHeight = m_Height
                t.Rotation = m_Rotation
                t.m_TextStyle = m_TextStyle
                t.m_Width = m_MTextWidth
                t.m_Attachment = AttachmentPoint.BottomLeft
                Return t
            End Get
            Set(value As MText)
                m_TextString = value.m_Contents
                m_Position = value.m_Location
                m_Height = value.m_TextHeight
                m_Rotation = value.Rotation
                m_MTextWidth = value.m_Width
                m_IsMTextDef = True
            End Set
        End Property
        ''' Makes the definition multi-line, keeping its text.
        Public Sub UpdateMTextAttributeDefinition()
            m_IsMTextDef = True
        End Sub
    End Class

    Partial Public Class RasterImage
        ''' The clip boundary in image pixels (empty when the image is not clipped).
        Public Function GetClipBoundary() As Point2dCollection
            Return ClipBoundary
        End Function
        ''' The name of the image: the key of its definition in the image dictionary.
        Public ReadOnly Property Name As String
            Get
                Dim db = DbOf(Me)
                If db Is Nothing OrElse m_ImageDef = 0 Then Return ""
                Dim dict = TryCast(db.Objects(db.Objects(m_ImageDef).m_Owner), DBDictionary)
                Return If(dict Is Nothing, "", dict.NameAt(ImageDefId))
            End Get
        End Property
        Public Property Position As Point3d
            Get
                Return m_Origin
            End Get
            Set(value As Point3d)
                m_Origin = value
            End Set
        End Property
    End Class

    Public Enum Organization
        Bit = 0
        Palette = 1
        Rgb = 2
        Rgba = 3
    End Enum
    Public Enum Unit
        None = 0
        Millimeter = 2
        Centimeter = 3
        Meter = 4
        Kilometer = 5
        Inch = 6
        Foot = 7
        Yard = 8
        Mile = 9
    End Enum

    Partial Public Class RasterImageDef
        ''' How the pixels are kept, from the colour depth read from the file.
        Public ReadOnly Property Organization As Organization
            Get
                Return If(m_ColorDepth <= 1, Organization.Bit, If(m_ColorDepth <= 8, Organization.Palette, If(m_ColorDepth >= 32, Organization.Rgba, Organization.Rgb)))
            End Get
        End Property
        ''' The unit of the resolution stored in the image file: inches when it has one.
        Public ReadOnly Property ResolutionUnits As Unit
            Get
                Return If(m_DpiX > 0, Unit.Inch, Unit.None)
            End Get
        End Property
    End Class

End Namespace
