' Stand-in for PSC.Framework.Collections.GenericCollection(Of T) (outside framework): base of the project's typed collections.

Namespace Collections

    <Serializable()>
    Public Class GenericCollection(Of T)
        Inherits List(Of T)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>The items as a non-generic list.</summary>
        Protected ReadOnly Property List As IList
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' The copy the derived collection makes in its ICloneable.Clone; a member-by-member copy
        ''' when it implements none.
        ''' </summary>
        Protected Function CloneableClone() As Object
            Dim cloneable As ICloneable = TryCast(Me, ICloneable)
            If cloneable IsNot Nothing Then Return cloneable.Clone()
            Return Me.MemberwiseClone()
        End Function

    End Class

End Namespace
