Imports System.Globalization
Imports System.IO
Imports Midarel.Entity

Namespace Entity

    ''' <summary>
    ''' A file log (backup.txt, trend.txt, skip.txt): one line per file, tab-separated: name ("/"
    ''' separators), size in bytes, last write time (yyyy/MM/dd HH:mm:ss), success (1/0), restore (1/0).
    ''' </summary>
    Public Class LogStream
        Inherits TextFileStream

        Private Const DateFormat As String = "yyyy/MM/dd HH:mm:ss"

        Public Sub New(ByVal path As String, ByVal template As Object)
            MyBase.New(path, template)
        End Sub

        Public Sub New(ByVal stream As Stream, ByVal template As Object)
            MyBase.New(stream, template)
        End Sub

        ''' <summary>Adds the lines of the log to collection.</summary>
        ''' <exception cref="FormatException">A line is not a log line.</exception>
        Public Sub Read(ByVal collection As LogCollection)
            For Each line As String In ReadLines()
                Dim fields As String() = line.Split(ControlChars.Tab)
                If fields.Length < 5 Then
                    Throw New FormatException("Not a log line: " & line)
                End If
                Dim entity As New LogEntity()
                entity.FileName = fields(0)
                entity.Size = Decimal.Parse(fields(1), CultureInfo.InvariantCulture)
                entity.LastWriteDate = DateTime.ParseExact(fields(2), DateFormat, CultureInfo.InvariantCulture)
                entity.IsSuccess = fields(3) = "1"
                entity.IsRestore = fields(4) = "1"
                collection.Add(entity)
            Next
        End Sub

        ''' <summary>Writes collection as the whole log.</summary>
        Public Sub Write(ByVal collection As LogCollection)
            Dim lines As New List(Of String)()
            For Each entity As LogEntity In collection
                lines.Add(String.Join(ControlChars.Tab, New String() {
                    entity.FileName,
                    entity.Size.ToString(CultureInfo.InvariantCulture),
                    entity.LastWriteDate.ToString(DateFormat, CultureInfo.InvariantCulture),
                    If(entity.IsSuccess, "1", "0"),
                    If(entity.IsRestore, "1", "0")}))
            Next
            WriteLines(lines)
        End Sub

    End Class

End Namespace
