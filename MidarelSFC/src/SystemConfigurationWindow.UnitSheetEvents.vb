' Keeps two grid sheets, one of outdoor units and one of indoor units, in step with the setting
' objects stored in each row's Tag. Outdoor cell changes are copied column by column into the
' row's OutdoorSetting, and most of them are also forwarded to dependent unit rows through
' ChangeChildrenUnitValue. Indoor handlers open a model selection dialog, check model IDs and
' names before a change is committed, and refresh menus and the cursor. The field
' _oldActiveCellValue is shared between the sheets: outdoor EnterEdit and the indoor byte-limit
' check store the last accepted text in it, the indoor check restores from it, and the outdoor
' value handler clears it. The outdoor value handler and the indoor value-changing handler both do
' nothing while their sheet's Reentrant flag is False, which the indoor handler uses around its
' own SetValue call.
Option Strict On
Option Explicit On

Imports PSC.Framework.Collections
Imports PSC.Framework.Objects
Imports PSC.Framework.Common
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Common
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Utility
Imports GrapeCity.Win.ElTabelleSheet
Imports CellNotifyEventArgs = GrapeCity.Win.ElTabelleSheet.CellNotifyEventArgs
Imports Editors = GrapeCity.Win.ElTabelleSheet.Editors
Imports Midarel.SFC.UI.Forms.Control

Partial Public Class SystemConfigurationWindow
    Inherits BaseWindow

    '############################################
    '
    ' <Start>屋外設定情報の検索処理に関する項目
    '
    '############################################

    Private Sub shtOutdoor_ValueChanged(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangedEventArgs)
        ' While Reentrant is False the handler does nothing, so values written by code in that
        ' state do not start another round of child updates.
        If shtOutdoor.Reentrant = False Then Exit Sub
        Dim shtRows As GrapeCity.Win.ElTabelleSheet.Rows = CType(Me.shtOutdoor, Sheet).Rows

        ' Rows whose Tag is not an OutdoorSetting are ignored, and IsEdited is set only after this
        ' check, so edits on such rows do not mark the window as changed.
        If TryCast(shtRows(e.Position.Row).Tag, OutdoorSetting) Is Nothing Then Exit Sub

        '設定値変更フラグの設定
        Me.IsEdited = True

        ' The helper wraps this sheet and the current Settings; columns 0 and 3 use it to rebuild
        ' interface choices, renumber model IDs and serial numbers, and insert combined models.
        Dim shtItem As New Sheets.OutdoorSheets(Me.shtOutdoor, Me.Settings)
        ' The Tag is the OutdoorSetting object itself, so every assignment below changes the
        ' stored setting in place.
        Dim outdoor As OutdoorSetting = CType(CType(Me.shtOutdoor, Sheet).Rows(e.Position.Row).Tag, OutdoorSetting)

        ' Each column maps to one OutdoorSetting property; most cases pass the same column index
        ' and new value to ChangeChildrenUnitValue so the units under this row follow the change.
        Select Case e.Position.Column
            Case 0
                ' Order matters for a server change: children are updated first, then this row's
                ' interface list is rebuilt, then model IDs are renumbered, and serial numbers are
                ' renumbered only for the CM system type.
                outdoor.Server = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))
                ' サーバに付加されて設定されるバックエンドデータを変更
                Me.ChangeChildrenUnitValue(e.Position.Column, e.Position.Row, outdoor.Server)

                ' I/F選択肢が変更となる可能性が有るため再設定
                shtItem.ChangeInterfaceItem(e.Position.Row)

                '機種ID採番処理
                shtItem.NumberingModelID()
                '製番№採番
                If Settings.SystemType = SystemTypes.CM Then
                    shtItem.NumberingSerialNo()
                End If
            Case 1
                ' GetValue returning 0 is treated as no list value, so the typed text is parsed
                ' instead: text "3" gives InterfaceNo 3, text "abc" gives 0.
                Dim interfaceNoText As Integer = CInt(CType(Me.shtOutdoor, AbstractSheet).GetValue(e.Position))
                If interfaceNoText = 0 Then
                    Dim st As String = CType(Me.shtOutdoor, AbstractSheet).GetText(e.Position)
                    If Integer.TryParse(st, Nothing) Then
                        outdoor.InterfaceNo = Integer.Parse(st)
                    Else
                        outdoor.InterfaceNo = 0
                    End If
                Else
                    outdoor.InterfaceNo = interfaceNoText
                End If

                ' サーバに付加されて設定されるバックエンドデータを変更
                Me.ChangeChildrenUnitValue(e.Position.Column, e.Position.Row, outdoor.InterfaceNo)

            Case 2
                ' The line address is stored and forwarded to child units unchanged.
                outdoor.LineAddress = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))
                ' サーバに付加されて設定されるバックエンドデータを変更
                Me.ChangeChildrenUnitValue(e.Position.Column, e.Position.Row, outdoor.LineAddress)

            Case 3
                ' The capacity is looked up from the row's current UnitType and CapacityNo; if
                ' none exists the handler exits before storing anything, and _oldActiveCellValue
                ' is left as it was.
                Dim ocpty As OutdoorCapacity = Me.Parameter.EquipmentEntity.GetOutdoorCapacity(CType(outdoor.UnitType, Integer), outdoor.CapacityNo)
                If ocpty Is Nothing Then Exit Sub
                ' After the model text is stored, column 10 is zeroed, column 4 gets the first
                ' combined model or the capacity name, column 6 gets 1, and only then does
                ' InsertCombinatedModel receive the found capacity.
                outdoor.CombinatedModel = CStr(CType(Me.shtOutdoor, AbstractSheet).GetValue(e.Position))
                '複数モデル指定の場合 
                CType(Me.shtOutdoor, AbstractSheet).SetValue(10, e.Position.Row, 0)                                        ' 先に機種IDを０にする
                If ocpty.CombinedModel.Count <> 0 Then                                                  ' 合算処理モデルがある場合は、値を代入（東）
                    CType(Me.shtOutdoor, AbstractSheet).SetValue(4, e.Position.Row, ocpty.CombinedModel.Item(0)) ' 合算処理を行うモデルのみ取得
                Else                                                                                    'それ以外はモデル名をそのまま設定
                    CType(Me.shtOutdoor, AbstractSheet).SetValue(4, e.Position.Row, ocpty.Name)
                End If
                CType(Me.shtOutdoor, AbstractSheet).SetValue(6, e.Position.Row, 1)                    ' 台数を１台設定(重複合算用)

                'オブジェクトに値を反映
                shtItem.InsertCombinatedModel(e.Position.Row, ocpty)

            Case 4
                ' The model name is stored only on this row and is not forwarded to child units.
                outdoor.ModelName = CStr(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))

            Case 5
                ' GetText is used here instead of GetValue, so the displayed text is what gets
                ' stored and forwarded.
                outdoor.UnitName = CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetText(e.Position)
                Me.ChangeChildrenUnitValue(e.Position.Column, e.Position.Row, outdoor.UnitName)

            Case 6
                ' The unit count is stored on this row only.
                outdoor.ModelNo = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))

            Case 7
                ' The channel is converted to an I/O number by GetPowerMeterIoNo and written into
                ' column 12 of the same row, while the children receive the channel itself.
                outdoor.PowerMeterChannel = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))
                Dim powerMeterDioNo As Integer = GetPowerMeterIoNo(outdoor.PowerMeterChannel)
                '現在データDIONo　電力計
                CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(12, e.Position.Row, powerMeterDioNo)
                ' サーバに付加されて設定されるバックエンドデータを変更
                Me.ChangeChildrenUnitValue(e.Position.Column, e.Position.Row, outdoor.PowerMeterChannel)

            Case 8
                ' The raw cell value is converted to the Permissions enumeration before it is
                ' stored and forwarded.
                Dim fileWrite As Permissions = CType(CType(Me.shtOutdoor, AbstractSheet).GetValue(e.Position), Permissions)
                outdoor.FileWrite = fileWrite
                ' サーバに付加されて設定されるバックエンドデータを変更
                Me.ChangeChildrenUnitValue(e.Position.Column, e.Position.Row, outdoor.FileWrite)

            Case 9
                ' The local serial number is stored and forwarded to children.
                Dim serialNo As Integer = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))
                outdoor.LocalSerialNo = serialNo
                ' サーバに付加されて設定されるバックエンドデータを変更
                Me.ChangeChildrenUnitValue(e.Position.Column, e.Position.Row, outdoor.LocalSerialNo)

            Case 10
                ' ParentID is stored on this row only, with no child update.
                outdoor.ParentID = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))

            Case 11
                ' 機番表示列に機番が変わった場合、機種№列もそれに併せて変更
                Dim no As Integer = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))
                ' The number from column 11 is forwarded to the children as column 10, not 11, and
                ' then stored as outdoor.No.
                Me.ChangeChildrenUnitValue(10, e.Position.Row, no)
                outdoor.No = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))

            Case 12
                ' The column 12 value is not kept on OutdoorSetting; it is only forwarded to the
                ' child units.
                Dim setAddress As Integer = CInt(CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).GetValue(e.Position))

                Me.ChangeChildrenUnitValue(e.Position.Column, e.Position.Row, setAddress)
        End Select

        ' The field is cleared after any column that runs to the end; the early exits above leave
        ' it unchanged.
        _oldActiveCellValue = String.Empty
    End Sub

    Private Sub shtOutdoor_EnterEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.EnterEditEventArgs) Handles shtOutdoor.EnterEdit
        Try
            ' Stores the cell text as editing starts, in the field the indoor byte-limit check
            ' uses to restore text.
            _oldActiveCellValue = CType(Me.shtOutdoor, Sheet).ActiveCell.Text
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub shtOutdoor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles shtOutdoor.KeyDown
        Try
            ' A negative active row means no cell is active, so no key is handled.
            If CType(Me.shtOutdoor, Sheet).ActivePosition.Row < 0 Then Exit Sub
            Select Case e.KeyCode
                Case Keys.V                                                                                     'Ctrl + V時の値をペーストし、有効な入力値かチェックする

                    If e.Control = False Then Exit Sub
                    ' Only Ctrl+V on an enabled cell in column 3 is handled; every other key is
                    ' left to the sheet.
                    If CType(Me.shtOutdoor, Sheet).ActivePosition.Column <> 3 OrElse CType(Me.shtOutdoor, Sheet).ActiveCell.Enabled = False Then Exit Sub

                    ' The default paste is suppressed before the lookup, so clipboard text that
                    ' matches no model leaves the cell unchanged.
                    e.Handled = True

                    Dim outdoor As OutdoorSetting = CType(CType(Me.shtOutdoor, Sheet).Rows(CType(Me.shtOutdoor, Sheet).ActivePosition.Row).Tag, OutdoorSetting)
                    Dim outdoorConditionTemp As OutdoorSetting = New OutdoorSetting

                    'クリップボードから値を取得
                    outdoorConditionTemp.CombinatedModel = Clipboard.GetText

                    'キャパシティから名称と種別を検索 
                    'あらかじめキャパシティデータ読み込み
                    Static targetOutdoorList As New Dictionary(Of String, OutdoorSetting)                                                                              'クラス内キャッシュ
                    ' The Static dictionary above lives as long as this window instance and maps
                    ' pasted text to a resolved OutdoorSetting, so pasting the same text again
                    ' skips the scan.
                    Dim isFindFlag As Boolean = False

                    'すでに検索済みの場合
                    If targetOutdoorList.ContainsKey(outdoorConditionTemp.CombinatedModel) = True Then
                        outdoorConditionTemp = targetOutdoorList.Item(outdoorConditionTemp.CombinatedModel)
                        isFindFlag = True
                    Else
                        Dim model As Midarel.Entity.OutdoorModel
                        ' This is a linear scan over every outdoor model and its capacities, using
                        ' an ordinal, case-sensitive name comparison, and the first match wins.
                        For Each model In Me.Parameter.EquipmentEntity.Outdoor
                            Dim capacity As Midarel.Entity.OutdoorCapacity
                            For Each capacity In model.Capacity
                                If capacity.Name.Equals(outdoorConditionTemp.CombinatedModel, StringComparison.Ordinal) = True Then
                                    ' A matching capacity whose unit type is not connectable ends
                                    ' the handler with nothing cached and nothing pasted.
                                    If SystemDefault.ConnectableOutdoorUnit.Contains(capacity.UnitType) = False Then Exit Sub
                                    outdoorConditionTemp.ModelName = capacity.Name
                                    outdoorConditionTemp.CapacityNo = capacity.No
                                    outdoorConditionTemp.UnitType = capacity.UnitType
                                    ' Only connectable matches are cached; text that matches
                                    ' nothing is not cached and is scanned again on the next
                                    ' paste.
                                    targetOutdoorList.Add(outdoorConditionTemp.CombinatedModel, outdoorConditionTemp)
                                    isFindFlag = True
                                    Exit For
                                End If
                            Next
                            ' Leaves the outer model loop once the inner loop has found a match.
                            If isFindFlag = True Then Exit For
                        Next
                    End If

                    If isFindFlag Then
                        '取得した値を反映 
                        outdoor.UnitType = outdoorConditionTemp.UnitType
                        outdoor.CapacityNo = outdoorConditionTemp.CapacityNo
                        CType(Me.shtOutdoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(CType(Me.shtOutdoor, Sheet).ActivePosition, outdoorConditionTemp.CombinatedModel)
                    End If

            End Select
        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    '############################################
    '
    '  室内設定情報の検索処理に関する項目
    '
    '############################################

    Private Sub shtIndoor_BlockSelected(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.BlockSelectedEventArgs) Handles shtIndoor.BlockSelected
        Try
            ' Menu enablement is recalculated whenever a block of indoor cells is selected.
            ChangeIndoorMenuEnabled()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub


    Private Sub shtIndoor_CellClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs) Handles shtIndoor.CellClick
        Try
            ' Menus are refreshed on every click, before the column check, so clicks outside
            ' column 7 update them too.
            ChangeIndoorMenuEnabled()

            ' Only column 7 opens the model selection dialog.
            If e.Column <> 7 Then Exit Sub

            Using dialog As New IndoorModelSelectDialog()
                Dim indoor As IndoorSetting = CType(CType(Me.shtIndoor, Sheet).Rows(e.Row).Tag, IndoorSetting)
                dialog.Parameter = Me.Parameter
                dialog.SystemType = Settings.SystemType
                dialog.SystemModelNo = Settings.SystemModelNo
                dialog.UnitType = indoor.UnitType
                dialog.ModelType = indoor.ModelType
                dialog.CapacityNo = indoor.CapacityNo
                ' The dialog receives the row's current unit type, model type and capacity, plus
                ' DIO information built from the current Settings.
                dialog.DioDictionary = SettingUtility.MakeDioInformation(Me.Settings)
                ' If the dialog is cancelled, the IndoorSetting is left unchanged.
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

                ' 特殊機のチェック
                Dim isSpecialModel As Boolean
                ' This is evaluated before the dialog values are copied, so it is True when the
                ' row was neither custom nor generic before the change.
                If indoor.IsCustom = True OrElse indoor.IsGeneric = True Then
                    isSpecialModel = False
                Else
                    isSpecialModel = True
                End If

                ' コンポスターの場合その情報を保持しておく
                Dim isCompostModel As Boolean = (indoor.ModelType = ModelTypes.CP)

                indoor.UnitType = dialog.UnitType
                indoor.ModelType = dialog.ModelType
                indoor.CapacityNo = dialog.CapacityNo

                ' IsCustom and IsGeneric are read again after the new values are assigned, so
                ' column 18 is zeroed only when they were False before the dialog and report True
                ' now.
                If isSpecialModel = True Then
                    ' キャパシティno = 0は特殊機なのでforce_atention=0を入れる
                    If indoor.IsCustom = True OrElse indoor.IsGeneric = True Then
                        CType(Me.shtIndoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(18, e.Row, 0)
                    End If
                End If

                ' The column 4 data is cleared only when the model was CP before the dialog and is
                ' no longer CP.
                If isCompostModel = True AndAlso indoor.ModelType <> ModelTypes.CP Then
                    ' コンポスター情報の破棄
                    CType(Me.shtIndoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(4, e.Row, 0)
                End If

                '#############################################################################
                ' #
                '              GroupBSのLPBモードのときの初期化処理は、システム設定へ(CustomIndoorSettingTab)
                ' #
                '############################################################################

                If Me.Settings.SystemType = SystemTypes.GroupB Then
                    ' 制御mode情報項目
                    indoor.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(indoor, Me.Settings.SystemSetting.TemperatureUnit, Me.Settings.ServerType)
                End If

                ' 機種名称設定
                Dim capacityT As IndoorCapacity = Me.Parameter.EquipmentEntity.GetIndoorCapacity(CType(indoor.ModelType, Integer), indoor.CapacityNo)
                ' The name comes from the new ModelType and CapacityNo; if no capacity matches,
                ' the active cell keeps its old text.
                If capacityT IsNot Nothing Then
                    CType(Me.shtIndoor, Sheet).ActiveCell.Value = capacityT.Name
                End If
            End Using
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub shtIndoor_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.CellNotifyEventArgs) Handles shtIndoor.CellNotify
        ' Only ValueChanged notifications are acted on, and only on rows tagged with an
        ' IndoorSetting.
        Select Case e.Name
            Case CellNotifyEvents.ValueChanged
                Dim shtRows As GrapeCity.Win.ElTabelleSheet.Rows = CType(Me.shtIndoor, Sheet).Rows
                If TryCast(shtRows(e.Position.Row).Tag, IndoorSetting) Is Nothing Then Exit Sub

                Select Case e.Position.Column
                    Case 1
                        ' The typed text in column 1 is normalized to an integer: "12" becomes 12
                        ' and any non-numeric text becomes 0.
                        Dim interfaceNoStr As String = CType(Me.shtIndoor, Sheet).ActiveCell.Text
                        If Integer.TryParse(interfaceNoStr, Nothing) Then
                            CType(Me.shtIndoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(e.Position, Integer.Parse(interfaceNoStr))
                        Else
                            CType(Me.shtIndoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(e.Position, 0)
                        End If
                    Case 8

                        ' The limit is measured in UTF-8 bytes, not characters: with MaxLength 10,
                        ' four characters of three bytes each give 12 bytes and the text is
                        ' reverted. A MaxLength of 0 or less turns the check off.
                        Dim byteCount As Integer = System.Text.Encoding.UTF8.GetByteCount(CType(Me.shtIndoor, Sheet).ActiveCell.Text)
                        Dim editor As Editors.TextEditor = CType(CType(Me.shtIndoor, Sheet).ActiveCell.Editor, Editors.TextEditor)
                        If 0 < editor.MaxLength AndAlso editor.MaxLength < byteCount Then
                            ' On overflow the last accepted text is restored and the caret is
                            ' moved one position left of where it was, or left at 0 if it was at
                            ' the start.
                            Dim saveSelectionStart As Integer = editor.SelectionStart
                            CType(Me.shtIndoor, Sheet).ActiveCell.Text = _oldActiveCellValue
                            If 0 < saveSelectionStart Then
                                editor.SelectionStart = saveSelectionStart - 1
                            End If
                        Else
                            ' バイト数が制限内ならば、現在の値を保持する
                            _oldActiveCellValue = CType(Me.shtIndoor, Sheet).ActiveCell.Text
                        End If
                End Select

        End Select
    End Sub

    Private Sub shtIndoor_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles shtIndoor.MouseMove
        Try
            'アクティブセルが変わったとき
            Dim activeCell As New GrapeCity.Win.ElTabelleSheet.Range
            ' HitTest maps the mouse point to a cell range; over column 7 the cursor becomes a
            ' hand, over other cells it is reset, and outside the cell area it is left unchanged.
            If CType(Me.shtIndoor, Sheet).HitTest(New Point(e.X, e.Y), activeCell) = SheetArea.Cells Then
                If activeCell.LeftColumn = 7 Then
                    CType(Me.shtIndoor, Sheet).CrossCursor = Cursors.Hand
                Else
                    CType(Me.shtIndoor, Sheet).CrossCursor = Nothing
                End If
            End If
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub shtIndoor_ValueChanging(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
        Try
            ' Skips the handler while Reentrant is off or when the row is not tagged with an
            ' IndoorSetting.
            If shtIndoor.Reentrant = False OrElse Not TypeOf CType(Me.shtIndoor, Sheet).Rows(e.Position.Row).Tag Is IndoorSetting Then Exit Sub
            Dim shtRows As GrapeCity.Win.ElTabelleSheet.Rows = CType(Me.shtIndoor, Sheet).Rows
            Dim indoor As IndoorSetting = CType(shtRows(e.Position.Row).Tag, IndoorSetting)

            Select Case e.Position.Column
                Case 7
                    ' For CM systems the maximum line address is 31 for custom, generic or GR
                    ' units and 28 otherwise. A current LineAddress of 30 on an ordinary unit is
                    ' reset to 28, and column 3's maximum is updated. CellClick assigns the new
                    ' model to indoor before writing this cell, so these checks see the new model.
                    If Me.Settings.SystemType = SystemTypes.CM Then
                        ' 室内機のラインアドレス
                        Dim MaxLineAddress As Decimal = 0
                        If indoor.IsCustom = True OrElse indoor.IsGeneric = True OrElse indoor.UnitType = UnitTypes.GR Then
                            MaxLineAddress = 31
                        Else
                            MaxLineAddress = 28
                        End If

                        ' 対象の上限値より大きかったら対象の上限値にする
                        If MaxLineAddress < indoor.LineAddress Then
                            CType(Me.shtIndoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(3, e.Position.Row, MaxLineAddress)
                        End If

                        ' シート上のMaxValueの再設定
                        Dim indoorSheet As New Sheets.IndoorSheets(Me.shtIndoor, Me.Settings, Nothing)
                        indoorSheet.SetMaxValue(3, e.Position.Row, MaxLineAddress)
                    End If
                    ' 特殊機の場合無効なセットアドレスにする
                    If indoor.IsCustom = True OrElse indoor.IsGeneric = True Then
                        ' Custom and generic units cannot use column 6, so the cell is disabled
                        ' and its value zeroed.
                        CType(Me.shtIndoor, Sheet)(6, e.Position.Row).Enabled = False
                        CType(Me.shtIndoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(6, e.Position.Row, 0)
                    Else
                        CType(Me.shtIndoor, Sheet)(6, e.Position.Row).Enabled = True
                    End If

                Case 6
                    'イベント抑止タイマー作動中
                    If _isRun = True Then Exit Sub
                    ' A model ID of 0 clears the parent link. For non-GroupB systems or the listed
                    ' server types, a positive old value also zeroes LocalSerialNo and column 19,
                    ' with Reentrant off so that write does not re-enter this handler. The change
                    ' is never cancelled.
                    Dim modelID As Integer = CInt(e.Value)
                    '機種変更の場合は以下実行無し
                    If modelID = 0 Then
                        If Settings.SystemType <> SystemTypes.GroupB OrElse
                            Settings.ServerType = ServerTypes.CMTB OrElse Settings.ServerType = ServerTypes.CMUA OrElse Settings.ServerType = ServerTypes.CMSA OrElse Settings.ServerType = ServerTypes.CM3F _
                            OrElse Settings.ServerType = ServerDisplayRowCM Then
                            If e.OldValue IsNot Nothing AndAlso Convert.ToInt32(e.OldValue) > 0 Then
                                indoor.LocalSerialNo = 0
                                Try
                                    Me.shtIndoor.Reentrant = False
                                    CType(Me.shtIndoor, PSC.Framework.UI.Forms.Control.AbstractSheet).SetValue(19, e.Position.Row, 0)
                                Finally
                                    Me.shtIndoor.Reentrant = True
                                End Try
                            End If
                        End If
                        Exit Sub
                    ElseIf indoor.ModelID = modelID Then
                        ' Choosing the row's own ModelID is refused with message 252.
                        MessageBox.Show(Me, Me.MessageManager.GetMessage(252, indoor.ModelID), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' A single pass finds children of this row, meaning non-parent rows whose
                    ' ParentID equals its current ModelID. It also finds a valid target: a parent
                    ' row on the same server with the new ModelID that is neither custom nor
                    ' generic. The loop stops early only once both have been found.
                    Dim isExistSameModelID As Boolean = False                                                                                                  ' 室外機によって定義された同一モデルID室内機が存在しているか
                    Dim isExistChildModelID As Boolean = False                                                                                                 ' 室外機によって定義された子モデルID室内機が存在しているか
                    For Each otherIndoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList()
                        If otherIndoor.IsParent = False Then
                            If otherIndoor.ParentID = indoor.ModelID Then
                                isExistChildModelID = True
                            End If
                        Else
                            If indoor.Server = otherIndoor.Server AndAlso otherIndoor.ModelID = modelID AndAlso otherIndoor.IsCustom = False AndAlso otherIndoor.IsGeneric = False Then
                                isExistSameModelID = True
                            End If
                            If isExistChildModelID = True Then
                                If isExistSameModelID = True Then
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    '「存在しない親モデルID」の場合
                    If isExistSameModelID = False Then
                        ' When no valid parent has the new ModelID, message 251 is shown and the
                        ' change is cancelled.
                        MessageBox.Show(Me, Me.MessageManager.GetMessage(251, modelID), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' 存在する親機を選択し、その子機が存在している場合、確認メッセージを表示する。
                    If isExistChildModelID = True Then
                        ' If this row has children, any answer other than OK to message 210
                        ' cancels the change.
                        If Me.MessageManager.Show(210, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    End If

                Case 8
                    ' In column 8, Nothing or an empty string is accepted, while text made only of
                    ' spaces, such as "   ", is rejected with message 238 naming the column
                    ' header.
                    If e.Value Is Nothing Then Exit Sub

                    ' 入力規則 2
                    '空文字ならエラーにしないで、処理を抜ける
                    If String.IsNullOrEmpty(e.Value.ToString) Then Exit Sub

                    ' 入力規則 3
                    ' 空白文字のみならエラー
                    If String.IsNullOrEmpty(e.Value.ToString.Trim) Then
                        Me.ShowMessage(238, MessageBoxIcon.Warning, CType(Me.shtIndoor, Sheet).ColumnHeaders(e.Position.Column).Caption)
                        e.Cancel = True
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
            ' Any exception during validation is reported, and the change is not cancelled.
            ShowException(ex)
        End Try
    End Sub

End Class
