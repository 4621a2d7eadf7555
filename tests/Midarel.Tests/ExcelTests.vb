Imports System.IO
Imports Xunit
Imports Infragistics.Excel
Imports NPOI.HSSF.UserModel

' Drives the workbook API the way 004 Controller/ExcelController.vb does (ExcelController itself
' is not in the SFC build yet): the template export loads an .xls, drops the sheets it does not
' ship, adds a hidden settings sheet, writes a cell and saves.
Public Class ExcelTests

    <Fact>
    Public Sub TemplateExportKeepsAddressSheetAndAddsHiddenSettings()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "xls-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim template As String = Path.Combine(dir, "template.xls")
            Dim output As String = Path.Combine(dir, "out.xls")
            Dim source As New HSSFWorkbook()
            source.CreateSheet("notes").CreateRow(0).CreateCell(0).SetCellValue("drop me")
            Dim address = source.CreateSheet("address")
            address.CreateRow(0).CreateCell(0).SetCellValue("1,2,5")
            address.CreateRow(3).CreateCell(2).SetCellValue(42.0)
            Using stream As New FileStream(template, FileMode.Create)
                source.Write(stream)
            End Using

            Dim book As Workbook = Workbook.Load(template)
            Assert.Equal(2, book.Worksheets.Count)
            Assert.Equal("notes", book.Worksheets(0).Name)
            Dim sheet As Worksheet = book.Worksheets("address")
            Assert.Equal("1,2,5", sheet.Rows(0).Cells(0).Value)
            Assert.Equal(42, Convert.ToInt32(sheet.Rows(3).Cells(2).Value))
            Assert.Null(sheet.Rows(3).Cells(5).Value)
            Assert.Null(sheet.Rows(50).Cells(0).Value)

            book.Worksheets.Remove(book.Worksheets("notes"))
            Assert.False(book.Worksheets.Exists("notes"))
            Dim settings As Worksheet = book.Worksheets.Add("setting")
            settings.DisplayOptions.Visibility = WorksheetVisibility.Hidden
            settings.Rows(2).Cells(1).Value = "7"
            sheet.Rows(3).Cells(2).Value = "changed"
            book.Save(output)

            Dim back As New HSSFWorkbook(New MemoryStream(File.ReadAllBytes(output)))
            Assert.Equal(2, back.NumberOfSheets)
            Assert.Equal("address", back.GetSheetName(0))
            Assert.False(back.IsSheetHidden(0))
            Assert.Equal("setting", back.GetSheetName(1))
            Assert.True(back.IsSheetHidden(1))
            Assert.Equal("7", back.GetSheet("setting").GetRow(2).GetCell(1).StringCellValue)
            Assert.Equal("1,2,5", back.GetSheet("address").GetRow(0).GetCell(0).StringCellValue)
            Assert.Equal("changed", back.GetSheet("address").GetRow(3).GetCell(2).StringCellValue)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
