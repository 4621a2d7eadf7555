' Generates the set of configuration files for an MD-WIFI unit from the project settings, one
' output file per template in the template collection. OutputFiles picks a writer by the
' template's file extension. The .def writers then pick a variant by the leading token of the
' template's SourceType, which may also carry comma-separated options. Each writer first sets the
' shared Encoding through SetEncoding. It then fills the template's Detail pattern with
' String.Format, using an argument array that the GetOutput...Objects functions build slot by slot
' from Extension entries, reflected property values and fixed values. The interfaces, environment
' and resolver writers read only the first entry of Settings.ServerSettings.
Imports System.IO
Imports PSC.Framework.Collections
Imports Midarel.Common
Imports Midarel.Entity
Imports Midarel.SFC.Entity

Namespace Manager
    ''' <summary>
    ''' MD-WIFI用ファイル出力クラス
    ''' </summary>
    Public Class WifiControlFileManager
        Inherits AbstractFileManager

        ''' <summary>
        ''' Used only to strip dots from dotted address strings, so that an address made only of
        ''' separators, such as "...", counts as blank.
        ''' </summary>
        Private Const addressSplitChar As Char = "."
        ''' <summary>
        ''' Separates options in a template's SourceType (for example "Indoor,ParentOnly"), and
        ''' separates the property name from its parameter in an Extension value.
        ''' </summary>
        Private Const templateSplitChar As Char = ","
        ''' <summary>
        ''' Model defaults for the configured system type and model number. It is checked for
        ''' Nothing before use; when absent, a blank subnet mask or gateway is not replaced.
        ''' </summary>
        Private _systemDefault As SystemModelDefault

        Public Sub New(ByVal settings As Settings, ByVal equipmentEntity As EquipmentEntity, ByVal templateCollection As TemplateCollection)
            MyBase.New(settings, equipmentEntity, templateCollection)
            Dim modelDefaultManager As SystemModelDefaultManager = New SystemModelDefaultManager()
            ' Looked up once per manager, so every interfaces file written by this instance gets
            ' the same default mask and gateway.
            _systemDefault = modelDefaultManager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
        End Sub

        ''' <summary>
        ''' Writes into the directory, naming each file by the template's FileName. Templates whose
        ''' extension matches none of the cases are skipped. A writer that opens a StreamWriter
        ''' replaces any existing file of that name.
        ''' </summary>
        Public Overrides Sub OutputFiles(ByVal diretory As String)
            For Each template As TemplateEntity In TemplateCollection.Items
                ' The extension is compared upper-cased, so ".Def" and ".def" select the same
                ' writer.
                Select Case template.Extension.ToUpperInvariant()
                    Case ".DEF"
                        OutputDefFile(IO.Path.Combine(diretory, template.FileName), template)
                    Case ".INTERFACES"
                        OutputNetworkFile(IO.Path.Combine(diretory, template.FileName), template)
                    Case ".ENVIRONMENT"
                        OutputEnvironmentFile(IO.Path.Combine(diretory, template.FileName), template)
                    Case ".JSON"
                        OutputJsonFile(IO.Path.Combine(diretory, template.FileName), template)
                    Case ".CONF"
                        OutputConfigFile(IO.Path.Combine(diretory, template.FileName), template)
                End Select
            Next
        End Sub

#Region "def file"

        Private Sub OutputDefFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Must run before the writers below, because they all open their StreamWriter with the
            ' inherited Encoding that this sets.
            SetEncoding(template)

            ' Matching is by prefix, so options after the first comma (as in "Indoor,ParentOnly")
            ' do not change which writer is chosen. A SourceType that matches no prefix produces
            ' no file.
            If template.SourceType.StartsWith("System", StringComparison.OrdinalIgnoreCase) Then
                OutputDefFileForSystem(filePath, template)
            ElseIf template.SourceType.StartsWith("ZoneName", StringComparison.OrdinalIgnoreCase) Then
                OutputDefFileForZoneName(filePath, template)
            ElseIf template.SourceType.StartsWith("Indoor", StringComparison.OrdinalIgnoreCase) Then
                OutputDefFileForIndoor(filePath, template)
            ElseIf template.SourceType.StartsWith("Outdoor", StringComparison.OrdinalIgnoreCase) Then
                OutputDefFileForOutdoor(filePath, template)
            ElseIf template.SourceType.StartsWith("Mail", StringComparison.OrdinalIgnoreCase) Then
                OutputDefFileForMail(filePath, template)
            ElseIf template.SourceType.StartsWith("Copy", StringComparison.OrdinalIgnoreCase) Then
                OutputDefFileCopy(filePath, template)
            End If
        End Sub

        ''' <summary>
        ''' システム定義 (.def) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefFileForSystem(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Writes the Header once, then a single Detail line filled from SystemSetting.
            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                writer.WriteLine(template.GetTemplateValue(FormatAreas.Header))

                Dim objects() As String = GetOutputSystemObjects(template)
                Dim line As String = String.Format(template.GetTemplateValue(FormatAreas.Detail), objects)

                writer.WriteLine(line)
            End Using
        End Sub

        ''' <summary>
        ''' ゾーン指定定義 (.def) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefFileForZoneName(ByVal filePath As String, ByVal template As TemplateEntity)
            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                writer.WriteLine(template.GetTemplateValue(FormatAreas.Header))

                ' The second comma-separated token selects the zone list; "ZoneName,Tenant", for
                ' example, writes one line per entry of TenantNames.
                Dim sources() As String = template.SourceType.Split(templateSplitChar)
                Dim zoneType As String = If(sources.Length > 1, sources(1), String.Empty)

                Dim zoneNames As ZoneNameCollection = Nothing
                Select Case True

                    Case zoneType.Equals("Floor", StringComparison.OrdinalIgnoreCase)
                        zoneNames = Settings.ZoneNameSetting.FloorNames
                    Case zoneType.Equals("Tenant", StringComparison.OrdinalIgnoreCase)
                        zoneNames = Settings.ZoneNameSetting.TenantNames
                    Case zoneType.Equals("MonthlyReport", StringComparison.OrdinalIgnoreCase)
                        zoneNames = Settings.ZoneNameSetting.MonthlyReportTenants
                    Case zoneType.Equals("Area", StringComparison.OrdinalIgnoreCase)
                        zoneNames = Settings.ZoneNameSetting.AreaNames
                    Case Else
                        ' A missing or unknown token throws after the header has already been
                        ' written, so the file is left holding only the header.
                        Throw New ArgumentException("template設定が不足しています。")
                End Select

                For Each zone As ZoneNameEntity In zoneNames
                    Dim objects() As String = GetOutputZoneNameObjects(zone, template)
                    Dim line As String = String.Format(template.GetTemplateValue(FormatAreas.Detail), objects)

                    writer.WriteLine(line)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' 内機定義 (.def) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefFileForIndoor(ByVal filePath As String, ByVal template As TemplateEntity)
            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                writer.WriteLine(template.GetTemplateValue(FormatAreas.Header))

                Dim sources() As String = template.SourceType.Split(templateSplitChar)
                ' The option must match a whole token, ignoring case. With it, only parent indoor
                ' units are written; without it, every indoor unit from the zone settings is
                ' written.
                Dim existsParentOnly As Boolean = New List(Of String)(sources).Exists(Function(x) x.Equals("ParentOnly", StringComparison.OrdinalIgnoreCase))

                For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                    If existsParentOnly AndAlso Not indoor.IsParent Then
                        Continue For
                    End If

                    Dim objects() As String = GetOutputIndoorObjects(indoor, template)
                    Dim line As String = String.Format(template.GetTemplateValue(FormatAreas.Detail), objects)

                    writer.WriteLine(line)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' 外機定義 (.def) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefFileForOutdoor(ByVal filePath As String, ByVal template As TemplateEntity)
            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                writer.WriteLine(template.GetTemplateValue(FormatAreas.Header))

                Dim sources() As String = template.SourceType.Split(templateSplitChar)
                Dim existsMultiOnly As Boolean = New List(Of String)(sources).Exists(Function(x) x.Equals("MultiOnly", StringComparison.OrdinalIgnoreCase))
                ' Both options may be given together, in which case a unit must be both multi and
                ' parent to be written.
                Dim existsParentOnly As Boolean = New List(Of String)(sources).Exists(Function(x) x.Equals("ParentOnly", StringComparison.OrdinalIgnoreCase))

                ' Iterates the expanded list, which also holds combination members and rows
                ' derived from indoor units, so the filters apply to those rows too.
                For Each outdoor As OutdoorSetting In MakeOutputOutdoorList()
                    If existsMultiOnly AndAlso Not outdoor.IsMulti Then
                        Continue For
                    End If
                    If existsParentOnly AndAlso Not outdoor.IsParent Then
                        Continue For
                    End If

                    Dim objects() As String = GetOutputOutdoorObjects(outdoor, template)
                    Dim line As String = String.Format(template.GetTemplateValue(FormatAreas.Detail), objects)

                    writer.WriteLine(line)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' mail定義 (.def) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefFileForMail(ByVal filePath As String, ByVal template As TemplateEntity)
            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                ' Unlike the other .def writers, no Header is written; the file holds only the
                ' filled Detail line.
                Dim objects() As String = GetOutputMailObjects(template)
                Dim line As String = String.Format(template.GetTemplateValue(FormatAreas.Detail), objects)

                writer.WriteLine(line)
            End Using
        End Sub

        ''' <summary>
        ''' def　ファイルをコピーして出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefFileCopy(ByVal filePath As String, ByVal template As TemplateEntity)
            ' The Source entry is a path relative to the application directory.
            Dim sourcePath As String = Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.Source))

            ' A brace marks a placeholder for the code-file language, so one template can name a
            ' per-language source path whose {0} is filled with CodeFileLanguage.
            If sourcePath.IndexOf("{"c) >= 0 Then
                sourcePath = String.Format(sourcePath, Settings.SystemSetting.CodeFileLanguage)
            End If
            ' A missing source is not an error: nothing is copied, and any file already at the
            ' target stays as it was.
            If Not File.Exists(sourcePath) Then
                Return
            End If
            ' File.Copy with overwrite still fails on a read-only target, so the target's
            ' attributes are reset first.
            If File.Exists(filePath) Then
                File.SetAttributes(filePath, FileAttributes.Normal)
            End If

            ' 上書き許可
            File.Copy(sourcePath, filePath, True)
        End Sub

#End Region

        ''' <summary>
        ''' Network定義 (.interfaces) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputNetworkFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' The encoding is set here because OutputInterfaceSettingFile opens its writer without
            ' setting it.
            SetEncoding(template)

            OutputInterfaceSettingFile(filePath, template)
        End Sub

        ''' <summary>
        ''' Environment定義 (.environment) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputEnvironmentFile(ByVal filePath As String, ByVal template As TemplateEntity)
            SetEncoding(template)

            OutputEnvironmentSettingFile(filePath, template)
        End Sub

        ''' <summary>
        ''' Json定義 (.json) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputJsonFile(ByVal filePath As String, ByVal template As TemplateEntity)
            SetEncoding(template)

            ' Only a SourceType starting with "Machine" produces a file; any other value writes
            ' nothing.
            If template.SourceType.StartsWith("Machine", StringComparison.OrdinalIgnoreCase) Then
                OutputJsonFileForMachine(filePath, template)
            End If
        End Sub

        ''' <summary>
        ''' config定義 (.conf) をファイル出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputConfigFile(ByVal filePath As String, ByVal template As TemplateEntity)
            SetEncoding(template)

            ' Only a SourceType starting with "Resolver" produces a file; any other value writes
            ' nothing.
            If template.SourceType.StartsWith("Resolver", StringComparison.OrdinalIgnoreCase) Then
                OutputConfigFileForDns(filePath, template)
            End If
        End Sub

#Region "Interfacesファイル"

#Region "内部メソッド"

        ''' <summary>
        ''' サーバーのネットワーク情報設定ファイルを出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputInterfaceSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Dim server As ServerSetting = Settings.ServerSettings(0)
            Dim ipAddress As String = String.Empty
            Dim subnetMask As String = String.Empty
            Dim defaultGateway As String = String.Empty

            ' Manual (手動) is the typed address, whose cells the server sheet enables; Static greys them
            ' and leaves all three values empty, so the gateway section below is skipped.
            If server.AddressSettingType = SettingMethodType.Manual Then
                ipAddress = server.IPAddress
                subnetMask = server.SubnetMask
                defaultGateway = server.DefaultGateway

                ' Removing the dots lets a separator-only mask such as "..." count as blank. A
                ' blank mask is then replaced by the model default when one exists.
                If String.IsNullOrEmpty(subnetMask.Replace(addressSplitChar, String.Empty)) AndAlso _systemDefault IsNot Nothing Then
                    subnetMask = _systemDefault.DefaultNetMask
                End If
                If String.IsNullOrEmpty(defaultGateway.Replace(addressSplitChar, String.Empty)) AndAlso _systemDefault IsNot Nothing Then
                    defaultGateway = _systemDefault.DefaultGateway
                End If

                ' Normalisation runs after the defaults are applied, so default values also pass
                ' through FixAddressString.
                ipAddress = Utility.StringUtility.FixAddressString(ipAddress)
                subnetMask = Utility.StringUtility.FixAddressString(subnetMask)
                defaultGateway = Utility.StringUtility.FixAddressString(defaultGateway)
            End If

            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                ' Uses Write rather than WriteLine, so every line break comes from the template
                ' text itself.
                writer.Write(template.GetTemplateValue(FormatAreas.Title))
                ' The Detail variant is keyed by the address setting type's name, so Manual and
                ' Static each have their own pattern. For Static, both arguments are empty
                ' strings.
                writer.Write(String.Format(template.GetTemplateValue(FormatAreas.Detail, server.AddressSettingType.ToString()), ipAddress, subnetMask))
                ' The gateway block is written only when the gateway is non-empty after the steps
                ' above.
                If Not String.IsNullOrEmpty(defaultGateway) Then
                    writer.Write(String.Format(template.GetTemplateValue(FormatAreas.Extension), defaultGateway))
                End If
                ' The Footer variant is keyed "True" or "False"; a DNS entry made only of dots
                ' selects "False".
                Dim useDns As Boolean = Not String.IsNullOrEmpty(server.Dns.Replace(addressSplitChar, String.Empty))
                writer.Write(String.Format(template.GetTemplateValue(FormatAreas.Footer, useDns.ToString()), Utility.StringUtility.FixAddressString(server.Dns)))
            End Using
        End Sub

        ''' <summary>
        ''' サーバーのEnvironment設定ファイルを出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputEnvironmentSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Dim server As ServerSetting = Settings.ServerSettings(0)

            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                ' Any non-empty proxy string, even whitespace, selects the "True" Detail variant,
                ' and the proxy is inserted as {0}.
                Dim useProxy As Boolean = Not String.IsNullOrEmpty(server.Proxy)

                writer.Write(String.Format(template.GetTemplateValue(FormatAreas.Detail, useProxy.ToString()), server.Proxy))
            End Using
        End Sub

        ''' <summary>
        ''' サーバーの機器定義　(.json)を出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputJsonFileForMachine(ByVal filePath As String, ByVal template As TemplateEntity)
            ' The string form of UsageCloud selects the Detail variant, so each setting value
            ' needs its own pattern. When the variant is empty or undefined, no file is written
            ' and an existing one is left alone.
            Dim bodyKey As String = Settings.SystemSetting.UsageCloud.ToString()
            Dim detail As String = template.GetTemplateValue(FormatAreas.Detail, bodyKey)
            If String.IsNullOrEmpty(detail) Then
                Return
            End If
            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                ' The outer braces are written outside String.Format, where a bare brace would be
                ' read as a placeholder. The line ending here is a bare LF.
                writer.Write("{" & vbLf)
                Dim objects() As String = GetOutputMachineObjects(template, bodyKey)
                Dim line As String = String.Format(detail, objects)

                writer.Write(line)
                ' The closing brace is written with no trailing newline.
                writer.Write("}")
            End Using
        End Sub

        ''' <summary>
        '''　サーバーのconf設定ファイルを出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputConfigFileForDns(ByVal filePath As String, ByVal template As TemplateEntity)
            Dim server As ServerSetting = Settings.ServerSettings(0)
            Dim useDns As Boolean = Not String.IsNullOrEmpty(server.Dns.Replace(addressSplitChar, String.Empty))
            ' The key joins the setting type name and DNS presence; for example, Manual with DNS
            ' "..." gives "Manual_False". A missing combination writes no file.
            Dim format As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Detail, String.Format("{0}_{1}", server.AddressSettingType, useDns))
            If format Is Nothing Then
                Return
            End If
            Using writer As StreamWriter = New StreamWriter(filePath, False, Encoding)
                writer.Write(String.Format(format.Value, server.Dns))
            End Using
        End Sub

#End Region

#End Region

#Region "OutputValue"

        ''' <summary>
        ''' Builds the String.Format arguments for the system Detail line. Splitting the pattern on
        ''' "{" gives one more element than it has opening braces, so "A={0},B={1}" yields three
        ''' slots. Slot n is filled from the Extension entry keyed "n", and a slot with no entry
        ''' keeps its raw fragment text. An Extension value "Name,param" reads property Name and
        ''' passes param on to ManufactureAndGlobalizeValue. "Const" takes the first SubValue
        ''' literally.
        ''' </summary>
        Private Function GetOutputSystemObjects(ByVal template As TemplateEntity) As String()
            Dim values() As String = template.GetTemplateValue(FormatAreas.Detail).Split("{"c)
            For index As Integer = 0 To values.Length - 1
                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Extension, index.ToString())
                If format Is Nothing Then
                    Continue For
                End If

                Dim propertyName As String = format.Value
                Dim nameValue() As String = Nothing

                ' The comma must follow at least one character; a value starting with a comma is
                ' used whole as the property name.
                If propertyName.IndexOf(templateSplitChar) > 0 Then
                    nameValue = propertyName.Split(templateSplitChar)
                    propertyName = nameValue(0)
                End If

                Select Case (True)
                    Case String.IsNullOrEmpty(propertyName)
                        values(index) = String.Empty
                    Case propertyName.Equals("Const", StringComparison.OrdinalIgnoreCase)
                        values(index) = format.SubValue(0)
                    Case Else
                        values(index) = GetPropertyValueWithFormat(propertyName, Settings.SystemSetting, format.SubValue)
                End Select
                ManufactureAndGlobalizeValue(values, index, format, nameValue)
            Next
            Return values
        End Function

        ''' <summary>
        ''' Same slot scheme as GetOutputSystemObjects, but properties are read from the given zone
        ''' entry.
        ''' </summary>
        Private Function GetOutputZoneNameObjects(ByVal zone As ZoneNameEntity, ByVal template As TemplateEntity) As String()
            Dim values() As String = template.GetTemplateValue(FormatAreas.Detail).Split("{"c)
            For index As Integer = 0 To values.Length - 1
                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Extension, index.ToString())
                If format Is Nothing Then
                    Continue For
                End If

                Dim propertyName As String = format.Value
                Dim nameValue() As String = Nothing

                If propertyName.IndexOf(templateSplitChar) > 0 Then
                    nameValue = propertyName.Split(templateSplitChar)
                    propertyName = nameValue(0)
                End If

                Select Case (True)
                    Case String.IsNullOrEmpty(propertyName)
                        values(index) = String.Empty
                    Case propertyName.Equals("Const", StringComparison.OrdinalIgnoreCase)
                        values(index) = format.SubValue(0)
                    Case Else
                        values(index) = GetPropertyValueWithFormat(propertyName, zone, format.SubValue)
                End Select
                ManufactureAndGlobalizeValue(values, index, format, nameValue)
            Next
            Return values
        End Function

        ''' <summary>
        ''' Same slot scheme, reading from the indoor unit, plus names that compute a value instead
        ''' of reflecting a property.
        ''' </summary>
        Private Function GetOutputIndoorObjects(ByVal indoor As IndoorSetting, ByVal template As TemplateEntity) As String()
            Dim values() As String = template.GetTemplateValue(FormatAreas.Detail).Split("{"c)
            For index As Integer = 0 To values.Length - 1
                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Extension, index.ToString())
                If format Is Nothing Then
                    Continue For
                End If

                Dim propertyName As String = format.Value
                Dim nameValue() As String = Nothing

                If propertyName.IndexOf(templateSplitChar) > 0 Then
                    nameValue = propertyName.Split(templateSplitChar)
                    propertyName = nameValue(0)
                End If

                Select Case (True)
                    Case String.IsNullOrEmpty(propertyName)
                        values(index) = String.Empty
                    Case propertyName.Equals("Const", StringComparison.OrdinalIgnoreCase)
                        values(index) = format.SubValue(0)
                    Case propertyName.Equals("UnitTypeCustomSelect", StringComparison.OrdinalIgnoreCase)
                        values(index) = GetSelectValueFromIndoor(indoor, format.SubValue)
                    Case propertyName.Equals("OutdoorLocalSerialNo", StringComparison.OrdinalIgnoreCase)
                        ' For a multi unit, the serial comes from the outdoor unit it is connected
                        ' to. Otherwise, a number derived from the indoor model type is used,
                        ' obtained through a CustomSheets instance built with Nothing arguments.
                        If indoor.IsMulti Then
                            Dim outdoor As OutdoorSetting = Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                            values(index) = outdoor.LocalSerialNo.ToString()
                        Else
                            values(index) = (New Midarel.SFC.Sheets.CustomSheets(Nothing, Nothing, Nothing).GetCustomOutdoorNo(indoor.ModelType)).ToString()
                        End If
                    Case propertyName.Equals("IndoorModelName", StringComparison.OrdinalIgnoreCase)
                        ' The display name comes from the equipment catalogue entry for the unit's
                        ' model type, not from the unit's own settings.
                        values(index) = EquipmentEntity.GetIndoorModel(indoor.ModelType).Name
                    Case Else
                        values(index) = GetPropertyValueWithFormat(propertyName, indoor, format.SubValue)
                End Select
                ManufactureAndGlobalizeValue(values, index, format, nameValue)
            Next
            Return values
        End Function

        ''' <summary>
        ''' Same slot scheme, reading properties from one row of the expanded outdoor list.
        ''' </summary>
        Private Function GetOutputOutdoorObjects(ByVal outdoor As OutdoorSetting, ByVal template As TemplateEntity) As String()
            Dim values() As String = template.GetTemplateValue(FormatAreas.Detail).Split("{"c)
            For index As Integer = 0 To values.Length - 1
                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Extension, index.ToString())
                If format Is Nothing Then
                    Continue For
                End If

                Dim propertyName As String = format.Value
                Dim nameValue() As String = Nothing

                If propertyName.IndexOf(templateSplitChar) > 0 Then
                    nameValue = propertyName.Split(templateSplitChar)
                    propertyName = nameValue(0)
                End If

                Select Case (True)
                    Case String.IsNullOrEmpty(propertyName)
                        values(index) = String.Empty
                    Case propertyName.Equals("Const", StringComparison.OrdinalIgnoreCase)
                        values(index) = format.SubValue(0)
                    Case Else
                        values(index) = GetPropertyValueWithFormat(propertyName, outdoor, format.SubValue)
                End Select
                ManufactureAndGlobalizeValue(values, index, format, nameValue)
            Next
            Return values
        End Function

        ''' <summary>
        ''' Same slot scheme over the mail settings. "SMTP" and "POP" must be written with a
        ''' parameter naming the property to read from the server entry, as in "SMTP,name".
        ''' </summary>
        Private Function GetOutputMailObjects(ByVal template As TemplateEntity) As String()
            Dim values() As String = template.GetTemplateValue(FormatAreas.Detail).Split("{"c)
            For index As Integer = 0 To values.Length - 1
                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Extension, index.ToString())
                If format Is Nothing Then
                    Continue For
                End If

                Dim propertyName As String = format.Value
                Dim nameValue() As String = Nothing

                If propertyName.IndexOf(templateSplitChar) > 0 Then
                    nameValue = propertyName.Split(templateSplitChar)
                    propertyName = nameValue(0)
                End If

                Select Case (True)
                    Case String.IsNullOrEmpty(propertyName)
                        values(index) = String.Empty
                    Case propertyName.Equals("Const", StringComparison.OrdinalIgnoreCase)
                        values(index) = format.SubValue(0)
                    Case propertyName.Equals("SMTP", StringComparison.OrdinalIgnoreCase)
                        values(index) = GetPropertyValueWithFormat(nameValue(1), Settings.MailSetting.SmtpServer, format.SubValue)
                    Case propertyName.Equals("POP", StringComparison.OrdinalIgnoreCase)
                        ' The POP value is written only when POP-before-SMTP is enabled; otherwise
                        ' the slot is blanked and then becomes a single space below.
                        If Settings.MailSetting.PopBeforeSmtpCheck Then
                            values(index) = GetPropertyValueWithFormat(nameValue(1), Settings.MailSetting.Pop3Server, format.SubValue)
                        Else
                            values(index) = String.Empty
                        End If
                    Case Else
                        values(index) = GetPropertyValueWithFormat(propertyName, Settings.MailSetting, format.SubValue)
                End Select

                '空文字("")にすると、MD-WIFI側が初期値として設定してくれないため、半角スペースを設定する
                values(index) = If(String.IsNullOrEmpty(values(index)), " ", values(index))

                ' The space substitution comes first, so this step sees " " rather than an empty
                ' string.
                ManufactureAndGlobalizeValue(values, index, format, nameValue)
            Next

            Return values
        End Function

        ''' <summary>
        ''' json定義(Machine.json)ファイル々を出力する
        ''' </summary>
        ''' <param name="template">テンプレート</param>
        ''' <returns></returns>
        Private Function GetOutputMachineObjects(ByVal template As TemplateEntity, ByVal bodyKey As String) As String()
            ' Uses the same bodyKey variant of Detail that OutputJsonFileForMachine formats, so
            ' the slot count matches that pattern. Properties are read from SystemSetting.
            Dim values() As String = template.GetTemplateValue(FormatAreas.Detail, bodyKey).Split("{"c)
            For index As Integer = 0 To values.Length - 1
                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Extension, index.ToString())
                If format Is Nothing Then
                    Continue For
                End If

                Dim propertyName As String = format.Value
                Dim nameValue() As String = Nothing

                If propertyName.IndexOf(templateSplitChar) > 0 Then
                    nameValue = propertyName.Split(templateSplitChar)
                    propertyName = nameValue(0)
                End If

                Select Case (True)
                    Case String.IsNullOrEmpty(propertyName)
                        values(index) = String.Empty
                    Case propertyName.Equals("Const", StringComparison.OrdinalIgnoreCase)
                        values(index) = format.SubValue(0)
                    Case Else
                        values(index) = GetPropertyValueWithFormat(propertyName, Settings.SystemSetting, format.SubValue)
                End Select
                ManufactureAndGlobalizeValue(values, index, format, nameValue)
            Next
            Return values
        End Function

#End Region

#Region "Private Method"

        ''' <summary>
        ''' Sets the inherited Encoding, used by every StreamWriter in this class, from the
        ''' template. Any UTF-8 encoding is replaced by one that emits no byte order mark, so UTF-8
        ''' files start directly with their content.
        ''' </summary>
        Private Sub SetEncoding(ByVal template As TemplateEntity)
            Encoding = template.Encoding
            If TypeOf Encoding Is System.Text.UTF8Encoding Then
                Encoding = New System.Text.UTF8Encoding(False)
            End If
        End Sub

        ''' <summary>
        ''' 出力する外機のリストを作成します。
        ''' </summary>
        ''' <returns></returns>
        Private Function MakeOutputOutdoorList() As OutdoorSetting()
            Dim outdoors As New List(Of OutdoorSetting)()

            '一覧から現場で登録されている情報リストを作成
            For Each outdoor As OutdoorSetting In Settings.OutdoorSettings
                outdoors.Add(outdoor.Clone())
            Next

            '組合せ機種なら、構成機種分を追加
            Dim insertNoPlus As Integer = 0
            ' The loop bound is evaluated once, so the loop walks only the original entries, and
            ' insertNoPlus skips the rows already inserted. Example: A (No 1, three combined
            ' models) and B (single). At index 0, A gets rows No 2 and 3 with ParentID 1 and
            ' ModelNo 2 and 3 at positions 1 and 2, and insertNoPlus becomes 2. At index 1,
            ' position 3 is read, which is B. The result is A, A2, A3, B.
            For index As Integer = 0 To outdoors.Count - 1
                Dim outdoor As OutdoorSetting = outdoors(index + insertNoPlus)
                Dim outdoorCap As OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
                ' Index 0 of the combination is left to the registered entry, which keeps its own
                ' ModelName; a combination count of 0 or 1 inserts nothing.
                For i As Integer = 1 To outdoorCap.CombinedModel.Count - 1
                    Dim insertData As OutdoorSetting = outdoor.Clone()
                    insertData.No = outdoor.No + i
                    insertData.ParentID = outdoor.No
                    insertData.ModelNo = i + 1
                    insertData.ModelName = outdoorCap.CombinedModel(i)
                    outdoors.Insert(index + insertNoPlus + i, insertData)
                Next
                If outdoorCap.CombinedModel.Count > 1 Then
                    insertNoPlus = insertNoPlus + (outdoorCap.CombinedModel.Count - 1)
                End If
            Next

            ''Setting.indoorから外機がないDSxの内機をリストとして追加
            For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                ' Only writable, non-multi indoor units become rows here. Each row takes the
                ' indoor unit's outdoor number, serial and model ID, and all such rows follow the
                ' registered outdoor units.
                If (indoor.FileWrite = Permissions.Writeable) Then
                    If indoor.IsMulti Then
                        Continue For
                    End If
                    Dim indoorCap As IndoorCapacity = EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                    Dim outdoorCap As OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(indoor.UnitType, indoorCap.OutdoorNo)
                    Dim added As New OutdoorSetting(indoor, indoorCap, outdoorCap)
                    added.No = indoor.OutdoorUnitNo
                    added.LocalSerialNo = indoor.OutdoorLocalSerialNo
                    added.IndoorSerialNo = indoor.ModelID
                    Dim tmp As OutdoorSetting = added
                    outdoors.Add(tmp)
                End If
            Next

            Return outdoors.ToArray()
        End Function

        ''' <summary>
        ''' フィールド名を指定し、そのフィールドにバインドされているプロパティの値を取得します。
        ''' </summary>
        ''' <param name="name">フィールド名</param>
        ''' <param name="entity">値を取得するエンティティ</param>
        ''' <returns></returns>
        Private Function GetPropertyValueWithFormat(ByVal name As String, ByVal entity As Object, ByVal subValue As List(Of String)) As String
            ' Reads the named property by reflection. The first SubValue becomes the format only
            ' if it contains "{0"; for example, "{0:D3}" turns 7 into "007". Without "{0", the
            ' plain value is written.
            Dim value As Object = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(name, entity)

            Dim format = "{0}"
            If subValue.Count > 0 AndAlso subValue(0).IndexOf("{0", StringComparison.OrdinalIgnoreCase) > -1 Then
                format = subValue(0)
            End If

            Return String.Format(format, value)
        End Function

        ''' <summary>
        ''' MD出力用の値作成、Global向け値整形を行う
        ''' </summary>
        ''' <param name="fields">CSV行</param>
        ''' <param name="index">現在のインデックス</param>
        ''' <param name="entity">対象となるテンプレート設定行</param>
        ''' <param name="nameValue">テンプレートから取得した設定用パラメータ</param>
        Private Sub ManufactureAndGlobalizeValue(ByVal fields() As String, ByVal index As Integer, ByVal entity As FormatEntity, ByVal nameValue() As String)
            ' Only an Extension value with a parameter, such as "Name,format", reaches
            ' ManufactureParameter. The parameter "format", in any case, also passes the first
            ' SubValue to GlobalizeParameter. Every slot that has an Extension entry goes through
            ' GlobalizeParameter with that entry's Type.
            If nameValue IsNot Nothing AndAlso nameValue.Length > 1 Then
                ManufactureParameter(nameValue(1), fields(index), entity.SubValue)
                If String.Equals(nameValue(1).ToLowerInvariant(), "format", StringComparison.OrdinalIgnoreCase) Then
                    GlobalizeParameter(entity.Type, fields(index), entity.SubValue(0))
                Else
                    GlobalizeParameter(entity.Type, fields(index))
                End If
            Else
                GlobalizeParameter(entity.Type, fields(index))
            End If
        End Sub

#End Region

    End Class
End Namespace
