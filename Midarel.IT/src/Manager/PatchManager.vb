' Reads a plain text list of patched versions from a file whose path comes from the application
' setting named Patch, resolved against the application folder. Load must run before Contains,
' which otherwise throws InvalidOperationException, and each call to Load rebuilds the list from
' the file.
Imports System.IO
Imports PSC.Framework.Util

Namespace Manager

    ''' <summary>パッチファイルを取扱う者</summary>
    Public Class PatchManager

        Private _path As String
        Private _version As List(Of String)

        Public Sub New()
            _path = Path.Combine(AppUtils.GetAppPath, AppUtils.GetAppSetting("Patch"))
        End Sub

        ''' <summary>パッチファイルを読込</summary>
        Public Sub Load()
            _version = New List(Of String)
            Using fileStream As New FileStream(_path, FileMode.Open, FileAccess.Read)
                Using r As New StreamReader(fileStream)
                    While r.EndOfStream = False
                        ' Lines are trimmed first, so blank lines, and lines that start with a
                        ' semicolon after leading spaces, are skipped as comments; every other
                        ' line is kept whole as one version entry.
                        Dim line As String = r.ReadLine.Trim
                        If String.IsNullOrEmpty(line) Then Continue While
                        If line.StartsWith(";") Then Continue While
                        _version.Add(line)
                    End While
                End Using
            End Using
        End Sub

        ''' <summary>パッチに含まれるバージョンか検証</summary>
        ''' <param name="version">Version</param>
        ''' <returns>パッチが適用されている場合True</returns>
        Public Function Contains(ByVal version As String) As Boolean
            If _version Is Nothing Then Throw New InvalidOperationException()
            For Each v As String In _version
                ' Matching ignores case but not spaces around the argument, since only the file
                ' lines are trimmed.
                If v.Equals(version, StringComparison.InvariantCultureIgnoreCase) Then Return True
            Next
            Return False
        End Function


    End Class

End Namespace
