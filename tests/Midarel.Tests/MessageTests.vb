Imports System.IO
Imports Xunit
Imports PSC.Framework.UI.Forms.Control

Public Class MessageTests

    ''' <summary>
    ''' Climbs from the test output folder, one parent at a time, until it reaches the folder that
    ''' holds the MidarelIT directory, and resolves relativePath from there.
    ''' </summary>
    Private Shared Function ProgramFile(relativePath As String) As String
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(folder.FullName, "MidarelIT"))
            folder = folder.Parent
        Loop
        Return Path.Combine(folder.FullName, relativePath)
    End Function

    <Fact>
    Public Sub EveryMessageIdHasAText()
        Dim it As New MessageManager With {.Resource = ProgramFile("MidarelIT/src/Message.xml")}
        ' Each value of both MessageID enums must have a non-empty text in its own program's
        ' Message.xml; the failure message names the program and the id that has none.
        For Each id As Integer In [Enum].GetValues(GetType(Midarel.IT.MessageID))
            Assert.False(String.IsNullOrEmpty(it.GetMessage(id)), "IT message " & id)
        Next
        Dim sfc As New MessageManager With {.Resource = ProgramFile("MidarelSFC/src/Message.xml")}
        For Each id As Integer In [Enum].GetValues(GetType(Midarel.SFC.MessageID))
            Assert.False(String.IsNullOrEmpty(sfc.GetMessage(id)), "SFC message " & id)
        Next
    End Sub

End Class
