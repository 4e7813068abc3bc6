' Stand-in for a browser engine. Mono's System.Windows.Forms.WebBrowser draws on an outside
' engine, and Debian has none that it can use; with MONO_BROWSER_ENGINE=webkit, Mono's
' Mono.WebBrowser.Manager creates Mono.WebKit.WebBrowser from mono-webkit.dll and uses it as a
' Mono.WebBrowser.IWebBrowser. This engine loads about:blank and local HTML files into a DOM kept
' by HtmlAgilityPack (Dom.vb) and shows the document as plain text, each link clickable, with no
' layout, styles, images or scripts.
'
' VB cannot implement IWebBrowser (its CreateNewWindow event has a delegate that returns a
' value, which no VB event can have), so WebBrowser is an empty ContextBoundObject whose
' Engine attribute makes New WebBrowser() give a transparent proxy: each call on it reaches
' Engine.Answer by member name (see Dispatcher in Dom.vb).
<Engine>
Public Class WebBrowser
    Inherits ContextBoundObject
End Class

<AttributeUsage(AttributeTargets.Class)>
Friend Class EngineAttribute
    Inherits ProxyAttribute

    Public Overrides Function CreateInstance(ByVal serverType As Type) As MarshalByRefObject
        Return New Engine().GetTransparentProxy()
    End Function
End Class

Friend Class Engine
    Inherits Dispatcher
    Implements IRemotingTypeInfo

    ''' <summary>
    ''' The WebBrowser control that Load hands over.
    ''' </summary>
    Private host As Control
    ''' <summary>
    ''' The text view placed in the WebBrowser control.
    ''' </summary>
    Private view As RichTextBox
    ''' <summary>
    ''' The shown text is rebuilt from the DOM on a timer tick after the DOM changed.
    ''' </summary>
    Private WithEvents refresher As Timer
    ''' <summary>
    ''' Link ranges in the shown text: start, length and href.
    ''' </summary>
    Private ReadOnly links As New List(Of Tuple(Of Integer, Integer, String))
    Private current As Document
    Private loadStarted As LoadStartedEventHandler
    Private loadCommited As LoadCommitedEventHandler
    Private loadFinished As LoadFinishedEventHandler
    ''' <summary>
    ''' Set by the DOM when it changes.
    ''' </summary>
    Friend Changed As Boolean
    ''' <summary>
    ''' Set by ScrollIntoView.
    ''' </summary>
    Friend ScrollTarget As HtmlNode
    ''' <summary>
    ''' Set while a page that Go asked for waits for Open.
    ''' </summary>
    Private loading As Boolean
    ''' <summary>
    ''' The Navigating arguments of each Go still raising LoadStarted, the innermost last.
    ''' </summary>
    Private ReadOnly navigations As New List(Of WebBrowserNavigatingEventArgs)

    Public Sub New()
        MyBase.New(GetType(WebBrowser))
    End Sub

    ''' <summary>
    ''' The proxy is also the IWebBrowser and its INavigation.
    ''' </summary>
    Public Function CanCastTo(ByVal fromType As Type, ByVal instance As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return fromType Is GetType(IWebBrowser) OrElse fromType Is GetType(INavigation) OrElse fromType.IsAssignableFrom(GetType(WebBrowser))
    End Function

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

    Public Overrides Function Invoke(ByVal message As IMessage) As IMessage
        If TypeOf message Is IConstructionCallMessage Then
            Return EnterpriseServicesHelper.CreateConstructionReturnMessage(message, GetTransparentProxy())
        End If
        Return MyBase.Invoke(message)
    End Function

    Protected Overrides Function Answer(ByVal name As String, ByVal args As Object()) As Object
        Select Case name
            Case "Load"
                ' Called by the WebBrowser control's constructor with its own window handle.
                host = Control.FromHandle(args(0))
                view = New RichTextBox With {.ReadOnly = True, .DetectUrls = False, .BackColor = Color.White, .Dock = DockStyle.Fill}
                AddHandler view.MouseClick, AddressOf ViewClicked
                ' The control's own context menu (the program's Show Html...) shows over the view.
                view.ContextMenuStrip = host.ContextMenuStrip
                host.Controls.Add(view)
                ' Subscribed before the program's handlers, so it sees each Navigating first.
                AddHandler DirectCast(host, System.Windows.Forms.WebBrowser).Navigating, AddressOf HostNavigating
                refresher = New Timer With {.Interval = 250, .Enabled = True}
                Return True
            Case "Shutdown"
                refresher.Dispose()
            Case "Resize", "FocusOut", "Activate", "Deactivate"
                ' The view is docked in the control, so it follows its size, visibility and focus.
            Case "get_Document"
                Return If(current Is Nothing, Nothing, current.GetTransparentProxy())
            Case "get_Navigation"
                Return GetTransparentProxy()
            Case "Go"
                If args.Length <> 1 OrElse TypeOf args(0) IsNot String Then Return MyBase.Answer(name, args)
                Go(args(0))
            Case "Reload"
                ' Mono's WebBrowser reloads whenever the control's Enabled changes (its Refresh);
                ' the stand-in redraws the view and keeps the DOM that the program has built, or
                ' the page still loading.
                Changed = True
                KeepDocument()
            Case "add_LoadStarted"
                loadStarted = [Delegate].Combine(loadStarted, args(0))
            Case "add_LoadCommited"
                loadCommited = [Delegate].Combine(loadCommited, args(0))
            Case "add_LoadFinished"
                loadFinished = [Delegate].Combine(loadFinished, args(0))
            Case "add_MouseClick", "add_Focus", "add_CreateNewWindow", "add_Alert", "remove_Alert", "add_ProgressChanged", "add_StatusChanged", "add_SecurityChanged", "add_ContextMenuShown"
                ' Mono's WebBrowser subscribes to these; the stand-in never raises them.
            Case Else
                Return MyBase.Answer(name, args)
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' LoadStarted (Mono raises Navigating from it) comes at once; the load itself, with
    ''' LoadCommited and LoadFinished, comes after Go has returned, on the UI thread. A
    ''' navigation that Navigating cancels, a URL that only adds a #fragment to the current
    ''' document, and any URL that is neither about:blank nor a local file (http and https: there
    ''' is no network), loads nothing.
    ''' </summary>
    Private Sub Go(ByVal url As String)
        Dim address As String = url
        If Not Regex.IsMatch(url, "^[A-Za-z][A-Za-z0-9+.-]+:") Then
            address = New Uri(Path.GetFullPath(url.Replace("\"c, "/"c))).AbsoluteUri
        End If
        Dim depth As Integer = navigations.Count
        If loadStarted IsNot Nothing Then loadStarted(GetTransparentProxy(), New LoadStartedEventArgs(address, ""))
        Dim canceled As Boolean = navigations.Count > depth AndAlso navigations(depth).Cancel
        navigations.RemoveRange(depth, navigations.Count - depth)
        Dim sameDocument As Boolean = current IsNot Nothing AndAlso address.Contains("#") AndAlso
            address.Split("#"c)(0) = current.Url.Split("#"c)(0)
        If canceled OrElse sameDocument OrElse Not (address = "about:blank" OrElse address.StartsWith("file:")) Then
            KeepDocument()
            Return
        End If
        loading = True
        ' The document that Navigating kept goes until the new page has loaded.
        GetType(WebBrowserBase).GetField("documentReady", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(host, False)
        GetType(System.Windows.Forms.WebBrowser).GetField("document", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(host, Nothing)
        host.BeginInvoke(New MethodInvoker(Sub() Open(address)))
    End Sub

    ''' <summary>
    ''' Mono's WebBrowser drops its document on LoadStarted and on Refresh, and takes it back only
    ''' on LoadFinished; when nothing is loading, it is told that the current one stays. While a
    ''' page is loading, the old document must not come back, or the program builds on it.
    ''' </summary>
    Private Sub KeepDocument()
        If loading Then Return
        GetType(WebBrowserBase).GetField("documentReady", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(host, True)
    End Sub

    ''' <summary>
    ''' Mono drops the document before Navigating; a browser keeps it until the new page loads,
    ''' so the program's handlers can still change it.
    ''' </summary>
    Private Sub HostNavigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
        navigations.Add(e)
        KeepDocument()
    End Sub

    Private Sub Open(ByVal address As String)
        loading = False
        Dim page As New HtmlAgilityPack.HtmlDocument()
        If address = "about:blank" Then
            page.LoadHtml("<html><head></head><body></body></html>")
        Else
            page.Load(New Uri(address).LocalPath)
        End If
        current = New Document(Me, page, address)
        ScrollTarget = Nothing
        Changed = True
        If loadCommited IsNot Nothing Then loadCommited(GetTransparentProxy(), New LoadCommitedEventArgs(address))
        If loadFinished IsNot Nothing Then loadFinished(GetTransparentProxy(), New LoadFinishedEventArgs(address))
    End Sub

    ''' <summary>
    ''' A click on a link navigates through Go, so the control raises Navigating for it.
    ''' </summary>
    Private Sub ViewClicked(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim index As Integer = view.GetCharIndexFromPosition(e.Location)
        For Each link As Tuple(Of Integer, Integer, String) In links
            If index >= link.Item1 AndAlso index < link.Item1 + link.Item2 Then
                Dim target As Uri = Nothing
                If Uri.TryCreate(New Uri(current.Url), link.Item3, target) Then Go(target.AbsoluteUri)
                Return
            End If
        Next
    End Sub

    Private Sub refresher_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles refresher.Tick
        If Not Changed OrElse current Is Nothing Then Return
        Changed = False
        Dim text As New StringBuilder()
        Dim scrollAt As Integer = 0
        links.Clear()
        Write(current.Html, text, scrollAt)
        view.Text = text.ToString()
        For Each link As Tuple(Of Integer, Integer, String) In links
            view.Select(link.Item1, link.Item2)
            view.SelectionColor = Color.Blue
        Next
        view.Select(scrollAt, 0)
        view.ScrollToCaret()
    End Sub

    Private Shared ReadOnly hidden As String() = {"head", "title", "script", "style"}
    Private Shared ReadOnly blocks As String() = {"p", "div", "hr", "h1", "h2", "h3", "h4", "h5", "h6", "ul", "ol", "li", "table", "tr", "pre", "blockquote", "center", "dl", "dt", "dd"}

    ''' <summary>
    ''' Appends the node's text: whitespace collapsed, block elements on lines of their own, a
    ''' line break for br. Elements hidden with display:none (the report's tooltip data) are left out.
    ''' </summary>
    Private Sub Write(ByVal node As HtmlNode, ByVal text As StringBuilder, ByRef scrollAt As Integer)
        If node Is ScrollTarget Then scrollAt = text.Length
        If node.NodeType = HtmlNodeType.Text Then
            Dim words As String = Regex.Replace(HtmlEntity.DeEntitize(node.InnerText), "\s+", " ")
            If text.Length = 0 OrElse text(text.Length - 1) = vbLf Then words = words.TrimStart()
            text.Append(words)
        ElseIf node.NodeType = HtmlNodeType.Element OrElse node.NodeType = HtmlNodeType.Document Then
            If hidden.Contains(node.Name) OrElse node.GetAttributeValue("style", "").Replace(" ", "").ToLower().Contains("display:none") Then Return
            Dim block As Boolean = blocks.Contains(node.Name)
            If node.Name = "br" Then text.Append(vbLf)
            If block Then EndLine(text)
            Dim start As Integer = text.Length
            For Each child As HtmlNode In node.ChildNodes
                Write(child, text, scrollAt)
            Next
            If node.Name = "a" AndAlso node.Attributes("href") IsNot Nothing Then links.Add(Tuple.Create(start, text.Length - start, node.GetAttributeValue("href", "")))
            If block Then EndLine(text)
            If node.Name = "p" OrElse node.Name = "hr" Then text.Append(vbLf)
        End If
    End Sub

    Private Shared Sub EndLine(ByVal text As StringBuilder)
        If text.Length > 0 AndAlso text(text.Length - 1) <> vbLf Then text.Append(vbLf)
    End Sub
End Class
