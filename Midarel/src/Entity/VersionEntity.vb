Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>One software package of the version list: the archive that holds a system's version.</summary>
    <XmlType("Version")>
    Public Class VersionEntity

        <XmlAttribute()>
        Public Property SystemType As SystemTypes

        ''' <summary>The version text the device reports (e.g. "1.23" or "unicenterall").</summary>
        <XmlAttribute("Version")>
        Public Property Value As String

        ''' <summary>The package archive, relative to the program folder.</summary>
        <XmlAttribute()>
        Public Property Path As String

    End Class

    ''' <summary>The version list.</summary>
    <XmlRoot("VersionCollection")>
    Public Class VersionCollection

        <XmlElement("Version")>
        Public Property Items As New List(Of VersionEntity)()

    End Class

End Namespace
