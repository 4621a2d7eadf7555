' Starts the application, but returns at once if another process with the same name is already
' running. Unless the first argument is /nosplash, it shows the splash window for about one second
' and then closes it. It then runs the main window's message loop on this STA thread.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Threading.Thread


Imports PSC.Framework.Util
Imports Midarel.Common.Util
Imports Midarel

Friend Module Startup

    <STAThread()> _
    Sub Main()

        ' The returned list includes this process, so a count above one means another instance
        ' shares the process name.
        If Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length > 1 Then
            Return
        End If

        Dim doSplash As Boolean = True
        Dim arguments() As String = Environment.GetCommandLineArgs()


        ' Element 0 is the program path, so /nosplash is recognised only as the first user
        ' argument.
        If arguments.Length > 1 Then
            If arguments(1).Equals("/nosplash", StringComparison.InvariantCultureIgnoreCase) Then
                doSplash = False
            End If
        End If

        Dim manager = New SplashWindow()

        If doSplash Then manager.ShowSplash(GetType(SplashWindow))

        If doSplash Then
            Sleep(1 * 1000)
            manager.CloseSplash()
        End If

        Dim mainWindow = New MainWindow
        Application.Run(mainWindow)

    End Sub
End Module
