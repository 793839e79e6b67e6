''' <summary>
''' Network options of the profile the connection reads: the reconnect wait after a refused or a reset connection
''' (RefusedReconnect, ResetReconnect; DefaultReconnect after any other drop), and the UDP plug (UDPPlug: no
''' UDPPINGRESPONSE, so the server marks the user as without UDP).
''' </summary>
Partial Public Class BnetClient

    ' The reconnect wait the last lost connection asks for; 0 for the default one.
    Private LostWait As UInteger

    ''' <summary>Notes which wait a lost connection asks for: a refused or reset socket has its own.</summary>
    Private Sub NoteLost(ByVal ex As Exception)
        Dim se As Net.Sockets.SocketException = TryCast(If(TryCast(ex, Net.Sockets.SocketException), ex.InnerException), Net.Sockets.SocketException)
        LostWait = 0
        If se Is Nothing Then Exit Sub
        Select Case se.SocketErrorCode
            Case Net.Sockets.SocketError.ConnectionRefused : LostWait = _Config.RefusedReconnect
            Case Net.Sockets.SocketError.ConnectionReset : LostWait = _Config.ResetReconnect
        End Select
    End Sub

    ''' <summary>The seconds of the reconnect countdown after this drop.</summary>
    Private Function ReconnectWait() As UShort
        Dim Wait As UInteger = If(LostWait > 0, LostWait, _Config.DefaultReconnect)
        LostWait = 0
        Return CUShort(Math.Min(Math.Max(Wait, 1UI), UShort.MaxValue))
    End Function

    ''' <summary>0x14: the UDP code 'bnet', as after a passed UDP test.</summary>
    Private Sub SendUdpPingResponse()
        Dim p As New BNCSPacket(BNCS_UDPPINGRESPONSE)
        p.InsertUInt32(&H626E6574UI)
        Send(p)
    End Sub

End Class
