Imports PSC.Framework.Net.Scripts
Imports Midarel.Entity

Namespace Manager

    ''' <summary>
    ''' Runs the "Comand" steps of a script on the PC side (CommandManager hands it each such step);
    ''' it is disposed when the script run ends.
    ''' </summary>
    Public MustInherit Class AbstractProcessManager
        Implements IDisposable

        ''' <param name="arguments">The step's arguments so far (the server first).</param>
        Public MustOverride Sub Execute(ByVal server As ServerEntity, ByVal action As ActionEntity, ByVal arguments As List(Of Object))

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
