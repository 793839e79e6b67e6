' Stand-in for the Gecko browser control (namespace Gecko): Xpcom, GeckoPreferences, GeckoWebBrowser and
' its DOM event arguments. A plain stand-in with no renderer: GeckoWebBrowser is an ordinary Windows Forms
' control, and its document is a real HTML DOM parsed by AngleSharp (see GeckoDom.vb), laid out as plain rows
' (GeckoLayout.vb). The control paints nothing of the page itself; it is repainted (Invalidate) whenever the page
' changes or scrolls, so a subclass's OnPaint can draw it. Mouse events go to the element whose text is under the
' pointer, and the title of the element there shows as a tooltip; the wheel scrolls the page.
'
' How Navigate finds a page (dir = the folder given to Xpcom.Initialize):
'   chrome://entelechy/content/X  ->  dir/chrome/content/X
'   chrome://entelechy/skin/X     ->  dir/chrome/skin/X
'   file:///path/X or a plain path ->  that file
'   anything else, or a file that is missing  ->  an empty document
' (matching the chrome.manifest that ships in the engine folder). Any query or fragment is dropped.
Namespace Gecko

    ''' <summary>The engine: only remembers the folder the chrome pages are read from.</summary>
    Public NotInheritable Class Xpcom
        Private Shared s_Directory As String

        Private Sub New()
        End Sub

        ''' <summary>Remembers the engine folder. It must exist.</summary>
        Public Shared Sub Initialize(directory As String)
            Dim folder As String = GeckoWebBrowser.LocalPath(directory)
            If String.IsNullOrEmpty(folder) OrElse Not System.IO.Directory.Exists(folder) Then
                Throw New DirectoryNotFoundException("The engine folder was not found: " & directory)
            End If
            s_Directory = folder
        End Sub

        ''' <summary>The folder given to Initialize, or Nothing before it.</summary>
        Friend Shared ReadOnly Property Directory As String
            Get
                Return s_Directory
            End Get
        End Property
    End Class

    ''' <summary>Browser preferences, kept in memory by name.</summary>
    Public NotInheritable Class GeckoPreferences
        Private Shared ReadOnly s_User As New GeckoPreferences()

        Private ReadOnly m_Values As New Dictionary(Of String, Object)(StringComparer.Ordinal)

        Private Sub New()
        End Sub

        ''' <summary>The user's preferences.</summary>
        Public Shared ReadOnly Property User As GeckoPreferences
            Get
                Return s_User
            End Get
        End Property

        ''' <summary>The value of one preference; Nothing when it was never set.</summary>
        Default Public Property Item(name As String) As Object
            Get
                SyncLock m_Values
                    Dim value As Object = Nothing
                    m_Values.TryGetValue(name, value)
                    Return value
                End SyncLock
            End Get
            Set(value As Object)
                SyncLock m_Values
                    m_Values(name) = value
                End SyncLock
            End Set
        End Property
    End Class

    ''' <summary>A mouse button as the DOM numbers it.</summary>
    Public Enum GeckoMouseButton
        Left = 0
        Middle = 1
        Right = 2
    End Enum

    ''' <summary>A mouse event in the page.</summary>
    Public Class DomMouseEventArgs
        Inherits EventArgs

        Private ReadOnly m_Target As GeckoHtmlElement
        Private ReadOnly m_Button As GeckoMouseButton
        Private ReadOnly m_ClientX As Integer
        Private ReadOnly m_ClientY As Integer

        Friend Sub New(target As GeckoHtmlElement, button As GeckoMouseButton, clientX As Integer, clientY As Integer)
            m_Target = target
            m_Button = button
            m_ClientX = clientX
            m_ClientY = clientY
        End Sub

        ''' <summary>The element under the pointer (the body where no row's text is), or Nothing without a document.</summary>
        Public ReadOnly Property Target As GeckoHtmlElement
            Get
                Return m_Target
            End Get
        End Property

        ''' <summary>The button pressed or released (Left while only moving).</summary>
        Public ReadOnly Property Button As GeckoMouseButton
            Get
                Return m_Button
            End Get
        End Property

        ''' <summary>The position in the control's client area.</summary>
        Public ReadOnly Property ClientX As Integer
            Get
                Return m_ClientX
            End Get
        End Property

        Public ReadOnly Property ClientY As Integer
            Get
                Return m_ClientY
            End Get
        End Property

        ''' <summary>Set by a handler that dealt with the event; the page has no default action to skip.</summary>
        Public Property Handled As Boolean
    End Class

    ''' <summary>A key event in the page.</summary>
    Public Class DomKeyEventArgs
        Inherits EventArgs

        Private ReadOnly m_Target As GeckoHtmlElement
        Private ReadOnly m_KeyCode As UInteger

        Friend Sub New(target As GeckoHtmlElement, keyCode As UInteger)
            m_Target = target
            m_KeyCode = keyCode
        End Sub

        ''' <summary>The element the event happened on: the body (there is no focus in the page), or Nothing without a document.</summary>
        Public ReadOnly Property Target As GeckoHtmlElement
            Get
                Return m_Target
            End Get
        End Property

        ''' <summary>The key's code (13 for Enter, 32 for Space).</summary>
        Public ReadOnly Property KeyCode As UInteger
            Get
                Return m_KeyCode
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The browser control. It draws nothing of the page itself; the mouse events of the control are raised
    ''' again as DOM events on the element under the pointer, the key events on the body.
    ''' </summary>
    Public Class GeckoWebBrowser
        Inherits Control

        Private Const ChromeContent As String = "chrome://entelechy/content/"
        Private Const ChromeSkin As String = "chrome://entelechy/skin/"
        Private Shared ReadOnly s_Scheme As New Regex("^[A-Za-z][A-Za-z0-9+.-]+:")

        Private m_Document As GeckoDocument
        Private ReadOnly m_Tip As New ToolTip
        Private m_Pending As Integer

        Public Event DocumentCompleted As EventHandler
        Public Event DomKeyUp As EventHandler(Of DomKeyEventArgs)
        Public Event DomMouseDown As EventHandler(Of DomMouseEventArgs)
        Public Event DomMouseMove As EventHandler(Of DomMouseEventArgs)
        Public Event DomMouseUp As EventHandler(Of DomMouseEventArgs)

        Public Sub New()
            ' Nothing else paints the page, so repaint it whole on resize, without flicker.
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        ''' <summary>Whether the page's own context menu is turned off; there is none to show either way.</summary>
        Public Property NoDefaultContextMenu As Boolean

        ''' <summary>The loaded document, or Nothing before the first Navigate.</summary>
        Public ReadOnly Property Document As GeckoDocument
            Get
                Return m_Document
            End Get
        End Property

        ''' <summary>The same document as Document.</summary>
        Public ReadOnly Property DomDocument As GeckoDomDocument
            Get
                Return m_Document
            End Get
        End Property

        ''' <summary>The text of the document's title element, or "" without one.</summary>
        Public ReadOnly Property DocumentTitle As String
            Get
                If m_Document Is Nothing Then Return String.Empty
                Return If(m_Document.Title, String.Empty)
            End Get
        End Property

        ''' <summary>True from Navigate until its DocumentCompleted has been raised.</summary>
        Public ReadOnly Property IsBusy As Boolean
            Get
                Return m_Pending > 0
            End Get
        End Property

        ''' <summary>Always False: nothing can be selected without a renderer.</summary>
        Public ReadOnly Property CanCopySelection As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Copies the selection; there never is one, so the clipboard is left alone.</summary>
        Public Sub CopySelection()
        End Sub

        ''' <summary>Clears the selection; there never is one.</summary>
        Public Sub SelectNone()
        End Sub

        ''' <summary>
        ''' Reads and parses the page (see the top of this file for how the address maps to a file), makes it
        ''' the document, then raises DocumentCompleted: after Navigate returns when the control has a handle,
        ''' at once otherwise.
        ''' </summary>
        Public Sub Navigate(url As String)
            Dim html As String = String.Empty
            Dim file As String = PagePath(url)
            If file IsNot Nothing AndAlso System.IO.File.Exists(file) Then html = System.IO.File.ReadAllText(file)
            ' A plain path is kept as a file address; an address that is no absolute URI becomes about:blank.
            Dim named As String = url
            If file IsNot Nothing AndAlso Not s_Scheme.IsMatch(url) Then named = file
            Dim address As Uri = Nothing
            If Not Uri.TryCreate(named, UriKind.Absolute, address) Then address = New Uri("about:blank")
            Dim page As IDocument = New HtmlParser().ParseDocument(html)
            m_Document = New GeckoDocument(page, address, Me)
            GeckoNode.Register(page, m_Document)
            PageChanged(m_Document)
            m_Pending += 1
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(AddressOf CompleteNavigation))
            Else
                CompleteNavigation()
            End If
        End Sub

        ''' <summary>Repaints when document is the one shown: the page is painted by this control (and its subclasses).</summary>
        Friend Sub PageChanged(document As GeckoDocument)
            If document IsNot m_Document OrElse Not IsHandleCreated Then Return
            If InvokeRequired Then
                BeginInvoke(New MethodInvoker(AddressOf Invalidate))
            Else
                Invalidate()
            End If
        End Sub

        Private Sub CompleteNavigation()
            m_Pending -= 1
            RaiseEvent DocumentCompleted(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The file an address names, or Nothing when it names none.</summary>
        Private Shared Function PagePath(url As String) As String
            If String.IsNullOrEmpty(url) Then Return Nothing
            Dim folder As String
            Dim name As String
            If url.StartsWith(ChromeContent, StringComparison.OrdinalIgnoreCase) Then
                folder = "content"
                name = url.Substring(ChromeContent.Length)
            ElseIf url.StartsWith(ChromeSkin, StringComparison.OrdinalIgnoreCase) Then
                folder = "skin"
                name = url.Substring(ChromeSkin.Length)
            ElseIf url.StartsWith("file:", StringComparison.OrdinalIgnoreCase) Then
                Dim address As Uri = Nothing
                If Not Uri.TryCreate(url, UriKind.Absolute, address) Then Return Nothing
                Return LocalPath(address.LocalPath)
            ElseIf s_Scheme.IsMatch(url) Then
                Return Nothing
            Else
                Return LocalPath(url)
            End If
            If Xpcom.Directory Is Nothing Then Return Nothing
            Dim cut As Integer = name.IndexOfAny({"?"c, "#"c})
            If cut >= 0 Then name = name.Substring(0, cut)
            name = Uri.UnescapeDataString(name).Replace("/"c, Path.DirectorySeparatorChar)
            Return Path.Combine(Xpcom.Directory, "chrome", folder, name)
        End Function

        ''' <summary>A path with the backslashes the code joins with turned into this system's separator.</summary>
        Friend Shared Function LocalPath(value As String) As String
            If value Is Nothing OrElse Path.DirectorySeparatorChar = "\"c Then Return value
            Return value.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

        Private ReadOnly Property EventTarget As GeckoHtmlElement
            Get
                If m_Document Is Nothing Then Return Nothing
                Return m_Document.Body
            End Get
        End Property

        Private Function MouseEvent(e As MouseEventArgs) As DomMouseEventArgs
            Dim button As GeckoMouseButton = GeckoMouseButton.Left
            If e.Button = MouseButtons.Middle Then
                button = GeckoMouseButton.Middle
            ElseIf e.Button = MouseButtons.Right Then
                button = GeckoMouseButton.Right
            End If
            Dim target As GeckoHtmlElement = Nothing
            If m_Document IsNot Nothing AndAlso m_Document.DocumentElement IsNot Nothing Then target = m_Document.ElementAt(e.X, e.Y)
            Return New DomMouseEventArgs(target, button, e.X, e.Y)
        End Function

        ''' <summary>Scrolls the page by three lines of its font for each notch of the wheel.</summary>
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            If m_Document Is Nothing OrElse m_Document.DocumentElement Is Nothing Then Return
            m_Document.DocumentElement.ScrollTop -= e.Delta * 3 * m_Document.Layout.Font.Height \ 120
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            RaiseEvent DomMouseDown(Me, MouseEvent(e))
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim args As DomMouseEventArgs = MouseEvent(e)
            ShowTitle(args.Target)
            RaiseEvent DomMouseMove(Me, args)
        End Sub

        ''' <summary>As a browser does: the title of the element under the pointer, or of the nearest one around it, as the tooltip.</summary>
        Private Sub ShowTitle(target As GeckoHtmlElement)
            Dim title As String = Nothing
            Do While target IsNot Nothing AndAlso title Is Nothing
                title = target.GetAttribute("title")
                target = target.Parent
            Loop
            If m_Tip.GetToolTip(Me) <> If(title, String.Empty) Then m_Tip.SetToolTip(Me, title)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            RaiseEvent DomMouseUp(Me, MouseEvent(e))
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            RaiseEvent DomKeyUp(Me, New DomKeyEventArgs(EventTarget, CUInt(e.KeyValue)))
        End Sub
    End Class

End Namespace

Namespace Gecko.JQuery
    ' Nothing of this namespace is used; GeckoChat.LogAndStyle.vb imports it, so it has to exist.
    Friend NotInheritable Class NamespacePlaceholder
    End Class
End Namespace

Namespace Gecko.Cookie
    ' Nothing of this namespace is used; GeckoChat.LogAndStyle.vb imports it, so it has to exist.
    Friend NotInheritable Class NamespacePlaceholder
    End Class
End Namespace
