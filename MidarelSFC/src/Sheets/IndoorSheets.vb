' Keeps a spreadsheet grid of indoor units and the zone's list of IndoorSetting objects in step,
' with each row's Tag holding the unit it displays. Row operations change the sheet, and Add,
' Copy, Insert, Remove and the model-ordered Up and Down change the zone's list as well;
' NumberingModelID then renumbers ModelIDs by list position and remaps ParentIDs. The
' Change...Item helpers rebuild per-row combo editors and enabled states according to
' Settings.SystemType. The Shared _isRun flag, held by SetValue and the single-row Copy, makes the
' numbering routines return at once, so bulk work is renumbered once afterwards. Serial numbers
' are assigned per server, and NumberingSerialNoMissing stores the last number used for each
' server in OptionSetting.LastLocalIndoorSerialNo.
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.UI.Forms.Control.Edit
Imports Midarel.SFC.Util
Imports Midarel.SFC.Utility
Imports PSC.Framework.Util
Imports PSC.Framework.UI.Forms.Control
Imports System.Globalization
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors

Namespace Sheets
    ''' <summary>
    ''' Sheet controller for the indoor-unit grid of one zone. It uses the Sheets, Settings,
    ''' BeginOperation and EndOperation members of AbstractSheets, and implements IComparer so that
    ''' Remove can sort the selected ranges by their top row. Most helpers read the IndoorSetting
    ''' from a row's Tag rather than from its cells, so the Tag must be set before they run.
    ''' </summary>
    Public Class IndoorSheets
        Inherits AbstractSheets
        Implements IComparer

#Region "Instance variables(private)"

        ''' <summary>
        ''' Line-address ranges applied per row by ChangeInputRange: ordinary units 0 to 32, multi
        ''' units 1 to 28, custom units 1 to 30, generic units fixed at 31 and DIO units fixed at 1.
        ''' When a range's minimum equals its maximum the line-address cell is disabled, so the two
        ''' fixed kinds cannot be edited.
        ''' </summary>
        Private Const LineAddressMinimum As Integer = 0
        Private Const LineAddressMaximum As Integer = 32
        Private Const MultiLineAddressMinimum As Integer = 1
        Private Const MultiLineAddressMaximum As Integer = 28
        Private Const CustomLineAddressMinimum As Integer = 1
        Private Const CustomLineAddressMaximum As Integer = 30
        Private Const OtherLineAddressMinimum As Integer = 31
        Private Const OtherLineAddressMaximum As Integer = 31
        Private Const DioLineAddressMaxMin As Integer = 1 'DIOは任意なし
        ''' <summary>
        ''' Base for the interface number shown for a DIO unit: ChangeInterfaceItem displays 65 plus
        ''' the DIO interface's own number minus 1. Copy also uses it as the threshold at which an
        ''' incremented model number is held at IndoorMaxSameLine.
        ''' </summary>
        Private Const DioInterfaceNoBase As Integer = 65
        ''' <summary>
        ''' Largest number of units allowed on one server and interface pair. CheckCopy compares the
        ''' existing count plus the selected rows against it, and Copy uses it as the ceiling for a
        ''' copied model number.
        ''' </summary>
        Private Const IndoorMaxSameLine As Integer = 64
        ''' <summary>
        ''' Unit-count ceilings that CheckCopy chooses by system type: this value times 8 (2048) for
        ''' types without their own case, 512 for the touch-screen and controller family, and 128
        ''' for the compliant family.
        ''' </summary>
        Private Const IndoorMaxUnitToServer As Integer = 256
        Private Const IndoorMaxUnitToServerTsc As Integer = 512
        Private Const IndoorMaxUnitToServerCm As Integer = 128

        ''' <summary>
        ''' The zone whose Children list backs the sheet. Add appends to it, Insert, Up and Down
        ''' insert at positions taken from rows, Remove deletes from it, and SetValue rebuilds the
        ''' rows from it while skipping children that are not IndoorSetting.
        ''' </summary>
        Private _zone As ZoneComposite
        ''' <summary>
        ''' Shared by every instance, not kept per sheet. While it is True, NumberingModelID,
        ''' NumberingSerialNo and NumberingSerialNoMissing return without doing anything. Copy and
        ''' SetValue set it for their whole run and clear it in Finally, so renumbering happens once
        ''' afterwards instead of once per row.
        ''' </summary>
        Private Shared _isRun As Boolean = False

#End Region

#Region "Creator"

        ''' <summary>
        ''' Keeps the zone for the row operations; the sheet and the settings go to the base class.
        ''' </summary>
        Public Sub New(ByVal sheets As SettingSheet, _
                       ByVal settings As Settings, _
                       ByVal zone As ZoneComposite)
            MyBase.New(sheets, settings)
            Me._zone = zone
        End Sub

#End Region

#Region "Method(public)"

#Region "AbstractSheets"

        ''' <summary>
        ''' Appends one empty unit at the bottom. It grows the sheet, creates an IndoorSetting in
        ''' the zone and ties it to the new row through Tag, then seeds the server and file-write
        ''' cells per system type. Finally it renumbers model IDs and rebuilds the zone-name and
        ''' channel editors. IsRunning is set for the duration and cleared in Finally even when a
        ''' step throws.
        ''' </summary>
        Public Overrides Sub Add()
            Try
                Me.BeginOperation()

                Me.Sheets.IsRunning = True

                ' Growing MaxRows first makes the new row the last one, so its index is MaxRows -
                ' 1: going from 4 to 5 rows gives index 4.
                Me.Sheets.MaxRows += 1

                Dim addRowIndex As Integer = Me.Sheets.MaxRows - 1
                ' When the server column is hidden the cursor starts on column 1, so the new row
                ' opens on a column the user can see.
                If Me.Sheets.Columns(0).Hidden Then
                    Me.Sheets.ActivePosition = New Position(1, addRowIndex)
                Else
                    Me.Sheets.ActivePosition = New Position(0, addRowIndex)
                End If

                ' The unit joins the zone before its fields are set. It inherits the zone's demand
                ' number, subtotal level and tally classification, and its model number starts at
                ' 0.
                Dim addUnit As New IndoorSetting
                Me._zone.Add(addUnit)
                addUnit.ModelNo = 0
                addUnit.DemandNo = Me._zone.DemandNo
                addUnit.SubTotalZoneLevel = Me._zone.SubTotalZoneLevel
                addUnit.TallyClassification = Me._zone.TallyClassification

                ' The Tag must be assigned before ChangeInputRange, ChangeInterfaceItem and
                ' ChangeChannelItem run, because each of them reads the IndoorSetting from the
                ' row's Tag.
                Me.Sheets.Rows(addRowIndex).Tag = addUnit

                ' Web systems choose the server without touching input ranges or interface lists.
                ' The server is 0 when no integration server is accessible and 1 when exactly one
                ' gateway exists; in any other case the cell is left for the user to choose.
                Select Case Me.Settings.SystemType
                    Case SystemTypes.Web
                        'Spreadの初期選択を追加する
                        If Me.Settings.SystemSetting.IntegrationServer <> Permissions.Accessible Then
                            'ゲートウェイが未登録
                            Me.Sheets.SetValue(ElementIndex.Server, addRowIndex, 0)
                        Else
                            'ゲートウェイ台数が１台
                            If Me.Settings.SystemSetting.GatewayCount = 1 Then
                                Me.Sheets.SetValue(ElementIndex.Server, addRowIndex, 1)
                            End If
                        End If
                        Me.Sheets.SetValue(ElementIndex.FileWrite, addRowIndex, addUnit.FileWrite)

                    ' All other systems first clamp the line address. The server then defaults to
                    ' 1 for TouchScreen, for MultiRemote and for Bacnet with a single gateway, and
                    ' to 0 in every other case. The interface list is rebuilt for that server.
                    Case Else
                        Me.ChangeInputRange(addRowIndex)
                        If Me.Settings.SystemType = SystemTypes.TouchScreen Then
                            Me.Sheets.SetValue(ElementIndex.Server, addRowIndex, 1)

                        ElseIf (Me.Settings.SystemType = SystemTypes.Bacnet AndAlso Me.Settings.SystemSetting.GatewayCount = 1) Then
                            Me.Sheets.SetValue(ElementIndex.Server, addRowIndex, 1)
                        ElseIf Me.Settings.SystemType = SystemTypes.MultiRemote Then
                            Me.Sheets.SetValue(ElementIndex.Server, addRowIndex, 1)
                        Else
                            Me.Sheets.SetValue(ElementIndex.Server, addRowIndex, 0)
                        End If
                        Me.ChangeInterfaceItem(addRowIndex)

                        Me.Sheets.SetValue(ElementIndex.FileWrite, addRowIndex, addUnit.FileWrite)
                End Select

                ' Gives the new unit the ModelID that matches its position in the zone list. This
                ' only takes effect when no Copy or SetValue is running, because of the shared
                ' _isRun flag.
                Me.NumberingModelID()

                ' ActivePosition was moved to the new row above, so this clears the parent ID of
                ' the added unit and leaves it standing alone.
                Me.Sheets.SetValue(ElementIndex.ParentID, Me.Sheets.ActivePosition.Row, 0)
                Me.ChangeZoneNameItem()
                Me.ChangeChannelItem(addRowIndex)

            Finally
                ' Cleared in Finally so that a failure in any step above does not leave the sheet
                ' marked as running.
                Me.Sheets.IsRunning = False
                Me.EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' Duplicates the unit in the active row into a new last row. It clones the IndoorSetting,
        ''' adds the clone to the zone, copies the row's cell values and formats, then adjusts the
        ''' unit name, model number, serial number and DIO fields of the copy. ModelIDs are not
        ''' renumbered here because _isRun is set; Copy(count) renumbers once after all copies are
        ''' made.
        ''' </summary>
        Public Overrides Sub Copy()
            Try
                _isRun = True
                Me.BeginOperation() 'ShowMassage解除対策
                Me.Sheets.MaxRows += 1
                ' Despite its name, this is the source row at the active position; the copy goes
                ' into the row added just above.
                Dim newRow As GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows(Me.Sheets.ActivePosition.Row)
                Dim newIndoor As IndoorSetting = DirectCast(newRow.Tag, IndoorSetting)
                ' The new row gets a clone, so later edits to the copy do not reach the source
                ' unit.
                Dim addUnit As IndoorSetting = DirectCast(newIndoor.Clone, IndoorSetting)
                Dim addPosition As Position
                Me._zone.Add(addUnit)
                Me.Sheets.Rows(Me.Sheets.MaxRows - 1).Tag = addUnit
                Me.ChangeChannelItem(Me.Sheets.MaxRows - 1)

                Dim lineAddress As Integer
                With Me.Sheets
                    addPosition = New Position(0, Me.Sheets.MaxRows - 1)
                    ' ‾Checkフラグをコピーしない
                    .Copy(New Range(0, .ActivePosition.Row, Me.Sheets.Columns.Count - 1, .ActivePosition.Row), addPosition, DataTransferMode.Value)
                    .Copy(New Range(0, .ActivePosition.Row, Me.Sheets.Columns.Count - 1, .ActivePosition.Row), addPosition, DataTransferMode.Format)


                    'Unit Nameの自動変更
                    If Not String.IsNullOrEmpty(newIndoor.UnitName) AndAlso _
                       NumberUtils.IsNumeric(newIndoor.UnitName.Substring(newIndoor.UnitName.Length - 1, 1)) Then
                        Me.Sheets.SetValue(ElementIndex.UnitName, addPosition.Row, PSC.Framework.Util.StringUtils.IncrementString(newIndoor.UnitName))
                    End If


                    'MODEL NOの自動変更
                    lineAddress = newIndoor.ModelNo + 1

                    If lineAddress >= DioInterfaceNoBase Then
                        lineAddress = IndoorMaxSameLine
                    End If

                    Me.Sheets.SetValue(ElementIndex.ModelNo, addPosition.Row, lineAddress)

                    ' The copy starts without a local serial number, so the numbering routines can
                    ' give it its own.
                    Me.Sheets.SetValue(ElementIndex.LocalSerialNo, addPosition.Row, 0)
                    ' A copy of a DIO unit does not stay DIO. It takes the model type, unit type,
                    ' line address and model name of a fresh IndoorSetting, with model number 0.
                    If addUnit.ModelType = ModelTypes.Dio Then
                        Dim defaultSetting As New IndoorSetting

                        addUnit.ModelType = defaultSetting.ModelType
                        addUnit.UnitType = defaultSetting.UnitType
                        Me.Sheets.SetValue(ElementIndex.LineAddress, addPosition.Row, defaultSetting.LineAddress)
                        Me.Sheets.SetValue(ElementIndex.ModelNo, addPosition.Row, 0)
                        Me.Sheets.SetValue(ElementIndex.ModelName, addPosition.Row, defaultSetting.ModelName)
                    End If

                    ' Puts the cursor on the copy: column 1 for the listed system types and for
                    ' Bacnet except with one particular server type; otherwise the first visible
                    ' column.
                    Select Case (Me.Settings.SystemType)
                        Case SystemTypes.Controller
                            Me.Sheets.ActivePosition = New Position(1, addPosition.Row)
                        Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2
                            Me.Sheets.ActivePosition = New Position(1, addPosition.Row)
                        Case SystemTypes.Bacnet
                            '2009/12/14
                            If (Me.Settings.ServerType = ServerTypes.RoomPac) Then
                                Me.MoveToFirstVisibleColumn(addPosition.Row)
                            Else
                                Me.Sheets.ActivePosition = New Position(1, addPosition.Row)
                            End If
                        Case SystemTypes.MultiRemote
                            Me.Sheets.ActivePosition = New Position(1, addPosition.Row)
                        Case Else
                            Me.MoveToFirstVisibleColumn(addPosition.Row)
                    End Select
                End With

            Finally
                Me.EndOperation()

                ' Cleared in Finally so that a failed copy does not leave the shared flag set,
                ' which would keep renumbering switched off for every sheet.
                _isRun = False
            End Try

        End Sub

        ''' <summary>
        ''' Copies every selected indoor row count times, reselecting each selected row through
        ''' UIReSelection before its copies are made. Copies are appended at the bottom, so the
        ''' indices of the selected rows stay valid during the loop. Because the single-row Copy
        ''' suppresses renumbering, zone names and ModelIDs (and Web serial numbers) are refreshed
        ''' once at the end.
        ''' </summary>
        Public Overloads Overrides Sub Copy(ByVal count As Integer)
            Try
                Me.BeginOperation() 'ShowMassage解除対策
                Me.Sheets.IsRunning = True

                Dim okValue As Integer = Me.Sheets.GetSelectedTopRow
                Dim ngValue As Integer = Me.Sheets.GetSelectedBottomRow

                For i As Integer = okValue To ngValue
                    ' Rows whose Tag is not an IndoorSetting are not copied.
                    If Not TypeOf Me.Sheets.Rows(i).Tag Is IndoorSetting Then Continue For

                    ' The range string is built from i + 1, so row index 2 becomes "3:3".
                    Me.Sheets.UIReSelection(New Range(String.Format("{0}:{0}", i + 1)))

                    For j As Integer = 0 To count - 1
                        Me.Copy()
                    Next j
                Next i

                Me.ChangeZoneNameItem()
                Me.NumberingModelID()

                ' Web serial numbers restart per server in list order (see NumberingSerialNo), so
                ' they are redone after the copies.
                If Me.Settings.SystemType = SystemTypes.Web Then
                    Me.NumberingSerialNo()
                End If
            Finally
                Me.Sheets.IsRunning = False
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Deletes every selected row and its unit, then closes the gap this leaves in model IDs
        ''' and parent links. Finally it rewrites the ModelID and ParentID cells of all remaining
        ''' rows.
        ''' </summary>
        Public Overrides Sub Remove()
            Try
                Me.BeginOperation() 'ShowMassage解除対策
                Dim ranges As Range() = Me.Sheets.GetSelectedRows
                ' Ranges are sorted by top row through Compare so that removeCount, the number of
                ' rows already deleted, shifts later indices correctly. With selections 2-3 and 6,
                ' it deletes index 2, then index 2 again (old row 3), then index 4 (old row 6).
                Array.Sort(ranges, DirectCast(Me, IComparer))


                ' The indoor list is read once, before any removal. Each removal then lowers by
                ' one every ModelID above the removed one and repairs ParentID references to it.
                Dim list As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList

                Dim removeCount As Integer = 0
                For Each sheetRange As Range In ranges

                    For i As Integer = sheetRange.TopRow To sheetRange.BottomRow
                        Dim removeRow As GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows(i - removeCount)

                        'ここでSettingから削除
                        Dim removeUnit As IndoorSetting = DirectCast(removeRow.Tag, IndoorSetting)
                        Me._zone.Remove(removeUnit)

                        For Each target As IndoorSetting In list
                            If target.ModelID > removeUnit.ModelID Then
                                target.ModelID -= 1
                            End If

                            ' Children of the removed unit stand alone with ParentID 0; under
                            ' Bacnet each of them keeps a clone of the removed unit's control-link
                            ' mode. ParentIDs above the removed ID drop by one, matching the
                            ' ModelID shift. For example, removing ModelID 3 turns ModelID 5 into
                            ' 4 and ParentID 5 into 4.
                            If Not target.IsParent AndAlso target.ParentID = removeUnit.ModelID Then
                                target.ParentID = 0 'やはり任意にわける
                                ' THの場合には子機が親機から削除される際に親機の値がコピーされる
                                If Me.Settings.SystemType = SystemTypes.Bacnet Then
                                    target.ControlLink.Mode = removeUnit.ControlLink.Mode.Clone
                                End If
                            ElseIf Not target.IsParent AndAlso target.ParentID > removeUnit.ModelID Then
                                target.ParentID -= 1
                            End If
                        Next

                        ' The sheet row is deleted at its current index, which equals i -
                        ' removeCount.
                        Me.Sheets.RemoveRow(removeRow.Index, 1, False)
                        removeCount += 1
                    Next
                Next

                Dim setting As IndoorSetting
                ' After all deletions, the ModelID and ParentID cells of every remaining row are
                ' rewritten from the settings; every row's Tag is expected to be an IndoorSetting
                ' here.
                For i As Integer = 0 To Me.Sheets.MaxRows - 1
                    Dim targetRow As GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows(i)
                    setting = DirectCast(targetRow.Tag, IndoorSetting)
                    Me.Sheets.SetValue(ElementIndex.ModelID, targetRow.Index, setting.ModelID)
                    Me.Sheets.SetValue(ElementIndex.ParentID, targetRow.Index, setting.ParentID)
                Next
                If Me.Settings.SystemType = SystemTypes.Web Then
                    'シリアル番号の再設定
                    Me.NumberingSerialNo()
                End If
            Finally
                Me.EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' Inserts an empty unit above the active row, both in the sheet and in the zone's
        ''' Children, at the position of the unit currently in that row. It then seeds defaults the
        ''' same way as Add and renumbers.
        ''' </summary>
        Public Overrides Sub Insert()
            Try
                Me.BeginOperation() 'ShowMassage解除対策
                Me.Sheets.IsRunning = True

                Dim rows As GrapeCity.Win.ElTabelleSheet.Rows = Me.Sheets.Rows
                Dim parentIndex As Integer
                ' Read before InsertRow, while the active row still holds the unit that will end
                ' up just below the new row.
                Dim parent As IndoorSetting = DirectCast(rows(Me.Sheets.ActivePosition.Row).Tag, IndoorSetting)

                Dim insertRowIndex As Integer = Me.Sheets.ActivePosition.Row
                Me.Sheets.InsertRow(insertRowIndex, False)

                If Me.Sheets.Columns(0).Hidden Then
                    Me.Sheets.ActivePosition = New Position(1, insertRowIndex)
                Else
                    Me.Sheets.ActivePosition = New Position(0, insertRowIndex)
                End If

                Dim setUnit As New IndoorSetting
                ' The new unit takes the index the active unit had in Children, so in the model it
                ' sits just before that unit.
                parentIndex = Me._zone.Children.IndexOf(parent)
                Me._zone.Children.Insert(parentIndex, setUnit)
                setUnit.ModelNo = 0
                setUnit.DemandNo = Me._zone.DemandNo
                setUnit.SubTotalZoneLevel = Me._zone.SubTotalZoneLevel
                setUnit.TallyClassification = Me._zone.TallyClassification

                Me.Sheets.Rows(insertRowIndex).Tag = setUnit

                ' Same server defaults as Add; in this method FileWrite is written only in the
                ' non-Web branch.
                Select Case Me.Settings.SystemType
                    Case SystemTypes.Web
                        'Spreadの初期選択を追加する
                        If Me.Settings.SystemSetting.IntegrationServer <> Permissions.Accessible Then
                            'ゲートウェイが未登録
                            Me.Sheets.SetValue(ElementIndex.Server, insertRowIndex, 0)
                        Else
                            'ゲートウェイ台数が１台
                            If Me.Settings.SystemSetting.GatewayCount = 1 Then
                                Me.Sheets.SetValue(ElementIndex.Server, insertRowIndex, 1)
                            End If
                        End If

                    Case Else
                        Me.ChangeInputRange(insertRowIndex)
                        If Me.Settings.SystemType = SystemTypes.TouchScreen Then
                            Me.Sheets.SetValue(ElementIndex.Server, insertRowIndex, 1)
                        ElseIf (Me.Settings.SystemType = SystemTypes.Bacnet AndAlso Me.Settings.SystemSetting.GatewayCount = 1) Then
                            Me.Sheets.SetValue(ElementIndex.Server, insertRowIndex, 1)
                        ElseIf Me.Settings.SystemType = SystemTypes.MultiRemote Then
                            Me.Sheets.SetValue(ElementIndex.Server, insertRowIndex, 1)
                        Else
                            Me.Sheets.SetValue(ElementIndex.Server, insertRowIndex, 0)
                        End If
                        Me.ChangeInterfaceItem(insertRowIndex)
                        Me.Sheets.SetValue(ElementIndex.FileWrite, insertRowIndex, setUnit.FileWrite)
                End Select

                Me.NumberingModelID()


                ' ActivePosition points at the inserted row, so this clears that unit's parent ID.
                Me.Sheets.SetValue(ElementIndex.ParentID, Me.Sheets.ActivePosition.Row, 0)
                Me.ChangeZoneNameItem()
                Me.ChangeChannelItem(insertRowIndex)

            Finally
                Me.Sheets.IsRunning = False
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Moves the selected block of rows up by one, swapping it with the row just above. The top
        ''' selected row must be at least 1, since the method reads row okValue - 1. Afterwards the
        ''' server, zone-name and model-ID columns are refreshed and the selection follows the
        ''' block.
        ''' </summary>
        Public Sub Up()
            Try
                Me.BeginOperation() 'ShowMassage解除対策
                Me.Sheets.IsRunning = True

                Dim okValue As Integer = Me.Sheets.GetSelectedTopRow
                Dim ngValue As Integer = Me.Sheets.GetSelectedBottomRow

                ' When the sheet is sorted by ModelID ascending, row order is taken as Children
                ' order and the move is made in the model. The unit above the block is taken out
                ' and reinserted at ngValue, then rows okValue - 1 to ngValue are redrawn from
                ' Children. Example: with selection 3-5, the unit at 2 moves to 5, and the units
                ' formerly at 3, 4 and 5 sit at 2, 3 and 4.
                If Me.Sheets.SortKey = ElementIndex.ModelID AndAlso Me.Sheets.SortKeyOrder = SortOrder.Ascending Then

                    Dim removeUnit As IndoorSetting = DirectCast(Me.Sheets.Rows(okValue - 1).Tag, IndoorSetting)
                    Me._zone.Children.Remove(removeUnit)
                    Me._zone.Children.Insert(ngValue, removeUnit)

                    For i As Integer = okValue - 1 To ngValue
                        Me.SetData(i, DirectCast(Me._zone.Children(i), IndoorSetting))
                    Next

                Else
                    ' With any other sort, only the sheet rows are reordered. The block's units
                    ' followed by the unit above are written back starting at okValue - 1, so rows
                    ' 2-5 receive the units of rows 3, 4, 5 and then 2.
                    Dim tmp As New List(Of IndoorSetting)

                    For i As Integer = okValue To ngValue
                        tmp.Add(DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting))
                    Next

                    'upする行データ
                    tmp.Add(DirectCast(Me.Sheets.Rows(okValue - 1).Tag, IndoorSetting))

                    For i As Integer = okValue - 1 To ngValue
                        Me.SetData(i, tmp.Item(i - okValue + 1))
                    Next

                End If

                Me.ChangeServerItem()
                Me.ChangeZoneNameItem()
                Me.NumberingModelID()

                'up後の位置を選択
                Me.Sheets.ActivePosition = New Position(Me.Sheets.ActivePosition.Column, okValue - 1)
                ' Reselects the block, across all columns, at its new place one row higher.
                Me.Sheets.UIReSelection(New Range(0, okValue - 1, Me.Sheets.MaxColumns - 1, ngValue - 1, RangeStyle.Row))

            Finally
                Me.Sheets.IsRunning = False
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Mirror of Up: moves the selected block down by one, swapping it with the row just below.
        ''' A row must exist at ngValue + 1.
        ''' </summary>
        Public Sub Down()

            Try
                Me.BeginOperation() 'ShowMassage解除対策
                Me.Sheets.IsRunning = True

                Dim okValue As Integer = Me.Sheets.GetSelectedTopRow
                Dim ngValue As Integer = Me.Sheets.GetSelectedBottomRow

                ' In ModelID-ascending order, the unit below the block is moved in Children to
                ' okValue. With selection 2-4, the unit at 5 goes to 2 and rows 2 to 5 are
                ' redrawn.
                If Me.Sheets.SortKey = ElementIndex.ModelID AndAlso Me.Sheets.SortKeyOrder = SortOrder.Ascending Then

                    Dim removeUnit As IndoorSetting = DirectCast(Me.Sheets.Rows(ngValue + 1).Tag, IndoorSetting)
                    Me._zone.Children.Remove(removeUnit)
                    Me._zone.Children.Insert(okValue, removeUnit)
                    For i As Integer = okValue To ngValue + 1
                        Me.SetData(i, DirectCast(Me._zone.Children(i), IndoorSetting))
                    Next

                Else
                    ' With any other sort, the unit below is put first and the block after it, and
                    ' the list is written to rows okValue to ngValue + 1.
                    Dim tmp As New List(Of IndoorSetting)
                    For i As Integer = okValue To ngValue
                        tmp.Add(DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting))
                    Next

                    'downする行データ
                    tmp.Insert(0, DirectCast(Me.Sheets.Rows(ngValue + 1).Tag, IndoorSetting))

                    For i As Integer = okValue To ngValue + 1
                        Me.SetData(i, tmp.Item(i - okValue))
                    Next

                End If
                Me.ChangeServerItem()
                Me.ChangeZoneNameItem()
                Me.NumberingModelID()

                'down後の位置を選択
                Me.Sheets.ActivePosition = New Position(Me.Sheets.ActivePosition.Column, okValue + 1)
                ' Reselects the block at its new place, one row lower.
                Me.Sheets.UIReSelection(New Range(0, okValue + 1, Me.Sheets.MaxColumns - 1, ngValue + 1, RangeStyle.Row))

            Finally
                Me.Sheets.IsRunning = False
                Me.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Sets every row's serial-number cell to 0 and resets the stored last serial numbers to a
        ''' single "0", so the next numbering starts from zero.
        ''' </summary>
        Public Sub ClearSerialNo()
            Try
                Me.BeginOperation() 'ShowMassage解除対策

                For i As Integer = 0 To Me.Sheets.MaxRows - 1
                    Me.Sheets.SetValue(ElementIndex.LocalSerialNo, i, 0)
                Next

                Me.Settings.OptionSetting.LastLocalIndoorSerialNo = "0"

            Finally
                Me.EndOperation()
            End Try
        End Sub

        ''' <remarks>データからシート値を設定します。</remarks>
        Public Overrides Sub SetValue()

            ' Rebuilds the sheet from the zone's Children. It clears all rows, adds one row per
            ' IndoorSetting, configures that row's editors and writes every field. It then
            ' refreshes the server column, the unit-name length limit and the zone-name lists,
            ' sets ModelID as the sort key and fits the column widths. _isRun is held for the
            ' whole rebuild, so the numbering routines do nothing in the meantime.
            Try
                _isRun = True
                Me.BeginOperation() 'ShowMassage解除対策

                Me.Sheets.MaxRows = 0

                'シートへの設定値
                Dim setRow As GrapeCity.Win.ElTabelleSheet.Row
                Dim setIndoor As IndoorSetting
                Dim otherCount As Integer = 0

                For i As Integer = 0 To Me._zone.Children.Count - 1

                    ' Children that are not IndoorSetting get no row, and otherCount keeps the row
                    ' indices dense. For Children [unit, other, unit], rows 0 and 1 are filled,
                    ' the second unit going to row 2 - 1.
                    If TypeOf Me._zone.Children.Item(i) IsNot IndoorSetting Then
                        otherCount += 1
                        Continue For

                    End If


                    Me.Sheets.MaxRows += 1

                    setIndoor = DirectCast(Me._zone.Children.Item(i), IndoorSetting)
                    setRow = Me.Sheets.Rows(i - otherCount)
                    setRow.Tag = setIndoor

                    ' Editors are prepared before their values are written: line-address range,
                    ' channel lists, server value, then the interface list. The combo lists
                    ' therefore exist when the matching values are set.
                    Me.ChangeInputRange(setRow.Index)

                    Me.ChangeChannelItem(setRow.Index)

                    With Me.Sheets
                        .SetValue(ElementIndex.Server, setRow.Index, setIndoor.Server)
                        Me.ChangeInterfaceItem(setRow.Index)

                        .SetValue(ElementIndex.InterfaceNo, setRow.Index, setIndoor.InterfaceNo)
                        .SetValue(ElementIndex.CentralAddress, setRow.Index, setIndoor.CentralAddress)
                        .SetValue(ElementIndex.LineAddress, setRow.Index, setIndoor.LineAddress)
                        .SetValue(ElementIndex.ModelNo, setRow.Index, setIndoor.ModelNo)
                        .SetValue(ElementIndex.ModelID, setRow.Index, setIndoor.ModelID)
                        .SetValue(ElementIndex.ParentID, setRow.Index, setIndoor.ParentID)
                        .SetValue(ElementIndex.ModelName, setRow.Index, setIndoor.ModelName)
                        .SetValue(ElementIndex.UnitName, setRow.Index, setIndoor.UnitName)
                        .SetValue(ElementIndex.DoorLockChannel, setRow.Index, setIndoor.DoorLockChannel)
                        .SetValue(ElementIndex.FireAlarmChannel, setRow.Index, setIndoor.FireAlarmChannel)
                        .SetValue(ElementIndex.PowerMeterChannel, setRow.Index, setIndoor.PowerMeterChannel)
                        .SetValue(ElementIndex.FileWrite, setRow.Index, setIndoor.FileWrite)
                        .SetValue(ElementIndex.GeneralPurposeInterfaceIndoor, setRow.Index, setIndoor.GeneralPurposeInterfaceIndoor)
                        .SetValue(ElementIndex.GeneralPurposeInterfaceOutdoor, setRow.Index, setIndoor.GeneralPurposeInterfaceOutdoor)
                        .SetValue(ElementIndex.OutdoorUnitNo, setRow.Index, setIndoor.OutdoorUnitNo)
                        .SetValue(ElementIndex.LocalSerialNo, setRow.Index, setIndoor.LocalSerialNo)
                    End With


                Next

                ' Runs after all rows exist, since it walks every row's Tag.
                Me.ChangeServerItem()

                Me.ChangeInputLimit(ElementIndex.UnitName)
                Me.ChangeZoneNameItem()
                ' The sort key is set to ModelID, so Up, Down and the column-header sort treat the
                ' rebuilt rows as ordered by model ID.
                Me.Sheets.SortKey = ElementIndex.ModelID


                Me.Sheets.AutofitColumnWidth()

            Finally
                Me.EndOperation()
                _isRun = False
            End Try
        End Sub

        ''' <remarks>室内機データをシートに表示します。</remarks>
        Private Sub SetData(ByVal row As Integer, ByVal indoor As IndoorSetting)

            ' Puts one unit into an existing row, as Up and Down need. The Tag comes first because
            ' the helpers read it, then the channel and outdoor editors, the server value, the
            ' interface list for the controller and compliant families, the line-address range,
            ' and finally every field value.
            Me.Sheets.Rows(row).Tag = indoor
            Me.ChangeChannelItem(row)
            Me.ChangeOutdoorItem(row)

            Me.Sheets.SetValue(ElementIndex.Server, row, indoor.Server)
            Select Case Me.Settings.SystemType
                Case SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal ' MultiLocal, DualLocal: Controller's branch (the controller, which their file manager writes)
                    Me.ChangeInterfaceItem(row)
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2
                    Me.ChangeInterfaceItem(row)
            End Select

            ' ChangeInputRange may write a clamped line address; Reentrant is off while it runs
            ' and is restored in Finally.
            Try
                Me.Sheets.Reentrant = False
                Me.ChangeInputRange(row)
            Finally
                Me.Sheets.Reentrant = True
            End Try

            Me.Sheets.SetValue(ElementIndex.InterfaceNo, row, indoor.InterfaceNo)
            Me.Sheets.SetValue(ElementIndex.CentralAddress, row, indoor.CentralAddress)
            ' Writes the unit's own line address, replacing any value clamped above.
            Me.Sheets.SetValue(ElementIndex.LineAddress, row, indoor.LineAddress)
            Me.Sheets.SetValue(ElementIndex.ModelNo, row, indoor.ModelNo)
            Me.Sheets.SetValue(ElementIndex.ModelID, row, indoor.ModelID)
            Me.Sheets.SetValue(ElementIndex.ParentID, row, indoor.ParentID)
            Me.Sheets.SetValue(ElementIndex.ModelName, row, indoor.ModelName)
            Me.Sheets.SetValue(ElementIndex.UnitName, row, indoor.UnitName)
            Me.Sheets.SetValue(ElementIndex.DoorLockChannel, row, indoor.DoorLockChannel)
            Me.Sheets.SetValue(ElementIndex.FireAlarmChannel, row, indoor.FireAlarmChannel)
            Me.Sheets.SetValue(ElementIndex.PowerMeterChannel, row, indoor.PowerMeterChannel)
            Me.Sheets.SetValue(ElementIndex.OutdoorUnitNo, row, indoor.OutdoorUnitNo)
            Me.Sheets.SetValue(ElementIndex.FileWrite, row, indoor.FileWrite)
            Me.Sheets.SetValue(ElementIndex.GeneralPurposeInterfaceIndoor, row, indoor.GeneralPurposeInterfaceIndoor)
            Me.Sheets.SetValue(ElementIndex.GeneralPurposeInterfaceOutdoor, row, indoor.GeneralPurposeInterfaceOutdoor)
            Me.Sheets.SetValue(ElementIndex.LocalSerialNo, row, indoor.LocalSerialNo)
        End Sub

        ''' <summary>
        ''' Default sort: ModelID ascending, as the only key.
        ''' </summary>
        Public Overrides Sub Sort()
            Try
                Me.BeginOperation() 'ShowMassage解除対策

                Dim sortItem As New SortItem(ElementIndex.ModelID, False, SortOrder.Ascending)
                Me.Sheets.Sort(New SortItem() {sortItem})

            Finally
                Me.EndOperation()
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Column-header sort. Sorting the same column again while it is ascending makes it
        ''' descending; any other case sorts ascending. ModelID is always the second key, in the
        ''' same direction, so equal values keep model order.
        ''' </summary>
        Public Overloads Sub Sort(ByVal targetColumn As Integer)
            Try
                Me.BeginOperation()

                If Me.Sheets.SortKey = targetColumn AndAlso Me.Sheets.SortKeyOrder = SortOrder.Ascending Then
                    Me.Sheets.SortKeyOrder = SortOrder.Descending

                Else
                    Me.Sheets.SortKeyOrder = SortOrder.Ascending
                End If

                Me.Sheets.SortKey = targetColumn

                Dim sortItem As SortItem = Nothing
                Select Case targetColumn

                    ' For zone-name and channel columns, the displayed text is copied into column
                    ' 21 and the sort runs on that column. Rows are therefore ordered by the shown
                    ' names rather than by the stored numbers.
                    Case ElementIndex.FloorNo, ElementIndex.TenantNo, _
                            ElementIndex.AreaNo, ElementIndex.DoorLockChannel, _
                            ElementIndex.FireAlarmChannel, ElementIndex.PowerMeterChannel


                        For i As Integer = 0 To Me.Sheets.MaxRows - 1
                            Dim id As String = Me.Sheets.GetText(targetColumn, i)
                            Me.Sheets.SetText(21, i, id)
                        Next

                        ' Comparisons use the invariant culture, so the order does not depend on
                        ' the user's locale.
                        sortItem = New SortItem(21, Me.Sheets.SortKeyOrder, New Comparer(CultureInfo.InvariantCulture))

                    Case Else
                        sortItem = New SortItem(targetColumn, Me.Sheets.SortKeyOrder, New Comparer(CultureInfo.InvariantCulture))

                End Select

                Dim idSortItem As New SortItem(ElementIndex.ModelID, Me.Sheets.SortKeyOrder, New Comparer(CultureInfo.InvariantCulture))

                Me.Sheets.Sort(New SortItem() {sortItem, idSortItem})
            Finally
                Me.EndOperation()
            End Try

        End Sub

        ''' <summary>
        ''' Throws an ApplicationException with a user message when copying the selected rows would
        ''' break a limit. The limits are the total unit count, a unit name that cannot be
        ''' incremented within its length limit, and more than IndoorMaxSameLine units on one server
        ''' and interface. When every check passes, nothing is changed.
        ''' </summary>
        Public Sub CheckCopy()
            Dim okValue As Integer
            Dim ngValue As Integer

            Dim maxIndoor As Integer = 0
            Dim currentIndoorCount As Integer = 0
            Dim maxIndoorString As String = String.Empty

            '2009/11/24　SRC-ME-048対応
            Select Case Me.Settings.SystemType
                ' The ceiling, the current count and the label used in the same-line message
                ' depend on the system type. Example: a TouchScreen sheet with 510 rows and 3 rows
                ' selected gives 513 > 512 and throws M282.
                Case SystemTypes.TouchScreen, SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    maxIndoor = IndoorSheets.IndoorMaxUnitToServerTsc
                    currentIndoorCount = Me.Sheets.MaxRows
                    maxIndoorString = Me.GetMessage(MessageID.M273)
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2
                    maxIndoor = IndoorSheets.IndoorMaxUnitToServerCm
                    currentIndoorCount = Me.Sheets.MaxRows
                    maxIndoorString = Me.GetMessage(MessageID.M272)
                ' Bacnet takes its ceiling from ConstUtility. When units are counted by server
                ' setting value, the current count comes from SettingUtility.GetIndoorCount over
                ' all units; otherwise it is the row count. Separately, a row count at or above
                ' GetMaxIndoor(Settings, True) throws at once.
                Case SystemTypes.Bacnet
                    maxIndoor = Midarel.SFC.Utility.ConstUtility.GetMaxIndoor(Me.Settings)
                    maxIndoorString = Me.GetMessage(MessageID.M273)
                    If Me.Settings.BACnetSetting.IndoorCountType = IndoorCountTypes.ServerSetValue Then
                        currentIndoorCount = SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetIndoorList)
                    Else
                        currentIndoorCount = Me.Sheets.MaxRows
                    End If

                    If Me.Sheets.MaxRows >= Midarel.SFC.Utility.ConstUtility.GetMaxIndoor(Me.Settings, True) Then
                        Throw New ApplicationException(GetMessage(MessageID.M282))
                    End If
                Case SystemTypes.MultiRemote
                    maxIndoor = Midarel.SFC.Utility.ConstUtility.GetMaxIndoor(Me.Settings)
                    currentIndoorCount = Me.Sheets.MaxRows
                    maxIndoorString = Me.GetMessage(MessageID.M273)
                Case SystemTypes.EnOcean
                    maxIndoor = Midarel.SFC.Utility.ConstUtility.GetMaxIndoor(Me.Settings)
                    currentIndoorCount = Me.Sheets.MaxRows
                    maxIndoorString = Me.GetMessage(MessageID.M272)
                Case Else '上記以外
                    maxIndoor = IndoorSheets.IndoorMaxUnitToServer * 8
                    currentIndoorCount = Me.Sheets.MaxRows
                    maxIndoorString = Me.GetMessage(MessageID.M272)
            End Select

            okValue = Me.Sheets.GetSelectedTopRow
            ngValue = Me.Sheets.GetSelectedBottomRow

            Dim selectedCount As Integer = ngValue - okValue + 1

            ' The plain total check covers every case except Bacnet counting by server setting
            ' value. That case is checked inside the loop below instead, adding one per selected
            ' parent.
            If Me.Settings.SystemType <> SystemTypes.Bacnet OrElse _
                        Me.Settings.BACnetSetting.IndoorCountType <> IndoorCountTypes.ServerSetValue Then
                If currentIndoorCount + selectedCount > maxIndoor Then
                    Throw New ApplicationException(Me.GetMessage(MessageID.M282))
                End If
            End If

            Dim parentCount As Integer = 0
            Dim indoor As IndoorSetting
            Dim sameLineGroup As New Dictionary(Of String, Integer)
            Dim serverInterface As String


            '------------------------------------------------------------------
            ' 2007.10.26 改造
            '------------------------------------------------------------------
            For i As Integer = okValue To ngValue
                indoor = DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting)

                If indoor.IsParent Then
                    parentCount += 1
                End If

                ' Each selected parent raises parentCount and the check runs after every row, so
                ' the exception comes as soon as the running total passes the ceiling.
                If Me.Settings.SystemType = SystemTypes.Bacnet AndAlso _
                        Me.Settings.BACnetSetting.IndoorCountType = IndoorCountTypes.ServerSetValue AndAlso _
                        currentIndoorCount + parentCount > maxIndoor Then
                    Throw New ApplicationException(Me.GetMessage(MessageID.M282))
                End If

                If Not Me.CheckIncrementStringLength(ElementIndex.UnitName, indoor.UnitName) Then
                    Throw New ApplicationException(Me.GetMessage(MessageID.M231))
                End If

                ' Selected units are grouped by a "server,interface" key such as "1,2", counting
                ' how many units the copy adds to each pair.
                serverInterface = String.Format("{0},{1}", indoor.Server, indoor.InterfaceNo)
                If sameLineGroup.ContainsKey(serverInterface) Then
                    sameLineGroup(serverInterface) += 1
                Else
                    sameLineGroup.Add(serverInterface, 1)
                End If
            Next
            ' For each pair, the units already on that server and interface (from
            ' SettingUtility.GetIndoorCount) plus the copies must stay within 64. For example, 60
            ' existing plus 5 selected gives 65 and throws M275.
            For Each key As String In sameLineGroup.Keys

                Dim temp As String() = key.Split(","c)
                Dim count As Integer = SettingUtility.GetIndoorCount(Me.Settings, Me.Settings.ZoneSetting.GetindoorListToInterface(Convert.ToInt32(temp(0)), Convert.ToInt32(temp(1))))
                If count + sameLineGroup(key) > IndoorSheets.IndoorMaxSameLine Then
                    Throw New ApplicationException(Me.GetMessage(MessageID.M275, maxIndoorString, IndoorSheets.IndoorMaxSameLine))
                End If
            Next

        End Sub

#End Region

#Region "Method(protected)"

        ''' <summary>
        ''' Applies the byte-length limit configured for this form, sheet and column to the column's
        ''' text editor. When no form hosts the sheet the form name is empty, and when no limit is
        ''' configured the editor is left untouched.
        ''' </summary>
        Private Sub ChangeInputLimit(ByVal column As Integer)
            Dim formName As String
            With Me.Sheets
                formName = If(.FindForm IsNot Nothing, .FindForm.Name, "")
            End With

            Dim inputLimit As SheetInputEntity = Me.Sheets.SheetSetting.GetInputLimit(formName, Me.Sheets.Name, Convert.ToString(column), "*", Nothing)

            If inputLimit Is Nothing Then Return

            With Me.Sheets
                Dim editor As TextEditor = DirectCast(.Columns(column).Editor, TextEditor)
                editor.MaxLength = inputLimit.LimitInputByte
                ' LengthAsByte makes MaxLength count bytes rather than characters.
                editor.LengthAsByte = True
                .Columns(column).Editor = editor
            End With
        End Sub

#End Region

#Region "Method-Item(private)"

        ''' <summary>
        ''' Rebuilds the server column's choices per system type; types not listed leave the column
        ''' as it is.
        ''' </summary>
        Public Sub ChangeServerItem()

            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen, SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    Me.ChangeServerItemTouchScreen()
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2
                    Me.ChangeServerItemCompliant()
                Case SystemTypes.Web
                    Me.ChangeServerItemWebBased()
                Case SystemTypes.Bacnet
                    Me.ChangeServerItemBACnet()
                Case SystemTypes.MultiRemote
                    Me.ChangeServerItemMultiRemote()
            End Select

        End Sub

        ''' <summary>
        ''' Builds the interface-number combo in column 1 for one row, using the server that owns
        ''' the unit. DIO units get a single fixed choice and a disabled cell. Other units get one
        ''' choice per TcsNet interface of the server, handled by count: none, one, or more. Rows
        ''' without an IndoorSetting are left alone.
        ''' </summary>
        Public Sub ChangeInterfaceItem(ByVal row As Integer)

            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

            ' The server setting is chosen by system type. TouchScreen reads
            ' IntelligentServerSettings at Server - 1, so its units need a Server of at least 1.
            ' Web, Bacnet, MultiRemote, WifiControl and EnOcean read ServerSettings at Server.
            ' Types not listed keep this freshly created ServerSetting.
            Dim serverSetting As New ServerSetting
            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen
                    serverSetting = Me.Settings.IntelligentServerSettings.Item(indoor.Server - 1)
                ' MultiLocal and DualLocal take the Controller branch: their server 0 is the controller, as the import and TouchScreenFileManager read it.
                Case SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    serverSetting = Me.Settings.ControllerSetting
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2,
                    SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                    serverSetting = Me.Settings.CompliantSetting
                Case SystemTypes.Web
                    serverSetting = Me.Settings.ServerSettings(indoor.Server)
                Case SystemTypes.Bacnet
                    serverSetting = Me.Settings.ServerSettings(indoor.Server)
                ' WifiControl's one server is ServerSettings(0), as its server row and WifiControlFileManager read it.
                Case SystemTypes.MultiRemote, SystemTypes.WifiControl
                    serverSetting = Me.Settings.ServerSettings(indoor.Server)
                Case SystemTypes.EnOcean
                    serverSetting = Me.Settings.ServerSettings(indoor.Server)

            End Select

            Dim column As Column = Me.Sheets.Columns(1)
            ' Each row gets its own clone of the column editor, so adding items for one row does
            ' not change the choices of the others.
            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets.CloneEditor(column), SuperiorComboEditor)
            Dim dioInterfaceNo As Integer
            Dim dioLinefeedCode As Integer

            ' Example: CapacityNo 31 gives (31 - 7) \ 12 = 2. If DigitalIOInterface(2).InterfaceNo
            ' is 3, the number shown is 65 + 3 - 1 = 67, displayed as "(67)" in a disabled cell.
            ' Because of integer division, CapacityNo 19 to 30 all map to index 1.
            If indoor.ModelType = ModelTypes.Dio Then
                '選択不可のDIO用コンボボックスにする
                dioLinefeedCode = (indoor.CapacityNo - 7) \ 12
                dioInterfaceNo = IndoorSheets.DioInterfaceNoBase + serverSetting.DigitalIOInterface(dioLinefeedCode).InterfaceNo - 1
                Dim item As New ComboItem
                item.Content = dioInterfaceNo
                item.Value = dioInterfaceNo
                editor.Items.Add(item)
                editor.Format = New MaskFormat(String.Format("({0})", dioInterfaceNo.ToString), String.Empty, String.Empty)

                Me.Sheets(1, row).Editor = editor
                Me.Sheets.SetValue(ElementIndex.InterfaceNo, row, dioInterfaceNo)
                Me.Sheets(1, row).Enabled = False
                Return

            End If

            '2008/10/21 TCR-AH-001 対応
            Dim itemString As String = String.Empty
            Dim search As Boolean = False
            ' Collects choices from the server's TcsNet interfaces and joins their numbers into
            ' itemString ("1|2|3|") for the mask. It also records whether the unit's current
            ' number is among them.
            For i As Integer = 0 To serverSetting.TcsNetCount - 1
                Dim item As New ComboItem
                item.Content = serverSetting.TcsNetInterface(i).InterfaceNo
                item.Value = serverSetting.TcsNetInterface(i).InterfaceNo
                editor.Items.Add(item)
                itemString &= serverSetting.TcsNetInterface(i).InterfaceNo.ToString & "|"
                If indoor.InterfaceNo = serverSetting.TcsNetInterface(i).InterfaceNo Then
                    search = True
                End If
            Next

            Select Case serverSetting.TcsNetCount
                ' With exactly one interface, the value is forced to it. The cell stays editable
                ' only for the touch-screen, controller, multi-local and dual-local types.
                Case 1
                    editor.Format = New MaskFormat(String.Format("({0})", serverSetting.TcsNetInterface(0).InterfaceNo), String.Empty, String.Empty)
                    Me.Sheets(1, row).Editor = editor
                    Me.Sheets.SetValue(ElementIndex.InterfaceNo, row, serverSetting.TcsNetInterface(0).InterfaceNo)
                    Dim enabled As Boolean = False
                    Select Case Me.Settings.SystemType
                        Case SystemTypes.TouchScreen, SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal
                            enabled = True
                        Case Else
                    End Select
                    Me.Sheets(1, row).Enabled = enabled
                ' With no interface, the cell is cleared and disabled and the unit's own
                ' InterfaceNo is reset to 0, so this path changes the model as well as the sheet.
                Case 0
                    Me.Sheets(1, row).Editor = editor
                    Me.Sheets.SetValue(ElementIndex.InterfaceNo, row, Nothing)
                    Me.Sheets(1, row).Enabled = False
                    indoor.InterfaceNo = 0
                ' With several interfaces, the cell stays editable, the trailing separator is
                ' removed so the mask reads, for example, "(1|2|3)", and the unit's number is
                ' written to the cell.
                Case Else
                    If Not search AndAlso indoor.InterfaceNo <> 0 Then
                        Me.Sheets.SetValue(ElementIndex.InterfaceNo, row, Nothing)
                    End If
                    Me.Sheets(1, row).Enabled = True
                    '最後の「|」を取除く
                    If itemString.EndsWith("|") Then
                        itemString = itemString.Substring(0, itemString.Length - 1)
                    End If
                    editor.Format = New MaskFormat(String.Format("({0})", itemString), String.Empty, String.Empty)
                    Me.Sheets(1, row).Editor = editor
                    Me.Sheets.SetValue(ElementIndex.InterfaceNo, row, indoor.InterfaceNo)
            End Select
        End Sub

        ''' <summary>
        ''' Renumbers an interface. Every unit with oldNo is switched to newNo in the model, then
        ''' each row whose unit now has newNo gets its interface cell rewritten with Reentrant off.
        ''' Rows that already had newNo are rewritten too, with the same value.
        ''' </summary>
        Public Sub ChangeInterfaceValue(ByVal oldNo As Integer, ByVal newNo As Integer)
            'Value
            For Each setting As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                If setting.InterfaceNo = oldNo Then
                    setting.InterfaceNo = newNo
                End If
            Next
            'Sheets
            For i As Integer = 0 To Me.Sheets.MaxRows - 1
                '2009/01/07 DIOの場合
                If Not TypeOf Me.Sheets.Rows(i).Tag Is IndoorSetting Then
                    Continue For
                End If
                Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting)
                If setting.InterfaceNo = newNo Then
                    Try
                        Me.Sheets.Reentrant = False

                        Me.Sheets.SetValue(ElementIndex.InterfaceNo, i, setting.InterfaceNo)

                    Finally
                        Me.Sheets.Reentrant = True
                    End Try
                End If

            Next
        End Sub

        ''' <summary>
        ''' Rebuilds all three channel combos for one row; each of them also sets its cell's enabled
        ''' state.
        ''' </summary>
        Public Sub ChangeChannelItem(ByVal row As Integer)
            Me.ChangeDoorLockChannelItem(row)
            Me.ChangeFireAlarmChannelItem(row)
            Me.ChangePowerMeterChannelItem(row)
        End Sub

        ''' <summary>
        ''' Builds the door-lock choices for one row from every Lock channel that the relevant
        ''' servers offer. Each choice shows the channel name and carries a channel number. If the
        ''' unit's stored number is not among the choices, the cell is set to 0. Enabling follows
        ''' ChangeDoorLockChannelEnabled.
        ''' </summary>
        Private Sub ChangeDoorLockChannelItem(ByVal row As Integer)

            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

            Dim servers As New List(Of ServerSetting)

            ' Servers by type: TouchScreen takes the controller plus, outside JPN, every
            ' intelligent server. Web takes the web server when the integration server is
            ' inaccessible, and all gateways otherwise. Types not listed contribute no server
            ' channels.
            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen
                    servers.Add(Me.Settings.ControllerSetting)
                    If Me.Settings.CountryType <> CountryTypes.JPN Then
                        servers.AddRange(Me.Settings.IntelligentServerSettings)
                    End If
                Case SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    servers.Add(Me.Settings.ControllerSetting)
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                    servers.Add(Me.Settings.CompliantSetting)
                Case SystemTypes.Web
                    If Me.Settings.SystemSetting.IntegrationServer = Permissions.Inaccessible Then
                        servers.Add(Me.Settings.WebServerSetting)
                    Else
                        servers.AddRange(Me.Settings.GatawayServerSettings)
                    End If
            End Select

            Dim column As Column = Me.Sheets.Columns(ElementIndex.DoorLockChannel)
            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets.CloneEditor(column), SuperiorComboEditor)
            Dim found As Boolean = False

            Dim list As New List(Of ComboItem)

            For s As Integer = 0 To servers.Count - 1
                Dim sv As ServerSetting = servers(s)
                'Bug-63対応↓
                For i As Integer = 0 To sv.DigitalIOCount - 1
                    For j As Integer = 0 To sv.DigitalIOInterface(i).Channels.Length - 1
                        Dim ch As Channel = sv.DigitalIOInterface(i).Channels(j)

                        If ch.IOFunction = IOFunctions.Lock Then

                            Dim channelNo As Integer
                            ' Web numbers channels by position: server s, interface i and channel
                            ' j give (s * 4 + i) * 8 + j + 1, so s = 1, i = 2, j = 3 gives 52.
                            ' Other types get the number from Settings.GetInterfaceUniqueNo.
                            If Me.Settings.SystemType = SystemTypes.Web Then
                                channelNo = (s * 4 + i) * 8 + j + 1
                            Else
                                channelNo = Me.Settings.GetInterfaceUniqueNo(s, i, j, IFFunctions.DigitaalIO)
                            End If
                            Dim item As New ComboItem
                            item.Content = ch.Name
                            item.Value = channelNo
                            list.Add(item)
                            If Not found AndAlso indoor.DoorLockChannel = channelNo Then
                                found = True
                            End If
                        End If
                    Next
                Next
            Next

            ' TouchScreen and Controller also offer Lock channels from the controller's built-in
            ' relay interfaces and from the IO kits up to IOKitCount. A relay channel's number is
            ' derived from its interface number alone, so all Lock channels of one relay interface
            ' share a number.
            If Me.Settings.SystemType = SystemTypes.TouchScreen OrElse _
                Me.Settings.SystemType = SystemTypes.Controller Then

                For Each ri As RelayInterface In Me.Settings.ControllerBuildInSetting.IOInterface
                    For Each relayChannel As Channel In ri.Channels
                        If relayChannel.IOFunction = IOFunctions.Lock Then
                            Dim channelNo As Integer
                            channelNo = Me.Settings.GetInterfaceUniqueNo(0, 0, ri.InterfaceNo - 1, IFFunctions.Build_InIO)
                            Dim item As New ComboItem
                            item.Content = relayChannel.Name
                            item.Value = channelNo
                            list.Add(item)
                            If Not found AndAlso indoor.DoorLockChannel = channelNo Then
                                found = True
                            End If
                        End If
                    Next
                Next

                'IOKitInterface
                For i As Integer = 0 To Me.Settings.SystemSetting.IOKitCount - 1
                    For j As Integer = 0 To Me.Settings.IOKitSettings(i).Channels.Length - 1
                        Dim ch As Channel = Me.Settings.IOKitSettings(i).Channels(j)
                        If ch.IOFunction = IOFunctions.Lock Then

                            Dim channelNo As Integer = Me.Settings.GetInterfaceUniqueNo(i, 0, j, IFFunctions.Ext_dedicatedIO)
                            Dim item As New ComboItem
                            item.Content = ch.Name
                            item.Value = channelNo
                            list.Add(item)
                            If Not found AndAlso indoor.DoorLockChannel = channelNo Then
                                found = True
                            End If
                        End If
                    Next
                Next
            End If

            editor.Items.AddRange(list.ToArray)

            Me.Sheets(ElementIndex.DoorLockChannel, row).Editor = editor

            ' A stored channel that no longer appears among the choices is reset to 0 in the cell.
            If Not found Then
                Me.Sheets.SetValue(ElementIndex.DoorLockChannel, row, 0)
            End If

            Me.ChangeDoorLockChannelEnabled(row)

        End Sub

        ''' <summary>
        ''' Builds the fire-alarm choices the same way as the door-lock list, using Alrm channels.
        ''' Bacnet is included here: it draws on all gateway servers and uses the same positional
        ''' numbering as Web.
        ''' </summary>
        Private Sub ChangeFireAlarmChannelItem(ByVal row As Integer)

            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

            Dim servers As New List(Of ServerSetting)

            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen
                    servers.Add(Me.Settings.ControllerSetting)
                    If Me.Settings.CountryType <> CountryTypes.JPN Then
                        servers.AddRange(Me.Settings.IntelligentServerSettings)
                    End If
                Case SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    servers.Add(Me.Settings.ControllerSetting)
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                    servers.Add(Me.Settings.CompliantSetting)
                Case SystemTypes.Web
                    If Me.Settings.SystemSetting.IntegrationServer = Permissions.Inaccessible Then
                        servers.Add(Me.Settings.WebServerSetting)
                    Else
                        servers.AddRange(Me.Settings.GatawayServerSettings)
                    End If
                Case SystemTypes.Bacnet

                    servers.AddRange(Me.Settings.GatawayServerSettings)
            End Select

            Dim column As Column = Me.Sheets.Columns(ElementIndex.FireAlarmChannel)
            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets.CloneEditor(column), SuperiorComboEditor)
            Dim found As Boolean = False

            Dim list As New List(Of ComboItem)

            For s As Integer = 0 To servers.Count - 1
                Dim sv As ServerSetting = servers(s)
                'Bug-63対応↓
                For i As Integer = 0 To sv.DigitalIOCount - 1
                    For j As Integer = 0 To sv.DigitalIOInterface(i).Channels.Length - 1
                        Dim ch As Channel = sv.DigitalIOInterface(i).Channels(j)

                        If ch.IOFunction = IOFunctions.Alrm Then

                            Dim channelNo As Integer
                            Select Case Me.Settings.SystemType
                                Case SystemTypes.Web, SystemTypes.Bacnet
                                    channelNo = (s * 4 + i) * 8 + j + 1
                                Case Else
                                    channelNo = Me.Settings.GetInterfaceUniqueNo(s, i, j, IFFunctions.DigitaalIO)
                            End Select

                            Dim item As New ComboItem
                            item.Content = ch.Name
                            item.Value = channelNo
                            list.Add(item)
                            If Not found AndAlso indoor.FireAlarmChannel = channelNo Then
                                found = True
                            End If
                        End If
                    Next
                Next
            Next

            Select Case Me.Settings.SystemType
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2
                    ' The compliant family adds built-in IO channels only when ControllerBuiltInIO
                    ' is neither Accessible nor Inaccessible. Those channels are numbered 33 + j +
                    ' i * 8, so interface 1, channel 2 gives 43.
                    If Me.Settings.SystemSetting.ControllerBuiltInIO = Permissions.Accessible OrElse _
                       Me.Settings.SystemSetting.ControllerBuiltInIO = Permissions.Inaccessible Then
                        'その他の場合は処理を行わない
                    Else
                        'Input ２～１６
                        For i As Integer = 0 To Me.Settings.CompliantSetting.BuiltInIOInterface.Length - 1
                            For j As Integer = 0 To Me.Settings.CompliantSetting.BuiltInIOInterface(i).Channels.Length - 1
                                Dim ch As Channel = Me.Settings.CompliantSetting.BuiltInIOInterface(i).Channels(j)

                                If ch.IOFunction = IOFunctions.Alrm Then

                                    Dim channelNo As Integer

                                    channelNo = 33 + j + i * 8
                                    Dim item As New ComboItem
                                    item.Content = ch.Name
                                    item.Value = channelNo
                                    list.Add(item)
                                    If Not found AndAlso indoor.FireAlarmChannel = channelNo Then
                                        found = True
                                    End If
                                End If
                            Next
                        Next
                    End If
                ' TouchScreen and Controller add the Alrm channels of the built-in relay
                ' interfaces and the IO kits, in the same way as for door locks.
                Case SystemTypes.TouchScreen, SystemTypes.Controller
                    'Relay Interface
                    For i As Integer = 0 To Me.Settings.ControllerBuildInSetting.IOInterface.Length - 1
                        Dim ri As RelayInterface = Me.Settings.ControllerBuildInSetting.IOInterface(i)
                        For j As Integer = 0 To ri.Channels.Length - 1
                            Dim relayChannel As Channel = ri.Channels(j)

                            If relayChannel.IOFunction = IOFunctions.Alrm Then

                                Dim channelNo As Integer
                                channelNo = Me.Settings.GetInterfaceUniqueNo(0, 0, ri.InterfaceNo - 1, IFFunctions.Build_InIO)

                                Dim item As New ComboItem
                                item.Content = relayChannel.Name
                                item.Value = channelNo
                                list.Add(item)
                                If Not found AndAlso indoor.FireAlarmChannel = channelNo Then
                                    found = True
                                End If
                            End If
                        Next
                    Next

                    'IOKitInterface
                    For i As Integer = 0 To Me.Settings.SystemSetting.IOKitCount - 1
                        For j As Integer = 0 To Me.Settings.IOKitSettings(i).Channels.Length - 1
                            'Bug-63対応↓

                            Dim ch As Channel = Me.Settings.IOKitSettings(i).Channels(j)
                            If ch.IOFunction = IOFunctions.Alrm Then
                                Dim channelNo As Integer
                                If Me.Settings.SystemType = SystemTypes.Web Then
                                    channelNo = (i * 4 + i) * 8 + j + 1
                                Else
                                    channelNo = Me.Settings.GetInterfaceUniqueNo(i, 0, j, IFFunctions.Ext_dedicatedIO)
                                End If

                                Dim item As New ComboItem
                                item.Content = ch.Name
                                item.Value = channelNo
                                list.Add(item)
                                If Not found AndAlso indoor.FireAlarmChannel = channelNo Then
                                    found = True
                                End If
                            End If
                        Next
                    Next

            End Select

            editor.Items.AddRange(list.ToArray)

            Me.Sheets(ElementIndex.FireAlarmChannel, row).Editor = editor

            If Not found Then
                Me.Sheets.SetValue(ElementIndex.FireAlarmChannel, row, 0)
            End If
            Me.ChangeFireAlarmChannelEnabled(row)

        End Sub

        ''' <summary>
        ''' Builds the power-meter choices from the Pls channels of the servers' pulse interfaces.
        ''' Server selection and the fallback to 0 are the same as for the door-lock list.
        ''' </summary>
        Private Sub ChangePowerMeterChannelItem(ByVal row As Integer)

            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

            Dim servers As New List(Of ServerSetting)

            Select Case Me.Settings.SystemType
                Case SystemTypes.TouchScreen
                    servers.Add(Me.Settings.ControllerSetting)
                    If Me.Settings.CountryType <> CountryTypes.JPN Then
                        servers.AddRange(Me.Settings.IntelligentServerSettings)
                    End If
                Case SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    servers.Add(Me.Settings.ControllerSetting)
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2, SystemTypes.ConventionalLocal, SystemTypes.ConventionalMini, SystemTypes.ConventionalMonoBlock, SystemTypes.ConventionalLyt
                    servers.Add(Me.Settings.CompliantSetting)
                Case SystemTypes.Web
                    If Me.Settings.SystemSetting.IntegrationServer = Permissions.Inaccessible Then
                        servers.Add(Me.Settings.WebServerSetting)
                    Else
                        servers.AddRange(Me.Settings.GatawayServerSettings)
                    End If
            End Select

            Dim column As Column = Me.Sheets.Columns(ElementIndex.PowerMeterChannel)
            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets.CloneEditor(column), SuperiorComboEditor)
            Dim found As Boolean = False

            Dim list As New List(Of ComboItem)

            For s As Integer = 0 To servers.Count - 1
                Dim sv As ServerSetting = servers(s)

                For i As Integer = 0 To sv.PulseCount - 1
                    Dim pi As RelayInterface
                    ' In JPN with TouchScreen or Controller, interface i is taken from the
                    ' controller's built-in pulse interfaces instead of the server's own; the loop
                    ' count still comes from the server's PulseCount.
                    If Me.Settings.CountryType = CountryTypes.JPN AndAlso _
                            (Me.Settings.SystemType = SystemTypes.TouchScreen OrElse _
                             Me.Settings.SystemType = SystemTypes.Controller) Then
                        pi = Me.Settings.ControllerBuildInSetting.PulseInterface(i)
                    Else
                        pi = sv.PulseInterface(i)
                    End If

                    For j As Integer = 0 To pi.Channels.Length - 1
                        Dim ch As Channel = pi.Channels(j)
                        If ch.IOFunction = IOFunctions.Pls Then

                            Dim channelNo As Integer
                            ' Web numbering is positional, as for door locks: server 0, interface
                            ' 1, channel 0 gives (0 + 1) * 8 + 0 + 1 = 9.
                            If Me.Settings.SystemType = SystemTypes.Web Then
                                channelNo = (s * 4 + i) * 8 + j + 1
                            Else
                                channelNo = Me.Settings.GetInterfaceUniqueNo(s, i, j, IFFunctions.Pulse3Intput)
                            End If

                            Dim item As New ComboItem
                            item.Content = ch.Name
                            item.Value = channelNo
                            list.Add(item)
                            If Not found AndAlso indoor.PowerMeterChannel = channelNo Then
                                found = True
                            End If
                        End If
                    Next
                Next
            Next

            editor.Items.AddRange(list.ToArray)

            Me.Sheets(ElementIndex.PowerMeterChannel, row).Editor = editor

            If Not found Then
                Me.Sheets.SetValue(ElementIndex.PowerMeterChannel, row, 0)
            End If

            Me.ChangePowerMeterChannelEnabled(row)

        End Sub

        ''' <summary>
        ''' Refreshes the floor, area and tenant lists without a renumbering map, which resets any
        ''' unit whose zone number no longer exists.
        ''' </summary>
        Public Sub ChangeZoneNameItem()

            Me.ChangeZoneNameItem(ZoneNameItems.Floor, Nothing)
            Me.ChangeZoneNameItem(ZoneNameItems.Area, Nothing)
            Me.ChangeZoneNameItem(ZoneNameItems.Tenant, Nothing)

        End Sub

        ''' <summary>
        ''' Rebuilds one zone-name column (floor, area or tenant) for all rows and brings every
        ''' unit's number of that kind into line with the current name list. MonthlyReportTenant is
        ''' ignored, and any kind other than Floor and Area is treated as tenant.
        ''' </summary>
        Public Sub ChangeZoneNameItem(ByVal zone As ZoneNameItems, ByVal changeNoList As Dictionary(Of Integer, Integer))

            Dim index As Integer

            If zone = ZoneNameItems.MonthlyReportTenant Then Return

            Dim col As Column
            Dim names As ZoneNameCollection

            Select Case zone
                Case ZoneNameItems.Floor
                    col = Me.Sheets.Columns(ElementIndex.FloorNo)
                    names = Me.Settings.ZoneNameSetting.FloorNames
                Case ZoneNameItems.Area
                    col = Me.Sheets.Columns(ElementIndex.AreaNo)
                    names = Me.Settings.ZoneNameSetting.AreaNames
                Case Else
                    col = Me.Sheets.Columns(ElementIndex.TenantNo)
                    names = Me.Settings.ZoneNameSetting.TenantNames
            End Select

            ' A single cloned editor, listing only the names marked Displayed, is shared by all
            ' rows of the column.
            Dim sheetEditor As SuperiorComboEditor = DirectCast(Me.Sheets.CloneEditor(col), SuperiorComboEditor)
            Dim comboItem As ComboItem
            Dim setInObj, setOutObj As IndoorSetting
            For Each setObj As ZoneNameEntity In names
                If setObj.ListDisplayValidity = ListDisplays.Displayed Then
                    comboItem = New ComboItem
                    comboItem.Content = setObj.Name
                    comboItem.Value = setObj.No
                    sheetEditor.Items.Add(comboItem)
                End If
            Next

            ' Without a map, any unit whose number has no entity in the name collection is reset
            ' to 0.
            If changeNoList Is Nothing Then
                For Each setInObj In Me.Settings.ZoneSetting.GetIndoorList
                    Select Case zone
                        Case ZoneNameItems.Floor
                            If names.GetEntity(setInObj.FloorNo) Is Nothing Then
                                setInObj.FloorNo = 0
                            End If
                        Case ZoneNameItems.Area
                            If names.GetEntity(setInObj.AreaNo) Is Nothing Then
                                setInObj.AreaNo = 0
                            End If
                        Case Else
                            If names.GetEntity(setInObj.TenantNo) Is Nothing Then
                                setInObj.TenantNo = 0
                            End If
                    End Select
                Next
            Else
                ' With a map from old to new numbers, numbers found in the map are translated and
                ' all others become 0. Example: the map {3 → 2, 5 → 3} turns floor 5 into 3 and
                ' floor 4 into 0.
                For Each setInObj In Me.Settings.ZoneSetting.GetIndoorList()
                    Select Case zone
                        Case ZoneNameItems.Floor
                            If changeNoList.ContainsKey(setInObj.FloorNo) Then
                                setInObj.FloorNo = changeNoList.Item(setInObj.FloorNo)
                            Else
                                setInObj.FloorNo = 0
                            End If
                        Case ZoneNameItems.Area
                            If changeNoList.ContainsKey(setInObj.AreaNo) Then
                                setInObj.AreaNo = changeNoList.Item(setInObj.AreaNo)
                            Else
                                setInObj.AreaNo = 0
                            End If
                        Case Else
                            If changeNoList.ContainsKey(setInObj.TenantNo) Then
                                setInObj.TenantNo = changeNoList.Item(setInObj.TenantNo)
                            Else
                                setInObj.TenantNo = 0
                            End If
                    End Select
                Next
            End If

            For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                setOutObj = DirectCast(Me.Sheets.Rows.Item(i).Tag, IndoorSetting)

                Select Case zone
                    Case ZoneNameItems.Floor
                        index = setOutObj.FloorNo
                    Case ZoneNameItems.Area
                        index = setOutObj.AreaNo
                    Case Else
                        index = setOutObj.TenantNo
                End Select

                Me.Sheets(col.Index, i).Editor = sheetEditor
                ' The cell is enabled first whenever there is more than one choice; the per-kind
                ' check below may then disable it again for children. Every row's Tag must be an
                ' IndoorSetting here.
                Me.Sheets(col.Index, i).Enabled = sheetEditor.Items.Count > 1

                Me.Sheets.SetValue(col.Index, i, index)
                Select Case zone
                    Case ZoneNameItems.Floor
                        Me.ChangeFloorEnabled(i)
                    Case ZoneNameItems.Area
                        Me.ChangeAreaEnabled(i)
                    Case Else
                        Me.ChangeTenantEnabled(i)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Hides the columns a system type does not use. The server column is hidden for every type
        ''' except Web. Bacnet and MultiRemote also hide the zone, channel and general-purpose
        ''' columns, and EnOcean keeps the floor column. Nothing hidden here is shown again, except
        ''' ModelID, which Web makes visible.
        ''' </summary>
        Public Sub ChangeIndoorHidden()
            Try
                Me.BeginOperation()

                Select Case Me.Settings.SystemType
                    Case SystemTypes.Web
                        Me.Sheets.Columns(ElementIndex.FloorNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.TenantNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.AreaNo).Hidden = True
                        '2010/08/31 Bug-63対応↓
                        Me.Sheets.Columns(ElementIndex.GeneralPurposeInterfaceIndoor).Hidden = True
                        Me.Sheets.Columns(ElementIndex.GeneralPurposeInterfaceOutdoor).Hidden = True
                        Me.Sheets.Columns(ElementIndex.ModelID).Hidden = False

                    Case SystemTypes.Bacnet

                        Me.Sheets.Columns(ElementIndex.Server).Hidden = True
                        Me.Sheets.Columns(ElementIndex.FloorNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.TenantNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.AreaNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.FireAlarmChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.DoorLockChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.PowerMeterChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.GeneralPurposeInterfaceIndoor).Hidden = True
                        Me.Sheets.Columns(ElementIndex.GeneralPurposeInterfaceOutdoor).Hidden = True
                        ' Bacnet and MultiRemote disable serial-number entry for the whole column;
                        ' ChangeLocalSerialNoEnabled skips both types, so it does not re-enable
                        ' the cells.
                        Me.Sheets.Columns(ElementIndex.LocalSerialNo).Enabled = False
                        If Me.Settings.ServerType = ServerTypes.RoomPac Then
                            Me.Sheets.Columns(ElementIndex.InterfaceNo).Hidden = True
                        End If
                    Case SystemTypes.MultiRemote
                        Me.Sheets.Columns(ElementIndex.Server).Hidden = True
                        Me.Sheets.Columns(ElementIndex.FloorNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.TenantNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.AreaNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.FireAlarmChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.DoorLockChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.PowerMeterChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.GeneralPurposeInterfaceIndoor).Hidden = True
                        '2011/02/22
                        Me.Sheets.Columns(ElementIndex.GeneralPurposeInterfaceOutdoor).Hidden = True
                        Me.Sheets.Columns(ElementIndex.LocalSerialNo).Enabled = False

                    Case SystemTypes.EnOcean
                        Me.Sheets.Columns(ElementIndex.Server).Hidden = True
                        Me.Sheets.Columns(ElementIndex.TenantNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.AreaNo).Hidden = True
                        Me.Sheets.Columns(ElementIndex.FireAlarmChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.DoorLockChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.PowerMeterChannel).Hidden = True
                        Me.Sheets.Columns(ElementIndex.GeneralPurposeInterfaceIndoor).Hidden = True
                        Me.Sheets.Columns(ElementIndex.GeneralPurposeInterfaceOutdoor).Hidden = True
                    Case Else
                        Me.Sheets.Columns(ElementIndex.Server).Hidden = True

                End Select

            Finally
                Me.EndOperation()
            End Try


        End Sub

        ''' <summary>
        ''' Applies the parent/child editing rules to one row. Only parent units may edit the
        ''' central address, zone names, channels and serial number, and the combo columns also need
        ''' more than one choice.
        ''' </summary>
        Public Sub ChangeCellEnabled(ByVal row As Integer)
            Me.ChangeCentralAddressEnabled(row)
            Me.ChangeFloorEnabled(row)
            Me.ChangeTenantEnabled(row)
            Me.ChangeAreaEnabled(row)
            Me.ChangeDoorLockChannelEnabled(row)
            Me.ChangeFireAlarmChannelEnabled(row)
            Me.ChangePowerMeterChannelEnabled(row)
            Me.ChangeLocalSerialNoEnabled(row)
        End Sub

        Private Sub ChangeCentralAddressEnabled(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

            ' Children take the central address from their parent (see ChangeChildrenValue), so
            ' their cell stays read-only.
            If indoor.IsParent Then
                Me.Sheets(ElementIndex.CentralAddress, row).Enabled = True
            Else
                Me.Sheets(ElementIndex.CentralAddress, row).Enabled = False
            End If
        End Sub

        Private Sub ChangeFloorEnabled(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)


            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets(ElementIndex.FloorNo, row).Editor, SuperiorComboEditor)

            ' Enabled only for a parent whose list holds more than one choice; a single choice
            ' leaves nothing to pick.
            If indoor.IsParent AndAlso editor.Items.Count > 1 Then
                Me.Sheets(ElementIndex.FloorNo, row).Enabled = True
            Else
                Me.Sheets(ElementIndex.FloorNo, row).Enabled = False
            End If

        End Sub

        Private Sub ChangeTenantEnabled(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets(ElementIndex.TenantNo, row).Editor, SuperiorComboEditor)

            If indoor.IsParent AndAlso editor.Items.Count > 1 Then
                Me.Sheets(ElementIndex.TenantNo, row).Enabled = True
            Else
                Me.Sheets(ElementIndex.TenantNo, row).Enabled = False
            End If

        End Sub

        Private Sub ChangeAreaEnabled(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets(ElementIndex.AreaNo, row).Editor, SuperiorComboEditor)
            If indoor.IsParent AndAlso editor.Items.Count > 1 Then
                Me.Sheets(ElementIndex.AreaNo, row).Enabled = True
            Else
                Me.Sheets(ElementIndex.AreaNo, row).Enabled = False
            End If

        End Sub

        Private Sub ChangeDoorLockChannelEnabled(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets(ElementIndex.DoorLockChannel, row).Editor, SuperiorComboEditor)

            If indoor.IsParent AndAlso editor.Items.Count > 1 Then
                Me.Sheets(ElementIndex.DoorLockChannel, row).Enabled = True
            Else
                Me.Sheets(ElementIndex.DoorLockChannel, row).Enabled = False
            End If

        End Sub

        Private Sub ChangeFireAlarmChannelEnabled(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets(ElementIndex.FireAlarmChannel, row).Editor, SuperiorComboEditor)
            If indoor.IsParent AndAlso editor.Items.Count > 1 Then
                Me.Sheets(ElementIndex.FireAlarmChannel, row).Enabled = True
            Else
                Me.Sheets(ElementIndex.FireAlarmChannel, row).Enabled = False
            End If

        End Sub

        Private Sub ChangePowerMeterChannelEnabled(ByVal row As Integer)
            If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)
            Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets(ElementIndex.PowerMeterChannel, row).Editor, SuperiorComboEditor)

            If indoor.IsParent AndAlso editor.Items.Count > 1 Then
                Me.Sheets(ElementIndex.PowerMeterChannel, row).Enabled = True
            Else
                Me.Sheets(ElementIndex.PowerMeterChannel, row).Enabled = False
            End If
        End Sub

        Private Sub ChangeLocalSerialNoEnabled(ByVal row As Integer)
            ' Bacnet and MultiRemote are left out because ChangeIndoorHidden disables the whole
            ' column for them.
            If Me.Settings.SystemType = SystemTypes.Bacnet Then Return
            If Me.Settings.SystemType = SystemTypes.MultiRemote Then Return
            If Not TypeOf Me.Sheets.Rows(row).Tag Is IndoorSetting Then Return

            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

            If indoor.IsParent Then
                Me.Sheets(ElementIndex.LocalSerialNo, row).Enabled = True
            Else
                Me.Sheets(ElementIndex.LocalSerialNo, row).Enabled = False
            End If
        End Sub

        ''' <summary>
        ''' Builds the outdoor-unit combo for one row. It lists the local serial numbers of outdoor
        ''' units on the same server, interface and line address whose ModelNo is 1, and custom or
        ''' generic units get one extra choice. Reentrant is restored in Finally, which also runs
        ''' when the row has no IndoorSetting and the method returns early.
        ''' </summary>
        Public Sub ChangeOutdoorItem(ByVal row As Integer)
            Try
                '室外機コードの選択処理の組込み
                If TypeOf Me.Sheets.Rows(row).Tag IsNot IndoorSetting Then Return

                Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows(row).Tag, IndoorSetting)

                Dim serverSetting As New ServerSetting

                Select Case Me.Settings.SystemType
                    Case SystemTypes.TouchScreen
                        serverSetting = Me.Settings.IntelligentServerSettings.Item(indoor.Server - 1)
                    Case SystemTypes.Controller
                        serverSetting = Me.Settings.ControllerSetting
                    Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2
                        serverSetting = Me.Settings.CompliantSetting
                    Case SystemTypes.Web
                        serverSetting = Me.Settings.WebServerSetting
                        If Me.Settings.SystemSetting.GatewayCount > 0 Then
                            serverSetting = Me.Settings.ServerSettings(indoor.Server)
                        End If
                End Select

                Dim column As Column = Me.Sheets.Columns(ElementIndex.OutdoorUnitNo)
                Dim editor As SuperiorComboEditor = DirectCast(Me.Sheets.CloneEditor(column), SuperiorComboEditor)

                For i As Integer = 0 To Me.Settings.OutdoorSettings.Count - 1
                    Dim outdoor As OutdoorSetting = Me.Settings.OutdoorSettings(i)
                    If outdoor.Server = indoor.Server Then
                        If outdoor.InterfaceNo = indoor.InterfaceNo AndAlso _
                           outdoor.LineAddress = indoor.LineAddress AndAlso _
                           outdoor.ModelNo = 1 Then
                            Dim item As New ComboItem
                            item.Content = outdoor.LocalSerialNo
                            item.Value = outdoor.LocalSerialNo
                            editor.Items.Add(item)
                        End If
                    End If
                Next

                ' For the compliant family, the extra choice comes from
                ' CustomSheets.GetCustomOutdoorNo for the unit's model type. Other types repeat
                ' the unit's current outdoor number, so that number stays selectable.
                If indoor.IsCustom OrElse indoor.IsGeneric Then

                    ' 2008/02/15 KBox TCRAH-005対応
                    Select Case Settings.SystemType
                        Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2
                            Dim custom As New CustomSheets(Nothing, Me.Settings, Nothing)
                            Dim item As New ComboItem
                            item.Content = custom.GetCustomOutdoorNo(indoor.ModelType)
                            item.Value = custom.GetCustomOutdoorNo(indoor.ModelType)
                            editor.Items.Add(item)
                        Case Else
                            Dim item As New ComboItem
                            item.Content = indoor.OutdoorUnitNo
                            item.Value = indoor.OutdoorUnitNo
                            editor.Items.Add(item)
                    End Select

                End If
                Me.Sheets.Reentrant = False
                Me.Sheets(ElementIndex.OutdoorUnitNo, row).Editor = editor
                ' The value written is always the unit's stored outdoor number, even when it is
                ' not among the choices built above.
                Me.Sheets.SetValue(ElementIndex.OutdoorUnitNo, row, indoor.OutdoorUnitNo)
            Finally
                Me.Sheets.Reentrant = True
            End Try

        End Sub


        ''' <summary>
        ''' Copies group values between a parent and its children on the same server: floor, tenant,
        ''' area, central address and the three channels. The serial number is copied too, unless
        ''' the system is Bacnet with a server type outside the five listed. A parent updates every
        ''' child whose ParentID equals its ModelID; a child takes its parent's values and the scan
        ''' stops. Each changed unit's row is then rewritten with Reentrant off.
        ''' </summary>
        Public Sub ChangeChildrenValue(ByVal setting As IndoorSetting)
            Dim ch As New List(Of IndoorSetting)
            For Each ind As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                '同じグループの確認

                If setting.Server = ind.Server Then
                    If setting.IsParent AndAlso setting.ModelID = ind.ParentID Then
                        ind.FloorNo = setting.FloorNo
                        ind.TenantNo = setting.TenantNo
                        ind.AreaNo = setting.AreaNo
                        ind.CentralAddress = setting.CentralAddress
                        ind.DoorLockChannel = setting.DoorLockChannel
                        ind.FireAlarmChannel = setting.FireAlarmChannel
                        ind.PowerMeterChannel = setting.PowerMeterChannel
                        If Me.Settings.SystemType <> SystemTypes.Bacnet OrElse _
                            Me.Settings.ServerType = ServerTypes.DaikinAC OrElse _
                            Me.Settings.ServerType = ServerTypes.RoomPac OrElse _
                            Me.Settings.ServerType = ServerTypes.TCS OrElse _
                            Me.Settings.ServerType = ServerTypes.PCS OrElse _
                            Me.Settings.ServerType = ServerTypes.Modbus Then
                            ind.LocalSerialNo = setting.LocalSerialNo
                        End If
                        ' Under Bacnet, the receiving unit's control link is replaced by a new
                        ' default ControlIndoorSetting.
                        If Me.Settings.SystemType = SystemTypes.Bacnet Then
                            ind.ControlLink = New ControlIndoorSetting
                        End If
                        ch.Add(ind)
                    ElseIf Not setting.IsParent AndAlso setting.ParentID = ind.ModelID Then
                        setting.FloorNo = ind.FloorNo
                        setting.TenantNo = ind.TenantNo
                        setting.AreaNo = ind.AreaNo
                        setting.CentralAddress = ind.CentralAddress
                        setting.DoorLockChannel = ind.DoorLockChannel
                        setting.FireAlarmChannel = ind.FireAlarmChannel
                        setting.PowerMeterChannel = ind.PowerMeterChannel
                        If Me.Settings.SystemType <> SystemTypes.Bacnet OrElse _
                            Me.Settings.ServerType = ServerTypes.DaikinAC OrElse _
                            Me.Settings.ServerType = ServerTypes.RoomPac OrElse _
                            Me.Settings.ServerType = ServerTypes.TCS OrElse _
                            Me.Settings.ServerType = ServerTypes.PCS OrElse _
                            Me.Settings.ServerType = ServerTypes.Modbus Then
                            setting.LocalSerialNo = ind.LocalSerialNo
                        End If
                        If Me.Settings.SystemType = SystemTypes.Bacnet Then
                            setting.ControlLink = New ControlIndoorSetting
                        End If
                        ch.Add(setting)
                        ' A child has only one parent, so the scan stops once the parent has been
                        ' found.
                        Exit For
                    End If
                End If
            Next

            For Each setInObj As IndoorSetting In ch

                For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                    ' Rows are matched by reference to the changed unit, not by ModelID.
                    If setInObj IsNot Me.Sheets.Rows(i).Tag Then Continue For

                    Try
                        Me.Sheets.Reentrant = False

                        Me.Sheets.SetValue(ElementIndex.CentralAddress, i, setInObj.CentralAddress)
                        Me.Sheets.SetValue(ElementIndex.FloorNo, i, setInObj.FloorNo)
                        Me.Sheets.SetValue(ElementIndex.TenantNo, i, setInObj.TenantNo)
                        Me.Sheets.SetValue(ElementIndex.AreaNo, i, setInObj.AreaNo)
                        Me.Sheets.SetValue(ElementIndex.DoorLockChannel, i, setInObj.DoorLockChannel)
                        Me.Sheets.SetValue(ElementIndex.FireAlarmChannel, i, setInObj.FireAlarmChannel)
                        Me.Sheets.SetValue(ElementIndex.PowerMeterChannel, i, setInObj.PowerMeterChannel)
                        Me.Sheets.SetValue(ElementIndex.LocalSerialNo, i, setInObj.LocalSerialNo)
                    Finally
                        Me.Sheets.Reentrant = True
                    End Try
                Next

            Next

        End Sub

        ''' <summary>
        ''' Sets the allowed line-address range for one row from the unit's kind, tested in the
        ''' order multi, custom, DIO, generic, ordinary. The cell is editable only when the range
        ''' covers more than one value, and a value outside the range is clamped on the sheet. Web
        ''' returns at once.
        ''' </summary>
        Public Sub ChangeInputRange(ByVal rowIndex As Integer)

            If Me.Settings.SystemType = SystemTypes.Web Then
                ' Webはsheet上でするらしい
                Return
            End If
            Dim enabled As Boolean
            Dim row As GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows.Item(rowIndex)
            Dim indoor As IndoorSetting = DirectCast(row.Tag, IndoorSetting)
            Dim min As Integer = 0
            Dim max As Integer = 0

            If indoor.IsMulti Then
                min = IndoorSheets.MultiLineAddressMinimum
                max = IndoorSheets.MultiLineAddressMaximum
            ElseIf indoor.IsCustom Then
                min = IndoorSheets.CustomLineAddressMinimum
                max = IndoorSheets.CustomLineAddressMaximum
            Else
                If indoor.ModelType = ModelTypes.Dio Then
                    min = DioLineAddressMaxMin
                    max = DioLineAddressMaxMin
                ElseIf indoor.IsGeneric Then
                    min = OtherLineAddressMinimum
                    max = OtherLineAddressMaximum
                Else
                    min = IndoorSheets.LineAddressMinimum
                    max = IndoorSheets.LineAddressMaximum
                End If


            End If

            Me.SetMinValue(ElementIndex.LineAddress, rowIndex, min)
            Me.SetMaxValue(ElementIndex.LineAddress, rowIndex, max)
            enabled = (min <> max)
            Me.Sheets(ElementIndex.LineAddress, rowIndex).Enabled = enabled

            ' An editable row holding 0 is left as it is, so 0 survives even for kinds whose
            ' minimum is 1, such as a new multi unit.
            If enabled AndAlso indoor.LineAddress = 0 Then
                Exit Sub
            End If

            If indoor.LineAddress > max Then
                Me.Sheets.SetValue(ElementIndex.LineAddress, rowIndex, max)
            ElseIf indoor.LineAddress < min Then
                Me.Sheets.SetValue(ElementIndex.LineAddress, rowIndex, min)
            End If

        End Sub

#End Region

#Region "Method-Model(private)"

        ''' <summary>
        ''' Gives the unit the lowest ModelID from 1 to 2048 that no other unit uses: with IDs {1,
        ''' 2, 4} taken it gets 3. If all 2048 are taken, the unit's ModelID is left unchanged.
        ''' </summary>
        Private Sub SetModelI(ByVal setting As IndoorSetting)
            Dim max As Integer = 2048
            Dim match As Boolean

            For i As Integer = 1 To max
                match = False
                For Each ind As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                    If ind IsNot setting AndAlso i = ind.ModelID Then
                        match = True
                        Exit For
                    End If
                Next
                If Not match Then
                    setting.ModelID = i
                    Exit For
                End If
            Next

        End Sub

        ''' <summary>
        ''' Renumbers each unit's ModelID as its 1-based position in the indoor list and remaps
        ''' children's ParentIDs to their parent's new ID. It then writes ModelID, ParentID, serial
        ''' number and row header to the sheet and reapplies the enable rules. It returns at once
        ''' while _isRun is set.
        ''' </summary>
        Public Sub NumberingModelID()

            Try
                ' The Return comes before BeginOperation, and in that same case the Finally below
                ' skips EndOperation, so the two calls stay paired.
                If _isRun Then
                    Return
                End If

                Me.BeginOperation()

                Dim sortSetting As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList
                ' 2009/05/29
                Dim listIndoorSetting As New List(Of IndoorSetting)

                '2009/11/25　通常の順番でなければならない、
                '２台目のWebまで必要
                If Me.Settings.SystemType = SystemTypes.Web Then
                    ' Web orders units by server: servers 1 to 8 first and in that order, server 0
                    ' last, with each group keeping its list order. Example: servers [0, 2, 1, 2]
                    ' become [1, 2, 2, 0], so the server-0 unit gets the highest ID. Other types
                    ' keep the list order.
                    Dim dic As New Dictionary(Of Integer, List(Of IndoorSetting))
                    For Each ind As IndoorSetting In sortSetting
                        If dic.ContainsKey(ind.Server) Then
                            dic(ind.Server).Add(ind)
                        Else
                            Dim setting As New List(Of IndoorSetting)
                            setting.Add(ind)
                            dic.Add(ind.Server, setting)
                        End If
                    Next

                    For i As Integer = 1 To 8 ' 2012/01/21 IntelligentServerMaximum
                        If dic.ContainsKey(i) Then
                            listIndoorSetting.AddRange(dic.Item(i))
                        End If
                    Next

                    If dic.ContainsKey(0) Then
                        listIndoorSetting.AddRange(dic(0))
                    End If

                Else
                    For Each sort As IndoorSetting In sortSetting
                        listIndoorSetting.Add(sort)
                    Next
                End If

                ' Only non-parent units can need a ParentID remap. Each of them is handled once
                ' and then dropped from resetId.
                Dim resetId As New List(Of IndoorSetting)
                For Each ind As IndoorSetting In listIndoorSetting
                    If Not ind.IsParent Then
                        resetId.Add(ind)
                    End If
                Next

                'Print Order 再設定
                For i As Integer = 0 To listIndoorSetting.Count - 1
                    Dim ind As IndoorSetting = listIndoorSetting(i)
                    ' A unit with ModelID 0 has no ID a child can refer to, so the remap is
                    ' skipped, but the unit still gets a new ID.
                    If ind.ModelID <> 0 Then

                        Dim delCount As Integer = 0

                        For j As Integer = 0 To resetId.Count - 1
                            ' VB fixes the loop bound when the loop starts, so after each removal
                            ' the index is shifted back by delCount. This keeps it on the next
                            ' unremoved item and inside the shrinking list.
                            Dim setting As IndoorSetting = resetId(j - delCount)
                            ' The remap happens before the parent's own ID changes. A child on the
                            ' same server gets the parent's new ID i + 1, unless the parent is
                            ' custom or generic, in which case the child stands alone with serial
                            ' 0; a child on another server loses its parent. Example: for [A with
                            ' ID 3, B with ParentID 3], at i = 0 B's ParentID becomes 1 and A's ID
                            ' becomes 1, then B's ID becomes 2. Dropping B from resetId stops a
                            ' later unit whose old ID is 1 from catching it again.
                            If ind.ModelID = setting.ParentID Then
                                If ind.Server = setting.Server Then
                                    If ind.IsCustom OrElse ind.IsGeneric Then
                                        setting.ParentID = 0
                                        setting.LocalSerialNo = 0
                                    Else
                                        setting.ParentID = i + 1
                                    End If
                                    resetId.Remove(setting)
                                    delCount += 1
                                Else
                                    setting.ParentID = 0
                                    resetId.Remove(setting)
                                    delCount += 1
                                End If
                            End If
                        Next
                    End If
                    ind.ModelID = i + 1
                Next

                Me.Sheets.Reentrant = False
                ' Each row header shows the new ModelID, next to the rewritten ID, parent and
                ' serial cells.
                For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting)

                    'シートに表示する。
                    Me.Sheets.RowHeaders(0, i).Caption = setting.ModelID.ToString
                    Me.Sheets.SetValue(ElementIndex.ModelID, i, setting.ModelID)
                    Me.Sheets.SetValue(ElementIndex.ParentID, i, setting.ParentID)
                    Me.Sheets.SetValue(ElementIndex.LocalSerialNo, i, setting.LocalSerialNo)
                    Me.ChangeCellEnabled(i)

                Next
                Me.Sheets.Reentrant = True
            Finally
                If Not _isRun Then
                    Me.EndOperation()
                End If
            End Try

        End Sub

        ''' <remarks>3.Web-Serial NO</remarks>
        Public Sub NumberingSerialNo()
            ' Numbers every unit's serial 1, 2, 3 and so on per server, in list order, overwriting
            ' existing values: servers [1, 1, 2, 1] get 1, 2, 1, 3. It is skipped while _isRun is
            ' set.
            If _isRun Then
                Return
            End If

            Dim serverSerial As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
            Dim setting As IndoorSetting
            Dim settingRow As IndoorSetting

            For Each setting In Me.Settings.ZoneSetting.GetIndoorList
                If serverSerial.ContainsKey(setting.Server) Then
                    serverSerial(setting.Server) += 1
                Else
                    serverSerial.Add(setting.Server, 1)
                End If
                setting.LocalSerialNo = serverSerial(setting.Server)
            Next

            ' Every row's serial cell is rewritten with Reentrant off.
            Me.Sheets.Reentrant = False

            For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                settingRow = DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting)
                'シートに表示する。
                ' 2009/12/30 Add-025
                Me.Sheets.SetValue(ElementIndex.LocalSerialNo, i, settingRow.LocalSerialNo)

            Next
            Me.Sheets.Reentrant = True

        End Sub

        ''' <summary>Web</summary>
        Public Sub NumberingSerialNoMissing()


            ' Fills in serial numbers only for units that have none and keeps every existing one,
            ' then saves the highest number used per server as a comma-separated string in
            ' LastLocalIndoorSerialNo. A first pass tries to place each new number next to those
            ' already used on the same interface and line. If any placement fails, a second pass
            ' instead fills numbers one after another from the saved values. Children still
            ' without a serial then copy their parent's values.
            If _isRun Then
                Return
            End If

            Dim dic As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
            Dim serverCount As Integer = 0
            Dim maxIndoor As Integer = Midarel.SFC.Utility.ConstUtility.GetMaxIndoor(Me.Settings)


            ' 2010.01.19 Bug-095
            Dim judge1 As Boolean = True
            Dim judge2 As Boolean = True

            'serverCountは台数(1-8)
            Select Case Me.Settings.SystemType
                ' serverCount is the number of per-server counters. judge1, which enables the
                ' placement pass, is turned off for the touch-screen family, Bacnet and
                ' MultiRemote. judge2, which makes children be skipped so they can inherit from
                ' their parent, is turned off for Bacnet unless the server type is one of the five
                ' listed.
                Case SystemTypes.TouchScreen, SystemTypes.Controller, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    serverCount = 1
                    judge1 = False
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2
                    serverCount = 1
                Case SystemTypes.Bacnet
                    serverCount = Settings.ServerSettings.Count
                    judge1 = False

                    ' 2010.01.15
                    ' CM12841 TH対応
                    If Me.Settings.ServerType <> ServerTypes.DaikinAC AndAlso Me.Settings.ServerType <> ServerTypes.RoomPac AndAlso _
                        Me.Settings.ServerType <> ServerTypes.TCS AndAlso Me.Settings.ServerType <> ServerTypes.PCS AndAlso _
                        Me.Settings.ServerType <> ServerTypes.Modbus Then
                        judge2 = False
                    End If
                Case SystemTypes.MultiRemote
                    serverCount = Settings.ServerSettings.Count
                    judge1 = False
                Case Else
                    serverCount = Me.Settings.ServerSettings.Count
            End Select

            '　Local Serial No 既に入力された値がそのまま使う
            ' 2010.01.06
            Dim serialNo As String = Settings.OptionSetting.LastLocalIndoorSerialNo
            ' The saved string is reused only when it has one part per server: with serverCount 2,
            ' "5,12" seeds server 0 with 5 and server 1 with 12. Any other part count starts every
            ' server at 0. Each unit's Server must be one of the keys 0 to serverCount - 1, since
            ' dic is indexed by it below.
            Dim localSerialData As String() = serialNo.Split(","c)
            If localSerialData.Length = serverCount Then
                For i As Integer = 0 To localSerialData.Length - 1
                    dic.Add(i, Convert.ToInt32(localSerialData(i)))
                Next
            Else
                For i As Integer = 0 To serverCount - 1
                    dic.Add(i, 0)
                Next
            End If


            ' 2010.01.19 Bug-095
            Dim interfaceNumber As New Dictionary(Of Integer, Dictionary(Of String, Integer))
            ' For each server, collects the serials already in use and, per "interface-line" key
            ' such as "2-5", the highest serial used. It also raises the server's counter to its
            ' highest serial. Units with serial 0 are ignored.
            Dim LocalSerialNumber As New Dictionary(Of Integer, List(Of Integer))
            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                If Not LocalSerialNumber.ContainsKey(indoor.Server) Then
                    LocalSerialNumber.Add(indoor.Server, New List(Of Integer))
                End If

                If Not interfaceNumber.ContainsKey(indoor.Server) Then
                    interfaceNumber.Add(indoor.Server, New Dictionary(Of String, Integer))
                End If

                If Not indoor.LocalSerialNo = 0 Then
                    If Not LocalSerialNumber.Item(indoor.Server).Contains(indoor.LocalSerialNo) Then
                        LocalSerialNumber.Item(indoor.Server).Add(indoor.LocalSerialNo)
                    End If

                    Dim key As String = String.Format("{0}-{1}", indoor.InterfaceNo, indoor.LineAddress)
                    If interfaceNumber.Item(indoor.Server).ContainsKey(key) Then
                        If interfaceNumber.Item(indoor.Server).Item(key) < indoor.LocalSerialNo Then
                            interfaceNumber.Item(indoor.Server).Item(key) = indoor.LocalSerialNo
                        End If
                    Else
                        interfaceNumber.Item(indoor.Server).Add(key, indoor.LocalSerialNo)
                    End If

                    If dic.Item(indoor.Server) < indoor.LocalSerialNo Then
                        dic.Item(indoor.Server) = indoor.LocalSerialNo
                    End If
                End If
            Next


            Dim sList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList
            Dim hasData As Boolean = True

            ' hasData stays True only when no unit has a serial at all; in that case the saved
            ' counters are discarded and every server starts at 0.
            For Each indoor As IndoorSetting In sList
                If Not indoor.LocalSerialNo = 0 Then
                    hasData = False
                    Exit For
                End If
            Next


            If hasData Then
                dic.Clear()
                For i As Integer = 0 To serverCount - 1
                    dic.Add(i, 0)
                Next
            End If

            '2010.01.07
            ' sort
            Select Case Me.Settings.SystemType
                ' Units are ordered before numbering: CompareNo for the controller-based and
                ' gateway types, CompareLocalSerialNo for the compliant family and EnOcean. Other
                ' types keep list order.
                Case SystemTypes.TouchScreen, SystemTypes.Controller, SystemTypes.Bacnet, SystemTypes.MultiRemote, SystemTypes.MultiLocal, SystemTypes.DualLocal
                    sList.Sort(New CompareNo)
                Case SystemTypes.CompliantModel, SystemTypes.SmartWeb, SystemTypes.KNX, SystemTypes.P1P2, SystemTypes.EnOcean
                    sList.Sort(New CompareLocalSerialNo)
            End Select


            ' Copies of the counters and of the used-number lists are taken before the first pass,
            ' so the second pass starts from the original state if the first one fails.
            Dim sheetsLocalSerialNo As New Dictionary(Of Integer, Integer)
            For Each i As KeyValuePair(Of Integer, Integer) In dic
                sheetsLocalSerialNo.Add(i.Key, i.Value)
            Next

            Dim sheetsSerialNoMissing As New Dictionary(Of Integer, List(Of Integer))
            For Each i As KeyValuePair(Of Integer, List(Of Integer)) In LocalSerialNumber
                sheetsSerialNoMissing.Add(i.Key, New List(Of Integer))
                sheetsSerialNoMissing(i.Key).AddRange(i.Value.ToArray)
            Next

            'CM12841 TH対応
            Dim ii As New Dictionary(Of Integer, Integer)
            ' The first pass runs only while judge1 holds. Its results go into ii, keyed by
            ' ModelID, and are applied only if the whole pass succeeds.
            For Each indoor As IndoorSetting In sList
                If judge1 Then
                    If indoor.LocalSerialNo = 0 Then
                        If judge2 AndAlso Not indoor.IsParent Then
                            Continue For
                        End If
                        Dim maxLocalSerialNo As Integer = dic.Item(indoor.Server)
                        Dim key As String = String.Format("{0}-{1}", indoor.InterfaceNo, indoor.LineAddress)
                        ' On an interface and line that already has serials, the next free number
                        ' above that key's highest serial is taken. If the search wraps round to a
                        ' number that is not above it, the placement has failed and judge1 ends
                        ' the pass.
                        If interfaceNumber.Item(indoor.Server).ContainsKey(key) Then
                            Dim freeSerialNo As Integer
                            Dim minLocalSerialNo As Integer = interfaceNumber.Item(indoor.Server).Item(key)
                            freeSerialNo = Me.GetFreeSerialNo(minLocalSerialNo, maxIndoor, LocalSerialNumber.Item(indoor.Server))
                            If freeSerialNo <> 0 Then
                                If freeSerialNo <= minLocalSerialNo Then
                                    judge1 = False
                                Else
                                    ii.Add(indoor.ModelID, freeSerialNo)
                                    LocalSerialNumber.Item(indoor.Server).Add(freeSerialNo)
                                    interfaceNumber.Item(indoor.Server).Item(key) = freeSerialNo
                                    If dic.Item(indoor.Server) < freeSerialNo Then
                                        dic.Item(indoor.Server) = freeSerialNo
                                    End If
                                End If
                            End If
                        Else
                            ' On a new interface and line, the search starts two above the
                            ' server's highest number, leaving a gap: with highest 10 and
                            ' maxIndoor 512 it starts at 12, and 13 is taken if free. The pass
                            ' fails if the result is not above the start or the gap would pass
                            ' maxIndoor.
                            If maxLocalSerialNo <> 0 AndAlso maxLocalSerialNo + 2 < maxIndoor Then
                                maxLocalSerialNo = maxLocalSerialNo + 2
                            End If
                            Dim freeSerialNo As Integer
                            freeSerialNo = Me.GetFreeSerialNo(maxLocalSerialNo, maxIndoor, LocalSerialNumber.Item(indoor.Server))
                            If freeSerialNo <> 0 Then
                                If freeSerialNo <= maxLocalSerialNo OrElse maxLocalSerialNo + 2 > maxIndoor Then
                                    judge1 = False
                                Else
                                    ii.Add(indoor.ModelID, freeSerialNo)
                                    dic.Item(indoor.Server) = freeSerialNo
                                    LocalSerialNumber.Item(indoor.Server).Add((freeSerialNo))
                                    interfaceNumber.Item(indoor.Server).Add(key, freeSerialNo)

                                End If
                            End If
                        End If
                    End If
                Else
                    ' Once judge1 is False, the remaining units are not examined.
                    Exit For
                End If
            Next

            ' On success, each unit with an entry in ii receives its planned number.
            If judge1 Then

                For Each setting As IndoorSetting In sList
                    If Not ii.ContainsKey(setting.ModelID) Then
                        Continue For
                    End If
                    setting.LocalSerialNo = ii.Item(setting.ModelID)
                Next
            Else
                ' Fallback: every unit still at 0 (children are skipped when judge2 holds) gets
                ' the next free number after its server's saved counter, wrapping from maxIndoor
                ' back to 1, and the counter follows it. Example: counter 7 with 8 already used
                ' gives 9.
                For Each setting As IndoorSetting In sList
                    If setting.LocalSerialNo = 0 Then
                        If judge2 AndAlso Not setting.IsParent Then
                            Continue For
                        End If
                        Dim maxLocalSerialNo As Integer = sheetsLocalSerialNo.Item(setting.Server)
                        Dim freeSerialNo As Integer
                        freeSerialNo = Me.GetFreeSerialNo(maxLocalSerialNo, maxIndoor, sheetsSerialNoMissing(setting.Server))
                        If freeSerialNo <> 0 Then
                            setting.LocalSerialNo = freeSerialNo
                            sheetsLocalSerialNo.Item(setting.Server) = freeSerialNo
                            sheetsSerialNoMissing.Item(setting.Server).Add(freeSerialNo)
                        End If
                    End If
                Next

                ' The fallback counters become the values saved below.
                dic = sheetsLocalSerialNo
            End If
            '---------------------------------------

            Dim serial As String = String.Empty
            ' Counters are joined in key order, each with a leading comma, and the first comma is
            ' then cut off: {0: 5, 1: 12} becomes "5,12".
            For i As Integer = 0 To dic.Count - 1
                serial = serial & String.Format(",{0}", dic.Item(i).ToString)
            Next

            Me.Settings.OptionSetting.LastLocalIndoorSerialNo = serial.Substring(1)

            Dim settingRow As IndoorSetting

            For R As Integer = 0 To Me.Sheets.Rows.Count - 1
                settingRow = DirectCast(Me.Sheets.Rows(R).Tag, IndoorSetting)

                'シートに表示する。
                Me.Sheets.Reentrant = False
                ' 2010.01.07
                ' CM12841、Web以外の場合、SerialNo 変更すうrと子機は親機の情報より
                Me.Sheets.SetValue(ElementIndex.LocalSerialNo, R, settingRow.LocalSerialNo)

                ' A child that still has no serial takes its parent's group values and serial
                ' through ChangeChildrenValue.
                If settingRow.LocalSerialNo = 0 AndAlso Not settingRow.IsParent Then
                    Me.ChangeChildrenValue(settingRow)
                End If

                Me.Sheets.Reentrant = True
            Next
        End Sub

        ''' <summary>
        ''' Returns the first number after setSerialNo that is not in localSerialNo, wrapping from
        ''' maxSerialNo back to 1. It returns 0 when the search comes back to the start value,
        ''' meaning every number is taken. Example: start 510, max 512, used {511, 512}: 511 and 512
        ''' are used, so the result is 1. A start of 0, or one above maxSerialNo, searches 1 to
        ''' maxSerialNo once.
        ''' </summary>
        Private Function GetFreeSerialNo(ByVal setSerialNo As Integer, ByVal maxSerialNo As Integer, ByVal localSerialNo As List(Of Integer)) As Integer
            ' More worked cases: start 0, max 3, used {1} returns 2. Start 2, max 3, used {1, 2,
            ' 3} checks 3, wraps to 1, reaches 2 again and returns 0.
            If setSerialNo > maxSerialNo Then setSerialNo = 0
            Dim oldSerialNo As Integer = setSerialNo

            Do While True
                setSerialNo = setSerialNo + 1

                If setSerialNo > maxSerialNo Then
                    If oldSerialNo = 0 Then Return 0
                    setSerialNo = 1
                End If

                If setSerialNo = oldSerialNo Then
                    Return 0
                End If

                If Not localSerialNo.Contains(setSerialNo) Then
                    Return setSerialNo
                End If

            Loop

        End Function

        ''' <summary>
        ''' Takes the smallest number in all the lists that is below maxSerialNo, removes it from
        ''' its list and returns it; returns 0 when no number is below maxSerialNo. Example: {"1-2":
        ''' [7, 4], "3-1": [5]} with max 512 returns 4 and leaves [7] under "1-2". A number equal to
        ''' maxSerialNo is never chosen.
        ''' </summary>
        Private Function GetOtherLineFreeSerialNo(ByVal otherLineFreeSerialNo As Dictionary(Of String, List(Of Integer)), ByVal maxSerialNo As Integer) As Integer
            Dim freeSerialNo As Integer
            Dim freeKey As String = String.Empty
            freeSerialNo = maxSerialNo

            For Each pair As KeyValuePair(Of String, List(Of Integer)) In otherLineFreeSerialNo
                For Each serialNo As Integer In pair.Value
                    If freeSerialNo > serialNo Then
                        freeSerialNo = serialNo
                        freeKey = pair.Key
                    End If
                Next
            Next

            If String.IsNullOrEmpty(freeKey) Then
                Return 0
            End If

            otherLineFreeSerialNo(freeKey).Remove(freeSerialNo)
            Return freeSerialNo
        End Function

#End Region

#Region "IComarer"

        ''' <summary>
        ''' Orders ranges by top row, ascending: TopRow 7 against 3 gives 4, so the first range
        ''' sorts after the second. Remove relies on this order.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim v1 As Range = DirectCast(x, Range)
            Dim v2 As Range = DirectCast(y, Range)

            Return v1.TopRow - v2.TopRow

        End Function

#End Region

#Region "ChangeInterfaceItem()の中で使用しているメソッド"

        'JPN-2個
        'WEB無し
        Private Sub ChangeServerItemWebBased()
            ' Fills the Web server combo. The column's shared editor is cleared and refilled, not
            ' cloned, so every row sees the same choices. Without an accessible integration server
            ' there is one choice with value 0: every unit moves to server 0 and the column is
            ' disabled. Otherwise gateways 1 to GatewayCount are offered, units on higher servers
            ' move to 0, rows on server 0 show an empty cell, and the column is enabled when at
            ' least one gateway exists.
            Dim column As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = DirectCast(column.Editor, SuperiorComboEditor)
            editor.Items.Clear()

            If Me.Settings.SystemSetting.IntegrationServer <> Permissions.Accessible Then
                'ゲートウェイ０用のコンボボックスを設定する
                Dim itemAll As New ComboItem
                itemAll.Content = Me.Settings.ServerSettings(0).MasterName
                itemAll.Value = 0
                editor.Items.Add(itemAll)
                For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                    indoor.Server = 0
                Next
                Me.Sheets.Reentrant = False

                For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Me.Sheets.SetValue(column.Index, i, 0)
                Next
                Me.Sheets.Reentrant = True
                column.Enabled = False
            Else        'WEBがあり
                For i As Integer = 1 To Me.Settings.SystemSetting.GatewayCount
                    Dim server As ServerSetting
                    Dim item As ComboItem
                    server = Me.Settings.ServerSettings.Item(i)

                    item = New ComboItem
                    item.Content = server.MasterName
                    item.Value = i
                    editor.Items.Add(item)
                Next
                For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                    If indoor.Server > Me.Settings.SystemSetting.GatewayCount Then
                        indoor.Server = 0
                    End If
                Next
                For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Dim tempIndoor As IndoorSetting = DirectCast(Me.Sheets.Rows.Item(i).Tag, IndoorSetting)
                    If tempIndoor.Server = 0 Then
                        Me.Sheets.SetValue(column.Index, i, Nothing)
                    End If
                Next
                column.Enabled = Not (Me.Settings.SystemSetting.GatewayCount = 0)
            End If
        End Sub


        ''' <summary>
        ''' For Controller, MultiLocal and DualLocal there is one empty choice with value 0: every
        ''' unit is put on server 0 and the column is disabled. For TouchScreen the choices are the
        ''' first GatewayCount intelligent servers, each valued by its No. A row whose unit is on a
        ''' higher server shows server 1 in the cell, and the column is editable only with more than
        ''' one choice.
        ''' </summary>
        Private Sub ChangeServerItemTouchScreen()

            Dim column As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = DirectCast(column.Editor, SuperiorComboEditor)
            editor.Items.Clear()
            If Me.Settings.SystemType = SystemTypes.Controller OrElse Me.Settings.SystemType = SystemTypes.MultiLocal OrElse Me.Settings.SystemType = SystemTypes.DualLocal Then ' MultiLocal, DualLocal: Controller's branch (the controller, which their file manager writes)
                Dim item As New ComboItem
                item.Content = String.Empty
                item.Value = 0
                editor.Items.Add(item)
                For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                    indoor.Server = 0
                Next
                Me.Sheets.Reentrant = False

                For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                    Me.Sheets.SetValue(column.Index, i, 0)
                Next
                Me.Sheets.Reentrant = True
                column.Enabled = False
            Else
                For i As Integer = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                    Dim setting As ServerSetting = Me.Settings.IntelligentServerSettings.Item(i)
                    Dim comboItem As New ComboItem
                    comboItem.Content = setting.MasterName
                    comboItem.Value = setting.No
                    editor.Items.Add(comboItem)
                Next

                For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                    If Not TypeOf Me.Sheets.Rows.Item(i).Tag Is IndoorSetting Then
                        Continue For
                    End If
                    Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows.Item(i).Tag, IndoorSetting)
                    If setting.Server > Me.Settings.SystemSetting.GatewayCount Then
                        Me.Sheets.SetValue(column.Index, i, 1)
                    Else
                        Me.Sheets.SetValue(column.Index, i, setting.Server)
                    End If
                Next
                column.Enabled = editor.Items.Count > 1
            End If
        End Sub

        ''' <summary>
        ''' The compliant family has a single server: one empty choice with value 0, every unit set
        ''' to server 0, every cell set to 0, and the column disabled.
        ''' </summary>
        Private Sub ChangeServerItemCompliant()

            Dim column As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = DirectCast(column.Editor, SuperiorComboEditor)
            editor.Items.Clear()

            Dim item As New ComboItem
            item.Content = String.Empty
            item.Value = 0
            editor.Items.Add(item)

            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                indoor.Server = 0
            Next

            Me.Sheets.Reentrant = False
            For i As Integer = 0 To Me.Sheets.Rows.Count - 1
                Me.Sheets.SetValue(column.Index, i, 0)
            Next
            Me.Sheets.Reentrant = True
            column.Enabled = False

        End Sub

        ''' <summary>
        ''' Bacnet offers gateways 1 to GatewayCount from ServerSettings. Units on a server above
        ''' that count move to 0 and their cell is emptied. The column is enabled only with more
        ''' than one gateway; with a single gateway, Add and Insert already preset server 1.
        ''' </summary>
        Private Sub ChangeServerItemBACnet()

            Dim column As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = DirectCast(column.Editor, SuperiorComboEditor)
            editor.Items.Clear()

            For i As Integer = 1 To Me.Settings.SystemSetting.GatewayCount
                Dim server As ServerSetting
                Dim item As ComboItem
                server = Me.Settings.ServerSettings.Item(i)

                item = New ComboItem
                item.Content = server.MasterName
                item.Value = i
                editor.Items.Add(item)
            Next

            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList

                If indoor.Server > Me.Settings.SystemSetting.GatewayCount Then
                    indoor.Server = 0
                End If

            Next

            For i As Integer = 0 To Me.Sheets.Rows.Count - 1

                Dim tempIndoor As IndoorSetting = DirectCast(Me.Sheets.Rows.Item(i).Tag, IndoorSetting)

                If tempIndoor.Server = 0 Then
                    Me.Sheets.SetValue(column.Index, i, Nothing)
                End If
            Next
            column.Enabled = (Me.Settings.SystemSetting.GatewayCount > 1)

        End Sub

        ''' <summary>
        ''' Same rule as the Bacnet list, applied to MultiRemote, whose new rows Add and Insert
        ''' always preset to server 1.
        ''' </summary>
        Private Sub ChangeServerItemMultiRemote()

            Dim column As Column = Me.Sheets.Columns(0)
            Dim editor As SuperiorComboEditor = DirectCast(column.Editor, SuperiorComboEditor)
            editor.Items.Clear()

            For i As Integer = 1 To Me.Settings.SystemSetting.GatewayCount
                Dim server As ServerSetting
                Dim item As ComboItem
                server = Me.Settings.ServerSettings.Item(i)

                item = New ComboItem
                item.Content = server.MasterName
                item.Value = i
                editor.Items.Add(item)
            Next

            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList

                If indoor.Server > Me.Settings.SystemSetting.GatewayCount Then
                    indoor.Server = 0
                End If

            Next

            For i As Integer = 0 To Me.Sheets.Rows.Count - 1

                Dim tempIndoor As IndoorSetting = DirectCast(Me.Sheets.Rows.Item(i).Tag, IndoorSetting)

                If tempIndoor.Server = 0 Then
                    Me.Sheets.SetValue(column.Index, i, Nothing)
                End If
            Next
            column.Enabled = (Me.Settings.SystemSetting.GatewayCount > 1)
        End Sub

#End Region

#Region "ChangeGeneralPusuposeDisplayFormat()"
        ''' <summary>
        ''' 精度を設定します。空白を許すと2.00の場合は2表示されます。
        ''' </summary>
        ''' <seeaLso cref="PSC.Framework.UI.Forms.Control.AbstractSheet"></seeaLso>
        Public Sub ChangeGeneralPurposeDisplayFormat(ByVal column As Integer, ByVal row As Integer, ByVal isBlank As Boolean)
            ' Replaces only the pattern of the cell's number format, "#" when a blank is allowed
            ' and "####0.00" otherwise, keeping the existing prefixes and suffixes. The decimal
            ' point and group separator come from the first character of the current culture's
            ' separators, so a culture that uses "," for decimals gives the editor a "," decimal
            ' point.
            Dim editor As NumberEditor = DirectCast(Me.Sheets.Item(column, row).Editor, NumberEditor)
            editor.DisplayFormat = New NumberFormat(If(isBlank, "#", "####0.00"), _
                                                    editor.DisplayFormat.PositivePrefix, _
                                                    editor.DisplayFormat.PositiveSuffix, _
                                                    editor.DisplayFormat.NegativePrefix, _
                                                    editor.DisplayFormat.NegativeSuffix, _
                                                    String.Empty, _
                                                    Nothing)
            Dim info As NumberFormatInfo = NumberFormatInfo.CurrentInfo
            Dim decimalValues() As Char = info.NumberDecimalSeparator.ToCharArray()
            editor.DecimalPoint = decimalValues(0)

            Dim separatorValues() As Char = info.NumberGroupSeparator.ToCharArray()
            editor.Separator = separatorValues(0)

            Me.Sheets.Item(column, row).Editor = editor
        End Sub

#End Region

#Region "Enocean Change"
        ''' <summary>
        ''' IDをコードから(Web以外)親機のIDに変更する
        ''' </summary>
        ''' <remarks>RBブランチにも</remarks>
        Public Sub ChangeIdToParent(ByVal setting As IndoorSetting, ByVal oldParentID As Integer)
            ' Acts only on a parent unit whose previous parent ID is 1 or more and still resolves
            ' to a unit. Under Bacnet the unit takes a clone of that unit's control link, and
            ' custom or generic units then get a control mode freshly initialised from the
            ' temperature unit and server type.
            If setting.IsParent Then
                If oldParentID < 1 Then
                    Return
                End If
                Dim parent As IndoorSetting = Me.Settings.ZoneSetting.GetIndoorSetting(oldParentID)
                If parent Is Nothing Then
                    Return
                End If
                If Me.Settings.SystemType = SystemTypes.Bacnet Then
                    setting.ControlLink = parent.ControlLink.Clone
                    If setting.IsCustom OrElse setting.IsGeneric Then
                        setting.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(setting, Me.Settings.SystemSetting.TemperatureUnit, Me.Settings.ServerType)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' For a unit that is not a parent, frees every unit on the same server whose ParentID
        ''' points at its ModelID, unless that unit is custom or generic. Such a unit gets ParentID
        ''' 0, its serial cleared under the same five-server-type rule as ChangeChildrenValue, and
        ''' under Bacnet a clone of this unit's control link. If anything changed, every row whose
        ''' unit now has ParentID 0 gets its parent and serial cells rewritten and its enable rules
        ''' reapplied.
        ''' </summary>
        Public Sub ChangeChildExistParent(ByVal setting As IndoorSetting)
            If setting.IsParent Then
                Return
            End If
            Dim child As IndoorSetting
            Dim isChanged As Boolean = False
            For Each parent As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                If setting.Server = parent.Server AndAlso setting.ModelID = parent.ParentID AndAlso Not parent.IsCustom AndAlso Not parent.IsGeneric Then
                    parent.ParentID = 0
                    If Me.Settings.SystemType <> SystemTypes.Bacnet OrElse _
                            Me.Settings.ServerType = ServerTypes.DaikinAC OrElse _
                            Me.Settings.ServerType = ServerTypes.RoomPac OrElse _
                            Me.Settings.ServerType = ServerTypes.TCS OrElse _
                            Me.Settings.ServerType = ServerTypes.PCS OrElse _
                            Me.Settings.ServerType = ServerTypes.Modbus Then
                        parent.LocalSerialNo = 0
                    End If
                    If Me.Settings.SystemType = SystemTypes.Bacnet Then
                        parent.ControlLink = setting.ControlLink.Clone
                    End If
                    isChanged = True
                End If
            Next
            If Not isChanged Then
                Return
            End If
            Try
                Me.Sheets.Reentrant = False
                For i As Integer = 0 To Me.Sheets.MaxRows - 1
                    child = DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting)
                    If child.ParentID <> 0 Then
                        Continue For
                    End If
                    Me.Sheets.SetValue(ElementIndex.ParentID, i, child.ParentID)
                    Me.Sheets.SetValue(ElementIndex.LocalSerialNo, i, child.LocalSerialNo)
                    Me.ChangeCellEnabled(i)
                Next
            Finally
                Me.Sheets.Reentrant = True
            End Try
        End Sub

        ''' <summary>
        ''' Model名の列の幅を最大line　byte文字列の長さに合わせる。最小縦幅がある場合は縦幅を設定する
        ''' </summary>
        Public Sub AutoFitColumnModelName()
            ' An empty sheet falls back to the grid's own autofit for the column.
            If Me.Sheets.MaxRows = 0 Then
                Me.Sheets.AutofitColumnWidth(ElementIndex.ModelName)
                Return
            End If
            Dim maxByte As Integer = 0
            Dim maxText As String = String.Empty
            ' The longest text is chosen by UTF-8 byte count, not by measured width: "ABC" counts
            ' 3 bytes and "エアコン" counts 12, so the second one is measured. On a tie the earlier
            ' row is kept.
            For i As Integer = 0 To Me.Sheets.MaxRows - 1
                Dim text As String = Me.Sheets.GetText(ElementIndex.ModelName, i)
                Dim byteCount As Integer = System.Text.Encoding.UTF8.GetByteCount(text)
                If maxByte < byteCount Then
                    maxByte = byteCount
                    maxText = text
                End If
            Next
            ' Without a size entry, the column is only ever widened to fit the measured text. With
            ' one, the width is the larger of the measured text and the configured minimum.
            Dim width As Integer = TextRenderer.MeasureText(maxText, Me.Sheets.Font).Width
            Dim sheetSize As SheetSizeEntity = Me.Sheets.SheetSetting.GetSizeColumn(Me.Sheets, ElementIndex.ModelName)
            If sheetSize Is Nothing Then
                If Me.Sheets.Columns(ElementIndex.ModelName).Width < width Then
                    Me.Sheets.Columns(ElementIndex.ModelName).Width = width
                End If
            Else
                If sheetSize.MinimumWidth < width Then
                    Me.Sheets.Columns(ElementIndex.ModelName).Width = width
                Else
                    Me.Sheets.Columns(ElementIndex.ModelName).Width = sheetSize.MinimumWidth
                End If
            End If
        End Sub

        ''' <summary>
        ''' Dioの場合関数使用を可能にするため、関数使用チェックされている場合はその項目に変更する
        ''' </summary>
        Public Sub ChangeDioAddress(ByVal relay As RelayInterface)
            ' Renames DIO units after the channels of one controller DIO interface; an interface
            ' with no DIO channels is ignored. Each DIO channel's unique number, taken from its
            ' interface position and channel index, maps to the channel's name. Every unit whose
            ' CapacityNo equals such a number takes that name as its ModelName, and its row shows
            ' the new name and gets its interface choices rebuilt.
            If relay.GetChannelList(IOFunctions.DIO).Length = 0 Then
                Return
            End If
            ' DIO Interface Index Get＝
            Dim interfaceIndex As Integer = Array.IndexOf(Me.Settings.ControllerSetting.DigitalIOInterface, relay)
            Dim name As New Dictionary(Of Integer, String)
            ' チャンネル毎にモデル名取得
            For i As Integer = 0 To relay.Channels.Length - 1
                If relay.Channels(i).IOFunction = IOFunctions.DIO Then
                    name.Add(Me.Settings.GetInterfaceUniqueNo(0, interfaceIndex, i, IFFunctions.DigitaalIO), relay.Channels(i).Name)
                End If
            Next
            Dim indoor As IndoorSetting
            Dim sheetIndoor As IndoorSetting
            For Each indoor In Me.Settings.ZoneSetting.GetIndoorList
                If name.ContainsKey(indoor.CapacityNo) Then
                    indoor.ModelName = name.Item(indoor.CapacityNo)
                End If
            Next
            ' Sheet表示データに反映
            For i As Integer = 0 To Me.Sheets.MaxRows - 1
                If Not TypeOf Me.Sheets.Rows(i).Tag Is IndoorSetting Then
                    Continue For
                End If
                sheetIndoor = DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting)
                If name.ContainsKey(sheetIndoor.CapacityNo) Then
                    Try
                        Me.Sheets.Reentrant = False
                        Me.Sheets.SetValue(ElementIndex.ModelName, i, sheetIndoor.ModelName)
                    Finally
                        Me.Sheets.Reentrant = True
                    End Try
                    Me.ChangeInterfaceItem(i)
                End If
            Next
        End Sub

#End Region

#Region "ChangeDioIndoorSetting"

        ''' <summary>
        ''' For a DIO unit, the model number is derived from CapacityNo as (CapacityNo - 7) Mod 12 -
        ''' 7 and the cell is locked: CapacityNo 40 gives 33 Mod 12 = 9, then 2, and CapacityNo 31
        ''' gives 0 - 7 = -7. Other units get an editable model-number cell. The interface choices
        ''' are rebuilt in both cases.
        ''' </summary>
        Public Sub ChangeDioIndoorSetting(ByVal row As Integer)
            Dim indoor As IndoorSetting = DirectCast(Me.Sheets.Rows.Item(row).Tag, IndoorSetting)
            Dim isDio As Boolean = (indoor.ModelType = ModelTypes.Dio)
            If isDio Then
                Dim modelNo As Integer = (indoor.CapacityNo - 7) Mod 12 - 7
                Me.Sheets.SetValue(ElementIndex.ModelNo, row, modelNo)
            End If
            Me.Sheets(ElementIndex.ModelNo, row).Enabled = Not isDio
            Me.ChangeInterfaceItem(row)
        End Sub
#End Region

#Region "DeleteDioIndoorSetting"

        ''' <summary>
        ''' Reverts the DIO unit bound to a deleted DIO channel to an ordinary unit. The channel is
        ''' found by reference among the controller's DIO interfaces to get its unique number. The
        ''' first DIO unit whose CapacityNo matches takes interface, line address, model name, model
        ''' type, unit type and CapacityNo from a fresh IndoorSetting, with model number 0. Its row,
        ''' if shown, is updated; if no unit matches, the sheet is unchanged.
        ''' </summary>
        Public Sub DeleteDioIndoorSetting(ByVal channel As Channel)
            Dim channelIndex As Integer
            Dim interfaceIndex As Integer
            Dim dioInterface As RelayInterface
            ' If the channel belongs to no interface, the loop ends with channelIndex at -1 from
            ' the last interface and interfaceIndex still at 0.
            For i As Integer = 0 To Me.Settings.ControllerSetting.DigitalIOInterface.Length - 1
                dioInterface = Me.Settings.ControllerSetting.DigitalIOInterface(i)
                channelIndex = Array.IndexOf(dioInterface.Channels, channel)
                If channelIndex >= 0 Then
                    interfaceIndex = i
                    Exit For
                End If
            Next
            Dim dioCapacityNo As Integer = Me.Settings.GetInterfaceUniqueNo(0, interfaceIndex, channelIndex, IFFunctions.DigitaalIO)
            Dim dioIndoor As IndoorSetting = Nothing
            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                If indoor.ModelType = ModelTypes.Dio AndAlso indoor.CapacityNo = dioCapacityNo Then
                    Dim setting As New IndoorSetting
                    indoor.InterfaceNo = setting.InterfaceNo
                    indoor.LineAddress = setting.LineAddress
                    indoor.ModelNo = 0
                    indoor.ModelName = setting.ModelName
                    indoor.ModelType = setting.ModelType
                    indoor.UnitType = setting.UnitType
                    indoor.CapacityNo = setting.CapacityNo
                    dioIndoor = indoor
                    Exit For
                End If
            Next
            For i As Integer = 0 To Me.Sheets.MaxRows - 1
                If Not TypeOf Me.Sheets.Rows(i).Tag Is IndoorSetting Then
                    Continue For
                End If
                Dim setting As IndoorSetting = DirectCast(Me.Sheets.Rows(i).Tag, IndoorSetting)
                ' Reentrant is off only while the interface, line and model-number cells are
                ' written; the model name is written after it has been restored.
                If Object.Equals(setting, dioIndoor) Then
                    Try
                        Me.Sheets.Reentrant = False
                        Me.Sheets.SetValue(ElementIndex.InterfaceNo, i, setting.InterfaceNo)
                        Me.Sheets.SetValue(ElementIndex.LineAddress, i, setting.LineAddress)
                        Me.Sheets.SetValue(ElementIndex.ModelNo, i, setting.ModelNo)
                    Finally
                        Me.Sheets.Reentrant = True
                    End Try
                    Me.Sheets.SetValue(ElementIndex.ModelName, i, setting.ModelName)
                    Exit For
                End If
            Next

        End Sub
#End Region
    End Class
End Namespace
