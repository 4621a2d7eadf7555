' Lets the user pick a settings file as the source and a target path, then converts it to a
' destination system model. Editing the source path reads and checks the file, selects its system
' and model, and syncs the destination system, which reloads the destination model list. The
' Convert button stays enabled only while the source is valid and the two paths differ. After a
' conversion succeeds, IsConverted is True, so the caller can read it once the dialog closes.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports PSC.Framework.Globalization.Localizer
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Public Class DataConvertDialog
	Inherits BaseWindow

	Public Sub New()
		MyBase.New()
		' The result flag starts False, so a dialog closed without converting reports no
		' conversion.
		Me.IsConverted = False
		Me.InitializeComponent()
	End Sub

	''' <summary>
	''' Reloads the source model list for the chosen system, then copies that system to the
	''' destination combo, which triggers the destination handler to load destination models.
	''' </summary>
	Private Sub SourceSystemComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SourceSystemComboBox.SelectedIndexChanged

		If Me.SourceSystemComboBox.SelectedValue Is Nothing Then Return
		' Returns unless the value is a boxed Integer, because the cast below only works on the
		' numeric value.
		If TypeOf (Me.SourceSystemComboBox.SelectedValue) Is Integer = False Then Return

		Me.ChangeModelName(Me.SourceModelComboBox, DirectCast(Me.SourceSystemComboBox.SelectedValue, SystemTypes), ConvertionUses.Source)

		'出力側のシステム型を一緒にする
		Me.DestinationSystemComboBox.SelectedValue = Me.SourceSystemComboBox.SelectedValue

	End Sub

#Region "Source"

	Private _isSelectedValidSource As Boolean = False
	''' <summary>
	''' The setter calls ChangeConvertionEnabled only when the value actually changes.
	''' </summary>
	Private Property IsSelectedValidSource As Boolean
		Get
			Return Me._isSelectedValidSource
		End Get
		Set(ByVal Value As Boolean)

			If Me._isSelectedValidSource = Value Then Return

			Me._isSelectedValidSource = Value

			Me.ChangeConvertionEnabled()

		End Set
	End Property

	''' <summary>
	''' Marks the source invalid first, so if CheckSourceFilePath throws, the last line is never
	''' reached and the source stays invalid with Convert disabled.
	''' </summary>
	Private Sub SourceFilePathTextBox_TextChanged(sender As Object, e As EventArgs) Handles SourceFilePathTextBox.TextChanged
		Me.IsSelectedValidSource = False
		Me.CheckSourceFilePath()
		Me.IsSelectedValidSource = IO.File.Exists(Me.SourceFilePathTextBox.Text)
	End Sub

	''' <summary>
	''' An ApplicationException gets its own display path, kept apart from other errors.
	''' </summary>
	Private Sub SourceBrowseButton_Click(sender As Object, e As EventArgs) Handles SourceBrowseButton.Click

		Try

			Using dialog As New OpenFileDialog
				dialog.Filter = Me.GetFileDialogFilter(Me.SourceModelComboBox)
				dialog.FileName = Me.SourceFilePathTextBox.Text
				If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
					Me.SourceFilePathTextBox.Text = dialog.FileName
				End If
			End Using

		Catch ex As ApplicationException
			Me.ShowApplicationException(ex)
		Catch ex As Exception
			Me.ShowException(ex)
		End Try

	End Sub

#End Region

	Private Sub DestinationSystemComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DestinationSystemComboBox.SelectedIndexChanged

		If Me.DestinationSystemComboBox.SelectedValue Is Nothing Then Return
		If TypeOf (Me.DestinationSystemComboBox.SelectedValue) Is Integer = False Then Return

		Me.ChangeModelName(Me.DestinationModelComboBox, DirectCast(Me.DestinationSystemComboBox.SelectedValue, SystemTypes), ConvertionUses.Destination)

	End Sub

	Private Sub DestinationFilePathTextBox_TextChanged(sender As Object, e As EventArgs) Handles DestinationFilePathTextBox.TextChanged
		Me.ChangeConvertionEnabled()
	End Sub

	''' <summary>
	''' On any error the destination path is cleared, and its TextChanged handler then disables
	''' Convert.
	''' </summary>
	Private Sub DestinationBrowseButton_Click(sender As Object, e As EventArgs) Handles DestinationBrowseButton.Click

		Try

			Using dialog As New SaveFileDialog
				dialog.Filter = Me.GetFileDialogFilter(Me.DestinationModelComboBox)
				dialog.FileName = Me.DestinationFilePathTextBox.Text
				If dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
					Me.DestinationFilePathTextBox.Text = dialog.FileName
				End If
			End Using

		Catch ex As Exception
			Me.ShowException(ex)
			Me.DestinationFilePathTextBox.Clear()
		End Try

	End Sub

	''' <summary>
	''' If Execute throws, the error is shown and IsConverted keeps its previous value.
	''' </summary>
	Private Sub ConvertActionButton_Click(sender As Object, e As EventArgs) Handles ConvertActionButton.Click

		Try
			Me.Execute()
		Catch ex As Exception
			Me.ShowException(ex)
		End Try

	End Sub

	''' <summary>
	''' Runs after the base setup, disables Convert while no source is chosen, and narrows only the
	''' source system list.
	''' </summary>
	Protected Overrides Sub Initialize()
		MyBase.Initialize()
		Me.ChangeConvertionEnabled()
		Me.SetSupportedSystemTypes(Me.SourceSystemComboBox, ConvertionUses.Source)
	End Sub

	Private Sub ChangeModelName(ByVal modelComboBox As ComboBox, ByVal selectedSystemType As SystemTypes, ByVal convertion As ConvertionUses)

		Dim models As CorrespondenceModelCollection = Me.GetSupportedModels(selectedSystemType, convertion)
		modelComboBox.DataSource = models.ToList
		modelComboBox.DisplayMember = "ModelName"
		' With a single model the entry is shown but the combo is locked; with none the combo is
		' empty and disabled.
		modelComboBox.Enabled = models.Count > 1

	End Sub
	Private Function GetSupportedModels(ByVal systemType As SystemTypes, ByVal convertion As ConvertionUses) As CorrespondenceModelCollection

		Dim models As CorrespondenceModelCollection = Parameter.SystemModelNameEntity.GetCorrespondenceModelCollection(systemType)
		Dim supportedModels As New CorrespondenceModelCollection

		For Each model As CorrespondenceModel In models
			' Flag test: the model must carry every bit of the requested use, so a model marked
			' for both source and destination passes either request, while one marked only for
			' destination is dropped for a source request.
			If (model.DefaultSetting.Convertion And convertion) = convertion Then
				supportedModels.Add(model)
			End If
		Next

		Return supportedModels

	End Function
	''' <summary>
	''' Expects the combo's DataSource to already be a List(Of ResourceItem), and keeps only systems
	''' that have at least one model supporting the given use.
	''' </summary>
	Private Sub SetSupportedSystemTypes(ByVal systemComboBox As ComboBox, ByVal convertion As ConvertionUses)
		Dim items As New List(Of ResourceItem)
		Dim systems As List(Of ResourceItem) = DirectCast(systemComboBox.DataSource, List(Of ResourceItem))
		For Each item As ResourceItem In systems
			If Me.GetSupportedModels(DirectCast(item.Value, SystemTypes), convertion).Count > 0 Then items.Add(item)
		Next
		systemComboBox.DataSource = items
		' The combo is enabled only when there is more than one system to choose from.
		systemComboBox.Enabled = items.Count > 1
	End Sub

	''' <summary>
	''' SelectedValue is the CorrespondenceModel itself because no ValueMember is set. The model's
	''' extension, for example "abc", becomes "*.abc", and the joined patterns fill the {0} slot of
	''' message 5.
	''' </summary>
	Private Function GetFileDialogFilter(ByVal modelComboBox As ComboBox) As String

		Dim model As CorrespondenceModel = DirectCast(modelComboBox.SelectedValue, CorrespondenceModel)
		Dim manager As New SystemModelDefaultManager()
		Dim systemModel As SystemModelDefault = manager.GetSystemModelDefault(model.SystemType, model.No, True)

		Dim filters As New List(Of String)
		filters.Add(String.Format("*.{0}", systemModel.FileExtension))

		Dim result As String = Me.MessageManager.GetMessage(5)
		Return String.Format(result, String.Join(";", filters.ToArray))

	End Function

	''' <summary>
	''' Validates the source file and syncs the combos to it. It throws InvalidOperationException if
	''' the settings cannot be read, and ApplicationException if the model is unknown, its country
	''' differs, or it is not allowed as a conversion source.
	''' </summary>
	Private Sub CheckSourceFilePath()

		' An empty or missing path returns without reading, and the caller then leaves the source
		' invalid.
		If String.IsNullOrEmpty(Me.SourceFilePathTextBox.Text) = True Then Return
		If IO.File.Exists(Me.SourceFilePathTextBox.Text) = False Then Return

		Dim settingManager As New SettingManager
		Dim setting As Midarel.Entity.Settings = settingManager.Read(Me.SourceFilePathTextBox.Text)
		If setting Is Nothing Then
			Throw New InvalidOperationException(Me.MessageManager.GetMessage(2))
		End If

		Dim systemModelDefaultManager As New SystemModelDefaultManager()
		Dim systemModel As SystemModelDefault = systemModelDefaultManager.GetSystemModelDefault(setting.SystemType, setting.SystemModelNo, False)
		If systemModel Is Nothing OrElse systemModel.CountryType <> setting.CountryType Then
			Throw New ApplicationException(Me.MessageManager.GetMessage(111))
		End If
		If systemModel.AllowConvertionAsSource = False Then
			Throw New ApplicationException(Me.MessageManager.GetMessage(2101))
		End If

		'System型選択
		Me.SourceSystemComboBox.SelectedValue = Convert.ToInt32(setting.SystemType)
		' Calls the handler directly, so the model list and destination system refresh even if the
		' assignment above left the index unchanged and raised no event.
		Me.SourceSystemComboBox_SelectedIndexChanged(Me.SourceSystemComboBox, EventArgs.Empty)

		'型番選択
		Me.SetModelName(Me.SourceModelComboBox, setting.SystemType, setting.SystemModelNo)

	End Sub

	''' <summary>
	''' Example: a source of C:\a.dat and a destination of c:\A.DAT compare equal, so Convert stays
	''' disabled.
	''' </summary>
	Private Sub ChangeConvertionEnabled()
		Me.ConvertActionButton.Enabled = (Me.IsSelectedValidSource _
																			AndAlso String.IsNullOrEmpty(Me.DestinationFilePathTextBox.Text) = False _
																			AndAlso String.Equals(Me.SourceFilePathTextBox.Text, Me.DestinationFilePathTextBox.Text, StringComparison.InvariantCultureIgnoreCase) = False)
	End Sub

	''' <summary>
	''' Looks up the model by system and number, then selects it in the given combo.
	''' </summary>
	Private Sub SetModelName(ByVal modelComboBox As ComboBox, ByVal systemType As SystemTypes, ByVal modelNo As Integer)

		Dim model As CorrespondenceModel = Parameter.SystemModelNameEntity.GetCorrespondenceModel(systemType, modelNo)
		Me.SetModelName(modelComboBox, model)

	End Sub
	''' <summary>
	''' Matches on No within the combo's current list, which ChangeModelName set. With no match, or
	''' a Nothing model, the selection is left unchanged.
	''' </summary>
	Private Sub SetModelName(ByVal modelComboBox As ComboBox, ByVal setModel As CorrespondenceModel)
		If setModel Is Nothing Then Return
		Dim models As List(Of CorrespondenceModel) = DirectCast(modelComboBox.DataSource, List(Of CorrespondenceModel))
		For index As Integer = 0 To models.Count - 1
			Dim model As CorrespondenceModel = models(index)
			If model.No = setModel.No Then
				modelComboBox.SelectedIndex = index
				Exit For
			End If
		Next

	End Sub

	''' <summary>
	''' Uses the selected source and destination models with the typed paths. The flag is set only
	''' after Convert returns and the success message is shown.
	''' </summary>
	Private Sub Execute()

		Dim sourceModel As CorrespondenceModel = DirectCast(Me.SourceModelComboBox.SelectedValue, CorrespondenceModel)
		Dim destinationModel As CorrespondenceModel = DirectCast(Me.DestinationModelComboBox.SelectedValue, CorrespondenceModel)

		Dim controller As New Controller.ConvertController(Me.Parameter)
		controller.Convert(Me.SourceFilePathTextBox.Text, sourceModel, Me.DestinationFilePathTextBox.Text, destinationModel)
		Me.MessageManager.Show(2102, MessageBoxButtons.OK, MessageBoxIcon.Information)

		Me.IsConverted = True

	End Sub

#Region "Results"

	Private _IsConverted As Boolean
	''' <summary>
	''' Hidden from the designer's property grid, because this is a runtime result.
	''' </summary>
	<Browsable(False)> _
	Public Property IsConverted As Boolean
		Get
			Return Me._IsConverted
		End Get
		Set(ByVal Value As Boolean)
			Me._IsConverted = Value
		End Set
	End Property

#End Region

End Class
