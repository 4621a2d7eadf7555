' Stand-in for PSC.Framework.Net.Sockets.Ping (outside framework): ICMP echo through System.Net.NetworkInformation.Ping.
Imports System.Net.NetworkInformation

Namespace Net.Sockets

    Public Class Ping

        ''' <summary>Time to wait for the echo reply, in milliseconds.</summary>
        Private Const Timeout As Integer = 5000

        Public Function Send(address As String) As PingReply
            Using sender As New System.Net.NetworkInformation.Ping()
                Return sender.Send(address, Timeout)
            End Using
        End Function

    End Class

End Namespace
