' Validates the zone names of one category for the WifiControl system type, and through that path
' only the floor names are checked. Before each error is thrown, the supplied combo box is
' switched to the category being checked, using the ZoneNameItems value as its item index, so the
' sheet on screen is the one holding the bad entry. Each entry must have a name and contain no
' excluded character. It must also have a tenant number when the category is Tenant, and carry a
' No that no other entry shares.
Namespace Checker
    ''' <summary>
    ''' 入力チェック（室内機ゾーン名称）クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ZoneNameChecker : Inherits AbstractChecker

        ''' <summary>
        ''' ゾーン名プロパティ
        ''' </summary>
        Private _zoneNameComboBox As System.Windows.Forms.ComboBox
        ''' <summary>ゾーン名コンボボックス</summary>
        Protected ReadOnly Property ZoneNameComboBox() As System.Windows.Forms.ComboBox
            Get
                Return _zoneNameComboBox
            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="sheets"></param>
        ''' <param name="settings"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings, ByVal zoneNameComboBox As System.Windows.Forms.ComboBox)
            MyBase.New(sheets, settings)
            ' Kept so the checks can change the selected category and read its text for messages.
            _zoneNameComboBox = zoneNameComboBox
        End Sub

        ''' <summary>
        ''' 入力チェック
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub InputCheck()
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
            InputCheckZoneNameSetting(Settings.ZoneNameSetting.FloorNames, ZoneNameItems.Floor)
        End Sub
        ''' <summary>
        ''' 入力チェック(ゾーン名称)
        ''' </summary>
        ''' <param name="zoneNames"></param>
        ''' <param name="zoneType"></param>
        ''' <remarks></remarks>
        Private Sub InputCheckZoneNameSetting(ByVal zoneNames As Midarel.Entity.ZoneNameCollection, ByVal zoneType As ZoneNameItems)
            Dim errorMessage As String
            ' Entries are checked in collection order, index i is also the sheet row, and i + 1 is
            ' the number shown to the user.
            For i As Integer = 0 To zoneNames.Count - 1
                Dim zoneName As Midarel.Entity.ZoneNameEntity = zoneNames(i)
                If String.IsNullOrEmpty(zoneName.Name) Then
                    ' CInt(zoneType) must match the order of the combo box items, or the wrong
                    ' category would be shown.
                    Me.ZoneNameComboBox.SelectedIndex = CInt(zoneType)
                    Throw New Sheets.InadequateInputException(Message(214, MyBase.Sheets.ColumnHeaders(1).Caption, i + 1), MyBase.Sheets, 1, i)
                End If
                '除外文字チェック
                If Utility.StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, zoneName.Name, Settings.SystemType) Then
                    ' SelectedIndex is set before the message is built because the message reads
                    ' ZoneNameComboBox.Text, which then names this category; for the third entry
                    ' the message holds that text, the corner header caption and 3.
                    Me.ZoneNameComboBox.SelectedIndex = CInt(zoneType)
                    '2012/03/01 修正 Start
                    errorMessage = Message(208, String.Format("{0} {1}{2}", Me.ZoneNameComboBox.Text, MyBase.Sheets.CornerHeaders(0, 0).Caption, i + 1))
                    '2012/03/01 修正 End
                    Throw New Sheets.InadequateInputException(errorMessage, MyBase.Sheets, 1, i)
                End If
                '入力チェック（テナントNo.がフロア名称以外の場合）
                If zoneType = ZoneNameItems.Tenant AndAlso zoneName.MonthlyReportTenantNo = 0 Then
                    '2012/02/22 P2 修正 Start
                    Me.ZoneNameComboBox.SelectedIndex = CInt(zoneType)
                    '2012/02/22 P2 修正 End
                    Throw New Sheets.InadequateInputException(Message(295), MyBase.Sheets, 3, i)
                End If
                '入力チェック（ゾーン名称No.が重複している場合）
                For Each otherZoneName As Midarel.Entity.ZoneNameEntity In zoneNames
                    '同一レコードの場合チェックの必要なし
                    If otherZoneName Is zoneName Then
                        ' Reference comparison skips only the entry itself, so any other entry
                        ' with the same No fails, reported at column 0 of the first entry of the
                        ' pair.
                        Continue For
                    End If
                    '名称Noが重複している場合
                    If zoneName.No = otherZoneName.No Then
                        '2012/02/22 P2 修正 Start
                        Me.ZoneNameComboBox.SelectedIndex = CInt(zoneType)
                        '2012/02/22 P2 修正 End
                        Throw New Sheets.InadequateInputException(Message(296), MyBase.Sheets, 0, i)
                    End If
                Next
            Next i
        End Sub

    End Class
End Namespace
