' Stand-in for Infragistics.Excel.WorksheetRowCollection, WorksheetRow, WorksheetCellCollection and WorksheetCell (outside Excel library), over NPOI's rows and cells.
Imports NPOI.SS.UserModel

Public Class WorksheetRowCollection

    Private ReadOnly _sheet As ISheet

    Friend Sub New(sheet As ISheet)
        _sheet = sheet
    End Sub

    Default Public ReadOnly Property Item(index As Integer) As WorksheetRow
        Get
            Return New WorksheetRow(_sheet, index)
        End Get
    End Property

End Class

Public Class WorksheetRow

    Private ReadOnly _sheet As ISheet
    Private ReadOnly _row As Integer

    Friend Sub New(sheet As ISheet, row As Integer)
        _sheet = sheet
        _row = row
    End Sub

    Public ReadOnly Property Cells As WorksheetCellCollection
        Get
            Return New WorksheetCellCollection(_sheet, _row)
        End Get
    End Property

End Class

Public Class WorksheetCellCollection

    Private ReadOnly _sheet As ISheet
    Private ReadOnly _row As Integer

    Friend Sub New(sheet As ISheet, row As Integer)
        _sheet = sheet
        _row = row
    End Sub

    ''' <summary>The cell at a 0-based column.</summary>
    Default Public ReadOnly Property Item(column As Integer) As WorksheetCell
        Get
            Return New WorksheetCell(_sheet, _row, column)
        End Get
    End Property

End Class

''' <summary>
''' One cell. Reading never adds to the sheet; writing creates the row and cell when the file
''' has none there.
''' </summary>
Public Class WorksheetCell

    Private ReadOnly _sheet As ISheet
    Private ReadOnly _row As Integer
    Private ReadOnly _column As Integer

    Friend Sub New(sheet As ISheet, row As Integer, column As Integer)
        _sheet = sheet
        _row = row
        _column = column
    End Sub

    ''' <summary>Nothing for an empty cell, else a Double, String or Boolean (a formula gives its last result).</summary>
    Public Property Value As Object
        Get
            Dim row As IRow = _sheet.GetRow(_row)
            If row Is Nothing Then Return Nothing
            Dim cell As ICell = row.GetCell(_column)
            If cell Is Nothing Then Return Nothing
            Dim type As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case type
                Case CellType.Numeric
                    Return cell.NumericCellValue
                Case CellType.String
                    Return cell.StringCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue
                Case Else
                    Return Nothing
            End Select
        End Get
        Set(value As Object)
            Dim row As IRow = If(_sheet.GetRow(_row), _sheet.CreateRow(_row))
            Dim cell As ICell = If(row.GetCell(_column), row.CreateCell(_column))
            If value Is Nothing Then
                cell.SetBlank()
            ElseIf TypeOf value Is String Then
                cell.SetCellValue(CStr(value))
            ElseIf TypeOf value Is IConvertible AndAlso IsNumeric(value) Then
                cell.SetCellValue(Convert.ToDouble(value))
            Else
                cell.SetCellValue(value.ToString())
            End If
        End Set
    End Property

End Class
