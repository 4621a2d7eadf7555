' Dialog where the user picks a system type and then one of its models. Changing the type reloads
' the model list. OK copies the chosen model's number and target server type into read-only
' properties for the caller to read after closing.
Option Explicit On
Option Strict On

Imports Midarel.SFC.Entity

Public Class SystemSelectDialog
    Inherits BaseWindow

    ''' <summary>
    ''' System type stays -1 until Initialize reads the combo box.
    ''' </summary>
    Private _systemType As SystemTypes = CType(-1, SystemTypes)
    Private _serverType As ServerTypes = CType(0, ServerTypes)
    Private _systemModelNo As Integer = 0

    Public ReadOnly Property SystemType() As SystemTypes
        Get
            Return _systemType
        End Get
    End Property

    Public ReadOnly Property ServerType() As ServerTypes
        Get
            Return _serverType
        End Get
    End Property

    Public ReadOnly Property SystemModelNo() As Integer
        Get
            Return _systemModelNo
        End Get
    End Property

    Private Sub SystemTypeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            _systemType = DirectCast(Me.SystemTypeComboBox.SelectedValue, SystemTypes)
            ChangeModelName()
        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub OKActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKActionButton.Click
        Try
            Execute()
            Me.Close()
        Catch ex As Exception
            ' When Execute throws, Close is skipped and DialogResult is reset to None, so the
            ' dialog is not reported as accepted.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub Initialize()
        ' The type is read and the model list filled before the change handler is attached, so the
        ' handler does not fire during setup.
        MyBase.Initialize()
        ' コントロールの初期化作業を記入
        Me.BasicStatusBar1.Visible = False
        _systemType = DirectCast(Me.SystemTypeComboBox.SelectedValue, SystemTypes)
        ChangeModelName()
        AddHandler SystemTypeComboBox.SelectedIndexChanged, AddressOf SystemTypeComboBox_SelectedIndexChanged
    End Sub

    Private Sub ChangeModelName()
        Dim list As CorrespondenceModelCollection = Parameter.SystemModelNameEntity.GetCorrespondenceModelCollection(_systemType)
        Me.ModelNameComboBox.DataSource = list.ToList()
        Me.ModelNameComboBox.DisplayMember = "ModelName"
        ' With zero or one model the combo is disabled and no default is chosen; two or more
        ' enable it and preselect the default.
        Me.ModelNameComboBox.Enabled = (list.Count > 1)

        If Me.ModelNameComboBox.Enabled Then
            SetModelName(list.GetDefaultModel())
        End If

    End Sub

    Private Sub SetModelName(ByVal setModel As CorrespondenceModel)
        ' Matches by model number; with no match the current selection is left unchanged.
        If setModel Is Nothing Then Return

        Dim list As List(Of CorrespondenceModel) = CType(Me.ModelNameComboBox.DataSource, List(Of CorrespondenceModel))

        For i As Integer = 0 To list.Count - 1
            Dim item As CorrespondenceModel = list(i)
            If item.No = setModel.No Then
                Me.ModelNameComboBox.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub

    Private Sub Execute()
        ' Without a ValueMember, SelectedValue is the bound CorrespondenceModel item itself; with
        ' no selection, the field access throws into the OK handler.
        Dim selectModel As CorrespondenceModel = DirectCast(Me.ModelNameComboBox.SelectedValue, CorrespondenceModel)
        _systemModelNo = selectModel.No
        _serverType = selectModel.TargetServerType
    End Sub

End Class
