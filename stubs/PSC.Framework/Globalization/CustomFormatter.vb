' Stand-in for PSC.Framework.Globalization.Formatter.CustomFormatter (outside framework): the display format the designers give the Basic* controls.

Namespace Globalization.Formatter

    Public Class CustomFormatter

        ''' <summary>Composite format pattern ("{0:...}" or a plain format string); empty = the text as it is.</summary>
        Public Property FormatPattern As String = String.Empty

    End Class

End Namespace
