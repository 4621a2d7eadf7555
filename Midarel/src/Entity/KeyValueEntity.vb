Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>One named option of a data file entry (e.g. the BMS list's "Default" or "TrendFileEnabled").</summary>
    Public Class KeyValueEntity

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String, ByVal value As String)
            Me.Key = key
            Me.Value = value
        End Sub

        <XmlAttribute()>
        Public Property Key As String

        <XmlAttribute()>
        Public Property Value As String

    End Class

    ''' <summary>The options of a data file entry.</summary>
    Public Class KeyValueCollection
        Inherits List(Of KeyValueEntity)

        ''' <summary>The first option named key (case-sensitive), or Nothing.</summary>
        Public Function GetKeyValueEntity(ByVal key As String) As KeyValueEntity
            Return Me.Find(Function(item) String.Equals(item.Key, key, StringComparison.Ordinal))
        End Function

    End Class

End Namespace
