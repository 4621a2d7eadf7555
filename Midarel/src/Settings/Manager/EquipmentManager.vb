Imports System.Configuration
Imports System.IO
Imports System.Xml.Serialization
Imports Midarel.Entity

Namespace Manager

    ''' <summary>
    ''' Reads the equipment master: the file named by the application setting "Model" (relative to
    ''' the application folder), the XML form of an EquipmentCollection that holds one
    ''' EquipmentEntity per frequency and customer.
    ''' </summary>
    Public Class EquipmentManager

        Public Const SettingKey As String = "Model"

        ''' <summary>
        ''' The equipment of the frequency and customer (case-insensitive). When the customer has no
        ''' entry, the first entry of the frequency; when the frequency has none, an empty equipment.
        ''' </summary>
        Public Function Read(ByVal frequency As Integer, ByVal customer As String) As EquipmentEntity
            Dim path As String = ConfigurationManager.AppSettings(SettingKey)
            If String.IsNullOrEmpty(path) Then
                Throw New ConfigurationErrorsException(String.Format("The application setting ""{0}"" is missing.", SettingKey))
            End If
            Return Me.Read(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, path), frequency, customer)
        End Function

        ''' <summary>The equipment of the frequency and customer from the given master file.</summary>
        Public Function Read(ByVal path As String, ByVal frequency As Integer, ByVal customer As String) As EquipmentEntity
            Dim collection As EquipmentCollection
            Dim serializer As New XmlSerializer(GetType(EquipmentCollection))
            Using stream As New FileStream(path, FileMode.Open, FileAccess.Read)
                collection = DirectCast(serializer.Deserialize(stream), EquipmentCollection)
            End Using

            Dim sameFrequency As List(Of EquipmentEntity) = collection.FindAll(Function(x) x.Frequency = frequency)
            Dim result As EquipmentEntity = sameFrequency.Find(Function(x) String.Equals(x.Customer, customer, StringComparison.OrdinalIgnoreCase))
            If result Is Nothing AndAlso sameFrequency.Count > 0 Then result = sameFrequency(0)
            If result Is Nothing Then result = New EquipmentEntity With {.Frequency = frequency, .Customer = customer}
            Return result
        End Function

    End Class

End Namespace
