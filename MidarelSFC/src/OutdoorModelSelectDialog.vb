' Lets the user pick an outdoor unit type with radio buttons and then a capacity from the
' shtOutdoor sheet. Initialize loads the system model default and, when other types are
' connectable, moves the buttons into three rows. It tags the Etc button with the connectable
' types that have no button of their own, then wires CheckedChanged and checks a starting button.
' Checking a button clears the others and refills the sheet with sorted capacities for that
' button's tagged type. OK or a double-click copies the active cell's capacity into
' SelectedUnitType and SelectedCapacityNo and closes with DialogResult OK.
Imports Midarel.Entity

Public Class OutdoorModelSelectDialog
    Inherits Midarel.SFC.BaseWindow

#Region "Property"
    <System.ComponentModel.Browsable(False)> _
    Public Property SystemType As SystemTypes
    <System.ComponentModel.Browsable(False)> _
    Public Property SystemModelNo As Integer
    <System.ComponentModel.Browsable(False)> _
    Public Property CountryType As CountryTypes
    ''' <summary>
    ''' Nothing is the enum's zero value, which Initialize reads as "no preselected type"; on OK it
    ''' is overwritten with the chosen capacity's type.
    ''' </summary>
    Public Property SelectedUnitType As UnitTypes = Nothing
    ''' <summary>
    ''' Read together with SelectedUnitType on entry to place the sheet on an earlier choice, and
    ''' replaced on OK.
    ''' </summary>
    Public Property SelectedCapacityNo As Integer
#End Region


#Region "Control Events"

    ''' <summary>
    ''' UnitRadioButtonのCheckedChangedイベントは。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UnitRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'Requires  : None
        'Returns   : None
        'Modifies  : None
        'Effects   : None
        'Exceptions: EXC　invalid state

        'チェックされたUnitRadioButtonか？
        Dim radio As RadioButton = DirectCast(sender, RadioButton)

        ' Unchecking a button also raises CheckedChanged, so only the newly checked button reloads
        ' the sheet.
        If radio.Checked = False Then
            Return
        End If

        ' The Finally block pairs this with EndOperation, including the early Return on an empty
        ' list and any exception.
        shtOutdoor.BeginOperation()

        Try

            'チェックされたUnitRadioButton以外のチェックを外す
            ClearRadioButtonCheck(radio)

            '室外機容量を取得する。
            Dim lstOutdoorCapacity As List(Of Midarel.Entity.OutdoorCapacity) = Parameter.GetOutdoorCapacites(DirectCast(radio.Tag, UnitTypes))

            '行数を最新の行数に変更する。
            shtOutdoor.MaxRows = lstOutdoorCapacity.Count
            ' With no capacities the sheet is left at zero rows and no active position is set, so
            ' Execute later finds no selectable cell.
            If shtOutdoor.MaxRows = 0 Then Return

            '並び順を指定する。
            Dim compare As New Entity.CompareOutdoorSeriesNo

            lstOutdoorCapacity.Sort(compare)

            Dim index As Integer
            For index = 0 To lstOutdoorCapacity.Count - 1
                ' Value shows the capacity object in the cell, while Tag keeps the same object for
                ' Execute to read back.
                shtOutdoor.Item(0, index).Value = lstOutdoorCapacity(index)
                shtOutdoor.Item(0, index).Tag = lstOutdoorCapacity(index)
            Next index

            ' Always true here, because an empty list has already returned.
            If (shtOutdoor.MaxRows > 0) Then
                shtOutdoor.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(0, 0)
                shtOutdoor.TopLeft = shtOutdoor.ActivePosition
            End If

            shtOutdoor.AutofitRowHeightFix()

        Catch ex As Exception

            ShowException(ex)

        Finally
            shtOutdoor.EndOperation()
        End Try

    End Sub

    ''' <summary>
    ''' shtOutdoorのCellDoubleClickイベントは。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub shtOutdoor_CellDoubleClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelleSheet.ClickEventArgs) Handles shtOutdoor.CellDoubleClick
        'Requires  : None
        'Returns   : None
        'Modifies  : None
        'Effects   : None
        'Exceptions: None
        btnOK.PerformClick()

    End Sub

    ''' <summary>
    ''' btnOKのClickイベントは。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Requires  : None
        'Returns   : None
        'Modifies  : None
        'Effects   : None
        'Exceptions: None
        Try
            Execute()

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' btnCancelのClickイベントは。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'Requires  : None
        'Returns   : None
        'Modifies  : None
        'Effects   : None
        'Exceptions: None
        Me.Close()
    End Sub

#End Region

#Region "Initialize"
    ''' <summary>
    ''' Initialize members.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Initialize()
        'Requires  : None
        'Returns   : None
        'Modifies  : None
        'Effects   : None
        'Exceptions: None
        MyBase.Initialize()
        Dim systemManager As New Manager.SystemModelDefaultManager
        ' Everything below depends on this object's connectable-unit list, so it is fetched before
        ' any layout or button work.
        Dim sysDef As SFC.Entity.SystemModelDefault = systemManager.GetSystemModelDefault(SystemType, SystemModelNo, True)

        '他機種へ接続可能な室外機のロケーションを修正する。
        InitializeLayout(sysDef)
        '他機種ボタンのタグを設定する。
        InitializeEtcButton(sysDef)
        'いずれかのボタンをチェック済みかどうかのフラグ。
        Dim selectFlg As Boolean = False

        '対象の室外機ボタンにイベントデリゲートを割り当てる。
        For Each ctl As Control In TargetPanelControls()
            If Not TypeOf ctl Is RadioButton Then
                Continue For
            End If

            Dim rdo As RadioButton = DirectCast(ctl, RadioButton)

            ' The handler is attached before Checked is set below, so checking a button here fills
            ' the sheet before FindText looks up the capacity name.
            AddHandler rdo.CheckedChanged, AddressOf UnitRadioButton_CheckedChanged

            ' Check the radio button is selected.
            Dim checkUnitType As UnitTypes = DirectCast(rdo.Tag, UnitTypes)
            ' Matches when the button's tag contains every bit of SelectedUnitType; e.g. tag 18
            ' with selected 16 gives 18 And 16 = 16, a match.
            If SelectedUnitType <> Nothing AndAlso _
                    ((checkUnitType And SelectedUnitType) = SelectedUnitType) Then
                rdo.Checked = True
                selectFlg = True
                ' Select the capacity.
                Dim capacity As Midarel.Entity.OutdoorCapacity = _
                    Parameter.EquipmentEntity.GetOutdoorCapacity(SelectedUnitType, SelectedCapacityNo)

                If capacity IsNot Nothing Then
                    ' FindText searches the rows just loaded by the CheckedChanged handler for the
                    ' stored capacity's name.
                    shtOutdoor.ActivePosition = shtOutdoor.FindText(capacity.Name)
                    shtOutdoor.TopLeft = shtOutdoor.ActivePosition
                End If

            End If

            '前にボタンがチェックされていないなら最初のものをチェックする
            If selectFlg = False Then
                rdo.Checked = True
                selectFlg = True
            End If

            '非表示のボタンがチェックされていた場合、次のボタンをチェックさせる
            rdo.Visible = sysDef.HasConnectableOutdoorFlags(checkUnitType)
            ' A hidden button must not stay the chosen one, so the flag is reset and the next
            ' button in the loop gets checked instead.
            If rdo.Visible = False AndAlso rdo.Checked Then
                selectFlg = False
            End If
        Next

    End Sub
#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' OKプロセス。室外機を設定する。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Execute()
        'Requires  : None
        'Returns   : None
        'Modifies  : None
        'Effects   : None
        'Exceptions: EXC

        If shtOutdoor.ActivePosition.Row < 0 Then
            Return
        End If

        If Not TypeOf shtOutdoor.ActiveCell.Tag Is Midarel.Entity.OutdoorCapacity Then
            Return
        End If

        Dim outCapa As Midarel.Entity.OutdoorCapacity = DirectCast(shtOutdoor.ActiveCell.Tag, Midarel.Entity.OutdoorCapacity)

        Me.SelectedCapacityNo = outCapa.No
        Me.SelectedUnitType = outCapa.UnitType

        'ダイアログを閉じる。
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' 他機種と接続できる場合、他機種接続できる室外機があればそこへ移動する。
    ''' </summary>
    ''' <param name="systemDefault"></param>
    ''' <remarks></remarks>
    Private Sub InitializeLayout(ByVal systemDefault As Entity.SystemModelDefault)
        '他機種に接続不可ならなにもしない。
        If systemDefault.ConnectableOutdoorUnit.Contains(UnitTypes.UNIT1024_SMMS_e) = False _
            AndAlso systemDefault.ConnectableOutdoorUnit.Contains(UnitTypes.UNIT2048_SHRM_e) = False Then

            Return
        End If

        ' TargetPanelControls returns a list built before the loop, so moving buttons to other
        ' panels below does not change what is iterated.
        For Each ctrl As Control In TargetPanelControls()
            If TypeOf ctrl IsNot RadioButton Then
                Continue For
            End If

            Dim radio As RadioButton = TryCast(ctrl, RadioButton)

            Dim ct As UnitTypes = DirectCast(radio.Tag, UnitTypes)
            Select Case ct
                Case UnitTypes.Unit02_SMMS, UnitTypes.Unit16_SMMS_i
                    TopOutdoorUnitFlowLayoutPanel.Controls.Add(radio)
                Case UnitTypes.Unit04_SHRM, UnitTypes.UNIT512_SHRM_i
                    MiddleOutdoorUnitFlowLayoutPanel.Controls.Add(radio)
                Case UnitTypes.Unit01_MiniSMMS, UnitTypes.None_UNIT0
                    LowOutdoorUnitFlowLayoutPanel.Controls.Add(radio)
            End Select
        Next

        '一段ボタンの設定をする
        pnlOutdoorUnit.Visible = False

        OutdoorUnitTableLayoutPanel.Visible = True

        ' E.g. a table 120 high replacing a panel 60 high gives 60, so the form grows by 60 and
        ' the sheet and buttons shift down 60.
        Dim heightOffset As Integer = OutdoorUnitTableLayoutPanel.Height - pnlOutdoorUnit.Height
        '高さを調整する。
        Me.Height += heightOffset
        shtOutdoor.Top += heightOffset
        ButtonPanel.Top += heightOffset

    End Sub

    ''' <summary>
    ''' 他機種ボタンのタグを設定する。
    ''' </summary>
    ''' <param name="systemDefault"></param>
    ''' <remarks></remarks>
    Private Sub InitializeEtcButton(ByVal systemDefault As Entity.SystemModelDefault)
        ' ORs every connectable type into one flag mask.
        Dim enableType As UnitTypes = UnitTypes.None_UNIT0
        For Each ut As UnitTypes In systemDefault.ConnectableOutdoorUnit
            enableType = enableType Or ut
        Next

        '選択可能な室外機かどうか判定する。
        For Each ct As Control In TargetPanelControls()
            If TypeOf ct IsNot RadioButton Then
                Continue For
            End If

            Dim radio As RadioButton = TryCast(ct, RadioButton)

            Dim ut As UnitTypes = DirectCast(radio.Tag, UnitTypes)

            ' Same as enableType And Not ut, clearing this button's bits; e.g. mask 14 and button
            ' 6 leave 8.
            enableType = enableType Xor (enableType And ut)
        Next

        'ボタンのない接続可能な室外機種別を他機種ボタンのタグにする
        EtcRadioButton.Tag = enableType

    End Sub
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' 表示中のパネルに含まれるコントロールを取得する。
    ''' </summary>
    ''' <returns>対象のコントロール</returns>
    ''' <remarks></remarks>
    Private Function TargetPanelControls() As IEnumerable(Of Control)

        Dim targetControl As New List(Of Control)
        Dim getControlsHelper =
            Sub(panel As Panel)
                For Each ctrl As Control In panel.Controls
                    targetControl.Add(ctrl)
                Next
            End Sub

        ' The choice follows whichever layout InitializeLayout left visible, so the same buttons
        ' are found before and after it rearranges them.
        If pnlOutdoorUnit.Visible Then
            getControlsHelper(pnlOutdoorUnit)
        Else
            getControlsHelper(TopOutdoorUnitFlowLayoutPanel)
            getControlsHelper(MiddleOutdoorUnitFlowLayoutPanel)
            getControlsHelper(LowOutdoorUnitFlowLayoutPanel)
        End If

        Return targetControl
    End Function

    ''' <summary>
    ''' Senderにされたラジオボタン以外のチェックを外す。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub ClearRadioButtonCheck(ByVal sender As Control)

        For Each ct As Control In TargetPanelControls()
            If TypeOf ct IsNot RadioButton Then
                Continue For
            End If

            ' The sender keeps its check; every other radio button is cleared.
            If ct.Equals(sender) Then
                Continue For
            End If

            Dim radio As RadioButton = DirectCast(ct, RadioButton)
            radio.Checked = False
        Next
    End Sub
#End Region
End Class
