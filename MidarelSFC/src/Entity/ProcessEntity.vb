' Groups the commands (OrderEntity) that belong to one process type and filters them against
' system settings. GetMatchOrders walks Order in list order. It keeps each command unless the
' command's first sub-value carries a "server,property,value" condition that CheckMatchSetting
' rejects. CheckSameFileOrder tells whether a file-type command with a given name is in the list.
' Both read Order as it stands, so the list must be filled before either is called.
Imports Midarel.Entity

Namespace Entity
    Public Class ProcessEntity

#Region "ProcessType プロパティ"
        Private _ProcessType As ProcessTypes

        Public Property ProcessType() As ProcessTypes
            Get
                Return _ProcessType
            End Get
            Set(ByVal value As ProcessTypes)
                _ProcessType = value
            End Set
        End Property
#End Region

#Region "Order プロパティ"
        ''' <summary>
        ''' Starts as an empty list, so the loops see Nothing only if a caller assigns Nothing
        ''' through the setter.
        ''' </summary>
        Private _Order As List(Of OrderEntity) = New List(Of OrderEntity)

        Public Property Order() As List(Of OrderEntity)
            Get
                Return _Order
            End Get
            Set(ByVal value As List(Of OrderEntity))
                _Order = value
            End Set
        End Property
#End Region

#Region " CheckSameFileOrder "
        ''' <summary>
        ''' 指定したファイルが出力されているかをチェックする
        ''' </summary>
        ''' <param name="targetFile">チェック対象のファイル</param>
        ''' <returns>出力の有(True)、無(False)</returns>
        ''' <remarks>指定したファイルが出力されているかをチェックする</remarks>
        Public Function CheckSameFileOrder(ByVal targetFile As String) As Boolean
            For Each orderItem As OrderEntity In Order
                ' Names are compared ordinally and case-insensitively, so "A.TXT" matches "a.txt".
                ' Commands whose ObjectType is not File are skipped even when the name matches.
                If orderItem.ObjectType = ObjectTypes.File AndAlso _
                        orderItem.Name.Equals(targetFile, StringComparison.OrdinalIgnoreCase) Then
                    Return True
                End If
            Next
            Return False
        End Function
#End Region

#Region " GetMatchOrders "
        ''' <summary>
        ''' システム設定に基づき、処理対象のコマンドコレクションを返します
        ''' </summary>
        ''' <param name="settings">システム設定</param>
        ''' <returns>処理対象のコマンド</returns>
        ''' <remarks>システム設定に基づいた処理対象のコマンドコレクションのチェック</remarks>
        Public Function GetMatchOrders(ByVal settings As Settings) As OrderEntity()
            Dim result As New List(Of OrderEntity)
            For Each orderItem As OrderEntity In Order
                ' A command with no sub-values has no condition and is always kept.
                If orderItem.SubValue.Count > 0 Then

                    ' カンマ区切りから取得(サーバー、項目、値)
                    Dim values() As String = orderItem.SubValue(0).Split(New Char() {","c})

                    '     設定によっては処理は行わない
                    If values.Length > 2 AndAlso CheckMatchSetting(settings, values) = False Then Continue For
                End If

                '     処理対象なのでコマンドコレクションに追加
                result.Add(orderItem)

            Next

            Return result.ToArray
        End Function
#End Region

#Region " CheckMatchSetting "
        ''' <summary>
        ''' システム設定と引数を比較
        ''' </summary>
        ''' <param name="settings">システム設定</param>
        ''' <param name="values">サーバー、項目、値</param>
        ''' <returns>一致:True/不一致:False</returns>
        Private Function CheckMatchSetting(ByVal settings As Settings, ByVal values() As String) As Boolean
            Dim server As String = values(0)
            Dim propertyName As String = values(1)
            Dim propertyValue As String = values(2)

            ' The source part is matched case-insensitively. Only "SERVER" is understood; any
            ' other source rejects the command.
            Select Case server.ToUpperInvariant

                Case "SERVER"
                    ' Without settings no server property can be read, so the condition fails.
                    If settings Is Nothing Then Return False
                    Dim serverSetting As ServerSetting = Midarel.SFC.Utility.SettingUtility.GetServerSetting(settings)

                    ' Reads the property named in the condition from the server settings by
                    ' reflection and turns it into text for comparison.
                    Dim value As String = PSC.Framework.Util.ReflectionUtils.GetPropertyValue(propertyName, serverSetting).ToString

                    ' The comparison is ordinal and case-sensitive. For example, a condition value
                    ' "true" does not match a property that formats as "True".
                    If Not propertyValue.Equals(value, StringComparison.Ordinal) Then
                        Return False
                    End If
                Case Else
                    Return False
            End Select

            Return True
        End Function
#End Region

    End Class
End Namespace
