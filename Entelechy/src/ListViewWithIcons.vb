''' <summary>
''' A ListView that turns on double buffering and, once its window handle exists, passes a message
''' carrying a set of extended-style bits to its own WndProc. AddIconToSubitem sets an image-list
''' index on a single cell through a direct user32 SendMessage call.
''' </summary>
Public Class ListViewWithIcons
    Inherits ListView
    'LVM_FIRST = &H1000 = 4096
    Const LVM_FIRST = &H1000
    'LVM_GETITEM = LVM_FIRST + 5 = 4101
    Const LVM_GETITEM = LVM_FIRST + 5
    'LVM_SETITEM = LVM_FIRST + 6 = 4102
    Const LVM_SETITEM = LVM_FIRST + 6

    'LVIF_TEXT = &H1 = 1
    Const LVIF_TEXT = &H1
    'LVIF_IMAGE = &H2 = 2
    Const LVIF_IMAGE = &H2

    'LVW_FIRST = &H1000 = 4096
    Const LVW_FIRST = &H1000
    'LVM_GETEXTENDEDLISTVIEWSTYLE = LVW_FIRST + 54 = 4150
    Const LVM_GETEXTENDEDLISTVIEWSTYLE = LVW_FIRST + 54
    'Whole-row selection.
    Const LVS_EX_FULLROWSELECT = &H20
    'One click activation.
    Const LVS_EX_ONECLICKACTIVATE = &H40
    ''' <summary>
    ''' Each extended-style bit is a distinct power of two, so the sum built when the handle is
    ''' created equals their bitwise OR: &amp;H20 + &amp;H1 + &amp;H2 + &amp;H4 + &amp;H8 = &amp;H2F
    ''' (47).
    ''' </summary>
    Const LVS_EX_GRIDLINES = &H1
    Const LVS_EX_SUBITEMIMAGES = &H2
    Const LVS_EX_CHECKBOXES = &H4
    Const LVS_EX_TRACKSELECT = &H8
    Const LVS_EX_HEADERDRAGDROP = &H10

    Private Updating As Boolean

    ''' <summary>
    ''' The LV_ITEM is passed ByRef, so the message receives the address of the structure rather
    ''' than a copy of its fields.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInteger, ByVal wParam As IntPtr, ByRef lParam As NativeMethods.LV_ITEM) As IntPtr

    Sub New()
        Me.DoubleBuffered = True
    End Sub

    Private Sub ListViewWithIcons_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        ' Turn on switches
        Dim msg As New Message
        msg.HWnd = Handle
        msg.Msg = LVM_GETEXTENDEDLISTVIEWSTYLE
        msg.LParam = CType(LVS_EX_FULLROWSELECT + _
             LVS_EX_GRIDLINES + _
            LVS_EX_SUBITEMIMAGES + _
            LVS_EX_CHECKBOXES + _
            LVS_EX_TRACKSELECT, IntPtr)
        msg.WParam = IntPtr.Zero
        WndProc(msg)
    End Sub

    Public Sub AddIconToSubitem(ByVal row As Integer, ByVal col As Integer, ByVal icon_num As Integer)
        ' Set up the LVITEM.
        Dim item As New NativeMethods.LV_ITEM()
        ' row and col are zero-based item and subitem indexes, and col 0 addresses the item
        ' itself.
        item.iItem = row
        item.iSubItem = col
        ' With only LVIF_IMAGE in the mask, just iImage is applied and the cell's text stays as it
        ' is.
        item.mask = LVIF_IMAGE
        item.iImage = icon_num
        SendMessage(Me.Handle, LVM_SETITEM, IntPtr.Zero, item)
    End Sub
End Class
