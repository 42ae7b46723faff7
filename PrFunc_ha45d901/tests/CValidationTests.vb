Imports IKS.DTM.PrivateFunctions
Imports PrFunc_ha45d901.Functions

Public Class CValidationTests

    Private Shared Function Arg(ByVal a_id As String, ByVal a_value As String) As IFunctionArgument
        ' The ID doubles as the argument's name.
        Return New CFunctionArgument(a_id, a_id, a_value)
    End Function

    ''' <summary>
    ''' Both cases give a diameter of 100: selector 1 uses the caliber of 100 directly, and selector
    ''' 2 scales the pipe value, 1000000 × 0.0001 = 100. The expected volumes are therefore the
    ''' same.
    ''' </summary>
    <Theory>
    <InlineData("1", "100", "0")>
    <InlineData("2", "0", "1000000")>
    Public Sub GlobalValidate_DerivesTheDataSetVolumes(ByVal a_selector As String, ByVal a_caliber As String, ByVal a_pipe As String)
        ' Flow 2 and 3, diameter 100 (caliber, or pipe scaled by 0.0001), density 1.5.
        Dim args As IFunctionArgument() = {Arg("540966944", a_selector), Arg("4", "0"), Arg("5", "0"), Arg("6", "0"), Arg("7", "0"), _
                                           Arg("543309856", "2"), Arg("543293472", "3"), Arg("540950560", a_caliber), _
                                           Arg("540983328", a_pipe), Arg("542851104", "1.5")}
        ' This is the area of a circle of diameter 100, π × 50².
        Dim area As Double = Math.PI * 50 * 50

        Assert.True(CValidation.GlobalValidate(args, MakeEnv()))

        ' Volumes land in args(1) to args(4), in the order of the array above.
        Assert.Equal(2 * area, args(1).DoubleValue, 6)
        Assert.Equal(3 * area, args(2).DoubleValue, 6)
        Assert.Equal(2 * 1.5 * area, args(3).DoubleValue, 6)
        Assert.Equal(3 * 1.5 * area, args(4).DoubleValue, 6)
    End Sub

End Class
