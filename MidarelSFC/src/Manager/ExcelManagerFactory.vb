' Picks the Excel manager class that matches the system type of the given SystemModelDefault. It
' passes the message manager, the defaults and the parameter to that class, and callers use the
' result only through AbstractExcelManager.
Imports Midarel.SFC.Entity
Imports PSC.Framework.UI.Forms.Control

Namespace Manager
    Public Class ExcelManagerFactory

        ''' <summary>
        ''' 使用機器に応じたExcelManagerを返します。
        ''' </summary>
        Public Function GetExcelManager(ByVal message As MessageManager, _
          ByVal systemDefault As SystemModelDefault, _
          ByVal parameter As Parameter) As AbstractExcelManager
            ' Templateのロード
            Dim templates As New Midarel.Manager.TemplateManager
            ' The template is loaded from the defaults' template path on every call.
            Dim template = templates.Load(systemDefault.GetTemplateFullPath)
            Dim manager As AbstractExcelManager = Nothing

            ' Types with no Case here, such as Web or ChillerRemote, leave manager as Nothing, so
            ' callers must check the result before use.
            Select Case systemDefault.SystemType
                Case SystemTypes.MultiLocal, SystemTypes.DualLocal
                    manager = New TouchScreenExcelManager(message, systemDefault, parameter)

                Case SystemTypes.ConventionalMonoBlock, _
                     SystemTypes.ConventionalLocal, _
                     SystemTypes.ConventionalMini, _
                     SystemTypes.ConventionalLyt
                    manager = New CompliantExcelManager(message, systemDefault, parameter)

                Case SystemTypes.Bacnet
                    manager = New BACnetExcelManager(message, systemDefault, parameter)

                Case SystemTypes.MultiRemote
                    manager = New MultiRemoteExcelManager(message, systemDefault, parameter)

                Case SystemTypes.WifiControl
                    manager = New WifiControlExcelManager(message, systemDefault, parameter)

            End Select

            Return manager
        End Function

    End Class
End Namespace
