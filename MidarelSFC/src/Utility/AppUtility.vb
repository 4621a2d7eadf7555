' Returns the all-users application data path from the framework's AppUtils.
Imports Midarel.Common

Namespace Utility
Public Class AppUtility

    Public Shared Function GetAllUsersAppDataPath() As String
        Return PSC.Framework.Util.AppUtils.GetAllUsersAppDataPath()

    End Function
End Class
End Namespace
