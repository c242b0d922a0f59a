Imports System.Windows

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    Public Sub GroundFloor()

        'this proc calculates the corresponding Admit values for a slab

        Dim sngFoundationThickness(3) As Single

        ' -999 marks an unset value. Nothing runs unless depth and length are set and surface 5 is
        ' in ground.
        If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngIAMEXT(5) = 1 Then

            Dim sngPerimeter As Single = 0
            Dim FloorCount As Integer = 0
            Dim sngWallThickness As Single = 0
            Dim sngFloorResistance As Single = 0

            For i = 0 To 3
                sngFoundationThickness(i) = 0
                If Cases(Caseid).sngIAMEXT(i) = 0 Then GoTo NextWall
                FloorCount = FloorCount + 1 'count how many floors are in ground - is usually only one
                For k = 0 To Cases(Caseid).NLAY_in(i) - 1
                    ' Thicknesses are scaled by 0.001 here, so 200 adds 0.2. The dynamic layer
                    ' arrays below take them unscaled.
                    sngFoundationThickness(i) = sngFoundationThickness(i) + Cases(Caseid).sngThickness(i, k) * 0.001

                Next


                ' Walls 0 and 2 add the length and walls 1 and 3 add the depth, so sngPerimeter is the
                ' perimeter of the edges that are in ground.
                If i = 0 Or i = 2 Then
                    sngPerimeter = sngPerimeter + Cases(Caseid).PDALength
                Else
                    sngPerimeter = sngPerimeter + Cases(Caseid).PDADepth
                End If
                ' sngWallThickness sums the layer thickness of each counted wall; it is divided by
                ' FloorCount below to give their mean.
                sngWallThickness = sngWallThickness + sngFoundationThickness(i)

NextWall:


            Next

            If FloorCount = 0 Then
                ' With no wall in ground, U is fixed at 0.01 and the perimeter formula is skipped,
                ' but Y, decrement factor and SF are still computed.
                Cases(Caseid).sngUValue(5) = 0.01
                GoTo SkipCalc
            Else
                sngWallThickness = sngWallThickness / FloorCount


                ' P1 is the floor area over half the exposed perimeter. For example, 100 m2 with
                ' two exposed edges of 10 m gives sngPerimeter = 20 and P1 = 100 / 10 = 10.
                Dim P1 As Single = Cases(Caseid).sngAWall(5) / (0.5 * sngPerimeter)

                For k = 0 To Cases(Caseid).NLAY_in(5) - 1
                    ' Each slab layer adds its thickness over its conductivity, so this sums
                    ' resistances. A layer with material -1 adds nothing, as in the loop below.
                    If Cases(Caseid).intWallMaterialID(5, k) > -1 Then
                        sngFloorResistance = sngFloorResistance + (Cases(Caseid).sngThickness(5, k) * 0.001) / MaterialFile.Fabrics(CInt(Cases(Caseid).intWallMaterialID(5, k))).ThermalConductivity
                    End If
                Next
                ' P2 is the averaged wall thickness plus the ground conductivity times the inner,
                ' insulation and outer resistances, so it comes out as a thickness.
                Dim P2 As Single = sngWallThickness + sngCondGround * (Cases(Caseid).Rsi_in(1) + sngFloorResistance + Cases(Caseid).Rso_in(1))

                ' The log form applies while P2 is below P1. Thicker or better insulated floors
                ' use the linear form instead.
                If P2 < P1 Then
                    Cases(Caseid).sngUValue(5) = 2 * sngCondGround / ((Math.PI * P1) + P2) * Math.Log(Math.PI * P1 / P2 + 1)
                Else
                    Cases(Caseid).sngUValue(5) = sngCondGround / (0.457 * P1 + P2)
                End If

            End If

SkipCalc:

            'now calculate Y, D_FACT, and SF
            'first calculate the first set of inputs based on user inputs

            For m = 1 To Cases(Caseid).NLAY_in(5)
                ' Layer arrays start at 1, so slab layer m-1 fills slot m. A layer with material
                ' -1 leaves its slot as it was.
                If Cases(Caseid).intWallMaterialID(5, m - 1) > -1 Then
                    T_in(m) = Cases(Caseid).sngThickness(5, m - 1)
                    ' The last two entries of the fabric list get gap flags 2 and 1; every other
                    ' fabric gets 0.
                    If Cases(Caseid).intWallMaterialID(5, m - 1) = MaterialFile.NumOfFabrics - 1 - 1 Then
                        IGAP_in(m) = 1
                    ElseIf (Cases(Caseid).intWallMaterialID(5, m - 1) = MaterialFile.NumOfFabrics - 1) Then
                        IGAP_in(m) = 2
                    Else
                        IGAP_in(m) = 0
                    End If
                    CON_in(m) = MaterialFile.Fabrics(CInt(Cases(Caseid).intWallMaterialID(5, m - 1))).ThermalConductivity
                    RHO_in(m) = MaterialFile.Fabrics(CInt(Cases(Caseid).intWallMaterialID(5, m - 1))).Density 'user input is in kg/m3
                    CP_in(m) = MaterialFile.Fabrics(CInt(Cases(Caseid).intWallMaterialID(5, m - 1))).SpecificHeat ' user input is J/kgK
                    Res_in(m) = 1
                End If
            Next



            ITyp_in = 4                         'mass layer cases 
            'now append soil layer information for slab and soil

            T_in(Cases(Caseid).NLAY_in(5) + 1) = 2000
            CON_in(Cases(Caseid).NLAY_in(5) + 1) = sngCondGround
            RHO_in(Cases(Caseid).NLAY_in(5) + 1) = 1460
            CP_in(Cases(Caseid).NLAY_in(5) + 1) = 880
            IGAP_in(Cases(Caseid).NLAY_in(5) + 1) = 0
            Res_in(Cases(Caseid).NLAY_in(5) + 1) = 1


            AdcalcVB(Cases(Caseid).NLAY_in(5) + 1, 1, Cases(Caseid).Rso_in(1), Cases(Caseid).Rsi_in(1), ITyp_in, IGAP_in, T_in, CON_in, RHO_in, CP_in, Res_in, _
                     outy, outPHIY, outF, outPHIF, outSF, outPHISF, outUWAL, outArealHeatCapacity, RLAY_in)

            ' Only Y, decrement factor and SF with their lags are stored. outUWAL is not written
            ' back, so the U-value from above stays.
            Cases(Caseid).sngYValue(5) = outy
            Cases(Caseid).sngLagY(5) = outPHIY
            Cases(Caseid).sngDFact(5) = outF
            Cases(Caseid).sngLagDFact(5) = outPHIF
            Cases(Caseid).sngSF(5) = outSF
            Cases(Caseid).sngSFLag(5) = outPHISF

        End If


    End Sub

    Private Sub txtGroundTempExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtGroundTempExp.TextChanged
        If Cases(Caseid).IsCustomClimateData Then
            ' sngIAMWARM picks whether GroundTemp or warmGroundTemp of the selected climate is
            ' set.
            If Cases(Caseid).sngIAMWARM = 0 Then
                ' Values are cleared to -999 first, so empty or non-numeric text leaves the ground
                ' temperature unset.
                Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).GroundTemp = -999
            Else
                Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).warmGroundTemp = -999
            End If
            Cases(Caseid).GroundTemp = -999

            warn_GroundTempExp.isDone(False)
            If txtGroundTempExp.Text <> "" Then

                If IsNumeric(txtGroundTempExp.Text) Then

                    If Cases(Caseid).sngIAMWARM = 0 Then
                        Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).GroundTemp = sender.Text
                    Else
                        Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).warmGroundTemp = sender.Text
                    End If


                    Cases(Caseid).GroundTemp = sender.Text
                    warn_GroundTempExp.isDone(True)
                    RunAdmitEngine(-999)
                Else
                    MsgBox("Please enter a valid ground temperature", MsgBoxStyle.Critical, "Error")
                End If
            End If
            pnlPDAResults_Paint()
        Else
            ' Without custom climate data a valid text is stored directly, and the engine is not
            ' rerun nor the results repainted. Empty or non-numeric text leaves it unset, as above.
            Cases(Caseid).GroundTemp = -999
            warn_GroundTempExp.isDone(False)
            If IsNumeric(sender.Text) Then
                Cases(Caseid).GroundTemp = sender.Text
                warn_GroundTempExp.isDone(True)
            ElseIf sender.Text <> "" Then
                MsgBox("Please enter a valid ground temperature", MsgBoxStyle.Critical, "Error")
            End If
        End If

    End Sub

    Private Sub comboBlindLevel_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles comboBlindLevel.SelectionChanged
        Cases(Caseid).intBlindLevel = sender.SelectedIndex

        'show blind level text box if user selects user-specified -- otherwise hide ut

        txtBlindLevelExp.Visibility = Windows.Visibility.Collapsed
        scrollBlindLevelExp.Visibility = Windows.Visibility.Collapsed
        lblBlindLevelUnitExp.Visibility = Windows.Visibility.Collapsed


        If Cases(Caseid).intBlindLevel >= 0 And Cases(Caseid).intBlindLevel <= 2 Then
            txtBlindLevelExp.Text = sngDefaultBlindLevel(Cases(Caseid).intBlindLevel)
        ElseIf Cases(Caseid).intBlindLevel = 3 Then
            scrollBlindLevelExp.Visibility = Windows.Visibility.Visible
            txtBlindLevelExp.Visibility = Windows.Visibility.Visible
            lblBlindLevelUnitExp.Visibility = Windows.Visibility.Visible
            ' A stored level is restored only if it lies strictly between 0 and 9999.
            If Cases(Caseid).sngBlindLevel > 0 And Cases(Caseid).sngBlindLevel < 9999 Then
                txtBlindLevelExp.Text = CStr(Cases(Caseid).sngBlindLevel)
            Else
                txtBlindLevelExp.Text = ""
            End If
        Else
            ' Any other index, such as -1 with nothing selected, marks the level unset.
            Cases(Caseid).sngBlindLevel = -999
            txtBlindLevelExp.Text = ""
        End If

        'added this if statement. When first creating a case the RunAdmitEngine is called three times. 
        If boolCaseFormLoaded Then
            RunAdmitEngine(-999)
        End If
    End Sub

    Private Sub cmdMatdB_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdMatdB.Click
        myfrmMDI.ShowMaterialsDB()
    End Sub


    Private Sub txtConstVent_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtConstVent.TextChanged

        'Set global maximum vent rate

        warn_ConstVentRate.isDone(False)
        If sender.Text <> "" Then

            If IsNumeric(sender.Text) = True Then
                ' Values from 0 to 99999 are accepted. A rejected value keeps the previous rate,
                ' and the warning stays shown.
                If Convert.ToSingle(sender.Text) > 99999 Or Convert.ToSingle(sender.Text) < 0 Then
                    MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
                Else
                    warn_ConstVentRate.isDone(True)
                    Cases(Caseid).sngMaxVentRate = Convert.ToSingle(sender.Text)
                    CalcVent()
                    RunAdmitEngine(-999)
                End If
            Else
                MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
            End If

        Else

            ' Only empty text marks the rate unset.
            Cases(Caseid).sngMaxVentRate = -999

        End If

        pnlPDAResults_Paint()
        convertVent()

    End Sub



End Class
