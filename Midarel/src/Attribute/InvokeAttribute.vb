Namespace Attribute

    ''' <summary>Tags a method of an AbstractInvoker as the script step name (AbstractInvoker.Invoke runs it).</summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True, Inherited:=True)>
    Public Class InvokeAttribute
        Inherits System.Attribute

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

    End Class

End Namespace
