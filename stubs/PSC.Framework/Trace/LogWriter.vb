' Stand-in for PSC.Framework.Trace.LogWriter (outside framework): writes trace lines to a named log.

Namespace Trace

    Public Class LogWriter

        ''' <summary>Name of the log; the lines go to the trace listeners under this category.</summary>
        Public Property Name As String = String.Empty

        Public Sub Write(message As String)
            System.Diagnostics.Trace.WriteLine(String.Format("{0:yyyy/MM/dd HH:mm:ss} {1}", DateTime.Now, message), Name)
        End Sub

    End Class

End Namespace
