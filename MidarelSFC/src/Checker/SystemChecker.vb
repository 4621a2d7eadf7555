' Validates the system sheet for the WifiControl system type in three steps: the sheet helper's
' own check, the building name against the excluded characters, then the declared indoor unit
' count against the indoor units in the zone setting. The first failing step throws
' Sheets.InadequateInputException.
Option Explicit On
Option Strict On

Namespace Checker
    ''' <summary>
    ''' 入力チェック（システム）クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SystemChecker : Inherits AbstractChecker

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="sheets"></param>
        ''' <param name="settings"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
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
            'シート表示
            Dim systemSheets As New Sheets.SystemSheets(MyBase.Sheets, MyBase.Settings)
            ' The helper's check runs first, so its errors take priority over the ones below.
            systemSheets.Check()
            '除外文字チェック
            If Utility.StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, MyBase.Settings.SystemSetting.BuildingName, Settings.SystemType) Then
                ' The building-name error is shown at column 0, row 0, using the first row
                ' header's caption.
                Throw New Sheets.InadequateInputException(Message(208, MyBase.Sheets.RowHeaders(0).Caption), MyBase.Sheets, 0, 0)
            End If
            'システム設定で追加された台数と、ゾーン設定で設定した台数が異なる場合
            InputCheckIndoorCount()

        End Sub
        ''' <summary>
        ''' 入力チェック(指定した室内機台数)
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InputCheckIndoorCount()
            Dim indoorCount As Integer = MyBase.Settings.ZoneSetting.GetIndoorList().Count
            Dim msgNumber As Integer? = Nothing
            ' Example: 8 declared with 10 in the zone setting selects message 220, and 12 declared
            ' selects 221; equal counts leave it Nothing and pass.
            If MyBase.Settings.SystemSetting.IndoorUnitCount < indoorCount Then
                msgNumber = 220
            ElseIf MyBase.Settings.SystemSetting.IndoorUnitCount > indoorCount Then
                msgNumber = 221
            End If
            If msgNumber Is Nothing = False Then
                ' Both mismatch cases point at column 0, row 6.
                Throw New Sheets.InadequateInputException(Me.Message(CInt(msgNumber)), MyBase.Sheets, 0, 6)
            End If
        End Sub

    End Class
End Namespace
