' Grid-level behaviour the 004 sheet wrappers rely on (stubs/GrapeCity.Win.ElTabelleSheet): typed input
' reaching the value a wrapper reads, combo items, locked cells, row sorts and the layout text of a .resx.
Imports System.ComponentModel
Imports GrapeCity.Win.ElTabelleSheet
Imports GrapeCity.Win.ElTabelleSheet.Editors
Imports Xunit

Public Class SheetTests

    Private Const Layout As String =
        "sheet: rows=3; columns=3" & vbLf &
        "column 0: caption=Name; editor=text; maxlength=10" & vbLf &
        "column 1: caption=Mode; editor=combo; items=0=Off|1=On" & vbLf &
        "column 2: caption=Port; editor=number; min=0; max=65535"

    ''' <summary>Shows a sheet with the layout on a form, as a window would, and runs the check on it.</summary>
    Private Shared Sub WithSheet(ByVal check As Action(Of Sheet))
        Using form As New Form()
            Dim sheet As New Sheet()
            sheet.Dock = DockStyle.Fill
            CType(sheet, ISupportInitialize).BeginInit()
            sheet.Data = CType(TypeDescriptor.GetConverter(GetType(SheetData)).ConvertFromInvariantString(Layout), SheetData)
            CType(sheet, ISupportInitialize).EndInit()
            form.Controls.Add(sheet)
            form.Show()
            Application.DoEvents()
            check(sheet)
        End Using
    End Sub

    ''' <summary>Types text into the cell the way a user does: open the editor, type, leave.</summary>
    Private Shared Sub Type(ByVal sheet As Sheet, ByVal column As Integer, ByVal row As Integer, ByVal text As String)
        sheet.ActivePosition = New Position(column, row)
        sheet.EditState = True
        sheet.ActiveCell.Text = text
        sheet.EditState = False
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub LayoutTextGivesColumnsHeadersAndEditors()
        WithSheet(Sub(sheet)
                      Assert.Equal(3, sheet.MaxColumns)
                      Assert.Equal(3, sheet.MaxRows)
                      Assert.Equal("Port", sheet.ColumnHeaders(2).Caption)
                      Assert.IsType(Of SuperiorComboEditor)(sheet.Columns(1).Editor)
                      Assert.Equal(65535D, CType(sheet.Columns(2).Editor, NumberEditor).MaxValue)
                  End Sub)
    End Sub

    <Fact>
    Public Sub TypedNumberReachesTheValueAndRaisesValueChanged()
        WithSheet(Sub(sheet)
                      Dim changed As New List(Of Position)
                      AddHandler sheet.ValueChanged, Sub(s, e) changed.Add(e.Position)
                      Type(sheet, 2, 1, "47808")
                      Assert.Equal(47808D, sheet(2, 1).Value)
                      Assert.Equal(New Position(2, 1), Assert.Single(changed))
                  End Sub)
    End Sub

    <Fact>
    Public Sub NumberOutOfRangeIsReportedAndNotStored()
        WithSheet(Sub(sheet)
                      sheet(2, 0).Value = 10
                      Dim invalid As New List(Of CellNotifyEventArgs)
                      AddHandler sheet.CellNotify, Sub(s, e) If e.Name = CellNotifyEvents.EditValueInvalid Then invalid.Add(e)
                      Type(sheet, 2, 0, "70000")
                      Assert.IsType(Of InvalidEventArgs)(Assert.Single(invalid).CellEvent)
                      Assert.Equal(10D, sheet(2, 0).Value)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ComboColumnOffersItsItemsAndStoresTheItemValue()
        WithSheet(Sub(sheet)
                      sheet.ActivePosition = New Position(1, 0)
                      sheet.EditState = True
                      Dim box As ComboBox = CType(sheet.Controls(0), DataGridView).Controls.OfType(Of ComboBox)().Single(Function(c) c.Visible)
                      Assert.Equal({"Off", "On"}, box.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToArray())
                      sheet.ActiveCell.Text = "On"
                      sheet.EditState = False
                      Assert.Equal(1, sheet(1, 0).Value)
                      Assert.Equal("On", sheet(1, 0).Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub LockedOrDisabledCellRefusesInput()
        WithSheet(Sub(sheet)
                      sheet.Columns(0).Lock = True
                      sheet(2, 2).Enabled = False
                      For Each p As Position In {New Position(0, 1), New Position(2, 2)}
                          sheet.ActivePosition = p
                          sheet.EditState = True
                          Assert.False(sheet.EditState)
                      Next
                  End Sub)
    End Sub

    <Fact>
    Public Sub SortOrdersRowsWithTheirTags()
        WithSheet(Sub(sheet)
                      Dim ports As Integer() = {300, 100, 200}
                      For row As Integer = 0 To 2
                          sheet(2, row).Value = ports(row)
                          sheet.Rows(row).Tag = "unit" & ports(row)
                      Next
                      sheet.Sort({New SortItem(2, SortOrder.Ascending, Nothing)})
                      Assert.Equal({100D, 200D, 300D}, Enumerable.Range(0, 3).Select(Function(r) CDec(sheet(2, r).Value)).ToArray())
                      Assert.Equal("unit100", sheet.Rows(0).Tag)
                      sheet.Sort({New SortItem(2, SortOrder.Descending, Nothing)})
                      Assert.Equal("unit300", sheet.Rows(0).Tag)
                  End Sub)
    End Sub

End Class
