' Stand-in for the host's command-line API (Bricscad.EditorInput): jigs (Editor.Drag samples the jig once from
' one answer line), the point monitor's input context, the current view, user interaction and screen vectors.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Namespace Bricscad.EditorInput

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = -1
    End Enum

    <Flags>
    Public Enum UserInputControls
        GovernedByOrthoMode = 1
        NullResponseAccepted = 2
        DontEchoCancelForCtrlC = 4
        DontUpdateLastPoint = 8
        NoDwgLimitsChecking = 16
        NoZeroResponseAccepted = 32
        NoNegativeResponseAccepted = 64
        Accept3dCoordinates = 128
        AcceptMouseUpAsPoint = 256
        AnyBlankTerminatesInput = 512
        InitialBlankTerminatesInput = 1024
        AcceptOtherInputString = 2048
        GovernedByUCSDetect = 4096
        NoZDirectionOrtho = 8192
        UseBasePointElevation = 16384
    End Enum

    Partial Public MustInherit Class JigPromptOptions
        Public Property Message As String = ""
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Property UserInputControls As UserInputControls
        Public Property AppendKeywordsToMessage As Boolean = True
        Protected Sub New(message As String)
            Me.Message = If(message, "")
        End Sub
        ''' The equivalent command-line options, with the controls' zero/negative/null rules.
        Friend Sub CopyTo(o As PromptOptions)
            For Each k As Keyword In Keywords
                o.Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName, k.Visible, k.Enabled)
            Next
            o.Keywords.Default = Keywords.Default
            o.AppendKeywordsToMessage = AppendKeywordsToMessage
            Dim n = TryCast(o, PromptNumericalOptions)
            If n IsNot Nothing Then
                n.AllowZero = (UserInputControls And UserInputControls.NoZeroResponseAccepted) = 0
                n.AllowNegative = (UserInputControls And UserInputControls.NoNegativeResponseAccepted) = 0
                n.AllowNone = (UserInputControls And UserInputControls.NullResponseAccepted) <> 0
            End If
            Dim p = TryCast(o, PromptPointOptions)
            If p IsNot Nothing Then p.AllowNone = (UserInputControls And UserInputControls.NullResponseAccepted) <> 0
        End Sub
    End Class

    Partial Public Class JigPromptPointOptions
        Inherits JigPromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Sub New()
            MyBase.New("")
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Partial Public Class JigPromptDistanceOptions
        Inherits JigPromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property DefaultValue As Double
        Public Sub New()
            MyBase.New("")
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Partial Public Class JigPromptAngleOptions
        Inherits JigPromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property DefaultValue As Double
        Public Sub New()
            MyBase.New("")
        End Sub
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' What a jig's Sampler asks with: each Acquire reads one answer line through the editor's prompts.
    Partial Public Class JigPrompts
        Private ReadOnly mEditor As Editor
        ''' The last answer acquired; Drag reports its status.
        Friend LastResult As PromptResult
        Friend Sub New(ed As Editor)
            mEditor = ed
        End Sub

        Public Function AcquirePoint(message As String) As PromptPointResult
            Return AcquirePoint(New JigPromptPointOptions(message))
        End Function
        Public Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            Dim o As New PromptPointOptions(options.Message) With {.UseBasePoint = options.UseBasePoint, .BasePoint = options.BasePoint}
            options.CopyTo(o)
            Dim r = mEditor.GetPoint(o)
            LastResult = r
            Return r
        End Function

        Public Function AcquireDistance(message As String) As PromptDoubleResult
            Return AcquireDistance(New JigPromptDistanceOptions(message))
        End Function
        Public Function AcquireDistance(options As JigPromptDistanceOptions) As PromptDoubleResult
            Dim o As New PromptDistanceOptions(options.Message) With {.UseBasePoint = options.UseBasePoint, .BasePoint = options.BasePoint}
            options.CopyTo(o)
            Dim r = mEditor.GetDistance(o)
            LastResult = r
            Return r
        End Function

        Public Function AcquireAngle(message As String) As PromptDoubleResult
            Return AcquireAngle(New JigPromptAngleOptions(message))
        End Function
        Public Function AcquireAngle(options As JigPromptAngleOptions) As PromptDoubleResult
            Dim o As New PromptAngleOptions(options.Message) With {.UseBasePoint = options.UseBasePoint, .BasePoint = options.BasePoint}
            options.CopyTo(o)
            Dim r = mEditor.GetAngle(o)
            LastResult = r
            Return r
        End Function
    End Class

    Partial Public MustInherit Class Jig
        Protected Friend MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
        ''' Brings the jig's drawing up to date after a sample that changed something.
        Friend Overridable Sub Refresh()
        End Sub
    End Class

    ''' A jig that drags one entity: the entity it was made with.
    Partial Public MustInherit Class EntityJig
        Inherits Jig
        Private ReadOnly mEntity As Entity
        Protected Sub New(entity As Entity)
            mEntity = entity
        End Sub
        Protected ReadOnly Property Entity As Entity
            Get
                Return mEntity
            End Get
        End Property
        Protected Friend MustOverride Function Update() As Boolean
        Friend Overrides Sub Refresh()
            Update()
        End Sub
    End Class

    Partial Public Class Editor

        ''' Samples the jig once (its prompts read one answer line), updates it when the sample changed something, and
        ''' returns the answer (a point answer as its PromptPointResult): OK, or the Cancel/None/Keyword of the answer, or Cancel when the sampler cancels.
        Public Function Drag(jig As Jig) As PromptResult
            Dim prompts As New JigPrompts(Me)
            Dim status = jig.Sampler(prompts)
            Dim r = prompts.LastResult
            If r IsNot Nothing AndAlso r.Status <> PromptStatus.OK Then Return r
            If status = SamplerStatus.Cancel Then Return New PromptResult(PromptStatus.Cancel, "")
            If status = SamplerStatus.OK Then jig.Refresh()
            Return If(r, New PromptResult(PromptStatus.OK, ""))
        End Function

        ' ------------------------------------------------------------ point monitor

        ''' Tells the PointMonitor handlers the cursor is at the point just answered (UCS), with the entities under it.
        Private Sub RaisePointMonitor(p As Point3d)
            Dim w = p.TransformBy(mUcs)
            Dim tol = PickBox()
            Dim under = SpaceEntities(Nothing).Select(Function(e) New With {.Ent = e, .Dist = Shapes.DistanceTo(e, w)}).
                Where(Function(x) x.Dist <= tol).OrderBy(Function(x) x.Dist).
                Select(Function(x) New FullSubentityPath(New ObjectId() {x.Ent.ObjectId}, New SubentityId(SubentityType.Null, IntPtr.Zero))).ToArray()
            RaiseEvent PointMonitor(Me, New PointMonitorEventArgs(New InputPointContext(w, under)))
        End Sub

        ''' The pick aperture in drawing units: APERTURE pixels of a view VIEWSIZE high on a SCREENSIZE screen.
        Private Function PickBox() As Double
            Dim aperture = CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("APERTURE"))
            Return aperture * ViewHeight() / ScreenSize().Y
        End Function

        ' ------------------------------------------------------------ the view

        Private Shared Function VarPoint(name As String) As Point3d
            Dim v = Bricscad.ApplicationServices.Application.GetSystemVariable(name)
            If TypeOf v Is Point3d Then Return DirectCast(v, Point3d)
            If TypeOf v Is Point2d Then Return New Point3d(DirectCast(v, Point2d).X, DirectCast(v, Point2d).Y, 0)
            Dim p As Point3d
            Answers.TryPoint(CStr(v), p)
            Return p
        End Function

        Private Shared Function ScreenSize() As Point3d
            Return VarPoint("SCREENSIZE")
        End Function

        Private Shared Function ViewHeight() As Double
            Return CDbl(Bricscad.ApplicationServices.Application.GetSystemVariable("VIEWSIZE"))
        End Function

        ''' The current view: centred on VIEWCTR, VIEWSIZE high, as wide as the screen's proportions make it.
        Public Function GetCurrentView() As ViewTableRecord
            Dim c = VarPoint("VIEWCTR"), s = ScreenSize()
            Return New ViewTableRecord With {.CenterPoint = New Point2d(c.X, c.Y), .Height = ViewHeight(), .Width = ViewHeight() * s.X / s.Y}
        End Function

        ''' Makes the view current: VIEWCTR its centre, VIEWSIZE the height that shows all of its width and height.
        Public Sub SetCurrentView(value As ViewTableRecord)
            Dim s = ScreenSize()
            Dim h = Math.Max(value.Height, value.Width * s.Y / s.X)
            Bricscad.ApplicationServices.Application.SetSystemVariable("VIEWCTR", New Point3d(value.CenterPoint.X, value.CenterPoint.Y, 0))
            Bricscad.ApplicationServices.Application.SetSystemVariable("VIEWSIZE", h)
        End Sub

        ''' Where a point (WCS) falls in the drawing window's client area, in pixels: the view's VIEWSIZE height spans SCREENSIZE.
        Public Function PointToScreen(pt As Point3d, viewportNumber As Integer) As System.Drawing.Point
            Dim c = VarPoint("VIEWCTR"), s = ScreenSize()
            Dim unitsPerPixel = ViewHeight() / s.Y
            Return New System.Drawing.Point(CInt(Math.Round(s.X / 2 + (pt.X - c.X) / unitsPerPixel)), CInt(Math.Round(s.Y / 2 - (pt.Y - c.Y) / unitsPerPixel)))
        End Function

        ''' Temporary vectors on screen: the stand-in has no screen, so nothing is kept.
        Public Sub DrawVector(from As Point3d, [to] As Point3d, color As Integer, drawHighlighted As Boolean)
        End Sub

        Public Function StartUserInteraction(hwnd As IntPtr) As EditorUserInteraction
            Return New EditorUserInteraction(Nothing)
        End Function
        ''' Hides the modal window while the user works in the drawing; disposing shows it again.
        Public Function StartUserInteraction(modalForm As System.Windows.Forms.Control) As EditorUserInteraction
            Return New EditorUserInteraction(modalForm)
        End Function
    End Class

    Partial Public Class EditorUserInteraction
        Implements IDisposable
        Private ReadOnly mForm As System.Windows.Forms.Control
        Private ReadOnly mWasVisible As Boolean
        Friend Sub New(form As System.Windows.Forms.Control)
            mForm = form
            If form IsNot Nothing Then
                mWasVisible = form.Visible
                form.Visible = False
            End If
        End Sub
        Public Sub [End]()
            If mForm IsNot Nothing AndAlso mWasVisible AndAlso Not mForm.IsDisposed Then mForm.Visible = True
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            [End]()
        End Sub
    End Class

    Partial Public Class PointMonitorEventArgs
        Public ReadOnly Property Context As InputPointContext
        Friend ToolTipText As String = ""
        Friend Sub New(context As InputPointContext)
            Me.Context = context
        End Sub
        ''' The tooltip at the cursor: written to the command line, the stand-in's only screen.
        Public Sub AppendToolTipText(value As String)
            ToolTipText &= value
            If Not String.IsNullOrEmpty(value) Then Console.WriteLine(Answers.Normalize(value))
        End Sub
    End Class

    Partial Public Class InputPointContext
        Private ReadOnly mPicked As FullSubentityPath()
        Public ReadOnly Property RawPoint As Point3d
        Public ReadOnly Property ComputedPoint As Point3d
        Friend Sub New(point As Point3d, picked As FullSubentityPath())
            RawPoint = point
            ComputedPoint = point
            mPicked = picked
        End Sub
        ''' The entities under the cursor, nearest first.
        Public Function GetPickedEntities() As FullSubentityPath()
            Return CType(mPicked.Clone(), FullSubentityPath())
        End Function
    End Class

End Namespace

Namespace Teigha.DatabaseServices

    Public Enum SubentityType
        Null = 0
        Face = 1
        Edge = 2
        Vertex = 3
    End Enum

    Partial Public Structure SubentityId
        Public ReadOnly Property Type As SubentityType
        Public ReadOnly Property IndexPtr As IntPtr
        Public Sub New(type As SubentityType, index As IntPtr)
            Me.Type = type
            IndexPtr = index
        End Sub
    End Structure

    ''' A path to an entity: the block references leading to it (outermost first), then the entity, and a subentity of it.
    Partial Public Structure FullSubentityPath
        Private ReadOnly mIds As ObjectId()
        Public ReadOnly Property SubentId As SubentityId
        Public Sub New(objectIds As ObjectId(), subentId As SubentityId)
            mIds = If(objectIds, New ObjectId() {})
            Me.SubentId = subentId
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return CType(If(mIds, New ObjectId() {}).Clone(), ObjectId())
        End Function
    End Structure

End Namespace

Namespace Teigha.DatabaseServices

    ''' The view's centre and size (what Editor.GetCurrentView/SetCurrentView carry).
    Partial Public Class ViewTableRecord
        Friend m_CenterPoint As Point2d
        Friend m_Height As Double
        Friend m_Width As Double
        Friend m_ViewDirection As New Vector3d(0, 0, 1)
        Friend m_Target As Point3d
        Friend m_CategoryName As String = ""
        Friend m_Layout As Long
        Friend m_IsPaperspaceView As Boolean
        Friend m_LayerState As String = ""
        Friend m_UcsName As Long
        ''' The preview image is not kept in the drawing file.
        Public Property Thumbnail As System.Drawing.Bitmap
        Public Property IsPaperspaceView As Boolean
            Get
                Return m_IsPaperspaceView
            End Get
            Set(value As Boolean)
                m_IsPaperspaceView = value
            End Set
        End Property
        Public Property LayerState As String
            Get
                Return m_LayerState
            End Get
            Set(value As String)
                m_LayerState = If(value, "")
            End Set
        End Property
        ''' True when a named UCS is kept with the view.
        Public ReadOnly Property IsUcsAssociatedToView As Boolean
            Get
                Return m_UcsName <> 0
            End Get
        End Property
        Public Property ViewDirection As Vector3d
            Get
                Return m_ViewDirection
            End Get
            Set(value As Vector3d)
                m_ViewDirection = value
            End Set
        End Property
        Public Property Target As Point3d
            Get
                Return m_Target
            End Get
            Set(value As Point3d)
                m_Target = value
            End Set
        End Property
        Public Property CategoryName As String
            Get
                Return m_CategoryName
            End Get
            Set(value As String)
                m_CategoryName = If(value, "")
            End Set
        End Property
        ''' The layout the view belongs to (Null for model space).
        Public Property Layout As ObjectId
            Get
                Return If(m_Layout = 0 OrElse Db Is Nothing, ObjectId.Null, New ObjectId(Db, m_Layout))
            End Get
            Set(value As ObjectId)
                m_Layout = value.Handle.Value
            End Set
        End Property
        Public Property CenterPoint As Point2d
            Get
                Return m_CenterPoint
            End Get
            Set(value As Point2d)
                m_CenterPoint = value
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
        Public Property Width As Double
            Get
                Return m_Width
            End Get
            Set(value As Double)
                m_Width = value
            End Set
        End Property
    End Class

End Namespace
