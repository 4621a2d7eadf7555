' Shows the partner controllers' IP addresses in a one-column sheet and keeps that sheet and
' Settings.ControlCommunicationSetting.Partners in step. Each row's Tag holds its
' ControlPartnerEntity, which is how every row-based method finds the entity behind a row.
' SetValue rebuilds all rows from the collection, while Add and Remove change the sheet and the
' collection together. CheckAdd enforces the model's partner limit, CheckChangingValue rejects
' duplicate addresses, GetChangedValue writes edited text back, and Check validates every address.
' Compare lets Remove work through the selections from the top down.
Imports System.Net
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Utility
Imports PSC.Framework.UI.Forms.Control.AbstractSheet

Namespace Sheets

    ''' <summary>
    ''' 伙伴控制器の情報シートクラス。
    ''' </summary>
    Public Class ControlPartnerSheets
        Inherits AbstractSheets
        Implements System.Collections.IComparer

        ''' <summary>
        ''' 最大ＩＰアドレス数を示すキーを表す定数値
        ''' </summary>
        Private Const KeyMaxIpAddress As String = "MaxPartnerIpAddress"

        ''' <summary>
        ''' 伙伴控制器シート情報を管理する<see cref="ControlPartnerSheets"/>クラスの新しいインスタンスを初期化します。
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
            ' Reentrant stays False for the whole rebuild, so CheckChangingValue skips its
            ' duplicate check while rows are written from settings. The Finally block restores it
            ' even if a row fails.
            Try
                '操作開始
                BeginOperation()

                ' Reentrantを無効
                Me.Sheets.Reentrant = False

                '行数をクリア
                Me.Sheets.MaxRows = 0

                Dim ipAddress As String
                Dim rowIndex As Integer
                For Each item As Midarel.Entity.ControlPartnerEntity In Settings.ControlCommunicationSetting.Partners
                    ' The new row's index equals the row count before the increment, so the rows
                    ' keep the same order as the Partners collection.
                    rowIndex = Me.Sheets.MaxRows
                    Me.Sheets.MaxRows += 1
                    Me.Sheets.Rows(rowIndex).Tag = item

                    ' When the checked address comes back empty, the cell gets the text "_._._._"
                    ' through SetText rather than a typed value. CheckChangingValue treats that
                    ' text as blank, because removing the underscores and dots leaves nothing.
                    ipAddress = StringUtility.CheckAddressString(item.IPAddress)
                    If String.IsNullOrEmpty(ipAddress) Then
                        Me.Sheets.SetText(0, rowIndex, "_._._._")
                    Else
                        Me.Sheets.SetValue(0, rowIndex, ipAddress)
                    End If
                Next

            Finally
                Me.Sheets.Reentrant = True

                '操作終了
                EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' 行を追加します。
        ''' </summary>
        Public Overrides Sub Add()
            Try
                '操作開始
                BeginOperation()

                ' Add itself does not check the partner limit. CheckAdd is the separate check
                ' against the model's maximum.
                Me.Sheets.MaxRows += 1

                '行を追加
                Dim No As Integer = Me.Sheets.MaxRows - 1
                Me.Sheets.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(0, No)

                ' Entityインスタンスを生成
                Dim item As Midarel.Entity.ControlPartnerEntity = New Midarel.Entity.ControlPartnerEntity
                ' No is the zero-based index of the new row, so with three existing rows the new
                ' entity gets 3.
                item.No = No

                ' Settingsに保持されているコレクションに追加
                Settings.ControlCommunicationSetting.Partners.Add(item)

                ' シートに関連付ける
                Me.Sheets.Rows(No).Tag = item

                ' The entity is already in Partners and in the row's Tag at this point, so Remove
                ' and GetChangedValue can find it from the row.
                Me.Sheets.AutofitRowHeight(No)

            Finally
                '操作終了
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 行を削除します。
        ''' </summary>
        Public Overrides Sub Remove()
            Try
                '操作開始
                BeginOperation()

                '選択中行の取得
                Dim selections As GrapeCity.Win.ElTabelleSheet.Range() = Me.Sheets.GetSelectedRows()

                ' 行を上からの順に並び替える
                Array.Sort(selections, Me)

                ' removedCount moves each later index up by the number of rows already deleted,
                ' which works only because the selections were sorted by top row. For selections
                ' covering rows 2 to 3 and row 5, the deletes hit indexes 2, 2 and 3.
                Dim removedCount As Integer = 0
                For Each selection As GrapeCity.Win.ElTabelleSheet.Range In selections
                    For rowIndex As Integer = selection.TopRow To selection.BottomRow

                        ' 選択行情報取得
                        Dim row As GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows(rowIndex - removedCount)
                        ' The Tag set by SetValue or Add gives the entity to take out of Partners,
                        ' so the collection loses the same items as the sheet.
                        Dim item As Midarel.Entity.ControlPartnerEntity = CType(row.Tag, Midarel.Entity.ControlPartnerEntity)

                        ' Settingsに保持されているコレクションより削除
                        Settings.ControlCommunicationSetting.Partners.Remove(item)

                        ' シートより行を削除
                        Me.Sheets.RemoveRow(row.Index, 1, False)

                        removedCount += 1
                    Next
                Next
            Finally
                '操作終了
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' チェックデータ
        ''' </summary>
        Public Overrides Sub Check()
            ' Only column 0 is validated: each cell's text must parse with IPAddress.TryParse. The
            ' first failing cell raises InadequateInputException carrying the sheet, column and
            ' row.
            Dim addressText As String
            Dim ipDummy As IPAddress
            For rowIndex As Integer = 0 To Me.Sheets.MaxRows - 1
                For colIndex As Integer = 0 To Me.Sheets.MaxColumns - 1
                    Select Case colIndex
                        Case 0  'ＩＰアドレス
                            addressText = Me.Sheets.GetText(colIndex, rowIndex)

                            ipDummy = Nothing
                            If Not IPAddress.TryParse(addressText, ipDummy) Then
                                Throw New InadequateInputException(MessageID.M218, Me.Sheets, colIndex, rowIndex)
                            End If
                    End Select
                Next
            Next
        End Sub

        ''' <summary>
        ''' 行を追加するさいのチェックを行います。
        ''' </summary>
        Public Sub CheckAdd()
            ' Looks up the model defaults for the current system type and model number, then reads
            ' the maximum partner count from the option keyed by KeyMaxIpAddress.
            Dim manager As New SystemModelDefaultManager
            Dim systemModelDefault As SystemModelDefault = manager.GetSystemModelDefault(Me.Settings.SystemType, Me.Settings.SystemModelNo, True)

            Dim maxPartner As Integer = Convert.ToInt32(systemModelDefault.Options.GetKeyValueEntity(KeyMaxIpAddress).Value)
            ' The check counts the rows already present, so with a maximum of 4 and 4 rows it
            ' throws. The message names the tab page when the sheet sits on one, otherwise the
            ' first column header.
            If (maxPartner <= Me.Sheets.MaxRows) Then
                Throw New ApplicationException(MyBase.GetMessage(MessageID.M276, If(TypeOf Me.Sheets.Parent Is System.Windows.Forms.TabPage, Me.Sheets.Parent.Text, Me.Sheets.ColumnHeaders(0).Caption)))
            End If
        End Sub

        ''' <summary>
        ''' 各値がシートで変更された場合に各状態をチェックします。
        ''' </summary>
        ''' <param name="e">ValueChangingEventArgsのインスタンス</param>
        Public Sub CheckChangingValue(ByVal e As GrapeCity.Win.ElTabelleSheet.ValueChangingEventArgs)
            Dim value As String
            Dim item As Midarel.Entity.ControlPartnerEntity
            Select Case e.Position.Column
                Case 0 'ＩＰアドレス
                    ' Reentrant = 0の場合(ユーザ操作)は何もしない
                    If Not (Sheets.Reentrant) Then
                        Exit Sub
                    End If

                    ' Underscores are mask placeholders. Removing them and then the dots tests
                    ' whether anything was typed, so "_._._._" returns without a check.
                    value = Me.Sheets.ActiveCell.Text.Replace("_", String.Empty)
                    If String.IsNullOrEmpty(value.Replace(".", String.Empty)) Then
                        Exit Sub
                    End If

                    ' 既に存在する場合はエラー
                    For rowIndex As Integer = 0 To Me.Sheets.MaxRows - 1
                        ' The edited row is skipped, so the new value is not compared with that
                        ' row's own previous address.
                        If rowIndex = e.Position.Row Then
                            Continue For
                        End If

                        item = CType(Me.Sheets.Rows(rowIndex).Tag, Midarel.Entity.ControlPartnerEntity)
                        ' GetChangedValue stores IPAddress with underscores removed, the same form
                        ' as value. SetValue never writes IPAddress, so entities loaded from
                        ' settings keep their original strings.
                        If String.Equals(value, item.IPAddress) Then
                            Throw New ApplicationException(MyBase.GetMessage(MessageID.M247))
                        End If
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' 変更された値の応答をEntityにセットします。
        ''' </summary>
        ''' <param name="position"><see cref="GrapeCity.Win.ElTabelleSheet.Position"/>構造体</param>
        Public Sub GetChangedValue(ByVal position As GrapeCity.Win.ElTabelleSheet.Position)
            Dim item As Midarel.Entity.ControlPartnerEntity
            Select Case position.Column
                Case 0 'ＩＰアドレス
                    '変更された行のEntity取得
                    item = DirectCast(Me.Sheets.Rows(position.Row).Tag, Midarel.Entity.ControlPartnerEntity)
                    ' Stores the cell text without mask underscores, the form CheckChangingValue
                    ' compares against.
                    item.IPAddress = Me.Sheets.GetText(position).Replace("_", String.Empty)
            End Select
        End Sub

        ''' <summary>
        ''' 行選択を行のインデックス順にソートするための比較処理を行います。
        ''' </summary>
        ''' <param name="x"><see cref="GrapeCity.Win.ElTabelleSheet.Range"/>インスタンス</param>
        ''' <param name="y"><see cref="GrapeCity.Win.ElTabelleSheet.Range"/>インスタンス</param>
        ''' <returns>比較結果</returns>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim rngX As GrapeCity.Win.ElTabelleSheet.Range = CType(x, GrapeCity.Win.ElTabelleSheet.Range)
            Dim rngY As GrapeCity.Win.ElTabelleSheet.Range = CType(y, GrapeCity.Win.ElTabelleSheet.Range)

            ' Orders ranges ascending by top row: the result is negative, zero or positive as x
            ' starts above, on or below y.
            Return rngX.TopRow - rngY.TopRow
        End Function
    End Class

End Namespace
