''' <summary>
''' Checks that FormatSF rounds to significant figures, for example 1234.5 to three gives 1230, 5.0
''' keeps its zeros as 5.00, and zero gives 0.
''' </summary>
Public Class FormatSFTests

    <Theory>
    <InlineData(1234.5, 3, "1230")>
    <InlineData(0.0456, 2, "0.046")>
    <InlineData(5.0, 3, "5.00")>
    <InlineData(0.5, 3, "0.500")>
    <InlineData(-0.25, 2, "-0.25")>
    <InlineData(0.0, 3, "0")>
    Public Sub FormatSF_RoundsToSignificantFigures(value As Double, figures As Integer, expected As String)
        Assert.Equal(expected, FormatSF(value, figures))
    End Sub

End Class
