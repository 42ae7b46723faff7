' Wraps a parameter control and a simulation button into one control that also carries a
' simulation command argument, a caption, a continuous flag and an argument index for its owner. A
' click on the button raises KeyPressed, and a user edit in the parameter control raises
' DataChangedByUser. Each passes this wrapper as sender, so one handler can serve many instances
' and read SimCmd or ArgsId from it. The stored values are only held here; acting on them is left
' to whoever handles the events.
Imports IKS.BaseLib.Data
Imports DTM.PrivateFunctions
Imports GDC

Namespace GUI.Controls
Public Class CSimulationParamControl

    Private mySimCmd As IKS.DTM.PrivateFunctions.IFunctionArgument
    Private myUserDefinedCaption As String
    Private myContinuously As Boolean
    Private myArgsID As Integer

    Public Property ArgsId() As Integer
        Get
            Return myArgsID
        End Get
        Set(ByVal Value As Integer)
            myArgsID = Value
        End Set
    End Property

    Public Property UserDefinedCaption() As String
        Get
            Return myUserDefinedCaption
        End Get

        Set(ByVal Value As String)
            myUserDefinedCaption = Value
        End Set
    End Property

    Public Property Continuously() As Boolean
        Get
            Return myContinuously
        End Get

        Set(ByVal Value As Boolean)
            myContinuously = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the WithEvents field, so DataChangedByUser then follows the new
    ''' control and no longer the old one.
    ''' </summary>
    Public Property ParamCtr() As JALDETO.GUI.Controls.CParameterControl
        Get
            Return CParameterControl
        End Get

        Set(ByVal Value As JALDETO.GUI.Controls.CParameterControl)
            CParameterControl = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this rewires the Handles clause below to the new button, so clicks on the replaced
    ''' button no longer raise KeyPressed.
    ''' </summary>
    Public Property SimButton() As JALDETO.GUI.Controls.CJaldetoButton
        Get
            Return SimulationButton
        End Get

        Set(ByVal Value As JALDETO.GUI.Controls.CJaldetoButton)
            SimulationButton = Value
        End Set
    End Property

    Public Property SimCmd() As IKS.DTM.PrivateFunctions.IFunctionArgument
        Get
            Return mySimCmd
        End Get

        Set(ByVal Value As IKS.DTM.PrivateFunctions.IFunctionArgument)
            mySimCmd = Value
        End Set
    End Property

    Delegate Sub KeyPressedEventHandler(ByVal a_sender As CSimulationParamControl)
    Public Event KeyPressed As KeyPressedEventHandler

    Delegate Sub DataChangedByUserEventHandler(ByVal a_sender As CSimulationParamControl)
    Public Event DataChangedByUser As DataChangedByUserEventHandler

    ''' <summary>
    ''' Forwards the click with the wrapper as sender, so handlers see SimCmd and ArgsId and not the
    ''' bare button.
    ''' </summary>
    Private Sub SimulationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimulationButton.Click
        RaiseEvent KeyPressed(Me)
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : CParameterControl_DataChangedByUser
    ' Purpose   : RaiseEvent on change of Parameter Control
    '---------------------------------------------------------------------------------------
    '
    Private Sub CParameterControl_DataChangedByUser(ByVal Sender As JALDETO.GUI.Controls.CParameterControl) Handles CParameterControl.DataChangedByUser
        ' Re-raised with the wrapper as sender so the owner can tell which of several instances
        ' changed.
        RaiseEvent DataChangedByUser(Me)
    End Sub
End Class
End Namespace
