Partial Public Class SplashWindow
    Inherits PSC.Framework.UI.Forms.Control.SplashForm


    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        Dim imagePath As String = String.Format("{0}\image\splash.png", PSC.Framework.Util.AppUtils.GetAppPath())
        ' The image is optional; if the file is missing, the designer background stays.
        If (System.IO.File.Exists(imagePath) = True) Then
            Using loaded As Image = Image.FromFile(imagePath)
                Me.BackgroundImage = New Bitmap(loaded)
            End Using
        End If
        ' Breaks the line after each period: "A. B" shows as "A." and " B" on two lines.
        Me.CopyrightLabel.Text = Me.Copyright.Replace(".", "." & vbCrLf)
        Me.VersionLabel.Text = String.Format("Version {0}", Me.Version)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

    Public Sub SetClickableRange()
        Dim areaName As String = PSC.Framework.Util.AppUtils.GetAppSetting("AreaName")
        Dim range As Rectangle = New Rectangle(32, 16, 16, 20)
        Select Case True
            ' Must stay first so Equals is never called on Nothing; unset or unmatched names keep
            ' the default range.
            Case areaName Is Nothing
            Case areaName.Equals("MULTI", StringComparison.OrdinalIgnoreCase)
                range = New Rectangle(37, 18, 18, 21)
            Case areaName.Equals("NORTHAMERICA", StringComparison.OrdinalIgnoreCase)
                range = New Rectangle(33, 19, 12, 14)
        End Select
        Me.ClickableRange = range
    End Sub

End Class
