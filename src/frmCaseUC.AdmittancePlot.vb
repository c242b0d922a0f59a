' Draws three graphs for one case on WPF panels and keeps the admittance inputs in step with the
' form. Clicking the load or flux panel plots hourly data from the current case, or from the
' heat-flow output arrays, through DetailGraph and premarkpoint. plotAdmittance draws fixed sine
' curves of temperature and surface heat flow, using values read from result labels. The
' construction radio buttons and the surface-resistance boxes write into Cases(Caseid), rerun
' RunAdmitEngine for each affected surface, then redraw the admittance graph and call
' pnlPDAResults_Paint.
Option Strict Off
Option Explicit On

Imports System.Windows.Media

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    'Plotting parameters

    Private Sub pnlLoadResults_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles pnlLoadResults.MouseLeftButtonDown
        'Update the y graph parameters and pass the data 

        'temp store for hourly gains
        Dim sngHFluxes(23, 0) As Single
        ' Two columns per hour for premarkpoint: column 0 holds gain in kW and column 1 holds the
        ' ventilation rate.
        Dim sngPlotHFluxes(23, 1) As Double
        Dim sngVentRate(23, 0) As Single
        Dim fg As Integer

        ' The extents come from the flux panel's size. best_x and ally leave a 70-unit margin, and
        ' best_y is measured from the bottom by PlotOriginYPosRel.
        Dim plotwidth As Integer = Me.pnlFluxResults.Width
        Dim plotheight As Integer = Me.pnlFluxResults.Height
        Dim best_y As Integer = plotheight - PlotOriginYPosRel
        Dim best_x As Integer = plotwidth - 70
        Dim ally As Integer = plotheight - 70

        'Find all the relevant data and calculate relevant fluxes 

        Me.pnlLoadResults.Children.Clear()

        ' Both the ventilation and gains inputs must be done. If not, the arrays stay zero and
        ' premarkpoint still runs further down with them and with the current minLoad and maxLoad.
        If warn_ExpVent.getDone And warn_ExpGains.getDone Then

            txtInsufDataForLoadResults.Visibility = Windows.Visibility.Hidden

            For l As Integer = 0 To 23
                ' The gain is divided by 1000 to match the "Gain (kW)" axis label, so 2500 becomes
                ' 2.5.
                sngHFluxes(l, 0) = Cases(Caseid).sngCAGain(l) / 1000
                sngVentRate(l, 0) = Cases(Caseid).sngVentRate(l)
            Next

            DetailGraph(Me.pnlLoadResults, minLoad, maxLoad, cbLoadAutoscale.IsChecked, 1, sngHFluxes, "Gain (kW)", "", 1, sngVentRate, "Ventilation rate (ac/h)")

            ' The boxes show minLoad and maxLoad as they stand after the DetailGraph call, to two
            ' decimals.
            txtLoadMinY1.Text = minLoad.ToString("#0.00")
            txtLoadMaxY1.Text = maxLoad.ToString("#0.00")
        Else
            txtInsufDataForLoadResults.Visibility = Windows.Visibility.Visible

        End If

        'store fluxes for plotting 
        For l As Integer = 0 To 23
            sngPlotHFluxes(l, 0) = sngHFluxes(l, 0)
            sngPlotHFluxes(l, 1) = sngVentRate(l, 0)
        Next

        'Need a single dimension variable to sort
        Dim dblMinY(1) As Double
        Dim dblMaxY(1) As Double
        ' The ventilation column is copied into a one-dimensional array because Array.Sort needs
        ' one. After sorting, index 0 is the lowest hour and index 23 the highest, so rates from
        ' 0.5 to 3 give a range of 0.5 to 3.
        Dim array_min_max_2(23) As Double

        For fg = 0 To 23
            array_min_max_2(fg) = sngVentRate(fg, 0)
        Next

        Array.Sort(array_min_max_2)

        ' Series 0 (gain) uses the load scale, and series 1 (ventilation) uses its own sorted
        ' range.
        dblMinY(0) = minLoad
        dblMaxY(0) = maxLoad

        dblMinY(1) = array_min_max_2(0)
        dblMaxY(1) = array_min_max_2(23)

        'then plot as appropriate... 
        Call premarkpoint(pnlLoadResults, PlotOriginXPos, best_y, best_x, ally, dblMinY, dblMaxY, sngPlotHFluxes)

    End Sub

    ''' <summary>
    ''' Plots four hourly heat flows, then hands the same values to premarkpoint for point marking.
    ''' </summary>
    Private Sub pnlFluxResults_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles pnlFluxResults.MouseLeftButtonDown
        'Update the y graph parameters and pass the data 

        'temp store for plotting fluxes
        Dim sngPlotFluxes(23, 3) As Single
        Dim plotwidth As Integer = Me.pnlFluxResults.Width
        Dim plotheight As Integer = Me.pnlFluxResults.Height
        Dim best_y As Integer = plotheight - PlotOriginYPosRel
        Dim best_x As Integer = plotwidth - 70
        Dim ally As Integer = plotheight - 70
        Dim fg As Integer
        Dim dblMinY(3) As Double
        Dim dblMaxY(3) As Double

        Me.pnlFluxResults.Children.Clear()

        ' All six input sections must be done before the output arrays are plotted.
        If warn_ExpSiteData.getDone And warn_ExpBuildingData.getDone And warn_ExpVent.getDone And warn_ExpGains.getDone And warn_ExpSurfaceProps.getDone And warn_Advanced.getDone Then
            'Plot "winter" (real time) and "summer" (design day) concurrently Fluxes 

            txtInsufDataForFluxResults.Visibility = Windows.Visibility.Hidden

            For l As Integer = 0 To 23
                ' Each output array is divided by 1000 so fabric, ventilation, internal and solar
                ' flows are in kW. Column order matches the legend order below.
                sngPlotFluxes(l, 0) = MASGAINout(l) / 1000
                sngPlotFluxes(l, 1) = VENGAINout(l) / 1000
                sngPlotFluxes(l, 2) = INTGAINout(l) / 1000
                sngPlotFluxes(l, 3) = SOLGAINout(l) / 1000
            Next

            Dim legend(3) As String

            legend(0) = "Fabric"
            legend(1) = "Ventilation"
            legend(2) = "Internal"
            legend(3) = "Solar (no conduction)"

            ' Four series are drawn with a legend and no secondary series, so a count of 0 and
            ' Nothing are passed.
            DetailGraph(Me.pnlFluxResults, minFlux, maxFlux, cbFluxAutoscale.IsChecked, 4, sngPlotFluxes, "Heat flows (kW)", legend, 0, Nothing, "")

            txtFluxMinY1.Text = minFlux.ToString("#0.00")
            txtFluxMaxY1.Text = maxFlux.ToString("#0.00")
        Else
            txtInsufDataForFluxResults.Visibility = Windows.Visibility.Visible
        End If

        ' All four flux series share one y range, minFlux to maxFlux.
        For fg = 0 To 3
            dblMinY(fg) = minFlux
            dblMaxY(fg) = maxFlux
        Next

        'then plot as appropriate... 
        Call premarkpoint(pnlFluxResults, PlotOriginXPos, best_y, best_x, ally, dblMinY, dblMaxY, sngPlotFluxes)

    End Sub

    ''' <summary>
    ''' Redraws the admittance graph from scratch, or shows the insufficient-data message when
    ''' OKtoPlotAdmittance is false.
    ''' </summary>
    Private Sub plotAdmittance()
        Me.pnlAdmittanceResults.Children.Clear()
        If OKtoPlotAdmittance Then
            Dim plotwidth As Integer = Me.pnlAdmittanceResults.Width
            Dim plotheight As Integer = Me.pnlAdmittanceResults.Height
            Dim surfPoints(24) As System.Drawing.PointF
            Dim surfPoints1(24) As System.Drawing.PointF
            Dim surfPoints2(24) As System.Drawing.PointF

            Dim best_x As Integer = plotwidth - 70
            Dim ally As Integer = plotheight - 70

            Dim sngFlowMin, sngTempMax As Single
            Dim dfactor, maxx, sngTempMin, sngFlowMax As Single
            Dim tempx, tempy1 As Double
            Dim lowerY, upperY As Double
            Dim interval As Double


            'y positions are in terms of temperature deviation (K). This needs to be expressed as a normalised value
            'relative to the extent of the values on the graph
            'tlower plot interval is 0.25

            'calculate extents for admittance
            dfactor = 0.25
            ' maxx is the 24-hour period of each sine. sngTempMin and sngTempMax bound the temperature scale,
            ' and sngFlowMin and sngFlowMax bound the heat-flow scale.
            maxx = 24
            ' The temperature scale runs from -1 to 1 and the flow scale from -8 to 8, so both
            ' sine curves share the same vertical space.
            sngTempMin = -1
            sngTempMax = 1
            sngFlowMin = -8
            sngFlowMax = 8

            'adjust plot extents
            lowerY = dfactor * Math.Ceiling(sngTempMin / dfactor)
            ' Rounds the temperature bounds onto the 0.25 grid. With -1 and 1 this gives lowerY =
            ' -1, upperY = 1 and interval = 2/0.25 + 1 = 9 gridlines.
            upperY = dfactor * Math.Floor(sngTempMax / dfactor)
            interval = (upperY - lowerY) / dfactor + 1

            'plot X axis (Hours of the day)
            For hr = 1 To 24
                ' Hour lines are spaced evenly across best_x. With best_x = 430, hour 12 sits 215
                ' units right of the origin.
                tempx = ((hr * best_x)) / 24
                Call drawline(pnlAdmittanceResults, PlotOriginXPos + Convert.ToInt32(tempx), PlotOriginYPos, PlotOriginXPos + Convert.ToInt32(tempx), PlotOriginYPos - ally, Colors.LightGray, 1)
                If hr < 0 Then
                    Call addsometext(pnlAdmittanceResults, Convert.ToString(hr), PlotOriginXPos + Convert.ToInt32(tempx) - 3, PlotOriginYPos, Colors.Black, 0)
                Else
                    ' The label is shifted 6 units left so it sits roughly centred on its
                    ' gridline.
                    Call addsometext(pnlAdmittanceResults, Convert.ToString(hr), PlotOriginXPos + Convert.ToInt32(tempx) - 6, PlotOriginYPos, Colors.Black, 0)
                End If

            Next hr


            '''''' DON'T PLOT RH Y AXIS BUT WORK ON DERIVED SCALE FROM LH
            For j = lowerY To upperY Step dfactor

                'Plot LHS lines
                tempy1 = ((j - sngTempMin) * ally) / (sngTempMax - sngTempMin)
                ' The zero line is found with a tolerance rather than exact equality because j is
                ' a stepped floating value. It is drawn black and twice as thick.
                If Math.Abs(j) < 0.0001 Then
                    Call drawline(pnlAdmittanceResults, PlotOriginXPos, PlotOriginYPos - Convert.ToInt32(tempy1), PlotOriginXPos + best_x, PlotOriginYPos - Convert.ToInt32(tempy1), Colors.Black, 2)
                Else
                    Call drawline(pnlAdmittanceResults, PlotOriginXPos, PlotOriginYPos - Convert.ToInt32(tempy1), PlotOriginXPos + best_x, PlotOriginYPos - Convert.ToInt32(tempy1), Colors.LightGray, 1)
                End If

                ' Each gridline gets two labels: the temperature j and the heat flow j*8. The flow
                ' range of 16 divided by the temperature range of 2 gives 8 per kelvin, so 0.5 K
                ' lines up with 4.
                Call addsometext(pnlAdmittanceResults, Convert.ToString(j), plotwidth - PlotOriginXPos + 5, PlotOriginYPos - shpOffset - Convert.ToInt32(tempy1), Colors.Black, 2)
                Call addsometext(pnlAdmittanceResults, Convert.ToString(j * 8), plotwidth - PlotOriginXPos - best_x - 15, PlotOriginYPos - shpOffset - Convert.ToInt32(tempy1), Colors.Black, 2)
            Next j

            For hr = 0 To 24
                ' Uses 25 points, hour 0 through 24, so each curve closes a full 24-hour cycle.
                surfPoints(hr).X = PlotOriginXPos + ((hr * best_x)) / 24
                ' A unit-amplitude temperature sine is mapped from -1..1 onto 0..ally. At hour 6,
                ' sin(π/2) = 1 puts the point at the top, PlotOriginYPos - ally.
                surfPoints(hr).Y = PlotOriginYPos - ((((Math.Sin(hr * 2 * Math.PI / maxx)) - sngTempMin) * (ally)) / (sngTempMax - sngTempMin))
                surfPoints1(hr).X = PlotOriginXPos + ((hr * best_x)) / 24
                ' The internal flow has amplitude lblYVAlExp and is shifted earlier by
                ' lblLagYVAlExp hours, on the -8..8 scale. Amplitude 4 with lag 2 peaks at hour 4,
                ' at (4+8)/16 = 0.75 of ally. Both labels must hold numbers or Convert.ToSingle
                ' throws.
                surfPoints1(hr).Y = PlotOriginYPos - ((((Convert.ToSingle(lblYVAlExp.Text) * Math.Sin(((hr + Convert.ToSingle(lblLagYVAlExp.Text)) / maxx) * 2 * Math.PI)) - sngFlowMin) * ally) / (sngFlowMax - sngFlowMin))
                If rbConstructionExternal.IsChecked Then
                    surfPoints2(hr).X = PlotOriginXPos + ((hr * best_x)) / 24
                    ' External flow amplitude is the product of lblDFactVAlExp and lblUVAlExp,
                    ' delayed by lblSFLagVAlExp hours. These points are filled and plotted only
                    ' for external constructions.
                    surfPoints2(hr).Y = PlotOriginYPos - (((Convert.ToSingle(lblDFactVAlExp.Text) * Convert.ToSingle(lblUVAlExp.Text) * Math.Sin(((hr - Convert.ToSingle(lblSFLagVAlExp.Text)) / maxx) * 2 * Math.PI)) - sngFlowMin) * ally) / (sngFlowMax - sngFlowMin)
                End If
            Next

            ' Draws the bottom axis and the left and right border lines, the right one carrying
            ' the flow scale.
            Call drawline(pnlAdmittanceResults, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos + best_x, PlotOriginYPos, Colors.Black, 2)
            Call drawline(pnlAdmittanceResults, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos, PlotOriginYPos - ally, Colors.Black, 2)
            Call drawline(pnlAdmittanceResults, PlotOriginXPos + best_x, PlotOriginYPos, PlotOriginXPos + best_x, PlotOriginYPos - ally, Colors.Black, 2)


            'Axes titles
            Call addsometext(Me.pnlAdmittanceResults, "Hour of Day", PlotOriginXPos + best_x / 2 - 20, PlotOriginYPos + 20, Colors.Black, 0)
            Call addTextRotated(Me.pnlAdmittanceResults, "Temperature Deviation (K)", PlotOriginXPos - 45, PlotOriginYPos - 55, Colors.Black, -90)
            Call addTextRotated(Me.pnlAdmittanceResults, "Surface Heat Flow (W/m²K)", PlotOriginXPos + best_x + 20, PlotOriginYPos - 55, Colors.Black, -90)
            ' The legend's text and line colours match the blue, purple and green curves plotted
            ' below.
            Call addsometext(Me.pnlAdmittanceResults, "Int Environmental Temp", PlotOriginXPos + 30, 10, Colors.Blue, 0)
            Call drawline(Me.pnlAdmittanceResults, PlotOriginXPos + 0, 17, PlotOriginXPos + 25, 17, Colors.Blue, 2)
            Call addsometext(Me.pnlAdmittanceResults, "Int Surface Heat Flow", PlotOriginXPos + 185, 10, Colors.Purple, 0)
            Call drawline(Me.pnlAdmittanceResults, PlotOriginXPos + 155, 17, PlotOriginXPos + 180, 17, Colors.Purple, 2)
            Call addsometext(Me.pnlAdmittanceResults, "Ext Surface Heat Flow", PlotOriginXPos + 340, 10, Colors.Green, 0)
            Call drawline(Me.pnlAdmittanceResults, PlotOriginXPos + 310, 17, PlotOriginXPos + 335, 17, Colors.Green, 2)

            ' Each curve is passed with the plot rectangle's edges, which bound it to the axes
            ' area.
            Call plotDataNoOverflow(Me.pnlAdmittanceResults, surfPoints, Colors.Blue, PlotOriginYPos - ally, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos + best_x, 0, 0)
            Call plotDataNoOverflow(Me.pnlAdmittanceResults, surfPoints1, Colors.Purple, PlotOriginYPos - ally, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos + best_x, 0, 0)
            If rbConstructionExternal.IsChecked Then
                Call plotDataNoOverflow(Me.pnlAdmittanceResults, surfPoints2, Colors.Green, PlotOriginYPos - ally, PlotOriginXPos, PlotOriginYPos, PlotOriginXPos + best_x, 0, 0)
            End If

            txtInsufDataForAdmitResults.Visibility = Windows.Visibility.Hidden
        Else
            txtInsufDataForAdmitResults.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' Any construction radio button stores its type flags on the selected construction, then
    ''' refreshes every surface built from a construction.
    ''' </summary>
    Private Sub rbConstruction_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbConstructionInternal.Click, rbConstructionExternal.Click, rbConstructionWall.Click, rbConstructionCeiling.Click
        'Update admittance values if changed
        If intConstruction > -1 Then
            If rbConstructionInternal.IsChecked Then
                Cases(Caseid).Constructions(intConstruction).IsInternal = True
            Else
                Cases(Caseid).Constructions(intConstruction).IsInternal = False
            End If
            If rbConstructionWall.IsChecked Then
                Cases(Caseid).Constructions(intConstruction).IsWall = True
            Else
                Cases(Caseid).Constructions(intConstruction).IsWall = False
            End If

            ' The admittance values and graph are refreshed first, from the updated flags, before
            ' the per-surface data below.
            UpdateAdmittance()
            plotAdmittance()

            For i As Integer = 0 To Cases(Caseid).intNumb_Surfaces - 1
                'need to identify the component number...
                If Cases(Caseid).intSurfaceConstruction(i) > -1 Then
                    ' Layer count comes from the surface's construction, indexed by its sngIAMEXT
                    ' value converted to an integer.
                    Cases(Caseid).NLAY_in(i) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(i))(Convert.ToInt32(Cases(Caseid).sngIAMEXT(i)))

                    'And reset the fabric properties
                    Cases(Caseid).sngSWAbsorb(i) = MaterialFile.Fabrics(Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(i)).ConstrElemID(Cases(Caseid).NLAY_in(i) - 1)).SW_Abs_In / 100
                    ' Copies layer materials and thicknesses for layers 1 to NLAY_in into
                    ' zero-based slots. Thickness is also indexed by Math.Floor(i / 4), so
                    ' surfaces 0–3 use 0 and 4–7 use 1.
                    For j = 1 To Cases(Caseid).NLAY_in(i)
                        'need to expand to cope with different thicknesses...
                        Cases(Caseid).intWallMaterialID(i, j - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(i)).ConstrElemID(j - 1)
                        Cases(Caseid).sngThickness(i, j - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(i)).Thickness(j - 1, Math.Floor(i / 4), Cases(Caseid).sngIAMEXT(i))
                    Next

                    'and recalc the admittance etc.
                    RunAdmitEngine(i)

                End If
            Next

            'and also update the detailed layout display
            checkMaterials()

            ' Repaints the detailed results after all surfaces have been recalculated.
            pnlPDAResults_Paint()

        End If

    End Sub

    ''' <summary>
    ''' Each edit first marks its resistance invalid with the -999 sentinel and clears the matching
    ''' done flag, so a value counts only once it parses and passes the range check.
    ''' </summary>
    Private Sub txtSurfRes_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtIntSurfResVert.TextChanged, txtIntSurfResHoriz.TextChanged, txtExtSurfResVert.TextChanged, txtExtSurfResHoriz.TextChanged
        'check
        Select Case sender.Tag
            ' Tag selects the box: 1 and 2 are internal vertical and horizontal, 3 and 4 are
            ' external vertical and horizontal.
            Case 1
                Cases(Caseid).Rsi_in(0) = -999
                warn_IntSurfRes.isDone(False)
            Case 2
                Cases(Caseid).Rsi_in(1) = -999
                warn_IntSurfRes.isDone(False)
            Case 3
                Cases(Caseid).Rso_in(0) = -999
                warn_ExtSurfRes.isDone(False)
            Case 4
                Cases(Caseid).Rso_in(1) = -999
                warn_ExtSurfRes.isDone(False)
        End Select

        ' Empty text leaves the sentinel in place with no message, but the redraw at the end still
        ' runs.
        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                ' Values below 0.001 are rejected with a message and keep the -999 sentinel.
                If (Convert.ToDouble(sender.Text) < 0.001) Then
                    MsgBox("Please enter a valid surface resistance (greater than 0.001)", MsgBoxStyle.Critical, "Error")
                Else
                    Select Case sender.Tag
                        Case 1
                            Cases(Caseid).Rsi_in(0) = Convert.ToSingle(txtIntSurfResVert.Text)
                        Case 2
                            Cases(Caseid).Rsi_in(1) = Convert.ToSingle(txtIntSurfResHoriz.Text)
                        Case 3
                            Cases(Caseid).Rso_in(0) = Convert.ToSingle(txtExtSurfResVert.Text)
                        Case 4
                            Cases(Caseid).Rso_in(1) = Convert.ToSingle(txtExtSurfResHoriz.Text)
                    End Select
                    ' The strict comparison means a pair is done only when neither value is still
                    ' -999.
                    If (Cases(Caseid).Rsi_in(0) > -999 And Cases(Caseid).Rsi_in(1) > -999) Then
                        warn_IntSurfRes.isDone(True)
                    End If
                    If (Cases(Caseid).Rso_in(0) > -999 And Cases(Caseid).Rso_in(1) > -999) Then
                        warn_ExtSurfRes.isDone(True)
                    End If

                    ' When both internal and external resistances are complete, every surface is
                    ' rerun through RunAdmitEngine.
                    If (warn_IntSurfRes.getDone = True And warn_ExtSurfRes.getDone = True) Then
                        'Need to recalculate all gvalues whenever surface resistances are changed...
                        For i = 0 To Cases(Caseid).intNumb_Surfaces - 1
                            'but only if there is a window...
                            If boolCaseFormLoaded And Cases(Caseid).boolContainsWindow(i) Then
                                ' For surfaces with a window, MakeELEDAT is called first, with the
                                ' same glass arguments each time, and only once the case form has
                                ' loaded.
                                Call MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
                            End If

                            RunAdmitEngine(i)
                        Next


                    End If
                End If
            Else
                MsgBox("Please enter a valid surface resistance", MsgBoxStyle.Critical, "Error")
            End If
        End If

        'first stage is to put the data in the table fields.
        UpdateAdmittance()
        plotAdmittance()
        pnlPDAResults_Paint()
    End Sub


End Class
