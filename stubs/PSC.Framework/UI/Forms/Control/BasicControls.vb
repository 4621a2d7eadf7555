' Stand-in for the Basic* controls of PSC.Framework.UI.Forms.Control (outside framework): the Windows Forms
' controls the designers place, with the extra properties the designer files set.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports PSC.Framework.Globalization.Formatter

Namespace UI.Forms.Control

    ''' <summary>Unit in which BasicTextBox.MaxLength is counted.</summary>
    Public Enum LengthUnit
        ''' <summary>Characters (the TextBox rule).</summary>
        Character = 0
        ''' <summary>Bytes of the Japanese double-byte rule: a full-width character counts 2.</summary>
        [Byte] = 1
        ByteCount = [Byte]
        ''' <summary>Bytes of the UTF-8 form of the text.</summary>
        Octet = 2
    End Enum

    Public Class BasicButton
        Inherits Button
    End Class

    Public Class BasicCheckBox
        Inherits CheckBox
    End Class

    Public Class BasicComboBox
        Inherits ComboBox

        ''' <summary>
        ''' The item height the designers set (12) is the framework's in its owner-drawn modes only; drawn normally, the
        ''' font gives it, as in Windows Forms. Mono takes it as it is and draws no text in the shorter drop-down items.
        ''' </summary>
        Public Shadows Property ItemHeight As Integer
            Get
                Return MyBase.ItemHeight
            End Get
            Set(ByVal value As Integer)
                If DrawMode <> DrawMode.Normal Then MyBase.ItemHeight = value
            End Set
        End Property
    End Class

    Public Class BasicGroupBox
        Inherits GroupBox
    End Class

    Public Class BasicPanel
        Inherits Panel
    End Class

    Public Class BasicProgressBar
        Inherits ProgressBar
    End Class

    Public Class BasicRadioButton
        Inherits RadioButton
    End Class

    Public Class BasicStatusBar
        Inherits StatusStrip
    End Class

    Public Class BasicTabControl
        Inherits TabControl
    End Class

    ''' <summary>A label that shows Value through its CustomFormatter.</summary>
    Public Class BasicLabel
        Inherits Label

        Private _value As Object

        Public Property CustomFormatter As CustomFormatter

        Public Property DisabledBackColor As Color = Color.Empty

        Public Property DisabledForeColor As Color = Color.Empty

        ''' <summary>The value shown; setting it sets Text to the value formatted by CustomFormatter.</summary>
        <Bindable(True)>
        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(value As Object)
                _value = value
                Me.Text = FormatValue(CustomFormatter, value)
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Me.Enabled OrElse (DisabledBackColor.IsEmpty AndAlso DisabledForeColor.IsEmpty) Then
                MyBase.OnPaint(e)
                Return
            End If
            If Not DisabledBackColor.IsEmpty Then
                Using brush As New SolidBrush(DisabledBackColor)
                    e.Graphics.FillRectangle(brush, Me.ClientRectangle)
                End Using
            End If
            Dim fore As Color = If(DisabledForeColor.IsEmpty, SystemColors.GrayText, DisabledForeColor)
            TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, Me.ClientRectangle, fore, TextFormat(Me.TextAlign))
        End Sub

        Private Shared Function TextFormat(align As ContentAlignment) As TextFormatFlags
            Dim flags As TextFormatFlags = TextFormatFlags.WordBreak
            Select Case align
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    flags = flags Or TextFormatFlags.HorizontalCenter
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                    flags = flags Or TextFormatFlags.Right
            End Select
            Select Case align
                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                    flags = flags Or TextFormatFlags.VerticalCenter
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    flags = flags Or TextFormatFlags.Bottom
            End Select
            Return flags
        End Function

        ''' <summary>value as text: through FormatPattern ("{0:...}" or a format string) when one is set.</summary>
        Friend Shared Function FormatValue(formatter As CustomFormatter, value As Object) As String
            If value Is Nothing Then Return String.Empty
            Dim pattern As String = If(formatter Is Nothing, Nothing, formatter.FormatPattern)
            If String.IsNullOrEmpty(pattern) Then Return value.ToString()
            If pattern.Contains("{0") Then Return String.Format(pattern, value)
            Dim formattable = TryCast(value, IFormattable)
            If formattable Is Nothing Then Return value.ToString()
            Return formattable.ToString(pattern, Nothing)
        End Function

    End Class

    ''' <summary>A text box whose MaxLength can count bytes, that can select its text on entry and has a default value.</summary>
    Public Class BasicTextBox
        Inherits TextBox

        Private _enabledBackColor As Color = Color.Empty
        Private _enabledForeColor As Color = Color.Empty

        Public Property CustomFormatter As CustomFormatter

        ''' <summary>Default text of the box (the designers set "").</summary>
        Public Property DefaultValue As String = String.Empty

        Public Property DisabledBackColor As Color = Color.Empty

        Public Property DisabledForeColor As Color = Color.Empty

        ''' <summary>True: the whole text is selected when the box is entered.</summary>
        Public Property HighlightText As Boolean

        ''' <summary>Unit in which MaxLength is counted.</summary>
        Public Property MaxLengthUnit As LengthUnit = LengthUnit.Character

        ''' <summary>Length of text in the given unit.</summary>
        Private Shared Function MeasureLength(text As String, unit As LengthUnit) As Integer
            If String.IsNullOrEmpty(text) Then Return 0
            Select Case unit
                Case LengthUnit.Byte
                    Dim length As Integer = 0
                    For Each c As Char In text
                        ' ASCII and half-width katakana are single-byte, everything else double-byte.
                        length += If(AscW(c) < &H80 OrElse (AscW(c) >= &HFF61 AndAlso AscW(c) <= &HFF9F), 1, 2)
                    Next
                    Return length
                Case LengthUnit.Octet
                    Return System.Text.Encoding.UTF8.GetByteCount(text)
                Case Else
                    Return text.Length
            End Select
        End Function

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            ' A byte limit can be stricter than the character limit of the TextBox: cut what does not fit.
            If MaxLengthUnit <> LengthUnit.Character AndAlso Me.MaxLength > 0 AndAlso MeasureLength(Me.Text, MaxLengthUnit) > Me.MaxLength Then
                Dim cut As String = Me.Text
                Do While cut.Length > 0 AndAlso MeasureLength(cut, MaxLengthUnit) > Me.MaxLength
                    cut = cut.Substring(0, cut.Length - 1)
                Loop
                Me.Text = cut
                Me.SelectionStart = cut.Length
                Return
            End If
            MyBase.OnTextChanged(e)
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            If HighlightText Then Me.SelectAll()
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            If Not Me.Enabled Then
                _enabledBackColor = Me.BackColor
                _enabledForeColor = Me.ForeColor
                If Not DisabledBackColor.IsEmpty Then Me.BackColor = DisabledBackColor
                If Not DisabledForeColor.IsEmpty Then Me.ForeColor = DisabledForeColor
            Else
                If Not DisabledBackColor.IsEmpty AndAlso Not _enabledBackColor.IsEmpty Then Me.BackColor = _enabledBackColor
                If Not DisabledForeColor.IsEmpty AndAlso Not _enabledForeColor.IsEmpty Then Me.ForeColor = _enabledForeColor
            End If
            MyBase.OnEnabledChanged(e)
        End Sub

    End Class

    ''' <summary>A numeric box that accepts only the characters PossiblePattern allows and pages by PageIncrement.</summary>
    Public Class BasicNumericUpDown
        Inherits NumericUpDown

        Public Property CustomFormatter As CustomFormatter

        ''' <summary>Step of PageUp / PageDown.</summary>
        Public Property PageIncrement As Decimal = 10D

        ''' <summary>Regular expression one typed character must match ("[0-9]"); empty = any.</summary>
        Public Property PossiblePattern As String = String.Empty

        Public Sub New()
            ' Mono docks the text box over the spin buttons, where its right-aligned text is hidden: in front, it fills what they leave.
            Controls.OfType(Of TextBox)().First().BringToFront()
        End Sub

        ''' <summary>
        ''' Mono leaves ChangingText set when the text shown is already the value's, so the next typed text was not taken
        ''' as the user's edit and Value stayed the old one; cleared here, as the framework's box does once its text is set.
        ''' </summary>
        Protected Overrides Sub UpdateEditText()
            MyBase.UpdateEditText()
            ChangingText = False
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If Not Char.IsControl(e.KeyChar) AndAlso Not String.IsNullOrEmpty(PossiblePattern) _
                    AndAlso Not Regex.IsMatch(e.KeyChar.ToString(), PossiblePattern) Then
                e.Handled = True
                Return
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.PageUp OrElse e.KeyCode = Keys.PageDown Then
                Dim target As Decimal = Me.Value + If(e.KeyCode = Keys.PageUp, PageIncrement, -PageIncrement)
                Me.Value = Math.Max(Me.Minimum, Math.Min(Me.Maximum, target))
                e.Handled = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub

    End Class

End Namespace
