' Stand-in for the taskbar library's TabbedThumbnail, TabbedThumbnailEventArgs and
' TabbedThumbnailManager (namespace Microsoft.WindowsAPICodePack.Taskbar). Each preview stands for
' one tab window; title, tooltip, icon and preview image are kept in memory, and the taskbar's user
' actions (activate, close, maximise, minimise a preview) are raised by the Perform* methods, since
' no Windows taskbar is here to raise them.
Namespace Microsoft.WindowsAPICodePack.Taskbar

    ''' <summary>Data of a thumbnail preview event: the window the preview stands for.</summary>
    Public Class TabbedThumbnailEventArgs
        Inherits EventArgs

        Private ReadOnly m_WindowHandle As IntPtr

        Public Sub New(ByVal windowHandle As IntPtr)
            m_WindowHandle = windowHandle
        End Sub

        ''' <summary>The handle of the tab window whose preview raised the event.</summary>
        Public ReadOnly Property WindowHandle As IntPtr
            Get
                Return m_WindowHandle
            End Get
        End Property
    End Class

    ''' <summary>A taskbar thumbnail preview for one child window (a tab) of a parent window.</summary>
    Public Class TabbedThumbnail
        Private ReadOnly m_Lock As New Object()
        Private ReadOnly m_ParentHandle As IntPtr
        Private ReadOnly m_WindowHandle As IntPtr
        Private m_Title As String = String.Empty
        Private m_Tooltip As String = String.Empty
        Private m_IconHandle As IntPtr = IntPtr.Zero
        Private m_Image As Bitmap
        Friend Added As Boolean

        Public Event TabbedThumbnailActivated As EventHandler(Of TabbedThumbnailEventArgs)
        Public Event TabbedThumbnailClosed As EventHandler(Of TabbedThumbnailEventArgs)
        Public Event TabbedThumbnailMaximized As EventHandler(Of TabbedThumbnailEventArgs)
        Public Event TabbedThumbnailMinimized As EventHandler(Of TabbedThumbnailEventArgs)

        ''' <summary>A preview of the window windowHandle, shown on the taskbar button of parentWindowHandle.</summary>
        Public Sub New(ByVal parentWindowHandle As IntPtr, ByVal windowHandle As IntPtr)
            If parentWindowHandle = IntPtr.Zero Then Throw New ArgumentException("The parent window handle is zero.", NameOf(parentWindowHandle))
            If windowHandle = IntPtr.Zero Then Throw New ArgumentException("The window handle is zero.", NameOf(windowHandle))
            If windowHandle = parentWindowHandle Then Throw New ArgumentException("A window cannot be its own parent preview.", NameOf(windowHandle))
            m_ParentHandle = parentWindowHandle
            m_WindowHandle = windowHandle
        End Sub

        ''' <summary>The title shown above the preview.</summary>
        Public Property Title As String
            Get
                SyncLock m_Lock
                    Return m_Title
                End SyncLock
            End Get
            Set(ByVal value As String)
                SyncLock m_Lock
                    m_Title = If(value, String.Empty)
                End SyncLock
            End Set
        End Property

        ''' <summary>The tooltip of the preview.</summary>
        Public Property Tooltip As String
            Get
                SyncLock m_Lock
                    Return m_Tooltip
                End SyncLock
            End Get
            Set(ByVal value As String)
                SyncLock m_Lock
                    m_Tooltip = If(value, String.Empty)
                End SyncLock
            End Set
        End Property

        ''' <summary>Sets the icon (an HICON) shown beside the title.</summary>
        Public Sub SetWindowIcon(ByVal iconHandle As IntPtr)
            SyncLock m_Lock
                m_IconHandle = iconHandle
            End SyncLock
        End Sub

        ''' <summary>Sets the preview picture. A copy is kept, so the caller may dispose its bitmap.</summary>
        Public Sub SetImage(ByVal bitmap As Bitmap)
            If bitmap Is Nothing Then Throw New ArgumentNullException(NameOf(bitmap))
            Dim copy As New Bitmap(bitmap)
            Dim old As Bitmap
            SyncLock m_Lock
                old = m_Image
                m_Image = copy
            End SyncLock
            If old IsNot Nothing Then old.Dispose()
        End Sub

        ''' <summary>The handle of the window that owns the taskbar button.</summary>
        Public ReadOnly Property ParentWindowHandle As IntPtr
            Get
                Return m_ParentHandle
            End Get
        End Property

        ''' <summary>The handle of the window this preview shows.</summary>
        Public ReadOnly Property WindowHandle As IntPtr
            Get
                Return m_WindowHandle
            End Get
        End Property

        ''' <summary>The icon handle last given to SetWindowIcon (zero before any).</summary>
        Public ReadOnly Property WindowIconHandle As IntPtr
            Get
                SyncLock m_Lock
                    Return m_IconHandle
                End SyncLock
            End Get
        End Property

        ''' <summary>The copy of the picture last given to SetImage (Nothing before any).</summary>
        Public ReadOnly Property Image As Bitmap
            Get
                SyncLock m_Lock
                    Return m_Image
                End SyncLock
            End Get
        End Property

        ''' <summary>The user clicks the preview on the taskbar.</summary>
        Public Sub PerformActivate()
            CheckShown()
            RaiseEvent TabbedThumbnailActivated(Me, New TabbedThumbnailEventArgs(m_WindowHandle))
        End Sub

        ''' <summary>The user clicks the close button of the preview.</summary>
        Public Sub PerformClose()
            CheckShown()
            RaiseEvent TabbedThumbnailClosed(Me, New TabbedThumbnailEventArgs(m_WindowHandle))
        End Sub

        ''' <summary>The user maximises the window from the preview's menu.</summary>
        Public Sub PerformMaximize()
            CheckShown()
            RaiseEvent TabbedThumbnailMaximized(Me, New TabbedThumbnailEventArgs(m_WindowHandle))
        End Sub

        ''' <summary>The user minimises the window from the preview's menu.</summary>
        Public Sub PerformMinimize()
            CheckShown()
            RaiseEvent TabbedThumbnailMinimized(Me, New TabbedThumbnailEventArgs(m_WindowHandle))
        End Sub

        Private Sub CheckShown()
            If Not Added Then Throw New InvalidOperationException("The preview is not on the taskbar: AddThumbnailPreview it first.")
        End Sub
    End Class

    ''' <summary>The thumbnail previews on the taskbar and which of them is the active tab.</summary>
    Public Class TabbedThumbnailManager
        Private ReadOnly m_Lock As New Object()
        Private ReadOnly m_Previews As New List(Of TabbedThumbnail)
        Private m_Active As TabbedThumbnail

        Friend Sub New()
        End Sub

        ''' <summary>Puts a preview on the taskbar. A window can have one preview at a time.</summary>
        Public Sub AddThumbnailPreview(ByVal preview As TabbedThumbnail)
            If preview Is Nothing Then Throw New ArgumentNullException(NameOf(preview))
            SyncLock m_Lock
                If m_Previews.Contains(preview) Then Throw New ArgumentException("This preview is already on the taskbar.", NameOf(preview))
                If FindByHandle(preview.WindowHandle) IsNot Nothing Then
                    Throw New ArgumentException("The window already has a preview on the taskbar.", NameOf(preview))
                End If
                m_Previews.Add(preview)
                preview.Added = True
            End SyncLock
        End Sub

        ''' <summary>True when this preview is on the taskbar.</summary>
        Public Function IsThumbnailPreviewAdded(ByVal preview As TabbedThumbnail) As Boolean
            If preview Is Nothing Then Return False
            SyncLock m_Lock
                Return m_Previews.Contains(preview)
            End SyncLock
        End Function

        ''' <summary>Takes a preview off the taskbar, together with its window's thumbnail toolbar.</summary>
        Public Sub RemoveThumbnailPreview(ByVal preview As TabbedThumbnail)
            If preview Is Nothing Then Throw New ArgumentNullException(NameOf(preview))
            SyncLock m_Lock
                If Not m_Previews.Remove(preview) Then Throw New ArgumentException("This preview is not on the taskbar.", NameOf(preview))
                preview.Added = False
                If m_Active Is preview Then m_Active = Nothing
            End SyncLock
            TaskbarManager.Instance.ThumbnailToolBars.RemoveToolBar(preview.WindowHandle)
        End Sub

        ''' <summary>The preview of the given control's window, or Nothing when it has none.</summary>
        Public Function GetThumbnailPreview(ByVal control As Control) As TabbedThumbnail
            If control Is Nothing Then Throw New ArgumentNullException(NameOf(control))
            If Not control.IsHandleCreated Then Return Nothing
            Dim handle As IntPtr = control.Handle
            SyncLock m_Lock
                Return FindByHandle(handle)
            End SyncLock
        End Function

        ''' <summary>Marks this preview as the selected tab.</summary>
        Public Sub SetActiveTab(ByVal preview As TabbedThumbnail)
            If preview Is Nothing Then Throw New ArgumentNullException(NameOf(preview))
            SyncLock m_Lock
                If Not m_Previews.Contains(preview) Then Throw New ArgumentException("This preview is not on the taskbar.", NameOf(preview))
                m_Active = preview
            End SyncLock
        End Sub

        ''' <summary>Marks the preview of the window windowHandle as the selected tab.</summary>
        Public Sub SetActiveTab(ByVal windowHandle As IntPtr)
            SyncLock m_Lock
                Dim preview As TabbedThumbnail = FindByHandle(windowHandle)
                If preview Is Nothing Then Throw New ArgumentException("The window has no preview on the taskbar.", NameOf(windowHandle))
                m_Active = preview
            End SyncLock
        End Sub

        ''' <summary>The previews on the taskbar, in the order they were added.</summary>
        Public ReadOnly Property Previews As ReadOnlyCollection(Of TabbedThumbnail)
            Get
                SyncLock m_Lock
                    Return New ReadOnlyCollection(Of TabbedThumbnail)(m_Previews.ToArray())
                End SyncLock
            End Get
        End Property

        ''' <summary>The preview last made the active tab (Nothing when none, or when it was removed).</summary>
        Public ReadOnly Property ActiveTab As TabbedThumbnail
            Get
                SyncLock m_Lock
                    Return m_Active
                End SyncLock
            End Get
        End Property

        Private Function FindByHandle(ByVal windowHandle As IntPtr) As TabbedThumbnail
            For Each p As TabbedThumbnail In m_Previews
                If p.WindowHandle = windowHandle Then Return p
            Next
            Return Nothing
        End Function
    End Class

End Namespace
