' Handles the main window's menu, toolbar, history sheet and drag-and-drop actions, and sends the
' actions that open a configuration into the Execute overloads. A new configuration comes from
' SystemSelectDialog. An existing one comes from a file chosen in a dialog, a double-clicked
' history row or a dropped file, is read by SettingManager and passed to Execute. Execute checks
' the settings against the BMS entity, records the file in history, reloads equipment data through
' ChangeModelData and opens a SystemConfigurationWindow. Initialize must run first: it wires the
' frequency and language menu handlers and fills fileExtensions, which DragEnter checks. Shared
' state lives on Parameter, whose EquipmentEntity ChangeModelData replaces; template, address
' search and USB helpers look up a SystemModelDefault by system type, server type and update
' number.
Imports System.IO
Imports GrapeCity.Win.ElTabelleSheet
Imports PSC.Framework.Collections
Imports PSC.Framework.Util
Imports Midarel.Common
Imports Midarel.Entity
Imports Midarel.Manager
Imports Midarel.SFC.Config
Imports Midarel.SFC.Devices
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility

''' <content>
''' EventsとPrivateを定義したソースファイル
''' </content>
Partial Public Class MainWindow
    Inherits BaseWindow

    ''' <summary>
    ''' データ変換ClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolDataConvertToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolDataConvertToolStripMenuItem.Click

        ' Any exception from the dialog or from UpdateHistory is caught here and shown, so it
        ' never escapes the click handler.
        Try
            Using dialog As New DataConvertDialog()
                dialog.Parameter = Parameter
                dialog.ShowDialog(Me)

                ' History is refreshed only when the dialog reports a completed conversion; on
                ' cancel or failure the method returns and Using still disposes the dialog.
                If Not dialog.IsConverted Then
                    Return
                End If

                ' コンバートが正常終了した場合、履歴を更新する
                UpdateHistory()
            End Using

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' 日本語 ClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LanguageToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Try
            ' Each language item is checked only if it is the clicked sender, so after the loop
            ' the clicked item is the only checked one.
            For Each item As ToolStripMenuItem In ToolLanguageToolStripMenuItem.DropDownItems
                item.Checked = item.Equals(sender)
            Next

            ' The item's Tag holds the culture name matched in Initialize; when CheckCultureName
            ' returns True no message is shown, otherwise message 110 is displayed as information.
            If _appConfigManager.CheckCultureName(DirectCast(sender, ToolStripMenuItem).Tag) Then
                Return
            End If

            ShowMessage(110, MessageBoxIcon.Information)
        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' ヘルプバージョンClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub HelpVersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpVersionToolStripMenuItem.Click

        Try

            Using dialog As New SplashWindow
                ' Only outside secret mode is the splash made clickable and given a
                ' PasswordDialog; once secret mode is on, the splash is shown without them.
                If Not Me.IsSecretMode Then
                    dialog.CanRollChange = True

                    ' スプラッシュウィンドウクリック範囲
                    dialog.SetClickableRange()

                    ' 秘密モードArea
                    dialog.RollDialog = New PasswordDialog()

                End If

                ' An OK result turns on secret mode and updates visible items; nothing in this
                ' class sets IsSecretMode back to False.
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    Me.IsSecretMode = True
                    ChangeSecretModeVisible()
                End If

            End Using
        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' 新規作成ボタ ンClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NewToolStripButton_Click(sender As Object, e As EventArgs) Handles NewToolStripButton.Click
        ' The toolbar button reuses the create-button handler, so both run the same selection and
        ' Execute flow.
        CreateButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 開くボタンClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpenToolStripButton_Click(sender As Object, e As EventArgs) Handles OpenToolStripButton.Click
        ' The toolbar button reuses the open-button handler, including its error handling.
        ChangeButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' アップロードボタンClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UploadToolStripButton_Click(sender As Object, e As EventArgs) Handles UploadToolStripButton.Click

        Try
            ' The upload window gets the shared Parameter and the current secret-mode flag, and is
            ' disposed after its modal session ends.
            Using uploadWindow As New UploadWindow()
                uploadWindow.Parameter = Parameter
                uploadWindow.IsSecretMode = IsSecretMode
                uploadWindow.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ' Failures here are written to Trace output and shown to the user.
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' 終了ボタン ClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ExitToolStripButton_Click(sender As Object, e As EventArgs) Handles ExitToolStripButton.Click, FileExitToolStripMenuItem.Click
        ' One handler serves both the toolbar exit button and the File exit menu item.
        Me.Close()
    End Sub

    ''' <summary>
    ''' 任意計算ボタン ClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CreateButton_Click(sender As Object, e As EventArgs) Handles CreateButton.Click

        Try
            ' These starting values are used only if the dialog returns OK, and then they are
            ' overwritten by its selections; otherwise the method returns before using them.
            Dim systemType As SystemTypes = CType(-1, SystemTypes)
            Dim serverType As ServerTypes = 0
            Dim systemModelNo As Integer = 0
            Using dialog As New SystemSelectDialog
                dialog.Parameter = Parameter

                If dialog.ShowDialog(Me) <> DialogResult.OK Then
                    Return
                End If

                ' The selections are copied out before the Using block ends and disposes the
                ' dialog.
                systemType = dialog.SystemType
                serverType = dialog.ServerType
                systemModelNo = dialog.SystemModelNo

            End Using

            ' A new configuration takes frequency and customer from the current project, so it
            ' follows the project-wide frequency set through ChangeFrequency.
            Dim settings As New Settings(systemType)
            settings.ServerType = serverType
            settings.SystemModelNo = systemModelNo
            settings.Frequency = Parameter.ProjectEntity.Frequency
            settings.Customer = Parameter.ProjectEntity.Customer

            Dim systemModelDefaultManager As New SystemModelDefaultManager
            ' Country type comes from the model default of the chosen model number; Execute later
            ' rejects the settings if it differs from the BMS entity's country type.
            Dim modelDefault As SystemModelDefault = systemModelDefaultManager.GetSystemModelDefault(settings.SystemType, systemModelNo, True)
            settings.CountryType = modelDefault.CountryType

            ' Defaults are filled in before Execute; with no file path, Execute adds no history
            ' entry.
            SettingUtility.InitializeSystemSetting(settings)

            Execute(settings)

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' 開くボタン ClickEvent
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ChangeButton_Click(sender As Object, e As EventArgs) Handles ChangeButton.Click

        Try

            Using dialog As New OpenFileDialog()
                ' The file type filter comes from message 6.
                dialog.Filter = MessageManager.GetMessage(6)

                If dialog.ShowDialog(Me) <> DialogResult.OK Then
                    Return
                End If

                Dim manager As New SettingManager
                ' Read returns Nothing on failure; this is turned into an ApplicationException so
                ' the first Catch shows it with ShowApplicationException. Other exceptions go to
                ' the general Catch, which must stay after the ApplicationException Catch or it
                ' would take those too.
                Dim settings As Settings = manager.Read(dialog.FileName)
                If settings Is Nothing Then
                    Throw New ApplicationException(MessageManager.GetMessage(2)) ' "読込に失敗しました。"
                End If

                Execute(settings, dialog.FileName)
            End Using

        Catch ex As ApplicationException
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' History Double Click Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HistorySheet_CellDoubleClick(sender As Object, e As ClickEventArgs) Handles HistorySheet.CellDoubleClick

        Try
            ' e.Row is the clicked row index; rows whose Tag is not a HistoryEntity are ignored
            ' without a message.
            Dim row As Row = HistorySheet.Rows(e.Row)
            If TypeOf row.Tag Is HistoryEntity Then
                Dim history As HistoryEntity = DirectCast(row.Tag, HistoryEntity)

                ' Existence is checked first, so a moved or deleted history file gives message 101
                ' instead of a read failure.
                If Not File.Exists(history.FilePath) Then
                    Throw New ApplicationException(MessageManager.GetMessage(101)) ' "ファイルは存在しません。"
                End If

                Dim manager As New SettingManager
                Dim settings As Settings = manager.Read(history.FilePath)
                If settings Is Nothing Then
                    Throw New ApplicationException(MessageManager.GetMessage(2)) ' "読込に失敗しました。"
                End If
                ' Passing the path makes Execute record it in history again through
                ' AddFileHistory.
                Execute(settings, history.FilePath)

            End If
        Catch ex As ApplicationException
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' History KeyDown Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Deleteキーの場合、削除メニューをチェックする</remarks>
    Private Sub HistorySheet_KeyDown(sender As Object, e As KeyEventArgs) Handles HistorySheet.KeyDown

        Try
            ' VISTAでDeleteクリックで変なダイアログ表示されないように
            If e.KeyCode = Keys.Delete Then
                ' Delete is routed to the delete-selected menu item only when the history holds
                ' entries; with empty history the key does nothing here.
                If Parameter.ProjectEntity.HistoryCollection.Count > 0 Then
                    ToolHistoryDeleteSelectToolStripMenuItem.PerformClick()
                End If
            End If
        Catch ex As Exception
            ShowException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' ファイルドラックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SettingFile_DragEnter(sender As Object, e As DragEventArgs)
        Try
            ' Each early Return leaves Effect unset, so Copy is offered only when every check
            ' below passes.
            If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Return
            End If

            Dim dropFileNames As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            ' Only single-file drops are accepted, so the loop runs at most once; one existing
            ' file whose extension is in fileExtensions is accepted.
            If dropFileNames.Length > 1 Then
                Return
            End If

            For i As Integer = 0 To dropFileNames.Length - 1
                If Not File.Exists(dropFileNames(i)) Then
                    Return
                End If

                ' Path.GetExtension returns the extension with its leading dot, the same form
                ' Initialize stores with ".{0}".
                If Not fileExtensions.Contains(Path.GetExtension(dropFileNames(i))) Then
                    Return
                End If

            Next
            e.Effect = DragDropEffects.Copy

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 設定ファイルドラッグドループ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SettingFile_DragDrop(sender As Object, e As DragEventArgs)
        Try
            ' DragDrop follows a DragEnter that offered Copy, so the array holds one existing file
            ' with a known extension, and only element 0 is read.
            Dim fileName As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

            ' データファイルの場合
            Dim manager As New SettingManager
            Dim settings As Settings = manager.Read(fileName(0))

            If settings Is Nothing Then
                Throw New ApplicationException(MessageManager.GetMessage(2)) ' "読込に失敗しました。"
            End If

            Execute(settings, fileName(0))

        Catch ex As ApplicationException
            ShowApplicationException(ex)

        Catch ex As Exception
            ShowException(ex)

        End Try
    End Sub

#Region " メソッド "

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Initialize()
        ' Base initialization runs first, then the history sheet shares this window's SheetSetting
        ' and MessageManager.
        MyBase.Initialize()

        ' Sheetの設定
        Me.HistorySheet.SheetSetting = Me.SheetSetting
        Me.HistorySheet.MessageManager = Me.MessageManager

        ' The initializer path is the "Initializer" app setting joined to the application path; if
        ' that file is missing, the initialization menu item is disabled.
        Dim initializerPath As String = Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Initializer"))

        If Not File.Exists(initializerPath) Then
            ToolInitializationToolStripMenuItem.Enabled = False
        End If

        ' 機種変更することへのイベントの登録
        Dim itemCollectionArray As ToolStripItemCollection() = New ToolStripItemCollection(1) {}
        ' Both frequency submenus share ModelToolStripMenuItem_Click. The typed For Each casts
        ' every drop-down item, so each must be a ToolStripMenuItem.
        itemCollectionArray(0) = ToolFrequency50HzToolStripMenuItem.DropDownItems
        itemCollectionArray(1) = ToolFrequency60HzToolStripMenuItem.DropDownItems
        For Each collection As ToolStripItemCollection In itemCollectionArray
            For Each item As ToolStripMenuItem In collection
                AddHandler item.Click, AddressOf ModelToolStripMenuItem_Click
            Next
        Next

        ' チェックの設定
        SetModelMenuItemCheck()

        ' 言語の設定
        _appConfigManager = New AppConfigManager(Me.CultureEntity.Name)
        For Each item As ToolStripMenuItem In ToolLanguageToolStripMenuItem.DropDownItems
            ' Each language item's Tag must be non-null and hold a culture name; the one equal to
            ' the current culture starts checked.
            If item.Tag.Equals(Me.CultureEntity.Name) Then
                item.Checked = True
            End If
            AddHandler item.Click, AddressOf LanguageToolStripMenuItem_Click
        Next

        ' One extension is added per BMS entity; for example, a FileExtension of "abc" becomes
        ' ".abc", which DragEnter then accepts.
        Dim manager As New BmsManager
        Dim bms As BmsCollection = manager.Read
        For Each settings As BmsEntity In bms.Items
            fileExtensions.Add(String.Format(".{0}", settings.FileExtension))
        Next
        ' AllowDrop and the two handlers below let a settings file be dropped onto the window.
        Me.AllowDrop = True

        AddHandler Me.DragEnter, AddressOf SettingFile_DragEnter
        AddHandler Me.DragDrop, AddressOf SettingFile_DragDrop

        ' RemoveHiddenMenuItems runs last, after handlers and check states on the frequency
        ' submenus have been set.
        RemoveHiddenMenuItems(ToolToolStripMenuItem)
        RemoveHiddenMenuItems(ToolTemplateToolStripMenuItem)
        RemoveHiddenMenuItems(ToolImportToolStripMenuItem)
        RemoveHiddenMenuItems(ToolFrequency50HzToolStripMenuItem)
        RemoveHiddenMenuItems(ToolFrequency60HzToolStripMenuItem)

    End Sub

    ''' <summary>
    ''' システムを実行する。
    ''' </summary>
    ''' <param name="settings">設定値</param>
    ''' <remarks></remarks>
    Private Sub Execute(settings As Settings)
        ' An empty path means Execute records no history and the configuration window gets an
        ' empty FilePath.
        Execute(settings, String.Empty)
    End Sub

    ''' <summary>
    ''' システムを実行する。
    ''' </summary>
    ''' <param name="settings">設定値</param>
    ''' <param name="filePath">ファイルパス</param>
    ''' <remarks></remarks>
    Private Sub Execute(settings As Settings, filePath As String)
        Dim manager As New BmsManager
        ' The BMS entity is looked up by system type and server type; a Nothing result is rejected
        ' in the three-argument overload.
        Dim bms As BmsEntity = manager.GetBmsEntity(settings.SystemType, settings.ServerType)
        Execute(settings, filePath, bms)
    End Sub

    ''' <summary>
    ''' システムを実行する。
    ''' </summary>
    ''' <param name="settings">設定値</param>
    ''' <param name="filePath">ファイルパス</param>
    ''' <param name="bms">BMS設定</param>
    ''' <remarks></remarks>
    Private Sub Execute(settings As Settings,
                        filePath As String,
                        bms As BmsEntity)

        ' A missing BMS entity or a country type mismatch raises message 111 before history or
        ' equipment data change, so rejected settings leave that state untouched.
        If bms Is Nothing OrElse bms.CountryType <> settings.CountryType Then
            Throw New ApplicationException(MessageManager.GetMessage(111))
        End If

        If Not String.IsNullOrEmpty(filePath) Then
            ' Only settings read from a file are recorded in history.
            Parameter.ProjectEntity.HistoryCollection.AddFileHistory(filePath, settings)
        End If

        ' Equipment data is reloaded for the settings' frequency and customer, replacing the
        ' Parameter.EquipmentEntity that the new window will share.
        ChangeModelData(settings.Frequency, settings.Customer)

        ' A model number of 0 is replaced by the BMS option "DefaultModelNo"; Convert.ToInt32
        ' throws if that value is not numeric.
        If settings.SystemModelNo = 0 Then
            ' ModelNo=0の場合、デフォルトを設定
            settings.SystemModelNo = Convert.ToInt32(bms.Options.GetKeyValueEntity("DefaultModelNo").Value)
        End If

        Dim systemModelDefaultManager As New SystemModelDefaultManager
        ' The model default is looked up after the model number is final, so it reflects any
        ' default substituted above.
        Dim modelDefault As SystemModelDefault = systemModelDefaultManager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)

        ' Getting sheet setting.
        Dim sheetSettingManager As New SheetSettingManager
        Dim sheetSetting As SheetSetting = sheetSettingManager.GetSheetSetting(settings.SystemType, settings.ServerType)

        ' The previous cursor is restored in Finally even if Startup or Show throws.
        Dim currentCursor As Cursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor

            ' The window is shown modeless with this window as owner and is not disposed here;
            ' Startup runs after all properties are set and before Show.
            Dim systemConfigurationWindow As New SystemConfigurationWindow
            With systemConfigurationWindow
                .SystemDefault = modelDefault
                .FilePath = filePath
                .Settings = settings
                .Parameter = Parameter
                .SheetSetting = sheetSetting
                .IsSecretMode = Me.IsSecretMode
                .Startup()
                .Show(Me)
            End With

        Finally
            Cursor.Current = currentCursor
        End Try

    End Sub

    ''' <summary>
    ''' 履歴の最新化を行う。
    ''' </summary>
    ''' <remarks>Form読み込み時に実行される</remarks>
    Private Sub UpdateHistory()

        ' 履歴データの最新化
        Dim historySheets As New HistorySheets(HistorySheet, Parameter)
        ' The sheet is filled from Parameter first, because the menu below is built from the
        ' sheet's rows.
        historySheets.SetValue()

        ' MENU BUTTON 作成
        FileRecentUseToolStripMenuItem.DropDownItems.Clear()
        ' The loop stops once the menu holds RecentUseLimit entries; with a limit of 4 and 6 rows,
        ' only rows 0 to 3 get menu items.
        For i As Integer = 0 To HistorySheet.MaxRows - 1
            If FileRecentUseToolStripMenuItem.DropDownItems.Count >= RecentUseLimit Then
                Exit For
            End If

            ' Unlike the double-click handler, this cast does not test the Tag type, so every row
            ' up to MaxRows must carry a HistoryEntity.
            Dim historyEntity As HistoryEntity = DirectCast(HistorySheet.Rows(i).Tag, HistoryEntity)

            Dim toolStripMenuItem As New ToolStripMenuItem()
            ' The row number follows "&" as a mnemonic: row 0 gives "&1 name" with 1 as the access
            ' key, and row 9 gives "&10 name" with access key 1.
            toolStripMenuItem.Text = String.Format("&{0} {1}", i + 1, historyEntity.FileName)
            toolStripMenuItem.Tag = historyEntity

            AddHandler toolStripMenuItem.Click, AddressOf HistoryToolStripMenuItem_Click
            FileRecentUseToolStripMenuItem.DropDownItems.Add(toolStripMenuItem)
        Next

        ' The recent-use menu is disabled when no entries were added.
        FileRecentUseToolStripMenuItem.Enabled = FileRecentUseToolStripMenuItem.DropDownItems.Count <> 0
    End Sub

    ''' <summary>
    ''' テンプレートファイルの出力
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <remarks></remarks>
    Private Sub OutputTemplateFiles(systemType As SystemTypes)
        ' The shorter overloads default server type and update number to 0.
        OutputTemplateFiles(systemType, 0)
    End Sub

    ''' <summary>
    ''' テンプレートファイルの出力
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="serverType">ブリッジ種別</param>
    ''' <remarks></remarks>
    Private Sub OutputTemplateFiles(systemType As SystemTypes, serverType As ServerTypes)
        OutputTemplateFiles(systemType, serverType, 0)
    End Sub

    ''' <summary>
    ''' テンプレートファイルの出力
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="serverType">ブリッジ種別</param>
    ''' <param name="updateNo">更新番号</param>
    ''' <remarks></remarks>
    Private Sub OutputTemplateFiles(systemType As SystemTypes, serverType As ServerTypes, updateNo As Integer)

        Using dialog As New SaveFileDialog
            ' The filter and default extension are built from OutputExtension; "*.{0}" with an
            ' extension "ext" gives "*.ext".
            dialog.Filter = MessageManager.GetMessage(12, String.Format("*.{0}", OutputExtension)) ' "テンプレートファイル(*.{0})|*.{0}"
            dialog.DefaultExt = OutputExtension

            If dialog.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            Dim systemModelDefaultManager As New SystemModelDefaultManager
            ' The template file of the model default found by system type, server type and update
            ' number is copied to the chosen path, overwriting any existing file.
            Dim systemModelDefault As SystemModelDefault = systemModelDefaultManager.GetDefaultWithUpdateNo(systemType, serverType, updateNo, True)
            File.Copy(systemModelDefault.GetAddressFullPath(), dialog.FileName, True)
        End Using

        ' The completion message is reached only after a successful copy; cancel returns earlier,
        ' and exceptions go to the caller because there is no Try here.
        MessageManager.Show(3, MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' テンプレートファイルを取り込む
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="systemName">システム名</param>
    ''' <remarks></remarks>
    Private Sub ImportTemplateFiles(systemType As SystemTypes, systemName As String)
        ImportTemplateFiles(systemType, systemName, 0)
    End Sub

    ''' <summary>
    ''' テンプレートファイルを取り込む
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="systemName">システム名</param>
    ''' <param name="serverType">ブリッジ種別</param>
    ''' <remarks></remarks>
    Private Sub ImportTemplateFiles(systemType As SystemTypes, systemName As String, serverType As ServerTypes)
        ImportTemplateFiles(systemType, systemName, serverType, 0)
    End Sub

    ''' <summary>
    ''' テンプレートファイルを取り込む
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="systemName">システム名</param>
    ''' <param name="serverType">ブリッジ種別</param>
    ''' <param name="updateNo">更新番号</param>
    ''' <remarks></remarks>
    Private Sub ImportTemplateFiles(systemType As SystemTypes, systemName As String, serverType As ServerTypes, updateNo As Integer)
        ' Every "&" is removed from systemName before it appears in the progress titles, so "&Foo"
        ' shows as "Foo".
        systemName = systemName.Replace("&", String.Empty)
        Dim fileName As String = String.Empty
        Using dialog As New OpenFileDialog
            dialog.Filter = MessageManager.GetMessage(13, String.Format("*.{0}", OutputExtension)) ' "テンプレートファイル(*.{0})|*.{0}"
            dialog.DefaultExt = OutputExtension
            If dialog.ShowDialog(Me) <> DialogResult.OK Then
                Return
            End If

            fileName = dialog.FileName
        End Using

        Dim systemModelDefaultManager As New SystemModelDefaultManager
        Dim systemModelDefault As SystemModelDefault = systemModelDefaultManager.GetDefaultWithUpdateNo(systemType, serverType, updateNo, True)

        ' Equipment data is refreshed for the project's frequency and customer before the Excel
        ' manager receives Parameter.
        ChangeModelData()

        ' 基板設定のデータを読み込む
        Dim settings As Settings = Nothing

        Using progressDialog As New ProcessProgressDialog()
            Dim excelManagerFactory As New ExcelManagerFactory()
            ' The factory picks the Excel manager for this model default, and it gets this window
            ' as SynchronizingObject before the progress handlers are attached.
            Dim excelManager As AbstractExcelManager = excelManagerFactory.GetExcelManager(MessageManager, systemModelDefault, Parameter)
            excelManager.SynchronizingObject = Me

            AddHandler excelManager.ProcessStateChanged, AddressOf progressDialog.ProcessStateChanged
            AddHandler excelManager.ProgressChanged, AddressOf progressDialog.ProgressChanged

            ' プロセスパラメーターの設定
            progressDialog.Text = MessageManager.GetMessage(104, systemName) ' "{0} テンプレート取込"
            progressDialog.MaxPercentage = excelManager.GetMaxProcess
            progressDialog.Message = MessageManager.GetMessage(105, systemName) ' "{0}テンプレートを取り込みます。"
            ' The import starts before the progress dialog is shown modally; the dialog follows
            ' the manager's state and progress events, and settings are read only after it closes.
            excelManager.BeginImportTemplate(fileName)

            progressDialog.ShowDialog(Me)

            settings = excelManager.GetSettings

        End Using

        ' If the import yields no settings, the method ends without a message.
        If settings Is Nothing Then
            Return
        End If

        ' Imported settings take the project's frequency and customer and the model number of the
        ' chosen default.
        settings.Frequency = Parameter.ProjectEntity.Frequency
        settings.Customer = Parameter.ProjectEntity.Customer
        settings.SystemModelNo = systemModelDefault.ModelNo

        ' The default's own BMS setting is passed in, so Execute skips its lookup by system and
        ' server type.
        Execute(settings, String.Empty, systemModelDefault.GetBmsSetting)

    End Sub

    ''' <summary>
    ''' アドレス検索
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="serverType">ブリッジ種別</param>
    ''' <remarks></remarks>
    Private Sub ExecuteAddressSearch(systemType As SystemTypes, serverType As ServerTypes)
        ExecuteAddressSearch(systemType, serverType, 0)
    End Sub

    ''' <summary>
    ''' アドレス検索
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="serverType">ブリッジ種別</param>
    ''' <param name="updateNo">更新番号</param>
    ''' <remarks></remarks>
    Private Sub ExecuteAddressSearch(systemType As SystemTypes, serverType As ServerTypes, updateNo As Integer)
        Dim systemModelDefaultManager As New SystemModelDefaultManager
        Dim systemModelDefault As SystemModelDefault = systemModelDefaultManager.GetDefaultWithUpdateNo(systemType, serverType, updateNo, True)

        ' The model default only chooses between the multi-address and the single-address dialog;
        ' both dialogs receive just Parameter.
        If systemModelDefault.IsMultiAddressSearch Then

            Using addressSearchDialog As New AddressSearchMultiDialog
                addressSearchDialog.Parameter = Parameter
                addressSearchDialog.ShowDialog(Me)
            End Using

        Else

            Using addressSearchDialog As New AddressSearchDialog
                addressSearchDialog.Parameter = Parameter
                addressSearchDialog.ShowDialog(Me)
            End Using

        End If

    End Sub

    ''' <summary>
    ''' USBにファイルダウンロード可能なファイルを出力する。
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="serverType">ブリッジ種別</param>
    ''' <remarks></remarks>
    Private Sub OutputDownloadFilesToUsb(systemType As SystemTypes, serverType As ServerTypes)
        ' The model number is derived from system type and server type, then passed to the
        ' overload that writes the files.
        Dim systemModelNo As Integer = SettingUtility.GetSystemModelNo(systemType, serverType, True)
        OutputDownloadFilesToUsb(systemType, serverType, systemModelNo)

    End Sub

    ''' <summary>
    ''' USBにファイルをダウンロードする。
    ''' </summary>
    ''' <param name="systemType">システムタイプ</param>
    ''' <param name="serverType">サーバータイプ</param>
    ''' <param name="systemModelNo">モデルNo</param>
    ''' <remarks></remarks>
    Private Sub OutputDownloadFilesToUsb(systemType As SystemTypes, serverType As ServerTypes, systemModelNo As Integer)

        Using driveSelectDialog As New DriveSelectDialog
            driveSelectDialog.DialogTitle = ToolUsbDownloadStripMenuItem.Text.Replace("&", "")
            ' Cancel or an empty drive path returns before the cursor changes.
            If driveSelectDialog.ShowDialog(Me) <> DialogResult.OK OrElse
                String.IsNullOrEmpty(driveSelectDialog.SelectDrivePath) Then
                Return
            End If

            Dim currentCursor As Cursor = Cursor.Current
            Try

                Cursor.Current = Cursors.WaitCursor

                ' Only type, server and model number are set on a fresh Settings; the manager also
                ' gets the EquipmentEntity from the last ChangeModelData.
                Dim settings As New Settings
                settings.SystemType = systemType
                settings.ServerType = serverType
                settings.SystemModelNo = systemModelNo

                Dim manager As New SFC.Manager.BnifUsbDataManager(settings, Parameter.EquipmentEntity)
                manager.OutputDownloadFiles(driveSelectDialog.SelectDrivePath)

                ' The completion message appears only after OutputDownloadFiles returns; on an
                ' exception the cursor is restored and the exception propagates.
                MessageManager.Show(3)

            Finally
                Cursor.Current = currentCursor
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' モデルデータを変更する。。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeModelData()
        ' The parameterless overload uses the project's current frequency and customer.
        ChangeModelData(Parameter.ProjectEntity.Frequency, Parameter.ProjectEntity.Customer)
    End Sub

    ''' <summary>
    ''' モデルデータを変更する。
    ''' </summary>
    ''' <param name="frequency">周波数</param>
    ''' <param name="customer">顧客名</param>
    ''' <remarks></remarks>
    Private Sub ChangeModelData(frequency As Integer, customer As String)
        ' A Nothing or empty customer is replaced by the default customer for the frequency.
        If String.IsNullOrEmpty(customer) Then
            customer = GetDefaultCustomer(frequency)
        End If

        Dim equipmentManager As New EquipmentManager
        ' The whole EquipmentEntity is replaced, so references to the previous one no longer match
        ' Parameter.
        Parameter.EquipmentEntity = equipmentManager.Read(frequency, customer)

        ' ソート
        Parameter.EquipmentEntity.Outdoor.Sort()
        For Each outdoor As OutdoorModel In Parameter.EquipmentEntity.Outdoor
            outdoor.Capacity.Sort()
        Next
        Parameter.EquipmentEntity.Indoor.Sort()
        For Each indoor As IndoorModel In Parameter.EquipmentEntity.Indoor
            indoor.Capacity.Sort()
        Next
    End Sub

    ''' <summary>
    ''' モデルMenuのチェック設定を行う
    ''' </summary>
    ''' <param name="selectMenuItem">選択された項目</param>
    ''' <remarks></remarks>
    Private Sub ChangeModelMenuItemChecked(selectMenuItem As ToolStripMenuItem)
        ' Every item in both frequency submenus is unchecked before the selected one is checked,
        ' so at most one model is checked across both submenus.
        Dim itemCollectionArray As ToolStripItemCollection() = New ToolStripItemCollection(1) {}
        itemCollectionArray(0) = ToolFrequency50HzToolStripMenuItem.DropDownItems
        itemCollectionArray(1) = ToolFrequency60HzToolStripMenuItem.DropDownItems
        For Each collection As ToolStripItemCollection In itemCollectionArray
            For Each item As ToolStripMenuItem In collection
                item.Checked = False
            Next
        Next

        selectMenuItem.Checked = True

    End Sub

    ''' <summary>
    ''' 周波数を変更する。
    ''' </summary>
    ''' <param name="item">メニュー</param>
    ''' <remarks></remarks>
    Private Sub ChangeFrequency(item As ToolStripMenuItem)
        ' Frequency follows the submenu that holds the item, 50 or 60; an item in neither submenu
        ' leaves Frequency unchanged.
        If ToolFrequency50HzToolStripMenuItem.DropDownItems.Contains(item) Then
            Parameter.ProjectEntity.Frequency = 50
        ElseIf ToolFrequency60HzToolStripMenuItem.DropDownItems.Contains(item) Then
            Parameter.ProjectEntity.Frequency = 60
        End If
    End Sub

#End Region

End Class
