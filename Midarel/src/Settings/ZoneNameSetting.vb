Namespace Entity

    ''' <summary>
    ''' The name lists of the zone sheet: floors, tenants, areas and monthly report tenants.
    ''' </summary>
    Public Class ZoneNameSetting
        Public Property FloorNames As New FloorNameCollection
        Public Property TenantNames As New TenantNameCollection
        Public Property AreaNames As New AreaNameCollection
        Public Property MonthlyReportTenants As New MonthlyReportTenantCollection
    End Class

    ''' <summary>
    ''' One name of a name list; units refer to it by its number.
    ''' </summary>
    Public Class ZoneNameEntity

        Public Sub New()
        End Sub

        Public Sub New(ByVal no As Integer)
            Me.No = no
        End Sub

        Public Property No As Integer
        Public Property Name As String = String.Empty
        ''' <summary>Number of the monthly report tenant the name belongs to.</summary>
        Public Property MonthlyReportTenantNo As Integer
        Public Property TallyClassification As Integer
        Public Property ListDisplayValidity As ListDisplays = ListDisplays.Displayed

        Public Function Clone() As ZoneNameEntity
            Return DirectCast(Me.MemberwiseClone(), ZoneNameEntity)
        End Function

    End Class

    Public Class ZoneNameCollection
        Inherits List(Of ZoneNameEntity)

        ''' <summary>The name with the number, or Nothing.</summary>
        Public Function GetEntity(ByVal no As Integer) As ZoneNameEntity
            Return Me.Find(Function(x) x.No = no)
        End Function

        ''' <summary>The name text with the number; empty when there is none.</summary>
        Public Function GetZoneName(ByVal no As Integer) As String
            Dim entity As ZoneNameEntity = Me.GetEntity(no)
            Return If(entity Is Nothing, String.Empty, entity.Name)
        End Function

        ''' <summary>All name texts in list order.</summary>
        Public Function GetZoneNames() As IEnumerable(Of String)
            Return Me.ConvertAll(Function(x) x.Name)
        End Function

    End Class

    Public Class FloorNameCollection
        Inherits ZoneNameCollection
    End Class

    Public Class TenantNameCollection
        Inherits ZoneNameCollection
    End Class

    Public Class AreaNameCollection
        Inherits ZoneNameCollection
    End Class

    Public Class MonthlyReportTenantCollection
        Inherits ZoneNameCollection
    End Class

End Namespace
