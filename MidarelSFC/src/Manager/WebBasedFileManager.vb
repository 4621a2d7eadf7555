' Writes one output file per template into a folder. The template's file extension and source type
' choose the writer. CSV writers fill the template's content pattern with values taken from the
' system settings, indoor units, outdoor units, relay interface channels or demand owners, and
' definition files are copied from a language-specific source. Every CSV writer does the same
' steps: write the Header and OutputStart areas, resolve each indexed Format entry of the Content
' area into a string for each record, format and write the record, then write OutputEnd. The
' inherited Settings, EquipmentEntity, TemplateCollection and Encoding are shared by all writers,
' and each writer sets Encoding from its own template before it opens the file. The outdoor writer
' first calls MakeOutputOutdoorList, which expands combined models, adds outdoor entries derived
' from indoor units and renumbers the list around placeholder entries.
Imports System.Text
Imports System.IO
Imports System.Reflection
Imports PSC.Framework.Util
Imports Midarel.Entity
Imports Midarel.Common.Util
Imports Midarel.SFC.Calculater

Namespace Manager
    ''' <summary>
    ''' AbstractFileManager implementation that picks a writer for each template by file extension
    ''' and source type, and builds every output value from template areas and reflection over the
    ''' settings and equipment objects.
    ''' </summary>
    Public Class WebBasedFileManager

        Inherits AbstractFileManager

        ''' <summary>
        ''' Passes the settings, equipment data and template collection to the base class, where
        ''' every writer below reads them as Settings, EquipmentEntity and TemplateCollection.
        ''' </summary>
        Public Sub New(ByVal settings As Settings, ByVal equipmentEntity As EquipmentEntity, ByVal templateCollection As TemplateCollection)
            MyBase.New(settings, equipmentEntity, templateCollection)
        End Sub

        ''' <summary>
        ''' 输出文件
        ''' </summary>
        Public Overrides Sub OutputFiles(ByVal folder As String)
            Dim extx As String
            ' Templates are handled in collection order. Each output path is the folder, a
            ' backslash and the template's FileName, and a template whose extension is neither
            ' .csv nor .def produces no file.
            For Each template As TemplateEntity In Me.TemplateCollection.Items

                ' The extension is lower-cased, so "Data.CSV" and "data.csv" both go to the CSV
                ' writer.
                extx = Path.GetExtension(template.FileName).ToLower()
                If extx = ".csv" Then
                    Me.OutputCsvFile(String.Format("{0}\{1}", folder, template.FileName), template)

                ElseIf extx = ".def" Then
                    Me.OutputDefFile(String.Format("{0}\{1}", folder, template.FileName), template)

                End If 'If extx = ".csv" Then
            Next template
        End Sub

        ''' <summary>
        ''' 输出CSV文件
        ''' </summary>
        Private Sub OutputCsvFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' The source type is matched by case-insensitive prefix in this order, so a value such
            ' as "indoor,parentonly" still selects the indoor writer, which reads the options
            ' after the comma itself. A source type matching none of the prefixes creates no file.
            If template.SourceType.ToLower().StartsWith("setting") Then
                Me.OutputCsvSettingFile(filePath, template)

            ElseIf template.SourceType.ToLower().StartsWith("indoor") Then
                Me.OutputCsvIndoorFile(filePath, template)

            ElseIf template.SourceType.ToLower().StartsWith("outdoor") Then
                Me.OutputCsvOutdoorFile(filePath, template)

            ElseIf template.SourceType.ToLower().StartsWith("interface") Then
                Me.OutputCsvInterfaceFile(filePath, template)

            ElseIf template.SourceType.ToLower().StartsWith("owner") Then
                Me.OutputCsvOwnerFile(filePath, template)

            End If 'If template.SourceType.ToLower().StartsWith("setting") Then
        End Sub

        ''' <summary>
        ''' 输出基本信息Csv文件
        ''' </summary>
        Private Sub OutputCsvSettingFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Encoding is an inherited member replaced on every call. A UTF-8 encoding is swapped
            ' for UTF8Encoding(False), so the file is written without a byte order mark at its
            ' start.
            Encoding = template.Encoding
            If TypeOf Encoding Is UTF8Encoding Then Encoding = New UTF8Encoding(False)
            ' Append is False, so an existing file at the path is overwritten, not extended.
            Using sw As StreamWriter = New StreamWriter(filePath, False, Encoding)
                'Header
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                'Start
                sw.Write(template.GetTemplateValue(FormatAreas.OutputStart, "-1"))

                'Content
                If Me.Settings Is Nothing Then Exit Sub
                ' The Content area is a String.Format pattern. The setting writer fills it once,
                ' so the whole setting file holds a single record.
                Dim contentTitle As String = template.GetTemplateValue(FormatAreas.Content, "-1")
                Dim contentValue As String
                ' Splitting on "{" sizes the field array: "A{0},{1}" gives "A", "0},", "1}", three
                ' slots for indices 0 to 2. Slots with no Format entry keep their split text,
                ' which String.Format only uses if the pattern refers to that index.
                Dim fields As String() = contentTitle.Split(New Char() {"{"c})
                Dim format As FormatEntity
                Dim itemValue As String
                Dim subValue As String()
                For i As Integer = 0 To fields.Length - 1
                    ' Format entries are looked up by the field index as text, so entry "0" fills
                    ' placeholder {0}.
                    format = template.GetTemplate(FormatAreas.Format, i.ToString())
                    If format Is Nothing Then Continue For

                    itemValue = format.Value
                    subValue = Nothing
                    ' A Format value has the form "source,modifier,..."; only the part before the
                    ' first comma picks the data source, and the modifier is handled after the
                    ' source is resolved. A comma at position 0 does not split the value.
                    If (itemValue.IndexOf(",") > 0) Then
                        subValue = itemValue.Split(","c)
                        itemValue = subValue(0)
                    End If 'If (itemValue.IndexOf(",") > 0) Then
                    ' An empty source name produces an empty field instead of a property lookup.
                    If (String.IsNullOrEmpty(itemValue)) Then
                        fields(i) = String.Empty

                    ElseIf itemValue.ToLower().StartsWith("const") Then     '常量（输出值）
                        ' "const" is followed by literal output text: "constABC" writes "ABC".
                        fields(i) = itemValue.Substring(5)

                    ElseIf itemValue.ToLower().StartsWith("system") Then     'SystemSetting属性
                        ' Removes the six-character "system" prefix. The rest is read as a
                        ' SystemSetting property name.
                        itemValue = itemValue.Substring(6)

                        Dim serial As Integer = -1
                        ' Contacts properties hold string arrays, and the last character is a
                        ' one-digit index: "Contacts2" reads element 2 of the Contacts property.
                        ' An index above 9 cannot be expressed.
                        If itemValue.ToLower().StartsWith("contacts") Then
                            serial = Integer.Parse(itemValue.Substring(itemValue.Length - 1))
                            itemValue = itemValue.Substring(0, itemValue.Length - 1)
                        End If 'If itemValue.ToLower().StartsWith("contacts") Then

                        ' GetProperty with no binding flags matches the name case-sensitively, so
                        ' the template must spell the property exactly. An unknown name gives an
                        ' empty field.
                        Dim pi As PropertyInfo = GetType(SystemSetting).GetProperty(itemValue)
                        If pi IsNot Nothing Then
                            If serial >= 0 Then
                                fields(i) = (CType(pi.GetValue(Me.Settings.SystemSetting, Nothing), String()))(serial)
                            Else
                                fields(i) = CStr(pi.GetValue(Me.Settings.SystemSetting, Nothing))
                            End If
                        Else
                            fields(i) = String.Empty
                        End If
                    ElseIf itemValue.ToLower().StartsWith("server") Then  'Server的属性
                        ' After "server" the next single digit indexes ServerSettings and the rest
                        ' names the property: "server2IpAddress" reads
                        ' ServerSettings(2).IpAddress.
                        itemValue = itemValue.Substring(6)

                        Dim serverNo As Integer = Integer.Parse(itemValue.Substring(0, 1))
                        itemValue = itemValue.Substring(1)

                        ' Servers numbered above GatewayCount produce empty fields. The exception
                        ' is server 1's IP address, which falls back to ServerSettings(0). For
                        ' example, with GatewayCount 0, "server1IpAddress" outputs the first
                        ' server's address.
                        If serverNo > Me.Settings.SystemSetting.GatewayCount Then
                            If serverNo = 1 AndAlso itemValue.ToLower.StartsWith("ipaddress") Then
                                fields(i) = ReflectionUtils.GetPropertyValue(itemValue, Me.Settings.ServerSettings(0)).ToString()
                            Else
                                fields(i) = String.Empty
                            End If
                        Else
                            fields(i) = ReflectionUtils.GetPropertyValue(itemValue, Me.Settings.ServerSettings(serverNo)).ToString()
                        End If 'If serverNo > Settings.SystemSetting.GatewayCount Then

                    ElseIf itemValue.ToLower().StartsWith("levelsetting") Then
                        '服务器名称配置
                        itemValue = itemValue.Substring(12)
                        ' "levelsetting" is tested before "level" because "level" would also match
                        ' it. After the 12-character prefix, the rest is a property of
                        ' LevelSetting itself.
                        fields(i) = ReflectionUtils.GetPropertyValue(itemValue, Me.Settings.LevelSetting).ToString()

                    ElseIf itemValue.ToLower().StartsWith("level") Then      'Level属性
                        ' Plain "level" entries are followed by a one-digit index into
                        ' LevelSetting.Items and then a property name: "level3Name" reads
                        ' Items(3).Name.
                        itemValue = itemValue.Substring(5)

                        Dim serverNo As Integer = Integer.Parse(itemValue.Substring(0, 1))
                        itemValue = itemValue.Substring(1)
                        fields(i) = ReflectionUtils.GetPropertyValue(itemValue, Me.Settings.LevelSetting.Items(serverNo)).ToString()
                    End If 'If (String.IsNullOrEmpty(itemValue)) Then
                    ' When a modifier follows the source name, ManufactureParameter receives the
                    ' modifier, the field and the format's SubValue list. If the modifier is
                    ' exactly "format" (any case), GlobalizeParameter also receives the first
                    ' SubValue entry. Every field goes through GlobalizeParameter with the
                    ' format's Type.
                    If (subValue IsNot Nothing) AndAlso (subValue.Length > 1) Then
                        ManufactureParameter(subValue(1), fields(i), format.SubValue)
                        If String.Equals(subValue(1).ToLower(), "format") Then
                            GlobalizeParameter(format.Type, fields(i), format.SubValue(0))
                        Else
                            GlobalizeParameter(format.Type, fields(i))
                        End If
                    Else
                        GlobalizeParameter(format.Type, fields(i))
                    End If
                Next i

                ' The pattern is read again here because the split array now holds values in place
                ' of the split text.
                contentValue = String.Format(template.GetTemplateValue(FormatAreas.Content, "-1"), fields)
                ' VB string literals have no escape sequences, so "\t" is a backslash followed by
                ' t. Each such pair in the formatted text becomes a CRLF, which lets one template
                ' line write several physical lines.
                sw.Write(contentValue.Replace("\t", vbCrLf))

                'End
                sw.Write(template.GetTemplateValue(FormatAreas.OutputEnd, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 输出室内机信息Csv文件
        ''' </summary>
        Private Sub OutputCsvIndoorFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Encoding = template.Encoding
            If TypeOf Encoding Is UTF8Encoding Then Encoding = New UTF8Encoding(False)
            Using sw As StreamWriter = New StreamWriter(filePath, False, Encoding)
                'Header
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                'Start
                sw.Write(template.GetTemplateValue(FormatAreas.OutputStart, "-1"))

                'Content
                If Me.Settings Is Nothing Then Exit Sub
                ' The source type may carry an option after a comma, for example
                ' "indoor,parentonly". Only the second element is read here.
                Dim subValue As String() = Nothing
                If (template.SourceType.IndexOf(",") > 0) Then
                    subValue = template.SourceType.Split(","c)
                End If

                Dim indoorCount As Integer

                Dim contentTitle As String
                Dim contentValue As String
                Dim fields As String()
                Dim format As FormatEntity
                Dim itemValue As String
                Dim subItemValue As String()

                'Indoor
                Dim indoor As IndoorSetting
                Dim childCount As Integer
                Dim child As IndoorSetting
                Dim longZone As String
                Dim subZones As String()
                Dim zone As ZoneComposite
                Dim coefCalculater As CoefficientCalculater
                Dim indoorCap As IndoorCapacity

                ' The list is sorted with IndoorSetting's own comparison, so rows follow that
                ' order. The same sorted list is scanned again when counting children.
                Dim indoors As List(Of IndoorSetting) = Settings.ZoneSetting.GetIndoorList()
                indoors.Sort()
                For Each indoor In indoors
                    ' Only units whose FileWrite is Enable produce rows or count as children.
                    If indoor.FileWrite <> Permissions.Enable Then Continue For

                    ' With the "parentonly" option, units that are not parents produce no row.
                    If (subValue IsNot Nothing) AndAlso (subValue(1).ToLower().StartsWith("parentonly")) AndAlso (Not indoor.IsParent) Then
                        Continue For
                    End If 'If (subValue IsNot Nothing) AndAlso (subValue(1).ToLower().StartsWith("parentonly")) Then

                    ' The content pattern is split again for each unit, because the previous
                    ' unit's values overwrote the array.
                    contentTitle = template.GetTemplateValue(FormatAreas.Content, "-1")
                    fields = contentTitle.Split(New Char() {"{"c})
                    For indoorCount = 0 To fields.Length - 1
                        format = template.GetTemplate(FormatAreas.Format, indoorCount.ToString())
                        If (format Is Nothing) Then Continue For

                        itemValue = format.Value
                        subItemValue = Nothing
                        If (itemValue.IndexOf(",") > 0) Then
                            subItemValue = itemValue.Split(","c)
                            itemValue = subItemValue(0)
                        End If 'If (itemValue.IndexOf(",") > 0) Then

                        If (String.IsNullOrEmpty(itemValue)) Then
                            fields(indoorCount) = String.Empty

                        ElseIf itemValue.ToLower().StartsWith("const") Then     '常量（输出值）
                            fields(indoorCount) = itemValue.Substring(5)

                        ElseIf (itemValue.ToLower().StartsWith("unitserialno")) Then
                            ' "unitserialno" outputs the unit's ModelID, the same value that child
                            ' units carry in ParentID.
                            fields(indoorCount) = indoor.ModelID.ToString()
                        ElseIf (itemValue.ToLower().StartsWith("childcount")) Then
                            ' A unit that is not multi gets 0. A multi unit gets 1 for itself plus
                            ' each enabled unit on the same Server whose ParentID equals its
                            ' ModelID, so a multi parent with two enabled children outputs 3.
                            childCount = 0
                            If indoor.IsMulti Then
                                childCount = 1
                                For Each child In indoors
                                    If (child.FileWrite = Permissions.Enable) AndAlso (child.Server = indoor.Server) AndAlso (child.ParentID = indoor.ModelID) Then
                                        childCount += 1
                                    End If
                                Next 'For Each child In Indoors
                            End If
                            fields(indoorCount) = childCount.ToString()
                        ElseIf itemValue.ToLower().StartsWith("zone") Then     'Zone属性
                            ' "zone,name,N" splits the unit's full zone path on backslashes and
                            ' outputs segment N. For path "Site\Floor2\Room5" and N=1 the field is
                            ' "Floor2". An N past the last segment gives an empty field, and the
                            ' third element is needed whenever the second is "name".
                            If (subItemValue IsNot Nothing) AndAlso (subItemValue(1).ToLower().StartsWith("name")) Then
                                longZone = Settings.ZoneSetting.GetFullPath(indoor)
                                subZones = longZone.Split(New Char() {"\"c})
                                If subZones.Length - 1 >= Integer.Parse(subItemValue(2)) Then
                                    fields(indoorCount) = subZones(Integer.Parse(subItemValue(2)))
                                Else
                                    fields(indoorCount) = String.Empty
                                End If 'If subZones.Length - 1 >= Integer.Parse(subItemValue(2)) Then
                            Else
                                ' Any other zone entry drops "zone" and reads the rest as a
                                ' property of the unit's zone. A unit with no zone gets an empty
                                ' field.
                                itemValue = itemValue.Substring(4)
                                zone = Settings.ZoneSetting.GetZone(indoor)
                                If zone IsNot Nothing Then
                                    fields(indoorCount) = ReflectionUtils.GetPropertyValue(itemValue, zone).ToString()
                                Else
                                    fields(indoorCount) = String.Empty
                                End If
                            End If 'If (subItemValue IsNot Nothing) AndAlso (subItemValue(1).ToLower().StartsWith("name")) Then

                        ElseIf (itemValue.ToLower().StartsWith("extensionunitno")) Then
                            ' The extension unit number packs the server into the high byte:
                            ' server*256 plus LocalSerialNo when the integration server is not
                            ' disabled, otherwise (server+1)*256. For server 0 and serial 5 this
                            ' is 5 in the first case and 261 in the second.
                            If Me.Settings.SystemSetting.IntegrationServer <> Permissions.Disable Then
                                fields(indoorCount) = (indoor.Server * 256 + indoor.LocalSerialNo).ToString()
                            Else
                                fields(indoorCount) = ((indoor.Server + 1) * 256 + indoor.LocalSerialNo).ToString()
                            End If 'If Settings.SystemSetting.IntegrationServer Then
                        ElseIf (itemValue.ToLower().StartsWith("doorlockchannel")) Then
                            ' Door lock, fire alarm and power meter channels are mapped to channel
                            ' serial numbers only for parent units. Every other unit outputs "0".
                            If (indoor.IsParent) Then
                                fields(indoorCount) = Me.Settings.GetChannelSerialNo(indoor.DoorLockChannel, IOFunctions.DoorLock).ToString()
                            Else
                                fields(indoorCount) = "0"
                            End If

                        ElseIf (itemValue.ToLower().StartsWith("firealarmchannel")) Then
                            If (indoor.IsParent) Then
                                fields(indoorCount) = Me.Settings.GetChannelSerialNo(indoor.FireAlarmChannel, IOFunctions.FireAlarm).ToString()
                            Else
                                fields(indoorCount) = "0"
                            End If

                        ElseIf (itemValue.ToLower().StartsWith("powermeterchannel")) Then
                            If (indoor.IsParent) Then
                                fields(indoorCount) = Me.Settings.GetChannelSerialNo(indoor.PowerMeterChannel, IOFunctions.PowerMeter).ToString()
                            Else
                                fields(indoorCount) = "0"
                            End If

                        ElseIf itemValue.ToLower().StartsWith("calculate") Then
                            itemValue = itemValue.Substring(9)

                            ' A new calculator is built from the current settings and equipment
                            ' data for each calculated field.
                            coefCalculater = New CoefficientCalculater(Settings, EquipmentEntity)

                            ' The text after "calculate" names a group, outdoor or generic value.
                            ' Group names other than the two listed are passed to GetGroupValue.
                            ' An outdoor or generic name matching neither listed value leaves the
                            ' slot holding its split text.
                            If itemValue.ToLower().StartsWith("group") Then
                                itemValue = itemValue.Substring(5)
                                If itemValue.ToLower().StartsWith("outdoorheater") Then
                                    fields(indoorCount) = coefCalculater.GetGroupOutdoorHeater(indoor).ToString()
                                ElseIf itemValue.ToLower().StartsWith("interfacecoefficient") Then
                                    fields(indoorCount) = coefCalculater.GetGroupInterfaceCoefficient(indoor).ToString()
                                Else
                                    fields(indoorCount) = coefCalculater.GetGroupValue(itemValue, indoor).ToString()
                                End If

                            ElseIf itemValue.ToLower().StartsWith("outdoor") Then
                                itemValue = itemValue.Substring(7)
                                If itemValue.ToLower().StartsWith("horsepower") Then
                                    fields(indoorCount) = coefCalculater.GetOutdoorHorsePower(indoor).ToString()
                                ElseIf itemValue.ToLower().StartsWith("heater") Then
                                    fields(indoorCount) = coefCalculater.GetOutdoorHeater(indoor).ToString()
                                End If

                            ElseIf itemValue.ToLower().StartsWith("generic") Then
                                itemValue = itemValue.Substring(7)
                                If itemValue.ToLower().StartsWith("interfacecoefficient") Then
                                    fields(indoorCount) = coefCalculater.GetGroupInterfaceCoefficient(indoor).ToString()
                                ElseIf itemValue.ToLower().StartsWith("coefficientequality") Then
                                    fields(indoorCount) = coefCalculater.GetGroupCoefficientEquality(indoor).ToString()
                                End If

                            End If

                        ElseIf itemValue.ToLower().StartsWith("capacity") Then
                            itemValue = itemValue.Substring(8)

                            ' The indoor capacity record is looked up by model type and capacity
                            ' number. When none is found, the slot keeps its split text.
                            indoorCap = Me.EquipmentEntity.GetIndoorCapacity(CInt(indoor.ModelType), indoor.CapacityNo)
                            If (indoorCap IsNot Nothing) Then
                                fields(indoorCount) = ReflectionUtils.GetPropertyValue(itemValue, indoorCap).ToString()
                            End If

                        Else     'Indoor的属性
                            ' Any other name is read by reflection as a property of the indoor
                            ' unit.
                            fields(indoorCount) = ReflectionUtils.GetPropertyValue(itemValue, indoor).ToString()
                        End If


                        If (subItemValue IsNot Nothing) AndAlso (subItemValue.Length > 1) Then
                            ManufactureParameter(subItemValue(1), fields(indoorCount), format.SubValue)
                            If String.Equals(subItemValue(1).ToLower(), "format") Then
                                GlobalizeParameter(format.Type, fields(indoorCount), format.SubValue(0))
                            Else
                                GlobalizeParameter(format.Type, fields(indoorCount))
                            End If
                        Else
                            GlobalizeParameter(format.Type, fields(indoorCount))
                        End If

                    Next indoorCount
                    ' One formatted record is written for each indoor unit that passed the
                    ' filters.
                    contentValue = String.Format(template.GetTemplateValue(FormatAreas.Content, "-1"), fields)
                    sw.Write(contentValue.Replace("\t", vbCrLf))
                Next indoor

                'End
                sw.Write(template.GetTemplateValue(FormatAreas.OutputEnd, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 输出外机信息Csv文件
        ''' </summary>
        Private Sub OutputCsvOutdoorFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Encoding = template.Encoding
            If TypeOf Encoding Is UTF8Encoding Then Encoding = New UTF8Encoding(False)
            Using sw As StreamWriter = New StreamWriter(filePath, False, Encoding)
                'Header
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                'Start
                sw.Write(template.GetTemplateValue(FormatAreas.OutputStart, "-1"))

                'Content
                If Me.Settings Is Nothing Then Exit Sub
                ' Options follow the source type after commas. Element 1 may be "parentonly", and
                ' the whole array goes to MakeOutputOutdoorList, which inserts placeholder units
                ' only when one element is exactly "dummy".
                Dim subValue As String() = Nothing
                If template.SourceType.IndexOf(",") > 0 Then
                    subValue = template.SourceType.Split(","c)
                End If

                '外机变更处理
                Dim outdoorUnitNo As New Dictionary(Of Integer, Integer)
                Dim outdoors As New List(Of OutdoorSetting)
                ' The list is built from settings and equipment data, not read directly from
                ' OutdoorSettings. It includes combined-model entries, entries derived from indoor
                ' units, and the renumbering around placeholders.
                outdoors.AddRange(MakeOutputOutdoorList(subValue))

                Dim outdoorCount As Integer

                Dim contentTitle As String
                Dim contentValue As String
                Dim fields As String()
                Dim format As FormatEntity
                Dim itemValue As String
                Dim subItemValue As String()

                Dim outdoor As OutdoorSetting
                Dim coefCalculater As CoefficientCalculater
                Dim outdoorCap As OutdoorCapacity
                For Each outdoor In outdoors
                    ' Disabled units are skipped before numbering, so they take no extension
                    ' number.
                    If outdoor.FileWrite <> Permissions.Enable Then Continue For

                    '只输出主机处理
                    If (outdoorUnitNo.ContainsKey(outdoor.Server)) Then
                        ' A running count of each server's enabled units is kept. It is advanced
                        ' before the parentonly filter, so skipped non-parents still use numbers:
                        ' parent, child, parent on one server gives the parents counts 1 and 3.
                        outdoorUnitNo(outdoor.Server) += 1
                    Else
                        outdoorUnitNo.Add(outdoor.Server, 1)
                    End If

                    ' With the "parentonly" option, only parent outdoor units produce rows.
                    If (subValue IsNot Nothing) AndAlso (subValue(1).ToLower().StartsWith("parentonly")) AndAlso (Not outdoor.IsParent) Then
                        Continue For
                    End If

                    contentTitle = template.GetTemplateValue(FormatAreas.Content, "-1")
                    fields = contentTitle.Split(New Char() {"{"c})
                    For outdoorCount = 0 To fields.Length - 1
                        format = template.GetTemplate(FormatAreas.Format, outdoorCount.ToString())
                        If (format Is Nothing) Then Continue For

                        itemValue = format.Value
                        subItemValue = Nothing
                        If (itemValue.IndexOf(",") > 0) Then
                            subItemValue = itemValue.Split(","c)
                            itemValue = subItemValue(0)
                        End If 'If (itemValue.IndexOf(",") > 0) Then

                        If (String.IsNullOrEmpty(itemValue)) Then
                            fields(outdoorCount) = String.Empty

                        ElseIf itemValue.ToLower().StartsWith("const") Then     '常量（输出值）
                            fields(outdoorCount) = itemValue.Substring(5)

                        ElseIf (itemValue.ToLower().StartsWith("unitserialno")) Then
                            ' "unitserialno" outputs the unit's No after MakeOutputOutdoorList has
                            ' renumbered the list.
                            fields(outdoorCount) = outdoor.No.ToString()
                        ElseIf (itemValue.ToLower().StartsWith("extensionunitno")) Then
                            If Me.Settings.SystemSetting.IntegrationServer <> Permissions.Disable Then
                                ' Like the indoor case, the server goes in the high byte
                                ' (server*256, or (server+1)*256 when the integration server is
                                ' disabled). The low part is the unit's running count on its
                                ' server, not its No.
                                fields(outdoorCount) = (outdoor.Server * 256 + outdoorUnitNo.Item(outdoor.Server)).ToString()
                            Else
                                fields(outdoorCount) = ((outdoor.Server + 1) * 256 + outdoorUnitNo.Item(outdoor.Server)).ToString()
                            End If 'If Settings.SystemSetting.IntegrationServer Then

                        ElseIf itemValue.ToLower().StartsWith("server") OrElse _
                            itemValue.ToLower().StartsWith("interfaceno") OrElse _
                            itemValue.ToLower().StartsWith("lineaddress") OrElse _
                            itemValue.ToLower().StartsWith("modelno") Then     'Outdoor的属性
                            ' For these four properties, a first SubValue starting with "map"
                            ' makes custom units output "0" instead of the property value.
                            If format.SubValue.Count > 0 AndAlso format.SubValue(0).ToLower.StartsWith("map") AndAlso outdoor.IsCustom Then
                                fields(outdoorCount) = "0"
                            Else
                                fields(outdoorCount) = ReflectionUtils.GetPropertyValue(itemValue, outdoor).ToString()
                            End If

                        ElseIf itemValue.ToLower().StartsWith("powermeterchannel") Then 'Power
                            ' Unlike the indoor writer, every outdoor unit has its power meter
                            ' channel mapped, whether or not it is a parent.
                            fields(outdoorCount) = Me.Settings.GetChannelSerialNo(outdoor.PowerMeterChannel, IOFunctions.PowerMeter).ToString()

                        ElseIf itemValue.ToLower().StartsWith("calculate") Then
                            itemValue = itemValue.Substring(9)

                            coefCalculater = New CoefficientCalculater(Settings, EquipmentEntity)

                            ' The case heater calculation takes the modifier element as an
                            ' argument when one is present, otherwise an empty string.
                            If itemValue.ToLower().StartsWith("caseheater") Then
                                If subItemValue IsNot Nothing AndAlso subItemValue.Length >= 2 Then
                                    fields(outdoorCount) = coefCalculater.GetCaseHeater(outdoor, subItemValue(1)).ToString()
                                Else
                                    fields(outdoorCount) = coefCalculater.GetCaseHeater(outdoor, String.Empty).ToString()
                                End If

                            End If

                        ElseIf itemValue.ToLower().StartsWith("capacity") Then
                            itemValue = itemValue.Substring(8)

                            ' The outdoor capacity record is found by unit type and capacity
                            ' number, and the rest of the name is read from it.
                            outdoorCap = Me.EquipmentEntity.GetOutdoorCapacity(CInt(outdoor.UnitType), outdoor.CapacityNo)
                            fields(outdoorCount) = ReflectionUtils.GetPropertyValue(itemValue, outdoorCap).ToString()

                        Else     'StandardOutdoor的属性
                            ' Any other name is read by reflection as a property of the outdoor
                            ' entry.
                            fields(outdoorCount) = ReflectionUtils.GetPropertyValue(itemValue, outdoor).ToString()
                        End If

                        If (subItemValue IsNot Nothing) AndAlso (subItemValue.Length > 1) Then
                            ManufactureParameter(subItemValue(1), fields(outdoorCount), format.SubValue)
                            If String.Equals(subItemValue(1).ToLower(), "format") Then
                                GlobalizeParameter(format.Type, fields(outdoorCount), format.SubValue(0))
                            Else
                                GlobalizeParameter(format.Type, fields(outdoorCount))
                            End If
                        Else
                            GlobalizeParameter(format.Type, fields(outdoorCount))
                        End If

                    Next outdoorCount
                    contentValue = String.Format(template.GetTemplateValue(FormatAreas.Content, "-1"), fields)
                    sw.Write(contentValue.Replace("\t", vbCrLf))

                Next outdoor

                'End
                sw.Write(template.GetTemplateValue(FormatAreas.OutputEnd, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 输出中继信息Csv文件
        ''' </summary>
        Private Sub OutputCsvInterfaceFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Encoding = template.Encoding
            If TypeOf Encoding Is UTF8Encoding Then Encoding = New UTF8Encoding(False)
            Using sw As StreamWriter = New StreamWriter(filePath, False, Encoding)
                'Header
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                'Start
                sw.Write(template.GetTemplateValue(FormatAreas.OutputStart, "-1"))

                'Content
                If Me.Settings Is Nothing Then Exit Sub
                ' Element 1 of the options picks the interface family (tcs, dio or pulse). For
                ' dio, element 2 picks input or output channels.
                Dim subValue As String() = Nothing
                If template.SourceType.IndexOf(",") > 0 Then
                    subValue = template.SourceType.Split(","c)
                End If 'If (template.SourceType.IndexOf(",") > 0) Then

                ' The serial number starts at 1 and is shared by every server, interface and
                ' channel. It advances only when a row is written.
                Dim serialNo As Integer = 1
                Dim interfaces As List(Of RelayInterface)
                Dim server As ServerSetting
                Dim serverIndex As Integer
                Dim interfaceIndex As Integer
                Dim channelIndex As Integer
                Dim itemIndex As Integer
                Dim status As String
                Dim interface_ As RelayInterface
                Dim relayChannel As Channel
                Dim channelCount As Integer
                Dim contentTitle As String
                Dim contentValue As String
                Dim itemAry As String()
                Dim format As FormatEntity
                Dim itemValue As String
                Dim subItemValue As String()
                Dim channelLength As Integer
                Dim extensionNo As Integer
                ' Server index 0 is skipped unless IntegrationServer is Disable. When it is
                ' Disable, the loop stops after index 0; when it is Enable, servers 1 up to
                ' GatewayCount are written. Any other value skips index 0 and stops at index 1, so
                ' nothing is written.
                For serverIndex = 0 To Me.Settings.ServerSettings.Count - 1
                    If (serverIndex = 0) AndAlso (Me.Settings.SystemSetting.IntegrationServer <> Permissions.Disable) Then Continue For
                    If (Me.Settings.SystemSetting.IntegrationServer <> Permissions.Enable AndAlso serverIndex <> 0) OrElse (serverIndex > Me.Settings.SystemSetting.GatewayCount) Then Exit For

                    server = Me.Settings.ServerSettings(serverIndex)
                    interfaces = New List(Of RelayInterface)
                    channelLength = 0
                    status = String.Empty
                    ' Interfaces of the chosen family are collected per server. Without a
                    ' recognized option the list stays empty and the server writes no rows.
                    If (subValue IsNot Nothing) AndAlso (subValue(1).ToLower.StartsWith("tcs")) Then
                        For interfaceIndex = 0 To server.TcsNetCount - 1
                            interfaces.Add(server.TcsNetInterface(interfaceIndex))
                        Next 'For interfaceIndex = 0 To Server.TcsNetCount - 1
                    ElseIf (subValue IsNot Nothing) AndAlso (subValue(1).ToLower.StartsWith("dio")) Then
                        If subValue.Length >= 3 Then
                            status = subValue(2)
                        End If 'If (subValue.Length >= 3) Then
                        ' channelLength removes the excluded half from the channels-per-interface
                        ' count used for extension numbers: 4 for input, 8 for output, 0
                        ' otherwise.
                        If status.ToLower.StartsWith("input") Then
                            channelLength = 4
                        ElseIf status.ToLower.StartsWith("output") Then
                            channelLength = 8
                        End If
                        For interfaceIndex = 0 To server.DigitalIOCount - 1
                            interfaces.Add(server.DigitalIOInterface(interfaceIndex))
                        Next 'For interfaceIndex = 0 To Server.DigitalIOCount - 1
                    ElseIf (subValue IsNot Nothing) AndAlso (subValue(1).ToLower.StartsWith("pulse")) Then
                        For interfaceIndex = 0 To server.PulseCount - 1
                            interfaces.Add(server.PulseInterface(interfaceIndex))
                        Next 'For interfaceIndex = 0 To Server.PulseCount - 1
                    End If

                    ' Rows are written per interface, then per channel, in index order.
                    For interfaceIndex = 0 To interfaces.Count - 1
                        interface_ = interfaces(interfaceIndex)
                        For channelIndex = 0 To interface_.Channels.Length - 1
                            relayChannel = interface_.Channels(channelIndex)
                            ' Unassigned channels are skipped and take no serial number.
                            If relayChannel.IOFunction = IOFunctions.Null Then Continue For
                            ' The input option keeps channel indices 0 to 7, and the output option
                            ' keeps index 8 and above.
                            If status.ToLower.StartsWith("input") AndAlso channelIndex >= 8 Then Continue For
                            If status.ToLower.StartsWith("output") AndAlso channelIndex < 8 Then Continue For

                            contentTitle = template.GetTemplateValue(FormatAreas.Content, "-1")
                            itemAry = contentTitle.Split(New Char() {"{"c})
                            For itemIndex = 0 To itemAry.Length - 1
                                format = template.GetTemplate(FormatAreas.Format, itemIndex.ToString())
                                If format Is Nothing Then Continue For

                                itemValue = format.Value
                                subItemValue = Nothing
                                If (itemValue.IndexOf(",") > 0) Then
                                    subItemValue = itemValue.Split(","c)
                                    itemValue = subItemValue(0)
                                End If 'If (itemValue.IndexOf(",") > 0) Then
                                If (String.IsNullOrEmpty(itemValue)) Then
                                    itemAry(itemIndex) = String.Empty
                                ElseIf itemValue.ToLower().StartsWith("const") Then     '常量（输出值）
                                    itemAry(itemIndex) = itemValue.Substring(5)
                                ElseIf (itemValue.ToLower().StartsWith("serialno")) Then
                                    itemAry(itemIndex) = serialNo.ToString()
                                ElseIf (itemValue.ToLower().StartsWith("extensionno")) Then
                                    ' For example, with 12 channels and output status there are 4
                                    ' channels per interface, so interface 2 at channel index 9
                                    ' gives (2-1)*4+9+1 = 14. The server part is then added as in
                                    ' the unit writers.
                                    channelCount = interface_.Channels.Length - channelLength
                                    extensionNo = (interface_.InterfaceNo - 1) * channelCount + channelIndex + 1
                                    'Interface属性
                                    If Me.Settings.SystemSetting.IntegrationServer <> Permissions.Disable Then
                                        itemAry(itemIndex) = (serverIndex * 256 + extensionNo).ToString()
                                    Else
                                        itemAry(itemIndex) = ((serverIndex + 1) * 256 + extensionNo).ToString()
                                    End If 'If Settings.SystemSetting.IntegrationServer Then
                                ElseIf (itemValue.ToLower().StartsWith("interfaceno")) Then
                                    itemAry(itemIndex) = interface_.InterfaceNo.ToString()
                                ElseIf (itemValue.ToLower().StartsWith("counterno")) Then
                                    ' The counter number is the 1-based channel position within
                                    ' its interface.
                                    itemAry(itemIndex) = (channelIndex + 1).ToString()
                                ElseIf (itemValue.ToLower().StartsWith("channel")) Then
                                    ' Removes "channel" and reads the rest as a property of the
                                    ' current channel.
                                    itemValue = itemValue.Substring(7)
                                    'Channel属性
                                    itemAry(itemIndex) = ReflectionUtils.GetPropertyValue(itemValue, relayChannel).ToString()
                                End If 'If (String.IsNullOrEmpty(itemValue)) Then
                                If (subItemValue IsNot Nothing) AndAlso (subItemValue.Length > 1) Then
                                    ManufactureParameter(subItemValue(1), itemAry(itemIndex), format.SubValue)
                                    If String.Equals(subItemValue(1).ToLower(), "format") Then
                                        GlobalizeParameter(format.Type, itemAry(itemIndex), format.SubValue(0))
                                    Else
                                        GlobalizeParameter(format.Type, itemAry(itemIndex))
                                    End If
                                Else
                                    GlobalizeParameter(format.Type, itemAry(itemIndex))
                                End If
                            Next itemIndex
                            ' One row is written for each channel that passed the filters.
                            contentValue = String.Format(template.GetTemplateValue(FormatAreas.Content, "-1"), itemAry)
                            sw.Write(contentValue.Replace("\t", vbCrLf))
                            ' Incremented only here, so serial numbers stay consecutive over the
                            ' rows actually written.
                            serialNo += 1
                        Next channelIndex
                    Next interfaceIndex
                Next serverIndex

                'End
                sw.Write(template.GetTemplateValue(FormatAreas.OutputEnd, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 输出所有者信息Csv文件
        ''' </summary>
        Private Sub OutputCsvOwnerFile(ByVal filePath As String, ByVal template As TemplateEntity)
            Encoding = template.Encoding
            If TypeOf Encoding Is UTF8Encoding Then Encoding = New UTF8Encoding(False)
            Using sw As StreamWriter = New StreamWriter(filePath, False, Encoding)
                'Header
                sw.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))

                'Start
                sw.Write(template.GetTemplateValue(FormatAreas.OutputStart, "-1"))

                'Content
                If Me.Settings Is Nothing Then Exit Sub
                Dim subValue As String() = Nothing
                If template.SourceType.IndexOf(",") > 0 Then
                    subValue = template.SourceType.Split(","c)
                End If 'If (template.SourceType.IndexOf(",") > 0) Then

                Dim indoorCount As Integer
                Dim contentTitle As String
                Dim contentValue As String
                Dim fields As String()
                Dim format As FormatEntity
                Dim itemValue As String
                Dim subItemValue As String()

                ' With "owner,indoor" the rows come from the sorted indoor units; otherwise there
                ' is one row per demand entry. "parentonly" is read from element 2 in the indoor
                ' form.
                If (subValue IsNot Nothing) AndAlso (subValue(1).ToLower.StartsWith("indoor")) Then
                    Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList()
                    indoors.Sort()
                    Dim indoor As IndoorSetting
                    For Each indoor In indoors
                        If indoor.FileWrite <> Permissions.Enable Then Continue For

                        ' The parentonly option here sits in the third element, after "indoor".
                        If (subValue.Length >= 3) AndAlso (subValue(2).ToLower.StartsWith("parentonly")) AndAlso (Not indoor.IsParent) Then
                            Continue For
                        End If 'If (subValue.Length >= 3) AndAlso (subValue(2).ToLower.StartsWith("parentonly")) AndAlso (Not Indoor.IsParent) Then

                        ' DemandNo is read through the ZoneComponent type. Units with DemandNo 0
                        ' produce no row.
                        If DirectCast(indoor, ZoneComponent).DemandNo <> 0 Then
                            contentTitle = template.GetTemplateValue(FormatAreas.Content, "-1")
                            fields = contentTitle.Split(New Char() {"{"c})
                            For indoorCount = 0 To fields.Length - 1
                                format = template.GetTemplate(FormatAreas.Format, indoorCount.ToString())
                                If (format Is Nothing) Then Continue For

                                itemValue = format.Value
                                subItemValue = Nothing
                                If (itemValue.IndexOf(",") > 0) Then
                                    subItemValue = itemValue.Split(","c)
                                    itemValue = subItemValue(0)
                                End If 'If (itemValue.IndexOf(",") > 0) Then

                                If (String.IsNullOrEmpty(itemValue)) Then
                                    fields(indoorCount) = String.Empty
                                ElseIf itemValue.ToLower().StartsWith("const") Then     '常量（输出值）
                                    fields(indoorCount) = itemValue.Substring(5)
                                ElseIf (itemValue.ToLower().StartsWith("unitserialno")) Then
                                    fields(indoorCount) = indoor.ModelID.ToString()
                                Else
                                    fields(indoorCount) = ReflectionUtils.GetPropertyValue(itemValue, indoor).ToString()
                                End If

                                If (subItemValue IsNot Nothing) AndAlso (subItemValue.Length > 1) Then
                                    ManufactureParameter(subItemValue(1), fields(indoorCount), format.SubValue)
                                    If String.Equals(subItemValue(1).ToLower(), "format") Then
                                        GlobalizeParameter(format.Type, fields(indoorCount), format.SubValue(0))
                                    Else
                                        GlobalizeParameter(format.Type, fields(indoorCount))
                                    End If
                                Else
                                    GlobalizeParameter(format.Type, fields(indoorCount))
                                End If

                            Next indoorCount
                            contentValue = String.Format(template.GetTemplateValue(FormatAreas.Content, "-1"), fields)
                            sw.Write(contentValue.Replace("\t", vbCrLf))
                        End If 'If Indoor.DemandNo <> 0 Then
                    Next indoor
                Else
                    Dim demand As DemandEntity
                    ' In the demand form every mapped field is read by reflection from the demand.
                    ' "const" and empty source names get no special handling here.
                    For Each demand In Me.Settings.DemandCollection.Demands
                        contentTitle = template.GetTemplateValue(FormatAreas.Content, "-1")
                        fields = contentTitle.Split(New Char() {"{"c})
                        For indoorCount = 0 To fields.Length - 1
                            format = template.GetTemplate(FormatAreas.Format, indoorCount.ToString())
                            If (format Is Nothing) Then Continue For

                            itemValue = format.Value
                            subItemValue = Nothing
                            If (itemValue.IndexOf(",") > 0) Then
                                subItemValue = itemValue.Split(","c)
                                itemValue = subItemValue(0)
                            End If 'If (itemValue.IndexOf(",") > 0) Then

                            ' The property name is the part before any comma; modifiers are
                            ' applied below as in the other writers.
                            fields(indoorCount) = ReflectionUtils.GetPropertyValue(itemValue, demand).ToString()

                            If (subItemValue IsNot Nothing) AndAlso (subItemValue.Length > 1) Then
                                ManufactureParameter(subItemValue(1), fields(indoorCount), format.SubValue)
                                If String.Equals(subItemValue(1).ToLower(), "format") Then
                                    GlobalizeParameter(format.Type, fields(indoorCount), format.SubValue(0))
                                Else
                                    GlobalizeParameter(format.Type, fields(indoorCount))
                                End If
                            Else
                                GlobalizeParameter(format.Type, fields(indoorCount))
                            End If
                        Next indoorCount
                        contentValue = String.Format(template.GetTemplateValue(FormatAreas.Content, "-1"), fields)
                        sw.Write(contentValue.Replace("\t", vbCrLf))
                    Next demand

                End If

                'End
                sw.Write(template.GetTemplateValue(FormatAreas.OutputEnd, "-1"))
            End Using
        End Sub

        ''' <summary>
        ''' 输出定义文件
        ''' </summary>
        Private Sub OutputDefFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' Only the "copy" source type produces a definition file. Any other source type writes
            ' nothing.
            If template.SourceType.ToLower.StartsWith("copy") Then
                Me.OutputDefCopyFile(filePath, template)
            End If 'If template.SourceType.ToLower.StartsWith("copy") Then
        End Sub

        ''' <summary>
        ''' 输出定义文件
        ''' </summary>
        Private Sub OutputDefCopyFile(ByVal filePath As String, ByVal template As TemplateEntity)
            If Me.Settings Is Nothing Then Exit Sub

            ' nameStart is the index after the last backslash. Only the file name part is
            ' formatted, so "Code_{0}.def" with CodeFileLanguage X becomes "Code_X.def", and the
            ' folder part is left unchanged.
            Dim nameStart As Integer = filePath.LastIndexOf("\"c) + 1
            If filePath.IndexOf("{"c, nameStart) >= 0 Then
                filePath = filePath.Substring(0, nameStart) & String.Format(filePath.Substring(nameStart), Me.Settings.SystemSetting.CodeFileLanguage)
            End If 'filePath.IndexOf("{") >= 0 Then

            Encoding = template.Encoding

            '定义语言版本对应读取
            Dim sourceFile As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.SourceFile, "-1"))
            If sourceFile.IndexOf("{"c) >= 0 Then
                sourceFile = String.Format(sourceFile, Me.Settings.SystemSetting.CodeFileLanguage)
            End If
            'End

            If File.Exists(sourceFile) Then
                ' An existing output file is overwritten. A missing source file writes nothing and
                ' raises no error.
                File.Copy(sourceFile, filePath, True)
            End If
        End Sub

        ''' <summary>
        ''' 造出外机列表
        ''' </summary>
        ''' <returns>外机数组</returns>
        Private Function MakeOutputOutdoorList(ByVal conditions As IList(Of String)) As OutdoorSetting()
            ' Works on Clone results of the stored outdoor settings, and all later inserts and
            ' renumbering apply to this list only.
            Dim allOutdoors As New List(Of OutdoorSetting)
            For Each outdoor As OutdoorSetting In Me.Settings.OutdoorSettings
                allOutdoors.Add(outdoor.Clone())
            Next outdoor   '消除标准外机的系列号，否则外机的系列号会出现错位

            Dim changes As Integer = 0
            Dim outdoor_ As OutdoorSetting
            Dim capacity As OutdoorCapacity
            Dim combineOutdoor As OutdoorSetting
            ' VB evaluates the For bound once, so only the original entries are visited while the
            ' list grows. changes skips the inserted entries: if A has two combined models, A's
            ' copy goes to index 1, changes becomes 1, and the next pass reads B at index 2.
            For unitCount As Integer = 0 To allOutdoors.Count - 1
                outdoor_ = allOutdoors(unitCount + changes)
                capacity = Me.EquipmentEntity.GetOutdoorCapacity(outdoor_.UnitType, outdoor_.CapacityNo)
                ' The original entry stands for the first combined model. Each further model
                ' becomes a copy placed right after it, with No = original No + position, ParentID
                ' = original No and ModelNo = position + 1. For No 4 with three models, copies get
                ' No 5 and 6 and ModelNo 2 and 3.
                For combineCount As Integer = 1 To capacity.CombinedModel.Count - 1
                    combineOutdoor = outdoor_.Clone()
                    combineOutdoor.No = outdoor_.No + combineCount
                    combineOutdoor.ParentID = outdoor_.No
                    combineOutdoor.ModelNo = combineCount + 1
                    combineOutdoor.ModelName = capacity.CombinedModel(combineCount)
                    allOutdoors.Insert(unitCount + changes + combineCount, combineOutdoor)
                Next combineCount
                ' The offset grows by the number of copies inserted for this unit.
                If capacity.CombinedModel.Count > 1 Then changes += capacity.CombinedModel.Count - 1
            Next unitCount

            Dim indoorCap As IndoorCapacity
            ' Each enabled indoor unit that is not multi adds an outdoor entry built from its
            ' indoor and outdoor capacity. These entries are placed after all real outdoor units
            ' and take their numbers from the indoor unit's outdoor fields.
            For Each indoor As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList()
                If indoor.FileWrite <> Permissions.Enable Then Continue For

                If indoor.IsMulti Then Continue For

                indoorCap = Me.EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
                ' The outdoor capacity is chosen by the indoor unit's UnitType and the OutdoorNo
                ' from its indoor capacity record.
                capacity = Me.EquipmentEntity.GetOutdoorCapacity(indoor.UnitType, indoorCap.OutdoorNo)
                outdoor_ = New OutdoorSetting(indoor, indoorCap, capacity)
                outdoor_.No = indoor.OutdoorUnitNo
                outdoor_.LocalSerialNo = indoor.OutdoorLocalSerialNo
                outdoor_.IndoorSerialNo = indoor.ModelID
                allOutdoors.Add(outdoor_)

            Next indoor

            ' Keys join the server and interface numbers as text (server 1, interface 2 gives
            ' "12"). Each value counts the standard units on that pair. Custom and generic units
            ' only ensure the key exists, so a value of 0 means the pair has custom or generic
            ' units only.
            Dim custom As New Dictionary(Of String, Integer)
            Dim customKey As String
            For Each outdoor As OutdoorSetting In allOutdoors
                customKey = outdoor.Server.ToString() & outdoor.InterfaceNo.ToString()
                If outdoor.IsCustom OrElse outdoor.IsGeneric Then
                    If Not custom.ContainsKey(customKey) Then custom.Add(customKey, 0)
                Else
                    If Not custom.ContainsKey(customKey) Then
                        custom.Add(customKey, 1)
                    Else : custom(customKey) += 1
                    End If
                End If
            Next outdoor

            Dim outdoorList As New List(Of OutdoorSetting)
            Dim dummy As OutdoorSetting
            Dim minPos As Integer
            Dim minNo As Integer
            For Each key As String In custom.Keys
                ' Each pair with no standard unit gets a placeholder outdoor entry on that server
                ' and interface, with line address 1, model number 1, enabled and no parent. The
                ' key is read back as its first character for the server and its second for the
                ' interface.
                If custom(key) = 0 Then
                    dummy = New OutdoorSetting()
                    dummy.Server = Integer.Parse(key.Substring(0, 1))
                    dummy.InterfaceNo = Integer.Parse(key.Substring(1, 1))
                    dummy.LineAddress = 1
                    dummy.UnitType = UnitTypes.D7SeriesOutdoor
                    dummy.ModelName = "MMY-MAP0501HT8"
                    dummy.CombinatedModel = "Outdoor1"
                    dummy.ModelNo = 1
                    dummy.FileWrite = Permissions.Enable
                    dummy.ParentID = 0

                    ' The scan finds the lowest No among custom or generic units on the same
                    ' server, on any interface, and remembers its list position. A minNo of 0
                    ' means none has been found yet.
                    minNo = 0
                    minPos = 0
                    Dim outdoor As OutdoorSetting
                    For index As Integer = 0 To allOutdoors.Count - 1
                        outdoor = allOutdoors(index)
                        If outdoor.Server = dummy.Server Then
                            If outdoor.IsCustom OrElse outdoor.IsGeneric Then
                                If outdoor.No < minNo OrElse minNo = 0 Then
                                    minNo = outdoor.No
                                    minPos = index
                                End If
                            End If
                        End If
                    Next index

                    ' The placeholder takes the number just below that minimum. Every standard
                    ' entry numbered at or above it moves up by one, and so does every ParentID at
                    ' or above it, so parent links follow the shifted numbers.
                    dummy.No = minNo - 1
                    For Each item As OutdoorSetting In allOutdoors
                        If Not item.IsCustom AndAlso Not item.IsGeneric Then
                            If Not outdoorList.Contains(item) Then
                                If item.No >= dummy.No Then
                                    DirectCast(item, OutdoorSetting).No += 1
                                End If
                                If item.ParentID >= dummy.No Then
                                    DirectCast(item, OutdoorSetting).ParentID += 1
                                End If
                            End If
                        End If
                    Next item

                    ' Placeholders already made for earlier pairs on the same server move down by
                    ' one, keeping them below the newly inserted number.
                    For Each custom_ As OutdoorSetting In outdoorList
                        If dummy.Server = custom_.Server Then
                            DirectCast(custom_, OutdoorSetting).No -= 1
                        End If
                    Next custom_

                    ' The placeholder joins the returned list, at the position of that
                    ' lowest-numbered custom unit, only when the options contain exactly "dummy".
                    ' Without that option the renumbering still applies.
                    If (conditions IsNot Nothing AndAlso conditions.Contains("dummy")) Then
                        allOutdoors.Insert(minPos, dummy)
                    End If
                    outdoorList.Add(dummy)
                End If 'If custom(key) = 0 Then
            Next key

            ' Returns the expanded outdoor units, then the indoor-derived entries, with any
            ' placeholders inserted among them.
            Return allOutdoors.ToArray()
        End Function

    End Class 'WebBasedFileManager
End Namespace
