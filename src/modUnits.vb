''' <summary>
''' Switches the whole in-memory model between SI and IP units in place. UnitsToSI and UnitsToIP are
''' the entry points. Each one first rescales the stored numbers through ValuesToSI or ValuesToIP,
''' which also convert the material library through MaterialsDBToSI or MaterialsDBToIP. It then
''' relabels the temperature units box on each shown case form and asks those forms to refill their
''' fields. Both directions share one set of factors: an IP value times its Unit_Conv factor gives
''' SI, and an SI value divided by it gives IP, while temperatures use the two offset formulas
''' instead. Nothing here records which system is current, so each call converts unconditionally and
''' callers must alternate the directions.
''' </summary>
Module modUnits
    ''' <summary>
    ''' Set to True and straight back to False by UnitsToSI and UnitsToIP, so it reads False again
    ''' once either of them returns.
    ''' </summary>
    Public CallFromUnitConv As Boolean
    ''' <summary>
    ''' Unit label strings. Each SI_x label pairs with the IP_x label and, where one exists, the
    ''' Unit_Conv_x factor that share its suffix.
    ''' </summary>
    Public Const SI_length As String = "m"
    Public Const SI_length_small As String = "mm"
    ''' <summary>
    ''' Angles and dimensionless values carry the same label in both systems and have no Unit_Conv
    ''' factor, so the conversion routines never touch them.
    ''' </summary>
    Public Const SI_angle As String = "°"
    Public Const SI_none As String = "-"
    Public Const SI_flowrate As String = "m³/s"
    Public Const SI_temp As String = "°C"
    Public Const SI_htc As String = "W/m²K"
    Public Const SI_resistance As String = "m²K/W"
    Public Const SI_density As String = "kg/m³"
    Public Const SI_specific_heat As String = "J/kgK"
    Public Const SI_thermal_conductivity As String = "W/mK"
    Public Const SI_load_per_unit_length As String = "W/m"
    Public Const SI_radiation_intensity As String = "W/m²"
    Public Const SI_flowrate_per_unit_length As String = "l/s.m"

    Public Const IP_length As String = "ft"
    Public Const IP_length_small As String = "in"
    Public Const IP_angle As String = "°"
    Public Const IP_none As String = "-"
    Public Const IP_flowrate As String = "cfm"
    Public Const IP_temp As String = "°F"
    Public Const IP_htc As String = "Btu/ft²hr°F"
    Public Const IP_resistance As String = "ft²hr°F/Btu"
    Public Const IP_density As String = "lb/ft³"
    Public Const IP_specific_heat As String = "Btu/lb°F"
    Public Const IP_thermal_conductivity As String = "Btu/ft.hr°F"
    Public Const IP_load_per_unit_length As String = "Btu/hr.ft"
    Public Const IP_radiation_intensity As String = "Btu/hr.ft²"
    Public Const IP_flowrate_per_unit_length As String = "cfm/ft"

    ''' <summary>
    ''' Factors that turn an IP value into SI by multiplication; ValuesToIP divides by the same
    ''' factor to go back. For example, an altitude of 100 ft becomes 100 * 0.3048 = 30.48 m.
    ''' </summary>
    Public Const Unit_Conv_length As Double = 0.3048
    ''' <summary>
    ''' Gives millimetres, not metres, because the small lengths (cavity depth, slat spacing and
    ''' width) are labelled mm and in. For example, 2 in * 25.4 = 50.8 mm.
    ''' </summary>
    Public Const Unit_Conv_length_small As Double = 25.4
    Public Const Unit_Conv_flowrate As Double = 0.0004719
    Public Const Unit_Conv_htc As Double = 5.678
    Public Const Unit_Conv_resistance As Double = 0.1761
    Public Const Unit_Conv_density As Double = 16.02
    ''' <summary>
    ''' Stored as Int32, but VB's / operator always divides in floating point, so 840 J/kgK / 4187
    ''' gives about 0.2006 and is not truncated to 0.
    ''' </summary>
    Public Const Unit_Conv_specific_heat As Int32 = 4187
    Public Const Unit_Conv_thermal_conductivity As Double = 1.731
    Public Const Unit_Conv_load_per_unit_length As Double = 0.9616
    Public Const Unit_Conv_radiation_intensity As Double = 3.155
    ''' <summary>
    ''' Scales cfm/ft to l/s.m. For example, 10 cfm/ft * 1.548 = 15.48 l/s.m.
    ''' </summary>
    Public Const Unit_Conv_flowrate_per_unit_length As Double = 1.548

    ''' <summary>
    ''' Temperatures need an offset as well as a scale, so they cannot use a single multiplier like
    ''' the other quantities. For example, 212 °F gives (212 - 32) * 5 / 9 = 100 °C. The parameter
    ''' is untyped, so the arithmetic is done on whatever numeric value the caller passes, and the
    ''' result is narrowed to Single.
    ''' </summary>
    Public Function Unit_Conv_Temp_IPtoSI(ByVal degF) As Single
        Unit_Conv_Temp_IPtoSI = FormatSF((degF - 32) * 5 / 9, 4)
    End Function
    ''' <summary>
    ''' Inverse of Unit_Conv_Temp_IPtoSI. For example, 30 °C gives 30 * 9 / 5 + 32 = 86 °F.
    ''' </summary>
    Public Function Unit_Conv_Temp_SItoIP(ByVal degC) As Single
        Unit_Conv_Temp_SItoIP = FormatSF((degC * 9 / 5) + 32, 4)
    End Function
    ''' <summary>
    ''' Only the maximum dry-bulb units box is relabelled here. Case forms whose CaseFormShow flag
    ''' is False are skipped, because they have no visible form to update.
    ''' </summary>
    Public Sub UnitLabelsToSI()
        If NumOfCases > 0 Then
            Dim i As Int32
            For i = 0 To NumOfCases - 1
                If Cases(i).CaseFormShow Then
                    frmCases(i).tbMaxDryBulbExpUnits.Text = SI_temp
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Mirror of UnitLabelsToSI, writing the °F label instead of the °C label.
    ''' </summary>
    Public Sub UnitLabelsToIP()
        If NumOfCases > 0 Then
            Dim i As Int32
            For i = 0 To NumOfCases - 1
                If Cases(i).CaseFormShow Then
                    frmCases(i).tbMaxDryBulbExpUnits.Text = IP_temp
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' The order matters: the stored values are converted before FillValues runs, so each shown
    ''' case form is refilled with numbers that already match its new labels.
    ''' </summary>
    Public Sub UnitsToSI()
        ValuesToSI()
        UnitLabelsToSI()
        CallFromUnitConv = True
        CallFromUnitConv = False
        If NumOfCases > 0 Then
            Dim i As Int32
            For i = 0 To NumOfCases - 1
                If Cases(i).CaseFormShow Then
                    frmCases(i).FillValues()
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same sequence as UnitsToSI in the IP direction. Calling it twice in a row would divide every
    ''' stored value by its factor twice.
    ''' </summary>
    Public Sub UnitsToIP()
        ValuesToIP()
        UnitLabelsToIP()
        CallFromUnitConv = True
        CallFromUnitConv = False
        If NumOfCases > 0 Then
            Dim i As Int32
            For i = 0 To NumOfCases - 1
                If Cases(i).CaseFormShow Then
                    frmCases(i).FillValues()
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Divides each stored SI value by its factor and maps temperatures through
    ''' Unit_Conv_Temp_SItoIP. The conversion covers the project, each case, the material library,
    ''' each element entry and each saved run. Fields compared against NoValueI are left alone when
    ''' they hold that value, so an empty input is not scaled into a meaningless number.
    ''' </summary>
    Public Sub ValuesToIP()
        Dim i, j, k As Int32
        If MyProject.Altitude <> NoValueI Then MyProject.Altitude = FormatSF(MyProject.Altitude / Unit_Conv_length, 4)
        If MyProject.ExtHTC <> NoValueI Then MyProject.ExtHTC = FormatSF(MyProject.ExtHTC / Unit_Conv_htc, 4)
        MyProject.IntHTC = FormatSF(MyProject.IntHTC / Unit_Conv_htc, 4)

        For i = 0 To NumOfCases - 1
            ' Cavity depth is a small length, so it moves between mm and in. For example, 150 mm /
            ' 25.4 ≈ 5.906 in.
            If Cases(i).CavityDepth <> NoValueI Then Cases(i).CavityDepth = FormatSF(Cases(i).CavityDepth / Unit_Conv_length_small, 4)
            If Cases(i).FacadeLength <> NoValueI Then Cases(i).FacadeLength = FormatSF(Cases(i).FacadeLength / Unit_Conv_length, 4)
            If Cases(i).MinFixedHTC <> NoValueI Then Cases(i).MinFixedHTC = FormatSF(Cases(i).MinFixedHTC / Unit_Conv_htc, 4)
            ' For example, 0.05 m³/s / 0.0004719 ≈ 105.96 cfm.
            If Cases(i).ReferenceFlowRate <> NoValueI Then Cases(i).ReferenceFlowRate = FormatSF(Cases(i).ReferenceFlowRate / Unit_Conv_flowrate, 4)

            ' CliDat always has 12 rows here, and the second index runs up to the case's own
            ' NumOfCliDats, so each case converts only the entries it holds.
            For j = 0 To 11
                For k = 0 To Cases(i).NumOfCliDats - 1
                    If Cases(i).CliDat(j, k).MinDryBulb <> NoValueI Then Cases(i).CliDat(j, k).MinDryBulb = Unit_Conv_Temp_SItoIP(Cases(i).CliDat(j, k).MinDryBulb)
                    If Cases(i).CliDat(j, k).MaxDryBulb <> NoValueI Then Cases(i).CliDat(j, k).MaxDryBulb = Unit_Conv_Temp_SItoIP(Cases(i).CliDat(j, k).MaxDryBulb)
                Next
            Next

        Next

        ' The material library is converted together with the project, so the values read from it
        ' stay in the same system as the rest of the data.
        MaterialsDBToIP()

        ' An element's U-value uses the heat transfer coefficient factor. For example, 8 W/m²K /
        ' 5.678 ≈ 1.409 Btu/ft²hr°F.
        For i = 0 To NumOfElemDats - 1
            If ElemDats(i).OpaquePanel.UValue <> NoValueI Then ElemDats(i).OpaquePanel.UValue = FormatSF(ElemDats(i).OpaquePanel.UValue / Unit_Conv_htc, 4)
            If ElemDats(i).Blind.SlatSpacing <> NoValueI Then ElemDats(i).Blind.SlatSpacing = FormatSF(ElemDats(i).Blind.SlatSpacing / Unit_Conv_length_small, 4)
            If ElemDats(i).Blind.SlatWidth <> NoValueI Then ElemDats(i).Blind.SlatWidth = FormatSF(ElemDats(i).Blind.SlatWidth / Unit_Conv_length_small, 4)
            ' Two glazing cavities and three glazing panes are converted for each element; those
            ' counts are fixed by these loops.
            For j = 0 To 1
                If ElemDats(i).GlazingCavity(j).FixedResistance <> NoValueI Then ElemDats(i).GlazingCavity(j).FixedResistance = FormatSF(ElemDats(i).GlazingCavity(j).FixedResistance / Unit_Conv_resistance, 4)
            Next

            For j = 0 To 2
                ' For example, a pane density of 2500 kg/m³ / 16.02 ≈ 156.05 lb/ft³.
                ElemDats(i).GlazingPane(j).Density = FormatSF(ElemDats(i).GlazingPane(j).Density / Unit_Conv_density, 4)
                ElemDats(i).GlazingPane(j).SpecificHeat = FormatSF(ElemDats(i).GlazingPane(j).SpecificHeat / Unit_Conv_specific_heat, 4)
                ElemDats(i).GlazingPane(j).ThermalConductivity = FormatSF(ElemDats(i).GlazingPane(j).ThermalConductivity / Unit_Conv_thermal_conductivity, 4)
            Next
        Next

        ' Each saved run holds its own copies of the project, case and element inputs plus its
        ' results. These copies are converted without any NoValueI check.
        For i = 0 To NumOfRuns - 1
            Runs(i).ProjectInfo.Altitude = FormatSF(Runs(i).ProjectInfo.Altitude / Unit_Conv_length, 4)
            Runs(i).ProjectInfo.ExtHTC = FormatSF(Runs(i).ProjectInfo.ExtHTC / Unit_Conv_htc, 4)
            Runs(i).ProjectInfo.IntHTC = FormatSF(Runs(i).ProjectInfo.IntHTC / Unit_Conv_htc, 4)

            Runs(i).CaseInfo.CavityDepth = FormatSF(Runs(i).CaseInfo.CavityDepth / Unit_Conv_length_small, 4)
            Runs(i).CaseInfo.FacadeLength = FormatSF(Runs(i).CaseInfo.FacadeLength / Unit_Conv_length, 4)
            Runs(i).CaseInfo.MinFixedHTC = FormatSF(Runs(i).CaseInfo.MinFixedHTC / Unit_Conv_htc, 4)
            Runs(i).CaseInfo.ReferenceFlowRate = FormatSF(Runs(i).CaseInfo.ReferenceFlowRate / Unit_Conv_flowrate, 4)

            For j = 0 To 11
                For k = 0 To Runs(i).CaseInfo.NumOfCliDats - 1
                    Runs(i).CaseInfo.CliDat(j, k).MinDryBulb = Unit_Conv_Temp_SItoIP(Runs(i).CaseInfo.CliDat(j, k).MinDryBulb)
                    Runs(i).CaseInfo.CliDat(j, k).MaxDryBulb = Unit_Conv_Temp_SItoIP(Runs(i).CaseInfo.CliDat(j, k).MaxDryBulb)
                Next
            Next

            ' Elements are read from position 1 of each run's ElemDatInfo, so run entry j + 1
            ' matches global ElemDats(j). The count comes from the global NumOfElemDats, not from
            ' the run.
            For j = 0 To NumOfElemDats - 1
                Runs(i).ElemDatInfo(j + 1).OpaquePanel.UValue = FormatSF(Runs(i).ElemDatInfo(j + 1).OpaquePanel.UValue / Unit_Conv_htc, 4)
                Runs(i).ElemDatInfo(j + 1).Blind.SlatSpacing = FormatSF(Runs(i).ElemDatInfo(j + 1).Blind.SlatSpacing / Unit_Conv_length_small, 4)
                Runs(i).ElemDatInfo(j + 1).Blind.SlatWidth = FormatSF(Runs(i).ElemDatInfo(j + 1).Blind.SlatWidth / Unit_Conv_length_small, 4)
                For k = 0 To 1
                    Runs(i).ElemDatInfo(j + 1).GlazingCavity(k).FixedResistance = FormatSF(Runs(i).ElemDatInfo(j + 1).GlazingCavity(k).FixedResistance / Unit_Conv_resistance, 4)
                Next
                For k = 0 To 2
                    Runs(i).ElemDatInfo(j + 1).GlazingPane(k).Density = FormatSF(Runs(i).ElemDatInfo(j + 1).GlazingPane(k).Density / Unit_Conv_density, 4)
                    Runs(i).ElemDatInfo(j + 1).GlazingPane(k).SpecificHeat = FormatSF(Runs(i).ElemDatInfo(j + 1).GlazingPane(k).SpecificHeat / Unit_Conv_specific_heat, 4)
                    Runs(i).ElemDatInfo(j + 1).GlazingPane(k).ThermalConductivity = FormatSF(Runs(i).ElemDatInfo(j + 1).GlazingPane(k).ThermalConductivity / Unit_Conv_thermal_conductivity, 4)
                Next

            Next

            ' ClimateData and FacadeData each have 24 entries converted per run.
            For j = 0 To 23
                Runs(i).ClimateData(j).ExtDryBulb = Unit_Conv_Temp_SItoIP(Runs(i).ClimateData(j).ExtDryBulb)
                ' For example, 800 W/m² / 3.155 ≈ 253.6 Btu/hr.ft².
                Runs(i).ClimateData(j).DirectRad = FormatSF(Runs(i).ClimateData(j).DirectRad / Unit_Conv_radiation_intensity, 4)
                Runs(i).ClimateData(j).SkyDiffuseRad = FormatSF(Runs(i).ClimateData(j).SkyDiffuseRad / Unit_Conv_radiation_intensity, 4)
                Runs(i).ClimateData(j).GroundReflectedRad = FormatSF(Runs(i).ClimateData(j).GroundReflectedRad / Unit_Conv_radiation_intensity, 4)

                Runs(i).FacadeData(j).ExtDryBulb = Unit_Conv_Temp_SItoIP(Runs(i).FacadeData(j).ExtDryBulb)
                Runs(i).FacadeData(j).AirflowPerM = FormatSF(Runs(i).FacadeData(j).AirflowPerM / Unit_Conv_flowrate_per_unit_length, 4)
                Runs(i).FacadeData(j).LeaveAirTemp = Unit_Conv_Temp_SItoIP(Runs(i).FacadeData(j).LeaveAirTemp)
                Runs(i).FacadeData(j).MeanCavityTemp = Unit_Conv_Temp_SItoIP(Runs(i).FacadeData(j).MeanCavityTemp)
                Runs(i).FacadeData(j).MeanIntSurfaceTemp = Unit_Conv_Temp_SItoIP(Runs(i).FacadeData(j).MeanIntSurfaceTemp)
                Runs(i).FacadeData(j).MeanExtSurfaceTemp = Unit_Conv_Temp_SItoIP(Runs(i).FacadeData(j).MeanExtSurfaceTemp)
                ' Heat load and solar transmission per length share the load-per-length factor.
                ' For example, 100 W/m / 0.9616 ≈ 104.0 Btu/hr.ft.
                Runs(i).FacadeData(j).MeanLoadPerM = FormatSF(Runs(i).FacadeData(j).MeanLoadPerM / Unit_Conv_load_per_unit_length, 4)
                Runs(i).FacadeData(j).MeanSolarTransPerM = FormatSF(Runs(i).FacadeData(j).MeanSolarTransPerM / Unit_Conv_load_per_unit_length, 4)
            Next

        Next

    End Sub
    ''' <summary>
    ''' Converts the density, specific heat and conductivity of every fabric, glass and gas in the
    ''' library from SI to IP, rewriting each value in place.
    ''' </summary>
    Public Sub MaterialsDBToIP()
        Dim i As Int32
        For i = 0 To MaterialFile.NumOfFabrics - 1
            ' Fabric values are passed through CDbl before division, so the arithmetic is done in
            ' Double whatever type those fields hold.
            MaterialFile.Fabrics(i).Density = FormatSF(CDbl(MaterialFile.Fabrics(i).Density) / Unit_Conv_density, 4)
            MaterialFile.Fabrics(i).SpecificHeat = FormatSF(CDbl(MaterialFile.Fabrics(i).SpecificHeat) / Unit_Conv_specific_heat, 4)
            ' For example, 1 W/mK / 1.731 ≈ 0.5777 Btu/ft.hr°F.
            MaterialFile.Fabrics(i).ThermalConductivity = FormatSF(CDbl(MaterialFile.Fabrics(i).ThermalConductivity) / Unit_Conv_thermal_conductivity, 4)
        Next
        For i = 0 To MaterialFile.NumOfGlasses - 1
            MaterialFile.Glasses(i).Density = FormatSF(MaterialFile.Glasses(i).Density / Unit_Conv_density, 4)
            MaterialFile.Glasses(i).SpecificHeat = FormatSF(MaterialFile.Glasses(i).SpecificHeat / Unit_Conv_specific_heat, 4)
            MaterialFile.Glasses(i).ThermalConductivity = FormatSF(MaterialFile.Glasses(i).ThermalConductivity / Unit_Conv_thermal_conductivity, 4)
        Next
        For i = 0 To MaterialFile.NumOfGases - 1
            MaterialFile.Gases(i).Density = FormatSF(MaterialFile.Gases(i).Density / Unit_Conv_density, 4)
            MaterialFile.Gases(i).SpecificHeat = FormatSF(MaterialFile.Gases(i).SpecificHeat / Unit_Conv_specific_heat, 4)
            MaterialFile.Gases(i).ThermalConductivity = FormatSF(MaterialFile.Gases(i).ThermalConductivity / Unit_Conv_thermal_conductivity, 4)
        Next
    End Sub
    ''' <summary>
    ''' Exact inverse of ValuesToIP. It multiplies by each factor where ValuesToIP divides, uses
    ''' Unit_Conv_Temp_IPtoSI for temperatures, and applies the same NoValueI checks to the same
    ''' fields. Keep the two routines in step when adding a field, or a round trip will leave that
    ''' field in the wrong system.
    ''' </summary>
    Public Sub ValuesToSI()
        Dim i, j, k As Int32

        If MyProject.Altitude <> NoValueI Then MyProject.Altitude = FormatSF(MyProject.Altitude * Unit_Conv_length, 4)
        If MyProject.ExtHTC <> NoValueI Then MyProject.ExtHTC = FormatSF(MyProject.ExtHTC * Unit_Conv_htc, 4)
        MyProject.IntHTC = FormatSF(MyProject.IntHTC * Unit_Conv_htc, 4)

        For i = 0 To NumOfCases - 1
            If Cases(i).CavityDepth <> NoValueI Then Cases(i).CavityDepth = FormatSF(Cases(i).CavityDepth * Unit_Conv_length_small, 4)
            If Cases(i).FacadeLength <> NoValueI Then Cases(i).FacadeLength = FormatSF(Cases(i).FacadeLength * Unit_Conv_length, 4)
            ' For example, 100 cfm * 0.0004719 = 0.04719 m³/s.
            If Cases(i).ReferenceFlowRate <> NoValueI Then Cases(i).ReferenceFlowRate = FormatSF(Cases(i).ReferenceFlowRate * Unit_Conv_flowrate, 4)
            If Cases(i).MinFixedHTC <> NoValueI Then Cases(i).MinFixedHTC = FormatSF(Cases(i).MinFixedHTC * Unit_Conv_htc, 4)
            For j = 0 To 11
                For k = 0 To Cases(i).NumOfCliDats - 1
                    If Cases(i).CliDat(j, k).MinDryBulb <> NoValueI Then Cases(i).CliDat(j, k).MinDryBulb = Unit_Conv_Temp_IPtoSI(Cases(i).CliDat(j, k).MinDryBulb)
                    If Cases(i).CliDat(j, k).MaxDryBulb <> NoValueI Then Cases(i).CliDat(j, k).MaxDryBulb = Unit_Conv_Temp_IPtoSI(Cases(i).CliDat(j, k).MaxDryBulb)
                Next

            Next

        Next

        ' Converts the library in the same pass as the project data, for the same reason as in
        ' ValuesToIP.
        MaterialsDBToSI()

        For i = 0 To NumOfElemDats - 1
            If ElemDats(i).OpaquePanel.UValue <> NoValueI Then ElemDats(i).OpaquePanel.UValue = FormatSF(ElemDats(i).OpaquePanel.UValue * Unit_Conv_htc, 4)
            If ElemDats(i).Blind.SlatSpacing <> NoValueI Then ElemDats(i).Blind.SlatSpacing = FormatSF(ElemDats(i).Blind.SlatSpacing * Unit_Conv_length_small, 4)
            If ElemDats(i).Blind.SlatWidth <> NoValueI Then ElemDats(i).Blind.SlatWidth = FormatSF(ElemDats(i).Blind.SlatWidth * Unit_Conv_length_small, 4)
            For j = 0 To 1
                ' For example, a fixed resistance of 1 ft²hr°F/Btu * 0.1761 = 0.1761 m²K/W.
                If ElemDats(i).GlazingCavity(j).FixedResistance <> NoValueI Then ElemDats(i).GlazingCavity(j).FixedResistance = FormatSF(ElemDats(i).GlazingCavity(j).FixedResistance * Unit_Conv_resistance, 4)
            Next
            For j = 0 To 2
                ElemDats(i).GlazingPane(j).Density = FormatSF(ElemDats(i).GlazingPane(j).Density * Unit_Conv_density, 4)
                ElemDats(i).GlazingPane(j).SpecificHeat = FormatSF(ElemDats(i).GlazingPane(j).SpecificHeat * Unit_Conv_specific_heat, 4)
                ElemDats(i).GlazingPane(j).ThermalConductivity = FormatSF(ElemDats(i).GlazingPane(j).ThermalConductivity * Unit_Conv_thermal_conductivity, 4)
            Next

        Next

        ' Run copies are converted unconditionally here, just as in ValuesToIP, so both directions
        ' touch the same run fields.
        For i = 0 To NumOfRuns - 1
            Runs(i).ProjectInfo.Altitude = FormatSF(Runs(i).ProjectInfo.Altitude * Unit_Conv_length, 4)
            Runs(i).ProjectInfo.ExtHTC = FormatSF(Runs(i).ProjectInfo.ExtHTC * Unit_Conv_htc, 4)
            Runs(i).ProjectInfo.IntHTC = FormatSF(Runs(i).ProjectInfo.IntHTC * Unit_Conv_htc, 4)

            Runs(i).CaseInfo.CavityDepth = FormatSF(Runs(i).CaseInfo.CavityDepth * Unit_Conv_length_small, 4)
            Runs(i).CaseInfo.FacadeLength = FormatSF(Runs(i).CaseInfo.FacadeLength * Unit_Conv_length, 4)
            Runs(i).CaseInfo.MinFixedHTC = FormatSF(Runs(i).CaseInfo.MinFixedHTC * Unit_Conv_htc, 4)
            Runs(i).CaseInfo.ReferenceFlowRate = FormatSF(Runs(i).CaseInfo.ReferenceFlowRate * Unit_Conv_flowrate, 4)
            For j = 0 To 11
                For k = 0 To Runs(i).CaseInfo.NumOfCliDats - 1
                    Runs(i).CaseInfo.CliDat(j, k).MinDryBulb = Unit_Conv_Temp_IPtoSI(Runs(i).CaseInfo.CliDat(j, k).MinDryBulb)
                    Runs(i).CaseInfo.CliDat(j, k).MaxDryBulb = Unit_Conv_Temp_IPtoSI(Runs(i).CaseInfo.CliDat(j, k).MaxDryBulb)
                Next
            Next

            ' Uses the same one-based offset into ElemDatInfo as ValuesToIP.
            For j = 0 To NumOfElemDats - 1
                Runs(i).ElemDatInfo(j + 1).OpaquePanel.UValue = FormatSF(Runs(i).ElemDatInfo(j + 1).OpaquePanel.UValue * Unit_Conv_htc, 4)
                Runs(i).ElemDatInfo(j + 1).Blind.SlatSpacing = FormatSF(Runs(i).ElemDatInfo(j + 1).Blind.SlatSpacing * Unit_Conv_length_small, 4)
                Runs(i).ElemDatInfo(j + 1).Blind.SlatWidth = FormatSF(Runs(i).ElemDatInfo(j + 1).Blind.SlatWidth * Unit_Conv_length_small, 4)
                For k = 0 To 1
                    Runs(i).ElemDatInfo(j + 1).GlazingCavity(k).FixedResistance = FormatSF(Runs(i).ElemDatInfo(j + 1).GlazingCavity(k).FixedResistance * Unit_Conv_resistance, 4)
                Next
                For k = 0 To 2
                    Runs(i).ElemDatInfo(j + 1).GlazingPane(k).Density = FormatSF(Runs(i).ElemDatInfo(j + 1).GlazingPane(k).Density * Unit_Conv_density, 4)
                    Runs(i).ElemDatInfo(j + 1).GlazingPane(k).SpecificHeat = FormatSF(Runs(i).ElemDatInfo(j + 1).GlazingPane(k).SpecificHeat * Unit_Conv_specific_heat, 4)
                    Runs(i).ElemDatInfo(j + 1).GlazingPane(k).ThermalConductivity = FormatSF(Runs(i).ElemDatInfo(j + 1).GlazingPane(k).ThermalConductivity * Unit_Conv_thermal_conductivity, 4)
                Next

            Next

            ' Exterior, leaving-air and mean surface temperatures use the offset formula, while
            ' radiation and airflow values use plain scaling.
            For j = 0 To 23
                Runs(i).ClimateData(j).ExtDryBulb = Unit_Conv_Temp_IPtoSI(Runs(i).ClimateData(j).ExtDryBulb)
                Runs(i).ClimateData(j).DirectRad = FormatSF(Runs(i).ClimateData(j).DirectRad * Unit_Conv_radiation_intensity, 4)
                Runs(i).ClimateData(j).SkyDiffuseRad = FormatSF(Runs(i).ClimateData(j).SkyDiffuseRad * Unit_Conv_radiation_intensity, 4)
                Runs(i).ClimateData(j).GroundReflectedRad = FormatSF(Runs(i).ClimateData(j).GroundReflectedRad * Unit_Conv_radiation_intensity, 4)

                Runs(i).FacadeData(j).ExtDryBulb = Unit_Conv_Temp_IPtoSI(Runs(i).FacadeData(j).ExtDryBulb)
                Runs(i).FacadeData(j).AirflowPerM = FormatSF(Runs(i).FacadeData(j).AirflowPerM * Unit_Conv_flowrate_per_unit_length, 4)
                Runs(i).FacadeData(j).LeaveAirTemp = Unit_Conv_Temp_IPtoSI(Runs(i).FacadeData(j).LeaveAirTemp)
                Runs(i).FacadeData(j).MeanCavityTemp = Unit_Conv_Temp_IPtoSI(Runs(i).FacadeData(j).MeanCavityTemp)
                Runs(i).FacadeData(j).MeanIntSurfaceTemp = Unit_Conv_Temp_IPtoSI(Runs(i).FacadeData(j).MeanIntSurfaceTemp)
                Runs(i).FacadeData(j).MeanExtSurfaceTemp = Unit_Conv_Temp_IPtoSI(Runs(i).FacadeData(j).MeanExtSurfaceTemp)
                Runs(i).FacadeData(j).MeanLoadPerM = FormatSF(Runs(i).FacadeData(j).MeanLoadPerM * Unit_Conv_load_per_unit_length, 4)
                Runs(i).FacadeData(j).MeanSolarTransPerM = FormatSF(Runs(i).FacadeData(j).MeanSolarTransPerM * Unit_Conv_load_per_unit_length, 4)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Mirror of MaterialsDBToIP, multiplying by each factor instead of dividing.
    ''' </summary>
    Public Sub MaterialsDBToSI()
        Dim i As Int32
        For i = 0 To MaterialFile.NumOfFabrics - 1
            ' CDbl is applied to fabric fields here too, so both directions treat them the same
            ' way. For example, 1.2 lb/ft³ * 16.02 = 19.224 kg/m³.
            MaterialFile.Fabrics(i).Density = FormatSF(CDbl(MaterialFile.Fabrics(i).Density) * Unit_Conv_density, 4)
            MaterialFile.Fabrics(i).SpecificHeat = FormatSF(CDbl(MaterialFile.Fabrics(i).SpecificHeat) * Unit_Conv_specific_heat, 4)
            MaterialFile.Fabrics(i).ThermalConductivity = FormatSF(CDbl(MaterialFile.Fabrics(i).ThermalConductivity) * Unit_Conv_thermal_conductivity, 4)
        Next
        For i = 0 To MaterialFile.NumOfGlasses - 1
            MaterialFile.Glasses(i).Density = FormatSF(MaterialFile.Glasses(i).Density * Unit_Conv_density, 4)
            ' For example, 0.2 Btu/lb°F * 4187 = 837.4 J/kgK.
            MaterialFile.Glasses(i).SpecificHeat = FormatSF(MaterialFile.Glasses(i).SpecificHeat * Unit_Conv_specific_heat, 4)
            MaterialFile.Glasses(i).ThermalConductivity = FormatSF(MaterialFile.Glasses(i).ThermalConductivity * Unit_Conv_thermal_conductivity, 4)
        Next
        For i = 0 To MaterialFile.NumOfGases - 1
            MaterialFile.Gases(i).Density = FormatSF(MaterialFile.Gases(i).Density * Unit_Conv_density, 4)
            MaterialFile.Gases(i).SpecificHeat = FormatSF(MaterialFile.Gases(i).SpecificHeat * Unit_Conv_specific_heat, 4)
            MaterialFile.Gases(i).ThermalConductivity = FormatSF(MaterialFile.Gases(i).ThermalConductivity * Unit_Conv_thermal_conductivity, 4)
        Next
    End Sub
End Module
