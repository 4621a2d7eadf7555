' Gives the limit of indoor units for a settings object by system type, and the per-family
' multiplier. BACnet systems use 64 for the TCCIF_BACnet server type and 128 otherwise. When the
' all-units count is requested and BACnet counts per family, that limit is multiplied by 8. Any
' system type not listed gets 256.
Imports Midarel.SFC.Entity

Namespace Utility
Public Class ConstUtility

    Private Const IndoorMaxUnitToServer As Integer = 256
    Private Const IndoorMaxUnitToServerTsc As Integer = 512
    Private Const IndoorMaxUnitToServerCm As Integer = 128
    Private Const IndoorMaxUnitToServerBac As Integer = 128
    Private Const IndoorMaxUnitToServerBacIF As Integer = 64
    Private Const IndoorMaxUnitToServerMultiRemote As Integer = 128
    Private Const IndoorMaxUnitToServerWifiControl As Integer = 32
    Private Const IndoorMaxFamily As Integer = 8

    ''' <summary>
    ''' Equivalent to passing isALL False, so the per-family multiplier never applies.
    ''' </summary>
    Public Shared Function GetMaxIndoor(ByVal settings As Midarel.Entity.Settings) As Integer
        Return GetMaxIndoor(settings, False)
    End Function

    '全数指定の倍率
    Public Shared Function GetMaxIndoor(ByVal settings As Midarel.Entity.Settings, ByVal isALL As Boolean) As Integer
        Dim maxIndoor As Integer = 0
        Select Case settings.SystemType
            Case SystemTypes.MultiNormal, SystemTypes.MultiLtnc, SystemTypes.Multi2Pipe5Cr, SystemTypes.TCTc
                maxIndoor = IndoorMaxUnitToServerTsc
            Case SystemTypes.MultiMulti, SystemTypes.MultiCmb, SystemTypes.MultiHp, SystemTypes.MultiHr
                maxIndoor = IndoorMaxUnitToServerCm
            Case SystemTypes.BacnetSys, SystemTypes.BACnet
                Select Case settings.ServerType
                    Case ServerTypes.TCCIF_BACnet
                        maxIndoor = IndoorMaxUnitToServerBacIF
                    Case Else
                        maxIndoor = IndoorMaxUnitToServerBac

                End Select
                '背倍
                If isALL AndAlso settings.BACnetSetting.IndoorCountType = IndoorCountTypes.PerFamily Then
                    maxIndoor = maxIndoor * IndoorMaxFamily
                End If
            Case SystemTypes.MultiremoteSys, SystemTypes.MultiRemote
                maxIndoor = IndoorMaxUnitToServerMultiRemote
            Case SystemTypes.WifiControl
                maxIndoor = IndoorMaxUnitToServerWifiControl
            Case Else
                maxIndoor = IndoorMaxUnitToServer
        End Select
        Return maxIndoor
    End Function

    Public Shared Function GetMaxFamily() As Integer
        Return IndoorMaxFamily
    End Function


End Class
End Namespace
