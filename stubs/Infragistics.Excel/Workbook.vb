' Stand-in for Infragistics.Excel.Workbook and IPackageFactory (outside Excel library): an .xls book kept in an NPOI HSSFWorkbook.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>Chooses the file format of a save; no caller makes one, so Save ignores it.</summary>
Public Interface IPackageFactory
End Interface

Public Class Workbook

    Private ReadOnly _book As IWorkbook
    Private ReadOnly _worksheets As WorksheetCollection

    ''' <summary>An empty book with no sheet.</summary>
    Public Sub New()
        Me.New(New HSSFWorkbook())
    End Sub

    Private Sub New(book As IWorkbook)
        _book = book
        _worksheets = New WorksheetCollection(book)
    End Sub

    ''' <summary>Reads an existing .xls file; its formatting is kept through a later Save.</summary>
    Public Shared Function Load(fileName As String) As Workbook
        Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            Return New Workbook(New HSSFWorkbook(stream))
        End Using
    End Function

    Public ReadOnly Property Worksheets As WorksheetCollection
        Get
            Return _worksheets
        End Get
    End Property

    ''' <summary>Writes the book as .xls, replacing the file.</summary>
    Public Sub Save(fileName As String)
        Using stream As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            _book.Write(stream)
        End Using
    End Sub

    Public Sub Save(fileName As String, packageFactory As IPackageFactory)
        Save(fileName)
    End Sub

End Class
