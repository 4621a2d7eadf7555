' Binds an editable grid to the control link list in the settings, keeping one row per link entity
' with the entity stored in the row's Tag. SetValue rebuilds every row from the list. Add and
' Remove change the list and the rows together, and Remove renumbers the survivors and rewrites
' the link numbers held by each indoor unit's control inputs. As the user edits,
' CheckChangingValue clamps port numbers and GetChangedValue copies cell values back into the Tag
' entity. Check, CheckAdd and CheckRemove are called before saving, adding or deleting, and they
' refuse blank cells, duplicate pairs, a full sheet, or links that indoor controls still
' reference.
Option Strict On

Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports PSC.Framework.UI.Forms
Imports Midarel.Entity
Imports Midarel.SFC.Utility

Namespace Sheets
    ''' <summary>
    ''' 制御連系シートを表します。
    ''' </summary>
    Public Class ControlLinkSheets
        Inherits AbstractSheets

        ''' <summary>
        ''' ポート番号の最大値を示します。
        ''' </summary>
        Private Const MaxPortNo As Integer = 65535

        ''' <summary>
        ''' ポート番号の最小値を示します。
        ''' </summary>
        Private Const MinPortNo As Integer = 0

        ''' <summary>
        ''' 設定数の最大数を示します。
        ''' </summary>
        Private Const MaxSettings As Integer = 128

        ''' <summary>
        ''' <see cref="ControlLinkSheets"/>を生成します。
        ''' </summary>
        ''' <param name="sheets">対象とするシート</param>
        ''' <param name="settings">設定情報の集合</param>
        Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

        ''' <summary>
        ''' 「制御連系設定」のシートに値をセットします。
        ''' </summary>
        Public Overrides Sub SetValue()
            ' BeginOperation is paired with EndOperation in the Finally block, so the pair is
            ' closed even if a cell write throws partway through the loop.
            Try
                Me.BeginOperation()

                ' Clearing the rows first means a repeated call gives exactly one row per link
                ' instead of adding to the old rows.
                Me.Sheets.MaxRows = 0

                For Each link In Me.Settings.ControlCommunicationSetting.Links

                    ' The index is taken before MaxRows grows, so with 3 rows the new row is index
                    ' 3 and MaxRows becomes 4.
                    Dim row As Integer = Me.Sheets.MaxRows
                    Me.Sheets.MaxRows += 1
                    ' The Tag holds the entity itself. Remove, Check, CheckRemove, GetChangedValue
                    ' and SetNewCombinationNo all read it back with a cast, so every row must
                    ' carry a ControlLinkEntity.
                    Me.Sheets.Rows(row).Tag = link

                    Me.Sheets.RowHeaders(row).Caption = link.No.ToString
                    Me.Sheets.SetValue(0, row, link.No)
                    Me.Sheets.SetValue(1, row, link.ServerNo)
                    Me.Sheets.SetValue(2, row, link.SignalNo)
                    Me.Sheets.SetValue(3, row, link.DeviceObjectNo)
                    Me.Sheets.SetValue(5, row, link.PortNo)
                    Me.Sheets.SetValue(6, row, link.SignalName)
                    Me.Sheets.SetValue(8, row, link.ObjectType)
                    Me.Sheets.SetValue(9, row, link.ObjectNo)
                    Me.Sheets.SetValue(10, row, link.SignalLogic)
                    Me.Sheets.SetValue(11, row, link.GeneralSignal)

                    '関連制御条件を設定した後ポート番号を設定しないと値が上書きされるのでこの場所に
                    Me.Sheets.SetValue(7, row, link.IOFunction)
                    ' Reentrant is switched off for the port text write and restored in Finally,
                    ' the same guard ChangeLinkObjectType uses when it swaps a cell editor.
                    Try
                        Me.Sheets.Reentrant = False
                        Me.Sheets.SetText(5, row, link.PortNo.ToString)
                    Finally
                        Me.Sheets.Reentrant = True
                    End Try

                    ' When the address is empty, the cell gets the placeholder text instead of a
                    ' value. GetChangedValue strips underscores on read, so the placeholder alone
                    ' is stored as "...".
                    Dim ipAddress = StringUtility.CheckAddressString(link.IPAddress)
                    If String.IsNullOrEmpty(ipAddress) Then
                        Me.Sheets.SetText(4, row, "_._._._")
                    Else
                        Me.Sheets.SetValue(4, row, ipAddress)
                    End If
                Next

            Finally
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 行を追加します。
        ''' </summary>
        Public Overrides Sub Add()
            Try
                Me.BeginOperation()
                ' MaxRows grows first and the row index is derived from it, which matches the
                ' order used in SetValue.
                Me.Sheets.MaxRows += 1
                Dim row As Integer = Me.Sheets.MaxRows - 1

                ' The cursor moves to the server number column of the new row.
                Me.Sheets.ActivePosition = New Position(1, row)

                ' No is row + 1, so with 4 existing rows the new link is No 5. This relies on
                ' Remove keeping the numbers consecutive from 1.
                Dim link As New ControlLinkEntity With {.No = row + 1, .SignalLogic = SignalLogics.On,
                    .GeneralSignal = SignalLogics.On}
                ' The entity is put in the list and the Tag before SetNewCombinationNo runs,
                ' because that method scans every row's Tag and skips this entity by Equals.
                Me.Settings.ControlCommunicationSetting.Links.Add(link)
                Me.Sheets.Rows(row).Tag = link

                SetNewCombinationNo(link)
                Me.Sheets.RowHeaders(row).Caption = link.No.ToString
                Me.Sheets.SetValue(0, row, link.No)
                Me.Sheets.SetValue(1, row, link.ServerNo)
                Me.Sheets.SetValue(2, row, link.SignalNo)
                Me.Sheets.SetValue(5, row, link.PortNo)
                Me.Sheets.SetValue(7, row, link.IOFunction)
                Me.Sheets.SetValue(8, row, link.ObjectType)
                Me.Sheets.SetValue(10, row, link.SignalLogic)
                Me.Sheets.SetValue(11, row, link.GeneralSignal)

                ' Row height is fitted once all cells are written.
                Me.Sheets.AutofitRowHeight(row)
            Finally
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 行を削除します。
        ''' </summary>
        Public Overrides Sub Remove()
            Try
                Me.BeginOperation()
                Dim topRow As Integer = Me.Sheets.GetSelectedTopRow
                Dim rowList As Range() = Me.Sheets.GetSelectedRows

                '行の開始位置と終了位置を指定し行削除
                Dim offset As Integer = 0
                For Each row In rowList
                    For targetRow As Integer = row.TopRow To row.BottomRow
                        Dim record As Row = Me.Sheets.Rows(targetRow - offset)
                        Dim link As ControlLinkEntity = DirectCast(record.Tag, ControlLinkEntity)
                        ' The entity is removed from the settings list by the reference taken from
                        ' the row, before the row itself goes.
                        Me.Settings.ControlCommunicationSetting.Links.Remove(link)

                        Me.Sheets.RemoveRow(record.Index, 1, False)
                        offset += 1
                    Next
                Next

                ' Maps each old link No to its new No, which is its position in the list plus one.
                ' After removing No 2 from 1,2,3,4, the map is {1→1, 3→2, 4→3}. Old numbers must
                ' be unique or Dictionary.Add throws.
                Dim numberList As New Dictionary(Of Integer, Integer)
                For row As Integer = 0 To Me.Sheets.MaxRows - 1
                    Dim targetRow As ControlLinkEntity = DirectCast(Me.Sheets.Rows(row).Tag, ControlLinkEntity)
                    Dim index As Integer = Me.Settings.ControlCommunicationSetting.Links.IndexOf(targetRow)
                    Dim link As ControlLinkEntity = Me.Settings.ControlCommunicationSetting.Links.Item(index)
                    numberList.Add(link.No, index + 1)
                    ' Renumbering follows the list order rather than the row order, so after a
                    ' sort the row headers may not read 1..n from top to bottom.
                    link.No = index + 1

                    Me.Sheets.RowHeaders(row).Caption = link.No.ToString
                    Me.Sheets.SetValue(0, row, link.No)
                Next

                ' References to a removed number are not keys in the map, so ChangeControlLinkNo
                ' sets them to -1.
                ChangeControlLinkNo(numberList)

            Finally
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' シートの全項目がデータ登録されているかをチェックします。
        ''' 未入力の列が存在した場合は、アラートを表示しシートをアクティブにします。
        ''' </summary>
        Public Overrides Sub Check()
            ' The duplicate check runs first, so a clashing pair is reported before any blank
            ' cell.
            CheckSamePatternSetting()
            For row As Integer = 0 To Me.Sheets.MaxRows - 1
                For column As Integer = 0 To Me.Sheets.MaxColumns - 1
                    Select Case column
                        ' Server no., signal no., column 3, port, signal name and object no. must
                        ' have non-blank text. Columns 0, 7, 8, 10 and 11 are not checked here.
                        Case 1, 2, 3, 5, 6, 9
                            Dim value As String = Me.Sheets.GetText(column, row)
                            If (String.IsNullOrEmpty(value.Trim)) Then
                                ' The message carries the column's second header row caption and a
                                ' 1-based row number.
                                Throw New InadequateInputException(GetMessage(MessageID.InadequateInput,
                                 Me.Sheets.ColumnHeaders(column, 1).Caption, row + 1), Me.Sheets, column, row)
                            End If
                        Case 4
                            Dim ip As String = Me.Sheets.GetText(column, row)
                            Dim address As System.Net.IPAddress = Nothing
                            If Not System.Net.IPAddress.TryParse(ip, address) Then
                                Throw New InadequateInputException(GetMessage(MessageID.InadequateInput,
                                 Me.Sheets.ColumnHeaders(column, 1).Caption, row + 1), Me.Sheets, column, row)
                            End If
                    End Select
                Next
            Next
        End Sub

        ''' <summary>
        ''' 追加チェックする
        ''' </summary>
        Public Sub CheckAdd()
            ' Refuses once the sheet holds 128 rows, so it must run before Add. The name shown
            ' comes from the parent tab page text, or else from column 3's top header caption.
            If MaxSettings <= Me.Sheets.MaxRows Then
                Dim patternName As String = If(TypeOf Me.Sheets.Parent Is System.Windows.Forms.TabPage, Me.Sheets.Parent.Text,
                 Me.Sheets.ColumnHeaders(3, 0).Caption)
                Throw New ApplicationException(GetMessage(MessageID.CannotAddSetting, patternName))
            End If
        End Sub

        ''' <summary>
        ''' 削除チェックする
        ''' </summary>
        ''' <returns>関連制御に参照されているか</returns>
        Public Function CheckRemove() As Boolean
            Dim topRow As Integer = Me.Sheets.GetSelectedTopRow
            Dim rowList As Range() = Me.Sheets.GetSelectedRows

            ' No rows are deleted here, so the rows are read without any offset. The first
            ' referenced row ends the scan with True.
            For Each row In rowList
                For targetRow As Integer = row.TopRow To row.BottomRow
                    Dim record As Row = Me.Sheets.Rows(targetRow)
                    Dim link As ControlLinkEntity = DirectCast(record.Tag, ControlLinkEntity)

                    '他の設定(例:制御条件)に参照されていれば削除は抑止
                    If CheckUsedIoFunction(link.IOFunction, targetRow) Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>
        ''' 同じパターンの設定を含むかチェックする
        ''' </summary>
        Private Sub CheckSamePatternSetting()
            ' Compares each row with every later row, and reports the later row at the server
            ' number column. It compares entity values rather than cell text, so it depends on
            ' GetChangedValue having run for each edit.
            For row As Integer = 0 To Me.Sheets.MaxRows - 1
                Dim targetLink As ControlLinkEntity = DirectCast(Me.Sheets.Rows(row).Tag, ControlLinkEntity)
                For targetRow As Integer = row + 1 To Me.Sheets.MaxRows - 1
                    Dim compLink As ControlLinkEntity = DirectCast(Me.Sheets.Rows(targetRow).Tag, ControlLinkEntity)

                    'サーバー番号/信号番号は重複不可
                    If targetLink.ServerNo = compLink.ServerNo AndAlso targetLink.SignalNo = compLink.SignalNo Then
                        Throw New InadequateInputException(GetMessage(MessageID.SamePatternSetting,
                         Me.Sheets.ColumnHeaders(1).Caption, Me.Sheets.ColumnHeaders(2).Caption), Me.Sheets, 1, targetRow)
                    End If

                    'サーバー番号/制御点の入出力機能は重複不可（空白を含む）
                    If targetLink.ServerNo = compLink.ServerNo AndAlso targetLink.IOFunction = compLink.IOFunction Then
                        Throw New InadequateInputException(GetMessage(MessageID.SamePatternSetting,
                         Me.Sheets.ColumnHeaders(1).Caption, Me.Sheets.ColumnHeaders(7).Caption), Me.Sheets, 1, targetRow)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' データが更新された時に新しい値が有効であるかチェックします。
        ''' </summary>
        ''' <param name="e">イベント引数</param>
        Public Sub CheckChangingValue(ByVal e As ValueChangingEventArgs)
            ' Only the port column is handled. An empty new value is parsed from the active cell
            ' text with spaces removed, and a failed parse leaves 0.
            Select Case e.Position.Column
                Case 5
                    Dim portNo As Integer = 0
                    If e.Value Is Nothing Then
                        Integer.TryParse(Me.Sheets.ActiveCell.Text.Replace(" ", String.Empty), portNo)
                    Else
                        portNo = Convert.ToInt32(e.Value)
                    End If
                    ' Out-of-range values are clamped and written back to e.Value, so typing 70000
                    ' gives 65535 in the cell and in the entity.
                    Select Case portNo
                        Case Is < MinPortNo
                            portNo = MinPortNo
                            e.Value = portNo
                        Case Is > MaxPortNo
                            portNo = MaxPortNo
                            e.Value = portNo
                    End Select
                    ' The port is stored on the entity here, which is why GetChangedValue does
                    ' nothing for column 5.
                    Dim link As ControlLinkEntity = DirectCast(Me.Sheets.Rows(e.Position.Row).Tag, ControlLinkEntity)
                    link.PortNo = portNo
            End Select
        End Sub

        ''' <summary>
        ''' IO機能が変更されようとしている場合、その設定が他に制御条件等で参照されているかチェックする
        ''' </summary>
        ''' <param name="e">変更情報</param>
        ''' <returns>IO機能が参照されていればtrue、そうでなければfalse</returns>
        Public Function CheckUsedIoFunction(ByVal e As ValueChangingEventArgs) As Boolean
            ' Only IO function edits matter, and a row with no previous value cannot be
            ' referenced.
            If e.Position.Column <> 7 Then Return False
            If e.OldValue Is Nothing Then Return False

            Return Me.CheckUsedIoFunction(DirectCast(e.OldValue, IOFunctions), e.Position.Row)
        End Function

        ''' <summary>
        ''' IO機能が変更された時、その設定が他に制御条件等で参照されているかチェックする
        ''' </summary>
        ''' <param name="oldIOFunction">変更対象のIO機能（変更後ではない）</param>
        ''' <param name="targetRow">設定行番号</param>
        ''' <returns>IO機能が参照されていればtrue、そうでなければfalse</returns>
        Public Function CheckUsedIoFunction(ByVal oldIOFunction As IOFunctions, ByVal targetRow As Integer) As Boolean
            ' None is never looked up, so clearing or removing a row whose function is None is
            ' always allowed.
            If oldIOFunction = IOFunctions.None Then Return False

            ' The link number is read from column 0 of the row and matched against LinkNo in each
            ' indoor unit's input collection for the old function.
            Dim no As Integer = Convert.ToInt32(Me.Sheets.GetValue(0, targetRow))

            For Each indoor In Me.Settings.ZoneSetting.GetIndoorList
                Dim target As ControlInputCollection = Nothing

                Select Case oldIOFunction
                    Case IOFunctions.FireAlarm
                        target = indoor.ControlLink.FireAlarm
                    Case IOFunctions.Demand
                        target = indoor.ControlLink.Demand
                    Case IOFunctions.PowerOutage
                        target = indoor.ControlLink.PowerOutage
                    Case IOFunctions.Security
                        target = indoor.ControlLink.Security
                    Case IOFunctions.PrivatePowerGeneration
                        target = indoor.ControlLink.PrivatePowerGeneration
                    Case IOFunctions.General
                        target = indoor.ControlLink.General
                End Select

                For Each input As ControlInputEntity In target
                    ' An input counts as a reference only when it is a control link input with
                    ' this number and a level above 0.
                    If input.InputType = ControlInputTypes.ControlLink AndAlso
                        input.LinkNo = no AndAlso input.Level > 0 Then
                        Return True
                    End If
                Next
            Next

            Return False
        End Function

        ''' <summary>
        ''' シートの値を変更された値に更新します。
        ''' </summary>
        ''' <param name="position">場所</param>
        Public Sub GetChangedValue(ByVal position As Position)
            ' Copies one edited cell into the row's Tag entity. The column decides which property
            ' is set and how the value is converted.
            Dim setting As ControlLinkEntity = DirectCast(Me.Sheets.Rows(position.Row).Tag, ControlLinkEntity)

            Dim value As Object = Me.Sheets.GetValue(position)
            Select Case position.Column
                Case 1
                    setting.ServerNo = Convert.ToInt32(value)
                Case 2
                    setting.SignalNo = Convert.ToInt32(value)
                Case 3
                    setting.DeviceObjectNo = Convert.ToInt32(value)
                Case 4
                    ' The address is read as text with underscores removed, which drops the mask's
                    ' unfilled positions.
                    setting.IPAddress = Me.Sheets.GetText(position).Replace("_", String.Empty)
                Case 5
                Case 6
                    ' A cleared signal name is stored as an empty string, never Nothing.
                    If value Is Nothing Then
                        setting.SignalName = String.Empty
                    Else
                        setting.SignalName = DirectCast(value, String)
                    End If
                Case 7
                    setting.IOFunction = DirectCast(value, IOFunctions)
                    ' The general signal cell is enabled only for the General function, and
                    ' otherwise is reset to On. The object type cell is disabled for Demand.
                    Me.Sheets.Item(11, position.Row).Enabled = (Convert.ToInt32(value) = IOFunctions.General)
                    If (Not Me.Sheets.Item(11, position.Row).Enabled) Then
                        Me.Sheets.SetValue(11, position.Row, SignalLogics.On)
                    End If
                    Me.Sheets.Item(8, position.Row).Enabled = (Convert.ToInt32(value) <> IOFunctions.Demand)
                    ' This must come after the object type cell's Enabled state is set, because
                    ' ChangeLinkObjectType filters the combo items by that state.
                    ChangeLinkObjectType(position.Row)
                Case 8
                    setting.ObjectType = DirectCast(value, ControlObjectTypes)
                Case 9
                    setting.ObjectNo = Convert.ToInt32(value)
                Case 10
                    setting.SignalLogic = DirectCast(value, SignalLogics)
                Case 11
                    setting.GeneralSignal = DirectCast(value, SignalLogics)
            End Select
        End Sub

        ''' <summary>
        ''' サーバー番号/信号番号の新しい組み合わせを設定します。
        ''' </summary>
        ''' <param name="setting">制御連系の設定情報</param>
        ''' <remarks>既存の組み合わせがない場合は連番、ある場合は既存の最大値＋１を設定する</remarks>
        Private Sub SetNewCombinationNo(ByVal setting As ControlLinkEntity)

            ' Finds the largest server number among the other rows whose server and signal numbers
            ' are equal. With other pairs (1,1), (2,5) and (3,3) the maximum is 3, so the new link
            ' gets (4,4).
            Dim serverNo As Integer = 0

            For row As Integer = 0 To Me.Sheets.MaxRows - 1
                Dim link As ControlLinkEntity = CType(Me.Sheets.Rows(row).Tag, ControlLinkEntity)
                '対象の設定自身はスキップ
                If link.Equals(setting) Then Continue For

                If link.ServerNo = link.SignalNo Then
                    If serverNo < link.ServerNo Then serverNo = link.ServerNo
                End If
            Next

            If serverNo > 0 Then
                ' The pair is capped at 128, so when the maximum is already 128 the new link gets
                ' (128,128) again.
                If serverNo + 1 > MaxSettings Then
                    setting.ServerNo = MaxSettings
                    setting.SignalNo = MaxSettings
                Else
                    setting.ServerNo = serverNo + 1
                    setting.SignalNo = serverNo + 1
                End If
            Else
                ' When no other row has equal numbers, the pair falls back to the link's own No.
                ' The first row added to an empty sheet gets (1,1).
                setting.ServerNo = setting.No
                setting.SignalNo = setting.No
            End If

        End Sub

        ''' <summary>
        ''' ソートを行います。
        ''' </summary>
        ''' <param name="targetColumn">ソート対象列</param>
        Public Overloads Sub Sort(ByVal targetColumn As Integer)
            Try
                Me.Sheets.BeginOperation()

                '並び順の設定
                If Me.Sheets.SortKey = targetColumn AndAlso Me.Sheets.SortKeyOrder = SortOrder.Ascending Then
                    Me.Sheets.SortKeyOrder = SortOrder.Descending
                Else
                    Me.Sheets.SortKeyOrder = SortOrder.Ascending
                End If

                Me.Sheets.SortKey = targetColumn

                Dim sortItem1 As SortItem = Nothing

                '列内容の数字化
                Select Case targetColumn
                    Case 5
                        ' Port text is turned into integers in helper column 12 so ports compare
                        ' as numbers. Ascending, 80 then comes before 443, where text order would
                        ' put "443" first.
                        For row As Integer = 0 To Me.Sheets.MaxRows - 1
                            Dim value As Integer = Convert.ToInt32(Me.Sheets.GetText(targetColumn, row))
                            Me.Sheets.SetValue(12, row, value)
                        Next
                        sortItem1 = New SortItem(12, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                    Case Else
                        sortItem1 = New SortItem(targetColumn, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                End Select
                ' Column 0, the link number, breaks ties in the same direction as the main key.
                Dim sortItem2 As New SortItem(0, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))

                'ソートの実行
                Me.Sheets.Sort(New SortItem() {sortItem1, sortItem2})
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 制御連系番号の変更を行います。
        ''' </summary>
        ''' <param name="combinationNoList">組み合わせ一覧</param>
        Private Sub ChangeControlLinkNo(ByVal combinationNoList As Dictionary(Of Integer, Integer))

            ' For each control link input, LinkNo is remapped through the old-to-new map, or set
            ' to -1 when its link was deleted, and the collection is then sorted.
            Dim changeCombinationNo = Sub(ByVal linkList As ControlInputCollection)
                                          For Each link As ControlInputEntity In linkList
                                              If link.InputType = ControlInputTypes.ControlLink Then
                                                  If combinationNoList.ContainsKey(link.LinkNo) Then
                                                      link.LinkNo = combinationNoList(link.LinkNo)
                                                  Else
                                                      link.LinkNo = -1
                                                  End If
                                              End If
                                          Next
                                          linkList.Sort()
                                      End Sub

            ' All six input collections of every indoor unit are remapped, not only those that
            ' match the deleted links' functions.
            For Each indoor In Me.Settings.ZoneSetting.GetIndoorList
                changeCombinationNo(indoor.ControlLink.Demand)
                changeCombinationNo(indoor.ControlLink.FireAlarm)
                changeCombinationNo(indoor.ControlLink.PowerOutage)
                changeCombinationNo(indoor.ControlLink.Security)
                changeCombinationNo(indoor.ControlLink.PrivatePowerGeneration)
                changeCombinationNo(indoor.ControlLink.General)
            Next
        End Sub

#Region "リンクオブジェクトタイプの設定"
        ''' <summary>
        ''' リンクオブジェクトタイプの値変更
        ''' </summary>
        ''' <param name="targetRow">選択行</param>
        Private Sub ChangeLinkObjectType(ByVal targetRow As Integer)
            ' The object type choices depend on whether the row's object type cell is enabled,
            ' which GetChangedValue ties to the IO function not being Demand.
            Dim combo As SuperiorComboEditor
            Dim current = Me.Sheets.Item(8, targetRow).Enabled

            ' The column editor is cloned and filtered, then set on this cell only, so other rows
            ' keep their own item lists.
            combo = DirectCast(Me.Sheets.CloneEditor(Me.Sheets.Columns(8)), SuperiorComboEditor)
            Dim items = New List(Of ComboItem)
            For Each item As ComboItem In combo.Items
                ' Item value 9 is kept only while the cell is disabled, values 3 and 5 only while
                ' it is enabled, and every other item in both cases.
                Select Case Convert.ToInt32(item.Value)
                    Case 9
                        If current Then
                            Continue For
                        End If
                    Case 3, 5
                        If Not current Then
                            Continue For
                        End If
                End Select
                items.Add(item)
            Next
            combo.Items.Clear()
            combo.Items.AddRange(items.ToArray)
            Try
                Me.Sheets.Reentrant = False
                Me.Sheets.Item(8, targetRow).Editor = combo
            Finally
                Me.Sheets.Reentrant = True
            End Try

            ' An enabled cell left empty gets the default object type of a new entity, and a
            ' disabled cell is forced to CoolingOrHeating.
            If current AndAlso (Me.Sheets.GetValue(8, targetRow) Is Nothing) Then
                Me.Sheets.SetValue(8, targetRow, New ControlLinkEntity().ObjectType)
            Else
                If Not current Then
                    Me.Sheets.SetValue(8, targetRow, ControlObjectTypes.CoolingOrHeating)
                End If
            End If
        End Sub
#End Region

    End Class

End Namespace
