' Picks the file manager class that matches the system type of the given SystemModelDefault. It
' loads the template named by the defaults on each call and gives it, the settings and the
' equipment entity to the chosen manager. Callers work only through AbstractFileManager.
Imports Midarel.Entity
Imports Midarel.SFC.Entity

Namespace Manager
    Public Class FileManagerFactory


        ''' <summary>
        ''' 使用機器に応じたFileManagerを返します。
        ''' </summary>
        Public Function GetFileManager(ByVal systemDefault As SystemModelDefault, _
        ByVal settings As Settings, ByVal equipmentEntity As EquipmentEntity) As AbstractFileManager
            ' Templateのロード
            Dim templates As New Midarel.Manager.TemplateManager
            Dim template = templates.Load(systemDefault.GetTemplateFullPath)
            Dim manager As AbstractFileManager = Nothing

            ' Any system type without a Case here makes the method return Nothing.
            Select Case systemDefault.SystemType
                Case SystemTypes.MultiLocal, SystemTypes.DualLocal
                    manager = New TouchScreenFileManager(settings, equipmentEntity, template)

                Case SystemTypes.ConventionalMonoBlock, _
                     SystemTypes.ConventionalLocal, _
                     SystemTypes.ConventionalMini, _
                     SystemTypes.ConventionalLyt

                    manager = New CompliantFileManager(settings, equipmentEntity, template)

                Case SystemTypes.Web
                    manager = New WebBasedFileManager(settings, equipmentEntity, template)

                Case SystemTypes.Bacnet
                    manager = New BACnetFileManager(settings, equipmentEntity, template)

                Case SystemTypes.ChillerRemote
                    manager = New ChillerRemoteFileManager(settings, equipmentEntity, template)

                Case SystemTypes.MultiRemote
                    manager = New MultiRemoteFileManager(settings, equipmentEntity, template)

                Case SystemTypes.WifiControl
                    manager = New WifiControlFileManager(settings, equipmentEntity, template)
            End Select

            Return manager
        End Function

    End Class
End Namespace
