' Fills a grid sheet with one row for each top-level indoor unit's control-mode settings, and
' writes user edits back into those unit entities. SetValue builds the rows and tags each one with
' its IndoorSetting. It then disables cells according to server type and unit kind, and hides
' whole columns according to server type. GetChangedValue, ChangeInitializeTemperature and
' UpdateTemperatureColumns all find the entity through that row tag. ChangeInitializeTemperature
' recomputes temperature limits on the entities only, so UpdateTemperatureColumns must run
' afterwards to show the new values.
Namespace Sheets

    ''' <summary>
    ''' The column layout is fixed by SetValue. Columns 0–4 are identity fields, 5–9 are operating
    ''' modes (7 is fan and 8 is dry), 10–11 are the temperature minimum and maximum, and 12–28 are
    ''' air direction, air capacity and ventilation flags.
    ''' </summary>
    Public Class ControlModeSheets
        Inherits AbstractSheets

        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

        Public Overrides Sub SetValue()
            Try
                ' Reentrant stays False while the code fills the sheet. The Finally block sets it
                ' back to True even if filling throws.
                Sheets.Reentrant = False
                ' Rows are rebuilt from nothing and appended one at a time, so the newest row is
                ' always at MaxRows - 1.
                Sheets.MaxRows = 0

                ' set values
                For i As Integer = 0 To Settings.ZoneSetting.GetIndoorList.Count - 1
                    Dim indoor As Midarel.Entity.IndoorSetting = Settings.ZoneSetting.GetIndoorList()(i)
                    ' Only entries with ParentID 0 get a row. For example, a list of 5 units where
                    ' 2 have a parent produces 3 rows.
                    If indoor.ParentID = 0 Then
                        Sheets.MaxRows += 1
                        Dim row As GrapeCity.Win.ElTabelleSheet.Row = Sheets.Rows(Sheets.MaxRows - 1)
                        ' The tag links the row to its entity. Later methods read the entity from
                        ' the tag rather than from a list index.
                        row.Tag = indoor

                        Sheets.RowHeaders(0, row.Index).Caption = indoor.ModelID.ToString
                        Sheets.SetValue(0, row.Index, indoor.ModelID)
                        Sheets.SetValue(1, row.Index, indoor.InterfaceNo)
                        Sheets.SetValue(2, row.Index, indoor.LineAddress)
                        Sheets.SetValue(3, row.Index, indoor.ModelNo)
                        Sheets.SetValue(4, row.Index, indoor.UnitName)
                        Sheets.SetValue(5, row.Index, indoor.ControlLink.Mode.ModeHeat)
                        Sheets.SetValue(6, row.Index, indoor.ControlLink.Mode.ModeCool)
                        ' ModeDry goes to column 8 and ModeFan to column 7. GetChangedValue uses
                        ' the same mapping.
                        Sheets.SetValue(8, row.Index, indoor.ControlLink.Mode.ModeDry)
                        Sheets.SetValue(7, row.Index, indoor.ControlLink.Mode.ModeFan)
                        Sheets.SetValue(9, row.Index, indoor.ControlLink.Mode.ModeAuto)
                        Sheets.SetValue(10, row.Index, indoor.ControlLink.Mode.TemperatureMIN)
                        Sheets.SetValue(11, row.Index, indoor.ControlLink.Mode.TemperatureMAX)
                        Sheets.SetValue(12, row.Index, indoor.ControlLink.Mode.AirDirection)
                        Sheets.SetValue(13, row.Index, indoor.ControlLink.Mode.AirCapacity)
                        Sheets.SetValue(14, row.Index, indoor.ControlLink.Mode.AirCapacityAuto)
                        Sheets.SetValue(15, row.Index, indoor.ControlLink.Mode.AirCapacityHH)
                        Sheets.SetValue(16, row.Index, indoor.ControlLink.Mode.AirCapacityH)
                        Sheets.SetValue(17, row.Index, indoor.ControlLink.Mode.AirCapacityL)
                        Sheets.SetValue(18, row.Index, indoor.ControlLink.Mode.AirCapacityHP)
                        Sheets.SetValue(19, row.Index, indoor.ControlLink.Mode.AirCapacityLP)
                        Sheets.SetValue(20, row.Index, indoor.ControlLink.Mode.VentilationStatus)
                        Sheets.SetValue(21, row.Index, indoor.ControlLink.Mode.VentilationCapacityH)
                        Sheets.SetValue(22, row.Index, indoor.ControlLink.Mode.VentilationCapacityL)
                        Sheets.SetValue(23, row.Index, indoor.ControlLink.Mode.VentilationCapacityU)
                        Sheets.SetValue(24, row.Index, indoor.ControlLink.Mode.VentilationModeNormal)
                        Sheets.SetValue(25, row.Index, indoor.ControlLink.Mode.VentilationModeHeat)
                        Sheets.SetValue(26, row.Index, indoor.ControlLink.Mode.VentilationModeAuto)
                        Sheets.SetValue(27, row.Index, indoor.ControlLink.Mode.VentilationMode24H)
                        Sheets.SetValue(28, row.Index, indoor.ControlLink.Mode.VentilationModeNight)

                        ' Enabling is decided for each row, based on that unit's kind.
                        Me.SetEnabledCells(row.Index, indoor)
                    End If
                Next
                ' Hiding works on whole columns, so it runs once after all rows exist.
                Me.SetHidden()
                Sheets.AutofitRowHeightFix()
            Finally
                Sheets.Reentrant = True
            End Try
        End Sub

        Private Sub SetEnabledCells(ByVal rowIndex As Integer, ByVal indoor As Midarel.Entity.IndoorSetting)
            ' Columns are collected first and disabled together at the end. Columns 0–4 are never
            ' added, so identity cells are never disabled here.
            Dim unableAirCapacityColumnList As New List(Of ControlModeSettingColumns)
            Select Case Me.Settings.ServerType
                Case ServerTypes.Mini_VRF
                    ' Select Case True runs the first branch whose case is true. IsMulti is
                    ' checked before IsCustom, so a multi unit on Mini_VRF has no cells disabled.
                    Select Case True
                        Case indoor.IsMulti
                        Case indoor.IsCustom
                            unableAirCapacityColumnList.AddRange({ControlModeSettingColumns.VentilationCapacityH, ControlModeSettingColumns.VentilationCapacityL, ControlModeSettingColumns.VentilationCapacityU, ControlModeSettingColumns.VentilationModeNormal, ControlModeSettingColumns.VentilationModeHeat, ControlModeSettingColumns.VentilationModeAuto, ControlModeSettingColumns.VentilationMode24H, ControlModeSettingColumns.VentilationModeNight})
                        Case Else
                            ' Columns 5 to 20 cover modes, temperatures, air direction, air
                            ' capacity and VentilationStatus. Integers are cast to the enum and
                            ' back with CInt, so enum values serve directly as column indices.
                            For i As Integer = 5 To 20
                                unableAirCapacityColumnList.Add(CType(i, ControlModeSettingColumns))
                            Next
                            ' Model type 21 keeps the ventilation capacity and mode columns
                            ' enabled. Any other model also disables columns from
                            ' VentilationCapacityH to the last column, which leaves only columns
                            ' 0–4 editable.
                            If indoor.ModelType <> 21 Then
                                For i As Integer = ControlModeSettingColumns.VentilationCapacityH To Me.Sheets.MaxColumns - 1
                                    unableAirCapacityColumnList.Add(CType(i, ControlModeSettingColumns))
                                Next
                            End If
                    End Select
                Case ServerTypes.Double_VRF
                    ' Unlike the Mini_VRF custom list, this set includes VentilationStatus.
                    Dim ventilationColumns As ControlModeSettingColumns() = {ControlModeSettingColumns.VentilationStatus, ControlModeSettingColumns.VentilationCapacityH, ControlModeSettingColumns.VentilationCapacityL, ControlModeSettingColumns.VentilationCapacityU, ControlModeSettingColumns.VentilationModeNormal, ControlModeSettingColumns.VentilationModeHeat, ControlModeSettingColumns.VentilationModeAuto, ControlModeSettingColumns.VentilationMode24H, ControlModeSettingColumns.VentilationModeNight}
                    Select Case True
                        ' Model types 19 and 21 are checked before IsMulti and IsCustom, so a
                        ' multi or custom unit of type 19 follows the type 19 rule.
                        Case indoor.ModelType = 19
                            unableAirCapacityColumnList.AddRange(ventilationColumns)
                            unableAirCapacityColumnList.AddRange({ControlModeSettingColumns.AirCapacityHP, ControlModeSettingColumns.AirCapacityLP})
                        Case indoor.ModelType = 21
                            For i As Integer = 5 To 20
                                unableAirCapacityColumnList.Add(CType(i, ControlModeSettingColumns))
                            Next
                        Case indoor.IsMulti
                            ' Multi units of any type other than 24 keep every cell enabled.
                            If indoor.ModelType = 24 Then
                                unableAirCapacityColumnList.AddRange({ControlModeSettingColumns.VentilationModeNormal, ControlModeSettingColumns.VentilationMode24H})
                            End If
                        Case indoor.IsCustom
                            unableAirCapacityColumnList.AddRange(ventilationColumns)
                        Case Else
                            ' Units that match no earlier case have every settings column, from 5
                            ' to the last, disabled.
                            For i As Integer = 5 To Me.Sheets.MaxColumns - 1
                                unableAirCapacityColumnList.Add(CType(i, ControlModeSettingColumns))
                            Next
                    End Select
                Case Else
                    ' For other server types, only generic units or units with UnitType none are
                    ' disabled, from column 5 onward. All other units stay fully editable.
                    If indoor.IsGeneric OrElse indoor.UnitType = UnitTypes.none Then
                        For i As Integer = 5 To Me.Sheets.MaxColumns - 1
                            unableAirCapacityColumnList.Add(CType(i, ControlModeSettingColumns))
                        Next
                    End If
            End Select
            ' This only sets Enabled to False. Nothing in this method re-enables a cell.
            unableAirCapacityColumnList.ForEach(Sub(column) Me.Sheets(CInt(column), rowIndex).Enabled = False)
        End Sub

        Private Sub SetHidden()
            Dim unableColumnList As New List(Of ControlModeSettingColumns)
            ' Mini_VRF and Double_VRF hide the single AirCapacity column and keep the detailed air
            ' capacity and ventilation columns. Other server types do the reverse.
            Select Case Me.Settings.ServerType

                Case ServerTypes.Mini_VRF, ServerTypes.Double_VRF
                    unableColumnList.Add(ControlModeSettingColumns.AirCapacity)

                Case Else
                    unableColumnList.AddRange({ControlModeSettingColumns.AirCapacityAuto, ControlModeSettingColumns.AirCapacityHH, ControlModeSettingColumns.AirCapacityH, ControlModeSettingColumns.AirCapacityL, ControlModeSettingColumns.AirCapacityHP, ControlModeSettingColumns.AirCapacityLP, ControlModeSettingColumns.VentilationStatus, ControlModeSettingColumns.VentilationCapacityH, ControlModeSettingColumns.VentilationCapacityL, ControlModeSettingColumns.VentilationCapacityU, ControlModeSettingColumns.VentilationModeNormal, ControlModeSettingColumns.VentilationModeHeat, ControlModeSettingColumns.VentilationModeAuto, ControlModeSettingColumns.VentilationMode24H, ControlModeSettingColumns.VentilationModeNight})

            End Select

            ' Columns are only hidden here, never shown again.
            unableColumnList.ForEach(Sub(column) Me.Sheets.Columns(CInt(column)).Hidden = True)
        End Sub

        Public Sub GetChangedValue(ByVal position As GrapeCity.Win.ElTabelleSheet.Position)
            ' position.Row is the row currently displayed. The entity comes from that row's tag,
            ' so edits reach the right unit even after the rows have been sorted.
            Dim indoor As Midarel.Entity.IndoorSetting = TryCast(Me.Sheets.Rows(position.Row).Tag, Midarel.Entity.IndoorSetting)
            Dim value As Object = Me.Sheets.GetValue(position)

            ' Columns 10 and 11 are converted to Int32. Every other column is treated as a Boolean
            ' flag.
            Select Case position.Column
                Case 5 'ModeHeat
                    indoor.ControlLink.Mode.ModeHeat = Convert.ToBoolean(value)
                Case 6 'ModeCool
                    indoor.ControlLink.Mode.ModeCool = Convert.ToBoolean(value)
                Case 8 'ModeDry
                    indoor.ControlLink.Mode.ModeDry = Convert.ToBoolean(value)
                Case 7 'ModeFan
                    indoor.ControlLink.Mode.ModeFan = Convert.ToBoolean(value)
                Case 9 'ModeAuto
                    indoor.ControlLink.Mode.ModeAuto = Convert.ToBoolean(value)
                Case 10 'TemperatureMIN
                    indoor.ControlLink.Mode.TemperatureMIN = Convert.ToInt32(value)
                Case 11 'TemperatureMAX
                    indoor.ControlLink.Mode.TemperatureMAX = Convert.ToInt32(value)
                Case 12 'AirDirection
                    indoor.ControlLink.Mode.AirDirection = Convert.ToBoolean(value)
                Case 13 'AirCapacity
                    indoor.ControlLink.Mode.AirCapacity = Convert.ToBoolean(value)
                Case Else
                    ' The column index is cast to ControlModeSettingColumns, and the enum member's
                    ' name is used as the property name on Mode, set through reflection. This
                    ' works only where that name equals the Mode property that SetValue shows in
                    ' the column.
                    PSC.Framework.Util.ReflectionUtils.SetPropertyValue(CType(position.Column, ControlModeSettingColumns).ToString, indoor.ControlLink.Mode, Convert.ToBoolean(value))
            End Select
        End Sub

        Public Sub ChangeInitializeTemperature()
            ' This walks sheet rows, so only top-level units (those that got a row) are updated.
            For i As Integer = 0 To Me.Sheets.MaxRows - 1
                Dim indoor As Midarel.Entity.IndoorSetting = TryCast(Me.Sheets.Rows(i).Tag, Midarel.Entity.IndoorSetting)

                ' If the temperature unit is neither Celsius nor Fahrenheit, the values of this
                ' freshly constructed entity are what get copied.
                Dim controlModeSettingEntity As New Midarel.Entity.ControlModeEntity
                Select Case MyBase.Settings.SystemSetting.TemperatureUnit
                    Case TemperatureUnits.celsius
                        controlModeSettingEntity = Utility.SettingUtility.InitializeControlModeEntity(indoor, TemperatureUnits.celsius, Settings.ServerType)
                    Case TemperatureUnits.fahrenheit
                        controlModeSettingEntity = Utility.SettingUtility.InitializeControlModeEntity(indoor, TemperatureUnits.fahrenheit, Settings.ServerType)
                End Select

                ' Only the entities change here. The sheet still shows the old values until
                ' UpdateTemperatureColumns runs.
                indoor.ControlLink.Mode.TemperatureMAX = controlModeSettingEntity.TemperatureMAX
                indoor.ControlLink.Mode.TemperatureMIN = controlModeSettingEntity.TemperatureMIN
            Next
        End Sub

        Public Sub UpdateTemperatureColumns()
            Try
                Sheets.Reentrant = False

                Dim minValue As Decimal
                Dim maxValue As Decimal
                ' The allowed input range is -35 to 92 in Celsius and -31 to 198 in Fahrenheit.
                ' Any other unit leaves both bounds at 0, the Decimal default.
                Select Case MyBase.Settings.SystemSetting.TemperatureUnit
                    Case TemperatureUnits.celsius
                        minValue = -35
                        maxValue = 92
                    Case TemperatureUnits.fahrenheit
                        minValue = -31
                        maxValue = 198
                End Select
                ' The minimum column (10) and the maximum column (11) receive the same bounds.
                Me.SetMinValue(10, minValue)
                Me.SetMaxValue(10, maxValue)
                Me.SetMinValue(11, minValue)
                Me.SetMaxValue(11, maxValue)

                ' The displayed temperatures are rewritten from the entities, for example after
                ' ChangeInitializeTemperature has changed them.
                For i As Integer = 0 To Me.Sheets.MaxRows - 1
                    Dim indoor As Midarel.Entity.IndoorSetting = TryCast(Me.Sheets.Rows(i).Tag, Midarel.Entity.IndoorSetting)
                    Me.Sheets.SetValue(10, i, indoor.ControlLink.Mode.TemperatureMIN)
                    Me.Sheets.SetValue(11, i, indoor.ControlLink.Mode.TemperatureMAX)
                Next
            Finally
                Sheets.Reentrant = True
            End Try
        End Sub

        Public Sub Sort(ByVal targetColumn As Integer)
            Try
                Me.Sheets.BeginOperation()
                ' Sorting toggles direction. Clicking column 5 sorts ascending, clicking column 5
                ' again sorts descending, and then clicking column 6 starts ascending again.
                If (Me.Sheets.SortKey = targetColumn) AndAlso (Me.Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending) Then
                    Me.Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Descending
                Else
                    Me.Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending
                End If
                ' SortKey and SortKeyOrder are stored so the next call can decide whether to
                ' toggle.
                Me.Sheets.SortKey = targetColumn

                Dim nowSort As New GrapeCity.Win.ElTabelleSheet.SortItem(targetColumn, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(Globalization.CultureInfo.InvariantCulture))
                ' Column 0 (ModelID) is the second key, in the same direction, and breaks ties.
                ' The invariant-culture comparer keeps the order independent of the user's locale.
                Dim oldSort As New GrapeCity.Win.ElTabelleSheet.SortItem(0, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(Globalization.CultureInfo.InvariantCulture))
                Me.Sheets.Sort(New GrapeCity.Win.ElTabelleSheet.SortItem() {nowSort, oldSort})
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' spreadの並び替えでcheckが外れる為修正
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub FixedCheckBox()
            Try
                Sheets.BeginUpdate()
                ' Exit Sub inside Try still runs Finally, so EndUpdate always matches BeginUpdate.
                If Me.Sheets.MaxRows = 0 Then Exit Sub

                Dim saveActivePosition As GrapeCity.Win.ElTabelleSheet.Position = Me.Sheets.ActivePosition
                ' The active cell moves to column 1, row 0, and then returns to where it was. Row
                ' 0 must exist for this, which is why an empty sheet exits first.
                Me.Sheets.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(1, 0)
                Me.Sheets.ActivePosition = saveActivePosition

            Finally
                Sheets.EndUpdate()
            End Try
        End Sub

    End Class

End Namespace
