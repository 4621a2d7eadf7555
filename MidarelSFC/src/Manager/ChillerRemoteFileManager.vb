' Writes chiller remote configuration files from a template collection into a folder. OutputFiles
' dispatches each template by extension: ".NETWORK" templates get a network file built from server
' 1's address settings. Extensionless templates get a system file filled from properties of
' Settings.SystemSetting, and all other templates are skipped. The network writer uses the
' inherited Encoding set from its template, with UTF-8 swapped for UTF-8 without a byte order
' mark, while the system writer uses the template's encoding directly.
Imports PSC.Framework.Common
Imports System.IO
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility

Namespace Manager
    Public Class ChillerRemoteFileManager
        Inherits AbstractFileManager

        ''' <summary>アドレスを区切る文字</summary>
        Private Const addressSplitChar As Char = "."c
        ''' <summary>
        ''' Supplies fallback mask and gateway values; when it is Nothing, blank values are passed
        ''' on unchanged.
        ''' </summary>
        Private _systemDefault As SystemModelDefault

        Public Sub New(ByVal settings As Global.Midarel.Entity.Settings, ByVal equipmentEntity As Global.Midarel.Entity.EquipmentEntity, ByVal templateCollection As TemplateCollection)
            MyBase.New(settings, equipmentEntity, templateCollection)

            Dim systemDefaultManager As New SystemModelDefaultManager()
            _systemDefault = systemDefaultManager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
        End Sub


        ''' <summary>
        ''' 設定ファイルの出力
        ''' </summary>
        ''' <param name="folder">出力先</param>
        Public Overrides Sub OutputFiles(ByVal folder As String)
            For Each v As TemplateEntity In TemplateCollection.Items

                ' Upper-casing makes the extension match case-insensitive, and an empty extension
                ' marks the system file.
                Select Case v.Extension.ToUpperInvariant
                    Case ".NETWORK"
                        OutputNetworkFile(folder, v)
                    Case ""
                        OutputSystemFile(folder, v)
                End Select
            Next

        End Sub

        ''' <summary>ネットワークファイルの出力</summary>
        Private Sub OutputNetworkFile(ByVal directory As String, ByVal template As TemplateEntity)
            SetEncoding(template)

            ' The network file is always built from server setting number 1.
            OutputNetworkSettingFile(Path.Combine(directory, template.FileName), template, 1)

        End Sub

        ''' <summary>システムファイルの出力</summary>
        Private Sub OutputSystemFile(ByVal directory As String, ByVal template As TemplateEntity)
            SetEncoding(template)

            OutputSystemSettingFile(Path.Combine(directory, template.FileName), template)

        End Sub

        ''' <summary>ネットワーク設定ファイルの出力</summary>
        ''' <param name = "filePath">ファイルパス</param>
        ''' <param name = "template">テンプレート</param>
        ''' <param name = "serverNo">サーバ番号</param>
        Private Sub OutputNetworkSettingFile(ByVal filePath As String, ByVal template As TemplateEntity, ByVal serverNo As Integer)
            Dim ipAddress As String
            Dim subnetMask As String
            Dim defaultGateway As String
            Dim subnetMaskLength As Integer
            Dim formatEntity As FormatEntity
            Dim param As Object()
            Dim content As String
            Dim setting As ServerSetting = Settings.ServerSettings.Item(serverNo)
            ipAddress = setting.IPAddress
            subnetMask = setting.SubnetMask
            defaultGateway = setting.DefaultGateway

            ' A mask that is empty or made only of dots, such as "...", counts as unset and takes
            ' the model's default mask.
            If String.IsNullOrEmpty(subnetMask.Replace(addressSplitChar, String.Empty)) AndAlso _systemDefault IsNot Nothing Then
                subnetMask = _systemDefault.DefaultNetMask
            End If
            If String.IsNullOrEmpty(defaultGateway.Replace(addressSplitChar, String.Empty)) AndAlso _systemDefault IsNot Nothing Then
                defaultGateway = _systemDefault.DefaultGateway
            End If

            ipAddress = StringUtility.FixAddressString(ipAddress)
            subnetMask = StringUtility.FixAddressString(subnetMask)
            defaultGateway = StringUtility.FixAddressString(defaultGateway)

            subnetMaskLength = StringUtility.GetSubnetMaskLength(subnetMask)

            ' The format string receives {0} the address, {1} the mask length and {2} the gateway.
            param = New Object() {ipAddress, subnetMaskLength, defaultGateway}

            ' The network format is chosen by the server type's name as the key.
            formatEntity = template.GetTemplate(FormatAreas.DirFile, Settings.ServerType.ToString)

            content = String.Format(formatEntity.Value, param)

            Using sw As New StreamWriter(filePath, False, Encoding)
                sw.Write(content)
            End Using
        End Sub

        ''' <summary>システム設定ファイルの出力</summary>
        ''' <param name = "filePath">ファイルパス</param>
        ''' <param name = "template">テンプレート</param>
        Private Sub OutputSystemSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' The DirFile "-1" value is a composite format string, and splitting on "{" gives one
            ' slot per placeholder plus one. Slot i is replaced by the value of the SystemSetting
            ' property named by the Optional entry with key i. For "a={0},b={1}" there are three
            ' slots, and {0} and {1} take slots 0 and 1. Slots without an Optional entry keep
            ' their split text.
            Dim src As String = template.GetTemplateValue(FormatAreas.DirFile, "-1")
            Dim target As String() = src.Split("{"c)
            Dim instance As StreamWriter
            Dim param As String
            Dim formatEntity As FormatEntity

            instance = New StreamWriter(filePath, False, template.Encoding)
            Try
                For i As Integer = 0 To target.Length - 1
                    formatEntity = template.GetTemplate(FormatAreas.Optional, i.ToString)
                    If formatEntity Is Nothing Then
                        Continue For
                    End If
                    param = formatEntity.Value
                    target(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(param, Settings.SystemSetting).ToString
                Next
                param = String.Format(template.GetTemplateValue(FormatAreas.DirFile, "-1"), target)

                instance.Write(param)

            Finally
                If instance IsNot Nothing Then
                    instance.Dispose()
                    instance = Nothing
                End If
            End Try
        End Sub

        Private Sub SetEncoding(ByVal template As TemplateEntity)
            Me.Encoding = template.Encoding

            ' Replacing any UTF-8 encoding with UTF8Encoding(False) makes the network file be
            ' written without a byte order mark.
            If TypeOf Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = New System.Text.UTF8Encoding(False)
            End If
        End Sub

    End Class
End Namespace
