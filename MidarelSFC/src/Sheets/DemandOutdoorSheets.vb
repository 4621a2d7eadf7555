' Fills a settings sheet with one row per outdoor unit and one demand column per ControlDemand
' channel, and keeps each unit's DemandAlarmSetting matched to those cells. SetDemandAlarmColumn
' must run first, because SetValue reads the DemandAlarmEntity tag it places on columns 5 onward.
' SetDemandSheetEditer puts a shared combo editor on those columns. ChangeDemandAlarmSetting
' pushes a chosen value into the selected cells and the entities tagged on them.
Imports Midarel.Entity

Namespace Sheets
    Public Class DemandOutdoorSheets
        Inherits AbstractSheets

#Region "Constants"
        ''' <summary>
        ''' The "-" caption marks the placeholder demand column; ChangeDemandAlarmSetting stops when
        ''' it meets it.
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
        ''' Unlike the indoor sheet, every outdoor setting gets a row. Row i therefore equals loop
        ''' index i, which the SetValue calls rely on. Each unit's DemandAlarmSetting is rebuilt to
        ''' hold exactly one entity per tagged column, dropping stored entries that match no current
        ''' column.
        ''' </summary>
        Public Overrides Sub SetValue()

            Me.Sheets.MaxRows = 0

            For i As Integer = 0 To Me.Settings.OutdoorSettings.Count - 1

                Dim outdoorSetting As OutdoorSetting = Me.Settings.OutdoorSettings.Item(i)

                Me.Sheets.MaxRows += 1
                Dim row As GrapeCity.Win.ElTabelleSheet.Row = Me.Sheets.Rows(Me.Sheets.MaxRows - 1)
                row.Tag = outdoorSetting

                With Me.Sheets

                    ' Fixed columns 0 to 4 show number, interface, line address, combined model
                    ' and unit name.
                    .RowHeaders(0, row.Index).Caption = outdoorSetting.No.ToString

                    .SetValue(0, i, outdoorSetting.No)
                    .SetValue(1, i, outdoorSetting.InterfaceNo)
                    .SetValue(2, i, outdoorSetting.LineAddress)
                    .SetValue(3, i, outdoorSetting.CombinatedModel)
                    .SetValue(4, i, outdoorSetting.UnitName)

                    Dim collumn As Integer
                    Dim demandAlarmColumn As Midarel.Entity.DemandAlarmEntity
                    Dim demandAlarmValue As Midarel.Entity.DemandAlarmEntity
                    Dim newEntity As Midarel.Entity.DemandAlarmEntity

                    Dim newDemandAlarmSetting As New Midarel.Entity.DemandAlarmCollection

                    For collumn = 5 To .MaxColumns - 1

                        demandAlarmColumn = CType(Me.Sheets.Columns.Item(collumn).Tag, Midarel.Entity.DemandAlarmEntity)

                        ' The untagged placeholder column shows None and contributes no entity.
                        If demandAlarmColumn Is Nothing = True Then
                            .SetValue(collumn, i, DemandIndoorTypes.None)

                        Else
                            ' Looks up the unit's stored entity that corresponds to this column's
                            ' entity.
                            demandAlarmValue = outdoorSetting.DemandAlarmSetting.GetEntity(demandAlarmColumn)
                            If demandAlarmValue Is Nothing = True Then
                                ' A clone is used so that each unit edits its own entity rather
                                ' than the column tag shared by all rows.
                                newEntity = demandAlarmColumn.Clone

                                .SetValue(collumn, i, DemandIndoorTypes.None)
                                Me.Sheets.Item(collumn, i).Tag = newEntity
                                newDemandAlarmSetting.Add(newEntity)

                            Else
                                ' A stored value is shown as is; this sheet has no fallback for
                                ' values that produce empty text.
                                .SetValue(collumn, i, demandAlarmValue.DemandAlarm)
                                Me.Sheets.Item(collumn, i).Tag = demandAlarmValue
                                newDemandAlarmSetting.Add(demandAlarmValue)

                            End If

                        End If
                    Next
                    ' The sorted collection holds the same objects as the cell tags, so edits made
                    ' through cells reach the unit's setting.
                    newDemandAlarmSetting.Sort()
                    outdoorSetting.DemandAlarmSetting = newDemandAlarmSetting
                End With
            Next

            Me.Sheets.AutofitRowHeightFix()

            For i As Integer = 5 To Me.Sheets.MaxColumns - 1
                Me.Sheets.AutofitColumnWidth(i)
            Next

        End Sub

        ''' <summary>
        ''' Adds one column after column 4 per ControlDemand channel, each tagged with ServerNo,
        ''' InterfaceNo and ChannelNo. Built-in IO columns use ServerNo -1 and come before server IO
        ''' columns. Returns False when none was added, leaving the "-" placeholder at column 5.
        ''' </summary>
        Public Function SetDemandAlarmColumn() As Boolean

            Dim addColumnCount As Integer
            Dim mergeRange As GrapeCity.Win.ElTabelleSheet.Range

            Dim indoorColumnCount As Integer = 5
            Dim column As Integer = indoorColumnCount

            ' Column 5 is kept even with no channels so the sheet always has one demand column.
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
                    ' Built-in controller IO is scanned only for System1, System1mini and System2,
                    ' and only when it is valid.
                    If Me.Settings.SystemSetting.ControllerBuiltInIO = Permissions.Valid Then

                        Dim ioCount As Integer = Me.Settings.ControllerBuildInSetting.IOInterface.Length

                        Dim index As Integer
                        Dim oneIO As RelayInterface

                        For index = 0 To ioCount - 1

                            oneIO = Me.Settings.ControllerBuildInSetting.IOInterface(index)
                            Dim channelNo As Integer = 0

                            Dim oneChannel As Channel

                            For Each oneChannel In oneIO.Channels             ' each channel object

                                ' ChannelNo counts every channel in the interface from 1, so the
                                ' second channel is 2 even if the first is not a demand channel.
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
                    ' Other system types use the first entry of ServerSettings.
                    serverSetting = Me.Settings.ServerSettings.Item(0)
            End Select

            ' Server DigitalIO interfaces are scanned for every system type, appending after any
            ' built-in IO columns.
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

            ' Header row 0 is merged over the demand columns so they share one group header.
            mergeRange = New GrapeCity.Win.ElTabelleSheet.Range(indoorColumnCount, 0, column - 1, 0)
            Me.Sheets.ColumnHeaders.Merge(mergeRange)

            addColumnCount = column - indoorColumnCount
            ' The placeholder column gets the "-" caption and a cleared tag, which is how SetValue
            ' and ChangeDemandAlarmSetting recognise it.
            If addColumnCount = 0 Then
                Me.Sheets.ColumnHeaders(column, 1).Caption = DemandBlankHeader
                Me.Sheets.Columns(column).Tag = Nothing
            End If

            Return addColumnCount > 0

        End Function


        ''' <summary>
        ''' Clones column 5's SuperiorComboEditor, keeps item 0 as template and first entry, then
        ''' appends a copy per resource item with Content and Value replaced. The one resulting
        ''' editor is assigned to every demand column, which are locked and centred.
        ''' </summary>
        Public Sub SetDemandSheetEditer(ByVal comboBoxData As List(Of PSC.Framework.Globalization.Localizer.ResourceItem))
            Dim tmpEditor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor = CType(Me.Sheets.Columns(5).Editor.Clone, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)
            Dim tmpItems As GrapeCity.Win.ElTabelleSheet.Editors.ComboItemCollection = tmpEditor.Items

            Dim comboBoxCount As Integer

            ' Walks backwards so each RemoveAt leaves lower indices unchanged; item 0 is kept.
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
        ''' Writes selectValue into each selected demand cell and onto its tagged entity, skipping
        ''' columns 0 to 4. The "-" placeholder column ends the whole method. The Finally block
        ''' closes the operation on every exit path.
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
                        If column >= 5 Then
                            If Me.Sheets.ColumnHeaders(column, 1).Caption = DemandBlankHeader Then
                                Exit Sub
                            Else
                                For row = range.TopRow To range.BottomRow
                                    Me.Sheets.SetValue(column, row, selectValue)
                                    demandAlarmEntity = CType(Me.Sheets.Item(column, row).Tag, Midarel.Entity.DemandAlarmEntity)
                                    ' Cells with no tag change only their displayed value.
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
#End Region

    End Class
End Namespace
