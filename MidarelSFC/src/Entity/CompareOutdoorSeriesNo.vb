' Orders outdoor capacities by a series digit read from the name, highest first, then by
' horsepower and finally by name, both ascending.
Imports Midarel.Entity

Namespace Entity
    ''' <summary>
    ''' ソート用クラス（型番, 馬力順）
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CompareOutdoorSeriesNo
        Implements IComparer(Of OutdoorCapacity)

        Public Function Compare(ByVal x As OutdoorCapacity, ByVal y As OutdoorCapacity) As Integer Implements System.Collections.Generic.IComparer(Of OutdoorCapacity).Compare
            If x Is Nothing Then
                Throw New ArgumentNullException("x")
            End If
            If y Is Nothing Then
                Throw New ArgumentNullException("y")
            End If
            Dim xSeries As Integer = GetSeriesNo(x.Name)
            Dim ySeries As Integer = GetSeriesNo(y.Name)
            If ySeries <> xSeries Then
                ' When x has the larger series value the difference is negative, so x sorts first;
                ' names with no adjacent digit pair get -1 and sort last.
                Return ySeries - xSeries
            Else
                If x.HorsePower <> y.HorsePower Then
                    Return x.HorsePower.CompareTo(y.HorsePower)
                Else
                    Return x.Name.CompareTo(y.Name)
                End If
            End If
        End Function

        Private Function GetSeriesNo(ByVal modelName As String) As Integer
            ' Returns the character code of the right digit in the rightmost adjacent digit pair,
            ' so "X12Y3" gives the code of '2'; a lone digit does not count.
            For chi As Integer = modelName.Length - 2 To 0 Step -1
                If Char.IsNumber(modelName(chi)) AndAlso Char.IsNumber(modelName(chi + 1)) Then
                    Return Convert.ToInt32(modelName(chi + 1))
                End If

            Next
            Return -1
        End Function
    End Class
End Namespace
