Imports Midarel.SFC.Entity

Namespace Manager
    ''' <summary>
    ''' Reads the uploader definition file (the Uploader setting): an XML-serialized
    ''' UploaderCollection that gives, per system type, server type and update value, the
    ''' processes and their orders of an upload.
    ''' </summary>
    Public Class UploaderManager

        ''' <summary>
        ''' Reads the uploader definitions from the file. A file that holds no collection gives
        ''' Nothing; a missing or broken file throws.
        ''' </summary>
        Public Function Read(ByVal path As String) As UploaderCollection
            Dim serializer As New PSC.Framework.Serialization.XmlFileSerializer(Of UploaderCollection)
            Return serializer.Deserialize(path)
        End Function

    End Class
End Namespace
