' Rewrites the culture segment of path-valued appSettings in the executable's .config file when
' the selected language changes. The constructor records the current culture, CheckCultureName
' stores a candidate and reports whether it matches, and ChangeAppConfig, called afterwards, uses
' that stored candidate to update six known keys and save the file.
Imports System.Configuration
Imports System.Windows.Forms

Namespace Manager

''' <summary>
''' AppConfig (EVBEREX.IT.WX_Uploader.exe.config) を操作するクラスです。
''' </summary>
Public Class AppConfigManager

    ''' <summary>
    ''' Set only by the constructor; it is not updated after a save.
    ''' </summary>
    Private _cultureName As String
    ''' <summary>
    ''' Equals _cultureName until CheckCultureName stores a candidate, so ChangeAppConfig does
    ''' nothing before that.
    ''' </summary>
    Private _newCultureName As String

    Public Sub New(ByVal cultureName As String)
        _cultureName = cultureName
        _newCultureName = cultureName
    End Sub

    ''' <summary>
    ''' 言語設定が現在と同じかどうか確認します。
    ''' </summary>
    ''' <param name="menuItemTag">言語リソース名称</param>
    ''' <returns>True - 同じ ; otherwise, False.</returns>
    Public Function CheckCultureName(ByVal menuItemTag As Object) As Boolean
        ' Nothing becomes an empty string, which matches only an empty current culture.
        Return CheckCultureName((If(menuItemTag, String.Empty)).ToString)
    End Function

    ''' <summary>
    ''' 言語設定が現在と同じかどうか確認します。
    ''' </summary>
    ''' <param name="newCultureName">言語リソース名称</param>
    ''' <returns>True - 同じ ; otherwise, False.</returns>
    Public Function CheckCultureName(ByVal newCultureName As String) As Boolean

        _newCultureName = newCultureName

        Return Me._cultureName = Me._newCultureName

    End Function

    ''' <summary>
    ''' クラスの状態を変化します。
    ''' </summary>
    Public Sub ChangeAppConfig()

        ' Leaves the file unopened and unsaved when the culture is unchanged.
        If Me._newCultureName = Me._cultureName Then
            Return
        End If

        '  Get the application configuration file.
        Dim map As New System.Configuration.ExeConfigurationFileMap
        ' Targets "<executable path>.config" directly, e.g. "C:\app\x.exe.config".
        map.ExeConfigFilename = String.Format("{0}.config", Application.ExecutablePath)
        Dim config As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None)

        '  Get the appSettings section
        Dim settings As System.Configuration.AppSettingsSection = CType(config.GetSection("appSettings"), System.Configuration.AppSettingsSection)
        Dim keyValueConfigs As KeyValueConfigurationCollection = settings.Settings

        Dim targets As New List(Of KeyValueConfigurationElement)

        ' Keys absent from appSettings give Nothing and are skipped in the loop.
        targets.Add(keyValueConfigs("Culture"))
        targets.Add(keyValueConfigs("System"))
        targets.Add(keyValueConfigs("Model"))
        targets.Add(keyValueConfigs("Uploader"))
        targets.Add(keyValueConfigs("ModelList"))
        targets.Add(keyValueConfigs("CorrespondenceModel"))

        '  強制保存をします。
        settings.SectionInformation.ForceSave = True

        Dim targetPaths() As String

        '  値を更新します。
        For Each targetItem As KeyValueConfigurationElement In targets

            If targetItem Is Nothing Then
                Continue For
            End If

            ' Values are split on backslashes; only the second segment is replaced, and only when
            ' there are at least three: "Data\ja-JP\m.xml" with "en-US" becomes
            ' "Data\en-US\m.xml", while "Data\m.xml" is left as it is.
            targetPaths = (targetItem.Value).Split("\"c)

            If (targetPaths.Length > 2) Then
                targetPaths(1) = _newCultureName
            End If

            targetItem.Value = String.Join("\", targetPaths)

        Next

        '  Save the configuration file.
        config.Save(ConfigurationSaveMode.Full)

    End Sub

End Class

End Namespace
