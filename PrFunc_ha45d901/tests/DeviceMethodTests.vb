Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports PrFunc_ha45d901.Methods

''' <summary>SetServicePassword and ResetPBCounter, driven through their progress bars.</summary>
Public Class DeviceMethodTests

    Private Shared Function PasswordArgs() As IFunctionArgument()
        ' The communication item "1290_16" is what the device write reports.
        Return {New CFunctionArgument("1290", "Service password", "0000", "", "", "1290_16")}
    End Function

    Private Shared Function CounterArgs() As IFunctionArgument()
        Return {New CFunctionArgument("1310", "Reset counter", "1", "", "", "1310_16")}
    End Function

    <Fact>
    Public Sub SetServicePassword_WritesThePasswordAndHandsItOn()
        Dim args As IFunctionArgument() = PasswordArgs()
        Dim env As CAppEnvironment = MakeEnv()
        env.Communication = New CSimulatedHARTDevice
        Dim dialog As CJaldetoAuxGUIMethod = CType(CMethods.SetServicePassword(args, env), CJaldetoAuxGUIMethod)
        Dim updated As Boolean = False
        ' The UpdateData event marks the point at which the dialog hands the new password back.
        AddHandler dialog.UpdateData, Sub() updated = True

        Using output As New ConsoleCapture
            ' Next is pressed once before the password is typed and once after. The write is
            ' checked right after the second press.
            ClickNext(dialog)
            TypeInto(FindControl(Of Control)(dialog, "Pwd_Password"), "4711")
            ClickNext(dialog)
            Assert.Contains("device: write 1290_16 = 4711", output.Text)
            ' Right after the write, the argument still holds the old "0000". It takes the new
            ' value only once UpdateData has fired.
            Assert.Equal("0000", args(0).Value)
            PumpUntil(Function() updated)

            Assert.Contains("[Service Password] The service password has been set.", output.Text)
            Assert.Contains("device: close connection", output.Text)
        End Using
        Assert.True(updated)
        ' After UpdateData, the argument carries the password that was written.
        Assert.Equal("4711", args(0).Value)
    End Sub

    <Fact>
    Public Sub SetServicePassword_WithoutDeviceWritesNothing()
        Dim args As IFunctionArgument() = PasswordArgs()
        ' No Communication is set here, so the dialog reports no connection and leaves the
        ' argument unchanged.
        Dim dialog As Control = CType(CMethods.SetServicePassword(args, MakeEnv()), Control)

        Dim output As String = Printed(Sub()
                                           ClickNext(dialog)
                                           TypeInto(FindControl(Of Control)(dialog, "Pwd_Password"), "4711")
                                           ClickNext(dialog)
                                       End Sub)

        Assert.Contains("[No connection] No connection to the device is established.", output)
        Assert.DoesNotContain("device: write", output)
        Assert.Equal("0000", args(0).Value)
    End Sub

    <Fact>
    Public Sub SetServicePassword_ErrorCompletionShowsTheError()
        ' The device refuses a write without a communication item.
        Dim args As IFunctionArgument() = {New CFunctionArgument("1290", "Service password", "0000")}
        Dim env As CAppEnvironment = MakeEnv()
        env.Communication = New CSimulatedHARTDevice
        Dim dialog As Control = CType(CMethods.SetServicePassword(args, env), Control)

        Using output As New ConsoleCapture
            ClickNext(dialog)
            TypeInto(FindControl(Of Control)(dialog, "Pwd_Password"), "4711")
            ClickNext(dialog)
            PumpUntil(Function() output.Text.Contains("device: close connection"))

            Assert.Contains("[Communication Error] Error reading/writing ", output.Text)
            Assert.DoesNotContain("The service password has been set.", output.Text)
        End Using
        Assert.Equal("0000", args(0).Value)
        ' After an error, the progress bar is at State 1 and the password field is visible again.
        ' The argument keeps its old value.
        Assert.Equal(1, FindControl(Of CJaldetoProgressBar)(dialog, "CJaldetoProgressBar1").State)
        Assert.True(FindControl(Of Control)(dialog, "Pwd_Password").Visible)
    End Sub

    <Fact>
    Public Sub ResetPBCounter_OKWritesTheResetCommand()
        ' With an environment made with "OK", the confirmation prompt is followed by the write of
        ' the argument's value "1" to item 1310_16.
        Dim env As CAppEnvironment = MakeEnv("OK")
        env.Communication = New CSimulatedHARTDevice
        Dim dialog As Control = CType(CMethods.ResetPBCounter(CounterArgs(), env), Control)

        Using output As New ConsoleCapture
            ClickNext(dialog)
            PumpUntil(Function() output.Text.Contains("device: close connection"))

            Assert.Contains("[Reset Counter] Reset the counter now?", output.Text)
            Assert.Contains("device: write 1310_16 = 1", output.Text)
            Assert.Contains("[Reset Counter] The counter has been reset.", output.Text)
            Assert.Contains("device: close connection", output.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ResetPBCounter_CancelNoDeviceOrRefusedWriteGoesBack()
        ' The environment made with "Cancel" stops after the prompt, with no write.
        Dim env As CAppEnvironment = MakeEnv("Cancel")
        env.Communication = New CSimulatedHARTDevice
        Dim cancelled As Control = CType(CMethods.ResetPBCounter(CounterArgs(), env), Control)
        Dim noDevice As Control = CType(CMethods.ResetPBCounter(CounterArgs(), MakeEnv("OK")), Control)

        Dim output As String = Printed(Sub()
                                           ClickNext(cancelled)
                                           ClickNext(noDevice)
                                       End Sub)

        Assert.Contains("[Reset Counter] Reset the counter now?", output)
        Assert.Contains("[No connection] No connection to the device is established.", output)
        Assert.DoesNotContain("device: write", output)
        ' The cancelled dialog stays at progress bar State 0.
        Assert.Equal(0, FindControl(Of CJaldetoProgressBar)(cancelled, "CJaldetoProgressBar1").State)

        ' The device refuses a write without a communication item.
        Dim refusedEnv As CAppEnvironment = MakeEnv("OK")
        refusedEnv.Communication = New CSimulatedHARTDevice
        ' The argument has no communication item, so the write is refused.
        Dim refused As Control = CType(CMethods.ResetPBCounter({New CFunctionArgument("1310", "Reset counter", "1")}, refusedEnv), Control)
        Using refusedOutput As New ConsoleCapture
            ClickNext(refused)
            PumpUntil(Function() refusedOutput.Text.Contains("device: close connection"))

            Assert.Contains("[Communication Error] Error reading/writing ", refusedOutput.Text)
            Assert.Contains("device: close connection", refusedOutput.Text)
        End Using
        ' A refused reset also leaves State 0. A refused password write instead ends at State 1.
        Assert.Equal(0, FindControl(Of CJaldetoProgressBar)(refused, "CJaldetoProgressBar1").State)
    End Sub

End Class
