Namespace Common

    ''' <summary>
    ''' Records exceptions that the programs catch and show as a message: the full text goes to the
    ''' trace listeners (the debug window and any listener of the configuration).
    ''' </summary>
    Public NotInheritable Class Trace

        Private Sub New()
        End Sub

        ''' <summary>Writes the exception with its stack trace as an error.</summary>
        Public Shared Sub Write(ByVal ex As Exception)
            If ex Is Nothing Then Return
            System.Diagnostics.Trace.TraceError(ex.ToString())
        End Sub

    End Class

End Namespace
