Imports System.IO
Imports Xunit

''' <summary>
''' The device jobs of the systems besides Unicenter and ITZ, one job of each group of MainWindow's
''' rules, started from the window as the operator starts them (its menu or Execute, the warning
''' ticked and confirmed, the folder named with "Specify Folder Name") and run through
''' MainWindow.Execute and the progress dialog against the controller stand-in.
''' </summary>
<Collection("controller stand-in")>
Public Class MidarelITSystemTests

    <Fact>
    Public Sub EachSystemGroupRunsAJobFromTheWindow()
        MidarelITDeviceTests.ResetDisk()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "midarel-it-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        MidarelITTests.WithWindow(
            Sub(window)
                Dim complete As String = window.Message(405)
                window.TickFolderName(folder)
                Dim run = Sub(system As SystemTypes, item As String)
                              window.Choose(system)
                              window.Click(item)
                              Assert.Equal(complete, window.Messages.Last())
                          End Sub

                ' V2ActiveControl2: Tool > Full Backup, the trend sub-folder's file included.
                run(SystemTypes.V2ActiveControl2, "ToolFullBackupToolStripMenuItem")
                Using zip As New Midarel.Entity.ZipStream(Path.Combine(folder, "backup.zip"), "midarel")
                    Assert.True(zip.Exists("data/trend/202401/trend_01.csv"))
                End Using
                ' Siserver / DigitalControl: Tool > download into the folder.
                run(SystemTypes.DigitalControl, "ToolDownloadToolStripMenuItem")
                Assert.True(File.Exists(Path.Combine(folder, "data", "history", "20240101", "history.log")))
                ' Harris: Execute, "Delete only Setting Files".
                run(SystemTypes.Harris, "ExecuteToolStripButton")
                Assert.Empty(MidarelITDeviceTests.Names("/data/setting"))
                Assert.NotEmpty(MidarelITDeviceTests.Names("/data/schedule"))
                ' V2Unicenter: Execute, "Delete specific data" (its boxes: schedule, alarm, report, layout, trend).
                window.DeleteSpecificData()
                run(SystemTypes.V2Unicenter, "ExecuteToolStripButton")
                Assert.Empty(MidarelITDeviceTests.Names("/data/schedule"))
                Assert.Empty(MidarelITDeviceTests.Names("/wwwroot/layout"))
                Assert.Empty(MidarelITDeviceTests.Names("/data/trend"))
                ' Trigen: Tool > Initialize System, its model deleting the trend files too.
                MidarelITDeviceTests.ResetDisk()
                run(SystemTypes.Trigen, "ToolInitializeSystemToolStripMenuItem")
                Assert.Empty(MidarelITDeviceTests.Names("/data/trend"))
                Assert.Empty(MidarelITDeviceTests.Names("/data/history"))
                Assert.NotEmpty(MidarelITDeviceTests.Names("/data/icon"))
                ' Compliant / ActiveControl2 / Unicenter: ActiveControl2's Initialize System, with
                ' the SiServer group of its server.
                MidarelITDeviceTests.ResetDisk()
                run(SystemTypes.ActiveControl2, "ToolInitializeSystemToolStripMenuItem")
                Assert.Empty(MidarelITDeviceTests.Names("/data/icon"))
                Assert.Empty(MidarelITDeviceTests.Names("/data/searchlog"))
                Assert.Equal({"point.def", "system.def"}, MidarelITDeviceTests.Names("/data/setting"))
            End Sub)
    End Sub

End Class
