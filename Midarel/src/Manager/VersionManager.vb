Imports PSC.Framework.Serialization
Imports Midarel.Entity

Namespace Manager

    ''' <summary>Reads the version list (app setting "Version"): the package archive of each system version.</summary>
    Public Class VersionManager

        Private ReadOnly _path As String
        Private _collection As VersionCollection

        Public Sub New()
            _path = DataFile.FromSetting("Version")
        End Sub

        Public Sub New(ByVal path As String)
            _path = path
        End Sub

        Public Sub Load()
            _collection = New XmlFileSerializer(Of VersionCollection)().Deserialize(_path)
        End Sub

        ''' <summary>The package of systemType at version (case-insensitive), or Nothing.</summary>
        Public Function GetVersion(ByVal systemType As SystemTypes, ByVal version As String) As VersionEntity
            If _collection Is Nothing Then
                Throw New InvalidOperationException("Load the version list first.")
            End If
            Return _collection.Items.Find(Function(item) item.SystemType = systemType AndAlso String.Equals(item.Value, version, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

End Namespace
