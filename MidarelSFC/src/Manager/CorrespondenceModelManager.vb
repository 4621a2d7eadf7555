' Loads and saves a SystemModelNameEntity as an XML file through XmlFileSerializer. The
' parameterless constructor builds the path from the application folder and the
' CorrespondenceModel app setting, and the other constructor takes the path as given. Read and
' Write without a path use that stored path. A read that deserializes to Nothing raises
' InvalidOperationException, so callers never receive a null entity.
Imports PSC.Framework.Serialization
Imports PSC.Framework.Util
Imports Midarel.SFC.Entity
Namespace Manager

    Public Class CorrespondenceModelManager

#Region "Field"
        Private _path As String
#End Region

#Region "Constructor"
        Public Sub New()
            ' IO.Path.Combine returns the setting by itself when it is already a rooted path.
            _path = IO.Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("CorrespondenceModel"))
        End Sub

        Public Sub New(ByVal path As String)
            _path = path
        End Sub
#End Region

#Region "Method"
        Public Function Read() As SystemModelNameEntity
            Return Me.Read(_path)
        End Function

        Public Function Read(ByVal path As String) As SystemModelNameEntity
            Dim serializer As New XmlFileSerializer(Of SystemModelNameEntity)
            Dim dest As SystemModelNameEntity

            dest = serializer.Deserialize(path)

            If dest Is Nothing Then Throw New InvalidOperationException()
            Return dest
        End Function

        Public Sub Write(ByVal collection As SystemModelNameEntity)
            Me.Write(_path, collection)
        End Sub

        Public Sub Write(ByVal path As String, ByVal collection As SystemModelNameEntity)
            Dim serializer As New XmlFileSerializer(Of SystemModelNameEntity)
            serializer.Serialize(path, collection)
        End Sub
#End Region

    End Class
End Namespace
