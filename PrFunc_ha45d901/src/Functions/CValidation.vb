' Fills four computed volume arguments from flow, size and density arguments during global
' validation. GlobalValidate first runs the shared GDC parameter validation. It then finds each
' needed argument's array position by its tree ID through Parameter_ID, and keeps both numbers in
' a ParamType pair. A selector argument decides whether the diameter comes straight from one
' argument or from another scaled by 0.0001. That diameter gives a circular cross section that
' multiplies each flow value, and also the density for two of them, and any exception is shown in
' a message box and reported as False.
Imports GDC.Tools

Namespace Functions
Public Class CValidation

#Region "Type definitions"

    ''' <summary>
    ''' Selector values read from the argument found through Number_data_sets_unit: 1 takes the
    ''' diameter from Caliber_unit, 2 scales the Pipe_unit value.
    ''' </summary>
    Private Const VALUE_MM As Integer = 1
    Private Const TABLE_MM_INCH As Integer = 2

    ''' <summary>
    ''' Pairs a tree ID with the index in a_args of the argument that carries it, as returned by
    ''' Parameter_ID.
    ''' </summary>
    Structure ParamType
        Private myTreeID As Integer
        Private myArgsID As Integer

        Sub New(ByVal TreeID As Integer, ByVal ArgsID As Integer)
            myTreeID = TreeID
            myArgsID = ArgsID
        End Sub

        Property TreeID() As Integer
            Get
                Return myTreeID
            End Get
            Set(ByVal Value As Integer)
                myTreeID = Value
            End Set
        End Property

        Property ArgsID() As Integer
            Get
                Return myArgsID
            End Get
            Set(ByVal Value As Integer)
                myArgsID = Value
            End Set
        End Property
    End Structure

#End Region

    Public Shared Function GlobalValidate(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                          ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) As Boolean

        ' Runs the shared GDC parameter validation on the same arguments before any lookup below.
        GDC.Tools.CValidation.GDCParameterValidation(a_args, a_env)

        Dim Number_data_sets_unit, Pipe_unit, Caliber_unit As ParamType
        Dim Flow_pre_ds_unit, Flow_pre_p_unit, Dens_upstream_unit As ParamType
        Dim Volume_00001_unit, Volume_00002_unit, Volume_00003_unit, Volume_00004_unit As ParamType

        'Get the ArgsID which belongs to the TreeID
        Number_data_sets_unit.TreeID = 540966944
        ' When no entry matches, Parameter_ID returns its default 0, so the pair then points at
        ' the first argument in a_args.
        Number_data_sets_unit.ArgsID = Parameter_ID(a_args, a_env, Number_data_sets_unit.TreeID)

        Volume_00001_unit.TreeID = 4 'Volume of Data Set
        Volume_00001_unit.ArgsID = Parameter_ID(a_args, a_env, Volume_00001_unit.TreeID)

        Volume_00002_unit.TreeID = 5
        Volume_00002_unit.ArgsID = Parameter_ID(a_args, a_env, Volume_00002_unit.TreeID)

        Volume_00003_unit.TreeID = 6
        Volume_00003_unit.ArgsID = Parameter_ID(a_args, a_env, Volume_00003_unit.TreeID)

        Volume_00004_unit.TreeID = 7
        Volume_00004_unit.ArgsID = Parameter_ID(a_args, a_env, Volume_00004_unit.TreeID)

        Flow_pre_ds_unit.TreeID = 543309856
        Flow_pre_ds_unit.ArgsID = Parameter_ID(a_args, a_env, Flow_pre_ds_unit.TreeID)

        Flow_pre_p_unit.TreeID = 543293472
        Flow_pre_p_unit.ArgsID = Parameter_ID(a_args, a_env, Flow_pre_p_unit.TreeID)

        Caliber_unit.TreeID = 540950560
        Caliber_unit.ArgsID = Parameter_ID(a_args, a_env, Caliber_unit.TreeID)

        Pipe_unit.TreeID = 540983328
        Pipe_unit.ArgsID = Parameter_ID(a_args, a_env, Pipe_unit.TreeID)

        Dens_upstream_unit.TreeID = 542851104
        Dens_upstream_unit.ArgsID = Parameter_ID(a_args, a_env, Dens_upstream_unit.TreeID)

        Dim Value_mm As Double
        Try


            ' Any selector value other than 1 or 2 leaves Value_mm at 0, so all four volumes come
            ' out as 0.
            Select Case a_args(Number_data_sets_unit.ArgsID).IntValue

                Case CValidation.VALUE_MM
                    Value_mm = a_args(Caliber_unit.ArgsID).DoubleValue

                Case TABLE_MM_INCH
                    ' Example: a stored value of 250 gives a diameter of 250 × 0.0001 = 0.025.
                    Value_mm = a_args(Pipe_unit.ArgsID).DoubleValue * 0.0001

            End Select

            ' Flow times π times (d/2)²; for example, flow 2 and d 0.1 give 2 × π × 0.0025 ≈
            ' 0.0157.
            a_args(Volume_00001_unit.ArgsID).DoubleValue = a_args(Flow_pre_ds_unit.ArgsID).DoubleValue * Math.PI * Math.Pow(Value_mm / 2, 2)

            a_args(Volume_00002_unit.ArgsID).DoubleValue = a_args(Flow_pre_p_unit.ArgsID).DoubleValue * Math.PI * Math.Pow(Value_mm / 2, 2)

            ' Volumes 3 and 4 repeat the products of volumes 1 and 2 with the same flow arguments,
            ' further multiplied by the density argument.
            a_args(Volume_00003_unit.ArgsID).DoubleValue = a_args(Flow_pre_ds_unit.ArgsID).DoubleValue * Math.PI * a_args(Dens_upstream_unit.ArgsID).DoubleValue * Math.Pow(Value_mm / 2, 2)

            a_args(Volume_00004_unit.ArgsID).DoubleValue = a_args(Flow_pre_p_unit.ArgsID).DoubleValue * Math.PI * a_args(Dens_upstream_unit.ArgsID).DoubleValue * Math.Pow(Value_mm / 2, 2)

            ' Reached only when every lookup and assignment succeeded; writes made before an
            ' exception stay in a_args.
            Return True

        Catch ex As Exception
            Dim strMessage As String
            strMessage = "An Exception occured in Function PrFunc_ha45d902.GlobalValidate" & vbCrLf & _
                         "Source:  " & ex.Source & vbCrLf & _
                         "Message: " & ex.Message
            a_env.ShowMessage(strMessage, "An Exception occured in Function PrFunc_ha45d902.GlobalValidate", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns the index in a_args whose ID matches ParamID, or 0 when nothing matches or an
    ''' exception is caught.
    ''' </summary>
    Private Shared Function Parameter_ID(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                         ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment, ByVal ParamID As Integer) As Integer

        Dim i As Integer
        Dim result As String()

        Try
            ' The first match ends the scan, so duplicate IDs resolve to the lowest index.
            For i = LBound(a_args) To UBound(a_args)

                ' a_args(i).ID is the the Function_Group_Index<StringConst.SEMICOLON>Prameter_ID<StringConst.SEMICOLON>Array_Index
                If a_args(i).ID.IndexOf(";") > 0 Then
                    result = a_args(i).ID.Split(";"c)
                    If CType(result(2), Integer) = ParamID Then
                        Parameter_ID = i
                        Exit For
                    End If
                ElseIf a_args(i).ID <> "" Then
                    ' An ID that starts with a semicolon or is not numeric fails this conversion,
                    ' and the catch block runs.
                    If CInt(a_args(i).ID) = ParamID Then
                        Parameter_ID = i
                        Exit For
                    End If
                End If

            Next
        Catch ex As Exception
            ' The error is shown but not rethrown, so the caller carries on with index 0, because
            ' a match would already have ended the loop.
            Dim strMessage As String
            strMessage = "An Exception occured in Function PrFunc_ha45d901.GlobalValidate" & vbCrLf & _
                         "Source:  " & ex.Source & vbCrLf & _
                         "Message: " & ex.Message
            a_env.ShowMessage(strMessage, "An Exception occured in Function PrFunc_ha45d901.GlobalValidate", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try


    End Function

End Class
End Namespace
