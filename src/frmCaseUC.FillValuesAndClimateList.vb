' Loads one case's stored settings from the shared Cases collection into the form's controls, and
' keeps the climate-data list in step with that case. FillValues copies each value to its text
' box, combo box or radio button, then calls cmbClimateDataExp_RefreshList. That method rebuilds
' the climate list and sets its selection, which raises cmbClimateDataExp_SelectionChanged; the
' handler writes the chosen set back into the case, sets the month and shows or hides the
' custom-only fields. Every method indexes Cases through Caseid, so Caseid must name an existing
' case before any of them runs.
Imports System.ComponentModel
Imports System.Windows.Controls

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "Combobox Apps"
#Region "Loadform and List populate"


    Public Sub FillValues()
        myfrmCaseManager.RefreshList()
        txtCaseName.Text = Cases(Caseid).CaseName
        txtCreatedBy.Text = Cases(Caseid).CreatedBy
        txtDate.Text = Cases(Caseid).CaseDate

        ' Every run collapses these two panels and writes fixed values into the stored case
        ' itself, not just the display: vent on 0, vent off 24, infiltration 0, fresh air 0. So
        ' whatever the case held before is replaced, and the vent and fresh-air boxes further down
        ' always show "0", "24", "0" and "0".
        stackVariableVent.Visibility = Windows.Visibility.Collapsed
        stackMinFreshAir.Visibility = Windows.Visibility.Collapsed
        Cases(Caseid).intVentOn = 0
        Cases(Caseid).intVentOff = 24
        Cases(Caseid).sngInfiltration = 0
        Cases(Caseid).sngFreshAir = 0

        ' The climate list is rebuilt before the other fields, and setting its selection runs the
        ' selection handler. That is also where the month combo gets its value.
        cmbClimateDataExp_RefreshList(Caseid)

        ' A sngCalcMode of 1 checks the cooling radio button; any other value, including 0 or
        ' -999, checks the temperature one.
        If Cases(Caseid).sngCalcMode = 1 Then
            rbModeCool.IsChecked = True
        Else : rbModeTemp.IsChecked = True
        End If

        ' -999 marks an unset value. Anything above it is shown as text, while -999 or lower
        ' leaves the box empty. Each If block below follows the same rule for its own field.
        If Cases(Caseid).GroundReflectance > -999 Then
            txtGroundReflectanceExp.Text = Convert.ToString(Cases(Caseid).GroundReflectance)
        Else : txtGroundReflectanceExp.Text = ""
        End If
        ' The turbidity class is stored from 1 but combo indices start at 0, so class 1 selects
        ' index 0 and class 3 selects index 2.
        cmbTurbidityExp.SelectedIndex = Cases(Caseid).intTurbClass - 1

        ' The plant type, unlike the turbidity class, is used directly as a 0-based index.
        comboPlantTypeExp.SelectedIndex = Cases(Caseid).intPlantType

        If Cases(Caseid).sngPcgRad > -999 Then
            txtPcgRad.Text = Convert.ToString(Cases(Caseid).sngPcgRad)
        Else : txtPcgRad.Text = ""
        End If
        comboInfiltration.SelectedIndex = Cases(Caseid).intTightness

        If Cases(Caseid).sngInfiltration > -999 Then
            txtInfiltrationExp.Text = Convert.ToString(Cases(Caseid).sngInfiltration)
        Else : txtInfiltrationExp.Text = ""
        End If
        ' comboVent and comboConstVent both take intVent, and txtVentExp and txtConstVent both
        ' show sngMaxVentRate, so the two vent layouts start out identical.
        comboVent.SelectedIndex = Cases(Caseid).intVent

        If Cases(Caseid).sngMaxVentRate > -999 Then
            txtVentExp.Text = Convert.ToString(Cases(Caseid).sngMaxVentRate)
        Else : txtVentExp.Text = ""
        End If
        comboConstVent.SelectedIndex = Cases(Caseid).intVent

        If Cases(Caseid).sngMaxVentRate > -999 Then
            txtConstVent.Text = Convert.ToString(Cases(Caseid).sngMaxVentRate)
        Else : txtConstVent.Text = ""
        End If

        ' The gain arrays share one order: element 0 is computers, 1 is lights and 2 is occupants.
        ' The same order holds for sngGainPower, intGainsOn and intGainsOff below.
        comboComputers.SelectedIndex = Cases(Caseid).intGain(0)
        comboLights.SelectedIndex = Cases(Caseid).intGain(1)
        comboOccupants.SelectedIndex = Cases(Caseid).intGain(2)

        If Cases(Caseid).sngGainPower(0) > -999 Then
            txtComputersExp.Text = Convert.ToString(Cases(Caseid).sngGainPower(0))
        Else : txtComputersExp.Text = ""
        End If
        If Cases(Caseid).sngGainPower(1) > -999 Then
            txtLightsExp.Text = Convert.ToString(Cases(Caseid).sngGainPower(1))
        Else : txtLightsExp.Text = ""
        End If
        If Cases(Caseid).sngGainPower(2) > -999 Then
            txtOccupantsExp.Text = Convert.ToString(Cases(Caseid).sngGainPower(2))
        Else : txtOccupantsExp.Text = ""
        End If

        If Cases(Caseid).sngIAMWARM = 0 Then
            rbTypical.IsChecked = True
        Else : rbWarm.IsChecked = True
        End If

        ' The climate-change value has no -999 check, so it is always written out, even when it
        ' equals -999.
        txtClimateChange.Text = Convert.ToString(Cases(Caseid).sngClimateChange)
        If Cases(Caseid).PDALength > -999 Then
            txtPDALengthExp.Text = Convert.ToString(Cases(Caseid).PDALength)
        Else : txtPDALengthExp.Text = ""
        End If

        If Cases(Caseid).PDADepth > -999 Then
            txtPDADepthExp.Text = Convert.ToString(Cases(Caseid).PDADepth)
        Else : txtPDADepthExp.Text = ""
        End If

        If Cases(Caseid).PDAHeight > -999 Then
            txtPDAHeightExp.Text = Convert.ToString(Cases(Caseid).PDAHeight)
        Else : txtPDAHeightExp.Text = ""
        End If
        ' Only the first element of PDAOrientation is shown on this form.
        If Cases(Caseid).PDAOrientation(0) > -999 Then
            txtPDAOrientationExp.Text = Convert.ToString(Cases(Caseid).PDAOrientation(0))
        Else : txtPDAOrientationExp.Text = ""
        End If

        If Cases(Caseid).intGainsOn(0) > -999 Then
            txtComputersOnExp.Text = Convert.ToString(Cases(Caseid).intGainsOn(0))
        Else : txtComputersOnExp.Text = ""
        End If

        If Cases(Caseid).intGainsOff(0) > -999 Then
            txtComputersOffExp.Text = Convert.ToString(Cases(Caseid).intGainsOff(0))
        Else : txtComputersOffExp.Text = ""
        End If

        If Cases(Caseid).intGainsOn(1) > -999 Then
            txtLightsOnExp.Text = Convert.ToString(Cases(Caseid).intGainsOn(1))
        Else : txtLightsOnExp.Text = ""
        End If

        If Cases(Caseid).intGainsOff(1) > -999 Then
            txtLightsOffExp.Text = Convert.ToString(Cases(Caseid).intGainsOff(1))
        Else : txtLightsOffExp.Text = ""
        End If

        If Cases(Caseid).intGainsOn(2) > -999 Then
            txtOccupantsOnExp.Text = Convert.ToString(Cases(Caseid).intGainsOn(2))
        Else : txtOccupantsOnExp.Text = ""
        End If

        If Cases(Caseid).intGainsOff(2) > -999 Then
            txtOccupantsOffExp.Text = Convert.ToString(Cases(Caseid).intGainsOff(2))
        Else : txtOccupantsOffExp.Text = ""
        End If

        If Cases(Caseid).sngMetabolism > -999 Then
            txtOccupantPower.Text = Convert.ToString(Cases(Caseid).sngMetabolism)
        Else : txtOccupantPower.Text = ""
        End If

        ' In Rso_in and Rsi_in, element 0 feeds the vertical surface box and element 1 the
        ' horizontal one.
        If Cases(Caseid).Rso_in(0) > -999 Then
            txtExtSurfResVert.Text = Convert.ToString(Cases(Caseid).Rso_in(0))
        Else : txtExtSurfResVert.Text = ""
        End If
        If Cases(Caseid).Rso_in(1) > -999 Then
            txtExtSurfResHoriz.Text = Convert.ToString(Cases(Caseid).Rso_in(1))
        Else : txtExtSurfResHoriz.Text = ""
        End If
        If Cases(Caseid).Rsi_in(0) > -999 Then
            txtIntSurfResVert.Text = Convert.ToString(Cases(Caseid).Rsi_in(0))
        Else : txtIntSurfResVert.Text = ""
        End If
        If Cases(Caseid).Rsi_in(1) > -999 Then
            txtIntSurfResHoriz.Text = Convert.ToString(Cases(Caseid).Rsi_in(1))
        Else : txtIntSurfResHoriz.Text = ""
        End If

        If Cases(Caseid).sngFreshAir > -999 Then
            txtFreshAirExp.Text = Convert.ToString(Cases(Caseid).sngFreshAir)
        Else : txtFreshAirExp.Text = ""
        End If
        ' Because intVentOn and intVentOff were reset at the top, these two checks always pass and
        ' show 0 and 24.
        If Cases(Caseid).intVentOn > -999 Then
            txtVentOnExp.Text = Convert.ToString(Cases(Caseid).intVentOn)
        Else : txtVentOnExp.Text = ""
        End If

        If Cases(Caseid).intVentOff > -999 Then
            txtVentOffExp.Text = Convert.ToString(Cases(Caseid).intVentOff)
        Else : txtVentOffExp.Text = ""
        End If
        If Cases(Caseid).sngPlantSetPoint > -999 Then
            txtPlantSetPoint.Text = Convert.ToString(Cases(Caseid).sngPlantSetPoint)
        Else : txtPlantSetPoint.Text = ""
        End If

        If Cases(Caseid).intPlantOn > -999 Then
            txtPlantOnExp.Text = Convert.ToString(Cases(Caseid).intPlantOn)
        Else : txtPlantOnExp.Text = ""
        End If
        If Cases(Caseid).intPlantOff > -999 Then
            txtPlantOffExp.Text = Convert.ToString(Cases(Caseid).intPlantOff)
        Else : txtPlantOffExp.Text = ""
        End If

        If Cases(Caseid).sngPlantPcgRad > -999 Then
            txtPlantPcgRad.Text = Convert.ToString(Cases(Caseid).sngPlantPcgRad)
        Else : txtPlantPcgRad.Text = ""
        End If
        comboBlindLevel.SelectedIndex = Cases(Caseid).intBlindLevel
        If Cases(Caseid).sngBlindLevel > -999 Then
            txtBlindLevelExp.Text = Convert.ToString(Cases(Caseid).sngBlindLevel)
        Else : txtBlindLevelExp.Text = ""
        End If

        ' The lists are filled once; a units switch runs FillValues again and leaves them, and
        ' their selections, as they are.
        If comboConstruction.Items.Count = 0 Then
            ' Both construction combos get the same names in the same order, so index j in either
            ' one maps to Constructions(j).
            For j As Integer = 0 To Cases(Caseid).Constructions.Count - 1
                comboConstruction.Items.Add(Cases(Caseid).Constructions(j).Name)
                comboSurfaceConstruction.Items.Add(Cases(Caseid).Constructions(j).Name)
            Next
        End If

    End Sub


    ''' <summary>
    ''' Empties every child of the main window's Canvas3, then clears the case's CaseFormShow flag.
    ''' The flag is set before the case manager refreshes, so a list built from it reflects the
    ''' closed form.
    ''' </summary>
    Public Sub Window_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
        myfrmMDI.Canvas3.Children.Clear()
        Cases(Caseid).CaseFormShow = False
        myfrmCaseManager.RefreshList()
    End Sub

#End Region
#Region "Climate Data"


    ''' <summary>
    ''' The list holds the case's custom sets first, each marked "* ", followed by the database
    ''' sets. A custom set i sits at combo index i, and database set i sits at NumOfCliDats + i. The
    ''' Caseid parameter hides the class field of the same name, so every lookup here uses the value
    ''' passed in.
    ''' </summary>
    Public Sub cmbClimateDataExp_RefreshList(ByVal Caseid)
        cmbClimateDataExp.Items.Clear()
        For i As Integer = 0 To CType(Cases(Caseid).NumOfCliDats() - 1, Integer)
            cmbClimateDataExp.Items.Add("* " & Cases(Caseid).CliDat(0, i).Name)
        Next
        For i As Integer = 0 To NumOfDBCliDats - 1
            cmbClimateDataExp.Items.Add(CliDatDB(0, i).Name)
        Next

        If Cases(Caseid).IsCustomClimateData Then
            cmbClimateDataExp.SelectedIndex = Cases(Caseid).ClimateDataIndex
        Else
            ' For a database set the stored index is shifted past the custom entries. With 2
            ' custom sets, database index 3 selects combo index 5.
            cmbClimateDataExp.SelectedIndex = Cases(Caseid).ClimateDataIndex + Cases(Caseid).NumOfCliDats()
        End If

        ' The month is stored from 1, so month 7 selects index 6.
        cmbMonthExp.SelectedIndex = Cases(Caseid).Month - 1

    End Sub

    Private Sub cmbClimateDataExp_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles cmbClimateDataExp.SelectionChanged

        ' Clearing the items drops the selection to -1 and raises this event. The climate is then
        ' marked missing, and returning here keeps the index arithmetic below from running on an
        ' empty selection.
        If cmbClimateDataExp.SelectedIndex < 0 Then
            warn_ClimateComboExp.isDone(False)
            Return
        End If
        ' Index is the combo position that the case currently stores, found with the same mapping
        ' RefreshList uses.
        Dim Index As Integer
        If Cases(Caseid).IsCustomClimateData Then
            Index = Cases(Caseid).ClimateDataIndex
        Else
            Index = Cases(Caseid).ClimateDataIndex + Cases(Caseid).NumOfCliDats
        End If

        ' When RefreshList restores the stored position, Index matches and the Else branch keeps
        ' the case's month. Only a different pick by the user reaches this branch.
        If Index <> cmbClimateDataExp.SelectedIndex Then
            ' The combo position is mapped back to a kind and an index. With 2 custom sets,
            ' position 1 becomes custom set 1, and position 5 becomes database set 5 - 2 = 3.
            If cmbClimateDataExp.SelectedIndex < Cases(Caseid).NumOfCliDats() Then
                Cases(Caseid).IsCustomClimateData = True
                Cases(Caseid).ClimateDataIndex = cmbClimateDataExp.SelectedIndex
            Else
                Cases(Caseid).IsCustomClimateData = False
                Cases(Caseid).ClimateDataIndex = cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats
            End If

            ' A newly chosen climate set starts at index 6, the seventh month, and the month
            ' handler is called directly so that month's data is applied.
            cmbMonthExp.SelectedIndex = 6
            cmbMonthExp_SelectionChanged()
        Else
            ' If the same set is still selected, the case's own month is put back and the month
            ' handler is run again.
            cmbMonthExp.SelectedIndex = Cases(Caseid).Month - 1
            cmbMonthExp_SelectionChanged()
        End If

        ' Latitude, altitude, ground temperature and dry-bulb fields apply only to custom climate
        ' data; for a database set they are collapsed so they take no layout space. Rename and
        ' Delete act on a custom set, Customise on a database set.
        If Cases(Caseid).IsCustomClimateData Then
            cmdChangeName.IsEnabled = True
            cmdDelete.IsEnabled = True
            cmdCustomise.IsEnabled = False
            stackLatitude.Visibility = Windows.Visibility.Visible
            stacktrackLatitudeScale.Visibility = Windows.Visibility.Visible
            tbLatitudeSpacer.Visibility = Windows.Visibility.Visible
            stackAltitude.Visibility = Windows.Visibility.Visible
            tbAltitudeSpacer.Visibility = Windows.Visibility.Visible
            stackGroundTemp.Visibility = Windows.Visibility.Visible
            tbGroundTempSpacer.Visibility = Windows.Visibility.Visible
            stackMaxDryBulbExp.Visibility = Windows.Visibility.Visible
            tbMaxDryBulbExpSpacer.Visibility = Windows.Visibility.Visible
            stackMinDryBulbExp.Visibility = Windows.Visibility.Visible
            tbMinDryBulbExpSpacer.Visibility = Windows.Visibility.Visible
            stackTimeMaxDryBulbExp.Visibility = Windows.Visibility.Visible
            stacktrackTimeDryBulbExtrema.Visibility = Windows.Visibility.Visible
            stackTimeMinDryBulbExp.Visibility = Windows.Visibility.Visible
            tbTimeDryBulbExtremaSpacer.Visibility = Windows.Visibility.Visible
        Else
            cmdChangeName.IsEnabled = False
            cmdDelete.IsEnabled = False
            cmdCustomise.IsEnabled = True
            stackLatitude.Visibility = Windows.Visibility.Collapsed
            stacktrackLatitudeScale.Visibility = Windows.Visibility.Collapsed
            tbLatitudeSpacer.Visibility = Windows.Visibility.Collapsed
            stackAltitude.Visibility = Windows.Visibility.Collapsed
            tbAltitudeSpacer.Visibility = Windows.Visibility.Collapsed
            stackGroundTemp.Visibility = Windows.Visibility.Collapsed
            tbGroundTempSpacer.Visibility = Windows.Visibility.Collapsed
            stackMaxDryBulbExp.Visibility = Windows.Visibility.Collapsed
            tbMaxDryBulbExpSpacer.Visibility = Windows.Visibility.Collapsed
            stackMinDryBulbExp.Visibility = Windows.Visibility.Collapsed
            tbMinDryBulbExpSpacer.Visibility = Windows.Visibility.Collapsed
            stackTimeMaxDryBulbExp.Visibility = Windows.Visibility.Collapsed
            stacktrackTimeDryBulbExtrema.Visibility = Windows.Visibility.Collapsed
            stackTimeMinDryBulbExp.Visibility = Windows.Visibility.Collapsed
            tbTimeDryBulbExtremaSpacer.Visibility = Windows.Visibility.Collapsed
        End If
        If cmbClimateDataExp.SelectedIndex <= -1 Then
            warn_ClimateComboExp.isDone(False)

        End If
    End Sub

#End Region

#End Region

End Class
