' Stand-in for the maker's tool library (IXRIRIO), which can't be had: data set access on
' System.Data and C printf-style number formatting. See README.md.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace IXRIRIO.TurboDataSet

    Public Class CTurboDataSet
        Private ReadOnly m_DataSet As New DataSet

        Public Sub readXml(ByVal a_path As String)
            m_DataSet.ReadXml(a_path)
        End Sub

        Public Function getTable(ByVal a_name As String) As CTurboDataTable
            Return New CTurboDataTable(m_DataSet.Tables(a_name))
        End Function
    End Class

    Public Class CTurboDataTable
        Private ReadOnly m_Table As DataTable

        Friend Sub New(ByVal a_table As DataTable)
            m_Table = a_table
        End Sub

        Public Function getRowCount() As Integer
            Return m_Table.Rows.Count
        End Function

        Public Function indexOfColumn(ByVal a_name As String) As Integer
            Return m_Table.Columns.IndexOf(a_name)
        End Function

        Public Function getItem(ByVal a_column As Integer, ByVal a_row As Integer) As String
            Return Convert.ToString(m_Table.Rows(a_row)(a_column), CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace

Namespace IXRIRIO.CommonTools2

    ''' <summary>Formats a number with a C printf format such as "%.2f", "%6.1f", "%d" or "%e".</summary>
    Public Class CAnsiCFormatter
        ''' <summary>
        ''' Only the flags "-" and "0" are read here, so a spec with "+", " " or "#", or with a
        ''' conversion such as x, u, o or s, stays in the text as written, unlike C printf, which
        ''' formats it.
        ''' </summary>
        Private Shared ReadOnly FormatSpec As New Regex("%(-?)(0?)(\d*)(?:\.(\d+))?([dieEfFgG])")

        Public Shared Function formatString(ByVal a_format As String, ByVal a_value As Double) As String
            Return FormatSpec.Replace(a_format, Function(m) FormatOne(m, a_value)).Replace("%%", "%")
        End Function

        Private Shared Function FormatOne(ByVal a_spec As Match, ByVal a_value As Double) As String
            Dim precision As Integer = If(a_spec.Groups(4).Success, CInt(a_spec.Groups(4).Value), 6)
            Dim conversion As String = a_spec.Groups(5).Value
            Dim text As String
            Select Case conversion
                ' The precision is not applied to these conversions, so "%.3d" of 7 gives "7",
                ' where C printf pads the digits to "007".
                Case "d", "i"
                    text = Math.Truncate(a_value).ToString("F0", CultureInfo.InvariantCulture)
                Case "e", "E"
                    ' C writes at least two exponent digits, .NET three
                    text = Regex.Replace(a_value.ToString(conversion & precision, CultureInfo.InvariantCulture), "([eE][+-])0(\d\d)$", "$1$2")
                Case "g", "G"
                    text = a_value.ToString(conversion & Math.Max(precision, 1), CultureInfo.InvariantCulture)
                Case Else
                    text = a_value.ToString("F" & precision, CultureInfo.InvariantCulture)
            End Select
            Dim width As Integer = If(a_spec.Groups(3).Value = "", 0, CInt(a_spec.Groups(3).Value))
            If a_spec.Groups(1).Value = "-" Then Return text.PadRight(width)
            If a_spec.Groups(2).Value = "0" AndAlso text.StartsWith("-") Then Return "-" & text.Substring(1).PadLeft(width - 1, "0"c)
            Return text.PadLeft(width, If(a_spec.Groups(2).Value = "0", "0"c, " "c))
        End Function
    End Class

    ''' <summary>Lets String.Format take a C printf format, as in "{0:%.2f}".</summary>
    Public Class CAnsiCFormatProvider
        Implements IFormatProvider, ICustomFormatter

        Public Function GetFormat(ByVal a_formatType As Type) As Object Implements IFormatProvider.GetFormat
            Return If(a_formatType Is GetType(ICustomFormatter), Me, Nothing)
        End Function

        Public Function Format(ByVal a_format As String, ByVal a_arg As Object, ByVal a_formatProvider As IFormatProvider) As String Implements ICustomFormatter.Format
            Return CAnsiCFormatter.formatString(a_format, Convert.ToDouble(a_arg, CultureInfo.InvariantCulture))
        End Function
    End Class

End Namespace
