' Orders indoor settings ascending by InterfaceNo, then LineAddress, then ModelNo, returning 0
' only when all three match; a Nothing argument throws ArgumentNullException.
Imports System.Collections.Generic

Namespace Entity
    ''' <summary>
    ''' インターフェース番号、アドレス番号、内機No.の順でソートする為のEntity
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CompareLocalSerialNo
        Implements IComparer(Of Midarel.Entity.IndoorSetting)
        Public Function Compare(ByVal x As Midarel.Entity.IndoorSetting, ByVal y As Midarel.Entity.IndoorSetting) As Integer Implements System.Collections.Generic.IComparer(Of Midarel.Entity.IndoorSetting).Compare
            If x Is Nothing Then
                Throw New ArgumentNullException("x")
            End If
            If y Is Nothing Then
                Throw New ArgumentNullException("y")
            End If

            ' A later key is compared only when the earlier ones are equal: a setting with
            ' InterfaceNo 1 precedes one with 2, whatever their addresses.
            If x.InterfaceNo <> y.InterfaceNo Then
                Return x.InterfaceNo - y.InterfaceNo
            ElseIf x.LineAddress <> y.LineAddress Then
                Return x.LineAddress - y.LineAddress
            Else
                Return x.ModelNo - y.ModelNo
            End If
        End Function
    End Class
End Namespace
