Option Explicit On
Option Infer Off
Option Strict On

Imports Midarel.SFC.Entity
Imports PSC.Framework.Util
Imports PSC.Framework.Serialization

Namespace Manager
''' <summary>
''' Loads and saves the program's Parameter. Only its ProjectEntity is stored, as an XML file under
''' the app folder, named by the ProjectEntity app setting.
''' </summary>
Public Class ParameterManager

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each call builds a new Parameter and fills only ProjectEntity from disk, so other members
    ''' keep their defaults.
    ''' </summary>
    Public Function Read() As Entity.Parameter

        Dim parameter As New Entity.Parameter()
        parameter.ProjectEntity = Me.ReadProjectEntity()

        Return parameter

    End Function

    ''' <summary>
    ''' Only ProjectEntity is persisted; other Parameter members are not saved.
    ''' </summary>
    Public Sub Write(ByVal parameter As Entity.Parameter)

        Me.WriteProjectEntity(parameter.ProjectEntity)

    End Sub

#Region "Read Parameter"
    Private Function ReadProjectEntity() As ProjectEntity

        Dim projectFile As String
        ' The file name comes from the ProjectEntity app setting, so changing that setting changes
        ' where both Read and Write look.
        projectFile = String.Format("{0}\{1}", AppUtils.GetAppPath(), AppUtils.GetAppSetting("ProjectEntity"))
        Dim serializer As New XmlFileSerializer(Of ProjectEntity)()
        Dim entity As ProjectEntity = serializer.Deserialize(projectFile)
        ' When deserialization yields Nothing, a new entity is built from the older Frequency app
        ' setting.
        If entity Is Nothing Then
            'OLD
            entity = New ProjectEntity()
            ' Frequency is consulted only on this fallback path; once a project file deserializes,
            ' this setting is ignored.
            Dim frequencyString As String = AppUtils.GetAppSetting("Frequency")

            If Not String.IsNullOrEmpty(frequencyString) Then
                ' A non-numeric Frequency setting leaves Frequency at 0.
                Integer.TryParse(frequencyString, entity.Frequency)
            End If
        End If

        Return entity

    End Function
#End Region

    Private Sub WriteProjectEntity(ByVal entity As ProjectEntity)

        Dim projectFile As String
        ' This must match the path that ReadProjectEntity builds.
        projectFile = String.Format("{0}\{1}", AppUtils.GetAppPath(), AppUtils.GetAppSetting("ProjectEntity"))
        Dim serializer As New XmlFileSerializer(Of ProjectEntity)()
        serializer.Serialize(projectFile, entity)

    End Sub

End Class
End Namespace
