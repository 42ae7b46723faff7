' Presents a device-detection step that asks the user for a detection string, checks it against
' hardware preset rules held in the function arguments and passes the result to the host. The
' constructor picks C-number or V-number mode from the prefix of argument 0 and sets the required
' input length. StateChanged then moves through three states: instruction (0), input (1) and
' checking (2). Each edit in the input control is copied into argument 3; in V mode the edit is
' also mapped character by character into argument 2 and sets m_NumberValid. In state 2,
' EvaluatePresetValues walks the arguments after index 3 and writes the matched preset number into
' each group's result argument, and only a fully matched, valid number raises the update event.
Imports IKS.DTM.PrivateFunctions
Imports System.Runtime.InteropServices

Public Class CDeviceDetection

#Region "Constants"
    ''' <summary>
    ''' Chosen once in the constructor; only V_Number mode triggers the character mapping in
    ''' Conv_Number_DataChangedByUser.
    ''' </summary>
    Private Enum DetectionType
        C_Number = 0
        V_Number = 1
    End Enum

    'C-Number
    Const C_NO As Integer = 2
    Const C_NO_FEATURE_1 As Integer = C_NO + 3
    Const C_NO_FEATURE_2 As Integer = C_NO + 4
    Const C_NO_FEATURE_3 As Integer = C_NO + 5
    Const C_NO_FEATURE_4 As Integer = C_NO + 6
    Const C_NO_FEATURE_5 As Integer = C_NO + 7

    'V-Number
    Const V_NO As Integer = 3
    ''' <summary>
    ''' Zero-based character positions in a V-number string: 6, 7, 9, 14, 15 and 16. They are read
    ''' only when the string is exactly V_NO_LENGTH (28) characters long, so every index is in
    ''' range.
    ''' </summary>
    Const V_NO_FEATURE_2 As Integer = V_NO + 3
    Const V_NO_FEATURE_3 As Integer = V_NO + 4
    Const V_NO_FEATURE_5 As Integer = V_NO + 6
    Const V_NO_FEATURE_10 As Integer = V_NO + 11
    Const V_NO_FEATURE_11 As Integer = V_NO + 12
    Const V_NO_FEATURE_12 As Integer = V_NO + 13

    ''' <summary>
    ''' Added to a one-based feature position from a preset rule to get the zero-based index into
    ''' the detection string, so position 1 reads character 5.
    ''' </summary>
    Const FEATURE_OFFSET As Integer = 5
    ''' <summary>
    ''' Argument 3 holds the detection string the user types. Arguments after it hold the preset
    ''' rule groups, and argument 2 receives the mapped V-number features.
    ''' </summary>
    Const DETECT_STR_INDEX As Integer = 3
    ''' <summary>
    ''' Required lengths: 28 characters for V numbers and 10 for C numbers. In state 2 a shorter
    ''' string fails before the preset check.
    ''' </summary>
    Const V_NO_LENGTH As Integer = V_NO + 25
    Const C_NO_LENGTH As Integer = C_NO + 8

#End Region

#Region "Class members"

    ''' <summary>
    ''' Dictionary key, not display text; SetLanguage looks it up and formats it with the name of
    ''' argument 3.
    ''' </summary>
    Private m_Instruction As String = "StartDetection"
    Private m_PrimalDetectValue As String
    Private m_ComponentsInitialized As Boolean = False
    Private m_PreviousState As Integer = 0
    Private m_Cancel As Boolean = False
    Private m_method_active As Boolean = False
    ''' <summary>
    ''' Set to False only by the V-number mapping when a feature combination is rejected. In state 2
    ''' it forces the error path even if the presets match.
    ''' </summary>
    Private m_NumberValid As Boolean = True
    Private m_Detection As DetectionType
    ''' <summary>
    ''' Bounds of the preset-rule arguments that EvaluatePresetValues walks: from the argument after
    ''' the detection string up to the last argument.
    ''' </summary>
    Private m_StartIndex As Integer
    Private m_StopIndex As Integer

#End Region

#Region "Public: routines"

    ''' <summary>
    ''' Parameterless constructor that only builds the controls; it sets no arguments, so
    ''' m_ComponentsInitialized stays False and SetLanguage and StateChanged do nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByVal a_args As IFunctionArgument(), ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Keeps the detection string as it was on entry; the user's edits later go straight into
        ' argument 3.
        m_PrimalDetectValue = a_args(DETECT_STR_INDEX).Value
        ' A value in argument 0 starting with "CG" selects V-number handling; any other value,
        ' including one shorter than two characters, selects C-number handling.
        If Mid(a_args(0).Value, 1, 2) = "CG" Then
            m_Detection = DetectionType.V_Number
        Else
            m_Detection = DetectionType.C_Number
        End If

        Conv_Number.AppEnv = Me.AppEnvironment
        Conv_Number.FuncArg = Me.FunctionArguments(DETECT_STR_INDEX)
        Select Case m_Detection
            Case DetectionType.C_Number
                ' Length in the input control that state 2 compares against before evaluating
                ' presets.
                Conv_Number.StringLength = C_NO_LENGTH
            Case DetectionType.V_Number
                Conv_Number.StringLength = V_NO_LENGTH
        End Select
        Lbl_Instruction.Visible = True
        Conv_Number.Visible = False
        Lbl_Message.Visible = False
        ' With six arguments (upper bound 5) this gives a range of 4 to 5.
        m_StartIndex = DETECT_STR_INDEX + 1
        m_StopIndex = a_args.GetUpperBound(0)

        Me.Translator.AddDictionaryFile(CLibTypes.PRIVATE_GDC_HELPERS_DICTIONARY_FILE_NAME)
        Me.Translator.RegisterCtrl(Conv_Number)
        Me.Translator.RunTranslation(Me.AppEnvironment.Language)

        ' Set before the SetLanguage call below so that call fills in the label texts; earlier
        ' calls return without touching the labels.
        m_ComponentsInitialized = True

        Me.SetLanguage(a_env.Language)

    End Sub

#End Region

#Region "Protected: routines"

    ' ----------------------------------------------------------------------------  
    '        Name : SetLanguage()     
    ' Description : update all texts in the dialog if language did change
    '      Input  : a_strLanguage: language to set
    ' ----------------------------------------------------------------------------  

    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        MyBase.SetLanguage(a_strLanguage)

        ' Guards against label updates before the constructor has bound the arguments and controls
        ' used below.
        If Not m_ComponentsInitialized Then
            Exit Sub
        End If

        ' The translated entry is a format string; {0} becomes the name of the detection-string
        ' argument, and the error label is rebuilt the same way.
        Lbl_Instruction.Text = String.Format(Me.Translator.GetEntry(m_Instruction), FunctionArguments(DETECT_STR_INDEX).Name)
        Lbl_Message.Text = String.Format(Me.Translator.GetEntry("DT_ErrorMessage"), FunctionArguments(DETECT_STR_INDEX).Name)
    End Sub


    '..............................................................................
    ' STATES
    ' States of the method. Appropriate text will be set according language
    ' 0: start of the detection
    ' 1: user enters the number
    ' 2: number is checked, on success the data is handed over
    '..............................................................................

    Protected Overloads Overrides Sub StateChanged(ByVal sender As JALDETO.GUI.Controls.CJaldetoButton, ByVal NewState As Integer)
        Dim ErrVal As Integer
        If Not m_ComponentsInitialized Then Exit Sub

        ' Cancelling resets the instruction and hides the error; the Select below then still runs
        ' for NewState.
        If sender Is CJaldetoProgressBar1.CancelButton Then
            m_Cancel = True
            m_method_active = False
            Lbl_Message.Visible = False
            m_Instruction = "StartDetection"
            SetLanguage(Me.AppEnvironment.Language)
        End If
        Trace.WriteLine("Enter State " & Str(NewState))

        ' Each state changes m_Instruction and then calls SetLanguage, because the label text
        ' comes only from that key.
        Select Case NewState
            Case 0
                m_method_active = False
                m_Instruction = "StartDetection"
                SetLanguage(Me.AppEnvironment.Language)
                Lbl_Message.Visible = False
                Conv_Number.Visible = False
            Case 1
                m_Instruction = "InsertNumber"
                SetLanguage(Me.AppEnvironment.Language)
                Conv_Number.Visible = True
            Case 2

                m_method_active = True
                m_Cancel = False
                CJaldetoProgressBar1.BackButton.Enabled = False
                CJaldetoProgressBar1.CancelButton.Enabled = True
                ' AndAlso skips preset evaluation when the string is too short. A successful
                ' evaluation has already written the preset numbers into the result arguments
                ' before the decision below.
                If ((FunctionArguments(DETECT_STR_INDEX).Value.Length >= Conv_Number.StringLength) AndAlso _
                        EvaluatePresetValues(FunctionArguments(DETECT_STR_INDEX).Value, m_StartIndex, m_StopIndex) = True) Then
                    ErrVal = 0
                Else
                    ErrVal = 1
                End If
                ' Not m_NumberValid becomes -1 when used as an Integer. For example, ErrVal 0 with
                ' an invalid number gives 0 Or -1 = -1, which is not zero, so the progress bar
                ' goes back to state 1 and the error label is shown.
                If ((ErrVal Or (Not m_NumberValid)) <> 0) Then
                    CJaldetoProgressBar1.State = 1
                    CJaldetoProgressBar1.CancelButton.Enabled = True
                    Lbl_Message.Visible = True
                Else
                    ' Success path: after the warning the instruction switches to the quit text,
                    ' the input is hidden and the host is notified with the updated arguments.
                    Me.AppEnvironment.ShowMessage(Me.Translator.GetEntry("WarningDeviceDetection"), _
                                                  Me.Translator.GetEntry("DeviceDetection"), _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Exclamation, _
                                                  MessageBoxDefaultButton.Button1)
                    m_Instruction = "QuitCalibration"
                    SetLanguage(Me.AppEnvironment.Language)
                    Conv_Number.Visible = False
                    Lbl_Message.Visible = False
                    RaiseUpdateDataEvent()
                    CJaldetoProgressBar1.CancelButton.Enabled = False
                End If
        End Select

        ' Stored after every transition, including cancels and failed checks.
        m_PreviousState = NewState

    End Sub


    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_parameters() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_parameters, a_env)
    End Sub

    Public Overrides Sub UpdateDataToExternalControl(ByVal a_parameters() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                    ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataToExternalControl(a_parameters, a_env)
        ' Rebuilds the labels after the base update, because their text depends on the current
        ' language and on argument 3's name.
        SetLanguage(a_env.Language)
    End Sub
#End Region

#Region "Private subroutines"
    ''' <summary>
    ''' Walks rule groups laid out as: result argument, a ";" list, then for each preset one
    ''' preset-number argument followed by its "position;allowedChars" conditions. The first list
    ''' item is the preset count and the later items are the condition counts per preset. Returns
    ''' True only if every group has a matching preset. A parse or index error shows a message and
    ''' returns False. When FunctionArguments is Nothing the function ends without a Return, so it
    ''' yields False.
    ''' </summary>
    Private Function EvaluatePresetValues(ByVal DetectStr As String, ByVal StartIndex As Integer, ByVal StopIndex As Integer) As Boolean

        Dim SubSelect() As String
        Dim NumFeat As Integer
        Dim NextIndex As Integer
        Dim SubFeature As Integer
        Dim FIndex As Integer
        Dim SelectedFeatures As New ArrayList
        Dim AllFeaturesMatched As Boolean = False
        Dim CurrentFeatureValue As String
        Dim FeatureMatched As Boolean
        Dim FeatureValues() As String

        If Not (Me.FunctionArguments Is Nothing) Then
            Try
                FIndex = StartIndex
                ' Groups are read until FIndex reaches StopIndex.
                Do While FIndex < StopIndex
                    SubFeature = FIndex
                    FIndex += 1
                    SubSelect = Me.FunctionArguments(FIndex).Value.Split(";"c)
                    FIndex += 1
                    ' The skip distance is 2 plus the sum of the list. For "2;1;3" that gives
                    ' SubFeature+8: result, list, preset 1, one condition, preset 2, three
                    ' conditions.
                    NextIndex = SubFeature + 2
                    For i = 0 To SubSelect.Length - 1
                        NextIndex += CInt(SubSelect(i))
                    Next i

                    'Checke erstes feature
                    AllFeaturesMatched = False
                    ' Presets are tried in order and the first one whose conditions all match
                    ' wins. A list that starts with 0 matches nothing, so the evaluation fails.
                    For i = 0 To CInt(SubSelect(0)) - 1 'Ähnliche vorgehensweise wie bei preset, das ; trennt die parent features

                        NumFeat = Me.FunctionArguments(FIndex).IntValue
                        FIndex += 1
                        SelectedFeatures.Clear()

                        'füge die werte der selektierten features in sele 
                        For y = 0 To CInt(SubSelect(i + 1)) - 1

                            SelectedFeatures.Add(Me.FunctionArguments(FIndex).Value)
                            FIndex += 1
                        Next y
                        ' A preset with zero conditions keeps this True and so matches any
                        ' detection string.
                        AllFeaturesMatched = True

                        For y = 0 To SelectedFeatures.Count - 1
                            CurrentFeatureValue = CStr(SelectedFeatures.Item(y))
                            FeatureValues = CurrentFeatureValue.Split(";"c)
                            FeatureMatched = False
                            For z = 0 To FeatureValues(1).Length - 1
                                ' For the condition "2;AB", character index 2-1+5 = 6 of the
                                ' detection string must be 'A' or 'B'.
                                If (DetectStr.Chars(CInt(FeatureValues(0)) - 1 + FEATURE_OFFSET) = FeatureValues(1).Chars(z)) = True Then
                                    FeatureMatched = True
                                    Exit For
                                End If
                            Next z
                            AllFeaturesMatched = AllFeaturesMatched And FeatureMatched
                        Next y
                        If AllFeaturesMatched Then
                            'Hardwarepreset gefunden
                            Exit For
                        End If
                    Next i
                    ' One unmatched group fails the whole check, but result arguments already
                    ' written for earlier groups keep their new values.
                    If Not AllFeaturesMatched Then
                        Return False
                    End If

                    ' Stores the matched preset's number in the group's first argument as text.
                    Me.FunctionArguments(SubFeature).Value = CStr(NumFeat)

                    ' Jumps to the next group using the size worked out from the list, not from
                    ' where matching stopped, since a match exits early.
                    FIndex = NextIndex
                Loop
                Return True

            Catch ex As Exception

                ' Any malformed rule, such as a non-numeric count or an out-of-range position or
                ' argument index, ends up here.
                Me.AppEnvironment.ShowMessage _
                ("Error in hardware preset structure", _
                 "Detection Error", _
                 MessageBoxButtons.OK, _
                 MessageBoxIcon.Error, _
                 MessageBoxDefaultButton.Button1)
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Runs on every user edit. It resets the error label and, for V numbers, rebuilds characters 5
    ''' to 9 of argument 2 from the new string; argument 2 needs at least ten characters for the
    ''' Remove calls.
    ''' </summary>
    Private Sub Conv_Number_DataChangedByUser(ByVal Sender As JALDETO.GUI.Controls.CParameterControl) Handles Conv_Number.DataChangedByUser
        Me.FunctionArguments(DETECT_STR_INDEX).Value = Sender.Value
        Lbl_Message.Visible = False
        Select Case m_Detection
            Case DetectionType.C_Number
            Case DetectionType.V_Number
                Trace.WriteLine("v number was changed by user")
                ' Validity is reset on each edit and cleared below only for rejected combinations.
                ' C-number edits leave it unchanged.
                m_NumberValid = True
                ' Strings that are not exactly 28 characters leave argument 2 untouched; state 2
                ' then rejects them only if they are shorter than 28.
                If (Me.FunctionArguments(DETECT_STR_INDEX).Value.Length = V_NO_LENGTH) Then

                    ' Character 6 selects the rule table and character 7 decides how argument 2 is
                    ' set. Each Remove/Insert pair replaces exactly one character.
                    If (Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_2) = "1"c) Then

                        ' With '1' at index 6, '0' or 'A' sets 'C'; the listed values mark the
                        ' number invalid, and unlisted values change nothing.
                        Select Case Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_3)
                            Case "0"c, "A"c
                                Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(5, 1)
                                Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(5, "C")
                            Case "1"c, "2"c, "3"c, "5"c, "C"c, "D"c, "E"c, "F"c, "G"c, "H"c, "K"c
                                m_NumberValid = False
                        End Select
                    ElseIf (Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_2) = "4"c) Then

                        ' With '4' at index 6 the rule is the reverse: the listed values set 'G',
                        ' while '0' or 'A' are invalid.
                        Select Case Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_3)
                            Case "1"c, "2"c, "3"c, "5"c, "C"c, "D"c, "E"c, "F"c, "G"c, "H"c, "K"c
                                Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(5, 1)
                                Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(5, "G")
                            Case "0"c, "A"c
                                m_NumberValid = False
                        End Select
                    ElseIf (Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_2) = "A"c) Then

                        ' With 'A' at index 6 every listed value is accepted: '0' or 'A' sets '4',
                        ' the rest set '1'.
                        Select Case Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_3)
                            Case "0"c, "A"c
                                Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(5, 1)
                                Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(5, "4")
                            Case "1"c, "2"c, "3"c, "5"c, "C"c, "D"c, "E"c, "F"c, "G"c, "H"c, "K"c
                                Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(5, 1)
                                Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(5, "1")
                        End Select
                    End If

                    ' Character 9 sets argument 2's character 6. Most codes copy over unchanged,
                    ' '5'–'8' and 'H'–'M' all give '1', and V, W and X become P, R and S. Other
                    ' values leave it as it was.
                    Select Case Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_5)
                        Case "5"c, "6"c, "7"c, "8"c, "H"c, "K"c, "L"c, "M"c
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(6, 1)
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(6, "1")
                        Case "A"c
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(6, 1)
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(6, "A")
                        Case "B"c
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(6, 1)
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(6, "B")
                        Case "C"c
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(6, 1)
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(6, "C")
                        Case "D"c
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(6, 1)
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(6, "D")
                        Case "V"c
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(6, 1)
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(6, "P")
                        Case "W"c
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(6, 1)
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(6, "R")
                        Case "X"c
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(6, 1)
                            Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(6, "S")
                    End Select
                    'automatically set the extended Features
                    Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(7, 1)
                    ' Characters 14, 15 and 16 are copied unchanged into positions 7, 8 and 9 of
                    ' argument 2.
                    Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(7, Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_10))
                    Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(8, 1)
                    Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(8, Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_11))
                    Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Remove(9, 1)
                    Me.FunctionArguments(2).Value = Me.FunctionArguments(2).Value.Insert(9, Me.FunctionArguments(DETECT_STR_INDEX).Value.Chars(V_NO_FEATURE_12))
                End If
        End Select


    End Sub

#End Region

End Class
