' Holds CorrespondenceModel items and answers lookups by linear scan: by system type and number,
' by system type alone, by default flag, and by system type, target server and update number. Each
' single-item lookup returns the first match in collection order, or Nothing when none matches, so
' when two items share a key the earlier one wins. The filtered lookup returns a new collection
' holding the same item objects, while ICloneableClone fills a new collection with each item's
' Clone result.
Imports PSC.Framework.Collections

Namespace Entity
    Public Class CorrespondenceModelCollection
        Inherits GenericCollection(Of CorrespondenceModel)
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overloads Function Clone() As CorrespondenceModelCollection
            Return CType(Me.CloneableClone(), CorrespondenceModelCollection)
        End Function

        ''' <summary>
        ''' Builds the copy in source order by adding the result of Clone for each item; an empty
        ''' collection yields an empty copy.
        ''' </summary>
        Private Overloads Function ICloneableClone() As Object Implements System.ICloneable.Clone
            Dim cloneObj As New CorrespondenceModelCollection
            For Each corrModel As CorrespondenceModel In Me
                cloneObj.Add(corrModel.Clone())
            Next

            Return cloneObj
        End Function

        Public Function ToList() As System.Collections.IList
            Return List
        End Function

        ''' <summary>
        ''' GetCorrespondenceModel
        ''' </summary>
        ''' <param name="systemType">SystemType</param>
        ''' <param name="no">Integer</param>
        ''' <returns>CorrespondenceModel</returns>
        ''' <remarks></remarks>
        Public Function GetCorrespondenceModel(ByVal systemType As SystemTypes, _
                                               ByVal no As Integer) As CorrespondenceModel

            For Each corrModel As CorrespondenceModel In Me
                If corrModel.SystemType = systemType AndAlso _
                   corrModel.No = no Then

                    Return corrModel
                End If
            Next

            Return Nothing

        End Function


        ''' <summary>
        ''' GetCorrespondenceModelCollection
        ''' </summary>
        ''' <param name="systemType">SystemType</param>
        ''' <returns>CorrespondenceModelCollection</returns>
        ''' <remarks></remarks>
        Public Function GetCorrespondenceModelCollection(ByVal systemType As SystemTypes) _
            As CorrespondenceModelCollection

            ' Items are added as they are, not cloned, so editing a returned item also changes it
            ' in this collection; no match gives an empty collection, never Nothing.
            Dim correspondenceModels As New CorrespondenceModelCollection()

            For Each corrModel As CorrespondenceModel In Me
                If corrModel.SystemType = systemType Then
                    correspondenceModels.Add(corrModel)
                End If
            Next

            Return correspondenceModels

        End Function

        Public Function GetDefaultModel() As CorrespondenceModel

            ' Ignores SystemType, so with defaults for several systems this returns whichever
            ' flagged item comes first; the overload below narrows the search to one system.
            For Each corrModel As CorrespondenceModel In Me
                If corrModel.DefaultModel Then
                    Return corrModel
                End If
            Next

            Return Nothing
        End Function

        Public Function GetDefaultModel(ByVal systemType As SystemTypes) As CorrespondenceModel

            For Each corrModel As CorrespondenceModel In Me
                If corrModel.SystemType = systemType AndAlso corrModel.DefaultModel Then
                    Return corrModel
                End If
            Next

            Return Nothing
        End Function

        Public Function GetModelWithUpdateNo(ByVal systemType As SystemTypes, _
                                             ByVal serverType As ServerTypes, _
                                             ByVal updateNo As Integer) As CorrespondenceModel

            For Each corrModel As CorrespondenceModel In Me
                ' All three fields must match; for example a model with the right system and
                ' server but a different Update value is skipped.
                If corrModel.SystemType = systemType AndAlso
                    corrModel.TargetServerType = serverType AndAlso
                    corrModel.Update = updateNo Then
                    Return corrModel
                End If
            Next

            Return Nothing
        End Function
    End Class
End Namespace
