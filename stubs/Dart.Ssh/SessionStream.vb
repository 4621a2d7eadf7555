' Stand-in for Dart.Ssh.SessionStream and Dart.Ssh.Data (outside library): the shell of an Ssh session as a
' Stream, over SSH.NET's ShellStream.

Imports System.IO
Imports Renci.SshNet

''' <summary>
''' Reads wait at most ReadTimeout milliseconds (-1: no limit): Read(delimiter) then throws TimeoutException,
''' Read(buffer) IOException; Read(buffer) on a closed shell with nothing left returns 0 (the end).
''' </summary>
Public Class SessionStream
    Inherits Stream

    Private ReadOnly _shell As ShellStream
    Private _closed As Boolean
    Private _readTimeout As Integer = System.Threading.Timeout.Infinite

    Friend Sub New(shell As ShellStream)
        _shell = shell
        AddHandler _shell.Closed, Sub() _closed = True
    End Sub

    Public Overrides Property ReadTimeout As Integer
        Get
            Return _readTimeout
        End Get
        Set(value As Integer)
            _readTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Reads until delimiter (the prompt) has arrived and returns the text up to and including it. The
    ''' second argument is not used (the callers pass "").
    ''' </summary>
    Public Overloads Function Read(delimiter As String, unused As String) As Data
        Dim text As String = _shell.Expect(delimiter, TimeSpan.FromMilliseconds(_readTimeout), -1)
        If text Is Nothing Then
            Throw New TimeoutException(String.Format("'{0}' was not received within {1} ms.", delimiter, _readTimeout))
        End If
        Return New Data(text)
    End Function

    ''' <summary>Sends text to the shell.</summary>
    Public Overloads Sub Write(text As String)
        _shell.Write(text)
        _shell.Flush()
    End Sub

    ''' <summary>Returns what has arrived, waiting for something to arrive.</summary>
    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While Not _shell.DataAvailable
            If _closed Then Return 0
            If _readTimeout >= 0 AndAlso watch.ElapsedMilliseconds >= _readTimeout Then
                ' As a NetworkStream does on its read timeout.
                Throw New IOException(String.Format("Nothing was received within {0} ms.", _readTimeout), New TimeoutException())
            End If
            System.Threading.Thread.Sleep(10)
        End While
        Return _shell.Read(buffer, offset, count)
    End Function

    Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
        _shell.Write(buffer, offset, count)
        _shell.Flush()
    End Sub

    Public Overrides Sub Flush()
        _shell.Flush()
    End Sub

    Public Overrides ReadOnly Property CanRead As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanTimeout As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property Length As Long
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Throw New NotSupportedException()
        End Get
        Set(value As Long)
            Throw New NotSupportedException()
        End Set
    End Property

    Public Overrides Function Seek(offset As Long, origin As SeekOrigin) As Long
        Throw New NotSupportedException()
    End Function

    Public Overrides Sub SetLength(value As Long)
        Throw New NotSupportedException()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then _shell.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class

''' <summary>Text read from a SessionStream.</summary>
Public Class Data

    Private ReadOnly _text As String

    Friend Sub New(text As String)
        _text = text
    End Sub

    Public Overrides Function ToString() As String
        Return _text
    End Function

End Class
