''' <summary>
''' Checks Celsius to Fahrenheit conversion in both directions, including -40, where the scales
''' meet, and rounded results such as 22.25 °C giving 72.05.
''' </summary>
Public Class UnitConversionTests

    <Fact>
    Public Sub Temperature_ConvertsBothWaysRoundedToFourFigures()
        Assert.Equal(68.0F, Unit_Conv_Temp_SItoIP(20))
        Assert.Equal(20.0F, Unit_Conv_Temp_IPtoSI(68))
        Assert.Equal(-40.0F, Unit_Conv_Temp_SItoIP(-40))
        ' 100 °F is 37.777... °C; FormatSF keeps four significant figures.
        Assert.Equal(37.78F, Unit_Conv_Temp_IPtoSI(100))
        Assert.Equal(72.05F, Unit_Conv_Temp_SItoIP(22.25))
    End Sub

End Class
