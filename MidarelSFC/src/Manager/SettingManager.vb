' Loads and saves the Settings object as an XML file through the framework's XmlFileSerializer.
Imports Midarel.Entity
Namespace Manager
    Public Class SettingManager
        ''' <summary>
        ''' 読込み
        ''' </summary>
        Public Function Read(ByVal path As String) As Settings
            Dim serializer As New PSC.Framework.Serialization.XmlFileSerializer(Of Settings)
            Dim result As Settings = Nothing
            Try
                ' Any exception during deserialization is swallowed, so a missing or malformed
                ' file makes Read return Nothing.
                result = serializer.Deserialize(path)
            Catch ex As Exception

            End Try

            Return result
        End Function

        ''' <summary>
        ''' 上書き保存する
        ''' </summary>
        Public Sub Write(ByVal path As String, ByVal settings As Settings)
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()    'バージョン情報

            ' Stamps the caller's settings object with the product name and the executing
            ' assembly's version before saving, so the object changes as well as the file.
            settings.ProductName = String.Format("{0} {1}", My.Application.Info.ProductName, asm.GetName.Version.ToString)
            Dim serializer As New PSC.Framework.Serialization.XmlFileSerializer(Of Settings)
            serializer.Serialize(path, settings)

        End Sub


    End Class
End Namespace
