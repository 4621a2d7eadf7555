' Writes a set of configuration files into one folder, one per template, and picks the writer by
' the template's extension. Before each write, the template's encoding is copied into the shared
' Encoding property, with UTF-8 switched to its BOM-less form, and the writer then uses that
' property. Network files are built from server setting 1, with a blank mask or gateway filled
' from the system-model defaults loaded in the constructor. Extensionless system files and XML
' replace-copies fill template placeholders from SystemSetting properties or constants. INI files
' get one template line per outdoor unit, including expanded combined-model children, and then one
' per indoor unit, with object IDs numbered in that order.
#Region "Option"
Option Explicit On
Option Infer Off
Option Strict On
#End Region

#Region "Imports"
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility
Imports Midarel.Entity
Imports PSC.Framework.Util
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
#End Region

Namespace Manager
Public Class MultiRemoteFileManager
    Inherits AbstractFileManager

#Region "Fields"
    ''' <summary>
    ''' The dot is stripped from a mask or gateway to test whether any digits remain, so "..."
    ''' counts as blank.
    ''' </summary>
    Private Const addressSplitChar As Char = "."c : Private Const templateSplitChar As Char = ","c
    ''' <summary>
    ''' Base object ID: the line at running position n gets &amp;H2000 + n, and ParentID fields are
    ''' mapped into the same numbering.
    ''' </summary>
    Private Const startObjectID As Integer = &H2000
    ''' <summary>
    ''' Defaults for the configured system type and model, loaded once; when this is Nothing, a
    ''' blank mask or gateway is written as it stands.
    ''' </summary>
    Private _systemDefault As SystemModelDefault
#End Region

#Region "Constructor"
    Public Sub New( _
        ByVal settings As Settings, _
        ByVal equipmentEntity As EquipmentEntity, _
        ByVal templateCollection As TemplateCollection)

        MyBase.New(settings, equipmentEntity, templateCollection)
        Dim sysdefManager As New SystemModelDefaultManager()
        _systemDefault = sysdefManager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)

    End Sub
#End Region

    ''' <summary>
    ''' Templates are handled in collection order. The extension is compared upper-cased, so ".xml"
    ''' and ".XML" both match. A template with any other extension produces no file, and an empty
    ''' extension means an extensionless system file.
    ''' </summary>
    Public Overrides Sub OutputFiles(ByVal folder As String)

        For Each template As TemplateEntity In Me.TemplateCollection.Items
            Select Case template.Extension.ToUpperInvariant
                Case ".NETWORK" : OutputNetworkFile(folder, template)
                Case ".XML" : OutputXmlFile(folder, template)
                Case ".INI" : OutputConfigFile(folder, template)
                Case "" : OutputSystemFile(folder, template)
            End Select
        Next

    End Sub

#Region "Output File"
    Private Sub OutputNetworkFile( _
        ByVal directory As String, _
        ByVal template As TemplateEntity)

        ' Each wrapper sets Encoding first because the writer it calls opens its StreamWriter with
        ' that shared property.
        SetEncoding(template)
        ' Only server number 1 of ServerSettings is written to the network file.
        OutputNetworkSettingFile( _
            Path.Combine(directory, template.FileName), template, 1)

    End Sub

    Private Sub OutputSystemFile( _
        ByVal directory As String, _
        ByVal template As TemplateEntity)

        SetEncoding(template)
        OutputSystemSettingFile( _
            Path.Combine(directory, template.FileName), template)

    End Sub

    Private Sub OutputConfigFile( _
        ByVal directory As String, _
        ByVal template As TemplateEntity)

        SetEncoding(template)
        Me.OutputObjectListFile( _
            Path.Combine(directory, template.FileName), template)

    End Sub

    Private Sub OutputXmlFile( _
        ByVal directory As String, _
        ByVal template As TemplateEntity)

        SetEncoding(template)
        ' Only XML templates whose SourceType begins with REPLACECOPY, in any case, produce a
        ' file; others are skipped.
        If template.SourceType.StartsWith("REPLACECOPY", StringComparison.InvariantCultureIgnoreCase) Then
            OutputXmlReplaceCopyFile( _
                Path.Combine(directory, template.FileName), template)
        End If

    End Sub
#End Region

    Private Sub OutputNetworkSettingFile( _
        ByVal filePath As String, _
        ByVal template As TemplateEntity, _
        ByVal serverNo As Integer)

        Dim server As ServerSetting
        server = Settings.ServerSettings(serverNo)

        Dim ip As String : Dim mask As String : Dim gateway As String
        ip = server.IPAddress : mask = server.SubnetMask : gateway = server.DefaultGateway

        If String.IsNullOrEmpty(mask.Replace(addressSplitChar.ToString(), String.Empty)) AndAlso Not _systemDefault Is Nothing Then mask = _systemDefault.DefaultNetMask
        If String.IsNullOrEmpty(gateway.Replace(addressSplitChar.ToString(), String.Empty)) AndAlso Not _systemDefault Is Nothing Then gateway = _systemDefault.DefaultGateway

        ip = StringUtility.FixAddressString(ip)
        mask = StringUtility.FixAddressString(mask)
        gateway = StringUtility.FixAddressString(gateway)

        Dim length As Integer
        ' The format string receives {0} = IP, {1} = the value GetSubnetMaskLength returns for the
        ' mask, and {2} = gateway.
        length = StringUtility.GetSubnetMaskLength(mask)
        Dim objects() As Object = {ip, length, gateway}

        Dim formatValue As FormatEntity
        ' The object-area key is the server type's name, so each server type needs its own entry
        ' in the template.
        formatValue = template.GetTemplate(FormatAreas.OBJECT_AREA, Me.Settings.ServerType.ToString())

        Dim directValue As String
        directValue = String.Format(formatValue.Value, objects)

        ' Passing False overwrites any existing file rather than appending.
        Using writer As New StreamWriter(filePath, False, Encoding)
            writer.Write(directValue)
        End Using

    End Sub

    Private Sub OutputSystemSettingFile( _
        ByVal filePath As String, _
        ByVal template As TemplateEntity)

        Dim headerValue As String
        headerValue = template.GetTemplateValue(FormatAreas.OBJECT_AREA, "-1")
        Dim data() As String
        ' Splitting on "{" only sizes the array: a header with N placeholders yields N+1 pieces,
        ' and keys "0" to "N" are tried. Example: "IP={0}" plus "PORT={1}" gives 3 pieces, and
        ' keys "0", "1" and "2" are looked up.
        data = headerValue.Split(CChar("{"))

        Using writer As New StreamWriter(filePath, False, Encoding)

            For i As Integer = 0 To data.Length - 1
                Dim format As FormatEntity
                format = template.GetTemplate(FormatAreas.FORMAT_AREA, i.ToString())
                ' A piece with no format entry keeps its raw split text; this matters only if the
                ' header references that index.
                If format Is Nothing Then Continue For
                Dim splitData As String
                splitData = format.Value

                ' The format value is a SystemSetting property name, read by reflection and turned
                ' into text with ToString.
                data(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(splitData, Me.Settings.SystemSetting).ToString()
            Next
            Dim result As String
            result = String.Format(template.GetTemplateValue(FormatAreas.OBJECT_AREA, "-1"), data)
            writer.Write(result)

        End Using

    End Sub

    Private Sub OutputObjectListFile( _
        ByVal filePath As String, _
        ByVal template As TemplateEntity)

#Region "Define"
        Dim outdoorObjectsString As String : Dim outdoorObjects() As String : Dim outdoorCount As Integer
        Dim indoorObjectsString As String : Dim indoorObjects() As String : Dim indoorCount As Integer
#End Region

        Using writer As New StreamWriter(filePath, False, Encoding)
            outdoorCount = 0
            ' outdoorCount is the running line number across the whole file, so outdoor lines take
            ' positions 0, 1, 2 and so on in GetAllOutdoorSettings order.
            For Each parent As OutdoorSetting In Me.GetAllOutdoorSettings()
                outdoorObjects = Me.GetOutputOutdoorObjects(parent, template, outdoorCount)
                outdoorObjectsString = String.Format(template.GetTemplateValue(FormatAreas.OBJECT_AREA, "-1"), outdoorObjects)
                writer.WriteLine(outdoorObjectsString)
                outdoorCount += 1
            Next

            ' indoorCount stays fixed at the total number of outdoor lines, while outdoorCount
            ' keeps counting through the indoor loop.
            indoorCount = outdoorCount
            For Each child As IndoorSetting In Me.Settings.ZoneSetting.GetIndoorList()
                ' The arguments land as unitCount = running position and outdoorCount = fixed
                ' outdoor total. Example: with 3 outdoor lines, the first indoor line gets No 3
                ' and ObjectID &H2003, and an indoor child with ParentID 1 gets &H2000 + 3 + 0 =
                ' &H2003.
                indoorObjects = Me.GetOutputIndoorObjects(child, template, outdoorCount, indoorCount)
                indoorObjectsString = String.Format(template.GetTemplateValue(FormatAreas.OBJECT_AREA, "-1"), indoorObjects)
                writer.WriteLine(indoorObjectsString)
                ' This advances the running position shared with the outdoor loop, which keeps
                ' indoor object IDs after the outdoor ones.
                outdoorCount += 1
            Next
        End Using

    End Sub

    Private Sub OutputXmlReplaceCopyFile( _
        ByVal filePath As String, _
        ByVal template As TemplateEntity)

        ' The source file path is relative to the application folder and comes from the template's
        ' source area.
        Dim copySource As String : copySource = Path.Combine(AppUtils.GetAppPath(), template.GetTemplateValue(FormatAreas.SOURCE_AREA))
        ' When the source is missing, nothing is written and any existing output file is left in
        ' place.
        If Not File.Exists(copySource) Then Exit Sub
        If File.Exists(filePath) Then File.Delete(filePath)

        Dim text As String = String.Empty
        Using copySourceReader As New StreamReader(copySource, Me.Encoding)
            text = copySourceReader.ReadToEnd()
        End Using
        Dim count As Integer
        ' ReDim parameter(count) creates count+1 slots (0 to count), so the object-area value is
        ' the highest placeholder index. Example: "3" gives four slots and looks up keys "0" to
        ' "3".
        count = Convert.ToInt32(template.GetTemplateValue(FormatAreas.OBJECT_AREA))
        Dim parameter() As String
        ReDim parameter(count)

        For i As Integer = 0 To parameter.Length - 1
            Dim format As FormatEntity
            format = template.GetTemplate(FormatAreas.FORMAT_AREA, i.ToString())
            If format Is Nothing Then Continue For
            Dim value As String : Dim splitString() As String
            ' Entries take the form "CONST,text" or "SYSTEM,PropertyName": the first field picks
            ' the source and the second gives the literal or the SystemSetting property.
            value = format.Value : splitString = value.Split(CChar(","))
            Dim index As Integer
            Dim contitution As Boolean

            index = 0 : contitution = True
            ' The first case whose test equals True runs. Any other first field leaves the slot
            ' Nothing, which String.Format writes as empty text.
            Select Case contitution
                Case splitString(index).Equals("CONST", StringComparison.InvariantCultureIgnoreCase)
                    parameter(i) = splitString(index + 1)
                Case splitString(index).Equals("SYSTEM", StringComparison.InvariantCultureIgnoreCase)
                    Dim systemProperty As String : systemProperty = splitString(index + 1)
                    parameter(i) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(systemProperty, Me.Settings.SystemSetting).ToString()
            End Select
            If format.IsBehave Then
                Me.ManufactureParameter(format.Behavior, parameter(i), format.SubValue)
            End If
        Next
        Using writer As New StreamWriter(filePath, False, Encoding)
            ' The copied file text is itself the format string, so its {0} to {count} take the
            ' parameters. Any literal brace in it must be doubled, or String.Format throws
            ' FormatException.
            Dim replaceText As String = String.Format(text, parameter)
            writer.Write(replaceText)
        End Using

    End Sub

    Private Sub SetEncoding( _
        ByVal template As TemplateEntity)

        'UTF-8を使うとBOMが付与されるためBOMがつかないようにする
        Me.Encoding = template.Encoding
        ' Encoding is shared by every writer in this class, so it is reset per template; encodings
        ' other than UTF-8 pass through unchanged.
        If TypeOf Me.Encoding Is System.Text.UTF8Encoding Then
            Me.Encoding = New System.Text.UTF8Encoding(False)
        End If

    End Sub

#Region "update([2.4.3]表示灯オブジェクト追加対応 2012/03/15)"
    ''' <summary>複数室外機を含むすべての室外機を取得するメソッド</summary>
    ''' <returns>親子室外機リスト</returns>
    ''' <remarks></remarks>
    Private Function GetAllOutdoorSettings() As OutdoorSetting()

        ' The list holds each parent followed directly by its combined-model children;
        ' OutputObjectListFile numbers lines by position in this list, so this order fixes the
        ' object IDs.
        Dim list As New List(Of OutdoorSetting)
        Dim capacity As OutdoorCapacity
        For Each parent As OutdoorSetting In Me.Settings.OutdoorSettings
            list.Add(parent.Clone())
            ' CombinedModel entry 0 is not expanded; children come from entries 1 onward. Example:
            ' a parent with No 4 and three combined models adds children No 5 and 6, each with
            ' ParentID 4 and ModelNo 2 and 3 respectively.
            capacity = Me.EquipmentEntity.GetOutdoorCapacity(CInt(parent.UnitType), parent.CapacityNo)

            Dim child As OutdoorSetting
            For i As Integer = 1 To capacity.CombinedModel.Count - 1
                child = parent.Clone()
                child.No = parent.No + i
                child.ParentID = parent.No
                child.ModelNo = i + 1
                child.ModelName = capacity.CombinedModel(i)
                list.Add(child)
            Next
        Next
        Return list.ToArray()

    End Function
#End Region

    ''' <summary>
    ''' Returns the last digit of the rightmost run of three consecutive digits in ModelName, or -1
    ''' when there is no such run. The greedy ".*" pushes the match right: in "AB-1234", ".*" takes
    ''' "AB-1" and "234" follows, so NO is 4. NumberStyles.None suffices because the group is a
    ''' single digit.
    ''' </summary>
    Private Function GetOutdoorDevelopmentNo(ByVal outdoor As OutdoorSetting) As Integer

        Dim devNo As Integer
        devNo = -1

        Dim pattern As String
        pattern = ".*\d{2}(?<NO>\d)"
        Dim options As RegexOptions
        options = RegexOptions.CultureInvariant Or RegexOptions.Compiled
        Dim regex As New Regex(pattern, options)

        Dim result As Match
        result = regex.Match(outdoor.ModelName)
        If result.Success Then
            Const parseStyle As Globalization.NumberStyles = Globalization.NumberStyles.None
            devNo = Integer.Parse(result.Result("${NO}"), parseStyle, Globalization.CultureInfo.InvariantCulture)
        End If

        Return devNo

    End Function

    ''' <summary>
    ''' Fills one outdoor line. The object-area header is split on "{" only to size the slot array,
    ''' and each index with a format entry is filled according to its kind; unitCount is the line's
    ''' running position.
    ''' </summary>
    Private Function GetOutputOutdoorObjects( _
        ByVal outdoor As OutdoorSetting, _
        ByVal template As TemplateEntity, _
        ByVal unitCount As Integer) As String()

        Dim headerValue As String
        headerValue = template.GetTemplateValue(FormatAreas.OBJECT_AREA, "-1")
        Dim dataObject() As String
        dataObject = headerValue.Split(CChar("{"))

        For index As Integer = 0 To dataObject.Length - 1

            Dim format As FormatEntity
            format = template.GetTemplate(FormatAreas.FORMAT_AREA, index.ToString())
            If format Is Nothing Then Continue For
            Dim splitData As String
            splitData = format.Value
            ' The first matching kind wins. Any other name falls to Case Else, which reads that
            ' property of the outdoor unit by reflection and passes it through CInt, so the
            ' property must convert to an integer.
            Select Case True
                Case splitData.Equals("Const", StringComparison.InvariantCultureIgnoreCase)
                    dataObject(index) = format.SubValue(0)
                Case splitData.Equals("No", StringComparison.InvariantCultureIgnoreCase)
                    dataObject(index) = unitCount.ToString("D")
                Case splitData.Equals("ParentID", StringComparison.InvariantCultureIgnoreCase)
                    Dim id As Integer : id = 0 '親フラグが立ってたら0
                    ' Maps ParentID p to &H2000 + p - 1, the same ID that the line at position p-1
                    ' receives; parents write 0.
                    If Not outdoor.IsParent Then id = startObjectID + (outdoor.ParentID - 1)
                    dataObject(index) = String.Format(format.SubValue(0), id)
                Case splitData.Equals("ObjectID", StringComparison.InvariantCultureIgnoreCase)
                    dataObject(index) = String.Format(format.SubValue(0), startObjectID + unitCount)
                Case splitData.Equals("SelectUnitType", StringComparison.InvariantCultureIgnoreCase)
                    dataObject(index) = Me.GetSelectUnitType(format.SubValue, outdoor)
                Case Else
                    Dim information As Integer
                    information = CInt(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(splitData, outdoor))
                    dataObject(index) = String.Format(format.SubValue(0), information)
            End Select

        Next

        Return dataObject

    End Function

    ''' <summary>
    ''' Indoor counterpart of GetOutputOutdoorObjects. unitCount is the running position after all
    ''' outdoor lines, and outdoorCount is the fixed outdoor total used to offset parent IDs.
    ''' </summary>
    Private Function GetOutputIndoorObjects( _
        ByVal indoor As IndoorSetting, _
        ByVal template As TemplateEntity, _
        ByVal unitCount As Integer, _
        ByVal outdoorCount As Integer) As String()

        Dim headerValue As String
        headerValue = template.GetTemplateValue(FormatAreas.OBJECT_AREA, "-1")
        Dim dataObject() As String
        dataObject = headerValue.Split(CChar("{"))

        For index As Integer = 0 To dataObject.Length - 1

            Dim format As FormatEntity
            format = template.GetTemplate(FormatAreas.FORMAT_AREA, index.ToString())
            If format Is Nothing Then Continue For
            Dim splitData As String
            splitData = format.Value
            Select Case True
                Case splitData.Equals("Const", StringComparison.InvariantCultureIgnoreCase)
                    dataObject(index) = format.SubValue(0)
                Case splitData.Equals("No", StringComparison.InvariantCultureIgnoreCase)
                    dataObject(index) = unitCount.ToString("D")
                Case splitData.Equals("ParentID", StringComparison.InvariantCultureIgnoreCase)
                    Dim id As Integer : id = 0 '親フラグが立ってたら0
                    ' The offset by the outdoor total maps indoor ParentID p to the ID of line
                    ' outdoorCount + p - 1.
                    If Not indoor.IsParent Then id = startObjectID + outdoorCount + (indoor.ParentID - 1)
                    dataObject(index) = String.Format(format.SubValue(0), id)
                Case splitData.Equals("ObjectID", StringComparison.InvariantCultureIgnoreCase)
                    dataObject(index) = String.Format(format.SubValue(0), startObjectID + unitCount)
                Case splitData.Equals("SelectUnitType", StringComparison.InvariantCultureIgnoreCase)
                    ' Passing Nothing for the outdoor unit makes GetSelectUnitType use "In" as the
                    ' first key part.
                    dataObject(index) = Me.GetSelectUnitType(format.SubValue, Nothing, indoor)
                Case Else
                    Dim information As Integer
                    information = CInt(PSC.Framework.Util.ReflectionUtils.GetPropertyValue(splitData, indoor))
                    dataObject(index) = String.Format(format.SubValue(0), information)
            End Select

        Next

        Return dataObject

    End Function

    ''' <summary>
    ''' Builds a three-part key (In or Out, category, number) from the unit. It returns the
    ''' replacement text of the first SubValue entry whose key parts all match, where "*" matches
    ''' anything and comparison ignores case.
    ''' </summary>
    Private Function GetSelectUnitType( _
        ByVal subValue As List(Of String), _
        Optional ByVal outdoor As OutdoorSetting = Nothing, _
        Optional ByVal indoor As IndoorSetting = Nothing) As String

        '型指定
        Dim isOutdoor As Boolean : isOutdoor = (outdoor IsNot Nothing)
        ' isOutdoor is taken before the empty instances are substituted, so it still reflects the
        ' caller's argument, while the flag checks below need no null tests.
        outdoor = If(outdoor Is Nothing, New OutdoorSetting(), outdoor)
        indoor = If(indoor Is Nothing, New IndoorSetting(), indoor)

        Dim search1 As String : search1 = If(isOutdoor, "Out", "In")
        Dim search2 As String : search2 = String.Empty
        Dim search3 As Integer : search3 = 0

        ' Branch order matters: indoor multi is checked before outdoor multi, and both before
        ' custom. Only outdoor multi with TogetherSmartManager None sets the number part, to 1
        ' when the development digit is 5 or more; -1, meaning no digit found, keeps 0.
        If indoor.IsMulti Then
            search2 = "Multi"
        ElseIf outdoor.IsMulti Then
            search2 = "Multi"
            If Me.Settings.SystemSetting.TogetherSmartManager = Permissions.None Then
                'NVアンチが何か知らんがややこしい仕様にしたせいで室内機が考慮されていない
                Dim devNo As Integer : devNo = Me.GetOutdoorDevelopmentNo(outdoor)
                If devNo >= 5 Then search3 = 1
            End If
        ElseIf outdoor.IsCustom OrElse indoor.IsCustom Then
            '室外リプレースは2パターンの機種でシステム組まれるので初現れた方で指定
            If isOutdoor Then indoor = Me.Settings.ZoneSetting.GetConnectedIndoorList(outdoor, True)(0)
            If indoor.ModelType = ModelTypes.RDA Then
                search2 = "Package"
                If indoor.ModelName.StartsWith("RDA-MAP", StringComparison.InvariantCultureIgnoreCase) Then
                    search3 = 1
                ElseIf indoor.ModelName.StartsWith("RDA-BP", StringComparison.InvariantCultureIgnoreCase) Then
                    search3 = 2
                End If
            Else
                search2 = "Custom"
            End If
        Else
            search2 = "Other"
        End If

        ' Entries are tried in list order, so an early wildcard entry shadows later specific ones.
        ' Example: key Out/Multi/1 matches both "Out_Multi_*,X" and "*_*_1,Y", and whichever comes
        ' first is returned.
        For Each replace As String In subValue

            'そのままだと解析し辛いデータなのでパース
            '"Out_Package_0,Package-Set" : "Type_ModelType_Num,ReplaceWord" : カンマ分割でインデックス"0":設置場所・種類と置換文字はカンマ区切り
            Dim separater() As String : separater = replace.Split(CChar(","))

            'データ不足は論外で！
            If separater.Length < 2 Then Throw New ArgumentException("テンプレートのSubVale値が不正です。(Parameter)")
            ' Only the text before the first comma forms the key, and only the second comma field
            ' is returned.
            Dim keyword() As String : keyword = separater(0).Split(CChar("_"))

            'keywordはTYPE,ModelType,モジュール番号なので3データないと機能しない
            If keyword.Length < 3 Then Throw New ArgumentException("テンプレートのSubVale値が不正です。(Keys)")

            Dim conditionFirst As Boolean : conditionFirst = False
            Dim conditionSecond As Boolean : conditionSecond = False
            Dim conditionThird As Boolean : conditionThird = False

            'それぞれが"*"指定で完全一致検索と部分一致検索両用可能
            If keyword(0).Equals("*", StringComparison.OrdinalIgnoreCase) OrElse keyword(0).Equals(search1, StringComparison.OrdinalIgnoreCase) Then conditionFirst = True
            If keyword(1).Equals("*", StringComparison.OrdinalIgnoreCase) OrElse keyword(1).Equals(search2, StringComparison.OrdinalIgnoreCase) Then conditionSecond = True
            If keyword(2).Equals("*", StringComparison.OrdinalIgnoreCase) OrElse keyword(2).Equals(search3.ToString(), StringComparison.OrdinalIgnoreCase) Then conditionThird = True

            If conditionFirst AndAlso conditionSecond AndAlso conditionThird Then
                Return separater(1)
            End If

        Next
        'ヒットしなかった場合はBIVort
        Return "_"

    End Function

End Class
End Namespace
