' Reads a multi-remote-controller workbook into a new Settings object and reports the outcome
' through process-state events. ImportTemplate loads the file, checks the sheet, and prepares
' system and server settings on a single server with one gateway. It then fills the header and,
' through GetCheckBody, one indoor unit per body row. Rows that share a server, interface and line
' address are merged onto one outdoor unit. A second pass checks the parent and child groups, the
' group types and the total outdoor count. Any rule that fails throws an ApplicationException, so
' the settings are stored only when every check passes.
Imports Midarel.SFC.Entity
Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Utility
Imports Midarel.SFC.Manager
Imports PSC.Framework.Common.Utility
Imports PSC.Framework.UI.Forms.Control

Namespace Manager
    ''' <summary>
    ''' ファイル出力管理クラス
    ''' </summary>
    ''' <remarks>
    ''' ファイル出力クラス
    ''' </remarks>
    ''' <history>
    ''' </history>
    Public Class MultiRemoteExcelManager
        Inherits AbstractExcelManager

        ''' <summary>エクセルの行数</summary>
        Private Const MaxRowMultiRemote As Integer = 128


        '判定列数に関する定数
        Private Const MaxLineOutdoorMultiRemote As Integer = 24
        ''' <summary>マルチリモートコントローラー用インドア最大数</summary>
        Private Const MaxLineIndoorMultiRemote As Integer = 64

        ''' <summary>
        ''' Limit on the total number of outdoor units, checked after all rows are read.
        ''' </summary>
        Private Const MaxOutdoorUnits As Integer = 60
        ''' <summary>
        ''' Default line-address range 0..32, used when the indoor is none of multi, custom or
        ''' generic. The minimum 0 is also the lower bound for central addresses.
        ''' </summary>
        Private Const LineAddressMinimum As Integer = 0
        Private Const LineAddressMaximum As Integer = 32

        ''' <summary>
        ''' Multi indoors accept line addresses 1..28.
        ''' </summary>
        Private Const MultiLineAddressMinimum As Integer = 1
        Private Const MultiLineAddressMaximum As Integer = 28

        ''' <summary>
        ''' Custom indoors accept line addresses 1..30.
        ''' </summary>
        Private Const CustomLineAddressMinimum As Integer = 1
        Private Const CustomLineAddressMaximum As Integer = 30

        ''' <summary>
        ''' Minimum and maximum are equal, so generic indoors accept only line address 31.
        ''' </summary>
        Private Const OtherLineAddressMinimum As Integer = 31
        Private Const OtherLineAddressMaximum As Integer = 31

        ''' <summary>行数の取得</summary>
        ''' <value></value>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        Protected ReadOnly Property MaxRow() As Integer
            Get
                ' The 128 limit serves as the number of body rows scanned, the upper bound of the
                ' unit number, the upper bound of ParentID, and part of the progress maximum.
                Return MaxRowMultiRemote
            End Get
        End Property

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        Public Sub New(ByVal messageManager As PSC.Framework.UI.Forms.Control.MessageManager, _
                  ByVal systemDefault As Midarel.SFC.Entity.SystemModelDefault, ByVal paramater As Midarel.SFC.Entity.Parameter)
            ' Passes the message manager, system defaults and parameters straight to the base; no
            ' state of its own is set here.
            MyBase.New(messageManager, systemDefault, paramater)

        End Sub

        ''' <summary>
        ''' Builds a fresh Settings from the system defaults and fills it from the workbook at
        ''' openPath. It assigns the result to _settings and raises Completed only when header and
        ''' body both pass; any failure raises Failured instead.
        ''' </summary>
        Public Overrides Sub ImportTemplate(ByVal openPath As String)

            Try
                ' The default indexer Me(id, ...) supplies the message texts used throughout, here
                ' the first progress caption.
                Me.SetProgress(Me(106))
                ' The system type is passed to the constructor and also assigned again before
                ' InitializeSystemSetting reads the object.
                Dim setting As New Settings(Me.SystemDefault.SystemType)
                setting.SystemType = Me.SystemDefault.SystemType
                setting.ServerType = Me.SystemDefault.ServerType
                setting.SystemModelNo = Me.SystemDefault.ModelNo
                setting.CountryType = Me.SystemDefault.CountryType
                Midarel.SFC.Utility.SettingUtility.InitializeSystemSetting(setting)

                Using excel As New ExcelController
                    Try
                        excel.Load(openPath)
                    Catch ex1 As System.IO.IOException
                        ' IO errors are rewrapped as ApplicationException so that they take the
                        ' message-only failure path below instead of the generic one.
                        Throw New System.ApplicationException(ex1.Message)
                    End Try
                    ' シートチェック
                    Me.CheckSheetSetting(excel)
                    'テンプレートを取得
                    Me.SetProgress()
                    '基本情報設定
                    Midarel.SFC.Utility.SettingUtility.InitializeServerSetting(setting)
                    ' The rows are placed on server 1: one gateway (the editor keeps a unit's server only up to it).
                    setting.SystemSetting.GatewayCount = 1

                    ' The layout, meaning the start cells, column list and per-column formats,
                    ' comes from the template registered under the sheet format name.
                    Dim template As TemplateEntity = Me.TemplateCollection.GetTemplate(Me.SheetFormatName)


                    ' The header is read first into the same setting. The body then reads
                    ' ZoneSetting's DemandNo, SubTotalZoneLevel and TallyClassification and the
                    ' server's TcsNetInterface from it.
                    GetCheckHeader(excel, setting, template)

                    'ボディ
                    GetCheckBody(excel, setting, template)
                End Using

                ' Reached only if no exception escaped, so a failed import leaves _settings
                ' unchanged.
                _settings = setting
                Me.OnProcessStateChange(ProcessState.Completed)
            Catch ex As System.ApplicationException
                ' Validation failures carry a ready message text, so only the message is reported.
                Me.OnProcessStateChange(ProcessState.Failured, ex.Message)
            Catch ex As Exception
                ' Any other exception is passed whole.
                Me.OnProcessStateChange(ProcessState.Failured, ex)

            End Try
        End Sub

        ''' <summary>
        ''' マルチリモートコントローラーボディ設定
        ''' </summary>
        ''' <param name="excel">エクセル制御クラス</param>
        ''' <param name="setting">設定情報</param>
        ''' <param name="template">テンプレート</param>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        Private Sub GetCheckBody(ByVal excel As ExcelController, ByVal setting As Settings, ByVal template As TemplateEntity)
            '開始行
            Dim bodyTemplate As FormatEntity = template.GetTemplate(FormatAreas.物件Body)

            ' SubValue(0) is the first data row and SubValue(1) the first data column. The header
            ' cell one row above each column names the column in E214 messages.
            Dim beginRow As Integer = Convert.ToInt32(bodyTemplate.SubValue(0))
            Dim beginCol As Integer = Convert.ToInt32(bodyTemplate.SubValue(1))

            ' unitNoMsg is a format with two slots: the detail text and the row number
            ' (CurrentRowNumber + 1) that every row error fills in.
            Dim unitNoMsg As String = Me(MessageID.E1833)

            ' The number of comma-separated names in the body format gives the number of columns
            ' read from each row.
            Dim columns As String() = bodyTemplate.Value.Split(",")

            ' When this returns False, every "centraladdress" cell is ignored below.
            Dim combinationModel As Boolean = CheckCentralAddressColumn(excel, template, beginRow, MaxRow, beginCol, columns.Length)

            ' Row number of the first blank row. Trailing blank rows are allowed, but a filled row
            ' after a blank one is rejected.
            Dim firstNullRowNo As Integer = 0
            ' Exactly MaxRow rows are visited, and each one advances the progress once, which
            ' matches GetMaxProcess.
            For CurrentRowNumber As Integer = beginRow To (beginRow + MaxRow - 1)
                SetProgress(Me(108, CurrentRowNumber - beginRow + 1), True)
                '空行のチェック
                Dim currentIsEmpty As Boolean = False
                ' The first column is left out, so a row counts as filled only if a later column
                ' has text. Despite its name, currentIsEmpty becomes True when such a cell is
                ' found.
                For CurrentColumnNumber As Integer = (beginCol + 1) To (beginCol + columns.Length - 1)
                    Dim currentValue As Object = excel.GetValue(CurrentColumnNumber, CurrentRowNumber)
                    If currentValue IsNot Nothing _
                        AndAlso Not String.IsNullOrEmpty(currentValue.ToString) Then
                        currentIsEmpty = True
                        Exit For
                    End If
                Next
                ' Example: the row at 5 is blank, so firstNullRowNo = 5. The row at 6 has data, so
                ' E1842 is thrown citing 6 (5 + 1).
                If Not currentIsEmpty Then
                    If firstNullRowNo = 0 Then
                        firstNullRowNo = CurrentRowNumber
                    End If
                    Continue For
                ElseIf firstNullRowNo > 0 Then
                    Throw New System.ApplicationException(Me(MessageID.E1842, firstNullRowNo + 1))
                End If

                Dim currentOutdoorSetting As OutdoorSetting = Nothing
                Dim currentIndoorSetting As IndoorSetting = Nothing
                Dim isHoldLine As Boolean = False
                Dim columnIndex As Integer
                For columnIndex = 0 To columns.Length - 1
                    Dim equpmentValue As Object = excel.GetValue((beginCol + columnIndex), CurrentRowNumber)

                    ' Per-column format entries are keyed by the column index as a string; a
                    ' column with no entry is skipped.
                    Dim columnFormatEntity As FormatEntity = template.GetTemplate(FormatAreas.データ, columnIndex.ToString())

                    If columnFormatEntity Is Nothing Then
                        Continue For
                    End If

                    Dim valueType As String = columnFormatEntity.Value
                    Dim datasets As String() = Nothing
                    ' A value such as "unitname,outdoor" splits into valueType "unitname" and
                    ' datasets(1) "outdoor". A comma at position 0 does not trigger the split
                    ' because the test is > 0.
                    If (valueType.IndexOf(",") > 0) Then
                        datasets = valueType.Split(",")
                        valueType = datasets(0)
                    End If

                    ' The cases write into the row's current indoor and outdoor objects, which
                    ' only the "no" case creates. The template therefore has to list "no" before
                    ' the other columns.
                    Select Case valueType.ToLowerInvariant()
                        '①U室外機番号
                        Case "no"
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If
                            currentOutdoorSetting = New OutdoorSetting
                            currentIndoorSetting = New IndoorSetting
                            Dim currentUnitNo As Integer = Convert.ToInt32(equpmentValue)
                            ' The unit number must lie in 1..MaxRow and not already be in the
                            ' zone. Example: 0, 129, or a number used on an earlier row all raise
                            ' E1833 with C1805.
                            If currentUnitNo < 1 OrElse currentUnitNo > Me.MaxRow OrElse setting.ZoneSetting.GetIndoorSetting(currentUnitNo) IsNot Nothing Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1805, Me(MessageID.C1806)), CurrentRowNumber + 1))
                            End If
                            ' ModelNo and ModelID both start as the unit number. A later "modelno"
                            ' column overwrites ModelNo only; ModelID keeps the unit number and is
                            ' what ParentID refers to.
                            currentIndoorSetting.ModelNo = currentUnitNo
                            currentIndoorSetting.ModelID = currentUnitNo
                            currentIndoorSetting.DemandNo = setting.ZoneSetting.DemandNo

                            currentIndoorSetting.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel

                            currentIndoorSetting.TallyClassification = setting.ZoneSetting.TallyClassification

                            ' Every unit goes to server 1, which matches the single gateway set in
                            ' ImportTemplate.
                            currentIndoorSetting.Server = 1
                            currentOutdoorSetting.Server = currentIndoorSetting.Server

                            ' The indoor joins the zone at once. Later checks that list indoors by
                            ' interface therefore already count this row.
                            setting.ZoneSetting.Add(currentIndoorSetting)
                            setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList.Count
                            '②U系統名
                        Case "unitname"
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If
                            Dim unitName As String = equpmentValue.ToString()
                            Dim errorKey As Integer = 0
                            ' The second token of the column format decides whether the name goes
                            ' to the outdoor or the indoor unit. It also picks the field name used
                            ' in a length error.
                            Select Case datasets(1).ToLowerInvariant
                                Case "outdoor"
                                    errorKey = MessageID.C1807
                                    currentOutdoorSetting.UnitName = unitName
                                Case "indoor"
                                    errorKey = MessageID.C1814
                                    currentIndoorSetting.UnitName = unitName
                            End Select
                            Dim propretyValue As Object = Nothing

                            ' A positive return is a message ID for the length or format problem,
                            ' which is formatted with the field name.
                            Dim lengthChecked As Integer = Me.CheckInputString(unitName, columnFormatEntity)
                            If lengthChecked > 0 Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(lengthChecked, Me(errorKey)), CurrentRowNumber + 1))
                            End If
                            propretyValue = Nothing
                            '③W組合機種
                        Case "combinationmodel"
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If
                            currentOutdoorSetting.CombinatedModel = equpmentValue.ToString
                            ' A False return means the combined model was not accepted for the
                            ' outdoor unit, and the row fails with C1808.
                            If Me.SetOutdoorSetting(currentOutdoorSetting) = False Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1808, currentOutdoorSetting.CombinatedModel), CurrentRowNumber + 1))
                            End If

                            '④X室内機型名
                        Case "modelname"
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If
                            currentIndoorSetting.ModelName = equpmentValue.ToString
                            Dim capacityNo As Integer = 0
                            ' SetIndoorSetting fills capacityNo, which is compared with the
                            ' outdoor's CapacityNo below; a False return rejects the model name.
                            If Me.SetIndoorSetting(currentIndoorSetting, capacityNo) = False Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1809, currentIndoorSetting.ModelName), CurrentRowNumber + 1))
                            End If
                            ' A model that resolves to no unit type or no model type is rejected
                            ' even if it was found.
                            If currentIndoorSetting.UnitType = UnitTypes.None OrElse currentIndoorSetting.ModelType = ModelTypes.None Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1832, currentIndoorSetting.ModelName), CurrentRowNumber + 1))
                            End If

                            ' Select Case True takes the first flag that holds, so custom is
                            ' checked before generic and generic before multi.
                            Select Case True
                                Case currentIndoorSetting.IsCustom
                                    ' An empty Then branch is the pass case. A custom indoor needs
                                    ' a custom outdoor with the same capacity number, or C1834 is
                                    ' thrown.
                                    If currentOutdoorSetting.IsCustom AndAlso capacityNo = currentOutdoorSetting.CapacityNo Then
                                    Else
                                        Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1834, currentIndoorSetting.ModelName), CurrentRowNumber + 1))
                                    End If
                                Case currentIndoorSetting.IsGeneric
                                    ' A generic indoor likewise needs a generic outdoor with the
                                    ' same capacity number.
                                    If currentOutdoorSetting.IsGeneric AndAlso capacityNo = currentOutdoorSetting.CapacityNo Then
                                    Else
                                        Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1834, currentIndoorSetting.ModelName), CurrentRowNumber + 1))
                                    End If
                                Case currentIndoorSetting.IsMulti
                                    Dim capacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(CType(currentIndoorSetting.ModelType, Integer), currentIndoorSetting.CapacityNo)

                                    ' The capacity's unit-type flags must contain every bit of the
                                    ' outdoor's unit type. Example: outdoor 0b0110 with capacity
                                    ' 0b0100 gives 0b0100 after And, which differs from 0b0110, so
                                    ' C241 is thrown.
                                    If (capacity.UnitType And currentOutdoorSetting.UnitType) <> currentOutdoorSetting.UnitType Then
                                        ' By the types, outdoorModel holds the IndoorModel for the
                                        ' indoor's model type and indoorModel holds the
                                        ' OutdoorModel for the outdoor's unit type. The message
                                        ' lists the outdoor name first, and a missing lookup falls
                                        ' back to the enum text.
                                        Dim outdoorModel As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(currentIndoorSetting.ModelType)
                                        Dim indoorModel As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(currentOutdoorSetting.UnitType)

                                        Throw New System.ApplicationException(
                                                                        String.Format(unitNoMsg,
                                                                        Me(MessageID.C241, If(indoorModel IsNot Nothing, indoorModel.Name, currentOutdoorSetting.UnitType.ToString), currentOutdoorSetting.ModelName, If(outdoorModel IsNot Nothing, outdoorModel.Name, currentIndoorSetting.ModelType.ToString), currentIndoorSetting.ModelName),
                                                                        CurrentRowNumber + 1))

                                    End If
                            End Select
                            ' After the checks the indoor takes on the outdoor's unit type, and
                            ' the control mode is derived from that type.
                            currentIndoorSetting.UnitType = currentOutdoorSetting.UnitType
                            '⑦c制御モード
                            currentIndoorSetting.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(currentIndoorSetting, setting.SystemSetting.TemperatureUnit, setting.ServerType)
                            '⑧G系統No
                        Case "interfaceno"
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If
                            ' Text that is not a number becomes -1, so it fails the range test
                            ' below instead of throwing a parse error.
                            If Integer.TryParse(equpmentValue.ToString, currentIndoorSetting.InterfaceNo) = False Then
                                currentIndoorSetting.InterfaceNo = -1
                            End If
                            currentOutdoorSetting.InterfaceNo = currentIndoorSetting.InterfaceNo

                            ' The interface number must lie between 1 and the number of TCS-net
                            ' interface slots on the unit's server.
                            If currentIndoorSetting.InterfaceNo < 1 OrElse currentIndoorSetting.InterfaceNo > setting.ServerSettings(currentIndoorSetting.Server).TcsNetInterface.Length Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1805, Me(273)), CurrentRowNumber + 1))
                            End If
                            ' The slots are scanned in order. A slot already holding the number
                            ' ends the scan; otherwise the first empty (0) slot takes it and
                            ' TcsNetCount grows by one. Each distinct interface number is
                            ' therefore registered once.
                            For Each relayInterface As RelayInterface In setting.ServerSettings(currentIndoorSetting.Server).TcsNetInterface
                                If relayInterface.InterfaceNo = currentIndoorSetting.InterfaceNo Then
                                    Exit For
                                ElseIf relayInterface.InterfaceNo = 0 Then
                                    relayInterface.InterfaceNo = currentIndoorSetting.InterfaceNo
                                    setting.ServerSettings(currentIndoorSetting.Server).TcsNetCount += 1
                                    Exit For
                                End If
                            Next


                            ' The count includes this row's indoor. For example, a 65th indoor on
                            ' one interface fails with C275.
                            If setting.ZoneSetting.GetindoorListToInterface(currentIndoorSetting.Server, currentIndoorSetting.InterfaceNo).Count > MaxLineIndoorMultiRemote Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C275, Me(273), MaxLineIndoorMultiRemote), CurrentRowNumber + 1))
                            End If

                        Case "centraladdress"
                            If combinationModel = False Then
                                Continue For
                            End If
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If
                            If Integer.TryParse(equpmentValue.ToString, currentIndoorSetting.CentralAddress) = False Then
                                currentIndoorSetting.CentralAddress = -1
                            End If


                            ' The central address must be 0..64, with 0 meaning none. Non-numeric
                            ' text becomes -1 and fails.
                            If currentIndoorSetting.CentralAddress < LineAddressMinimum OrElse currentIndoorSetting.CentralAddress > MaxLineIndoorMultiRemote Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1805, Me(1830)), CurrentRowNumber + 1))
                            End If

                            ' One positive central address anywhere turns on the central-address
                            ' check in the option settings.
                            If currentIndoorSetting.CentralAddress > 0 Then
                                setting.OptionSetting.CentralAddresCheck = True
                            End If

                        Case "lineaddress"
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If
                            If Integer.TryParse(equpmentValue.ToString, currentIndoorSetting.LineAddress) = False Then
                                currentIndoorSetting.LineAddress = -1
                            End If
                            ' The outdoor takes the same line address. The range checked next
                            ' depends on the indoor type set by the model-name column.
                            currentOutdoorSetting.LineAddress = currentIndoorSetting.LineAddress
                            Dim lineAddressMinimumNumber As Integer = 0
                            Dim lineAddressMaximumNumber As Integer = 0
                            ' Example: a generic indoor accepts only 31, so 30 fails. A multi
                            ' indoor at 30 also fails, since multi accepts only 1..28.
                            If currentIndoorSetting.IsMulti Then
                                lineAddressMinimumNumber = MultiLineAddressMinimum
                                lineAddressMaximumNumber = MultiLineAddressMaximum
                            ElseIf currentIndoorSetting.IsCustom Then
                                lineAddressMinimumNumber = CustomLineAddressMinimum
                                lineAddressMaximumNumber = CustomLineAddressMaximum
                            ElseIf currentIndoorSetting.IsGeneric Then
                                lineAddressMinimumNumber = OtherLineAddressMinimum
                                lineAddressMaximumNumber = OtherLineAddressMaximum
                            Else
                                lineAddressMinimumNumber = LineAddressMinimum
                                lineAddressMaximumNumber = LineAddressMaximum
                            End If
                            If currentIndoorSetting.LineAddress < lineAddressMinimumNumber OrElse currentIndoorSetting.LineAddress > lineAddressMaximumNumber Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1805, Me(1811)), CurrentRowNumber + 1))
                            End If

                            ' Custom and generic rows stop here, so their outdoor object is
                            ' neither compared with others nor added to OutdoorSettings.
                            If currentIndoorSetting.IsCustom Then
                                Continue For
                            ElseIf currentIndoorSetting.IsGeneric Then
                                Continue For
                            End If

                            ' Rows on the same server, interface and line address describe one
                            ' outdoor unit, so their unit names and combined models must match.
                            For Each outdoor As OutdoorSetting In setting.OutdoorSettings.GetOutdoorListToInterface(currentOutdoorSetting.Server, currentOutdoorSetting.InterfaceNo)

                                If outdoor.LineAddress = currentOutdoorSetting.LineAddress Then
                                    If outdoor.UnitName <> currentOutdoorSetting.UnitName Then
                                        Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1812, Me(MessageID.C1807)), CurrentRowNumber + 1))
                                    End If
                                    If outdoor.CombinatedModel <> currentOutdoorSetting.CombinatedModel Then
                                        Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1812, Me(MessageID.C1813)), CurrentRowNumber + 1))
                                    End If

                                End If
                            Next

                            ' If that outdoor is already registered, the stored object replaces
                            ' the row's own object. Later checks in this row, such as the
                            ' power-meter channel, then compare against the stored unit.
                            For Each outdoor As OutdoorSetting In setting.OutdoorSettings
                                If outdoor.Server = currentOutdoorSetting.Server _
                                    AndAlso outdoor.InterfaceNo = currentOutdoorSetting.InterfaceNo _
                                        AndAlso outdoor.LineAddress = currentOutdoorSetting.LineAddress Then
                                    currentOutdoorSetting = outdoor
                                    isHoldLine = True
                                    Exit For
                                End If
                            Next
                            If isHoldLine = False Then
                                ' The new number starts from GetNewUnitNo minus one and skips past
                                ' the combined-model length of the outdoor holding that number.
                                ' Example: with GetNewUnitNo = 4 and outdoor 3 having a combined
                                ' model of length 2, the number is 3 + 2 + 1 = 6.
                                Dim unitNo As Integer = setting.OutdoorSettings.GetNewUnitNo - 1

                                Dim oldOutdoorSetting As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(unitNo)
                                If oldOutdoorSetting IsNot Nothing Then
                                    unitNo += oldOutdoorSetting.CombinatedModel.Length
                                End If
                                currentOutdoorSetting.No = unitNo + 1
                                setting.OutdoorSettings.Add(currentOutdoorSetting)

                                ' Checked after adding, so the 25th outdoor unit on an interface
                                ' raises C274.
                                If setting.OutdoorSettings.GetOutdoorListToInterface(currentOutdoorSetting.Server, currentOutdoorSetting.InterfaceNo).Count > MaxLineOutdoorMultiRemote Then
                                    Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C274, Me(272), MaxLineOutdoorMultiRemote), CurrentRowNumber + 1))
                                End If
                            End If
                        Case "modelno"
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If
                            ' ModelNo replaces the unit number set in the "no" column and must lie
                            ' in 1..64.
                            If Integer.TryParse(equpmentValue.ToString, currentIndoorSetting.ModelNo) = False Then
                                currentIndoorSetting.ModelNo = -1
                            End If

                            If currentIndoorSetting.ModelNo < 1 OrElse currentIndoorSetting.ModelNo > MaxLineIndoorMultiRemote Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1805, Me(1831)), CurrentRowNumber + 1))
                            End If

                            ' On one server and interface, two indoors with the same line address
                            ' may not share a ModelNo. Equals skips the row's own entry in the
                            ' list.
                            For Each otherIndoor As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(currentIndoorSetting.Server, currentIndoorSetting.InterfaceNo)
                                If otherIndoor.Equals(currentIndoorSetting) = False AndAlso otherIndoor.LineAddress = currentIndoorSetting.LineAddress AndAlso otherIndoor.ModelNo = currentIndoorSetting.ModelNo Then
                                    Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C235), CurrentRowNumber + 1))
                                End If
                            Next

                        Case "parentid"
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If

                            ' ParentID only has to parse here. Its range and its link to a parent
                            ' are checked after all rows are read.
                            If Integer.TryParse(equpmentValue.ToString, currentIndoorSetting.ParentID) = False Then
                                Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1805, Me(1824)), CurrentRowNumber + 1))
                            End If

                        Case Else
                            If equpmentValue Is Nothing Then
                                Throw New System.ApplicationException(Me(MessageID.E214, excel.GetValue(beginCol + columnIndex, beginRow - 1), CurrentRowNumber + 1))
                            End If

                            ' Any other column name is treated as an indoor property name. The
                            ' cell text is converted to the column's declared type and set by
                            ' reflection.
                            Dim proValue As Object = ConvertValue(equpmentValue.ToString, columnFormatEntity.Type)
                            PSC.Framework.Util.ReflectionUtils.SetPropertyValue(valueType, currentIndoorSetting, proValue)
                    End Select
                Next

                ' A non-multi indoor must use the same power-meter channel as its outdoor unit;
                ' multi indoors are exempt.
                If currentIndoorSetting.IsMulti = False Then
                    If currentIndoorSetting.PowerMeterChannel <> currentOutdoorSetting.PowerMeterChannel Then
                        Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1837), CurrentRowNumber + 1))
                    End If
                End If

            Next

            ' Second pass: the rows are checked against each other now that every indoor is
            ' loaded.
            SetProgress(Me(109), True)

            Dim indoorSettings As List(Of IndoorSetting) = setting.ZoneSetting.GetIndoorList
            For Each indoor As IndoorSetting In indoorSettings

                ' parID starts at 0 for a parent and -1 for a non-parent. A parent gains one for
                ' each other indoor whose ParentID equals its ModelID, so for a parent it counts
                ' the children.
                Dim parID As Integer = 0
                Dim hasParent As Boolean = indoor.IsParent
                If indoor.IsParent = False Then
                    parID = -1
                End If
                ' ParentID must lie in 0..MaxRow. Errors in this pass report beginRow plus the
                ' unit's No instead of a sheet row.
                If indoor.ParentID < 0 OrElse indoor.ParentID > MaxRow Then
                    Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1805, Me(1824)), beginRow + indoor.No))
                End If

                For Each parentIndoor As IndoorSetting In indoorSettings
                    If indoor Is parentIndoor Then
                        Continue For
                    End If
                    ' Two parents on the same server and interface may not share a positive
                    ' central address.
                    If indoor.Server = parentIndoor.Server AndAlso indoor.InterfaceNo = parentIndoor.InterfaceNo AndAlso indoor.IsParent AndAlso parentIndoor.IsParent Then
                        If indoor.CentralAddress > 0 AndAlso parentIndoor.CentralAddress > 0 AndAlso indoor.CentralAddress = parentIndoor.CentralAddress Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C278), beginRow + parentIndoor.No))
                        End If
                    End If
                    ' The loop variable parentIndoor is here a child of indoor. Both must be multi
                    ' units and share the central address.
                    If indoor.IsParent AndAlso indoor.ModelID = parentIndoor.ParentID Then
                        If indoor.IsMulti = False Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1838), beginRow + parentIndoor.No))
                        End If
                        If parentIndoor.IsMulti = False Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1839), beginRow + parentIndoor.No))
                        End If
                        parID += 1
                        If indoor.CentralAddress <> parentIndoor.CentralAddress Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(1825, Me(1830)), beginRow + parentIndoor.No))
                        End If

                        Dim outputKey As Integer = 0
                        ' Select Case False stops at the first attribute that differs. Example:
                        ' same floor but a different tenant gives C1816, and the area and channels
                        ' are not checked.
                        Select Case False
                            Case indoor.FloorNo = parentIndoor.FloorNo
                                outputKey = MessageID.C1815
                            Case indoor.TenantNo = parentIndoor.TenantNo
                                outputKey = MessageID.C1816
                            Case indoor.AreaNo = parentIndoor.AreaNo
                                outputKey = MessageID.C1817
                            Case indoor.DoorLockChannel = parentIndoor.DoorLockChannel
                                outputKey = MessageID.C1818
                            Case indoor.FireAlarmChannel = parentIndoor.FireAlarmChannel
                                outputKey = MessageID.C1819
                            Case indoor.PowerMeterChannel = parentIndoor.PowerMeterChannel
                                outputKey = MessageID.C1820
                            Case Else
                                outputKey = 0
                        End Select
                        If outputKey > 0 Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(1825, Me(outputKey)), beginRow + parentIndoor.No))
                        End If

                    End If

                    ' A non-parent that another unit names as its parent is rejected.
                    If indoor.IsParent = False AndAlso indoor.ModelID = parentIndoor.ParentID Then
                        Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1835), beginRow + parentIndoor.No))
                    End If
                    ' A non-parent passes once some unit's ModelID equals its ParentID. Parents
                    ' pass at once because hasParent starts as IsParent.
                    If indoor.IsParent = False AndAlso indoor.ParentID = parentIndoor.ModelID Then
                        hasParent = True
                    End If
                Next
                If hasParent = False Then
                    Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1829, indoor.ParentID), beginRow + indoor.No))

                End If

                ' For a parent, GroupType None needs no children and Master needs at least one
                ' child, with children plus the master within GetMaxFamily. Companion needs parID
                ' of -1, which only non-parents have.
                Select Case indoor.GroupType
                    Case GroupTypes.None
                        If parID <> 0 Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1826), beginRow + indoor.No))
                        End If
                    Case GroupTypes.Master
                        If parID < 1 Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1826), beginRow + indoor.No))
                        End If
                        If parID + 1 > ConstUtility.GetMaxFamily() Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C246), beginRow + indoor.No))
                        End If
                    Case GroupTypes.Companion
                        If parID > -1 Then
                            Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C1826), beginRow + indoor.No))
                        End If
                End Select

            Next

            ' Every registered outdoor unit must have at least one parent among its connected
            ' indoors. The error points at the first indoor in that list.
            For Each outdoor As OutdoorSetting In setting.OutdoorSettings
                Dim indoorList As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(outdoor, False)
                Dim parentNG As Boolean = True
                For Each indoor As IndoorSetting In indoorList
                    If indoor.IsParent Then
                        parentNG = False
                        Exit For
                    End If
                Next
                If parentNG Then
                    Throw New System.ApplicationException(String.Format(unitNoMsg, Me(MessageID.C244), beginRow + indoorList(0).No))
                End If
            Next
            ' The outdoor total is checked once, after all rows and groups have passed.
            If setting.OutdoorSettings.Count > MaxOutdoorUnits Then
                Throw New System.ApplicationException(Me(MessageID.C248, MaxOutdoorUnits))
            End If
        End Sub
        ''' <summary>
        ''' The progress maximum adds one step per scanned body row, matching the SetProgress call
        ''' made for each row, to the base class steps.
        ''' </summary>
        Public Overrides Function GetMaxProcess() As Integer
            Return Me.MaxRow + MyBase.GetMaxProcess()
        End Function
    End Class
End Namespace
