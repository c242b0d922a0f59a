''' <summary>
''' Plots the hourly results (myTAIRSSWout) of up to four cases on one chart.
''' </summary>
Partial Public Class compareResultsUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Indexes into Cases of the compared cases, -1 for an unused slot. The case manager fills
    ''' them after adding the control, so the chart is drawn on Loaded.
    ''' </summary>
    Public myCasesToCompare(3) As Integer

    Private caseColors() As Color = New Color() {Colors.Blue, Colors.Red, Colors.Green, Colors.DarkOrange}

    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim i, k, g As Integer
        Dim drawn As New List(Of Integer)
        Dim minV As Double = Double.MaxValue
        Dim maxV As Double = Double.MinValue
        Dim y As Double
        Dim sYAxisLabel As String = "Temperature (°C)"

        cnvCompare.Children.Clear()

        ' Legend: one row per case at the top. A case not yet calculated (-999) is named as
        ' having insufficient data and is not plotted.
        For i = 0 To 3
            k = myCasesToCompare(i)
            If k < 0 Then Continue For
            If Cases(k).myTAIRSSWout.Contains(-999) Then
                Call addsometext(cnvCompare, Cases(k).CaseName & ": insufficient data", 0, i * 16, Colors.Black, 0)
            Else
                Call drawline(cnvCompare, 0, i * 16 + 8, 25, i * 16 + 8, caseColors(i), 2)
                Call addsometext(cnvCompare, Cases(k).CaseName, 30, i * 16, caseColors(i), 0)
                drawn.Add(i)
                minV = Math.Min(minV, Cases(k).myTAIRSSWout.Min())
                maxV = Math.Max(maxV, Cases(k).myTAIRSSWout.Max())
            End If
        Next
        If drawn.Count = 0 Then Return

        ' The axis title follows the calculation mode of the first plotted case.
        If Cases(myCasesToCompare(drawn(0))).sngCalcMode = 1 Then sYAxisLabel = "Cooling/Heating Load (W)"

        ' Plot area in whole pixels, as plotDataNoOverflow clips to integer bounds.
        Dim ox As Integer = 60
        Dim top As Integer = 80
        Dim oy As Integer = CInt(Math.Floor(cnvCompare.ActualHeight)) - 40
        Dim pw As Integer = CInt(Math.Floor(cnvCompare.ActualWidth)) - ox - 20
        Dim ph As Integer = oy - top

        ' Five grid steps between the lowest and highest values; flat data gets a range of 2.
        If maxV = minV Then
            minV -= 1
            maxV += 1
        End If
        For g = 0 To 5
            y = oy - g * ph / 5
            Call drawline(cnvCompare, ox, y, ox + pw, y, Colors.LightGray, 1)
            Call addsometext(cnvCompare, FormatSF(minV + g * (maxV - minV) / 5, 3), cnvCompare.ActualWidth - ox + 5, y - 8, Colors.Black, 2)
        Next
        For g = 1 To 24
            Call drawline(cnvCompare, ox + g * pw / 24, oy, ox + g * pw / 24, top, Colors.LightGray, 1)
            Call addsometext(cnvCompare, CStr(g), ox + g * pw / 24 - 6, oy, Colors.Black, 0)
        Next
        Call drawline(cnvCompare, ox, oy, ox + pw, oy, Colors.Black, 2)
        Call drawline(cnvCompare, ox, oy, ox, top, Colors.Black, 2)
        Call addsometext(cnvCompare, "Hour of Day", ox + pw / 2 - 30, oy + 20, Colors.Black, 0)
        Call addTextRotated(cnvCompare, sYAxisLabel, ox - 50, oy - ph / 2 + 60, Colors.Black, -90)

        ' Stored index h is hour h + 1; point 0 on the Y axis repeats hour 24, as the day cycles.
        Dim pts(24) As System.Drawing.PointF
        For Each i In drawn
            k = myCasesToCompare(i)
            For g = 0 To 24
                pts(g).X = ox + g * pw / 24
                pts(g).Y = oy - (Cases(k).myTAIRSSWout((g + 23) Mod 24) - minV) * ph / (maxV - minV)
            Next
            Call plotDataNoOverflow(cnvCompare, pts, caseColors(i), top, ox, oy, ox + pw, 0)
        Next
    End Sub

End Class
