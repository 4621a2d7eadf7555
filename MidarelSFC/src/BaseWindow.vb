' Base form that runs an overridable Initialize hook after the standard load processing. It also
' offers helpers that show catalogued messages, report exceptions and save control resources to an
' XML file. Subclasses override Initialize and call ShowException from their handlers.
Imports Midarel.SFC.Entity

Public Class BaseWindow

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public Property Parameter As Parameter
        Get
            Return _parameter
        End Get
        Set(value As Parameter)
            _parameter = value
        End Set
    End Property
    Private _parameter As Parameter

    ''' <summary>
    ''' sheet setting
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property SheetSetting As SheetSetting
        Get
            Return _sheetSetting
        End Get
        Set(value As SheetSetting)
            _sheetSetting = value
        End Set
    End Property

    Private _sheetSetting As SheetSetting

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Called after MyBase.OnLoad, so base load handling has finished before the subclass sets
        ' up its controls.
        Me.Initialize()

    End Sub

    Protected Overridable Sub Initialize()

    End Sub

    Protected Sub ShowMessage(messageID As Integer, icons As System.Windows.Forms.MessageBoxIcon, ByVal ParamArray args As Object())
        System.Windows.Forms.MessageBox.Show(Me, MessageManager.GetMessage(messageID, args), Me.Text, System.Windows.Forms.MessageBoxButtons.OK, icons)
    End Sub

    Protected Sub ShowApplicationException(ByVal ex As Exception)
        MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Protected Sub ShowException(ByVal ex As Exception)
        ' The exception is traced before any dialog is shown, so it is recorded even when the user
        ' sees only a generic message.
        Midarel.Common.Trace.Write(ex)

        Dim msg As String = MessageManager.GetMessage(1)

        ' Message 1 is shown in place of the exception text; the exception's own message is used
        ' only when that lookup gives null or an empty string.
        If String.IsNullOrEmpty(msg) Then
            msg = (ex.Message)
        End If

        MessageBox.Show(Me, msg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

	'<summary>control resource save method</summary>
	Public Sub SaveControlResource()
		'Store the control resources in the culture entity
		Dim cultureEntity As New PSC.Framework.Globalization.Localizer.CultureEntity()
		cultureEntity.Name = System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName
		Dim contorlManager As New PSC.Framework.UI.Forms.Control.ControlManager(Me.ChildControls)
		contorlManager.Resource = cultureEntity.ControlResource
		contorlManager.Save()

		' write xml file
		Dim xfl As New PSC.Framework.Serialization.XmlFileSerializer(Of PSC.Framework.Globalization.Localizer.CultureEntity)()
		' The file name is the form's Name plus .xml, relative to the current directory; for a
		' form named BACnetSettingDialog it is BACnetSettingDialog.xml. The two-letter language is
		' stored inside the entity, not in the file name.
		xfl.Serialize(String.Format("{0}.xml", Me.Name), cultureEntity)
	End Sub

End Class
