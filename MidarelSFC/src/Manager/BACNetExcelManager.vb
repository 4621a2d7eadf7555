' Reads a template workbook into a new Settings object for a BACnet server configuration.
' ImportTemplate builds and initializes the settings, loads the workbook, checks the sheet, reads
' the header, and then hands the body to GetCheckBody. GetCheckBody creates one indoor unit per
' body row and either shares an existing outdoor unit or creates a new one. It then cross-checks
' parent/child families and outdoor units across all rows. Validation failures are thrown as
' ApplicationException with a message and the sheet row; ImportTemplate turns any exception into a
' Failed state, and only a complete pass stores the result in _settings.
Imports System.IO
Imports PSC.Framework.Util
Imports Midarel.Entity
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Utility

Namespace Manager
Partial Public Class BACnetExcelManager
    Inherits AbstractExcelManager

#Region "Const Declare"
    ''' <summary>
    ''' The 128-row limit applies to most server types. The 64 limit also caps the units per
    ''' interface, the central address and the model number in GetCheckBody.
    ''' </summary>
    Private Const MaxRowBac As Integer = 128
    Private Const MaxRowBnif As Integer = 64
    Private Const MaxLineOutdoorBac As Integer = 24
    Private Const MaxLineIndoorBac As Integer = 64
    Private Const MaxIoInputChannelBac As Integer = 8
    Private Const LineAddressMinimum As Integer = 0
    Private Const LineAddressMaximum As Integer = 32
    Private Const MultiLineAddressMinimum As Integer = 1
    Private Const MultiLineAddressMaximum As Integer = 28
    Private Const CustomLineAddressMinimum As Integer = 1
    Private Const CustomLineAddressMaximum As Integer = 30
    Private Const OtherLineAddressMinimum As Integer = 31
    Private Const OtherLineAddressMaximum As Integer = 31

#End Region

#Region "Property"
    ''' <summary>
    ''' Gives 128 for every server type except BacNetInterWorksServer, which gets 64. The value
    ''' bounds the body loop, the range of the No column, the ParentID range and the progress steps
    ''' counted in GetMaxProcess.
    ''' </summary>
    Protected ReadOnly Property MaxRow() As Integer
        Get
            If SystemDefault.ServerType <> ServerTypes.BacNetInterWorksServer Then
                Return MaxRowBac
            End If
            Return MaxRowBnif
        End Get
    End Property
#End Region

#Region "Method Declare"

#Region "Constructor "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="messageManager"></param>
    ''' <param name="systemDefault"></param>
    ''' <param name="paramater"></param>
    Public Sub New(ByVal messageManager As PSC.Framework.UI.Forms.Control.MessageManager, ByVal systemDefault As Entity.SystemModelDefault, ByVal paramater As SFC.Entity.Parameter)
        ' Passes everything straight to the base class; this class adds no state of its own here.
        MyBase.New(messageManager, systemDefault, paramater)
    End Sub

#End Region

#Region "Override Inport Template"

    ''' <summary>
    ''' Steps must run in this order: initialize the settings, load the workbook, check the sheet,
    ''' initialize the server settings, read the header, then read the body. Any exception raised
    ''' along the way ends the import as Failed.
    ''' </summary>
    Public Overrides Sub ImportTemplate(ByVal openPath As String)
        Try
            SetProgress(Me(106))

            'Initialize The Settings Object
            Dim setting As New Midarel.Entity.Settings(SystemDefault.SystemType)
            ' The new settings take the system, server and country types from SystemDefault before
            ' system initialization runs on them.
            setting.SystemType = SystemDefault.SystemType
            setting.ServerType = SystemDefault.ServerType
            setting.CountryType = SystemDefault.CountryType
            SettingUtility.InitializeSystemSetting(setting)

            'Creates the ExcelController with open file path
            Using excel As New ExcelController()
                Try
                    ' A load IOException is rewrapped as ApplicationException, so the outer
                    ' handler reports only its message text instead of the whole exception.
                    excel.Load(openPath)
                Catch ex As IOException
                    Throw New ApplicationException(ex.Message)
                End Try

                CheckSheetSetting(excel)

                SetProgress()
                ' Server settings must be initialized before the body is read, because the
                ' interface column fills the interfaces of the rows' server. The rows are placed on
                ' server 1, so the settings have one gateway (the editor keeps a unit's server only up to it).
                SettingUtility.InitializeServerSetting(setting)
                setting.SystemSetting.GatewayCount = 1

                ' One template, looked up by SheetFormatName, drives both the header and the body
                ' reading.
                Dim template As Midarel.Entity.TemplateEntity = TemplateCollection.GetTemplate(Me.SheetFormatName)
                ' The header is processed into setting before the body. The body then copies zone
                ' values such as DemandNo from setting.ZoneSetting into each indoor unit.
                GetCheckHeader(excel, setting, template)
                GetCheckBody(excel, setting, template)

            End Using
            ' Reached only when no exception occurred; on failure _settings keeps whatever it held
            ' before.
            _settings = setting
            OnProcessStateChange(PSC.Framework.UI.Forms.Control.ProcessState.Completed)
        Catch ex As ApplicationException
            OnProcessStateChange(PSC.Framework.UI.Forms.Control.ProcessState.Failed, ex.Message)
        Catch ex As Exception
            OnProcessStateChange(PSC.Framework.UI.Forms.Control.ProcessState.Failed, ex)
        End Try
    End Sub

#Region "CheckBody"

    ''' <summary>
    ''' The body format's Value is a comma-separated column list whose length gives the column
    ''' count, and SubValue(0) and SubValue(1) give the start row and start column. Cell indices are
    ''' zero-based and messages add 1, so with startRowIndex 5 the sixth row checked (currentRow 10)
    ''' is reported as row 11.
    ''' </summary>
    Private Sub GetCheckBody(ByVal excel As ExcelController, ByVal setting As Midarel.Entity.Settings, ByVal template As Midarel.Entity.TemplateEntity)
        Dim bodyFormat As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Body)

        Const splitChar As Char = ","c
        Dim startRowIndex As Integer = Convert.ToInt32(bodyFormat.SubValue(0))
        Dim startColumnIndex As Integer = Convert.ToInt32(bodyFormat.SubValue(1))
        ' Format string used with the row-specific message as argument 0 and the one-based row as
        ' argument 1.
        Dim wordSetting As String = Me(1833)
        Dim name As String = bodyFormat.Value
        Dim nameArray() As String = name.Split(splitChar)

        ' When this returns False, the centraladdress column is skipped for every row and
        ' CentralAddress keeps its default.
        Dim checkModelNo As Boolean = CheckCentralAddressColumn(excel, template, startRowIndex, Me.MaxRow, startColumnIndex, nameArray.Length)

        ' Remembers the first blank row, because blank rows are allowed only after the last filled
        ' one. For example, with rows 5 and 6 filled, 7 blank and 8 filled, the import fails
        ' reporting row 8 (7 + 1).
        Dim lastRowWithoutIndex As Integer = 0
        For currentRow As Integer = startRowIndex To startRowIndex + Me.MaxRow - 1
            SetProgress(Me(108, currentRow - startRowIndex + 1), True)
            Dim hasValue As Boolean = False
            ' Starts one column past the first, so a row whose only value is in the first body
            ' column still counts as blank.
            For currentColumn As Integer = startColumnIndex + 1 To startColumnIndex + nameArray.Length - 1
                Dim value As Object = excel.GetValue(currentColumn, currentRow)
                If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value.ToString()) Then
                    hasValue = True
                    Exit For
                End If
            Next

            If Not hasValue Then
                If lastRowWithoutIndex = 0 Then
                    lastRowWithoutIndex = currentRow
                End If
                Continue For
            ElseIf lastRowWithoutIndex > 0 Then
                Throw New ApplicationException(Me(1842, lastRowWithoutIndex + 1))
            End If

            Dim outdoorItem As OutdoorSetting = Nothing
            Dim indoorItem As IndoorSetting = Nothing
            Dim isExistingIn As Boolean = False

            ' Cases depend on earlier columns in the same row. The "no" case creates both unit
            ' objects, modelname needs the outdoor data from combinationmodel, and lineaddress and
            ' modelno need the interface and unit kind. The header template's column order must
            ' therefore follow this sequence.
            For colIndex As Integer = 0 To nameArray.Length - 1
                Dim value As Object = excel.GetValue(startColumnIndex + colIndex, currentRow)
                ' The header entry for this column is found by its index as a string; a column
                ' with no entry is ignored.
                Dim item As Midarel.Entity.FormatEntity = template.GetTemplate(FormatAreas.Header, colIndex.ToString())

                If item Is Nothing Then
                    Continue For
                End If

                Dim body As String = item.Value
                Dim bodyArray() As String = Nothing
                ' An entry such as "name,qualifier" is split, and only the first part picks the
                ' case. bodyArray stays Nothing when there is no comma after the first character,
                ' and the unitname case reads its second part.
                If body.IndexOf(",") > 0 Then
                    bodyArray = body.Split(splitChar)
                    body = bodyArray(0)
                End If

                Select Case body.ToLowerInvariant()
                    Case "no"
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If

                        outdoorItem = New OutdoorSetting
                        indoorItem = New IndoorSetting

                        ' A non-numeric cell makes Convert.ToInt32 throw, which ends as a generic
                        ' failure. A number outside 1..MaxRow, or one already used by another
                        ' indoor unit, gives a validation error.
                        Dim tempInt32 As Integer = Convert.ToInt32(value)
                        If tempInt32 < 1 OrElse tempInt32 > Me.MaxRow OrElse setting.ZoneSetting.GetIndoorSetting(tempInt32) IsNot Nothing Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1805, Me(1806)), currentRow + 1))
                        End If

                        ' ModelNo starts as the row number and may be overwritten later by the
                        ' modelno column; ModelID keeps this value.
                        indoorItem.ModelNo = tempInt32
                        indoorItem.ModelID = tempInt32
                        ' No counts the rows from 1, so the messages' startRowIndex + No is the unit's sheet row.
                        indoorItem.No = currentRow - startRowIndex + 1
                        indoorItem.DemandNo = setting.ZoneSetting.DemandNo
                        indoorItem.SubTotalZoneLevel = setting.ZoneSetting.SubTotalZoneLevel
                        indoorItem.TallyClassification = setting.ZoneSetting.TallyClassification
                        ' Server 1 matches the single gateway set in ImportTemplate.
                        indoorItem.Server = 1
                        outdoorItem.Server = indoorItem.Server
                        ' The unit joins the zone now, so the interface counts and duplicate
                        ' checks in later columns already include it.
                        setting.ZoneSetting.Add(indoorItem)
                        setting.SystemSetting.IndoorUnitCount = setting.ZoneSetting.GetIndoorList().Count

                    Case "unitname"
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If
                        Dim stringValue As String = value.ToString()
                        Dim wordID As Integer = 0
                        ' Only "outdoor" and "indoor" store the name. Any other qualifier leaves
                        ' wordID at 0, but the text is still checked.
                        Select Case bodyArray(1).ToLowerInvariant()
                            Case "outdoor"
                                wordID = 1807
                                outdoorItem.UnitName = stringValue
                            Case "indoor"
                                wordID = 1814
                                indoorItem.UnitName = stringValue
                            Case Else
                        End Select

                        Dim instance As Object = Nothing
                        ' A positive result from CheckInputString is the number of the message to
                        ' report.
                        Dim tempInt32 As Integer = CheckInputString(stringValue, item)
                        If tempInt32 > 0 Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(tempInt32, Me(wordID)), currentRow + 1))
                        End If
                        instance = Nothing

                    Case "combinationmodel"
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If

                        outdoorItem.CombinatedModel = value.ToString()
                        ' SetOutdoorSetting fills the outdoor unit from the combination model
                        ' text; False means that text was not accepted.
                        If Not SetOutdoorSetting(outdoorItem) Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1808, outdoorItem.CombinatedModel), currentRow + 1))
                        End If

                    Case "modelname"
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If
                        indoorItem.ModelName = value.ToString()

                        Dim capacityNo As Integer = 0
                        ' SetIndoorSetting fills the indoor unit from its model name and returns
                        ' the capacity number through capacityNo.
                        If Not SetIndoorSetting(indoorItem, capacityNo) Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1809, indoorItem.ModelName), currentRow + 1))
                        End If
                        If indoorItem.UnitType = UnitTypes.none OrElse indoorItem.ModelType = ModelTypes.None Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1832, indoorItem.ModelName), currentRow + 1))
                        End If

                        ' Select Case True takes the first matching kind. A custom or generic
                        ' indoor unit needs an outdoor unit of the same kind and the same capacity
                        ' number.
                        Select Case True
                            Case indoorItem.IsCustom
                                If Not outdoorItem.IsCustom OrElse capacityNo <> outdoorItem.CapacityNo Then
                                    Throw New ApplicationException(String.Format(wordSetting, Me(1834, indoorItem.ModelName), currentRow + 1))
                                End If
                            Case indoorItem.IsGeneric
                                If Not outdoorItem.IsGeneric OrElse capacityNo <> outdoorItem.CapacityNo Then
                                    Throw New ApplicationException(String.Format(wordSetting, Me(1834, indoorItem.ModelName), currentRow + 1))
                                End If
                            Case indoorItem.IsMulti
                                Dim capacity As IndoorCapacity = Parameter.EquipmentEntity.GetIndoorCapacity(indoorItem.ModelType, indoorItem.CapacityNo)
                                ' For a multi unit, every flag bit in the outdoor UnitType must
                                ' also be set in the capacity's UnitType. For example, outdoor
                                ' 0b0100 with capacity 0b0110 passes, but capacity 0b0010 ANDs to
                                ' 0 and fails.
                                If (CType(capacity.UnitType, UnitTypes) And outdoorItem.UnitType) <> outdoorItem.UnitType Then
                                    Dim inModel As IndoorModel = Parameter.EquipmentEntity.GetIndoorModel(indoorItem.ModelType)
                                    Dim outModel As OutdoorModel = Parameter.EquipmentEntity.GetOutdoorModel(outdoorItem.UnitType)
                                    Throw New ApplicationException(String.Format(wordSetting, Me(241, If(outModel Is Nothing, outdoorItem.UnitType.ToString(), outModel.Name), outdoorItem.ModelName, If(inModel Is Nothing, indoorItem.ModelType.ToString(), inModel.Name), indoorItem.ModelName), currentRow + 1))
                                End If
                                Exit Select
                            Case Else
                                Exit Select
                        End Select
                        ' After the checks the indoor unit takes the outdoor unit type, and the
                        ' control mode is initialized from that type.
                        indoorItem.UnitType = outdoorItem.UnitType
                        indoorItem.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(indoorItem, setting.SystemSetting.TemperatureUnit, setting.ServerType)

                    Case "interfaceno"
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If

                        ' A non-integer cell becomes -1 so that it fails the range check below.
                        ' Valid numbers run from 1 to the number of interface slots on the unit's
                        ' server.
                        If Not Integer.TryParse(value.ToString(), indoorItem.InterfaceNo) Then
                            indoorItem.InterfaceNo = -1
                        End If
                        outdoorItem.InterfaceNo = indoorItem.InterfaceNo

                        If indoorItem.InterfaceNo < 1 OrElse indoorItem.InterfaceNo > setting.ServerSettings(indoorItem.Server).TcsNetInterface.Length Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1805, Me(273)), currentRow + 1))
                        End If

                        Dim interfaceConfig As Midarel.Entity.RelayInterface
                        ' Registers the interface on the server. The scan stops at a slot that
                        ' already holds this number, or else claims the first empty slot (0) and
                        ' increments TcsNetCount. For example, slots [2,0,0] with interface 3
                        ' become [2,3,0] and the count rises by one, while interface 2 changes
                        ' nothing.
                        For Each interfaceConfig In setting.ServerSettings(indoorItem.Server).TcsNetInterface
                            If interfaceConfig.InterfaceNo = indoorItem.InterfaceNo Then
                                Exit For
                            ElseIf interfaceConfig.InterfaceNo = 0 Then
                                interfaceConfig.InterfaceNo = indoorItem.InterfaceNo
                                setting.ServerSettings(indoorItem.Server).TcsNetCount += 1
                                Exit For
                            End If
                        Next
                        ' Counts the indoor units on this server and interface, including this
                        ' row's unit added in the "no" case; more than 64 is an error.
                        If setting.ZoneSetting.GetindoorListToInterface(indoorItem.Server, indoorItem.InterfaceNo).Count > MaxRowBnif Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(275, Me(273), MaxRowBnif), currentRow + 1))
                        End If

                    Case "centraladdress"
                        If Not checkModelNo Then
                            Continue For
                        End If

                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If

                        If Not Integer.TryParse(value.ToString(), indoorItem.CentralAddress) Then
                            indoorItem.CentralAddress = -1
                        End If
                        ' Accepted range is 0..64. Zero leaves CentralAddresCheck unchanged, while
                        ' any positive address switches that option on.
                        If indoorItem.CentralAddress < 0 OrElse indoorItem.CentralAddress > MaxRowBnif Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1805, Me(1830)), currentRow + 1))
                        ElseIf indoorItem.CentralAddress > 0 Then
                            setting.OptionSetting.CentralAddresCheck = True
                        End If

                    Case "lineaddress"
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If

                        If Not Integer.TryParse(value.ToString(), indoorItem.LineAddress) Then
                            indoorItem.LineAddress = -1
                        End If
                        outdoorItem.LineAddress = indoorItem.LineAddress

                        ' The range depends on the unit kind set by the modelname column: multi
                        ' 1..28, custom 1..30, generic exactly 31, and any other kind 0..32.
                        Dim minValue As Integer = 0
                        Dim maxValue As Integer = 0
                        If indoorItem.IsMulti Then
                            minValue = 1
                            maxValue = MultiLineAddressMaximum
                        ElseIf indoorItem.IsCustom Then
                            minValue = 1
                            maxValue = 30
                        ElseIf indoorItem.IsGeneric Then
                            minValue = 31
                            maxValue = 31
                        Else
                            minValue = 0
                            maxValue = 32
                        End If
                        If indoorItem.LineAddress < minValue OrElse indoorItem.LineAddress > maxValue Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1805, Me(1811)), currentRow + 1))
                        End If
                        ' Only multi and plain units share outdoor units. Other rows on the same
                        ' server, interface and line address must have the same unit name and
                        ' combination model, and then this row reuses that outdoor object. Custom
                        ' and generic rows never add their outdoor unit to OutdoorSettings.
                        If Not indoorItem.IsCustom AndAlso Not indoorItem.IsGeneric Then
                            For Each oSetting As OutdoorSetting In setting.OutdoorSettings.GetOutdoorListToInterface(outdoorItem.Server, outdoorItem.InterfaceNo)
                                If oSetting.LineAddress = outdoorItem.LineAddress Then
                                    If oSetting.UnitName <> outdoorItem.UnitName Then
                                        Throw New ApplicationException(String.Format(wordSetting, Me(1812, Me(1807)), currentRow + 1))
                                    End If
                                    If oSetting.CombinatedModel <> outdoorItem.CombinatedModel Then
                                        Throw New ApplicationException(String.Format(wordSetting, Me(1812, Me(1813)), currentRow + 1))
                                    End If
                                End If
                            Next
                            Dim existingSetting As OutdoorSetting
                            For Each existingSetting In setting.OutdoorSettings
                                If existingSetting.Server = outdoorItem.Server AndAlso existingSetting.InterfaceNo = outdoorItem.InterfaceNo AndAlso existingSetting.LineAddress = outdoorItem.LineAddress Then
                                    outdoorItem = existingSetting
                                    isExistingIn = True
                                    Exit For
                                End If
                            Next
                            If Not isExistingIn Then
                                ' The new number follows the last used one and leaves one number
                                ' per character of the previous unit's combination model. For
                                ' example, if GetNewUnitNo gives 4 and unit 3 has a two-character
                                ' model, tempUnitNo becomes 3 + 2 = 5 and No becomes 6.
                                Dim tempUnitNo As Integer = setting.OutdoorSettings.GetNewUnitNo() - 1
                                Dim lastSetting As OutdoorSetting = setting.OutdoorSettings.GetOutdoorSetting(tempUnitNo)
                                If lastSetting IsNot Nothing Then
                                    tempUnitNo += lastSetting.CombinatedModel.Length
                                End If
                                outdoorItem.No = tempUnitNo + 1
                                setting.OutdoorSettings.Add(outdoorItem)

                                ' Checked after adding, so the 25th outdoor unit on one server and
                                ' interface is the one that fails.
                                If setting.OutdoorSettings.GetOutdoorListToInterface(outdoorItem.Server, outdoorItem.InterfaceNo).Count > MaxLineOutdoorBac Then
                                    Throw New ApplicationException(String.Format(wordSetting, Me(274, Me(272), MaxLineOutdoorBac), currentRow + 1))
                                End If
                            End If
                        End If

                    Case "modelno"
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If

                        ' Overrides the ModelNo set in the "no" case and must lie in 1..64. The
                        ' pair of line address and model number must be unique among the other
                        ' indoor units on the same server and interface.
                        If Not Integer.TryParse(value.ToString(), indoorItem.ModelNo) Then
                            indoorItem.ModelNo = -1
                        End If

                        If indoorItem.ModelNo < 1 OrElse indoorItem.ModelNo > MaxRowBnif Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1805, Me(1831)), currentRow + 1))
                        End If

                        For Each otherIndoor As IndoorSetting In setting.ZoneSetting.GetindoorListToInterface(indoorItem.Server, indoorItem.InterfaceNo)
                            If Not otherIndoor.Equals(indoorItem) AndAlso otherIndoor.LineAddress = indoorItem.LineAddress AndAlso otherIndoor.ModelNo = indoorItem.ModelNo Then
                                Throw New ApplicationException(String.Format(wordSetting, Me(235), currentRow + 1))
                            End If
                        Next

                    Case "parentid"
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If

                        ' Only the integer format is checked here; the range is checked after all
                        ' rows are read.
                        If Not Integer.TryParse(value.ToString(), indoorItem.ParentID) Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1805, Me(1824)), currentRow + 1))
                        End If

                    ' Any other column name is treated as an IndoorSetting property, which is set
                    ' by reflection after the cell is converted to the entry's type.
                    Case Else
                        If value Is Nothing Then
                            Throw New ApplicationException(Me(214, excel.GetValue(startColumnIndex + colIndex, startRowIndex - 1), currentRow + 1))
                        End If

                        Dim instance As Object = ConvertValue(value.ToString(), item.Type)
                        ReflectionUtils.SetPropertyValue(body, indoorItem, instance)
                End Select
            Next

            ' Runs after all columns of the row: a non-multi indoor unit must have the same power
            ' meter channel as its outdoor unit.
            If Not indoorItem.IsMulti AndAlso indoorItem.PowerMeterChannel <> outdoorItem.PowerMeterChannel Then
                Throw New ApplicationException(String.Format(wordSetting, Me(1837), currentRow + 1))
            End If
        Next

        ' The family checks need every row, so they run only after the body loop.
        SetProgress(Me(109), True)
        Dim indoorSettings As List(Of IndoorSetting) = setting.ZoneSetting.GetIndoorList()
        For Each indoor As IndoorSetting In indoorSettings
            ' A parent starts at 0 and counts its children, while a non-parent stays at -1. The
            ' group type then requires a childless parent for BlowComplex, a parent with at least
            ' one child for Multi, and a non-parent for InterlockOrSingle.
            Dim tempFamily As Integer = 0
            Dim isParent As Boolean = indoor.IsParent
            If Not indoor.IsParent Then
                tempFamily = -1
            End If

            ' ParentID must lie in 0..MaxRow. Errors from here on report startRowIndex + No, which
            ' is the unit's zero-based sheet row plus one.
            If indoor.ParentID < 0 OrElse indoor.ParentID > Me.MaxRow Then
                Throw New ApplicationException(String.Format(wordSetting, Me(1805, Me(1824)), startRowIndex + indoor.No))
            End If

            For Each item As IndoorSetting In indoorSettings
                If indoor Is item Then
                    Continue For
                End If

                ' Two parents on the same server and interface may not share a positive central
                ' address; address 0 is never compared.
                If indoor.Server = item.Server AndAlso indoor.InterfaceNo = item.InterfaceNo _
                    AndAlso indoor.IsParent AndAlso item.IsParent _
                    AndAlso indoor.CentralAddress > 0 AndAlso item.CentralAddress > 0 _
                    AndAlso indoor.CentralAddress = item.CentralAddress Then
                    Throw New ApplicationException(String.Format(wordSetting, Me(278), startRowIndex + item.No))
                End If

                ' A row whose ParentID equals this parent's ModelID is its child. Parent and child
                ' must both be multi and share the central address. Floor, tenant, area and the
                ' three channels are compared in that order, and the first difference is reported.
                If indoor.IsParent AndAlso indoor.ModelID = item.ParentID Then
                    If Not indoor.IsMulti Then
                        Throw New ApplicationException(String.Format(wordSetting, Me(1838), startRowIndex + item.No))
                    ElseIf Not item.IsMulti Then
                        Throw New ApplicationException(String.Format(wordSetting, Me(1839), startRowIndex + item.No))
                    End If
                    tempFamily += 1
                    If indoor.CentralAddress <> item.CentralAddress Then
                        Throw New ApplicationException(String.Format(wordSetting, Me(1825, Me(1830)), startRowIndex + item.No))
                    Else
                        Dim errorIndex As Integer
                        Select Case True
                            Case indoor.FloorNo <> item.FloorNo
                                errorIndex = 1815
                            Case indoor.TenantNo <> item.TenantNo
                                errorIndex = 1816
                            Case indoor.AreaNo <> item.AreaNo
                                errorIndex = 1817
                            Case indoor.DoorLockChannel <> item.DoorLockChannel
                                errorIndex = 1818
                            Case indoor.FireAlarmChannel <> item.FireAlarmChannel
                                errorIndex = 1819
                            Case indoor.PowerMeterChannel <> item.PowerMeterChannel
                                errorIndex = 1820
                            Case Else
                                errorIndex = 0
                        End Select
                        If errorIndex > 0 Then
                            Throw New ApplicationException(String.Format(wordSetting, Me(1825, Me(errorIndex)), startRowIndex + item.No))
                        End If
                    End If
                End If

                ' No row may name a non-parent's ModelID as its ParentID.
                If Not indoor.IsParent AndAlso indoor.ModelID = item.ParentID Then
                    Throw New ApplicationException(String.Format(wordSetting, Me(1835), startRowIndex + item.No))
                End If

                ' A non-parent is valid only if its ParentID matches another unit's ModelID; a
                ' parent is valid without this check.
                If Not indoor.IsParent AndAlso indoor.ParentID = item.ModelID Then
                    isParent = True
                End If
            Next

            If Not isParent Then
                Throw New ApplicationException(String.Format(wordSetting, Me(1829, indoor.ParentID), startRowIndex + indoor.No))
            End If

            Select Case indoor.GroupType
                Case Family.GroupTypes.BlowComplex
                    If tempFamily <> 0 Then
                        Throw New ApplicationException(String.Format(wordSetting, Me(1826), startRowIndex + indoor.No))
                    End If
                Case Family.GroupTypes.Multi
                    If tempFamily < 1 Then
                        Throw New ApplicationException(String.Format(wordSetting, Me(1826), startRowIndex + indoor.No))
                    ElseIf tempFamily + 1 > ConstUtility.GetMaxFamily() Then
                        Throw New ApplicationException(String.Format(wordSetting, Me(246), startRowIndex + indoor.No))
                    End If
                Case Family.GroupTypes.InterlockOrSingle
                    If tempFamily > -1 Then
                        Throw New ApplicationException(String.Format(wordSetting, Me(1826), startRowIndex + indoor.No))
                    End If
            End Select
        Next

        ' Each outdoor unit in OutdoorSettings needs at least one parent among its connected
        ' indoor units; otherwise the error cites the first connected unit's row.
        For Each outdoor As OutdoorSetting In setting.OutdoorSettings
            Dim indoorSettins As List(Of IndoorSetting) = setting.ZoneSetting.GetConnectedIndoorList(outdoor, False)
            Dim flag As Boolean = True
            For Each connected As IndoorSetting In indoorSettins
                If connected.IsParent Then
                    flag = False
                End If
            Next
            If flag Then
                Throw New ApplicationException(String.Format(wordSetting, Me(244), startRowIndex + indoorSettins(0).No))
            End If
        Next
    End Sub


#End Region

#End Region

    ''' <summary>
    ''' Adds one progress step per possible body row, matching the per-row SetProgress calls in
    ''' GetCheckBody.
    ''' </summary>
    Public Overloads Overrides Function GetMaxProcess() As Integer
        Return Me.MaxRow + MyBase.GetMaxProcess()
    End Function

#End Region
End Class
End Namespace
