Imports System.Net.Sockets

Namespace Connects


    Public MustInherit Class Constants
        Public Shared ReadOnly HeaderLength As Integer = &H5

        ''' <summary>
        ''' 78 bytes, the same as DeviceSearcher.ReceiveLength. The model name follows right after.
        ''' </summary>
        Public Shared ReadOnly WholeLength As Integer = &H4E

        Public Shared ReadOnly EthernetLocation As Integer = &HE

        ''' <summary>
        ''' Offset 40. Each interface block is 12 bytes, so this one ends at byte 52.
        ''' </summary>
        Public Shared ReadOnly WiFiLocation As Integer = &H28

        ''' <summary>
        ''' 11 bytes, the length of the model name MulticastMultiSearcher detects ("BMS-IWF0320").
        ''' </summary>
        Public Shared ReadOnly ModelNameLength As Integer = &HB
    End Class


End Namespace
