Imports System.IO
Imports IKS.DTM.PrivateFunctions
Imports GDC_Helpers

''' <summary>
''' Calls the CGDCDataModelUtils functions directly with built arguments, then checks their results,
''' the changed argument values and the printed message text.
''' </summary>
Public Class CGDCDataModelUtilsTests

    <Fact>
    Public Sub SetName_FollowsTheLayoutSelector()
        ' Argument 0 picks the result. 1 gives argument 1, 2 joins arguments 2 and 3 with a space,
        ' and 3 gives an empty string.
        Assert.Equal("Tag", CGDCDataModelUtils.setName(MakeArgs("1", "Tag", "First", "Last"), MakeEnv()))
        Assert.Equal("First Last", CGDCDataModelUtils.setName(MakeArgs("2", "Tag", "First", "Last"), MakeEnv()))
        Assert.Equal("", CGDCDataModelUtils.setName(MakeArgs("3", "Tag", "First", "Last"), MakeEnv()))
    End Sub

    <Fact>
    Public Sub CopyDependentValue_MatchingRowCopiesItsArgument()
        ' Row 1 of the CounterSet table holds "1", so argument 1 + 3 is copied.
        Dim args As IFunctionArgument() = MakeArgs("1", "CounterSet", "old", "zero", "one", "two")

        ' The copied value overwrites argument 2, so "old" becomes "one".
        Assert.True(CGDCDataModelUtils.CopyDependentValue(args, MakeEnv()))
        Assert.Equal("one", args(2).Value)
    End Sub

    <Fact>
    Public Sub CopyDependentValue_WithoutDataModelFileGivesFalse()
        Dim env As CAppEnvironment = MakeEnv()
        ' A random folder name under the temp path gives an app path whose folder does not exist,
        ' so no DataModel.xml can be found there.
        env.AppPath = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "bin")
        Dim args As IFunctionArgument() = MakeArgs("1", "CounterSet", "old", "zero", "one")
        Dim result As Boolean

        Dim output As String = Printed(Sub() result = CGDCDataModelUtils.CopyDependentValue(args, env))

        Assert.False(result)
        Assert.Contains("DataModel.xml not found!", output)
        ' On failure argument 2 keeps its old value.
        Assert.Equal("old", args(2).Value)
    End Sub

    <Fact>
    Public Sub ShowYesNoDlg_CopyValue_CopiesAndReturnsTheAnswer()
        Dim args As IFunctionArgument() = MakeArgs("Take over?", "Question", "old", "new")
        Dim answeredNo, answeredYes As Boolean

        Dim output As String = Printed(Sub()
                                           ' The return follows the dialog answer, False for No
                                           ' and True for Yes, and the printed caption and text
                                           ' come from arguments 1 and 0.
                                           answeredNo = CGDCDataModelUtils.ShowYesNoDlg_CopyValue(args, MakeEnv("No"))
                                           answeredYes = CGDCDataModelUtils.ShowYesNoDlg_CopyValue(args, MakeEnv("Yes"))
                                       End Sub)

        Assert.False(answeredNo)
        Assert.True(answeredYes)
        Assert.Equal("new", args(2).Value)
        Assert.Contains("[Question] Take over?", output)
    End Sub

    <Fact>
    Public Sub ResetModifiedFlag_ClearsOnlyTheModifiedFlag()
        Dim args As IFunctionArgument() = MakeArgs("5")
        ' Both flags are combined with Or. Afterwards only the invalid flag must remain, and the
        ' return is an empty string.
        args(0).ParameterFlags = TParameterFlags.enumParameterModified Or TParameterFlags.enumParameterInvalid

        Assert.Equal("", CGDCDataModelUtils.ResetModifiedFlag(args, MakeEnv()))
        Assert.Equal(TParameterFlags.enumParameterInvalid, args(0).ParameterFlags)
    End Sub

    <Fact>
    Public Sub ByteArrayToHexString_GroupsByFourUnlessSwitchedOff()
        ' With 1 the nine characters split into groups of four, which leaves 9 as the last group.
        ' With 0 the result is empty.
        Assert.Equal("1234 5678 9", CGDCDataModelUtils.ByteArrayToHexString(MakeArgs("1", "123456789"), MakeEnv()))
        Assert.Equal("", CGDCDataModelUtils.ByteArrayToHexString(MakeArgs("0", "123456789"), MakeEnv()))
    End Sub

End Class
