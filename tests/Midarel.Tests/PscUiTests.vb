Imports System.IO
Imports Xunit
Imports PSC.Framework.UI.Forms.Control

Public Class PscUiTests

    Private Shared Function ProgramFile(relativePath As String) As String
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(folder.FullName, "001_MidarelIT"))
            folder = folder.Parent
        Loop
        Return Path.Combine(folder.FullName, relativePath)
    End Function

    <Fact>
    Public Sub ShippedMessagesFillTheCallersPlaceholders()
        Dim it As New MessageManager With {.Resource = ProgramFile("001_MidarelIT/src/Message.xml")}
        ' ProgressDialog: remaining time (hours, minutes) and the upgraded part with its two versions.
        Assert.Equal("Remaining time: about 1 h 30 min", it.GetMessage(411, 1L, 30L))
        Assert.Equal("ROM: 1.0 -> 2.0", it.GetMessage(707, "ROM", "1.0", "2.0"))
        ' Callers that format the text themselves get it unformatted.
        Assert.Contains("{0}", it.GetMessage(410))
        Assert.Equal(String.Empty, it.GetMessage(99999))

        Dim sfc As New MessageManager With {.Resource = ProgramFile("003_MidarelSFC/src/Message.xml")}
        ' UploadWindow's ping summary: one lost reply of four.
        Assert.Contains("(25% loss)", sfc.GetMessage(1404, 4, 3, 1, 0.25))
        ' MainWindow.3 template filter for "*.xls".
        Assert.Equal("Template files (*.xls)|*.xls", sfc.GetMessage(12, "*.xls"))
    End Sub

    <Fact>
    Public Sub EveryMessageIdHasAText()
        Dim it As New MessageManager With {.Resource = ProgramFile("001_MidarelIT/src/Message.xml")}
        For Each id As Integer In [Enum].GetValues(GetType(Midarel.IT.MessageID))
            Assert.False(String.IsNullOrEmpty(it.GetMessage(id)), "IT message " & id)
        Next
        Dim sfc As New MessageManager With {.Resource = ProgramFile("003_MidarelSFC/src/Message.xml")}
        For Each id As Integer In [Enum].GetValues(GetType(Midarel.SFC.MessageID))
            Assert.False(String.IsNullOrEmpty(sfc.GetMessage(id)), "SFC message " & id)
        Next
    End Sub

    ''' <summary>The About box as the programs use it: a click in the hot area opens the password dialog.</summary>
    Private Class AboutBox
        Inherits SplashForm

        Public ClickPoint As Point

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            OnMouseClick(New MouseEventArgs(MouseButtons.Left, 1, ClickPoint.X, ClickPoint.Y, 0))
        End Sub
    End Class

    Private Shared Function ShowAbout(canRollChange As Boolean, click As Point, rollResult As DialogResult, ByRef rollShown As Boolean) As DialogResult
        Dim shown As Boolean = False
        Using roll As New Form(), about As New AboutBox()
            AddHandler roll.Shown, Sub()
                                       shown = True
                                       roll.DialogResult = rollResult
                                   End Sub
            about.CanRollChange = canRollChange
            about.ClickableRange = New Rectangle(37, 18, 18, 21)
            about.RollDialog = roll
            about.ClickPoint = click
            Dim result = about.ShowDialog()
            rollShown = shown
            Return result
        End Using
    End Function

    <Fact>
    Public Sub AboutBoxIsOkOnlyThroughTheRollDialog()
        Dim rollShown As Boolean
        Assert.Equal(DialogResult.OK, ShowAbout(True, New Point(40, 20), DialogResult.OK, rollShown))
        Assert.True(rollShown)
        Assert.Equal(DialogResult.Cancel, ShowAbout(True, New Point(40, 20), DialogResult.Cancel, rollShown))
        Assert.Equal(DialogResult.Cancel, ShowAbout(True, New Point(5, 5), DialogResult.OK, rollShown))
        Assert.False(rollShown)
        Assert.Equal(DialogResult.Cancel, ShowAbout(False, New Point(40, 20), DialogResult.OK, rollShown))
        Assert.False(rollShown)
    End Sub

    <Fact>
    Public Sub NetworkBoxKeepsTheAddressAndDropsABadField()
        Using box As New NetworkBox()
            box.Text = "192.168.0.10"
            Assert.Equal("192.168.0.10", box.Text)
            box.Text = "..."
            Assert.Equal("...", box.Text)
            ' The windows enable Ping only when IPAddress.TryParse accepts the box's text.
            box.Text = "192.168.1.300"
            Assert.Equal("192.168.1.", box.Text)
            Assert.False(System.Net.IPAddress.TryParse(box.Text, Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub ProgressDialogsHandleTheStatesTheManagersRaise()
        ' IT CommandManager raises Complete/Failure, IT ProgressDialog handles Success/Error;
        ' the Excel managers raise Completed/Sucessed/Failed/Failured, ProcessProgressDialog handles Complete/Error.
        Assert.Equal(ProcessState.Success, ProcessState.Complete)
        Assert.Equal(ProcessState.Complete, ProcessState.Sucessed)
        Assert.Equal(ProcessState.Stop, ProcessState.Completed)
        Assert.Equal(ProcessState.Error, ProcessState.Failure)
        Assert.Equal(ProcessState.Error, ProcessState.Failured)
        Assert.Equal(ProcessState.Running, ProcessState.Maximum)
        Assert.Equal(ProcessState.Cancel, ProcessState.change)
    End Sub

End Class
