' Builds a touch-screen controller's configuration files from the settings, equipment catalogue
' and template collection given to the constructor. OutputFiles walks the templates and picks a
' writer, first by file extension and then by the template's SourceType prefix. Each writer opens
' one file and writes a version header and a top line, then body rows, and in most cases a footer.
' Body rows follow one pattern: the Body template is split on "{", each slot index is looked up as
' a Line entry that names a data key, the slot is filled and passed through the inherited
' ManufactureParameter and GlobalizeParameter, and String.Format rebuilds the row. Each writer
' sets the inherited Encoding field before it opens its stream, so the field holds whatever the
' last writer chose.
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.SFC.InterfaceDefinition

Namespace Manager
    ''' <summary>
    ''' File manager for touch-screen output. Besides the constructor, OutputFiles is its only
    ''' public member, and every other member below is a private helper that OutputFiles reaches
    ''' through the dispatch methods.
    ''' </summary>
    Public Class TouchScreenFileManager
        Inherits AbstractFileManager

        ''' <summary>
        ''' Passes the settings, equipment catalogue and templates to the base class. The writers
        ''' read them back as Me.Settings, Me.EquipmentEntity and Me.TemplateCollection, so nothing
        ''' else is stored here.
        ''' </summary>
        Public Sub New(ByVal settings As Settings, ByVal equipmentEntity As EquipmentEntity, ByVal templateCollection As TemplateCollection)
            MyBase.New(settings, equipmentEntity, templateCollection)
        End Sub

        ''' <summary>
        ''' ファイルを出力する
        ''' </summary>
        ''' <param name="folder">出力先フォルダー</param>
        ''' <remarks></remarks>
        Public Overrides Sub OutputFiles(ByVal folder As String)
            ' Templates are handled in collection order. Each template yields at most one file,
            ' except apparatus and epcpackage text templates on an intelligent touch manager,
            ' which yield one file per gateway.
            For Each template As TemplateEntity In Me.TemplateCollection.Items
                ' The extension alone chooses the writer, compared in lower case, so "X.DEF" and
                ' "x.def" both reach OutputDefFile. Templates with any other extension are skipped
                ' and produce no file. The target path is the folder, a backslash and the
                ' template's own FileName.
                Dim ext As String = System.IO.Path.GetExtension(template.FileName).ToLowerInvariant
                If ext = ".def" Then
                    ''DEFファイル出力
                    OutputDefFile(String.Format("{0}\{1}", folder, template.FileName), template)
                ElseIf ext = ".txt" Then
                    ''TXTファイル出力
                    OutputTxtFile(String.Format("{0}\{1}", folder, template.FileName), template)
                ElseIf ext = ".xml" Then
                    ''XMLファイル出力
                    OutputXmlFile(String.Format("{0}\{1}", folder, template.FileName), template)
                End If
            Next
        End Sub

        ''' <summary>
        ''' DEFファイル出力
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' SourceType is matched by prefix, case-insensitively, and the first matching branch
            ' wins. Text after the prefix, such as ",parentonly", is read later by the chosen
            ' writer. A SourceType that matches no prefix writes nothing, not even an empty file.
            If template.SourceType.StartsWith("setting", StringComparison.InvariantCultureIgnoreCase) Then
                ''SETTING.DEF
                Me.OutputDefSettingFile(filePath, template)

            ElseIf template.SourceType.StartsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
                ''室内機一覧
                Me.OutputDefIndoorFile(filePath, template)

            ElseIf template.SourceType.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
                ''室外機一覧
                Me.OutputDefOutdoorFile(filePath, template)

            ElseIf template.SourceType.StartsWith("interface", StringComparison.InvariantCultureIgnoreCase) Then
                ''INTERFACE.DEF
                Me.OutputDefInterfaceFile(filePath, template)

            ElseIf template.SourceType.StartsWith("owner", StringComparison.InvariantCultureIgnoreCase) Then
                ''OWNER.DEF
                Me.OutputDefOwnerFile(filePath, template)

            ElseIf template.SourceType.StartsWith("copy", StringComparison.InvariantCultureIgnoreCase) Then
                ''固定部: SCOUNT.DEF,MAKER.DEF
                Me.OutputDefCopyFile(filePath, template)

            ElseIf template.SourceType.StartsWith("selectcopy", StringComparison.InvariantCultureIgnoreCase) Then
                ''固定部(制作による複数)
                Me.OutputDefSelectCopyFile(filePath, template)

            ElseIf template.SourceType.StartsWith("version", StringComparison.InvariantCultureIgnoreCase) Then
                ''日付入りREADMEファイル
                Me.OutputDefVersionFile(filePath, template)

            ElseIf template.SourceType.StartsWith("defno", StringComparison.InvariantCultureIgnoreCase) Then
                ' defno templates are stamped with the current date as their information value.
                ' See OutputDefNoFile.
                Me.OutputDefNoFile(filePath, template)

            End If
        End Sub

        ''' <summary>
        ''' TXTファイルを出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputTxtFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Text templates share the outdoor, interface and owner writers with the DEF path.
            ' Only apparatus and epcpackage have writers that exist only for text output.
            If template.SourceType.StartsWith("apparatus", StringComparison.InvariantCultureIgnoreCase) Then
                ''機器設定.TXT

                If Me.Settings.SystemType = SystemTypes.IntelligentTouchManager Then
                    ' Writes one file per gateway. serverNo runs from 0 to GatewayCount - 1, so a
                    ' GatewayCount of 0 produces no apparatus file at all.
                    For serverNo As Integer = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                        ' The "(localServerNo)" marker becomes the 1-based server number, so
                        ' serverNo 0 writes a name containing "1". If the marker is missing, every
                        ' iteration writes to the same path and only the last server's file
                        ' remains.
                        Dim serverTargetFilePath As String = filePath.Replace("(localServerNo)", (serverNo + 1).ToString)
                        OutputTxtApparatusFile(serverTargetFilePath, template, serverNo)
                    Next
                Else
                    ' Other system types write a single file. The writer ignores serverNo for them
                    ' and always uses ControllerSetting.
                    OutputTxtApparatusFile(filePath, template, 0)
                End If

            ElseIf template.SourceType.StartsWith("epcpackage", StringComparison.InvariantCultureIgnoreCase) Then
                ''及び部.TXT
                If Me.Settings.SystemType = SystemTypes.IntelligentTouchManager Then
                    ' Uses the same per-gateway expansion and the same 1-based file naming as the
                    ' apparatus branch above.
                    For serverNo As Integer = 0 To Me.Settings.SystemSetting.GatewayCount - 1
                        Dim serverTargetFilePath As String = filePath.Replace("(localServerNo)", (serverNo + 1).ToString)
                        OutputTxtEpcPackage(serverTargetFilePath, template, serverNo)
                    Next
                Else
                    OutputTxtEpcPackage(filePath, template, 0)
                End If

            ElseIf template.SourceType.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
                ''室外機一覧
                Me.OutputDefOutdoorFile(filePath, template)

            ElseIf template.SourceType.StartsWith("interface", StringComparison.InvariantCultureIgnoreCase) Then
                ''INTERFACE.DEF
                Me.OutputDefInterfaceFile(filePath, template)

            ElseIf template.SourceType.StartsWith("owner", StringComparison.InvariantCultureIgnoreCase) Then
                ''OWNER.DEF
                Me.OutputDefOwnerFile(filePath, template)

            End If

        End Sub

        ''' <summary>
        ''' XMLファイルを出力する
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub OutputXmlFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Only SETTING-type XML templates are written, and they go through the same writer as
            ' SETTING.DEF. That writer adds no XML handling of its own, so every bit of markup
            ' comes from the template text.
            If template.SourceType.StartsWith("setting", StringComparison.InvariantCultureIgnoreCase) Then
                ''SETTING.XML
                Me.OutputDefSettingFile(filePath, template)
            End If
        End Sub

        ''' <summary>
        ''' SETTING.DEF, SETTING.XMLを出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputDefSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)

            ' Encoding is a field shared with the base class. A UTF-8 encoding is swapped for one
            ' that writes no byte-order mark, so the file starts directly with the version text.
            ' Any other encoding is used as the template supplies it.
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = CType(New System.Text.UTF8Encoding(False), System.Text.UTF8Encoding)
            End If

            ' A path containing the literal "CONT_no(no).DEF" is renamed after the controller
            ' number; for example, ControllerNo 3 gives "CONT_no3.DEF". String.IndexOf here
            ' matches case-sensitively.
            If filePath.IndexOf("CONT_no(no).DEF") >= 0 Then
                Dim controllerNo As String = String.Empty
                ' The ControllerNo property is found by reflection. If SystemSetting has no such
                ' property, the number part of the name stays empty.
                Dim controllerNoTargetProperty = GetType(SystemSetting).GetProperty("ControllerNo")
                If (Not controllerNoTargetProperty Is Nothing) Then
                    controllerNo = CType(controllerNoTargetProperty.GetValue(Me.Settings.SystemSetting, Nothing), String)
                End If
                filePath = filePath.Replace("CONT_no(no).DEF", String.Format("CONT_no{0}.DEF", controllerNo))

                ''初期テンプレートのCONT_no*.DEFを削除する
                Dim cntFiles() As String = System.IO.Directory.GetFiles(System.IO.Path.GetDirectoryName(filePath), "CONT_no*.DEF")
                ' Every CONT_no*.DEF file in the target folder is deleted before the new file is
                ' created, including output left under other controller numbers. Afterwards the
                ' folder holds only the file this call writes.
                For Each cntFile As String In cntFiles
                    System.IO.File.Delete(cntFile)
                Next
            End If

            ' The stream overwrites any existing file (append False). The version and top line are
            ' written before the Settings check, so a run without settings still leaves a file
            ' that holds just those two parts.
            Using sw As New System.IO.StreamWriter(filePath, False, Me.Encoding)
                ''バージョン
                sw.Write(template.GetTemplateValue(FormatAreas.Version, "-1"))

                ''一行追加
                sw.Write(template.GetTemplateValue(FormatAreas.TopLine1, "-1"))

                ' Returning here leaves the Using block, which closes the stream. No body and no
                ' footer are written.
                If Me.Settings Is Nothing Then Return

                ' Splitting the Body on "{" gives the leading text plus one slot per placeholder,
                ' and slot i is later used as format argument {i}. For example, "A{0},{1}\t"
                ' splits into three slots, and slots 0 and 1 are filled from the Line entries
                ' keyed "0" and "1".
                Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                Dim formatEntity As FormatEntity
                For splitIndex As Integer = 0 To parameters.Length - 1
                    ' A slot without a Line entry keeps its raw split fragment. This has no effect
                    ' on the output as long as the Body never uses that index.
                    formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                    If formatEntity Is Nothing Then Continue For
                    Dim setParameter As String = formatEntity.Value
                    Dim manufactureParameters() As String = Nothing
                    ' A Line value of the form "key,op[,extra]" names the data key and a
                    ' post-processing operation. IndexOf > 0 ignores a comma in the first
                    ' position, so a value starting with a comma is not split.
                    If setParameter.IndexOf(",") > 0 Then
                        manufactureParameters = setParameter.Split(CChar(","))
                        setParameter = manufactureParameters(0)
                    End If

                    ' The branches below are tested in order with StartsWith. A longer key must
                    ' therefore come before any shorter key that is its prefix, as levelsetting
                    ' and levelname come before level.
                    If String.IsNullOrEmpty(setParameter) Then
                        parameters(splitIndex) = String.Empty
                    ElseIf setParameter.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                        ' Keeps everything after the five letters of "const", so "constABC" writes
                        ' "ABC". A literal cannot contain a comma, because the split above would
                        ' already have cut it.
                        parameters(splitIndex) = setParameter.Substring(5)
                    ElseIf setParameter.StartsWith("contact", StringComparison.InvariantCultureIgnoreCase) Then


                        Dim defaultValue As String = String.Empty
                        Dim contactNumber As Integer = -1
                        ' The digits after "contact" are an index into SystemSetting.Contacts, so
                        ' "contact2" reads Contacts(2). Text that is not a number leaves the slot
                        ' empty.
                        If Integer.TryParse(setParameter.Substring(7), contactNumber) Then
                            Dim existContact As Boolean = False
                            ' existContact becomes True if this contact or any later one is
                            ' non-empty. When contactNumber is past the end of the array, the loop
                            ' does not run at all.
                            For index As Integer = contactNumber To Me.Settings.SystemSetting.Contacts.Length - 1
                                If Not String.IsNullOrEmpty(Me.Settings.SystemSetting.Contacts(index)) Then existContact = True
                                ''外線番号が0の時は、外線番号1にも接続電話番号がないならば処理は中止"A"指定なので、Contacts１を設定
                            Next
                            ' When index 0 is requested and every contact is empty, the line is
                            ' still written, as an empty value followed by a line break.
                            If contactNumber = 0 AndAlso (String.IsNullOrEmpty(String.Join("", Me.Settings.SystemSetting.Contacts))) Then
                                existContact = True
                            End If
                            If existContact Then
                                ' The value carries its own CRLF. For example, with Contacts(1)
                                ' empty and Contacts(2) set, "contact1" writes an empty line,
                                ' because a later contact exists. If every contact from 1 onward
                                ' is empty, it writes nothing.
                                defaultValue = String.Format("{0}{1}", Me.Settings.SystemSetting.Contacts(contactNumber), vbCrLf)
                            End If
                        End If
                        parameters(splitIndex) = defaultValue
                    ElseIf setParameter.StartsWith("controllerno", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Converting through Int32 drops leading zeros when ControllerNo is text,
                        ' so "05" becomes "5". Text that is not numeric throws instead.
                        parameters(splitIndex) = Convert.ToInt32(Me.Settings.SystemSetting.ControllerNo).ToString


                    ElseIf setParameter.StartsWith("blockname", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Writes one "No,Name,2" line with CRLF for each floor. Unlike floorname,
                        ' the classification column here is always 2.
                        Dim floorNo As String = String.Empty
                        For Each floor As ZoneNameEntity In Me.Settings.ZoneNameSetting.FloorNames
                            floorNo = String.Format("{0}{1},{2},{3}{4}", floorNo, floor.No, floor.Name, 2, vbCrLf)
                        Next
                        parameters(splitIndex) = floorNo

                    ElseIf setParameter.StartsWith("floorname", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim floorName As String = String.Empty
                        Dim floorClassification As String = "2"
                        ' The classification column defaults to "2", but the Line entry's first
                        ' SubValue overrides it. For example, SubValue "1" on floor 3 named B1
                        ' gives the line "3,B1,1".
                        If formatEntity.SubValue.Count > 0 Then floorClassification = formatEntity.SubValue(0)
                        For Each floor As ZoneNameEntity In Me.Settings.ZoneNameSetting.FloorNames
                            floorName = String.Format("{0}{1},{2},{3}{4}", floorName, floor.No, floor.Name, floorClassification, vbCrLf)
                        Next
                        parameters(splitIndex) = floorName

                    ElseIf setParameter.StartsWith("tenantname", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim tenantName As String = String.Empty
                        Dim tenantClassification As String = "2"
                        If formatEntity.SubValue.Count > 0 Then tenantClassification = formatEntity.SubValue(0)
                        ' Tenant lines use the same "No,Name,classification" shape and the same
                        ' SubValue override as floor lines.
                        For Each tenant As ZoneNameEntity In Me.Settings.ZoneNameSetting.TenantNames
                            tenantName = String.Format("{0}{1},{2},{3}{4}", tenantName, tenant.No, tenant.Name, tenantClassification, vbCrLf)
                        Next
                        parameters(splitIndex) = tenantName

                    ElseIf setParameter.StartsWith("areaname", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim areaName As String = String.Empty
                        Dim areaClassification As String = "2"
                        If formatEntity.SubValue.Count > 0 Then areaClassification = formatEntity.SubValue(0)
                        ' Area lines follow the same shape and SubValue override as floor and
                        ' tenant lines.
                        For Each targetArea As ZoneNameEntity In Me.Settings.ZoneNameSetting.AreaNames
                            areaName = String.Format("{0}{1},{2},{3}{4}", areaName, targetArea.No, targetArea.Name, areaClassification, vbCrLf)
                        Next
                        parameters(splitIndex) = areaName

                    ElseIf setParameter.StartsWith("anbunname", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim anbunName As String = String.Empty
                        For Each anbun As ZoneNameEntity In Me.Settings.ZoneNameSetting.MonthlyReportTenants
                            ' Each monthly-report tenant line ends with its tally classification
                            ' converted to Int32, for example "4,East,1".
                            anbunName = String.Format("{0}{1},{2},{3}{4}", anbunName, anbun.No, anbun.Name, Convert.ToInt32(anbun.TallyClassification), vbCrLf)
                        Next
                        parameters(splitIndex) = anbunName


                    ElseIf setParameter.StartsWith("anbunmap", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim anbunMap As String = String.Empty
                        ' Writes one line per tenant: its number, a comma, then the number of the
                        ' first monthly-report tenant whose No equals the tenant's
                        ' MonthlyReportTenantNo. Tenant 3 mapped to report tenant 1 gives "3,1".
                        ' With no match, the line is "3,".
                        For Each tenant As ZoneNameEntity In Me.Settings.ZoneNameSetting.TenantNames
                            'テナント番号
                            anbunMap = String.Format("{0}{1},", anbunMap, tenant.No)

                            For Each anbun As ZoneNameEntity In Me.Settings.ZoneNameSetting.MonthlyReportTenants

                                If tenant.MonthlyReportTenantNo = anbun.No Then
                                    'テナントに対応した集計区分
                                    anbunMap = String.Format("{0}{1}", anbunMap, anbun.No)
                                    ' Stopping at the first match keeps a single value per tenant,
                                    ' even when report numbers repeat.
                                    Exit For
                                End If
                            Next
                            ''Zoneオブジェクトの改行を追加
                            anbunMap = String.Format("{0}{1}", anbunMap, vbCrLf)
                        Next
                        parameters(splitIndex) = anbunMap

                    ElseIf setParameter.StartsWith("contipaddress", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim controllerSetting As ServerSetting = Me.Settings.ControllerSetting
                        ' This is only the controller's own address. Server addresses come from
                        ' the localserver and serverN keys.
                        parameters(splitIndex) = controllerSetting.IPAddress.ToString

                    ElseIf setParameter.StartsWith("localserver", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Fills this slot and the following ones, one per possible server, so any
                        ' placeholders after "localserver" are taken over. The loop stops at
                        ' the end of the array. A server up to
                        ' GatewayCount gives "n,address" plus a line break; the remaining slots
                        ' are empty. Example: with GatewayCount 2, only the first two slots hold
                        ' addresses.
                        For serverNo As Integer = 0 To Math.Min(parameters.Length - 2, parameters.Length - 1 - splitIndex)
                            ' For example, with 5 slots and localserver at index 1, the upper
                            ' bound is Min(3, 3) = 3, so slots 1 to 4 are written. The outer loop
                            ' still visits those later indexes and overwrites any of them that has
                            ' its own Line entry.
                            parameters(splitIndex + serverNo) = String.Empty

                            ' IntelligentServerSettings is indexed only for server numbers within
                            ' GatewayCount, so servers beyond that count are never read.
                            If Me.Settings.SystemSetting.GatewayCount >= (serverNo + 1) Then
                                Dim serverSetting As ServerSetting = Me.Settings.IntelligentServerSettings(serverNo)
                                parameters(splitIndex + serverNo) = String.Format("{0},{1}{2}", serverNo + 1, serverSetting.IPAddress, vbCrLf)
                            End If
                        Next


                    ElseIf setParameter.StartsWith("ioipaddress", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Only the first IO kit's address is written. When there are no kits, this
                        ' branch assigns nothing.
                        If Me.Settings.SystemSetting.IOKitCount > 0 Then
                            parameters(splitIndex) = Me.Settings.IOKitSettings(0).IPAddress
                        End If

                    ElseIf setParameter.StartsWith("server", StringComparison.InvariantCultureIgnoreCase) Then '"server1ipaddress"

                        ' Keys look like "server1ipaddress". The six letters are dropped, the next
                        ' single digit is the 1-based server number, and the rest names a
                        ' property. Only servers 1 to 9 can be addressed, and a non-digit there
                        ' makes Integer.Parse throw.
                        setParameter = setParameter.Substring(6)
                        Dim serverNo As Integer = Integer.Parse(setParameter.Substring(0, 1))
                        setParameter = setParameter.Substring(1)
                        ' A server number beyond GatewayCount writes empty text, with one
                        ' exception: server 1's IP address falls back to the controller's address.
                        If serverNo > Me.Settings.SystemSetting.GatewayCount Then
                            If serverNo = 1 AndAlso setParameter.StartsWith("ipaddress", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, Me.Settings.ControllerSetting), Object).ToString
                            Else
                                parameters(splitIndex) = String.Empty
                            End If
                        Else
                            ' The property name is resolved by the reflection helper against the
                            ' server setting at index serverNo - 1, then printed with ToString.
                            parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, Me.Settings.IntelligentServerSettings(serverNo - 1)), Object).ToString
                        End If


                    ElseIf setParameter.StartsWith("levelsetting", StringComparison.InvariantCultureIgnoreCase) Then 'levelmaxnumber

                        ' "levelsetting" is twelve letters long. The rest of the key is read as a
                        ' LevelSetting property by reflection.
                        setParameter = setParameter.Substring(12)
                        parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, Me.Settings.LevelSetting), Object).ToString

                    ElseIf setParameter.StartsWith("levelname", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim levelName As String = String.Empty
                        ' Always joins exactly three level names with commas, for example
                        ' "Low,Mid,High". Fewer than three entries in Levels throws.
                        For levelCount As Integer = 0 To 2
                            levelName = String.Format("{0}{1}", levelName, Me.Settings.LevelSetting.Levels(levelCount).Name)
                            If levelCount < 2 Then
                                levelName = String.Format("{0},", levelName)
                            End If
                        Next
                        parameters(splitIndex) = levelName

                    ElseIf setParameter.StartsWith("level", StringComparison.InvariantCultureIgnoreCase) Then 'level0name

                        ' Keys look like "level0name". The single digit selects an entry of
                        ' LevelSetting.Items, so only items 0 to 9 can be reached, and the rest of
                        ' the key names the property.
                        setParameter = setParameter.Substring(5)
                        Dim levelNo As Integer = Integer.Parse(setParameter.Substring(0, 1))
                        setParameter = setParameter.Substring(1)
                        parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, Me.Settings.LevelSetting.Items(levelNo)), Object).ToString

                    ElseIf setParameter.StartsWith("system", StringComparison.InvariantCultureIgnoreCase) Then  'systemsetting

                        ' Keys look like "systemXxx". The six-letter prefix is dropped and the
                        ' named SystemSetting property is read by reflection.
                        setParameter = setParameter.Substring(6)
                        Dim contactsPosition = -1
                        ' A contacts key carries its array index as its last character, so
                        ' "systemContacts2" reads element 2. Only one digit is taken.
                        If setParameter.StartsWith("contacts", StringComparison.InvariantCultureIgnoreCase) Then
                            contactsPosition = Integer.Parse(setParameter.Substring(setParameter.Length - 1))
                            setParameter = setParameter.Substring(0, setParameter.Length - 1)
                        End If

                        ' Type.GetProperty matches names case-sensitively, so the text after
                        ' "system" must use the property's exact casing, even though the prefix
                        ' tests are case-insensitive.
                        Dim targetProperty = GetType(SystemSetting).GetProperty(setParameter)
                        If Not targetProperty Is Nothing Then
                            ' Contact entries are read from the string array. A dailyreport
                            ' property is formatted with the first SubValue as the date pattern
                            ' under invariant culture, so the output does not change with the
                            ' machine's locale.
                            If contactsPosition >= 0 Then
                                '' 外線番号1-4-固定
                                parameters(splitIndex) = (CType(targetProperty.GetValue(Me.Settings.SystemSetting, Nothing), String()))(contactsPosition)

                            ElseIf setParameter.StartsWith("dailyreport", StringComparison.InvariantCultureIgnoreCase) Then
                                ''輸出日報
                                parameters(splitIndex) = Me.Settings.SystemSetting.DailyReport.ToString(formatEntity.SubValue(0), System.Globalization.DateTimeFormatInfo.InvariantInfo)

                            Else
                                parameters(splitIndex) = CType(targetProperty.GetValue(Me.Settings.SystemSetting, Nothing), String)
                            End If
                        Else
                            ' An unknown property name gives an empty slot rather than an error.
                            parameters(splitIndex) = String.Empty
                        End If

                    ElseIf setParameter.StartsWith("smtpaddress", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Each mail value is written with its own trailing CRLF, so the template
                        ' can list these keys back to back.
                        parameters(splitIndex) = String.Format("{0}{1}", Me.Settings.MailSetting.SmtpServer.IPAddress, vbCrLf)

                    ElseIf setParameter.StartsWith("smtpport", StringComparison.InvariantCultureIgnoreCase) Then

                        parameters(splitIndex) = String.Format("{0}{1}", Me.Settings.MailSetting.SmtpServer.PortNumber.ToString, vbCrLf)

                    ElseIf setParameter.StartsWith("sendauthentication", StringComparison.InvariantCultureIgnoreCase) Then

                        ' SendAuthentication controls the keys that follow. A value of 1 enables
                        ' the POP address, port, authentication and security fields; any non-zero
                        ' value enables the POP user and password; 2 enables the SMTP
                        ' authentication method.
                        Dim sendAuthentication As Integer = Me.Settings.MailSetting.SendAuthentication
                        parameters(splitIndex) = String.Format("{0}{1}", sendAuthentication.ToString, vbCrLf)

                    ElseIf setParameter.StartsWith("popaddress", StringComparison.InvariantCultureIgnoreCase) Then

                        ' When SendAuthentication is not 1, the POP address is written as an empty
                        ' line.
                        Dim popAddress As String = If(Me.Settings.MailSetting.SendAuthentication = 1, Me.Settings.MailSetting.Pop3Server.IPAddress, String.Empty)
                        parameters(splitIndex) = String.Format("{0}{1}", popAddress, vbCrLf)

                    ElseIf setParameter.StartsWith("popport", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim popPort As String = If(Me.Settings.MailSetting.SendAuthentication = 1, Me.Settings.MailSetting.Pop3Server.PortNumber.ToString, String.Empty)
                        parameters(splitIndex) = String.Format("{0}{1}", popPort, vbCrLf)

                    ElseIf setParameter.StartsWith("popuserid", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Unlike the address and port, the POP user ID is written for both 1 and
                        ' 2.
                        Dim popUserId As String = If(Me.Settings.MailSetting.SendAuthentication <> 0, Me.Settings.MailSetting.Pop3Server.UserID, String.Empty)
                        parameters(splitIndex) = String.Format("{0}{1}", popUserId, vbCrLf)

                    ElseIf setParameter.StartsWith("poppassword", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim popPassword As String = If(Me.Settings.MailSetting.SendAuthentication <> 0, Me.Settings.MailSetting.Pop3Server.Password, String.Empty)
                        parameters(splitIndex) = String.Format("{0}{1}", popPassword, vbCrLf)

                    ElseIf setParameter.StartsWith("mailsender", StringComparison.InvariantCultureIgnoreCase) Then

                        parameters(splitIndex) = String.Format("{0}{1}", Me.Settings.MailSetting.Address, vbCrLf)

                    ElseIf setParameter.StartsWith("mailsubject", StringComparison.InvariantCultureIgnoreCase) Then

                        parameters(splitIndex) = String.Format("{0}{1}", Me.Settings.MailSetting.Subject, vbCrLf)

                    ElseIf setParameter.StartsWith("mailbody", StringComparison.InvariantCultureIgnoreCase) Then

                        parameters(splitIndex) = String.Format("{0}{1}", Me.Settings.MailSetting.Body, vbCrLf)

                    ElseIf setParameter.StartsWith("smtpauthentication", StringComparison.InvariantCultureIgnoreCase) Then

                        ' The stored value is cast to SmtpAuthenticationMethod and printed by its
                        ' enum name. Any other mode prints the name of None.
                        Dim smtpAuthentication As String = If(Me.Settings.MailSetting.SendAuthentication = 2, DirectCast(Me.Settings.MailSetting.SmtpServer.Authentication, SmtpAuthenticationMethod).ToString, SmtpAuthenticationMethod.None.ToString)
                        parameters(splitIndex) = String.Format("{0}{1}", smtpAuthentication, vbCrLf)

                    ElseIf setParameter.StartsWith("smtpusesecuritylayer", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Convert.ToInt32 turns the flag into a number, for example 1 for True if
                        ' the flag is Boolean, and prints it with invariant culture.
                        Dim smtpUseSecurityLayer As Integer = Convert.ToInt32(Me.Settings.MailSetting.SmtpServer.UseConnectionSecurity)
                        parameters(splitIndex) = String.Format("{0}{1}", smtpUseSecurityLayer.ToString(System.Globalization.CultureInfo.InvariantCulture), vbCrLf)

                    ElseIf setParameter.StartsWith("popauthentication", StringComparison.InvariantCultureIgnoreCase) Then

                        ' POP authentication and POP security are both written as 0 unless
                        ' SendAuthentication is 1.
                        Dim popAuthentication As Integer = If(Me.Settings.MailSetting.SendAuthentication = 1, Me.Settings.MailSetting.Pop3Server.Authentication, 0)
                        parameters(splitIndex) = String.Format("{0}{1}", popAuthentication.ToString(System.Globalization.CultureInfo.InvariantCulture), vbCrLf)

                    ElseIf setParameter.StartsWith("popusesecuritylayer", StringComparison.InvariantCultureIgnoreCase) Then

                        Dim popUseSecurityLayer As Integer = If(Me.Settings.MailSetting.SendAuthentication = 1, Me.Settings.MailSetting.Pop3Server.UseConnectionSecurity, 0)
                        parameters(splitIndex) = String.Format("{0}{1}", popUseSecurityLayer.ToString(System.Globalization.CultureInfo.InvariantCulture), vbCrLf)

                    End If
                    ' Post-processing runs in a fixed order: ManufactureParameter first, with the
                    ' operation in manufactureParameters(1), then GlobalizeParameter with the
                    ' Line's Type. For the "format" operation, the first SubValue is passed on as
                    ' well.
                    If Not manufactureParameters Is Nothing AndAlso manufactureParameters.Length > 1 Then
                        Me.ManufactureParameter(manufactureParameters(1), parameters(splitIndex), formatEntity.SubValue)
                        If String.Equals(manufactureParameters(1).ToLowerInvariant(), "format") Then
                            Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex), formatEntity.SubValue(0))
                        Else
                            Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                        End If
                    Else
                        Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                    End If
                Next
                ' The filled slots are formatted back into the Body. Each literal backslash-t pair
                ' in the template is then turned into CRLF, because VB string literals have no
                ' escape sequences.
                Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                sw.Write(bodyParameters.Replace("\t", vbCrLf))

                ''フッター
                sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))

                ''月別検針画面の設定が１件以上ならOUTPUTREPORT.DEFの末尾に出力
                If template.FileName.Equals("REPORT.DEF", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                    Me.Settings.SystemSetting.MonthlyMeterReadings.Count > 0 Then
                    ' The monthly appendix goes only into REPORT.DEF, and only when at least one
                    ' monthly reading exists. Its template is fetched by the name
                    ' "OutputReportMonthly".
                    Dim outputReportMonthly As TemplateEntity = Me.TemplateCollection.GetTemplate("OutputReportMonthly")
                    outputReportMonthly.Items.Sort()
                    sw.Write(outputReportMonthly.GetTemplateValue(FormatAreas.TopLine1, "-1"))
                    ' Writes one body row per monthly reading. Unlike the main body, these rows
                    ' skip ManufactureParameter and GlobalizeParameter, and "\t" pairs are not
                    ' replaced.
                    For Each monthlyMeterReading As MonthlyMeterReadingEntity In Me.Settings.SystemSetting.MonthlyMeterReadings
                        Dim bodyParameters_monthly() As String = outputReportMonthly.GetTemplateValue(FormatAreas.Body, "-1").Split(CType("{", Char))
                        Dim formatEntity_monthly As FormatEntity
                        For splitIndex As Integer = 0 To bodyParameters_monthly.Length - 1
                            formatEntity_monthly = outputReportMonthly.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                            If formatEntity_monthly Is Nothing Then Continue For
                            If formatEntity_monthly.Value.Equals("YearMonth", StringComparison.InvariantCultureIgnoreCase) Then
                                ' YearMonth is formatted with the first SubValue as the date
                                ' pattern under invariant culture. Any other value names a
                                ' property of the reading.
                                bodyParameters_monthly(splitIndex) = monthlyMeterReading.YearMonth.ToString(formatEntity_monthly.SubValue(0), System.Globalization.DateTimeFormatInfo.InvariantInfo)
                            Else
                                bodyParameters_monthly(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(formatEntity_monthly.Value, monthlyMeterReading), Object).ToString
                            End If
                        Next
                        Dim bodyLine As String = String.Format(outputReportMonthly.GetTemplateValue(FormatAreas.Body, "-1"), bodyParameters_monthly)
                        sw.Write(bodyLine)
                    Next
                End If

            End Using

        End Sub


        ''' <summary>
        ''' 室内機一覧を出力する
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefIndoorFile(ByVal filePath As String, ByVal template As TemplateEntity)

            ' Uses the same BOM-free UTF-8 handling as the other writers before the stream is
            ' opened.
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = CType(New System.Text.UTF8Encoding(False), System.Text.UTF8Encoding)
            End If

            Using sw As New System.IO.StreamWriter(filePath, False, Me.Encoding)

                ''バージョン
                sw.Write(template.GetTemplateValue(FormatAreas.Version, "-1"))

                ''一行追加
                sw.Write(template.GetTemplateValue(FormatAreas.TopLine1, "-1"))

                ' Without settings, the file keeps only its version and top line. No footer is
                ' written.
                If Me.Settings Is Nothing Then Return

                ' A SourceType such as "indoor,parentonly" supplies the conditions. Without a
                ' comma, conditions stays Nothing and every granted unit is written.
                Dim conditions() As String = Nothing
                If template.SourceType.IndexOf(CType(",", Char)) > 0 Then
                    conditions = template.SourceType.Split(CChar(","))
                End If

                ' Writes one body row per indoor unit, in GetIndoorList order. Units whose
                ' FileWrite is not Granted are skipped.
                Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList
                For Each indoor As IndoorSetting In indoorList

                    If indoor.FileWrite = Permissions.Granted Then

                        ' Only conditions(1) is checked, by prefix and case-insensitively. A
                        ' "parentonly" token leaves out units whose IsParent is False.
                        If Not conditions Is Nothing AndAlso conditions(1).StartsWith("parentonly", StringComparison.InvariantCultureIgnoreCase) AndAlso indoor.IsParent = False Then Continue For

                        Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                        Dim formatEntity As FormatEntity
                        For splitIndex As Integer = 0 To parameters.Length - 1
                            formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                            If formatEntity Is Nothing Then Continue For
                            Dim setParameter As String = formatEntity.Value
                            Dim manufactureParameters() As String = Nothing
                            If setParameter.IndexOf(",") > 0 Then
                                manufactureParameters = setParameter.Split(CChar(","))
                                setParameter = manufactureParameters(0)
                            End If

                            If String.IsNullOrEmpty(setParameter) Then
                                parameters(splitIndex) = String.Empty
                            ElseIf setParameter.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = setParameter.Substring(5)
                            ElseIf setParameter.StartsWith("indoorgroupcount", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Returns 0 for a non-multi unit; otherwise 1 plus the number of
                                ' its children on the same server. See GetIndoorUnitGroupCount.
                                parameters(splitIndex) = Me.GetIndoorUnitGroupCount(indoor).ToString
                            ElseIf setParameter.StartsWith("parentid", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The reflected ParentID is inverted into a flag. A ParentID of 0
                                ' prints "1"; any other number, or text that does not parse,
                                ' prints "0".
                                parameters(splitIndex) = "0"
                                Dim parentID As Integer
                                If Integer.TryParse(CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, indoor), Object).ToString, parentID) Then
                                    If parentID = 0 Then parameters(splitIndex) = "1"
                                End If
                            ElseIf setParameter.StartsWith("indoormodel", StringComparison.InvariantCultureIgnoreCase) Then
                                setParameter = setParameter.Substring(11)
                                parameters(splitIndex) = String.Empty
                                ' The model is looked up by its numeric model type. Of the
                                ' "indoormodel…" keys, only ones continuing with "name" fill the
                                ' slot; any other suffix leaves it empty.
                                Dim indoorModel As IndoorModel = Me.EquipmentEntity.GetIndoorModel(CInt(indoor.ModelType))
                                If setParameter.StartsWith("name", StringComparison.InvariantCultureIgnoreCase) Then
                                    parameters(splitIndex) = indoorModel.Name
                                End If
                            ElseIf setParameter.StartsWith("indoorcapacity", StringComparison.InvariantCultureIgnoreCase) Then
                                setParameter = setParameter.Substring(14)
                                parameters(splitIndex) = String.Empty
                                ' "indoorcapacitymodelname" writes the first combined model name
                                ' of the unit's capacity entry, or empty text when that list is
                                ' empty.
                                Dim indoorCapacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)
                                If setParameter.StartsWith("modelname", StringComparison.InvariantCultureIgnoreCase) Then
                                    If indoorCapacity.CombinedModel.Count > 0 Then
                                        parameters(splitIndex) = indoorCapacity.CombinedModel(0)
                                    End If
                                End If
                            ElseIf setParameter.StartsWith("doorlockchannel", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The door-lock channel is written only for parent units, as the
                                ' serial number GetChannelSerialNo returns for that channel under
                                ' the Door function. Children print "0". The fire-alarm and
                                ' power-meter branches below apply the same parent rule.
                                If indoor.IsParent Then
                                    parameters(splitIndex) = Me.Settings.GetChannelSerialNo(indoor.DoorLockChannel, IOFunctions.Door).ToString
                                Else
                                    parameters(splitIndex) = "0"
                                End If
                            ElseIf setParameter.StartsWith("firealarmchannel", StringComparison.InvariantCultureIgnoreCase) Then
                                If indoor.IsParent Then
                                    parameters(splitIndex) = Me.Settings.GetChannelSerialNo(indoor.FireAlarmChannel, IOFunctions.Fire).ToString
                                Else
                                    parameters(splitIndex) = "0"
                                End If

                            ElseIf setParameter.StartsWith("powermeterchannel", StringComparison.InvariantCultureIgnoreCase) Then
                                If indoor.IsParent Then
                                    ' The power-meter channel is mapped to a pulse channel serial
                                    ' number by GetPowerMeterNo, which returns 0 when no pulse
                                    ' channel matches.
                                    parameters(splitIndex) = Me.GetPowerMeterNo(indoor.PowerMeterChannel).ToString
                                Else
                                    parameters(splitIndex) = "0"
                                End If


                            ElseIf setParameter.StartsWith("outdoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Multi units print the local serial number of their connected
                                ' outdoor unit. Other units take a number from the custom sheet,
                                ' looked up by model type.
                                If indoor.IsMulti Then
                                    Dim outdoor As OutdoorSetting = Me.Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
                                    parameters(splitIndex) = outdoor.LocalSerialNo.ToString
                                Else
                                    Dim customSheet As New SFC.Sheets.CustomSheets(Nothing, Nothing, Nothing)
                                    parameters(splitIndex) = customSheet.GetCustomOutdoorNo(indoor.ModelType).ToString
                                    ' When the touch-screen new-version check passes, non-multi
                                    ' units print 0 in place of the custom sheet number.
                                    If Utility.SettingUtility.CheckTouchScreenNewVersion(Me.Settings) Then
                                        parameters(splitIndex) = (0).ToString
                                    End If
                                End If

                                '' 暖房係数 計算アドレス(3
                            ElseIf setParameter.StartsWith("calculate", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Keys start with "calculate" followed by "group", "outdoor" or
                                ' "generic". For example, "calculategrouppowerconsumption" reaches
                                ' the power-consumption branch once both prefixes have been
                                ' removed.
                                setParameter = setParameter.Substring(9)
                                ' A new calculator is built for each such slot from the current
                                ' settings and equipment.
                                Dim calculater As New SFC.Calculater.CoefficientCalculater(Me.Settings, Me.EquipmentEntity)

                                If setParameter.StartsWith("group", StringComparison.InvariantCultureIgnoreCase) Then
                                    setParameter = setParameter.Substring(5)
                                    If setParameter.StartsWith("outdoorheater", StringComparison.InvariantCultureIgnoreCase) Then
                                        parameters(splitIndex) = calculater.GetGroupOutdoorHeater(indoor).ToString
                                    ElseIf setParameter.StartsWith("interfacecoefficient", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' The interface coefficient is the sum of the indoor and
                                        ' outdoor general-purpose interface values, so 2 and 3
                                        ' give 5. It is 0 while energy monitoring is off.
                                        If Me.Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.None Then
                                            parameters(splitIndex) = 0.ToString
                                        Else
                                            parameters(splitIndex) = (indoor.GeneralPurposeInterfaceIndoor + indoor.GeneralPurposeInterfaceOutdoor).ToString
                                        End If
                                    ElseIf setParameter.StartsWith("powerconsumption", StringComparison.InvariantCultureIgnoreCase) Then
                                        ' Generic energy-monitoring units take their power
                                        ' consumption straight from the capacity table, or 0 while
                                        ' monitoring is off. Every other unit asks the calculator,
                                        ' passing the remaining key "powerconsumption".
                                        If indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.EnergyMonitoring Then
                                            If Me.Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.None Then
                                                parameters(splitIndex) = 0.ToString
                                            Else
                                                Dim indoorCapacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)
                                                parameters(splitIndex) = indoorCapacity.PowerConsumption.ToString
                                            End If
                                        Else
                                            parameters(splitIndex) = calculater.GetGroupValue(setParameter, indoor).ToString
                                        End If

                                    Else
                                        ' Any other group key text is passed unchanged to
                                        ' GetGroupValue, which decides the value.
                                        parameters(splitIndex) = calculater.GetGroupValue(setParameter, indoor).ToString
                                    End If
                                ElseIf setParameter.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
                                    setParameter = setParameter.Substring(7)
                                    If setParameter.StartsWith("horsepower", StringComparison.InvariantCultureIgnoreCase) Then
                                        parameters(splitIndex) = calculater.GetOutdoorHorsePower(indoor).ToString
                                    ElseIf setParameter.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                                        Dim heaterOfficeNo As Integer = 0
                                        ' The last character of the key picks the heater number,
                                        ' so "calculateoutdoorheater2" gives 2. A non-digit leaves
                                        ' the number at 0.
                                        Integer.TryParse(setParameter.Substring(setParameter.Length - 1, 1), heaterOfficeNo)
                                        parameters(splitIndex) = calculater.GetOutdoorHeater(indoor, heaterOfficeNo).ToString
                                    End If
                                ElseIf setParameter.StartsWith("generic", StringComparison.InvariantCultureIgnoreCase) Then
                                    setParameter = setParameter.Substring(7)
                                    If setParameter.StartsWith("interfacecoefficient", StringComparison.InvariantCultureIgnoreCase) Then
                                        parameters(splitIndex) = calculater.GetGroupInterfaceCoefficient(indoor).ToString
                                    ElseIf setParameter.StartsWith("coefficientequality", StringComparison.InvariantCultureIgnoreCase) Then
                                        parameters(splitIndex) = calculater.GetGroupCoefficientEquality(indoor).ToString
                                    End If

                                End If

                            ElseIf setParameter.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Unit type codes are: multi 0, custom 1, generic without a model
                                ' 2, generic EnergyMonitoring 1, generic EnergyMonitoring3 3. The
                                ' tests run in that order, so IsMulti takes precedence.
                                If indoor.IsMulti Then
                                    parameters(splitIndex) = "0"
                                ElseIf indoor.IsCustom Then
                                    parameters(splitIndex) = "1"
                                ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.ModelNone Then
                                    ''ﾄｰﾀﾙｴｱｺﾝ　Generic1
                                    parameters(splitIndex) = "2"
                                ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.EnergyMonitoring Then
                                    ''Generic2 
                                    parameters(splitIndex) = "1"
                                ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.EnergyMonitoring3 Then
                                    ''Generic3 
                                    parameters(splitIndex) = "3"
                                End If

                            ElseIf setParameter.StartsWith("generalpurposeinterfaceindoor", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Both general-purpose interface values print 0 while energy
                                ' monitoring is off.
                                If Me.Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.None Then
                                    parameters(splitIndex) = 0.ToString
                                Else
                                    parameters(splitIndex) = indoor.GeneralPurposeInterfaceIndoor.ToString
                                End If
                            ElseIf setParameter.StartsWith("generalpurposeinterfaceoutdoor", StringComparison.InvariantCultureIgnoreCase) Then
                                If Me.Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.None Then
                                    parameters(splitIndex) = 0.ToString
                                Else
                                    parameters(splitIndex) = indoor.GeneralPurposeInterfaceOutdoor.ToString
                                End If


                            ElseIf setParameter.StartsWith("inrateda", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Fixed rated values: A is 13 for multi units and 11 for custom or
                                ' generic energy-monitoring units; B is 4 for all three kinds; C
                                ' is always 0. Any other unit prints 0.
                                If indoor.IsMulti Then
                                    parameters(splitIndex) = 13.ToString
                                ElseIf indoor.IsCustom Then
                                    parameters(splitIndex) = 11.ToString
                                ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.EnergyMonitoring Then
                                    parameters(splitIndex) = 11.ToString
                                Else
                                    parameters(splitIndex) = 0.ToString
                                End If

                            ElseIf setParameter.StartsWith("inratedb", StringComparison.InvariantCultureIgnoreCase) Then
                                If indoor.IsMulti Then
                                    parameters(splitIndex) = 4.ToString
                                ElseIf indoor.IsCustom Then
                                    parameters(splitIndex) = 4.ToString
                                ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.EnergyMonitoring Then
                                    parameters(splitIndex) = 4.ToString
                                Else
                                    parameters(splitIndex) = 0.ToString
                                End If

                            ElseIf setParameter.StartsWith("inratedc", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = 0.ToString

                            Else
                                ' Any other key is read as a property name on IndoorSetting
                                ' through the reflection helper and printed with ToString.
                                parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, indoor), Object).ToString
                            End If

                            If Not manufactureParameters Is Nothing AndAlso manufactureParameters.Length > 1 Then
                                Me.ManufactureParameter(manufactureParameters(1), parameters(splitIndex), formatEntity.SubValue)
                                If String.Equals(manufactureParameters(1).ToLowerInvariant(), "format") Then
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex), formatEntity.SubValue(0))
                                Else
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                                End If

                                ''Touch用処理制御変換
                                If manufactureParameters.Length > 2 AndAlso String.Equals(manufactureParameters(2).ToLowerInvariant, "sp") Then

                                    ' A third token "sp" applies touch-specific overrides after
                                    ' post-processing, so these values are final.
                                    ' WHM_R410A_econo_i on a WhmTouchScreen server gets "1"
                                    ' prefixed, turning "2" into "12"; energy-monitoring units
                                    ' become "5" or "3". This needs a second token to be present
                                    ' as well.
                                    Select Case indoor.ModelType
                                        Case ModelTypes.WHM_R410A_econo_i
                                            If Me.Settings.ServerType = ServerTypes.WhmTouchScreen Then
                                                parameters(splitIndex) = String.Format("1{0}", parameters(splitIndex))
                                            End If
                                        Case ModelTypes.EnergyMonitoring
                                            parameters(splitIndex) = "5"
                                        Case ModelTypes.EnergyMonitoring3
                                            parameters(splitIndex) = "3"

                                    End Select

                                End If
                            Else
                                Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                            End If

                        Next

                        ' Each granted unit yields one formatted body. Backslash-t pairs become
                        ' CRLF, as in the SETTING writer.
                        Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                        sw.Write(bodyParameters.Replace("\t", vbCrLf))

                    End If

                Next

                ''フッター
                sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))

            End Using

        End Sub

        ''' <summary>
        ''' 室外機一覧出力
        ''' </summary>
        ''' <param name="filePath">出力先ファイルパス</param>
        ''' <param name="template">テンプレート</param>
        Private Sub OutputDefOutdoorFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Uses the same BOM-free UTF-8 handling, and the same header-then-settings-check
            ' sequence, as the other writers.
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = CType(New System.Text.UTF8Encoding(False), System.Text.UTF8Encoding)
            End If

            Using sw As New System.IO.StreamWriter(filePath, False, Me.Encoding)
                ''バージョン
                sw.Write(template.GetTemplateValue(FormatAreas.Version, "-1"))

                ''一行追加
                sw.Write(template.GetTemplateValue(FormatAreas.TopLine1, "-1"))

                If Me.Settings Is Nothing Then Return

                ' Unlike the indoor writer, conditions is always a list, empty when there is no
                ' comma. It is matched with List.Contains, so "multionly", "parentonly" and
                ' "whm_out_map" must appear as exact lower-case tokens.
                Dim conditions As New List(Of String)
                If template.SourceType.IndexOf(CType(",", Char)) > 0 Then
                    conditions.AddRange(template.SourceType.Split(CChar(",")))
                End If

                Dim outdoorList As New List(Of OutdoorSetting)
                ' The rows come from MakeOutputOutdoorList: cloned outdoor settings, extra rows
                ' for combined models, and rows derived from non-multi indoor units.
                outdoorList.AddRange(Me.MakeOutputOutdoorList(conditions))

                ' localSerialNo is shared by both passes, so "countup" keeps counting into the
                ' whm_out_map rows. For example, four countup rows in the first pass make the
                ' second pass start at 5.
                Dim localSerialNo As Integer = 0
                For Each outdoor As OutdoorSetting In outdoorList

                    If outdoor.FileWrite = Permissions.Granted Then

                        ' "multionly" removes custom and generic rows from the first pass.
                        If Not conditions Is Nothing AndAlso conditions.Contains("multionly") Then
                            If outdoor.IsCustom Then
                                Continue For
                            ElseIf outdoor.IsGeneric Then
                                Continue For
                            End If
                        End If
                        ' "parentonly" drops rows whose IsParent is False, including the child
                        ' rows made for combined models.
                        If Not conditions Is Nothing AndAlso conditions.Contains("parentonly") AndAlso outdoor.IsParent = False Then Continue For

                        Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                        Dim formatEntity As FormatEntity
                        For splitIndex As Integer = 0 To parameters.Length - 1
                            formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                            If formatEntity Is Nothing Then Continue For
                            Dim setParameter As String = formatEntity.Value
                            Dim manufactureParameters() As String = Nothing
                            If setParameter.IndexOf(",") > 0 Then
                                manufactureParameters = setParameter.Split(CChar(","))
                                setParameter = manufactureParameters(0)
                            End If
                            If String.IsNullOrEmpty(setParameter) Then
                                parameters(splitIndex) = String.Empty
                            ElseIf setParameter.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = setParameter.Substring(5)
                            ElseIf setParameter.StartsWith("powerinputno", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The outdoor power input goes through the same pulse-channel
                                ' lookup as the indoor power meter.
                                parameters(splitIndex) = GetPowerMeterNo(outdoor.PowerMeterChannel).ToString
                            ElseIf setParameter.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                                ' "heater1" to "heater3" read the matching capacity heater values,
                                ' and "heatercustom" prints 0. All of them print 0 while energy
                                ' monitoring is off.
                                setParameter = setParameter.Substring(6)
                                If Me.Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.None Then
                                    parameters(splitIndex) = 0.ToString
                                Else
                                    Dim outdoorCapacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
                                    Select Case setParameter
                                        Case "1"
                                            parameters(splitIndex) = outdoorCapacity.Heater1.ToString
                                        Case "2"
                                            parameters(splitIndex) = outdoorCapacity.Heater2.ToString
                                        Case "3"
                                            parameters(splitIndex) = outdoorCapacity.Heater3.ToString
                                        Case "custom"
                                            parameters(splitIndex) = 0.ToString
                                    End Select
                                End If
                            ElseIf setParameter.ToLowerInvariant = "modelno2" OrElse setParameter.ToLowerInvariant = "airno" Then  ''機器補助設定
                                ' Compares the whole key in lower case, so only exactly "modelno2"
                                ' or "airno" print 0 in this pass.
                                parameters(splitIndex) = 0.ToString

                            ElseIf setParameter.StartsWith("countup", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Each countup slot increments the counter, so two countup slots
                                ' in one row get two different numbers.
                                localSerialNo += 1
                                parameters(splitIndex) = localSerialNo.ToString
                            ElseIf setParameter.StartsWith("indoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = 0.ToString
                            ElseIf setParameter.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = 0.ToString
                            ElseIf setParameter.StartsWith("serverno", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The first pass always prints server number 1.
                                parameters(splitIndex) = 1.ToString
                            Else
                                parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, outdoor), Object).ToString
                            End If
                            If Not manufactureParameters Is Nothing AndAlso manufactureParameters.Length > 1 Then
                                Me.ManufactureParameter(manufactureParameters(1), parameters(splitIndex), formatEntity.SubValue)
                                If String.Equals(manufactureParameters(1).ToLowerInvariant(), "format") Then
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex), formatEntity.SubValue(0))
                                Else
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                                End If
                            Else
                                Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                            End If
                        Next

                        Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                        sw.Write(bodyParameters.Replace("\t", vbCrLf))
                    End If
                Next

                ''出力しない
                If conditions Is Nothing Then
                    sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))
                    Return
                End If
                ' The second pass runs only when the SourceType contains the "whm_out_map" token.
                ' Otherwise the footer is written and the method returns.
                If conditions.Contains("whm_out_map") = False Then
                    sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))
                    Return
                End If

                ' The second pass writes only rows whose IsMulti is False, using the same body
                ' template and the same FileWrite and parentonly filters.
                For Each outdoor As OutdoorSetting In outdoorList

                    If outdoor.FileWrite = Permissions.Granted Then

                        If outdoor.IsMulti Then Continue For
                        If Not conditions Is Nothing AndAlso conditions.Contains("parentonly") AndAlso outdoor.IsParent = False Then Continue For

                        Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                        Dim formatEntity As FormatEntity
                        For splitIndex As Integer = 0 To parameters.Length - 1
                            formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                            If formatEntity Is Nothing Then Continue For
                            Dim setParameter As String = formatEntity.Value
                            Dim manufactureParameters() As String = Nothing
                            If setParameter.IndexOf(",") > 0 Then
                                manufactureParameters = setParameter.Split(CChar(","))
                                setParameter = manufactureParameters(0)
                            End If
                            If String.IsNullOrEmpty(setParameter) Then
                                parameters(splitIndex) = String.Empty
                            ElseIf setParameter.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = setParameter.Substring(5)
                            ElseIf setParameter.ToLowerInvariant = "no" OrElse setParameter.ToLowerInvariant = "server" OrElse _
                                setParameter.ToLowerInvariant = "interfaceno" OrElse setParameter.ToLowerInvariant = "lineaddress" OrElse _
                                setParameter.ToLowerInvariant = "modelno" Then  ''モデルNo2は出力
                                ' In this pass the keys no, server, interfaceno, lineaddress and
                                ' modelno print 0, while modelno2 carries the real ModelNo.
                                parameters(splitIndex) = 0.ToString
                            ElseIf setParameter.ToLowerInvariant = "localserialno" Then
                                parameters(splitIndex) = 0.ToString
                            ElseIf setParameter.StartsWith("serverno", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = 0.ToString
                            ElseIf setParameter.StartsWith("powerinputno", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = GetPowerMeterNo(outdoor.PowerMeterChannel).ToString
                            ElseIf setParameter.StartsWith("modelno2", StringComparison.InvariantCultureIgnoreCase) Then
                                parameters(splitIndex) = outdoor.ModelNo.ToString
                            ElseIf setParameter.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
                                setParameter = setParameter.Substring(6)
                                If Me.Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.None Then
                                    parameters(splitIndex) = 0.ToString
                                Else
                                    Select Case setParameter
                                        Case "1"
                                            parameters(splitIndex) = 0.ToString
                                        Case "2"
                                            parameters(splitIndex) = 0.ToString
                                        Case "3"
                                            parameters(splitIndex) = 0.ToString
                                        Case "custom"
                                            ' Only custom rows get a calculated heater value, from
                                            ' GetCaseHeater with the suffix "custom". The numbered
                                            ' heaters print 0 in this pass.
                                            parameters(splitIndex) = 0.ToString
                                            If outdoor.IsCustom Then
                                                Dim calculator As New SFC.Calculater.CoefficientCalculater(Me.Settings, Me.EquipmentEntity)
                                                parameters(splitIndex) = calculator.GetCaseHeater(outdoor, setParameter).ToString
                                            End If

                                    End Select
                                End If

                            ElseIf setParameter.StartsWith("countup", StringComparison.InvariantCultureIgnoreCase) Then
                                localSerialNo += 1
                                parameters(splitIndex) = localSerialNo.ToString

                            ElseIf setParameter.StartsWith("indoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
                                ' The matching indoor unit is the one whose ModelID equals the
                                ' row's IndoorSerialNo, which MakeOutputOutdoorList copies from
                                ' the indoor unit. The first match wins.
                                Dim indoorrList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)
                                For Each indoor As IndoorSetting In indoorrList
                                    If indoor.ModelID = outdoor.IndoorSerialNo Then
                                        parameters(splitIndex) = indoor.LocalSerialNo.ToString
                                        Exit For
                                    End If
                                Next

                            ElseIf setParameter.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Uses the same type codes as the indoor writer, minus the multi
                                ' case, taken from the linked indoor unit.
                                Dim indoorrList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)
                                For Each indoor As IndoorSetting In indoorrList
                                    If indoor.ModelID = outdoor.IndoorSerialNo Then
                                        If indoor.IsCustom Then
                                            parameters(splitIndex) = "1"
                                        ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.ModelNone Then
                                            ''ﾄｰﾀﾙｴｱｺﾝ
                                            parameters(splitIndex) = "2"
                                        ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.EnergyMonitoring Then
                                            ''Generic2
                                            parameters(splitIndex) = "1"
                                        ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.EnergyMonitoring3 Then
                                            ''Generic3
                                            parameters(splitIndex) = "3"
                                        End If
                                        Exit For
                                    End If
                                Next
                            Else
                                parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, outdoor), Object).ToString
                            End If
                            If Not manufactureParameters Is Nothing AndAlso manufactureParameters.Length > 1 Then
                                Me.ManufactureParameter(manufactureParameters(1), parameters(splitIndex), formatEntity.SubValue)
                                If String.Equals(manufactureParameters(1).ToLowerInvariant(), "format") Then
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex), formatEntity.SubValue(0))
                                Else
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                                End If
                            Else
                                Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                            End If
                        Next

                        Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                        sw.Write(bodyParameters.Replace("\t", vbCrLf))
                    End If
                Next

                ''フッター
                sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))

            End Using

        End Sub

        ''' <summary>
        ''' INTERFACE.DEFを出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputDefInterfaceFile(ByVal filePath As String, ByVal template As TemplateEntity)

            ' All lines collect in this builder and are written only at the end. The interface
            ' writer writes no footer.
            Dim allAppended As New System.Text.StringBuilder  ''全体の出力結果

            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = CType(New System.Text.UTF8Encoding(False), System.Text.UTF8Encoding)
            End If

            Using sw As New System.IO.StreamWriter(filePath, False, Me.Encoding)

                ''バージョン
                sw.Write(template.GetTemplateValue(FormatAreas.Version, "-1"))

                ''一行追加
                sw.Write(template.GetTemplateValue(FormatAreas.TopLine1, "-1"))

                If Me.Settings Is Nothing Then Return

                ' The mode comes from conditions(1): a "tsc…" token lists IO channels of one
                ' function, and a "demand…" token builds a demand table. Without a comma in
                ' SourceType, only the header is written.
                Dim conditions As List(Of String) = Nothing
                If template.SourceType.IndexOf(CType(",", Char)) > 0 Then
                    conditions = New List(Of String)(template.SourceType.Split(CChar(",")))
                End If

                ''TS用IO出力
                If conditions IsNot Nothing AndAlso conditions(1).StartsWith("tsc", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim localServerNo As Integer = 0
                    ''' =======================================================================================
                    Dim targetIOFunction As IOFunctions
                    ' The token is compared whole in lower case, so "TSCFire" selects Fire.
                    Select Case conditions(1).ToLowerInvariant()
                        Case "tsclock"
                            targetIOFunction = IOFunctions.Door
                        Case "tscfire"
                            targetIOFunction = IOFunctions.Fire
                        Case "tscfailt"
                            targetIOFunction = IOFunctions.FilterTerm
                        Case "tscpower"
                            targetIOFunction = IOFunctions.PulseMeter
                        Case "tscdemand"
                            targetIOFunction = IOFunctions.DemandNo
                    End Select
                    Select Case targetIOFunction
                        ' Non-pulse functions gather channels from three sources in a fixed order:
                        ' controller built-in IO, then digital IO boards, then IO kits. The first
                        ' field of each line is the channel serial number.
                        Case IOFunctions.Fire, IOFunctions.Door, IOFunctions.FilterTerm, IOFunctions.DemandNo
                            ''制御にコントローラー本体のIFを追加
                            For relaysApplyNo As Integer = 0 To Me.Settings.ControllerBuildInSetting.IOInterface.Length - 1
                                Dim relay As RelayInterface = Me.Settings.ControllerBuildInSetting.IOInterface(relaysApplyNo)
                                For channelNo As Integer = 0 To relay.Channels.Length - 1
                                    If relay.Channels(channelNo).IOFunction = targetIOFunction Then

                                        Dim interfaceLine As String = Me.GetControllerIOChannelLine(relay, channelNo, targetIOFunction)
                                        If interfaceLine <> String.Empty Then allAppended.AppendLine(interfaceLine)

                                    End If
                                Next
                            Next
                            '''I/O Board（インテリジェントタッチマネージャーも含む）
                            For relaysApplyNo As Integer = 0 To Me.Settings.ControllerSetting.DigitalIOCount - 1
                                Dim relay As RelayInterface = Me.Settings.ControllerSetting.DigitalIOInterface(relaysApplyNo)
                                For channelNo As Integer = 0 To relay.Channels.Length - 1
                                    ' Digital IO lines always pass server 0, and the board's index
                                    ' as the interface number.
                                    Dim interfaceLine As String = Me.GetIDioChannelLine(relay, channelNo, targetIOFunction, 0, relaysApplyNo)
                                    If interfaceLine <> String.Empty Then
                                        allAppended.AppendLine(interfaceLine)
                                    End If
                                Next
                            Next
                            ''GateWayのリレー
                            For gatewayNo As Integer = 0 To Me.Settings.SystemSetting.IOKitCount - 1
                                Dim relay As IOKitInterface = Me.Settings.IOKitSettings(gatewayNo)
                                For channelNo As Integer = 0 To relay.Channels.Length - 1
                                    ' The IO-kit index is passed as the server number, so it
                                    ' becomes the second field of each kit line.
                                    Dim interfaceLine As String = Me.GetIOKitChannelLine(relay, channelNo, targetIOFunction, gatewayNo)
                                    If interfaceLine <> String.Empty Then
                                        allAppended.AppendLine(interfaceLine)
                                    End If
                                Next
                            Next
                        ' The number of pulse interfaces comes from ControllerSetting.PulseCount,
                        ' but in Japan the interfaces themselves are read from the built-in
                        ' settings.
                        Case IOFunctions.PulseMeter
                            '''コントローラーパルス
                            For inputApplyNo As Integer = 0 To Me.Settings.ControllerSetting.PulseCount - 1
                                Dim relay As RelayInterface
                                If Me.Settings.CountryType = CountryTypes.JAPAN Then
                                    relay = Me.Settings.ControllerBuildInSetting.PulseInterface(inputApplyNo)
                                Else
                                    relay = Me.Settings.ControllerSetting.PulseInterface(inputApplyNo)
                                End If
                                ''ﾁｬﾝﾈﾙを試算
                                For channelNo As Integer = 0 To relay.Channels.Length - 1

                                    Dim logicalInterface As String = System.String.Empty
                                    ' If the template has a Line entry keyed "0", each line is
                                    ' built from the template body by
                                    ' GetPulseControllerFormattedLine. Otherwise the fixed
                                    ' "serial,interface,channel[,constant]" form is used.
                                    If Not template.GetTemplate(FormatAreas.Line, "0") Is Nothing Then
                                        logicalInterface = Me.GetPulseControllerFormattedLine(relay, channelNo, targetIOFunction, template)
                                    Else
                                        logicalInterface = Me.GetPulseControllerIOChannelLine(relay, channelNo, targetIOFunction, inputApplyNo)
                                    End If

                                    If logicalInterface <> String.Empty Then allAppended.AppendLine(logicalInterface)

                                Next
                            Next
                    End Select
                    ''TS用IO出力END
                    ''' =======================================================================================
                ElseIf conditions IsNot Nothing AndAlso conditions(1).StartsWith("demand", StringComparison.InvariantCultureIgnoreCase) Then
                    ' demandModes holds one entry per distinct demand and control mode, each with
                    ' the units it applies to. targetUnitNos holds every unit written.
                    Dim demandModes As New List(Of SFC.Entity.DemandModeEntity)
                    Dim targetUnitNos As New List(Of Integer)

                    ''室内機の登録タイプ
                    If conditions(1).EndsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then

                        ' The indoor list is sorted before use. A token ending in "outdoor" runs
                        ' the outdoor block below instead; both blocks add to the same two lists.
                        Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList
                        indoorList.Sort()
                        For Each indoor As IndoorSetting In indoorList

                            If indoor.FileWrite = Permissions.Granted Then
                                ''parentonlyなら子のデマンドは出力しない
                                Dim childIndoorControl As Boolean = True
                                If Not conditions Is Nothing AndAlso conditions.Contains("parentonly") AndAlso indoor.IsParent = False Then childIndoorControl = False
                                If childIndoorControl = False Then Continue For

                                ' Each written unit is recorded once. The list is used later to
                                ' detect a mode that covers every unit.
                                If Not targetUnitNos.Contains(indoor.LocalSerialNo) Then targetUnitNos.Add(indoor.LocalSerialNo)
                                For Each demand As DemandAlarmEntity In indoor.DemandAlarmSetting

                                    ' GetDemandMode returns Nothing when the alarm has no demand
                                    ' control or its channel is not registered, and such alarms
                                    ' are skipped.
                                    Dim demandMode As SFC.Entity.DemandModeEntity = Me.GetDemandMode(demand, indoor.LocalSerialNo)
                                    If demandMode Is Nothing Then Continue For
                                    ' demandModes is re-sorted after every insert, so BinarySearch
                                    ' can find an existing mode using the entity's own comparison.
                                    ' A hit adds this unit to that mode; a miss, shown by a
                                    ' negative index, adds a copy and re-sorts.
                                    Dim includeIndex As Integer = demandModes.BinarySearch(demandMode)
                                    If includeIndex > -1 Then
                                        demandModes(includeIndex).TargetUnit.Add(indoor.LocalSerialNo)
                                    Else
                                        demandModes.Add(demandMode.Clone)
                                        demandModes.Sort()
                                    End If

                                Next

                            End If
                        Next

                    End If

                    ''室外機の登録タイプ
                    If conditions(1).EndsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then

                        ' Outdoor units are taken directly from OutdoorSettings, without sorting
                        ' and without the parentonly filter.
                        For Each outdoor As OutdoorSetting In Me.Settings.OutdoorSettings
                            If outdoor.FileWrite = Permissions.Granted Then
                                If Not targetUnitNos.Contains(outdoor.LocalSerialNo) Then targetUnitNos.Add(outdoor.LocalSerialNo)

                                For Each demand As DemandAlarmEntity In outdoor.DemandAlarmSetting

                                    Dim demandMode As SFC.Entity.DemandModeEntity = Me.GetDemandMode(demand, outdoor.LocalSerialNo)
                                    If demandMode Is Nothing Then Continue For
                                    Dim includeIndex As Integer = demandModes.BinarySearch(demandMode)
                                    If includeIndex > -1 Then
                                        demandModes(includeIndex).TargetUnit.Add(outdoor.LocalSerialNo)
                                    Else
                                        demandModes.Add(demandMode.Clone)
                                        demandModes.Sort()
                                    End If

                                Next
                            End If

                        Next
                    End If

                    ''全てなら
                    targetUnitNos.Sort()
                    ' A mode covers all units when its sorted unit list has the same count as the
                    ' sorted targetUnitNos and matches it element by element.
                    For Each demandMode As SFC.Entity.DemandModeEntity In demandModes
                        Dim isAll As Boolean = False
                        If demandMode.TargetUnit.Count = targetUnitNos.Count Then
                            demandMode.TargetUnit.Sort()
                            isAll = True
                            For unitIndex As Integer = 0 To demandMode.TargetUnit.Count - 1
                                If demandMode.TargetUnit(unitIndex) <> targetUnitNos(unitIndex) Then
                                    isAll = False
                                    Exit For
                                End If
                            Next
                        End If
                        If isAll Then
                            ' For example, with written units 1, 2, 3, a mode for demand 5 and
                            ' control 2 whose units are 3, 1, 2 gives "5,2,ALL". The same mode
                            ' with units 1 and 3 gives "5,2,1,3".
                            allAppended.AppendLine(String.Format("{0},{1},ALL", demandMode.DemandNo, demandMode.ControlMode))
                        Else
                            ''該当ユニットがリストにあれば,個別表示
                            Dim targetLine As String = String.Empty
                            For Each targetNo As Integer In demandMode.TargetUnit
                                targetLine = targetLine & String.Format(",{0}", targetNo)
                            Next
                            allAppended.AppendLine(String.Format("{0},{1}{2}", demandMode.DemandNo, demandMode.ControlMode, targetLine))
                        End If
                    Next

                End If
                ' If nothing was collected, the file holds only the version and top line.
                If allAppended.Length <> 0 Then
                    sw.Write(allAppended.ToString)
                End If

            End Using

        End Sub

        ''' <summary>
        ''' OWNER.DEFを出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputDefOwnerFile(ByVal filePath As String, ByVal template As TemplateEntity)

            ' Uses the same BOM-free UTF-8 handling and header sequence as the other writers.
            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = CType(New System.Text.UTF8Encoding(False), System.Text.UTF8Encoding)
            End If

            Using sw As New System.IO.StreamWriter(filePath, False, Me.Encoding)

                ''バージョン
                sw.Write(template.GetTemplateValue(FormatAreas.Version, "-1"))

                ''一行追加
                sw.Write(template.GetTemplateValue(FormatAreas.TopLine1, "-1"))

                If Me.Settings Is Nothing Then Return

                ' A SourceType of the form "owner,indoor[,parentonly]" switches to one row per
                ' indoor unit. Any other form writes one row per demand entry.
                Dim conditions() As String = Nothing
                If template.SourceType.IndexOf(CType(",", Char)) > 0 Then
                    conditions = template.SourceType.Split(CChar(","))
                End If

                ''室内機の登録タイプ
                If Not conditions Is Nothing AndAlso conditions(1).StartsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then

                    ' Indoor units are sorted first, so rows appear in the list's sort order.
                    Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList
                    indoorList.Sort()
                    For Each indoor As IndoorSetting In indoorList
                        ' Here the parentonly token is read from conditions(2), by prefix and
                        ' case-insensitively. Units with DemandNo 0 are skipped as well.
                        If indoor.FileWrite = Permissions.Granted Then
                            ''parentonlyなら子の出力しない
                            If conditions.Length >= 3 AndAlso conditions(2).StartsWith("parentonly", StringComparison.InvariantCultureIgnoreCase) AndAlso indoor.IsParent = False Then Continue For
                            If indoor.DemandNo = 0 Then Continue For ''室内機が単独デマンドを持たないなら出力対象ではない

                            Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                            Dim formatEntity As FormatEntity
                            For splitIndex As Integer = 0 To parameters.Length - 1
                                formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                                If formatEntity Is Nothing Then Continue For
                                Dim setParameter As String = formatEntity.Value
                                Dim manufactureParameters() As String = Nothing
                                If setParameter.IndexOf(",") > 0 Then
                                    manufactureParameters = setParameter.Split(CChar(","))
                                    setParameter = manufactureParameters(0)
                                End If

                                If String.IsNullOrEmpty(setParameter) Then
                                    parameters(splitIndex) = String.Empty
                                ElseIf setParameter.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                                    parameters(splitIndex) = setParameter.Substring(5)
                                ElseIf setParameter.StartsWith("unitserialno", StringComparison.InvariantCultureIgnoreCase) Then
                                    ' "unitserialno" writes the unit's ModelID.
                                    parameters(splitIndex) = indoor.ModelID.ToString
                                Else
                                    parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, indoor), Object).ToString
                                End If

                                If Not manufactureParameters Is Nothing AndAlso manufactureParameters.Length > 1 Then
                                    Me.ManufactureParameter(manufactureParameters(1), parameters(splitIndex), formatEntity.SubValue)
                                    If String.Equals(manufactureParameters(1).ToLowerInvariant(), "format") Then
                                        Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex), formatEntity.SubValue(0))
                                    Else
                                        Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                                    End If
                                Else
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                                End If

                            Next
                            Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                            sw.Write(bodyParameters.Replace("\t", vbCrLf))
                        End If
                    Next
                Else
                    ''デマンド
                    For Each demand As DemandEntity In Me.Settings.DemandCollection.Demands

                        ' In demand rows, every Line value is read as a DemandEntity property by
                        ' reflection. This branch has no handling for const or empty keys.
                        Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                        Dim formatEntity As FormatEntity
                        For splitIndex As Integer = 0 To parameters.Length - 1
                            formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                            If formatEntity Is Nothing Then Continue For
                            Dim setParameter As String = formatEntity.Value
                            Dim manufactureParameters() As String = Nothing
                            If setParameter.IndexOf(",") > 0 Then
                                manufactureParameters = setParameter.Split(CChar(","))
                                setParameter = manufactureParameters(0)
                            End If

                            parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, demand), Object).ToString
                            If Not manufactureParameters Is Nothing AndAlso manufactureParameters.Length > 1 Then
                                Me.ManufactureParameter(manufactureParameters(1), parameters(splitIndex), formatEntity.SubValue)
                                If String.Equals(manufactureParameters(1).ToLowerInvariant(), "format") Then
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex), formatEntity.SubValue(0))
                                Else
                                    Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                                End If
                            Else
                                Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                            End If

                        Next

                        Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                        sw.Write(bodyParameters.Replace("\t", vbCrLf))

                    Next

                End If

                ''フッター
                sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))

            End Using

        End Sub

        ''' <summary>
        ''' DEFNO.DEFを出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputDefNoFile(ByVal filePath As String, ByVal template As TemplateEntity)

            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = CType(New System.Text.UTF8Encoding(False), System.Text.UTF8Encoding)
            End If

            ' A fresh DefNoEntity supplies the values, and only its Information is set here. The
            ' current date is formatted as "yyyy/MM/dd" under invariant culture, so the separators
            ' are always slashes.
            Dim defNo As New SFC.Entity.DefNoEntity
            ''' 情報にはシステムのテンプレートアップデート日を設定
            defNo.Information = Date.Now.ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture)
            Using sw As New System.IO.StreamWriter(filePath, False, Me.Encoding)
                ''バージョン
                sw.Write(template.GetTemplateValue(FormatAreas.Version, "-1"))

                ''一行追加
                sw.Write(template.GetTemplateValue(FormatAreas.TopLine1, "-1"))

                If Me.Settings Is Nothing Then Return
                Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                Dim formatEntity As FormatEntity
                For splitIndex As Integer = 0 To parameters.Length - 1
                    formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                    If formatEntity Is Nothing Then Continue For
                    Dim setParameter As String = formatEntity.Value
                    Dim manufactureParameters() As String = Nothing
                    If setParameter.IndexOf(",") > 0 Then
                        manufactureParameters = setParameter.Split(CChar(","))
                        setParameter = manufactureParameters(0)
                    End If

                    If String.IsNullOrEmpty(setParameter) Then
                        parameters(splitIndex) = String.Empty
                    ElseIf setParameter.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
                        parameters(splitIndex) = setParameter.Substring(5)
                    ElseIf setParameter.StartsWith("no", StringComparison.InvariantCultureIgnoreCase) Then
                        ' Any key starting with "no" or "information" is used as a property name
                        ' on that entity and read by reflection.
                        parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, defNo), Object).ToString
                    ElseIf setParameter.StartsWith("information", StringComparison.InvariantCultureIgnoreCase) Then
                        parameters(splitIndex) = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(setParameter, defNo), Object).ToString

                    End If
                    If Not manufactureParameters Is Nothing AndAlso manufactureParameters.Length > 1 Then
                        Me.ManufactureParameter(manufactureParameters(1), parameters(splitIndex), formatEntity.SubValue)
                        If String.Equals(manufactureParameters(1).ToLowerInvariant(), "format") Then
                            Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex), formatEntity.SubValue(0))
                        Else
                            Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                        End If
                    Else
                        Me.GlobalizeParameter(formatEntity.Type, parameters(splitIndex))
                    End If
                Next
                Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                sw.Write(bodyParameters.Replace("\t", vbCrLf))
                ''フッター
                sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))
            End Using

        End Sub

        ''' <summary>
        ''' 機器設定を出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputTxtApparatusFile(ByVal filePath As String, ByVal template As TemplateEntity, ByVal serverNo As Integer)

            ''i-TM対応でインターフェースフォーマットに変更
            Dim lineCount As Integer = 1
            ' The apparatus text holds four blocks: interface1 is an identifier line, interface2
            ' and interface3 are counts, and interface4 has one row per unit. All four are joined
            ' into a single slot.
            Dim interface1 As String = String.Empty
            Dim interface2 As String = String.Empty
            Dim interface3 As String = String.Empty
            Dim interface4 As String = String.Empty

            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = CType(New System.Text.UTF8Encoding(False), System.Text.UTF8Encoding)
            End If

            ''子ノード登録で重複室内機を排除
            Dim server As ServerSetting = If(Me.Settings.SystemType = SystemTypes.IntelligentTouchManager, Me.Settings.IntelligentServerSettings(serverNo), Me.Settings.ControllerSetting)

            ' The server is chosen before the stream opens: IntelligentServerSettings(serverNo) on
            ' an intelligent touch manager, the controller otherwise. Every list and count below
            ' is filtered by server.No.
            Using sw As New System.IO.StreamWriter(filePath, False, Me.Encoding)

                ''バージョン
                sw.Write(template.GetTemplateValue(FormatAreas.Version, "-1"))

                ''一行追加
                sw.Write(template.GetTemplateValue(FormatAreas.TopLine1, "-1"))

                If Me.Settings Is Nothing Then Return

                Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                Dim formatEntity As FormatEntity
                ' The whole block is rebuilt for every slot that has a Line entry, so each such
                ' placeholder receives the same text. The Line value itself is not used.
                For splitIndex As Integer = 0 To parameters.Length - 1
                    formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                    If formatEntity Is Nothing Then Continue For
                    Dim setParameter As String = formatEntity.Value
                    Dim manufactureParameters() As String = Nothing
                    If setParameter.IndexOf(",") > 0 Then
                        manufactureParameters = setParameter.Split(CChar(","))
                        setParameter = manufactureParameters(0)
                    End If

                    Dim today As DateTime = DateTime.Now
                    ' interface1 starts with "0x", then the last two digits of the year, the month
                    ' and the day, each as two hex digits (month 12 is "0C"), then lineCount,
                    ' which stays 1.
                    interface1 = $"0x{today.Year Mod 100:X2}{today.Month:X2}{today.Day:X2}"
                    interface1 = $"{interface1}{lineCount:X2}"

                    ' The octets come from the server picked above. Convert.ToInt32 throws on a
                    ' part that is not a number.
                    Dim ipAddress As String = server.IPAddress
                    For Each addressElement As String In ipAddress.Split(CChar("."))
                        ' Each address octet adds two hex digits, so 10 becomes "0A".
                        interface1 = $"{interface1}{Convert.ToInt32(addressElement):X2}"
                    Next


                    ' Counted units are written indoor units except EnergyMonitoring3, written
                    ' multi outdoor units, and one per digital IO board and per pulse interface.
                    interface4 = String.Empty
                    Dim unitCount As Integer = 0
                    For Each item As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorListToServer(server.No)
                        If item.FileWrite <> Permissions.Denied AndAlso item.ModelType <> ModelTypes.EnergyMonitoring3 Then unitCount += 1
                    Next
                    For Each item As OutdoorSetting In Me.Settings.OutdoorSettings.GetOutdoorListToServer(server.No, Me.EquipmentEntity, Me.Settings.ZoneSetting)
                        If item.FileWrite <> Permissions.Denied AndAlso item.IsMulti Then unitCount += 1
                    Next

                    ' Each digital IO board and each pulse interface counts as one unit, matching
                    ' the fixed rows appended at the end of interface4.
                    unitCount += server.DigitalIOCount
                    unitCount += server.PulseCount

                    interface3 = $"0x{unitCount:X4}"
                    ' For example, 3 indoor, 1 outdoor, 1 digital IO and 1 pulse give 6 units:
                    ' interface3 is "0x0006" and interface2 is "0x003A" (6 × 9 + 4 = 58).
                    unitCount = (unitCount * 9) + 4
                    interface2 = $"0x{unitCount:X4}"

                    ' Row serial numbers start just after hexadecimal 2000. The first written
                    ' indoor unit gets 0x2001, and numbering continues through the outdoor,
                    ' digital IO and pulse rows.
                    Dim indoorSerialCount As Integer = Integer.Parse("2000", System.Globalization.NumberStyles.HexNumber)
                    Dim readedUnitCount As Integer = 0
                    Dim parentIndoorNos As New Dictionary(Of Integer, String)
                    Dim isParent As Boolean

                    Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(server.No)
                    indoorList.Sort()

                    ' The first pass predicts serial numbers. It uses the same filter and the same
                    ' sorted order as the second pass, so the readedUnitCount recorded for a
                    ' parent equals the indoorSerialCount that parent receives below.
                    readedUnitCount = indoorSerialCount
                    parentIndoorNos.Clear()

                    For Each indoor As IndoorSetting In indoorList
                        If indoor.FileWrite <> Permissions.Denied AndAlso indoor.ModelType <> ModelTypes.EnergyMonitoring3 Then
                            readedUnitCount += 1
                            ' Keyed by the parent's ModelID, which a child's ParentID names. The
                            ' lookup at the child throws if its parent was filtered out.
                            If indoor.ParentID = 0 Then parentIndoorNos.Add(indoor.ModelID, $"0x{readedUnitCount:X4}")
                        End If
                    Next

                    For Each indoor As IndoorSetting In indoorList
                        If (indoor.FileWrite <> Permissions.Denied AndAlso indoor.ModelType <> ModelTypes.EnergyMonitoring3) Then
                            isParent = True
                            ' Top-level units start their row with 0x0000. Children start with
                            ' their parent's serial; for example, a child of unit 0x2001 that is
                            ' itself the third unit begins "0x2001,0x2003".
                            If indoor.ParentID = 0 Then
                                interface4 = $"{interface4}0x0000"
                                isParent = False
                            End If

                            indoorSerialCount += 1
                            If isParent Then
                                interface4 = $"{interface4}{parentIndoorNos(indoor.ParentID)}"
                                interface4 = $"{interface4},0x{indoorSerialCount:X4}"
                            Else
                                interface4 = $"{interface4},0x{indoorSerialCount:X4}"
                            End If

                            interface4 = $"{interface4},0x{indoor.InterfaceNo:X2}"
                            interface4 = $"{interface4},0x{indoor.LineAddress:X2}"

                            ' The capacity's management number selects the parameter table whose
                            ' X1 and X2 bytes are written.
                            Dim capacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)
                            Dim parameterTable As ParameterTable = Me.EquipmentEntity.GetParameterTable(capacity.ManagementNo)

                            interface4 = $"{interface4},0x{parameterTable.X1:X2}"
                            interface4 = $"{interface4},0x{parameterTable.X2:X2}"

                            ' Row layout: parent serial, own serial, interface number, line
                            ' address, X1, X2 and model number, all in hex, with the row ending in
                            ' CRLF.
                            interface4 = $"{interface4},0x{indoor.ModelNo:X2}{vbCrLf}"
                        End If
                    Next

                    Dim outdoorList As List(Of OutdoorSetting) = Me.Settings.OutdoorSettings.GetOutdoorListToServer(server.No, Me.EquipmentEntity, Me.Settings.ZoneSetting)
                    outdoorList.Sort()

                    ' Outdoor rows repeat the two-pass scheme, counting on from the last indoor
                    ' serial. Only multi units are included, and parents are keyed by No.
                    readedUnitCount = indoorSerialCount
                    parentIndoorNos.Clear()

                    For Each outdoor As OutdoorSetting In outdoorList
                        If outdoor.FileWrite <> Permissions.Denied Then
                            If outdoor.IsMulti = False Then Continue For
                            readedUnitCount += 1
                            If outdoor.ParentID = 0 Then parentIndoorNos.Add(outdoor.No, $"0x{readedUnitCount:X4}")
                        End If
                    Next


                    For Each outdoor As OutdoorSetting In outdoorList
                        If (outdoor.FileWrite <> Permissions.Denied) Then
                            If outdoor.IsMulti = False Then Continue For
                            isParent = True
                            If outdoor.ParentID = 0 Then
                                interface4 = $"{interface4}0x0000"
                                isParent = False
                            End If

                            indoorSerialCount += 1
                            If isParent Then
                                interface4 = $"{interface4}{parentIndoorNos(outdoor.ParentID)}"
                                interface4 = $"{interface4},0x{indoorSerialCount:X4}"
                            Else
                                interface4 = $"{interface4},0x{indoorSerialCount:X4}"
                            End If

                            interface4 = $"{interface4},0x{outdoor.InterfaceNo:X2}"
                            interface4 = $"{interface4},0x{outdoor.LineAddress:X2}"
                            Dim capacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
                            Dim parameterTable As ParameterTable = Me.EquipmentEntity.GetParameterTable(capacity.ManagementNo)

                            interface4 = $"{interface4},0x{parameterTable.X1:X2}"
                            interface4 = $"{interface4},0x{parameterTable.X2:X2}"

                            interface4 = $"{interface4},0x{outdoor.ModelNo:X2}{vbCrLf}"
                        End If
                    Next

                    ''デジタルIOをユニットとして
                    If server.DigitalIOCount > 0 Then
                        ' Each digital IO board adds a fixed-format row: parent 0x0000, its own
                        ' serial, hex 40 plus the board's interface number (interface 2 gives
                        ' 0x42), then constant bytes.
                        For digitalIOIndex As Integer = 0 To server.DigitalIOCount - 1
                            interface4 = $"{interface4}0x0000"
                            indoorSerialCount += 1
                            ' X2 is only a minimum width, so serials above 0xFF still print all of
                            ' their digits.
                            interface4 = $"{interface4},0x{indoorSerialCount:X2}"
                            interface4 = $"{interface4},0x{Integer.Parse("40", System.Globalization.NumberStyles.HexNumber) + server.DigitalIOInterface(digitalIOIndex).InterfaceNo:X2}"
                            interface4 = $"{interface4},0x01"
                            interface4 = $"{interface4},0x0F"
                            interface4 = $"{interface4},0x70"

                            interface4 = $"{interface4},0x01{vbCrLf}"
                        Next
                    End If

                    ''パルスをユニットとして
                    If server.PulseCount > 0 Then
                        For pulseIndex As Integer = 0 To server.PulseCount - 1
                            interface4 = $"{interface4}0x0000"
                            indoorSerialCount += 1
                            interface4 = $"{interface4},0x{indoorSerialCount:X2}"

                            ' Pulse rows use hex 80 plus the interface number, so interface 1
                            ' gives 0x81. The row count comes from server.PulseCount, while the
                            ' interface data comes from the built-in settings in Japan and from
                            ' ControllerSetting elsewhere.
                            If Me.Settings.CountryType = CountryTypes.JAPAN Then
                                interface4 = $"{interface4},0x{Integer.Parse("80", System.Globalization.NumberStyles.HexNumber) + Me.Settings.ControllerBuildInSetting.PulseInterface(pulseIndex).InterfaceNo:X2}"
                            Else
                                interface4 = $"{interface4},0x{Integer.Parse("80", System.Globalization.NumberStyles.HexNumber) + Me.Settings.ControllerSetting.PulseInterface(pulseIndex).InterfaceNo:X2}"
                            End If

                            interface4 = $"{interface4},0x01"
                            interface4 = $"{interface4},0x0F"
                            interface4 = $"{interface4},0x71"

                            interface4 = $"{interface4},0x01{vbCrLf}"
                        Next
                    End If


                    ' The four blocks are joined with CRLF and placed in the current slot.
                    parameters(splitIndex) = $"{interface1}{vbCrLf}{interface2}{vbCrLf}{interface3}{vbCrLf}{interface4}"
                Next

                Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                sw.Write(bodyParameters.Replace("\t", vbCrLf))
                ''フッター
                sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 機器設定を出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputTxtEpcPackage(ByVal filePath As String, ByVal template As TemplateEntity, ByVal serverNo As Integer)

            ''i-TM対応でインターフェースフォーマットに変更
            Dim lineCount As Integer = 1
            ' Writes the same identifier line as the apparatus file, but interface4 lists one row
            ' per distinct parameter table instead of one per unit.
            Dim interface1 As String = String.Empty
            Dim interface2 As String = String.Empty
            Dim interface3 As String = String.Empty
            Dim interface4 As String = String.Empty

            Me.Encoding = template.Encoding
            If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
                Me.Encoding = CType(New System.Text.UTF8Encoding(False), System.Text.UTF8Encoding)
            End If

            ''子ノード登録で重複室内機を排除
            Dim server As ServerSetting = If(Me.Settings.SystemType = SystemTypes.IntelligentTouchManager, Me.Settings.IntelligentServerSettings(serverNo), Me.Settings.ControllerSetting)

            Using sw As New System.IO.StreamWriter(filePath, False, Me.Encoding)

                ''バージョン
                sw.Write(template.GetTemplateValue(FormatAreas.Version, "-1"))

                ''一行追加
                sw.Write(template.GetTemplateValue(FormatAreas.TopLine1, "-1"))

                If Me.Settings Is Nothing Then Return

                Dim parameters() As String = template.GetTemplateValue(FormatAreas.Body, "-1").Split(CChar("{"))
                Dim formatEntity As FormatEntity
                For splitIndex As Integer = 0 To parameters.Length - 1
                    formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString)
                    If formatEntity Is Nothing Then Continue For
                    Dim setParameter As String = formatEntity.Value
                    Dim manufactureParameters() As String = Nothing
                    If setParameter.IndexOf(",") > 0 Then
                        manufactureParameters = setParameter.Split(CChar(","))
                        setParameter = manufactureParameters(0)
                    End If


                    Dim today As DateTime = DateTime.Now
                    interface1 = $"0x{today.Year Mod 100:X2}{today.Month:X2}{today.Day:X2}"
                    interface1 = $"{interface1}{lineCount:X2}"

                    Dim ipAddress As String = server.IPAddress
                    For Each addressElement As String In ipAddress.Split(CChar("."))
                        interface1 = $"{interface1}{Convert.ToInt32(addressElement):X2}"
                    Next

                    interface4 = String.Empty
                    Dim unitCount As Integer = 0
                    ' The list deduplicates indoor tables, so two units that share a management
                    ' number produce a single row.
                    Dim capacityManagementNos As New System.Collections.Generic.List(Of Integer)
                    Dim managementNumber As Integer

                    Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(server.No)
                    indoorList.Sort()

                    For Each indoor As IndoorSetting In indoorList
                        If indoor.FileWrite <> Permissions.Denied AndAlso indoor.ModelType <> ModelTypes.EnergyMonitoring3 Then
                            Dim capacity As IndoorCapacity = Me.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)

                            managementNumber = 0
                            ' WhmTouchScreen always uses the capacity's management number. Other
                            ' server types use 0xFFFF (65535) for generic units outside Japan.
                            Select Case Me.Settings.ServerType

                                Case ServerTypes.WhmTouchScreen
                                    managementNumber = capacity.ManagementNo

                                Case Else
                                    If Me.Settings.CountryType <> CountryTypes.JAPAN AndAlso indoor.IsGeneric Then
                                        ''id(2byte) + val(2byte)
                                        managementNumber = Integer.Parse("FFFF", System.Globalization.NumberStyles.HexNumber)
                                    Else
                                        managementNumber = capacity.ManagementNo
                                    End If

                            End Select

                            If Not capacityManagementNos.Contains(managementNumber) Then
                                capacityManagementNos.Add(managementNumber)

                                Dim parameterTable As ParameterTable = Me.EquipmentEntity.GetParameterTable(managementNumber)
                                ' Row layout: X1, X2, the EPC count, then each EPC, all
                                ' tab-separated in hex, ending with CRLF. An Epc table of 2
                                ' entries therefore gives five fields.
                                interface4 = $"{interface4}0x{parameterTable.X1:X2}"
                                interface4 = $"{interface4}{vbTab}0x{parameterTable.X2:X2}"
                                ''機室内x1
                                interface4 = $"{interface4}{vbTab}0x{parameterTable.Epc.Length:X2}"
                                For i As Integer = 1 To parameterTable.Epc.Length
                                    interface4 = $"{interface4}{vbTab}0x{parameterTable.Epc(i - 1):X2}"
                                Next
                                interface4 = $"{interface4}{vbCrLf}"

                                ' Each row with EPCs adds its EPC count plus 3 to unitCount. A
                                ' table with an empty Epc adds nothing, though its row is still
                                ' written.
                                unitCount = unitCount + If(parameterTable.Epc.Length = 0, 0, parameterTable.Epc.Length + 3)
                            End If
                        End If
                    Next

                    ' Outdoor tables are deduplicated separately, so a management number used by
                    ' both an indoor and an outdoor unit appears twice.
                    Dim outdoorManagementNos As New System.Collections.Generic.List(Of Integer)

                    Dim manageNo As Integer
                    Dim outdoorList As List(Of OutdoorSetting) = Me.Settings.OutdoorSettings.GetOutdoorListToServer(server.No, Me.EquipmentEntity, Me.Settings.ZoneSetting)
                    outdoorList.Sort()

                    For Each outdoor As OutdoorSetting In outdoorList
                        If (outdoor.FileWrite <> Permissions.Denied) Then
                            If outdoor.IsMulti = False Then Continue For
                            Dim capacity As OutdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
                            manageNo = capacity.ManagementNo
                            If Not outdoorManagementNos.Contains(manageNo) Then
                                outdoorManagementNos.Add(manageNo)
                                Dim parameterTable As ParameterTable = Me.EquipmentEntity.GetParameterTable(manageNo)
                                interface4 = $"{interface4}0x{parameterTable.X1:X2}"
                                interface4 = $"{interface4}{vbTab}0x{parameterTable.X2:X2}"
                                ''機室内x1
                                interface4 = $"{interface4}{vbTab}0x{parameterTable.Epc.Length:X2}"
                                For i As Integer = 1 To parameterTable.Epc.Length
                                    interface4 = $"{interface4}{vbTab}0x{parameterTable.Epc(i - 1):X2}"
                                Next
                                interface4 = $"{interface4}{vbCrLf}"
                                unitCount = unitCount + If(parameterTable.Epc.Length = 0, 0, parameterTable.Epc.Length + 3)
                            End If
                        End If
                    Next

                    ' For example, tables with 4 and 2 EPCs give unitCount 7 + 5 = 12, so
                    ' interface2 is "0x000F" and interface3 is "0x02".
                    interface3 = $"0x{capacityManagementNos.Count + outdoorManagementNos.Count:X2}"
                    interface2 = $"0x{unitCount + 3:X4}"
                    parameters(splitIndex) = $"{interface1}{vbCrLf}{interface2}{vbCrLf}{interface3}{vbCrLf}{interface4}"

                Next

                Dim bodyParameters As String = String.Format(template.GetTemplateValue(FormatAreas.Body, "-1"), parameters)
                sw.Write(bodyParameters.Replace("\t", vbCrLf))
                ''フッター
                sw.Write(template.GetTemplateValue(FormatAreas.BottomLine, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 複製ファイルを出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputDefCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Dim templateFilePath As String = String.Empty
            ' Returns before touching Encoding or any file when no settings are loaded.
            If Me.Settings Is Nothing Then Return
            ' SCOUNT.DEF copies the file named by the FilePath template value, taken relative to
            ' the application folder, without any substitution.
            If template.FileName.IndexOf("SCOUNT.DEF") <> -1 Then
                Me.Encoding = template.Encoding
                templateFilePath = String.Format("{0}\{1}", PSC.Framework.Util.AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.FilePath, "-1"))
            Else
                ' Other files drop the "(countory)" marker from the target path. A "{" in the
                ' source path is filled with the code-file language, so "Maker{0}.DEF" with
                ' language "EN" gives "MakerEN.DEF".
                filePath = filePath.Replace("(countory)", String.Empty)
                Me.Encoding = template.Encoding
                templateFilePath = String.Format("{0}\{1}", PSC.Framework.Util.AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.FilePath, "-1"))
                If templateFilePath.IndexOf("{"c) >= 0 Then
                    templateFilePath = String.Format(templateFilePath, Me.Settings.SystemSetting.CodeFileLanguage)
                End If
            End If
            ' A missing source file means no output file. An existing target is reset to Normal
            ' attributes first, so a read-only file can still be overwritten.
            If System.IO.File.Exists(templateFilePath) Then
                If System.IO.File.Exists(filePath) Then
                    System.IO.File.SetAttributes(filePath, System.IO.FileAttributes.Normal)
                End If
                System.IO.File.Copy(templateFilePath, filePath, True)
            End If
        End Sub

        ''' <summary>
        ''' 複製ファイルを出力する
        ''' </summary>
        ''' <param name="filePath">出力先フォルダー</param>
        ''' <param name="template">テーマとなるテンプレート</param>
        ''' <remarks></remarks>
        Private Sub OutputDefSelectCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)
            If Me.Settings Is Nothing Then Return
            Dim templateFilePath As String = String.Empty

            ' TopLine1 holds "SYSTEM,PropertyName". The named SystemSetting property's value
            ' becomes the key that picks the FilePath entry, so a value of "2" selects the entry
            ' keyed "2".
            Dim conditions() As String = template.GetTemplateValue(FormatAreas.TopLine1).Split(CChar(","))
            Dim controlPropertyValue As String = String.Empty
            If Not conditions Is Nothing Then
                If conditions(0).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim controllerProperty As String = conditions(1)
                    controlPropertyValue = CType(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(controllerProperty, Me.Settings.SystemSetting), Object).ToString()
                End If

            End If
            ' Unlike OutputDefCopyFile, the source path is used as the template gives it, without
            ' the application folder prefix.
            templateFilePath = template.GetTemplateValue(FormatAreas.FilePath, controlPropertyValue)


            If System.IO.File.Exists(templateFilePath) Then
                If System.IO.File.Exists(filePath) Then
                    System.IO.File.SetAttributes(filePath, System.IO.FileAttributes.Normal)
                End If
                System.IO.File.Copy(templateFilePath, filePath, True)
            End If

        End Sub

        ''' <summary>
        ''' 出力する室外機リストを取得する
        ''' </summary>
        ''' <param name="conditions">設定された条件</param>
        ''' <returns>出力結果</returns>
        ''' <remarks></remarks>
        Private Function MakeOutputOutdoorList(ByVal conditions As IList(Of String)) As OutdoorSetting()

            ''OUTPUTPAGEでOUTDOORマーク「1」
            ''OUTPUTページでAirNoマーク「2,3,4」

            ''出力分のクローン作成
            Dim resultList As New List(Of OutdoorSetting)
            ' Works on clones, so the inserted rows and changed numbers never alter
            ' Settings.OutdoorSettings.
            For Each outdoor As OutdoorSetting In Me.Settings.OutdoorSettings
                resultList.Add(outdoor.Clone)
            Next

            ''機器補助設定の設定値と追加
            Dim masterOutdoor As OutdoorSetting
            Dim outdoorCapacity As OutdoorCapacity

            Dim addIndex As Integer = 0
            ' The For bound is evaluated once, so only the original entries are visited, and
            ' addIndex skips the rows inserted so far. For example, with A having 3 combined
            ' models followed by B: A stays at 0, its clones go to 1 and 2, addIndex becomes 2,
            ' and B is found at 3.
            For outdoorIndex As Integer = 0 To resultList.Count - 1

                masterOutdoor = resultList(outdoorIndex + addIndex)
                outdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(CInt(masterOutdoor.UnitType), masterOutdoor.CapacityNo)

                Dim newOutdoor As OutdoorSetting
                For splitIndex As Integer = 1 To outdoorCapacity.CombinedModel.Count - 1
                    ' Each additional combined model becomes a child row numbered master No + k,
                    ' parented to the master, with ModelNo k + 1 and that model's name. Master No
                    ' 10 yields children 11 and 12 with ModelNo 2 and 3.
                    newOutdoor = masterOutdoor.Clone
                    newOutdoor.No = (masterOutdoor.No + splitIndex)
                    newOutdoor.ParentID = masterOutdoor.No
                    newOutdoor.ModelNo = splitIndex + 1
                    newOutdoor.ModelName = outdoorCapacity.CombinedModel(splitIndex)
                    resultList.Insert(outdoorIndex + addIndex + splitIndex, newOutdoor)
                Next
                If outdoorCapacity.CombinedModel.Count > 1 Then
                    addIndex += outdoorCapacity.CombinedModel.Count - 1
                End If
            Next
            Dim capacity As IndoorCapacity
            ' Each granted non-multi indoor unit adds an outdoor row built from its capacity. The
            ' row takes the indoor unit's outdoor number and local serial, and IndoorSerialNo
            ' links back to the indoor unit's ModelID.
            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList
                If indoor.FileWrite = Permissions.Granted Then
                    If indoor.IsMulti Then Continue For

                    capacity = Me.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)
                    outdoorCapacity = Me.EquipmentEntity.GetOutdoorCapacity(CInt(indoor.UnitType), capacity.OutdoorNo)
                    Dim outdoor As OutdoorSetting = New OutdoorSetting(indoor, capacity, outdoorCapacity)
                    outdoor.No = indoor.OutdoorUnitNo
                    outdoor.LocalSerialNo = indoor.OutdoorLocalSerialNo
                    outdoor.IndoorSerialNo = indoor.ModelID
                    resultList.Add(outdoor)
                End If
            Next
            Dim outputDictionary As New Dictionary(Of String, Integer)
            Dim validate As String
            For Each output As OutdoorSetting In resultList
                validate = output.Server.ToString + output.InterfaceNo.ToString
                If output.IsCustom OrElse output.IsGeneric Then
                    If Not outputDictionary.ContainsKey(validate) Then outputDictionary.Add(validate, 0)
                Else
                    If Not outputDictionary.ContainsKey(validate) Then
                        outputDictionary.Add(validate, 1)
                    Else
                        outputDictionary(validate) += 1
                    End If
                End If
            Next
            ' The array keeps the originals with their children right after them, followed by the
            ' indoor-derived rows.
            Return resultList.ToArray

        End Function


        ''' <summary>
        ''' 同じ室内機グループ数を取得する（最初の親は除くが子は対象）
        ''' </summary>
        ''' <param name="indoor">指定となる室内機</param>
        ''' <returns>同一グループ数</returns>
        ''' <remarks></remarks>
        Private Function GetIndoorUnitGroupCount(ByVal indoor As IndoorSetting) As Integer
            ' Non-multi units form no group and return 0.
            If Not indoor.IsMulti Then Return 0

            ' Counts the unit itself plus every unit on the same server whose ParentID equals this
            ' ModelID. A parent with two children gives 3; a unit without children gives 1.
            ' Sorting does not change the count.
            Dim result As Integer = 1
            Dim indoorList As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorListToServer(indoor.Server)
            indoorList.Sort()
            For Each item As IndoorSetting In indoorList
                If indoor.ModelID = item.ParentID Then result += 1
            Next

            Return result

        End Function

        ''' <summary>
        ''' IOチャネル種別該当行があれば取得する(Controllerリレー)
        ''' </summary>
        ''' <param name="relay">IOリレー</param>
        ''' <param name="counterNo">判定しているチャンネル</param>
        ''' <param name="targetIOFunction">CSV上の設定IO種別</param>
        ''' <returns>該当すれば行内容を返す</returns>
        Private Function GetControllerIOChannelLine(ByVal relay As RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions) As String
            Dim result As String = String.Empty
            ' Pulse-meter channels never produce a line here; the pulse helpers handle them.
            If relay.Channels(counterNo).IOFunction <> targetIOFunction OrElse relay.Channels(counterNo).IOFunction = IOFunctions.PulseMeter Then Return result
            ' The built-in interface's InterfaceNo - 1 is passed as the channel position, with
            ' server 0 and interface 0. A negative result means the channel is not registered, and
            ' the line is empty.
            Dim serialNo As Integer = Me.Settings.GetInterfaceUniqueNo(0, 0, relay.InterfaceNo - 1, IFFunctions.Controller)  ''Controller本体
            ''対象チャネルが見つからなければ，出力判定を中止
            If serialNo >= 0 Then
                result = Me.Settings.GetChannelSerialNo(serialNo, targetIOFunction).ToString
            Else
                Return result
            End If

            ' The second field is fixed: 20 for filter-term inputs, 10 for all others.
            If targetIOFunction = IOFunctions.FilterTerm Then
                result = String.Format("{0},20", result)
            Else
                result = String.Format("{0},10", result) ''10固定として出力
            End If
            ''インターフェース番号 Controller(i-zone)系　リレーのインターフェース番号は0からなので-1
            result = String.Format("{0},{1}", result, relay.InterfaceNo - 1)

            ' Signal logic is appended only for fire, door and demand inputs, and only when
            ' SystemSetting has a SignalLogic property equal to 1. For example, serial 3, a door
            ' on interface 1 and a logic value of 1 give "3,10,0,1".
            Select Case targetIOFunction
                Case IOFunctions.Fire, IOFunctions.Door, IOFunctions.DemandNo
                    Dim logicPropertyInfo As System.Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("SignalLogic")
                    If logicPropertyInfo IsNot Nothing Then
                        If CType(logicPropertyInfo.GetValue(Settings.SystemSetting, Nothing), Integer) = 1 Then
                            result = String.Format("{0},{1}", result, Convert.ToInt32(relay.Channels(counterNo).SignalLogic))
                        End If
                    End If
            End Select

            Return result
        End Function

        ''' <summary>
        ''' IOチャネル種別該当行があれば取得する(IOKit)
        ''' </summary>
        ''' <param name="relay">IOリレー</param>
        ''' <param name="counterNo">判定しているチャンネル</param>
        ''' <param name="targetIOFunction">CSV上の設定IO種別</param>
        ''' <returns>該当すれば行内容を返す</returns>
        Private Function GetIOKitChannelLine(ByVal relay As IOKitInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal serverNo As Integer) As String
            Dim result As String = String.Empty
            If relay.Channels(counterNo).IOFunction <> targetIOFunction OrElse relay.Channels(counterNo).IOFunction = IOFunctions.PulseMeter Then Return result
            ' The registration lookup uses the kit index as the server, a fixed interface value of
            ' 1, and the raw channel index.
            Dim uniqueNo As Integer = Me.Settings.GetInterfaceUniqueNo(serverNo, 1, counterNo, IFFunctions.IOKit)
            ''対象チャネルが見つからなければ，出力判定を中止
            If uniqueNo >= 0 Then
                result = Me.Settings.GetChannelSerialNo(uniqueNo, targetIOFunction).ToString
            Else
                Return result
            End If

            ' The line holds the serial, the kit index and the channel index. 16-channel kits fold
            ' channels 8–15 onto 0–7, so channel 10 prints 2.
            result = String.Format("{0},{1}", result, serverNo)
            ''i-TM対応実番号を検証してから（０始まり）
            Dim targetChannelIndex As Integer = counterNo
            If relay.ChannelCountType = IOKitChannelCountTypes.Counter16 AndAlso counterNo >= 8 Then targetChannelIndex = counterNo - 8
            result = String.Format("{0},{1}", result, targetChannelIndex)

            ' Unlike the controller and digital IO helpers, this helper appends logic only for
            ' door and fire, not for demand.
            If targetIOFunction = IOFunctions.Door OrElse targetIOFunction = IOFunctions.Fire Then
                Dim logicPropertyInfo As System.Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("SignalLogic")
                If logicPropertyInfo IsNot Nothing AndAlso CType(logicPropertyInfo.GetValue(Settings.SystemSetting, Nothing), Integer) = 1 Then
                    result = String.Format("{0},{1}", result, Convert.ToInt32(relay.Channels(counterNo).SignalLogic))
                End If
            End If

            Return result
        End Function


        ''' <summary>
        ''' IOチャネル種別該当行があれば取得する(I/Oリレー)
        ''' </summary>
        ''' <param name="relay">IOリレー</param>
        ''' <param name="counterNo">判定しているチャンネル</param>
        ''' <param name="targetIOFunction">CSV上の設定IO種別</param>
        ''' <returns>該当すれば行内容を返す</returns>
        Private Function GetIDioChannelLine(ByVal relay As RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal serverNo As Integer, ByVal interfaceNo As Integer) As String
            If relay.Channels(counterNo).IOFunction <> targetIOFunction OrElse relay.Channels(counterNo).IOFunction = IOFunctions.PulseMeter Then Return String.Empty
            Dim uniqueNo As Integer = Me.Settings.GetInterfaceUniqueNo(serverNo, interfaceNo, counterNo, IFFunctions.IODevice)
            Dim targetIOKitInterfaceNo As Integer
            If uniqueNo >= 0 Then
                Dim result As String = Me.Settings.GetChannelSerialNo(uniqueNo, targetIOFunction).ToString

                ' On an intelligent touch manager the interface number is 100 + serverNo × 10 +
                ' InterfaceNo, otherwise 110 + InterfaceNo. With InterfaceNo 2 and the caller's
                ' serverNo of 0, that gives 102 or 112.
                If Me.Settings.SystemType = SystemTypes.IntelligentTouchManager Then
                    targetIOKitInterfaceNo = 100 + (serverNo * 10) + relay.InterfaceNo
                Else
                    targetIOKitInterfaceNo = 110 + relay.InterfaceNo
                End If

                result = String.Format("{0},{1}", result, targetIOKitInterfaceNo)

                Dim targetChannelIndex As Integer = counterNo
                ' Channels 8 and above fold onto 0–7 whatever the board type.
                If counterNo >= 8 Then targetChannelIndex = counterNo - 8
                result = String.Format("{0},{1}", result, targetChannelIndex)

                Select Case targetIOFunction
                    Case IOFunctions.Fire, IOFunctions.Door, IOFunctions.DemandNo
                        Dim logicPropertyInfo As System.Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("SignalLogic")
                        If logicPropertyInfo IsNot Nothing Then
                            If CType(logicPropertyInfo.GetValue(Settings.SystemSetting, Nothing), Integer) = 1 Then
                                result = String.Format("{0},{1}", result, Convert.ToInt32(relay.Channels(counterNo).SignalLogic))
                            End If
                        End If
                End Select

                Return result
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' パルスのフォーマットを適用させる
        ''' </summary>
        ''' <param name="relay"></param>
        ''' <param name="counterNo"></param>
        ''' <param name="targetIOFunction"></param>
        ''' <param name="template"></param>
        ''' <returns></returns>
        Private Function GetPulseControllerFormattedLine(ByVal relay As RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal template As TemplateEntity) As String
            Dim result As String
            Dim channel As Channel = relay.Channels(counterNo)
            ' Returns empty unless the channel has the target function and is also a pulse meter.
            ' The trailing "= False" applies to the comparison on its left.
            If channel.IOFunction <> targetIOFunction OrElse channel.IOFunction = IOFunctions.PulseMeter = False Then
                Return String.Empty
            End If

            result = template.GetTemplateValue(FormatAreas.Body)
            ' The body is split on the template's Separator, and each slot with a Line entry is
            ' replaced by the named channel property. Convert.ToString turns Nothing into empty
            ' text.
            Dim parameters() As String = result.Split(New String() {template.Separator}, StringSplitOptions.None)

            Dim formatEntity As FormatEntity
            Dim replacement As Object
            For splitIndex As Integer = 0 To parameters.Length - 1
                formatEntity = template.GetTemplate(FormatAreas.Line, splitIndex.ToString(System.Globalization.CultureInfo.InvariantCulture))
                If formatEntity Is Nothing Then Continue For
                replacement = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(formatEntity.Value, channel)
                parameters(splitIndex) = Convert.ToString(replacement)
            Next
            ' The line is formatted under invariant culture, so numeric properties do not change
            ' with the machine's locale.
            result = String.Format(System.Globalization.CultureInfo.InvariantCulture, result, parameters)

            Return result
        End Function


        ''' <summary>
        ''' IOチャネル種別該当行があれば取得する(コントローラーパルス)
        ''' </summary>
        ''' <param name="relay">IOリレー</param>
        ''' <param name="counterNo">判定しているチャンネル</param>
        ''' <param name="targetIOFunction">CSV上の設定IO種別</param>
        ''' <returns>該当すれば行内容を返す</returns>
        Private Function GetPulseControllerIOChannelLine(ByVal relay As RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal interfaceNo As Integer) As String
            ' Both conditions must hold: the channel must match the target function and must be a
            ' pulse meter.
            If relay.Channels(counterNo).IOFunction <> targetIOFunction OrElse
                 relay.Channels(counterNo).IOFunction <> IOFunctions.PulseMeter Then Return String.Empty
            ' The registration check uses the pulse interface's index, but the line itself uses
            ' the channel's own SerialNo.
            Dim uniqueNo As Integer = Me.Settings.GetInterfaceUniqueNo(0, interfaceNo, counterNo, IFFunctions.Controller)
            If uniqueNo >= 0 Then
                Dim result As String = relay.Channels(counterNo).SerialNo.ToString
                ''Input => 互換テーブル(interfaceNo + 110)
                Dim targetIOKitInterfaceNo As Integer = 110 + relay.InterfaceNo
                result = String.Format("{0},{1}", result, targetIOKitInterfaceNo)
                result = String.Format("{0},{1}", result, counterNo + 1)

                Dim logicalController As System.Reflection.PropertyInfo = GetType(SystemSetting).GetProperty("PulseConstants")
                If logicalController IsNot Nothing Then
                    If CType(logicalController.GetValue(Settings.SystemSetting, Nothing), Integer) = 1 Then
                        result = String.Format("{0},{1}", result, relay.Channels(counterNo).PulseConstants.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat))
                    End If
                End If
                Return result
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' デマンドモードを読み込む
        ''' </summary>
        ''' <param name="demand">デマンド設定値</param>
        ''' <param name="targetUnitNo">適用製種No</param>
        ''' <returns>デマンドモード</returns>
        ''' <remarks></remarks>
        Private Function GetDemandMode(ByVal demand As DemandAlarmEntity, ByVal targetUnitNo As Integer) As Entity.DemandModeEntity
            ' The result is built up step by step but returned only when the demand channel is
            ' found.
            Dim result As New Entity.DemandModeEntity

            ''デマンドコントロールなしなら対象外確定
            If demand.DemandAlarm = -1 Then Return Nothing

            Dim resultUniqueNo As Integer
            Dim targetServerNo As Integer
            Dim targetInterfaceNo As Integer
            Dim targetIFFunction As IFFunctions
            ''i-TM対応　サーバーNo対応
            targetIFFunction = IFFunctions.IODevice ''UIでDemand用の入り口がI/O KITしかないため
            ' A non-negative server number means an IO device, and the channel index is ChannelNo
            ' - 1.
            targetServerNo = demand.ServerNo
            targetInterfaceNo = demand.ChannelNo - 1
            If targetServerNo < 0 Then  ''targetServerNo =-1(I-TM)/1(I-ZONE)
                targetIFFunction = IFFunctions.Controller
                ' A negative ServerNo maps to the controller at position -ServerNo - 1, so -1
                ' becomes 0 and -2 becomes 1. The channel index is then taken from InterfaceNo.
                targetServerNo = (demand.ServerNo * -1) - 1 ''Server位置に変換　i-TM0/i-ZONE00
                targetInterfaceNo = demand.InterfaceNo
            End If
            ' The demand's InterfaceNo is passed as the interface argument for both kinds of
            ' channel.
            resultUniqueNo = Me.Settings.GetInterfaceUniqueNo(targetServerNo, demand.InterfaceNo, targetInterfaceNo, targetIFFunction)
            If resultUniqueNo >= 0 Then
                result.DemandNo = Me.Settings.GetChannelSerialNo(resultUniqueNo, IOFunctions.DemandNo)
            Else
                Return Nothing
            End If

            ' ControlMode carries the alarm value, and TargetUnit starts with just this unit, so
            ' the caller can merge matching modes.
            result.ControlMode = demand.DemandAlarm
            result.TargetUnit.Add(targetUnitNo)
            Return result
        End Function

        ''' <summary>
        ''' 電力No取得
        ''' </summary>
        ''' <param name="powerMeterChannel">出力対象となるチャンネル</param>
        ''' <returns>一致したパルス入力シリアル</returns>
        ''' <remarks></remarks>
        Private Function GetPowerMeterNo(ByVal powerMeterChannel As Integer) As Integer
            ' Scans each pulse interface's pulse-meter channels in order and returns the SerialNo
            ' of the first one whose unique number equals powerMeterChannel. Returns 0 when none
            ' matches, and callers print that 0 as it is.
            For powerIFIndex As Integer = 0 To Me.Settings.ControllerSetting.PulseCount - 1
                Dim powerIF As RelayInterface = Nothing
                If Me.Settings.CountryType = CountryTypes.JAPAN Then
                    powerIF = Me.Settings.ControllerBuildInSetting.PulseInterface(powerIFIndex)
                Else
                    powerIF = Me.Settings.ControllerSetting.PulseInterface(powerIFIndex)
                End If
                Dim channel As Channel
                For relayCount As Integer = 0 To powerIF.Channels.Length - 1
                    channel = powerIF.Channels(relayCount)
                    If channel.IOFunction = IOFunctions.PulseMeter Then
                        ' The unique number is always looked up for server 0, with the interface
                        ' index and channel index of the scan.
                        Dim uniqueNo As Integer = Me.Settings.GetInterfaceUniqueNo(0, powerIFIndex, relayCount, IFFunctions.Pulse)
                        If uniqueNo = powerMeterChannel Then Return channel.SerialNo  ''powerMeterChannel チャンネルから復元(スタートずれるかも)
                    End If
                Next
            Next
            Return 0
        End Function

    End Class

End Namespace
