Option Strict On
Option Explicit On

Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports PSC.Framework
Imports PSC.Framework.UI.Forms.Control
Imports PSC.Framework.Common.Component
Imports PSC.Framework.Util

Public Class SplashWindow
    Inherits SplashForm

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        ' 背景画像を設定する。
        Dim fileName As String = String.Format("{0}\image\splash.png", AppUtils.GetAppPath())

        If File.Exists(fileName) Then
            ' Copying into a new Bitmap lets the loaded image, and its hold on the file, be
            ' released at once.
            Using loaded As Image = Image.FromFile(fileName)
                Me.BackgroundImage = New Bitmap(loaded)
            End Using
        End If

        CopyrightLabel.Text = Copyright.Replace(".", "." & vbCrLf)
        VersionLabel.Text = String.Format("Version {0}", Version)

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' OEM先ごとの当たり判定の位置関係。
    ''' </summary>
    Public Sub SetClickableRange()

        Dim areaName As String = AppUtils.GetAppSetting("AreaName")
        ' Default設定(MULTI用)
        Dim range As Rectangle = New Rectangle(32, 16, 16, 20)

        ' Cases are tested in order, so the Nothing case runs before any Equals call on a null
        ' name. Both that case and unrecognised names keep the default rectangle (x 32, y 16,
        ' width 16, height 20).
        Select Case True

            Case areaName Is Nothing

            Case areaName.Equals("MULTI", StringComparison.OrdinalIgnoreCase)
                ' MULTI用銀色エリア設定
                range = New Rectangle(37, 18, 18, 21)

            Case areaName.Equals("NORTHAMERICA", StringComparison.OrdinalIgnoreCase)
                range = New Rectangle(33, 19, 12, 14)

        End Select

        ClickableRange = range

    End Sub

End Class
