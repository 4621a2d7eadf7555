' Fills a fixed priority sheet from Settings.ControlCommunicationSetting.Priorites, using each
' entry's Objects value directly as its row index. Edited priorities are written back to the
' entity kept in the row's Tag. SetValue never changes the row count, so the rows for every
' Objects value must already exist.
Imports Midarel.SFC.Entity
Imports GrapeCity.Win.ElTabelleSheet.Editors

Namespace Sheets

    ''' <summary>
    ''' 優先度の確認シートクラス。
    ''' </summary>
    Public Class ControlPrioritySheets
        Inherits AbstractSheets

        ''' <summary>
        ''' 優先度の確認シートを管理する<see cref="ControlPrioritySheets"/>クラスの新しいインスタンスを初期化します。
        ''' </summary>
        ''' <param name="sheets">加载器信息的<see cref="Midarel.SFC.UI.Forms.Control.SettingSheet"/></param>
        ''' <param name="settings">设定情报的<see cref="Midarel.Entity.Settings"/></param>
        Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

        ''' <summary>
        ''' 各値をシートにセットします。
        ''' </summary>
        Public Overrides Sub SetValue()
            Try
                '操作開始
                BeginOperation()

                ' The row is fixed by the entry's Objects value, not by its position in the
                ' collection, and the same value is shown in column 0.
                For Each item As Midarel.Entity.ControlPriorityEntity In Settings.ControlCommunicationSetting.Priorites
                    ' シートに関連付ける
                    Me.Sheets.Rows(item.Objects).Tag = item

                    ' 対象を設定
                    Me.Sheets.SetValue(0, item.Objects, item.Objects)
                    ' 優先度を設定
                    Me.Sheets.SetValue(1, item.Objects, item.Priority)

                    ' The PlanRunning row keeps the column's own editor. Every other row gets a
                    ' cloned copy without the items whose value is 0, so 0 cannot be chosen there.
                    If (item.Objects = ControlPriorityObjects.PlanRunning) Then
                        Continue For
                    End If
                    Dim cmb As SuperiorComboEditor = DirectCast(Me.Sheets.CloneEditor(Me.Sheets.Columns(1)), SuperiorComboEditor)

                    '余分の空白行を削除
                    Dim items As New List(Of ComboItem)()
                    For Each itm As ComboItem In cmb.Items
                        If (Convert.ToInt32(itm.Value) = 0) Then
                            Continue For
                        End If
                        items.Add(itm)
                    Next
                    cmb.Items.Clear()
                    cmb.Items.AddRange(items.ToArray())
                    ' The trimmed editor is assigned to this one cell, leaving column 1's shared
                    ' editor unchanged for the PlanRunning row.
                    Me.Sheets(1, item.Objects).Editor = cmb
                Next
            Finally
                '操作終了
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 各値がシートで変更された場合に各状態をチェックします。
        ''' </summary>
        ''' <param name="e">ValueChangingEventArgsのインスタンス</param>
        Public Sub CheckChangingValue(ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
            '操作なし
        End Sub

        ''' <summary>
        ''' 変更された値の応答をEntityにセットします。
        ''' </summary>
        ''' <param name="position"><see cref="GrapeCity.Win.ElTabelleSheet.Position"/>構造体</param>
        Public Sub GetChangedValue(ByVal position As GrapeCity.Win.ElTabelleSheet.Position)
            ' Only column 1 is written back: the selected value goes through Convert.ToInt32 and
            ' becomes the entity's Priority.
            Dim value As Object = Me.Sheets.GetValue(position)

            Dim item As Midarel.Entity.ControlPriorityEntity
            Select Case position.Column
                Case 1 '優先度
                    '変更された行のEntity取得
                    item = DirectCast(Me.Sheets.Rows(position.Row).Tag, Midarel.Entity.ControlPriorityEntity)
                    item.Priority = Convert.ToInt32(value)
            End Select
        End Sub
    End Class

End Namespace
