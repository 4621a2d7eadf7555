' Holds sheet size entries and finds one by binary search with a key entity, so it must be kept
' sorted in the order SheetSizeEntity defines; SheetSetting relies on this for column and row
' lookups. Cloning adds each entry's Clone result to a new collection.
Imports PSC.Framework.Collections

Namespace Entity
    Public Class SheetSizeCollection
        Inherits GenericCollection(Of SheetSizeEntity)
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        Public Function GetEntity(ByVal key As SheetSizeEntity) As SheetSizeEntity
            Dim index As Integer = Me.BinarySearch(key)

            If index < 0 Then
                Return Nothing
            Else
                Return Me(index)
            End If
        End Function

        Public Overloads Function Clone() As SheetSizeCollection
            Return CType(Me.CloneableClone(), SheetSizeCollection)
        End Function

        Private Overloads Function ICloneableClone() As Object Implements System.ICloneable.Clone
            Dim cloneObj As New SheetSizeCollection

            For Each entity As SheetSizeEntity In Me
                cloneObj.Add(entity.Clone())
            Next

            Return cloneObj
        End Function
    End Class
End Namespace
