''' <summary>
''' Lets the user choose how many units to copy, capped so the current count plus the copy never
''' exceeds the maximum. Callers set NowUnitCount and MaxUnitCount, and Initialize then sets the
''' numeric control's maximum to their difference, so the properties must be set before Initialize
''' runs. OK stores the chosen value in CopyUnitCount and sets DialogResult.OK, and Cancel closes
''' without touching CopyUnitCount.
''' </summary>
Public Class UnitCopyDialog

    Private _nowUnitCount As Integer = 0

    Public Property NowUnitCount As Integer
        Get
            Return _nowUnitCount
        End Get
        Set(ByVal value As Integer)
            _nowUnitCount = value
        End Set
    End Property

    Private _maxUnitCount As Integer = 64

    Public Property MaxUnitCount As Integer
        Get
            Return _maxUnitCount
        End Get
        Set(ByVal value As Integer)
            _maxUnitCount = value
        End Set
    End Property

    Private _copyUnitCount As Integer = 0

    Public ReadOnly Property CopyUnitCount As Integer
        Get
            Return _copyUnitCount
        End Get
    End Property

    Private Sub nudUnitCount_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles nudUnitCount.KeyDown

        If e.KeyCode = Keys.Enter Then
            ' Moving focus off the numeric control first lets it commit the typed text into Value
            ' before the click handler reads it.
            Me.btnOK.Focus()
            btnOK.PerformClick()
        End If

    End Sub

    Private Sub nudUnitCount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudUnitCount.TextChanged

        Dim value As Integer = 0
        ' Typed text can exceed Maximum before the control validates it, so it is clamped here;
        ' with Maximum 54, typing 99 resets the text to 54.
        If Integer.TryParse(nudUnitCount.Text, value) Then
            If value > nudUnitCount.Maximum Then
                nudUnitCount.Text = nudUnitCount.Maximum.ToString()
            End If
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try
            _copyUnitCount = Convert.ToInt32(nudUnitCount.Value)
            ' Setting DialogResult is what tells the caller the value in CopyUnitCount is valid.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MyBase.ShowException(ex)
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    Protected Overrides Sub Initialize()
        MyBase.Initialize()

        ' With the default maximum 64 and 10 units already present, at most 54 units can be
        ' copied.
        nudUnitCount.Maximum = _maxUnitCount - _nowUnitCount

    End Sub

End Class
