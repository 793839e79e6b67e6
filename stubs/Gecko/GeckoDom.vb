' Stand-in for the Gecko browser control's DOM classes (namespaces Gecko and Gecko.DOM). A plain stand-in
' with no renderer: every wrapper here works on a real HTML DOM parsed by AngleSharp. Each AngleSharp node
' is wrapped once (so wrappers compare with Is), in the class that fits it: <html>, <input>, <table> and
' <style> get their own classes, every other element is a GeckoHtmlElement, and any other node a GeckoNode.
' There is no layout engine: heights come from the plain row layout in GeckoLayout.vb, the root element is as
' high as the control and scrolls over all rows.
Namespace Gecko

    ''' <summary>The kind of a node, numbered as in the DOM.</summary>
    Public Enum NodeType
        Element = 1
        Attribute = 2
        Text = 3
        CDataSection = 4
        EntityReference = 5
        Entity = 6
        ProcessingInstruction = 7
        Comment = 8
        Document = 9
        DocumentType = 10
        DocumentFragment = 11
        Notation = 12
    End Enum

    ''' <summary>A node of the document.</summary>
    Public Class GeckoNode
        Private Shared ReadOnly s_Wrappers As New ConditionalWeakTable(Of INode, GeckoNode)

        Private ReadOnly m_Node As INode

        Friend Sub New(node As INode)
            m_Node = node
        End Sub

        Friend ReadOnly Property AngleNode As INode
            Get
                Return m_Node
            End Get
        End Property

        ''' <summary>The one wrapper of an AngleSharp node, made on first use; Nothing for Nothing.</summary>
        Friend Shared Function Wrap(node As INode) As GeckoNode
            If node Is Nothing Then Return Nothing
            Return s_Wrappers.GetValue(node, AddressOf CreateWrapper)
        End Function

        ''' <summary>Makes wrapper the one wrapper of node; node must not have one yet.</summary>
        Friend Shared Sub Register(node As INode, wrapper As GeckoNode)
            s_Wrappers.Add(node, wrapper)
        End Sub

        ''' <summary>
        ''' Has the browser showing this node's document repaint it (there is no renderer; the control paints the page)
        ''' when the node is in the page: a node not (or no longer) in it, such as a clone the painter reads, shows nothing.
        ''' </summary>
        Friend Sub Changed()
            Dim document As GeckoDocument = TryCast(Wrap(If(m_Node.Owner, m_Node)), GeckoDocument)
            If document IsNot Nothing AndAlso document.Browser IsNot Nothing AndAlso document.AngleNode.Contains(m_Node) Then
                document.ResetLayout()
                document.Browser.PageChanged(document)
            End If
        End Sub

        Private Shared Function CreateWrapper(node As INode) As GeckoNode
            If TypeOf node Is IHtmlHtmlElement Then Return New DOM.GeckoHtmlHtmlElement(DirectCast(node, IElement))
            If TypeOf node Is IHtmlInputElement Then Return New DOM.GeckoInputElement(DirectCast(node, IElement))
            If TypeOf node Is IHtmlTableElement Then Return New DOM.GeckoTableElement(DirectCast(node, IElement))
            If TypeOf node Is IHtmlStyleElement Then Return New DOM.GeckoStyleElement(DirectCast(node, IElement))
            If TypeOf node Is IElement Then Return New GeckoHtmlElement(DirectCast(node, IElement))
            If TypeOf node Is IDocument Then Return New GeckoDocument(DirectCast(node, IDocument), New Uri("about:blank"), Nothing)
            Return New GeckoNode(node)
        End Function

        Public ReadOnly Property NodeType As NodeType
            Get
                Return CType(CInt(m_Node.NodeType), NodeType)
            End Get
        End Property

        ''' <summary>The parent, when it is an element.</summary>
        Public ReadOnly Property ParentElement As GeckoElement
            Get
                Return DirectCast(Wrap(m_Node.ParentElement), GeckoElement)
            End Get
        End Property

        ''' <summary>The document the node belongs to (Nothing for a document).</summary>
        Public ReadOnly Property OwnerDocument As GeckoDomDocument
            Get
                Return DirectCast(Wrap(m_Node.Owner), GeckoDomDocument)
            End Get
        End Property

        Public ReadOnly Property ChildNodes As GeckoNodeCollection
            Get
                Return New GeckoNodeCollection(m_Node.ChildNodes)
            End Get
        End Property

        Public ReadOnly Property FirstChild As GeckoNode
            Get
                Return Wrap(m_Node.FirstChild)
            End Get
        End Property

        Public ReadOnly Property LastChild As GeckoNode
            Get
                Return Wrap(m_Node.LastChild)
            End Get
        End Property

        Public ReadOnly Property HasChildNodes As Boolean
            Get
                Return m_Node.HasChildNodes
            End Get
        End Property

        ''' <summary>The text of the node and all below it; setting it replaces the children with that text.</summary>
        Public Property TextContent As String
            Get
                Return m_Node.TextContent
            End Get
            Set(value As String)
                m_Node.TextContent = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property HasAttributes As Boolean
            Get
                Dim element As IElement = TryCast(m_Node, IElement)
                Return element IsNot Nothing AndAlso element.Attributes.Length > 0
            End Get
        End Property

        ''' <summary>The attributes in document order; Nothing when the node is no element.</summary>
        Public ReadOnly Property Attributes As GeckoAttributeCollection
            Get
                Dim element As IElement = TryCast(m_Node, IElement)
                If element Is Nothing Then Return Nothing
                Return New GeckoAttributeCollection(element)
            End Get
        End Property

        Public Function CloneNode(deep As Boolean) As GeckoNode
            Return Wrap(m_Node.Clone(deep))
        End Function

        ''' <summary>Adds node as the last child (moving it from where it was) and returns it.</summary>
        Public Function AppendChild(node As GeckoNode) As GeckoNode
            Dim appended As GeckoNode = Wrap(m_Node.AppendChild(node.AngleNode))
            Changed()
            Return appended
        End Function

        ''' <summary>Removes a child and returns it; throws when node is not a child of this one.</summary>
        Public Function RemoveChild(node As GeckoNode) As GeckoNode
            Dim removed As GeckoNode = Wrap(m_Node.RemoveChild(node.AngleNode))
            Changed()
            Return removed
        End Function
    End Class

    ''' <summary>An element's attributes.</summary>
    Public Class GeckoAttributeCollection
        Private ReadOnly m_Element As IElement

        Friend Sub New(element As IElement)
            m_Element = element
        End Sub

        ''' <summary>The attribute at index, or Nothing past the end.</summary>
        Default Public ReadOnly Property Item(index As Integer) As GeckoAttribute
            Get
                If index < 0 OrElse index >= m_Element.Attributes.Length Then Return Nothing
                Return New GeckoAttribute(m_Element.Attributes(index))
            End Get
        End Property
    End Class

    ''' <summary>One attribute of an element.</summary>
    Public Class GeckoAttribute
        Private ReadOnly m_Attribute As IAttr

        Friend Sub New(attribute As IAttr)
            m_Attribute = attribute
        End Sub

        ''' <summary>The attribute's value.</summary>
        Public ReadOnly Property NodeValue As String
            Get
                Return m_Attribute.Value
            End Get
        End Property
    End Class

    ''' <summary>A list of nodes, as it was when it was asked for.</summary>
    Public Class GeckoNodeCollection
        Implements IEnumerable(Of GeckoNode)

        Private ReadOnly m_Nodes As List(Of INode)

        Friend Sub New(nodes As IEnumerable(Of INode))
            m_Nodes = nodes.ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Nodes.Count
            End Get
        End Property

        ''' <summary>The node at index, or Nothing past the end.</summary>
        Default Public ReadOnly Property Item(index As Integer) As GeckoNode
            Get
                If index < 0 OrElse index >= m_Nodes.Count Then Return Nothing
                Return GeckoNode.Wrap(m_Nodes(index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of GeckoNode) Implements IEnumerable(Of GeckoNode).GetEnumerator
            Return m_Nodes.Select(Function(node) GeckoNode.Wrap(node)).GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A list of elements, as it was when it was asked for.</summary>
    Public Class GeckoElementCollection
        Implements IEnumerable(Of GeckoHtmlElement)

        Private ReadOnly m_Elements As List(Of IElement)

        Friend Sub New(elements As IEnumerable(Of IElement))
            m_Elements = elements.ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Elements.Count
            End Get
        End Property

        ''' <summary>The element at index, or Nothing past the end.</summary>
        Default Public ReadOnly Property Item(index As Integer) As GeckoHtmlElement
            Get
                If index < 0 OrElse index >= m_Elements.Count Then Return Nothing
                Return DirectCast(GeckoNode.Wrap(m_Elements(index)), GeckoHtmlElement)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of GeckoHtmlElement) Implements IEnumerable(Of GeckoHtmlElement).GetEnumerator
            Return m_Elements.Select(Function(element) DirectCast(GeckoNode.Wrap(element), GeckoHtmlElement)).GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>An element of the document.</summary>
    Public Class GeckoElement
        Inherits GeckoNode

        Private m_ScrollTop As Integer

        Friend Sub New(element As IElement)
            MyBase.New(element)
        End Sub

        Friend ReadOnly Property AngleElement As IElement
            Get
                Return DirectCast(AngleNode, IElement)
            End Get
        End Property

        ''' <summary>The tag's name, in capitals for HTML elements (as a browser gives it).</summary>
        Public ReadOnly Property TagName As String
            Get
                Return AngleElement.TagName
            End Get
        End Property

        ''' <summary>The id attribute, "" without one; setting Nothing or "" removes it.</summary>
        Public Property Id As String
            Get
                Return If(AngleElement.Id, String.Empty)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then
                    AngleElement.RemoveAttribute("id")
                Else
                    AngleElement.Id = value
                End If
                Changed()
            End Set
        End Property

        ''' <summary>The class attribute, "" without one; setting Nothing or "" removes it.</summary>
        Public Property ClassName As String
            Get
                Return If(AngleElement.ClassName, String.Empty)
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then
                    AngleElement.RemoveAttribute("class")
                Else
                    AngleElement.ClassName = value
                End If
                Changed()
            End Set
        End Property

        ''' <summary>The attribute's value, or Nothing when the element has no such attribute.</summary>
        Public Function GetAttribute(name As String) As String
            Return AngleElement.GetAttribute(name)
        End Function

        Public Sub SetAttribute(name As String, value As String)
            AngleElement.SetAttribute(name, If(value, String.Empty))
            Changed()
        End Sub

        Public Function HasAttribute(name As String) As Boolean
            Return AngleElement.HasAttribute(name)
        End Function

        Public Sub RemoveAttribute(name As String)
            AngleElement.RemoveAttribute(name)
            Changed()
        End Sub

        ''' <summary>The elements below this one with that tag ("*" for all), in document order.</summary>
        Public Function GetElementsByTagName(tagName As String) As GeckoElementCollection
            Return New GeckoElementCollection(AngleElement.GetElementsByTagName(tagName))
        End Function

        ''' <summary>How far the element is scrolled, kept between 0 and ScrollHeight - OffsetHeight; setting it repaints.</summary>
        Public Property ScrollTop As Integer
            Get
                Return Math.Max(0, Math.Min(m_ScrollTop, ScrollHeight - OffsetHeight))
            End Get
            Set(value As Integer)
                m_ScrollTop = Math.Max(0, Math.Min(value, ScrollHeight - OffsetHeight))
                Dim document As GeckoDocument = Page
                If document IsNot Nothing Then document.Browser.PageChanged(document)
            End Set
        End Property

        ''' <summary>The root element's: the height of all rows, at least the control's; any other's: its OffsetHeight.</summary>
        Public ReadOnly Property ScrollHeight As Integer
            Get
                If IsRoot Then Return Math.Max(OffsetHeight, Page.Layout.Height)
                Return OffsetHeight
            End Get
        End Property

        ''' <summary>The control's client height for the root element; for any other, the height of the rows it holds or lies in (0 without).</summary>
        Public ReadOnly Property OffsetHeight As Integer
            Get
                Dim document As GeckoDocument = Page
                If document Is Nothing Then Return 0
                If IsRoot Then Return document.Browser.ClientSize.Height
                Dim box As Rectangle? = document.Layout.Box(AngleElement)
                Return If(box.HasValue, box.Value.Height, 0)
            End Get
        End Property

        ''' <summary>Same as OffsetHeight.</summary>
        Public ReadOnly Property ClientHeight As Integer
            Get
                Return OffsetHeight
            End Get
        End Property

        ''' <summary>Scrolls the root element so the element's rows start at the top (alignTop) or end at the bottom of the control.</summary>
        Public Sub ScrollIntoView(alignTop As Boolean)
            Dim document As GeckoDocument = Page
            If document Is Nothing Then Return
            Dim box As Rectangle? = document.Layout.Box(AngleElement)
            If Not box.HasValue Then Return
            document.DocumentElement.ScrollTop = If(alignTop, box.Value.Top, box.Value.Bottom - document.Browser.ClientSize.Height)
        End Sub

        ''' <summary>The document when a browser shows it, else Nothing.</summary>
        Private ReadOnly Property Page As GeckoDocument
            Get
                Dim document As GeckoDocument = TryCast(OwnerDocument, GeckoDocument)
                If document Is Nothing OrElse document.Browser Is Nothing Then Return Nothing
                Return document
            End Get
        End Property

        Private ReadOnly Property IsRoot As Boolean
            Get
                Return Page IsNot Nothing AndAlso Page.AngleDocument.DocumentElement Is AngleElement
            End Get
        End Property
    End Class

    ''' <summary>An HTML element.</summary>
    Public Class GeckoHtmlElement
        Inherits GeckoElement

        Friend Sub New(element As IElement)
            MyBase.New(element)
        End Sub

        ''' <summary>The element's content as HTML; setting it parses the HTML into new children.</summary>
        Public Property InnerHtml As String
            Get
                Return AngleElement.InnerHtml
            End Get
            Set(value As String)
                AngleElement.InnerHtml = value
                Changed()
            End Set
        End Property

        ''' <summary>The parent element, or Nothing for the root.</summary>
        Public ReadOnly Property Parent As GeckoHtmlElement
            Get
                Return TryCast(ParentElement, GeckoHtmlElement)
            End Get
        End Property

        ''' <summary>The element's style attribute.</summary>
        Public ReadOnly Property Style As GeckoStyleDeclaration
            Get
                Return New GeckoStyleDeclaration(Me)
            End Get
        End Property
    End Class

    ''' <summary>The inline style of an element (its style attribute).</summary>
    Public Class GeckoStyleDeclaration
        Private ReadOnly m_Element As GeckoElement

        Friend Sub New(element As GeckoElement)
            m_Element = element
        End Sub

        ''' <summary>The style attribute's text, "" without one.</summary>
        Public Property CssText As String
            Get
                Return If(m_Element.GetAttribute("style"), String.Empty)
            End Get
            Set(value As String)
                m_Element.SetAttribute("style", value)
            End Set
        End Property
    End Class

    ''' <summary>A document.</summary>
    Public Class GeckoDomDocument
        Inherits GeckoNode

        Private ReadOnly m_Url As Uri

        Friend Sub New(document As IDocument, url As Uri)
            MyBase.New(document)
            m_Url = url
        End Sub

        Friend ReadOnly Property AngleDocument As IDocument
            Get
                Return DirectCast(AngleNode, IDocument)
            End Get
        End Property

        ''' <summary>The address the document was loaded from (about:blank when it names none).</summary>
        Public ReadOnly Property Url As Uri
            Get
                Return m_Url
            End Get
        End Property

        ''' <summary>The root element (an HTML page's &lt;html&gt;).</summary>
        Public ReadOnly Property DocumentElement As GeckoElement
            Get
                Return DirectCast(Wrap(AngleDocument.DocumentElement), GeckoElement)
            End Get
        End Property

        ''' <summary>The first element with that id, or Nothing.</summary>
        Public Function GetElementById(id As String) As GeckoElement
            Return DirectCast(Wrap(AngleDocument.GetElementById(id)), GeckoElement)
        End Function

        ''' <summary>The elements with that tag ("*" for all), in document order.</summary>
        Public Function GetElementsByTagName(tagName As String) As GeckoElementCollection
            Return New GeckoElementCollection(AngleDocument.GetElementsByTagName(tagName))
        End Function

        ''' <summary>The elements having all of the space-separated classes, in document order.</summary>
        Public Function GetElementsByClassName(classNames As String) As GeckoNodeCollection
            Return New GeckoNodeCollection(AngleDocument.GetElementsByClassName(classNames))
        End Function
    End Class

    ''' <summary>An HTML document, as loaded by a GeckoWebBrowser.</summary>
    Public Class GeckoDocument
        Inherits GeckoDomDocument

        Private ReadOnly m_Browser As GeckoWebBrowser

        ''' <summary>Wraps document (which must not be wrapped yet) as loaded from url into browser.</summary>
        Friend Sub New(document As IDocument, url As Uri, browser As GeckoWebBrowser)
            MyBase.New(document, url)
            m_Browser = browser
        End Sub

        ''' <summary>The browser showing the document, or Nothing.</summary>
        Friend ReadOnly Property Browser As GeckoWebBrowser
            Get
                Return m_Browser
            End Get
        End Property

        Private m_Layout As GeckoLayout

        ''' <summary>Where the rows lie at the browser's width, laid out again after a change.</summary>
        Friend ReadOnly Property Layout As GeckoLayout
            Get
                Dim width As Integer = m_Browser.ClientSize.Width
                Dim current As GeckoLayout = m_Layout
                If current Is Nothing OrElse current.Width <> width Then
                    current = New GeckoLayout(AngleDocument, width)
                    m_Layout = current
                End If
                Return current
            End Get
        End Property

        Friend Sub ResetLayout()
            m_Layout = Nothing
        End Sub

        ''' <summary>The element under a point of the control, the body where no row's text is.</summary>
        Friend Function ElementAt(x As Integer, y As Integer) As GeckoHtmlElement
            Dim hit As IElement = Layout.ElementAt(x, y + DocumentElement.ScrollTop)
            If hit Is Nothing Then Return Body
            Return DirectCast(Wrap(hit), GeckoHtmlElement)
        End Function

        Friend ReadOnly Property Title As String
            Get
                Return AngleDocument.Title
            End Get
        End Property

        Public ReadOnly Property Head As GeckoHtmlElement
            Get
                Return DirectCast(Wrap(AngleDocument.Head), GeckoHtmlElement)
            End Get
        End Property

        Public ReadOnly Property Body As GeckoHtmlElement
            Get
                Return DirectCast(Wrap(AngleDocument.Body), GeckoHtmlElement)
            End Get
        End Property

        ''' <summary>The elements that carry the document's style sheets: each &lt;style&gt; and &lt;link rel="stylesheet"&gt;.</summary>
        Public ReadOnly Property StyleSheets As GeckoElementCollection
            Get
                Return New GeckoElementCollection(AngleDocument.QuerySelectorAll("style, link").Where(AddressOf CarriesStyleSheet))
            End Get
        End Property

        Private Shared Function CarriesStyleSheet(element As IElement) As Boolean
            If TypeOf element Is IHtmlStyleElement Then Return True
            Dim rel As String = element.GetAttribute("rel")
            If rel Is Nothing Then Return False
            Return rel.Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, ControlChars.FormFeed}, StringSplitOptions.RemoveEmptyEntries).
                Any(Function(token) String.Equals(token, "stylesheet", StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The elements whose name attribute is name, in document order.</summary>
        Public Function GetElementsByName(name As String) As GeckoElementCollection
            Return New GeckoElementCollection(AngleDocument.GetElementsByName(name))
        End Function

        ''' <summary>The first element with that id, or Nothing.</summary>
        Public Function GetHtmlElementById(id As String) As GeckoHtmlElement
            Return DirectCast(Wrap(AngleDocument.GetElementById(id)), GeckoHtmlElement)
        End Function

        ''' <summary>A new element of that tag, not yet in the document.</summary>
        Public Function CreateElement(tagName As String) As GeckoHtmlElement
            Return DirectCast(Wrap(AngleDocument.CreateElement(tagName)), GeckoHtmlElement)
        End Function
    End Class

End Namespace

Namespace Gecko.DOM

    ''' <summary>The &lt;html&gt; element.</summary>
    Public Class GeckoHtmlHtmlElement
        Inherits GeckoHtmlElement

        Friend Sub New(element As IElement)
            MyBase.New(element)
        End Sub
    End Class

    ''' <summary>An &lt;input&gt; element.</summary>
    Public Class GeckoInputElement
        Inherits GeckoHtmlElement

        Friend Sub New(element As IElement)
            MyBase.New(element)
        End Sub

        ''' <summary>The input's value: its value attribute, as nothing can be typed into the page.</summary>
        Public ReadOnly Property Value As String
            Get
                Return DirectCast(AngleElement, IHtmlInputElement).Value
            End Get
        End Property
    End Class

    ''' <summary>A &lt;table&gt; element.</summary>
    Public Class GeckoTableElement
        Inherits GeckoHtmlElement

        Friend Sub New(element As IElement)
            MyBase.New(element)
        End Sub
    End Class

    ''' <summary>A &lt;style&gt; element.</summary>
    Public Class GeckoStyleElement
        Inherits GeckoHtmlElement

        Friend Sub New(element As IElement)
            MyBase.New(element)
        End Sub
    End Class

End Namespace
