' Builds SystemModelDefault values by pairing a corresponding-model record with the BMS entity for
' that model's system type and target server type. Both sources are loaded eagerly from given
' paths, or lazily on the first lookup through PrepareSource, and are then kept and reused. Each
' lookup either throws ArgumentException or returns Nothing when either part is missing.
Imports Midarel.IT.Entity

Namespace Manager

''' <summary>
''' モデルとバージョン指定の定型設定情報を取得するためのクラスです。
''' </summary>
Public Class SystemModelDefaultManager

    ''' <summary>
    ''' Loaded once; later changes to the model file are not seen by this instance.
    ''' </summary>
    Private _systemModelNames As SystemModelNameEntity
    ''' <summary>
    ''' Created on first need when the parameterless constructor was used.
    ''' </summary>
    Private _bmsManager As Midarel.Manager.BmsManager

    ''' <summary>対応モデル情報、BMS 定型情報を自動で取得する初期化を行います。</summary>
    Public Sub New()
    End Sub

    ''' <summary>事前に取得している対応モデル情報、BMS 定型情報を使用するためのオブジェクトを初期化します。</summary>
    Public Sub New(ByVal modelFilePath As String, ByVal bmsFilePath As String)
        Dim correspondenceManager As New CorrespondenceModelManager(modelFilePath)

        ' Read throws when deserialization yields Nothing, so construction fails immediately
        ' instead of at the first lookup.
        _systemModelNames = correspondenceManager.Read()
        _bmsManager = New Midarel.Manager.BmsManager(bmsFilePath)

    End Sub

    ''' <summary>
    ''' 指定されたモデルの定型設定情報を取得します。
    ''' </summary>
    Public Function GetSystemModelDefault(ByVal systemType As SystemTypes, ByVal modelNo As Integer, Optional ByVal throwException As Boolean = True) As Entity.SystemModelDefault

        '  情報を呼び出します。
        PrepareSource()

        '  対応モデル情報を取得します。
        Dim model As CorrespondenceModel = _systemModelNames.GetCorrespondenceModel(systemType, modelNo)

        '  存在しない定型の場合、例外が発生します。
        If model Is Nothing Then

            ' With throwException False a missing model returns Nothing instead of throwing.
            If throwException Then
                Throw New ArgumentException("対応するモデルが存在しません。")
            Else
                Return Nothing
            End If

        End If

        ' Looked up by the model's own SystemType and TargetServerType, not by the method
        ' arguments.
        Dim bms As Midarel.Entity.BmsEntity = _bmsManager.GetBmsEntity(model.SystemType, model.TargetServerType)

        If bms Is Nothing Then

            If throwException Then
                Throw New ArgumentException("対応するモデル情報が存在しません。")
            Else
                Return Nothing
            End If

        End If

        '  返します。
        Return New Entity.SystemModelDefault(model, bms)

    End Function

    ''' <summary>
    ''' 更新番号を指定して定型設定情報を取得します。
    ''' </summary>
    Public Function GetDefaultWithUpdateNo(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal updateNo As Integer, Optional ByVal throwException As Boolean = True) As Entity.SystemModelDefault

        '  情報を呼び出します。
        PrepareSource()

        '  一致する要素を取得します。
        Dim model As CorrespondenceModel = _systemModelNames.CorrespondenceModels.GetModelWithUpdateNo(systemType, serverType, updateNo)

        ' A model missing for this system type, server type and update number is handled the same
        ' way as in GetSystemModelDefault.
        If model Is Nothing Then

            If throwException Then
                Throw New ArgumentException("対応するモデルが存在しません。")
            Else
                Return Nothing
            End If

        End If

        ' As above, the BMS entry is keyed by the found model's types.
        Dim bms As Midarel.Entity.BmsEntity = _bmsManager.GetBmsEntity(model.SystemType, model.TargetServerType)

        If bms Is Nothing Then

            If throwException Then
                Throw New ArgumentException("対応するモデル情報が存在しません。")
            Else
                Return Nothing
            End If

        End If

        '  返します。
        Return New Entity.SystemModelDefault(model, bms)

    End Function

    ''' <summary>
    ''' 対応モデル情報を読み込みます。
    ''' </summary>
    Private Sub PrepareSource()

        '  対応モデル情報を取得します。
        If _systemModelNames Is Nothing Then

            ' Falls back to the default model file from the app settings.
            Dim correspondenceManager As New CorrespondenceModelManager
            _systemModelNames = correspondenceManager.Read()

        End If

        '  BMS の定型情報を取得します。
        If _bmsManager Is Nothing Then
            ' Default BmsManager for instances built without file paths.
            _bmsManager = New Midarel.Manager.BmsManager
        End If

    End Sub

End Class

End Namespace
