Imports System.Xml.Serialization
Imports PSC.Framework.Net.Scripts

Namespace Entity

    ''' <summary>
    ''' The script document (app setting "Script"): per device (system type and server type) the
    ''' scripts of its jobs and the folders of its truncate groups. A device without ServerType
    ''' (Undefined) serves every server type of its system that has no device of its own.
    ''' </summary>
    <XmlRoot("Command")>
    Public Class Command

        <XmlElement("Device")>
        Public Property Devices As New List(Of DeviceEntity)()

        ''' <summary>The device for systemType and serverType.</summary>
        ''' <exception cref="ApplicationException">The script has no such device.</exception>
        Public Function GetDevice(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes) As DeviceEntity
            Dim device As DeviceEntity = Devices.Find(Function(item) item.SystemType = systemType AndAlso item.ServerType = serverType)
            If device Is Nothing Then
                device = Devices.Find(Function(item) item.SystemType = systemType AndAlso item.ServerType = ServerTypes.Undefined)
            End If
            If device Is Nothing Then
                Throw New ApplicationException(String.Format("The script has no device {0} {1}.", systemType, serverType))
            End If
            Return device
        End Function

    End Class

    ''' <summary>The scripts and truncate groups of one device kind.</summary>
    <XmlType("Device")>
    Public Class DeviceEntity

        <XmlAttribute()>
        Public Property SystemType As SystemTypes

        <XmlAttribute()>
        Public Property ServerType As ServerTypes

        <XmlElement("Script")>
        Public Property Scripts As New List(Of Global.Midarel.Entity.ScriptCollection)()

        ''' <summary>The folders each truncate group deletes on this device.</summary>
        <XmlElement("Truncate")>
        Public Property TruncateCollection As New Global.Midarel.Entity.TruncateCollection()

        ''' <summary>The script of the job operation (an OperationTypes value).</summary>
        ''' <exception cref="ApplicationException">The device has no script for operation.</exception>
        Public Function ScriptCollection(ByVal operation As Integer) As Global.Midarel.Entity.ScriptCollection
            Dim script As Global.Midarel.Entity.ScriptCollection = Scripts.Find(Function(item) CInt(item.Operation) = operation)
            If script Is Nothing Then
                Throw New ApplicationException(String.Format("The script of {0} {1} has no job {2}.", SystemType, ServerType, CType(operation, OperationTypes)))
            End If
            Return script
        End Function

    End Class

    ''' <summary>The steps of one job of a device.</summary>
    <XmlType("Script")>
    Public Class ScriptCollection

        <XmlAttribute()>
        Public Property Operation As OperationTypes

        <XmlElement("Action")>
        Public Property ActionCollection As New ActionCollection()

    End Class

    ''' <summary>The folders one truncate group deletes: Name is a ";" list, a trailing "*" also deletes sub-folders.</summary>
    <XmlType("Truncate")>
    Public Class TruncateEntity

        <XmlAttribute()>
        Public Property Group As TruncateGroup

        <XmlAttribute()>
        Public Property Name As String

    End Class

    ''' <summary>The truncate groups of a device.</summary>
    Public Class TruncateCollection
        Inherits List(Of TruncateEntity)

        ''' <summary>The entry of group (a TruncateGroup), or Nothing when the device has none.</summary>
        Public Function GetEntity(ByVal group As Object) As TruncateEntity
            Dim value As TruncateGroup = CType(group, TruncateGroup)
            Return Me.Find(Function(item) item.Group = value)
        End Function

    End Class

End Namespace
