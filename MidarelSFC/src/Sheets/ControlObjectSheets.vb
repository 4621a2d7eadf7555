' Binds a spreadsheet grid to the control object entities held in Settings, with each entity
' taking a block of MultiRowCount (three) consecutive rows whose first row carries the entity in
' its Tag. SetValue first merges in any default objects missing from the saved list, then lays out
' editors, captions and cell values. CheckChangingValue and GetChangedValue write cell edits back
' to the entity by finding the block's first row. Check validates the judge time cells before
' saving, ChangeObjectHidden shows or hides row blocks and the judge time column, and
' InitializeAllSettings replaces every entity with system defaults and refills the cells.
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.Entity
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility
Imports PSC.Framework.UI.Forms
Imports Midarel.SFC.Sheets.AbstractSheets
Namespace Sheets
Public Class ControlObjectSheets
    Inherits AbstractSheets

#Region "Constants"

    ''' <summary>
    ''' 多态类型的行数
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MultiRowCount As Integer = 3

    ''' <summary>
    ''' 判定时间最大值
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MaxJudgeTime As Integer = 255

    ''' <summary>
    ''' 判定时间最小值
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MinJudgeTime As Integer = 0

#End Region

    ''' <summary>
    ''' Passes the grid and the shared Settings to the base class; every method here reads and
    ''' writes through those two.
    ''' </summary>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
        MyBase.New(sheets, settings)
    End Sub

    ''' <summary>
    ''' 默认值初始化
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub SetValue()
        ' BeginOperation is paired with EndOperation in the Finally below, so EndOperation still
        ' runs if filling the grid throws partway.
        Try
            BeginOperation()
            ' Runs before layout so that objects added by the merge get their own row blocks in
            ' the loop below.
            CheckDifferentialSetting()
            '迭代处理boolean型的数据格式
            For Each entity As ControlObjectEntity In Settings.ControlCommunicationSetting.Objects
                ' Each object's block starts at its Objects value times three; for example,
                ' Objects = 4 gives rows 12, 13 and 14.
                Dim rowIndex As Integer = entity.Objects * MultiRowCount
                With Me.Sheets
                    ' The caption is one-based, so the object at row 0 is shown as 1.
                    .RowHeaders(0, rowIndex).Caption = (entity.Objects + 1).ToString()
                    '如果是多态行批量设置编辑类型
                    If rowIndex > 0 Then
                        'Events
                        For n As Integer = 0 To 2
                            ' Blocks after the first receive the editors of rows 0 to 2 of the
                            ' same column, so every block uses the same per-row editor layout as
                            ' the first.
                            .Item(2, rowIndex + n).Editor = .Item(2, 0 + n).Editor
                        Next
                        'EventState
                        For n As Integer = 0 To 2
                            .Item(5, rowIndex + n).Editor = .Item(5, 0 + n).Editor
                        Next
                        'StatusFlags
                        For n As Integer = 0 To 2
                            .Item(6, rowIndex + n).Editor = .Item(6, 0 + n).Editor
                        Next
                        'LimitEnable
                        For n As Integer = 0 To 2
                            .Item(7, rowIndex + n).Editor = .Item(7, 0 + n).Editor
                        Next
                    End If
                    ' The lambda captures rowIndex and applies only to the block's first row. It
                    ' casts the editor to SuperiorComboEditor, so the target column must hold that
                    ' editor type, or the cast throws.
                    Dim disableEditor = Sub(column As ControlObjectSettingColumns)
                                            .Item(column, rowIndex).Enabled = False
                                            Dim tempEditor1 As Editors.SuperiorComboEditor = CType(.Item(column, rowIndex).Editor, Editors.SuperiorComboEditor)
                                            tempEditor1.ShowDropDown = Editors.Visibility.Invisibled
                                            .Item(column, rowIndex).Editor = tempEditor1
                                        End Sub
                    ' Only the objects listed here keep an editable judge time; every other object
                    ' has that cell disabled with its drop-down hidden.
                    Select Case entity.Objects
                        Case ControlObjects.AI_05, ControlObjects.AI_06, ControlObjects.AO_05, _
                                    ControlObjects.AO_06, ControlObjects.AI_07, ControlObjects.AO_07, _
                                    ControlObjects.AO_08, ControlObjects.MI_03, ControlObjects.MI_04, _
                                    ControlObjects.MO_03, ControlObjects.MO_04
                            'do nothing
                        Case Else
                            disableEditor(ControlObjectSettingColumns.EventJudgeTime)
                    End Select
                    ' The entity is stored on the first row of the block only; GetChangedValue and
                    ' CheckChangingValue read it back from there after subtracting the row offset.
                    .Rows(rowIndex).Tag = entity
                    .SetValue(ControlObjectSettingColumns.ObjectName, rowIndex, entity.Objects)
                    .SetValue(ControlObjectSettingColumns.ObjectType, rowIndex, entity.ObjectType)
                    .SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 0, entity.Events.NORMAL)
                    .SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 1, entity.Events.OFFNORMAL)
                    .SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 2, entity.Events.FAULT)
                    .SetValue(ControlObjectSettingColumns.EventJudgeTime, rowIndex, entity.EventJudgeTime)
                    .SetValue(ControlObjectSettingColumns.CovOnOff, rowIndex, entity.CovOnOff)
                    .SetValue(ControlObjectSettingColumns.EventState, rowIndex + 0, entity.EventState.NORMAL)
                    .SetValue(ControlObjectSettingColumns.EventState, rowIndex + 1, entity.EventState.OFFNORMAL)
                    .SetValue(ControlObjectSettingColumns.EventState, rowIndex + 2, entity.EventState.FAULT)
                    ' StatusFlags fills only two of the three rows; the third row of the block
                    ' gets no value.
                    .SetValue(ControlObjectSettingColumns.StatusFlags, rowIndex + 0, entity.StatusFlags.INALARM)
                    .SetValue(ControlObjectSettingColumns.StatusFlags, rowIndex + 1, entity.StatusFlags.FAULT)
                    .SetValue(ControlObjectSettingColumns.EventPriority, rowIndex, entity.EventPriority)
                    ' LimitEnable also fills only the first two rows of the block.
                    .SetValue(ControlObjectSettingColumns.LimitEnable, rowIndex + 0, entity.LimitEnable.lowLimitEnable)
                    .SetValue(ControlObjectSettingColumns.LimitEnable, rowIndex + 1, entity.LimitEnable.highLimitEnable)
                    '设置判定时间
                    Try
                        ' Reentrant is turned off only for the SetText call and restored in the
                        ' Finally, so it is back on even if SetText throws.
                        .Reentrant = False
                        ' The judge time is also written as text because Check reads the cell
                        ' text, and CheckChangingValue falls back to the active cell's text.
                        .SetText(ControlObjectSettingColumns.EventJudgeTime, rowIndex, entity.EventJudgeTime.ToString())
                    Finally
                        .Reentrant = True
                    End Try
                End With
            Next
            '迭代处理float型的数据格式
            For n As Integer = 0 To Me.Sheets.MaxRows - 1
                Dim controlObject = DirectCast(Me.Sheets.Rows(n).Tag, ControlObjectEntity)
                ' Second and third rows of a block have no Tag, so they are skipped here.
                If controlObject Is Nothing Then Continue For
                ' AI and AO objects keep the per-row editors in column 7; all other types get one
                ' editor merged over their three rows.
                Select Case controlObject.ObjectType
                    Case ControlObjectTypes.AI, ControlObjectTypes.AO
                    Case Else
                        Try
                            Me.Sheets.Reentrant = False
                            With Me.Sheets
                                ' Row 2's editor, the third row of the first block, is copied to
                                ' all three rows before they are merged into one cell.
                                .Item(7, n + 0).Editor = .Item(7, 2).Editor
                                .Item(7, n + 1).Editor = .Item(7, 2).Editor
                                .Item(7, n + 2).Editor = .Item(7, 2).Editor
                                '合并主体控件和子控件
                                .Merge(New Range(7, n + 0, 7, n + 2))
                            End With
                        Finally
                            Me.Sheets.Reentrant = True
                        End Try
                End Select
            Next
        Finally
            ' Always paired with the BeginOperation call at the start of the method.
            EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' 检查是否输入错误
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Check()
        ' Walks every cell, but only the judge time column on block first rows is checked; the
        ' first empty one throws, so later cells are not checked.
        For row As Integer = 0 To Me.Sheets.MaxRows - 1
            For column As Integer = 0 To Me.Sheets.MaxColumns - 1
                Select Case column
                    Case ControlObjectSettingColumns.EventJudgeTime
                        ' Only a block's first row holds a judge time; for example, row 4 gives 4
                        ' Mod 3 = 1 and is skipped.
                        If row Mod MultiRowCount <> 0 Then
                            Continue For
                        End If
                        If String.IsNullOrEmpty(Me.Sheets.GetText(column, row).Trim()) Then
                            ' Text that is empty or only spaces raises InadequateInputException
                            ' with code 214 and the cell's column and row.
                            Throw New InadequateInputException(214, Me.Sheets, column, row)
                        End If
                End Select
            Next
        Next
    End Sub

    ''' <summary>
    ''' 值改变时设置值
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub CheckChangingValue(ByVal e As ValueChangingEventArgs)
        ' Only the judge time column is handled here; changes to other columns have no effect in
        ' this method.
        Dim position = e.Position
        Select Case position.Column
            Case ControlObjectSettingColumns.EventJudgeTime
                Dim judgeTime = 0
                If e.Value Is Nothing Then
                    ' When the event carries no value, the active cell text with spaces removed is
                    ' parsed; if parsing fails, judgeTime stays 0.
                    Integer.TryParse(Me.Sheets.ActiveCell.Text.Replace(" ", String.Empty), judgeTime)
                Else
                    judgeTime = Convert.ToInt32(e.Value)
                End If
                ' The value is clamped to the range 0 to 255 and written back into e.Value, so the
                ' cell receives the clamped number; for example, 300 becomes 255 and -5 becomes 0.
                Select Case judgeTime
                    Case Is < MinJudgeTime
                        judgeTime = MinJudgeTime
                        e.Value = judgeTime
                    Case Is > MaxJudgeTime
                        judgeTime = MaxJudgeTime
                        e.Value = judgeTime
                End Select
                ' Judge time cells are only on block first rows, so the Tag on the event's own row
                ' is the owning entity.
                Dim entity = DirectCast(Me.Sheets.Rows(e.Position.Row).Tag, ControlObjectEntity)
                entity.EventJudgeTime = judgeTime
        End Select
    End Sub

    ''' <summary>
    ''' 取得改變的值
    ''' </summary>
    ''' <param name="position">控件定位</param>
    ''' <remarks>为了保持参数的统一性，此处需要使用此方式取值</remarks>
    Public Sub GetChangedValue(ByVal position As Position)
        ' The value is read back from the sheet after the edit; each column case maps the row's
        ' offset within its block to one field of the entity.
        Dim value = Me.Sheets.GetValue(position)
        Select Case position.Column
            Case ControlObjectSettingColumns.EventMode
                ' For example, row 13 gives 13 Mod 3 = 1, so the entity is taken from row 12 and
                ' its OFFNORMAL event flag is set.
                Select Case position.Row Mod MultiRowCount
                    Case 0
                        Dim entity As ControlObjectEntity = CType(Me.Sheets.Rows.Item(position.Row - 0).Tag, ControlObjectEntity)
                        entity.Events.NORMAL = Convert.ToBoolean(value)
                    Case 1
                        Dim entity As ControlObjectEntity = CType(Me.Sheets.Rows.Item(position.Row - 1).Tag, ControlObjectEntity)
                        entity.Events.OFFNORMAL = Convert.ToBoolean(value)
                    Case 2
                        Dim entity As ControlObjectEntity = CType(Me.Sheets.Rows.Item(position.Row - 2).Tag, ControlObjectEntity)
                        entity.Events.FAULT = Convert.ToBoolean(value)
                End Select
            ' The judge time is stored in CheckChangingValue instead, where it is also clamped.
            Case ControlObjectSettingColumns.EventJudgeTime
                '不在这里取值 因为会之前先过滤器就会触发 效率过低
            Case ControlObjectSettingColumns.CovOnOff
                Dim entity As ControlObjectEntity = CType(Me.Sheets.Rows.Item(position.Row).Tag, ControlObjectEntity)
                ' The cell value is cast directly to Permissions, so the cell must hold a value of
                ' that type.
                entity.CovOnOff = CType(value, Permissions)
            Case ControlObjectSettingColumns.EventState
                ' Subtracting the offset gives the block's first row, where the entity Tag lives.
                Dim rowOffset = position.Row Mod MultiRowCount
                Dim entity As ControlObjectEntity = CType(Me.Sheets.Rows.Item(position.Row - rowOffset).Tag, ControlObjectEntity)
                Select Case rowOffset
                    Case 0
                        entity.EventState.NORMAL = Convert.ToBoolean(value)
                    Case 1
                        entity.EventState.OFFNORMAL = Convert.ToBoolean(value)
                    Case 2
                        entity.EventState.FAULT = Convert.ToBoolean(value)
                End Select
            Case ControlObjectSettingColumns.StatusFlags
                Dim rowOffset = position.Row Mod MultiRowCount
                Dim entity As ControlObjectEntity = CType(Me.Sheets.Rows.Item(position.Row - rowOffset).Tag, ControlObjectEntity)
                ' Only offsets 0 and 1 are mapped, matching the two StatusFlags rows that SetValue
                ' fills; an edit on offset 2 changes nothing.
                Select Case rowOffset
                    Case 0
                        entity.StatusFlags.INALARM = Convert.ToBoolean(value)
                    Case 1
                        entity.StatusFlags.FAULT = Convert.ToBoolean(value)
                End Select
            Case ControlObjectSettingColumns.LimitEnable
                Dim rowOffset = position.Row Mod MultiRowCount
                Dim entity As ControlObjectEntity = CType(Me.Sheets.Rows.Item(position.Row - rowOffset).Tag, ControlObjectEntity)
                ' As with StatusFlags, an edit on the third row of the block is ignored.
                Select Case rowOffset
                    Case 0
                        entity.LimitEnable.lowLimitEnable = Convert.ToBoolean(value)
                    Case 1
                        entity.LimitEnable.highLimitEnable = Convert.ToBoolean(value)
                End Select
            Case ControlObjectSettingColumns.EventPriority
                Dim entity As ControlObjectEntity = CType(Me.Sheets.Rows.Item(position.Row).Tag, ControlObjectEntity)
                ' The priority is held on the block's first row only, so that row's Tag is used
                ' directly.
                entity.EventPriority = Convert.ToInt32(value)
        End Select
    End Sub

    ''' <summary>
    ''' 设置差分的格数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CheckDifferentialSetting()
        ' A fresh Settings with the same SystemType and ServerType is filled with defaults to
        ' compare against the saved object list.
        Dim currentSetting = New Settings(Settings.SystemType) With {.ServerType = Settings.ServerType}
        Utility.SettingUtility.InitializeSystemSetting(currentSetting)
        'objects设置不变，但是数量不同,说明机种发生了改变
        If Settings.ControlCommunicationSetting.Objects.Count = currentSetting.ControlCommunicationSetting.Objects.Count Then
            Return
        End If
        For Each _controlObject As ControlObjectEntity In currentSetting.ControlCommunicationSetting.Objects
            ' Defaults missing from the saved list are inserted at their sorted position, and existing
            ' entries keep their edited values. BinarySearch needs the list in the order that Sort gives.
            Dim index As Integer = Settings.ControlCommunicationSetting.Objects.BinarySearch(_controlObject)
            If index < 0 Then
                ' A negative BinarySearch result is the bitwise complement of the insertion point,
                ' so Not index recovers it; for example, -4 gives position 3.
                Settings.ControlCommunicationSetting.Objects.Insert(Not index, _controlObject)
            End If
        Next
        ' Sorting once more keeps the list in the order that BinarySearch and the row layout in
        ' SetValue depend on.
        Settings.ControlCommunicationSetting.Objects.Sort()
    End Sub

    ''' <summary>
    ''' 改变对象隐藏状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ChangeObjectHidden(ByVal isSecretMode As Boolean)
        Dim hasVentilationMode As Boolean
        Dim hasVentilationCapacity As Boolean
        Dim hasDigitalIO As Boolean
        Dim isShowCommunicationError As Boolean
        Dim controlObjectVentilationOperation As Boolean
        Try
            ' The system model lookup decides whether the last group of rows may be shown at all.
            Dim manager As New Manager.SystemModelDefaultManager()
            Dim systemModel = manager.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)
            BeginOperation()
            '保密隐藏
            Sheets.Columns(ControlObjectSettingColumns.EventJudgeTime).Hidden = Not isSecretMode
            '数据传送异常
            isShowCommunicationError = Settings.BACnetSetting.CommunicationErrorObject
            ' Each flag shows or hides one three-row block, matching MultiRowCount.
            Sheets.Rows(54).Hidden = Not isShowCommunicationError
            Sheets.Rows(55).Hidden = Not isShowCommunicationError
            Sheets.Rows(56).Hidden = Not isShowCommunicationError
            '数字输入输出
            hasDigitalIO = Settings.BACnetServerSetting.DigitalIOCount > 0
            Sheets.Rows(48).Hidden = Not hasDigitalIO
            Sheets.Rows(49).Hidden = Not hasDigitalIO
            Sheets.Rows(50).Hidden = Not hasDigitalIO
            '换气模式
            hasVentilationMode = Settings.ZoneSetting.GetIndoorList().Find(Function(x) (x.ControlLink.Mode.HasVentilationMode)) IsNot Nothing
            Sheets.Rows(60).Hidden = Not hasVentilationMode
            Sheets.Rows(61).Hidden = Not hasVentilationMode
            Sheets.Rows(62).Hidden = Not hasVentilationMode
            '邻接设定
            Sheets.Rows(57).Hidden = Not hasVentilationMode
            Sheets.Rows(58).Hidden = Not hasVentilationMode
            Sheets.Rows(59).Hidden = Not hasVentilationMode
            '换气能力
            hasVentilationCapacity = Settings.ZoneSetting.GetIndoorList().Find(Function(x) (x.ControlLink.Mode.HasVentilationCapacity)) IsNot Nothing
            Sheets.Rows(66).Hidden = Not hasVentilationCapacity
            Sheets.Rows(67).Hidden = Not hasVentilationCapacity
            Sheets.Rows(68).Hidden = Not hasVentilationCapacity
            '邻接设定
            Sheets.Rows(63).Hidden = Not hasVentilationCapacity
            Sheets.Rows(64).Hidden = Not hasVentilationCapacity
            Sheets.Rows(65).Hidden = Not hasVentilationCapacity
            '全热交换换气
            controlObjectVentilationOperation = systemModel.AllowControlObjectVentilationOperation And Settings.ZoneSetting.GetIndoorList().Find(Function(x) (x.ControlLink.Mode.VentilationStatus)) IsNot Nothing
            Sheets.Rows(72).Hidden = Not controlObjectVentilationOperation
            Sheets.Rows(73).Hidden = Not controlObjectVentilationOperation
            Sheets.Rows(74).Hidden = Not controlObjectVentilationOperation
            '邻接设定 下限
            Sheets.Rows(69).Hidden = Not controlObjectVentilationOperation
            Sheets.Rows(70).Hidden = Not controlObjectVentilationOperation
            Sheets.Rows(71).Hidden = Not controlObjectVentilationOperation
        Finally
            ' EndOperation runs in the Finally whether or not the updates finish.
            EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' 更新事件优先等级
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateEventPriority()
        ' Writes the system-wide priority into every block's first row, the only row that holds a
        ' priority.
        For rowIndex As Integer = 0 To Me.Sheets.MaxRows - 1
            If rowIndex Mod MultiRowCount = 0 Then
                Me.Sheets.SetValue(ControlObjectSettingColumns.EventPriority, rowIndex, Settings.SystemSetting.EventPriority)
            End If
        Next
    End Sub

    ''' <summary>
    ''' 从系统默认设置重新生成
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitializeAllSettings()
        ' Defaults are built the same way as in CheckDifferentialSetting, from the current
        ' SystemType and ServerType.
        Dim defaultSettings = New Settings(Settings.SystemType) With {.ServerType = Settings.ServerType}
        Utility.SettingUtility.InitializeSystemSetting(defaultSettings)
        ' The saved list is replaced with the default list itself, so the sheet Tags set below and
        ' Settings point to the same new entities.
        Settings.ControlCommunicationSetting.Objects = defaultSettings.ControlCommunicationSetting.Objects
        Try
            BeginOperation()
            ' Only Tags and values are rewritten; editors, captions, disabled judge time cells and
            ' merges from SetValue are expected to be in place already.
            For Each entity As ControlObjectEntity In Settings.ControlCommunicationSetting.Objects
                Dim rowIndex As Integer = entity.Objects * MultiRowCount
                With Sheets
                    .Rows(rowIndex).Tag = entity
                    .SetValue(ControlObjectSettingColumns.ObjectName, rowIndex, entity.Objects)
                    .SetValue(ControlObjectSettingColumns.ObjectType, rowIndex, entity.ObjectType)
                    .SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 0, entity.Events.NORMAL)
                    .SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 1, entity.Events.OFFNORMAL)
                    .SetValue(ControlObjectSettingColumns.EventMode, rowIndex + 2, entity.Events.FAULT)
                    .SetValue(ControlObjectSettingColumns.EventJudgeTime, rowIndex, entity.EventJudgeTime)
                    .SetValue(ControlObjectSettingColumns.CovOnOff, rowIndex, entity.CovOnOff)
                    .SetValue(ControlObjectSettingColumns.EventState, rowIndex + 0, entity.EventState.NORMAL)
                    .SetValue(ControlObjectSettingColumns.EventState, rowIndex + 1, entity.EventState.OFFNORMAL)
                    .SetValue(ControlObjectSettingColumns.EventState, rowIndex + 2, entity.EventState.FAULT)
                    .SetValue(ControlObjectSettingColumns.StatusFlags, rowIndex + 0, entity.StatusFlags.INALARM)
                    .SetValue(ControlObjectSettingColumns.StatusFlags, rowIndex + 1, entity.StatusFlags.FAULT)
                    .SetValue(ControlObjectSettingColumns.EventPriority, rowIndex, entity.EventPriority)
                    .SetValue(ControlObjectSettingColumns.LimitEnable, rowIndex + 0, entity.LimitEnable.lowLimitEnable)
                    .SetValue(ControlObjectSettingColumns.LimitEnable, rowIndex + 1, entity.LimitEnable.highLimitEnable)
                    '设置判定时间
                    Try
                        ' As in SetValue, Reentrant is switched off only around SetText and
                        ' restored in the Finally.
                        .Reentrant = False
                        .SetText(ControlObjectSettingColumns.EventJudgeTime, rowIndex, entity.EventJudgeTime.ToString())
                    Finally
                        .Reentrant = True
                    End Try
                End With
            Next
        Finally
            ' Balances the BeginOperation call made before the loop.
            EndOperation()
        End Try
    End Sub

End Class
End Namespace
