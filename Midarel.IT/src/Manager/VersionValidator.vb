' Checks that a server and an upgrade package describe compatible software, throwing
' ApplicationException at the first mismatch. Validate checks the language first and then four
' version strings in a fixed order. Each version pair is compared either on its leading part or,
' when majorOnly is False, as an exact match.
Imports Midarel.Entity

Namespace Manager
    ''' <summary>Version情報をValidateする</summary>
    Public Module VersionValidator
        ''' <summary>情報をValidateする</summary>
        ''' <param name="server">Server</param>
        ''' <param name="zipVersion">Zip</param>
        ''' <param name="majorOnly">MajorVersion以降のVersionは比較しない場合True</param>
        Public Sub Validate(ByVal server As ServerEntity, ByVal zipVersion As ServerEntity, Optional majorOnly As Boolean = True)
            ValidateLanguage(server, zipVersion)
            ValicateVersionString(server.Version, zipVersion.Version, majorOnly)
            ValicateVersionString(server.UIVersion, zipVersion.UIVersion, majorOnly)
            ValicateVersionString(server.WebVersion, zipVersion.WebVersion, majorOnly)
            ValicateVersionString(server.EMVersion, zipVersion.EMVersion, majorOnly)
        End Sub


        ''' <summary>Routerを除く2800シリーズの言語コードをValidateする</summary>
        ''' <param name="server">Server</param>
        ''' <param name="zipVersion">Zip</param>
        Private Sub ValidateLanguage(ByVal server As ServerEntity, ByVal zipVersion As ServerEntity)
            ' Language codes are compared only for Amtc systems whose server type is not ROUTER, and
            ' the comparison ignores case.
            If server.SystemType = SystemTypes.Amtc AndAlso server.ServerType <> ServerTypes.ROUTER Then
                ' The server's language is the instance the comparison is called on, so the server
                ' entity must carry a language; a Nothing package language counts as a mismatch.
                If server.Language.Equals(zipVersion.Language, StringComparison.InvariantCultureIgnoreCase) = False Then
                    Throw New ApplicationException(String.Format("言語Versionが一致しない。 Server:{0} - Zip:{1}", server.Language, zipVersion.Language))
                End If
            End If
        End Sub

        ''' <summary>Versionをvalidateする</summary>
        ''' <param name="serverVersion">Server</param>
        ''' <param name="zipVersion">Zip</param>
        ''' <param name="majorOnly">MajorVersion以降のVersionは比較しない場合True</param>
        Private Sub ValicateVersionString(ByVal serverVersion As String, ByVal zipVersion As String, ByVal majorOnly As Boolean)
            ' An empty or missing package version skips the check for that component, whatever the
            ' server reports.
            If String.IsNullOrEmpty(zipVersion) Then Return

            If majorOnly Then
                ' When the server version contains a dot, the parts before the first dot must be
                ' equal under a case-sensitive ordinal comparison; for example, 12.3 against 12.9
                ' passes, and 12.3 against 1.9 throws.
                If serverVersion.Contains(".") Then
                    ' バージョンの先頭が一致するか否かを検証
                    If String.Equals(serverVersion.Split("."c)(0), zipVersion.Split("."c)(0)) = False Then
                        Throw New ApplicationException(String.Format("Versionの先頭が一致しない。 Server:{0} - Zip:{1}", serverVersion, zipVersion))
                    End If
                Else
                    ' バージョンの先頭が一致するか否かを検証
                    If serverVersion.StartsWith(zipVersion.Substring(0, 1)) = False Then
                        Throw New ApplicationException(String.Format("Versionの先頭が一致しない。 Server:{0} - Zip:{1}", serverVersion, zipVersion))
                    End If
                End If
            Else
                ' バージョンが完全一致するか否かを検証
                If String.Equals(serverVersion, zipVersion) = False Then
                    Throw New ApplicationException(String.Format("バージョンが完全一致しない。 Server:{0} - Zip:{1}", serverVersion, zipVersion))
                End If
            End If
        End Sub
    End Module

End Namespace
