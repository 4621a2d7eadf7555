' Imports a Wi-Fi control workbook into a new Settings object. ImportTemplate loads the sheet
' through ExcelController, checks the sheet and its header, and then has GetCheckBody read up to
' MaxRow body rows. Each cell goes to a SetColumn helper chosen by that column's template item.
' All helpers in a row share one OutdoorSetting and one IndoorSetting, which the "no" column
' creates, so the template's column order matters. After every row is read, GetCheckBody
' cross-checks parent/child groups, outdoor units and floor-name counts, and ImportTemplate stores
' the Settings only when all of it passes.
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Controller
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.SFC.Manager.Resources
Imports PSC.Framework.Common
Imports PSC.Framework.Util
Imports Midarel.SFC.Utility
Imports Midarel.Entity


Namespace Manager
    ''' <summary>
    ''' Relies on the base class for progress reporting, message text through the default Me(n)
    ''' property, CheckInputString, SetOutdoorSetting, SetIndoorSetting and the template collection;
    ''' this class adds body parsing and validation for its sheet format.
    ''' </summary>
    Public Class WifiControlExcelManager
        Inherits AbstractExcelManager
#Region "定数"
        ''' <summary> EXCELの最大行数 </summary>
        Private Const MaxRow As Integer = 32
        ''' <summary> 室外機の管理戸数の上限 </summary>
        Private Const MaxLineOutdoor As Integer = 24
        ''' <summary> Wifi管理対象のモデル台数の上限 </summary>
        Private Const MaxIndoorModelNo As Integer = 64

        ''' <summary> 標準の最小ライン番号 </summary>
        Private Const LineAddressMinimum As Integer = 0

        ''' <summary> 標準の最大ライン番号 </summary>
        Private Const LineAddressMaximum As Integer = 32

        ''' <summary> マルチの最小ライン番号 </summary>
        Private Const MultiLineAddressMinimum As Integer = 1
        ''' <summary> マルチの最大ライン番号 </summary>
        Private Const MultiLineAddressMaximum As Integer = 28

        ''' <summary> カスタム品の最小ライン番号 </summary>
        Private Const CustomLineAddressMinimum As Integer = 1
        ''' <summary> カスタム品の最大ライン番号 </summary>
        Private Const CustomLineAddressMaximum As Integer = 30

        ''' <summary> ジェネリック品の最小ライン番号 </summary>
        Private Const OtherLineAddressMinimum As Integer = 31
        ''' <summary> ジェネリック品の最大ライン番号 </summary>
        Private Const OtherLineAddressMaximum As Integer = 31

        ''' <summary>階層(上層階・中層階・低層階・地下)のゾーン名の最大数 </summary>
        Private Const FloorMaxNames As Integer = 8
#End Region
#Region "コンストラクタ"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="messageManager">MessageManagerオブジェクト</param>
        Public Sub New(ByVal messageManager As MessageManager, ByVal systemDefault As SystemModelDefault, ByVal paramater As Parameter)
            MyBase.New(messageManager, systemDefault, paramater)
        End Sub
#End Region
#Region "インポート処理"
        ''' <summary>
        ''' 入力テンプレートのインポート
        ''' </summary>
        ''' <param name="openPath">インポート入力テンプレートファイル</param>
        ''' <remarks></remarks>
        Public Overrides Sub ImportTemplate(ByVal openPath As String)
            ' The whole import runs inside one Try, so every failure, including exceptions from
            ' the helpers that are not ApplicationException, ends as a Failed state change instead
            ' of reaching the caller.
            Try
                SetProgress(Me(106))
                '設定内容初期化
                Dim retSetting As New Settings(Me.SystemDefault.SystemType)
                retSetting.ServerType = Me.SystemDefault.ServerType
                retSetting.CountryType = Me.SystemDefault.CountryType
                retSetting.SystemModelNo = Me.SystemDefault.ModelNo
                SettingUtility.InitializeSystemSetting(retSetting)
                Using xls As New Controller.ExcelController()
                    Try
                        xls.Load(openPath)
                    Catch ex As IO.IOException
                        ' A file-access failure becomes an ApplicationException so that only its
                        ' message is reported through the Failed state below.
                        Throw New ApplicationException(ex.Message)
                    End Try
                    ' The sheet layout is checked before any data is read; an exception here skips
                    ' header and body parsing.
                    Me.CheckSheetSetting(xls)

                    SetProgress()

                    SettingUtility.InitializeServerSetting(retSetting)

                    ' Every row is later put on interface 1 of server 0, matching this first interface entry.
                    retSetting.ServerSettings(0).TcsNetInterface(0).InterfaceNo = 1
                    ' The template picked by SheetFormatName supplies the header layout, the
                    ' body's start cell and the per-column item names that GetCheckBody uses.
                    Dim template As TemplateEntity = Me.TemplateCollection.GetTemplate(Me.SheetFormatName)
                    'ヘッダ部取得
                    Me.GetCheckHeader(xls, retSetting, template)
                    'フロア部の取得
                    Me.GetCheckBody(xls, retSetting, template)
                End Using
                'インポートしたSettingsオブジェクトの格納
                Me._settings = retSetting
                ' Completed is raised only after header and body both passed and the Settings were
                ' stored.
                Me.OnProcessStateChange(ProcessState.Completed)
            Catch apliEx As ApplicationException
                ' An ApplicationException already carries a finished message, including the row
                ' text added in GetCheckBody, so only its message is passed on; any other
                ' exception is passed whole.
                Me.OnProcessStateChange(ProcessState.Failed, apliEx.Message)
            Catch ex As Exception
                Me.OnProcessStateChange(ProcessState.Failed, ex)
            End Try
        End Sub
        ''' <summary>
        ''' システム構成
        ''' </summary>
        ''' <param name="excel"></param>
        ''' <param name="setting"></param>
        ''' <param name="template"></param>
        ''' <remarks></remarks>
        Private Sub GetCheckBody(ByVal excel As ExcelController, ByVal setting As Settings, ByVal template As TemplateEntity)
            ' The Body entry gives the first data row and column as SubValue(0) and SubValue(1);
            ' its Value is a comma-separated list of item names whose count sets how many columns
            ' each row spans.
            Dim tmpl As FormatEntity = template.GetTemplate(FormatAreas.Body)
            Dim startRow As Integer = Convert.ToInt32(tmpl.SubValue(0))
            Dim startCol As Integer = Convert.ToInt32(tmpl.SubValue(1))
            Dim value As String = tmpl.Value
            Dim itemNames() As String = value.Split(","c)
            ' Holds the first blank row found; zero means no blank row has been seen yet.
            Dim headerCount As Integer = 0
            Try
                ' Reads a fixed window of MaxRow rows from startRow; for example, startRow 5 reads
                ' row indexes 5 through 36, whether or not they hold data.
                For row As Integer = startRow To startRow + MaxRow - 1
                    Me.SetProgress(Me(108, row - startRow + 1), True)
                    Dim hasValue As Boolean = False                 ' ヘッダーに値があれば含める
                    ' The blank test skips the first column at startCol, so a row whose only value
                    ' is in that column still counts as blank.
                    For col As Integer = startCol + 1 To itemNames.Length + startCol - 1
                        Dim cellValue As Object = excel.GetValue(col, row)
                        If cellValue IsNot Nothing AndAlso Not String.IsNullOrEmpty(cellValue.ToString) Then
                            'データ範囲の値が存在する場合
                            hasValue = True
                            Exit For
                        End If
                    Next
                    ' Blank rows are allowed only after all data rows: the first blank is
                    ' remembered, and any later row with data throws message 1842 naming
                    ' headerCount + 1. Example: startRow 5, data in 5 to 7, rows 8 and 9 blank,
                    ' row 10 filled gives an error naming 9.
                    If Not hasValue Then
                        'データ範囲想定外の値が入っているか
                        If headerCount = 0 Then
                            headerCount = row
                        End If
                    Else
                        'データ範囲想定外の値が入っている場合エラー
                        If headerCount > 0 Then
                            Throw New ApplicationException(Me(1842, headerCount + 1))
                        End If
                        ' Both start as Nothing in each row and are created by the "no" case, so
                        ' the "no" column must come before every other handled column; the
                        ' lineaddress case can swap outdoor for a unit registered by an earlier
                        ' row.
                        Dim outdoor As OutdoorSetting = Nothing
                        Dim indoor As IndoorSetting = Nothing
                        ' Every listed column is read, and a column without a Columns template
                        ' entry is skipped only after its null check.
                        For colIndex As Integer = 0 To itemNames.Length - 1
                            Dim cellValue As Object = excel.GetValue(startCol + colIndex, row)
                            'タイトルの取得
                            If cellValue Is Nothing Then
                                ' Only a missing cell (Nothing) is rejected. The error names the
                                ' column's label and the 1-based row.
                                Throw New ApplicationException(Me(214, excel.GetValue(startCol + colIndex, startRow - 1), row + 1))
                            End If
                            ' Columns entries are looked up by the column's zero-based position,
                            ' as a string.
                            Dim columnFormat As FormatEntity = template.GetTemplate(FormatAreas.Columns, colIndex.ToString)
                            If columnFormat Is Nothing Then
                                Continue For
                            End If
                            Dim tmplItem As String = columnFormat.Value
                            Dim tmplArray() As String = Nothing
                            ' An item such as "unitname,outdoor" is split so that the first part
                            ' picks the handler and the whole array reaches it; a value without a
                            ' comma leaves tmplArray Nothing, and a comma at position 0 is not
                            ' treated as a separator.
                            If tmplItem.IndexOf(",") > 0 Then
                                '要素3個の場合
                                tmplArray = tmplItem.Split(","c)
                                tmplItem = tmplArray(0)
                            End If

                            ' Matching is case-insensitive, but tmplItem keeps its original case
                            ' when it is passed on as a property name to SetColumnZoneName and
                            ' SetColumnCommon.
                            Select Case tmplItem.ToLowerInvariant
                                Case "no"
                                    outdoor = New OutdoorSetting()
                                    indoor = New IndoorSetting()
                                    indoor.InterfaceNo = 1
                                    outdoor.InterfaceNo = 1
                                    ' No counts the rows from 1, so the messages' startRow + No is the unit's sheet row.
                                    indoor.No = row - startRow + 1
                                    ' Validates the management number and registers the indoor
                                    ' unit at once, so duplicate checks later in the same row and
                                    ' in later rows already see it.
                                    SetColumnSettingNo(setting, row, outdoor, indoor, cellValue)
                                    Exit Select
                                Case "unitname"
                                    ' The unitname column needs a second item part, outdoor or
                                    ' indoor, to choose which unit gets the name.
                                    SetColumnOutdoorUnitName(row, outdoor, indoor, cellValue, columnFormat, tmplArray)
                                    Exit Select
                                Case "combinationmodel"
                                    ' Fills the outdoor details that SetColumnIndoorModelName
                                    ' compares against, so combinationmodel has to come before
                                    ' modelname.
                                    SetColumnOutdoorCombinatedModel(row, outdoor, cellValue)
                                    Exit Select
                                Case "modelname"
                                    SetColumnIndoorModelName(row, indoor, outdoor, cellValue)
                                    Exit Select
                                Case "lineaddress"
                                    ' After the address is validated, non-custom, non-generic rows
                                    ' with the same server, interface and line address share one
                                    ' OutdoorSetting. The existing unit replaces this row's own,
                                    ' which is dropped; otherwise this row's unit is registered
                                    ' with a new ledger number. Custom and generic rows never
                                    ' register an outdoor unit here.
                                    SetColumnLineAddress(setting, row, outdoor, indoor, cellValue)
                                    If indoor.IsCustom = False Then
                                        If Not indoor.IsGeneric Then
                                            Dim sameOutdoor As OutdoorSetting = Me.GetSameOutdoorSetting(setting, outdoor)
                                            If sameOutdoor IsNot Nothing Then
                                                outdoor = sameOutdoor
                                            Else
                                                Me.AddNewOutdoorSetting(setting, row, outdoor)
                                            End If
                                        End If
                                    End If
                                    Exit Select
                                Case "modelno"
                                    ' The model number is checked against the line address, so
                                    ' modelno must follow lineaddress.
                                    SetColumnIndoorModelNo(setting, row, indoor, cellValue)
                                    Exit Select
                                Case "floor", "tenant", "area"
                                    ' Floor, tenant and area text is turned into numbers in the
                                    ' shared zone-name lists.
                                    SetColumnZoneName(setting, row, indoor, cellValue, columnFormat, tmplItem)
                                    Exit Select
                                Case "parentid"
                                    SetColumnParentID(row, indoor, cellValue)
                                    Exit Select
                                Case Else
                                    ' Any other item name is written by reflection to the
                                    ' IndoorSetting property of that name, after conversion to the
                                    ' column's type.
                                    SetColumnCommon(indoor, cellValue, columnFormat, tmplItem)
                            End Select
                        Next

                        ' Checked once all columns are read: a non-multi unit must carry the same
                        ' power-meter channel as its outdoor unit, which after line-address
                        ' sharing may be a unit set up by an earlier row.
                        If Not indoor.IsMulti _
                            AndAlso indoor.PowerMeterChannel <> outdoor.PowerMeterChannel Then
                            ' 単位系統違い
                            Throw New ImportExcelException(row + 1, Me(1837))

                        End If
                    End If
                Next
                Me.SetProgress(Me(109), True)
                ' Second pass over every imported unit; it runs only after all rows are read
                ' because ParentID can point to a row above or below.
                Dim indoorModels As List(Of IndoorSetting) = setting.ZoneSetting.GetIndoorList
                For Each indoor As IndoorSetting In indoorModels
                    ' linked counts a parent's children starting at 0, while a non-parent starts
                    ' at -1 and keeps it, which the GroupType check below relies on; isParentFound
                    ' starts true for parents because only children need a parent row.
                    Dim linked As Integer = 0
                    Dim isParentFound As Boolean = indoor.IsParent
                    If Not indoor.IsParent Then
                        linked = -1
                    End If
                    '管理親機番号が有効な範囲内かチェック
                    '「0」なら親機、「0以外」は存在チェック
                    If indoor.ParentID < 0 OrElse indoor.ParentID > MaxRow Then
                        Throw New ImportExcelException(startRow + indoor.No, Me(1805), Me(1824))
                    End If

                    ' Each unit is compared with every other unit, so this pass grows with the
                    ' square of the row count, at most 32 rows.
                    For Each compareIndoor As IndoorSetting In indoorModels
                        If indoor Is compareIndoor Then
                            Continue For
                        End If
                        '系統、インターフェース、親機設定確認
                        If indoor.Server = compareIndoor.Server _
                            AndAlso indoor.InterfaceNo = compareIndoor.InterfaceNo _
                            AndAlso indoor.IsParent AndAlso compareIndoor.IsParent _
                            AndAlso indoor.CentralAddress > 0 AndAlso compareIndoor.CentralAddress > 0 _
                            AndAlso indoor.CentralAddress = compareIndoor.CentralAddress Then
                            ' 集中アドレス重複エラー
                            Throw New ImportExcelException(startRow + compareIndoor.No, Me(278))

                        End If

                        ' For a parent, each unit whose ParentID equals its ModelID is a child.
                        ' Both must be multi, the child count grows, and the child must match the
                        ' parent's central address and every zone number and channel.
                        If indoor.IsParent AndAlso indoor.ModelID = compareIndoor.ParentID Then
                            '計算対象の室内機が親機であり、比較対象がこの親機に含まれていれば
                            '管理親機の基本情報を確認
                            If Not indoor.IsMulti Then
                                Throw New ImportExcelException(startRow + compareIndoor.No, Me(1838))
                            End If

                            If Not compareIndoor.IsMulti Then
                                Throw New ImportExcelException(startRow + compareIndoor.No, Me(1839))
                            End If

                            linked += 1
                            If indoor.CentralAddress <> compareIndoor.CentralAddress Then
                                Throw New ImportExcelException(startRow + compareIndoor.No, Me(1825), Me(1830))
                            End If

                            Dim ret As Integer = 0
                            ' Select Case True takes the first true case, so only one difference
                            ' is reported, tested in the order floor, tenant, area, door lock,
                            ' fire alarm, power meter.
                            Select Case True
                                Case indoor.FloorNo <> compareIndoor.FloorNo : ret = 1815
                                Case indoor.TenantNo <> compareIndoor.TenantNo : ret = 1816
                                Case indoor.AreaNo <> compareIndoor.AreaNo : ret = 1817
                                Case indoor.DoorLockChannel <> compareIndoor.DoorLockChannel : ret = 1818
                                Case indoor.FireAlarmChannel <> compareIndoor.FireAlarmChannel : ret = 1819
                                Case indoor.PowerMeterChannel <> compareIndoor.PowerMeterChannel : ret = 1820
                                Case Else : ret = 0
                            End Select
                            If ret > 0 Then
                                Throw New ImportExcelException(startRow + compareIndoor.No, Me(1825), Me(ret))
                            End If
                        End If
                        '比較した結果、この室内機が子機である場合
                        If Not indoor.IsParent AndAlso indoor.ModelID = compareIndoor.ParentID Then
                            Throw New ImportExcelException(startRow + compareIndoor.No, Me(1835))
                        End If
                        ' A child's parent counts as found when any other unit's ModelID equals
                        ' its ParentID.
                        If Not indoor.IsParent AndAlso indoor.ParentID = compareIndoor.ModelID Then
                            isParentFound = True
                        End If
                    Next

                    ' Throws with the missing parent number when no row matched.
                    If Not isParentFound Then
                        Throw New ImportExcelException(startRow + indoor.No, Me(1829, indoor.ParentID))
                    End If

                    ' GroupType 0 needs a parent with no children (a child's -1 also fails), 1
                    ' needs a parent with 1 to 7 children, and 2 needs a non-parent, since a
                    ' parent's linked is 0 or more. Example: a parent with 8 children under
                    ' GroupType 1 gives message 246. Other GroupType values are not checked.
                    Select Case indoor.GroupType
                        Case 0  ' なし
                            If linked <> 0 Then
                                Throw New ImportExcelException(startRow + indoor.No, Me(1826))
                            End If
                        Case 1   ' 管理
                            If linked < 1 Then
                                Throw New ImportExcelException(startRow + indoor.No, Me(1826))
                            ElseIf linked > 7 Then
                                Throw New ImportExcelException(startRow + indoor.No, Me(246))
                            End If
                        Case 2
                            If linked > -1 Then
                                Throw New ImportExcelException(startRow + indoor.No, Me(1826))
                            End If
                    End Select
                Next
                ' Every outdoor unit needs at least one connected indoor unit that is a parent;
                ' the error points at the row of its first connected unit.
                For Each outdoor As OutdoorSetting In setting.OutdoorSettings
                    ' 関連する室内機情報をすべて抽出
                    Dim indoors As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(outdoor, False)
                    Dim isManaged As Boolean = True
                    ' 管理外の室内機すべてかを確認
                    For Each indoor As IndoorSetting In indoors
                        If indoor.IsParent Then
                            isManaged = False
                        End If
                    Next
                    If isManaged Then
                        'すべての室内機が管理外の場合
                        Throw New ImportExcelException(startRow + indoors(0).No, Me(244))
                    End If
                Next

                ' Floor names are counted after all rows, so the limit applies to distinct names
                ' rather than rows: eight different names pass and a ninth throws.
                If setting.ZoneNameSetting.FloorNames.Count > FloorMaxNames Then
                    Throw New ApplicationException(Me(1827, Me(1815)))
                End If

                ' The last floor number equals the count because SetColumnZoneName numbers names
                ' from 1 in order of first appearance.
                setting.OptionSetting.LastFloorNameNo = setting.ZoneNameSetting.FloorNames.Count

            Catch ex As ImportExcelException
                ' An ImportExcelException from any step or helper is wrapped, with its message and
                ' target row, into the ApplicationException that ImportTemplate reports; other
                ' exceptions pass through unchanged.
                Throw New ApplicationException(Me(1833, ex.ImportErrotMessage, ex.TargetRow), ex)
            End Try

        End Sub
        ''' <summary>
        ''' 管理番号の設定
        ''' </summary>
        ''' <param name="setting"></param>
        ''' <param name="row"></param>
        ''' <param name="outdoor"></param>
        ''' <param name="indoor"></param>
        ''' <param name="cellValue"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnSettingNo(ByVal setting As Settings, ByVal row As Integer, ByVal outdoor As OutdoorSetting, ByVal indoor As IndoorSetting, ByVal cellValue As Object)
            ' Unlike the columns read with TryParse, a non-numeric value here raises a conversion
            ' exception rather than an ImportExcelException, so it reaches ImportTemplate's
            ' general catch without a row number.
            Dim index As Integer = Convert.ToInt32(cellValue)
            ' The number must be 1 to MaxRow and unused by any unit already added, so it can act
            ' as the unique ModelID that ParentID values refer to.
            If index < 1 OrElse index > MaxRow OrElse setting.ZoneSetting.GetIndoorSetting(index) IsNot Nothing Then
                Throw New ImportExcelException(row + 1, Me(1805), Me(1806))
            End If
            ' ModelNo starts as the management number and is replaced if a modelno column follows.
            indoor.ModelNo = index                                      '室内機管理番号
            indoor.ModelID = index                                     '室内機管理番号
            ' Demand, subtotal level and tally classification are copied from the zone-wide
            ' settings onto each unit.
            indoor.DemandNo = setting.ZoneSetting.DemandNo              'デマンド有無
            indoor.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel
            indoor.TallyClassification = setting.ZoneSetting.TallyClassification
            ' Every unit goes to server 0, in line with the single interface prepared in
            ' ImportTemplate.
            indoor.Server = 0
            outdoor.Server = indoor.Server
            ' IndoorUnitCount is refreshed after each add, so it always equals the number of rows
            ' read so far.
            setting.ZoneSetting.Add(indoor)
            setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList.Count
        End Sub
        ''' <summary>
        ''' Wifi設定の室外機名の設定
        ''' </summary>
        ''' <param name="row"></param>
        ''' <param name="outdoor"></param>
        ''' <param name="indoor"></param>
        ''' <param name="cellValue"></param>
        ''' <param name="value"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnOutdoorUnitName(ByVal row As Integer, ByVal outdoor As OutdoorSetting, ByVal indoor As IndoorSetting, ByVal cellValue As Object, ByVal format As FormatEntity, ByVal value() As String)
            ' value is the split item array, so the column format must carry a second part, whose
            ' lower-case text picks the target unit and the label used in errors.
            Dim unitName As String = cellValue.ToString
            Dim [with] As Integer = 0
            ' With any other second part, neither unit gets the name and [with] stays 0.
            Select Case value(1).ToLowerInvariant
                Case "outdoor"
                    [with] = 1807
                    outdoor.UnitName = unitName
                Case "indoor"
                    [with] = 1814
                    indoor.UnitName = unitName
            End Select
            Dim errLog As Object = Nothing
            ' The name is stored before it is checked; a positive result from CheckInputString is
            ' the message number used in the error.
            Dim errNo As Integer = Me.CheckInputString(unitName, format)
            If errNo > 0 Then
                Throw New ImportExcelException(row + 1, Me(errNo), Me([with]))
            End If
            errLog = Nothing

        End Sub
        ''' <summary>
        ''' 組み合わせモデル設定
        ''' </summary>
        ''' <param name="row"></param>
        ''' <param name="outdoor"></param>
        ''' <param name="cellValue"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnOutdoorCombinatedModel(ByVal row As Integer, ByVal outdoor As OutdoorSetting, ByVal cellValue As Object)
            ' The text is stored first so that SetOutdoorSetting can fill the outdoor unit from
            ' it; a False result rejects the row, quoting that text.
            outdoor.CombinatedModel = cellValue.ToString
            If Me.SetOutdoorSetting(outdoor) = False Then
                Throw New ImportExcelException(row + 1, Me(1808), outdoor.CombinatedModel)
            End If
        End Sub
        ''' <summary>
        ''' Wifi設定の室内機機種名の設定
        ''' </summary>
        ''' <param name="row"></param>
        ''' <param name="indoor"></param>
        ''' <param name="outdoor"></param>
        ''' <param name="cellValue"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnIndoorModelName(ByVal row As Integer, ByVal indoor As IndoorSetting, ByVal outdoor As OutdoorSetting, ByVal cellValue As Object)
            ' SetIndoorSetting fills the unit's type details from the model name and returns its
            ' capacity number through capacityNo.
            indoor.ModelName = cellValue.ToString
            ' 能力Noを取得するための変数
            Dim capacityNo As Integer = 0
            If Me.SetIndoorSetting(indoor, capacityNo) = False Then
                Throw New ImportExcelException(row + 1, Me(1809, indoor.ModelName))
            End If
            ' A name that resolves but still leaves UnitType or ModelType unset is rejected
            ' separately.
            If indoor.UnitType = UnitTypes.none OrElse indoor.ModelType = ModelTypes.None Then
                Throw New ImportExcelException(row + 1, Me(1832, indoor.ModelName))
            End If
            ' The cases are tried in the order custom, generic, multi; a unit with none of these
            ' flags skips the pairing check.
            Select Case True
                Case indoor.IsCustom
                    '室内機がカスタム品、能力NOが、室外機のカスタム品｜NOの場合
                    If Not outdoor.IsCustom OrElse capacityNo <> outdoor.CapacityNo Then
                        Throw New ImportExcelException(row + 1, Me(1834, indoor.ModelName))
                    End If
                Case indoor.IsGeneric
                    '室内機がジェネリック品、能力NOが、室外機のジェネリック品｜NOの場合
                    If Not outdoor.IsGeneric OrElse capacityNo <> outdoor.CapacityNo Then
                        Throw New ImportExcelException(row + 1, Me(1834, indoor.ModelName))
                    End If
                Case indoor.IsMulti
                    '室内機が上記以外の場合
                    Dim capacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(Convert.ToInt32(indoor.ModelType), indoor.CapacityNo)
                    ' UnitType values are combined as bit sets, and the indoor capacity must
                    ' include every bit of the outdoor type: capacity 0110 with outdoor 0010
                    ' passes, while outdoor 1000 gives 0000 and fails.
                    If (capacity.UnitType And outdoor.UnitType) <> outdoor.UnitType Then
                        Dim indoorModelInfo As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(Convert.ToInt32(indoor.ModelType))
                        Dim outdoorModelInfo As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(Convert.ToInt32(outdoor.UnitType))

                        ' The message shows the equipment model names when they exist and falls
                        ' back to the enum text otherwise.
                        Throw New ImportExcelException(row + 1, Me(241), If(outdoorModelInfo Is Nothing, outdoor.UnitType.ToString, outdoorModelInfo.Name), outdoor.ModelName, If(indoorModelInfo Is Nothing, indoor.ModelType.ToString, indoorModelInfo.Name), indoor.ModelName)
                    End If
            End Select
            ' Whatever type was resolved, the indoor unit ends up with the outdoor unit's
            ' UnitType.
            indoor.UnitType = outdoor.UnitType
        End Sub
        ''' <summary>
        ''' ライン番号の設定処理
        ''' </summary>
        ''' <param name="row"></param>
        ''' <param name="outdoor">室外機設定</param>
        ''' <param name="indoor">室内機設定</param>
        ''' <param name="cellValue">設定セルの値</param>
        ''' <remarks></remarks>
        Private Sub SetColumnLineAddress(ByVal setting As Settings, ByVal row As Integer, ByVal outdoor As OutdoorSetting, ByVal indoor As IndoorSetting, ByVal cellValue As Object)
            Dim value As String = cellValue.ToString
            ' An unparsable value becomes -1, which is below every minimum, so it always fails the
            ' range check.
            If Not Int32.TryParse(value, indoor.LineAddress) Then
                indoor.LineAddress = -1
            End If
            ' The outdoor unit takes the same address, which GetCheckBody then uses to find a
            ' shared unit.
            outdoor.LineAddress = indoor.LineAddress
            '上限下限の取得
            Dim min As Integer = 0
            Dim max As Integer = 0
            ' The range depends on the kind set by the modelname column: multi 1 to 28, custom 1
            ' to 30, generic only 31, any other 0 to 32; multi is tested first.
            If indoor.IsMulti Then
                min = MultiLineAddressMinimum
                max = MultiLineAddressMaximum
            ElseIf indoor.IsCustom Then
                min = CustomLineAddressMinimum
                max = CustomLineAddressMaximum
            ElseIf indoor.IsGeneric Then
                min = OtherLineAddressMinimum
                max = OtherLineAddressMaximum
            Else
                min = LineAddressMinimum
                max = LineAddressMaximum
            End If
            '範囲チェック
            If indoor.LineAddress < min OrElse indoor.LineAddress > max Then
                Throw New ImportExcelException(row + 1, Me(1805), Me(1811))
            End If
            'Wifi品の設定でない室内機の場合（Wifi設定の室外機は複数にならない）
            If indoor.IsCustom = False Then
                If indoor.IsGeneric Then
                    Return
                End If
                For Each compareOutdoor As OutdoorSetting In setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo)
                    'ライン番号既存値と一致している場合
                    If compareOutdoor.LineAddress = outdoor.LineAddress Then
                        If compareOutdoor.UnitName <> outdoor.UnitName Then
                            Throw New ImportExcelException(row + 1, Me(1812), Me(1807))
                        End If
                        If compareOutdoor.CombinatedModel <> outdoor.CombinatedModel Then
                            Throw New ImportExcelException(row + 1, Me(1812), Me(1813))
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Wifi設定の室内機型式NO.の設定
        ''' </summary>
        ''' <param name="setting"></param>
        ''' <param name="row"></param>
        ''' <param name="indoor"></param>
        ''' <param name="cellValue"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnIndoorModelNo(ByVal setting As Settings, ByVal row As Integer, ByVal indoor As IndoorSetting, ByVal cellValue As Object)
            Dim value As String = cellValue.ToString
            ' A parse failure gives -1, which falls outside 1 to MaxIndoorModelNo.
            If Not Int32.TryParse(value, indoor.ModelNo) Then
                indoor.ModelNo = -1
            End If
            '型式の最大下限
            If indoor.ModelNo < 1 OrElse indoor.ModelNo > MaxIndoorModelNo Then
                Throw New ImportExcelException(row + 1, Me(1805), Me(1831))
            End If
            ' Within one server and interface, each pair of line address and model number must be
            ' unique; Equals skips this unit, which SetColumnSettingNo has already added to the
            ' list.
            For Each compareIndoor As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo)
                If Not compareIndoor.Equals(indoor) AndAlso compareIndoor.LineAddress = indoor.LineAddress AndAlso compareIndoor.ModelNo = indoor.ModelNo Then
                    Throw New ImportExcelException(row + 1, Me(235))
                End If
            Next
        End Sub
        ''' <summary>
        ''' Wifi設定の階層データを設定する
        ''' </summary>
        ''' <param name="setting"></param>
        ''' <param name="row"></param>
        ''' <param name="indoor"></param>
        ''' <param name="cellValue"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnZoneName(ByVal setting As Settings, ByVal row As Integer, ByVal indoor As IndoorSetting, ByVal cellValue As Object, ByVal settingItem As FormatEntity, ByVal name As String)
            ' name picks the zone list and the label message; it is matched case-insensitively
            ' here but used as typed to build the property name.
            Dim cellData As String = cellValue.ToString
            Dim collection As ZoneNameCollection = Nothing
            Dim messageNo As Integer = 1
            Dim isTenant As Boolean = False
            Select Case name.ToLowerInvariant
                Case "floor"
                    collection = setting.ZoneNameSetting.FloorNames
                    messageNo = 1815
                Case "tenant"
                    collection = setting.ZoneNameSetting.TenantNames
                    messageNo = 1816
                    isTenant = True
                Case "area"
                    collection = setting.ZoneNameSetting.AreaNames
                    messageNo = 1817
            End Select

            Dim errLog As Object = Nothing
            Dim errNo As Integer = Me.CheckInputString(cellData, settingItem)
            If errNo > 0 Then
                ' Error 208 from CheckInputString is reported as 213 for these columns.
                If errNo = 208 Then
                    errNo = 213
                End If

                Throw New ImportExcelException(row + 1, Me(errNo), Me(messageNo))
            End If
            errLog = Nothing
            ' The zone number goes to the IndoorSetting property named by the item plus "No", so
            ' an item "floor" gives "floorNo".
            Dim numberProperty As String = String.Format("{0}No", name)

            Dim isExisting As Boolean = False
            ' An exact string match reuses an existing zone number, so a name repeated across rows
            ' shares one number.
            For Each zone As ZoneNameEntity In collection
                If zone.Name = cellData Then
                    '重複している場合
                    ReflectionUtils.SetPropertyValue(numberProperty, indoor, zone.No)
                    isExisting = True
                    Exit For
                End If
            Next
            ' A new name gets number Count + 1; with two floor names listed, a new "3F" becomes
            ' floor 3.
            If Not isExisting Then
                '重複していない場合
                Dim zoneNo As ZoneNameEntity = New ZoneNameEntity(collection.Count + 1)
                zoneNo.Name = cellData
                collection.Add(zoneNo)
                ReflectionUtils.SetPropertyValue(numberProperty, indoor, zoneNo.No)
                ' Each new tenant also gets a monthly-report entry with the same number and name,
                ' linked back through MonthlyReportTenantNo.
                If isTenant Then
                    Dim montlyReportZoneNo As New ZoneNameEntity(zoneNo.No)
                    montlyReportZoneNo.Name = zoneNo.Name
                    setting.ZoneNameSetting.MonthlyReportTenants.Add(montlyReportZoneNo)
                    zoneNo.MonthlyReportTenantNo = montlyReportZoneNo.No
                End If
            End If
        End Sub
        ''' <summary>
        ''' Wifi設定の管理親機番号を設定する
        ''' </summary>
        ''' <param name="row"></param>
        ''' <param name="indoor"></param>
        ''' <param name="cellValue"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnParentID(ByVal row As Integer, ByVal indoor As IndoorSetting, ByVal cellValue As Object)
            Dim value As String = cellValue.ToString
            ' Only parsing is checked here; the 0 to MaxRow range and the parent lookup are done
            ' after all rows are read.
            If Not Int32.TryParse(value, indoor.ParentID) Then
                Throw New ImportExcelException(row + 1, Me(1805), Me(1824))
            End If
        End Sub
        ''' <summary>
        ''' 上記以外の場合
        ''' </summary>
        ''' <param name="indoor"></param>
        ''' <param name="cellValue"></param>
        ''' <param name="format"></param>
        ''' <param name="name"></param>
        ''' <remarks></remarks>
        Private Sub SetColumnCommon(ByVal indoor As IndoorSetting, ByVal cellValue As Object, ByVal format As FormatEntity, ByVal name As String)
            ' The raw text is converted to the column's declared type and written by reflection to
            ' the IndoorSetting property named by the item, so the item name must match a
            ' property.
            Dim convValue As Object = ConvertValue(cellValue.ToString, format.Type)
            ReflectionUtils.SetPropertyValue(name, indoor, convValue)
        End Sub
        ''' <summary>
        ''' 同じ室外機設定を取得する
        ''' </summary>
        ''' <param name="setting">リストの格納されているSettings格納変数</param>
        ''' <param name="outdoor">マルチに対して追加する室外機データ</param>
        Private Function GetSameOutdoorSetting(ByVal setting As Settings, _
                ByVal outdoor As OutdoorSetting) As OutdoorSetting
            ' Returns the first outdoor unit with the same server, interface and line address, or
            ' Nothing when none matches.
            For Each compareoudoor As OutdoorSetting In setting.OutdoorSettings
                If compareoudoor.Server = outdoor.Server _
                        AndAlso compareoudoor.InterfaceNo = outdoor.InterfaceNo _
                        AndAlso compareoudoor.LineAddress = outdoor.LineAddress Then
                    Return compareoudoor
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' マルチ設定した場合に、新規室外機を登録できるかのチェックを行う
        ''' </summary>
        ''' <param name="setting">リストの格納されているSettings格納変数</param>
        ''' <param name="outdoor">マルチに対して追加する室外機データ</param>
        Private Sub AddNewOutdoorSetting(ByVal setting As Settings, ByVal row As Integer, _
                  ByVal outdoor As OutdoorSetting)
            ' The ledger number takes GetNewUnitNo - 1 and, if a unit with that number exists,
            ' adds the length of its CombinatedModel text, then adds 1. Example: GetNewUnitNo
            ' returns 3 and unit 2 has a two-character combination, giving 2 + 2 + 1 = 5.
            Dim unitNo As Integer = setting.OutdoorSettings.GetNewUnitNo - 1
            Dim prevOutdoor As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(unitNo)
            If prevOutdoor IsNot Nothing Then
                '従来の室外機の戸数を足し算して台帳NOを設定
                unitNo += prevOutdoor.CombinatedModel.Length
            End If
            outdoor.No = unitNo + 1                                '台帳No
            setting.OutdoorSettings.Add(outdoor)
            ' The count is taken after the add, so a 25th outdoor unit on one server and interface
            ' raises message 274 with the limit of 24.
            Dim outdoorList As List(Of OutdoorSetting) = setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo)

            If outdoorList.Count > MaxLineOutdoor Then
                Throw New ImportExcelException(row + 1, Me(274), Me(272), MaxLineOutdoor)
            End If
        End Sub

#End Region
#Region "プロパティ"
        ''' <summary>
        ''' プログレスバーの最大値を取得する(インポート用)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetMaxProcess() As Integer
            ' Reserves MaxRow steps for the per-row progress in GetCheckBody on top of the base
            ' class's steps.
            Return MaxRow + MyBase.GetMaxProcess
        End Function
#End Region

    End Class
End Namespace
