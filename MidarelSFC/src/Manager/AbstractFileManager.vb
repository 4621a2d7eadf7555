' Base class for file output managers: a derived class implements OutputFiles and shares the
' settings, equipment, template collection and output-version object given here. The helpers turn
' template entries into text: ManufactureParameter changes a raw value by a named operation, and
' GlobalizeParameter rewrites numbers and dates with the invariant culture. OutputDefVersionFile
' uses both to fill the placeholders of a version-format template. OutputFixedFileWithCheckSetting
' picks a whole template by a system setting, and GetSelectValueFromIndoor matches an indoor unit
' against pattern entries. Both output methods overwrite the shared Encoding property with their
' template's encoding.
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.Common.Util

Namespace Manager

    ''' <summary>
    ''' ファイル操作の基底クラス
    ''' </summary>
    Public MustInherit Class AbstractFileManager

#Region "プロパティー"

        ''' <summary>
        ''' Both output methods stop early when this is Nothing, so without settings no version
        ''' block and no fixed file are produced.
        ''' </summary>
        Protected Property Settings() As Midarel.Entity.Settings

        ''' <summary>
        ''' Starts as UTF-8, but each output method replaces it with its template's encoding, so
        ''' afterwards it holds the encoding of the last template written.
        ''' </summary>
        Public Property Encoding() As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-8")

        Public Property EquipmentEntity() As EquipmentEntity

        Public Property TemplateCollection() As Midarel.Entity.TemplateCollection

        ''' <summary>
        ''' OutputDefVersionFile reads properties of this object by name through reflection to fill
        ''' the version values.
        ''' </summary>
        Public Property OutputVersion() As OutputVersionEntity = New OutputVersionEntity()

        Public Property IsSecretMode() As Boolean

#End Region

#Region "コンストラクタ"
        ''' <summary>
        ''' Stores the arguments in the properties' backing fields; Encoding and OutputVersion keep
        ''' their initialised defaults.
        ''' </summary>
        Public Sub New(ByVal settings As Midarel.Entity.Settings, ByVal equipmentEntity As EquipmentEntity, ByVal templateCollection As TemplateCollection)
            _settings = settings
            _equipmentEntity = equipmentEntity
            _templateCollection = templateCollection

        End Sub

#End Region

#Region "メソッド"

        Public MustOverride Sub OutputFiles(ByVal folder As String)

        ''' <summary>
        ''' 前に加工をし、パラメータの値を書き換える
        ''' </summary>
        Protected Sub ManufactureParameter(ByVal key As String, ByRef value As String, ByVal subValue As System.Collections.Generic.List(Of String))
            ' The key is matched case-insensitively, and an unknown key leaves value unchanged;
            ' every operation except "select" reads subValue(0), so the list must hold at least
            ' one entry. Arithmetic parses both operands with Double.Parse in the current culture,
            ' so non-numeric text throws; for example "1.5" with add and "2" becomes "3.5".
            Select Case key.ToLowerInvariant()
                Case "add"
                    value = CStr(Double.Parse(value) + Double.Parse(subValue(0)))
                Case "sub"
                    value = CStr(Double.Parse(value) - Double.Parse(subValue(0)))
                Case "mul"
                    value = CStr(Double.Parse(value) * Double.Parse(subValue(0)))
                Case "div"
                    value = CStr(Double.Parse(value) / Double.Parse(subValue(0)))
                ' If value parses as a date, subValue(0) is a date format string, e.g.
                ' "yyyy/MM/dd". Otherwise it is a composite format with value as {0}, e.g. "[{0}]"
                ' turns "abc" into "[abc]".
                Case "format"
                    Dim time As DateTime
                    If DateTime.TryParse(value, time) Then
                        value = Date.Parse(value).ToString(subValue(0))
                    Else
                        value = String.Format(subValue(0), value)
                    End If
                Case "select"
                    ' An empty or missing value is left as it is rather than mapped.
                    If String.IsNullOrEmpty(value) Then
                        Return
                    End If
                    ' Each entry reads "from,to" and the first case-insensitive match wins; e.g.
                    ' entries "0,OFF" and "1,ON" turn "1" into "ON". When nothing matches, value
                    ' is unchanged.
                    For Each s As String In subValue
                        Dim vL As String() = s.Split(","c)
                        If String.Equals(vL(0), value, System.StringComparison.InvariantCultureIgnoreCase) Then
                            value = vL(1)
                            Return
                        End If
                    Next
                Case "length"
                    ' Cuts the value to its first N characters; e.g. "ABCDEF" with "3" becomes
                    ' "ABC", and shorter values are kept.
                    If value.Length > Int32.Parse(subValue(0)) Then
                        value = value.Substring(0, Int32.Parse(subValue(0)))
                    End If
                Case "nullable"
                    ' The comparison is exact and case-sensitive; e.g. with entries "0" and "N/A",
                    ' a value of "0" becomes "N/A".
                    If String.Equals(value, subValue(0)) Then
                        value = subValue(1)
                    End If
            End Select

        End Sub

        ''' <summary>
        ''' 地域化処理を行う
        ''' </summary>
        Protected Sub GlobalizeParameter(ByVal type As String, ByRef value As String)
            ' An empty format makes the worker use the type's default invariant-culture text.
            GlobalizeParameter(type, value, String.Empty)
        End Sub

        ''' <summary>
        ''' 地域化処理を行う
        ''' </summary>
        Protected Sub GlobalizeParameter(ByVal type As String, ByRef value As String, ByVal format As String)
            ' The value is parsed in the current culture and written back in the invariant
            ' culture, so under a comma-decimal culture "1,5" becomes "1.5". Values that do not
            ' parse, and unknown type names, are left untouched.
            Select Case type.ToLowerInvariant()
                Case "single"
                    Dim fp As Single = 0.0F
                    If Single.TryParse(value, fp) Then
                        Dim outputValue As Single = Single.Parse(value)
                        Dim formatProvider As System.IFormatProvider = System.Globalization.CultureInfo.InvariantCulture
                        If String.IsNullOrEmpty(format) Then
                            value = outputValue.ToString(formatProvider)
                        Else
                            value = outputValue.ToString(format, formatProvider)
                        End If
                    End If
                Case "double"
                    Dim fp As Double = 0.0
                    If Double.TryParse(value, fp) Then
                        Dim outputValue As Double = Double.Parse(value)
                        Dim formatProvider As System.IFormatProvider = System.Globalization.CultureInfo.InvariantCulture
                        If String.IsNullOrEmpty(format) Then
                            value = outputValue.ToString(formatProvider)
                        Else
                            value = outputValue.ToString(format, formatProvider)
                        End If
                    End If
                ' Without a format the invariant default date pattern is used; with one, e.g.
                ' "yyyyMMdd", that pattern is applied.
                Case "datetime"
                    Dim time As DateTime
                    If DateTime.TryParse(value, time) Then
                        Dim outputValue As DateTime = Date.Parse(value)
                        Dim formatProvider As System.IFormatProvider = System.Globalization.CultureInfo.InvariantCulture
                        If String.IsNullOrEmpty(format) Then
                            value = outputValue.ToString(formatProvider)
                        Else
                            value = outputValue.ToString(format, formatProvider)
                        End If
                    End If
            End Select

        End Sub

        ''' <summary>
        ''' バージョンファイルを出力する
        ''' </summary>
        Protected Sub OutputDefVersionFile(ByVal filePath As String, ByVal template As TemplateEntity)
            ' A UTF8Encoding from the template is swapped for one without a byte order mark, so
            ' the file does not start with a BOM.
            Encoding = template.Encoding

            If TypeOf (Encoding) Is System.Text.UTF8Encoding Then
                Encoding = New System.Text.UTF8Encoding(False)
            End If

            ' The file is overwritten. Header and Shot are written before the Settings check, so
            ' when Settings is Nothing the file holds only those two parts and no footer.
            Using writer = New System.IO.StreamWriter(filePath, False, Encoding)
                '-# [Main]タグ
                writer.Write(template.GetTemplateValue(FormatAreas.Header, "-1"))
                '-# [Main]タグ下のスクショのコメントタグ
                writer.Write(template.GetTemplateValue(FormatAreas.Shot, "-1"))
                '-# VERSIONブロック
                If Settings Is Nothing Then
                    Return
                End If

                Dim verTemp As String = template.GetTemplateValue(FormatAreas.VersionFormat, "-1")
                ' The split only sizes the argument array: there is one slot per "{" plus one. For
                ' example, "Ver{0}.{1}" gives three slots, for keys 0 to 2. A slot with no
                ' VersionValue entry keeps its split fragment.
                Dim versionValueList As String() = verTemp.Split("{"c)
                For key As Integer = 0 To versionValueList.Length - 1
                    Dim propertyEntity As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.VersionValue, key.ToString())
                    If propertyEntity Is Nothing Then
                        Continue For
                    End If

                    Dim templateValue As String = propertyEntity.Value
                    Dim subValue As String() = Nothing
                    ' A value like "MajorVersion,add" splits into the property name and the
                    ' operation. A comma at position 0 is not treated as a separator.
                    If templateValue.IndexOf(",") > 0 Then
                        subValue = templateValue.Split(","c)
                        templateValue = subValue(0)
                    End If

                    If String.IsNullOrEmpty(templateValue) Then
                        versionValueList(key) = String.Empty
                    Else
                        ' "const"init,などの場合
                        If templateValue.StartsWith("const", System.StringComparison.InvariantCultureIgnoreCase) Then
                            versionValueList(key) = templateValue.Substring(5)
                        Else
                            versionValueList(key) = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(templateValue, _outputVersion).ToString()
                        End If
                    End If
                    ' When an operation is given, it runs first and globalization follows; for
                    ' "format", the entity's first SubValue is also passed on as the globalization
                    ' format.
                    If Not subValue Is Nothing AndAlso subValue.Length > 1 Then
                        ManufactureParameter(subValue(1), versionValueList(key), propertyEntity.SubValue)

                        If String.Equals(subValue(1).ToLowerInvariant(), "format") Then
                            GlobalizeParameter(propertyEntity.Type, versionValueList(key), propertyEntity.SubValue(0))
                        Else
                            GlobalizeParameter(propertyEntity.Type, versionValueList(key))
                        End If
                    Else
                        GlobalizeParameter(propertyEntity.Type, versionValueList(key))
                    End If
                Next

                ' The filled slots become the positional arguments of the format template. "\t"
                ' here is a literal backslash followed by t, since Visual Basic has no escapes,
                ' and each such pair becomes a line break.
                Dim verNo As String = String.Format(template.GetTemplateValue(FormatAreas.VersionFormat, "-1"), versionValueList)
                writer.Write(verNo.Replace("\t", vbCrLf))

                '-# [Main]タグをclose
                writer.Write(template.GetTemplateValue(FormatAreas.FooterShot, "-1"))
            End Using

        End Sub

        ''' <summary>
        ''' The Shot template is expected to read "SYSTEM,PropertyName". That property of
        ''' Settings.SystemSetting gives the key of the VersionFormat template, whose text is
        ''' written verbatim. Unlike OutputDefVersionFile, the template's encoding is used as given.
        ''' </summary>
        Protected Sub OutputFixedFileWithCheckSetting(ByVal filePath As String, ByVal template As TemplateEntity)
            If Settings Is Nothing Then
                Return
            End If

            Encoding = template.Encoding

            Dim checkTempByShot As String = template.GetTemplateValue(FormatAreas.Shot)
            Dim settingKey As String() = checkTempByShot.Split(","c)
            Dim keyValue As String = String.Empty
            ' Only the SYSTEM prefix is recognised; any other prefix leaves keyValue at its
            ' initial value.
            Select Case True
                Case settingKey(0).Equals("SYSTEM", System.StringComparison.InvariantCultureIgnoreCase)
                    Dim parameterName As String = settingKey(1)
                    keyValue = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(parameterName, Settings.SystemSetting).ToString()
            End Select

            Dim template_c As FormatEntity = template.GetTemplate(FormatAreas.VersionFormat, keyValue)
            ' Without a template for the key, no file is created.
            If template_c Is Nothing Then
                Return
            End If

            Using writer = New System.IO.StreamWriter(filePath, False, Encoding)
                writer.Write(template_c.Value)
            End Using

        End Sub

        ''' <summary>
        ''' 型変換
        ''' </summary>
        ''' <param name="parameter">パラメータ</param>
        ''' <param name="type">型</param>
        ''' <returns>変換後の値</returns>
        Protected Function ConvertValue(ByVal parameter As Object, ByVal type As String) As Object
            ' Type names are matched case-insensitively, and Convert uses the current culture;
            ' e.g. "42" with "INTEGER" gives a boxed 42. An unrecognised type name returns
            ' Nothing.
            Dim value As Object = Nothing
            Select Case True
                Case type.Equals("BOOLEAN", System.StringComparison.InvariantCultureIgnoreCase)
                    value = Convert.ToBoolean(parameter)
                Case type.Equals("INTEGER", System.StringComparison.InvariantCultureIgnoreCase)
                    value = Convert.ToInt32(parameter)
                Case type.Equals("LONG", System.StringComparison.InvariantCultureIgnoreCase)
                    value = Convert.ToInt64(parameter)
                Case type.Equals("DOUBLE", System.StringComparison.InvariantCultureIgnoreCase)
                    value = Convert.ToDouble(parameter)
                Case type.Equals("DATETIME", System.StringComparison.InvariantCultureIgnoreCase)
                    value = Convert.ToDateTime(parameter)
                Case type.Equals("STRING", System.StringComparison.InvariantCultureIgnoreCase)
                    value = parameter.ToString()
            End Select

            Return value
        End Function

        ''' <summary>
        ''' 室内機情報より取得する
        ''' </summary>
        ''' <param name="indoor">室内機情報</param>
        ''' <param name="subValue">選択値リスト</param>
        ''' <returns>出力値</returns>
        Protected Function GetSelectValueFromIndoor(ByVal indoor As Midarel.Entity.IndoorSetting, ByVal subValue As IEnumerable(Of String)) As String
            ' Builds the model key from the numeric model type, e.g. 3 gives "M3".
            Dim modelName As String = String.Format("M{0}", Convert.ToInt32(indoor.ModelType))

            Dim setting As String
            ' Multi takes precedence over Custom; a unit that is neither counts as Other.
            If indoor.IsMulti Then
                setting = "Multi"
            Else
                If indoor.IsCustom Then
                    setting = "Custom"
                Else
                    setting = "Other"
                End If
            End If

            ' Entries look like "Multi_M3,ABC" or "*_M*,DEF" and are checked in order, so the
            ' first match wins and wildcard entries belong last. A malformed entry throws only
            ' when it is reached, and throwing when nothing matches means callers never get an
            ' empty result.
            For Each s As String In subValue
                Dim colon As String() = s.Split(","c)
                If colon.Length < 2 Then
                    Throw New ArgumentException("テンプレートのSubVale値が不正です。(Parameter)")
                End If
                ' Only the first two underscore-separated parts are compared: the setting and the
                ' model.
                Dim keyList As String() = colon(0).Split("_"c)
                If keyList.Length < 2 Then
                    Throw New ArgumentException("テンプレートのSubVale値が不正です。(Keys)")
                End If

                Dim isSettingAll As Boolean = False
                Dim isModelAll As Boolean = False

                If keyList(0).Equals("*", System.StringComparison.OrdinalIgnoreCase) OrElse _
                    keyList(0).Equals(setting, System.StringComparison.OrdinalIgnoreCase) Then
                    isSettingAll = True
                End If
                If keyList(1).Equals("M*", System.StringComparison.OrdinalIgnoreCase) OrElse _
                    keyList(1).Equals(modelName, System.StringComparison.OrdinalIgnoreCase) Then
                    isModelAll = True
                End If

                If isSettingAll AndAlso isModelAll Then
                    Return colon(1)
                End If
            Next
            Throw New ArgumentException("テンプレートに該当する値がありません。")

        End Function

#End Region

    End Class

End Namespace
