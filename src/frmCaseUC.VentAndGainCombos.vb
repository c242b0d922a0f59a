Imports System.Math
Imports System.Windows.Threading

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl


#Region "Window Properties Form Controls"
    ' THIS REGION CONTAINS EVENT HANDLERS FOR CONTROLS FOUND IN THE SIDE PANEL OF THE CASES FORM

#Region "Gains"
    Private Sub txtWindowMultiplier_TextChanged(sender As System.Object, e As System.Windows.Controls.TextChangedEventArgs) Handles txtWindowMultiplier.TextChanged
        'HANDLES CHANGES IN WINDOW MULTIPLIER TEXTBOX

        Dim intError As Integer

        intError = 1
        ' The multiplier is reset to 1 before validation, so every failure path leaves 1 stored.
        Cases(Caseid).intWindowMult(intSurface) = 1


        If sender.Text <> "" Then
            'Allow the user to input a new window multiplier ONLY if the values input would fit on the surface selected
            Dim WindMult As Integer
            ' Only whole numbers from 1 to 10 pass. Anything else keeps intError = 1.
            If Integer.TryParse(sender.Text, WindMult) AndAlso (Convert.ToSingle(sender.Text) <= 10 And Convert.ToSingle(sender.Text) > 0) Then
                Select Case intSurface
                    Case 0, 2
                        'If the interval where each window is centered (Room_Length/(# Windows+1)) is larger than the width of the window routine will accept the change

                        If Cases(Caseid).sngWindowLength(intSurface) * Convert.ToSingle(sender.Text) <= Cases(Caseid).PDALength Then intError = 0 Else intError = 2

                    ' All surfaces other than 0 and 2 are checked against PDADepth.
                    Case 1, 3, 4, 5
                        'If the interval where each window is centered (Room_Width/(# Windows+1)) is larger than the width of the window routine will accept the change

                        If Cases(Caseid).sngWindowLength(intSurface) * Convert.ToSingle(sender.Text) <= Cases(Caseid).PDADepth Then intError = 0 Else intError = 2

                End Select
            End If

            If intError = 0 Then
                Cases(Caseid).intWindowMult(intSurface) = CInt(Convert.ToSingle(sender.Text))
                RunAdmitEngine(-999)
            ElseIf intError = 1 Then
                ' An invalid entry keeps the typed text and does not rerun the engine.
                MsgBox("Please enter a valid window multiplier", MsgBoxStyle.Critical, "Error")
                Cases(Caseid).intWindowMult(intSurface) = 1
            Else
                MsgBox("Windows do not fit on the wall. Please revise the window multiplier, window or room dimensions.", MsgBoxStyle.Critical, "Error")
                Cases(Caseid).intWindowMult(intSurface) = 1
                ' Setting Text raises TextChanged again, so the handler reruns and validates "1".
                sender.Text = 1
            End If
        Else
            'IF THE USER CLEARS THE WINDOW MULTIPLIER THEN THE VALUE IS AUTOMATICALLY SET TO "1"
            'This way the edit field will never be empty -- an empty string brings unnecessary code

            Cases(Caseid).intWindowMult(intSurface) = 1
            RunAdmitEngine(-999)
        End If
        pic3DView_Paint()

    End Sub

    Private Sub comboInfiltration_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles comboInfiltration.SelectionChanged
        'HANDLES CHANGES IN THE SELECTION OF THE INFILTRATION (TIGHTNESS) COMBO

        ' If appropriate, enables the ACH input field for the case and turns on its associated warning light

        Cases(Caseid).intTightness = sender.SelectedIndex

        ' Both inputs are disabled first, so only the manual choice (index 3) turns them back on.
        txtInfiltrationExp.IsEnabled = False
        scrollInfiltrationExp.IsEnabled = False
        If Cases(Caseid).intTightness >= 0 And Cases(Caseid).intTightness <= 2 Then
            warn_InfiltrationRateExp.isDone(True)
            ' Indexes 0 to 2 show a stored default rate and leave sngInfiltration untouched.
            txtInfiltrationExp.Text = sngDefaultInfiltration(Cases(Caseid).intTightness)
        ElseIf Cases(Caseid).intTightness = 3 Then
            warn_InfiltrationRateExp.isDone(True)
            scrollInfiltrationExp.IsEnabled = True
            txtInfiltrationExp.IsEnabled = True
            ' -999 marks "not set". When unset, the text box keeps whatever it showed last.
            If cases(caseid).sngInfiltration > -999 Then
                txtInfiltrationExp.Text = Cases(Caseid).sngInfiltration
            End If
        Else
            warn_InfiltrationRateExp.isDone(False)
            Cases(Caseid).sngInfiltration = -999
            txtInfiltrationExp.Text = ""
        End If

        'Calls admit engine to analyze effects

        If boolCaseFormLoaded Then RunAdmitEngine(-999)

    End Sub

    Private Sub comboVent_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles comboVent.SelectionChanged
        'HANDLES CHANGES IN THE SELECTION OF THE VENTILATION (RATE) COMBO

        ' If appropriate, enables the ACH input field for the case and turns on its associated warning light

        Cases(Caseid).intVent = sender.SelectedIndex

        txtVentExp.IsEnabled = False
        scrollVentExp.IsEnabled = False
        If Cases(Caseid).intVent >= 0 And Cases(Caseid).intVent <= 2 Then
            warn_VentRateExp.isDone(True)
            txtVentExp.Text = sngDefaultVent(Cases(Caseid).intVent)
        ElseIf Cases(Caseid).intVent = 3 Then
            warn_VentRateExp.isDone(True)
            scrollVentExp.IsEnabled = True
            txtVentExp.IsEnabled = True
            If Cases(Caseid).sngMaxVentRate > -999 Then
                txtVentExp.Text = Cases(Caseid).sngMaxVentRate
            End If
        Else
            warn_VentRateExp.isDone(False)
            Cases(Caseid).sngMaxVentRate = -999
            txtVentExp.Text = ""
        End If
        
        'Calls admit engine to analyze effects

        If boolCaseFormLoaded Then RunAdmitEngine(-999)

    End Sub

    Private Sub comboConstVent_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles comboConstVent.SelectionChanged
        'HANDLES CHANGES IN THE SELECTION OF THE CONSTANT VENTILATION (RATE) COMBO

        ' If appropriate, enables the ACH input field for the case and turns on its associated warning light

        Cases(Caseid).intVent = sender.SelectedIndex

        txtConstVent.IsEnabled = False
        scrollConstVent.IsEnabled = False
        ' The ventilation warning is marked done whatever is chosen here.
        warn_VentRateExp.isDone(True)
        If Cases(Caseid).intVent >= 0 And Cases(Caseid).intVent <= 2 Then
            warn_ConstVentRate.isDone(True)
            txtConstVent.Text = sngDefaultConstVent(Cases(Caseid).intVent)
        ElseIf Cases(Caseid).intVent = 3 Then
            warn_ConstVentRate.isDone(True)
            scrollConstVent.IsEnabled = True
            txtConstVent.IsEnabled = True
            If Cases(Caseid).sngMaxVentRate > -999 Then
                txtConstVent.Text = Cases(Caseid).sngMaxVentRate
            End If
        Else
            warn_ConstVentRate.isDone(False)
            Cases(Caseid).sngMaxVentRate = -999
            txtConstVent.Text = ""
        End If

        'Calls admit engine to analyze effects

        If boolCaseFormLoaded Then RunAdmitEngine(-999)

    End Sub

    Private Sub comboGains_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles comboOccupants.SelectionChanged, comboComputers.SelectionChanged, comboLights.SelectionChanged
        'HANDLES CHANGES IN THE SELECTION OF ANY OF THE GAIN COMBOS
        ' INCLUDING: COMPUTERS, LIGHTS AND OCCUPANTS

        Cases(Caseid).intGain(sender.Tag) = sender.SelectedIndex

        Select Case Convert.ToInt32(sender.Tag)
            Case 0
                'Computers
                txtComputersExp.IsEnabled = False
                scrollComputersExp.IsEnabled = False

            Case 1
                'Lights
                txtLightsExp.IsEnabled = False
                scrollLightsExp.IsEnabled = False

            Case 2
                'Occupants
                txtOccupantsExp.IsEnabled = False
                scrollOccupantsExp.IsEnabled = False
        End Select

        If (sender.SelectedIndex >= 0) And (sender.SelectedIndex <= 2) Then

            'IF GAIN IS LIGHT, COMPUTER OR OCCUPANT, TIE THE TEXT VALUE OF POWER TO  ASSOCIATED SLIDER/SCROLLBAR

            Select Case Convert.ToInt32(sender.Tag)
                Case 0
                    txtComputersExp.Text = sngDefaultGain(sender.Tag, Cases(Caseid).intGain(sender.Tag))
                Case 1
                    txtLightsExp.Text = sngDefaultGain(sender.Tag, Cases(Caseid).intGain(sender.Tag))

                Case 2
                    txtOccupantsExp.Text = sngDefaultGain(sender.Tag, Cases(Caseid).intGain(sender.Tag))
            End Select

        ElseIf sender.SelectedIndex = 3 Then

            'If Processes in comboBox are selected enable the power field to receive input letting the user manually enter the POWER value

            Select Case Convert.ToInt32(sender.Tag)
                Case 0
                    scrollComputersExp.IsEnabled = True
                    txtComputersExp.IsEnabled = True
                    If Cases(Caseid).sngGainPower(sender.Tag) > -999 Then txtComputersExp.Text = Cases(Caseid).sngGainPower(sender.Tag)

                Case 1
                    scrollLightsExp.IsEnabled = True
                    txtLightsExp.IsEnabled = True
                    If Cases(Caseid).sngGainPower(sender.Tag) > -999 Then txtLightsExp.Text = Cases(Caseid).sngGainPower(sender.Tag)
                Case 2
                    scrollOccupantsExp.IsEnabled = True
                    txtOccupantsExp.IsEnabled = True
                    If Cases(Caseid).sngGainPower(sender.Tag) > -999 Then txtOccupantsExp.Text = Cases(Caseid).sngGainPower(sender.Tag)
            End Select

        Else

            'If Cases are not selected, clear out the values of the user generated power, disable input field, and convert to nothing
            'nothing in convertGains is interpreted as 0 for POWER and NA for SENSIBLE HEAT in the calculations and display to the user
            Cases(Caseid).sngGainPower(sender.Tag) = -999

            Select Case Convert.ToInt32(sender.Tag)

                Case 0
                    warn_ComputersExp.isDone(False)
                    txtComputersExp.Text = ""

                Case 1
                    warn_LightsExp.isDone(False)
                    txtLightsExp.Text = ""

                Case 2
                    warn_OccupantsExp.isDone(False)
                    txtOccupantsExp.Text = ""
            End Select

        End If

        If boolCaseFormLoaded Then RunAdmitEngine(-999)

    End Sub

    Private Sub convertGain(Optional intTag As Integer = -999)
        'CONVERTS THE INPUT OF THE USER CHOICE AND PERCENT LOAD TO A GAIN VALUE (BTU/HR)

        'THIS FUNCTION DOES NOT DEPEND ON OTHER INPUTS IN THE SIDE PANEL
        'SINCE NO INTERACTIONS EXIST AMONG THESE INPUTS

        'INTTAG INTERPRETATION
        'IF INTTAG = -999 then ALL THREE COMBOS LEFT, CENTRE, RIGHT ARE SELECTED
        'ELSE SET INTTAG 0=COMPUTER 1=LIGHT 2=OCCUPANTS

        'THIS FUNCTION ONLY OUTPUTS THE CONVERSION TO THE MAIN WINDOW
        'THE USER INPUTS REMAIN UNCHANGED, FOR THE USER TO COMPARE TO OVERAL AVERAGE GAIN
        'CONSTANTS HAVE BEEN SELECTED (FROM RESEARCH) FOR THE VARIOUS PROCESSES, BASED ON GENERAL INTEREST

        'INTERNAL ARRAY KEEPS TRACK OF ALL THREE TYPES OF GAINS AND TOTAL GAIN TO DISPLAY TO FRONT
        'sngDisplayGain(0) is COMPUTERS
        'sngDisplayGain(1) is LIGHTS
        'sngDisplayGain(2) is OCCUPANTS

        If intTag = -999 Then
            'RUN WHOLE ENGINE

            'COMPUTERS
            If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngGainPower(0) > -999 Then
                ' Gain per unit area times floor area (depth times length). For example, 10 * 5 *
                ' 6 = 300, displayed as "0.30" after dividing by 1000.
                sngDisplayGain(0) = Cases(Caseid).sngGainPower(0) * Cases(Caseid).PDADepth * Cases(Caseid).PDALength
                txtDisplayComputersPower.Text = (sngDisplayGain(0) / 1000).ToString("#0.00")
            Else
                sngDisplayGain(0) = 0
                txtDisplayComputersPower.Text = "N/A"
            End If

            'LIGHTS
            If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngGainPower(1) > -999 Then
                sngDisplayGain(1) = Cases(Caseid).sngGainPower(1) * Cases(Caseid).PDADepth * Cases(Caseid).PDALength
                txtDisplayLightsPower.Text = (sngDisplayGain(1) / 1000).ToString("#0.00")
            Else
                sngDisplayGain(1) = 0
                txtDisplayLightsPower.Text = "N/A"
            End If

            'OCCUPANTS
            If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngGainPower(2) > -999 Then
                ' The occupant entry is a divisor: 120 / 10 * 5 * 6 = 360, shown as "0.36". An
                ' entry of 0 gives Infinity in Single arithmetic.
                sngDisplayGain(2) = Cases(Caseid).sngMetabolism / Cases(Caseid).sngGainPower(2) * Cases(Caseid).PDADepth * Cases(Caseid).PDALength
                txtDisplayOccupantsPower.Text = (sngDisplayGain(2) / 1000).ToString("#0.00")
            Else
                sngDisplayGain(2) = 0
                txtDisplayOccupantsPower.Text = "N/A"
            End If

        Else
            'RUN INDIVIDUAL ELEMENTS OF ENGINE

            Select Case intTag

                ' As in the full run, an unset gain (-999) or dimension shows N/A.
                Case 0
                    'COMPUTERS
                    If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngGainPower(intTag) > -999 Then
                        sngDisplayGain(0) = Cases(Caseid).sngGainPower(intTag) * Cases(Caseid).PDADepth * Cases(Caseid).PDALength
                        txtDisplayComputersPower.Text = (sngDisplayGain(0) / 1000).ToString("#0.00")
                    Else
                        sngDisplayGain(0) = 0
                        txtDisplayComputersPower.Text = "N/A"
                    End If

                Case 1
                    'LIGHTS
                    If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngGainPower(intTag) > -999 Then
                        sngDisplayGain(1) = Cases(Caseid).sngGainPower(intTag) * Cases(Caseid).PDADepth * Cases(Caseid).PDALength
                        txtDisplayLightsPower.Text = (sngDisplayGain(1) / 1000).ToString("#0.00")
                    Else
                        sngDisplayGain(1) = 0
                        txtDisplayLightsPower.Text = "N/A"
                    End If

                Case 2
                    'OCCUPANTS
                    If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngGainPower(intTag) > -999 Then
                        sngDisplayGain(2) = Cases(Caseid).sngMetabolism / Cases(Caseid).sngGainPower(intTag) * Cases(Caseid).PDADepth * Cases(Caseid).PDALength
                        txtDisplayOccupantsPower.Text = (sngDisplayGain(2) / 1000).ToString("#0.00")
                    Else
                        sngDisplayGain(2) = 0
                        txtDisplayOccupantsPower.Text = "N/A"
                    End If

            End Select

        End If

    End Sub

#End Region

#End Region

#Region "Transfer Function Methods"

    Private Sub Calc_Internal_PHIY(ByVal PHIYOriginal As Single, ByRef PHIYModified As Single, ByVal NLAYPASS As Long, ByVal CyclePASS As Single, ByVal RsoPASS As Single, ByVal RsiPASS As Single, ByVal ITypPASS As Long, ByVal IGapPASS() As Long, ByVal TPASS() As Single, ByVal CONPASS() As Single, ByVal RHOPASS() As Single, ByVal CPPASS() As Single, ByVal ResPASS() As Single)

        'THIS SUBROUTINE CONTAINS CODE TAKEN FROM THE ORIGINAL BASIC CODE.

        Dim NL2 As Long
        Dim NL3 As Long

        Dim I As Long
        Dim K As Long

        Dim NLAYER As Long
        Dim ITYPE As Long
        Dim TAU As Single
        Dim RSO As Single
        Dim RSI As Single

        Dim ADET(2, 2, 2) As Single
        Dim AINT(2, 2, 2) As Single


        Dim IGAP(22) As Long
        Dim TSAV(22) As Single
        Dim CON(22) As Single
        Dim RHO(22) As Single
        Dim CP(22) As Single
        Dim REO(22) As Single

        Const CONV As Single = 0.02 'PERTURBATION

        NLAYER = NLAYPASS
        TAU = CyclePASS
        RSO = RsoPASS
        RSI = RsiPASS
        ITYPE = ITypPASS

        ' Input arrays must have indexes up to 20. The local arrays run to 22, so NLAYER + 2 can
        ' be at most 22.
        For I = 1 To 20
            TSAV(I) = TPASS(I)
            IGAP(I) = IGapPASS(I)
            CON(I) = CONPASS(I)
            RHO(I) = RHOPASS(I)
            CP(I) = CPPASS(I)
            REO(I) = ResPASS(I)
        Next

        ' Layers move up one slot, going from the top down so no entry is overwritten before it is
        ' copied. This frees slot 1 for the inside surface. Only thickness is divided by 1000 (200
        ' becomes 0.2).
        For K = NLAYER To 1 Step -1
            TSAV(K + 1) = TSAV(K) / 1000
            CON(K + 1) = CON(K)
            RHO(K + 1) = RHO(K)
            CP(K + 1) = CP(K)
            IGAP(K + 1) = IGAP(K)
            REO(K + 1) = REO(K)
        Next

        NL2 = NLAYER + 2
        NL3 = NLAYER + 1

        ''''BEGIN PHIY INSERTION

        IGAP(1) = 1
        IGAP(NLAYER + 2) = 1

        ' Type 2 uses the inside resistance on both faces.
        If ITYPE = 2 Then RSO = RSI

        'NEWTON'S METHOD 
        Dim Y, YPRIME As Single
        Dim ERRTOT As Single
        Dim NEWTONCTR As Integer
        Dim CpCOPY, RESULT, RESULTX, RESULTY, RESULTZ As Single
        Dim TEMPI(22), CIT5(22), ZTC5(22), BMCOPY As Single

        NEWTONCTR = 0
        Y = PHIYOriginal

        'Loop until sufficiently close to solution
        ERRTOT = 1.0E+32
        For K = 1 To NLAYER + 1
            TEMPI(K) = TSAV(K)
        Next
        ' ERRTOT holds the Y from the previous pass, so the loop stops once a pass lowers Y by
        ' less than 0.01, including when Y rises. Starting ERRTOT at 1.0E+32 forces at least one
        ' pass.
        Do Until ERRTOT - Y < 0.01
            ERRTOT = Y
            NEWTONCTR = NEWTONCTR + 1
            ' Each pass thickens only the first real layer by CONV. TEMPI is a copy, so TSAV(2)
            ' keeps the original thickness for the final ratio.
            TEMPI(2) = TEMPI(2) + CONV

            Props(RSO, RSI, TAU, ITYPE, NLAYER, NL3, IGAP, TEMPI, CON, RHO, CP, REO, CIT5, ZTC5, BMCOPY)

            ' The product is accumulated from the inside surface, through the layers in order, to
            ' the outside surface. Matrix products depend on order, so the sequence must stay as
            ' is. The I = 1 call rebuilds AINT, which resets it on every pass.
            For I = 1 To NL2
                If I = 1 Then
                    'DMAT is the "D" in [A][B][C][D]
                    'This if loop contains code adopted from ADCAL3 that follows
                    '"IF(I.EQ.1) CALL DMAT(RSI,FXBDI)"
                    'This code is also similar to that contained in the "IF(I.EQ.NL2) THEN" loop
                    '[A][B][C][D] is the resultant matrix the program is trying to calculate
                    'It produces surface temperatures and conditions up to, and including, 
                    '  outdoor air temperature.

                    FormNonmassMatrix(RSI, AINT)

                ElseIf I < NL2 Then
                    'CMAT is the "C in [A][B][C][D]
                    If IGAP(I) = 0 Then
                        'C0MAT is the version of "C" used for solid layers of material
                        ADET(1, 1, 1) = Cosh(CIT5(I)) * Cos(CIT5(I))
                        ' The third index holds real and imaginary parts. Entries 1 and 2 are
                        ' cosh(x)cos(x) and sinh(x)sin(x), the two parts of cosh(x + ix).
                        ADET(1, 1, 2) = Sinh(CIT5(I)) * Sin(CIT5(I))
                        ADET(1, 2, 1) = (-TEMPI(I) / (CIT5(I) * CON(I) * 2.0!)) * (Sinh(CIT5(I)) * Cos(CIT5(I)) + Cosh(CIT5(I)) * Sin(CIT5(I)))
                        ADET(1, 2, 2) = (-TEMPI(I) / (CIT5(I) * CON(I) * 2.0!)) * (Cosh(CIT5(I)) * Sin(CIT5(I)) - Sinh(CIT5(I)) * Cos(CIT5(I)))
                        ADET(2, 1, 1) = (-CIT5(I) * CON(I) / TEMPI(I)) * (Sinh(CIT5(I)) * Cos(CIT5(I)) - Cosh(CIT5(I)) * Sin(CIT5(I)))
                        ADET(2, 1, 2) = (-CIT5(I) * CON(I) / TEMPI(I)) * (Cosh(CIT5(I)) * Sin(CIT5(I)) + Sinh(CIT5(I)) * Cos(CIT5(I)))
                        ' A solid layer gives equal diagonal terms.
                        ADET(2, 2, 1) = ADET(1, 1, 1)
                        ADET(2, 2, 2) = ADET(1, 1, 2)
                        MultiplyMatrices(ADET, AINT)
                    Else
                        'NC0MAT is the version of "C" used for unventilated airspaces (a.k.a. gaps between solid layers of matter)
                        FormNonmassMatrix(ZTC5(I), ADET)
                        MultiplyMatrices(ADET, AINT)
                    End If


                ElseIf I = NL2 Then
                    'DMAT is the "D" in [A][B][C][D]
                    FormNonmassMatrix(RSO, ADET)
                    MultiplyMatrices(ADET, AINT)
                End If

            Next

            'ADECS uses Gauss-Seidel method to calculate appropriate heat flows and
            '  surface temps given parameters

            ADECS(ITYPE, RSI, TAU, BMCOPY, AINT, CpCOPY, Y, YPRIME, RESULT, RESULTX, RESULTY, RESULTZ)
        Loop

        ' ERRTOT and TEMPI(2) - CONV both belong to the pass before the last one. For example, a
        ' starting thickness of 0.2 and three passes give TEMPI(2) = 0.26, so PHIYModified = 0.2 /
        ' 0.24 * ERRTOT.
        PHIYModified = TSAV(2) / (TEMPI(2) - CONV) * ERRTOT

        '''''END PHIY INSERTION

    End Sub

#End Region

End Class
