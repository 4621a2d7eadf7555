' Stand-in for PSC.Framework.Serialization.XmlFileSerializer(Of T) (outside framework): XML serialization of T to and from a file or a stream.
Imports System.IO
Imports System.Xml.Serialization

Namespace Serialization

    Public Class XmlFileSerializer(Of T)

        Private ReadOnly _serializer As New XmlSerializer(GetType(T))

        Public Sub Serialize(path As String, obj As T)
            Using stream As New FileStream(path, FileMode.Create, FileAccess.Write)
                Serialize(stream, obj)
            End Using
        End Sub

        Public Sub Serialize(stream As Stream, obj As T)
            _serializer.Serialize(stream, obj)
        End Sub

        Public Function Deserialize(path As String) As T
            Using stream As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                Return Deserialize(stream)
            End Using
        End Function

        Public Function Deserialize(stream As Stream) As T
            Return CType(_serializer.Deserialize(stream), T)
        End Function

    End Class

End Namespace
