' Entry point that builds the device-detection control from the call's arguments and environment.
' If construction throws, a message naming the assembly, the function and the exception is shown
' and Nothing is returned, so callers must allow for a missing control.
Option Explicit On

Imports IKS.DTM.PrivateFunctions

Namespace Methods
Public Class CMethods
    Public Shared Function DeviceDetection(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As IExternGUIControl
        Try
            Return New CDeviceDetection(a_args, a_env)
        Catch ex As Exception
            ' The caption is built from the reflected type and method name, which gives the
            ' qualified name of this function.
            Dim sCaption As String = "Exception occured in " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString + "." + System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim sMsg As String = "Exception occured in " + vbCrLf _
                     & "Assembly: " + System.Reflection.Assembly.GetExecutingAssembly.ToString + vbCrLf _
                     & "Function: " + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString + "." + System.Reflection.MethodBase.GetCurrentMethod().Name + vbCrLf _
                     & "Exception Source: " + ex.Source + vbCrLf _
                     & "Exception Message: " + ex.Message
            a_env.ShowMessage(sMsg, sCaption, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Return Nothing
        End Try
    End Function
End Class
End Namespace
