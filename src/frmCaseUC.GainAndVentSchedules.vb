' Turns the gains and ventilation inputs of a case into 24-hour schedules stored on Cases(Caseid).
' The text-change handlers check the input and store it, with -999 marking an unset value. They
' then mark the matching warning indicator done or not done and rebuild the hourly arrays through
' CalcGains or CalcVent. After that they call RunAdmitEngine(-999) and repaint the results panel.
' Sliders copy their values into companion text boxes, so moving a vent slider runs the same path
' as typing an hour, and a shared scrollbar handler steps the text box that has the same Tag.
' CalcGains and CalcVent both treat an off hour below the on hour as a window that wraps past
' midnight.
Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "Gains Tab"
    ''' <summary>
    ''' Runs on every keystroke in the occupant power box and relies on late binding (sender.Text,
    ''' sender.Tag), so it needs Option Strict Off.
    ''' </summary>
    Private Sub txtDefaultGainsChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtOccupantPower.TextChanged
        ' The Tag picks the input; Tag 2 first clears the stored metabolism and the displayed
        ' occupant power, so an empty or rejected entry leaves them unset rather than stale.
        Dim intGainsType As Integer = CInt(sender.Tag)
        If intGainsType = 2 Then
            Cases(Caseid).sngMetabolism = -999
            txtDisplayOccupantsPower.Text = "N/A"
            warn_OccupantPower.isDone(False)
        End If
        ' An empty box skips storing and recalculating, but the results panel is still repainted
        ' below.
        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                ' Accepted range is 0 to 9999 inclusive; out-of-range numbers raise a message and
                ' leave the model and the warning as they were.
                If CSng(sender.Text) > 9999 Or CSng(sender.Text) < 0 Then
                    MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
                Else
                    Cases(Caseid).sngMetabolism = CSng(sender.Text)
                    If CInt(sender.Tag) = 2 Then
                        warn_OccupantPower.isDone(True)
                    End If
                    ' Order matters: the gain is converted before CalcGains reads the display
                    ' values, and RunAdmitEngine runs only after the hourly gains are rebuilt.
                    convertGain(-999)
                    Call CalcGains()
                    Call RunAdmitEngine(-999)
                End If
            Else
                MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
            End If
        End If
        Call pnlPDAResults_Paint()
    End Sub
    ''' <summary>
    ''' Rebuilds the 24-entry hourly gain array from each category's on hour, off hour and display
    ''' gain; each hour ends up holding the sum of every category active in it.
    ''' </summary>
    Private Sub CalcGains()

        Dim intHrID As Int32
        Dim intGainsType As Int32

        ' Set the gains to zero 
        For intHrID = 0 To 23
            ' Clearing first means that when the checks below fail, the schedule is left all zero
            ' rather than holding old totals.
            Cases(Caseid).sngCAGain(intHrID) = 0
        Next

        ' The three display boxes show "N/A" while a gain is unset, which fails IsNumeric and
        ' stops the calculation.
        If IsNumeric(txtDisplayComputersPower.Text) = True And IsNumeric(txtDisplayLightsPower.Text) = True And IsNumeric(txtDisplayOccupantsPower.Text) = True Then

            ' Any -999 sentinel in the on hours, off hours or powers of any category skips the
            ' whole schedule, not just that category.
            If Cases(Caseid).intGainsOn.All(Function(x) x > -999) = True And Cases(Caseid).intGainsOff.All(Function(x) x > -999) = True And _
                     Cases(Caseid).sngGainPower.All(Function(x) x > -999) Then

                ' The checks use sngGainPower, but the amount added each hour is sngDisplayGain.
                For intGainsType = 0 To intGainCategories - 1
                    ' Loop through hours (accounting for fact that gains can turn on and off at different hours)
                    If Cases(Caseid).intGainsOff(intGainsType) - Cases(Caseid).intGainsOn(intGainsType) > 0 Then
                        ' Normal window, off after on: hours on to off-1 get the gain, e.g. on 8,
                        ' off 18 covers hours 8 to 17, which is 10 hours; equal on and off hours
                        ' add nothing.
                        For intHrId = Cases(Caseid).intGainsOn(intGainsType) To Cases(Caseid).intGainsOff(intGainsType) - 1
                            ' When the gains turn off before end of day, increase the gain for that hour
                            Cases(Caseid).sngCAGain(intHrId) = Cases(Caseid).sngCAGain(intHrId) + sngDisplayGain(intGainsType)
                        Next
                    ElseIf Cases(Caseid).intGainsOff(intGainsType) - Cases(Caseid).intGainsOn(intGainsType) < 0 Then
                        ' Wrapping window, off before on: e.g. on 22, off 6 covers hours 0 to 5
                        ' here and 22 to 23 in the next loop, which is 8 hours in all.
                        For intHrId = 0 To Cases(Caseid).intGainsOff(intGainsType) - 1
                            ' When the gains turn off before end of day, increase the gain for that hour
                            Cases(Caseid).sngCAGain(intHrId) = Cases(Caseid).sngCAGain(intHrId) + sngDisplayGain(intGainsType)
                        Next
                        ' An on hour of 24 makes this loop run zero times, so only the
                        ' early-morning hours are counted.
                        For intHrId = Cases(Caseid).intGainsOn(intGainsType) To 23
                            ' When the gains turn on after start of day, increase the gain for the hour after the gains turn on.
                            Cases(Caseid).sngCAGain(intHrId) = Cases(Caseid).sngCAGain(intHrId) + sngDisplayGain(intGainsType)
                        Next
                    End If
                Next

            End If
        End If

    End Sub
#End Region

#Region "Sliders (Exp) and Textboxes"

    Private Sub trackComputersOnExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackComputersOnExp.ValueChanged
        ' Rounding keeps the text a whole hour; writing the text fires that box's TextChanged
        ' handler, which stores the value and recalculates.
        txtComputersOnExp.Text = Math.Round(trackComputersOnExp.Value)
    End Sub

    Private Sub trackComputersOffExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackComputersOffExp.ValueChanged
        txtComputersOffExp.Text = Math.Round(trackComputersOffExp.Value)
    End Sub

    Private Sub trackLightsOnExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackLightsOnExp.ValueChanged
        txtLightsOnExp.Text = Math.Round(trackLightsOnExp.Value)
    End Sub

    Private Sub trackLightsOffExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackLightsOffExp.ValueChanged
        txtLightsOffExp.Text = Math.Round(trackLightsOffExp.Value)
    End Sub

    Private Sub trackOccupantsOnExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackOccupantsOnExp.ValueChanged
        txtOccupantsOnExp.Text = Math.Round(trackOccupantsOnExp.Value)
    End Sub

    Private Sub trackOccupantsOffExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackOccupantsOffExp.ValueChanged
        txtOccupantsOffExp.Text = Math.Round(trackOccupantsOffExp.Value)
    End Sub

    Private Sub trackVentOnExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackVentOnExp.ValueChanged
        txtVentOnExp.Text = Math.Round(trackVentOnExp.Value)
    End Sub

    Private Sub trackVentOffExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackVentOffExp.ValueChanged
        txtVentOffExp.Text = Math.Round(trackVentOffExp.Value)
    End Sub

    Private Sub trackTimeMaxExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackTimeMaxExp.ValueChanged
        txtTimeMaxDryBulbExp.Text = Math.Round(trackTimeMaxExp.Value)
    End Sub

    Private Sub trackTimeMinExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackTimeMinExp.ValueChanged
        txtTimeMinDryBulbExp.Text = Math.Round(trackTimeMinExp.Value)
    End Sub

    Private Sub trackLatitudeExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackLatitudeExp.ValueChanged
        ' Latitude and the percentage slider are copied without rounding, so fractional slider
        ' values reach the text box.
        txtLatitudeExp.Text = trackLatitudeExp.Value
    End Sub

    Private Sub trackPcgRad_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackPcgRad.ValueChanged
        txtPcgRad.Text = trackPcgRad.Value
    End Sub

    ''' <summary>
    ''' Uses each scrollbar as a spinner for the text box beside it: only the direction of the
    ''' change matters, and the scrollbar's own value is never copied.
    ''' </summary>
    Private Sub scrollExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles _
            scrollAltitudeExp.ValueChanged, scrollGroundTempExp.ValueChanged, scrollMaxDryBulbExp.ValueChanged, scrollMinDryBulbExp.ValueChanged, _
            scrollClimateChange.ValueChanged, scrollPDALengthExp.ValueChanged, scrollPDADepthExp.ValueChanged, scrollPDAHeightExp.ValueChanged, _
            scrollOccupantsExp.ValueChanged, scrollComputersExp.ValueChanged, scrollLightsExp.ValueChanged, scrollInfiltrationExp.ValueChanged, _
            scrollVentExp.ValueChanged, scrollConstVent.ValueChanged, scrollWindowLengthExp.ValueChanged, scrollWindowHeightExp.ValueChanged, _
            scrollWindowMultiplier.ValueChanged, scrollLeftFinDepthExp.ValueChanged, scrollLeftFinDistExp.ValueChanged, scrollRightFinDepthExp.ValueChanged, _
            scrollRightFinDistExp.ValueChanged, scrollOverhangDepthExp.ValueChanged, scrollOverhangDistExp.ValueChanged, scrollSillDepthExp.ValueChanged, _
            scrollSillDistExp.ValueChanged, scrollBlindLevelExp.ValueChanged, scrollBlindWidthExp.ValueChanged, scrollBlindSpacingExp.ValueChanged, _
            scrollPlantSetPoint.ValueChanged, scrollOccupantPower.ValueChanged, scrollGroundReflectanceExp.ValueChanged, scrollIntSurfResVert.ValueChanged, _
            scrollIntSurfResHoriz.ValueChanged, scrollExtSurfResVert.ValueChanged, scrollExtSurfResHoriz.ValueChanged, scrollFreshAirExp.ValueChanged
        ' Sender must sit in a Panel, because the matching text box is found among the sender's
        ' siblings by equal Tag; every matching text box is stepped.
        Dim objcontrols As System.Windows.Controls.UIElementCollection = sender.Parent.Children
        Dim i As Object
        For Each i In objcontrols
            If TypeOf i Is System.Windows.Controls.TextBox Then
                If i.Tag = sender.Tag Then
                    If i.Text = "" Then
                        ' A fall in the scroll value steps the text up and a rise steps it down;
                        ' an empty box starts at +SmallChange or -SmallChange, provided that stays
                        ' within the scrollbar's Maximum or Minimum.
                        If e.OldValue > e.NewValue Then
                            If sender.smallchange <= sender.Maximum Then
                                i.Text = sender.smallchange
                            End If
                        Else
                            If -sender.smallchange >= sender.Minimum Then
                                i.Text = -sender.smallchange
                            End If
                        End If
                    Else
                        If IsNumeric(i.Text) Then
                            If e.OldValue > e.NewValue Then
                                ' The numeric string is converted for the arithmetic, e.g. text
                                ' "20" with SmallChange 5 and Maximum 100 becomes "25"; a step
                                ' past the bound is ignored, and non-numeric text is left
                                ' untouched.
                                If i.Text + sender.smallchange <= sender.Maximum Then
                                    i.Text = i.Text + sender.smallchange
                                End If
                            Else
                                If i.Text - sender.smallchange >= sender.Minimum Then
                                    i.Text = i.Text - sender.smallchange
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hours 0 to 24 are accepted; the warning is cleared first and set again only when a valid
    ''' hour is stored.
    ''' </summary>
    Private Sub txtVentOnChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtVentOnExp.TextChanged
        warn_VentOnExp.isDone(False)
        Dim res As Int32
        If sender.Text <> "" Then
            If Int32.TryParse(sender.Text, res) Then
                If CInt(sender.Text) > 24 Or CInt(sender.Text) < 0 Then
                    MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
                Else
                    ' Setting the slider raises its ValueChanged handler, which writes the rounded
                    ' value back into this box; if that text differs from what was typed (e.g.
                    ' "07" becomes "7"), this handler runs again.
                    trackVentOnExp.Value = CDbl(sender.Text)
                    Cases(Caseid).intVentOn = CInt(sender.Text)
                    warn_VentOnExp.isDone(True)
                    Call CalcVent()
                    Call RunAdmitEngine(-999)
                End If
            Else
                MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
            End If
        Else
            ' Clearing the box stores the -999 sentinel, which makes CalcVent skip the controlled
            ' vent window on its next run.
            Cases(Caseid).intVentOn = -999
        End If
        Call pnlPDAResults_Paint()
    End Sub

    Private Sub txtVentOffChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtVentOffExp.TextChanged
        warn_VentOffExp.isDone(False)
        Dim res As Int32
        If sender.Text <> "" Then
            If Int32.TryParse(sender.Text, res) Then
                If CInt(sender.Text) > 24 Or CInt(sender.Text) < 0 Then
                    MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
                Else
                    trackVentOffExp.Value = CDbl(sender.Text)
                    Cases(Caseid).intVentOff = CInt(sender.Text)
                    warn_VentOffExp.isDone(True)
                    Call CalcVent()
                    Call RunAdmitEngine(-999)
                End If
            Else
                MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).intVentOff = -999
        End If
        Call pnlPDAResults_Paint()
    End Sub

    ''' <summary>
    ''' Tag picks the field: 1 is infiltration, 2 is fresh air and 3 is the maximum vent rate;
    ''' values from 0 to 99999 are accepted.
    ''' </summary>
    Private Sub txtVentChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtInfiltrationExp.TextChanged, txtVentExp.TextChanged, txtFreshAirExp.TextChanged
        Select Case CInt(sender.Tag)
            Case 1
                warn_InfiltrationRateExp.isDone(False)
            Case 2
                warn_FreshAirExp.isDone(False)
            Case 3
                warn_VentRateExp.isDone(False)
        End Select

        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                If CSng(sender.Text) > 99999 Or CSng(sender.Text) < 0 Then
                    MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
                Else
                    Select Case CInt(sender.Tag)
                        Case 1
                            warn_InfiltrationRateExp.isDone(True)
                            Cases(Caseid).sngInfiltration = CSng(sender.Text)
                            ' Only infiltration needs the air-tightness conversion before CalcVent
                            ' reads it.
                            convertAirTightness(0)
                        Case 2
                            warn_FreshAirExp.isDone(True)
                            Cases(Caseid).sngFreshAir = CSng(sender.Text)
                        Case 3
                            warn_VentRateExp.isDone(True)
                            Cases(Caseid).sngMaxVentRate = CSng(sender.Text)
                    End Select
                    Call CalcVent()
                    Call RunAdmitEngine(-999)
                End If
            Else
                MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
            End If
        Else
            ' An empty box stores -999 for its field, which turns off that field's part of
            ' CalcVent.
            Select Case CInt(sender.Tag)
                Case 1
                    Cases(Caseid).sngInfiltration = -999
                Case 2
                    Cases(Caseid).sngFreshAir = -999
                Case 3
                    Cases(Caseid).sngMaxVentRate = -999
            End Select
        End If
        Call pnlPDAResults_Paint()
        ' Runs after the repaint on every path, including an empty or rejected entry.
        Call convertVent()
    End Sub

    ''' <summary>
    ''' Builds the 24-entry hourly vent rate in three passes: a base rate from infiltration, then a
    ''' controlled vent added over its window, then a fresh-air minimum during gains category 2's
    ''' hours.
    ''' </summary>
    Private Sub CalcVent()

        ' Set the vent rate for the all hours to zero in ventrate notation
        Dim intHour As Int32
        Dim sngAirTightness As Single
        Dim sngFreshAirTightness As Single
        For intHour = 0 To 23
            Cases(Caseid).sngVentRate(intHour) = 0
        Next

        'if there is an infiltration rate, then assign fixed ventrate
        If Cases(Caseid).sngInfiltration > -999 Then
            For intHour = 0 To 23
                ' Each hour takes whatever sngAirTightness holds after convertAirTightness is
                ' called with it, so every hour gets the same base rate.
                Call convertAirTightness(sngAirTightness)
                Cases(Caseid).sngVentRate(intHour) = sngAirTightness
            Next
        End If

        ' Modify the values based on the presence of a controlled vent
        If Cases(Caseid).intVentOn > -999 And Cases(Caseid).intVentOff > -999 And Cases(Caseid).sngMaxVentRate > -999 Then

            Dim intHrId As Int32
            ' Same window rule as CalcGains: off after on covers hours on to off-1, off before on
            ' wraps past midnight, and equal hours add no vent.
            If Cases(Caseid).intVentOff - Cases(Caseid).intVentOn > 0 Then
                For intHrId = Cases(Caseid).intVentOn To Cases(Caseid).intVentOff - 1
                    Cases(Caseid).sngVentRate(intHrId) = Cases(Caseid).sngVentRate(intHrId) + Cases(Caseid).sngMaxVentRate
                Next
            ElseIf Cases(Caseid).intVentOff - Cases(Caseid).intVentOn < 0 Then
                For intHrId = 0 To Cases(Caseid).intVentOff - 1
                    Cases(Caseid).sngVentRate(intHrId) = Cases(Caseid).sngVentRate(intHrId) + Cases(Caseid).sngMaxVentRate
                Next
                For intHrId = Cases(Caseid).intVentOn To 23
                    Cases(Caseid).sngVentRate(intHrId) = Cases(Caseid).sngVentRate(intHrId) + Cases(Caseid).sngMaxVentRate
                Next
            End If
        End If

        ' Modify the values based on the fresh air required by occupants 
        If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDAHeight > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngFreshAir > -999 Then
            ' Fresh-air minimum = fresh air / PDA height × 3.6 / category 2 gain power, e.g. 10 /
            ' 2.5 × 3.6 / 4 = 3.6; a power of zero or less leaves it at 0, and only the height of
            ' the three dimensions checked is used.
            If Cases(Caseid).sngGainPower(2) > 0 Then sngFreshAirTightness = Cases(Caseid).sngFreshAir / Cases(Caseid).PDAHeight * 3.6 / Cases(Caseid).sngGainPower(2)
        End If
        ' Unlike the vent, this pass raises each hour in gains category 2's window to at least the
        ' fresh-air value rather than adding to it, so hours already above it keep their rate.
        If Cases(Caseid).intGainsOn(2) > -999 And Cases(Caseid).intGainsOff(2) > -999 And Cases(Caseid).sngGainPower(2) > -999 And Cases(Caseid).sngFreshAir > -999 Then
            Dim intHrId As Int32
            If Cases(Caseid).intGainsOff(2) - Cases(Caseid).intGainsOn(2) > 0 Then
                For intHrId = Cases(Caseid).intGainsOn(2) To Cases(Caseid).intGainsOff(2) - 1
                    ' When the fresh-air value was never computed it stays 0, and since rates are
                    ' never negative this leaves the schedule unchanged.
                    If Cases(Caseid).sngVentRate(intHrId) < sngFreshAirTightness Then
                        Cases(Caseid).sngVentRate(intHrId) = sngFreshAirTightness
                    End If
                Next
            ElseIf Cases(Caseid).intGainsOff(2) - Cases(Caseid).intGainsOn(2) < 0 Then
                For intHrId = 0 To Cases(Caseid).intGainsOff(2) - 1
                    If Cases(Caseid).sngVentRate(intHrId) < sngFreshAirTightness Then
                        Cases(Caseid).sngVentRate(intHrId) = sngFreshAirTightness
                    End If
                Next
                For intHrId = Cases(Caseid).intGainsOn(2) To 23
                    If Cases(Caseid).sngVentRate(intHrId) < sngFreshAirTightness Then
                        Cases(Caseid).sngVentRate(intHrId) = sngFreshAirTightness
                    End If
                Next
            End If
        End If
    End Sub
#End Region

End Class
