' Builds and edits a grid that links each top-level indoor unit to control inputs, with one column
' from index 5 onward for each digital channel or control link whose IO function matches the
' sheet's kind. The kind is read from the grid's Tag when the object is built. It picks both the
' IOFunction that SetControlColumns looks for and which ControlLink collection InputCollection
' reads and writes. SetValue needs the column Tags that SetControlColumns puts in place, and
' SetAllCellEditer clones the editor of column 5. SetValue points each input cell's Tag at the
' same entity held in the unit's rebuilt collection, so ChangeControlSetting changes the cell and
' the stored level together. Check then requires every input column to have at least one level
' above zero.
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.UI.Forms
Imports PSC.Framework.UI.Forms

Namespace Sheets

    Public Class ControlIndoorSheets
        Inherits AbstractSheets

#Region "定数定義"

        ''' <summary>
        ''' Header caption for the single placeholder column kept when no channel or link matches
        ''' the sheet's kind.
        ''' </summary>
        Private Const BlankHeaderString As String = "-"

#End Region

        ''' <summary>シートの種類</summary>
        Private _sheetType As ControlSheetTypes = ControlSheetTypes.None


#Region "コンストラクタ"

        ''' <summary>
        ''' If the Tag is not a ControlSheetTypes value, _sheetType stays None, InputCollection
        ''' returns Nothing, and SetControlColumns exits without building columns.
        ''' </summary>
        Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
            If TypeOf (sheets.Tag) Is ControlSheetTypes Then
                _sheetType = CType(sheets.Tag, ControlSheetTypes)
            End If
        End Sub

#End Region

#Region "プロパティ"

        ''' <summary>
        ''' IndoorSettingにアクセスする際のプロパティです。
        ''' </summary>
        Private Property InputCollection(ByVal indoor As Midarel.Entity.IndoorSetting) As Midarel.Entity.ControlInputCollection
            Set(ByVal value As Midarel.Entity.ControlInputCollection)
                ' With no Case Else, assigning while the kind is None stores nothing.
                Select Case _sheetType
                    Case ControlSheetTypes.Demand
                        indoor.ControlLink.Demand = value
                    Case ControlSheetTypes.FireAlarm
                        indoor.ControlLink.FireAlarm = value
                    Case ControlSheetTypes.PowerOutage
                        indoor.ControlLink.PowerOutage = value
                    Case ControlSheetTypes.Security
                        indoor.ControlLink.Security = value
                    Case ControlSheetTypes.PrivatePowerGeneration
                        indoor.ControlLink.PrivatePowerGeneration = value
                    Case ControlSheetTypes.General
                        indoor.ControlLink.General = value
                End Select
            End Set
            Get
                Select Case _sheetType
                    Case ControlSheetTypes.Demand
                        Return indoor.ControlLink.Demand
                    Case ControlSheetTypes.FireAlarm
                        Return indoor.ControlLink.FireAlarm
                    Case ControlSheetTypes.PowerOutage
                        Return indoor.ControlLink.PowerOutage
                    Case ControlSheetTypes.Security
                        Return indoor.ControlLink.Security
                    Case ControlSheetTypes.PrivatePowerGeneration
                        Return indoor.ControlLink.PrivatePowerGeneration
                    Case ControlSheetTypes.General
                        Return indoor.ControlLink.General
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

#End Region

#Region "public"

        ''' <summary>
        ''' 制御要求設定値のシートへの代入処理を行います。
        ''' </summary>
        Public Overrides Sub SetValue()
            '値を代入
            Sheets.MaxRows = 0

            ' Only units with ParentID 0 get a row, appended in list order; with three units where
            ' one has a parent, the sheet ends with two rows.
            For Row As Integer = 0 To Settings.ZoneSetting.GetIndoorList().Count - 1

                Dim indoor As Midarel.Entity.IndoorSetting = Settings.ZoneSetting.GetIndoorList()(Row)
                If indoor.ParentID = 0 Then

                    Sheets.MaxRows += 1

                    ' The row's Tag keeps the unit entity, so the row can be tied back to its
                    ' settings.
                    Dim r As Row = Sheets.Rows(Sheets.MaxRows - 1)
                    r.Tag = indoor

                    With Sheets

                        .RowHeaders(0, r.Index).Caption = indoor.ModelID.ToString()

                        .SetValue(0, r.Index, indoor.ModelID)
                        .SetValue(1, r.Index, indoor.InterfaceNo)
                        .SetValue(2, r.Index, indoor.LineAddress)
                        .SetValue(3, r.Index, indoor.ModelNo)
                        .SetValue(4, r.Index, indoor.UnitName)

                        'ソート用(そのまま代入するとEntityが参照を参照してしまう)
                        Dim targetInputCollection As New Midarel.Entity.ControlInputCollection
                        ' Columns 0 to 4 hold fixed unit details; each later column's Tag holds
                        ' the template entity built by SetControlColumns.
                        For Column As Integer = 5 To .MaxColumns - 1

                            Dim columnEntity As Midarel.Entity.ControlInputEntity = CType(Sheets.Columns(Column).Tag, Midarel.Entity.ControlInputEntity)
                            ' A Nothing Tag marks the "-" placeholder column; its cells get no
                            ' entity, so ChangeControlSetting and Check pass over them.
                            If columnEntity Is Nothing Then

                                .SetValue(Column, r.Index, ControlInputSettingTypes.None)
                                Continue For
                            End If

                            ' Finds the unit's stored entry that matches this column's template,
                            ' or Nothing if the unit has none yet.
                            Dim input As Midarel.Entity.ControlInputEntity = Me.InputCollection(indoor).GetEntity(columnEntity)

                            If input Is Nothing Then

                                ' A fresh clone per cell gives each unit its own entity, so a
                                ' later level change on one row cannot reach another unit.
                                Dim l As Midarel.Entity.ControlInputEntity = columnEntity.Clone()
                                .SetValue(Column, r.Index, ControlInputSettingTypes.None)
                                Sheets(Column, r.Index).Tag = l
                                targetInputCollection.Add(l)
                            Else
                                .SetValue(Column, r.Index, input.Level)
                                Sheets(Column, r.Index).Tag = input
                                targetInputCollection.Add(input)

                                '値の有無を見る
                                If String.IsNullOrEmpty(.GetText(Column, r.Index)) Then
                                    .SetValue(Column, r.Index, ControlInputSettingTypes.None)
                                    input.Level = 0
                                End If
                            End If
                        Next
                        ' The new collection holds only entries for columns that exist now, so
                        ' assigning it drops stored entries whose channel or link no longer
                        ' matches.
                        targetInputCollection.Sort()
                        Me.InputCollection(indoor) = targetInputCollection
                    End With
                End If
            Next
            ' Row heights are fitted once for all rows, then each input column is sized to its
            ' header and values.
            Sheets.AutofitRowHeightFix()
            For Column As Integer = 5 To Sheets.MaxColumns - 1

                Sheets.AutofitColumnWidth(Column)
            Next
        End Sub

        ''' <summary>
        ''' 検証処理を実行します。
        ''' </summary>
        Public Overrides Sub Check()
            '各列に対しての補正処理
            For Column As Integer = 0 To Sheets.MaxColumns - 1
                '出力番号があるか
                If Not TypeOf Sheets.Columns(Column).Tag Is Midarel.Entity.ControlInputEntity Then

                    ' Columns 0 to 4 and the placeholder column carry no input entity and are not
                    ' checked.
                    Continue For
                End If

                Dim count As Boolean = False
                For Row As Integer = 0 To Sheets.MaxRows - 1

                    ' Convert.ToInt32 turns an empty cell into 0, so blank cells count as unset;
                    ' with zero rows, count stays False and the first input column throws.
                    count = Convert.ToInt32(Sheets.GetValue(Column, Row)) > 0
                    If count Then

                        Exit For
                    End If
                Next

                If count = False Then

                    ' Row 0 and the column index are passed with the exception so the caller can
                    ' point at the offending column.
                    Throw New InadequateInputException(GetMessage(MessageID.M245), Sheets, Column, 0)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 制御要求(空調、登録を除く、火災警報、警備機器中央監視パネル、デマンド制御等)に必要なカラムを追加し、それぞれにユニークなIDを設定します。
        ''' </summary>
        Public Sub SetControlColumns()
            '空調の場合は何もしない(表示の必要がない)
            Dim sheetType As IOFunctions = IOFunctions.None
            ' Sheet kinds with no matching case, including None, leave the columns as they are.
            Select Case _sheetType
                Case ControlSheetTypes.Demand
                    sheetType = IOFunctions.DemandOutput
                Case ControlSheetTypes.FireAlarm
                    ' The fire alarm links store FireAlarm; Alarm is the failure line (tscfailt) of the file managers.
                    sheetType = IOFunctions.FireAlarm
                Case ControlSheetTypes.PowerOutage
                    sheetType = IOFunctions.ElectricalBreakdown
                Case ControlSheetTypes.Security
                    sheetType = IOFunctions.MonitoringPanel
                Case ControlSheetTypes.PrivatePowerGeneration
                    sheetType = IOFunctions.PrivatePowerGeneration
                Case ControlSheetTypes.General
                    sheetType = IOFunctions.Passage
                Case Else
                    Exit Sub
            End Select

            ' Resetting to six columns drops every earlier input column and keeps five fixed
            ' columns plus one placeholder at index 5.
            Sheets.MaxColumns = 6
            Dim targetColumn As Integer = 5

            Dim server As Midarel.Entity.ServerSetting = Nothing
            ' These two system types take their channels from the second server entry; all others
            ' use the first.
            Select Case Settings.SystemType
                Case SystemTypes.SmartFacilityⅡDsp, SystemTypes.BACnet ' BACnet: its gateway's contact inputs, which its file manager writes
                    server = Settings.ServerSettings(1)
                Case Else
                    server = Settings.ServerSettings(0)
            End Select

            For i As Integer = 0 To server.DigitalIOCount - 1 Step 1

                Dim io As Midarel.Entity.RelayInterface = server.DigitalIOInterface(i)
                ' digitalNo is the 1-based position within this interface and rises for every
                ' channel, matching or not; a match on the third channel gets ChannelNo 3.
                Dim digitalNo As Integer = 0
                For Each channel As Midarel.Entity.Channel In io.Channels

                    digitalNo += 1

                    If channel.IOFunction = sheetType Then
                        'テンプレートシートへ追加
                        Sheets.MaxColumns = targetColumn + 1

                        Sheets.ColumnHeaders(targetColumn, 1).Caption = channel.Name
                        Dim c As Column = Sheets.Columns(targetColumn)

                        Dim inputEntity As New Midarel.Entity.ControlInputEntity
                        inputEntity.InputType = ControlInputTypes.Digital
                        inputEntity.ServerNo = server.No
                        inputEntity.InterfaceIndexNo = i
                        inputEntity.ChannelNo = digitalNo
                        c.Tag = inputEntity

                        targetColumn += 1
                    End If
                Next
            Next

            ' Link columns are added after all digital channel columns, in the order of the Links
            ' collection.
            For Each item As Midarel.Entity.ControlLinkEntity In Settings.ControlCommunicationSetting.Links

                If item.IOFunction = sheetType Then

                    Sheets.MaxColumns = targetColumn + 1
                    Sheets.ColumnHeaders(targetColumn, 1).Caption = item.SignalName
                    Dim c As Column = Sheets.Columns(targetColumn)

                    Dim inputEntity As New Midarel.Entity.ControlInputEntity
                    inputEntity.InputType = ControlInputTypes.Link
                    inputEntity.LinkNo = item.No
                    c.Tag = inputEntity

                    targetColumn += 1
                End If
            Next

            '結合処理
            Dim mergeRange As Range = New Range(5, 0, targetColumn - 1, 0)
            ' The top header row is merged over all input columns so they share one group caption.
            Sheets.ColumnHeaders.Merge(mergeRange)

            ' With no match, targetColumn is still 5, so the placeholder is shown as "-" and given
            ' a Nothing Tag.
            If targetColumn - 5 = 0 Then

                Sheets.ColumnHeaders(targetColumn, 1).Caption = BlankHeaderString
                Sheets.Columns(targetColumn).Tag = Nothing
            End If
        End Sub

        ''' <summary>
        ''' 出力列の表示・入力形式を設定します。
        ''' </summary>
        Public Sub SetAllCellEditer()
            '右詰の設定
            Dim levelEditor As Editors.SuperiorComboEditor = CType(Sheets.Columns(5).Editor.Clone(), Editors.SuperiorComboEditor)
            ' One cloned editor instance serves every input column, and locking the columns leaves
            ' ChangeControlSetting as the way levels change.
            For Column As Integer = 5 To Sheets.MaxColumns - 1

                Sheets.Columns(Column).Editor = levelEditor
                Sheets.Columns(Column).AlignHorizontal = GrapeCity.Win.ElTabelleSheet.AlignHorizontal.Right
                Sheets.Columns(Column).Lock = True
            Next
        End Sub

        ''' <summary>
        ''' 選択されているセルに対し内部IDを設定します。
        ''' </summary>
        ''' <param name="setValue"></param>
        Public Sub ChangeControlSetting(ByVal setValue As Integer)
            ' BeginOperation is paired with EndOperation in Finally, so the sheet leaves operation
            ' mode even if a cell update throws.
            Try
                Sheets.BeginOperation()

                Dim selections() As Range = Sheets.GetSelection()
                For Each range As Range In selections

                    For Column As Integer = range.LeftColumn To range.RightColumn

                        ' The fixed unit columns are never written, even when the selection covers
                        ' them.
                        If Column < 5 Then

                            Continue For
                        End If

                        For Row As Integer = range.TopRow To range.BottomRow

                            ' Cells without an input entity, such as those in the placeholder
                            ' column, are skipped.
                            If Not TypeOf Sheets(Column, Row).Tag Is Midarel.Entity.ControlInputEntity Then

                                Continue For
                            End If

                            Dim backInputEntity As Midarel.Entity.ControlInputEntity = CType(Sheets(Column, Row).Tag, Midarel.Entity.ControlInputEntity)
                            Sheets.SetValue(Column, Row, setValue)
                            ' The Tag entity is the one held in the unit's collection, so the new
                            ' level goes into the settings as well as onto the sheet.
                            backInputEntity.Level = setValue
                        Next
                    Next
                Next
            Finally
                Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Clicking the same column while it is sorted ascending flips it to descending; any other
        ''' case sorts ascending, so clicks on column 7, 7, 8 give ascending, descending, ascending.
        ''' </summary>
        Public Overloads Sub Sort(ByVal targetColumn As Integer)
            Try
                Sheets.BeginOperation()

                'ソート順を判定
                If Sheets.SortKey = targetColumn _
                    AndAlso Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending Then

                    Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Descending
                Else

                    Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending
                End If
                'ソート情報を記録
                Sheets.SortKey = targetColumn

                ' Both keys compare with the invariant culture, and column 0 breaks ties in the
                ' same direction as the chosen column.
                Dim targetKey As New GrapeCity.Win.ElTabelleSheet.SortItem(targetColumn, Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                Dim sortKey As New GrapeCity.Win.ElTabelleSheet.SortItem(0, Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                '実際のソート実行処理
                Sheets.Sort(New GrapeCity.Win.ElTabelleSheet.SortItem() {targetKey, sortKey})
            Finally
                Sheets.EndOperation()
            End Try
        End Sub

#End Region

    End Class

End Namespace
