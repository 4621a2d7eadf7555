Namespace Utility

''' <summary>
''' 共通プログラムを定義するためのクラスです。
''' </summary>
Public Class AppUtility

    ''' <summary>
    ''' Passes straight through to Midarel.Common.Util.AppUtils and adds no behavior.
    ''' </summary>
    Public Shared Function GetAllUsersAppDataPath() As String
        Return PSC.Framework.Util.AppUtils.GetAllUsersAppDataPath
    End Function

End Class

End Namespace
