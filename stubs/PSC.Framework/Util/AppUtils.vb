' Stand-in for PSC.Framework.Util.AppUtils (outside framework, also called as Midarel.Common.Util.AppUtils): the program's folders, settings and assemblies.
Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace Util

    Public Class AppUtils

        ''' <summary>The folder of the program's executable, without a trailing separator.</summary>
        Public Shared Function GetAppPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        End Function

        ''' <summary>The value of key in the appSettings of the program's .config; Nothing when absent.</summary>
        Public Shared Function GetAppSetting(key As String) As String
            Return ConfigurationManager.AppSettings(key)
        End Function

        ''' <summary>The data folder shared by all users of the machine, for this program (company\product).</summary>
        Public Shared Function GetAllUsersAppDataPath() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                Path.Combine(Application.CompanyName, Application.ProductName))
        End Function

        Public Shared Function GetEntryAssembly() As Assembly
            Return Assembly.GetEntryAssembly()
        End Function

        ''' <summary>The assembly of the code that calls this.</summary>
        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Shared Function GetExecutingAssembly() As Assembly
            Return Assembly.GetCallingAssembly()
        End Function

    End Class

End Namespace
