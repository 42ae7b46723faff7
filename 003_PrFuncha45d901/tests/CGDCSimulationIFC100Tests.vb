Imports IKS.DTM.PrivateFunctions
Imports PrFunc_ha45d901.GUI.Controls
Imports PrFunc_ha45d901.Methods

Public Class CGDCSimulationIFC100Tests

    ''' <summary>
    ''' Port modes (7 is Off), then for flow, volume flow and Port A's current output the measured
    ''' value (whose item receives the simulation) and the simulation value with its class, edit
    ''' setting, conversion factor and continuous flag.
    ''' </summary>
    Private Shared Function SimulationArgs(ByVal a_modeA As String, ByVal a_flowValue As String, ByVal a_continuous As String) As IFunctionArgument()
        Dim args As New List(Of IFunctionArgument) From {
            New CFunctionArgument("689700896", "Active value", "0"),
            New CFunctionArgument("689733664", "Mode A", a_modeA),
            New CFunctionArgument("689750048", "Mode B", "7"),
            New CFunctionArgument("696270880", "Mode C", "7"),
            New CFunctionArgument("696287264", "Mode D", "7"),
            New CFunctionArgument("16973840", "Flow speed", "0", "m/s", "", "1036_16"),
            New CFunctionArgument("16990224", "Volume flow", "0", "m3/h", "", "1037_16"),
            New CFunctionArgument("151322640", "Current A", "0", "mA", "", "5140_16")}
        For Each simulation As String() In {New String() {"700121120", "Simulate flow speed", a_flowValue, a_continuous}, _
                                            New String() {"701333536", "Simulate volume flow", "10", "False"}, _
                                            New String() {"700579872", "Simulate current A", "12", "False"}}
            args.Add(New CFunctionArgument(simulation(0), simulation(1), simulation(2), "", "", ""))
            args.Add(New CFunctionArgument(simulation(0) & ".class", "class", "VALUE"))
            args.Add(New CFunctionArgument(simulation(0) & ".edit", "edit", ""))
            args.Add(New CFunctionArgument(simulation(0) & ".conversion", "conversion", "1"))
            args.Add(New CFunctionArgument(simulation(0) & ".continuous", "continuous", simulation(3)))
        Next
        Return args.ToArray()
    End Function

    Private Shared Function Entries(ByVal a_dialog As Control) As CSimulationParamControl()
        Return FindControl(Of Panel)(a_dialog, "ParamPanel").Controls.OfType(Of CSimulationParamControl)().ToArray()
    End Function

    Private Shared Function Count(ByVal a_text As String, ByVal a_part As String) As Integer
        Return (a_text.Length - a_text.Replace(a_part, "").Length) \ a_part.Length
    End Function

    <Fact>
    Public Sub Entries_FollowThePortModes()
        Dim offEntries As CSimulationParamControl() = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "1.5", "False"), MakeEnv()), Control))
        Assert.Equal({"Simulate flow speed", "Simulate volume flow"}, offEntries.Select(Function(e) e.ParamCtr.Caption))

        Dim currentEntries As CSimulationParamControl() = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("1", "1.5", "False"), MakeEnv()), Control))
        Assert.Equal({"Simulate flow speed", "Simulate volume flow", "Simulate current A"}, currentEntries.Select(Function(e) e.ParamCtr.Caption))
        Assert.Equal("Start", currentEntries(2).SimButton.Text)
    End Sub

    <Fact>
    Public Sub StartOneShot_WritesTheValueAndRestoresOnCompletion()
        Dim env As CAppEnvironment = MakeEnv("OK")
        env.Communication = New CSimulatedHARTDevice
        Dim flow As CSimulationParamControl = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "1.5", "False"), env), Control))(0)

        Using output As New ConsoleCapture
            flow.SimButton.PerformClick()
            Assert.Equal("Stop", flow.SimButton.Text)
            Assert.False(flow.Enabled)
            PumpUntil(Function() output.Text.Contains("device: close connection"))

            Assert.Contains("[Simulation] The simulation affects the outputs of the device. Continue?", output.Text)
            Assert.Equal(1, Count(output.Text, "device: write 1036_16 = 1.5"))
        End Using
        Assert.Equal("Start", flow.SimButton.Text)
        Assert.True(flow.Enabled)
        Assert.True(flow.ParamCtr.Enabled)
    End Sub

    <Fact>
    Public Sub StartContinuous_KeepsWritingUntilStop()
        Dim env As CAppEnvironment = MakeEnv("OK")
        env.Communication = New CSimulatedHARTDevice
        Dim sims As CSimulationParamControl() = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "1.5", "True"), env), Control))

        Using output As New ConsoleCapture
            sims(0).SimButton.PerformClick()
            PumpUntil(Function() Count(output.Text, "device: write 1036_16 = 1.5") >= 3)
            Assert.True(sims(0).Enabled)
            Assert.False(sims(1).Enabled)
            Assert.False(output.Text.Contains("device: close connection"))

            sims(0).SimButton.PerformClick()
            PumpUntil(Function() output.Text.Contains("device: close connection"))
            Assert.Contains("device: close connection", output.Text)
        End Using
        Assert.Equal("Start", sims(0).SimButton.Text)
        Assert.True(sims(1).Enabled)
    End Sub

    <Fact>
    Public Sub Start_InvalidValueOrNoDeviceWritesNothing()
        Dim env As CAppEnvironment = MakeEnv("OK")
        env.Communication = New CSimulatedHARTDevice
        Dim invalid As CSimulationParamControl = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "fast", "False"), env), Control))(0)
        Dim noDevice As CSimulationParamControl = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "1.5", "False"), MakeEnv("OK")), Control))(0)

        Dim output As String = Printed(Sub()
                                           invalid.SimButton.PerformClick()
                                           noDevice.SimButton.PerformClick()
                                       End Sub)

        Assert.Contains("[Simulation] The simulation value is invalid.", output)
        Assert.Contains("[No connection] No connection to the device is established.", output)
        Assert.DoesNotContain("device: write", output)
        Assert.Equal("Start", invalid.SimButton.Text)
    End Sub

End Class
