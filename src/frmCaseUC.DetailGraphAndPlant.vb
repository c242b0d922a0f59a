' Draws 24-hour line charts of a case's results onto WPF panels, and keeps the calculation mode
' and plant inputs in step with the stored case. When the third tab is selected,
' TabControl1_SelectionChanged clears both result panels. If the relevant warn_ flags report done,
' it fills hour-by-series arrays and passes them to DetailGraph. DetailGraph picks the Y scale,
' draws gridlines, labels and series, and returns the bounds it used through ByRef arguments,
' which the caller writes into the min/max boxes. The plant handlers validate text, store the
' value in Cases(Caseid), set the matching warn_ flag, call RunAdmitEngine(-999) and then
' pnlPDAResults_Paint; an empty box stores -999. RestoreStatusBar resets the main window's status
' bar when the pointer leaves any listed control.
Imports System
Imports System.Math
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Collections.Generic

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' One MouseLeave handler shared by every control listed, so whatever hint a control put on the
    ''' status bar is replaced by the same default text.
    ''' </summary>
    Private Sub RestoreStatusBar(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles rbModeTemp.MouseLeave, rbModeCool.MouseLeave,
                                                        cmbClimateDataExp.MouseLeave, cmdNewLocation.MouseLeave, txtLatitudeExp.MouseLeave, txtAltitudeExp.MouseLeave, txtGroundTempExp.MouseLeave,
                                                        cmbMonthExp.MouseLeave, rbTypical.MouseLeave, rbWarm.MouseLeave,
                                                        txtMaxDryBulbExp.MouseLeave, txtMinDryBulbExp.MouseLeave, txtTimeMaxDryBulbExp.MouseLeave, txtTimeMinDryBulbExp.MouseLeave, txtClimateChange.MouseLeave,
                                                        txtPDALengthExp.MouseLeave, txtPDADepthExp.MouseLeave, txtPDAHeightExp.MouseLeave, txtPDAOrientationExp.MouseLeave,
                                                        comboOccupants.MouseLeave, txtOccupantsExp.MouseLeave, txtOccupantsOnExp.MouseLeave, txtOccupantsOffExp.MouseLeave,
                                                        comboComputers.MouseLeave, txtComputersExp.MouseLeave, txtComputersOnExp.MouseLeave, txtComputersOffExp.MouseLeave,
                                                        comboLights.MouseLeave, txtLightsExp.MouseLeave, txtLightsOnExp.MouseLeave, txtLightsOffExp.MouseLeave,
                                                        comboInfiltration.MouseLeave, txtInfiltrationExp.MouseLeave,
                                                        comboVent.MouseLeave, txtVentExp.MouseLeave, txtVentOnExp.MouseLeave, txtVentOffExp.MouseLeave,
                                                        comboConstVent.MouseLeave, txtConstVent.MouseLeave,
                                                        comboSurfaceExp.MouseLeave, rbInternalExp.MouseLeave, rbExternalExp.MouseLeave, comboSurfaceConstruction.MouseLeave,
                                                        btnCopyMaterial.MouseLeave, btnCopyIntMaterial.MouseLeave, btnCopyExtMaterial.MouseLeave,
                                                        cbContainsWindowExp.MouseLeave, txtWindowLengthExp.MouseLeave, txtWindowHeightExp.MouseLeave, txtWindowMultiplier.MouseLeave,
                                                        comboGlazingTypeExp.MouseLeave, lblUVAL1Exp.MouseLeave, lblgVAL1Exp.MouseLeave,
                                                        txtLeftFinDepthExp.MouseLeave, txtLeftFinDistExp.MouseLeave, txtRightFinDepthExp.MouseLeave, txtRightFinDistExp.MouseLeave,
                                                        txtOverhangDepthExp.MouseLeave, txtOverhangDistExp.MouseLeave, txtSillDepthExp.MouseLeave, txtSillDistExp.MouseLeave,
                                                        cmbBlindExp.MouseLeave, rbBlindInternalExp.MouseLeave, rbBlindExternalExp.MouseLeave,
                                                        comboBlindLevel.MouseLeave, txtBlindLevelExp.MouseLeave, txtBlindAngleExp.MouseLeave, txtBlindWidthExp.MouseLeave, txtBlindSpacingExp.MouseLeave,
                                                        txtPlantSetPoint.MouseLeave, txtPlantOnExp.MouseLeave, txtPlantOffExp.MouseLeave, comboPlantTypeExp.MouseLeave, txtPlantPcgRad.MouseLeave,
                                                        comboConstruction.MouseLeave, cmdNewConstruction.MouseLeave, rbLayerConstruction.MouseLeave, rbUYConstruction.MouseLeave,
                                                        DGWallMaterialExp.MouseLeave, cmdMatdB.MouseLeave, lblUVAlExp.MouseLeave, lblYVAlExp.MouseLeave,
                                                        rbConstructionInternal.MouseLeave, rbConstructionExternal.MouseLeave, rbConstructionWall.MouseLeave, rbConstructionCeiling.MouseLeave,
                                                        pnlLoadResults.MouseLeave, cbLoadAutoscale.MouseLeave, txtLoadMinY1.MouseLeave, txtLoadMaxY1.MouseLeave,
                                                        pnlFluxResults.MouseLeave, cbFluxAutoscale.MouseLeave, txtFluxMinY1.MouseLeave, txtFluxMaxY1.MouseLeave,
                                                        txtOccupantPower.MouseLeave, txtGroundReflectanceExp.MouseLeave,
                                                        txtIntSurfResVert.MouseLeave, txtIntSurfResHoriz.MouseLeave, txtExtSurfResVert.MouseLeave, txtExtSurfResHoriz.MouseLeave,
                                                        cmbTurbidityExp.MouseLeave, txtPcgRad.MouseLeave, txtFreshAirExp.MouseLeave, cmdRestoreDefaults.MouseLeave, btnResetView.MouseLeave,
                                                        Button1.MouseLeave, mainViewport.MouseLeave, cmdSSheet.MouseLeave, chkMatDraw.MouseLeave, chkDimDraw.MouseLeave,
                                                        pnlPDAResults.MouseLeave, cbCaseAutoscale.MouseLeave, txtCaseMinY1.MouseLeave, txtCaseMaxY1.MouseLeave

        Dim myWinName As String = GetType(Window1).Name
        ' The main window is found by comparing type names across the open windows; FirstOrDefault
        ' gives Nothing when none matches, which the next check handles by doing nothing.
        Dim mainWindow As Window1 = Application.Current.Windows.Cast(Of Object).Where(Function(w) w.GetType.Name = myWinName).Select(Function(w) w).FirstOrDefault
        If Not IsNothing(mainWindow) Then
            ' The status bar image is dimmed to 0.2 opacity rather than hidden.
            mainWindow.PDAStatusBarImage.Opacity = 0.2
            mainWindow.PDAStatusBar.Text = "Press F1 for help."
        End If
    End Sub
    '-------------------------------------------------------------------------

    Private Sub DetailGraph(ByRef mypanel As System.Windows.Controls.Panel,
                            ByRef minYaxis1 As Double, ByRef maxYaxis1 As Double, ByRef myAutoscale As Boolean,
                            ByRef intNoSeries1 As Integer, ByRef array1toplot As Object, ByRef series1Ylabel As String, Optional ByVal series1labels As Object = "",
                            Optional ByRef intNoSeries2 As Integer = 0, Optional ByRef array2toplot As Object = Nothing, Optional ByRef series2Ylabel As String = "")
        ' Plots up to two sets of series against hour 1 to 24. array1toplot and array2toplot are
        ' indexed (hour 0 to 23, series). minYaxis1 and maxYaxis1 are ByRef, so the bounds chosen
        ' here go back to the caller. intNoSeries1 must be at least 1, because the sorted buffer's
        ' first and last entries are read. When array2toplot is Nothing, intNoSeries2 may stay 0,
        ' which leaves the second-set buffers empty.
        Dim myLines1(23, intNoSeries1 - 1) As System.Drawing.PointF
        Dim myLines2(23, intNoSeries2 - 1) As System.Drawing.PointF
        Dim myLineSeg(24) As System.Drawing.PointF
        ' Each set's values are flattened into one buffer at index hour + series * 24; for
        ' example, hour 5 of series 2 lands at 53. Sorting the buffer then gives the set's minimum
        ' and maximum at its two ends.
        Dim arraySortY1(24 * intNoSeries1 - 1) As Double
        Dim arraySortY2(24 * intNoSeries2 - 1) As Double
        Dim YfgridStart, Yf2gridStart, YfgridEnd, Yf2gridEnd As Double
        Dim panelWidth As Integer = CInt(mypanel.Width)
        Dim panelHeight As Integer = CInt(mypanel.Height)
        ' The chart area is 70 pixels narrower and shorter than the panel. Pixel y grows downward
        ' from yoriginpos, which marks the chart's baseline.
        Dim yoriginpos As Integer = panelHeight - PlotOriginYPosRel
        Dim chartWidth As Integer = panelWidth - 70
        Dim chartHeight As Integer = panelHeight - 70
        Dim maxYaxis2, minYaxis2, YRange, YRange2, YMantissa, Y2Mantissa, myMagnitude, ySpacing, XposPx As Double
        Dim YposPx, SeriesiLabel, labelValue, Series2Label As Double
        Dim i, j As Integer
        Dim m, q, s, t As Integer
        Dim TextVar, TextVar2 As System.Windows.Media.FormattedText
        Dim Colours As System.Collections.Generic.List(Of Color)

        For i = 0 To 23
            For j = 0 To intNoSeries1 - 1   'arraySortY(i + j * 24)
                arraySortY1(i + j * 24) = array1toplot(i, j)
            Next
        Next

        ' Sort arrays used to create gridline intervals
        Array.Sort(arraySortY1)

        'Set 1 ---------------------------------------------------------------------------
        If myAutoscale = True Then
            ' After the sort, the first element is the smallest value across all series and the
            ' last element is the largest.
            minYaxis1 = arraySortY1(0)
            maxYaxis1 = arraySortY1(24 * intNoSeries1 - 1)

            ' Flat data would give a zero range and a zero divisor in the pixel scaling below, so
            ' it is widened by 1 each way; for example, every value 3 gives 2 to 4.
            If Abs(minYaxis1 - maxYaxis1) < 0.000001 Then
                minYaxis1 = minYaxis1 - 1
                maxYaxis1 = maxYaxis1 + 1
            End If

            ' The step aims at about ten intervals and is rounded up to 1, 2, 5 or 10 times a
            ' power of ten. Example: data from 0.3 to 7.8 gives a spacing of 0.75 and a magnitude
            ' of 0.1. The ratio 7.5 is above 5, so the step becomes 1.0.
            ySpacing = (maxYaxis1 - minYaxis1) / 10
            myMagnitude = 10 ^ Math.Floor(Log10(ySpacing))

            If myMagnitude = 0 Then
                YMantissa = 1
            Else
                YMantissa = ySpacing / myMagnitude
                If YMantissa > 5 Then
                    YMantissa = 10 * myMagnitude
                ElseIf YMantissa > 2 Then
                    YMantissa = 5 * myMagnitude
                ElseIf YMantissa > 1 Then
                    YMantissa = 2 * myMagnitude
                Else
                    YMantissa = myMagnitude
                End If
            End If
            ' The bounds snap outward to whole steps: in the 0.3 to 7.8 example they become 0 and
            ' 8, giving nine gridlines. These snapped values are what the caller receives.
            minYaxis1 = YMantissa * Math.Floor(minYaxis1 / YMantissa)
            maxYaxis1 = YMantissa * Math.Ceiling(maxYaxis1 / YMantissa)

            YfgridStart = minYaxis1
            YfgridEnd = maxYaxis1

        Else
            ' Manual bounds are read only for these two panels, and only while both boxes hold
            ' numbers; otherwise the ByRef values passed in are kept.
            Select Case mypanel.Name
                Case "pnlFluxResults"
                    If IsNumeric(txtFluxMinY1.Text) And IsNumeric(txtFluxMaxY1.Text) Then
                        minYaxis1 = CType(txtFluxMinY1.Text, Double)
                        maxYaxis1 = CType(txtFluxMaxY1.Text, Double)
                    End If
                Case "pnlLoadResults"
                    If IsNumeric(txtLoadMinY1.Text) And IsNumeric(txtLoadMaxY1.Text) Then
                        minYaxis1 = CType(txtLoadMinY1.Text, Double)
                        maxYaxis1 = CType(txtLoadMaxY1.Text, Double)
                    End If
            End Select
            ' Equal bounds would give a zero range, a zero divisor in the pixel scaling and Log10
            ' of 0, so they are widened by 1 on each side as flat data is above.
            If Abs(minYaxis1 - maxYaxis1) < 0.000001 Then
                minYaxis1 = minYaxis1 - 1
                maxYaxis1 = maxYaxis1 + 1
            End If
            ' The same step rule applies to manual bounds, but here the bounds themselves are not
            ' snapped to the step.
            ySpacing = (maxYaxis1 - minYaxis1) / 10
            myMagnitude = 10 ^ Math.Floor(Log10(ySpacing))

            If myMagnitude = 0 Then
                YMantissa = 1
            Else
                YMantissa = ySpacing / myMagnitude
                If YMantissa > 5 Then
                    YMantissa = 10 * myMagnitude
                ElseIf YMantissa > 2 Then
                    YMantissa = 5 * myMagnitude
                ElseIf YMantissa > 1 Then
                    YMantissa = 2 * myMagnitude
                Else
                    YMantissa = myMagnitude
                End If
            End If

            ' Create a gridline at the start of the YFGrid quantity, possibly minYAxis1
            YfgridStart = minYaxis1

            'add a gridline at the maximum value of the grid
            If (YMantissa * Math.Floor(maxYaxis1 / YMantissa)) < maxYaxis1 Then
                YfgridEnd = YMantissa * Math.Floor(maxYaxis1 / YMantissa)
            Else
                YfgridEnd = YMantissa * Math.Ceiling(maxYaxis1 / YMantissa)
            End If
        End If

        'end of Set 1 --------------------------------------------------------------------

        If Not array2toplot Is Nothing Then
            'Set 2 ---------------------------------------------------------------------------
            For i = 0 To 23
                For j = 0 To intNoSeries2 - 1   'arraySortY(i + j * 24)
                    arraySortY2(i + j * 24) = array2toplot(i, j)
                Next
            Next

            Array.Sort(arraySortY2)

            ' The second axis always starts at 0 and tops out at the largest value of the second
            ' set. If that maximum is 0, the flat-range rule makes the axis run from -1 to 1.
            minYaxis2 = 0
            maxYaxis2 = arraySortY2(24 * intNoSeries2 - 1)
            If Abs(minYaxis2 - maxYaxis2) < 0.000001 Then
                minYaxis2 = minYaxis2 - 1
                maxYaxis2 = maxYaxis2 + 1
            End If
        End If

        ' Horizontal gridlines and labels of series 1
        YRange = (YfgridEnd - YfgridStart) / YMantissa + 1
        ' Each gridline value maps linearly to pixels: minYaxis1 sits at the baseline and
        ' maxYaxis1 sits chartHeight pixels above it.
        For SeriesiLabel = YfgridStart To YfgridEnd Step YMantissa
            YposPx = (SeriesiLabel - minYaxis1) * chartHeight / (maxYaxis1 - minYaxis1)
            drawline(mypanel, PlotOriginXPos, yoriginpos - CInt(YposPx), PlotOriginXPos + chartWidth, yoriginpos - CInt(YposPx), Colors.LightGray, 1)
            labelValue = SeriesiLabel
            ' Repeated addition of a fractional step can leave a tiny residue instead of an exact
            ' zero, so values within 0.00001 of zero are labelled as 0.
            If Abs(labelValue) < 0.00001 Then
                labelValue = 0
            End If
            addsometext(mypanel, CStr(labelValue), panelWidth - PlotOriginXPos + 5, yoriginpos - shpOffset - CInt(YposPx), Colors.Black, 2)
        Next

        If Not array2toplot Is Nothing Then
            ' Labels of series 2
            Y2Mantissa = 1
            ' The second axis uses a whole-number step: 1, or the floor of range/6 when the range
            ' exceeds 6. Example: a maximum of 14 gives a step of 2 and labels 0, 2 … 14.
            If (maxYaxis2 - minYaxis2) / Y2Mantissa > 6 Then
                Y2Mantissa = Math.Floor((maxYaxis2 - minYaxis2) / 6)
            End If
            Yf2gridStart = Y2Mantissa * Math.Ceiling(minYaxis2 / Y2Mantissa)
            Yf2gridEnd = Y2Mantissa * Math.Floor(maxYaxis2 / Y2Mantissa)
            YRange2 = (Yf2gridEnd - Yf2gridStart) / Y2Mantissa + 1

            For Series2Label = Yf2gridStart To Yf2gridEnd Step Y2Mantissa
                YposPx = (Series2Label - minYaxis2) * chartHeight / (maxYaxis2 - minYaxis2)
                addsometext(mypanel, CStr(Series2Label), PlotOriginXPos + chartWidth + 5, yoriginpos - shpOffset - CInt(YposPx), Colors.Blue, 1)
            Next
            'end of Set 2 ----------------------------------------------------------------------
        End If

        ' Draw hour gridlines
        For i = 1 To 24
            ' Vertical lines fall at each twenty-fourth of the chart width. Hour labels shift left
            ' 3 pixels for one digit and 6 pixels for two digits so they sit roughly centred on
            ' the line.
            XposPx = i * chartWidth / 24

            drawline(mypanel, PlotOriginXPos + CInt(XposPx), yoriginpos, PlotOriginXPos + CInt(XposPx), PlotOriginYPos - PlotHeight, Colors.LightGray, 1)

            If i < 10 Then
                addsometext(mypanel, CStr(i), PlotOriginXPos + CInt(XposPx) - 3, yoriginpos, Colors.Black, 0)
            Else
                addsometext(mypanel, CStr(i), PlotOriginXPos + CInt(XposPx) - 6, yoriginpos, Colors.Black, 0)
            End If
        Next

        'Plot data series
        For i = 1 To 24
            For j = 0 To intNoSeries1 - 1
                ' The value for hour index i-1 is placed at column i, so hour 0 plots at 1/24 of
                ' the width and hour 23 at the right edge.
                myLines1(i - 1, j).X = PlotOriginXPos + i * chartWidth / 24
                ' The pixel offset is subtracted from yoriginpos because screen y increases
                ' downward.
                myLines1(i - 1, j).Y = yoriginpos - ((array1toplot(i - 1, j) - minYaxis1) * chartHeight / (maxYaxis1 - minYaxis1))
            Next
            If Not array2toplot Is Nothing Then
                For j = 0 To intNoSeries2 - 1
                    myLines2(i - 1, j).X = PlotOriginXPos + i * chartWidth / 24
                    myLines2(i - 1, j).Y = yoriginpos - ((array2toplot(i - 1, j) - minYaxis2) * chartHeight / (maxYaxis2 - minYaxis2))
                Next
            End If
        Next
        drawline(mypanel, PlotOriginXPos, yoriginpos, PlotOriginXPos + chartWidth, yoriginpos, Colors.Black, 2)

        addsometext(mypanel, "Hour of Day", PlotOriginXPos + chartWidth / 2 - 20, yoriginpos + 20, Colors.Black, 0)

        ' Axes labels
        drawline(mypanel, PlotOriginXPos, yoriginpos, PlotOriginXPos, yoriginpos - chartHeight, Colors.Black, 2)
        ' The FormattedText is built only to measure the label's width. After the -90 degree
        ' rotation that width runs vertically, so adding half of it centres the label on the axis.
        TextVar = New System.Windows.Media.FormattedText(series1Ylabel, System.Globalization.CultureInfo.GetCultureInfo("en-us"), System.Windows.FlowDirection.LeftToRight, New System.Windows.Media.Typeface("Tahoma"), 11, Brushes.Black)
        addTextRotated(mypanel, series1Ylabel, PlotOriginXPos - 40, yoriginpos - chartHeight / 2 + TextVar.Width / 2, Colors.Black, -90)

        If series2Ylabel <> "" Then 'Add this if there is a second Y axis
            drawline(mypanel, PlotOriginXPos + chartWidth, yoriginpos, PlotOriginXPos + chartWidth, yoriginpos - chartHeight, Colors.Blue, 2)
            TextVar2 = New System.Windows.Media.FormattedText(series2Ylabel, System.Globalization.CultureInfo.GetCultureInfo("en-us"), System.Windows.FlowDirection.LeftToRight, New System.Windows.Media.Typeface("Tahoma"), 11, Brushes.Black)
            addTextRotated(mypanel, series2Ylabel, PlotOriginXPos + chartWidth + 20, yoriginpos - chartHeight / 2 + TextVar2.Width / 2, Colors.Blue, -90)
        End If

        ' Series colours are picked by index modulo the palette size, so with these five colours a
        ' sixth series would reuse black.
        Colours = New System.Collections.Generic.List(Of Color)

        Colours.Add(System.Windows.Media.Colors.Black)
        Colours.Add(System.Windows.Media.Colors.Blue)
        Colours.Add(System.Windows.Media.Colors.Red)
        Colours.Add(System.Windows.Media.Colors.Gold)
        Colours.Add(System.Windows.Media.Colors.Green)

        'Plot the shapes
        'do for each series
        For m = 0 To intNoSeries1 - 1
            For q = 1 To 24
                myLineSeg(q) = myLines1(q - 1, m)
            Next
            ' Point 0 is placed at the left edge using hour 23's value, so each line starts from
            ' the end of the previous day and the profile reads as a repeating daily cycle.
            myLineSeg(0).X = PlotOriginXPos
            myLineSeg(0).Y = myLines1(23, m).Y
            ' Along with the points and colour, this call receives the plot area's top, left,
            ' bottom and right pixel edges.
            plotDataNoOverflow(mypanel, myLineSeg, Colours((m) Mod Colours.Count), yoriginpos - chartHeight, PlotOriginXPos, yoriginpos, PlotOriginXPos + chartWidth, 0, 0)
            ' A legend is drawn only for multiple series, one entry every 100 pixels along the
            ' top. series1labels must then be indexable up to intNoSeries1 - 1; the default empty
            ' string is enough only for a single series.
            If intNoSeries1 > 1 Then
                drawline(mypanel, PlotOriginXPos + 25 + m * 100, 17, PlotOriginXPos + 25 + m * 100 + 25, 17, Colours(m Mod Colours.Count), 2)
                addsometext(mypanel, series1labels(m), PlotOriginXPos + 30 + m * 100 + 25, 10, Colors.Black, 0)
            End If
        Next

        ' This is a call to plot second series
        If Not array2toplot Is Nothing Then
            For s = 0 To intNoSeries2 - 1
                For t = 1 To 24
                    myLineSeg(t) = myLines2(t - 1, s)
                Next
                myLineSeg(0).X = PlotOriginXPos
                myLineSeg(0).Y = myLines2(23, s).Y
                ' Every second-set series is drawn in blue, matching that set's axis line and
                ' labels.
                plotDataNoOverflow(mypanel, myLineSeg, Colors.Blue, yoriginpos - chartHeight, PlotOriginXPos, yoriginpos, PlotOriginXPos + chartWidth, 0, 0)
            Next
        End If

    End Sub

    '----------------------------------------------------------------------------------------
    Private Sub TabControl1_SelectionChanged() Handles TabControl1.SelectionChanged
        'Changed to sub in order to allow the drawing of plots
        Dim myLoads1(23, 0) As Single
        ' Each single-column array holds one value per hour for the load chart. The four-column
        ' flux array feeds four series into one chart.
        Dim myLoads2(23, 0) As Single
        Dim myFluxes(23, 3) As Single
        Dim fluxSeriesLabels(3) As String

        ' All four headers are reset to normal weight, skipping any that is Nothing, before the
        ' selected header is made bold.
        If Not IsNothing(tbTabHeaderDataInput) Then tbTabHeaderDataInput.FontWeight = System.Windows.FontWeights.Normal
        If Not IsNothing(tbTabHeaderConstructions) Then tbTabHeaderConstructions.FontWeight = System.Windows.FontWeights.Normal
        If Not IsNothing(tbTabHeaderHeatBalance) Then tbTabHeaderHeatBalance.FontWeight = System.Windows.FontWeights.Normal
        If Not IsNothing(tbTabHeaderSettings) Then tbTabHeaderSettings.FontWeight = System.Windows.FontWeights.Normal

        Select Case TabControl1.SelectedIndex
            Case 0
                tbTabHeaderDataInput.FontWeight = System.Windows.FontWeights.Bold
            Case 1
                tbTabHeaderConstructions.FontWeight = System.Windows.FontWeights.Bold
            Case 2
                tbTabHeaderHeatBalance.FontWeight = System.Windows.FontWeights.Bold
            Case 3
                tbTabHeaderSettings.FontWeight = System.Windows.FontWeights.Bold
        End Select

        'Verify that the tab that was just selected was index 2, the heat balance tab; otherwise no need to re-plot output
        If TabControl1.SelectedIndex = 2 Then
            ' Both panels are cleared on every visit to this tab, so a redraw does not stack on
            ' the previous drawing. A panel left without new data keeps its message text instead.
            pnlLoadResults.Children.Clear()
            pnlFluxResults.Children.Clear()

            ' The load chart needs the ventilation and gains sections marked done, plus
            ' OKtoPlotLoad.
            If warn_ExpVent.getDone() And warn_ExpGains.getDone() And OKtoPlotLoad Then

                txtInsufDataForLoadResults.Visibility = System.Windows.Visibility.Hidden
                'Build coordinates with ventilation rate and internal gains contributions (no direct solar)
                For i As Integer = 0 To 23
                    ' Gains are divided by 1000 to match the kW axis label, while the ventilation
                    ' rate goes unscaled onto the blue second axis.
                    myLoads1(i, 0) = Cases(Caseid).sngCAGain(i) / 1000
                    myLoads2(i, 0) = Cases(Caseid).sngVentRate(i)
                Next

                'Plot the first graph
                DetailGraph(pnlLoadResults, minLoad, maxLoad, cbLoadAutoscale.IsChecked, 1, myLoads1, "Gain (kW)", "", 1, myLoads2, "Ventilation rate (ac/h)")

                'Update the bounds of the first detail graph on the TextBoxes
                txtLoadMinY1.Text = FormatNumber(minLoad, 2)
                ' minLoad and maxLoad hold whatever DetailGraph settled on, which are the snapped
                ' bounds under autoscale, so the boxes show the range actually drawn.
                txtLoadMaxY1.Text = FormatNumber(maxLoad, 2)
            Else
                txtInsufDataForLoadResults.Visibility = System.Windows.Visibility.Visible
            End If

            'Second, we need to create the coordinates of the second graph
            If warn_ExpSiteData.getDone() And warn_ExpBuildingData.getDone() And warn_ExpVent.getDone() And warn_ExpGains.getDone() And warn_ExpSurfaceProps.getDone() And warn_Advanced.getDone() And OKtoPlotFlux Then
                txtInsufDataForFluxResults.Visibility = System.Windows.Visibility.Hidden
                'build flux coordinates
                For i As Integer = 0 To 23
                    ' The column order decides both label and colour: 0 is fabric in black, 1 is
                    ' ventilation in blue, 2 is internal in red, and 3 is solar in gold. Each
                    ' value is divided by 1000 for kW.
                    myFluxes(i, 1) = VENGAINout(i) / 1000
                    myFluxes(i, 2) = INTGAINout(i) / 1000
                    myFluxes(i, 3) = SOLGAINout(i) / 1000
                    myFluxes(i, 0) = MASGAINout(i) / 1000
                Next

                fluxSeriesLabels(1) = "Ventilation"
                fluxSeriesLabels(2) = "Internal"
                fluxSeriesLabels(3) = "Solar (no conduction)"
                fluxSeriesLabels(0) = "Fabric"

                'Plot the second graph
                DetailGraph(pnlFluxResults, minFlux, maxFlux, cbFluxAutoscale.IsChecked, 4, myFluxes, "Heat flows (kW)", fluxSeriesLabels)

                'Update the bounds of the second detail graph on the TextBoxes
                txtFluxMinY1.Text = FormatNumber(minFlux, 2)
                ' These are the flux bounds DetailGraph returned through minFlux and maxFlux.
                txtFluxMaxY1.Text = FormatNumber(maxFlux, 2)
            Else
                txtInsufDataForFluxResults.Visibility = System.Windows.Visibility.Visible
            End If
        End If
    End Sub

    ''' <summary>
    ''' The boolCaseFormLoaded guard makes this do nothing until that flag is set. Once set,
    ''' choosing this mode shows ExpPlant, stores calculation mode 1 and reruns
    ''' RunAdmitEngine(-999).
    ''' </summary>
    Private Sub rbModeCool_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbModeCool.Checked
        If boolCaseFormLoaded Then
            ExpPlant.Visibility = System.Windows.Visibility.Visible
            Cases(Caseid).sngCalcMode = 1
            RunAdmitEngine(-999)
        End If
    End Sub

    ''' <summary>
    ''' The counterpart of the handler above: it hides ExpPlant and stores calculation mode 2.
    ''' </summary>
    Private Sub rbModeTemp_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbModeTemp.Checked
        If boolCaseFormLoaded Then
            ExpPlant.Visibility = System.Windows.Visibility.Hidden
            Cases(Caseid).sngCalcMode = 2
            RunAdmitEngine(-999)
        End If
    End Sub

    Private Sub txtPlantSetPoint_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtPlantSetPoint.TextChanged
        ' The done flag is cleared first and set again only on valid input, so any rejected or
        ' empty text leaves the section marked not done.
        warn_PlantSetPoint.isDone(False)
        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                ' Only numeric text from -273 upward is accepted. Rejected text shows a message
                ' and leaves the stored set point as it was.
                If CSng(sender.Text) >= -273 Then
                    warn_PlantSetPoint.isDone(True)
                    Cases(Caseid).sngPlantSetPoint = CSng(sender.Text)
                    RunAdmitEngine(-999)
                Else
                    MsgBox("Please enter a valid temperature", vbCritical + vbOKOnly, "Error")
                End If
            Else
                MsgBox("Please enter a valid temperature", vbCritical + vbOKOnly, "Error")
            End If
        Else
            ' An empty box stores -999 and does not rerun the engine; the panel is still repainted
            ' below.
            Cases(Caseid).sngPlantSetPoint = -999
        End If
        'next line added for repaint
        pnlPDAResults_Paint()
    End Sub

    ''' <summary>
    ''' One handler serves both plant-hour boxes: Tag 1 means the on hour and Tag 2 the off hour,
    ''' and each updates its own flag, slider and case field.
    ''' </summary>
    Private Sub txtPlantTime_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtPlantOnExp.TextChanged, txtPlantOffExp.TextChanged
        Dim dummy As Integer

        Select Case sender.Tag
            Case 1 : warn_PlantOnExp.isDone(False)
            Case 2 : warn_PlantOffExp.isDone(False)
        End Select

        If sender.Text <> "" Then ' This box is not blank

            ' TryParse rejects decimals and non-numbers, such as "7.5". Whole numbers must then
            ' lie from 0 to 24 inclusive, so "25" shows the message and stores nothing.
            If Integer.TryParse(sender.Text, dummy) Then
                If CInt(sender.Text) > 24 Or CInt(sender.Text) < 0 Then
                    MsgBox("Please enter a valid hour", vbCritical + vbOKOnly, "Error")
                Else
                    Select Case sender.Tag
                        Case 1
                            ' Setting the slider raises its ValueChanged handler, which writes the
                            ' rounded value back into this same box.
                            trackPlantOnExp.Value = sender.Text
                            Cases(Caseid).intPlantOn = CInt(sender.Text)
                            warn_PlantOnExp.isDone(True)
                        Case 2
                            trackPlantOffExp.Value = sender.Text
                            Cases(Caseid).intPlantOff = CInt(sender.Text)
                            warn_PlantOffExp.isDone(True)
                    End Select
                    RunAdmitEngine(-999)
                End If
            Else
                MsgBox("Please enter a valid hour", vbCritical + vbOKOnly, "Error")
            End If
        Else
            Select Case sender.Tag
                Case 1
                    Cases(Caseid).intPlantOn = -999
                Case 2
                    Cases(Caseid).intPlantOff = -999
            End Select
        End If
        'next line added for repaint
        pnlPDAResults_Paint()
    End Sub

    Private Sub trackPlantOnExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackPlantOnExp.ValueChanged
        ' The slider's Double is rounded to a whole hour before it becomes the box's text.
        ' Math.Round uses banker's rounding by default, so 7.6 gives "8" and 6.5 gives "6". The
        ' text then passes through txtPlantTime_TextChanged for validation and storage.
        txtPlantOnExp.Text = Math.Round(trackPlantOnExp.Value)
    End Sub

    Private Sub trackPlantOffExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of Double)) Handles trackPlantOffExp.ValueChanged
        ' Same slider-to-box path as above, for the off hour.
        txtPlantOffExp.Text = Math.Round(trackPlantOffExp.Value)
    End Sub

End Class
