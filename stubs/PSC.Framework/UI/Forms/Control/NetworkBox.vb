' Stand-in for PSC.Framework.UI.Forms.Control.NetworkBox (outside framework): an IPv4 address box of four
' number fields. Text is the dotted address ("192.168.0.1"; empty fields stay empty, "..." when all are),
' FieldChanged is raised when a field changes (typed or set through Text), keys typed in a field reach the box's KeyDown.
Imports System.ComponentModel

Namespace UI.Forms.Control

    Public Class NetworkBoxFieldChangedEventArgs
        Inherits EventArgs
    End Class

    Public Class NetworkBox
        Inherits UserControl

        Private ReadOnly _fields(3) As TextBox
        Private ReadOnly _dots(2) As Label
        Private _allowInternalTab As Boolean
        Private _autoHeight As Boolean = True
        Private _settingText As Boolean

        ''' <summary>Raised when the text of one of the four fields changes.</summary>
        Public Event FieldChanged As EventHandler(Of NetworkBoxFieldChangedEventArgs)

        Public Sub New()
            Me.SuspendLayout()
            For i As Integer = 0 To 3
                Dim field As New TextBox With {
                    .BorderStyle = BorderStyle.None,
                    .MaxLength = 3,
                    .TextAlign = HorizontalAlignment.Center,
                    .TabStop = (i = 0),
                    .Tag = i}
                AddHandler field.KeyPress, AddressOf Field_KeyPress
                AddHandler field.KeyDown, AddressOf Field_KeyDown
                AddHandler field.TextChanged, AddressOf Field_TextChanged
                _fields(i) = field
                Me.Controls.Add(field)
                If i < 3 Then
                    _dots(i) = New Label With {.Text = ".", .AutoSize = False, .TextAlign = ContentAlignment.MiddleCenter}
                    Me.Controls.Add(_dots(i))
                End If
            Next
            Me.BorderStyle = BorderStyle.Fixed3D
            Me.BackColor = SystemColors.Window
            Me.Size = New Size(120, 20)
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>The dotted address of the four fields.</summary>
        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
        Public Overrides Property Text As String
            Get
                Return String.Join(".", _fields.Select(Function(f) f.Text))
            End Get
            Set(value As String)
                ' A part that is not a number from 0 to 255 leaves its field empty.
                Dim parts As String() = If(value, String.Empty).Split("."c)
                Dim before As String = Me.Text
                _settingText = True
                Try
                    For i As Integer = 0 To 3
                        Dim number As Integer
                        Dim part As String = If(i < parts.Length, parts(i).Trim(), String.Empty)
                        _fields(i).Text = If(part.Length <= 3 AndAlso Integer.TryParse(part, number) AndAlso number >= 0 AndAlso number <= 255, number.ToString(), String.Empty)
                    Next
                Finally
                    _settingText = False
                End Try
                ' A text set from code that changes a field raises FieldChanged once, as an edit does:
                ' the windows' FieldChanged handlers keep their Ping buttons in step with the address.
                If Me.Text <> before Then OnFieldChanged(New NetworkBoxFieldChangedEventArgs())
                OnTextChanged(EventArgs.Empty)
            End Set
        End Property

        ''' <summary>True: Tab moves from field to field; False: Tab leaves the box.</summary>
        Public Property AllowInternalTab As Boolean
            Get
                Return _allowInternalTab
            End Get
            Set(value As Boolean)
                _allowInternalTab = value
                For i As Integer = 1 To 3
                    _fields(i).TabStop = value
                Next
            End Set
        End Property

        ''' <summary>True: the height follows the font.</summary>
        Public Property AutoHeight As Boolean
            Get
                Return _autoHeight
            End Get
            Set(value As Boolean)
                _autoHeight = value
                If value Then Me.Height = PreferredFieldHeight()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _fields(0).ReadOnly
            End Get
            Set(value As Boolean)
                For Each field As TextBox In _fields
                    field.ReadOnly = value
                Next
            End Set
        End Property

        Protected Overridable Sub OnFieldChanged(e As NetworkBoxFieldChangedEventArgs)
            RaiseEvent FieldChanged(Me, e)
        End Sub

        Private Function PreferredFieldHeight() As Integer
            Return _fields(0).PreferredHeight + (Me.Height - Me.ClientSize.Height) + 2
        End Function

        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            If _autoHeight AndAlso _fields(0) IsNot Nothing Then height = PreferredFieldHeight()
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            If _autoHeight Then Me.Height = PreferredFieldHeight()
        End Sub

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            For Each field As TextBox In _fields
                field.BackColor = Me.BackColor
            Next
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If _fields(0) Is Nothing Then Return
            Dim area As Rectangle = Me.ClientRectangle
            Dim dotWidth As Integer = 6
            Dim fieldWidth As Integer = Math.Max(1, (area.Width - 3 * dotWidth) \ 4)
            Dim top As Integer = Math.Max(0, (area.Height - _fields(0).PreferredHeight) \ 2)
            Dim x As Integer = area.Left
            For i As Integer = 0 To 3
                _fields(i).SetBounds(x, top, fieldWidth, _fields(i).PreferredHeight)
                x += fieldWidth
                If i < 3 Then
                    _dots(i).SetBounds(x, 0, dotWidth, area.Height)
                    x += dotWidth
                End If
            Next
        End Sub

        Private Sub Field_KeyPress(sender As Object, e As KeyPressEventArgs)
            Dim field = CType(sender, TextBox)
            Dim index = CInt(field.Tag)
            If e.KeyChar = "."c OrElse e.KeyChar = " "c Then
                ' The separator moves on to the next field.
                e.Handled = True
                If index < 3 AndAlso field.Text.Length > 0 AndAlso field.SelectionLength = 0 Then FocusField(index + 1, True)
            ElseIf e.KeyChar = ChrW(Keys.Back) AndAlso field.SelectionStart = 0 AndAlso field.SelectionLength = 0 AndAlso index > 0 Then
                e.Handled = True
                FocusField(index - 1, False)
            ElseIf Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
                e.Handled = True
            End If
        End Sub

        Private Sub Field_KeyDown(sender As Object, e As KeyEventArgs)
            Dim field = CType(sender, TextBox)
            Dim index = CInt(field.Tag)
            If e.KeyCode = Keys.Right AndAlso index < 3 AndAlso field.SelectionStart = field.TextLength Then
                FocusField(index + 1, True) : e.Handled = True
            ElseIf e.KeyCode = Keys.Left AndAlso index > 0 AndAlso field.SelectionStart = 0 Then
                FocusField(index - 1, False) : e.Handled = True
            End If
            OnKeyDown(e)
        End Sub

        Private Sub Field_TextChanged(sender As Object, e As EventArgs)
            If _settingText Then Return
            Dim field = CType(sender, TextBox)
            Dim index = CInt(field.Tag)
            Dim number As Integer
            If Integer.TryParse(field.Text, number) AndAlso number > 255 Then
                ' Values above 255 are cut to 255, like the Windows address box.
                field.Text = "255"
                field.SelectionStart = field.TextLength
                Return
            End If
            OnFieldChanged(New NetworkBoxFieldChangedEventArgs())
            OnTextChanged(EventArgs.Empty)
            If field.Focused AndAlso field.TextLength = 3 AndAlso field.SelectionStart = 3 AndAlso index < 3 Then FocusField(index + 1, True)
        End Sub

        Private Sub FocusField(index As Integer, atStart As Boolean)
            Dim field As TextBox = _fields(index)
            field.Focus()
            If atStart Then field.SelectAll() Else field.SelectionStart = field.TextLength
        End Sub

    End Class

End Namespace
