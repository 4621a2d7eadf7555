' A dialog edits up to five levels, each a use flag and a name, and picks the subtotal level.
' Initialize clones the settings' LevelSetting and ties each chkZoneN check box and txtZoneN text
' box to the cloned level through its Tag, so edits change only the copy. After each edit, the
' subtotal combo is rebuilt from the copy's enabled levels. OK runs Check, then Execute, which
' asks for confirmation, updates the zones and copies the control values into the live Settings.
' _isEdited controls whether closing the form asks for confirmation.
Imports Microsoft.VisualBasic
Imports System
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Utility

Public Class LevelSettingDialog
    Inherits BaseWindow

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

#Region "フィールド"
    Private _systemDefault As SystemModelDefault
    Private _settings As Settings
    ''' <summary>
    ''' Working copy of the level settings that the controls edit and that feeds the subtotal combo;
    ''' the live Settings change only in Execute.
    ''' </summary>
    Private _editSetting As LevelSetting
    ''' <summary>
    ''' Set by any edit and cleared at the end of Initialize and of a successful Execute;
    ''' FormClosing reads it.
    ''' </summary>
    Private _isEdited As Boolean = False
    ''' <summary>
    ''' Text box value captured on Enter, so Leave can skip the byte check when nothing changed.
    ''' </summary>
    Private _oldInputValue As String = String.Empty

#End Region

#Region "プロパティ"
    Public Property SystemDefault() As SystemModelDefault
        Get
            Return Me._systemDefault
        End Get
        Set(ByVal value As SystemModelDefault)
            Me._systemDefault = value
        End Set
    End Property

    Public Property Settings() As Settings
        Get
            Return Me._settings
        End Get
        Set(ByVal value As Settings)
            Me._settings = value
        End Set
    End Property

#End Region

#Region "イベント"
    ''' <summary>
    ''' [イベントハンドラ]フォームがクローズしようとしている時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LevelSettingDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing after a successful OK does not prompt, because Execute clears the flag before it
        ' sets DialogResult.
        If Me._isEdited = False Then
            Exit Sub
        End If

        Dim res As DialogResult = Me.MessageManager.Show(304, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
        If res = Windows.Forms.DialogResult.Cancel Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' 「名称使用するのチェック時イベントハンドラ」
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkZone_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim chk As CheckBox = DirectCast(sender, CheckBox)

        ' The level number is the last character of the control name, e.g. "chkZone2" gives 2, so
        ' only single-digit suffixes work.
        Dim num As Integer = Integer.Parse(chk.Name.Substring(chk.Name.Length - 1))

        Dim ctlTextBox As Control = Me.Controls(String.Format("txtZone{0}Name", num))
        Dim txtZone As System.Windows.Forms.TextBox = DirectCast(ctlTextBox, System.Windows.Forms.TextBox)
        txtZone.Enabled = chk.Checked

        ' Unchecking cascades: clearing level 2 clears level 3, whose own handler clears level 4,
        ' and so on, so enabled levels stay contiguous from level 1. Checking a box does not
        ' cascade, and the last box finds no next control.
        If chk.Checked = False Then
            Dim ctlChk As Control = Me.Controls(String.Format("chkZone{0}", num + 1))
            If ctlChk IsNot Nothing Then
                Dim chkNextZone As CheckBox = DirectCast(ctlChk, CheckBox)
                chkNextZone.Checked = chk.Checked
            End If
        End If

        ' While Initialize sets Checked, the Tag is not assigned yet, so the handler stops here
        ' and neither marks the dialog edited nor rebuilds the list.
        If Not TypeOf chk.Tag Is LevelEntity Then
            Exit Sub
        End If

        Dim entity As LevelEntity = DirectCast(chk.Tag, LevelEntity)
        entity.Use = chk.Checked
        Me._isEdited = True

        ' Rebinding the combo resets its selection. The old index is restored if it still fits,
        ' otherwise the last item is chosen. For example, index 2 with level 3 unchecked leaves
        ' two items, so index 1 is selected.
        Dim orgSelIndex As Integer = Me.cmbSubTotalLevel.SelectedIndex
        Me.UpdateLevelList()
        If Me.cmbSubTotalLevel.Items.Count > orgSelIndex Then
            Me.cmbSubTotalLevel.SelectedIndex = orgSelIndex
        ElseIf Me.cmbSubTotalLevel.Items.Count > 0 Then
            Me.cmbSubTotalLevel.SelectedIndex = Me.cmbSubTotalLevel.Items.Count - 1
        End If
    End Sub

    Private Sub txtZoneName_Enter(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim txt As TextBox = DirectCast(sender, TextBox)
            Me._oldInputValue = txt.Text

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub txtZoneName_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim txt As TextBox = DirectCast(sender, TextBox)
            ' Initialize assigns Text before Tag, so loading the initial names returns here
            ' without marking an edit.
            If Not TypeOf txt.Tag Is LevelEntity Then
                Exit Sub
            End If
            Dim entity As LevelEntity = DirectCast(txt.Tag, LevelEntity)

            entity.Name = txt.Text
            Me._isEdited = True

            Dim orgSelIndex As Integer = Me.cmbSubTotalLevel.SelectedIndex
            Me.UpdateLevelList()
            If Me.cmbSubTotalLevel.Items.Count > orgSelIndex Then
                Me.cmbSubTotalLevel.SelectedIndex = orgSelIndex
            ElseIf Me.cmbSubTotalLevel.Items.Count > 0 Then
                Me.cmbSubTotalLevel.SelectedIndex = Me.cmbSubTotalLevel.Items.Count - 1
            End If

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Sub txtZoneName_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim txt As TextBox = DirectCast(sender, TextBox)
            If Me._oldInputValue.Equals(txt.Text, StringComparison.Ordinal) = True Then
                Exit Sub
            End If
            ' MaxLength is treated here as a UTF-8 byte limit, but the TextBox counts characters,
            ' so multibyte text can pass it. The loop keeps the longest prefix that fits. For
            ' example, with a limit of 6 and three 3-byte characters (9 bytes), the prefix of
            ' length 2 is 6 bytes and is kept. If even one character is too long, nothing is
            ' trimmed. Trimming fires TextChanged, which updates the entity.
            Dim byteCount As Integer = System.Text.Encoding.UTF8.GetByteCount(txt.Text)
            If txt.MaxLength < byteCount Then
                Me.ShowMessage(223, MessageBoxIcon.Exclamation)

                For i As Integer = txt.Text.Length - 1 To 1 Step -1
                    Dim byteCountTmp As Integer = System.Text.Encoding.UTF8.GetByteCount(txt.Text.Substring(0, i))
                    If txt.MaxLength >= byteCountTmp Then
                        txt.Text = txt.Text.Substring(0, i)
                        Exit For
                    End If
                Next i
            End If

        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub

    Private Overloads Sub cmbSubTotalLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSubTotalLevel.SelectedIndexChanged
        ' Selections set by code during Initialize also land here; Initialize clears the flag at
        ' its end to undo that.
        Me._isEdited = True
    End Sub

    ''' <summary>
    ''' Check throws ApplicationException on the first invalid level and focuses its text box;
    ''' Execute is then skipped and the dialog stays open.
    ''' </summary>
    Private Overloads Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Me.Check()
            Me.Execute()

        Catch ex As ApplicationException
            Me.ShowApplicationException(ex)
        Catch ex As Exception
            Me.ShowException(ex)
        End Try
    End Sub
#End Region

#Region "オーバーライド"
    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        Me._editSetting = Me.Settings.LevelSetting.Clone
        ' A chkZoneN and txtZoneN control must exist for every level in the array, or the
        ' DirectCast or handler wiring fails.
        For i As Integer = 0 To Me._editSetting.Levels.Length - 1
            Dim chk As CheckBox = DirectCast(Me.Controls(String.Format("chkZone{0}", i + 1)), CheckBox)
            ' The handler is attached before Checked is assigned, so a value change fires it with
            ' no Tag yet, and it exits early.
            AddHandler chk.CheckedChanged, New EventHandler(AddressOf Me.chkZone_CheckedChanged)
            chk.Checked = Me._editSetting.Levels(i).Use
            chk.Tag = Me._editSetting.Levels(i)

            Dim txtZone As TextBox = DirectCast(Me.Controls(String.Format("txtZone{0}Name", i + 1)), TextBox)
            AddHandler txtZone.Enter, New EventHandler(AddressOf Me.txtZoneName_Enter)
            AddHandler txtZone.TextChanged, New EventHandler(AddressOf Me.txtZoneName_TextChanged)
            AddHandler txtZone.Leave, New EventHandler(AddressOf Me.txtZoneName_Leave)
            txtZone.Text = Me._editSetting.Levels(i).Name
            txtZone.Tag = Me._editSetting.Levels(i)
        Next i

        Me.UpdateLevelList()
        ' SubTotalLevel is 1-based and the combo index is 0-based, so level 2 selects index 1. A
        ' stored level greater than the item count leaves the binding's default selection.
        If Me.Settings.LevelSetting.SubTotalLevel <= Me.cmbSubTotalLevel.Items.Count Then
            Me.cmbSubTotalLevel.SelectedIndex = Me.Settings.LevelSetting.SubTotalLevel - 1
        End If
        ' The subtotal choice is shown only for system type B.
        If Me.Settings.SystemType <> SystemTypes.B Then
            Me.grpSubTotalLevel.Visible = False
        End If

        ' 入力文字数を制限
        Me.ChangeInputLimit(Me.txtZone1Name)
        ' Only the first three name boxes get a looked-up limit.
        Me.ChangeInputLimit(Me.txtZone2Name)
        Me.ChangeInputLimit(Me.txtZone3Name)

        ' Clears the flag that the programmatic checks, names and combo selection above may have
        ' set.
        Me._isEdited = False
    End Sub

#End Region

#Region "内部処理"
    Private Sub Check()
        ' Only the first three levels are validated, and only the checked ones. The order is
        ' empty, whitespace only, excluded characters, then, for type B, names containing
        ' characters wider than one byte in Encoding.Default are limited to 6 characters. Messages
        ' receive the 1-based level number.
        For i As Integer = 0 To 2
            Dim c As Control = Me.Controls(String.Format("chkZone{0}", i + 1))
            Dim chk As CheckBox = DirectCast(c, CheckBox)
            If chk.Checked = False Then
                Continue For
            End If

            Dim ctl As Control = Me.Controls(String.Format("txtZone{0}Name", i + 1))
            Dim txt As TextBox = DirectCast(ctl, TextBox)
            If String.IsNullOrEmpty(txt.Text) = True Then
                txt.Focus()
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(302), i + 1))
            End If
            If String.IsNullOrEmpty(txt.Text.Trim()) = True Then
                txt.Focus()
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(308), i + 1))
            End If

            If (Utility.StringUtility.HasExclusionCharacter(Me.SystemDefault.ExclusionString, txt.Text, Me.Settings.SystemType) = True) Then
                txt.Focus()
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(303), i + 1))
            End If

            If System.Text.Encoding.Default.GetByteCount(txt.Text) <> txt.Text.Length AndAlso Me.Settings.SystemType = SystemTypes.B AndAlso txt.Text.Length > 6 Then
                txt.Focus()
                Throw New ApplicationException(String.Format(Me.MessageManager.GetMessage(305), i + 1))
            End If
        Next i
    End Sub

    Private Sub Execute()
        ' Counts checked levels among the first three boxes only; this count is compared with
        ' EnableLevel.
        Dim cnt As Integer = 0
        For i As Integer = 1 To 3
            Dim ctl As Control = Me.Controls(String.Format("chkZone{0}", i))
            Dim chk As CheckBox = DirectCast(ctl, CheckBox)
            If chk.Checked = True Then
                cnt += 1
            End If
        Next i

        ' レベル数を減らす場合、警告
        If Me.Settings.LevelSetting.EnableLevel > cnt Then
            ' Cancelling either prompt leaves Settings untouched and the dialog open.
            Dim res As DialogResult = Me.MessageManager.Show(301, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If res <> DialogResult.OK Then
                Exit Sub
            End If
        End If

        ' 小計レベルを変更する場合、警告
        If Me.Settings.LevelSetting.SubTotalLevel > Me.cmbSubTotalLevel.SelectedIndex + 1 Then
            Dim res As DialogResult = Me.MessageManager.Show(306, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
            If res <> DialogResult.OK Then
                Exit Sub
            End If
        End If

        ' Runs only after both confirmations; zone data is trimmed to the new level count.
        If Me.Settings.LevelSetting.EnableLevel > cnt Then
            Me.Settings.ZoneSetting.RemoveLevel(cnt)
        End If
        ' Lowering the subtotal level, e.g. from stored 3 to index 0 (level 1), resets DemandNo
        ' and the tally classification to Ignore on each zone and its indoor entries. A raise only
        ' sets the new level.
        If Me.Settings.LevelSetting.SubTotalLevel > Me.cmbSubTotalLevel.SelectedIndex + 1 Then
            For Each z As ZoneComposite In Me.Settings.ZoneSetting.GetZoneList
                z.DemandNo = 0
                z.TallyClassification = TallyClassifications.Ignore
                z.SubTotalZoneLevel = Me.cmbSubTotalLevel.SelectedIndex + 1
                For Each i As IndoorSetting In z.GetIndoorList(False)
                    i.DemandNo = 0
                    i.TallyClassification = TallyClassifications.Ignore
                    i.SubTotalZoneLevel = Me.cmbSubTotalLevel.SelectedIndex + 1
                Next
            Next
        ElseIf Me.Settings.LevelSetting.SubTotalLevel <> Me.cmbSubTotalLevel.SelectedIndex + 1 Then
            For Each z As ZoneComposite In Me.Settings.ZoneSetting.GetZoneList
                z.SubTotalZoneLevel = Me.cmbSubTotalLevel.SelectedIndex + 1
                For Each i As IndoorSetting In z.GetIndoorList(False)
                    i.SubTotalZoneLevel = Me.cmbSubTotalLevel.SelectedIndex + 1
                Next
            Next
        End If

        ' Values are read from the controls, not from the working copy, and five levels are
        ' written, so chkZone4/5 and txtZone4/5Name must exist.
        With Me.Settings.LevelSetting
            .Levels(0).Use = Me.chkZone1.Checked
            .Levels(1).Use = Me.chkZone2.Checked
            .Levels(2).Use = Me.chkZone3.Checked
            .Levels(3).Use = Me.chkZone4.Checked
            .Levels(4).Use = Me.chkZone5.Checked
            .Levels(0).Name = Me.txtZone1Name.Text
            .Levels(1).Name = Me.txtZone2Name.Text
            .Levels(2).Name = Me.txtZone3Name.Text
            .Levels(3).Name = Me.txtZone4Name.Text
            .Levels(4).Name = Me.txtZone5Name.Text

            ' 小計レベル設定
            .SubTotalLevel = Me.cmbSubTotalLevel.SelectedIndex + 1
        End With
        Me._isEdited = False
        ' Setting DialogResult closes the modal dialog with OK.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub UpdateLevelList()
        ' Clearing DataSource first makes the reassignment rebind, even when EnableLevelCollection
        ' returns the same object as before; items display each level's Name.
        Me.cmbSubTotalLevel.DataSource = Nothing
        Me.cmbSubTotalLevel.DisplayMember = "Name"
        Me.cmbSubTotalLevel.DataSource = Me._editSetting.EnableLevelCollection
    End Sub

    ''' <summary>
    ''' 入力文字数
    ''' </summary>
    ''' <param name="txt">テキストボックス</param>
    ''' <remarks></remarks>
    Private Sub ChangeInputLimit(ByVal txt As System.Windows.Forms.TextBox)
        ' The input limit is looked up by form name and control name; an empty form name is used
        ' when the box has no form.
        Dim SheetSetting As SheetSetting = Me.SheetSetting

        Dim windowId As String = ""
        If Not txt.FindForm() Is Nothing Then
            windowId = txt.FindForm.Name
        End If

        Dim sheetEntity As SheetInputEntity = SheetSetting.GetInputLimit(windowId, txt.Name, Nothing, Nothing, Nothing)
        ' With no configured entry, the text box keeps its existing MaxLength.
        If sheetEntity Is Nothing Then
            Exit Sub
        End If
        ' The byte limit becomes MaxLength, which txtZoneName_Leave later checks against the UTF-8
        ' byte count.
        txt.MaxLength = CInt(sheetEntity.LimitInputByte)
        SheetSetting = Nothing
    End Sub

#End Region

End Class
