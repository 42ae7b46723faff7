Imports IKS.DTM.PrivateFunctions
Imports GDC_Helpers.Conversion

Public Class ConversionTests

    <Fact>
    Public Sub ConvertDateValues_TextToHexAndBack()
        ' Mode 0 turns text into hex, for example 2024 becomes 0x07E8, stored low byte first as E8
        ' 07, then month 03 and day 05. Mode 1 reads it back with a zero-padded month and day.
        Assert.Equal("E8070305", CGdcDateConversion.ConvertDateValues(MakeArgs("0", "2024-3-5"), MakeEnv()))
        Assert.Equal("2024-03-05", CGdcDateConversion.ConvertDateValues(MakeArgs("1", "E8070305"), MakeEnv()))
    End Sub

    <Fact>
    Public Sub CheckGDCDateRange_YearBefore1900IsInvalid()
        ' 1800 is 0x0708, stored low byte first.
        Dim args As IFunctionArgument() = MakeArgs("08070101")

        ' A failing check returns False and also marks the argument invalid with a two-line
        ' message.
        Assert.False(CGdcDateConversion.CheckGDCDateRange(args, MakeEnv()))
        Assert.Equal(TParameterFlags.enumParameterInvalid, args(0).ParameterFlags)
        Assert.Equal("Invalid year." & vbCrLf & "The year must lie between 1900 and 9999.", args(0).ErrorMessage)

        ' The same argument array is reused, so the test also shows that a passing check clears
        ' the flag and message left by the failing one.
        args(0).Value = "E8070305"
        Assert.True(CGdcDateConversion.CheckGDCDateRange(args, MakeEnv()))
        Assert.Equal(TParameterFlags.enumParameterNone, args(0).ParameterFlags)
        Assert.Equal("", args(0).ErrorMessage)
    End Sub

    <Fact>
    Public Sub TemperatureConversion_FromAndToKelvin()
        ' Mode 1 converts from Kelvin: 300 − 273.15 = 26.85, and 26.85 × 1.8 + 32 = 80.33. The
        ' last argument sets the decimals.
        Assert.Equal("26.85", CGdcUnitconversion.TemperatureConversion(MakeArgs("1", "300", "32", "%.2f"), MakeEnv()))
        Assert.Equal("80.33", CGdcUnitconversion.TemperatureConversion(MakeArgs("1", "300", "33", "%.2f"), MakeEnv()))
        ' Mode 0 converts back to Kelvin, and "%.1f" gives one decimal.
        Assert.Equal("300.00", CGdcUnitconversion.TemperatureConversion(MakeArgs("0", "26.85", "32", "%.2f"), MakeEnv()))
        Assert.Equal("300.0", CGdcUnitconversion.TemperatureConversion(MakeArgs("0", "80.33", "33", "%.1f"), MakeEnv()))
    End Sub

End Class
