Imports System.IO
Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' Deep copies of the settings entities, made by an XML round trip so that a copy holds
    ''' exactly what a saved file would.
    ''' </summary>
    Friend Module EntityCloner

        Public Function DeepClone(Of T)(ByVal source As T) As T
            If source Is Nothing Then Return Nothing
            Dim serializer As New XmlSerializer(source.GetType())
            Using stream As New MemoryStream()
                serializer.Serialize(stream, source)
                stream.Position = 0
                Return DirectCast(serializer.Deserialize(stream), T)
            End Using
        End Function

    End Module

End Namespace
