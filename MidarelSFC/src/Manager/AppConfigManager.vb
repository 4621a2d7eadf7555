' Tracks the active UI culture name and a pending one, and writes the pending name into the
' application's config file. CheckCultureName records a candidate and reports whether it equals
' the active name; ChangeAppConfig then rewrites the culture segment of several appSettings
' values, saves, and adopts the candidate as active. ChangeAppConfig does nothing unless
' CheckCultureName has first recorded a different name.
Imports System.Configuration

Namespace Manager

    Public Class AppConfigManager
#Region "プロパティー"

        ''' <summary>
        ''' appSettings現在のCultureName
        ''' </summary>
        Private _cultureName As String

        ''' <summary>
        ''' appSettings書き込み待ちCultureName
        ''' </summary>
        Private _newCultureName As String

#End Region

#Region "コンストラクター"

        ''' <summary>
        ''' Both names start equal, so ChangeAppConfig is a no-op until another name is recorded.
        ''' </summary>
        Public Sub New(ByVal cultureName As String)
            _cultureName = cultureName
            _newCultureName = cultureName
        End Sub
#End Region

#Region "メソッド"

        ''' <summary>
        ''' 変更後と現在の言語を比較
        ''' </summary>
        ''' <param name="menuItemTag">変更後言語名</param>
        ''' <returns>同じである場合、true</returns>
        Public Function CheckCultureName(ByVal menuItemTag As Object) As Boolean
            ' A Nothing tag is compared as an empty name; any other tag is compared by its
            ' ToString text.
            Return CheckCultureName((If(menuItemTag, String.Empty)).ToString())
        End Function

        Public Function CheckCultureName(ByVal newCultureName As String) As Boolean
            ' The candidate is stored even when it matches, so it always reflects the last check.
            _newCultureName = newCultureName
            Return _cultureName = _newCultureName
        End Function

        ''' <summary>
        ''' appConfigを書き込む
        ''' </summary>
        Public Sub ChangeAppConfig()
            If _newCultureName = _cultureName Then Return

            Dim configFileMap As New ExeConfigurationFileMap()
            ' Edits the config file next to the running executable, named after it with ".config"
            ' appended.
            configFileMap.ExeConfigFilename = String.Format("{0}.config", System.Windows.Forms.Application.ExecutablePath)
            Dim config As System.Configuration.Configuration = ConfigurationManager.OpenMappedExeConfiguration(configFileMap, ConfigurationUserLevel.None)

            Dim configAppSettings As AppSettingsSection = CType(config.GetSection("appSettings"), AppSettingsSection)
            Dim configSetCollection As KeyValueConfigurationCollection = configAppSettings.Settings

            ' CultureName
            Dim cultureElement As KeyValueConfigurationElement = configSetCollection("Culture")
            ' SystemName
            Dim systemElement As KeyValueConfigurationElement = configSetCollection("System")
            ' ModelName
            Dim modelElement As KeyValueConfigurationElement = configSetCollection("Model")
            ' UploaderName
            Dim uploaderElement As KeyValueConfigurationElement = configSetCollection("Uploader")
            ' ModelListName
            Dim modelListElement As KeyValueConfigurationElement = configSetCollection("ModelList")
            ' CorrespondenceModelName
            Dim correspondenceModelElement As KeyValueConfigurationElement = configSetCollection("CorrespondenceModel")

            Dim configElements As New List(Of KeyValueConfigurationElement)
            configElements.Add(cultureElement)
            configElements.Add(systemElement)
            configElements.Add(modelElement)
            configElements.Add(uploaderElement)
            configElements.Add(modelListElement)
            configElements.Add(correspondenceModelElement)

            ' Forces the section to be written out even if the framework would not otherwise see
            ' it as modified.
            configAppSettings.SectionInformation.ForceSave = True

            For Each configElement As KeyValueConfigurationElement In configElements
                ' Keys missing from appSettings are skipped.
                If configElement Is Nothing Then Continue For

                Dim valueString As String = configElement.Value
                ' Only values with at least three backslash-separated parts are changed:
                ' "Data\ja-JP\Model" becomes "Data\en-US\Model". Shorter values are written back
                ' unchanged.
                Dim valueList As String() = valueString.Split("\"c)
                Select Case valueList.Length
                    Case Is > 2
                        valueList(1) = _newCultureName
                End Select
                configElement.Value = String.Join("\", valueList)
            Next

            ' The active name is updated only after the save returns, so a failed save leaves the
            ' change still pending.
            config.Save(ConfigurationSaveMode.Full)
            _cultureName = _newCultureName
        End Sub

#End Region

    End Class

End Namespace
