Imports System.Text
Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' The defaults of one building management system (system type and server type) as the BMS
    ''' list gives them: the device's default address, the code pages of its files, the template of
    ''' its data files and named options. An entry without ServerType (Undefined) serves every
    ''' server type of its system that has no entry of its own.
    ''' </summary>
    <XmlType("Bms")>
    Public Class BmsEntity

        <XmlAttribute()>
        Public Property SystemType As SystemTypes

        <XmlAttribute()>
        Public Property ServerType As ServerTypes

        <XmlAttribute()>
        Public Property CountryType As CountryTypes

        <XmlAttribute()>
        Public Property DefaultIpAddress As String

        <XmlAttribute()>
        Public Property DefaultNetMask As String

        <XmlAttribute()>
        Public Property DefaultGateway As String

        <XmlAttribute()>
        Public Property DefaultSmtpPort As Integer

        <XmlAttribute()>
        Public Property DefaultPop3Port As Integer

        ''' <summary>Code page name of the device's file system (the FTP charset); it must be set for FTP jobs.</summary>
        <XmlAttribute()>
        Public Property SystemCharset As String

        ''' <summary>Name of the text encoding of the device's files (attribute Encoding); UTF-8 when absent.</summary>
        <XmlAttribute("Encoding")>
        Public Property EncodingName As String

        ''' <summary>The text encoding of the device's files.</summary>
        <XmlIgnore()>
        Public Property Encoding As System.Text.Encoding
            Get
                If String.IsNullOrEmpty(EncodingName) Then
                    Return New System.Text.UTF8Encoding(False)
                End If
                Return System.Text.Encoding.GetEncoding(EncodingName)
            End Get
            Set(ByVal value As System.Text.Encoding)
                EncodingName = If(value Is Nothing, Nothing, value.WebName)
            End Set
        End Property

        ''' <summary>The template file of the system's data files, relative to the program folder.</summary>
        <XmlAttribute()>
        Public Property TemplateFilePath As String

        <XmlAttribute()>
        Public Property AddressFilePath As String

        <XmlAttribute()>
        Public Property FileExtension As String

        ''' <summary>Characters that names must not contain.</summary>
        <XmlAttribute()>
        Public Property ExclusionString As String

        <XmlElement("DefaultAddress")>
        Public Property DefaultAddress As New List(Of String)()

        <XmlElement("ConnectableOutdoorUnit")>
        Public Property ConnectableOutdoorUnit As New List(Of UnitTypes)()

        <XmlElement("ConnectableIndoorUnit")>
        Public Property ConnectableIndoorUnit As New List(Of UnitTypes)()

        <XmlElement("ConnectableIndoorModel")>
        Public Property ConnectableIndoorModel As New List(Of ModelTypes)()

        <XmlElement("Option")>
        Public Property Options As New KeyValueCollection()

    End Class

    ''' <summary>The BMS list: one entry per system (and server type).</summary>
    <XmlRoot("BmsCollection")>
    Public Class BmsCollection

        <XmlElement("Bms")>
        Public Property Items As New List(Of BmsEntity)()

    End Class

End Namespace
