' Stand-in for Infragistics.Excel.WorksheetCollection, Worksheet, WorksheetDisplayOptions and WorksheetVisibility (outside Excel library), over NPOI's sheets.
Imports NPOI.SS.UserModel

''' <summary>
''' Only Visible and Hidden exist in this stub; the Infragistics enum also has StrongHidden.
''' </summary>
Public Enum WorksheetVisibility
    Visible
    Hidden
End Enum

''' <summary>The sheets of a book, hidden ones included, in book order.</summary>
Public Class WorksheetCollection

    Private ReadOnly _book As IWorkbook

    Friend Sub New(book As IWorkbook)
        _book = book
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _book.NumberOfSheets
        End Get
    End Property

    ''' <summary>The sheet at a 0-based position.</summary>
    Default Public ReadOnly Property Item(index As Integer) As Worksheet
        Get
            ' Each read wraps the sheet in a new Worksheet, so two reads are never the same
            ' object, unlike Infragistics, whose collection holds one Worksheet per sheet.
            Return New Worksheet(_book, _book.GetSheetAt(index))
        End Get
    End Property

    Default Public ReadOnly Property Item(name As String) As Worksheet
        Get
            Dim sheet As ISheet = _book.GetSheet(name)
            If sheet Is Nothing Then Throw New KeyNotFoundException("No worksheet named '" & name & "'.")
            Return New Worksheet(_book, sheet)
        End Get
    End Property

    ''' <summary>Appends a new sheet with that name.</summary>
    Public Function Add(name As String) As Worksheet
        Return New Worksheet(_book, _book.CreateSheet(name))
    End Function

    Public Function Exists(name As String) As Boolean
        Return _book.GetSheet(name) IsNot Nothing
    End Function

    Public Sub Remove(worksheet As Worksheet)
        _book.RemoveSheetAt(_book.GetSheetIndex(worksheet.Sheet))
    End Sub

End Class

Public Class Worksheet

    Private ReadOnly _book As IWorkbook
    Friend ReadOnly Sheet As ISheet

    Friend Sub New(book As IWorkbook, sheet As ISheet)
        _book = book
        Me.Sheet = sheet
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return Sheet.SheetName
        End Get
    End Property

    Public ReadOnly Property DisplayOptions As WorksheetDisplayOptions
        Get
            Return New WorksheetDisplayOptions(_book, Sheet)
        End Get
    End Property

    ''' <summary>Rows by 0-based index; a row need not exist in the file.</summary>
    Public ReadOnly Property Rows As WorksheetRowCollection
        Get
            Return New WorksheetRowCollection(Sheet)
        End Get
    End Property

End Class

Public Class WorksheetDisplayOptions

    Private ReadOnly _book As IWorkbook
    Private ReadOnly _sheet As ISheet

    Friend Sub New(book As IWorkbook, sheet As ISheet)
        _book = book
        _sheet = sheet
    End Sub

    Public Property Visibility As WorksheetVisibility
        Get
            Return If(_book.IsSheetHidden(_book.GetSheetIndex(_sheet)), WorksheetVisibility.Hidden, WorksheetVisibility.Visible)
        End Get
        Set(value As WorksheetVisibility)
            Dim state As SheetState = If(value = WorksheetVisibility.Hidden, SheetState.Hidden, SheetState.Visible)
            _book.SetSheetHidden(_book.GetSheetIndex(_sheet), state)
        End Set
    End Property

End Class
