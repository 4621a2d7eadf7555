Namespace Entity

    ''' <summary>
    ''' The billing recipients (demands) that zones and units are assigned to.
    ''' </summary>
    Public Class DemandCollection
        Public Property Demands As New List(Of DemandEntity)

        Public Function Clone() As DemandCollection
            Return DeepClone(Me)
        End Function
    End Class

    Public Class DemandEntity

        Public Sub New()
        End Sub

        Public Sub New(ByVal no As Integer, ByVal name As String)
            Me.No = no
            Me.Name = name
        End Sub

        Public Property No As Integer
        Public Property Name As String = String.Empty
        Public Property TallyClassification As Integer = 1
    End Class

    ''' <summary>
    ''' The demand alarm level of one demand channel for a unit.
    ''' </summary>
    Public Class DemandAlarmEntity
        Public Property ServerNo As Integer
        Public Property InterfaceNo As Integer
        Public Property ChannelNo As Integer
        Public Property DemandAlarm As Integer

        Public Function Clone() As DemandAlarmEntity
            Return DirectCast(Me.MemberwiseClone(), DemandAlarmEntity)
        End Function
    End Class

    Public Class DemandAlarmCollection
        Inherits List(Of DemandAlarmEntity)

        ''' <summary>The entry for the key's channel (server, interface, channel), or Nothing.</summary>
        Public Function GetEntity(ByVal key As DemandAlarmEntity) As DemandAlarmEntity
            If key Is Nothing Then Return Nothing
            Return Me.Find(Function(x) x.ServerNo = key.ServerNo AndAlso x.InterfaceNo = key.InterfaceNo AndAlso x.ChannelNo = key.ChannelNo)
        End Function
    End Class

End Namespace
