' Imports a Compliant-server template workbook into a new Settings object and validates its detail
' rows and the links between them. ImportTemplate opens the workbook through ExcelController,
' checks the sheet format, initialises system and server settings and numbers the two TcsNet
' interfaces. It then passes the same Settings instance to GetCheckHeader and GetCheckBody, which
' fill it in place. GetCheckBody reads up to 128 rows, handles each column by its template
' keyword, builds one IndoorSetting per row, and shares one OutdoorSetting between rows with the
' same server, interface and line address before running checks across all rows. A failed check
' throws ApplicationException, which ImportTemplate reports as an error state.
Imports PSC.Framework.Fundamental
Imports PSC.Framework.Util
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Utility

Namespace Manager
    ''' <summary>
    ''' Compliantシステムのシートマネージャー
    ''' </summary>
    Public Class CompliantExcelManager
        Inherits AbstractExcelManager

#Region "   フィールド"
        ''' <summary>
        ''' 室内機の最大登録数
        ''' </summary>
        Private Const MaxRowCm As Integer = 128
        ''' <summary>
        ''' 室外機の最大接続数
        ''' </summary>
        Private Const MaxLineOutdoorCm As Integer = 24
        ''' <summary>
        ''' 室内機の最大接続数
        ''' </summary>
        Private Const MaxLineIndoorCm As Integer = 64
        ''' <summary>
        ''' DigitalIO・パルスの最大入力数
        ''' </summary>
        Private Const MaxIoInputChannelCm As Integer = 8
        ''' <summary>
        ''' ラインアドレスの最小値
        ''' </summary>
        Private Const LineAddressMinimum As Integer = 0
        ''' <summary>
        ''' ラインアドレスの最大数
        ''' </summary>
        Private Const LineAddressMaximum As Integer = 32

        ''' <summary>
        ''' マルチ AIRMOMO の室外機ラインアドレスで使用できる最小値
        ''' </summary>
        Private Const MultiLineAddressMinimum As Integer = 1
        ''' <summary>
        ''' マルチ AIRMOMO の室外機ラインアドレスで使用できる最大値
        ''' </summary>
        Private Const MultiLineAddressMaximum As Integer = 28

        ''' <summary>
        ''' Compliant カスタムの室外機ラインアドレスで使用できる最小値
        ''' </summary>
        Private Const CustomLineAddressMinimum As Integer = 1
        ''' <summary>
        ''' Compliant カスタムの室外機ラインアドレスで使用できる最大値
        ''' </summary>
        Private Const CustomLineAddressMaximum As Integer = 30
        ''' <summary>
        ''' カスタム以外（Compliant の最大 2 個を制御、Compliant 最大 5 個を連系）の場合
        ''' Compliant が使用可能な室外機ラインアドレスの1個目
        ''' </summary>
        Private Const OtherLineAddressMinimum As Integer = 31
        ''' <summary>
        ''' カスタム以外（Compliant の最大 2 個を制御、Compliant 最大 5 個を連系）の場合
        ''' Compliant と同居できない Magine のデフォルト割振りラインアドレス
        ''' </summary>
        Private Const OtherLineAddressMaximum As Integer = 31

        ''' <summary>
        ''' フロア名の最大入力数
        ''' </summary>
        Private Const FloorMaxNamesCm As Integer = 32
        ''' <summary>
        ''' テナント名の最大入力数
        ''' </summary>
        Private Const TenantMaxNamesCm As Integer = 32
        ''' <summary>
        ''' エリア名の最大入力数
        ''' </summary>
        Private Const AreaMaxNamesCm As Integer = 64



#End Region

#Region "   コンストラクタ"
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New(ByVal messageManager As PSC.Framework.UI.Forms.Control.MessageManager, ByVal systemDefault As SystemModelDefault, ByVal paramater As Parameter)
            ' All three arguments go straight to the base manager; this class adds no state of its
            ' own beyond constants.
            MyBase.New(messageManager, systemDefault, paramater)
        End Sub
#End Region

#Region "   メソッド"
        ''' <summary>
        ''' テンプレート読込
        ''' </summary>
        Public Overrides Sub ImportTemplate(ByVal openPath As String)
            ' Two error paths: an ApplicationException carries a ready user message and is
            ' reported as text, while any other exception is reported as the exception object
            ' itself.
            Try
                ' Messages throughout are fetched through the default indexer Me(id, args...), and
                ' the ID selects the text.
                SetProgress(Me(106)) '読込中メッセージ
                'プレースホルダー情報毎に設定モデルにセット
                Dim setting As New Settings(SystemDefault.SystemType)
                ' Server and country types come from the system defaults; CountryType is read
                ' later to skip fire-alarm columns for the USA.
                setting.ServerType = SystemDefault.ServerType
                setting.CountryType = SystemDefault.CountryType
                'システム設定初期化
                SettingUtility.InitializeSystemSetting(setting)

                ' The Using block disposes the controller even when a validation step throws out
                ' of it.
                Using excel As New ExcelController()
                    Dim template As TemplateEntity
                    Try
                        ' Only IOException is rewrapped here, so a locked or unreadable file
                        ' reaches the outer handler as a plain message instead of an exception
                        ' object.
                        excel.Load(openPath)

                    Catch io As IO.IOException
                        Throw New ApplicationException(io.Message)
                    End Try

                    'シートの書式チェック
                    CheckSheetSetting(excel)
                    ' Advances the progress bar one step after the sheet format check.
                    SetProgress()

                    'サーバー設定初期化
                    SettingUtility.InitializeServerSetting(setting)

                    'No1, No2のインターフェースを設定
                    setting.CompliantSetting.TcsNetInterface(0).InterfaceNo = 1
                    ' Indoor rows later accept InterfaceNo values from 1 up to the length of this
                    ' TcsNetInterface array, so these two slots carry the numbers a row can name.
                    setting.CompliantSetting.TcsNetInterface(1).InterfaceNo = 2
                    ' TcsNetCount records that two interfaces are in use.
                    setting.CompliantSetting.TcsNetCount = 2

                    'テンプレートフォーマットを取得
                    template = TemplateCollection.GetTemplate(SheetFormatName)
                    'ヘッダ情報を取得
                    GetCheckHeader(excel, setting, template)

                    '明細情報を取得
                    GetCheckBody(excel, setting, template)
                End Using

                ' Reached only when header and body both pass, so a failed import leaves _settings
                ' as it was and never holds a half-filled object.
                _settings = setting
                ' The Complete state is raised only after _settings has been replaced, so a
                ' handler of this event can read the new settings.
                OnProcessStateChange(ProcessState.Complete)

            Catch ex As ApplicationException
                ' ex.Message is already the formatted text built from a resource ID and the sheet
                ' row.
                OnProcessStateChange(ProcessState.Error, ex.Message)
            Catch ex As Exception
                ' Unexpected failures, such as a non-numeric value in Convert.ToInt32 or a missing
                ' object, end up here.
                OnProcessStateChange(ProcessState.Error, ex)
            End Try
        End Sub

        ''' <summary>
        ''' 明細行をexcelから取得し設定情報にセット
        ''' </summary>
        ''' <param name="excel">Excelコントローラー</param>
        ''' <param name="setting">設定オブジェクトのインスタンス</param>
        ''' <param name="template">チェックファイルテンプレート情報</param>
        Private Sub GetCheckBody(ByVal excel As ExcelController, ByVal setting As Settings, ByVal template As TemplateEntity)
            '明細のテンプレートを取得
            Dim mTemplate As FormatEntity = template.GetTemplate(FormatAreas.Details)
            ' The details template packs its layout into sub-values: SubValue(0) is the first data
            ' row and SubValue(1) is the first data column.
            Dim sRowStartNo As Integer = Convert.ToInt32(mTemplate.SubValue(0))
            Dim sColumnStartNo As Integer = Convert.ToInt32(mTemplate.SubValue(1))

            ' The template value is a comma list of column headers; only its length is used, to
            ' set how many columns each row spans.
            Dim bodyHeaders() As String = mTemplate.Value.Split(",")

            Dim outdoor As OutdoorSetting
            Dim indoor As IndoorSetting
            ' Set when an earlier row already registered an outdoor unit on the same server,
            ' interface and line address; the outdoor link columns use it to decide which values
            ' are allowed.
            Dim isOutdoorRegisted As Boolean '同一ラインに登録された室外機が存在するか

            Dim isCentralAddressColumn As Boolean

            ' Despite the name, this holds the index of the first blank row seen, or 0 while every
            ' row so far had data.
            Dim errorCount As Integer = 0

            ' A two-placeholder wrapper: {0} takes the specific message and {1} the sheet row,
            ' which is why most throws below format it with rowIndex + 1.
            Dim errorMessage As String = Me(1833)
            ' Decides once, before the row loop, whether the centraladdress column is read at all;
            ' when it is not, rows keep their default CentralAddress.
            isCentralAddressColumn = CheckCentralAddressColumn(excel, template, sRowStartNo, MaxRowCm, sColumnStartNo, bodyHeaders.Length)

            ' Exactly MaxRowCm rows are visited; for example, with a start row of 5 the loop
            ' covers rows 5 to 132, whether or not they hold data.
            For rowIndex As Integer = sRowStartNo To sRowStartNo + (MaxRowCm - 1)
                ' The progress text counts rows from 1, so the first data row shows as 1.
                SetProgress(Me(108, rowIndex - sRowStartNo + 1), True)
                '登録チェック
                Dim isInputData As Boolean = False
                ' The scan starts one column after sColumnStartNo, so the first column alone never
                ' makes a row count as filled; with 10 headers and a start column of 2 it checks
                ' columns 3 to 11.
                For index As Integer = sColumnStartNo + 1 To bodyHeaders.Length + sColumnStartNo - 1
                    Dim value = excel.GetValue(index, rowIndex)
                    If value IsNot Nothing Then
                        'データが入力されていた場合
                        If Not String.IsNullOrEmpty(value.ToString()) Then
                            isInputData = True
                            Exit For
                        End If
                    End If
                Next
                ' Blank rows are allowed only after the last filled row: the first blank row is
                ' remembered, and any filled row after it raises the error below.
                If Not isInputData Then
                    'データがまだ入力されていない場合
                    If errorCount = 0 Then errorCount = rowIndex
                    ' A blank row adds nothing to the settings and skips all column handling.
                    Continue For
                End If

                'データが入力されていた後、さらにデータ入力された行があった場合
                If errorCount > 0 Then
                    'エラー行があれば
                    '行:{0}{まで行います。|ここで終わっております。}
                    Throw New ApplicationException(Me(1842, errorCount + 1))
                End If

                ' Reset for each row so that no unit object or registration flag carries over from
                ' the previous row.
                outdoor = Nothing
                indoor = Nothing
                isOutdoorRegisted = False
                ' Columns are handled strictly from left to right, and later keywords rely on
                ' objects and values set by earlier ones in the same row.
                For index As Integer = 0 To bodyHeaders.Length - 1
                    Dim value = excel.GetValue(sColumnStartNo + index, rowIndex)
                    ' Each column's rule is looked up by its 0-based position as a string; a
                    ' column without a rule is ignored entirely.
                    Dim format As FormatEntity = template.GetTemplate(FormatAreas.DetailItems, index.ToString())
                    If format Is Nothing Then Continue For
                    Dim sValue As String = format.Value
                    Dim subValue() As String = Nothing
                    ' A value such as "unitname,outdoor" is split into a keyword and qualifiers; a
                    ' value without a comma, or with one only at position 0, leaves subValue as
                    ' Nothing.
                    If sValue.IndexOf(",") > 0 Then
                        subValue = sValue.Split(",")
                        sValue = subValue(0)
                    End If

                    '入力チェック処理
                    Select Case sValue.ToLowerInvariant
                        ' The no column must come first among the handled columns, because it
                        ' creates the indoor and outdoor objects that every later case writes
                        ' into.
                        Case "no"
                            '行:{0}の列:{1}が入力されていません。入力して下さい。
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))

                            outdoor = New OutdoorSetting()
                            indoor = New IndoorSetting()
                            ' Convert.ToInt32 throws on non-numeric text, and that failure reaches
                            ' the generic handler rather than a row message.
                            Dim modelno As Integer = Convert.ToInt32(value)
                            '室内機が1番から最大数(MaxRowCm = 128)以外の番号がないか
                            '既に登録されていないか
                            If modelno < 1 OrElse MaxRowCm < modelno OrElse setting.ZoneSetting.GetIndoorSetting(modelno) IsNot Nothing Then
                                Throw New ApplicationException(String.Format(errorMessage, Me(1805, Me(1806)), rowIndex + 1))
                            End If
                            'ゾーン情報を設定
                            indoor.ModelNo = modelno
                            ' ModelID keeps this row number even if a later modelno column changes
                            ' ModelNo, and the parent/child checks after the loop match ParentID
                            ' against ModelID.
                            indoor.ModelID = modelno
                            ' No counts the rows from 1, so the messages' sRowStartNo + No is the unit's sheet row.
                            indoor.No = rowIndex - sRowStartNo + 1
                            ' Demand, subtotal and tally values are copied from the zone defaults
                            ' that the server initialisation set.
                            indoor.DemandNo = setting.ZoneSetting.DemandNo          'ゾーン情報をサーバーのデフォルトから取得
                            indoor.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel
                            indoor.TallyClassification = setting.ZoneSetting.TallyClassification
                            indoor.Server = ServerType.Compliant
                            ' The outdoor object uses the same server type, so both show up in
                            ' lookups filtered by the Compliant server.
                            outdoor.Server = indoor.Server

                            ' The unit joins ZoneSetting before its other columns are read, so
                            ' counts and duplicate scans later in this row already include it.
                            setting.ZoneSetting.Add(indoor)
                            ' The count is refreshed after every row, so it always equals the
                            ' number of rows read so far.
                            setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList.Count

                        Case "unitname"
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            Dim sName As String = value.ToString 'データ取得
                            Dim resourceID As Integer = 0
                            ' The second qualifier decides whether the name belongs to the outdoor
                            ' or the indoor unit; any other qualifier stores the name nowhere and
                            ' leaves the label ID at 0.
                            Select Case subValue(1).ToLowerInvariant
                                Case "outdoor"
                                    resourceID = 1807
                                    outdoor.UnitName = sName
                                Case "indoor"
                                    resourceID = 1814
                                    indoor.UnitName = sName
                            End Select

                            ' CheckInputString returns 0 when the name passes and a positive
                            ' message ID when it fails, and that ID is formatted with the field
                            ' label.
                            Dim result As Integer = CheckInputString(sName, format)
                            If 0 < result Then
                                Throw New ApplicationException(String.Format(errorMessage, Me(result, Me(resourceID)), rowIndex + 1))
                            End If


                        Case "combinationmodel"
                            '組み合わせ RoomAir Conditioner System BC TYPE
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            ' The combination model text is stored first because SetOutdoorSetting
                            ' looks up the outdoor data by it.
                            outdoor.CombinatedModel = value.ToString()
                            ' A False result means the combination is unknown, and the message
                            ' quotes the text as entered.
                            If Not SetOutdoorSetting(outdoor) Then
                                '処理状態:{0}が見つかりませんでした。
                                Throw New ApplicationException(String.Format(errorMessage, Me(1808, outdoor.CombinatedModel), rowIndex + 1))
                            End If

                        Case "modelname"
                            'ModelNo
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            ' ModelName must be set before SetIndoorSetting, which fills the rest
                            ' of the indoor data from it and returns the input capacity in
                            ' capacityNo.
                            indoor.ModelName = value.ToString()
                            Dim capacityNo As Integer = 0
                            If Not SetIndoorSetting(indoor, capacityNo) Then
                                '処理状態:{0}が見つかりませんでした。
                                Throw New ApplicationException(String.Format(errorMessage, Me(1809, indoor.ModelName), rowIndex + 1))
                            End If

                            ' A model found but left without UnitType or ModelType is unsupported.
                            If indoor.UnitType = UnitTypes.none OrElse indoor.ModelType = ModelTypes.None Then
                                '処理状態:{0}は、非対応の機種です。
                                Throw New ApplicationException(String.Format(errorMessage, Me(1832, indoor.ModelName), rowIndex + 1))
                            End If

                            ' Select Case True takes the first flag that is set, so a model
                            ' flagged both Custom and Generic is checked only as Custom.
                            Select Case True
                                Case indoor.IsCustom   'カスタムの場合
                                    '室外機もカスタムで、室内機・室外機の入力容量が一致していなければエラー
                                    If Not outdoor.IsCustom OrElse capacityNo <> outdoor.CapacityNo Then
                                        '処理状態:{0}の組み合わせが不正です。
                                        Throw New ApplicationException(String.Format(errorMessage, Me(1834, indoor.ModelName), rowIndex + 1))
                                    End If

                                Case indoor.IsGeneric  'ジェネリックの場合
                                    '室外機もジェネリックで、室内機・室外機の入力容量が一致していなければエラー
                                    If Not outdoor.IsGeneric OrElse capacityNo <> outdoor.CapacityNo Then
                                        '処理状態:{0}の組み合わせが不正です。
                                        Throw New ApplicationException(String.Format(errorMessage, Me(1834, indoor.ModelName), rowIndex + 1))
                                    End If

                                Case indoor.IsMulti     'マルチAirmomoの場合
                                    ' The capacity entry for the indoor model type and capacity
                                    ' gives a UnitType bit mask of the outdoor types it can pair
                                    ' with.
                                    Dim room As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                                    ' Every bit of the outdoor type must also be set in the indoor
                                    ' mask: with an outdoor type 0100 and an indoor mask 0110 the
                                    ' And gives 0100 and passes, while a mask of 0010 gives 0 and
                                    ' fails.
                                    If (room.UnitType And outdoor.UnitType) <> outdoor.UnitType Then
                                        Dim rModel As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(indoor.ModelType)
                                        Dim oModel As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(outdoor.UnitType)
                                        ' When a model lookup returns Nothing, the message falls
                                        ' back to the enum name so the error can still be built.
                                        Throw New ApplicationException(String.Format(errorMessage, _
                                                                                      Me(241, _
                                                                                         If(oModel IsNot Nothing, oModel.Name, outdoor.UnitType.ToString()), _
                                                                                         outdoor.ModelName, _
                                                                                         If(rModel IsNot Nothing, rModel.Name, indoor.ModelType.ToString()), _
                                                                                         indoor.ModelName), _
                                                                                      rowIndex + 1))
                                    End If
                            End Select

                            ' From here on the indoor unit carries the outdoor unit's type,
                            ' overwriting the type taken from its own model data.
                            indoor.UnitType = outdoor.UnitType


                        Case "interfaceno"
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            ' When the text is not an integer, -1 is stored so the range check
                            ' below rejects it.
                            If Not Integer.TryParse(value.ToString(), indoor.InterfaceNo) Then
                                indoor.InterfaceNo = -1
                            End If
                            '室外機情報にもインターフェースNoをセット
                            outdoor.InterfaceNo = indoor.InterfaceNo

                            'インターフェースが1～2以外であればエラー
                            '処理状態:{0}の入力された値が不正です。
                            If indoor.InterfaceNo < 1 OrElse setting.CompliantSetting.TcsNetInterface.Length < indoor.InterfaceNo Then
                                Throw New ApplicationException(String.Format(errorMessage, Me(1805, Me(1810)), rowIndex + 1))
                            End If

                            'Compliantの1つのインターフェースに64台の室内機が登録されているか
                            If 64 < setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo).Count Then
                                'インターフェースNoの複数系統登録はできません。(1つのインターフェースに登録できる室内機の台数は{1}台までです。)
                                Throw New ApplicationException(String.Format(errorMessage, Me(275, Me(272), 64), rowIndex + 1))
                            End If

                        Case "centraladdress"
                            ' When the column check found no usable central address column, this
                            ' column is skipped.
                            If Not isCentralAddressColumn Then Continue For

                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            If Not Integer.TryParse(value.ToString(), indoor.CentralAddress) Then
                                indoor.CentralAddress = -1
                            End If

                            'アドレス範囲（0～64）外の場合、対象行:{0}の入力された値が不正です。
                            If indoor.CentralAddress < 0 OrElse 64 < indoor.CentralAddress Then
                                Throw New ApplicationException(String.Format(errorMessage, Me(1805, Me(1830)), rowIndex + 1))
                            End If

                            ' A single non-zero address turns the central address check option on
                            ' for the whole setting.
                            If indoor.CentralAddress > 0 Then
                                setting.OptionSetting.CentralAddresCheck = True
                            End If

                        Case "lineaddress"
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            If Not Integer.TryParse(value.ToString(), indoor.LineAddress) Then
                                indoor.LineAddress = -1
                            End If
                            ' Outdoor and indoor share the line address, because outdoor units are
                            ' matched by server, interface and line address.
                            outdoor.LineAddress = indoor.LineAddress

                            Dim minLineAddress As Integer = 0   '使用可能なラインアドレスの最小値
                            Dim maxLineAddress As Integer = 0   '使用可能なラインアドレスの最大値

                            ' The allowed range depends on the model family: Multi 1 to 28, Custom
                            ' 1 to 30, Generic only 31, and any other model 0 to 32.
                            Select Case True
                                Case indoor.IsMulti
                                    minLineAddress = MultiLineAddressMinimum
                                    maxLineAddress = MultiLineAddressMaximum

                                Case indoor.IsCustom
                                    minLineAddress = CustomLineAddressMinimum
                                    maxLineAddress = CustomLineAddressMaximum

                                Case indoor.IsGeneric
                                    minLineAddress = OtherLineAddressMinimum
                                    maxLineAddress = OtherLineAddressMaximum

                                Case Else
                                    minLineAddress = LineAddressMinimum
                                    maxLineAddress = LineAddressMaximum
                            End Select

                            'アドレス範囲外の場合、対象行:{0}の入力された値が不正です。
                            If indoor.LineAddress < minLineAddress OrElse maxLineAddress < indoor.LineAddress Then
                                Throw New ApplicationException(String.Format(errorMessage, Me(1805, Me(1811)), rowIndex + 1))
                            End If

                            '既に登録されているラインアドレスと一致する室内機シリーズが同じか
                            If indoor.IsCustom Then
                                'CustomのLineAddressの混合およびインターフェースのチェックは行わない
                            ElseIf indoor.IsGeneric Then
                                'GenericのLineAddressの混合およびインターフェースのチェックは行わない
                            Else
                                ' On the same server and interface, one line address may name only
                                ' one outdoor unit, so an earlier unit at that address must have
                                ' the same name and combination model.
                                For Each outdoorObj As OutdoorSetting In setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo)
                                    If outdoorObj.LineAddress = outdoor.LineAddress Then
                                        '{0}とラインアドレスが一致する{1}が登録されています。
                                        If outdoorObj.UnitName <> outdoor.UnitName Then
                                            Throw New ApplicationException(String.Format(errorMessage, Me(1812, Me(1807)), rowIndex + 1))
                                        End If
                                        '{0}とラインアドレスが一致する{1}が登録されています。
                                        If outdoorObj.CombinatedModel <> outdoor.CombinatedModel Then
                                            Throw New ApplicationException(String.Format(errorMessage, Me(1812, Me(1813)), rowIndex + 1))
                                        End If
                                    End If
                                Next

                                ' When an outdoor unit already exists at this address, the row
                                ' switches to that shared object, so later link columns in the row
                                ' read and write the registered unit.
                                For Each modelSetting As OutdoorSetting In setting.OutdoorSettings
                                    If modelSetting.Server = outdoor.Server AndAlso _
                                       modelSetting.InterfaceNo = outdoor.InterfaceNo AndAlso _
                                       modelSetting.LineAddress = outdoor.LineAddress Then
                                        outdoor = modelSetting
                                        isOutdoorRegisted = True
                                        Exit For
                                    End If
                                Next
                                If Not isOutdoorRegisted Then
                                    ' Number arithmetic: if GetNewUnitNo returns 4 and unit 3 has
                                    ' a five-character CombinatedModel, newNo becomes 3 + 5 = 8
                                    ' and the new unit gets number 9.
                                    Dim newNo As Integer = setting.OutdoorSettings.GetNewUnitNo - 1
                                    Dim getOutdoor As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(newNo)
                                    If getOutdoor IsNot Nothing Then
                                        newNo += getOutdoor.CombinatedModel.Length
                                    End If
                                    outdoor.No = newNo + 1
                                    ' The unit is added before the limit check, so the count
                                    ' includes it and the 25th outdoor unit on one interface
                                    ' fails.
                                    setting.OutdoorSettings.Add(outdoor)
                                    'MC数が24を超える場合エラー
                                    If MaxLineOutdoorCm < setting.OutdoorSettings.GetOutdoorListToInterface(outdoor.Server, outdoor.InterfaceNo).Count Then
                                        'インターフェースNoの複数系統登録はできません。(1つのインターフェースに登録できる室外機の台数は{1}台までです。)
                                        Throw New ApplicationException(String.Format(errorMessage, Me(274, Me(272), MaxLineOutdoorCm), rowIndex + 1))
                                    End If
                                End If
                            End If
                        Case "modelno"
                            '室内機をシステムに割振るシリアルNo
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            ' This replaces the ModelNo set from the no column; ModelID is left as
                            ' it was.
                            If Not Integer.TryParse(value.ToString(), indoor.ModelNo) Then
                                indoor.ModelNo = -1
                            End If

                            'アドレス範囲外の場合、対象行:{0}の入力された値が不正です。
                            If indoor.ModelNo < 1 OrElse 64 < indoor.ModelNo Then
                                Throw New ApplicationException(String.Format(errorMessage, Me(1805, Me(1831)), rowIndex + 1))
                            End If

                            'ラインアドレスとシリアルNoが同じ組み合わせがないかチェック(既存カウント済データとのチェック)
                            For Each indoorObj As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(indoor.Server, indoor.InterfaceNo)
                                ' Equals skips the row's own unit, which is already in the list.
                                If Not indoorObj.Equals(indoor) Then
                                    If indoorObj.LineAddress = indoor.LineAddress AndAlso indoorObj.ModelNo = indoor.ModelNo Then
                                        'アドレスが重複しています。
                                        Throw New ApplicationException(String.Format(errorMessage, Me(235), rowIndex + 1))
                                    End If
                                End If
                            Next

                        Case "floor", "tenant", "area"
                            'フロア、テナント、エリア
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            Dim zonename As String = value.ToString         'データ取得
                            Dim names As ZoneNameCollection = Nothing       'ゾーン名の正式なコレクション
                            ' The label ID defaults to 1 until the keyword picks the field's real
                            ' label.
                            Dim resourceID As Integer = 1                   'エラー出力用のフィールド名称IDを格納
                            ' Only tenant names are also added to the monthly report tenant list.
                            Dim isAddMonthly As Boolean = False             '月報テナント名に自動追加するか
                            '該当するフィールド種類の名称コレクションにアクセス
                            Select Case sValue.ToLowerInvariant
                                Case "floor"
                                    names = setting.ZoneNameSetting.FloorNames
                                    resourceID = 1815
                                Case "tenant"
                                    names = setting.ZoneNameSetting.TenantNames
                                    resourceID = 1816
                                    isAddMonthly = True 'テナントは月報テナント配下にも登録
                                Case "area"
                                    names = setting.ZoneNameSetting.AreaNames
                                    resourceID = 1817
                            End Select

                            Dim result As Integer
                            result = CheckInputString(zonename, format)
                            If 0 < result Then
                                ' Message 208 from the string check is swapped for 213 for these
                                ' name fields; any other result is used as returned.
                                If result = 208 Then result = 213
                                Throw New ApplicationException(String.Format(errorMessage, Me(result, Me(resourceID)), rowIndex + 1))
                            End If

                            '検索済み名称コレクションから一致データを探す
                            Dim sfield As String = String.Format("{0}No", sValue)
                            Dim isMatchName As Boolean = False
                            ' An existing name is reused, so rows with the same text share one
                            ' number.
                            For Each nameEntity As ZoneNameEntity In names
                                If nameEntity.Name = zonename Then
                                    ReflectionUtils.SetPropertyValue(sfield, indoor, nameEntity.No)
                                    isMatchName = True
                                    Exit For
                                End If
                            Next

                            If isMatchName Then
                                Continue For
                            Else
                                '一致する名称が存在しなかった場合、採番要求して採番設定
                                Dim newNameEntity As New ZoneNameEntity(names.Count + 1)
                                newNameEntity.Name = zonename
                                names.Add(newNameEntity)
                                ReflectionUtils.SetPropertyValue(sfield, indoor, newNameEntity.No)
                                If isAddMonthly Then
                                    '月報テナント名にも採番要求して採番設定
                                    Dim monthlyZoneNameEntity As New ZoneNameEntity(newNameEntity.No)
                                    monthlyZoneNameEntity.Name = newNameEntity.Name
                                    setting.ZoneNameSetting.MonthlyReportTenants.Add(monthlyZoneNameEntity)
                                    newNameEntity.MonthlyReportTenantNo = monthlyZoneNameEntity.No
                                End If
                                Continue For
                            End If

                        Case "doorlock", "firealarm", "powermeter"
                            '連動部品の設定
                            Dim isIndoor As Boolean = True  '連動部品が室内機に設定されるか否か
                            ' A second qualifier of "outdoor" moves the link to the outdoor unit;
                            ' otherwise it goes on the indoor unit.
                            If subValue IsNot Nothing AndAlso subValue(1).ToLowerInvariant = "outdoor" Then
                                isIndoor = False
                            End If
                            If value Is Nothing Then    '入力がない場合
                                ' An empty indoor link is allowed and leaves the property unset.
                                If isIndoor Then
                                    'コントローラーの連動は室外機に設定するべきもの
                                    Continue For
                                Else
                                    ' The integer is tested as a truth value, so any non-zero
                                    ' power meter channel on the outdoor unit makes an empty cell
                                    ' an error.
                                    If outdoor.PowerMeterChannel Then
                                        '処理状態:{0}に入力された値が不正です。
                                        Throw New ApplicationException(String.Format(errorMessage, Me(1812, Me(1820)), rowIndex + 1))
                                    End If
                                    Continue For
                                End If
                            Else
                                If Not isIndoor Then
                                    ' On an outdoor unit already registered by an earlier row with
                                    ' no power meter channel (0), a value in this row is rejected.
                                    If isOutdoorRegisted AndAlso outdoor.PowerMeterChannel = Nothing Then
                                        '処理状態:{0}に入力された値が不正です。
                                        Throw New ApplicationException(String.Format(errorMessage, Me(1812, Me(1820)), rowIndex + 1))
                                    End If
                                End If
                                Dim sInterfaceNo As String = value.ToString()
                                Dim relays() As RelayInterface = Nothing
                                Dim resourceId As Integer = 1
                                Dim ioFunction As IOFunctions = Nothing
                                Dim ifFunction As IFFunctions = Nothing
                                '該当するフィールド種類の名称コレクションにアクセス
                                Select Case sValue.ToLowerInvariant
                                    Case "doorlock"
                                        relays = setting.CompliantSetting.DigitalIOInterface
                                        ioFunction = IOFunctions.DoorLock
                                        ifFunction = IFFunctions.DigitalIO
                                        resourceId = 1818
                                    Case "firealarm"
                                        relays = setting.CompliantSetting.DigitalIOInterface
                                        ioFunction = IOFunctions.FireAlarm
                                        ifFunction = IFFunctions.DigitalIO
                                        resourceId = 1819
                                        ' For the USA the fire alarm column is ignored after this
                                        ' point: no format, range or channel checks, and no value
                                        ' stored.
                                        If setting.CountryType = CountryTypes.Usa Then
                                            Continue For
                                        End If
                                    Case "powermeter"
                                        relays = setting.CompliantSetting.PulseInterface
                                        ioFunction = IOFunctions.PowerMeter
                                        ifFunction = IFFunctions.PulseInput
                                        resourceId = 1820
                                End Select
                                'データ形式チェック '32-1を分解
                                If Not CheckInterfaceAddress(sInterfaceNo) Then
                                    '{0}の入力形式が不正です。入力規制の機能を活用して下さい。
                                    Throw New ApplicationException(String.Format(errorMessage, Me(1828, Me(resourceId)), rowIndex + 1))
                                End If

                                ' For example, "2-3" gives bus 2 and channel 3.
                                Dim address As String() = sInterfaceNo.Split("-")
                                Dim busNo As Integer = Convert.ToInt32(address(0))
                                Dim channelNo As Integer = Convert.ToInt32(address(1))
                                ' The bus must lie from 1 to the number of relay slots, and the
                                ' channel from 1 to 8.
                                If busNo < 1 OrElse relays.Length < busNo Then
                                    '{0}に設定するインターフェースが不正です。
                                    Throw New ApplicationException(String.Format(errorMessage, Me(1821, Me(resourceId)), rowIndex + 1))
                                End If

                                If channelNo < 1 OrElse MaxIoInputChannelCm < channelNo Then
                                    '{0}に設定するチャンネルが不正です。
                                    Throw New ApplicationException(String.Format(errorMessage, Me(1822, Me(resourceId)), rowIndex + 1))
                                End If

                                Dim ri As RelayInterface = Nothing
                                Dim targetChannel As Channel = Nothing
                                Dim incrementBus As Integer = 0     '1ベースのインターフェースNo
                                ' incrementBus ends as the 1-based slot position of the relay
                                ' already given this bus number.
                                For Each relay As RelayInterface In relays
                                    incrementBus += 1

                                    If relay.InterfaceNo = busNo Then ri = relay : Exit For
                                Next

                                ' A bus number seen for the first time takes the next free slot by
                                ' count, so slots fill in order of first use, not in bus number
                                ' order.
                                If ri Is Nothing Then
                                    Select Case ifFunction
                                        Case IFFunctions.DigitalIO
                                            ' Door lock and fire alarm share the digital IO slots
                                            ' and DigitalIOCount, so a bus number keeps one slot
                                            ' for both functions.
                                            ri = relays(setting.CompliantSetting.DigitalIOCount)
                                            setting.CompliantSetting.DigitalIOCount += 1
                                            incrementBus = setting.CompliantSetting.DigitalIOCount

                                        Case IFFunctions.PulseInput
                                            ri = relays(setting.CompliantSetting.PulseCount)
                                            setting.CompliantSetting.PulseCount += 1
                                            incrementBus = setting.CompliantSetting.PulseCount

                                    End Select

                                    ' The chosen slot is tagged with the bus number, so later rows
                                    ' naming this bus find it in the loop above.
                                    ri.InterfaceNo = busNo
                                End If

                                ' Channels are stored 0-based, so channel 3 is index 2.
                                targetChannel = ri.Channels(channelNo - 1)

                                ' The first row to use a channel fixes its function; later rows
                                ' may reuse the channel only for the same function.
                                If targetChannel.IOFunction = IOFunctions.None Then
                                    targetChannel.IOFunction = ioFunction
                                ElseIf targetChannel.IOFunction <> ioFunction Then
                                    '既に異なる機能として使用されているインターフェースです。
                                    Throw New ApplicationException(String.Format(errorMessage, Me(1823), rowIndex + 1))
                                End If

                                ' The stored link is a single unique number built from the setting
                                ' number, the 0-based slot and channel, and the input type.
                                Dim intfUniqueNo As Integer = setting.GetInterfaceUniqueNo(setting.CompliantSetting.No, incrementBus - 1, channelNo - 1, ifFunction)

                                ' The target property is the template value plus "Channel", for
                                ' example DoorLock becomes DoorLockChannel.
                                Dim sDobcLName As String = String.Format("{0}Channel", sValue)
                                If isIndoor Then
                                    ReflectionUtils.SetPropertyValue(sDobcLName, indoor, intfUniqueNo)
                                Else
                                    ' An outdoor unit that already has a power meter channel keeps
                                    ' it, and a different number in a later row is rejected.
                                    If outdoor.PowerMeterChannel Then
                                        If outdoor.PowerMeterChannel <> intfUniqueNo Then
                                            '処理状態:{0}に入力された値が不正です。
                                            Throw New ApplicationException(String.Format(errorMessage, Me(1812, Me(1820)), rowIndex + 1))
                                        End If
                                    Else
                                        ReflectionUtils.SetPropertyValue(sDobcLName, outdoor, intfUniqueNo)
                                    End If
                                End If

                            End If

                        Case "parentid"
                            '親子機であれば、親ID必須
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            ' Unlike the other numeric columns, text that is not an integer fails
                            ' here at once instead of being set to -1.
                            If Not Integer.TryParse(value.ToString(), indoor.ParentID) Then
                                '処理状態:{0}に入力された値が不正です。
                                Throw New ApplicationException(String.Format(errorMessage, Me(1805, Me(1824)), rowIndex + 1))
                            End If

                        Case Else
                            '必須入力チェック
                            If value Is Nothing Then Throw New ApplicationException(Me(214, excel.GetValue(sColumnStartNo + index, sRowStartNo - 1), rowIndex + 1))
                            ' Any other keyword is treated as the name of an indoor property, and
                            ' the cell text is converted to the type given by the template.
                            Dim data As Object = ConvertValue(value.ToString(), format.Type) 'データ変換
                            ReflectionUtils.SetPropertyValue(sValue, indoor, data)   'システム設定にセット

                    End Select
                Next

                ' Except for Multi units, a row's indoor power meter channel must equal its
                ' outdoor unit's, and this is checked after all columns are read.
                If Not indoor.IsMulti AndAlso indoor.PowerMeterChannel <> outdoor.PowerMeterChannel Then
                    Throw New ApplicationException(String.Format(errorMessage, Me(1837), rowIndex + 1))
                End If

            Next
            ' From here on every row has been read, so checks can compare units across rows.
            SetProgress(Me(109), True)
            '■各行をまたがるチェック
            Dim indoorList1 As List(Of IndoorSetting) = setting.ZoneSetting.GetIndoorList()
            For Each item As IndoorSetting In indoorList1
                Dim childCount As Integer = 0
                ' Parents count as already matched; a child must find a row whose ModelID equals
                ' its ParentID.
                Dim isMatchParentID As Boolean = item.IsParent
                ' childCount stays 0 for a parent and counts its children, while a child starts at
                ' -1; the group type check at the end reads these values.
                If Not item.IsParent Then childCount = -1   '親機の場合のみ-1を上書きしない
                ' ParentID must lie from 0 to 128, the same range as the row numbers.
                If item.ParentID < 0 OrElse item.ParentID > MaxRowCm Then
                    'ParentIDの値がID（室内機No)の範囲外であればエラー
                    '処理状態:{0}の入力された値が不正です。
                    Throw New ApplicationException(String.Format(errorMessage, Me(1805, Me(1824)), sRowStartNo + item.No))
                End If

                For Each item2 As IndoorSetting In indoorList1
                    If item Is item2 Then Continue For
                    'Compliantの1つのインターフェースに同じセントラルアドレスを持つ親機が存在する
                    If item.Server = item2.Server AndAlso item.InterfaceNo = item2.InterfaceNo AndAlso _
                                        item.IsParent AndAlso item2.IsParent AndAlso _
                                        0 < item.CentralAddress AndAlso 0 < item2.CentralAddress AndAlso _
                                        item.CentralAddress = item2.CentralAddress Then
                        'セントラルアドレスが重複しています。対象行:{0}
                        Throw New ApplicationException(String.Format(errorMessage, Me(278), sRowStartNo + item2.No))
                    End If

                    ' item2 names this parent's ModelID as its ParentID, so it counts as this
                    ' parent's child.
                    If item.IsParent AndAlso item.ModelID = item2.ParentID Then
                        'ParentIDに重複したモデルIDがあり、子機データの連動定義値が設定されていれば、3重管理NGエラー
                        If Not item.IsMulti Then
                            '処理状態:{0}が誤った値に上書きされました。またはレベル・収集区分が親機と子機で一致していません。
                            Throw New ApplicationException(String.Format(errorMessage, Me(1838), sRowStartNo + item2.No))

                        ElseIf Not item2.IsMulti Then
                            '処理状態:{0}が誤った値に上書きされました。またはレベル・収集区分が親機と子機で一致していません。
                            Throw New ApplicationException(String.Format(errorMessage, Me(1839), sRowStartNo + item2.No))

                        Else
                            ' Each child found this way adds one to the parent's childCount.
                            childCount += 1
                            If item.CentralAddress <> item2.CentralAddress Then
                                'IDが等しい物にはCentralAddressを共有させる
                                Throw New ApplicationException(String.Format(errorMessage, Me(1825, Me(1830)), sRowStartNo + item2.No))
                            End If
                            ' Comparing True with each inequality picks the first differing field
                            ' in order: floor, tenant, area, door lock, fire alarm, power meter.
                            Dim tErrorValue As Boolean = True
                            Dim errValue As Integer = 0
                            'FloorNoが違う
                            If tErrorValue = (item.FloorNo <> item2.FloorNo) Then
                                errValue = 1815
                                'TenantNoが違う
                            ElseIf tErrorValue = (item.TenantNo <> item2.TenantNo) Then
                                errValue = 1816
                            ElseIf tErrorValue = (item.AreaNo <> item2.AreaNo) Then
                                errValue = 1817
                            ElseIf tErrorValue = (item.DoorLockChannel <> item2.DoorLockChannel) Then
                                errValue = 1818
                            ElseIf tErrorValue = (item.FireAlarmChannel <> item2.FireAlarmChannel) Then
                                errValue = 1819
                            ElseIf tErrorValue = (item.PowerMeterChannel <> item2.PowerMeterChannel) Then
                                errValue = 1820
                            Else
                                errValue = 0
                            End If
                            If 0 < errValue Then
                                'レベル・収集区分で{0}は親機と子機で同一の設定にする必要があります。
                                Throw New ApplicationException(String.Format(errorMessage, Me(1825, Me(errValue)), sRowStartNo + item2.No))
                            End If
                        End If
                    End If

                    ' A child may not have other rows pointing at its ModelID; otherwise it sets
                    ' isMatchParentID when its ParentID matches another row's ModelID.
                    If Not item.IsParent AndAlso item.ModelID = item2.ParentID Then
                        '子機であれば、モデルIDと衝突する親IDが無いこと
                        '処理状態:{0}に既に登録されているモデルNoが指定されました。
                        Throw New ApplicationException(String.Format(errorMessage, Me(1835), sRowStartNo + item2.No))
                    ElseIf Not item.IsParent AndAlso item.ParentID = item2.ModelID Then
                        isMatchParentID = True
                    End If
                Next

                ' A child with no matching parent row fails, and the message quotes the ParentID
                ' it gave.
                If Not isMatchParentID Then
                    Throw New ApplicationException(String.Format(errorMessage, Me(1829, item.ParentID), sRowStartNo + item.No))
                End If

                ' Group types: 0 allows only a parent without children, 1 needs a parent with 1 to
                ' 7 children, 2 allows only children; other values are not checked.
                Select Case item.GroupType
                    Case 0 'グループ区分:AC
                        '親機の場合、childCountは0のみ許可
                        If childCount <> 0 Then
                            'グループ区分の設定をご確認下さい。
                            Throw New ApplicationException(String.Format(errorMessage, Me(1826), sRowStartNo + item.No))
                        End If

                    Case 1 'グループ区分:Magine
                        '子機が1～7台以外だった場合エラー
                        If childCount < 1 Then
                            'グループ区分の設定をご確認下さい。
                            Throw New ApplicationException(String.Format(errorMessage, Me(1826), sRowStartNo + item.No))
                        ElseIf childCount > 7 Then
                            'ラインに登録できる室内機の台数は{0}台までです。
                            Throw New ApplicationException(String.Format(errorMessage, Me(246), sRowStartNo + item.No))
                        End If

                    ' Any parent in group 2 fails, since a parent's count is 0 or more.
                    Case 2 'グループ区分:MulutiAirmomo
                        '室内機が-1(子機)以外だったらエラー
                        If childCount > -1 Then
                            'グループ区分の設定をご確認下さい。
                            Throw New ApplicationException(String.Format(errorMessage, Me(1826), sRowStartNo + item.No))
                        End If

                End Select
            Next

            '室外機登録数チェック
            For Each outdoorObj As OutdoorSetting In setting.OutdoorSettings
                ' Every registered outdoor unit must have at least one parent among its connected
                ' indoor units; the error names the row of the first connected unit.
                Dim indoorList As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(outdoorObj, False)
                Dim isNameOnly As Boolean = True
                For Each indoorObj As IndoorSetting In indoorList
                    If indoorObj.IsParent Then
                        isNameOnly = False
                    End If
                Next
                If isNameOnly Then
                    '処理状態:室外機選択エラー
                    Throw New ApplicationException(String.Format(errorMessage, Me(244), sRowStartNo + indoorList(0).No))
                End If
            Next

            ' Name limits are checked after all rows: at most 32 floors, 32 tenants and 64 areas,
            ' counting names added in this import.
            If setting.ZoneNameSetting.FloorNames.Count > FloorMaxNamesCm Then
                '{0}の最大登録数を超えています。設定された登録数を確認してください。
                Throw New ApplicationException(Me(1827, Me(1815)))
            End If
            If setting.ZoneNameSetting.TenantNames.Count > TenantMaxNamesCm Then
                '{0}の最大登録数を超えています。設定された登録数を確認してください。
                Throw New ApplicationException(Me(1827, Me(1816)))
            End If
            If setting.ZoneNameSetting.AreaNames.Count > AreaMaxNamesCm Then
                '{0}の最大登録数を超えています。設定された登録数を確認してください。
                Throw New ApplicationException(Me(1827, Me(1817)))
            End If

            '採番設定
            setting.OptionSetting.LastFloorNameNo = setting.ZoneNameSetting.FloorNames.Count
            setting.OptionSetting.LastTenantNameNo = setting.ZoneNameSetting.TenantNames.Count
            setting.OptionSetting.LastAreaNameNo = setting.ZoneNameSetting.AreaNames.Count
        End Sub

        ''' <summary>
        ''' 処理最大件数を返す(ProgressBar用)
        ''' </summary>
        Public Overrides Function GetMaxProcess() As Integer
            ' One progress step is allowed for each of the 128 rows the body loop visits, on top
            ' of the base manager's steps.
            Return MaxRowCm + MyBase.GetMaxProcess()
        End Function

#End Region

    End Class
End Namespace
