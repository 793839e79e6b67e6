Imports System.Runtime.InteropServices

''' <summary>
''' Windows API declarations used by frmChessBoard (window flashing) and ListViewWithIcons (list-view items).
''' </summary>
Friend NotInheritable Class NativeMethods

    Public Enum FlashInfoStates As UInteger
        FLASHW_STOP = 0
        FLASHW_CAPTION = 1
        FLASHW_TRAY = 2
        FLASHW_ALL = 3
        FLASHW_TIMER = 4
        FLASHW_TIMERNOFG = 12
    End Enum

    <StructLayout(LayoutKind.Sequential)>
    Public Structure FLASHWINFO
        Public cbSize As UInteger
        Public hwnd As IntPtr
        Public dwFlags As FlashInfoStates
        Public uCount As UInteger
        Public dwTimeout As UInteger
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Structure LV_ITEM
        Public mask As Integer
        Public iItem As Integer
        Public iSubItem As Integer
        Public state As Integer
        Public stateMask As Integer
        Public pszText As String
        Public cchTextMax As Integer
        Public iImage As Integer
        Public lParam As IntPtr
    End Structure

    <DllImport("user32.dll")>
    Public Shared Function FlashWindowEx(ByRef pwfi As FLASHWINFO) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

End Class
