Option Explicit On

Imports IXRIRIO
Imports JALDETO
Imports JALDETO.GUI

Imports System.Globalization
Imports IXRIRIO.CommonTools2

Namespace Functions

Public Class CUtils
    ''' <summary>
    ''' Returns the string of a_str formatted (formatstring = a_Format) without blanks.
    ''' </summary>
    ''' <param name="a_str">Numeric string (point as decimal separator) that should be formatted. </param>
    ''' <param name="a_format">Format string according to ANSI standard.</param>
    ''' <returns>String of a_str formatted.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetFormattedValue(ByVal a_str As String, ByVal a_format As String) As String
        Dim sResult As String

        ' SetDecimalSeparator rewrites a_str in place into current-culture form, which lets CDbl
        ' below parse it.
        If SetDecimalSeparator(a_str) Then
            'Value is a numeric value
            Dim dValue As Double = CDbl(a_str) 'Can not be converted in the case the string do not represents a numeric value
            If a_format <> "" Then
                Dim provider As IXRIRIO.CommonTools2.CAnsiCFormatProvider = New IXRIRIO.CommonTools2.CAnsiCFormatProvider
                sResult = String.Format(provider, "{0:" & a_format & "}", dValue) 'format string according to ansi standard
            Else
                sResult = CStr(dValue)
            End If
        Else
            'Value is a non numeric value
            sResult = a_str
        End If
        ' Blanks are removed from every result, including non-numeric input that is passed
        ' through.
        Return sResult.Replace(" ", "")
    End Function

    ''' <summary>
    ''' a_str is passed ByRef. On success it is replaced by its CDbl/CStr round trip in the current
    ''' culture. On failure it keeps the points already replaced by the culture separator.
    ''' </summary>
    Friend Shared Function SetDecimalSeparator(ByRef a_str As String) As Boolean
        ' Bug 10778: invalid values were interpreted as numeric values
        'check if numeric value
        'check for current culture decimal separator

        Dim bOk As Boolean = True
        Dim sDecimalSeparator As String
        sDecimalSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        'point as decimal separator

        a_str = a_str.Replace(".", sDecimalSeparator)
        ' Float takes no group separator, so a comma reaches the comma branch below.
        If Double.TryParse(a_str, NumberStyles.Float, CultureInfo.CurrentCulture, Nothing) Then
            'current culture and point as decimal separator
        ElseIf IsNumeric(a_str.Replace(",", sDecimalSeparator)) Then
            'comma as decimal separator
            a_str = a_str.Replace(",", sDecimalSeparator)
        ElseIf IsNumeric(a_str.Replace(".", sDecimalSeparator)) Then
            'point as decimal separator
            a_str = a_str.Replace(".", sDecimalSeparator)
        Else
            'value is not numeric
            bOk = False
        End If

        If bOk Then
            Dim dValue As Double = CDbl(a_str) 'Can not be converted in the case the string do not represents a numeric value
            a_str = CStr(dValue)
        End If
        Return bOk
    End Function

End Class
End Namespace
