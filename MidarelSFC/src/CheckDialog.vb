' Wraps a dialog with a message label and a checkbox: callers set both texts before showing it,
' then read back whether the box was ticked.
Option Strict On
Option Explicit On
Option Infer Off

Imports PSC.Framework.UI.Forms

Public Class CheckDialog

    Public ReadOnly Property IsExecute() As Boolean
        Get
            Return chkExecute.Checked
        End Get
    End Property

    Public WriteOnly Property NotificationMessage() As String
        Set(ByVal value As String)
            lblMessage.Text = value
        End Set
    End Property

    Public WriteOnly Property ProcessMessage() As String
        Set(ByVal value As String)
            chkExecute.Text = value
        End Set
    End Property

    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' Runs after the base initialization, so the dialog ends up showing no status bar.
        Me.BasicStatusBar1.Visible = False
    End Sub

End Class
