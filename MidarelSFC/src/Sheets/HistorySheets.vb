' Shows the project's history entries in a grid sheet, one row per entry, and deletes the selected
' rows together with their entries. SetValue rebuilds every row from the
' ProjectEntity.HistoryCollection of the shared parameter and stores each HistoryEntity in its
' row's Tag. Remove reads those Tags back, so it finds the right entries even after the sheet has
' been re-sorted. Compare orders the selected ranges by top row, so Remove can work from the top
' down. Both methods wrap their work in BeginOperation and EndOperation inside Try/Finally, so
' EndOperation runs even when an exception is thrown.
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Midarel.SFC.Entity
Imports Midarel.SFC.UI.Forms.Control
Imports Midarel.SFC.Utility

Namespace Sheets
    ''' <summary>
    ''' 履歴画面のシート
    ''' </summary>
    Public Class HistorySheets
        Inherits AbstractSheets
        Implements IComparer

#Region "Member variable"
        ''' <summary>メインフォーム共通パラメータ</summary>
        Private _parameter As Parameter
#End Region

#Region "Constractor"
        Public Sub New(ByVal sheets As SettingSheet, ByVal parameter As Parameter)
            MyBase.New(sheets, Nothing)
            _parameter = parameter
        End Sub
#End Region

#Region "Public method"
        ''' <summary>
        ''' 履歴を削除します。
        ''' </summary>
        Public Overrides Sub Remove()
            Try
                BeginOperation()
                ' The ranges are sorted by TopRow, ascending, because the offset arithmetic below
                ' assumes that rows are removed from the top down.
                Dim ranges As GrapeCity.Win.ElTabelleSheet.Range() = Sheets.GetSelectedRows()
                Array.Sort(ranges, Me)

                ' Each removed row shifts every later row up by one, so offset counts the rows
                ' already removed and row - offset turns the original index into the current one.
                ' For example, with a selection of rows 2-3 and 5, the loop removes current rows
                ' 2, 2 and then 3.
                Dim offset As Integer = 0
                For Each range As GrapeCity.Win.ElTabelleSheet.Range In ranges
                    For row As Integer = range.TopRow To range.BottomRow
                        Dim xRow As GrapeCity.Win.ElTabelleSheet.Row = Sheets.Rows(row - offset)
                        _parameter.ProjectEntity.HistoryCollection.Remove(CType(xRow.Tag, HistoryEntity))

                        Sheets.RemoveRow(xRow.Index, 1, False)

                        offset += 1
                    Next row
                Next range
            Finally
                EndOperation()
            End Try
        End Sub

        ''' <summary>
        ''' 全ての履歴データをシートに書き込みます。
        ''' </summary>
        Public Overrides Sub SetValue()
            Try
                BeginOperation()
                ' Setting MaxRows to 0 clears all existing rows before the sheet is refilled.
                Sheets.MaxRows = 0

                Dim manager As New Midarel.Manager.BmsManager

                For i As Integer = 0 To _parameter.ProjectEntity.HistoryCollection.Count - 1
                    Dim historyEntity As HistoryEntity = _parameter.ProjectEntity.HistoryCollection(i)
                    Dim xEntity As Midarel.Entity.BmsEntity = manager.GetBmsEntity(historyEntity.SystemType, historyEntity.ServerType)
                    ' An entry with no matching BMS entity, or with no model found below, gets no
                    ' row and stays in the collection unchanged.
                    If xEntity Is Nothing Then
                        Continue For
                    End If
                    If historyEntity.SystemModelNo = 0 Then
                        ' This writes the default model number back into the history entity
                        ' itself, not only into the display.
                        historyEntity.SystemModelNo = Convert.ToInt32(xEntity.Options.GetKeyValueEntity("DefaultModelNo").Value)
                    End If
                    Dim systemModelEntity As CorrespondenceModel = _parameter.SystemModelNameEntity.GetCorrespondenceModel(historyEntity.SystemType, historyEntity.SystemModelNo)
                    If systemModelEntity Is Nothing Then
                        Continue For
                    End If
                    Dim sysName As String = SettingUtility.GetSystemName(historyEntity.SystemType, Sheets.MessageManager)
                    Sheets.MaxRows += 1
                    Dim xRow As GrapeCity.Win.ElTabelleSheet.Row = Sheets.Rows(Sheets.MaxRows - 1)
                    xRow.Tag = historyEntity
                    Sheets.SetValue(0, xRow.Index, historyEntity.FileName)
                    Sheets.SetValue(2, xRow.Index, historyEntity.Created)
                    Sheets.SetValue(3, xRow.Index, historyEntity.Updated)
                    Sheets.SetValue(1, xRow.Index, GetMessage(MessageID.I1902, sysName, systemModelEntity.ModelName))
                    Sheets.SetValue(4, xRow.Index, IO.Path.GetDirectoryName(historyEntity.FilePath))
                Next i
                ' The active cell is set only when at least one row was added, so an empty sheet
                ' is left without a position.
                If Sheets.MaxRows > 0 Then Sheets.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(0, 0)
                Sheets.AutofitColumnWidth()
                ' After filling, the rows are sorted by column 3 (Updated), so the row order no
                ' longer follows the order of the collection.
                Dim item As New GrapeCity.Win.ElTabelleSheet.SortItem(3, False, GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending)
                Sheets.Sort(New GrapeCity.Win.ElTabelleSheet.SortItem() {item})
            Finally
                EndOperation()
            End Try
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim range As GrapeCity.Win.ElTabelleSheet.Range = CType(x, GrapeCity.Win.ElTabelleSheet.Range)
            ' The result is negative when x starts above y, zero when both start on the same row,
            ' and positive otherwise.
            Return range.TopRow - CType(y, GrapeCity.Win.ElTabelleSheet.Range).TopRow
        End Function
#End Region

    End Class
End Namespace
