' Holds a country type and the full collection of correspondence models, which the XML serializer
' writes as CorrespondenceModel items. Lookups by system type, or by system type and number, go to
' that collection.
Namespace Entity
	Public Class SystemModelNameEntity

		Private _correspondenceModelCollection As CorrespondenceModelCollection

		Public Property CountryType As CountryTypes = Nothing

		''' <summary>
		''' The constructor creates the collection, so this property is never Nothing and callers or
		''' the serializer fill the existing instance.
		''' </summary>
		<Xml.Serialization.XmlArrayItem(GetType(CorrespondenceModel))>
		Public ReadOnly Property CorrespondenceModels As CorrespondenceModelCollection
			Get
				Return _correspondenceModelCollection
			End Get
		End Property

		Public Sub New()
			_correspondenceModelCollection = New CorrespondenceModelCollection
		End Sub

		Public Function GetCorrespondenceModel(systemType As SystemTypes, no As Integer) As CorrespondenceModel
			Return _correspondenceModelCollection.GetCorrespondenceModel(systemType, no)
		End Function

		Public Function GetCorrespondenceModelCollection(systemType As SystemTypes) As CorrespondenceModelCollection
			Return _correspondenceModelCollection.GetCorrespondenceModelCollection(systemType)
		End Function

		Public Function GetDefaultModel(systemType As SystemTypes) As CorrespondenceModel
			Return _correspondenceModelCollection.GetDefaultModel(systemType)
		End Function
	End Class
End Namespace
