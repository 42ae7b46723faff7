' Stand-in for the maker's DTM runtime interfaces (IKS.DTM.PrivateFunctions), which can't be had.
' It holds only what the project's files call, and the runtime's own argument and environment
' classes that the frame hands in. See README.md.
Imports System.Globalization
Imports System.IO

Namespace IKS.DTM.PrivateFunctions

    <Flags()> Public Enum TParameterFlags
        enumParameterNone = 0
        enumParameterModified = 1
        enumParameterInvalid = 2
    End Enum

    Public Enum TCurrentAction
        enumOther = 0
        enumValidate = 1
    End Enum

    Public Enum TValidateType
        VALIDATEONLY = 0
    End Enum

    Public Interface IFunctionArgument
        Property Value() As String
        ReadOnly Property IntValue() As Integer
        Property DoubleValue() As Double
        ReadOnly Property DefaultValue() As String
        Property ParameterFlags() As TParameterFlags
        Property ErrorMessage() As String
        ReadOnly Property ID() As String
        ReadOnly Property Name() As String
        ReadOnly Property Unit() As String
        ReadOnly Property CommunicationItem() As String
    End Interface

    Public Interface IAppEnvironment
        Function ShowMessage(ByVal a_text As String, ByVal a_caption As String, ByVal a_buttons As MessageBoxButtons, _
                             ByVal a_icon As MessageBoxIcon, ByVal a_defaultButton As MessageBoxDefaultButton) As DialogResult
        ReadOnly Property Language() As String
        ReadOnly Property AppPath() As String
        ReadOnly Property CurrentAction() As TCurrentAction
    End Interface

    Public Interface IExternGUIControl
        Event UpdateData()
        Sub SetLanguage(ByVal a_strLanguage As String)
        Sub UpdateDataFromExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Sub UpdateDataToExternalControl(ByVal a_parameters() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        Function Close() As Boolean
    End Interface

    Public Interface ICommunicationItemEventArgs
        ReadOnly Property Item() As String
        ReadOnly Property ResponseCode() As Byte()
        ReadOnly Property ResponseCodeText() As String
        ReadOnly Property ResponseCodeClass() As Integer
    End Interface

    Public Interface IReadItemEventArgs
        Inherits ICommunicationItemEventArgs
    End Interface

    Public Interface ICommunication
        Event ErrorAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Event ReadAsyncEvent(ByVal a_args As IReadItemEventArgs)
        Event WriteAsyncEvent(ByVal a_args As ICommunicationItemEventArgs)
        Sub openConnection(ByVal a_type As TValidateType)
        Sub writeAsync(ByVal a_item As String, ByVal a_value As String)
        Sub abortAllAsync()
        Sub closeConnection()
    End Interface

    ''' <summary>
    ''' The runtime's function argument. Every argument made joins the frame's parameter set under
    ''' its ID, where IKS.DTM.GUI.ParameterControl finds it.
    ''' </summary>
    Public Class CFunctionArgument
        Implements IFunctionArgument

        Public Shared ReadOnly ParameterSet As New Dictionary(Of String, CFunctionArgument)

        Private m_Value As String
        Private m_DefaultValue As String
        Private m_Flags As TParameterFlags
        Private m_ErrorMessage As String = ""
        Private m_ID As String
        Private m_Name As String
        Private m_Unit As String
        Private m_CommunicationItem As String

        Public Sub New(ByVal a_id As String, ByVal a_name As String, ByVal a_value As String, _
                       Optional ByVal a_unit As String = "", Optional ByVal a_defaultValue As String = "", _
                       Optional ByVal a_communicationItem As String = "")
            m_ID = a_id
            m_Name = a_name
            m_Value = a_value
            m_Unit = a_unit
            m_DefaultValue = a_defaultValue
            m_CommunicationItem = a_communicationItem
            ParameterSet(a_id) = Me
        End Sub

        Public Property Value() As String Implements IFunctionArgument.Value
            Get
                Return m_Value
            End Get
            Set(ByVal a_value As String)
                m_Value = a_value
            End Set
        End Property

        Public ReadOnly Property IntValue() As Integer Implements IFunctionArgument.IntValue
            Get
                Return Convert.ToInt32(DoubleValue)
            End Get
        End Property

        Public Property DoubleValue() As Double Implements IFunctionArgument.DoubleValue
            Get
                Return Double.Parse(m_Value, NumberStyles.Float, CultureInfo.InvariantCulture)
            End Get
            Set(ByVal a_value As Double)
                m_Value = a_value.ToString("R", CultureInfo.InvariantCulture)
            End Set
        End Property

        Public ReadOnly Property DefaultValue() As String Implements IFunctionArgument.DefaultValue
            Get
                Return m_DefaultValue
            End Get
        End Property

        Public Property ParameterFlags() As TParameterFlags Implements IFunctionArgument.ParameterFlags
            Get
                Return m_Flags
            End Get
            Set(ByVal a_value As TParameterFlags)
                m_Flags = a_value
            End Set
        End Property

        Public Property ErrorMessage() As String Implements IFunctionArgument.ErrorMessage
            Get
                Return m_ErrorMessage
            End Get
            Set(ByVal a_value As String)
                m_ErrorMessage = a_value
            End Set
        End Property

        Public ReadOnly Property ID() As String Implements IFunctionArgument.ID
            Get
                Return m_ID
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IFunctionArgument.Name
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Unit() As String Implements IFunctionArgument.Unit
            Get
                Return m_Unit
            End Get
        End Property

        Public ReadOnly Property CommunicationItem() As String Implements IFunctionArgument.CommunicationItem
            Get
                Return m_CommunicationItem
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The runtime's application environment. Messages go to standard output and take their
    ''' answer from AnswerReader; no window is opened.
    ''' </summary>
    Public Class CAppEnvironment
        Implements IAppEnvironment

        Public AnswerReader As TextReader = Console.In
        Public Communication As ICommunication
        Private m_Language As String = "en"
        Private m_AppPath As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
        Private m_CurrentAction As TCurrentAction = TCurrentAction.enumOther

        Public Function ShowMessage(ByVal a_text As String, ByVal a_caption As String, ByVal a_buttons As MessageBoxButtons, _
                                    ByVal a_icon As MessageBoxIcon, ByVal a_defaultButton As MessageBoxDefaultButton) As DialogResult Implements IAppEnvironment.ShowMessage
            Dim choices() As DialogResult
            Select Case a_buttons
                Case MessageBoxButtons.OKCancel
                    choices = New DialogResult() {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo
                    choices = New DialogResult() {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.YesNoCancel
                    choices = New DialogResult() {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case Else
                    choices = New DialogResult() {DialogResult.OK}
            End Select
            Dim defaultResult As DialogResult = choices(Math.Min(CInt(a_defaultButton) \ 256, choices.Length - 1))

            Console.WriteLine("[{0}] {1}", a_caption, a_text)
            Console.WriteLine("  answer ({0}), default {1}:", String.Join("/", choices), defaultResult)
            Dim answer As String = AnswerReader.ReadLine()
            For Each choice As DialogResult In choices
                If answer IsNot Nothing AndAlso String.Equals(answer.Trim(), choice.ToString(), StringComparison.OrdinalIgnoreCase) Then
                    Return choice
                End If
            Next
            Return defaultResult
        End Function

        Public Property Language() As String Implements IAppEnvironment.Language
            Get
                Return m_Language
            End Get
            Set(ByVal a_value As String)
                m_Language = a_value
            End Set
        End Property

        Public Property AppPath() As String Implements IAppEnvironment.AppPath
            Get
                Return m_AppPath
            End Get
            Set(ByVal a_value As String)
                m_AppPath = a_value
            End Set
        End Property

        Public Property CurrentAction() As TCurrentAction Implements IAppEnvironment.CurrentAction
            Get
                Return m_CurrentAction
            End Get
            Set(ByVal a_value As TCurrentAction)
                m_CurrentAction = a_value
            End Set
        End Property
    End Class

End Namespace
