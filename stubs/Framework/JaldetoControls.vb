' Stand-in for the maker's GUI controls (JALDETO.GUI.Controls), which can't be had: a translated
' button and a parameter row. See README.md.
Imports System.Globalization
Imports IKS.DTM.PrivateFunctions

Namespace JALDETO.GUI.Controls

    ''' <summary>
    ''' A button whose text the translator sets from TranslatorKey. Its padding lets Mono draw the
    ''' text on a button only 21 px high, as the designers make it.
    ''' </summary>
    Public Class CJaldetoButton
        Inherits Button

        Public Sub New()
            Padding = New Padding(0, -1, 0, -1)
        End Sub

        Public Property TranslatorKey() As String = ""

        Public Property ParentBackColorWhite() As Boolean
    End Class

    ''' <summary>Caption, input and unit in one row.</summary>
    Public Class CParameterControl
        Inherits UserControl

        Public Enum e_ParamType
            Edit
            Str
            VALUE_CONTROL
            COMBOBOX_CONTROL
            STRING_CONTROL
        End Enum

        Public Enum e_DataState
            VALID
            INVALID
        End Enum

        Public Event DataChangedByUser(ByVal Sender As CParameterControl)

        Private ReadOnly m_Caption As New Label With {.Dock = DockStyle.Left, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly m_Input As New TextBox With {.Dock = DockStyle.Fill}
        Private ReadOnly m_Unit As New Label With {.Dock = DockStyle.Right, .TextAlign = ContentAlignment.MiddleLeft}
        Private m_Splitter1Pos As Integer = 30
        Private m_Splitter2Pos As Integer = 15
        Private m_SettingValue As Boolean
        Private m_FuncArg As IFunctionArgument

        Public Property ControlType() As e_ParamType
        Public Property Edit() As String = ""
        Public Property Conversion() As Double = 1
        Public Property StringLength() As Integer = 256
        Public Property AppEnv() As IAppEnvironment

        Public Sub New()
            Controls.AddRange(New Control() {m_Input, m_Caption, m_Unit})
            AddHandler m_Input.TextChanged, AddressOf Input_TextChanged
        End Sub

        Public Property Caption() As String
            Get
                Return m_Caption.Text
            End Get
            Set(ByVal a_value As String)
                m_Caption.Text = a_value
            End Set
        End Property

        Public Property Unit() As String
            Get
                Return m_Unit.Text
            End Get
            Set(ByVal a_value As String)
                m_Unit.Text = a_value
            End Set
        End Property

        ''' <summary>Width of the caption, in percent of the row.</summary>
        Public Property Splitter1Pos() As Integer
            Get
                Return m_Splitter1Pos
            End Get
            Set(ByVal a_value As Integer)
                m_Splitter1Pos = a_value
                PerformLayout()
            End Set
        End Property

        ''' <summary>Width of the unit, in percent of the row.</summary>
        Public Property Splitter2Pos() As Integer
            Get
                Return m_Splitter2Pos
            End Get
            Set(ByVal a_value As Integer)
                m_Splitter2Pos = a_value
                PerformLayout()
            End Set
        End Property

        Public Property Value() As String
            Get
                Return m_Input.Text
            End Get
            Set(ByVal a_value As String)
                m_SettingValue = True
                m_Input.Text = a_value
                m_SettingValue = False
            End Set
        End Property

        ''' <summary>Binding an argument shows its name, value and unit.</summary>
        Public Property FuncArg() As IFunctionArgument
            Get
                Return m_FuncArg
            End Get
            Set(ByVal a_value As IFunctionArgument)
                m_FuncArg = a_value
                Caption = a_value.Name
                Value = a_value.Value
                Unit = a_value.Unit
            End Set
        End Property

        Public ReadOnly Property DataState() As e_DataState
            Get
                Dim number As Double
                If Value.Length > StringLength OrElse _
                   (ControlType = e_ParamType.VALUE_CONTROL AndAlso Not Double.TryParse(Value, NumberStyles.Float, CultureInfo.InvariantCulture, number)) Then
                    Return e_DataState.INVALID
                End If
                Return e_DataState.VALID
            End Get
        End Property

        ''' <summary>Shows the bound argument's name in the translator's language.</summary>
        Public Sub SetLanguage(ByVal a_translator As CJaldetoPrivateGUITranslator)
            If m_FuncArg IsNot Nothing Then Caption = a_translator.GetEntry(m_FuncArg.Name)
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            m_Caption.Width = Width * m_Splitter1Pos \ 100
            m_Unit.Width = Width * m_Splitter2Pos \ 100
            MyBase.OnLayout(e)
        End Sub

        Private Sub Input_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not m_SettingValue Then RaiseEvent DataChangedByUser(Me)
        End Sub
    End Class

End Namespace
