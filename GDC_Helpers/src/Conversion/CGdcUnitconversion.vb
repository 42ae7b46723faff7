' Converts a temperature to or from Kelvin for the unit code in the third argument and formats the
' result with the format string in the fourth. A nonzero first argument converts a Kelvin value
' into the unit; zero converts a value in the unit into Kelvin. Codes 32, 33 and 35 are handled
' per their comments, and any other code passes the number through unchanged.
Option Explicit On
Option Strict On

Imports IXRIRIO
Imports JALDETO
Imports JALDETO.GUI

Imports IKS.DTM.PrivateFunctions
Imports IXRIRIO.CommonTools2

Namespace Conversion
Public Class CGdcUnitconversion
    Public Shared Function TemperatureConversion(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
        Try
            ' The first argument chooses the direction, where nonzero means from Kelvin.
            If a_args(0).IntValue <> 0 Then

                Select Case a_args(2).IntValue
                    Case 32 'degree Celsius
                        ' For example, 300 K gives 300 - 273.15 = 26.85.
                        Return CAnsiCFormatter.formatString(a_args(3).Value, a_args(1).DoubleValue - 273.15)
                    Case 33 'degree Fahrenheit
                        ' For example, 300 K gives 300 * 1.8 - 459.67 = 80.33.
                        Return CAnsiCFormatter.formatString(a_args(3).Value, a_args(1).DoubleValue * 1.8 - 459.67)
                    Case 35 'Kelvin
                        Return CAnsiCFormatter.formatString(a_args(3).Value, a_args(1).DoubleValue)
                    ' For unknown unit codes, the value is formatted without conversion.
                    Case Else
                        Return CAnsiCFormatter.formatString(a_args(3).Value, a_args(1).DoubleValue)
                End Select
            Else
                'temperature to Kelvin
                Select Case a_args(2).IntValue
                    Case 32 'degree Celsius
                        ' For example, 25 °C gives 298.15 K.
                        Return CAnsiCFormatter.formatString(a_args(3).Value, a_args(1).DoubleValue + 273.15)
                    Case 33 'degree Fahrenheit
                        ' For example, 77 °F gives (77 + 459.67) / 1.8 = 298.15 K.
                        Return CAnsiCFormatter.formatString(a_args(3).Value, (a_args(1).DoubleValue + 459.67) / 1.8)
                    Case 35 'Kelvin
                        Return CAnsiCFormatter.formatString(a_args(3).Value, a_args(1).DoubleValue)
                    Case Else
                        Return CAnsiCFormatter.formatString(a_args(3).Value, a_args(1).DoubleValue)
                End Select
            End If
        Catch ex As Exception
            Dim sMsg As String
            sMsg = "An Exception occured in Function GDC_Helpers.TemperatureConversion" + ControlChars.CrLf _
                    & "Source:  " + ex.Source + ControlChars.CrLf _
                    & "Message: " + ex.Message

            a_env.ShowMessage(sMsg, "An Exception occured in Function GDC_Helpers.TemperatureConversion", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)

            ' After the error message, the unconverted value is returned with the same format.
            Return CAnsiCFormatter.formatString(a_args(3).Value, a_args(1).DoubleValue)
        End Try
    End Function

End Class
End Namespace
