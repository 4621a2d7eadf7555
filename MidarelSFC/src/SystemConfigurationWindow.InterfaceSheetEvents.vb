' Handles edits on the interface and outdoor-unit sheets of the system configuration window. Each
' committed cell value is copied into the Channel or OutdoorSetting object behind its row, and
' dependent cells, sheets and tabs are kept in step. ValueChanging handlers validate or confirm a
' new value and can cancel it through e.Cancel before it is committed; ValueChanged handlers then
' write it to the model and set IsEdited. Pulse rows map to a server's pulse interfaces by row
' arithmetic, and the server is picked by system type and by _selectedGatawayNo, which the server
' combo box sets before refilling the DIO and pulse sheets. The field _oldActiveCellValue is
' shared by the pulse and outdoor handlers: it holds the last accepted text of the cell being
' typed into, so CellNotify can roll back input that exceeds the editor's byte limit.
Imports Midarel.Entity

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

#Region "   Field."

#End Region

#Region "   DIOシート."

#Region "   メソッド"

    ''' <summary>一覧セル編集確定イベントハンドラ.</summary>
    ''' <param name="sender">Senderオブジェクト</param>
    ''' <param name="e">ValueChangedEventArgsオブジェクト</param>
    Private Sub shtInterfaceSettingDio_ValueChanged( _
        ByVal sender As Object, _
        ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)

        ' The Try covers the whole handler, so a failed conversion or a failure while updating
        ' other sheets is reported through ShowException instead of leaving the sheet event.
        Try
            '編集フラグをTrueにする
            Me.IsEdited = True

            Dim s As Integer = e.Position.Row \ 24
            Dim x As Integer = e.Position.Row Mod 24

            ' Each row's Tag carries the Channel it edits; when TryCast gives Nothing the edit is
            ' ignored, although IsEdited has already been set.
            Dim controlChannel As Channel = TryCast( _
                Me.shtInterfaceSettingDio.Rows(e.Position.Row).Tag, Channel)

            If controlChannel Is Nothing Then Exit Sub

            Select Case e.Position.Column
                Case SystemConst.InterfaceSettingColumns.IOFunction
                    ' The previous function is kept so that moves into and out of NotifyALM and
                    ' RemoteControl can still be detected after the new value is stored.
                    Dim beforData As IOFunctions = controlChannel.IOFunction

                    Dim func As Integer = CInt( _
                        Me.shtInterfaceSettingDio.GetValue(e.Position))
                    ' The cell holds the enum's integer value, which is cast straight to
                    ' IOFunctions.
                    controlChannel.IOFunction = CType(func, IOFunctions)


                    ' The DIO sheet wrapper is built before both RemoteControl checks so that they
                    ' share it.
                    Dim sheetManager As Sheets.DigitalIOSheets = _
                        New Sheets.DigitalIOSheets(Me.shtInterfaceSettingDio, Me.Settings)
                    ' While _isRun is False, the demand sheet is rebuilt whenever NotifyALM is
                    ' gained or lost (for example NotUsed to NotifyALM, or NotifyALM to NotUsed);
                    ' a change between two other functions leaves it alone.
                    If Not Me._isRun Then
                        If controlChannel.IOFunction = IOFunctions.NotifyALM OrElse _
                            beforData = IOFunctions.NotifyALM Then
                            ChangeDemandSheet()
                        End If
                    End If
                    ' Leaving RemoteControl while not running calls ChangeCombineExternalDevice
                    ' with True and removes the indoor settings bound to this channel for the zone
                    ' selected in ZoneTreeView; this runs before the next check, so an edit from
                    ' RemoteControl to RemoteControl makes both calls.
                    If Me._isRun = False AndAlso beforData = IOFunctions.RemoteControl Then
                        sheetManager.ChangeCombineExternalDevice( _
                           e.Position.Row, True)

                        Dim selectZone As Midarel.Entity.ZoneComposite = _
                                CType(Me.ZoneTreeView.SelectedNode.Tag, Midarel.Entity.ZoneComposite)
                        Dim indoorSheetManager As Sheets.IndoorSheets = _
                            New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, selectZone)
                        indoorSheetManager.DeleteDioIndoorSetting(controlChannel)
                    End If

                    ' Becoming RemoteControl calls ChangeCombineExternalDevice with False whatever
                    ' the value of _isRun.
                    If controlChannel.IOFunction = IOFunctions.RemoteControl Then
                        sheetManager.ChangeCombineExternalDevice( _
                            e.Position.Row, False)
                    End If

                    ' Only names containing "OUT" after their first character count as outputs
                    ' here, because IndexOf returns 0 for a name that starts with it. For outputs,
                    ' the cell to the right shows message 269 when NotUsed and "-" otherwise.
                    If controlChannel.Name.IndexOf("OUT", StringComparison.OrdinalIgnoreCase) > 0 Then

                        If controlChannel.IOFunction = IOFunctions.NotUsed Then
                            Me.shtInterfaceSettingDio.SetValue( _
                                e.Position.Column + 1, e.Position.Row, Me.MessageManager.GetMessage(269))
                        Else
                            Me.shtInterfaceSettingDio.SetValue( _
                                e.Position.Column + 1, e.Position.Row, "-")
                        End If
                    End If
                    ' The row's editable columns are reset for the new function, then channel
                    ' choices and tab visibility elsewhere in the window are refreshed, and
                    ' _isChangeControlIndoor is raised for code that reads it later.
                    sheetManager.ChangeEnableColumns(e.Position.Row, controlChannel.IOFunction)

                    Me.ChangeChannelItem()
                    Me.ChangeTabPageVisible()
                    Me._isChangeControlIndoor = True
                Case SystemConst.InterfaceSettingColumns.InOutSignal
                    ' Output channels keep their signal logic; only input channels take the edited
                    ' value.
                    If controlChannel.Name.IndexOf("OUT", StringComparison.OrdinalIgnoreCase) > 0 Then
                        Exit Sub
                    End If

                    Dim signalLogic As Integer = CInt( _
                        Me.shtInterfaceSettingDio.GetValue(e.Position))
                    controlChannel.SignalLogic = CType(signalLogic, SignalLogics)

                ' The general-signal value is stored for inputs and outputs alike and is cast to
                ' SignalLogics.
                Case SystemConst.InterfaceSettingColumns.InOutGeneral
                    Dim generalSignal As Integer = Convert.ToInt32( _
                        Me.shtInterfaceSettingDio.GetValue(e.Position))
                    controlChannel.GeneralSignal = CType(generalSignal, SignalLogics)

            End Select


        Catch ex As Exception
            Me.ShowException(ex)
        End Try

    End Sub


#End Region

#End Region

#Region "   パルスシート"

#Region "   メソッド"

    ''' <summary>一覧セル編集確定イベントハンドラ.</summary>
    ''' <param name="sender">Senderオブジェクト</param>
    ''' <param name="e">ValueChangingEventArgsオブジェクト</param>
    Private Sub shtInterfaceSettingPulse_ValueChanging( _
        ByVal sender As Object, _
        ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)

        If Not Me.shtInterfaceSettingPulse.Reentrant Then Exit Sub
        ' With no old function there is nothing to confirm. The same applies when the old function is
        ' None.
        If e.OldValue Is Nothing AndAlso _
            e.Position.Column = SystemConst.InterfaceSettingColumns.IOFunction Then Exit Sub


        Select Case e.Position.Column
            Case SystemConst.InterfaceSettingColumns.IOFunction

                ' e.OldValue is the function before the edit; the new value in e.Value is not
                ' consulted here.
                Dim beforeFunction As IOFunctions = CType(e.OldValue, IOFunctions)

                If beforeFunction <> IOFunctions.None Then

                    Dim sheetManager As New Sheets.PulseSheets(Me.shtInterfaceSettingPulse, Me.Settings)

                    ' Because of AndAlso, confirmation message 201 appears only when
                    ' CheckUsedIoFunction reports the old function as in use for this row. Any
                    ' answer but OK cancels the edit and keeps the old function.
                    If sheetManager.CheckUsedIoFunction( _
                     e.Position.Row, beforeFunction) AndAlso _
                            Me.MessageManager.Show( _
                            201, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) _
                            <> Windows.Forms.DialogResult.OK Then

                        e.Cancel = True
                    End If
                End If

            Case SystemConst.InterfaceSettingColumns.DisplayName
                ' An empty name is accepted without further checks, so any number of rows may be
                ' unnamed. A name made only of spaces is rejected with message 238, which quotes
                ' the column header.
                Dim displayName As String = Convert.ToString(e.Value)
                If String.IsNullOrEmpty(displayName) Then Exit Sub
                If String.IsNullOrEmpty(displayName.Trim()) Then    '入力値が空白なら、入力チェック

                    Me.ShowMessage(238, MessageBoxIcon.Warning, _
                    Me.shtInterfaceSettingPulse.ColumnHeaders(e.Position.Column, 1).Caption)

                    e.Cancel = True
                    Exit Sub
                End If

                ' Every other row is compared ignoring case, so "Meter1" is rejected with message
                ' 905 when "METER1" exists elsewhere. The edited row itself is skipped, so
                ' retyping its own name passes.
                For n As Integer = 0 To Me.shtInterfaceSettingPulse.MaxRows - 1

                    If n <> e.Position.Row Then
                        Dim cellValue As String = Me.shtInterfaceSettingPulse.GetText( _
                            SystemConst.InterfaceSettingColumns.DisplayName, n)

                        If String.Equals(displayName, cellValue, StringComparison.InvariantCultureIgnoreCase) Then

                            '他項目と重複
                            Me.ShowMessage(905, MessageBoxIcon.Warning, _
                            Me.shtInterfaceSettingPulse.ColumnHeaders(e.Position.Column, 1).Caption)

                            e.Cancel = True
                            Exit Sub
                        End If
                    End If
                Next

        End Select

    End Sub
    ''' <summary>一覧値変更完了イベントハンドラ.</summary>
    ''' <param name="sender">Senderオブジェクト</param>
    ''' <param name="e">ValueChangedEventArgsオブジェクト</param>
    Private Sub shtInterfaceSettingPulse_ValueChanged( _
        ByVal sender As Object, _
        ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)

        If Not Me.shtInterfaceSettingPulse.Reentrant Then Exit Sub

        '編集フラグをTrueにする
        Me.IsEdited = True

        ' The server whose pulse interfaces back this sheet depends on system type and, for
        ' Controller outside country N and for H_LINK and Web, on _selectedGatawayNo. A system
        ' type not listed here keeps the newly created ServerSetting.
        Dim server As New ServerSetting
        Select Case Me.Settings.SystemType
            Case SystemTypes.Controller
                If Me.Settings.CountryType = CountryTypes.N Then
                    server = Me.Settings.ControllerSetting
                Else
                    server = Me.Settings.IntelligentServerSettings(Me._selectedGatawayNo)
                End If
            Case SystemTypes.SystemH, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: the controller's pulses, which their file manager writes
                server = Me.Settings.ControllerSetting
            Case SystemTypes.ME, SystemTypes.MEBACnet, SystemTypes.ME_J, SystemTypes.MEBACnet_J, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                server = Me.Settings.CompliantSetting
            Case SystemTypes.H_LINK, SystemTypes.Web ' Web: the selected server's pulses, which its file manager writes
                server = Me.Settings.ServerSettings(Me._selectedGatawayNo)
        End Select

        ' Each pulse interface covers eight rows; for example, row 19 maps to interface 2, channel
        ' 3 (19 \ 8 = 2, 19 Mod 8 = 3).
        Dim s As Integer = e.Position.Row \ 8
        Dim x As Integer = e.Position.Row Mod 8
        Dim controlChannel As Channel
        ' For country type N on Controller or SystemH, the channel comes from the controller's
        ' built-in pulse interfaces instead of the server chosen above.
        If Me.Settings.CountryType = CountryTypes.N AndAlso (Me.Settings.SystemType = SystemTypes.Controller OrElse _
                                                             Me.Settings.SystemType = SystemTypes.SystemH) Then
            controlChannel = Me.Settings.ControllerBuildInSetting.PulseInterface(s).Channels(x)
        Else
            controlChannel = server.PulseInterface(s).Channels(x)
        End If

        Select Case e.Position.Column
            Case SystemConst.InterfaceSettingColumns.IOFunction

                Dim func As Integer = CInt( _
                    Me.shtInterfaceSettingPulse.GetValue(e.Position))
                controlChannel.IOFunction = CType(func, IOFunctions)
                ' Any function other than ElectricEnergy clears the serial number to 0 and empties
                ' the pulse constant and name, then locks those two cells. Switching back to
                ' ElectricEnergy unlocks them but does not restore the cleared values.
                If controlChannel.IOFunction <> IOFunctions.ElectricEnergy Then
                    'シリアル番号
                    Me.shtInterfaceSettingPulse.SetValue(SystemConst.InterfaceSettingColumns.SerialNo, e.Position.Row, 0)
                    'パルス定数
                    Me.shtInterfaceSettingPulse.SetValue(SystemConst.InterfaceSettingColumns.PulseConstants, e.Position.Row, Nothing)
                    'コメント
                    Me.shtInterfaceSettingPulse.SetValue(SystemConst.InterfaceSettingColumns.DisplayName, e.Position.Row, "")

                    'パルス定数とコメントのロック
                    Me.shtInterfaceSettingPulse(SystemConst.InterfaceSettingColumns.PulseConstants, e.Position.Row).Enabled = False
                    Me.shtInterfaceSettingPulse(SystemConst.InterfaceSettingColumns.DisplayName, e.Position.Row).Enabled = False
                Else
                    'パルス定数とコメントのロック解除
                    Me.shtInterfaceSettingPulse(SystemConst.InterfaceSettingColumns.PulseConstants, e.Position.Row).Enabled = True
                    Me.shtInterfaceSettingPulse(SystemConst.InterfaceSettingColumns.DisplayName, e.Position.Row).Enabled = True
                End If

                Me.ChangeChannelItem()
            ' The remaining columns copy the cell value straight into the channel with CDbl, CStr
            ' or CInt; this handler has no Try, so a conversion failure is not caught here.
            Case SystemConst.InterfaceSettingColumns.PulseConstants
                controlChannel.PulseConstants = _
                    CDbl(Me.shtInterfaceSettingPulse.GetValue(e.Position))
            Case SystemConst.InterfaceSettingColumns.DisplayName
                controlChannel.DisplayName = _
                    CStr(Me.shtInterfaceSettingPulse.GetValue(e.Position))
            Case SystemConst.InterfaceSettingColumns.SerialNo
                controlChannel.SerialNo = _
                    CInt(Me.shtInterfaceSettingPulse.GetValue(e.Position))
        End Select
        ' Clearing the saved text ends byte-limit tracking for this edit; EnterEdit stores a fresh
        ' value when the next edit starts.
        Me._oldActiveCellValue = String.Empty
    End Sub

    '編集を開始します。
    Private Sub shtInterfaceSettingPulse_EnterEdit( _
           ByVal sender As System.Object, _
           ByVal e As GrapeCity.Win.ElTabelleSheet.EnterEditEventArgs) _
           Handles shtInterfaceSettingPulse.EnterEdit
        Try
            ' Captures the text before typing starts, so CellNotify has a value to roll back to
            ' even if the first keystroke already exceeds the limit.
            Me._oldActiveCellValue = Me.shtInterfaceSettingPulse.ActiveCell.Text
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    '変更があった時に発生します。
    Private Sub shtInterfaceSettingPulse_CellNotify( _
           ByVal sender As Object, _
           ByVal e As GrapeCity.Win.ElTabelleSheet.CellNotifyEventArgs) _
           Handles shtInterfaceSettingPulse.CellNotify

        Try
            If e.Name <> GrapeCity.Win.ElTabelleSheet.CellNotifyEvents.ValueChanged Then Exit Sub

            Dim nowSelectionStart As Integer = 0

            Select Case e.Position.Column
                Case SystemConst.InterfaceSettingColumns.DisplayName
                    Dim count As Integer
                    ' The limit is counted in UTF-8 bytes, not characters. With MaxLength 10, four
                    ' kana (3 bytes each, 12 bytes) exceed it, while ten ASCII letters do not.
                    count = System.Text.Encoding.UTF8.GetByteCount(Me.shtInterfaceSettingPulse.ActiveCell.Text)
                    Dim activeEditor As GrapeCity.Win.ElTabelleSheet.Editors.TextEditor = _
                        CType(Me.shtInterfaceSettingPulse.ActiveCell.Editor, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)
                    ' A MaxLength of 0 turns the check off. When the limit is exceeded, the text
                    ' reverts to the last accepted value and the caret moves one position left of
                    ' where it was; otherwise the new text becomes the rollback value.
                    If activeEditor.MaxLength > 0 AndAlso activeEditor.MaxLength < count Then
                        nowSelectionStart = activeEditor.SelectionStart
                        Me.shtInterfaceSettingPulse.ActiveCell.Text = Me._oldActiveCellValue
                        activeEditor.SelectionStart = nowSelectionStart - 1
                    Else
                        Me._oldActiveCellValue = Me.shtInterfaceSettingPulse.ActiveCell.Text
                    End If
            End Select
        Catch ex As Exception
            Me.ShowException(ex)
        End Try

    End Sub

    'キーダウン
    Private Sub shtInterfaceSettingPulse_KeyDown( _
          ByVal sender As Object, _
          ByVal e As System.Windows.Forms.KeyEventArgs) _
          Handles shtInterfaceSettingPulse.KeyDown


        ' Backspace and Delete are intercepted only on the pulse-constant cell of a selected row.
        ' There they blank the value and mark the key handled, so the editor does not process it.
        If Me.shtInterfaceSettingPulse.ActivePosition.Row < 0 Then Exit Sub
        If Me.shtInterfaceSettingPulse.ActivePosition.Column <> SystemConst.InterfaceSettingColumns.PulseConstants Then Exit Sub
        'パルス(任意)の時、何もしない(コメント欄は書き込み可能)
        If Convert.ToInt32(Me.shtInterfaceSettingPulse(SystemConst.InterfaceSettingColumns.IOFunction, Me.shtInterfaceSettingPulse.ActivePosition.Row).Value) _
            = IOFunctions.ElectricEnergy Then
            Exit Sub
        End If
        Select Case e.KeyCode
            Case Keys.Back, Keys.Delete
                Me.shtInterfaceSettingPulse.SetValue(SystemConst.InterfaceSettingColumns.PulseConstants, Me.shtInterfaceSettingPulse.ActivePosition.Row, Nothing)
                e.Handled = True
            Case Else

        End Select
    End Sub


#End Region

#End Region

    ''' <summary>
    ''' Every row must carry a Channel in its Tag: DirectCast throws on any other type, and a
    ''' missing tag gives a null reference, and nothing here catches either. Only the function and
    ''' signal-logic columns are copied, with no updates to other sheets.
    ''' </summary>
    Private Sub BuiltInIoChannelSheet_ValueChanged(sender As Object, e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)
        Me.IsEdited = True

        Dim channelObject As Channel = DirectCast(Me.BuiltInIoChannelSheet.Rows(e.Position.Row).Tag, Channel)

        Select Case e.Position.Column
            Case SystemConst.InterfaceSettingColumns.IOFunction
                Dim iOFunction As Integer = Convert.ToInt32(Me.BuiltInIoChannelSheet.GetValue(e.Position))
                channelObject.IOFunction = CType(iOFunction, IOFunctions)
            Case SystemConst.InterfaceSettingColumns.InOutSignal
                Dim signalLogic As Integer = Convert.ToInt32(Me.BuiltInIoChannelSheet.GetValue(e.Position))
                channelObject.SignalLogic = CType(signalLogic, SignalLogics)
        End Select
    End Sub

    ''' <summary>サーバ選択変更イベントハンドラ</summary>
    ''' <param name="sender">Senderオブジェクト</param>
    ''' <param name="e">イベント引数</param>
    Private Sub cmbServer_SelectedIndexChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles cmbServer.SelectedIndexChanged

        Try
            ' For H_LINK with an integration server, and for iTC, _selectedGatawayNo is the combo
            ' index plus one (index 0 selects 1); in every other case it equals the index.
            Select Case Me.Settings.SystemType
                Case SystemTypes.H_LINK
                    If Me.Settings.SystemSetting.IntegrationServer Then
                        Me._selectedGatawayNo = Me.cmbServer.SelectedIndex + 1
                    Else
                        Me._selectedGatawayNo = Me.cmbServer.SelectedIndex
                    End If

                Case SystemTypes.iTC

                    Me._selectedGatawayNo = Me.cmbServer.SelectedIndex + 1

                Case Else
                    Me._selectedGatawayNo = Me.cmbServer.SelectedIndex
            End Select
            ' Both sheets are refilled for the new selection in the same order (values, hidden
            ' interfaces, headers) between BeginSheetUpdate and EndSheetUpdate. The Finally
            ' reaches EndSheetUpdate on both even when a step throws.
            Dim digitalIOSheets As New Sheets.DigitalIOSheets(Me.shtInterfaceSettingDio, Me.Settings)
            Dim pulseSheets As New Sheets.PulseSheets(Me.shtInterfaceSettingPulse, Me.Settings)

            Try
                digitalIOSheets.BeginSheetUpdate()
                digitalIOSheets.SetValue(Me._selectedGatawayNo)
                digitalIOSheets.ChangeInterfaceHidden(Me._selectedGatawayNo)
                digitalIOSheets.SetHeader(Me._selectedGatawayNo)

                pulseSheets.BeginSheetUpdate()
                pulseSheets.SetValue(Me._selectedGatawayNo)
                pulseSheets.ChangeInterfaceHidden(Me._selectedGatawayNo)
                pulseSheets.SetHeader(Me._selectedGatawayNo)
            Finally
                If digitalIOSheets IsNot Nothing Then
                    digitalIOSheets.EndSheetUpdate()
                End If
                If pulseSheets IsNot Nothing Then
                    pulseSheets.EndSheetUpdate()
                End If
            End Try

        Catch ex As Exception
            Me.ShowException(ex)
        End Try

    End Sub

#Region "   屋外機シート"

    ''' <summary>屋外機選択シートブロック選択イベントハンドラ.</summary>
    ''' <param name="sender">Senderオブジェクト</param>
    ''' <param name="e">BlockSelectedEventArgsオブジェクト</param>
    Private Sub shtOutdoor_BlockSelected( _
        ByVal sender As Object, _
        ByVal e As GrapeCity.Win.ElTabelleSheet.BlockSelectedEventArgs) _
        Handles shtOutdoor.BlockSelected
        Try
            Me.ChangeOutdoorMenuEnabled()
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>屋外機選択シートセルクリックイベントハンドラ.</summary>
    ''' <param name="sender">Senderオブジェクト</param>
    ''' <param name="e">ClickEventArgsオブジェクト</param>
    Private Sub shtOutdoor_CellClick( _
        ByVal sender As Object, _
        ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs) _
        Handles shtOutdoor.CellClick

        Try
            '' メニューの有効無効をセット
            Me.ChangeOutdoorMenuEnabled()

            ' The menu state is refreshed on every click, but only a click on the model-name cell
            ' of a row tagged with an OutdoorSetting opens the selection dialog.
            If e.Column <> SystemConst.OutdoorColumns.ModelName Then Exit Sub

            If TypeOf Me.shtOutdoor.Rows(e.Row).Tag Is Midarel.Entity.OutdoorSetting = False Then Exit Sub

            Dim outdoor As Midarel.Entity.OutdoorSetting = DirectCast(Me.shtOutdoor.Rows(e.Row).Tag, Midarel.Entity.OutdoorSetting)

            '' 選択ダイアログの表示
            Using dialog As New OutdoorModelSelectDialog

                ' The dialog starts from the system's type, model number and country and from the
                ' row's current unit type and capacity. On OK both values are written back, and
                ' the capacity record for the new pair supplies the name shown in the model
                ' column; any other result returns and leaves the row unchanged.
                dialog.SystemType = Me.Settings.SystemType
                dialog.SystemModelNo = Me.Settings.SystemModelNo
                dialog.CountryType = Me.Settings.CountryType
                dialog.SelectedUnitType = outdoor.UnitType
                dialog.SelectedCapacityNo = outdoor.CapacityNo
                dialog.Parameter = Me.Parameter
                If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    '' 選択されたシステムモデル、タイプ名を上書きセット
                    outdoor.UnitType = dialog.SelectedUnitType
                    outdoor.CapacityNo = dialog.SelectedCapacityNo
                Else
                    Exit Sub
                End If
            End Using

            '' 屋外機情報の再取得
            Dim outdoorCapacity As Midarel.Entity.OutdoorCapacity = _
                Me.Parameter.EquipmentEntity.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)

            '' タイプ名更新
            Me.shtOutdoor(SystemConst.OutdoorColumns.ModelName, e.Row).Value = _
                outdoorCapacity.Name

        Catch ex As Exception
            Me.ShowException(ex)
        End Try

    End Sub

    'セル更新した時発生します
    Private Sub shtOutdoor_CellNotify( _
            ByVal sender As Object, _
            ByVal e As GrapeCity.Win.ElTabelleSheet.CellNotifyEventArgs) _
        Handles shtOutdoor.CellNotify

        ' Only ValueChanged notifications on Name cells of OutdoorSetting rows are checked, using
        ' the same UTF-8 byte limit and rollback as the pulse sheet and the same shared
        ' _oldActiveCellValue field.
        Select Case e.Name
            Case GrapeCity.Win.ElTabelleSheet.CellNotifyEvents.ValueChanged
                Dim nowSelectionStart As Integer = 0
                'シート種類チェック
                If TypeOf Me.shtOutdoor.Rows(e.Position.Row).Tag Is Midarel.Entity.OutdoorSetting = False Then Exit Sub
                Select Case e.Position.Column
                    Case SystemConst.OutdoorColumns.Name
                        Dim count As Integer
                        count = System.Text.Encoding.UTF8.GetByteCount(Me.shtOutdoor.ActiveCell.Text)
                        Dim activeEditor As GrapeCity.Win.ElTabelleSheet.Editors.TextEditor = _
                            CType(Me.shtOutdoor.ActiveCell.Editor, GrapeCity.Win.ElTabelleSheet.Editors.TextEditor)
                        If activeEditor.MaxLength > 0 AndAlso activeEditor.MaxLength < count Then
                            nowSelectionStart = activeEditor.SelectionStart
                            Me.shtOutdoor.ActiveCell.Text = Me._oldActiveCellValue
                            activeEditor.SelectionStart = nowSelectionStart - 1
                        Else
                            Me._oldActiveCellValue = Me.shtOutdoor.ActiveCell.Text
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>マウス移動イベント.</summary>
    ''' <param name="sender">Senderオブジェクト</param>
    ''' <param name="e">e</param>
    Private Sub shtOutdoor_MouseMove( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles shtOutdoor.MouseMove
        Try
            Dim hitTestRange As New GrapeCity.Win.ElTabelleSheet.Range()
            '' シートヒットテスト
            If shtOutdoor.HitTest(New Point(e.X, e.Y), hitTestRange) = GrapeCity.Win.ElTabelleSheet.SheetArea.Cells Then
                If hitTestRange.LeftColumn = SystemConst.OutdoorColumns.ModelName Then
                    Me.shtOutdoor.CrossCursor = Cursors.Hand
                Else
                    Me.shtOutdoor.CrossCursor = Nothing
                End If
            End If

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    ''' <summary>値変更中イベントハンドラ.</summary>
    ''' <param name="sender">Senderオブジェクト</param>
    ''' <param name="e">ValueChangingEventArgsオブジェクト</param>
    Private Sub shtOutdoor_ValueChanging( _
        ByVal sender As Object, _
        ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs) _
        Handles shtOutdoor.ValueChanging

        Dim modelNo As Integer
        Dim message As String

        Try
            ' All checks are skipped while Reentrant is False or when the row is not tagged with
            ' an OutdoorSetting.
            If Me.shtOutdoor.Reentrant = False OrElse TypeOf Me.shtOutdoor.Rows(e.Position.Row).Tag Is Midarel.Entity.OutdoorSetting = False Then Exit Sub
            Dim outdoor As Midarel.Entity.OutdoorSetting = DirectCast(Me.shtOutdoor.Rows(e.Position.Row).Tag, Midarel.Entity.OutdoorSetting)

            Select Case e.Position.Column
                Case SystemConst.OutdoorColumns.Address
                    '' サーバー情報が選択されていない場合は処理しない
                    If Me._isRun Then Exit Sub
                    If (Me.shtOutdoor.IsRunning) Then Exit Sub

                    '' 値の補正
                    If e.Value Is Nothing Then

                        Dim inputValue As String = Me.shtOutdoor.ActiveCell.Text
                        Dim correctValue As Integer = 0
                        Integer.TryParse(inputValue, correctValue)
                        If correctValue = 0 Then Exit Sub
                        e.Value = correctValue
                    End If


                    '' メッセージの種類を選択
                    message = String.Empty
                    ' The text inserted into messages 274 and 283 is message 273 for Controller,
                    ' SystemH, iTC and E2, and message 272 for every other type.
                    Select Case Me.Settings.SystemType
                        Case SystemTypes.Controller, SystemTypes.SystemH, SystemTypes.iTC, SystemTypes.E2
                            message = Me.MessageManager.GetMessage(273)
                        Case Else
                            message = Me.MessageManager.GetMessage(272)
                    End Select

                    '24ユニット以上接続できない
                    modelNo = Me.Settings.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, Convert.ToInt32(e.Value)).Count
                    ' The count is of the units GetOutdoorListToInterface returns for this unit's
                    ' server and the new address. At 24 or more the edit is rejected; from 16 to
                    ' 23 message 283 asks for Yes; below 16 it passes silently. For example, 20
                    ' listed units prompt the question, and No cancels the edit.
                    If modelNo >= 24 Then
                        Me.ShowMessage(274, MessageBoxIcon.Warning, _
                        message, 24)
                        'キャンセル
                        e.Cancel = True
                        Exit Sub
                    End If

                    '' 制限台数が16台以上であれば確認ダイアログを表示
                    If modelNo < 16 Then Exit Sub
                    If MessageBox.Show( _
                        Me.MessageManager.GetMessage( _
                            283, _
                            message, _
                            16, _
                            17), _
                        Me.Text, _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                        e.Cancel = True
                        Exit Sub

                    End If
                Case SystemConst.OutdoorColumns.Name
                    ' A Nothing or empty name is accepted; a name made only of spaces is rejected
                    ' with message 238, which quotes the column header.
                    If e.Value Is Nothing Then Exit Sub
                    If String.IsNullOrEmpty(e.Value.ToString) Then Exit Sub
                    If String.IsNullOrEmpty(e.Value.ToString.Trim) Then
                        Me.ShowMessage(238, MessageBoxIcon.Warning, _
                        Me.shtOutdoor.ColumnHeaders(e.Position.Column).Caption)

                        e.Cancel = True
                        Exit Sub
                    End If


                Case SystemConst.OutdoorColumns.OutdoorNo
                    ' Convert.ToInt32 turns a Nothing value into 0, which is then checked like any
                    ' other number. A True result from CheckOutdoorNo counts as a clash, which is
                    ' reported with message 211 and cancelled.
                    Dim no As Integer = Convert.ToInt32(e.Value)

                    ' 屋外機号機の重複チェック
                    Dim sheetManager As Sheets.OutdoorSheets _
                        = New Sheets.OutdoorSheets(Me.shtOutdoor, Me.Settings)

                    If sheetManager.CheckOutdoorNo(no) Then
                        ' エラー
                        Me.ShowMessage(211, MessageBoxIcon.Warning, _
                            no)

                        e.Cancel = True
                        Exit Sub
                    End If
            End Select

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

#End Region
End Class
