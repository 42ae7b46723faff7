' Converts dates between "yyyy-MM-dd" text and an eight-hex-digit device encoding. The encoding
' holds the year as four hex digits with its two bytes swapped, then month and day as two hex
' digits each. DateToHex builds the encoding, ConvertDateValues picks the direction from its first
' argument, and CheckGDCDateRange decodes the same layout to flag a parameter as invalid. On bad
' input, both conversion directions fall back to today's date rather than failing.
Option Explicit On 
Option Strict On
Option Infer Off


Imports IXRIRIO
Imports JALDETO
Imports JALDETO.GUI

Imports System.Globalization
Imports IKS.DTM.PrivateFunctions

Namespace Conversion
Public Class CGdcDateConversion

    Private Shared Function DateToHex(ByVal d As Date) As String
        Try
            ' The year is written in hex, for example 2024 becomes "7E8", and is then left-padded
            ' to at least four characters ("07E8").
            Dim sYear As String = d.Year.ToString("X")
            While sYear.Length <= 3
                sYear = sYear.Insert(0, "0")
            End While
            If sYear.Length <= 3 Then
                sYear = sYear.Insert(0, "0")
            End If
            ' The two byte halves are swapped, so "07E8" becomes "E807", with the low byte first.
            sYear = sYear.Substring(2, 2) + sYear.Substring(0, 2)
            ' Day and month are hex with a leading zero, for example 15 becomes "0F".
            Dim sDay As String = d.Day.ToString("X")
            If sDay.Length <= 1 Then
                sDay = sDay.Insert(0, "0")
            End If
            Dim sMonth As String = d.Month.ToString("X")
            If sMonth.Length <= 1 Then
                sMonth = sMonth.Insert(0, "0")
            End If
            ' The order is year, month, day. For example, 2024-03-15 becomes "E807030F".
            Return sYear + sMonth + sDay
        Catch ex As Exception
            ' A failure yields an empty string.
            Return String.Empty
        End Try
    End Function

    Public Shared Function ConvertDateValues(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As String
        ' A first argument of 0 means text to hex; any other value means hex to text.
        If a_args(0).IntValue = 0 Then
            'TEXT TO HEX
            Try
                ' Each dash-separated part is parsed with CInt, so unpadded input such as
                ' "2024-3-5" is accepted. A missing part throws and is caught below.
                Dim a() As String = a_args(1).Value.Split(New Char() {"-"c})
                Dim sYear As String = CInt(a(0)).ToString()
                While sYear.Length <= 3
                    sYear = sYear.Insert(0, "0")
                End While
                Dim sMonth As String = CInt(a(1)).ToString
                While sMonth.Length < 2
                    sMonth = sMonth.Insert(0, "0")
                End While
                Dim sDay As String = CInt(a(2)).ToString()
                While sDay.Length < 2
                    sDay = sDay.Insert(0, "0")
                End While
                ' After padding, the text is always yyyy-MM-dd and is parsed with the invariant
                ' culture. An impossible date such as February 30 throws here.
                Dim tmp As Date = Date.Parse(sYear + "-" + sMonth + "-" + sDay, DateTimeFormatInfo.InvariantInfo)
                Return DateToHex(tmp)

            Catch ex As Exception
                ' Any failure returns today's date in encoded form.
                Return DateToHex(Now)
            End Try
        Else
            'HEX to Text
            Try
                Dim d As Date

                ' Characters 2-3 form the high byte and characters 0-1 the low byte. For
                ' "E807030F", "&H07E8" gives 2024, month "03" gives 3 and day "0F" gives 15, which
                ' yields "2024-03-15".
                Dim iYear As Integer = CInt("&H" + a_args(1).Value.Substring(2, 2) + a_args(1).Value.Substring(0, 2))
                Dim iMonth As Integer = CInt("&H" + a_args(1).Value.Substring(4, 2))
                Dim iDay As Integer = CInt("&H" + a_args(1).Value.Substring(6, 2))

                ' A month or day of zero, or an out-of-range year, throws and is caught below.
                d = New Date(iYear, iMonth, iDay)

                Return d.ToString("yyyy-MM-dd")
            Catch ex As Exception
                ' Undecodable input returns today's date as text.
                Return Now.ToString("yyyy-MM-dd")
            End Try
        End If

    End Function

    ''' <summary>
    ''' Converts the dateValue of a GDC command (HEX-Format) to a number and checks if the value between the allowed range (1900 - 9999)
    ''' </summary>
    ''' <param name="a_args"></param>
    ''' <param name="a_env"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CheckGDCDateRange(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment) As Boolean
        Try
            ' The translator is given the dictionary name at construction time, followed by
            ' translation to the current language.
            Dim translator As New CJaldetoPrivateGUITranslator(a_env, CLibTypes.PRIVATE_GDC_HELPERS_DICTIONARY_FILE_NAME, True)
            translator.RunTranslation(a_env.Language)

            ' The year is decoded the same way as in ConvertDateValues, as low byte first and high
            ' byte second.
            Dim sYear As String = CInt("&H" + a_args(0).Value.Substring(2, 2) + a_args(0).Value.Substring(0, 2)).ToString()

            While sYear.Length < 4
                sYear = sYear.Insert(0, "0")
            End While
            Dim iYear As Integer = CInt(sYear)
            Dim iMonth As Integer = CInt("&H" + a_args(0).Value.Substring(4, 2))
            Dim iDay As Integer = CInt("&H" + a_args(0).Value.Substring(6, 2))
            ' Invalid month, day or year values throw here and go to the Catch.
            Dim d As Date = New Date(iYear, iMonth, iDay)
            ' Years from 1 to 1899 take this branch. For example, "6B070101" decodes to 1899-01-01
            ' and is rejected, while "6C070101" decodes to 1900 and passes.
            If d.Year < 1900 Or d.Year > 9999 Then
                ' The parameter is marked invalid and given a two-line translated error text.
                a_args(0).ParameterFlags = a_args(0).ParameterFlags Or TParameterFlags.enumParameterInvalid
                a_args(0).ErrorMessage = translator.GetEntry("InvalidYear") & vbCrLf & translator.GetEntry("RangeYear")
                Return False
            Else
                ' Clearing the flag and the text on success removes any error left by an earlier
                ' failed check.
                a_args(0).ParameterFlags = a_args(0).ParameterFlags And Not TParameterFlags.enumParameterInvalid
                a_args(0).ErrorMessage = String.Empty
                Return True
            End If
        Catch ex As Exception
            ' An exception also marks the parameter invalid, but its ErrorMessage is left as it
            ' was.
            a_args(0).ParameterFlags = a_args(0).ParameterFlags Or TParameterFlags.enumParameterInvalid
            Return False
        End Try
    End Function

End Class
End Namespace
