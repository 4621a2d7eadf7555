' Stand-in for the value types of PSC.Framework.Net.Ftp (outside framework): EntryType, FileType, FtpCommand, FtpFileStatus, FtpFile, FtpRequest, Invoke and Response.
Imports System.IO
Imports System.Text

Namespace Net.Ftp

    ''' <summary>Kind of a listed entry.</summary>
    Public Enum EntryType
        Unknown
        File
        Directory
        SymbolicLink
    End Enum

    ''' <summary>Transfer type (TYPE A / TYPE I).</summary>
    Public Enum FileType
        Ascii
        Binary
    End Enum

    ''' <summary>The FTP commands FtpClient.Invoke sends.</summary>
    Public Enum FtpCommand
        ''' <summary>CWD</summary>
        ChangeDirectory
        ''' <summary>DELE</summary>
        Delete
        ''' <summary>NLST</summary>
        DoList
        ''' <summary>LIST</summary>
        ListDetails
        ''' <summary>MKD</summary>
        MakeDirectory
        ''' <summary>MKD</summary>
        CreateDirectory
        ''' <summary>MKD</summary>
        DoMakeDirectory
        ''' <summary>RMD</summary>
        RemoveDirectory
        ''' <summary>STAT</summary>
        Stat
    End Enum

    ''' <summary>Outcome of one file operation.</summary>
    Public Enum FtpFileStatus
        Success
        Complete
        Deleted
        DirectoryEmpty
    End Enum

    ''' <summary>One transferred or deleted file.</summary>
    Public Class FtpFile

        Public Sub New(localFileName As String, remoteFileName As String, length As Long, count As Integer, status As FtpFileStatus)
            Me.LocalFileName = localFileName
            Me.RemoteFileName = remoteFileName
            Me.Length = length
            Me.Count = count
            Me.Status = status
        End Sub

        Public Sub New(localStream As Stream, remoteFileName As String)
            Me.LocalStream = localStream
            Me.RemoteFileName = remoteFileName
        End Sub

        Public Sub New(remoteFileName As String, status As FtpFileStatus)
            Me.RemoteFileName = remoteFileName
            Me.Status = status
        End Sub

        Friend Sub New(localStream As Stream, remoteFileName As String, length As Long, status As FtpFileStatus)
            Me.LocalStream = localStream
            Me.RemoteFileName = remoteFileName
            Me.Length = length
            Me.Count = CInt(Math.Min(length, Integer.MaxValue))
            Me.Status = status
        End Sub

        Public ReadOnly Property LocalFileName As String
        Public ReadOnly Property LocalStream As Stream
        Public ReadOnly Property RemoteFileName As String
        ''' <summary>Byte length of the file.</summary>
        Public ReadOnly Property Length As Long
        ''' <summary>Bytes moved over the connection for this file (the callers add them up as traffic).</summary>
        Public ReadOnly Property Count As Integer
        Public ReadOnly Property Status As FtpFileStatus

    End Class

    ''' <summary>The command line of one FtpCommand.</summary>
    Public Class FtpRequest

        Private ReadOnly _text As String

        Private Sub New(text As String, encoding As Encoding)
            _text = text
            Me.Encoding = encoding
        End Sub

        Public Shared Function Create(command As FtpCommand, modifier As String, encoding As Encoding) As FtpRequest
            Dim verb As String = GetVerb(command)
            If String.IsNullOrEmpty(modifier) Then Return New FtpRequest(verb, encoding)
            Return New FtpRequest(verb & " " & modifier, encoding)
        End Function

        Friend Shared Function GetVerb(command As FtpCommand) As String
            Select Case command
                Case FtpCommand.ChangeDirectory : Return "CWD"
                Case FtpCommand.Delete : Return "DELE"
                Case FtpCommand.DoList : Return "NLST"
                Case FtpCommand.ListDetails : Return "LIST"
                Case FtpCommand.MakeDirectory, FtpCommand.CreateDirectory, FtpCommand.DoMakeDirectory : Return "MKD"
                Case FtpCommand.RemoveDirectory : Return "RMD"
                Case FtpCommand.Stat : Return "STAT"
            End Select
            Throw New ArgumentOutOfRangeException("command")
        End Function

        Friend ReadOnly Property Encoding As Encoding

        ''' <summary>Every command of FtpCommand works on a logged-in session.</summary>
        Public ReadOnly Property RequireAuthentication As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>The bytes sent on the control connection (the line and CRLF).</summary>
        Friend Function GetBytes() As Byte()
            Return Encoding.GetBytes(_text & vbCrLf)
        End Function

        Public Overrides Function ToString() As String
            Return _text
        End Function

    End Class

    ''' <summary>A reply of the server: the code and the text of all its lines.</summary>
    Public Class Response

        Public Sub New(text As String)
            Me.Text = If(text, String.Empty)
            Dim code As Integer
            If Me.Text.Length >= 3 AndAlso Integer.TryParse(Me.Text.Substring(0, 3), code) Then Me.Code = code
        End Sub

        ''' <summary>Reply code (0 when the text carries none).</summary>
        Public ReadOnly Property Code As Integer

        Public ReadOnly Property Text As String

        Public Overrides Function ToString() As String
            Return Text
        End Function

    End Class

    ''' <summary>One command sent and the reply it got.</summary>
    Public Class Invoke

        Public Sub New(request As String, response As Response)
            Me.Request = request
            Me.Response = response
        End Sub

        Public ReadOnly Property Request As String
        Public ReadOnly Property Response As Response

    End Class

End Namespace
