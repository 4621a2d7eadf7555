Namespace Checker
    ''' <summary>
    ''' 入力チェック基底クラス
    ''' </summary>
    ''' <remarks>A checker looks at one sheet of the settings and throws
    ''' Sheets.InadequateInputException at the first bad input.</remarks>
    Public MustInherit Class AbstractChecker

        Private ReadOnly _sheets As UI.Forms.Control.SettingSheet
        Private ReadOnly _settings As Midarel.Entity.Settings
        ''' <summary>
        ''' Cache for the SystemDefault property. It stays Nothing until that property is first
        ''' read.
        ''' </summary>
        Private _systemDefault As Entity.SystemModelDefault

        Public Sub New(ByVal sheets As UI.Forms.Control.SettingSheet, ByVal settings As Midarel.Entity.Settings)
            _sheets = sheets
            _settings = settings
        End Sub

        ''' <summary>チェック対象のシート</summary>
        Protected ReadOnly Property Sheets() As UI.Forms.Control.SettingSheet
            Get
                Return _sheets
            End Get
        End Property

        ''' <summary>設定値</summary>
        Protected ReadOnly Property Settings() As Midarel.Entity.Settings
            Get
                Return _settings
            End Get
        End Property

        ''' <summary>システム形名の既定値（初回参照時に取得）</summary>
        Protected ReadOnly Property SystemDefault() As Entity.SystemModelDefault
            Get
                ' The lookup runs on first use and reads the settings' SystemType and
                ' SystemModelNo at that moment. If either changes later, the cached default is not
                ' refreshed. If the manager returns Nothing, the lookup is repeated on the next
                ' read.
                If _systemDefault Is Nothing Then
                    Dim manager As New Manager.SystemModelDefaultManager
                    _systemDefault = manager.GetSystemModelDefault(_settings.SystemType, _settings.SystemModelNo, True)
                End If
                Return _systemDefault
            End Get
        End Property

        ''' <summary>
        ''' 入力チェック
        ''' </summary>
        Public MustOverride Sub InputCheck()

        ''' <summary>
        ''' メッセージ取得（シートのメッセージマネージャから）
        ''' </summary>
        Protected Function Message(ByVal id As Integer, ByVal ParamArray args() As Object) As String
            ' The message text comes from the sheet's MessageManager. id selects the message, and
            ' args are passed through unchanged as its arguments.
            Return _sheets.MessageManager.GetMessage(id, args)
        End Function

    End Class
End Namespace
