' Reads a folder of definition files and copies their values into the Settings passed to the
' constructor. The constructor resolves the model defaults for the settings' system type and model
' number, then loads the template collection from the template path those defaults give.
' ReadDefFileSetting picks which readers run, based on system type and server type. Each text
' reader fetches its template by name, sorts its items, and skips comment lines and lines whose
' cell count differs from the template's header line. It then maps each cell index to a target
' property through the template's ConvertSource entries. The binary reader decodes fixed byte
' offsets instead, and ConvertValueInvariant turns text cells into the type that a template entry
' names.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports Midarel.Entity
Imports Midarel.Manager
Imports Midarel.SFC.Entity


Namespace Manager
    Public Class ReadDefFileManager
        ''' <summary>
        ''' These are the template names for the four zone-name files. Each one selects a different
        ''' file in ReadZoneNameDef, paired with a different target collection at the call site.
        ''' </summary>
        Private ReadOnly SourceTypeReadFloor As String = "ReadFloorNameFile"      'フロア
        Private ReadOnly SourceTypeReadTenant As String = "ReadTenantNameFile"    'テナント
        Private ReadOnly SourceTypeReadArea As String = "ReadAreaNameFile"        'エリア
        Private ReadOnly SourceTypeReadAnbun As String = "ReadAnbunNameFile"      'ＳＡ分表

        ''' <summary>
        ''' Every reader writes into this object's SystemSetting, ZoneNameSetting or ZoneSetting
        ''' rather than returning values.
        ''' </summary>
        Protected Property Settings() As Settings

        Public Property TemplateCollection() As TemplateCollection

        Protected Property SystemDefault As SystemModelDefault

        Public Sub New(ByVal settings As Settings)
            Me.Settings = settings
            Dim manager As New SystemModelDefaultManager
            ' Passing True makes a missing model or BMS entry throw ArgumentException here, so
            ' construction fails instead of leaving SystemDefault empty.
            Me.SystemDefault = manager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)

            Dim templateManager As New TemplateManager
            ' Every reader takes its template from this collection, so the template file must hold
            ' an entry for each name the chosen readers request.
            Me.TemplateCollection = templateManager.Load(SystemDefault.GetTemplateFullPath)
        End Sub

        ''' <summary>
        ''' Runs the readers that fit the configured system type and reads nothing for any other
        ''' type; for EMS, only the ECC server type reads files. An exception from any reader, such
        ''' as a missing file, stops the remaining reads, and values already written stay in
        ''' Settings.
        ''' </summary>
        Public Sub ReadDefFileSetting(ByVal defFolderPath As String)
            Select Case Me.Settings.SystemType
                Case SystemTypes.EMS
                    Select Case Me.Settings.ServerType
                        Case ServerTypes.ECC
                            ReadReportDef(defFolderPath)                                                                                        'レポート設定
                            ' Runs after ReadReportDef and clears the monthly readings list before
                            ' filling it, so it replaces earlier readings rather than merging with
                            ' them.
                            ReadReportDefMonthly(defFolderPath)                                                                                 '月間検針日設定
                            ReadSummerTimeDef(defFolderPath)                                                                                    '夏時間
                            ReadZoneNameDef(defFolderPath, Me.SourceTypeReadFloor, Me.Settings.ZoneNameSetting.FloorNames)                      'フロア
                            ReadZoneNameDef(defFolderPath, Me.SourceTypeReadTenant, Me.Settings.ZoneNameSetting.TenantNames)                    'テナント
                            ReadZoneNameDef(defFolderPath, Me.SourceTypeReadArea, Me.Settings.ZoneNameSetting.AreaNames)                        'エリア
                            ReadZoneNameDef(defFolderPath, Me.SourceTypeReadAnbun, Me.Settings.ZoneNameSetting.MonthlyReportTenants)            'ＳＡ分表

                    End Select

                ' These types keep report settings in a binary file instead of the text report and
                ' monthly files. They read summer time only when the model defaults set
                ' CorrectSummerTime.
                Case SystemTypes.FCU_MULTI, SystemTypes.KEYMODUL_HC
                    ReadReportDefBinary(defFolderPath)                                                                                  'レポート設定
                    ReadZoneNameDef(defFolderPath, Me.SourceTypeReadFloor, Me.Settings.ZoneNameSetting.FloorNames)                      'フロア
                    ReadZoneNameDef(defFolderPath, Me.SourceTypeReadTenant, Me.Settings.ZoneNameSetting.TenantNames)                    'テナント
                    ReadZoneNameDef(defFolderPath, Me.SourceTypeReadArea, Me.Settings.ZoneNameSetting.AreaNames)                        'エリア
                    ReadZoneNameDef(defFolderPath, Me.SourceTypeReadAnbun, Me.Settings.ZoneNameSetting.MonthlyReportTenants)            'ＳＡ分表
                    If Me.SystemDefault.CorrectSummerTime Then ReadSummerTimeDef(defFolderPath) '夏時間


                ' Only floor names and air-conditioner unit names are read for BACnet.
                Case SystemTypes.BACNET
                    ReadZoneNameDef(defFolderPath, Me.SourceTypeReadFloor, Me.Settings.ZoneNameSetting.FloorNames)                      'フロア
                    ReadAcNameDef(defFolderPath)                                                                                        '空調機

            End Select
        End Sub

#Region "  メソッド定義"

        ''' <summary>
        ''' Reads the report settings text file into SystemSetting. A DailyReport cell is parsed
        ''' with invariant culture, and an unparsable value throws FormatException out of the whole
        ''' read. Other cells go through ConvertValueInvariant, which falls back to a default value
        ''' instead of throwing. Every accepted line writes the same properties, so with several
        ''' data lines the last one wins.
        ''' </summary>
        Private Sub ReadReportDef(ByVal defFolderPath As String)
            Dim template As TemplateEntity = Me.TemplateCollection.GetTemplate("ReadReportFile")                                        '定義ファイル取得
            template.Items.Sort()                                                                                               'Templateの6つエリアを並び替えする
            Dim filename As String = Path.Combine(defFolderPath, template.FileName)
            Using sr As New StreamReader(filename, template.Encoding)

                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine
                    ' Lines beginning with the template's comment marker are dropped before
                    ' splitting.
                    If line.StartsWith(template.LineComment) Then
                        Continue While
                    End If

                    Dim cells As String() = line.Split(Convert.ToChar(template.Separator))
                    If cells.Length = 0 Then Continue While

                    Dim headerItem As FormatEntity = template.GetTemplate(FormatAreas.HeaderLine)
                    ' The header line's value fixes the expected column count. For example, a
                    ' header of five separated names rejects any line that splits into four or six
                    ' cells. This also drops a blank line unless the header has a single column.
                    If headerItem.Value.Split(Convert.ToChar(template.Separator)).Length <> cells.Length Then Continue While

                    For i As Integer = 0 To cells.Length - 1
                        '読込みつ内容
                        Dim sysSetting As FormatEntity = template.Items.GetFormat(FormatAreas.ConvertSource, i.ToString)
                        If sysSetting Is Nothing Then Continue For

                        Select Case True
                            Case sysSetting.Value.Equals("DailyReport", StringComparison.OrdinalIgnoreCase)                             '日検針日
                                Me.Settings.SystemSetting.DailyReport = Date.Parse(cells(i), CultureInfo.InvariantCulture.DateTimeFormat)


                            Case Else
                                '共通プロパティ設定
                                PSC.Framework.Util.ReflectionUtils.SetPropertyValue(sysSetting.Value, Me.Settings.SystemSetting, Me.ConvertValueInvariant(cells(i), sysSetting.Type))
                        End Select

                    Next
                End While

            End Using

        End Sub

        ''' <summary>
        ''' Builds one MonthlyMeterReadingEntity per accepted line and appends it after the list is
        ''' cleared, so the list ends up in file order with one entry per accepted line. An entity
        ''' is added even when none of its columns map to a template entry.
        ''' </summary>
        Private Sub ReadReportDefMonthly(ByVal defFolderPath As String)
            Dim template As TemplateEntity = Me.TemplateCollection.GetTemplate("ReadReportMonthly")                                        '定義ファイル取得
            template.Items.Sort()                                                                                               'Templateの6つエリアを並び替えする
            Me.Settings.SystemSetting.MonthlyMeterReadings.Clear()
            Dim filename As String = Path.Combine(defFolderPath, template.FileName)               '各々の納品資料
            Using sr As New StreamReader(filename, template.Encoding)
                Dim Monthly As Midarel.Entity.MonthlyMeterReadingEntity
                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine
                    If line.StartsWith(template.LineComment) Then
                        Continue While
                    End If

                    Dim cells As String() = line.Split(Convert.ToChar(template.Separator))
                    If cells.Length = 0 Then Continue While

                    Dim headerItem As FormatEntity = template.GetTemplate(FormatAreas.HeaderLine)
                    If headerItem.Value.Split(Convert.ToChar(template.Separator)).Length <> cells.Length Then Continue While
                    ' A fresh entity for each line keeps list entries from sharing one object.
                    Monthly = New Midarel.Entity.MonthlyMeterReadingEntity
                    For i As Integer = 0 To cells.Length - 1
                        '読込みつ内容
                        Dim sysSetting As FormatEntity = template.Items.GetFormat(FormatAreas.ConvertSource, i.ToString)
                        If sysSetting Is Nothing Then Continue For

                        Select Case True
                            Case sysSetting.Value.Equals("YearMonth", StringComparison.OrdinalIgnoreCase)
                                ' YearMonth is parsed directly with invariant culture, so a bad
                                ' value throws and ends the read instead of falling back the way
                                ' the other columns do.
                                Monthly.YearMonth = Date.Parse(cells(i), CultureInfo.InvariantCulture.DateTimeFormat)

                            Case Else
                                '共通プロパティ設定
                                PSC.Framework.Util.ReflectionUtils.SetPropertyValue(sysSetting.Value, Monthly, Me.ConvertValueInvariant(cells(i), sysSetting.Type))
                        End Select

                    Next
                    Me.Settings.SystemSetting.MonthlyMeterReadings.Add(Monthly)
                End While

            End Using

        End Sub

        ''' <summary>
        ''' Reads summer-time settings into SystemSetting with the same line filtering and column
        ''' mapping as the report file.
        ''' </summary>
        Private Sub ReadSummerTimeDef(ByVal defFolderPath As String)
            Dim template As TemplateEntity = Me.TemplateCollection.GetTemplate("ReadSummerTimeFile")                                        '定義ファイル取得
            template.Items.Sort()                                                                                               'Templateの6つエリアを並び替えする
            Dim filename As String = Path.Combine(defFolderPath, template.FileName)
            Using sr As New StreamReader(filename, template.Encoding)

                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine
                    If line.StartsWith(template.LineComment) Then
                        Continue While
                    End If

                    Dim cells As String() = line.Split(Convert.ToChar(template.Separator))
                    If cells.Length = 0 Then Continue While

                    Dim headerItem As FormatEntity = template.GetTemplate(FormatAreas.HeaderLine)
                    If headerItem.Value.Split(Convert.ToChar(template.Separator)).Length <> cells.Length Then Continue While

                    For i As Integer = 0 To cells.Length - 1
                        '読込みつ内容
                        Dim sysSetting As FormatEntity = template.Items.GetFormat(FormatAreas.ConvertSource, i.ToString)
                        If sysSetting Is Nothing Then Continue For

                        Select Case True
                            Case sysSetting.Value.Equals("AllowedSummerTime", StringComparison.OrdinalIgnoreCase)                             'オプション
                                ' The cell must hold an integer string, which CInt converts; the
                                ' number is then cast to Permissions by its underlying value, so 1
                                ' becomes the member whose value is 1. A non-numeric cell makes
                                ' CInt throw and ends the read.
                                Me.Settings.SystemSetting.AllowedSummerTime = CType(CInt(cells(i)), Permissions)

                            Case Else
                                '共通プロパティ設定
                                PSC.Framework.Util.ReflectionUtils.SetPropertyValue(sysSetting.Value, Me.Settings.SystemSetting, Me.ConvertValueInvariant(cells(i), sysSetting.Type))
                        End Select

                    Next
                End While

            End Using

        End Sub

        ''' <summary>
        ''' Renames entries of the given zone collection from the file that sourceType selects. Each
        ''' line gives a number and a name, and the name goes to the entity GetEntity returns for
        ''' that number. Numbers with no entity are skipped, so the file can rename zones but not
        ''' add them.
        ''' </summary>
        Private Sub ReadZoneNameDef(ByVal defFolderPath As String, ByVal sourceType As String, ByVal zoneNames As ZoneNameCollection)
            Dim template As TemplateEntity = Me.TemplateCollection.GetTemplate(sourceType)                                        '定義ファイル取得
            template.Items.Sort()                                                                                               'Templateの6つエリアを並び替えする
            Dim filename As String = Path.Combine(defFolderPath, template.FileName)
            Using sr As New StreamReader(filename, template.Encoding)

                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine
                    If line.StartsWith(template.LineComment) Then
                        Continue While
                    End If

                    Dim cells As String() = line.Split(Convert.ToChar(template.Separator))
                    If cells.Length = 0 Then Continue While

                    Dim headerItem As FormatEntity = template.GetTemplate(FormatAreas.HeaderLine)
                    If headerItem.Value.Split(Convert.ToChar(template.Separator)).Length <> cells.Length Then Continue While

                    ' no is reset for each line and must be set before the Name column is reached.
                    ' The template must therefore map the No column to a lower cell index than the
                    ' Name column; otherwise the lookup uses 0.
                    Dim no As Integer = 0
                    For i As Integer = 0 To cells.Length - 1
                        '読込み項目
                        Dim sysSetting As FormatEntity = template.Items.GetFormat(FormatAreas.ConvertSource, i.ToString)            '設定する項目取得
                        If sysSetting Is Nothing Then Continue For

                        Select Case True
                            Case sysSetting.Value.Equals("No", StringComparison.OrdinalIgnoreCase)                                      'No

                                ' A non-numeric number leaves no at 0 rather than throwing, so
                                ' such a line looks up entry 0.
                                Integer.TryParse(cells(i), no)

                            Case sysSetting.Value.Equals("Name", StringComparison.OrdinalIgnoreCase)                                    '名称

                                Dim entity As ZoneNameEntity = zoneNames.GetEntity(no)
                                ' Continue For moves on to the next cell, not the next line, so
                                ' later columns of the same line are still read.
                                If entity Is Nothing Then Continue For

                                entity.Name = cells(i)

                        End Select

                    Next
                End While

            End Using

        End Sub

        ''' <summary>
        ''' Sets UnitName on indoor units from the air-conditioner name file. Each line's number is
        ''' matched against LocalSerialNo in the list from ZoneSetting.GetIndoorList(True). It uses
        ''' the same No-before-Name column order and skip rules as ReadZoneNameDef.
        ''' </summary>
        Private Sub ReadAcNameDef(ByVal defFolderPath As String)
            Dim template As TemplateEntity = Me.TemplateCollection.GetTemplate("ReadAcNameFile")                                        '定義ファイル取得
            template.Items.Sort()                                                                                               'Templateの6つエリアを並び替えする
            Dim filename As String = Path.Combine(defFolderPath, template.FileName)
            Using sr As New StreamReader(filename, template.Encoding)
                ' The indoor list is fetched once before the loop and reused for every line.
                Dim indoors As List(Of IndoorSetting) = Me.Settings.ZoneSetting.GetIndoorList(True)
                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine
                    If line.StartsWith(template.LineComment) Then
                        Continue While
                    End If

                    Dim cells As String() = line.Split(Convert.ToChar(template.Separator))
                    If cells.Length = 0 Then Continue While

                    Dim headerItem As FormatEntity = template.GetTemplate(FormatAreas.HeaderLine)
                    If headerItem.Value.Split(Convert.ToChar(template.Separator)).Length <> cells.Length Then Continue While

                    Dim no As Integer = 0
                    For i As Integer = 0 To cells.Length - 1

                        '読込み項目
                        Dim sysSetting As FormatEntity = template.Items.GetFormat(FormatAreas.ConvertSource, i.ToString)            '設定する項目取得
                        If sysSetting Is Nothing Then Continue For

                        Select Case True
                            Case sysSetting.Value.Equals("No", StringComparison.OrdinalIgnoreCase)                                           '対応する屋内機ＩＤ

                                Integer.TryParse(cells(i), no)

                            Case sysSetting.Value.Equals("Name", StringComparison.OrdinalIgnoreCase)                                         '名称

                                ' Find returns the first unit with that serial number, so when
                                ' several units share one, only the first is renamed.
                                Dim entity As IndoorSetting = indoors.Find(Function(x) x.LocalSerialNo = no)
                                If entity Is Nothing Then Continue For

                                entity.UnitName = cells(i)

                        End Select

                    Next
                End While

            End Using
        End Sub

#Region " バイナリファイル読込み"

        ''' <summary>
        ''' Reads the binary report definition in one block and decodes fixed byte positions. Bytes
        ''' 0 and 1 form the report time, byte 2 is the monthly report day, and from byte 3 each
        ''' month takes four bytes. Month 12 reads up to index 50, so the byte count from the
        ''' template must be at least 51. A shorter file yields fewer bytes, and the indexing below
        ''' then throws IndexOutOfRangeException.
        ''' </summary>
        Private Sub ReadReportDefBinary(ByVal defFolderPath As String)

            Dim bytResult() As Byte     'バイナリ情報格納配列
            Dim printCode As String

            Dim template As TemplateEntity = Me.TemplateCollection.GetTemplate("ReadReportBinary")                                        '定義ファイル取得
            template.Items.Sort()                                                                               'Templateの6つエリアを並び替えする
            Dim filename As String = Path.Combine(defFolderPath, template.FileName)                                      'バイナリファイルの情報設定

            '************************************************
            '定義ファイル（ReadReportDef.bin）を一括読込み
            '************************************************
            Using br As New BinaryReader(New FileStream(filename, FileMode.Open, FileAccess.Read), template.Encoding) 'バイナリファイル読込み設定
                ' The header line value is parsed as the number of bytes to read; for example, 51
                ' reads bytes 0 to 50 in one call.
                bytResult = br.ReadBytes(Integer.Parse(template.GetTemplate(FormatAreas.HeaderLine).Value))
            End Using

            '************************************************
            'テンプレートのバイナリ順に情報を読込み処理
            '************************************************
            With Me.Settings.SystemSetting

                ' For example, bytes 9 and 30 give the text 9:30, which is parsed as a time-only
                ' string with invariant culture. If parsing fails, TryParse sets DailyReport to
                ' DateTime.MinValue.
                printCode = String.Format("{0}:{1}", bytResult(0), bytResult(1))    '時刻の合体
                DateTime.TryParse(printCode, CultureInfo.InvariantCulture.DateTimeFormat, Globalization.DateTimeStyles.None, .DailyReport) 'レポート書き込み時刻
                Me.Settings.SystemSetting.MonthlyReport = bytResult(2)       '月間点検書き込み日
                Dim mr As Midarel.Entity.MonthlyMeterReadingEntity
                Me.Settings.SystemSetting.MonthlyMeterReadings.Clear()
                For i As Integer = 1 To 12                  '検針日（月）
                    ' A month is stored only when its two year bytes are not both zero. Empty
                    ' months are left out, and the stored months stay in ascending order.
                    If bytResult(i * 4) <> 0 OrElse bytResult(i * 4 - 1) <> 0 Then
                        mr = New Midarel.Entity.MonthlyMeterReadingEntity
                        ' The year is a little-endian 16-bit value, with the low byte at 4i-1 and
                        ' the high byte at 4i; for month 1 that is bytes 3 and 4. A low byte of 16
                        ' with a high byte of 1 gives 1*256+16 = 272. A value above 9999, for
                        ' example a high byte of 40, makes the DateTime constructor throw.
                        mr.YearMonth = New DateTime(bytResult(i * 4) * 256 + bytResult(i * 4 - 1), i, 1)
                        ' The two days sit right after the year, at 4i+1 and 4i+2: bytes 5 and 6
                        ' for month 1, and bytes 49 and 50 for month 12.
                        mr.FirstDay = bytResult(i * 4 + 1)
                        mr.SecondDay = bytResult(i * 4 + 2)
                        Me.Settings.SystemSetting.MonthlyMeterReadings.Add(mr)
                    End If
                Next i

            End With


        End Sub
#End Region
        ''' <summary>
        ''' 値を指定された型に変換する
        ''' </summary>
        ''' <param name="parameter">ConvertTypeに合った型</param>
        Private Function ConvertValueInvariant(ByVal parameter As Object, ByVal type As String) As Object
            ' result is set to the type's zero value before each conversion, so if Convert throws,
            ' that default is what gets returned. For example, INTEGER with abc returns 0, and
            ' BOOLEAN with yes returns False. A type name outside the listed ones returns Nothing.
            Dim result As Object = Nothing

            Try
                Select Case True
                    Case type.Equals("BOOLEAN", StringComparison.InvariantCultureIgnoreCase)                                                '論理値型
                        result = False
                        result = Convert.ToBoolean(parameter, CultureInfo.InvariantCulture)

                    Case type.Equals("INTEGER", StringComparison.InvariantCultureIgnoreCase)                                                '32ビット符号付き整数
                        result = 0
                        result = Convert.ToInt32(parameter, CultureInfo.InvariantCulture)

                    Case type.Equals("LONG", StringComparison.InvariantCultureIgnoreCase)                                                   '64ビット符号付き整数
                        result = 0L
                        result = Convert.ToInt64(parameter, CultureInfo.InvariantCulture)

                    Case type.Equals("SINGLE", StringComparison.InvariantCultureIgnoreCase)                                                 '単精度
                        result = CType(0.0, Single)
                        result = Convert.ToSingle(parameter, CultureInfo.InvariantCulture)

                    Case type.Equals("DOUBLE", StringComparison.InvariantCultureIgnoreCase)                                                 '倍精度浮動小数点型
                        result = 0.0
                        result = Convert.ToDouble(parameter, CultureInfo.InvariantCulture)

                    Case type.Equals("DATETIME", StringComparison.InvariantCultureIgnoreCase)                                               '日付型
                        result = DateTime.MinValue
                        result = Convert.ToDateTime(parameter, CultureInfo.InvariantCulture)

                    Case type.Equals("STRING", StringComparison.InvariantCultureIgnoreCase)                                                 '文字列型
                        result = String.Empty
                        result = parameter.ToString

                End Select

            Catch ex As Exception
                ' Failures are written to the trace instead of propagating, so a bad cell does not
                ' stop the surrounding read.
                Midarel.Common.Trace.Write(ex)

            End Try

            Return result

        End Function
#End Region
    End Class

End Namespace
