Imports IKS.DTM.PrivateFunctions
Imports PrFunc_ha45d901.GUI.Controls
Imports PrFunc_ha45d901.Methods

Public Class CGDCSimulationIFC100Tests

    ''' <summary>
    ''' Port modes (7 is Off), then for flow, volume flow, Port A's current output and Port B's
    ''' limit switch the measured value (whose item receives the simulation) and the simulation
    ''' value with its class, edit setting, conversion factor and continuous flag.
    ''' </summary>
    Private Shared Function SimulationArgs(ByVal a_modeA As String, ByVal a_flowValue As String, ByVal a_continuous As String) As IFunctionArgument()
        ' The order is fixed because tests change entries by position: args(1) is Mode A, args(2)
        ' is Mode B and args(5) is the flow speed value with communication item 1036_16. Inserting
        ' an entry here shifts every later index.
        Dim args As New List(Of IFunctionArgument) From {
            New CFunctionArgument("689700896", "Active value", "0"),
            New CFunctionArgument("689733664", "Mode A", a_modeA),
            New CFunctionArgument("689750048", "Mode B", "7"),
            New CFunctionArgument("696270880", "Mode C", "7"),
            New CFunctionArgument("696287264", "Mode D", "7"),
            New CFunctionArgument("16973840", "Flow speed", "0", "m/s", "", "1036_16"),
            New CFunctionArgument("16990224", "Volume flow", "0", "m3/h", "", "1037_16"),
            New CFunctionArgument("151322640", "Current A", "0", "mA", "", "5140_16"),
            New CFunctionArgument("180682768", "Limit B", "0", "", "", "11028_16")}
        ' Each simulation adds five arguments: the value itself, then four more whose IDs append
        ' ".class", ".edit", ".conversion" and ".continuous" to its ID. Only the flow speed
        ' simulation takes the caller's value and continuous flag; the other three are fixed.
        For Each simulation As String() In {New String() {"700121120", "Simulate flow speed", a_flowValue, a_continuous}, _
                                            New String() {"701333536", "Simulate volume flow", "10", "False"}, _
                                            New String() {"700579872", "Simulate current A", "12", "False"}, _
                                            New String() {"701562912", "Simulate limit switch", "0", "False"}}
            ' The value argument gets an empty unit, default and communication item, so any device
            ' write must use the measured value's item, such as 1036_16 for flow speed.
            args.Add(New CFunctionArgument(simulation(0), simulation(1), simulation(2), "", "", ""))
            args.Add(New CFunctionArgument(simulation(0) & ".class", "class", "VALUE"))
            args.Add(New CFunctionArgument(simulation(0) & ".edit", "edit", ""))
            args.Add(New CFunctionArgument(simulation(0) & ".conversion", "conversion", "1"))
            args.Add(New CFunctionArgument(simulation(0) & ".continuous", "continuous", simulation(3)))
        Next
        ' That gives 9 fixed arguments plus 4 × 5 simulation arguments, 29 in all.
        Return args.ToArray()
    End Function

    ''' <summary>
    ''' This returns the simulation entries inside the panel named "ParamPanel", in the order of its
    ''' Controls collection. Tests index this array, with 0 for flow speed, 1 for volume flow and 2
    ''' for the third entry.
    ''' </summary>
    Private Shared Function Entries(ByVal a_dialog As Control) As CSimulationParamControl()
        Return FindControl(Of Panel)(a_dialog, "ParamPanel").Controls.OfType(Of CSimulationParamControl)().ToArray()
    End Function

    ''' <summary>
    ''' This counts non-overlapping occurrences from the length the text loses when they are
    ''' removed. For example, "ab ab" with "ab" loses 4 characters, and 4 \ 2 gives 2.
    ''' </summary>
    Private Shared Function Count(ByVal a_text As String, ByVal a_part As String) As Integer
        Return (a_text.Length - a_text.Replace(a_part, "").Length) \ a_part.Length
    End Function

    <Fact>
    Public Sub Entries_FollowThePortModes()
        ' With Mode A set to 7 (Off) and all other ports off, only the flow speed and volume flow
        ' entries appear. Port-dependent entries are left out.
        Dim offEntries As CSimulationParamControl() = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "1.5", "False"), MakeEnv()), Control))
        Assert.Equal({"Simulate flow speed", "Simulate volume flow"}, offEntries.Select(Function(e) e.ParamCtr.Caption))

        ' Setting Mode A to 1 adds the current A entry as a third entry. The limit switch entry is
        ' still absent because Mode B is Off.
        Dim currentEntries As CSimulationParamControl() = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("1", "1.5", "False"), MakeEnv()), Control))
        Assert.Equal({"Simulate flow speed", "Simulate volume flow", "Simulate current A"}, currentEntries.Select(Function(e) e.ParamCtr.Caption))
        Assert.Equal("Start", currentEntries(2).SimButton.Text)

        ' The same arguments with IDs in the runtime's form, whose third field is the parameter ID.
        Dim fieldIds As IFunctionArgument() = SimulationArgs("1", "1.5", "False").Select(Function(a) If(IsNumeric(a.ID), New CFunctionArgument("0;0;" & a.ID, a.Name, a.Value, a.Unit, a.DefaultValue, a.CommunicationItem), a)).ToArray()
        ' Prefixing "0;0;" puts the numeric ID in the third semicolon field. Suffixed IDs such as
        ' "700121120.class" are not numeric and pass through unchanged, and the same three entries
        ' are expected.
        Assert.Equal({"Simulate flow speed", "Simulate volume flow", "Simulate current A"}, Entries(CType(CMethods.GDCSimulationIFC100(fieldIds, MakeEnv()), Control)).Select(Function(e) e.ParamCtr.Caption))
    End Sub

    <Fact>
    Public Sub UpdateDataToExternalControl_RebindsAnotherEntryAtTheSamePosition()
        Dim args As IFunctionArgument() = SimulationArgs("1", "1.5", "False")
        ' The limit switch simulation is given the COMBOBOX class, so the entry that later rebinds
        ' to it must change its control type as well as its caption.
        args.Single(Function(a) a.ID = "701562912.class").Value = "COMBOBOX"
        Dim env As CAppEnvironment = MakeEnv()
        Dim dialog As IExternGUIControl = CMethods.GDCSimulationIFC100(args, env)
        Dim third As CSimulationParamControl = Entries(CType(dialog, Control))(2)

        ' Port A off and Port B a limit switch: still three entries, the third now Port B's.
        args(1).Value = "7"
        args(2).Value = "5"
        ' The same array is passed back after its mode values change, and no new dialog is
        ' created.
        dialog.UpdateDataToExternalControl(args, env)
        ' Captions are read only after SetLanguage has run on the updated dialog.
        dialog.SetLanguage(env.Language)
        ' Assert.Same checks that the control instance at position 2 is reused, not replaced by a
        ' new one.
        Assert.Same(third, Entries(CType(dialog, Control))(2))
        Assert.Equal("Limit switch D", third.ParamCtr.Caption)
        Assert.Equal(JALDETO.GUI.Controls.CParameterControl.e_ParamType.COMBOBOX_CONTROL, third.ParamCtr.ControlType)

        ' Swapping back to Mode A on and Mode B off returns the same entry to current A, with the
        ' value control type that matches its "VALUE" class.
        args(1).Value = "1"
        args(2).Value = "7"
        dialog.UpdateDataToExternalControl(args, env)
        dialog.SetLanguage(env.Language)
        Assert.Equal("Simulate current A", third.ParamCtr.Caption)
        Assert.Equal(JALDETO.GUI.Controls.CParameterControl.e_ParamType.VALUE_CONTROL, third.ParamCtr.ControlType)
    End Sub

    <Fact>
    Public Sub StartOneShot_WritesTheValueAndRestoresOnCompletion()
        Dim env As CAppEnvironment = MakeEnv("OK")
        ' A simulated device is attached here. Without one, as in the test at 330, starting prints
        ' the "No connection" message instead.
        env.Communication = New CSimulatedHARTDevice
        Dim flow As CSimulationParamControl = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "1.5", "False"), env), Control))(0)

        Using output As New ConsoleCapture
            flow.SimButton.PerformClick()
            ' While the one-shot run is in progress, the button reads "Stop" and the whole entry
            ' is disabled.
            Assert.Equal("Stop", flow.SimButton.Text)
            Assert.False(flow.Enabled)
            ' The test waits for the connection to close, which marks the end of the one-shot run.
            PumpUntil(Function() output.Text.Contains("device: close connection"))

            Assert.Contains("[Simulation] The simulation affects the outputs of the device. Continue?", output.Text)
            ' Exactly one write goes to the flow speed's item 1036_16, carrying the simulation
            ' value 1.5 rather than the measured value "0".
            Assert.Equal(1, Count(output.Text, "device: write 1036_16 = 1.5"))
        End Using
        ' Once the run completes, the button, the entry and its parameter control are all
        ' restored.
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
            ' The test waits for at least three writes of the same value, which shows a continuous
            ' run repeats the write.
            PumpUntil(Function() Count(output.Text, "device: write 1036_16 = 1.5") >= 3)
            ' During a continuous run the running entry stays enabled so it can be stopped, while
            ' the other entries are disabled. The connection stays open.
            Assert.True(sims(0).Enabled)
            Assert.False(sims(1).Enabled)
            Assert.False(output.Text.Contains("device: close connection"))

            ' A second press on the running entry stops it, and the connection then closes.
            sims(0).SimButton.PerformClick()
            PumpUntil(Function() output.Text.Contains("device: close connection"))
            Assert.Contains("device: close connection", output.Text)
        End Using
        Assert.Equal("Start", sims(0).SimButton.Text)
        Assert.True(sims(1).Enabled)
    End Sub

    <Fact>
    Public Sub Start_RefusedWriteEndsTheSimulation()
        ' The same refusal behaviour is checked for both one-shot and continuous runs.
        For Each continuous As String In {"False", "True"}
            Dim env As CAppEnvironment = MakeEnv("OK")
            env.Communication = New CSimulatedHARTDevice
            Dim args As IFunctionArgument() = SimulationArgs("7", "1.5", continuous)
            ' Without a communication item the device refuses the write.
            args(5) = New CFunctionArgument("16973840", "Flow speed", "0", "m/s")
            Dim sims As CSimulationParamControl() = Entries(CType(CMethods.GDCSimulationIFC100(args, env), Control))

            Using output As New ConsoleCapture
                sims(0).SimButton.PerformClick()
                PumpUntil(Function() output.Text.Contains("[Communication Error]"))
                Assert.Equal("Start", sims(0).SimButton.Text)
                ' After the refused write, the button, the entry, its parameter control and the
                ' other entry are all enabled again.
                Assert.True(sims(0).Enabled And sims(0).ParamCtr.Enabled And sims(1).Enabled)

                ' The next press starts again, and does not stop a simulation that ended.
                sims(0).SimButton.PerformClick()
                PumpUntil(Function() Count(output.Text, "[Communication Error]") = 2)
                ' Two confirmation prompts show that the second press started a new run rather
                ' than treating the press as a stop.
                Assert.Equal(2, Count(output.Text, "Continue?"))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Start_InvalidValueOrNoDeviceWritesNothing()
        Dim env As CAppEnvironment = MakeEnv("OK")
        env.Communication = New CSimulatedHARTDevice
        ' "fast" is not a number, so this entry fails before any write.
        Dim invalid As CSimulationParamControl = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "fast", "False"), env), Control))(0)
        ' This environment has no Communication set, which gives the no-device case.
        Dim noDevice As CSimulationParamControl = Entries(CType(CMethods.GDCSimulationIFC100(SimulationArgs("7", "1.5", "False"), MakeEnv("OK")), Control))(0)

        Dim output As String = Printed(Sub()
                                           invalid.SimButton.PerformClick()
                                           noDevice.SimButton.PerformClick()
                                       End Sub)

        Assert.Contains("[Simulation] The simulation value is invalid.", output)
        Assert.Contains("[No connection] No connection to the device is established.", output)
        ' Neither failure path writes to the device.
        Assert.DoesNotContain("device: write", output)
        ' The invalid entry stays at "Start" because no run began.
        Assert.Equal("Start", invalid.SimButton.Text)
    End Sub

End Class
