Imports System.Globalization
Imports System.Threading
Imports GDC_Helpers.Functions

Public Class CUtilsTests

    <Fact>
    Public Sub GetFormattedValue_TakesACommaAsDecimalSeparatorInAPointCulture()
        Dim previous As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' The invariant culture uses a point as decimal separator, so the comma input checks that
        ' it is still read as a decimal. Finally restores the culture.
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Try
            Assert.Equal("1.50", CUtils.GetFormattedValue("1,5", "%.2f"))
        Finally
            Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Sub

End Class
