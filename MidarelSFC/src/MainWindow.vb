' Designer half of the main window, derived from BaseWindow: it holds the ToolStrip menu items as
' WithEvents fields, the model-name and file-extension constants, a few settings fields and the
' Dispose override. The constructor runs InitializeComponent, and any code touching these fields
' depends on that call having happened first. Dispose releases the component container before
' handing off to the base class.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainWindow
    Inherits BaseWindow

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, meaning the call came from
        ' Dispose rather than a finalizer. The Nothing check is needed because components has no
        ' initializer.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not the branch above was taken, so BaseWindow always gets its own
        ' cleanup after the components are gone.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Region model menu items. By name, 60Hz covers Normal, Japan, Korea, 220v and NorthAmerica,
    ''' and 50Hz covers Asia, China, Normal and Turkey. WithEvents lets Handles clauses attach to
    ''' these items, and assigning a new item moves those handlers to it.
    ''' </summary>
    Friend WithEvents ToolFrequency60HzNormalModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolFrequency60HzJapanModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolFrequency50HzAsiaModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolFrequency50HzChinaModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolFrequency60HzKoreaModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolFrequency50HzNormalModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolFrequency60Hz220vModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolFrequency60HzNorthAmericaModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Language choice is split into separate English and Japanese items under this parent item.
    ''' </summary>
    Friend WithEvents ToolLanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolLanguageEnglishToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolLanguageJapaneseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolFrequency50HzTurkeyModelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTemplateToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTemplateModelListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Template and Import items come in matched pairs: BAC2, TSC1TypeCt, TSC1TypeCtUpdate1, BacIf,
    ''' SeemasProductGap, SmartProductGap, BacLocal, MultiRemote and WifiControl each have one of
    ''' each. Adding a kind means declaring both fields.
    ''' </summary>
    Friend WithEvents ToolTemplateBAC2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportBAC2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTemplateTSC1TypeCtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportTSC1TypeCtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolPulseCheckStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FileDownloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolAddressSearchStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTemplateBacIfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportBacIfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolAddressSearchBACnetStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolAddressSearchBnifStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolUsbDownloadStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTemplateTSC1TypeCtUpdate1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportTSC1TypeCtUpdate1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDataConvertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTemplateSeemasProductGapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportSeemasProductGapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTemplateSmartProductGapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportSmartProductGapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTemplateBacLocalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportBacLocalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTemplateMultiRemoteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportMultiRemoteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTemplateWifiControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolImportWifiControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolAddressSearchWifiControlStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region " Constants "
    ''' <summary>
    ''' Stored without a leading dot, so a file name needs one added, for example "report" &amp; "."
    ''' &amp; OutputExtension gives "report.xls".
    ''' </summary>
    Private Const OutputExtension As String = "xls"

    ''' <summary>
    ''' Model names as plain strings. Every value equals its constant's name except _220vModel,
    ''' which is "220V".
    ''' </summary>
    Private Const NormalModel As String = "Normal"
    Private Const EuropeModel As String = "Europe"
    Private Const AsiaModel As String = "Asia"
    Private Const ChinaModel As String = "China"
    Private Const KoreaModel As String = "Korea"
    Private Const JapanModel As String = "Japan"
    ''' <summary>
    ''' VB identifiers cannot begin with a digit, hence the leading underscore.
    ''' </summary>
    Private Const _220vModel As String = "220V"
    Private Const NorthAmerica As String = "NorthAmerica"
    Private Const TurkeyModel As String = "Turkey"
#End Region

#Region " Fields "
    ''' <summary>
    ''' Field initializers run after the base constructor and before the body of New, so this 9 is
    ''' set before InitializeComponent runs.
    ''' </summary>
    Private _recentUseLimit As Integer = 9
    ''' <summary>
    ''' Starts False, and no code in this file changes it.
    ''' </summary>
    Private _isSecretMode As Boolean = False
    ''' <summary>
    ''' Declared without an instance, so it stays Nothing until something assigns it and must not be
    ''' dereferenced before then.
    ''' </summary>
    Private _appConfigManager As Manager.AppConfigManager
    ''' <summary>
    ''' As New gives each window its own empty list, so it is never Nothing at construction.
    ''' </summary>
    Private fileExtensions As New List(Of String)
#End Region

    ''' <summary>
    ''' Calls BaseWindow's parameterless constructor implicitly, then the field initializers, then
    ''' InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
