' Orders indoor settings ascending by No alone; a Nothing argument throws ArgumentNullException.
Imports System.Collections.Generic

Namespace Entity
    ''' <summary>
    ''' No順にソートする為のEntity
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CompareNo
        Implements IComparer(Of Midarel.Entity.IndoorSetting)
        Public Function Compare(ByVal x As Midarel.Entity.IndoorSetting, ByVal y As Midarel.Entity.IndoorSetting) As Integer Implements System.Collections.Generic.IComparer(Of Midarel.Entity.IndoorSetting).Compare
            If x Is Nothing Then
                Throw New ArgumentNullException("x")
            End If
            If y Is Nothing Then
                Throw New ArgumentNullException("y")
            End If

            ' The sign of the difference gives the order: No 2 against 5 yields -3, so 2 sorts
            ' first.
            Return x.No - y.No
        End Function
    End Class
End Namespace
