Imports System.IO
Imports System.Text
Imports Midarel.Entity

Namespace Manager

    ''' <summary>
    ''' Converts the report files a job fetches into files the PC reads: the text is taken in the
    ''' encoding of the system's files (BMS list) and written as UTF-8 into the work directory,
    ''' under a folder named after the report type (e.g. Daily\20240510.csv).
    ''' </summary>
    Public Class ReportFileManager

        Private _sourceEncoding As Encoding = New UTF8Encoding(False)

        Public Property WorkDirectory As String

        ''' <summary>Takes the file encoding of systemType (a SystemTypes) from the BMS list; UTF-8 when the list has no entry.</summary>
        Public Sub Load(ByVal systemType As Object)
            Dim bms As BmsEntity = New BmsManager().GetBmsEntity(CType(systemType, SystemTypes))
            _sourceEncoding = If(bms Is Nothing, New UTF8Encoding(False), bms.Encoding)
        End Sub

        ''' <summary>Converts the local file fileName (relative to the work directory).</summary>
        Public Sub Output(ByVal fileName As Object, ByVal reportType As Object)
            Dim source As String = Path.Combine(WorkDirectory, LocalName(CStr(fileName)).TrimStart(Path.DirectorySeparatorChar))
            Using stream As New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.Read)
                Output(fileName, reportType, stream)
            End Using
        End Sub

        ''' <summary>Converts the report fileName whose content is stream (read from its start; the stream stays open).</summary>
        Public Sub Output(ByVal fileName As Object, ByVal reportType As Object, ByVal stream As Object)
            Dim input As Stream = CType(stream, Stream)
            Dim kind As ReportType = CType(reportType, ReportType)
            Dim folder As String = Path.Combine(WorkDirectory, kind.ToString())
            Directory.CreateDirectory(folder)
            Dim target As String = Path.Combine(folder, Path.GetFileName(LocalName(CStr(fileName))))
            If input.CanSeek Then input.Seek(0, SeekOrigin.Begin)
            Dim data As Byte() = New Byte(CInt(input.Length - input.Position) - 1) {}
            Dim read As Integer = 0
            While read < data.Length
                Dim count As Integer = input.Read(data, read, data.Length - read)
                If count = 0 Then Exit While
                read += count
            End While
            Dim text As String = _sourceEncoding.GetString(data, 0, read)
            IO.File.WriteAllText(target, text, New UTF8Encoding(True))
            If input.CanSeek Then input.Seek(0, SeekOrigin.Begin)
        End Sub

        Private Shared Function LocalName(ByVal fileName As String) As String
            Return fileName.Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
        End Function

    End Class

End Namespace
