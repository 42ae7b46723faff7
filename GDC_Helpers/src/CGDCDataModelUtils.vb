Option Explicit On 
Option Strict On
Option Infer Off

Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI

Imports IXRIRIO.TurboDataSet
Imports IXRIRIO.CommonTools2

Public Class CGDCDataModelUtils
    ''' <summary>
    ''' a_args(0) selects the name layout. 1 returns a_args(1) as is, 2 joins a_args(2) and
    ''' a_args(3) with one blank, and any other value gives "".
    ''' </summary>
    Public Shared Function setName(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String

        Try
            Select Case a_args(0).IntValue
                Case 1
                    setName = a_args(1).Value
                Case 2
                    setName = a_args(2).Value + " " + a_args(3).Value
                Case Else
                    setName = ""
            End Select
        Catch ex As Exception
            Dim sMsg As String = "An Exception occured in Function JALDETO.Tools.CCommonFunctions.ChangeParameterLabelText" + ControlChars.CrLf _
                & "Source:  " + ex.Source + ControlChars.CrLf _
                & "Message: " + ex.Message

            ' Errors are shown to the user and turned into an empty name instead of being
            ' rethrown.
            a_env.ShowMessage(sMsg, "Exception occured in Function JALDETO.Tools.CCommonFunctions.ChangeParameterLabelText", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Copies a value from a Dependent table to a dependent parameter. The value from the Key column of the Dependent table (a_args(0)) is used to
    ''' get the values from the column defined by a_args(1). A_args(2) must be a dependent parameter.
    ''' </summary>
    ''' <param name="a_args"></param>
    ''' <param name="a_env"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CopyDependentValue(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Try
            Dim dtm As New CTurboDataSet
            ' The data model file is looked for first under the application folder and then one
            ' folder up. If neither exists, the user is told and nothing is copied.
            Dim strDM_filePath As String = a_env.AppPath + "\XMLData\" + CLibTypes.DATA_MODEL_DICTIONARY_FILE_NAME + ".xml"
            If IO.File.Exists(strDM_filePath) Then
                dtm.readXml(strDM_filePath)
            Else
                strDM_filePath = a_env.AppPath + "\..\XMLData\" + CLibTypes.DATA_MODEL_DICTIONARY_FILE_NAME + ".xml"
                If IO.File.Exists(strDM_filePath) Then
                    dtm.readXml(strDM_filePath)
                Else
                    a_env.ShowMessage("DataModel.xml not found!", "Error in Function GDC_Helpers.Functions.CopyDependentValue", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Return False
                End If
            End If

            ' get the table 
            Dim xTable As CTurboDataTable = dtm.getTable(a_args(1).Value)
            ' The arguments from index 3 onward must be listed in the same order as the table
            ' rows, because the row number picks the source argument.
            Dim iRowCount As Integer = xTable.getRowCount
            Dim columnIndex As Integer = xTable.indexOfColumn("Value")
            Dim iRowIdx As Integer
            For iRowIdx = 0 To iRowCount - 1
                ' A row whose "Value" column equals a_args(0) copies a_args(row + 3) into
                ' a_args(2). For example, a match in row 0 copies a_args(3) and a match in row 2
                ' copies a_args(5).
                If xTable.getItem(columnIndex, iRowIdx) = a_args(0).Value Then
                    a_args(2).Value = a_args(iRowIdx + 3).Value
                    Exit For
                End If
            Next
            ' When no row matches, a_args(2) keeps its old value and the result is still True.
            Return True
        Catch ex As Exception
            Dim sMsg As String = "An Exception occured in Function JALDETO.Tools.CCommonFunctions.CopyCounterSetValue" + ControlChars.CrLf _
                & "Source:  " + ex.Source + ControlChars.CrLf _
                & "Message: " + ex.Message

            a_env.ShowMessage(sMsg, "Exception occured in Function JALDETO.Tools.CCommonFunctions.CopyCounterSetValue", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    Public Shared Function ShowYesNoDlg_CopyValue(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Try
            ' The copy is made before the dialog, so a_args(2) holds a_args(3) whether the user
            ' answers Yes or No. The answer only decides the return value.
            a_args(2).Value = a_args(3).Value
            If a_env.ShowMessage(a_args(0).Value, a_args(1).Value, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Dim sMsg As String = "An Exception occured in Function JALDETO.Tools.CCommonDialogs.ShowYesNoDlg" + ControlChars.CrLf _
                & "Source:  " + ex.Source + ControlChars.CrLf _
                & "Message: " + ex.Message

            a_env.ShowMessage(sMsg, "Exception occured in Function JALDETO.Tools.CCommonDialogs.ShowYesNoDlg", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' With this Function you can reset the modify flag of a DTM Parameter.
    ''' The argument is a dependent DTM parameter by which the modify flag of the dependent parameter gets reset.
    ''' </summary>
    ''' <param name="a_args">[String ref] DependentParameter for which the modified flag will be reset.</param>
    ''' <param name="a_env"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ResetModifiedFlag(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String

        ' And Not clears just the modified bit and leaves every other flag as it was. The function
        ' always returns "".
        If (a_args(0).ParameterFlags And TParameterFlags.enumParameterModified) = TParameterFlags.enumParameterModified Then
            a_args(0).ParameterFlags = a_args(0).ParameterFlags And Not TParameterFlags.enumParameterModified
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Inserts a blank after every four characters of the value in a_args(1).
    ''' If a_args(0) is 0 the empty string "" will be returned.
    ''' </summary>
    ''' <param name="a_args">a_args(0) = binary format info
    ''' a_args(1) = Display format string 
    ''' </param>
    ''' <param name="a_env"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ByteArrayToHexString(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
        ' A zero in a_args(0) switches the grouping off and yields "".
        If a_args(0).IntValue <> 0 Then
            Try
                Dim str As String = a_args(1).Value
                Dim i As Integer = 0
                ' A blank is inserted after each group of four characters only while more than
                ' four remain, so no trailing blank appears. For example, "123456789" becomes
                ' "1234 5678 9" and "1234" stays unchanged.
                While str.Length - i > 4
                    i += 4
                    str = str.Insert(i, " ")
                    i += 1
                End While
                Return str
            Catch ex As Exception
                Return ""
            End Try
        Else
            Return ""
        End If
    End Function
End Class
