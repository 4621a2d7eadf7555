' Base for searchers that send the Data probe to RemotePort and turn a reply of ReceiveLength
' bytes into a DeviceAddress.
Imports System.Net.Sockets

Namespace Connects

    Public MustInherit Class DeviceSearcher

        Public Shared ReadOnly Data As Byte() = New Byte() {&HFF, &H10, &H48, &H2, &H0}


        Public Shared ReadOnly HeaderLength As Integer = 5

        Public Shared ReadOnly ReceiveLength As Integer = 78

        Public Shared ReadOnly RemotePort As Integer = 31048


        Public MustOverride Function Execute() As DeviceAddress


    End Class

End Namespace
