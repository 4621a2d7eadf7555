''' <summary>
''' The base of MidarelIT's windows: Initialize runs once on load, after the caller has set the
''' window's properties, and exceptions are shown in a message box.
''' </summary>
Public Class BaseWindow
    Inherits PSC.Framework.UI.Forms.Control.BasicForm

    ''' <summary>
    ''' True once the password of the About box was accepted; only MainWindow sets it and hands it
    ''' on to its dialogs.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property IsSecretMode As Boolean

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        Me.Initialize()
    End Sub

    ''' <summary>
    ''' Empty hook that derived windows override to run once on load.
    ''' </summary>
    Protected Overridable Sub Initialize()
    End Sub

    Protected Sub ShowApplicationException(ByVal ex As Exception)
        MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Traces the exception, then shows its message.
    ''' </summary>
    Protected Sub ShowException(ByVal ex As Exception)
        Trace.TraceError(ex.ToString())

        MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
