' Resolves the default values for a system model by combining a correspondence model entry with
' the matching BMS entry into a SystemModelDefault. The constructor that takes file paths loads
' both sources at once. The parameterless constructor leaves them empty, and PrepareSource loads
' them from the managers' default sources on the first lookup. Both lookup methods find the model
' first, then fetch the BMS entity.
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.Manager

Namespace Manager
    Public Class SystemModelDefaultManager
        Private _systemModelNames As SystemModelNameEntity
        Private _bmsManager As BmsManager

        Public Sub New()
        End Sub

        Public Sub New(ByVal modelFilePath As String, ByVal bmsFilePath As String)
            Dim manager As New CorrespondenceModelManager(modelFilePath)
            Me._systemModelNames = manager.Read()
            Me._bmsManager = New BmsManager(bmsFilePath)
        End Sub


        ''' <summary>
        ''' 対応するデフォルト値と定義ファイルのファイル名の取得
        ''' </summary>
        Public Function GetSystemModelDefault(ByVal systemType As SystemTypes, ByVal modelNo As Integer, _
                                              Optional ByVal throwException As Boolean = True) As SystemModelDefault

            PrepareSource()

            Dim model As CorrespondenceModel = Me._systemModelNames.GetCorrespondenceModel(systemType, modelNo)
            If model Is Nothing Then
                ' When throwException is False, a missing model or BMS entry returns Nothing
                ' instead of throwing ArgumentException, so callers must check for Nothing.
                If throwException Then
                    Throw New ArgumentException("対応するモデルが存在しません。")
                Else
                    Return Nothing
                End If
            End If

            ' The BMS entry is keyed by the model's own SystemType and TargetServerType, not by
            ' the arguments, so the model decides which BMS data applies.
            Dim bmsEntity As Midarel.Entity.BmsEntity = Me._bmsManager.GetBmsEntity(model.SystemType, model.TargetServerType)
            If bmsEntity Is Nothing Then
                If throwException Then
                    Throw New ArgumentException("対応するモデル情報が存在しません。")
                Else
                    Return Nothing
                End If

            End If

            Return New SystemModelDefault(model, bmsEntity)

        End Function


        ''' <summary>
        ''' 対応するデフォルト値と定義ファイルのファイル名の取得
        ''' </summary>
        Public Function GetDefaultWithUpdateNo(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, ByVal updateNo As Integer, _
                Optional ByVal throwException As Boolean = True) As SystemModelDefault

            PrepareSource()

            ' Unlike GetSystemModelDefault, this finds the model by system type, server type and
            ' update number rather than by model number.
            Dim model As CorrespondenceModel = Me._systemModelNames.CorrespondenceModels.GetModelWithUpdateNo(systemType, serverType, updateNo)
            If model Is Nothing Then
                If throwException Then
                    Throw New ArgumentException("対応するモデルが存在しません。")
                Else
                    Return Nothing
                End If
            End If

            Dim bmsEntity As Midarel.Entity.BmsEntity = Me._bmsManager.GetBmsEntity(model.SystemType, model.TargetServerType)
            If bmsEntity Is Nothing Then
                If throwException Then
                    Throw New ArgumentException("対応するモデル情報が存在しません。")
                Else
                    Return Nothing
                End If

            End If

            Return New SystemModelDefault(model, bmsEntity)

        End Function


        ''' <summary>
        ''' Each source is loaded only while it is still Nothing, so sources given to the path
        ''' constructor are kept, and later calls reuse what was loaded.
        ''' </summary>
        Private Sub PrepareSource()
            If Me._systemModelNames Is Nothing Then
                Dim manager As New CorrespondenceModelManager
                Me._systemModelNames = manager.Read()
            End If

            If Me._bmsManager Is Nothing Then
                Me._bmsManager = New BmsManager
            End If
        End Sub

    End Class
End Namespace
