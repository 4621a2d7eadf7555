' Converts a saved settings file from one model to another and saves the result under a new path.
' Convert validates the paths and both models, and ConvertSetting reads the file through
' SettingManager and stamps the destination model's number and server type. SetInitialValue then
' fills in defaults for features the destination model offers, and SetInitialControlObjects and
' SetInitialControlModels cover only the features the source model lacked. The converted Settings
' are written with a second SettingManager, and the destination path is added to the file history
' of the Parameter held by the controller.
Option Explicit On
Option Strict On

Imports Midarel.SFC.Entity.Initial

Namespace Controller
    ''' <summary>
    ''' 変換コントローラー
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ConvertController

        ''' <summary>
        ''' パラメータプロパティ
        ''' </summary>
        Private ReadOnly _parameter As Entity.Parameter

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="parameter">パラメータ</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal parameter As Entity.Parameter)
            'パラメータを取得
            If parameter Is Nothing Then
                ' A Parameter is required because Convert records each written file in its project
                ' history.
                Throw New ArgumentNullException("parameter")
            End If
            _parameter = parameter
        End Sub

        ''' <summary>
        ''' 変換処理を行います。
        ''' </summary>
        ''' <param name="sourceFilePath">変換元ファイルパス</param>
        ''' <param name="sourceModel">変換元モデル</param>
        ''' <param name="destinationFilePath">変換先ファイルパス</param>
        ''' <param name="destinationModel">変換先モデル</param>
        ''' <remarks></remarks>
        Public Sub Convert(ByVal sourceFilePath As String, ByVal sourceModel As Entity.CorrespondenceModel, ByVal destinationFilePath As String, ByVal destinationModel As Entity.CorrespondenceModel)
            ' The checks run in this order, so a missing source file is reported before any
            ' problem with the destination or the models.
            If System.IO.File.Exists(sourceFilePath) = False Then
                Throw New System.IO.FileNotFoundException("変換元ファイルが見つかりませんでした。", sourceFilePath)
            End If
            If String.IsNullOrEmpty(destinationFilePath) Then
                Throw New ArgumentException("変換先ファイルが指定されていません。", "destinationFilePath")
            End If
            ' Paths are compared case-insensitively, so "A.SET" and "a.set" in the same folder are
            ' treated as the same file.
            If sourceFilePath.ToUpperInvariant() = destinationFilePath.ToUpperInvariant() Then
                Throw New ArgumentException("変換元と変換先が同じです。")
            End If
            If destinationModel Is Nothing Then
                Throw New ArgumentNullException("destinationModel")
            End If
            ' Convertion is a bit set and the destination model must include the Destination bit;
            ' a model marked only with Source gives 0 here and is refused.
            If (destinationModel.DefaultSetting.Convertion And ConvertionUses.Destination) <> ConvertionUses.Destination Then
                Throw New ArgumentException(String.Format("{0} は変換可能なモデルではありません。", destinationModel.ModelName), "destinationModel")
            End If
            If sourceModel Is Nothing Then
                Throw New ArgumentNullException("sourceModel")
            End If
            ' Likewise the source model must include the Source bit, and a model with both bits
            ' passes either test.
            If (sourceModel.DefaultSetting.Convertion And ConvertionUses.Source) <> ConvertionUses.Source Then
                Throw New ArgumentException(String.Format("{0} は変換可能なモデルではありません。", sourceModel.ModelName), "sourceModel")
            End If

            ' Conversion is done before Write is called, so a failure here throws before anything
            ' is saved by this method.
            Dim settings As Midarel.Entity.Settings = ConvertSetting(sourceFilePath, sourceModel, destinationModel)

            Dim settingManager As New Manager.SettingManager()
            ' The history entry is added only after Write returns, so a failed write leaves the
            ' history unchanged.
            settingManager.Write(destinationFilePath, settings)

            'ファイル履歴を更新
            _parameter.ProjectEntity.HistoryCollection.AddFileHistory(destinationFilePath, settings)
        End Sub

#Region "private method"

        ''' <summary>
        ''' 設定変換処理
        ''' </summary>
        ''' <param name="sourceFilePath">変換元ファイルパス</param>
        ''' <param name="sourceModel">変換元モデル</param>
        ''' <param name="destinationModel">変換先モデル</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ConvertSetting(ByVal sourceFilePath As String, ByVal sourceModel As Entity.CorrespondenceModel, ByVal destinationModel As Entity.CorrespondenceModel) As Midarel.Entity.Settings
            'ファイルからSettingsオブジェクトに変換
            Dim settingManager As New Manager.SettingManager()
            ' The settings read from the source file are modified in place and returned as the
            ' converted result.
            Dim settings As Midarel.Entity.Settings = settingManager.Read(sourceFilePath)

            'システム設定にモデルNo / サーバータイプを設定
            settings.SystemModelNo = destinationModel.No
            ' Model number and server type are set before SetInitialValue because the later steps
            ' build their default values from settings.ServerType.
            settings.ServerType = destinationModel.TargetServerType

            'その他の初期値を設定
            SetInitialValue(settings, sourceModel, destinationModel)

            Return settings
        End Function

        ''' <summary>
        ''' 設定初期値設定
        ''' </summary>
        ''' <param name="settings">設定</param>
        ''' <param name="sourceModel">変換元モデル</param>
        ''' <param name="destinationModel">変換先モデル</param>
        ''' <remarks></remarks>
        Private Sub SetInitialValue(ByVal settings As Midarel.Entity.Settings, ByVal sourceModel As Entity.CorrespondenceModel, ByVal destinationModel As Entity.CorrespondenceModel)
            'グラフ最大・最小値
            If destinationModel.DefaultSetting.AllowSettingGraph = True Then
                ' The graph limits come from the temperature unit already stored in the converted
                ' settings, and are set only for models that allow graph settings.
                settings.SystemSetting.TemperatureGraphDisplayMinimum = Utility.TemperatureUtility.GetGraphDisplayMinimum(settings.SystemSetting.TemperatureUnit)
                settings.SystemSetting.TemperatureGraphDisplayMaximum = Utility.TemperatureUtility.GetGraphDisplayMaximum(settings.SystemSetting.TemperatureUnit)
            End If
            'WEBリブート
            If destinationModel.DefaultSetting.NeedWebReboot = True Then
                ' The reboot time gets SettingUtility's default only for models that need a web
                ' reboot; other models keep the value read from the file.
                settings.SystemSetting.WebRebootTime = Utility.SettingUtility.WebRebootDefaultTime
            End If

            '筐体初期値設定
            SetInitialControlObjects(settings, sourceModel, destinationModel)

            'コントロールモデル初期値設定
            SetInitialControlModels(settings, sourceModel, destinationModel)
        End Sub

        ''' <summary>
        ''' 筐体初期値設定
        ''' </summary>
        ''' <param name="settings">設定クラス</param>
        ''' <param name="sourceModel">変換元モデル</param>
        ''' <param name="destinationModel">変換先モデル</param>
        ''' <remarks></remarks>
        Private Sub SetInitialControlObjects(ByVal settings As Midarel.Entity.Settings, ByVal sourceModel As Entity.CorrespondenceModel, ByVal destinationModel As Entity.CorrespondenceModel)
            ' A throwaway Settings with the same system type and server type, initialized to
            ' defaults, supplies the entities copied in below.
            Dim initialSetting As Midarel.Entity.Settings = New Midarel.Entity.Settings(settings.SystemType)
            initialSetting.ServerType = settings.ServerType
            Utility.SettingUtility.InitializeSystemSetting(initialSetting)

            ' Replaces the converted settings' entity of the given type with the template's
            ' entity; when the converted settings hold no entity of that type, FindIndex returns
            ' -1 and nothing is added.
            Dim setObjectToSettings = Sub(targetType As ControlObjects)
                                          Dim index As Integer = settings.ControlCommunicationSetting.Objects.FindIndex(Function(x As Midarel.Entity.ControlObjectEntity) x.Objects = targetType)
                                          If index > -1 Then
                                              settings.ControlCommunicationSetting.Objects(index) = initialSetting.ControlCommunicationSetting.Objects.Find(Function(x As Midarel.Entity.ControlObjectEntity) x.Objects = targetType)
                                          End If
                                      End Sub

            '換気運転モード統合
            If destinationModel.DefaultSetting.AllowControlObjectVentilationMode = True _
            AndAlso sourceModel.DefaultSetting.AllowControlObjectVentilationMode = False Then
                ' Each pair is reset only when the destination model allows the feature and the
                ' source did not, so values for features the source already had are kept as read.
                setObjectToSettings(ControlObjects.VentilationMode)
                setObjectToSettings(ControlObjects.VentilationStatus)
            End If
            '換気容量統合
            If destinationModel.DefaultSetting.AllowControlObjectVentilationCapacity = True _
            AndAlso sourceModel.DefaultSetting.AllowControlObjectVentilationCapacity = False Then
                setObjectToSettings(ControlObjects.VentilationCapacity)
                setObjectToSettings(ControlObjects.VentilationCapacityStatus)
            End If
            '換気状態統合
            If destinationModel.DefaultSetting.AllowControlObjectVentilationOperation = True _
            AndAlso sourceModel.DefaultSetting.AllowControlObjectVentilationOperation = False Then
                setObjectToSettings(ControlObjects.AccumulatedTimeFilterTime)
                setObjectToSettings(ControlObjects.CentralizedLockVMode)
            End If
        End Sub

        ''' <summary>
        ''' コントロールモデル初期値設定
        ''' </summary>
        ''' <param name="settings">設定クラス</param>
        ''' <param name="sourceModel">変換元モデル</param>
        ''' <param name="destinationModel">変換先モデル</param>
        ''' <remarks></remarks>
        Private Sub SetInitialControlModels(ByVal settings As Midarel.Entity.Settings, ByVal sourceModel As Entity.CorrespondenceModel, ByVal destinationModel As Entity.CorrespondenceModel)
            '利用可能な制御モデルがない場合
            If destinationModel.DefaultSetting.EnableControlModels = AllowControlModels.None Then
                ' A destination model with no control models needs no control-model defaults.
                Exit Sub
            End If

            '新しく利用可能になる制御モデルを取得する
            Dim setModels As AllowControlModels = AllowControlModels.None
            ' Each flag that the destination enables and the source lacks is added: destination
            ' AirCapacityMulti Or VentilationMode with source VentilationMode yields
            ' AirCapacityMulti alone. None is 0, so it always passes the first test and fails the
            ' second, and it is never added.
            For Each controlModel As AllowControlModels In [Enum].GetValues(GetType(AllowControlModels))
                '該当の制御モデルが変換先で利用できて、変換元では利用できない場合のみtrue
                If (destinationModel.DefaultSetting.EnableControlModels And controlModel) = controlModel _
                AndAlso (sourceModel.DefaultSetting.EnableControlModels And controlModel) <> controlModel Then
                    setModels = setModels Or controlModel
                End If
            Next
            '該当の制御モデルがない場合
            If setModels = AllowControlModels.None Then
                ' There is nothing new to initialize, so the indoor units are left untouched.
                Exit Sub
            End If

            '親機に対して制御モデル初期値を設定
            For Each indoor As Midarel.Entity.IndoorSetting In settings.ZoneSetting.GetIndoorList()
                ' Only indoor units with ParentID 0 get defaults, and all others are skipped.
                If indoor.ParentID <> 0 Then
                    Continue For
                End If
                ' A full default entity is built for each unit, but only the fields of the newly
                ' enabled models are copied, leaving every other converted value as read.
                Dim setting As Midarel.Entity.ControlModeEntity = Utility.SettingUtility.InitializeControlModeEntity(indoor, settings.SystemSetting.TemperatureUnit, settings.ServerType)
                ' Each model is tested as a separate flag, so several groups can be copied for the
                ' same unit.
                If (setModels And AllowControlModels.AirCapacityMulti) = AllowControlModels.AirCapacityMulti Then
                    indoor.ControlLink.Mode.AirCapacityAuto = setting.AirCapacityAuto
                    indoor.ControlLink.Mode.AirCapacityHH = setting.AirCapacityHH
                    indoor.ControlLink.Mode.AirCapacityHP = setting.AirCapacityHP
                    indoor.ControlLink.Mode.AirCapacityLP = setting.AirCapacityLP
                    indoor.ControlLink.Mode.AirCapacityH = setting.AirCapacityH
                    indoor.ControlLink.Mode.AirCapacityL = setting.AirCapacityL
                End If
                If (setModels And AllowControlModels.VentilationStatus) = AllowControlModels.VentilationStatus Then
                    indoor.ControlLink.Mode.VentilationStatus = setting.VentilationStatus
                End If
                If (setModels And AllowControlModels.VentilationCapacity) = AllowControlModels.VentilationCapacity Then
                    indoor.ControlLink.Mode.VentilationCapacityH = setting.VentilationCapacityH
                    indoor.ControlLink.Mode.VentilationCapacityL = setting.VentilationCapacityL
                    indoor.ControlLink.Mode.VentilationCapacityU = setting.VentilationCapacityU
                End If
                If (setModels And AllowControlModels.VentilationMode) = AllowControlModels.VentilationMode Then
                    indoor.ControlLink.Mode.VentilationMode24H = setting.VentilationMode24H
                    indoor.ControlLink.Mode.VentilationModeAuto = setting.VentilationModeAuto
                    indoor.ControlLink.Mode.VentilationModeHeat = setting.VentilationModeHeat
                    indoor.ControlLink.Mode.VentilationModeNight = setting.VentilationModeNight
                    indoor.ControlLink.Mode.VentilationModeNormal = setting.VentilationModeNormal
                End If
            Next
        End Sub

#End Region

    End Class
End Namespace
