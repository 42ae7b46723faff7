' Stand-in for the maker's GUI library (JALDETO.GUI), which can't be had: the dictionary
' translator and the style guide colours. See README.md.
Imports System.IO
Imports System.Xml.Linq
Imports IKS.DTM.PrivateFunctions
Imports JALDETO.GUI.Controls

Namespace JALDETO.GUI

    Public Class CStyleGuideColors
        Public Shared ReadOnly COLOR_BACK_ORIENTATION As Color = Color.FromArgb(204, 222, 240)
    End Class

    ''' <summary>
    ''' Reads dictionaries XMLData\&lt;name&gt;.xml under the application folder. An entry is
    ''' &lt;Entry Key="..." en="..." de="..."/&gt;, one attribute a language.
    ''' </summary>
    Public Class CJaldetoPrivateGUITranslator

        Private ReadOnly m_Env As IAppEnvironment
        Private ReadOnly m_Entries As New Dictionary(Of String, XElement)
        Private ReadOnly m_Controls As New List(Of Control)
        Private m_Language As String = "en"

        Public Sub New(ByVal a_env As IAppEnvironment)
            m_Env = a_env
        End Sub

        ''' <summary>The flag is taken as the runtime takes it; this stand-in has no use for it.</summary>
        Public Sub New(ByVal a_env As IAppEnvironment, ByVal a_dictionaryName As String, ByVal a_flag As Boolean)
            Me.New(a_env)
            AddDictionaryFile(a_dictionaryName)
        End Sub

        Public Sub AddDictionaryFile(ByVal a_name As String)
            Dim doc As XDocument = XDocument.Load(Path.Combine(m_Env.AppPath, "XMLData", a_name & ".xml"))
            For Each entry As XElement In doc.Root.Elements("Entry")
                m_Entries(CStr(entry.Attribute("Key"))) = entry
            Next
        End Sub

        Public Sub AddDictionaryFile(ByVal a_type As Type)
            AddDictionaryFile(a_type.Namespace)
        End Sub

        Public Sub RegisterCtrl(ByVal a_control As Control)
            m_Controls.Add(a_control)
        End Sub

        Public Sub RunTranslation(ByVal a_language As String)
            m_Language = a_language
            For Each ctrl As Control In m_Controls
                If ctrl.IsDisposed Then Continue For
                If TypeOf ctrl Is CJaldetoButton Then
                    ctrl.Text = GetEntry(CType(ctrl, CJaldetoButton).TranslatorKey)
                ElseIf TypeOf ctrl Is CParameterControl Then
                    CType(ctrl, CParameterControl).SetLanguage(Me)
                End If
            Next
        End Sub

        Public Function GetEntry(ByVal a_key As String) As String
            Dim entry As XElement = Nothing
            If a_key Is Nothing OrElse Not m_Entries.TryGetValue(a_key, entry) Then Return a_key
            Dim text As XAttribute = If(entry.Attribute(m_Language), entry.Attribute("en"))
            Return If(text Is Nothing, a_key, text.Value)
        End Function
    End Class

End Namespace
