' Holds the configured model records and answers lookups by a linear scan in list order. Each
' finder returns the first match or Nothing, so any later duplicate is never returned. The
' filtering method adds the matching models as found, without cloning them, whereas Clone puts a
' fresh clone of each model into the new collection.
Imports PSC.Framework.Collections

Namespace Entity
    ''' <summary>
    ''' 設定済みの対応機種テーブルのコレクション
    ''' </summary>
    Public Class CorrespondenceModelCollection
        Inherits GenericCollection(Of CorrespondenceModel)
        Implements System.ICloneable

        ''' <summary>
        ''' Declared Shadows so it hides any base member of that name and returns the typed
        ''' collection; the ICloneable path runs the same private routine.
        ''' </summary>
        Public Shadows Function Clone() As CorrespondenceModelCollection
            Return CType(CloneableClone(), CorrespondenceModelCollection)
        End Function

        ''' <summary>
        ''' クローンを作成します
        ''' </summary>
        Private Shadows Function CloneableClone() As Object Implements System.ICloneable.Clone
            Dim copy As New CorrespondenceModelCollection
            For Each model As CorrespondenceModel In Me
                ' Each element is cloned, so edits to models in the copy are made on separate
                ' instances.
                copy.Add(model.Clone())
            Next
            Return copy
        End Function

        ''' <summary>
        ''' コレクションを返します
        ''' </summary>
        Public Function ToList() As System.Collections.IList
            ' Exposes the base class's List member through the non-generic IList interface.
            Return Me.List
        End Function

        ''' <summary>
        ''' 対応機種に対して型番を取得する
        ''' </summary>
        Public Function GetCorrespondenceModel(ByVal systemType As SystemTypes, ByVal no As Integer) As CorrespondenceModel
            For Each model As CorrespondenceModel In Me
                ' Both system type and number must match; if the pair occurs twice, the earliest
                ' entry wins.
                If model.SystemType = systemType AndAlso model.No = no Then
                    Return model
                End If
            Next

            '特定できず時
            Return Nothing
        End Function


        ''' <summary>
        ''' システム種別から型番コレクションを取得します
        ''' </summary>
        ''' <param name="systemType">システム種別</param>
        ''' <returns>型番コレクション</returns>
        Public Function GetCorrespondenceModelCollection(ByVal systemType As SystemTypes) As CorrespondenceModelCollection
            Dim correspondenceModels As New CorrespondenceModelCollection
            For Each model As CorrespondenceModel In Me
                If model.SystemType = systemType Then
                    ' The model is added as found, without cloning, unlike in Clone above.
                    correspondenceModels.Add(model)
                End If
            Next
            Return correspondenceModels
        End Function


        ''' <summary>
        ''' デフォルト型番を取得する
        ''' </summary>
        ''' <returns>デフォルト型番格納済インスタンス</returns>
        Public Function GetDefaultModel() As CorrespondenceModel
            Dim ret As CorrespondenceModel = Nothing
            For Each model As CorrespondenceModel In Me
                ' Ignores system type, so when several entries are flagged as defaults, the first
                ' one in list order wins; returns Nothing when no entry is flagged.
                If model.DefaultModel = True Then
                    ret = model : Exit For
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' システム種別に対するデフォルト型番を取得する
        ''' </summary>
        ''' <param name="systemType">システム種別</param>
        ''' <returns>デフォルト型番格納済バージョン番号</returns>
        Public Function GetDefaultModel(ByVal systemType As SystemTypes) As CorrespondenceModel
            Dim ret As CorrespondenceModel = Nothing
            For Each model As CorrespondenceModel In Me
                ' Needs both the matching system type and the default flag; returns Nothing when
                ' that system type has no flagged entry.
                If model.SystemType = systemType AndAlso model.DefaultModel = True Then
                    ret = model : Exit For
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' アップデートNoから型番を取得する
        ''' </summary>
        Public Function GetModelWithUpdateNo(ByVal systemType As SystemTypes, _
                                                ByVal serverType As ServerTypes, _
                                                ByVal updateNo As Integer _
                                                ) As CorrespondenceModel
            For Each model As CorrespondenceModel In Me
                ' Matches on system type, target server type and update number together, ignoring
                ' the model number; the first hit is returned.
                If model.SystemType = systemType AndAlso _
                    model.TargetServerType = serverType AndAlso _
                    model.Update = updateNo Then
                    Return model
                End If
            Next

            '特定できず時
            Return Nothing
        End Function
    End Class

End Namespace
