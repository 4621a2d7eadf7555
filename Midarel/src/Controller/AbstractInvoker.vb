Imports System.ComponentModel
Imports System.Reflection
Imports PSC.Framework.Net.Scripts
Imports PSC.Framework.UI.Forms.Control
Imports Midarel.Attribute
Imports Midarel.Entity
Imports Midarel.Net.Scripts

Namespace Controller

    ''' <summary>
    ''' Base of the invokers that run the named steps of a script. A step is a method of the derived
    ''' class (private ones too) tagged &lt;InvokeAttribute(name)&gt; that takes the step's arguments
    ''' as one Object(). The steps report through the events; with a SynchronizingObject the
    ''' handlers run on its thread (status, action and cancel events wait for the handler, the
    ''' process state is posted).
    ''' </summary>
    Public MustInherit Class AbstractInvoker

        Private _steps As Dictionary(Of String, MethodInfo)

        Public Event StatusChanged As StatusChangedEventHandler
        Public Event ActionExecution As ActionExecutionEventHandler
        Public Event ProcessStateChanged As ProcessStateChangedEventHandler
        ''' <summary>Raised before a cancelable part of a step; a handler sets Cancel to stop the step.</summary>
        Public Event ActionExecuting As ActionCancelEventHandler

        Public Property SynchronizingObject As ISynchronizeInvoke

        ''' <summary>Reads what the steps need (the derived invoker reads its script).</summary>
        Public Overridable Sub Load()
        End Sub

        ''' <summary>Runs the step tagged name with args.</summary>
        ''' <exception cref="MissingMethodException">No step has that name.</exception>
        Public Sub Invoke(ByVal name As Object, ByVal args As Object())
            Dim method As MethodInfo = Nothing
            If Not GetSteps().TryGetValue(CStr(name), method) Then
                Throw New MissingMethodException(String.Format("{0} has no step ""{1}"".", Me.GetType().Name, name))
            End If
            Try
                method.Invoke(Me, New Object() {args})
            Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
                Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            End Try
        End Sub

        Private Function GetSteps() As Dictionary(Of String, MethodInfo)
            If _steps Is Nothing Then
                Dim steps As New Dictionary(Of String, MethodInfo)(StringComparer.Ordinal)
                Dim type As Type = Me.GetType()
                ' The most derived declaration of a name wins.
                While type IsNot Nothing AndAlso type IsNot GetType(AbstractInvoker)
                    For Each method As MethodInfo In type.GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                        For Each tag As InvokeAttribute In method.GetCustomAttributes(GetType(InvokeAttribute), False)
                            If Not steps.ContainsKey(tag.Name) Then steps.Add(tag.Name, method)
                        Next
                    Next
                    type = type.BaseType
                End While
                _steps = steps
            End If
            Return _steps
        End Function

        Protected Sub OnStatusChanged(ByVal status As Integer, ByVal server As ServerEntity, Optional ByVal ex As Exception = Nothing)
            Dim handler As StatusChangedEventHandler = StatusChangedEvent
            If handler IsNot Nothing Then
                Dim e As New StatusChangedEventArgs(status, server, ex)
                If Not Marshal(handler, e, True) Then handler(Me, e)
            End If
        End Sub

        Protected Sub OnActionExecution(ByVal server As ServerEntity, ByVal action As ActionEntity, ByVal ex As Exception)
            Dim handler As ActionExecutionEventHandler = ActionExecutionEvent
            If handler IsNot Nothing Then
                Dim e As New ActionExecutionEventArgs(server, action, ex)
                If Not Marshal(handler, e, True) Then handler(Me, e)
            End If
        End Sub

        Protected Sub OnProcessStateChange(ByVal state As ProcessState, Optional ByVal message As String = Nothing)
            RaiseProcessState(New ProcessStateChangedEventArgs(state, message))
        End Sub

        Protected Sub OnProcessStateChange(ByVal state As ProcessState, ByVal ex As Exception)
            RaiseProcessState(New ProcessStateChangedEventArgs(state, ex))
        End Sub

        Private Sub RaiseProcessState(ByVal e As ProcessStateChangedEventArgs)
            Dim handler As ProcessStateChangedEventHandler = ProcessStateChangedEvent
            If handler IsNot Nothing Then
                If Not Marshal(handler, e, False) Then handler(Me, e)
            End If
        End Sub

        ''' <summary>Asks the ActionExecuting listeners; cancel.Cancel holds their answer afterwards.</summary>
        Protected Sub OnActionExecuting(ByVal cancel As ActionCancelEventArgs)
            Dim handler As ActionCancelEventHandler = ActionExecutingEvent
            If handler IsNot Nothing Then
                If Not Marshal(handler, cancel, True) Then handler(Me, cancel)
            End If
        End Sub

        ''' <summary>Hands the call to the SynchronizingObject's thread when that is needed; False: call it here.</summary>
        Private Function Marshal(ByVal handler As [Delegate], ByVal e As EventArgs, ByVal wait As Boolean) As Boolean
            Dim target As ISynchronizeInvoke = SynchronizingObject
            If target Is Nothing OrElse Not target.InvokeRequired Then
                Return False
            End If
            If wait Then
                target.Invoke(handler, New Object() {Me, e})
            Else
                target.BeginInvoke(handler, New Object() {Me, e})
            End If
            Return True
        End Function

    End Class

End Namespace
