''' <summary>
''' The account's friends list as the server keeps it: 0x65 FRIENDSLIST after entering chat, then 0x66 FRIENDSUPDATE,
''' 0x67 FRIENDSADD, 0x68 FRIENDSREMOVE and 0x69 FRIENDSPOSITION (the server sends these after /f a, /f r and as friends
''' come and go). IsFriend answers from it.
''' </summary>
Partial Public Class BnetClient

    ''' <summary>One friend: Status 1 mutual, 2 do not disturb, 4 away; Location 0 offline, 1 not in chat, 2 in chat, 3 in a game.</summary>
    Public Class cFriend
        Public Account As String
        Public Status As Byte
        Public Location As Byte
        Public Product As UInteger
        Public LocationName As String
    End Class

    Private ReadOnly Friends As New List(Of cFriend)

    Public Function IsFriend(ByVal Account As String) As Boolean
        Return Friends.Exists(Function(f) String.Equals(f.Account, Account, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Sub OnFriendsList(ByVal r As BNCSReader)
        Friends.Clear()
        Dim Count As Integer = r.ReadByte
        For i As Integer = 1 To Count
            Friends.Add(New cFriend With {.Account = r.ReadCString, .Status = r.ReadByte, .Location = r.ReadByte, .Product = r.ReadUInt32, .LocationName = r.ReadCString})
        Next
    End Sub

    Private Sub OnFriendsAdd(ByVal r As BNCSReader)
        Friends.Add(New cFriend With {.Account = r.ReadCString, .Location = r.ReadByte, .Status = r.ReadByte, .Product = r.ReadUInt32, .LocationName = r.ReadCString})
    End Sub

    Private Sub OnFriendsUpdate(ByVal r As BNCSReader)
        Dim i As Integer = r.ReadByte
        If i >= Friends.Count Then Exit Sub
        With Friends(i)
            .Location = r.ReadByte
            .Status = r.ReadByte
            .Product = r.ReadUInt32
            .LocationName = r.ReadCString
        End With
    End Sub

    Private Sub OnFriendsRemove(ByVal r As BNCSReader)
        Dim i As Integer = r.ReadByte
        If i < Friends.Count Then Friends.RemoveAt(i)
    End Sub

    Private Sub OnFriendsPosition(ByVal r As BNCSReader)
        Dim Old As Integer = r.ReadByte, [New] As Integer = r.ReadByte
        If Old < Friends.Count AndAlso [New] < Friends.Count Then
            Dim f As cFriend = Friends(Old)
            Friends.RemoveAt(Old)
            Friends.Insert([New], f)
        End If
    End Sub

End Class
