' Stand-in for the taskbar library's ThumbnailToolBarButton, ThumbnailButtonClickedEventArgs and
' ThumbnailToolBarManager (namespace Microsoft.WindowsAPICodePack.Taskbar). The buttons under each
' window's preview are kept in memory; a click by the user on the taskbar is raised by PerformClick,
' since no Windows taskbar is here to raise it.
Namespace Microsoft.WindowsAPICodePack.Taskbar

    ''' <summary>Data of a thumbnail button click: the window whose toolbar the button was clicked on.</summary>
    Public Class ThumbnailButtonClickedEventArgs
        Inherits EventArgs

        Private ReadOnly m_WindowHandle As IntPtr

        Public Sub New(ByVal windowHandle As IntPtr)
            m_WindowHandle = windowHandle
        End Sub

        ''' <summary>The handle of the window under whose preview the button was clicked.</summary>
        Public ReadOnly Property WindowHandle As IntPtr
            Get
                Return m_WindowHandle
            End Get
        End Property
    End Class

    ''' <summary>A button on the toolbar under a thumbnail preview. One button may sit on several windows' toolbars.</summary>
    Public Class ThumbnailToolBarButton
        Private ReadOnly m_Icon As Icon
        Private ReadOnly m_Tooltip As String

        Public Event Click As EventHandler(Of ThumbnailButtonClickedEventArgs)

        ''' <summary>A button showing icon, with tooltip as its tooltip. Nothing is shown until the button is added to a toolbar.</summary>
        Public Sub New(ByVal icon As Icon, ByVal tooltip As String)
            m_Icon = icon
            m_Tooltip = If(tooltip, String.Empty)
        End Sub

        ''' <summary>The button's icon.</summary>
        Public ReadOnly Property Icon As Icon
            Get
                Return m_Icon
            End Get
        End Property

        ''' <summary>The button's tooltip.</summary>
        Public ReadOnly Property Tooltip As String
            Get
                Return m_Tooltip
            End Get
        End Property

        ''' <summary>The user clicks this button on the toolbar of the window windowHandle.</summary>
        Public Sub PerformClick(ByVal windowHandle As IntPtr)
            If Array.IndexOf(TaskbarManager.Instance.ThumbnailToolBars.GetButtons(windowHandle), Me) < 0 Then
                Throw New InvalidOperationException("The button is not on the toolbar of that window.")
            End If
            RaiseEvent Click(Me, New ThumbnailButtonClickedEventArgs(windowHandle))
        End Sub
    End Class

    ''' <summary>The thumbnail toolbars, one per window.</summary>
    Public Class ThumbnailToolBarManager
        ''' <summary>A thumbnail toolbar holds at most seven buttons.</summary>
        Private Const MaxButtons As Integer = 7

        Private ReadOnly m_Lock As New Object()
        Private ReadOnly m_ToolBars As New Dictionary(Of IntPtr, ThumbnailToolBarButton())

        Friend Sub New()
        End Sub

        ''' <summary>Gives the window windowHandle its toolbar. A window's toolbar is set once, until its preview is removed.</summary>
        Public Sub AddButtons(ByVal windowHandle As IntPtr, ByVal ParamArray buttons As ThumbnailToolBarButton())
            If windowHandle = IntPtr.Zero Then Throw New ArgumentException("The window handle is zero.", NameOf(windowHandle))
            If buttons Is Nothing OrElse buttons.Length = 0 Then Throw New ArgumentException("No buttons given.", NameOf(buttons))
            If buttons.Length > MaxButtons Then Throw New ArgumentException("A thumbnail toolbar holds at most " & MaxButtons & " buttons.", NameOf(buttons))
            For Each b As ThumbnailToolBarButton In buttons
                If b Is Nothing Then Throw New ArgumentNullException(NameOf(buttons), "A button is Nothing.")
            Next
            SyncLock m_Lock
                If m_ToolBars.ContainsKey(windowHandle) Then Throw New InvalidOperationException("The window already has its thumbnail toolbar.")
                m_ToolBars.Add(windowHandle, CType(buttons.Clone(), ThumbnailToolBarButton()))
            End SyncLock
        End Sub

        ''' <summary>The buttons on the toolbar of the window windowHandle (empty when it has none).</summary>
        Public Function GetButtons(ByVal windowHandle As IntPtr) As ThumbnailToolBarButton()
            SyncLock m_Lock
                Dim buttons As ThumbnailToolBarButton() = Nothing
                If m_ToolBars.TryGetValue(windowHandle, buttons) Then Return CType(buttons.Clone(), ThumbnailToolBarButton())
                Return New ThumbnailToolBarButton() {}
            End SyncLock
        End Function

        ''' <summary>Drops a window's toolbar; its preview has left the taskbar.</summary>
        Friend Sub RemoveToolBar(ByVal windowHandle As IntPtr)
            SyncLock m_Lock
                m_ToolBars.Remove(windowHandle)
            End SyncLock
        End Sub
    End Class

End Namespace
