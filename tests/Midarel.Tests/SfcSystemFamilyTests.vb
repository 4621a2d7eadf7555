Imports System.IO
Imports GrapeCity.Win.ElTabelleSheet
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Xunit

''' <summary>
''' MidarelSFC's Touch screen, Compliant and Web system types (issue 17), run in the program's
''' domain with its shipped data files (models, BMS list, templates).
''' </summary>
<Collection("controller stand-in")>
Public Class SfcSystemFamilyTests

    Public Class FamilyDriver
        Inherits MidarelSFCTests.Driver

        ''' <summary>
        ''' Types the text into the project name row of the system sheet and into the unit name of an
        ''' outdoor unit added as Operation > 室外機 > 新規作成 does, its model chosen by a click on its model name and OK in
        ''' the model dialog, then writes the DEF files of the editor's file manager into folder as DEF output does.
        ''' </summary>
        Public Sub EditAndOutput(ByVal text As String, ByVal folder As String)
            Dim window = Editor()
            Dim system As Sheet = Part(Of Sheet)(window, "shtSystem")
            ' These types' system rows start hidden (the layout of issue 22); the row is shown to be typed into.
            system.Rows(Midarel.SFC.SystemSettingRows.ProjectName).Hidden = False
            system.ActivePosition = New Position(0, Midarel.SFC.SystemSettingRows.ProjectName)
            system.EditState = True
            system.ActiveCell.Text = text
            system.EditState = False
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
            window.GetType().GetMethod("tsbOutdoorNew_Click", flags).Invoke(window, {Nothing, EventArgs.Empty})
            Using ok As New Timer With {.Interval = 50, .Enabled = True}
                AddHandler ok.Tick, Sub() Application.OpenForms.OfType(Of Midarel.SFC.OutdoorModelSelectDialog)().ToList().ForEach(Sub(dialog) Part(Of Button)(dialog, "btnOK").PerformClick())
                window.GetType().GetMethod("shtOutdoor_CellClick", flags).Invoke(window, {Nothing, New ClickEventArgs(Midarel.SFC.OutdoorSettingColumns.ModelName, 0)})
            End Using
            window.Settings.OutdoorSettings(0).FileWrite = Midarel.Permissions.Granted
            Dim outdoor As Sheet = Part(Of Sheet)(window, "shtOutdoor")
            outdoor.ActivePosition = New Position(Midarel.SFC.OutdoorSettingColumns.UnitName, 0)
            outdoor.EditState = True
            outdoor.ActiveCell.Text = text
            outdoor.EditState = False
            Application.DoEvents()
            Dim manager As AbstractFileManager = New FileManagerFactory().GetFileManager(window.SystemDefault, window.Settings, window.Parameter.EquipmentEntity)
            manager.OutputVersion = New OutputVersionEntity With {.SystemName = "try"}
            manager.OutputFiles(folder)
        End Sub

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

    ' New settings of each family -> a value typed into the system sheet and the outdoor sheet ->
    ' DEF output writes it into the family's setting and outdoor files (the shipped templates).
    <Theory>
    <InlineData(Midarel.SystemTypes.ConventionalLocal, "SETTING.DEF", "OUTDOOR.DEF")>
    <InlineData(Midarel.SystemTypes.Web, "SETTING.CSV", "OUTDOOR.CSV")>
    Public Sub DefOutputHoldsTheValuesTypedIntoTheSheets(ByVal type As Midarel.SystemTypes, ByVal settingFile As String, ByVal outdoorFile As String)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "sfc-family-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        MidarelSFCTests.WithProgram(
            Sub(program As FamilyDriver)
                Try
                    program.Choice = type
                    program.Start()
                    program.CreateNew()
                    program.EditAndOutput("Tower", folder)
                Finally
                    program.Quit()
                End Try
            End Sub)
        Assert.Contains("Tower", File.ReadAllText(Path.Combine(folder, settingFile)))
        Assert.StartsWith("Tower,Outdoor 10HP", File.ReadAllText(Path.Combine(folder, outdoorFile)))
        Directory.Delete(folder, True)
    End Sub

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
