' Stand-in for PSC.Framework.UI.Forms.Control.MessageManager (outside framework): the numbered message texts
' of a program, read from its message file, and the message boxes that show them.
'
' The message file is XML next to the program (Message.xml, or Message.<culture>.xml when that exists):
'   <Messages>
'     <Message id="101" kind="Question">Do you want to exit?</Message>
'   </Messages>
' kind (Information, Warning, Error, Question) gives the icon of Show(id); the text may hold {0}, {1}...
Imports System.Configuration
Imports System.IO
Imports System.Xml.Linq

Namespace UI.Forms.Control

    Public Class MessageManager

        Private Class Entry
            Public Text As String
            Public Kind As String
        End Class

        Private Shared ReadOnly _files As New Dictionary(Of String, Dictionary(Of Integer, Entry))(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Where the texts come from: Nothing = the program's message file; a String = the path of a message file.</summary>
        Public Property Resource As Object

        ''' <summary>The text of message id with {0}, {1}... filled from args; "" for an id that has no text.</summary>
        Public Function GetMessage(id As Integer, ParamArray args As Object()) As String
            Dim entry As Entry = Nothing
            If Not Load().TryGetValue(id, entry) Then Return String.Empty
            ' Without arguments the text is returned as it is: some callers format it themselves.
            If args Is Nothing OrElse args.Length = 0 Then Return entry.Text
            Return String.Format(entry.Text, args)
        End Function

        ''' <summary>Shows message id with an OK button and the icon of its kind.</summary>
        Public Function Show(id As Integer) As DialogResult
            Dim entry As Entry = Nothing
            Dim kind As String = If(Load().TryGetValue(id, entry), entry.Kind, Nothing)
            Dim icon As MessageBoxIcon = MessageBoxIcon.Information
            Select Case kind
                Case "Warning" : icon = MessageBoxIcon.Warning
                Case "Error" : icon = MessageBoxIcon.Error
                Case "Question" : icon = MessageBoxIcon.Question
            End Select
            Return Show(id, MessageBoxButtons.OK, icon)
        End Function

        ''' <summary>Shows message id in a message box over the active window; returns the button pressed.</summary>
        Public Function Show(id As Integer, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Dim owner As Form = Form.ActiveForm
            Dim caption As String = If(owner IsNot Nothing AndAlso owner.Text.Length > 0, owner.Text, Application.ProductName)
            Return MessageBox.Show(owner, GetMessage(id), caption, buttons, icon)
        End Function

        Private Function Load() As Dictionary(Of Integer, Entry)
            Dim path As String = TryCast(Resource, String)
            If String.IsNullOrEmpty(path) Then path = DefaultFile()
            SyncLock _files
                Dim entries As Dictionary(Of Integer, Entry) = Nothing
                If _files.TryGetValue(path, entries) Then Return entries
                entries = New Dictionary(Of Integer, Entry)
                If File.Exists(path) Then
                    For Each element As XElement In XDocument.Load(path).Root.Elements("Message")
                        entries(CInt(element.Attribute("id"))) = New Entry With {
                            .Text = element.Value,
                            .Kind = CStr(element.Attribute("kind"))}
                    Next
                End If
                _files(path) = entries
                Return entries
            End SyncLock
        End Function

        ''' <summary>Message.&lt;culture&gt;.xml in the program folder when it exists, else Message.xml.</summary>
        Private Shared Function DefaultFile() As String
            Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
            Dim localized As String = System.IO.Path.Combine(folder, String.Format("Message.{0}.xml", CultureName()))
            If File.Exists(localized) Then Return localized
            Return System.IO.Path.Combine(folder, "Message.xml")
        End Function

        ''' <summary>
        ''' The culture of the UI ("en", "ja"): the app setting Culture, whose second "\" segment is the
        ''' culture folder (Data\en\...; the programs' AppConfigManager rewrites it) or which is the name
        ''' itself; without it the culture of the machine.
        ''' </summary>
        Friend Shared Function CultureName() As String
            Dim setting As String = ConfigurationManager.AppSettings("Culture")
            If Not String.IsNullOrEmpty(setting) Then
                Dim segments As String() = setting.Split("\"c)
                If segments.Length > 2 Then Return segments(1)
                If segments.Length = 1 Then Return setting
            End If
            Return System.Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName
        End Function

    End Class

End Namespace
