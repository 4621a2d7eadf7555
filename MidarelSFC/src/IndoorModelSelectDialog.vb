' Shows a modal selection dialog for an indoor unit's type, model and capacity. Unit-type radio
' buttons in pnlUnit decide which model radio buttons in pnlIndoorUnit are enabled. Checking a
' model fills shtIndoor with the matching IndoorCapacity rows, filtered by the custom options or
' by DioDictionary. Initialize reads the caller's preset UnitType, ModelType and CapacityNo,
' checks the matching buttons and attaches the handlers in an order that controls which checks
' raise events. OK or a double-click runs Execute, which writes the chosen capacity, unit type and
' model back into the same properties and sets DialogResult to OK.
Imports System.ComponentModel
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports PSC.Framework.Collections
Imports Midarel.Entity

''' <summary>
''' Callers set SystemType, SystemModelNo, UnitType, ModelType, CapacityNo and DioDictionary before
''' the dialog initializes. After an OK result, UnitType, ModelType and CapacityNo hold the user's
''' choice.
''' </summary>
Public Class IndoorModelSelectDialog
    Inherits BaseWindow

#Region " Property "

    ''' <summary>システムタイプを取得または設定します。</summary>
    ''' <value>システムタイプを設定します。</value>
    <Browsable(False)> _
    Public Property SystemType() As SystemTypes

    ''' <summary>システムモデル番号を取得または設定します。</summary>
    ''' <value>システムモデル番号を設定します。</value>
    <Browsable(False)> _
    Public Property SystemModelNo() As Integer

    ''' <summary>ユニットタイプを取得または設定します。</summary>
    ''' <value>ユニットタイプを設定します。</value>
    <Browsable(False)> _
    Public Property UnitType() As UnitTypes

    ''' <summary>モデルタイプを取得または設定します。</summary>
    ''' <value>モデルタイプを設定します。</value>
    <Browsable(False)> _
    Public Property ModelType() As ModelTypes

    ''' <summary>能力Noを取得または設定します。</summary>
    ''' <value>能力Noを設定します。</value>
    <Browsable(False)> _
    Public Property CapacityNo As Integer = 0

    ''' <summary>DIO室内機能力情報を取得または設定します。</summary>
    ''' <value>DIO室内機能力情報 (キー：室内機能力No、値：DIO室内機能力情報)</value>
    <Browsable(False)> _
    Public Property DioDictionary() As Dictionary(Of Integer, IndoorCapacity)

#End Region

#Region " Method "

    ''' <summary>ユニットタイプ選択 チェックイベント</summary>
    ''' <param name="sender">
    ''' ユニットタイプ選択のラジオボタンを表す <see cref="System.Object"></see> です。
    ''' </param>
    ''' <param name="e"><see cref="System.EventArgs"></see></param>
    Private Sub rdoUnit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' This handler runs for both the button being unchecked and the one being checked.
        Try

            Dim rdoSender As RadioButton = DirectCast(sender, RadioButton)


            '-- ユニットタイプ パネル制御
            Select Case Convert.ToInt32(rdoSender.Tag)
                ' The panel state is set before the unchecked early exit. That way the multi or
                ' custom sub-panel is also disabled when its own unit button loses the check.
                Case 0
                    Me.MultiLayoutPanel.Enabled = rdoSender.Checked
                Case 1
                    Me.CustomPanel.Enabled = rdoSender.Checked
            End Select

            If Not rdoSender.Checked Then
                Exit Sub
            End If

            ' ユニットタイプ 取得
            Dim nUnitType As Integer = Me.GetUnitType(rdoSender)

            Dim bFlag As Boolean = Convert.ToInt32(rdoSender.Tag) = 2


            For Each objControl As Control In Me.pnlIndoorUnit.Controls

                If Not TypeOf objControl Is RadioButton Then
                    Continue For
                End If

                Dim radio As RadioButton = DirectCast(objControl, RadioButton)
                Dim nModelType As Integer = Integer.Parse(radio.Tag.ToString)

                Dim oCollection As IndoorCapacityCollection

                If bFlag = (nModelType <> 19) Then
                    oCollection = New IndoorCapacityCollection
                Else
                    oCollection = Parameter.EquipmentEntity.GetIndoorCapacityCollection(nUnitType, nModelType)
                End If

                ' A model button is disabled when no capacity exists for it under the current unit
                ' type.
                radio.Enabled = oCollection.Count <> 0

                ' Re-running the model handler rebuilds the sheet for the new unit type.
                ' rdoIndoor_CheckedChanged returns at once for a button that is not checked.
                If radio.Checked OrElse nUnitType = UnitTypes.IDUMCRC1 Then
                    Me.rdoIndoor_CheckedChanged(radio, e)
                End If

            Next

        Catch ex As System.Exception
            Me.ShowException(ex)
        End Try


    End Sub

    ''' <summary>マルチパネル Changeイベント</summary>
    ''' <param name="sender">マルチパネルを表す <see cref="System.Object"></see> です。</param>
    ''' <param name="e"><see cref="System.EventArgs"></see></param>
    ''' <remarks>
    ''' マルチパネルのコントロールにイベントハンドラを設定するため
    ''' 匿名関数であってはならない。
    ''' </remarks>
    Private Sub MultiPanelControl_Changed(ByVal sender As Object, ByVal e As EventArgs)
        ' Changing a sub-option means GetUnitType may now resolve to a different unit type.
        ' Replaying the parent button's handler re-evaluates the model buttons and the sheet.
        Me.rdoUnit_CheckedChanged(Me.MultiRadioButton, e)
    End Sub

    ''' <summary>カスタムパネル Changeイベント</summary>
    ''' <param name="sender">カスタムパネルを表す <see cref="System.Object"></see> です。</param>
    ''' <param name="e"><see cref="System.EventArgs"></see></param>
    ''' <remarks>
    ''' カスタムパネルのコントロールにイベントハンドラを設定するため
    ''' 匿名関数であってはならない。
    ''' </remarks>
    Private Sub CustomPanelControl_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.rdoUnit_CheckedChanged(Me.CustomRadioButton, e)
    End Sub

    ''' <summary>室内機形名選択 チェックイベント</summary>
    ''' <param name="sender">
    ''' 室内機形名選択のラジオボタンを表す <see cref="System.Object"></see> です。
    ''' </param>
    ''' <param name="e"><see cref="System.EventArgs"></see></param>
    Private Sub rdoIndoor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim bFlag As Boolean

        ' BeginOperation is paired with EndOperation in Finally. The Exit Sub inside Try still
        ' passes through Finally, so the sheet is always released.
        Me.shtIndoor.BeginOperation()

        Try
            If Not DirectCast(sender, RadioButton).Checked Then
                Exit Sub
            End If

            ' Clears the gray highlight left by the previous selection before the sender is
            ' highlighted.
            For Each ctlIndoor As Control In Me.pnlIndoorUnit.Controls
                If TypeOf ctlIndoor Is RadioButton Then
                    ctlIndoor.BackColor = Control.DefaultBackColor
                End If
            Next


            Dim nUnitType As Integer = 0

            ' チェックされたユニットタイプを求める
            For Each ctlIndoor As Control In Me.pnlUnit.Controls
                If Not TypeOf ctlIndoor Is RadioButton Then
                    Continue For
                End If

                Dim radio As RadioButton = DirectCast(ctlIndoor, RadioButton)

                If Not radio.Checked Then
                    Continue For
                End If

                bFlag = Convert.ToInt32(radio.Tag) = 2
                nUnitType = Me.GetUnitType(radio)

                Exit For
            Next

            Dim radioIndoor As RadioButton = DirectCast(sender, RadioButton)

            radioIndoor.BackColor = Color.Gray

            '-- 室内機形名に対応する編成選択肢を取得

            Dim oIndoorCapacityList As New List(Of IndoorCapacity)
            Dim nModelType As Integer = Integer.Parse(radioIndoor.Tag.ToString)

            oIndoorCapacityList.AddRange(Parameter.EquipmentEntity.GetIndoorCapacityCollection(nUnitType, nModelType))

            ' The same model-19 rule as in rdoUnit_CheckedChanged. A model that is not allowed for
            ' the unit mode shows an empty sheet.
            If bFlag = (nModelType <> 19) Then
                oIndoorCapacityList.Clear()
            ElseIf Not bFlag AndAlso nUnitType = 8 Then

                Dim allList As New List(Of IndoorCapacity)
                ' If neither custom radio button is checked, customType stays 0. Then
                ' (item.CustomType And 0) equals customType, so the type test never drops an item.
                Dim customType As CustomTypes = Nothing

                Select Case True
                    Case Me.SPE_SDIRadioButton.Checked
                        customType = CustomTypes.SPE_SDI
                    Case Me.SME_DIRadioButton.Checked
                        customType = CustomTypes.SME_DI
                End Select

                ' The combo's SelectedValue is treated as a CustomCombinations flag set that is
                ' matched bitwise against each item.
                Dim custom As CustomCombinations = DirectCast(Me.CustomComboBox.SelectedValue, CustomCombinations)

                For Each item As IndoorCapacity In oIndoorCapacityList
                    ' AndAlso binds tighter than OrElse, so there are two independent skip tests.
                    ' First, the item declares a custom type that lacks any of the selected type's
                    ' bits. Second, the item declares a combination that shares no bit with the
                    ' selected one. Items with None in both fields are always kept.
                    If item.CustomType <> CustomTypes.None AndAlso _
                        customType <> (item.CustomType And customType) OrElse _
                        item.CustomCombination <> CustomCombinations.None AndAlso _
                        (custom And item.CustomCombination) = CustomCombinations.None Then
                        Continue For
                    End If

                    allList.Add(item)

                Next

                oIndoorCapacityList = allList

            ElseIf nModelType = 26 Then

                '-- DIO室内機の組合せはシステムに設定された室内機能力のうち、
                '-- 対象DIO機に接続可能(DioDictionary内に含まれる能力No)なものを表示する。

                Dim listDio As New List(Of IndoorCapacity)

                ' If DioDictionary was never set, ContainsKey throws, and the catch shows the
                ' error. Callers must supply it before model 26 can be chosen.
                For Each indoorCapacity As IndoorCapacity In oIndoorCapacityList

                    If Not DioDictionary.ContainsKey(indoorCapacity.No) Then
                        Continue For
                    End If

                    '-- 名称上書き
                    indoorCapacity.Name = Me.DioDictionary(indoorCapacity.No).Name
                    listDio.Add(indoorCapacity)
                Next

                oIndoorCapacityList = listDio
            End If

            ' Only non-DIO lists are sorted by series number. DIO rows keep the order the
            ' equipment collection returned.
            If nModelType <> 26 Then

                Dim comp As New CompareIndoorSeriesNo

                oIndoorCapacityList.Sort(comp)
            End If


            ' Setting MaxRows to 0 first drops every old row, so no stale cells survive when the
            ' new list is shorter.
            Me.shtIndoor.MaxRows = 0

            Me.shtIndoor.MaxRows = oIndoorCapacityList.Count

            For i As Integer = 0 To oIndoorCapacityList.Count - 1

                Dim item As IndoorCapacity = oIndoorCapacityList(i)
                Me.shtIndoor(0, i).Value = item
                ' The item is stored in Tag as well as Value, because Execute reads the selection
                ' back from the active cell's Tag.
                Me.shtIndoor(0, i).Tag = item

            Next

            If nModelType = 26 Then

                For i As Integer = 0 To Me.shtIndoor.MaxRows - 1

                    Dim item As IndoorCapacity = DirectCast(Me.shtIndoor(0, i).Tag, IndoorCapacity)
                    ' A DIO row is disabled when its dictionary entry's OutdoorNo converts to
                    ' True, for example any non-zero number. Execute refuses disabled rows.
                    Me.shtIndoor.Rows(i).Enabled = Not Convert.ToBoolean(Me.DioDictionary(item.No).OutdoorNo)
                Next

            End If

            ' Moves the cursor and scroll position to the first row so the new list starts
            ' visible. An empty list leaves the position unchanged.
            If Me.shtIndoor.MaxRows > 0 Then
                Me.shtIndoor.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(0, 0)
                Me.shtIndoor.TopLeft = Me.shtIndoor.ActivePosition
            End If

            Me.shtIndoor.AutofitRowHeightFix()
        Catch ex As System.Exception
            Me.ShowException(ex)
        Finally
            Me.shtIndoor.EndOperation()
        End Try

    End Sub

    ''' <summary>シート ダブルクリックイベント</summary>
    ''' <param name="sender">シートを表す <see cref="System.Object"></see> です。</param>
    ''' <param name="e"><see cref="GrapeCity.Win.ElTabelleSheet.ClickEventArgs"></see></param>
    Private Sub shtIndoor_CellDoubleClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs) Handles shtIndoor.CellDoubleClick
        ' A double-click follows exactly the same validation path as pressing OK.
        Me.btnOK.PerformClick()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Execute()
        Catch ex As System.Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The properties are left untouched, so the caller still sees its original preset values.
        Me.Close()
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        Dim defaultManager As New SystemModelDefaultManager

        Dim systemDefault As SystemModelDefault = defaultManager.GetSystemModelDefault(Me.SystemType, Me.SystemModelNo, True)

        ' This runs before any CheckedChanged handler is attached. The default sub-option is
        ' therefore checked without raising events.
        Me.InitializeSelectUnitType(systemDefault)

        ' SPE_SDI is the default custom type. Only a PACK preset whose capacity has custom type
        ' SME_DI switches it.
        Me.SPE_SDIRadioButton.Checked = True

        Dim bFlag As Boolean

        '-- ユニット種別チェック状態の設定
        Select Case Me.UnitType
            Case UnitTypes.SMMS_i
                Me.SMMSiRadioButton.Checked = True
            Case UnitTypes.SMMS
                Me.SMMSRadioButton.Checked = True
            Case UnitTypes.SHRM
                Me.SHRMRadioButton.Checked = True
            Case 128
                Me.UpdateRadioButton.Checked = True
            Case UnitTypes.MINI_SMMS
                Me.MiniRadioButton.Checked = True
            Case 512
                Me.SHRMiRadioButton.Checked = True
            Case 1024
                Me.SMMSeRadioButton.Checked = True
            Case 2048
                Me.SHRMeRadioButton.Checked = True
            Case UnitTypes.PACK
                ' For a PACK preset, bFlag records whether the model is 19. The unit loop then
                ' checks the Tag-2 button only in that case.
                bFlag = Me.ModelType = 19
                Dim indoorCapacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(CInt(Me.ModelType), Me.CapacityNo)

                If indoorCapacity Is Nothing Then
                    Exit Select
                End If

                Select Case indoorCapacity.CustomType
                    Case CustomTypes.SME_DI
                        Me.SME_DIRadioButton.Checked = True
                End Select
        End Select

        Dim nXList As New List(Of Integer)

        For Each objControl As Control In Me.MultiLayoutPanel.Controls

            If Not TypeOf objControl Is RadioButton Then
                Continue For
            End If

            Dim radio As RadioButton = DirectCast(objControl, RadioButton)

            ' Multi sub-buttons for unit types the system cannot connect are hidden. Only visible
            ' ones get the handler and contribute a column position.
            radio.Visible = systemDefault.ConnectableIndoorUnit.Contains(DirectCast(radio.Tag, UnitTypes))

            If radio.Visible Then

                AddHandler radio.CheckedChanged, AddressOf Me.MultiPanelControl_Changed

                nXList.Add(radio.Left)

            End If
        Next

        For Each objControl As Control In Me.CustomPanel.Controls

            If Not TypeOf objControl Is RadioButton Then
                Continue For
            End If

            Dim radio As RadioButton = DirectCast(objControl, RadioButton)

            AddHandler radio.CheckedChanged, AddressOf Me.CustomPanelControl_Changed

            ' Custom sub-buttons are aligned to the visible multi buttons' columns by TabIndex.
            ' For example, TabIndex 1 takes the Left of the second visible multi button. Indices
            ' beyond the list keep their designer position.
            If nXList.Count > radio.TabIndex Then
                radio.Left = nXList(radio.TabIndex)
            End If
        Next

        AddHandler Me.CustomComboBox.SelectedIndexChanged, AddressOf Me.CustomPanelControl_Changed

        ' Places the combo after SME_DI with the same gap that separates SPE_SDI from SME_DI. For
        ' example, SPE_SDI.Right 100, SME_DI.Left 120 and SME_DI.Right 200 give Left 220.
        Me.CustomComboBox.Left = Me.SME_DIRadioButton.Right + Me.SME_DIRadioButton.Left - Me.SPE_SDIRadioButton.Right

        Dim bChecked As Boolean = False

        '-- ユニットタイプ選択情報を初期化
        For Each ctlUnit As Control In Me.pnlUnit.Controls

            If Not TypeOf ctlUnit Is RadioButton Then
                Continue For
            End If

            Dim radio As RadioButton = DirectCast(ctlUnit, RadioButton)
            Select Case Convert.ToInt32(radio.Tag)
                Case 0
                    Me.MultiLayoutPanel.Enabled = radio.Checked
                Case 1
                    Me.CustomPanel.Enabled = radio.Checked
            End Select

            Dim nUnitType As Integer = Me.GetUnitType(radio)

            ' The handler is attached before this button may be checked. Each check below
            ' therefore runs rdoUnit_CheckedChanged and updates which model buttons are enabled.
            AddHandler radio.CheckedChanged, AddressOf Me.rdoUnit_CheckedChanged

            ' A preset unit type checks its matching button. PACK checks the Tag-2 button only
            ' when the preset model is 19.
            If Me.UnitType <> 0 OrElse Not radio.Visible Then
                If Me.UnitType = UnitTypes.PACK AndAlso Convert.ToInt32(radio.Tag) = 2 Then
                    If bFlag Then
                        radio.Checked = True
                        bChecked = True
                    End If
                ElseIf nUnitType = CInt(Me.UnitType) Then
                    radio.Checked = True
                    bChecked = True
                End If
            End If

            ' When no earlier button was chosen, the current one is checked as a fallback. The
            ' first processed button is therefore checked, and a later match moves the check
            ' within the radio group.
            If Not bChecked Then
                radio.Checked = True
                bChecked = True
            End If

            If nUnitType = UnitTypes.IDUMCRC1 Then
                radio.Visible = systemDefault.ConnectableIndoorUnit.Contains(UnitTypes.IDUMCRC1)
            End If

            ' If the checked button turns out hidden, the flag is reset so the next button takes
            ' the check instead.
            If Not radio.Visible AndAlso radio.Checked Then
                bChecked = False
            End If
        Next

        '-- 形名選択情報初期化
        For Each ctlIndoor As Control In Me.pnlIndoorUnit.Controls

            If Not TypeOf ctlIndoor Is RadioButton Then
                Continue For
            End If
            Dim radioIndoor As RadioButton = DirectCast(ctlIndoor, RadioButton)

            ' Attached before checking, so checking the preset model fills the sheet immediately.
            ' FindText can then locate the preset capacity by name.
            AddHandler radioIndoor.CheckedChanged, AddressOf Me.rdoIndoor_CheckedChanged

            Dim nModelType As Integer = Integer.Parse(radioIndoor.Tag.ToString)

            Dim indoorModel As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(nModelType)

            If Not indoorModel Is Nothing Then
                Me.ModelToolTip.SetToolTip(radioIndoor, indoorModel.Name)
            End If

            If Me.ModelType <> 0 Then
                If nModelType = Me.ModelType Then
                    radioIndoor.Checked = True

                    Dim indoorCapacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(CInt(Me.ModelType), Me.CapacityNo)

                    If Not indoorCapacity Is Nothing AndAlso Not Me.shtIndoor.FindText(indoorCapacity.Name).IsEmpty Then
                        Me.shtIndoor.ActivePosition = Me.shtIndoor.FindText(indoorCapacity.Name)
                        Me.shtIndoor.TopLeft = Me.shtIndoor.ActivePosition
                    End If
                End If
            Else
                ' Without a preset model, the first model button is used. Checking it again on
                ' later iterations raises no event because its state does not change.
                Me.rdoIndoor01.Checked = True
            End If

            If Not systemDefault Is Nothing Then
                radioIndoor.Visible = systemDefault.ConnectableIndoorModel.Contains(CType(nModelType, ModelTypes))
            End If
        Next

    End Sub

    ''' <summary>システムデフォルト情報に基づくユニットタイプの初期化</summary>
    ''' <param name="systemDefault">システムデフォルト情報</param>
    Private Sub InitializeSelectUnitType(ByVal systemDefault As SystemModelDefault)
        ' Checks the first enabled multi sub-button whose unit type the system can connect. If
        ' none qualifies, nothing is checked here.
        For Each objControl As Control In Me.MultiLayoutPanel.Controls

            If Not TypeOf objControl Is RadioButton Then
                Continue For
            End If

            Dim radio As RadioButton = DirectCast(objControl, RadioButton)

            If Not radio.Enabled Then
                Continue For
            End If

            If Not systemDefault.ConnectableIndoorUnit.Contains(DirectCast(radio.Tag, UnitTypes)) Then
                Continue For
            End If

            radio.Checked = True
            Exit For

        Next

    End Sub

    ''' <summary>確定処理</summary>
    Private Sub Execute()

        ' Execute does nothing unless an enabled row is active and its cell holds an
        ' IndoorCapacity. The dialog then stays open.
        Dim nRow As Integer = Me.shtIndoor.ActivePosition.Row

        If nRow < 0 Then
            Exit Sub
        End If

        If Not Me.shtIndoor.Rows(Me.shtIndoor.ActivePosition.Row).Enabled Then
            Exit Sub
        End If

        If Not TypeOf shtIndoor.ActiveCell.Tag Is IndoorCapacity Then
            Exit Sub
        End If

        Dim item As IndoorCapacity = DirectCast(shtIndoor.ActiveCell.Tag, IndoorCapacity)

        Me.CapacityNo = item.No

        ' Stops at the first checked unit button. If none is checked, UnitType keeps its previous
        ' value, and the model loop below behaves the same way.
        For Each objControl As Control In Me.pnlUnit.Controls

            Dim rdoUnit As RadioButton = TryCast(objControl, RadioButton)

            If rdoUnit Is Nothing Then
                Continue For
            End If

            If Not rdoUnit.Checked Then
                Continue For
            End If

            Me.UnitType = CType(Me.GetUnitType(rdoUnit), UnitTypes)

            Exit For
        Next

        For Each objControl As Control In Me.pnlIndoorUnit.Controls

            Dim rdoIndoor As RadioButton = TryCast(objControl, RadioButton)

            If rdoIndoor Is Nothing Then
                Continue For
            End If

            If Not rdoIndoor.Checked Then
                Continue For
            End If

            Dim nModelType As Integer = Integer.Parse(rdoIndoor.Tag.ToString)
            Me.ModelType = CType(nModelType, ModelTypes)

            Exit For
        Next

        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Maps a unit button to a unit type number. Tag 0 resolves through the checked multi
    ''' sub-button's Tag. Tags 1 and 2 both give DI, and Tag 3 gives IDUMCRC1.
    ''' </summary>
    Private Function GetUnitType(ByVal radio As RadioButton) As Integer
        Select Case Convert.ToInt32(radio.Tag)
            Case 0
                For Each objControl As Control In Me.MultiLayoutPanel.Controls

                    If Not TypeOf objControl Is RadioButton Then
                        Continue For
                    End If

                    Dim rdoUnit As RadioButton = DirectCast(objControl, RadioButton)
                    If Not rdoUnit.Checked Then
                        Continue For
                    End If
                    Return CInt(DirectCast(objControl.Tag, UnitTypes))

                Next
            Case 1 : Return UnitTypes.DI
            Case 2 : Return UnitTypes.DI
            Case 3 : Return UnitTypes.IDUMCRC1
        End Select
        ' Reached for an unknown Tag, or for Tag 0 when no multi sub-button is checked.
        Return 0
    End Function

#End Region

End Class
