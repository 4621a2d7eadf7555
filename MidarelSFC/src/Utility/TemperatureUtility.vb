' Gives graph axis bounds for temperatures, fixed at -10 to 40 for Celsius and 10 to 110 for
' Fahrenheit. Both public functions first reject ExcludingWbcCelsius with NotSupportedException,
' then pass the unit through ToComparisonUnit. ToComparisonUnit returns Celsius or Fahrenheit
' unchanged and throws ArgumentException for every other unit, so only those two units reach the
' Select. The minimum and maximum functions follow the same order and differ only in which
' constant they return.
Namespace Utility
    Public Module TemperatureUtility
        Private Const CelciusGraphDisplayMinimum As Integer = -10
        Private Const CelciusGraphDisplayMaximum As Integer = 40
        ''' <summary>
        ''' The Fahrenheit range encloses the Celsius one after conversion: -10 °C is 14 °F and 40
        ''' °C is 104 °F.
        ''' </summary>
        Private Const FahrenheitGraphDisplayMinimum As Integer = 10
        Private Const FahrenheitGraphDisplayMaximum As Integer = 110

        ''' <summary>
        ''' 温度の最小表示範囲を取得します。
        ''' </summary>
        ''' <param name="temperatureUnit">設定されている温度単位</param>
        ''' <returns>グラフの表示範囲における最小値</returns>
        Public Function GetGraphDisplayMinimum(ByVal temperatureUnit As TemperatureUnits) As Integer

            ' Checked before ToComparisonUnit, so this unit raises NotSupportedException rather
            ' than the ArgumentException that other unsupported units get.
            If (temperatureUnit = TemperatureUnits.ExcludingWbcCelsius) Then
                Throw New NotSupportedException("ExcludingWbcCelsius を使用する場合の温度単位のみサポートしています。")
            End If

            Select Case ToComparisonUnit(temperatureUnit)
                Case TemperatureUnits.Celsius
                    Return CelciusGraphDisplayMinimum
                Case TemperatureUnits.Fahrenheit
                    Return FahrenheitGraphDisplayMinimum
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' 温度の最大表示範囲を取得します。
        ''' </summary>
        ''' <param name="temperatureUnit">設定されている温度単位</param>
        ''' <returns>グラフの表示範囲における最大値</returns>
        Public Function GetGraphDisplayMaximum(ByVal temperatureUnit As TemperatureUnits) As Integer

            If (temperatureUnit = TemperatureUnits.ExcludingWbcCelsius) Then
                Throw New NotSupportedException("ExcludingWbcCelsius を使用する場合の温度単位のみサポートしています。")
            End If

            Select Case ToComparisonUnit(temperatureUnit)
                Case TemperatureUnits.Celsius
                    Return CelciusGraphDisplayMaximum
                Case TemperatureUnits.Fahrenheit
                    Return FahrenheitGraphDisplayMaximum
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' 設定ファイルに設定されている温度単位を比較に対応した温度単位に変換します。
        ''' </summary>
        ''' <param name="settingsUnit">設定されている温度単位</param>
        ''' <returns>比較対応の温度単位</returns>
        ''' <exception cref="System.ArgumentException">
        ''' <paramref name="settingsUnit"/> が比較に対応していない温度単位の場合にスロー
        ''' </exception>
        Private Function ToComparisonUnit(ByVal settingsUnit As TemperatureUnits) As TemperatureUnits

            ' Maps the two supported units to themselves; the callers' Select blocks depend on
            ' this throw to keep any other unit out.
            Select Case settingsUnit
                Case TemperatureUnits.Celsius
                    Return TemperatureUnits.Celsius
                Case TemperatureUnits.Fahrenheit
                    Return TemperatureUnits.Fahrenheit
                Case Else
                    Throw New ArgumentException("比較に対応していない温度単位です。", "settingsUnit")
            End Select
        End Function

    End Module

End Namespace
