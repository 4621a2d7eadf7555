' Fills and shows or hides the rows of a grid of acquisition-card (IOKit) settings, one row per
' entry in Settings.IOKitSettings and matched by index. Each public method does nothing unless the
' system type is GC_System or TORTENIX_System. SetValue links each row to its setting, SetHeader
' puts the first card's network addresses in the row headers, and ChangeChannelHidden shows only
' as many rows as SystemSetting.IOKitCount allows.
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.Common
Imports PSC.Framework.FormatProvider
Imports PSC.Framework.Logging
Imports PSC.Framework.UI
Imports PSC.Framework.UI.Forms.ElTabelle.v41
Imports Midarel.SFC.UI.Forms.Control

Namespace Sheets
''' <summary>
''' 采集卡信息表类
''' </summary>
''' <remarks></remarks>
Public Class IOKitSheets
    Inherits AbstractSheets

#Region "构造函数"
    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="sheets"></param>
    ''' <param name="settings"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
        MyBase.New(sheets, settings)
    End Sub
#End Region

    ''' <summary>
    ''' 更改采集卡可显示控制
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeChannelHidden()
        If (Settings.SystemType <> SystemTypes.GC_System AndAlso Settings.SystemType <> SystemTypes.TORTENIX_System) Then
            Return
        End If
        ' EndOperation sits in the Finally block, so the sheet leaves batch mode even when a step
        ' throws.
        Sheets.BeginOperation()
        Try
            ' HiddenAll runs before the per-row pass, so the Hidden value set for each row in that
            ' pass is the one that remains.
            HiddenAll()

            If (Settings.SystemType = SystemTypes.GC_System OrElse Settings.SystemType = SystemTypes.TORTENIX_System) Then
                ChangeChannelHiddenTouchScreen()
            End If
        Finally
            Sheets.EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' 设置页头
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetHeader()
        If (Settings.SystemType <> SystemTypes.GC_System AndAlso Settings.SystemType <> SystemTypes.TORTENIX_System) Then
            Return
        End If
        ' Only the first card's address, mask and gateway are used, and they go into header rows 1
        ' to 3.
        Sheets.RowHeaders(1, 0).Caption = Settings.IOKitSettings(0).IPAddress
        Sheets.RowHeaders(2, 0).Caption = Settings.IOKitSettings(0).SubnetMask
        Sheets.RowHeaders(3, 0).Caption = Settings.IOKitSettings(0).DefaultGateway
    End Sub


    ''' <summary>
    ''' 设置采集卡信息表赋值
    ''' </summary>
    ''' <remarks>无数据加载采集卡信息表</remarks>
    Public Overrides Sub SetValue()
        If (Settings.SystemType <> SystemTypes.GC_System AndAlso Settings.SystemType <> SystemTypes.TORTENIX_System) Then
            Return
        End If
        Sheets.BeginOperation()
        Try

            Dim IOKit As Midarel.Entity.IOKitInterface
            Dim row As GrapeCity.Win.ElTabelleSheet.Row
            With Sheets
                ' Setting i goes to row i, so the sheet needs at least as many rows as there are
                ' settings; an empty list leaves the sheet untouched.
                For i As Integer = 0 To Settings.IOKitSettings.Count - 1
                    row = .Rows.Item(i)
                    IOKit = Settings.IOKitSettings.Item(i)
                    ' Each row keeps its IOKit entity in Tag, so other code can get a row's
                    ' setting back.
                    row.Tag = IOKit
                    .SetValue(0, i, IOKit.ChannelCountType)
                Next
            End With

        Finally
            Sheets.EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' 更改触摸屏采集卡可显示控制
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeChannelHiddenTouchScreen()

        Dim hidden As Boolean
        For i As Integer = 0 To Settings.IOKitSettings.Count - 1
            hidden = True
            ' With four settings and IOKitCount 2, rows 0 and 1 are shown and rows 2 and 3 are
            ' hidden; a count of zero hides every row.
            If (i < Settings.SystemSetting.IOKitCount) Then
                hidden = False
            End If
            Sheets.Rows(i).Hidden = hidden
        Next

    End Sub

End Class
End Namespace
