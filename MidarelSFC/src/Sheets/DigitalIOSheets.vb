' Maps digital I/O channel settings onto rows of a grid and keeps the grid's row visibility, row
' captions, cell values and drop-down choices in line with the configured system type. Most public
' entry points (ChangeInterfaceHidden, SetHeader, SetName, SetValue, CheckFaultSignalOutput,
' CheckComboBoxItem) switch on Settings.SystemType and hand off to a helper for one family:
' touch-screen, compliant/conventional, web-based or BACnet. Channels sit at fixed rows: 12-row
' boxes from row 0, controller built-in I/O at rows 48–53, and 24-row blocks from row 54 for I/O
' kits and controller or intelligent-server boxes. SetName only rewrites Channel.Name on the
' settings objects, and SetHeader or SetValue then copy those names into header column 1. SetValue
' also stores each Channel in its row's Tag, and the check and change methods later read the
' channel back from that Tag, so SetValue must run before them.
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.Collections
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.Entity


Namespace Sheets

	''' <summary>
	'''   数字I/O通道集合操作类
	''' </summary>
	''' <remarks>
	'''   <list type="bullet">
	'''     <item>
	'''       <description>
	'''         <para>
	'''           0 - 47：数字I/O
	'''         </para>
	'''       </description>
	'''     </item>
	'''     <item>
	'''       <description>
	'''         <para>
	'''           48 - 53：控制器内置I/O（仅一体机）
	'''         </para>
	'''       </description>
	'''     </item>
	'''     <item>
	'''       <description>
	'''         <para>
	'''           54 - 485：I/O套件
	'''         </para>
	'''       </description>
	'''     </item>
	'''   </list>
	''' </remarks>
	Public Class DigitalIOSheets

		Inherits AbstractSheets


#Region " 常数定义 "

		''' <summary>
		'''   数字I/O通道显示起始行号
		''' </summary>
		Private Const DigitalIODisplayStartRow As Integer = 0

		''' <summary>
		'''   控制器内置I/O显示起始行号
		''' </summary>
		Private Const ControllerBuildInIODisplayStartRow As Integer = 48

		''' <summary>
		'''   I/O套件显示起始行号
		''' </summary>
		Private Const IOKitDisplayStartRow As Integer = 54

#End Region

#Region " 构造函数 "

		''' <summary>
		''' Passes the grid and the settings to AbstractSheets; the inherited Sheets and Settings
		''' members used in every method below come from these two arguments.
		''' </summary>
		Public Sub New(ByVal sheets As SettingSheet, ByVal settings As Settings)
			MyBase.New(sheets, settings)
		End Sub

#End Region

#Region " 切换显示/隐藏 "

		''' <summary>
		'''   切换显示/隐藏
		''' </summary>
		''' <param name="selectedIndex">
		'''   <para>
		'''     0 - 控制器
		'''   </para>
		'''   <para>
		'''     1 - I/O套件
		'''   </para>
		'''   <para>
		'''     2 - 智能接头盒
		'''   </para>
		''' </param>
		''' <remarks>
		'''   触摸屏机型：0 - 控制器，1 - I/O套件
		'''   Web机型：0 - 服务器
		''' </remarks>
		Public Sub ChangeInterfaceHidden(ByVal selectedIndex As Integer)

			' BeginOperation is paired with EndOperation in the Finally block, so the bracket is
			' closed even if a helper throws, for example when selectedIndex is outside the server
			' list it indexes.
			Try

				BeginOperation()

				' 全部隐藏
				Me.HiddenAll()

				' Every row was hidden just above, so each helper only has to un-hide the rows it
				' uses. A system type not listed in any Case leaves the whole sheet hidden.
				Select Case Settings.SystemType

					' MultiLocal and DualLocal take the touch-screen path together with
					' Professional and Standard; SetHeader, SetName and SetValue group the same
					' four types in the same way.
					Case Midarel.SystemTypes.Professional, Midarel.SystemTypes.Standard, Midarel.SystemTypes.MultiLocal, Midarel.SystemTypes.DualLocal
						Me.ChangeInterfaceHiddenTouchScreen(selectedIndex)

					Case Midarel.SystemTypes.CompliantFirstClass,
							 Midarel.SystemTypes.CompliantStandardType,
							 Midarel.SystemTypes.CompliantProfessionalNB,
							 Midarel.SystemTypes.CompliantProfessionalMultiUnit, Midarel.SystemTypes.ConventionalLocal, Midarel.SystemTypes.ConventionalMini, Midarel.SystemTypes.ConventionalMonoBlock, Midarel.SystemTypes.ConventionalLyt
						' Compliant and conventional types ignore selectedIndex and always work
						' from the single CompliantSetting.
						Me.ChangeInterfaceHiddenCompliant()

					Case Midarel.SystemTypes.WebBased, Midarel.SystemTypes.Web
						' Web types use selectedIndex as an index into ServerSettings.
						Me.ChangeInterfaceHiddenWebBased(selectedIndex)

					Case Midarel.SystemTypes.BacNet
						' BACnet also indexes ServerSettings with selectedIndex, and it is the
						' only branch that shows column 2.
						Me.ChangeInterfaceHiddenBACnet(selectedIndex)

				End Select

			Finally
				EndOperation()
			End Try

		End Sub

		''' <summary>
		'''   切换显示/隐藏
		''' </summary>
		''' <param name="selectedIndex">服务器索引</param>
		''' <remarks>
		'''   WEB机型隐藏通用信号
		''' </remarks>
		Private Sub ChangeInterfaceHiddenWebBased(ByVal selectedIndex As Integer)

			' 服务器设置
			Dim serverSetting As ServerSetting
			' Only the first DigitalIOCount boxes of the chosen server are revealed. Unlike the
			' compliant and BACnet helpers, this one does not reset the cells of unused boxes.
			serverSetting = Settings.ServerSettings(selectedIndex)

			' 信号箱
			For zz As Integer = 0 To serverSetting.DigitalIOCount - 1

				' I/O板
				For i As Integer = 0 To 7
					' Each 12-row box shows only its rows 0–7. For example, box 1 shows rows
					' 12–19, and rows 20–23 stay hidden.
					Sheets.Rows(DigitalIODisplayStartRow + zz * 12 + i).Hidden = False
				Next

			Next

			' 通用信号隐藏
			Sheets.Columns(2).Hidden = True

		End Sub

		''' <summary>
		'''   切换显示/隐藏
		''' </summary>
		''' <param name="selectedIndex">
		'''   <para>
		'''     0 - 控制器
		'''   </para>
		'''   <para>
		'''     1 - I/O套件
		'''   </para>
		'''   <para>
		'''     2 - 智能接头盒
		'''   </para>
		''' </param>
		Private Sub ChangeInterfaceHiddenTouchScreen(ByVal selectedIndex As Integer)

			' This country and type test comes first, so for JP Professional selectedIndex always
			' indexes IntelligentServerSettings and the controller and I/O kit branches are never
			' reached. Outside that combination, any selectedIndex other than 0 or 1 leaves every
			' row hidden.
			If Settings.CountryType = CountryTypes.JP AndAlso Settings.SystemType = SystemTypes.Professional Then

				' 现在仅日本多联机使用智能接头盒
				For zz As Integer = 0 To Settings.IntelligentServerSettings(selectedIndex).DigitalIOCount - 1

					' I/O板
					For i As Integer = 0 To 7
						' Within a 24-row block starting at row 54, the helper shows offsets 0–7
						' and 16–19. For example, box 1 shows rows 78–85 and 94–97.
						Sheets.Rows(IOKitDisplayStartRow + zz * 24 + i).Hidden = False
					Next

					For i As Integer = 16 To 19
						Sheets.Rows(IOKitDisplayStartRow + zz * 24 + i).Hidden = False
					Next

				Next

				' Boxes from DigitalIOCount to the end of DigitalIOInterface stay hidden, and
				' their cells are reset. Column 0 goes to None on all 20 offsets, and column 1
				' goes to ContactB only on offsets 0–7. If DigitalIOCount already equals the array
				' length, this loop does nothing.
				For i As Integer = Settings.IntelligentServerSettings(selectedIndex).DigitalIOCount To Settings.IntelligentServerSettings(selectedIndex).DigitalIOInterface.Length - 1

					For c As Integer = 0 To 19
						Sheets.SetValue(0, IOKitDisplayStartRow + i * 24 + c, IOFunctions.None)
						If c < 8 Then
							Sheets.SetValue(1, IOKitDisplayStartRow + i * 24 + c, SignalLogics.ContactB)
						End If
					Next

				Next

			ElseIf selectedIndex = 0 Then

				' 控制器

				If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Enable Then

					' 启用控制器内置I/O

					For i As Integer = 0 To 5
						' Built-in rows 48–53 are shown only when ControllerBuiltInIO is Enable.
						' Their cell values are not cleared when it is disabled.
						Sheets.Rows(ControllerBuildInIODisplayStartRow + i).Hidden = False
					Next

				End If

				If Settings.SystemType = SystemTypes.Standard OrElse Settings.SystemType = SystemTypes.MultiLocal OrElse Settings.SystemType = SystemTypes.DualLocal Then ' MultiLocal, DualLocal: Standard's branch (the controller's digital I/O, which their file manager writes)

					' 仅标准型控制器具有数字I/O

					For zz As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1

						' I/O板
						For i As Integer = 0 To 7

							' This is the same 24-row layout as the intelligent-server branch,
							' driven by ControllerSetting instead.
							Sheets.Rows(IOKitDisplayStartRow + zz * 24 + i).Hidden = False

						Next

						For i As Integer = 16 To 19

							Sheets.Rows(IOKitDisplayStartRow + zz * 24 + i).Hidden = False

						Next

					Next

					' Unused controller boxes are reset in the same way: None in column 0 on
					' offsets 0–19, and ContactB in column 1 on offsets 0–7.
					For i As Integer = Settings.ControllerSetting.DigitalIOCount To Settings.ControllerSetting.DigitalIOInterface.Length - 1

						For c As Integer = 0 To 19
							Sheets.SetValue(0, IOKitDisplayStartRow + i * 24 + c, IOFunctions.None)
							If c < 8 Then
								Sheets.SetValue(1, IOKitDisplayStartRow + i * 24 + c, SignalLogics.ContactB)
							End If
						Next

					Next

				End If

			ElseIf selectedIndex = 1 Then

				' I/O套件
				For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1

					' Only the first IOKitCount kits are shown, and kit cells are not reset here.
					Dim iok As Midarel.Entity.IOKitInterface = Settings.IOKitSettings(i)

					' A HAVE_DI kit shows offsets 0–7 and 16–23 of its block. Any other kit type
					' shows the contiguous offsets 0–15, so kit 0 shows rows 54–69.
					If iok.ChannelCountType = IOKitChannelCountTypes.HAVE_DI Then
						For zz As Integer = 0 To 7
							Sheets.Rows(IOKitDisplayStartRow + i * 24 + zz).Hidden = False
						Next
						For zz As Integer = 16 To 23
							Sheets.Rows(IOKitDisplayStartRow + i * 24 + zz).Hidden = False
						Next
					Else
						For zz As Integer = 0 To 15
							Sheets.Rows(IOKitDisplayStartRow + i * 24 + zz).Hidden = False
						Next
					End If
				Next
			End If

		End Sub

		''' <summary>
		'''   切换显示/隐藏（三表创热机型）
		''' </summary>
		''' <remarks>
		'''   显示所有信号箱的所有I/O通道
		''' </remarks>
		Private Sub ChangeInterfaceHiddenCompliant()

			' All 12 rows of each used box are shown, including rows 8–11 that the web and BACnet
			' helpers keep hidden.
			For zz As Integer = 0 To Settings.CompliantSetting.DigitalIOCount - 1

				' I/O板
				For i As Integer = 0 To 11

					Sheets.Rows(DigitalIODisplayStartRow + zz * 12 + i).Hidden = False

				Next

			Next

			' Unused boxes get column 0 reset on all 12 rows, but column 1 only on rows 0–7.
			' SetValueCompliant likewise writes signal logic only for channels below 8.
			For i As Integer = Settings.CompliantSetting.DigitalIOCount To Settings.CompliantSetting.DigitalIOInterface.Length - 1

				For c As Integer = 0 To 11
					Sheets.SetValue(0, DigitalIODisplayStartRow + i * 12 + c, IOFunctions.None)
					If c < 8 Then
						Sheets.SetValue(1, DigitalIODisplayStartRow + i * 12 + c, SignalLogics.ContactB)
					End If
				Next

			Next

		End Sub

		''' <summary>
		'''   切换显示/隐藏（BACNet）
		''' </summary>
		Private Sub ChangeInterfaceHiddenBACnet(ByVal selectedIndex As Integer)

			' 显示通用信号
			Sheets.Columns(2).Hidden = False

			' 服务器设置
			Dim serverSetting As ServerSetting
			' The general-signal column has just been made visible; SetValueBACnet is the only
			' helper that writes into it.
			serverSetting = Settings.ServerSettings(selectedIndex)

			' 信号箱
			For zz As Integer = 0 To serverSetting.DigitalIOCount - 1

				' I/O板
				For i As Integer = 0 To 7   ' 隐藏OUT-2、3、4
					' As in the web helper, rows 8–11 of every box stay hidden.
					Sheets.Rows(DigitalIODisplayStartRow + zz * 12 + i).Hidden = False
				Next

			Next

			' For each unused box, all three columns are reset on rows 0–7 only: None in column 0,
			' and ContactB in columns 1 and 2. Rows 8–11 keep whatever they held.
			For i As Integer = serverSetting.DigitalIOCount To serverSetting.DigitalIOInterface.Length - 1

				For c As Integer = 0 To 7
					Sheets.SetValue(0, DigitalIODisplayStartRow + i * 12 + c, IOFunctions.None)
					Sheets.SetValue(1, DigitalIODisplayStartRow + i * 12 + c, SignalLogics.ContactB)
					Sheets.SetValue(2, DigitalIODisplayStartRow + i * 12 + c, SignalLogics.ContactB)
				Next

			Next

		End Sub

#End Region

#Region " 设置行头文本 "

		''' <summary>
		'''   设置行头文本
		''' </summary>
		''' <param name="selectedIndex">
		'''   <para>
		'''     0 - 控制器
		'''   </para>
		'''   <para>
		'''     1 - I/O套件
		'''   </para>
		'''   <para>
		'''     2 - 智能接头盒
		'''   </para>
		''' </param>
		Public Sub SetHeader(ByVal selectedIndex As Integer)

			Try

				' This uses the same bracket as ChangeInterfaceHidden, but there is no HiddenAll
				' call. Captions are written whether or not a row is visible.
				BeginOperation()

				' The web, compliant and BACnet helpers caption every box in DigitalIOInterface,
				' including boxes beyond DigitalIOCount. The touch-screen helper stops at
				' DigitalIOCount for the intelligent-server and controller boxes.
				Select Case Settings.SystemType

					Case Midarel.SystemTypes.Professional, Midarel.SystemTypes.Standard, Midarel.SystemTypes.MultiLocal, Midarel.SystemTypes.DualLocal
						Me.SetHeaderTouchScreen(selectedIndex)

					Case Midarel.SystemTypes.CompliantFirstClass,
							 Midarel.SystemTypes.CompliantStandardType,
							 Midarel.SystemTypes.CompliantProfessionalNB,
							 Midarel.SystemTypes.CompliantProfessionalMultiUnit, Midarel.SystemTypes.ConventionalLocal, Midarel.SystemTypes.ConventionalMini, Midarel.SystemTypes.ConventionalMonoBlock, Midarel.SystemTypes.ConventionalLyt
						Me.SetHeaderCompliant()

					Case Midarel.SystemTypes.WebBased, Midarel.SystemTypes.Web
						Me.SetHeaderWebBased(selectedIndex)

					Case Midarel.SystemTypes.BacNet
						Me.SetHeaderBACnet(selectedIndex)

				End Select

			Finally
				EndOperation()
			End Try

		End Sub

		''' <summary>
		'''   设置行头文本
		''' </summary>
		''' <param name="selectedIndex">服务器索引</param>
		Private Sub SetHeaderWebBased(ByVal selectedIndex As Integer)

			' 服务器设置
			Dim serverSetting As ServerSetting
			' Callers must pass a selectedIndex that is valid for ServerSettings; nothing here
			' checks its range.
			serverSetting = Settings.ServerSettings(selectedIndex)

			' 行头文本
			Dim row As Row
			Dim channel As Channel

			' 信号箱
			For zz As Integer = 0 To serverSetting.DigitalIOInterface.Length - 1

				' I/O板
				Dim relay As RelayInterface
				relay = serverSetting.DigitalIOInterface(zz)

				For i As Integer = 0 To relay.Channels.Length - 1
					' The row is the box times 12 plus the channel. For example, box 2 channel 5
					' lands on row 29, and the name goes into header column 1 of that row.
					row = Sheets.Rows(DigitalIODisplayStartRow + zz * 12 + i)
					channel = relay.Channels(i)
					Sheets.RowHeaders(1, row.Index).Caption = channel.Name
				Next

			Next

		End Sub

		''' <summary>
		'''   设置行头文本
		''' </summary>
		''' <param name="selectedIndex">
		'''   <para>
		'''     0 - 控制器
		'''   </para>
		'''   <para>
		'''     1 - I/O套件
		'''   </para>
		'''   <para>
		'''     2 - 智能接头盒
		'''   </para>
		''' </param>
		Private Sub SetHeaderTouchScreen(ByVal selectedIndex As Integer)

			If Settings.CountryType = CountryTypes.JP AndAlso Settings.SystemType = SystemTypes.Professional Then

				' 现在仅日本多联机使用智能接头盒
				For zz As Integer = 0 To Settings.IntelligentServerSettings(selectedIndex).DigitalIOCount - 1

					Dim relay As RelayInterface
					relay = Settings.IntelligentServerSettings(selectedIndex).DigitalIOInterface(zz)

					For i As Integer = 0 To relay.Channels.Length - 1
						Dim row As Row
						' IIf returns Object, which is why Convert.ToInt32 is needed. Channels 0–7
						' map to block offsets 0–7, and channel i from 8 up maps to i Mod 8 + 16.
						' For example, channel 10 gives offset 18, which is row 54 + 24*zz + 18.
						row = Sheets.Rows(IOKitDisplayStartRow + zz * 24 + Convert.ToInt32(IIf(i < 8, i, i Mod 8 + 16)))
						Dim channel As Channel
						channel = relay.Channels(i)
						Sheets.RowHeaders(1, row.Index).Caption = channel.Name
					Next

				Next

			ElseIf selectedIndex = 0 Then

				' 控制器
				For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1

					Dim relay As RelayInterface
					' Built-in captions are written even when ControllerBuiltInIO is not Enable.
					' Those rows simply stay hidden in that case.
					relay = Settings.ControllerBuildInSetting.IOInterface(i)

					For c As Integer = 0 To relay.Channels.Length - 1
						Dim row As Row
						' Built-in rows have a stride of 3: interface i, channel c goes to row 48
						' + i + c*3. For example, interface 2 channel 1 goes to row 53, and
						' interface 0 channel 0 goes to row 48.
						row = Sheets.Rows(ControllerBuildInIODisplayStartRow + i + c * 3)
						Dim channel As Channel
						channel = relay.Channels(c)
						Sheets.RowHeaders(1, row.Index).Caption = channel.Name
					Next

				Next

				If Settings.SystemType = SystemTypes.Standard OrElse Settings.SystemType = SystemTypes.MultiLocal OrElse Settings.SystemType = SystemTypes.DualLocal Then	' 仅标准型控制器具有数字I/O (MultiLocal, DualLocal: the controller's digital I/O, which their file manager writes)

					For zz As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1

						Dim relay As RelayInterface
						relay = Settings.ControllerSetting.DigitalIOInterface(zz)

						For i As Integer = 0 To relay.Channels.Length - 1
							Dim row As Row
							' This uses the same offset mapping as the intelligent-server branch,
							' so controller box zz channel 9 lands on row 54 + 24*zz + 17.
							row = Sheets.Rows(IOKitDisplayStartRow + zz * 24 + Convert.ToInt32(IIf(i < 8, i, i Mod 8 + 16)))
							Dim channel As Channel
							channel = relay.Channels(i)
							Sheets.RowHeaders(1, row.Index).Caption = channel.Name
						Next

					Next

				End If

			ElseIf selectedIndex = 1 Then

				' I/O套件
				For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1

					Dim iok As Midarel.Entity.IOKitInterface = Settings.IOKitSettings(i)

					For c As Integer = 0 To iok.Channels.Length - 1
						Dim row As Row
						' HAVE_NO_DI kits use contiguous offsets 0–15. Other kits split at channel
						' 8 like the relay boards, so channel 8 of kit 1 goes to row 54 + 24 + 16
						' = 94.
						If iok.ChannelCountType = IOKitChannelCountTypes.HAVE_NO_DI Then
							row = Sheets.Rows(IOKitDisplayStartRow + i * 24 + c)
						Else
							row = Sheets.Rows(IOKitDisplayStartRow + i * 24 + Convert.ToInt32(IIf(c < 8, c, c Mod 8 + 16)))
						End If
						Dim channel As Channel
						channel = iok.Channels(c)
						Sheets.RowHeaders(1, row.Index).Caption = channel.Name
					Next

				Next

			End If

		End Sub

		''' <summary>
		'''   设置行头文本（三表创热机型）
		''' </summary>
		''' <remarks>
		'''   显示所有信号箱的所有I/O通道
		''' </remarks>
		Private Sub SetHeaderCompliant()

			Dim relaySetting As ServerSetting
			' Compliant types keep all their boxes in the one CompliantSetting object, and it is
			' read here through a ServerSetting variable.
			relaySetting = Settings.CompliantSetting

			' 行头文本
			Dim row As Row
			Dim channel As Channel

			' 信号箱
			For zz As Integer = 0 To relaySetting.DigitalIOInterface.Length - 1

				' I/O板
				Dim relay As RelayInterface
				relay = relaySetting.DigitalIOInterface(zz)

				For i As Integer = 0 To relay.Channels.Length - 1
					' The row index leaves out DigitalIODisplayStartRow; that constant is 0, so
					' the layout matches the other 12-row helpers.
					row = Sheets.Rows(zz * 12 + i)
					channel = relay.Channels(i)
					Sheets.RowHeaders(1, row.Index).Caption = channel.Name
				Next

			Next

		End Sub

		''' <summary>
		'''   设置行头文本（BACNET）
		''' </summary>
		Private Sub SetHeaderBACnet(ByVal selectedIndex As Integer)

			' 服务器设置
			Dim serverSetting As ServerSetting
			' As in the web helper, selectedIndex must be valid for ServerSettings.
			serverSetting = Settings.ServerSettings(selectedIndex)

			' 行头文本
			Dim row As Row
			Dim channel As Channel

			' 信号箱
			For zz As Integer = 0 To serverSetting.DigitalIOInterface.Length - 1

				' I/O板
				Dim relay As RelayInterface
				relay = serverSetting.DigitalIOInterface(zz)

				For i As Integer = 0 To relay.Channels.Length - 1
					row = Sheets.Rows(DigitalIODisplayStartRow + zz * 12 + i)
					channel = relay.Channels(i)
					Sheets.RowHeaders(1, row.Index).Caption = channel.Name
				Next

			Next

		End Sub

#End Region

#Region " 在工作表中设置/获取值 "

		''' <summary>
		'''   设置默认名称
		''' </summary>
		Public Sub SetName()

			' Unlike the other dispatchers, SetName has no BeginOperation bracket. It only
			' rewrites Channel.Name on the settings objects and touches no cells. The new names
			' reach the grid only when SetHeader or SetValue runs afterwards.
			Select Case Settings.SystemType

				Case Midarel.SystemTypes.Professional, Midarel.SystemTypes.Standard, Midarel.SystemTypes.MultiLocal, Midarel.SystemTypes.DualLocal
					' Names are rebuilt from positions and interface numbers, so any name set
					' earlier on these channels is overwritten.
					Me.SetNameTouchScreen()

				Case Midarel.SystemTypes.CompliantFirstClass,
						 Midarel.SystemTypes.CompliantStandardType,
						 Midarel.SystemTypes.CompliantProfessionalNB,
						 Midarel.SystemTypes.CompliantProfessionalMultiUnit, Midarel.SystemTypes.ConventionalLocal, Midarel.SystemTypes.ConventionalMini, Midarel.SystemTypes.ConventionalMonoBlock, Midarel.SystemTypes.ConventionalLyt
					Me.SetNameCompliant()

				Case Midarel.SystemTypes.WebBased, Midarel.SystemTypes.Web
					Me.SetNameWebBased()

				Case Midarel.SystemTypes.BacNet
					Me.SetNameBACnet()

			End Select

		End Sub

		''' <summary>
		'''   设置默认名称
		''' </summary>
		Private Sub SetNameWebBased()

			' Web机型所有信号箱
			For i As Integer = 0 To Settings.ServerSettings.Count - 1

				' Every box of every server is named, whether used or not. The format is
				' DIO-server-interface_IN/OUT-n, and outputs keep counting from x + 1. For
				' example, server 0 with InterfaceNo 2 and channel 9 gives DIO-1-2_OUT-10.
				For o As Integer = 0 To Settings.ServerSettings(i).DigitalIOInterface.Length - 1

					Dim relay As RelayInterface
					relay = Settings.ServerSettings(i).DigitalIOInterface(o)

					For x As Integer = 0 To relay.Channels.Length - 1

						Dim channel As Channel
						channel = relay.Channels(x)
						channel.Name = String.Format("DIO-{0}-{1}_{2}-{3}", i + 1, relay.InterfaceNo, IIf(x < 8, "IN", "OUT"), x + 1)

					Next

				Next

			Next

		End Sub

		''' <summary>
		'''   设置默认名称
		''' </summary>
		Private Sub SetNameTouchScreen()

			If Settings.CountryType = CountryTypes.JP AndAlso Settings.SystemType = SystemTypes.Professional Then

				' 现在仅日本多联机使用智能接头盒
				For i As Integer = 0 To Settings.SystemSetting.GatewayCount - 1

					' This loops over GatewayCount servers, each only up to its DigitalIOCount,
					' and output numbers restart at 1. For example, server 0 with InterfaceNo 1
					' and x = 9 gives DIO-1-1_OUT-2.
					For o As Integer = 0 To Settings.IntelligentServerSettings(i).DigitalIOCount - 1

						Dim relay As RelayInterface
						relay = Settings.IntelligentServerSettings(i).DigitalIOInterface(o)

						For x As Integer = 0 To relay.Channels.Length - 1
							Dim channel As Channel
							channel = relay.Channels(x)
							channel.Name = String.Format("DIO-{0}-{1}_{2}-{3}", i + 1, relay.InterfaceNo, IIf(x < 8, "IN", "OUT"), IIf(x < 8, x + 1, x Mod 8 + 1))
						Next

					Next

				Next

			Else

				If Settings.SystemSetting.ControllerBuiltInIO = Permissions.Enable Then

					' 控制器内置I/O

					For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1

						Dim relay As RelayInterface
						relay = Settings.ControllerBuildInSetting.IOInterface(i)

						For x As Integer = 0 To relay.Channels.Length - 1
							Dim channel As Channel
							channel = relay.Channels(x)
							' Built-in names use only the interface number. Channel 0 becomes
							' TP_IN-n and every later channel becomes TP_OUT-n, so interface 3
							' yields TP_IN-3 and TP_OUT-3. RemoveDioItem looks for the TP_OUT text
							' in captions.
							channel.Name = String.Format("TP_{0}-{1}", IIf(x < 1, "IN", "OUT"), relay.InterfaceNo)
						Next

					Next

				End If

				If Settings.SystemType = SystemTypes.Standard OrElse Settings.SystemType = SystemTypes.MultiLocal OrElse Settings.SystemType = SystemTypes.DualLocal Then ' MultiLocal, DualLocal: Standard's branch (the controller's digital I/O, which their file manager writes)

					' 仅标准型控制器具有数字I/O

					' 控制器所有信号箱
					For i As Integer = 0 To Settings.ControllerSetting.DigitalIOCount - 1

						Dim relay As RelayInterface
						relay = Settings.ControllerSetting.DigitalIOInterface(i)

						For x As Integer = 0 To relay.Channels.Length - 1

							Dim channel As Channel
							channel = relay.Channels(x)
							' Controller boxes always carry server number 1 in their name,
							' whatever their position.
							channel.Name = String.Format("DIO-1-{0}_{1}-{2}", relay.InterfaceNo, IIf(x < 8, "IN", "OUT"), IIf(x < 8, x + 1, x Mod 8 + 1))

						Next

					Next

				End If

				' I/O套件
				For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1

					For x As Integer = 0 To Settings.IOKitSettings(i).Channels.Length - 1

						Dim channel As Channel = Settings.IOKitSettings(i).Channels(x)

						' A HAVE_DI kit is named IN-1 to IN-8 and then OUT-1 onwards, so x = 12
						' becomes OUT-5. Any other kit names every channel as an input, from IN-1
						' upward; for example, kit 0 channel 12 becomes IOK-1_IN-13.
						If Settings.IOKitSettings(i).ChannelCountType = IOKitChannelCountTypes.HAVE_DI Then
							channel.Name = String.Format("IOK-{0}_{1}-{2}", i + 1, IIf(x < 8, "IN", "OUT"), IIf(x < 8, x + 1, x Mod 8 + 1))
						Else
							channel.Name = String.Format("IOK-{0}_{1}-{2}", i + 1, "IN", x + 1)
						End If

					Next

				Next

			End If

		End Sub

		''' <summary>
		'''   设置默认名称（三表创热机型）
		''' </summary>
		''' <remarks>
		'''   全部信号箱
		''' </remarks>
		Private Sub SetNameCompliant()

			For i As Integer = 0 To Settings.CompliantSetting.DigitalIOCount - 1

				Dim relay As RelayInterface
				relay = Settings.CompliantSetting.DigitalIOInterface(i)

				For x As Integer = 0 To relay.Channels.Length - 1
					Dim channel As Channel
					channel = relay.Channels(x)
					' Inputs and outputs both count by x Mod 8 + 1, so x = 3 becomes IN-4 and x =
					' 11 becomes OUT-4. The prefix is always DIO-1, because only the single
					' CompliantSetting is named.
					channel.Name = String.Format("DIO-1-{0}_{1}-{2}", relay.InterfaceNo, IIf(x < 8, "IN", "OUT"), x Mod 8 + 1)
				Next

			Next

			For i As Integer = 0 To Settings.CompliantSetting.BuiltInIOInterface.Length - 1

				For o As Integer = 0 To Settings.CompliantSetting.BuiltInIOInterface(i).Channels.Length - 1

					Dim channel As Channel = Settings.CompliantSetting.BuiltInIOInterface(i).Channels(o)
					' Every channel of every built-in interface gets the same name, CM_IN-3.
					channel.Name = "CM_IN-3"

				Next

			Next

		End Sub

		''' <summary>
		'''   设置默认名称（BACNET）
		''' </summary>
		Private Sub SetNameBACnet()

			' 所有信号箱
			For i As Integer = 0 To Settings.ServerSettings.Count - 1

				For o As Integer = 0 To Settings.ServerSettings(i).DigitalIOInterface.Length - 1

					Dim relay As RelayInterface
					relay = Settings.ServerSettings(i).DigitalIOInterface(o)

					For x As Integer = 0 To relay.Channels.Length - 1

						Dim channel As Channel
						channel = relay.Channels(x)
						' The server number is i, except that the first server also maps to 1. So
						' i = 0 and i = 1 both yield DIO-1, and i = 2 yields DIO-2. Channel
						' numbers stay at x + 1 for outputs as well.
						channel.Name = String.Format("DIO-{0}-{1}_{2}-{3}", If(i = 0, 1, i), relay.InterfaceNo, If(x < 8, "IN", "OUT"), x + 1)

					Next

				Next

			Next

		End Sub

		''' <summary>
		'''		设置值
		''' </summary>
		Public Overrides Sub SetValue()

			' The parameterless override always throws. Callers must use the overload that takes
			' selectedIndex.
			Throw New NotSupportedException

		End Sub


		''' <summary>
		'''		设置值
		''' </summary>
		Public Overloads Sub SetValue(ByVal selectedIndex As Integer)

			Try

				BeginOperation()

				' Reentrant is switched off for the whole fill, and the Finally block sets it back
				' to True even if a helper throws.
				Me.Sheets.Reentrant = False

				Select Case Settings.SystemType

					Case Midarel.SystemTypes.Professional, Midarel.SystemTypes.Standard, Midarel.SystemTypes.MultiLocal, Midarel.SystemTypes.DualLocal
						Me.SetValueTouchScreen(selectedIndex)

					Case Midarel.SystemTypes.CompliantFirstClass,
							 Midarel.SystemTypes.CompliantStandardType,
							 Midarel.SystemTypes.CompliantProfessionalNB,
							 Midarel.SystemTypes.CompliantProfessionalMultiUnit, Midarel.SystemTypes.ConventionalLocal, Midarel.SystemTypes.ConventionalMini, Midarel.SystemTypes.ConventionalMonoBlock, Midarel.SystemTypes.ConventionalLyt
						Me.SetValueCompliant()

					Case Midarel.SystemTypes.WebBased, Midarel.SystemTypes.Web
						Me.SetValueWebBased(selectedIndex)

					Case Midarel.SystemTypes.BacNet
						Me.SetValueBACnet(selectedIndex)

				End Select

			Finally
				Me.Sheets.Reentrant = True
				EndOperation()
			End Try

		End Sub

		''' <summary>
		'''   将值设置到工作表中
		''' </summary>
		''' <param name="selectedIndex">服务器索引</param>
		Private Sub SetValueWebBased(ByVal selectedIndex As Integer)

			' 服务器设置
			Dim serverSetting As ServerSetting
			' Every box in DigitalIOInterface is filled, not only the first DigitalIOCount. Boxes
			' beyond that count sit in rows that ChangeInterfaceHidden keeps hidden.
			serverSetting = Settings.ServerSettings(selectedIndex)

			' 行头文本
			Dim row As Row
			Dim channel As Channel

			' 信号箱
			For zz As Integer = 0 To serverSetting.DigitalIOInterface.Length - 1

				' I/O板
				Dim relay As RelayInterface
				relay = serverSetting.DigitalIOInterface(zz)

				For i As Integer = 0 To relay.Channels.Length - 1
					row = Sheets.Rows(DigitalIODisplayStartRow + zz * 12 + i)
					channel = relay.Channels(i)
					' Storing the Channel in row.Tag links the row to its settings object.
					' CheckUsedIoFunction, CheckSameControlLinkFunction and ChangeEnableColumns
					' read it back from there.
					row.Tag = channel
					Sheets.RowHeaders(1, row.Index).Caption = channel.Name
					Sheets.SetValue(0, row.Index, channel.IOFunction)
					' Signal logic is written only for channels 0–7. In a 12-channel box, column 1
					' of rows 8–11 keeps its previous value.
					If i < 8 Then
						Sheets.SetValue(1, row.Index, channel.SignalLogic)
					End If
				Next

			Next

		End Sub

		''' <summary>
		'''   将值设置到工作表中
		''' </summary>
		''' <param name="selectedIndex">
		'''   <para>
		'''     0 - 控制器
		'''   </para>
		'''   <para>
		'''     1 - I/O套件
		'''   </para>
		'''   <para>
		'''     2 - 智能接头盒
		'''   </para>
		''' </param>
		Private Sub SetValueTouchScreen(ByVal selectedIndex As Integer)

			If Settings.CountryType = CountryTypes.JP AndAlso Settings.SystemType = SystemTypes.Professional Then

				' 现在仅日本多联机使用智能接头盒
				For zz As Integer = 0 To Settings.IntelligentServerSettings(selectedIndex).DigitalIOInterface.Length - 1

					Dim relay As RelayInterface
					relay = Settings.IntelligentServerSettings(selectedIndex).DigitalIOInterface(zz)

					For i As Integer = 0 To relay.Channels.Length - 1
						Dim row As Row
						' This mapping uses i - 8 + 16, whereas SetHeaderTouchScreen uses i Mod 8
						' + 16. The two agree for i from 8 to 15; for example, i = 10 gives offset
						' 18 in both.
						row = Sheets.Rows(IOKitDisplayStartRow + zz * 24 + Convert.ToInt32(IIf(i < 8, i, i - 8 + 16)))
						Dim channel As Channel
						channel = relay.Channels(i)
						row.Tag = channel
						Sheets.RowHeaders(1, row.Index).Caption = channel.Name
						Sheets.SetValue(0, row.Index, channel.IOFunction)
						If i < 8 Then
							Sheets.SetValue(1, row.Index, channel.SignalLogic)
						End If
					Next

				Next

			ElseIf selectedIndex = 0 Then

				' 控制器

				' 控制器内置I/O
				For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1

					Dim relay As RelayInterface
					relay = Settings.ControllerBuildInSetting.IOInterface(i)

					For c As Integer = 0 To relay.Channels.Length - 1
						Dim row As Row
						' This is the same stride-3 layout as the built-in captions. Values are
						' written here whether or not ControllerBuiltInIO is Enable.
						row = Sheets.Rows(ControllerBuildInIODisplayStartRow + i + c * 3)
						Dim channel As Channel
						channel = relay.Channels(c)
						row.Tag = channel
						Sheets.RowHeaders(1, row.Index).Caption = channel.Name
						Sheets.SetValue(0, row.Index, channel.IOFunction)
						' Only channel 0 of each built-in interface, the one SetNameTouchScreen
						' names TP_IN, gets signal logic in column 1.
						If c < 1 Then
							Sheets.SetValue(1, row.Index, channel.SignalLogic)
						End If
					Next

				Next

				If Settings.SystemType = SystemTypes.Standard OrElse Settings.SystemType = SystemTypes.MultiLocal OrElse Settings.SystemType = SystemTypes.DualLocal Then ' MultiLocal, DualLocal: Standard's branch (the controller's digital I/O, which their file manager writes)

					' 仅标准型控制器具有数字I/O

					' 信号箱
					For zz As Integer = 0 To Settings.ControllerSetting.DigitalIOInterface.Length - 1

						' I/O板
						Dim relay As RelayInterface
						relay = Settings.ControllerSetting.DigitalIOInterface(zz)

						For i As Integer = 0 To relay.Channels.Length - 1
							Dim row As Row
							' Controller boxes reuse the 24-row block layout from row 54, so
							' channel 12 of box 0 lands on row 54 + 20 = 74.
							row = Sheets.Rows(IOKitDisplayStartRow + zz * 24 + Convert.ToInt32(IIf(i < 8, i, i - 8 + 16)))
							Dim channel As Channel
							channel = relay.Channels(i)
							row.Tag = channel
							Sheets.RowHeaders(1, row.Index).Caption = channel.Name
							Sheets.SetValue(0, row.Index, channel.IOFunction)
							If i < 8 Then
								Sheets.SetValue(1, row.Index, channel.SignalLogic)
							End If
						Next

					Next

				End If

			ElseIf selectedIndex = 1 Then

				' I/O套件
				For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1

					Dim iok As Midarel.Entity.IOKitInterface = Settings.IOKitSettings(i)

					For c As Integer = 0 To iok.Channels.Length - 1
						Dim row As Row
						If iok.ChannelCountType = IOKitChannelCountTypes.HAVE_NO_DI Then
							' HAVE_NO_DI kits fill offsets 0–15 in order. Other kits jump to
							' offset 16 from channel 8, so channel 10 of kit 1 lands on row 54 +
							' 24 + 18 = 96.
							row = Sheets.Rows(IOKitDisplayStartRow + i * 24 + c)
						Else
							row = Sheets.Rows(IOKitDisplayStartRow + i * 24 + Convert.ToInt32(IIf(c < 8, c, c - 8 + 16)))
						End If
						Dim channel As Channel
						channel = iok.Channels(c)
						row.Tag = channel
						Sheets.RowHeaders(1, row.Index).Caption = channel.Name
						Sheets.SetValue(0, row.Index, channel.IOFunction)
						' Every channel of a HAVE_NO_DI kit gets signal logic in column 1, but a
						' HAVE_DI kit gets it only for channels 0–7.
						If (Settings.IOKitSettings(i).ChannelCountType = IOKitChannelCountTypes.HAVE_DI AndAlso c < 8) _
							 OrElse (Settings.IOKitSettings(i).ChannelCountType = IOKitChannelCountTypes.HAVE_NO_DI) Then
							Sheets.SetValue(1, row.Index, channel.SignalLogic)
						End If
					Next

				Next

			End If

		End Sub

		''' <summary>
		'''   设置值到工作表（三表创热机型）
		''' </summary>
		''' <remarks>
		'''   所有信号箱
		''' </remarks>
		Private Sub SetValueCompliant()

			Dim relaySetting As ServerSetting
			relaySetting = Settings.CompliantSetting

			' 信号箱
			For zz As Integer = 0 To relaySetting.DigitalIOInterface.Length - 1

				' I/O板
				Dim relay As RelayInterface
				relay = relaySetting.DigitalIOInterface(zz)

				For i As Integer = 0 To relay.Channels.Length - 1
					Dim row As Row
					' Like the web and BACnet helpers, this fills every box in DigitalIOInterface
					' at box times 12 plus the channel index.
					row = Sheets.Rows(DigitalIODisplayStartRow + zz * 12 + i)
					Dim channel As Channel
					channel = relay.Channels(i)
					row.Tag = channel
					Sheets.RowHeaders(1, row.Index).Caption = channel.Name
					Sheets.SetValue(0, row.Index, channel.IOFunction)
					If i < 8 Then
						Sheets.SetValue(1, row.Index, channel.SignalLogic)	' -> OUT:8
					End If
				Next

			Next

		End Sub

		''' <summary>
		'''   将值设置到工作表中（BACNET）
		''' </summary>
		Private Sub SetValueBACnet(ByVal selectedIndex As Integer)

			' 服务器设置
			Dim serverSetting As ServerSetting
			' selectedIndex must be valid for ServerSettings, the same list that
			' ChangeInterfaceHiddenBACnet used.
			serverSetting = Settings.ServerSettings(selectedIndex)

			' 行头文本
			Dim row As Row
			Dim channel As Channel

			' 信号箱
			For zz As Integer = 0 To serverSetting.DigitalIOInterface.Length - 1

				' I/O板
				Dim relay As RelayInterface
				relay = serverSetting.DigitalIOInterface(zz)

				For i As Integer = 0 To relay.Channels.Length - 1
					row = Sheets.Rows(DigitalIODisplayStartRow + zz * 12 + i)
					channel = relay.Channels(i)
					row.Tag = channel
					Sheets.RowHeaders(1, row.Index).Caption = channel.Name
					Sheets.SetValue(0, row.Index, channel.IOFunction)
					If i < 8 Then
						Sheets.SetValue(1, row.Index, channel.SignalLogic)	' -> OUT:8
						' BACnet also writes the channel's general signal into column 2, again
						' only for channels 0–7. ChangeEnableColumns later enables or resets this
						' cell depending on the function.
						Sheets.SetValue(2, row.Index, channel.GeneralSignal)
					End If
				Next

			Next

		End Sub

#End Region

#Region " 检查控制链接功能 "

		''' <summary>
		'''		检查控制链接功能中是否有火灾报警输出
		''' </summary>
		Public Function CheckFaultSignalOutput() As Boolean

			' The method counts channels whose IOFunction is FaultSignalOutput across the sources
			' that apply to the system type. It returns True only when exactly one is found, so
			' both zero and two or more give False.
			Dim count As Integer = 0

			Select Case Settings.SystemType

				Case Midarel.SystemTypes.Professional

					' For Professional, EU scans the built-in I/O and the whole IOKitSettings
					' collection, not just the first IOKitCount kits. Every other country scans
					' all boxes of all intelligent servers.
					If Settings.CountryType = Midarel.CountryTypes.EU Then

						' 一体机
						For Each relay As RelayInterface In Settings.ControllerBuildInSetting.IOInterface
							For Each channel As Channel In relay.Channels
								If channel.IOFunction = IOFunctions.FaultSignalOutput Then
									count += 1
								End If
							Next
						Next
						For Each iok As Midarel.Entity.IOKitInterface In Settings.IOKitSettings
							For Each channel As Channel In iok.Channels
								If channel.IOFunction = IOFunctions.FaultSignalOutput Then
									count += 1
								End If
							Next

						Next

					Else

						'	多联机
						For Each setting As ServerSetting In Settings.IntelligentServerSettings
							For Each relay As RelayInterface In setting.DigitalIOInterface
								For Each channel As Channel In relay.Channels
									If channel.IOFunction = IOFunctions.FaultSignalOutput Then
										count += 1
									End If
								Next
							Next
						Next

					End If

				' Standard adds three sources together: built-in I/O, all I/O kit settings, and
				' every controller box, including those beyond DigitalIOCount.
				Case Midarel.SystemTypes.Standard

					' 标准型控制器内置
					For Each relay As RelayInterface In Settings.ControllerBuildInSetting.IOInterface
						For Each channel As Channel In relay.Channels
							If channel.IOFunction = IOFunctions.FaultSignalOutput Then
								count += 1
							End If
						Next
					Next

					' 数字I/O
					For Each ioKitInterface As Midarel.Entity.IOKitInterface In Settings.IOKitSettings
						For Each channel As Channel In ioKitInterface.Channels
							If channel.IOFunction = IOFunctions.FaultSignalOutput Then
								count += 1
							End If
						Next
					Next

					' IO群
					For Each relay As RelayInterface In Settings.ControllerSetting.DigitalIOInterface
						For Each channel As Channel In relay.Channels
							If channel.IOFunction = IOFunctions.FaultSignalOutput Then
								count += 1
							End If
						Next
					Next

				' Compliant types count only the first DigitalIOCount boxes. Conventional types,
				' Web, MultiLocal and DualLocal have no Case, and WebBased and BacNet have empty
				' ones, so all of these leave count at 0 and return False.
				Case Midarel.SystemTypes.CompliantFirstClass,
						 Midarel.SystemTypes.CompliantStandardType,
						 Midarel.SystemTypes.CompliantProfessionalNB,
						 Midarel.SystemTypes.CompliantProfessionalMultiUnit

					' 所有信号箱
					For zz As Integer = 0 To Settings.CompliantSetting.DigitalIOCount - 1

						For Each channel As Channel In Settings.CompliantSetting.DigitalIOInterface(zz).Channels
							If channel.IOFunction = IOFunctions.FaultSignalOutput Then
								count += 1
							End If
						Next

					Next

				Case Midarel.SystemTypes.WebBased

				Case Midarel.SystemTypes.BacNet

			End Select

			' For example, one built-in channel and one kit channel both set to FaultSignalOutput
			' make count 2, and the method returns False.
			If count = 1 Then
				Return True
			End If

			Return False

		End Function

		''' <summary>
		'''   检查I/O功能是否被使用
		''' </summary>
		''' <param name="rowIndex">行序号</param>
		''' <param name="ioFunction">I/O功能</param>
		''' <returns>True - 使用，False - 未使用</returns>
		Public Function CheckUsedIoFunction(ByVal rowIndex As Integer, ByVal ioFunction As IOFunctions) As Boolean

			' A row whose Tag holds no Channel, because SetValue never filled it, counts as unused
			' for every function.
			If Sheets.Rows(rowIndex).Tag Is Nothing Then
				Return False
			End If

			Dim outChannel As Channel
			outChannel = CType(Sheets.Rows(rowIndex).Tag, Midarel.Entity.Channel)

			' A value of -1 means not found. All four stay -1 if the row's channel matches nothing
			' in the searches below.
			Dim outServerSetting As Integer = -1
			Dim outInterfaceSetting As Integer = -1
			Dim outChannelSetting As Integer = -1
			Dim outLocationNo As Integer = -1

			' The search order is controller built-in I/O, then I/O kits, then the server list for
			' the system type. The first Equals match wins, and later searches are skipped because
			' outLocationNo is no longer -1.
			For i As Integer = 0 To Settings.ControllerBuildInSetting.IOInterface.Length - 1
				Dim relay As RelayInterface
				relay = Settings.ControllerBuildInSetting.IOInterface(i)
				For c As Integer = 0 To relay.Channels.Length - 1
					Dim channel As Channel
					channel = relay.Channels(c)
					If outChannel.Equals(channel) Then
						outServerSetting = 0
						outInterfaceSetting = 0
						outChannelSetting = c + 1
						' Built-in channels are reported as server 0, interface 0, with a 1-based
						' channel number. Their location number comes from the interface index
						' (InterfaceNo - 1), not from the channel.
						outLocationNo = Settings.GetInterfaceUniqueNo(0, 0, relay.InterfaceNo - 1, IFFunctions.TouchScreen)
						Exit For
					End If
				Next
				' Exit For above leaves only the channel loop; this test then ends the interface
				' loop once a match has set outLocationNo.
				If outLocationNo <> -1 Then
					Exit For
				End If
			Next

			' I/O套件
			If outLocationNo = -1 Then
				For i As Integer = 0 To Settings.SystemSetting.IOKitCount - 1
					For c As Integer = 0 To Settings.IOKitSettings(i).Channels.Length - 1
						Dim channel As Channel
						channel = Settings.IOKitSettings(i).Channels(c)
						If outChannel.Equals(channel) Then
							outServerSetting = i
							outInterfaceSetting = 0
							outChannelSetting = c + 1
							' A kit reports its kit index as the server and c + 1 as the channel.
							' Its location number uses the 0-based c with IFFunctions.Indoor.
							outLocationNo = Settings.GetInterfaceUniqueNo(i, 0, c, IFFunctions.Indoor)
							Exit For
						End If
					Next
					If outLocationNo <> -1 Then
						Exit For
					End If
				Next
			End If

			If outLocationNo = -1 Then

				' The servers searched depend on the system type. Professional adds the controller
				' and, outside EU, every intelligent server. Web types use the single web server
				' when IntegrationServer is Disable and the gateway servers otherwise. BACnet uses
				' the gateway servers. Any type not listed searches nothing here.
				Dim servers As New List(Of ServerSetting)

				Select Case Settings.SystemType
					Case Midarel.SystemTypes.Professional
						servers.Add(Settings.ControllerSetting)
						If Settings.CountryType <> CountryTypes.EU Then
							servers.AddRange(Settings.IntelligentServerSettings)
						End If
					Case Midarel.SystemTypes.Standard, Midarel.SystemTypes.MultiLocal, Midarel.SystemTypes.DualLocal
						servers.Add(Settings.ControllerSetting)
					Case Midarel.SystemTypes.CompliantFirstClass,
							 Midarel.SystemTypes.CompliantStandardType,
							 Midarel.SystemTypes.CompliantProfessionalNB,
							 Midarel.SystemTypes.CompliantProfessionalMultiUnit, Midarel.SystemTypes.ConventionalLocal, Midarel.SystemTypes.ConventionalMini, Midarel.SystemTypes.ConventionalMonoBlock, Midarel.SystemTypes.ConventionalLyt
						servers.Add(Settings.CompliantSetting)
					Case Midarel.SystemTypes.WebBased, Midarel.SystemTypes.Web
						If Settings.SystemSetting.IntegrationServer = Permissions.Disable Then
							servers.Add(Settings.WebServerSetting)
						Else
							servers.AddRange(Settings.GatawayServerSettings)
						End If
					Case Midarel.SystemTypes.BacNet
						servers.AddRange(Settings.GatawayServerSettings)
				End Select

				For c As Integer = 0 To servers.Count - 1

					Dim server As ServerSetting
					server = servers(c)

					' Only the first DigitalIOCount boxes of each server are searched. A channel
					' in a box beyond that count is never found here, so it is reported as unused
					' unless an earlier search matched it.
					For i As Integer = 0 To server.DigitalIOCount - 1

						Dim relay As RelayInterface
						relay = server.DigitalIOInterface(i)

						For x As Integer = 0 To relay.Channels.Length - 1

							Dim channel As Channel
							channel = relay.Channels(x)

							If outChannel.Equals(channel) Then
								' outServerSetting takes the server's own No, while c, the
								' server's position in the list, feeds the location number.
								outServerSetting = server.No
								outInterfaceSetting = i
								outChannelSetting = x + 1
								Select Case Settings.SystemType

									Case Midarel.SystemTypes.WebBased, Midarel.SystemTypes.Web, Midarel.SystemTypes.BacNet

										' For web and BACnet, the location number is computed
										' directly, as if each server had four boxes of eight
										' channels. For example, c = 1, i = 2, x = 3 gives (4 + 2)
										' * 8 + 4 = 52.
										outLocationNo = (c * 4 + i) * 8 + x + 1

									Case Else

										' Other types pass the list position c and the 0-based box
										' and channel to GetInterfaceUniqueNo with
										' IFFunctions.IoGroup.
										outLocationNo = Settings.GetInterfaceUniqueNo(c, i, x, IFFunctions.IoGroup)

								End Select
								Exit For
							End If

						Next

						If outLocationNo <> -1 Then
							Exit For
						End If

					Next

					If outLocationNo <> -1 Then
						Exit For
					End If
				Next

			End If

			' Each function is checked in a different place. Fire alarm, door lock and digital
			' input compare location-number fields on indoor units. The link functions compare
			' control-link inputs by server, box and 1-based channel. Demand compares demand-alarm
			' entries. Any function not listed returns False.
			Select Case ioFunction

				Case IOFunctions.FireAlarm

					' 火灾报警
					For Each item As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
						' Fire alarm counts as used either through the unit's FireAlarmChannel or
						' through any of that unit's fire-alarm control-link inputs.
						If item.FireAlarmChannel = outLocationNo Then
							Return True
						Else
							For Each cl As ControlInputEntity In item.ControlLink.FireAlarm
								' A control-link input matches only if it is an IO input, all
								' three indices are equal and its Level is above 0.
								If cl.InputType = ControlInputTypes.IO AndAlso cl.ServerNo = outServerSetting AndAlso cl.InterfaceIndexNo = outInterfaceSetting AndAlso cl.ChannelNo = outChannelSetting AndAlso cl.Level > 0 Then
									Return True
								End If
							Next
						End If
					Next

				Case IOFunctions.ElectricLock

					' 门禁设备
					For Each item As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
						If item.DoorLockChannel = outLocationNo Then
							Return True
						End If
					Next

				Case IOFunctions.Demand

					' 电力需求
					For Each indoorSetting As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
						For Each item As DemandAlarmEntity In indoorSetting.DemandAlarmSetting
							Dim channel As Integer
							' An entry with a negative ServerNo refers to built-in I/O and is
							' numbered by interface only. Other entries use IoGroup numbering,
							' with the stored 1-based ChannelNo turned into a 0-based index. A
							' DemandAlarm of -1 never counts as a match.
							If item.ServerNo < 0 Then
								channel = Settings.GetInterfaceUniqueNo(0, 0, item.InterfaceNo, IFFunctions.TouchScreen)
							Else
								channel = Settings.GetInterfaceUniqueNo(item.ServerNo, item.InterfaceNo, item.ChannelNo - 1, IFFunctions.IoGroup)
							End If
							If channel = outLocationNo AndAlso item.DemandAlarm <> -1 Then
								Return True
							End If
						Next
					Next

					' Outdoor units are checked in the same way after all indoor units have been
					' checked.
					For Each outdoorSetting As OutdoorSetting In Settings.OutdoorSettings
						For Each item As DemandAlarmEntity In outdoorSetting.DemandAlarmSetting
							Dim channel As Integer
							If item.ServerNo < 0 Then
								channel = Settings.GetInterfaceUniqueNo(0, 0, item.InterfaceNo, IFFunctions.TouchScreen)
							Else
								channel = Settings.GetInterfaceUniqueNo(item.ServerNo, item.InterfaceNo, item.ChannelNo - 1, IFFunctions.IoGroup)
							End If

							If channel = outLocationNo AndAlso item.DemandAlarm <> -1 Then
								Return True
							End If
						Next
					Next

				Case IOFunctions.DigitalInput

					' 数字输入
					For Each item As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
						' Digital input is matched against CapacityNo, and only on units whose
						' ModelType is ArithmeticResistance.
						If item.ModelType = ModelTypes.ArithmeticResistance AndAlso _
							item.CapacityNo = outLocationNo Then
							Return True
						End If
					Next

				Case IOFunctions.PowerOutage

					' 断电恢复
					For Each item As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
						For Each cl As ControlInputEntity In item.ControlLink.PowerOutage
							If cl.InputType = ControlInputTypes.IO AndAlso cl.ServerNo = outServerSetting AndAlso cl.InterfaceIndexNo = outInterfaceSetting AndAlso cl.ChannelNo = outChannelSetting AndAlso cl.Level > 0 Then
								Return True
							End If
						Next
					Next

				Case IOFunctions.Security

					' 安保
					For Each item As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
						For Each cl As ControlInputEntity In item.ControlLink.Security
							If cl.InputType = ControlInputTypes.IO AndAlso cl.ServerNo = outServerSetting AndAlso cl.InterfaceIndexNo = outInterfaceSetting AndAlso cl.ChannelNo = outChannelSetting AndAlso cl.Level > 0 Then
								Return True
							End If
						Next
					Next

				Case IOFunctions.PrivatePowerGeneration

					' 自家发点最大允许动作
					For Each item As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
						For Each cl As ControlInputEntity In item.ControlLink.PrivatePowerGeneration
							If cl.InputType = ControlInputTypes.IO AndAlso cl.ServerNo = outServerSetting AndAlso cl.InterfaceIndexNo = outInterfaceSetting AndAlso cl.ChannelNo = outChannelSetting AndAlso cl.Level > 0 Then
								Return True
							End If
						Next
					Next

				Case IOFunctions.General

					' 通用信号
					For Each item As IndoorSetting In Settings.ZoneSetting.GetIndoorList()
						For Each cl As ControlInputEntity In item.ControlLink.General
							If cl.InputType = ControlInputTypes.IO AndAlso cl.ServerNo = outServerSetting AndAlso cl.InterfaceIndexNo = outInterfaceSetting AndAlso cl.ChannelNo = outChannelSetting AndAlso cl.Level > 0 Then
								Return True
							End If
						Next
					Next

			End Select

			Return False

		End Function

#End Region

#Region " 检查下拉列表项（有禁用项目时） "

		''' <summary>
		'''		检查下拉列表项
		''' </summary>
		Public Sub CheckComboBoxItem()

			' 数字I/O
			Me.RemoveDioItem()

			' 火灾报警（仅中国多联机）
			If Settings.CountryType = Midarel.CountryTypes.CN Then
				' The fire-alarm item is removed only for CN. The digital-input removal just above
				' runs for every country.
				Me.RemoveFireAlarmItem()
			End If

			' Every remover reads row visibility and header captions, so this method needs
			' ChangeInterfaceHidden and SetHeader or SetValue to have run first. Only rows that
			' are visible at this point are changed.
			Select Case Settings.SystemType

				' Standard drops demand only for ServerType A outside EU, and it always drops the
				' four link functions.
				Case Midarel.SystemTypes.Standard

					' 需求
					If Settings.ServerType = Midarel.ServerTypes.A AndAlso Settings.CountryType <> CountryTypes.EU Then
						Me.RemoveDemandItem()
					End If

					' 联动
					Me.RemoveLinkageItem()

				' CompliantFirstClass drops demand outside EU and always drops the link functions.
				Case Midarel.SystemTypes.CompliantFirstClass

					' 需求
					If Settings.CountryType <> CountryTypes.EU Then
						Me.RemoveDemandItem()
					End If

					' 联动
					Me.RemoveLinkageItem()

				' BACnet drops door lock and demand but keeps the link functions, such as General,
				' that its general-signal column relies on.
				Case Midarel.SystemTypes.BacNet

					' 控制链接功能
					Me.RemoveDoorLockItem()

					' 需求
					Me.RemoveDemandItem()

				' Every other type, including Professional, the web types and the remaining
				' compliant and conventional types, only loses the link functions.
				Case Else

					'	联动
					Me.RemoveLinkageItem()

			End Select

		End Sub

		''' <summary>
		'''		检查控制链接功能是否重复
		''' </summary>
		Public Sub CheckSameControlLinkFunction()

			' This collects the distinct I/O functions used by control-communication links,
			' leaving out None. The sheet is rejected if any visible row's channel uses one of
			' them.
			Dim functions As New List(Of IOFunctions)

			For Each link As ControlLinkEntity In Settings.ControlCommunicationSetting.Links
				If Not functions.Contains(link.IOFunction) Then
					functions.Add(link.IOFunction)
				End If
			Next

			functions.Remove(IOFunctions.None)

			' Hidden rows are skipped, so a function left on an unused box does not trigger the
			' error. Visible rows must carry a Channel in Tag, as SetValue sets it.
			For i As Integer = 0 To Sheets.MaxRows - 1

				If Sheets.Rows(i).Hidden Then
					Continue For
				End If

				Dim channel As Channel
				channel = CType(Sheets.Rows(i).Tag, Midarel.Entity.Channel)

				If functions.Contains(channel.IOFunction) Then
					' The exception points at column 0 of the first offending row, so only the
					' first conflict is reported.
					Throw New InadequateInputException(Me.GetMessage(MessageID.M216), Me.Sheets, 0, i)
				End If

			Next

		End Sub

		''' <summary>
		'''		删除火灾报警项
		''' </summary>
		Private Sub RemoveFireAlarmItem()

			' Rows are skipped only when hidden or when their caption contains OUT after its first
			' character. FireAlarm is removed from the column 0 list of every other row.
			For i As Integer = 0 To Sheets.MaxRows - 1

				Dim row As Row
				row = Sheets.Rows(i)

				Dim rowHeader As Header
				rowHeader = Sheets.RowHeaders(i)

				' IndexOf returns -1 when OUT is absent and 0 when the caption starts with it, and
				' both of those cases are processed.
				If row.Hidden OrElse rowHeader.Caption.IndexOf("OUT") > 0 Then
					Continue For
				End If

				Dim editor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor
				editor = CType(Sheets(0, i).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)

				Dim newItems As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)

				For Each item As GrapeCity.Win.ElTabelleSheet.Editors.ComboItem In editor.Items

					Dim value As Integer
					value = Convert.ToInt32(item.Value)

					' The list is rebuilt rather than edited in place. Items are filtered into
					' newItems, the editor is cleared and refilled, and then it is written back to
					' the cell.
					If value <> IOFunctions.FireAlarm Then
						newItems.Add(item)
					End If

				Next

				editor.Items.Clear()

				editor.Items.AddRange(newItems.ToArray)

				' 设置编辑器
				Sheets(0, i).Editor = editor

			Next

		End Sub

		''' <summary>
		'''   删除门禁设备项
		''' </summary>
		Private Sub RemoveDoorLockItem()

			For i As Integer = 0 To Sheets.MaxRows - 1

				Dim row As Row
				row = Sheets.Rows(i)

				Dim rowHeader As Header
				rowHeader = Sheets.RowHeaders(i)

				' This uses the same visibility and case-sensitive OUT test as
				' RemoveFireAlarmItem.
				If row.Hidden OrElse rowHeader.Caption.IndexOf("OUT") > 0 Then
					Continue For
				End If

				Dim editor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor
				editor = CType(Sheets(0, i).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)

				Dim newItems As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)

				For Each item As GrapeCity.Win.ElTabelleSheet.Editors.ComboItem In editor.Items

					Dim value As Integer
					value = Convert.ToInt32(item.Value)

					' ElectricLock is the only item dropped here; every other entry keeps its
					' original order.
					If value <> IOFunctions.ElectricLock Then
						newItems.Add(item)
					End If

				Next

				editor.Items.Clear()

				editor.Items.AddRange(newItems.ToArray)

				' 设置编辑器
				Sheets(0, i).Editor = editor

			Next

		End Sub

		''' <summary>
		'''   删除需求项
		''' </summary>
		Private Sub RemoveDemandItem()

			For i As Integer = 0 To Sheets.MaxRows - 1

				Dim row As Row
				row = Sheets.Rows(i)

				Dim rowHeader As Header
				rowHeader = Sheets.RowHeaders(i)

				If row.Hidden OrElse rowHeader.Caption.IndexOf("OUT") > 0 Then
					Continue For
				End If

				Dim editor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor
				editor = CType(Sheets(0, i).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)

				Dim newItems As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)

				For Each item As GrapeCity.Win.ElTabelleSheet.Editors.ComboItem In editor.Items

					Dim value As Integer
					value = Convert.ToInt32(item.Value)

					' Only the Demand item is filtered out; rows that did not offer it end up with
					' an unchanged list.
					If value <> IOFunctions.Demand Then
						newItems.Add(item)
					End If

				Next

				editor.Items.Clear()

				editor.Items.AddRange(newItems.ToArray)

				' 设置编辑器
				Sheets(0, i).Editor = editor

			Next

		End Sub

		''' <summary>
		'''   删除联动
		''' </summary>
		Private Sub RemoveLinkageItem()

			For i As Integer = 0 To Sheets.MaxRows - 1

				Dim row As Row
				row = Sheets.Rows(i)

				Dim rowHeader As Header
				rowHeader = Sheets.RowHeaders(i)

				' This is the same filter as the other removers, except that OUT is matched
				' case-insensitively.
				If row.Hidden OrElse rowHeader.Caption.IndexOf("OUT", StringComparison.OrdinalIgnoreCase) > 0 Then
					Continue For
				End If

				Dim editor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor
				editor = CType(Sheets(0, i).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)

				Dim newItems As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)

				For Each item As GrapeCity.Win.ElTabelleSheet.Editors.ComboItem In editor.Items

					Dim value As Integer
					value = Convert.ToInt32(item.Value)

					' The empty Case branch drops PowerOutage, Security, PrivatePowerGeneration
					' and General, and every other item is kept.
					Select Case value
						Case IOFunctions.PowerOutage, IOFunctions.Security, IOFunctions.PrivatePowerGeneration, IOFunctions.General
						Case Else
							newItems.Add(item)
					End Select

				Next

				editor.Items.Clear()

				editor.Items.AddRange(newItems.ToArray)

				' 设置编辑器
				Sheets(0, i).Editor = editor

			Next

		End Sub

		''' <summary>
		'''		删除数字输入项
		''' </summary>
		Private Sub RemoveDioItem()

			' This works on the opposite rows from the other removers. Captions are read from
			' header column 1, and rows whose caption contains IN after its first character are
			' skipped. That leaves output rows such as DIO-1-1_OUT-1 or TP_OUT-2.
			Dim removed As Boolean = False

			For i As Integer = 0 To Sheets.MaxRows - 1

				Dim row As Row
				row = Sheets.Rows(i)

				Dim rowHeader As Header
				rowHeader = Sheets.RowHeaders(1, i)

				If row.Hidden OrElse rowHeader.Caption.IndexOf("IN", StringComparison.OrdinalIgnoreCase) > 0 Then
					Continue For
				End If

				' While removed is False, this test never skips a row. If it were True, only
				' captions containing TP_OUT would still be processed.
				If removed AndAlso rowHeader.Caption.IndexOf("TP_OUT", StringComparison.OrdinalIgnoreCase) < 0 Then
					Continue For
				End If

				Dim editor As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor
				editor = CType(Sheets(0, i).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)

				Dim newItems As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)

				For Each item As GrapeCity.Win.ElTabelleSheet.Editors.ComboItem In editor.Items

					Dim value As Integer
					value = Convert.ToInt32(item.Value)

					' DigitalInput is removed from every output row's column 0 list.
					If value <> IOFunctions.DigitalInput Then
						newItems.Add(item)
					End If

				Next

				editor.Items.Clear()

				editor.Items.AddRange(newItems.ToArray)

				' 设置编辑器
				Sheets(0, i).Editor = editor

			Next

		End Sub

#End Region

#Region " 合并外连设备 "

		''' <summary>
		'''   检查合并外连设备
		''' </summary>
		''' <param name="row">切换行</param>
		''' <returns>True - 有功能被使用，False - 未被使用</returns>
		Public Function CheckCombineExternalDevice(ByVal row As Integer) As Boolean

			' The method returns True as soon as either row from GetCombineExternalDeviceRows has
			' a channel that CheckUsedIoFunction reports as used for fire alarm, electric lock or
			' demand.
			Dim ioFunctionList As New List(Of IOFunctions)

			ioFunctionList.Add(IOFunctions.FireAlarm)
			ioFunctionList.Add(IOFunctions.ElectricLock)
			ioFunctionList.Add(IOFunctions.Demand)

			' 启用合并机外连设备时，检查功能是否被使用
			For Each index As Integer In GetCombineExternalDeviceRows(row)
				For Each function1 As IOFunctions In ioFunctionList
					' Each call repeats CheckUsedIoFunction's full channel search for the same
					' row, so each row is searched up to three times.
					If CheckUsedIoFunction(index, function1) Then
						Return True
					End If
				Next
			Next

			Return False

		End Function

		''' <summary>
		'''   切换合并外连设备
		''' </summary>
		''' <param name="row">行序号</param>
		''' <param name="enabled">是否启用</param>
		Public Sub ChangeCombineExternalDevice(ByVal row As Integer, ByVal enabled As Boolean)

			Try

				' This uses the grid's own BeginOperation and EndOperation, rather than the
				' inherited pair used by ChangeInterfaceHidden, SetHeader and SetValue.
				Me.Sheets.BeginOperation()
				Me.Sheets.Reentrant = False

				For Each index As Integer In GetCombineExternalDeviceRows(row)
					' 禁用时清空信号类型
					If Not enabled Then
						' Disabling first clears column 0 to None and column 1 to the SignalLogic
						' of a newly created Channel, then locks the row. Enabling only unlocks
						' the row and keeps its current values.
						Sheets.SetValue(0, index, IOFunctions.None)
						Sheets.SetValue(1, index, New Channel().SignalLogic)
					End If
					' 切换启用/禁用状态
					Sheets.Rows(index).Enabled = enabled
				Next

			Finally
				Me.Sheets.Reentrant = True
				Me.Sheets.EndOperation()
			End Try

		End Sub

		''' <summary>
		'''   获取合并外连设备中其他行
		''' </summary>
		''' <param name="outputRow">切换行</param>
		''' <returns>合并外连设备中其他行</returns>
		Private Function GetCombineExternalDeviceRows(ByVal outputRow As Integer) As List(Of Integer)

			Dim rows As New List(Of Integer)

			' -8：输出行索引跟输入1行索引的偏移量
			' -8：输入1行索引跟输入2行索引的偏移量
			' -4：输出行索引跟通用信号行索引的偏移量

			Dim offset As Integer = 8
			' With offset = 8, the two rows are outputRow - 16 and outputRow - 12. For example,
			' outputRow 70 gives rows 54 and 58, and the output row itself is not in the list.
			rows.Add(outputRow - offset - 8)
			rows.Add(outputRow - offset - 4)

			Return rows

		End Function

#End Region

#Region " 改变值 "

		''' <summary>
		'''   更改I/O功能对应的可用项
		''' </summary>
		Public Sub ChangeEnableColumns(ByVal row As Integer, ByVal newFunction As IOFunctions)

			Dim channel As Channel

			Try

				' Only BACnet sheets are adjusted, so every other type returns at once. The
				' Finally block still runs on this early return.
				If Settings.SystemType <> SystemTypes.BacNet Then
					Return
				End If

				' The row's Channel is read here because it is needed at the end to reset
				' GeneralSignal.
				channel = CType(Sheets.Rows(row).Tag, Midarel.Entity.Channel)

				Me.Sheets.BeginOperation()
				Me.Sheets.Reentrant = False

				' 通用信号
				If newFunction = Midarel.IOFunctions.General Then

					' When General is chosen, column 1's ContactA and ContactB items are
					' relabelled with messages M016 and M017.
					Dim control As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor = CType(Me.Sheets(1, row).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)
					Dim newList As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)
					Dim backList As New List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)

					' 改变信号类型名称后保存旧的信号类型
					For Each control1 As GrapeCity.Win.ElTabelleSheet.Editors.ComboItem In control.Items

						' 保存变更前的信号类型
						backList.Add(control1.Clone()) ' ※要改变信号类型列表，先备份原始数据

						' 发生变化的信号类型（进行重命名）
						Dim itemType As Integer
						' Each item is cloned into backList before its Content changes, so the
						' backup keeps the original labels. The relabelled items themselves go
						' back into the editor.
						itemType = Convert.ToInt32(control1.Value)

						Select Case itemType
							Case SignalLogics.ContactA
								control1.Content = Me.GetMessage(MessageID.M016) ' NO
							Case SignalLogics.ContactB
								control1.Content = Me.GetMessage(MessageID.M017) ' NC
						End Select

						newList.Add(control1)

					Next

					' 更新选择的信号类型
					control.Items.Clear()
					control.Items.AddRange(newList.ToArray)
					' The editor is written back to the cell after its items are replaced, as the
					' removers do. The cell's Tag then holds the backup list.
					Me.Sheets(1, row).Editor = control

					' 保存旧的信号类型
					Me.Sheets(1, row).Tag = backList

				ElseIf TypeOf Sheets(1, row).Tag Is List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem) Then

					' Switching away from General restores the saved items only if Tag holds the
					' backup list. Tag is then cleared, so the restore happens once.
					Dim control As GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor
					control = CType(Sheets(1, row).Editor, GrapeCity.Win.ElTabelleSheet.Editors.SuperiorComboEditor)
					control.Items.Clear()
					control.Items.AddRange(CType(Sheets(1, row).Tag, List(Of GrapeCity.Win.ElTabelleSheet.Editors.ComboItem)).ToArray)

					Me.Sheets(1, row).Editor = control
					Me.Sheets(1, row).Tag = Nothing

				End If

				' 仅通用信号时启用通用信号列
				Me.Sheets(2, row).Enabled = newFunction = Midarel.IOFunctions.General
				' Column 2 is editable only for General. Otherwise both the channel's
				' GeneralSignal and the cell are set back to ContactB, so the settings object and
				' the grid agree.
				If Not Me.Sheets(2, row).Enabled Then
					channel.GeneralSignal = SignalLogics.ContactB
					Me.Sheets.SetValue(2, row, SignalLogics.ContactB)
				End If
			Finally
				' Reentrant and the grid's operation bracket are restored even if the editor
				' changes throw.
				Me.Sheets.Reentrant = True
				Me.Sheets.EndOperation()
			End Try

		End Sub

#End Region

	End Class

End Namespace
