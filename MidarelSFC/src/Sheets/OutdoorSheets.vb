' Keeps an outdoor-unit grid and the Settings.OutdoorSettings list in step. Each outdoor row
' carries its OutdoorSetting in Row.Tag, and disabled rows without such a tag that follow it hold
' the extra models of a combined unit, linked back to it through column 10. Add, Insert, Copy and
' Remove change both the grid and the list inside BeginOperation/EndOperation. They then renumber
' the priority column 11 through NumberingModelID and, for WEB systems, the serial column 9
' through NumberingSerialNo. The shared _isRun flag suppresses that renumbering during bulk work,
' so every method that sets it clears it again in Finally. The server, interface and power-meter
' combos are rebuilt from the server settings that the current SystemType selects, and the Check
' methods throw localized exceptions when unit counts pass their limits.
Option Strict On
Option Explicit On

Imports PSC.Framework.Util
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Manager
Imports PSC.Framework.Common
Imports PSC.Framework.UI.Forms
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.UI.Forms.Messages
Imports Midarel.SFC.UI.Forms.Control
Imports PSC.Framework.UI.Forms.ElTabelle.Extensions
Imports Midarel.Common.Util
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors

Namespace Sheets

    ''' <summary>
    ''' Sheet handler for outdoor units. Its IComparer implementation orders selection ranges by top
    ''' row so that Remove can delete them top-down.
    ''' </summary>
    Public Class OutdoorSheets
        Inherits AbstractSheets
        Implements IComparer


#Region "フィールド"

        ''' <summary> タッチパネルの最大屋外機台数（全台数） </summary>
        Private Const OutdoorMaxUnit As Integer = 2048
        ''' <summary> 中計タッチパネルの最大屋外機台数（全台数） </summary>
        Private Const OutdoorMaxUnitTsc As Integer = 512
        ''' <summary> コンプライアントの最大屋外機台数（全台数） </summary>
        Private Const OutdoorMaxUnitCm As Integer = 128

        ''' <summary> タッチパネルの最大屋外機台数（親台数） </summary>
        Private Const OutdoorMaxParentUnit As Integer = 48
        ''' <summary> 中計タッチパネルの最大屋外機台数（親台数） </summary>
        Private Const OutdoorMaxParentUnitTsc As Integer = 24
        ''' <summary> コンプライアントの最大屋外機台数（親台数） </summary>
        Private Const OutdoorMaxParentUnitCm As Integer = 48
        ''' <summary>
        ''' Parent-unit limit that MaxParentUnit returns for BACnet systems.
        ''' </summary>
        Private Const OutdoorMaxParentUnitBac As Integer = 64

        ''' <summary> タッチパネルの最大屋外機台数（屋外機番号） </summary>
        Private Const OutdoorMaxSerialNo As Integer = 512

        '''<summary>タッチパネルの屋外機台数（中計） </summary>
        Private Const OutdoorMaxSerialNoTsc As Integer = 512

        ''' <summary>
        ''' Serial-number ceiling that NumberingSerialNoMissingTsc uses instead of
        ''' OutdoorMaxSerialNoTsc when CheckTouchScreenNewVersion is true; in that case the reserved
        ''' numbers are not excluded either.
        ''' </summary>
        Private Const OutdoorMaxSerialNoTscCT As Integer = 192
        ''' <summary> コンプライアントの屋外機台数（屋外機番号） </summary>
        Private Const OutdoorMaxSerialNoCm As Integer = 48

        ''' <summary>
        ''' Serial-number ceiling for BACnet in NumberingSerialNoMissing.
        ''' </summary>
        Private Const OutdoorMaxSerialNoBac As Integer = 67

        ''' <summary> ユーザー定義室内機台数たVRF用予約 </summary>
        Private Const OutdoorNoGeneralPurpose As Integer = 62

        ''' <summary>
        ''' Reserved number added to each server's used list in the serial numbering methods, so no
        ''' outdoor row is auto-assigned it; CheckOutdoorNo reports it, together with 61 and 62, as
        ''' reserved.
        ''' </summary>
        Private Const OutdoorNoHeatExchange As Integer = 63

        ''' <summary>
        ''' Reserved number kept out of auto-numbering together with OutdoorNoGeneralPurpose and
        ''' OutdoorNoHeatExchange.
        ''' </summary>
        Private Const OutdoorNoCustomIndoor As Integer = 61

        ''' <summary>
        ''' Hard limit per server-and-interface pair. CheckCopy and CheckInterfaceCount throw when a
        ''' pair would hold more outdoor settings than this.
        ''' </summary>
        Private Const OutdoorMaxSameLine As Integer = 24

        ''' <summary>
        ''' Soft threshold per server-and-interface pair. Above it, CheckCopy returns a caution
        ''' message instead of throwing.
        ''' </summary>
        Private Const OutdoorCautionCount As Integer = 16

        ''' <summary> 行が動的に変更している場合、たとえば、コピー/貼付時、追加時、削除時など、をフラグする </summary>
        Private Shared _isRun As Boolean = False

#End Region

#Region "屋外機台数"

        ''' <summary>
        ''' Indexer giving the maximum number of outdoor settings for the current SystemType;
        ''' serverIndex matters only for IG, where it picks the intelligent server whose interface
        ''' count scales the limit. Touch-screen types allow OutdoorMaxParentUnitTsc per configured
        ''' interface, the compliant family gets a fixed 48, BACnet 64, and the two MultiRemote
        ''' types read the limit from their system-model defaults. Any other type falls through to
        ''' OutdoorMaxParentUnit. CheckMaxOutdoor, CheckCopy and NumberingSerialNoMissing read this
        ''' value.
        ''' </summary>
        Default Public ReadOnly Property MaxParentUnit(ByVal serverIndex As Integer) As Integer
            Get
                Select Case Settings.SystemType
                    Case SystemTypes.IG  'IG
                        ' Example: an intelligent server with 2 configured interfaces gives 24 × 2
                        ' = 48.
                        Return Me.OutdoorMaxParentUnitTsc * Settings.IntelligentServerSettings(serverIndex).TcsNetCount

                    Case SystemTypes.CSC, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: CSC's branch (the controller, which their file manager writes)
                        Return Me.OutdoorMaxParentUnitTsc * Settings.ControllerSetting.TcsNetCount

                    Case Else
                        If Settings.SystemType = SystemTypes.CSM OrElse _
                           Settings.SystemType = SystemTypes.CSML OrElse _
                           Settings.SystemType = SystemTypes.Simple OrElse _
                           Settings.SystemType = SystemTypes.Simplel Then
                            Return OutdoorMaxParentUnitCm
                        End If

                        If Settings.SystemType = SystemTypes.BACnet Then
                            Return OutdoorMaxParentUnitBac
                        End If

                        ' MultiRemote and MultiRemote70 take the limit from the default record for
                        ' the configured SystemType and SystemModelNo instead of a constant.
                        If Settings.SystemType = SystemTypes.MultiRemote Then
                            Dim sys As New SystemModelDefaultManager
                            Dim systemModel As Entity.SystemModelDefault = sys.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)
                            Return systemModel.MaximumAllOutdoorCount
                        End If

                        If Settings.SystemType = SystemTypes.MultiRemote70 Then
                            Dim sys As New SystemModelDefaultManager
                            Dim systemModel As Entity.SystemModelDefault = sys.GetSystemModelDefault(Settings.SystemType, Settings.SystemModelNo, True)
                            Return systemModel.MaximumAllOutdoorCount
                        End If

                End Select

                ' WEB and any type not matched above end here.
                Return OutdoorMaxParentUnit
            End Get
        End Property

#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' コントロールを初期化します。
        ''' </summary>
        ''' <param name="sheets">初期化するコントロール</param>
        ''' <param name="settings">データ初期化のためのデータソース</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Midarel.Entity.Settings)
            MyBase.New(sheets, settings)
        End Sub

#End Region

#Region "行追加"

        ''' <summary>
        ''' 行を追加します。
        ''' </summary>
        Public Overrides Sub Add()
            ' Appends one blank outdoor row at the bottom and a new OutdoorSetting at the end of
            ' Settings.OutdoorSettings, so appended rows keep the sheet and the list in the same
            ' order. The Finally pairs EndOperation with BeginOperation even if a combo rebuild
            ' throws.
            Try
                Me.BeginOperation()

                Dim uiRowIndex As Integer
                Me.Sheets.MaxRows += 1
                uiRowIndex = Me.Sheets.MaxRows - 1

                ' Focus goes to the first editable column, which is column 1 when
                ' ChangeOutdoorHidden has hidden the server column 0.
                If Me.Sheets.Columns(0).Hidden Then
                    Me.Sheets.ActivePosition = New Position(1, uiRowIndex)
                Else
                    Me.Sheets.ActivePosition = New Position(0, uiRowIndex)
                End If

                Dim outdoor As New Midarel.Entity.OutdoorSetting()
                Settings.OutdoorSettings.Add(outdoor)
                ' The Tag is how every other method tells an outdoor row from a combined-model
                ' child row, so it must be set before the combo rebuilds below.
                Sheets.Rows(Sheets.MaxRows - 1).Tag = outdoor

                ' WEB gets a server default and the file-write flag here; the other types also get
                ' the interface list.
                Select Case Settings.SystemType
                    Case SystemTypes.WEB
                        ' WEB without a permitted integration server offers only server 0 (see
                        ' ChangeServerItemsWebBased). With exactly one gateway the only choice is
                        ' 1. With several gateways the server cell is left for the user.
                        If Settings.SystemSetting.IntegrationServer <> Permissions.Permit Then
                            Me.Sheets.SetValue(0, uiRowIndex, 0)
                        Else
                            If Settings.SystemSetting.GatewayCount = 1 Then
                                Me.Sheets.SetValue(0, uiRowIndex, 1)
                            End If
                        End If
                        Me.Sheets.SetValue(8, uiRowIndex, outdoor.FileWrite)

                    Case Else
                        ' IG, MultiRemote and single-gateway BACnet default to server 1, matching
                        ' the 1-based server lists built by ChangeServerItems; other types take
                        ' the new entity's Server value.
                        If Settings.SystemType = SystemTypes.IG Then
                            Me.Sheets.SetValue(0, uiRowIndex, 1)

                        ElseIf Settings.SystemType = SystemTypes.BACnet AndAlso _
                            Settings.SystemSetting.GatewayCount = 1 Then

                            Me.Sheets.SetValue(0, uiRowIndex, 1)

                        ElseIf Settings.SystemType = SystemTypes.MultiRemote Then
                            Me.Sheets.SetValue(0, uiRowIndex, 1)
                        Else
                            Me.Sheets.SetValue(0, uiRowIndex, outdoor.Server)
                        End If

                        ' The interface combo is built from the row's entity, so it runs after the
                        ' Tag is set; WEB rows skip it here.
                        Me.ChangeInterfaceItem(uiRowIndex)
                        Me.Sheets.SetValue(8, uiRowIndex, outdoor.FileWrite)
                End Select

                ' The channel combo is built for the new row, and then the priority column is
                ' renumbered. Serial numbers are renumbered here only for WEB; other types receive
                ' them from the NumberingSerialNoMissing methods.
                Me.ChangePowerMeterChannelItem(uiRowIndex)
                Me.NumberingModelID()
                If Settings.SystemType = SystemTypes.WEB Then
                    Me.NumberingSerialNo()
                End If
            Finally
                Me.EndOperation()
            End Try
        End Sub

#End Region

#Region "コピー"
        ''' <summary>
        ''' コピーします。
        ''' </summary>
        Public Overrides Sub Copy()
            ' Duplicates the active row into a new row at the bottom. The source entity is cloned
            ' and appended to Settings.OutdoorSettings, and then the grid cells are copied, so the
            ' copy lands at the end rather than beside its source. Only the active row itself is
            ' copied; its combined-model child rows are not.
            Try
                ' _isRun stays True for the whole copy, so NumberingModelID and the serial
                ' numbering methods return early. Callers such as Copy(count) renumber once
                ' afterwards.
                _isRun = True
                Me.BeginOperation()
                Dim topRowDefaultData As Midarel.Entity.OutdoorSetting
                Dim rowPosition As Position
                Dim newLineNo As Integer

                Me.Sheets.MaxRows += 1
                'コピー元のデータ取得
                topRowDefaultData = CType(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, Midarel.Entity.OutdoorSetting)

                ' The copy's entity comes from the source's Clone; it is appended to the list and
                ' tagged onto the new row.
                Dim targetRowDefaultData As Midarel.Entity.OutdoorSetting = topRowDefaultData.Clone()

                'コピー先のデータを追加
                Settings.OutdoorSettings.Add(targetRowDefaultData)

                'コピー先のTagを作成
                Me.Sheets.Rows(Me.Sheets.MaxRows - 1).Tag = targetRowDefaultData

                ' The new row's channel combo is set up from its tagged entity before the source
                ' cells are copied over the row.
                Me.ChangePowerMeterChannelItem(Me.Sheets.MaxRows - 1)

                ' The range spans every column of the source row, hidden ones included. The format
                ' is copied first and the values second, into column 0 of the new row.
                Dim copyRange As New Range(0, _
                                       Me.Sheets.ActivePosition.Row, _
                                       Me.Sheets.Columns.Count - 1, _
                                       Me.Sheets.ActivePosition.Row)
                rowPosition = New Position(0, Me.Sheets.MaxRows - 1)

                Me.Sheets.Copy(copyRange, rowPosition, DataTransferMode.Format)
                Me.Sheets.Copy(copyRange, rowPosition, DataTransferMode.Value)

                ' When the source unit name ends in a digit, column 5 of the copy becomes
                ' StringUtils.IncrementString of that name; names that are empty, missing or end
                ' in a non-digit keep the copied value. The IsNullOrEmpty test also keeps
                ' Substring from running on an empty string.
                If (Not String.IsNullOrEmpty(topRowDefaultData.UnitName)) AndAlso _
                    NumberUtils.IsNumeric(topRowDefaultData.UnitName.Substring(topRowDefaultData.UnitName.Length - 1, 1)) Then

                    Me.Sheets.SetValue(5, rowPosition.Row, StringUtils.IncrementString(topRowDefaultData.UnitName))
                End If

                newLineNo = topRowDefaultData.LineAddress + 1
                Me.Sheets.SetValue(2, rowPosition.Row, newLineNo)

                Select Case Settings.SystemType
                    ' These types cap the line number at 28; all other types cap it at 32.
                    Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel, SystemTypes.WEB, SystemTypes.BACnet, SystemTypes.MultiRemote, SystemTypes.MultiRemote70
                        If newLineNo >= 29 Then
                            newLineNo = 28
                            Me.Sheets.SetValue(2, rowPosition.Row, newLineNo)
                        End If

                    Case Else
                        If newLineNo >= 33 Then
                            newLineNo = 32
                            Me.Sheets.SetValue(2, rowPosition.Row, newLineNo)
                        End If
                End Select

                ' Setting the serial column 9 to 0 marks the row for NumberingSerialNoMissing,
                ' which fills in only rows whose serial is 0.
                Me.Sheets.SetValue(9, rowPosition.Row, 0)

                ' Focus moves to the new row. It goes to column 1 where column 0 is hidden, and to
                ' MoveToFirstVisibleColumn for BACnet on S34, where ChangeOutdoorHidden hides
                ' column 1 as well. In the branches that set ActivePosition, the copy becomes the
                ' active row, so a following Copy() takes it as its source.
                Select Case Settings.SystemType
                    Case SystemTypes.CSC
                        Me.Sheets.ActivePosition = New Position(1, rowPosition.Row)

                    Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel
                        Me.Sheets.ActivePosition = New Position(1, rowPosition.Row)

                    Case SystemTypes.BACnet
                        If Settings.ServerType = ServerTypes.S34 Then
                            Me.MoveToFirstVisibleColumn(rowPosition.Row)
                        Else
                            Me.Sheets.ActivePosition = New Position(1, rowPosition.Row)

                        End If

                    Case SystemTypes.MultiRemote
                        Me.Sheets.ActivePosition = New Position(1, rowPosition.Row)

                    Case Else
                        Me.MoveToFirstVisibleColumn(rowPosition.Row)

                End Select
            Finally
                ' EndOperation runs before _isRun is cleared, so anything it triggers still sees
                ' the flag set.
                Me.EndOperation()
                _isRun = False
            End Try
        End Sub

        ''' <summary>
        ''' 指定回数コピーします。
        ''' </summary>
        ''' <param name="count">コピー回数</param>
        ''' <remarks>指定回数コピーします。</remarks>
        Public Overloads Overrides Sub Copy(ByVal count As Integer)
            ' Copies each outdoor row in the selected span count times; child rows in the span are
            ' skipped. The row bounds are read once before the loop, and the copies are appended
            ' below them, so new rows are never revisited.
            Try
                Me.BeginOperation()

                ' Sheets.IsRunning is held True for the whole batch and is reset in Finally.
                Me.Sheets.IsRunning = True

                Dim firstRowIndex As Integer
                Dim lastRowIndex As Integer

                firstRowIndex = Me.Sheets.GetSelectedTopRow()
                lastRowIndex = Me.Sheets.GetSelectedBottomRow()

                For rowindex As Integer = firstRowIndex To lastRowIndex
                    If TypeOf Me.Sheets.Rows(rowindex).Tag Is Midarel.Entity.OutdoorSetting Then
                        ' Builds a whole-row range such as "3:3" for sheet row index 2, which is
                        ' why the index is raised by one. Copy() reads its source from
                        ' ActivePosition.Row and in most branches moves ActivePosition to the row
                        ' it created. Repeated calls in the inner loop can therefore copy from the
                        ' latest copy, and unit names and line numbers keep stepping up.
                        Me.Sheets.UIReSelection(New Range(String.Format("{0}:{0}", rowindex + 1)))
                        For i As Integer = 0 To count - 1
                            Copy()
                        Next i
                    End If
                Next

                ' Renumbering runs once here, after each Copy() has cleared _isRun, instead of
                ' once per copy.
                Me.NumberingModelID()
                If Settings.SystemType = SystemTypes.WEB Then
                    Me.NumberingSerialNo()
                End If
            Finally
                Me.Sheets.IsRunning = False
                Me.EndOperation()
            End Try
        End Sub

#End Region

#Region "ユーザー定義室内機へ適用"

        ''' <summary>
        ''' ユーザー定義室内機へコピーできる映射範囲を検査します
        ''' </summary>
        Public Sub CheckRangeInFamily()

            ' Throws an ApplicationException with M225 when the selection holds a combined-model
            ' child row whose parent is not also selected. A child matches a selected outdoor row
            ' whose Server equals the child's column 0 value and whose No equals the child's
            ' column 10 value. Outdoor rows in the selection need no check.
            Dim rowsElements As Range() = DirectCast(Me.Sheets, AbstractSheet).GetSelectedRows()
            Dim oneRow As Range
            Dim checkedRow As Boolean
            Dim subLimit As Integer
            Dim lineAddress As Integer
            Dim subCount As Integer
            Dim rowindex As Integer
            Dim tmpRowIndex As Integer

            ' 行ループ
            For tmpRowIndex = 0 To rowsElements.Length - 1
                oneRow = rowsElements(tmpRowIndex)
                ' columnIndex runs over the row indices of each selected range.
                For columnIndex As Integer = oneRow.TopRow To oneRow.BottomRow
                    If TypeOf Me.Sheets.Rows(columnIndex).Tag Is Midarel.Entity.OutdoorSetting Then
                        Continue For
                    End If

                    ' 該当行のサーバー番号
                    subLimit = CInt(DirectCast(Me.Sheets, AbstractSheet).GetValue(0, columnIndex))

                    '# 該当行のインターフェース番号
                    rowindex = 0
                    Integer.TryParse(DirectCast(Me.Sheets, AbstractSheet).GetText(1, columnIndex), rowindex)

                    '該当行のライン番号
                    lineAddress = CInt(DirectCast(Me.Sheets, AbstractSheet).GetValue(2, columnIndex))

                    ' 親行の番号
                    subCount = CInt(DirectCast(Me.Sheets, AbstractSheet).GetValue(10, columnIndex))

                    ' 親行が選択中
                    checkedRow = False
                    Dim lastRowIndex As Integer
                    ' The selection is re-read and scanned in full for every child row, so the
                    ' work grows with the square of the selected row count.
                    Dim rowsElements2 As Range() = DirectCast(Me.Sheets, AbstractSheet).GetSelectedRows()
                    For lastRow As Integer = 0 To rowsElements2.Length - 1
                        Dim lastRowObj As Range = rowsElements2(lastRow)
                        For lastRowIndex = lastRowObj.TopRow To lastRowObj.BottomRow

                            If TypeOf Me.Sheets.Rows(lastRowIndex).Tag Is Midarel.Entity.OutdoorSetting Then

                                Dim lastRowDefaultData As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(lastRowIndex).Tag, Midarel.Entity.OutdoorSetting)
                                If lastRowDefaultData.Server = subLimit AndAlso _
                                    lastRowDefaultData.No = subCount Then
                                    checkedRow = True
                                    Exit For
                                End If
                            End If
                        Next lastRowIndex

                        If checkedRow Then
                            Exit For
                        End If

                    Next

                    If Not checkedRow Then
                        Throw New ApplicationException(Me.GetMessage(MessageID.M225))
                    End If
                Next columnIndex
            Next tmpRowIndex
        End Sub

#End Region

#Region "屋外機台数チェック"

        ''' <summary>
        ''' 屋外機台数が上限に達していないかチェックします。
        ''' </summary>
        ''' <param name="serverIndex"></param>
        ''' <remarks></remarks>
        Public Sub CheckMaxOutdoor(ByVal serverIndex As Integer)
            ' Throws M288 with the limit once the list already holds max settings, before one more
            ' could be added. Example: with max 48 and 48 settings it throws; with 47 settings it
            ' does not.
            Dim max As Integer = Me.MaxParentUnit(serverIndex)
            If max <= Settings.OutdoorSettings.Count Then
                Throw New ApplicationException(Me.GetMessage(MessageID.M288, max))
            End If
        End Sub

        ''' <summary>
        ''' ペーストチェック
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CheckCopy(ByVal serverIndex As Integer) As String

            ' Validates a pending copy of the selected rows and returns either an empty string or
            ' a caution message; hard limits throw. CheckRangeInFamily runs first, so a child
            ' selected without its parent fails before any counting.
            Me.CheckRangeInFamily()

            Dim message As String = String.Empty

            ' The text chosen here (M273 or M272) is used only as an argument of the M274 and M283
            ' messages.
            Dim url As String = String.Empty
            Select Case Settings.SystemType
                Case SystemTypes.IG, SystemTypes.CSC, SystemTypes.BACnet, SystemTypes.MultiRemote
                    url = Me.GetMessage(MessageID.M273)
                Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel
                    url = Me.GetMessage(MessageID.M272)
                Case Else
                    url = Me.GetMessage(MessageID.M272)
            End Select

            Dim downRowIndex As Integer = Me.Sheets.GetSelectedTopRow()
            Dim bottomRowIndex As Integer = Me.Sheets.GetSelectedBottomRow()
            Dim rowCount As Integer = 0
            Dim maxOutdoor As Integer = Me.MaxParentUnit(serverIndex)
            Dim key As String
            Dim rows As Dictionary(Of String, Integer)
            Dim outdoor As Midarel.Entity.OutdoorSetting
            rows = New Dictionary(Of String, Integer)

            ' Only the single span from the top selected row to the bottom selected row is
            ' scanned, and each outdoor row in it counts once.
            For i As Integer = downRowIndex To bottomRowIndex
                If TypeOf Me.Sheets.Rows(i).Tag Is Midarel.Entity.OutdoorSetting Then
                    rowCount += 1

                    ' The total is checked as each row is counted. Example: with a limit of 48 and
                    ' 46 existing settings, the third selected outdoor row gives 49 and throws.
                    If maxOutdoor < (Settings.OutdoorSettings.Count + rowCount) Then
                        Throw New ApplicationException(Me.GetMessage(MessageID.M288, maxOutdoor))
                    End If

                    outdoor = CType(Me.Sheets.Rows(i).Tag, Midarel.Entity.OutdoorSetting)

                    ' CheckIncrementStringLength is asked about column 5 and the source's
                    ' UnitName, the value that Copy() increments; a False result throws M231.
                    If Not Me.CheckIncrementStringLength(5, outdoor.UnitName) Then
                        Throw New ApplicationException(Me.GetMessage(MessageID.M231))
                    End If

                    ' Rows are tallied under a "Server,InterfaceNo" key such as "1,2" so they can
                    ' be added to the existing totals per interface below.
                    key = String.Format("{0},{1}", outdoor.Server, outdoor.InterfaceNo)

                    If rows.ContainsKey(key) Then
                        rows(key) += 1
                    Else
                        rows.Add(key, 1)
                    End If
                End If
            Next

            Dim numericList As String()
            Dim rowCount2 As Integer
            For Each key In rows.Keys
                numericList = key.Split(","c)
                ' Existing settings on that server and interface, plus the selected rows with that
                ' key, are compared with both limits. Example: 23 existing and 2 selected make 25,
                ' which is above 24 and throws M274. 15 existing and 2 selected make 17, which is
                ' above 16 and sets the M283 caution. When several keys pass the caution
                ' threshold, the message from the last key examined is returned.
                rowCount2 = Settings.OutdoorSettings.GetOutdoorListToInterface(Convert.ToInt32(numericList(0)), Convert.ToInt32(numericList(1))).Count
                If (rowCount2 + rows(key)) > Me.OutdoorMaxSameLine Then
                    Throw New ApplicationException(Me.GetMessage(MessageID.M274, url, Me.OutdoorMaxSameLine))
                End If
                If (rowCount2 + rows(key)) > Me.OutdoorCautionCount Then
                    message = Me.GetMessage(MessageID.M283, url, Me.OutdoorCautionCount, 17)
                End If
            Next

            ' Empty when no interface passes the caution threshold.
            Return message
        End Function

        ''' <summary>
        ''' 行を削除します。
        ''' </summary>
        Public Overrides Sub Remove()
            ' Deletes every selected outdoor row, its combined-model child rows and its entity in
            ' Settings.OutdoorSettings, and then renumbers.
            Try
                Me.BeginOperation()

                Me.Sheets.IsRunning = True

                Dim rowsElement As Range() = DirectCast(Me.Sheets, AbstractSheet).GetSelectedRows()
                ' Sorting by TopRow through Compare makes the ranges run top-down. The offset sum
                ' below relies on this, because each deletion only shifts rows that come later in
                ' the sort.
                Array.Sort(rowsElement, Me)
                Dim sum As Integer = 0

                For Each selectedRange As Range In rowsElement
                    For rowindex As Integer = selectedRange.TopRow To selectedRange.BottomRow
                        ' sum counts the rows already removed above, so rowindex - sum maps an
                        ' original selected index to its current position. Example: rows 2 to 5
                        ' are selected and row 2 has children at 3 and 4. Deleting row 2 removes
                        ' three rows, sum becomes 3, rowindex jumps to 4 and then 5, and old row 5
                        ' is found at 5 - 3 = 2.
                        Dim targetRow As Row = Me.Sheets.Rows(rowindex - sum)
                        ' Children are removed first, while the parent's index is still valid. The
                        ' returned count feeds both the offset and the skip below.
                        Dim rowCount As Integer = Me.DeleteCombinatedModel(targetRow.Index)
                        Dim outdoor As Midarel.Entity.OutdoorSetting = CType(targetRow.Tag, Midarel.Entity.OutdoorSetting)
                        Settings.OutdoorSettings.Remove(outdoor)

                        Me.Sheets.RemoveRow(targetRow.Index, 1, False)
                        sum += rowCount + 1

                        ' Advances past as many original indices as children were removed, so
                        ' those children are not handled again as selected rows.
                        rowindex += rowCount
                    Next rowindex
                Next

                Me.NumberingModelID()
                If Settings.SystemType = SystemTypes.WEB Then
                    Me.NumberingSerialNo()
                End If
            Finally
                Me.Sheets.IsRunning = False
                Me.EndOperation()
            End Try
        End Sub



#End Region

#Region "行挿入"

        ''' <summary>
        ''' 行を挿入します。
        ''' </summary>
        Public Overrides Sub Insert()
            ' Inserts a blank row above the active row. A new OutdoorSetting goes into
            ' Settings.OutdoorSettings at the index of the active row's entity, so the list keeps
            ' the sheet's order. The active row's Tag is read as an OutdoorSetting and located in
            ' the list.
            Try
                Me.BeginOperation()

                '選択している行のデータを取得します
                Dim targetRowData As Midarel.Entity.OutdoorSetting = _
                    CType(Me.Sheets.Rows(Me.Sheets.ActivePosition.Row).Tag, Midarel.Entity.OutdoorSetting)
                Dim tagIndex As Integer
                Dim targetDefaultData As Midarel.Entity.OutdoorSetting
                Dim uiRowIndex As Integer

                '挿入位置を決定します
                uiRowIndex = Me.Sheets.ActivePosition.Row

                '行挿入
                Me.Sheets.InsertRow(uiRowIndex, False)

                '先頭列にフォーカス
                If Me.Sheets.Columns(0).Hidden Then
                    Me.Sheets.ActivePosition = New Position(1, uiRowIndex)
                Else
                    Me.Sheets.ActivePosition = New Position(0, uiRowIndex)
                End If

                '追加するタグ作成
                targetDefaultData = New Midarel.Entity.OutdoorSetting()
                '選択している行のTagのインデックスを取得します
                tagIndex = Settings.OutdoorSettings.IndexOf(targetRowData)

                '追加するタグデータを作成します
                Settings.OutdoorSettings.Insert(tagIndex, targetDefaultData)
                Sheets.Rows(uiRowIndex).Tag = targetDefaultData

                ' The server defaults and the interface-combo rule are the same as in Add.
                Select Case Settings.SystemType
                    Case SystemTypes.WEB
                        If Settings.SystemSetting.IntegrationServer <> Permissions.Permit Then
                            Me.Sheets.SetValue(0, uiRowIndex, 0)
                        Else
                            If Settings.SystemSetting.GatewayCount = 1 Then
                                Me.Sheets.SetValue(0, uiRowIndex, 1)
                            End If
                        End If
                        Me.Sheets.SetValue(8, uiRowIndex, targetDefaultData.FileWrite)

                    Case Else
                        If Settings.SystemType = SystemTypes.IG Then
                            Me.Sheets.SetValue(0, uiRowIndex, 1)
                        ElseIf Settings.SystemType = SystemTypes.BACnet AndAlso _
                            Settings.SystemSetting.GatewayCount = 1 Then

                            Me.Sheets.SetValue(0, uiRowIndex, 1)
                        ElseIf Settings.SystemType = SystemTypes.MultiRemote Then
                            Me.Sheets.SetValue(0, uiRowIndex, 1)
                        Else
                            Me.Sheets.SetValue(0, uiRowIndex, targetDefaultData.Server)
                        End If
                        Me.ChangeInterfaceItem(uiRowIndex)
                        Me.Sheets.SetValue(8, uiRowIndex, targetDefaultData.FileWrite)
                End Select

                Me.ChangePowerMeterChannelItem(uiRowIndex)
                ' Renumbering follows the same rule as in Add: the priority column for all types,
                ' and serials only for WEB.
                Me.NumberingModelID()
                If Settings.SystemType = SystemTypes.WEB Then
                    Me.NumberingSerialNo()
                End If
            Finally
                Me.EndOperation()
            End Try
        End Sub

#End Region

#Region "値の設定"

        ''' <summary>
        ''' シートに値を設定します。
        ''' </summary>
        Public Overrides Sub SetValue()
            ' Rebuilds the whole grid from Settings.OutdoorSettings. The rows are cleared, and one
            ' row per setting is written in list order, each tagged with its entity. Only outdoor
            ' rows are created here; combined-model child rows are not.
            Try
                Me.BeginOperation()

                ' _isRun is held through the fill so the per-row work does not renumber. It is
                ' cleared before the explicit renumbering below, and cleared again in Finally in
                ' case of an exception.
                _isRun = True
                Dim i As Integer
                Dim rowIndex As Integer
                Dim tempData As Midarel.Entity.OutdoorSetting

                With Me.Sheets
                    .MaxRows = 0

                    For i = 0 To Settings.OutdoorSettings.Count - 1
                        .MaxRows += 1
                        rowIndex = .MaxRows - 1
                        tempData = Settings.OutdoorSettings(i)

                        ' The Tag must be set before the two combo rebuilds, which return early on
                        ' rows without an OutdoorSetting tag.
                        .Rows(rowIndex).Tag = tempData
                        '電力測定
                        Me.ChangePowerMeterChannelItem(rowIndex)

                        'サーバー
                        .SetValue(0, rowIndex, tempData.Server)
                        ' The interface combo is built from the tagged entity, after the server
                        ' cell is written and before the interface value is written.
                        Me.ChangeInterfaceItem(rowIndex)
                        'インターフェース番号
                        .SetValue(1, rowIndex, tempData.InterfaceNo)
                        'ライン番号
                        .SetValue(2, rowIndex, tempData.LineAddress)
                        ' Columns 3, 4, 6, 8, 9 and 10 hold CombinatedModel, ModelName, ModelNo,
                        ' FileWrite, LocalSerialNo and ParentID.
                        .SetValue(3, rowIndex, tempData.CombinatedModel)

                        .SetValue(4, rowIndex, tempData.ModelName)

                        '階数・号機名称
                        .SetValue(5, rowIndex, tempData.UnitName)
                        .SetValue(6, rowIndex, tempData.ModelNo)

                        '電力測定
                        .SetValue(7, rowIndex, tempData.PowerMeterChannel)

                        .SetValue(8, rowIndex, tempData.FileWrite)
                        .SetValue(9, rowIndex, tempData.LocalSerialNo)
                        .SetValue(10, rowIndex, tempData.ParentID)
                    Next i

                End With

                _isRun = False

                Me.NumberingModelID()
                If Settings.SystemType = SystemTypes.WEB Then
                    Me.NumberingSerialNo()
                End If

                ' Applies the byte limit from the sheet settings to the unit-name column 5 once
                ' the rows exist.
                Me.ChangeInputLimit(5)
            Finally
                _isRun = False
                Me.EndOperation()
            End Try
        End Sub

#End Region

#Region "ソート"

        ''' <summary>
        ''' Sorts the grid rows by column 11, the priority number written by NumberingModelID, in
        ''' ascending order. Only the grid rows move; Settings.OutdoorSettings keeps its order.
        ''' </summary>
        Public Overrides Sub Sort()
            Try
                Me.BeginOperation()

                Dim item As SortItem

                item = New SortItem(11, False, SortOrder.Ascending) ' 優先順位
                Me.Sheets.Sort(New SortItem() {item})

            Finally
                Me.EndOperation()
            End Try
        End Sub

#End Region

#Region "リミット変更"

        ''' <summary>
        ''' 入力制限を実施します。
        ''' </summary>
        ''' <param name="column">対象列</param>
        ''' <remarks>外部パラメーターファイルから読み込んでいる入力制限を実施します。</remarks>
        Private Sub ChangeInputLimit(ByVal column As Integer)
            ' Looks up the limit by the hosting form's name (empty when the sheet has no form),
            ' the sheet name, the column number as text and "*". When no entry is found, the
            ' editor is left unchanged. Otherwise the column's TextEditor gets a MaxLength counted
            ' in bytes and is assigned back; a column whose editor is not a TextEditor makes the
            ' CType throw.
            Dim limit As Integer
            Dim editor As TextEditor
            Dim formName As String
            Dim inputEntity As Entity.SheetInputEntity

            With Me.Sheets
                formName = If(.FindForm() IsNot Nothing, .FindForm().Name, String.Empty)
                inputEntity = .SheetSetting.GetInputLimit(formName, .Name, Convert.ToString(column), "*", Nothing)
                If inputEntity Is Nothing Then
                    Exit Sub
                End If

                limit = inputEntity.LimitInputByte
                editor = CType(.Columns(column).Editor, TextEditor)
                editor.MaxLength = limit
                editor.LengthAsByte = True
                .Columns(column).Editor = editor
            End With
        End Sub

#End Region

#Region "屋外機システムに変化"

        ''' <summary>
        ''' Hides the grid columns that the current SystemType does not use. It only ever sets
        ''' Hidden to True and never shows a column again.
        ''' </summary>
        Public Sub ChangeOutdoorHidden()

            Try
                Me.BeginOperation()

                Select Case Settings.SystemType
                    Case SystemTypes.CSC, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: CSC's branch (the controller, which their file manager writes)
                        Me.Sheets.Columns(0).Hidden = True  ' "サーバー"
                        If Settings.ServerType = ServerTypes.S11 Then
                            ' S11 controllers also hide the unit-name column 5.
                            Me.Sheets.Columns(5).Hidden = True
                        End If
                    Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel, _
                         SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        Me.Sheets.Columns(0).Hidden = True  ' "サーバー"
                    Case SystemTypes.BACnet
                        Me.Sheets.Columns(0).Hidden = True  ' "サーバー"
                        ' BACnet and both MultiRemote types hide the power-meter column 7.
                        ' ChangePowerMeterChannelItem builds no channels for these types.
                        Me.Sheets.Columns(7).Hidden = True

                        If Settings.ServerType = ServerTypes.S34 Then
                            ' With columns 0 and 1 both hidden on S34, Copy uses
                            ' MoveToFirstVisibleColumn instead of column 1.
                            Me.Sheets.Columns(1).Hidden = True
                        End If

                    Case SystemTypes.MultiRemote
                        Me.Sheets.Columns(0).Hidden = True  ' "サーバー"
                        Me.Sheets.Columns(7).Hidden = True  ' "電力測定"

                    Case SystemTypes.MultiRemote70
                        Me.Sheets.Columns(0).Hidden = True  ' "サーバー"
                        Me.Sheets.Columns(7).Hidden = True  ' "電力測定"

                End Select
            Finally
                Me.EndOperation()
            End Try

        End Sub

#End Region

#Region "優先順位表示"

        ''' <summary>
        ''' 行番号を振っています。
        ''' </summary>
        Public Sub NumberingModelID()

            ' Writes each row's priority number into its row header caption and into column 11,
            ' which Sort uses. It does nothing while _isRun is set.
            If _isRun Then
                Return
            End If

            '優先順位によって行番号を決定します
            Try

                Me.BeginOperation()

                Dim rowsByInterfaceNo As New Dictionary(Of Integer, List(Of Row))

                Select Case Settings.SystemType
                    Case SystemTypes.WEB
                        '(SystemType = 20) = Web
                        Dim curRow As Row
                        Dim interfaceNo As Integer
                        Dim rowIndex As Integer
                        Dim tmpRows As List(Of Row)

                        For rowIndex = 0 To Me.Sheets.MaxRows - 1
                            curRow = Me.Sheets.Rows(rowIndex)
                            ' Rows are grouped by the value in column 0, the server column,
                            ' although the local is named interfaceNo. CInt turns an empty cell
                            ' into 0.
                            interfaceNo = CInt(Me.Sheets.GetValue(0, rowIndex))

                            If rowsByInterfaceNo.ContainsKey(interfaceNo) Then
                                rowsByInterfaceNo(interfaceNo).Add(curRow)
                            Else
                                tmpRows = New List(Of Row)
                                tmpRows.Add(curRow)
                                rowsByInterfaceNo.Add(interfaceNo, tmpRows)
                            End If
                        Next rowIndex

                        Dim count As Integer = 1
                        Dim i As Integer
                        Dim curInterfaceNo As Row


                        '該当IF番号の優先順位を追加する必要がある行に対し都度振った番号を付加
                        For interfaceNo = 1 To 8
                            If rowsByInterfaceNo.ContainsKey(interfaceNo) Then
                                For i = 0 To rowsByInterfaceNo(interfaceNo).Count - 1
                                    curInterfaceNo = rowsByInterfaceNo(interfaceNo)(i)
                                    Me.Sheets.RowHeaders(0, curInterfaceNo.Index).Caption = count.ToString()
                                    Me.Sheets.SetValue(11, curInterfaceNo.Index, count)
                                    count += 1
                                Next i
                            End If
                            'カウントは常に行われる !NOT カレントIF番号 !
                            count += Settings.ZoneSetting.GetOtherList(interfaceNo).Count
                        Next interfaceNo

                        If rowsByInterfaceNo.ContainsKey(0) Then
                            For i = 0 To rowsByInterfaceNo(0).Count - 1
                                curInterfaceNo = rowsByInterfaceNo(0)(i)
                                Me.Sheets.RowHeaders(0, curInterfaceNo.Index).Caption = count.ToString()
                                Me.Sheets.SetValue(11, curInterfaceNo.Index, count)
                                count += 1
                            Next i

                        End If

                    Case Else
                        Dim curRow As Row
                        Dim rowIndex As Integer

                        For rowIndex = 0 To Me.Sheets.MaxRows - 1

                            ' Other types number the rows 1, 2, 3 and so on in sheet order, child
                            ' rows included.
                            curRow = Me.Sheets.Rows(rowIndex)
                            '優先順位列に行番号を表示させる
                            '２行表示させたいので初期行にも設定
                            Me.Sheets.RowHeaders(0, curRow.Index).Caption = (rowIndex + 1).ToString()
                            Me.Sheets.SetValue(11, curRow.Index, rowIndex + 1)
                        Next rowIndex
                End Select

            Finally
                Me.EndOperation()
            End Try

        End Sub

#End Region

#Region "シリアル番号設定"

        ''' <summary>
        ''' シリアル番号を設定します。
        ''' </summary>
        Public Sub NumberingSerialNo()

            ' Assigns column 9 a running count per column 0 value and overwrites any existing
            ' serials; within this file it is called only for WEB. It does nothing while _isRun is
            ' set. Example: servers 1, 1, 2, 1 in sheet order give 1, 2, 1, 3. For the compliant
            ' family only rows tagged with an OutdoorSetting raise the count, so an untagged row
            ' after its server's first row repeats the current count.
            If _isRun Then
                Return
            End If

            'サーバーとカウントの組み合わせを格納したコレクション
            Dim serverAndCounter As New Dictionary(Of Integer, Integer)
            'サーバー番号
            Dim serverNo As Integer

            Dim rowIndex As Integer
            For rowIndex = 0 To Me.Sheets.Rows.Count - 1
                'サーバー番号を取得する
                serverNo = CInt(Me.Sheets.GetValue(0, rowIndex))

                'コレクションにない番号なら追加
                If Not serverAndCounter.ContainsKey(serverNo) Then
                    serverAndCounter.Add(serverNo, 1)
                Else
                    Select Case Settings.SystemType
                        Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel
                            '屋外機の行のみカウントする
                            If TypeOf Me.Sheets.Rows(rowIndex).Tag Is Midarel.Entity.OutdoorSetting Then
                                serverAndCounter(serverNo) += 1
                            End If

                        Case Else
                            serverAndCounter(serverNo) += 1

                    End Select
                End If

                Me.Sheets.SetValue(9, rowIndex, serverAndCounter(serverNo))
            Next rowIndex
        End Sub

#Region "コマンド"

        ''' <summary>
        ''' シリアル番号を設定します。
        ''' </summary>
        Public Sub NumberingSerialNoMissing()
            ' Fills in serial numbers in column 9 only for rows whose value is 0 and keeps the
            ' serials that rows already have. Numbers are picked per server from 1 to maxUnit. The
            ' search skips numbers already on the sheet, those of custom or generic indoor units
            ' on the same server, and the three reserved numbers. It continues from the last
            ' number assigned, which is saved as a comma list in OptionSetting.LastOutdoorUnitNo.
            ' The method returns at once while _isRun is set and holds the flag itself until
            ' Finally.
            Try
                If _isRun Then
                    Return
                End If

                _isRun = True

                ' startCount is the number of entries the saved list must have. It is 1 for IG,
                ' CSC and the compliant family, and the number of server settings otherwise.
                Dim startCount As Integer = 0
                Dim maxUnit As Integer = 0

                Select Case Settings.SystemType
                    Case SystemTypes.IG,
                         SystemTypes.CSC
                        startCount = 1
                        maxUnit = OutdoorMaxSerialNo

                    Case SystemTypes.CSM,
                         SystemTypes.CSML,
                         SystemTypes.Simple,
                         SystemTypes.Simplel
                        startCount = 1
                        maxUnit = OutdoorMaxSerialNoCm

                    Case SystemTypes.BACnet
                        ' ゲートウェイの台数
                        startCount = Settings.ServerSettings.Count
                        maxUnit = OutdoorMaxSerialNoBac

                    Case SystemTypes.MultiRemote
                        startCount = Settings.ServerSettings.Count
                        maxUnit = Me.MaxParentUnit(0)

                    Case SystemTypes.MultiRemote70
                        startCount = Settings.ServerSettings.Count
                        maxUnit = Me.MaxParentUnit(0)

                    Case Else
                        startCount = Settings.ServerSettings.Count
                        maxUnit = OutdoorMaxSerialNo
                End Select

                Dim lastOutdoorUnitNoDic As New Dictionary(Of Integer, Integer)
                Dim lastOutdoorUnitNoList As String() = Settings.OptionSetting.LastOutdoorUnitNo.Split(New Char() {","c})
                Dim saveLastOutdoorUnitNo As String
                Dim i As Integer

                ' A saved list of the wrong length is discarded, and every server restarts from 0.
                ' Example: with two servers, "3,10" gives server 0 the start 3 and server 1 the
                ' start 10, while "5" gives both servers 0.
                If lastOutdoorUnitNoList.Length = startCount Then
                    For i = 0 To lastOutdoorUnitNoList.Length - 1
                        lastOutdoorUnitNoDic.Add(i, Convert.ToInt32(lastOutdoorUnitNoList(i)))
                    Next
                Else
                    For i = 0 To startCount - 1
                        lastOutdoorUnitNoDic.Add(i, 0)
                    Next
                End If

                '使われているシリアル番号を収集
                Dim server As Integer
                Dim serialNo As Integer
                Dim usedDic As New Dictionary(Of Integer, List(Of Integer))

                For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                    server = Convert.ToInt32((Me.Sheets.GetValue(0, rowIndex)))
                    serialNo = Convert.ToInt32(Me.Sheets.GetValue(9, rowIndex))

                    ' Each server's used list starts with the serials already on the sheet. A 0
                    ' serial is recorded too, but it never matters, because the search starts at
                    ' 1.
                    If (Not usedDic.ContainsKey(server)) Then
                        usedDic.Add(server, New List(Of Integer))
                    End If

                    If (Not usedDic(server).Contains(serialNo)) Then
                        usedDic(server).Add(serialNo)
                    End If
                Next

                For Each indoor As Midarel.Entity.IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                    ' Only indoor units flagged as custom or generic reserve their OutdoorUnitNo.
                    If (Not indoor.IsCustom) AndAlso (Not indoor.IsGeneric) Then
                        Continue For
                    End If
                    If (Not usedDic.ContainsKey(indoor.Server)) Then
                        usedDic.Add(indoor.Server, New List(Of Integer))
                    End If

                    If (Not usedDic(indoor.Server).Contains(indoor.OutdoorUnitNo)) Then
                        usedDic(indoor.Server).Add(indoor.OutdoorUnitNo)
                    End If
                Next

                ' Reserved numbers are added only for servers that already appear on the sheet or
                ' among those indoor units.
                For Each usedDicList As List(Of Integer) In usedDic.Values
                    '予約済みの屋外機番号を追加
                    usedDicList.Add(OutdoorNoCustomIndoor)
                    usedDicList.Add(OutdoorNoGeneralPurpose)
                    usedDicList.Add(OutdoorNoHeatExchange)
                Next

                '全行をチェック
                For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                    server = Convert.ToInt32(Me.Sheets.GetValue(0, rowIndex))
                    serialNo = Convert.ToInt32(Me.Sheets.GetValue(9, rowIndex))

                    'SystemTypeによって処理が異なる
                    If serialNo = 0 Then
                        Select Case Settings.SystemType
                            ' In the compliant family, rows with no Tag are skipped and keep 0;
                            ' other types number every row whose serial is 0.
                            Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel
                                '空行のTagはない
                                If Me.Sheets.Rows(rowIndex).Tag Is Nothing Then
                                    Continue For
                                End If

                            Case Else

                        End Select

                        '採番元番号を取得
                        serialNo = lastOutdoorUnitNoDic(server)
                        If serialNo > maxUnit Then serialNo = 0
                        ' Searches forward from the last number given on this server, wrapping
                        ' from maxUnit to 1. Example: last 47 with maxUnit 48 tries 48, then 1, 2
                        ' and so on. A last number of 0, or one above maxUnit, searches 1 to
                        ' maxUnit once.
                        Do
                            serialNo = serialNo + 1
                            If serialNo > maxUnit Then
                                If lastOutdoorUnitNoDic(server) = 0 OrElse lastOutdoorUnitNoDic(server) > maxUnit Then Exit Do
                                serialNo = 1
                            End If

                            '値が全く同じなら採番終了
                            If serialNo = lastOutdoorUnitNoDic(server) Then

                                ' Coming back round to the starting number means no free number
                                ' exists in 1 to maxUnit, and the row then keeps 0.
                                Exit Do
                            End If


                            If Not usedDic(server).Contains(serialNo) Then

                                'シートに値を設定
                                Me.Sheets.SetValue(9, rowIndex, serialNo)

                                '最後の採番番号を更新
                                lastOutdoorUnitNoDic(server) = serialNo
                                ' Marking the number as used and advancing the start makes the
                                ' next zero row on the same server continue from it.
                                usedDic(server).Add(serialNo)

                                'これ以上ループは必要ない
                                Exit Do
                            End If
                        Loop

                    End If

                Next rowIndex

                '最後の登録台数を保存

                saveLastOutdoorUnitNo = String.Empty
                ' The dictionary is written back in key order with a leading comma, which
                ' Substring(1) removes; for example ",4,12" becomes "4,12".
                For serverNo As Integer = 0 To lastOutdoorUnitNoDic.Count - 1
                    saveLastOutdoorUnitNo = saveLastOutdoorUnitNo & String.Format(",{0}", lastOutdoorUnitNoDic(serverNo).ToString)
                Next serverNo
                Settings.OptionSetting.LastOutdoorUnitNo = saveLastOutdoorUnitNo.Substring(1)

            Finally
                _isRun = False
            End Try

        End Sub

        ''' <summary>
        ''' シリアル番号を設定します(中計専用)。
        ''' </summary>
        Public Sub NumberingSerialNoMissingTsc()
            ' Touch-screen variant of NumberingSerialNoMissing with the same zero-fill numbering.
            ' The ceiling is set for IG, CSC, MultiLocal and DualLocal: 512, or 192 when
            ' CheckTouchScreenNewVersion is true, in which case the reserved numbers are not
            ' excluded. It also clamps saved last numbers to the ceiling. Any sheet serial above
            ' the ceiling is reset to 0 and so gets a new number.
            Try
                If _isRun Then
                    Return
                End If

                _isRun = True
                Dim startCount As Integer = 0
                Dim maxUnit As Integer = 0
                Dim isCheck As Boolean = True
                Select Case Settings.SystemType
                    Case SystemTypes.IG
                        startCount = 1
                        maxUnit = OutdoorMaxSerialNoTsc
                    ' MultiLocal and DualLocal number their outdoor units on the controller (CSC), as their checks run this.
                    Case SystemTypes.CSC, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        startCount = 1
                        maxUnit = OutdoorMaxSerialNoTsc
                        If SettingUtility.CheckTouchScreenNewVersion(Settings) Then
                            maxUnit = OutdoorMaxSerialNoTscCT
                            isCheck = False
                        End If
                End Select

                Dim lastOutdoorUnitNoDic As New Dictionary(Of Integer, Integer)
                Dim lastOutdoorUnitNoList As String() = Settings.OptionSetting.LastOutdoorUnitNo.Split(New Char() {","c})
                Dim saveLastOutdoorUnitNo As String
                Dim i As Integer

                If lastOutdoorUnitNoList.Length = startCount Then
                    For i = 0 To lastOutdoorUnitNoList.Length - 1
                        Dim tempSerialNo As Integer = Convert.ToInt32(lastOutdoorUnitNoList(i))
                        ' Example: a ceiling of 192 with a saved 300 gives a start of 192, so the
                        ' first try wraps straight to 1.
                        If tempSerialNo > maxUnit Then
                            tempSerialNo = maxUnit
                        End If
                        lastOutdoorUnitNoDic.Add(i, tempSerialNo)
                    Next
                Else
                    For i = 0 To startCount - 1
                        lastOutdoorUnitNoDic.Add(i, 0)
                    Next
                End If

                '使われているシリアル番号を収集
                Dim server As Integer
                Dim serialNo As Integer
                Dim usedDic As New Dictionary(Of Integer, List(Of Integer))

                For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                    server = Convert.ToInt32((Me.Sheets.GetValue(0, rowIndex)))
                    serialNo = Convert.ToInt32(Me.Sheets.GetValue(9, rowIndex))

                    If (Not usedDic.ContainsKey(server)) Then
                        usedDic.Add(server, New List(Of Integer))
                    End If

                    If (Not usedDic(server).Contains(serialNo)) Then
                        usedDic(server).Add(serialNo)
                    End If

                    ' Serials above the ceiling are cleared to 0 so the loop below gives them a
                    ' new number; the old value has already been recorded as used.
                    If (serialNo > maxUnit) Then
                        Me.Sheets.SetValue(9, rowIndex, 0)
                    End If
                Next

                For Each indoor As Midarel.Entity.IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                    If (Not indoor.IsCustom) AndAlso (Not indoor.IsGeneric) Then
                        Continue For
                    End If
                    If (Not usedDic.ContainsKey(indoor.Server)) Then
                        usedDic.Add(indoor.Server, New List(Of Integer))
                    End If

                    If (Not usedDic(indoor.Server).Contains(indoor.OutdoorUnitNo)) Then
                        usedDic(indoor.Server).Add(indoor.OutdoorUnitNo)
                    End If
                Next
                ' isCheck is False only on the new touch-screen version, which CheckOutdoorNo also
                ' treats as having no reserved numbers.
                If isCheck Then
                    For Each usedDicList As List(Of Integer) In usedDic.Values
                        '予約済みの屋外機番号を追加
                        usedDicList.Add(OutdoorNoCustomIndoor)
                        usedDicList.Add(OutdoorNoGeneralPurpose)
                        usedDicList.Add(OutdoorNoHeatExchange)
                    Next
                End If

                Dim sheetServerNo As Integer
                '全行をチェック
                For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                    sheetServerNo = Convert.ToInt32(Me.Sheets.GetValue(0, rowIndex))
                    serialNo = Convert.ToInt32(Me.Sheets.GetValue(9, rowIndex))

                    If serialNo = 0 Then
                        '採番元番号を取得
                        serialNo = lastOutdoorUnitNoDic(sheetServerNo)
                        ' Saved starts were clamped when read, so no start above the ceiling
                        ' reaches here. Unlike NumberingSerialNoMissing, rows are numbered
                        ' whatever their Tag.
                        Do
                            serialNo = serialNo + 1
                            If serialNo > maxUnit Then
                                ' A last number of 0 searches 1 to maxUnit once.
                                If lastOutdoorUnitNoDic(sheetServerNo) = 0 Then Exit Do
                                serialNo = 1
                            End If

                            '値が全く同じなら採番終了
                            If serialNo = lastOutdoorUnitNoDic(sheetServerNo) Then
                                Exit Do
                            End If

                            If Not usedDic(sheetServerNo).Contains(serialNo) Then

                                'シートに値を設定
                                Me.Sheets.SetValue(9, rowIndex, serialNo)

                                '最後の採番番号を更新
                                lastOutdoorUnitNoDic(sheetServerNo) = serialNo
                                usedDic(sheetServerNo).Add(serialNo)

                                'これ以上ループは必要ない
                                Exit Do
                            End If
                        Loop

                    End If
                Next rowIndex

                '最後の登録台数を保存
                saveLastOutdoorUnitNo = String.Empty
                For serverNo As Integer = 0 To lastOutdoorUnitNoDic.Count - 1
                    saveLastOutdoorUnitNo = saveLastOutdoorUnitNo & String.Format(",{0}", lastOutdoorUnitNoDic(serverNo).ToString)
                Next serverNo
                Settings.OptionSetting.LastOutdoorUnitNo = saveLastOutdoorUnitNo.Substring(1)

            Finally
                _isRun = False
            End Try
        End Sub

#End Region

#End Region

#Region "組合せモデル挿入"

        ''' <summary>
        ''' Rebuilds the child rows of a combined outdoor unit. Existing children are removed first;
        ''' then, for a capacity with n models, n - 1 disabled rows are inserted under the outdoor
        ''' row, one for each model after the first. Each child copies the parent row's format and
        ''' values, with column 4 set to its model name, column 6 to its position (2 to n) and
        ''' column 10 to the parent's No. Rows not tagged with an OutdoorSetting are ignored. While
        ''' _isRun is set, it joins the caller's operation instead of opening its own.
        ''' </summary>
        Public Sub InsertCombinatedModel(ByVal row As Integer, ByVal capacity As Midarel.Entity.OutdoorCapacity)
            Try
                If Not TypeOf Me.Sheets.Rows(row).Tag Is Midarel.Entity.OutdoorSetting Then
                    Return
                End If

                If Not _isRun Then
                    Me.BeginOperation()
                    Me.IsOperation = True
                End If

                Me.DeleteCombinatedModel(row)

                ' Example: three models put children at row + 1 and row + 2 with positions 2 and
                ' 3. A single model leaves the row without children.
                If capacity.CombinedModel.Count > 1 Then
                    Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, Midarel.Entity.OutdoorSetting)

                    Me.Sheets.InsertRow(row + 1, capacity.CombinedModel.Count - 1, False)

                    Dim rangeOneRow As New Range(0, row, Me.Sheets.Columns.Count - 1, row)
                    For i As Integer = 1 To capacity.CombinedModel.Count - 1
                        Dim newRow As Integer = i + row
                        Dim rowPosition As New Position(0, newRow)

                        Me.Sheets.Copy(rangeOneRow, rowPosition, DataTransferMode.Format Or DataTransferMode.Value)
                        Me.Sheets.SetValue(4, newRow, capacity.CombinedModel(i))
                        Me.Sheets.SetValue(6, newRow, i + 1)
                        ' Column 10 links the child back to its parent for DeleteCombinatedModel,
                        ' CheckRangeInFamily and ChangeChildrenValue.
                        Me.Sheets.SetValue(10, newRow, outdoor.No)
                        ' The disabled state is what the three-argument ChangeChildrenValue uses
                        ' to count a parent's children.
                        Me.Sheets.Rows(newRow).Enabled = False
                    Next
                End If

                Me.NumberingModelID()
                If Settings.SystemType = SystemTypes.WEB Then
                    Me.NumberingSerialNo()
                End If

            Finally
                If Not _isRun Then
                    Me.IsOperation = False
                    Me.EndOperation()
                End If
            End Try
        End Sub

#End Region

#Region "組合せモデル消す"

        ''' <summary>
        ''' Removes every row below row that is not tagged with an OutdoorSetting and whose column 0
        ''' and column 10 values equal the parent's Server and No, and returns how many were
        ''' removed. It returns 0 when row is not an outdoor row. The scan runs to the end of the
        ''' sheet, not only through the block directly under the parent.
        ''' </summary>
        Private Function DeleteCombinatedModel(ByVal row As Integer) As Integer
            If Not TypeOf Me.Sheets.Rows(row).Tag Is Midarel.Entity.OutdoorSetting Then
                Return 0
            End If

            Dim count As Integer
            Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, Midarel.Entity.OutdoorSetting)

            count = 0
            For i As Integer = row To Me.Sheets.Rows.Count - 1
                ' The loop bound is fixed at the start, so subtracting count re-reads the same
                ' index after each removal. Example: with children at 5 and 6, both i = 5 and i =
                ' 6 look at row 5.
                Dim newRow As Integer = i - count
                If (TypeOf Me.Sheets.Rows(newRow).Tag Is Midarel.Entity.OutdoorSetting) OrElse (newRow = row) Then
                    Continue For
                End If

                Dim serverNo As Integer = CInt(Me.Sheets.GetValue(0, newRow))
                Dim rowNo As Integer = CInt(Me.Sheets.GetValue(10, newRow))
                If outdoor.Server = serverNo AndAlso outdoor.No = rowNo Then
                    Me.Sheets.RemoveRow(newRow, 1, False)
                    count += 1
                End If
            Next i

            Return count
        End Function

#End Region

#Region "子データに値変え"

        ''' <summary>
        ''' 指定した列数の子行のデータを変更します。
        ''' </summary>
        ''' <param name="targetColumn">対象列</param>
        ''' <param name="parentRow">親行</param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Public Overloads Sub ChangeChildrenValue(ByVal targetColumn As Integer, ByVal parentRow As Integer, ByVal value As Object)
            ' Counts the consecutive disabled rows right after parentRow and treats them as its
            ' children, stopping at the first enabled row or at the end of the sheet. Example: a
            ' parent at 4 with rows 5 and 6 disabled and row 7 enabled gives 2.
            Dim childrenCount As Integer = 0
            For j As Integer = parentRow + 1 To Me.Sheets.MaxRows - 1
                If Me.Sheets.Rows(j).Enabled = True Then
                    Exit For
                End If
                childrenCount += 1
            Next j

            Me.ChangeChildrenValue(targetColumn, parentRow, childrenCount, value)
        End Sub

        ''' <summary>
        ''' 指定した列数の子行のデータを変更します。
        ''' </summary>
        ''' <param name="targetColumn">対象列</param>
        ''' <param name="parentRow">親行</param>
        ''' <param name="childrenCount">子行の数</param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Public Overloads Sub ChangeChildrenValue(ByVal targetColumn As Integer, ByVal parentRow As Integer, ByVal childrenCount As Integer, ByVal value As Object)
            ' Writes value into targetColumn of each of the next childrenCount rows whose column
            ' 10 equals the parent's No. Each of those cells first gets the parent cell's editor,
            ' so child and parent share the same editor settings. Nothing changes when parentRow
            ' is not an outdoor row or is the last row, which cannot have children below it.
            Try
                If Not TypeOf Me.Sheets.Rows(parentRow).Tag Is Midarel.Entity.OutdoorSetting Then
                    Return
                End If

                If parentRow >= (Me.Sheets.MaxRows - 1) Then
                    Return
                End If

                ' Inside a bulk operation (_isRun set), the caller's Begin/EndOperation is used
                ' instead.
                If Not _isRun Then
                    Me.BeginOperation()
                End If

                Dim outdoor As Midarel.Entity.OutdoorSetting = DirectCast(Me.Sheets.Rows(parentRow).Tag, Midarel.Entity.OutdoorSetting)

                For i As Integer = parentRow + 1 To parentRow + childrenCount
                    Dim no As Integer = CInt(Me.Sheets.GetValue(10, i))
                    If outdoor.No = no Then
                        Dim info As Object = Me.Sheets.GetCellInfo(targetColumn, parentRow, CellInfo.Editor)
                        Me.Sheets(targetColumn, i).Editor = DirectCast(info, GridEditor)
                        Me.Sheets.SetValue(targetColumn, i, value)
                    End If
                Next i

            Finally
                If Not _isRun Then
                    Me.EndOperation()
                End If
            End Try
        End Sub

#End Region

#Region "サーバーコード変更"

        ''' <summary>
        ''' サーバーコンボボックス項目をセットします。
        ''' </summary>
        Public Sub ChangeServerItems()
            ' Rebuilds the column-wide server combo for the SystemType and resets server cells
            ' that no longer fit it. Any type not listed leaves the column as it is.
            Select Case Settings.SystemType
                Case SystemTypes.IG, SystemTypes.CSC, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    ' インテリジェントサーバー
                    Me.ChangeServerItemsTouchScreen()

                Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel
                    Me.ChangeServerItemsCompliant()

                Case SystemTypes.WEB
                    Me.ChangeServerItemsWebBased()

                Case SystemTypes.BACnet
                    Me.ChangeServerItemsBACnet()

                Case SystemTypes.MultiRemote
                    Me.ChangeServerItemsMultiRemote()

                Case Else

            End Select
        End Sub

#End Region

#Region "インターフェースコード変更"

        ''' <summary>
        ''' インターフェースコンボボックスを変更します。
        ''' </summary>
        ''' <param name="row">行番号</param>
        ''' <remarks>現在の設定されているインターフェース番号に従ってコンボボックスの値を設定し状態を設定します。</remarks>
        Public Sub ChangeInterfaceItem(ByVal row As Integer)
            ' Gives one outdoor row its own interface combo, built from the TcsNetInterface
            ' entries of the server setting that the SystemType and the row's entity select. It
            ' also fixes the cell's value and enabled state. Sheets.IsRunning is held True while
            ' it works and restored to its previous value in Finally, so nested calls do not clear
            ' a caller's flag.
            If Not TypeOf Me.Sheets.Rows(row).Tag Is Midarel.Entity.OutdoorSetting Then
                Return
            End If

            Dim changed As Boolean = Me.Sheets.IsRunning

            Try
                Me.Sheets.IsRunning = True

                Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, Midarel.Entity.OutdoorSetting)
                Dim interfaceColumn As Column
                Dim editor As SuperiorComboEditor
                Dim items As String
                Dim containsValue As Boolean
                Dim defaultData As New Midarel.Entity.ServerSetting()

                Select Case Settings.SystemType
                    Case SystemTypes.IG  'IG
                        ' IG servers are numbered from 1, hence Server - 1 as the index into
                        ' IntelligentServerSettings.
                        defaultData = Settings.IntelligentServerSettings(outdoor.Server - 1)

                    ' MultiLocal and DualLocal take the controller (CSC), as the import and TouchScreenFileManager read it.
                    Case SystemTypes.CSC, SystemTypes.MultiLocal, SystemTypes.DualLocal
                        defaultData = Settings.ControllerSetting

                    Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel,
                        SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                        defaultData = Settings.CompliantSetting

                    ' WEB uses ServerSettings(0) unless gateways exist, and then the row's own
                    ' server index.
                    Case SystemTypes.WEB
                        '(SystemType = 20) = Web
                        defaultData = Settings.ServerSettings(0)
                        If Settings.SystemSetting.GatewayCount > 0 Then
                            defaultData = Settings.ServerSettings(outdoor.Server)
                        End If

                    Case SystemTypes.BACnet
                        defaultData = Settings.ServerSettings(outdoor.Server)

                    ' WifiControl's one server is ServerSettings(0), as its server row and WifiControlFileManager read it.
                    Case SystemTypes.MultiRemote, SystemTypes.WifiControl
                        defaultData = Settings.ServerSettings(outdoor.Server)

                    Case SystemTypes.MultiRemote70
                        defaultData = Settings.ServerSettings(outdoor.Server)

                End Select

                '個別設定のリスト登録
                interfaceColumn = Me.Sheets.Columns(1)
                editor = CType(Me.Sheets.CloneEditor(interfaceColumn), SuperiorComboEditor)
                items = String.Empty
                containsValue = False

                ' Each interface number becomes a combo item and is also joined with "|" for the
                ' mask format below. containsValue records whether the entity's current
                ' InterfaceNo is among them.
                For i As Integer = 0 To defaultData.TcsNetCount - 1
                    Dim item As New ComboItem()
                    item.Content = defaultData.TcsNetInterface(i).InterfaceNo
                    item.Value = defaultData.TcsNetInterface(i).InterfaceNo
                    editor.Items.Add(item)

                    '個別のIF選択チェック用
                    items &= defaultData.TcsNetInterface(i).InterfaceNo.ToString() & "|"

                    If outdoor.InterfaceNo = defaultData.TcsNetInterface(i).InterfaceNo Then
                        containsValue = True
                    End If
                Next i

                '可変設定を行う(活性制御・値のクリア)

                Select Case defaultData.TcsNetCount
                    Case 1
                        ' With one interface the cell is fixed to it, and only the touch-screen
                        ' types leave the cell enabled.
                        editor.Format = New MaskFormat(String.Format("({0})", defaultData.TcsNetInterface(0).InterfaceNo), String.Empty, String.Empty)
                        Me.Sheets(1, row).Editor = editor
                        Me.Sheets.SetValue(1, row, defaultData.TcsNetInterface(0).InterfaceNo)
                        Dim isEnabled As Boolean = False
                        Select Case Settings.SystemType
                            Case SystemTypes.IG, SystemTypes.CSC, SystemTypes.MultiLocal, SystemTypes.DualLocal
                                isEnabled = True
                            Case Else

                        End Select
                        Me.Sheets(1, row).Enabled = isEnabled

                        ' インターフェースがない場合
                    Case 0
                        ' With no interface the cell is cleared and disabled, and the entity's
                        ' InterfaceNo is set to 0 directly.
                        Me.Sheets(1, row).Editor = editor
                        Me.Sheets.SetValue(1, row, Nothing)
                        Me.Sheets(1, row).Enabled = False
                        outdoor.InterfaceNo = 0

                    Case Else
                        '存在しないインターフェースコードを持つ行のデータクリア
                        If Not containsValue AndAlso outdoor.InterfaceNo <> 0 Then
                            ' A stored interface that the server no longer has is cleared from the
                            ' cell; a stored 0 is left alone.
                            Me.Sheets.SetValue(1, row, Nothing)
                        End If

                        ' インターフェースが複数ある場合
                        Me.Sheets(1, row).Enabled = True

                        ' Example: interfaces 1 and 3 build "1|3|", which is trimmed to "1|3" and
                        ' used as the mask "(1|3)".
                        If items.EndsWith("|", StringComparison.Ordinal) Then
                            items = items.Substring(0, items.Length - 1)
                        End If

                        editor.Format = New MaskFormat(String.Format("({0})", items), String.Empty, String.Empty)
                        Me.Sheets(1, row).Editor = editor
                        Me.Sheets.SetValue(1, row, outdoor.InterfaceNo)
                        ' The children of this row get the same interface value through
                        ' ChangeChildrenValue.
                        Me.ChangeChildrenValue(1, row, outdoor.InterfaceNo)
                End Select

            Finally
                Me.Sheets.IsRunning = changed
            End Try
        End Sub

        ''' <summary>
        ''' Renumbers an interface across the sheet: every outdoor row whose entity has InterfaceNo
        ''' oldNo gets newNo in the entity, in column 1 and in its child rows. Sheets.Reentrant is
        ''' switched off only for the cell write and is restored in Finally even if the write fails.
        ''' </summary>
        Public Sub ChangeInterfaceValue(ByVal oldNo As Integer, ByVal newNo As Integer)
            '値をコピー
            For i As Integer = 0 To Me.Sheets.MaxRows - 1
                If Not TypeOf Me.Sheets.Rows(i).Tag Is Midarel.Entity.OutdoorSetting Then
                    Continue For
                End If

                Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(i).Tag, Midarel.Entity.OutdoorSetting)
                If outdoor.InterfaceNo = oldNo Then
                    outdoor.InterfaceNo = newNo

                    Try
                        Me.Sheets.Reentrant = False
                        Me.Sheets.SetValue(1, i, outdoor.InterfaceNo)
                    Finally
                        Me.Sheets.Reentrant = True
                    End Try

                    Me.ChangeChildrenValue(1, i, outdoor.InterfaceNo)
                End If
            Next i
        End Sub

#End Region

#Region "電力測定チャンネルコード変更"

        ''' <summary>
        ''' 電力測定チャンネルコンボボックスを変更します。
        ''' </summary>
        ''' <remarks>サーバーに設定されている電力測定項目のコンボボックスを作成し画面に設定します。</remarks>
        Public Sub ChangePowerMeterChannelItem()
            ' Rebuilds the channel combo of every row, with _isRun held True so nothing renumbers
            ' until the loop ends. The per-row overload skips rows without an OutdoorSetting tag.
            Try
                Me.BeginOperation()

                _isRun = True

                For i As Integer = 0 To Me.Sheets.MaxRows - 1
                    Me.ChangePowerMeterChannelItem(i)
                Next i

            Finally
                _isRun = False
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 電力測定チャンネルコンボボックスを変更します。
        ''' </summary>
        ''' <remarks>サーバーに設定されている電力測定項目のコンボボックスを作成し画面に設定します。</remarks>
        Public Sub ChangePowerMeterChannelItem(ByVal row As Integer)
            ' Builds the row's power-meter combo in column 7 from the PowerMeter channels of the
            ' server settings the SystemType selects. A stored channel that is not among the codes
            ' is reset to 0, and the children get the entity's value.
            If Not TypeOf Me.Sheets.Rows(row).Tag Is Midarel.Entity.OutdoorSetting Then
                Return
            End If

            Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(row).Tag, Midarel.Entity.OutdoorSetting)
            Dim servers As New List(Of Midarel.Entity.ServerSetting)
            Select Case Settings.SystemType
                Case SystemTypes.IG
                    ' For IG outside China the list is the controller followed by the intelligent
                    ' servers, so serverIndex 0 is the controller. In China only the controller is
                    ' used.
                    If Settings.CountryType <> CountryTypes.China Then
                        servers.Add(Settings.ControllerSetting)
                        servers.AddRange(Settings.IntelligentServerSettings)
                    Else
                        servers.Add(Settings.ControllerSetting)
                    End If

                Case SystemTypes.CSC, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: CSC's branch (the controller, which their file manager writes)
                    servers.Add(Settings.ControllerSetting)

                Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                    servers.Add(Settings.CompliantSetting)

                ' WEB uses the web server when integration is forbidden and all gateway servers
                ' otherwise.
                Case SystemTypes.WEB
                    If Settings.SystemSetting.IntegrationServer = Permissions.Forbidden Then
                        servers.Add(Settings.WebServerSetting)
                    Else
                        servers.AddRange(Settings.GatawayServerSettings)
                    End If
            End Select

            Dim meterColumn As Column = Me.Sheets.Columns(7)
            Dim editor As SuperiorComboEditor
            editor = CType(Me.Sheets.CloneEditor(meterColumn), SuperiorComboEditor)
            Dim oldValueExists As Boolean = False

            Dim items As New List(Of ComboItem)

            For serverIndex As Integer = 0 To servers.Count - 1
                Dim server As Midarel.Entity.ServerSetting = servers(serverIndex)
                For k As Integer = 0 To server.PulseCount - 1
                    Dim pulseInterface As Midarel.Entity.RelayInterface
                    ' In China, IG and CSC take their pulse interfaces from
                    ' ControllerBuildInSetting while still looping over the listed server's
                    ' PulseCount.
                    If Settings.CountryType = CountryTypes.China Then
                        If (Settings.SystemType = SystemTypes.IG OrElse Settings.SystemType = SystemTypes.CSC) Then
                            pulseInterface = Settings.ControllerBuildInSetting.PulseInterface(k)
                        Else
                            pulseInterface = server.PulseInterface(k)
                        End If
                    Else
                        pulseInterface = server.PulseInterface(k)
                    End If

                    For j As Integer = 0 To pulseInterface.Channels.Length - 1
                        Dim channnel As Midarel.Entity.Channel = pulseInterface.Channels(j)

                        If channnel.IOFunction = IOFunctions.PowerMeter Then
                            Dim code As Integer
                            If Settings.SystemType = SystemTypes.WEB Then
                                ' For WEB the code packs server, pulse interface and channel
                                ' indices. Example: server index 1, interface 2 and channel 3 give
                                ' ((1 × 4 + 2) × 8) + 3 + 1 = 52. Other types ask
                                ' Settings.GetInterfaceUniqueNo.
                                code = ((serverIndex * 4 + k) * 8) + j + 1
                            Else
                                code = Settings.GetInterfaceUniqueNo(serverIndex, k, j, IFFunctions.Power)
                            End If

                            Dim item As New ComboItem()
                            item.Content = channnel.Name
                            item.Value = code
                            items.Add(item)

                            If outdoor.PowerMeterChannel = code Then
                                oldValueExists = True
                            End If
                        End If
                    Next
                Next
            Next

            editor.Items.AddRange(items.ToArray())
            Me.Sheets(7, row).Editor = editor

            If Not oldValueExists Then
                Me.Sheets.SetValue(7, row, 0)
            End If

            Me.ChangeChildrenValue(7, row, outdoor.PowerMeterChannel)

            ' editor.Items counts whatever the cloned column editor already held as well as the
            ' added channels, and the cell is enabled only when more than one item results.
            Me.Sheets(7, row).Enabled = (editor.Items.Count > 1)
        End Sub

#End Region

#Region "運転チェック"

        ''' <summary>
        ''' 変更中かどうかのフラグをセットします。
        ''' </summary>
        Public Sub ChangeRunning(ByVal isRunning As Boolean)
            ' Lets other code set or clear the _isRun flag. Because the flag is Shared, the change
            ' affects every OutdoorSheets instance.
            _isRun = isRunning
        End Sub

#End Region

#Region "IComparerメンバー実装"

        ''' <summary>
        ''' Orders Range objects by TopRow for the Array.Sort in Remove. Row indices are not
        ''' negative, so the subtraction cannot overflow.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim xrange As Range = CType(x, Range)
            Dim yrange As Range = CType(y, Range)

            Return xrange.TopRow - yrange.TopRow
        End Function

#End Region


#Region "サーバー項目の変更"

        ''' <summary>
        ''' Fills the server combo for WEB. Without a permitted integration server there is one
        ''' entry, with value 0 and named after ServerSettings(0); every row is set to 0 and the
        ''' column is disabled. Otherwise gateways 1 to GatewayCount are listed from their
        ''' ServerSettings entries, and outdoor rows whose Server is 0 or beyond that count are
        ''' cleared. The column is enabled whenever any gateway exists.
        ''' </summary>
        Private Sub ChangeServerItemsWebBased()
            ' コンボボックスを取得します.
            Dim serverColumn As Column = Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = DirectCast(serverColumn.Editor, SuperiorComboEditor)
            editor.Items.Clear()

            If Settings.SystemSetting.IntegrationServer <> Permissions.Permit Then
                Dim item As New ComboItem()
                item.Content = Settings.ServerSettings(0).MasterName
                item.Value = 0
                editor.Items.Add(item)

                For rowindex As Integer = 0 To Sheets.Rows.Count - 1
                    Me.Sheets.SetValue(serverColumn.Index, rowindex, 0)
                Next rowindex
                serverColumn.Enabled = False

            Else
                For serverNo As Integer = 1 To Settings.SystemSetting.GatewayCount
                    Dim serverDefaultData As Midarel.Entity.ServerSetting = Settings.ServerSettings(serverNo)
                    Dim item As New ComboItem()
                    item.Content = serverDefaultData.MasterName
                    item.Value = serverNo
                    editor.Items.Add(item)
                Next serverNo

                For rowindex As Integer = 0 To Me.Sheets.Rows.Count - 1
                    If Not (TypeOf Me.Sheets.Rows(rowindex).Tag Is Midarel.Entity.OutdoorSetting) Then
                        Continue For
                    End If
                    'リストに存在しない場合は削除
                    Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(rowindex).Tag, Midarel.Entity.OutdoorSetting)
                    If outdoor.Server = 0 OrElse outdoor.Server > Settings.SystemSetting.GatewayCount Then
                        Me.Sheets.SetValue(serverColumn.Index, rowindex, Nothing)
                    End If
                Next rowindex
                serverColumn.Enabled = Not (Settings.SystemSetting.GatewayCount = 0)

            End If

        End Sub

        ''' <summary>
        ''' サーバーコンボボックス項目をセットします。
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeServerItemsTouchScreen()
            ' コンボボックスを取得します。
            Dim serverColumn As Column = Me.Sheets.Columns(0)
            ' CSC, MultiLocal and DualLocal get a single blank entry with value 0, every row set
            ' to 0 and the column disabled. IG lists the first GatewayCount intelligent servers by
            ' their No. Outdoor rows with a Server above that count are reset to 1, and the others
            ' are rewritten with their own Server. The column is enabled only when there is more
            ' than one choice.
            Dim editor As SuperiorComboEditor = DirectCast(serverColumn.Editor, SuperiorComboEditor)
            editor.Items.Clear()

            If Settings.SystemType = SystemTypes.CSC OrElse Settings.SystemType = SystemTypes.MultiLocal OrElse Settings.SystemType = SystemTypes.DualLocal Then ' MultiLocal, DualLocal: CSC's branch (the controller, which their file manager writes)
                Dim item As New ComboItem()
                item.Content = String.Empty
                item.Value = 0
                editor.Items.Add(item)

                For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Me.Sheets.SetValue(serverColumn.Index, rowIndex, 0)
                Next
                serverColumn.Enabled = False
            Else
                For index As Integer = 0 To Settings.SystemSetting.GatewayCount - 1
                    Dim serverDefaultData As Midarel.Entity.ServerSetting = Settings.IntelligentServerSettings(index)
                    Dim item As New ComboItem()
                    item.Content = serverDefaultData.MasterName
                    item.Value = serverDefaultData.No
                    editor.Items.Add(item)
                Next

                For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                    If Not TypeOf Me.Sheets.Rows(rowIndex).Tag Is Midarel.Entity.OutdoorSetting Then
                        Continue For
                    End If

                    Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(rowIndex).Tag, Midarel.Entity.OutdoorSetting)

                    ' リストに存在しない場合は1を設定
                    If outdoor.Server > Settings.SystemSetting.GatewayCount Then
                        Me.Sheets.SetValue(serverColumn.Index, rowIndex, 1)
                    Else
                        Me.Sheets.SetValue(serverColumn.Index, rowIndex, outdoor.Server)
                    End If
                Next

                serverColumn.Enabled = (editor.Items.Count > 1)
            End If
        End Sub

        ''' <summary>
        ''' サーバーコンボボックス項目をセットします。
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeServerItemsCompliant()
            ' コンボボックスを取得します。
            Dim serverColumn As Column = Me.Sheets.Columns(0)
            ' The compliant family has no server choice: one blank entry with value 0, every row
            ' set to 0, and the column disabled.
            Dim editor As SuperiorComboEditor = DirectCast(serverColumn.Editor, SuperiorComboEditor)
            Dim item As ComboItem

            editor.Items.Clear()

            item = New ComboItem()
            item.Content = String.Empty
            item.Value = 0
            editor.Items.Add(item)

            For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                Me.Sheets.SetValue(serverColumn.Index, rowIndex, 0)
            Next rowIndex

            serverColumn.Enabled = False
        End Sub


        ''' <summary>
        ''' サーバーコンボボックス項目をセットします。
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub ChangeServerItemsBACnet()
            ' コンボボックスを取得します。
            Dim serverColumn As Column = Me.Sheets.Columns(0)
            ' Lists gateways 1 to GatewayCount from ServerSettings, so ServerSettings(0) is never
            ' offered here. Outdoor rows whose Server is 0 or above that count are cleared. The
            ' column is enabled only with more than one gateway.
            Dim editor As SuperiorComboEditor = DirectCast(serverColumn.Editor, SuperiorComboEditor)
            Dim item As ComboItem

            Dim serverDefaultData As Midarel.Entity.ServerSetting

            editor.Items.Clear()


            For index As Integer = 1 To Settings.SystemSetting.GatewayCount
                serverDefaultData = Settings.ServerSettings(index)
                item = New ComboItem()
                item.Content = serverDefaultData.MasterName
                item.Value = index
                editor.Items.Add(item)
            Next

            For rowIndex As Integer = 0 To Me.Sheets.Rows.Count - 1
                If Not TypeOf Me.Sheets.Rows(rowIndex).Tag Is Midarel.Entity.OutdoorSetting Then
                    Continue For
                End If

                Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(rowIndex).Tag, Midarel.Entity.OutdoorSetting)

                ' リストに存在しない場合は削除
                If outdoor.Server = 0 OrElse outdoor.Server > Settings.SystemSetting.GatewayCount Then
                    Me.Sheets.SetValue(serverColumn.Index, rowIndex, Nothing)
                End If
            Next

            serverColumn.Enabled = (Settings.SystemSetting.GatewayCount > 1)
        End Sub

        ''' <summary>
        ''' Same rule as the BACnet version: gateways 1 to GatewayCount are listed, invalid servers
        ''' are cleared, and the column is enabled only with more than one gateway.
        ''' </summary>
        Private Sub ChangeServerItemsMultiRemote()
            ' コンボボックスを取得します.
            Dim serverColumn As Column = Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = DirectCast(serverColumn.Editor, SuperiorComboEditor)

            editor.Items.Clear()

            For serverNo As Integer = 1 To Settings.SystemSetting.GatewayCount

                Dim serverDefaultData As Midarel.Entity.ServerSetting = Settings.ServerSettings(serverNo)
                Dim item As New ComboItem()
                item.Content = serverDefaultData.MasterName
                item.Value = serverNo
                editor.Items.Add(item)
            Next serverNo

            For rowindex As Integer = 0 To Me.Sheets.Rows.Count - 1
                If Not (TypeOf Me.Sheets.Rows(rowindex).Tag Is Midarel.Entity.OutdoorSetting) Then
                    Continue For
                End If

                Dim outdoor As Midarel.Entity.OutdoorSetting = CType(Me.Sheets.Rows(rowindex).Tag, Midarel.Entity.OutdoorSetting)
                If outdoor.Server = 0 OrElse outdoor.Server > Settings.SystemSetting.GatewayCount Then
                    Me.Sheets.SetValue(serverColumn.Index, rowindex, Nothing)
                End If
            Next rowindex

            serverColumn.Enabled = (Settings.SystemSetting.GatewayCount > 1)
        End Sub

#End Region

#Region " 屋外機番号 2次チェック "

        ''' <summary>屋外機番号が専用番号かどうかを返します</summary>
        Public Function CheckOutdoorNo(ByVal no As Integer) As Boolean
            ' Returns True when no is 61, 62 or 63, the values of OutdoorNoCustomIndoor,
            ' OutdoorNoGeneralPurpose and OutdoorNoHeatExchange. On the new touch-screen version
            ' nothing is reserved, matching NumberingSerialNoMissingTsc.
            If SettingUtility.CheckTouchScreenNewVersion(Settings) Then
                Return False
            End If
            Select Case no
                Case 61, 62, 63
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' 屋外機並列台数チェック
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CheckInterfaceCount()
            ' Validates the whole sheet. For each distinct Server,InterfaceNo pair among the
            ' outdoor rows, it counts the matching settings in Settings.OutdoorSettings. When a
            ' count is above OutdoorMaxSameLine, it throws InadequateInputException pointing at
            ' column 1 of the first row with that pair. Example: 25 settings on server 1,
            ' interface 2 fail at the first such row.
            Dim url As String = String.Empty
            Select Case Settings.SystemType
                Case SystemTypes.IG
                    url = Me.GetMessage(MessageID.M273)
                Case SystemTypes.CSC, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: CSC's branch (the controller, which their file manager writes)
                    url = Me.GetMessage(MessageID.M273)
                Case SystemTypes.CSM, SystemTypes.CSML, SystemTypes.Simple, SystemTypes.Simplel
                    url = Me.GetMessage(MessageID.M272)
                Case SystemTypes.BACnet
                    url = Me.GetMessage(MessageID.M273)
                Case SystemTypes.MultiRemote
                    url = Me.GetMessage(MessageID.M273)
                Case Else
                    url = Me.GetMessage(MessageID.M272)
            End Select

            Dim rowCount As Integer
            Dim key As String
            Dim rows As List(Of String)
            Dim outdoor As Midarel.Entity.OutdoorSetting
            rows = New List(Of String)
            '
            '# 並列台数はインターフェースごとに集計し、上限値 24 を超えていないかチェック
            '
            For i As Integer = 0 To Me.Sheets.MaxRows - 1
                If Not TypeOf Me.Sheets.Rows(i).Tag Is Midarel.Entity.OutdoorSetting Then
                    Continue For
                End If

                outdoor = CType(Me.Sheets.Rows(i).Tag, Midarel.Entity.OutdoorSetting)
                key = String.Format("{0},{1}", outdoor.Server, outdoor.InterfaceNo)

                '既出のインターフェース番号の場合
                If rows.Contains(key) Then
                    Continue For
                End If

                rowCount = Settings.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo).Count

                '屋外機台数チェック
                If rowCount > Me.OutdoorMaxSameLine Then
                    Throw New InadequateInputException(Me.GetMessage(MessageID.M274, url, Me.OutdoorMaxSameLine), Me.Sheets, 1, i)
                End If

                ' Recording the key means each pair is counted only once, at its first row.
                rows.Add(key)
            Next

        End Sub

#End Region

    End Class


End Namespace
