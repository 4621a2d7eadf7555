' Drives the single-column system settings grid, where each SystemSettingRows member is both a
' setting and the row index of its cell in column 0. SetValue copies the stored settings into
' those cells, mostly by reflection on matching property names, then sets the LocalID mask, fills
' an empty display language, filters the language combos and applies byte limits from the sheet's
' input-limit table. ChangeSettingHidden hides every row and then reveals the ones that apply to
' the current system type, server type, country, model default and secret mode. Check later
' validates only rows that are visible and enabled. The language filtering skips hidden rows, so
' it acts on whatever visibility is in place when SetValue runs. The combo and language helpers
' write derived values back into the shared Settings object before showing them, and
' CheckInputRange clamps port numbers while they are being edited.
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Util
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Namespace Sheets
    ''' <summary>
    ''' Sheetsに対する操作を行うクラス
    ''' </summary>
    Public Class SystemSheets
        Inherits AbstractSheets

#Region " 定数定義 "
        ''' <summary>不適切なポートNoであるか判定する最小値1</summary>
        Private Const PortNoMin1 As Integer = 47808
        ''' <summary>不適切なポートNoであるか判定する最大値1</summary>
        Private Const PortNoMax1 As Integer = 47823
        ''' <summary>不適切なポートNoであるか判定する最小値2</summary>
        Private Const PortNoMin2 As Integer = 49152
        ''' <summary>不適切なポートNoであるか判定する最大値2</summary>
        Private Const PortNoMax2 As Integer = 65535
#End Region

#Region " コンストラクタ "
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="sheets">Sheets</param>
        ''' <param name="settings">設定情報</param>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
            ' The grid and settings passed here are what every method below reads back through
            ' Me.Sheets and Settings.
            MyBase.New(sheets, settings)
        End Sub
#End Region

#Region " Publicメソッド定義 "
        ''' <summary>
        ''' 入力チェックを行う(不適切ならException送出)
        ''' </summary>
        Public Overrides Sub Check()

            ' The Try wraps the whole loop, so the first failing row ends the scan, and the catch
            ' then decides whether that failure reaches the caller.
            Try
                ' Walks every grid row; only column 0 carries a value, so that is the single cell
                ' tested per row.
                For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                    ' Hidden rows do not apply to the current system type and are not validated.
                    If Me.Sheets.Rows(i).Hidden Then
                        Continue For
                    End If

                    ' Disabled rows are skipped as well, such as ServerDryMode on the short
                    ' touch-screen server or the interface rows on BACnetBACnetHow1.
                    If Not Me.Sheets.Rows(i).Enabled Then
                        Continue For
                    End If

                    ' Null or empty text raises message 214 with the cell position, so the caller
                    ' can point at the offending cell.
                    If String.IsNullOrEmpty(Me.Sheets.GetText(0, i)) Then
                        Throw New InadequateInputException(214, Me.Sheets, 0, i)
                    End If
                    ' Text made only of spaces passes the first test and is caught here with
                    ' message 238, which keeps an empty cell apart from a blank one.
                    If String.IsNullOrEmpty(Me.Sheets.GetText(0, i).Trim) Then
                        Throw New InadequateInputException(238, Me.Sheets, 0, i)
                    End If

                Next
            Catch ex As InadequateInputException
                ' A failure raised for a row from Contact1 to Contact10 is dropped here; a failure
                ' on any other row is rethrown unchanged to the caller.
                If Not ((ex.Row >= SystemSettingRows.Contact1) AndAlso (ex.Row <= SystemSettingRows.Contact10)) Then
                    Throw
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Sheetsに設定を行う
        ''' </summary>
        Public Overrides Sub SetValue()

            ' BeginOperation and EndOperation bracket all the cell writes, and the Finally ends
            ' the operation even when a lookup or cast below throws.
            Try
                Me.Sheets.BeginOperation()

                ' Sheetsに値を設定
                Dim sysSetting As Midarel.Entity.SystemSetting = Settings.SystemSetting

                ' Every SystemSettingRows value is used directly as the row index in column 0, so
                ' the enum order has to match the grid's row order.
                For Each v As SystemSettingRows In System.Enum.GetValues(GetType(SystemSettingRows))
                    Select Case v
                        Case SystemSettingRows.Contact1 To SystemSettingRows.Contact10
                            ' Contacts is read from index zero: Contact1 reads Contacts(0) and
                            ' Contact10 reads Contacts(9), which relies on the ten contact members
                            ' being consecutive, as the Case range does too.
                            Me.Sheets.SetValue(0, v, sysSetting.Contacts(v - SystemSettingRows.Contact1))
                        Case SystemSettingRows.CodeFileAndTreeLanguage
                            ' The row and property names differ, so this row cannot use the
                            ' name-based reflection lookup of the Case Else branch.
                            Me.Sheets.SetValue(0, v, sysSetting.CodeFileLanguage)
                        Case SystemSettingRows.ListeningPort,
                            SystemSettingRows.BroadcastPort,
                            SystemSettingRows.DeviceInstanceNumber,
                            SystemSettingRows.InstanceNumberSetting
                            ' These four rows come from BACnetSetting instead of SystemSetting,
                            ' read through the property whose name equals the enum member name.
                            Me.Sheets.SetValue(0, v, ReflectionUtils.GetPropertyValue(v.ToString, Settings.BACnetSetting))
                        Case SystemSettingRows.LocalID
                            ' ローカルIDのマスク設定
                            Dim mgr As New SystemModelDefaultManager
                            ' The model default for the current system type and model number
                            ' decides whether LocalID is masked at all.
                            Dim def As SystemModelDefault = mgr.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)
                            ' With no mask pattern, neither the mask nor the LocalID cell value is
                            ' touched.
                            If Not String.IsNullOrEmpty(def.LocalIDMaskPattern) Then
                                ChangeLocalIDMask(def.LocalIDMaskPattern)
                                ' The position of the first backslash in the pattern is the number
                                ' of leading characters dropped from the stored LocalID: with the
                                ' backslash at index 2, a stored XY1234 is shown as 1234.
                                Dim index As Integer = def.LocalIDMaskPattern.IndexOf("\"c)
                                Me.Sheets.SetValue(0, v, sysSetting.LocalID.Substring(index))
                            End If
                        Case Else
                            ' Every remaining row is read by reflection from the SystemSetting
                            ' property named exactly like the enum member, so renaming either side
                            ' breaks the lookup for that row.
                            Me.Sheets.SetValue(0, v, ReflectionUtils.GetPropertyValue(v.ToString, sysSetting))
                    End Select
                Next

                ' 言語に応じて、コンボボックスの項目を変更
                UpdateDisplayLanguage()
                ' This runs after UpdateDisplayLanguage, so the filtered display-language combo is
                ' set to the language that step may just have derived and stored.
                ChangeLanguageComboItems()

                ' Row 0 is the project name, and this overload looks up its limit with the row
                ' number as text.
                ChangeInputLimit(0, 0) ' プロジェクト名の入力文字数の制限を変更
                ' All ten contact rows share one limit entry keyed by Contact instead of their row
                ' numbers.
                For i As Integer = SystemSettingRows.Contact1 To SystemSettingRows.Contact10
                    ChangeInputLimit(0, i, "Contact") ' コンタクトの入力文字数の制限を変更
                Next
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary> 
        ''' 指定された行のSettingSheetsの入力制限を変更します
        ''' </summary>
        ''' <param name="column">列</param>
        ''' <param name="row">行</param>
        Private Sub ChangeInputLimit(ByVal column As Integer, ByVal row As Integer)
            ' The row number doubles as the lookup key, so row 0 is matched as "0".
            ChangeInputLimit(column, row, Convert.ToString(row))
        End Sub

        ''' <summary> 
        ''' 指定された行のSettingSheetsの入力制限を変更します
        ''' </summary>
        Private Sub ChangeInputLimit(ByVal column As Integer, ByVal row As Integer, ByVal matchRow As String)
            With Me.Sheets

                ' 行番号とセル名を元に入力制限情報を取得
                Dim _FormName As String = _
                        If(.FindForm() IsNot Nothing, .FindForm.Name, "")
                ' Limits are found by form name (empty when the grid sits on no form), sheet name,
                ' column and match key; without an entry the cell keeps its current editor
                ' settings.
                Dim inputEntity As SheetInputEntity = _
                        .SheetSetting.GetInputLimit(_FormName, .Name, Convert.ToString(column), matchRow, Nothing)
                If inputEntity Is Nothing Then
                    Return
                End If

                ' バイト数の変更
                Dim editor As TextEditor = CType(Me.Sheets.Item(column, row).Editor, TextEditor)

                ' The cell's editor has to be a TextEditor or the cast above throws
                ' InvalidCastException; the limit counts bytes, not characters, because
                ' LengthAsByte is switched on next.
                editor.MaxLength = inputEntity.LimitInputByte
                editor.LengthAsByte = True
                ' Assigning the editor back to the cell puts the changed limit into effect for
                ' this one cell.
                Me.Sheets.Item(column, row).Editor = editor
            End With
        End Sub

        ''' <summary>
        ''' Replaces the pattern of the LocalID cell's MaskEditor while keeping its existing Null
        ''' and NonFocusNull display values; any other editor type makes the cast throw.
        ''' </summary>
        Private Sub ChangeLocalIDMask(ByVal pattern As String)
            With Me.Sheets
                Dim editor As MaskEditor = CType(.Item(0, SystemSettingRows.LocalID).Editor, MaskEditor)
                editor.Format = New MaskFormat(pattern, editor.Format.Null, editor.Format.NonFocusNull)
                ' SetValue writes the shortened LocalID right after this, so it is entered through
                ' the new mask.
                .Item(0, SystemSettingRows.LocalID).Editor = editor
            End With
        End Sub

        ''' <summary>
        ''' Settingの表示/非表示を切り替える
        ''' </summary>
        ''' <param name="isSecretMode">Secretモードであるか否か</param>
        Public Sub ChangeSettingHidden(ByVal isSecretMode As Boolean)
            ' Visibility is rebuilt from scratch on each call: every row is hidden first, and each
            ' per-type routine mostly reveals rows, with a few hiding or disabling specific ones
            ' again.
            Try
                Me.Sheets.BeginOperation()

                ' いったん、すべての要素を非表示にする
                Me.HiddenAll()

                ' システムモデルデフォルトマネージャー
                Dim mgr As New SystemModelDefaultManager
                ' The model default is fetched once here and handed to the routines whose rows
                ' depend on its flags.
                Dim systemDefault As SystemModelDefault = mgr.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)

                ' 各システムによって触る場所が異なる
                Select Case Settings.SystemType
                    ' The four touch-screen types share one routine that branches on SystemType
                    ' again; a system type missing from every Case below leaves all rows hidden.
                    Case SystemTypes.NewVersion, SystemTypes.CypressExpressII, SystemTypes.MultiLocal, SystemTypes.DualLocal     ' タッチスクリーン
                        ChangeSettingHiddenTouchScreen(systemDefault)
                    Case SystemTypes.Compliant_Windows, SystemTypes.Compliant_Linux,
                        SystemTypes.Compliant_BACnet, SystemTypes.Compliant_ModBus,
                        SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        ' The compliant and conventional types share one routine that branches on
                        ' SystemType again inside.
                        ChangeSettingHiddenCompliant(systemDefault)
                    Case SystemTypes.Web   ' WebBasedシステム
                        ChangeSettingHiddenWebBased()
                    Case SystemTypes.BACnet     ' BACNET DRIVER
                        ' Only the BACnet routine uses isSecretMode; for every other system type
                        ' it has no effect.
                        ChangeSettingHiddenBACnet(systemDefault, isSecretMode)
                    Case SystemTypes.ChillerRemote
                        ChangeSettingHiddenChillerRemote()
                    Case SystemTypes.MultiRemote
                        ChangeSettingHiddenMultiRemote()
                    Case SystemTypes.WifiControl
                        ChangeSettingHiddenWifiControl()

                End Select
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Reveals the touch-screen rows: NewVersion, MultiLocal and DualLocal get one set with
        ''' some Europe-only rows, CypressExpressII picks its set by ServerType, and all four then
        ''' take several rows from model-default flags.
        ''' </summary>
        Private Sub ChangeSettingHiddenTouchScreen(ByVal systemDefault As SystemModelDefault)
            With Me.Sheets

                Select Case Settings.SystemType
                    ' MultiLocal and DualLocal take NewVersion's rows: CypressExpressII shows none for their server types.
                    Case SystemTypes.NewVersion, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        .Rows(SystemSettingRows.ProjectName).Hidden = False
                        .Rows(SystemSettingRows.CountryType).Hidden = False
                        .Rows(SystemSettingRows.MaximumOutdoor).Hidden = False
                        ' Europe adds OperationMode and MaximumGroup here and AEMSFLDOption
                        ' further down.
                        If Settings.CountryType = CountryTypes.Europe Then
                            .Rows(SystemSettingRows.OperationMode).Hidden = False
                            .Rows(SystemSettingRows.MaximumGroup).Hidden = False
                        End If
                        .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                        .Rows(SystemSettingRows.MaximumGroupControl).Hidden = False
                        .Rows(SystemSettingRows.HotelFunction).Hidden = False
                        .Rows(SystemSettingRows.AEMSProjectName).Hidden = False
                        .Rows(SystemSettingRows.SystemVoltage).Hidden = False
                        .Rows(SystemSettingRows.EnergyMonitoring).Hidden = False
                        .Rows(SystemSettingRows.DivideType).Hidden = False
                        .Rows(SystemSettingRows.NumberOfFCB).Hidden = False
                        .Rows(SystemSettingRows.DualSetPointConnection).Hidden = False
                        .Rows(SystemSettingRows.IndoorLEVControl).Hidden = False
                        .Rows(SystemSettingRows.IndoorLEVBackupControl).Hidden = False
                        .Rows(SystemSettingRows.ServerCoolingDryModeUse).Hidden = False
                        .Rows(SystemSettingRows.AutoMode).Hidden = False
                        .Rows(SystemSettingRows.HeatingMode).Hidden = False
                        .Rows(SystemSettingRows.ServerDryMode).Hidden = False
                        .Rows(SystemSettingRows.AutoFunction).Hidden = False
                        If Settings.CountryType = CountryTypes.Europe Then
                            .Rows(SystemSettingRows.AEMSFLDOption).Hidden = False
                        End If
                    Case SystemTypes.CypressExpressII
                        ' サーバーの種類によって仕分け
                        Select Case Settings.ServerType
                            ' The short server is the only touch-screen variant that shows the
                            ' language, interface, summer-time and contact rows.
                            Case ServerTypes.TouchScreenShort
                                .Rows(SystemSettingRows.ProjectName).Hidden = False
                                .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                                .Rows(SystemSettingRows.MaximumGroupControl).Hidden = False
                                .Rows(SystemSettingRows.HotelFunction).Hidden = False
                                .Rows(SystemSettingRows.AEMSProjectName).Hidden = False
                                .Rows(SystemSettingRows.EnergyMonitoring).Hidden = False
                                .Rows(SystemSettingRows.DivideType).Hidden = False
                                .Rows(SystemSettingRows.ServerDryMode).Hidden = False
                                .Rows(SystemSettingRows.AutoFunction).Hidden = False
                                .Rows(SystemSettingRows.DisplayLanguage).Hidden = False
                                .Rows(SystemSettingRows.CodeFileAndTreeLanguage).Hidden = False
                                .Rows(SystemSettingRows.ExternalInterface).Hidden = False
                                .Rows(SystemSettingRows.NMAPort).Hidden = False
                                .Rows(SystemSettingRows.SummerTime).Hidden = False
                                .Rows(SystemSettingRows.SummerTimeStart).Hidden = False
                                .Rows(SystemSettingRows.SummerTimeEnd).Hidden = False
                                For i As Integer = SystemSettingRows.Contact1 To SystemSettingRows.Contact10
                                    .Rows(i).Hidden = False
                                Next
                                ' Outside Europe the short server also shows the AEMS system name
                                ' and number.
                                If Settings.CountryType <> CountryTypes.Europe Then
                                    .Rows(SystemSettingRows.AEMSSystemName).Hidden = False
                                    .Rows(SystemSettingRows.AEMSSystemNo).Hidden = False
                                End If

                                ' ServerDryMode stays visible but read-only for the short server,
                                ' and being disabled it is also skipped by Check.
                                .Rows(SystemSettingRows.ServerDryMode).Enabled = False
                            ' Matches the NewVersion set except that MaximumOutdoor, MaximumGroup
                            ' and AEMSFLDOption never appear and OperationMode appears in every
                            ' country.
                            Case ServerTypes.TouchScreen1
                                .Rows(SystemSettingRows.ProjectName).Hidden = False
                                .Rows(SystemSettingRows.CountryType).Hidden = False
                                .Rows(SystemSettingRows.OperationMode).Hidden = False
                                .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                                .Rows(SystemSettingRows.MaximumGroupControl).Hidden = False
                                .Rows(SystemSettingRows.HotelFunction).Hidden = False
                                .Rows(SystemSettingRows.AEMSProjectName).Hidden = False
                                .Rows(SystemSettingRows.SystemVoltage).Hidden = False
                                .Rows(SystemSettingRows.EnergyMonitoring).Hidden = False
                                .Rows(SystemSettingRows.DivideType).Hidden = False
                                .Rows(SystemSettingRows.NumberOfFCB).Hidden = False
                                .Rows(SystemSettingRows.DualSetPointConnection).Hidden = False
                                .Rows(SystemSettingRows.IndoorLEVControl).Hidden = False
                                .Rows(SystemSettingRows.IndoorLEVBackupControl).Hidden = False
                                .Rows(SystemSettingRows.ServerCoolingDryModeUse).Hidden = False
                                .Rows(SystemSettingRows.AutoMode).Hidden = False
                                .Rows(SystemSettingRows.HeatingMode).Hidden = False
                                .Rows(SystemSettingRows.ServerDryMode).Hidden = False
                                .Rows(SystemSettingRows.AutoFunction).Hidden = False
                        End Select

                End Select

                ' SystemModelDefaultによって変わるもの
                .Rows(SystemSettingRows.GraphicDisplay).Hidden = Not systemDefault.AllowSettingGraph
                ' Both graph rows follow AllowSettingGraph, and these flag rows are set for every
                ' touch-screen type and server type, including CypressExpressII server types that
                ' revealed nothing above.
                .Rows(SystemSettingRows.GraphMainTainanceTemperature).Hidden = Not systemDefault.AllowSettingGraph
                .Rows(SystemSettingRows.Unification).Hidden = Not systemDefault.NeedWebReboot
                .Rows(SystemSettingRows.UsingTogetherRemoteMonitoring).Hidden = Not systemDefault.TogetherRemoteMonitoringType
                .Rows(SystemSettingRows.AllowMiddleEastESMA).Hidden = Not systemDefault.AllowMiddleEastESMA

            End With
        End Sub

        ''' <summary>
        ''' Reveals rows for the compliant and conventional types: one shared set for Windows, Linux
        ''' and the conventional types, and separate sets for BACnet and Modbus, followed by four
        ''' rows driven by model-default flags.
        ''' </summary>
        Private Sub ChangeSettingHiddenCompliant(ByVal systemDefault As SystemModelDefault)
            With Me.Sheets
                Select Case Settings.SystemType
                    ' The Windows and Linux versions share one row set. AEMSProjectName appears
                    ' for them only in Europe.
                    ' The Conventional types take the Windows and Linux rows (the first listed; each branch shows the project name that their file manager writes).
                    Case SystemTypes.Compliant_Windows, SystemTypes.Compliant_Linux,
                        SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        ' Windows版、Linux版
                        .Rows(SystemSettingRows.ProjectName).Hidden = False
                        .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                        .Rows(SystemSettingRows.MaximumGroupControl).Hidden = False
                        .Rows(SystemSettingRows.HotelFunction).Hidden = False
                        If Settings.CountryType = CountryTypes.Europe Then
                            .Rows(SystemSettingRows.AEMSProjectName).Hidden = False
                        End If
                        .Rows(SystemSettingRows.EnergyMonitoring).Hidden = False
                        .Rows(SystemSettingRows.DivideType).Hidden = False
                        .Rows(SystemSettingRows.DualSetPointConnection).Hidden = False
                        .Rows(SystemSettingRows.ExternalInterface).Hidden = False
                        .Rows(SystemSettingRows.NMAPort).Hidden = False

                        For i As Integer = SystemSettingRows.Contact1 To SystemSettingRows.Contact10
                            .Rows(i).Hidden = False
                        Next
                    Case SystemTypes.Compliant_BACnet
                        ' BACnet
                        .Rows(SystemSettingRows.ProjectName).Hidden = False
                        ' For Compliant_BACnet, every country except ASEAN shows OperationMode.
                        If Settings.CountryType <> CountryTypes.ASEAN Then
                            .Rows(SystemSettingRows.OperationMode).Hidden = False
                        End If
                        .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                        .Rows(SystemSettingRows.MaximumGroupControl).Hidden = False
                        .Rows(SystemSettingRows.HotelFunction).Hidden = False
                        .Rows(SystemSettingRows.AEMSProjectName).Hidden = False
                        .Rows(SystemSettingRows.AEMSSystemName).Hidden = False
                        .Rows(SystemSettingRows.AEMSSystemNo).Hidden = False
                        .Rows(SystemSettingRows.EnergyMonitoring).Hidden = False
                        .Rows(SystemSettingRows.DivideType).Hidden = False
                        .Rows(SystemSettingRows.CodeFileAndTreeLanguage).Hidden = False
                        .Rows(SystemSettingRows.ExternalInterface).Hidden = False
                        .Rows(SystemSettingRows.NMAPort).Hidden = False
                        For i As Integer = SystemSettingRows.Contact1 To SystemSettingRows.Contact10
                            .Rows(i).Hidden = False
                        Next
                    Case SystemTypes.Compliant_ModBus
                        ' Modbus
                        .Rows(SystemSettingRows.ProjectName).Hidden = False
                        .Rows(SystemSettingRows.OperationMode).Hidden = False
                        .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                        .Rows(SystemSettingRows.MaximumGroupControl).Hidden = False
                        .Rows(SystemSettingRows.HotelFunction).Hidden = False
                        .Rows(SystemSettingRows.AEMSProjectName).Hidden = False
                        ' For Modbus the AEMS system name and number appear only in the Middle
                        ' East, whereas Compliant_BACnet shows them in every country.
                        If Settings.CountryType = CountryTypes.MiddleEast Then
                            .Rows(SystemSettingRows.AEMSSystemName).Hidden = False
                            .Rows(SystemSettingRows.AEMSSystemNo).Hidden = False
                        End If
                        .Rows(SystemSettingRows.EnergyMonitoring).Hidden = False
                        .Rows(SystemSettingRows.DivideType).Hidden = False
                        .Rows(SystemSettingRows.CodeFileAndTreeLanguage).Hidden = False
                        .Rows(SystemSettingRows.ExternalInterface).Hidden = False
                        .Rows(SystemSettingRows.NMAPort).Hidden = False
                        For i As Integer = SystemSettingRows.Contact1 To SystemSettingRows.Contact10
                            .Rows(i).Hidden = False
                        Next
                End Select

                ' These four flag-driven rows are set after the type branch for every type that
                ' reaches this routine.
                .Rows(SystemSettingRows.AllowDualSetPointSchedule).Hidden = Not systemDefault.AllowDualSetPointSchedule
                .Rows(SystemSettingRows.SummerTime).Hidden = Not systemDefault.CorrectSummerTime
                .Rows(SystemSettingRows.UseTogether).Hidden = Not systemDefault.TogetherRemoteMonitoring
                .Rows(SystemSettingRows.AllowMiddleEastESMA).Hidden = Not systemDefault.AllowMiddleEastESMA
            End With
        End Sub

        ''' <summary>
        ''' The web-based system shows a fixed set with no country, server or model-default
        ''' conditions, and it is the only routine that reveals SystemModel and
        ''' DefaultGatewayAddress.
        ''' </summary>
        Private Sub ChangeSettingHiddenWebBased()
            With Me.Sheets
                .Rows(SystemSettingRows.ProjectName).Hidden = False
                .Rows(SystemSettingRows.SystemModel).Hidden = False
                .Rows(SystemSettingRows.MaximumOutdoor).Hidden = False
                .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                .Rows(SystemSettingRows.MaximumGroupControl).Hidden = False
                .Rows(SystemSettingRows.HotelFunction).Hidden = False
                .Rows(SystemSettingRows.EnergyMonitoring).Hidden = False
                .Rows(SystemSettingRows.DivideType).Hidden = False
                .Rows(SystemSettingRows.DefaultGatewayAddress).Hidden = False
                .Rows(SystemSettingRows.ExternalInterface).Hidden = False
                .Rows(SystemSettingRows.NMAPort).Hidden = False
                For i As Integer = SystemSettingRows.Contact1 To SystemSettingRows.Contact10
                    .Rows(i).Hidden = False
                Next
            End With
        End Sub

        ''' <summary>
        ''' Reveals the BACnet driver rows: five common rows, then a server-type branch in which
        ''' several rows depend on isSecretMode, and finally the DetailSettingMode row from the
        ''' model default.
        ''' </summary>
        Private Sub ChangeSettingHiddenBACnet(ByVal systemDefault As SystemModelDefault, ByVal isSecretMode As Boolean)
            With Me.Sheets
                .Rows(SystemSettingRows.ProjectName).Hidden = False
                .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                .Rows(SystemSettingRows.ExternalInterface).Hidden = False
                .Rows(SystemSettingRows.NMAPort).Hidden = False
                .Rows(SystemSettingRows.KPICSV).Hidden = False

                Select Case Settings.ServerType
                    ' How2 and Bgs show the network, time and notification rows unconditionally,
                    ' whereas the Modbus and LonWorks server types show the same rows only in
                    ' secret mode.
                    Case ServerTypes.BACnetBACnetHow2, ServerTypes.BACnetBgs        ' BACNETDriverのHowMode2
                        .Rows(SystemSettingRows.MaximumHotelControl).Hidden = False
                        .Rows(SystemSettingRows.ExternalLegibleMatchingAddressSetting).Hidden = False
                        .Rows(SystemSettingRows.ChangeExternalZoneContact).Hidden = False
                        .Rows(SystemSettingRows.NMANotificationDetail).Hidden = False
                        .Rows(SystemSettingRows.SubnetMask).Hidden = False
                        .Rows(SystemSettingRows.DHCP).Hidden = False
                        .Rows(SystemSettingRows.SNMP).Hidden = False
                        .Rows(SystemSettingRows.MailSenderAddress).Hidden = False
                        .Rows(SystemSettingRows.ServerType).Hidden = False
                        .Rows(SystemSettingRows.TimeZone).Hidden = False
                        .Rows(SystemSettingRows.SynchronizeNTPServer).Hidden = False
                        .Rows(SystemSettingRows.AdjustTime).Hidden = False
                        .Rows(SystemSettingRows.AdjustDay).Hidden = False
                        .Rows(SystemSettingRows.BuildingName).Hidden = False
                        .Rows(SystemSettingRows.GlobalIP).Hidden = False
                        .Rows(SystemSettingRows.EnergyMonitoringDuringWarmUp).Hidden = False
                        .Rows(SystemSettingRows.DeviceInstanceNumber).Hidden = False
                        .Rows(SystemSettingRows.InstanceNumberSetting).Hidden = False
                    Case ServerTypes.BACnetModbus, ServerTypes.BACnetModbusMulti
                        .Rows(SystemSettingRows.ServerType).Hidden = False
                        .Rows(SystemSettingRows.ListeningPort).Hidden = False
                        .Rows(SystemSettingRows.BroadcastPort).Hidden = False
                        .Rows(SystemSettingRows.DeviceInstanceNumber).Hidden = False
                        .Rows(SystemSettingRows.InstanceNumberSetting).Hidden = False
                        ' From here on each row follows isSecretMode: shown when it is true,
                        ' hidden when it is false.
                        .Rows(SystemSettingRows.MaximumHotelControl).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.ExternalLegibleMatchingAddressSetting).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.ChangeExternalZoneContact).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.NMANotificationDetail).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.SubnetMask).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.DHCP).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.SNMP).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.MailSenderAddress).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.TimeZone).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.SynchronizeNTPServer).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.AdjustTime).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.AdjustDay).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.BuildingName).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.GlobalIP).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.EnergyMonitoringDuringWarmUp).Hidden = Not isSecretMode
                    Case ServerTypes.BACnetBACnetHow1
                        ' How1 keeps the interface rows visible but read-only, which also takes
                        ' them out of Check.
                        .Rows(SystemSettingRows.ExternalInterface).Enabled = False
                        .Rows(SystemSettingRows.NMAPort).Enabled = False
                    Case ServerTypes.BACnetLonWorks
                        .Rows(SystemSettingRows.ServerType).Hidden = False
                        .Rows(SystemSettingRows.ExternalInterfaceConnectedRemote).Hidden = False
                        .Rows(SystemSettingRows.ListeningPort).Hidden = False
                        .Rows(SystemSettingRows.BroadcastPort).Hidden = False
                        .Rows(SystemSettingRows.DeviceInstanceNumber).Hidden = False
                        .Rows(SystemSettingRows.InstanceNumberSetting).Hidden = False
                        .Rows(SystemSettingRows.NMANotificationDetail_BACnetToSc).Hidden = False
                        ' LonWorks hides MaximumIndoor again after the common block above revealed
                        ' it.
                        .Rows(SystemSettingRows.MaximumIndoor).Hidden = True
                        .Rows(SystemSettingRows.MaximumHotelControl).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.ExternalLegibleMatchingAddressSetting).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.ChangeExternalZoneContact).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.NMANotificationDetail).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.SubnetMask).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.DHCP).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.SNMP).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.MailSenderAddress).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.TimeZone).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.SynchronizeNTPServer).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.AdjustTime).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.AdjustDay).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.BuildingName).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.GlobalIP).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.EnergyMonitoringDuringWarmUp).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.LonWorksChangeMonitoringData).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.LonWorksDecimalPoint).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.LonWorksInputDataSent).Hidden = Not isSecretMode
                        .Rows(SystemSettingRows.LonWorksConnectDirectLonw).Hidden = Not isSecretMode
                        ' Secret mode makes the ServerType row editable for LonWorks; the other
                        ' server types leave its Enabled state alone here.
                        If isSecretMode Then
                            .Rows(SystemSettingRows.ServerType).Enabled = True
                        End If
                End Select
                ' This row is set for every BACnet server type, including any not listed above,
                ' which keep only the five common rows plus this one.
                .Rows(SystemSettingRows.DetailSettingMode).Hidden = Not systemDefault.DetailSettingMode
            End With
        End Sub

        ''' <summary>
        ''' The chiller remote shows only the project name and the local ID, whose mask SetValue
        ''' sets up from the model default.
        ''' </summary>
        Private Sub ChangeSettingHiddenChillerRemote()
            Me.Sheets.Rows(SystemSettingRows.ProjectName).Hidden = False
            Me.Sheets.Rows(SystemSettingRows.LocalID).Hidden = False
        End Sub

        ''' <summary>
        ''' The multi remote shows the chiller remote's two rows plus MaximumIndoor, the
        ''' connected-remote interface row and KPICSV.
        ''' </summary>
        Private Sub ChangeSettingHiddenMultiRemote()
            Me.Sheets.Rows(SystemSettingRows.ProjectName).Hidden = False
            Me.Sheets.Rows(SystemSettingRows.MaximumIndoor).Hidden = False
            Me.Sheets.Rows(SystemSettingRows.LocalID).Hidden = False
            Me.Sheets.Rows(SystemSettingRows.ExternalInterfaceConnectedRemote).Hidden = False
            Me.Sheets.Rows(SystemSettingRows.KPICSV).Hidden = False
        End Sub

        ''' <summary>
        ''' Wi-Fi control shows five rows, including the code-file language and the two peak-cut
        ''' rows.
        ''' </summary>
        Private Sub ChangeSettingHiddenWifiControl()
            With Me.Sheets
                .Rows(SystemSettingRows.ProjectName).Hidden = False
                .Rows(SystemSettingRows.MaximumIndoor).Hidden = False
                .Rows(SystemSettingRows.CodeFileAndTreeLanguage).Hidden = False
                .Rows(SystemSettingRows.PeakCutCameraRate).Hidden = False
                .Rows(SystemSettingRows.PeakCutCameraRateRelation).Hidden = False
            End With
        End Sub

        ''' <summary>
        ''' システム設定タイプに応じて、デマンド設定のコンボボックスを変更する
        ''' </summary>
        ''' <param name="value">エネルギーモニタリングの設定</param>
        ''' <param name="comboItems">コンボボックスの項目</param>
        Public Sub ChangeDividTypeComboItems(ByVal value As EnergyMonitorings, ByVal comboItems As List(Of ComboItem))
            ' An empty list leaves the current combo untouched, and a Web system type below does
            ' the same.
            If comboItems.Count = 0 Then
                Return
            End If

            If Settings.SystemType <> SystemTypes.Web Then
                With Me.Sheets
                    ' Moving CellPosition makes CellEditor refer to the DivideType cell; its
                    ' editor is cloned, the clone's items are rebuilt, and it is assigned back to
                    ' that cell.
                    .CellPosition = New Position(0, SystemSettingRows.DivideType)
                    Dim editor As SuperiorComboEditor = CType(Me.Sheets.CellEditor.Clone, SuperiorComboEditor)

                    editor.Items.Clear()

                    For i As Integer = 0 To comboItems.Count - 1
                        ' When energy monitoring is Yes, the items at positions 1 and 2 are left
                        ' out: from four items A, B, C and D only A and D are added.
                        If (value = EnergyMonitorings.Yes) AndAlso ((i = 1) OrElse (i = 2)) Then
                            Continue For
                        End If
                        editor.Items.Add(comboItems(i))
                    Next

                    ' After the rebuilt list is installed, the stored DivideType is written back,
                    ' so the cell shows it against the new items.
                    Me.Sheets.Item(0, SystemSettingRows.DivideType).Editor = editor

                    ' 設定値の適用
                    Me.Sheets.SetValue(0, SystemSettingRows.DivideType, Settings.SystemSetting.DivideType)
                End With
            End If
        End Sub

        ''' <summary>
        ''' 言語に対応した言語のみ入力可とする
        ''' </summary>
        Private Sub ChangeLanguageComboItems()
            ' SystemModelDefaultManagerの取得
            Dim mgr As New SystemModelDefaultManager
            ' 現在のシステム情報に対応するSystemModelDefault情報の取得
            Dim systemDefault As SystemModelDefault = mgr.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)

            ' When the model default does not allow language changes, both language combos keep
            ' their full item lists.
            If Not systemDefault.AllowChangingLanguage Then
                Return
            End If

            ' Both language rows are filtered against the same model default, and each is then set
            ' to its own stored language.
            ChangeLanguageComboItems(SystemSettingRows.DisplayLanguage, systemDefault, Settings.SystemSetting.DisplayLanguage)
            ChangeLanguageComboItems(SystemSettingRows.CodeFileAndTreeLanguage, systemDefault, Settings.SystemSetting.CodeFileLanguage)
        End Sub

        ''' <summary>
        ''' Removes every item whose value the model default does not support from one language
        ''' combo, then reselects the stored language; a hidden row is skipped, so visibility has to
        ''' be set beforehand.
        ''' </summary>
        Private Sub ChangeLanguageComboItems(ByVal rowIndex As Integer, ByVal systemDefault As SystemModelDefault, ByVal currentLanguage As String)
            ' 非表示ならなにもしない
            If Me.Sheets.Rows(rowIndex).Hidden Then
                Return
            End If

            With Me.Sheets
                .CellPosition = New Position(0, rowIndex)
                Dim editor As SuperiorComboEditor = CType(Me.Sheets.CellEditor.Clone, SuperiorComboEditor)
                ' アイテムの適用。
                For Each item As ComboItem In editor.Items.Cast(Of ComboItem)().ToList()
                    If systemDefault.IsSupportedLanguage(item.Value.ToString) Then
                        Continue For
                    End If
                    editor.Items.Remove(item)
                Next

                ' The filtered clone replaces the cell's editor before the stored language is
                ' written into the cell.
                Me.Sheets.Item(0, rowIndex).Editor = editor
                Me.Sheets.SetValue(0, rowIndex, currentLanguage)
            End With
        End Sub

        ''' <summary>
        ''' システム種類によって変わる入力制限を設定する
        ''' </summary>
        Public Sub ChangeInputLimitValue()

            ' MaximumOutdoor is limited to 1..1 for BACnet and to 1..4 for every other
            ' system type.
            Me.SetMinValue(0, SystemSettingRows.MaximumOutdoor, 1D)

            If Settings.SystemType = SystemTypes.BACnet Then
                Me.SetMaxValue(0, SystemSettingRows.MaximumOutdoor, 1D)
            Else
                Me.SetMaxValue(0, SystemSettingRows.MaximumOutdoor, 4D)
            End If

            ' MaximumGroup only gets a maximum of 8; no minimum is set for it here.
            Me.SetMaxValue(0, SystemSettingRows.MaximumGroup, 8D)

            Me.SetMinValue(0, SystemSettingRows.MaximumIndoor, 1D)
            ' The indoor maximum is not a constant but comes from ConstUtility for the current
            ' settings.
            Me.SetMaxValue(0, SystemSettingRows.MaximumIndoor, ConstUtility.GetMaxIndoor(Settings))

            ' タッチスクリーンの場合
            Select Case Settings.SystemType
                ' Of these three types, only the short touch-screen server requires AutoFunction
                ' to be at least 1; other server types keep whatever minimum the cell already has.
                Case SystemTypes.TouchScreen, SystemTypes.NewVersion, SystemTypes.CypressExpressII
                    Select Case Settings.ServerType
                        Case ServerTypes.TouchScreenShort
                            Me.SetMinValue(0, SystemSettingRows.AutoFunction, 1D)
                    End Select

            End Select

        End Sub
#End Region

#Region " Value Changing "
        ''' <summary>
        ''' 入力可能な範囲を超えていた場合には入力範囲内に収める
        ''' </summary>
        ''' <param name="e">イベント情報</param>
        Public Sub CheckInputRange(ByVal e As ValueChangingEventArgs)
            ' Only the two port rows are clamped; an edit on any other row passes through
            ' unchanged.
            Select Case e.Position.Row
                Case SystemSettingRows.ListeningPort,
                   SystemSettingRows.BroadcastPort
                    Dim v As Integer = 0
                    ' A cleared cell counts as 0 and therefore ends up as PortNoMin1;
                    ' Convert.ToInt32 throws for text that is not a number or does not fit an
                    ' Integer.
                    If Not e.Value Is Nothing Then
                        v = Convert.ToInt32(e.Value)
                    End If

                    ' Accepted values are PortNoMin1 to PortNoMax1 and PortNoMin2 to PortNoMax2;
                    ' anything else is replaced through e.Value.
                    Select Case v
                        Case Is < PortNoMin1
                            v = PortNoMin1
                            e.Value = v
                        ' A value in the gap snaps to the nearer bound, with ties going to
                        ' PortNoMax1: 48000 is 177 above PortNoMax1 and 1152 below PortNoMin2, so
                        ' it becomes 47823, while 49000 becomes 49152; the two bounds themselves
                        ' map to themselves.
                        Case PortNoMax1 To PortNoMin2
                            v = If((v - PortNoMax1) <= (PortNoMin2 - v), PortNoMax1, PortNoMin2)
                            e.Value = v
                        ' Values above PortNoMax2 are cut down to it.
                        Case Is > PortNoMax2
                            v = PortNoMax2
                            e.Value = v
                    End Select
            End Select
        End Sub
#End Region

#Region " Private methods "

        ' DisplayLanguage、CodeFileAndTreeLangueが旧バージョンから移行した時の値が空の場合、
        ' 入力された言語から最も適切な表示言語を適応する。
        Private Sub UpdateDisplayLanguage()
            ' A display language is only derived when the stored one is empty; a stored value is
            ' kept as it is.
            If (Not String.IsNullOrEmpty(Settings.SystemSetting.DisplayLanguage)) Then
                ' すでに値が入っている場合は何もしない。
                Return
            End If

            With Me.Sheets

                ' Positioning on the display-language cell makes CellEditor yield its combo, whose
                ' items are searched below.
                .CellPosition = New Position(0, SystemSettingRows.DisplayLanguage)
                Dim editor As SuperiorComboEditor = CType(Me.Sheets.CellEditor.Clone, SuperiorComboEditor)

                ' The code-file language is read as shown text from the grid, which SetValue
                ' filled just before this call.
                Dim codeFileLanguage As String = Me.Sheets.GetText(0, SystemSettingRows.CodeFileAndTreeLanguage)

                ' コードファイル、ツリー言語を適用して言語を設定する。
                For Each item As ComboItem In editor.Items
                    ' Each item is tested against two rules in turn, and the first item to meet
                    ' either wins: its caption equals the shown code-file language, ignoring case,
                    ' or its value starts with the stored code-file language, as a stored en would
                    ' match an item value en-US.
                    If item.Content.ToString.Equals(codeFileLanguage, StringComparison.OrdinalIgnoreCase) Then
                        ' Displayの言語とコードファイルの言語が一致した場合
                        Settings.SystemSetting.DisplayLanguage = item.Value.ToString
                        Exit For
                    End If

                    If item.Value.ToString.StartsWith(Settings.SystemSetting.CodeFileLanguage, StringComparison.OrdinalIgnoreCase) Then
                        ' Displayの言語がコードファイルの言語で始まる場合
                        Settings.SystemSetting.DisplayLanguage = item.Value.ToString
                        Exit For
                    End If
                Next

                ' When no item matched, the stored display language stays empty, and that is what
                ' the cell receives.
                Me.Sheets.SetValue(0, SystemSettingRows.DisplayLanguage, Settings.SystemSetting.DisplayLanguage)
            End With
        End Sub

        ''' <summary>
        ''' Copies the display language into the code-file and tree language by caption: the item of
        ''' the code-file combo whose caption equals the shown display language, ignoring case,
        ''' supplies the new stored value.
        ''' </summary>
        Public Sub ChangeSameLanguage()
            ' 表示言語と同じ言語をツリー・コードの言語に設定する。
            With Sheets
                .CellPosition = New Position(0, SystemSettingRows.CodeFileAndTreeLanguage)
                Dim editor As SuperiorComboEditor = CType(Me.Sheets.CellEditor.Clone, SuperiorComboEditor)

                Dim displayLanguage As String = Me.Sheets.GetText(0, SystemSettingRows.DisplayLanguage)

                For Each item As ComboItem In editor.Items
                    If item.Content.ToString.Equals(displayLanguage, StringComparison.OrdinalIgnoreCase) Then
                        Settings.SystemSetting.CodeFileLanguage = item.Value.ToString
                        Exit For
                    End If
                Next

                ' Without a matching caption, the stored code-file language stays unchanged and
                ' the cell is reset to it.
                Me.Sheets.SetValue(0, SystemSettingRows.CodeFileAndTreeLanguage, Settings.SystemSetting.CodeFileLanguage)
            End With
        End Sub
#End Region
    End Class
End Namespace
