Imports IKS.DTM.PrivateFunctions
Imports GDC_Helpers

''' <summary>
''' Each test calls the shared validation functions and checks the result and, on rejection, the
''' printed message.
''' </summary>
Public Class CValidationTests

    ''' <summary>Arguments with a value and a default, as device type and revision are handed in.</summary>
    Private Shared Function WithDefault(ByVal a_value As String, ByVal a_default As String) As IFunctionArgument()
        ' The type and revision checks read only argument 0, so one argument is enough.
        Return New IFunctionArgument() {New CFunctionArgument("0", "Device type", a_value, "", a_default)}
    End Function

    <Fact>
    Public Sub IsCorrectDeviceType_AcceptsOnlyTheDefault()
        Assert.True(CValidation.IsCorrectDeviceType(WithDefault("69", "69"), MakeEnv()))

        Dim result As Boolean = True
        ' 70 is above the default 69 but still fails, because only equality passes.
        Dim output As String = Printed(Sub() result = CValidation.IsCorrectDeviceType(WithDefault("70", "69"), MakeEnv()))

        Assert.False(result)
        Assert.Contains("[Invalid device type] The connected device is not supported by this DTM.", output)
    End Sub

    <Fact>
    Public Sub IsCorrectHARTRevision_RejectsOnlyLowerRevisions()
        Assert.True(CValidation.IsCorrectHARTRevision(WithDefault("7", "5"), MakeEnv()))
        Assert.True(CValidation.IsCorrectHARTRevision(WithDefault("5", "5"), MakeEnv()))

        Dim result As Boolean = True
        ' 4 is below the default 5, while 7 and 5 passed above.
        Dim output As String = Printed(Sub() result = CValidation.IsCorrectHARTRevision(WithDefault("4", "5"), MakeEnv()))

        Assert.False(result)
        ' The revision check reuses the device type texts, so the assertion looks for this
        ' caption.
        Assert.Contains("Invalid device type", output)
    End Sub

    <Fact>
    Public Sub ValidateCNumber_ValidateComparesOtherActionsCopy()
        Dim result As Boolean = True
        ' Under validate, C123 and C124 differ as text, so the check fails.
        Dim output As String = Printed(Sub() result = CValidation.ValidateCNumber(MakeArgs("C123", "C124"), MakeEnv("", TCurrentAction.enumValidate)))
        Assert.False(result)
        Assert.Contains("Invalid device type", output)
        Assert.True(CValidation.ValidateCNumber(MakeArgs("C123", "C123"), MakeEnv("", TCurrentAction.enumValidate)))

        Dim args As IFunctionArgument() = MakeArgs("C123", "C124")
        ' Outside validate, the first value is copied into the second and the result is True.
        Assert.True(CValidation.ValidateCNumber(args, MakeEnv()))
        Assert.Equal("C123", args(1).Value)
    End Sub

    <Fact>
    Public Sub CheckCTProtection_RefusesALockedCTOnlyWhileValidating()
        Dim result As Boolean = True
        ' 129 = 128 + 1 has bit 7 set, so the CT counts as locked.
        Dim output As String = Printed(Sub() result = CValidation.CheckCTProtection(MakeArgs("129"), MakeEnv("", TCurrentAction.enumValidate)))

        Assert.False(result)
        Assert.Contains("[CT protection]", output)
        ' 127 has bit 7 clear. 129 passes again when the action is not validate.
        Assert.True(CValidation.CheckCTProtection(MakeArgs("127"), MakeEnv("", TCurrentAction.enumValidate)))
        Assert.True(CValidation.CheckCTProtection(MakeArgs("129"), MakeEnv()))
    End Sub

End Class
