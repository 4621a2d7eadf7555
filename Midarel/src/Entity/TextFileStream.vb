Imports System.IO
Imports System.Text

Namespace Entity

    ''' <summary>
    ''' Base of the text files the jobs keep beside and inside their archives: a file path (read
    ''' when it exists, written anew) or a stream (read from its start; it stays open). Every
    ''' system uses the same UTF-8 layout of these files, so the template given with them (the
    ''' system's template file or its system type) does not change it.
    ''' </summary>
    Public MustInherit Class TextFileStream
        Implements IDisposable

        Private ReadOnly _path As String
        Private ReadOnly _stream As Stream

        Protected Sub New(ByVal path As String, ByVal template As Object)
            _path = path
            Me.Template = template
        End Sub

        Protected Sub New(ByVal stream As Stream, ByVal template As Object)
            _stream = stream
            Me.Template = template
        End Sub

        ''' <summary>The template the caller named (see the class remarks).</summary>
        Public ReadOnly Property Template As Object

        ''' <summary>The lines of the file or stream; none when the file does not exist.</summary>
        Protected Function ReadLines() As List(Of String)
            Dim lines As New List(Of String)()
            Dim reader As StreamReader
            If _stream IsNot Nothing Then
                If _stream.CanSeek Then _stream.Seek(0, SeekOrigin.Begin)
                reader = New StreamReader(_stream, Encoding.UTF8, True, 4096, True)
            ElseIf _path IsNot Nothing AndAlso IO.File.Exists(_path) Then
                reader = New StreamReader(_path, Encoding.UTF8, True)
            Else
                Return lines
            End If
            Using reader
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    If line.Length > 0 Then lines.Add(line)
                Loop
            End Using
            Return lines
        End Function

        ''' <summary>Writes lines as the whole file (or into the stream at its position).</summary>
        Protected Sub WriteLines(ByVal lines As IEnumerable(Of String))
            Dim writer As StreamWriter
            If _stream IsNot Nothing Then
                writer = New StreamWriter(_stream, New UTF8Encoding(False), 4096, True)
            Else
                Dim folder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(_path))
                IO.Directory.CreateDirectory(folder)
                writer = New StreamWriter(_path, False, New UTF8Encoding(False))
            End If
            Using writer
                For Each line As String In lines
                    writer.WriteLine(line)
                Next
            End Using
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
