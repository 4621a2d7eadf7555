' Chooses DeviceInterface's byte block; Undefined makes that constructor throw.
Imports System.Net.Sockets

Namespace Connects


    Public Enum NetworkStandard
        Undefined
        Ethernet
        WiFi
    End Enum

End Namespace
