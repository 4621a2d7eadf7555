' Holds sheet input-limit entries and finds one by binary search with a key entity, so the
' collection must already be sorted in the order SheetInputEntity defines or GetEntity can miss an
' entry that is present. Cloning adds each entry's Clone result to a new collection.
Imports PSC.Framework.Collections

Namespace Entity
    Public Class SheetInputCollection
        Inherits GenericCollection(Of SheetInputEntity)
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        Public Function GetEntity(ByVal key As SheetInputEntity) As SheetInputEntity
            Dim index As Integer = Me.BinarySearch(key)

            If index < 0 Then
                Return Nothing
            Else
                Return Me(index)
            End If
        End Function

        Public Overloads Function Clone() As SheetInputCollection
            Return CType(Me.CloneableClone(), SheetInputCollection)
        End Function

        Private Overloads Function ICloneableClone() As Object Implements System.ICloneable.Clone
            Dim cloneObj As New SheetInputCollection

            For Each entity As SheetInputEntity In Me
                cloneObj.Add(entity.Clone())
            Next
            Return cloneObj
        End Function
    End Class
End Namespace
