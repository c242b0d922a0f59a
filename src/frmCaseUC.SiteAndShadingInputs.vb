' Handles the site, shading and material inputs of a user control. Text boxes write checked
' numbers into the current case, Cases(Caseid), then rerun the engine and repaint the results
' panel or the 3D view. Latitude and altitude are handled differently when the case uses custom
' climate data: they are also stored in the selected climate record and stay at -999 until valid
' input arrives. getGridData copies the rows of matDataforDG into a construction's layer arrays.
' Window and shading handlers index per-surface arrays by intSurface, so it must point at the
' surface being edited before they fire.
Option Explicit On

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Index of the surface being edited; the window and fin, overhang and sill handlers read and
    ''' write their per-surface arrays at this index.
    ''' </summary>
    Public intSurface As Integer
    ''' <summary>
    ''' getGridData reads these rows in order, and a row's position decides which layer slot it
    ''' fills.
    ''' </summary>
    Public matDataforDG As New System.Collections.ObjectModel.ObservableCollection(Of matLayer) 'ObservableCollection used for Exposed DataGrid


    ''' <summary>
    ''' -999 marks the argument as not supplied, so calling with no argument acts on the
    ''' construction held in intConstruction.
    ''' </summary>
    Private Sub getGridData(Optional ByVal i_con As Integer = -999)

        If i_con = -999 Then
            i_con = intConstruction
        End If

        ' a counts the rows skipped so far, so accepted rows pack into consecutive slots with no
        ' gaps. With rows 0, 1 and 2 where row 1 has zero thickness, row 0 goes to slot 0, row 1
        ' sets a to 1, and row 2 goes to slot 2-1=1.
        Dim a As Integer = 0

        ' A negative index means no construction is chosen, and constructions flagged
        ' IsUYConstruction are left untouched.
        If i_con > -1 AndAlso Not Cases(Caseid).Constructions(i_con).IsUYConstruction Then
            ' Both default-indexed values are reset here and raised by one per accepted row, so
            ' after the loop each equals the number of layers written.
            Cases(Caseid).Constructions(i_con)(0) = 0
            Cases(Caseid).Constructions(i_con)(1) = 0

            For e As Integer = 0 To matDataforDG.Count - 1
                ' c starts unmatched on every row, so a row keeps no fabric from the row before.
                Dim c As Integer = -1
                ' The loop counter is 1-based but Fabrics is 0-based. The first exact,
                ' case-sensitive description match wins.
                For i As Integer = 1 To MaterialFile.NumOfFabrics()
                    If StrComp(matDataforDG(e).Material, MaterialFile.Fabrics(i - 1).Description, CompareMethod.Binary) = 0 Then
                        c = i - 1
                        Exit For
                    End If
                Next

                ' A row is kept only when its material matched a fabric and its thickness is
                ' positive; any other row is skipped and shifts the later rows down one slot.
                If c > -1 And matDataforDG(e).Thickness > 0 Then
                    Cases(Caseid).Constructions(i_con)(0) += 1
                    Cases(Caseid).Constructions(i_con)(1) += 1
                    ' The same thickness goes into all four combinations of the last two Thickness
                    ' indexes.
                    Cases(Caseid).Constructions(i_con).Thickness(e - a, 0, 0) = CSng(matDataforDG(e).Thickness)
                    Cases(Caseid).Constructions(i_con).Thickness(e - a, 1, 0) = CSng(matDataforDG(e).Thickness)
                    Cases(Caseid).Constructions(i_con).Thickness(e - a, 0, 1) = CSng(matDataforDG(e).Thickness)
                    Cases(Caseid).Constructions(i_con).Thickness(e - a, 1, 1) = CSng(matDataforDG(e).Thickness)
                    ' Stores the 0-based fabric index for the packed slot.
                    Cases(Caseid).Constructions(i_con).ConstrElemID(e - a) = c
                Else
                    a += 1
                End If
            Next
        End If

    End Sub

    Private Sub DGWallMaterialExp_InitializingNewItem(ByVal sender As Object, ByVal e As System.Windows.Controls.InitializingNewItemEventArgs)

    End Sub

    Private Sub chkMatDraw_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles chkMatDraw.Checked

        pic3DView_Paint()

    End Sub

    Private Sub chkDimDraw_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles chkDimDraw.Checked

        pic3DView_Paint()

    End Sub

    ''' <summary>
    ''' Moving to another cell runs the edit-ending routine directly, so edits are applied without
    ''' waiting for the grid's own edit event.
    ''' </summary>
    Private Sub DGWallMaterialExp_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        DGWallMaterialExp_CellEditEnding()

    End Sub

    ''' <summary>
    ''' Shared by several boxes: numeric text is rewritten to two decimals when focus leaves, so
    ''' "3.14159" becomes "3.14" and non-numeric text stays as typed. Changing the text raises
    ''' TextChanged again, so the latitude and percentage handlers rerun on the rounded value.
    ''' </summary>
    Private Sub Format_after_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtLatitudeExp.LostFocus, lblUVAL1Exp.LostFocus, lblgVAL1Exp.LostFocus, txtPlantPcgRad.LostFocus, lblUVAlExp.LostFocus, lblYVAlExp.LostFocus, txtPcgRad.LostFocus

        If IsNumeric(sender.Text) = True Then
            sender.Text = CSng(sender.Text).ToString("#0.00")
        End If

    End Sub

    ''EXPOSED NEW TAB CONTROL CODE
    ''SITE TAB
    Private Sub txtLatitudeExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtLatitudeExp.TextChanged

        ' With custom climate data the climate record's latitude is set to -999 before any check,
        ' so empty or rejected input leaves it unset and the warning shown.
        If Cases(Caseid).IsCustomClimateData = True Then
            Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Latitude = -999
            Me.warn_LatitudeExp.isDone(False)

            If txtLatitudeExp.Text <> "" Then
                If IsNumeric(txtLatitudeExp.Text) = True Then
                    ' Both bounds are exclusive: 51.5 and -89.9 pass, while 90 and -90 are
                    ' rejected.
                    If CDbl(sender.Text) >= 90 Or CDbl(sender.Text) <= -90 Then
                        MsgBox("Please enter a valid latitude (between 90 and -90)", MsgBoxStyle.Critical, "Error")
                    Else
                        ' The value goes to the climate record in the column of the selected
                        ' climate entry, to the case, and to the slider.
                        Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Latitude = sender.Text
                        Cases(Caseid).Latitude = sender.Text
                        trackLatitudeExp.Value = sender.Text
                        Me.warn_LatitudeExp.isDone(True)
                        ' The engine reruns only after a value passes every check.
                        Me.RunAdmitEngine(-999)

                    End If
                Else
                    MsgBox("Please enter a valid latitude", MsgBoxStyle.Critical, "Error")
                End If
            End If
            ' In the custom-data branch the results panel is repainted after every edit, valid or
            ' not.
            Me.pnlPDAResults_Paint()
        Else
            ' Without custom climate data the text is stored unchecked and the warning cleared,
            ' and neither the engine nor the results panel is rerun.
            Cases(Caseid).Latitude = sender.Text
            trackLatitudeExp.Value = sender.Text
            Me.warn_LatitudeExp.isDone(True)
        End If

    End Sub
    Private Sub txtAltitudeExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtAltitudeExp.TextChanged

        ' Both the climate record and the case are set to -999 first. Any numeric altitude is
        ' accepted, with no range limit.
        If Cases(Caseid).IsCustomClimateData = True Then
            Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Altitude = -999
            Cases(Caseid).Altitude = -999
            Me.warn_AltitudeExp.isDone(False)

            If txtAltitudeExp.Text <> "" Then
                If IsNumeric(txtAltitudeExp.Text) = True Then
                    Cases(Caseid).CliDat(0, cmbClimateDataExp.SelectedIndex).Altitude = sender.text
                    Cases(Caseid).Altitude = sender.text
                    Me.warn_AltitudeExp.isDone(True)
                    Me.RunAdmitEngine(-999)

                Else
                    MsgBox("Please enter a valid altitude", MsgBoxStyle.Critical, "Error")
                End If
            End If
            Me.pnlPDAResults_Paint()
        Else
            ' Stored unchecked, as for latitude without custom data.
            Cases(Caseid).Altitude = sender.text
            Me.warn_AltitudeExp.isDone(True)

        End If
    End Sub
    Private Sub txtGroundReflectanceExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtGroundReflectanceExp.TextChanged

        ' The warning is raised before the checks and cleared only on a valid value.
        Me.warn_GroundReflectanceExp.isDone(False)

        If txtGroundReflectanceExp.Text <> "" Then
            If IsNumeric(txtGroundReflectanceExp.Text) = True Then
                ' Zero and any positive value pass, with no upper limit.
                If CDbl(sender.Text) < 0 Then
                    MsgBox("Please enter a valid ground reflectance (greater than zero)", MsgBoxStyle.Critical, "Error")

                Else
                    Cases(Caseid).GroundReflectance = CSng(txtGroundReflectanceExp.Text)
                    Me.warn_GroundReflectanceExp.isDone(True)
                    Me.RunAdmitEngine(-999)
                End If

            Else
                MsgBox("Please enter a valid ground reflectance", MsgBoxStyle.Critical, "Error")
            End If
        Else
            ' Empty text marks the value unset with -999, while rejected text leaves the earlier
            ' value in place.
            Cases(Caseid).GroundReflectance = -999
        End If

        Me.pnlPDAResults_Paint()

    End Sub
    Private Sub txtPcgRad_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtPcgRad.TextChanged

        ' Unlike ground reflectance, the value is reset to -999 first, so rejected input leaves it
        ' unset. Accepted values run from 0 to 100 inclusive.
        Cases(Caseid).sngPcgRad = -999
        Me.warn_PcgRad.isDone(False)
        If sender.Text <> "" Then
            If IsNumeric(sender.Text) = True Then
                If CDbl(sender.Text) > 100 Or CDbl(sender.Text) < 0 Then
                    MsgBox("Please enter a valid percentage", MsgBoxStyle.Critical, "Error")
                Else
                    Cases(Caseid).sngPcgRad = CSng(sender.Text)

                    ' Keeps the slider in step with the typed percentage.
                    trackPcgRad.Value = sender.Text
                    Me.warn_PcgRad.isDone(True)
                    Me.RunAdmitEngine(-999)
                End If
            Else
                MsgBox("Please enter a valid percentage", MsgBoxStyle.Critical, "Error")
            End If

        End If

        Me.pnlPDAResults_Paint()

    End Sub

    ''"Exposed New" Tab Code: SURFACE TAB/ASSOCIATED GRAPHICS
    Private Sub cbContainsWindowExp_Unchecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles cbContainsWindowExp.Unchecked
        ' Clears the window flag for the current surface and blanks and disables every
        ' window-size, glazing and shading control. Blanking a fin, overhang or sill box raises
        ' its TextChanged handler, whose empty branch writes 0 into the matching sngPDA_SHD slot.
        Cases(Caseid).boolContainsWindow(intSurface) = False
        ExpWindow.Visibility = System.Windows.Visibility.Collapsed

        comboGlazingTypeExp.SelectedIndex = -1

        ' With no window no glazing is needed, so the glazing warning is marked done.
        warn_GlazingExp.isDone(True)

        Me.txtWindowLengthExp.Text = ""
        Me.lblWindowLength.IsEnabled = False
        Me.txtWindowLengthExp.IsEnabled = False
        Me.scrollWindowLengthExp.IsEnabled = False
        Me.lblWindowLengthUnits.IsEnabled = False

        Me.txtWindowHeightExp.Text = ""
        Me.lblWindowHeight.IsEnabled = False
        Me.txtWindowHeightExp.IsEnabled = False
        Me.scrollWindowHeightExp.IsEnabled = False
        Me.lblWindowHeightUnits.IsEnabled = False

        Me.txtWindowMultiplier.Text = ""
        Me.txtWindowMultiplier.IsEnabled = False
        Me.scrollWindowMultiplier.IsEnabled = False

        Me.lblGlazingType.IsEnabled = False
        Me.comboGlazingTypeExp.IsEnabled = False

        ' Zeroes the surface's two glass values so no glazing remains counted for it.
        Cases(Caseid).sngSFGlass(intSurface) = 0
        Cases(Caseid).sngSFDelGl(intSurface) = 0

        Me.lblShdDepth.IsEnabled = False
        Me.lblShdDist.IsEnabled = False

        Me.lblLeftFin.IsEnabled = False
        Me.txtLeftFinDepthExp.IsEnabled = False
        Me.scrollLeftFinDepthExp.IsEnabled = False
        Me.txtLeftFinDepthExp.Text = ""
        Me.txtLeftFinDistExp.IsEnabled = False
        Me.scrollLeftFinDistExp.IsEnabled = False
        Me.txtLeftFinDistExp.Text = ""

        Me.lblRightFin.IsEnabled = False
        Me.txtRightFinDepthExp.IsEnabled = False
        Me.scrollRightFinDepthExp.IsEnabled = False
        Me.txtRightFinDepthExp.Text = ""
        Me.txtRightFinDistExp.IsEnabled = False
        Me.scrollRightFinDistExp.IsEnabled = False
        Me.txtRightFinDistExp.Text = ""

        Me.lblOverhang.IsEnabled = False
        Me.txtOverhangDepthExp.IsEnabled = False
        Me.scrollOverhangDepthExp.IsEnabled = False
        Me.txtOverhangDepthExp.Text = ""
        Me.txtOverhangDistExp.IsEnabled = False
        Me.scrollOverhangDistExp.IsEnabled = False
        Me.txtOverhangDistExp.Text = ""

        Me.lblSill.IsEnabled = False
        Me.txtSillDepthExp.IsEnabled = False
        Me.scrollSillDepthExp.IsEnabled = False
        Me.txtSillDepthExp.Text = ""
        Me.txtSillDistExp.IsEnabled = False
        Me.scrollSillDistExp.IsEnabled = False
        Me.txtSillDistExp.Text = ""

        Me.cmbBlindExp.IsEnabled = False
        ' Resets the blind choice to the first entry.
        Me.cmbBlindExp.SelectedIndex = 0

        ' Disables the fifth context-menu item while the surface has no window.
        Me.myContextMenu.Items(4).isEnabled = False
        Me.pic3DView_Paint()

    End Sub


    ''PDA FIN BOXES
    Private Sub txtLeftFinDepthExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtLeftFinDepthExp.TextChanged

        ' In the handlers that follow, the first index of sngPDA_SHD picks the dimension: 0 and 1
        ' are left fin depth and distance, 2 and 3 are right fin, 4 and 5 are overhang, and 7 and
        ' 8 are sill. The second index is always 0. Empty text stores 0, non-numeric text keeps
        ' the old value, and no sign check is made.
        If txtLeftFinDepthExp.Text <> "" Then
            If IsNumeric(txtLeftFinDepthExp.Text) = True Then
                Cases(Caseid).sngPDA_SHD(0, 0, intSurface) = CSng(txtLeftFinDepthExp.Text)
                Me.RunAdmitEngine(-999)
            Else
                MsgBox("Please enter a valid left fin depth", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).sngPDA_SHD(0, 0, intSurface) = 0
        End If

        ' The 3D view is repainted even after rejected input.
        Me.pic3DView_Paint()

    End Sub

    Private Sub txtLeftFinDistExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtLeftFinDistExp.TextChanged

        If txtLeftFinDistExp.Text <> "" Then
            If IsNumeric(txtLeftFinDistExp.Text) = True Then
                Cases(Caseid).sngPDA_SHD(1, 0, intSurface) = CSng(txtLeftFinDistExp.Text)
                Me.RunAdmitEngine(-999)
            Else
                MsgBox("Please enter a valid left fin distance", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).sngPDA_SHD(1, 0, intSurface) = 0
        End If

        Me.pic3DView_Paint()
    End Sub

    Private Sub txtRightFinDepthExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtRightFinDepthExp.TextChanged

        If txtRightFinDepthExp.Text <> "" Then
            If IsNumeric(txtRightFinDepthExp.Text) = True Then
                Cases(Caseid).sngPDA_SHD(2, 0, intSurface) = CSng(txtRightFinDepthExp.Text)
                Me.RunAdmitEngine(-999)
            Else
                MsgBox("Please enter a valid right fin depth", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).sngPDA_SHD(2, 0, intSurface) = 0
        End If

        Me.pic3DView_Paint()
    End Sub

    Private Sub txtRightFinDistExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtRightFinDistExp.TextChanged

        If txtRightFinDistExp.Text <> "" Then

            If IsNumeric(txtRightFinDistExp.Text) = True Then
                Cases(Caseid).sngPDA_SHD(3, 0, intSurface) = CSng(txtRightFinDistExp.Text)
                Me.RunAdmitEngine(-999)
            Else
                MsgBox("Please enter a valid right fin distance", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).sngPDA_SHD(3, 0, intSurface) = 0
        End If

        Me.pic3DView_Paint()
    End Sub

    Private Sub txtOverhangDepthExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtOverhangDepthExp.TextChanged

        If txtOverhangDepthExp.Text <> "" Then
            If IsNumeric(txtOverhangDepthExp.Text) = True Then
                Cases(Caseid).sngPDA_SHD(4, 0, intSurface) = CSng(txtOverhangDepthExp.Text)
                Me.RunAdmitEngine(-999)
            Else
                MsgBox("Please enter a valid overhang depth", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).sngPDA_SHD(4, 0, intSurface) = 0
        End If

        Me.pic3DView_Paint()
    End Sub

    Private Sub txtOverhangDistExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtOverhangDistExp.TextChanged

        If txtOverhangDistExp.Text <> "" Then
            If IsNumeric(txtOverhangDistExp.Text) = True Then
                Cases(Caseid).sngPDA_SHD(5, 0, intSurface) = CSng(txtOverhangDistExp.Text)
                Me.RunAdmitEngine(-999)
            Else
                MsgBox("Please enter a valid overhang distance", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).sngPDA_SHD(5, 0, intSurface) = 0
        End If

        Me.pic3DView_Paint()
    End Sub

    Private Sub txtSillDepthExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtSillDepthExp.TextChanged

        If txtSillDepthExp.Text <> "" Then
            If IsNumeric(txtSillDepthExp.Text) = True Then
                Cases(Caseid).sngPDA_SHD(7, 0, intSurface) = CSng(txtSillDepthExp.Text)
                Me.RunAdmitEngine(-999)

            Else
                MsgBox("Please enter a valid sill depth", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).sngPDA_SHD(7, 0, intSurface) = 0
        End If

        Me.pic3DView_Paint()
    End Sub

    Private Sub txtSillDistExp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtSillDistExp.TextChanged

        If txtSillDistExp.Text <> "" Then
            If IsNumeric(txtSillDistExp.Text) = True Then
                Cases(Caseid).sngPDA_SHD(8, 0, intSurface) = CSng(txtSillDistExp.Text)
                Me.RunAdmitEngine(-999)

            Else
                MsgBox("Please enter a valid sill distance", MsgBoxStyle.Critical, "Error")
            End If
        Else
            Cases(Caseid).sngPDA_SHD(8, 0, intSurface) = 0
        End If

        Me.pic3DView_Paint()
    End Sub


    Private Sub cmbExposure_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbExposure.SelectionChanged


        ' Indexes 0 to 2 fill the box from a preset and lock it. In SI units the preset is a named
        ' constant; in other units a fixed literal is passed to FormatSF with 4.
        Select Case cmbExposure.SelectedIndex
            Case 0
                If MyProject.UnitSystem = "SI" Then
                    txtExtHTC.Text = EXT_HTC_SHELTERED
                Else
                    txtExtHTC.Text = FormatSF(2.2014793941528707, 4)

                End If
                txtExtHTC.IsEnabled = False

            Case 1
                If MyProject.UnitSystem = "SI" Then
                    txtExtHTC.Text = EXT_HTC_NORMAL
                Else
                    txtExtHTC.Text = FormatSF(2.941176470588235, 4)
                End If
                txtExtHTC.IsEnabled = False

            Case 2
                If MyProject.UnitSystem = "SI" Then
                    txtExtHTC.Text = EXT_HTC_EXPOSED
                Else
                    txtExtHTC.Text = FormatSF(5.8647411060232475, 4)

                End If
                txtExtHTC.IsEnabled = False

            Case 3
                ' The custom choice only unlocks the box and keeps the current text. Any other
                ' index, such as -1 when nothing is selected, changes nothing.
                txtExtHTC.IsEnabled = True

        End Select

    End Sub

End Class
