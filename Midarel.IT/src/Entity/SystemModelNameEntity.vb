' Pairs a country type with the collection of supported models and forwards its lookups to that
' collection. The constructor creates the collection and exposes it only through a read-only
' property, so callers and the XML serializer fill it in place rather than replacing it.
Imports System.Xml.Serialization
Namespace Entity
    Public Class SystemModelNameEntity
        Private _correspondenceModelCollection As CorrespondenceModelCollection
        ''' <summary>国別機能</summary>
        Public Property CountryType As CountryTypes = CountryTypes.Unknown
        <XmlArrayItem(GetType(CorrespondenceModel))>
        Public ReadOnly Property CorrespondenceModels() As CorrespondenceModelCollection
            Get
                Return _correspondenceModelCollection
            End Get
        End Property

        Public Sub New()
            ' Creating the collection here, the only assignment to the field, keeps the property
            ' from returning Nothing, which the forwarding methods below rely on.
            _correspondenceModelCollection = New CorrespondenceModelCollection
        End Sub

        Public Function GetCorrespondenceModel(ByVal systemType As SystemTypes, ByVal no As Integer) As CorrespondenceModel
            Return Me._correspondenceModelCollection.GetCorrespondenceModel(systemType, no)
        End Function

        Public Function GetCorrespondenceModelCollection(ByVal systemType As SystemTypes) As CorrespondenceModelCollection
            Return Me._correspondenceModelCollection.GetCorrespondenceModelCollection(systemType)
        End Function

        Public Function GetDefaultModel(ByVal systemType As SystemTypes) As CorrespondenceModel
            Return Me._correspondenceModelCollection.GetDefaultModel(systemType)
        End Function

    End Class

End Namespace
