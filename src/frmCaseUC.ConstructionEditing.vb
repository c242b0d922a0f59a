' Event handlers and helpers of the case control that let the user edit constructions, assign them
' to surfaces and set chart axis limits, all working on the shared record Cases(Caseid) together
' with the current indices intSurface and intConstruction. Assigning a construction to a surface,
' either from the surface combo or by copying the current surface's choice to others, writes the
' layer count, material IDs, thicknesses and short-wave absorptance into per-surface arrays. It
' then runs RunAdmitEngine, checkMaterials and the repaints, in that order. Selecting a
' construction switches the editor between a layer grid and U/Y sliders, and renaming keeps both
' combo boxes in step with the data. The OKtoPlot flags gate each chart: the autoscale and
' axis-limit handlers set or clear them before asking for a redraw.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class frmCaseUC
    Inherits UserControl

#Region "Interactive"
    Private Sub convertVent()

        ' Values at or below -999 count as unset, so if any room dimension or the vent rate is
        ' unset, both boxes show N/A. Only the height enters the sums below; the other two
        ' dimensions are only checked.
        If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDAHeight > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngMaxVentRate > -999 Then
            ' Rate times height, scaled by 1000/3600: a rate of 2 and a height of 3 give
            ' 2*3*1000/3600 = 1.666..., shown as 1.67.
            txtLitresPerSec.Text = (Cases(Caseid).sngMaxVentRate * Cases(Caseid).PDAHeight * 1000.0 / 3600.0).ToString("#0.00")
            ' The per-person figure is the same value multiplied by sngGainPower(2); zero or a
            ' negative value there gives N/A instead.
            If Cases(Caseid).sngGainPower(2) > 0.0 Then
                txtLitresPerSecPerPerson.Text = (Cases(Caseid).sngMaxVentRate * (Cases(Caseid).PDAHeight * 1000.0 / 3600.0) * Cases(Caseid).sngGainPower(2)).ToString("#0.00")
            Else
                txtLitresPerSecPerPerson.Text = "N/A"
            End If
        Else
            txtLitresPerSec.Text = "N/A"
            txtLitresPerSecPerPerson.Text = "N/A"
        End If

    End Sub

    ''' <summary>
    ''' Returns the computed value through the optional ByRef argument as well as the text box. When
    ''' a dimension or the infiltration is unset, the argument is left as the caller passed it.
    ''' </summary>
    Private Sub convertAirTightness(Optional ByRef sngInfach As Single = 0)

        If Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDAHeight > -999 And Cases(Caseid).PDALength > -999 And Cases(Caseid).sngInfiltration > -999 Then
            Dim sngTotalArea As Single = 0.0
            ' Room volume comes from the three dimensions, and the wall areas of surfaces 0 to
            ' intNumb_Surfaces-1 are summed below.
            Dim sngVol As Single = Cases(Caseid).PDADepth * Cases(Caseid).PDAHeight * Cases(Caseid).PDALength
            Dim i As Integer
            For i = 0 To Cases(Caseid).intNumb_Surfaces - 1
                sngTotalArea += Cases(Caseid).sngAWall(i)
            Next i
            ' Infiltration times the area-to-volume ratio, divided by 20: infiltration 10, total
            ' area 100 and volume 50 give 10*100/50/20 = 1.00.
            sngInfach = Cases(Caseid).sngInfiltration * sngTotalArea / sngVol / 20.0
            txtInfach.Text = sngInfach.ToString("#0.00")
        Else
            txtInfach.Text = "N/A"
        End If

    End Sub

    ''' <summary>
    ''' Copies the construction of the current surface (intSurface) to other surfaces, chosen by the
    ''' button's Tag: 1 copies to all, 2 only to surfaces whose sngIAMEXT is 0, and 3 only to those
    ''' whose sngIAMEXT is 1. The current surface is included whenever it passes the filter and is
    ''' rewritten with the same data.
    ''' </summary>
    Private Sub CopyMaterial(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCopyExtMaterial.Click, btnCopyIntMaterial.Click, btnCopyMaterial.Click

        Dim i As Integer
        Dim j As Integer
        Dim CopyToSurface As Boolean
        For j = 0 To Cases(Caseid).intNumb_Surfaces - 1
            CopyToSurface = False
            Select Case sender.Tag
                Case 1
                    CopyToSurface = True
                Case 2
                    If Cases(Caseid).sngIAMEXT(j) = 0 Then
                        CopyToSurface = True
                    End If
                Case 3
                    If Cases(Caseid).sngIAMEXT(j) = 1 Then
                        CopyToSurface = True
                    End If
            End Select

            If CopyToSurface Then
                Cases(Caseid).intSurfaceConstruction(j) = Cases(Caseid).intSurfaceConstruction(intSurface)
                ' The layer count comes from the source construction but is picked by the target
                ' surface's own sngIAMEXT, which also selects the thickness set below, so a copy
                ' can differ in layers from the source surface.
                Cases(Caseid).NLAY_in(j) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).NumLayers(Cases(Caseid).sngIAMEXT(j))
                ' Absorptance is taken from the fabric of the last layer (index NLAY_in-1) and
                ' divided by 100, so a stored 70 becomes 0.7.
                Cases(Caseid).sngSWAbsorb(j) = MaterialFile.Fabrics(Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).ConstrElemID(Cases(Caseid).NLAY_in(j) - 1)).SW_Abs_In / 100.0
                For i = 1 To Cases(Caseid).NLAY_in(j)
                    Cases(Caseid).intWallMaterialID(j, i - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).ConstrElemID(i - 1)
                    ' Thickness is indexed by layer, by the surface group Math.Floor(j/4) and by
                    ' sngIAMEXT. Surfaces 0-3 use group 0 and surfaces 4-7 use group 1.
                    Cases(Caseid).sngThickness(j, i - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).Thickness(i - 1, Math.Floor(j / 4), Cases(Caseid).sngIAMEXT(j))
                Next i
                ' Each copied surface is recomputed as soon as it is written, before
                ' checkMaterials runs.
                RunAdmitEngine(j)
            End If
        Next j
        ' The pressed button stays disabled after the copy.
        ' comboSurfaceConstruction_SelectionChanged is where the copy buttons are enabled again,
        ' depending on the layer count.
        sender.IsEnabled = False
        'Constructions updated so check for optimisation
        checkMaterials()
        'Now calculate admittances in other surfaces
        RunAdmitEngine(-999)
        'Now update results table
        pnlPDAResults_Paint()
        pic3DView_Paint()
    End Sub

    ''' <summary>
    ''' Turning autoscale on disables every TextBox among the checkbox's siblings that carries the
    ''' same Tag, then sets that chart's flag and redraws it. Nothing happens before
    ''' boolCaseFormLoaded is set.
    ''' </summary>
    Private Sub cbAutoscale_Checked(sender As Object, e As RoutedEventArgs) Handles cbLoadAutoscale.Checked, cbFluxAutoscale.Checked, cbCaseAutoscale.Checked
        'Change the plots, not the data
        Dim collPDA As UIElementCollection = sender.Parent.Children
        If boolCaseFormLoaded Then
            For Each cc As Object In collPDA
                If TypeOf cc Is TextBox Then
                    If cc.Tag = sender.Tag Then
                        cc.IsEnabled = False
                    End If
                End If
            Next
            'Need to redraw chart
            Select Case sender.Name
                ' The case chart is redrawn directly, while the load and flux charts are redrawn
                ' through TabControl1_SelectionChanged.
                Case "cbCaseAutoscale"
                    OKtoPlot = True
                    pnlPDAResults_Paint()
                Case "cbLoadAutoscale"
                    OKtoPlotLoad = True
                    TabControl1_SelectionChanged()
                Case "cbFluxAutoscale"
                    OKtoPlotFlux = True
                    TabControl1_SelectionChanged()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the same sibling boxes but leaves the plot flag and chart alone. The flag changes
    ''' only when one of those boxes loses focus and txtAxis_LostFocus checks its limits.
    ''' </summary>
    Private Sub cbAutoscale_Unchecked(sender As Object, e As RoutedEventArgs) Handles cbLoadAutoscale.Unchecked, cbFluxAutoscale.Unchecked, cbCaseAutoscale.Unchecked
        'Change the plots, not the data
        Dim collPDA As UIElementCollection = sender.Parent.Children
        If boolCaseFormLoaded Then
            For Each cc As Object In collPDA
                If TypeOf cc Is TextBox Then
                    If cc.Tag = sender.Tag Then
                        cc.IsEnabled = True
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' True while both limit boxes hold numbers and the minimum is strictly below the maximum.
    ''' </summary>
    Private Function AxisLimitsValid(ByVal minBox As TextBox, ByVal maxBox As TextBox) As Boolean
        ' "5" and "5" give False, as do "a" and "9". "2" and "10" give True, because the
        ' comparison is numeric, not textual.
        Return IsNumeric(minBox.Text) AndAlso IsNumeric(maxBox.Text) AndAlso Convert.ToDouble(minBox.Text) < Convert.ToDouble(maxBox.Text)
    End Function

    Private Sub txtAxis_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtCaseMaxY1.LostFocus, txtCaseMinY1.LostFocus, txtFluxMaxY1.LostFocus, txtFluxMinY1.LostFocus, txtLoadMaxY1.LostFocus, txtLoadMinY1.LostFocus
        'Check if numeric adn >
        Select Case sender.Name
            Case "txtCaseMinY1", "txtCaseMaxY1"
                ' The chart's flag is cleared first, so leaving a limit box with bad input,
                ' including non-numeric text, turns that chart off until both limits are valid.
                OKtoPlot = False
            Case "txtFluxMinY1", "txtFluxMaxY1"
                OKtoPlotFlux = False
            Case "txtLoadMinY1", "txtLoadMaxY1"
                OKtoPlotLoad = False
        End Select

        ' Only the box that lost focus is tested here; AxisLimitsValid then checks the pair, so a
        ' minimum of 10 against a maximum of 2 keeps the flag off.
        If IsNumeric(sender.Text) Then
            Select Case sender.Name
                Case "txtCaseMinY1", "txtCaseMaxY1"
                    ' Both boxes must be numeric and min strictly below max; else the flag stays off.
                    If AxisLimitsValid(txtCaseMinY1, txtCaseMaxY1) Then
                        OKtoPlot = True
                    End If
                Case "txtFluxMinY1", "txtFluxMaxY1"
                    If AxisLimitsValid(txtFluxMinY1, txtFluxMaxY1) Then
                        OKtoPlotFlux = True
                    End If
                Case "txtLoadMinY1", "txtLoadMaxY1"
                    If AxisLimitsValid(txtLoadMinY1, txtLoadMaxY1) Then
                        OKtoPlotLoad = True
                    End If
            End Select
        End If
        ' The redraw runs whatever value the flag ended with.
        Select Case sender.Name
            Case "txtCaseMinY1", "txtCaseMaxY1"
                pnlPDAResults_Paint()
            Case Else
                TabControl1_SelectionChanged()
        End Select
    End Sub

    Private Sub cmdNewConstruction_Click(sender As Object, e As RoutedEventArgs) Handles cmdNewConstruction.Click
        'adds a new surface construction
        'checks and gives it a new name
        Dim boolNamecheck As Boolean = False
        Dim strName As String
        Dim i As Integer
        ' Prompts until the name differs, ignoring case, from every existing construction. An
        ' empty answer, which is also what InputBox returns on Cancel, leaves without adding
        ' anything.
        While Not boolNamecheck
            strName = InputBox("Please enter a name for the construction", "Add Custom", "")
            If strName = "" Then Exit Sub
            boolNamecheck = True
            For i = 1 To Cases(Caseid).Constructions.Count
                If StrComp(strName, Cases(Caseid).Constructions(i - 1).Name, CompareMethod.Text) = 0 Then
                    MsgBox("This construction data name already exists, please use another", MsgBoxStyle.Critical, "Add Custom")
                    boolNamecheck = False
                    Exit For
                End If
            Next i
        End While
        ' The combo item is added and the array grown by one (ReDim Preserve keeps existing
        ' entries), so combo index i stays matched to Constructions(i). The SelectedIndex below
        ' relies on that match.
        comboConstruction.Items.Add("New Construction")
        ReDim Preserve Cases(Caseid).Constructions(Cases(Caseid).Constructions.Count)
        Cases(Caseid).Constructions(Cases(Caseid).Constructions.Count - 1) = New ElementData
        Cases(Caseid).Constructions(Cases(Caseid).Constructions.Count - 1).Name = strName
        ' Setting the index raises comboConstruction_SelectionChanged, which loads the new
        ' construction into the editor.
        comboConstruction.SelectedIndex = Cases(Caseid).Constructions.Count - 1
        comboConstruction.Text = strName
    End Sub

    Private Sub comboConstruction_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles comboConstruction.SelectionChanged

        'Moving - need to reset the plot
        OKtoPlotAdmittance = False

        If boolCaseFormLoaded AndAlso comboConstruction.SelectedIndex > -1 Then
            ' getGridData receives the index of the previously selected construction, because
            ' intConstruction is only overwritten on the next line. Swapping the two lines would
            ' point it at the new one.
            getGridData(intConstruction)
            intConstruction = comboConstruction.SelectedIndex
            ' Indices below intNoDefaultConstructions are built-in: their type buttons are locked
            ' and the layer grid is shown but disabled. Later indices are editable and show either
            ' the U/Y sliders or the layer grid, according to IsUYConstruction.
            If intConstruction > intNoDefaultConstructions - 1 Then
                'enable
                rbLayerConstruction.IsEnabled = True
                rbUYConstruction.IsEnabled = True
                If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then
                    rbUYConstruction.IsChecked = True

                    DGWallMaterialExp.IsEnabled = False
                    DGWallMaterialExp.Visibility = Windows.Visibility.Collapsed
                    cmdMatdB.Visibility = Windows.Visibility.Collapsed

                    lblUVAlExp.IsEnabled = True
                    trackUValueCons.IsEnabled = True
                    lblYVAlExp.IsEnabled = True
                    trackYValueCons.IsEnabled = True
                    trackUValueCons.Visibility = Windows.Visibility.Visible
                    stackUValueScale.Visibility = Windows.Visibility.Visible
                    trackYValueCons.Visibility = Windows.Visibility.Visible
                    stackYValueScale.Visibility = Windows.Visibility.Visible
                    lblLowU.Visibility = Windows.Visibility.Visible
                    lblHighU.Visibility = Windows.Visibility.Visible
                    lblLowY.Visibility = Windows.Visibility.Visible
                    lblHighY.Visibility = Windows.Visibility.Visible
                Else
                    ' Layered mode hides the sliders and resets the U slider's maximum to 10; the
                    ' U/Y branch further down lowers it to 2.5.
                    rbLayerConstruction.IsChecked = True
                    DGWallMaterialExp.IsEnabled = True
                    DGWallMaterialExp.Visibility = Windows.Visibility.Visible
                    cmdMatdB.Visibility = Windows.Visibility.Visible
                    lblUVAlExp.IsEnabled = False
                    trackUValueCons.IsEnabled = False
                    trackUValueCons.Maximum = 10
                    lblYVAlExp.IsEnabled = False
                    trackYValueCons.IsEnabled = False
                    trackUValueCons.Visibility = Windows.Visibility.Hidden
                    stackUValueScale.Visibility = Windows.Visibility.Hidden
                    trackYValueCons.Visibility = Windows.Visibility.Hidden
                    stackYValueScale.Visibility = Windows.Visibility.Hidden
                    lblLowU.Visibility = Windows.Visibility.Hidden
                    lblHighU.Visibility = Windows.Visibility.Hidden
                    lblLowY.Visibility = Windows.Visibility.Hidden
                    lblHighY.Visibility = Windows.Visibility.Hidden

                End If
            Else
                'disable
                rbLayerConstruction.IsEnabled = False
                rbUYConstruction.IsEnabled = False
                rbLayerConstruction.IsChecked = True
                DGWallMaterialExp.IsEnabled = False
                DGWallMaterialExp.Visibility = Windows.Visibility.Visible
                cmdMatdB.Visibility = Windows.Visibility.Visible
                lblUVAlExp.IsEnabled = False
                trackUValueCons.IsEnabled = False
                trackUValueCons.Maximum = 10
                lblYVAlExp.IsEnabled = False
                trackYValueCons.IsEnabled = False
                trackUValueCons.Visibility = Windows.Visibility.Hidden
                stackUValueScale.Visibility = Windows.Visibility.Hidden
                trackYValueCons.Visibility = Windows.Visibility.Hidden
                stackYValueScale.Visibility = Windows.Visibility.Hidden
                lblLowU.Visibility = Windows.Visibility.Hidden
                lblHighU.Visibility = Windows.Visibility.Hidden
                lblLowY.Visibility = Windows.Visibility.Hidden
                lblHighY.Visibility = Windows.Visibility.Hidden

            End If
            ' The internal/external and wall/ceiling radio buttons mirror the construction's
            ' flags, whether it is built-in or not.
            If Cases(Caseid).Constructions(intConstruction).IsInternal Then
                rbConstructionInternal.IsChecked = True
            Else
                rbConstructionExternal.IsChecked = True
            End If
            If Cases(Caseid).Constructions(intConstruction).IsWall Then
                rbConstructionWall.IsChecked = True
            Else
                rbConstructionCeiling.IsChecked = True
            End If

            'Load Miscellaneous items
            matDataforDG.Clear()
            ' The grid list is emptied for both kinds of construction. A U/Y construction shows
            ' only its stored U and Y values and caps the U slider at 2.5, while a layered one
            ' rebuilds the grid rows.
            If Cases(Caseid).Constructions(intConstruction).IsUYConstruction Then
                lblUVAlExp.Text = Cases(Caseid).Constructions(intConstruction).UConstruction.ToString("#0.00")
                lblYVAlExp.Text = Cases(Caseid).Constructions(intConstruction).YConstruction.ToString("#0.00")
                trackUValueCons.Maximum = 2.5
            Else
                Dim i As Integer
                ' With no layers, one blank row is offered and every result label is cleared, so
                ' nothing from the previous construction stays on screen. UpdateAdmittance is not
                ' called in this case.
                If Cases(Caseid).Constructions(intConstruction).NumLayers(0) <= 0 Then
                    'Add blank layer
                    matDataforDG.Add(New matLayer)
                    lblUVAlExp.Text = ""
                    trackUValueCons.Value = 0.0
                    lblYVAlExp.Text = ""
                    trackYValueCons.Value = 0.0
                    lblLagYVAlExp.Text = ""
                    lblDFactVAlExp.Text = ""
                    lblLagdfactVAlExp.Text = ""
                    lblSFVAlExp.Text = ""
                    lblSFLagVAlExp.Text = ""
                    lblArealHeatCapVALExp.Text = ""
                    lblKVALExp.Text = ""
                Else
                    For i = 1 To Cases(Caseid).Constructions(intConstruction).NumLayers(0)
                        ' Layers whose first thickness entry (group 0, side 0) is -999 or below
                        ' are unset and left out of the grid. The material name is looked up by
                        ' using ConstrElemID as an index into the material combo's source.
                        If Cases(Caseid).Constructions(intConstruction).Thickness(i - 1, 0, 0) > -999 Then
                            matDataforDG.Add(New matLayer(CType(MaterialComboExp.ItemsSource(Cases(Caseid).Constructions(intConstruction).ConstrElemID(i - 1)), String), Cases(Caseid).Constructions(intConstruction).Thickness(i - 1, 0, 0)))
                        End If

                    Next i
                    UpdateAdmittance()

                End If
            End If
        End If
        ' Runs on every selection change, even before the form is loaded, after OKtoPlotAdmittance
        ' was cleared at the top.
        plotAdmittance()

    End Sub


    Private Sub comboSurfaceConstruction_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles comboSurfaceConstruction.SelectionChanged
        ' Alter the construction for a given surface
        If boolCaseFormLoaded Then
            Dim i As Integer
            Dim j As Integer
            ' Matches the chosen text to a construction by exact, case-sensitive name. When none
            ' matches, the For loop ends with j equal to the count, and the handler returns before
            ' touching the surface or repainting.
            If comboSurfaceConstruction.SelectedIndex > -1 Then
                For j = 0 To Cases(Caseid).Constructions.Count - 1
                    If Cases(Caseid).Constructions(j).Name = comboSurfaceConstruction.SelectedItem.ToString Then
                        Exit For
                    End If
                Next j
                'next line is to get passed something going wrong see sss.pda
                If j = Cases(Caseid).Constructions.Count Then
                    Exit Sub
                End If

                ' This is the same per-surface write as in CopyMaterial, but for the current
                ' surface only. sngIAMEXT picks the layer count and thickness set,
                ' Math.Floor(intSurface/4) picks the thickness group, and absorptance is the last
                ' layer's fabric value over 100.
                Cases(Caseid).intSurfaceConstruction(intSurface) = j
                'shouldn't need this as no effect on optimisation
                Cases(Caseid).NLAY_in(intSurface) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).NumLayers(Cases(Caseid).sngIAMEXT(intSurface))
                Cases(Caseid).sngSWAbsorb(intSurface) = MaterialFile.Fabrics(Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).ConstrElemID(Cases(Caseid).NLAY_in(intSurface) - 1)).SW_Abs_In / 100.0
                For i = 1 To Cases(Caseid).NLAY_in(intSurface)
                    Cases(Caseid).intWallMaterialID(intSurface, i - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).ConstrElemID(i - 1)
                    Cases(Caseid).sngThickness(intSurface, i - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).Thickness(i - 1, Math.Floor(intSurface / 4), Cases(Caseid).sngIAMEXT(intSurface))
                Next i
                'Calculate the admittance for the surface
                RunAdmitEngine(intSurface)
            Else
                ' With no selection, the surface's construction is marked unset with -999, and the
                ' checks and repaints below still run.
                Cases(Caseid).intSurfaceConstruction(intSurface) = -999
            End If
            'Constructions updates so check for optimsations
            checkMaterials()
            'Now update results table
            pnlPDAResults_Paint()
            pic3DView_Paint()

            ' The copy buttons are usable only while the current surface has layers. This is where
            ' they come back after CopyMaterial disables one.
            If Cases(Caseid).NLAY_in(intSurface) = 0 Then
                btnCopyMaterial.IsEnabled = False
                btnCopyIntMaterial.IsEnabled = False
                btnCopyExtMaterial.IsEnabled = False
            Else
                btnCopyMaterial.IsEnabled = True
                btnCopyExtMaterial.IsEnabled = True
                btnCopyIntMaterial.IsEnabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts the default values back into the input boxes only. The turbidity class is stored
    ''' 1-based, so class 3 selects index 2.
    ''' </summary>
    Private Sub cmdRestoreDefaults_Click(sender As Object, e As RoutedEventArgs) Handles cmdRestoreDefaults.Click
        'Delete User Values and replace with defaults
        txtOccupantPower.Text = sngDefaultMetabolism
        txtGroundReflectanceExp.Text = sngDefaultGroundReflectance
        txtExtSurfResVert.Text = sngDefaultRso_in(0)
        txtExtSurfResHoriz.Text = sngDefaultRso_in(1)
        txtIntSurfResVert.Text = sngDefaultRsi_in(0)
        txtIntSurfResHoriz.Text = sngDefaultRsi_in(1)
        cmbTurbidityExp.SelectedIndex = intDefaultTurbClass - 1
        txtPcgRad.Text = sngDefaultPcgRad
        txtFreshAirExp.Text = sngDefaultFreshAir

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when called. It renames the selected construction in
    ''' the data and in both combo boxes.
    ''' </summary>
    Private Sub comboConstruction_TextChanged()
        'change the name if it has been changed and update surfaces
        OKtoPlotAdmittance = False

        ' Nothing to do when no construction is chosen or the name is unchanged.
        If intConstruction < 0 OrElse comboConstruction.Text = Cases(Caseid).Constructions(intConstruction).Name Then Exit Sub
        Dim intCurrentSurfaceConstruction As Integer
        Dim i As Integer
        ' Every surface-combo item carrying the old name is replaced. The current surface's
        ' construction index is saved before the swap and written back after it, so a selection
        ' change raised by the replacement cannot leave the surface pointing elsewhere. That index
        ' is then reused as the surface-combo index.
        For i = 0 To comboSurfaceConstruction.Items.Count - 1
            If Convert.ToString(comboSurfaceConstruction.Items(i)) = Cases(Caseid).Constructions(intConstruction).Name Then
                intCurrentSurfaceConstruction = Cases(Caseid).intSurfaceConstruction(intSurface)

                comboSurfaceConstruction.Items(i) = comboConstruction.Text
                Cases(Caseid).intSurfaceConstruction(intSurface) = intCurrentSurfaceConstruction
                If intCurrentSurfaceConstruction > -1 Then comboSurfaceConstruction.SelectedIndex = intCurrentSurfaceConstruction
            End If
        Next i
        ' The data name changes only after the loop, because the loop finds items by the old name.
        Cases(Caseid).Constructions(intConstruction).Name = comboConstruction.Text
        ' The construction combo's item is replaced and its index set again, so the renamed
        ' construction stays selected.
        comboConstruction.Items(intConstruction) = comboConstruction.Text
        comboConstruction.SelectedIndex = intConstruction
        pic3DView_Paint()
    End Sub

    Private Sub pnlAdmittanceResults_MouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs) Handles pnlAdmittanceResults.MouseLeftButtonDown
    End Sub

#End Region

End Class
