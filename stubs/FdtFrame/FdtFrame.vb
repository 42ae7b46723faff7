' Stand-in for an FDT frame application, which can't be had. It does the frame's part and no
' more: it creates the DTM by its ProgId, registers it as regasm does, hosts its GUI control and
' calls the private functions as the DTM runtime does. See README.md.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports IKS.DTM.FDT.Runtime
Imports IKS.DTM.GUI.ParameterControl
Imports IKS.DTM.PrivateFunctions

Module FdtFrame

    Const DTM_ASSEMBLY As String = "ha45d901_1_00"
    ''' <summary>The assemblies whose private functions the DTM runtime calls.</summary>
    ReadOnly FUNCTION_ASSEMBLIES As String() = {"GDCHelpers", "PrFuncha45d901"}

    <STAThread()>
    Function Main(ByVal a_args() As String) As Integer
        Select Case If(a_args.Length = 0, "", a_args(0))
            Case "about"
                About(a_args.Contains("--context"))
            Case "register"
                RegisterDtm(GetType(ComRegisterFunctionAttribute))
            Case "unregister"
                RegisterDtm(GetType(ComUnregisterFunctionAttribute))
            Case "gui"
                Dim control As Object = CreateObject(DTM_ASSEMBLY & ".CDtmGUIControl")
                Console.WriteLine("AssemblyName: " & control.AssemblyName)
                ShowWindow(CType(control, Control), "DTM")
            Case "call"
                If a_args.Length < 3 Then Return Usage()
                Return CallFunction(a_args(1), ReadArguments(a_args(2)), a_args.Skip(3).ToArray())
            Case Else
                Return Usage()
        End Select
        Return 0
    End Function

    Function Usage() As Integer
        Console.WriteLine("usage: FdtFrame.exe about [--context] | register | unregister | gui" & vbLf & _
                          "       FdtFrame.exe call <Namespace.Class.Method> <arguments file> [--language L] [--action validate] [--device]")
        Return 2
    End Function

    Sub About(ByVal a_withContext As Boolean)
        Dim dtm As Object = CreateObject(DTM_ASSEMBLY & ".CDtmMain")
        If a_withContext Then dtm.RTContext = New Object()
        Console.WriteLine("{0}: showing its about box{1}; close it to go on", dtm.GetType().FullName, If(a_withContext, " with a runtime context", ""))
        dtm.AboutDialog()
    End Sub

    ''' <summary>Calls the methods of the DTM's types that carry a_kind, with their type, as regasm does.</summary>
    Sub RegisterDtm(ByVal a_kind As Type)
        ' Regasm writes the COM class keys for each public COM-visible type itself and runs
        ' register functions only for such types. This loop writes no class keys, and it walks
        ' every type that Assembly.GetTypes returns, whether visible to COM or not.
        For Each dtmType As Type In Assembly.Load(DTM_ASSEMBLY).GetTypes()
            ' Regasm also runs a register or unregister function that is not public. These binding
            ' flags find only public static methods, so a non-public function of that kind is
            ' never called here.
            For Each method As MethodInfo In dtmType.GetMethods(BindingFlags.Public Or BindingFlags.Static)
                If method.IsDefined(a_kind, False) Then
                    Console.WriteLine("{0}.{1}", dtmType.FullName, method.Name)
                    method.Invoke(Nothing, New Object() {dtmType})
                End If
            Next
        Next
        Console.WriteLine("DTMs registered for HART: " & String.Join(", ", CRTRegisterServices.GetRegistered(CRTRegisterServices.RTCommProtocolId.commProtocolHART)))
    End Sub

    ''' <summary>One argument a line: ID|Name|Value|Unit|DefaultValue|CommunicationItem|ParameterFlags; # starts a comment.</summary>
    Function ReadArguments(ByVal a_file As String) As IFunctionArgument()
        Dim args As New List(Of IFunctionArgument)
        For Each line As String In File.ReadAllLines(a_file)
            If line.Trim() = "" OrElse line.TrimStart().StartsWith("#") Then Continue For
            Dim fields As List(Of String) = line.Split("|"c).ToList()
            fields.AddRange(Enumerable.Repeat("", 7 - Math.Min(7, fields.Count)))
            Dim arg As New CFunctionArgument(fields(0), fields(1), fields(2), fields(3), fields(4), fields(5))
            If fields(6) <> "" Then arg.ParameterFlags = [Enum].Parse(GetType(TParameterFlags), fields(6))
            args.Add(arg)
        Next
        Return args.ToArray()
    End Function

    Function CallFunction(ByVal a_name As String, ByVal a_args() As IFunctionArgument, ByVal a_options() As String) As Integer
        Dim env As New CAppEnvironment
        Dim languageAt As Integer = Array.IndexOf(a_options, "--language")
        If languageAt >= 0 Then env.Language = a_options(languageAt + 1)
        Dim actionAt As Integer = Array.IndexOf(a_options, "--action")
        If actionAt >= 0 AndAlso a_options(actionAt + 1) = "validate" Then env.CurrentAction = TCurrentAction.enumValidate
        If a_options.Contains("--device") Then env.Communication = New CSimulatedHARTDevice

        Dim typeName As String = a_name.Substring(0, Math.Max(0, a_name.LastIndexOf("."c)))
        Dim functionType As Type = FUNCTION_ASSEMBLIES.Select(Function(n) Assembly.Load(n).GetType(typeName)).FirstOrDefault(Function(t) t IsNot Nothing)
        Dim method As MethodInfo = If(functionType Is Nothing, Nothing, functionType.GetMethod(a_name.Substring(typeName.Length + 1), BindingFlags.Public Or BindingFlags.Static))
        If method Is Nothing Then
            Console.WriteLine("no private function " & a_name)
            Return 1
        End If

        Dim result As Object = method.Invoke(Nothing, New Object() {a_args, env})
        Console.WriteLine("{0} returned: {1}", a_name, If(result Is Nothing, "Nothing", result))
        Dim dialog As IExternGUIControl = TryCast(result, IExternGUIControl)
        If dialog IsNot Nothing Then
            AddHandler dialog.UpdateData, Sub()
                                              dialog.UpdateDataFromExternalControl(a_args, env)
                                              Console.WriteLine("updated by the dialog:")
                                              PrintArguments(a_args)
                                          End Sub
            AddHandler ParameterControl.ParameterChanged, Sub(parameter) dialog.UpdateDataToExternalControl(a_args, env)
            ShowWindow(CType(dialog, Control), a_name, Sub() Console.WriteLine("Close returned: " & dialog.Close()))
        End If
        PrintArguments(a_args)
        Return 0
    End Function

    Sub PrintArguments(ByVal a_args() As IFunctionArgument)
        For i As Integer = 0 To a_args.Length - 1
            Dim arg As IFunctionArgument = a_args(i)
            Console.WriteLine("  [{0}] {1} {2} = {3} {4}(flags: {5}){6}", i, arg.ID, arg.Name, arg.Value, _
                              If(arg.Unit = "", "", arg.Unit & " "), arg.ParameterFlags, If(arg.ErrorMessage = "", "", " error: " & arg.ErrorMessage))
        Next
    End Sub

    ''' <summary>Shows a_control in a window until the user closes it, or presses Escape where no window manager is.</summary>
    Sub ShowWindow(ByVal a_control As Control, ByVal a_title As String, Optional ByVal a_closing As Action = Nothing)
        Dim window As New Form With {.Text = a_title, .ClientSize = a_control.Size, .KeyPreview = True}
        AddHandler window.KeyDown, Sub(sender, e) If e.KeyCode = Keys.Escape Then window.Close()
        a_control.Dock = DockStyle.Fill
        window.Controls.Add(a_control)
        If a_closing IsNot Nothing Then AddHandler window.FormClosing, Sub() a_closing()
        Console.WriteLine("showing {0} in a window; close it (or press Escape) to go on", a_control.GetType().FullName)
        Application.Run(window)
    End Sub

End Module
