Imports IKS.DTM.PrivateFunctions

''' <summary>
''' Resets a counter of the device. Argument 0 is the counter's reset command; its value is
''' written to its CommunicationItem.
''' </summary>
Public Class CResetPBCounter

#Region "Constants"
    ''' <summary>
    ''' Position of the reset command in FunctionArguments. Its CommunicationItem is the write
    ''' target and its Value is the data written.
    ''' </summary>
    Const RESET_COMMAND_INDEX As Integer = 0
#End Region

#Region "Class members"
    ''' <summary>
    ''' Set True only at the end of the argument constructor, so SetLanguage and StateChanged do
    ''' nothing before the controls and translator are ready, or when the parameterless constructor
    ''' is used.
    ''' </summary>
    Private m_ComponentsInitialized As Boolean = False
#End Region

#Region "Public: routines"

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal a_args As IFunctionArgument(), ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The private dictionary must be loaded before SetLanguage below, which reads
        ' RC_Description from it.
        Me.Translator.AddDictionaryFile(CLibTypes.PRIVATE_DICTIONARY_FILE_NAME)

        m_ComponentsInitialized = True

        Me.SetLanguage(a_env.Language)
    End Sub

#End Region

#Region "Protected: routines"

    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        MyBase.SetLanguage(a_strLanguage)

        ' Guards against calls made before construction finishes, when the label text cannot yet
        ' be looked up.
        If Not m_ComponentsInitialized Then
            Exit Sub
        End If

        Lbl_Instruction.Text = Me.Translator.GetEntry("RC_Description")
    End Sub

    '..............................................................................
    ' STATES
    ' 0: the dialog says what it does
    ' 1: the user confirms, and the reset command is written to the device
    '..............................................................................

    Protected Overrides Sub StateChanged(ByVal sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal NewState As Integer)
        ' Only the move to state 1 acts. Returning to state 0 needs no work here.
        If Not m_ComponentsInitialized OrElse NewState <> 1 Then Exit Sub

        If Me.ICommunication Is Nothing Then
            Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("MsgConnectionNotEstablished"), Me.Translator.GetEntry("CaptionNoConnection"), _
                                          MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' Sends the progress bar back to state 0 so the user can try again once connected.
            CJaldetoProgressBar1.State = 0
        ElseIf Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("RC_Question"), Me.Translator.GetEntry("ResetPBCounter"), _
                                             MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
            ' The connection stays open until WriteAsyncEvent or ErrorAsyncEvent closes it.
            Me.ICommunication.openConnection(TValidateType.VALIDATEONLY)
            ' The write is asynchronous. Its outcome arrives in one of the two event handlers
            ' below, not here.
            Me.ICommunication.writeAsync(Me.FunctionArguments(RESET_COMMAND_INDEX).CommunicationItem, Me.FunctionArguments(RESET_COMMAND_INDEX).Value)
        Else
            ' A cancelled confirmation writes nothing and returns to the first state.
            CJaldetoProgressBar1.State = 0
        End If
    End Sub

    Protected Overrides Sub ICommunication_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        ' Reports success before the connection is closed.
        Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("RC_CounterReset"), Me.Translator.GetEntry("ResetPBCounter"), _
                                      MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Me.ICommunication.closeConnection()
    End Sub

    Protected Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        ' Pending asynchronous operations are aborted before the connection is closed, so none of
        ' them completes on a closed connection.
        Me.ICommunication.abortAllAsync()
        Me.ICommunication.closeConnection()
        CLibTypes.ShowCommunicationError(Me.AppEnvironment, a_args)
        ' After a failure the dialog returns to state 0.
        CJaldetoProgressBar1.State = 0
    End Sub

#End Region

End Class
