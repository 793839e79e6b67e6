' Stand-in for the taskbar library's jump list types: JumpList, JumpListLink, JumpListSeparator and
' JumpListKnownCategoryType (namespace Microsoft.WindowsAPICodePack.Taskbar), plus the common base
' class of the tasks. The tasks are kept in memory; Refresh makes them the application's shown list.
Namespace Microsoft.WindowsAPICodePack.Taskbar

    ''' <summary>Which system-kept category the jump list shows besides the user tasks.</summary>
    Public Enum JumpListKnownCategoryType
        ''' <summary>Recently used items (what a new jump list shows).</summary>
        Recent = 0
        ''' <summary>No system category.</summary>
        Neither = 1
    End Enum

    ''' <summary>An entry in the Tasks part of a jump list.</summary>
    Public MustInherit Class JumpListTask
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>A task that starts a program, opens a folder or an address, with optional arguments and icon.</summary>
    Public Class JumpListLink
        Inherits JumpListTask

        Private ReadOnly m_Path As String
        Private ReadOnly m_Title As String

        ''' <summary>A link to pathValue (program, folder or address) shown as titleValue.</summary>
        Public Sub New(ByVal pathValue As String, ByVal titleValue As String)
            If String.IsNullOrEmpty(pathValue) Then Throw New ArgumentNullException(NameOf(pathValue))
            If String.IsNullOrEmpty(titleValue) Then Throw New ArgumentNullException(NameOf(titleValue))
            m_Path = pathValue
            m_Title = titleValue
        End Sub

        ''' <summary>What the link starts.</summary>
        Public ReadOnly Property Path As String
            Get
                Return m_Path
            End Get
        End Property

        ''' <summary>The text shown for the link.</summary>
        Public ReadOnly Property Title As String
            Get
                Return m_Title
            End Get
        End Property

        ''' <summary>Command-line arguments passed to Path.</summary>
        Public Property Arguments As String

        ''' <summary>The icon shown beside the title.</summary>
        Public Property IconReference As IconReference
    End Class

    ''' <summary>A line between tasks.</summary>
    Public Class JumpListSeparator
        Inherits JumpListTask

        Public Sub New()
        End Sub
    End Class

    ''' <summary>The application's jump list: user tasks are gathered here, and Refresh shows them.</summary>
    Public Class JumpList
        Private Shared ReadOnly s_Lock As New Object()
        Private Shared s_ShownTasks As New ReadOnlyCollection(Of JumpListTask)(New JumpListTask() {})
        Private Shared s_ShownCategory As JumpListKnownCategoryType = JumpListKnownCategoryType.Recent

        Private ReadOnly m_Tasks As New List(Of JumpListTask)
        Private m_Category As JumpListKnownCategoryType = JumpListKnownCategoryType.Recent

        Private Sub New()
        End Sub

        ''' <summary>A jump list for this application, with no tasks yet.</summary>
        Public Shared Function CreateJumpList() As JumpList
            Return New JumpList()
        End Function

        ''' <summary>Removes every user task gathered so far.</summary>
        Public Sub ClearAllUserTasks()
            SyncLock m_Tasks
                m_Tasks.Clear()
            End SyncLock
        End Sub

        ''' <summary>Appends tasks to the Tasks part, in order.</summary>
        Public Sub AddUserTasks(ByVal ParamArray tasks As JumpListTask())
            If tasks Is Nothing Then Throw New ArgumentNullException(NameOf(tasks))
            For Each t As JumpListTask In tasks
                If t Is Nothing Then Throw New ArgumentNullException(NameOf(tasks), "A task is Nothing.")
            Next
            SyncLock m_Tasks
                m_Tasks.AddRange(tasks)
            End SyncLock
        End Sub

        ''' <summary>Which system category is shown besides the tasks.</summary>
        Public Property KnownCategoryToDisplay As JumpListKnownCategoryType
            Get
                Return m_Category
            End Get
            Set(ByVal value As JumpListKnownCategoryType)
                If Not [Enum].IsDefined(GetType(JumpListKnownCategoryType), value) Then Throw New ArgumentOutOfRangeException(NameOf(value))
                m_Category = value
            End Set
        End Property

        ''' <summary>Makes this list's tasks and category the ones the taskbar shows.</summary>
        Public Sub Refresh()
            Dim snapshot As JumpListTask()
            SyncLock m_Tasks
                snapshot = m_Tasks.ToArray()
            End SyncLock
            SyncLock s_Lock
                s_ShownTasks = New ReadOnlyCollection(Of JumpListTask)(snapshot)
                s_ShownCategory = m_Category
            End SyncLock
        End Sub

        ''' <summary>The user tasks gathered in this list, in order.</summary>
        Public ReadOnly Property UserTasks As ReadOnlyCollection(Of JumpListTask)
            Get
                SyncLock m_Tasks
                    Return New ReadOnlyCollection(Of JumpListTask)(m_Tasks.ToArray())
                End SyncLock
            End Get
        End Property

        ''' <summary>The tasks the taskbar shows: those of the list last refreshed.</summary>
        Public Shared ReadOnly Property ShownTasks As ReadOnlyCollection(Of JumpListTask)
            Get
                SyncLock s_Lock
                    Return s_ShownTasks
                End SyncLock
            End Get
        End Property

        ''' <summary>The system category the taskbar shows: that of the list last refreshed.</summary>
        Public Shared ReadOnly Property ShownKnownCategory As JumpListKnownCategoryType
            Get
                SyncLock s_Lock
                    Return s_ShownCategory
                End SyncLock
            End Get
        End Property
    End Class

End Namespace
