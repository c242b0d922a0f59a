' Event handlers on a WPF user control that copy blind settings and internal-gain inputs from text
' boxes, sliders, a combo box and radio buttons into the current case record Cases(Caseid), check
' their ranges, and then refresh the derived state. A typical change first validates the text. It
' then writes to Cases(Caseid) at index intSurface, or at the index held in the sender's Tag. Next
' it calls MakeELEDAT with the six Get_glass fields (for blinds) or CalcGains and CalcVent (for
' gains). Finally it runs RunAdmitEngine(-999) and repaints through pic3DView_Paint or
' pnlPDAResults_Paint. Sliders write into their text boxes, and the TextChanged handlers do all
' validation. Stored values of -999 or less mean unset.
#Region "Imports"
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Forms
Imports System.Math
Imports PDA.ModGlobals
Imports System.Windows.Shapes.Path
Imports System

#End Region

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl
#Region "Variables"
    ''' <summary>
    ''' These six glass fields are passed unchanged to MakeELEDAT by every blind handler below;
    ''' nothing in this file assigns them, so they carry whatever the rest of the class last stored.
    ''' </summary>
    Public Get_glassAO As Object
    Public Get_glassPO As Object
    Public Get_glassTOO As Object
    Public Get_glassAI As Object
    Public Get_glassPI As Object
    Public Get_glassTI As Object

#End Region

#Region "Blind Properties"
    ''' <summary>
    ''' Does nothing until boolCaseFormLoaded is True. Otherwise it stores the selected index as the
    ''' blind type for the current surface, then reloads every blind control from the stored case
    ''' values. Assigning those controls fires their own Checked and TextChanged handlers, which
    ''' validate and store the values again and run the engine, so one selection change can trigger
    ''' several engine runs.
    ''' </summary>
    Private Sub cmbBlindExp_SelectionChanged() Handles cmbBlindExp.SelectionChanged
        If boolCaseFormLoaded = True Then
            Cases(Caseid).intBlindType(intSurface) = cmbBlindExp.SelectedIndex 'blind
            ' A stored 1 means external; any other value, including an unset -999, selects the
            ' internal button. Setting IsChecked raises that button's Checked handler only if it
            ' was not already checked.
            If 1 = Cases(Caseid).sngIAMEXTBlind(intSurface) Then
                rbBlindExternalExp.IsChecked = True
            Else
                rbBlindInternalExp.IsChecked = True
            End If

            ' make admisison.dll reflect the displayed blind properties
            If Cases(Caseid).sngBlindAngle(intSurface) > -999 Then
                ' Assigning Text fires txtBlindAngleExp_TextChanged, so a stored angle outside -90
                ' to 90 pops up the error box here.
                txtBlindAngleExp.Text = Cases(Caseid).sngBlindAngle(intSurface)
            Else
                txtBlindAngleExp.Text = ""
            End If

            If Cases(Caseid).sngBlindWidth(intSurface) > -999 Then
                ' Width is stored in metres and shown in millimetres, e.g. a stored 0.025 displays
                ' as 25.
                txtBlindWidthExp.Text = Cases(Caseid).sngBlindWidth(intSurface) * 1000
            Else
                txtBlindWidthExp.Text = ""
            End If

            If Cases(Caseid).sngBlindSpacing(intSurface) > -999 Then
                txtBlindSpacingExp.Text = Cases(Caseid).sngBlindSpacing(intSurface) * 1000
            Else
                txtBlindSpacingExp.Text = ""
            End If

            ' Blind level is held once per case, not per surface, and shows only when strictly
            ' between 0 and 9999, so a stored 0 displays as blank.
            If (Cases(Caseid).sngBlindLevel > 0 And Cases(Caseid).sngBlindLevel < 9999) Then
                txtBlindLevelExp.Text = Cases(Caseid).sngBlindLevel
            Else
                txtBlindLevelExp.Text = ""
            End If

            ' Every blind panel is made visible first; the type test below then hides the ones
            ' that do not apply.
            stackBlindPos.Visibility = Windows.Visibility.Visible
            stackBlindLevel.Visibility = Windows.Visibility.Visible
            stackBlindAngle.Visibility = Windows.Visibility.Visible
            stackBlindAngleTicks.Visibility = Windows.Visibility.Visible
            stackBlindWidth.Visibility = Windows.Visibility.Visible
            stackBlindSpacing.Visibility = Windows.Visibility.Visible
            txtBlindSpacer1.Visibility = Windows.Visibility.Visible
            txtBlindSpacer2.Visibility = Windows.Visibility.Visible
            txtBlindSpacer3.Visibility = Windows.Visibility.Visible

            ' Set defalut variable
            If comboBlindLevel.SelectedIndex < 0 Then comboBlindLevel.SelectedIndex = 0

            ' Types 1 and 2 keep all panels. Type 3 hides angle, width and spacing but keeps
            ' position and level. Any other index, such as 0 or -1 when nothing is selected, also
            ' clears and hides level and position. Clearing a box fires its TextChanged handler
            ' with empty text, which stores nothing.
            If Not (Cases(Caseid).intBlindType(intSurface) = 1 Or _
                            Cases(Caseid).intBlindType(intSurface) = 2) Then
                If Cases(Caseid).intBlindType(intSurface) = 3 Then
                    txtBlindAngleExp.Text = ""
                    txtBlindWidthExp.Text = ""
                    txtBlindSpacingExp.Text = ""
                    stackBlindAngle.Visibility = Windows.Visibility.Hidden
                    stackBlindAngleTicks.Visibility = Windows.Visibility.Hidden
                    stackBlindWidth.Visibility = Windows.Visibility.Hidden
                    stackBlindSpacing.Visibility = Windows.Visibility.Hidden
                    txtBlindSpacer1.Visibility = Windows.Visibility.Hidden
                    txtBlindSpacer2.Visibility = Windows.Visibility.Hidden
                    txtBlindSpacer3.Visibility = Windows.Visibility.Hidden
                Else
                    txtBlindAngleExp.Text = ""
                    txtBlindWidthExp.Text = ""
                    txtBlindSpacingExp.Text = ""
                    txtBlindLevelExp.Text = ""
                    stackBlindPos.Visibility = Windows.Visibility.Hidden
                    stackBlindLevel.Visibility = Windows.Visibility.Hidden
                    stackBlindAngle.Visibility = Windows.Visibility.Hidden
                    stackBlindAngleTicks.Visibility = Windows.Visibility.Hidden
                    stackBlindWidth.Visibility = Windows.Visibility.Hidden
                    stackBlindSpacing.Visibility = Windows.Visibility.Hidden
                    txtBlindSpacer1.Visibility = Windows.Visibility.Hidden
                    txtBlindSpacer2.Visibility = Windows.Visibility.Hidden
                    txtBlindSpacer3.Visibility = Windows.Visibility.Hidden
                End If
            End If

            ' pass glass properties to ELEDAT to pass properties to Admit.dll
            MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)

            'redraw
            pic3DView_Paint()
            ' Runs after MakeELEDAT and the repaint, the same order the radio-button handlers use.
            RunAdmitEngine(-999)
        End If

    End Sub
    ''' <summary>
    ''' WPF raises Checked only when the button becomes checked, so the guard normally passes and 0
    ''' marks an internal blind. Unlike the combo handler, this does not check boolCaseFormLoaded.
    ''' </summary>
    Private Sub rbBlindInternalExp_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles rbBlindInternalExp.Checked 'blind
        If rbBlindInternalExp.IsChecked Then Cases(Caseid).sngIAMEXTBlind(intSurface) = 0
        'redraw
        pic3DView_Paint()
        ' pass glass properties to ELEDAT to pass properties to Admit.dll
        MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
        RunAdmitEngine(-999)
    End Sub

    ''' <summary>
    ''' 1 marks an external blind, the value cmbBlindExp_SelectionChanged tests for when choosing
    ''' which button to check.
    ''' </summary>
    Private Sub rbBlindExternalExp_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles rbBlindExternalExp.Checked
        If rbBlindExternalExp.IsChecked Then Cases(Caseid).sngIAMEXTBlind(intSurface) = 1
        'redraw
        pic3DView_Paint()
        ' pass glass properties to ELEDAT to pass properties to Admit.dll
        MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
        RunAdmitEngine(-999)
    End Sub
    ''' <summary>
    ''' Only mirrors the slider into the text box; the box's TextChanged handler then validates,
    ''' stores and reruns the engine on every slider step.
    ''' </summary>
    Private Sub trackBlindAngleExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of System.Double)) Handles trackBlindAngleExp.ValueChanged
        txtBlindAngleExp.Text = Me.trackBlindAngleExp.Value
    End Sub
    ''' <summary>
    ''' Accepts -90 to 90 inclusive, using VB's implicit conversion of the text to a number for the
    ''' comparison. Writing the slider can echo back through trackBlindAngleExp_ValueChanged: typing
    ''' "30.0" sets the slider to 30, which rewrites the text as "30" and stores 30 a second time.
    ''' Empty text stores nothing but still repaints.
    ''' </summary>
    Private Sub txtBlindAngleExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtBlindAngleExp.TextChanged
        If txtBlindAngleExp.Text <> "" Then
            If IsNumeric(txtBlindAngleExp.Text) Then
                If txtBlindAngleExp.Text >= -90 And txtBlindAngleExp.Text <= 90 Then
                    trackBlindAngleExp.Value = txtBlindAngleExp.Text
                    Cases(Caseid).sngBlindAngle(intSurface) = Convert.ToSingle(txtBlindAngleExp.Text)
                    ' pass glass properties to ELEDAT to pass properties to Admit.dll
                    MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
                    RunAdmitEngine(-999)
                Else
                    MsgBox("Please enter a valid blind angle (between -90° and 90°)", MsgBoxStyle.Critical, "Error")
                End If
            Else
                MsgBox("Please enter a valid blind angle (between -90° and 90°)", MsgBoxStyle.Critical, "Error")
            End If

        End If
        'redraw
        pic3DView_Paint()
    End Sub
    ''' <summary>
    ''' Width is entered in millimetres, 0.1 to 9999, and stored in metres, e.g. "25" becomes 0.025.
    ''' Rejected or non-numeric text shows an error and leaves the stored width as it was. There is
    ''' no slider to sync.
    ''' </summary>
    Private Sub txtBlindWidthExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtBlindWidthExp.TextChanged
        If txtBlindWidthExp.Text <> "" Then
            If IsNumeric(txtBlindWidthExp.Text) Then
                If txtBlindWidthExp.Text >= 0.1 And txtBlindWidthExp.Text <= 9999 Then
                    Cases(Caseid).sngBlindWidth(intSurface) = Convert.ToSingle(txtBlindWidthExp.Text) / 1000
                    ' pass glass properties to ELEDAT to pass properties to Admit.dll
                    MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
                    RunAdmitEngine(-999)
                Else
                    MsgBox("Please enter a valid blind width (between 0.1 and 9999 mm)", MsgBoxStyle.Critical, "Error")
                End If
            Else
                MsgBox("Please enter a valid blind width (between 0.1 and 9999 mm)", MsgBoxStyle.Critical, "Error")
            End If
        End If
        'redraw
        pic3DView_Paint()
    End Sub
    ''' <summary>
    ''' Same rules as width: millimetres from 0.1 to 9999 are stored in metres, e.g. "18" becomes
    ''' 0.018, and rejected input keeps the old value.
    ''' </summary>
    Private Sub txtBlindSpacingExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtBlindSpacingExp.TextChanged
        If txtBlindSpacingExp.Text <> "" Then
            If IsNumeric(txtBlindSpacingExp.Text) Then
                If txtBlindSpacingExp.Text >= 0.1 And txtBlindSpacingExp.Text <= 9999 Then
                    Cases(Caseid).sngBlindSpacing(intSurface) = Convert.ToSingle(txtBlindSpacingExp.Text) / 1000
                    ' pass glass properties to ELEDAT to pass properties to Admit.dll
                    MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
                    RunAdmitEngine(-999)

                Else
                    MsgBox("Please enter a valid blind spacing (between 0.1 and 9999 mm)", MsgBoxStyle.Critical, "Error")
                End If
            Else
                MsgBox("Please enter a valid blind spacing (between 0.1 and 9999 mm)", MsgBoxStyle.Critical, "Error")
            End If
        End If
        'redraw
        pic3DView_Paint()
    End Sub
    Private Sub txtBlindLevelExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtBlindLevelExp.TextChanged
        If txtBlindLevelExp.Text <> "" Then
            If IsNumeric(txtBlindLevelExp.Text) Then
                ' The 0 to 9999 range applies only when intBlindLevel is 3; for any other level
                ' mode, any numeric text is stored. This handler neither calls MakeELEDAT nor
                ' repaints.
                If (Cases(Caseid).intBlindLevel = 3 And (txtBlindLevelExp.Text >= 0 And txtBlindLevelExp.Text <= 9999)) Or (Cases(Caseid).intBlindLevel <> 3) Then
                    Cases(Caseid).sngBlindLevel = Convert.ToSingle(txtBlindLevelExp.Text)
                    RunAdmitEngine(-999)
                Else
                    MsgBox("Please enter a valid blind level (between 0.0 and 9999 W/m²)", MsgBoxStyle.Critical, "Error")
                End If

            Else
                MsgBox("Please enter a valid blind level (between 0.0 and 9999 W/m²)", MsgBoxStyle.Critical, "Error")
            End If
        End If

    End Sub

#End Region

#Region "Orientation Textbox / Slider Behavior"
    ''' <summary>
    ''' Only copies the slider value into the orientation text box; no storage or validation happens
    ''' here.
    ''' </summary>
    Private Sub trackPDAOrientationExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of System.Double)) Handles trackPDAOrientationExp.ValueChanged
        txtPDAOrientationExp.Text = Me.trackPDAOrientationExp.Value
    End Sub
#End Region

#Region "Textbox and Slider Behavior"

    ''' <summary>
    ''' The sender's Tag picks the gain: 0 computers, 1 lights, 2 occupants. The same number indexes
    ''' intGainsOn and selects the warning marker and slider. The marker is reset to not done first
    ''' and set done only after a valid hour is stored. Out-of-range or non-integer text keeps the
    ''' previous stored hour.
    ''' </summary>
    Private Sub txtGainsOnChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtOccupantsOnExp.TextChanged, txtComputersOnExp.TextChanged, txtLightsOnExp.TextChanged 'Gain On Changed
        Select Case Convert.ToInt32(sender.Tag)
            Case 0
                Me.warn_ComputersOnExp.isDone(False)
            Case 1
                Me.warn_LightsOnExp.isDone(False)
            Case 2
                Me.warn_OccupantsOnExp.isDone(False)
        End Select

        If sender.Text <> "" Then
            Dim temp1 As Integer
            ' This local name hides VB's IsNumeric function inside the handler; Integer.TryParse
            ' rejects decimals such as "8.5".
            Dim isNumeric = Integer.TryParse(sender.Text, temp1)

            If isNumeric Then
                ' Hours 0 to 24 inclusive are accepted, e.g. "24" is stored while "25" is
                ' rejected.
                If Convert.ToInt32(sender.Text) > 24 Or Convert.ToInt32(sender.Text) < 0 Then
                    MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
                Else
                    Cases(Caseid).intGainsOn(Convert.ToInt32(sender.Tag)) = Convert.ToInt32(sender.Text)
                    CalcGains()


                    Select Case Convert.ToInt32(sender.Tag)
                        Case 0
                            Me.trackComputersOnExp.Value = sender.Text
                            Me.warn_ComputersOnExp.isDone(True)
                        Case 1
                            Me.trackLightsOnExp.Value = sender.Text
                            Me.warn_LightsOnExp.isDone(True)
                        Case 2
                            ' Setting the slider from the text may fire the slider's ValueChanged
                            ' event. Only the occupants schedule also recalculates ventilation.
                            Me.trackOccupantsOnExp.Value = sender.Text
                            Me.warn_OccupantsOnExp.isDone(True)
                            CalcVent()
                    End Select
                    RunAdmitEngine(-999)
                End If
            Else
                MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
            End If

        Else
            ' A blank box marks the hour unset with -999 without calling CalcGains or the engine;
            ' only the results panel is repainted.
            Cases(Caseid).intGainsOn(Convert.ToInt32(sender.Tag)) = -999

        End If
        pnlPDAResults_Paint()
    End Sub
    ''' <summary>
    ''' Mirrors txtGainsOnChanged for the switch-off hour, writing intGainsOff with the same Tag
    ''' mapping, 0 to 24 range and -999 for blank text.
    ''' </summary>
    Private Sub txtGainsOffChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtOccupantsOffExp.TextChanged, txtComputersOffExp.TextChanged, txtLightsOffExp.TextChanged 'Gain Off changed
        Select Case Convert.ToInt32(sender.Tag)
            Case 0
                Me.warn_ComputersOffExp.isDone(False)
            Case 1
                Me.warn_LightsOffExp.isDone(False)
            Case 2
                Me.warn_OccupantsOffExp.isDone(False)
        End Select

        If sender.Text <> "" Then
            Dim temp1 As Integer
            Dim isNumeric = Integer.TryParse(sender.Text, temp1)

            If isNumeric Then
                If Convert.ToInt32(sender.Text) > 24 Or Convert.ToInt32(sender.Text) < 0 Then
                    MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
                Else
                    Cases(Caseid).intGainsOff(Convert.ToInt32(sender.Tag)) = Convert.ToInt32(sender.Text)
                    CalcGains()

                    Select Case Convert.ToInt32(sender.Tag)
                        Case 0
                            Me.trackComputersOffExp.Value = sender.Text
                            Me.warn_ComputersOffExp.isDone(True)
                        Case 1
                            Me.trackLightsOffExp.Value = sender.Text
                            Me.warn_LightsOffExp.isDone(True)
                        Case 2
                            Me.trackOccupantsOffExp.Value = sender.Text
                            Me.warn_OccupantsOffExp.isDone(True)
                            CalcVent()
                    End Select
                    RunAdmitEngine(-999)

                End If

            Else
                MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).intGainsOff(Convert.ToInt32(sender.Tag)) = -999
        End If

        pnlPDAResults_Paint()
    End Sub
    ''' <summary>
    ''' The power is first reset to -999 and its display to "N/A". So, unlike the hour handlers,
    ''' blank or rejected input leaves the gain unset rather than keeping the old value. A valid
    ''' value is stored, then passed through convertGain and CalcGains before the engine runs.
    ''' </summary>
    Private Sub txtGainsChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtOccupantsExp.TextChanged, txtComputersExp.TextChanged, txtLightsExp.TextChanged
        Dim MinPower As Single = 0
        Cases(Caseid).sngGainPower(Convert.ToInt32(sender.Tag)) = -999
        Select Case Convert.ToInt32(sender.Tag)
            Case 0
                Me.warn_ComputersExp.isDone(False)
                Me.txtDisplayComputersPower.Text = "N/A"
            Case 1
                Me.warn_LightsExp.isDone(False)
                Me.txtDisplayLightsPower.Text = "N/A"
            Case 2
                ' Occupant power must be at least 0.0001 while the other gains may be 0, e.g. "0"
                ' is accepted for lights but rejected for occupants.
                MinPower = 0.0001 'cannot be 0
                Me.warn_OccupantsExp.isDone(False)
                Me.txtDisplayOccupantsPower.Text = "N/A"
        End Select
        If sender.Text <> "" Then

            If IsNumeric(sender.Text) Then
                If Convert.ToSingle(sender.Text) > 9999 Or Convert.ToSingle(sender.Text) < MinPower Then
                    MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
                Else
                    Cases(Caseid).sngGainPower(Convert.ToInt32(sender.Tag)) = Convert.ToSingle(sender.Text)
                    Select Case Convert.ToInt32(sender.Tag)
                        Case 0
                            Me.warn_ComputersExp.isDone(True)
                        Case 1
                            Me.warn_LightsExp.isDone(True)
                        Case 2
                            Me.warn_OccupantsExp.isDone(True)
                            CalcVent()
                    End Select
                    ' convertGain receives the raw Tag object, not the converted integer index
                    ' used elsewhere in this handler.
                    convertGain(sender.Tag)
                    CalcGains()
                    RunAdmitEngine(-999)
                End If

            Else
                MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
            End If

        End If
        ' Runs on every edit, including blank or rejected text, so ventilation and the results
        ' panel always reflect the possibly unset power.
        convertVent()
        pnlPDAResults_Paint()
    End Sub

#End Region

End Class
