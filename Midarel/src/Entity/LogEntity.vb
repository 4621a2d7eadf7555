Namespace Entity

    ''' <summary>One line of a file log (backup.txt, trend.txt, skip.txt): a file and how it was handled.</summary>
    Public Class LogEntity

        ''' <summary>The file's name inside the archive or relative to the backup folder, with "/" separators.</summary>
        Public Property FileName As String
        Public Property Size As Decimal
        Public Property LastWriteDate As DateTime
        Public Property IsSuccess As Boolean
        ''' <summary>The file goes back to the device on a restore.</summary>
        Public Property IsRestore As Boolean

    End Class

    ''' <summary>The lines of a file log.</summary>
    Public Class LogCollection
        Inherits List(Of LogEntity)
    End Class

    ''' <summary>One report a device lists as existing (a day, or a month with its serial count).</summary>
    Public Class ActualFileEntity

        Public Property Year As Integer
        Public Property Month As Integer
        Public Property Day As Integer
        ''' <summary>Serial of the monthly report within its month (0: the month's plain report).</summary>
        Public Property Count As Integer
        ''' <summary>The kind of report, taken from the file mapping that listed it.</summary>
        Public Property ReportType As ReportType

    End Class

    ''' <summary>The reports of a device's report list.</summary>
    Public Class ActualFileCollection
        Inherits List(Of ActualFileEntity)
    End Class

End Namespace
