' Stand-in for the taskbar library's IconReference (namespace Microsoft.WindowsAPICodePack.Shell):
' an icon named by the file that holds it and the icon's index in that file.
Namespace Microsoft.WindowsAPICodePack.Shell

    ''' <summary>An icon in a file: the file (exe, dll, ico) and the icon's index in it.</summary>
    Public Structure IconReference
        Private ReadOnly m_ModuleName As String
        Private ReadOnly m_ResourceId As Integer

        Public Sub New(ByVal moduleName As String, ByVal resourceId As Integer)
            If String.IsNullOrEmpty(moduleName) Then Throw New ArgumentNullException(NameOf(moduleName))
            m_ModuleName = moduleName
            m_ResourceId = resourceId
        End Sub

        ''' <summary>The file holding the icon.</summary>
        Public ReadOnly Property ModuleName As String
            Get
                Return m_ModuleName
            End Get
        End Property

        ''' <summary>The index of the icon in the file.</summary>
        Public ReadOnly Property ResourceId As Integer
            Get
                Return m_ResourceId
            End Get
        End Property
    End Structure

End Namespace
