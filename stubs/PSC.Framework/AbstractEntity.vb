' Stand-in for PSC.Framework.AbstractEntity (outside framework): base class of the project's entities.

Public MustInherit Class AbstractEntity

    Protected Sub New()
    End Sub

    ''' <summary>A member-by-member copy of this entity (the callers cast it to their own type).</summary>
    Protected Function ShallowClone() As Object
        Return Me.MemberwiseClone()
    End Function

End Class
