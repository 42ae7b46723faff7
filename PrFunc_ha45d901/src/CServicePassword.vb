Imports IKS.DTM.PrivateFunctions

''' <summary>
''' Sets the service password of the device. Argument 0 is the service password parameter; its
''' CommunicationItem receives the new password.
''' </summary>
Public Class CServicePassword

#Region "Constants"
    ''' <summary>
    ''' Position of the service password in FunctionArguments. The password control is bound to it,
    ''' and its CommunicationItem is the write target.
    ''' </summary>
    Const PASSWORD_INDEX As Integer = 0
#End Region

#Region "Class members"
    ''' <summary>
    ''' Dictionary key of the instruction label. StateChanged and the write handler change it, then
    ''' call SetLanguage, which shows its translation.
    ''' </summary>
    Private m_Instruction As String = "SP_Description"
    ''' <summary>
    ''' Stays False until the argument constructor has finished, so SetLanguage and StateChanged
    ''' return early before the controls exist.
    ''' </summary>
    Private m_ComponentsInitialized As Boolean = False
    ''' <summary>The password being written; it reaches argument 0 when the write completes.</summary>
    Private m_Password As String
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

        ' The password control gets the environment and argument 0. It stays hidden until state 1.
        Pwd_Password.AppEnv = Me.AppEnvironment
        Pwd_Password.FuncArg = Me.FunctionArguments(PASSWORD_INDEX)
        Pwd_Password.Visible = False

        Me.Translator.AddDictionaryFile(CLibTypes.PRIVATE_DICTIONARY_FILE_NAME)
        ' Registering the control lets the translator update its texts on a language change.
        Me.Translator.RegisterCtrl(Pwd_Password)

        m_ComponentsInitialized = True

        Me.SetLanguage(a_env.Language)
    End Sub

#End Region

#Region "Protected: routines"

    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        MyBase.SetLanguage(a_strLanguage)

        If Not m_ComponentsInitialized Then
            Exit Sub
        End If

        Lbl_Instruction.Text = Me.Translator.GetEntry(m_Instruction)
    End Sub

    '..............................................................................
    ' STATES
    ' 0: the dialog says what it does
    ' 1: the user types the new password
    ' 2: the password is written to the device
    '..............................................................................

    Protected Overrides Sub StateChanged(ByVal sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal NewState As Integer)
        If Not m_ComponentsInitialized Then Exit Sub

        ' The state sets both the instruction key and the visibility of the password field. Other
        ' states only refresh the label.
        Select Case NewState
            Case 0
                m_Instruction = "SP_Description"
                Pwd_Password.Visible = False
            Case 1
                m_Instruction = "SP_EnterPassword"
                Pwd_Password.Visible = True
            Case 2
                If Me.ICommunication Is Nothing Then
                    Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("MsgConnectionNotEstablished"), Me.Translator.GetEntry("CaptionNoConnection"), _
                                                  MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    ' Without a connection the dialog stays in state 1, so the typed password
                    ' remains available.
                    CJaldetoProgressBar1.State = 1
                Else
                    ' The password is kept in a field and copied into argument 0 only when the
                    ' write succeeds, so a failed write leaves the argument unchanged.
                    m_Password = Pwd_Password.Value
                    m_Instruction = "SP_Writing"
                    Pwd_Password.Visible = False
                    Me.ICommunication.openConnection(TValidateType.VALIDATEONLY)
                    Me.ICommunication.writeAsync(Me.FunctionArguments(PASSWORD_INDEX).CommunicationItem, m_Password)
                End If
        End Select
        ' Refreshes the instruction label to the key chosen above.
        SetLanguage(Me.AppEnvironment.Language)
    End Sub

    Protected Overrides Sub ICommunication_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("SP_PasswordSet"), Me.Translator.GetEntry("ServicePassword"), _
                                      MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Me.ICommunication.closeConnection()
        m_Instruction = "SP_PasswordSet"
        SetLanguage(Me.AppEnvironment.Language)
        ' Argument 0 receives the new password only after the device has accepted it.
        ' RaiseUpdateDataEvent then reports the change.
        Me.FunctionArguments(PASSWORD_INDEX).Value = m_Password
        RaiseUpdateDataEvent()
    End Sub

    Protected Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        ' Pending asynchronous operations are aborted before the connection is closed.
        Me.ICommunication.abortAllAsync()
        Me.ICommunication.closeConnection()
        CLibTypes.ShowCommunicationError(Me.AppEnvironment, a_args)
        CJaldetoProgressBar1.State = 1
        ' Calls StateChanged directly so the password field and the entry instruction come back
        ' after the error.
        StateChanged(Nothing, 1)
    End Sub

#End Region

End Class
