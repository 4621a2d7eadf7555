Imports System.IO
Imports Xunit
Imports Midarel.SFC.Controller
Imports NPOI.HSSF.UserModel

' Through MidarelSFC's Controller/ExcelController.vb, as the template export and import use it: load an
' .xls, read and write cells, drop a sheet, add a hidden one, save and read back.
Public Class ExcelTests

    ''' <summary>
    ''' The template is built with NPOI directly and the saved file is read back with NPOI too, so
    ''' ExcelController is checked against the library rather than against itself.
    ''' </summary>
    <Fact>
    Public Sub TemplateExportKeepsAddressSheetAndAddsHiddenSettings()
        ' A new GUID-named folder per run keeps repeated runs from sharing files; the Finally
        ' removes it with everything in it.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "xls-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Dim template As String = Path.Combine(dir, "template.xls")
            Dim output As String = Path.Combine(dir, "out.xls")
            Dim source As New HSSFWorkbook()
            ' The "notes" sheet is there only to be deleted, so the output should lose it before
            ' "setting" is added.
            source.CreateSheet("notes").CreateRow(0).CreateCell(0).SetCellValue("drop me")
            Dim address = source.CreateSheet("address")
            address.CreateRow(0).CreateCell(0).SetCellValue("1,2,5")
            ' This cell holds a number, not text; GetValue hands it back as an object, hence
            ' Convert.ToInt32 below.
            address.CreateRow(3).CreateCell(2).SetCellValue(42.0)
            Using stream As New FileStream(template, FileMode.Create)
                source.Write(stream)
            End Using

            Using excel As New ExcelController()
                excel.Load(template)
                Assert.Equal(2, excel.MaxSheets)
                excel.Sheet = "address"
                ' GetValue takes the column first, then the row: (2, 3) reads the cell written by
                ' CreateRow(3).CreateCell(2).
                Assert.Equal("1,2,5", excel.GetValue(0, 0))
                Assert.Equal(42, Convert.ToInt32(excel.GetValue(2, 3)))
                ' Row 3 exists but has no cell in column 5, and the controller returns Nothing for
                ' it rather than throwing.
                Assert.Null(excel.GetValue(5, 3))

                excel.DeleteSheet("notes")
                Assert.False(excel.ExistsSheet("notes"))
                excel.SetValue(2, 3, "changed")
                ' The read-back below finds "7" on the new sheet, so AddSheet also makes "setting"
                ' the sheet SetValue writes to.
                excel.AddSheet("setting", True)
                excel.SetValue(1, 2, "7")
                excel.Save(output)
            End Using

            Dim back As New HSSFWorkbook(New MemoryStream(File.ReadAllBytes(output)))
            ' One sheet went and one came, so index 0 is the visible "address" and index 1 the
            ' hidden "setting".
            Assert.Equal(2, back.NumberOfSheets)
            Assert.Equal("address", back.GetSheetName(0))
            Assert.False(back.IsSheetHidden(0))
            Assert.True(back.IsSheetHidden(1))
            Assert.Equal("7", back.GetSheet("setting").GetRow(2).GetCell(1).StringCellValue)
            Assert.Equal("1,2,5", back.GetSheet("address").GetRow(0).GetCell(0).StringCellValue)
            ' The numeric cell reads back through StringCellValue, so SetValue replaced the cell's
            ' type along with its value.
            Assert.Equal("changed", back.GetSheet("address").GetRow(3).GetCell(2).StringCellValue)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

End Class
