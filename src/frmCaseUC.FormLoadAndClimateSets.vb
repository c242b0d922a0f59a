' Handles the case editor's climate-data buttons, its load-time setup and the text boxes that
' write straight into the current case. Every handler reads and writes Cases(Caseid). The climate
' handlers index its CliDat table by the climate combo's list index, where the custom sets come
' ahead of the CliDatDB entries, and each one ends by calling cmbClimateDataExp_RefreshList so the
' list matches the case again. Window_Loaded prepares the rest: it captures the cameras, builds
' the warning-indicator tree, fills the material grid and combo, and sizes the chart. It then
' calls FillValues, runs the engine and paints.
Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "Sub, Events Relating to Climate Data Frame"
    ''' <summary>
    ''' The set's name is read from and written to its month-0 entry, CliDat(0, …), which is also
    ''' where the delete prompt reads it.
    ''' </summary>
    Private Sub cmdChangeName_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdChangeName.Click

        Dim name As String
        name = InputBox("Please enter the new name for the climate data", "Change Name", Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Name)

        ' InputBox returns an empty string both for Cancel and for a cleared box, so either one
        ' leaves the name unchanged.
        If name = "" Then
            Exit Sub
        End If

        ' This uses the list index directly as a CliDat index; the button is enabled only while a
        ' custom set is selected, where the two agree.
        Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Name = name

        cmbClimateDataExp_RefreshList(Caseid)

    End Sub

    ''' <summary>
    ''' Copies the selected database set into a new custom set on this case. The database column is
    ''' the list index minus NumOfCliDats: with 2 custom sets, list index 5 is CliDatDB column 3.
    ''' The default name comes from that column's month-0 entry.
    ''' </summary>
    Private Sub cmdCustomise_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdCustomise.Click

        Dim climName As String
        climName = InputBox("Please enter a name for the customised version of the climate data", "Add Custom", CliDatDB(0, cmbClimateDataExp.SelectedIndex - Cases(Caseid).NumOfCliDats).Name)

        ' Cancel or an empty name stops before anything is added to the case.
        If climName = "" Then
            Exit Sub
        End If

        Cases(Caseid).IsCustomClimateData = True
        ' AddCustomCliDat's return value less one is stored as the 0-based ClimateDataIndex of the
        ' new set.
        Cases(Caseid).ClimateDataIndex = Cases(Caseid).AddCustomCliDat(climName) - 1
        ' Month is kept 1-based, so month combo index 0 becomes 1.
        Cases(Caseid).Month = cmbMonthExp.SelectedIndex + 1

        Dim i As Integer
        ' Copies all twelve months of the seven climate values; the name is not copied here and is
        ' only passed to AddCustomCliDat. The source column uses NumOfCliDats as read after
        ' AddCustomCliDat has run, which is why it carries a +1 that the default-name lookup above
        ' does not.
        For i = 0 To 11
            Cases(Caseid).CliDat(i, Cases(Caseid).ClimateDataIndex).MinDryBulb = CliDatDB(i, cmbClimateDataExp.SelectedIndex + 1 - Cases(Caseid).NumOfCliDats).MinDryBulb
            Cases(Caseid).CliDat(i, Cases(Caseid).ClimateDataIndex).TimeMinDryBulb = CliDatDB(i, cmbClimateDataExp.SelectedIndex + 1 - Cases(Caseid).NumOfCliDats).TimeMinDryBulb
            Cases(Caseid).CliDat(i, Cases(Caseid).ClimateDataIndex).MaxDryBulb = CliDatDB(i, cmbClimateDataExp.SelectedIndex + 1 - Cases(Caseid).NumOfCliDats).MaxDryBulb
            Cases(Caseid).CliDat(i, Cases(Caseid).ClimateDataIndex).TimeMaxDryBulb = CliDatDB(i, cmbClimateDataExp.SelectedIndex + 1 - Cases(Caseid).NumOfCliDats).TimeMaxDryBulb
            Cases(Caseid).CliDat(i, Cases(Caseid).ClimateDataIndex).DirectSolarFactor = CliDatDB(i, cmbClimateDataExp.SelectedIndex + 1 - Cases(Caseid).NumOfCliDats).DirectSolarFactor
            Cases(Caseid).CliDat(i, Cases(Caseid).ClimateDataIndex).DiffuseSolarFactor = CliDatDB(i, cmbClimateDataExp.SelectedIndex + 1 - Cases(Caseid).NumOfCliDats).DiffuseSolarFactor
            Cases(Caseid).CliDat(i, Cases(Caseid).ClimateDataIndex).Cloudiness = CliDatDB(i, cmbClimateDataExp.SelectedIndex + 1 - Cases(Caseid).NumOfCliDats).Cloudiness
        Next i


        cmbClimateDataExp_RefreshList(Caseid)

    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdDelete.Click

        Dim ans As Object
        ' The prompt shows the month-0 name of the selected custom set, and only the Yes button
        ' leads to deletion.
        ans = MsgBox("Delete Climate Data '" & Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Name & "'? You cannot undo this action.", MsgBoxStyle.YesNo, "Delete Climate Data")

        If ans = MsgBoxResult.Yes Then
            ' The list index is passed as the custom-set index, which matches because custom sets
            ' lead the list.
            Cases(Caseid).DeleteCustomCliDat(cmbClimateDataExp.SelectedIndex)
            ' Selection falls back to index 0. If custom sets remain, that is the first of them;
            ' otherwise the custom flag is cleared along with it.
            Cases(Caseid).ClimateDataIndex = 0
            If Cases(Caseid).NumOfCliDats > 0 Then
                Cases(Caseid).IsCustomClimateData = True
            Else
                Cases(Caseid).IsCustomClimateData = False
            End If

            ' Month returns to 1, the first month, following the 1-based convention used in
            ' cmdCustomise_Click.
            Cases(Caseid).Month = 1

            cmbClimateDataExp_RefreshList(Caseid)

        End If

    End Sub

#End Region

#Region "Form Load Stuff"

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        ' boolCaseFormLoaded stays false for the whole setup and is set again only after
        ' FillValues has filled the controls.
        boolCaseFormLoaded = False
        ActiveModule = 0


        InitializeComponent()

        'the cameras of the 3D view and its compass; the first direction is kept for resetcamera
        If myPCamera Is Nothing Then
            ' Runs only on the first load, while myPCamera is still Nothing, so a later load does
            ' not overwrite the saved initial direction.
            myPCamera = AWPerspectiveCamera
            CompassCamera = compassViewport.Camera
            ' compasscamRadius is the compass camera's distance from the origin, the length of its
            ' position taken as a vector.
            compasscamRadius = CType(CompassCamera.Position, System.Windows.Media.Media3D.Vector3D).Length
            init_camDirnX = myPCamera.LookDirection.X
            init_camDirnY = myPCamera.LookDirection.Y
            init_camDirnZ = myPCamera.LookDirection.Z
        End If

        'attach mainViewport_KeyDown handler
        AddHandler myfrmMDI.PreviewKeyUp, New System.Windows.Input.KeyEventHandler(AddressOf mainViewport_KeyDown)

        '/////////// Set Up warn tick hierarchy ///////////////'

        Dim i As Integer
        ' strtempBox later collects fabric descriptions. First, each field's warning indicator is
        ' attached under its section's indicator with addChild, one section per block below.
        Dim strtempBox As System.Collections.Generic.List(Of String)

        'Site Data
        warn_ExpSiteData.addChild(warn_ClimateComboExp)
        warn_ExpSiteData.addChild(warn_LatitudeExp)
        warn_ExpSiteData.addChild(warn_AltitudeExp)
        warn_ExpSiteData.addChild(warn_GroundTempExp)
        warn_ExpSiteData.addChild(warn_MonthComboExp)
        warn_ExpSiteData.addChild(warn_MinDryBulbExp)
        warn_ExpSiteData.addChild(warn_TimeMinDryBulbExp)
        warn_ExpSiteData.addChild(warn_MaxDryBulbExp)
        warn_ExpSiteData.addChild(warn_TimeMaxDryBulbExp)

        'Building Date
        warn_ExpBuildingData.addChild(warn_heightExp)
        warn_ExpBuildingData.addChild(warn_lengthExp)
        warn_ExpBuildingData.addChild(warn_depthExp)
        warn_ExpBuildingData.addChild(warn_orientExp)

        'Vent
        warn_ExpVent.addChild(warn_InfiltrationRateExp)
        warn_ExpVent.addChild(warn_VentRateExp)
        warn_ExpVent.addChild(warn_VentOnExp)
        warn_ExpVent.addChild(warn_VentOffExp)
        warn_ExpVent.addChild(warn_ConstVentRate)

        'Gains
        warn_ExpGains.addChild(warn_OccupantsExp)
        warn_ExpGains.addChild(warn_OccupantsOnExp)
        warn_ExpGains.addChild(warn_OccupantsOffExp)
        warn_ExpGains.addChild(warn_ComputersExp)
        warn_ExpGains.addChild(warn_ComputersOnExp)
        warn_ExpGains.addChild(warn_ComputersOffExp)
        warn_ExpGains.addChild(warn_LightsExp)
        warn_ExpGains.addChild(warn_LightsOnExp)
        warn_ExpGains.addChild(warn_LightsOffExp)

        'Surface Propserties
        warn_ExpSurfaceProps.addChild(warn_materialcomboExp)
        warn_ExpSurfaceProps.addChild(warn_internalExp)
        warn_ExpSurfaceProps.addChild(warn_GlazingExp)

        'Plant
        warn_ExpPlant.addChild(warn_PlantSetPoint)
        warn_ExpPlant.addChild(warn_PlantOnExp)
        warn_ExpPlant.addChild(warn_PlantOffExp)
        warn_ExpPlant.addChild(warn_PlantType)
        warn_ExpPlant.addChild(warn_PlantPcgRad)

        'Advanced
        warn_Advanced.addChild(warn_OccupantPower)
        warn_Advanced.addChild(warn_GroundReflectanceExp)
        warn_Advanced.addChild(warn_IntSurfRes)
        warn_Advanced.addChild(warn_ExtSurfRes)
        warn_Advanced.addChild(warn_Turbidity)
        warn_Advanced.addChild(warn_PcgRad)
        warn_Advanced.addChild(warn_FreshAirExp)


        'hide all tick
        For i = Cases(Caseid).intNumb_Surfaces - 1 To 0 Step -1
            'change warning to ok
            Get_glassIERR(i) = 0
        Next

        ' After the loop above sets the glazing error of every surface to 0, the glazing indicator
        ' is marked done.
        warn_GlazingExp.isDone(True)

        '/////////// Set Up DataGrid ///////////////'

        'create working dataset
        checkMaterials()

        'load data to datagrid
        DGWallMaterialExp.ItemsSource = matDataforDG

        'load item to combobox
        strtempBox = New System.Collections.Generic.List(Of String)

        ' Fabrics is 0-based while the loop counts from 1, hence i - 1. With no fabrics, the combo
        ' gets an empty list.
        For i = 1 To MaterialFile.NumOfFabrics()
            strtempBox.Add(MaterialFile.Fabrics(i - 1).Description)
        Next i

        MaterialComboExp.ItemsSource = strtempBox

        '/////////// main envelope and slab fram///////////////'
        txtCaseName.Focus()

        ' ActualWidth and ActualHeight are the panel's laid-out size. The plot origin is measured
        ' up from the bottom: with ChartHeight 400 and PlotOriginYPosRel 40 it sits at 360.
        ChartWidth = pnlPDAResults.ActualWidth
        ChartHeight = pnlPDAResults.ActualHeight
        PlotOriginYPos = ChartHeight - PlotOriginYPosRel

        ' The plot area leaves 50 units of width and 70 of height for margins, so a 600 by 400
        ' chart gives a 550 by 330 plot.
        PlotWidth = ChartWidth - 50
        PlotHeight = ChartHeight - 70

        '********************************
        'moved all cmb initialization to private sub FillValues in form.sitedata.vb
        '*********************************
        FillValues()

        'system ready to display
        LoadValues = True
        boolCaseFormLoaded = True


        ' The plotting flags are set before the engine run and the paints at the end of this
        ' method.
        OKtoPlot = True
        OKtoPlotFlux = True
        OKtoPlotLoad = True

        'main plant show or hide
        If Cases(Caseid).sngCalcMode = 2 Then
            ' Hidden, unlike Collapsed, keeps the expander's layout space while calculation mode 2
            ' is active.
            ExpPlant.Visibility = System.Windows.Visibility.Hidden
        Else
            ExpPlant.Visibility = System.Windows.Visibility.Visible
        End If


        'strange error, numbers of listbox item is erased once user press on Construction TAB
        'force the listbox to check and refill the item here
        For i = Cases(Caseid).intNumb_Surfaces - 1 To 0 Step -1
            ' Stepping down ends with surface 0 selected. With no surfaces the loop does not run
            ' and nothing is selected here.
            comboSurfaceExp.SelectedIndex = i
        Next i

        ' The engine runs only once FillValues and the chart sizes above are done, and the results
        ' chart and 3D view are painted after it.
        Call RunAdmitEngine(-999)
        Call pnlPDAResults_Paint()

        Call pic3DView_Paint()

    End Sub

    Private Sub txtCaseName_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtCaseName.TextChanged
        ' The name is stored on every keystroke, and the case manager list is refreshed so its
        ' entry shows the name as typed.
        Cases(Caseid).CaseName = txtCaseName.Text
        myfrmCaseManager.RefreshList()
    End Sub

    Private Sub txtCloudiness_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtCloudiness.TextChanged

        ' Edits are stored only while a custom set is active; for database data the text is not
        ' kept in the case. The row is the month combo index and the column is the climate list
        ' index.
        If Cases(Caseid).IsCustomClimateData Then

            If txtCloudiness.Text = "" Then
                ' A cleared box stores -999 in place of a value.
                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).Cloudiness = -999
                txtCloudiness.Text = ""
            Else
                If IsNumeric(txtCloudiness.Text) Then
                    ' Once IsNumeric accepts the text, it is assigned to the field through
                    ' implicit conversion. A rejected entry leaves the previously stored value in
                    ' place.
                    Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).Cloudiness = txtCloudiness.Text
                Else
                    MsgBox("Please enter a valid cloudiness", vbCritical, "Error")
                End If

            End If
        End If
    End Sub

    Private Sub txtDate_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtDate.TextChanged
        ' Date and author are stored exactly as typed, with no checking.
        Cases(Caseid).CaseDate = txtDate.Text
    End Sub

    Private Sub txtCreatedBy_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtCreatedBy.TextChanged
        Cases(Caseid).CreatedBy = txtCreatedBy.Text
    End Sub

    Private Sub txtDiffuseSolarFactor_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtDiffuseSolarFactor.TextChanged

        ' The same rules as cloudiness apply here: custom sets only, a blank box stores -999, and
        ' non-numeric text is refused with a message.
        If Cases(Caseid).IsCustomClimateData Then
            If txtDiffuseSolarFactor.Text = "" Then
                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).DiffuseSolarFactor = -999
                txtDiffuseSolarFactor.Text = ""
            Else
                If IsNumeric(txtDiffuseSolarFactor.Text) Then
                    Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).DiffuseSolarFactor = txtDiffuseSolarFactor.Text
                Else
                    MsgBox("Please enter a valid solar factor", vbCritical, "Error")
                End If
            End If
        End If
    End Sub

    Private Sub txtDirectSolarFactor_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtDirectSolarFactor.TextChanged

        ' Mirrors the diffuse handler, for the direct solar factor.
        If Cases(Caseid).IsCustomClimateData Then
            If txtDirectSolarFactor.Text = "" Then
                Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).DirectSolarFactor = -999
                txtDirectSolarFactor.Text = ""
            Else
                If IsNumeric(txtDirectSolarFactor.Text) Then
                    Cases(Caseid).CliDat(cmbMonthExp.SelectedIndex, cmbClimateDataExp.SelectedIndex).DirectSolarFactor = txtDirectSolarFactor.Text
                Else
                    MsgBox("Please enter a valid solar factor", vbCritical, "Error")
                End If
            End If
        End If
    End Sub


#End Region


End Class
