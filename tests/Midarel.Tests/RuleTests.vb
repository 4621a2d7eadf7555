Imports Xunit
Imports Midarel.SFC.Utility
Imports Midarel.IT.Measurement

Public Class RuleTests

    <Fact>
    Public Sub TemperatureRangeFollowsUnitAndRefusesWbc()
        Assert.Equal(-10, GetGraphDisplayMinimum(TemperatureUnits.Celsius))
        Assert.Equal(40, GetGraphDisplayMaximum(TemperatureUnits.Celsius))
        Assert.Equal(10, GetGraphDisplayMinimum(TemperatureUnits.Fahrenheit))
        Assert.Equal(110, GetGraphDisplayMaximum(TemperatureUnits.Fahrenheit))
        Assert.Throws(Of NotSupportedException)(Function() GetGraphDisplayMinimum(TemperatureUnits.ExcludingWbcCelsius))
        Assert.Throws(Of ArgumentException)(Function() GetGraphDisplayMaximum(TemperatureUnits.CelsiusKansaiElectronic))
    End Sub

    <Fact>
    Public Sub RemainingWatchEstimatesFromDoneShare()
        Dim watch As New RemainingWatch(1000)
        Assert.Equal(-1L, watch.EstimatedMilliseconds)
        watch.WholeValue = 100
        watch.Start()
        Threading.Thread.Sleep(200)
        watch.[Stop]()
        watch.Value = 50
        ' Half done after about 200 ms leaves about as long again.
        Dim estimate = watch.EstimatedMilliseconds
        Assert.InRange(estimate, 150L, 400L)
    End Sub

End Class
