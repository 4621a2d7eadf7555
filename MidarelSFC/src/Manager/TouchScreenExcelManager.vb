' Reads a touch-screen controller configuration workbook into a Settings object. It builds and
' validates the indoor units, outdoor units, relay interfaces, I/O channels and zone names that
' the sheet describes. ImportTemplate prepares the settings and loads the workbook, then checks
' the sheet, header and body in a fixed order. It publishes the result and reports completion or
' failure through process-state events. GetCheckBody reads each body row column by column into one
' shared IndoorSetting and OutdoorSetting pair. It then cross-checks parent/child links, outdoor
' coverage and name counts across all rows. Every validation failure is raised as an
' ApplicationException carrying a localized message and the sheet row number.
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Util
Imports Midarel.SFC.Utility
Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity


Namespace Manager

    Public Class TouchScreenExcelManager
        Inherits Midarel.SFC.Manager.AbstractExcelManager

#Region "Constants"
        ''' <summary>
        ''' Number of body rows scanned, the largest accepted row number in the "no" column, the
        ''' largest ParentID, and the cap on floor, tenant and area name counts; GetMaxProcess also
        ''' uses it as the number of progress steps for the body.
        ''' </summary>
        Private Const MaxRowTsc As Integer = 512
        ''' <summary>
        ''' Largest number of outdoor units allowed on one server/interface pair once the
        ''' line-address column registers a new outdoor.
        ''' </summary>
        Private Const MaxLineOutdoorTsc As Integer = 24
        ''' <summary>
        ''' Largest number of indoor units per server/interface pair, and also the upper bound for
        ''' central addresses and for the model number column of non-pair-plan rows.
        ''' </summary>
        Private Const MaxLineIndoorTsc As Integer = 64
        ''' <summary>
        ''' Upper bound for the channel part of an "interface-channel" I/O entry; in the pair-plan
        ''' post check it is also the offset of the first paired channel, with half of it as the
        ''' offset of the second.
        ''' </summary>
        Private Const MaxIoInputChannelTsc As Integer = 8
        ''' <summary>
        ''' The line-address ranges below are picked in the lineaddress column by unit kind, tested
        ''' in order: multi, custom, pair plan, generic, then everything else.
        ''' </summary>
        Private Const LineAddressMinimum As Integer = 0
        Private Const LineAddressMaximum As Integer = 32
        Private Const MultiLineAddressMinimum As Integer = 1
        Private Const MultiLineAddressMaximum As Integer = 28
        Private Const CustomLineAddressMinimum As Integer = 1
        Private Const CustomLineAddressMaximum As Integer = 30
        Private Const OtherLineAddressMinimum As Integer = 31
        Private Const OtherLineAddressMaximum As Integer = 31
        ''' <summary>
        ''' Pair-plan rows must use exactly this line address, because it serves as both the minimum
        ''' and the maximum.
        ''' </summary>
        Private Const DioLineAddressMaxMin As Integer = 1
        ''' <summary>
        ''' Pair-plan rows must carry an interface number equal to this base plus the zero-based
        ''' index of their digital I/O interface.
        ''' </summary>
        Private Const DioInterfaceNoBase As Integer = 65

        Private Const FloorMaxNamesTsc As Integer = 512
        Private Const TenantMaxNamesTsc As Integer = 512
        Private Const AreaMaxNamesTsc As Integer = 512
#End Region

#Region "Constrictors"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="systemDefault">システムプロパティ</param>
        ''' <param name="messageManager"></param>
        ''' <param name="paramater"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal messageManager As MessageManager, _
        ByVal systemDefault As Midarel.SFC.Entity.SystemModelDefault, _
        ByVal paramater As Midarel.SFC.Entity.Parameter)
            ' All state, including the message lookup, system defaults and equipment parameters,
            ' lives in the base class; this subclass only supplies the touch-screen specific
            ' import.
            MyBase.New(messageManager, systemDefault, paramater)

        End Sub
#End Region

#Region "Abstract Methods"
        ''' <summary>
        ''' テンプレート読込みメソッド
        ''' </summary>
        ''' <param name="openPath"></param>
        ''' <remarks></remarks>
        Public Overrides Sub ImportTemplate(ByVal openPath As String)
            ' Failures anywhere in the import are converted into an ExceptionError state change
            ' instead of propagating, so callers learn the outcome only through
            ' OnProcessStateChange.
            Try

                ' Messages throughout the class come from the default indexer: a message number
                ' plus optional format arguments.
                SetProgress(Me(106))
                '言語設定情報取得 ---Begin
                Dim setting As Midarel.Entity.Settings
                ' Language and region fields must be copied onto the settings before
                ' InitializeSystemSetting, which may depend on them.
                setting = New Midarel.Entity.Settings(SystemDefault.SystemType)
                setting.ServerType = SystemDefault.ServerType
                setting.CountryType = SystemDefault.CountryType
                SettingUtility.InitializeSystemSetting(setting)
                '言語設定情報取得 ---End
                Dim template As TemplateEntity
                ' The Using block guarantees the workbook controller is disposed even when a
                ' validation step throws.
                Using excel As New ExcelController

                    Try
                        excel.Load(openPath)
                    Catch ex As IO.IOException
                        ' IO failures are rewrapped as ApplicationException so that the outer
                        ' handler reports only their message text. The IO exception's own inner
                        ' exception, not the IO exception itself, becomes the new inner exception.
                        Throw New ApplicationException(ex.Message, ex.InnerException)
                    End Try

                    ' Sheet-level checks run before any settings are touched, so a wrong sheet
                    ' fails before header or body parsing starts.
                    CheckSheetSetting(excel)

                    SetProgress()

                    ' Server defaults are applied only after the workbook has loaded and the sheet
                    ' has passed CheckSheetSetting.
                    SettingUtility.InitializeServerSetting(setting)

                    ' The body treats a TCS-net slot whose InterfaceNo is 0 as free. Clearing the
                    ' count and the first slot here lets the first interface number read from the
                    ' sheet claim slot 0.
                    setting.ControllerSetting.TcsNetCount = 0
                    setting.ControllerSetting.TcsNetInterface(0).InterfaceNo = 0

                    ' The column layout, start cell and per-column format rules all come from the
                    ' template registered under the sheet's format name.
                    template = TemplateCollection.GetTemplate(SheetFormatName)

                    ' Header values are applied before the body because body rows copy zone
                    ' defaults such as DemandNo and SubTotalZoneLevel from setting.ZoneSetting.
                    GetCheckHeader(excel, setting, template)

                    GetCheckBody(excel, setting, template)

                End Using
                ' The field is assigned only after header and body both succeed; any exception
                ' skips this line and leaves the previous settings in place.
                _settings = setting

                OnProcessStateChange(ProcessState.ReadingComplete)

            Catch ex As ApplicationException
                ' Validation errors carry user-facing text, so only the message is reported; any
                ' other exception is passed whole for fuller diagnostics.
                OnProcessStateChange(ProcessState.ExceptionError, ex.Message)
            Catch ex As Exception

                OnProcessStateChange(ProcessState.ExceptionError, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Reads up to MaxRowTsc body rows, filling one indoor unit per row and sharing outdoor
        ''' units between rows that name the same server, interface and line address. It then runs
        ''' whole-sheet checks on parent/child grouping, outdoor coverage and name counts; the first
        ''' failure throws with a sheet row number.
        ''' </summary>
        Private Sub GetCheckBody(ByVal excel As Controller.ExcelController, ByVal setting As Settings, ByVal template As TemplateEntity)

            ' The body format supplies the zero-based start row and column as SubValue(0) and
            ' SubValue(1). Its Value is a comma list whose item count sets how many columns are
            ' read.
            Dim formatBody As FormatEntity = template.GetTemplate(FormatAreas.Body)
            Dim rowStart As Integer = Convert.ToInt32(formatBody.SubValue(0))
            Dim columnStart As Integer = Convert.ToInt32(formatBody.SubValue(1))
            ' Most row errors are formatted through this template, with the detail message as
            ' argument 0 and the one-based sheet row as argument 1.
            Dim error1 As String = Me(1833)

            Dim interfaceNames As String() = formatBody.Value.Split(",")

            '判断室外是否入力了集中アドレス
            Dim bolCentralAddresInput As Boolean = CheckCentralAddressColumn(excel, template, rowStart, MaxRowTsc, columnStart, interfaceNames.Length)

            ' Zero means no blank row has been seen yet; otherwise it holds the zero-based index
            ' of the first blank row.
            Dim firstRowEmpty As Integer = 0

            ' Example: with rowStart 4 the loop reads indices 4 to 515; error messages report
            ' index + 1, so index 4 appears as row 5.
            For i As Integer = rowStart To rowStart + MaxRowTsc - 1

                ' One progress step per scanned row, including blank ones, which keeps the total
                ' in step with GetMaxProcess.
                SetProgress(Me(108, i - rowStart + 1), True)

                Dim bRowNotNull As Boolean = False '全行判断するかのフラグ

                ' Only the columns after the first decide whether a row is blank; a value in the
                ' first column alone does not make the row count as data.
                For columnIndex As Integer = columnStart + 1 To interfaceNames.Length + columnStart - 1
                    Dim datas As Object = excel.GetValue(columnIndex, i)
                    If Not datas Is Nothing AndAlso Not String.IsNullOrEmpty(datas.ToString()) Then
                        '行が一度空白があれば、続行する
                        bRowNotNull = True
                        Exit For
                    End If
                Next

                ' Blank rows are skipped but remembered, so trailing blank rows are fine while a
                ' gap inside the data is rejected.
                If Not bRowNotNull Then
                    If firstRowEmpty = 0 Then firstRowEmpty = i
                    Continue For
                End If

                ' Example: rows at indices 4–8 hold data, index 9 is blank and index 10 holds
                ' data; the error then names row 10, the one-based number of the blank row.
                If firstRowEmpty > 0 Then
                    '一番下行の前に空白行がある場合、エラーメッセージを表示する
                    Throw New System.ApplicationException(Me(1842, firstRowEmpty + 1))
                End If

                ' Both objects are created by the "no" column, so later columns assume it comes
                ' first in the template; the outdoor object may be swapped later for an existing
                ' one in the lineaddress column.
                Dim outdoor As OutdoorSetting = Nothing '室内レコードの場合、対応する室外候補も作成

                Dim indoor As IndoorSetting = Nothing
                ' Set by the lineaddress column when this row joins an outdoor unit from an
                ' earlier row; the power meter columns then apply stricter rules.
                Dim bLastOutdoorExist As Boolean = False '前の室外レコードは既存している

                For interfaceIndex As Integer = 0 To interfaceNames.Length - 1
                    ' Cells are read by absolute column, so template column index 0 is the cell at
                    ' columnStart.
                    Dim interfaceValue As Object = excel.GetValue(columnStart + interfaceIndex, i)

                    'テンプレートの書式取得
                    Dim interfaceAttribute As FormatEntity = template.GetTemplate(FormatAreas.BodyColumns, interfaceIndex.ToString())

                    '対象項目ない場合、処理しない
                    If interfaceAttribute Is Nothing Then Continue For

                    ' A column name can carry a qualifier after a comma, such as a name followed
                    ' by "outdoor" or "indoor"; the part before the comma picks the case and the
                    ' qualifier is read from selectedValues(1).
                    Dim interfaceName As String = interfaceAttribute.Value

                    'selectedValuesが複数行の場合、複数字に獲得する
                    Dim selectedValues As String() = Nothing
                    ' IndexOf greater than zero means the comma is not the first character; names
                    ' without a comma leave selectedValues as Nothing.
                    If interfaceName.IndexOf(",") > 0 Then
                        selectedValues = interfaceName.Split(",")
                        interfaceName = selectedValues(0)
                    End If

                    'データ種類によって、処理する
                    Select Case interfaceName.ToLowerInvariant()
                        ' The number column opens a new unit record; a blank value is reported
                        ' with the column's header text, read from the row above the body, and the
                        ' one-based row.
                        Case "no"
                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If

                            outdoor = New OutdoorSetting
                            indoor = New IndoorSetting

                            ' The value must be numeric; text that cannot be converted throws a
                            ' conversion exception instead of the formatted row error.
                            Dim modelNo As Integer = Convert.ToInt32(interfaceValue)

                            'モデルNoのチェック
                            If modelNo < 1 OrElse modelNo > MaxRowTsc OrElse Not setting.ZoneSetting.GetIndoorSetting(modelNo) Is Nothing Then
                                Throw New System.ApplicationException(String.Format(error1, _
                                                                                    Me(1805, Me(1806)), (i + 1)))
                            End If

                            indoor.ModelNo = modelNo
                            ' ModelID keeps the row's number even if the modelno column later
                            ' overwrites ModelNo. The correlation checks match ParentID against
                            ' ModelID.
                            indoor.ModelID = modelNo
                            ' No counts the rows from 1, so the messages' rowStart + No is the unit's sheet row.
                            indoor.No = i - rowStart + 1

                            indoor.DemandNo = setting.ZoneSetting.DemandNo

                            indoor.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel

                            indoor.TallyClassification = setting.ZoneSetting.TallyClassification

                            indoor.Server = 0 '「サーバやインターフェイス」項目、固定値0に設定

                            ' An outdoor unit and its indoor units must share a server because the
                            ' outdoor lookups below filter by server and interface.
                            outdoor.Server = indoor.Server

                            ' The indoor unit is added to the zone before its remaining columns
                            ' are read, so per-interface lists built later in this row already
                            ' include it.
                            setting.ZoneSetting.Add(indoor) '室内を追加
                            setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList().Count '室内機台数を更新

                        Case "unitname"
                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If
                            Dim unitName As String = interfaceValue.ToString()
                            Dim indexMessage As Integer = 0
                            ' The qualifier decides whether the name belongs to the outdoor or the
                            ' indoor unit and which label appears in an error.
                            Select Case selectedValues(1).ToLowerInvariant
                                Case "outdoor"
                                    indexMessage = 1807
                                    outdoor.UnitName = unitName

                                Case "indoor"
                                    indexMessage = 1814
                                    indoor.UnitName = unitName
                            End Select

                            '文字列より、正常か否定をチェック
                            Dim errorString As Object = Nothing
                            ' CheckInputString returns 0 for acceptable text, or otherwise the
                            ' number of the message to show, which is then formatted with the
                            ' field label.
                            Dim error_flag As Int32 = CheckInputString(unitName, interfaceAttribute)
                            If error_flag > 0 Then
                                Throw New System.ApplicationException(String.Format(error1, Me(error_flag, Me(indexMessage)), (i + 1)))
                            End If
                            errorString = Nothing

                        ' Resolves the combined outdoor model name into capacity and unit type on
                        ' the row's outdoor object.
                        Case "combinationmodel"
                            '組み合わせ室外名

                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If
                            outdoor.CombinatedModel = interfaceValue.ToString()

                            ' When the name is not a regular outdoor model, it may instead name a
                            ' capacity entry of the pair-plan indoor model; that entry supplies
                            ' the outdoor capacity number and unit type.
                            Dim outdoorFound As Boolean = SetOutdoorSetting(outdoor)
                            If Not outdoorFound Then
                                'マルチ名をペアプラン内の室外名称として再設定する

                                Dim searchModelName As String = outdoor.CombinatedModel
                                Dim indoorModel As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(ModelTypes.PairPlan)

                                If Not indoorModel Is Nothing Then
                                    For Each indoorCapacity As IndoorCapacity In indoorModel.Capacity
                                        If indoorCapacity.Name = searchModelName Then
                                            outdoor.CapacityNo = indoorCapacity.OutdoorNo
                                            outdoor.UnitType = indoorCapacity.UnitType

                                            outdoorFound = True
                                            Exit For
                                        End If
                                    Next
                                End If

                            End If

                            If Not outdoorFound Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1808, outdoor.CombinatedModel), (i + 1)))
                            End If

                        ' Resolves the indoor model, then checks that it fits the outdoor
                        ' combination chosen in the previous column.
                        Case "modelname"
                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If

                            '機種名チェック
                            indoor.ModelName = interfaceValue.ToString()

                            Dim outdoorNo As Integer = 0
                            ' SetIndoorSetting fills the indoor model data and outputs the outdoor
                            ' capacity number that this indoor model requires.
                            If Not SetIndoorSetting(indoor, outdoorNo) Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1809, indoor.ModelName), (i + 1)))
                            End If

                            If indoor.UnitType = UnitTypes.none OrElse indoor.ModelType = ModelTypes.None Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1832, indoor.ModelName), (i + 1)))
                            End If

                            ' Because generic is always True, each comparison below simply tests
                            ' the flag it is compared with, in the order custom, generic, multi.
                            Dim generic As Boolean = True

                            '容量I/O型室外はカスタムかまたは汎用型室外候補とマッチングしかできない

                            If generic = indoor.IsCustom Then

                                ' A custom indoor needs a custom outdoor with the same capacity
                                ' number.
                                If Not outdoor.IsCustom OrElse outdoorNo <> outdoor.CapacityNo Then
                                    Throw New System.ApplicationException(String.Format(error1, Me(1834, indoor.ModelName), (i + 1)))
                                End If
                            ElseIf generic = indoor.IsGeneric Then

                                ' A generic indoor needs a generic outdoor with the same capacity
                                ' number; a generic pair-plan indoor must also carry the same name
                                ' as the outdoor combination.
                                If Not outdoor.IsGeneric OrElse outdoorNo <> outdoor.CapacityNo Then
                                    Throw New System.ApplicationException(String.Format(error1, Me(1834, indoor.ModelName), (i + 1)))
                                ElseIf indoor.ModelType = ModelTypes.PairPlan Then
                                    If Not outdoor.CombinatedModel = indoor.ModelName Then
                                        Throw New System.ApplicationException(String.Format(error1, Me(1834, indoor.ModelName), (i + 1)))

                                    End If
                                End If
                            ElseIf generic = indoor.IsMulti Then '汎用型室内とマルチ室内のInput装置ユニットタイプをチェックする
                                Dim selectedIndoorCapacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                                ' The indoor capacity's unit-type flags must include every flag of
                                ' the outdoor unit type. Example: outdoor flags 0010 and indoor
                                ' flags 0110 give 0010, which passes; indoor flags 0100 give 0000,
                                ' which fails.
                                If (selectedIndoorCapacity.UnitType And outdoor.UnitType) <> outdoor.UnitType Then
                                    Dim indoorModel As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(indoor.ModelType)
                                    Dim outdoorModel As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(outdoor.UnitType)

                                    Throw New System.ApplicationException(String.Format(error1, Me(241, _
                                                                                          If(Not outdoorModel Is Nothing, outdoorModel.Name, outdoor.UnitType.ToString()), outdoor.ModelName, _
                                                                                          If(Not indoorModel Is Nothing, indoorModel.Name, indoor.ModelType.ToString()), indoor.ModelName), (i + 1)))
                                End If
                            End If

                            ' After the checks pass, the indoor unit takes the outdoor unit type,
                            ' so rows sharing an outdoor agree on it.
                            indoor.UnitType = outdoor.UnitType

                            '建物内蔵I/Oのインターフェイス採番
                            If indoor.ModelType = ModelTypes.PairPlan Then
                                ' The capacity number from offset 7 maps to a digital I/O
                                ' interface and a channel, 12 channels per interface. Example:
                                ' capacity 26 gives (19 \ 12) + 1 = interface 2 and 19 Mod 12 =
                                ' channel index 7.
                                Dim dioInterfaceNo As Integer = (indoor.CapacityNo - 7) \ 12 + 1
                                Dim channelIndex As Integer = (indoor.CapacityNo - 7) Mod 12

                                Dim count As Integer = 0
                                Dim scrDioInterface As RelayInterface = Nothing

                                ' count ends as the one-based position of the matching interface
                                ' in the array; that position, not the interface number, feeds the
                                ' unique-number calculation below.
                                For Each dioInterface As RelayInterface In setting.ControllerSetting.DigitalIOInterface
                                    count += 1
                                    If dioInterface.InterfaceNo = dioInterfaceNo Then
                                        scrDioInterface = dioInterface
                                        Exit For
                                    End If
                                Next

                                If scrDioInterface Is Nothing Then
                                    'スペシャルロジックを設定
                                    '建物内蔵I/O登録指示ペア通信中継器とは登録される時、建物内蔵I/Oも必ず登録します
                                    '対象（ペア通信中継器に登録指示する建物内蔵I/Oキャパは、同時登録される別キャパで検索する）
                                    scrDioInterface = setting.ControllerSetting.DigitalIOInterface(setting.ControllerSetting.DigitalIOCount)
                                    setting.ControllerSetting.DigitalIOCount += 1
                                    count = setting.ControllerSetting.DigitalIOCount
                                    scrDioInterface.InterfaceNo = dioInterfaceNo  'すでに存在している内蔵I/Oインターフェイスと重複にならないため

                                End If

                                Dim iochannel As Channel = scrDioInterface.Channels(channelIndex)

                                ' Each pair-plan channel may be claimed only once, either by
                                ' another pair-plan row or by a door-lock or fire-alarm input.
                                If iochannel.IOFunction <> IOFunctions.Unuse Then
                                    '建物内蔵I/OのIOポイント機能が「未使用」ではない場合はエラーメッセージを表示する
                                    Throw New System.ApplicationException(String.Format(error1, Me(1823), (i + 1)))
                                End If

                                iochannel.IOFunction = IOFunctions.Echo '工事モードチャンネル出力

                                'ペア通信中継器のインターフェイス採番
                                indoor.CapacityNo = setting.GetInterfaceUniqueNo(setting.ControllerSetting.No, count - 1, channelIndex, IFFunctions.ContactInputFunction)
                            End If

                        ' An unparsable interface number becomes -1 so that it fails the range
                        ' checks below instead of throwing.
                        Case "interfaceno"
                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If
                            '文字列より、インタフェース番号をチェック
                            If Int32.TryParse(interfaceValue.ToString(), indoor.InterfaceNo) = False Then
                                indoor.InterfaceNo = -1
                            End If

                            ' The outdoor object shares the indoor's interface, so outdoor lookups
                            ' by server and interface see the same value.
                            outdoor.InterfaceNo = indoor.InterfaceNo

                            'リモコン通信中継器のインターフェイスチェック
                            Select Case indoor.ModelType

                                Case ModelTypes.PairPlan
                                    ' dioIndex is the pair plan's DIO interface number minus 1, as
                                    ' in the modelname column. The required interface number is 65
                                    ' plus dioIndex, so a DIO interface numbered 2 requires 66.
                                    Dim dioIndex As Integer = (indoor.CapacityNo - 7) \ 12
                                    Dim interfaceValue2 As Integer = DioInterfaceNoBase + dioIndex

                                    If indoor.InterfaceNo <> interfaceValue2 Then
                                        Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(273)), (i + 1)))
                                    End If
                                Case Else
                                    ' For all other model types, the number must lie between 1 and
                                    ' the count of TCS-net slots.
                                    If indoor.InterfaceNo < 1 OrElse indoor.InterfaceNo > setting.ControllerSetting.TcsNetInterface.Length() Then
                                        '範囲エラーの場合
                                        Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(273)), (i + 1)))
                                    End If

                                    'TCSNETのユニークチェック
                                    For Each tcsInterface As RelayInterface In setting.ControllerSetting.TcsNetInterface
                                        If tcsInterface.InterfaceNo = indoor.InterfaceNo Then
                                            '既存するIFNo場合、追加する必要がない
                                            Exit For
                                        End If
                                        If tcsInterface.InterfaceNo = 0 Then
                                            tcsInterface.InterfaceNo = indoor.InterfaceNo
                                            setting.ControllerSetting.TcsNetCount += 1
                                            Exit For
                                        End If
                                    Next

                                    '室内機台数チェック
                                    If setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo).Count > MaxLineIndoorTsc Then
                                        '最大室内台数をこえる場合
                                        Throw New System.ApplicationException(String.Format(error1, Me(275, Me(273), MaxLineIndoorTsc), (i + 1)))
                                    End If
                            End Select


                        Case "centraladdress"

                            ' When the scan before the row loop finds no central addresses, this
                            ' column is ignored for every row, blank or not.
                            If bolCentralAddresInput = False Then Continue For 'Noの左の項目、ゲタ行あります

                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If

                            ' Unparsable text becomes -1 and fails the range check; 0 means no
                            ' central address, and 1 to MaxLineIndoorTsc are valid.
                            If Int32.TryParse(interfaceValue.ToString(), indoor.CentralAddress) = False Then
                                indoor.CentralAddress = -1
                            End If

                            If indoor.CentralAddress < 0 OrElse indoor.CentralAddress > MaxLineIndoorTsc Then
                                '範囲エラーの場合
                                Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(1830)), (i + 1)))
                            End If

                            ' A single nonzero central address on the sheet turns on duplicate
                            ' central-address checking in the option settings.
                            If indoor.CentralAddress > 0 Then
                                '工事モードとして、TSCに集中管理番号が重複することに対応
                                setting.OptionSetting.CentralAddresCheck = True
                            End If

                        Case "lineaddress"
                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If

                            If Int32.TryParse(interfaceValue.ToString(), indoor.LineAddress) = False Then
                                indoor.LineAddress = -1
                            End If

                            ' The outdoor object shares the line address; together with server and
                            ' interface it identifies an outdoor unit below.
                            outdoor.LineAddress = indoor.LineAddress

                            Dim min As Integer = 0, max As Integer = 0

                            ' Range selection order matters: a unit that is both multi and custom
                            ' gets the multi range.
                            If indoor.IsMulti Then
                                min = MultiLineAddressMinimum
                                max = MultiLineAddressMaximum
                            ElseIf indoor.IsCustom Then
                                min = CustomLineAddressMinimum
                                max = CustomLineAddressMaximum
                            ElseIf indoor.ModelType = ModelTypes.PairPlan Then
                                min = DioLineAddressMaxMin
                                max = DioLineAddressMaxMin
                            Else
                                If indoor.IsGeneric Then
                                    min = OtherLineAddressMinimum
                                    max = OtherLineAddressMaximum
                                Else
                                    min = LineAddressMinimum
                                    max = LineAddressMaximum
                                End If


                            End If

                            '範囲チェック
                            If indoor.LineAddress < min OrElse indoor.LineAddress > max Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(1811)), (i + 1)))
                            End If

                            ' Custom and generic units stop here, so they never go through the
                            ' uniqueness check or get registered as outdoor units.
                            If indoor.IsCustom Then Continue For

                            'カスタム機種の場合、既存している

                            '汎用型の場合、期間はできない
                            If indoor.IsGeneric Then Continue For

                            'ユニークテック
                            For Each otherOutdoor As OutdoorSetting In setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo)
                                If otherOutdoor.LineAddress = outdoor.LineAddress Then
                                    If otherOutdoor.UnitName <> outdoor.UnitName Then
                                        Throw New System.ApplicationException(String.Format(error1, Me(1812, Me(1807)), (i + 1)))
                                    End If
                                    If otherOutdoor.CombinatedModel <> outdoor.CombinatedModel Then
                                        Throw New System.ApplicationException(String.Format(error1, Me(1812, Me(1813)), (i + 1)))
                                    End If

                                End If
                            Next

                            ' When the outdoor unit already exists, the row uses the registered
                            ' object. Values read earlier into this row's fresh outdoor are
                            ' dropped, but the checks above ensured they match.
                            For Each otherOutdoor As OutdoorSetting In setting.OutdoorSettings

                                If otherOutdoor.Server = outdoor.Server AndAlso otherOutdoor.InterfaceNo = outdoor.InterfaceNo _
                                            AndAlso otherOutdoor.LineAddress = outdoor.LineAddress Then
                                    '既存してる、追加でない
                                    outdoor = otherOutdoor
                                    bLastOutdoorExist = True '前の室外番号、既存している
                                    Exit For
                                End If
                            Next

                            ' A new outdoor number starts from the last used number. When that
                            ' unit exists, the length of its combined model name is added.
                            ' Example: GetNewUnitNo 5 gives number 4; if unit 4 has combined model
                            ' "ABC", number becomes 7 and No becomes 8.
                            If Not bLastOutdoorExist Then
                                '前の室外番号、既存していない
                                Dim number As Integer = setting.OutdoorSettings.GetNewUnitNo() - 1

                                Dim otherOutdoorSetting As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(number)
                                If Not otherOutdoorSetting Is Nothing Then
                                    '既存の場合
                                    '室外機毎に増設していくため、同じ室外機コンポーネントの場合、室外機コンポーネントの長さを加算する
                                    number += otherOutdoorSetting.CombinatedModel.Length
                                End If
                                outdoor.No = number + 1

                                '室外機を追加する
                                setting.OutdoorSettings.Add(outdoor)

                                '台数をチェックする
                                If setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo).Count > MaxLineOutdoorTsc Then
                                    Throw New System.ApplicationException(String.Format(error1, Me(274, Me(273), MaxLineOutdoorTsc), (i + 1)))
                                End If
                            End If
                        Case "modelno"

                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If

                            ' An unparsable value becomes -1, which fails both the pair-plan and
                            ' the range checks below.
                            If Int32.TryParse(interfaceValue.ToString(), indoor.ModelNo) = False Then
                                indoor.ModelNo = -1 'ペアプランだけチェック
                            End If

                            Select Case indoor.ModelType
                                Case ModelTypes.PairPlan

                                    '枠数チェック
                                    Dim modelNo As Integer = (indoor.CapacityNo - 7) Mod 12 - 7

                                    If indoor.ModelNo <> modelNo Then
                                        Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(1831)), (i + 1)))
                                    End If

                                    '台数チェック
                                Case Else
                                    If indoor.ModelNo < 1 OrElse indoor.ModelNo > MaxLineIndoorTsc Then
                                        Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(1831)), (i + 1)))
                                    End If

                                    'データのユニーク性チェック
                                    For Each otherIndoor As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo)
                                        If Not otherIndoor.Equals(indoor) Then
                                            '比較対象はこの行程で入力される行でなければOK
                                            If otherIndoor.LineAddress = indoor.LineAddress AndAlso otherIndoor.ModelNo = indoor.ModelNo Then
                                                Throw New System.ApplicationException(String.Format(error1, Me(235), (i + 1)))
                                            End If
                                        End If
                                    Next

                            End Select


                        Case "floor", "tenant", "area"

                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If
                            'フロア・テナント・エリアの一覧取得
                            Dim name As String = interfaceValue.ToString()

                            Dim zoneNames As ZoneNameCollection = Nothing
                            Dim messageIndex As Integer = 1
                            Dim doesMatchTenant As Boolean = False

                            ' Each column selects its own name list and error label; only tenant
                            ' names also feed the monthly report list.
                            Select Case interfaceName.ToLowerInvariant()
                                Case "floor"
                                    zoneNames = setting.ZoneNameSetting.FloorNames
                                    messageIndex = 256
                                Case "tenant"
                                    zoneNames = setting.ZoneNameSetting.TenantNames
                                    messageIndex = 1816
                                    doesMatchTenant = True
                                Case "area"
                                    zoneNames = setting.ZoneNameSetting.AreaNames
                                    messageIndex = 1817
                            End Select

                            Dim errorString As Object = Nothing

                            Dim error_flag As Int32 = CheckInputString(name, interfaceAttribute)

                            If error_flag > 0 Then
                                ' Message 208 from the input check is replaced by 213 for these
                                ' name columns.
                                If error_flag = 208 Then
                                    error_flag = 213
                                End If

                                Throw New System.ApplicationException(String.Format(error1, Me(error_flag, Me(messageIndex)), _
                                                                                        (i + 1)))
                            End If

                            errorString = Nothing

                            ' The target property name is built from the column name as written in
                            ' the template plus "No", and is set through reflection; a template
                            ' name with no matching property fails here.
                            Dim nameNo As String = String.Format("{0}No", interfaceName) '「フロア№」←「フロア名」

                            Dim zoneNameNo As Boolean = False

                            ' Names match by exact string comparison; an existing name reuses its
                            ' number and skips creating an entry.
                            For Each areaName As ZoneNameEntity In zoneNames
                                If areaName.Name = name Then
                                    '既存している物
                                    ReflectionUtils.SetPropertyValue(nameNo, indoor, areaName.No)
                                    zoneNameNo = True
                                    Exit For
                                End If
                            Next

                            If zoneNameNo Then '既存する場合、次の項目に進む
                                Continue For
                            End If

                            ' New names are numbered Count + 1, so numbers stay consecutive from 1
                            ' as long as entries are only appended.
                            Dim zoneNameEntity As New ZoneNameEntity(zoneNames.Count + 1)
                            zoneNameEntity.Name = name
                            zoneNames.Add(zoneNameEntity)
                            ReflectionUtils.SetPropertyValue(nameNo, indoor, zoneNameEntity.No)

                            ' Each new tenant also gets a monthly-report tenant with the same
                            ' number and name, and the tenant records that number.
                            If doesMatchTenant Then
                                '氏名もない
                                Dim monthlyReportTenant As New ZoneNameEntity(zoneNameEntity.No)
                                monthlyReportTenant.Name = zoneNameEntity.Name
                                setting.ZoneNameSetting.MonthlyReportTenants.Add(monthlyReportTenant)
                                zoneNameEntity.MonthlyReportTenantNo = monthlyReportTenant.No
                            End If
                        Case "builtin"

                            ' A blank built-in cell means the unit does not use that built-in
                            ' input.
                            If interfaceValue Is Nothing Then Continue For

                            Dim builtInMessage As Integer = 1
                            Dim inputType As IOFunctions = IOFunctions.Unuse

                            Select Case selectedValues(1).ToLowerInvariant()

                                Case "doorlock"
                                    inputType = IOFunctions.DoorLock
                                    builtInMessage = 1818

                                Case "firealarm"
                                    inputType = IOFunctions.FireAlarm
                                    builtInMessage = 1819

                            End Select

                            Dim bultInIndex As Integer = 0
                            ' The value picks one of three built-in I/O interfaces; non-numeric or
                            ' out-of-range values fail with the input's label.
                            If Not Int32.TryParse(interfaceValue.ToString(), bultInIndex) OrElse bultInIndex < 1 OrElse bultInIndex > 3 Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1822, Me(builtInMessage)), (i + 1)))
                            End If

                            '建物内蔵I/Oを使用する
                            setting.SystemSetting.ControllerBuiltInIO = Permissions.Use

                            ' Only channel 0 of the chosen built-in interface is used; its
                            ' function is set on first use, and later rows may reuse it only for
                            ' the same input type.
                            Dim buildInInterface As RelayInterface = setting.ControllerBuildInSetting.IOInterface(bultInIndex - 1)

                            Dim iochannel As Channel = buildInInterface.Channels(0)

                            If iochannel.IOFunction = IOFunctions.Unuse Then
                                iochannel.IOFunction = inputType
                            ElseIf iochannel.IOFunction <> inputType Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1840), (i + 1)))
                            End If

                            ' The built-in input's unique number is built from interface position
                            ' 0, with the chosen built-in index as the channel.
                            Dim interfaceUniqueNo As Integer = setting.GetInterfaceUniqueNo(setting.ControllerSetting.No, 0, bultInIndex - 1, IFFunctions.BuiltInContactInput)

                            ' The property name comes from the qualifier as written in the
                            ' template plus "Channel", and is set on the indoor unit through
                            ' reflection.
                            Dim interfaceNameBuiltIn As String = String.Format("{0}Channel", selectedValues(1))

                            ReflectionUtils.SetPropertyValue(interfaceNameBuiltIn, indoor, interfaceUniqueNo)

                        Case "doorlock", "firealarm", "powermeter"

                            'マルチでもない場合、データがない場合、処理しない
                            Dim bOudoorAvailable As Boolean = True
                            ' A qualifier of "outdoor" routes the value to the shared outdoor
                            ' unit; without a qualifier, or with any other qualifier, the value
                            ' goes to the indoor unit.
                            If Not selectedValues Is Nothing AndAlso selectedValues(1).ToLowerInvariant() = "outdoor" Then
                                bOudoorAvailable = False
                            End If

                            ' A blank indoor cell is allowed. A blank outdoor cell is allowed only
                            ' if the outdoor unit has no power meter yet, so every row of a
                            ' metered outdoor must repeat its meter.
                            If interfaceValue Is Nothing Then
                                '必須項目チェック
                                If bOudoorAvailable Then Continue For
                                '室外機で未入力の場合
                                If outdoor.PowerMeterChannel <> 0 Then
                                    Throw New System.ApplicationException(String.Format(error1, Me(1812, Me(1820)), (i + 1)))
                                End If
                                Continue For
                            End If

                            ' An outdoor unit registered by an earlier row without a meter cannot
                            ' gain one from a later row.
                            If Not bOudoorAvailable AndAlso bLastOutdoorExist AndAlso outdoor.PowerMeterChannel = 0 Then
                                '室外機を入力した場合、既存している場合、入力済みかチエックする
                                Throw New System.ApplicationException(String.Format(error1, Me(1812, Me(1820)), (i + 1)))
                            End If

                            Dim infoChannel As String = interfaceValue.ToString()
                            Dim channels As RelayInterface() = Nothing
                            Dim count As Integer = 1
                            Dim inputType As IOFunctions = IOFunctions.Unuse
                            Dim funcionType As IFFunctions = 0
                            Dim interfaceCount As Integer = 0
                            Select Case interfaceName.ToLowerInvariant()
                                Case "doorlock"

                                    channels = setting.ControllerSetting.DigitalIOInterface
                                    inputType = IOFunctions.DoorLock
                                    funcionType = IFFunctions.ContactInputFunction
                                    interfaceCount = channels.Length
                                    count = 1818

                                    ' Each indoor unit may have only one door-lock input.
                                    If indoor.DoorLockChannel <> 0 Then
                                        '既存している場合、エラーメッセージを表示する
                                        Throw New System.ApplicationException(String.Format(error1, Me(1841, Me(count)), (i + 1)))
                                    End If

                                Case "firealarm"
                                    channels = setting.ControllerSetting.DigitalIOInterface
                                    inputType = IOFunctions.FireAlarm
                                    funcionType = IFFunctions.ContactInputFunction
                                    interfaceCount = channels.Length
                                    count = 1819
                                    '中国の場合、「火災報警」項目はない
                                    If setting.CountryType = CountryTypes.China Then
                                        Continue For
                                    End If
                                    If indoor.FireAlarmChannel <> 0 Then
                                        '既存している場合、エラーメッセージを表示する
                                        Throw New System.ApplicationException(String.Format(error1, Me(1841, Me(count)), (i + 1)))
                                    End If


                                Case "powermeter"
                                    ' Japan draws pulse interfaces from the built-in setting,
                                    ' other countries from the controller; the interface-number
                                    ' limit uses the controller's pulse interface count in both
                                    ' cases.
                                    If setting.CountryType = CountryTypes.Japan Then '日本の場合

                                        channels = setting.ControllerBuildInSetting.PulseInterface

                                    Else '台湾・中国の場合

                                        channels = setting.ControllerSetting.PulseInterface

                                    End If

                                    inputType = IOFunctions.Pluse
                                    funcionType = IFFunctions.PluseCount
                                    interfaceCount = setting.ControllerSetting.PulseInterface.Length
                                    count = 1820

                            End Select

                            '番号チエックする
                            If Not CheckInterfaceAddress(infoChannel) Then
                                '判断すべき項目：1.ユニークテック;2.入力チャンネルチェック（小数点を存在していない;3.小数点の前後一の字を含む必要がて、
                                Throw New System.ApplicationException(String.Format(error1, Me(1828, Me(count)), (i + 1)))
                            End If

                            ' After CheckInterfaceAddress accepts the text, it is split into
                            ' interface and channel. Example: "2-3" gives interface number 2 and
                            ' channel number 3, which is array index 2.
                            Dim strInfoChannel As String() = infoChannel.Split("-")
                            Dim interfaceNo As Integer = Convert.ToInt32(strInfoChannel(0))
                            Dim channelNumber As Integer = Convert.ToInt32(strInfoChannel(1))

                            'インタフェース番号をチェック
                            If interfaceNo < 1 OrElse interfaceNo > interfaceCount Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1821, Me(count)), (i + 1)))
                            End If

                            '接点信号:1-8まで、パルス入力：1-2まで
                            If channelNumber < 1 OrElse channelNumber > MaxIoInputChannelTsc Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1822, Me(count)), (i + 1)))
                            End If

                            Dim interfaceObj As RelayInterface = Nothing
                            Dim objChannel As Channel = Nothing

                            Dim tempIndex As Integer = 0
                            '該当インターフェイスをチェック
                            For Each tempInterface As RelayInterface In channels
                                tempIndex += 1
                                If tempInterface.InterfaceNo = interfaceNo Then
                                    interfaceObj = tempInterface
                                    Exit For
                                End If
                            Next

                            If interfaceObj Is Nothing Then
                                '新しいオブジェクトが存在してない（既存してない）場合、最後のインターフェイスを更新する
                                Select Case funcionType
                                    Case IFFunctions.ContactInputFunction
                                        interfaceObj = channels(setting.ControllerSetting.DigitalIOCount)
                                        setting.ControllerSetting.DigitalIOCount += 1
                                        tempIndex = setting.ControllerSetting.DigitalIOCount
                                    Case IFFunctions.PluseCount
                                        interfaceObj = channels(setting.ControllerSetting.PulseCount)
                                        setting.ControllerSetting.PulseCount += 1
                                        tempIndex = setting.ControllerSetting.PulseCount
                                End Select

                                interfaceObj.InterfaceNo = interfaceNo
                            End If

                            '該当ポートを取得する
                            objChannel = interfaceObj.Channels(channelNumber - 1)

                            ' A channel takes the function of its first user; later rows may share
                            ' it only for the same function, otherwise the row is rejected.
                            If objChannel.IOFunction = IOFunctions.Unuse Then
                                objChannel.IOFunction = inputType
                            ElseIf objChannel.IOFunction <> inputType Then
                                Throw New System.ApplicationException(String.Format(error1, Me(1823), (i + 1)))
                            End If

                            ' The unique number combines the controller number, the zero-based
                            ' interface position, the zero-based channel and the function type.
                            Dim interfaceUniqueNo As Integer = setting.GetInterfaceUniqueNo(setting.ControllerSetting.No, tempIndex - 1, channelNumber - 1, funcionType)

                            ' The property name is the column name as written in the template plus
                            ' "Channel", set through reflection.
                            Dim interfaceNameString As String = String.Format("{0}Channel", interfaceName)

                            If bOudoorAvailable Then
                                ReflectionUtils.SetPropertyValue(interfaceNameString, indoor, interfaceUniqueNo)
                            Else '室外機を入力した場合
                                ' A metered outdoor unit keeps its first meter; a different
                                ' channel on a later row sharing it is rejected.
                                If outdoor.PowerMeterChannel <> 0 Then
                                    If outdoor.PowerMeterChannel <> interfaceUniqueNo Then
                                        Throw New System.ApplicationException(String.Format(error1, Me(1812, Me(1820)), (i + 1)))
                                    End If
                                Else
                                    ReflectionUtils.SetPropertyValue(interfaceNameString, outdoor, interfaceUniqueNo)
                                End If
                            End If

                        Case "parentid"

                            'データがない場合、エラー
                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If

                            '文字列より、正常か否定をチエクする
                            If Int32.TryParse(interfaceValue.ToString(), indoor.ParentID) = False Then

                                Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(1824)), (i + 1)))
                            End If

                            If indoor.ModelType = ModelTypes.PairPlan Then

                                If indoor.ParentID <> 0 Then

                                    Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(1824)), (i + 1)))
                                End If
                            End If

                        Case Else
                            'データがない場合、エラー
                            If interfaceValue Is Nothing Then
                                Throw New System.ApplicationException(Me(214, excel.GetValue(columnStart + interfaceIndex, rowStart - 1), (i + 1)))
                            End If

                            ' Any other column writes to the indoor property named like the
                            ' column, after converting the text to the template's declared type.
                            Dim value As Object = ConvertValue(interfaceValue.ToString(), interfaceAttribute.Type) '文字列より、正常か否定をチエクする

                            'プロパティを設定する
                            ReflectionUtils.SetPropertyValue(interfaceName, indoor, value)

                    End Select

                Next

                ' A non-multi indoor unit must carry exactly the same power meter channel as its
                ' outdoor unit, including both being 0.
                If Not indoor.IsMulti Then

                    If indoor.PowerMeterChannel <> outdoor.PowerMeterChannel Then
                        Throw New System.ApplicationException(String.Format(error1, Me(1837), (i + 1)))
                    End If
                End If

            Next

            '相関チェック
            SetProgress(Me(109), True)

            'リストに室内機の情報を追加する
            Dim indoorList As List(Of IndoorSetting) = setting.ZoneSetting.GetIndoorList()

            '室内機と関する判断
            For Each iindoor As IndoorSetting In indoorList

                'IF：ゾーン制御で、親機設定されていない場合、エラー
                'ThenIf：ゾーン制御で、MAX7台の子機
                'ThenIf：子機台数＞（6-既存台数）。エラー
                'カウント：すべての子機台数
                Dim count As Integer = 0
                ' Children start counting at -1 and never increase, because only parents count the
                ' units that point to them. After the inner loop, count is the child total for a
                ' parent and -1 for a child.
                Dim bParentExist As Boolean = iindoor.IsParent '親機存在チェック

                If Not iindoor.IsParent Then
                    count = -1 '台数から開始
                End If

                ' ParentID must lie between 0 and MaxRowTsc.
                If iindoor.ParentID < 0 OrElse iindoor.ParentID > MaxRowTsc Then
                    Throw New System.ApplicationException(String.Format(error1, Me(1805, Me(1824)), rowStart + iindoor.No))
                    '範囲エラーの場合
                End If

                'リレーされた親機と子機を取得
                For Each oindoor As IndoorSetting In indoorList

                    '親機情報を保存する
                    If iindoor Is oindoor Then Continue For

                    Dim flagMessage As Integer

                    ' Two parents on the same server and interface must not share a nonzero
                    ' central address.
                    If iindoor.Server = oindoor.Server AndAlso iindoor.InterfaceNo = oindoor.InterfaceNo _
                        AndAlso iindoor.IsParent AndAlso oindoor.IsParent _
                        AndAlso iindoor.CentralAddress > 0 AndAlso oindoor.CentralAddress > 0 AndAlso iindoor.CentralAddress = oindoor.CentralAddress Then

                        '同じインタフェースに「集中管理アドレス」重複チェック
                        Throw New System.ApplicationException(String.Format(error1, Me(278), rowStart + oindoor.No))
                    End If

                    '共通情報をチェック
                    If iindoor.IsParent AndAlso iindoor.ModelID = oindoor.ParentID Then
                        If Not iindoor.IsMulti Then
                            Throw New System.ApplicationException(String.Format(error1, Me(1838), rowStart + oindoor.No))
                        End If
                        If Not oindoor.IsMulti Then
                            Throw New System.ApplicationException(String.Format(error1, Me(1839), rowStart + oindoor.No))
                        End If
                        count += 1
                        If iindoor.CentralAddress <> oindoor.CentralAddress Then
                            '同じマルチの集中管理アドレスについて重複チェック
                            Throw New System.ApplicationException(String.Format(error1, Me(1825, Me(1830)), _
                                                                                    rowStart + oindoor.No))
                        End If

                        ' The first differing field, in the order floor, tenant, area, door lock,
                        ' fire alarm, power meter, decides the reported label.
                        Select Case True
                            Case iindoor.FloorNo <> oindoor.FloorNo

                                flagMessage = 256

                            Case iindoor.TenantNo <> oindoor.TenantNo

                                flagMessage = 1816

                            Case iindoor.AreaNo <> oindoor.AreaNo

                                flagMessage = 1817

                            Case iindoor.DoorLockChannel <> oindoor.DoorLockChannel
                                flagMessage = 1818

                            Case iindoor.FireAlarmChannel <> oindoor.FireAlarmChannel
                                flagMessage = 1819
                                '電力メータI/OポイントはOnの時、共通情報をチェックする
                            Case iindoor.PowerMeterChannel <> oindoor.PowerMeterChannel
                                flagMessage = 1820

                            Case Else
                                flagMessage = 0
                        End Select

                        If flagMessage > 0 Then
                            Throw New System.ApplicationException(String.Format(error1, Me(1825, Me(flagMessage)), rowStart + oindoor.No))
                        End If

                    End If

                    ' A non-parent unit that another unit names as its parent is rejected, so
                    ' parent links always point at parents.
                    If Not iindoor.IsParent AndAlso iindoor.ModelID = oindoor.ParentID Then
                        Throw New System.ApplicationException(String.Format(error1, Me(1835), rowStart + oindoor.No))
                    End If

                    ' A child counts as linked once any unit's ModelID equals its ParentID; the
                    ' check above ensures such a unit is a parent.
                    If Not iindoor.IsParent AndAlso iindoor.ParentID = oindoor.ModelID Then
                        '子機が存在している場合、親機存在チェック
                        '上記ことにより、リレーの子機は必ず親機が存在する
                        bParentExist = True
                    End If
                Next

                If Not bParentExist Then
                    Throw New System.ApplicationException(String.Format(error1, Me(1829, iindoor.ParentID), rowStart + iindoor.No))
                End If

                ' As traced from count: ControlJunction needs a parent with no children,
                ' ZoneControl needs a parent with 1 to 7 children, and FloorGroup needs a
                ' non-parent unit.
                Select Case iindoor.GroupType

                    Case IndoorGroupTypes.ControlJunction
                        '集中接続の場合、子機台数を０にする
                        If count <> 0 Then
                            Throw New System.ApplicationException(String.Format(error1, Me(1826), rowStart + iindoor.No))
                        End If

                    Case IndoorGroupTypes.ZoneControl
                        'ゾーン制御の場合、子機台数1-7にする
                        If count < 1 Then
                            Throw New System.ApplicationException(String.Format(error1, Me(1826), rowStart + iindoor.No))
                        End If

                        If count > 7 Then
                            Throw New System.ApplicationException(String.Format(error1, Me(246), rowStart + iindoor.No))
                        End If

                    Case IndoorGroupTypes.FloorGroup
                        '「フロア統合で、最大台数をこえる場合「親機＋子機が64台以下かをチェックする
                        If count > -1 Then
                            Throw New System.ApplicationException(String.Format(error1, Me(1826), rowStart + iindoor.No))

                        End If
                End Select

                'I/Oユニットと親機ユニット紐付関連チェック（ペアプランの場合のみ）
                If iindoor.ModelType = ModelTypes.PairPlan Then

                    ' Splits CapacityNo after the offset of 7 into an interface index and a
                    ' channel index, then requires the channels 8 and 4 below it to be unused.
                    ' Example: index 10 checks channels 2 and 6.
                    Dim DioInterfaceIndex As Integer = (iindoor.CapacityNo - 7) \ 12
                    Dim DioChannelIndex As Integer = (iindoor.CapacityNo - 7) Mod 12

                    If setting.ControllerSetting.DigitalIOInterface(DioInterfaceIndex).Channels(DioChannelIndex - MaxIoInputChannelTsc).IOFunction <> IOFunctions.Unuse Then
                        Throw New System.ApplicationException(String.Format(error1, Me(1823), rowStart + iindoor.No))
                    End If
                    If setting.ControllerSetting.DigitalIOInterface(DioInterfaceIndex).Channels(DioChannelIndex - (MaxIoInputChannelTsc \ 2)).IOFunction <> IOFunctions.Unuse Then
                        Throw New System.ApplicationException(String.Format(error1, Me(1823), rowStart + iindoor.No))
                    End If
                End If

            Next

            'ヌルちぇっくする
            For Each oodoor As OutdoorSetting In setting.OutdoorSettings

                ' Each registered outdoor unit must serve at least one parent indoor unit.
                Dim indoorCollect As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(oodoor, False)
                Dim empty As Boolean = True

                For Each indoor As IndoorSetting In indoorCollect
                    If indoor.IsParent Then
                        empty = False
                        Exit For
                    End If
                Next

                If empty Then
                    '空室がある場合はエラー
                    Throw New System.ApplicationException(String.Format(error1, Me(244), rowStart + indoorCollect(0).No))
                End If
            Next

            '2.0表示器用フロア名・テナント名・エリア名数をチェックする
            If setting.ZoneNameSetting.FloorNames.Count > MaxRowTsc Then
                Throw New System.ApplicationException(Me(1827, Me(256)))
            End If

            If setting.ZoneNameSetting.TenantNames.Count > MaxRowTsc Then
                Throw New System.ApplicationException(Me(1827, Me(1816)))
            End If

            If setting.ZoneNameSetting.AreaNames.Count > MaxRowTsc Then
                Throw New System.ApplicationException(Me(1827, Me(1817)))
            End If

            ' Because names are numbered from 1 without gaps, each list's count is also its
            ' highest assigned number.
            setting.OptionSetting.LastFloorNameNo = setting.ZoneNameSetting.FloorNames.Count
            setting.OptionSetting.LastTenantNameNo = setting.ZoneNameSetting.TenantNames.Count
            setting.OptionSetting.LastAreaNameNo = setting.ZoneNameSetting.AreaNames.Count

        End Sub

#End Region

#Region "Public Methods"
        Public Overrides Function GetMaxProcess() As Integer
            ' The body adds one progress step per scanned row, as in GetCheckBody, to the steps
            ' counted by the base class.
            Return MaxRowTsc + MyBase.GetMaxProcess()
        End Function
#End Region
    End Class

End Namespace
