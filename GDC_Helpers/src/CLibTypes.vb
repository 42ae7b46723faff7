' Shared file names for the data-model XML and the helpers' translation dictionary.
Option Explicit On
Option Strict On
Friend Class CLibTypes
    Friend Const DATA_MODEL_DICTIONARY_FILE_NAME As String = "DTMDataModel"

    Friend Const PRIVATE_GDC_HELPERS_DICTIONARY_FILE_NAME As String = "GDC_Helpers"

End Class
