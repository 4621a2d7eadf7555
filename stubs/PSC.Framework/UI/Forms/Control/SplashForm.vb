' Stand-in for PSC.Framework.UI.Forms.Control.SplashForm (outside framework): the borderless splash of the
' programs. ShowSplash/CloseSplash show it at start-up on a UI thread of its own; shown with ShowDialog it
' is the About box, and a click in ClickableRange (when CanRollChange) opens RollDialog, the password
' dialog of secret mode: ShowDialog returns OK only when RollDialog returned OK.
Imports System.Reflection
Imports System.Threading

Namespace UI.Forms.Control

    Public Class SplashForm
        Inherits Form

        Private Const CS_DROPSHADOW As Integer = &H20000

        Private _dropShadow As Boolean
        Private _splash As Form

        Public Sub New()
            Me.FormBorderStyle = FormBorderStyle.None
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ShowInTaskbar = False
            Me.KeyPreview = True
        End Sub

        ''' <summary>True: a click inside ClickableRange opens RollDialog.</summary>
        Public Property CanRollChange As Boolean

        ''' <summary>Client area that opens RollDialog.</summary>
        Public Property ClickableRange As Rectangle

        ''' <summary>The dialog that decides the result of the About box (a password dialog).</summary>
        Public Property RollDialog As Form

        ''' <summary>True: the window casts a shadow.</summary>
        Public Property DropShadow As Boolean
            Get
                Return _dropShadow
            End Get
            Set(value As Boolean)
                _dropShadow = value
                If Me.IsHandleCreated Then Me.RecreateHandle()
            End Set
        End Property

        ''' <summary>The copyright of the program (its assembly's AssemblyCopyright).</summary>
        Public ReadOnly Property Copyright As String
            Get
                Dim attr = Me.GetType().Assembly.GetCustomAttribute(Of AssemblyCopyrightAttribute)()
                Return If(attr Is Nothing, String.Empty, attr.Copyright)
            End Get
        End Property

        ''' <summary>The version of the program, major.minor.build.</summary>
        Public ReadOnly Property Version As String
            Get
                Return Me.GetType().Assembly.GetName().Version.ToString(3)
            End Get
        End Property

        Protected Overrides ReadOnly Property CreateParams As CreateParams
            Get
                Dim params As CreateParams = MyBase.CreateParams
                If _dropShadow Then params.ClassStyle = params.ClassStyle Or CS_DROPSHADOW
                Return params
            End Get
        End Property

        ''' <summary>Shows a new splash of splashType on a UI thread of its own; returns once it is shown.</summary>
        Public Sub ShowSplash(splashType As Type)
            Dim shown As New ManualResetEvent(False)
            Dim thread As New Thread(
                Sub()
                    Try
                        Dim splash = CType(Activator.CreateInstance(splashType), Form)
                        AddHandler splash.Shown, Sub() shown.Set()
                        _splash = splash
                        Application.Run(splash)
                    Catch ex As Exception
                        System.Diagnostics.Trace.TraceError(ex.ToString())
                    Finally
                        shown.Set()
                    End Try
                End Sub)
            thread.SetApartmentState(ApartmentState.STA)
            thread.IsBackground = True
            thread.Start()
            shown.WaitOne(TimeSpan.FromSeconds(10))
        End Sub

        ''' <summary>Closes the splash shown by ShowSplash.</summary>
        Public Sub CloseSplash()
            Dim splash As Form = _splash
            _splash = Nothing
            If splash Is Nothing OrElse splash.IsDisposed Then Return
            Try
                splash.Invoke(New MethodInvoker(AddressOf splash.Close))
            Catch ex As ObjectDisposedException
            Catch ex As InvalidOperationException
            End Try
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            ' Clicks on the labels count as clicks on the form.
            AddHandler e.Control.MouseClick, AddressOf ChildMouseClick
        End Sub

        Private Sub ChildMouseClick(sender As Object, e As MouseEventArgs)
            Dim child = CType(sender, System.Windows.Forms.Control)
            ClickAt(Me.PointToClient(child.PointToScreen(e.Location)))
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            ClickAt(e.Location)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If Me.Modal AndAlso e.KeyCode = Keys.Escape Then Me.DialogResult = DialogResult.Cancel
        End Sub

        ''' <summary>The About box disposes its RollDialog with itself (the callers hand it a new dialog and keep no reference).</summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso RollDialog IsNot Nothing Then RollDialog.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>A click closes the About box; it is OK only when the click opened RollDialog and that returned OK.</summary>
        Private Sub ClickAt(point As Point)
            If Not Me.Modal Then Return
            Dim result As DialogResult = DialogResult.Cancel
            If CanRollChange AndAlso RollDialog IsNot Nothing AndAlso ClickableRange.Contains(point) Then
                If RollDialog.ShowDialog(Me) = DialogResult.OK Then result = DialogResult.OK
            End If
            Me.DialogResult = result
        End Sub

    End Class

End Namespace
