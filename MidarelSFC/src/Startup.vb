' Entry point that quits if another instance is running, shows the splash while parameters, the
' model master and sheet settings load, then passes them to MainWindow and runs it as the message
' loop.
Imports System.Threading

Module Startup

    <STAThread()> _
    Public Sub Main()
        ' The count includes this process, so more than one means another instance exists.
        If System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            Exit Sub
        End If
        ' スプラッシュ表示
        Dim splash As SplashWindow = New SplashWindow()
        splash.ShowSplash(GetType(Midarel.SFC.SplashWindow))

        ' パラメータの読込み
        Dim frmParameterManager As Manager.ParameterManager = New Manager.ParameterManager()
        Dim parameter As Entity.Parameter = frmParameterManager.Read()

        ' 対応型式マスタ読込み
        Dim cmm As Manager.CorrespondenceModelManager = New Manager.CorrespondenceModelManager()
        parameter.SystemModelNameEntity = cmm.Read()

        'シート設定読込み
        Dim sheetsettingmanager As New Manager.SheetSettingManager
        Dim sheetsetting As Entity.SheetSetting = sheetsettingmanager.GetSheetSetting

        ' Keeps the splash up one more second after loading.
        Thread.Sleep(1000)
        ' スプラッシュクローズ
        splash.CloseSplash()

        Dim frmMain As MainWindow = New MainWindow()
        frmMain.Parameter = parameter
        frmMain.SheetSetting = sheetsetting
        Application.Run(frmMain)
    End Sub

End Module
