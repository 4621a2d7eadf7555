' Edits one kind of zone name list (floor, area, monthly-report tenant or tenant, chosen at
' construction) in an ElTabelle sheet, and keeps the sheet rows in step with the matching
' Settings.ZoneNameSetting collection. Each row's Tag holds its ZoneNameEntity, and the cells
' mirror that entity: column 0 is the number, 1 the name, 2 the tally classification, 3 the linked
' monthly-report tenant number and 4 the list display validity. SetValue fills the sheet from the
' collection, while Add, Insert, Copy, Remove, Up and Down change the sheet and the collection
' together inside BeginOperation/EndOperation. GetNumberingNo hands out new numbers, cycling
' within a per-system limit and recording the last number issued in Settings.OptionSetting.
' Tenants refer to monthly-report tenant numbers, so removing or renumbering monthly-report
' tenants also rewrites those tenant links.
Imports PSC.Framework.Common
Imports Midarel.Entity
Imports Midarel.SFC.Common
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Common.Util
Imports Midarel.SFC.UI.Forms.ElTabelle
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.UI.Forms.ElTabelle
Imports GrapeCity.Win.ElTabelleSheet.Editors

Namespace Sheets
''' <summary>店鋪</summary>
Public Class ZoneNameSheets
    Inherits AbstractSheets
    Implements IComparer

#Region "定数"
    ''' <summary> 1フロア最大名称数 </summary>
    Private Const FloorMaxNames As Integer = 32
    ''' <summary> 1フロア最大名称数 </summary>
    Private Const FloorMaxNamesTsc As Integer = 512
    ''' <summary> 1フロア最大名称数 </summary>
    Private Const FloorMaxNamesCm As Integer = 32
    ''' <summary> 1フロア最大名称数 </summary>
    Private Const FloorMaxNamesWifi As Integer = 8
    ''' <summary> 1店舗最大テナント数 </summary>
    Private Const TenantMaxNames As Integer = 32
    ''' <summary> 1店舗最大テナント数 </summary>
    Private Const TenantMaxNamesTsc As Integer = 512
    ''' <summary> 1店舗最大テナント数 </summary>
    Private Const TenantMaxNamesCm As Integer = 32
    ''' <summary> 1エリア最大名称数 </summary>
    Private Const AreaMaxNames As Integer = 64
    ''' <summary> 1エリア最大名称数 </summary>
    Private Const AreaMaxNamesTsc As Integer = 512
    ''' <summary> 1エリア最大名称数 </summary>
    Private Const AreaMaxNamesCm As Integer = 64
    ''' <summary> 1月報店舗最大名称数 </summary>
    Private Const MonthlyTenantMaxNames As Integer = 32
    ''' <summary> 1月報店舗最大名称数 </summary>
    Private Const MonthlyTenantMaxNamesTsc As Integer = 512
    ''' <summary> 1月報店舗最大名称数 </summary>
    Private Const MonthlyTenantMaxNamesCm As Integer = 32
#End Region

#Region " フィールド "

    ''' <summary>店舗ゾーン種類フィールド</summary>
    Private _zoneNameItem As ZoneNameItems = ZoneNameItems.Floor
    ''' <summary> 名称の最大数フィールド </summary>
    Private _maxNameCount(3) As Integer
    ''' <summary>
    ''' Shared by every instance of this class. It is raised while Copy() and SetValue() run and is
    ''' cleared again in their Finally blocks.
    ''' </summary>
    Private Shared _isRun As Boolean = False

#End Region

#Region " プロパティ "

    ''' <summary>名称の最大数プロパティ</summary>
    Public ReadOnly Property GetMaxZoneName() As Integer
        Get
            ' The array is indexed by the ZoneNameItems value, so the enum values used here must
            ' lie between 0 and 3. The result is 0 until the three-argument constructor has filled
            ' the limits.
            Return _maxNameCount(_zoneNameItem)
        End Get
    End Property

#End Region

#Region " コンストラクタ "

    ''' <summary>コンストラクタ</summary>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
        ' This constructor leaves the kind as Floor and does not fill _maxNameCount, so every
        ' limit stays at 0.
        MyBase.New(sheets, settings)
    End Sub

    ''' <summary>コンストラクタ</summary>
    Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings, ByVal zoneNameItem As ZoneNameItems)
        MyBase.New(sheets, settings)

        _zoneNameItem = zoneNameItem

        ' Fills the per-kind limit table from the system type. For example, on a Tsc1 system a
        ' tenant sheet may hold up to 512 names, and on a Cm system an area sheet may hold up to
        ' 64.
        Select Case Me.Settings.SystemType
            Case SystemTypes.Tsc1, SystemTypes.Tsc2
                _maxNameCount(ZoneNameItems.Floor) = FloorMaxNamesTsc
                _maxNameCount(ZoneNameItems.MonthlyReportTenant) = FloorMaxNamesTsc
                _maxNameCount(ZoneNameItems.Tenant) = FloorMaxNamesTsc
                _maxNameCount(ZoneNameItems.Area) = AreaMaxNamesTsc

            Case SystemTypes.Cm1, SystemTypes.Cm2, SystemTypes.Cm3, SystemTypes.Cm4
                _maxNameCount(ZoneNameItems.Floor) = FloorMaxNamesCm
                _maxNameCount(ZoneNameItems.MonthlyReportTenant) = FloorMaxNamesCm
                _maxNameCount(ZoneNameItems.Tenant) = FloorMaxNamesCm
                _maxNameCount(ZoneNameItems.Area) = AreaMaxNamesCm

            ' On a Wifi system only floors are allowed. With a limit of 0, CheckMaxZoneName always
            ' throws for the other three kinds, and GetNumberingNo finds no free number for them.
            Case SystemTypes.Wifi
                _maxNameCount(ZoneNameItems.Floor) = FloorMaxNamesWifi
                _maxNameCount(ZoneNameItems.MonthlyReportTenant) = 0
                _maxNameCount(ZoneNameItems.Tenant) = 0
                _maxNameCount(ZoneNameItems.Area) = 0

            Case Else
                _maxNameCount(ZoneNameItems.Floor) = FloorMaxNames
                _maxNameCount(ZoneNameItems.MonthlyReportTenant) = FloorMaxNames
                _maxNameCount(ZoneNameItems.Tenant) = FloorMaxNames
                _maxNameCount(ZoneNameItems.Area) = AreaMaxNames

        End Select

    End Sub

#End Region

#Region " 公開メソッド "

    ''' <summary>追加機能</summary>
    Public Overrides Sub Add()
        Try
            ' The new row is appended at the end of the sheet and the entity at the end of the
            ' collection, so row order and collection order stay aligned.
            BeginOperation()
            Dim row As Integer
            Dim zoneName As ZoneNameEntity

            '行を挿入
            Me.Sheets.MaxRows += 1
            row = Me.Sheets.MaxRows - 1

            Me.Sheets.ActivePosition = New Position(0, row)

            zoneName = New ZoneNameEntity(Me.Sheets.MaxRows)
            ' This takes the next free number in the cycle and records it as the last number
            ' issued. If every number up to the limit is in use, it yields 0.
            zoneName.No = GetNumberingNo()

            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    Settings.ZoneNameSetting.FloorNames.Add(zoneName)
                Case ZoneNameItems.Area
                    Settings.ZoneNameSetting.AreaNames.Add(zoneName)
                Case ZoneNameItems.MonthlyReportTenant
                    Settings.ZoneNameSetting.MonthlyReportTenants.Add(zoneName)
                Case ZoneNameItems.Tenant
                    Settings.ZoneNameSetting.TenantNames.Add(zoneName)
            End Select

            ' The Tag must be set before ChangeMonthlyReportTenantItem runs, because that method
            ' reads the entity from the Tag of every row.
            Me.Sheets.Rows(Me.Sheets.MaxRows - 1).Tag = zoneName

            ' This refreshes the combo list in column 3, and only does so on a tenant sheet. The
            ' cell values written below come after the refresh.
            ChangeMonthlyReportTenantItem()

            Me.Sheets.SetValue(4, row, zoneName.ListDisplayValidity)
            Me.Sheets.SetValue(2, row, zoneName.TallyClassification)
            Me.Sheets.SetValue(3, row, zoneName.MonthlyReportTenantNo)

            '行ヘッダー
            Me.Sheets.RowHeaders(0, row).Caption = zoneName.No.ToString()
            '列の設定 ゾーン番号
            Me.Sheets.SetValue(0, row, zoneName.No)

        Finally

            EndOperation()

        End Try

    End Sub

    ''' <summary>コピー機能</summary>
    Public Overrides Sub Copy()
        Try
            _isRun = True

            BeginOperation()
            ' Reentrant stays off while the cells are copied, and is restored again in Finally
            ' even if the copy fails.
            Me.Sheets.Reentrant = False

            Dim row As Integer
            Dim newRange As Range
            Dim copyZoneName As ZoneNameEntity
            Dim originalZoneName As ZoneNameEntity
            Dim incrementZoneName As String

            '行を挿入
            Me.Sheets.MaxRows += 1

            ' The source is the entity behind the active row. Its clone gets a fresh number and is
            ' appended to the collection, just as in Add.
            originalZoneName = CType(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, ZoneNameEntity)
            copyZoneName = originalZoneName.Clone()
            copyZoneName.No = GetNumberingNo()

            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    Settings.ZoneNameSetting.FloorNames.Add(copyZoneName)
                Case ZoneNameItems.Area
                    Settings.ZoneNameSetting.AreaNames.Add(copyZoneName)
                Case ZoneNameItems.MonthlyReportTenant
                    Settings.ZoneNameSetting.MonthlyReportTenants.Add(copyZoneName)
                Case ZoneNameItems.Tenant
                    Settings.ZoneNameSetting.TenantNames.Add(copyZoneName)
            End Select

            Me.Sheets.Rows(Me.Sheets.MaxRows - 1).Tag = copyZoneName

            '挿入行へコピー
            newRange = New Range(0, _
                                 Me.Sheets.ActivePosition.Row, _
                                 Me.Sheets.Columns.Count - 1, _
                                 Me.Sheets.ActivePosition.Row)
            'Rangeの左上座標
            row = Me.Sheets.MaxRows - 1
            Dim element As New Position(0, row)
            ' Copies every column of the active row into the new last row. The number and name
            ' cells are overwritten afterwards, so only columns 2 to 4 keep the copied values.
            Me.Sheets.Copy(newRange, element, DataTransferMode.Copy)
            Me.Sheets.Reentrant = True

            ' The clone is already in the collection at this point, so its own name counts as
            ' taken and the result always differs from it.
            incrementZoneName = GetIncrementZoneName(copyZoneName.Name)

            '行ヘッダー
            Me.Sheets.RowHeaders(0, element.Row).Caption = copyZoneName.No.ToString()
            '列の設定 ゾーン番号
            Me.Sheets.SetValue(0, element.Row, copyZoneName.No)
            Me.Sheets.SetValue(1, element.Row, incrementZoneName)
            '列の設定 ゾーン名称
            Me.Sheets.ActivePosition = New Position(0, element.Row)

        Finally

            Me.Sheets.Reentrant = True

            EndOperation()

            _isRun = False

        End Try
    End Sub

    ''' <summary>コピー機能</summary>
    ''' <param name="count">挿入行数</param>
    Public Overrides Sub Copy(ByVal count As Integer)
        Try
            BeginOperation()
            IsOperation = True

            Dim endRow As Integer '選択範囲終了行インデックス
            ' Each selected row, from top to bottom, is reselected through a one-based row range
            ' such as "3:3" for index 2, and Copy() is then called count times. Every copy lands
            ' at the end of the sheet. For example, selecting rows 2 and 3 with count 2 appends
            ' four rows.
            Dim startRow As Integer = Me.Sheets.GetSelectedTopRow() '選択範囲開始行インデックス
            endRow = Me.Sheets.GetSelectedBottomRow() '選択範囲終了行インデックス
            For i As Integer = startRow To endRow
                Me.Sheets.UIReSelection(New Range(String.Format("{0}:{0}", i + 1)))
                For j As Integer = 0 To count - 1
                    Copy()
                Next
            Next

            ' Restores the original selection, written as a one-based row range; for indexes 1 to
            ' 2 that is "2:3".
            Me.Sheets.UIReSelection(New Range(startRow + 1 & ":" & endRow + 1))

        Finally

            IsOperation = False
            EndOperation()

        End Try

    End Sub

    ''' <summary>削除機能</summary>
    Public Overrides Sub Remove()
        Try
            BeginOperation()
            IsOperation = True

            Dim selectedRange As Range
            Dim ranges() As Range = Me.Sheets.GetSelectedRows()
            ' Sorts the selected row ranges by top row using Compare. The loop below depends on
            ' ascending order to adjust indexes.
            Array.Sort(ranges, Me)
            Dim offsetRow As Integer
            Dim targetRow As Row
            Dim zoneName As ZoneNameEntity

            offsetRow = 0
            Dim zoneNameNoList As New List(Of Integer)

            For Each selectedRange In ranges
                For i As Integer = selectedRange.TopRow To selectedRange.BottomRow
                    ' offsetRow counts the rows removed so far, because each removal shifts later
                    ' rows up by one. For example, with rows 2 and 5 selected, row 2 is removed
                    ' first, and the old row 5 is then found at 5 - 1 = 4.
                    targetRow = Me.Sheets.Rows(i - offsetRow)
                    zoneName = CType(targetRow.Tag, ZoneNameEntity)

                    Select Case _zoneNameItem
                        Case ZoneNameItems.Floor
                            Settings.ZoneNameSetting.FloorNames.Remove(zoneName)
                        Case ZoneNameItems.Area
                            Settings.ZoneNameSetting.AreaNames.Remove(zoneName)
                        Case ZoneNameItems.MonthlyReportTenant
                            Settings.ZoneNameSetting.MonthlyReportTenants.Remove(zoneName)
                        Case ZoneNameItems.Tenant
                            Settings.ZoneNameSetting.TenantNames.Remove(zoneName)
                    End Select
                    ' Remembers the removed numbers so that links to them can be cleared
                    ' afterwards.
                    zoneNameNoList.Add(zoneName.No)

                    Me.Sheets.RemoveRow(targetRow.Index, 1, False)

                    offsetRow += 1
                Next
            Next

            ' A tenant linked to a monthly-report tenant that was just removed is reset to 0,
            ' which means no link.
            If _zoneNameItem = ZoneNameItems.MonthlyReportTenant Then
                '削除した月報店舗をテナントに割り当てていた場合には削除。
                For Each tenantName As ZoneNameEntity In Settings.ZoneNameSetting.TenantNames
                    If zoneNameNoList.Contains(tenantName.MonthlyReportTenantNo) Then
                        tenantName.MonthlyReportTenantNo = 0
                    End If
                Next
            End If

        Finally

            IsOperation = False
            EndOperation()

        End Try

    End Sub

    ''' <summary>挿入機能</summary>
    Public Overrides Sub Insert()
        Try
            BeginOperation()
            Dim currentZoneName As ZoneNameEntity
            Dim row As Integer
            Dim insertZoneName As ZoneNameEntity
            Dim index As Integer

            ' Reads the entity currently at the active row before the sheet row is inserted, so
            ' its collection index can serve as the insertion point.
            currentZoneName = CType(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, ZoneNameEntity)

            row = Me.Sheets.ActivePosition.Row
            ' Inserts the new row above the active row, and puts the new entity at the same
            ' collection index before the current entity. This keeps the two orders aligned.
            Me.Sheets.InsertRow(row, False)
            Me.Sheets.ActivePosition = New Position(0, row)

            insertZoneName = New ZoneNameEntity(Me.Sheets.MaxRows)
            insertZoneName.No = GetNumberingNo()

            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    index = Settings.ZoneNameSetting.FloorNames.IndexOf(currentZoneName)
                    Settings.ZoneNameSetting.FloorNames.Insert(index, insertZoneName)
                Case ZoneNameItems.Area
                    index = Settings.ZoneNameSetting.AreaNames.IndexOf(currentZoneName)
                    Settings.ZoneNameSetting.AreaNames.Insert(index, insertZoneName)
                Case ZoneNameItems.MonthlyReportTenant
                    index = Settings.ZoneNameSetting.MonthlyReportTenants.IndexOf(currentZoneName)
                    Settings.ZoneNameSetting.MonthlyReportTenants.Insert(index, insertZoneName)
                Case ZoneNameItems.Tenant
                    index = Settings.ZoneNameSetting.TenantNames.IndexOf(currentZoneName)
                    Settings.ZoneNameSetting.TenantNames.Insert(index, insertZoneName)
            End Select

            Me.Sheets.Rows(row).Tag = insertZoneName

            ChangeMonthlyReportTenantItem()

            Me.Sheets.SetValue(4, row, insertZoneName.ListDisplayValidity)
            Me.Sheets.SetValue(2, row, insertZoneName.TallyClassification)
            Me.Sheets.SetValue(3, row, insertZoneName.MonthlyReportTenantNo)

            '行ヘッダー
            Me.Sheets.RowHeaders(0, row).Caption = insertZoneName.No.ToString()
            '列の設定 ゾーン番号
            Me.Sheets.SetValue(0, row, insertZoneName.No)

        Finally

            EndOperation()

        End Try

    End Sub

    ''' <summary>
    ''' Moves the selected block of rows up by one. It does this by moving the single entity just
    ''' above the block to the position just below it. The top selected row must therefore be
    ''' greater than 0, and sheet row indexes must equal collection indexes.
    ''' </summary>
    Public Sub Up()

        Try
            BeginOperation()
            ' Reentrant stays off while rows are rewritten with SetData, and is restored in
            ' Finally.
            Me.Sheets.Reentrant = False

            Dim row As Integer
            Dim selectZoneName As ZoneNameEntity
            Dim index As Integer
            Dim zoneNames As ZoneNameCollection = Nothing

            '店舗コレクション取得
            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    zoneNames = Settings.ZoneNameSetting.FloorNames
                Case ZoneNameItems.Area
                    zoneNames = Settings.ZoneNameSetting.AreaNames
                Case ZoneNameItems.MonthlyReportTenant
                    zoneNames = Settings.ZoneNameSetting.MonthlyReportTenants
                Case ZoneNameItems.Tenant
                    zoneNames = Settings.ZoneNameSetting.TenantNames
            End Select

            '開始行、終了行
            index = Me.Sheets.GetSelectedTopRow()
            row = Me.Sheets.GetSelectedBottomRow()

            '入れ替え対象店舗取得
            selectZoneName = CType(Me.Sheets.Rows(index - 1).Tag, ZoneNameEntity)
            '移動
            zoneNames.Remove(selectZoneName)
            ' After the removal, the entries from index to row have each shifted down by one, so
            ' inserting at row puts the moved entity right after them. For example, with a
            ' selection of 3 to 5, the entity at 2 ends up at 5, and the old 3 to 5 now sit at 2
            ' to 4.
            zoneNames.Insert(row, selectZoneName)

            ' Rewrites every row whose entity changed position, from the row above the old
            ' selection down to the old bottom row.
            For i As Integer = index - 1 To row
                Me.SetData(i, zoneNames(i))
            Next

            Me.Sheets.ActivePosition = New Position(Me.Sheets.ActivePosition.Column, index - 1)
            ' Selects the block at its new place, which is one row higher than before.
            Me.Sheets.UIReSelection(New Range(0, index - 1, Me.Sheets.MaxColumns - 1, row - 1, RangeStyle.Row))

        Finally
            Me.Sheets.Reentrant = True
            EndOperation()
        End Try

    End Sub

    ''' <summary>
    ''' Moves the selected block down by one. It does this by moving the entity just below the block
    ''' to the block's top position. The bottom selected row must not be the last row.
    ''' </summary>
    Public Sub Down()

        Try
            BeginOperation()
            Me.Sheets.Reentrant = False

            Dim row As Integer
            Dim selectZoneName As ZoneNameEntity
            Dim index As Integer
            Dim zoneNames As ZoneNameCollection = Nothing

            '店舗コレクション取得
            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    zoneNames = Settings.ZoneNameSetting.FloorNames
                Case ZoneNameItems.Area
                    zoneNames = Settings.ZoneNameSetting.AreaNames
                Case ZoneNameItems.MonthlyReportTenant
                    zoneNames = Settings.ZoneNameSetting.MonthlyReportTenants
                Case ZoneNameItems.Tenant
                    zoneNames = Settings.ZoneNameSetting.TenantNames
            End Select

            '開始行、終了行
            index = Me.Sheets.GetSelectedTopRow()
            row = Me.Sheets.GetSelectedBottomRow()

            '入れ替え対象店舗取得
            selectZoneName = CType(Me.Sheets.Rows(row + 1).Tag, ZoneNameEntity)
            '移動
            zoneNames.Remove(selectZoneName)
            ' For example, with a selection of 1 to 2, the entity at 3 is removed and inserted at
            ' 1, so the old 1 and 2 shift to 2 and 3.
            zoneNames.Insert(index, selectZoneName)

            ' Rewrites the rows from the old top row through the row below the old selection. The
            ' selection then moves one row down.
            For i As Integer = index To row + 1
                Me.SetData(i, zoneNames(i))
            Next

            Me.Sheets.ActivePosition = New Position(Me.Sheets.ActivePosition.Column, index + 1)
            Me.Sheets.UIReSelection(New Range(0, index + 1, Me.Sheets.MaxColumns - 1, row + 1, RangeStyle.Row))

        Finally
            Me.Sheets.Reentrant = True
            EndOperation()
        End Try

    End Sub

    ''' <summary>
    ''' シートデータ設定
    ''' </summary>
    Public Overrides Sub SetValue()

        Try
            BeginOperation()
            Me.Sheets.Reentrant = False
            _isRun = True

            Dim count As Integer
            Dim row As Integer
            Dim rowIndex As Integer
            ' If the kind matches none of the cases below, this empty collection is used and the
            ' sheet stays empty.
            Dim zoneNames As New ZoneNameCollection()
            Dim zoneName As ZoneNameEntity

            ' Clears all rows first, so the sheet is rebuilt entirely from the collection.
            Me.Sheets.MaxRows = 0

            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    zoneNames = Settings.ZoneNameSetting.FloorNames
                Case ZoneNameItems.Area
                    zoneNames = Settings.ZoneNameSetting.AreaNames
                Case ZoneNameItems.MonthlyReportTenant
                    zoneNames = Settings.ZoneNameSetting.MonthlyReportTenants
                Case ZoneNameItems.Tenant
                    zoneNames = Settings.ZoneNameSetting.TenantNames
            End Select

            ' Applies the configured byte limit to the name column (column 1) before any data is
            ' loaded.
            ChangeInputLimit(1)

            count = zoneNames.Count - 1

            ' Adds one row per entity, in collection order. This sets up the row index to
            ' collection index alignment that Up, Down and Insert depend on.
            For i As Integer = 0 To count
                Me.Sheets.MaxRows += 1
                rowIndex = Me.Sheets.MaxRows - 1
                zoneName = zoneNames(i)

                Me.SetData(rowIndex, zoneName)

            Next

            ' Floor and area sheets hide both extra columns. A monthly-report tenant sheet shows
            ' only the tally classification (column 2), and a tenant sheet shows only the
            ' monthly-report tenant link (column 3).
            Select Case _zoneNameItem
                Case ZoneNameItems.Floor,
                    ZoneNameItems.Area
                    Me.Sheets.Columns(3).Hidden = True
                    Me.Sheets.Columns(2).Hidden = True
                Case ZoneNameItems.MonthlyReportTenant
                    Me.Sheets.Columns(3).Hidden = True
                    Me.Sheets.Columns(2).Hidden = False
                Case ZoneNameItems.Tenant
                    Me.Sheets.Columns(3).Hidden = False
                    Me.Sheets.Columns(2).Hidden = True
            End Select

            ' アクティブセル位置の設定
            If Me.Sheets.MaxRows > 0 Then
                ' Puts the cursor on the name cell of the first row. When the sheet is empty, the
                ' active position is left as it is.
                Me.Sheets.ActivePosition = New Position(1, 0)
            End If

            ' Runs after all Tags are set, because it reads the Tag of every row.
            ChangeMonthlyReportTenantItem()

        Finally
            _isRun = False
            Me.Sheets.Reentrant = True
            EndOperation()
        End Try

    End Sub

    ''' <summary>
    ''' Binds the entity to the row through its Tag, and writes the row header and all five cells
    ''' from it. Up, Down and SetValue use this to redraw a row.
    ''' </summary>
    Private Sub SetData(ByVal row As Integer, ByVal zoneName As ZoneNameEntity)
        Me.Sheets.Rows(row).Tag = zoneName
        Me.Sheets.RowHeaders(0, row).Caption = zoneName.No.ToString()
        Me.Sheets.SetValue(0, row, zoneName.No)
        Me.Sheets.SetValue(1, row, zoneName.Name)
        Me.Sheets.SetValue(3, row, zoneName.MonthlyReportTenantNo)
        Me.Sheets.SetValue(2, row, zoneName.TallyClassification)
        Me.Sheets.SetValue(4, row, zoneName.ListDisplayValidity)
    End Sub

    ''' <summary>
    ''' 番号ソート
    ''' </summary>
    Public Overrides Sub Sort()
        Try
            BeginOperation()

            ' This reorders only the sheet rows. The collection order is not changed here.
            Dim items As New SortItem(11, False, SortOrder.Ascending)

            Me.Sheets.Sort(New SortItem() {items})

        Finally
            EndOperation()
        End Try
    End Sub

    ''' <summary>
    ''' Orders row ranges by their top row for Array.Sort in Remove. For example, ranges starting at
    ''' rows 7 and 3 give 7 - 3 = 4, so the range at row 3 sorts first.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim x1 As Range = CType(x, Range)
        Return (x1.TopRow - CType(y, Range).TopRow)
    End Function

#End Region

#Region " プライベート メソッド "

    ''' <summary>入力制限文字数変更</summary>
    ''' <param name="column">列インデックス</param>
    ''' <remarks>入力制限文字数変更処理です。</remarks>
    Private Sub ChangeInputLimit(ByVal column As Integer)
        With Me.Sheets
            ' When the sheet is not on a form, an empty form name is used for the lookup.
            Dim formName As String = If(Me.Sheets.FindForm IsNot Nothing, Me.Sheets.FindForm.Name, "")
            ' The limit is looked up by form name, sheet name, column index, "*" and the numeric
            ' zone kind, so each kind can have its own limit. If no entry is found, the editor is
            ' left unchanged.
            Dim inputLimit As SheetInputEntity = .SheetSetting.GetInputLimit(formName, Me.Sheets.Name, _
            Convert.ToString(column), "*", Convert.ToString(CInt(_zoneNameItem)))
            If inputLimit Is Nothing Then Exit Sub

            ' The column's editor must be a TextEditor, or the cast throws.
            Dim editor As TextEditor = _
                CType(Me.Sheets.Columns(column).Editor, TextEditor)

            editor.MaxLength = inputLimit.LimitInputByte
            ' With LengthAsByte set, MaxLength counts bytes rather than characters.
            editor.LengthAsByte = True
            Me.Sheets.Columns(column).Editor = editor

        End With
    End Sub

#End Region

#Region " パブリック メソッド "

    ''' <summary>月報店舗項目の表示変更処理です。</summary>
    Public Sub ChangeMonthlyReportTenantItem()

        ' Only the tenant sheet has a monthly-report tenant column to fill.
        If _zoneNameItem <> ZoneNameItems.Tenant Then
            Exit Sub
        End If

        With Me.Sheets
            Dim tenantColumn As Column = .Columns(3)                    'テナント設定のテナントの関連付け列。
            ' Works on a clone of the column's combo editor, and assigns it back once its items
            ' have been rebuilt.
            Dim cell As SuperiorComboEditor = CType(Me.Sheets.CloneEditor(tenantColumn), SuperiorComboEditor)

            ' With ValueAsIndex off, a cell's value is the item Value, which is the monthly-report
            ' tenant number, and not the item's position in the list.
            cell.ValueAsIndex = False
            Dim comboItems As New List(Of ComboItem)
            ' The first existing item is kept as the leading entry. The editor must therefore
            ' already contain at least one item.
            comboItems.Add(cell.Items(0).Clone())

            For Each monthlyReportTenant As ZoneNameEntity In Settings.ZoneNameSetting.MonthlyReportTenants
                ' Monthly-report tenants whose display validity is None are left out of the
                ' choices.
                If monthlyReportTenant.ListDisplayValidity <> ListDisplays.None Then
                    Dim newItem As New ComboItem()
                    newItem.Content = monthlyReportTenant.Name
                    newItem.Value = monthlyReportTenant.No

                    comboItems.Add(newItem)
                End If
            Next
            cell.Items.Clear()
            cell.Items.AddRange(comboItems.ToArray())

            '値を月報店舗コンボアイテムに移し変える。
            .Columns(3).Editor = cell  '設定した新しいセルを取り込み。
            Dim zoneName As ZoneNameEntity
            ' Writes each row's link number again, so the cells match the items of the new editor.
            ' Every row must have an entity in its Tag.
            For i As Integer = 0 To .Rows.Count - 1
                zoneName = CType(.Rows(i).Tag, ZoneNameEntity)
                .SetValue(tenantColumn.Index, i, zoneName.MonthlyReportTenantNo)
            Next
            tenantColumn.Enabled = True

        End With

    End Sub

    ''' <summary>
    ''' Returns the smallest positive number not used by any entry of the current kind, searching
    ''' upward from 1. For example, existing numbers {1, 2, 4} give 3.
    ''' </summary>
    Private Function GetNewNo() As Integer
        Dim zoneNames As ZoneNameCollection = Nothing

        Select Case _zoneNameItem
            Case ZoneNameItems.Floor
                zoneNames = Settings.ZoneNameSetting.FloorNames
            Case ZoneNameItems.Area
                zoneNames = Settings.ZoneNameSetting.AreaNames
            Case ZoneNameItems.MonthlyReportTenant
                zoneNames = Settings.ZoneNameSetting.MonthlyReportTenants
            Case ZoneNameItems.Tenant
                zoneNames = Settings.ZoneNameSetting.TenantNames
        End Select

        Dim newNo As Integer = 1
        Do While True
            Dim flg As Boolean = False
            For Each zoneName As ZoneNameEntity In zoneNames
                If newNo = zoneName.No Then
                    flg = True
                    Exit For
                End If
            Next
            If flg = False Then
                Return newNo
            End If
            newNo += 1
        Loop
    End Function

    ''' <summary>
    ''' Picks a new number by cycling after the last number issued, instead of taking the smallest
    ''' gap. Numbers stay within 1 to the kind's limit.
    ''' </summary>
    Private Function GetNumberingNo() As Integer
        Dim zoneNames As ZoneNameCollection = Nothing
        Dim zoneNameLastValue As Integer = 0
        Select Case _zoneNameItem
            Case ZoneNameItems.Floor
                zoneNames = Settings.ZoneNameSetting.FloorNames
                zoneNameLastValue = Settings.OptionSetting.LastFloorNameNo
            Case ZoneNameItems.Area
                zoneNames = Settings.ZoneNameSetting.AreaNames
                zoneNameLastValue = Settings.OptionSetting.LastAreaNameNo
            Case ZoneNameItems.MonthlyReportTenant
                zoneNames = Settings.ZoneNameSetting.MonthlyReportTenants
                zoneNameLastValue = Settings.OptionSetting.LastMonthlyReportTenantNameNo
            Case ZoneNameItems.Tenant
                zoneNames = Settings.ZoneNameSetting.TenantNames
                zoneNameLastValue = Settings.OptionSetting.LastTenantNameNo
        End Select

        Dim nowList As New List(Of Integer)
        For Each zoneName As ZoneNameEntity In zoneNames
            ' For an Integer, comparing with Nothing means comparing with 0, so entries numbered 0
            ' are not counted as taken.
            If zoneName.No <> Nothing Then
                nowList.Add(zoneName.No)
            End If
        Next

        Dim newNo As Integer = 0
        Dim maxLimit As Integer = 0

        '最大数
        maxLimit = _maxNameCount(_zoneNameItem)

        ' Once the last number has reached the limit, the search wraps to start again at 1.
        If zoneNameLastValue >= maxLimit Then
            zoneNameLastValue = 0
        End If

        ' First searches from last + 1 up to the limit, then from 1 up to last. For example, with
        ' a limit of 32, a last number of 5 and numbers 6 and 8 taken, the result is 7.
        For tmpNo As Integer = zoneNameLastValue + 1 To maxLimit
            If Not nowList.Contains(tmpNo) Then
                newNo = tmpNo
                Exit For
            End If
        Next

        If newNo = Nothing Then
            For tmpNo As Integer = 1 To zoneNameLastValue
                If Not nowList.Contains(tmpNo) Then
                    newNo = tmpNo
                    Exit For
                End If
            Next
        End If

        ' When no number is free, the result is 0 and the recorded last number is left unchanged.
        If newNo = Nothing Then
            Return Nothing
        End If

        ' Records the chosen number, so the next call continues the search after it.
        Select Case _zoneNameItem
            Case ZoneNameItems.Floor
                Settings.OptionSetting.LastFloorNameNo = newNo
            Case ZoneNameItems.Area
                Settings.OptionSetting.LastAreaNameNo = newNo
            Case ZoneNameItems.MonthlyReportTenant
                Settings.OptionSetting.LastMonthlyReportTenantNameNo = newNo
            Case ZoneNameItems.Tenant
                Settings.OptionSetting.LastTenantNameNo = newNo
        End Select

        Return newNo

    End Function

    ''' <summary>
    ''' Renumbers every row as 1 to n in sheet order, and returns a map from each old number to its
    ''' new one. For example, rows numbered 5, 2 and 9 become 1, 2 and 3, and the map is {5:1, 2:2,
    ''' 9:3}. If two rows share an old number, Dictionary.Add throws.
    ''' </summary>
    Public Function AgainAllNumberingNo() As Dictionary(Of Integer, Integer)
        Try
            Me.Sheets.BeginOperation()
            Me.Sheets.Reentrant = False

            Dim maxNo As Integer = 0
            Dim returnList As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

            For row As Integer = 0 To Me.Sheets.MaxRows - 1
                Dim zoneName As ZoneNameEntity = CType(Me.Sheets.Rows(row).Tag, ZoneNameEntity)
                returnList.Add(zoneName.No, row + 1)

                zoneName.No = row + 1

                '行ヘッダー
                Me.Sheets.RowHeaders(0, row).Caption = zoneName.No.ToString()
                '列の設定 ゾーン番号
                Me.Sheets.SetValue(0, row, zoneName.No)
                maxNo = zoneName.No
            Next

            ' The last number issued becomes the highest new number, or 0 for an empty sheet. This
            ' makes GetNumberingNo continue from the end.
            Select Case _zoneNameItem
                Case ZoneNameItems.Floor
                    Settings.OptionSetting.LastFloorNameNo = maxNo
                Case ZoneNameItems.Area
                    Settings.OptionSetting.LastAreaNameNo = maxNo
                Case ZoneNameItems.MonthlyReportTenant
                    Settings.OptionSetting.LastMonthlyReportTenantNameNo = maxNo
                    ' Tenants are repointed through the map, so their links follow the renumbered
                    ' monthly-report tenants.
                    ChangeMonthlyReportTenantNo(returnList)
                Case ZoneNameItems.Tenant
                    Settings.OptionSetting.LastTenantNameNo = maxNo
            End Select

            Return returnList
        Finally
            Me.Sheets.Reentrant = True
            Me.Sheets.EndOperation()
        End Try
    End Function

    ''' <summary>
    ''' Checks a multi-row copy in advance, before any row is added. The ApplicationException
    ''' carries the message to show.
    ''' </summary>
    Public Sub CheckCopy(ByVal zoneName As String)
        CheckMaxZoneName(zoneName)

        Dim startRow As Integer = Me.Sheets.GetSelectedTopRow() '選択範囲開始行インデックス
        Dim endRow As Integer = Me.Sheets.GetSelectedBottomRow() '選択範囲終了行インデックス

        ' The remaining capacity must cover the number of selected rows. For example, with a limit
        ' of 32, 30 rows and 3 rows selected, 2 is less than 3, so the check throws.
        If GetMaxZoneName - Me.Sheets.MaxRows < endRow - startRow + 1 Then
            Throw New ApplicationException(Me.GetMessage(MessageID.M276, zoneName))
        End If

        Dim incrementZoneName As String
        For i As Integer = startRow To endRow
            ' Checks that the incremented name of each selected row still fits the length limit of
            ' the name column.
            incrementZoneName = Me.Sheets.GetText(1, i)
            incrementZoneName = GetIncrementZoneName(incrementZoneName)
            If Not Me.CheckStringLength(1, incrementZoneName) Then
                Throw New ApplicationException(Me.GetMessage(MessageID.M231))
            End If
        Next
    End Sub

    Public Sub CheckMaxZoneName(ByVal zoneName As String)
        ' Throws once the sheet already holds as many rows as the limit for its kind.
        If Me.Sheets.MaxRows >= _maxNameCount(_zoneNameItem) Then
            Throw New ApplicationException(Me.GetMessage(MessageID.M276, zoneName))
        End If
    End Sub

    ''' <summary>
    ''' A tenant whose link is found in the map gets the new number. Any other tenant, including one
    ''' with no link, is set to 0.
    ''' </summary>
    Public Sub ChangeMonthlyReportTenantNo(ByVal changeNoList As Dictionary(Of Integer, Integer))
        For Each tenantName As ZoneNameEntity In Settings.ZoneNameSetting.TenantNames
            If changeNoList.ContainsKey(tenantName.MonthlyReportTenantNo) Then
                tenantName.MonthlyReportTenantNo = changeNoList(tenantName.MonthlyReportTenantNo)
            Else
                tenantName.MonthlyReportTenantNo = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Collects the names already in use for this kind, then applies IncrementString repeatedly
    ''' until the result is not among them.
    ''' </summary>
    Public Function GetIncrementZoneName(ByVal name As String) As String
        Dim nowList As New List(Of String)
        Select Case _zoneNameItem
            Case ZoneNameItems.Floor
                nowList.AddRange(Settings.ZoneNameSetting.FloorNames.GetZoneNames)
            Case ZoneNameItems.Area
                nowList.AddRange(Settings.ZoneNameSetting.AreaNames.GetZoneNames)
            Case ZoneNameItems.MonthlyReportTenant
                nowList.AddRange(Settings.ZoneNameSetting.MonthlyReportTenants.GetZoneNames)
            Case ZoneNameItems.Tenant
                nowList.AddRange(Settings.ZoneNameSetting.TenantNames.GetZoneNames)
        End Select

        Dim newZoneName As String = PSC.Framework.Util.StringUtils.IncrementString(name)
        Do While nowList.Contains(newZoneName)
            newZoneName = PSC.Framework.Util.StringUtils.IncrementString(newZoneName)
        Loop
        Return newZoneName
    End Function

#End Region

    Public Sub SetAutoTenantName()

        ' The current list is replaced by the new tenants. The last tenant number ends as the highest
        ' monthly-report tenant number, or 0 if there are none.
        Settings.OptionSetting.LastTenantNameNo = 0
        Settings.ZoneNameSetting.TenantNames.Clear()

        Dim newTenantName As ZoneNameEntity
        ' Creates one tenant for each monthly-report tenant, including those whose display
        ' validity is None. Each new tenant takes the same number and name, and is linked to that
        ' monthly-report tenant.
        For Each monthlyReportTenant As ZoneNameEntity In Settings.ZoneNameSetting.MonthlyReportTenants
            newTenantName = New ZoneNameEntity
            newTenantName.No = monthlyReportTenant.No
            newTenantName.Name = monthlyReportTenant.Name
            newTenantName.MonthlyReportTenantNo = monthlyReportTenant.No

            Settings.ZoneNameSetting.TenantNames.Add(newTenantName)

            If Settings.OptionSetting.LastTenantNameNo < monthlyReportTenant.No Then
                Settings.OptionSetting.LastTenantNameNo = monthlyReportTenant.No
            End If
        Next

        ' Reloads the sheet from the collection of this sheet's own kind. The rebuilt tenants are
        ' only shown when this is the tenant sheet.
        SetValue()

    End Sub

End Class
End Namespace
