' Stand-in for PSC.Framework.Util.StringUtils (outside framework, also called as Midarel.Common.Util.StringUtils): text helpers of the scripts and the setting sheets.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Util

    Public Module StringUtils

        ''' <summary>The characters a name may not hold when no other set is given.</summary>
        Private Const DefaultExclusionString As String = "\/:;*?""'&<>|,#"

        ''' <summary>True when value holds at least one character other than white space.</summary>
        <Extension()>
        Public Function HasText(value As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(value)
        End Function

        ''' <summary>Letters counting like spreadsheet columns: 1 = "A", 26 = "Z", 27 = "AA".</summary>
        Public Function ToAlphabet(number As Integer) As String
            Dim result As New StringBuilder()
            Do While number > 0
                number -= 1
                result.Insert(0, ChrW(AscW("A"c) + number Mod 26))
                number \= 26
            Loop
            Return result.ToString()
        End Function

        ''' <summary>
        ''' The words of a script request, split at white space; text in double quotes is one word
        ''' (without the quotes).
        ''' </summary>
        Public Function SplitData(value As String) As String()
            Dim words As New List(Of String)
            If value Is Nothing Then Return words.ToArray()
            For Each m As Match In Regex.Matches(value, """([^""]*)""|(\S+)")
                words.Add(If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value))
            Next
            Return words.ToArray()
        End Function

        ''' <summary>
        ''' Adds one to the number at the end of value, keeping its width ("U09" gives "U10",
        ''' "U99" gives "U100"); a value that ends in no digit gets "1" appended.
        ''' </summary>
        Public Function IncrementString(value As String) As String
            If value Is Nothing Then value = String.Empty
            Dim start As Integer = value.Length
            Do While start > 0 AndAlso Char.IsDigit(value(start - 1)) AndAlso value(start - 1) <= "9"c
                start -= 1
            Loop
            If start = value.Length Then Return value & "1"
            Dim digits As Char() = value.Substring(start).ToCharArray()
            For i As Integer = digits.Length - 1 To 0 Step -1
                If digits(i) <> "9"c Then
                    digits(i) = ChrW(AscW(digits(i)) + 1)
                    Return value.Substring(0, start) & New String(digits)
                End If
                digits(i) = "0"c
            Next
            Return value.Substring(0, start) & "1" & New String(digits)
        End Function

        ''' <summary>True when value holds one of the characters a name may not hold.</summary>
        Public Function HasExclusionCharacter(value As String) As Boolean
            Return HasExclusionCharacter(DefaultExclusionString, value)
        End Function

        ''' <summary>True when value holds one of the characters of exclusionString.</summary>
        Public Function HasExclusionCharacter(exclusionString As String, value As String) As Boolean
            If String.IsNullOrEmpty(value) OrElse String.IsNullOrEmpty(exclusionString) Then Return False
            Return value.IndexOfAny(exclusionString.ToCharArray()) >= 0
        End Function

        ''' <summary>The serial number in a file name: the last run of digits before the extension ("" when none).</summary>
        Public Function GetSerialString(name As String) As String
            Dim m As Match = Regex.Match(IO.Path.GetFileNameWithoutExtension(If(name, String.Empty)), "(\d+)\D*$")
            Return If(m.Success, m.Groups(1).Value, String.Empty)
        End Function

    End Module

End Namespace
