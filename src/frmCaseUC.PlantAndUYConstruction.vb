' Handles the case form's landscaping and wall-construction controls, plus a spreadsheet launcher
' and rotation of the 3D view. Sliders and text boxes feed each other: a slider's ValueChanged
' writes its value into the paired text box, and that box's TextChanged handler validates the
' entry, stores it on the current case and reruns the admittance calculation. A construction is
' defined either by material layers in a grid or by a target U and Y value, and UYExpert fits a
' notional concrete, mineral wool, concrete build-up to a given U and Y. The value -999 marks an
' unset landscaping percentage, and a first-layer thickness of -1 marks a U/Y construction that is
' awaiting recalculation or failed to solve.
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports System.Windows.Media.Media3D
Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' Stores the chosen plant type and decides whether the landscaping percentage comes from a
    ''' per-type default, from the user, or is cleared.
    ''' </summary>
    Private Sub comboPlantTypeExp_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles comboPlantTypeExp.SelectionChanged
        Cases(Caseid).intPlantType = comboPlantTypeExp.SelectedIndex
        ' Both controls start disabled so that only the user-defined branch re-enables them.
        trackPlantPcgRad.IsEnabled = False
        txtPlantPcgRad.IsEnabled = False
        If Cases(Caseid).intPlantType >= 0 And Cases(Caseid).intPlantType <= intPlantTypes - 1 Then
            warn_PlantType.isDone(True)
            ' Moving the slider raises its ValueChanged, which fills the text box and so stores
            ' and validates the default through txtPlantPcgRad_TextChanged.
            trackPlantPcgRad.Value = sngDefaultPlantPcgRad(Cases(Caseid).intPlantType)
        ElseIf Cases(Caseid).intPlantType = 3 Then
            warn_PlantType.isDone(True)
            trackPlantPcgRad.IsEnabled = True
            txtPlantPcgRad.IsEnabled = True
            If Cases(Caseid).sngPlantPcgRad > -999 Then trackPlantPcgRad.Value = Cases(Caseid).sngPlantPcgRad
        Else
            warn_PlantType.isDone(False)
            'disable landscaping
            Cases(Caseid).sngPlantPcgRad = -999.0F
            txtPlantPcgRad.Text = ""
        End If
        ' The engine is skipped while the form is still loading, when the other case inputs may
        ' not yet be filled.
        If boolCaseFormLoaded Then RunAdmitEngine(-999)
    End Sub
    Private Sub trackPlantPcgRad_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackPlantPcgRad.ValueChanged
        ' Writing the text drives txtPlantPcgRad_TextChanged, so the slider and the text box share
        ' one validation path.
        txtPlantPcgRad.Text = CStr(trackPlantPcgRad.Value)
    End Sub
    Private Sub txtPlantPcgRad_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtPlantPcgRad.TextChanged
        ' The value is reset to the -999 unset marker first, so any rejected or empty entry leaves
        ' the case without a percentage.
        warn_PlantPcgRad.isDone(False)
        Cases(Caseid).sngPlantPcgRad = -999.0F
        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                ' Accepts 0 to 100 inclusive; for example, 120 or -5 shows an error and keeps
                ' -999.
                If CSng(sender.Text) < 0 Or CSng(sender.Text) > 100 Then
                    MsgBox("Please enter a valid percentage", MsgBoxStyle.Critical, "Error")
                Else
                    Cases(Caseid).sngPlantPcgRad = CSng(sender.Text)
                    warn_PlantPcgRad.isDone(True)
                End If
            Else
                MsgBox("Please enter a valid percentage", MsgBoxStyle.Critical, "Error")
            End If
        End If
        ' Unlike the plant-type handler, this reruns the engine even during form load.
        RunAdmitEngine(-999)
    End Sub
    ''' <summary>
    ''' Switches the current construction to layer-by-layer entry: shows the material grid, hides
    ''' the U/Y sliders and discards the existing construction.
    ''' </summary>
    Private Sub rbLayerConstruction_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbLayerConstruction.Click
        DGWallMaterialExp.IsEnabled = True

        DGWallMaterialExp.Visibility = Windows.Visibility.Visible
        cmdMatdB.Visibility = Windows.Visibility.Visible

        lblUVAlExp.IsEnabled = False
        trackUValueCons.IsEnabled = False
        ' The U slider range is widened to 10 here and narrowed to 2.5 in U/Y mode, which also
        ' bounds the range check in lblUVAlExp_TextChanged.
        trackUValueCons.Maximum = 10
        lblYVAlExp.IsEnabled = False
        trackYValueCons.IsEnabled = False

        trackUValueCons.Visibility = Visibility.Hidden
        stackUValueScale.Visibility = Visibility.Hidden
        trackYValueCons.Visibility = Visibility.Hidden
        stackYValueScale.Visibility = Visibility.Hidden
        lblLowU.Visibility = Visibility.Hidden
        lblHighU.Visibility = Visibility.Hidden
        lblLowY.Visibility = Visibility.Hidden
        lblHighY.Visibility = Visibility.Hidden

        Cases(Caseid).Constructions(intConstruction).IsUYConstruction = False
        matDataforDG.Clear()
        ' Replacing the object drops every layer, thickness and U/Y value held for this
        ' construction.
        Cases(Caseid).Constructions(intConstruction) = New ElementData

        lblUVAlExp.Text = ""
        ' Setting a slider raises ValueChanged only if the value differs, and that handler writes
        ' the value back into the text box, running its TextChanged handler.
        trackUValueCons.Value = 0
        lblYVAlExp.Text = ""
        trackYValueCons.Value = 0
        lblLagYVAlExp.Text = ""
        lblDFactVAlExp.Text = ""
        lblLagdfactVAlExp.Text = ""
        lblSFVAlExp.Text = ""
        lblSFLagVAlExp.Text = ""
        lblArealHeatCapVALExp.Text = ""
        lblKVALExp.Text = ""

        UpdateAdmittance()
        plotAdmittance()
    End Sub
    ''' <summary>
    ''' Switches the current construction to entry by U and Y values, hiding the material grid and
    ''' showing the U/Y sliders and their scales.
    ''' </summary>
    Private Sub rbUYConstruction_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbUYConstruction.Click
        DGWallMaterialExp.IsEnabled = False
        DGWallMaterialExp.Visibility = Windows.Visibility.Collapsed
        cmdMatdB.Visibility = Windows.Visibility.Collapsed

        lblUVAlExp.IsEnabled = True
        trackUValueCons.IsEnabled = True
        trackUValueCons.Maximum = 2.5
        lblYVAlExp.IsEnabled = True
        trackYValueCons.IsEnabled = True

        trackUValueCons.Visibility = Visibility.Visible
        stackUValueScale.Visibility = Visibility.Visible
        trackYValueCons.Visibility = Visibility.Visible
        stackYValueScale.Visibility = Visibility.Visible

        lblLowU.Visibility = Visibility.Visible
        lblHighU.Visibility = Visibility.Visible
        lblLowY.Visibility = Visibility.Visible
        lblHighY.Visibility = Visibility.Visible

        ' Unlike the layer switch, the existing construction object is kept, so earlier U and Y
        ' values remain on it.
        Cases(Caseid).Constructions(intConstruction).IsUYConstruction = True
        matDataforDG.Clear()
        UpdateAdmittance()
        plotAdmittance()
    End Sub
    ''' <summary>
    ''' Stores a new U value for the current construction and, when Y is also numeric, recalculates
    ''' admittance and pushes the construction's layers to every surface that uses it.
    ''' </summary>
    Private Sub lblUVAlExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles lblUVAlExp.TextChanged

        ' Plotting stays blocked unless both U and Y turn out valid below.
        OKtoPlotAdmittance = False
        ' In U/Y mode the first-layer thickness is set to -1 until the construction is
        ' recalculated.
        If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then Cases(Caseid).Constructions(intConstruction).Thickness(0, 0, 0) = -1.0F

        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                ' The upper bound follows the slider maximum, 2.5 in U/Y mode and 10 in layer
                ' mode; the error box is shown only in U/Y mode.
                If CSng(sender.Text) > trackUValueCons.Maximum Or CSng(sender.Text) < 0 Then
                    If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then MsgBox("Please enter a valid U value", MsgBoxStyle.Critical, "Error")
                Else
                    Cases(Caseid).Constructions(intConstruction).UConstruction = CSng(sender.Text)
                    ' Moving the slider writes the value back to this text box through
                    ' trackUValueCons_ValueChanged.
                    trackUValueCons.Value = CSng(sender.Text)
                    If IsNumeric(lblYVAlExp.Text) Then
                        OKtoPlotAdmittance = True
                        UpdateAdmittance()

                        If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then
                            ' The name is added only while the surface list is shorter than the
                            ' construction list and holds no entry with the same name, so it is
                            ' never listed twice.
                            If comboSurfaceConstruction.Items.Count < comboConstruction.Items.Count Then
                                Dim boolAddConstToComboBox As Boolean = True
                                For intI = 0 To comboSurfaceConstruction.Items.Count - 1
                                    If StrComp(CStr(comboSurfaceConstruction.Items.Item(intI)), Cases(Caseid).Constructions(intConstruction).Name) = 0 Then
                                        boolAddConstToComboBox = False
                                        Exit For
                                    End If
                                Next
                                If boolAddConstToComboBox Then comboSurfaceConstruction.Items.Add(Cases(Caseid).Constructions(intConstruction).Name)
                            End If
                        End If

                    End If
                End If
            Else
                MsgBox("Please enter a valid U value", MsgBoxStyle.Critical, "Error")
            End If
        End If
        checkMaterials()

        'Can make this smarter but for now just update for all surfaces that have the same construction
        For intI = 0 To Cases(Caseid).intNumb_Surfaces - 1
            If Cases(Caseid).intSurfaceConstruction(intI) = intConstruction Then

                ' The layer count depends on the surface's sngIAMEXT value, which selects the
                ' inside or ambient build-up.
                Cases(Caseid).NLAY_in(intI) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intI)).NumLayers(Cases(Caseid).sngIAMEXT(intI))
                If Cases(Caseid).NLAY_in(intI) > 0 Then
                    ' Short-wave absorptance comes from the last layer's fabric, read as a
                    ' percentage and divided by 100; for example, 70 becomes 0.7.
                    Cases(Caseid).sngSWAbsorb(intI) = MaterialFile.Fabrics(Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intI)).ConstrElemID(Cases(Caseid).NLAY_in(intI) - 1)).SW_Abs_In / 100
                    For intJ = 1 To Cases(Caseid).NLAY_in(intI)

                        Cases(Caseid).intWallMaterialID(intI, intJ - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intI)).ConstrElemID(intJ - 1)
                        ' The second thickness index is Math.Floor(intI / 4), so surfaces 0 to 3
                        ' read set 0 and surfaces 4 to 7 read set 1.
                        Cases(Caseid).sngThickness(intI, intJ - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intI)).Thickness(intJ - 1, Math.Floor(intI / 4), Cases(Caseid).sngIAMEXT(intI))
                    Next

                    ' Each matching surface gets its own engine run after its layer arrays are
                    ' copied.
                    RunAdmitEngine(intI)
                End If
            End If
        Next
        plotAdmittance()
        pnlPDAResults_Paint()

    End Sub
    ''' <summary>
    ''' Mirrors lblUVAlExp_TextChanged for the Y value; the only difference is that checkMaterials
    ''' runs after the surface loop rather than before it.
    ''' </summary>
    Private Sub lblYVAlExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles lblYVAlExp.TextChanged
        OKtoPlotAdmittance = False
        If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then Cases(Caseid).Constructions(intConstruction).Thickness(0, 0, 0) = -1.0F

        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                ' The upper bound is whatever maximum the Y slider has, since only the U slider's
                ' maximum is changed in this file.
                If CSng(sender.Text) > trackYValueCons.Maximum Or CSng(sender.Text) < 0 Then
                    If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then MsgBox("Please enter a valid Y value", MsgBoxStyle.Critical, "Error")
                Else
                    Cases(Caseid).Constructions(intConstruction).YConstruction = CSng(sender.Text)
                    trackYValueCons.Value = CSng(sender.Text)
                    If IsNumeric(lblUVAlExp.Text) Then
                        OKtoPlotAdmittance = True
                        UpdateAdmittance()

                        If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then
                            If comboSurfaceConstruction.Items.Count < comboConstruction.Items.Count Then
                                Dim boolAddConstToComboBox As Boolean = True
                                For intI = 0 To comboSurfaceConstruction.Items.Count - 1
                                    If StrComp(CStr(comboSurfaceConstruction.Items.Item(intI)), Cases(Caseid).Constructions(intConstruction).Name) = 0 Then
                                        boolAddConstToComboBox = False
                                        Exit For
                                    End If
                                Next
                                If boolAddConstToComboBox Then comboSurfaceConstruction.Items.Add(Cases(Caseid).Constructions(intConstruction).Name)
                            End If
                        End If

                    End If
                End If
            Else
                MsgBox("Please enter a valid Y value", MsgBoxStyle.Critical, "Error")
            End If
        End If


        'Can make this smarter but for now just update for all surfaces that have the same construction
        For intI = 0 To Cases(Caseid).intNumb_Surfaces - 1
            If Cases(Caseid).intSurfaceConstruction(intI) = intConstruction Then

                Cases(Caseid).NLAY_in(intI) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intI)).NumLayers(Cases(Caseid).sngIAMEXT(intI))
                If Cases(Caseid).NLAY_in(intI) > 0 Then
                    Cases(Caseid).sngSWAbsorb(intI) = MaterialFile.Fabrics(Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intI)).ConstrElemID(Cases(Caseid).NLAY_in(intI) - 1)).SW_Abs_In / 100
                    For intJ = 1 To Cases(Caseid).NLAY_in(intI)

                        Cases(Caseid).intWallMaterialID(intI, intJ - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intI)).ConstrElemID(intJ - 1)
                        Cases(Caseid).sngThickness(intI, intJ - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intI)).Thickness(intJ - 1, Math.Floor(intI / 4), Cases(Caseid).sngIAMEXT(intI))
                    Next

                    RunAdmitEngine(intI)
                End If
            End If
        Next
        checkMaterials()
        plotAdmittance()
        pnlPDAResults_Paint()
    End Sub
    ''' <summary>
    ''' Fits a notional wall to a target U and Y: a dense front layer, mineral wool and, for inside
    ''' surfaces, a matching rear layer. For each pair of surface-resistance sets (TT) and for the
    ''' inside or ambient case (LLAY), it steps the front thickness until AdcalcVB's admittance
    ''' matches Y, while resizing the insulation so the total resistance stays 1/U. The solved
    ''' thicknesses are saved to the current construction. IERR is 1 when U is too high even for
    ''' zero insulation, and 2 when the search fails or a thickness goes negative. The ByRef outputs
    ''' keep the values from the last pass.
    ''' </summary>
    Sub UYExpert(ByVal U As Double, ByVal Y As Double, ByRef YLEAD As Double, ByRef DECREMENT As Double, ByRef DECREMENT_DELAY As Double, ByRef SURFACE_FACTOR As Double, ByRef SURFACE_FACTOR_DELAY As Double, ByRef UY_AREAL_HEAT_CAP As Double, ByRef UYCm100 As Double, ByRef IERR As Integer)

        Dim RESULTT(15), CON(15), RHO(15), CP(15) As Double
        'U and Y are the prescribed values of u and y, and R0 and R1 are
        'the prescribed values of Rso and Rsi given that Rso + Rsi = 1/U
        'Start from a front layer of conductivity 1.33, a middle layer
        'of 0.038 conductivity, and a rear layer of conductivity 1.33

        Dim TT, TT1, LLAY, NLAY, IAMEXT, L As Integer
        Dim I As Integer
        Dim FDT2v As Double, FDT3v As Double, YADP As Double, RSO As Double = 0.0, RSI As Double = 0.0, RSUM As Double, RTOT As Double, S As Double, F As Double, DEL As Double = 0.05
        Dim RVAL As Double, SOL As Double, UVAL As Double
        Dim UYCmUserSpecDepth As Double, UYCm30 As Double, UYCmUser As Double, UYCm100Depth As Double, UYCm30Depth As Double, UYCmUserDepth As Double

        Dim J As Integer
        For TT = 0 To 1
            For LLAY = 0 To 1

                ' The arrays are reset on every pass, so each case starts from a 1 mm front layer.
                For I = 0 To 15
                    RESULTT(I) = 0.001
                    CON(I) = 12.0
                    RHO(I) = 12.0
                    CP(I) = 1000.0
                Next
                CON(2) = 0.038 'MIDDLE LAYER
                CON(1) = 1.33 'FRONT LAYER
                CON(3) = 1.33 'REAR LAYER
                RHO(1) = 2000.0
                RHO(2) = 25.0
                RHO(3) = 2000.0
                CP(2) = 1030.0

                TT1 = TT
                FDT2v = 1.0 / CON(1)
                YADP = 1.0 / CON(2)
                RSO = Cases(Caseid).Rso_in(TT1) 'SET THE FRONT SURFACE RESISTANCE
                RSI = Cases(Caseid).Rsi_in(TT1) 'SET THE REAR SURFACE RESISTANCE
                ' LLAY 0 gives IAMEXT 2, an inside surface with three symmetric layers, and LLAY 1
                ' gives IAMEXT 4, an ambient surface with two layers.
                IAMEXT = (LLAY + 1) * 2 'USE IAMEXT = 2 FOR INSIDE, 4 FOR AMBIENT
                If IAMEXT = 2 Then RSO = RSI 'SIMULATIONS FOR BACK-TO-BACK (IAMEXT=2) CONDUCTION ARE FOR INSIDE FACING LAYER ONLY
                RSUM = RSI + RSO  'RSUM CONTAINS BOTH SURFACE RESISTANCES
                ' S is the fixed resistance before the insulation: both surface resistances plus
                ' the 0.001 m front layer divided by conductivity 1.33.
                S = RSUM + RESULTT(1) * FDT2v
                If IAMEXT = 3 Then
                    'window layer
                    L = 1
                    RESULTT(1) = 0.2
                    CON(1) = 0.035
                    CP(1) = 1000.0
                    RHO(1) = 25.0
                    DEL = 0.1
                    RSI = 0.12
                    RSO = 0.04
                ElseIf IAMEXT <> 2 Then
                    L = 2
                Else
                    L = 3       'the 3 layer case
                    ' The three-layer case adds the rear layer's equal resistance a second time.
                    S = RESULTT(1) * FDT2v + S 'COMPLETE EVALUATION OF COEFFICIENT S
                End If

                If IAMEXT <> 3 Then
                    ' F is the resistance left for the insulation; for example, with U = 0.5 and S
                    ' = 0.17075, F = 1.82925 and the insulation is F * 0.038, about 0.0695 m
                    ' thick.
                    F = 1.0 / U - S    'F = 1/U - S
                    If F < 0.0 Then
                        IERR = 1
                        ' Exit Sub stops every remaining pass, so no later TT or LLAY case is
                        ' solved.
                        Exit Sub 'U VALUE AND EXTERIOR CONDUCTIONS TOO SMALL
                    End If
                    FDT3v = F * CON(2)
                    RESULTT(2) = FDT3v
                    DEL = 0.1
                End If
                NLAY = 0
                For I = 1 To L
                    ' The layer data is copied into shared 1-based arrays, which are the inputs
                    ' passed to AdcalcVB.
                    IGAP_in(I) = 0
                    CON_in(I) = CON(I)
                    RHO_in(I) = RHO(I)
                    CP_in(I) = CP(I)
                    Res_in(I) = 1.0        'SET RESISTANCE FOR NON-GAP LAYERS.
                Next
                For I = 1 To L
                    T_in(I) = RESULTT(I) * 1000.0 'THIS CONVERTS FROM M to MM UNITS
                Next
                For J = 1 To 50
                    AdcalcVB(L, 1, RSO, RSI, IAMEXT, IGAP_in, T_in, CON_in, RHO_in, CP_in, Res_in, SOL, YLEAD, DECREMENT, DECREMENT_DELAY, SURFACE_FACTOR, SURFACE_FACTOR_DELAY, UVAL, UY_AREAL_HEAT_CAP, RLAY_in)
                    NLAY = 1
                    RVAL = SOL - Y
                    ' This is a halving search: whenever the admittance crosses the target Y, the
                    ' step reverses and halves, so the front layer thickens while SOL is below Y
                    ' and thins once it overshoots.
                    If RVAL < 0.0 And DEL < 0.0 Then DEL = -0.5 * DEL
                    If RVAL > 0.0 And DEL > 0.0 Then DEL = -0.5 * DEL

                    If IAMEXT = 3 Then
                        RESULTT(1) = RESULTT(1) - DEL
                    Else
                        RESULTT(1) = RESULTT(1) + DEL
                    End If
                    If IAMEXT <> 3 Then
                        If IAMEXT = 2 Then
                            RESULTT(3) = RESULTT(1)
                        Else
                            RESULTT(3) = 0.0
                        End If
                        ' Total resistance uses the previous insulation thickness, and the
                        ' shortfall F is turned back into insulation thickness by multiplying by
                        ' its conductivity, keeping the overall U at its target.
                        RTOT = RSUM + RESULTT(1) * FDT2v + FDT3v * YADP + RESULTT(3) * FDT2v
                        F = 1.0 / U - RTOT
                        RESULTT(2) = FDT3v + F / YADP
                        FDT3v = RESULTT(2)
                    End If
                    For I = 1 To L
                        T_in(I) = RESULTT(I) * 1000.0 'THIS CONVERTS FROM M to MM UNITS
                    Next
                    ' Starting from a step of 0.1 m, at least ten reversals are needed before the
                    ' step falls below 0.0001 m, because 0.1 / 2^10 is about 0.0000977.
                    If Math.Abs(DEL) < 0.0001 Then
                        CalcInternalHeatCapacities(IGAP_in, L, CON_in, T_in, RLAY_in, UYCmUserSpecDepth, CP_in, RHO_in, UYCm100, UYCm30, UYCmUser, UYCm100Depth, UYCm30Depth, UYCmUserDepth)
                        If IAMEXT = 2 Then
                            ' The construction's default indexed property at LLAY receives the
                            ' layer count, 3 for inside and 2 for ambient; thicknesses are stored
                            ' in mm, indexed by layer, TT and LLAY.
                            Cases(Caseid).Constructions(intConstruction)(LLAY) = 3
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(0) = intConcrete
                            Cases(Caseid).Constructions(intConstruction).Thickness(0, TT, LLAY) = T_in(1)
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(1) = intMineralWool
                            Cases(Caseid).Constructions(intConstruction).Thickness(1, TT, LLAY) = T_in(2)
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(2) = intConcrete
                            Cases(Caseid).Constructions(intConstruction).Thickness(2, TT, LLAY) = T_in(3)
                        ElseIf IAMEXT = 4 Then
                            Cases(Caseid).Constructions(intConstruction)(LLAY) = 2
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(0) = intConcrete
                            Cases(Caseid).Constructions(intConstruction).Thickness(0, TT, LLAY) = T_in(1)
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(1) = intMineralWool
                            Cases(Caseid).Constructions(intConstruction).Thickness(1, TT, LLAY) = T_in(2)
                        End If
                        'Do error checking for all layers
                        For intI = 1 To L
                            If T_in(intI) < 0 Then IERR = 2
                        Next
                        Exit For
                    End If
                Next
                ' Running through all 50 passes without converging leaves J at 51.
                If J > 50 Then
                    IERR = 2
                End If
                ' IERR is never reset within the loops, so once it becomes 2, every later pass
                ' also marks its first thickness as -1.
                If IERR = 2 Then Cases(Caseid).Constructions(intConstruction).Thickness(0, TT, LLAY) = -1
            Next
        Next

    End Sub
    Private Sub trackYValueCons_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackYValueCons.ValueChanged
        ' CSng narrows the slider's Double before it becomes text, and that text is then validated
        ' by lblYVAlExp_TextChanged.
        lblYVAlExp.Text = CSng(trackYValueCons.Value).ToString
    End Sub
    Private Sub trackUValueCons_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackUValueCons.ValueChanged
        lblUVAlExp.Text = CSng(trackUValueCons.Value).ToString
    End Sub
    Private Sub cmdSSheet_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdSSheet.Click
        Try
            ' Calculation mode 1 opens the cooling results file, and any other mode opens the
            ' temperature results file, using the program registered for that file type.
            If Cases(Caseid).sngCalcMode = 1.0F Then
                System.Diagnostics.Process.Start(strCurrSsheetDir & "\" & strCSVFileNameCOOL)
            Else
                System.Diagnostics.Process.Start(strCurrSsheetDir & "\" & strCSVFileNameTEMP)
            End If

        Catch ex As COMException
            System.Windows.MessageBox.Show("Error accessing File: " & ex.ToString)
        Catch ex As Exception
            System.Windows.MessageBox.Show("Error: " & ex.ToString)
        End Try
    End Sub
    Private Sub sliX_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles sliX.ValueChanged
        ' The compass is given the same angle so that it stays aligned with the rotated model.
        rotX.Angle = sliX.Value
        CompassrotX.Angle = sliX.Value
    End Sub
    Private Sub sliY_ValueChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles sliY.ValueChanged
        rotY.Angle = sliY.Value
        CompassrotY.Angle = sliY.Value
    End Sub
End Class
