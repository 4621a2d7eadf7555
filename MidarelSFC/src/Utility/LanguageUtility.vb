' Decides whether two language codes share the same primary part, ignoring case and any region
' after "-" or "_".
Imports PSC.Framework.Util

Namespace Utility
Public Module LanguageUtility
    Public Function CompareLanguageCode(ByVal x As String, ByVal y As String) As Boolean
        If Not StringUtils.HasText(x) Then
            Throw New ArgumentException("比較元の言語識別氏が指定されていません。", "x")
        End If
        If Not StringUtils.HasText(y) Then
            Throw New ArgumentException("比較元の言語識別氏が指定されていません。", "y")
        End If

        ' Example: "en-US" and "EN_gb" both reduce to "en" and compare equal.
        Return StringComparer.InvariantCultureIgnoreCase.Equals(ToCompareCode(x), ToCompareCode(y))
    End Function

    Private Function ToCompareCode(ByVal source As String) As String
        Dim sourceCode As String = source
        Dim splitChars As String() = New String() {"-", "_"}
        ' Empty entries are dropped, so a leading separator is skipped: "-fr" yields "fr".
        Dim splitted As String() = sourceCode.Split(splitChars, StringSplitOptions.RemoveEmptyEntries)
        Return splitted(0)
    End Function


End Module
End Namespace
