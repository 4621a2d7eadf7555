Imports PSC.Framework.Util

Namespace Manager

    ''' <summary>Where the program's data files are: app settings name them relative to the program folder.</summary>
    Friend Module DataFile

        ''' <summary>The full path of the data file that app setting key names ("\" or "/" separators).</summary>
        ''' <exception cref="InvalidOperationException">The setting is missing.</exception>
        Public Function FromSetting(ByVal key As String) As String
            Dim value As String = AppUtils.GetAppSetting(key)
            If String.IsNullOrEmpty(value) Then
                Throw New InvalidOperationException(String.Format("The app setting ""{0}"" is missing.", key))
            End If
            Return Resolve(value)
        End Function

        ''' <summary>path under the program folder (a rooted path stays as it is).</summary>
        Public Function Resolve(ByVal path As String) As String
            Dim local As String = path.Replace("\"c, IO.Path.DirectorySeparatorChar).Replace("/"c, IO.Path.DirectorySeparatorChar)
            Return IO.Path.Combine(AppUtils.GetAppPath(), local)
        End Function

    End Module

End Namespace
