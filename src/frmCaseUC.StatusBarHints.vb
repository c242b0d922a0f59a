' Shows a context hint in the main window's status bar whenever the pointer enters one of this
' case control's inputs, buttons, result graphs or 3D view. One MouseEnter handler is wired to
' every such control. It finds the open Window1, resets the status bar icon to full opacity, and
' applies type-based rules for panels and the 3D viewport. It then picks a fixed message by the
' sender's name. The handler never clears the text, so a hint stays until a later write replaces
' it. It reads the section completion flags and OKtoPlot held elsewhere in this class.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media.Media3D

Partial Public Class frmCaseUC
    Inherits UserControl


    ''' <summary>
    ''' One handler serves every listed control, and the hint is chosen by the sender's x:Name
    ''' string further down, so renaming a control in XAML silently drops its hint without any
    ''' compile error.
    ''' </summary>
    Private Sub UpdateStatusBar(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _
    rbModeTemp.MouseEnter, _
    rbModeCool.MouseEnter, _
    cmbClimateDataExp.MouseEnter, _
    cmdNewLocation.MouseEnter, _
    txtLatitudeExp.MouseEnter, _
    txtAltitudeExp.MouseEnter, _
    txtGroundTempExp.MouseEnter, _
    cmbMonthExp.MouseEnter, _
    rbTypical.MouseEnter, _
    rbWarm.MouseEnter, _
    txtMaxDryBulbExp.MouseEnter, _
    txtMinDryBulbExp.MouseEnter, _
    txtTimeMaxDryBulbExp.MouseEnter, _
    txtTimeMinDryBulbExp.MouseEnter, _
    txtClimateChange.MouseEnter, _
    txtPDALengthExp.MouseEnter, _
    txtPDADepthExp.MouseEnter, _
    txtPDAHeightExp.MouseEnter, _
    txtPDAOrientationExp.MouseEnter, _
    comboOccupants.MouseEnter, _
    txtOccupantsExp.MouseEnter, _
    txtOccupantsOnExp.MouseEnter, _
    txtOccupantsOffExp.MouseEnter, _
    comboComputers.MouseEnter, _
    txtComputersExp.MouseEnter, _
    txtComputersOnExp.MouseEnter, _
    txtComputersOffExp.MouseEnter, _
    comboLights.MouseEnter, _
    txtLightsExp.MouseEnter, _
    txtLightsOnExp.MouseEnter, _
    txtLightsOffExp.MouseEnter, _
    comboInfiltration.MouseEnter, _
    txtInfiltrationExp.MouseEnter, _
    comboVent.MouseEnter, _
    txtVentExp.MouseEnter, _
    txtVentOnExp.MouseEnter, _
    txtVentOffExp.MouseEnter, _
    comboConstVent.MouseEnter, _
    txtConstVent.MouseEnter, _
    comboSurfaceExp.MouseEnter, _
    rbInternalExp.MouseEnter, _
    rbExternalExp.MouseEnter, _
    comboSurfaceConstruction.MouseEnter, _
    btnCopyMaterial.MouseEnter, _
    btnCopyIntMaterial.MouseEnter, _
    btnCopyExtMaterial.MouseEnter, _
    cbContainsWindowExp.MouseEnter, _
    txtWindowLengthExp.MouseEnter, _
    txtWindowHeightExp.MouseEnter, _
    txtWindowMultiplier.MouseEnter, _
    comboGlazingTypeExp.MouseEnter, _
    lblUVAL1Exp.MouseEnter, _
    lblgVAL1Exp.MouseEnter, _
    txtLeftFinDepthExp.MouseEnter, _
    txtLeftFinDistExp.MouseEnter, _
    txtRightFinDepthExp.MouseEnter, _
    txtRightFinDistExp.MouseEnter, _
    txtOverhangDepthExp.MouseEnter, _
    txtOverhangDistExp.MouseEnter, _
    txtSillDepthExp.MouseEnter, _
    txtSillDistExp.MouseEnter, _
    cmbBlindExp.MouseEnter, _
    rbBlindInternalExp.MouseEnter, _
    rbBlindExternalExp.MouseEnter, _
    comboBlindLevel.MouseEnter, _
    txtBlindLevelExp.MouseEnter, _
    txtBlindAngleExp.MouseEnter, _
    txtBlindWidthExp.MouseEnter, _
    txtBlindSpacingExp.MouseEnter, _
    txtPlantSetPoint.MouseEnter, _
    txtPlantOnExp.MouseEnter, _
    txtPlantOffExp.MouseEnter, _
    comboPlantTypeExp.MouseEnter, _
    txtPlantPcgRad.MouseEnter, _
    comboConstruction.MouseEnter, _
    cmdNewConstruction.MouseEnter, _
    rbLayerConstruction.MouseEnter, _
    rbUYConstruction.MouseEnter, _
    DGWallMaterialExp.MouseEnter, _
    cmdMatdB.MouseEnter, _
    lblUVAlExp.MouseEnter, _
    lblYVAlExp.MouseEnter, _
    rbConstructionInternal.MouseEnter, _
    rbConstructionExternal.MouseEnter, _
    rbConstructionWall.MouseEnter, _
    rbConstructionCeiling.MouseEnter, _
    pnlLoadResults.MouseEnter, _
    cbLoadAutoscale.MouseEnter, _
    txtLoadMinY1.MouseEnter, _
    txtLoadMaxY1.MouseEnter, _
    pnlFluxResults.MouseEnter, _
    cbFluxAutoscale.MouseEnter, _
    txtFluxMinY1.MouseEnter, _
    txtFluxMaxY1.MouseEnter, _
    txtOccupantPower.MouseEnter, _
    txtGroundReflectanceExp.MouseEnter, _
    txtIntSurfResVert.MouseEnter, _
    txtIntSurfResHoriz.MouseEnter, _
    txtExtSurfResVert.MouseEnter, _
    txtExtSurfResHoriz.MouseEnter, _
    cmbTurbidityExp.MouseEnter, _
    txtPcgRad.MouseEnter, _
    txtFreshAirExp.MouseEnter, _
    cmdRestoreDefaults.MouseEnter, _
    btnResetView.MouseEnter, _
    Button1.MouseEnter, _
    mainViewport.MouseEnter, _
    cmdSSheet.MouseEnter, _
    chkMatDraw.MouseEnter, _
    chkDimDraw.MouseEnter, _
    pnlPDAResults.MouseEnter, _
    cbCaseAutoscale.MouseEnter, _
    txtCaseMinY1.MouseEnter, _
    txtCaseMaxY1.MouseEnter


        ' Typed as Window1 so the status bar members PDAStatusBar and PDAStatusBarImage can be
        ' reached directly.
        Dim win As Window1

        ' The main window is found by comparing the simple type name only, not the namespace or
        ' the Type object, so any open window whose class is named Window1 qualifies.
        Dim myName = GetType(Window1).Name
        ' Scans every window the application currently has open. FirstOrDefault returns Nothing
        ' when none matches, and the rest of the handler is then skipped.
        Dim mainWindow = (From window In Application.Current.Windows _
                     Where window.GetType().Name = myName).FirstOrDefault()


        ' With no host window found, the hover is silently ignored and no status bar member is
        ' touched.
        If mainWindow IsNot Nothing Then

            ' mainWindow is typed as Window, so this narrowing assignment to Window1 is implicit
            ' and relies on Option Strict being off, as does the late-bound sender.Name lookup
            ' further down.
            win = mainWindow

            ' Each hover first restores the icon to full opacity, undoing any dimming that an
            ' earlier panel hover left behind.
            win.PDAStatusBarImage.Opacity = 1

            ' Senders deriving from Panel are handled by type here. Names such as pnlLoadResults,
            ' pnlFluxResults and pnlPDAResults have no Case in the Select below, so whatever those
            ' panels show comes from this block alone.
            If TypeOf sender Is Panel Then

                ' The plot hint needs all six input sections to report done through getDone, plus
                ' OKtoPlot being True. And, unlike AndAlso, calls every getDone even after one
                ' returns False. Example: site, building, ventilation, gains and advanced are done
                ' but surface properties is not, so the test is False and the icon is dimmed.
                If warn_ExpSiteData.getDone() And warn_ExpBuildingData.getDone() And warn_ExpVent.getDone() And warn_ExpGains.getDone() And warn_ExpSurfaceProps.getDone() And warn_Advanced.getDone() And OKtoPlot Then
                    win.PDAStatusBar.Text = "Click plot lines to view data point values."
                Else
                    ' When results cannot be plotted yet, the icon drops to 20 percent opacity and
                    ' the text is left untouched. The previous hint therefore stays on screen
                    ' beside a faded icon.
                    win.PDAStatusBarImage.Opacity = 0.2
                End If

            End If

            ' The viewport hint is given only once building data is complete. Before that,
            ' entering mainViewport changes nothing but the icon opacity, because that name has no
            ' Case below. getDone is called here without parentheses, which VB allows for a
            ' parameterless method.
            If TypeOf sender Is Viewport3D And warn_ExpBuildingData.getDone = True Then
                ' Only the help text is set here; this handler binds none of the sliders, keys or
                ' mouse actions it describes.
                win.PDAStatusBar.Text = "Use sliders to rotate model. Use mouse wheel to zoom (or Alt+Page Up/Down). " & _
                "Left click on a surface to select it. Right click to edit surface properties."
            End If

            ' sender is Object, so Name is resolved at run time. The string must equal the XAML
            ' x:Name exactly, and with the default Option Compare Binary that includes letter
            ' case. A name with no Case falls through and keeps any text set by the blocks above.
            Select Case sender.Name
                ' Case order carries no meaning, because each name appears in only one Case; new
                ' entries can go anywhere in the list.
                Case "rbModeCool"
                    win.PDAStatusBar.Text = "Choose this option to calculate heating/cooling loads a fixed temperature set point."
                Case "rbModeTemp"
                    win.PDAStatusBar.Text = "Choose this option to calculate (operative) temperatures in the space."
                Case "cmbClimateDataExp"
                    win.PDAStatusBar.Text = "Choose a location from the drop down list to populate climate data or click New to enter custom values."
                Case "cmdNewLocation"
                    win.PDAStatusBar.Text = "Click New to enter custom climate data values."
                ' The hints carry the units and sign conventions the inputs expect, such as
                ' north-positive latitude and metres for altitude; no value is checked in this
                ' handler.
                Case "txtLatitudeExp"
                    win.PDAStatusBar.Text = "Enter the latitude of the site in degrees (north is positive)."
                Case "txtAltitudeExp"
                    win.PDAStatusBar.Text = "Enter the altitude of the site in metres."
                Case "txtGroundTempExp"
                    win.PDAStatusBar.Text = "Enter the temperature of the ground in °C. This is typically the annual average air temperature."
                Case "cmbMonthExp"
                    win.PDAStatusBar.Text = "Choose a month from the drop down list to populate climate data."
                Case "rbTypical"
                    win.PDAStatusBar.Text = "Choose this option to use typical climate data for this month and location."
                ' The April to September limit is only stated to the user here; nothing in this
                ' handler enforces it.
                Case "rbWarm"
                    win.PDAStatusBar.Text = "Choose this option to use warm climate data for this month and location (only available for April to September)."
                Case "txtMaxDryBulbExp"
                    win.PDAStatusBar.Text = "Enter the maximum temperature in °C."
                Case "txtMinDryBulbExp"
                    win.PDAStatusBar.Text = "Enter the minimum temperature in °C."
                Case "txtTimeMaxDryBulbExp"
                    win.PDAStatusBar.Text = "Enter the time at which the maximum temperature occurs."
                Case "txtTimeMinDryBulbExp"
                    win.PDAStatusBar.Text = "Enter the time at which the minimum temperature occurs."
                Case "txtClimateChange"
                    win.PDAStatusBar.Text = "Enter a value to modify temperature data, e.g. to simulate climate change."
                ' Length, width and height describe the internal room. The orientation hint below
                ' ties its angle to Wall 1, so the wording depends on that surface numbering.
                Case "txtPDALengthExp"
                    win.PDAStatusBar.Text = "Enter the internal room length dimension in metres."
                Case "txtPDADepthExp"
                    win.PDAStatusBar.Text = "Enter the internal room width dimension in metres."
                Case "txtPDAHeightExp"
                    win.PDAStatusBar.Text = "Enter the internal room height dimension in metres."
                Case "txtPDAOrientationExp"
                    win.PDAStatusBar.Text = "Enter the orientation of Wall 1 in degrees clockwise from North."
                ' Occupancy is asked for as area per person, an inverse density, whereas the small
                ' power and lighting hints ask for Watts per unit area.
                Case "txtOccupantsExp"
                    win.PDAStatusBar.Text = "Enter the occupancy density in m² per person."
                Case "txtComputersExp"
                    win.PDAStatusBar.Text = "Enter the small power density in Watts per m²."
                Case "txtLightsExp"
                    win.PDAStatusBar.Text = "Enter the lighting power density in Watts per m²."
                Case "txtInfiltrationExp"
                    win.PDAStatusBar.Text = "Enter the air tightness in m³/m²/h at 50 Pascals. This will provide a constant supply of air throughout the 24 hour period."
                ' The fresh air hint refers to the occupied hours set by the On and Off times of
                ' the occupant, equipment and lights fields that follow.
                Case "txtFreshAirExp"
                    win.PDAStatusBar.Text = "Enter the minimum fresh air quantity required for room occupants in litres per second per person. This will only be invoked during occupied hours (as set in the Occupants, Equipment and Lights section)."
                Case "txtVentExp"
                    win.PDAStatusBar.Text = "Enter any extra cooling ventilation in air changes per hour."
                ' One message serves the switch-on times of ventilation, small power, occupants,
                ' lights and plant. A new schedule field needs its name added both to this list
                ' and to the Handles clause.
                Case "txtVentOnExp", "txtComputersOnExp", "txtOccupantsOnExp", "txtLightsOnExp", "txtPlantOnExp"
                    win.PDAStatusBar.Text = "Enter the time at which this parameter is switched on."
                ' This is the switch-off counterpart of the list above; keep the two lists in step
                ' so every On field has a matching Off entry.
                Case "txtVentOffExp", "txtComputersOffExp", "txtOccupantsOffExp", "txtLightsOffExp", "txtPlantOffExp"
                    win.PDAStatusBar.Text = "Enter the time at which this parameter is switched off."
                Case "comboSurfaceExp"
                    win.PDAStatusBar.Text = "Select a surface to view/edit."
                Case "rbInternalExp"
                    win.PDAStatusBar.Text = "Select to designate this surface as internal, i.e. not exposed to external climatic conditions."
                Case "rbExternalExp"
                    win.PDAStatusBar.Text = "Select to designate this surface as external, i.e. exposed to external climatic conditions."
                Case "comboSurfaceConstruction"
                    win.PDAStatusBar.Text = "Select a construction to assign to this surface. Constructions can be added/edited in the Constructions tab."
                ' The three copy buttons differ only in which surfaces receive the selected
                ' construction: all, internal only or external only.
                Case "btnCopyMaterial"
                    win.PDAStatusBar.Text = "Click to copy the currently selected construction to all other surfaces."
                Case "btnCopyIntMaterial"
                    win.PDAStatusBar.Text = "Click to copy the currently selected construction to all other internal surfaces."
                Case "btnCopyExtMaterial"
                    win.PDAStatusBar.Text = "Click to copy the currently selected construction to all other external surfaces."
                Case "cbContainsWindowExp"
                    win.PDAStatusBar.Text = "Check/uncheck to add/remove window from the currently selected surface."
                Case "txtWindowLengthExp"
                    win.PDAStatusBar.Text = "Enter the window width dimension in metres."
                Case "txtWindowHeightExp"
                    win.PDAStatusBar.Text = "Enter the window height dimension in metres."
                Case "txtWindowMultiplier"
                    win.PDAStatusBar.Text = "Enter the number of (identical) windows to assign to this surface. The default is 1."
                Case "comboGlazingTypeExp"
                    win.PDAStatusBar.Text = "Select a glazing type from the drop down list. This populates the U and g value data. Alternatively select User Defined and enter the U and g values."
                ' These two hints ask the user to enter values even though the control names begin
                ' with lbl; the Case strings must keep those names exactly as declared.
                Case "lblUVAL1Exp"
                    win.PDAStatusBar.Text = "Enter the U value of the window (including frame)."
                Case "lblgVAL1Exp"
                    win.PDAStatusBar.Text = "Enter the g value of the window (including frame)."
                ' The fin, overhang and sill depth fields share one message, and the distance
                ' fields share the next one.
                Case "txtLeftFinDepthExp", "txtRightFinDepthExp", "txtOverhangDepthExp", "txtSillDepthExp"
                    win.PDAStatusBar.Text = "Enter the extent of the shade in metres, i.e. the depth that the shade extends perpendicularly from the window."
                Case "txtLeftFinDistExp", "txtRightFinDistExp", "txtOverhangDistExp", "txtSillDistExp"
                    win.PDAStatusBar.Text = "Enter the distance of the shade from the window edge in metres."
                Case "cmbBlindExp"
                    win.PDAStatusBar.Text = "Select a blind type from the drop down list."
                Case "rbBlindInternalExp"
                    win.PDAStatusBar.Text = "Select to set the blind location to be inside the room."
                Case "rbBlindExternalExp"
                    win.PDAStatusBar.Text = "Select to set the blind location to be outside the room."
                Case "txtBlindAngleExp"
                    win.PDAStatusBar.Text = "Enter the blind slat angle in degrees. 0° = horizontal (open), 90° = vertical (closed)."
                Case "txtBlindWidthExp"
                    win.PDAStatusBar.Text = "Enter the blind slat width in mm."
                Case "txtBlindSpacingExp"
                    win.PDAStatusBar.Text = "Enter the spacing between slats in mm."
                ' The blind level combo and its text box work as a pair. The combo offers presets,
                ' and its User defined choice leads to the numeric field described next.
                Case "comboBlindLevel"
                    win.PDAStatusBar.Text = "Select the blind deployment level from the drop down box. Choose User defined to enter a specific blind level."
                Case "txtBlindLevelExp"
                    win.PDAStatusBar.Text = "Enter the level of (direct) radiation above which the blinds will be used."
                Case "txtPlantSetPoint"
                    win.PDAStatusBar.Text = "Enter the temperature to which the space is to be controlled in °C."
                ' The plant type combo fills the plant radiant percentage, the same value the next
                ' field lets the user type directly.
                Case "comboPlantTypeExp"
                    win.PDAStatusBar.Text = "Select a plant type from the drop down list. This populates the Plant Radiant %age data. Alternatively select User Defined and enter the Plant Radiant %age."
                Case "txtPlantPcgRad"
                    win.PDAStatusBar.Text = "Enter the Plant Radiant %age. This value defines the proportions of convective and radiative emission from the heating/cooling system."
                Case "btnResetView"
                    win.PDAStatusBar.Text = "Click to reset the 3D view."
                Case "cmdSSheet"
                    win.PDAStatusBar.Text = "Click to open a spreadsheet containing detailed results of the current case."
                Case "chkDimDraw"
                    win.PDAStatusBar.Text = "Check/uncheck to show/hide the dimension labels."
                Case "chkMatDraw"
                    win.PDAStatusBar.Text = "Check/uncheck to show/hide the construction labels."
                ' Button1 is matched by its generic name, so renaming it in XAML means editing
                ' this Case string as well as the Handles clause.
                Case "Button1"
                    win.PDAStatusBar.Text = "Click to close this case."
                ' The case, load and flux graphs share the autoscale and y-axis limit messages, so
                ' each graph's controls are grouped per message rather than per graph.
                Case "cbCaseAutoscale", "cbLoadAutoscale", "cbFluxAutoscale"
                    win.PDAStatusBar.Text = "Check/uncheck to enable/disable automatic scaling of the results graphs (y-axis)."
                Case "txtCaseMinY1", "txtLoadMinY1", "txtFluxMinY1"
                    win.PDAStatusBar.Text = "Enter the y-axis minimum."
                Case "txtCaseMaxY1", "txtLoadMaxY1", "txtFluxMaxY1"
                    win.PDAStatusBar.Text = "Enter the y-axis maximum."
                Case "txtOccupantPower"
                    win.PDAStatusBar.Text = "Enter the power that one unit of this parameter consumes in Watts."
                Case "txtGroundReflectanceExp"
                    win.PDAStatusBar.Text = "Enter the ground reflectance (this is a ratio)."
                ' The four surface resistance fields, internal or external and horizontal or
                ' vertical, all share this wording.
                Case "txtIntSurfResHoriz", "txtIntSurfResVert", "txtExtSurfResHoriz", "txtExtSurfResVert"
                    win.PDAStatusBar.Text = "Enter the corresponding surface resistance in square metres Kelvin per Watt."
                Case "cmbTurbidityExp"
                    win.PDAStatusBar.Text = "Select a turbidity/haziness level from the drop down box. This will affect the amount of solar radiation hitting the room."
                ' txtPcgRad covers occupants, equipment and lights, while txtPlantPcgRad above
                ' covers the heating or cooling plant; both split emission between convection and
                ' radiation.
                Case "txtPcgRad"
                    win.PDAStatusBar.Text = "Enter the Radiant %age applied to Occupants, Equipment and Lights. This value defines the proportions of convective and radiative emission from Occupants, Equipment and Lights."
                Case "cmdRestoreDefaults"
                    win.PDAStatusBar.Text = "Click to restore the Advanced Options default values."
                Case "comboConstruction"
                    win.PDAStatusBar.Text = "Select a construction to view/edit."
                Case "cmdNewConstruction"
                    win.PDAStatusBar.Text = "Click New to enter custom construction data."
                ' The layer and U/Y radio buttons choose how a construction is defined. The grid
                ' and the U and Y fields below match those two choices.
                Case "rbLayerConstruction"
                    win.PDAStatusBar.Text = "Click to define the current construction by listing the material layers it consists of."
                Case "rbUYConstruction"
                    win.PDAStatusBar.Text = "Click to define the current construction by specifying U and Y values."
                Case "DGWallMaterialExp"
                    win.PDAStatusBar.Text = "Click in the grid rows to define layers. Select materials from the drop down box (in the first column) and enter the layer thickness (in the second column)."
                ' The four admittance view buttons share one message, since they differ only in
                ' whether the construction is shown as internal or external and as a wall or
                ' ceiling.
                Case "rbConstructionInternal", "rbConstructionExternal", "rbConstructionWall", "rbConstructionCeiling"
                    win.PDAStatusBar.Text = "Click to view the current construction admittance parameters as applied to an internal/external wall/ceiling."
                Case "lblUVAlExp"
                    win.PDAStatusBar.Text = "Enter the U value of the construction."
                Case "lblYVAlExp"
                    win.PDAStatusBar.Text = "Enter the Y value of the construction."
                ' The occupancy, small power, lighting, infiltration and ventilation combos each
                ' offer presets plus a User defined option. That option pairs the combo with the
                ' text field of the same topic handled above.
                Case "comboComputers"
                    win.PDAStatusBar.Text = "Select the small power density from the drop down box. Choose User defined to enter a specfic small power density."
                Case "comboLights"
                    win.PDAStatusBar.Text = "Select the lighting power density from the drop down box. Choose User defined to enter a specfic lighting power density."
                Case "comboOccupants"
                    win.PDAStatusBar.Text = "Select the occupancy density from the drop down box. Choose User defined to enter a specific occupancy density."
                Case "comboInfiltration"
                    win.PDAStatusBar.Text = "Select the air tightness level from the drop down box. Choose User defined to enter a specific air tightness."
                Case "comboVent"
                    win.PDAStatusBar.Text = "Select the (extra) ventilation level from the drop down box. Choose User defined to enter a specific (extra) ventilation rate."
                Case "cmdMatdB"
                    win.PDAStatusBar.Text = "Click Show Materials to view materials and their properties. These materials are used to construct (layered) constructions."
                Case "txtConstVent"
                    win.PDAStatusBar.Text = "Enter the ventilation rate in air changes per hour."
                ' Constant ventilation follows the same combo-and-text-box pattern. Controls not
                ' named in any Case keep their earlier text, so adding a new control here also
                ' needs a new Case.
                Case "comboConstVent"
                    win.PDAStatusBar.Text = "Select the ventilation rate from the drop down box. Choose User defined to enter a specific ventilation rate."
            End Select

        End If

    End Sub

End Class
