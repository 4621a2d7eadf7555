' Presents a read-only view of one system model's defaults by combining two sources. A
' CorrespondenceModel supplies the model identity, the SSL setting and the CorrespondenceDefault
' flags, and a BmsEntity supplies encoding, charset, template path, IP address and options. Every
' getter reads through to the wrapped objects on each call without caching, so later changes to
' them show up here. TrendFileEnabled is the one flag that uses both sources: it prefers the
' model's value and falls back to the BMS options.
Namespace Entity
    ''' <summary>
    ''' システム機種のデフォルト設定を表すクラスです。
    ''' </summary>
    Public Class SystemModelDefault
        Private ReadOnly _model As CorrespondenceModel
        Private ReadOnly _bms As Midarel.Entity.BmsEntity

        ''' <summary>
        ''' Neither argument is checked. A Nothing here surfaces as a NullReferenceException only
        ''' when a getter that reads it is first called.
        ''' </summary>
        Public Sub New(model As CorrespondenceModel, bms As Midarel.Entity.BmsEntity)
            _model = model
            _bms = bms
        End Sub

        ReadOnly Property SystemType As SystemTypes
            Get
                Return _model.SystemType
            End Get
        End Property
        ReadOnly Property ServerType As ServerTypes
            Get
                Return _model.TargetServerType
            End Get
        End Property
        ReadOnly Property Update As Integer
            Get
                Return _model.Update
            End Get
        End Property
        ReadOnly Property SoftwareVersion As String
            Get
                Return _model.SoftwareVersion
            End Get
        End Property
        ReadOnly Property Encoding As System.Text.Encoding
            Get
                Return _bms.Encoding
            End Get
        End Property
        ReadOnly Property SystemCharset As String
            Get
                Return _bms.SystemCharset
            End Get
        End Property
        ReadOnly Property TemplateFilePath As String
            Get
                Return _bms.TemplateFilePath
            End Get
        End Property
        ReadOnly Property DefaultIpAddress As String
            Get
                Return _bms.DefaultIpAddress
            End Get
        End Property
        <Obsolete("固有のプロパティを定義してください。")>
        ReadOnly Property Options As Midarel.Entity.KeyValueCollection
            Get
                Return _bms.Options
            End Get
        End Property
        ReadOnly Property LayoutFileEnabled As Boolean
            Get
                Return _model.DefaultSetting.LayoutFileEnabled
            End Get
        End Property
        ReadOnly Property PositionFileEnabled As Boolean
            Get
                Return _model.DefaultSetting.PositionFileEnabled
            End Get
        End Property
        ReadOnly Property TrendFileEnabled As Boolean
            Get
                Dim keyValue As Midarel.Entity.KeyValueEntity

                ' A set model value, True or False, wins outright; the options are consulted only
                ' when it is Nothing.
                If _model.DefaultSetting.TrendFileEnabled.HasValue Then
                    Return _model.DefaultSetting.TrendFileEnabled.Value
                End If

                ' A missing TrendFileEnabled key yields False, the same as an explicit False.
                keyValue = _bms.Options.GetKeyValueEntity("TrendFileEnabled")
                If keyValue Is Nothing Then
                    Return False
                Else
                    ' Boolean.Parse accepts True or False in any letter case and throws
                    ' FormatException on other text, so a malformed option value raises an
                    ' exception instead of defaulting.
                    If Boolean.Parse(keyValue.Value) = False Then
                        Return False
                    End If
                End If
                Return True
            End Get
        End Property
        ReadOnly Property ShouldDeleteLayoutFile As Boolean
            Get
                Return _model.DefaultSetting.ShouldDeleteLayoutFile
            End Get
        End Property
        ReadOnly Property ShouldDeleteTrendFile As Boolean
            Get
                Return _model.DefaultSetting.ShouldDeleteTrendFile
            End Get
        End Property
        ReadOnly Property DeleteControllerBackupFileEnabled As Boolean
            Get
                Return _model.DefaultSetting.DeleteControllerBackupFileEnabled
            End Get
        End Property
        ReadOnly Property SearchObjectLogDownloadEnabled As Boolean
            Get
                Return _model.DefaultSetting.SearchObjectLogDownloadEnabled
            End Get
        End Property
        ReadOnly Property UploadTccLinkParameterFile As Boolean
            Get
                Return _model.DefaultSetting.UploadTccLinkParameterFile
            End Get
        End Property
        ReadOnly Property ReportFileDisabled As Boolean
            Get
                Return _model.DefaultSetting.ReportFileDisabled
            End Get
        End Property
        ''' <summary>
        ''' 指定した接続方式を SSL 接続するかを取得します。
        ''' </summary>
        ''' <param name="connectionMethod">接続方式を指定します。</param>
        ''' <returns>
        ''' 指定した接続方式を SSL 接続する場合は True、
        ''' 指定した接続方式を SSL 接続しない場合は False を返します。
        ''' </returns>
        Public Function IsConnectionSSL(connectionMethod As ConnectionMethodType) As Boolean
            ' Masks the model's SSL setting with each defined enum member in turn and returns True
            ' as soon as one masked result equals connectionMethod. For example, suppose
            ' UseConnectionSSL has bits 1 and 4 set and the enum has a member valued 4. Asking for
            ' 4 masks to 4 and returns True, while asking for 2 can never match, so the loop ends
            ' with False.
            For Each enumValue As ConnectionMethodType In [Enum].GetValues(GetType(ConnectionMethodType))
                If (_model.UseConnectionSSL And enumValue) = connectionMethod Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' テンプレートファイルのフルパスを取得します。
        ''' </summary>
        ''' <returns>テンプレートフルパスを返します。</returns>
        Public Function GetTemplateFullPath() As String
            ' Path.Combine returns TemplateFilePath unchanged when it is already rooted. A
            ' relative path is resolved against the application path, and an absolute one passes
            ' through as is.
            Return IO.Path.Combine(PSC.Framework.Util.AppUtils.GetAppPath(), Me.TemplateFilePath)
        End Function
    End Class
End Namespace
