' Handles edits to the experimental daily minimum and maximum dry-bulb temperatures and their
' hours, and the reset-view button of the 3D view. While the case uses custom climate data, each
' edit follows the same steps: it sets the targeted CliDat field, chosen by the selected month and
' climate-data row, to -999 and clears its warning; if the text is valid it stores it and sets the
' warning; it then rebuilds 24 hourly values through CreateTAO and calls RunAdmitEngine(-999). The
' panel repaints even when the entry is rejected. sngIAMWARM chooses between the base fields and
' the warm fields. Reset view restores the initial camera direction and places the perspective
' camera at a distance scaled by the largest model dimension.
Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' One handler serves both temperature boxes, and sender.Tag selects min (1) or max (2). The
    ''' field is set to -999 before any check, so blank or rejected text leaves that marker in
    ''' CliDat rather than the previous number.
    ''' </summary>
    Private Sub txtDryBulbExp_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtMaxDryBulbExp.TextChanged, txtMinDryBulbExp.TextChanged
        If Cases(Caseid).IsCustomClimateData Then
            Select Case sender.Tag
                Case 1  'min temp
                    warn_MinDryBulbExp.isDone(False)

                    ' A sngIAMWARM of 0 writes the base field. Any other value writes the warm
                    ' field. Every branch below follows the same rule.
                    If Cases(Caseid).sngIAMWARM = 0 Then
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MinDryBulb = -999 'invalid
                    Else
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMinDryBulb = -999 'invalid
                    End If
                Case 2  'max temp
                    warn_MaxDryBulbExp.isDone(False)
                    If Cases(Caseid).sngIAMWARM = 0 Then
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MaxDryBulb = -999 'invalid
                    Else
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMaxDryBulb = -999 'invalid
                    End If
            End Select

            ' Blank text skips storing and recalculation, so the -999 marker and the cleared
            ' warning remain. The IsCustomClimateData test repeats the outer condition and is
            ' always true here.
            If sender.Text <> "" And Cases(Caseid).IsCustomClimateData Then
                If IsNumeric(sender.Text) = True Then
                    Select Case sender.Tag
                        Case 1  'min temp
                            If Cases(Caseid).sngIAMWARM = 0 Then
                                ' sender is typed Object, so Text is late-bound and the string is
                                ' converted to the field's numeric type implicitly.
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MinDryBulb = sender.Text
                            Else
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMinDryBulb = sender.Text
                            End If
                            warn_MinDryBulbExp.isDone(True)
                        Case 2  'max temp
                            If Cases(Caseid).sngIAMWARM = 0 Then
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MaxDryBulb = sender.Text
                            Else
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMaxDryBulb = sender.Text
                            End If
                            warn_MaxDryBulbExp.isDone(True)
                    End Select

                    'call TAO code here
                    If Cases(Caseid).sngIAMWARM = 0 Then
                        ' Each hour 0 to 23 gets its own CreateTAO call. Both bounds are shifted
                        ' by sngClimateChange, so a max of 30, a min of 18 and a change of 2 pass
                        ' 32 and 20. The bound not being edited is read as it is stored.
                        For hr = 0 To 23
                            Call CreateTAO(hr, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MaxDryBulb + Cases(Caseid).sngClimateChange, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MinDryBulb + Cases(Caseid).sngClimateChange, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMaxDryBulb, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMinDryBulb)
                        Next
                    Else
                        For hr = 0 To 23
                            Call CreateTAO(hr, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMaxDryBulb + Cases(Caseid).sngClimateChange, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMinDryBulb + Cases(Caseid).sngClimateChange, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMaxDryBulb, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMinDryBulb)
                        Next
                    End If
                    ' The engine runs only after a numeric entry has been stored and the hourly
                    ' values rebuilt.
                    RunAdmitEngine(-999)
                Else
                    ' Non-numeric text keeps the -999 marker and leaves the warning cleared.
                    MsgBox("Please enter a valid temperature", MsgBoxStyle.Critical, "Error")
                End If
            End If
            ' This repaint runs on every edit while custom data is on, including blank or rejected
            ' text.
            pnlPDAResults_Paint()
        Else
            ' Without custom data nothing is stored, and both warnings are shown as done.
            warn_MinDryBulbExp.isDone(True)
            warn_MaxDryBulbExp.isDone(True)
        End If
    End Sub

    ''' <summary>
    ''' This follows the same invalidate, validate, store and recalculate pattern as the temperature
    ''' handler, but for the hours of the minimum and maximum. It also moves the matching slider.
    ''' </summary>
    Private Sub txtTimeDryBulbExp_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtTimeMaxDryBulbExp.TextChanged, txtTimeMinDryBulbExp.TextChanged
        If Cases(Caseid).IsCustomClimateData Then
            Select Case sender.Tag
                Case 1  'min temp
                    If Cases(Caseid).sngIAMWARM = 0 Then
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMinDryBulb = -999 'invalid
                    Else
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMinDryBulb = -999 'invalid
                    End If
                    warn_TimeMinDryBulbExp.isDone(False)
                Case 2  'max temp
                    If Cases(Caseid).sngIAMWARM = 0 Then
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMaxDryBulb = -999 'invalid
                    Else
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMaxDryBulb = -999 'invalid
                    End If
                    warn_TimeMaxDryBulbExp.isDone(False)
            End Select

            If sender.Text <> "" Then
                If IsNumeric(sender.Text) Then
                    If Convert.ToDouble(sender.Text) > 24 Or Convert.ToDouble(sender.Text) < 0 Then
                        MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
                    Else
                        Select Case sender.Tag
                            Case 1  'min temp
                                If Cases(Caseid).sngIAMWARM = 0 Then
                                    Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMinDryBulb = sender.Text
                                Else
                                    Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMinDryBulb = sender.Text
                                End If
                                ' The slider is set only after the hour has passed the range
                                ' check, so it stays within 0 to 24 on this path.
                                trackTimeMinExp.Value = sender.Text
                                warn_TimeMinDryBulbExp.isDone(True)
                            Case 2  'max temp
                                If Cases(Caseid).sngIAMWARM = 0 Then
                                    Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMaxDryBulb = sender.Text
                                Else
                                    Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMaxDryBulb = sender.Text
                                End If
                                trackTimeMaxExp.Value = sender.Text
                                warn_TimeMaxDryBulbExp.isDone(True)
                        End Select

                        'call TAO code here
                        If Cases(Caseid).sngIAMWARM = 0 Then
                            ' The 24 hourly values are rebuilt with the same inputs as in the
                            ' temperature handler, now using the newly stored hour.
                            For hr = 0 To 23
                                Call CreateTAO(hr, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MaxDryBulb + Cases(Caseid).sngClimateChange, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MinDryBulb + Cases(Caseid).sngClimateChange, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMaxDryBulb, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMinDryBulb)
                            Next
                        Else
                            For hr = 0 To 23
                                Call CreateTAO(hr, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMaxDryBulb + Cases(Caseid).sngClimateChange, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMinDryBulb + Cases(Caseid).sngClimateChange, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMaxDryBulb, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMinDryBulb)
                            Next
                        End If
                        ' The engine runs only when the hour passes both the numeric check and the
                        ' range check.
                        RunAdmitEngine(-999)
                    End If
                Else
                    MsgBox("Please enter a valid hour", MsgBoxStyle.Critical, "Error")
                End If
            End If
            ' As in the temperature handler, the panel repaints even when nothing was stored.
            pnlPDAResults_Paint()
        Else
            ' With custom data off, both hour warnings are shown as done. Only the slider is
            ' updated below.
            warn_TimeMinDryBulbExp.isDone(True)
            warn_TimeMaxDryBulbExp.isDone(True)
            ' Even without custom data, the slider still follows a numeric box text, although
            ' nothing is stored.
            If IsNumeric(sender.Text) Then
                Select Case sender.Tag
                    Case 1  'min temp
                        trackTimeMinExp.Value = sender.Text
                    Case 2  'max temp
                        trackTimeMaxExp.Value = sender.Text
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' The camera direction is restored first, and then the view distance and position are rebuilt
    ''' from the current model size.
    ''' </summary>
    Private Sub btnResetView_Click() Handles btnResetView.Click
        Call resetcamera()

        ' maxDim ends as the largest of depth, height and length.
        maxDim = Math.Max(myPDADepth, myPDAHeight)
        maxDim = Math.Max(maxDim, myPDALength)
        ' The scale is maxDim / 10, but never below 1, times the length of the initial direction
        ' vector. For example, maxDim 50 gives 5, and a direction of (1, 2, 2) has length 3, so
        ' camRadius is 15. A model smaller than 10 uses a scale of 1.
        camRadius = Math.Max(1, maxDim / 10) * Math.Sqrt(Math.Pow(init_camDirnX, 2) + Math.Pow(init_camDirnY, 2) + Math.Pow(init_camDirnZ, 2))
        ' Both sliders go back to their zero position together with the camera.
        sliX.Value = 0
        sliY.Value = 0
        Dim camP As New System.Windows.Media.Media3D.Point3D
        ' The camera sits opposite the initial direction, scaled by the same factor. For example,
        ' with (1, 2, 2) and a scale of 5 the position is (-5, -10, -10), whose distance from the
        ' origin equals camRadius.
        camP.X = (-init_camDirnX * Math.Max(1, maxDim / 10))
        camP.Y = (-init_camDirnY * Math.Max(1, maxDim / 10))
        camP.Z = (-init_camDirnZ * Math.Max(1, maxDim / 10))
        AWPerspectiveCamera.Position = camP
    End Sub

    ''' <summary>
    ''' Turns both cameras back to the direction the 3D view had when the form first loaded.
    ''' </summary>
    Private Sub resetcamera()
        ' camDirn is given the initial components before setCamera is called, so setCamera runs
        ' with the original direction.
        camDirn = New System.Windows.Media.Media3D.Vector3D(init_camDirnX, init_camDirnY, init_camDirnZ)
        setCamera()
    End Sub


End Class
