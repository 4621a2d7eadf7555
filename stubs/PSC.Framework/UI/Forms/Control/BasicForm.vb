' Stand-in for PSC.Framework.UI.Forms.Control.BasicForm, PositionManager and ControlManager (outside
' framework): the base form of the programs' windows, with its messages, culture and saved position.
Imports System.ComponentModel
Imports System.IO
Imports PSC.Framework.Globalization.Localizer

Namespace UI.Forms.Control

    Public Class BasicForm
        Inherits Form

        Private Const CS_NOCLOSE As Integer = &H200

        Private _messageManager As New MessageManager()
        Private _closeBox As Boolean = True
        Private _cultureEntity As CultureEntity
        Private _positionManager As PositionManager

        ''' <summary>The messages the window shows.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property MessageManager As MessageManager
            Get
                Return _messageManager
            End Get
            Set(value As MessageManager)
                _messageManager = value
            End Set
        End Property

        ''' <summary>The culture of the UI; Name is "en", "ja", ...</summary>
        <Browsable(False)>
        Public ReadOnly Property CultureEntity As CultureEntity
            Get
                If _cultureEntity Is Nothing Then
                    _cultureEntity = New CultureEntity With {.Name = MessageManager.CultureName()}
                End If
                Return _cultureEntity
            End Get
        End Property

        ''' <summary>True: the window's position and size are restored on load and saved on close.</summary>
        Public Property SavePosition As Boolean

        ''' <summary>False: the close button of the title bar is disabled.</summary>
        Public Property CloseBox As Boolean
            Get
                Return _closeBox
            End Get
            Set(value As Boolean)
                _closeBox = value
                If Me.IsHandleCreated Then Me.RecreateHandle()
            End Set
        End Property

        Protected Overrides ReadOnly Property CreateParams As CreateParams
            Get
                Dim params As CreateParams = MyBase.CreateParams
                If Not _closeBox Then params.ClassStyle = params.ClassStyle Or CS_NOCLOSE
                Return params
            End Get
        End Property

        ''' <summary>True: the status bars of a sizable window show their sizing grip.</summary>
        Public Property AutoSizingGrip As Boolean

        <Browsable(False)>
        Public ReadOnly Property PositionManager As PositionManager
            Get
                If _positionManager Is Nothing Then _positionManager = New PositionManager(Me)
                Return _positionManager
            End Get
        End Property

        ''' <summary>Every control of the window, children of children included.</summary>
        <Browsable(False)>
        Public ReadOnly Property ChildControls As List(Of System.Windows.Forms.Control)
            Get
                Dim result As New List(Of System.Windows.Forms.Control)
                AddChildren(Me, result)
                Return result
            End Get
        End Property

        Private Shared Sub AddChildren(parent As System.Windows.Forms.Control, result As List(Of System.Windows.Forms.Control))
            For Each child As System.Windows.Forms.Control In parent.Controls
                result.Add(child)
                AddChildren(child, result)
            Next
        End Sub

        ''' <summary>Activates the window and brings it in front of the others.</summary>
        Public Sub BringToForeground()
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
            Me.TopMost = True
            Me.TopMost = False
            Me.BringToFront()
            Me.Activate()
        End Sub

        ''' <summary>Applies the style of the window: the sizing grips of its status bars.</summary>
        Protected Sub LoadStyle()
            Dim sizable As Boolean = Me.FormBorderStyle = FormBorderStyle.Sizable OrElse Me.FormBorderStyle = FormBorderStyle.SizableToolWindow
            For Each child As System.Windows.Forms.Control In ChildControls
                Dim bar = TryCast(child, StatusStrip)
                If bar IsNot Nothing Then bar.SizingGrip = AutoSizingGrip AndAlso sizable
            Next
        End Sub

        ''' <summary>Applies the window's lists of the culture file and the texts of its resources in its culture to its controls.</summary>
        Protected Sub LoadResource()
            LoadLists()
            Dim culture As System.Globalization.CultureInfo
            Try
                culture = System.Globalization.CultureInfo.GetCultureInfo(CultureEntity.Name)
            Catch ex As System.Globalization.CultureNotFoundException
                Return
            End Try
            Dim resources As New ComponentResourceManager(Me.GetType())
            For Each child As System.Windows.Forms.Control In ChildControls
                If String.IsNullOrEmpty(child.Name) Then Continue For
                Dim text As String = Nothing
                Try
                    text = resources.GetString(child.Name & ".Text", culture)
                Catch ex As System.Resources.MissingManifestResourceException
                    Return
                End Try
                If text IsNot Nothing Then child.Text = text
            Next
        End Sub

        ''' <summary>
        ''' Fills the list controls of the window with the localized lists of the culture file (the XML
        ''' file that the app setting Culture names, relative to the program folder):
        '''   &lt;Culture Name="en"&gt;&lt;Window Name="form name"&gt;&lt;List Control="control name"&gt;
        '''     &lt;Item Value="130"&gt;text&lt;/Item&gt;...
        ''' Each list becomes the control's DataSource, a List(Of ResourceItem) with Int32 values shown by
        ''' their Content (SelectedValue is the Value).
        ''' </summary>
        Private Sub LoadLists()
            Dim setting As String = System.Configuration.ConfigurationManager.AppSettings("Culture")
            If String.IsNullOrEmpty(setting) Then Return
            Dim file As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, setting.Replace("\"c, Path.DirectorySeparatorChar))
            If Not System.IO.File.Exists(file) Then Return
            Dim window As XElement = XDocument.Load(file).Root.Elements("Window").FirstOrDefault(Function(w) CStr(w.Attribute("Name")) = Me.Name)
            If window Is Nothing Then Return
            Dim controls As List(Of System.Windows.Forms.Control) = ChildControls
            For Each list As XElement In window.Elements("List")
                Dim box = TryCast(controls.Find(Function(c) c.Name = CStr(list.Attribute("Control"))), ListControl)
                If box Is Nothing Then Continue For
                Dim items As New List(Of ResourceItem)
                For Each item As XElement In list.Elements("Item")
                    items.Add(New ResourceItem With {.Value = CInt(item.Attribute("Value")), .Content = item.Value})
                Next
                box.DisplayMember = "Content"
                box.ValueMember = "Value"
                box.DataSource = items
            Next
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            Try
                LoadLists()
                LoadStyle()
                If SavePosition Then PositionManager.Load()
            Catch ex As Exception
                System.Diagnostics.Trace.TraceError(ex.ToString())
            End Try
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>Under Mono an auto-sized tool strip panel keeps the height of one row: once shown, it takes the height of its rows.</summary>
        Protected Overrides Sub OnShown(e As EventArgs)
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                For Each panel In ChildControls.OfType(Of ToolStripPanel)()
                    panel.AutoSize = False
                Next
            End If
            MyBase.OnShown(e)
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            ' Windows set SavePosition to False while closing minimized, so it is read here, after FormClosing.
            If SavePosition Then
                Try
                    PositionManager.Save()
                Catch ex As Exception
                    System.Diagnostics.Trace.TraceError(ex.ToString())
                End Try
            End If
            MyBase.OnFormClosed(e)
        End Sub

    End Class

    ''' <summary>Saves and restores the bounds and state of a form, one small text file per form name.</summary>
    Public Class PositionManager

        Private ReadOnly _form As Form

        Public Sub New(form As Form)
            _form = form
        End Sub

        Private ReadOnly Property FilePath As String
            Get
                Dim program As String = Path.GetFileNameWithoutExtension(If(System.Reflection.Assembly.GetEntryAssembly(), _form.GetType().Assembly).Location)
                Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), program, "Position")
                Return Path.Combine(folder, If(String.IsNullOrEmpty(_form.Name), _form.GetType().Name, _form.Name) & ".txt")
            End Get
        End Property

        ''' <summary>Restores the saved bounds and state, if any and if they are on a screen.</summary>
        Public Sub Load()
            If Not File.Exists(FilePath) Then Return
            Dim parts As String() = File.ReadAllText(FilePath).Trim().Split(","c)
            If parts.Length <> 5 Then Return
            Dim bounds As New Rectangle(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)), CInt(parts(3)))
            If Not Screen.AllScreens.Any(Function(s) s.WorkingArea.IntersectsWith(bounds)) Then Return
            _form.StartPosition = FormStartPosition.Manual
            If _form.FormBorderStyle = FormBorderStyle.Sizable OrElse _form.FormBorderStyle = FormBorderStyle.SizableToolWindow Then
                _form.Bounds = bounds
            Else
                _form.Location = bounds.Location
            End If
            If CInt(parts(4)) = FormWindowState.Maximized Then _form.WindowState = FormWindowState.Maximized
        End Sub

        ''' <summary>Saves the normal bounds and the state of the form.</summary>
        Public Sub Save()
            Dim bounds As Rectangle = If(_form.WindowState = FormWindowState.Normal, _form.Bounds, _form.RestoreBounds)
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath))
            File.WriteAllText(FilePath, String.Format("{0},{1},{2},{3},{4}", bounds.X, bounds.Y, bounds.Width, bounds.Height, CInt(_form.WindowState)))
        End Sub

    End Class

    ''' <summary>Collects the texts of a set of controls into a resource (a dictionary name to text).</summary>
    Public Class ControlManager

        Private ReadOnly _controls As List(Of System.Windows.Forms.Control)

        Public Sub New(controls As List(Of System.Windows.Forms.Control))
            _controls = controls
        End Sub

        ''' <summary>Where Save stores the texts: an IDictionary (control name to text); anything else is left alone.</summary>
        Public Property Resource As Object

        Public Sub Save()
            Dim target = TryCast(Resource, IDictionary)
            If target Is Nothing Then Return
            For Each control As System.Windows.Forms.Control In _controls
                If Not String.IsNullOrEmpty(control.Name) Then target(control.Name) = control.Text
            Next
        End Sub

    End Class

End Namespace
