' Stand-in for PSC.Framework.UI.Forms.Control.AbstractSheet (outside framework): the framework's sheet
' over the ElTabelle grid, with the cell value and text calls and the selected rows.
Imports GrapeCity.Win.ElTabelleSheet

Namespace UI.Forms.Control

    Public Class AbstractSheet
        Inherits Sheet

        ''' <summary>Cell value (a combo gives the chosen item's Value); Nothing when empty.</summary>
        Public Function GetValue(ByVal column As Integer, ByVal row As Integer) As Object
            Return Me(column, row).Value
        End Function

        Public Function GetValue(ByVal position As Position) As Object
            Return GetValue(position.Column, position.Row)
        End Function

        ''' <summary>Display text of the cell ("" when empty).</summary>
        Public Function GetText(ByVal column As Integer, ByVal row As Integer) As String
            Return Me(column, row).Text
        End Function

        Public Function GetText(ByVal position As Position) As String
            Return GetText(position.Column, position.Row)
        End Function

        ''' <summary>Sets the value, shown through the cell's editor (a combo shows the item holding it).</summary>
        Public Sub SetValue(ByVal column As Integer, ByVal row As Integer, ByVal value As Object)
            Me(column, row).Value = value
        End Sub

        Public Sub SetValue(ByVal position As Position, ByVal value As Object)
            SetValue(position.Column, position.Row, value)
        End Sub

        ''' <summary>Sets the cell by its text (a combo selects the item shown with that text).</summary>
        Public Sub SetText(ByVal column As Integer, ByVal row As Integer, ByVal value As String)
            Me(column, row).Text = value
        End Sub

        Public Sub SetText(ByVal position As Position, ByVal value As String)
            SetText(position.Column, position.Row, value)
        End Sub

        ''' <summary>The selected rows as whole-row ranges, one per run of adjacent rows.</summary>
        Public Function GetSelectedRows() As Range()
            Return RowRanges(GetBlocks(BlocksType.Selection))
        End Function

    End Class

End Namespace
