Imports System
Imports IKS.DTM.PrivateFunctions

Namespace Methods
''' <summary>
''' These are entry points for the host. Each builds one dialog and returns Nothing instead of
''' throwing when its constructor fails.
''' </summary>
Public Class CMethods

    ''' <summary>
    ''' The host's argument array and environment go unchanged to the CSignalOutput constructor;
    ''' this factory itself uses a_env only to report a failure.
    ''' </summary>
    Public Shared Function SignalOutputSettings(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                                ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        ' The Try covers only construction, so exceptions raised later, while the host uses the
        ' returned control, are not caught here.
        Try
            Return (New CSignalOutput(a_args, a_env))
        Catch ex As Exception
            ' GetCurrentMethod names this factory rather than the constructor that threw, so the
            ' caption points at the entry point.
            Dim Caption As String = "Exception occured in " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' The message repeats the caption's factory name and adds the executing assembly's
            ' full name, ex.Source and ex.Message, one per line; the stack trace and inner
            ' exceptions are left out.
            Dim Message As String = "Exception occured in " & vbCrLf & _
                                    "Assembly: " & System.Reflection.Assembly.GetExecutingAssembly().ToString() & vbCrLf & _
                                    "Function: " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & _
                                    "Exception Source: " & ex.Source & vbCrLf & _
                                    "Exception Message: " & ex.Message

            ' This call sits inside the Catch, so if a_env is Nothing its own exception escapes
            ' the factory instead of Nothing being returned.
            a_env.ShowMessage(Message, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Nothing tells the host that no dialog was created. The user has already seen the
            ' error by then.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as SignalOutputSettings; only the constructed type differs, and the arguments
    ''' are again passed through unchanged.
    ''' </summary>
    Public Shared Function GDCSimulationIFC100(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                               ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Try
            Return (New CGDCSimulationIFC100(a_args, a_env))
        Catch ex As Exception
            ' GetCurrentMethod here yields GDCSimulationIFC100, so the caption and message name
            ' this factory.
            Dim Caption As String = "Exception occured in " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim Message As String = "Exception occured in " & vbCrLf & _
                                    "Assembly: " & System.Reflection.Assembly.GetExecutingAssembly().ToString() & vbCrLf & _
                                    "Function: " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbCrLf & _
                                    "Exception Source: " & ex.Source & vbCrLf & _
                                    "Exception Message: " & ex.Message

            a_env.ShowMessage(Message, Caption, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' As in SignalOutputSettings, Nothing is returned only after the error has been shown.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The arguments are handed unchanged to the CServicePassword constructor.
    ''' </summary>
    Public Shared Function SetServicePassword(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                               ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Try
            Return (New CServicePassword(a_args, a_env))
        Catch ex As Exception
            ' Unlike the two factories above, this report gives no exception source or message.
            a_env.ShowMessage("An exception occured during call of CServicePassword.", "Exception occured", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' The caller gets Nothing, as with the other factories, but the user saw only the
            ' generic text.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Follows SetServicePassword's shorter report style rather than the detailed reflection-based
    ''' one.
    ''' </summary>
    Public Shared Function ResetPBCounter(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As IKS.DTM.PrivateFunctions.IExternGUIControl
        Try
            Return (New CResetPBCounter(a_args, a_env))
        Catch ex As Exception
            ' The text names the class being constructed, not the exception, so the cause of the
            ' failure is not shown to the user.
            a_env.ShowMessage("An exception occured during call of CResetPBCounter.", "Exception occured", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' The same Nothing-on-failure result as the other three factories.
            Return Nothing
        End Try
    End Function

End Class
End Namespace
