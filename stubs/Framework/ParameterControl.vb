' Stand-in for the maker's DTM parameter control (IKS.DTM.GUI.ParameterControl), which can't be
' had: it shows and edits the frame's parameter with the given ID. See README.md.
Imports IKS.DTM.PrivateFunctions

Namespace IKS.DTM.GUI.ParameterControl

    Public Class ParameterControl
        Inherits UserControl

        ''' <summary>Raised when the user has changed a parameter; the frame then updates the open dialog.</summary>
        Public Shared Event ParameterChanged(ByVal a_parameter As IFunctionArgument)

        Private ReadOnly m_Label As New Label With {.Dock = DockStyle.Left, .Width = 100, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly m_Input As New TextBox With {.Dock = DockStyle.Fill}
        Private m_ParameterId As String
        Private m_Parameter As CFunctionArgument

        Public Sub New()
            Controls.AddRange(New Control() {m_Input, m_Label})
            AddHandler m_Input.Validated, AddressOf Input_Validated
        End Sub

        Public Property ParameterId() As String
            Get
                Return m_ParameterId
            End Get
            Set(ByVal a_value As String)
                m_ParameterId = a_value
                m_Parameter = CFunctionArgument.ParameterSet(a_value)
                m_Label.Text = m_Parameter.Name & If(m_Parameter.Unit = "", "", " [" & m_Parameter.Unit & "]")
                m_Input.Text = m_Parameter.Value
            End Set
        End Property

        Public Property LabelWidth() As Integer
            Get
                Return m_Label.Width
            End Get
            Set(ByVal a_value As Integer)
                m_Label.Width = a_value
            End Set
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return m_Parameter.Value
            End Get
        End Property

        Private Sub Input_Validated(ByVal sender As Object, ByVal e As EventArgs)
            If m_Input.Text = m_Parameter.Value Then Return
            m_Parameter.Value = m_Input.Text
            RaiseEvent ParameterChanged(m_Parameter)
        End Sub
    End Class

End Namespace
