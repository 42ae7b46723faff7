Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI
Imports JALDETO.GUI.Controls
Imports GDC_Helpers.Methods

''' <summary>
''' Drives the detection dialog through its states with Next clicks and typed entries, then checks
''' the written arguments, the message label and whether UpdateData was raised.
''' </summary>
Public Class CDeviceDetectionTests

    ''' <summary>
    ''' Set only by the handler attached in Open. xUnit makes a fresh instance for each test, so
    ''' every test starts with False.
    ''' </summary>
    Private m_UpdateRaised As Boolean

    Private Function Open(ByVal a_args As IFunctionArgument(), ByVal a_env As IAppEnvironment) As CJaldetoAuxGUIMethod
        Dim dialog As CJaldetoAuxGUIMethod = CType(CMethods.DeviceDetection(a_args, a_env), CJaldetoAuxGUIMethod)
        AddHandler dialog.UpdateData, Sub() m_UpdateRaised = True
        Return dialog
    End Function

    <Fact>
    Public Sub CNumber_MatchingPresetsAreWrittenAndHandedOn()
        ' Block 1 (4..9): target, header "2;1;1", preset 10 if character 5 is A or B, preset 20 if
        ' it is C or D. Block 2 (10..12): target, header "1;0", preset 7 without conditions.
        Dim args As IFunctionArgument() = MakeArgs("IFC100", "", "", "", _
                                                   "0", "2;1;1", "10", "1;AB", "20", "1;CD", _
                                                   "0", "1;0", "7")
        Dim dialog As CJaldetoAuxGUIMethod = Open(args, MakeEnv())

        ClickNext(dialog)
        TypeInto(FindControl(Of Control)(dialog, "Conv_Number"), "12345C7890")
        ' The 10-character entry reaches EvaluatePresetValues. Block 1 ends at 4 + 2 + 2 + 1 + 1 =
        ' 10. Entry character 5 is C, so preset 10 fails and preset 20 matches.
        Dim output As String = Printed(Sub() ClickNext(dialog))

        Assert.Equal("20", args(4).Value)
        Assert.Equal("7", args(10).Value)
        Assert.Contains("[Device Detection] The detected hardware settings", output)
        Assert.True(m_UpdateRaised)
    End Sub

    <Fact>
    Public Sub VNumber_DerivesCharacters5To9OfArgument2()
        Dim args As IFunctionArgument() = MakeArgs("CG000000", "", "CG00000000", "")
        Dim dialog As CJaldetoAuxGUIMethod = Open(args, MakeEnv())

        ClickNext(dialog)
        ' Characters 6 and 7 "10" give C, character 9 "A" gives A, 14 to 16 are copied.
        TypeInto(FindControl(Of Control)(dialog, "Conv_Number"), "VN0000" & "10" & "0A" & "0000" & "789" & New String("0"c, 11))

        ' No second Next is needed, because typing alone derives argument 2. The entry has 28
        ' characters, and CG000 + C + A + 789 gives the expected value.
        Assert.Equal("CG000CA789", args(2).Value)
    End Sub

    <Fact>
    Public Sub NumberTooShort_GoesBackToState1AndShowsTheMessage()
        Dim args As IFunctionArgument() = MakeArgs("IFC100", "", "", "", "0", "1;0", "7")
        Dim dialog As CJaldetoAuxGUIMethod = Open(args, MakeEnv())

        ClickNext(dialog)
        TypeInto(FindControl(Of Control)(dialog, "Conv_Number"), "123")
        ' The 3-character entry fails the length check, so AndAlso skips EvaluatePresetValues and
        ' args(4) keeps 0.
        ClickNext(dialog)

        Assert.Equal(1, FindControl(Of CJaldetoProgressBar)(dialog, "CJaldetoProgressBar1").State)
        Dim message As Label = FindControl(Of Label)(dialog, "Lbl_Message")
        Assert.True(message.Visible)
        Assert.Equal("The Arg3 is invalid or matches no hardware preset.", message.Text)
        Assert.Equal("0", args(4).Value)
        ' The rejection path never reaches RaiseUpdateDataEvent.
        Assert.False(m_UpdateRaised)
    End Sub

End Class
