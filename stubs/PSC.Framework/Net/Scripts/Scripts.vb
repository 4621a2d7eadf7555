' Stand-in for PSC.Framework.Net.Scripts (outside framework): the steps of a device script (XML-serializable, read from the plain .xml script file), their errors and events.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Net.Scripts

    ''' <summary>The service a script step uses.</summary>
    Public Enum Service
        None
        Ping
        FTP
        Telnet
        ''' <summary>Runs a command of the process manager.</summary>
        Comand
        ''' <summary>Hands the open clients to the invoker.</summary>
        Internal
        Handler
        ''' <summary>Reported for each file or folder deleted.</summary>
        del
        TruncateDirectory
    End Enum

    ''' <summary>Marks the step that closes a block of steps (a skipped block ends there).</summary>
    Public Enum Block
        None
        EndFile
        GroupEnd
    End Enum

    ''' <summary>One step of a script; in the script file an element whose attributes are the fields.</summary>
    <Serializable()>
    Public Class ActionEntity

        <XmlAttribute()>
        Public Property Service As Service
        ''' <summary>The command text (verb and arguments).</summary>
        <XmlAttribute()>
        Public Property Request As String
        ''' <summary>The expected reply.</summary>
        <XmlAttribute()>
        Public Property Response As String
        ''' <summary>Extra attempts after the first one.</summary>
        <XmlAttribute(), DefaultValue(0)>
        Public Property Retry As Integer
        <XmlAttribute(), DefaultValue(False)>
        Public Property IgnoreException As Boolean
        ''' <summary>The invoker step run after the service.</summary>
        <XmlAttribute()>
        Public Property Identifier As String
        ''' <summary>Key of the progress message shown when the step starts.</summary>
        <XmlAttribute()>
        Public Property Progress As String
        <XmlAttribute(), DefaultValue(GetType(Block), "None")>
        Public Property Block As Block

        Public Function Clone() As ActionEntity
            Return CType(Me.MemberwiseClone(), ActionEntity)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("{0} {1}", Service, Request)
        End Function

    End Class

    ''' <summary>The steps of a script, in order.</summary>
    <Serializable()>
    Public Class ActionCollection
        Inherits Collection(Of ActionEntity)
    End Class

    ''' <summary>A script step failed.</summary>
    <Serializable()>
    Public Class ScriptException
        Inherits Exception

        Public Sub New(action As ActionEntity)
            Me.New(action, Nothing)
        End Sub

        Public Sub New(action As ActionEntity, innerException As Exception)
            MyBase.New(String.Format("The script step failed: {0}", action), innerException)
            Me.Action = action
        End Sub

        Public ReadOnly Property Action As ActionEntity

    End Class

    ''' <summary>A step has run on a device (exception = its failure, or Nothing).</summary>
    Public Class ActionExecutionEventArgs
        Inherits EventArgs

        Public Sub New(device As INetDevice, action As ActionEntity, exception As Exception)
            Me.Device = device
            Me.Action = action
            Me.Exception = exception
        End Sub

        Public ReadOnly Property Device As INetDevice
        Public ReadOnly Property Action As ActionEntity
        Public ReadOnly Property Exception As Exception

    End Class

    Public Delegate Sub ActionExecutionEventHandler(sender As Object, e As ActionExecutionEventArgs)

    ''' <summary>The status of a device has changed (eventType = the caller's event code).</summary>
    Public Class StatusChangedEventArgs
        Inherits EventArgs

        Public Sub New(eventType As Integer, device As INetDevice, exception As Exception)
            Me.EventType = eventType
            Me.Device = device
            Me.Exception = exception
        End Sub

        Public ReadOnly Property EventType As Integer
        Public ReadOnly Property Device As INetDevice
        Public ReadOnly Property Exception As Exception

    End Class

    Public Delegate Sub StatusChangedEventHandler(sender As Object, e As StatusChangedEventArgs)

End Namespace
