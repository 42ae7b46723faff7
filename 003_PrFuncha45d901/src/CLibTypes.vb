Imports System
Imports IKS.DTM.PrivateFunctions

Class CLibTypes

    ''' <summary>
    ''' These are dictionary file names, and the private one equals this namespace's name.
    ''' </summary>
    Friend Const DATA_MODEL_DICTIONARY_FILE_NAME As String = "DTMDataModel"
    Friend Const PRIVATE_DICTIONARY_FILE_NAME As String = "PrFunc_ha45d901"

End Class
