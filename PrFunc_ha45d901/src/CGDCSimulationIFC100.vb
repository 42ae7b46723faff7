' Shows a panel of simulation controls, one per simulatable value, and writes the entered value to
' a communication item while a simulation runs. SimValues finds each needed parameter's position
' in the function-argument list through Parameter_ID. Depending on the configured modes of ports A
' to D and on the active-value setting, it collects one ParamType entry per control.
' CreateSimulationValueControls turns that collection into stacked CSimulationParamControl
' instances, and UpdateDataToExternalControl rebinds or rebuilds them when the arguments change. A
' button press confirms, disables the panel and starts an asynchronous write, and
' ICommunication_WriteAsyncEvent then either repeats the write while m_simulation_running holds or
' restores the panel and closes the connection.
Imports PrFunc_ha45d901.GUI.Controls

Partial Public Class CGDCSimulationIFC100
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod


    #Region "Data_Types"
    ''' <summary>
    ''' Describes one simulation entry. ArgsID locates the entry's own argument and its settings,
    ''' and SimCmd is the argument of the value being simulated. As a Structure it is boxed by value
    ''' into the Collection, so every field must be filled before Add; later changes to the local
    ''' variable are not seen.
    ''' </summary>
    Private Structure ParamType

        ''' <summary>
        ''' Translator key for a caption that replaces the control's own caption. It stays Nothing
        ''' unless SimValues sets it, and only a non-Nothing key is applied.
        ''' </summary>
        Private myUserDefinedCaption As String
        Public Property UserDefinedCaption() As String
            Get
                Return myUserDefinedCaption
            End Get
            Set(ByVal Value As String)
                myUserDefinedCaption = Value
            End Set
        End Property

        ''' <summary>
        ''' Read from the argument at ArgsID + SV_SIM_MODE_OFFSET. When True, the button starts a
        ''' repeating write that runs until the button is pressed again; when False, a single write
        ''' is made.
        ''' </summary>
        Private myContinuously As Boolean
        Public Property continuously() As Boolean
            Get
                Return myContinuously
            End Get
            Set(ByVal Value As Boolean)
                myContinuously = Value
            End Set
        End Property

        ''' <summary>
        ''' Only used as the key that Parameter_ID searches for; everything afterwards works with
        ''' ArgsID.
        ''' </summary>
        Private myParamID As Integer
        Public Property ParamID() As Integer
            Get
                Return myParamID
            End Get
            Set(ByVal Value As Integer)
                myParamID = Value
            End Set
        End Property

        ''' <summary>
        ''' Index into the function-argument list: ArgsID holds the value itself and ArgsID + 1 to +
        ''' 4 hold its settings. It is 0 when the lookup finds nothing.
        ''' </summary>
        Private myArgsID As Integer
        Public Property ArgsID() As Integer
            Get
                Return myArgsID
            End Get
            Set(ByVal Value As Integer)
                myArgsID = Value
            End Set
        End Property

        Private myParamClass As String
        Private myEdit As String

        Private myConvFactor As String

        ''' <summary>
        ''' Argument of the value being simulated, not of the entry itself; its CommunicationItem is
        ''' the target of every simulation write.
        ''' </summary>
        Private mySimCmd As IKS.DTM.PrivateFunctions.IFunctionArgument
        Public Property SimCmd() As IKS.DTM.PrivateFunctions.IFunctionArgument
            Get
                Return mySimCmd
            End Get
            Set(ByVal Value As IKS.DTM.PrivateFunctions.IFunctionArgument)
                mySimCmd = Value
            End Set
        End Property
    End Structure
    #End Region

#Region "Constants"
    ''' <summary>
    ''' Vertical gap in pixels left between stacked simulation controls.
    ''' </summary>
    Private Const SV_PARAM_DIST As Integer = 5
    ''' <summary>
    ''' The argument list holds a simulation value's settings right after its own argument: +1 is
    ''' the control type text, +2 the edit setting, +3 the conversion factor and +4 the continuous
    ''' flag.
    ''' </summary>
    Private Const SV_CLASS_OFFSET As Integer = 1
    Private Const SV_EDIT_OFFSET As Integer = 2
    Private Const SV_CONV_FACTOR_OFFSET As Integer = 3
    Private Const SV_SIM_MODE_OFFSET As Integer = 4
    'Simulationmodes:
    Private Const Off As Integer = 7
    ''' <summary>
    ''' Compared with the IntValue of the port mode arguments. Off is 7, and the nested port C and
    ''' port D switches also list a literal 7, so an Off mode there still adds a status entry.
    ''' </summary>
    Private Const CurrentOutput As Integer = 1
    Private Const FrequencyOutput As Integer = 2
    Private Const PulseOutput As Integer = 3
    Private Const StatusOutput As Integer = 4
    Private Const LimitSwitch As Integer = 5
    Private Const ControlInput As Integer = 6

    'Simulation button commands (not items!)
    Private Const SIM_FLOW_SPEED As String = "1036_16"
    ''' <summary>
    ''' Item keys compared with the completed write's item in ICommunication_WriteAsyncEvent.
    ''' Frequency and pulse, and status and limit, share one value per port, so they fall into the
    ''' same case.
    ''' </summary>
    Private Const SIM_VOLUME_FLOW As String = "1037_16"
    Private Const SIM_CURRENT_A As String = "5140_16"           'Port A
    Private Const SIM_FREQUENCY_A As String = "5653_16"         'Port A
    Private Const SIM_PULSE_A As String = "5653_16"             'Port A
    Private Const SIM_STATUS_A As String = "6676_16"            'Port A
    Private Const SIM_LIMIT_A As String = "6676_16"             'Port A
    Private Const SIM_STEUER_A As String = "7700_16"            'Port A
    Private Const SIM_STEUER_C As String = "9236_16"            'Port C
    Private Const SIM_STATUS_C As String = "10772_16"           'Port C
    Private Const SIM_LIMIT_C As String = "10772_16"            'Port C
    Private Const SIM_FREQUENCY_D As String = "10005_16"        'Port D
    Private Const SIM_PULSE_D As String = "10005_16"            'Port D
    Private Const SIM_STATUS_D As String = "11028_16"           'Port D
    Private Const SIM_LIMIT_D As String = "11028_16"            'Port D
#End Region

#Region "Members"
    ''' <summary>
    ''' Set only after the controls exist; SetLanguage checks it before looping over
    ''' m_SimulationCtrls.
    ''' </summary>
    Private m_ComponentsInitialized As Boolean = False
    Private m_PreviousState As Integer = 0
    Private m_Cancel As Boolean = False
    Private m_method_active As Boolean = False
    ''' <summary>
    ''' One control per entry of the latest SimValues collection, in the same order. It is Nothing
    ''' until the first build, and it is emptied and regrown when the entry count changes.
    ''' </summary>
    Friend m_SimulationCtrls() As CSimulationParamControl

    ''' <summary>
    ''' True while a continuous simulation should keep writing; each write completion checks it to
    ''' decide whether to write again. A second press of the button sets it False, and the next
    ''' completion ends the simulation.
    ''' </summary>
    Private m_simulation_running As Boolean = False
    ''' <summary>
    ''' Control whose button started the current simulation; the write and error handlers read its
    ''' SimCmd and value and reset its button.
    ''' </summary>
    Private m_SimValue As CSimulationParamControl

    ''' <summary>
    ''' Entries built in the constructor; UpdateDataToExternalControl works on a fresh SimValues
    ''' result and does not refresh this field.
    ''' </summary>
    Private m_SimulationValues As Collection

    ''' <summary>
    ''' Once Close sets this, UpdateDataToExternalControl returns at once.
    ''' </summary>
    Private m_MethodClosed As Boolean = False
#End Region

#Region "Methods"


    'Class methods:

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The dictionaries are added before the controls are built, so captions can be looked up.
    ''' m_ComponentsInitialized turns True only after InitializeGUI, so the closing SetLanguage call
    ''' is the first one that reaches the per-control loop.
    ''' </summary>
    Public Sub New(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.New(a_args, a_env)

        ' <SPAGHETTI_CODE>
        'This region contains spaghetti code => don't touch!
        '<UNTOUCHABLE>
        InitializeComponent()
        '</UNTOUCHABLE>
        'From where we initialize the translator and therefore enable translation of
        'string for UI and method we derive.
        Translator().AddDictionaryFile(CLibTypes.PRIVATE_DICTIONARY_FILE_NAME)
        Translator().AddDictionaryFile(CLibTypes.DATA_MODEL_DICTIONARY_FILE_NAME)  'this is required for CGDCUserDefinedCaption
        Translator().RunTranslation(AppEnvironment.Language)

        'Now initialize components of our UIRG
        '<UNTOUCHABLE id="2">
        m_SimulationValues = SimValues(a_args, a_env) 'hold vaues aufrufen 
        InitializeGUI(m_SimulationValues) ' into collection
        CJaldetoProgressBar1.Visible = False
        '</UNTOUCHABLE>
        m_ComponentsInitialized = True

        'Finally we set the current language as our language, this will also cause to 
        'translate our own UI.
        SetLanguage(a_env.Language)
        ' </SPAGHETTI_CODE>

    End Sub


    'Language functionality:
    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        'First we call baseclass and therefore the data model will be translated
        MyBase.SetLanguage(a_strLanguage)
        'Secondly, if the controls exist, translate them here.
        If m_ComponentsInitialized Then
            Dim j As Integer
            For j = 0 To m_SimulationCtrls.Length - 1
                m_SimulationCtrls(j).ParamCtr.SetLanguage(Translator)
                ' Applied after ParamCtr.SetLanguage, so a custom caption, when one is set, is the
                ' caption left on the control.
                If Not m_SimulationCtrls(j).UserDefinedCaption Is Nothing Then
                    m_SimulationCtrls(j).ParamCtr.Caption = Translator.GetEntry(m_SimulationCtrls(j).UserDefinedCaption)
                End If
            Next
        End If
    End Sub

    'Passing data to the function:
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_parameters() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        'Synchronously pass data from GUI to DT
        'IMPORTANTE!!
        '_____________
        'As a matter of fact, we only update data in the FuncionArguments. The DtInst is updated somewhere else.
        Dim SimCtrl As PrFunc_ha45d901.GUI.Controls.CSimulationParamControl
        ' Copies each control's value back into its own argument. The port A and port B limit
        ' entries share one simulation parameter, as do the two status entries, so two controls
        ' can share an ArgsID; the later control's value is then the one kept.
        For Each SimCtrl In m_SimulationCtrls
            FunctionArguments(SimCtrl.ArgsId).Value = SimCtrl.ParamCtr.Value
        Next
        'Call baseclass to transfer data
        MyBase.UpdateDataFromExternalControl(a_parameters, a_env)
    End Sub

    'Passing data from the function:

    Public Overrides Sub UpdateDataToExternalControl(ByVal a_parameters() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        'Synchronously pass Data from DT to GUI
        If m_MethodClosed Then Exit Sub
        MyBase.UpdateDataToExternalControl(a_parameters, a_env)

        Dim Temp_SV_Parameter As Collection
        Dim SimCtrl As CSimulationParamControl
        Dim i As Integer

        ' Built from the incoming arguments and used only to compare counts and rebind entries; it
        ' is not stored.
        Temp_SV_Parameter = SimValues(a_parameters, a_env)

        ' The in-place rebind needs equal counts, because control i maps to entry i + 1 of the
        ' one-based Collection. Example: port B going from Off to frequency output grows two
        ' entries to three, so every control is disposed and rebuilt.
        If Me.m_SimulationCtrls.Length <> Temp_SV_Parameter.Count Then
            For Each SimCtrl In m_SimulationCtrls
                ParamPanel.Controls.Remove(SimCtrl)
                SimCtrl.Dispose()
            Next
            ' ReDim to -1 leaves an empty array rather than Nothing, so
            ' CreateSimulationValueControls grows it with ReDim Preserve from length 0 and the
            ' indices start at 0 again.
            ReDim Me.m_SimulationCtrls(-1)
            ParamPanel.Controls.Clear()
            ' SimValues runs a second time here, on the same arguments used for Temp_SV_Parameter.
            Me.InitializeGUI(Me.SimValues(a_parameters, a_env))
        Else
            ' Same count: each control is rebound to the entry at its position, while its
            ' location, handlers and button translator key stay as they were.
            For i = 0 To Me.m_SimulationCtrls.Length - 1
                Me.m_SimulationCtrls(i).ArgsId = CType(Temp_SV_Parameter(i + 1), ParamType).ArgsID
                ' The entry at this position may be another one, so its caption key and control
                ' type are taken again as CreateSimulationValueControls takes them.
                Me.m_SimulationCtrls(i).UserDefinedCaption = CType(Temp_SV_Parameter(i + 1), ParamType).UserDefinedCaption
                ' Control type text other than the three listed leaves the control's current
                ' ControlType unchanged.
                Select Case FunctionArguments(CType(Temp_SV_Parameter(i + 1), ParamType).ArgsID + SV_CLASS_OFFSET).Value
                    Case "VALUE"
                        Me.m_SimulationCtrls(i).ParamCtr.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.VALUE_CONTROL
                    Case "COMBOBOX"
                        Me.m_SimulationCtrls(i).ParamCtr.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.COMBOBOX_CONTROL
                    Case "STRING"
                        Me.m_SimulationCtrls(i).ParamCtr.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.STRING_CONTROL
                End Select
                Me.m_SimulationCtrls(i).ParamCtr.Edit = Me.FunctionArguments(CType(Temp_SV_Parameter(i + 1), ParamType).ArgsID + SV_EDIT_OFFSET).Value
                Me.m_SimulationCtrls(i).ParamCtr.Conversion = Me.FunctionArguments(CType(Temp_SV_Parameter(i + 1), ParamType).ArgsID + SV_CONV_FACTOR_OFFSET).DoubleValue()
                Me.m_SimulationCtrls(i).SimCmd = CType(Temp_SV_Parameter(i + 1), ParamType).SimCmd
                Me.m_SimulationCtrls(i).Continuously = CType(Temp_SV_Parameter(i + 1), ParamType).continuously
                Me.m_SimulationCtrls(i).ParamCtr.FuncArg = Me.FunctionArguments(CType(Temp_SV_Parameter(i + 1), ParamType).ArgsID)
                Me.m_SimulationCtrls(i).Visible = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' The connection is closed and m_MethodClosed is set before RaiseUpdateDataEvent, so any
    ''' UpdateDataToExternalControl call reached from then on returns without rebuilding controls.
    ''' The method always reports True.
    ''' </summary>
    Public Overrides Function Close() As Boolean
        If Not Me.ICommunication Is Nothing Then
            Me.ICommunication.abortAllAsync()
            Me.ICommunication.closeConnection()
        End If
        m_MethodClosed = True
        Me.RaiseUpdateDataEvent()
        MyBase.Close()
        Return True
    End Function

    Private Sub InitializeGUI(ByVal SV_Parameter As Collection)
        CreateSimulationValueControls(SV_Parameter)
    End Sub


    'Reading parameter IDs which we use in the interface
    Protected Function SimValues(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Collection
        ' Entries are added in a fixed order, which sets the top-to-bottom order of the controls.
        ' The order is flow, volume flow, the active value when the active-value argument reads 1,
        ' then the entry chosen by the port A mode, then the one chosen by the port B mode.
        ' Example: port A mode 1, port B mode 2 and an active-value setting other than 1 give four
        ' entries: flow, volume flow, current and frequency.
        Dim Temp_SV_Param As Collection
        Temp_SV_Param = New Collection

        ' Active_Button and the SimMode_Out_* lookups are never added; they only locate the
        ' arguments whose IntValue decides which entries follow.
        Dim Active_Button As ParamType
        Active_Button.ParamID = 689700896
        Active_Button.ArgsID = Parameter_ID(a_args, a_env, Active_Button.ParamID)

        Dim SimMode_Out_A As ParamType
        SimMode_Out_A.ParamID = 689733664
        SimMode_Out_A.ArgsID = Parameter_ID(a_args, a_env, SimMode_Out_A.ParamID)

        Dim SimMode_Out_B As ParamType
        SimMode_Out_B.ParamID = 689750048
        SimMode_Out_B.ArgsID = Parameter_ID(a_args, a_env, SimMode_Out_B.ParamID)

        Dim SimMode_Out_C As ParamType
        SimMode_Out_C.ParamID = 696270880
        SimMode_Out_C.ArgsID = Parameter_ID(a_args, a_env, SimMode_Out_C.ParamID)

        Dim SimMode_Out_D As ParamType
        SimMode_Out_D.ParamID = 696287264
        SimMode_Out_D.ArgsID = Parameter_ID(a_args, a_env, SimMode_Out_D.ParamID)

        Dim Flow As ParamType
        Flow.ParamID = 16973840
        Flow.ArgsID = Parameter_ID(a_args, a_env, Flow.ParamID)

        Dim SimFlow As ParamType
        SimFlow.ParamID = 700121120
        SimFlow.ArgsID = Parameter_ID(a_args, a_env, SimFlow.ParamID)
        ' SimCmd comes from the measured flow's argument, found through Flow, while ArgsID points
        ' at the simulation parameter whose following arguments hold the control's settings.
        SimFlow.SimCmd = Me.FunctionArguments(Flow.ArgsID)
        SimFlow.continuously = Me.FunctionArguments(SimFlow.ArgsID + SV_SIM_MODE_OFFSET).Value
        Temp_SV_Param.Add(SimFlow)

        Dim Volume_Flow As ParamType
        Volume_Flow.ParamID = 16990224
        Volume_Flow.ArgsID = Parameter_ID(a_args, a_env, Volume_Flow.ParamID)

        Dim SimVolume_Flow As ParamType
        SimVolume_Flow.ParamID = 701333536
        SimVolume_Flow.ArgsID = Parameter_ID(a_args, a_env, SimVolume_Flow.ParamID)
        SimVolume_Flow.SimCmd = Me.FunctionArguments(Volume_Flow.ArgsID)
        SimVolume_Flow.continuously = Me.FunctionArguments(SimVolume_Flow.ArgsID + SV_SIM_MODE_OFFSET).Value
        Temp_SV_Param.Add(SimVolume_Flow)

        ' Only the value 1 adds the active-value entry here; the port C and port D branches below
        ' read the same argument against 1 to 4.
        If (Me.FunctionArguments(Active_Button.ArgsID).IntValue = 1) Then
            Dim Active_Value As ParamType
            Active_Value.ParamID = 84213776
            Active_Value.ArgsID = Parameter_ID(a_args, a_env, Active_Value.ParamID)

            Dim SimActive_Value As ParamType
            SimActive_Value.ParamID = 700088352
            SimActive_Value.ArgsID = Parameter_ID(a_args, a_env, SimActive_Value.ParamID)
            SimActive_Value.SimCmd = Me.FunctionArguments(Active_Value.ArgsID)
            SimActive_Value.continuously = Me.FunctionArguments(SimActive_Value.ArgsID + SV_SIM_MODE_OFFSET).Value
            Temp_SV_Param.Add(SimActive_Value)
        End If


        ' Port A mode: current output adds a current entry, status output defers to the port C
        ' mode, limit switch adds a limit entry, and Off or any unlisted mode adds nothing.
        Select Case (Me.FunctionArguments(SimMode_Out_A.ArgsID).IntValue)
            Case Off
            Case CurrentOutput
                Dim Current_A As ParamType
                Current_A.ParamID = 151322640
                Current_A.ArgsID = Parameter_ID(a_args, a_env, Current_A.ParamID)

                Dim SimCurrent_A As ParamType
                SimCurrent_A.ParamID = 700579872
                SimCurrent_A.ArgsID = Parameter_ID(a_args, a_env, SimCurrent_A.ParamID)
                SimCurrent_A.SimCmd = Me.FunctionArguments(Current_A.ArgsID)
                SimCurrent_A.continuously = Me.FunctionArguments(SimCurrent_A.ArgsID + SV_SIM_MODE_OFFSET).Value
                Temp_SV_Param.Add(SimCurrent_A)
            Case StatusOutput
                ' Port C modes 2 to 8 and 12 add the port C status entry directly. Mode 13 adds it
                ' only for an active-value setting of 1 to 4, and mode 11 only when port B is in
                ' frequency, pulse or status mode. Modes 1, 9, 10 and unlisted modes add nothing.
                Select Case (Me.FunctionArguments(SimMode_Out_C.ArgsID).IntValue)
                    Case CurrentOutput
                    Case FrequencyOutput, PulseOutput, StatusOutput, LimitSwitch, ControlInput, 7, 8, 12

                        Init_Status_Out_C(a_args, a_env, Temp_SV_Param)

                    Case 13 'Case grenzwert am Port C
                        Select Case (Me.FunctionArguments(Active_Button.ArgsID).IntValue)
                            Case Off
                            Case 1, 2, 3, 4
                                Init_Status_Out_C(a_args, a_env, Temp_SV_Param)
                            Case 5, 6 'MaxMin, MinMax
                        End Select
                    Case 9
                    Case 10
                    Case 11
                        Select Case (Me.FunctionArguments(SimMode_Out_B.ArgsID).IntValue)
                            Case Off
                            Case FrequencyOutput, PulseOutput, StatusOutput
                                Init_Status_Out_C(a_args, a_env, Temp_SV_Param)
                        End Select
                End Select
            ' Its SimCmd uses the same value parameter as the port C status entry, but its
            ' settings come from the limit-switch simulation parameter.
            Case LimitSwitch
                'Port D ist immer Off
                Dim Limit_Value As ParamType
                Limit_Value.ParamID = 176488464
                Limit_Value.ArgsID = Parameter_ID(a_args, a_env, Limit_Value.ParamID)

                Dim SimLimit_Switch As ParamType
                SimLimit_Switch.ParamID = 701562912
                SimLimit_Switch.ArgsID = Parameter_ID(a_args, a_env, SimLimit_Switch.ParamID)
                SimLimit_Switch.SimCmd = Me.FunctionArguments(Limit_Value.ArgsID)
                SimLimit_Switch.continuously = Me.FunctionArguments(SimLimit_Switch.ArgsID + SV_SIM_MODE_OFFSET).Value
                Temp_SV_Param.Add(SimLimit_Switch)
        End Select

        ' Port B mode, handled like port A, with port D taking the place of port C for status
        ' output.
        Select Case (Me.FunctionArguments(SimMode_Out_B.ArgsID).IntValue)
            Case Off
            Case FrequencyOutput
                Dim Frequency_A As ParamType
                Frequency_A.ParamID = 163921936
                Frequency_A.ArgsID = Parameter_ID(a_args, a_env, Frequency_A.ParamID)

                Dim SimFrequency_A As ParamType
                SimFrequency_A.ParamID = 700416032
                SimFrequency_A.ArgsID = Parameter_ID(a_args, a_env, SimFrequency_A.ParamID)
                SimFrequency_A.SimCmd = Me.FunctionArguments(Frequency_A.ArgsID)
                SimFrequency_A.continuously = Me.FunctionArguments(SimFrequency_A.ArgsID + SV_SIM_MODE_OFFSET).Value
                Temp_SV_Param.Add(SimFrequency_A)

            Case PulseOutput
                ' Port D kann nur 0,5 oder 10Hz, also Port A fest auf 1000Hz:
                'Port A  Pulse, Port D,  Frequency 
                Dim Pulse_A As ParamType
                ' Pulse_A looks up the same parameter as Frequency_A, so both entries write to the
                ' same item and differ only in the simulation parameter that supplies their
                ' settings.
                Pulse_A.ParamID = 163921936
                Pulse_A.ArgsID = Parameter_ID(a_args, a_env, Pulse_A.ParamID)

                Dim SimPulse_A As ParamType
                SimPulse_A.ParamID = 701235232
                SimPulse_A.ArgsID = Parameter_ID(a_args, a_env, SimPulse_A.ParamID)
                SimPulse_A.SimCmd = Me.FunctionArguments(Pulse_A.ArgsID)
                SimPulse_A.continuously = Me.FunctionArguments(SimPulse_A.ArgsID + SV_SIM_MODE_OFFSET).Value
                Temp_SV_Param.Add(SimPulse_A)

            Case StatusOutput
                ' Port D mirrors the port C rules, except that mode 11 depends on port A being in
                ' current or status mode.
                Select Case (FunctionArguments(SimMode_Out_D.ArgsID).IntValue)
                    Case CurrentOutput

                    Case FrequencyOutput, PulseOutput, StatusOutput, LimitSwitch, ControlInput, 7, 8, 12
                        Init_Status_Out_D(a_args, a_env, Temp_SV_Param)
                    Case 13  'Case grenzwert am Port D
                        Select Case (FunctionArguments(Active_Button.ArgsID).IntValue)
                            Case Off
                            Case 1, 2, 3, 4
                                Init_Status_Out_D(a_args, a_env, Temp_SV_Param)
                            Case 5, 6 'MaxMin, MinMax

                        End Select

                    Case 9
                    Case 10
                    Case 11
                        Select Case (FunctionArguments(SimMode_Out_A.ArgsID).IntValue)
                            Case Off
                            Case CurrentOutput, StatusOutput
                                Init_Status_Out_D(a_args, a_env, Temp_SV_Param)
                        End Select
                End Select

            Case LimitSwitch
                'Port B ist immer Off
                Dim Limit_Value As ParamType
                Limit_Value.ParamID = 180682768
                Limit_Value.ArgsID = Parameter_ID(a_args, a_env, Limit_Value.ParamID)

                Dim SimLimit_Switch As ParamType
                SimLimit_Switch.ParamID = 701562912
                SimLimit_Switch.ArgsID = Parameter_ID(a_args, a_env, SimLimit_Switch.ParamID)
                ' This entry shares its simulation parameter with the port A limit entry, so this
                ' caption key is what sets the two controls apart on screen.
                SimLimit_Switch.UserDefinedCaption = "62085_68"
                SimLimit_Switch.SimCmd = Me.FunctionArguments(Limit_Value.ArgsID)
                SimLimit_Switch.continuously = Me.FunctionArguments(SimLimit_Switch.ArgsID + SV_SIM_MODE_OFFSET).Value
                Temp_SV_Param.Add(SimLimit_Switch)
        End Select

        Return Temp_SV_Param
    End Function

    ''' <summary>
    ''' Appends one control per entry, in collection order. The first starts at (8, 40), and each
    ''' next one moves down by the previous control's height plus SV_PARAM_DIST. Example: controls
    ''' 30 pixels high land at Y 40, 75 and 110.
    ''' </summary>
    Protected Sub CreateSimulationValueControls(ByVal SV_Parameter As Collection)
        'Reading parameter IDs which we use in the interface
        Dim ControlLocation As Point = New Point(8, 40)
        For i As Integer = 1 To SV_Parameter.Count
            ' The array grows by one slot per entry. Both callers in this class start with the
            ' array Nothing or empty, so i - 1 and iSimValueIndex name the same slot.
            If Not m_SimulationCtrls Is Nothing Then
                ReDim Preserve m_SimulationCtrls(m_SimulationCtrls.Length)
            Else
                ReDim m_SimulationCtrls(0)
            End If
            m_SimulationCtrls(i - 1) = New CSimulationParamControl()

            Dim iSimValueIndex As Integer
            iSimValueIndex = m_SimulationCtrls.Length - 1

            'Switching the Location 
            m_SimulationCtrls(iSimValueIndex).Location = ControlLocation

            ' Without a caption key, the control keeps the caption it gets from its own
            ' translation.
            If (CType(SV_Parameter(i), ParamType).UserDefinedCaption IsNot Nothing) Then
                m_SimulationCtrls(iSimValueIndex).UserDefinedCaption = CType(SV_Parameter(i), ParamType).UserDefinedCaption
                m_SimulationCtrls(iSimValueIndex).ParamCtr.Caption = Translator.GetEntry(m_SimulationCtrls(iSimValueIndex).UserDefinedCaption)
            End If

            m_SimulationCtrls(iSimValueIndex).ParamCtr.AppEnv = AppEnvironment
            Select Case FunctionArguments(CType(SV_Parameter(i), ParamType).ArgsID + SV_CLASS_OFFSET).Value
                Case "VALUE"
                    m_SimulationCtrls(iSimValueIndex).ParamCtr.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.VALUE_CONTROL
                Case "COMBOBOX"
                    m_SimulationCtrls(iSimValueIndex).ParamCtr.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.COMBOBOX_CONTROL
                Case "STRING"
                    m_SimulationCtrls(iSimValueIndex).ParamCtr.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.STRING_CONTROL
            End Select

            ' ArgsId is stored on the control so that UpdateDataFromExternalControl can write the
            ' value back to the same argument.
            m_SimulationCtrls(iSimValueIndex).ArgsId = CType(SV_Parameter(i), ParamType).ArgsID
            m_SimulationCtrls(iSimValueIndex).ParamCtr.Edit = Me.FunctionArguments(CType(SV_Parameter(i), ParamType).ArgsID + SV_EDIT_OFFSET).Value
            m_SimulationCtrls(iSimValueIndex).ParamCtr.Conversion = Me.FunctionArguments(CType(SV_Parameter(i), ParamType).ArgsID + SV_CONV_FACTOR_OFFSET).DoubleValue()
            m_SimulationCtrls(iSimValueIndex).SimCmd = CType(SV_Parameter(i), ParamType).SimCmd
            m_SimulationCtrls(iSimValueIndex).Continuously = CType(SV_Parameter(i), ParamType).continuously
            m_SimulationCtrls(iSimValueIndex).ParamCtr.FuncArg = Me.FunctionArguments(CType(SV_Parameter(i), ParamType).ArgsID)
            m_SimulationCtrls(iSimValueIndex).Visible = True

            ' Every new control starts with the start label; the button and write handlers later
            ' switch this key between BtnStart and BtnStop.
            m_SimulationCtrls(iSimValueIndex).SimButton.TranslatorKey = "BtnStart"
            Translator.RegisterCtrl(m_SimulationCtrls(iSimValueIndex).SimulationButton)
            ' Handlers are attached only when a control is created; the in-place rebind in
            ' UpdateDataToExternalControl keeps the existing ones.
            AddHandler m_SimulationCtrls(iSimValueIndex).KeyPressed, AddressOf m_SimulationCtrl_Button_KeyPressed
            AddHandler m_SimulationCtrls(iSimValueIndex).ParamCtr.DataChangedByUser, AddressOf m_SimulationCtrl_ParamCtr_DataChangedByUser
            Me.ParamPanel.Controls.Add(m_SimulationCtrls(iSimValueIndex))

            '' calculate the location for next control
            ControlLocation.Y += m_SimulationCtrls(iSimValueIndex).Height + SV_PARAM_DIST

        Next
    End Sub

    ''' <summary>
    ''' Adds the port C status entry to the given collection in place. It shares its simulation
    ''' parameter with the port D status entry, so both read their settings from the same arguments.
    ''' </summary>
    Private Sub Init_Status_Out_C(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, ByVal SV_Parameter As Collection)
        Dim Status_Value As ParamType
        Status_Value.ParamID = 176488464
        Status_Value.ArgsID = Parameter_ID(a_args, a_env, Status_Value.ParamID)

        Dim SimStatus_out_C As ParamType
        SimStatus_out_C.ParamID = 700481568
        SimStatus_out_C.ArgsID = Parameter_ID(a_args, a_env, SimStatus_out_C.ParamID)
        SimStatus_out_C.SimCmd = Me.FunctionArguments(Status_Value.ArgsID)
        SimStatus_out_C.continuously = Me.FunctionArguments(SimStatus_out_C.ArgsID + SV_SIM_MODE_OFFSET).Value

        SV_Parameter.Add(SimStatus_out_C)

    End Sub

    ''' <summary>
    ''' Same as Init_Status_Out_C, but with port D's value parameter and a custom caption key that
    ''' tells the two status controls apart.
    ''' </summary>
    Private Sub Init_Status_Out_D(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, ByVal SV_Parameter As Collection)
        Dim Status_Value As ParamType
        Status_Value.ParamID = 180682768
        Status_Value.ArgsID = Parameter_ID(a_args, a_env, Status_Value.ParamID)

        Dim SimStatus_out_D As ParamType
        SimStatus_out_D.ParamID = 700481568
        SimStatus_out_D.ArgsID = Parameter_ID(a_args, a_env, SimStatus_out_D.ParamID)
        SimStatus_out_D.UserDefinedCaption = "62086_68"
        SimStatus_out_D.SimCmd = Me.FunctionArguments(Status_Value.ArgsID)
        SimStatus_out_D.continuously = Me.FunctionArguments(SimStatus_out_D.ArgsID + SV_SIM_MODE_OFFSET).Value

        SV_Parameter.Add(SimStatus_out_D)

    End Sub

    ''' <summary>
    ''' Returns the index of the first argument whose ID names ParamID, either as a plain integer or
    ''' as the third ';'-separated field. Example: an ID of "a;b;123" matches ParamID 123. When
    ''' nothing matches, or an exception ends the search, no Return runs and the Integer default 0
    ''' is returned, so callers then read argument 0 and the four after it as the entry's settings.
    ''' </summary>
    Private Shared Function Parameter_ID(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, ByVal ParamID As Integer) As Integer
        Dim i As Integer

        Dim splitstring() As String

        Try
            For i = LBound(a_args) To UBound(a_args)

                ' IDs that are neither numeric nor contain ';' after their first character are
                ' skipped; a ';' at position 0 does not count.
                If IsNumeric(a_args(i).ID) Or a_args(i).ID.IndexOf(";") > 0 Then

                    If a_args(i).ID.IndexOf(";") > 0 Then
                        splitstring = a_args(i).ID.Split(";"c)
                        ' An ID with fewer than three fields, or a non-numeric third field, throws
                        ' here and ends the whole search in the Catch block.
                        If (CInt(splitstring(2)) <> ParamID) Then
                            Continue For
                        End If
                    Else
                        If (CType(a_args(i).ID, Integer) <> ParamID) Then
                            Continue For
                        End If

                    End If

                    Return i
                End If

            Next

        Catch ex As Exception

            ' The error is shown through the environment rather than rethrown, so the caller goes
            ' on with the 0 result.
            Dim errString As String = ("An Exception occured in Function PrFunc_ha45d901.GDCCSimulation" & vbCrLf & "Source:  " & ex.Source & vbCrLf & "Message: " & ex.Message)
            a_env.ShowMessage(errString, "An Exception occured in Function PrFunc_ha45d901.GDCCSimulation", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)

        End Try

    End Function


    Protected Overrides Sub ICommunication_ErrorAsyncEvent(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs)
        If Not Me.ICommunication Is Nothing Then
            Me.ICommunication.abortAllAsync()
            Me.ICommunication.closeConnection()
        End If
        ' No write completion follows a failed write, so the simulation ends here: the controls
        ' are restored, and the connection is already closed, when this message appears.
        m_simulation_running = False
        m_SimValue.SimulationButton.TranslatorKey = "BtnStart"
        m_SimValue.ParamCtr.Enabled = True
        SetLanguage(AppEnvironment.Language)
        For Each TempSimCtrl As CSimulationParamControl In Me.m_SimulationCtrls
            TempSimCtrl.Enabled = True
        Next
        AppEnvironment.ShowMessage("Error reading/writing " + a_args.Item _
                                + vbNewLine + "Response Code: " + a_args.ResponseCode(0).ToString _
                                + vbNewLine + "Error Message: " + a_args.ResponseCodeText _
                                + vbNewLine + "Error Class: " + a_args.ResponseCodeClass.ToString, "Communication Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)
    End Sub

    Protected Overrides Sub ICommunication_ReadAsyncEvent(ByVal a_args As IKS.DTM.PrivateFunctions.IReadItemEventArgs)

    End Sub

    ''' <summary>
    ''' Each completed write of a simulation item either starts the next write or ends the
    ''' simulation, so a continuous simulation is a chain of writeAsync calls driven by this
    ''' handler.
    ''' </summary>
    Protected Overrides Sub ICommunication_WriteAsyncEvent(ByVal a_args As IKS.DTM.PrivateFunctions.ICommunicationItemEventArgs)

        If Not Me.ICommunication Is Nothing Then
            ' Completions for other items are ignored.
            Select Case a_args.Item
                Case SIM_FLOW_SPEED, SIM_VOLUME_FLOW, SIM_CURRENT_A, _
                             SIM_FREQUENCY_A, SIM_PULSE_A, _
                             SIM_STATUS_A, SIM_LIMIT_A, SIM_STEUER_A, SIM_STEUER_C, SIM_STATUS_C, SIM_LIMIT_C, _
                             SIM_FREQUENCY_D, SIM_PULSE_D, SIM_STATUS_D, SIM_LIMIT_D
                    If m_simulation_running = True Then
                        ' The value is read from the control again on every pass; the control's
                        ' ParamCtr stays disabled while the chain runs.
                        ICommunication.writeAsync(m_SimValue.SimCmd.CommunicationItem, m_SimValue.ParamCtr.Value)
                    Else

                        ' Reached after a single write, or after a stop press: the button gets its
                        ' start key back, every control is enabled again and the connection is
                        ' closed.
                        m_SimValue.SimulationButton.TranslatorKey = "BtnStart"
                        m_SimValue.ParamCtr.Enabled = True
                        SetLanguage(AppEnvironment.Language)
                        Dim TempSimCtrl As CSimulationParamControl
                        For Each TempSimCtrl In Me.m_SimulationCtrls
                            TempSimCtrl.Enabled = True
                        Next
                        ICommunication.abortAllAsync()
                        ICommunication.closeConnection()

                    End If
            End Select
        End If
    End Sub

    Public Sub m_SimulationCtrl_ParamCtr_DataChangedByUser(ByVal sender As JALDETO.GUI.Controls.CParameterControl)


    End Sub

    ''' <summary>
    ''' The same button starts and stops a simulation. Starting needs a communication object, a
    ''' value not flagged INVALID and a confirmed prompt. Stopping only clears m_simulation_running,
    ''' and the panel is restored by the next write completion.
    ''' </summary>
    Public Sub m_SimulationCtrl_Button_KeyPressed(ByVal sender As CSimulationParamControl)
        If Not (Me.ICommunication Is Nothing) Then
            If m_simulation_running = False Then
                If sender.ParamCtr.DataState <> JALDETO.GUI.Controls.CParameterControl.e_DataState.INVALID Then
                    If AppEnvironment.ShowMessage(Translator.GetEntry("msg_Sim_will_impact_output"), Translator.GetEntry("Simulation"), Windows.Forms.MessageBoxButtons.OKCancel, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                        sender.SimulationButton.TranslatorKey = "BtnStop"
                        sender.ParamCtr.Enabled = False
                        SetLanguage(AppEnvironment.Language)

                        Dim TempSimCtrl As CSimulationParamControl
                        For Each TempSimCtrl In Me.m_SimulationCtrls
                            ' In a continuous simulation the pressed control stays enabled, so its
                            ' button can stop the chain. For a single write every control,
                            ' including the pressed one, is disabled until the write completes.
                            If ((TempSimCtrl Is sender) = False) Or (sender.Continuously = False) Then
                                TempSimCtrl.Enabled = False
                            End If
                        Next

                        ' Both fields are set before writeAsync, so the completion handler knows
                        ' which control and mode the write belongs to.
                        m_simulation_running = sender.Continuously
                        m_SimValue = sender
                        ICommunication.openConnection(IKS.DTM.PrivateFunctions.TValidateType.VALIDATEONLY)
                        ICommunication.writeAsync(sender.SimCmd.CommunicationItem, sender.ParamCtr.Value)
                    End If

                Else
                    AppEnvironment.ShowMessage(Translator.GetEntry("msg_Simulation_Value_Invalid"), Translator.GetEntry("Simulation"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxDefaultButton.Button1)
                End If
            Else
                m_simulation_running = False
            End If
        Else

            AppEnvironment.ShowMessage(Translator.GetEntry("MsgConnectionNotEstablished"), Translator.GetEntry("CaptionNoConnection"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error, Windows.Forms.MessageBoxDefaultButton.Button1)

        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
#End Region


End Class
