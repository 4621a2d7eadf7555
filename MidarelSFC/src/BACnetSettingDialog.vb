' Edits BACnet settings in a sheet grid: values are read from Settings into the sheet on load and
' written back on OK. Each handler builds a fresh BACnetSettingSheets over the same sheet and
' Settings object, so nothing is kept in a wrapper between events. IsEdited tracks unsaved
' changes, adds an asterisk to the title and triggers the confirmation asked for on close.
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.Entity

Public Class BACnetSettingDialog
	Inherits BaseWindow

	Public Property Settings As Settings

	<System.ComponentModel.Browsable(False)> _
	Public Property IsSecretMode As Boolean

		Get
			Return Me._isSecretMode
		End Get
		Set(value As Boolean)

			_isSecretMode = value

			' change size of the form
			If Not IsSecretMode Then
				Me.Width -= Me.Width \ 5
				Me.Height -= Me.Height \ 8
			End If

		End Set
	End Property
	Private _isSecretMode As Boolean = False


	Private _isEdited As Boolean = False
	Public Property IsEdited As Boolean
		Get
			Return Me._isEdited
		End Get
		Set(value As Boolean)

			_isEdited = value

			If value Then
				If Not Me.Text.EndsWith("*", StringComparison.Ordinal) Then
					Me.Text = String.Format("{0}*", Me.Text)
				End If
			Else
				If Me.Text.EndsWith("*", StringComparison.Ordinal) Then
					' TrimEnd removes every trailing asterisk, not just the one added above.
					Me.Text = Me.Text.TrimEnd("*"c)
				End If
			End If

		End Set
	End Property


	Private Sub BACnetSettingDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

		Try
			If Not Me.IsEdited Then
				Return
			End If

			Dim result = Me.MessageManager.Show(712, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

			' Any answer other than OK keeps the form open; if an exception is thrown first,
			' Cancel is never set and the form closes.
			If Not result = DialogResult.OK Then
				e.Cancel = True
			End If

		Catch ex As Exception
			Me.ShowException(ex)
		End Try

	End Sub

	Private Sub BACnetSheet_ValueChanged(sender As Object, e As ValueChangedEventArgs) Handles BACnetSheet.ValueChanged

		Try
			' Only edits in column 2 are checked and mark the dialog as edited.
			If (e.Position.Column <> 2) Then
				Return
			End If

			Dim sheets = New BACnetSettingSheets(Me.BACnetSheet, Me.Settings)

			sheets.CheckChangedValue(e)

			Me.IsEdited = True
		Catch ex As Exception
			Me.ShowException(ex)
		End Try
	End Sub

	Private Sub OKActionButton_Click(sender As Object, e As EventArgs) Handles OKActionButton.Click

		Try
			Dim sheets = New BACnetSettingSheets(Me.BACnetSheet, Me.Settings)

			sheets.SetSettings()

			' Cleared before DialogResult is set, so the FormClosing handler does not ask for
			' confirmation when the dialog closes.
			Me.IsEdited = False

			Me.DialogResult = DialogResult.OK
		Catch ex As Exception
			Me.ShowException(ex)
		End Try
	End Sub

	Private Sub DefaultActionButton_Click(sender As Object, e As EventArgs) Handles DefaultButton.Click

		Try
			Dim result = MessageManager.Show(714, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

			If Not result = DialogResult.OK Then
				Return
			End If

			Dim sheets = New BACnetSettingSheets(Me.BACnetSheet, Me.Settings)

			sheets.InitializeBACnetSetting()

			Me.IsEdited = False

			Me.DialogResult = DialogResult.OK
		Catch ex As Exception
			Me.ShowException(ex)
		End Try
	End Sub


	Protected Overrides Sub Initialize()
		MyBase.Initialize()

		Me.BasicStatusBar1.Visible = False

		Me.BACnetSheet.MessageManager = MyBase.MessageManager
		Me.BACnetSheet.SheetSetting = MyBase.SheetSetting

		Dim sheets = New BACnetSettingSheets(Me.BACnetSheet, Me.Settings)

		sheets.SetValue()

		sheets.SetSecretMode(Me.IsSecretMode)

		Me.IsEdited = False
	End Sub


End Class
