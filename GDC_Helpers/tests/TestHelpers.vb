Imports System.IO
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI

''' <summary>The frame's part in the tests: arguments and environment as the runtime hands them in.</summary>
Friend Module TestHelpers

    ''' <summary>Arguments whose IDs are their indices.</summary>
    Friend Function MakeArgs(ByVal ParamArray a_values() As String) As IFunctionArgument()
        Return a_values.Select(Function(v, i) CType(New CFunctionArgument(CStr(i), "Arg" & i, v), IFunctionArgument)).ToArray()
    End Function

    ''' <summary>An environment whose messages take their answers, one a line, from a_answers.</summary>
    Friend Function MakeEnv(Optional ByVal a_answers As String = "", Optional ByVal a_action As TCurrentAction = TCurrentAction.enumOther) As CAppEnvironment
        Return New CAppEnvironment With {.AnswerReader = New StringReader(a_answers), .CurrentAction = a_action}
    End Function

    ''' <summary>Runs a_action and returns what it printed: messages and device writes.</summary>
    Friend Function Printed(ByVal a_action As Action) As String
        Using output As New ConsoleCapture
            a_action()
            Return output.Text
        End Using
    End Function

    ''' <summary>Runs the UI thread's messages until a_done holds, or for at most a_seconds.</summary>
    Friend Sub PumpUntil(ByVal a_done As Func(Of Boolean), Optional ByVal a_seconds As Double = 5)
        Dim deadline As Date = Now.AddSeconds(a_seconds)
        While Not a_done() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Friend Function FindControl(Of T As Control)(ByVal a_parent As Control, ByVal a_name As String) As T
        Return CType(a_parent.Controls.Find(a_name, True)(0), T)
    End Function

    Friend Sub ClickNext(ByVal a_dialog As Control)
        FindControl(Of CJaldetoProgressBar)(a_dialog, "CJaldetoProgressBar1").NextButton.PerformClick()
    End Sub

    ''' <summary>Types a_text into the input of a_control, as the user does.</summary>
    Friend Sub TypeInto(ByVal a_control As Control, ByVal a_text As String)
        a_control.Controls.OfType(Of TextBox)().First().Text = a_text
    End Sub

End Module

''' <summary>Takes what is printed on standard output until disposed.</summary>
Friend Class ConsoleCapture
    Implements IDisposable

    Private ReadOnly m_Previous As TextWriter = Console.Out
    Private ReadOnly m_Output As New StringWriter

    Public Sub New()
        Console.SetOut(m_Output)
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return m_Output.ToString()
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Console.SetOut(m_Previous)
    End Sub
End Class
