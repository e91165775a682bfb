' Stand-in browser engine for running this project under Mono.
' Mono's WinForms WebBrowser loads the assembly "mono-webkit" and creates Mono.WebKit.WebBrowser
' when MONO_BROWSER_ENGINE=webkit. This engine renders nothing: it fetches each page with
' HttpWebRequest, parses it with HtmlAgilityPack (Dom.vb) and raises the load events that make
' WinForms' Navigate, DocumentCompleted, IsBusy, Url and Document work.
' ZENBENO_HOSTS ("host=base address" pairs separated by spaces or commas, "*" for any host) sends
' the requests for a host to a local stand-in site; the Host header, Url and the events keep the
' original address.
Option Strict Off
Option Infer On

Imports System.IO
Imports System.Reflection
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Runtime.Remoting.Services
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.WebBrowser.DOM
Imports MWB = Mono.WebBrowser

Namespace Mono.WebKit

    ' Mono.WebBrowser's Manager creates this type by name and casts it to IWebBrowser. A VB class
    ' cannot implement IWebBrowser (its CreateNewWindow event has a handler type that returns a
    ' value, which VB events cannot have), so this ContextBoundObject is created as a remoting
    ' proxy (EngineProxyAttribute) that passes the IWebBrowser calls on to an Engine.
    <EngineProxy>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class EngineProxyAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            Return DirectCast(New EngineProxy(serverType).GetTransparentProxy(), MarshalByRefObject)
        End Function
    End Class

    ' Calls an Engine member of the same name and parameter types; IWebBrowser members that the
    ' Engine lacks are no-ops that give Nothing, False or 0.
    Friend Class EngineProxy
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Private ReadOnly engine As New Engine()

        Friend Sub New(serverType As Type)
            MyBase.New(serverType)
        End Sub

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            Dim c = DirectCast(msg, IMethodCallMessage)
            If TypeOf msg Is IConstructionCallMessage Then Return EnterpriseServicesHelper.CreateConstructionReturnMessage(msg, GetTransparentProxy())
            Dim m = DirectCast(c.MethodBase, MethodInfo)
            Dim target = GetType(Engine).GetMethod(m.Name, m.GetParameters().Select(Function(p) p.ParameterType).ToArray())
            Dim result As Object = Nothing
            If target IsNot Nothing Then
                Try
                    result = target.Invoke(engine, c.Args)
                Catch ex As TargetInvocationException
                    Return New ReturnMessage(ex.InnerException, c)
                End Try
            ElseIf m.ReturnType.IsValueType AndAlso m.ReturnType IsNot GetType(Void) Then
                result = Activator.CreateInstance(m.ReturnType)
            End If
            Return New ReturnMessage(result, Nothing, 0, c.LogicalCallContext, c)
        End Function

        Public Function CanCastTo(fromType As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return fromType Is GetType(MWB.IWebBrowser) OrElse fromType.IsAssignableFrom(GetType(WebBrowser))
        End Function

        Public Property TypeName As String = GetType(WebBrowser).FullName Implements IRemotingTypeInfo.TypeName
    End Class

    ' The engine behind the proxy: members named as in IWebBrowser, and the INavigation.
    Public Class Engine
        Implements INavigation

        Private Const UserAgent As String = "Mozilla/5.0 (Windows NT 10.0; WOW64; Trident/7.0; rv:11.0) like Gecko"
        Friend ReadOnly Cookies As New CookieContainer()
        Private ui As SynchronizationContext
        Private page As Document
        Private loadId As Integer

        ' WinForms subscribes to the engine's events only when Load returns True. The load events
        ' are posted back to the thread that created the control (or else the one that navigates).
        Public Function Load(handle As IntPtr, width As Integer, height As Integer) As Boolean
            ui = SynchronizationContext.Current
            ' The control's finalizer would call Shutdown through the remoting proxy while Mono
            ' shuts down, which fails and ends the process with an error: it is left to Dispose.
            Dim control = System.Windows.Forms.Control.FromHandle(handle)
            If control IsNot Nothing Then GC.SuppressFinalize(control)
            Return True
        End Function

        Public Sub Go(url As String) Implements INavigation.Go
            Dim target As Uri
            Try
                Dim s = If(url, "").Trim()
                If s = "" Then s = "about:blank"
                If Not s.Contains(":") Then s = "http://" & s
                target = New Uri(s)
            Catch ex As System.Exception
                Start(New Uri("about:blank"), Nothing, ErrorPage(url, ex))
                Return
            End Try
            Start(target, Nothing, Nothing)
        End Sub

        Public Sub Go(url As String, flags As LoadFlags) Implements INavigation.Go
            Go(url)
        End Sub

        ' LoadStarted is raised at once (WinForms then drops its cached HtmlDocument); the page is
        ' fetched on a pool thread and LoadCommited/LoadFinished come later on the UI thread, so a
        ' DocumentCompleted handler that navigates does not recurse. Only the latest load finishes.
        ' post is the URL-encoded body of a POST; html, when given, is shown instead of fetching.
        Friend Sub Start(target As Uri, post As String, html As String)
            Dim id = Interlocked.Increment(loadId)
            If ui Is Nothing Then ui = If(SynchronizationContext.Current, New SynchronizationContext())
            RaiseEvent LoadStarted(Me, New MWB.LoadStartedEventArgs(target.AbsoluteUri, ""))
            ThreadPool.QueueUserWorkItem(
                Sub(state)
                    Dim final = target
                    Dim doc As Document
                    Try
                        If html Is Nothing Then html = Fetch(final, post)
                        doc = New Document(Me, final, html)
                    Catch ex As System.Exception
                        doc = New Document(Me, final, ErrorPage(final.AbsoluteUri, ex))
                    End Try
                    ui.Post(Sub(s) Finish(id, doc), Nothing)
                End Sub)
        End Sub

        ' Mono's BeginInvoke path swallows exceptions thrown by event handlers, so they are
        ' written to the console here.
        Private Sub Finish(id As Integer, doc As Document)
            If id <> loadId Then Return
            page = doc
            Try
                RaiseEvent LoadCommited(Me, New MWB.LoadCommitedEventArgs(doc.Url))
            Catch ex As System.Exception
                Console.Error.WriteLine("mono-webkit: Navigated handler failed for " & doc.Url & ": " & ex.ToString())
            End Try
            If id <> loadId Then Return
            Try
                RaiseEvent LoadFinished(Me, New MWB.LoadFinishedEventArgs(doc.Url))
            Catch ex As System.Exception
                Console.Error.WriteLine("mono-webkit: DocumentCompleted handler failed for " & doc.Url & ": " & ex.ToString())
            End Try
        End Sub

        ' Fetches target (updated to the final address after redirects) and returns its text.
        ' Redirects are followed here so that they go through the host mapping too.
        Private Function Fetch(ByRef target As Uri, post As String) As String
            If target.Scheme = "about" Then Return ""
            If target.IsFile Then Return File.ReadAllText(target.LocalPath)
            For hop = 1 To 20
                Dim mapped = MapUri(target)
                Dim req = DirectCast(WebRequest.Create(mapped), HttpWebRequest)
                If mapped IsNot target Then req.Host = target.Authority
                req.AllowAutoRedirect = False
                req.UserAgent = UserAgent
                req.Accept = "text/html, application/xhtml+xml, */*"
                req.Headers("Accept-Language") = "fr-FR,fr;q=0.9"
                req.AutomaticDecompression = DecompressionMethods.GZip Or DecompressionMethods.Deflate
                req.Timeout = 60000
                Dim cookie = Cookies.GetCookieHeader(target)
                If cookie <> "" Then req.Headers("Cookie") = cookie
                If post IsNot Nothing Then
                    Dim body = Encoding.ASCII.GetBytes(post)
                    req.Method = "POST"
                    req.ContentType = "application/x-www-form-urlencoded"
                    req.ContentLength = body.Length
                    Using s = req.GetRequestStream()
                        s.Write(body, 0, body.Length)
                    End Using
                End If
                Dim resp As HttpWebResponse
                Try
                    resp = DirectCast(req.GetResponse(), HttpWebResponse)
                Catch ex As WebException When ex.Response IsNot Nothing
                    resp = DirectCast(ex.Response, HttpWebResponse)
                End Try
                Using resp
                    Dim setCookie = resp.Headers("Set-Cookie")
                    If Not String.IsNullOrEmpty(setCookie) Then
                        Try
                            Cookies.SetCookies(target, setCookie)
                        Catch ex As CookieException
                        End Try
                    End If
                    Dim code = CInt(resp.StatusCode)
                    Dim location = resp.Headers("Location")
                    If code >= 300 AndAlso code < 400 AndAlso Not String.IsNullOrEmpty(location) Then
                        target = New Uri(target, location)
                        If code <> 307 AndAlso code <> 308 Then post = Nothing
                        Continue For
                    End If
                    Return ReadText(resp)
                End Using
            Next
            Throw New WebException("Trop de redirections")
        End Function

        Private Shared Function ReadText(resp As HttpWebResponse) As String
            Dim bytes As Byte()
            Using s = resp.GetResponseStream(), m As New MemoryStream()
                s.CopyTo(m)
                bytes = m.ToArray()
            End Using
            Dim cs = Regex.Match(If(resp.ContentType, ""), "charset\s*=\s*[""']?([\w.:-]+)", RegexOptions.IgnoreCase)
            If Not cs.Success Then
                Dim head = Encoding.ASCII.GetString(bytes, 0, Math.Min(bytes.Length, 4096))
                cs = Regex.Match(head, "<meta[^>]+charset\s*=\s*[""']?([\w.:-]+)", RegexOptions.IgnoreCase)
            End If
            Dim enc As Encoding = Encoding.UTF8
            If cs.Success Then
                Try
                    enc = Encoding.GetEncoding(cs.Groups(1).Value)
                Catch ex As ArgumentException
                End Try
            End If
            Return enc.GetString(bytes)
        End Function

        ' Applies ZENBENO_HOSTS: the request for a mapped host goes to base address + path and query.
        Private Shared Function MapUri(u As Uri) As Uri
            Dim map = Environment.GetEnvironmentVariable("ZENBENO_HOSTS")
            If String.IsNullOrEmpty(map) Then Return u
            Dim fallback As String = Nothing
            For Each pair In map.Split({" "c, ","c, ";"c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim eq = pair.IndexOf("="c)
                If eq <= 0 Then Continue For
                Dim host = pair.Substring(0, eq).Trim().ToLowerInvariant()
                Dim base = pair.Substring(eq + 1).Trim().TrimEnd("/"c)
                If host = u.Host.ToLowerInvariant() Then Return New Uri(base & u.PathAndQuery)
                If host = "*" Then fallback = base
            Next
            If fallback IsNot Nothing Then Return New Uri(fallback & u.PathAndQuery)
            Return u
        End Function

        Private Shared Function ErrorPage(url As String, ex As System.Exception) As String
            Return "<html><head><title>Navigation impossible</title></head><body><h1>Navigation impossible</h1><p>" &
                WebUtility.HtmlEncode(url) & "</p><p>" & WebUtility.HtmlEncode(ex.Message) & "</p></body></html>"
        End Function

        Public ReadOnly Property Document As IDocument
            Get
                Return page
            End Get
        End Property

        Public ReadOnly Property Navigation As INavigation
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Initialized As Boolean
            Get
                Return True
            End Get
        End Property

        ' The control is disposed: a load still under way is dropped.
        Public Sub Shutdown()
            Interlocked.Increment(loadId)
        End Sub

        Public Sub Reload() Implements INavigation.Reload
            If page IsNot Nothing Then Go(page.Url)
        End Sub

        Public Sub Reload(option1 As MWB.ReloadOption) Implements INavigation.Reload
            Reload()
        End Sub

        Public Sub Home() Implements INavigation.Home
            Go("about:blank")
        End Sub

        ' No history: the members below are no-ops.
        Public Function Back() As Boolean Implements INavigation.Back
            Return False
        End Function

        Public Function Forward() As Boolean Implements INavigation.Forward
            Return False
        End Function

        Public Sub [Stop]() Implements INavigation.Stop
        End Sub

        Public Sub Go(index As Integer) Implements INavigation.Go
        End Sub

        Public Sub Go(index As Integer, relative As Boolean) Implements INavigation.Go
        End Sub

        Public ReadOnly Property CanGoBack As Boolean Implements INavigation.CanGoBack
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean Implements INavigation.CanGoForward
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property HistoryCount As Integer Implements INavigation.HistoryCount
            Get
                Return 0
            End Get
        End Property

        Public Event LoadStarted As MWB.LoadStartedEventHandler
        Public Event LoadCommited As MWB.LoadCommitedEventHandler
        Public Event LoadFinished As MWB.LoadFinishedEventHandler
    End Class

End Namespace
