Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' One step of an upload process: an object (file, folder, ...) to send, by name or pattern,
    ''' with optional conditions in SubValue ("SERVER,Property,Value" or "EXISTONLY").
    ''' </summary>
    Public Class OrderEntity
        <XmlAttribute()>
        Public Property ObjectType As ObjectTypes
        Public Property Name As String = String.Empty
        <XmlArrayItem("string")>
        Public Property SubValue As New List(Of String)
    End Class

    ''' <summary>
    ''' File mappings grouped by identifier (the mapping file).
    ''' </summary>
    <XmlRoot("OrganizeCollection")>
    Public Class OrganizeCollection
        Inherits List(Of OrganizeEntity)

        ''' <summary>All groups (the collection itself).</summary>
        <XmlIgnore()>
        Public ReadOnly Property Items As List(Of OrganizeEntity)
            Get
                Return Me
            End Get
        End Property
    End Class

    Public Class OrganizeEntity
        <XmlAttribute()>
        Public Property Identifier As String = String.Empty
        Public Property Items As New FileMappingCollection
    End Class

    ''' <summary>
    ''' What the setting tool does with a mapped file.
    ''' </summary>
    <Flags()>
    Public Enum FileOperationSetting
        None = 0
        Deployment = 1
        Deletion = 2
        Recent = 4
    End Enum

End Namespace
