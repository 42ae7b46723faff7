' Holds two name constants and a shared helper that reports a refused device read or write to the
' user as an error message box through the application environment.
Imports System
Imports IKS.DTM.PrivateFunctions

Class CLibTypes

    Friend Const DATA_MODEL_DICTIONARY_FILE_NAME As String = "DTMDataModel"
    Friend Const PRIVATE_DICTIONARY_FILE_NAME As String = "PrFunc_ha45d901"

    ''' <summary>Shows a refused read or write of the device, as the simulation does.</summary>
    Friend Shared Sub ShowCommunicationError(ByVal a_env As IAppEnvironment, ByVal a_args As ICommunicationItemEventArgs)
        ' The message joins the item, the first response code, its text and its class, so
        ' ResponseCode must hold at least one entry or the indexing throws.
        a_env.ShowMessage("Error reading/writing " + a_args.Item _
                          + vbNewLine + "Response Code: " + a_args.ResponseCode(0).ToString _
                          + vbNewLine + "Error Message: " + a_args.ResponseCodeText _
                          + vbNewLine + "Error Class: " + a_args.ResponseCodeClass.ToString, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Sub

End Class
