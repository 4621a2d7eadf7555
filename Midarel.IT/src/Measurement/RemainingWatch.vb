' Estimates the remaining time of a job from elapsed time and progress. Callers set WholeValue to
' the total amount of work and Value to the amount done, start the watch, and read
' EstimatedMilliseconds. Setting either value and each timer tick raise Updated, marshalled
' through SynchronizingObject when one is set.
Imports System.Timers

Namespace Measurement
    ''' <summary>
    ''' 所要時間を算出する(実験コード)
    ''' TimeSpanがInt64(≒UInt64)で秒未満まで表す必要がある点に注意
    ''' </summary>
    Public Class RemainingWatch
        Private _synchronizingObject As System.ComponentModel.ISynchronizeInvoke
        Private _value As Decimal
        Private _wholeValue As Decimal
        Private _stopwatch As New Stopwatch
        Private _timer As Timer
        Private ReadOnly _tickLock As New Object
        ''' <summary>
        ''' Backing delegate for the custom Updated event; Nothing means there are no subscribers.
        ''' </summary>
        Private _updated As EventHandler

        Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
            Get
                Return _synchronizingObject
            End Get
            Set(ByVal value As System.ComponentModel.ISynchronizeInvoke)
                _synchronizingObject = value
            End Set
        End Property

        Property Value() As Decimal
            Get
                Return _value
            End Get
            Set(ByVal value As Decimal)
                Me._value = value
                OnUpdated(EventArgs.Empty)
            End Set
        End Property

        Property WholeValue() As Decimal
            Get
                Return _wholeValue
            End Get
            Set(ByVal value As Decimal)
                Me._wholeValue = value
                OnUpdated(EventArgs.Empty)
            End Set
        End Property

        ReadOnly Property EstimatedMilliseconds() As Long
            Get
                If _value = 0 Then Return -1
                ' Scales elapsed time by the ratio of remaining work to completed work: after 2000
                ' ms with 25 of 100 done, 2000 / 25 * 75 gives 6000 ms. Returns -1 while nothing
                ' is done, which avoids dividing by zero.
                Return CLng(_stopwatch.ElapsedMilliseconds / _value * (_wholeValue - _value))
            End Get
        End Property

        Protected Sub Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs)
            ' System.Timers.Timer raises Elapsed on pool threads, so ticks can overlap; TryEnter
            ' drops a tick that arrives while an earlier one is still being handled, instead of
            ' queueing it.
            If Not System.Threading.Monitor.TryEnter(_tickLock) Then Exit Sub
            Try
                OnUpdated(e)
            Finally
                System.Threading.Monitor.Exit(_tickLock)
            End Try
        End Sub

        Public Custom Event Updated As EventHandler
            AddHandler(ByVal value As EventHandler)
                _updated = CType([Delegate].Combine(_updated, value), EventHandler)
            End AddHandler
            RemoveHandler(ByVal value As EventHandler)
                _updated = CType([Delegate].Remove(_updated, value), EventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
                If _updated IsNot Nothing Then
                    _updated.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        Public Sub New(ByVal interval As Double)
            Me._stopwatch = New Stopwatch
            ' The interval is in milliseconds, as System.Timers.Timer expects; the timer is
            ' created stopped and only Start enables it.
            Me._timer = New Timer(interval)
            AddHandler _timer.Elapsed, AddressOf Elapsed
        End Sub

        Public Sub Start()
            ' Each part starts only if it is idle, so calling Start again does not restart
            ' anything, and elapsed time keeps accumulating across Stop and Start.
            If _timer.Enabled = False Then Me._timer.Start()
            If _stopwatch.IsRunning = False Then Me._stopwatch.Start()
        End Sub

        Public Sub [Stop]()
            Me._timer.Stop()
            Me._stopwatch.Stop()
        End Sub

        Public Overloads Sub Reset()
            ' Clears only the stopwatch; the timer, Value and WholeValue keep their state, so the
            ' estimate starts again from zero elapsed time.
            Me._stopwatch.Reset()
        End Sub

        Protected Sub OnUpdated(ByVal e As EventArgs)
            If _updated Is Nothing Then Exit Sub
            If _synchronizingObject IsNot Nothing Then
                ' ISynchronizeInvoke.Invoke runs the handlers on the synchronizing object's thread
                ' and blocks until they finish, which keeps UI subscribers on their own thread.
                _synchronizingObject.Invoke(_updated, New Object() {Me, e})
            Else
                Me._updated.Invoke(Me, e)
            End If
        End Sub
    End Class
End Namespace
