' Stand-in for PSC.Framework.Util.ReflectionUtils (outside framework, also called as Midarel.Common.Util.ReflectionUtils): reads and writes a public property by its name.
Imports System.Reflection

Namespace Util

    Public Class ReflectionUtils

        Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase

        ''' <summary>The value of the public property propertyName of target.</summary>
        Public Shared Function GetPropertyValue(propertyName As String, target As Object) As Object
            Return GetProperty(propertyName, target).GetValue(target, Nothing)
        End Function

        ''' <summary>Sets the public property propertyName of target to value, converted to the property's type.</summary>
        Public Shared Sub SetPropertyValue(propertyName As String, target As Object, value As Object)
            Dim info As PropertyInfo = GetProperty(propertyName, target)
            info.SetValue(target, ConvertTo(value, info.PropertyType), Nothing)
        End Sub

        Private Shared Function GetProperty(propertyName As String, target As Object) As PropertyInfo
            If target Is Nothing Then Throw New ArgumentNullException("target")
            Dim info As PropertyInfo = target.GetType().GetProperty(propertyName, Flags)
            If info Is Nothing Then
                Throw New MissingMemberException(target.GetType().FullName, propertyName)
            End If
            Return info
        End Function

        Private Shared Function ConvertTo(value As Object, type As Type) As Object
            If value Is Nothing OrElse type.IsInstanceOfType(value) Then Return value
            Dim target As Type = If(Nullable.GetUnderlyingType(type), type)
            If TypeOf value Is String AndAlso String.IsNullOrEmpty(CStr(value)) AndAlso target IsNot type Then Return Nothing
            If target.IsEnum Then
                If TypeOf value Is String Then Return [Enum].Parse(target, CStr(value), True)
                Return [Enum].ToObject(target, value)
            End If
            Return Convert.ChangeType(value, target, System.Globalization.CultureInfo.CurrentCulture)
        End Function

    End Class

End Namespace
