' A plain stand-in browser engine for Mono's System.Windows.Forms.WebBrowser, which has no engine on this machine
' (see README). With MONO_BROWSER_ENGINE=webkit, Mono's Mono.WebBrowser.Manager makes Mono.WebKit.WebBrowser from
' the assembly "mono-webkit" in the application's folder and takes it as its Mono.WebBrowser.IWebBrowser. The engine
' keeps the page's text: Render and navigation to a file or URI read it, then it raises LoadStarted, LoadCommited and
' LoadFinished, so WinForms marks the page loaded. The root element's OuterHTML is the text (WebBrowser.DocumentText),
' the body's InnerText its plain text. It draws nothing, and the members that these jobs don't reach do nothing.
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Runtime.Remoting.Services
Imports System.Text.RegularExpressions
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit

    ''' The type that the Manager makes by name. One of IWebBrowser's events has a handler that returns a value, which
    ''' Visual Basic can't declare, so no Visual Basic class implements IWebBrowser: making this type hands back a
    ''' Facade that is the IWebBrowser of an Engine.
    <MakesEngine>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Friend NotInheritable Class MakesEngineAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            Return New Facade(GetType(IWebBrowser), New Engine(), serverType).GetTransparentProxy()
        End Function
    End Class

    ''' Stands as an interface of Mono.WebBrowser for a plain object: a call goes to the object's public member of the
    ''' same name and parameters; a member that the object lacks (these jobs don't reach it) does nothing and gives back
    ''' its type's default.
    Friend Class Facade
        Inherits RealProxy
        Implements IRemotingTypeInfo
        Private ReadOnly mServes As Type, mTarget As Object

        Friend Sub New(serves As Type, target As Object, Optional madeAs As Type = Nothing)
            MyBase.New(If(madeAs, serves))
            mServes = serves
            mTarget = target
        End Sub

        Public Shared Function [For](Of T)(target As Object) As T
            Return DirectCast(New Facade(GetType(T), target).GetTransparentProxy(), T)
        End Function

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

        Public Function CanCastTo(type As Type, proxy As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return type.IsAssignableFrom(mServes) OrElse type.IsAssignableFrom(GetProxiedType())
        End Function

        Public Overrides Function Invoke(message As IMessage) As IMessage
            ' Making the WebBrowser ends with its constructor: the facade is what was made.
            If TypeOf message Is IConstructionCallMessage Then Return EnterpriseServicesHelper.CreateConstructionReturnMessage(message, GetTransparentProxy())
            Dim request = DirectCast(message, IMethodCallMessage)
            Dim method = TryCast(request.MethodBase, MethodInfo)
            Dim result As Object = Nothing
            If method IsNot Nothing Then
                Dim served = mTarget.GetType().GetMethod(method.Name, method.GetParameters().Select(Function(p) p.ParameterType).ToArray())
                If served IsNot Nothing Then
                    Try
                        result = served.Invoke(mTarget, request.Args)
                    Catch ex As TargetInvocationException
                        Return New ReturnMessage(ex.InnerException, request)
                    End Try
                ElseIf method.ReturnType.IsValueType AndAlso method.ReturnType IsNot GetType(Void) Then
                    result = Activator.CreateInstance(method.ReturnType)
                End If
            End If
            Return New ReturnMessage(result, Nothing, 0, request.LogicalCallContext, request)
        End Function
    End Class

    ''' The engine (IWebBrowser and INavigation): the page, and the loads that show it.
    Friend Class Engine
        Private ReadOnly mPage As New Page(Me)
        Public ReadOnly Property Document As IDocument = Facade.For(Of IDocument)(mPage)
        Public ReadOnly Property Navigation As INavigation = Facade.For(Of INavigation)(Me)
        Public ReadOnly Property Initialized As Boolean = True
        Public Event LoadStarted As LoadStartedEventHandler
        Public Event LoadCommited As LoadCommitedEventHandler
        Public Event LoadFinished As LoadFinishedEventHandler

        ''' Nothing is drawn in the window that WinForms hands over.
        Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
            Return True
        End Function

        ''' Shows html as the page at uri: the load starts (a handler may cancel it), the page is kept, the load ends.
        Friend Sub Show(html As String, uri As String)
            Dim start As New LoadStartedEventArgs(uri, "")
            RaiseEvent LoadStarted(Me, start)
            If start.Cancel Then Return
            mPage.Text = html
            mPage.Url = uri
            RaiseEvent LoadCommited(Me, New LoadCommitedEventArgs(uri))
            RaiseEvent LoadFinished(Me, New LoadFinishedEventArgs(uri))
        End Sub

        Public Sub Render(html As String)
            Show(html, "about:blank")
        End Sub

        Public Sub Render(html As String, uri As String, contentType As String)
            Show(html, uri)
        End Sub

        Public Sub Render(data As Byte())
            Using reader As New IO.StreamReader(New IO.MemoryStream(data), True)
                Show(reader.ReadToEnd(), "about:blank")
            End Using
        End Sub

        ''' Navigation reads the text of a file (a path or a file: URI) or of another URI; what can't be read gives,
        ''' as in a browser, a page that says why.
        Public Sub Go(url As String)
            If url = "about:blank" Then
                Show("", url)
                Return
            End If
            Dim address As Uri = Nothing
            If Not Uri.TryCreate(url, UriKind.Absolute, address) Then address = New Uri(IO.Path.GetFullPath(url))
            Dim html As String
            Try
                If address.IsFile Then
                    html = IO.File.ReadAllText(address.LocalPath)
                Else
                    Using client As New Net.WebClient()
                        html = client.DownloadString(address)
                    End Using
                End If
            Catch ex As System.Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is Net.WebException OrElse TypeOf ex Is UnauthorizedAccessException
                html = "<html><body>" & Net.WebUtility.HtmlEncode(ex.Message) & "</body></html>"
            End Try
            Show(html, address.AbsoluteUri)
        End Sub

        Public Sub Go(url As String, flags As LoadFlags)
            Go(url)
        End Sub

        ''' A reload (WebBrowser.Refresh) shows the kept page again.
        Public Sub Reload(option1 As ReloadOption)
            Show(mPage.Text, mPage.Url)
        End Sub
    End Class

    ''' The page (IDocument): its text and address; its root element stands for the whole text, its body for the
    ''' part from <body> to </body>.
    Friend Class Page
        Friend ReadOnly Engine As Engine
        Friend Text As String = ""
        Public Property Url As String = "about:blank"
        Public ReadOnly Property DocumentElement As IElement
        Public ReadOnly Property Body As IElement

        Friend Sub New(engine As Engine)
            Me.Engine = engine
            DocumentElement = Facade.For(Of IElement)(New Element(Me, "html"))
            Body = Facade.For(Of IElement)(New Element(Me, "body"))
        End Sub
    End Class

    ''' An element of the page (IElement), read from its text: the root ("html") or the body.
    Friend Class Element
        Private ReadOnly mPage As Page
        Public ReadOnly Property TagName As String

        Friend Sub New(page As Page, tagName As String)
            mPage = page
            Me.TagName = tagName
        End Sub

        ''' The root's markup is the page's text, and setting it shows a new text (WebBrowser.DocumentText); the
        ''' body's is the text from <body> to </body>, or all of it where there is no body.
        Public Property OuterHTML As String
            Get
                Dim body = Regex.Match(mPage.Text, "<body\b.*?(</body\s*>|$)", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                Return If(TagName = "body" AndAlso body.Success, body.Value, mPage.Text)
            End Get
            Set(value As String)
                If TagName = "html" Then mPage.Engine.Show(value, mPage.Url)
            End Set
        End Property

        ''' The text as a browser shows it: a line for each row, paragraph or break, a tab between the cells of a row;
        ''' head, title, script and style not at all.
        Public ReadOnly Property InnerText As String
            Get
                Dim text = Regex.Replace(OuterHTML, "\s+", " ")
                text = Regex.Replace(text, "<(head|title|script|style)\b.*?</\1\s*>", "", RegexOptions.IgnoreCase)
                text = Regex.Replace(text, "</t[dh]\s*>", vbTab, RegexOptions.IgnoreCase)
                text = Regex.Replace(text, "<br\b[^>]*>|</(tr|p|div|h\d|li|table|caption)\s*>", vbLf, RegexOptions.IgnoreCase)
                text = Net.WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", "")).Replace(ChrW(160), " "c)
                Return String.Join(vbCrLf, text.Split(vbLf(0)).Select(Function(line) line.Trim(" "c, vbTab(0))).Where(Function(line) line <> ""))
            End Get
        End Property
    End Class

End Namespace
