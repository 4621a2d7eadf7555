' Typed collection of DefNoEntity items that adds only a parameterless constructor.
Imports PSC.Framework.Collections

Namespace Entity
    Public Class DefNoCollection
        Inherits GenericCollection(Of DefNoEntity)

        Public Sub New()
            MyBase.New()
        End Sub

    End Class
End Namespace
