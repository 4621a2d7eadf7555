' Fills a settings sheet with one row per top-level indoor unit (ParentID 0) and one demand column
' per ControlDemand channel, and keeps each unit's DemandAlarmSetting in step with those cells.
' SetDemandAlarmColumn builds columns 5 onward and tags each one with a DemandAlarmEntity.
' SetValue reads those tags, so it has to run after SetDemandAlarmColumn. SetDemandSheetEditer
' gives the same columns a combo editor. ChangeDemandAlarmSetting writes a chosen value into the
' selected cells and their tagged entities, and Sort toggles the order of rows.
Imports Midarel.Entity

Namespace Sheets
    Public Class DemandIndoorSheets
        Inherits AbstractSheets

#Region "Constants"
        ''' <summary>
        ''' Caption placed in header row 1 of column 5 when no demand channel exists;
        ''' ChangeDemandAlarmSetting compares against it to stop editing.
        ''' </summary>
        Private Const DemandBlankHeader As String = "-"
#End Region

#Region "Constractor"
        ''' <summary>需量SHEET制御クラスのコンストラクタ</summary>
        ''' <param name="sheets">制御対象のSHEET</param>
        ''' <param name="settings">設定情報</param>
        Public Sub New(ByVal sheets As Midarel.SFC.UI.Forms.Control.SettingSheet, ByVal settings As Settings)
            MyBase.New(sheets, settings)
        End Sub
#End Region

#Region "Methods"
        ''' <summary>
        ''' Each unit's DemandAlarmSetting is replaced by a new collection holding one entity per
        ''' tagged column. Stored entries that match no current column are therefore dropped.
        ''' </summary>
        Public Overrides Sub SetValue()

            ' Clearing the rows first lets rows be appended one by one. A row's index then counts
            ' kept units, not i, because child units are skipped.
            Me.Sheets.MaxRows = 0

            For i As Integer = 0 To Me.Settings.ZoneSetting.GetIndoorList.Count - 1

                Dim indoorSetting As IndoorSetting = Me.Settings.ZoneSetting.GetIndoorList(i)

                If indoorSetting.ParentID = 0 Then

                    Me.Sheets.MaxRows += 1
                    Dim row As GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows(Me.Sheets.MaxRows - 1)
                    row.Tag = indoorSetting
                    With Me.Sheets

                        ' The row header shows the model ID; columns 1 to 3 show names looked up
                        ' from the floor, tenant and area numbers.
                        .RowHeaders(0, row.Index).Caption = indoorSetting.ModelID.ToString

                        .SetValue(0, row.Index, indoorSetting.ModelID)
                        .SetValue(4, row.Index, indoorSetting.UnitName)
                        .SetValue(1, row.Index, Settings.ZoneNameSetting.FloorNames.GetZoneName(indoorSetting.FloorNo))
                        .SetValue(2, row.Index, Settings.ZoneNameSetting.TenantNames.GetZoneName(indoorSetting.TenantNo))
                        .SetValue(3, row.Index, Settings.ZoneNameSetting.AreaNames.GetZoneName(indoorSetting.AreaNo))

                        Dim collumn As Integer
                        Dim demandAlarmColumn As Midarel.Entity.DemandAlarmEntity
                        Dim demandAlarmValue As Midarel.Entity.DemandAlarmEntity
                        Dim newEntity As Midarel.Entity.DemandAlarmEntity

                        Dim newDemandAlarmSetting As New Midarel.Entity.DemandAlarmCollection

                        ' Columns 0 to 4 are fixed unit data, and every column from 5 up is a
                        ' demand column.
                        For collumn = 5 To .MaxColumns - 1

                            demandAlarmColumn = CType(Me.Sheets.Columns.Item(collumn).Tag, Midarel.Entity.DemandAlarmEntity)

                            ' An untagged column is the "-" placeholder. Its cell shows None, gets
                            ' no cell tag and adds nothing to the collection.
                            If demandAlarmColumn Is Nothing = True Then
                                .SetValue(collumn, row.Index, DemandIndoorTypes.None)
                            Else
                                ' Looks up the unit's stored entity that corresponds to this
                                ' column's entity.
                                demandAlarmValue = indoorSetting.DemandAlarmSetting.GetEntity(demandAlarmColumn)
                                If demandAlarmValue Is Nothing = True Then
                                    ' With no stored entry, the cell gets a clone rather than the
                                    ' column tag itself, so edits to one unit never touch the
                                    ' shared column entity or other units.
                                    newEntity = demandAlarmColumn.Clone

                                    .SetValue(collumn, row.Index, DemandIndoorTypes.None)
                                    ' The cell tag is the link ChangeDemandAlarmSetting follows to
                                    ' update the unit's setting.
                                    Me.Sheets.Item(collumn, row.Index).Tag = newEntity
                                    newDemandAlarmSetting.Add(newEntity)
                                Else
                                    .SetValue(collumn, row.Index, demandAlarmValue.DemandAlarm)
                                    Me.Sheets.Item(collumn, row.Index).Tag = demandAlarmValue
                                    newDemandAlarmSetting.Add(demandAlarmValue)

                                    ' If the stored DemandAlarm value yields no display text in
                                    ' the cell, the cell falls back to None and the entity is
                                    ' reset to -1.
                                    If String.IsNullOrEmpty(.GetText(collumn, row.Index)) = True Then
                                        .SetValue(collumn, row.Index, DemandIndoorTypes.None)
                                        demandAlarmValue.DemandAlarm = -1
                                    End If
                                End If
                            End If
                        Next
                        ' The rebuilt, sorted collection becomes the unit's setting, holding the
                        ' same entity objects that the cell tags point to.
                        newDemandAlarmSetting.Sort()
                        indoorSetting.DemandAlarmSetting = newDemandAlarmSetting
                    End With

                End If

            Next

            ' Row heights and the width of each demand column are fitted after all rows are
            ' filled.
            Me.Sheets.AutofitRowHeightFix()

            For i As Integer = 5 To Me.Sheets.MaxColumns - 1
                Me.Sheets.AutofitColumnWidth(i)
            Next

        End Sub

        ''' <summary>
        ''' Rebuilds the demand columns after the five fixed columns, adding one per ControlDemand
        ''' channel. Returns True only if at least one column was added. Example: built-in IO
        ''' interface 0 has channels [other, ControlDemand] and server interface 0 has
        ''' [ControlDemand]. That gives column 5 (ServerNo -1, InterfaceNo 0, ChannelNo 2) and
        ''' column 6 (ServerNo = server No, 0, 1); MaxColumns ends at 7.
        ''' </summary>
        Public Function SetDemandAlarmColumn() As Boolean

            Dim addColumnCount As Integer
            Dim mergeRange As GrapeCity.Win.ElTabelleSheet.Range

            Dim indoorColumnCount As Integer = 5
            Dim column As Integer = indoorColumnCount

            ' Column 5 always exists, even with no channels. Each channel found raises MaxColumns
            ' to column + 1.
            Me.Sheets.MaxColumns = indoorColumnCount + 1

            Dim serverSetting As ServerSetting = Nothing
            Select Case Me.Settings.SystemType
                Case Midarel.SystemTypes.SystemD, _
                Midarel.SystemTypes.SystemDII, _
                Midarel.SystemTypes.SystemDIII, _
                Midarel.SystemTypes.SystemDIV

                    serverSetting = Me.Settings.CompliantSetting

                Case Midarel.SystemTypes.System1, _
                Midarel.SystemTypes.System1mini, _
                Midarel.SystemTypes.System2

                    serverSetting = Me.Settings.ControllerSetting
                    ' Only on System1, System1mini or System2 with built-in IO valid are the
                    ' controller's built-in interfaces scanned, and before the server IO. Their
                    ' columns carry ServerNo -1.
                    If Me.Settings.SystemSetting.ControllerBuiltInIO = Permissions.Valid Then

                        Dim ioCount As Integer = Me.Settings.ControllerBuildInSetting.IOInterface.Length

                        Dim index As Integer
                        Dim oneIO As RelayInterface

                        For index = 0 To ioCount - 1

                            oneIO = Me.Settings.ControllerBuildInSetting.IOInterface(index)
                            Dim channelNo As Integer = 0

                            Dim oneChannel As Channel

                            For Each oneChannel In oneIO.Channels             ' each channel object

                                ' ChannelNo is the 1-based position among all channels of the
                                ' interface, not a count of demand channels only.
                                channelNo += 1
                                If oneChannel.IOFunction = IOFunctions.ControlDemand Then

                                    Me.Sheets.MaxColumns = column + 1
                                    Me.Sheets.ColumnHeaders(column, 1).Caption = oneChannel.Name

                                    Dim columnHeader As GrapeCity.Win.ElTabelleSheet.Column = Me.Sheets.Columns(column)

                                    Dim demandAlarmEntity As New Midarel.Entity.DemandAlarmEntity
                                    demandAlarmEntity.ServerNo = -1
                                    demandAlarmEntity.InterfaceNo = index
                                    demandAlarmEntity.ChannelNo = channelNo
                                    columnHeader.Tag = demandAlarmEntity

                                    column += 1
                                End If

                            Next oneChannel

                        Next index
                    End If

                Case Else
                    ' Other system types take the first entry of ServerSettings.
                    serverSetting = Me.Settings.ServerSettings.Item(0)
            End Select

            ' For every system type, the chosen server setting's DigitalIO interfaces are scanned
            ' next, continuing from the current column.
            For index As Integer = 0 To serverSetting.DigitalIOCount - 1

                Dim oneServer As RelayInterface
                oneServer = serverSetting.DigitalIOInterface(index)

                Dim demandAlarmChannelCount As Integer
                demandAlarmChannelCount = 0

                Dim oneChannel As Channel
                For Each oneChannel In oneServer.Channels
                    demandAlarmChannelCount += 1

                    If oneChannel.IOFunction = IOFunctions.ControlDemand Then
                        Me.Sheets.MaxColumns = column + 1
                        Me.Sheets.ColumnHeaders(column, 1).Caption = oneChannel.Name

                        Dim columnHeader As GrapeCity.Win.ElTabelleSheet.Column = Me.Sheets.Columns(column)

                        Dim demandAlarmEntity As New Midarel.Entity.DemandAlarmEntity
                        demandAlarmEntity.ServerNo = serverSetting.No

                        demandAlarmEntity.InterfaceNo = index
                        demandAlarmEntity.ChannelNo = demandAlarmChannelCount
                        columnHeader.Tag = demandAlarmEntity

                        column += 1
                    End If

                Next oneChannel

            Next index

            ' Header row 0 is merged across columns 5 to column - 1 so that the demand columns
            ' share one group header.
            mergeRange = New GrapeCity.Win.ElTabelleSheet.Range(indoorColumnCount, 0, column - 1, 0)
            Me.Sheets.ColumnHeaders.Merge(mergeRange)

            addColumnCount = column - indoorColumnCount
            ' With no channels, column 5 is the only demand column; it gets the "-" caption and no
            ' tag, which SetValue and ChangeDemandAlarmSetting both recognise.
            If addColumnCount = 0 Then
                Me.Sheets.ColumnHeaders(column, 1).Caption = DemandBlankHeader
                Me.Sheets.Columns(column).Tag = Nothing
            End If

            Return addColumnCount > 0

        End Function

        ''' <summary>
        ''' Column 5 must already hold a SuperiorComboEditor. Its clone keeps only item 0, which is
        ''' then copied once per resource item with Content and Value overwritten. The list becomes
        ''' the original first item followed by comboBoxData in order. The single editor instance is
        ''' shared by every demand column.
        ''' </summary>
        Public Sub SetDemandSheetEditer(ByVal comboBoxData As List(Of PSC.Framework.Globalization.Localizer.ResourceItem))
            Dim tmpEditor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor = CType(Me.Sheets.Columns(5).Editor.Clone, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)
            Dim tmpItems As GrapeCity.Win.ElTabelleSheet.Editors.ComboItemCollection = tmpEditor.Items

            Dim comboBoxCount As Integer

            ' Removing from the end keeps the remaining indices valid; the loop stops at 1 so item
            ' 0 survives as the template.
            For comboBoxCount = tmpItems.Count - 1 To 1 Step -1
                tmpItems.RemoveAt(comboBoxCount)
            Next

            Dim resourceItem As PSC.Framework.Globalization.Localizer.ResourceItem
            For Each resourceItem In comboBoxData
                Dim itemList As GrapeCity.Win.ElTabelleSheet.Editors.ComboItem
                itemList = tmpItems.Item(0).Clone
                itemList.Content = resourceItem.Content
                itemList.Value = resourceItem.Value
                tmpItems.Add(itemList)
            Next

            Dim index As Integer
            For index = 5 To Me.Sheets.MaxColumns - 1
                Me.Sheets.Columns(index).Editor = tmpEditor
                Me.Sheets.Columns(index).AlignHorizontal = GrapeCity.Win.ElTabelleSheet.AlignHorizontal.Center
                Me.Sheets.Columns(index).Lock = True
            Next
        End Sub

        ''' <summary>
        ''' Sets selectValue both as the cell value and as DemandAlarm on each selected demand
        ''' cell's tagged entity. The Finally block ends the operation even after Exit Sub or an
        ''' exception.
        ''' </summary>
        Public Sub ChangeDemandAlarmSetting(ByVal selectValue As Integer)
            Try
                Me.Sheets.BeginOperation()

                Dim range As GrapeCity.Win.ElTabelleSheet.Range
                Dim column As Integer
                Dim row As Integer
                Dim demandAlarmEntity As Midarel.Entity.DemandAlarmEntity

                For Each range In Me.Sheets.GetSelection
                    For column = range.LeftColumn To range.RightColumn
                        ' Selected cells in the fixed columns 0 to 4 are ignored.
                        If column >= 5 Then
                            If Me.Sheets.ColumnHeaders(column, 1).Caption = DemandBlankHeader Then
                                ' Reaching the "-" placeholder column leaves the method at once,
                                ' so later ranges and columns are not processed.
                                Exit Sub
                            Else
                                For row = range.TopRow To range.BottomRow
                                    Me.Sheets.SetValue(column, row, selectValue)
                                    demandAlarmEntity = CType(Me.Sheets.Item(column, row).Tag, Midarel.Entity.DemandAlarmEntity)
                                    ' A cell without a tag only has its displayed value changed.
                                    If demandAlarmEntity Is Nothing Then Continue For

                                    demandAlarmEntity.DemandAlarm = selectValue
                                Next
                            End If
                        End If
                    Next
                Next
            Finally
                Me.Sheets.EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' Clicking the column that is already sorted ascending switches it to descending; any
        ''' other case sorts ascending. Column 0, the model ID, breaks ties in the same direction.
        ''' Both sorts use invariant-culture comparers, so the order does not depend on the user's
        ''' locale.
        ''' </summary>
        Public Overloads Sub Sort(ByVal targetColumn As Integer)
            Try
                Me.Sheets.BeginOperation()

                If Me.Sheets.SortKey = targetColumn AndAlso _
                    Me.Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending Then
                    Me.Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Descending
                Else
                    Me.Sheets.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending
                End If

                Me.Sheets.SortKey = targetColumn

                Dim sortItemPrimary As GrapeCity.Win.ElTabelleSheet.SortItem = New GrapeCity.Win.ElTabelleSheet.SortItem(targetColumn, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))
                Dim sortItemSecondly As GrapeCity.Win.ElTabelleSheet.SortItem = New GrapeCity.Win.ElTabelleSheet.SortItem(0, Me.Sheets.SortKeyOrder, New System.Collections.Comparer(System.Globalization.CultureInfo.InvariantCulture))

                Me.Sheets.Sort(New GrapeCity.Win.ElTabelleSheet.SortItem() {sortItemPrimary, sortItemSecondly})

            Finally
                Me.Sheets.EndOperation()

            End Try
        End Sub
#End Region


    End Class
End Namespace
