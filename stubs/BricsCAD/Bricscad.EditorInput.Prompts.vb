' Stand-in for the host's command-line API (Bricscad.EditorInput): prompt options and results, keywords, selection
' sets and filters. Each prompt prints its message and reads its answer from the next line of standard input
' (HostInput.ReadLine): a point "x,y[,z]" (relative "@dx,dy[,dz]", polar "[@]dist<angle"), an entity "handle[@x,y]",
' a selection "h1 h2 ..." or "ALL", a keyword or text as typed; an empty line is Enter, "*CANCEL*" or the end of input is Esc.
Imports System.Globalization
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Namespace Bricscad.EditorInput

    ''' <summary>
    ''' Mimics the host's prompt option, result, keyword and selection types. Option classes turn
    ''' their message, visible keywords and any default into the printed prompt line through
    ''' PromptText, and KeywordCollection.Match maps typed text to a keyword's global name. Results
    ''' carry only a status, the raw text and a value. PromptSelectionResult.Of drops duplicate ids
    ''' and reports Error for an empty set. SelectionFilter walks its DXF groups recursively and
    ''' matches names through DxfNames and Wildcard, which turns each pattern into an anchored,
    ''' case-insensitive regular expression.
    ''' </summary>
    Public Enum PromptStatus
        [Error] = -5001
        Cancel = -5002
        Keyword = -5005
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
    End Enum

    ' ---------------------------------------------------------------- keywords

    Partial Public Class Keyword
        Public Property GlobalName As String
        Public Property LocalName As String
        Public Property DisplayName As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property IsReadOnly As Boolean
    End Class

    Partial Public Class KeywordCollection
        Implements IEnumerable
        Private ReadOnly mList As New List(Of Keyword)
        Public Property [Default] As String = ""

        Public Sub Add(globalName As String)
            Add(globalName, globalName, globalName, True, True)
        End Sub
        Public Sub Add(globalName As String, localName As String)
            Add(globalName, localName, localName, True, True)
        End Sub
        Public Sub Add(globalName As String, localName As String, displayName As String)
            Add(globalName, localName, displayName, True, True)
        End Sub
        Public Sub Add(globalName As String, localName As String, displayName As String, visible As Boolean, enabled As Boolean)
            mList.Add(New Keyword With {.GlobalName = globalName, .LocalName = localName, .DisplayName = displayName, .Visible = visible, .Enabled = enabled})
        End Sub
        Public Sub Clear()
            mList.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return mList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Keyword
            Get
                Return mList(index)
            End Get
        End Property
        Public Function GetDisplayString(showNoDefault As Boolean) As String
            Dim shown = mList.Where(Function(k) k.Visible).Select(Function(k) k.DisplayName).ToList()
            Dim text = If(shown.Count = 0, "", "[" & String.Join("/", shown) & "]")
            If Not showNoDefault AndAlso [Default] <> "" Then text &= " <" & DisplayOf([Default]) & ">"
            Return text
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function

        Private Function DisplayOf(globalName As String) As String
            Dim k = mList.FirstOrDefault(Function(x) String.Equals(x.GlobalName, globalName, StringComparison.OrdinalIgnoreCase))
            Return If(k Is Nothing, globalName, k.DisplayName)
        End Function

        ''' The global name of the keyword the text names: the whole local or global name (case-insensitive, a leading
        ''' "_" marks a global name), else its capital letters, else a unique leading part; Nothing when none.
        Friend Function Match(text As String) As String
            Dim t = text.Trim()
            If t = "" Then Return Nothing
            Dim usable = mList.Where(Function(k) k.Enabled).ToList()
            If t.StartsWith("_") Then
                Dim g = usable.FirstOrDefault(Function(k) String.Equals(k.GlobalName, t.Substring(1), StringComparison.OrdinalIgnoreCase))
                Return g?.GlobalName
            End If
            Dim hit = usable.FirstOrDefault(Function(k) String.Equals(k.LocalName, t, StringComparison.OrdinalIgnoreCase) OrElse
                                                         String.Equals(k.GlobalName, t, StringComparison.OrdinalIgnoreCase))
            If hit IsNot Nothing Then Return hit.GlobalName
            hit = usable.FirstOrDefault(Function(k) k.LocalName.Any(AddressOf Char.IsUpper) AndAlso
                                            String.Equals(New String(k.LocalName.Where(AddressOf Char.IsUpper).ToArray()), t, StringComparison.OrdinalIgnoreCase))
            If hit IsNot Nothing Then Return hit.GlobalName
            Dim starts = usable.Where(Function(k) k.LocalName.StartsWith(t, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(starts.Count = 1, starts(0).GlobalName, Nothing)
        End Function
    End Class

    ' ---------------------------------------------------------------- options

    Partial Public MustInherit Class PromptOptions
        Public Property Message As String = ""
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Property AppendKeywordsToMessage As Boolean = True
        Public Property IsReadOnly As Boolean

        Protected Sub New(message As String)
            Me.Message = If(message, "")
        End Sub
        Protected Sub New(messageAndKeywords As String, globalKeywords As String)
            SetMessageAndKeywords(messageAndKeywords, globalKeywords)
        End Sub

        ''' The message carries its keywords in brackets ("Pick or [Nested/Exit]: "); the global names are the words of globalKeywords.
        Public Sub SetMessageAndKeywords(messageAndKeywords As String, globalKeywords As String)
            Message = If(messageAndKeywords, "")
            Keywords.Clear()
            Dim globals = If(globalKeywords, "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim locals As String() = {}
            Dim a = Message.IndexOf("["c), b = Message.IndexOf("]"c)
            If a >= 0 AndAlso b > a Then locals = Message.Substring(a + 1, b - a - 1).Split("/"c).Select(Function(s) s.Trim()).ToArray()
            For i = 0 To globals.Length - 1
                Keywords.Add(globals(i), If(locals.Length = globals.Length, locals(i), globals(i)))
            Next
            AppendKeywordsToMessage = False
        End Sub

        ''' The default shown in angle brackets, or Nothing.
        Friend Overridable Function DefaultText() As String
            Return Nothing
        End Function

        Friend Function PromptText() As String
            Dim text = Message
            If AppendKeywordsToMessage AndAlso Keywords.Count > 0 Then text &= " " & Keywords.GetDisplayString(True)
            Dim def = DefaultText()
            If def Is Nothing AndAlso Keywords.Default <> "" Then def = Keywords.Default
            If def IsNot Nothing Then text &= " <" & def & ">"
            Return text
        End Function
    End Class

    Partial Public Class PromptPointOptions
        Inherits PromptOptions
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Property UseBasePoint As Boolean
        Public Property BasePoint As Point3d
        Public Property UseDashedLine As Boolean
        Public Property LimitsChecked As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Partial Public Class PromptCornerOptions
        Inherits PromptPointOptions
        Public Sub New(message As String, basePoint As Point3d)
            MyBase.New(message)
            Me.BasePoint = basePoint
            UseBasePoint = True
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String, basePoint As Point3d)
            MyBase.New(messageAndKeywords, globalKeywords)
            Me.BasePoint = basePoint
            UseBasePoint = True
        End Sub
    End Class

    Partial Public MustInherit Class PromptNumericalOptions
        Inherits PromptOptions
        Public Property AllowNone As Boolean
        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Public Property AllowArbitraryInput As Boolean
        Public Property UseDefaultValue As Boolean
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Protected Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        Friend MustOverride ReadOnly Property DefaultNumber As Double
        Friend Overrides Function DefaultText() As String
            Return If(UseDefaultValue, DefaultNumber.ToString(CultureInfo.InvariantCulture), Nothing)
        End Function
    End Class

    Partial Public Class PromptIntegerOptions
        Inherits PromptNumericalOptions
        Private mDefault As Integer
        Public Property LowerLimit As Integer = Integer.MinValue
        Public Property UpperLimit As Integer = Integer.MaxValue
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String, lowerLimit As Integer, upperLimit As Integer)
            MyBase.New(messageAndKeywords, globalKeywords)
            Me.LowerLimit = lowerLimit
            Me.UpperLimit = upperLimit
        End Sub
        ''' Setting the default also turns UseDefaultValue on.
        Public Property DefaultValue As Integer
            Get
                Return mDefault
            End Get
            Set(value As Integer)
                mDefault = value
                UseDefaultValue = True
            End Set
        End Property
        Friend Overrides ReadOnly Property DefaultNumber As Double
            Get
                Return mDefault
            End Get
        End Property
    End Class

    Partial Public Class PromptDoubleOptions
        Inherits PromptNumericalOptions
        Private mDefault As Double
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        ''' Setting the default also turns UseDefaultValue on.
        Public Property DefaultValue As Double
            Get
                Return mDefault
            End Get
            Set(value As Double)
                mDefault = value
                UseDefaultValue = True
            End Set
        End Property
        Friend Overrides ReadOnly Property DefaultNumber As Double
            Get
                Return mDefault
            End Get
        End Property
    End Class

    Partial Public Class PromptDistanceOptions
        Inherits PromptDoubleOptions
        Public Property UseBasePoint As Boolean
        Public Property BasePoint As Point3d
        Public Property UseDashedLine As Boolean
        Public Property Only2d As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Partial Public Class PromptAngleOptions
        Inherits PromptDoubleOptions
        Public Property UseBasePoint As Boolean
        Public Property BasePoint As Point3d
        Public Property UseDashedLine As Boolean
        Public Property UseAngleBase As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        Friend Overrides Function DefaultText() As String
            Return If(UseDefaultValue, (DefaultValue * 180 / Math.PI).ToString(CultureInfo.InvariantCulture), Nothing)
        End Function
    End Class

    Partial Public Class PromptStringOptions
        Inherits PromptOptions
        Private mDefault As String = ""
        Public Property AllowSpaces As Boolean
        Public Property UseDefaultValue As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        ''' Setting the default also turns UseDefaultValue on.
        Public Property DefaultValue As String
            Get
                Return mDefault
            End Get
            Set(value As String)
                mDefault = If(value, "")
                UseDefaultValue = True
            End Set
        End Property
        Friend Overrides Function DefaultText() As String
            Return If(UseDefaultValue AndAlso mDefault <> "", mDefault, Nothing)
        End Function
    End Class

    Partial Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Partial Public Class PromptEntityOptions
        Inherits PromptOptions
        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))
        Friend RejectMessage As String = ""
        Public Property AllowNone As Boolean
        Public Property AllowObjectOnLockedLayer As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
        Public Sub SetRejectMessage(message As String)
            RejectMessage = If(message, "")
        End Sub
        ''' exactMatch False lets classes derived from the type through too.
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub
        Public Sub RemoveAllowedClass(type As Type)
            Allowed.RemoveAll(Function(kv) kv.Key Is type)
        End Sub
        Friend Function Accepts(t As Type) As Boolean
            If Allowed.Count = 0 Then Return True
            Return Allowed.Any(Function(kv) If(kv.Value, t Is kv.Key, kv.Key.IsAssignableFrom(t)))
        End Function
    End Class

    Partial Public Class PromptNestedEntityOptions
        Inherits PromptOptions
        Public Property AllowNone As Boolean
        Public Property NonInteractivePickPoint As Point3d
        Public Property UseNonInteractivePickPoint As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(messageAndKeywords As String, globalKeywords As String)
            MyBase.New(messageAndKeywords, globalKeywords)
        End Sub
    End Class

    Partial Public Class PromptSelectionOptions
        Inherits PromptOptions
        Public Property MessageForAdding As String = ""
        Public Property MessageForRemoval As String = ""
        Public Property SingleOnly As Boolean
        Public Property SinglePickInSpace As Boolean
        Public Property AllowDuplicates As Boolean
        Public Property RejectObjectsOnLockedLayers As Boolean
        Public Property RejectObjectsFromNonCurrentSpace As Boolean
        Public Property RejectPaperspaceViewport As Boolean
        Public Sub New()
            MyBase.New("")
        End Sub
    End Class

    ' ---------------------------------------------------------------- results

    Partial Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Friend Sub New(status As PromptStatus, text As String)
            Me.Status = status
            StringResult = If(text, "")
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & Status.ToString() & "," & StringResult & ")"
        End Function
    End Class

    Partial Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(status As PromptStatus, text As String, value As Point3d)
            MyBase.New(status, text)
            Me.Value = value
        End Sub
    End Class

    Partial Public Class PromptDoubleResult
        Inherits PromptResult
        Public ReadOnly Property Value As Double
        Friend Sub New(status As PromptStatus, text As String, value As Double)
            MyBase.New(status, text)
            Me.Value = value
        End Sub
    End Class

    Partial Public Class PromptIntegerResult
        Inherits PromptResult
        Public ReadOnly Property Value As Integer
        Friend Sub New(status As PromptStatus, text As String, value As Integer)
            MyBase.New(status, text)
            Me.Value = value
        End Sub
    End Class

    Partial Public Class PromptEntityResult
        Inherits PromptResult
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
        Friend Sub New(status As PromptStatus, text As String, id As ObjectId, picked As Point3d)
            MyBase.New(status, text)
            ObjectId = id
            PickedPoint = picked
        End Sub
    End Class

    Partial Public Class PromptNestedEntityResult
        Inherits PromptEntityResult
        Private ReadOnly mContainers As ObjectId()
        Public ReadOnly Property Transform As Matrix3d
        Friend Sub New(status As PromptStatus, text As String, id As ObjectId, picked As Point3d, containers As ObjectId(), transform As Matrix3d)
            MyBase.New(status, text, id, picked)
            mContainers = If(containers, New ObjectId() {})
            Me.Transform = transform
        End Sub
        ''' The block references holding the entity, innermost first.
        Public Function GetContainers() As ObjectId()
            Return CType(mContainers.Clone(), ObjectId())
        End Function
    End Class

    Partial Public Class PromptSelectionResult
        Inherits PromptResult
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            MyBase.New(status, "")
            Me.Value = value
        End Sub
        ''' OK with the set, or Error and no set when nothing was selected.
        Friend Shared Function [Of](ids As IEnumerable(Of ObjectId)) As PromptSelectionResult
            Dim arr = ids.Distinct().ToArray()
            If arr.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, SelectionSet.FromObjectIds(arr))
        End Function
    End Class

    ' ---------------------------------------------------------------- selection sets and filters

    Public Enum SelectionMethod
        NonGraphical = 0
        PickPoint = 1
        Window = 2
        Crossing = 3
        Fence = 4
        SubEntity = 5
        Unavailable = 6
    End Enum

    Partial Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property SelectionMethod As SelectionMethod
        ''' <summary>
        ''' The gsMarker argument is ignored and not kept in this stub, unlike the host's
        ''' SelectedObject, which reports it as its GraphicsSystemMarker.
        ''' </summary>
        Public Sub New(id As ObjectId, method As SelectionMethod, gsMarker As IntPtr)
            ObjectId = id
            SelectionMethod = method
        End Sub
    End Class

    Partial Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly mIds As ObjectId()
        Private Sub New(ids As ObjectId())
            mIds = ids
        End Sub
        Public Shared Function FromObjectIds(ids As ObjectId()) As SelectionSet
            Return New SelectionSet(If(ids, New ObjectId() {}).ToArray())
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return mIds.Length
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                ' Every item reports NonGraphical in this stub, and so does the enumerator below,
                ' however the object was chosen; the host records the actual selection method,
                ' such as pick point, window or crossing, for each object.
                Return New SelectedObject(mIds(index), SelectionMethod.NonGraphical, IntPtr.Zero)
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return CType(mIds.Clone(), ObjectId())
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mIds.Select(Function(id) New SelectedObject(id, SelectionMethod.NonGraphical, IntPtr.Zero)).GetEnumerator()
        End Function
    End Class

    Partial Public Class SelectionFilter
        Private ReadOnly mValues As TypedValue()
        Public Sub New(value As TypedValue())
            mValues = If(value, New TypedValue() {})
        End Sub
        Public Function GetFilter() As TypedValue()
            Return CType(mValues.Clone(), TypedValue())
        End Function

        ''' True when the entity passes the filter's DXF groups (all of them, or as -4 "<OR"/"<AND"/"<NOT"/"<XOR" group them).
        Friend Function Accepts(ent As Entity) As Boolean
            Dim i = 0
            Return Group(ent, "AND", i)
        End Function

        Private Function Group(ent As Entity, op As String, ByRef i As Integer) As Boolean
            Dim results As New List(Of Boolean)
            While i < mValues.Length
                Dim tv = mValues(i)
                i += 1
                If tv.TypeCode = -4 Then
                    Dim s = CStr(tv.Value).Trim().ToUpperInvariant()
                    If s.StartsWith("<") Then
                        results.Add(Group(ent, s.Substring(1), i))
                        Continue While
                    End If
                    Exit While
                End If
                results.Add(Test(ent, tv))
            End While
            Select Case op
                Case "OR" : Return results.Any(Function(b) b)
                Case "NOT" : Return Not results.All(Function(b) b)
                Case "XOR" : Return results.Where(Function(b) b).Count() = 1
                Case Else : Return results.All(Function(b) b)
            End Select
        End Function

        Private Shared Function Test(ent As Entity, tv As TypedValue) As Boolean
            Dim text = Convert.ToString(tv.Value, CultureInfo.InvariantCulture)
            Select Case tv.TypeCode
                Case 0 : Return Wildcard.Matches(DxfNames.Of(ent.GetType()), text)
                Case 2
                    Dim br = TryCast(ent, BlockReference)
                    Return br IsNot Nothing AndAlso Wildcard.Matches(br.Name, text)
                Case 6 : Return Wildcard.Matches(ent.Linetype, text)
                Case 8 : Return Wildcard.Matches(ent.Layer, text)
                Case 62 : Return ent.ColorIndex = CInt(tv.Value)
                Case 66
                    Dim br = TryCast(ent, BlockReference)
                    Return (br IsNot Nothing AndAlso br.AttributeCollection.Count > 0) = (CInt(tv.Value) <> 0)
                Case 67
                    Dim inPaper = ent.Database IsNot Nothing AndAlso ent.OwnerId <> ent.Database.ModelSpaceId
                    Return inPaper = (CInt(tv.Value) = 1)
                Case 1001
                    Return ent.m_XData.Any(Function(x) x.TypeCode = 1001 AndAlso Wildcard.Matches(CStr(x.Value), text))
            End Select
            ' Group codes other than those handled above match every entity in this stub, whereas
            ' the host's filter tests them as well.
            Return True
        End Function
    End Class

    ''' The host's wildcard patterns: comma-separated alternatives, a leading ~ negates, * any text, ? one character,
    ''' # a digit, @ a letter, . a character that is neither, [..] / [~..] a set, ` quotes the next character.
    Friend Module Wildcard
        Friend Function Matches(value As String, patterns As String) As Boolean
            value = If(value, "")
            For Each p In SplitPatterns(If(patterns, ""))
                Dim neg = p.StartsWith("~")
                Dim re = New Text.RegularExpressions.Regex("^" & ToRegex(If(neg, p.Substring(1), p)) & "$", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If re.IsMatch(value) <> neg Then Return True
            Next
            Return False
        End Function

        Private Function SplitPatterns(s As String) As List(Of String)
            Dim parts As New List(Of String), cur As New Text.StringBuilder()
            Dim i = 0
            While i < s.Length
                If s(i) = "`"c AndAlso i + 1 < s.Length Then
                    cur.Append(s(i)).Append(s(i + 1))
                    i += 2
                    Continue While
                End If
                If s(i) = ","c Then
                    parts.Add(cur.ToString())
                    cur.Clear()
                Else
                    cur.Append(s(i))
                End If
                i += 1
            End While
            parts.Add(cur.ToString())
            Return parts
        End Function

        Private Function ToRegex(p As String) As String
            Dim sb As New Text.StringBuilder()
            Dim i = 0
            While i < p.Length
                Dim c = p(i)
                Select Case c
                    Case "`"c
                        i += 1
                        If i < p.Length Then sb.Append(Text.RegularExpressions.Regex.Escape(p(i).ToString()))
                    Case "*"c : sb.Append(".*")
                    Case "?"c : sb.Append(".")
                    Case "#"c : sb.Append("[0-9]")
                    Case "@"c : sb.Append("[A-Za-z]")
                    Case "."c : sb.Append("[^A-Za-z0-9]")
                    Case "["c
                        Dim close = p.IndexOf("]"c, i + 1)
                        If close < 0 Then
                            sb.Append("\[")
                        Else
                            Dim body = p.Substring(i + 1, close - i - 1)
                            Dim neg = body.StartsWith("~")
                            If neg Then body = body.Substring(1)
                            sb.Append("[").Append(If(neg, "^", "")).Append(body.Replace("\", "\\").Replace("^", "\^")).Append("]")
                            i = close
                        End If
                    Case Else : sb.Append(Text.RegularExpressions.Regex.Escape(c.ToString()))
                End Select
                i += 1
            End While
            Return sb.ToString()
        End Function
    End Module

    ''' The DXF type name of an entity class (the first class up its hierarchy that has one).
    Friend Module DxfNames
        Private ReadOnly Names As New Dictionary(Of String, String) From {
            {"Line", "LINE"}, {"Polyline", "LWPOLYLINE"}, {"Polyline2d", "POLYLINE"}, {"Polyline3d", "POLYLINE"},
            {"PolygonMesh", "POLYLINE"}, {"PolyFaceMesh", "POLYLINE"}, {"DBText", "TEXT"}, {"MText", "MTEXT"},
            {"AttributeDefinition", "ATTDEF"}, {"AttributeReference", "ATTRIB"}, {"BlockReference", "INSERT"},
            {"Circle", "CIRCLE"}, {"Arc", "ARC"}, {"DBPoint", "POINT"}, {"Hatch", "HATCH"}, {"Dimension", "DIMENSION"},
            {"RasterImage", "IMAGE"}, {"Spline", "SPLINE"}, {"Ellipse", "ELLIPSE"}, {"Face", "3DFACE"}, {"Solid", "SOLID"},
            {"Table", "ACAD_TABLE"}, {"Leader", "LEADER"}, {"MLeader", "MULTILEADER"}, {"Region", "REGION"},
            {"Solid3d", "3DSOLID"}, {"Mline", "MLINE"}, {"Viewport", "VIEWPORT"}, {"Xline", "XLINE"}, {"Ray", "RAY"},
            {"Wipeout", "WIPEOUT"}, {"Ole2Frame", "OLE2FRAME"}, {"SubDMesh", "MESH"}, {"Surface", "SURFACE"},
            {"Helix", "HELIX"}, {"Shape", "SHAPE"}, {"FeatureControlFrame", "TOLERANCE"}, {"Trace", "TRACE"}}

        Friend Function [Of](t As Type) As String
            While t IsNot Nothing
                If Names.ContainsKey(t.Name) Then Return Names(t.Name)
                t = t.BaseType
            End While
            Return ""
        End Function
    End Module

    ''' Reading the answers typed at the command line.
    Friend Module Answers
        Friend Function Normalize(text As String) As String
            Return If(text, "").Replace(vbCr & vbLf, vbLf).Replace(vbCr, vbLf)
        End Function

        Friend Function IsCancel(line As String) As Boolean
            Return line Is Nothing OrElse String.Equals(line.Trim(), "*CANCEL*", StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Function TryNumber(text As String, ByRef value As Double) As Boolean
            Return Double.TryParse(text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, value)
        End Function

        ''' "x,y" or "x,y,z".
        Friend Function TryPoint(text As String, ByRef p As Point3d) As Boolean
            Dim parts = text.Trim().Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i = 0 To parts.Length - 1
                If Not TryNumber(parts(i), v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function

        ''' A point prompt's answer: "x,y[,z]", "@dx,dy[,dz]" from the last point, "dist<angle" from the origin or
        ''' "@dist<angle" from the last point (angle in degrees, counterclockwise from the X axis).
        Friend Function TryPoint(text As String, lastPoint As Point3d, ByRef p As Point3d) As Boolean
            text = text.Trim()
            Dim from = If(text.StartsWith("@"), lastPoint, Point3d.Origin)
            If text.StartsWith("@") Then text = text.Substring(1)
            Dim polar = text.Split("<"c)
            Dim dist, angle As Double
            If polar.Length = 2 AndAlso TryNumber(polar(0), dist) AndAlso TryNumber(polar(1), angle) Then
                angle *= Math.PI / 180
                p = from + New Vector3d(dist * Math.Cos(angle), dist * Math.Sin(angle), 0)
                Return True
            End If
            If Not TryPoint(text, p) Then Return False
            p = from + p.GetAsVector()
            Return True
        End Function

        Friend Function TryHandle(text As String, ByRef h As Long) As Boolean
            Return Long.TryParse(text.Trim(), NumberStyles.HexNumber, CultureInfo.InvariantCulture, h) AndAlso h > 0
        End Function
    End Module

End Namespace
