Imports PSC.Framework.Serialization
Imports Midarel.Entity

Namespace Manager

    ''' <summary>Reads the BMS list (the XML file that app setting "System" names, or the given file).</summary>
    Public Class BmsManager

        Private ReadOnly _path As String

        Public Sub New()
            _path = DataFile.FromSetting("System")
        End Sub

        Public Sub New(ByVal path As String)
            _path = path
        End Sub

        ''' <summary>All entries of the list.</summary>
        Public Function Read() As BmsCollection
            Return New XmlFileSerializer(Of BmsCollection)().Deserialize(_path)
        End Function

        ''' <summary>The entry of systemType that serves every server type (else its first entry), or Nothing.</summary>
        Public Function GetBmsEntity(ByVal systemType As SystemTypes) As BmsEntity
            Dim items As List(Of BmsEntity) = Read().Items
            Return If(items.Find(Function(item) item.SystemType = systemType AndAlso item.ServerType = ServerTypes.Undefined),
                      items.Find(Function(item) item.SystemType = systemType))
        End Function

        ''' <summary>The entry of systemType and serverType, else the one of systemType for every server type, or Nothing.</summary>
        Public Function GetBmsEntity(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes) As BmsEntity
            Dim items As List(Of BmsEntity) = Read().Items
            Return If(items.Find(Function(item) item.SystemType = systemType AndAlso item.ServerType = serverType),
                      items.Find(Function(item) item.SystemType = systemType AndAlso item.ServerType = ServerTypes.Undefined))
        End Function

    End Class

End Namespace
