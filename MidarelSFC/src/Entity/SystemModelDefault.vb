' Merges one CorrespondenceModel and one BmsEntity into a single read-only view of a system's
' settings. For the template path, address path and address sheet name, a non-empty value in the
' model's DefaultSetting wins over the BMS value. Most properties read straight through to one of
' the two objects, and some parse delimited strings or test flag bits. Every read goes to the
' current objects, except the language list, which is parsed once and kept.
Imports System.IO
Imports Midarel.Entity
Imports Midarel.SFC.Utility

Namespace Entity

	Public Class SystemModelDefault

		''' <summary>
		''' Supplies the per-model DefaultSetting values, the system and server type, the number,
		''' the versions and the SSL connection flags.
		''' </summary>
		Private ReadOnly _model As CorrespondenceModel
		''' <summary>
		''' Supplies the encoding, the network defaults, the connectable unit lists and the fallback
		''' paths. GetBmsSetting hands out this same instance.
		''' </summary>
		Private ReadOnly _bms As BmsEntity

		''' <summary>
		''' Stays Nothing until SupportedLanguages first parses a non-empty Language setting.
		''' </summary>
		Private _supportedLanguages As List(Of String)

		''' <summary>
		''' Both references are kept as given and read on every property access, so later changes to
		''' either object show through.
		''' </summary>
		Public Sub New(model As CorrespondenceModel, bms As BmsEntity)
			_model = model
			_bms = bms
		End Sub

		Public ReadOnly Property SystemType As SystemTypes
			Get
				Return _model.SystemType
			End Get
		End Property

		Public ReadOnly Property ServerType As ServerTypes
			Get
				Return _model.TargetServerType
			End Get
		End Property

		Public ReadOnly Property ModelNo As Integer
			Get
				Return _model.No
			End Get
		End Property

		Public ReadOnly Property Update As Integer
			Get
				Return _model.Update
			End Get
		End Property

		Public ReadOnly Property SoftwareVersion As String
			Get
				Return _model.SoftwareVersion
			End Get
		End Property

		Public ReadOnly Property WebVersion As String
			Get
				Return _model.WebVersion
			End Get
		End Property

		Public ReadOnly Property Encoding As Text.Encoding
			Get
				Return _bms.Encoding
			End Get
		End Property

		Public ReadOnly Property SystemCharset As String
			Get
				Return _bms.SystemCharset
			End Get
		End Property

		Public ReadOnly Property FileExtension As String
			Get
				Return _bms.FileExtension
			End Get
		End Property

		Public ReadOnly Property ExclusionString As String
			Get
				Return _bms.ExclusionString
			End Get
		End Property

		Public ReadOnly Property TemplateFilePath As String
			Get
				' An empty or Nothing model path falls back to the BMS path.
				If Not String.IsNullOrEmpty(_model.DefaultSetting.TemplateFilePath) Then
					Return _model.DefaultSetting.TemplateFilePath
				End If
				Return _bms.TemplateFilePath
			End Get
		End Property

		Public ReadOnly Property AddressFilePath As String
			Get
				If Not String.IsNullOrEmpty(_model.DefaultSetting.AddressFilePath) Then
					Return _model.DefaultSetting.AddressFilePath
				End If
				Return _bms.AddressFilePath
			End Get
		End Property

		Public ReadOnly Property AddressSheetName As String
			Get
				If Not String.IsNullOrEmpty(_model.DefaultSetting.AddressSheetName) Then
					Return _model.DefaultSetting.AddressSheetName
				End If
				' This is the second fallback, after the model's sheet name. The BMS Options entry
				' keyed "AddressSheet" is used if present, and otherwise an empty string is
				' returned.
				Dim sheetName As KeyValueEntity = _bms.Options.GetKeyValueEntity("AddressSheet")
				If sheetName IsNot Nothing Then
					Return sheetName.Value
				End If
				Return ""
			End Get
		End Property

		Public ReadOnly Property CountryType As CountryTypes
			Get
				Return _bms.CountryType
			End Get
		End Property

		Public ReadOnly Property DefaultIpAddress As String
			Get
				Return _bms.DefaultIpAddress
			End Get
		End Property

		Public ReadOnly Property DefaultAddress As ObjectModel.ReadOnlyCollection(Of String)
			Get
				' AsReadOnly wraps the BMS list without copying it, so callers see its current
				' contents but cannot modify it through this property.
				Return _bms.DefaultAddress.AsReadOnly()
			End Get
		End Property

		Public ReadOnly Property DefaultNetMask As String
			Get
				Return _bms.DefaultNetMask
			End Get
		End Property

		Public ReadOnly Property DefaultGateway As String
			Get
				Return _bms.DefaultGateway
			End Get
		End Property

		Public ReadOnly Property DefaultSmtpPort As Integer
			Get
				Return _bms.DefaultSmtpPort
			End Get
		End Property

		Public ReadOnly Property DefaultPop3Port As Integer
			Get
				Return _bms.DefaultPop3Port
			End Get
		End Property

		Public ReadOnly Property ConnectableOutdoorUnit As ObjectModel.ReadOnlyCollection(Of UnitTypes)
			Get
				Return _bms.ConnectableOutdoorUnit.AsReadOnly()
			End Get
		End Property

		Public ReadOnly Property ConnectableIndoorUnit As ObjectModel.ReadOnlyCollection(Of UnitTypes)
			Get
				Return _bms.ConnectableIndoorUnit.AsReadOnly()
			End Get
		End Property

		Public ReadOnly Property ConnectableIndoorModel As ObjectModel.ReadOnlyCollection(Of ModelTypes)
			Get
				Return _bms.ConnectableIndoorModel.AsReadOnly()
			End Get
		End Property

		<Obsolete("固有のプロパティを定義してください。")>
		Public ReadOnly Property Options As KeyValueCollection
			Get
				Return _bms.Options
			End Get
		End Property

		Public ReadOnly Property AllowSettingGraph As Boolean
			Get
				Return _model.DefaultSetting.AllowSettingGraph
			End Get
		End Property

		Public ReadOnly Property AllowGroupingPulseChannel As Boolean
			Get
				Return _model.DefaultSetting.AllowGroupingPulseChannel
			End Get
		End Property

		Public ReadOnly Property NeedWebReboot As Boolean
			Get
				Return _model.DefaultSetting.NeedWebReboot
			End Get
		End Property

		Public ReadOnly Property MailSettingEnabled As Boolean
			Get
				' Only the text "Enabled", in any case, counts as enabled. A value such as
				' "Disabled" still makes MailSettingAvailable true while this property stays
				' false.
				Return String.Equals(_model.DefaultSetting.MailSetting, "Enabled", StringComparison.InvariantCultureIgnoreCase)
			End Get
		End Property

		Public ReadOnly Property MailSettingAvailable As Boolean
			Get
				Return Not String.IsNullOrEmpty(_model.DefaultSetting.MailSetting)
			End Get
		End Property

		Public ReadOnly Property IsSupportedMulthSendAuthentication As Boolean
			Get
				' True only when two or more comma-separated entries are listed. For example,
				' "A,B" gives 2 entries and returns True, while "A" or "A," gives 1 and returns
				' False.
				Return _model.DefaultSetting.SupportAuthentication.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries).Length > 1
			End Get
		End Property

		Public ReadOnly Property IsSupportedSmtpConnectionSecurity As Boolean
			Get
				Return _model.DefaultSetting.SupportedSmtpConnectionSecurity
			End Get
		End Property

		Public ReadOnly Property AllowChangingLanguage As Boolean
			Get
				' Any language listed at all allows changing, even if only one language is listed.
				Return SupportedLanguages.Count > 0
			End Get
		End Property

		Private ReadOnly Property SupportedLanguages As List(Of String)
			Get
				If _supportedLanguages Is Nothing Then
					' An empty setting returns a new empty list each time and leaves the cache
					' unset.
					If String.IsNullOrEmpty(_model.DefaultSetting.Language) Then
						Return New List(Of String)
					End If

					' Empty entries are dropped, so "ja,,en" yields two codes.
					Dim result As String() = _model.DefaultSetting.Language.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
					_supportedLanguages = New List(Of String)(result)
				End If
				Return _supportedLanguages
			End Get
		End Property

		Public ReadOnly Property AdditionalUploadFileExtensions As String
			Get
				Return _model.DefaultSetting.AdditionalUploadFileExtensions
			End Get
		End Property

		Public ReadOnly Property AllowSelectingOverwrite As Boolean
			Get
				Return _model.DefaultSetting.Overwrite
			End Get
		End Property

		Public ReadOnly Property AllowConvertionAsSource As Boolean
			Get
				' Tests only the Source bit, so other ConvertionUses bits set alongside it do not
				' affect the result.
				Return (_model.DefaultSetting.Convertion And ConvertionUses.Source) = ConvertionUses.Source
			End Get
		End Property

		Public ReadOnly Property AllowDualSetPointSchedule As Boolean
			Get
				Return _model.DefaultSetting.AllowDualSetPointSchedule
			End Get
		End Property

		Public ReadOnly Property CorrectSummerTime As Boolean
			Get
				Return _model.DefaultSetting.CorrectSummerTime
			End Get
		End Property

		Public ReadOnly Property AllowControlObjectVentilationMode As Boolean
			Get
				Return _model.DefaultSetting.AllowControlObjectVentilationMode
			End Get
		End Property

		Public ReadOnly Property AllowControlObjectVentilationCapacity As Boolean
			Get
				Return _model.DefaultSetting.AllowControlObjectVentilationCapacity
			End Get
		End Property

		Public ReadOnly Property AllowControlObjectVentilationOperation As Boolean
			Get
				Return _model.DefaultSetting.AllowControlObjectVentilationOperation
			End Get
		End Property

		Public ReadOnly Property LocalIDMaskPattern As String
			Get
				Return _model.DefaultSetting.LocalIDMaskPattern
			End Get
		End Property

		Public ReadOnly Property DefaultLocalID As String
			Get
				Return _model.DefaultSetting.DefaultLocalID
			End Get
		End Property

		Public ReadOnly Property MaximumAllOutdoorCount As Integer
			Get
				Return _model.DefaultSetting.MaximumAllOutdoorCount
			End Get
		End Property

		''' <summary>
		''' 遠方監視を全て使用するか？
		''' </summary>
		Public ReadOnly Property TogetherRemoteMonitoring As Boolean
			Get
				Return _model.DefaultSetting.TogetherRemoteMonitoring
			End Get
		End Property

		''' <summary>
		''' 遠方監視を全てに使用するか？
		''' </summary>
		''' <value>true=両方　false=片方</value>
		Public ReadOnly Property TogetherRemoteMonitoringType As Boolean
			Get
				Return _model.DefaultSetting.TogetherRemoteMonitoringType
			End Get
		End Property

		''' <returns>NONE=False、FULL=True</returns>
		Public ReadOnly Property DetailSettingMode As Boolean
			Get
				Return _model.DefaultSetting.DetailSettingMode
			End Get
		End Property

		''' <summary>
		''' ESMA規制対応
		''' </summary>
		''' <remarks>ESMA規制の対象対象？</remarks>
		Public ReadOnly Property AllowMiddleEastESMA As Boolean
			Get
				Return _model.DefaultSetting.AllowMiddleEastESMA
			End Get
		End Property

		Public Function IsSupportedLanguage(languageCode As String) As Boolean
			' LanguageUtility.CompareLanguageCode does the matching, so the result follows its
			' rules rather than plain string equality.
			Return SupportedLanguages.Exists(Function(source) As Boolean
				                                 Return LanguageUtility.CompareLanguageCode(source, languageCode)
			                                 End Function)
		End Function

		Public Function IsUploadableAdditionalFile(isSecretMode As Boolean) As Boolean
			Dim flag As String = _model.DefaultSetting.UploadableAdditionalFile

			' "SecretOnly" blocks uploads outside secret mode. Any other flag value, including
			' empty, does not block them.
			If String.Equals(flag, "SecretOnly", StringComparison.InvariantCultureIgnoreCase) AndAlso Not isSecretMode Then Return False

			' Uploading also requires at least some extension text to be configured.
			Return Not String.IsNullOrEmpty(AdditionalUploadFileExtensions)
		End Function

		Public Function IsAppendableFiles(targetFilePath As String) As Boolean
			Dim targetExtension = Path.GetExtension(targetFilePath)

			' The setting is a semicolon-separated pattern list. For example, "*.csv;*.txt"
			' becomes ".csv" and ".txt" once the asterisks are stripped, which matches the
			' leading-dot form that Path.GetExtension returns.
			Dim additionalExtensions As String() = AdditionalUploadFileExtensions.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
			additionalExtensions = Array.ConvertAll(additionalExtensions, Function(ext) ext.Replace("*", ""))

			' The comparison ignores case, so "data.CSV" matches ".csv". A path with no extension
			' gives an empty string and matches no non-empty entry.
			Return Array.Exists(additionalExtensions, Function(ext) String.Equals(ext, targetExtension, StringComparison.InvariantCultureIgnoreCase))
		End Function

		Public Function IsConnectionSSL(connectionMethod As ConnectionMethodType) As Boolean
			' Each enum value masks the model's SSL flags, and the method succeeds when a masked
			' result equals the requested method. For example, with flags 3 and a request for 2,
			' the mask with value 2 gives 3 And 2 = 2, so it returns True.
			For Each method As ConnectionMethodType In [Enum].GetValues(GetType(ConnectionMethodType))
				If (_model.UseConnectionSSL And method) = connectionMethod Then Return True
			Next
			Return False
		End Function

		Public Function IsMultiAddressSearch() As Boolean
			' Only "Multi", in any case, selects multi-address search. Every other value,
			' including empty, returns False.
			Return String.Equals(_model.DefaultSetting.SupportIpAddressSearch, "Multi", StringComparison.OrdinalIgnoreCase)
		End Function

		Public Function GetBmsSetting() As BmsEntity
			Return _bms
		End Function

		Public Function GetTemplateFullPath() As String
			' The relative template path is resolved against the application folder. Path.Combine
			' returns the second argument unchanged when it is already rooted.
			Return System.IO.Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath(), TemplateFilePath)
		End Function

		Public Function GetAddressFullPath() As String
			Return System.IO.Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath(), AddressFilePath)
		End Function

		''' <summary>
		''' True when the target contains every bit of at least one connectable outdoor unit. For
		''' example, a target of 6 matches a unit of 2 because 6 And 2 = 2, but it does not match a
		''' unit of 1.
		''' </summary>
		Public Function HasConnectableOutdoorFlags(target As UnitTypes) As Boolean
			For Each unit As UnitTypes In ConnectableOutdoorUnit
				If (target And unit) = unit Then
					Return True
				End If
			Next
			Return False
		End Function
	End Class

End Namespace
