' Writes a folder of configuration files, one per template in the template collection, choosing a
' writer first by file extension and then by the leading word of the template's SourceType. Five
' of the writers (setting, indoor, outdoor, owner and defno) share one pattern: they write the
' Header and Title areas, split the Format area on '{' to size an array of field values, and fill
' each slot i from the Master entry keyed "i". Each slot then passes through ManufactureParameter
' and GlobalizeParameter, the array is fed to String.Format, and the Footer is written. Values
' come from Settings and EquipmentEntity, often by reflection on a property named in the template.
' The interface, binary report, copy and TccLink writers depart from this pattern, and every
' writer reassigns the inherited Encoding before it opens its file.
Imports System.Text
Imports PSC.Framework.Collections
Imports Midarel.SFC.Data
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.Utility

Namespace Manager

	''' <summary>
	''' Apart from the inherited Encoding property, which each writer overwrites, the writers keep
	''' their working state in locals, so the order in which templates are processed does not change
	''' what any one file contains.
	''' </summary>
	Public Class CompliantFileManager
		Inherits AbstractFileManager

		''' <summary>
		''' All three arguments go straight to the base constructor; the writers below read
		''' Settings, EquipmentEntity and TemplateCollection through the base class.
		''' </summary>
		Public Sub New(ByVal settings As Midarel.Entity.Settings, ByVal equipmentEntity As Midarel.Entity.EquipmentEntity, ByVal templateCollection As Midarel.Entity.TemplateCollection)
			MyBase.New(settings, equipmentEntity, templateCollection)
		End Sub

		''' <summary>
		''' Each template produces at most one file, named by its FileName, inside folder.
		''' Extensions are compared lower-cased, so "X.DEF" counts as ".def", and templates with any
		''' other extension are skipped without error. Templates run in collection order, and the
		''' text writers open their file with append set to False, so a later template with the same
		''' FileName replaces the earlier output.
		''' </summary>
		Public Overrides Sub OutputFiles(ByVal folder As String)
			For Each template As Midarel.Entity.TemplateEntity In TemplateCollection.Items
				Dim extension = IO.Path.GetExtension(template.FileName).ToLowerInvariant()

				Select Case extension
					Case ".def"
						' The .def and .de_ paths are joined with a literal backslash, while .prm
						' uses Path.Combine; both give folder\FileName when folder has no trailing
						' separator.
						OutputDefFile(String.Format("{0}\{1}", folder, template.FileName), template)
					Case ".de_"
						OutputDeuFile(String.Format("{0}\{1}", folder, template.FileName), template)
					Case ".prm"
						OutputPrmFile(IO.Path.Combine(folder, template.FileName), template)
				End Select
			Next
		End Sub

#Region "Output Def File"

		''' <summary>
		''' Tests run top to bottom, case-insensitively, and the first matching prefix wins. The
		''' rest of SourceType may carry comma-separated options such as "indoor,parentonly", which
		''' the chosen writer parses itself. A SourceType that matches none of the prefixes writes
		''' no file.
		''' </summary>
		Private Sub OutputDefFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			If template.SourceType.StartsWith("setting", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDefSettingFile(filePath, template)
			ElseIf template.SourceType.StartsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDefIndoorFile(filePath, template)
			ElseIf template.SourceType.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDefOutdoorFile(filePath, template)
			ElseIf template.SourceType.StartsWith("interface", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDefInterfaceFile(filePath, template)
			ElseIf template.SourceType.StartsWith("owner", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDefOwnerFile(filePath, template)
			ElseIf template.SourceType.StartsWith("defno", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDefNoFile(filePath, template)
			ElseIf template.SourceType.StartsWith("version", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDefVersionFile(filePath, template)
			ElseIf template.SourceType.StartsWith("copy", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDefCopyFile(filePath, template)
			End If
		End Sub

		''' <summary>
		''' A .de_ template produces only the binary report, and only when its SourceType starts
		''' with "setting".
		''' </summary>
		Private Sub OutputDeuFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			If template.SourceType.StartsWith("setting", StringComparison.InvariantCultureIgnoreCase) Then
				OutputDeuReportFile(filePath, template)
			End If
		End Sub

		''' <summary>
		''' A .prm template is handled only when its SourceType begins with "TccLink", in any case.
		''' </summary>
		Private Sub OutputPrmFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			If template.SourceType.StartsWith("TccLink", StringComparison.InvariantCultureIgnoreCase) Then
				OutputTccLinkFile(filePath, template)
			End If
		End Sub

		''' <summary>
		''' Writes a single record built from system-wide settings. The Format area is split on '{'
		''' only to size the lines array: "{0},{1}\t" splits into three pieces, so slots 0 to 2
		''' exist. A slot with no Master entry keeps its raw split text, which String.Format ignores
		''' unless the format references that index.
		''' </summary>
		Private Sub OutputDefSettingFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			' A UTF-8 template encoding is replaced by a UTF8Encoding built without a byte-order
			' mark, so the file starts directly with the header text; other encodings are used as
			' given.
			Encoding = template.Encoding
			If TypeOf Encoding Is UTF8Encoding Then
				Encoding = New UTF8Encoding(False)
			End If
			Using sw As New IO.StreamWriter(filePath, False, Encoding)
				sw.Write(template.GetTemplateValue(FormatAreas.Header))
				sw.Write(template.GetTemplateValue(FormatAreas.Title))
				' Without Settings the file still exists and holds only Header and Title, because
				' Return leaves the Using block, which closes the writer before the Footer is
				' written.
				If Settings Is Nothing Then Return

				Dim formatString As String = template.GetTemplateValue(FormatAreas.Format)
				Dim lines() As String = formatString.Split("{"c)
				For i As Integer = 0 To lines.Length - 1
					Dim templateFormat As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Master, i.ToString())
					If templateFormat Is Nothing Then Continue For
					Dim templateSource As String = templateFormat.Value
					Dim subSourceLines() As String = Nothing
					' A Master value may read "source,modifier[,extra]". The part before the first
					' comma selects the value and the rest drives post-processing further down. A
					' comma at position 0 is not treated as a separator, so such a value is
					' matched whole.
					If templateSource.IndexOf(",") > 0 Then
						subSourceLines = templateSource.Split(","c)
						templateSource = subSourceLines(0)
					End If
					If String.IsNullOrEmpty(templateSource) Then
						lines(i) = String.Empty
					ElseIf templateSource.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
						' Literal text. "const" is five characters long, so "const12" yields "12".
						lines(i) = templateSource.Substring(5)
					ElseIf templateSource.StartsWith("contact", StringComparison.InvariantCultureIgnoreCase) Then
						Dim replaceString As String = String.Empty
						Dim setNo As Integer = -1
						' The set number follows the seven-character "contact" prefix, so
						' "contact2" reads Contacts(2). A suffix that does not parse leaves the
						' slot empty.
						If Integer.TryParse(templateSource.Substring(7), setNo) Then
							Dim isVisible As Boolean = False
							' A contact slot is shown only when it or any later contact is
							' non-empty, which keeps blank lines in the middle and drops trailing
							' ones. Example with Contacts = {"a","","b",""}: setNo 1 is visible
							' because index 2 is filled, so it writes just a newline; setNo 3
							' writes nothing.
							For j As Integer = setNo To Settings.SystemSetting.Contacts.Length - 1
								If Not String.IsNullOrEmpty(Settings.SystemSetting.Contacts(j)) Then
									isVisible = True
								End If
							Next
							' When every contact is empty, slot 0 is still emitted as a lone
							' newline, so at least one line is written for the contact section.
							If setNo = 0 AndAlso String.IsNullOrEmpty(String.Join("", Settings.SystemSetting.Contacts)) Then
								isVisible = True
							End If
							If isVisible Then
								replaceString = String.Format("{0}{1}", Settings.SystemSetting.Contacts(setNo), vbNewLine)
							End If
						End If
						lines(i) = replaceString
					ElseIf templateSource.StartsWith("floorname", StringComparison.InvariantCultureIgnoreCase) Then
						Dim value As String = String.Empty
						' Each floor becomes a "No,Name,1" row ending in a newline. The third
						' field is the constant 1 here, and likewise for tenant and area names.
						For Each s As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.FloorNames
							value = String.Format("{0}{1},{2},{3}{4}", value, s.No, s.Name, 1, vbNewLine)
						Next
						lines(i) = value
					ElseIf templateSource.StartsWith("tenantname", StringComparison.InvariantCultureIgnoreCase) Then
						Dim value As String = String.Empty
						For Each s As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.TenantNames
							value = String.Format("{0}{1},{2},{3}{4}", value, s.No, s.Name, 1, vbNewLine)
						Next
						lines(i) = value
					ElseIf templateSource.StartsWith("areaname", StringComparison.InvariantCultureIgnoreCase) Then
						Dim value As String = String.Empty
						For Each s As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.AreaNames
							value = String.Format("{0}{1},{2},{3}{4}", value, s.No, s.Name, 1, vbNewLine)
						Next
						lines(i) = value
					ElseIf templateSource.StartsWith("anbunname", StringComparison.InvariantCultureIgnoreCase) Then
						Dim value As String = String.Empty
						For Each s As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.MonthlyReportTenants
							' Monthly-report tenants put their TallyClassification, converted to
							' an integer, in the third field instead of the constant 1.
							value = String.Format("{0}{1},{2},{3}{4}", value, s.No, s.Name, Convert.ToInt32(CType(s.TallyClassification, Integer)), vbNewLine)
						Next
						lines(i) = value
					ElseIf templateSource.StartsWith("anbunmap", StringComparison.InvariantCultureIgnoreCase) Then
						Dim value As String = String.Empty
						' Builds a tenant-to-report map. Each tenant row is "No," followed by the
						' No of the first monthly-report tenant whose No equals the tenant's
						' MonthlyReportTenantNo, or by nothing if none matches. Example: tenant 3
						' mapped to report tenant 2 gives "3,2", while an unmapped tenant 4 gives
						' "4,".
						For Each s As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.TenantNames
							value = String.Format("{0}{1},", value, s.No.ToString())
							For Each a As Midarel.Entity.ZoneNameEntity In Settings.ZoneNameSetting.MonthlyReportTenants
								If s.MonthlyReportTenantNo = a.No Then
									value = String.Format("{0}{1}", value, a.No.ToString())
									Exit For
								End If
							Next
							value = String.Format("{0}{1}", value, vbNewLine)
						Next
						lines(i) = value
					ElseIf templateSource.StartsWith("contipaddress", StringComparison.InvariantCultureIgnoreCase) Then
						Dim s As Midarel.Entity.ServerSetting = Settings.ControllerSetting
						' Writes the controller's IP address as plain text; unlike the mail
						' fields, no newline is appended.
						lines(i) = s.IPAddress.ToString()
					ElseIf templateSource.StartsWith("localserver", StringComparison.InvariantCultureIgnoreCase) Then
						' Unlike the other sources, this one fills every slot from i to the end.
						' Slot i+j-1 gets "j,<compliant IP>" while j is within GatewayCount, and
						' is empty otherwise. Example with five slots, i = 2 and GatewayCount 2:
						' slots 2, 3 and 4 become "1,ip", "2,ip" and "". Later slots that have
						' their own Master entry are overwritten when the loop reaches them, and
						' only slot i goes through the post-processing below.
						For j As Integer = 1 To lines.Length - i
							lines(i + j - 1) = String.Empty
							If Settings.SystemSetting.GatewayCount >= j Then
								Dim s As Midarel.Entity.ServerSetting = Settings.CompliantSetting
								lines(i + j - 1) = String.Format("{0},{1}", j, s.IPAddress)
							End If
						Next
					ElseIf templateSource.StartsWith("levelname", StringComparison.InvariantCultureIgnoreCase) Then
						Dim name As String = String.Empty
						' Joins the names of the first three levels with commas, e.g. "A,B,C";
						' Levels must hold at least three entries.
						For j As Integer = 0 To 2
							name = String.Format("{0}{1}", name, Settings.LevelSetting.Levels(j).Name)
							If j < 2 Then name = String.Format("{0},", name)
						Next
						lines(i) = name
					ElseIf templateSource.StartsWith("ioipaddress", StringComparison.InvariantCultureIgnoreCase) Then
						' IOKitCount is looked up by reflection, so a SystemSetting without that
						' property leaves the slot unchanged. The count is written first and is
						' replaced by the first IO kit's IP only when it parses as a positive
						' integer, so a count of zero writes "0".
						Dim pInfo As System.Reflection.PropertyInfo = GetType(Midarel.Entity.SystemSetting).GetProperty("IOKitCount")
						If pInfo IsNot Nothing Then
							lines(i) = Convert.ToString(pInfo.GetValue(Settings.SystemSetting, Nothing), Globalization.CultureInfo.InvariantCulture)
							Dim gatewayCount As Integer
							If Integer.TryParse(lines(i), gatewayCount) AndAlso gatewayCount > 0 Then
								Dim s As Midarel.Entity.IOKitInterface = Settings.IOKitSettings(0)
								lines(i) = s.IPAddress.ToString()
							End If
						End If
					ElseIf templateSource.StartsWith("server", StringComparison.InvariantCultureIgnoreCase) Then
						' The source reads "server", then one digit, then a property name:
						' "server1ipaddress" gives serverNo 1 and property "ipaddress". Only a
						' single digit is read, so a server number above 9 cannot be addressed.
						templateSource = templateSource.Substring(6)
						Dim serverNo As Integer = Integer.Parse(templateSource.Substring(0, 1))
						templateSource = templateSource.Substring(1)

						' A server number beyond GatewayCount has no compliant server. Server 1's
						' IP address then falls back to the controller's, and any other property
						' or server gives an empty slot. Within range, every server number reads
						' the same CompliantSetting.
						If serverNo > Settings.SystemSetting.GatewayCount Then
							If serverNo = 1 AndAlso templateSource.StartsWith("ipaddress", StringComparison.InvariantCultureIgnoreCase) Then
								lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, Settings.ControllerSetting).ToString()
							Else
								lines(i) = String.Empty
							End If
						Else
							lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, Settings.CompliantSetting).ToString()
						End If
					ElseIf templateSource.StartsWith("levelsetting", StringComparison.InvariantCultureIgnoreCase) Then
						' "levelsetting" (12 characters) must be tested before "level", because it
						' also starts with "level". The remainder names a property of LevelSetting
						' itself.
						templateSource = templateSource.Substring(12)
						lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, Settings.LevelSetting).ToString()
					ElseIf templateSource.StartsWith("level", StringComparison.InvariantCultureIgnoreCase) Then
						' The source reads "level", then one digit, then a property: "level2name"
						' reads Name from LevelSetting.Items(2).
						templateSource = templateSource.Substring(5)
						Dim levelNo As Integer = Integer.Parse(templateSource.Substring(0, 1))
						templateSource = templateSource.Substring(1)
						lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, Settings.LevelSetting.Items(levelNo)).ToString()
					ElseIf templateSource.StartsWith("system", StringComparison.InvariantCultureIgnoreCase) Then
						' After "system" is stripped, the remainder names a SystemSetting
						' property. For "contacts", the last character is taken as an array index,
						' so "systemcontacts3" reads Contacts(3). Any other property must hold a
						' String, and an unknown property name gives an empty slot.
						templateSource = templateSource.Substring(6)
						Dim index As Integer = -1
						If templateSource.StartsWith("contacts", StringComparison.InvariantCultureIgnoreCase) Then
							index = Integer.Parse(templateSource.Substring(templateSource.Length - 1))
							templateSource = templateSource.Substring(0, templateSource.Length - 1)
						End If
						Dim pInfo As Reflection.PropertyInfo = GetType(Midarel.Entity.SystemSetting).GetProperty(templateSource)
						If pInfo IsNot Nothing Then
							If index >= 0 Then
								lines(i) = CType(pInfo.GetValue(Settings.SystemSetting, Nothing), String())(index)
							Else
								lines(i) = CType(pInfo.GetValue(Settings.SystemSetting, Nothing), String)
							End If
						Else
							lines(i) = String.Empty
						End If
					ElseIf templateSource.StartsWith("smtpaddress", StringComparison.InvariantCultureIgnoreCase) Then
						' Every mail field ends with a newline. SmtpServer and Pop3Server are cast
						' to MailServerSettingEntity to reach IPAddress and PortNumber.
						lines(i) = String.Format("{0}{1}", DirectCast(Settings.MailSetting.SmtpServer, Midarel.Entity.MailServerSettingEntity).IPAddress, vbNewLine)
					ElseIf templateSource.StartsWith("smtpport", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = String.Format("{0}{1}", DirectCast(Settings.MailSetting.SmtpServer, Midarel.Entity.MailServerSettingEntity).PortNumber.ToString(), vbNewLine)
					ElseIf templateSource.StartsWith("smtpauthentication", StringComparison.InvariantCultureIgnoreCase) Then
						' The authentication flag is 1 when POP-before-SMTP is enabled and 0
						' otherwise.
						Dim authentication As Integer = 0
						If Settings.MailSetting.PopBeforeSmtpCheck = True Then
							authentication = 1
						End If
						lines(i) = String.Format("{0}{1}", authentication.ToString(), vbNewLine)
					ElseIf templateSource.StartsWith("popaddress", StringComparison.InvariantCultureIgnoreCase) Then
						' Unless POP-before-SMTP is enabled, the POP address, port, user ID and
						' password are written empty, each still followed by a newline.
						lines(i) = String.Format("{0}{1}", If(Settings.MailSetting.PopBeforeSmtpCheck, DirectCast(Settings.MailSetting.Pop3Server, Midarel.Entity.MailServerSettingEntity).IPAddress, String.Empty), vbNewLine)
					ElseIf templateSource.StartsWith("popport", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = String.Format("{0}{1}", If(Settings.MailSetting.PopBeforeSmtpCheck = False, String.Empty, DirectCast(Settings.MailSetting.Pop3Server, Midarel.Entity.MailServerSettingEntity).PortNumber.ToString()), vbNewLine)
					ElseIf templateSource.StartsWith("popuserid", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = String.Format("{0}{1}", If(Settings.MailSetting.PopBeforeSmtpCheck, Settings.MailSetting.Pop3Server.UserID, String.Empty), vbNewLine)
					ElseIf templateSource.StartsWith("poppassword", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = String.Format("{0}{1}", If(Settings.MailSetting.PopBeforeSmtpCheck, Settings.MailSetting.Pop3Server.Password, String.Empty), vbNewLine)
					ElseIf templateSource.StartsWith("mailsender", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = String.Format("{0}{1}", Settings.MailSetting.Address, vbNewLine)
					ElseIf templateSource.StartsWith("mailsubject", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = String.Format("{0}{1}", Settings.MailSetting.Subject, vbNewLine)
					ElseIf templateSource.StartsWith("mailbody", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = String.Format("{0}{1}", Settings.MailSetting.Body, vbNewLine)
					ElseIf templateSource.StartsWith("defaultlimittemperature", StringComparison.InvariantCultureIgnoreCase) Then
						' The remainder after the 23-character prefix picks the graph minimum
						' ("lower") or maximum ("upper") for the configured temperature unit.
						' Anything else writes 0.
						templateSource = templateSource.Substring(23)
						Dim temperature As Integer = 0
						If templateSource.StartsWith("lower", StringComparison.InvariantCultureIgnoreCase) Then
							temperature = TemperatureUtility.GetGraphDisplayMinimum(Settings.SystemSetting.TemperatureUnit)
						ElseIf templateSource.StartsWith("upper", StringComparison.InvariantCultureIgnoreCase) Then
							temperature = TemperatureUtility.GetGraphDisplayMaximum(Settings.SystemSetting.TemperatureUnit)
						End If
						lines(i) = temperature.ToString("0", Globalization.CultureInfo.InvariantCulture)
					End If

					' Post-processing is the same in every writer. With a modifier,
					' ManufactureParameter receives the modifier name, the slot value and the
					' entry's SubValue list, and the "format" modifier (in any case) also passes
					' SubValue(0) to GlobalizeParameter. Without a modifier, only
					' GlobalizeParameter runs, keyed by the entry's Type.
					If subSourceLines IsNot Nothing AndAlso subSourceLines.Length > 1 Then
						ManufactureParameter(subSourceLines(1), lines(i), templateFormat.SubValue)
						If String.Equals(subSourceLines(1).ToLowerInvariant(), "format") Then
							GlobalizeParameter(templateFormat.Type, lines(i), templateFormat.SubValue(0))
						Else
							GlobalizeParameter(templateFormat.Type, lines(i))
						End If
					Else
						GlobalizeParameter(templateFormat.Type, lines(i))
					End If
				Next
				' The Format area is read again here; formatString was used only for sizing. VB
				' has no escape sequences, so "\t" is the two characters backslash and t, which
				' templates use as a line-break marker. The replacement happens after formatting,
				' so a filled-in value containing "\t" also becomes a line break.
				formatString = String.Format(template.GetTemplateValue(FormatAreas.Format), lines)
				sw.Write(formatString.Replace("\t", vbNewLine))

				sw.Write(template.GetTemplateValue(FormatAreas.Footer))
			End Using
		End Sub

		''' <summary>
		''' Writes one formatted block per indoor unit, skipping any unit whose FileWrite is not
		''' Available. The lines array is rebuilt for every unit, so no slot value carries over from
		''' the previous unit.
		''' </summary>
		Private Sub OutputDefIndoorFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			Encoding = template.Encoding
			If TypeOf Encoding Is UTF8Encoding Then
				Encoding = New UTF8Encoding(False)
			End If
			Using sw As New IO.StreamWriter(filePath, False, Encoding)
				sw.Write(template.GetTemplateValue(FormatAreas.Header))
				sw.Write(template.GetTemplateValue(FormatAreas.Title))
				If Settings Is Nothing Then Return

				Dim sourceNames() As String = Nothing
				' A SourceType such as "indoor,parentonly" restricts output to parent units; the
				' option is read only from the second comma field.
				If template.SourceType.IndexOf(",") > 0 Then
					sourceNames = template.SourceType.Split(","c)
				End If

				Dim indoors As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorList()
				' The sort uses IndoorSetting's own comparison, and that order decides the order
				' of blocks in the file.
				indoors.Sort()

				For Each indoor As Midarel.Entity.IndoorSetting In indoors
					If indoor.FileWrite <> Permissions.Available Then
						Continue For
					End If
					If sourceNames IsNot Nothing _
					AndAlso sourceNames(1).StartsWith("parentonly", StringComparison.InvariantCultureIgnoreCase) _
					AndAlso Not indoor.IsParent Then
						Continue For
					End If

					Dim formatString As String = template.GetTemplateValue(FormatAreas.Format)
					Dim lines() As String = formatString.Split("{"c)
					For i As Integer = 0 To lines.Length - 1
						Dim templateFormat As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Master, i.ToString())
						If templateFormat Is Nothing Then Continue For
						Dim templateSource As String = templateFormat.Value
						Dim subSourceLines() As String = Nothing
						If templateSource.IndexOf(",") > 0 Then
							subSourceLines = templateSource.Split(","c)
							templateSource = subSourceLines(0)
						End If
						If String.IsNullOrEmpty(templateSource) Then
							lines(i) = String.Empty

						ElseIf templateSource.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
							lines(i) = templateSource.Substring(5)
						ElseIf templateSource.StartsWith("indoorgroupcount", StringComparison.InvariantCultureIgnoreCase) Then
							' Group size for a multi unit, counting the unit itself plus its
							' children; a non-multi unit gives 0.
							lines(i) = GetIndoorUnitGroupCount(indoor).ToString()

						ElseIf templateSource.StartsWith("parentid", StringComparison.InvariantCultureIgnoreCase) Then
							' Despite its name, parentid is a flag: "1" when the unit's ParentID
							' is 0, "0" otherwise.
							lines(i) = "0"
							If indoor.ParentID = 0 Then lines(i) = "1"
						ElseIf templateSource.StartsWith("indoormodel", StringComparison.InvariantCultureIgnoreCase) Then
							' Only "indoormodelname" produces a value. Any other suffix after the
							' 11-character prefix leaves the slot empty.
							templateSource = templateSource.Substring(11)
							lines(i) = String.Empty
							Dim model As Midarel.Entity.IndoorModel = EquipmentEntity.GetIndoorModel(indoor.ModelType)
							If templateSource.StartsWith("name", StringComparison.InvariantCultureIgnoreCase) Then
								lines(i) = model.Name
							End If
						ElseIf templateSource.StartsWith("indoorcapacity", StringComparison.InvariantCultureIgnoreCase) Then
							' Only "indoorcapacitymodelname" is supported, and it writes the first
							' CombinedModel entry. An empty CombinedModel leaves the slot empty.
							templateSource = templateSource.Substring(14)
							lines(i) = String.Empty
							Dim capacity As Midarel.Entity.IndoorCapacity = EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
							If templateSource.StartsWith("modelname", StringComparison.InvariantCultureIgnoreCase) Then
								If capacity.CombinedModel.Count > 0 Then
									lines(i) = capacity.CombinedModel(0)
								End If
							End If

						ElseIf templateSource.StartsWith("doorlockchannel", StringComparison.InvariantCultureIgnoreCase) Then
							' Channel fields apply only to parent units; child units always write
							' "0".
							If indoor.IsParent Then
								lines(i) = Settings.GetChannelSerialNo(indoor.DoorLockChannel, IOFunctions.DoorLock).ToString()
							Else
								lines(i) = "0"
							End If
						ElseIf templateSource.StartsWith("firealarmchannel", StringComparison.InvariantCultureIgnoreCase) Then
							' A zero FireAlarmChannel also writes "0". When the controller's
							' built-in IO is available, the serial is shifted by one. This matches
							' the interface file, which gives the built-in input serial 1 and adds
							' one to every fire-alarm serial in GetIDioChannelLine.
							If indoor.IsParent AndAlso indoor.FireAlarmChannel <> 0 Then
								Dim serialNo As Integer = Settings.GetChannelSerialNo(indoor.FireAlarmChannel, IOFunctions.FireAlarm)
								If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Available Then
									serialNo += 1
								End If
								lines(i) = serialNo.ToString()
							Else
								lines(i) = "0"
							End If
						ElseIf templateSource.StartsWith("powermeterchannel", StringComparison.InvariantCultureIgnoreCase) Then
							If indoor.IsParent Then
								lines(i) = GetPowerMeterNo(indoor.PowerMeterChannel).ToString()
							Else
								lines(i) = "0"
							End If
						ElseIf templateSource.StartsWith("outdoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
							' A multi unit takes the LocalSerialNo of its connected outdoor
							' setting. Any other unit gets the number from
							' CustomSheets.GetCustomOutdoorNo for its model type, using a sheet
							' constructed with three Nothing arguments.
							If indoor.IsMulti Then
								Dim outdoor As Midarel.Entity.OutdoorSetting = Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor)
								lines(i) = outdoor.LocalSerialNo.ToString()
							Else
								Dim sheet As New Sheets.CustomSheets(Nothing, Nothing, Nothing)
								lines(i) = sheet.GetCustomOutdoorNo(indoor.ModelType).ToString()
							End If

						ElseIf templateSource.StartsWith("calculate", StringComparison.InvariantCultureIgnoreCase) Then
							' Sources under "calculate" split by sub-prefix into group, outdoor or
							' generic. Each is evaluated by a fresh CoefficientCalculater built
							' over the same Settings and EquipmentEntity.
							templateSource = templateSource.Substring(9)
							Dim calculater As New Calculater.CoefficientCalculater(Settings, EquipmentEntity)
							If templateSource.StartsWith("group", StringComparison.InvariantCultureIgnoreCase) Then
								templateSource = templateSource.Substring(5)
								If templateSource.StartsWith("outdoorheater", StringComparison.InvariantCultureIgnoreCase) Then
									lines(i) = calculater.GetGroupOutdoorHeater(indoor).ToString()
								ElseIf templateSource.StartsWith("interfacecoefficient", StringComparison.InvariantCultureIgnoreCase) Then
									' The group interface coefficient is the sum of the indoor and
									' outdoor general-purpose interface values, or 0 when energy
									' monitoring is unavailable. Example: 2 and 3 give "5".
									If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Unavailable Then
										lines(i) = "0"
									Else
										lines(i) = (indoor.GeneralPurposeInterfaceIndoor + indoor.GeneralPurposeInterfaceOutdoor).ToString()
									End If
								ElseIf templateSource.StartsWith("powerconsumption", StringComparison.InvariantCultureIgnoreCase) Then
									' For a generic unit of the packaged air conditioner type,
									' power consumption comes straight from the indoor capacity
									' table, or is 0 without energy monitoring. Every other unit,
									' and every other group source, is resolved by GetGroupValue
									' using the remaining name, such as "powerconsumption".
									If indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.TYPE_99012001_PACKAGED_AIR_CONDITIONER Then
										If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Unavailable Then
											lines(i) = "0"
										Else
											Dim capacity As Midarel.Entity.IndoorCapacity = EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
											lines(i) = capacity.PowerConsumption.ToString()
										End If
									Else
										lines(i) = calculater.GetGroupValue(templateSource, indoor).ToString()
									End If
								Else
									lines(i) = calculater.GetGroupValue(templateSource, indoor).ToString()
								End If
							ElseIf templateSource.StartsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
								templateSource = templateSource.Substring(7)
								If templateSource.StartsWith("horsepower", StringComparison.InvariantCultureIgnoreCase) Then
									lines(i) = calculater.GetOutdoorHorsePower(indoor).ToString()
								ElseIf templateSource.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
									Dim heaterNo As Integer = 0
									' The heater number is the last character of the source, so
									' "calculateoutdoorheater2" gives 2. If that character is not
									' a digit, heaterNo stays 0.
									Integer.TryParse(templateSource.Substring(templateSource.Length - 1, 1), heaterNo)
									lines(i) = calculater.GetOutdoorHeater(indoor, heaterNo).ToString()
								End If
							ElseIf templateSource.StartsWith("generic", StringComparison.InvariantCultureIgnoreCase) Then
								templateSource = templateSource.Substring(7)
								If templateSource.StartsWith("interfacecoefficient", StringComparison.InvariantCultureIgnoreCase) Then
									lines(i) = calculater.GetGroupInterfaceCoefficient(indoor).ToString()
								ElseIf templateSource.StartsWith("coefficientequality", StringComparison.InvariantCultureIgnoreCase) Then
									lines(i) = calculater.GetGroupCoefficientEquality(indoor).ToString()
								End If
							End If

						ElseIf templateSource.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
							' Unit type code: multi 0, custom 1, the generic indoor model type 2,
							' and a generic packaged air conditioner 1.
							If indoor.IsMulti Then
								lines(i) = "0"
							ElseIf indoor.IsCustom Then
								lines(i) = "1"
							ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.TYPE_99012000_TCC_LINK_GENERIC_INDOOR_MODEL Then
								lines(i) = "2"
							ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.TYPE_99012001_PACKAGED_AIR_CONDITIONER Then
								lines(i) = "1"
							End If

						ElseIf templateSource.StartsWith("generalpurposeinterfaceindoor", StringComparison.InvariantCultureIgnoreCase) Then
							' Both general-purpose interface values are forced to 0 when energy
							' monitoring is unavailable.
							If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Unavailable Then
								lines(i) = "0"
							Else
								lines(i) = indoor.GeneralPurposeInterfaceIndoor.ToString()
							End If
						ElseIf templateSource.StartsWith("generalpurposeinterfaceoutdoor", StringComparison.InvariantCultureIgnoreCase) Then
							If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Unavailable Then
								lines(i) = "0"
							Else
								lines(i) = indoor.GeneralPurposeInterfaceOutdoor.ToString()
							End If
						ElseIf templateSource.StartsWith("inrateda", StringComparison.InvariantCultureIgnoreCase) Then
							' The rated fields are fixed per unit kind. A is 13 for multi units
							' and 11 for custom or generic packaged units, B is 4 for all three of
							' those kinds, and C is always 0. Any other unit writes 0 for A and B.
							If indoor.IsMulti Then
								lines(i) = "13"
							ElseIf indoor.IsCustom Then
								lines(i) = "11"
							ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.TYPE_99012001_PACKAGED_AIR_CONDITIONER Then
								lines(i) = "11"
							Else
								lines(i) = "0"
							End If
						ElseIf templateSource.StartsWith("inratedb", StringComparison.InvariantCultureIgnoreCase) Then
							If indoor.IsMulti Then
								lines(i) = "4"
							ElseIf indoor.IsCustom Then
								lines(i) = "4"
							ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.TYPE_99012001_PACKAGED_AIR_CONDITIONER Then
								lines(i) = "4"
							Else
								lines(i) = "0"
							End If
						ElseIf templateSource.StartsWith("inratedc", StringComparison.InvariantCultureIgnoreCase) Then
							lines(i) = "0"
						Else
							' Any other source is treated as a property name on the IndoorSetting
							' and read by reflection.
							lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, indoor).ToString()
						End If

						If subSourceLines IsNot Nothing AndAlso subSourceLines.Length > 1 Then
							ManufactureParameter(subSourceLines(1), lines(i), templateFormat.SubValue)
							If String.Equals(subSourceLines(1).ToLowerInvariant(), "format") Then
								GlobalizeParameter(templateFormat.Type, lines(i), templateFormat.SubValue(0))
							Else
								GlobalizeParameter(templateFormat.Type, lines(i))
							End If

							' A third comma field "sp" adjusts the value after post-processing.
							' TCCB models get a leading 1 when the country is India or the system
							' type differs from the one tested (e.g. "7" becomes "17"). Generic
							' packaged air conditioners are forced to "5". The field is checked
							' only inside this branch, so it has no effect without a modifier in
							' the second field.
							If subSourceLines.Length > 2 Then
								If String.Equals(subSourceLines(2).ToLowerInvariant(), "sp") Then
									Select Case indoor.ModelType
										Case ModelTypes.TYPE_11060018_TCCB
											If Settings.CountryType = CountryTypes.India OrElse Settings.SystemType <> SystemTypes.CONTEC Then
												lines(i) = String.Format("1{0}", lines(i))
											End If
										Case ModelTypes.TYPE_99012001_PACKAGED_AIR_CONDITIONER
											lines(i) = "5"
									End Select
								End If
							End If
						Else
							GlobalizeParameter(templateFormat.Type, lines(i))
						End If
					Next
					' Each indoor unit contributes one formatted block, written before the next
					' unit is processed.
					formatString = String.Format(template.GetTemplateValue(FormatAreas.Format), lines)
					sw.Write(formatString.Replace("\t", vbNewLine))
				Next

				sw.Write(template.GetTemplateValue(FormatAreas.Footer))
			End Using
		End Sub

		''' <summary>
		''' Writes outdoor-unit records in up to two passes over the list from
		''' MakeOutputOutdoorList. Options after the first comma of SourceType are matched exactly
		''' and case-sensitively. "multionly" drops custom and generic units from the first pass,
		''' "parentonly" drops non-parent units from both passes, and "whm_out_map" enables a second
		''' pass that writes one more block per non-multi row.
		''' </summary>
		Private Sub OutputDefOutdoorFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			Encoding = template.Encoding
			If TypeOf Encoding Is UTF8Encoding Then
				Encoding = New UTF8Encoding(False)
			End If
			Using sw As New IO.StreamWriter(filePath, False, Encoding)
				sw.Write(template.GetTemplateValue(FormatAreas.Header))
				sw.Write(template.GetTemplateValue(FormatAreas.Title))
				If Settings Is Nothing Then Return

				' unitNo backs the "countup" source and is shared by both passes, so numbering
				' continues across them: three counted rows in the first pass make the second pass
				' start at 4.
				Dim unitNo As Integer
				Dim conditions As New List(Of String)
				' conditions is always a list. It stays empty when SourceType has no comma, and
				' otherwise its first element is the writer prefix itself.
				If template.SourceType.IndexOf(",") > 0 Then
					conditions.AddRange(template.SourceType.Split(","c))
				End If

				Dim outdoors As New List(Of Midarel.Entity.OutdoorSetting)
				' The list combines the configured outdoors, extra rows for combined models, and
				' one row per non-multi indoor; see MakeOutputOutdoorList.
				outdoors.AddRange(MakeOutputOutdoorList(conditions))

				unitNo = 0
				For Each outdoor As Midarel.Entity.OutdoorSetting In outdoors
					If outdoor.FileWrite <> Permissions.Available Then
						Continue For
					End If
					If conditions IsNot Nothing _
					AndAlso conditions.Contains("multionly") Then
						If outdoor.IsCustom Then Continue For
						If outdoor.IsGeneric Then Continue For
					End If
					If conditions IsNot Nothing _
					AndAlso conditions.Contains("parentonly") _
					AndAlso Not outdoor.IsParent Then
						Continue For
					End If

					Dim formatString As String = template.GetTemplateValue(FormatAreas.Format)
					Dim lines() As String = formatString.Split("{"c)
					For i As Integer = 0 To lines.Length - 1
						Dim templateFormat As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Master, i.ToString())
						If templateFormat Is Nothing Then Continue For
						Dim templateSource As String = templateFormat.Value
						Dim subSourceLines() As String = Nothing
						If templateSource.IndexOf(",") > 0 Then
							subSourceLines = templateSource.Split(","c)
							templateSource = subSourceLines(0)
						End If

						If String.IsNullOrEmpty(templateSource) Then
							lines(i) = String.Empty
						ElseIf templateSource.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
							lines(i) = templateSource.Substring(5)
						ElseIf templateSource.StartsWith("powerinputno", StringComparison.InvariantCultureIgnoreCase) Then
							' The power input number is the serial of the pulse channel found by
							' GetPowerMeterNo, or 0 when no power-meter channel matches.
							lines(i) = GetPowerMeterNo(outdoor.PowerMeterChannel).ToString()
						ElseIf templateSource.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
							templateSource = templateSource.Substring(6)
							' heater1 to heater3 read the matching heater value from the outdoor
							' capacity, and "heatercustom" writes 0 in this pass. Every heater
							' field is 0 without energy monitoring.
							If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Unavailable Then
								lines(i) = "0"
							Else
								Dim capacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
								Select Case templateSource
									Case "1"
										lines(i) = capacity.Heater1.ToString()
									Case "2"
										lines(i) = capacity.Heater2.ToString()
									Case "3"
										lines(i) = capacity.Heater3.ToString()
									Case "custom"
										lines(i) = "0"
								End Select
							End If
						ElseIf templateSource.ToLowerInvariant() = "modelno2" OrElse templateSource.ToLowerInvariant() = "airno" Then
							lines(i) = "0"
						ElseIf templateSource.StartsWith("outdoorcapacity", StringComparison.InvariantCultureIgnoreCase) Then
							' The remainder after the 15-character "outdoorcapacity" prefix names
							' a property of the outdoor capacity record.
							templateSource = templateSource.Substring(15)
							Dim capacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
							lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, capacity).ToString()
						ElseIf templateSource.StartsWith("countup", StringComparison.InvariantCultureIgnoreCase) Then
							unitNo += 1
							lines(i) = unitNo.ToString()
						ElseIf templateSource.StartsWith("indoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
							' The local indoor serial and the custom unit type are 0 in the first
							' pass; only the second pass fills them.
							lines(i) = "0"
						ElseIf templateSource.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
							lines(i) = "0"
						Else
							lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, outdoor).ToString()
						End If

						If subSourceLines IsNot Nothing AndAlso subSourceLines.Length > 1 Then
							ManufactureParameter(subSourceLines(1), lines(i), templateFormat.SubValue)
							If String.Equals(subSourceLines(1).ToLowerInvariant(), "format") Then
								GlobalizeParameter(templateFormat.Type, lines(i), templateFormat.SubValue(0))
							Else
								GlobalizeParameter(templateFormat.Type, lines(i))
							End If
						Else
							GlobalizeParameter(templateFormat.Type, lines(i))
						End If
					Next
					formatString = String.Format(template.GetTemplateValue(FormatAreas.Format), lines)
					sw.Write(formatString.Replace("\t", vbNewLine))
				Next

				' Without the whm_out_map option, the file ends here with the footer.
				If conditions Is Nothing Then
					sw.Write(template.GetTemplateValue(FormatAreas.Footer))
					Return
				End If
				If Not conditions.Contains("whm_out_map") Then
					sw.Write(template.GetTemplateValue(FormatAreas.Footer))
					Return
				End If

				' Second pass: only non-multi rows are written. FileWrite and parentonly still
				' apply, but multionly does not.
				For Each outdoor As Midarel.Entity.OutdoorSetting In outdoors
					If outdoor.FileWrite <> Permissions.Available Then
						Continue For
					End If
					If outdoor.IsMulti Then Continue For
					If conditions IsNot Nothing _
					AndAlso conditions.Contains("parentonly") _
					AndAlso Not outdoor.IsParent Then
						Continue For
					End If

					Dim formatString As String = template.GetTemplateValue(FormatAreas.Format)
					Dim lines() As String = formatString.Split("{"c)
					For i As Integer = 0 To lines.Length - 1
						Dim templateFormat As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Master, i.ToString())
						If templateFormat Is Nothing Then Continue For
						Dim templateSource As String = templateFormat.Value
						Dim subSourceLines() As String = Nothing
						If templateSource.IndexOf(",") > 0 Then
							subSourceLines = templateSource.Split(","c)
							templateSource = subSourceLines(0)
						End If
						If String.IsNullOrEmpty(templateSource) Then
							lines(i) = String.Empty
						ElseIf templateSource.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
							lines(i) = templateSource.Substring(5)
						ElseIf templateSource.ToLowerInvariant() = "no" OrElse _
						   templateSource.ToLowerInvariant() = "server" OrElse _
						   templateSource.ToLowerInvariant() = "interfaceno" OrElse _
						   templateSource.ToLowerInvariant() = "lineaddress" OrElse _
						   templateSource.ToLowerInvariant() = "modelno" Then
							' For second-pass rows, no, server, interfaceno, lineaddress, modelno
							' and localserialno are all written as 0; these tests are exact but
							' case-insensitive.
							lines(i) = "0"
						ElseIf templateSource.ToLowerInvariant() = "localserialno" Then
							lines(i) = "0"
						ElseIf templateSource.StartsWith("powerinputno", StringComparison.InvariantCultureIgnoreCase) Then
							lines(i) = GetPowerMeterNo(outdoor.PowerMeterChannel).ToString()

						ElseIf templateSource.StartsWith("modelno2", StringComparison.InvariantCultureIgnoreCase) Then
							' In this pass, modelno2 writes the row's actual ModelNo rather than
							' 0.
							lines(i) = outdoor.ModelNo.ToString()
						ElseIf templateSource.StartsWith("heater", StringComparison.InvariantCultureIgnoreCase) Then
							templateSource = templateSource.Substring(6)
							If Settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.Unavailable Then
								lines(i) = "0"
							Else
								' heatercustom is the only heater with a computed value, and only
								' for custom outdoors, where it comes from GetCaseHeater with the
								' "custom" suffix. heater1 to heater3 are 0 in this pass.
								Select Case templateSource
									Case "1"
										lines(i) = "0"
									Case "2"
										lines(i) = "0"
									Case "3"
										lines(i) = "0"
									Case "custom"
										lines(i) = "0"
										If outdoor.IsCustom Then
											Dim calculater As New Calculater.CoefficientCalculater(Settings, EquipmentEntity)
											lines(i) = calculater.GetCaseHeater(outdoor, templateSource).ToString()
										End If
								End Select
							End If
						ElseIf templateSource.StartsWith("outdoorcapacity", StringComparison.InvariantCultureIgnoreCase) Then
							templateSource = templateSource.Substring(15)
							Dim capacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo)
							lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, capacity).ToString()
						ElseIf templateSource.StartsWith("countup", StringComparison.InvariantCultureIgnoreCase) Then
							unitNo += 1
							lines(i) = unitNo.ToString()
						ElseIf templateSource.StartsWith("indoorlocalserialno", StringComparison.InvariantCultureIgnoreCase) Then
							' Among the indoors connected to this outdoor, finds the one whose
							' ModelID equals the IndoorSerialNo set in MakeOutputOutdoorList and
							' writes that indoor's LocalSerialNo.
							Dim indoors As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)
							For Each indoor As Midarel.Entity.IndoorSetting In indoors
								If indoor.ModelID = outdoor.IndoorSerialNo Then
									lines(i) = indoor.LocalSerialNo.ToString()
									Exit For
								End If
							Next
						ElseIf templateSource.StartsWith("customunittype", StringComparison.InvariantCultureIgnoreCase) Then
							' Uses the same lookup, then maps the matched indoor to the unit type
							' code: custom 1, the generic indoor model type 2, and a generic
							' packaged air conditioner 1.
							Dim indoors As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)
							For Each indoor As Midarel.Entity.IndoorSetting In indoors
								If indoor.ModelID = outdoor.IndoorSerialNo Then
									If indoor.IsCustom Then
										lines(i) = "1"
									ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.TYPE_99012000_TCC_LINK_GENERIC_INDOOR_MODEL Then
										lines(i) = "2"
									ElseIf indoor.IsGeneric AndAlso indoor.ModelType = ModelTypes.TYPE_99012001_PACKAGED_AIR_CONDITIONER Then
										lines(i) = "1"
									End If
									Exit For
								End If
							Next
						Else
							lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, outdoor).ToString()
						End If

						If subSourceLines IsNot Nothing AndAlso subSourceLines.Length > 1 Then
							ManufactureParameter(subSourceLines(1), lines(i), templateFormat.SubValue)
							If String.Equals(subSourceLines(1).ToLowerInvariant(), "format") Then
								GlobalizeParameter(templateFormat.Type, lines(i), templateFormat.SubValue(0))
							Else
								GlobalizeParameter(templateFormat.Type, lines(i))
							End If
						Else
							GlobalizeParameter(templateFormat.Type, lines(i))
						End If
					Next
					formatString = String.Format(template.GetTemplateValue(FormatAreas.Format), lines)
					sw.Write(formatString.Replace("\t", vbNewLine))
				Next

				sw.Write(template.GetTemplateValue(FormatAreas.Footer))
			End Using
		End Sub

		''' <summary>
		''' Collects interface channel rows or demand-control rows in a StringBuilder and writes
		''' them after Header and Title, only when something was collected. This writer uses neither
		''' the Format area nor the Footer. The second SourceType field picks the content: names
		''' starting with "tsc" choose an IO function for channel rows, and names starting with
		''' "demand" build demand rows.
		''' </summary>
		Private Sub OutputDefInterfaceFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			Dim sb As New StringBuilder()
			Encoding = template.Encoding
			If TypeOf Encoding Is UTF8Encoding Then
				Encoding = New UTF8Encoding(False)
			End If
			Using sw As New IO.StreamWriter(filePath, False, Encoding)
				sw.Write(template.GetTemplateValue(FormatAreas.Header))
				sw.Write(template.GetTemplateValue(FormatAreas.Title))
				If Settings Is Nothing Then Return

				Dim sourceNames As List(Of String) = Nothing
				If template.SourceType.IndexOf(",") > 0 Then
					sourceNames = New List(Of String)(template.SourceType.Split(","c))
				End If

				' Every channel row comes from the compliant server's digital IO and pulse
				' interfaces.
				Dim complinat As Midarel.Entity.ServerSetting = Settings.CompliantSetting
				If sourceNames IsNot Nothing AndAlso sourceNames(1).StartsWith("tsc", StringComparison.InvariantCultureIgnoreCase) Then
					Dim ioFunction As IOFunctions
					' Maps the option to an IO function: tsclock is door lock, tscfire fire alarm,
					' tscfailt alarm, tscpower power meter and tscdemand demand control.
					Select Case sourceNames(1).ToLowerInvariant()
						Case "tsclock"
							ioFunction = IOFunctions.DoorLock
						Case "tscfire"
							ioFunction = IOFunctions.FireAlarm
						Case "tscfailt"
							ioFunction = IOFunctions.Alarm
						Case "tscpower"
							ioFunction = IOFunctions.PowerMeter
						Case "tscdemand"
							ioFunction = IOFunctions.DemandControl
					End Select

					Select Case ioFunction
						Case IOFunctions.FireAlarm, IOFunctions.DoorLock, IOFunctions.Alarm, IOFunctions.DemandControl
							'Outputデジタル入力
							If ioFunction = IOFunctions.FireAlarm AndAlso Settings.SystemSetting.ControllerBuiltInIO = Permissions.Available Then
								' With the controller's built-in IO available, the fire-alarm list
								' starts with a fixed row for the built-in input, using serial 1
								' and the signal logic of the first built-in channel; every other
								' fire-alarm serial is shifted by one to make room.
								sb.AppendLine(String.Format("1,10,3,{0}", Convert.ToInt32(CType(Settings.CompliantSetting.BuiltInIOInterface(0).Channels(0).SignalLogic, Integer))))
							End If
							' Every channel of every digital IO interface is offered to
							' GetIDioChannelLine. It returns an empty string for a channel of
							' another function, and such rows are skipped.
							For relayNo As Integer = 0 To complinat.DigitalIOCount - 1
								Dim relay As Midarel.Entity.RelayInterface = complinat.DigitalIOInterface(relayNo)
								For counterNo As Integer = 0 To relay.Channels.Length - 1
									Dim row As String = GetIDioChannelLine(relay, counterNo, ioFunction, complinat.No, relayNo)
									If row <> String.Empty Then
										sb.AppendLine(row)
									End If
								Next
							Next
						Case IOFunctions.PowerMeter
							'Outputパルス入力
							For relayNo As Integer = 0 To complinat.PulseCount - 1
								' Pulse interfaces are scanned the same way; GetPulseChannelLine
								' keeps only power-meter channels.
								Dim relay As Midarel.Entity.RelayInterface = complinat.PulseInterface(relayNo)
								For counterNo As Integer = 0 To relay.Channels.Length - 1
									Dim row As String = GetPulseChannelLine(relay, counterNo, ioFunction, relayNo)
									If row <> String.Empty Then
										sb.AppendLine(row)
									End If
								Next
							Next
					End Select
				End If

				' Demand rows: an option ending in "indoor" collects from indoors, and one ending
				' in "outdoor" collects from outdoors.
				If sourceNames IsNot Nothing AndAlso sourceNames(1).StartsWith("demand", StringComparison.InvariantCultureIgnoreCase) Then
					Dim demands As New List(Of Midarel.SFC.Entity.DemandModeEntity)
					Dim targetUnitList As New List(Of Integer)
					If sourceNames(1).EndsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
						Dim indoors As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorList()
						indoors.Sort()
						For Each indoor As Midarel.Entity.IndoorSetting In indoors
							If indoor.FileWrite = Permissions.Available Then
								If sourceNames IsNot Nothing _
								AndAlso sourceNames.Contains("parentonly") _
								AndAlso Not indoor.IsParent Then
									Continue For
								End If

								' Every eligible unit joins targetUnitList even if it has no
								' demand alarms, so the list describes the whole unit population
								' used for the ALL test below.
								If Not targetUnitList.Contains(indoor.LocalSerialNo) Then
									targetUnitList.Add(indoor.LocalSerialNo)
								End If
								For Each demand As Midarel.Entity.DemandAlarmEntity In indoor.DemandAlarmSetting
									' GetDemandMode returns Nothing for an unused alarm or a
									' channel it cannot resolve, and such entries are skipped.
									Dim demandItem As Midarel.SFC.Entity.DemandModeEntity = GetDemandMode(demand, indoor.LocalSerialNo)

									If demandItem Is Nothing Then
									Else
										' Entries are merged with BinarySearch, which uses the
										' element type's comparison, so demands must stay sorted:
										' a new entry is added as a clone and the list is sorted
										' again at once. A match instead gets this unit appended
										' to its TargetUnit.
										Dim findItemIndex As Integer = demands.BinarySearch(demandItem)
										If findItemIndex > -1 Then
											demands(findItemIndex).TargetUnit.Add(indoor.LocalSerialNo)
										Else
											demands.Add(demandItem.Clone())
											demands.Sort()
										End If
									End If
								Next
							End If
						Next
					End If

					If sourceNames(1).EndsWith("outdoor", StringComparison.InvariantCultureIgnoreCase) Then
						' Outdoors are read from Settings.OutdoorSettings directly, not from the
						' expanded list, and parentonly is not applied to them.
						For Each outdoor As Midarel.Entity.OutdoorSetting In Settings.OutdoorSettings
							If outdoor.FileWrite = Permissions.Available Then
								If Not targetUnitList.Contains(outdoor.LocalSerialNo) Then
									targetUnitList.Add(outdoor.LocalSerialNo)
								End If
								For Each demand As Midarel.Entity.DemandAlarmEntity In outdoor.DemandAlarmSetting
									Dim demandItem As Midarel.SFC.Entity.DemandModeEntity = GetDemandMode(demand, outdoor.LocalSerialNo)

									If demandItem Is Nothing Then
									Else
										Dim findItemIndex As Integer = demands.BinarySearch(demandItem)
										If findItemIndex > -1 Then
											demands(findItemIndex).TargetUnit.Add(outdoor.LocalSerialNo)
										Else
											demands.Add(demandItem.Clone())
											demands.Sort()
										End If
									End If
								Next
							End If
						Next
					End If

					targetUnitList.Sort()

					' A demand whose sorted target units equal the sorted full unit list is
					' written as "DemandNo,ControlMode,ALL"; otherwise its units are listed.
					' Example with units {1,2,3}: demand 5 in mode 2 on {3,1,2} gives "5,2,ALL",
					' and on {1,3} gives "5,2,1,3". Units are sorted only when the counts match,
					' so a partial list keeps insertion order.
					For Each demandItem As Midarel.SFC.Entity.DemandModeEntity In demands
						Dim isTarget As Boolean = False
						If demandItem.TargetUnit.Count = targetUnitList.Count Then
							demandItem.TargetUnit.Sort()
							isTarget = True
							For compIndex As Integer = 0 To demandItem.TargetUnit.Count - 1
								If demandItem.TargetUnit(compIndex) <> targetUnitList(compIndex) Then
									isTarget = False
									Exit For
								End If
							Next
						End If
						If isTarget Then
							sb.AppendLine(String.Format("{0},{1},ALL", demandItem.DemandNo, demandItem.ControlMode))
						Else
							Dim unitList As String = String.Empty
							For Each u As Integer In demandItem.TargetUnit
								unitList &= String.Format(",{0}", u)
							Next
							sb.AppendLine(String.Format("{0},{1}{2}", demandItem.DemandNo, demandItem.ControlMode, unitList))
						End If
					Next

				End If

				' Length is converted to Boolean, so any non-zero length writes the buffer; an
				' empty result leaves only Header and Title in the file.
				If sb.Length Then
					sw.Write(sb.ToString())
				End If

			End Using
		End Sub

		''' <summary>
		''' Writes owner records in one of two modes. With SourceType "owner,indoor[,parentonly]" it
		''' writes one block per eligible indoor whose DemandNo is non-zero. Otherwise it writes one
		''' block per DemandEntity in Settings.DemandCollection.
		''' </summary>
		Private Sub OutputDefOwnerFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			Encoding = template.Encoding
			If TypeOf Encoding Is UTF8Encoding Then
				Encoding = New UTF8Encoding(False)
			End If
			Using sw As New IO.StreamWriter(filePath, False, Encoding)
				sw.Write(template.GetTemplateValue(FormatAreas.Header))
				sw.Write(template.GetTemplateValue(FormatAreas.Title))
				If Settings Is Nothing Then Return

				Dim sourceNames() As String = Nothing
				If template.SourceType.IndexOf(",") > 0 Then
					sourceNames = template.SourceType.Split(","c)
				End If

				If sourceNames IsNot Nothing _
				AndAlso sourceNames(1).StartsWith("indoor", StringComparison.InvariantCultureIgnoreCase) Then
					Dim indoors As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorList()
					indoors.Sort()

					For Each indoor As Midarel.Entity.IndoorSetting In indoors
						If indoor.FileWrite <> Permissions.Available Then
							Continue For
						End If
						' In this writer the parentonly option is the third field, following
						' "indoor".
						If sourceNames.Length >= 3 _
						AndAlso sourceNames(2).StartsWith("parentonly", StringComparison.InvariantCultureIgnoreCase) _
						AndAlso Not indoor.IsParent Then
							Continue For
						End If

						' Indoors with DemandNo 0 are skipped; DemandNo is read through the
						' ZoneComponent type.
						If DirectCast(indoor, Midarel.Entity.ZoneComponent).DemandNo = 0 Then Continue For

						Dim formatString As String = template.GetTemplateValue(FormatAreas.Format)
						Dim lines() As String = formatString.Split("{"c)
						For i As Integer = 0 To lines.Length - 1
							Dim templateFormat As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Master, i.ToString())
							If templateFormat Is Nothing Then Continue For
							Dim templateSource As String = templateFormat.Value
							Dim subSourceLines() As String = Nothing
							If templateSource.IndexOf(",") > 0 Then
								subSourceLines = templateSource.Split(","c)
								templateSource = subSourceLines(0)
							End If

							If String.IsNullOrEmpty(templateSource) Then
								lines(i) = String.Empty
							ElseIf templateSource.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
								lines(i) = templateSource.Substring(5)
							ElseIf templateSource.StartsWith("unitserialno", StringComparison.InvariantCultureIgnoreCase) Then
								' unitserialno writes the indoor's ModelID, and any other name is
								' read by reflection from the indoor.
								lines(i) = indoor.ModelID.ToString()
							Else
								lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, indoor).ToString()
							End If

							If subSourceLines IsNot Nothing AndAlso subSourceLines.Length > 1 Then
								ManufactureParameter(subSourceLines(1), lines(i), templateFormat.SubValue)
								If String.Equals(subSourceLines(1).ToLowerInvariant(), "format") Then
									GlobalizeParameter(templateFormat.Type, lines(i), templateFormat.SubValue(0))
								Else
									GlobalizeParameter(templateFormat.Type, lines(i))
								End If
							Else
								GlobalizeParameter(templateFormat.Type, lines(i))
							End If
						Next
						formatString = String.Format(template.GetTemplateValue(FormatAreas.Format), lines)
						sw.Write(formatString.Replace("\t", vbNewLine))
					Next

				Else

					For Each owner As Midarel.Entity.DemandEntity In Settings.DemandCollection.Demands
						Dim formatString As String = template.GetTemplateValue(FormatAreas.Format)
						Dim lines() As String = formatString.Split("{"c)
						For i As Integer = 0 To lines.Length - 1
							Dim templateFormat As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Master, i.ToString())
							If templateFormat Is Nothing Then Continue For
							Dim templateSource As String = templateFormat.Value
							Dim subSourceLines() As String = Nothing
							If templateSource.IndexOf(",") > 0 Then
								subSourceLines = templateSource.Split(","c)
								templateSource = subSourceLines(0)
							End If
							' In demand mode every field is read by reflection from the
							' DemandEntity; empty and "const" sources get no special handling
							' here.
							lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, owner).ToString()

							If subSourceLines IsNot Nothing AndAlso subSourceLines.Length > 1 Then
								ManufactureParameter(subSourceLines(1), lines(i), templateFormat.SubValue)
								If String.Equals(subSourceLines(1).ToLowerInvariant(), "format") Then
									GlobalizeParameter(templateFormat.Type, lines(i), templateFormat.SubValue(0))
								Else
									GlobalizeParameter(templateFormat.Type, lines(i))
								End If
							Else
								GlobalizeParameter(templateFormat.Type, lines(i))
							End If
						Next
						formatString = String.Format(template.GetTemplateValue(FormatAreas.Format), lines)
						sw.Write(formatString.Replace("\t", vbNewLine))
					Next

				End If

				sw.Write(template.GetTemplateValue(FormatAreas.Footer))
			End Using
		End Sub

		''' <summary>
		''' Writes a 51-byte binary report (buffer(50) declares indices 0 to 50) and ignores the
		''' template's text areas and Encoding. Byte 0 holds the daily report hour, byte 1 the
		''' minute and byte 2 the monthly report value. Bytes 3 to 50 hold four bytes per month.
		''' </summary>
		Private Sub OutputDeuReportFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			Dim buffer(50) As Byte
			For i As Integer = 0 To buffer.Length - 1
				buffer(i) = 0
			Next
			' Without Settings no file is written at all, unlike the text writers, which still
			' leave Header and Title.
			If Settings Is Nothing Then Return
			Dim targetDate As DateTime = Settings.SystemSetting.DailyReport
			buffer(0) = CType(targetDate.Hour, Byte)
			buffer(1) = CType(targetDate.Minute, Byte)
			' CType to Byte throws OverflowException for any value outside 0 to 255.
			buffer(2) = CType(Settings.SystemSetting.MonthlyReport, Byte)
			If Settings.SystemSetting.MonthlyMeterReadings.Count > 0 Then
				' Month m occupies bytes 4m-1 to 4m+2: year low byte, year high byte, FirstDay,
				' SecondDay. Month 1 uses bytes 3 to 6, and month 12 uses 47 to 50, the last
				' index. The first reading whose month matches is used whatever its year, and a
				' month without a reading stays zero.
				For month As Integer = 1 To 12
					Dim item As Midarel.Entity.MonthlyMeterReadingEntity = Settings.SystemSetting.MonthlyMeterReadings.Find(Function(x) x.YearMonth.Month = month)
					If item Is Nothing Then Continue For
					buffer(month * 4 - 1) = Convert.ToByte(item.YearMonth.Year Mod 256)
					buffer(month * 4) = Convert.ToByte(item.YearMonth.Year \ 256)
					buffer(month * 4 + 1) = Convert.ToByte(item.FirstDay)
					buffer(month * 4 + 2) = Convert.ToByte(item.SecondDay)
				Next
			End If
			' FileMode.OpenOrCreate opens an existing file without truncating it, and the buffer
			' overwrites its first 51 bytes.
			Using bw As New IO.BinaryWriter(New IO.FileStream(filePath, IO.FileMode.OpenOrCreate))
				bw.Write(buffer)
			End Using
		End Sub

		''' <summary>
		''' Writes one record from a new DefNoEntity whose Information is the current date formatted
		''' yyyy/MM/dd with the invariant culture, so the separator is '/' regardless of machine
		''' settings.
		''' </summary>
		Private Sub OutputDefNoFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			Encoding = template.Encoding
			If TypeOf Encoding Is UTF8Encoding Then
				Encoding = New UTF8Encoding(False)
			End If

			Dim model As New Midarel.SFC.Entity.DefNoEntity()
			model.Information = DateTime.Now.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)
			Using sw As New IO.StreamWriter(filePath, False, Encoding)
				sw.Write(template.GetTemplateValue(FormatAreas.Header))
				sw.Write(template.GetTemplateValue(FormatAreas.Title))
				If Settings Is Nothing Then Return

				Dim formatString As String = template.GetTemplateValue(FormatAreas.Format)
				Dim lines() As String = formatString.Split("{"c)
				For i As Integer = 0 To lines.Length - 1
					Dim templateFormat As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Master, i.ToString())
					If templateFormat Is Nothing Then Continue For
					Dim templateSource As String = templateFormat.Value
					Dim subSourceLines() As String = Nothing
					If templateSource.IndexOf(",") > 0 Then
						subSourceLines = templateSource.Split(","c)
						templateSource = subSourceLines(0)
					End If

					If String.IsNullOrEmpty(templateSource) Then
						lines(i) = String.Empty
					ElseIf templateSource.StartsWith("const", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = templateSource.Substring(5)
					ElseIf templateSource.StartsWith("no", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, model).ToString()
					ElseIf templateSource.StartsWith("information", StringComparison.InvariantCultureIgnoreCase) Then
						lines(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateSource, model).ToString()
					End If

					If subSourceLines IsNot Nothing AndAlso subSourceLines.Length > 1 Then
						ManufactureParameter(subSourceLines(1), lines(i), templateFormat.SubValue)
						If String.Equals(subSourceLines(1).ToLowerInvariant(), "format") Then
							GlobalizeParameter(templateFormat.Type, lines(i), templateFormat.SubValue(0))
						Else
							GlobalizeParameter(templateFormat.Type, lines(i))
						End If
					Else
						GlobalizeParameter(templateFormat.Type, lines(i))
					End If
				Next
				formatString = String.Format(template.GetTemplateValue(FormatAreas.Format), lines)
				sw.Write(formatString.Replace("\t", vbNewLine))

				sw.Write(template.GetTemplateValue(FormatAreas.Footer))
			End Using
		End Sub

		''' <summary>
		''' Copies a prepared file instead of generating one. The source path is the application
		''' folder joined with the template's Calc area, and the text "(countory)" is removed from
		''' the target path.
		''' </summary>
		Private Sub OutputDefCopyFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			If Settings Is Nothing Then Return

			filePath = filePath.Replace("(countory)", String.Empty)

			Encoding = template.Encoding
			Dim path As String = String.Format("{0}\{1}", PSC.Framework.Util.AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.Calc))

			' A '{' in the path marks a language placeholder filled with CodeFileLanguage:
			' "codes\{0}.def" with language "en" becomes "codes\en.def".
			If path.IndexOf("{"c) >= 0 Then
				path = String.Format(path, Settings.SystemSetting.CodeFileLanguage)
			End If

			' A missing source leaves the target untouched. An existing target first has its
			' attributes reset to Normal, so a read-only flag does not block the overwrite.
			If IO.File.Exists(path) Then
				If IO.File.Exists(filePath) Then
					IO.File.SetAttributes(filePath, IO.FileAttributes.Normal)
				End If
				IO.File.Copy(path, filePath, True)
			End If

		End Sub

		''' <summary>
		''' The Title area holds "SYSTEM,PropertyName". The value of that SystemSetting property is
		''' passed to GetTemplateValue for the Format area, and the result is the whole file; any
		''' other first field passes an empty value.
		''' </summary>
		Private Sub OutputTccLinkFile(ByVal filePath As String, ByVal template As Midarel.Entity.TemplateEntity)
			If Settings Is Nothing Then Return

			Encoding = template.Encoding
			Dim formatString As String = template.GetTemplateValue(FormatAreas.Title)
			Dim sourceName() As String = formatString.Split(","c)

			Dim propValue As String = String.Empty
			Select Case sourceName(0).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase)
				Case True
					Dim propName As String = sourceName(1)
					propValue = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(propName, Settings.SystemSetting).ToString()
			End Select

			Using sw As New IO.StreamWriter(filePath, False, Encoding)
				sw.Write(template.GetTemplateValue(FormatAreas.Format, propValue))
			End Using

		End Sub

		''' <summary>
		''' Builds the outdoor rows for the outdoor writer in three steps. It clones each configured
		''' outdoor, inserts an extra row after each one for every additional model in its
		''' capacity's CombinedModel, and appends one synthetic outdoor per non-multi indoor. The
		''' conditions argument is not read.
		''' </summary>
		Private Function MakeOutputOutdoorList(ByVal conditions As IList(Of String)) As Midarel.Entity.OutdoorSetting()
			Dim outdoors As New List(Of Midarel.Entity.OutdoorSetting)
			For Each outdoor As Midarel.Entity.OutdoorSetting In Settings.OutdoorSettings
				outdoors.Add(outdoor.Clone())
			Next

			Dim modelNoOffset As Integer = 0
			' The For bound is evaluated once, so only the original rows are visited, and
			' modelNoOffset skips the rows inserted so far. Example with originals A (three
			' combined models) and B: A at index 0 gets copies at 1 and 2, numbered No+1 and No+2,
			' with ModelNo 2 and 3 and ParentID A.No. The offset becomes 2, so i = 1 reads B at
			' index 3.
			For i As Integer = 0 To outdoors.Count - 1
				Dim outdoor1 As Midarel.Entity.OutdoorSetting = outdoors(i + modelNoOffset)
				Dim capacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(outdoor1.UnitType, outdoor1.CapacityNo)
				For j As Integer = 1 To capacity.CombinedModel.Count - 1
					Dim outdoor2 As Midarel.Entity.OutdoorSetting = outdoor1.Clone()
					outdoor2.No = outdoor1.No + j
					outdoor2.ParentID = outdoor1.No
					outdoor2.ModelNo = j + 1
					outdoor2.ModelName = capacity.CombinedModel(j)
					outdoors.Insert(i + modelNoOffset + j, outdoor2)
				Next
				If capacity.CombinedModel.Count > 1 Then
					modelNoOffset += capacity.CombinedModel.Count - 1
				End If
			Next

			' Each writable non-multi indoor yields an outdoor row built from its indoor and
			' outdoor capacities. The row is numbered by the indoor's OutdoorUnitNo and
			' OutdoorLocalSerialNo and linked back through IndoorSerialNo = ModelID, which the
			' outdoor writer's second pass uses to find the indoor.
			For Each indoor As Midarel.Entity.IndoorSetting In Settings.ZoneSetting.GetIndoorList()
				If indoor.FileWrite <> Permissions.Available Then
					Continue For
				End If
				If indoor.IsMulti Then Continue For
				Dim indoorCapacity As Midarel.Entity.IndoorCapacity = EquipmentEntity.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo)
				Dim outdoorCapacity As Midarel.Entity.OutdoorCapacity = EquipmentEntity.GetOutdoorCapacity(indoor.UnitType, indoorCapacity.OutdoorNo)
				Dim outdoorForCustom As New Midarel.Entity.OutdoorSetting(indoor, indoorCapacity, outdoorCapacity)
				outdoorForCustom.No = indoor.OutdoorUnitNo
				outdoorForCustom.LocalSerialNo = indoor.OutdoorLocalSerialNo
				outdoorForCustom.IndoorSerialNo = indoor.ModelID
				outdoors.Add(outdoorForCustom)
			Next

			Dim serverInterface As New Dictionary(Of String, Integer)
			For Each item As Midarel.Entity.OutdoorSetting In outdoors
				Dim front As Integer = item.Server
				Dim back As String = item.InterfaceNo.ToString()
				Dim key As String = front.ToString() & back
				If item.IsCustom OrElse item.IsGeneric Then
					If Not serverInterface.ContainsKey(key) Then
						serverInterface.Add(key, 0)
					End If
				Else
					If Not serverInterface.ContainsKey(key) Then
						serverInterface.Add(key, 1)
					Else
						serverInterface(key) += 1
					End If
				End If
			Next

			Return outdoors.ToArray()
		End Function

#End Region

#Region "Getter"

		''' <summary>
		''' Returns 0 for a non-multi unit. For a multi unit it returns 1 plus the number of indoors
		''' on the same server whose ParentID equals its ModelID, so two children give 3.
		''' </summary>
		Private Function GetIndoorUnitGroupCount(ByVal indoor As Midarel.Entity.IndoorSetting) As Integer
			If indoor.IsMulti = False Then Return 0

			'Multi + 子機台数
			Dim result As Integer = 1
			Dim indoorList As List(Of Midarel.Entity.IndoorSetting) = Settings.ZoneSetting.GetIndoorListToServer(indoor.Server)
			indoorList.Sort()
			For Each item As Midarel.Entity.IndoorSetting In indoorList
				If indoor.ModelID = item.ParentID Then
					result += 1
				End If
			Next item

			Return result
		End Function

		''' <summary>
		''' Builds "serial,line,counter[,logic]" for a digital channel of the requested function. It
		''' returns an empty string when the channel serves another function, is a power meter, or
		''' has no unique interface number.
		''' </summary>
		Private Function GetIDioChannelLine(ByVal relay As Midarel.Entity.RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal serverNo As Integer, ByVal interfaceNo As Integer) As String
			If relay.Channels(counterNo).IOFunction <> targetIOFunction Then Return String.Empty
			If relay.Channels(counterNo).IOFunction = IOFunctions.PowerMeter Then Return String.Empty

			Dim dio As Integer = Settings.GetInterfaceUniqueNo(serverNo, interfaceNo, counterNo, IFFunctions.DigitalIO)
			If dio < 0 Then Return String.Empty
			' line is 110 plus the interface number. counter is 1-based and restarts after eight
			' channels, so counterNo 0 to 7 gives 1 to 8 and counterNo 9 gives 2. Example:
			' interface 2, counterNo 9 and serial 4 give "4,112,2".
			Dim line As Integer = 110 + relay.InterfaceNo
			Dim counter As Integer = counterNo + 1
			If counterNo >= 8 Then
				counter = counterNo - 8 + 1
			End If
			Dim serial As Integer = Settings.GetChannelSerialNo(dio, targetIOFunction)

			'補正
			If targetIOFunction = IOFunctions.FireAlarm AndAlso Settings.SystemSetting.ControllerBuiltInIO = Permissions.Available Then serial += 1

			Dim row As String = String.Empty
			row = serial.ToString()
			row = String.Format("{0},{1}", row, line)
			row = String.Format("{0},{1}", row, counter)

			Select Case targetIOFunction
				Case IOFunctions.FireAlarm, IOFunctions.DoorLock, IOFunctions.DemandControl
					' Signal logic is appended only for fire alarm, door lock and demand control,
					' and only when SystemSetting has a SignalLogic property whose value is 1.
					' Without that property nothing is appended.
					Dim pInfo As Reflection.PropertyInfo = GetType(Midarel.Entity.SystemSetting).GetProperty("SignalLogic")
					If pInfo IsNot Nothing AndAlso CType(pInfo.GetValue(Settings.SystemSetting, Nothing), Integer) = 1 Then
						row = String.Format("{0},{1}", row, Convert.ToInt32(CType(relay.Channels(counterNo).SignalLogic, Integer)))
					End If
			End Select

			Return row
		End Function

		''' <summary>
		''' Builds "serial,line,channel[,pulseConstant]" for a power-meter pulse channel. Unlike the
		''' digital version, the serial is the channel's own SerialNo, the channel number is not
		''' wrapped, and the unique-number lookup uses server 0.
		''' </summary>
		Private Function GetPulseChannelLine(ByVal relay As Midarel.Entity.RelayInterface, ByVal counterNo As Integer, ByVal targetIOFunction As IOFunctions, ByVal interfaceNo As Integer) As String
			If relay.Channels(counterNo).IOFunction <> targetIOFunction Then Return String.Empty
			If relay.Channels(counterNo).IOFunction <> IOFunctions.PowerMeter Then Return String.Empty

			Dim pulse As Integer = Settings.GetInterfaceUniqueNo(0, interfaceNo, counterNo, IFFunctions.PulseInterface)
			If pulse < 0 Then Return String.Empty
			Dim line As Integer = 110 + relay.InterfaceNo

			Dim row As String = String.Empty
			row = relay.Channels(counterNo).SerialNo.ToString()
			row = String.Format("{0},{1}", row, line)
			row = String.Format("{0},{1}", row, counterNo + 1)

			Dim pInfo As Reflection.PropertyInfo = GetType(Midarel.Entity.SystemSetting).GetProperty("PulseConstants")
			' The pulse constant is appended in invariant format, with '.' as the decimal point,
			' and only when SystemSetting has a PulseConstants property equal to 1.
			If pInfo IsNot Nothing AndAlso CType(pInfo.GetValue(Settings.SystemSetting, Nothing), Integer) = 1 Then
				row = String.Format("{0},{1}", row, relay.Channels(counterNo).PulseConstants.ToString(Globalization.CultureInfo.InvariantCulture.NumberFormat))
			End If

			Return row
		End Function

		''' <summary>
		''' Turns one demand alarm setting into a DemandModeEntity with a single target unit. It
		''' returns Nothing when DemandAlarm is -1 or the channel has no unique digital IO number.
		''' ChannelNo is 1-based, hence the -1 in the lookup.
		''' </summary>
		Private Function GetDemandMode(ByVal demand As Midarel.Entity.DemandAlarmEntity, ByVal targetUnitNo As Integer) As Midarel.SFC.Entity.DemandModeEntity
			Dim item As New Midarel.SFC.Entity.DemandModeEntity()
			If demand.DemandAlarm = -1 Then Return Nothing

			Dim serialNo As Integer = Settings.GetInterfaceUniqueNo(demand.ServerNo, demand.InterfaceNo, demand.ChannelNo - 1, IFFunctions.DigitalIO)
			If serialNo >= 0 Then
				item.DemandNo = Settings.GetChannelSerialNo(serialNo, IOFunctions.DemandControl)
			Else
				Return Nothing
			End If
			' The alarm value also serves as the control mode written in the demand row.
			item.ControlMode = demand.DemandAlarm
			item.TargetUnit.Add(targetUnitNo)

			Return item
		End Function

		''' <summary>
		''' Maps a power meter channel number, which is a pulse interface unique number, to the
		''' SerialNo of the matching power-meter channel on the compliant server. Interfaces and
		''' channels are scanned in order, and 0 is returned when nothing matches.
		''' </summary>
		Private Function GetPowerMeterNo(ByVal powerMeterChannel As Integer) As Integer
			Dim compliant As Midarel.Entity.ServerSetting = Settings.CompliantSetting
			For pulseNo As Integer = 0 To compliant.PulseCount - 1
				Dim relay As Midarel.Entity.RelayInterface = compliant.PulseInterface(pulseNo)
				For channelNo As Integer = 0 To relay.Channels.Length - 1
					Dim channel As Midarel.Entity.Channel = relay.Channels(channelNo)
					If channel.IOFunction = IOFunctions.PowerMeter Then
						Dim serialNo As Integer = Settings.GetInterfaceUniqueNo(0, pulseNo, channelNo, IFFunctions.PulseInterface)
						If serialNo = powerMeterChannel Then
							Return channel.SerialNo
						End If
					End If
				Next
			Next
			Return 0
		End Function

#End Region

	End Class
End Namespace
