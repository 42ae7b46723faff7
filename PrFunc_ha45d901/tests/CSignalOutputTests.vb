Imports IKS.DTM.PrivateFunctions
Imports GDC.GUI.Controls
Imports PrFunc_ha45d901.Methods

Public Class CSignalOutputTests

    ''' <summary>Current output settings with volume flow (21) selected, HART on, option 0.</summary>
    Private Shared Function SignalArgs() As IFunctionArgument()
        ' Arguments are positional: args(2) is the HART flag, args(9) and args(10) are the volume
        ' flow range, and currents are in amperes, such as 0.004 and 0.020.
        Dim args As IFunctionArgument() = MakeArgs("Current output A", "1", "1", "21", "0.000", "0.004", "0.020", _
                                                   "0", "12", "0", "100", "0", "50", "0", "200", "0", "10", "0", "1", _
                                                   "0.022", "0.000", "0.0035", "0.0215", "1", "0", "120", "0.5", "0.1", "0", "0")
        ' The maximum is replaced so it carries the unit m3/h, which the chart shows as XAxisUnit.
        args(10) = New CFunctionArgument("10", "Volume flow max", "100", "m3/h")
        Return args
    End Function

    Private Shared Function ParameterVisible(ByVal a_dialog As Control, ByVal a_id As String) As Boolean
        ' Single throws unless exactly one direct child parameter control has this ID.
        Return a_dialog.Controls.OfType(Of IKS.DTM.GUI.ParameterControl.ParameterControl)().Single(Function(c) c.ParameterId = a_id).Visible
    End Function

    <Fact>
    Public Sub SignalOutputSettings_ChartFollowsTheArguments()
        Dim args As IFunctionArgument() = SignalArgs()
        Dim env As CAppEnvironment = MakeEnv()
        Dim dialog As Control = CType(CMethods.SignalOutputSettings(args, env), Control)
        Dim chart As CGDCCurrentOutput = FindControl(Of Panel)(dialog, "Panel2").Controls.OfType(Of CGDCCurrentOutput)().Single()

        ' Currents given in amperes read back in milliamps: 0.004 gives 4, 0.0035 gives 3.5,
        ' 0.0215 gives 21.5 and 0.022 gives the error current 22.
        Assert.Equal(4, chart.Current0Percent, 6)
        Assert.Equal(3.5, chart.CurrentMin, 6)
        Assert.Equal(20, chart.Current100Percent, 6)
        Assert.Equal(21.5, chart.CurrentMax, 6)
        Assert.Equal(22, chart.ErrorCurrent, 6)
        Assert.Equal(0, chart.Value0Percent)
        Assert.Equal(100, chart.Value100Percent)
        Assert.Equal("m3/h", chart.XAxisUnit)
        Assert.Equal(CGDCCurrentOutput.ePolarity.NoReverse, chart.Polarity)
        ' With HART on, parameter 5 is shown and parameter 4 is hidden. The later part of this
        ' test reverses both.
        Assert.True(ParameterVisible(dialog, "5"))
        Assert.False(ParameterVisible(dialog, "4"))
        ' Only the volume flow range pair is on screen.
        Assert.True(ParameterVisible(dialog, "9") And ParameterVisible(dialog, "10"))
        Assert.False(ParameterVisible(dialog, "7") Or ParameterVisible(dialog, "8"))
        Assert.True(chart.Visible)
        Assert.False(FindControl(Of Panel)(dialog, "Panel1").Visible)

        ' Without HART the non-HART minimum is shown; a reversed range hides the chart.
        args(2).Value = "0"
        ' Setting the minimum to 150 against a maximum of 100 makes the range reversed.
        args(9).Value = "150"
        CType(dialog, IExternGUIControl).UpdateDataToExternalControl(args, env)

        ' With HART off, Current0Percent falls from 4 to 0 mA.
        Assert.Equal(0, chart.Current0Percent, 6)
        Assert.False(ParameterVisible(dialog, "5"))
        Assert.True(ParameterVisible(dialog, "4"))
        Assert.False(chart.Visible)
        ' Panel1 and its invalid-configuration label replace the hidden chart.
        Assert.True(FindControl(Of Panel)(dialog, "Panel1").Visible)
        Assert.Equal("The range is invalid: its minimum exceeds its maximum.", FindControl(Of Label)(dialog, "lbl_InvalidConfiguration").Text)
    End Sub

End Class
