' Holds the selected equipment and project for a view model, and collects outdoor capacities for a
' set of unit types from the equipment's outdoor models.
Imports Midarel.Entity

Namespace Entity
    ''' <summary>
    ''' View-Model 備份用資訊類
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Parameter
        ''' <summary>
        ''' 設備資訊物件
        ''' </summary>
        ''' <remarks></remarks>
        Public Property EquipmentEntity() As EquipmentEntity

        ''' <summary>
        ''' 工事
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ProjectEntity() As ProjectEntity = New ProjectEntity

        ''' <summary>
        ''' 按選定設備類型,提取全部室外機能力性能列表
        ''' </summary>
        ''' <param name="types">設備類型</param>
        ''' <returns>能力列表</returns>
        ''' <remarks></remarks>
        Public Function GetOutdoorCapacites(ByVal types As UnitTypes) _
            As List(Of OutdoorCapacity)

            Dim rt As New List(Of OutdoorCapacity)

            ' With no equipment selected, an empty list is returned, never Nothing.
            If EquipmentEntity Is Nothing Then
                Return rt
            End If

            For Each t As UnitTypes In [Enum].GetValues(GetType(UnitTypes))
                ' A type passes when all of its bits are set in types, so types can combine
                ' several flags; a member with value 0 would pass every time.
                If (types And t) = t Then
                    Dim model As OutdoorModel = Me.EquipmentEntity.GetOutdoorModel(t)
                    If model IsNot Nothing Then
                        ' Capacities of each matching type are appended in enum value order.
                        rt.AddRange(model.Capacity.ToArray())
                    End If
                End If
            Next

            Return rt
        End Function

        ''' <summary>
        ''' システムモード名称
        ''' </summary>
        Public Property SystemModelNameEntity() As SystemModelNameEntity
    End Class

End Namespace
