' Collects, as private constants, the unit-count ceilings, batch-copy sizes and sheet row
' positions of a system configuration window that inherits BaseWindow. It also holds the window's
' model-default, settings and secret-mode state and its designer-declared controls. Most limits
' come as a plain value plus Tsc, Cm or Bac variants, giving each variant its own ceiling for the
' same quantity. Being Const, the values are fixed at build time and take no per-instance storage.
Imports System.ComponentModel
Imports PSC.Framework.Common
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.Entity
Imports SFC.Common.Properties
Imports Midarel.SFC.BACNet.Entity

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "Field"
    ''' <summary>
    ''' The four outdoor ceilings fall step by step: 2048 plain, 512 for Tsc, 128 for Cm and 64 for
    ''' Bac.
    ''' </summary>
    Private Const OutdoorMaxUnit As Integer = 2048                          '室外機最大台数(設定上の最大値)
    Private Const OutdoorMaxUnitTsc As Integer = 512                          '室外機最大台数(設定上の最大値)
    Private Const OutdoorMaxUnitCm As Integer = 128                          '室外機最大台数(設定上の最大値)
    Private Const OutdoorMaxUnitBac As Integer = 64


    ''' <summary>
    ''' The Obsolete attribute turns any reference to this constant into a build warning carrying
    ''' its message, which points callers to Sheets; OutdoorMaxParentUnitBac below carries the same
    ''' mark.
    ''' </summary>
    <Obsolete("Sheetsを利用する用にする")>
    Private Const OutdoorMaxParentUnit As Integer = 48                      '室外機の連結全台数(Sheetsを利用する用にする)
    Private Const OutdoorMaxParentUnitTsc As Integer = 24                      '室外機の連結全台数
    Private Const OutdoorMaxParentUnitCm As Integer = 48                      '室外機の連結全台数
    <Obsolete("Sheetsを利用する用にする")>
    Private Const OutdoorMaxParentUnitBac As Integer = 64                      '室外機の連結全台数
    Private Const OutdoorMaxSerialNo As Integer = 512                      '室外機の接続台数
    Private Const OutdoorMaxSerialNoTsc As Integer = 512                      '室外機の接続台数
    ''' <summary>
    ''' A compressed-type Tsc setup is capped at 192, well under the 512 that both the plain and the
    ''' Tsc serial-number limits allow.
    ''' </summary>
    Private Const OutdoorMaxSerialNoTscCT As Integer = 192                      '室外機の接続台数（TSC・圧縮タイプ）
    Private Const OutdoorMaxSerialNoCm As Integer = 48                      '室外機の接続台数（CT側）
    Private Const OutdoorMaxSerialNoBac As Integer = 67
    Private Const IndoorMaxUnitToServer As Integer = 256                    'サーバ接続用の室内機最大台数
    Private Const IndoorMaxUnitToServerTsc As Integer = 512                    'サーバ接続用の室内機最大台数
    Private Const IndoorMaxUnitToServerCm As Integer = 128                    'サーバ接続用の室内機最大台数
    ''' <summary>
    ''' Marked Obsolete because the value now lives in Utility, so referencing it still yields 128
    ''' but raises a build warning.
    ''' </summary>
    <Obsolete("Utilityに移したのでそちらを使用する")>
    Private Const IndoorMaxUnitToServerBac As Integer = 128                    'サーバ接続用の室内機最大台数
    Private Const IndoorMaxUnitToInterface As Integer = 64                     'インターフェース経由の室内機最大台数
    Private Const InterfaceMaxFireAlarm As Integer = 32                     'インターフェース経由の火災警報器用の最大台数
    Private Const InterfaceMaxFireAlarmTsc As Integer = 64                     'インターフェース経由の火災警報器用の最大台数
    Private Const InterfaceMaxDoorLockTsc As Integer = 64
    Private Const InterfaceMaxDemandTsc As Integer = 64
    Private Const InterfaceMaxPowerMeter As Integer = 32                     'インターフェース経由の電力量計用の最大台数
    Private Const InterfaceMaxPowerMeterTsc As Integer = 64                     'インターフェース経由の電力量計用の最大台数
    Private Const OutdoorCautionCount As Integer = 16                       '最大台数を気にする室外機の台数
    ''' <summary>
    ''' The same-line cap of 24 equals OutdoorMaxParentUnitTsc and is half of the plain and Cm
    ''' parent limits of 48.
    ''' </summary>
    Private Const OutdoorMaxSameLine As Integer = 24                       '同一系統で設定できる室外機の最大台数
#End Region

    ''' <summary>
    ''' In secret mode a batch copy is held to 28 items, against 64 for indoor copies and 128 for
    ''' zone names below.
    ''' </summary>
    Private Const OutdoorMaxMultiCopySecretMode As Integer = 28                       '秘匿化モードでの一括コピー数

    '貼付時の一括処理数
    Private Const IndoorMaxMultiCopy As Integer = 64                       '一括コピー数
    Private Const ZoneNameMaxMultiCopy As Integer = 128                       '一括コピー数
    Private Const ServerDisplayRowCM As Integer = 14

#Region " 古い定数たち "
    ''' <summary>
    ''' Several of these row constants share values: 206 starts the touch-screen, BACnet-local and
    ''' multi-remote displays, and 430 starts both the Cm interface address rows and the compliant
    ''' display. Changing one constant does not move the others.
    ''' </summary>
    Private Const ServerDisplayRowBAC As Integer = 1                        'サーバー画面上でBACnet汎用が表示されていた位置
    Private Const InterfaceAddressStartRowCm As Integer = 430              'インターフェースアドレス設定開始行
    Private Const InterfaceAddressStartRowBAC As Integer = 16               'インターフェースアドレス設定開始行
    ''' <summary>
    ''' The Bac interface address rows run from 16 through 31 inclusive, which makes 16 rows.
    ''' </summary>
    Private Const InterfaceAddressEndRowBAC As Integer = 31               'インターフェースアドレス設定終了行
    Private Const WebBasedDisplayStartRow As Integer = 0                '旧コンプラ対応CMの時のみなので不要
    Private Const TouchScreenDisplayStartRowLocal As Integer = 206            'Tsc時タッチパネル設定開始行
    Private Const CompliantDisplayStartRow As Integer = 430              'も簡単コントローラー開始行
    Private Const BACnetLocalDisplayStartRow As Integer = 206            'BACnet制御開始列(CM/BAC)
    Private Const MultiRemoteDisplayStartRow As Integer = 206            'マルチリモコン用
#End Region

    Private _treeDialog As ZoneNameDialog


    Private _SystemDefault As SystemModelDefault
    Private _Settings As Midarel.Entity.Settings
    ''' <summary>
    ''' Starts as False until something sets it, so a newly built window is not in secret mode.
    ''' </summary>
    Private _IsSecretMode As Boolean

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls through Handles clauses, and assigning a new
    ''' control to the field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents ControlForeignDeviceSheet As Midarel.SFC.UI.Forms.Control.SettingSheet
    Friend WithEvents ControlForeignDeviceRightPanel As System.Windows.Forms.Panel
    Friend WithEvents ControlForeignDeviceDeleteButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents ControlForeignDeviceAddButton As PSC.Framework.UI.Forms.Control.BasicButton
    Friend WithEvents FileUsbOutputToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UsbOutputToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FileAllFileOutputToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
