' Loads and saves the corresponding-model entity as XML, by default from the file named by the
' CorrespondenceModel app setting under the application path, or from a path given to the
' constructor or to each call.
Imports Midarel.IT.Entity
Imports PSC.Framework.Serialization
Imports PSC.Framework.Util

Namespace Manager

''' <summary>
''' 対応モデルファイルを操作するためのクラスです。
''' </summary>
Public Class CorrespondenceModelManager

    Private _path As String

    Public Sub New()
        ' Path.Combine joins a relative setting value to the application folder; an absolute value
        ' replaces that folder.
        _path = System.IO.Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("CorrespondenceModel"))
    End Sub

    Public Sub New(ByVal path As String)
        _path = path
    End Sub

    Public Function Read() As SystemModelNameEntity
        Return Read(_path)
    End Function

    Public Function Read(ByVal path As String) As SystemModelNameEntity

        Dim Deserializer As New XmlFileSerializer(Of SystemModelNameEntity)

        Read = Deserializer.Deserialize(path)

        ' A Nothing result becomes InvalidOperationException, so Read never returns Nothing.
        If Read Is Nothing Then
            Throw New InvalidOperationException()
        End If

    End Function

    Public Sub Write(ByVal collection As SystemModelNameEntity)
        Write(_path, collection)
    End Sub

    Public Sub Write(ByVal path As String, ByVal collection As SystemModelNameEntity)
        Dim Serializer As New XmlFileSerializer(Of SystemModelNameEntity)
        ' Writes the whole entity to the given path.
        Serializer.Serialize(path, collection)
    End Sub

End Class

End Namespace
