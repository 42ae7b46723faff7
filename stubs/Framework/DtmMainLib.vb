' Stand-in for the maker's DTM base library (DtmMainLib) and FDT runtime registration
' (IKS.DTM.FDT.Runtime), which can't be had. No FDT frame interface is rebuilt. See README.md.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace DtmMainLib.DtmMain

    Public Class CDtmMainPrototypeHART
        ''' <summary>Both are taken as the FDT base takes them; this stand-in has no use for them.</summary>
        Public Sub New(ByVal a_installationPath As String, ByVal a_flag As Boolean)
        End Sub

        ''' <summary>Nothing until the frame gives the DTM its runtime context.</summary>
        Public Property RTContext() As Object

        Public Overridable Sub AboutDialog()
        End Sub
    End Class

End Namespace

Namespace DtmMainLib.GUI

    Public Class CJaldetoActiveXInterface
        Inherits UserControl
    End Class

End Namespace

Namespace IKS.DTM.FDT.Runtime

    ''' <summary>
    ''' Registers DTM classes for the frames under HKEY_CURRENT_USER\Software\FDT\DTM\&lt;ProgId&gt;
    ''' (Mono keeps the registry in files, with key names in lower case).
    ''' </summary>
    Public Class CRTRegisterServices

        Public Enum RTCommProtocolId
            commProtocolHART
        End Enum

        Private Const DTM_KEY As String = "Software\FDT\DTM"

        Public Shared Sub Register(ByVal a_type As Type, ByVal a_protocol As RTCommProtocolId)
            Dim progId As String = ProgIdOf(a_type)
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(DTM_KEY & "\" & progId)
                key.SetValue("ProgId", progId)
                key.SetValue("Protocol", a_protocol.ToString())
                key.SetValue("Assembly", a_type.Assembly.FullName)
            End Using
        End Sub

        Public Shared Sub Unregister(ByVal a_type As Type)
            Registry.CurrentUser.DeleteSubKeyTree(DTM_KEY & "\" & ProgIdOf(a_type), False)
        End Sub

        ''' <summary>The ProgIds registered for a protocol.</summary>
        Public Shared Function GetRegistered(ByVal a_protocol As RTCommProtocolId) As List(Of String)
            Dim result As New List(Of String)
            Using root As RegistryKey = Registry.CurrentUser.OpenSubKey(DTM_KEY)
                If root Is Nothing Then Return result
                For Each progId As String In root.GetSubKeyNames()
                    Using key As RegistryKey = root.OpenSubKey(progId)
                        If CStr(key.GetValue("Protocol")) = a_protocol.ToString() Then result.Add(CStr(key.GetValue("ProgId")))
                    End Using
                Next
            End Using
            Return result
        End Function

        Private Shared Function ProgIdOf(ByVal a_type As Type) As String
            Dim attr As ProgIdAttribute = CType(Attribute.GetCustomAttribute(a_type, GetType(ProgIdAttribute)), ProgIdAttribute)
            Return If(attr Is Nothing, a_type.FullName, attr.Value)
        End Function
    End Class

End Namespace
