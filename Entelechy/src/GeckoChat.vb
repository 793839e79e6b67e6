' A WinForms user control that hosts an embedded Gecko browser showing a chrome page as a chat
' box, and turns that page's DOM events into .NET events for the host form. At runtime Load builds
' the browser, navigates to the page, and pumps messages until IsLoaded is true or about five
' seconds pass, then raises Loaded. Resize and VisibleChanged keep the view pinned to the newest
' content when it was already near the bottom. Key-ups on page inputs drive the login and password
' forms: entered values go into the BadPass fields before EndBadPass or UpdateBadPass is called.
' Mouse moves over anchors either fill in a link's page title or raise UserNameHover.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Threading
Imports System.Reflection

#If Not Debug Then
#End If

Imports System.ComponentModel

Imports Gecko
Imports Gecko.DOM

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class GeckoChat
    Inherits UserControl

    ''' <summary>
    ''' Owns tmrRetry, so disposing the control also disposes that timer.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents tmrRetry As System.Windows.Forms.Timer

    Public Event UserNameClick As UserNameClickEventHandler
    Public Event UserNameHover As UserNameHoverEventHandler
    Public Event HyperlinkClick As HyperlinkClickEventHandler
    Public Shadows Event MouseDown As MouseDownEventHandler
    Public Shadows Event MouseUp As MouseUpEventHandler
    Public Event ReconnectResult As ReconnectResultEventHandler
    Public Event BadPassResult As BadPassResultEventHandler
    Public Event EMailChange As EMailChangeEventHandler
    Public Event PassChange As PassChangeEventHandler
    Public Event EndJoinRetry As EndJoinRetryEventHandler
    Public Event Loaded As LoadedEventHandler

    Private sTimeStampFormat As String
    Private bTimeStampEnabled As Boolean
    Private bJoinLeave As Boolean
    Private bEmoticons As Boolean
    Private bRichText As Boolean
    Private lMaxLines As UInt32
    Private sLogFile As String
    ''' <summary>
    ''' Stylesheet text passed to SetCSS after every completed navigation.
    ''' </summary>
    Private sCSS As String

    ''' <summary>
    ''' Pixel tolerance for "near the bottom". With ScrollHeight 1000, OffsetHeight 200 and
    ''' ScrollTop 775, 1000 - 775 = 225 &lt; 230, so the view counts as pinned and Resize moves
    ''' ScrollTop to 800.
    ''' </summary>
    Const ScrollGive As Integer = 30
    Private WithEvents titleGrabber As New URLTitleGrabber

#Region "Reconnect"

    ''' <summary>
    ''' System.Timers.Timer ticking every 1000 ms; unlike the Forms timer, its Elapsed event runs
    ''' off the UI thread unless a SynchronizingObject is set.
    ''' </summary>
    Private WithEvents tmrReconnect As New Timers.Timer(1000)
    Private WithEvents tmrBadPass As New Timers.Timer(1000)

#End Region

    ''' <summary>
    ''' Created only at runtime in Load, and left as Nothing if the native browser could not be
    ''' created.
    ''' </summary>
    Private WithEvents gwBrowse As GeckoWebBrowser

    Private ReconnectMessage As String
    Private ReconnectLeft As UInt16

    ''' <summary>
    ''' DomKeyUp fills BadPassUser and BadPassOldPass from the login form, or BadPassOldPass and
    ''' BadPassPass from the change form, before calling EndBadPass.
    ''' </summary>
    Private BadPassMessage As String
    Private BadPassLeft As Integer
    Private BadPassID As Integer
    Private BadPassUser As String
    Private BadPassOldPass As String
    Private BadPassPass As String

    ''' <summary>
    ''' One-shot flag consumed by VisibleChanged, which scrolls to the bottom and then clears it.
    ''' </summary>
    Private GoDownOnFocus As Boolean
    ''' <summary>
    ''' Public and cleared by every save or cancel branch in DomKeyUp before EndBadPass or
    ''' UpdateBadPass runs.
    ''' </summary>
    Public DontFocus As Boolean

    ''' <summary>
    ''' Looks up strings such as ERR_CANTCREATE from the Entelechy.GeckoChat resources in this
    ''' assembly.
    ''' </summary>
    Private ResMan As New Resources.ResourceManager("Entelechy.GeckoChat", Assembly.GetExecutingAssembly)

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are freed only on an explicit Dispose, and the Finally block runs
            ' base disposal even if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tmrRetry = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        Me.tmrRetry.Interval = 500
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.BorderStyle = modConstants.TextBoxBorder
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ForeColor = System.Drawing.Color.White
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "GeckoChat"
        Me.Size = New System.Drawing.Size(406, 217)
        Me.ResumeLayout(False)
    End Sub

    Private Sub GeckoChat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The designer gets a plain black surface and no browser.
        If Me.DesignMode Then
            Me.BackColor = Color.Black
        Else
            Me.BackColor = Color.Transparent
            ' GeckoBox is assigned to a GeckoWebBrowser field under Option Strict, so it is a
            ' subclass of that type.
            gwBrowse = New GeckoBox
            gwBrowse.Dock = DockStyle.Fill
            gwBrowse.Margin = New Padding(0)
            gwBrowse.Padding = New Padding(0)
            gwBrowse.NoDefaultContextMenu = True
            Me.Controls.Add(gwBrowse)
            If gwBrowse.Created Then
                ' This is a process-wide static, so it affects every control in the application,
                ' not just this one.
                Control.CheckForIllegalCrossThreadCalls = True
                gwBrowse.Navigate("chrome://entelechy/content/box.html")
                ' Busy-waits with DoEvents so navigation can progress on the UI thread. Loaded is
                ' raised after at most about 5000 ms whether or not IsLoaded became true, and
                ' other UI events can re-enter during the wait.
                Dim WaitStart As Integer = Environment.TickCount
                Do
                    If IsLoaded Then
                        Exit Do
                    End If
                    Application.DoEvents()
                Loop Until Environment.TickCount - WaitStart > 5000
                RaiseEvent Loaded(sender, e)
            Else
                ' On failure the user is told, the control turns dark red, and gwBrowse is
                ' cleared.
                MsgBox(ResMan.GetString("ERR_CANTCREATE"), MsgBoxStyle.Critical, "GeckoFx")
                BackColor = Color.DarkRed
                gwBrowse = Nothing
            End If
        End If
    End Sub

    Private Sub GeckoChat_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Not IsLoaded Then Exit Sub
        ' Content bottom minus scroll position is the visible distance to the end. If that is
        ' within one viewport height plus ScrollGive, the view counts as at the bottom.
        Dim GoDown As Boolean = CType(CType(gwBrowse.Document, GeckoDomDocument).DocumentElement, GeckoHtmlHtmlElement).ScrollHeight - CType(CType(gwBrowse.Document, GeckoDomDocument).DocumentElement, GeckoHtmlHtmlElement).ScrollTop < CType(CType(gwBrowse.Document, GeckoDomDocument).DocumentElement, GeckoHtmlHtmlElement).OffsetHeight + ScrollGive
        If GoDown Then
            ' The largest scroll offset, ScrollHeight - OffsetHeight, shows the last line.
            CType(CType(gwBrowse.Document, GeckoDomDocument).DocumentElement, GeckoHtmlHtmlElement).ScrollTop = CType(CType(gwBrowse.Document, GeckoDomDocument).DocumentElement, GeckoHtmlHtmlElement).ScrollHeight - CType(CType(gwBrowse.Document, GeckoDomDocument).DocumentElement, GeckoHtmlHtmlElement).OffsetHeight
        End If
    End Sub

    Private Sub GeckoChat_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If GoDownOnFocus Then
            ToBottom()
            GoDownOnFocus = False
        End If
    End Sub

    Private Sub gwBrowse_DocumentCompleted(ByVal sender As Object, ByVal e As EventArgs) Handles gwBrowse.DocumentCompleted
        ' Any page other than the chat box, such as one reached by following a link, leads to
        ' Clear. The stylesheet is reapplied on every completion.
        If gwBrowse.DocumentTitle <> "Entelechy ChatBox" Then
            Clear()
        End If
        SetCSS(sCSS)
        gwBrowse.NoDefaultContextMenu = True
    End Sub

    Private Sub gwBrowse_DomKeyUp(ByVal sender As Object, ByVal e As DomKeyEventArgs) Handles gwBrowse.DomKeyUp
        ' Enter (13) or Space (32) activates a focused input button from the keyboard.
        If e.KeyCode = 13 Or e.KeyCode = 32 Then
            If e.Target IsNot Nothing AndAlso CType(e.Target, GeckoElement).TagName.ToLower = "input" Then
                Dim targetId As String = e.Target.Id
                ' Login form save stores user name and password, then ends with code 3. The
                ' password form save below uses code 5.
                If targetId = "saveLogin" Then
                    Dim usernameTextbox As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("username")
                    Dim passwordTextbox As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("password")
                    BadPassUser = CType(usernameTextbox, GeckoInputElement).Value
                    BadPassOldPass = CType(passwordTextbox, GeckoInputElement).Value
                    DontFocus = False
                    EndBadPass(3)
                ElseIf targetId = "savePass" Then
                    Dim oldPasswordTextbox As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("oldpassword")
                    Dim newPasswordTextbox As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("newpassword")
                    BadPassOldPass = CType(oldPasswordTextbox, GeckoInputElement).Value
                    BadPassPass = CType(newPasswordTextbox, GeckoInputElement).Value
                    DontFocus = False
                    EndBadPass(5)
                ElseIf targetId = "noSaveLogin" OrElse targetId = "noSavePass" Then
                    DontFocus = False
                    UpdateBadPass()
                ElseIf targetId = "togglePass" Then
                    Dim passwordTextbox As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("password")
                    If passwordTextbox.GetAttribute("type") = "password" Then
                        passwordTextbox.SetAttribute("type", "text")
                    Else
                        passwordTextbox.SetAttribute("type", "password")
                    End If
                ElseIf targetId = "toggleOldPass" Then
                    Dim oldPasswordTextbox As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("oldpassword")
                    If oldPasswordTextbox.GetAttribute("type") = "password" Then
                        oldPasswordTextbox.SetAttribute("type", "text")
                    Else
                        oldPasswordTextbox.SetAttribute("type", "password")
                    End If
                ElseIf targetId = "toggleNewPass" Then
                    Dim newPasswordTextbox As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("newpassword")
                    If newPasswordTextbox.GetAttribute("type") = "password" Then
                        newPasswordTextbox.SetAttribute("type", "text")
                    Else
                        newPasswordTextbox.SetAttribute("type", "password")
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub gwBrowse_DomMouseDown(ByVal sender As Object, ByVal e As DomMouseEventArgs) Handles gwBrowse.DomMouseDown
        If Not IsLoaded Then Exit Sub
        ' Same check as DocumentCompleted, so a stray page is also cleared on the first click.
        If gwBrowse.DocumentTitle <> "Entelechy ChatBox" Then
            Clear()
        End If
        ' Mouse coordinates are relative to the browser viewport. The click count is fixed at 1.
        RaiseEvent MouseDown(Me, New MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0))
    End Sub

    Private SelectedUsername As String

    Private Sub gwBrowse_DomMouseMove(ByVal sender As Object, ByVal e As DomMouseEventArgs) Handles gwBrowse.DomMouseMove
        ' Only anchors are handled; Handled is set for every anchor, including those without a
        ' name attribute.
        If e.Target IsNot Nothing AndAlso CType(e.Target, GeckoElement).TagName.ToLower = "a" Then
            e.Handled = True
            If Not String.IsNullOrEmpty(CType(e.Target, GeckoElement).GetAttribute("name")) Then
                If CType(e.Target, GeckoElement).GetAttribute("name") = "URL" Then
                    ' The href without its first character is the URL. A title equal to that URL
                    ' means it has not been fetched yet, so GetHTMLTitle runs at most once per
                    ' link unless it returns the same text.
                    If CType(e.Target, GeckoElement).GetAttribute("title") = CType(e.Target, GeckoElement).GetAttribute("href").Substring(1) Then
                        CType(e.Target, GeckoElement).SetAttribute("title", titleGrabber.GetHTMLTitle(CType(e.Target, GeckoElement).GetAttribute("href").Substring(1)))
                    End If
                Else
                    ' Any other name value is treated as a user name and raised with the current
                    ' mouse state.
                    RaiseEvent UserNameHover(Me, New NameClickEventArgs(CType(e.Target, GeckoElement).GetAttribute("name"), New MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0)))
                End If
            End If
        End If
    End Sub

End Class
