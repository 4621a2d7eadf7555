' Builds gateway configuration files from a set of templates. Each template is routed to a writer
' chosen by its file extension and by the prefix of its source type. Most writers read a source
' text from the application folder, gather one value per placeholder from the template's Content
' or DeviceSpec entries, and write the text merged with those values through String.Format in the
' template's encoding. Each value is described by a comma-separated spec such as "CONST,x" or
' "INDOOR,Name", resolved against Settings, often by property name through ReflectionUtils, and
' optionally reshaped by ManufactureParameter. GetXmlEditData is the recursive core for XML
' output: it emits one formatted row per selected unit, link, channel or placeholder object. The
' indoor function-file map is built lazily once and shared by the function-file writers and the
' FUNCTIONFILE lookups, and a Static object-ID counter carries on across calls on the same
' instance.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml

Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.PathInfo

Imports PSC.Framework.Util
Imports PSC.Framework.Attribute
Imports Midarel.SFC.Utility

Namespace Manager


    ''' <summary>
    ''' ファイル制御クラス。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BACnetFileManager
        Inherits AbstractFileManager

#Region "Constant"
        ''' <summary>[機能ファイルパス]文字列中の IPアドレス区切り文字。</summary>
        Private Const addressSplitChar As Char = "."c
        ''' <summary>
        ''' Separator for every comma-separated template value in this class: the parameters in a
        ''' template's SourceType, Content specs such as "CONST,abc", SubValue pairs such as
        ''' "key,value", and the CHECK, CONTROLLINK and similar type specs. It is also the joiner
        ''' for CONFIGURABLE results and part of the nested column keys "column,index" built in
        ''' GetXmlEditData.
        ''' </summary>
        Private Const templateSplitChar As Char = ","c
        ''' <summary>
        ''' Name patterns for grouped function files. {0:000} pads the group counter to three
        ''' digits, so the second multi group becomes ic_extable_multi_002.xml. Each pattern has its
        ''' own counter in MakeFunctionList and MakeFunctionListWithHeatExchange, and each counter
        ''' starts at 1.
        ''' </summary>
        Private Const FunctionFileMulti = "ic_extable_multi_{0:000}.xml"
        Private Const FunctionFileCustom = "ic_extable_custom_{0:000}.xml"
        Private Const FunctionFileGeneral = "ic_extable_general_{0:000}.xml"
        Private Const FunctionFileHeatExchange = "ic_extable_exchanger_{0:000}.xml"
        ''' <summary>
        ''' The outdoor function file has one fixed name. It is both the file that FUNCTIONOUTDOOR
        ''' templates write and the text inserted for OUTDOOR,FUNCTIONFILE in XML rows, so the
        ''' reference and the file always agree.
        ''' </summary>
        Private Const FunctionFileOutdoor = "ic_extable_outdoor.xml"

        ''' <summary>
        ''' Used only for INDOOR,INSTANCENUMBER, which writes 130 + LocalSerialNo × 256. Serial 3
        ''' gives 130 + 768 = 898, and serial 4 gives 1154. Each serial number therefore gets its
        ''' own span of 256 numbers, offset 130 into that span.
        ''' </summary>
        Private Const InstanceNoBaseValue = 130
        Private Const InstanceNoSpanValue = 256

#End Region

#Region "Field"
        ''' <summary>
        ''' Maps model ID to function file name for every indoor unit. It is filled once, on first
        ''' use through IndoorFunctionList, and never rebuilt, so it reflects the zone settings at
        ''' that moment. Children carry their parent's name. A parent that is not multi, custom or
        ''' generic maps to an empty string.
        ''' </summary>
        Private _indoorFunctionList As Dictionary(Of Integer, String)
        ''' <summary>
        ''' Loaded once in the constructor for the configured system type and model number. The
        ''' EventAddress and EventTrans header values, the BeginObjectID seed and the fallback mask
        ''' and gateway all come from it.
        ''' </summary>
        Private _systemDefault As SystemModelDefault


#End Region

#Region "Property"
        ''' <summary>
        ''' Builds the function-file map lazily on first read. Both InterWorks server types use the
        ''' builder that gives generic units of model type 21 their own exchanger file series. Every
        ''' other server type uses the plain builder.
        ''' </summary>
        Private ReadOnly Property IndoorFunctionList() As Dictionary(Of Integer, String)
            Get
                If (Me._indoorFunctionList Is Nothing) Then
                    If (Settings.ServerType = ServerTypes.BacNetInterWorksServer OrElse _
                        Settings.ServerType = ServerTypes.ModbusInterWorksServer) Then
                        Me.MakeFunctionListWithHeatExchange()
                    Else
                        Me.MakeFunctionList()
                    End If
                End If
                Return Me._indoorFunctionList
            End Get
        End Property

#End Region

#Region "Constructor"
        ''' <summary>
        ''' コンストラクダ。
        ''' </summary>
        ''' <param name="settings">設定情報。</param>
        ''' <param name="equipmentEntity">設備情報。</param>
        ''' <param name="templateCollection">テンプレート。</param>
        ''' <remarks>
        ''' 「設定情報」「設備情報」「ファイルパス設定」は生成されるインスタンスを超えて、
        ''' 共通で使用される情報？
        ''' 「テンプレート」はこのインスタンスでのファイル出力処理を構成するリソース情報？
        ''' </remarks>
        Sub New(ByVal settings As Midarel.Entity.Settings, _
                ByVal equipmentEntity As Midarel.Entity.EquipmentEntity, _
                ByVal templateCollection As Midarel.Entity.TemplateCollection)

            ' The base constructor stores settings, equipment and templates first. The system
            ' default is read afterwards, using the system type and model number of the settings
            ' passed in.
            MyBase.New(settings, equipmentEntity, templateCollection)
            Dim manager As New SystemModelDefaultManager
            Me._systemDefault = manager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)

        End Sub

#End Region

#Region "public Method"
        ''' <summary>
        ''' 機能ファイルを設定に従ってフォルダに出力する。
        ''' </summary>
        ''' <param name="folder">出力フォルダパス。</param>
        Public Overrides Sub OutputFiles(ByVal folder As String)

            ' The BACnet InterWorks server goes through OutputFilesForBNIF, which can skip
            ' secret-only templates. Every other server type writes each template whose extension
            ' is .TXT, .XML or .INTERFACES. A template with any other extension produces nothing
            ' in either path.
            If Settings.ServerType = ServerTypes.BacNetInterWorksServer Then
                Me.OutputFilesForBNIF(folder)

            Else

                For Each template As TemplateEntity In Me.TemplateCollection.Items
                    ' The extension is upper-cased with the invariant culture, so ".xml", ".Xml"
                    ' and ".XML" all reach the same writer.
                    Select Case template.Extension.ToUpperInvariant

                        Case ".TXT"
                            Me.OutputTxtFile(folder, template)

                        Case ".XML"
                            Me.OutputXmlFile(folder, template)

                        Case ".INTERFACES"
                            ' Xmlエディタファイル出力処理
                            Me.OutputInterfaceFile(folder, template)
                    End Select
                Next
            End If
        End Sub

#End Region

#Region "BACNET/IP Interworks Extentionー内部出力用"
        ''---------------------------------------------------------
        ''BACNET/IP Interworks Extentionー内部出力用
        ''---------------------------------------------------------

        Private Sub OutputFilesForBNIF(ByVal folder As String)
            For Each template As TemplateEntity In Me.TemplateCollection.Items
                ' SourceType is upper-cased before it is split, so the secret-only flag matches in
                ' any case, but only as a whole comma-separated item. For example
                ' "CopY,SecretOnly" becomes ["COPY","SECRETONLY"] and matches, while
                ' "COPYSECRETONLY" does not.
                Dim params As List(Of String) = New List(Of String)(template.SourceType.ToUpperInvariant.Split(templateSplitChar))
                ' The empty Then branch is the skip. A template is left out only when all three
                ' conditions hold: detail setting mode is SELF, IsSecretMode is false, and the
                ' template carries the SECRETONLY flag. In every other combination it is
                ' dispatched exactly as in OutputFiles.
                If Settings.SystemSetting.DetailSettingMode = SettingModeType.SELF AndAlso _
                   Not Me.IsSecretMode AndAlso params.Contains(IsSecretOnly) Then
                Else
                    Select Case template.Extension.ToUpperInvariant
                        Case ".TXT"
                            Me.OutputTxtFile(folder, template)

                        Case ".XML"
                            Me.OutputXmlFile(folder, template)

                        Case ".INTERFACES"
                            ' Xmlエディタファイル出力処理
                            Me.OutputInterfaceFile(folder, template)
                    End Select
                End If
            Next
        End Sub

        ''' <summary>
        ''' bacnet code convert support no
        ''' </summary>
        Private Const IsSecretOnly As String = "SECRETONLY"

        ''' <summary>
        ''' テキストファイル出力処理。
        ''' </summary>
        ''' <param name="directory">出力フォルダパス。</param>
        ''' <param name="template">テンプレート。</param>
        Private Sub OutputTxtFile(ByVal directory As String, ByVal template As TemplateEntity)

            ' Branches are tested in this order, and only one runs. A source type starting with
            ' "REPLACECOPY" or "CHECKCOPY" is caught before the final "copy" test, which would
            ' otherwise not match them anyway. A text template whose source type fits none of
            ' these prefixes writes no file.
            If template.SourceType.StartsWith( _
                    "ExchangeTable", _
                    StringComparison.InvariantCultureIgnoreCase) Then
                ' Exchange tables written from this path always use server setting number 1, both
                ' for the header address and for choosing the indoor units listed.
                Me.OutputExchangeTableFile(Path.Combine(directory, template.FileName), template, 1)

            ElseIf template.SourceType.StartsWith( _
                            "TemperatureSetting", _
                            StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputTemperatureSettingFile(Path.Combine(directory, template.FileName), template)

            ElseIf template.SourceType.StartsWith( _
                            "REPLACECOPY", _
                            StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputXmlReplaceCopyFile(Path.Combine(directory, template.FileName), template)

            ElseIf template.SourceType.StartsWith( _
                                    "CHECKCOPY", _
                                    StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputCheckCopyFile(Path.Combine(directory, template.FileName), template)

            ElseIf template.SourceType.StartsWith( _
                                    "copy", _
                                    StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputXmlEditCopyFile(Path.Combine(directory, template.FileName), template)
            End If

        End Sub

        ''' <summary>
        ''' 空調機構成定義ファイル出力処理。
        ''' </summary>
        ''' <param name="directory">出力フォルダパス。</param>
        ''' <param name="template">テンプレート。</param>
        Private Sub OutputXmlFile(ByVal directory As String, ByVal template As TemplateEntity)

            ' XML templates use their own prefix set: EDITCOPY instead of COPY, plus FUNCTION. The
            ' FUNCTION writer receives the folder rather than a full path, because it works out
            ' its own file names.
            If template.SourceType.StartsWith( _
                    "REPLACECOPY", _
                    StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputXmlReplaceCopyFile(Path.Combine(directory, template.FileName), template)

            ElseIf template.SourceType.StartsWith( _
                        "EDITCOPY", _
                        StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputXmlEditCopyFile(Path.Combine(directory, template.FileName), template)

            ElseIf template.SourceType.StartsWith( _
                            "FUNCTION", _
                            StringComparison.InvariantCultureIgnoreCase) Then
                Me.OutputXmlFunctionFile(directory, template)

            End If
        End Sub

        ''' <summary>
        ''' Xmlエディタファイル出力処理。
        ''' </summary>
        ''' <param name="directory">出力フォルダパス。</param>
        ''' <param name="template">テンプレート。</param>
        Private Sub OutputInterfaceFile(ByVal directory As String, ByVal template As TemplateEntity)

            ' Interface files from this path are always built for server setting number 1.
            Me.OutputInterfaceSettingFile( _
                            Path.Combine(directory, template.FileName), template, 1)

        End Sub

        ''' <summary>
        ''' 起動時設定温度ファイル出力処理。
        ''' </summary>
        ''' <param name="filePath">ファイルパス。</param>
        ''' <param name="template">テンプレート。</param>
        Private Sub OutputTemperatureSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)

            ' The writer opens with append False, so an existing file is overwritten. The header
            ' goes out unchanged, followed by one formatted line built from the values gathered
            ' below.
            Using writer As New StreamWriter(filePath, False, template.Encoding)
                '    定型ヘッダーテキスト部の出力
                '    ヘッダーテキスト部の出力
                writer.Write(template.GetTemplateValue(FormatAreas.Header))
                '配置データの作成
                ' フォーマット行
                Dim formatText As String = template.GetTemplateValue(FormatAreas.Format)
                ' フォーマットの中で使用されているインデクスを配列の個数取得
                Dim itemIndex As Object() = formatText.Split("{"c)
                ' 編集データ
                Dim datas As New List(Of Object)
                ' Splitting on "{" yields one more piece than there are placeholders, so the loop
                ' tries a few indices too many. For "a{0}b{1}" the split gives 3 pieces and
                ' indices 0 to 2 are tried. Index 2 is skipped when no Content entry is keyed "2".
                For index As Integer = 0 To itemIndex.Length - 1
                    ' テンプレートの該当インデクスのフォーマット情報を取得
                    Dim format As FormatEntity = _
                        template.GetTemplate(FormatAreas.Content, index.ToString)
                    If format Is Nothing Then
                        Continue For
                    End If
                    ' Each Content value has the form "KIND,argument". Here CONST adds the
                    ' argument text unchanged, and SYSTEMSETTING reads the SystemSetting property
                    ' named by the argument. Kinds are matched by prefix, and a kind matching
                    ' neither adds no value.
                    Dim types As String() = format.Value.Split(templateSplitChar)
                    Dim typeIndex As Integer = 0
                    Select Case True
                        Case types(typeIndex).StartsWith("CONST", StringComparison.InvariantCultureIgnoreCase)
                            typeIndex = 1
                            datas.Add(types(typeIndex))
                        Case types(typeIndex).StartsWith("SYSTEMSETTING", StringComparison.InvariantCultureIgnoreCase)
                            typeIndex = 1
                            datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                types(typeIndex), Settings.SystemSetting))
                    End Select
                    ' The behavior is applied to the list position equal to the Content index.
                    ' This relies on every earlier index having added exactly one value, so that
                    ' positions and placeholder numbers line up.
                    If format.IsBehave Then
                        datas(index) = Me.ManufactureParameter(format.Behavior, datas(index), format.SubValue, False)
                    End If
                Next
                ' フォーマット文字列の取得
                Dim value As String = template.GetTemplateValue(FormatAreas.Format)
                ' ファイルへの書き込み
                writer.Write(String.Format(value, datas.ToArray))
            End Using
        End Sub

        ''' <summary>
        ''' 室外機設定出力処理。
        ''' </summary>
        ''' <param name="filePath">出力先ファイル。</param>
        ''' <param name="template">テンプレート。</param>
        ''' <remarks>フォーマット行の内容：
        ''' 行の定型部分とデータ記述枠の総計と枠数毎の記録型(データ型も含まれている)　</remarks>
        Private Sub OutputExchangeTableFile(ByVal filePath As String, ByVal template As TemplateEntity, ByVal serverNo As Integer)

            Dim server As ServerSetting = Settings.ServerSettings(serverNo)

            ' 出力データ作成は、先にすべてのデータを収集してから行う
            Using writer As New StreamWriter(filePath, False, template.Encoding)
                ' ヘッダーを出力
                writer.Write(GetTableHeader(template, serverNo))
                ' body 室内機設定一覧を取得
                For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorListToServer(serverNo)
                    ' Writes one body line per indoor unit assigned to this server, in the order
                    ' GetIndoorListToServer returns them; GetTableBody builds each line. The
                    ' header, every body line and the footer go through this one writer, so the
                    ' file is replaced in a single pass.
                    writer.Write(GetTableBody(template, indoor))
                Next

                ' footer
                writer.Write(GetTableFooter(template))

            End Using
        End Sub

        ''' <summary>
        ''' Xmlエディタコピーファイル出力処理。
        ''' </summary>
        ''' <param name="filePath">ファイルパス。</param>
        ''' <param name="template">テンプレート。</param>
        Private Sub OutputXmlEditCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' テンプレートのエンコーディングを利用する
            Me.Encoding = template.Encoding

            ' Xmlファイルの取得
            Dim sourcePath As String _
                        = Path.Combine(AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.FormatStartColumn))

            ' The source text path is the template's FormatStartColumn value joined to the
            ' application path. If that file is missing, the method returns before touching the
            ' output, so any earlier output file stays as it was.
            If Not File.Exists(sourcePath) Then
                Return
            End If
            '既にファイルが存在する場合は削除する
            If File.Exists(filePath) Then
                ' The old output is removed before the source is read. If reading or formatting
                ' later throws, no output file is left behind.
                File.Delete(filePath)
            End If
            ' XMLファイルのコピー（一度のFileに対してファイルへの書き込みは一度のみ）
            Dim value As String = String.Empty
            ' The source is read with the template's encoding, set on Me.Encoding just above. The
            ' source file therefore has to be stored in the same encoding as the output.
            Using reader As New StreamReader(sourcePath, Me.Encoding)
                ' ファイル全体のデータを取得
                value = reader.ReadToEnd()
            End Using

            Dim results As New List(Of String)
            ' Each DeviceSpec entry yields one value, in template order, so entry N fills {N} of
            ' the source text. The entry's Column becomes the key prefix for its Format and
            ' Content lookups inside GetXmlEditData. Because the whole source passes through
            ' String.Format, literal braces in it must be doubled.
            For Each format As FormatEntity In Me.GetTemplateSameType(template, FormatAreas.DeviceSpec)
                results.Add(Me.GetXmlEditData(template, format.Column, format.Value))
            Next

            ' ファイルへの書き込み
            Using writer As New StreamWriter(filePath, False, template.Encoding)
                writer.Write(String.Format(value, results.ToArray))
            End Using
        End Sub

        ''' <summary>
        ''' Xmlエディタ機能ファイル出力処理。
        ''' </summary>
        ''' <param name="directory">出力フォルダパス</param>
        ''' <param name="template">テンプレート。</param>
        Private Sub OutputXmlFunctionFile(ByVal directory As String, ByVal template As TemplateEntity)

            ' テンプレートのエンコーディングを利用する
            Me.Encoding = template.Encoding

            ' Xmlファイルの取得
            Dim sourcePath As String _
                        = Path.Combine(AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.FormatStartColumn))

            If Not File.Exists(sourcePath) Then
                Return
            End If
            ' Xmlファイルをいったん取得する
            Dim filedata As String = String.Empty
            ' フォーマット文字列の取得
            Using reader As New StreamReader(sourcePath, Me.Encoding)
                filedata = reader.ReadToEnd()

            End Using

            ' FUNCTIONINDOOR writes one file per selected parent unit, and FUNCTIONOUTDOOR writes
            ' one fixed-name file. Any other FUNCTION source type reads the source but writes
            ' nothing.
            If True = template.SourceType.StartsWith( _
                        "FUNCTIONINDOOR", _
                        StringComparison.InvariantCultureIgnoreCase) Then
                ' Units are selected by a substring match of the template file's base name against
                ' their mapped names. A template named ic_extable_multi.xml selects every unit
                ' mapped to ic_extable_multi_001.xml, ic_extable_multi_002.xml and so on, children
                ' included. The IsParent test below then drops the children.
                For Each indoorNo As Integer In Me.GetFunctionFileList(template.FileName)
                    Dim indoor As IndoorSetting = Settings.ZoneSetting.GetIndoorSetting(indoorNo)
                    If Not indoor.IsParent Then
                        ' 親機でない場合は処理しない
                        Continue For
                    End If
                    Dim results As New List(Of String)
                    For Each format As FormatEntity In Me.GetTemplateSameType(template, FormatAreas.DeviceSpec)
                        ' The parent unit is passed as the target, so TARGET, CONTROLMODE and
                        ' INDOOR,CONTROLLINK specs in the DeviceSpec entries refer to this unit.
                        results.Add(Me.GetXmlEditData(template, format.Column, format.Value, indoor))
                    Next
                    ' Parents in one group share a file name, so several parents can lead to the
                    ' same path. Each later parent deletes and rewrites that file, which leaves
                    ' the content built for the last parent of the group.
                    Dim filePath As String = _
                        Path.Combine(directory, IndoorFunctionList(indoorNo))
                    If File.Exists(filePath) Then
                        '同一ファイルはEXCEPTIONになるため
                        File.Delete(filePath)
                    End If
                    Using writer As New StreamWriter(filePath, False, template.Encoding)
                        writer.Write(String.Format(filedata, results.ToArray))
                    End Using
                Next
            ElseIf True = template.SourceType.StartsWith( _
                                "FUNCTIONOUTDOOR", _
                                StringComparison.InvariantCultureIgnoreCase) Then
                ' Outdoor values are built without a target, so a TARGET spec in this template
                ' yields Nothing as its row object.
                Dim results As New List(Of String)
                For Each format As FormatEntity In Me.GetTemplateSameType(template, FormatAreas.DeviceSpec)
                    results.Add(Me.GetXmlEditData(template, format.Column, format.Value))
                Next
                Dim filePath As String = _
                    Path.Combine(directory, FunctionFileOutdoor)
                If File.Exists(filePath) Then
                    '同一ファイルはEXCEPTIONになるため
                    File.Delete(filePath)
                End If
                ' ファイルへの書き込み
                Using writer As New StreamWriter(filePath, False, template.Encoding)
                    writer.Write(String.Format(filedata, results.ToArray))
                End Using

            End If

        End Sub

        ''' <summary>
        ''' Xmlエディタ複製先ファイル出力処理。
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputXmlReplaceCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)

            ' 設定がなければ値の取得ができないのでファイルを出力できません。
            If Me.Settings Is Nothing Then
                Return
            End If

            ' テンプレートのエンコーディングを利用する
            Me.Encoding = template.Encoding

            ' Xmlファイルの取得
            Dim sourcePath As String _
                        = Path.Combine(AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.FormatStartColumn))

            If Not File.Exists(sourcePath) Then
                Return
            End If
            '既にファイルが存在する場合は削除する
            If File.Exists(filePath) Then
                File.Delete(filePath)
            End If
            ' XMLファイルのコピー（一度のFileに対してファイルへの書き込みは一度のみ）
            Dim value As String = String.Empty
            Using reader As New StreamReader(sourcePath, Me.Encoding)
                ' ファイル全体のデータを取得
                value = reader.ReadToEnd()
            End Using

            ' 列数を調べる
            Dim columnCount As Integer = Convert.ToInt32(template.GetTemplateValue(FormatAreas.Format))

            ' 編集結果の設定
            Dim edit_result As New List(Of Object)

            ' The placeholder count is read from the Format area and converted with
            ' Convert.ToInt32, so that entry must hold a plain integer. Content entries keyed "0"
            ' up to count-1 supply the values, and any missing key is skipped.
            For column As Integer = 0 To columnCount - 1

                Dim format As FormatEntity = template.GetTemplate(FormatAreas.Content, column.ToString)
                If (format Is Nothing) Then
                    Continue For
                End If
                ' Here the first item must equal the kind exactly, unlike the StartsWith tests in
                ' the text writers. A kind that matches no case adds no value.
                Dim valueTypes As String() = format.Value.Split(templateSplitChar)
                ' 該当インデックスを検索
                Dim indexNo As Integer = 0

                Select Case True

                    Case valueTypes(indexNo).Equals("CONST", StringComparison.InvariantCultureIgnoreCase)
                        indexNo = 1
                        edit_result.Add(valueTypes(indexNo))

                        ' system setting
                    Case valueTypes(indexNo).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase)
                        ' An index of 0 is passed in, but GetEditDataSystemSetting always reads
                        ' the second item. "SYSTEM,Name" therefore behaves like the other kinds
                        ' here.
                        edit_result.Add(Me.GetEditDataSystemSetting(valueTypes, indexNo, format.SubValue))

                        ' server setting.
                    Case valueTypes(indexNo).Equals("SERVER", StringComparison.InvariantCultureIgnoreCase)
                        indexNo = 1
                        Select Case True
                            Case valueTypes(indexNo).Equals("BROADCAST", StringComparison.InvariantCultureIgnoreCase)
                                ' BROADCAST derives the broadcast address from the BACnet server's
                                ' IP and mask through SetNetAddress, and only the broadcast result
                                ' is written. Per octet, 10 with mask 240 gives 15.
                                Dim ipAddress As String = StringUtility.FixAddressString(Settings.BACnetServerSetting.IPAddress)
                                Dim subnetMask As String = StringUtility.FixAddressString(Settings.BACnetServerSetting.SubnetMask)
                                Dim network As String = String.Empty
                                Dim broadcast As String = String.Empty
                                Me.SetNetAddress(ipAddress, subnetMask, network, broadcast)

                                edit_result.Add(broadcast)
                            Case Else
                                edit_result.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                    valueTypes(indexNo), Settings.BACnetServerSetting))
                        End Select
                        ' COV setting
                    Case valueTypes(indexNo).Equals("BACNET", StringComparison.InvariantCultureIgnoreCase)
                        indexNo = 1
                        Select Case True
                            Case valueTypes(indexNo).Equals("DEFAULTROUTER", StringComparison.InvariantCultureIgnoreCase)
                                ' A default router made only of dots, such as "...", counts as
                                ' unset and is written as empty text. Any other value is the raw
                                ' BACnetSetting property named by the second item.
                                If String.IsNullOrEmpty(Me.Settings.BACnetSetting.DefaultRouter.Replace(".", String.Empty)) Then
                                    edit_result.Add(String.Empty)
                                Else
                                    edit_result.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                        valueTypes(indexNo), Settings.BACnetSetting))
                                End If
                            Case Else
                                edit_result.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                    valueTypes(indexNo), Settings.BACnetSetting))
                        End Select

                        ' パートナー
                    Case valueTypes(indexNo).Equals("PARTNER", StringComparison.InvariantCultureIgnoreCase)
                        indexNo = 1
                        Select Case True
                            Case valueTypes(indexNo).Equals("CONTROL", StringComparison.InvariantCultureIgnoreCase)
                                ' CONTROL writes a Boolean value: True when at least one control
                                ' partner is configured.
                                edit_result.Add(Settings.ControlCommunicationSetting.Partners.Count > 0)

                                ' IPアドレスを取得する。
                            Case valueTypes(indexNo).Equals("ADDRESS", StringComparison.InvariantCultureIgnoreCase)
                                ' ADDRESS joins every partner address, each passed through
                                ' FixAddressString, with single spaces. Trim removes the leading
                                ' space left by the first append, and an empty partner list gives
                                ' an empty string.
                                Dim ipAddress As String = String.Empty
                                For Each partner As ControlPartnerEntity In Settings.ControlCommunicationSetting.Partners
                                    ipAddress = String.Format("{0} {1}", ipAddress, _
                                                              StringUtility.FixAddressString(partner.IPAddress))
                                Next
                                edit_result.Add(ipAddress.Trim)

                        End Select

                        ' ディジタル入力のためのチャネル
                    Case valueTypes(indexNo).Equals("DIOUSE", StringComparison.InvariantCultureIgnoreCase)
                        indexNo = 1
                        ' DIOチャネルの使用チェック処理 
                        Dim used As Boolean = False
                        ' チャンネル確認
                        Dim nodeID As Integer = Convert.ToInt32(valueTypes(indexNo))
                        For channel As Integer = 0 To Settings.GatawayServerSettings(0).DigitalIOCount - 1
                            ' DIOチャンネルとのマッチング
                            If Settings.GatawayServerSettings(0).DigitalIOInterface(channel).InterfaceNo = nodeID Then
                                used = True
                                Exit For
                            End If
                        Next
                        edit_result.Add(used)

                        ' ディジタル入力プライオリティ
                    Case valueTypes(indexNo).Equals("PRIORITY", StringComparison.InvariantCultureIgnoreCase)
                        edit_result.Add(Me.GetEditDataPrioritySetting(valueTypes, indexNo))

                        ' Foreign Device
                    Case valueTypes(indexNo).Equals("FOREIGNDEVICE", StringComparison.InvariantCultureIgnoreCase)
                        edit_result.Add(Me.GetEditDataForeignDeviceSetting(valueTypes, indexNo, format.SubValue))

                        ' ポーリングシステムOK
                    Case valueTypes(indexNo).Equals("POLLINGSYSTEM", StringComparison.InvariantCultureIgnoreCase)

                        'ポーリングシステムは1つでも使用可能なら使用可能
                        Dim pollingFlag As Integer = 0
                        ' POLLINGSYSTEM writes 1 as soon as any SystemSetting property named in
                        ' SubValue equals Permitted, and 0 otherwise. It writes the numbers 1 and
                        ' 0 rather than True and False, and an empty SubValue gives 0.
                        For Each key As String In format.SubValue
                            Dim PermittedValue As Permissions = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(key, Me.Settings.SystemSetting), Permissions)

                            If PermittedValue = [Permissions].Permitted Then
                                pollingFlag = 1
                                Exit For
                            End If
                        Next
                        edit_result.Add(pollingFlag)

                End Select
                ' As in the other writers, the behavior targets the list position equal to the
                ' column number. Every earlier column must therefore have added exactly one value.
                If format.IsBehave Then
                    edit_result(column) = Me.ManufactureParameter(format.Behavior, edit_result(column), format.SubValue, False)
                End If
            Next
            Using writer As New StreamWriter(filePath, False, template.Encoding)
                writer.Write(String.Format(value, edit_result.ToArray))
            End Using

        End Sub

        ''' <summary>
        ''' Copies a source file unchanged, but only when the template's Format entry evaluates to
        ''' true. "CONST,True" always copies. "SYSTEM,Name" reads a system setting and maps its text
        ''' through SubValue pairs "value,True/False". Any other kind, or no matching pair, leaves
        ''' flowData False. In that case nothing is written, and any existing output has already
        ''' been deleted above.
        ''' </summary>
        Private Sub OutputCheckCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)
            If Me.Settings Is Nothing Then
                Return
            End If

            ' テンプレートのエンコーディングを利用する
            Me.Encoding = template.Encoding

            ' Xmlファイルの取得
            Dim sourcePath As String = Path.Combine(AppUtils.GetAppPath, template.GetTemplateValue(FormatAreas.FormatStartColumn))

            If Not File.Exists(sourcePath) Then
                Return
            End If
            '既にファイルが存在する場合は削除する
            If File.Exists(filePath) Then
                File.Delete(filePath)
            End If
            ' XMLファイルのコピー（一度のFileに対してファイルへの書き込みは一度のみ）
            Dim formatdata As FormatEntity = template.GetTemplate(FormatAreas.Format)
            ' The Format entry is fetched without a column key. Its Value is split into the kind
            ' and its argument.
            Dim types As String() = formatdata.Value.Split(templateSplitChar)
            Dim flowData As Boolean = False
            Select Case True
                Case types(0).Equals("CONST", StringComparison.InvariantCultureIgnoreCase)
                    flowData = Convert.ToBoolean(types(1))
                Case types(0).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase)
                    Dim EditData As Object = Me.GetEditDataSystemSetting(types, 1, formatdata.SubValue)
                    For Each subvalue As String In formatdata.SubValue
                        Dim datatype As String() = subvalue.Split(templateSplitChar)
                        ' The setting's text is compared without regard to case, and the first
                        ' matching pair decides. A setting value Permitted with the pair
                        ' "Permitted,True" enables the copy.
                        If datatype(0).Equals(EditData.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                            flowData = Convert.ToBoolean(datatype(1))
                            Exit For
                        End If
                    Next
            End Select

            If flowData Then
                File.Copy(sourcePath, filePath, True)
            End If
        End Sub

        ''' <summary>
        ''' 室外機設定のヘッダー部分の情報を作成する。
        ''' </summary>
        ''' <param name="template">書式情報。</param>
        ''' <returns>作成されたヘッダーテキスト。</returns>
        Private Function GetTableHeader(ByVal template As TemplateEntity, ByVal serverNo As Integer) As String

            ' Placeholders are filled by plain text replacement, not String.Format, so other
            ' braces in the header survive. A placeholder that is absent from the header is simply
            ' not inserted.
            Dim value As String = template.GetTemplateValue(FormatAreas.Header)
            ' ServerのIPアドレスを用意する
            value = value.Replace("{Address}", StringUtility.FixAddressString(Settings.ServerSettings(serverNo).IPAddress))

            value = value.Replace("{AssemblyProduct}", GetAssemblyProduct())
            value = value.Replace("{AssemblyVersion}", GetAssemblyVersion())

            value = value.Replace("{TemperatureUnit}", Me.Settings.SystemSetting.TemperatureUnit.ToString)
            value = value.Replace("{TemperatureInterval}", Me.Settings.SystemSetting.TemperatureInterval.ToString)

            ' COV options are written as their integer values through Convert.ToInt32. The unicast
            ' target is written as the DNET number and the address joined by a dot.
            value = value.Replace("{CovAddress}", Convert.ToInt32(Me.Settings.BACnetSetting.CovAddress).ToString)
            ' netとmac部分にアドレスをコンバートする。
            value = value.Replace("{CovUnicast}", _
                            String.Format("{0}.{1}", Me.Settings.BACnetSetting.CovUnicastDNET, Me.Settings.BACnetSetting.CovUnicastAddress))
            value = value.Replace("{CovTrans}", Convert.ToInt32(Me.Settings.BACnetSetting.CovTransmissionMethod).ToString)
            value = value.Replace("{CovConfirmed}", Convert.ToInt32(Me.Settings.BACnetSetting.ConfirmedCovNotification).ToString)
            value = value.Replace("{CovProcessID}", Me.Settings.BACnetSetting.SubscriberProcessID.ToString())

            ' Event Address
            value = value.Replace("{EventAddress}", Me._systemDefault.Options.GetKeyValueEntity("EventAddress").Value)
            ' The event address and event transmission values come from the system defaults rather
            ' than user settings. Both keys are expected to be present in its Options.
            value = value.Replace("{EventTrans}", Me._systemDefault.Options.GetKeyValueEntity("EventTrans").Value)

            value = value.Replace("{ReceiveUdpPort}", Me.Settings.BACnetSetting.ListeningPort.ToString())
            value = value.Replace("{TransmitUdpPort}", Me.Settings.BACnetSetting.BroadcastPort.ToString())

            ' タブは自動置換されてしまうのでその処理。
            value = value.Replace("\t", vbTab)

            ' The two-character sequence backslash-t is turned into a real tab only after every
            ' substitution. A substituted value containing that sequence is therefore converted as
            ' well.
            Return value
        End Function

        ''' <summary>
        ''' 室外機毎の設定情報を作成する。
        ''' </summary>
        ''' <param name="template">書式情報。</param>
        ''' <param name="indoor">設定情報。</param>
        ''' <returns>作成された室外機設定。</returns>
        Private Function GetTableBody(ByVal template As TemplateEntity, ByVal indoor As IndoorSetting) As String

            ' フォーマット行
            Dim formatText As String = template.GetTemplateValue(FormatAreas.Format)

            ' フォーマットの中で使用されているインデクスを配列の個数取得
            Dim itemIndex As Object() = formatText.Split("{"c)

            ' 編集データ
            Dim datas As New List(Of Object)
            ' The loop bound comes from the same split on "{" used in the temperature writer.
            ' Content keys here are plain indices "0", "1" and so on, shared by all rows of the
            ' table.
            For index As Integer = 0 To itemIndex.Length - 1

                ' テンプレートの該当インデクスのフォーマット情報を取得
                Dim format As FormatEntity = _
                    template.GetTemplate(FormatAreas.Content, index.ToString)

                If (format Is Nothing) Then
                    Continue For
                End If

                ' Kinds are matched with StartsWith here, so "CONSTANT,x" also counts as CONST.
                ' The order of the cases decides which prefix wins.
                Dim valueTypes As String() = format.Value.Split(templateSplitChar)
                Dim indexNo As Integer = 0

                Select Case True

                    ' その他室内機以外の処理
                    ' 定数の処理
                    Case valueTypes(indexNo).StartsWith("CONST", StringComparison.InvariantCultureIgnoreCase)
                        indexNo = 1
                        datas.Add(valueTypes(indexNo))

                        ' 親機の室内機データ取得 
                        ' bu	
                    Case valueTypes(indexNo).StartsWith("OUTDOOR", _
                                    StringComparison.InvariantCultureIgnoreCase)
                        ' A multi unit uses its connected outdoor setting. Any other unit gets an
                        ' OutdoorSetting built from the indoor and outdoor capacity tables and
                        ' stamped with numbers taken from the indoor unit, so the same outdoor
                        ' property names work in both cases.
                        indexNo = 1
                        Dim outdoor As OutdoorSetting = Nothing
                        If indoor.IsMulti Then
                            outdoor = Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                        Else
                            Dim indoor_capacity As IndoorCapacity = EquipmentEntity.GetIndoorCapacity(CType(indoor.ModelType, Integer), indoor.CapacityNo)
                            Dim outdoor_capacity As OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(CType(indoor.UnitType, Integer), indoor_capacity.OutdoorNo)
                            outdoor = New OutdoorSetting(indoor, indoor_capacity, outdoor_capacity)
                            outdoor.No = indoor.OutdoorUnitNo
                            outdoor.LocalSerialNo = indoor.OutdoorLocalSerialNo
                            outdoor.IndoorSerialNo = indoor.ModelID
                            outdoor.ModelName = outdoor_capacity.Name
                        End If
                        datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                  valueTypes(indexNo), outdoor))

                    Case valueTypes(indexNo).StartsWith("ADDRESS", _
                                    StringComparison.InvariantCultureIgnoreCase)
                        indexNo = 1
                        datas.Add(ReflectionUtils.GetPropertyValue( _
                                  valueTypes(indexNo), indoor))

                        ' 馬力
                    Case valueTypes(indexNo).StartsWith("HORSEPOWER", _
                                    StringComparison.InvariantCultureIgnoreCase)
                        ' HORSEPOWER takes HorsePower from the capacity table when a capacity is
                        ' found. Otherwise it reads the indoor property named by the first item
                        ' itself.
                        Dim parent As IndoorCapacity = EquipmentEntity.GetIndoorCapacity(CType(indoor.ModelType, Integer), indoor.CapacityNo)
                        If Not parent Is Nothing Then
                            datas.Add(parent.HorsePower)
                        Else
                            datas.Add(ReflectionUtils.GetPropertyValue( _
                                                   valueTypes(indexNo), indoor))
                        End If

                    Case Else
                        ' Any other kind names an indoor property. With an INDOOR prefix the
                        ' second item is the property name; otherwise the first item is.
                        ' "INDOOR,Name" and "Name" therefore read the same property.
                        If valueTypes(indexNo).StartsWith("INDOOR", _
                                    StringComparison.InvariantCultureIgnoreCase) Then
                            indexNo = 1
                        End If
                        datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                  valueTypes(indexNo), indoor))
                End Select
                If format.IsBehave Then
                    datas(index) = Me.ManufactureParameter(format.Behavior, datas(index), format.SubValue, False)
                End If
            Next

            ' フォーマット文字列の取得
            Dim itemstring As String = template.GetTemplateValue(FormatAreas.Format).Replace("\t", vbTab)

            ' The row is formatted with the invariant culture, so decimal values use a dot
            ' whatever the machine locale. Tabs are expanded in the format line first.
            Return String.Format(CultureInfo.InvariantCulture, itemstring, datas.ToArray)
        End Function

        ''' <summary>
        ''' 室外機設定のフッダー部に記録する情報を作成する。
        ''' </summary>
        ''' <param name="template">書式情報。</param>
        ''' <returns>作成されたフッダーテキスト。</returns>
        Private Function GetTableFooter(ByVal template As TemplateEntity) As String

            ' フォーマット文字列の取得
            Dim value As String = template.GetTemplateValue(FormatAreas.Footer)

            ' タブは自動置換されてしまうのでその処理。
            value = value.Replace("\t", vbTab)
            ' Besides expanding tabs, every asterisk in the footer is removed before it is
            ' written.
            value = value.Replace("*", String.Empty)
            Return value
        End Function

        ''' <summary>
        ''' 設定から、対象の出力データを編集し取得する。
        ''' </summary>
        ''' <param name="template">テンプレート</param>
        ''' <param name="columnString">枠数番号(string)</param>
        ''' <param name="typeValue">データ型</param>
        ''' <returns>編集されたデータ（文字列）</returns>
        ''' <remarks></remarks>
        Private Function GetXmlEditData(ByVal template As TemplateEntity, ByVal columnString As String, ByVal typeValue As String) As String
            ' Overload without a target. TARGET specs then repeat over Nothing, and CONTROLMODE or
            ' INDOOR,CONTROLLINK specs have no unit or input to read.
            Return Me.GetXmlEditData(template, columnString, typeValue, Nothing)
        End Function

        ''' <summary>
        ''' 設定から、対象の出力データを編集し取得する。
        ''' </summary>
        ''' <param name="template">テンプレート</param>
        ''' <param name="columnString">枠数番号(string)</param>
        ''' <param name="typeValue">データ型</param>
        ''' <param name="targetItem">汎用使用可能オブジェクト</param>
        ''' <returns>編集されたデータ（文字列）</returns>
        ''' <remarks></remarks>
        Private Function GetXmlEditData(ByVal template As TemplateEntity, ByVal columnString As String, ByVal typeValue As String, ByVal targetItem As Object) As String
            ' 編集結果を初期化
            Dim result As String = String.Empty

            ' 最初のModel_ObjectIDの決定（デフォルトの設置ファイルから）
            Static modelObjectID As Integer = _
                                Convert.ToInt32(Me._systemDefault.Options.GetKeyValueEntity("BeginObjectID").Value)

            ' A Static local in an instance method keeps one counter per instance of this class.
            ' It is seeded from BeginObjectID on the first call, and each MODELOBJECTID cell uses
            ' it and then adds one, across all templates and recursive calls. A second OutputFiles
            ' run on the same instance continues from where the first one stopped.
            Dim values As New List(Of Object)
            ' The first item of the type spec chooses which objects to repeat over, and later
            ' items refine that choice. An unrecognised first item leaves the list empty, and the
            ' method then returns an empty string.
            Dim types As String() = typeValue.Split(templateSplitChar)

            Select Case True
                ' 親機はいくつかの条件で複数を対象とする。
                Case types(0).Equals("INDOOR", StringComparison.InvariantCultureIgnoreCase)
                    ' INDOOR takes every unit in GetIndoorList order, or only parent units when
                    ' the second item is PARENTONLY.
                    Dim parentOnly As Boolean = False
                    If types.Length > 1 Then
                        parentOnly = types(1).Equals("PARENTONLY", StringComparison.InvariantCultureIgnoreCase)
                    End If

                    ' すべての親機に対して設定を行う場合。
                    ' valuesは配列化しなけばならないのでオブジェクトを代入する。
                    For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                        If parentOnly AndAlso Not indoor.IsParent Then
                            ' 親機のみで親機ではない場合。
                            Continue For
                        End If
                        values.Add(indoor)
                    Next

                    ' すべての機種を対象とする場合
                Case types(0).Equals("OUTDOOR", StringComparison.InvariantCultureIgnoreCase)
                    ' values は配列化しなけばならないのでオブジェクトを代入する。
                    values.AddRange(Settings.OutdoorSettings.ToArray)

                    ' 設定の対象を与えて置く場合
                Case types(0).Equals("TARGET", StringComparison.InvariantCultureIgnoreCase)
                    ' ターゲットアイテムを追加する。
                    values.Add(targetItem)

                ' COMMON, a true CHECK and a true BACNETSETTING each add one placeholder object,
                ' so the row is emitted exactly once. A false check emits nothing, which lets a
                ' template drop a whole block when a function is not in use.
                Case types(0).Equals("COMMON", StringComparison.InvariantCultureIgnoreCase)
                    ' dummyを追加する
                    values.Add(New Object)

                ' The second item is matched to an IOFunctions member. USECONTROL tests it against
                ' the control links and USEDIO against the digital I/O channels. Any other third
                ' item leaves the check False.
                Case types(0).Equals("CHECK", StringComparison.InvariantCultureIgnoreCase)
                    Dim result_check As Boolean = False
                    Dim target As IOFunctions = CType( _
                        StringUtility.GetMatchEnum(types(1), GetType(IOFunctions)), IOFunctions)
                    Select Case True
                        Case types(2).Equals("USECONTROL", StringComparison.InvariantCultureIgnoreCase)
                            result_check = Me.CheckUseFunctionControl(target)
                        Case types(2).Equals("USEDIO", StringComparison.InvariantCultureIgnoreCase)
                            result_check = Me.CheckUseFunctionDIO(target)
                    End Select
                    If result_check Then
                        values.Add(New Object)
                    End If

                ' CONTROLMODE keeps the target unit only when the Mode property named by the
                ' second item converts to True.
                Case types(0).Equals("CONTROLMODE", StringComparison.InvariantCultureIgnoreCase)
                    Dim indoor As IndoorSetting = CType(targetItem, IndoorSetting)
                    If Convert.ToBoolean(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                        types(1), indoor.ControlLink.Mode)) Then
                        values.Add(targetItem)
                    End If

                    ' 制御通信装置使用はservernoまたは、連結番号で検索して与える。
                Case types(0).Equals("CONTROLLINK", StringComparison.InvariantCultureIgnoreCase)
                    ' The second item names the IOFunctions member. SERVER keeps only the first
                    ' matching link for each server number, so matching links on servers 1, 1 and
                    ' 2 give two entries. SIGNAL,n keeps every matching link on server n.
                    Dim target As IOFunctions = CType( _
                        StringUtility.GetMatchEnum(types(1), GetType(IOFunctions)), IOFunctions)
                    Select Case True
                        Case types(2).Equals("SERVER", StringComparison.InvariantCultureIgnoreCase)
                            Dim listNo As New List(Of Integer)
                            For Each item As ControlLinkEntity In Settings.ControlCommunicationSetting.Links
                                If listNo.Contains(item.ServerNo) Then
                                    Continue For
                                End If
                                If item.IOFunction = target Then
                                    values.Add(item)
                                    listNo.Add(item.ServerNo)
                                End If
                            Next
                        Case types(2).Equals("SIGNAL", StringComparison.InvariantCultureIgnoreCase)
                            Dim selectNo As Integer = Convert.ToInt32(types(3))
                            For Each item As ControlLinkEntity In Settings.ControlCommunicationSetting.Links
                                If item.ServerNo = selectNo AndAlso item.IOFunction = target Then
                                    values.Add(item)
                                End If
                            Next
                    End Select
                    ' The collected objects are sorted with the default comparer, so the entries
                    ' gathered here must be comparable with each other.
                    values.Sort()
                    ' インライン制御または同時実行制御を取得する。
                Case types(0).Equals("CONTROLINDOOR", StringComparison.InvariantCultureIgnoreCase)
                    ' Both options read the ControlLink collection named by the second item.
                    ' INTERLOCK gives every distinct active input of that name across all units.
                    ' OBJECT gives the units that share the target input.
                    Select Case True
                            ' インタロックリストを取得する。
                        Case types(2).Equals("INTERLOCK", StringComparison.InvariantCultureIgnoreCase)
                            values.AddRange(Me.GetInterlockTargetList(types(1)).ToArray)
                        Case types(2).Equals("OBJECT", StringComparison.InvariantCultureIgnoreCase)
                            values.AddRange(Me.GetSameInputIndoorList(types(1), DirectCast(targetItem, ControlInputEntity)).ToArray)
                    End Select

                ' INTERFACE repeats over each digital I/O interface of gateway server setting 0
                ' that has at least one channel for the named function.
                Case types(0).Equals("INTERFACE", StringComparison.InvariantCultureIgnoreCase)
                    Dim targetIO As IOFunctions = CType(StringUtility.GetMatchEnum(types(1), GetType(IOFunctions)), IOFunctions)
                    For channel As Integer = 0 To Settings.GatawayServerSettings(0).DigitalIOCount - 1
                        Dim dio As RelayInterface = Settings.GatawayServerSettings(0).DigitalIOInterface(channel)
                        If dio.GetChannelList(targetIO).Length > 0 Then
                            values.Add(dio)
                        End If
                    Next
                Case types(0).Equals("BACNETSETTING", StringComparison.InvariantCultureIgnoreCase)
                    If Convert.ToBoolean(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                        types(1), Settings.BACnetSetting)) Then
                        values.Add(New Object)
                    End If

            End Select

            ' The row format is looked up by column key. Content keys are "column,index": column
            ' "3" and index 1 give "3,1", and a CHILDELEMENT at that cell nests further, to keys
            ' such as "3,1,0".
            Dim formatText As String = template.GetTemplateValue(FormatAreas.Format, columnString)

            Dim itemIndex As Object() = formatText.Split("{"c)

            ' Each selected object produces one formatted row, and the rows are appended with no
            ' separator between them.
            For Each value As Object In values

                Dim datas As New List(Of Object)

                For index As Integer = 0 To itemIndex.Length - 1

                    Dim columnKey As String = String.Format("{0}{1}{2}", columnString, templateSplitChar, index.ToString)
                    Dim format As FormatEntity _
                        = template.GetTemplate(FormatAreas.Content, columnKey)

                    If (format Is Nothing) Then
                        Continue For
                    End If

                    Dim valueTypes As String() = format.Value.Split(templateSplitChar)
                    Dim indexNo As Integer = 0

                    Select Case True

                        ' 定数指定
                        Case valueTypes(indexNo).Equals("CONST", StringComparison.InvariantCultureIgnoreCase)
                            indexNo = 1
                            datas.Add(valueTypes(indexNo))

                            ' 枠子要素の設定
                        Case valueTypes(indexNo).Equals("CHILDELEMENT", StringComparison.InvariantCultureIgnoreCase)
                            ' CHILDELEMENT recurses with the first SubValue as the new type spec
                            ' and this cell's key as the column. The nested rows come back as a
                            ' single text value, and the recursion carries no target.
                            datas.Add(Me.GetXmlEditData(template, columnKey, format.SubValue(0)))

                            ' 基本設定
                        Case valueTypes(indexNo).Equals("BASESETTING", StringComparison.InvariantCultureIgnoreCase)
                            datas.Add(Me.GetEditDataBaseSetting(valueTypes, indexNo))

                            ' BACnet setting
                        Case valueTypes(indexNo).Equals("BACNETSETTING", StringComparison.InvariantCultureIgnoreCase)
                            datas.Add(Me.GetEditDataBACnetSetting(valueTypes, indexNo))

                            ' system setting
                        Case valueTypes(indexNo).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase)
                            datas.Add(Me.GetEditDataSystemSetting(valueTypes, indexNo, format.SubValue))

                            ' プライオリティセッティング
                        Case valueTypes(indexNo).Equals("PRIORITY", StringComparison.InvariantCultureIgnoreCase)
                            datas.Add(Me.GetEditDataPrioritySetting(valueTypes, indexNo))

                            ' 室内機データ取得
                        Case valueTypes(indexNo).Equals("INDOOR", StringComparison.InvariantCultureIgnoreCase)
                            indexNo = 1
                            Select Case True
                                Case valueTypes(indexNo).Equals("FUNCTIONFILE", StringComparison.InvariantCultureIgnoreCase)
                                    ' FUNCTIONFILE gives the row unit's function file name from
                                    ' the lazy map. An object that is not an IndoorSetting gives
                                    ' an empty string.
                                    datas.Add(GetFunctionFileName(value))

                                Case valueTypes(indexNo).Equals("HORSEPOWER", StringComparison.InvariantCultureIgnoreCase)
                                    Dim indoor As IndoorSetting = CType(value, IndoorSetting)
                                    ' For a multi unit, horsepower is summed over its group. A
                                    ' parent counts itself and the units whose ParentID is its
                                    ' ModelID. A child counts itself, its siblings and its parent.
                                    ' A parent of 8 with two children of 4 gives 16 on every row
                                    ' of the group.
                                    If indoor.IsMulti Then
                                        Dim parentList As List(Of IndoorSetting) = New List(Of IndoorSetting)
                                        For Each item As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
                                            If Not item.IsMulti Then
                                                Continue For
                                            End If
                                            If indoor Is item Then
                                                parentList.Add(indoor)
                                            ElseIf Not indoor.IsParent AndAlso indoor.ParentID = item.ParentID Then
                                                parentList.Add(item)
                                            ElseIf Not indoor.IsParent AndAlso indoor.ParentID = item.ModelID Then
                                                parentList.Add(item)
                                            ElseIf indoor.IsParent AndAlso indoor.ModelID = item.ParentID Then
                                                parentList.Add(item)
                                            End If
                                        Next
                                        Dim horsePowerNumber As Decimal = Decimal.Zero
                                        For Each parent As IndoorSetting In parentList
                                            Dim capacity As IndoorCapacity = EquipmentEntity.GetIndoorCapacity(parent.ModelType, parent.CapacityNo)
                                            horsePowerNumber = Decimal.Add(horsePowerNumber, Convert.ToDecimal(capacity.HorsePower))
                                        Next
                                        datas.Add(horsePowerNumber)
                                    Else
                                        Dim capacity As IndoorCapacity = EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                                        datas.Add(capacity.HorsePower)
                                    End If

                                Case valueTypes(indexNo).Equals("CONTROLLINK", StringComparison.InvariantCultureIgnoreCase)
                                    ' Reads the ControlInputCollection named by the third item
                                    ' from the unit's ControlLink. It then finds the entry
                                    ' matching the ControlInputEntity target and reads the
                                    ' property named by the fourth item from that entry.
                                    Dim item As IndoorSetting = DirectCast(value, IndoorSetting)
                                    indexNo = 2

                                    ' 制御入力　上部分
                                    Dim controlInputCollection As ControlInputCollection = _
                                        CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                        valueTypes(indexNo), item.ControlLink), ControlInputCollection)
                                    ' valueにはInputCollectionが入っている。
                                    indexNo = 3
                                    ' inputCollectionの一覧から対象の物を探す
                                    datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                        valueTypes(indexNo), controlInputCollection.GetEntity(DirectCast(targetItem, ControlInputEntity))))

                                Case valueTypes(indexNo).Equals("INSTANCENUMBER", StringComparison.InvariantCultureIgnoreCase)
                                    Dim indoor As IndoorSetting = DirectCast(value, IndoorSetting)
                                    ' Serial numbers 0 and 1 give 130 and 386. The value is
                                    ' written as a number and shaped only by the cell's Behavior,
                                    ' if it has one.
                                    datas.Add(InstanceNoBaseValue + (indoor.LocalSerialNo * InstanceNoSpanValue))

                                Case valueTypes(indexNo).Equals("CUSTOMUNITTYPE", StringComparison.InvariantCultureIgnoreCase)
                                    Dim indoor As IndoorSetting = DirectCast(value, IndoorSetting)
                                    datas.Add(GetSelectValueFromIndoor(indoor, format.SubValue))

                                Case Else
                                    datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                        valueTypes(indexNo), value))

                            End Select

                            ' 室外機データ取得
                        Case valueTypes(indexNo).Equals("OUTDOOR", StringComparison.InvariantCultureIgnoreCase)
                            indexNo = 1

                            Select Case True
                                Case valueTypes(indexNo).Equals("FUNCTIONFILE", StringComparison.InvariantCultureIgnoreCase)
                                    datas.Add(FunctionFileOutdoor)

                                Case Else
                                    datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                        valueTypes(indexNo), value))

                            End Select

                            ' モデルオブジェクトIDの処理

                        Case valueTypes(indexNo).Equals("MODELOBJECTID", StringComparison.InvariantCultureIgnoreCase)

                            ' オブジェクトＩＤは顕在的に増加する。
                            datas.Add(modelObjectID)
                            ' モデルオブジェクトＩＤをインクリメントする
                            modelObjectID += 1

                            ' OBJECT情報の処理
                        Case valueTypes(indexNo).Equals("OBJECT", StringComparison.InvariantCultureIgnoreCase)
                            ' Scans the control objects for those whose Objects text equals the
                            ' second item. Each match adds one value to the row, so a kind with no
                            ' match adds nothing and a kind with several matches adds several
                            ' values.
                            indexNo = 1
                            For Each objects As ControlObjectEntity In _
                                        Settings.ControlCommunicationSetting.Objects
                                If Not valueTypes(indexNo).Equals(objects.Objects.ToString, StringComparison.InvariantCultureIgnoreCase) Then
                                    ' 該当する機能ではない
                                    Continue For
                                End If

                                indexNo = 2

                                If valueTypes(indexNo).Equals("EVENTS", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' イベントの場合
                                    Dim result_events As Integer = 0
                                    ' EVENTS adds up the Value attributes of every
                                    ' ControlObjectEventTypes member whose same-named Boolean
                                    ' property on Events is True. Members valued 1 and 4 that are
                                    ' both set give 5.
                                    For Each eventType As ControlObjectEventTypes In _
                                                [Enum].GetValues(GetType(ControlObjectEventTypes))
                                        If Convert.ToBoolean(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                                                    eventType.ToString, objects.Events)) Then
                                            result_events += Convert.ToInt32( _
                                                                PSC.Framework.Attribute.ValueAttribute.GetValueAttribute(eventType))
                                        End If
                                    Next
                                    datas.Add(result_events)

                                ElseIf valueTypes(indexNo).Equals("EVENTSTATE", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' EVENTSTATE is the same sum, taken over the Boolean
                                    ' properties of EventState.
                                    Dim result_eventstate As Integer = 0
                                    For Each eventtype As ControlObjectEventTypes In _
                                            [Enum].GetValues(GetType(ControlObjectEventTypes))
                                        If Convert.ToBoolean(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                                                    eventtype.ToString, objects.EventState)) Then
                                            result_eventstate += Convert.ToInt32( _
                                                        PSC.Framework.Attribute.ValueAttribute.GetValueAttribute(eventtype))
                                        End If
                                    Next
                                    datas.Add(result_eventstate)

                                ElseIf valueTypes(indexNo).Equals("STATUSFLAGS", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' STATUSFLAGS reads the property named by the fourth item from
                                    ' StatusFlags and writes it as an integer.
                                    indexNo = 3
                                    datas.Add(Convert.ToInt32(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                        valueTypes(indexNo), objects.StatusFlags)))

                                ElseIf valueTypes(indexNo).Equals("LIMITENABLE", StringComparison.InvariantCultureIgnoreCase) Then
                                    Dim result_limitenable As Integer = 0
                                    ' LIMITENABLE is the same kind of sum, but members without a
                                    ' Value attribute are skipped rather than converted.
                                    For Each type As ControlObjectLimitTypes In [Enum].GetValues(GetType(ControlObjectLimitTypes))
                                        If PSC.Framework.Attribute.ValueAttribute.GetValueAttribute(type) Is Nothing Then
                                            Continue For
                                        End If
                                        If Convert.ToBoolean(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                                            type.ToString, objects.LimitEnable)) Then
                                            result_limitenable += Convert.ToInt32( _
                                                        PSC.Framework.Attribute.ValueAttribute.GetValueAttribute(type))
                                        End If

                                    Next
                                    datas.Add(result_limitenable)

                                Else
                                    datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                                            valueTypes(indexNo), objects))
                                    ' Any other field is read from the object by name and
                                    ' converted by ConvertValue to the format's Type, at the
                                    ' position of this Content index.
                                    datas(index) = ConvertValue(datas(index), format.Type)
                                End If
                            Next
                        Case valueTypes(indexNo).Equals("CONTROLLINK", StringComparison.InvariantCultureIgnoreCase)
                            indexNo = 1
                            Dim indoor As IndoorSetting = DirectCast(value, IndoorSetting)
                            Select Case True
                                ' MODE,MODE writes the code of the first SubValue pair
                                ' "Property,Code" whose Mode property is True, or 0 when none is.
                                ' CONFIGURABLE joins the codes of all true pairs with commas, so
                                ' true pairs A,1 and C,3 give "1,3". Any other third item reads
                                ' that Mode property directly.
                                Case valueTypes(indexNo).Equals("MODE", StringComparison.InvariantCultureIgnoreCase)
                                    indexNo = 2
                                    Select Case True
                                        Case valueTypes(indexNo).Equals("MODE", StringComparison.InvariantCultureIgnoreCase)
                                            datas.Add(0)
                                            For Each subvalue As String In format.SubValue
                                                Dim databuffer As String() = subvalue.Split(templateSplitChar)
                                                If Object.Equals(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                                            databuffer(0), indoor.ControlLink.Mode), True) Then
                                                    datas(index) = databuffer(1)
                                                    Exit For
                                                End If
                                            Next
                                        Case valueTypes(indexNo).Equals("CONFIGURABLE", StringComparison.InvariantCultureIgnoreCase)
                                            Dim buffer As New List(Of String)
                                            For Each subvalue As String In format.SubValue
                                                Dim databuffer As String() = subvalue.Split(templateSplitChar)
                                                If Object.Equals(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                                            databuffer(0), indoor.ControlLink.Mode), True) Then
                                                    buffer.Add(databuffer(1))
                                                End If
                                            Next
                                            datas.Add(String.Join(templateSplitChar, buffer.ToArray))
                                        Case Else
                                            datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                                valueTypes(indexNo), indoor.ControlLink.Mode))
                                    End Select
                            End Select

                        Case valueTypes(indexNo).Equals("FUNCTION", StringComparison.InvariantCultureIgnoreCase)
                            ' FUNCTION specs are resolved by GetEditDataIoFunction with the
                            ' current row object, the template and the cell key. Some of its
                            ' operations call back into this method.
                            datas.Add(GetEditDataIoFunction(valueTypes, indexNo, value, template, columnKey, format))

                            ' ターゲットアイテムの内容を取得する。
                        Case valueTypes(indexNo).Equals("TARGETITEM", StringComparison.InvariantCultureIgnoreCase)
                            indexNo = 1
                            Select Case True
                                    ' 一般信号の場合
                                Case valueTypes(indexNo).Equals("GENERALSIGNAL", StringComparison.InvariantCultureIgnoreCase)
                                    Dim target As ControlInputEntity = _
                                        CType(targetItem, ControlInputEntity)

                                    ' GENERALSIGNAL reads from the ControlInputEntity target. A
                                    ' contact input uses its interface's channel ChannelNo, which
                                    ' is 1-based, hence the minus one. A link input uses the link
                                    ' with the same No. The value is then converted to the
                                    ' format's Type.
                                    Select Case target.InputType
                                        Case ControlInputTypes.Contact
                                            Dim dio As RelayInterface = Settings.GatawayServerSettings(0).DigitalIOInterface(target.InterfaceIndexNo)
                                            datas.Add(dio.Channels(target.ChannelNo - 1).GeneralSignal)
                                        Case ControlInputTypes.Link
                                            Dim link As ControlLinkEntity = _
                                                Me.Settings.ControlCommunicationSetting.Links.GetEntity( _
                                                        New ControlLinkEntity With {.No = target.LinkNo})
                                            datas.Add(link.GeneralSignal)
                                    End Select
                                    datas(index) = ConvertValue(datas(index), format.Type)

                                Case Else
                                    datas.Add(PSC.Framework.Util.ReflectionUtils.GetPropertyValue( _
                                    valueTypes(indexNo), targetItem))
                            End Select

                    End Select

                    ' Any cell can be reshaped by its Behavior. The position index must equal the
                    ' number of values already added to this row.
                    If format.IsBehave Then
                        datas(index) = Me.ManufactureParameter(format.Behavior, datas(index), format.SubValue, False)
                    End If
                Next
                ' Each row is formatted with the invariant culture and appended to the result.
                ' With no selected objects the result stays empty.
                result = String.Format("{0}{1}", result, _
                                       String.Format(CultureInfo.InvariantCulture, template.GetTemplateValue(FormatAreas.Format, columnString), datas.ToArray))
            Next

            Return result
        End Function

        ''' <summary>
        ''' 指定された範囲に関連する　書式情報の一覧を取得する。
        ''' </summary>
        ''' <param name="template">テンプレート</param>
        ''' <param name="type">書式範囲情報</param>
        ''' <returns>取得結果の一覧。</returns>
        ''' <remarks>テンプレートの書式対象範囲分のみ。書式の対象が"COMMON"の場合</remarks>
        Private Function GetTemplateSameType( _
                            ByVal template As TemplateEntity, _
                            ByVal type As FormatAreas) _
                            As List(Of FormatEntity)
            Dim result As New List(Of FormatEntity)

            ' Returns the entries of the requested area in template order. In the copy writers
            ' that order sets the placeholder numbering.
            For Each format As FormatEntity In template.Items
                If format.Area = type Then
                    result.Add(format)
                End If
            Next

            Return result

        End Function

        ''' <summary>
        ''' 機能ファイル名称を取得する。
        ''' </summary>
        ''' <param name="item">対象の室内機設定。</param>
        ''' <returns>取得された機能ファイル名称。</returns>
        Private Function GetFunctionFileName(ByVal item As Object) As String
            ' TryCast turns any object that is not an IndoorSetting into Nothing, and the typed
            ' overload maps Nothing to an empty name.
            Return Me.GetFunctionFileName(TryCast(item, IndoorSetting))
        End Function

        ''' <summary>
        ''' 機能ファイル名称を取得する。
        ''' </summary>
        ''' <param name="indoor">対象の室内機設定。</param>
        ''' <returns>取得された機能ファイル名称。</returns>
        Private Function GetFunctionFileName(ByVal indoor As IndoorSetting) As String
            If indoor Is Nothing Then
                Return String.Empty
            End If
            ' The map covers the units GetIndoorList returned when it was built. A ModelID missing
            ' from it makes the dictionary throw KeyNotFoundException.
            Return Me.IndoorFunctionList(indoor.ModelID)
        End Function

        ''' <summary>
        ''' 指定された機能についての　Xmlファイル出力のためのリストを取得する。
        ''' </summary>
        ''' <param name="templateFileName">テンプレートファイル名</param>
        ''' <returns>リストを取得する。</returns>
        Private Function GetFunctionFileList(ByVal templateFileName As String) As List(Of Integer)

            ' Matching is a case-sensitive substring test of the template's base name against each
            ' mapped name. Units mapped to an empty name never match a non-empty base name.
            Dim targetName As String = Path.GetFileNameWithoutExtension(templateFileName)

            Dim result As New List(Of Integer)
            For Each item As Integer In Me.IndoorFunctionList.Keys
                If Me.IndoorFunctionList(item).Contains(targetName) Then
                    result.Add(item)
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Assigns function files to indoor units by ModelID in two passes. First, each parent
        ''' reuses the file of a unit with a smaller ModelID, equal multi, custom and generic flags
        ''' and an equal Mode. Otherwise it starts a new numbered file of its type. Children are
        ''' recorded empty and then take their parent's file. A duplicate ModelID makes
        ''' Dictionary.Add throw.
        ''' </summary>
        Private Sub MakeFunctionList()
            Me._indoorFunctionList = New Dictionary(Of Integer, String)
            Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()
            Dim childList As List(Of IndoorSetting) = New List(Of IndoorSetting)
            Dim multiCount As Integer = 0
            Dim customCount As Integer = 0
            Dim generalCount As Integer = 0
            ' 親機の一覧を行う
            For Each indoor As IndoorSetting In indoorList
                Dim functionFile As String = String.Empty
                If indoor.IsParent Then
                    For Each prevIndoor As IndoorSetting In indoorList
                        ' A candidate is skipped unless its ModelID is smaller and its flags and
                        ' Mode match. Reading the candidate's entry assumes it is already in the
                        ' map, that is, units with smaller ModelIDs come earlier in the list.
                        If indoor.ModelID <= prevIndoor.ModelID OrElse _
                                indoor.IsMulti <> prevIndoor.IsMulti OrElse _
                                indoor.IsCustom <> prevIndoor.IsCustom OrElse _
                                indoor.IsGeneric <> prevIndoor.IsGeneric OrElse _
                                Not indoor.ControlLink.Mode.Equals(prevIndoor.ControlLink.Mode) Then
                            ' 同一mode以外で存在する場合は次へ
                            Continue For
                        End If
                        functionFile = Me._indoorFunctionList(prevIndoor.ModelID)
                        Exit For
                    Next

                    ' 新規追加の場合
                    If String.IsNullOrEmpty(functionFile) Then
                        ' Multi units are checked first, then custom, then generic, and each type
                        ' has its own counter. Parents A and C of type multi with the same Mode,
                        ' and B of type multi with another Mode, get 001, 002 and 001.
                        Select Case True
                            Case indoor.IsMulti
                                multiCount += 1
                                functionFile = String.Format(FunctionFileMulti, multiCount)

                            Case indoor.IsCustom
                                customCount += 1
                                functionFile = String.Format(FunctionFileCustom, customCount)

                            Case indoor.IsGeneric
                                generalCount += 1
                                functionFile = String.Format(FunctionFileGeneral, generalCount)
                        End Select
                    End If
                Else
                    ' Children are collected and get a file only in the second pass, after every
                    ' parent has a name.
                    childList.Add(indoor)
                End If
                ' 追加処理
                Me._indoorFunctionList.Add(indoor.ModelID, functionFile)
            Next
            ' 子機の追加処理
            For Each indoor As IndoorSetting In childList
                ' A child takes the file of the unit whose ModelID equals its ParentID. If no such
                ' unit exists, its empty entry from the first pass remains.
                For Each prevIndoor As IndoorSetting In indoorList
                    If indoor.ParentID <> prevIndoor.ModelID Then
                        ' 親機ID以外は処理不能
                        Continue For
                    End If
                    Me._indoorFunctionList(indoor.ModelID) = Me._indoorFunctionList(prevIndoor.ModelID)
                    Exit For
                Next
            Next
        End Sub

        ''' <summary>
        ''' Same two-pass grouping as MakeFunctionList, with one extra split among generic units:
        ''' model type 21 and other model types never share a file, and generic parents of model
        ''' type 21 are numbered in their own exchanger series.
        ''' </summary>
        Private Sub MakeFunctionListWithHeatExchange()
            Me._indoorFunctionList = New Dictionary(Of Integer, String)
            Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()
            Dim childList As List(Of IndoorSetting) = New List(Of IndoorSetting)
            Dim multiCount As Integer = 0
            Dim customCount As Integer = 0
            Dim generalCount As Integer = 0
            Dim exchangerCount As Integer = 0

            ' 親機の一覧を行う
            For Each indoor As IndoorSetting In indoorList
                Dim functionFile As String = String.Empty
                If indoor.IsParent Then
                    For Each prevIndoor As IndoorSetting In indoorList
                        ' The extra clause rejects a generic pair unless both or neither have
                        ' model type 21. Generic parents of types 21, 5 and 21 with equal Mode get
                        ' exchanger_001, general_001 and exchanger_001.
                        If indoor.ModelID <= prevIndoor.ModelID OrElse _
                                indoor.IsMulti <> prevIndoor.IsMulti OrElse _
                                indoor.IsCustom <> prevIndoor.IsCustom OrElse _
                                indoor.IsGeneric <> prevIndoor.IsGeneric OrElse _
                                (indoor.IsGeneric AndAlso prevIndoor.IsGeneric AndAlso Not (indoor.ModelType = 21 AndAlso prevIndoor.ModelType = 21 OrElse _
                                indoor.ModelType <> 21 AndAlso prevIndoor.ModelType <> 21)) OrElse _
                                Not indoor.ControlLink.Mode.Equals(prevIndoor.ControlLink.Mode) Then
                            ' 同一mode以外で存在する場合は次へ
                            Continue For
                        End If
                        functionFile = Me._indoorFunctionList(prevIndoor.ModelID)
                        Exit For
                    Next

                    ' 新規追加の場合
                    If String.IsNullOrEmpty(functionFile) Then
                        Select Case True
                            Case indoor.IsMulti
                                multiCount += 1
                                functionFile = String.Format(FunctionFileMulti, multiCount)

                            Case indoor.IsCustom
                                customCount += 1
                                functionFile = String.Format(FunctionFileCustom, customCount)

                            Case indoor.IsGeneric
                                ' The exchanger and general counters advance independently. A
                                ' third group of type 21 becomes ic_extable_exchanger_003.xml no
                                ' matter how many general files exist.
                                If indoor.ModelType = 21 Then
                                    exchangerCount += 1
                                    functionFile = String.Format(FunctionFileHeatExchange, exchangerCount)
                                Else
                                    generalCount += 1
                                    functionFile = String.Format(FunctionFileGeneral, generalCount)
                                End If
                        End Select
                    End If
                Else
                    childList.Add(indoor)
                End If
                ' 追加処理
                Me._indoorFunctionList.Add(indoor.ModelID, functionFile)
            Next
            ' 子機の追加処理
            For Each indoor As IndoorSetting In childList
                ' Children inherit their parent's file exactly as in MakeFunctionList, including
                ' exchanger names.
                For Each prevIndoor As IndoorSetting In indoorList
                    If indoor.ParentID <> prevIndoor.ModelID Then
                        ' 親機ID以外は処理不能
                        Continue For
                    End If
                    Me._indoorFunctionList(indoor.ModelID) = Me._indoorFunctionList(prevIndoor.ModelID)
                    Exit For
                Next
            Next
        End Sub

#Region "BASE SETTING"
        ''' <summary>
        ''' 基本設定情報取得。
        ''' </summary>
        ''' <param name="name">データ取得のためのデータ型。</param>
        ''' <param name="no">データ型配列のインデックス</param>
        ''' <returns>取得された設定情報</returns>
        Private Function GetEditDataBaseSetting(ByVal name As String(), ByVal no As Integer) As Object

            ' 変換時に使用されるデータ
            Dim inputData As Object = New Object

            ' 基本データエリア
            no = 1

            Select Case True

                Case Else
                    ' The index argument is overwritten with 1 before use, so the second item of
                    ' the spec always names the Settings property to read.
                    inputData = ReflectionUtils.GetPropertyValue(name(no), _
                        Me.Settings)
            End Select
            Return inputData
        End Function
#End Region
#Region "システム設定"
        ''' <summary>
        ''' システム設定を取得する処理。
        ''' </summary>
        ''' <param name="name">データ取得のためのデータ型。</param>
        ''' <param name="no">データ型配列のインデックス</param>
        ''' <param name="subValue">操作のための設定値配列</param>
        ''' <returns>取得された設定情報</returns>
        Private Function GetEditDataSystemSetting(ByVal name As String(), ByVal no As Integer, ByVal subValue As IList(Of String)) As Object

            Dim inputData As Object = New Object

            no = 1
            ' The caller's index is ignored, and the second item always chooses the case and names
            ' the property.
            Select Case True

                Case name(no).StartsWith("RETURNMETHOD", StringComparison.InvariantCultureIgnoreCase)
                    ' Return-method properties are written inverted: a property that converts to
                    ' True is written as False.
                    inputData = Not Convert.ToBoolean(ReflectionUtils.GetPropertyValue(name(no), Me.Settings.SystemSetting))

                Case name(no).StartsWith("PROTOCOLSUPPORTEDBIT", StringComparison.InvariantCultureIgnoreCase)

                    Dim tmp As String = String.Empty
                    Dim value As Integer
                    ' Each SubValue entry "name,source" contributes one digit, placed in front of
                    ' the earlier ones, so the first entry becomes the lowest bit. A literal
                    ' integer is used as given, BINARY_VALUE is computed, and anything else is
                    ' read as a SystemSetting property. Entries giving 1, 0, 1, 1 build "1101",
                    ' which is 13.
                    For Each key As String In subValue
                        Dim databuffer As String() = key.Split(CChar(","))
                        If Not Integer.TryParse(databuffer(1), value) Then
                            'Integerでないものは、該当プロパティを取得して置く。
                            Select Case True
                                ' BINARY_VALUE is 1 when return on fire alarm applies and some
                                ' unit has a fire-alarm input above level 0, or the same holds for
                                ' power outage. The GoTo leaves both loops at the first such
                                ' input.
                                Case databuffer(1).StartsWith("BINARY_VALUE", StringComparison.InvariantCultureIgnoreCase)
                                    value = 0
                                    Dim returnfire As Boolean = _
                                        Settings.SystemSetting.ReturnMethodFireAlarm = ReturnMethod.Apply
                                    Dim returnoutage As Boolean = _
                                        Settings.SystemSetting.ReturnMethodPowerOutage = ReturnMethod.Apply
                                    If returnfire _
                                        OrElse returnoutage Then
                                        For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                                            If returnfire Then
                                                For Each inputEntity As ControlInputEntity In indoor.ControlLink.FireAlarm
                                                    If inputEntity.Level > 0 Then
                                                        value = 1
                                                        GoTo NextData
                                                    End If
                                                Next
                                            End If
                                            If returnoutage Then
                                                For Each inputEntity As ControlInputEntity In indoor.ControlLink.PowerOutage
                                                    If inputEntity.Level > 0 Then
                                                        value = 1
                                                        GoTo NextData
                                                    End If
                                                Next
                                            End If
                                        Next
                                    End If
                                Case Else
                                    value = Convert.ToInt32(ReflectionUtils.GetPropertyValue(databuffer(1), Me.Settings.SystemSetting))
                            End Select
                        End If
NextData:
                        tmp = String.Format("{0}{1}", value, tmp)
                    Next
                    ' The digit string is read in base 2, so every entry must yield 0 or 1; any
                    ' other digit makes Convert.ToInt64 throw.
                    inputData = Convert.ToInt64(tmp, 2)

                Case Else
                    inputData = ReflectionUtils.GetPropertyValue(name(no), _
                        Me.Settings.SystemSetting)
            End Select
            Return inputData
        End Function
#End Region

        ''' <summary>
        ''' プライオリティセッティングの変換設定情報を取得する。
        ''' </summary>
        ''' <param name="name">データ取得のためのデータ型。</param>
        ''' <param name="no">データ型配列のインデックス</param>
        ''' <returns>取得された設定情報。</returns>
        Private Function GetEditDataPrioritySetting(ByVal name As String(), ByVal no As Integer) As Object
            Dim result As New Object
            no = 1
            ' The second item is matched to a ControlPriorityObjects member. A new entity with
            ' that value serves as the search key for GetEntity, and the Priority of the entry it
            ' finds is returned.
            Dim type As Object = StringUtility.GetMatchEnum(name(no), GetType(ControlPriorityObjects))
            Dim controlPriority As ControlPriorityEntity = _
                New ControlPriorityEntity With {.Objects = CType(type, ControlPriorityObjects)}
            Return Settings.ControlCommunicationSetting.Priorites.GetEntity( _
                                                            controlPriority).Priority
        End Function

        ''' <summary>
        ''' Foreign Device に関連するBBMDを有する
        ''' </summary>
        ''' <param name="name">データ取得のためのデータ型。</param>
        ''' <param name="no">データ型配列のインデックス</param>
        ''' <param name="subValue">操作のための設定値配列</param>
        ''' <returns>取得された設定情報</returns>
        Private Function GetEditDataForeignDeviceSetting(ByVal name As String(), ByVal no As Integer, ByVal subValue As IList(Of String)) As Object
            Dim result As New Object
            no = 1
            Select Case True

                ' BBMDADDRESS formats each foreign device through the first SubValue pattern, with
                ' {0} its IP address, {1} the mask length from GetSubnetMaskLength and {2} its
                ' port. The results are joined with single spaces and trimmed.
                Case name(no).Equals("BBMDADDRESS", StringComparison.InvariantCultureIgnoreCase)
                    Dim addressTotal As String = String.Empty
                    For Each device As ControlForeignDeviceEntity In CType(Settings.ControlCommunicationSetting.ForeignDevices, List(Of ControlForeignDeviceEntity))
                        Dim address As String = _
                            String.Format(subValue(0), device.IPAddress, StringUtility.GetSubnetMaskLength(device.SubnetMask), device.PortNo)
                        addressTotal = String.Format("{0} {1}", addressTotal, address)
                    Next
                    result = addressTotal.Trim

                ' TIMETOLIVE uses the TransmissionInterval of the first foreign device only, or 0
                ' when no foreign device is configured.
                Case name(no).Equals("TIMETOLIVE", StringComparison.InvariantCultureIgnoreCase)
                    If CType(Settings.ControlCommunicationSetting.ForeignDevices, List(Of ControlForeignDeviceEntity)).Count > 0 Then
                        result = CType(Settings.ControlCommunicationSetting.ForeignDevices, List(Of ControlForeignDeviceEntity))(0).TransmissionInterval
                    Else
                        result = 0
                    End If

                Case Else
                    result = ReflectionUtils.GetPropertyValue(name(no), _
                                           Me.Settings.SystemSetting)
            End Select
            Return result
        End Function

        ''' <summary>
        ''' Function 情報の取得。
        ''' </summary>
        ''' <param name="name">データ取得のためのデータ型。</param>
        ''' <param name="no">データ型配列のインデックス</param>
        ''' <param name="item">ターゲットのデータ</param>
        ''' <param name="template">テンプレート</param>
        ''' <param name="targetColumn">保存場所</param>
        ''' <param name="format">フォーマット設定</param>
        ''' <returns>取得された設定情報</returns>
        Private Function GetEditDataIoFunction( _
                            ByVal name As String(), _
                            ByVal no As Integer, _
                            ByVal item As Object, _
                            ByVal template As TemplateEntity, _
                            ByVal targetColumn As String, _
                            ByVal format As FormatEntity) As Object

            ' Function分類
            Dim targetIO As IOFunctions
            no = 1
            ' The second item names the IOFunctions member, the third chooses the operation, and
            ' any later items are arguments to that operation.
            targetIO = CType(StringUtility.GetMatchEnum(name(no), GetType(IOFunctions)), IOFunctions)

            ' 詳細設定
            Dim result As Object = New Object
            no = 2
            ' valueTypes
            Select Case True

                ' 「使用チェック」処理
                Case name(no).Equals("USE", StringComparison.InvariantCultureIgnoreCase)
                    ' USE is True when some digital I/O channel carries the function or, failing
                    ' that, some control link does.
                    result = Me.CheckUseFunction(targetIO)

                Case name(no).Equals("USECONTROL", StringComparison.InvariantCultureIgnoreCase)
                    result = Me.CheckUseFunctionControl(targetIO)

                Case name(no).Equals("USEDIO", StringComparison.InvariantCultureIgnoreCase)
                    result = Me.CheckUseFunctionDIO(targetIO)

                Case name(no).Equals("LINK", StringComparison.InvariantCultureIgnoreCase)
                    no = 3
                    result = ReflectionUtils.GetPropertyValue(
                                           name(no), item)

                    ' 機能入力
                Case name(no).Equals("INPUT", StringComparison.InvariantCultureIgnoreCase)
                    no = 3
                    Dim input As ControlInputEntity = _
                        CType(item, ControlInputEntity)
                    Select Case True
                        ' DEVICE yields the InterfaceNo of a contact input's interface, or the
                        ' ServerNo of a link input's link. OBJECT yields the contact input's
                        ' channel number, or the link's SignalNo. Both treat the row object as a
                        ' ControlInputEntity.
                        Case name(no).Equals("DEVICE", StringComparison.InvariantCultureIgnoreCase)
                            Select Case input.InputType
                                Case ControlInputTypes.Contact
                                    result = Settings.GatawayServerSettings(0).DigitalIOInterface(input.InterfaceIndexNo).InterfaceNo
                                Case ControlInputTypes.Link
                                    Dim link As ControlLinkEntity = _
                                        Me.Settings.ControlCommunicationSetting.Links.GetEntity( _
                                                New ControlLinkEntity With {.No = input.LinkNo})
                                    result = link.ServerNo
                            End Select
                        Case name(no).Equals("OBJECT", StringComparison.InvariantCultureIgnoreCase)
                            Select Case input.InputType
                                Case ControlInputTypes.Contact
                                    result = input.ChannelNo
                                Case ControlInputTypes.Link
                                    Dim link As ControlLinkEntity = _
                                        Me.Settings.ControlCommunicationSetting.Links.GetEntity( _
                                                    New ControlLinkEntity With {.No = input.LinkNo})
                                    result = link.SignalNo
                            End Select
                    End Select

                    ' DIO処理
                Case name(no).Equals("DIO", StringComparison.InvariantCultureIgnoreCase)
                    no = 3
                    Select Case True
                        ' Builds text from every channel bound to the function. The first SubValue
                        ' is the per-channel pattern, with {0} the 1-based channel number and {1}
                        ' the level text found in the "logic,level" pairs by the integer value of
                        ' SignalLogic. Channels 2 and 5 produce two fragments, joined with no
                        ' separator.
                        Case name(no).Equals("CHANNEL", StringComparison.InvariantCultureIgnoreCase)
                            Dim interf As RelayInterface = _
                                CType(item, RelayInterface)
                            Dim result_buffer As String = String.Empty
                            For channel As Integer = 0 To interf.Channels.Length - 1
                                Dim object_channel As Channel = CType(interf.Channels(channel), Channel)
                                If object_channel.IOFunction = targetIO Then
                                    Dim Level As String = String.Empty
                                    For Each channel_string As String In format.SubValue
                                        Dim channel_strings As String() = channel_string.Split(templateSplitChar)
                                        If channel_strings.Length > 1 Then
                                            If channel_strings(0).Equals(Convert.ToInt32(object_channel.SignalLogic).ToString(), StringComparison.Ordinal) Then
                                                Level = channel_strings(1)
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    result_buffer &= String.Format(format.SubValue(0), channel + 1, Level)
                                End If
                            Next
                            result = result_buffer
                        Case Else
                            result = ReflectionUtils.GetPropertyValue(
                                                name(no), item)
                    End Select

                    ' SignalNo
                    ' control_info.xmlの設定情報 <SignalNo>0～100</SignalNo>は
                    ' jis_ifは '0～999999'
                Case name(no).Equals("SIGNALNO", StringComparison.InvariantCultureIgnoreCase)

                    'serverNoはlinkと扱う
                    Dim serverNo As Integer = CType(item, ControlLinkEntity).ServerNo
                    ' Recurses with a type spec built from the first SubValue with {0} replaced by
                    ' the link's server number. "CONTROLLINK,X,SIGNAL,{0}" becomes
                    ' "CONTROLLINK,X,SIGNAL,2" and lists that server's links for the function.
                    result = Me.GetXmlEditData(template, targetColumn, String.Format(format.SubValue(0), serverNo))
                Case name(no).Equals("OBJECT", StringComparison.InvariantCultureIgnoreCase)
                    ' Recurses with the current row object as the target, so nested TARGET,
                    ' CONTROLMODE or CONTROLINDOOR,OBJECT specs refer to it.
                    result = Me.GetXmlEditData(template, targetColumn, format.SubValue(0), item)

            End Select
            ' フォーマット情報の取得
            Return result
        End Function

        ''' <summary>
        ''' BACnet設定情報取得。
        ''' </summary>
        ''' <param name="name">データ取得のためのデータ型。</param>
        ''' <param name="no">データ型配列のインデックス</param>
        ''' <returns>取得された設定情報</returns>
        Private Function GetEditDataBACnetSetting(ByVal name As String(), ByVal no As Integer) As Object

            Dim inputData As Object = New Object

            no = 1

            Select Case True

                Case Else
                    ' Reads the BACnetSetting property named by the second item, whatever index
                    ' was passed in.
                    inputData = ReflectionUtils.GetPropertyValue(name(no), _
                        Me.Settings.BACnetSetting)
            End Select
            Return inputData
        End Function

        ''' <summary>
        ''' 機能が使用されるかどうかを判定する。
        ''' </summary>
        ''' <param name="targetIO">対象となる機能</param>
        ''' <returns>使用条件</returns>
        Private Function CheckUseFunction(ByVal targetIO As IOFunctions) As Boolean

            Dim result As Boolean = False
            ' Digital I/O is searched first, and the control links only when no channel uses the
            ' function.
            result = CheckUseFunctionDIO(targetIO)

            If Not result Then
                result = CheckUseFunctionControl(targetIO)
            End If

            Return result
        End Function

        ''' <summary>
        ''' DIO使用チェック。
        ''' </summary>
        ''' <param name="targetIO">対象となる機能</param>
        ''' <returns>使用条件</returns>
        Private Function CheckUseFunctionDIO(ByVal targetIO As IOFunctions) As Boolean

            Dim result As Boolean = False
            ' Only gateway server setting 0 is searched. The outer loop stops at the first
            ' interface that has a matching channel.
            For interfase As Integer = 0 To Settings.GatawayServerSettings(0).DigitalIOCount - 1
                Dim dio As RelayInterface = Settings.GatawayServerSettings(0).DigitalIOInterface(interfase)
                For Each object_channel As Channel In dio.Channels
                    If object_channel.IOFunction = targetIO Then
                        result = True
                        Exit For
                    End If
                Next
                If result Then
                    Exit For
                End If
            Next
            Return result

        End Function

        ''' <summary>
        ''' 制御装置使用チェック。
        ''' </summary>
        ''' <param name="targetIO">対象となる機能</param>
        ''' <returns>使用条件</returns>
        Private Function CheckUseFunctionControl(ByVal targetIO As IOFunctions) As Boolean

            Dim result As Boolean = False
            ' One link with the function is enough. An empty link list gives False.
            For Each link As ControlLinkEntity In Settings.ControlCommunicationSetting.Links
                If link.IOFunction = targetIO Then
                    result = True
                    Exit For
                End If
            Next
            Return result

        End Function

        ''' <summary>
        ''' インタロック対象リストを取得する。
        ''' </summary>
        ''' <param name="targetName">対象名称。</param>
        ''' <returns>取得されたリスト。</returns>
        Private Function GetInterlockTargetList(ByVal targetName As String) As List(Of ControlInputEntity)

            '取得したリスト
            Dim result As New List(Of ControlInputEntity)

            ' すべての　室内機に対して処理
            For Each indoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                ' 検索対象の名前
                Dim input As ControlInputCollection = _
                    CType(ReflectionUtils.GetPropertyValue(targetName, indoor.ControlLink), _
                                        ControlInputCollection)
                ' Inputs at level 0 are ignored. Inputs shared by several units, which the default
                ' comparer sees as equal, are kept only once.
                For Each item As ControlInputEntity In input
                    ' save
                    If item.Level <> 0 AndAlso _
                        result.BinarySearch(item) < 0 Then
                        ' Sorting right after each Add keeps the list ordered, which the next
                        ' BinarySearch relies on to give a correct answer.
                        result.Add(item)
                        result.Sort()
                    End If

                Next
            Next
            result.Sort()
            Return result
        End Function

        ''' <summary>
        ''' 同時実行の対象の室内機リストを取得する。
        ''' </summary>
        ''' <param name="targetName">対象名称。</param>
        ''' <param name="targetInput">対象信号。</param>
        ''' <returns>取得されたリスト。</returns>
        ''' <remarks>
        ''' 信号線が異なるデータは内部機能切り替えのため処理対象外
        ''' すべての INDOORに対して
        '''    あらかじめ設定されている信号名称の INPUTコレクションを取得し
        '''    すべてのINPUTデータを選択し
        '''    処理対象の信号情報と同一の場合にはその処理対象を保存する
        '''    処理対象のINPUTデータを先読み込みしていれば抜ける（同一データ記録済み）
        '''    処理すべきすべての情報を取得し記録する。（recordの削除はしない）
        ''' 
        '''</remarks>
        Private Function GetSameInputIndoorList(ByVal targetName As String, ByVal targetInput As ControlInputEntity) As List(Of IndoorSetting)
            Dim result As New List(Of IndoorSetting)
            For Each targetIndoor As IndoorSetting In Settings.ZoneSetting.GetIndoorList
                Dim input As ControlInputCollection = _
                    CType(ReflectionUtils.GetPropertyValue(targetName, targetIndoor.ControlLink), _
                                        ControlInputCollection)
                For Each item As ControlInputEntity In input
                    ' A unit is included when one of its active inputs of the named kind equals
                    ' the target on input type, server, interface, channel and link number. Exit
                    ' For stops at that input, so each unit appears at most once.
                    If item.Level <> 0 AndAlso _
                      item.InputType = targetInput.InputType AndAlso _
                      item.ServerNo = targetInput.ServerNo AndAlso _
                      item.InterfaceIndexNo = targetInput.InterfaceIndexNo AndAlso _
                      item.ChannelNo = targetInput.ChannelNo AndAlso _
                      item.LinkNo = targetInput.LinkNo Then
                        result.Add(targetIndoor)
                        Exit For
                    End If
                Next
            Next
            Return result
        End Function

#Region "TableBody項目ヘルパメソッド"

        ''' <summary>
        ''' Network設定を行う。
        ''' </summary>
        ''' <param name="filePath">ファイル保存場所。</param>
        ''' <param name="template">テンプレート。</param>
        Private Sub OutputInterfaceSettingFile(ByVal filePath As String, _
                            ByVal template As TemplateEntity, ByVal serverNo As Integer)

            Dim server As ServerSetting = Settings.ServerSettings.Item(serverNo)
            Dim IPAddress As String = server.IPAddress
            Dim SubnetMask As String = server.SubnetMask
            Dim DefaultGateway As String = server.DefaultGateway
            ' A mask or gateway consisting only of dots counts as unset. It is replaced by the
            ' system default when one was loaded.
            If String.IsNullOrEmpty(SubnetMask.Replace(".", String.Empty)) AndAlso Me._systemDefault IsNot Nothing Then
                SubnetMask = Me._systemDefault.DefaultNetMask()
            End If
            If String.IsNullOrEmpty(DefaultGateway.Replace(".", String.Empty)) AndAlso Me._systemDefault IsNot Nothing Then
                DefaultGateway = Me._systemDefault.DefaultGateway()
            End If
            IPAddress = StringUtility.FixAddressString(IPAddress)
            SubnetMask = StringUtility.FixAddressString(SubnetMask)
            DefaultGateway = StringUtility.FixAddressString(DefaultGateway)
            Dim datas As String() = DefaultGateway.Split(addressSplitChar)
            Dim addresses As String() = IPAddress.Split(addressSplitChar)

            ' A gateway octet written as "*" takes the same octet of the IP address, so "*.*.*.1"
            ' with IP a.b.c.d becomes a.b.c.1. The gateway needs no more octets than the IP
            ' address has.
            For SplitNo As Integer = 0 To datas.Length - 1

                ' ネットワーク設定に関してセット可能にする。
                If String.Equals(datas(SplitNo), "*") Then
                    datas(SplitNo) = addresses(SplitNo)
                End If
            Next

            DefaultGateway = String.Join(CStr(addressSplitChar), datas)

            Dim formatData As New List(Of String)
            ' The values passed to the format depend on the server type. The first group gives {0}
            ' IP, {1} mask and {2} gateway. The second gives {0} IP, {1} broadcast, {2} network,
            ' {3} mask and {4} gateway. Modbus InterWorks puts the prefix length in {1}. Other
            ' types get no values, so their format must have no placeholders.
            Select Case Settings.ServerType

                Case ServerTypes.Vnet, ServerTypes.BacNetInterWorksServer, ServerTypes.LocalServer, ServerTypes.BACnet ' LocalServer (bac local) and BACnet (the BACnet models): the first branch, its server's address, mask and gateway
                    formatData.AddRange( _
                        New String() {IPAddress, SubnetMask, DefaultGateway})

                Case ServerTypes.BacNetServerLite, ServerTypes.BACnetServer, _
                    ServerTypes.BACnetEX, ServerTypes.ECO_BACnet, _
                    ServerTypes.ModbusServer, _
                    ServerTypes.JciMetasys4
                    Dim network As String = String.Empty
                    Dim broadcast As String = String.Empty

                    Me.SetNetAddress(IPAddress, SubnetMask, network, broadcast)

                    formatData.AddRange( _
                            New String() {IPAddress, broadcast, network, _
                                          SubnetMask, DefaultGateway})
                Case ServerTypes.ModbusInterWorksServer
                    Dim prefixsubnet As Integer = StringUtility.GetSubnetMaskLength(SubnetMask)

                    formatData.AddRange( _
                        New String() {IPAddress, prefixsubnet.ToString(), DefaultGateway})

            End Select

            ' The format is chosen by the server type's enum name, so each server type needs its
            ' own Format entry in the template.
            Dim data As FormatEntity = _
                template.GetTemplate(FormatAreas.Format, _
                                    Settings.ServerType.ToString)

            Dim Value As String = String.Format(data.Value, formatData.ToArray)
            ' 接続先アドレスがない場合(2007/10/16変更)
            If String.IsNullOrEmpty(server.DefaultGateway.Replace(".", String.Empty)) Then
                ' Default Gateway分を消す
                '削除開始場所
                Dim deleteStartIndex As Integer = Value.IndexOf(data.SubValue(0))
                '消す場所から先頭へのindex		
                Dim deleteEndIndex As Integer = Value.Substring(deleteStartIndex).IndexOf(ControlChars.Lf)

                ' This test uses the server's own gateway, not the default filled in above. The
                ' cut runs from one character before the SubValue marker up to the next line feed.
                ' With CRLF endings, "mask\r\nGW x\r\nnext" becomes "mask\r\nnext".
                Value = String.Format("{0}{1}", Value.Substring(0, deleteStartIndex - 1), _
                                                Value.Substring(deleteStartIndex + deleteEndIndex))
            End If

            Using writer As New StreamWriter(filePath, False, template.Encoding)
                writer.Write(Value)
            End Using
        End Sub

        ''' <summary>
        ''' ネットワークアドレスとブロードキャストアドレスを作成する。
        ''' </summary>
        ''' <param name="ipAddress">元になるIPアドレス。</param>
        ''' <param name="subnetMask">元になるサブネットマスク。</param>
        ''' <param name="network">算出されたネットワークアドレス。</param>
        ''' <param name="broadcast">算出されたブロードキャストアドレス。</param>
        Private Sub SetNetAddress( _
                        ByVal ipAddress As String, _
                        ByVal subnetMask As String, _
                        ByRef network As String, _
                        ByRef broadcast As String)

            Dim ipAddresses As String() = ipAddress.Split(addressSplitChar)
            Dim subnetMasks As String() = subnetMask.Split(addressSplitChar)
            Dim networkAddress As Byte
            Dim broadcastAddress As Byte
            network = "{0}.{1}.{2}.{3}"
            broadcast = "{0}.{1}.{2}.{3}"

            ' Per octet, network is IP AND mask and broadcast is network OR NOT mask. Octet 77
            ' with mask octet 240 gives 64 and 79. The results fill {0} to {3} by text
            ' replacement, so four octets are expected and each must parse as a Byte.
            For i As Integer = 0 To ipAddresses.Length - 1
                networkAddress = (Convert.ToByte(ipAddresses(i)) And Convert.ToByte(subnetMasks(i))) 'ネットワークアドレスの計算
                broadcastAddress = (networkAddress Or Not Convert.ToByte(subnetMasks(i))) 'ブロードキャストアドレスの計算
                network = network.Replace("{" & i & "}", networkAddress.ToString)
                broadcast = broadcast.Replace("{" & i & "}", broadcastAddress.ToString)
            Next

        End Sub

        ''' <summary>
        ''' パラメータを操作する。
        ''' </summary>
        ''' <param name="key">ビヘイビア。</param>
        ''' <param name="source">編集対象パラメータ。</param>
        ''' <param name="subValue">ビヘイビアのための引数。</param>
        ''' <param name="reverse">通常処理を逆転するかどうか指定する(True:かえしながら処理)</param>
        ''' <returns>処理されたパラメータ。</returns>
        Private Function ManufactureParameter(ByVal key As String, _
                            ByVal source As Object, _
                            ByVal subValue As IList(Of String), ByVal reverse As Boolean) As Object

            Dim answer As Object = source
            Dim dataType As String() = Nothing

            ' Applies one named transformation to a value. With reverse set, the arithmetic cases
            ' run backwards and FORMAT, SELECT, LENGTH and NULLABLE do nothing; IPADDRESS runs
            ' either way. Every caller in this class passes False, and an unknown key returns the
            ' value unchanged.
            Select Case key.ToUpperInvariant

                Case "ADD"
                    If reverse Then
                        answer = Convert.ToDouble(answer) - Convert.ToDouble(subValue(0))
                    Else
                        ' Both sides are converted to Double, so ADD with 2.5 turns 20 into 22.5.
                        ' A second SubValue, when present, is a rounding digit count applied
                        ' below.
                        answer = Convert.ToDouble(answer) + Convert.ToDouble(subValue(0))
                    End If

                Case "SUB"
                    If reverse Then
                        answer = Convert.ToDouble(answer) + Convert.ToDouble(subValue(0))
                    Else
                        answer = Convert.ToDouble(answer) - Convert.ToDouble(subValue(0))
                    End If

                Case "MUL"
                    If reverse Then
                        answer = Convert.ToDouble(answer) / Convert.ToDouble(subValue(0))
                    Else
                        answer = Convert.ToDouble(answer) * Convert.ToDouble(subValue(0))
                    End If

                Case "DIV"
                    If reverse Then
                        answer = Convert.ToDouble(answer) * Convert.ToDouble(subValue(0))
                    Else
                        answer = Convert.ToDouble(answer) / Convert.ToDouble(subValue(0))
                    End If

                Case "FORMAT"
                    If Not reverse Then
                        If TypeOf answer Is Date Then
                            Dim time As Date = Convert.ToDateTime(answer)
                            ' A Date is formatted with the SubValue pattern through Date.ToString.
                            ' Any other value goes into the SubValue composite format, so
                            ' "{0:0.0}" turns 21 into "21.0".
                            answer = time.ToString(subValue(0))

                        Else
                            answer = String.Format(subValue(0), answer)
                        End If
                    End If

                Case "SELECT"
                    ' Maps the value's text through "from,to" pairs using an ordinal,
                    ' case-sensitive comparison, and the first match wins. Pairs "0,OFF" and
                    ' "1,ON" turn 1 into ON, and a value with no pair is left unchanged.
                    If Not reverse AndAlso answer IsNot Nothing Then
                        For Each value As String In subValue
                            dataType = value.Split(templateSplitChar)
                            If dataType(0).Equals(answer.ToString, StringComparison.Ordinal) Then
                                answer = dataType(1)
                                Exit For
                            End If
                        Next
                    End If

                Case "LENGTH"
                    If Not reverse Then
                        '文字列としてサイズチェックを行う。
                        If answer.ToString.Length > Int32.Parse(subValue(0)) Then
                            answer = answer.ToString.Substring(0, Int32.Parse(subValue(0)))
                        End If
                    End If

                Case "NULLABLE"
                    If Not reverse Then
                        ' Replaces a value whose text exactly equals the first SubValue with the
                        ' second SubValue. Items "0" and "-" turn 0 into "-".
                        If String.Equals(answer.ToString, subValue(0), StringComparison.Ordinal) Then
                            answer = subValue(1)
                        End If
                    End If

                Case "IPADDRESS"

                    ' The value's text is passed through FixAddressString whatever the reverse
                    ' flag says.
                    answer = StringUtility.FixAddressString(answer.ToString)

            End Select

            ' 演算結果の丸め処理
            Select Case key.ToUpperInvariant
                Case "ADD", "SUB", "MUL", "DIV"
                    If subValue.Count > 1 Then
                        ' Rounding uses NumberUtils.RoundJis with the second SubValue as the digit
                        ' count, and only for the four arithmetic keys. Without a second SubValue
                        ' the raw Double result is returned.
                        answer = NumberUtils.RoundJis(Convert.ToDouble(answer), Integer.Parse(subValue(1)))
                    End If
            End Select

            Return answer
        End Function

#End Region
#Region "その他ヘルパメソッド"
        ''' <summary>
        ''' アセンブリプロダクト名取得処理。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetAssemblyProduct() As String

            ' 実行可能ファイルの情報
            Dim assembly As Reflection.Assembly = _
                        AppUtils.GetEntryAssembly()

            ' When AppUtils gives no entry assembly, the executing assembly is used instead.
            If assembly Is Nothing Then
                assembly = AppUtils.GetExecutingAssembly
            End If

            Dim product As Reflection.AssemblyProductAttribute = _
                CType(System.Attribute.GetCustomAttribute(assembly, _
                GetType(Reflection.AssemblyProductAttribute)), _
                Reflection.AssemblyProductAttribute)
            ' That assembly is expected to carry an AssemblyProductAttribute. Its Product text
            ' fills {AssemblyProduct} in the exchange table header.
            Return product.Product
        End Function

        ''' <summary>
        ''' アセンブリバージョン取得
        ''' </summary>
        ''' <returns>取得結果。</returns>
        ''' <remarks></remarks>
        Private Function GetAssemblyVersion() As String

            ' 実行可能ファイルの情報
            Dim assembly As Reflection.Assembly = _
                        AppUtils.GetEntryAssembly()

            If assembly Is Nothing Then
                assembly = AppUtils.GetExecutingAssembly
            End If

            ' Fills {AssemblyVersion} with the full four-part version of the same assembly.
            Return assembly.GetName.Version.ToString
        End Function

#End Region
#End Region

    End Class
End Namespace
