' Stand-in for Dart.Ssh result types and enums (outside library): ConnectionState, CopyMode, CopyResult, RemoveResult.

Public Enum ConnectionState
    Closed
    Connected
End Enum

''' <summary>How Sftp.Get writes the local file; Normal overwrites it.</summary>
Public Enum CopyMode
    Normal
End Enum

''' <summary>Result of Sftp.Get; the callers don't read it.</summary>
Public Class CopyResult
    Friend Sub New()
    End Sub
End Class

''' <summary>One entry removed by Sftp.RemoveDirectory below the removed directory; callers count them.</summary>
Public Class RemoveResult
    Friend Sub New()
    End Sub
End Class
