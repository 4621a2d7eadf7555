' Stand-in for PSC.Framework.Attribute.ValueAttribute (outside framework): a value attached to an enum member.
Imports System.Reflection

Namespace Attribute

    <AttributeUsage(AttributeTargets.Field)>
    Public Class ValueAttribute
        Inherits System.Attribute

        Private ReadOnly _value As Object

        Public Sub New()
        End Sub

        Public Sub New(value As Object)
            _value = value
        End Sub

        ''' <summary>The value given to &lt;Value(...)&gt; on the enum member; Nothing when absent or empty.</summary>
        Public Shared Function GetValueAttribute(value As [Enum]) As Object
            If value Is Nothing Then Return Nothing
            Dim field As FieldInfo = value.GetType().GetField(value.ToString())
            If field Is Nothing Then Return Nothing
            Dim attr = CType(System.Attribute.GetCustomAttribute(field, GetType(ValueAttribute)), ValueAttribute)
            If attr Is Nothing Then Return Nothing
            Return attr._value
        End Function

    End Class

End Namespace
