' Draws a 24-hour results chart on a WPF canvas and, for the admittance calculation, turns a
' layered construction into a chain of transfer matrices. The chart routine reads the case's
' hourly arrays and fits the temperature or load range to a rounded step. It then draws grid,
' axes, captions, legend and curves, and leaves the insufficient-data notice up unless every stage
' has finished. Typing an expert orientation rewrites the case's six surface orientations, reruns
' the engine and repaints both views. AdcalcVB shifts the caller's layer arrays up one slot so the
' two surface resistances sit at the ends, gets each layer's resistance and Xi from Props (ADRGAP
' for gaps), chains per-layer matrices through FormNonmassMatrix and MultiplyMatrices, then hands
' the product to ADECS.
Option Strict Off
Option Explicit On

Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Media
Imports System.Globalization
Imports System.Windows
Imports PDA.myCustomControl
Imports PDA.frmCaseUC
Imports System.Windows.Media.Effects

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "Private Sub pnlPDAResults_Paint()"
    ''' <summary>
    ''' Rebuilds the whole chart on every call; the panel's children are cleared first so repeated
    ''' paints never stack shapes.
    ''' </summary>
    Private Sub pnlPDAResults_Paint()
        '
        pnlPDAResults.Children.Clear()
        ' The visible notice and disabled spreadsheet button are the defaults; only the end of a
        ' full draw reverses them, so every early exit or failed condition leaves the notice up.
        txtInsufDataForPlotResults.Visibility = Visibility.Visible
        cmdSSheet.IsEnabled = False
        '
        If warn_ExpSiteData.getDone And warn_ExpBuildingData.getDone And warn_ExpVent.getDone And
         warn_ExpGains.getDone And warn_ExpSurfaceProps.getDone And warn_Advanced.getDone Then '
            If OKtoPlot Then
                ' Mode 2 plots temperatures; mode 1 plots loads and also needs the plant stage
                ' finished.
                If Cases(Caseid).sngCalcMode = 2 Or (Cases(Caseid).sngCalcMode = 1 And warn_ExpPlant.getDone) Then
                    Dim i, j, Step1, numsteps As Double
                    Dim magnitude As Integer
                    Dim residual As Double
                    Dim niceNumber As Integer
                    Dim ExtData(23), InData(23) As Double
                    Dim sYAxisLabel As String
                    Dim z As Double
                    Dim hours As Double
                    Dim InPoints, ExtPoints As System.Drawing.PointF()
                    Dim TextFT As FormattedText
                    Dim textWidth As Double
                    Dim setY As Double
                    ReDim ExtPoints(24)
                    ReDim InPoints(24)
                    '
                    ChartWidth = pnlPDAResults.ActualWidth
                    ChartHeight = pnlPDAResults.ActualHeight
                    ' The sorted copies are used only to find the extremes at index 0 and 23; the
                    ' case arrays keep hour order for plotting.
                    Array.Copy(Cases(Caseid).myTEXTout, ExtData, 24)
                    Array.Copy(Cases(Caseid).myTAIRSSWout, InData, 24)
                    Array.Sort(ExtData)
                    Array.Sort(InData)
                    '
                    If cbCaseAutoscale.IsChecked Then
                        ' Autoscale example: data from 10 to 30 pads to 8 and 32.2 (the top pad
                        ' uses the already lowered minimum), giving Step1 2.42, magnitude 1,
                        ' residual 2.42 and niceNumber 5, so the axis runs 5 to 35 in steps of 5.
                        minTemp = Math.Min(ExtData(0), InData(0))
                        maxTemp = Math.Max(ExtData(23), InData(23))
                        minTemp -= (maxTemp - minTemp) * 0.1
                        maxTemp += (maxTemp - minTemp) * 0.1
                        ' divide this range into 10 steps
                        Step1 = (maxTemp - minTemp) / 10

                        ' convert this step range into a form suitable for scaling to nice
                        ' human numbers
                        magnitude = CInt(System.Math.Pow(10, Math.Floor(Math.Log10(Step1))))
                        ' check for zero (try to prevent run-time error)
                        If magnitude = 0 Then
                            ' For any Step1 below 1 the power of ten is at most 0.1, which CInt
                            ' rounds to 0, so the step falls back to 1.
                            niceNumber = 1
                        Else
                            residual = Step1 / magnitude ' always come out in range 1..9.9999
                            ' check if the step size is a "nice" humanised number
                            If residual > 5 Then
                                niceNumber = 10 * magnitude
                            ElseIf residual > 2 Then
                                niceNumber = 5 * magnitude
                            ElseIf residual > 1 Then
                                niceNumber = 2 * magnitude
                            Else
                                niceNumber = magnitude
                            End If
                        End If

                        ' round the minimum value down to the next marker
                        minTemp = niceNumber * Math.Floor(minTemp / niceNumber)
                        ' round the maximum value up to the next marker
                        maxTemp = niceNumber * Math.Ceiling(maxTemp / niceNumber)
                        ' i and j are the first and last gridline values used by the loop below.
                        i = minTemp
                        j = maxTemp
                        txtCaseMinY1.Text = FormatSF(i, 3)
                        txtCaseMaxY1.Text = FormatSF(j, 3)
                    Else
                        ' Limits that are not numbers, or whose max is not above min, leave the plot
                        ' empty behind the insufficient-data notice.
                        If Not AxisLimitsValid(txtCaseMinY1, txtCaseMaxY1) Then Exit Sub
                        ' In manual mode the typed minimum is kept exactly; only the top gridline
                        ' is snapped to a multiple of the step.
                        minTemp = Convert.ToDouble(txtCaseMinY1.Text)
                        maxTemp = Convert.ToDouble(txtCaseMaxY1.Text)
                        ' divide this range into 10 steps
                        Step1 = (maxTemp - minTemp) / 10
                        magnitude = CInt(System.Math.Pow(10, Math.Floor(Math.Log10(Step1))))
                        ' check for zero (try to prevent run-time error)
                        If magnitude = 0 Then
                            niceNumber = 1
                        Else
                            residual = Step1 / magnitude ' always come out in range 1..9.9999
                            ' check if the step size is a "nice" humanised number
                            If residual > 5 Then
                                niceNumber = 10 * magnitude
                            ElseIf residual > 2 Then
                                niceNumber = 5 * magnitude
                            ElseIf residual > 1 Then
                                niceNumber = 2 * magnitude
                            Else
                                niceNumber = magnitude
                            End If
                        End If
                        i = minTemp
                        ' round the maximum value up to the next marker
                        If (niceNumber * Math.Floor(maxTemp / niceNumber)) < maxTemp Then
                            j = niceNumber * Math.Floor(maxTemp / niceNumber)
                        Else
                            j = niceNumber * Math.Ceiling(maxTemp / niceNumber)
                        End If
                    End If
                    numsteps = (j - i) / niceNumber + 1

                    For z = i To j Step niceNumber
                        ' Converts a value to a pixel height above the origin by its fraction of
                        ' the min-max range; lines and labels subtract it because screen y grows
                        ' downward.
                        setY = ((z - minTemp) * PlotHeight) / (maxTemp - minTemp)
                        Call drawline(pnlPDAResults, PlotOriginXPos, PlotOriginYPos - Convert.ToInt32(setY), PlotOriginXPos + PlotWidth, PlotOriginYPos - Convert.ToInt32(setY), System.Windows.Media.Colors.LightGray, 1)
                        Call addsometext(pnlPDAResults, Convert.ToString(z), ChartWidth - PlotOriginXPos + 5, PlotOriginYPos - shpOffset - Convert.ToInt32(setY), System.Windows.Media.Colors.Black, 2)
                    Next
                    ' drawing the hours vertical lines
                    For k As Integer = 1 To 24
                        ' Hour k's gridline sits at k/24 of the plot width; labels shift left 3 px
                        ' for one digit and 6 px for two so they sit roughly under their line.
                        hours = k * PlotWidth / 24
                        Call drawline(pnlPDAResults, PlotOriginXPos + Convert.ToInt32(hours), PlotOriginYPos, PlotOriginXPos + Convert.ToInt32(hours), PlotOriginYPos - PlotHeight, System.Windows.Media.Colors.LightGray, 1)
                        If k < 10 Then
                            Call addsometext(pnlPDAResults, Convert.ToString(k), PlotOriginXPos + Convert.ToInt32(hours) - 3, PlotOriginYPos, System.Windows.Media.Colors.Black, 0)
                        Else
                            Call addsometext(pnlPDAResults, Convert.ToString(k), PlotOriginXPos + Convert.ToInt32(hours) - 6, PlotOriginYPos, System.Windows.Media.Colors.Black, 0)
                        End If
                    Next
                    For k As Integer = 1 To 24
                        ' Point k holds hour k-1's value at x = k/24 of the width, so the 24
                        ' hourly values fill points 1 to 24.
                        ExtPoints(k).X = PlotOriginXPos + (PlotWidth * k / 24)
                        ExtPoints(k).Y = PlotOriginYPos - ((Cases(Caseid).myTEXTout(k - 1)) - minTemp) * PlotHeight / (maxTemp - minTemp)
                        InPoints(k).X = PlotOriginXPos + (PlotWidth * k / 24)
                        InPoints(k).Y = PlotOriginYPos - ((Cases(Caseid).myTAIRSSWout(k - 1)) - minTemp) * PlotHeight / (maxTemp - minTemp)
                    Next
                    ' determine if zero line is showing
                    If maxTemp < 0 Then
                        ' 100% outside
                        setY = (PlotOriginYPos - PlotHeight)
                    ElseIf minTemp > 0 Then
                        ' 100% inside
                        setY = PlotOriginYPos
                    Else
                        ' Zero line for the load curve: clamped to the top edge when all values
                        ' are negative, to the bottom edge when all are positive, otherwise placed
                        ' where 0 falls; e.g. a range of -100 to 300 puts it a quarter of the plot
                        ' height above the origin.
                        setY = PlotOriginYPos - ((0 - minTemp) * PlotHeight / (maxTemp - minTemp))
                    End If
                    ' assigning start points for each line
                    ExtPoints(0).X = PlotOriginXPos
                    ' Point 0 at the left edge reuses the last hour's value, so each curve starts
                    ' where the daily cycle ends and spans all 25 points.
                    ExtPoints(0).Y = PlotOriginYPos - ((Cases(Caseid).myTEXTout(24 - 1)) - minTemp) * PlotHeight / (maxTemp - minTemp)
                    InPoints(0).X = PlotOriginXPos
                    InPoints(0).Y = PlotOriginYPos - ((Cases(Caseid).myTAIRSSWout(24 - 1)) - minTemp) * PlotHeight / (maxTemp - minTemp)
                    ' drawing the actual axes. X-Axis first
                    Call drawline(pnlPDAResults, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos + PlotWidth, PlotOriginYPos, System.Windows.Media.Colors.Black, 2)
                    ' Y-Axis last
                    Call drawline(pnlPDAResults, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos, PlotOriginYPos - PlotHeight, System.Windows.Media.Colors.Black, 2)
                    'X axis caption
                    sYAxisLabel = "Hour of Day"
                    Call addsometext(pnlPDAResults, sYAxisLabel, PlotOriginXPos + (PlotWidth / 2) - 20, PlotOriginYPos + 20, System.Windows.Media.Colors.Black, 0)

                    'Y axis caption depending on calculation mode
                    If Cases(Caseid).sngCalcMode = 2 Then
                        sYAxisLabel = "Temperature (°C)"
                        ' The caption is measured in the same font and size so that its rotated
                        ' form can be centred on the plot height.
                        TextFT = New FormattedText(sYAxisLabel,
                                                  CultureInfo.GetCultureInfo("en-us"),
                                                  FlowDirection.LeftToRight,
                                                  New Typeface("Tahoma"),
                                                  11, Brushes.Black)
                        textWidth = TextFT.Width

                        Call addsometext(pnlPDAResults, "Operative Temp", PlotOriginXPos + 150, 10, inColor, 0)
                    Else
                        sYAxisLabel = "Cooling/Heating Load (W)"
                        TextFT = New FormattedText(sYAxisLabel,
                                                  CultureInfo.GetCultureInfo("en-us"),
                                                  FlowDirection.LeftToRight,
                                                  New Typeface("Tahoma"),
                                                  11, Brushes.Black)
                        textWidth = TextFT.Width

                        Call addsometext(pnlPDAResults, "Cooling negative", PlotOriginXPos + 150, 10, System.Windows.Media.Colors.Blue, 0)
                        Call addsometext(pnlPDAResults, "Heating positve", PlotOriginXPos + 250, 10, System.Windows.Media.Colors.Red, 0)
                    End If

                    ' The anchor is placed half the measured text width below mid-height so the
                    ' label, turned by -90 degrees, is centred against the Y axis.
                    Call addTextRotated(pnlPDAResults, sYAxisLabel, PlotOriginXPos - 40, PlotOriginYPos - (PlotHeight / 2) + (textWidth / 2), System.Windows.Media.Colors.Black, -90)
                    'legends
                    If Cases(Caseid).sngCalcMode = 2 Then
                        ' The short coloured strokes beside each caption act as legend keys.
                        Call addsometext(pnlPDAResults, "External Temp", PlotOriginXPos + 280, 10, extColor, 0)
                        Call drawline(pnlPDAResults, PlotOriginXPos + 120, 17, PlotOriginXPos + 145, 17, inColor, 2)
                        Call drawline(pnlPDAResults, PlotOriginXPos + 250, 17, PlotOriginXPos + 275, 17, extColor, 2)
                        ' draw the exterior data next
                        Call plotDataNoOverflow(pnlPDAResults, ExtPoints, extColor, PlotOriginYPos - PlotHeight, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos + PlotWidth, 0, 0)
                        ' draw interior data
                        Call plotDataNoOverflow(pnlPDAResults, InPoints, inColor, PlotOriginYPos - PlotHeight, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos + PlotWidth, 0, 0)
                    Else
                        ' In load mode only the myTAIRSSWout curve is drawn, with flag 1 and the
                        ' zero-line position; in both modes the plot rectangle's top, left, bottom
                        ' and right edges are passed as bounds.
                        Call plotDataNoOverflow(pnlPDAResults, InPoints, System.Windows.Media.Colors.Blue, PlotOriginYPos - PlotHeight, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos + PlotWidth, 1, setY)
                    End If
                    ' Reached only after every drawing step has run.
                    txtInsufDataForPlotResults.Visibility = Visibility.Hidden
                    cmdSSheet.IsEnabled = True
                End If
            End If

        Else
            ' With any stage unfinished, all 24 hourly results are set to -999, the same marker
            ' used for unset orientations.
            For i As Integer = 0 To 23
                Cases(Caseid).myTAIRSSWout(i) = -999
            Next i
        End If  'conditions for warning display
    End Sub


#End Region

#Region "Handles building orientation entry for experts"

    ''' <summary>
    ''' Each edit first invalidates the orientation stage and sets all six surface orientations to
    ''' -999, so an empty or non-numeric entry leaves them marked unset.
    ''' </summary>
    Private Sub txtPDAOrientationExp_TextChanged(sender As Object, e As System.Windows.Controls.TextChangedEventArgs) Handles txtPDAOrientationExp.TextChanged
        Dim i As Integer
        ' Clear out current orientation values
        warn_orientExp.isDone(False)
        For i = 0 To 5
            Cases(Caseid).PDAOrientation(i) = -999
        Next
        If Not txtPDAOrientationExp.Text = "" Then
            If IsNumeric(txtPDAOrientationExp.Text) Then
                ' Keeps the slider in step with the typed value.
                trackPDAOrientationExp.Value = CDbl(txtPDAOrientationExp.Text)
                warn_orientExp.isDone(True)
                Cases(Caseid).PDAOrientation(0) = Convert.ToSingle(txtPDAOrientationExp.Text)
                ' The other three walls are the entered bearing turned by 90, 180 and 270 degrees
                ' and wrapped by Mod 360; e.g. 300 gives 30, 120 and 210.
                Cases(Caseid).PDAOrientation(1) = (Cases(Caseid).PDAOrientation(0) + 90) Mod 360
                Cases(Caseid).PDAOrientation(2) = (Cases(Caseid).PDAOrientation(0) + 180) Mod 360
                Cases(Caseid).PDAOrientation(3) = (Cases(Caseid).PDAOrientation(0) + 270) Mod 360
                ' now assign horizontals (surfaces 4 and 5)
                Cases(Caseid).PDAOrientation(4) = 90
                ' Surfaces 4 and 5 are the horizontals and get a fixed 90.
                Cases(Caseid).PDAOrientation(5) = 90
                ' The engine reruns only after all six orientations are set.
                RunAdmitEngine(-999)
            Else
                ' Non-numeric text shows an error; an empty box raises no message, and the
                ' orientations stay at -999.
                MsgBox("Please enter a valid building orientation", MsgBoxStyle.Critical, "Error")
            End If

        End If
        ' Both views repaint on every edit, valid or not.
        pic3DView_Paint()
        pnlPDAResults_Paint()
    End Sub

#End Region

#Region "Supporting Calculation Procedures"

    ''' <summary>
    ''' Caller arrays are 1-based over at most 20 layers; on return UWAL comes from Props, y, F, SF,
    ''' their phases and ArealHeatCapacity come from ADECS, and RLAYPASS holds each layer's
    ''' resistance in the caller's numbering.
    ''' </summary>
    Private Sub AdcalcVB(NLAYPASS As Long, CyclePASS As Single, RsoPASS As Single, RsiPASS As Single,
                         ITypPASS As Long, IGapPASS() As Long, TPASS() As Single, CONPASS() As Single,
                         RHOPASS() As Single, CPPASS() As Single, ResPASS() As Single, ByRef y As Single,
                         ByRef PHIY As Single, ByRef F As Single, ByRef PHIF As Single, ByRef SF As Single,
                         ByRef PHISF As Single, ByRef UWAL As Single, ByRef ArealHeatCapacity As Single,
                         RLAYPASS() As Single)
        ' Sized 0 to 22 so that 20 layers still fit after the one-slot shift, with room for the
        ' closing surface slot.
        Dim CD(22) As Long
        Dim T1(22), CON1(22), RHO1(22), CP1(22), RES1(22) As Single
        'real layer thickness, rho*cv, lay-side R, for massive layers
        Dim Xi(22), RD(22) As Single
        ' Index order is row, column, then 1 for the real and 2 for the imaginary part; index 0 is
        ' never used.
        Dim ZEL(2, 2, 2) As Single             'accumulated Z matrix
        Dim ZELP(2, 2, 2) As Single           'current layer matrix
        Dim NL As Long
        Dim I As Long, J As Long, L1 As Long, L2 As Long, NCAP As Long
        Dim Cycle As Single
        Dim ROUT As Single, RIN As Single
        Dim ITYP As Long, ICOUNT As Long
        ' Initialized the arrays
        For J = 1 To 20
            ' Only indices 1 to 20 are copied, so each input array needs at least 21 elements.
            T1(J) = TPASS(J)
            CD(J) = IGapPASS(J)
            CON1(J) = CONPASS(J)
            RHO1(J) = RHOPASS(J)
            CP1(J) = CPPASS(J)
            RES1(J) = ResPASS(J)
        Next J

        NL = NLAYPASS
        Cycle = CyclePASS
        ROUT = RsoPASS
        RIN = RsiPASS
        ITYP = ITypPASS
        '
        For I = NL To 1 Step -1
            T1(I + 1) = T1(I) / 1000
            CON1(I + 1) = CON1(I)
            RHO1(I + 1) = RHO1(I)
            CP1(I + 1) = CP1(I)
            CD(I + 1) = CD(I)
            RES1(I + 1) = RES1(I)
        Next I
        ' Slot 1 now stands for the inside surface, slots 2 to NL+1 for the layers and NL+2 for
        ' the outside surface; NCAP slots are chained, and Props scans up to ICOUNT.
        NCAP = NL + 2
        ICOUNT = NL + 1
        ' Both surface slots are coded as non-massive.
        CD(1) = 1
        CD(NL + 2) = 1
        If ITYP = 2 Then
            ' With ITYP 2 both faces use the inside surface resistance.
            ROUT = RIN
        End If

        ' CALCULATES Uw
        Call Props(ROUT, RIN, Cycle, ITYP, NL, ICOUNT, CD,
                              T1, CON1, RHO1, CP1, RES1, Xi, RD, UWAL)
        '
        For L2 = 1 To NCAP
            '
            If L2 = 1 Then
                ' calculation of inside nonmass material matrix
                Call FormNonmassMatrix(RIN, ZEL)

            ElseIf L2 < NCAP Then
                ' calculation of each massive layer matrix
                If CD(L2) = 0 Then
                    ' A massive layer gets a complex 2x2 matrix built from hyperbolic and circular
                    ' functions of Xi, with thickness and conductivity scaling the off-diagonal
                    ' terms.
                    ZELP(1, 1, 1) = CSng(Math.Cosh(Xi(L2)) * Math.Cos(Xi(L2)))
                    ZELP(1, 1, 2) = CSng(Math.Sinh(Xi(L2)) * Math.Sin(Xi(L2)))
                    ZELP(1, 2, 1) = CSng(-T1(L2) / (Xi(L2) * CON1(L2) * 2) * (Math.Sinh(Xi(L2)) * Math.Cos(Xi(L2)) + Math.Cosh(Xi(L2)) * Math.Sin(Xi(L2))))
                    ZELP(1, 2, 2) = CSng(-T1(L2) / (Xi(L2) * CON1(L2) * 2) * (Math.Cosh(Xi(L2)) * Math.Sin(Xi(L2)) - Math.Sinh(Xi(L2)) * Math.Cos(Xi(L2))))
                    ZELP(2, 1, 1) = CSng(-Xi(L2) * CON1(L2) / T1(L2) * (Math.Sinh(Xi(L2)) * Math.Cos(Xi(L2)) - Math.Cosh(Xi(L2)) * Math.Sin(Xi(L2))))
                    ZELP(2, 1, 2) = CSng(-Xi(L2) * CON1(L2) / T1(L2) * (Math.Cosh(Xi(L2)) * Math.Sin(Xi(L2)) + Math.Sinh(Xi(L2)) * Math.Cos(Xi(L2))))
                    ' The two diagonal entries are equal.
                    ZELP(2, 2, 1) = ZELP(1, 1, 1)
                    ZELP(2, 2, 2) = ZELP(1, 1, 2)
                    Call MultiplyMatrices(ZELP, ZEL)
                Else
                    ' calculation of NO-Mass material matrix
                    Call FormNonmassMatrix(RD(L2), ZELP)      ' multiply with previous ZEL
                    ' Gap and resistance-only layers use the pure-resistance matrix instead, with
                    ' RD set by ADRGAP.
                    Call MultiplyMatrices(ZELP, ZEL)     ' matrix=vector*matrix
                End If
            ElseIf L2 = NCAP Then  ' outside nonmass layer
                ' ZELP is reused for the outside surface.
                Call FormNonmassMatrix(ROUT, ZELP)     ' form a noss matrix with outside value
                Call MultiplyMatrices(ZELP, ZEL)     ' multiply with previous ZEL
            End If
        Next L2


        ' ZEL now combines the inside surface, every layer and the outside surface.
        Call ADECS(ITYP, RIN, Cycle, UWAL, ZEL, y, PHIY, F, PHIF, SF, PHISF, ArealHeatCapacity)
        For L1 = 1 To NL
            ' Shifts resistances back down one slot to the caller's layer numbering.
            RLAYPASS(L1) = RD(L1 + 1)
        Next L1

    End Sub

    ''' <summary>
    ''' Total resistance starts from both surface resistances and adds each layer's; UWAL is its
    ''' reciprocal, e.g. 0.04 + 0.13 + 0.1 gives R 0.27 and UWAL about 3.70.
    ''' </summary>
    Private Sub Props(RSO As Single, RSI As Single, cycle As Single, ITYP As Long, NLAY As Long, NMax As Long, IGAP() As Long, T() As Single, CON() As Single, RHO() As Single, CP() As Single, Res() As Single, Xi() As Single, RLAY() As Single, ByRef UWAL As Single)
        'RLAY is the array returning the lay-side layer resistances
        Dim R As Single, I As Long
        '
        R = RSO + RSI
        ' Starts at 2 because, after AdcalcVB's shift, slot 1 is the inside surface.
        For I = 2 To NMax
            '
            If IGAP(I) = 0 Then
                ' if no air gap calculates massive layer properties
                RLAY(I) = T(I) / CON(I)
                ' Xi is thickness times sqrt(pi*rho*cp/(con*P)), with P = 86400/cycle seconds;
                ' e.g. T 0.1, con 1, rho 2000, cp 1000 and cycle 1 give Xi about 0.853. Gap layers
                ' leave Xi untouched.
                Xi(I) = CSng(T(I) * Math.Sqrt(Math.PI * RHO(I) * CP(I) / (CON(I) * 24 * 3600 / cycle)))
            Else
                ' for a material with air gap calculates nonmassive layer properties
                Call ADRGAP(RLAY(I), IGAP(I), ITYP, Res(I), T(I))
            End If
            R += RLAY(I)
        Next I
        '
        UWAL = 1 / R
    End Sub

    ''' <summary>
    ''' Unrecognised IGAP codes keep the default 0.18, and so do thicknesses of 0.025 or more with
    ''' code 1.
    ''' </summary>
    Private Sub ADRGAP(ByRef RLAY As Single, ByRef IGAP As Long, ByRef ITYP As Long, ByRef Res As Single, ByRef T As Single)
        'RLAY is the returned value of layer's lay-side resistance
        'IGAP is the airgap code
        'ITYP is the emissivity code
        'Res is the inputted R value for layer of type=3
        'T is the thickness of the layer
        Dim TEFF As Single
        '
        RLAY = 0.18F  ' this is the defaul value
        '
        If IGAP = 3 Then
            ' R value given, named R-value
            RLAY = Res
        ElseIf IGAP = 1 Then
            '   thickness given, limit applies
            If T < 0.005 Then
                ' Code 1 interpolates linearly through (0, 0), (0.005, 0.11), (0.007, 0.13),
                ' (0.01, 0.15), (0.015, 0.17) and (0.025, 0.18), so RLAY is continuous; e.g. T
                ' 0.012 gives 0.158.
                RLAY = CSng(T * 0.11 / 0.005)
            ElseIf T < 0.007 Then
                RLAY = CSng(0.11 + (T - 0.005) * 0.02 / 0.002)
            ElseIf T < 0.01 Then
                RLAY = CSng(0.13 + (T - 0.007) * 0.02 / 0.003)
            ElseIf T < 0.015 Then
                RLAY = CSng(0.15 + (T - 0.01) * 0.02 / 0.005)
            ElseIf T < 0.025 Then
                RLAY = CSng(0.17 + (T - 0.015) * 0.01 / 0.01)
            End If
        ElseIf IGAP = 2 Then
            ' thin air gap
            If 0.025 / T > 1.3904 Then
                ' Code 2 uses TEFF = max(0.025/T, 1.3904), so from T of about 0.018 upward RLAY
                ' stays near 0.44; e.g. T 0.01 gives TEFF 2.5 and RLAY about 0.296.
                TEFF = CSng(0.025 / T)
                RLAY = CSng(1.0 / (TEFF + 0.882))
            Else
                TEFF = 1.3904F
                RLAY = CSng(1.0 / (TEFF + 0.882))
            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds a pure-resistance transfer matrix: the real part is the identity with -R in row 1,
    ''' column 2, and every imaginary part is zero. ZEL is late-bound, so it must be a 3-D array
    ''' accepting indices 1 to 2.
    ''' </summary>
    Private Sub FormNonmassMatrix(ByVal R As Single, ByRef ZEL As System.Array)
        ZEL(1, 1, 1) = 1
        ZEL(1, 1, 2) = 0
        ZEL(1, 2, 1) = -R
        ZEL(1, 2, 2) = 0
        ZEL(2, 1, 1) = 0
        ZEL(2, 1, 2) = 0
        ZEL(2, 2, 1) = 1
        ZEL(2, 2, 2) = 0
    End Sub

#End Region
End Class
