Imports System.Reflection
Imports Midarel.Entity

Namespace Calculater
    ''' <summary>
    ''' 係数計算クラス
    ''' </summary>
    ''' <remarks>
    ''' The values the file managers write for "calculate…" template items: values of an indoor
    ''' unit's group (a parent unit and its child units, or a single unit alone), the outdoor unit
    ''' on the unit's refrigerant line, and the outdoor heaters shared out over the indoor units of
    ''' the line by their horse power.
    ''' </remarks>
    Public Class CoefficientCalculater

        Private ReadOnly _settings As Midarel.Entity.Settings
        Private ReadOnly _equipment As EquipmentEntity

        Public Sub New(ByVal settings As Midarel.Entity.Settings, ByVal equipment As EquipmentEntity)
            _settings = settings
            _equipment = equipment
        End Sub

#Region "Group"
        ''' <summary>
        ''' The outdoor heater share of the unit's group: the heaters of the outdoor unit times the
        ''' group's horse power over the horse power of all indoor units on the outdoor unit's line.
        ''' A unit with no outdoor unit of its own line takes the whole heater of its outdoor model.
        ''' </summary>
        Public Function GetGroupOutdoorHeater(ByVal indoor As IndoorSetting) As Double
            Dim heater As Double = Me.GetOutdoorHeater(indoor)
            If heater = 0 Then Return 0

            Dim outdoor As OutdoorSetting = _settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
            If outdoor Is Nothing Then Return heater

            Dim lineHorsePower As Double = Me.SumIndoor(_settings.ZoneSetting.GetConnectedIndoorList(outdoor, False), "HorsePower")
            If lineHorsePower = 0 Then Return 0
            Return heater * Me.SumIndoor(Me.GetGroup(indoor), "HorsePower") / lineHorsePower
        End Function

        ''' <summary>
        ''' The sum over the unit's group of the indoor capacity value with the given name (e.g.
        ''' "HorsePower", "PowerConsumption").
        ''' </summary>
        Public Function GetGroupValue(ByVal name As String, ByVal indoor As IndoorSetting) As Double
            Return Me.SumIndoor(Me.GetGroup(indoor), name)
        End Function

        ''' <summary>
        ''' The general purpose interface coefficients (indoor plus outdoor part) summed over the
        ''' unit's group.
        ''' </summary>
        Public Function GetGroupInterfaceCoefficient(ByVal indoor As IndoorSetting) As Double
            Dim total As Double = 0
            For Each unit As IndoorSetting In Me.GetGroup(indoor)
                total += unit.GeneralPurposeInterfaceIndoor + unit.GeneralPurposeInterfaceOutdoor
            Next
            Return total
        End Function

        ''' <summary>
        ''' The coefficient of each unit when the group's consumption is shared out equally:
        ''' 1 divided by the number of units in the group.
        ''' </summary>
        Public Function GetGroupCoefficientEquality(ByVal indoor As IndoorSetting) As Double
            Dim count As Integer = Me.GetGroup(indoor).Count
            If count = 0 Then Return 0
            Return 1.0R / count
        End Function
#End Region

#Region "Outdoor"
        ''' <summary>The horse power of the outdoor model of the unit; 0 when there is none.</summary>
        Public Function GetOutdoorHorsePower(ByVal indoor As IndoorSetting) As Double
            Dim capacity As OutdoorCapacity = Me.GetOutdoorCapacity(indoor)
            If capacity Is Nothing Then Return 0
            Return capacity.HorsePower
        End Function

        ''' <summary>The sum of the heaters 1 to 3 of the outdoor model of the unit.</summary>
        Public Function GetOutdoorHeater(ByVal indoor As IndoorSetting) As Double
            Return GetHeater(Me.GetOutdoorCapacity(indoor), 0)
        End Function

        ''' <summary>Heater 1, 2 or 3 of the outdoor model of the unit; any other number gives the sum.</summary>
        Public Function GetOutdoorHeater(ByVal indoor As IndoorSetting, ByVal heaterNo As Integer) As Double
            Return GetHeater(Me.GetOutdoorCapacity(indoor), heaterNo)
        End Function

        ''' <summary>
        ''' The case heater of an outdoor entry: heater 1, 2 or 3 of its outdoor model when the text
        ''' ends with that number, otherwise the sum of its heaters.
        ''' </summary>
        Public Function GetCaseHeater(ByVal outdoor As OutdoorSetting, ByVal heater As String) As Double
            Dim capacity As OutdoorCapacity = _equipment.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
            Dim heaterNo As Integer = 0
            If Not String.IsNullOrEmpty(heater) Then Integer.TryParse(heater.Substring(heater.Length - 1), heaterNo)
            Return GetHeater(capacity, heaterNo)
        End Function
#End Region

#Region "Helpers"
        ''' <summary>The parent unit and its children for a unit of a multi group, else the unit alone.</summary>
        Private Function GetGroup(ByVal indoor As IndoorSetting) As List(Of IndoorSetting)
            If Not indoor.IsMulti Then Return New List(Of IndoorSetting)({indoor})
            Return _settings.ZoneSetting.GetFamilyGroupAll(indoor)
        End Function

        ''' <summary>
        ''' The outdoor model of the unit: that of the outdoor unit on its line, or for a unit that
        ''' stands for its own outdoor unit, the outdoor model its indoor model names.
        ''' </summary>
        Private Function GetOutdoorCapacity(ByVal indoor As IndoorSetting) As OutdoorCapacity
            Dim outdoor As OutdoorSetting = _settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
            If outdoor IsNot Nothing Then
                Return _equipment.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
            End If
            Dim capacity As IndoorCapacity = _equipment.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)
            If capacity Is Nothing OrElse capacity.OutdoorNo = 0 Then Return Nothing
            Return _equipment.GetOutdoorCapacity(CInt(indoor.UnitType), capacity.OutdoorNo)
        End Function

        Private Shared Function GetHeater(ByVal capacity As OutdoorCapacity, ByVal heaterNo As Integer) As Double
            If capacity Is Nothing Then Return 0
            Select Case heaterNo
                Case 1
                    Return capacity.Heater1
                Case 2
                    Return capacity.Heater2
                Case 3
                    Return capacity.Heater3
                Case Else
                    Return capacity.Heater1 + capacity.Heater2 + capacity.Heater3
            End Select
        End Function

        ''' <summary>The sum of an indoor capacity value (by property name, any case) over the units.</summary>
        Private Function SumIndoor(ByVal units As List(Of IndoorSetting), ByVal name As String) As Double
            Dim prop As PropertyInfo = GetType(IndoorCapacity).GetProperty(name.Trim(), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If prop Is Nothing Then
                Throw New ArgumentException(String.Format("The indoor capacity has no value ""{0}"".", name), "name")
            End If
            Dim total As Double = 0
            For Each unit As IndoorSetting In units
                Dim capacity As IndoorCapacity = _equipment.GetIndoorCapacity(CInt(unit.ModelType), unit.CapacityNo)
                If capacity IsNot Nothing Then total += Convert.ToDouble(prop.GetValue(capacity, Nothing))
            Next
            Return total
        End Function
#End Region

    End Class
End Namespace
