' Code-behind for a WPF user control that edits one case, chosen by Caseid in the shared Cases
' collection, and recalculates its thermal results when inputs change. UpdateAdmittance reads the
' chosen construction in one of two ways. It either passes the construction's U and Y pair to
' UYExpert, or it builds 1-based layer arrays from MaterialFile fabrics for AdcalcVB and
' CalcInternalHeatCapacities. It then writes formatted results to labels and sliders and sets the
' flag that permits plotting. The turbidity, climate-change and typical/warm handlers store their
' value on the case, then rerun the month handler or rebuild hourly temperatures before calling
' RunAdmitEngine and pnlPDAResults_Paint.
Imports Microsoft
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Input

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "Global vars"

    ''' <summary>
    ''' Gate checked by UpdateAdmittance and the typical/warm handlers so that events raised while
    ''' the control is still being filled do not run calculations.
    ''' </summary>
    Public boolCaseFormLoaded As Boolean

    ' -1 while no construction is chosen on the Constructions tab.
    Public intConstruction As Integer = -1
    ''' <summary>
    ''' Index into Cases; every handler here reads and writes the case at this index.
    ''' </summary>
    Public Caseid As Integer
    ''' <summary>
    ''' Surface type passed to AdcalcVB: 4 for external constructions, 2 otherwise.
    ''' </summary>
    Public ITyp_in As Single
    ' AdcalcVB reads layers 1 to 20 of each array.
    Public T_in(20), CON_in(20), RHO_in(20), CP_in(20), Res_in(20) As Single
    ''' <summary>
    ''' Per-layer gap code: 1 or 2 for the last two fabrics in MaterialFile, 0 for any other fabric.
    ''' </summary>
    Public IGAP_in(20) As Long
    ''' <summary>
    ''' Passed to AdcalcVB and then to CalcInternalHeatCapacities, in that order.
    ''' </summary>
    Public RLAY_in(20) As Single
    ' Upper bound of UpdateAdmittance's result arrays: slot 0 for the UY path, slot 1 for layers.
    Private Const I_NML As Integer = 1

    ''' <summary>
    ''' Passed to CalcInternalHeatCapacities together with the five fields below it on each layered
    ''' calculation.
    ''' </summary>
    Public outCmUserSpecifiedDepth As Single
    Public outCm30 As Single
    Public outCmUser As Single
    Public outCm100Depth As Single
    Public outCm30Depth As Single
    Public outCmUserDepth As Single

    ''' <summary>
    ''' True only after a calculation has filled the result labels; reset at the start of each
    ''' UpdateAdmittance call so an early exit leaves it False.
    ''' </summary>
    Private OKtoPlotAdmittance As Boolean
#End Region 'Public Declarations

#Region "Procedures and functions"

    ''' <summary>
    ''' Recalculates the selected construction and shows the results. UY constructions are checked
    ''' by UYExpert, with results in slot 0. Layered constructions go through AdcalcVB, with results
    ''' in slot 1. Nothing is calculated unless the form is loaded and a construction is selected.
    ''' UpdateAdmittance checks comboConstruction.SelectedIndex but reads the construction at
    ''' intConstruction, so the two must be kept in step.
    ''' </summary>
    Private Sub UpdateAdmittance()

        OKtoPlotAdmittance = False

        ' Each array has slots 0 and 1 only, because I_NML is 1.
        Dim SNHC(I_NML), SSA(I_NML), SSAL(I_NML), SDF(I_NML), sngU(I_NML), sngY(I_NML), sngArealHeatCap(I_NML), sngK(I_NML), sngLagDF(I_NML), sngSF(I_NML), sngLagSF(I_NML) As Double
        ' Only slot 1 is used; AdcalcVB writes the lag value shown on the SF lag label into it.
        Dim dblSSDX(23) As Double
        Dim dblPhiY As Double

        Dim intStat As Integer


        ' Clears any earlier invalid-combination message before the new check.
        validConstructionUY.Text = ""

        If boolCaseFormLoaded Then  'Global boolean to help prevent function errors.
            If comboConstruction.SelectedIndex > -1 Then
                'make sure the U and Y values are valid for a UY construction
                If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then
                    ' intStat returns the status, and any nonzero value means the U and Y pair was
                    ' rejected.
                    UYExpert(Cases(Caseid).Constructions(intConstruction).UConstruction, Cases(Caseid).Constructions(intConstruction).YConstruction, _
                             sngY(0), sngU(0), sngLagDF(0), _
                             sngSF(0), sngLagSF(0), sngArealHeatCap(0), sngK(0), intStat)

                    If intStat <> 0 Then
                        validConstructionUY.Text = "This combination of U and Y values is not valid."
                        lblLagYVAlExp.Text = ""
                        lblDFactVAlExp.Text = ""
                        lblLagdfactVAlExp.Text = ""
                        lblSFVAlExp.Text = ""
                        lblSFLagVAlExp.Text = ""
                        lblArealHeatCapVALExp.Text = ""
                        lblKVALExp.Text = ""

                        'plotting any bad data (like negative values) on the admittance 
                        'chart makes it difficult to use, so don't show it
                        OKtoPlotAdmittance = False
                        ' Writes the marker thickness -999 into every layer for both values of the
                        ' middle Thickness index. The default indexer stores a layer count of 3 at
                        ' index 0 and 2 at index 1, so the construction is left with fixed layer
                        ' data and no usable thickness.
                        For i = 0 To 1
                            Cases(Caseid).Constructions(intConstruction)(0) = 3
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(0) = 2 'air for external
                            Cases(Caseid).Constructions(intConstruction).Thickness(0, i, 0) = -999
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(1) = 26 'wall fabric for external
                            Cases(Caseid).Constructions(intConstruction).Thickness(1, i, 0) = -999
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(2) = 2 'air for external
                            Cases(Caseid).Constructions(intConstruction).Thickness(2, i, 0) = -999

                            Cases(Caseid).Constructions(intConstruction)(1) = 2
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(0) = 2
                            Cases(Caseid).Constructions(intConstruction).Thickness(0, i, 1) = -999
                            Cases(Caseid).Constructions(intConstruction).ConstrElemID(1) = 26
                            Cases(Caseid).Constructions(intConstruction).Thickness(1, i, 1) = -999
                        Next
                        Exit Sub
                    Else
                        'send the data to the frmCases2Pptr
                        lblLagYVAlExp.Text = FormatSF(sngY(0), 3)
                        ' Decrement factor values exist only for external constructions; internal
                        ' ones show N/A.
                        If rbConstructionExternal.IsChecked Then
                            lblDFactVAlExp.Text = FormatSF(sngU(0), 3)
                            lblLagdfactVAlExp.Text = FormatSF(sngLagDF(0), 3)
                        Else
                            lblDFactVAlExp.Text = "N/A"
                            lblLagdfactVAlExp.Text = "N/A"
                        End If
                        lblSFVAlExp.Text = FormatSF(sngSF(0), 3)
                        lblSFLagVAlExp.Text = FormatSF(sngLagSF(0), 3)
                        lblArealHeatCapVALExp.Text = FormatSF(sngArealHeatCap(0), 3)
                        lblKVALExp.Text = FormatSF(sngK(0), 3)
                        OKtoPlotAdmittance = True
                    End If

                Else
                    ' The default indexer, read at index sngIAMEXT(0), is used as the layer count;
                    ' a count of zero skips the calculation and leaves OKtoPlotAdmittance False.
                    If Cases(Caseid).Constructions(intConstruction)(Cases(Caseid).sngIAMEXT(0)) > 0 Then

                        ' Loop index i is the 1-based array slot and i - 1 is the construction
                        ' element; layers whose element id is -1 are skipped and keep the values
                        ' stored by an earlier call.
                        For i = 1 To (Cases(Caseid).Constructions(intConstruction)(Cases(Caseid).sngIAMEXT(0)))
                            If Cases(Caseid).Constructions(intConstruction).ConstrElemID(i - 1) > -1 Then
                                T_in(i) = Cases(Caseid).Constructions(intConstruction).Thickness(i - 1, 0, Cases(Caseid).sngIAMEXT(0))
                                ' With 30 fabrics, element id 28 gives gap code 1, id 29 gives 2,
                                ' and ids 0 to 27 give 0.
                                If Cases(Caseid).Constructions(intConstruction).ConstrElemID(i - 1) = (MaterialFile.NumOfFabrics() - 1 - 1) Then
                                    IGAP_in(i) = 1
                                ElseIf Cases(Caseid).Constructions(intConstruction).ConstrElemID(i - 1) = (MaterialFile.NumOfFabrics() - 1) Then
                                    IGAP_in(i) = 2
                                Else
                                    IGAP_in(i) = 0

                                End If
                                ' Conductivity, density and specific heat are copied from the
                                ' fabric at the element id, so the id must be a valid MaterialFile
                                ' index.
                                CON_in(i) = MaterialFile.Fabrics(Cases(Caseid).Constructions(intConstruction).ConstrElemID(i - 1)).ThermalConductivity
                                RHO_in(i) = MaterialFile.Fabrics(Cases(Caseid).Constructions(intConstruction).ConstrElemID(i - 1)).Density
                                CP_in(i) = MaterialFile.Fabrics(Cases(Caseid).Constructions(intConstruction).ConstrElemID(i - 1)).SpecificHeat
                                ' Every included layer is given a factor of 1.0.
                                Res_in(i) = 1.0#
                            End If
                        Next

                        If rbConstructionExternal.IsChecked Then ITyp_in = 4.0# Else ITyp_in = 2.0#
                        ' intStat is reused as an index, 0 for walls and 1 otherwise, to pick the
                        ' outside and inside surface resistances.
                        If rbConstructionWall.IsChecked Then intStat = 0 Else intStat = 1

                        ' The same layer count is passed first, and AdcalcVB reads that many slots
                        ' from each array.
                        AdcalcVB(Cases(Caseid).Constructions(intConstruction)(Cases(Caseid).sngIAMEXT(0)), _
                            1.0#, _
                            Cases(Caseid).Rso_in(intStat), Cases(Caseid).Rsi_in(intStat), ITyp_in, IGAP_in, T_in, CON_in, RHO_in, CP_in, Res_in, _
                            sngU(1), sngY(1), sngSF(1), sngLagSF(1), SSAL(1), _
                            dblSSDX(1), SDF(1), SSA(1), RLAY_in)
                        CalcInternalHeatCapacities(IGAP_in, Cases(Caseid).Constructions(intConstruction)(Cases(Caseid).sngIAMEXT(0)), CON_in, T_in, RLAY_in, outCmUserSpecifiedDepth, _
                                               CP_in, RHO_in, SNHC(1), outCm30, outCmUser, outCm100Depth, outCm30Depth, outCmUserDepth)

                        ' For internal constructions, the Y value from AdcalcVB is replaced by the
                        ' result of Calc_Internal_PHIY.
                        If (ITyp_in = 2.0#) Then
                            Calc_Internal_PHIY(sngY(1), dblPhiY, Cases(Caseid).Constructions(intConstruction)(Cases(Caseid).sngIAMEXT(0)), 1.0#, Cases(Caseid).Rso_in(intStat), Cases(Caseid).Rsi_in(intStat), _
                                               ITyp_in, IGAP_in, T_in, CON_in, RHO_in, CP_in, Res_in)
                            sngY(1) = dblPhiY
                        End If

                        'send the data to the frmCases2Pptr
                        lblYVAlExp.Text = sngU(1).ToString("#0.00")
                        ' The slider is set from the rounded label text so both show the same
                        ' value; for example, 0.356 becomes "0.36" and then 0.36.
                        trackYValueCons.Value = Convert.ToDouble(lblYVAlExp.Text)
                        lblLagYVAlExp.Text = FormatSF(sngY(1), 3)
                        If rbConstructionExternal.IsChecked Then
                            lblDFactVAlExp.Text = FormatSF(sngSF(1), 3)
                            lblLagdfactVAlExp.Text = FormatSF(sngLagSF(1), 3)
                            ' The U label and slider are driven by SDF(1), which is a different
                            ' output from the sngU(1) value used for the Y label above.
                            lblUVAlExp.Text = SDF(1).ToString("#0.00")
                            trackUValueCons.Value = Convert.ToDouble(lblUVAlExp.Text)
                        Else
                            lblDFactVAlExp.Text = "N/A"
                            lblLagdfactVAlExp.Text = "N/A"
                            lblUVAlExp.Text = ""
                            ' With no U value, the slider is set to -999.
                            trackUValueCons.Value = -999
                        End If

                        ' This path maps AdcalcVB outputs onto the labels differently from the UY
                        ' path, which uses the same labels for sngSF, sngLagSF, sngArealHeatCap
                        ' and sngK.
                        lblSFVAlExp.Text = FormatSF(SSAL(1), 3)
                        lblSFLagVAlExp.Text = FormatSF(dblSSDX(1), 3)
                        lblArealHeatCapVALExp.Text = FormatSF(SSA(1), 3)
                        lblKVALExp.Text = FormatSF(SNHC(1), 3)
                        OKtoPlotAdmittance = True
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen turbidity class and recalculates the results.
    ''' </summary>
    Private Sub cmbTurbidityExp_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbTurbidityExp.SelectionChanged
        warn_Turbidity.isDone(False)
        ' The warning is cleared first and set done only when an item is selected.
        If cmbTurbidityExp.SelectedIndex > -1 Then
            warn_Turbidity.isDone(True)
        End If
        ' Stored 1-based, so the first item gives class 1 and no selection (-1) gives 0.
        Cases(Caseid).intTurbClass = cmbTurbidityExp.SelectedIndex + 1
        RunAdmitEngine(-999)

        pnlPDAResults_Paint()
    End Sub

    ''' <summary>
    ''' Selects typical-day climate values (sngIAMWARM 0) and rebuilds through the month handler.
    ''' </summary>
    Private Sub rbTypical_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbTypical.Checked
        If boolCaseFormLoaded Then
            Cases(Caseid).sngIAMWARM = 0.0
            cmbMonthExp_SelectionChanged()
        End If
    End Sub
    ''' <summary>
    ''' Selects warm-day climate values (sngIAMWARM 1) in the same way.
    ''' </summary>
    Private Sub rbWarm_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbWarm.Checked
        If boolCaseFormLoaded Then
            Cases(Caseid).sngIAMWARM = 1.0#
            cmbMonthExp_SelectionChanged()
        End If
    End Sub
    ''' <summary>
    ''' Applies a temperature offset to the daily maximum and minimum, rebuilds the 24 hourly
    ''' values, then reruns the engine.
    ''' </summary>
    Private Sub txtClimateChange_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtClimateChange.TextChanged
        ' Reset first, so empty or non-numeric text leaves an offset of 0.
        Cases(Caseid).sngClimateChange = 0
        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                ' sender is typed Object, so Text is resolved at run time and the string is
                ' converted to the Single field.
                Cases(Caseid).sngClimateChange = sender.Text
            Else
                MsgBox("Please enter a valid number", MsgBoxStyle.Critical, "Error")
            End If
        End If

        ' Hourly values are rebuilt only when a month is selected; the engine still runs either
        ' way.
        If cmbMonthExp.SelectedIndex > -1 Then
            If Cases(Caseid).IsCustomClimateData Then
                If Cases(Caseid).sngIAMWARM = 0.0# Then
                    ' CreateTAO is called once for each hour 0 to 23, using the typical maximum,
                    ' minimum and their times, with both temperatures offset by the climate
                    ' change.
                    For Tao = 0 To 23
                        Call CreateTAO(Tao, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MaxDryBulb + Cases(Caseid).sngClimateChange, _
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).MinDryBulb + Cases(Caseid).sngClimateChange, _
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMaxDryBulb, _
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).TimeMinDryBulb)

                    Next
                Else
                    For Tao = 0 To 23
                        Call CreateTAO(Tao, Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMaxDryBulb + Cases(Caseid).sngClimateChange, _
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmMinDryBulb + Cases(Caseid).sngClimateChange, _
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMaxDryBulb, _
                        Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).warmTimeMinDryBulb)
                    Next
                End If
            Else
                ' Data from the shared database is indexed by the combo position minus the case's
                ' own climate set count. For example, with NumOfCliDats 2, combo index 3 reads
                ' database column 1.
                If Cases(Caseid).sngIAMWARM = 0.0# Then
                    For Tao = 0 To 23
                        Call CreateTAO(Tao, CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).MaxDryBulb + Cases(Caseid).sngClimateChange, _
                        CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).MinDryBulb + Cases(Caseid).sngClimateChange, _
                        CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).TimeMaxDryBulb, _
                        CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).TimeMinDryBulb)

                    Next
                Else
                    For Tao = 0 To 23
                        Call CreateTAO(Tao, CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmMaxDryBulb + Cases(Caseid).sngClimateChange, _
                        CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmMinDryBulb + Cases(Caseid).sngClimateChange, _
                        CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmTimeMaxDryBulb, _
                        CliDatDB(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).warmTimeMinDryBulb)
                    Next
                End If
            End If
        End If
        RunAdmitEngine(-999)

        pnlPDAResults_Paint()
    End Sub

    ''' <summary>
    ''' Alt+PageUp zooms in and Alt+PageDown zooms out by 120 units each press.
    ''' </summary>
    Public Sub mainViewport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles mainViewport.KeyDown
        ' Requires Alt alone, because combinations such as Ctrl+Alt do not equal ModifierKeys.Alt.
        If Keyboard.Modifiers = ModifierKeys.Alt Then
            ' With Alt held, WPF reports the pressed key in SystemKey rather than Key.
            If e.SystemKey = Key.PageUp Then
                mainViewport_zoom(120)
            ElseIf e.SystemKey = Key.PageDown Then
                mainViewport_zoom(-120)
            End If
        End If
    End Sub
#End Region
End Class
