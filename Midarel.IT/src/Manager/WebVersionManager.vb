' Reads web version text from a stream and copies the parsed version and release onto a
' ServerEntity. Parsing fills two instance fields first, so SetWebInformation assigns them only
' after GetWebInformation returns.
Imports System.IO
Imports Midarel.Entity

Namespace Manager
Public Class WebVersionManager

	Private _webVersion As String
	Private _webRelease As DateTime

	Public Sub New()
		_webVersion = String.Empty
		_webRelease = DateTime.MinValue
	End Sub

	Public Sub SetWebInformation(ByVal server As ServerEntity, ByVal stream As Stream)
		GetWebInformation(stream)
		server.WebVersion = _webVersion
		server.WebRelease = _webRelease
	End Sub

	Private Sub GetWebInformation(ByVal stream As Stream)
		If stream Is Nothing Then Throw New ArgumentNullException("stream")

		Using reader As New StreamReader(stream)
			' Every non-blank line overwrites both fields, so the last such line wins.
			Do Until reader.EndOfStream
				Dim line As String = reader.ReadLine().Trim()
				If String.IsNullOrEmpty(line) Then Continue Do
				Dim words As String() = line.Split(" "c)
				_webVersion = words(0).Trim()
				' The second word, stripped of spaces and parentheses, gets a 20 prefix to form a
				' four-digit year. If there is no second word or the parse fails, TryParse leaves
				' MinValue.
				Dim releaseDate As String = If(words.Length <= 1, String.Empty, "20" & words(1).Trim(" "c, "("c, ")"c))
				Dim date_ As DateTime
				DateTime.TryParse(releaseDate, System.Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, date_)
				_webRelease = date_
			Loop
		End Using
	End Sub

End Class
End Namespace
