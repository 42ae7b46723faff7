' Validation callbacks that the host calls with an argument array and an environment, returning
' True to accept a value and False to reject it. Each check compares argument values and, on
' rejection, loads the GDC_Helpers dictionary, translates it to the environment's language and
' shows the translated message before returning False. ValidateCNumber and CheckCTProtection
' reject only while the current action is validation; at other times they accept.
Option Explicit On
Imports IKS.DTM.PrivateFunctions
Imports IXRIRIO
Imports JALDETO.GUI


Public Class CValidation

    Public Shared Function IsCorrectDeviceType(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Both sides are converted to Integer, so any difference rejects. For example, a default
        ' of 5 with a value of 7 shows the message and returns False.
        If CInt(a_args(0).DefaultValue) <> CInt(a_args(0).Value) Then
            Dim translator As New CJaldetoPrivateGUITranslator(a_env)

            ' The dictionary is added and translation is run for the current language before any
            ' entry is read.
            translator.AddDictionaryFile(CLibTypes.PRIVATE_GDC_HELPERS_DICTIONARY_FILE_NAME)
            translator.RunTranslation(a_env.Language)

            a_env.ShowMessage(translator.GetEntry("msg_InvalidDeviceType"), translator.GetEntry("cap_InvalidDeviceType"), MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Return False
        Else
            Return True
        End If
    End Function

    Public Shared Function IsCorrectHARTRevision(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' Only a value below the default fails. With a default of 5, a value of 6 or 5 passes and
        ' a value of 4 fails. The message uses the same device-type dictionary entries as
        ' IsCorrectDeviceType.
        If CInt(a_args(0).DefaultValue) > CInt(a_args(0).Value) Then
            'Show error
            Dim translator As New CJaldetoPrivateGUITranslator(a_env)

            translator.AddDictionaryFile(CLibTypes.PRIVATE_GDC_HELPERS_DICTIONARY_FILE_NAME)
            translator.RunTranslation(a_env.Language)

            a_env.ShowMessage(translator.GetEntry("msg_InvalidDeviceType"), translator.GetEntry("cap_InvalidDeviceType"), MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

            Return False
        Else
            Return True
        End If
    End Function

    Public Shared Function ValidateCNumber(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        ' The two arguments are compared only during validation. At any other action, the second
        ' argument is overwritten instead.
        If a_env.CurrentAction = TCurrentAction.enumValidate Then
            ' The two values are compared exactly, with no numeric conversion.
            If a_args(0).Value <> a_args(1).Value Then
                'Show error
                Dim translator As New CJaldetoPrivateGUITranslator(a_env)

                translator.AddDictionaryFile(CLibTypes.PRIVATE_GDC_HELPERS_DICTIONARY_FILE_NAME)
                translator.RunTranslation(a_env.Language)

                a_env.ShowMessage(translator.GetEntry("msg_InvalidDeviceType"), translator.GetEntry("cap_InvalidDeviceType"), MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

                Return False
            Else
                Return True
            End If
        Else
            ' Mirroring the first value into the second keeps them equal, so the comparison passes
            ' until the two values diverge.
            a_args(1).Value = a_args(0).Value
            Return True
        End If
    End Function

    ''' <summary>
    ''' If the CT is protected we display a message that he has to unprotect the device
    ''' </summary>
    ''' <param name="a_args">[uint8] DAC_CT_FULL_PROTECT</param>
    ''' <param name="a_env"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckCTProtection(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Try
            ' This constructor receives the dictionary name directly, so no separate
            ' AddDictionaryFile call is needed.
            Dim translator As New CJaldetoPrivateGUITranslator(a_env, CLibTypes.PRIVATE_GDC_HELPERS_DICTIONARY_FILE_NAME, False)
            translator.RunTranslation(a_env.Language)

            ' Bit 7 of the value marks the lock. For example, 129 And 128 gives 128, so it is
            ' locked, while 127 is unlocked. Outside validation, even a locked value is accepted.
            If a_env.CurrentAction = TCurrentAction.enumValidate AndAlso (a_args(0).IntValue And 128) = 128 Then
                'CT is locked
                a_env.ShowMessage(translator.GetEntry("MSG_CTLock"), translator.GetEntry("CAP_CTLock"), _
                    MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Return False
            Else
                'CT is unlocked 
                Return True
            End If

        Catch ex As Exception
            ' The method name is read through reflection, so the message names this function.
            Dim sMethodName As String = System.Reflection.MethodBase.GetCurrentMethod.Name
            Dim sMsg As String = "An Exception occured in Function " + sMethodName + ControlChars.CrLf _
                & "Source:  " + ex.Source + ControlChars.CrLf _
                & "Message: " + ex.Message

            a_env.ShowMessage(sMsg, "Exception occured in Function " + sMethodName, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            ' An exception is treated as a rejection.
            Return False
        End Try
    End Function
End Class
