' Stand-in browser engine for running this project under Mono: the DOM side.
' Document, Element and ElementList answer, from an HtmlAgilityPack tree, the calls that WinForms'
' HtmlDocument, HtmlElement and HtmlElementCollection make. Attribute names are taken IE style
' ("classname", "tagname"), href comes back absolute and a missing attribute gives "".
' Element.InvokeMember reaches the engine as Owner.InvokeScript("eval ('submit()');"), so each
' element's Owner is a copy of its document that remembers the element; "submit" posts the
' element's form and "click" follows a link or submits through a submit button.
Option Strict Off
Option Infer On

Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack
Imports Mono.WebBrowser.DOM

Namespace Mono.WebKit

    ' The INode members shared by documents and elements; events and tree editing are not used.
    Public MustInherit Class Node
        Implements INode

        Protected MustOverride ReadOnly Property Identity As Object

        Public Overrides Function Equals(obj As Object) As Boolean Implements INode.Equals
            Dim other = TryCast(obj, Node)
            Return other IsNot Nothing AndAlso other.Identity Is Identity
        End Function

        Public Overrides Function GetHashCode() As Integer Implements INode.GetHashCode
            Return Identity.GetHashCode()
        End Function

        Public MustOverride ReadOnly Property Owner As IDocument Implements INode.Owner
        Public MustOverride ReadOnly Property LocalName As String Implements INode.LocalName
        Public MustOverride ReadOnly Property Type As NodeType Implements INode.Type
        Public MustOverride ReadOnly Property ChildNodes As INodeList Implements INode.ChildNodes

        Public Overridable ReadOnly Property Parent As INode Implements INode.Parent
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property FirstChild As INode Implements INode.FirstChild
            Get
                Return If(ChildNodes.Count > 0, ChildNodes(0), Nothing)
            End Get
        End Property

        Public Overridable ReadOnly Property LastChild As INode Implements INode.LastChild
            Get
                Return If(ChildNodes.Count > 0, ChildNodes(ChildNodes.Count - 1), Nothing)
            End Get
        End Property

        Public Overridable ReadOnly Property [Next] As INode Implements INode.Next
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property Previous As INode Implements INode.Previous
            Get
                Return Nothing
            End Get
        End Property

        Public Property Value As String = "" Implements INode.Value

        Public ReadOnly Property Attributes As IAttributeCollection Implements INode.Attributes
            Get
                ' A DOM node gives its attribute list here; this stub always returns Nothing, so
                ' attributes are read only through GetAttribute and HasAttribute.
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property AccessibleObject As IntPtr Implements INode.AccessibleObject
            Get
                Return IntPtr.Zero
            End Get
        End Property

        ''' <summary>
        ''' These four tree edits throw NotSupportedException, where a DOM would insert, replace,
        ''' remove or append the node; only Element's own AppendChild overload changes the tree.
        ''' </summary>
        Public Function InsertBefore(newChild As INode, refChild As INode) As INode Implements INode.InsertBefore
            Throw New NotSupportedException()
        End Function

        Public Function ReplaceChild(newChild As INode, oldChild As INode) As INode Implements INode.ReplaceChild
            Throw New NotSupportedException()
        End Function

        Public Function RemoveChild(child As INode) As INode Implements INode.RemoveChild
            Throw New NotSupportedException()
        End Function

        Public Function AppendChild(child As INode) As INode Implements INode.AppendChild
            Throw New NotSupportedException()
        End Function

        Public Sub FireEvent(eventName As String) Implements INode.FireEvent
        End Sub

        ''' <summary>
        ''' Handlers given here are dropped and none of the events below is ever raised, so code
        ''' waiting for a click or key event never runs, unlike in a browser.
        ''' </summary>
        Public Sub AttachEventHandler(eventName As String, handler As EventHandler) Implements INode.AttachEventHandler
        End Sub

        Public Sub DetachEventHandler(eventName As String, handler As EventHandler) Implements INode.DetachEventHandler
        End Sub

        Public Sub AttachEventHandler(eventName As String, handler As [Delegate]) Implements INode.AttachEventHandler
        End Sub

        Public Sub DetachEventHandler(eventName As String, handler As [Delegate]) Implements INode.DetachEventHandler
        End Sub

        Public Event Click As NodeEventHandler Implements INode.Click
        Public Event DoubleClick As NodeEventHandler Implements INode.DoubleClick
        Public Event KeyDown As NodeEventHandler Implements INode.KeyDown
        Public Event KeyPress As NodeEventHandler Implements INode.KeyPress
        Public Event KeyUp As NodeEventHandler Implements INode.KeyUp
        Public Event MouseDown As NodeEventHandler Implements INode.MouseDown
        Public Event MouseEnter As NodeEventHandler Implements INode.MouseEnter
        Public Event MouseLeave As NodeEventHandler Implements INode.MouseLeave
        Public Event MouseMove As NodeEventHandler Implements INode.MouseMove
        Public Event MouseOver As NodeEventHandler Implements INode.MouseOver
        Public Event MouseUp As NodeEventHandler Implements INode.MouseUp
        Public Event OnFocus As NodeEventHandler Implements INode.OnFocus
        Public Event OnBlur As NodeEventHandler Implements INode.OnBlur
    End Class

    ' A list of elements, as WinForms' HtmlElementCollection reads it (Count, index, For Each).
    Public Class ElementList
        Inherits ArrayList
        Implements IElementCollection

        Friend Sub New(items As IEnumerable(Of Element))
            For Each e In items
                Add(e)
            Next
        End Sub

        Private Property NodeItem(index As Integer) As INode Implements INodeList.Item
            Get
                Return MyBase.Item(index)
            End Get
            Set(value As INode)
                MyBase.Item(index) = value
            End Set
        End Property

        Private Property ElementItem(index As Integer) As IElement Implements IElementCollection.Item
            Get
                Return MyBase.Item(index)
            End Get
            Set(value As IElement)
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overrides Function GetHashCode() As Integer Implements INodeList.GetHashCode, IElementCollection.GetHashCode
            Return MyBase.GetHashCode()
        End Function
    End Class

    ' One loaded page. Each element's Owner is a copy of it (sharing the tree) whose caller is
    ' that element, so InvokeScript knows which element InvokeMember was called on.
    Public Class Document
        Inherits Node
        Implements IDocument

        Friend ReadOnly Engine As Engine
        Friend ReadOnly Html As New HtmlAgilityPack.HtmlDocument()
        Friend ReadOnly PageUri As Uri
        Private ReadOnly wrappers As New Dictionary(Of HtmlNode, Element)
        Private caller As Element

        Friend Sub New(engine As Engine, pageUri As Uri, source As String)
            Me.Engine = engine
            Me.PageUri = pageUri
            Html.LoadHtml(source)
            ' WinForms needs an html element (DocumentText) and a body; wrap fragments in them.
            If Html.DocumentNode.Element("html") Is Nothing Then
                If source.IndexOf("<body", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Html.LoadHtml("<html>" & source & "</html>")
                Else
                    Html.LoadHtml("<html><body>" & source & "</body></html>")
                End If
            End If
        End Sub

        Protected Overrides ReadOnly Property Identity As Object
            Get
                Return Html
            End Get
        End Property

        Public Overrides Function GetHashCode() As Integer Implements IDocument.GetHashCode
            Return MyBase.GetHashCode()
        End Function

        Friend Function Wrap(n As HtmlNode) As Element
            If n Is Nothing OrElse n.NodeType <> HtmlNodeType.Element Then Return Nothing
            Dim e As Element = Nothing
            If Not wrappers.TryGetValue(n, e) Then
                e = New Element(Me, n)
                wrappers(n) = e
            End If
            Return e
        End Function

        Friend Function ForCaller(e As Element) As Document
            Dim copy = DirectCast(MemberwiseClone(), Document)
            copy.caller = e
            Return copy
        End Function

        ' Resolves an address found in the page against its base address.
        Friend Function Resolve(href As String) As String
            Try
                Dim baseHref = Html.DocumentNode.SelectSingleNode("//base[@href]")
                Dim baseUri = PageUri
                If baseHref IsNot Nothing Then baseUri = New Uri(PageUri, HtmlEntity.DeEntitize(baseHref.GetAttributeValue("href", "")).Trim())
                Return New Uri(baseUri, href.Trim()).AbsoluteUri
            Catch ex As System.Exception
                Return href
            End Try
        End Function

        Friend Function Elements(root As HtmlNode, tag As String) As ElementList
            Dim name = If(tag, "*").Trim().ToLowerInvariant()
            Return New ElementList(From n In root.Descendants()
                                   Where n.NodeType = HtmlNodeType.Element AndAlso (name = "*" OrElse n.Name = name)
                                   Select Wrap(n))
        End Function

        ' WinForms' InvokeMember and InvokeScript send "eval ('name(args)');".
        Public Function InvokeScript(script As String) As String Implements IDocument.InvokeScript
            ' No JavaScript runs. Only a submit or click call made through an element's Owner has
            ' any effect. Any other script, or any script sent to the page itself with no caller,
            ' does nothing and gives Nothing.
            Dim m = Regex.Match(If(script, ""), "eval\s*\(\s*'\s*(\w+)\s*\(")
            If caller Is Nothing OrElse Not m.Success Then Return Nothing
            Select Case m.Groups(1).Value.ToLowerInvariant()
                Case "submit"
                    Submit(caller.Closest("form"), Nothing)
                Case "click"
                    caller.Activate()
            End Select
            Return Nothing
        End Function

        ' Sends the form's current values (URL-encoded UTF-8) by GET or POST to its action.
        Friend Sub Submit(form As Element, submitter As Element)
            If form Is Nothing Then Return
            Dim pairs As New List(Of String)
            Dim add = Sub(k As String, v As String) pairs.Add(WebUtility.UrlEncode(k) & "=" & WebUtility.UrlEncode(v))
            For Each n In form.N.Descendants().Where(Function(x) {"input", "select", "textarea", "button"}.Contains(x.Name))
                Dim e = Wrap(n)
                Dim name = e.GetAttribute("name")
                ' A browser also leaves out fields inside a disabled fieldset; here only the
                ' field's own disabled attribute counts.
                If name = "" OrElse e.HasAttribute("disabled") Then Continue For
                Dim type = If(n.Name = "input", e.GetAttribute("type").ToLowerInvariant(), n.Name)
                Select Case type
                    Case "checkbox", "radio"
                        If e.HasAttribute("checked") Then add(name, If(e.HasAttribute("value"), e.GetAttribute("value"), "on"))
                    Case "submit", "button"
                        If e Is submitter Then add(name, e.GetAttribute("value"))
                    Case "image"
                        ' A browser sends the position clicked on an image button; this stub
                        ' always sends 0 for both coordinates.
                        If e Is submitter Then add(name & ".x", "0") : add(name & ".y", "0")
                    ' A browser still sends a file input, with or without a chosen file; this stub
                    ' leaves file fields out, as it does reset buttons.
                    Case "reset", "file"
                    Case "select"
                        Dim options = n.Descendants("option").ToList()
                        Dim chosen = options.Where(Function(o) o.Attributes("selected") IsNot Nothing).ToList()
                        If chosen.Count = 0 AndAlso options.Count > 0 AndAlso Not e.HasAttribute("multiple") Then chosen.Add(options(0))
                        For Each o In chosen
                            add(name, If(o.Attributes("value") IsNot Nothing, HtmlEntity.DeEntitize(o.Attributes("value").Value), Element.TextOf(o)))
                        Next
                    Case Else
                        add(name, e.GetAttribute("value"))
                End Select
            Next
            ' The form's enctype is never read, so a multipart form is sent URL-encoded like any
            ' other.
            Dim data = String.Join("&", pairs)
            Dim action = form.GetAttribute("action").Trim()
            Dim target As Uri = Nothing
            If Not Uri.TryCreate(If(action = "", PageUri.AbsoluteUri, Resolve(action)), UriKind.Absolute, target) Then
                Engine.Go(action)
            ElseIf form.GetAttribute("method").Trim().ToLowerInvariant() = "post" Then
                Engine.Start(target, data, Nothing)
            Else
                Engine.Start(New Uri(target.GetLeftPart(UriPartial.Path) & "?" & data), Nothing, Nothing)
            End If
        End Sub

        Public ReadOnly Property DocumentElement As IElement Implements IDocument.DocumentElement
            Get
                Return Wrap(Html.DocumentNode.Element("html"))
            End Get
        End Property

        Public ReadOnly Property Body As IElement Implements IDocument.Body
            Get
                Dim b = Html.DocumentNode.Descendants("body").FirstOrDefault()
                Return If(b IsNot Nothing, Wrap(b), DocumentElement)
            End Get
        End Property

        Public Function GetElementById(id As String) As IElement Implements IDocument.GetElementById
            Return Wrap(Html.DocumentNode.Descendants().FirstOrDefault(
                Function(n) n.NodeType = HtmlNodeType.Element AndAlso n.Attributes("id") IsNot Nothing AndAlso
                            HtmlEntity.DeEntitize(n.Attributes("id").Value) = id))
        End Function

        Public Function GetElementsByTagName(tagName As String) As IElementCollection Implements IDocument.GetElementsByTagName
            Return Elements(Html.DocumentNode, tagName)
        End Function

        Public ReadOnly Property Links As IElementCollection Implements IDocument.Links
            Get
                Return New ElementList(From n In Html.DocumentNode.Descendants()
                                       Where (n.Name = "a" OrElse n.Name = "area") AndAlso n.Attributes("href") IsNot Nothing
                                       Select Wrap(n))
            End Get
        End Property

        Public ReadOnly Property Anchors As IElementCollection Implements IDocument.Anchors
            Get
                Return New ElementList(From n In Html.DocumentNode.Descendants("a") Where n.Attributes("name") IsNot Nothing Select Wrap(n))
            End Get
        End Property

        Public ReadOnly Property Forms As IElementCollection Implements IDocument.Forms
            Get
                Return Elements(Html.DocumentNode, "form")
            End Get
        End Property

        Public ReadOnly Property Images As IElementCollection Implements IDocument.Images
            Get
                Return Elements(Html.DocumentNode, "img")
            End Get
        End Property

        Public ReadOnly Property Applets As IElementCollection Implements IDocument.Applets
            Get
                Return Elements(Html.DocumentNode, "applet")
            End Get
        End Property

        Public ReadOnly Property Url As String Implements IDocument.Url
            Get
                Return PageUri.AbsoluteUri
            End Get
        End Property

        Public ReadOnly Property Domain As String Implements IDocument.Domain
            Get
                Return PageUri.Host
            End Get
        End Property

        ''' <summary>
        ''' The setter ignores its value, where a browser would change the page title.
        ''' </summary>
        Public Property Title As String Implements IDocument.Title
            Get
                Dim t = Html.DocumentNode.Descendants("title").FirstOrDefault()
                Return If(t Is Nothing, "", HtmlEntity.DeEntitize(t.InnerText).Trim())
            End Get
            Set(value As String)
            End Set
        End Property

        Public Property Cookie As String Implements IDocument.Cookie
            Get
                If PageUri.Scheme <> "http" AndAlso PageUri.Scheme <> "https" Then Return ""
                Return Engine.Cookies.GetCookieHeader(PageUri)
            End Get
            Set(value As String)
                Try
                    Engine.Cookies.SetCookies(PageUri, value)
                Catch ex As System.Exception
                End Try
            End Set
        End Property

        Public Function CreateElement(tagName As String) As IElement Implements IDocument.CreateElement
            Return Wrap(Html.CreateElement(tagName))
        End Function

        Public Overrides ReadOnly Property Owner As IDocument
            Get
                Return Me
            End Get
        End Property

        Public Overrides ReadOnly Property LocalName As String
            Get
                Return "#document"
            End Get
        End Property

        Public Overrides ReadOnly Property Type As NodeType
            Get
                Return NodeType.Document
            End Get
        End Property

        Public Overrides ReadOnly Property ChildNodes As INodeList
            Get
                ' Only the html element is listed, where a DOM also lists a doctype and top-level
                ' comments.
                Return New ElementList({DirectCast(DocumentElement, Element)})
            End Get
        End Property

        ' Members the program never reaches.
        Public Property Charset As String = "utf-8" Implements IDocument.Charset
        Public Property ActiveLinkColor As String = "" Implements IDocument.ActiveLinkColor
        Public Property Background As String = "" Implements IDocument.Background
        Public Property BackColor As String = "" Implements IDocument.BackColor
        Public Property ForeColor As String = "" Implements IDocument.ForeColor
        Public Property LinkColor As String = "" Implements IDocument.LinkColor
        Public Property VisitedLinkColor As String = "" Implements IDocument.VisitedLinkColor
        Public ReadOnly Property Active As IElement Implements IDocument.Active
        Public ReadOnly Property DocType As IDocumentType Implements IDocument.DocType
        Public ReadOnly Property Implementation As IDOMImplementation Implements IDocument.Implementation
        Public ReadOnly Property Stylesheets As IStylesheetList Implements IDocument.Stylesheets
        Public ReadOnly Property Window As IWindow Implements IDocument.Window
        Public Event LoadStopped As EventHandler Implements IDocument.LoadStopped

        ''' <summary>
        ''' CreateAttribute and GetElement always return Nothing and Write does nothing, where a DOM
        ''' creates an attribute, finds the element at a point and writes into the page.
        ''' </summary>
        Public Function CreateAttribute(name As String) As IAttribute Implements IDocument.CreateAttribute
            Return Nothing
        End Function

        Public Function GetElement(x As Integer, y As Integer) As IElement Implements IDocument.GetElement
            Return Nothing
        End Function

        Public Sub Write(text As String) Implements IDocument.Write
        End Sub
    End Class

    Public Class Element
        Inherits Node
        Implements IElement

        Friend ReadOnly Doc As Document
        Friend ReadOnly N As HtmlNode

        Friend Sub New(doc As Document, node As HtmlNode)
            Me.Doc = doc
            N = node
        End Sub

        Protected Overrides ReadOnly Property Identity As Object
            Get
                Return N
            End Get
        End Property

        Public Overrides Function GetHashCode() As Integer Implements IElement.GetHashCode
            Return MyBase.GetHashCode()
        End Function

        ' IE style names: "classname" is the class attribute, "tagname" the upper-case tag name;
        ' href and src come back absolute, an input's type defaults to "text", a missing
        ' attribute gives "".
        Public Function GetAttribute(name As String) As String Implements IElement.GetAttribute
            Dim key = AttributeKey(name)
            If key = "tagname" Then Return TagName
            If key = "value" AndAlso N.Name = "textarea" Then Return HtmlEntity.DeEntitize(N.InnerHtml)
            Dim a = N.Attributes(key)
            If a Is Nothing Then Return If(key = "type" AndAlso N.Name = "input", "text", "")
            Dim v = HtmlEntity.DeEntitize(a.Value)
            If key = "href" OrElse key = "src" Then Return Doc.Resolve(v)
            Return v
        End Function

        ' The value is stored in the attribute, which is what GetAttribute and a form submission read.
        Public Sub SetAttribute(name As String, value As String) Implements IElement.SetAttribute
            Dim key = AttributeKey(name)
            If key = "" OrElse key = "tagname" Then Return
            If key = "value" AndAlso N.Name = "textarea" Then
                N.InnerHtml = WebUtility.HtmlEncode(value)
            Else
                N.SetAttributeValue(key, If(value, "").Replace("&", "&amp;").Replace("""", "&quot;").Replace("'", "&#39;"))
            End If
        End Sub

        Public Function HasAttribute(name As String) As Boolean Implements IElement.HasAttribute
            Return N.Attributes(AttributeKey(name)) IsNot Nothing
        End Function

        Private Shared Function AttributeKey(name As String) As String
            Dim key = If(name, "").Trim().ToLowerInvariant()
            Select Case key
                Case "classname" : Return "class"
                Case "htmlfor" : Return "for"
            End Select
            Return key
        End Function

        Friend Function Closest(tag As String) As Element
            Dim x = N
            While x IsNot Nothing AndAlso x.Name <> tag
                x = x.ParentNode
            End While
            Return Doc.Wrap(x)
        End Function

        ' click(): follows a link, submits through a submit button, or toggles a check box.
        Friend Sub Activate()
            Dim type = GetAttribute("type").ToLowerInvariant()
            ' A click toggles a radio button like a check box and leaves the rest of its group
            ' alone, where a browser checks it and clears the others.
            If N.Name = "input" AndAlso (type = "checkbox" OrElse type = "radio") Then
                If HasAttribute("checked") Then N.Attributes.Remove("checked") Else N.SetAttributeValue("checked", "checked")
            ElseIf (N.Name = "input" AndAlso (type = "submit" OrElse type = "image")) OrElse
                   (N.Name = "button" AndAlso (type = "submit" OrElse Not HasAttribute("type"))) Then
                Doc.Submit(Closest("form"), Me)
            Else
                Dim link = Closest("a")
                If link Is Nothing OrElse Not link.HasAttribute("href") Then Return
                Dim raw = link.N.GetAttributeValue("href", "").Trim()
                ' A javascript: address is not run here, unlike in a browser, and a same-page #
                ' link does nothing.
                If raw.StartsWith("#") OrElse raw.StartsWith("javascript:", StringComparison.OrdinalIgnoreCase) Then Return
                Doc.Engine.Go(link.GetAttribute("href"))
            End If
        End Sub

        Public ReadOnly Property TagName As String Implements IElement.TagName
            Get
                Return N.Name.ToUpperInvariant()
            End Get
        End Property

        Public Property InnerText As String Implements IElement.InnerText
            Get
                Return TextOf(N)
            End Get
            Set(value As String)
                N.InnerHtml = WebUtility.HtmlEncode(value)
            End Set
        End Property

        Public Property OuterText As String Implements IElement.OuterText
            Get
                Return TextOf(N)
            End Get
            Set(value As String)
                ' Setting OuterText or OuterHTML throws NotSupportedException, where a DOM would
                ' replace the element.
                Throw New NotSupportedException()
            End Set
        End Property

        Public Property InnerHTML As String Implements IElement.InnerHTML
            Get
                Return N.InnerHtml
            End Get
            Set(value As String)
                N.InnerHtml = value
            End Set
        End Property

        Public Property OuterHTML As String Implements IElement.OuterHTML
            Get
                Return N.OuterHtml
            End Get
            Set(value As String)
                Throw New NotSupportedException()
            End Set
        End Property

        Public ReadOnly Property Children As IElementCollection Implements IElement.Children
            Get
                Return New ElementList(From c In N.ChildNodes Where c.NodeType = HtmlNodeType.Element Select Doc.Wrap(c))
            End Get
        End Property

        Public ReadOnly Property All As IElementCollection Implements IElement.All
            Get
                Return Doc.Elements(N, "*")
            End Get
        End Property

        Public Function GetElementsByTagName(id As String) As IElementCollection Implements IElement.GetElementsByTagName
            Return Doc.Elements(N, id)
        End Function

        ' Navigation returns elements only.
        Public Overrides ReadOnly Property Parent As INode
            Get
                ' For the html element the parent is the document node, which Wrap turns into
                ' Nothing, where a DOM gives the document.
                Return Doc.Wrap(N.ParentNode)
            End Get
        End Property

        Public Overrides ReadOnly Property [Next] As INode
            Get
                Dim s = N.NextSibling
                While s IsNot Nothing AndAlso s.NodeType <> HtmlNodeType.Element
                    s = s.NextSibling
                End While
                Return Doc.Wrap(s)
            End Get
        End Property

        Public Overrides ReadOnly Property Previous As INode
            Get
                Dim s = N.PreviousSibling
                While s IsNot Nothing AndAlso s.NodeType <> HtmlNodeType.Element
                    s = s.PreviousSibling
                End While
                Return Doc.Wrap(s)
            End Get
        End Property

        Public Overrides ReadOnly Property ChildNodes As INodeList
            Get
                ' Text nodes are left out, where a DOM's child list includes them.
                Return Children
            End Get
        End Property

        Public Overrides ReadOnly Property Owner As IDocument
            Get
                Return Doc.ForCaller(Me)
            End Get
        End Property

        Public Overrides ReadOnly Property LocalName As String
            Get
                Return N.Name
            End Get
        End Property

        Public Overrides ReadOnly Property Type As NodeType
            Get
                Return NodeType.Element
            End Get
        End Property

        Public Property Style As String Implements IElement.Style
            Get
                Return GetAttribute("style")
            End Get
            Set(value As String)
                SetAttribute("style", value)
            End Set
        End Property

        Public Property Disabled As Boolean Implements IElement.Disabled
            Get
                Return HasAttribute("disabled")
            End Get
            Set(value As Boolean)
                If value Then N.SetAttributeValue("disabled", "disabled") Else N.Attributes.Remove("disabled")
            End Set
        End Property

        Public Overloads Function AppendChild(child As IElement) As IElement Implements IElement.AppendChild
            N.AppendChild(DirectCast(child, Element).N)
            Return Doc.Wrap(N.LastChild)
        End Function

        ' IE-like innerText: entities decoded, white space collapsed, a line break around block
        ' elements, script and style left out.
        Private Shared ReadOnly Blocks As New HashSet(Of String) From {
            "address", "article", "aside", "blockquote", "body", "br", "dd", "div", "dl", "dt", "fieldset",
            "figcaption", "figure", "footer", "form", "h1", "h2", "h3", "h4", "h5", "h6", "header", "hr",
            "html", "li", "main", "nav", "ol", "option", "p", "pre", "section", "table", "tr", "ul"}
        Private Shared ReadOnly Hidden As New HashSet(Of String) From {"script", "style", "noscript", "template", "head"}

        Friend Shared Function TextOf(node As HtmlNode) As String
            Dim sb As New StringBuilder()
            Collect(node, sb, True)
            Dim lines = Regex.Replace(sb.ToString(), " {2,}", " ").Split(ControlChars.Lf)
            Return String.Join(vbCrLf, lines.Select(Function(l) l.Trim(" "c)).Where(Function(l) l <> ""))
        End Function

        Private Shared Sub Collect(node As HtmlNode, sb As StringBuilder, root As Boolean)
            If node.NodeType = HtmlNodeType.Text Then
                sb.Append(Regex.Replace(HtmlEntity.DeEntitize(DirectCast(node, HtmlTextNode).Text), "[ \t\r\n\f]+", " "))
                Return
            End If
            If node.NodeType <> HtmlNodeType.Element OrElse (Not root AndAlso Hidden.Contains(node.Name)) Then Return
            Dim block = Blocks.Contains(node.Name)
            If block Then sb.Append(ControlChars.Lf)
            For Each c In node.ChildNodes
                Collect(c, sb, False)
            Next
            If block Then sb.Append(ControlChars.Lf)
            If node.Name = "td" OrElse node.Name = "th" Then sb.Append(" "c)
        End Sub

        ' Layout members: nothing is laid out.
        Public ReadOnly Property ClientWidth As Integer Implements IElement.ClientWidth
        Public ReadOnly Property ClientHeight As Integer Implements IElement.ClientHeight
        Public ReadOnly Property ScrollHeight As Integer Implements IElement.ScrollHeight
        Public ReadOnly Property ScrollWidth As Integer Implements IElement.ScrollWidth
        Public Property ScrollLeft As Integer Implements IElement.ScrollLeft
        Public Property ScrollTop As Integer Implements IElement.ScrollTop
        Public ReadOnly Property OffsetHeight As Integer Implements IElement.OffsetHeight
        Public ReadOnly Property OffsetWidth As Integer Implements IElement.OffsetWidth
        Public ReadOnly Property OffsetLeft As Integer Implements IElement.OffsetLeft
        Public ReadOnly Property OffsetTop As Integer Implements IElement.OffsetTop
        Public ReadOnly Property OffsetParent As IElement Implements IElement.OffsetParent
        Public Property TabIndex As Integer Implements IElement.TabIndex
        Public ReadOnly Property ContentStream As IO.Stream Implements IElement.ContentStream

        Public Sub Blur() Implements IElement.Blur
        End Sub

        ''' <summary>
        ''' Focus, Blur and ScrollIntoView do nothing here, unlike in a browser.
        ''' </summary>
        Public Sub Focus() Implements IElement.Focus
        End Sub

        Public Sub ScrollIntoView(alignWithTop As Boolean) Implements IElement.ScrollIntoView
        End Sub
    End Class

End Namespace
