' Shows a current-output chart next to editable parameter fields, and fills both from an indexed
' array of function arguments. The constructor builds the designer controls. It then loads the
' translation dictionary, applies language and headline colour, creates the parameter fields and
' runs UpdateCtrl. The Load event and the base class's UpdateDataToExternalControlFinished event
' run UpdateCtrl again. UpdateCtrl is the one place that reads the arguments: it picks which
' minimum-current field and which range pair are visible, copies currents, range values, polarity
' and limits into the chart, and swaps the chart for Panel1 when the range minimum exceeds the
' maximum. The PARAM_ and SELECTOR_ constants are positions in FunctionArguments, so the argument
' order must match them.
Imports JALDETO.GUI
Imports JALDETO.Translator
Imports IKS.DTM.OS
Imports IKS.DTM.PrivateFunctions
Imports System.Resources
Imports IKS.DTM.GUI
Imports IKS.DTM.GCore
Imports IKS.DTM.Security
Imports System.Globalization

''' -----------------------------------------------------------------------------
'''<summary>
'''  <para>The main screen of a private function has to be derived of the type.</para>
'''  <para>This ensures that the access to all necessary function arguments can be accessed in a convenient way.
'''</para>
'''</summary>
''' -----------------------------------------------------------------------------
Public Class CSignalOutput
    Inherits CJaldetoAuxPrivateGUI


    'Controls
    Private m_DeviceVariableSelection As IKS.DTM.GUI.ParameterControl.ParameterControl
    ''' <summary>
    ''' The non-HART and HART minimum-current fields are created at the same location, and
    ''' UpdateCtrl makes only one of them visible for option codes 0, 1 and 2.
    ''' </summary>
    Private m_CurrentMinNonHART As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_CurrentMinHART As IKS.DTM.GUI.ParameterControl.ParameterControl
    ''' <summary>
    ''' Bound to PARAM_CURRENT_MAX. It is never hidden, whatever option or communication code is
    ''' set.
    ''' </summary>
    Private m_CurrentMaxHART As IKS.DTM.GUI.ParameterControl.ParameterControl

    Private m_RangeMinFV As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMaxFV As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMinVF As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMaxVF As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMinMF As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMaxMF As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMinTemp As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMaxTemp As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMinDensity As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMaxDensity As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMinDiag As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMaxDiag As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMinConc As IKS.DTM.GUI.ParameterControl.ParameterControl
    Private m_RangeMaxConc As IKS.DTM.GUI.ParameterControl.ParameterControl
    ''' <summary>
    ''' The chart is docked inside Panel2 and receives every value from UpdateCtrl; nothing else
    ''' writes to it after CreateControls.
    ''' </summary>
    Private m_SignalOutputCtrl As GDC.GUI.Controls.CGDCCurrentOutput
    Private m_InfoLabel As Label

    'Parameter

    Private Const PARAM_HEADLINE_TEXT As Integer = 0 '1st parameter
    ''' <summary>
    ''' The selector indices are read only as integer codes. Together with PARAM_OPTION they decide
    ''' whether the HART or the non-HART minimum current drives the chart.
    ''' </summary>
    Private Const SELECTOR_COMMUNICATION_SELECT As Integer = 1
    Private Const SELECTOR_HART_ENABLED As Integer = 2
    Private Const PARAM_DEVICE_VARIABLE_SELECTION As Integer = 3
    Private Const PARAM_CURRENT_MIN_NON_HART As Integer = 4
    Private Const PARAM_CURRENT_MIN_HART As Integer = 5
    Private Const PARAM_CURRENT_MAX As Integer = 6
    Private Const PARAM_FLOW_VELOCITY_MIN As Integer = 7
    Private Const PARAM_FLOW_VELOCITY_MAX As Integer = 8
    Private Const PARAM_VOLUME_FLOW_MIN As Integer = 9
    Private Const PARAM_VOLUME_FLOW_MAX As Integer = 10
    Private Const PARAM_MASS_FLOW_MIN As Integer = 11
    Private Const PARAM_MASS_FLOW_MAX As Integer = 12
    Private Const PARAM_TEMP_MIN As Integer = 13
    Private Const PARAM_TEMP_MAX As Integer = 14
    Private Const PARAM_CONDUCTIVITY_MIN As Integer = 15
    Private Const PARAM_CONDUCTIVITY_MAX As Integer = 16
    Private Const PARAM_DIAG_MIN As Integer = 17
    Private Const PARAM_DIAG_MAX As Integer = 18
    Private Const PARAM_ERROR_CURRENT As Integer = 19
    Private Const PARAM_EXT_CURRENT_RANGE_MIN_NON_HART As Integer = 20
    Private Const PARAM_EXT_CURRENT_RANGE_MIN_HART As Integer = 21
    Private Const PARAM_EXT_CURRENT_RANGE_MAX As Integer = 22
    Private Const PARAM_POLARITY As Integer = 23
    Private Const PARAM_LIMITATION_MIN As Integer = 24
    Private Const PARAM_LIMITATION_MAX As Integer = 25
    Private Const PARAM_LFC As Integer = 26
    Private Const PARAM_LFC_HYST As Integer = 27
    Private Const PARAM_SPECIAL_FUNCTION As Integer = 28
    Private Const PARAM_OPTION As Integer = 29


    'Resources.resx

    Private Const NAME_INVALID_RANGE_VALUES As String = "LBL_InvalidRangeValues"
    ''' <summary>
    ''' Both keys are looked up with Translator.GetEntry in SetLanguage, so they must exist in the
    ''' dictionary registered in MyInitialize.
    ''' </summary>
    Private Const NAME_SPECIAL_FUNCTION_NOT_CONSIDERED As String = "LBL_SpecialFunctionNotConsidered"

    ''' <summary>
    ''' The arguments and environment go to the base class, which exposes them as FunctionArguments
    ''' and AppEnvironment for every method below.
    ''' </summary>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        ' InitializeComponent must run before MyInitialize, because the designer creates
        ' pnl_Headline, lbl_Headline, lbl_Special_Function, Panel1 and Panel2, and the later steps
        ' use them.
        MyBase.New(a_args, a_env)

        ' notwendig für den Windows Form-Designer

        InitializeComponent()

        ' Initialisierungen auf der InitializeComponent()-Aufruf hinzufügen
        MyInitialize()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' <para>Initialize the user interface control.</para>
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub MyInitialize()
        'Load the necessary resource dictionary

        Translator.AddDictionaryFile(GetType(CSignalOutput))

        'Set the proper language and colors

        SetLanguage(AppEnvironment.Language)
        ' The dictionary is added before SetLanguage, because SetLanguage reads entries from it.
        ' CreateControls must come before UpdateCtrl, because UpdateCtrl dereferences every m_
        ' control field.
        SetStyleGuideColors()

        'Creates and initializes all controls

        CreateControls()

        'Initializes all controls with the function arguments

        UpdateCtrl()

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' <para>Sets the proper style guide colors.</para>
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SetStyleGuideColors()
        ' Only the headline panel gets a style-guide colour; the other controls keep their
        ' designer colours.
        pnl_Headline.BackColor = JALDETO.GUI.CStyleGuideColors.COLOR_BACK_ORIENTATION
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' <para>Creates and initializes all controls.</para>
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub CreateControls()

        ' Each ParameterControl is bound to one argument by copying that argument's ID into
        ' ParameterId, so the index constant chooses which parameter the field edits. Positions
        ' and sizes are fixed pixel values.
        m_DeviceVariableSelection = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_DEVICE_VARIABLE_SELECTION).ID, .Location = New Point(10, 35), .Size = New Size(265, 30), .LabelWidth = 100}
        Me.Controls.Add(m_DeviceVariableSelection)

        ' Same point (10, 335) as m_CurrentMinHART, so the two overlap and visibility alone
        ' decides which one the user sees.
        m_CurrentMinNonHART = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_CURRENT_MIN_NON_HART).ID, .Location = New Point(10, 335), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_CurrentMinNonHART)

        m_CurrentMinHART = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_CURRENT_MIN_HART).ID, .Location = New Point(10, 335), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_CurrentMinHART)

        ' Placed at (10, 85), above the minimum-current field, with the same 245-pixel width.
        m_CurrentMaxHART = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_CURRENT_MAX).ID, .Location = New Point(10, 85), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_CurrentMaxHART)

        ' All range minimum controls share one position, and all range maximum controls share
        ' another. UpdateCtrl makes only the pair of the selected variable visible.
        m_RangeMinFV = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_FLOW_VELOCITY_MIN).ID, .Location = New Point(268, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMinFV)
        ' Maximum fields sit at x = 567, to the right of the minimum fields at x = 268, on the
        ' same row.
        m_RangeMaxFV = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_FLOW_VELOCITY_MAX).ID, .Location = New Point(567, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMaxFV)
        m_RangeMinVF = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_VOLUME_FLOW_MIN).ID, .Location = New Point(268, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMinVF)
        m_RangeMaxVF = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_VOLUME_FLOW_MAX).ID, .Location = New Point(567, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMaxVF)
        m_RangeMinMF = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_MASS_FLOW_MIN).ID, .Location = New Point(268, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMinMF)
        m_RangeMaxMF = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_MASS_FLOW_MAX).ID, .Location = New Point(567, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMaxMF)
        m_RangeMinTemp = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_TEMP_MIN).ID, .Location = New Point(268, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMinTemp)
        m_RangeMaxTemp = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_TEMP_MAX).ID, .Location = New Point(567, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMaxTemp)
        m_RangeMinDiag = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_DIAG_MIN).ID, .Location = New Point(268, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMinDiag)
        m_RangeMaxDiag = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_DIAG_MAX).ID, .Location = New Point(567, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMaxDiag)
        m_RangeMinConc = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_CONDUCTIVITY_MIN).ID, .Location = New Point(268, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMinConc)
        m_RangeMaxConc = New ParameterControl.ParameterControl With {.ParameterId = FunctionArguments(PARAM_CONDUCTIVITY_MAX).ID, .Location = New Point(567, 415), .Size = New Size(245, 30), .LabelWidth = 100}
        Me.Controls.Add(m_RangeMaxConc)


        ' The chart is created with no values. UpdateCtrl, called after CreateControls, fills in
        ' currents, range and polarity.
        m_SignalOutputCtrl = New GDC.GUI.Controls.CGDCCurrentOutput()

        ' Adding the chart to Panel2 and docking it to fill makes its size follow Panel2 instead
        ' of a fixed size.
        Panel2.Controls.Add(m_SignalOutputCtrl)
        Panel2.Controls.Item(0).Dock = DockStyle.Fill
        m_SignalOutputCtrl.Dock = DockStyle.Fill
        m_SignalOutputCtrl.Location = New Point(270, 65)
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' <para>This is the generic method for all properties. The parameters will be initialized with the data of the private function.</para>
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub UpdateCtrl()
        'Initializes the label

        lbl_Headline.Text = FunctionArguments(PARAM_HEADLINE_TEXT).Value

        'sets display properties for the special function
        Dim dRangeMin As Double
        Dim dRangeMax As Double
        ' The special-function label is moved to the same point on every update, so any designer
        ' location is overridden.
        lbl_Special_Function.Location = New Point(340, 385)

        ' Any non-zero special-function code shows the label; only 0 hides it.
        Select Case FunctionArguments(PARAM_SPECIAL_FUNCTION).IntValue
            Case 0
                lbl_Special_Function.Visible = False
            Case Else
                lbl_Special_Function.Visible = True
        End Select

        ' The 0 % tooltip names the minimum that the chart shows: the HART one where it is set below.
        m_SignalOutputCtrl.ToolTipTextCurrent0Percent = FunctionArguments(PARAM_CURRENT_MIN_NON_HART).Name

        ' The option code picks the minimum current. Codes other than 0, 1 and 2 match no case, so
        ' field visibility, Current0Percent and CurrentMin keep whatever the chart and fields held
        ' before.
        Select Case (FunctionArguments(PARAM_OPTION).IntValue)
            Case 0
                ' Option 0 uses the HART minimum only when the communication code is 1 and HART is
                ' enabled (code 1). `And` evaluates both comparisons, and any other combination
                ' falls to the non-HART branch.
                If FunctionArguments(SELECTOR_COMMUNICATION_SELECT).IntValue = 1 And FunctionArguments(SELECTOR_HART_ENABLED).IntValue = 1 Then
                    m_CurrentMinHART.Visible = True
                    m_CurrentMinNonHART.Visible = False
                    ' Currents are multiplied by 1000 before they reach the chart; for example an
                    ' argument of 0.004 is passed as 4.
                    m_SignalOutputCtrl.Current0Percent = FunctionArguments(PARAM_CURRENT_MIN_HART).DoubleValue * 1000
                    m_SignalOutputCtrl.ToolTipTextCurrent0Percent = FunctionArguments(PARAM_CURRENT_MIN_HART).Name
                    ' The lower end of the extended current range comes from the same variant as
                    ' the 0 % current, HART with HART, so the two stay consistent.
                    m_SignalOutputCtrl.CurrentMin = FunctionArguments(PARAM_EXT_CURRENT_RANGE_MIN_HART).DoubleValue * 1000
                Else
                    m_CurrentMinHART.Visible = False
                    m_CurrentMinNonHART.Visible = True
                    m_SignalOutputCtrl.Current0Percent = FunctionArguments(PARAM_CURRENT_MIN_NON_HART).DoubleValue * 1000
                    m_SignalOutputCtrl.CurrentMin = FunctionArguments(PARAM_EXT_CURRENT_RANGE_MIN_NON_HART).DoubleValue * 1000
                End If
            ' Option 1 ignores the selectors and always uses the non-HART minimum and extended
            ' range.
            Case 1
                m_CurrentMinHART.Visible = False
                m_CurrentMinNonHART.Visible = True
                m_SignalOutputCtrl.Current0Percent = FunctionArguments(PARAM_CURRENT_MIN_NON_HART).DoubleValue * 1000
                m_SignalOutputCtrl.CurrentMin = FunctionArguments(PARAM_EXT_CURRENT_RANGE_MIN_NON_HART).DoubleValue * 1000
            Case 2
                ' Same as option 0, except that the HART minimum is taken when the communication
                ' code is 2 rather than 1.
                If FunctionArguments(SELECTOR_COMMUNICATION_SELECT).IntValue = 2 And FunctionArguments(SELECTOR_HART_ENABLED).IntValue = 1 Then
                    m_CurrentMinHART.Visible = True
                    m_CurrentMinNonHART.Visible = False
                    m_SignalOutputCtrl.Current0Percent = FunctionArguments(PARAM_CURRENT_MIN_HART).DoubleValue * 1000
                    m_SignalOutputCtrl.ToolTipTextCurrent0Percent = FunctionArguments(PARAM_CURRENT_MIN_HART).Name
                    m_SignalOutputCtrl.CurrentMin = FunctionArguments(PARAM_EXT_CURRENT_RANGE_MIN_HART).DoubleValue * 1000
                Else
                    m_CurrentMinHART.Visible = False
                    m_CurrentMinNonHART.Visible = True
                    m_SignalOutputCtrl.Current0Percent = FunctionArguments(PARAM_CURRENT_MIN_NON_HART).DoubleValue * 1000
                    m_SignalOutputCtrl.CurrentMin = FunctionArguments(PARAM_EXT_CURRENT_RANGE_MIN_NON_HART).DoubleValue * 1000
                End If
        End Select

        ' The 100 % current, extended maximum and error current do not depend on the option, so
        ' they are set after the option branch for every code.
        m_SignalOutputCtrl.Current100Percent = FunctionArguments(PARAM_CURRENT_MAX).DoubleValue * 1000
        m_SignalOutputCtrl.CurrentMax = FunctionArguments(PARAM_EXT_CURRENT_RANGE_MAX).DoubleValue * 1000
        m_SignalOutputCtrl.ToolTipTextErrorCurrent = FunctionArguments(PARAM_ERROR_CURRENT).Name
        m_SignalOutputCtrl.ToolTipTextCurrent100Percent = FunctionArguments(PARAM_CURRENT_MAX).Name
        m_SignalOutputCtrl.ErrorCurrent = FunctionArguments(PARAM_ERROR_CURRENT).DoubleValue * 1000

        ' Codes not listed here assign nothing and show no range pair. The axis unit and the 0 %
        ' and 100 % values keep whatever an earlier update set.
        For Each rangeCtrl As Control In New Control() {m_RangeMinFV, m_RangeMaxFV, m_RangeMinVF, m_RangeMaxVF, m_RangeMinMF, m_RangeMaxMF, m_RangeMinTemp, m_RangeMaxTemp, m_RangeMinDiag, m_RangeMaxDiag, m_RangeMinConc, m_RangeMaxConc}
            ' Every range field is hidden first, so the pair shown by an earlier update does not
            ' stay visible after the device-variable selection changes.
            rangeCtrl.Visible = False
        Next
        ' Each device-variable code shows one min/max pair. It also sets the axis unit and the 0 %
        ' and 100 % values from that pair.
        Select Case FunctionArguments(PARAM_DEVICE_VARIABLE_SELECTION).IntValue
            'Flow velocity
            Case 20
                m_RangeMinFV.Visible = True
                m_RangeMaxFV.Visible = True
                ' The bounds are read from the edit field's current Value, not from the argument.
                ' The string is normalized to the local decimal separator, then converted
                ' implicitly to Double. For example, "2.5" becomes 2.5 in either a comma or a
                ' point culture.
                dRangeMin = PrepareStringForParsing(m_RangeMinFV.Value)
                dRangeMax = PrepareStringForParsing(m_RangeMaxFV.Value)
                m_SignalOutputCtrl.XAxisUnit = FunctionArguments(PARAM_FLOW_VELOCITY_MIN).Unit
                ' The same normalized strings give the chart's 0 % and 100 % values, so the chart
                ' and the range check see the same numbers.
                m_SignalOutputCtrl.Value0Percent = PrepareStringForParsing(m_RangeMinFV.Value)
                m_SignalOutputCtrl.Value100Percent = PrepareStringForParsing(m_RangeMaxFV.Value)

            'Volume flow
            Case 21
                m_RangeMinVF.Visible = True
                m_RangeMaxVF.Visible = True
                dRangeMin = PrepareStringForParsing(m_RangeMinVF.Value)
                dRangeMax = PrepareStringForParsing(m_RangeMaxVF.Value)
                m_SignalOutputCtrl.XAxisUnit = FunctionArguments(PARAM_VOLUME_FLOW_MAX).Unit
                m_SignalOutputCtrl.Value0Percent = PrepareStringForParsing(m_RangeMinVF.Value)
                m_SignalOutputCtrl.Value100Percent = PrepareStringForParsing(m_RangeMaxVF.Value)

            Case 22
                m_RangeMinMF.Visible = True
                m_RangeMaxMF.Visible = True
                dRangeMin = PrepareStringForParsing(m_RangeMinMF.Value)
                dRangeMax = PrepareStringForParsing(m_RangeMaxMF.Value)
                m_SignalOutputCtrl.XAxisUnit = FunctionArguments(PARAM_MASS_FLOW_MIN).Unit
                m_SignalOutputCtrl.Value0Percent = PrepareStringForParsing(m_RangeMinMF.Value)
                m_SignalOutputCtrl.Value100Percent = PrepareStringForParsing(m_RangeMaxMF.Value)

            Case 23
                m_RangeMinTemp.Visible = True
                m_RangeMaxTemp.Visible = True
                dRangeMin = PrepareStringForParsing(m_RangeMinTemp.Value)
                dRangeMax = PrepareStringForParsing(m_RangeMaxTemp.Value)
                m_SignalOutputCtrl.XAxisUnit = FunctionArguments(PARAM_TEMP_MIN).Unit
                m_SignalOutputCtrl.Value0Percent = PrepareStringForParsing(m_RangeMinTemp.Value)
                m_SignalOutputCtrl.Value100Percent = PrepareStringForParsing(m_RangeMaxTemp.Value)

            ' Four codes, 8, 9, 25 and 31, share the single diagnosis pair and its unit.
            Case 8, 9, 25, 31
                m_RangeMinDiag.Visible = True
                m_RangeMaxDiag.Visible = True
                dRangeMin = PrepareStringForParsing(m_RangeMinDiag.Value)
                dRangeMax = PrepareStringForParsing(m_RangeMaxDiag.Value)
                m_SignalOutputCtrl.XAxisUnit = FunctionArguments(PARAM_DIAG_MIN).Unit
                m_SignalOutputCtrl.Value0Percent = PrepareStringForParsing(m_RangeMinDiag.Value)
                m_SignalOutputCtrl.Value100Percent = PrepareStringForParsing(m_RangeMaxDiag.Value)

            Case 24
                m_RangeMinConc.Visible = True
                m_RangeMaxConc.Visible = True
                dRangeMin = PrepareStringForParsing(m_RangeMinConc.Value)
                dRangeMax = PrepareStringForParsing(m_RangeMaxConc.Value)
                m_SignalOutputCtrl.XAxisUnit = FunctionArguments(PARAM_CONDUCTIVITY_MIN).Unit
                m_SignalOutputCtrl.Value0Percent = PrepareStringForParsing(m_RangeMinConc.Value)
                m_SignalOutputCtrl.Value100Percent = PrepareStringForParsing(m_RangeMaxConc.Value)
        End Select


        ' Polarity codes 0 to 3 map to the chart's enumeration; any other code leaves the polarity
        ' set by an earlier update.
        Select Case FunctionArguments(PARAM_POLARITY).IntValue
            Case 0
                m_SignalOutputCtrl.Polarity = GDC.GUI.Controls.CGDCCurrentOutput.ePolarity.NoReverseBelowLFC
            Case 1
                m_SignalOutputCtrl.Polarity = GDC.GUI.Controls.CGDCCurrentOutput.ePolarity.NoReverse
            Case 2
                m_SignalOutputCtrl.Polarity = GDC.GUI.Controls.CGDCCurrentOutput.ePolarity.Inverted
            Case 3
                m_SignalOutputCtrl.Polarity = GDC.GUI.Controls.CGDCCurrentOutput.ePolarity.TwoPoint
        End Select
        ' The limitation and low-flow-cutoff values are passed unscaled, unlike the currents,
        ' which are multiplied by 1000.
        m_SignalOutputCtrl.RangeMin = FunctionArguments(PARAM_LIMITATION_MIN).DoubleValue
        m_SignalOutputCtrl.RangeMax = FunctionArguments(PARAM_LIMITATION_MAX).DoubleValue
        m_SignalOutputCtrl.LFC = FunctionArguments(PARAM_LFC).DoubleValue
        m_SignalOutputCtrl.LFCHyst = FunctionArguments(PARAM_LFC_HYST).DoubleValue

        ' A range minimum of 10 with a maximum of 5 gives 10 > 5, so the chart is hidden and
        ' Panel1 is shown. Equal bounds still show the chart.
        If dRangeMin > dRangeMax Then
            m_SignalOutputCtrl.Visible = False
            Panel1.Visible = True
        Else
            m_SignalOutputCtrl.Visible = True
            Panel1.Visible = False
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' <para>DEF: If the user works with the local decimal separator (',') in the control then a single 'Replace()' does not work, because always only one separator will be replaced.</para>
    ''' <para>SOL: If ',' and '.' are replaced with the local decimal separator then you can always work with real numbers.</para>
    ''' </summary>
    ''' <param name="a_str">The string which contains the decimal values</param>
    ''' <returns>Prepared decimal value as string</returns>
    ''' -----------------------------------------------------------------------------
    Private Function PrepareStringForParsing(ByVal a_str As String) As String
        ' Works on a copy of the reference, so the caller's variable still points to the original
        ' string.
        Dim str As String = a_str
        'Replace a point or a "," with the local decimal separator
        If Not (str Is Nothing) Then
            ' Both separators are mapped to the culture's decimal separator. In a culture whose
            ' separator is ",", "1.5" becomes "1,5", and "1,5" stays "1,5" because the first
            ' replace changes nothing and the second finds no ".".
            str = str.Replace(",", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

            str = str.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        End If

        ' A Nothing input skips both replacements and is returned as Nothing.
        Return str
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' <para>Sets the language of all shown window strings with the given language.</para>
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)

        ' The base class is updated first, then the two labels whose texts come from this class's
        ' resource keys.
        MyBase.SetLanguage(a_strLanguage)

        ' This label's text comes from the invalid-range key, which matches the case where
        ' UpdateCtrl hides the chart and shows Panel1.
        lbl_InvalidConfiguration.Text = Translator.GetEntry(NAME_INVALID_RANGE_VALUES)
        lbl_Special_Function.Text = Translator.GetEntry(NAME_SPECIAL_FUNCTION_NOT_CONSIDERED)
    End Sub

    ''' <summary>
    ''' <para>if the GUI has been loaded</para>
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CSignalOutput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' update all controls
        UpdateCtrl()
    End Sub

    ''' <summary>
    ''' <para>set panels depending on another function argument update</para>
    ''' </summary>
    Private Sub CSignalOutput_UpdateDataToExternalControlFinished() Handles MyBase.UpdateDataToExternalControlFinished
        ' update all controls
        UpdateCtrl()
    End Sub

End Class
