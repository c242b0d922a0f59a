' Keeps a plot's four axis-limit text boxes, its previous limits and a results flag.
Imports PDA
Imports System.Windows.Controls
Namespace LANNONOR
Public Class graphPlot
    Public xmin As New System.Windows.Controls.TextBox 'used for axis scaling
    Public xmax As New System.Windows.Controls.TextBox
    Public ymin As New System.Windows.Controls.TextBox
    Public ymax As New System.Windows.Controls.TextBox
    Public oldXMin As Double
    Public oldXMax As Double
    Public oldYMin As Double
    Public oldYMax As Double
    Public resultsvalid As Boolean

    ''' <summary>
    ''' The caller's text boxes replace the empty ones created by the field initializers.
    ''' </summary>
    Public Sub New(ByRef tb1 As TextBox, ByRef tb2 As TextBox, ByRef tb3 As TextBox, ByRef tb4 As TextBox)

        Me.xmin = tb1
        Me.xmax = tb2
        Me.ymin = tb3
        Me.ymax = tb4
    End Sub

End Class
End Namespace
