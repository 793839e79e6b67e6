' Stand-in for the taskbar library's TaskbarManager and TaskbarProgressBarState
' (namespace Microsoft.WindowsAPICodePack.Taskbar). There is no Windows taskbar here: the progress
' state, the thumbnail previews and the thumbnail toolbars are kept in memory, where they can be read.
Namespace Microsoft.WindowsAPICodePack.Taskbar

    ''' <summary>State of the progress shown on the taskbar button.</summary>
    Public Enum TaskbarProgressBarState
        ''' <summary>No progress shown (the state before anything is set).</summary>
        NoProgress = 0
        ''' <summary>A normal progress bar.</summary>
        Normal = 1
    End Enum

    ''' <summary>The application's taskbar button: progress, thumbnail previews and thumbnail toolbars.</summary>
    Public NotInheritable Class TaskbarManager
        Private Shared ReadOnly s_Instance As New TaskbarManager()

        Private ReadOnly m_Lock As New Object()
        Private ReadOnly m_Thumbnails As New TabbedThumbnailManager()
        Private ReadOnly m_ToolBars As New ThumbnailToolBarManager()
        Private m_State As TaskbarProgressBarState = TaskbarProgressBarState.NoProgress
        Private m_Value As Integer
        Private m_Maximum As Integer

        Private Sub New()
        End Sub

        ''' <summary>True: the stand-in keeps the taskbar state itself, so it is supported on every platform.</summary>
        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>The one taskbar manager of the application.</summary>
        Public Shared ReadOnly Property Instance As TaskbarManager
            Get
                Return s_Instance
            End Get
        End Property

        ''' <summary>The thumbnail previews of the application's tabs.</summary>
        Public ReadOnly Property TabbedThumbnail As TabbedThumbnailManager
            Get
                Return m_Thumbnails
            End Get
        End Property

        ''' <summary>The toolbars (buttons) under the thumbnail previews.</summary>
        Public ReadOnly Property ThumbnailToolBars As ThumbnailToolBarManager
            Get
                Return m_ToolBars
            End Get
        End Property

        ''' <summary>Sets the kind of progress shown on the taskbar button.</summary>
        Public Sub SetProgressState(ByVal state As TaskbarProgressBarState)
            If Not [Enum].IsDefined(GetType(TaskbarProgressBarState), state) Then
                Throw New ArgumentOutOfRangeException(NameOf(state))
            End If
            SyncLock m_Lock
                m_State = state
            End SyncLock
        End Sub

        ''' <summary>Sets the progress to currentValue out of maximumValue. Values beyond the range are clamped.</summary>
        Public Sub SetProgressValue(ByVal currentValue As Integer, ByVal maximumValue As Integer)
            If maximumValue <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(maximumValue), "The maximum must be greater than 0.")
            SyncLock m_Lock
                m_Maximum = maximumValue
                m_Value = Math.Max(0, Math.Min(currentValue, maximumValue))
            End SyncLock
        End Sub

        ''' <summary>The progress state last set.</summary>
        Public ReadOnly Property ProgressState As TaskbarProgressBarState
            Get
                SyncLock m_Lock
                    Return m_State
                End SyncLock
            End Get
        End Property

        ''' <summary>The progress value last set (0 before any).</summary>
        Public ReadOnly Property ProgressValue As Integer
            Get
                SyncLock m_Lock
                    Return m_Value
                End SyncLock
            End Get
        End Property

        ''' <summary>The progress maximum last set (0 before any).</summary>
        Public ReadOnly Property ProgressMaximum As Integer
            Get
                SyncLock m_Lock
                    Return m_Maximum
                End SyncLock
            End Get
        End Property
    End Class

End Namespace
