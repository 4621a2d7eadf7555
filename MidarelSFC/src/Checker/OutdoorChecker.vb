' Validates the outdoor-unit sheet for the WifiControl system type and stops at the first problem
' by throwing Sheets.InadequateInputException. The exception carries a message plus the column and
' row to point at. InputCheck dispatches on the system type, and InputCheckForWifiControl runs the
' sheet helper's own steps and the overall count limit before InputCheckAllOutdoor walks every
' sheet row. Each row's OutdoorSetting is taken from the row Tag, while the duplicate checks
' compare it against every entry in Settings.OutdoorSettings.
Namespace Checker
    ''' <summary>
    ''' 入力チェック（室外機）クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class OutdoorChecker : Inherits AbstractChecker

        ''' <summary>
        ''' 設備プロパティ
        ''' </summary>
        Private _equipment As Midarel.Entity.EquipmentEntity
        ''' <summary>設備</summary>
        Protected ReadOnly Property Equipment() As Midarel.Entity.EquipmentEntity
            Get
                Return _equipment
            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="sheets"></param>
        ''' <param name="settings"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings, ByVal equipment As Midarel.Entity.EquipmentEntity)
            MyBase.New(sheets, settings)
            _equipment = equipment
        End Sub

        ''' <summary>
        ''' 入力チェック
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub InputCheck()
            ' Only WifiControl has checks; any other system type returns without checking
            ' anything.
            Select Case MyBase.Settings.SystemType
                Case SystemTypes.WifiControl
                    InputCheckForWifiControl()
            End Select
        End Sub
        ''' <summary>
        ''' 入力チェック(リモコン)
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InputCheckForWifiControl()
            Dim maxOutdoorCount As Integer
            'シート表示
            Dim outdoorSheets As New Sheets.OutdoorSheets(MyBase.Sheets, MyBase.Settings)
            ' Both sheet-helper steps run before the count comparison, so their own errors surface
            ' first.
            outdoorSheets.NumberingSerialNoMissing()
            outdoorSheets.Check()
            'IF数を取得
            maxOutdoorCount = outdoorSheets(0)
            '登録機器数がIF数を超えていたらエラー
            If MyBase.Settings.OutdoorSettings.Count > maxOutdoorCount Then
                ' Example: if the value at index 0 of outdoorSheets is 4 and five outdoor settings
                ' exist, this throws at column 1, row 0, and no per-row check runs.
                Throw New Sheets.InadequateInputException(Message(288, maxOutdoorCount), MyBase.Sheets, 1, 0)
            End If
            'データチェック
            InputCheckAllOutdoor()
        End Sub
        ''' <summary>
        ''' 入力チェック(リモコン)
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InputCheckAllOutdoor()
            Dim errorMessage As String
            For row As Integer = 0 To MyBase.Sheets.MaxRows - 1
                If TypeOf MyBase.Sheets.Rows(row).Tag Is Midarel.Entity.OutdoorSetting = False Then
                    Continue For
                End If
                Dim outdoor As Midarel.Entity.OutdoorSetting = DirectCast(MyBase.Sheets.Rows(row).Tag, Midarel.Entity.OutdoorSetting)
                'IFアドレスが設定されていない場合
                If outdoor.InterfaceNo = 0 Then
                    ' An interface number of 0 counts as unset, and row + 1 turns the zero-based
                    ' index into the number shown to the user.
                    Throw New Sheets.InadequateInputException(Message(214, MyBase.Sheets.ColumnHeaders(1).Caption, row + 1), MyBase.Sheets, 1, row)
                End If
                'ラインアドレスが設定されていない場合
                If outdoor.LineAddress = 0 Then
                    Throw New Sheets.InadequateInputException(Message(229), MyBase.Sheets, 2, row)
                End If
                '除外文字チェック
                If Utility.StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, outdoor.UnitName, Settings.SystemType) Then
                    ' The text joins the unit-name column caption, the corner header caption and
                    ' the 1-based row, so row index 2 ends in 3.
                    errorMessage = Message(208, String.Format("{0} {1}{2}", MyBase.Sheets.ColumnHeaders(5).Caption, MyBase.Sheets.CornerHeaders(0, 0).Caption, row + 1))
                    Throw New Sheets.InadequateInputException(errorMessage, MyBase.Sheets, 5, row)
                End If
                '選択容量のチェック
                Dim outdoorCapacity As Midarel.Entity.OutdoorCapacity = Me.Equipment.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
                ' Nothing means the equipment data has no capacity for this pair of unit type and
                ' capacity number.
                If outdoorCapacity Is Nothing Then
                    Throw New Sheets.InadequateInputException(Message(284), MyBase.Sheets, 4, row)
                End If
                '接続室内機がない場合
                Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = MyBase.Settings.ZoneSetting.GetConnectedIndoorList(outdoor, False)
                If indoorList.Count = 0 Then
                    Throw New Sheets.InadequateInputException(Message(293), MyBase.Sheets, 2, row)
                End If
                ' Starts True and is cleared by any parent among the connected indoor units, so it
                ' is still True only when none of them is a parent.
                Dim containsIndoorParent As Boolean = True
                For Each indoor As Midarel.Entity.IndoorSetting In indoorList
                    '多連装 : 多連装の室内機が割り当てられていない場合
                    If outdoor.IsMulti AndAlso indoor.IsMulti = False Then
                        ' For a multi outdoor unit every connected indoor unit must also be multi,
                        ' and a single non-multi unit is enough to fail.
                        Throw New Sheets.InadequateInputException(Message(297), MyBase.Sheets, 2, row)
                    End If
                    '親機が含まれていない場合
                    If indoor.IsParent Then
                        containsIndoorParent = False
                    End If
                Next
                If containsIndoorParent Then
                    Throw New Sheets.InadequateInputException(Message(244), MyBase.Sheets, 2, row)
                End If
                ' Each outdoor setting is compared with all the others, so a duplicate pair is
                ' reported at whichever of its two rows is reached first.
                For Each otherOutdoor As Midarel.Entity.OutdoorSetting In MyBase.Settings.OutdoorSettings
                    '同一レコードはチェックの必要なし
                    If otherOutdoor Is outdoor Then
                        Continue For
                    End If
                    'ラインアドレスが重複している場合
                    If otherOutdoor.Server = outdoor.Server AndAlso _
                       otherOutdoor.InterfaceNo = outdoor.InterfaceNo AndAlso _
                       otherOutdoor.LineAddress = outdoor.LineAddress Then
                        Throw New Sheets.InadequateInputException(Message(234), MyBase.Sheets, 1, row)
                    End If
                    '局番号／器番号が重複している場合
                    If otherOutdoor.LocalSerialNo = outdoor.LocalSerialNo Then
                        ' Unlike the line-address rule, LocalSerialNo must be unique across all
                        ' outdoor settings, whatever their server or interface.
                        Throw New Sheets.InadequateInputException(Message(292), MyBase.Sheets, 9, row)
                    End If
                Next
            Next
        End Sub

    End Class
End Namespace
