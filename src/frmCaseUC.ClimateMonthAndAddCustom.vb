' Shows and edits the climate inputs of the current case, Cases(Caseid), on the expanded case
' panel. When a month is picked, the handler copies one climate set's values into the text boxes.
' It reads from the case's own custom sets in CliDat or from the shared CliDatDB table, and uses
' either the typical or the warm variant of each value. It also builds 24 hourly temperatures
' through CreateTAO and, once the form is loaded, reruns the engine. The add handler asks for a
' unique name, creates a custom set for the case and refreshes the climate list.
Imports System.Data.OleDb

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Refreshes every climate field for the selected month and climate set. warn_MonthComboExp is
    ''' set to done only after the fields are filled, so it stays not done when there is no climate
    ''' data to show.
    ''' </summary>
    Private Sub cmbMonthExp_SelectionChanged() Handles cmbMonthExp.SelectionChanged
        ' Clear the done flag first; each of the two fill branches below sets it back to True only
        ' at its end.
        warn_MonthComboExp.isDone(False)

        ' The update is skipped only when the combo has no month selected and the case has no
        ' stored month yet. Otherwise the case month is rewritten from the combo.
        If Not (cmbMonthExp.SelectedIndex < 0 And Cases(Caseid).Month < 1) Then
            ' Case months are one-based, so combo index 0 gives Month 1 and index 5 gives Month 6.
            Cases(Caseid).Month = cmbMonthExp.SelectedIndex + 1
            ' Defaults to the first climate entry, so that no CliDat or CliDatDB lookup below is
            ' made with a column index of -1.
            If cmbClimateDataExp.SelectedIndex = -1 Then
                cmbClimateDataExp.SelectedIndex = 0
            End If

            ' Nothing is filled when neither the database nor the case has any climate set; the
            ' warning then stays not done.
            If Not (NumOfDBCliDats = 0 And Cases(Caseid).NumOfCliDats = 0) Then
                ' The warm option is offered only for Month 4 to 9. For example, index 3 gives
                ' Month 4 and enables it, while index 9 gives Month 10, which disables it and
                ' forces the typical choice.
                If Cases(Caseid).Month > 3 And Cases(Caseid).Month < 10 Then
                    rbWarm.IsEnabled = True
                Else
                    rbWarm.IsEnabled = False
                    rbTypical.IsChecked = True
                End If
                ' Custom sets live in the case's own CliDat table, and the climate combo index is
                ' used as its column unchanged.
                If Cases(Caseid).IsCustomClimateData = True Then
                    ' Latitude, altitude and ground temperature are read from row 0 whatever the
                    ' month. A value of -999 marks a missing entry and is shown as an empty box.
                    If Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Latitude <> -999 Then
                        txtLatitudeExp.Text = Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Latitude
                    Else
                        txtLatitudeExp.Text = ""
                    End If
                    If Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Altitude <> -999 Then
                        txtAltitudeExp.Text = Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Altitude
                    Else
                        txtAltitudeExp.Text = ""
                    End If

                    ' When sngIAMWARM is zero, the typical fields are shown; any other value
                    ' selects the warm variants below.
                    If Cases(Caseid).sngIAMWARM = 0 Then
                        If Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).GroundTemp <> -999 Then
                            txtGroundTempExp.Text = Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).GroundTemp
                        Else
                            txtGroundTempExp.Text = ""
                        End If
                        ' Monthly values use the month combo index as the row, so that row matches
                        ' Month - 1.
                        If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MinDryBulb <> -999 Then
                            txtMinDryBulbExp.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MinDryBulb
                        Else
                            txtMinDryBulbExp.Text = ""
                        End If
                        If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMinDryBulb <> -999 Then
                            txtTimeMinDryBulbExp.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMinDryBulb
                        Else
                            txtTimeMinDryBulbExp.Text = ""
                        End If
                        If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MaxDryBulb <> -999 Then
                            txtMaxDryBulbExp.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MaxDryBulb
                        Else
                            txtMaxDryBulbExp.Text = ""
                        End If
                        If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMaxDryBulb <> -999 Then
                            txtTimeMaxDryBulbExp.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMaxDryBulb
                        Else
                            txtTimeMaxDryBulbExp.Text = ""
                        End If

                        ' Builds hours 0 to 23 from the daily maximum and minimum, each shifted by
                        ' sngClimateChange; the times of the extremes are passed unshifted. For
                        ' example, a maximum of 30 with a change of 2 is passed as 32.
                        For i As Integer = 0 To 23
                            CreateTAO(i, _
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MaxDryBulb + Cases(Caseid).sngClimateChange, _
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MinDryBulb + Cases(Caseid).sngClimateChange, _
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMaxDryBulb, _
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMinDryBulb)
                        Next

                    Else
                        ' Same layout as the typical branch, but with the warm fields; ground
                        ' temperature again comes from row 0.
                        If Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).warmGroundTemp <> -999 Then
                            txtGroundTempExp.Text = Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).warmGroundTemp
                        Else
                            txtGroundTempExp.Text = ""
                        End If
                        If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMinDryBulb <> -999 Then
                            txtMinDryBulbExp.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMinDryBulb
                        Else
                            txtMinDryBulbExp.Text = ""
                        End If
                        If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMinDryBulb <> -999 Then
                            txtTimeMinDryBulbExp.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMinDryBulb
                        Else
                            txtTimeMinDryBulbExp.Text = ""
                        End If
                        If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMaxDryBulb <> -999 Then
                            txtMaxDryBulbExp.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMaxDryBulb
                        Else
                            txtMaxDryBulbExp.Text = ""
                        End If
                        If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMaxDryBulb <> -999 Then
                            txtTimeMaxDryBulbExp.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMaxDryBulb
                        Else
                            txtTimeMaxDryBulbExp.Text = ""
                        End If

                        For i As Integer = 0 To 23
                            CreateTAO(i, _
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMaxDryBulb + Cases(Caseid).sngClimateChange, _
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMinDryBulb + Cases(Caseid).sngClimateChange, _
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMaxDryBulb, _
                                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMinDryBulb)
                        Next

                    End If

                    ' Solar factors and cloudiness have no warm variant, so both branches read the
                    ' same fields here.
                    If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).DirectSolarFactor <> -999 Then
                        txtDirectSolarFactor.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).DirectSolarFactor
                    Else
                        txtDirectSolarFactor.Text = ""
                    End If
                    If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).DiffuseSolarFactor <> -999 Then
                        txtDiffuseSolarFactor.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).DiffuseSolarFactor
                    Else
                        txtDiffuseSolarFactor.Text = ""
                    End If
                    If Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).Cloudiness <> -999 Then
                        txtCloudiness.Text = Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).Cloudiness
                    Else
                        txtCloudiness.Text = ""
                    End If

                    ' The engine is rerun only once boolCaseFormLoaded is True; before that, a
                    ' selection change only fills the fields.
                    warn_MonthComboExp.isDone(True)
                    If boolCaseFormLoaded = True Then
                        RunAdmitEngine(-999)
                    End If
                Else          ' None custom #####################################################
                    ' In the database branch, the column is the combo index minus the case's
                    ' custom count, so the combo lists custom sets before database ones. With 2
                    ' custom sets, index 3 reads database column 1. Here even latitude and
                    ' altitude are read from the month's row, and the values are shown with no
                    ' -999 check.
                    txtLatitudeExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).Latitude)
                    txtAltitudeExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).Altitude)

                    ' Chooses the typical or warm database fields in the same way as the custom
                    ' branch.
                    If Cases(Caseid).sngIAMWARM = 0 Then
                        txtGroundTempExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).GroundTemp)
                        txtMinDryBulbExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).MinDryBulb)
                        txtMaxDryBulbExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).MaxDryBulb)
                        txtTimeMinDryBulbExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).TimeMinDryBulb)
                        txtTimeMaxDryBulbExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).TimeMaxDryBulb)

                        ' The hourly build uses database values, again shifted by the case's
                        ' sngClimateChange.
                        For i As Integer = 0 To 23
                            CreateTAO(i, _
                                CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).MaxDryBulb + Cases(Caseid).sngClimateChange, _
                                CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).MinDryBulb + Cases(Caseid).sngClimateChange, _
                                CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).TimeMaxDryBulb, _
                                CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).TimeMinDryBulb)
                        Next

                    Else
                        ' Warm database variants, same offset column.
                        txtGroundTempExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmGroundTemp)
                        txtMinDryBulbExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmMinDryBulb)
                        txtMaxDryBulbExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmMaxDryBulb)
                        txtTimeMinDryBulbExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmTimeMinDryBulb)
                        txtTimeMaxDryBulbExp.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmTimeMaxDryBulb)

                        For i As Integer = 0 To 23
                            CreateTAO(i, _
                                CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmMaxDryBulb + Cases(Caseid).sngClimateChange, _
                                CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmMinDryBulb + Cases(Caseid).sngClimateChange, _
                                CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmTimeMaxDryBulb, _
                                CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmTimeMinDryBulb)
                        Next

                    End If
                    ' Database solar factors and cloudiness for the selected month.
                    txtDirectSolarFactor.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).DirectSolarFactor)
                    txtDiffuseSolarFactor.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).DiffuseSolarFactor)
                    txtCloudiness.Text = Convert.ToString(CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).Cloudiness)

                    ' Same completion step as in the custom branch.
                    warn_MonthComboExp.isDone(True)
                    If boolCaseFormLoaded = True Then
                        RunAdmitEngine(-999)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both cmdNewLocation and cmdAddCustom. It creates a new, named custom
    ''' climate set for the current case and switches the case to it.
    ''' </summary>
    Private Sub cmdAddCustom_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdNewLocation.Click, cmdAddCustom.Click
        Dim strName As String
        Dim blnValid As Boolean = False
        Dim intLoop As Object

        ' Keeps asking until the name matches no existing custom set, or until the user gives an
        ' empty name.
        While blnValid = False     'to check not to add clim dat with the same name
            strName = InputBox("Please enter a name for the climate data", "Add Custom", "")
            ' An empty answer, which is also what InputBox returns on Cancel, leaves the case
            ' unchanged.
            If strName = "" Then
                Exit Sub
            End If

            ' The name is taken as valid unless the loop below finds a clash.
            blnValid = True
            ' Checks only the case's custom sets, using the name stored in row 0 of each column.
            ' vbTextCompare ignores case, so "Site A" clashes with "site a".
            For intLoop = 1 To Cases(Caseid).NumOfCliDats
                If StrComp(strName, Cases(Caseid).CliDat(0, intLoop - 1).Name, vbTextCompare) = 0 Then
                    MsgBox("This climate data name already exists, please use another", MsgBoxStyle.Critical, "Add Custom")
                    blnValid = False
                    Exit For
                End If
            Next
        End While
        ' Switches the case to custom data and selects the newly added set.
        Cases(Caseid).IsCustomClimateData = True
        ' The value from AddCustomCliDat is reduced by one to get the stored index; a return of 3
        ' stores ClimateDataIndex 2.
        Cases(Caseid).ClimateDataIndex = Cases(Caseid).AddCustomCliDat(strName) - 1
        ' Starts the new set at Month 1, then rebuilds the climate list so that it includes the
        ' new name.
        Cases(Caseid).Month = 1
        cmbClimateDataExp_RefreshList(Caseid)
    End Sub
End Class
