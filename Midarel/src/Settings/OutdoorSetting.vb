Namespace Entity

    ''' <summary>
    ''' One outdoor unit of the outdoor sheet.
    ''' </summary>
    Public Class OutdoorSetting
        Implements IComparable(Of OutdoorSetting)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The outdoor unit that a custom or single indoor unit stands for: it takes the indoor
        ''' unit's connection and the model of the outdoor capacity.
        ''' </summary>
        Public Sub New(ByVal indoor As IndoorSetting, ByVal indoorCapacity As IndoorCapacity, ByVal outdoorCapacity As OutdoorCapacity)
            Me.Server = indoor.Server
            Me.InterfaceNo = indoor.InterfaceNo
            Me.LineAddress = indoor.LineAddress
            Me.UnitName = indoor.UnitName
            Me.UnitType = indoor.UnitType
            Me.IsCustom = indoor.IsCustom
            Me.IsGeneric = indoor.IsGeneric
            Me.FileWrite = indoor.FileWrite
            Me.PowerMeterChannel = indoor.PowerMeterChannel
            If outdoorCapacity IsNot Nothing Then
                Me.CapacityNo = outdoorCapacity.No
                Me.ModelName = outdoorCapacity.Name
            ElseIf indoorCapacity IsNot Nothing Then
                Me.ModelName = indoorCapacity.Name
            End If
        End Sub

        ''' <summary>Unit number.</summary>
        Public Property No As Integer
        Public Property ParentID As Integer
        Public Property ModelNo As Integer
        Public Property UnitName As String = String.Empty
        Public Property ModelName As String = String.Empty
        ''' <summary>Model names of a combined unit.</summary>
        Public Property CombinatedModel As String = String.Empty
        Public Property UnitType As UnitTypes = UnitTypes.none
        Public Property CapacityNo As Integer
        Public Property IsCustom As Boolean
        Public Property IsGeneric As Boolean
        Public Property IsMulti As Boolean
        Public Property IsParent As Boolean
        Public Property Server As Integer
        Public Property InterfaceNo As Integer
        Public Property LineAddress As Integer
        Public Property LocalSerialNo As Integer
        ''' <summary>ModelID of the indoor unit the entry was made from (derived entries).</summary>
        Public Property IndoorSerialNo As Integer
        Public Property PowerMeterChannel As Integer
        Public Property FileWrite As Permissions = Permissions.Enable
        Public Property DemandAlarmSetting As New DemandAlarmCollection

        Public Function Clone() As OutdoorSetting
            Return DeepClone(Me)
        End Function

        ''' <summary>Orders by server, interface, line address, then unit number.</summary>
        Public Function CompareTo(ByVal other As OutdoorSetting) As Integer Implements IComparable(Of OutdoorSetting).CompareTo
            If other Is Nothing Then Return 1
            Dim result As Integer = Me.Server.CompareTo(other.Server)
            If result = 0 Then result = Me.InterfaceNo.CompareTo(other.InterfaceNo)
            If result = 0 Then result = Me.LineAddress.CompareTo(other.LineAddress)
            If result = 0 Then result = Me.No.CompareTo(other.No)
            Return result
        End Function

    End Class

    Public Class OutdoorSettingCollection
        Inherits List(Of OutdoorSetting)

        ''' <summary>The outdoor unit with the number, or Nothing.</summary>
        Public Function GetOutdoorSetting(ByVal no As Integer) As OutdoorSetting
            Return Me.Find(Function(x) x.No = no)
        End Function

        ''' <summary>The next free unit number (highest number + 1).</summary>
        Public Function GetNewUnitNo() As Integer
            Dim max As Integer = 0
            For Each item As OutdoorSetting In Me
                max = Math.Max(max, item.No)
            Next
            Return max + 1
        End Function

        Public Function GetOutdoorListToInterface(ByVal serverNo As Integer, ByVal interfaceNo As Integer) As List(Of OutdoorSetting)
            Return Me.FindAll(Function(x) x.Server = serverNo AndAlso x.InterfaceNo = interfaceNo)
        End Function

        ''' <summary>
        ''' The outdoor unit on the indoor unit's refrigerant line (same server, interface and line
        ''' address), or Nothing.
        ''' </summary>
        Public Function GetConnectedOutdoorSetting(ByVal indoor As IndoorSetting) As OutdoorSetting
            Return Me.Find(Function(x) x.Server = indoor.Server AndAlso x.InterfaceNo = indoor.InterfaceNo AndAlso x.LineAddress = indoor.LineAddress)
        End Function

        ''' <summary>
        ''' Outdoor units of a server: the registered ones, then one entry for every single
        ''' (non-multi) indoor unit of the server whose model has an outdoor capacity.
        ''' </summary>
        Public Function GetOutdoorListToServer(ByVal serverNo As Integer, ByVal equipment As EquipmentEntity, ByVal zone As ZoneComposite) As List(Of OutdoorSetting)
            Dim list As List(Of OutdoorSetting) = Me.FindAll(Function(x) x.Server = serverNo)
            If equipment Is Nothing OrElse zone Is Nothing Then Return list
            For Each indoor As IndoorSetting In zone.GetIndoorListToServer(serverNo)
                If indoor.IsMulti Then Continue For
                Dim indoorCapacity As IndoorCapacity = equipment.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                If indoorCapacity Is Nothing Then Continue For
                Dim outdoorCapacity As OutdoorCapacity = equipment.GetOutdoorCapacity(indoor.UnitType, indoorCapacity.OutdoorNo)
                If outdoorCapacity Is Nothing Then Continue For
                Dim outdoor As New OutdoorSetting(indoor, indoorCapacity, outdoorCapacity)
                outdoor.No = indoor.OutdoorUnitNo
                outdoor.LocalSerialNo = indoor.OutdoorLocalSerialNo
                outdoor.IndoorSerialNo = indoor.ModelID
                list.Add(outdoor)
            Next
            Return list
        End Function

    End Class

End Namespace
