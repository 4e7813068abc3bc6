' Stand-in for a browser engine's DOM (part of the stand-in engine in WebBrowser.vb). Mono's
' HtmlDocument and HtmlElement call IDocument and IElement objects; here each is a transparent
' proxy of a Document or Element, which keeps the page in HtmlAgilityPack nodes, and
' HtmlAgilityPack parses and writes the HTML. Every change tells the engine, which then shows
' the new text.

''' <summary>
''' Base of the engine and the DOM objects: a RealProxy hands each call on its transparent proxy
''' to Answer with the member's name (get_X and set_X for properties, add_X and remove_X for
''' events). A member that nothing calls throws NotSupportedException.
''' </summary>
Friend MustInherit Class Dispatcher
    Inherits RealProxy

    Protected Sub New(ByVal type As Type)
        MyBase.New(type)
    End Sub

    Public Overrides Function Invoke(ByVal message As IMessage) As IMessage
        Dim [call] As IMethodCallMessage = message
        Return New ReturnMessage(Answer([call].MethodName, [call].Args), Nothing, 0, [call].LogicalCallContext, [call])
    End Function

    Protected Overridable Function Answer(ByVal name As String, ByVal args As Object()) As Object
        Throw New NotSupportedException(name)
    End Function
End Class

Friend MustInherit Class Node
    Inherits Dispatcher

    Friend ReadOnly Browser As Engine
    Friend ReadOnly Html As HtmlNode

    Protected Sub New(ByVal type As Type, ByVal browser As Engine, ByVal html As HtmlNode)
        MyBase.New(type)
        Me.Browser = browser
        Me.Html = html
    End Sub

    ''' <summary>
    ''' Mono compares and hashes HtmlDocument and HtmlElement objects through Equals and GetHashCode.
    ''' </summary>
    Protected Overrides Function Answer(ByVal name As String, ByVal args As Object()) As Object
        Select Case name
            Case "Equals"
                Dim other As Node = TryCast(RemotingServices.GetRealProxy(args(0)), Node)
                Return other IsNot Nothing AndAlso other.Html Is Html
            Case "GetHashCode"
                Return Html.GetHashCode()
        End Select
        Return MyBase.Answer(name, args)
    End Function

    ''' <summary>
    ''' Text set as text, not markup: IE writes a line break in it as a br element.
    ''' </summary>
    Protected Shared Function Encode(ByVal text As String) As String
        Dim markup As String = text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        Return markup.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, "<br>")
    End Function
End Class

Friend Class Document
    Inherits Node

    Friend ReadOnly Url As String

    ''' <summary>
    ''' A page without a body gets an empty one, as a browser gives it.
    ''' </summary>
    Friend Sub New(ByVal browser As Engine, ByVal page As HtmlAgilityPack.HtmlDocument, ByVal url As String)
        MyBase.New(GetType(IDocument), browser, page.DocumentNode)
        Me.Url = url
        If Html.SelectSingleNode("//body") Is Nothing Then
            Dim root As HtmlNode = If(Html.SelectSingleNode("/html"), Html)
            root.AppendChild(page.CreateElement("body"))
        End If
    End Sub

    Protected Overrides Function Answer(ByVal name As String, ByVal args As Object()) As Object
        Select Case name
            Case "get_Body"
                Return New Element(Browser, Html.SelectSingleNode("//body")).GetTransparentProxy()
            Case "get_Title"
                Dim title As HtmlNode = Html.SelectSingleNode("//title")
                Return If(title Is Nothing, "", HtmlEntity.DeEntitize(title.InnerText))
            Case "set_Title"
                Dim title As HtmlNode = Html.SelectSingleNode("//title")
                If title Is Nothing Then
                    Dim head As HtmlNode = Html.SelectSingleNode("//head")
                    If head Is Nothing Then head = Html.SelectSingleNode("//body").ParentNode.PrependChild(Html.OwnerDocument.CreateElement("head"))
                    title = head.AppendChild(Html.OwnerDocument.CreateElement("title"))
                End If
                title.InnerHtml = Encode(args(0))
                Return Nothing
            Case "CreateElement"
                Return New Element(Browser, Html.OwnerDocument.CreateElement(args(0))).GetTransparentProxy()
            Case "GetElementById"
                Dim found As HtmlNode = Html.Descendants().FirstOrDefault(Function(descendant) descendant.Id = args(0))
                Return If(found Is Nothing, Nothing, New Element(Browser, found).GetTransparentProxy())
        End Select
        Return MyBase.Answer(name, args)
    End Function
End Class

Friend Class Element
    Inherits Node

    Friend Sub New(ByVal browser As Engine, ByVal html As HtmlNode)
        MyBase.New(GetType(IElement), browser, html)
    End Sub

    Protected Overrides Function Answer(ByVal name As String, ByVal args As Object()) As Object
        Select Case name
            Case "get_InnerHTML"
                Return Html.InnerHtml
            Case "get_OuterHTML"
                Return Html.OuterHtml
            Case "GetAttribute"
                ' A missing attribute reads as "", as in HtmlElement.GetAttribute.
                Dim attribute As HtmlAttribute = Html.Attributes(args(0))
                Return If(attribute Is Nothing, "", attribute.DeEntitizeValue)
            Case "set_InnerHTML"
                Html.InnerHtml = args(0)
            Case "set_OuterHTML"
                ' The parsed markup takes the element's place in its parent.
                Dim fragment As New HtmlAgilityPack.HtmlDocument()
                fragment.LoadHtml(args(0))
                For Each child As HtmlNode In fragment.DocumentNode.ChildNodes.ToList()
                    Html.ParentNode.InsertBefore(child, Html)
                Next
                Html.Remove()
            Case "set_InnerText"
                Html.InnerHtml = Encode(args(0))
            Case "set_Style"
                Html.SetAttributeValue("style", args(0))
            Case "SetAttribute"
                Html.SetAttributeValue(args(0), args(1))
            Case "AppendChild"
                Html.AppendChild(DirectCast(RemotingServices.GetRealProxy(args(0)), Element).Html)
                Browser.Changed = True
                Return args(0)
            Case "ScrollIntoView"
                ' The shown text is scrolled to the element when it is next shown.
                Browser.ScrollTarget = Html
            Case Else
                Return MyBase.Answer(name, args)
        End Select
        Browser.Changed = True
        Return Nothing
    End Function
End Class
