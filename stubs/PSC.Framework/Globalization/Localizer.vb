' Stand-in for PSC.Framework.Globalization.Localizer.CultureEntity and ResourceItem (outside framework): the culture record of a form and the items of the localized combo-box lists.

Namespace Globalization.Localizer

    ''' <summary>The culture of the UI and the localizable texts of a form's controls (saved as XML).</summary>
    Public Class CultureEntity

        ''' <summary>Culture name ("en", "ja", ...).</summary>
        Public Property Name As String

        Public Property ControlResource As Object

    End Class

    ''' <summary>One entry of a localized list: the value and the text shown for it.</summary>
    Public Class ResourceItem

        Public Property Value As Object

        Public Property Content As String

        Public Overrides Function ToString() As String
            Return Content
        End Function

    End Class

End Namespace
