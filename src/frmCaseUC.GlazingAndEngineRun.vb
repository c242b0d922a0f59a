' Handles the window size and glazing inputs for the selected surface (intSurface) of the current
' case (Cases(Caseid)) and recalculates after each change. Text boxes are checked against the room
' dimensions and stored, with window area kept as height times length. Sliders copy their values
' into the U and g text boxes, whose handlers store the values, call GET_GLASS and MakeELEDAT, and
' record a per-surface error code. checkMaterials and RunAdmitEngine then rebuild the completeness
' ticks, recompute the surface's layer properties, and run AdmitEngine only when every surface and
' input section is complete. -999 marks an unset value throughout.
Imports System.Runtime.InteropServices

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Sets fullMatData True only when each surface up to intNumb_Surfaces has at least one layer
    ''' and every layer is thicker than zero. Any surface with a window must also have U and g
    ''' values above -999 and a zero glass error code from the last GET_GLASS call. With zero
    ''' surfaces the loop never runs and the result stays False.
    ''' </summary>
    Private Sub checkMaterials()
        fullMatData = False

        'There are six surfaces (index 0 to 5)
        Dim j As Integer = 0
        For intSurf As Integer = 0 To Cases(Caseid).intNumb_Surfaces - 1
            ' A surface with no layers fails the whole check at once.
            If Cases(Caseid).NLAY_in(intSurf) > 0 Then
                For j = 1 To Cases(Caseid).NLAY_in(intSurf)
                    ' One non-positive thickness ends the layer loop with False, and the check
                    ' just below ends the surface loop.
                    If Cases(Caseid).sngThickness(intSurf, j - 1) > 0 Then
                        fullMatData = True
                    Else
                        fullMatData = False
                        Exit For
                    End If
                Next
            Else
                fullMatData = False
                Exit For
            End If

            If fullMatData = False Then
                Exit For
            End If

            ' Glazing is checked only after the surface's layers have passed, so a window cannot
            ' rescue a surface with bad layers.
            If Cases(Caseid).boolContainsWindow(intSurf) = True Then
                If Cases(Caseid).sngGlazingUValue(intSurf) > -999 And Cases(Caseid).snggValue(intSurf) > -999 Then
                    ' Get_glassIERR is filled per surface by the U and g text handlers, so a U/g
                    ' pair rejected by GET_GLASS keeps the materials tick off.
                    If Get_glassIERR(intSurf) = 0 Then
                        fullMatData = True
                    Else
                        fullMatData = False
                        Exit For
                    End If
                Else
                    fullMatData = False
                    Exit For
                End If
            End If

            If fullMatData = False Then
                Exit For
            End If
        Next

        If fullMatData = True Then
            warn_materialcomboExp.isDone(True)
        Else
            warn_materialcomboExp.isDone(False)
        End If
    End Sub
    ''' <summary>
    ''' Validates the window width for the current surface against the wall it sits on, scaled by
    ''' the surface's window multiplier. It then stores the width and area, reruns the engine and
    ''' redraws the 3D view.
    ''' </summary>
    Private Sub txtWindowLengthExp_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtWindowLengthExp.TextChanged
        ' Ret codes: 0 valid, 1 not a number (also any intSurface outside 0 to 5), 2 wider than
        ' the wall.
        Dim Ret As Integer = 1
        If Not txtWindowLengthExp.Text = "" Then
            If IsNumeric(txtWindowLengthExp.Text) Then
                Select Case intSurface
                    Case 0, 2 'Front/Back
                        ' Example: width 2 with multiplier 3 gives 6, and against a PDALength of 5
                        ' that gives Ret = 2.
                        If (Convert.ToSingle(txtWindowLengthExp.Text) * Cases(Caseid).intWindowMult(intSurface)) <= Cases(Caseid).PDALength Then
                            Ret = 0
                        Else
                            Ret = 2
                        End If
                    Case 1, 3 'Left/Right
                        If (Convert.ToSingle(txtWindowLengthExp.Text) * Cases(Caseid).intWindowMult(intSurface)) <= Cases(Caseid).PDADepth Then
                            Ret = 0
                        Else
                            Ret = 2
                        End If
                    Case 4, 5 'Ceiling/Floor
                        ' Ceiling and floor widths are bounded by PDADepth, the same as the side
                        ' walls.
                        If (Convert.ToSingle(txtWindowLengthExp.Text) * Cases(Caseid).intWindowMult(intSurface)) <= Cases(Caseid).PDADepth Then
                            Ret = 0
                        Else
                            Ret = 2
                        End If
                End Select
            End If
            If Ret = 0 Then  'valid, assign value
                Cases(Caseid).sngWindowLength(intSurface) = Convert.ToSingle(txtWindowLengthExp.Text)
                ' Area uses the height already stored, so entering the width first gives area 0
                ' until a height exists.
                Cases(Caseid).sngWindowArea(intSurface) = Cases(Caseid).sngWindowHeight(intSurface) * Cases(Caseid).sngWindowLength(intSurface)
                Call RunAdmitEngine()
            ElseIf Ret = 1 Then 'invalid
                ' The invalid-number path zeroes the stored values but neither resets the text nor
                ' reruns the engine.
                MsgBox("Please enter a valid window width", MsgBoxStyle.Critical, "Error")
                Cases(Caseid).sngWindowLength(intSurface) = 0
                Cases(Caseid).sngWindowArea(intSurface) = 0
            Else
                MsgBox("Window width greater than wall dimension. Please enter a valid window width", MsgBoxStyle.Critical, "Error")
                Cases(Caseid).sngWindowLength(intSurface) = 0
                Cases(Caseid).sngWindowArea(intSurface) = 0
                ' Writing "0" back into the box raises TextChanged again, so the handler runs a
                ' second time with the value 0.
                sender.Text = 0
            End If
        Else
            ' An empty box counts as no window width, and the engine is rerun with a zero area.
            Cases(Caseid).sngWindowLength(intSurface) = 0
            Cases(Caseid).sngWindowArea(intSurface) = 0
            Call RunAdmitEngine()
        End If
        pic3DView_Paint()
    End Sub
    ''' <summary>
    ''' Works like the width handler, but without the window multiplier. Walls are bounded by
    ''' PDAHeight, and ceiling and floor by PDALength.
    ''' </summary>
    Private Sub txtWindowHeightExp_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtWindowHeightExp.TextChanged
        Dim Ret As Integer = 1
        If Not txtWindowHeightExp.Text = "" Then
            If IsNumeric(txtWindowHeightExp.Text) Then
                Select Case intSurface
                    Case 0, 1, 2, 3 'Front/Back/Left/Right
                        If Convert.ToSingle(txtWindowHeightExp.Text) <= Cases(Caseid).PDAHeight Then
                            Ret = 0
                        Else
                            Ret = 2
                        End If
                    Case 4, 5 'ceiling/floor
                        If Convert.ToSingle(txtWindowHeightExp.Text) <= Cases(Caseid).PDALength Then
                            Ret = 0
                        Else
                            Ret = 2
                        End If
                End Select
            End If
            If Ret = 0 Then  'valid, assign value
                Cases(Caseid).sngWindowHeight(intSurface) = Convert.ToSingle(txtWindowHeightExp.Text)
                ' Area is recomputed from the stored length, so the two handlers can be used in
                ' either order.
                Cases(Caseid).sngWindowArea(intSurface) = Cases(Caseid).sngWindowHeight(intSurface) * Cases(Caseid).sngWindowLength(intSurface)
                Call RunAdmitEngine()
            ElseIf Ret = 1 Then 'invalid
                MsgBox("Please enter a valid window height", MsgBoxStyle.Critical, "Error")
                Cases(Caseid).sngWindowHeight(intSurface) = 0
                Cases(Caseid).sngWindowArea(intSurface) = 0
            Else
                MsgBox("Window height greater than wall dimension. Please enter a valid window height", MsgBoxStyle.Critical, "Error")
                Cases(Caseid).sngWindowHeight(intSurface) = 0
                Cases(Caseid).sngWindowArea(intSurface) = 0
                ' As with width, writing "0" re-enters this handler with a zero height.
                sender.Text = 0
            End If
        Else
            Cases(Caseid).sngWindowHeight(intSurface) = 0
            Cases(Caseid).sngWindowArea(intSurface) = 0
            Call RunAdmitEngine()
        End If
        pic3DView_Paint()
    End Sub
    Private Sub comboGlazingTypeExp_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles comboGlazingTypeExp.SelectionChanged
        ' Changes made while the form is still loading are ignored, so loaded case data is not
        ' overwritten.
        If boolCaseFormLoaded = True Then
            Cases(Caseid).intGlazingType(intSurface) = comboGlazingTypeExp.SelectedIndex

            Cases(Caseid).intGlazingType(intSurface) = comboGlazingTypeExp.SelectedIndex  'specify custom glass parameters

            ' All U and g controls are disabled first, and only the custom branch enables them
            ' again.
            lblUValue1.IsEnabled = False
            trackUValueExp.IsEnabled = False
            lblUVAL1Exp.IsEnabled = False
            lblPDAUnits4.IsEnabled = False
            lblgValue1.IsEnabled = False
            trackgValueExp.IsEnabled = False
            lblgVAL1Exp.IsEnabled = False


            ' 0 is double glazing, 1 is triple and 2 is custom. Only custom enables the U and g
            ' controls, and any other index means no window, with both values set to -999.
            If Cases(Caseid).intGlazingType(intSurface) = 0 Then 'double glass
                ' Setting a slider raises its ValueChanged when the value differs, which writes
                ' the label text and runs the U or g text handler. That handler updates the stored
                ' value before the checks below.
                trackUValueExp.Value = sngUDoubleGlazed
                trackgValueExp.Value = snggDoubleGlazed
            ElseIf Cases(Caseid).intGlazingType(intSurface) = 1 Then  ' triple glass
                trackUValueExp.Value = sngUTripleGlazed
                trackgValueExp.Value = snggTripleGlazed
            ElseIf Cases(Caseid).intGlazingType(intSurface) = 2 Then  'custom

                lblUValue1.IsEnabled = True
                trackUValueExp.IsEnabled = True
                lblUVAL1Exp.IsEnabled = True
                lblPDAUnits4.IsEnabled = True
                lblgValue1.IsEnabled = True
                trackgValueExp.IsEnabled = True
                lblgVAL1Exp.IsEnabled = True

            Else 'no windows
                ' Any index other than 0, 1 or 2 marks both values as unset.
                Cases(Caseid).sngGlazingUValue(intSurface) = -999
                Cases(Caseid).snggValue(intSurface) = -999
            End If
            'draw value or unused value

            'draw U Value
            If Cases(Caseid).sngGlazingUValue(intSurface) > -1 Then
                ' Any stored value above -1 is shown. Otherwise the slider and text are cleared,
                ' and clearing the text runs its handler, which also stores -999.
                lblUVAL1Exp.Text = FormatSF(Cases(Caseid).sngGlazingUValue(intSurface), 3)
            Else
                trackUValueExp.Value = 0
                lblUVAL1Exp.Text = ""
                Cases(Caseid).sngGlazingUValue(intSurface) = -999
            End If
            'draw G Value
            If Cases(Caseid).snggValue(intSurface) > -1 Then
                lblgVAL1Exp.Text = FormatSF(Cases(Caseid).snggValue(intSurface), 3)
            Else
                trackgValueExp.Value = 0
                lblgVAL1Exp.Text = ""
                Cases(Caseid).snggValue(intSurface) = -999
            End If

            'set global variables
            Call MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
            ' MakeELEDAT receives whatever glass coefficients were last set in the Get_glass
            ' globals.
            Call RunAdmitEngine()
        End If
    End Sub
    ''' <summary>
    ''' Turns the U text into a stored U value and recomputes glass properties when a g value is
    ''' also present.
    ''' </summary>
    Private Sub lblUVAL1Exp_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles lblUVAL1Exp.TextChanged
        validGlazingUg.Text = ""
        ' The stored U is reset before validation, so any rejected or empty entry leaves it at
        ' -999 for checkMaterials.
        Cases(Caseid).sngGlazingUValue(intSurface) = -999
        Dim sngAO, sngPO, sngTOO, sngAI, sngPI, sngTI As Single
        Dim intIERR As Integer
        ' A surface without a window has no glazing to check, so the glazing tick is set and no
        ' engine run happens.
        If Cases(Caseid).boolContainsWindow(intSurface) = False Then
            warn_GlazingExp.isDone(True)
            Exit Sub
        Else
            warn_GlazingExp.isDone(False)
        End If
        If Not lblUVAL1Exp.Text = "" Then
            'numeric?
            If IsNumeric(lblUVAL1Exp.Text) Then
                'Is value greater than 0 and less than the value set in the file for U_min, U_max?
                If System.Convert.ToSingle(lblUVAL1Exp.Text) > trackUValueExp.Maximum Or System.Convert.ToSingle(lblUVAL1Exp.Text) < trackUValueExp.Minimum Then
                    ' The accepted range is the slider's own Minimum and Maximum.
                    MsgBox("Please enter a valid U value", MsgBoxStyle.Critical, "Error")
                Else    'valid, assign value
                    Cases(Caseid).sngGlazingUValue(intSurface) = Convert.ToSingle(lblUVAL1Exp.Text)
                    ' Moving the slider raises ValueChanged, which writes the label text again, so
                    ' the stored U and the slider stay in step.
                    trackUValueExp.Value = Convert.ToSingle(lblUVAL1Exp.Text)
                    If IsNumeric(lblgVAL1Exp.Text) Then
                        ' GET_GLASS always takes the index-0 surface resistances and the stored g
                        ' value. It returns six coefficients and an error code by reference.
                        Call GET_GLASS(Convert.ToSingle(lblUVAL1Exp.Text), (Cases(Caseid).snggValue(intSurface)), (Cases(Caseid).Rsi_in(0)), (Cases(Caseid).Rso_in(0)), sngAO, sngPO, sngTOO, sngAI, sngPI, sngTI, intIERR)

                        ' Coefficients are rounded to two decimals before they are stored
                        ' globally, for example 0.456 becomes 0.46.
                        Get_glassAO = Math.Round(sngAO, 2)
                        Get_glassPO = Math.Round(sngPO, 2)
                        Get_glassTOO = Math.Round(sngTOO, 2)
                        Get_glassAI = Math.Round(sngAI, 2)
                        Get_glassPI = Math.Round(sngPI, 2)
                        Get_glassTI = Math.Round(sngTI, 2)
                        ' The error code is kept per surface because checkMaterials reads it later
                        ' for every surface that has a window.
                        Get_glassIERR(intSurface) = intIERR
                        'checks if this is a valid combination of U and G value
                        If intIERR = 0 Then
                            warn_GlazingExp.isDone(True)
                        Else
                            validGlazingUg.Text = "This combination of U and g values is not valid."
                        End If
                        Call MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
                    End If
                End If
            Else
                MsgBox("Please enter a valid U value", MsgBoxStyle.Critical, "Error")
            End If

        End If
        ' These calls run on every path except the no-window exit, so the ticks and results always
        ' match the latest U text.
        Call checkMaterials()
        Call RunAdmitEngine()
    End Sub

    ''' <summary>
    ''' The slider only writes the text box, and all validation and storage happen in
    ''' lblUVAL1Exp_TextChanged.
    ''' </summary>
    Private Sub trackUValueExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of System.Double)) Handles trackUValueExp.ValueChanged
        lblUVAL1Exp.Text = Convert.ToSingle(trackUValueExp.Value).ToString
    End Sub

    ''' <summary>
    ''' Mirrors the U handler for the g value, resetting the stored g to -999 before validation.
    ''' </summary>
    Private Sub lblgVAL1Exp_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles lblgVAL1Exp.TextChanged
        validGlazingUg.Text = ""
        Cases(Caseid).snggValue(intSurface) = -999
        Dim sngAO, sngPO, sngTOO, sngAI, sngPI, sngTI As Single
        Dim intIERR As Integer
        If Cases(Caseid).boolContainsWindow(intSurface) = False Then
            warn_GlazingExp.isDone(True)
            Exit Sub
        Else
            warn_GlazingExp.isDone(False)
        End If
        If Not lblgVAL1Exp.Text = "" Then
            'numeric?
            If IsNumeric(lblgVAL1Exp.Text) Then
                'Is value greater than 0 and less than the value set in the file for U_min, U_max?
                If System.Convert.ToSingle(lblgVAL1Exp.Text) > trackgValueExp.Maximum Or System.Convert.ToSingle(lblgVAL1Exp.Text) < trackgValueExp.Minimum Then
                    MsgBox("Please enter a valid g value", MsgBoxStyle.Critical, "Error")
                Else    'valid, assign value
                    Cases(Caseid).snggValue(intSurface) = Convert.ToSingle(lblgVAL1Exp.Text)
                    trackgValueExp.Value = Convert.ToSingle(lblgVAL1Exp.Text)
                    If IsNumeric(lblUVAL1Exp.Text) Then
                        ' The stored U value is passed here, so a U entry rejected earlier goes in
                        ' as -999 even though the U text is numeric.
                        Call GET_GLASS((Cases(Caseid).sngGlazingUValue(intSurface)), Convert.ToSingle(lblgVAL1Exp.Text), (Cases(Caseid).Rsi_in(0)), (Cases(Caseid).Rso_in(0)), sngAO, sngPO, sngTOO, sngAI, sngPI, sngTI, intIERR)

                        Get_glassAO = Math.Round(sngAO, 2)
                        Get_glassPO = Math.Round(sngPO, 2)
                        Get_glassTOO = Math.Round(sngTOO, 2)
                        Get_glassAI = Math.Round(sngAI, 2)
                        Get_glassPI = Math.Round(sngPI, 2)
                        Get_glassTI = Math.Round(sngTI, 2)
                        ' The per-surface error code is overwritten by whichever of the U or g
                        ' handlers ran last.
                        Get_glassIERR(intSurface) = intIERR

                        'checks if this is a valid combination of U and G value
                        If intIERR = 0 Then
                            warn_GlazingExp.isDone(True)
                        Else
                            validGlazingUg.Text = "This combination of U and g values is not valid."
                        End If
                        Call MakeELEDAT(Get_glassAO, Get_glassPO, Get_glassTOO, Get_glassAI, Get_glassPI, Get_glassTI)
                    End If
                End If
            Else
                MsgBox("Please enter a valid g value", MsgBoxStyle.Critical, "Error")
            End If

        End If
        ' Materials and the engine are refreshed after each g edit, whether or not the pair was
        ' accepted.
        Call checkMaterials()
        Call RunAdmitEngine()
    End Sub
    ''' <summary>
    ''' Forwards slider moves to the g text handler, which does the validation.
    ''' </summary>
    Private Sub trackgValueExp_ValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedPropertyChangedEventArgs(Of System.Double)) Handles trackgValueExp.ValueChanged
        lblgVAL1Exp.Text = Convert.ToSingle(trackgValueExp.Value).ToString
    End Sub

#Region "Run Admit Engine"
    ''' <summary>
    ''' i_surf defaults to -999, which means the currently selected surface. A negative surface
    ''' skips the layer calculation but still runs the completeness check and the engine gate.
    ''' </summary>
    Private Sub RunAdmitEngine(Optional ByVal i_surf As Integer = -999)
        ' The materials tick is cleared up front and set again only by the completeness loop
        ' below.
        warn_materialcomboExp.isDone(False)
        If i_surf = -999 Then
            i_surf = intSurface
        End If
        Dim bTHK As Boolean = False
        Dim bTHKFull As Boolean = False
        Dim C As Integer    'layer counter
        Dim NewWL As Double
        Dim indx As Integer
        If i_surf > -1 Then ' not a ground floor
            ' bTHK ends True only if every layer is thicker than zero. With no layers the loop
            ' never runs and bTHK stays False, so the surface's stored results keep their old
            ' values.
            For C = 1 To Cases(Caseid).NLAY_in(i_surf)
                If Cases(Caseid).sngThickness(i_surf, C - 1) > 0 Then
                    bTHK = True
                Else
                    bTHK = False
                    Exit For
                End If
            Next
        Else
            bTHK = False
        End If

        If bTHK Then    'All wall thicknesses must be specified and > 0 for ITYPs 2 or 4 or if we have ITYP > 0
            ' Case arrays are zero-based by layer and the engine input arrays are one-based, hence
            ' C - 1 against C.
            For C = 1 To Cases(Caseid).NLAY_in(i_surf)
                If Cases(Caseid).intWallMaterialID(i_surf, C - 1) > -1 Then
                    T_in(C) = Cases(Caseid).sngThickness(i_surf, C - 1)
                    ' The last two fabric IDs are the cavity types. For example, with NumOfFabrics
                    ' 20, ID 18 gives IGAP 1 (vertical) and ID 19 gives IGAP 2 (horizontal).
                    If Cases(Caseid).intWallMaterialID(i_surf, C - 1) = modGlobals.MaterialFile.NumOfFabrics - 1 - 1 Then 'vertical unventilated air cavity
                        IGAP_in(C) = 1
                    ElseIf Cases(Caseid).intWallMaterialID(i_surf, C - 1) = modGlobals.MaterialFile.NumOfFabrics - 1 Then  'horizontal unventilated cavity - used only for low slope criterion
                        IGAP_in(C) = 2 'horizontal unventilated cavity
                    Else
                        IGAP_in(C) = 0 'not an airspace
                    End If
                    CON_in(C) = modGlobals.MaterialFile.Fabrics(CInt(Cases(Caseid).intWallMaterialID(i_surf, C - 1))).ThermalConductivity
                    RHO_in(C) = modGlobals.MaterialFile.Fabrics(CInt(Cases(Caseid).intWallMaterialID(i_surf, C - 1))).Density
                    CP_in(C) = modGlobals.MaterialFile.Fabrics(CInt(Cases(Caseid).intWallMaterialID(i_surf, C - 1))).SpecificHeat
                    Res_in(C) = 1 ' normally 1 for solid materials; maybe asked later
                End If
            Next C
            ' A positive sngIAMEXT selects ITyp 4, and anything else selects ITyp 2.
            If Cases(Caseid).sngIAMEXT(i_surf) > 0 Then '-1 is undefined, except for first floor 0 is undefined (it is insulated above)
                ITyp_in = 4
            Else
                ITyp_in = 2
            End If

            ' Surfaces 0 to 3 use surface-resistance set 0, and ceiling and floor use set 1.
            If i_surf <= 3 Then '0,1,2,3 i.e. windows/ walls
                indx = 0
            Else '4,5 i.e. floor/ceiling
                indx = 1
            End If
            ' AdcalcVB returns the U, Y and decrement values, their lags, and the areal heat
            ' capacity through the out variables and fills RLAY_in.
            Call AdcalcVB(Cases(Caseid).NLAY_in(i_surf), 1, Cases(Caseid).Rso_in(indx), Cases(Caseid).Rsi_in(indx), ITyp_in, IGAP_in, T_in, CON_in, RHO_in, CP_in, Res_in, _
            outy, outPHIY, outF, outPHIF, outSF, outPHISF, outUWAL, outArealHeatCapacity, _
            RLAY_in)
            ' RLAY_in from AdcalcVB is an input here, so this call must follow it.
            CalcInternalHeatCapacities(IGAP_in, Cases(Caseid).NLAY_in(i_surf), CON_in, T_in, RLAY_in, outCmUserSpecifiedDepth _
                    , CP_in, RHO_in, outCm100, outCm30, outCmUser, outCm100Depth, outCm30Depth, outCmUserDepth)
            ' For ITyp 2 the Y lag from AdcalcVB is replaced by the value Calc_Internal_PHIY
            ' returns in NewWL.
            If ITyp_in = 2 Then
                Calc_Internal_PHIY(outPHIY, NewWL, Cases(Caseid).NLAY_in(i_surf), 1, Cases(Caseid).Rso_in(indx), Cases(Caseid).Rsi_in(indx), ITyp_in, IGAP_in, T_in, CON_in, RHO_in, CP_in, Res_in)
                outPHIY = NewWL
            End If

            Cases(Caseid).sngUValue(i_surf) = outUWAL
            Cases(Caseid).sngYValue(i_surf) = outy
            Cases(Caseid).sngLagY(i_surf) = outPHIY
            Cases(Caseid).sngDFact(i_surf) = outF
            Cases(Caseid).sngLagDFact(i_surf) = outPHIF
            Cases(Caseid).sngSF(i_surf) = outSF
            Cases(Caseid).sngSFLag(i_surf) = outPHISF
            Cases(Caseid).sngArealHeatCap(i_surf) = outArealHeatCapacity
            ' sngKVAL takes the Cm100 heat capacity.
            Cases(Caseid).sngKVAL(i_surf) = outCm100

            'Designated ground floor
            Call GroundFloor()
        End If

        'check for complete set of data
        fullMatData = False
        ' All six surfaces are checked here, unlike the intNumb_Surfaces bound in checkMaterials.
        ' The loop stops at the first surface with no layers or with a non-positive thickness.
        For L As Integer = 0 To 5
            If Cases(Caseid).NLAY_in(L) > 0 Then
                For C = 1 To Cases(Caseid).NLAY_in(L)
                    If Cases(Caseid).sngThickness(L, C - 1) > 0 Then
                        bTHKFull = True
                        fullMatData = True
                        warn_materialcomboExp.isDone(True)
                    Else
                        bTHKFull = False
                        fullMatData = False
                        Exit For
                    End If
                Next C
            Else
                bTHKFull = False
                fullMatData = False
                Exit For
            End If
            ' The two flags are always set together, so this exits as soon as the current surface
            ' fails.
            If Not bTHKFull And Not fullMatData Then
                Exit For
            End If
        Next
        ' A failing surface clears the tick that an earlier complete surface set.
        If Not fullMatData Then warn_materialcomboExp.isDone(False)
        ' Reset area - incase the building dimensions have changed
        ' lineair dimensions are known only after valid R-value is entered.
        If Cases(Caseid).PDALength = -999 Then
            ' Any room dimension or front orientation still at -999 blocks the engine run.
            bTHKFull = False 'no eng run, reset button on drawing is update area
        End If
        If Cases(Caseid).PDADepth = -999 Then
            bTHKFull = False 'no eng run, reset button on drawing is update area
        End If
        If Cases(Caseid).PDAHeight = -999 Then
            bTHKFull = False 'no eng run, reset button on drawing is update area
        End If
        If Cases(Caseid).PDAOrientation(0) = -999 Then ' FRONT
            bTHKFull = False 'no eng run, reset button on drawing is update area
        End If

        If boolCaseFormLoaded = True Then
            ' The engine runs only when the layer data is complete and every other input section
            ' reports done.
            If bTHKFull = True And warn_ExpSiteData.getDone And warn_ExpBuildingData.getDone And warn_ExpVent.getDone And warn_ExpGains.getDone And warn_ExpSurfaceProps.getDone And warn_Advanced.getDone Then
                Call AdmitEngine(Caseid)
                ' VB_IERR and the TAIRSSWAvg, TAIRSSWout and TEXTout values are read after
                ' AdmitEngine has run.
                lblIERRVAL.Text = Convert.ToString(VB_IERR)
                lblTAIRSSWAvgVAL.Text = FormatSF(TAIRSSWAvg, 3)
                'data to show in UC
                Array.Copy(TAIRSSWout, Cases(Caseid).myTAIRSSWout, 24)
                ' Exactly 24 values of each output series are copied into the case, so the case
                ' arrays must hold at least 24 elements.
                Array.Copy(TEXTout, Cases(Caseid).myTEXTout, 24)
            End If
            ' The results panel is repainted even when the engine did not run, showing the last
            ' results stored.
            pnlPDAResults_Paint()
        End If

    End Sub
#End Region


End Class
