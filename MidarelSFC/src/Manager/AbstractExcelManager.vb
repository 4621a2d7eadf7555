' Base for Excel import and export managers. It holds the message source, system defaults, the
' format templates loaded at construction and the parameter data, and gives derived import code
' validation and conversion helpers. Export starts from the address-setting workbook, keeps only
' its address sheet, adds a Setting sheet stamped with the system type and saves the result;
' import is left to derived classes. Either can start on a thread-pool thread through a Begin
' method, which resets the step counter that SetProgress sends out as ProgressChanged. State and
' progress events go through SynchronizingObject when one is set; otherwise they run on the
' raising thread.
Option Strict On

Imports System.Net
Imports System.Text.RegularExpressions
Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility
Imports Midarel.Manager
Imports PSC.Framework.Util

''' <summary>
''' EXCEL取込、出力に関する操作オブジェクトの抽象クラス
''' </summary>
Namespace Manager
''' <summary>
''' Derived classes supply ImportTemplate and may use the protected checks, converters and progress
''' helpers; export needs nothing more from them.
''' </summary>
Public MustInherit Class AbstractExcelManager

#Region "定数定義"

    ''' <summary>
    '''  設定シート名
    ''' </summary>
    Private Const SettingSheet As String = "Setting"

    ''' <summary>
    '''  取込・出力書式シート名
    ''' </summary>
    Protected Const SheetFormatName As String = "ImportExcel"

    ''' <summary>
    '''  機種情報の設定行
    ''' </summary>
    Private Const SystemTypeRow As Integer = 0
    ''' <summary>
    '''  機種情報の設定列
    ''' </summary>
    Private Const SystemTypeColumn As Integer = 0

    ''' <summary>
    ''' Base step count returned by GetMaxProcess; an override can add its own steps to this number.
    ''' </summary>
    Private Const CommonProcessCount As Integer = 3I

#End Region

#Region "フィールド"

    ''' <summary>
    ''' メッセージ管理オブジェクト
    ''' </summary>
    Private _messageManager As PSC.Framework.UI.Forms.Control.MessageManager

    ''' <summary>
    ''' 既定値オブジェクト
    ''' </summary>
    Private _systemDefault As SystemModelDefault

    ''' <summary>
    ''' 書式テンプレートコレクションオブジェクト
    ''' </summary>
    Private _templateCollection As TemplateCollection

    ''' <summary>
    ''' パラメータオブジェクト
    ''' </summary>
    Private _parameter As Parameter

    ''' <summary>
    ''' 取り込みデータオブジェクト
    ''' </summary>
    Protected _settings As Settings

    ''' <summary>
    ''' 呼び出し元のスレッドにマーシャリングするオブジェクト
    ''' </summary>
    Private _synchronizingObject As System.ComponentModel.ISynchronizeInvoke

#End Region

    ''' <summary>
    '''  EXCEL書式のエンティティクラス
    ''' </summary>
    ''' <param name="messageManager">メッセージ管理オブジェクト</param>
    ''' <param name="systemDefault">システムの既定値設定クラス</param>
    Public Sub New(ByVal messageManager As PSC.Framework.UI.Forms.Control.MessageManager, ByVal systemDefault As SystemModelDefault, ByVal parameter As Parameter)
        _messageManager = messageManager
        _systemDefault = systemDefault

        ' The template file is read once here, so every import and export on this instance uses
        ' the same TemplateCollection; later edits to the file take effect only in a new manager.
        Dim tm As New TemplateManager
        _templateCollection = tm.Load(systemDefault.GetTemplateFullPath())

        _parameter = parameter
    End Sub

#Region "プロパティ"

    ''' <summary>
    ''' 指定されたメッセージを返します。
    ''' </summary>
    ''' <param name="no">メッセージ番号</param>
    ''' <returns>メッセージ本文</returns>
    Default Protected ReadOnly Property GetMessage(ByVal no As Integer) As String
        Get
            ' This is a default property, so the class can fetch message text by number with
            ' Me(1801); the overload below formats parameters into it, as in Me(1805, Me(1836)).
            Return _messageManager.GetMessage(no)
        End Get
    End Property

    ''' <summary>
    ''' 指定されたメッセージを返します。
    ''' </summary>
    ''' <param name="no">メッセージ番号</param>
    ''' <param name="array">メッセージパラメータ</param>
    ''' <returns>メッセージ本文</returns>
    Default Protected ReadOnly Property GetMessage(ByVal no As Integer, ByVal ParamArray array() As Object) As String
        Get
            Return _messageManager.GetMessage(no, array)
        End Get
    End Property

    ''' <summary>
    ''' 既定値オブジェクトを返します。
    ''' </summary>
    ''' <returns>既定値オブジェクト</returns>
    Protected ReadOnly Property SystemDefault() As SystemModelDefault
        Get
            Return _systemDefault
        End Get
    End Property

    ''' <summary>
    ''' テンプレートコレクションオブジェクトを返します。
    ''' </summary>
    ''' <returns>テンプレートコレクションオブジェクト</returns>
    Protected ReadOnly Property TemplateCollection() As TemplateCollection
        Get
            Return _templateCollection
        End Get
    End Property

    ''' <summary>
    ''' パラメータオブジェクトを返します。
    ''' </summary>
    ''' <returns>パラメータオブジェクト</returns>
    Protected ReadOnly Property Parameter() As Parameter
        Get
            Return _parameter
        End Get
    End Property

    ''' <summary>
    ''' 取り込んだファイルの設定オブジェクトを返します。
    ''' </summary>
    ''' <returns>設定オブジェクト</returns>
    Public ReadOnly Property GetSettings() As Settings
        Get
            ' This class never assigns _settings; the property returns whatever a derived import
            ' stored there.
            Return _settings
        End Get
    End Property

    ''' <summary>
    ''' 呼び出し元のスレッドにマーシャリングするオブジェクトのインターフェイスを取得または設定します
    ''' </summary>
    Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
        Get
            Return _synchronizingObject
        End Get
        Set(ByVal value As System.ComponentModel.ISynchronizeInvoke)
            ' When this is set, the On... methods post events through its BeginInvoke instead of
            ' calling handlers on the worker thread.
            _synchronizingObject = value
        End Set
    End Property

#End Region

#Region "ProcessStateChanged変更通知イベント"

    Private _processStateChanged As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler

    Public Custom Event ProcessStateChanged As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler
        AddHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler)
            ' Handlers are kept in one multicast delegate. Combine and Remove return new
            ' delegates, and removing the last handler leaves Nothing, which the On... methods
            ' test before raising.
            _processStateChanged = CType([Delegate].Combine(_processStateChanged, value), PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler)
        End AddHandler
        RemoveHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler)
            _processStateChanged = CType([Delegate].Remove(_processStateChanged, value), PSC.Framework.UI.Forms.Control.ProcessStateChangedEventHandler)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)
            ' This block runs only for RaiseEvent. The On... methods below call the delegate field
            ' directly so they can marshal the call.
            If _processStateChanged IsNot Nothing Then
                _processStateChanged.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

#End Region

#Region "ProgressChanged変更通知イベント"

    Private _progressChanged As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler

    Public Custom Event ProgressChanged As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler
        AddHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
            ' Same multicast storage as ProcessStateChanged.
            _progressChanged = CType([Delegate].Combine(_progressChanged, value), PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
        End AddHandler
        RemoveHandler(ByVal value As PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
            _progressChanged = CType([Delegate].Remove(_progressChanged, value), PSC.Framework.UI.Forms.Control.ProgressChangedEventHandler)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs)
            If _progressChanged IsNot Nothing Then
                _progressChanged.Invoke(sender, e)
            End If
        End RaiseEvent
    End Event

#End Region

#Region "メソッド"

#Region "抽象メソッド"

    ''' <summary>
    ''' 書式テンプレートにしたがって取込対象ファイルを読み込み、DBへ処理を行うメソッド
    ''' </summary>
    ''' <param name="openPath">取込ファイル名</param>
    Public MustOverride Sub ImportTemplate(ByVal openPath As String)

#End Region

    ''' <summary>
    ''' 隠蔽するデリゲート
    ''' </summary>
    ''' <param name="savePath">ファイル名</param>
    Private Delegate Sub ExportTemplateDelegate(ByVal savePath As String)

    ''' <summary>
    ''' 隠蔽するデリゲート
    ''' </summary>
    ''' <param name="openPath">ファイル名</param>
    Private Delegate Sub ImportTemplateDelegate(ByVal openPath As String)

    ''' <summary>
    ''' 非同期に書式テンプレートに従ってExcelファイルを出力します。
    ''' </summary>
    ''' <param name="savePath">ファイル名</param>
    Public Sub BeginExportTemplate(ByVal savePath As String)
        ' ExportTemplate runs on a thread-pool thread and this method returns at once.
        ' EndExportTemplate reports its end as ProcessStateChanged.
        Dim handler As New ExportTemplateDelegate(AddressOf ExportTemplate)
        _passProcess = 0
        ' The delegate itself is passed as the async state, so EndExportTemplate can call
        ' EndInvoke on the same instance that started the call.
        handler.BeginInvoke(savePath, AddressOf EndExportTemplate, handler)
    End Sub

    Private Sub EndExportTemplate(ByVal result As IAsyncResult)
        Try
            ' EndInvoke rethrows any exception from ExportTemplate here. A failure therefore
            ' becomes a Failed state that carries the exception instead of being dropped on the
            ' pool thread.
            DirectCast(result.AsyncState, ExportTemplateDelegate).EndInvoke(result)
            Me.OnProcessStateChange(PSC.Framework.UI.Forms.Control.ProcessState.Completed)
        Catch ex As Exception
            Me.OnProcessStateChange(PSC.Framework.UI.Forms.Control.ProcessState.Failed, ex)
        End Try
    End Sub

    ''' <summary>
    ''' 非同期に書式テンプレートに従ってExcelファイルを取り込みを行います。
    ''' </summary>
    ''' <param name="openPath">ファイル名</param>
    Public Sub BeginImportTemplate(ByVal openPath As String)
        Dim handler As New ImportTemplateDelegate(AddressOf ImportTemplate)
        _passProcess = 0
        ' No callback or state is passed, so nothing here calls EndInvoke or raises Completed or
        ' Failed; only ImportTemplate itself can report how the import ended.
        handler.BeginInvoke(openPath, Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' 書式テンプレートにしたがって出力するExcelファイルを保存するメソッド
    ''' </summary>
    ''' <param name="savePath">出力ファイル名</param>
    Public Sub ExportTemplate(ByVal savePath As String)
        ' アドレス設定エクセルの読込み
        Using excel As New ExcelController
            ' The loaded workbook is only the starting point; the finished copy is written to
            ' savePath by Save below.
            excel.Load(_systemDefault.GetAddressFullPath)
            ' Names are collected first and deleted in a second loop, because deleting inside the
            ' index loop would shift the indexes still to be visited.
            Dim sheetNames As New List(Of String)
            Dim i As Integer
            '　出力しないシート
            For i = 0 To excel.MaxSheets - 1
                ' Selecting a sheet by index and taking the string form of Sheet gives the name
                ' that is compared with AddressSheetName.
                excel.Sheet = i
                If excel.Sheet.ToString = _systemDefault.AddressSheetName Then Continue For
                sheetNames.Add(excel.Sheet.ToString)
            Next
            ' シート削除
            For Each sheetName As String In sheetNames
                excel.DeleteSheet(sheetName)
            Next
            ' 設定シートの追加
            excel.AddSheet(SettingSheet, True)
            ' 機種情報の設定
            excel.SetValue(SystemTypeColumn, SystemTypeRow, _systemDefault.SystemType.ToString)
            ' エクセルファイルの保存
            excel.Save(savePath)
        End Using
    End Sub

    ''' <summary>
    ''' 設定シートの書式をチェック
    ''' </summary>
    ''' <param name="excel"></param>
    Protected Sub CheckSheetSetting(ByVal excel As ExcelController)
        ' シートの存在チェック
        If Not excel.ExistsSheet(_systemDefault.AddressSheetName) Then
            ' Every failure in this method uses message 1801. The user sees the same text whether
            ' the sheet, the first-cell value or the type code is wrong.
            Throw New ApplicationException(Me(1801))
        End If

        ' 書式のセットアップ
        excel.Sheet = _systemDefault.AddressSheetName
        ' The first cell (column 0, row 0) of the address sheet lists the system type codes the
        ' workbook is valid for. Selecting the sheet first also leaves it active for the caller.
        Dim value As Object = excel.GetValue(0, 0)
        If value Is Nothing Then
            Throw New ApplicationException(Me(1801))
        End If
        Dim types() As String = value.ToString.Split(","c)
        ' The comma list in cell A1 may be in any order. Entries are not trimmed, so "1,2,5" matches
        ' system type 2 but "1, 2" does not.
        If Array.IndexOf(types, Convert.ToInt32(_systemDefault.SystemType).ToString) < 0 Then
            ' 機種のシートでチェック
            If Array.IndexOf(types, SettingUtility.GetSystemServerType(_systemDefault.SystemType, _systemDefault.ServerType).ToString) < 0 Then
                ' Example: a SystemType with value 2 passes when the list contains "2". If it does
                ' not, the code from GetSystemServerType for this system and server type must be
                ' in the list.
                Throw New ApplicationException(Me(1801))
            End If
        End If
    End Sub

    ''' <summary>
    '''  書式のヘッダー部情報を取得する
    ''' </summary>
    ''' <param name="excel"></param>
    ''' <param name="setting"></param>
    ''' <param name="template"></param>
    Protected Sub GetCheckHeader(ByVal excel As ExcelController, ByVal setting As Settings, ByVal template As TemplateEntity)
        ' This call sends the step message without counting. The SetProgress() call at the end
        ' counts the whole header pass as one step.
        SetProgress(Me(107))
        '　アドレス設定情報の取込・出力可能行数を取得
        Dim maxRows As Integer = Convert.ToInt32(template.GetTemplateValue(FormatAreas.Header, "-1"))
        '　ヘッダー情報の取込・出力
        For Each format As FormatEntity In template.Items
            ' ヘッダー位置の設定値がある場合、取得
            If format.Area = FormatAreas.Header Then
                If String.IsNullOrEmpty(format.Column) Then Continue For
                Dim col As Integer = Convert.ToInt32(format.Column)
                ' maxRows, taken from the header template entry above, is used as the row for
                ' every header cell; each format's Column gives the column. Empty cells are
                ' skipped, so a missing header item leaves that field of setting as it was.
                Dim value As Object = excel.GetValue(col, maxRows)
                If value Is Nothing Then Continue For
                Dim buffer As String = format.Value
                Dim sp() As String = Nothing
                ' The format value has the form "kind,target": "ipaddress,bacnet" gives buffer
                ' "ipaddress" and sp(1) "bacnet". The test is > 0, so a value that starts with a
                ' comma is not split.
                If buffer.IndexOf(",") > 0 Then
                    sp = buffer.Split(","c)
                    buffer = sp(0)
                End If
                Select Case buffer.ToLowerInvariant
                    Case "system"
                        Select Case sp(1).ToLowerInvariant
                            Case "buildingname"
                                Dim checkName As String = value.ToString
                                Dim errNo As Integer = CheckInputString(checkName, format)
                                ' CheckInputString returns a message number, with 0 meaning pass;
                                ' the error text is that message with message 1803 formatted into
                                ' it.
                                If errNo > 0 Then Throw New ApplicationException(Me(errNo, Me(1803)))
                                setting.SystemSetting.BuildingName = checkName
                            Case "controllerno"
                                Dim no As Integer = 0
                                If Not Integer.TryParse(value.ToString, no) Then Throw New ApplicationException(Me(1805, Me(1836)))
                                ' The accepted range is 1 to 5, checked before the cast to
                                ' ControllerNoTypes. "0", "6" and non-numbers all raise message
                                ' 1805 with 1836.
                                If no < 1 OrElse no > 5 Then Throw New ApplicationException(Me(1805, Me(1836)))
                                setting.SystemSetting.ControllerNo = CType(no, ControllerNoTypes)
                        End Select
                    Case "ipaddress"
                        Dim name As String = value.ToString
                        Dim ipChecker As New Regex("\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}")
                        If Not (ipChecker.IsMatch(name) AndAlso IPAddress.TryParse(name, Nothing)) Then Throw New ApplicationException(Me(1804))
                        ' Any target other than compliant or bacnet is ignored once the address
                        ' has passed validation.
                        Select Case sp(1).ToLowerInvariant
                            Case "compliant"
                                setting.CompliantSetting.IPAddress = name
                            Case "bacnet"
                                setting.BACnetServerSetting.IPAddress = name
                        End Select
                End Select
            End If
        Next
        SetProgress()
    End Sub

    ''' <summary>
    ''' アドレスが中央管理アドレスになっているかのチェック
    ''' </summary>
    ''' <param name="excel"></param>
    ''' <param name="template"></param>
    ''' <param name="startRow"></param>
    ''' <param name="maxRow"></param>
    ''' <param name="startColumn"></param>
    ''' <param name="maxColumn"></param>
    ''' <returns></returns>
    Protected Function CheckCentralAddressColumn(ByVal excel As ExcelController, _
                                                 ByVal template As TemplateEntity, _
                                                 ByVal startRow As Integer, ByVal maxRow As Integer, _
                                                 ByVal startColumn As Integer, ByVal maxColumn As Integer) As Boolean
        ' The value -1 means no central-address item was found, and the method then returns False.
        Dim addressCol As Integer = -1
        ' 中央管理アドレスの算出
        For itemNo As Integer = 0 To maxColumn - 1
            ' Items are looked up by the numbers "0" to maxColumn-1, and the first one whose value
            ' is centraladdress is used.
            Dim format As FormatEntity = template.GetTemplate(FormatAreas.Item, itemNo.ToString)
            If format.Value.ToLowerInvariant = "centraladdress" Then
                ' Integer.TryParse writes 0 when Column is not a number, so in that case column
                ' offset 0 is checked.
                Integer.TryParse(format.Column, addressCol)
                Exit For
            End If
        Next
        If addressCol < 0 Then Return False
        ' 中央管理アドレスに値が入っているとチェック
        For row As Integer = startRow To startRow + maxRow - 1
            ' The column is relative to startColumn. Example: with startColumn 2, addressCol 3,
            ' startRow 5 and maxRow 3, the method reads column 5 in rows 5, 6 and 7 and returns
            ' True at the first non-empty value.
            Dim value As Object = excel.GetValue(startColumn + addressCol, row)
            If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value.ToString) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' インターフェースアドレスのチェック
    ''' </summary>
    ''' <param name="address">アドレス</param>
    ''' <returns>td:OK</returns>
    Protected Function CheckInterfaceAddress(ByVal address As String) As Boolean
        ' The pattern is anchored: digits, one hyphen, digits and nothing else. "1-12" passes,
        ' while "1-", "-3", "1-2-3" and " 1-2" fail. The captured groups are not used.
        Dim addressChecker As New Regex("^(\d+)-(\d+)$")
        Dim match As Match = addressChecker.Match(address)
        If Not match.Success Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 文字列のチェックの結果を返します。
    ''' </summary>
    ''' <param name="checkName">チェックする文字列</param>
    ''' <param name="format">書式定義オブジェクト</param>
    ''' <returns>0の時、チェックOK</returns>
    Protected Function CheckInputString(ByVal checkName As String, ByVal format As FormatEntity) As Integer
        ' バイト数のチェック
        Dim nameBytes As Integer = System.Text.Encoding.UTF8.GetByteCount(checkName)
        ' The limit counts UTF-8 bytes, not characters: ten characters of 3 bytes each count as 30
        ' and fail a SubValue(0) of "20". With no SubValue the length check is skipped. The checks
        ' run in order, so the number from the first failure is returned.
        If format.SubValue.Count >= 1 AndAlso nameBytes > Convert.ToInt32(format.SubValue(0)) Then
            Return 1802
        End If
        ' 使用禁止文字のチェック
        If StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, checkName, SystemDefault.SystemType) Then Return 208
        ' 空白文字列チェック
        If String.IsNullOrEmpty(checkName.Trim) Then Return 238
        ' The return values are message numbers the caller passes to Me(...): 1802 for too many
        ' bytes, 208 for an excluded character and 238 for a blank or whitespace-only string.
        Return 0
    End Function

    ''' <summary>
    ''' 室外設定オブジェクトを設定します。
    ''' </summary>
    ''' <param name="outdoor">室外設定オブジェクト</param>
    ''' <returns>TRUE:成功</returns>
    Protected Function SetOutdoorSetting(ByVal outdoor As OutdoorSetting) As Boolean
        '　定型室外情報検索用辞書
        Static outdoorDic As New Dictionary(Of String, OutdoorSetting)
        ' 定型室外情報オブジェクトに必要情報を設定
        Dim tmpOutdoor As New OutdoorSetting
        ' outdoorDic is a Static local, so each instance keeps every resolved combined-model name
        ' between calls. A cache hit skips both the search and the multi-unit check.
        tmpOutdoor.CombinatedModel = outdoor.CombinatedModel
        ' compilationOutdoor refers to the same new object as tmpOutdoor. That object, not the
        ' caller's, is what gets cached.
        Dim compilationOutdoor As OutdoorSetting = tmpOutdoor
        Dim result As Boolean = False
        ' 辞書をチェックし、該当データが無ければチェックを行う
        If outdoorDic.ContainsKey(compilationOutdoor.CombinatedModel) Then
            Dim tmp As OutdoorSetting = outdoorDic.Item(compilationOutdoor.CombinatedModel)
            outdoor.ModelName = tmp.ModelName
            outdoor.CapacityNo = tmp.CapacityNo
            outdoor.UnitType = tmp.UnitType
            result = True
        Else
            ' 定型室外検索無し
            For Each outdoorModel As OutdoorModel In Parameter.EquipmentEntity.Outdoor
                For Each capacity As OutdoorCapacity In outdoorModel.Capacity
                    ' 複合室外名称
                    If capacity.Name.Equals(compilationOutdoor.CombinatedModel, StringComparison.Ordinal) Then
                        compilationOutdoor.ModelName = capacity.Name
                        compilationOutdoor.CapacityNo = capacity.No
                        compilationOutdoor.UnitType = capacity.UnitType
                        ' マルチ接続可能室外機種かのチェック（ユニット長エラーが発生するため）
                        If compilationOutdoor.IsMulti AndAlso Not SystemDefault.ConnectableOutdoorUnit.Contains(capacity.UnitType) Then
                            ' A rejected model is not cached, so the same name is searched again
                            ' on every call.
                            Return False
                        Else
                            ' Add cannot hit a duplicate key, because this branch runs only when
                            ' the key was absent.
                            outdoorDic.Add(compilationOutdoor.CombinatedModel, compilationOutdoor)
                            outdoor.ModelName = compilationOutdoor.ModelName
                            outdoor.CapacityNo = compilationOutdoor.CapacityNo
                            outdoor.UnitType = compilationOutdoor.UnitType
                            result = True
                            Exit For
                        End If
                    End If
                Next
                ' result stays False when no capacity name matches, and the caller's outdoor
                ' object is left unchanged.
                If result Then Exit For
            Next
        End If
        ' 結果を返す
        Return result
    End Function

    ''' <summary>
    ''' 室内設定をチェックし、設定可能な場合設定します。
    ''' </summary>
    ''' <param name="indoor">チェックする室内設定オブジェクト</param>
    ''' <param name="outdoorUnitNo">室外機接続可能台数</param>
    ''' <returns>TRUE:成功</returns>
    Protected Function SetIndoorSetting(ByVal indoor As IndoorSetting, ByRef outdoorUnitNo As Integer) As Boolean
        '　定型室内情報検索用辞書
        Static indoorDic As New Dictionary(Of String, IndoorSetting)
        ' 定型室内情報オブジェクトに必要情報を設定
        Dim tmpIndoor As New IndoorSetting
        tmpIndoor.ModelName = indoor.ModelName
        Dim compilationIndoor As IndoorSetting = tmpIndoor
        Dim result As Boolean = False
        ' indoorDic works like outdoorDic, keyed by model name, and a hit also restores
        ' outdoorUnitNo from the cached entry.
        If indoorDic.ContainsKey(compilationIndoor.ModelName) Then
            Dim tmp As IndoorSetting = indoorDic.Item(compilationIndoor.ModelName)
            indoor.ModelType = tmp.ModelType
            indoor.CapacityNo = tmp.CapacityNo
            indoor.UnitType = tmp.UnitType
            outdoorUnitNo = tmp.OutdoorUnitNo
            result = True
        Else
            ' 定型室内検索無し
            For Each indoorModel As IndoorModel In Parameter.EquipmentEntity.Indoor
                For Each cap As IndoorCapacity In indoorModel.Capacity
                    ' 室内名称
                    If cap.Name.Equals(compilationIndoor.ModelName, StringComparison.Ordinal) Then
                        ' Enum.GetValues returns the values in ascending order. The lowest value
                        ' that is connectable and whose bits are all set in cap.UnitType is
                        ' therefore chosen. Example: with cap.UnitType 5 and candidates 1, 2 and
                        ' 4, value 1 is picked; 2 fails because 5 And 2 is 0.
                        For Each unitTypeValue As UnitTypes In System.Enum.GetValues(GetType(UnitTypes))
                            ' 接続可能か、またその条件に一致しているかのチェック
                            If SystemDefault.ConnectableIndoorUnit.Contains(unitTypeValue) AndAlso (cap.UnitType And unitTypeValue) = unitTypeValue Then
                                ' 接続可能型式かのチェック
                                If SystemDefault.ConnectableIndoorModel.Contains(CType(indoorModel.No, ModelTypes)) Then
                                    ' The entry is cached and the caller's indoor and
                                    ' outdoorUnitNo are filled only when the model number, cast to
                                    ' ModelTypes, is in ConnectableIndoorModel.
                                    compilationIndoor.ModelType = CType(indoorModel.No, ModelTypes)
                                    compilationIndoor.CapacityNo = cap.No
                                    compilationIndoor.UnitType = unitTypeValue
                                    compilationIndoor.OutdoorUnitNo = cap.OutdoorNo
                                    indoorDic.Add(compilationIndoor.ModelName, compilationIndoor)
                                    indoor.ModelType = compilationIndoor.ModelType
                                    indoor.CapacityNo = compilationIndoor.CapacityNo
                                    indoor.UnitType = compilationIndoor.UnitType
                                    outdoorUnitNo = compilationIndoor.OutdoorUnitNo
                                End If
                                ' The first connectable unit type ends the scan, whether or not
                                ' the model check passed.
                                Exit For
                            End If
                        Next
                        result = True
                        Exit For
                    End If
                Next
                If result Then Exit For
            Next
        End If
        ' 結果を返す
        Return result
    End Function

    ''' <summary>
    ''' データ型、特殊処理対象エントリに関する値の変換を行います。
    ''' </summary>
    ''' <param name="parameter">文字列</param>
    ''' <param name="type">記述型</param>
    ''' <returns>変換後の値</returns>
    Protected Function ConvertValue(ByVal parameter As String, ByVal type As String) As Object
        Dim condition As String = String.Empty
        ' The type text may carry a condition after a comma: "integer,hex" gives type "integer"
        ' and condition "hex". Any parts after the second comma are dropped.
        If type.IndexOf(","c) >= 0 Then
            Dim sp As String() = type.Split(","c)
            type = sp(0)
            condition = sp(1)
        End If
        Return ConvertValue(parameter, type, condition)
    End Function

    ''' <summary>
    ''' データ型、特殊処理対象エントリに関する値の変換を行います。（オーバーロード）
    ''' </summary>
    ''' <param name="parameter">文字列</param>
    ''' <param name="type">記述型</param>
    ''' <param name="condition">カンマ区切りの変換式</param>
    ''' <returns>変換後の値</returns>
    Private Function ConvertValue(ByVal parameter As String, ByVal type As String, ByVal condition As String) As Object
        Dim result As Object = Nothing
        ' A parse failure gives the type's default: False, 0, 0L, 0.0 or DateTime.MinValue. An
        ' unknown type name returns Nothing. Only "integer" looks at the condition.
        Select Case type.ToLowerInvariant
            Case "boolean"
                Dim value As Boolean = False
                Boolean.TryParse(parameter, value)
                result = value
            Case "integer"
                If condition.ToLowerInvariant.Equals("hex") Then
                    ' Hex conversion is left to NumberUtils; "hex" is the only condition
                    ' recognised.
                    result = NumberUtils.HexStringToInteger(parameter)
                Else
                    Dim value As Integer = 0
                    Integer.TryParse(parameter, value)
                    result = value
                End If
            Case "long"
                Dim value As Long = 0L
                Long.TryParse(parameter, value)
                result = value
            Case "double"
                Dim value As Double = 0R
                Double.TryParse(parameter, value)
                result = value
            Case "datetime"
                Dim value As DateTime = DateTime.MinValue
                DateTime.TryParse(parameter, value)
                result = value
            Case "string"
                result = parameter
        End Select
        Return result
    End Function


    ''' <summary>
    ''' 処理可能なプロセスの最大数を返します。
    ''' </summary>
    ''' <returns>プロセスの最大数</returns>
    Public Overridable Function GetMaxProcess() As Integer
        '　共通処理分（3個）が最低処理される
        Return CommonProcessCount
    End Function

    ''' <summary>
    ''' 共通の進捗状態の通知
    ''' </summary>
    Private _passProcess As Integer

#Region "SetProgress"

    ''' <summary>
    ''' 進捗状態を通知します。
    ''' </summary>
    Protected Sub SetProgress()
        SetProgress(String.Empty, True)
    End Sub

    ''' <summary>
    ''' 進捗状態を通知します。
    ''' </summary>
    Protected Sub SetProgress(ByVal message As String)
        SetProgress(message, False)
    End Sub

    ''' <summary>
    ''' 進捗状態を通知します。
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Protected Sub SetProgress(ByVal message As String, ByVal countUp As Boolean)
        ' _passProcess is reset when a Begin method starts a run. The value passed on as
        ' "percentage" is this step count.
        If countUp Then _passProcess += 1
        ' Without countUp the same step number is sent again with the new message, so a display
        ' can update its text without moving forward.
        OnProgressChange(_passProcess, message)
    End Sub

#End Region

#Region "イベントをコールするメソッド"

    ''' <summary>
    ''' 処理ステータスの変更が発生した際に発生するイベントを呼び出します
    ''' </summary>
    ''' <param name="state">新しい状態</param>
    Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState)
        ' All overloads end in the EventArgs form, so overriding that one changes how every state
        ' event is sent.
        OnProcessStateChange(state, String.Empty)
    End Sub

    ''' <summary>
    ''' 処理ステータスの変更が発生した際に発生するイベントを呼び出します
    ''' </summary>
    ''' <param name="state">新しい状態</param>
    ''' <param name="message">メッセージ</param>
    Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal message As String)
        OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message))
    End Sub

    ''' <summary>
    ''' 処理ステータスの変更が発生した際に発生するイベントを呼び出します
    ''' </summary>
    ''' <param name="state">新しい状態</param>
    ''' <param name="ex">例外オブジェクト</param>
    Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal ex As Exception)
        OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, ex))
    End Sub

    ''' <summary>
    ''' 処理ステータスの変更が発生した際に発生するイベントを呼び出します
    ''' </summary>
    ''' <param name="state">新しい状態</param>
    ''' <param name="message">メッセージ</param>
    ''' <param name="ex">例外オブジェクト</param>
    Protected Overridable Sub OnProcessStateChange(ByVal state As PSC.Framework.UI.Forms.Control.ProcessState, ByVal message As String, ByVal ex As Exception)
        OnProcessStateChange(New PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs(state, message, ex))
    End Sub

    ''' <summary>
    ''' 処理ステータスの変更が発生した際に発生するイベントを呼び出します
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overridable Sub OnProcessStateChange(ByVal e As PSC.Framework.UI.Forms.Control.ProcessStateChangedEventArgs)
        ' With no handler there is nothing to send, so no marshalling happens either.
        If _processStateChanged Is Nothing Then Exit Sub
        If (Not (Me.SynchronizingObject) Is Nothing) Then
            ' BeginInvoke posts the call and returns at once, so the worker thread does not wait
            ' for UI handlers. Without a sync object the handlers run on the calling thread, which
            ' for the Begin methods is a pool thread.
            Me.SynchronizingObject.BeginInvoke(_processStateChanged, New Object() {Me, e})
        Else
            _processStateChanged.Invoke(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' 処理の進捗状態の変更が発生した際に発生するイベントを呼び出します
    ''' </summary>
    ''' <param name="percentage">パーセント値</param>
    Protected Overridable Sub OnProgressChange(ByVal percentage As Integer)
        ' These overloads end in the EventArgs form, in the same way as the state overloads.
        OnProgressChange(percentage, String.Empty)
    End Sub

    ''' <summary>
    ''' 処理の進捗状態の変更が発生した際に発生するイベントを呼び出します
    ''' </summary>
    ''' <param name="percentage">パーセント値</param>
    ''' <param name="message">メッセージ</param>
    Protected Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
        OnProgressChange(New PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs(percentage, message))
    End Sub

    ''' <summary>
    ''' 処理の進捗状態の変更が発生した際に発生するイベントを呼び出します
    ''' </summary>
    ''' <param name="e">イベントオブジェクト</param>
    Protected Overridable Sub OnProgressChange(ByVal e As PSC.Framework.UI.Forms.Control.ProgressChangedEventArgs)
        ' The same marshalling rule as OnProcessStateChange applies.
        If _progressChanged Is Nothing Then Exit Sub
        If (Not (Me.SynchronizingObject) Is Nothing) Then
            Me.SynchronizingObject.BeginInvoke(_progressChanged, New Object() {Me, e})
        Else
            _progressChanged.Invoke(Me, e)
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
