' Stand-in for PSC.Framework.Net.INetDevice, ProtocolException and SegmentedStream (outside framework): the device marker of the script events, the error of the FTP/Telnet layer, and the text reader over a remote-login session.
Imports System.IO
Imports System.Text

Namespace Net

    ''' <summary>A device that scripts run against (the project's ServerEntity).</summary>
    Public Interface INetDevice
    End Interface

    ''' <summary>A protocol error; Message starts with the server's reply (e.g. "550 ...").</summary>
    <Serializable()>
    Public Class ProtocolException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

    ''' <summary>Reads the text a remote-login session has sent, one received segment at a time.</summary>
    Public Class SegmentedStream

        Private ReadOnly _baseStream As Stream
        Private _decoder As Decoder
        Private _pending As String = String.Empty

        Public Sub New(baseStream As Stream)
            Me.New(baseStream, Encoding.ASCII)
        End Sub

        Public Sub New(baseStream As Stream, encoding As Encoding)
            _baseStream = baseStream
            Me.Encoding = encoding
        End Sub

        ''' <summary>Charset of the text; setting it starts a new decoder.</summary>
        Public Property Encoding As Encoding
            Get
                Return _encoding
            End Get
            Set(value As Encoding)
                _encoding = value
                _decoder = value.GetDecoder()
            End Set
        End Property
        Private _encoding As Encoding

        ''' <summary>
        ''' Waits for the next data (up to the session's read timeout) and returns it as text.
        ''' Throws IOException on a timeout and EndOfStreamException when the peer has closed.
        ''' </summary>
        Public Function Read() As String
            If _pending.Length > 0 Then
                Dim text As String = _pending
                _pending = String.Empty
                Return text
            End If
            Dim buffer(4095) As Byte
            Dim count As Integer = _baseStream.Read(buffer, 0, buffer.Length)
            If count = 0 Then Throw New EndOfStreamException("The remote host closed the connection.")
            Dim chars(_decoder.GetCharCount(buffer, 0, count) - 1) As Char
            _decoder.GetChars(buffer, 0, count, chars, 0)
            Return New String(chars)
        End Function

        ' Gives text back, so that the next Read returns it first.
        Friend Sub Unread(text As String)
            _pending = text & _pending
        End Sub

    End Class

End Namespace
