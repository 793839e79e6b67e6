' Stand-in for FreeImage's .NET wrapper (namespace FreeImageAPI). The project calls one member,
' FreeImageEngine.Version (frmMain), which is handed on to Debian's native libfreeimage.so.3
' (FreeImage_GetVersion). When the native library is missing, the call throws
' DllNotFoundException, which frmMain reports.

Namespace FreeImageAPI

    Public NotInheritable Class FreeImageEngine

        <DllImport("libfreeimage.so.3")>
        Private Shared Function FreeImage_GetVersion() As IntPtr
        End Function

        Private Sub New()
        End Sub

        ''' <summary>The native library's own version string, for example "3.18.0".</summary>
        Public Shared ReadOnly Property Version As String
            Get
                Return Marshal.PtrToStringAnsi(FreeImage_GetVersion())
            End Get
        End Property

    End Class

End Namespace
