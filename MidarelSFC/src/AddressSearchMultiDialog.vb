' Runs a device search on a background worker and lets the user pick one of the addresses it
' returns. The search button disables the form and starts the worker, and DoWork runs
' MulticastMultiSearcher.Execute off the UI thread. RunWorkerCompleted fills the list from a
' String array result and then enables the form again. Closing copies the selected item's tag into
' SelectedIpAddress, which stays empty if nothing is selected.
Imports System.ComponentModel


Public Class AddressSearchMultiDialog
    Public Property SelectedIpAddress As String = String.Empty

    Private Sub DeviceSearchButton_Click(sender As System.Object, e As System.EventArgs) Handles DeviceSearchButton.Click
        Try
            ' Disabling the form stops a second search from starting while the worker is still
            ' busy.
            Me.Enabled = False
            Me.DeviceSearchBackgroundWorker.RunWorkerAsync()

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Private Sub DeviceSearchBackgroundWorker_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles DeviceSearchBackgroundWorker.DoWork
        Dim searcher As New Connects.MulticastMultiSearcher
        ' RunWorkerCompleted receives this value as e.Result and only uses it if it is a String
        ' array.
        e.Result = searcher.Execute()
    End Sub

    Private Sub DeviceSearchBackgroundWorker_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles DeviceSearchBackgroundWorker.ProgressChanged
        Try

        Catch ex As Exception
            Trace.TraceError(ex.ToString)
        End Try
    End Sub

    Private Sub DeviceSearchBackgroundWorker_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DeviceSearchBackgroundWorker.RunWorkerCompleted
        Try
            If e.Error IsNot Nothing Then
                ShowException(e.Error)
                Return
            End If

            If e.Cancelled Then
                Return
            End If

            ' A result of any other type leaves the list as it was.
            If TypeOf e.Result Is String() Then
                Me.UpdateResultListView(CType(e.Result, String()))
            End If

        Catch ex As Exception
            ShowException(ex)
        Finally
            ' This runs on every exit path, including the early returns for an error or a
            ' cancellation.
            Me.Enabled = True
        End Try
    End Sub

    Private Sub CloseButton_Click(sender As System.Object, e As System.EventArgs) Handles CloseButton.Click
        Try
            If Me.ResultListView.SelectedItems.Count > 0 Then
                ' The tag holds the raw result string, without the padding spaces added to the
                ' displayed text.
                Me.SelectedIpAddress = Me.ResultListView.SelectedItems(0).Tag.ToString
            End If
            Me.Close()

        Catch ex As Exception
            ShowException(ex)
        End Try
    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        Me.BasicStatusBar1.Visible = False

        Dim currentFont = Me.ResultListView.Font
        ' The font size goes up by 1.5 (9 becomes 10.5), and the family, style and charset stay
        ' the same.
        Me.ResultListView.Font = New Font(currentFont.FontFamily, currentFont.SizeInPoints + 1.5F, currentFont.Style, currentFont.Unit, currentFont.GdiCharSet, currentFont.GdiVerticalFont)
        currentFont = Nothing
    End Sub

    Private Sub UpdateResultListView(ByVal results As String())
        Try
            Me.ResultListView.BeginUpdate()
            ' Clearing first makes each search replace the earlier results instead of adding to
            ' them.
            Me.ResultListView.Clear()

            For Each result In results
                Dim resultItemView = New ListViewItem() With { _
                    .Text = String.Format(" {0} ", result), _
                    .Tag = result, _
                    .Selected = Me.ResultListView.Items.Count < 1 _
                }
                Me.ResultListView.Items.Add(resultItemView)
            Next
        Finally
            Me.ResultListView.EndUpdate()
            Me.ResultListView.Focus()
        End Try
    End Sub
End Class
