Imports System.Xml.Serialization

Namespace Entity

    ''' <summary>
    ''' The equipment master of one frequency and customer: outdoor models (numbered by unit
    ''' type) and indoor models (numbered by model type) with their capacities.
    ''' </summary>
    Public Class EquipmentEntity

        ''' <summary>Power frequency (50 or 60 Hz) the models are sold for.</summary>
        <XmlAttribute()>
        Public Property Frequency As Integer

        ''' <summary>Customer (market) name, e.g. "Normal", "Europe".</summary>
        <XmlAttribute()>
        Public Property Customer As String = String.Empty

        Public Property Outdoor As New List(Of OutdoorModel)

        Public Property Indoor As New List(Of IndoorModel)

        Public Property ParameterTables As New List(Of ParameterTable)

        ''' <summary>The indoor model with the number (model type), or Nothing.</summary>
        Public Function GetIndoorModel(ByVal modelType As Integer) As IndoorModel
            Return Me.Indoor.Find(Function(x) x.No = modelType)
        End Function

        ''' <summary>The outdoor model with the number (unit type), or Nothing.</summary>
        Public Function GetOutdoorModel(ByVal unitType As Integer) As OutdoorModel
            Return Me.Outdoor.Find(Function(x) x.No = unitType)
        End Function

        ''' <summary>The capacity of an indoor model, or Nothing.</summary>
        Public Function GetIndoorCapacity(ByVal modelType As Integer, ByVal capacityNo As Integer) As IndoorCapacity
            Dim model As IndoorModel = Me.GetIndoorModel(modelType)
            If model Is Nothing Then Return Nothing
            Return model.Capacity.Find(Function(x) x.No = capacityNo)
        End Function

        ''' <summary>
        ''' The capacities of an indoor model that can be connected to the unit type (the
        ''' capacity's unit type holds the unit type's bits).
        ''' </summary>
        Public Function GetIndoorCapacityCollection(ByVal unitType As Integer, ByVal modelType As Integer) As IndoorCapacityCollection
            Dim result As New IndoorCapacityCollection
            Dim model As IndoorModel = Me.GetIndoorModel(modelType)
            If model Is Nothing Then Return result
            For Each capacity As IndoorCapacity In model.Capacity
                If (CInt(capacity.UnitType) And unitType) = unitType Then
                    result.Add(capacity)
                End If
            Next
            Return result
        End Function

        ''' <summary>The capacity of an outdoor model, or Nothing.</summary>
        Public Function GetOutdoorCapacity(ByVal unitType As Integer, ByVal capacityNo As Integer) As OutdoorCapacity
            Dim model As OutdoorModel = Me.GetOutdoorModel(unitType)
            If model Is Nothing Then Return Nothing
            Return model.Capacity.Find(Function(x) x.No = capacityNo)
        End Function

        ''' <summary>The parameter table with the management number, or Nothing.</summary>
        Public Function GetParameterTable(ByVal managementNo As Integer) As ParameterTable
            Return Me.ParameterTables.Find(Function(x) x.ManagementNo = managementNo)
        End Function

    End Class

    ''' <summary>
    ''' The equipment masters of all frequencies and customers (the equipment master file).
    ''' </summary>
    Public Class EquipmentCollection
        Inherits List(Of EquipmentEntity)
    End Class

    ''' <summary>An indoor model series; its number is the model type.</summary>
    Public Class IndoorModel
        Implements IComparable(Of IndoorModel)

        <XmlAttribute()>
        Public Property No As Integer
        <XmlAttribute()>
        Public Property Name As String = String.Empty
        Public Property Capacity As New List(Of IndoorCapacity)

        Public Function CompareTo(ByVal other As IndoorModel) As Integer Implements IComparable(Of IndoorModel).CompareTo
            If other Is Nothing Then Return 1
            Return Me.No.CompareTo(other.No)
        End Function
    End Class

    ''' <summary>An outdoor model series; its number is the unit type.</summary>
    Public Class OutdoorModel
        Implements IComparable(Of OutdoorModel)

        <XmlAttribute()>
        Public Property No As Integer
        <XmlAttribute()>
        Public Property Name As String = String.Empty
        Public Property Capacity As New List(Of OutdoorCapacity)

        Public Function CompareTo(ByVal other As OutdoorModel) As Integer Implements IComparable(Of OutdoorModel).CompareTo
            If other Is Nothing Then Return 1
            Return Me.No.CompareTo(other.No)
        End Function
    End Class

    ''' <summary>One indoor model (capacity) of a series.</summary>
    Public Class IndoorCapacity
        Implements IComparable(Of IndoorCapacity)

        <XmlAttribute()>
        Public Property No As Integer
        <XmlAttribute()>
        Public Property Name As String = String.Empty
        ''' <summary>Unit types the model can be connected to (flags of UnitTypes values).</summary>
        Public Property UnitType As UnitTypes
        Public Property CustomType As CustomTypes = CustomTypes.None
        Public Property CustomCombination As CustomCombinations = CustomCombinations.None
        Public Property HorsePower As Double
        Public Property PowerConsumption As Double
        ''' <summary>Capacity number of the outdoor model the indoor model stands for; 0 = none.</summary>
        Public Property OutdoorNo As Integer
        Public Property ManagementNo As Integer
        Public Property CombinedModel As New List(Of String)

        Public Function CompareTo(ByVal other As IndoorCapacity) As Integer Implements IComparable(Of IndoorCapacity).CompareTo
            If other Is Nothing Then Return 1
            Return Me.No.CompareTo(other.No)
        End Function

        ''' <summary>The name: the model select dialogs show the capacity in a cell and find it by its name.</summary>
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    Public Class IndoorCapacityCollection
        Inherits List(Of IndoorCapacity)
    End Class

    ''' <summary>One outdoor model (capacity) of a series.</summary>
    Public Class OutdoorCapacity
        Implements IComparable(Of OutdoorCapacity)

        <XmlAttribute()>
        Public Property No As Integer
        <XmlAttribute()>
        Public Property Name As String = String.Empty
        Public Property UnitType As UnitTypes
        Public Property HorsePower As Double
        Public Property Heater1 As Integer
        Public Property Heater2 As Integer
        Public Property Heater3 As Integer
        Public Property ManagementNo As Integer
        Public Property CombinedModel As New List(Of String)

        Public Function CompareTo(ByVal other As OutdoorCapacity) As Integer Implements IComparable(Of OutdoorCapacity).CompareTo
            If other Is Nothing Then Return 1
            Return Me.No.CompareTo(other.No)
        End Function

        ''' <summary>The name: the model select dialogs show the capacity in a cell and find it by its name.</summary>
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
    End Class

    ''' <summary>Communication parameters of a model, found by its management number.</summary>
    Public Class ParameterTable
        <XmlAttribute()>
        Public Property ManagementNo As Integer
        Public Property X1 As Integer
        Public Property X2 As Integer
        ''' <summary>Property codes (EPC) the model answers.</summary>
        Public Property Epc As Integer() = New Integer() {}
    End Class

End Namespace
