' Stand-in for the maker's GUI library (JALDETO.GUI), which can't be had: the base classes of the
' dialogs that the private functions return, and the method progress bar. See README.md.
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI.Controls

Namespace JALDETO.GUI

    ''' <summary>
    ''' Back, Next and Cancel buttons. Next moves to State + 1 (up to Steps), Back to State - 1 and
    ''' Cancel to 0; each click raises StateChanged with the clicked button and the new state.
    ''' </summary>
    Public Class CJaldetoProgressBar
        Inherits UserControl

        Public Event StateChanged(ByVal a_button As CJaldetoButton, ByVal a_newState As Integer)

        Public ReadOnly BackButton As New CJaldetoButton With {.Text = "< Back", .Location = New Point(8, 24)}
        Public ReadOnly NextButton As New CJaldetoButton With {.Text = "Next >", .Location = New Point(96, 24)}
        Public ReadOnly CancelButton As New CJaldetoButton With {.Text = "Cancel", .Location = New Point(184, 24)}
        Private m_Steps As Integer = 1
        Private m_State As Integer

        Public Sub New()
            Height = 72
            Dock = DockStyle.Bottom
            Controls.AddRange(New Control() {BackButton, NextButton, CancelButton})
            AddHandler BackButton.Click, Sub() GoToState(BackButton, m_State - 1)
            AddHandler NextButton.Click, Sub() GoToState(NextButton, m_State + 1)
            AddHandler CancelButton.Click, Sub() GoToState(CancelButton, 0)
            State = 0
        End Sub

        Public Property Steps() As Integer
            Get
                Return m_Steps
            End Get
            Set(ByVal a_value As Integer)
                m_Steps = a_value
                State = m_State
            End Set
        End Property

        Public Property State() As Integer
            Get
                Return m_State
            End Get
            Set(ByVal a_value As Integer)
                m_State = Math.Max(0, Math.Min(a_value, m_Steps))
                BackButton.Enabled = m_State > 0
                NextButton.Enabled = m_State < m_Steps
            End Set
        End Property

        Private Sub GoToState(ByVal a_button As CJaldetoButton, ByVal a_state As Integer)
            State = a_state
            RaiseEvent StateChanged(a_button, m_State)
        End Sub
    End Class

    ''' <summary>What the dialogs handed to the frame share: their arguments, environment and translator.</summary>
    Public MustInherit Class CJaldetoAuxGUIBase
        Inherits UserControl
        Implements IExternGUIControl

        Public Event UpdateData() Implements IExternGUIControl.UpdateData

        Private m_Args() As IFunctionArgument
        Private m_Env As IAppEnvironment
        Private ReadOnly m_Translator As CJaldetoPrivateGUITranslator

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            m_Args = a_args
            m_Env = a_env
            m_Translator = New CJaldetoPrivateGUITranslator(a_env)
        End Sub

        Public ReadOnly Property FunctionArguments() As IFunctionArgument()
            Get
                Return m_Args
            End Get
        End Property

        Public ReadOnly Property AppEnvironment() As IAppEnvironment
            Get
                Return m_Env
            End Get
        End Property

        Public ReadOnly Property Translator() As CJaldetoPrivateGUITranslator
            Get
                Return m_Translator
            End Get
        End Property

        Public Overridable Sub SetLanguage(ByVal a_strLanguage As String) Implements IExternGUIControl.SetLanguage
            m_Translator.RunTranslation(a_strLanguage)
        End Sub

        ''' <summary>Hands the dialog's argument values on to the given arguments.</summary>
        Public Overridable Sub UpdateDataFromExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl.UpdateDataFromExternalControl
            For i As Integer = 0 To Math.Min(m_Args.Length, a_parameters.Length) - 1
                If m_Args(i) IsNot a_parameters(i) Then
                    a_parameters(i).Value = m_Args(i).Value
                    a_parameters(i).ParameterFlags = m_Args(i).ParameterFlags
                End If
            Next
        End Sub

        Public Overridable Sub UpdateDataToExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment) Implements IExternGUIControl.UpdateDataToExternalControl
            m_Args = a_parameters
            m_Env = a_env
        End Sub

        Public Overridable Function Close() As Boolean Implements IExternGUIControl.Close
            Return True
        End Function

        Public Sub RaiseUpdateDataEvent()
            RaiseEvent UpdateData()
        End Sub
    End Class

    ''' <summary>A dialog with a caption, a page and the progress bar, handed to the frame.</summary>
    Public Class CJaldetoAuxGUIMethod
        Inherits CJaldetoAuxGUIBase

        Protected WithEvents CJaldetoProgressBar1 As New CJaldetoProgressBar
        ''' <summary>The device that the environment holds, or Nothing when none is connected.</summary>
        Protected WithEvents ICommunication As IKS.DTM.PrivateFunctions.ICommunication
        Private ReadOnly m_CaptionLabel As New Label With {.Dock = DockStyle.Top, .Height = 32, .Font = New Font("Arial", 9.5!, FontStyle.Bold)}
        Private m_TranslatorKey As String = ""

        Public Sub New()
            Controls.Add(CJaldetoProgressBar1)
            Controls.Add(m_CaptionLabel)
        End Sub

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.New(a_args, a_env)
            Controls.Add(CJaldetoProgressBar1)
            Controls.Add(m_CaptionLabel)
            If TypeOf a_env Is CAppEnvironment Then ICommunication = CType(a_env, CAppEnvironment).Communication
        End Sub

        Public Property Caption() As String
            Get
                Return m_CaptionLabel.Text
            End Get
            Set(ByVal a_value As String)
                m_CaptionLabel.Text = a_value
            End Set
        End Property

        Public Property TranslatorKey() As String
            Get
                Return m_TranslatorKey
            End Get
            Set(ByVal a_value As String)
                m_TranslatorKey = a_value
            End Set
        End Property

        Public Property Steps() As Integer
            Get
                Return CJaldetoProgressBar1.Steps
            End Get
            Set(ByVal a_value As Integer)
                CJaldetoProgressBar1.Steps = a_value
            End Set
        End Property

        Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
            MyBase.SetLanguage(a_strLanguage)
            If m_TranslatorKey <> "" Then Caption = Translator.GetEntry(m_TranslatorKey)
        End Sub

        Protected Overridable Sub StateChanged(ByVal a_button As CJaldetoButton, ByVal a_newState As Integer)
        End Sub

        Private Sub CJaldetoProgressBar1_StateChanged(ByVal a_button As CJaldetoButton, ByVal a_newState As Integer) Handles CJaldetoProgressBar1.StateChanged
            StateChanged(a_button, a_newState)
        End Sub

        Protected Overridable Sub ICommunication_ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles ICommunication.ErrorAsyncEvent
        End Sub

        Protected Overridable Sub ICommunication_ReadAsyncEvent(ByVal a_args As IReadItemEventArgs) Handles ICommunication.ReadAsyncEvent
        End Sub

        Protected Overridable Sub ICommunication_WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs) Handles ICommunication.WriteAsyncEvent
        End Sub
    End Class

    ''' <summary>A dialog page without the progress bar, handed to the frame.</summary>
    Public Class CJaldetoAuxPrivateGUI
        Inherits CJaldetoAuxGUIBase

        Public Event UpdateDataToExternalControlFinished()

        Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.New(a_args, a_env)
        End Sub

        Public Overrides Sub UpdateDataToExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
            MyBase.UpdateDataToExternalControl(a_parameters, a_env)
            RaiseEvent UpdateDataToExternalControlFinished()
        End Sub
    End Class

End Namespace
