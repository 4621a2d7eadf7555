Imports System.IO
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Xunit

''' <summary>
''' MidarelSFC's Tool > data convert for the Touch screen and Web system types, run in the
''' program's domain with its shipped data files (models, BMS list, templates).
''' </summary>
<Collection("controller stand-in")>
Public Class SfcSystemFamilyTests

    Public Class FamilyDriver
        Inherits MidarelSFCTests.Driver

        ''' <summary>Tool > data convert of a new file of the source model into the destination model; returns the converted file's "type,server,model no".</summary>
        Public Function Convert(ByVal folder As String, ByVal type As Midarel.SystemTypes, ByVal source As Integer, ByVal destination As Integer) As String
            Dim models As SystemModelNameEntity = New CorrespondenceModelManager().Read()
            Dim sourceModel As CorrespondenceModel = models.GetCorrespondenceModel(type, source)
            Dim settings As New Midarel.Entity.Settings(type) With {.ServerType = sourceModel.TargetServerType, .SystemModelNo = source}
            Dim sourceFile As String = Path.Combine(folder, "source.set")
            Call New SettingManager().Write(sourceFile, settings)
            Dim parameter As Parameter = New ParameterManager().Read()
            Dim destinationFile As String = Path.Combine(folder, "destination.set")
            Call New Midarel.SFC.Controller.ConvertController(parameter).Convert(sourceFile, sourceModel, destinationFile, models.GetCorrespondenceModel(type, destination))
            Dim converted As Midarel.Entity.Settings = New SettingManager().Read(destinationFile)
            Return String.Join(",", converted.SystemType, converted.ServerType, converted.SystemModelNo)
        End Function

    End Class

    ' Tool > data convert: a file of one model becomes a file of the other model of its type, both
    ' ways; a model without the Source bit is refused.
    <Fact>
    Public Sub DataConvertTurnsTheFileIntoTheOtherModel()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "sfc-convert-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        MidarelSFCTests.WithProgram(
            Sub(program As FamilyDriver)
                Assert.Equal("MultiLocal,WhmTouchScreen,2", program.Convert(folder, Midarel.SystemTypes.MultiLocal, 1, 2))
                Assert.Equal("Web,Undefined,1", program.Convert(folder, Midarel.SystemTypes.Web, 2, 1))
                Assert.ThrowsAny(Of ArgumentException)(Sub() program.Convert(folder, Midarel.SystemTypes.DualLocal, 1, 1))
            End Sub)
        Directory.Delete(folder, True)
    End Sub

End Class
