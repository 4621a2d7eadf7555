' Stand-in for PSC.Framework.UI.Forms.Control.ColumnCompare (outside framework): the comparer a sheet
' sorts a column with (BasicSheet.SortKeyCompare).

Namespace UI.Forms.Control

    ''' <summary>
    ''' Compares two cell values: as Type when it is set, else as numbers when both are numbers, else
    ''' as text. Empty cells sort first.
    ''' </summary>
    Public Class ColumnCompare
        Implements IComparer

        Public Property Type As Type

        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim emptyX As Boolean = x Is Nothing OrElse TypeOf x Is DBNull OrElse x.ToString().Length = 0
            Dim emptyY As Boolean = y Is Nothing OrElse TypeOf y Is DBNull OrElse y.ToString().Length = 0
            If emptyX OrElse emptyY Then Return emptyY.CompareTo(emptyX)

            If Type IsNot Nothing AndAlso GetType(IComparable).IsAssignableFrom(Type) Then
                Try
                    Return CType(Convert.ChangeType(x, Type), IComparable).CompareTo(Convert.ChangeType(y, Type))
                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                    ' A value that is not of Type falls back to the rules below.
                End Try
            End If

            Dim numberX, numberY As Double
            If Double.TryParse(x.ToString(), numberX) AndAlso Double.TryParse(y.ToString(), numberY) Then
                Return numberX.CompareTo(numberY)
            End If
            Return String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCulture)
        End Function

    End Class

End Namespace
