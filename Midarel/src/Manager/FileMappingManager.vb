Imports System.Xml.Serialization
Imports PSC.Framework.Serialization
Imports Midarel.Entity

Namespace Manager

    ''' <summary>
    ''' Reads the file-mapping file (app setting "Mapping"): per identifier (a script step's
    ''' "assemble" name or a truncate group's Value) the file mappings of that step.
    ''' </summary>
    Public Class FileMappingManager

        Private ReadOnly _path As String
        Private _document As FileMappingDocument

        Public Sub New()
            _path = DataFile.FromSetting("Mapping")
        End Sub

        Public Sub New(ByVal path As String)
            _path = path
        End Sub

        Public Sub Load()
            _document = New XmlFileSerializer(Of FileMappingDocument)().Deserialize(_path)
        End Sub

        ''' <summary>The mappings of identifier (case-sensitive); empty when the file has none.</summary>
        Public Function GetFileMapping(ByVal identifier As String) As FileMappingCollection
            If _document Is Nothing Then
                Throw New InvalidOperationException("Load the file mappings first.")
            End If
            Dim group As FileMappingGroup = _document.Items.Find(Function(item) String.Equals(item.Identifier, identifier, StringComparison.Ordinal))
            Return If(group Is Nothing, New FileMappingCollection(), group.Items)
        End Function

    End Class

    ''' <summary>The file-mapping file: &lt;Mappings&gt;&lt;Mapping Identifier="..."&gt;&lt;FileMapping .../&gt;...</summary>
    <XmlRoot("Mappings")>
    Public Class FileMappingDocument

        <XmlElement("Mapping")>
        Public Property Items As New List(Of FileMappingGroup)()

    End Class

    ''' <summary>The mappings of one identifier.</summary>
    <XmlType("Mapping")>
    Public Class FileMappingGroup

        <XmlAttribute()>
        Public Property Identifier As String

        <XmlElement("FileMapping")>
        Public Property Items As New FileMappingCollection()

    End Class

End Namespace
