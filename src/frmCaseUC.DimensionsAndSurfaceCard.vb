' Keeps the shared case record Cases(Caseid) in step with the dimensions and surface card of the
' control, where intSurface picks the surface: 0 to 3 are walls, 4 is the ceiling and 5 is the
' floor. A dimension edit first marks that dimension unset with -999 and clears all six areas. It
' then checks the value against every windowed wall, stores it, recomputes the areas once all
' three dimensions are set, and refreshes the conversions and drawings. Choosing a surface loads
' the card from the per-surface arrays, then calls both radio handlers directly so that the
' internal/external state, the construction layers and the one-external warning are derived again.
' Until boolCaseFormLoaded is set, the handlers only switch controls and write no case data.
Option Strict Off
Option Explicit On

Imports System.Data.DataSet
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup


Partial Public Class frmCaseUC
    Inherits UserControl

    ''' <summary>When the length, height or depth controls are changed, save the value.
    ''' Then test if each window is less than the wall to which it is assigned and update the wall areas</summary>
    Private Sub txtPDADimension_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtPDALengthExp.TextChanged, txtPDADepthExp.TextChanged, txtPDAHeightExp.TextChanged
        Dim i As Integer
        'the following section sets the building dims to not ready, this insures that a message on the 3D view will appear until all three dims are entered
        Dim warningStat As Boolean
        ' The value is taken before the edited dimension is marked not done, so it is True only
        ' when some dimension was already incomplete before this edit; it later decides whether
        ' the view is reset.
        warningStat = True
        If warn_lengthExp.getDone = True And warn_depthExp.getDone = True And warn_heightExp.getDone = True Then
            warningStat = False
        End If
        ' The Tag values map 1 to length, 2 to depth and 3 to height, and the later Select blocks
        ' use the same mapping.
        Select Case sender.Tag
            Case 1
                warn_lengthExp.isDone(False)
                ' -999 means "unset"; the area step below only runs when all three values are
                ' above it, so a rejected or blank entry leaves the areas at 0.
                Cases(Caseid).PDALength = -999.0!
            Case 2
                warn_depthExp.isDone(False)
                Cases(Caseid).PDADepth = -999.0!
            Case 3
                warn_heightExp.isDone(False)
                Cases(Caseid).PDAHeight = -999.0!
        End Select
        'sets the exposed surface areas to 0 so that when the length, depth or height changes, the surface area is set to 0
        For i = 0 To 5
            ' All six areas are cleared here and only recomputed after the window loop below, so
            ' any rejected entry leaves them at 0.
            Cases(Caseid).sngAWall(i) = 0.0!
        Next
        ' Blank text shows no message and leaves the dimension unset and not done, but the
        ' conversions and redraw at the end still run.
        If sender.Text <> "" Then
            If IsNumeric(sender.Text) Then
                ' Zero or negative values fall through to the message below and leave the
                ' dimension at -999.
                If Convert.ToSingle(sender.Text) > 0 Then
                    'test to make sure that the wall is greater than the window.
                    For i = 0 To 3
                        ' Only the four walls are checked, because surfaces 4 and 5 never take
                        ' windows on this card.
                        If Cases(Caseid).boolContainsWindow(i) = True Then
                            Select Case sender.Tag
                                Case 1
                                    ' Length bounds walls 0 and 2, against the window length times
                                    ' its multiplier; a 1.2 window with multiplier 3 needs a
                                    ' length of at least 3.6.
                                    If i = 0 Or i = 2 Then
                                        If Convert.ToSingle(sender.Text) < Cases(Caseid).sngWindowLength(i) * Cases(Caseid).intWindowMult(i) Then
                                            ' On rejection the handler leaves early, so
                                            ' convertGain, convertAirTightness and the view reset
                                            ' are skipped; only the ventilation conversion and the
                                            ' repaints run.
                                            MsgBox("Wall dimension less than window dimension. Please enter a valid building dimension", MsgBoxStyle.Critical, "Error")
                                            convertVent()
                                            pic3DView_Paint()
                                            Me.pnlPDAResults_Paint()
                                            Exit Sub
                                        End If
                                    End If
                                Case 2
                                    ' Depth bounds walls 1 and 3 in the same way, which matches
                                    ' the areas below where those walls use depth.
                                    If i = 1 Or i = 3 Then
                                        If Convert.ToSingle(sender.Text) < Cases(Caseid).sngWindowLength(i) * Cases(Caseid).intWindowMult(i) Then
                                            MsgBox("Wall dimension less than window dimension. Please enter a valid building dimension", MsgBoxStyle.Critical, "Error")
                                            convertVent()
                                            pic3DView_Paint()
                                            Me.pnlPDAResults_Paint()
                                            Exit Sub
                                        End If
                                    End If
                                Case 3
                                    ' Height is compared with the single window height of each
                                    ' windowed wall, with no multiplier, because multiplied
                                    ' windows sit side by side along the wall.
                                    If Convert.ToSingle(sender.Text) < Cases(Caseid).sngWindowHeight(i) Then
                                        MsgBox("Wall dimension less than window dimension. Please enter a valid building dimension", MsgBoxStyle.Critical, "Error")
                                        convertVent()
                                        pic3DView_Paint()
                                        Me.pnlPDAResults_Paint()
                                        Exit Sub
                                    End If
                            End Select

                        End If
                    Next i
                    ' The dimension is stored only once every windowed wall has passed.
                    Select Case sender.Tag
                        Case 1
                            ' The my* fields are kept equal to the case values only on a
                            ' successful store; a rejected entry changes the case value to -999
                            ' but leaves them as they were.
                            Cases(Caseid).PDALength = Convert.ToSingle(sender.Text)
                            myPDALength = Cases(Caseid).PDALength
                        Case 2
                            Cases(Caseid).PDADepth = Convert.ToSingle(sender.Text)
                            myPDADepth = Cases(Caseid).PDADepth
                        Case 3
                            Cases(Caseid).PDAHeight = Convert.ToSingle(sender.Text)
                            myPDAHeight = Cases(Caseid).PDAHeight
                    End Select
                    ' Walls 0 and 2 use length x height, walls 1 and 3 use depth x height, and
                    ' ceiling and floor use length x depth. For example, L=5, D=4, H=3 gives
                    ' 15, 12, 15, 12, 20, 20. While a dimension is still unset the areas stay 0.
                    If Cases(Caseid).PDALength > -999 And Cases(Caseid).PDADepth > -999 And Cases(Caseid).PDAHeight > -999 Then
                        Cases(Caseid).sngAWall(0) = Cases(Caseid).PDALength * Cases(Caseid).PDAHeight
                        Cases(Caseid).sngAWall(1) = Cases(Caseid).PDADepth * Cases(Caseid).PDAHeight
                        Cases(Caseid).sngAWall(2) = Cases(Caseid).PDALength * Cases(Caseid).PDAHeight
                        Cases(Caseid).sngAWall(3) = Cases(Caseid).PDADepth * Cases(Caseid).PDAHeight
                        Cases(Caseid).sngAWall(4) = Cases(Caseid).PDALength * Cases(Caseid).PDADepth
                        Cases(Caseid).sngAWall(5) = Cases(Caseid).PDALength * Cases(Caseid).PDADepth
                    End If
                    Select Case sender.Tag
                        Case 1
                            ' The done flag is raised only here, after the value is stored, so the
                            ' 3D view warning stays until all three dimensions have been accepted.
                            warn_lengthExp.isDone(True)
                        Case 2
                            warn_depthExp.isDone(True)
                        Case 3
                            warn_heightExp.isDone(True)
                    End Select
                    ' The engine is run only after a valid dimension is stored, and even when the
                    ' other two are still unset.
                    RunAdmitEngine(-999)
                Else
                    MsgBox("Please enter a valid building dimension", MsgBoxStyle.Critical, "Error")
                End If
            Else
                MsgBox("Please enter a valid building dimension", MsgBoxStyle.Critical, "Error")
            End If
        End If
        ' This runs for blank, non-numeric, non-positive and accepted entries alike, so the gain,
        ' air tightness and ventilation figures follow the cleared or new areas.
        convertGain(-999)
        convertAirTightness(0)
        convertVent()

        ' check to see if we should reset the view
        pic3DView_Paint()
        ' The view is reset only on the edit that may have completed the set, so later edits keep
        ' the user's view.
        If warningStat = True Then
            btnResetView_Click()

        End If
        Me.pnlPDAResults_Paint()
    End Sub

    ''' <summary>
    ''' Marks the current surface as windowed and enables the window size, glazing, fin, overhang,
    ''' sill and blind controls. sngSFGlass and sngSFDelGl are set to 0.65 and 0.3 each time the box
    ''' is checked, so any earlier values for this surface are replaced.
    ''' </summary>
    Private Sub cbContainsWindowExp_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cbContainsWindowExp.Checked
        Cases(Caseid).boolContainsWindow(intSurface) = True
        ExpWindow.Visibility = Windows.Visibility.Visible
        lblWindowLength.IsEnabled = True
        txtWindowLengthExp.IsEnabled = True
        lblWindowLengthUnits.IsEnabled = True
        scrollWindowLengthExp.IsEnabled = True
        lblWindowHeight.IsEnabled = True
        txtWindowHeightExp.IsEnabled = True
        lblWindowHeightUnits.IsEnabled = True
        scrollWindowHeightExp.IsEnabled = True
        txtWindowMultiplier.IsEnabled = True
        scrollWindowMultiplier.IsEnabled = True
        lblGlazingType.IsEnabled = True
        comboGlazingTypeExp.IsEnabled = True
        ' A glazing type of -1 means none is chosen, and then the first glazing entry is selected.
        If Cases(Caseid).intGlazingType(intSurface) > -1 Then
            comboGlazingTypeExp.SelectedIndex = Cases(Caseid).intGlazingType(intSurface)
        Else
            comboGlazingTypeExp.SelectedIndex = 0
        End If
        Cases(Caseid).sngSFGlass(intSurface) = 0.65
        Cases(Caseid).sngSFDelGl(intSurface) = 0.3

        txtWindowLengthExp.Focus()
        lblShdDepth.IsEnabled = True
        lblShdDist.IsEnabled = True
        lblLeftFin.IsEnabled = True
        txtLeftFinDepthExp.IsEnabled = True
        scrollLeftFinDepthExp.IsEnabled = True
        txtLeftFinDistExp.IsEnabled = True
        scrollLeftFinDistExp.IsEnabled = True
        lblRightFin.IsEnabled = True
        txtRightFinDepthExp.IsEnabled = True
        scrollRightFinDepthExp.IsEnabled = True
        txtRightFinDistExp.IsEnabled = True
        scrollRightFinDistExp.IsEnabled = True
        lblOverhang.IsEnabled = True
        txtOverhangDepthExp.IsEnabled = True
        scrollOverhangDepthExp.IsEnabled = True
        txtOverhangDistExp.IsEnabled = True
        scrollOverhangDistExp.IsEnabled = True
        lblSill.IsEnabled = True
        txtSillDepthExp.IsEnabled = True
        scrollSillDepthExp.IsEnabled = True
        txtSillDistExp.IsEnabled = True
        scrollSillDistExp.IsEnabled = True
        cmbBlindExp.IsEnabled = True

        ' Menu items 3 and 4 stay off for the ceiling and floor; for walls only item 4 is turned
        ' on here, while item 3 follows the external radio.
        If intSurface > 3 Then
            myContextMenu.Items(3).isEnabled = False
            myContextMenu.Items(4).isEnabled = False
        Else
            myContextMenu.Items(4).isEnabled = True
        End If
        pic3DView_Paint()
    End Sub

    'This unchecks the Ext wall radio bt
    Private Sub rbInternalExp_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbInternalExp.Checked
        Dim i As Integer

        If Not boolCaseFormLoaded Then
            If rbInternalExp.IsChecked = True Then
                cbContainsWindowExp.IsEnabled = False
                cbContainsWindowExp.IsChecked = False
            End If
            Exit Sub
        End If

        If rbInternalExp.IsChecked = True Then

            'set context menu options
            myContextMenu.Items(2).Header = "Make External"
            myContextMenu.Items(3).isEnabled = False
            myContextMenu.Items(4).isEnabled = False

            'sets external area to 0 and disables the windows control
            Cases(Caseid).sngIAMEXT(intSurface) = 0.0
            cbContainsWindowExp.IsEnabled = False
            cbContainsWindowExp.IsChecked = False
            warn_internalExp.isDone(False)
            validOneExternal.Text = "At least one surface must be external."

            ' The warning is cleared as soon as any surface is external, and the current surface
            ' is now 0 so it cannot be the one found.
            For i = 0 To Cases(Caseid).intNumb_Surfaces - 1
                If Cases(Caseid).sngIAMEXT(i) = 1 Then
                    warn_internalExp.isDone(True)
                    validOneExternal.Text = ""
                    Exit For
                End If
            Next i
            ' A construction index of -1 means none is assigned; then the layer data is left as it
            ' was and the engine is not run.
            If Cases(Caseid).intSurfaceConstruction(intSurface) > -1 Then
                ' The construction is indexed by the internal/external flag as 0 or 1, which gives
                ' the layer count for that side; a count of 0 skips the layer copy.
                Cases(Caseid).NLAY_in(intSurface) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface))(Convert.ToInt32(Cases(Caseid).sngIAMEXT(intSurface)))
                If Cases(Caseid).NLAY_in(intSurface) > 0 Then
                    ' The short-wave absorptance comes from the fabric of the last layer and is
                    ' divided by 100, so a stored 60 becomes 0.6.
                    Cases(Caseid).sngSWAbsorb(intSurface) = MaterialFile.Fabrics(Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).ConstrElemID(Cases(Caseid).NLAY_in(intSurface) - 1)).SW_Abs_In / 100
                    For i = 1 To Cases(Caseid).NLAY_in(intSurface)
                        ' Each layer's material ID and thickness are copied; the thickness is
                        ' chosen by the layer, by Floor(intSurface / 4), which is 0 for walls and
                        ' 1 for the ceiling and floor, and by the side flag.
                        Cases(Caseid).intWallMaterialID(intSurface, (i - 1)) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).ConstrElemID(i - 1)
                        Cases(Caseid).sngThickness(intSurface, i - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).Thickness(i - 1, Math.Floor(intSurface / 4), Cases(Caseid).sngIAMEXT(intSurface))
                    Next i
                    RunAdmitEngine(-999)
                End If
            End If
            convertAirTightness(0)
        End If
        'check for one external
        warn_internalExp.isDone(False)
        For i = 0 To Cases(Caseid).intNumb_Surfaces - 1
            If Cases(Caseid).sngIAMEXT(i) = 1 Then
                warn_internalExp.isDone(True)
                Exit For
            End If
        Next i

        pic3DView_Paint()
    End Sub

    Private Sub rbExternalExp_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles rbExternalExp.Checked
        Dim i As Integer

        ' Before the form is loaded this only enables the window box and leaves the case data
        ' alone.
        If Not boolCaseFormLoaded Then
            If rbExternalExp.IsChecked = True Then

                cbContainsWindowExp.IsEnabled = True
            End If
            Exit Sub
        End If


        If rbExternalExp.IsChecked = True Then
            ' Setting the flag to 1 makes this surface count in the one-external loops, so the
            ' warning can be cleared at once without scanning.
            Cases(Caseid).sngIAMEXT(intSurface) = 1.0
            myContextMenu.Items(2).Header = "Make Internal"
            ' The ceiling and floor cannot hold windows, so both window menu items are disabled;
            ' for walls only item 3 is enabled here.
            If intSurface > 3 Then
                myContextMenu.Items(3).isEnabled = False
                myContextMenu.Items(4).isEnabled = False
            Else
                myContextMenu.Items(3).isEnabled = True
            End If

            cbContainsWindowExp.IsEnabled = True
            warn_internalExp.isDone(True)
            validOneExternal.Text = ""

            ' This uses the same layer refresh as the internal handler, but with the flag at 1, so
            ' the construction lookup and thickness take their external values.
            If Cases(Caseid).intSurfaceConstruction(intSurface) > -1 Then
                Cases(Caseid).NLAY_in(intSurface) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface))(Convert.ToInt32(Cases(Caseid).sngIAMEXT(intSurface)))
                If Cases(Caseid).NLAY_in(intSurface) > 0 Then
                    Cases(Caseid).sngSWAbsorb(intSurface) = MaterialFile.Fabrics(Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).ConstrElemID(Cases(Caseid).NLAY_in(intSurface) - 1)).SW_Abs_In / 100
                    For i = 1 To Cases(Caseid).NLAY_in(intSurface)
                        Cases(Caseid).intWallMaterialID(intSurface, (i - 1)) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).ConstrElemID(i - 1)
                        Cases(Caseid).sngThickness(intSurface, i - 1) = Cases(Caseid).Constructions(Cases(Caseid).intSurfaceConstruction(intSurface)).Thickness(i - 1, Math.Floor(intSurface / 4), Cases(Caseid).sngIAMEXT(intSurface))
                    Next i
                    RunAdmitEngine(-999)
                End If
            End If
            convertAirTightness(0)
        End If
        ' When this radio is not checked, the warning keeps what rbInternalExp_Checked's
        ' one-external check set.
        pic3DView_Paint()

    End Sub

    ' card change
    Private Sub comboSurfaceExp_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles comboSurfaceExp.SelectionChanged

        ' Before the form is loaded only the material check runs, and intSurface and the card
        ' fields are not touched.
        If Not boolCaseFormLoaded = True Then
            checkMaterials()
            Exit Sub
        End If
        Dim strTemp As String

        ' intSurface is shared by every handler here, so it must be set before the radios and
        ' boxes below are changed and raise their events.
        intSurface = comboSurfaceExp.SelectedIndex
        Me.rbExternalExp.IsEnabled = True
        Me.rbInternalExp.IsEnabled = True
        Me.cbContainsWindowExp.Visibility = Windows.Visibility.Visible

        ' windows limited for ceiling and floor
        If intSurface > 3 Then
            Me.cbContainsWindowExp.Visibility = Windows.Visibility.Hidden
        End If

        ' Changing IsChecked to True raises the matching Checked handler, and with the form loaded
        ' that handler rewrites the case data; checking the window box also resets the two shading
        ' factors to their defaults.
        If Cases(Caseid).sngIAMEXT(intSurface) = 1 Then
            Me.rbExternalExp.IsChecked = True
            If Cases(Caseid).boolContainsWindow(intSurface) = True Then
                Me.cbContainsWindowExp.IsChecked = True
            Else
                Me.cbContainsWindowExp.IsChecked = False
            End If
        Else
            Me.rbInternalExp.IsChecked = True
            Me.cbContainsWindowExp.IsChecked = False
        End If

        If Cases(Caseid).intSurfaceConstruction(intSurface) > -1 Then
            Me.comboSurfaceConstruction.SelectedIndex = Cases(Caseid).intSurfaceConstruction(intSurface)
        Else
            Me.comboSurfaceConstruction.SelectedIndex = -1
        End If

        ' The window size fields are filled only when a window area is stored; otherwise they are
        ' shown blank.
        If Cases(Caseid).sngWindowArea(intSurface) > 0 Then
            txtWindowLengthExp.Text = FormatSF(Cases(Caseid).sngWindowLength(intSurface), 3)
            txtWindowHeightExp.Text = FormatSF(Cases(Caseid).sngWindowHeight(intSurface), 3)
            txtWindowMultiplier.Text = Convert.ToString(Cases(Caseid).intWindowMult(intSurface))
        Else
            txtWindowLengthExp.Text = ""
            txtWindowHeightExp.Text = ""
            txtWindowMultiplier.Text = ""
        End If

        ' The U and g values are restored only for a chosen glazing type; otherwise their labels
        ' are cleared.
        If Cases(Caseid).intGlazingType(intSurface) > -1 Then
            Me.trackUValueExp.Value = Cases(Caseid).sngGlazingUValue(intSurface)
            Me.trackgValueExp.Value = Cases(Caseid).snggValue(intSurface)
            Me.comboGlazingTypeExp.SelectedIndex = Cases(Caseid).intGlazingType(intSurface)
        Else
            Me.lblUVAL1Exp.Text = ""
            Me.lblgVAL1Exp.Text = ""
            Me.comboGlazingTypeExp.SelectedIndex = -1
        End If

        ' sngPDA_SHD holds shading as depth and distance pairs by its first index: 0 and 1 for the
        ' left fin, 2 and 3 for the right fin, 4 and 5 for the overhang, and 7 and 8 for the sill.
        ' A pair is shown only when its depth is above 0.
        If Cases(Caseid).sngPDA_SHD(0, 0, intSurface) > 0 Then
            Me.txtLeftFinDepthExp.Text = FormatSF(Cases(Caseid).sngPDA_SHD(0, 0, intSurface), 3)
            Me.txtLeftFinDistExp.Text = FormatSF(Cases(Caseid).sngPDA_SHD(1, 0, intSurface), 3)
        Else
            Me.txtLeftFinDepthExp.Text = ""
            Me.txtLeftFinDistExp.Text = ""
        End If

        If Cases(Caseid).sngPDA_SHD(2, 0, intSurface) > 0 Then
            Me.txtRightFinDepthExp.Text = FormatSF(Cases(Caseid).sngPDA_SHD(2, 0, intSurface), 3)
            Me.txtRightFinDistExp.Text = FormatSF(Cases(Caseid).sngPDA_SHD(3, 0, intSurface), 3)
        Else
            Me.txtRightFinDepthExp.Text = ""
            Me.txtRightFinDistExp.Text = ""
        End If

        If Cases(Caseid).sngPDA_SHD(4, 0, intSurface) > 0 Then
            Me.txtOverhangDepthExp.Text = FormatSF(Cases(Caseid).sngPDA_SHD(4, 0, intSurface), 3)
            Me.txtOverhangDistExp.Text = FormatSF(Cases(Caseid).sngPDA_SHD(5, 0, intSurface), 3)
        Else
            Me.txtOverhangDepthExp.Text = ""
            Me.txtOverhangDistExp.Text = ""
        End If

        If Cases(Caseid).sngPDA_SHD(7, 0, intSurface) > 0 Then
            Me.txtSillDepthExp.Text = FormatSF(Cases(Caseid).sngPDA_SHD(7, 0, intSurface), 3)
            Me.txtSillDistExp.Text = FormatSF(Cases(Caseid).sngPDA_SHD(8, 0, intSurface), 3)
        Else
            Me.txtSillDepthExp.Text = ""
            Me.txtSillDistExp.Text = ""
        End If

        ' The blind handler is called directly so that its dependent controls are set even when
        ' the index was already the stored one; a blind type of -1 falls back to the first entry.
        If Cases(Caseid).intBlindType(intSurface) > -1 Then
            Me.cmbBlindExp.SelectedIndex = Cases(Caseid).intBlindType(intSurface)
            cmbBlindExp_SelectionChanged()
        Else
            Me.cmbBlindExp.SelectedIndex = 0
        End If
        MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
        ' The surface index sets the heading text, and the ceiling and floor also turn off the
        ' window menu items.
        Select Case intSurface
            Case 0
                strTemp = "Wall 1"
            Case 1
                strTemp = "Wall 2"
            Case 2
                strTemp = "Wall 3"
            Case 3
                strTemp = "Wall 4"
            Case 4
                strTemp = "Ceiling"
                myContextMenu.Items(3).IsEnabled = False
                myContextMenu.Items(4).isEnabled = False
            Case 5
                strTemp = "Floor"
                myContextMenu.Items(3).IsEnabled = False
                myContextMenu.Items(4).isEnabled = False
            Case Else
                strTemp = ""
        End Select

        myContextMenu.Items(0).Header = " - " + strTemp + " - "
        ' Both handlers are called directly because setting IsChecked to its current value raises
        ' no Checked event. Each handler updates case data only for its own checked radio.
        ' rbInternalExp_Checked runs first and its one-external check sets warn_internalExp.
        rbInternalExp_Checked(sender, e)
        rbExternalExp_Checked(sender, e)

        ' The material check runs after the card and the radio state are fully restored for the
        ' new surface.
        checkMaterials()

    End Sub


End Class
