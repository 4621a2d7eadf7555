' Stand-in for PSC.Framework.UI.Forms.Control.BasicSheet (outside framework): the sheet the product's
' SettingSheet inherits; adds the one-time Initialize, row reselection and header-click sorting.
Imports GrapeCity.Win.ElTabelleSheet

Namespace UI.Forms.Control

    Public Class BasicSheet
        Inherits AbstractSheet

        Public Sub New()
            AddHandler ColumnHeaders.HeaderClick, AddressOf ColumnHeader_Click
            Initialize()
        End Sub

        ''' <summary>Runs once when the sheet is made; derived sheets add their settings here.</summary>
        Protected Overridable Sub Initialize()
        End Sub

        ''' <summary>Sorting by a click on a column header.</summary>
        Public Property SortEnabled As Boolean = True

        ''' <summary>Column of the last sort, -1 = none.</summary>
        Public Property SortKey As Integer = -1

        Public Property SortKeyOrder As SortOrder = SortOrder.None

        ''' <summary>Comparer of the header-click sort (a ColumnCompare).</summary>
        Public Property SortKeyCompare As ColumnCompare

        ''' <summary>Selects the rows of the range as a user would, the first cell of it active.</summary>
        Public Sub UIReSelection(ByVal range As Range)
            If range Is Nothing OrElse range.IsEmpty OrElse MaxColumns = 0 Then Return
            CellRange = New Range(0, range.TopRow, MaxColumns - 1, range.BottomRow, RangeStyle.Row)
        End Sub

        Private Sub ColumnHeader_Click(ByVal sender As Object, ByVal e As ClickEventArgs)
            If Not SortEnabled OrElse e.Column < 0 Then Return
            ' A second click on the same column turns the order round.
            If SortKey = e.Column AndAlso SortKeyOrder = SortOrder.Ascending Then
                SortKeyOrder = SortOrder.Descending
            Else
                SortKeyOrder = SortOrder.Ascending
            End If
            SortKey = e.Column
            Sort(New SortItem() {New SortItem(e.Column, SortKeyOrder, TryCast(SortKeyCompare, IComparer))})
        End Sub

    End Class

End Namespace
