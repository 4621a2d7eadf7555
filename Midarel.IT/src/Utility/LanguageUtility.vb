Imports PSC.Framework.Util

Namespace Utility

''' <summary>
''' 言語文化設定を操作するためのプログラムを定義する為のモジュールです。
''' </summary>
Public Module LanguageUtility

    ''' <summary>
    ''' 言語識別属性を比較し、その比較結果を返します。
    ''' </summary>
    ''' <param name="x">1 番目に比較する言語識別子</param>
    ''' <param name="y">2 番目に比較する言語識別子</param>
    ''' <returns>True - 同一 ; otherwise, False.</returns>
    Public Function CompareLanguageCode(ByVal x As String, ByVal y As String) As Boolean

        ' Both codes must have text, otherwise ArgumentException is thrown naming the offending
        ' parameter.
        If Not x.HasText Then
            Throw New System.ArgumentException("比較元の言語識別氏が指定されていません。", "x")
        End If

        If Not y.HasText Then
            Throw New System.ArgumentException("比較元の言語識別氏が指定されていません。", "y")
        End If

        ' Only the part before the first "-" or "_" is compared, ignoring case, so "en-US",
        ' "EN_gb" and "en" are all equal.
        Return String.Equals(ToCompareCode(x), ToCompareCode(y), StringComparison.InvariantCultureIgnoreCase)

    End Function

    ''' <summary>
    ''' 比較可能な文字列に変換します。
    ''' </summary>
    ''' <param name="source">変換したい</param>
    Private Function ToCompareCode(ByVal source As String) As String
        ' Empty entries are removed, so "-ja" compares as "ja". A value made only of separators
        ' yields an empty array, and index 0 then throws IndexOutOfRangeException.
        Return source.Split(New String() {"-", "_"}, StringSplitOptions.RemoveEmptyEntries)(0)
    End Function

End Module

End Namespace
