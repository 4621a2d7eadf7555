Namespace Checker
    ''' <summary>
    ''' 入力チェック（室内機）クラス
    ''' </summary>
    ''' <remarks>The cells it names are the indoor sheet's columns (IndoorSettingColumns).</remarks>
    Public Class IndoorChecker : Inherits AbstractChecker

        Private ReadOnly _equipment As Midarel.Entity.EquipmentEntity

        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings, ByVal equipment As Midarel.Entity.EquipmentEntity)
            MyBase.New(sheets, settings)
            _equipment = equipment
        End Sub

        ''' <summary>設備</summary>
        Protected ReadOnly Property Equipment() As Midarel.Entity.EquipmentEntity
            Get
                Return _equipment
            End Get
        End Property

        ''' <summary>
        ''' 入力チェック
        ''' </summary>
        Public Overrides Sub InputCheck()
            ' Like the other checkers, only the WifiControl system type is checked here.
            Select Case MyBase.Settings.SystemType
                ' Any other system type has no case here, so InputCheck returns without checking
                ' anything.
                Case SystemTypes.WifiControl
                    InputCheckAllIndoor()
            End Select
        End Sub

        ''' <summary>
        ''' 入力チェック(室内機全件)
        ''' </summary>
        Private Sub InputCheckAllIndoor()
            ' Rows are checked from top to bottom, and within a row the rules run in order. The
            ' first failure throws, so only one error is ever reported.
            For row As Integer = 0 To MyBase.Sheets.MaxRows - 1
                ' Only rows whose Tag holds an IndoorSetting are validated. All other rows are
                ' skipped.
                If TypeOf MyBase.Sheets.Rows(row).Tag Is Midarel.Entity.IndoorSetting = False Then
                    Continue For
                End If
                Dim indoor As Midarel.Entity.IndoorSetting = DirectCast(MyBase.Sheets.Rows(row).Tag, Midarel.Entity.IndoorSetting)
                '名称が設定されていない場合
                If String.IsNullOrEmpty(indoor.UnitName) Then
                    ' Message 214 gets the column caption and a 1-based row number, so row index 4
                    ' is reported as row 5. The exception still receives the 0-based row and the
                    ' column, which identify the cell.
                    Throw New Sheets.InadequateInputException(Message(214, MyBase.Sheets.ColumnHeaders(IndoorSettingColumns.UnitName).Caption, row + 1), MyBase.Sheets, IndoorSettingColumns.UnitName, row)
                End If
                '除外文字チェック
                If Utility.StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, indoor.UnitName, Settings.SystemType) Then
                    ' The caption, the corner header caption and the 1-based row are joined into
                    ' one argument for message 208. Row index 4 gives "<caption> <corner>5".
                    Dim errorMessage As String = Message(208, String.Format("{0} {1}{2}", MyBase.Sheets.ColumnHeaders(IndoorSettingColumns.UnitName).Caption, MyBase.Sheets.CornerHeaders(0, 0).Caption, row + 1))
                    Throw New Sheets.InadequateInputException(errorMessage, MyBase.Sheets, IndoorSettingColumns.UnitName, row)
                End If
                'IFアドレスが設定されていない場合
                If indoor.InterfaceNo = 0 Then
                    ' An InterfaceNo of 0 counts as not set.
                    Throw New Sheets.InadequateInputException(Message(214, MyBase.Sheets.ColumnHeaders(IndoorSettingColumns.InterfaceNo).Caption, row + 1), MyBase.Sheets, IndoorSettingColumns.InterfaceNo, row)
                End If
                '選択容量のチェック
                If Me.Equipment.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo) Is Nothing Then
                    ' The check fails when the equipment returns no capacity for this model type
                    ' and capacity number. The error is attached to the ModelName column.
                    Throw New Sheets.InadequateInputException(Message(284), MyBase.Sheets, IndoorSettingColumns.ModelName, row)
                End If
                '子機の親機が存在しない場合
                If indoor.IsMulti AndAlso Not indoor.IsParent AndAlso
                   MyBase.Settings.ZoneSetting.GetIndoorSetting(indoor.ParentID) Is Nothing Then
                    ' Only a multi-unit child whose ParentID is not found in the zone settings
                    ' fails here. Because of AndAlso, parents and non-multi units never reach the
                    ' lookup.
                    Throw New Sheets.InadequateInputException(Message(244), MyBase.Sheets, IndoorSettingColumns.ParentID, row)
                End If
            Next
        End Sub

    End Class
End Namespace
